' Describes how one line is drawn by combining a basic pattern with its solid settings, a
' cross-line set, parallel-line settings and an edge-connection pattern. The basic and cross sets
' each keep six numbered parts in separate fields, so those parts are reached only through
' index-based Get and Set methods. Line_Property decides whether anything is drawn at all. It also
' pushes one color or one width into the solid line and into every part by reading each part,
' changing it and writing it back through the setter. Because these are structures, the bulk
' setters change the variable they are called on, not a copy returned from a property.
Imports picMap.enmLinePattern

''' <summary>
''' 線の情報
''' </summary>
Public Structure Line_Property
    ''' <summary>
    ''' 基本の形
    ''' </summary>
    Dim BasicLine As Line_Basic_Data_Info
    ''' <summary>
    ''' クロス線の情報
    ''' </summary>
    Dim CrossLine As Cross_Line_Data_Info
    ''' <summary>
    ''' 並行線に関する要素
    ''' </summary>
    Dim ParallelLine As Parallel_Line_Data_info
    ''' <summary>
    ''' 全体をくっつけた時にくっついた部分がどのように見えるのかを説明する線のパターン
    ''' </summary>
    Dim Edge_Connect_Pattern As Edge_Connect_Pattern_Data_Info

    ''' <summary>
    ''' 線は引かれるのかを判定し、その結果を返す
    ''' </summary>
    ReadOnly Property Check_Line_PrintPattern()

        Get
            ' True when any one of three things draws: a basic pattern other than InVisible, the
            ' cross-line flag, or a parallel line whose P_Line_f and InnerColor_f are both set.
            ' For example InVisible, no cross line, and P_Line_f True with InnerColor_f False
            ' gives False; turning InnerColor_f on makes it True.
            If BasicLine.pattern <> enmLinePattern.InVisible Or CrossLine.XLine_f Or
                (ParallelLine.P_Line_f And ParallelLine.InnerColor_f) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 線の色を全て同じ色に引き継ぎ
    ''' </summary>
    ''' <param name="col">引き継ぎを行いたい色</param>
    Public Sub Set_Same_Color_to_LinePat(ByVal col As colorARGB)
        ' Covers the solid part of the basic line and of the parallel center line; the loop then
        ' carries the same color into parts 0 to 5 of the basic, cross and parallel center sets.
        BasicLine.SolidLine.Color = col
        '並行線の中心線部分の色を同じにする
        ParallelLine.P_CenterLine.SolidLine.Color = col
        Dim Bufdata As OptionalLine_Data_info
        Dim BufXdata As Optional_X_Line_Data_info
        ' 0 to 5 matches the six numbered part fields, and the getters and setters ignore any
        ' other index. Each part is read into a local, changed, then stored back with the setter
        ' so the new color ends up in the field itself.
        For n = 0 To 5
            Bufdata = Me.BasicLine.Get_CenterLineParts(n)
            BufXdata = Me.CrossLine.Get_CrossLineParts(n)
            Dim BufPdata As OptionalLine_Data_info = Me.ParallelLine.P_CenterLine.Get_CenterLineParts(n)

            Bufdata.Color = col
            BufXdata.Color = col
            BufPdata.Color = col

            Me.BasicLine.Set_CenterLineParts(n, Bufdata)
            Me.CrossLine.Set_CrossLineParts(n, BufXdata)
            Me.ParallelLine.P_CenterLine.Set_CenterLineParts(n, BufPdata)
        Next
    End Sub

    ''' <summary>
    ''' 線の幅をまとめて変更する関数
    ''' </summary>
    ''' <param name="Width">線の幅</param>
    Public Sub Set_Same_Width_to_LinePat(ByVal Width As Single)
        ' Only the basic line's solid width is set directly; the loop gives the same width to all
        ' six parts of the basic, cross and parallel center sets, using the same read-change-write
        ' steps as the color method.
        Me.BasicLine.SolidLine.Width = Width
        Dim Bufdata As OptionalLine_Data_info
        Dim BufXdata As Optional_X_Line_Data_info
        '部分補正線の設定幅も引き継ぐ
        For n = 0 To 5
            Bufdata = Me.BasicLine.Get_CenterLineParts(n)
            BufXdata = Me.CrossLine.Get_CrossLineParts(n)
            Dim BufPdata As OptionalLine_Data_info = Me.ParallelLine.P_CenterLine.Get_CenterLineParts(n)

            Bufdata.Width = Width
            BufXdata.Width = Width
            BufPdata.Width = Width

            Me.BasicLine.Set_CenterLineParts(n, Bufdata)
            Me.CrossLine.Set_CrossLineParts(n, BufXdata)
            Me.ParallelLine.P_CenterLine.Set_CenterLineParts(n, BufPdata)
        Next
    End Sub

