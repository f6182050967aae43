Partial Public Class ELRALIXLogTreeView
    Inherits System.Windows.Forms.TreeView

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ELRALIXLogTreeView
        '
        Me.ResumeLayout(False)

    End Sub
End Class
