''' <summary>
''' Stores a calendar date as year, month and day, with Day 0 meaning unset. It converts to
''' DateTime, to yyyy/MM/dd text or 未設定, and to and from an integer yyyymmdd through toValue and
''' fromValue. It also decodes an older integer of year times 10000 plus day of year. Methods that
''' need a DateTime test nullFlag first, because an unset value cannot become one. The shared
''' helpers compare Start_End_Time_data periods and treat an unset start or end as open on that
''' side.
''' </summary>
Public Structure strYMD
    Dim Year As Int16
    Dim Month As Byte
    Dim Day As Byte

    Sub New(ByVal Year As Int16, ByVal Month As Byte, ByVal Day As Byte)
        Me.Year = Year
        Me.Month = Month
        Me.Day = Day
    End Sub

    Sub New(ByVal DateTime As DateTime)
        Year = DateTime.Year
        Month = DateTime.Month
        Day = DateTime.Day
    End Sub

#Region "変換用コンストラクタ"
    ''' <summary>
    ''' Decodes year times 10000 plus day of year, with -1 meaning unset; DayCountF holds month
    ''' lengths at indexes 1 to 12, and February is filled in once the year is known.
    ''' </summary>
    Sub New(ByVal oldTimeValue As Integer)
        Dim DayCountF(0 To 13) As Integer

        DayCountF(1) = 31
        DayCountF(3) = 31
        DayCountF(4) = 30
        DayCountF(5) = 31
        DayCountF(6) = 30
        DayCountF(7) = 31
        DayCountF(8) = 31
        DayCountF(9) = 30
        DayCountF(10) = 31
        DayCountF(11) = 30
        DayCountF(12) = 31

        If oldTimeValue = -1 Then
            Me.Year = 0
            Me.Month = 0
            Me.Day = 0
        Else
            ' Integer division gives the year and Mod gives the day of year, so a value whose last
            ' four digits are 0045 yields day 45.
            Me.Year = oldTimeValue \ 10000
            If DateTime.IsLeapYear(Me.Year) Then
                'うるう年の場合には
                DayCountF(2) = 29
                DayCountF(13) = 366
            Else
                DayCountF(2) = 28
                DayCountF(13) = 365
            End If

            Dim DayCount As Integer
            Dim DayOfYear = oldTimeValue Mod 10000
            Dim n As Integer = 1
            DayCount = 0
            ' Adds month lengths until the sum reaches DayOfYear, which leaves n one past the
            ' month. Day 45 in a non-leap year stops at 59 with n 3, giving Month 2 and Day 45 -
            ' (59 - 28) = 14. Day of year 0 ends in Month 1 with Day 0, which reads as unset.
            Do
                DayCount += DayCountF(n)
                n += 1
            Loop While DayCount < DayOfYear
            Me.Month = (n - 1)
            Me.Day = DayOfYear - (DayCount - DayCountF(n - 1))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' 未設定フラグ
    ''' </summary>
    Property nullFlag As Boolean
        Get
            ' Only Day decides; Year and Month are not consulted.
            If Me.Day = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value Then
                Me.Year = 0
                Me.Month = 0
                Me.Day = 0
            Else
                Me.Year = Date.Today.Year
                Me.Month = Date.Today.Month
                Me.Day = Date.Today.Day
            End If
        End Set
    End Property
    ''' <summary>
    ''' 値のリセット
    ''' </summary>
    Sub Reset()
        Me.Year = 0
        Me.Month = 0
        Me.Day = 0
    End Sub

    ''' <summary>
    ''' 値の設定
    ''' </summary>
    Sub setYMD(ByVal Year As Int16, ByVal Month As Byte, ByVal Day As Byte)
        Me.Year = Year
        Me.Month = Month
        Me.Day = Day
    End Sub
    Sub setYMD(ByVal DateTime As DateTime)
        Me.Year = DateTime.Year
        Me.Month = DateTime.Month
        Me.Day = DateTime.Day

    End Sub

    ''' <summary>
    ''' DateTime型に変換して返す
    ''' </summary>
    Function getDateTime() As DateTime
        ' DateTime's constructor throws ArgumentOutOfRangeException for an unset value (all fields
        ' 0) or an invalid day, which is why callers test nullFlag first.
        Return New DateTime(Year, Month, Day)
    End Function

    ''' <summary>
    ''' 一日差の値を返す
    ''' </summary>
    Function getTomorrow() As strYMD
        If Not Me.nullFlag Then
            Return New strYMD(getDateTime().AddDays(1))
        Else
            ' -1 goes through the legacy constructor and produces an unset value, so an unset date
            ' stays unset.
            Return New strYMD(-1)
        End If

    End Function
    ''' <summary>
    ''' 一日前の値を返す
    ''' </summary>
    Function getYesterday() As strYMD
        If Not Me.nullFlag Then
            Return New strYMD(getDateTime().AddDays(-1))
        Else
            Return New strYMD(-1)
        End If
    End Function

    ''' <summary>
    ''' 連続した日付であるか確認する
    ''' </summary>
    Function checkTwoTimesIsSeries(ByVal Time As strYMD) As Boolean
        If Time.nullFlag Or Me.nullFlag Then
            Return False
        End If

        Dim Time2 As DateTime = New DateTime(Time.Year, Time.Month, Time.Day)
        Dim TimeYesterday = Time2.AddDays(-1)
        Dim timeTomorrow = Time2.AddDays(1)

        Dim dateTime = Me.getDateTime
        ' Either side unset already returned False; otherwise this is True only when the dates are
        ' exactly one day apart in either direction, so the same date gives False.
        If dateTime.Equals(TimeYesterday) Or dateTime.Equals(timeTomorrow) Then
            Return True
        Else
            Return False
        End If

    End Function

    Overrides Function ToString() As String
        If nullFlag Then
            Return "未設定"
        End If

        ' In this custom format / stands for the culture's date separator; fromString reads fixed
        ' character positions that match this four-digit-year layout.
        Return getDateTime().ToString("yyyy/MM/dd")
    End Function
    Overloads Function ToString(ByVal format As String) As String
        If nullFlag Then
            Return "未設定"
        End If
        Return getDateTime().ToString(format)
    End Function
    Function toValue() As Integer
        ' Month and day stay below 100, so the integer sorts the same way as the date: Month 3,
        ' Day 7 adds 307 to Year times 10000. A Reset value gives 0.
        Return Day + Month * 100 + Year * 10000
    End Function

    Sub fromString(ByVal Value As String)
        If Value = "未設定" Then
            Me.Reset()
        Else
            ' Val reads the leading digits of characters 0–3, 5–6 and 8–9, skipping the separators
            ' at 4 and 7.
            Me.Year = Val(Value.Substring(0, 4))
            Me.Month = Val(Value.Substring(5, 2))
            Me.Day = Val(Value.Substring(8, 2))
        End If
    End Sub
    Sub fromValue(ByVal value As Integer)
        ' Left-pads to eight digits so short values still split as yyyymmdd: 10307 becomes
        ' 00010307, giving Year 1, Month 3, Day 7.
        Dim StrValue = Right("00000000" + value.ToString(), 8)
        Me.Year = Val(StrValue.Substring(0, 4))
        Me.Month = Val(StrValue.Substring(4, 2))
        Me.Day = Val(StrValue.Substring(6, 2))
    End Sub
    ''' <summary>
    ''' この時間が範囲内にあるか確認する
    ''' </summary>
    Function checkDurationIn(ByVal duration As Start_End_Time_data) As Boolean
        ' An unset target, or a period with both ends unset, counts as inside. Select Case True
        ' runs the first case whose condition is True, and both bounds are inclusive.
        If Me.nullFlag Or (duration.StartTime.nullFlag And duration.EndTime.nullFlag) Then
            Return True
        End If
        Dim dateTimeTarget = Me.getDateTime()
        Select Case True
            Case Not duration.StartTime.nullFlag
                Dim dateTimeStart = duration.StartTime.getDateTime()
                If Not duration.EndTime.nullFlag Then
                    '開始と終了が設定されているケース
                    Dim dateTimeEnd = duration.EndTime.getDateTime()
                    If dateTimeStart <= dateTimeTarget And dateTimeTarget <= dateTimeEnd Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    '開始のみ設定されているケース
                    If dateTimeStart <= dateTimeTarget Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ' Reached only when the start is unset, and by the earlier check the end must then be
            ' set.
            Case duration.StartTime.nullFlag
                '終了のみ設定されているケース
                Dim dateTimeEnd = duration.EndTime.getDateTime()
                If dateTimeTarget <= dateTimeEnd Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function
    ''' <summary>
    ''' ふたつのDurationに重複範囲があるかを返す
    ''' </summary>
    Shared Function checkDurationOverlapped(ByVal duration1 As Start_End_Time_data, ByVal duration2 As Start_End_Time_data) As Boolean
        ' False only when one period ends strictly before the other starts; periods that touch on
        ' the same day count as overlapping, and an unset side is never used as a bound.
        If Not duration1.EndTime.nullFlag And Not duration2.StartTime.nullFlag Then
            If duration1.EndTime.getDateTime < duration2.StartTime.getDateTime Then
                Return False
            End If
        End If
        If Not duration2.EndTime.nullFlag And Not duration1.StartTime.nullFlag Then
            If duration2.EndTime.getDateTime < duration1.StartTime.getDateTime Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Duration1がDuration2に完全に含まれているかどうかを返す
    ''' </summary>
    Shared Function checkDurationInclusion(ByVal duration1 As Start_End_Time_data, ByVal duration2 As Start_End_Time_data) As Boolean
        ' duration1 must lie inside duration2 with inclusive bounds. An unset end in duration2
        ' accepts any end, while an unset end in duration1 fails against a set one. Paths that
        ' reach End Function return False, the Boolean default, for example when duration1 ends
        ' after duration2.
        Select Case True
            Case Not duration2.StartTime.nullFlag
                If duration1.StartTime.nullFlag Then
                    Return False
                End If
                If duration1.StartTime.getDateTime < duration2.StartTime.getDateTime Then
                    Return False
                End If
                If duration2.EndTime.nullFlag Then
                    Return True
                End If
                If duration1.EndTime.nullFlag Then
                    Return False
                End If
                If duration1.EndTime.getDateTime <= duration2.EndTime.getDateTime Then
                    Return True
                End If
            Case duration2.StartTime.nullFlag
                If duration2.EndTime.nullFlag Then
                    Return True
                End If
                If duration1.EndTime.nullFlag Then
                    Return False
                End If
                If duration1.EndTime.getDateTime <= duration2.EndTime.getDateTime Then
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' 入力した値の内、最初の時間を返す
    ''' </summary>
    Shared Function getEarlier(ByVal YMD1 As strYMD, ByVal YMD2 As strYMD) As strYMD
        ' Ties return YMD2; a Reset value has toValue 0, so it counts as earliest here and loses
        ' to any set date in getLatter.
        If YMD1.toValue < YMD2.toValue Then
            Return YMD1
        Else
            Return YMD2
        End If
    End Function

    ''' <summary>
    ''' 入力した値の内、最後の時間を返す
    ''' </summary>
    Shared Function getLatter(ByVal YMD1 As strYMD, ByVal YMD2 As strYMD) As strYMD
        If YMD1.toValue > YMD2.toValue Then
            Return YMD1
        Else
            Return YMD2
        End If
    End Function

    ''' <summary>
    ''' 入力した月にある日数を返す
    ''' </summary>
    ''' <param name="year">年</param>
    ''' <param name="month">月</param>
    Shared Function DaysInMonth(ByVal year As Integer, ByVal month As Integer) As Integer
        ' Date.DaysInMonth throws ArgumentOutOfRangeException for a month outside 1 to 12.
        Return Date.DaysInMonth(year, month)
    End Function
End Structure
