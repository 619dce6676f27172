''' <summary>
''' Shared helpers used without an instance. A shooting direction becomes text, and an attribute's
''' data type is stored inside its Unit string as one of four markers. getAttDataType_From_TitleUnit
''' reads a marker back and ignores Title, with any other unit counting as Normal.
''' SetTitleUnit_from_AttDataType writes the marker, so a type set this way reads back unchanged.
''' </summary>
Public Class clsGeneric
    ''' <summary>
    ''' 撮影方向の文字列。-9999(記録なし)は空白
    ''' </summary>
    Public Shared Function getDirectionString(ByVal Direction As Single) As String
        If Direction = -9999 Then
            Return ""
        Else
            Return Direction.ToString
        End If
    End Function

    ''' <summary>
    ''' 単位に入れた印から属性データの型を得る
    ''' </summary>
    Public Shared Function getAttDataType_From_TitleUnit(ByVal Title As String, ByVal Unit As String) As enmAttDataType
        Select Case Unit
            Case "<CAT>"
                Return enmAttDataType.Category
            Case "<STR>"
                Return enmAttDataType.Strings
            Case "<URL>"
                Return enmAttDataType.URL
            Case "<URL_NAME>"
                Return enmAttDataType.URL_Name
            Case Else
                Return enmAttDataType.Normal
        End Select
    End Function

    ''' <summary>
    ''' 属性データの型を単位の印にする。Normalでは単位はそのまま(印だけ消す)
    ''' </summary>
    Public Shared Sub SetTitleUnit_from_AttDataType(ByVal AttDataType As enmAttDataType, ByRef Title As String, ByRef Unit As String)
        Select Case AttDataType
            Case enmAttDataType.Category
                Unit = "<CAT>"
            Case enmAttDataType.Strings
                Unit = "<STR>"
            Case enmAttDataType.URL
                Unit = "<URL>"
            Case enmAttDataType.URL_Name
                Unit = "<URL_NAME>"
            Case Else
                ' Normal and any other type: a marker left in Unit is erased so it cannot read
                ' back as that type, while an ordinary unit such as 人 is kept.
                If getAttDataType_From_TitleUnit(Title, Unit) <> enmAttDataType.Normal Then Unit = ""
        End Select
    End Sub
End Class
