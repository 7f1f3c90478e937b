' Runs a tray-icon file watcher: the user picks a file, folder or wildcard pattern, and turning
' monitoring on points FileSystemWatcher1 at it. Watcher events beep and route through
' SetNotifyIcon, which swaps the tray icon and shows the message as both the tray tooltip and the
' status bar text. The checkbox, the context-menu item and a double-click on the tray icon all
' lead into StartMonitor or StopMonitor. Those two keep chkEnable and ctxMonitor in step.
Imports System.IO

Public Class frmWatch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' STA threading is needed for the file dialog and the OLE drag-and-drop on the path box.
    ''' </summary>
    <STAThread()> _
       Public Shared Sub Main()
        Application.Run(New frmWatch())
    End Sub

    ''' <summary>
    ''' msStartup is only the starting value of SetNotifyIcon's remembered state, so the first real
    ''' state always differs and loads an icon.
    ''' </summary>
    Private Enum MonitorState
        msStartup
        msNotMonitoring
        msMonitoring
        msFileChanged
    End Enum

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Seeds the dialog: an existing file is preselected, an existing folder opens as is, and
        ' otherwise the folder part of the typed text is used if it exists.
        If (File.Exists(txtWatchPath.Text)) Then
            OpenFileDialog1.FileName = txtWatchPath.Text
        ElseIf (Directory.Exists(txtWatchPath.Text)) Then
            OpenFileDialog1.InitialDirectory = txtWatchPath.Text
        ElseIf (txtWatchPath.Text.Trim.Length > 0) AndAlso (Directory.Exists(Path.GetDirectoryName(txtWatchPath.Text))) Then
            OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(txtWatchPath.Text)
        End If
        ' Only files that exist can be returned, so a pattern must be typed by hand rather than
        ' browsed.
        OpenFileDialog1.CheckFileExists = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If OpenFileDialog1.FileName.Length > 0 Then
                txtWatchPath.Text = OpenFileDialog1.FileName
                ToolTip1.SetToolTip(txtWatchPath, txtWatchPath.Text)
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub chkEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnable.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            StartMonitor()
        Else
            StopMonitor()
        End If
    End Sub

    Private Sub ctxMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMonitor.Click
        ToggleMonitor()
    End Sub
    ''' <summary>
    ''' Clears a file-changed alert back to the plain monitoring icon, and only while monitoring is
    ''' on.
    ''' </summary>
    Private Sub ctxReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxReset.Click
        If ctxMonitor.Checked Then
            SetNotifyIcon(MonitorState.msMonitoring, "Monitoring...")
        End If
    End Sub

    Private Sub ctxShowWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxShowWindow.Click
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub ctxExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxExit.Click
        Me.Close()
    End Sub
    Private Sub frmWatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetNotifyIcon(MonitorState.msNotMonitoring, "Monitoring Disabled")
    End Sub

    Private Sub fsw_Events(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed, FileSystemWatcher1.Created, FileSystemWatcher1.Deleted
        Dim msg As String
        Select Case e.ChangeType
            ' Renames come through fsw_Renamed instead, because they carry RenamedEventArgs.
            Case WatcherChangeTypes.Changed
                msg = "File Changed: " + e.FullPath
            Case WatcherChangeTypes.Created
                msg = "File Created: " + e.FullPath
            Case WatcherChangeTypes.Deleted
                msg = "File Deleted: " + e.FullPath
        End Select
        Beep()
        SetNotifyIcon(MonitorState.msFileChanged, msg)
    End Sub
    Private Sub fsw_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
        Dim msg As String
        ' FullPath here is the name after the rename.
        msg = "File Renamed: " + e.FullPath
        Beep()
        SetNotifyIcon(MonitorState.msFileChanged, msg)
    End Sub
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        ToggleMonitor()
    End Sub

    Private Sub txtWatchPath_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtWatchPath.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileArr() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Only the first dropped item is used when several are dragged in.
            txtWatchPath.Text = fileArr(0)
        End If
    End Sub
    Private Sub txtWatchPath_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtWatchPath.DragEnter
        ' Any drag is accepted on entry; DragDrop then ignores data that is not a file list.
        e.Effect = DragDropEffects.All
    End Sub
    Private Sub txtWatchPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWatchPath.TextChanged
        If txtWatchPath.Text.Trim.Length > 0 Then
            ToolTip1.SetToolTip(txtWatchPath, txtWatchPath.Text)
        Else
            ToolTip1.SetToolTip(txtWatchPath, "You can drag a filename here from Windows Explorer")
        End If
    End Sub
    Private Sub SetNotifyIcon(ByVal CurrentState As MonitorState, ByVal Text As String)
        ' Keeps its value between calls, so the icon bitmap is rebuilt only when the state
        ' changes, while the text below is set on every call.
        Static LastState As MonitorState = MonitorState.msStartup
        If CurrentState <> LastState Then
            LastState = CurrentState
            Select Case CurrentState
                Case MonitorState.msNotMonitoring
                    ' Image list slots 0, 1 and 2 hold the icons for off, monitoring and
                    ' file-changed.
                    Dim bmp As Bitmap = CType(ImageList1.Images(0), Bitmap)
                    NotifyIcon1.Icon = Icon.FromHandle(bmp.GetHicon)
                    bmp.Dispose()
                Case MonitorState.msMonitoring
                    Dim bmp As Bitmap = CType(ImageList1.Images(1), Bitmap)
                    NotifyIcon1.Icon = Icon.FromHandle(bmp.GetHicon)
                    bmp.Dispose()
                Case MonitorState.msFileChanged
                    Dim bmp As Bitmap = CType(ImageList1.Images(2), Bitmap)
                    NotifyIcon1.Icon = Icon.FromHandle(bmp.GetHicon)
                    bmp.Dispose()
            End Select
        End If
        'this property makes tooltips for the tray icon
        NotifyIcon1.Text = Text
        StatusBar1.Text = Text
    End Sub
    Private Sub StartMonitor()
        ' A folder is watched whole with no filter; otherwise the last part becomes the filter, so
        ' C:\logs\*.txt watches C:\logs with filter *.txt.
        If Directory.Exists(txtWatchPath.Text) Then
            FileSystemWatcher1.Path = txtWatchPath.Text
            FileSystemWatcher1.Filter = String.Empty
        ElseIf (txtWatchPath.Text.Trim.Length > 0) AndAlso (Directory.Exists(Path.GetDirectoryName(txtWatchPath.Text))) Then 'a filename or file pattern has been supplied
            FileSystemWatcher1.Path = Path.GetDirectoryName(txtWatchPath.Text)
            FileSystemWatcher1.Filter = Path.GetFileName(txtWatchPath.Text)
        Else
            ' The watcher is left unchanged and monitoring stays off.
            ctxMonitor.Checked = False
            StatusBar1.Text = "A valid path wasn't specified..."
            Return
        End If
        FileSystemWatcher1.IncludeSubdirectories = chkMonitorSubs.Checked
        ' Locks the path and subfolder options so they cannot change while the watcher runs.
        grpMonitor.Enabled = False
        ' If chkEnable was unchecked, checking it raises chkEnable_CheckedChanged, which runs
        ' StartMonitor once more. That nested run finds the box already checked, so it goes no
        ' deeper.
        chkEnable.Checked = True : ctxMonitor.Checked = True
        ' Changes to attributes, size or security alone raise no event with this filter.
        FileSystemWatcher1.NotifyFilter = IO.NotifyFilters.FileName Or IO.NotifyFilters.DirectoryName Or IO.NotifyFilters.CreationTime Or IO.NotifyFilters.LastWrite
        SetNotifyIcon(MonitorState.msMonitoring, "Monitoring...")
        ' Events are enabled last, after the path, filter and options are all set.
        FileSystemWatcher1.EnableRaisingEvents = True
    End Sub
    Private Sub StopMonitor()
        SetNotifyIcon(MonitorState.msNotMonitoring, "Monitoring Disabled")
        FileSystemWatcher1.EnableRaisingEvents = False
        ' As in StartMonitor, unchecking chkEnable from here re-enters StopMonitor once through
        ' its CheckedChanged handler.
        chkEnable.Checked = False : ctxMonitor.Checked = False
        grpMonitor.Enabled = True
    End Sub
    Private Sub ToggleMonitor()
        ' ctxMonitor.Checked is the record of whether monitoring is on.
        If ctxMonitor.Checked Then
            ctxMonitor.Checked = False
            StopMonitor()
        Else
            ctxMonitor.Checked = True
            StartMonitor()
        End If
    End Sub
End Class
