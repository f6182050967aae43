Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserObjectSelect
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
        Me.UserObjectListView = New System.Windows.Forms.ListView()
        Me.ParamSelect = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ParamSelectButton = New System.Windows.Forms.Button()
        Me.SelectAllBtn = New System.Windows.Forms.Button()
        Me.ClearAllBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'UserObjectListView
        '
        Me.UserObjectListView.CheckBoxes = True
        Me.UserObjectListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ParamSelect})
        Me.UserObjectListView.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserObjectListView.Location = New System.Drawing.Point(0, 0)
        Me.UserObjectListView.Name = "UserObjectListView"
        Me.UserObjectListView.Size = New System.Drawing.Size(332, 262)
        Me.UserObjectListView.TabIndex = 0
        Me.UserObjectListView.UseCompatibleStateImageBehavior = False
        Me.UserObjectListView.View = System.Windows.Forms.View.Details
        '
        'ParamSelect
        '
        Me.ParamSelect.Text = "Available Parameters"
        Me.ParamSelect.Width = 319
        '
        'ParamSelectButton
        '
        Me.ParamSelectButton.Location = New System.Drawing.Point(12, 311)
        Me.ParamSelectButton.Name = "ParamSelectButton"
        Me.ParamSelectButton.Size = New System.Drawing.Size(132, 23)
        Me.ParamSelectButton.TabIndex = 1
        Me.ParamSelectButton.Text = "Load Parameters"
        Me.ParamSelectButton.UseVisualStyleBackColor = True
        '
        'SelectAllBtn
        '
        Me.SelectAllBtn.Location = New System.Drawing.Point(13, 269)
        Me.SelectAllBtn.Name = "SelectAllBtn"
        Me.SelectAllBtn.Size = New System.Drawing.Size(75, 23)
        Me.SelectAllBtn.TabIndex = 2
        Me.SelectAllBtn.Text = "Select All"
        Me.SelectAllBtn.UseVisualStyleBackColor = True
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.Location = New System.Drawing.Point(95, 269)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearAllBtn.TabIndex = 3
        Me.ClearAllBtn.Text = "Clear All"
        Me.ClearAllBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(245, 310)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 4
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'UserObjectSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 346)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.ClearAllBtn)
        Me.Controls.Add(Me.SelectAllBtn)
        Me.Controls.Add(Me.ParamSelectButton)
        Me.Controls.Add(Me.UserObjectListView)
        Me.Name = "UserObjectSelect"
        Me.Text = "Parameters Available to Load"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UserObjectListView As System.Windows.Forms.ListView
    Friend WithEvents ParamSelect As System.Windows.Forms.ColumnHeader
    Friend WithEvents ParamSelectButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllBtn As System.Windows.Forms.Button
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
End Class
