Imports SharpCompress.Archives
Imports SharpCompress.Archives.Rar
Imports SharpCompress.Readers
Imports ICSharpCode.SharpZipLib.Checksum

''' <summary>
''' A .rar archive, read with SharpCompress. Enumerating it gives its entries as RarEntry.
''' </summary>
Public Class RarFile
    Implements IEnumerable

    Public Class RarEntry
        Friend ReadOnly Entry As RarArchiveEntry

        Friend Sub New(ByVal entry As RarArchiveEntry)
            Me.Entry = entry
        End Sub

        ''' <summary>
        ''' The path inside the archive, folder part included.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return Entry.Key
            End Get
        End Property

        Public ReadOnly Property Crc() As Long
            Get
                Return Entry.Crc
            End Get
        End Property
    End Class

    Private ReadOnly path As String
    Private arc As RarArchive
    ''' <summary>
    ''' The last password given, offered again for the next encrypted entry; Nothing until asked.
    ''' </summary>
    Private password As String = Nothing

    ''' <summary>
    ''' Reads the archive's headers, asking for the password when they are encrypted; throws for a
    ''' file that is not a valid RAR archive, or when no password is given.
    ''' </summary>
    Public Sub New(ByVal path As String)
        Me.path = path
        arc = RarArchive.Open(path)
        Try
            arc.Entries.ToList()
        Catch ex As SharpCompress.Common.CryptographicException
            arc.Dispose()
            If Not AskPassword(Nothing) Then Throw
            arc = RarArchive.Open(path, New ReaderOptions With {.Password = password})
            arc.Entries.ToList()
        End Try
    End Sub

    Private Function AskPassword(ByVal msg As String) As Boolean
        Dim dlg As New pwDlg(IO.Path.GetFileName(path), If(password, ""), msg)
        If dlg.ShowDialog() <> DialogResult.OK Then Return False

        password = dlg.Password
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return arc.Entries.Select(Function(en) New RarEntry(en)).GetEnumerator()
    End Function

    ''' <summary>
    ''' Writes the entry to Path.Combine(folder, entry.Name), making its folders. An encrypted
    ''' entry asks for the password until its data matches its CRC, and fails on Cancel.
    ''' </summary>
    Public Function UnPack(ByVal entry As RarEntry, ByVal folder As String) As Boolean
        Dim target As String = IO.Path.Combine(folder, entry.Name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))

        If Not entry.Entry.IsEncrypted Then
            Return Extract(entry.Entry, target)
        End If

        Dim msg As String = Nothing
        Do
            If password Is Nothing Or msg IsNot Nothing Then
                If Not AskPassword(msg) Then Return False
            End If

            Using locked As RarArchive = RarArchive.Open(path, New ReaderOptions With {.Password = password})
                If Extract(locked.Entries.First(Function(en) en.Key = entry.Name), target) Then Return True
            End Using
            msg = "The password was wrong."
        Loop
    End Function

    ''' <summary>
    ''' SharpCompress writes an encrypted entry's data undecrypted under a wrong password without
    ''' an error, so only the CRC tells.
    ''' </summary>
    Private Function Extract(ByVal entry As RarArchiveEntry, ByVal target As String) As Boolean
        Using fs As New IO.FileStream(target, IO.FileMode.Create)
            entry.WriteTo(fs)
        End Using

        Dim crc As New Crc32
        crc.Update(IO.File.ReadAllBytes(target))
        Return crc.Value = entry.Crc
    End Function

    Public Sub Close()
        arc.Dispose()
    End Sub
End Class
