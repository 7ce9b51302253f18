Imports System.Reflection
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' The program's own frmMain, started on a fresh settings file (frmMain.SettingsFile()) whose
''' Downloads and monitor folders are new temporary folders, and driven as its window receives a
''' user's actions: the private handlers are reached by reflection, and modal windows are answered
''' by a timer of the same thread.
''' </summary>
Public Class ProgramUnderTest
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath, "rfm-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Downloads As String = Path.Combine(Root, "Downloads")
    Public ReadOnly Monitor As String = Path.Combine(Root, "Monitor")
    Public ReadOnly Main As frmMain

    Private ReadOnly answers As New Queue(Of Func(Of Action))
    ''' <summary>
    ''' What went wrong in answering: an answer that failed, a modal window that nobody answered.
    ''' </summary>
    Private ReadOnly failures As New List(Of String)
    Private lastAnswer As Date = Now
    Private WithEvents answerTimer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal configure As Action(Of SettingsManager) = Nothing)
        ' Application.Run installs it in the program; WebClient posts its completions to it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Directory.CreateDirectory(Downloads)
        Directory.CreateDirectory(Monitor)
        Dim s As New SettingsManager
        s.DownloadDirectory = Downloads
        s.MonitorDirectory = Monitor
        If configure IsNot Nothing Then configure(s)
        s.Save(frmMain.SettingsFile)

        Main = New frmMain
        answerTimer.Start()
        Pump(100)
    End Sub

    Public ReadOnly Property LogWindow As frmLog
        Get
            Return LogWindowOf(Main)
        End Get
    End Property

    ''' <summary>
    ''' The log window of a frmMain, also of one a test started itself.
    ''' </summary>
    Public Shared Function LogWindowOf(ByVal main As frmMain) As frmLog
        Return GetType(frmMain).GetField("LogWindow", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main)
    End Function

    Public Function Field(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)
    End Function

    Public Function Invoke(ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, args)
    End Function

    Public Function Settings() As SettingsManager
        Return New SettingsManager(frmMain.SettingsFile)
    End Function

    ''' <summary>
    ''' A log line's text without the time that begins it.
    ''' </summary>
    Public Shared Function Untimed(ByVal tn As TreeNode) As String
        Return Regex.Replace(tn.Text, "^\d\d:\d\d:\d\d ", "")
    End Function

    ''' <summary>
    ''' The log tree as text, a line a node without its time, two spaces of indent a level.
    ''' </summary>
    Public Function Log() As String
        Dim sb As New Text.StringBuilder
        Dim add As Action(Of TreeNodeCollection, String) =
            Sub(nodes, indent)
                For Each tn As TreeNode In nodes
                    sb.Append(indent).Append(Untimed(tn)).Append(vbLf)
                    add(tn.Nodes, indent & "  ")
                Next
            End Sub
        add(LogWindow.ParentNodeCollection, "")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Drops files or folders on the window, as Explorer does.
    ''' </summary>
    Public Sub Drop(ParamArray paths() As String)
        Drop(New DataObject(DataFormats.FileDrop, paths))
    End Sub

    ''' <summary>
    ''' Drops a link from a browser: "UniformResourceLocator" holds the URL as ANSI text.
    ''' </summary>
    Public Sub DropUrl(ByVal url As String)
        Drop(New DataObject("UniformResourceLocator", New MemoryStream(Text.Encoding.ASCII.GetBytes(url & vbNullChar))))
    End Sub

    Private Sub Drop(ByVal data As DataObject)
        Invoke("Panel1_DragDrop", Main.Panel1, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>
    ''' Does the action, then pumps messages until the log gains a top-level "Operation ..." line,
    ''' and returns that line without its time: the end of the run the action started.
    ''' </summary>
    Public Function Run(ByVal action As Action) As String
        Dim done As Func(Of List(Of String)) = Function() LogWindow.ParentNodeCollection.Cast(Of TreeNode).Select(AddressOf Untimed).Where(Function(t) t.StartsWith("Operation ")).ToList
        Dim before As Integer = done().Count
        action()
        Dim deadline As Date = Now.AddSeconds(30)
        While done().Count = before
            Assert.True(Now < deadline, "No run ended. The log:" & vbLf & Log())
            Pump(20)
        End While
        Return done().Last
    End Function

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim deadline As Date = Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Now < deadline
    End Sub

    ''' <summary>
    ''' Answers the next modal window of type T (and of that title, where one is given) that the
    ''' program opens, after those already waiting to be answered.
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal title As String = Nothing)
        Enqueue(Function(f) TypeOf f Is T AndAlso (title Is Nothing OrElse f.Text = title), Sub(f) act(f))
    End Sub

    ''' <summary>
    ''' Answers the next FolderBrowserDialog with OK on the folder given.
    ''' </summary>
    Public Sub ChooseFolder(ByVal folder As String)
        ' Mono shows a CommonDialog in a form of its own that holds the dialog.
        Dim dialog As Func(Of Form, FolderBrowserDialog) = Function(f) TryCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f), FolderBrowserDialog)
        Enqueue(Function(f) dialog(f) IsNot Nothing,
                Sub(f)
                    dialog(f).SelectedPath = folder
                    f.DialogResult = DialogResult.OK
                End Sub)
    End Sub

    Private Sub Enqueue(ByVal isIt As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        lastAnswer = Now
        answers.Enqueue(Function()
                            Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso isIt(x))
                            If f Is Nothing Then Return Nothing
                            Return Sub() act(f)
                        End Function)
    End Sub

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        Dim act As Action = If(answers.Count > 0, answers.Peek()(), Nothing)
        If act IsNot Nothing Then
            answers.Dequeue()
            lastAnswer = Now
            ' Posted, not run here: a window the answer opens runs its own loop, and Mono does
            ' not tick a timer again while its tick is running.
            Main.BeginInvoke(Sub()
                                 Try
                                     act()
                                 Catch ex As Exception
                                     failures.Add(ex.Message)
                                 End Try
                             End Sub)
        ElseIf answers.Count = 0 Or Now > lastAnswer.AddSeconds(10) Then
            ' A window that no answer is waiting for would hold the test forever.
            For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                failures.Add("Unanswered window: " & f.Text)
                f.DialogResult = DialogResult.Cancel
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes a file of the given name into the test's folder, with "DBPF" and the name as content.
    ''' </summary>
    Public Function MakeFile(ByVal name As String) As String
        Dim p As String = Path.Combine(Root, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, "DBPF " & name)
        Return p
    End Function

    ''' <summary>
    ''' Writes a zip into the test's folder holding the given files of that folder.
    ''' </summary>
    Public Function MakeZip(ByVal name As String, ParamArray files() As String) As String
        Dim p As String = Path.Combine(Root, name)
        Using zs As New ZipOutputStream(File.Create(p))
            zs.UseZip64 = UseZip64.Off
            For Each f In files
                zs.PutNextEntry(New ZipEntry(Path.GetFileName(f)))
                Dim data As Byte() = File.ReadAllBytes(f)
                zs.Write(data, 0, data.Length)
            Next
        End Using
        Return p
    End Function

    ''' <summary>
    ''' Fails the test where a window the test meant to answer never opened, or answering went
    ''' wrong.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Dispose()
        LogWindow.Dispose()
        Main.Dispose()
        Directory.Delete(Root, True)
        Assert.True(answers.Count = 0, answers.Count & " windows to answer never opened.")
        Assert.Empty(failures)
    End Sub
End Class
