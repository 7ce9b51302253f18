' Stand-in for one member of Mono's Microsoft.VisualBasic runtime, which on Linux fails to send a
' file to the Recycle Bin: My.Computer.FileSystem.DeleteFile(file, UIOption, RecycleOption) with
' SendToRecycleBin moves the file into the freedesktop trash ($XDG_DATA_HOME/Trash, by default
' ~/.local/share/Trash) instead. Every other call goes to the runtime's own FileSystem.

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem() As RecycleBinFileSystem
            Get
                Return New RecycleBinFileSystem(MyBase.FileSystem)
            End Get
        End Property
    End Class

    Friend Class RecycleBinFileSystem
        Private ReadOnly real As Microsoft.VisualBasic.MyServices.FileSystemProxy

        Public Sub New(ByVal real As Microsoft.VisualBasic.MyServices.FileSystemProxy)
            Me.real = real
        End Sub

        Public ReadOnly Property SpecialDirectories() As Microsoft.VisualBasic.MyServices.SpecialDirectoriesProxy
            Get
                Return real.SpecialDirectories
            End Get
        End Property

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As FileIO.UIOption, ByVal recycle As FileIO.RecycleOption)
            If recycle = FileIO.RecycleOption.DeletePermanently Then
                real.DeleteFile(file, showUI, recycle)
                Return
            End If

            Dim dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
            If String.IsNullOrEmpty(dataHome) Then
                dataHome = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local/share")
            End If
            Dim files As String = IO.Path.Combine(dataHome, "Trash/files")
            Dim info As String = IO.Path.Combine(dataHome, "Trash/info")
            IO.Directory.CreateDirectory(files)
            IO.Directory.CreateDirectory(info)

            ' A name already in the trash gets a number, as the trash holds one file a name.
            Dim name As String = IO.Path.GetFileName(file)
            Dim n As Integer = 1
            While IO.File.Exists(IO.Path.Combine(files, name)) Or IO.File.Exists(IO.Path.Combine(info, name & ".trashinfo"))
                n += 1
                name = IO.Path.GetFileNameWithoutExtension(file) & "." & n & IO.Path.GetExtension(file)
            End While

            IO.File.WriteAllText(IO.Path.Combine(info, name & ".trashinfo"), String.Format("[Trash Info]{0}Path={1}{0}DeletionDate={2:yyyy-MM-ddTHH:mm:ss}{0}", vbLf, New Uri(IO.Path.GetFullPath(file)).AbsolutePath, Now))
            IO.File.Move(file, IO.Path.Combine(files, name))
        End Sub
    End Class
End Namespace
