<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ECUDefinitionSelect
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
        Me.ECUDefSelList = New System.Windows.Forms.ListView()
        Me.ECUType = New System.Windows.Forms.ColumnHeader()
        Me.ECUDefSelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ECUDefSelList
        '
        Me.ECUDefSelList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ECUType})
        Me.ECUDefSelList.Location = New System.Drawing.Point(0, 0)
        Me.ECUDefSelList.Name = "ECUDefSelList"
        Me.ECUDefSelList.Size = New System.Drawing.Size(277, 282)
        Me.ECUDefSelList.TabIndex = 0
        Me.ECUDefSelList.UseCompatibleStateImageBehavior = False
        Me.ECUDefSelList.View = System.Windows.Forms.View.Details
        '
        'ECUType
        '
        Me.ECUType.Tag = ""
        Me.ECUType.Text = "ECU Type"
        Me.ECUType.Width = 272
        '
        'ECUDefSelButton
        '
        Me.ECUDefSelButton.Location = New System.Drawing.Point(0, 288)
        Me.ECUDefSelButton.Name = "ECUDefSelButton"
        Me.ECUDefSelButton.Size = New System.Drawing.Size(75, 23)
        Me.ECUDefSelButton.TabIndex = 1
        Me.ECUDefSelButton.Text = "Select"
        Me.ECUDefSelButton.UseVisualStyleBackColor = True
        '
        'ECUDefinitionSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 311)
        Me.Controls.Add(Me.ECUDefSelButton)
        Me.Controls.Add(Me.ECUDefSelList)
        Me.Name = "ECUDefinitionSelect"
        Me.Text = "ECU Definition Selection"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ECUDefSelList As System.Windows.Forms.ListView
    Friend WithEvents ECUType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ECUDefSelButton As System.Windows.Forms.Button
End Class
