' A Windows Forms client that reads and edits lists on a SharePoint site through the Lists web
' service proxy. Get Lists fills a list box from GetListCollection. Get Schema filters the chosen
' list's fields into a checked list. Get Items loads matching rows into a DataSet bound to a
' DataGrid. Submit writes the DataSet's changes to a DiffGram file, turns that file into a CAML
' batch and sends it with UpdateListItems. Form-level fields carry state between these steps, and
' each step needs the earlier one: a selected list, checked columns, then a loaded and changed
' grid.
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web.Services
Imports ListsWSUpdate.SharePoint
Imports System.Xml
Imports System.Text
Imports System.Environment

Public Class frmWSSUpdate
    Inherits System.Windows.Forms.Form

#Region "Class-level declarations"

    ''' <summary>
    ''' One proxy serves the whole session. Its Url is rewritten from the default Url at each
    ''' prompt, which appears until the lists load.
    ''' </summary>
    Dim prxListWS As New ListsWSUpdate.SharePoint.Lists()
    ''' <summary>
    ''' Captured once from the proxy before any prompt, so each new server name replaces "localhost"
    ''' in the original URL rather than in a URL already rewritten.
    ''' </summary>
    Dim strDefaultUrl As String = prxListWS.Url
    ''' <summary>
    ''' Holds the single "Items" table bound to the grid; Nothing until the first successful item
    ''' load, which is why ResetLists and btnSubmit_Click test it first.
    ''' </summary>
    Dim dsItems As DataSet
    Dim strComputer As String = SystemInformation.ComputerName
    ''' <summary>
    ''' Empty means no server has answered yet; btnGetLists_Click prompts only while it is empty and
    ''' clears it again on a 404 error.
    ''' </summary>
    Dim strWSSvDir As String
    Dim strCaption As String = "Windows SharePoint Services Lists Web Service Client"
    Dim strListName As String
    ''' <summary>
    ''' Rows follow lstLists order, so a selected index in lstLists reads the matching row; columns
    ''' 0 to 3 hold the attribute texts copied in btnGetLists_Click.
    ''' </summary>
    Dim astrList(1, 4) As String
    ''' <summary>
    ''' Rows are ReDim'd to the count of schema fields. Each row holds the "Attribute="value""
    ''' strings for one kept field: 16 columns, more when a field has more attributes.
    ''' </summary>
    Dim astrCols(1, 15) As String
    ''' <summary>
    ''' Set while code writes txtCAML or reloads the grid, so txtCAML_TextChanged can tell
    ''' programmatic text from user edits.
    ''' </summary>
    Dim blnLoading As Boolean

#End Region

