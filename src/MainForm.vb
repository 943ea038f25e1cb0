' Collects video files dropped onto the form into a list and converts each one by running
' HandBrakeCLI.exe from the program's own folder. During DragEnter, HasFiles decides whether to
' accept the drop, and DragDrop then uses ScanPath to add Job entries while skipping duplicates.
' Starting, from the button, the Run menu or the Alt key, asks for a target folder, hides the form
' and calls Process, which runs one converter at a time with the text in txtCustom. Mode, custom
' parameters, topmost state, window position and last target folder are read from My.Settings at
' load and written back on close.
Imports System.IO
Imports System.Reflection

Public Class MainForm

#Region " Declarations "

    Const SCRIPT_NAME As String = "EasyConv Script.bat"
    Const HANDBRAKE_NAME As String = "HandBrakeCLI.exe"
    Const TOPMOST_OPACITY As Single = 0.7F

    ''' <summary>
    ''' In these templates {0} receives the source path and {1} receives the target folder joined
    ''' with the source name without its extension, and the template itself appends .m4v. For
    ''' example, C:\v\clip.avi with target D:\out gives -o "D:\out\clip.m4v".
    ''' </summary>
    Const params_mpeg4 As String = " -i ""{0}"" -o ""{1}.m4v"" -f mp4 -X 480 -e ffmpeg -q 9 -E faac -R 48 -B 128 -v 0"
    Const params_h264 As String = " -i ""{0}"" -o ""{1}.m4v"" -f mp4 -X 640 -e x264 -q 20 -E faac -R 48 -B 160 -v 0"


    ''' <summary>
    ''' Wraps one source path. ToString shows only the file name in lstFiles, and Equals lets
    ''' Items.Contains in ScanPath reject a path that is already listed.
    ''' </summary>
    Public Class Job

        Public Path As String
        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub
        Public Overrides Function ToString() As String
            Return System.IO.Path.GetFileName(Path)
        End Function
        ''' <summary>
        ''' String.Equals is an ordinal, case-sensitive comparison, so two Jobs count as equal only
        ''' when their path strings match exactly.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf (obj) Is Job Then
                Return Path.Equals(DirectCast(obj, Job).Path)
            Else
                Return MyBase.Equals(obj)
            End If
        End Function
    End Class

#End Region

