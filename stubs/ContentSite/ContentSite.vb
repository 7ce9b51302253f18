' Stand-in for the game content site that mts2:// links and the program's two download URLs
' (getfile.php?file=ID and attachment.php?attachmentid=ID) point at, which can't be had here.
' Usage: ContentSite.exe FOLDER [PORT]   (PORT defaults to 80)
' It serves the files of FOLDER. A file named "ID-name.ext" is the one of that ID:
'   /getfile.php?file=ID               redirects (302, Location) to the file's own URL, /ID-name.ext
'   /attachment.php?attachmentid=ID    answers with "Content-disposition: inline; filename=ID-name.ext"
'                                      and the file
'   /ID-name.ext                       the file's bytes
' HEAD answers as GET without the body. An unknown ID or file gets 404.
Public Module ContentSite

    Public Sub Main(ByVal args() As String)
        Serve(args(0), If(args.Length > 1, CInt(args(1)), 80))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts answering on every address of the port, on a thread of its own, and returns the
    ''' listener; Stop ends it.
    ''' </summary>
    Public Function Serve(ByVal folder As String, ByVal port As Integer) As Net.HttpListener
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add(String.Format("http://*:{0}/", port))
        listener.Start()
        Dim t As New Threading.Thread(Sub()
                                          While listener.IsListening
                                              Try
                                                  Answer(folder, listener.GetContext())
                                              Catch ex As Exception When Not listener.IsListening
                                              End Try
                                          End While
                                      End Sub)
        t.IsBackground = True
        t.Start()
        Return listener
    End Function

    Private Sub Answer(ByVal folder As String, ByVal context As Net.HttpListenerContext)
        Dim request As Net.HttpListenerRequest = context.Request
        Dim response As Net.HttpListenerResponse = context.Response
        ' The program reads a HEAD answer to the end of the stream, so each connection is closed.
        response.KeepAlive = False

        Dim id As String = If(request.QueryString("file"), request.QueryString("attachmentid"))
        Dim name As String = Nothing
        If id IsNot Nothing Then
            name = IO.Directory.GetFiles(folder, id & "-*").Select(AddressOf IO.Path.GetFileName).FirstOrDefault()
        ElseIf IO.File.Exists(IO.Path.Combine(folder, request.Url.AbsolutePath.TrimStart("/"c))) Then
            name = request.Url.AbsolutePath.TrimStart("/"c)
        End If

        If name Is Nothing Then
            response.StatusCode = 404
        ElseIf request.Url.AbsolutePath = "/getfile.php" Then
            response.Redirect(String.Format("http://{0}/{1}", request.UserHostName, name))
        Else
            If request.Url.AbsolutePath = "/attachment.php" Then
                response.AddHeader("Content-disposition", "inline; filename=" & name)
            End If
            Dim data As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(folder, name))
            response.ContentLength64 = data.Length
            If request.HttpMethod <> "HEAD" Then
                response.OutputStream.Write(data, 0, data.Length)
            End If
        End If
        response.Close()
    End Sub
End Module
