Public Class DownloadTests
    ''' <summary>
    ''' Runs the test on the program with the stand-in content site serving the test's folder on a
    ''' free port of this machine, at the URL handed to the test.
    ''' </summary>
    Private Shared Sub WithSite(ByVal test As Action(Of ProgramUnderTest, String))
        Using p As New ProgramUnderTest
            ' Port 0 makes the system pick a free port; the listener is stopped at once so that
            ' Serve can bind the same number.
            Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            free.Start()
            Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
            free.Stop()
            Dim site As Net.HttpListener = ContentSite.Serve(p.Root, port)
            Try
                test(p, "http://127.0.0.1:" & port & "/")
            Finally
                ' Stopping the listener ends the serving thread's loop, whose Catch swallows the
                ' GetContext failure this causes.
                site.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsFromTheMenuAndFromADroppedLinkAreProcessed()
        WithSite(Sub(p, url)
                     Dim id As String = Guid.NewGuid.ToString("N")
                     ' MakeFile writes "DBPF " and the name, as the Sofa assertion reads back; the
                     ' GUID keeps these names apart from any other file.
                     p.MakeZip("7-Hair" & id & ".zip", p.MakeFile("Hair" & id & ".package"))
                     p.MakeFile("8-Sofa" & id & ".package")

                     ' getfile.php names the file by a redirect, attachment.php by Content-disposition.
                     p.Run(Sub() p.DropUrl(url & "getfile.php?file=7"))
                     ' The answer is set before the menu click that opens the prompt.
                     p.Answer(Of frmPrompt)(Sub(f)
                                                f.InputText = url & "attachment.php?attachmentid=8"
                                                f.OK_Button.PerformClick()
                                            End Sub)
                     p.Run(Sub() p.Main.DownloadFileToolStripMenuItem.PerformClick())

                     ' The zip under ID 7 is unpacked, so its package, not the zip, lands in the
                     ' download folder.
                     Assert.True(File.Exists(Path.Combine(p.Downloads, "Hair" & id & ".package")))
                     Assert.Equal("DBPF 8-Sofa" & id & ".package", File.ReadAllText(Path.Combine(p.Downloads, "8-Sofa" & id & ".package")))
                     Dim hair As TreeNode = p.LogWindow.ParentNodeCollection.Cast(Of TreeNode).Single(Function(tn) ("7-Hair" & id & ".zip").Equals(tn.Tag))
                     Assert.Matches("^\d\d:\d\d:\d\d Download Complete \(7-Hair" & id & "\.zip\)$", hair.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ALinkToNoContentOrNotOverHttpIsRefusedAndAFailedDownloadIsLogged()
        WithSite(Sub(p, url)
                     p.MakeFile("9-readme.txt")
                     ' Nothing listens on port 1; the last file is not on the site.
                     For Each link In {url & "attachment.php?attachmentid=9", "ftp://127.0.0.1/files/readme", "", "http://127.0.0.1:1/getfile.php?file=9", url & "Missing.package"}
                         p.Answer(Of frmPrompt)(Sub(f)
                                                    f.InputText = link
                                                    f.OK_Button.PerformClick()
                                                End Sub)
                         p.Main.DownloadFileToolStripMenuItem.PerformClick()
                     Next
                     ' The wait is bounded at 30 seconds, so a download that never finishes fails
                     ' the assertion rather than hanging.
                     Dim deadline As Date = Now.AddSeconds(30)
                     While p.Log.Contains("Downloading Missing.package") And Now < deadline
                         p.Pump(20)
                     End While

                     Assert.EndsWith("Invalid File: " & url & "attachment.php?attachmentid=9" & vbLf & "An Error Occurred Downloading ftp://127.0.0.1/files/readme" & vbLf & "An Error Occurred Downloading " & vbLf & "An Error Occurred Downloading http://127.0.0.1:1/getfile.php?file=9" & vbLf & "The remote server returned an error: (404) Not Found.: Missing.package" & vbLf, p.Log)
                 End Sub)
    End Sub
End Class
