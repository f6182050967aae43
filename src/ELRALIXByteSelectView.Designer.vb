<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ELRALIXByteSelectView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ByteSelDescription = New System.Windows.Forms.Label
        Me.cbParamSel = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'ByteSelDescription
        '
        Me.ByteSelDescription.AutoSize = True
        Me.ByteSelDescription.Location = New System.Drawing.Point(12, 16)
        Me.ByteSelDescription.Name = "ByteSelDescription"
        Me.ByteSelDescription.Size = New System.Drawing.Size(111, 13)
        Me.ByteSelDescription.TabIndex = 0
        Me.ByteSelDescription.Text = "Parameter Description"
        '
        'cbParamSel
        '
        Me.cbParamSel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbParamSel.FormattingEnabled = True
        Me.cbParamSel.Location = New System.Drawing.Point(129, 13)
        Me.cbParamSel.Name = "cbParamSel"
        Me.cbParamSel.Size = New System.Drawing.Size(199, 21)
        Me.cbParamSel.TabIndex = 1
        '
        'ELRALIXByteSelectView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 47)
        Me.Controls.Add(Me.cbParamSel)
        Me.Controls.Add(Me.ByteSelDescription)
        Me.Name = "ELRALIXByteSelectView"
        Me.Text = "ELRALIXByteSelectView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ByteSelDescription As System.Windows.Forms.Label
    Friend WithEvents cbParamSel As System.Windows.Forms.ComboBox
End Class