End Structure

''' <summary>
''' Basic form of a line: the pattern kind, the solid settings and six numbered parts kept as
''' separate fields and reached by index through Get_CenterLineParts and Set_CenterLineParts.
''' </summary>
Public Structure Line_Basic_Data_Info
    ''' <summary>
    ''' 線のパターン
    ''' </summary>
    Dim pattern As enmLinePattern
    ''' <summary>
    ''' 線の色やスタイル、幅など実線設定
    ''' </summary>
    Dim SolidLine As SolidLine_Data_Info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts0 As OptionalLine_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts1 As OptionalLine_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts2 As OptionalLine_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts3 As OptionalLine_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts4 As OptionalLine_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim CenterLineParts5 As OptionalLine_Data_info

    ''' <summary>
    ''' CenterLinePartsを入れ込む
    ''' </summary>
    ''' <param name="n">入れ込む要素</param>
    Function Get_CenterLineParts(ByVal n As Integer) As OptionalLine_Data_info
        ' Index 0 to 5 picks the matching field; for any other index no case matches and the
        ' function returns the default value of OptionalLine_Data_info.
        Select Case n
            Case 0
                Return CenterLineParts0
            Case 1
                Return CenterLineParts1
            Case 2
                Return CenterLineParts2
            Case 3
                Return CenterLineParts3
            Case 4
                Return CenterLineParts4
            Case 5
                Return CenterLineParts5
        End Select
    End Function

    ''' <summary>
    ''' CenterLinePartsを設定する
    ''' </summary>
    ''' <param name="n">設定する要素</param>
    ''' <param name="Value">設定値</param>
    Sub Set_CenterLineParts(ByVal n As Integer, ByVal Value As OptionalLine_Data_info)
        ' Writes into the field chosen by n; an index outside 0 to 5 leaves every field unchanged
        ' and raises no error.
        Select Case n
            Case 0
                Me.CenterLineParts0 = Value
            Case 1
                Me.CenterLineParts1 = Value
            Case 2
                Me.CenterLineParts2 = Value
            Case 3
                Me.CenterLineParts3 = Value
            Case 4
                Me.CenterLineParts4 = Value
            Case 5
                Me.CenterLineParts5 = Value
        End Select
    End Sub
End Structure

''' <summary>
''' クロス線の情報
''' </summary>
Public Structure Cross_Line_Data_Info
    ''' <summary>
    ''' X軸上にライン表示を行う場合はTrueを入れ込む
    ''' </summary>
    Dim XLine_f As Boolean
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts0 As Optional_X_Line_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts1 As Optional_X_Line_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts2 As Optional_X_Line_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts3 As Optional_X_Line_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts4 As Optional_X_Line_Data_info
    ''' <summary>
    ''' 途中で線が途切れる設定
    ''' </summary>
    Dim XLineParts5 As Optional_X_Line_Data_info

    ''' <param name="n">要素番号</param>
    Function Get_CrossLineParts(ByVal n As Integer) As Optional_X_Line_Data_info
        ' Same index mapping as the basic line getter: 0 to 5 pick a field, and any other index
        ' returns the default value of Optional_X_Line_Data_info.
        Select Case n
            Case 0
                Return XLineParts0
            Case 1
                Return XLineParts1
            Case 2
                Return XLineParts2
            Case 3
                Return XLineParts3
            Case 4
                Return XLineParts4
            Case 5
                Return XLineParts5
        End Select
    End Function

    ''' <summary>
    ''' 該当要素への入れ込みを行う
    ''' </summary>
    ''' <param name="n">指定要素</param>
    ''' <param name="Value">入れ込む値</param>
    Sub Set_CrossLineParts(ByVal n As Integer, ByVal Value As Optional_X_Line_Data_info)
        ' An index outside 0 to 5 matches no case, so nothing is stored.
        Select Case n
            Case 0
                Me.XLineParts0 = Value
            Case 1
                Me.XLineParts1 = Value
            Case 2
                Me.XLineParts2 = Value
            Case 3
                Me.XLineParts3 = Value
            Case 4
                Me.XLineParts4 = Value
            Case 5
                Me.XLineParts5 = Value
        End Select
    End Sub
End Structure
