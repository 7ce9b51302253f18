''' <summary>
''' Checks a start with no settings file: default settings are logged and the file is written.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub FirstStartLogsTheSettingsAndWritesTheSettingsFile()
        ' Deleting the file makes frmMain start as on first use.
        File.Delete(frmMain.SettingsFile)

        Using main As New frmMain
            Dim log As frmLog = ProgramUnderTest.LogWindowOf(main)
            Dim lines As String() = log.ParentNodeCollection.Cast(Of TreeNode).Select(AddressOf ProgramUnderTest.Untimed).ToArray

            Assert.Contains("Downloads Directory: " & Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "EA Games\The Sims 2\Downloads"), lines)
            Assert.Contains("Originals will be left in its current location", lines)
            Assert.Contains("Monitor Directory: Disabled", lines)
            Assert.True(File.Exists(frmMain.SettingsFile))
            ' Using disposes only the form, so the log window is disposed here.
            log.Dispose()
        End Using
    End Sub
End Class
