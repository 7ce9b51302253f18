Public Class frmNoFileAssoc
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
            f = value
            Label1.Text = String.Format("No program is associated with the file {0}{1}{0}.  Do you want to move it to another folder?", """"c, IO.Path.GetFileName(f))
        End Set
    End Property

    Private f As String

End Class
