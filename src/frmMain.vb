Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.InteropServices
Imports System.Net.Sockets

Partial Public Class frmMain

    ''' <summary>
    ''' Window message the form receives once when the user finishes dragging or resizing it.
    ''' WndProc uses it to save the position once per move rather than on every Move event.
    ''' </summary>
    Const WM_EXITSIZEMOVE As Int32 = 562

    Private LogWindow As frmLog
    ''' <summary>
    ''' Both dialogs are kept as fields so that their Remember flag and last DialogResult carry over
    ''' between calls within a batch.
    ''' </summary>
    Private frmNoAssoc As New frmNoFileAssoc
    Private frmOverwrite As New frmOverwritePrompt
    ''' <summary>
    ''' Set by the Cancel link. ProcessFiles checks it before each queued file and ProcessArchive
    ''' before each entry. ProcessFiles clears it, along with the queue, when the batch ends.
    ''' </summary>
    Private cancel As Boolean = False
    ''' <summary>
    ''' Per-batch tally, recreated at the start of each ProcessFiles run and read for the summary
    ''' log entry.
    ''' </summary>
    Private counts As FileCount
    ''' <summary>
    ''' Pending input paths. Drops, folder scans, finished downloads and watched-folder files all
    ''' pass through ProcessDragDrop into this queue, and ProcessFiles drains it.
    ''' </summary>
    Private fQueue As New Queue(Of String)
    ''' <summary>
    ''' Cleared before each queued file and set when something was extracted or copied from it.
    ''' ProcessFiles then applies the original-file setting to that input.
    ''' </summary>
    Private HandleFile As Boolean

    ''' <summary>
    ''' Completion sound. LoadSettings sets it to Nothing when the sound file is missing, which also
    ''' disables the Play Sounds menu item.
    ''' </summary>
    Private tada As New Media.SoundPlayer

    Private Settings As SettingsManager

    ''' <summary>
    ''' Counters for one batch. Total is the figure reported as the number of extracted items.
    ''' </summary>
    Private Class FileCount
        Public PackageCount As Integer = 0
        Public Sims2PackCount As Integer = 0

        Public ReadOnly Property Total() As Integer
            Get
                Return PackageCount + Sims2PackCount
            End Get
        End Property

        ''' <summary>
        ''' Adds another tally into this one, field by field.
        ''' </summary>
        Public Sub Add(ByVal count As FileCount)
            PackageCount += count.PackageCount
            Sims2PackCount += count.Sims2PackCount
        End Sub


    End Class

    ''' <summary>
    ''' Stored in the settings and applied by HandleOriginal. Copy and Move need a non-blank
    ''' HandlingDirectory; without one, they fall back to Leave.
    ''' </summary>
    Public Enum OriginalHandling
        Leave = 0
        PermanantlyDelete = 1
        SendToRecycleBin = 2
        Move = 3
        Copy = 4
    End Enum

    Public Sub New()

        AddHandler My.Application.StartupNextInstance, AddressOf StartupNextInstance

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadSettings()

        If My.Application.CommandLineArgs.Count > 0 Then
            Dim fn As String = My.Application.CommandLineArgs(0)
            If fn.StartsWith("mts2://") Then
                Dim fid As String = fn.Substring(7).Split("/"c)(0)
                Dim url As String = Url1 + fid

                ' The first base URL is kept only if a HEAD request on it yields a file name.
                ' Otherwise the second base URL is used with the same id.
                If GetRemoteFilename(url) = "" Then
                    url = Url2 + fid
                End If

                DownloadFile(url)
            End If
        End If

    End Sub

#Region "File Handling"

    ''' <summary>
    ''' Values start at 1, so the default value 0 (what GetOverwrite yields when it throws) matches
    ''' no member and falls into the Case Else branches of GetNewPath.
    ''' </summary>
    Private Enum OverwriteResponse
        [NotExists] = 1
        [Overwrite] = 2
        [NotOverwrite] = 3
    End Enum


    ''' <summary>
    ''' True while ProcessFiles is draining the queue. During that time ProcessDragDrop only
    ''' enqueues, and the running loop picks up the new items because it runs until the queue is
    ''' empty.
    ''' </summary>
    Private ProcessingFiles As Boolean = False

    ''' <summary>
    ''' With prompt True, an existing file asks the user, or reuses a remembered answer. With prompt
    ''' False, any existing file counts as NotOverwrite, which lets GetNewPath probe silently for a
    ''' free name.
    ''' </summary>
    Private Function GetOverwrite(ByVal p As String, Optional ByVal prompt As Boolean = True) As OverwriteResponse
        Try
            If System.IO.File.Exists(p) Then
                If prompt Then
                    ' Starts from the dialog's last result. When Remember is set or the dialog is
                    ' already open, that earlier answer is reused without showing the dialog
                    ' again.
                    Dim res As DialogResult = frmOverwrite.DialogResult
                    frmOverwrite.FileName = p

                    If Not (frmOverwrite.Remember Or frmOverwrite.Visible) Then
                        res = frmOverwrite.ShowDialog(Me)
                    End If

                    ' Yes or OK mean overwrite; any other result, including Cancel, keeps the
                    ' existing file.
                    If res = DialogResult.Yes Or res = DialogResult.OK Then
                        Return OverwriteResponse.Overwrite
                    Else
                        Return OverwriteResponse.NotOverwrite
                    End If
                Else
                    Return OverwriteResponse.NotOverwrite
                End If
            Else
                Return OverwriteResponse.NotExists
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns p itself when it doesn't exist or the user allows overwriting. Otherwise it inserts
    ''' a hex counter before the last dot until an unused name is found. For example, declining for
    ''' "a.package" tries "a[1].package", then "a[2].package", and so on; the tenth try is
    ''' "a[A].package".
    ''' </summary>
    Private Function GetNewPath(ByVal p As String) As String
        Try
            Dim np As String = p
            Dim i As Integer = 0

            ' Only this first check may prompt; the suffixed candidates below are tested without
            ' asking.
            Select Case GetOverwrite(p)
                Case OverwriteResponse.NotOverwrite
                    'continue as is, skip
                Case OverwriteResponse.Overwrite
                    GoTo DONE
                Case OverwriteResponse.NotExists
                    GoTo DONE
                Case Else
                    Return Nothing
            End Select

TESTNEXT:
            ' Add increments i before it is used, so the first suffix is 1.
            np = p.Insert(p.LastIndexOf("."c), "[" + Add(i).ToString("X") + "]")

            ' A suffixed name that already exists counts as taken, and the next number is tried.
            Select Case GetOverwrite(np, False)
                Case OverwriteResponse.NotOverwrite
                    GoTo TESTNEXT
                Case OverwriteResponse.Overwrite
                    Return np
                Case OverwriteResponse.NotExists
                    Return np
                Case Else
                    Return Nothing
            End Select

