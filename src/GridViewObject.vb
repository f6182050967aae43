' Builds a window that shows the parameters of one UserObject as editable grids, arranged by the
' object's grid type: a map with its two axis grids, a 2-D array with an optional scale grid and
' axis label, a labelled column of grids, or one plain grid. The constructor creates one
' ELRALIXDataGridView per parameter, composes the window title, lays the grids out in a
' TableLayoutPanel and then sizes the window from the first parameter's dimensions. For 2-D arrays
' the table is wrapped in a scrolling OuterPanel. OuterPanel also acts as a flag: it is set only
' for 2-D arrays, and the resize and cell-size handlers do nothing without it. Toolbar handlers
' pass each command to every grid, or to the first grid only for trace marking, and closing the
' window unregisters it from the user object and the tab view data.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel

''' <summary>
''' A form whose Tag and iUserObj both refer to the user object it displays.
''' </summary>
<Serializable()> Public Class GridViewObject
    ''' <summary>
    ''' Holds whichever grid arrangement the constructor chose; for 2-D arrays it ends up inside
    ''' OuterPanel rather than directly on the form.
    ''' </summary>
    Friend WithEvents Tablelayoutpanels As New System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OuterPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Base pixel unit for the table's minimum size in the 2-D array layouts; the constructor may
    ''' lower it to 10 and the size buttons step it by 2.
    ''' </summary>
    Dim MinTableSize As Integer = 15
    ''' <summary>
    ''' Filled only for 2-D arrays with a LogParameter, so Convert_Click toggles units on at most
    ''' one scale grid.
    ''' </summary>
    Dim ELRALIXScaleGridViews As New List(Of ELRALIXScaleGridView)
    ''' <summary>
    ''' One grid per item of the user object's Objects, in the same order; every toolbar handler
    ''' reads this array.
    ''' </summary>
    Dim ELRALIXDataGridViews() As ELRALIXDataGridView
    Dim TitleBarHeight As Single
    Dim ToolStripHeight As Single
    Dim BorderSize As Single

    ''' <summary>
    ''' The user object shown here; the close, graph and size handlers all read from it.
    ''' </summary>
    Private iUserObj As UserObject

    Public Sub New(ByRef UsrObj As UserObject)
        Dim NumOfDGV, IndOfDGV As Integer
        Dim GridType As UserObject.UserObjectType
        ' The constructor uses these locals, not the fields of the same names. The caption height
        ' and frame border come from SystemInformation, the tool strip is taken as 25 pixels, and
        ' all three feed only the final window size.
        Dim TitleBarHeight As Integer = System.Windows.Forms.SystemInformation.CaptionHeight
        Dim ToolStripHeight As Integer = 25
        Dim BorderSize As Single = System.Windows.Forms.SystemInformation.FrameBorderSize.Width

        iUserObj = UsrObj
        ' Layout is chosen from Grid here, while the final window size below is chosen from Type.
        GridType = CType(UsrObj.Grid, UserObject.UserObjectType)
        Dim lParameterX As Parameter
        Dim temp As Parameter
        Dim formTTL As String = ""
        Dim temp2 As String
        Dim index As Integer

        Me.Tag = UsrObj
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.StartPosition = FormStartPosition.Manual
        ' Objects is read from index 1 upward, so the upper bound Count - 1 gives one array slot
        ' per item, with slot n holding item n + 1.
        NumOfDGV = UsrObj.Objects.Count - 1
        ReDim ELRALIXDataGridViews(NumOfDGV)
        ' The first item's SizeX, SizeY and LogParameter drive every size calculation in this form
        ' and in the size buttons.
        lParameterX = CType(UsrObj.Objects.Item(1), Parameter)
        For IndOfDGV = 0 To NumOfDGV
            temp = CType(UsrObj.Objects.Item(IndOfDGV + 1), Parameter)
            ELRALIXDataGridViews(IndOfDGV) = New ELRALIXDataGridView(temp, UsrObj)
            If UsrObj.ReadOnlyObj Then ELRALIXDataGridViews(IndOfDGV).Enabled = False
            ' For every type except maps, each pass writes the same title again: the first
            ' parameter's description for 2-D arrays, otherwise the object's name. Maps take the
            ' name at grid 0 and append axis names from grids 1 and 2.
            If IndOfDGV = 0 Or GridType <> UserObject.UserObjectType.ThreeDMap Then
                If GridType = UserObject.UserObjectType.TwoDArray Then
                    formTTL = lParameterX.Description
                Else
                    formTTL = UsrObj.Name
                End If
            ElseIf IndOfDGV = 1 Then
                ' Text from the last "(" onward is dropped, so a description such as "Speed (rpm)"
                ' adds "Speed " to the title; without a "(" the whole description is used.
                index = temp.Description.LastIndexOf("(")
                If index <> -1 Then
                    temp2 = temp.Description.Remove(index)
                    formTTL = formTTL + "  X: " + temp2
                Else
                    formTTL = formTTL + "  X: " + temp.Description
                End If
            Else
                ' Same trimming as for the X axis, labelled Y.
                index = temp.Description.LastIndexOf("(")
                If index <> -1 Then
                    temp2 = temp.Description.Remove(index)
                    formTTL = formTTL + "  Y: " + temp2
                Else
                    formTTL = formTTL + "  Y: " + temp.Description
                End If
            End If
        Next
        ' The row height used in the final window size comes from the first grid's font.
        Dim TextHeight As Integer = ELRALIXDataGridViews(0).Font.Height

        Dim lx As ELRALIXScaleGridView

        OuterPanel = Nothing

        Me.Text = formTTL
        If GridType = UserObject.UserObjectType.ThreeDMap Then
            ' Each of the three map grids receives the whole array so they can reach one another;
            ' indexing slot 2 needs at least three items in Objects.
            ELRALIXDataGridViews(2).SetFormDGVs(ELRALIXDataGridViews)
            ELRALIXDataGridViews(1).SetFormDGVs(ELRALIXDataGridViews)
            ELRALIXDataGridViews(0).SetFormDGVs(ELRALIXDataGridViews)

            Me.Controls.Add(Tablelayoutpanels)
            Tablelayoutpanels.ColumnCount = 2
            ' Column widths are percentages; with SizeY 10 the left column gets 100 / 10 + 1 = 11
            ' and the right column 100 - 10 + 1 = 91.
            Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CSng(100 / lParameterX.SizeY + 1)))
            Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CSng(100 - 100 / lParameterX.SizeY + 1)))

            ' Controls.Add takes the column and then the row. Grid 0 (the map body) sits bottom
            ' right, grid 2 to its left and grid 1 above it, so each axis grid lines up with the
            ' body.
            Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(0), 1, 1)
            Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(2), 0, 1)
            Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(1), 1, 0)
            Tablelayoutpanels.Dock = DockStyle.Fill
            Tablelayoutpanels.Location = New System.Drawing.Point(3, 3)
            Tablelayoutpanels.RowCount = 2
            ' The top row gets 100 / SizeX * 1.1 percent, for example 11 with SizeX 10, leaving 89
            ' for the body row.
            Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(100 / lParameterX.SizeX * 1.1)))
            Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(100 - 100 / lParameterX.SizeX * 1.1)))
            Tablelayoutpanels.TabIndex = 0
            InitializeComponent()

        ElseIf GridType = UserObject.UserObjectType.TwoDArray Then

            OuterPanel = New System.Windows.Forms.Panel()
            Me.Controls.Add(OuterPanel)

            ' A LogParameter on the first item adds a scale grid and an axis label; their
            ' orientation depends on whether the array is wider than it is tall.
            If UsrObj.Objects(1).LogParameter IsNot Nothing Then
                lx = New ELRALIXScaleGridView(CType(UsrObj.Objects(1), Parameter), UsrObj)

                ' Wide arrays stack the data grid, scale grid and label in three rows of 45, 30
                ' and 25 percent.
                If lParameterX.SizeX > lParameterX.SizeY Then
                    lx.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
                    ELRALIXDataGridViews(0).Margin = New System.Windows.Forms.Padding(2, 2, 2, 0)
                    Dim l As Label = New Label
                    l.Dock = DockStyle.Fill
                    l.Font = ELRALIXDataGridViews(0).DefaultCellStyle.Font
                    l.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    l.BackColor = System.Drawing.Color.Gray
                    l.Text = UsrObj.Objects(1).LogParameter.Description
                    l.Padding = New System.Windows.Forms.Padding(2, 0, 2, 2)
                    ' The label is handed to the scale grid as well as being placed in the table.
                    lx.SetAxisLabelControl(l)
                    Tablelayoutpanels.ColumnCount = 1
                    Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
                    Tablelayoutpanels.RowCount = 3
                    Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, 45))
                    Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, 30))
                    Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, 25))
                    Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(0), 0, 0)
                    Tablelayoutpanels.Controls.Add(lx, 0, 1)
                    Tablelayoutpanels.Controls.Add(l, 0, 2)
                    ELRALIXScaleGridViews.Add(lx)
                    ' With the default MinTableSize of 15 and SizeX 16, SizeY 1, this gives 17 *
                    ' 30 = 510 by 15 * 3 = 45 pixels; OuterPanel scrolls once the window is
                    ' smaller than that.
                    Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 2))
                    Tablelayoutpanels.Dock = DockStyle.Fill
                    OuterPanel.Size = New System.Drawing.Size((lParameterX.SizeX + 1) * 30, (25) * (lParameterX.SizeY + 2))
                    OuterPanel.Dock = DockStyle.Fill
                    ' Putting the table in OuterPanel with AutoScroll lets the grids keep their
                    ' minimum size and be scrolled inside a smaller window.
                    OuterPanel.Controls.Add(Tablelayoutpanels)
                    OuterPanel.AutoScroll = True
                    InitializeComponent()

                Else
                    ' Tall or square arrays place the rotated label, scale grid and data grid side
                    ' by side in columns of 16, 40 and 44 percent.
                    lx.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
                    ELRALIXDataGridViews(0).Margin = New System.Windows.Forms.Padding(0, 2, 2, 2)
                    Dim l As RotatedLabel = New RotatedLabel
                    l.Dock = DockStyle.Fill
                    l.Font = ELRALIXDataGridViews(0).DefaultCellStyle.Font
                    l.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    l.BackColor = System.Drawing.Color.Gray
                    l.Text = UsrObj.Objects(1).LogParameter.Description
                    l.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
                    lx.SetAxisLabelControl(l)
                    Tablelayoutpanels.ColumnCount = 3
                    Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16))
                    Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40))
                    Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 44))
                    Tablelayoutpanels.RowCount = 1
                    Tablelayoutpanels.Dock = DockStyle.Top
                    Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
                    Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(0), 2, 0)
                    Tablelayoutpanels.Controls.Add(lx, 1, 0)
                    Tablelayoutpanels.Controls.Add(l, 0, 0)
                    ELRALIXScaleGridViews.Add(lx)
                    ' Here each column gets 4/3 of MinTableSize, which is 20 pixels at the default
                    ' of 15, and the height gets one unit per row plus one.
                    Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (4 * MinTableSize / 3), MinTableSize * (lParameterX.SizeY + 1))
                    Tablelayoutpanels.Dock = DockStyle.Fill
                    OuterPanel.Size = New System.Drawing.Size((lParameterX.SizeX + 2) * 30, (15) * (lParameterX.SizeY + 1))
                    OuterPanel.Dock = DockStyle.Fill
                    OuterPanel.Controls.Add(Tablelayoutpanels)
                    OuterPanel.AutoScroll = True
                    InitializeComponent()

                End If
            Else
                ' Without a scale, the table is first added to the form and then to OuterPanel
                ' below; a control has only one parent, so it ends up inside OuterPanel.
                Me.Controls.Add(Tablelayoutpanels)
                ELRALIXDataGridViews(0).Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
                Tablelayoutpanels.RowCount = 1
                Tablelayoutpanels.ColumnCount = 1
                Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
                Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
                Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(0), 0, 0)
                ' The smaller unit of 10 stays in the field, so the size buttons start from 10 for
                ' this layout.
                MinTableSize = 10
                Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 1))
                Tablelayoutpanels.Dock = DockStyle.Fill
                OuterPanel.Size = New System.Drawing.Size((lParameterX.SizeX + 1) * 30, (15) * (lParameterX.SizeY + 1))
                OuterPanel.Dock = DockStyle.Fill
                OuterPanel.Controls.Add(Tablelayoutpanels)
                OuterPanel.AutoScroll = True
                InitializeComponent()
            End If
        ElseIf GridType = UserObject.UserObjectType.OneDCollection Then
            Me.Controls.Add(Tablelayoutpanels)
            Tablelayoutpanels.ColumnCount = 2
            Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            Tablelayoutpanels.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            Tablelayoutpanels.Dock = DockStyle.Fill
            Tablelayoutpanels.Location = New System.Drawing.Point(3, 3)
            ' One row per item, each holding a name label in column 0 and its grid in column 1.
            Tablelayoutpanels.RowCount = UsrObj.Objects.Count
            For IndOfDGV = 0 To NumOfDGV
                Dim l As Label = New Label
                l.Dock = DockStyle.Fill
                ' The label text is the grid's Name, not the parameter description.
                l.Text = ELRALIXDataGridViews(IndOfDGV).Name
                l.Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Tablelayoutpanels.Controls.Add(l, 0, IndOfDGV)
                Tablelayoutpanels.Controls.Add(ELRALIXDataGridViews(IndOfDGV), 1, IndOfDGV)
                ' Each row gets an equal share, for example 25 percent with four grids; only the
                ' ratio between rows matters.
                Me.Tablelayoutpanels.RowStyles.Add(New RowStyle(SizeType.Percent, CSng((100 / (NumOfDGV + 1)))))
            Next
            InitializeComponent()

        Else
            ' Every other type shows the first grid directly on the form, with only a horizontal
            ' scroll bar.
            Me.Controls.Add(ELRALIXDataGridViews(0))
            ELRALIXDataGridViews(0).ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
            InitializeComponent()
        End If

        ' Width scales with SizeX and height with SizeY, plus the title bar, tool strip and both
        ' frame borders; for a map with SizeX 10 the width is 40 * 11 = 440.
        If UsrObj.Type = UserObject.UserObjectType.ThreeDMap Then
            Me.Size = New System.Drawing.Size(40 * (lParameterX.SizeX + 1), CInt((TextHeight + 10) * (lParameterX.SizeY + 1) + TitleBarHeight + ToolStripHeight + BorderSize * 2))
        ElseIf UsrObj.Type = UserObject.UserObjectType.OneDValue Then
            Me.Size = New System.Drawing.Size(300 * (lParameterX.SizeX), CInt((TextHeight + 1) * (lParameterX.SizeY) + TitleBarHeight + ToolStripHeight + BorderSize * 2 + 15))
        ElseIf UsrObj.Type = UserObject.UserObjectType.OneDCollection Then
            Me.Size = New System.Drawing.Size(300, CInt((TextHeight + 15) * (UsrObj.Objects.Count) + TitleBarHeight + ToolStripHeight + BorderSize * 2))
        ElseIf UsrObj.Type = UserObject.UserObjectType.TwoDArray And UsrObj.Objects(1).LogParameter IsNot Nothing Then
            ' With a scale grid, the plain 2-D height term is multiplied by 18 / 10. With
            ' TextHeight 13 and SizeY 4 that is 18 * 92 / 10 = 165.6 pixels before the fixed parts
            ' are added, and CInt rounds the total.
            Me.Size = New System.Drawing.Size(50 * (lParameterX.SizeX), CInt(18 * ((TextHeight + 10) * lParameterX.SizeY) / 10 + TitleBarHeight + ToolStripHeight + BorderSize * 2 + 15))
        ElseIf UsrObj.Type = UserObject.UserObjectType.TwoDArray Then
            Me.Size = New System.Drawing.Size(50 * (lParameterX.SizeX), CInt((TextHeight + 10) * lParameterX.SizeY + TitleBarHeight + ToolStripHeight + BorderSize * 2))
        Else
            Me.Size = New System.Drawing.Size(40 * (lParameterX.SizeX), CInt((TextHeight + 10) * lParameterX.SizeY + TitleBarHeight + ToolStripHeight + BorderSize * 2))
        End If


    End Sub

    Private Sub GridViewObject_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The view is removed from the user object first. Tag, set to the user object in the
        ' constructor, then gates removal of the matching tab entry.
        iUserObj.DeleteView(Me)
        If Me.Tag IsNot Nothing Then
            Dim TVItemToDelete As ViewData = Nothing
            ' Entries are matched by name; if several match, only the last one found is removed.
            For Each f As ViewData In ParameterSpace.TabData.TabViewDataColl
                If f.Name = iUserObj.Name Then TVItemToDelete = f
            Next
            If TVItemToDelete IsNot Nothing Then ParameterSpace.TabData.TabViewDataColl.Remove(TVItemToDelete)
        End If
    End Sub


    Private Sub Graph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Graph.Click
        ' Graphing is delegated to Form1.ESLTV and receives the whole user object.
        Form1.ESLTV.ShowGraph(iUserObj)
    End Sub

    Private Sub Trace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Trace.Click
        ' Each grid flips from its own state, so grids that differ before a click stay out of step
        ' after it.
        For Each dgv As ELRALIXDataGridView In ELRALIXDataGridViews
            If dgv.TraceOn = True Then
                dgv.TraceOff()
            Else
                dgv.Trace_On()
            End If
        Next
    End Sub

    Private Sub Trail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Trail.Click
        ' Trails are toggled the same way, grid by grid from each grid's own state.
        For Each dgv As ELRALIXDataGridView In ELRALIXDataGridViews
            If dgv.TrailOn = True Then
                dgv.TrailOff()
            Else
                dgv.Trail_On()
            End If
        Next
    End Sub

    Private Sub Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Convert.Click
        Dim n As Integer
        For n = 0 To ELRALIXDataGridViews.Length - 1
            ' Converted is flipped per grid and DisplayAll redraws the values in the new units;
            ' the scale grids are toggled below so their axis matches.
            ELRALIXDataGridViews(n).Converted = Not ELRALIXDataGridViews(n).Converted
            ELRALIXDataGridViews(n).DisplayAll()
        Next
        For Each s As ELRALIXScaleGridView In ELRALIXScaleGridViews
            s.ToggleRawUnits()
        Next
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton1.Click
        Dim n As Integer
        For n = 0 To ELRALIXDataGridViews.Length - 1
            ' Each grid's data store reloads if volatile before UpdateAll redraws the grid from
            ' it.
            ELRALIXDataGridViews(n).RawDataStore.RefreshIfVolatile(False)
            ELRALIXDataGridViews(n).UpdateAll()
        Next
    End Sub

    Private Sub GridViewObject_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the 2-D array layouts have OuterPanel; every other layout keeps its docking.
        If OuterPanel Is Nothing Then Exit Sub
        Dim hei As Integer
        Dim wid As Integer
        If OuterPanel.VerticalScroll.Visible = True Then
            ' With a vertical scroll bar showing, 25 pixels are left for it. The table never
            ' shrinks below MinimumSize, so a narrow panel gets a horizontal scroll bar instead: a
            ' panel 400 wide with a minimum of 510 gives a width of 510.
            wid = Math.Max(Tablelayoutpanels.MinimumSize.Width, OuterPanel.Width - 25)
            If Not Tablelayoutpanels.Width = wid Then Tablelayoutpanels.Width = wid
        Else
            wid = Math.Max(Tablelayoutpanels.MinimumSize.Width, OuterPanel.Width - 2)
            If Not Tablelayoutpanels.Width = wid Then Tablelayoutpanels.Width = wid
        End If
        hei = Math.Max(Tablelayoutpanels.MinimumSize.Height, OuterPanel.Height - 2)
        ' Comparing before assigning avoids resizing the table when nothing has changed.
        If Not Tablelayoutpanels.Height = hei Then Tablelayoutpanels.Height = hei
        ' On the first resize the table is undocked and anchored top-left, because a docked table
        ' would be sized by the panel and ignore the widths set here.
        If Tablelayoutpanels.Dock <> DockStyle.None Then
            Tablelayoutpanels.Dock = DockStyle.None
            Tablelayoutpanels.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        End If
    End Sub

    Private Sub IncMinTextSizeBtn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncMinTextSizeBtn1.Click
        If OuterPanel Is Nothing Then Exit Sub
        ' MinTableSize grows by 2 per click and stops once it is 25 or more, so from 15 it reaches
        ' 25 and from 10 it reaches 26.
        If MinTableSize >= 25 Then Exit Sub
        'param 1 is contains the parameter information
        Dim lParameterX As Parameter = CType(iUserObj.Objects.Item(1), Parameter)
        MinTableSize += 2
        ' Recomputes the minimum with the constructor's formulas for the current layout, so these
        ' branches must stay in step with it.
        If lParameterX.LogParameter IsNot Nothing Then
            If lParameterX.SizeX > lParameterX.SizeY Then
                Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 2))
            Else
                Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (4 * MinTableSize / 3), MinTableSize * (lParameterX.SizeY + 1))
            End If
        Else
            Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 1))
        End If
    End Sub
    Private Sub DecMinTextSizeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecMinTextSizeBtn.Click
        If OuterPanel Is Nothing Then Exit Sub
        ' MinTableSize shrinks by 2 per click and stops once it is 7 or less, so from 15 it
        ' reaches 7 and from 10 it reaches 6.
        If MinTableSize <= 7 Then Exit Sub
        Dim lParameterX As Parameter
        lParameterX = CType(iUserObj.Objects.Item(1), Parameter)
        MinTableSize -= 2
        If lParameterX.LogParameter IsNot Nothing Then
            If lParameterX.SizeX > lParameterX.SizeY Then
                Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 2))
            Else
                Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (4 * MinTableSize / 3), MinTableSize * (lParameterX.SizeY + 1))
            End If
        Else
            Tablelayoutpanels.MinimumSize = New System.Drawing.Size((lParameterX.SizeX + 1) * (2 * MinTableSize), MinTableSize * (lParameterX.SizeY + 1))
        End If
    End Sub


    Private Sub ClearAllMarkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllMarkBtn.Click
        For Each dgv As ELRALIXDataGridView In ELRALIXDataGridViews
            dgv.MenuClearAllMarks()
        Next
    End Sub

    Private Sub MarkSelCellsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkSelCellsBtn.Click
        For Each dgv As ELRALIXDataGridView In ELRALIXDataGridViews
            dgv.MenuMarkSelection()
        Next
    End Sub


    Private Sub ManMarkTraceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManMarkTraceBtn.Click
        ' Manual trace marking acts on the first grid only.
        If Not ELRALIXDataGridViews(0) Is Nothing Then ELRALIXDataGridViews(0).MenuMarkTrace()
    End Sub

    Private Sub AutoMarkTraceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoMarkTraceBtn.Click
        ' If there is no first grid, the button is unchecked again so it does not show a state
        ' that was never applied.
        If AutoMarkTraceBtn.Checked Then
            If Not ELRALIXDataGridViews(0) Is Nothing Then
                ELRALIXDataGridViews(0).SetAutoMarkStatus(True)
            Else
                AutoMarkTraceBtn.Checked = False
            End If
        Else
            If Not ELRALIXDataGridViews(0) Is Nothing Then ELRALIXDataGridViews(0).SetAutoMarkStatus(False)
        End If
    End Sub

    Private Sub ClearTrailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearTrailBtn.Click
        ' Trails are cleared in every grid, just as the mark buttons act on every grid.
        For Each dgv As ELRALIXDataGridView In ELRALIXDataGridViews
            dgv.MenuClearTrail()
        Next
    End Sub

End Class
