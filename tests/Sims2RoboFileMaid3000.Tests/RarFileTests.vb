''' <summary>
''' Drops RAR archives from TestData on the program and checks what lands in Downloads and what the
''' log records. Prompts are answered in the order the program raises them. The first test covers
''' overwriting, a nested zip and a Sims2Pack that is declined. The second covers a wrong, a right
''' and a cancelled password.
''' </summary>
Public Class RarFileTests
    ''' <summary>
    ''' TestData is looked up beside the test assembly, so the RAR files must be copied to the build
    ''' output.
    ''' </summary>
    Private Shared ReadOnly TestData As String = Path.Combine(Path.GetDirectoryName(GetType(RarFileTests).Assembly.Location), "TestData")

    <Fact>
    Public Sub ADroppedRarIsUnpackedNestedArchivesToo()
        Using p As New ProgramUnderTest
            ' Yes on the prompt replaces the Sofa.package already there.
            File.WriteAllText(Path.Combine(p.Downloads, "Sofa.package"), "DBPF older")
            ' The overwrite prompt must open before the Sims2Pack window, because the queue
            ' answers them only in this order.
            p.Answer(Of frmOverwritePrompt)(Sub(f) f.OK_Button.PerformClick())
            p.Answer(Of frmNoFileAssoc)(Sub(f)
                                            Assert.Equal("Skin.sims2pack", Path.GetFileName(f.FileName))
                                            f.Cancel_Button.PerformClick()
                                        End Sub)

            p.Run(Sub() p.Drop(Path.Combine(TestData, "plain.rar")))

            ' Skin.sims2pack is absent because its window was cancelled.
            Assert.Equal({"Hair.package", "Inner.package", "Sofa.package"}, Directory.GetFiles(p.Downloads).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            Assert.Equal(309, New FileInfo(Path.Combine(p.Downloads, "Hair.package")).Length)
            ' The old Sofa.package held "DBPF older", 10 bytes, so 259 bytes proves it was
            ' replaced.
            Assert.Equal(259, New FileInfo(Path.Combine(p.Downloads, "Sofa.package")).Length)
            ' Each nesting level adds two spaces, so inner.zip's contents sit under its own
            ' Processing line.
            Assert.Matches("(?m)^  Extracted File ""inner.zip"".*\n    Processing File ""inner.zip""...\n      Extracted File ""Inner.package""", p.Log)
            ' The four items are Hair, Sofa, Inner and Skin, so the nested zip itself is not
            ' counted.
            Assert.Contains("Extracted 4 items." & vbLf & "  3 Package Files" & vbLf & "  1 Sims2Pack Files", p.Log)
        End Using
    End Sub

    <Fact>
    Public Sub ALockedRarAsksForItsPassword()
        Using p As New ProgramUnderTest
            Dim locked As String = Path.Combine(TestData, "locked.rar")
            p.Answer(Of pwDlg)(Sub(f)
                                   f.Password = "wrong"
                                   f.OK_Button.PerformClick()
                               End Sub)
            ' The second prompt appears only after the wrong password, and its label says so.
            p.Answer(Of pwDlg)(Sub(f)
                                   Assert.StartsWith("The password was wrong.", f.Label1.Text)
                                   f.Password = "simsim"
                                   f.OK_Button.PerformClick()
                               End Sub)
            p.Run(Sub() p.Drop(locked))
            Assert.Equal(211, New FileInfo(Path.Combine(p.Downloads, "Locked.package")).Length)
            ' Deleting it keeps the first run's file from satisfying the check after the cancelled
            ' run.
            File.Delete(Path.Combine(p.Downloads, "Locked.package"))

            p.Answer(Of pwDlg)(Sub(f) f.Cancel_Button.PerformClick())
            p.Run(Sub() p.Drop(locked))
            Assert.False(File.Exists(Path.Combine(p.Downloads, "Locked.package")))
            Assert.Matches("Processing File ""locked.rar""...\n  Failed to Extract File ""Locked.package""\nOperation Complete", p.Log)
        End Using
    End Sub
End Class