#Region " Random "

    ''' <summary>
    ''' The same steps are repeated in MainForm_KeyDown for the Alt key, so any change here should
    ''' be made there too.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click, RunToolStripMenuItem.Click

        FolderBrowserDialog.SelectedPath = CStr(My.Settings.Item("target"))

        If FolderBrowserDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        'Most recent path
        My.Settings.Item("target") = FolderBrowserDialog.SelectedPath

        ' The form stays hidden while Process blocks the UI thread. On success, closing the form
        ' triggers FormClosed, which saves the settings. On failure the form reappears and keeps
        ' its list.
        Me.Visible = False
        Try
            Process(FolderBrowserDialog.SelectedPath, txtCustom.Text)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error processing script", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try

    End Sub

#End Region

    Sub Process(ByVal target As String, ByVal params As String)

        Dim scriptFile As String = Path.Combine(Path.GetTempPath(), SCRIPT_NAME)
        ' HandBrakeCLI.exe is expected beside the entry assembly. The exception thrown when it is
        ' missing reaches the caller's message box before any job runs.
        Dim handBrakeFile As String = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), HANDBRAKE_NAME)
        If Not System.IO.File.Exists(handBrakeFile) Then
            Throw New FileNotFoundException("HandBrakeCLI.exe not present at " + handBrakeFile, handBrakeFile)
        End If


        For Each currentJob As Job In lstFiles.Items

            ' params comes from txtCustom, so custom text needs the {0} and {1} placeholders to
            ' receive the paths, and a stray brace makes String.Format throw. WaitForExit keeps
            ' conversions strictly one after another.
            Dim converter = System.Diagnostics.Process.Start(handBrakeFile, String.Format(params, currentJob.Path, Path.Combine(target, Path.GetFileNameWithoutExtension(currentJob.Path))))
            converter.WaitForExit()
            converter.Dispose()


        Next

        ' The list is cleared only if every job started without an exception. A failure partway
        ' through leaves the jobs that already finished still in the list.
        lstFiles.Items.Clear()
        btnStart.Enabled = False

    End Sub


#Region " Drag/Drop "
    Private Sub MainForm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            ' filesFound starts False and is ORed across every dropped item, so one supported
            ' video anywhere makes the whole drop acceptable.
            Dim filesFound As Boolean
            For Each dropedItem As Object In CType(e.Data.GetData(DataFormats.FileDrop), Array)
                filesFound = filesFound Or HasFiles(dropedItem.ToString())
            Next

            If filesFound Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

            ' When nothing usable is being dragged, the list is swapped for the label that names
            ' the supported types.
            lblSupportedTypes.Visible = Not filesFound
            lstFiles.Visible = filesFound

        End If
        ' A topmost form is shown fully opaque while something is dragged over it. DragLeave and
        ' DragDrop restore the reduced opacity.
        If TopMost Then Me.Opacity = 1.0
    End Sub

    Private Sub MainForm_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DragLeave
        If TopMost Then Me.Opacity = TOPMOST_OPACITY
        lblSupportedTypes.Visible = False
        lstFiles.Visible = True
    End Sub

    Private Sub MainForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop

        Try
            For Each dropedItem As Object In CType(e.Data.GetData(DataFormats.FileDrop), Array)

                ScanPath(dropedItem.ToString())
            Next
        Catch ex As Exception
            ' An exception stops scanning the remaining items, but jobs added before it stay in
            ' the list.
            MessageBox.Show("Error doing Drag/Drop")
        End Try
        If TopMost Then Me.Opacity = TOPMOST_OPACITY
        btnStart.Enabled = lstFiles.Items.Count > 0

        lblSupportedTypes.Visible = False
        lstFiles.Visible = True

    End Sub

#End Region

    ''' <summary>
    ''' Directory.GetFiles returns only files, so a dropped folder contributes its direct files and
    ''' its subfolders are never visited. Lowercasing first lets .AVI match. This extension list
    ''' must match the one in HasFiles.
    ''' </summary>
    Sub ScanPath(ByVal str As String)

        If Directory.Exists(str) Then
            For Each filePath As String In Directory.GetFiles(str)
                ScanPath(filePath)
            Next
        End If

        If File.Exists(str) Then
            Select Case Path.GetExtension(str.ToLower())
                Case ".avi", ".wmv", ".rmvb", ".mpg", ".mpeg"
                    Dim j As New Job(str)
                    If Not lstFiles.Items.Contains(j) Then lstFiles.Items.Add(j)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Mirrors ScanPath's walk and extension list but returns on the first match without touching
    ''' the list.
    ''' </summary>
    Function HasFiles(ByVal str As String) As Boolean

        If Directory.Exists(str) Then
            For Each filePath As String In Directory.GetFiles(str)
                If HasFiles(filePath) Then Return True
            Next
        End If

        If File.Exists(str) Then
            Select Case Path.GetExtension(str.ToLower())
                Case ".avi", ".wmv", ".rmvb", ".mpg", ".mpeg"
                    Return True
            End Select
        End If

        Return False
    End Function

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.KeyPreview = True

        ' If the stored mode matches none of these cases, no option button is checked here.
        Select Case My.Settings.Item("mode")
            Case "mpeg4" : optMPEG4.Checked = True
            Case "h.264" : optH264.Checked = True
            Case "custom"
                optCustom.Checked = True
                txtCustom.Text = CStr(My.Settings.Item("params_custom"))
        End Select
        chkTopMost.Checked = CBool(My.Settings.Item("topmost"))
        TopMost = CBool(My.Settings.Item("topmost"))
        ' Syncs txtCustom with the option just restored. For a preset mode this overwrites the
        ' text with the preset string.
        optCheckedChanged(Nothing, Nothing)

        ' A missing value, or one that places the form entirely off the left of the screen, is
        ' replaced with the right edge of the primary working area. For example, width 1920 with a
        ' form width of 300 gives 1620. The top is handled the same way.
        If Not IsNumeric(My.Settings.Item("window_left")) OrElse CInt(My.Settings.Item("window_left")) < -Me.Width Then
            My.Settings.Item("window_left") = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width)
        End If
        If Not IsNumeric(My.Settings.Item("window_top")) OrElse CInt(My.Settings.Item("window_top")) < -Me.Height Then
            My.Settings.Item("window_top") = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height)
        End If

        Me.Left = CInt(My.Settings.Item("window_left"))
        Me.Top = CInt(My.Settings.Item("window_top"))

        FolderBrowserDialog.SelectedPath = CStr(My.Settings.Item("target"))
        btnStart.Enabled = False
    End Sub

    Private Sub MainForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Any state other than the two presets is stored as custom together with the current
        ' parameter text.
        If optMPEG4.Checked Then
            My.Settings.Item("mode") = "mpeg4"
        ElseIf optH264.Checked Then
            My.Settings.Item("mode") = "h.264"
        Else
            My.Settings.Item("mode") = "custom"
            My.Settings.Item("params_custom") = txtCustom.Text
        End If

        My.Settings.Item("topmost") = chkTopMost.Checked
        My.Settings.Item("window_left") = Me.Left
        My.Settings.Item("window_top") = Me.Top
        My.Settings.Item("target") = FolderBrowserDialog.SelectedPath


    End Sub

    Private Sub lstFiles_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyDown
        If e.KeyCode = Keys.Delete AndAlso lstFiles.SelectedItems.Count > 0 Then
            ' The selection is copied into an array first, because removing items while
            ' enumerating the live SelectedItems collection would change it underneath the loop.
            Dim tempList(lstFiles.SelectedItems.Count - 1) As Object
            lstFiles.SelectedItems.CopyTo(tempList, 0)
            For Each lstItem As Object In tempList
                lstFiles.Items.Remove(lstItem)
            Next
            btnStart.Enabled = lstFiles.Items.Count > 0
        End If

    End Sub

    Private Sub lnkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' TopMost is dropped while the modal About box is open so it is not hidden behind this
        ' form, then restored from the checkbox.
        TopMost = False
        Dim about As New AboutBox
        about.ShowDialog()
        If chkTopMost.Checked Then TopMost = True
    End Sub

    Private Sub optCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustom.CheckedChanged, optH264.CheckedChanged, optMPEG4.CheckedChanged
        ' Presets write their string into txtCustom, so Process always reads its parameters from
        ' that one box, which is shown only in custom mode.
        txtCustom.Enabled = optCustom.Checked
        txtCustom.Visible = optCustom.Checked

        If optH264.Checked Then
            txtCustom.Text = params_h264
        ElseIf optMPEG4.Checked Then
            txtCustom.Text = params_mpeg4
        End If

    End Sub

    Private Sub chkTopMost_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTopMost.CheckedChanged
        TopMost = chkTopMost.Checked
        If chkTopMost.Checked Then
            ' A topmost form is drawn semi-transparent at TOPMOST_OPACITY.
            Me.Opacity = TOPMOST_OPACITY
        Else
            Me.Opacity = 1
        End If

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Keys.Menu is the Alt key. Load sets KeyPreview, so the form sees it even when a child
        ' control has focus.
        If e.KeyCode = Keys.Menu Then
            FolderBrowserDialog.SelectedPath = CStr(My.Settings.Item("target"))
            If FolderBrowserDialog.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            My.Settings.Item("target") = FolderBrowserDialog.SelectedPath

            Me.Visible = False
            Try
                Process(FolderBrowserDialog.SelectedPath, txtCustom.Text)
                Me.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error processing script", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Visible = True
            End Try
        End If
    End Sub

    Private Sub ExitALTF4ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ExitALTF4ToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub CreditsToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles CreditsToolStripMenuItem.Click
        ' This uses the default AboutBox instance non-modally and, unlike lnkAbout_LinkClicked,
        ' leaves TopMost unchanged.
        AboutBox.Show()
    End Sub

End Class
