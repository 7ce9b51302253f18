Public Class frmLog
    ''' <summary>
    ''' Each value is the line's image index in ImageList1.
    ''' </summary>
    Public Enum ItemIcon
        Information = 0
        Warning = 1
        ErrorIcon = 2
    End Enum

    ''' <summary>
    ''' Set by the main window before it places, shows or hides this window, so that the move
    ''' this causes does not move the main window in turn; cleared once the window is shown or
    ''' hidden.
    ''' </summary>
    Public DontMoveParent As Boolean

    Private main As frmMain

    Public Sub New(ByVal main As frmMain)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.main = main
        ImageList1.Images.Add(SystemIcons.Information)
        ImageList1.Images.Add(SystemIcons.Warning)
        ImageList1.Images.Add(SystemIcons.Error)
    End Sub

    Public ReadOnly Property ParentNodeCollection() As TreeNodeCollection
        Get
            Return TreeView1.Nodes
        End Get
    End Property

    Public Function AddItem(ByVal text As String, ByVal icon As ItemIcon) As TreeNode
        Return AddItem(TreeView1.Nodes, text, icon)
    End Function

    Public Function AddItem(ByVal parent As TreeNode, ByVal text As String, ByVal icon As ItemIcon) As TreeNode
        Return AddItem(parent.Nodes, text, icon)
    End Function

    Public Function AddItem(ByVal nodes As TreeNodeCollection, ByVal text As String, ByVal icon As ItemIcon) As TreeNode
        Dim tn As TreeNode = nodes.Add(Now.ToString("HH:mm:ss") & " " & text)
        tn.ImageIndex = icon
        tn.SelectedImageIndex = icon
        tn.EnsureVisible()
        ' A run goes on between lines: the window handles its clicks and drops meanwhile.
        Application.DoEvents()
        Return tn
    End Function

    ''' <summary>
    ''' Keeps the main window just above this one when the user moves it.
    ''' </summary>
    Private Sub frmLog_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        If DontMoveParent Or Not Visible Then Exit Sub

        main.Location = New Point(Left, Top - main.Height)
    End Sub

    Private Sub frmLog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        DontMoveParent = False
    End Sub

    ''' <summary>
    ''' Closing by the user only hides the window, which the main window keeps using, and unchecks
    ''' its Show Log Window item.
    ''' </summary>
    Private Sub frmLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            main.mnuShowLogWindow.Checked = False
        End If
    End Sub
End Class
