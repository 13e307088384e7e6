''' <summary>
''' Orders ListView rows by the text of one subitem, using the column and direction given at
''' construction; check builds a new one on each column click. Missing subitems compare as empty
''' text. Comparison is by string, so ids in column 3 place "10" before "9".
''' </summary>
Class ListViewComparer
    Implements IComparer
    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder

    Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
        ' Initialize the column number and sort order.
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item_x As ListViewItem = CType(x, ListViewItem)
        Dim item_y As ListViewItem = CType(y, ListViewItem)

        ' Get the sub-item values.
        Dim string_x As String
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' For column 1, two 10-character values are rearranged as characters 7–10, then 4–5, then
        ' 1–2. Text laid out as day, month and four-digit year therefore compares year first.
        If m_ColumnNumber = 1 Then
            If string_x.Length = 10 And string_y.Length = 10 Then
                string_x = Mid(string_x, 7) & Mid(string_x, 4, 2) & Mid(string_x, 1, 2)
                string_y = Mid(string_y, 7) & Mid(string_y, 4, 2) & Mid(string_y, 1, 2)
            End If
        End If

        ' Compare them.
        If m_SortOrder = SortOrder.Ascending Then
            Return String.Compare(string_x, string_y)
        Else
            ' Swapping the arguments reverses the result for descending order.
            Return String.Compare(string_y, string_x)
        End If
    End Function
End Class
