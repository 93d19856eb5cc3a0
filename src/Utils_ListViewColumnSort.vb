' Sorts a ListView by a clicked column the way Explorer does. Sort_ListViewColumn picks the
' direction, marks the active header with a "> " or "< " prefix, and runs a one-time sort through
' ListViewComparer. The marked header is remembered in m_SortingColumn so the next click can
' toggle the direction and strip the old prefix; Sort_ListView_Stop removes that mark.
Imports System.Runtime.InteropServices
Module Utils_ListViewColumnSort

#Region "  Sort ListView  "
    '
    ' SORT AS WINDOWS EXPLORER
    <DllImport("shlwapi.dll", CharSet:=CharSet.Unicode)> _
    Private Function StrCmpLogicalW(psz1 As String, psz2 As String) As Integer
    End Function
    ''' <summary>
    ''' Orders rows by one column while keeping folders grouped, reading sub-item 2 as the row's
    ''' type.
    ''' </summary>
    Public Class ListViewComparer
        Implements System.Collections.IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(column_number As Integer, sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemX As ListViewItem = DirectCast(x, ListViewItem)
            Dim itemY As ListViewItem = DirectCast(y, ListViewItem)
            Dim compare_result As Integer
            ' Requires every row to have at least three sub-items, since column 2 is read
            ' unconditionally.
            Dim typeX As String = itemX.SubItems(2).Text
            Dim typeY As String = itemY.SubItems(2).Text

            ' Get the sub-item values.
            Dim valueX As String = If(itemX.SubItems.Count > m_ColumnNumber, itemX.SubItems(m_ColumnNumber).Text, "")
            Dim valueY As String = If(itemY.SubItems.Count > m_ColumnNumber, itemY.SubItems(m_ColumnNumber).Text, "")

            ' When exactly one of the two rows is "dir", it goes first when ascending and last
            ' when descending, whatever the column values are.
            If typeX <> typeY Then
                If typeX = "dir" Then Return If(m_SortOrder = SortOrder.Ascending, -1, 1)
                If typeY = "dir" Then Return If(m_SortOrder = SortOrder.Ascending, 1, -1)
            End If

            ' Column 1 compares only the digits in its text: "1,024" becomes 1024, so numbers with
            ' separators sort by value.
            If m_ColumnNumber = 1 Then
                compare_result = GetNumericValue(valueX).CompareTo(GetNumericValue(valueY))
            Else
                ' Shell logical comparison treats runs of digits as numbers, so "file2" sorts
                ' before "file10".
                compare_result = StrCmpLogicalW(valueX, valueY)
            End If

            ' Return the correct result depending on whether we're sorting ascending or descending.
            Return If(m_SortOrder = SortOrder.Ascending, compare_result, -compare_result)
        End Function
    End Class

    Private m_SortingColumn As ColumnHeader = Nothing
    '
    Friend Sub Sort_ListViewColumn(lv As ListView, Optional column As Int32 = -1)
        Dim new_sorting_column As ColumnHeader = lv.Columns(column)

        Dim sort_order As SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            ' Clicking the sorted column again toggles the direction: a "> " mark means it was
            ' ascending, so it now goes descending. Any other case, including a different column,
            ' starts ascending.
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If

            ' Strips the two-character mark from the previously sorted header before the new
            ' header is marked.
            m_SortingColumn.Text = Mid(m_SortingColumn.Text, 3)
        End If

        If sort_order = SortOrder.Ascending Then
            new_sorting_column.Text = "> " & new_sorting_column.Text
        Else
            new_sorting_column.Text = "< " & new_sorting_column.Text
        End If

        ' The sorter is set, used once and removed, so items added later are not re-sorted
        ' automatically.
        lv.ListViewItemSorter = New ListViewComparer(column, sort_order)
        lv.Sort()
        lv.ListViewItemSorter = Nothing
        m_SortingColumn = new_sorting_column
    End Sub
    '
    Friend Sub Sort_ListView_Stop()
        If m_SortingColumn Is Nothing Then Exit Sub
        If m_SortingColumn.Text.StartsWith("> ") Or m_SortingColumn.Text.StartsWith("< ") Then
            m_SortingColumn.Text = Mid(m_SortingColumn.Text, 3)
            m_SortingColumn = Nothing
        End If
    End Sub
    '
    Private Function GetNumericValue(s As String) As Long
        ' Keeps every digit and drops everything else; an empty result counts as 0.
        Dim result As String = ""
        Dim ch As Char
        For Each ch In s
            If Char.IsDigit(ch) Then result &= ch
        Next ch
        Return If(result = "", 0, CType(result, Long))
    End Function
#End Region

End Module
