''' <summary>
''' Checks how the program treats an original file after processing, driving the real frmMain
''' through ProgramUnderTest. The first test answers the handling dialog and its folder browser in
''' the order they open, then reads the choice back from the settings file and the log. The second
''' test runs one fresh program for each enum value and checks where the dropped original ends up.
''' It can be left, deleted, trashed, moved or copied.
''' </summary>
Public Class OriginalHandlingTests
    <Fact>
    Public Sub TheDialogSavesTheChoiceAndItsFolder()
        Using p As New ProgramUnderTest
            Dim folder As String = Directory.CreateDirectory(Path.Combine(p.Root, "Originals")).FullName
            ' Answers are queued first-in first-out, so this dialog's answer comes before
            ' ChooseFolder's, whose browser opens only once this answer clicks Browse.
            p.Answer(Of frmOrigHandling)(Sub(f)
                                             f.rbMove.Checked = True
                                             f.btnBrowse.PerformClick()
                                             f.OK_Button.PerformClick()
                                         End Sub)
            p.ChooseFolder(folder)

            p.Main.mnuOriginalFileHandling.PerformClick()
            p.Pump(300)

            ' Settings() reads the file anew, so these checks pass only if the dialog's choice was
            ' saved to the settings file.
            Assert.Equal(frmMain.OriginalHandling.Move, p.Settings.OriginalHandling)
            Assert.Equal(folder, p.Settings.HandlingDirectory)
            ' Log() ends every node with vbLf, so the expected line carries one too.
            Assert.EndsWith("Originals will be moved to """ & folder & """" & vbLf, p.Log)
        End Using
    End Sub

    <Fact>
    Public Sub EachHandlingDoesItsOwnWithTheProcessedOriginal()
        Dim trash As String = Path.Combine(Path.GetTempPath, "rfm-trash-" & Guid.NewGuid.ToString("N"))
        ' The freedesktop trash lives under $XDG_DATA_HOME/Trash, so a private temporary folder
        ' keeps trashed test files out of the user's own trash.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", trash)
        Try
            ' Each value gets its own ProgramUnderTest with a fresh Root, and file names carry the
            ' value, so results from earlier values in the shared trash folder can't be mistaken
            ' for later ones.
            For Each handling As frmMain.OriginalHandling In [Enum].GetValues(GetType(frmMain.OriginalHandling))
                Dim handled As String = Nothing
                Using p As New ProgramUnderTest(Sub(s)
                                                    s.OriginalHandling = handling
                                                    s.HandlingDirectory = Path.Combine(Path.GetDirectoryName(s.DownloadDirectory), "Handled")
                                                End Sub)
                    handled = Path.Combine(p.Root, "Handled")
                    Dim original As String = p.MakeFile(handling.ToString & ".package")

                    p.Run(Sub() p.Drop(original))

                    ' Whatever the handling, the processed copy always lands in Downloads.
                    Assert.True(File.Exists(Path.Combine(p.Downloads, handling.ToString & ".package")))
                    Dim left As Boolean = File.Exists(original)
                    Dim kept As Boolean = File.Exists(Path.Combine(handled, handling.ToString & ".package"))
                    Dim trashed As Boolean = File.Exists(Path.Combine(trash, "Trash", "files", handling.ToString & ".package"))
                    Select Case handling
                        Case frmMain.OriginalHandling.Leave
                            Assert.True(left And Not kept And Not trashed)
                        Case frmMain.OriginalHandling.PermanantlyDelete
                            Assert.True(Not left And Not kept And Not trashed)
                        Case frmMain.OriginalHandling.SendToRecycleBin
                            Assert.True(Not left And Not kept And trashed)
                            ' The trash standard names the info file after the trashed file and
                            ' records its former absolute path on a Path= line.
                            Assert.Contains("Path=" & original & vbLf, File.ReadAllText(Path.Combine(trash, "Trash", "info", "SendToRecycleBin.package.trashinfo")))
                        Case frmMain.OriginalHandling.Move
                            Assert.True(Not left And kept And Not trashed)
                        Case frmMain.OriginalHandling.Copy
                            Assert.True(left And kept And Not trashed)
                    End Select
                End Using
            Next
        Finally
            ' Runs even when an assertion fails, so later tests see no redirected trash.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Nothing)
            If Directory.Exists(trash) Then Directory.Delete(trash, True)
        End Try
    End Sub
End Class
