Imports System.Collections
Imports System.Windows.Forms


Public Class clsListViewItemComparer
    Implements IComparer

    ' Specifies the different sorting modes this routine can have:
    Public Enum ComparerMode
        [String]
        [Integer]
        [Single]
        DateTime
    End Enum

    ' These private variables hold the actual sorting settings:
    Private _column As Integer
    Private _order As SortOrder
    Private _mode As ComparerMode

    ' Allows to retrieve or set the column to be sorted. If a column is set
    ' more than once in a row, then the sort order is reversed:
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set
            ' Only setting the current column again flips the order. Switching to another column
            ' keeps the current order, and None stays None.
            If _column = Value Then
                If _order = SortOrder.Ascending Then
                    _order = SortOrder.Descending
                ElseIf _order = SortOrder.Descending Then
                    _order = SortOrder.Ascending
                End If
            End If
            _column = Value
        End Set
    End Property

    ' Allows to retrieve or set the sort order:
    Public Property Order() As SortOrder
        Get
            Return _order
        End Get
        Set
            _order = Value
        End Set
    End Property


    ' Allows to retrieve or set the sorting mode:
    Public Property Mode() As ComparerMode
        Get
            Return _mode
        End Get
        Set
            _mode = Value
        End Set
    End Property

    ' This can be used to specify different sorting modes for each column. If
    ' no modes are defined here, then the property Mode is used to sort ALL
    ' columns:
    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set
            _columnModes = Value
        End Set
    End Property

    ' This private variable holds the list of sorting modes for the columns:
    Private _columnModes() As ComparerMode

    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)
        ' Initialize the column.
        _column = col
        ' Initialize the sort order.
        _order = ord
        ' Initialize the sort mode.
        _mode = cmod
    End Sub

    Public Sub New()
        ' Initialize the column to '0'.
        _column = 0
        ' Initialize the sort order to 'ascending'.
        _order = SortOrder.Ascending
        ' Initialize the sort mode to be a normal string sort:
        _mode = ComparerMode.String
    End Sub

    ' Performs the actual comparison of two objects, i.e. ListView items
    ' based on the current settings:
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Sort order is none? Then return here...
        If _order = SortOrder.None Then
            ' With None, every pair compares equal.
            Compare = 0
            Exit Function
        End If

        Dim result As Integer = 0

        ' This throws InvalidCastException for anything but a ListViewItem, so the comparer only
        ' suits ListView.ListViewItemSorter.
        Dim itemX As ListViewItem = DirectCast(x, ListViewItem)
        Dim itemY As ListViewItem = DirectCast(y, ListViewItem)

        ' Column modes set? Then use this mode for sorting...
        Dim sortMode As ComparerMode = _mode
        If _columnModes IsNot Nothing AndAlso _columnModes.Length > _column Then
            sortMode = _columnModes(_column)
        End If

        ' Based on the mode, perform the actual comparison:
        Select Case sortMode
            Case ComparerMode.String
                ' Do string comparison:
                result = [String].Compare(itemX.SubItems(_column).Text, itemY.SubItems(_column).Text)
            Case ComparerMode.Integer
                ' Compare the values of the subitems as Integers:
                Dim intX As Integer
                ' Text that does not parse sorts as 0, so blank cells tie with real zeros.
                If Not Integer.TryParse(itemX.SubItems(_column).Text, intX) Then
                    intX = 0
                End If
                Dim intY As Integer
                If Not Integer.TryParse(itemY.SubItems(_column).Text, intY) Then
                    intY = 0
                End If
                result = intX.CompareTo(intY)
            Case ComparerMode.Single
                ' Compare the values of the subitems as Singles:
                Dim singleX As Single
                ' As with Integer, unparsable text sorts as 0.
                If Not Single.TryParse(itemX.SubItems(_column).Text, singleX) Then
                    singleX = 0
                End If
                Dim singleY As Single
                If Not Single.TryParse(itemY.SubItems(_column).Text, singleY) Then
                    singleY = 0
                End If
                result = singleX.CompareTo(singleY)
            Case ComparerMode.DateTime
                ' Compare the values of the subitems as DateTimes:
                Dim dateX As DateTime
                If Not DateTime.TryParse(itemX.SubItems(_column).Text, dateX) Then
                    ' Unparsable dates become MinValue and sort before every valid date when
                    ' ascending.
                    dateX = DateTime.MinValue
                End If
                Dim dateY As DateTime
                If Not DateTime.TryParse(itemY.SubItems(_column).Text, dateY) Then
                    dateY = DateTime.MinValue
                End If
                result = DateTime.Compare(dateX, dateY)
        End Select

        ' Descending sort? Then return inverted value:
        If _order = SortOrder.Descending Then
            result = 0 - result
        End If

        Return result
    End Function

End Class
