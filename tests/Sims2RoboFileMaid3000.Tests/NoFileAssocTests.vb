''' <summary>
''' Checks the prompt shown for content files that no program opens. The answers are set up in the
''' order the prompts come: Yes with a chosen folder moves the file, No leaves it, and a checked
''' Don't ask me again answers the later files alone. When handling the original fails, the prompt
''' still comes for the file where it lies.
''' </summary>
Public Class NoFileAssocTests
    <Fact>
    Public Sub AnOpenedFileIsMovedOnYesAndStaysOnNo()
        Using p As New ProgramUnderTest
            Dim id As String = Guid.NewGuid.ToString("N")
            Dim moved As String = Directory.CreateDirectory(Path.Combine(p.Root, "Moved")).FullName
            Dim first As String = p.MakeFile("First.sims2pack")
            Dim zip As String = p.MakeZip("Skins.zip", p.MakeFile("Zipped" & id & ".sims2skin"))
            Dim third As String = p.MakeFile("Third.sims2pack")
            Dim fourth As String = p.MakeFile("Fourth.sims2pack")
            ' Yes for First.sims2pack, then the folder it is moved to.
            p.Answer(Of frmNoFileAssoc)(Sub(f) f.OK_Button.PerformClick())
            p.ChooseFolder(moved)
            ' No for the zipped skin, which stays in the temporary folder it was unpacked into.
            p.Answer(Of frmNoFileAssoc)(Sub(f) f.Cancel_Button.PerformClick())
            ' Don't ask me again: the last answer and folder are taken unasked, for this file and the next.
            p.Answer(Of frmNoFileAssoc)(Sub(f)
                                            Assert.Equal(third, f.FileName)
                                            f.CheckBox1.Checked = True
                                            f.OK_Button.PerformClick()
                                        End Sub)

            p.Run(Sub() p.Drop(first, zip, third, fourth))

            Assert.True(File.Exists(Path.Combine(moved, "First.sims2pack")) And Not File.Exists(first))
            Assert.True(File.Exists(Path.Combine(Path.GetTempPath, "Zipped" & id & ".sims2skin")))
            Assert.True(File.Exists(Path.Combine(moved, "Third.sims2pack")))
            Assert.True(File.Exists(Path.Combine(moved, "Fourth.sims2pack")))
            Assert.Contains("Extracted 4 items." & vbLf & "  0 Package Files" & vbLf & "  4 Sims2Pack Files", p.Log)
            ' The temporary copy lies outside the test root, so it is removed here.
            File.Delete(Path.Combine(Path.GetTempPath, "Zipped" & id & ".sims2skin"))
        End Using
    End Sub

    <Fact>
    Public Sub AFileWhoseHandlingFailsIsOpenedWhereItIs()
        ' The original can't be moved into the folder it is in.
        Using p As New ProgramUnderTest(Sub(s)
                                            s.OriginalHandling = frmMain.OriginalHandling.Move
                                            s.HandlingDirectory = Path.GetDirectoryName(s.DownloadDirectory)
                                        End Sub)
            Dim skin As String = p.MakeFile("Skin.sims2skin")
            p.Answer(Of frmNoFileAssoc)(Sub(f)
                                            ' The prompt names the original path, because moving
                                            ' it into its own folder failed.
                                            Assert.Equal(skin, f.FileName)
                                            f.Cancel_Button.PerformClick()
                                        End Sub)

            p.Run(Sub() p.Drop(skin))

            Assert.True(File.Exists(skin))
        End Using
    End Sub
End Class