#Region "Form Entry Point to get Schema, Items, and to Submit Changes"

    ''' <summary>
    ''' Fetches every list on the server and fills lstLists, prompting for the server first if none
    ''' is set. Any failure shows a message box; the schema button stays disabled until a list is
    ''' selected.
    ''' </summary>
    Private Sub btnGetLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLists.Click
        Dim lngCount As Integer
        Dim nodeList As Xml.XmlNode
        Dim nodeRet As Xml.XmlNode
        Dim strMsg As String

        Try
            lstLists.Items.Clear()
            Cursor = Cursors.WaitCursor

            ' Runs as the signed-in Windows user, and a call that takes more than 30 seconds is
            ' abandoned and lands in the Catch block.
            prxListWS.Credentials = System.Net.CredentialCache.DefaultCredentials
            prxListWS.Timeout = 30000

            ' The prompt appears only while no server is set, so the message asks for a new
            ' session to change a server that answered.
            If strWSSvDir = "" Then
                strMsg = "Type the ComputerName[/VirtualDirectory] for your Windows SharePoint " & _
                    "Services site and click OK. The default is 'localhost'. " & _
                    "Start another session to change the server."
                strWSSvDir = InputBox(strMsg, "WSS Server Name/VirtualDirectory", "localhost")
                prxListWS.Url = Replace(strDefaultUrl, "localhost", strWSSvDir)
            End If

            ' Each child node of the returned element is one list; its attributes are read below
            ' by position, not by name.
            nodeList = prxListWS.GetListCollection   'Invoke Web method
            ' ReDim without Preserve drops the previous server's rows, leaving one spare row past
            ' the last list.
            ReDim astrList(nodeList.ChildNodes.Count, 4)

            For lngCount = 0 To nodeList.ChildNodes.Count - 1
                nodeRet = nodeList.ChildNodes.Item(lngCount)
                With nodeRet
                    ' Attributes are taken by index 2, 3, 4 and 1, so the array depends on the
                    ' attribute order the service returns.
                    astrList(lngCount, 0) = .Attributes.Item(2).InnerText    'ID
                    astrList(lngCount, 1) = .Attributes.Item(3).InnerText    'Name
                    astrList(lngCount, 2) = .Attributes.Item(4).InnerText    'Title
                    astrList(lngCount, 3) = .Attributes.Item(1).InnerText    'DefaultViewUrl
                    lstLists.Items.Add(astrList(lngCount, 1))
                End With
            Next lngCount

            Me.Text = strCaption
            ' A new list collection invalidates any columns, attributes or grid rows shown for an
            ' earlier list.
            ResetLists()

        Catch eApp As Exception
            Cursor = Cursors.Default
            MsgBox(eApp.Message, MsgBoxStyle.Exclamation, "Web Service Exception")
            ' Only a 404 clears the server name, so the next click prompts again; other errors
            ' keep the server and retry it as is.
            If InStr(eApp.Message, "404") > 0 Then
                strWSSvDir = ""
            End If
        Finally
            ' Runs on success too, because a fresh list box has no selection yet.
            btnGetSchema.Enabled = False
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Empties the column and attribute boxes and the grid's rows while keeping the DataSet and its
    ''' binding, so a later load replaces it cleanly.
    ''' </summary>
    Private Sub ResetLists()
        lstColumns.Items.Clear()
        lstAttribs.Items.Clear()
        If Not (dsItems Is Nothing) Then
            dsItems.Clear()
            dgItems.Refresh()
        End If
    End Sub

#End Region

#Region "Form Entry Point to get Schema, Items, and to Submit Changes"

    ''' <summary>
    ''' Copies the selected row of astrList into the detail text boxes; txtName supplies the list
    ''' identifier that every later web method call passes.
    ''' </summary>
    Private Sub lstLists_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLists.SelectedIndexChanged
        Dim lngIndex As Integer

        lngIndex = lstLists.SelectedIndex
        If lngIndex >= 0 Then 'Get Collection Page
            txtName.Text = astrList(lngIndex, 0)
            txtTitle.Text = astrList(lngIndex, 1)
            txtDescription.Text = astrList(lngIndex, 2)
            txtURL.Text = astrList(lngIndex, 3)

            btnGetSchema.Enabled = True
            Me.Text = strCaption & " - " & txtTitle.Text
            ' Changing the list discards the previous list's schema and items.
            ResetLists()
        Else
            btnGetSchema.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the list schema and adds one checked-list entry per kept field, "Name (DisplayName)",
    ''' storing that field's attributes in astrCols at the same index. It is also called directly by
    ''' the check box handlers to rebuild the list after an option changes.
    ''' </summary>
    Private Sub btnGetSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSchema.Click
        Dim blnData As Boolean
        Dim lngCount1 As Integer
        Dim lngCount2 As Integer
        Dim lngIndex As Integer
        Dim strListField As String
        Dim strName As String
        Dim nodeAttribs As Xml.XmlNode
        Dim nodeSchema As Xml.XmlNode
        Dim xnodeItem As XmlNode

        Try
            Cursor = Cursors.WaitCursor
            lstColumns.Items.Clear()

            ' With the view option the schema sits two levels down and the view's fields are read
            ' afterwards; otherwise the schema is the first child of GetList's result.
            If chkGetView.Checked Then   'get schema and default view fields
                xnodeItem = prxListWS.GetListAndView(txtName.Text, "")
                nodeSchema = xnodeItem.FirstChild.FirstChild
            Else
                xnodeItem = prxListWS.GetList(txtName.Text)
                nodeSchema = xnodeItem.FirstChild        'get schema
            End If
            ' One row per schema field, though only kept fields fill rows from index 0 upward
            ' through lngIndex.
            ReDim astrCols(nodeSchema.ChildNodes.Count, 15)

            ' blnData True means the field is skipped. The inner loop stops at the first attribute
            ' that decides, so attribute order matters.
            For lngCount1 = 0 To nodeSchema.ChildNodes.Count - 1
                nodeAttribs = nodeSchema.ChildNodes.Item(lngCount1)
                With nodeAttribs
                    blnData = False
                    For lngCount2 = 0 To nodeAttribs.Attributes.Count - 1
                        ' A Hidden="TRUE" attribute skips the field in either mode, but only if it
                        ' comes before the attribute that decided otherwise.
                        If .Attributes.Item(lngCount2).Name = "Hidden" And _
                            .Attributes.Item(lngCount2).InnerText = "TRUE" Then
                            blnData = True
                            Exit For
                        End If
                        'add only data columns if requested
                        If chkDataOnly.Checked Then
                            ' In data-only mode every attribute first marks the field as skipped.
                            ' Only an attribute whose value is "tp_ID" with Include ID checked, or
                            ' a ColName not starting with "tp_", can keep it.
                            If chkAddID.Checked And _
                                .Attributes.Item(lngCount2).InnerText = "tp_ID" Then
                                blnData = False
                                Exit For
                            Else
                                blnData = True
                            End If
                            ' Example: ColName="nvarchar3" keeps the field, ColName="nvarchar1"
                            ' skips it, and ColName="tp_Author" falls through, leaving the field
                            ' skipped unless a later attribute keeps it.
                            If .Attributes.Item(lngCount2).Name = "ColName" And Not _
                                       (Mid(.Attributes.Item(lngCount2).InnerText, 1, 3) = "tp_") Then
                                If .Attributes.Item(lngCount2).InnerText = "nvarchar1" Then
                                    'skip site columns
                                    blnData = True
                                Else
                                    blnData = False
                                End If
                                Exit For
                            End If
                        End If
                    Next lngCount2

                    'if not hidden or extraneous, list attributes and copy name and display name
                    If Not blnData Then
                        ' A field with more than 16 attributes widens every row to hold them.
                        If nodeAttribs.Attributes.Count > UBound(astrCols, 2) + 1 Then
                            ' Only the last dimension may change with Preserve, which is the one
                            ' widened here, so rows already filled keep their strings.
                            ReDim Preserve astrCols(UBound(astrCols, 1), nodeAttribs.Attributes.Count - 1)
                        End If
                        ' strName is set only when a Name attribute exists; otherwise it keeps the
                        ' previous field's value.
                        For lngCount2 = 0 To nodeAttribs.Attributes.Count - 1
                            astrCols(lngIndex, lngCount2) = .Attributes.Item(lngCount2).Name & "=" & _
                            Chr(34) & .Attributes.Item(lngCount2).InnerText & Chr(34)

                            If .Attributes.Item(lngCount2).Name = "Name" Then
                                strName = .Attributes.Item(lngCount2).InnerText
                            End If
                        Next lngCount2

                        ' Run as a second pass so the display name is appended after the Name
                        ' value wherever the two attributes appear.
                        For lngCount2 = 0 To nodeAttribs.Attributes.Count - 1
                            If .Attributes.Item(lngCount2).Name = "DisplayName" Then
                                strName = strName & " (" & .Attributes.Item(lngCount2).InnerText & ")"
                            End If
                        Next lngCount2

                        lstColumns.Items.Add(strName)
                        If chkDataOnly.Checked Then
                            ' In data-only mode every kept field starts checked; the view pass
                            ' below may uncheck some.
                            lstColumns.SetItemChecked(lngIndex, True)
                        End If
                        ' Advances only for kept fields, so lstColumns indices and astrCols rows
                        ' stay aligned for lstColumns_SelectedIndexChanged.
                        lngIndex = lngIndex + 1
                    End If
                End With
            Next lngCount1

            If chkGetView.Checked = True Then
                ' The view element is the second child of the result, and its first attribute is
                ' shown as the view name.
                txtView.Text = xnodeItem.ChildNodes(1).Attributes(0).InnerText
                ' The second child of the view element is read as the field list, and each entry's
                ' first attribute value is gathered into a space-separated string.
                nodeSchema = xnodeItem.ChildNodes(1).ChildNodes(1)
                For lngCount1 = 0 To nodeSchema.ChildNodes.Count - 1
                    strListField = strListField & nodeSchema.ChildNodes(lngCount1).Attributes(0).Value & " "
                Next

                ' Each entry is cut back to its Name part before " (" so it can be looked up in
                ' strListField.
                For lngCount1 = 0 To lstColumns.Items.Count - 1
                    strName = lstColumns.Items(lngCount1).ToString
                    lngCount2 = InStr(strName, " (")

                    ' Example: "Title (Title)" has " (" at position 6, so Mid keeps the first 5
                    ' characters, "Title".
                    If lngCount2 > 0 Then strName = Mid(strName, 1, lngCount2 - 1)

                    If chkDataOnly.Checked Then
                        'if column not in default view, uncheck the item unless it's the ID
                        If InStr(strListField, strName) = 0 And Not strName = "ID" Then
                            lstColumns.SetItemChecked(lngCount1, False)
                        End If
                    Else
                        ' Outside data-only mode nothing starts checked; view fields and ID are
                        ' checked here, but Title stays unchecked.
                        If (InStr(strListField, strName) > 0 Or strName = "ID") And _
                            Not strName = "Title" Then
                            lstColumns.SetItemChecked(lngCount1, True)
                        End If
                    End If
                Next
            End If
            tabMain.SelectedTab = pagGetSchema

            ' Items can be fetched only with at least one checked column, since GetListItems
            ' builds one DataColumn per checked entry.
            If lstColumns.CheckedItems.Count > 0 Then
                btnGetItems.Enabled = True
            Else
                btnGetItems.Enabled = False
            End If

        Catch eApp As Exception
            Cursor = Cursors.Default
            MsgBox(eApp.Message, MsgBoxStyle.Exclamation, "Schema Generation Exception")

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only changes the help text and the view name controls; the new setting takes effect on the
    ''' next schema fetch.
    ''' </summary>
    Private Sub chkGetView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGetView.CheckedChanged

        If chkGetView.Checked Then
            lblUpdateHelp.Text = "Only columns that appear in the default view are marked for inclusion in the DataGrid."
            lblView.Visible = True
            txtView.Visible = True
        Else
            lblUpdateHelp.Text = "Accept the defaults (Data Columns Only and Include ID checked) to enable " & _
                "CAML-based updates to the list."
            lblView.Visible = False
            txtView.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the stored attribute strings of the selected field, skipping empty cells left where
    ''' that field had fewer attributes than the row width.
    ''' </summary>
    Private Sub lstColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColumns.SelectedIndexChanged
        Dim lngIndex As Integer

        With lstColumns
            If .SelectedIndex >= 0 Then
                lstAttribs.Items.Clear()
                ' Reads to the current upper bound of the second dimension, which may have been
                ' widened by a field with many attributes.
                For lngIndex = 0 To UBound(astrCols, 2)
                    If astrCols(.SelectedIndex, lngIndex) <> "" Then
                        lstAttribs.Items.Add(astrCols(.SelectedIndex, lngIndex))
                    End If
                Next lngIndex
            End If
            If .CheckedItems.Count > 0 Then
                btnGetItems.Enabled = True
            Else
                btnGetItems.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Include ID only makes sense in data-only mode, so leaving that mode disables and clears it.
    ''' </summary>
    Private Sub chkDataOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDataOnly.CheckedChanged
        If chkDataOnly.Checked Then
            chkAddID.Enabled = True
        Else
            chkAddID.Enabled = False
            ' Clearing it fires chkAddID_CheckedChanged, but that handler skips the reload because
            ' the box is already disabled, so the schema is rebuilt only once below.
            chkAddID.Checked = False
        End If

        ' The schema is rebuilt only when one was already loaded; otherwise the new setting waits
        ' for the first fetch.
        If lstColumns.Items.Count > 0 Then btnGetSchema_Click(Nothing, Nothing)
        If lstColumns.CheckedItems.Count > 0 Then
            btnGetItems.Enabled = True
        Else
            btnGetItems.Enabled = False
        End If
    End Sub

    Private Sub chkAddID_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAddID.CheckedChanged

        ' Reloads only when the box is user-changeable and display names are off; either way the
        ' Get Items button follows the current checked count.
        If lstColumns.Items.Count > 0 And chkAddID.Enabled And _
            Not chkUseDisplayName.Checked Then
            btnGetSchema_Click(Nothing, Nothing)
        End If

        If lstColumns.CheckedItems.Count > 0 Then
            btnGetItems.Enabled = True
        Else
            btnGetItems.Enabled = False
        End If
    End Sub

    Private Sub btnMarkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMarkAll.Click
        CheckListColumns(True)
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        CheckListColumns(False)
    End Sub

    ''' <summary>
    ''' Marks or clears every column; the Get Items button follows the mark state because an empty
    ''' list of checked columns cannot build a grid.
    ''' </summary>
    Private Sub CheckListColumns(ByVal blnChecked As Boolean)
        Dim lngIndex As Integer

        For lngIndex = 0 To lstColumns.Items.Count - 1
            lstColumns.SetItemChecked(lngIndex, blnChecked)
        Next lngIndex

        If blnChecked Then
            btnGetItems.Enabled = True
        Else
            btnGetItems.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the grid, then enables Submit only for settings that put the ID column in the grid,
    ''' which the CAML update and delete methods need.
    ''' </summary>
    Private Sub btnGetItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetItems.Click

        ' Suppresses txtCAML_TextChanged while the CAML box is cleared below, so Send CAML is not
        ' enabled by an empty text.
        blnLoading = True
        GetListItems()
        tabMain.SelectedTab = pagGetItems

        If chkGetView.Checked Or (chkDataOnly.Checked And chkAddID.Checked) Then
            btnSubmit.Enabled = True
        Else
            btnSubmit.Enabled = False
        End If
        txtDiffGram.Text = ""
        txtCAML.Text = ""
        blnLoading = False
    End Sub

    ''' <summary>
    ''' Builds a string-typed DataTable named "Items" from the checked columns, fills it from up to
    ''' 1000 rows returned by GetListItems, binds it to the grid and sizes each column to its widest
    ''' text.
    ''' </summary>
    Private Sub GetListItems()
        ' Resized to one row per checked column: column 0 holds the field name and column 1 the
        ' display name.
        Dim strColumns(1, 2) As String   'Display name, row, column index
        Dim blnHasID As Boolean
        Dim drItems As DataRow
        Dim dtItems As New DataTable("Items")
        Dim lngCount1 As Integer
        Dim lngCount2 As Integer
        Dim lngCount3 As Integer
        Dim lngCount4 As Integer
        Dim nodeItems As Xml.XmlNode
        Dim strName As String
        Dim strTest As String
        Dim nodeRet As Xml.XmlNode
        Dim nodeRow As Xml.XmlNode

        Try
            Cursor = Cursors.WaitCursor

            'retrieve items to populate DataGrid
            nodeRet = prxListWS.GetListItems(txtName.Text, "", Nothing, Nothing, "1000", Nothing)

            If nodeRet.HasChildNodes Then
                ' The second child of the result is read as the element that holds the row nodes.
                nodeItems = nodeRet.ChildNodes(1)

                If nodeItems.HasChildNodes Then
                    ReDim strColumns(lstColumns.CheckedItems.Count, 2)

                    'create DataColumns in DataTable from names of checked items
                    For lngCount1 = 0 To UBound(strColumns, 1) - 1
                        ' Entries are "Name (DisplayName)" or a bare name, as built in
                        ' btnGetSchema_Click.
                        strName = lstColumns.CheckedItems(lngCount1).ToString

                        'look for displayed name in parentheses, save column name
                        If InStr(strName, " (") > 0 Then
                            ' Example: "Title (Title)" loses its trailing ")" to become "Title
                            ' (Title", then splits into "Title" and "Title".
                            strName = Mid(strName, 1, Len(strName) - 1)
                            strColumns(lngCount1, 0) = Mid(strName, 1, _
                                InStr(strName, " (") - 1)
                            strColumns(lngCount1, 1) = Mid(strName, _
                                InStr(strName, " (") + 2)
                        Else
                            strColumns(lngCount1, 0) = strName
                            strColumns(lngCount1, 1) = strName
                        End If

                        ' Only the first checked column is tested, so the ID must come first;
                        ' WriteCAML later reads a deleted row's ID from its first child.
                        If lngCount1 = 0 And strColumns(0, 0) = "ID" Then
                            blnHasID = True
                        End If

                        'add a column to the DataTable for each column in the View
                        dtItems.Columns.Add(strColumns(lngCount1, 0), _
                            GetType(String))

                        ' Renaming to the display name makes DiffGram element names differ from
                        ' field names whenever the two differ, which the warning below reports.
                        If chkUseDisplayName.Checked Then
                            dtItems.Columns.Item(lngCount1).ColumnName = strColumns(lngCount1, 1)
                        End If
                    Next lngCount1

                    If Not blnHasID Then
                        Cursor = Cursors.Default
                        strTest = "The DataGrid must include the ID column for updates or "
                        strTest = strTest & "deletions, but not inserts. If you want to modify or "
                        strTest = strTest & "remove list items, add the ID field to the list by "
                        strTest = strTest & "marking the ID check box. If the ID field isn't "
                        strTest = strTest & "present, mark the Include ID check box on the Schema page."
                        MsgBox(strTest, MsgBoxStyle.Exclamation, "DataGrid not Updatable")
                    End If

                    If chkUseDisplayName.Checked Then
                        For lngCount1 = 0 To UBound(strColumns, 1) - 1
                            If strColumns(lngCount1, 1) <> strColumns(lngCount1, 0) Then
                                Cursor = Cursors.Default
                                strTest = "DataGrid column names don't match fields names, "
                                strTest = strTest & "so you won't be able to update the list. "
                                strTest = strTest & "Clear the Use DisplayName check box on the Schema page to avoid update errors."
                                MsgBox(strTest, MsgBoxStyle.Exclamation, "DataGrid not Updatable")
                                Exit For
                            End If
                        Next lngCount1
                    End If

                    'read all the data rows and add each column of data
                    For lngCount4 = 0 To nodeItems.ChildNodes.Count - 1
                        ' Child nodes whose markup is 10 characters or fewer are skipped, so only
                        ' row elements with content become DataRows.
                        If Len(nodeItems.ChildNodes(lngCount4).OuterXml) > 10 Then
                            drItems = dtItems.NewRow()
                            For lngCount1 = 0 To UBound(strColumns, 1) - 1

                                'obtain value of the checked column of data
                                nodeRow = nodeItems.ChildNodes(lngCount4)
                                ' A cell is filled from the first attribute that matches; a column
                                ' with no matching attribute stays empty in that row.
                                For lngCount2 = 0 To nodeRow.Attributes.Count - 1

                                    'does current XmlNode contain name of checked column?
                                    If (nodeRow.Attributes(lngCount2).Name = strColumns(lngCount1, 0)) Or _
                                        (Mid(nodeRow.Attributes(lngCount2).Name, 5) = strColumns(lngCount1, 0)) Then

                                        ' Matching drops the first four characters of the
                                        ' attribute name, so a prefixed attribute also fills the
                                        ' column of the same field name.
                                        strTest = nodeRow.Attributes(lngCount2).InnerText

                                        'DataGrid does not handle date fields properly. This code works
                                        'around this deficiency while there's still time.
                                        lngCount3 = InStr(strTest, ".")

                                        ' Example: "16.0000000000000" is 16 long with a dot at
                                        ' position 3; in a column whose name contains "ID" it
                                        ' becomes "16".
                                        If Len(strTest) = 16 And lngCount3 > 0 Then
                                            If InStr(strColumns(lngCount1, 0), "ID") > 0 Then
                                                'ID; strip sequence value off ID, e.g., '16.0000000000000'
                                                strTest = Mid(strTest, 1, lngCount3 - 1)
                                            Else
                                                'Date; insert slashes to display date fields properly
                                                If lngCount3 < 14 Then
                                                    'strip instants and time zone for tpCreated and tpModified
                                                    ' The dot position sets the zero run to remove. A
                                                    ' dot at position 11 gives "000", and Replace
                                                    ' removes every "000" in the value, not only the
                                                    ' first.
                                                    Dim strZeros As String = New String("0"c, 14 - lngCount3)
                                                    strTest = Replace(strTest, strZeros, "")
                                                End If
                                            End If
                                        End If

                                        'insert the value into the checked column
                                        drItems(lngCount1) = strTest
                                        Exit For
                                    End If
                                Next lngCount2
                            Next lngCount1

                            'add the row to the DataTable
                            dtItems.Rows.Add(drItems)
                        End If
                    Next lngCount4

                    'fill the DataGrid
                    dsItems = New DataSet()
                    ' A new DataSet is made on each load, so earlier edits and their change
                    ' tracking are discarded.
                    dsItems.Tables.Add(dtItems)

                    With dgItems
                        .DataSource = dsItems
                        .DataMember = "Items"
                        .CaptionText = txtTitle.Text
                    End With

                    ' Marks the loaded rows as unchanged, so HasChanges and GetChanges later
                    ' reflect only the user's edits.
                    dsItems.AcceptChanges()

                    'Set column widths based on longest string value
                    Dim dgtsItems As DataGridTableStyle = New DataGridTableStyle()
                    Dim strColumn As String
                    Dim lngWidth As Integer

                    ' The lookup by column name below needs MappingName to equal the DataTable
                    ' name "Items".
                    dgtsItems.MappingName = "Items"
                    dgtsItems.RowHeaderWidth = 18

                    dgItems.TableStyles.Clear()
                    dgItems.TableStyles.Add(dgtsItems)

                    'find longest column value and set column width
                    For lngCount1 = 0 To dtItems.Columns.Count - 1
                        strColumn = dtItems.Columns(lngCount1).ColumnName
                        lngWidth = GetMaxFieldWidth(dgItems, dsItems, "Items", strColumn)
                        dgItems.TableStyles("Items").GridColumnStyles(strColumn).Width = lngWidth
                    Next lngCount1
                End If
            End If

        Catch eApp As Exception
            Cursor = Cursors.Default
            MsgBox(eApp.Message, MsgBoxStyle.Critical, "List Generation Exception")

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns the widest measured text among the column's values and its header, in pixels for the
    ''' grid's font, plus the width of one space.
    ''' </summary>
    Private Function GetMaxFieldWidth(ByVal dgTest As DataGrid, _
        ByVal dsTest As DataSet, ByVal strTableName As String, _
        ByVal strColumnName As String) As Integer

        'measure the widthest string in the column
        Dim grGraphics As Graphics = dgTest.CreateGraphics()
        ' One space's width serves as padding; for example, a 120-pixel widest value with a
        ' 4-pixel space gives 124.
        Dim lngWidth As Integer = _
            CInt(Math.Ceiling(grGraphics.MeasureString(" ", dgTest.Font).Width))
        Dim lngMaxWidth As Integer
        Dim lngRowCount As Integer = dsTest.Tables(strTableName).Rows.Count
        Dim lngCount As Integer = 0
        Dim lngContentWidth As Integer
        Dim strContent As String

        For lngCount = 0 To lngRowCount - 1
            ' ToString turns DBNull cells into empty strings, which measure narrow and do not
            ' affect the maximum.
            strContent = dsTest.Tables(strTableName).Rows(lngCount)(strColumnName).ToString()
            lngContentWidth = CInt(Math.Ceiling(grGraphics.MeasureString(strContent, dgTest.Font).Width))
            If lngContentWidth > lngMaxWidth Then
                lngMaxWidth = lngContentWidth
            End If
        Next

        ' The column's ToString is measured as the header text, so a long header can set the width
        ' even for short values.
        Dim strHead As String = dsTest.Tables(strTableName).Columns(strColumnName).ToString()
        lngContentWidth = CInt(Math.Ceiling(grGraphics.MeasureString(strHead, dgTest.Font).Width))
        If lngMaxWidth < lngContentWidth Then
            lngMaxWidth = lngContentWidth
        End If

        'add width of cell border line
        lngMaxWidth = lngMaxWidth + lngWidth
        grGraphics.Dispose()
        Return lngMaxWidth

    End Function

