''' <summary>
''' Translates the chosen join pattern and edge pattern into GDI+ pen settings. set_Pen_JoinCap
''' first sets the pen's line join, applying MiterLimitValue only for the miter join, then sets
''' matching start and end caps. An enum value that neither Select Case handles leaves that pen
''' property as it was, so the pen keeps its previous join or caps.
''' </summary>
Public Structure Edge_Connect_Pattern_Data_Info
    Public Edge_Pattern As enmEdge_Pattern
    Public Join_Pattern As enmJoinPattern
    Public MiterLimitValue As Single

    Public Sub set_Pen_JoinCap(ByRef pen As Pen)
        Select Case Join_Pattern
            Case enmJoinPattern.Round
                pen.LineJoin = Drawing2D.LineJoin.Round

            Case enmJoinPattern.Miter
                pen.LineJoin = Drawing2D.LineJoin.Miter
                pen.MiterLimit = MiterLimitValue

            Case enmJoinPattern.Bevel
                pen.LineJoin = Drawing2D.LineJoin.Bevel

        End Select

        Select Case Edge_Pattern
            Case enmEdge_Pattern.Flat
                pen.StartCap = Drawing2D.LineCap.Flat
                pen.EndCap = Drawing2D.LineCap.Flat

            Case enmEdge_Pattern.Rectangle
                pen.StartCap = Drawing2D.LineCap.Square
                pen.EndCap = Drawing2D.LineCap.Square

            Case enmEdge_Pattern.Round
                pen.StartCap = Drawing2D.LineCap.Round
                pen.EndCap = Drawing2D.LineCap.Round

        End Select
    End Sub
End Structure
