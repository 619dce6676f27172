' Reads the installed font families once, in the shared constructor on first use of the class, and
' checks a name by comparing it with each family's Name. Fonts installed after that point are not
' seen while the process runs.
Imports System.Drawing.Text

Public Class clsFontList_inPC
    Public Shared FontFamilyList As FontFamily()
    Shared Sub New()
        Dim FontList As New InstalledFontCollection
        FontFamilyList = FontList.Families
    End Sub
    ''' <summary>
    ''' Fontの名称がPC内に存在するか確認する
    ''' </summary>
    ''' <param name="FontName">フォントの名称</param>
    ''' <remarks>フォントの名称がPC内に存在する時にはTrue、しない時にはFalseが返されます</remarks>
    Public Shared Function checkFontExist(ByVal FontName As String) As Boolean
        For n = 0 To FontFamilyList.GetLength(0) - 1
            If FontName = FontFamilyList(n).Name Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
