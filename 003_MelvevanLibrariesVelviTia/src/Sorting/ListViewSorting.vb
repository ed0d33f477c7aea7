Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Collections
Imports System.Globalization

Namespace Melvevan.Libraries.VelviTia.Sorting

Public Class ListViewSorting
    Implements IComparer

    Private _intColumn As Integer = 0
    Private _lstvParent As ListView

    Public ReadOnly Property SortColumn() As Integer
        Get
            Return _intColumn
        End Get
    End Property


    Public Sub New(ByVal ParentListView As ListView, ByVal Column As Integer)
        'Keep Track of the Listview and column in this class
        _lstvParent = ParentListView
        _intColumn = Column
    End Sub

    Protected Overridable Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer
        Dim i As Integer

        Try
            Dim strItemText1 As String = GetItemText(CType(x, ListViewItem))
            Dim strItemText2 As String = GetItemText(CType(y, ListViewItem))
            Dim decValue1 As Decimal
            Dim decValue2 As Decimal

            'Check if data is numeric
            If IsNumeric(strItemText1) AndAlso IsNumeric(strItemText2) AndAlso Decimal.TryParse(strItemText1, NumberStyles.Any, CultureInfo.CurrentCulture, decValue1) AndAlso Decimal.TryParse(strItemText2, NumberStyles.Any, CultureInfo.CurrentCulture, decValue2) Then
                ' Numbers compare by value, so "9" sorts before "10", which plain text order would
                ' reverse.
                i = Decimal.Compare(decValue1, decValue2)
            ElseIf DateTimeFormatInfo.CurrentInfo.DateSeparator <> " " AndAlso IsDate(strItemText1) AndAlso IsDate(strItemText2) Then
                'check if data is a date
                i = DateTime.Parse(strItemText1).CompareTo(DateTime.Parse(strItemText2))
            Else
                i = String.Compare(strItemText1, strItemText2)
            End If

        Catch ex As Exception
            'means there was an empty text or non matching data
            Return 0
        End Try

        ' Direction lives on the ListView's Sorting property, not here, so descending order is
        ' just the ascending result negated.
        If _lstvParent.Sorting = SortOrder.Descending Then
            i = i * -1
        End If

        Return i
    End Function

    Private Function GetItemText(ByVal item As ListViewItem) As String
        If _intColumn < item.SubItems.Count Then Return item.SubItems(_intColumn).Text
        Return String.Empty
    End Function
    ''' <summary>
    ''' The interface forwards to the overridable Compare, so subclasses change the ordering by
    ''' overriding it.
    ''' </summary>
    Private Function Compare1(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return Compare(x, y)
    End Function
    ''' <summary>
    ''' Clicking the same column flips direction; a new column starts ascending.
    ''' </summary>
    Public Sub UpdateSort(ByVal Column As Integer)
        'Called when a column header is clicked
        If _intColumn = Column Then
            'Reverse the current sort direction for this column
            If _lstvParent.Sorting = SortOrder.Ascending Then
                _lstvParent.Sorting = SortOrder.Descending
            Else
                _lstvParent.Sorting = SortOrder.Ascending
            End If
        Else
            'Set the column number that is to be sorted
            _intColumn = Column

            'Default to ascending sorting
            _lstvParent.Sorting = SortOrder.Ascending
        End If

        'Sort using this new sort information
        _lstvParent.Sort()
    End Sub
End Class

End Namespace
