Partial Class ELRALIX3DView
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ELRALIX3DView
        '
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Name = "ELRALIX3DView"
        Me.ResumeLayout(False)

    End Sub
End Class
