''' <summary>
''' Holds a period as two strYMD dates, either of which may be unset, and converts it to and from
''' text of the form start-end. ToString and fromString use the same tokens, so an unset side
''' survives a round trip. The strYMD duration checks treat an unset side as open.
''' </summary>
Public Structure Start_End_Time_data
    Public StartTime As strYMD
    Public EndTime As strYMD

    Sub New(ByVal StartTime As strYMD, ByVal EndTime As strYMD)
        Me.StartTime = StartTime
        Me.EndTime = EndTime
    End Sub

    Sub Reset()
        StartTime.Reset()
        EndTime.Reset()
    End Sub

    Overrides Function ToString() As String
        Dim str As String = ""

        If StartTime.nullFlag Then
            str = "開始"
        End If
        ' StartTime.ToString gives 未設定 when unset, so the text becomes 開始未設定, the exact token
        ' fromString looks for.
        str = str & StartTime.ToString & "-"

        If EndTime.nullFlag Then
            str = str & "終了"
        End If
        str = str & EndTime.ToString
        Return str
    End Function

    ''' <summary>
    ''' 文字列型から更新
    ''' </summary>
    Sub fromString(ByVal Value As String)
        Dim Dates() As String = Value.Split("-"c)

        If Dates(0) = "開始未設定" Then
            StartTime.Reset()
        Else
            StartTime.fromString(Dates(0))
        End If

        If Dates(1) = "終了未設定" Then
            EndTime.Reset()
        Else
            EndTime.fromString(Dates(1))
        End If
    End Sub
    Sub fromString(ByVal Value As String, ByVal Separater As String)
        ' Only the text after the first Separater is parsed; if Separater is missing, IndexOf
        ' gives -1, the position becomes 0 and the whole string is used.
        Dim ValueSeparatePosition As Integer = Value.IndexOf(Separater) + 1
        Dim BufValue As String = Value.Substring(ValueSeparatePosition)

        fromString(BufValue)
    End Sub
    ''' <summary>
    ''' 時間が正しく設定されているか確認する
    ''' </summary>
    Function checkStartEndTime() As Boolean
        If StartTime.nullFlag Or EndTime.nullFlag Then
            Return True
        End If
        ' A strictly earlier start is required, so equal start and end return False; toValue keeps
        ' date order because month and day each stay below 100.
        If StartTime.toValue < EndTime.toValue Then
            Return True
        Else
            Return False
        End If
    End Function
End Structure
