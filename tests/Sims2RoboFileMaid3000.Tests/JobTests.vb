''' <summary>
''' The main window's own jobs: dropped files and folders, the watched folder, the menu's settings and Cancel.
''' </summary>
Public Class JobTests
    <Fact>
    Public Sub ADroppedPackageIsCopiedAndAnExistingOneIsAskedAbout()
        Using p As New ProgramUnderTest
            Dim hair As String = p.MakeFile("Hair.package")
            Dim sofa As String = p.MakeFile("Sofa.package")
            ' Where each drop of Hair.package lands first.
            Dim copy As String = Path.Combine(p.Downloads, "Hair.package")
            p.Run(Sub() p.Drop(hair))
            ' MakeFile writes "DBPF " followed by the name.
            Assert.Equal("DBPF Hair.package", File.ReadAllText(copy))

            File.WriteAllText(hair, "DBPF newer")
            ' OK on the overwrite prompt replaces the existing copy.
            p.Answer(Of frmOverwritePrompt)(Sub(f) f.OK_Button.PerformClick())
            p.Run(Sub() p.Drop(hair))
            Assert.Equal("DBPF newer", File.ReadAllText(copy))

            ' Cancel keeps both: the new copy takes the first free [n] suffix, here [1].
            p.Answer(Of frmOverwritePrompt)(Sub(f) f.Cancel_Button.PerformClick())
            p.Run(Sub() p.Drop(hair))
            Assert.Equal("DBPF newer", File.ReadAllText(Path.Combine(p.Downloads, "Hair[1].package")))

            ' Don't ask me again holds for the rest of the run, and no longer.
            File.Copy(sofa, Path.Combine(p.Downloads, "Sofa.package"))
            ' One answer with the box checked serves both files of the next drop: Hair gets [2]
            ' and Sofa, already present, gets [1] without a second prompt.
            p.Answer(Of frmOverwritePrompt)(Sub(f)
                                                f.CheckBox1.Checked = True
                                                f.Cancel_Button.PerformClick()
                                            End Sub)
            p.Run(Sub() p.Drop(hair, sofa))
            Assert.True(File.Exists(Path.Combine(p.Downloads, "Hair[2].package")) And File.Exists(Path.Combine(p.Downloads, "Sofa[1].package")))
            ' This OK overwrites Sofa.package, so no Sofa[2] appears; a Cancel still remembered
            ' from the last run would have made one.
            p.Answer(Of frmOverwritePrompt)(Sub(f) f.OK_Button.PerformClick())
            p.Run(Sub() p.Drop(sofa))
            Assert.False(File.Exists(Path.Combine(p.Downloads, "Sofa[2].package")))

            ' Runs are counted by log lines starting "Operation ". Dropping a file that is already
            ' in the download folder must start none, so the count stays the same after pumping.
            Dim runs As Integer = Regex.Matches(p.Log, "(?m)^Operation ").Count
            p.Drop(copy)
            p.Pump(300)
            Assert.Equal(runs, Regex.Matches(p.Log, "(?m)^Operation ").Count)
        End Using
    End Sub

    <Fact>
    Public Sub EveryContentFileOfADroppedFolderIsProcessed()
        Using p As New ProgramUnderTest
            ' Folder holds Wall.package directly, and Sub holds the other three files.
            Dim folder As String = Path.GetDirectoryName(p.MakeFile("Folder\Wall.package"))
            p.MakeFile("Folder\Sub\Skin.sims2pack")
            p.MakeZip("Folder\Sub\Floor.zip", p.MakeFile("Floor.package"))
            p.MakeFile("Folder\Sub\notes.txt")
            ' The Skin.sims2pack prompt is answered No, so that file stays where it is.
            p.Answer(Of frmNoFileAssoc)(Sub(f) f.Cancel_Button.PerformClick())

            Dim done As String = p.Run(Sub() p.Drop(folder))

            Assert.StartsWith("Operation Complete in ", done)
            ' Three items: Wall.package, Skin.sims2pack and the package inside Floor.zip;
            ' notes.txt is not content and is not counted.
            Assert.EndsWith(", Extracted 3 items.", done)
            ' Names are sorted so the check does not rest on GetFiles order; only the packages
            ' reach the download folder.
            Assert.Equal({"Floor.package", "Wall.package"}, Directory.GetFiles(p.Downloads).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub AFileMovedIntoTheWatchedFolderIsProcessed()
        Using p As New ProgramUnderTest
            ' The download folder itself is refused as the watched folder: the message matched by
            ' "Invalid Path" is dismissed with OK, and the second choice then takes.
            p.ChooseFolder(p.Downloads)
            p.Answer(Of Form)(Sub(f) f.DialogResult = DialogResult.OK, "Invalid Path")
            p.Main.ChangeMonitoringDirectoryToolStripMenuItem.PerformClick()
            p.ChooseFolder(p.Monitor)
            p.Main.ChangeMonitoringDirectoryToolStripMenuItem.PerformClick()
            p.Main.mnuEnableMonitoringDir.PerformClick()
            Assert.Equal(p.Monitor, p.Settings.MonitorDirectory)
            Assert.True(p.Settings.EnableMonitorDirectory)

            Dim bed As String = p.MakeFile("Bed.package")
            ' A File.Move, not a drop, so only the folder watch can notice the file.
            p.Run(Sub() File.Move(bed, Path.Combine(p.Monitor, "Bed.package")))

            Assert.True(File.Exists(Path.Combine(p.Downloads, "Bed.package")))
        End Using
    End Sub

    <Fact>
    Public Sub TheChosenDownloadDirectoryReceivesTheNextFile()
        Using p As New ProgramUnderTest
            Dim other As String = Directory.CreateDirectory(Path.Combine(p.Root, "Other Downloads")).FullName
            p.ChooseFolder(other)
            p.Main.ChangeDownloadDirectoryToolStripMenuItem.PerformClick()
            Assert.Equal(other, p.Settings.DownloadDirectory)

            p.Run(Sub() p.Drop(p.MakeFile("Rug.package")))

            Assert.True(File.Exists(Path.Combine(other, "Rug.package")))
        End Using
    End Sub

    <Fact>
    Public Sub TheMenuChoicesAndTheWindowPositionAreKeptAfterExit()
        Using p As New ProgramUnderTest
            p.Main.mnuAlwaysOnTop.PerformClick()
            Assert.True(p.Main.TopMost)
            p.Main.mnuShowLogWindow.PerformClick()
            p.Main.Location = New Point(70, 80)
            ' WM_EXITSIZEMOVE, which Windows sends when the user stops moving the window.
            p.Invoke("WndProc", Message.Create(p.Main.Handle, 562, IntPtr.Zero, IntPtr.Zero))

            ' Exit disposes the window and must save the settings, which a fresh frmMain then
            ' reads back.
            p.Main.ExitToolStripMenuItem.PerformClick()
            Assert.True(p.Main.IsDisposed)

            Using again As New frmMain
                Dim log As frmLog = ProgramUnderTest.LogWindowOf(again)
                Assert.True(again.TopMost And again.mnuAlwaysOnTop.Checked)
                Assert.True(log.Visible)
                Assert.Equal(New Point(70, 80), again.Location)
                log.Dispose()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AFinishedRunPlaysTheSoundOnlyWhenChecked()
        ' The settings callback changes the working folder, so Finally restores it for later
        ' tests.
        Dim home As String = Environment.CurrentDirectory
        Try
            Using p As New ProgramUnderTest(Sub(s)
                                                ' LoadSettings looks for ..\Media\tada.wav from the working folder here.
                                                Dim root As String = Path.GetDirectoryName(s.DownloadDirectory)
                                                Directory.CreateDirectory(Path.Combine(root, "Media"))
                                                File.WriteAllBytes(Path.Combine(root, "Media", "tada.wav"), {82, 73, 70, 70, 36, 0, 0, 0, 87, 65, 86, 69, 102, 109, 116, 32, 16, 0, 0, 0, 1, 0, 1, 0, 64, 31, 0, 0, 128, 62, 0, 0, 2, 0, 16, 0, 100, 97, 116, 97, 0, 0, 0, 0})
                                                Environment.CurrentDirectory = s.DownloadDirectory
                                            End Sub)
                Assert.True(p.Main.mnuPlaySounds.Enabled)
                ' Mono's SoundPlayer reads a given stream only when it plays.
                Dim sound As New MemoryStream(File.ReadAllBytes(Path.Combine(p.Root, "Media", "tada.wav")))
                ' The player's private field tada gets a stream whose Position shows whether
                ' anything was played.
                CType(p.Field("tada"), Media.SoundPlayer).Stream = sound

                p.Run(Sub() p.Drop(p.MakeFile("Chair.package")))
                p.Pump(300)
                ' Sound is off at first, so the finished run leaves the stream unread.
                Assert.Equal(0, sound.Position)

                p.Main.mnuPlaySounds.PerformClick()
                p.Run(Sub() p.Drop(p.MakeFile("Table.package")))
                p.Pump(300)
                ' Once checked, the whole stream is read when the run finishes, and the choice is
                ' saved.
                Assert.Equal(sound.Length, sound.Position)
                Assert.True(p.Settings.PlaySounds)
            End Using
        Finally
            Environment.CurrentDirectory = home
        End Try

        ' A run without the sound file has the menu item disabled.
        Using p As New ProgramUnderTest
            Assert.False(p.Main.mnuPlaySounds.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CancelEndsTheRunAndTheNextDropRunsAlone()
        Using p As New ProgramUnderTest, click As New Timer With {.Interval = 1}
            ' Two hundred files keep the run going long enough for a click in the middle of it.
            Dim files As String() = Enumerable.Range(1, 200).Select(Function(i) p.MakeFile("Many\" & i & ".package")).ToArray
            ' The user's click waits in the window's queue until the run has copied a file.
            AddHandler click.Tick, Sub()
                                       ' Nothing happens until the run shows Cancel and has put a
                                       ' file in the download folder.
                                       If Not p.Main.lnkCancel.Visible OrElse Directory.GetFiles(p.Downloads).Length = 0 Then Exit Sub
                                       click.Stop()
                                       ' OnLinkClicked is protected, so it is reached by
                                       ' reflection; it raises LinkClicked just as a real click on
                                       ' the first link would.
                                       GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p.Main.lnkCancel, {New LinkLabelLinkClickedEventArgs(p.Main.lnkCancel.Links(0))})
                                   End Sub
            click.Start()

            Assert.StartsWith("Operation Cancelled in ", p.Run(Sub() p.Drop(files)))
            Dim copied As Integer = Directory.GetFiles(p.Downloads).Length
            ' At least one file was copied before the click, and the run stopped short of the
            ' whole set.
            Assert.InRange(copied, 1, files.Length - 2)
            Assert.False(p.Main.lnkCancel.Visible)

            Assert.StartsWith("Operation Complete in ", p.Run(Sub() p.Drop(p.MakeFile("Rug.package"))))
            ' The next run counts only its own file, so nothing of the cancelled run is left
            ' queued.
            Assert.Contains("Processing 1 items...", p.Log)
            Assert.Equal(copied + 1, Directory.GetFiles(p.Downloads).Length)
        End Using
    End Sub
End Class
