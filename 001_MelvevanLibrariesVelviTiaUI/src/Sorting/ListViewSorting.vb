Imports System.Collections
Imports System.Windows.Forms

Namespace Sorting
''' <summary>
''' the listview sorting
''' </summary>
Public Class ListViewSorting : Implements IComparer

    ''' <summary>
    ''' column number
    ''' </summary>
    Private _intColumn As Integer = 0

    ''' <summary>
    ''' The list view parent
    ''' </summary>
    Private _lstvParent As ListView

    ''' <summary>
    ''' the column which the listview is sorted by
    ''' </summary>
    Public ReadOnly Property SortColumn() As Integer
        Get
            Return _intColumn
        End Get
    End Property

    ''' <summary>
    ''' Creates The ListView Sorting
    ''' </summary>
    ''' <param name="ParentListView">ListView</param>
    ''' <param name="Column">Column of ListView</param>
    ''' <remarks>
    ''' Creates The ListView Sorting
    ''' </remarks>
    Public Sub New(ByVal ParentListView As ListView, ByVal Column As Integer)
        _lstvParent = ParentListView
        _intColumn = Column
    End Sub

    ''' <summary>
    ''' Compares the Listview
    ''' </summary>
    ''' <param name="x">Item 1</param>
    ''' <param name="y">Item 2</param>
    ''' <returns>Numeric</returns>
    Protected Overridable Function Compare( _
    ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        ' Any exception, such as an item with too few subitems, makes the pair compare equal.
        Try
            Dim Retorno As Integer
            Dim string1 As String = DirectCast(x, ListViewItem). _
            SubItems(_intColumn).Text

            Dim string2 As String = DirectCast(y, ListViewItem). _
            SubItems(_intColumn).Text

            ' Numbers are compared only when both texts are numeric; mixed pairs fall through to
            ' date or text.
            If IsNumeric(string1) AndAlso IsNumeric(string2) Then
                Retorno = Decimal.Compare(Decimal.Parse(string1, Globalization.NumberStyles.Any), _
                Decimal.Parse(string2, Globalization.NumberStyles.Any))

            ElseIf Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator <> " " AndAlso _
            IsDate(string1) AndAlso IsDate(string2) Then
                Retorno = Date.Compare(Date.Parse(string1), Date.Parse(string2))

            Else
                ' Culture-sensitive, case-sensitive text comparison.
                Retorno = String.Compare(string1, string2)
            End If


            ' Descending order negates the result.
            If _lstvParent.Sorting = SortOrder.Descending Then _
            Retorno = Retorno * -1

            Return Retorno

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Decreasing sort
    ''' </summary>
    ''' <param name="Column">ListView Selected</param>
    ''' <remarks>
    ''' change the order of listview when to click the header column
    ''' </remarks>
    Public Sub UpdateSort(ByVal Column As Integer)

        ' Clicking the sorted column again toggles the order; a new column starts ascending.
        If _intColumn = Column Then
            If _lstvParent.Sorting = SortOrder.Ascending Then
                _lstvParent.Sorting = SortOrder.Descending

            Else
                _lstvParent.Sorting = SortOrder.Ascending
            End If

        Else
            _intColumn = Column
            _lstvParent.Sorting = SortOrder.Ascending
        End If

        ' Sort reruns the comparison using the updated column and order.
        _lstvParent.Sort()

    End Sub
End Class
End Namespace
