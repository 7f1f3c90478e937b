' Runs frmWSSUpdate against a ListsServer process that the constructor starts for each test and
' Dispose kills, so list changes made by one test's UpdateListItems calls are gone for the next.
' The constructor picks a free port, starts the server under mono with it and waits until it
' accepts connections. GetLists and OpenList press the form's buttons in the order the form needs:
' lists, then a selection, then the schema. The tests then read the grid, the checked columns, the
' CAML and result boxes and the message boxes that Ui recorded.
Imports Xunit
Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports ListsWSUpdate

''' <summary>
''' Each test starts its own stand-in Lists server, with the lists of lists.xml, and answers the
''' form's server prompt with "localhost:port", as the README tells a user to.
''' </summary>
Public Class ListsWSUpdateTests
    Implements IDisposable

    Private prcServer As Process
    Private strServer As String

    Public Sub New()
        ' Port 0 lets the system pick a free port; the listener is stopped again at once so that
        ' the server can bind it.
        Dim tcpFree As New TcpListener(IPAddress.Loopback, 0)
        tcpFree.Start()
        Dim lngPort As Integer = CType(tcpFree.LocalEndpoint, IPEndPoint).Port
        tcpFree.Stop()
        strServer = "localhost:" & lngPort
        ' The quotes keep a path with spaces as one argument; the port follows as the server's
        ' first argument, and the executable is looked for beside the test assembly.
        prcServer = Process.Start(New ProcessStartInfo("mono", _
            Chr(34) & Path.Combine(Path.GetDirectoryName(GetType(ListsWSUpdateTests).Assembly.Location), "ListsServer.exe") & Chr(34) & " " & lngPort) _
            With {.UseShellExecute = False})
        ' Polls every 100 ms until a TCP connection succeeds; a SocketException after ten seconds
        ' is rethrown and fails the test.
        Dim dtmEnd As Date = Now.AddSeconds(10)
        Do
            Try
                Using tcpTry As New TcpClient("localhost", lngPort)
                End Using
                Exit Do
            Catch eConnect As SocketException
                If Now > dtmEnd Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit makes sure the process has ended before the next test starts its own.
        prcServer.Kill()
        prcServer.WaitForExit()
    End Sub

    ''' <summary>Opens the form and gets the lists from the stand-in.</summary>
    Private Function GetLists() As frmWSSUpdate
        Dim frm As New frmWSSUpdate()
        frm.Show()
        ' Queued before the click, because the server prompt opens inside it and Ui's timer types
        ' the answer.
        Ui.Answers.Enqueue(strServer)
        frm.btnGetLists.PerformClick()
        Return frm
    End Function

    ''' <summary>Opens the form, gets the lists, selects one and gets its schema.</summary>
    Private Function OpenList(ByVal strList As String) As frmWSSUpdate
        Dim frm As frmWSSUpdate = GetLists()
        frm.lstLists.SelectedItem = strList
        frm.btnGetSchema.PerformClick()
        Return frm
    End Function

    Private Shared Function Items(ByVal frm As frmWSSUpdate) As DataTable
        Return CType(frm.dgItems.DataSource, DataSet).Tables("Items")
    End Function

    Private Shared Function Checked(ByVal frm As frmWSSUpdate) As String
        ' Each checked item reads "field (display name)", so the result looks like "ID (ID),
        ' Status (Status)".
        Return String.Join(", ", frm.lstColumns.CheckedItems.Cast(Of Object)())
    End Function

    <Fact>
    Public Sub GetListsFillsTheListBox()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = GetLists()
                   Assert.Equal({"Tasks", "Contacts"}, frm.lstLists.Items.Cast(Of String)())
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub GetListsShowsAWrongServerAndPromptsAgainAfter404()
        Ui.Run(Sub()
                   Dim frm As New frmWSSUpdate()
                   frm.Show()
                   ' Nothing listens on port 1, so the connection is refused; that WebException
                   ' has no HTTP response, passes CallMethod unchanged and is shown as a Web
                   ' Service Exception.
                   Ui.Answers.Enqueue("localhost:1")
                   frm.btnGetLists.PerformClick()
                   Assert.StartsWith("Web Service Exception: ", Ui.Messages.Single())

                   frm = New frmWSSUpdate()
                   frm.Show()
                   ' The server answers the first path with 404. The second answer is used by the
                   ' second click, and the empty queue at the end shows that the prompt appeared
                   ' again.
                   Ui.Answers.Enqueue(strServer & "/nosuch")
                   Ui.Answers.Enqueue(strServer)
                   frm.btnGetLists.PerformClick()
                   ' Messages is not cleared between the two forms, so the 404 message is entry 1.
                   Assert.Contains("404", Ui.Messages(1))
                   frm.btnGetLists.PerformClick()
                   Assert.Empty(Ui.Answers)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectingAListFillsItsDetails()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = GetLists()
                   ' Get Schema stays disabled until a list is selected.
                   Assert.False(frm.btnGetSchema.Enabled)
                   frm.lstLists.SelectedIndex = 0
                   ' Selecting index 0 fills the ID, title, description and default view URL of
                   ' Tasks without another button press.
                   Assert.Equal("{6F1E2A3B-4C5D-4E6F-8A9B-0C1D2E3F4A5B}", frm.txtName.Text)
                   Assert.Equal("Tasks", frm.txtTitle.Text)
                   Assert.Equal("Team Tasks", frm.txtDescription.Text)
                   Assert.Equal("/Lists/Tasks/AllItems.aspx", frm.txtURL.Text)
                   Assert.True(frm.btnGetSchema.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub GetSchemaMarksTheDefaultViewsDataColumns()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   Assert.Equal("{A1B2C3D4-E5F6-4711-8899-AABBCCDDEEFF}", frm.txtView.Text)
                   Assert.Equal({"ID (ID)", "Status (Status)", "Priority (Priority)", "DueDate (Due Date)"}, _
                                frm.lstColumns.Items.Cast(Of String)())
                   ' Only the default view's fields are checked: Priority is a column of the list
                   ' but not of the view.
                   Assert.Equal("ID (ID), Status (Status), DueDate (Due Date)", Checked(frm))
                   ' Index 3 is DueDate; its field attributes, including ColName, fill lstAttribs.
                   frm.lstColumns.SelectedIndex = 3
                   Assert.Contains("ColName=""datetime1""", frm.lstAttribs.Items.Cast(Of String)())
                   frm.btnMarkAll.PerformClick()
                   Assert.Equal(4, frm.lstColumns.CheckedItems.Count)
                   frm.btnClearAll.PerformClick()
                   Assert.Equal(0, frm.lstColumns.CheckedItems.Count)
                   ' With no column checked, Get Items is disabled.
                   Assert.False(frm.btnGetItems.Enabled)
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub GetSchemaFollowsTheFieldFilters()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   ' Without the view, every data column starts checked.
                   frm.chkGetView.Checked = False
                   frm.tabMain.SelectedTab = frm.pagGetCollection
                   frm.btnGetSchema.PerformClick()
                   Assert.Equal("ID (ID), Status (Status), Priority (Priority), DueDate (Due Date)", Checked(frm))
                   ' Changing a filter checkbox reloads the columns at once; clearing chkAddID
                   ' unchecks ID.
                   frm.chkAddID.Checked = False
                   Assert.Equal("Status (Status), Priority (Priority), DueDate (Due Date)", Checked(frm))
                   frm.chkGetView.Checked = True
                   ' With the view back and non-data fields shown, Title, LinkTitle, Modified and
                   ' Created join the list, and the view's LinkTitle is checked.
                   frm.chkDataOnly.Checked = False
                   Assert.Equal({"ID (ID)", "Title (Title)", "LinkTitle (Title)", "Status (Status)", "Priority (Priority)", _
                                 "DueDate (Due Date)", "Modified (Modified)", "Created (Created)"}, _
                                frm.lstColumns.Items.Cast(Of String)())
                   Assert.Equal("ID (ID), LinkTitle (Title), Status (Status), DueDate (Due Date)", Checked(frm))
               End Sub)
    End Sub

    <Fact>
    Public Sub PopulateFillsTheGridWithTheCheckedColumns()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   frm.btnGetItems.PerformClick()
                   Dim dtItems As DataTable = Items(frm)
                   ' The grid gets only the checked columns, in list order.
                   Assert.Equal({"ID", "Status", "DueDate"}, dtItems.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
                   Assert.Equal(3, dtItems.Rows.Count)
                   Assert.Equal("In Progress", dtItems.Rows(1)("Status"))
                   Assert.True(frm.btnSubmit.Enabled)
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub PopulateWarnsWhenTheGridIsNotUpdatable()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   ' Dropping ID and using display names breaks both conditions for an updatable
                   ' grid, which gives one warning each.
                   frm.lstColumns.SetItemChecked(0, False)
                   frm.chkUseDisplayName.Checked = True
                   frm.btnGetItems.PerformClick()
                   Assert.Equal(2, Ui.Messages.Count)
                   Assert.StartsWith("DataGrid not Updatable: The DataGrid must include the ID column", Ui.Messages(0))
                   Assert.StartsWith("DataGrid not Updatable: DataGrid column names don't match", Ui.Messages(1))
                   ' With ID gone, the columns are Status and DueDate, so column 1 carries
                   ' DueDate's display name.
                   Assert.Equal("Due Date", Items(frm).Columns(1).ColumnName)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubmitSendsTheEditsAndRefreshShowsThem()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   frm.btnGetItems.PerformClick()
                   Dim dtItems As DataTable = Items(frm)
                   ' One update, one delete (row 2 holds ID 3) and one new row with no ID make a
                   ' batch of three methods.
                   dtItems.Rows(0)("Status") = "Deferred"
                   dtItems.Rows(2).Delete()
                   dtItems.Rows.Add(Nothing, "Not Started", "2027-02-01 00:00:00")
                   frm.btnSubmit.PerformClick()

                   Assert.Contains("diffgr:hasChanges=""modified""", frm.txtDiffGram.Text)
                   Assert.Equal(frm.txtDiffGram.Text, File.ReadAllText(Path.Combine(Application.StartupPath, "DiffGram.xml")))
                   Assert.Contains("Cmd='Update'>", frm.txtCAML.Text)
                   Assert.Contains("Cmd='New'>", frm.txtCAML.Text)
                   ' The CAML text is indented, so the Delete's ID field follows a CRLF and four
                   ' spaces.
                   Assert.Contains("Cmd='Delete'>" & vbCrLf & "    <Field Name='ID'>3</Field>", frm.txtCAML.Text)
                   Assert.Equal(3, CountOf(frm.txtResult.Text, "<ErrorCode>0x00000000</ErrorCode>"))
                   Assert.False(frm.btnSendCAML.Enabled)
                   Assert.Empty(Ui.Messages)

                   frm.tabMain.SelectedTab = frm.pagGetItems
                   frm.btnRefreshGrid.PerformClick()
                   dtItems = Items(frm)
                   ' The new item got ID 4, not 3: the server takes one more than the highest
                   ' existing ID, so the New ran while item 3 still existed.
                   Assert.Equal({"1 Deferred", "2 In Progress", "4 Not Started"}, _
                                dtItems.Rows.Cast(Of DataRow)().Select(Function(r) r("ID") & " " & r("Status")))
               End Sub)
    End Sub

    <Fact>
    Public Sub SubmitDeletesRowItems1BesideRowItems10()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   frm.btnGetItems.PerformClick()
                   Dim dtItems As DataTable = Items(frm)
                   ' Deleting ID 1 and adding nine rows makes a batch of ten methods, so method
                   ' numbers 1 and 10 both occur; the Delete must still carry item ID 1.
                   dtItems.Rows(0).Delete()
                   For lngCount As Integer = 1 To 9
                       dtItems.Rows.Add(Nothing, "Not Started", "2027-02-01 00:00:00")
                   Next
                   frm.btnSubmit.PerformClick()
                   Assert.Contains("Cmd='Delete'>" & vbCrLf & "    <Field Name='ID'>1</Field>", frm.txtCAML.Text)
                   Assert.Equal(10, CountOf(frm.txtResult.Text, "<ErrorCode>0x00000000</ErrorCode>"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SubmitAfterFailedPopulateSaysThereAreNoChanges()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   ' With a list name that the server cannot find, the items call fails and the
                   ' form reports a List Generation Exception.
                   frm.txtName.Text = "NoSuchList"
                   frm.btnGetItems.PerformClick()
                   Assert.StartsWith("List Generation Exception: ", Ui.Messages.Single())
                   ' With no items loaded, there is nothing to submit.
                   frm.btnSubmit.PerformClick()
                   Assert.Equal("No Changes Made: There are no DataSet changes to submit.", Ui.Messages(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub SubmitWithoutEditsSaysSo()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Tasks")
                   frm.btnGetItems.PerformClick()
                   frm.btnSubmit.PerformClick()
                   Assert.Equal("No Changes Made: There are no DataSet changes to submit.", Ui.Messages.Single())
                   ' No changes means no DiffGram.xml is written.
                   Assert.False(File.Exists(Path.Combine(Application.StartupPath, "DiffGram.xml")))
               End Sub)
    End Sub

    <Fact>
    Public Sub SendEditedCamlSendsTheEditedBatch()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Contacts")
                   frm.tabMain.SelectedTab = frm.pagCAML
                   ' The batch is typed straight into the CAML box; editing it enables Send CAML.
                   frm.txtCAML.Text = "<Batch><Method ID='1' Cmd='Update'><Field Name='ID'>2</Field>" & _
                       "<Field Name='Company'>Contoso</Field></Method></Batch>"
                   Assert.True(frm.btnSendCAML.Enabled)
                   frm.btnSendCAML.PerformClick()
                   ' Result rows name fields with the ows_ prefix, so the new company shows as
                   ' ows_Company.
                   Assert.Contains("ows_Company=""Contoso""", frm.txtResult.Text)
                   Assert.False(frm.btnSendCAML.Enabled)
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub SendEditedCamlReportsBadXmlAndFailedMethods()
        Ui.Run(Sub()
                   Dim frm As frmWSSUpdate = OpenList("Contacts")
                   frm.tabMain.SelectedTab = frm.pagCAML
                   ' Malformed XML is reported as a CAML document error.
                   frm.txtCAML.Text = "<Batch><Method"
                   frm.btnSendCAML.PerformClick()
                   Assert.StartsWith("Error Processing CAML Document: ", Ui.Messages.Single())

                   ' Item 9 does not exist, so the second method fails with 0x81020016 while the
                   ' first succeeds, and the form reports the batch as failed.
                   frm.txtCAML.Text = "<Batch><Method ID='1' Cmd='Update'><Field Name='ID'>2</Field></Method>" & _
                       "<Method ID='2' Cmd='Delete'><Field Name='ID'>9</Field></Method></Batch>"
                   frm.btnSendCAML.PerformClick()
                   Assert.StartsWith("CAML Update Error: The UpdateListItems Web method reported one or more errors.", Ui.Messages(1))
                   Assert.Contains("0x81020016", frm.txtResult.Text)

                   ' An empty batch yields no Results and so no error message: the count stays at
                   ' 2.
                   frm.txtCAML.Text = "<Batch></Batch>"
                   frm.btnSendCAML.PerformClick()
                   Assert.Equal(2, Ui.Messages.Count)
               End Sub)
    End Sub

    Private Shared Function CountOf(ByVal strText As String, ByVal strPart As String) As Integer
        ' Removing every occurrence shortens the text by the count times the part's length; for
        ' example, three 33-character ErrorCode elements remove 99 characters, and 99 \ 33 = 3.
        Return (strText.Length - strText.Replace(strPart, "").Length) \ strPart.Length
    End Function
End Class
