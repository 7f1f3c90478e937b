' Drives the frmWatch form on Ui's STA thread, setting its controls and checking the status bar,
' tray icon and FileSystemWatcher settings that result. xUnit builds a new instance for each test,
' so the constructor gives each test a fresh temp folder and Dispose removes it with whatever the
' test wrote. OpenForm records every status text so that short-lived messages can be checked after
' later events overwrite them. Invoke calls non-public On... methods to raise drag-drop, rename
' and tray double-click events that code cannot otherwise trigger.
Imports Xunit
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports FileWatch

''' <summary>
''' Each test works in a folder of its own under the temp folder, short enough for the tray
''' tooltip to hold the paths.
''' </summary>
Public Class FileWatchTests
    Implements IDisposable

    ''' <summary>
    ''' Six of the GUID's 32 hex digits keep the name short while making a clash with another run
    ''' unlikely.
    ''' </summary>
    Private strFolder As String = Path.Combine(Path.GetTempPath(), "fw" & Guid.NewGuid().ToString("N").Substring(0, 6))

    Public Sub New()
        ' CreateDirectory also makes missing parents, so this one call creates both the test
        ' folder and its sub folder.
        Directory.CreateDirectory(Path.Combine(strFolder, "sub"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(strFolder, True)
    End Sub

    ''' <summary>
    ''' Except in the tray test, this runs before monitoring starts, so creating the file raises no
    ''' watcher event.
    ''' </summary>
    Private Function MakeFile(ByVal strName As String) As String
        Dim strFile As String = Path.Combine(strFolder, strName)
        File.WriteAllText(strFile, "first")
        Return strFile
    End Function

    ''' <summary>Opens the form and collects every text its status bar shows.</summary>
    Private Shared Function OpenForm(ByVal lstStatus As List(Of String)) As frmWatch
        Dim frm As New frmWatch()
        ' The Contains checks in the tests rely on this list, because each new change overwrites
        ' the status bar text.
        AddHandler frm.StatusBar1.TextChanged, Sub() lstStatus.Add(frm.StatusBar1.Text)
        ' Show rather than ShowDialog keeps control in the test; the form's queued events only run
        ' when Ui.WaitFor pumps messages.
        frm.Show()
        Return frm
    End Function

    Private Shared Sub Invoke(ByVal target As Object, ByVal strMethod As String, ByVal e As EventArgs)
        ' The parameter type is taken from e: DragEventArgs picks OnDragDrop(DragEventArgs) and
        ' EventArgs.Empty picks OnDoubleClick(EventArgs); calling the method raises the event that
        ' the form handles.
        target.GetType().GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    <Fact>
    Public Sub WindowOpensWithMonitoringDisabled()
        Ui.Run(Sub()
                   Dim frm As frmWatch = OpenForm(New List(Of String))
                   Assert.NotNull(frm.Icon)
                   Assert.NotNull(frm.NotifyIcon1.Icon)
                   Assert.Equal("Monitoring Disabled", frm.StatusBar1.Text)
                   Assert.Equal("Monitoring Disabled", frm.NotifyIcon1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowseAndDropSetThePathAndItsTooltip()
        Dim strPicked As String = MakeFile("picked.txt")
        Dim strDropped As String = MakeFile("dropped.txt")
        Ui.Run(Sub()
                   Dim frm As frmWatch = OpenForm(New List(Of String))
                   Assert.Equal("You can drag a filename here from Windows Explorer", frm.ToolTip1.GetToolTip(frm.txtWatchPath))
                   frm.txtWatchPath.Text = strFolder
                   ' Queued before the click, because the dialog opens inside PerformClick and
                   ' Ui's timer types this into its file name box.
                   Ui.Answers.Enqueue(strPicked)
                   frm.btnBrowse.PerformClick()
                   Assert.Equal(strPicked, frm.txtWatchPath.Text)

                   ' A drop of two files; the assertions show that only the first, strDropped, is
                   ' taken.
                   Invoke(frm.txtWatchPath, "OnDragDrop", New DragEventArgs( _
                       New DataObject(DataFormats.FileDrop, {strDropped, strPicked}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
                   Assert.Equal(strDropped, frm.txtWatchPath.Text)
                   Assert.Equal(strDropped, frm.ToolTip1.GetToolTip(frm.txtWatchPath))
               End Sub)
    End Sub

    <Fact>
    Public Sub EnableWatchesAFolderAFileOrAPattern()
        Dim strFile As String = MakeFile("a.txt")
        Ui.Run(Sub()
                   Dim frm As frmWatch = OpenForm(New List(Of String))
                   Dim fsw As FileSystemWatcher = frm.FileSystemWatcher1
                   ' A file under a folder that does not exist: monitoring must not start, which
                   ' the still-enabled group box shows.
                   frm.txtWatchPath.Text = Path.Combine(strFolder, "nosuch", "a.txt")
                   frm.chkEnable.Checked = True
                   Assert.Equal("A valid path wasn't specified...", frm.StatusBar1.Text)
                   Assert.True(frm.grpMonitor.Enabled)
                   frm.chkEnable.Checked = False

                   frm.txtWatchPath.Text = strFolder
                   frm.chkEnable.Checked = True
                   Assert.Equal("Monitoring...", frm.StatusBar1.Text)
                   Assert.True(fsw.EnableRaisingEvents)
                   Assert.Equal(strFolder, fsw.Path)
                   Assert.False(fsw.IncludeSubdirectories)
                   Assert.False(frm.grpMonitor.Enabled)
                   frm.chkEnable.Checked = False
                   Assert.False(fsw.EnableRaisingEvents)
                   Assert.Equal("Monitoring Disabled", frm.StatusBar1.Text)
                   Assert.True(frm.grpMonitor.Enabled)

                   ' A file path is split: its folder becomes the watcher's Path and its name the
                   ' Filter.
                   frm.txtWatchPath.Text = strFile
                   frm.chkEnable.Checked = True
                   Assert.Equal({strFolder, "a.txt"}, {fsw.Path, fsw.Filter})
                   frm.chkEnable.Checked = False

                   ' A wildcard name that matches no file is still accepted and becomes the
                   ' Filter, and chkMonitorSubs turns on IncludeSubdirectories.
                   frm.txtWatchPath.Text = Path.Combine(strFolder, "*.log")
                   frm.chkMonitorSubs.Checked = True
                   frm.chkEnable.Checked = True
                   Assert.Equal({strFolder, "*.log"}, {fsw.Path, fsw.Filter})
                   Assert.True(fsw.IncludeSubdirectories)
               End Sub)
    End Sub

    <Fact>
    Public Sub ChangesShowInTheStatusBarAndTray()
        Dim strFile As String = Path.Combine(strFolder, "b.txt")
        Dim strRenamed As String = Path.Combine(strFolder, "c.txt")
        Ui.Run(Sub()
                   Dim lstStatus As New List(Of String)
                   Dim frm As frmWatch = OpenForm(lstStatus)
                   frm.txtWatchPath.Text = strFolder
                   frm.chkEnable.Checked = True
                   ' Kept so that the NotSame check can show the first change replaces the tray
                   ' icon object.
                   Dim icoMonitoring As Drawing.Icon = frm.NotifyIcon1.Icon

                   File.WriteAllText(strFile, "new")
                   ' On failure the message lists every status seen, joined by |, to show what
                   ' arrived instead.
                   Assert.True(Ui.WaitFor(Function() lstStatus.Contains("File Created: " & strFile)), String.Join("|", lstStatus))
                   Assert.NotSame(icoMonitoring, frm.NotifyIcon1.Icon)
                   File.AppendAllText(strFile, " and more")
                   Assert.True(Ui.WaitFor(Function() lstStatus.Contains("File Changed: " & strFile)), String.Join("|", lstStatus))
                   File.Delete(strFile)
                   Assert.True(Ui.WaitFor(Function() lstStatus.Contains("File Deleted: " & strFile)), String.Join("|", lstStatus))
                   ' Mono's watcher reports a rename as a delete and a create, so the rename is raised here.
                   Invoke(frm.FileSystemWatcher1, "OnRenamed", New RenamedEventArgs(WatcherChangeTypes.Renamed, strFolder, "c.txt", "b.txt"))
                   ' RenamedEventArgs takes the directory, the new name and then the old name, so
                   ' FullPath is c.txt and the status names strRenamed.
                   Assert.True(Ui.WaitFor(Function() lstStatus.Contains("File Renamed: " & strRenamed)), String.Join("|", lstStatus))
                   Assert.Equal(frm.StatusBar1.Text, frm.NotifyIcon1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub TrayMenuAndDoubleClickDriveTheWindowAndMonitoring()
        Ui.Run(Sub()
                   Dim frm As frmWatch = OpenForm(New List(Of String))
                   frm.txtWatchPath.Text = strFolder
                   frm.btnOK.PerformClick()
                   Assert.True(Ui.WaitFor(Function() frm.WindowState = FormWindowState.Minimized))

                   ' With monitoring off, this menu item turns it on and checks chkEnable.
                   frm.ctxMonitor.PerformClick()
                   Assert.True(frm.chkEnable.Checked)
                   Assert.True(frm.FileSystemWatcher1.EnableRaisingEvents)
                   ' Made after monitoring starts, so its creation produces a File status.
                   MakeFile("d.txt")
                   Assert.True(Ui.WaitFor(Function() frm.StatusBar1.Text.StartsWith("File ")))
                   ' Reset puts the tray text back to the plain monitoring text after a change
                   ' message.
                   frm.ctxReset.PerformClick()
                   Assert.Equal("Monitoring...", frm.NotifyIcon1.Text)

                   frm.ctxShowWindow.PerformClick()
                   Assert.True(Ui.WaitFor(Function() frm.WindowState = FormWindowState.Normal))
                   ' A tray double-click toggles monitoring; it was on here, so it turns off.
                   Invoke(frm.NotifyIcon1, "OnDoubleClick", EventArgs.Empty)
                   Assert.False(frm.chkEnable.Checked)
                   Assert.Equal("Monitoring Disabled", frm.NotifyIcon1.Text)
                   frm.ctxMonitor.PerformClick()
                   Assert.True(frm.FileSystemWatcher1.EnableRaisingEvents)

                   ' Exit disposes the form rather than only hiding it.
                   frm.ctxExit.PerformClick()
                   Assert.True(frm.IsDisposed)
               End Sub)
    End Sub
End Class
