' Drives MainForm as the program does: settings applied at load, drops raised through the form's own
' drag events, keys through the list box, clicks on its controls. Needs a display (Xvfb).
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The shared default settings object that the form reads when it loads, so a test sets values
    ''' here before calling Open and the form picks them up with no other wiring.
    ''' </summary>
    Private ReadOnly Settings As Global.iConv.My.MySettings = Global.iConv.My.MySettings.Default
    ''' <summary>
    ''' A new random temp folder for each test instance; xunit builds one instance per test, so
    ''' files touched by one test never appear in another test's drop.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Only Open assigns this, so it stays Nothing in any test that never opens the form, and
    ''' Dispose checks for that.
    ''' </summary>
    Private Form As Global.iConv.MainForm

    Public Sub New()
        ' Creating the "sub" child also creates Folder itself; the subfolder lets drop tests check
        ' that nested videos are left out.
        Directory.CreateDirectory(Path.Combine(Folder, "sub"))
        ' Resetting before any form is opened gives each test default settings, so it only needs
        ' to set the values it checks.
        Settings.Reset()
    End Sub

    ' The xunit runner starts a Task.Delay as the run ends. Under Mono, the first timer of a
    ' process, started while the runtime shuts down, aborts it (SIGABRT); one started here first
    ' keeps that from happening.
    Shared Sub New()
        ' Wait blocks until the one-millisecond delay has completed, so the timer has fired before
        ' any test runs.
        Threading.Tasks.Task.Delay(1).Wait()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        ' The recursive delete removes touched files, the subfolder and any conversion output at
        ' once.
        Directory.Delete(Folder, True)
    End Sub

    Private Sub Open()
        ' A new form for each Open, so its Load handling, which runs on Show, sees whatever
        ' Settings hold at that moment.
        Form = New Global.iConv.MainForm()
        Form.Show()
    End Sub

    Private Function Touch(ByVal name As String) As String
        Dim file As String = Path.Combine(Folder, name)
        ' Empty content is enough for the drop tests, which check only which names get queued.
        System.IO.File.WriteAllText(file, "")
        Return file
    End Function

    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' Calls a protected On* method of Control by name, so the event runs through the control's
        ' own handlers; because the call goes through virtual dispatch, an override in the form
        ' still runs. An unknown name makes GetMethod return Nothing and Invoke then throws.
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Private Function Drag(ByVal ParamArray paths As String()) As DragEventArgs
        ' Offers the paths as a FileDrop that allows only Copy, with Effect starting at None, so a
        ' test can tell whether the form accepted the drag.
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        ' Only DragEnter is raised; the same args are returned so a test can pass them on to
        ' OnDragDrop.
        Raise(Form, "OnDragEnter", e)
        Return e
    End Function

    Private Function Queued() As String()
        ' Compares items by their text and sorts them ordinally, so upper case comes first: 'B'
        ' (66) sorts before 'a' (97), which is why "B.MPG" precedes "a.avi" in the expected
        ' arrays.
        Return Form.lstFiles.Items.Cast(Of Object)().Select(Function(j) j.ToString()).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Run(ByVal program As String, ByVal arguments As String) As String
        Dim info As New Diagnostics.ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim started As Diagnostics.Process = Diagnostics.Process.Start(info)
        ' Reading all output before WaitForExit keeps a full pipe from stalling the child while
        ' the test waits on it.
        Dim output As String = started.StandardOutput.ReadToEnd()
        started.WaitForExit()
        Return output
    End Function

    <Fact>
    Public Sub Load_AppliesSavedSettings()
        Settings("mode") = "custom"
        Settings("params_custom") = "-i ""{0}"" -o ""{1}.m4v"""
        Settings("topmost") = True
        Settings("window_left") = 10
        Settings("window_top") = 20
        Settings("target") = Folder
        Open()
        Assert.True(Form.optCustom.Checked)
        Assert.True(Form.txtCustom.Visible)
        Assert.Equal("-i ""{0}"" -o ""{1}.m4v""", Form.txtCustom.Text)
        Assert.True(Form.chkTopMost.Checked)
        Assert.True(Form.TopMost)
        Assert.Equal(New Point(10, 20), Form.Location)
        Assert.Equal(Folder, Form.FolderBrowserDialog.SelectedPath)
        ' Nothing is queued yet, so Start must stay disabled.
        Assert.False(Form.btnStart.Enabled)
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData(-5000)>
    Public Sub Load_MissingOrOffScreenPosition_MovesToBottomRight(ByVal stored As Integer?)
        ' Nothing stands for a position never saved and -5000 for one off every screen. For
        ' example, a 1024x768 working area and a 300x200 form give an expected location of (724,
        ' 568).
        Settings("window_left") = stored
        Settings("window_top") = stored
        Open()
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Assert.Equal(New Point(area.Width - Form.Width, area.Height - Form.Height), Form.Location)
    End Sub

    <Fact>
    Public Sub Drop_QueuesEachVideoOnce_FolderWithoutSubfolders_AnyCase()
        Dim avi As String = Touch("a.avi")
        ' An upper-case extension checks that matching ignores case.
        Touch("B.MPG")
        Touch("notes.txt")
        ' Its absence from the queue shows that a dropped folder is read only one level deep.
        Touch(Path.Combine("sub", "c.wmv"))
        Open()
        ' a.avi arrives both directly and through the folder, yet must be queued once.
        Dim e As DragEventArgs = Drag(Folder, avi)
        Assert.Equal(DragDropEffects.Copy, e.Effect)
        Raise(Form, "OnDragDrop", e)
        Assert.Equal({"B.MPG", "a.avi"}, Queued())
        Assert.True(Form.btnStart.Enabled)
    End Sub

    <Fact>
    Public Sub Drag_WithoutVideos_IsRefused_AndShowsSupportedTypes()
        Touch("notes.txt")
        ' The only video sits in the subfolder, so this drag holds no video the form would queue.
        Touch(Path.Combine("sub", "c.wmv"))
        Open()
        Assert.Equal(DragDropEffects.None, Drag(Folder).Effect)
        Assert.True(Form.lblSupportedTypes.Visible)
        Assert.False(Form.lstFiles.Visible)
        Raise(Form, "OnDragLeave", EventArgs.Empty)
        Assert.False(Form.lblSupportedTypes.Visible)
        Assert.True(Form.lstFiles.Visible)
    End Sub

    <Fact>
    Public Sub DeleteKey_RemovesSelectedFiles_AndDisablesStartWhenEmpty()
        Touch("a.avi")
        Touch("b.avi")
        Touch("c.avi")
        Open()
        Raise(Form, "OnDragDrop", Drag(Folder))
        ' IndexOf with a new Job for the same path only finds the item if Job compares equal by
        ' path; otherwise it returns -1 and SetSelected throws.
        Form.lstFiles.SetSelected(Form.lstFiles.Items.IndexOf(New Global.iConv.MainForm.Job(Path.Combine(Folder, "a.avi"))), True)
        Form.lstFiles.SetSelected(Form.lstFiles.Items.IndexOf(New Global.iConv.MainForm.Job(Path.Combine(Folder, "c.avi"))), True)
        ' The key is raised on the list box itself, not on the form.
        Raise(Form.lstFiles, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal({"b.avi"}, Queued())
        Assert.True(Form.btnStart.Enabled)
        ' Index 0 is b.avi, the only item left.
        Form.lstFiles.SetSelected(0, True)
        Raise(Form.lstFiles, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Empty(Queued())
        Assert.False(Form.btnStart.Enabled)
    End Sub

    <Fact>
    Public Sub Presets_WriteTheirParameters_CustomShowsTheBox()
        ' "h.264" is the stored mode that selects the x264 preset.
        Settings("mode") = "h.264"
        Open()
        Assert.Contains("-e x264", Form.txtCustom.Text)
        Assert.False(Form.txtCustom.Visible)
        ' Checking an option rewrites the parameter text at once, before the next assert.
        Form.optMPEG4.Checked = True
        Assert.Contains("-e ffmpeg", Form.txtCustom.Text)
        Assert.False(Form.txtCustom.Visible)
        Form.optCustom.Checked = True
        Assert.True(Form.txtCustom.Visible)
        Assert.True(Form.txtCustom.Enabled)
        ' Switching to custom keeps the text the last preset wrote, so editing starts from those
        ' parameters.
        Assert.Contains("-e ffmpeg", Form.txtCustom.Text)
    End Sub

    <Fact>
    Public Sub AlwaysOnTop_KeepsWindowOnTopAtSeventyPercent_OpaqueWhileDragging()
        Open()
        Form.chkTopMost.Checked = True
        Assert.True(Form.TopMost)
        ' Precision 2 rounds both values to two decimals before comparing, as Opacity need not
        ' come back as exactly 0.7.
        Assert.Equal(0.7, Form.Opacity, 2)
        ' A drag entering raises the window to full opacity; leaving drops it back to 70 percent
        ' while on-top stays checked.
        Drag(Touch("a.avi"))
        Assert.Equal(1.0, Form.Opacity, 2)
        Raise(Form, "OnDragLeave", EventArgs.Empty)
        Assert.Equal(0.7, Form.Opacity, 2)
        Form.chkTopMost.Checked = False
        Assert.False(Form.TopMost)
        Assert.Equal(1.0, Form.Opacity, 2)
    End Sub

    <Fact>
    Public Sub Credits_OpensTheAboutBox()
        Open()
        Form.CreditsToolStripMenuItem.PerformClick()
        ' Single fails if no box or more than one is open; PerformClick has returned by now, so
        ' the box is not holding the test in a modal loop.
        Dim about As Global.iConv.AboutBox = Application.OpenForms.OfType(Of Global.iConv.AboutBox)().Single()
        ' Needs a product name starting with iConv, then a version of at least major.minor, as
        ' AboutBox_Load builds it.
        Assert.Matches("^iConv\S* \d+\.\d+", about.lblProduct.Text)
        about.btnOK.PerformClick()
        Assert.Empty(Application.OpenForms.OfType(Of Global.iConv.AboutBox)())
    End Sub

    <Fact>
    Public Sub SettingsShownAtClose_ComeBackAtNextStart()
        Open()
        Form.optCustom.Checked = True
        Form.txtCustom.Text = "-i ""{0}"" -o ""{1}.m4v"" -v 1"
        Form.chkTopMost.Checked = True
        Form.Location = New Point(33, 44)
        Form.FolderBrowserDialog.SelectedPath = Folder
        ' Closing writes the window's state into Settings. Save and Reload then round-trip it
        ' through the stored file, so the second Open reads persisted values, not ones still held
        ' in memory.
        Form.Close()
        Settings.Save()
        Settings.Reload()
        Open()
        Assert.True(Form.optCustom.Checked)
        Assert.Equal("-i ""{0}"" -o ""{1}.m4v"" -v 1", Form.txtCustom.Text)
        Assert.True(Form.chkTopMost.Checked)
        Assert.Equal(New Point(33, 44), Form.Location)
        Assert.Equal(Folder, Form.FolderBrowserDialog.SelectedPath)
    End Sub

    <Fact>
    Public Sub Process_ConvertsEachQueuedVideoToM4v_ThenClearsTheList()
        ' Output goes to its own folder so the converted files do not mix with the inputs.
        Dim target As String = Directory.CreateDirectory(Path.Combine(Folder, "out")).FullName
        For Each name As String In {"a.avi", "b.mpg"}
            ' ffmpeg's lavfi testsrc source writes a real one-second 160x120 clip, and -y
            ' overwrites any existing file.
            Run("ffmpeg", "-loglevel error -y -f lavfi -i testsrc=size=160x120:rate=25 -t 1 """ & Path.Combine(Folder, name) & """")
        Next
        Open()
        Raise(Form, "OnDragDrop", Drag(Folder))
        ' Calls Process directly with the current parameters, which skips the folder dialog; the
        ' checks right after it rely on conversion having finished.
        Form.Process(target, Form.txtCustom.Text)
        For Each name As String In {"a.m4v", "b.m4v"}
            ' With nw=1, ffprobe prints bare key=value lines, so plain Contains checks work;
            ' "mov,mp4" is how ffprobe names the MP4 family.
            Dim probe As String = Run("ffprobe", "-v error -show_entries format=format_name:stream=codec_type -of default=nw=1 """ & Path.Combine(target, name) & """")
            Assert.Contains("format_name=mov,mp4", probe)
            Assert.Contains("codec_type=video", probe)
        Next
        Assert.Empty(Queued())
        Assert.False(Form.btnStart.Enabled)
    End Sub

    ' Start, File > Run and the Alt key: the folder dialog, opened on the last target, is accepted
    ' with OK, and so is the error message. Parameters that String.Format rejects bring the window
    ' back; a preset converts the queue there and closes the window.
    <Theory>
    <InlineData("Start")>
    <InlineData("File > Run")>
    <InlineData("Alt")>
    Public Sub StartRunOrAlt_ConvertsIntoTheChosenFolder_WindowReturnsAfterAnError(ByVal trigger As String)
        Dim target As String = Directory.CreateDirectory(Path.Combine(Folder, "out")).FullName
        Run("ffmpeg", "-loglevel error -y -f lavfi -i testsrc=size=160x120:rate=25 -t 1 """ & Path.Combine(Folder, "a.avi") & """")
        Settings("target") = target
        Open()
        Raise(Form, "OnDragDrop", Drag(Folder))
        Dim convert As Action = Sub()
                                    Select Case trigger
                                        Case "Start" : Form.btnStart.PerformClick()
                                        Case "File > Run" : Form.RunToolStripMenuItem.PerformClick()
                                        ' Keys.Menu is the key code for Alt.
                                        Case "Alt" : Raise(Form, "OnKeyDown", New KeyEventArgs(Keys.Menu))
                                    End Select
                                End Sub
        ' A WinForms Timer ticks on the UI thread, which keeps pumping messages during a modal
        ' loop, so every 100 ms each modal form then open is given OK, which closes it.
        Using dialogs As New Timer With {.Interval = 100}
            AddHandler dialogs.Tick, Sub()
                                         ' ToArray copies the list first, because closing a dialog
                                         ' changes OpenForms during the loop.
                                         For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                             dialog.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
            dialogs.Start()
            Form.optCustom.Checked = True
            ' The lone "{" makes String.Format throw, so the error path runs and the window and
            ' queue must survive it.
            Form.txtCustom.Text = "{0} {"
            convert()
            Assert.True(Form.Visible)
            Assert.Equal({"a.avi"}, Queued())
            Form.optMPEG4.Checked = True
            ' A preset's parameters format cleanly, so this run converts a.avi and closes the
            ' window.
            convert()
        End Using
        ' These are checked after the timer is disposed, once no dialog answering is needed.
        Assert.True(File.Exists(Path.Combine(target, "a.m4v")))
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub FileExit_ClosesTheWindow()
        Open()
        Form.ExitALTF4ToolStripMenuItem.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

End Class
