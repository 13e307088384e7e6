' Drives the real check form against the stand-in server (started on the port of this project's App.config,
' with records of the test's own) and the stand-in browser engine. A timer closes each message box and the
' view dialog and keeps what they said. The user's own registry value is put back after each test.
Public Class CheckTests
    Implements IDisposable

    ''' <summary>
    ''' Expected status column text for a record whose solution field is "no solution", as record 1
    ''' shows in the load test.
    ''' </summary>
    Private Const researched As String = "This problem is being researched"
    ''' <summary>
    ''' Expected status column text for a record that carries solution text, as records 2 and 3 do.
    ''' </summary>
    Private Const solved As String = "A solution has been identified for this problem"
    Private ReadOnly Property key As RegistryKey ' opened anew each time: under mono, the form's closing of its handles ends every handle to the key
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\ElriRel\Error")
        End Get
    End Property
    ''' <summary>
    ''' Read at construction, before any test writes the value, so Dispose can put back the user's
    ''' own list, or remove it when this is Nothing.
    ''' </summary>
    Private ReadOnly saved As Object = key.GetValue("ids")
    ''' <summary>
    ''' The server rereads this file on every request, so lines appended during a test are served
    ''' without a restart.
    ''' </summary>
    Private ReadOnly records As String = IO.Path.GetTempFileName()
    Private ReadOnly server As Process
    ''' <summary>
    ''' Filled by closer_Tick in the order the dialogs appear; tests compare it against the expected
    ''' messages.
    ''' </summary>
    Private ReadOnly shown As New List(Of String)
    Private WithEvents closer As Timer
    Private form As check

    Public Sub New()
        Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
        ' Record dates are dd/mm/yyyy. The markup and entity in record 2 show how the view dialog
        ' renders solution text.
        IO.File.WriteAllLines(records, {"1" & vbTab & "Alpha" & vbTab & "14/03/2008" & vbTab & "no solution",
                                        "2" & vbTab & "Beta" & vbTab & "02/11/2007" & vbTab & "Update <B>Beta</B> &amp; restart.",
                                        "3" & vbTab & "Gamma" & vbTab & "25/12/2007" & vbTab & "Restart Gamma."})
        ' Uses the port of the configured server URL, so the form and the server meet on the same
        ' address.
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("server")).Port
        server = Process.Start("mono", String.Format("""{0}"" {1} ""{2}""", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "server.exe"), port, records))
        ' Polls until a TCP connect succeeds. If the 20-second limit passes, WaitFor returns
        ' quietly, and a dead server then shows up as a failed assertion.
        WaitFor(Function()
                    Try
                        Using New Net.Sockets.TcpClient("127.0.0.1", port)
                        End Using
                        Return True
                    Catch ex As Net.Sockets.SocketException
                        Return False
                    End Try
                End Function)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first so no later tick touches a disposed form. The server may already be
        ' gone, because the error-path test kills it.
        If closer IsNot Nothing Then closer.Dispose()
        If form IsNot Nothing Then form.Dispose()
        If Not server.HasExited Then server.Kill()
        ' Passing False stops DeleteValue from throwing when a test has already removed the value,
        ' as the remove test does.
        If saved Is Nothing Then key.DeleteValue("ids", False) Else key.SetValue("ids", saved, RegistryValueKind.MultiString)
        IO.File.Delete(records)
    End Sub

    ''' <summary>
    ''' The ids go into the registry before the form is built, since the list it loads comes from
    ''' them. The timer starts before Show so dialogs the form opens get closed.
    ''' </summary>
    Private Function Open(ByVal ParamArray ids() As String) As ListView
        key.SetValue("ids", ids, RegistryValueKind.MultiString)
        closer = New Timer With {.Interval = 100, .Enabled = True}
        form = New check()
        form.Show()
        Return form.Controls("ListView")
    End Function

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        ' ToArray takes a copy because closing a dialog changes Application.OpenForms during the
        ' loop.
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(open) open.Modal).ToArray()
            ' Message boxes are found by their private msgbox_text field. Any other modal form is
            ' read as the view dialog and recorded as "title|html".
            Dim message As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            shown.Add(If(message IsNot Nothing, message.GetValue(dialog), dialog.Controls("title").Text & "|" & CType(dialog.Controls("wb"), WebBrowser).DocumentText))
            dialog.Close()
        Next
    End Sub

    Private Sub Press(ByVal button As String)
        ' A modal dialog opened by the click runs its own loop until closer closes it, so Press
        ' returns after the dialog is gone.
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Pumps messages while waiting so the form's timers and events keep running. It never throws
    ''' on timeout.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(20)
        While Not done() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Column(ByVal list As ListView, ByVal index As Integer) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(row) row.SubItems(index).Text).ToArray()
    End Function

    <Fact>
    Public Sub Load_lists_the_known_records_in_registry_order()
        ' Id 9 has no server record and is skipped. The rows keep registry order, not id order.
        Dim list As ListView = Open("2", "9", "1")
        WaitFor(Function() list.Items.Count = 2)
        Assert.Equal({"Beta", "Alpha"}, Column(list, 0))
        Assert.Equal({"02/11/2007", "14/03/2008"}, Column(list, 1))
        Assert.Equal({solved, researched}, Column(list, 2))
    End Sub

    <Fact>
    Public Sub Check_shows_a_record_added_to_the_server()
        ' Id 4 is unknown at load, so only Alpha shows until the record is appended and Check
        ' fetches again.
        Dim list As ListView = Open("4", "1")
        WaitFor(Function() list.Items.Count = 1)
        IO.File.AppendAllText(records, "4" & vbTab & "Delta" & vbTab & "01/01/2008" & vbTab & "no solution" & vbNewLine)
        Press("btn_check")
        WaitFor(Function() list.Items.Count = 2)
        Assert.Equal({"Delta", "Alpha"}, Column(list, 0))
    End Sub

    <Fact>
    Public Sub View_shows_the_solution_with_its_title()
        Dim list As ListView = Open("2")
        WaitFor(Function() list.Items.Count = 1)
        list.Items(0).Selected = True
        Press("btn_view")
        Assert.Equal({"Solution for an error with Beta that occurred on 02/11/2007|<html><body>Update &lt;B&gt;Beta&lt;/B&gt; &amp; restart.</body></html>"}, shown)
    End Sub

    <Fact>
    Public Sub Remove_takes_the_row_and_its_id_away()
        Dim list As ListView = Open("1", "2")
        WaitFor(Function() list.Items.Count = 2)
        list.Items(0).Selected = True
        Press("btn_remove")
        Assert.Equal({"Beta"}, Column(list, 0))
        Assert.Equal({"2"}, key.GetValue("ids"))
        list.Items(0).Selected = True
        Press("btn_remove")
        Assert.Empty(list.Items)
        Assert.Null(key.GetValue("ids"))
    End Sub

    <Fact>
    Public Sub Date_column_sorts_by_date_both_ways()
        Dim list As ListView = Open("1", "2", "3")
        WaitFor(Function() list.Items.Count = 3)
        ' OnColumnClick is protected, so it is invoked to raise ColumnClick as a header click
        ' would.
        Dim click As Reflection.MethodInfo = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        click.Invoke(list, {New ColumnClickEventArgs(1)})
        ' Date order: 02/11/2007, 25/12/2007, 14/03/2008. Plain text order would put Alpha before
        ' Gamma, so the dates must be parsed.
        Assert.Equal({"Beta", "Gamma", "Alpha"}, Column(list, 0))
        click.Invoke(list, {New ColumnClickEventArgs(1)})
        Assert.Equal({"Alpha", "Gamma", "Beta"}, Column(list, 0))
    End Sub

    <Fact>
    Public Sub Done_ends_the_message_loop()
        ' Written directly rather than through Open, so no closer timer runs and Application.Run
        ' owns the form.
        key.SetValue("ids", {"1"}, RegistryValueKind.MultiString)
        form = New check()
        Dim ended As Boolean = True
        ' After 20 seconds the guard closes the form and marks the test failed, so it cannot hang.
        Dim guard As New Timer With {.Interval = 20000, .Enabled = True}
        AddHandler guard.Tick, Sub()
                                   ended = False
                                   form.Close()
                               End Sub
        AddHandler form.Shown, Sub()
                                   WaitFor(Function() CType(form.Controls("ListView"), ListView).Items.Count = 1)
                                   Press("btn_done")
                               End Sub
        Application.Run(form)
        guard.Dispose()
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub Error_paths_give_their_messages()
        Dim list As ListView = Open("1")
        WaitFor(Function() list.Items.Count = 1)
        Press("btn_view")
        Press("btn_remove")
        list.Items(0).Selected = True
        Press("btn_view")
        server.Kill()
        ' Waiting for exit makes sure nothing answers on the port when Check runs.
        server.WaitForExit()
        Press("btn_check")
        ' The connection failure can take time to be reported, so this waits for the fourth
        ' message.
        WaitFor(Function() shown.Count = 4)
        key.DeleteValue("ids")
        Press("btn_check")
        key.SetValue("ids", {"x"}, RegistryValueKind.MultiString)
        Press("btn_check")
        Assert.Equal({"Please select a solution to view", "Please select a solution to remove",
                      "There is currently no solution for this problem, please check again later",
                      "The product failed to connect to the ElriRel server, please check your internet connection",
                      "No errors have been submitted"}, shown.Take(5))
        ' Only the start is checked because the rest comes from the conversion error's own text.
        Assert.StartsWith("Error creating configuration file. Conversion from string ""x""", shown(5))
    End Sub
End Class
