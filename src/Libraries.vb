' Two value records: a box of four Single edges, and a PointF with an Integer.
Option Strict On

Public Structure Box_Data_single
    Public left As Single
    Public top As Single
    Public right As Single
    Public bottom As Single
End Structure

Public Structure Cross_Line_Data
    Public BeforPoint As Integer
    Public Point As PointF
End Structure
