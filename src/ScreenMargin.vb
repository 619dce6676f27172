''' <summary>
''' Holds four margin widths. The constructor takes them in left, top, right, bottom order, whatever
''' order it assigns them in.
''' </summary>
Public Structure ScreenMargin
    Public Left As Single
    Public Top As Single
    Public Right As Single
    Public Bottom As Single

    Public Sub New(ByVal _Left As Single, ByVal _Top As Single, ByVal _Right As Single, ByVal _Bottom As Single)
        Left = _Left
        Right = _Right
        Top = _Top
        Bottom = _Bottom
    End Sub
End Structure
