''' <summary>
''' 追加した値を昇順に並べ、その順位から追加時の番号を返す
''' </summary>
Public Class clsSortingSearch
    Private DataType As VariantType
    Private Values As New List(Of Object)
    Private SortedIndex() As Integer

    Public Sub New(ByVal _DataType As VariantType)
        DataType = _DataType
    End Sub

    Public Sub Add(ByVal Value As Object)
        If DataType = VariantType.String Then
            Values.Add(CStr(Value))
        Else
            Values.Add(CDbl(Value))
        End If
    End Sub

    ''' <summary>
    ''' 追加終了、並べ替え
    ''' </summary>
    Public Sub AddEnd()
        ' Sorts the adding indices by value and leaves Values in adding order, so adding 30, 10,
        ' 20 gives {1, 2, 0}; OrderBy is stable, so equal values keep their adding order.
        SortedIndex = Enumerable.Range(0, Values.Count).OrderBy(Function(i) Values(i)).ToArray
    End Sub

    ''' <summary>
    ''' 昇順でn番目の値の追加時の番号
    ''' </summary>
    Public Function DataPosition(ByVal n As Integer) As Integer
        ' Valid only after AddEnd, for n from 0 to the count minus one.
        Return SortedIndex(n)
    End Function
End Class
