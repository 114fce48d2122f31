' Builds a deployment list from the installers in the application's own folder and saves it as a
' config file or a batch file. When the form is first shown, getInstallers scans the folder for
' .exe, .ms* and .bat files. For each file, DetectInstallerSilent picks a silent-install command
' from the file extension, text markers in the file's contents, or words in its name. Each command
' goes into listBox1 as "program args", with spaces in the program name written as %20. The user
' can reorder, edit, delete or add entries. The save handlers then split each entry on spaces and
' write either caret-separated lines to a .vdp file or quoted command lines to a batch file.
Imports System.IO

Public Class MainForm
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns a two-element array: the program to run and its argument string. The whole file is
    ''' read as text before any test runs, even though the first three tests use only the name.
    ''' Tests run in a fixed order and the first match wins, so the extension beats contents and
    ''' contents beat the name. All tests are case-sensitive. Example: "tool.msi" goes to msiexec
    ''' without its contents being checked.
    ''' </summary>
    Public Function DetectInstallerSilent(ByVal filename As String) As String()
        Dim installerFile As System.IO.FileInfo = New System.IO.FileInfo(filename)
        Dim streamReader As System.IO.StreamReader = New System.IO.StreamReader(installerFile.FullName)

        Dim str As String = streamReader.ReadToEnd()
        streamReader.Close()

        Dim installerName As String = installerFile.Name
        ' EndsWith is checked without a dot, so any name ending in these letters matches, not only
        ' that extension.
        If (installerName.EndsWith("msi")) Then
            str = Nothing
            Return Me.InstallerTypeMSI(installerName)
        Else
            If (installerName.EndsWith("msu")) Then
                str = Nothing
                Return Me.InstallerTypeMSU(installerName)
            Else
                If (installerName.EndsWith("bat")) Then
                    str = Nothing
                    Return Me.InstallerTypeBAT(installerName)
                Else
                    ' Looks for installer-toolkit names inside the file's bytes decoded as text.
                    ' This lets an .exe be classified by what it was built with rather than by its
                    ' name.
                    If (str.Contains("Wise")) Then
                        str = Nothing
                        Return Me.InstallerTypeWise(installerName)
                    Else
                        If (str.Contains("Inno")) Then
                            str = Nothing
                            Return Me.InstallerTypeInno(installerName)
                        Else
                            ' This test has no Else branch, so a file that fails it falls through
                            ' to the name-based tests below.
                            If (str.Contains("NSIS")) Then
                                str = Nothing
                                Return Me.InstallerTypeNSIS(installerName)
                            End If

                            If (installerName.Contains("Firefox")) Then
                                str = Nothing
                                Return Me.InstallerArgs(installerName, "-ms")
                            Else
                                If (installerName.Contains("firefox")) Then
                                    str = Nothing
                                    Return Me.InstallerArgs(installerName, "-ms")
                                Else
                                    If (installerName.Contains("Mozilla")) Then
                                        str = Nothing
                                        Return Me.InstallerArgs(installerName, "-ms")
                                    Else
                                        ' "KB" is tested before the reader and jre cases, so a
                                        ' name containing both follows this branch.
                                        If (installerName.Contains("KB")) Then
                                            str = Nothing
                                            Return Me.InstallerArgs(installerName, "/quiet /nodialog /norestart")
                                        Else
                                            ' "readerdc" must come before the broader "reader"
                                            ' test. Otherwise "readerdc_en.exe" would get the
                                            ' "/msi EULA_ACCEPT=YES /qb" arguments instead of
                                            ' "/sPB /rs".
                                            If (installerName.StartsWith("readerdc")) Then
                                                str = Nothing
                                                Return Me.InstallerArgs(installerName, "/sPB /rs")
                                            Else
                                                If (installerName.Contains("jre")) Then
                                                    str = Nothing
                                                    Return Me.InstallerArgs(installerName, "/s")
                                                Else
                                                    If (installerName.Contains("reader")) Then
                                                        str = Nothing
                                                        Return Me.InstallerArgs(installerName, "/msi EULA_ACCEPT=YES /qb")
                                                    Else
                                                        If (installerName.Contains("flashplayer")) Then
                                                            str = Nothing
                                                            Return Me.InstallerArgs(installerName, "-install")
                                                        Else
                                                            ' Nothing matched. The caller recognises the
                                                            ' "OtherInstaller" marker in slot 1 and asks the
                                                            ' user for arguments.
                                                            Return Me.InstallerTypeOther(installerName)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' For .msu packages the program is wusa.exe and the file name is quoted inside the arguments.
    ''' Because the arguments start with a space, the list entry ends up with two spaces after
    ''' "wusa.exe".
    ''' </summary>
    Public Function InstallerTypeMSU(ByVal fileName As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = "wusa.exe"
        installer(1) = String.Concat(" """, fileName, """ /quiet /norestart")
        Return installer
    End Function

    ''' <summary>
    ''' Runs msiexec with a basic UI and no cancel button (/qb-), and suppresses reboots. The quoted
    ''' file name keeps spaces intact, because only slot 0 gets %20 encoding later.
    ''' </summary>
    Public Function InstallerTypeMSI(ByVal fileName As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = "msiexec.exe"
        installer(1) = String.Concat("/qb- /i """, fileName, """ REBOOT=ReallySuppress")
        Return installer
    End Function

    ''' <summary>
    ''' A batch file is run directly with no arguments, so its list entry is the name followed by a
    ''' single trailing space.
    ''' </summary>
    Public Function InstallerTypeBAT(ByVal fileName As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = fileName
        installer(1) = ""
        Return installer
    End Function

    Public Function InstallerTypeWise(ByVal filename As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = filename
        installer(1) = " /s"
        Return installer
    End Function

    Public Function InstallerTypeInno(ByVal filename As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = filename
        installer(1) = " /sp- /silent /norestart"
        Return installer
    End Function

    Public Function InstallerTypeNSIS(ByVal filename As String) As String()
        Dim installer() As String = New String() { "", ""}
        installer(0) = filename
        installer(1) = " /S"
        Return installer
    End Function

    ''' <summary>
    ''' The literal "OtherInstaller" in slot 1 is a sentinel compared against in getInstallers.
    ''' </summary>
    Public Function InstallerTypeOther(ByVal filename As String) As String()
        Return New String() {filename, "OtherInstaller"}
    End Function

    Public Function InstallerArgs(ByVal filename As String, ByVal args As String) As String()
        Return New String() {filename, args}
    End Function
    Public Sub MainFormLoad(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    ''' <summary>
    ''' Fills listBox1 in three passes: .exe files, then .ms* files, then .bat files. This order is
    ''' the initial install order. loadlabel shows the file currently being examined.
    ''' </summary>
    Sub getInstallers()
        Dim directoryPath As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(My.Application.Info.DirectoryPath)
        Dim files() As FileInfo = directoryPath.GetFiles("*.exe")
        For Each file As FileInfo In files
            Me.loadlabel.Text = file.Name
            If (file.Name = "VBDeploy.exe") Then
                Continue For

            End If

            ' Skips this tool's own executables and uninstaller stubs whose names start with
            ' "unins00", so they are never listed as installers.
            If (file.Name.StartsWith("VBDeploy")) Then
                Continue For

            End If
            
            If (file.Name.StartsWith("unins00")) Then
                Continue For

            End If

            Dim installer As String() = Me.DetectInstallerSilent(file.FullName)
            ' Only the .exe pass prompts for unknown installers. If the user cancels or leaves the
            ' box blank, InputBox returns an empty string, which becomes the argument text.
            If (installer(1) = "OtherInstaller") Then
                Dim input As String = InputBox("Command Line For Installer (You can change this later, so you can leave it blank if you do not know what to choose): " & file.Name)
                installer(1) = input

            End If

            ' Spaces in the program name become %20, so the first space in an entry always
            ' separates the program from its arguments. The save handlers rely on this when
            ' splitting.
            Me.listBox1.Items.Add(String.Concat(installer(0).Replace(" ", "%20"), " ", installer(1)))

        Next
        ' The pattern "*.ms*" picks up both .msi and .msu files. Each is then routed by its
        ' extension inside DetectInstallerSilent.
        files = directoryPath.GetFiles("*.ms*")
        For Each file As FileInfo In files
            Me.loadlabel.Text = file.Name
            Dim installer As String() = Me.DetectInstallerSilent(file.FullName)
            Me.listBox1.Items.Add(String.Concat(installer(0).Replace(" ", "%20"), " ", installer(1)))

        Next
        files = directoryPath.GetFiles("*.bat")
        For Each file As FileInfo In files
            Me.loadlabel.Text = file.Name
            Dim installer As String() = Me.DetectInstallerSilent(file.FullName)
            Me.listBox1.Items.Add(String.Concat(installer(0).Replace(" ", "%20"), " ", installer(1)))

        Next

    End Sub
    
    ''' <summary>
    ''' Completes the drag started in ListBox1MouseDown. The item is removed first and then inserted
    ''' at the row under the pointer. Example: dragging row 1 onto row 3 removes it (rows shift up)
    ''' and inserts it at 3, so it ends up at index 3.
    ''' </summary>
    Sub ListBox1DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' The drag data is the source index as text, set in ListBox1MouseDown. It is converted
            ' back to an Integer here; text dropped from elsewhere that names no item is ignored.
            Dim selectedIndex As Integer
            If Not Integer.TryParse(e.Data.GetData(DataFormats.Text), selectedIndex) OrElse selectedIndex < 0 OrElse selectedIndex >= listBox1.Items.Count Then Exit Sub
            ' The drop coordinates are in screen space and must be converted to client space
            ' before IndexFromPoint can find a row.
            Dim i As Integer = listBox1.IndexFromPoint(listBox1.PointToClient(New Point(e.X, e.Y)))
            If i <> ListBox.NoMatches Then
                Dim itemToMove As Object = listBox1.Items(selectedIndex)
                listBox1.Items.Remove(itemToMove)
                listBox1.Items.Insert(i, itemToMove)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Allows a move only for text data, which is what ListBox1MouseDown supplies; other drags show
    ''' no drop effect.
    ''' </summary>
    Sub ListBox1DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
        End If

    End Sub

    Sub ListBox1DragLeave(sender As Object, e As EventArgs)

    End Sub

    Sub MainFormMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)

    End Sub
    ''' <summary>
    ''' Starts a drag carrying the clicked row's index as a string. Clicks on empty space below the
    ''' last item return NoMatches and start nothing.
    ''' </summary>
    Sub ListBox1MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim i As Integer = listBox1.IndexFromPoint(e.Location)
        If i <> ListBox.NoMatches Then
            listBox1.DoDragDrop(i.ToString, DragDropEffects.Move)
        End If

    End Sub
    ''' <summary>
    ''' Set by MainFormShown when simplemode.cfg exists. It makes the save button write config.vdp
    ''' next to the program and close the form, instead of asking for a file name.
    ''' </summary>
    Dim simpleMode As Boolean = False

    ''' <summary>
    ''' Tracks whether button1 is in "Save" state, with the selected entry copied into textBox1 for
    ''' editing.
    ''' </summary>
    Dim editmode As Boolean = False
    ''' <summary>
    ''' Toggles between starting and finishing an edit of the selected entry. The edited text
    ''' replaces the entry verbatim, so it must keep the "program%20name args" format for the savers
    ''' to split it correctly.
    ''' </summary>
    Public Sub Button1Click(sender As Object, e As EventArgs)
        If editmode = False Then
            If Me.listBox1.SelectedIndex < 0 Then
                Exit Sub
            End If
            Me.textBox1.Text = Me.listBox1.Items(Me.listBox1.SelectedIndex)
            ' The list and the delete button stay disabled while editing, so SelectedIndex still
            ' points at the item being edited when Save is clicked.
            Me.listBox1.Enabled = False
            Me.button6.Enabled = False
            Me.textBox1.Enabled = True
            Me.button1.Text = "Save"
            editmode = True
        ElseIf editmode = True Then
            Me.button1.Text = "Edit"
            Me.listBox1.Items(Me.listBox1.SelectedIndex) = Me.textBox1.Text
            Me.textBox1.Text = ""
            Me.textBox1.Enabled = False
            Me.listBox1.Enabled = True
            Me.button6.Enabled = True
            editmode = False
        End If

    End Sub
    ''' <summary>
    ''' The scan runs here, not in Load, so the form and the full-size loading panel are visible
    ''' while installers are examined. The panel is hidden once the list is filled.
    ''' </summary>
    Public Sub MainFormShown(sender As Object, e As EventArgs)

        ' The mere presence of simplemode.cfg switches modes; its contents are not read. Hiding
        ' button5 removes the batch-file export in this mode.
        If (File.Exists(My.Application.Info.DirectoryPath & "/simplemode.cfg")) Then
            Me.simpleMode = True
            Me.button5.Visible = False
            Me.button4.Text = "Save Config and Close"
        End If

        Me.loadingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.getInstallers()
        Me.loadingPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Moves the selection up by inserting a copy above it and removing the original. Example: with
    ''' index 3 selected, the copy goes in at 2, the original shifts to 4, RemoveAt(4) deletes it,
    ''' and selection moves to 2.
    ''' </summary>
    Public Sub Button2Click(sender As Object, e As EventArgs)
        If listBox1.SelectedIndex <= 0 Then
            ' Already at the top
        Else
            Dim i As Integer = listBox1.SelectedIndex - 1

            Me.listBox1.Items.Insert(i, listBox1.SelectedItem)
            Me.listBox1.Items.RemoveAt(i + 2)

            Me.listBox1.SelectedIndex = i
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection down one row. The copy goes two rows ahead because insertion happens
    ''' before the original is removed. Example: with index 1 selected, the copy goes in at 3,
    ''' removing index 1 shifts it to 2, and 2 is selected.
    ''' </summary>
    Public Sub Button3Click(sender As Object, e As EventArgs)
        If Me.listBox1.SelectedIndex < 0 OrElse Me.listBox1.SelectedIndex >= Me.listBox1.Items.Count - 1 Then
            ' Already at the bottom
        Else
            Dim i As Integer = Me.listBox1.SelectedIndex + 2

            Me.listBox1.Items.Insert(i, Me.listBox1.SelectedItem)

            ' Remove original
            Me.listBox1.Items.RemoveAt(Me.listBox1.SelectedIndex)

            ' Change selection
            Me.listBox1.SelectedIndex = i - 1
        End If
    End Sub

    ''' <summary>
    ''' In simple mode this builds and writes config.vdp directly. Otherwise it opens the save
    ''' dialog, whose FileOk handler produces the same format.
    ''' </summary>
    Public Sub Button4Click(sender As Object, e As EventArgs)
        If simpleMode = True Then
            Dim tostorestring As String
            tostorestring = ""
            Dim filestring As String = ""
            Dim argstring As String = ""

            Dim command(-1) As String
            For Each item As String In Me.listBox1.Items
                ' Each line has the form "name^file^ args". The name is the program file up to its
                ' first dot. Example: "Setup%20Tool.exe /S" becomes "Setup Tool^Setup Tool.exe^
                ' /S", with two spaces because argstring already starts with one.
                command = item.Split(" ")
                filestring = command(0).Split(".")(0).Replace("%20", " ")
                For Each str As String In command
                    ' Any token equal to the program token is left out of the arguments, not just
                    ' the first one. Empty tokens from double spaces are kept as extra spaces.
                    If str = command(0) Then
                    Else
                        argstring = argstring & " " & str
                    End If
                Next
                tostorestring = tostorestring & filestring.Replace("%20", " ") & "^" & command(0).Replace("%20", " ") & "^ " & argstring & Environment.NewLine
                argstring = ""
            Next
            File.WriteAllText(My.Application.Info.DirectoryPath & "/config.vdp", tostorestring)
            MsgBox("Saved. Please run VBDeployRunner.exe to start the installation.")
            Me.Close()
        Else
            AutoInstallerSave.ShowDialog()
        End If
    End Sub

    Public Sub Button5Click(sender As Object, e As EventArgs)
        Me.BatchFileSave.ShowDialog()
    End Sub

    Public Sub AutoInstallerSaveFileOk(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim tostorestring As String
        tostorestring = ""
        Dim filestring As String = ""
        Dim argstring As String = ""

        Dim command(-1) As String
        For Each item As String In Me.listBox1.Items
            command = item.Split(" ")
            filestring = command(0).Split(".")(0).Replace(" ", "%20")
            For Each str As String In command
                If str = command(0) Then
                Else
                    argstring = argstring & " " & str
                End If
            Next
            tostorestring = tostorestring & filestring.Replace("%20", " ") & "^" & command(0).Replace("%20", " ") & "^ " & argstring & Environment.NewLine
            argstring = ""
        Next

        If simpleMode = False Then
            System.IO.File.WriteAllText(AutoInstallerSave.FileName, tostorestring)
            Dim packageFile As FileInfo
            packageFile = New System.IO.FileInfo(AutoInstallerSave.FileName)

            ' Only a warning: the saved lines name the installers relatively, so they must sit
            ' beside the generated file.
            If packageFile.DirectoryName = My.Application.Info.DirectoryPath Then

            Else
                MsgBox("You will need to put the installers in the same folder as the generated file")
            End If
        Else
            File.WriteAllText(My.Application.Info.DirectoryPath & "/config.vdp", tostorestring)
            MsgBox("Saved. Please run VBDeployRunner.exe to start the installation.")
            Me.Close()
        End If
    End Sub

    Public Sub Button6Click(sender As Object, e As EventArgs)
        If Me.listBox1.SelectedIndex >= 0 Then
            Me.listBox1.Items.RemoveAt(Me.listBox1.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Splits each entry only at its first space, so quoted file names and spacing inside the
    ''' arguments pass through unchanged. Example: "My%20App.exe /S" becomes "My App.exe" in quotes
    ''' followed by " /S".
    ''' </summary>
    Public Sub BatchFileSaveFileOk(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim tostorestring As String
        tostorestring = ""
        For Each item As String In Me.listBox1.Items
            Dim command() As String = item.Split(New Char() {" "c}, 2)
            tostorestring = tostorestring & """" & command(0).Replace("%20", " ") & """" & If(command.Length > 1, " " & command(1), "") & Environment.NewLine
        Next
        ' Each item is written on its own line, the file name in quotes with its spaces restored.
        System.IO.File.WriteAllText(BatchFileSave.FileName, tostorestring)
        MsgBox("You will need to put the installers in the same folder as the generated file")
    End Sub

    ''' <summary>
    ''' Opens the application folder in the platform's file browser: xdg-open on Unix, otherwise the
    ''' shell's handler for a directory path.
    ''' </summary>
    Public Sub Button7Click(sender As Object, e As EventArgs)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & My.Application.Info.DirectoryPath & """")
        Else
            Process.Start(My.Application.Info.DirectoryPath)
        End If
        ' The list is built only once, in MainFormShown, so installers added to the folder
        ' afterwards are not picked up until the program restarts.
        MsgBox("You Will Need To Restart VBDeploy Creator After You Put The Installers In The Folder")
    End Sub

    Public Sub Button8Click(sender As Object, e As EventArgs)
        ' The text is added as-is, so it should already follow the "program args" form, with %20
        ' for spaces in the program name. Cancelling the prompt adds an empty entry.
        Me.listBox1.Items.Add(InputBox("InstallerName Args(has to be relative to current directory)"))
    End Sub
End Class
