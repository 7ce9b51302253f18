''' <summary>
''' The overwrite prompt's layout, asking instead whether to move a file that no program opens.
''' Yes gives OK and No gives Cancel, as there.
''' </summary>
Public Class frmNoFileAssoc
    Public Shadows Property FileName As String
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
