''' <summary>
''' Asks for a password in a modal form, and Password reads and writes the text box directly. OK and
''' Cancel set DialogResult before closing, so a ShowDialog caller can tell them apart. The second
''' constructor shows the filename in quotes, with an optional message line above it.
''' </summary>
Public Class pwDlg
    Public Property Password() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            TextBox1.Text = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Public Sub New()
        InitializeComponent()
        TextBox1.Focus()
    End Sub

    Public Sub New(ByVal filename As String, Optional ByVal defaultPassword As String = "", Optional ByVal msg As String = Nothing)
        InitializeComponent()
        ' Argument {0} is a double-quote character, so "a.txt" becomes: Enter password for
        ' "a.txt".
        Label1.Text = String.Format("Enter password for {0}{1}{0}", """"c, filename)
        ' Nothing skips the prefix, but an empty string still adds a blank first line.
        If msg IsNot Nothing Then Label1.Text = msg & vbNewLine & Label1.Text
        TextBox1.Text = defaultPassword
        TextBox1.Focus()
    End Sub
End Class
