''' <summary>
''' Asks the user to confirm overwriting an existing file. The caller sets FileName, shows the form,
''' then reads DialogResult (OK or Cancel from the two buttons) and Remember, which mirrors the
''' checkbox.
''' </summary>
Public Class frmOverwritePrompt
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Property Remember As Boolean
        Get
            Return CheckBox1.Checked
        End Get
        Set(value As Boolean)
            CheckBox1.Checked = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return f
        End Get
        Set(value As String)
            ' Only the last path segment is kept, so setting "C:\data\out.txt" stores and shows
            ' out.txt, and the getter returns that short name.
            f = IO.Path.GetFileName(value)
            Label1.Text = String.Format("The file {0}{1}{0} already exists.  Do you want to overwrite it?", """"c, f)
        End Set
    End Property

    Private f As String

End Class
