Imports System.Collections

Imports System.Windows.Forms

''' <summary>
''' Comparer for ListView sorting. Each row's chosen subitem becomes a string key, and keys are
''' compared as text, so each sort type shapes its key to sort correctly as text.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer
    '----------------------------------------------
    ' Column = SortColumn
    '----------------------------------------------

    ' Specifies the column to be sorted
    Private _column As Integer
    ' Specifies the order in which to sort (i.e. 'Ascending').
    Private _order As SortOrder


    '----------------------------------------------
    ' eSortItem = Type of Sort
    '----------------------------------------------

    Public Enum enmSortItem
        Name
        Size
        Numeric
        DateTime
        Other
    End Enum
    ' Type of sort applied to the column.
    Private _eSortItem As enmSortItem

    Public Sub New(ByVal col As Integer, ByVal order As SortOrder, Optional ByVal eSortItem As enmSortItem = enmSortItem.Other)
        _column = col
        _order = order
        _eSortItem = eSortItem
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Return 1 if x > y, -1 if x < y, otherwise 0.
        ' ListItemCompare
        '
        ' Given two ListViewItems, compare them and see which should
        ' be higher in the list.

        Try

            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            Dim keyX As String = ""
            Dim keyY As String = ""

            ' Select Sort Control
            Select Case _eSortItem
                Case enmSortItem.Name
                    ' The subitem Name comes before its text, so rows group by Name first and then
                    ' by text.
                    keyX = itemx.SubItems(_column).Name & itemx.SubItems(_column).Text
                    keyY = itemy.SubItems(_column).Name & itemy.SubItems(_column).Text

                Case enmSortItem.Size
                    ' Strip "KB" and left-pad to 32 characters so digit count decides order: "9
                    ' KB" becomes 31 spaces plus "9", which sorts before 30 spaces plus "10".
                    keyX = Right$(Space$(32) & itemx.SubItems(_column).Text.Replace("KB", "").Trim, 32)
                    keyY = Right$(Space$(32) & itemy.SubItems(_column).Text.Replace("KB", "").Trim, 32)

                Case enmSortItem.Numeric
                    ' Zero-pad to 12 digits so text order matches numeric order, e.g. 42 becomes
                    ' "000000000042". Text that does not convert to Long throws.
                    keyX = Format(CType(itemx.SubItems(_column).Text, Long), "000000000000")
                    keyY = Format(CType(itemy.SubItems(_column).Text, Long), "000000000000")

                Case enmSortItem.DateTime
                    ' Dates are compared as sortable text (year first, 24-hour clock), so any
                    ' display format sorts by date. Text that is no date, such as "", is kept.
                    keyX = itemx.SubItems(_column).Text
                    keyY = itemy.SubItems(_column).Text
                    If IsDate(keyX) Then keyX = CDate(keyX).ToString("yyyy/MM/dd HH:mm:ss")
                    If IsDate(keyY) Then keyY = CDate(keyY).ToString("yyyy/MM/dd HH:mm:ss")

                Case enmSortItem.Other
                    ' An error reading a subitem is swallowed, and any key not yet set stays an
                    ' empty string.
                    Try
                        keyX = itemx.SubItems(_column).Text
                        keyY = itemy.SubItems(_column).Text
                    Catch ex As Exception
                        'Empty
                    End Try
            End Select

            ' Determine whether the sort order is descending.
            Select Case _order
                ' Any other order value leaves Compare at its default of 0.
                Case SortOrder.Ascending
                    ' Compare the two items.
                    Compare = [String].Compare(keyX, keyY)

                Case SortOrder.Descending
                    ' Compare the two items.
                    Compare = [String].Compare(keyY, keyX)
            End Select

        Catch ex As Exception
            ' Every failure, including an item that is not a ListViewItem, is rethrown with this
            ' method's name appended.
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
End Class