DONE:
            Return np
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Increments the counter passed by reference and returns the new value, so the caller's
    ''' variable advances as a side effect.
    ''' </summary>
    Private Function Add(ByRef num As Integer) As Integer
        num += 1
        Return num
    End Function

    ''' <summary>
    ''' arc is the ZipFile or RarFile opened by ProcessArchive, and entry is one of its entries;
    ''' returns True only when the file ends up at p. Only .package targets go through GetNewPath,
    ''' where they may be renamed or skipped. Other types are written to p, replacing any existing
    ''' file.
    ''' </summary>
    Private Function ExtractFile(ByRef arc As Object, ByVal entry As Object, ByVal p As String) As Boolean
        If System.IO.Path.GetExtension(p).ToLower = PACKAGE Then
            p = GetNewPath(p)
        End If

        ' GetNewPath returns Nothing when no usable name results, and the entry is then reported
        ' as failed.
        If p Is Nothing Then
            Return False
        End If

        If arc.GetType.Equals(GetType(ZipFile)) Then
            Try
                Using zs As System.IO.Stream = CType(arc, ZipFile).GetInputStream(CType(entry, ZipEntry))
                    Dim zr As New System.IO.BinaryReader(zs)
                    Using zfs As New System.IO.FileStream(p, IO.FileMode.Create)
                        ' Reads the whole entry into memory at its declared Size and writes it in
                        ' one call.
                        zfs.Write(zr.ReadBytes(CInt(CType(entry, ZipEntry).Size)), 0, CInt(CType(entry, ZipEntry).Size))
                    End Using
                End Using

                ' Success means the written file has exactly the entry's declared size.
                Dim fi As New System.IO.FileInfo(p)
                Return (fi.Length = entry.Size)
            Catch ex As Exception
                Return False
            End Try
        ElseIf arc.GetType.Equals(GetType(RarFile)) Then
            Try
                ' RAR entries are unpacked into the temp folder under their in-archive path, then
                ' moved to p; the entry's subfolder is created first.
                Dim tp As String = IO.Path.GetTempPath

                Dim tf As String = IO.Path.Combine(tp, CType(entry, RarFile.RarEntry).Name)
                If Not IO.Directory.Exists(IO.Path.GetDirectoryName(tf)) Then
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tf))
                End If

                Dim res As Boolean = CType(arc, RarFile).UnPack(CType(entry, RarFile.RarEntry), tp)

                If res Then
                    If IO.File.Exists(tf) Then
                        ' File.Move fails when the destination exists, so an existing p is deleted
                        ' first, unless the temp file is p itself.
                        If tf.Replace("/"c, "\"c) <> p Then IO.File.Delete(p)
                        IO.File.Move(tf, p)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lets GetNextEntry serve as a loop condition: it sets entry and returns False once the stream
    ''' has no more entries.
    ''' </summary>
    Private Function GetNextEntry(ByRef zip As ZipInputStream, ByRef entry As ZipEntry) As Boolean
        entry = zip.GetNextEntry
        Return Not (entry Is Nothing)
    End Function

    ''' <summary>
    ''' Opens f as ZIP by extension and anything else as RAR, logs a node for it under tnc, and
    ''' extracts each supported entry. Packages go to the download folder and are counted.
    ''' .sims2pack and .sims2skin entries go to temp, where they are counted and opened. Nested
    ''' archives go to temp and are processed recursively under their own log node.
    ''' </summary>
    Private Sub ProcessArchive(ByVal f As String, ByVal tnc As TreeNodeCollection)
        Dim arc As Object
        Try
            If System.IO.Path.GetExtension(f).ToLower = ZIP Then
                arc = New ZipFile(f)
            Else
                arc = New RarFile(f)
            End If

        Catch ex As Exception
            ' A file that cannot be opened is logged as a warning and skipped; the rest of the
            ' batch continues.
            LogWindow.AddItem(tnc, "Error Opening File """ & System.IO.Path.GetFileName(f) & """, may not be a valid archive.", frmLog.ItemIcon.Warning)

            Return
        End Try

        Dim tn As TreeNode = LogWindow.AddItem(tnc, "Processing File """ & System.IO.Path.GetFileName(f) & """...", frmLog.ItemIcon.Information)

        Dim p As String
        ' Late-bound: both archive types are enumerated, and their entries are read through Name
        ' and Crc without a shared type.
        For Each entry In arc
            If cancel Then
                Exit For
            End If

            ' ValidateFile returns Nothing for unsupported entry types, which are skipped without
            ' extraction.
            Dim ntn As TreeNode = ValidateFile(entry.Name, tn)

            If ntn Is Nothing Then
                Continue For
            End If

            ' Keeps only the last path segment, so folders inside the archive are flattened:
            ' "Sub/Dir/x.package" becomes "x.package".
            Dim fn As String = CStr(entry.Name).Replace("/"c, "\"c)
            fn = fn.Substring(fn.LastIndexOf("\"c) + 1)
            ' The default target is the temp folder; only packages are redirected to the download
            ' folder below.
            p = CheckPath(IO.Path.Combine(IO.Path.GetTempPath, fn))

            If fn.ToLower.EndsWith(PACKAGE) Then
                ' Marks the input so that ProcessFiles applies the original-file handling after
                ' this archive.
                HandleFile = True

                p = CheckPath(IO.Path.Combine(Settings.DownloadDirectory, fn))
                ' counts.PackageCount is passed by reference so that ExtractSuccess can increment
                ' it in place.
                ExtractDeterminator(ExtractFile(arc, entry, p), p, ntn, entry.Crc, counts.PackageCount)
            ElseIf fn.ToLower.EndsWith(SIMS2PACK) Or fn.ToLower.EndsWith(SIMS2SKIN) Then
                HandleFile = True
                ExtractDeterminator(ExtractFile(arc, entry, p), p, ntn, entry.Crc, counts.Sims2PackCount, True)
            ElseIf fn.ToLower.EndsWith(ZIP) Or fn.ToLower.EndsWith(RAR) Then
                ' No counter is passed for nested archives, so only ExtractDeterminator's default
                ' local is incremented and the tally is unchanged. procFile makes ExtractSuccess
                ' recurse into the extracted archive.
                ExtractDeterminator(ExtractFile(arc, entry, p), p, ntn, entry.Crc, , , True)
            End If
        Next
        arc.Close()
    End Sub

    ''' <summary>
    ''' Accepts names ending in one of the five supported extensions, ignoring case, and returns a
    ''' new "Extracting File" log node under parent. The name appears lowercased because p is
    ''' lowercased first.
    ''' </summary>
    Private Function ValidateFile(ByVal p As String, ByVal parent As TreeNode) As TreeNode
        p = p.ToLower

        If p.EndsWith(PACKAGE) Or p.EndsWith(SIMS2PACK) Or p.EndsWith(SIMS2SKIN) Or p.EndsWith(ZIP) Or p.EndsWith(RAR) Then
            Return LogWindow.AddItem(parent, "Extracting File " & ChrW(34) & System.IO.Path.GetFileName(p) & ChrW(34) & "...", frmLog.ItemIcon.Information)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Routes to ExtractSuccess or ExtractFailed. addNumber stays ByRef through both layers, so a
    ''' caller's counter field is incremented directly.
    ''' </summary>
    Private Sub ExtractDeterminator(ByVal Success As Boolean, ByVal p As String, ByVal tn As TreeNode, ByVal crc As Long, Optional ByRef addNumber As Integer = 0, Optional ByVal openFile As Boolean = False, Optional ByVal procFile As Boolean = False)
        If Success Then
            ExtractSuccess(p, tn, crc, addNumber, openFile, procFile)
        Else
            ExtractFailed(p, tn)
        End If
    End Sub

    ''' <summary>
    ''' Turns the entry's existing log node into an error entry rather than adding a new node.
    ''' </summary>
    Private Sub ExtractFailed(ByVal p As String, ByVal tn As TreeNode)
        tn.Text = "Failed to Extract File """ & IO.Path.GetFileName(p) & """"
        tn.ImageIndex = frmLog.ItemIcon.ErrorIcon
        tn.SelectedImageIndex = frmLog.ItemIcon.ErrorIcon
    End Sub

    ''' <summary>
    ''' A value of -1 means "no counter". Calls through ExtractDeterminator pass 0 or a real
    ''' counter, so on that path the value is always incremented.
    ''' </summary>
    Private Sub ExtractSuccess(ByVal p As String, ByVal tn As TreeNode, ByVal crc As Long, Optional ByRef addNumber As Integer = -1, Optional ByVal openFile As Boolean = False, Optional ByVal procFile As Boolean = False)

        If addNumber > -1 Then
            addNumber += 1
        End If

        Dim fi As New IO.FileInfo(p)
        ' Example result: "14:02:05 Extracted File "x.package", File Size: 1.5 KB, CRC: 0x1A2B",
        ' with the time first.
        tn.Text = String.Format("{4} Extracted File {0}{1}{0}, File Size: {2}, CRC: 0x{3}", ChrW(34), IO.Path.GetFileName(p), FormatFileSize(fi.Length), crc.ToString("X"), Now.ToString("HH:mm:ss"))

        ' openFile is set for .sims2pack and .sims2skin entries, which are launched from the temp
        ' folder with their associated program.
        If openFile Then
            LogWindow.AddItem(tn, "Opening File """ & IO.Path.GetFileName(p) & """...", frmLog.ItemIcon.Information).ToolTipText = p

            Run(p)
        End If


        ' Recursion for nested archives; their entries appear as children of this node.
        If procFile Then
            ProcessArchive(p, tn.Nodes)
        End If
    End Sub

    ''' <summary>
    ''' Thresholds are powers of 1024, with one decimal kept. For example, 1536 bytes gives "1.5 KB"
    ''' and 5,242,880 gives "5.0 MB". Anything under 1 MB, even a few bytes, is shown in KB.
    ''' </summary>
    Private Function FormatFileSize(ByVal size As Long) As String
        Select Case size
            Case Is < 1048576
                Return FormatNumber(size / 1024, 1) + " KB"
            Case Is < 1073741824
                Return FormatNumber(size / 1048576, 1) + " MB"
            Case Is < 1099511627776
                Return FormatNumber(size / 1073741824, 1) + " GB"
            Case Else
                Return FormatNumber(size / 1099511627776, 1) + " TB"
        End Select
    End Function


#End Region

#Region "DragDrop"
    ''' <summary>
    ''' Converts forward slashes to backslashes and creates the parent folder if it is missing, so
    ''' the caller can write to the returned path directly.
    ''' </summary>
    Private Function CheckPath(ByVal p As String) As String
        p = p.Replace("/"c, "\"c)
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(p)) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(p))
        End If

        Return p
    End Function


    ''' <summary>
    ''' File drops are offered as Copy and dragged links (UniformResourceLocator) as Link, each
    ''' limited to what the source allows; anything else is refused.
    ''' </summary>
    Private Sub Panel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = e.AllowedEffect And DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent("UniformResourceLocator") Then
            e.Effect = e.AllowedEffect And DragDropEffects.Link
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Pressing Escape cancels a drag that started from this panel.
    ''' </summary>
    Private Sub Panel1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Panel1.QueryContinueDrag
        If e.EscapePressed Then
            e.Action = DragAction.Cancel
        End If
    End Sub

#End Region

    ''' <summary>
    ''' On first run, creates and saves a default settings file. Then fills in defaults and applies
    ''' the settings to the form, the watcher and the log window; the form is shown before the menu
    ''' states are restored.
    ''' </summary>
    Private Sub LoadSettings()
        If Not System.IO.File.Exists(SettingsFile) Then
            Settings = New SettingsManager
            Settings.Save(SettingsFile)
        Else
            Settings = New SettingsManager(SettingsFile)
        End If

        With Settings
            ' A blank download folder falls back to a fixed subfolder of My Documents.
            If .DownloadDirectory.Trim = "" Then
                .DownloadDirectory = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "EA Games\The Sims 2\Downloads")
            End If

            ' Looks for tada.wav in the Media folder beside the Windows system folder.
            Dim p As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "..\Media\tada.wav")
            If IO.File.Exists(p) Then
                tada.LoadAsync()
                tada.SoundLocation = p
            Else
                tada = Nothing
            End If

            Me.Location = .Location

            If Not Me.Visible Then
                Me.Show()
            End If

            Me.mnuAlwaysOnTop.Checked = .AlwaysOnTop
            Me.mnuEnableMonitoringDir.Checked = .EnableMonitorDirectory
            Me.mnuPlaySounds.Checked = .PlaySounds
            Me.mnuPlaySounds.Enabled = Not (tada Is Nothing)

            ' Copy and Move need a target folder; without one, they are downgraded to Leave.
            If (.OriginalHandling = OriginalHandling.Copy Or .OriginalHandling = OriginalHandling.Move) And .HandlingDirectory.Trim = "" Then
                .OriginalHandling = OriginalHandling.Leave
            End If

            ' The watched folder must exist and differ from the download and handling folders.
            ' Watching a folder this program writes into would feed its own output back through
            ' fsw_Created.
            If Not IO.Directory.Exists(.MonitorDirectory) OrElse (.MonitorDirectory = .DownloadDirectory Or .MonitorDirectory = .HandlingDirectory) Then
                .MonitorDirectory = ""
            End If

            If .MonitorDirectory <> "" Then
                Me.fsw.Path = .MonitorDirectory
                Me.fsw.EnableRaisingEvents = Me.mnuEnableMonitoringDir.Checked
            End If

            ' The log window is created after the other menu states are restored. mnuShowLogWindow
            ' is set afterwards, so its CheckedChanged handler finds the window and can show it.
            LogWindow = New frmLog(Me)
            ' Docks the log window directly below the form, at the same left edge and width.
            ' Height is left out of the specified bounds, so the log keeps its own height.
            LogWindow.SetBounds(Location.X, Location.Y + Height, Width, 0, BoundsSpecified.All Xor BoundsSpecified.Height)
            mnuShowLogWindow.Checked = .ShowLogWindow

            SetupLogWindow()
            Application.DoEvents()
        End With
    End Sub

    ''' <summary>
    ''' Saves the form's location when a move or resize ends.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        Select Case m.Msg
            Case WM_EXITSIZEMOVE
                Settings.Location = Location
                Settings.Save(SettingsFile)
        End Select
    End Sub

    Private Delegate Sub ProcessDragDropDelegate(ByVal sender As Object, ByVal e As DragEventArgs)

    ''' <summary>
    ''' Handles two kinds of drop. A dragged link is downloaded and later fed back here as a file;
    ''' dropped files and folders are enqueued. ProcessFiles is started unless a batch is already
    ''' running.
    ''' </summary>
    Private Sub ProcessDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("UniformResourceLocator") Then
            Dim enc As IO.MemoryStream = CType(e.Data.GetData("UniformResourceLocator", True), IO.MemoryStream)
            Dim smsr As New IO.StreamReader(enc)
            ' Link data arrives as a byte stream of text. Surrounding spaces, line breaks, tabs
            ' and null characters are trimmed before the text is used as a URL.
            Dim res As String = smsr.ReadToEnd.Trim(" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab, ControlChars.NullChar)

            DownloadFile(res)
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fn() As String = CType(e.Data.GetData("FileDrop", True), String())

            For Each filename In fn
                ' Items already inside the download folder (case-insensitive prefix match) are
                ' ignored, so the program's own output is not processed again.
                If Not filename.ToLower.StartsWith(Settings.DownloadDirectory.ToLower) Then
                    If IO.File.Exists(filename) Then
                        If IsValidFile(filename) Then
                            fQueue.Enqueue(filename)
                        End If
                    ElseIf IO.Directory.Exists(filename) Then
                        ' A dropped folder is expanded recursively to its supported files.
                        For Each sf In CType(GetSubFiles(filename, IO.SearchOption.AllDirectories), String())
                            fQueue.Enqueue(sf)
                        Next
                    End If
                End If
            Next

            LogWindow.AddItem(String.Format("Enqueued {0} items...", fn.Length.ToString), frmLog.ItemIcon.Information)
            ' Maximum is 0 when no batch is running. During a batch, the progress range is
            ' extended by the number of dropped items.
            If pb.Maximum > 0 Then
                pb.Maximum += fn.Length
            End If
            If Not ProcessingFiles Then
                ProcessFiles()
            End If
        End If
    End Sub

    Private wc As New Net.WebClient
    ''' <summary>
    ''' Holds each running WebClient under a string key until the completion handler removes and
    ''' disposes it.
    ''' </summary>
    Private wcCollection As New Collection

    Private Const Url1 As String = "http://files.modthesims2.com/getfile.php?file="
    Private Const Url2 As String = "http://files.modthesims2.com/attachment.php?attachmentid="
    ''' <summary>
    ''' Supported extensions, always compared in lowercase.
    ''' </summary>
    Private Const ZIP As String = ".zip"
    Private Const RAR As String = ".rar"
    Private Const SIMS2PACK As String = ".sims2pack"
    Private Const SIMS2SKIN As String = ".sims2skin"
    Private Const PACKAGE As String = ".package"

    ''' <summary>
    ''' Resolves the remote file name and rejects names that are blank or contain characters invalid
    ''' in a file name. For supported types it starts an asynchronous download on a dedicated
    ''' WebClient. The log node is passed as user state and carries the file name in Tag for the
    ''' completion handler.
    ''' </summary>
    Private Sub DownloadFile(ByVal p As String)

        Dim fn As String = GetRemoteFilename(p)

        If fn.Trim = "" Or fn.IndexOfAny(IO.Path.GetInvalidFileNameChars) > -1 Then
            LogWindow.AddItem(String.Format("An Error Occurred Downloading {0}", p), frmLog.ItemIcon.ErrorIcon)

            Exit Sub
        End If

        Select Case System.IO.Path.GetExtension(fn).ToLower
            Case ZIP, RAR, PACKAGE, SIMS2PACK, SIMS2SKIN
                Dim tn As TreeNode = LogWindow.AddItem(String.Format("Downloading {0}...", fn), frmLog.ItemIcon.Information)
                tn.Tag = fn

                ' The current tick count serves as the collection key.
                Dim id As String = Environment.TickCount.ToString

                wcCollection.Add(New Net.WebClient(), id)

                Dim wcOb As Net.WebClient = wcCollection(id)

                AddHandler wcOb.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged
                AddHandler wcOb.DownloadDataCompleted, AddressOf wc_DownloadDataCompleted

                Try
                    ' The download runs in the background; progress and completion come back
                    ' through the two handlers, which find the log node in UserState.
                    wcOb.DownloadDataAsync(New Uri(p), tn)
                Catch ex As Exception
                    ' Replaces everything after the node's first word with the error message and
                    ' the file name.
                    tn.Text = tn.Text.Substring(0, tn.Text.IndexOf(" "c) + 1) & ex.Message & ": " & fn
                End Try


            Case Else
                LogWindow.AddItem(String.Format("Invalid File: {0}", p), frmLog.ItemIcon.ErrorIcon)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the file name a URL will deliver, or "" when none is found. A URL already ending in
    ''' a supported extension gives its last segment. Otherwise a HEAD request is sent and the name
    ''' is taken from a Location or Content-disposition header.
    ''' </summary>
    Private Function GetRemoteFilename(ByVal p As String) As String
        If p.EndsWith(ZIP) Or p.EndsWith(RAR) Or p.EndsWith(PACKAGE) Or p.EndsWith(SIMS2PACK) Or p.EndsWith(SIMS2SKIN) Then
            Return p.Substring(p.LastIndexOf("/"c) + 1)
        End If

        ' Only http (port 80) and https (port 443) are handled; any other scheme yields "".
        Dim port As Integer = IIf(p.StartsWith("http://"), 80, IIf(p.StartsWith("https://"), 443, 0))

        If port = 0 Then
            Return ""
        End If

        ' The host is the text between "://" and the next "/", and the path is everything from
        ' that slash on, so the URL must contain a path after the host.
        Dim addr As String = p.Substring(p.IndexOf("://") + 3, p.IndexOf("/", p.IndexOf("://") + 3) - (p.IndexOf("://") + 3)).Trim
        Dim path As String = p.Substring(p.IndexOf("/", p.IndexOf("://") + 3)).Trim
        ' An explicit port, as in "host:8080", overrides the scheme's default.
        If addr.Contains(":") Then
            port = CInt(addr.Substring(addr.IndexOf(":"c) + 1))
            addr = addr.Remove(addr.IndexOf(":"c))
        End If

        Dim result As String = ""
        Try
            ' Opens a raw TCP connection; for https it is wrapped in an SslStream that
            ' authenticates against the host name.
            Using tc As New TcpClient(addr, port)
                Dim ns As IO.Stream = tc.GetStream
                If p.StartsWith("https://") Then
                    ns = New Net.Security.SslStream(ns)
                    CType(ns, Net.Security.SslStream).AuthenticateAsClient(addr)
                End If
                ' A minimal HTTP/1.1 HEAD request: the request line, then a Host header followed
                ' by the blank line that ends the headers.
                Dim cmd1 As Byte() = System.Text.Encoding.ASCII.GetBytes(String.Format("HEAD {0} HTTP/1.1{1}", path, vbCrLf))
                Dim cmd2 As Byte() = System.Text.Encoding.ASCII.GetBytes(String.Format("Host: {0}{1}{2}", addr, vbCrLf, vbCrLf))

                ns.Write(cmd1, 0, cmd1.Length)
                ns.Write(cmd2, 0, cmd2.Length)

                Dim sr As New System.IO.StreamReader(ns, System.Text.Encoding.ASCII)
                ' Collects response lines while the reader reports more data, rejoining them with
                ' CRLF for the header search below.
                While sr.Peek > -1
                    result &= sr.ReadLine & vbCrLf
                End While
            End Using
        Catch ex As Exception
            Return ""
        End Try

        ' A Location header is preferred; if it is absent, an inline Content-disposition filename
        ' is used. Both searches are case-sensitive and need the header to follow a CRLF, so the
        ' status line cannot match.
        Dim test As String = vbCrLf & "Location: "
        If result.IndexOf(test) < 0 Then
            test = vbCrLf & "Content-disposition: inline; filename="
            If result.IndexOf(test) < 0 Then
                Return ""
            End If
        End If

        ' Example: for "Location: /dl/foo.zip" followed by CRLF, st points at "/dl" and ln runs to
        ' the line end. Removing quotes and cutting at the last slash then gives "foo.zip".
        Dim st As Integer = result.IndexOf(test) + test.Length
        Dim ln As Integer = result.IndexOf(vbCrLf, st) - st

        ' An empty header value gives "".
        If ln < 1 Then
            Return ""
        End If

        Dim lp As String = result.Substring(st, ln).Replace(ChrW(34), "")

        If lp.LastIndexOf("/"c) > -1 Then
            Return lp.Substring(lp.LastIndexOf("/"c) + 1)
        Else
            Return lp
        End If
    End Function

    ''' <summary>
    ''' Checks, ignoring case, whether p has one of the five supported extensions.
    ''' </summary>
    Private Function IsValidFile(ByVal p As String) As Boolean
        Select Case System.IO.Path.GetExtension(p).ToLower
            Case ZIP, RAR, PACKAGE, SIMS2PACK, SIMS2SKIN
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Collects supported files under p, grouped by type in the order zip, rar, package, sims2pack,
    ''' sims2skin. The String array is returned as a late-bound Object.
    ''' </summary>
    Private Function GetSubFiles(ByVal p As String, ByVal searchOption As System.IO.SearchOption)
        Dim zips() As String = System.IO.Directory.GetFiles(p, "*?.zip", searchOption)
        Dim rars() As String = System.IO.Directory.GetFiles(p, "*?.rar", searchOption)
        Dim pkgs() As String = System.IO.Directory.GetFiles(p, "*.package", searchOption)
        Dim s2ps() As String = System.IO.Directory.GetFiles(p, "*.sims2pack", searchOption)
        Dim s2ks() As String = System.IO.Directory.GetFiles(p, "*.sims2skin", searchOption)

        ' The upper bound is the total minus one, so an empty folder yields a zero-length array.
        Dim allFiles(zips.Length + rars.Length + pkgs.Length + s2ps.Length + s2ks.Length - 1) As String
        zips.CopyTo(allFiles, 0)
        rars.CopyTo(allFiles, zips.Length)
        pkgs.CopyTo(allFiles, zips.Length + rars.Length)
        s2ps.CopyTo(allFiles, zips.Length + rars.Length + pkgs.Length)
        s2ks.CopyTo(allFiles, zips.Length + rars.Length + pkgs.Length + s2ps.Length)

        Return allFiles

    End Function

    ''' <summary>
    ''' Drains fQueue on the form's thread, dispatching each file by extension. Archives are
    ''' extracted, packages are copied into the download folder, and .sims2pack and .sims2skin files
    ''' are handled as originals, then opened. Progress, cancellation, elapsed time and per-type
    ''' counts are tracked, and a summary is logged at the end.
    ''' </summary>
    Private Sub ProcessFiles()
        If fQueue.Count = 0 Then
            Exit Sub
        End If

        Dim dur As String
        Dim ticks As Long

        Dim st = Now

        ' File time and DateTime ticks both count 100-nanosecond units, so the difference below
        ' converts directly into a DateTime.
        ticks = st.ToFileTime

        Dim f As String
        ProcessingFiles = True
        counts = New FileCount

        lnkCancel.Visible = True

        LogWindow.AddItem(String.Format("Processing {0} items...", fQueue.Count.ToString), frmLog.ItemIcon.Information)
        pb.Maximum = fQueue.Count

        ' The loop relies on the non-empty check at the top. It keeps running while drops made
        ' during the batch add items.
        Do
            f = fQueue.Dequeue

            ' On cancel, the file just dequeued is left unprocessed, and the rest of the queue is
            ' cleared after the summary.
            If cancel Then
                Exit Do
            End If

            HandleFile = False

            Select Case System.IO.Path.GetExtension(f).ToLower
                Case ZIP, RAR
                    ProcessArchive(f, LogWindow.ParentNodeCollection)
                Case PACKAGE
                    CopyFile(f)
                Case SIMS2PACK, SIMS2SKIN
                    ' The original is handled first, and the returned path (the original, its copy
                    ' or a temp copy) is what gets opened; RunFile ignores "", which means the
                    ' file was missing.
                    RunFile(HandleOriginal(f))
                Case Else
                    LogWindow.AddItem(String.Format("Invalid File {0}{1}{0}!", ChrW(34), f), frmLog.ItemIcon.Warning)
            End Select

            ' Only archives that yielded supported entries, and copied packages, set HandleFile;
            ' their originals are then moved, copied or deleted according to the settings.
            If HandleFile Then
                HandleOriginal(f)
            End If

            pb.Value += 1

        Loop Until fQueue.Count = 0

        st = Now
        ' The elapsed ticks become a DateTime on the first day, so the time-of-day format reads as
        ' the duration: 90.5 seconds gives "00:01:30.50". Durations of a day or more wrap around.
        dur = (New DateTime(st.ToFileTime - ticks)).ToString("HH:mm:ss.ff")

        Dim rtn As TreeNode

        rtn = LogWindow.AddItem(String.Format("Operation {1} in {2}, Extracted {0} items.", counts.Total.ToString, IIf(cancel, "Cancelled", "Complete"), dur), IIf(cancel, frmLog.ItemIcon.Warning, frmLog.ItemIcon.Information))
        LogWindow.AddItem(rtn, String.Format("{0} Package Files", counts.PackageCount.ToString), frmLog.ItemIcon.Information)
        LogWindow.AddItem(rtn, String.Format("{0} Sims2Pack Files", counts.Sims2PackCount.ToString), frmLog.ItemIcon.Information)

        ProcessingFiles = False
        ' Resets the overwrite dialog's Remember choice so that the next batch asks again.
        frmOverwrite.Remember = False
        If cancel Then fQueue.Clear()
        cancel = False
        lnkCancel.Visible = False
        pb.Value = 0
        ' A Maximum of 0 also tells ProcessDragDrop that no batch is in progress.
        pb.Maximum = 0

        If Not tada Is Nothing And mnuPlaySounds.Checked Then
            tada.Play()
        End If

    End Sub

    ''' <summary>
    ''' BeginInvoke queues the processing on the form's thread. The drop, or a watcher callback that
    ''' reuses this handler, therefore returns before the long-running work starts.
    ''' </summary>
    Private Sub Panel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragDrop
        Me.BeginInvoke(New ProcessDragDropDelegate(AddressOf ProcessDragDrop), sender, e)
    End Sub

#Region "FileHandling"

    ''' <summary>
    ''' Counts the package and copies it into the download folder under a name from GetNewPath,
    ''' which may prompt about an existing file. Then flags the original for handling.
    ''' </summary>
    Private Sub CopyFile(ByVal f As String)
        If System.IO.Path.GetExtension(f).ToLower = PACKAGE Then
            counts.PackageCount += 1
        End If

        LogWindow.AddItem(String.Format("Copying File {0}{1}{0}...", ChrW(34), f), frmLog.ItemIcon.Information)

        If System.IO.File.Exists(f) Then
            System.IO.File.Copy(f, GetNewPath(System.IO.Path.Combine(Settings.DownloadDirectory, System.IO.Path.GetFileName(f))), True)
        End If
        ' Set even when f no longer exists; HandleOriginal then returns early for the missing
        ' file.
        HandleFile = True
    End Sub

#End Region

    ''' <summary>
    ''' Writes the startup banner: date and time, the download folder, the original-file setting and
    ''' the watched folder.
    ''' </summary>
    Public Sub SetupLogWindow()
        With LogWindow
            .AddItem(Now.ToLongDateString & " " & Now.ToLongTimeString, frmLog.ItemIcon.Information)
        End With
        LogWindow.AddItem(Text & " Started!", frmLog.ItemIcon.Information)
        LogWindow.AddItem("Downloads Directory: " + Settings.DownloadDirectory, frmLog.ItemIcon.Information)
        LogWindow.AddItem("Originals will be " + GetOriginalHandlingDesc(Settings.OriginalHandling), frmLog.ItemIcon.Information)
        LogWindow.AddItem(String.Format("Monitor Directory: {0}", IIf(Not Settings.MonitorDirectory = "" And mnuEnableMonitoringDir.Checked, Settings.MonitorDirectory, "Disabled")), frmLog.ItemIcon.Information)
    End Sub

    ''' <summary>
    ''' Counts .sims2pack and .sims2skin files and opens them. An empty string means HandleOriginal
    ''' found no file, so nothing is done.
    ''' </summary>
    Private Sub RunFile(ByVal f As String)
        If f = "" Then Exit Sub

        If System.IO.Path.GetExtension(f).ToLower = SIMS2PACK Or System.IO.Path.GetExtension(f).ToLower = SIMS2SKIN Then
            counts.Sims2PackCount += 1
        End If

        LogWindow.AddItem(String.Format("Opening File {0}{1}{0}...", ChrW(34), f), frmLog.ItemIcon.Information)
        Run(f)
    End Sub

    ''' <summary>
    ''' Opens the file with its associated program. If Windows reports no association, the user can
    ''' have the file moved to a folder instead. That folder is kept for later calls while the
    ''' dialog's Remember option is set.
    ''' </summary>
    Private Sub Run(ByVal p As String)
        Try
            Dim psi As New ProcessStartInfo(p)
            Process.Start(psi)
        Catch ex As System.ComponentModel.Win32Exception
            ' Reuses the previous dialog result in the same way as GetOverwrite.
            Dim res As DialogResult = frmNoAssoc.DialogResult
            frmNoAssoc.FileName = p

            If Not frmNoAssoc.Remember And Not frmNoAssoc.Visible Then
                res = frmNoAssoc.ShowDialog(Me)
            End If

            If res = DialogResult.Yes Or res = DialogResult.OK Then
                ' Static, so the chosen folder survives between calls.
                Static moveDir As String = ""

                ' Asks for a folder the first time, and again on every call unless Remember is
                ' set. Cancelling the browser keeps any earlier folder.
                If moveDir = "" Or Not frmNoAssoc.Remember Then
                    Dim fbd As New FolderBrowserDialog
                    If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        moveDir = fbd.SelectedPath
                    End If
                End If

                If moveDir <> "" Then
                    ' Moves the file into the chosen folder under the same name.
                    IO.File.Move(p, IO.Path.Combine(moveDir, IO.Path.GetFileName(p)))
                End If
            End If
        End Try
    End Sub

#Region "Utility Methods"
    ''' <summary>
    ''' Saves the new download folder immediately; LoadSettings re-checks the monitor folder against
    ''' it only on the next start.
    ''' </summary>
    Private Sub ChangeDownloadDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeDownloadDirectoryToolStripMenuItem.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "Select your Downloads directory."
        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Settings.DownloadDirectory = fbd.SelectedPath
            LogWindow.AddItem("Downloads Directory: " + Settings.DownloadDirectory, frmLog.ItemIcon.Information)
            Settings.Save(SettingsFile)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the log window docked under the form while the form moves or resizes. It is skipped
    ''' until LoadSettings has created the log window.
    ''' </summary>
    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move, Me.Resize
        If LogWindow Is Nothing Then Exit Sub

        LogWindow.SetBounds(Location.X, Location.Y + Height, Width, 0, BoundsSpecified.All Xor BoundsSpecified.Height)
    End Sub

    ''' <summary>
    ''' Returns the ending of the "Originals will be ..." log line. An unknown value gives Nothing,
    ''' which leaves that line with only its prefix.
    ''' </summary>
    Private Function GetOriginalHandlingDesc(ByVal oh As OriginalHandling) As String
        Select Case oh
            Case OriginalHandling.Copy
                Return "copied to " & ChrW(34) & Settings.HandlingDirectory & ChrW(34)
            Case OriginalHandling.Leave
                Return "left in its current location"
            Case OriginalHandling.Move
                Return "moved to " & ChrW(34) & Settings.HandlingDirectory & ChrW(34)
            Case OriginalHandling.PermanantlyDelete
                Return "deleted permanantly"
            Case OriginalHandling.SendToRecycleBin
                Return "sent to the Recycle Bin"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Edits the original-file setting in a dialog that copies the form's TopMost state. The
    ''' current setting is logged whether or not the dialog was confirmed.
    ''' </summary>
    Private Sub mnuOriginalFileHandling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOriginalFileHandling.Click
        Dim frmHandling As New frmOrigHandling()
        frmHandling.oh = Settings.OriginalHandling
        frmHandling.HandlingDirectory = Settings.HandlingDirectory
        frmHandling.TopMost = Me.TopMost
        If frmHandling.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Settings.OriginalHandling = frmHandling.oh
            Settings.HandlingDirectory = frmHandling.TextBox1.Text
            Settings.Save(SettingsFile)
        End If

        LogWindow.AddItem("Originals will be " + GetOriginalHandlingDesc(Settings.OriginalHandling), frmLog.ItemIcon.Information)
    End Sub

    ''' <summary>
    ''' Applies the original-file setting to p and returns the path to use afterwards: p for Leave,
    ''' the copy in the handling folder for Copy or Move, or a temp copy for the delete options.
    ''' Returns "" if p is missing, and p itself if any step throws.
    ''' </summary>
    Private Function HandleOriginal(ByVal p As String) As String
        If (Settings.OriginalHandling = OriginalHandling.Copy Or Settings.OriginalHandling = OriginalHandling.Move) And Settings.HandlingDirectory.Trim = "" Then
            Settings.OriginalHandling = OriginalHandling.Leave
        End If

        ' The handling folder is created on demand whenever one is set, even if the current
        ' setting does not use it.
        If Not Settings.HandlingDirectory.Trim = "" And Not IO.Directory.Exists(Settings.HandlingDirectory) Then
            IO.Directory.CreateDirectory(Settings.HandlingDirectory)
        End If

        If Not System.IO.File.Exists(p) Then
            Return ""
        End If

        Try
            Dim np As String = ""
            Select Case Settings.OriginalHandling
                Case OriginalHandling.Leave
                    Return p
                Case OriginalHandling.Move, OriginalHandling.Copy
                    np = IO.Path.Combine(Settings.HandlingDirectory, System.IO.Path.GetFileName(p))
                ' The delete options still copy the file to temp first, so the caller has a file
                ' to open after the original is gone. For example, deleting "C:\In\x.sims2pack"
                ' leaves a temp copy named "x.sims2pack", whose path is returned.
                Case OriginalHandling.PermanantlyDelete, OriginalHandling.SendToRecycleBin
                    np = IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(p))
            End Select

            ' The copy replaces any file of the same name already in the target folder.
            System.IO.File.Copy(p, np, True)

            ' Copy keeps the original; Move and permanent delete remove it. The Recycle Bin option
            ' goes through the shell and shows only error dialogs.
            Select Case Settings.OriginalHandling
                Case OriginalHandling.PermanantlyDelete, OriginalHandling.Move
                    If IO.File.Exists(p) Then
                        IO.File.Delete(p)
                    End If
                Case OriginalHandling.SendToRecycleBin
                    My.Computer.FileSystem.DeleteFile(p, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End Select

            Return np

        Catch ex As Exception
            ' On failure the original path is returned, so RunFile still opens the original.
            Return p
        End Try
    End Function

    ''' <summary>
    ''' Shows or hides the log window and saves the choice. The Nothing check covers the case where
    ''' this fires before the log window exists.
    ''' </summary>
    Private Sub mnuShowLogWindow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowLogWindow.CheckedChanged
        If Not LogWindow Is Nothing Then
            LogWindow.DontMoveParent = True
            If mnuShowLogWindow.Checked And Not LogWindow.Visible Then
                ' Positions the log window under the form before it appears.
                frmMain_Move(sender, e)
                LogWindow.Show(Me)
            Else
                LogWindow.Hide()
            End If
        End If

        Settings.ShowLogWindow = mnuShowLogWindow.Checked
        Settings.Save(SettingsFile)
    End Sub

    ''' <summary>
    ''' ProcessFiles and ProcessArchive see the flag only at their next check, so the current file
    ''' or entry finishes first.
    ''' </summary>
    Private Sub lnkCancel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCancel.LinkClicked
        cancel = True
    End Sub

    ''' <summary>
    ''' Applies and saves the always-on-top choice. LoadSettings triggers this handler when the
    ''' restored value differs from the menu's current state.
    ''' </summary>
    Private Sub mnuAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlwaysOnTop.CheckedChanged
        Me.TopMost = mnuAlwaysOnTop.Checked

        Settings.AlwaysOnTop = Me.TopMost
        Settings.Save(SettingsFile)
    End Sub

    ''' <summary>
    ''' Opens the radio button's context menu at the pointer on any mouse-button release, unless the
    ''' menu is already open.
    ''' </summary>
    Private Sub RadioButton1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RadioButton1.MouseUp
        If RadioButton1.ContextMenuStrip.Visible Then Exit Sub

        RadioButton1.ContextMenuStrip.Show(RadioButton1, New Point(e.X, e.Y))
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub mnuPlaySounds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlaySounds.Click
        Settings.PlaySounds = mnuPlaySounds.Checked
        Settings.Save(SettingsFile)
    End Sub

    ''' <summary>
    ''' Pauses the watcher while the folder dialog is open. A valid choice, meaning one that differs
    ''' (ignoring case) from the download and handling folders, becomes the watched folder and is
    ''' saved. Otherwise the previous watcher state is restored.
    ''' </summary>
    Private Sub ChangeMonitoringDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeMonitoringDirectoryToolStripMenuItem.Click
        Dim fbd As New FolderBrowserDialog
        Dim dv As Boolean = fsw.EnableRaisingEvents

        fsw.EnableRaisingEvents = False

        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            If fbd.SelectedPath.ToLower <> Settings.DownloadDirectory.ToLower And fbd.SelectedPath.ToLower <> Settings.HandlingDirectory.ToLower Then
                Settings.MonitorDirectory = fbd.SelectedPath
                fsw.Path = Settings.MonitorDirectory
                fsw.EnableRaisingEvents = True

                LogWindow.AddItem(String.Format("Monitor Directory: {0}", IIf(mnuEnableMonitoringDir.Checked, Settings.MonitorDirectory, "Disabled")), frmLog.ItemIcon.Information)

                Settings.Save(SettingsFile)
                Exit Sub
            Else
                MessageBox.Show("The Monitor Directory cannot be the same as the Download Directory or Handling Directory.", "Invalid Path", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        End If

        fsw.EnableRaisingEvents = dv
    End Sub

    ''' <summary>
    ''' Reuses the drop path: a new file with a supported extension and non-zero length is wrapped
    ''' in a synthetic FileDrop event. Files that are still empty when the event arrives are
    ''' ignored.
    ''' </summary>
    Private Sub fsw_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fsw.Created
        Select Case System.IO.Path.GetExtension(e.FullPath).ToLower
            Case SIMS2PACK, SIMS2SKIN, PACKAGE, ZIP, RAR
                If IO.File.Exists(e.FullPath) Then
                    Dim fi As New IO.FileInfo(e.FullPath)
                    If fi.Length > 0 Then
                        Dim sfn As String() = {e.FullPath}
                        Dim dob As New DataObject("FileDrop", sfn)
                        Dim dea As New DragEventArgs(dob, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                        Panel1_DragDrop(sender, dea)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Watching turns on only if the watcher's folder exists. The log reports the folder when
    ''' watching starts and "Disabled" when the item is unchecked.
    ''' </summary>
    Private Sub mnuEnableMonitoringDir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnableMonitoringDir.CheckedChanged
        fsw.EnableRaisingEvents = IO.Directory.Exists(fsw.Path) And mnuEnableMonitoringDir.Checked
        If fsw.EnableRaisingEvents Then
            LogWindow.AddItem("Monitor Directory: " + Settings.MonitorDirectory, frmLog.ItemIcon.Information)
        End If

        If Not mnuEnableMonitoringDir.Checked Then
            LogWindow.AddItem("Monitor Directory: Disabled", frmLog.ItemIcon.Information)
        End If

        Settings.EnableMonitorDirectory = mnuEnableMonitoringDir.Checked
        Settings.Save(SettingsFile)
    End Sub

#End Region

    ''' <summary>
    ''' Returns ifNothingValue when value is Nothing, otherwise value; both are late-bound as
    ''' Object.
    ''' </summary>
    Private Function GetValue(ByVal value, ByVal ifNothingValue)
        If value Is Nothing Then
            Return ifNothingValue
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Runs when a WebClient download ends. On success, the bytes are saved in the temp folder
    ''' under the node's Tag name and fed back through ProcessDragDrop as a file drop. On error or
    ''' cancel, the node shows the reason. In every case the client is then removed from
    ''' wcCollection and disposed.
    ''' </summary>
    Private Sub wc_DownloadDataCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)
        Dim tn As TreeNode = e.UserState

        If Not e.Cancelled And e.Error Is Nothing Then
            Dim fn As String = IO.Path.Combine(IO.Path.GetTempPath, tn.Tag)

            Using fs As New IO.FileStream(fn, IO.FileMode.Create)
                fs.Write(e.Result, 0, e.Result.Length)
            End Using

            ' Keeps the node's first word and replaces the progress text with a completion note.
            tn.Text = tn.Text.Substring(0, tn.Text.IndexOf(" "c) + 1) & _
                            String.Format("Download Complete ({0})", tn.Tag)
            ProcessDragDrop(sender, New DragEventArgs(New DataObject("FileDrop", {fn}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ElseIf Not e.Cancelled Then
            tn.Text = tn.Text.Substring(0, tn.Text.IndexOf(" "c) + 1) & e.Error.Message & ": " & tn.Tag
        Else
            tn.Text = tn.Text.Substring(0, tn.Text.IndexOf(" "c) + 1) & _
                            String.Format("Download Cancelled ({0})", tn.Tag)
        End If

        ' Collection indexes are 1-based. The loop exits right after removing the matching client,
        ' so it never walks past the reduced count.
        For ocn = 1 To wcCollection.Count
            If sender.Equals(wcCollection(ocn)) Then
                wcCollection.Remove(ocn)
                CType(sender, Net.WebClient).Dispose()
                sender = Nothing
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the node text as its first word, the percentage, and the original text from
    ''' "Downloading" onward, so each update replaces the previous percentage. For example, 512 of
    ''' 2048 bytes shows "25.00% ".
    ''' </summary>
    Private Sub wc_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Dim tn As TreeNode = e.UserState
        tn.Text = String.Format("{0}{1}", _
        tn.Text.Substring(0, tn.Text.IndexOf(" "c) + 1), _
        ((e.BytesReceived / e.TotalBytesToReceive).ToString("##0.00% ") & _
        tn.Text.Substring(tn.Text.IndexOf("Downloading"))))
    End Sub

    ''' <summary>
    ''' Prompts for a URL, with URL autocompletion, and downloads it.
    ''' </summary>
    Private Sub DownloadFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadFileToolStripMenuItem.Click
        Dim f As New frmPrompt("Enter URL", "Enter the URL for the file you want to download", AutoCompleteMode.Suggest, AutoCompleteSource.AllUrl, False, frmPrompt.BrowseSourceList.FileSystem)
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DownloadFile(f.InputText)
        End If
    End Sub

    ''' <summary>
    ''' The settings file sits beside the executable and is named after the Windows user name: the
    ''' name's ASCII bytes, Base64-encoded with the "=" padding removed, plus ".xml". Each user on
    ''' the machine therefore gets a separate file.
    ''' </summary>
    Public Shared Function SettingsFile() As String
        Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(Environment.UserName)).Replace("=", "") & ".xml")
    End Function

    Private Sub StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
        If e.CommandLine.Count > 0 Then
            For Each fn In e.CommandLine
                If fn.StartsWith("mts2://") Then
                    Dim url As String = Url1
                    Dim fid As String = fn.Substring(7).Split("/"c)(0)

                    If GetRemoteFilename(url & fid) = "" Then
                        url = Url2
                    End If

                    DownloadFile(url & fid)
                End If
            Next
        End If
    End Sub
End Class
