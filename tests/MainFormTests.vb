''' <summary>
''' Tests MainForm by calling its event handlers directly and checking its list, its buttons and the
''' files it writes. Files for the form to scan are written into the folder of the form's assembly
''' and deleted in Dispose, and xUnit builds a new instance, and so a new form, for each test. A
''' timer answers every prompt the form opens by typing Reply and pressing OK, and records it in
''' Dialogs. Tests therefore set Reply before the call that prompts and count prompts afterwards.
''' Private save dialogs are reached by reflection.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    ' My.Application.Info.DirectoryPath of the form under test: the folder of the loaded VBDeploy.exe.
    Private ReadOnly Dir As String = Path.GetDirectoryName(GetType(MainForm).Assembly.Location)
    ''' <summary>
    ''' Paths to delete in Dispose, including ones the form writes itself; File.Delete does nothing
    ''' for a path that does not exist.
    ''' </summary>
    Private ReadOnly Placed As New List(Of String)
    Private ReadOnly Form As New MainForm()
    ''' <summary>
    ''' Every prompt already answered, so that a dialog which is still closing is not clicked twice
    ''' and tests can count prompts.
    ''' </summary>
    Private ReadOnly Dialogs As New List(Of Form)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, but MsgBox and InputBox run their own message
    ''' loop, so it still fires while a handler waits on one.
    ''' </summary>
    Private WithEvents Answerer As New Timer With {.Interval = 100}
    Private Reply As String = ""

    Public Sub New()
        ' Started before any test body runs, so the first prompt is already covered.
        Answerer.Start()
    End Sub

    ''' <summary>
    ''' The content matters because detection looks inside the file for markers; the default "x"
    ''' holds no marker.
    ''' </summary>
    Private Function Place(name As String, Optional content As String = "x") As String
        Dim file As String = Path.Combine(Dir, name)
        IO.File.WriteAllText(file, content)
        Placed.Add(file)
        Return file
    End Function

    Private Function Find(Of T As Control)(name As String) As T
        ' Searches nested controls too; index 0 throws if no control has that name.
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Private Function List() As ListBox
        Return Find(Of ListBox)("listBox1")
    End Function

    Private Function Items() As String()
        Return List().Items.Cast(Of String)().ToArray()
    End Function

    Private Function Dialog(name As String) As OpenFileDialog
        Return CType(GetType(MainForm).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), OpenFileDialog)
    End Function

    ' Answers each MsgBox or InputBox that opens: types Reply into its text box and presses OK.
    Private Sub AnswererTick(sender As Object, e As EventArgs) Handles Answerer.Tick
        ' Takes a snapshot, because pressing OK closes the dialog and changes OpenForms during the
        ' loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f Is Form OrElse Dialogs.Contains(f) Then Continue For
            Dialogs.Add(f)
            ' Only the dialog's direct children are searched for the text box and the OK button.
            Dim all As New List(Of Control)(f.Controls.Cast(Of Control)())
            For Each box As TextBox In all.OfType(Of TextBox)()
                box.Text = Reply
            Next
            ' First throws if the dialog has no button captioned OK.
            all.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopped first so that no tick reaches the form after it is disposed.
        Answerer.Stop()
        Form.Dispose()
        For Each file As String In Placed
            IO.File.Delete(file)
        Next
    End Sub

    <Fact>
    Public Sub ScanListsEachInstallerAndSkipsTheToolsOwn()
        Place("inno.exe", "Inno Setup")
        Place("nsis.exe", "Nullsoft NSIS")
        Place("Firefox Setup 1.exe")
        Place("app.msi")
        Place("KB1.msu")
        Place("run.bat")
        ' These two names carry an installer marker but must not appear in the list.
        Place("VBDeployRunner.exe", "NSIS")
        Place("unins000.exe", "NSIS")
        ' Calling the Shown handler directly runs the folder scan without showing the form.
        Form.MainFormShown(Form, EventArgs.Empty)
        ' Sorted because the scan order is not fixed. Each item is the name with spaces written as
        ' %20, a space, then the arguments, which may begin with their own space: nsis.exe with "
        ' /S" gives "nsis.exe  /S".
        Assert.Equal(New String() {"Firefox%20Setup%201.exe -ms", "inno.exe  /sp- /silent /norestart", "msiexec.exe /qb- /i ""app.msi"" REBOOT=ReallySuppress",
                                   "nsis.exe  /S", "run.bat ", "wusa.exe  ""KB1.msu"" /quiet /norestart"}, Items().OrderBy(Function(i) i, StringComparer.Ordinal))
        Assert.False(Find(Of Panel)("loadingPanel").Visible)
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub DetectionGoesByExtensionThenMarkerThenName()
        ' Keys are "file name|content". The extension wins over a marker, so nsis.msi still goes
        ' to msiexec; a marker wins over the name, so Firefox.exe containing Wise gets " /s". An
        ' unknown file gets "OtherInstaller".
        Dim cases As New Dictionary(Of String, String()) From {
            {"nsis.msi|NSIS", {"msiexec.exe", "/qb- /i ""nsis.msi"" REBOOT=ReallySuppress"}},
            {"setup.bat|Inno", {"setup.bat", ""}},
            {"Firefox.exe|Wise", {"Firefox.exe", " /s"}},
            {"Firefox Setup.exe|NSIS", {"Firefox Setup.exe", " /S"}},
            {"Mozilla.exe|", {"Mozilla.exe", "-ms"}},
            {"KB99.exe|", {"KB99.exe", "/quiet /nodialog /norestart"}},
            {"readerdc_en.exe|", {"readerdc_en.exe", "/sPB /rs"}},
            {"adbereader.exe|", {"adbereader.exe", "/msi EULA_ACCEPT=YES /qb"}},
            {"jre-8.exe|", {"jre-8.exe", "/s"}},
            {"flashplayer.exe|", {"flashplayer.exe", "-install"}},
            {"tool.exe|", {"tool.exe", "OtherInstaller"}}}
        For Each c In cases
            Dim parts As String() = c.Key.Split("|"c)
            ' Place passes the full path, yet the first element expected back is the bare file
            ' name.
            Assert.Equal(c.Value, Form.DetectInstallerSilent(Place(parts(0), parts(1))))
        Next
    End Sub

    <Fact>
    Public Sub UnrecognisedInstallerTakesTheAnsweredCommandLine()
        Place("my tool.exe", "plain")
        Reply = "/verysilent"
        Form.getInstallers()
        ' The space in the name is encoded and the answered text becomes the arguments.
        Assert.Equal({"my%20tool.exe /verysilent"}, Items())
        Assert.Single(Dialogs)
    End Sub

    <Fact>
    Public Sub EditWritesTheTextBackToTheSelectedItem()
        ' With the list empty, this first press leaves the caption "Edit Item".
        Form.Button1Click(Nothing, EventArgs.Empty)
        Assert.Equal("Edit Item", Find(Of Button)("button1").Text)
        List().Items.AddRange({"a.exe /a", "b.exe /b"})
        List().SelectedIndex = 1
        ' With an item selected, a press loads it into textBox1 and the next press writes the text
        ' back into the same slot.
        Form.Button1Click(Nothing, EventArgs.Empty)
        Assert.Equal("b.exe /b", Find(Of TextBox)("textBox1").Text)
        Find(Of TextBox)("textBox1").Text = "b.exe /quiet"
        Form.Button1Click(Nothing, EventArgs.Empty)
        Assert.Equal({"a.exe /a", "b.exe /quiet"}, Items())
        Assert.True(List().Enabled)
    End Sub

    <Fact>
    Public Sub MoveUpMovesTheSelectedItemAndStopsAtTheTop()
        List().Items.AddRange({"a", "b", "c"})
        List().SelectedIndex = 2
        Form.Button2Click(Nothing, EventArgs.Empty)
        Assert.Equal({"a", "c", "b"}, Items())
        ' The selection follows the moved item.
        Assert.Equal(1, List().SelectedIndex)
        List().SelectedIndex = 0
        ' At the top a press changes nothing and does not throw.
        Form.Button2Click(Nothing, EventArgs.Empty)
        Assert.Equal({"a", "c", "b"}, Items())
    End Sub

    <Fact>
    Public Sub MoveDownMovesTheSelectedItemAndStopsAtTheBottom()
        List().Items.AddRange({"a", "b", "c"})
        List().SelectedIndex = 0
        Form.Button3Click(Nothing, EventArgs.Empty)
        Assert.Equal({"b", "a", "c"}, Items())
        Assert.Equal(1, List().SelectedIndex)
        List().SelectedIndex = 2
        Form.Button3Click(Nothing, EventArgs.Empty)
        Assert.Equal({"b", "a", "c"}, Items())
    End Sub

    <Fact>
    Public Sub DroppingAnItemOnAnotherMovesItThere()
        ' Shown so the list has a handle and real item rectangles to turn into screen points.
        Form.Show()
        List().Items.AddRange({"a", "b", "c", "d"})
        Assert.True(List().AllowDrop)
        ' DragEventArgs carries screen coordinates; the 3-pixel offset lands inside item 2 rather
        ' than on its edge.
        Dim target As Point = List().PointToScreen(List().GetItemRectangle(2).Location + New Size(3, 3))
        ' The data is the source index as text, so item 0 ("a") is moved to index 2.
        Dim drop As New DragEventArgs(New DataObject(DataFormats.Text, "0"), 0, target.X, target.Y, DragDropEffects.Move, DragDropEffects.Move)
        ' OnDragDrop is protected, so it is invoked through reflection.
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List(), {drop})
        Assert.Equal({"b", "c", "a", "d"}, Items())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedItem()
        List().Items.AddRange({"a", "b"})
        List().SelectedIndex = 0
        Form.Button6Click(Nothing, EventArgs.Empty)
        Assert.Equal({"b"}, Items())
    End Sub

    <Fact>
    Public Sub AddAppendsTheAnsweredItem()
        List().Items.Add("a")
        Reply = "My%20App.exe /q"
        Form.Button8Click(Nothing, EventArgs.Empty)
        ' The answer is appended exactly as typed, %20 included.
        Assert.Equal({"a", "My%20App.exe /q"}, Items())
    End Sub

    <Fact>
    Public Sub PackageHoldsNameFileArgsLinesAndWarnsAwayFromTheInstallers()
        List().Items.AddRange({"Firefox%20Setup%201.exe -ms", "nsis.exe  /S"})
        Dialog("AutoInstallerSave").FileName = Place("beside.vdp")
        Form.AutoInstallerSaveFileOk(Nothing, Nothing)
        ' Each line is name^file^arguments with %20 decoded and the extension dropped from the
        ' name. The third field is the text after the file name plus one leading space, so " -ms"
        ' becomes "  -ms".
        Assert.Equal({"Firefox Setup 1^Firefox Setup 1.exe^  -ms", "nsis^nsis.exe^   /S"}, IO.File.ReadAllLines(Path.Combine(Dir, "beside.vdp")))
        Assert.Empty(Dialogs)
        Dim away As String = Path.Combine(Path.GetTempPath(), "away.vdp")
        Placed.Add(away)
        Dialog("AutoInstallerSave").FileName = away
        Form.AutoInstallerSaveFileOk(Nothing, Nothing)
        ' A save outside the installers' folder still writes the same lines, but it also shows one
        ' warning.
        Assert.Equal(IO.File.ReadAllText(Path.Combine(Dir, "beside.vdp")), IO.File.ReadAllText(away))
        Assert.Single(Dialogs)
    End Sub

    <Fact>
    Public Sub BatchFileQuotesEachInstallerByItsNameOnDisk()
        List().Items.AddRange({"Firefox%20Setup%201.exe -ms", "tool.exe"})
        Dialog("BatchFileSave").FileName = Place("VBDeploy.bat")
        Form.BatchFileSaveFileOk(Nothing, Nothing)
        ' Each line is the decoded file name in quotes followed by the rest of the item;
        ' "tool.exe" alone becomes just the quoted name.
        Assert.Equal({"""Firefox Setup 1.exe"" -ms", """tool.exe"""}, IO.File.ReadAllLines(Path.Combine(Dir, "VBDeploy.bat")))
        Assert.Single(Dialogs)
    End Sub

    <Fact>
    Public Sub SimpleModeSavesConfigBesideTheExeAndCloses()
        ' Its presence makes the form open in simple mode.
        Place("simplemode.cfg")
        Place("nsis.exe", "NSIS")
        ' Written by the form itself, so it is registered here for cleanup.
        Placed.Add(Path.Combine(Dir, "config.vdp"))
        Form.Show()
        ' Lets the Shown handler run its scan before the buttons are checked.
        Application.DoEvents()
        Assert.False(Find(Of Button)("button5").Visible)
        Assert.Equal("Save Config and Close", Find(Of Button)("button4").Text)
        Form.Button4Click(Nothing, EventArgs.Empty)
        Assert.Equal({"nsis^nsis.exe^   /S"}, IO.File.ReadAllLines(Path.Combine(Dir, "config.vdp")))
        Assert.Single(Dialogs)
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub OpenDirectoryHandsTheFolderToXdgOpen()
        Dim bin As String = Path.Combine(Path.GetTempPath(), "xdg-bin")
        Dim record As String = Path.Combine(bin, "opened")
        IO.Directory.CreateDirectory(bin)
        IO.File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf %s ""$1"" > """ & record & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The colon separator and the chmod call assume a Unix-like system.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
                Form.Button7Click(Nothing, EventArgs.Empty)
            ' The handler returns before the started process finishes, so the test waits up to 50
            ' × 100 ms = 5 s for the record.
            For wait As Integer = 1 To 50
                If IO.File.Exists(record) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(Dir, IO.File.ReadAllText(record))
            Assert.Single(Dialogs)
        Finally
            ' Restored even when an assertion fails, so later tests see the usual PATH.
            Environment.SetEnvironmentVariable("PATH", oldPath)
            IO.Directory.Delete(bin, True)
        End Try
    End Sub
End Class
