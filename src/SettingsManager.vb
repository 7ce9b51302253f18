' Holds the program's user settings in one ProgramSettings object and moves it to and from an XML
' file with XmlSerializer. Callers either load an existing file through the filename constructor
' or start from defaults through the parameterless one. The properties then read and write
' straight through to that shared Settings instance, and Save writes its current state back out.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Drawing

Public Class SettingsManager
#Region "Settings declarations"
    ''' <summary>
    ''' Public, so callers can also change fields directly; both constructors assign it, and Save
    ''' writes whatever it holds.
    ''' </summary>
    Public Settings As ProgramSettings

    ''' <summary>
    ''' XmlSerializer needs public fields and a parameterless constructor here. Field names become
    ''' XML element names, so renaming one means older files no longer fill that field.
    ''' </summary>
    Public Class ProgramSettings
        ''' <summary>
        ''' The serializer runs this initializer before reading, so a file without this element
        ''' leaves "" rather than Nothing.
        ''' </summary>
        Public DownloadDirectory As String = ""
        Public OriginalHandling As frmMain.OriginalHandling
        Public HandlingDirectory As String = ""
        Public AlwaysOnTop As Boolean
        Public ShowLogWindow As Boolean
        Public Location As Point
        Public PlaySounds As Boolean
        Public MonitorDirectory As String = ""
        Public EnableMonitorDirectory As Boolean
    End Class
#End Region


    Public Sub New(ByVal filename As String)
        ' FileMode.Open throws if the file is absent. That error, or a malformed-XML error from
        ' Deserialize, propagates out of this constructor.
        Using fs As New FileStream(filename, FileMode.Open)
            Dim x As New XmlSerializer(GetType(ProgramSettings))
            Settings = DirectCast(x.Deserialize(fs), ProgramSettings)
        End Using
    End Sub

    ''' <summary>
    ''' Defaults: strings empty, booleans False, Location at 0,0, OriginalHandling the enum's zero
    ''' value.
    ''' </summary>
    Public Sub New()
        Settings = New ProgramSettings

    End Sub

    Public Sub Save(ByVal filename As String)
        Dim x As New XmlSerializer(GetType(ProgramSettings))
        ' FileMode.Create replaces any existing file; closing the StreamWriter also flushes and
        ' closes this stream.
        Dim fs As New FileStream(filename, FileMode.Create)
        Dim sw As New StreamWriter(fs)
        x.Serialize(sw, Settings)
        sw.Close()
    End Sub
#Region "Properties"

    Public Property EnableMonitorDirectory() As Boolean
        Get
            EnableMonitorDirectory = Settings.EnableMonitorDirectory
        End Get
        Set(ByVal value As Boolean)
            Settings.EnableMonitorDirectory = value
        End Set
    End Property

    Public Property MonitorDirectory() As String
        Get
            MonitorDirectory = Settings.MonitorDirectory
        End Get
        Set(ByVal value As String)
            Settings.MonitorDirectory = value
        End Set
    End Property

    Public Property PlaySounds() As Boolean
        Get
            PlaySounds = Settings.PlaySounds
        End Get
        Set(ByVal value As Boolean)
            Settings.PlaySounds = value
        End Set
    End Property

    ''' <summary>
    ''' Point is a structure, so the getter returns a copy; to change the stored location, assign a
    ''' whole new Point.
    ''' </summary>
    Public Property Location() As Point
        Get
            Return Settings.Location
        End Get
        Set(ByVal value As Point)
            Settings.Location = value
        End Set
    End Property

    Public Property ShowLogWindow() As Boolean
        Get
            ShowLogWindow = Settings.ShowLogWindow
        End Get
        Set(ByVal value As Boolean)
            Settings.ShowLogWindow = value
        End Set
    End Property

    Public Property AlwaysOnTop() As Boolean
        Get
            AlwaysOnTop = Settings.AlwaysOnTop
        End Get
        Set(ByVal value As Boolean)
            Settings.AlwaysOnTop = value
        End Set
    End Property

    Public Property HandlingDirectory() As String
        Get
            HandlingDirectory = Settings.HandlingDirectory
        End Get
        Set(ByVal value As String)
            Settings.HandlingDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes this enum by member name, so renaming a member breaks reading files
    ''' saved earlier.
    ''' </summary>
    Public Property OriginalHandling() As frmMain.OriginalHandling
        Get
            OriginalHandling = Settings.OriginalHandling
        End Get
        Set(ByVal value As frmMain.OriginalHandling)
            Settings.OriginalHandling = value
        End Set
    End Property

    Public Property DownloadDirectory() As String
        Get
            DownloadDirectory = Settings.DownloadDirectory
        End Get
        Set(ByVal value As String)
            Settings.DownloadDirectory = value
        End Set
    End Property

#End Region
End Class
