Imports Microsoft.Win32

Public Class check
    ''' <summary>
    ''' Writable handle to the per-user key that holds the "ids" list. OpenSubKey gives Nothing if
    ''' the key is absent, so load_solutions recreates the key and reopens it before any read.
    ''' </summary>
    Dim configloc As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\ElriRel\Error", True)
    ''' <summary>
    ''' Id of the request currently loading. The next_id step looks for this value in the stored
    ''' list to pick the following id; -1 means none has started.
    ''' </summary>
    Dim cid As Integer = -1
    Private m_SortingColumn As ColumnHeader
    Private lvItem As ListViewItem
    ''' <summary>
    ''' Holds "&gt;" after an ascending sort and "&lt;" after a descending one, so a repeated click
    ''' on the same column can flip the order.
    ''' </summary>
    Private csortorder As String
    ''' <summary>
    ''' total is the length of the stored list, empty entries included. count is how many ids have
    ''' been requested so far. Together they drive the progress bar.
    ''' </summary>
    Dim total As Integer = 0
    Dim count As Integer = 0

    Private Sub check_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        load_solutions()
    End Sub

    ''' <summary>
    ''' Starts a chain of page loads. This method requests only the first non-empty id, and each
    ''' finished page in wb_DocumentCompleted requests the next one. btn_check reruns it to rebuild
    ''' the list from scratch.
    ''' </summary>
    Public Sub load_solutions()
        total = 0
        count = 0
        cid = -1
        ListView.Items.Clear()

        Dim conf_file As RegistryKey
        Dim conf_section As RegistryKey
        Try
            conf_section = Registry.CurrentUser.OpenSubKey("Software", True)
            ' CreateSubKey opens the key if it already exists, so the path is ensured without
            ' touching stored values. configloc is then reopened, since it may have been Nothing
            ' since construction.
            conf_file = conf_section.CreateSubKey("ElriRel\Error")
            conf_file.Close()
            conf_section.Close()
            If configloc IsNot Nothing Then configloc.Close()
            configloc = Registry.CurrentUser.OpenSubKey("Software\ElriRel\Error", True)
        Catch ex As Exception
            error_report.errors.handle_error(ex, Application.ProductName, Application.ProductVersion, "Error creating configuration folder.")
            If MessageBox.Show("Error creating configuration folder. " & ex.Message & vbCrLf & "Do you want to shut down " & Application.ProductName, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = MsgBoxResult.Yes Then
                Application.Exit()
            End If
            ' Without a usable key nothing below can run, so the method stops here even if the
            ' user declines to exit.
            Exit Sub
        End Try

        Try
            If configloc.GetValue("ids") Is Nothing Then
                MsgBox("No errors have been submitted", MsgBoxStyle.Information)
            Else
                Dim regids() As String = configloc.GetValue("ids")
                ' The ratio's denominator stays fixed for the whole run: with 4 entries, the first
                ' page shows 1/4, i.e. 25 percent.
                total = regids.Length
                For Each regid As String In regids
                    If regid <> "" Then
                        cid = CInt(regid)
                        count = count + 1
                        wb.Navigate(ConfigurationManager.AppSettings("server") & "solution.php?id=" & regid)
                        ' Only one navigation is pending at a time, so the loop stops at the first
                        ' id; the rest are reached one by one from wb_DocumentCompleted.
                        Exit Sub
                    End If
                Next
                MsgBox("No errors have been submitted", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            error_report.errors.handle_error(ex, Application.ProductName, Application.ProductVersion, "Error creating configuration file.")
            If MessageBox.Show("Error creating configuration file. " & ex.Message & vbCrLf & "Do you want to shut down " & Application.ProductName, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = MsgBoxResult.Yes Then
                Application.Exit()
            End If
        End Try

    End Sub

    Private Sub wb_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wb.DocumentCompleted
        ' A page without the title "Solution" is treated as a failed connection, and no further id
        ' is requested.
        If wb.Document.Title = "Solution" Then
            ProgressBar.Visible = True
            ' Assigning to the Integer Value rounds the ratio: 1 of 3 gives 33.33, stored as 33.
            ProgressBar.Value = (count / total) * 100

            Try
                ' A "not found" body adds no row, but control still falls to next_id, so the
                ' remaining ids are fetched.
                If wb.Document.Body.InnerText <> "not found" Then
                    Dim wbhtml As String = wb.Document.Body.InnerHtml
                    Dim x As Integer
                    Dim y As Integer

                    Dim product, solution As String
                    product = ""

                    x = wbhtml.IndexOf("<PRODUCT>")
                    y = wbhtml.IndexOf("</PRODUCT>")
                    If x > -1 And y > -1 Then
                        ' IndexOf is zero-based while Mid is one-based, so the text starts at x +
                        ' 9 + 1 for the 9-character tag. For "<PRODUCT>abc</PRODUCT>", x = 0 and y
                        ' = 12 give Mid(wbhtml, 10, 3) = "abc".
                        product = Mid(wbhtml, x + 10, y - (x + 9))
                    Else
                        ' A page missing any of the three tag pairs adds no row and moves on to
                        ' the next id.
                        GoTo next_id
                    End If

                    Dim edate As String = ""
                    x = wbhtml.IndexOf("<DATE>")
                    y = wbhtml.IndexOf("</DATE>")
                    If x > -1 And y > -1 Then
                        ' Same arithmetic for the 6-character "<DATE>" tag.
                        edate = Mid(wbhtml, x + 7, y - (x + 6))
                    Else
                        GoTo next_id
                    End If

                    solution = ""
                    x = wbhtml.IndexOf("<SOLUTION>")
                    y = wbhtml.IndexOf("</SOLUTION>")
                    If x > -1 And y > -1 Then
                        ' Same arithmetic for the 10-character "<SOLUTION>" tag.
                        solution = Mid(wbhtml, x + 11, y - (x + 10))
                    Else
                        GoTo next_id
                    End If

                    ' Other methods rely on the subitem order. Subitem 1 is sorted as a date by
                    ' ListViewComparer, and subitem 2 is matched by exact text in btn_view_Click.
                    ' Subitem 3 holds the id read by btn_remove_Click, and subitem 4 keeps the raw
                    ' solution for viewing.
                    Dim lvItem As ListViewItem = New ListViewItem(product)
                    lvItem.SubItems.Add(edate)
                    If solution = "no solution" Then
                        lvItem.SubItems.Add("This problem is being researched")
                    Else
                        ' btn_view_Click compares against this exact sentence, so both must change
                        ' together.
                        lvItem.SubItems.Add("A solution has been identified for this problem")
                    End If
                    lvItem.SubItems.Add(CStr(cid))
                    lvItem.SubItems.Add(solution)
                    ListView.Items.Add(lvItem)
                End If
            Catch ex As Exception
                error_report.errors.handle_error(ex, Application.ProductName, Application.ProductVersion, "Error processing solution.")
                If MessageBox.Show("Error processing solution. " & ex.Message & vbCrLf & "Do you want to shut down " & Application.ProductName, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = MsgBoxResult.Yes Then
                    Application.Exit()
                End If
            End Try

' This step is also reached after a caught parse error, so one bad page does not stop the chain.
next_id:
            Try
                ' The list is read again from the registry, so this step sees any change made
                ' since the chain started.
                Dim regids() As String = configloc.GetValue("ids")
                Dim found As Boolean = False
                For Each regid As String In regids
                    If regid <> "" Then
                        ' Every entry equal to cid sets found, so duplicates of the current id are
                        ' passed over. If cid is no longer in the list, nothing more is requested.
                        If CDbl(regid) = cid Then
                            found = True
                        Else
                            If found = True Then
                                cid = CInt(regid)
                                count = count + 1
                                wb.Navigate(ConfigurationManager.AppSettings("server") & "solution.php?id=" & regid)
                                Exit Sub
                            End If
                        End If
                    End If
                Next
                ' Reached when no id follows cid, which ends the chain.
                ProgressBar.Visible = False
            Catch ex As Exception
                error_report.errors.handle_error(ex, Application.ProductName, Application.ProductVersion, "Error searching for next solution.")
                If MessageBox.Show("Error searching for next solution. " & ex.Message & vbCrLf & "Do you want to shut down " & Application.ProductName, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = MsgBoxResult.Yes Then
                    Application.Exit()
                End If
            End Try
        Else
            MsgBox("The product failed to connect to the ElriRel server, please check your internet connection", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub btn_remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_remove.Click
        Try
            If ListView.SelectedItems.Count > 0 Then
                Dim selected_id As Integer = CInt(ListView.SelectedItems(0).SubItems(3).Text)

                Dim regids() As String = configloc.GetValue("ids")
                Dim regnid() As String = Nothing
                Dim regid_count As Integer = 0

                ' Keeps each non-empty entry except those matching the selected id, so all
                ' duplicates of it are dropped and empty entries are discarded.
                For Each regid As String In regids
                    If regid <> "" Then
                        If CDbl(regid) <> selected_id Then
                            regid_count = regid_count + 1
                            Array.Resize(regnid, regid_count)
                            regnid(regid_count - 1) = regid
                        End If
                    End If
                Next
                ' regnid stays Nothing when no entry survives. The value is then deleted, so
                ' load_solutions reports that no errors were submitted.
                If regnid Is Nothing Then
                    configloc.DeleteValue("ids")
                Else
                    configloc.SetValue("ids", regnid, RegistryValueKind.MultiString)
                End If

                Dim x As Integer = 0
                ' Only the first row with this id leaves the view, though every matching entry
                ' left the registry.
                While x < ListView.Items.Count
                    If CDbl(ListView.Items(x).SubItems(3).Text) = selected_id Then
                        ListView.Items(x).Remove()
                        Exit While
                    End If
                    x = x + 1
                End While
            Else
                MsgBox("Please select a solution to remove", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            error_report.errors.handle_error(ex, Application.ProductName, Application.ProductVersion, "Error removing solution.")
            If MessageBox.Show("Error removing solution. " & ex.Message & vbCrLf & "Do you want to shut down " & Application.ProductName, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = MsgBoxResult.Yes Then
                Application.Exit()
            End If
        End Try
    End Sub

    Private Sub btn_done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_done.Click
        ' Closes the whole application, not just this form.
        Application.Exit()
    End Sub

    Private Sub btn_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_view.Click
        If ListView.SelectedItems.Count > 0 Then
            If ListView.SelectedItems(0).SubItems(2).Text = "A solution has been identified for this problem" Then
                Dim solution As String = ListView.SelectedItems(0).SubItems(4).Text
                ' The text came from InnerHtml, so entities are decoded first and then encoded
                ' once. The solution shows literally rather than as markup, without double
                ' encoding.
                view.wb.DocumentText = "<html><body>" & Net.WebUtility.HtmlEncode(Net.WebUtility.HtmlDecode(solution)) & "</body></html>"
                view.title.Text = "Solution for an error with " & ListView.SelectedItems(0).SubItems(0).Text & " that occurred on " & ListView.SelectedItems(0).SubItems(1).Text
                view.ShowDialog()
            Else
                MsgBox("There is currently no solution for this problem, please check again later", MsgBoxStyle.Information)
            End If
        Else
            MsgBox("Please select a solution to view", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub ListView_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView.ColumnClick
        Dim clickedCol As ColumnHeader = Me.ListView.Columns(e.Column)
        Dim newSortingOrder As SortOrder
        ' The first click, or a click on a different column, sorts ascending. Repeated clicks on
        ' the same column alternate: ascending, descending, ascending.
        If (m_SortingColumn Is Nothing) Then
            newSortingOrder = SortOrder.Ascending
        Else
            If (clickedCol.Equals(m_SortingColumn)) Then
                If csortorder = ">" Then
                    newSortingOrder = SortOrder.Descending
                Else
                    newSortingOrder = SortOrder.Ascending
                End If
            Else
                newSortingOrder = SortOrder.Ascending
            End If
        End If
        Me.m_SortingColumn = clickedCol

        If newSortingOrder = SortOrder.Ascending Then
            csortorder = ">"
        Else
            csortorder = "<"
        End If

        ' A new comparer is built per click because column and order are fixed at construction.
        Me.ListView.ListViewItemSorter = New ListViewComparer(e.Column, newSortingOrder)
        Me.ListView.Sort()
    End Sub

    Private Sub btn_check_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_check.Click
        load_solutions()
    End Sub
End Class
