''' <summary>
''' Shows a dialog for how original files are handled and where they go. The oh property maps
''' between the radio buttons and frmMain.OriginalHandling purely by position in Choices, so the
''' button order must follow the enum's values. HandlingDirectory is the text box, which Browse
''' fills from a folder picker. OK and Cancel each set DialogResult before closing.
''' </summary>
Public Class frmOrigHandling
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The choices in the order of frmMain.OriginalHandling's values.
    ''' </summary>
    Private ReadOnly Property Choices() As RadioButton()
        Get
            Return New RadioButton() {rbLeave, rbDelete, rbRecycle, rbMove, rbCopy}
        End Get
    End Property

    Public Property oh() As frmMain.OriginalHandling
        Get
            ' With no button checked, FindIndex gives -1, and that is what is returned.
            Return Array.FindIndex(Choices, Function(rb) rb.Checked)
        End Get
        Set(ByVal value As frmMain.OriginalHandling)
            ' A value outside 0 to 4 throws IndexOutOfRangeException.
            Choices(value).Checked = True
        End Set
    End Property

    Public Property HandlingDirectory() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            Me.TextBox1.Text = value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim browser As New FolderBrowserDialog

        If browser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.TextBox1.Text = browser.SelectedPath
        End If
    End Sub
End Class
