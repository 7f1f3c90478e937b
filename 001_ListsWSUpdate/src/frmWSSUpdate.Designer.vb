Partial Class frmWSSUpdate

    ' Clean up any resources being used. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub   'Dispose	

    Friend WithEvents lblAttribs As System.Windows.Forms.Label
    Friend WithEvents lblColumns As System.Windows.Forms.Label
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents chkAddID As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseDisplayName As System.Windows.Forms.CheckBox
    Friend WithEvents dgItems As System.Windows.Forms.DataGrid
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents pagDiffGram As System.Windows.Forms.TabPage
    Friend WithEvents txtDiffGram As System.Windows.Forms.TextBox
    Friend WithEvents pagCAML As System.Windows.Forms.TabPage
    Friend WithEvents txtCAML As System.Windows.Forms.TextBox
    Friend WithEvents btnSendCAML As System.Windows.Forms.Button
    Friend WithEvents pagResult As System.Windows.Forms.TabPage
    Friend WithEvents btnMarkAll As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents lblUpdateHelp As System.Windows.Forms.Label
    Friend WithEvents lstColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnRefreshGrid As System.Windows.Forms.Button
    Friend WithEvents lblIDColumn As System.Windows.Forms.Label
    Friend WithEvents lblView As System.Windows.Forms.Label
    Friend WithEvents txtView As System.Windows.Forms.TextBox
    Friend WithEvents chkGetView As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetSchema As System.Windows.Forms.Button
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents pagGetCollection As System.Windows.Forms.TabPage
    Friend WithEvents btnGetItems As System.Windows.Forms.Button
    Friend WithEvents pagGetSchema As System.Windows.Forms.TabPage
    Friend WithEvents pagGetItems As System.Windows.Forms.TabPage
    Friend WithEvents btnGetLists As System.Windows.Forms.Button
    Friend WithEvents lstLists As System.Windows.Forms.ListBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents chkDataOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lstAttribs As System.Windows.Forms.ListBox
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.pagGetCollection = New System.Windows.Forms.TabPage
        Me.chkGetView = New System.Windows.Forms.CheckBox
        Me.lblView = New System.Windows.Forms.Label
        Me.txtView = New System.Windows.Forms.TextBox
        Me.lblHelp = New System.Windows.Forms.Label
        Me.btnGetSchema = New System.Windows.Forms.Button
        Me.lblURL = New System.Windows.Forms.Label
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.btnGetLists = New System.Windows.Forms.Button
        Me.lstLists = New System.Windows.Forms.ListBox
        Me.pagGetSchema = New System.Windows.Forms.TabPage
        Me.lblUpdateHelp = New System.Windows.Forms.Label
        Me.chkUseDisplayName = New System.Windows.Forms.CheckBox
        Me.chkAddID = New System.Windows.Forms.CheckBox
        Me.lblColumns = New System.Windows.Forms.Label
        Me.lblAttribs = New System.Windows.Forms.Label
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.btnMarkAll = New System.Windows.Forms.Button
        Me.btnGetItems = New System.Windows.Forms.Button
        Me.chkDataOnly = New System.Windows.Forms.CheckBox
        Me.lstAttribs = New System.Windows.Forms.ListBox
        Me.lstColumns = New System.Windows.Forms.CheckedListBox
        Me.pagGetItems = New System.Windows.Forms.TabPage
        Me.lblIDColumn = New System.Windows.Forms.Label
        Me.btnRefreshGrid = New System.Windows.Forms.Button
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.dgItems = New System.Windows.Forms.DataGrid
        Me.pagDiffGram = New System.Windows.Forms.TabPage
        Me.txtDiffGram = New System.Windows.Forms.TextBox
        Me.pagCAML = New System.Windows.Forms.TabPage
        Me.btnSendCAML = New System.Windows.Forms.Button
        Me.txtCAML = New System.Windows.Forms.TextBox
        Me.pagResult = New System.Windows.Forms.TabPage
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabMain.SuspendLayout()
        Me.pagGetCollection.SuspendLayout()
        Me.pagGetSchema.SuspendLayout()
        Me.pagGetItems.SuspendLayout()
        CType(Me.dgItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagDiffGram.SuspendLayout()
        Me.pagCAML.SuspendLayout()
        Me.pagResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.pagGetCollection)
        Me.tabMain.Controls.Add(Me.pagGetSchema)
        Me.tabMain.Controls.Add(Me.pagGetItems)
        Me.tabMain.Controls.Add(Me.pagDiffGram)
        Me.tabMain.Controls.Add(Me.pagCAML)
        Me.tabMain.Controls.Add(Me.pagResult)
        Me.tabMain.Location = New System.Drawing.Point(8, 8)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(576, 344)
        Me.tabMain.TabIndex = 0
        '
        'pagGetCollection
        '
        Me.pagGetCollection.Controls.Add(Me.chkGetView)
        Me.pagGetCollection.Controls.Add(Me.lblView)
        Me.pagGetCollection.Controls.Add(Me.txtView)
        Me.pagGetCollection.Controls.Add(Me.lblHelp)
        Me.pagGetCollection.Controls.Add(Me.btnGetSchema)
        Me.pagGetCollection.Controls.Add(Me.lblURL)
        Me.pagGetCollection.Controls.Add(Me.txtURL)
        Me.pagGetCollection.Controls.Add(Me.lblDescription)
        Me.pagGetCollection.Controls.Add(Me.lblTitle)
        Me.pagGetCollection.Controls.Add(Me.lblName)
        Me.pagGetCollection.Controls.Add(Me.txtDescription)
        Me.pagGetCollection.Controls.Add(Me.txtTitle)
        Me.pagGetCollection.Controls.Add(Me.txtName)
        Me.pagGetCollection.Controls.Add(Me.btnGetLists)
        Me.pagGetCollection.Controls.Add(Me.lstLists)
        Me.pagGetCollection.Location = New System.Drawing.Point(4, 22)
        Me.pagGetCollection.Name = "pagGetCollection"
        Me.pagGetCollection.Size = New System.Drawing.Size(568, 318)
        Me.pagGetCollection.TabIndex = 0
        Me.pagGetCollection.Text = "List Collection"
        '
        'chkGetView
        '
        Me.chkGetView.Checked = True
        Me.chkGetView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGetView.Location = New System.Drawing.Point(230, 288)
        Me.chkGetView.Name = "chkGetView"
        Me.chkGetView.Size = New System.Drawing.Size(112, 16)
        Me.chkGetView.TabIndex = 14
        Me.chkGetView.Text = "Get Default View"
        Me.ttMain.SetToolTip(Me.chkGetView, "Mark to select only fields included in the default view")
        '
        'lblView
        '
        Me.lblView.Location = New System.Drawing.Point(272, 240)
        Me.lblView.Name = "lblView"
        Me.lblView.Size = New System.Drawing.Size(40, 16)
        Me.lblView.TabIndex = 13
        Me.lblView.Text = "View:"
        '
        'txtView
        '
        Me.txtView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtView.Location = New System.Drawing.Point(312, 236)
        Me.txtView.Name = "txtView"
        Me.txtView.Size = New System.Drawing.Size(240, 20)
        Me.txtView.TabIndex = 12
        Me.txtView.Text = "View name appears after you get the schema"
        Me.ttMain.SetToolTip(Me.txtView, "GUID for the selected list")
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(16, 264)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(544, 16)
        Me.lblHelp.TabIndex = 11
        Me.lblHelp.Text = "Click Get SharePoint List Collection, select a list to show attributes, and clic" & _
            "k Get Schema for Selected List"
        '
        'btnGetSchema
        '
        Me.btnGetSchema.Enabled = False
        Me.btnGetSchema.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGetSchema.Location = New System.Drawing.Point(376, 285)
        Me.btnGetSchema.Name = "btnGetSchema"
        Me.btnGetSchema.Size = New System.Drawing.Size(176, 24)
        Me.btnGetSchema.TabIndex = 10
        Me.btnGetSchema.Text = "2. Get &Schema for Selected List"
        Me.ttMain.SetToolTip(Me.btnGetSchema, "Click to retrieve the schema for the list columns")
        '
        'lblURL
        '
        Me.lblURL.Location = New System.Drawing.Point(272, 191)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(40, 16)
        Me.lblURL.TabIndex = 9
        Me.lblURL.Text = "URL:"
        '
        'txtURL
        '
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtURL.Location = New System.Drawing.Point(312, 188)
        Me.txtURL.Multiline = True
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(240, 40)
        Me.txtURL.TabIndex = 8
        Me.txtURL.Text = ""
        Me.ttMain.SetToolTip(Me.txtURL, "Relative SharePoint URL for the selected list")
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(272, 95)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(40, 16)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Descr:"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(272, 47)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(40, 16)
        Me.lblTitle.TabIndex = 6
        Me.lblTitle.Text = "Title:"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(272, 19)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(40, 16)
        Me.lblName.TabIndex = 5
        Me.lblName.Text = "Name:"
        '
        'txtDescription
        '
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Location = New System.Drawing.Point(312, 92)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(240, 88)
        Me.txtDescription.TabIndex = 4
        Me.txtDescription.Text = ""
        Me.ttMain.SetToolTip(Me.txtDescription, "Description of the selected list")
        '
        'txtTitle
        '
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.Location = New System.Drawing.Point(312, 44)
        Me.txtTitle.Multiline = True
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(240, 40)
        Me.txtTitle.TabIndex = 3
        Me.txtTitle.Text = ""
        Me.ttMain.SetToolTip(Me.txtTitle, "Title of the selected list")
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(312, 16)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(240, 20)
        Me.txtName.TabIndex = 2
        Me.txtName.Text = ""
        Me.ttMain.SetToolTip(Me.txtName, "GUID for the selected list")
        '
        'btnGetLists
        '
        Me.btnGetLists.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGetLists.Location = New System.Drawing.Point(16, 285)
        Me.btnGetLists.Name = "btnGetLists"
        Me.btnGetLists.Size = New System.Drawing.Size(176, 24)
        Me.btnGetLists.TabIndex = 1
        Me.btnGetLists.Text = "1. Get SharePoint &Lists Collection"
        Me.ttMain.SetToolTip(Me.btnGetLists, "Click to invoke GetListCollection Web service")
        '
        'lstLists
        '
        Me.lstLists.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstLists.Location = New System.Drawing.Point(16, 17)
        Me.lstLists.Name = "lstLists"
        Me.lstLists.Size = New System.Drawing.Size(248, 236)
        Me.lstLists.TabIndex = 0
        Me.ttMain.SetToolTip(Me.lstLists, "Click to select a list, display its attributes, and enable the Get Schema for Se" & _
                "lected List button")
        '
        'pagGetSchema
        '
        Me.pagGetSchema.Controls.Add(Me.lblUpdateHelp)
        Me.pagGetSchema.Controls.Add(Me.chkUseDisplayName)
        Me.pagGetSchema.Controls.Add(Me.chkAddID)
        Me.pagGetSchema.Controls.Add(Me.lblColumns)
        Me.pagGetSchema.Controls.Add(Me.lblAttribs)
        Me.pagGetSchema.Controls.Add(Me.btnClearAll)
        Me.pagGetSchema.Controls.Add(Me.btnMarkAll)
        Me.pagGetSchema.Controls.Add(Me.btnGetItems)
        Me.pagGetSchema.Controls.Add(Me.chkDataOnly)
        Me.pagGetSchema.Controls.Add(Me.lstAttribs)
        Me.pagGetSchema.Controls.Add(Me.lstColumns)
        Me.pagGetSchema.Location = New System.Drawing.Point(4, 22)
        Me.pagGetSchema.Name = "pagGetSchema"
        Me.pagGetSchema.Size = New System.Drawing.Size(568, 318)
        Me.pagGetSchema.TabIndex = 1
        Me.pagGetSchema.Text = "List Fields Schema"
        '
        'lblUpdateHelp
        '
        Me.lblUpdateHelp.Location = New System.Drawing.Point(15, 287)
        Me.lblUpdateHelp.Name = "lblUpdateHelp"
        Me.lblUpdateHelp.Size = New System.Drawing.Size(545, 20)
        Me.lblUpdateHelp.TabIndex = 10
        Me.lblUpdateHelp.Text = "Only columns that appear in the default view are marked for inclusion in the Data" & _
            "Grid."
        '
        'chkUseDisplayName
        '
        Me.chkUseDisplayName.Location = New System.Drawing.Point(16, 256)
        Me.chkUseDisplayName.Name = "chkUseDisplayName"
        Me.chkUseDisplayName.Size = New System.Drawing.Size(328, 16)
        Me.chkUseDisplayName.TabIndex = 9
        Me.chkUseDisplayName.Text = "Use DisplayName (in parenthesis) for ColumnName of table"
        Me.ttMain.SetToolTip(Me.chkUseDisplayName, "Substitute DisplayName (in parenthesis) for ColumnName of DataTable")
        '
        'chkAddID
        '
        Me.chkAddID.Checked = True
        Me.chkAddID.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddID.Enabled = False
        Me.chkAddID.Location = New System.Drawing.Point(480, 192)
        Me.chkAddID.Name = "chkAddID"
        Me.chkAddID.Size = New System.Drawing.Size(80, 16)
        Me.chkAddID.TabIndex = 8
        Me.chkAddID.Text = "Include ID"
        Me.ttMain.SetToolTip(Me.chkAddID, "Mark to include the ID field as an Int32 primary key for the DataTable")
        '
        'lblColumns
        '
        Me.lblColumns.Location = New System.Drawing.Point(16, 8)
        Me.lblColumns.Name = "lblColumns"
        Me.lblColumns.Size = New System.Drawing.Size(320, 16)
        Me.lblColumns.TabIndex = 7
        Me.lblColumns.Text = "List Fields - Mark Checkboxes to Include as DataGrid Columns"
        '
        'lblAttribs
        '
        Me.lblAttribs.Location = New System.Drawing.Point(352, 8)
        Me.lblAttribs.Name = "lblAttribs"
        Me.lblAttribs.Size = New System.Drawing.Size(184, 16)
        Me.lblAttribs.TabIndex = 6
        Me.lblAttribs.Text = "Attributes of Selected List Column"
        '
        'btnClearAll
        '
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClearAll.Location = New System.Drawing.Point(472, 216)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(80, 24)
        Me.btnClearAll.TabIndex = 5
        Me.btnClearAll.Text = "&Clear All"
        Me.ttMain.SetToolTip(Me.btnClearAll, "Clear all check boxes")
        '
        'btnMarkAll
        '
        Me.btnMarkAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMarkAll.Location = New System.Drawing.Point(352, 216)
        Me.btnMarkAll.Name = "btnMarkAll"
        Me.btnMarkAll.Size = New System.Drawing.Size(80, 24)
        Me.btnMarkAll.TabIndex = 4
        Me.btnMarkAll.Text = "&Mark All"
        Me.ttMain.SetToolTip(Me.btnMarkAll, "Mark all check boxes to appear as DataGrid columns")
        '
        'btnGetItems
        '
        Me.btnGetItems.Enabled = False
        Me.btnGetItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGetItems.Location = New System.Drawing.Point(352, 248)
        Me.btnGetItems.Name = "btnGetItems"
        Me.btnGetItems.Size = New System.Drawing.Size(200, 24)
        Me.btnGetItems.TabIndex = 3
        Me.btnGetItems.Text = "3. &Populate DataGrid with Items"
        Me.ttMain.SetToolTip(Me.btnGetItems, "Load and display a DataGrid with the selected column values")
        '
        'chkDataOnly
        '
        Me.chkDataOnly.Checked = True
        Me.chkDataOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDataOnly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDataOnly.Location = New System.Drawing.Point(352, 192)
        Me.chkDataOnly.Name = "chkDataOnly"
        Me.chkDataOnly.Size = New System.Drawing.Size(112, 16)
        Me.chkDataOnly.TabIndex = 2
        Me.chkDataOnly.Text = "Data Columns Only"
        Me.ttMain.SetToolTip(Me.chkDataOnly, "Mark to restrict to list data columns only, clear to show all columns (except hid" & _
                "den)")
        '
        'lstAttribs
        '
        Me.lstAttribs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstAttribs.Location = New System.Drawing.Point(352, 24)
        Me.lstAttribs.Name = "lstAttribs"
        Me.lstAttribs.Size = New System.Drawing.Size(200, 158)
        Me.lstAttribs.TabIndex = 1
        Me.ttMain.SetToolTip(Me.lstAttribs, "Displays all attribute-value pairs for the selected column")
        '
        'lstColumns
        '
        Me.lstColumns.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstColumns.Location = New System.Drawing.Point(16, 24)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(312, 227)
        Me.lstColumns.TabIndex = 0
        Me.ttMain.SetToolTip(Me.lstColumns, "Mark the check box of the fields to include as DataGrid columns")
        '
        'pagGetItems
        '
        Me.pagGetItems.Controls.Add(Me.lblIDColumn)
        Me.pagGetItems.Controls.Add(Me.btnRefreshGrid)
        Me.pagGetItems.Controls.Add(Me.btnSubmit)
        Me.pagGetItems.Controls.Add(Me.dgItems)
        Me.pagGetItems.Location = New System.Drawing.Point(4, 22)
        Me.pagGetItems.Name = "pagGetItems"
        Me.pagGetItems.Size = New System.Drawing.Size(568, 318)
        Me.pagGetItems.TabIndex = 2
        Me.pagGetItems.Text = "List Items DataGrid"
        '
        'lblIDColumn
        '
        Me.lblIDColumn.Location = New System.Drawing.Point(192, 285)
        Me.lblIDColumn.Name = "lblIDColumn"
        Me.lblIDColumn.Size = New System.Drawing.Size(189, 32)
        Me.lblIDColumn.TabIndex = 13
        Me.lblIDColumn.Text = "When adding a new row, don't include an ID value (WSS ignores it.)"
        '
        'btnRefreshGrid
        '
        Me.btnRefreshGrid.Enabled = False
        Me.btnRefreshGrid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefreshGrid.Location = New System.Drawing.Point(384, 288)
        Me.btnRefreshGrid.Name = "btnRefreshGrid"
        Me.btnRefreshGrid.Size = New System.Drawing.Size(176, 24)
        Me.btnRefreshGrid.TabIndex = 12
        Me.btnRefreshGrid.Text = "5. &Refresh DataGrid"
        Me.ttMain.SetToolTip(Me.btnRefreshGrid, "Click to reload the DataGrid to display the changes you made.")
        '
        'btnSubmit
        '
        Me.btnSubmit.Enabled = False
        Me.btnSubmit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSubmit.Location = New System.Drawing.Point(8, 288)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(176, 24)
        Me.btnSubmit.TabIndex = 11
        Me.btnSubmit.Text = "4. S&ubmit DataGrid Updates"
        Me.ttMain.SetToolTip(Me.btnSubmit, "Click to generate a DiffGram, translate it to CAML, and send the chages via the " & _
                "UpdateListItems Web method")
        '
        'dgItems
        '
        Me.dgItems.DataMember = ""
        Me.dgItems.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgItems.Location = New System.Drawing.Point(8, 8)
        Me.dgItems.Name = "dgItems"
        Me.dgItems.Size = New System.Drawing.Size(552, 272)
        Me.dgItems.TabIndex = 0
        '
        'pagDiffGram
        '
        Me.pagDiffGram.Controls.Add(Me.txtDiffGram)
        Me.pagDiffGram.Location = New System.Drawing.Point(4, 22)
        Me.pagDiffGram.Name = "pagDiffGram"
        Me.pagDiffGram.Size = New System.Drawing.Size(568, 318)
        Me.pagDiffGram.TabIndex = 3
        Me.pagDiffGram.Text = "DiffGram XML"
        '
        'txtDiffGram
        '
        Me.txtDiffGram.Font = New System.Drawing.Font("Lucida Console", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDiffGram.Location = New System.Drawing.Point(8, 8)
        Me.txtDiffGram.Multiline = True
        Me.txtDiffGram.Name = "txtDiffGram"
        Me.txtDiffGram.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDiffGram.Size = New System.Drawing.Size(552, 300)
        Me.txtDiffGram.TabIndex = 0
        Me.txtDiffGram.Text = ""
        Me.txtDiffGram.WordWrap = False
        '
        'pagCAML
        '
        Me.pagCAML.Controls.Add(Me.btnSendCAML)
        Me.pagCAML.Controls.Add(Me.txtCAML)
        Me.pagCAML.Location = New System.Drawing.Point(4, 22)
        Me.pagCAML.Name = "pagCAML"
        Me.pagCAML.Size = New System.Drawing.Size(568, 318)
        Me.pagCAML.TabIndex = 4
        Me.pagCAML.Text = "CAML XML"
        '
        'btnSendCAML
        '
        Me.btnSendCAML.Enabled = False
        Me.btnSendCAML.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSendCAML.Location = New System.Drawing.Point(184, 288)
        Me.btnSendCAML.Name = "btnSendCAML"
        Me.btnSendCAML.Size = New System.Drawing.Size(176, 24)
        Me.btnSendCAML.TabIndex = 12
        Me.btnSendCAML.Text = "Send &Edited CAML Document"
        Me.ttMain.SetToolTip(Me.btnSendCAML, "This button is enabled only if you manually edit the CAML document.")
        '
        'txtCAML
        '
        Me.txtCAML.Font = New System.Drawing.Font("Lucida Console", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCAML.Location = New System.Drawing.Point(8, 8)
        Me.txtCAML.Multiline = True
        Me.txtCAML.Name = "txtCAML"
        Me.txtCAML.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCAML.Size = New System.Drawing.Size(552, 272)
        Me.txtCAML.TabIndex = 1
        Me.txtCAML.Text = ""
        '
        'pagResult
        '
        Me.pagResult.Controls.Add(Me.txtResult)
        Me.pagResult.Location = New System.Drawing.Point(4, 22)
        Me.pagResult.Name = "pagResult"
        Me.pagResult.Size = New System.Drawing.Size(568, 318)
        Me.pagResult.TabIndex = 5
        Me.pagResult.Text = "Update Result"
        '
        'txtResult
        '
        Me.txtResult.Font = New System.Drawing.Font("Lucida Console", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.Location = New System.Drawing.Point(8, 8)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(552, 296)
        Me.txtResult.TabIndex = 2
        Me.txtResult.Text = ""
        '
        'frmWSSUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 359)
        Me.Controls.Add(Me.tabMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWSSUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Windows SharePoint Services Lists Web Service Client"
        Me.tabMain.ResumeLayout(False)
        Me.pagGetCollection.ResumeLayout(False)
        Me.pagGetSchema.ResumeLayout(False)
        Me.pagGetItems.ResumeLayout(False)
        CType(Me.dgItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagDiffGram.ResumeLayout(False)
        Me.pagCAML.ResumeLayout(False)
        Me.pagResult.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
