Partial Class GridViewObject
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Graph As System.Windows.Forms.ToolStripButton
    Friend WithEvents Trail As System.Windows.Forms.ToolStripButton
    Friend WithEvents Trace As System.Windows.Forms.ToolStripButton
    Friend WithEvents Convert As System.Windows.Forms.ToolStripButton
    Friend WithEvents RefreshButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents IncMinTextSizeBtn1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DecMinTextSizeBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearAllMarkBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents MarkSelCellsBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ManMarkTraceBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutoMarkTraceBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearTrailBtn As System.Windows.Forms.ToolStripButton

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridViewObject))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.Graph = New System.Windows.Forms.ToolStripButton()
        Me.Trace = New System.Windows.Forms.ToolStripButton()
        Me.Trail = New System.Windows.Forms.ToolStripButton()
        Me.Convert = New System.Windows.Forms.ToolStripButton()
        Me.RefreshButton1 = New System.Windows.Forms.ToolStripButton()
        Me.IncMinTextSizeBtn1 = New System.Windows.Forms.ToolStripButton()
        Me.DecMinTextSizeBtn = New System.Windows.Forms.ToolStripButton()
        Me.ClearAllMarkBtn = New System.Windows.Forms.ToolStripButton()
        Me.MarkSelCellsBtn = New System.Windows.Forms.ToolStripButton()
        Me.ManMarkTraceBtn = New System.Windows.Forms.ToolStripButton()
        Me.AutoMarkTraceBtn = New System.Windows.Forms.ToolStripButton()
        Me.ClearTrailBtn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Graph, Me.Trace, Me.Trail, Me.ClearTrailBtn, Me.Convert, Me.RefreshButton1, Me.IncMinTextSizeBtn1, Me.DecMinTextSizeBtn, Me.ClearAllMarkBtn, Me.MarkSelCellsBtn, Me.ManMarkTraceBtn, Me.AutoMarkTraceBtn})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(307, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'Graph
        '
        Me.Graph.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Graph.Image = My.Resources.Resources.graphhs
        Me.Graph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Graph.Name = "Graph"
        Me.Graph.Size = New System.Drawing.Size(23, 22)
        Me.Graph.Text = "Graph"
        '
        'Trace
        '
        Me.Trace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Trace.Image = CType(resources.GetObject("Trace.Image"), System.Drawing.Image)
        Me.Trace.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Trace.Name = "Trace"
        Me.Trace.Size = New System.Drawing.Size(23, 22)
        Me.Trace.Text = "Trace"
        '
        'Trail
        '
        Me.Trail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Trail.Image = My.Resources.Resources.trail_icon
        Me.Trail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Trail.Name = "Trail"
        Me.Trail.Size = New System.Drawing.Size(23, 22)
        Me.Trail.Text = "Trail"
        '
        'Convert
        '
        Me.Convert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Convert.Image = My.Resources.Resources._112_RefreshArrow_Blue_16x16_72
        Me.Convert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Convert.Name = "Convert"
        Me.Convert.Size = New System.Drawing.Size(23, 22)
        Me.Convert.Text = "Convert"
        '
        'RefreshButton1
        '
        Me.RefreshButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshButton1.Image = My.Resources.Resources.RepeatHS
        Me.RefreshButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton1.Name = "RefreshButton1"
        Me.RefreshButton1.Size = New System.Drawing.Size(23, 22)
        Me.RefreshButton1.Text = "Refresh"
        '
        'IncMinTextSizeBtn1
        '
        Me.IncMinTextSizeBtn1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IncMinTextSizeBtn1.Image = CType(resources.GetObject("IncMinTextSizeBtn1.Image"), System.Drawing.Image)
        Me.IncMinTextSizeBtn1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IncMinTextSizeBtn1.Name = "IncMinTextSizeBtn1"
        Me.IncMinTextSizeBtn1.Size = New System.Drawing.Size(23, 22)
        Me.IncMinTextSizeBtn1.Text = "Increase Minimum Text Size"
        '
        'DecMinTextSizeBtn
        '
        Me.DecMinTextSizeBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DecMinTextSizeBtn.Image = CType(resources.GetObject("DecMinTextSizeBtn.Image"), System.Drawing.Image)
        Me.DecMinTextSizeBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DecMinTextSizeBtn.Name = "DecMinTextSizeBtn"
        Me.DecMinTextSizeBtn.Size = New System.Drawing.Size(23, 22)
        Me.DecMinTextSizeBtn.Text = "Decrease Minimum Text Size"
        '
        'ClearAllMarkBtn
        '
        Me.ClearAllMarkBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearAllMarkBtn.Image = CType(resources.GetObject("ClearAllMarkBtn.Image"), System.Drawing.Image)
        Me.ClearAllMarkBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearAllMarkBtn.Name = "ClearAllMarkBtn"
        Me.ClearAllMarkBtn.Size = New System.Drawing.Size(23, 22)
        Me.ClearAllMarkBtn.Text = "Clear All Marks"
        '
        'MarkSelCellsBtn
        '
        Me.MarkSelCellsBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MarkSelCellsBtn.Image = CType(resources.GetObject("MarkSelCellsBtn.Image"), System.Drawing.Image)
        Me.MarkSelCellsBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MarkSelCellsBtn.Name = "MarkSelCellsBtn"
        Me.MarkSelCellsBtn.Size = New System.Drawing.Size(23, 22)
        Me.MarkSelCellsBtn.Text = "Mark Selected Cells"
        '
        'ManMarkTraceBtn
        '
        Me.ManMarkTraceBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ManMarkTraceBtn.Image = CType(resources.GetObject("ManMarkTraceBtn.Image"), System.Drawing.Image)
        Me.ManMarkTraceBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ManMarkTraceBtn.Name = "ManMarkTraceBtn"
        Me.ManMarkTraceBtn.Size = New System.Drawing.Size(23, 22)
        Me.ManMarkTraceBtn.Text = "Manually Mark Trace"
        '
        'AutoMarkTraceBtn
        '
        Me.AutoMarkTraceBtn.CheckOnClick = True
        Me.AutoMarkTraceBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutoMarkTraceBtn.Image = CType(resources.GetObject("AutoMarkTraceBtn.Image"), System.Drawing.Image)
        Me.AutoMarkTraceBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AutoMarkTraceBtn.Name = "AutoMarkTraceBtn"
        Me.AutoMarkTraceBtn.Size = New System.Drawing.Size(23, 22)
        Me.AutoMarkTraceBtn.Text = "Auto Mark Trace"
        '
        'ClearTrailBtn
        '
        Me.ClearTrailBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearTrailBtn.Image = CType(resources.GetObject("ClearTrailBtn.Image"), System.Drawing.Image)
        Me.ClearTrailBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearTrailBtn.Name = "ClearTrailBtn"
        Me.ClearTrailBtn.Size = New System.Drawing.Size(23, 22)
        Me.ClearTrailBtn.Text = "Clear Trail"
        '
        'GridViewObject
        '
        Me.ClientSize = New System.Drawing.Size(307, 264)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "GridViewObject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
