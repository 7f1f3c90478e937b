Partial Class frmWatch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ctxMonitor As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents ctxReset As System.Windows.Forms.MenuItem
    Friend WithEvents ctxShowWindow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ctxExit As System.Windows.Forms.MenuItem
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents grpMonitor As System.Windows.Forms.GroupBox
    Friend WithEvents txtWatchPath As System.Windows.Forms.TextBox
    Friend WithEvents chkMonitorSubs As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWatch))
        Me.grpMonitor = New System.Windows.Forms.GroupBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.chkMonitorSubs = New System.Windows.Forms.CheckBox
        Me.txtWatchPath = New System.Windows.Forms.TextBox
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ctxMonitor = New System.Windows.Forms.MenuItem
        Me.ctxReset = New System.Windows.Forms.MenuItem
        Me.ctxShowWindow = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.ctxExit = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.grpMonitor.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMonitor
        '
        Me.grpMonitor.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnBrowse, Me.chkMonitorSubs, Me.txtWatchPath})
        Me.grpMonitor.Location = New System.Drawing.Point(8, 16)
        Me.grpMonitor.Name = "grpMonitor"
        Me.grpMonitor.Size = New System.Drawing.Size(416, 104)
        Me.grpMonitor.TabIndex = 0
        Me.grpMonitor.TabStop = False
        Me.grpMonitor.Text = "Select a file with Browse  or type a directory name to monitor for changes"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(320, 64)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        Me.ToolTip1.SetToolTip(Me.btnBrowse, "Click to browse for a filename to monitor")
        '
        'chkMonitorSubs
        '
        Me.chkMonitorSubs.Location = New System.Drawing.Point(56, 64)
        Me.chkMonitorSubs.Name = "chkMonitorSubs"
        Me.chkMonitorSubs.Size = New System.Drawing.Size(184, 24)
        Me.chkMonitorSubs.TabIndex = 1
        Me.chkMonitorSubs.Text = "Monitor Subdirectories"
        Me.ToolTip1.SetToolTip(Me.chkMonitorSubs, "Use this option to monitor all subdirectories below your target directory")
        '
        'txtWatchPath
        '
        Me.txtWatchPath.AllowDrop = True
        Me.txtWatchPath.Location = New System.Drawing.Point(16, 32)
        Me.txtWatchPath.Name = "txtWatchPath"
        Me.txtWatchPath.Size = New System.Drawing.Size(384, 20)
        Me.txtWatchPath.TabIndex = 0
        Me.txtWatchPath.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtWatchPath, "You can drag a filename here from Windows Explorer")
        '
        'chkEnable
        '
        Me.chkEnable.Location = New System.Drawing.Point(64, 128)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(120, 24)
        Me.chkEnable.TabIndex = 1
        Me.chkEnable.Text = "Enable Monitoring"
        Me.ToolTip1.SetToolTip(Me.chkEnable, "Click to start monitoring your chosen filename")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(328, 128)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Click to send the form to the tray area of the taskbar")
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 160)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(432, 22)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 3
        Me.StatusBar1.Text = "Enter a filename, set options, and click Enable Monitoring to begin"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenu = Me.ContextMenu1
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ctxMonitor, Me.ctxReset, Me.ctxShowWindow, Me.MenuItem4, Me.ctxExit})
        '
        'ctxMonitor
        '
        Me.ctxMonitor.Index = 0
        Me.ctxMonitor.Text = "&Monitor"
        '
        'ctxReset
        '
        Me.ctxReset.Index = 1
        Me.ctxReset.Text = "&Reset"
        '
        'ctxShowWindow
        '
        Me.ctxShowWindow.Index = 2
        Me.ctxShowWindow.Text = "&Show Window"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'ctxExit
        '
        Me.ctxExit.Index = 4
        Me.ctxExit.Text = "E&xit"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmWatch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 182)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.StatusBar1, Me.btnOK, Me.chkEnable, Me.grpMonitor})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWatch"
        Me.ShowInTaskbar = False
        Me.Text = "FileWatch Utility"
        Me.ToolTip1.SetToolTip(Me, "The FileWatch utility is used to monitor files or directories for changes. Choose" & _
                    " a file, a file pattern, or a directory to monitor and click the Enable checkbox" & _
                    ".")
        Me.grpMonitor.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
