<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESLSSMErrorView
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
        Me.GBCurrentError = New System.Windows.Forms.GroupBox
        Me.lbCurrentCodes = New System.Windows.Forms.ListBox
        Me.GBStoredError = New System.Windows.Forms.GroupBox
        Me.lbStoredCodes = New System.Windows.Forms.ListBox
        Me.pbLoading = New System.Windows.Forms.ProgressBar
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.GBCurrentError.SuspendLayout()
        Me.GBStoredError.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBCurrentError
        '
        Me.GBCurrentError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBCurrentError.Controls.Add(Me.lbCurrentCodes)
        Me.GBCurrentError.Location = New System.Drawing.Point(12, 12)
        Me.GBCurrentError.Name = "GBCurrentError"
        Me.GBCurrentError.Size = New System.Drawing.Size(348, 129)
        Me.GBCurrentError.TabIndex = 0
        Me.GBCurrentError.TabStop = False
        Me.GBCurrentError.Text = "Current Error Codes"
        '
        'lbCurrentCodes
        '
        Me.lbCurrentCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCurrentCodes.FormattingEnabled = True
        Me.lbCurrentCodes.Location = New System.Drawing.Point(6, 15)
        Me.lbCurrentCodes.Name = "lbCurrentCodes"
        Me.lbCurrentCodes.Size = New System.Drawing.Size(336, 108)
        Me.lbCurrentCodes.TabIndex = 0
        '
        'GBStoredError
        '
        Me.GBStoredError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBStoredError.Controls.Add(Me.lbStoredCodes)
        Me.GBStoredError.Location = New System.Drawing.Point(13, 148)
        Me.GBStoredError.Name = "GBStoredError"
        Me.GBStoredError.Size = New System.Drawing.Size(347, 130)
        Me.GBStoredError.TabIndex = 1
        Me.GBStoredError.TabStop = False
        Me.GBStoredError.Text = "Stored Error Codes"
        '
        'lbStoredCodes
        '
        Me.lbStoredCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbStoredCodes.FormattingEnabled = True
        Me.lbStoredCodes.Location = New System.Drawing.Point(6, 16)
        Me.lbStoredCodes.Name = "lbStoredCodes"
        Me.lbStoredCodes.Size = New System.Drawing.Size(335, 108)
        Me.lbStoredCodes.TabIndex = 0
        '
        'pbLoading
        '
        Me.pbLoading.Location = New System.Drawing.Point(13, 313)
        Me.pbLoading.Name = "pbLoading"
        Me.pbLoading.Size = New System.Drawing.Size(347, 23)
        Me.pbLoading.TabIndex = 5
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(13, 284)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(106, 23)
        Me.btnRefresh.TabIndex = 2
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(125, 284)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(121, 23)
        Me.btnClear.TabIndex = 3
        Me.btnClear.Text = "Clear Stored"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(252, 284)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ESLSSMErrorView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(372, 348)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.pbLoading)
        Me.Controls.Add(Me.GBStoredError)
        Me.Controls.Add(Me.GBCurrentError)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(388, 384)
        Me.Name = "ESLSSMErrorView"
        Me.Text = "ESLSSMErrorView"
        Me.GBCurrentError.ResumeLayout(False)
        Me.GBStoredError.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GBCurrentError As System.Windows.Forms.GroupBox
    Friend WithEvents GBStoredError As System.Windows.Forms.GroupBox
    Friend WithEvents lbCurrentCodes As System.Windows.Forms.ListBox
    Friend WithEvents lbStoredCodes As System.Windows.Forms.ListBox
    Friend WithEvents pbLoading As System.Windows.Forms.ProgressBar
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