#End Region

#Region "Form submits diffGram, then generates and sends CAML document"

    ''' <summary>
    ''' The DiffGram file sits beside the executable and is overwritten on each submit; with nothing
    ''' to submit, any old copy is deleted.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim strFile As String = Path.Combine(Application.StartupPath, "DiffGram.xml")

        'stop if user hasn't made changes to grid, or no grid was loaded
        If Not (dsItems Is Nothing) AndAlso dsItems.HasChanges() Then
            ' The order matters: WriteCAML reads the file that WriteDiffGram has just written.
            WriteDiffGram(strFile)
            WriteCAML(strFile)
        Else
            MsgBox("There are no DataSet changes to submit.", MsgBoxStyle.Information, "No Changes Made")
            If File.Exists(strFile) Then
                File.Delete(strFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes only the changed rows as an indented UTF-8 DiffGram, then reads the file back into
    ''' the DiffGram tab and enables that tab.
    ''' </summary>
    Private Sub WriteDiffGram(ByVal strFile As String)
        'generate the DiffGram XML file that contains only the changes for review
        Dim dsChanges As DataSet = dsItems.GetChanges()
        ' FileMode.Create replaces any earlier file of the same name.
        Dim fs As New FileStream(strFile, FileMode.Create)

        'Create xml textwriter for output file
        Dim xmlWriter As New XmlTextWriter(fs, Encoding.UTF8)
        xmlWriter.Formatting = Formatting.Indented
        xmlWriter.Indentation = 2
        dsChanges.WriteXml(xmlWriter, XmlWriteMode.DiffGram)
        xmlWriter.Flush()
        xmlWriter.Close()

        'read the file into DiffGram textbox for display
        Dim srdFile As New StreamReader(strFile, Encoding.UTF8)
        txtDiffGram.Text = srdFile.ReadToEnd()
        srdFile.Close()
        tabMain.TabPages(3).Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the DiffGram file and builds one CAML Method per changed row into txtCAML, then sends
    ''' it. Current rows give Update or New methods; rows found only under diffgr:before give Delete
    ''' methods.
    ''' </summary>
    Private Sub WriteCAML(ByVal strFile As String)

        'Generate CAML document DiffGram changes loaded from file
        Dim blnDeleting As Boolean
        Dim blnInserting As Boolean
        Dim blnUpdating As Boolean
        Dim docDiffGram As New XmlDocument()
        Dim lngCount As Integer
        Dim lngCount1 As Integer
        Dim node As Xml.XmlNode
        Dim strCAMLBatch As String
        Dim strLine As String = ControlChars.CrLf
        Dim strMethods As String
        Dim strValue As String
        Dim collNodes As Xml.XmlNodeList
        Dim nodeField As Xml.XmlNode

        Try
            'load the DiffGram into an XmlDocument
            docDiffGram.XmlResolver = Nothing
            docDiffGram.Load(strFile)

            ' Keeps the CAML text written below from enabling the Send CAML button.
            blnLoading = True
            'Build CAML document from DiffGram changes
            txtCAML.Text = "<Batch OnError='Continue' ListVersion='1'>" & strLine

            'add the root document element if there are changes
            With docDiffGram
                ' Current rows sit under NewDataSet and original copies under diffgr:before; both
                ' are Items elements and are told apart by parent.
                collNodes = .GetElementsByTagName("Items")
                If collNodes.Count > 0 Then
                    For lngCount = 0 To collNodes.Count - 1
                        node = collNodes.Item(lngCount)

                        'add all the Methods (updates, deletes, and inserts) to the CAML batch
                        If node.ParentNode.Name = "NewDataSet" Then
                            ' The first attribute is read as the row's DiffGram id and becomes the
                            ' Method ID; the third is read as the row's change state.
                            strCAMLBatch = "  <Method ID='" & node.Attributes(0).Value & "' Cmd='"
                            ' Ids are collected with trailing spaces so the delete check can match
                            ' whole ids.
                            strMethods = strMethods & node.Attributes(0).Value & " "

                            'determine row's change status (update,delete, insert)
                            If node.Attributes(2).Value = "modified" Then
                                ' A row whose state is neither "modified" nor "inserted" gets no
                                ' command word after Cmd=.
                                strCAMLBatch = strCAMLBatch & "Update'>"
                                blnUpdating = True
                            ElseIf node.Attributes(2).Value = "inserted" Then
                                strCAMLBatch = strCAMLBatch & "New'>"
                                blnInserting = True
                            End If
                            strCAMLBatch = strCAMLBatch & strLine

                            'get the column values for the updates and change them into attributes
                            If node.HasChildNodes Then
                                For lngCount1 = 0 To node.ChildNodes.Count - 1
                                    nodeField = node.ChildNodes.Item(lngCount1)

                                    ' Once any inserted row has been seen, blnInserting stays True
                                    ' for the rest of the loop.
                                    If blnInserting And nodeField.Name = "ID" Then
                                        'insert row, remove ID value
                                        strCAMLBatch = strCAMLBatch & _
                                            "    <Field Name='ID'>New</Field>" & strLine
                                    Else
                                        ' "&" must be escaped first. Otherwise the "&" in "&lt;"
                                        ' and "&gt;" would be escaped again.
                                        strValue = Replace(nodeField.InnerText, "&", "&amp;")
                                        strValue = Replace(strValue, "<", "&lt;")
                                        strValue = Replace(strValue, ">", "&gt;")
                                        strCAMLBatch = strCAMLBatch & _
                                            "    <Field Name='" & nodeField.Name & "'>" & _
                                            strValue & "</Field>" & strLine
                                    End If
                                Next lngCount1
                                ' A row with no child elements produces no Method at all.
                                strCAMLBatch = strCAMLBatch & "  </Method>" & strLine

                                'add the CAML for the current row to the CAML document
                                txtCAML.Text = txtCAML.Text & strCAMLBatch
                            End If

                            'get all the deleted rows even if all the states were merged
                        ElseIf node.ParentNode.Name = "diffgr:before" Then
                            ' An original with no current counterpart is a deleted row. Ids are
                            ' matched whole, so Items1 is not found inside Items10.
                            If InStr(" " & strMethods, " " & node.Attributes(0).Value & " ") = 0 Then

                                'create delete method(s)
                                strCAMLBatch = "  <Method ID='" & node.Attributes(0).Value & _
                                    "' Cmd='Delete'>" & strLine
                                ' The ID comes from the first child, which holds the ID only when
                                ' ID is the first grid column.
                                strCAMLBatch = strCAMLBatch & "    <Field Name='ID'>" & node.FirstChild.InnerText & _
                                    "</Field>" & strLine
                                strCAMLBatch = strCAMLBatch & "  </Method>" & strLine

                                'add the CAML for the current row to the CAML document
                                txtCAML.Text = txtCAML.Text & strCAMLBatch
                                blnDeleting = True
                            End If
                        End If
                    Next lngCount   'change methods
                    ' Without any Items elements the closing tag is never added, so UpdateList
                    ' then fails to parse the text and reports the error.
                    txtCAML.Text = txtCAML.Text & "</Batch>"
                End If
            End With

            'invoke the UpdateListItems Web method
            UpdateList()
            ' Enables reloading the grid so the user can see the list as the server now holds it.
            btnRefreshGrid.Enabled = True

        Catch eApp As Exception
            MsgBox(eApp.Message, MsgBoxStyle.Exclamation, "Error Creating or Executing CAML Document")

        Finally
            blnLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Parses txtCAML as XML, sends it as one batch and shows the reply with each tag on its own
    ''' line. A result code other than "0x00000000" or "0" in any result child reports failure.
    ''' </summary>
    Private Sub UpdateList()
        Dim nodeResult As Xml.XmlNode
        Dim lngCount As Integer
        Dim strMessage As String
        Dim strResult As String

        Dim blnSuccess As Boolean = True
        Dim docCAML As New XmlDocument()

        Try
            Cursor = Cursors.WaitCursor
            docCAML.XmlResolver = Nothing
            ' Parsing the text box means a hand-edited batch is sent as edited, and malformed XML
            ' ends in the Catch block before any call.
            docCAML.LoadXml(txtCAML.Text)

            'send the CAML batch using the Web method and return the result as an XmlNode
            Dim nodeCAML As Xml.XmlNode = _
                prxListWS.UpdateListItems(txtName.Text, docCAML)

            'show the nicely formatted results to the user
            txtResult.Text = Replace(nodeCAML.OuterXml, "><", ">" & vbCrLf & "<")

            'if any errors, put up message
            If nodeCAML.HasChildNodes Then
                ' Each child is one method's result; its first child's text is read as the error
                ' code, and the first nonzero code stops the scan.
                For lngCount = 0 To nodeCAML.ChildNodes.Count - 1
                    nodeResult = nodeCAML.ChildNodes(lngCount)
                    If nodeResult.HasChildNodes Then
                        strResult = nodeResult.FirstChild.InnerText
                        If strResult <> "0x00000000" And strResult <> "0" Then
                            blnSuccess = False
                            Exit For
                        End If
                    End If
                Next
            Else
                blnSuccess = True
            End If

            'tell user update failed
            If Not blnSuccess Then
                Cursor = Cursors.Default
                strMessage = "The UpdateListItems Web method reported one or more errors. "
                strMessage = strMessage & "Check the Update Result tab page for more information on the errors."
                MsgBox(strMessage, MsgBoxStyle.Information, "CAML Update Error")
            End If

        Catch eApp As Exception
            Cursor = Cursors.Default
            MsgBox(eApp.Message, MsgBoxStyle.Exclamation, "Error Processing CAML Document")

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads from the server with the current column choices, replacing the edited DataSet and
    ''' its change tracking.
    ''' </summary>
    Private Sub btnRefreshGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshGrid.Click
        GetListItems()
        btnRefreshGrid.Enabled = False
    End Sub

    ''' <summary>
    ''' Resends the CAML box contents, for example after hand edits; the button stays off until the
    ''' text changes again.
    ''' </summary>
    Private Sub btnSendCAML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendCAML.Click
        UpdateList()
        btnSendCAML.Enabled = False
    End Sub

    ''' <summary>
    ''' Only edits made while blnLoading is False enable resending, so text written by WriteCAML or
    ''' btnGetItems_Click does not.
    ''' </summary>
    Private Sub txtCAML_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCAML.TextChanged
        If Not blnLoading Then
            btnSendCAML.Enabled = True
        End If
    End Sub

#End Region

#Region "Create the object, set the properties, call the methods"

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmWSSUpdate())
    End Sub 'Main 

    ''' <summary>
    ''' Controls are created by InitializeComponent, so no event handler above can run before it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub   'New

#End Region

End Class
