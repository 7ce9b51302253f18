''' <summary>
''' Generic input dialog showing a title, a prompt and one text box, with optional autocomplete and
''' an optional Browse button that fills the box from a folder or file picker. The constructor
''' configures the controls and stores the browse mode, which the Browse handler reads later.
''' Callers show it, check DialogResult from OK or Cancel, then read InputText.
''' </summary>
Public Class frmPrompt
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByVal Title As String, ByVal Prompt As String, Optional ByVal AutoCompleteMode As AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None, Optional ByVal AutoCompleteSource As AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None, Optional ByVal ShowBrowseButton As Boolean = False, Optional ByVal BrowseSource As BrowseSourceList = BrowseSourceList.FileSystem)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Title
        Me.Label1.Text = Prompt
        Me.TextBox1.AutoCompleteMode = AutoCompleteMode
        Me.TextBox1.AutoCompleteSource = AutoCompleteSource
        ' The text box is 30 pixels narrower while the Browse button is visible.
        If ShowBrowseButton Then
            Me.btnBrowse.Show()
            Me.TextBox1.Width = 302
        Else
            Me.btnBrowse.Hide()
            Me.TextBox1.Width = 332
        End If
        Me.BrowseSource = BrowseSource
    End Sub

    Public Property InputText As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            Me.TextBox1.Text = value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        ' The text is replaced only when the picker returns OK, so cancelling keeps the current
        ' input.
        Select Case BrowseSource
            Case BrowseSourceList.Directories

                Dim browser As New FolderBrowserDialog

                If browser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.TextBox1.Text = browser.SelectedPath
                End If

            Case BrowseSourceList.FileSystem

                Dim browser As New OpenFileDialog

                If browser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.TextBox1.Text = browser.FileName
                End If


        End Select
    End Sub

    ''' <summary>
    ''' Set only by the constructor; it defaults to FileSystem, which opens a file picker.
    ''' </summary>
    Private BrowseSource As BrowseSourceList
    Public Enum BrowseSourceList
        FileSystem
        Directories
    End Enum
End Class
