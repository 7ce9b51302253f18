Public Class DownloadTests
    ''' <summary>
    ''' Serves the test's folder on a free port of this machine with the stand-in content site.
    ''' </summary>
    Private Shared Function StartSite(ByVal p As ProgramUnderTest, ByRef site As Net.HttpListener) As String
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        site = ContentSite.Serve(p.Root, port)
        Return "http://127.0.0.1:" & port & "/"
    End Function

    <Fact>
    Public Sub DownloadsFromTheMenuAndFromADroppedLinkAreProcessed()
        Using p As New ProgramUnderTest
            Dim site As Net.HttpListener = Nothing
            Dim url As String = StartSite(p, site)
            Try
                Dim id As String = Guid.NewGuid.ToString("N")
                p.MakeZip("7-Hair" & id & ".zip", p.MakeFile("Hair" & id & ".package"))
                p.MakeFile("8-Sofa" & id & ".package")

                ' getfile.php names the file by a redirect, attachment.php by Content-disposition.
                p.Run(Sub() p.DropUrl(url & "getfile.php?file=7"))
                p.Answer(Of frmPrompt)(Sub(f)
                                           f.InputText = url & "attachment.php?attachmentid=8"
                                           f.OK_Button.PerformClick()
                                       End Sub)
                p.Run(Sub() p.Main.DownloadFileToolStripMenuItem.PerformClick())

                Assert.True(File.Exists(Path.Combine(p.Downloads, "Hair" & id & ".package")))
                Assert.Equal("DBPF 8-Sofa" & id & ".package", File.ReadAllText(Path.Combine(p.Downloads, "8-Sofa" & id & ".package")))
                Assert.Contains("Download Complete (7-Hair" & id & ".zip)", p.Log)
            Finally
                site.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ALinkToNoContentOrNotOverHttpIsRefused()
        Using p As New ProgramUnderTest
            Dim site As Net.HttpListener = Nothing
            Dim url As String = StartSite(p, site)
            Try
                p.MakeFile("9-readme.txt")
                For Each link In {url & "attachment.php?attachmentid=9", "ftp://127.0.0.1/files/readme"}
                    p.Answer(Of frmPrompt)(Sub(f)
                                               f.InputText = link
                                               f.OK_Button.PerformClick()
                                           End Sub)
                    p.Main.DownloadFileToolStripMenuItem.PerformClick()
                Next
                p.Pump(100)

                Assert.EndsWith("Invalid File: " & url & "attachment.php?attachmentid=9" & vbLf & "An Error Occurred Downloading ftp://127.0.0.1/files/readme" & vbLf, p.Log)
            Finally
                site.Stop()
            End Try
        End Using
    End Sub
End Class
