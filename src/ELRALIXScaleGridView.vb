''' <summary>
''' Shows an axis scale for a parameter table as a grid with as many columns and rows as the
''' parameter's SizeX and SizeY. The constructor fills the first row, or the first column when the
''' grid is at least as tall as it is wide, with evenly spaced raw values from 0 up to below 256,
''' converted to text when a log parameter is present. ToggleRawUnits flips between raw and
''' converted values, and it updates an axis label supplied through SetAxisLabelControl. The resize
''' handler keeps rows filling the height and rescales every cell's font to match. The first paint
''' clears the initial cell selection once.
''' </summary>
Public Class ELRALIXScaleGridView

    Private iParam As Parameter
    ''' <summary>
    ''' True means the scale shows converted values; the constructor shows converted values, so this
    ''' starts True to match.
    ''' </summary>
    Public Converted As Boolean = True
    ''' <summary>
    ''' Set in the constructor and cleared by the first Paint that finds a current cell, so the
    ''' selection is cleared only once.
    ''' </summary>
    Private OnFirstPaint As Boolean
    Private User_Object As UserObject

    Public Sub New(ByRef Param As Parameter, ByRef uo As UserObject)
        MyBase.New()

        User_Object = uo

        Me.DoubleBuffered = True

        OnFirstPaint = True
        Me.iParam = Param
        AxisLabel = Nothing

        ' GridSize values are upper indices, one less than the counts, so the loops below run from
        ' 0 to them inclusive.
        Me.GridSizeX = Param.SizeX - 1
        Me.GridSizeY = Param.SizeY - 1

        'Fill in the Data Table
        Me.ColumnCount = Me.GridSizeX + 1
        Me.Rows.Clear()
        For dgvRow As Integer = 0 To Me.GridSizeY
            Me.Rows.Add()
        Next

        ' The grid takes the log parameter's description as its Name only when a log parameter
        ' exists.
        If Param.LogParameter IsNot Nothing Then Me.Name = Param.LogParameter.Description

        'Create a new DataGridViewCellStyle to change the format.
        Dim Style1 As New DataGridViewCellStyle()
        Style1.Font = New Font("Microsoft Sans Serif", 15, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultCellStyle = Style1

        'No point in the user adding/deleting rows or setting column positions
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.AllowUserToResizeColumns = False
        Me.AllowUserToResizeRows = False

        'Remove borders and scroll bars, but make Columns autosize as a percentage
        Me.BorderStyle = Windows.Forms.BorderStyle.None
        Me.ScrollBars = ScrollBars.None
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dock = Windows.Forms.DockStyle.Fill
        Me.TabIndex = 0

        'No overhead for Column or row labeling
        Me.ColumnHeadersVisible = False
        Me.RowHeadersVisible = False

        'Set the Background and grid colors
        Me.BackgroundColor = System.Drawing.SystemColors.Window
        Me.GridColor = Color.Black

        'Add a ContextMenu, includes a conversion item
        Dim ContextMenu1 As New ContextMenuStrip()
        Me.ContextMenuStrip = ContextMenu1
        ConvertMenuItem.Text = "Convert"
        ContextMenu1.Items.AddRange(New ToolStripItem() {Me.ConvertMenuItem})

        'Size Mins and FillWeight to account for uneven tables
        For dgvCol As Integer = 1 To Me.ColumnCount
            ' Equal FillWeight values and the Fill autosize mode share the width evenly, and
            ' MinimumWidth keeps narrow tables readable.
            Me.Columns.Item(dgvCol - 1).MinimumWidth = 20
            Me.Columns.Item(dgvCol - 1).FillWeight = 50
        Next

        ' The step is 256 divided by the larger dimension, so with 16 columns the scale reads 0,
        ' 16 and so on up to 240.
        Dim Div1X As Integer = Math.Max(Me.RowCount, Me.ColumnCount)

        'Create headers for the DataGrid
        If Me.ColumnCount > Me.RowCount Then
            ' A strictly wider grid labels row 0; a square or taller grid labels column 0.
            For dgvCol As Integer = 1 To ColumnCount
                ' CInt rounds, so with 12 columns the values are 0, 21, 43 and so on, and every
                ' value stays below 256.
                Dim RawValue = CInt(((dgvCol - 1) * (256 / Div1X)))
                If iParam.LogParameter Is Nothing Then
                    Me.Rows.Item(0).Cells.Item(dgvCol - 1).Value = RawValue
                Else
                    Me.Rows.Item(0).Cells.Item(dgvCol - 1).Value = iParam.LogParameter.GetConversionObject.ConvertRawToString(RawValue)
                End If

                Me.Rows.Item(0).Cells.Item(dgvCol - 1).Style.BackColor = Color.Gray
            Next
        Else
            For dgvRow As Integer = 1 To RowCount
                Dim RawValue = CInt(((dgvRow - 1) * (256 / Div1X)))
                If iParam.LogParameter Is Nothing Then
                    Me.Rows.Item(dgvRow - 1).Cells.Item(0).Value = RawValue
                Else
                    Me.Rows.Item(dgvRow - 1).Cells.Item(0).Value = iParam.LogParameter.GetConversionObject.ConvertRawToString(RawValue)
                End If
                Me.Rows.Item(dgvRow - 1).Cells.Item(0).Style.BackColor = Color.Gray
            Next
        End If

        ' Disabling the grid stops user edits and selection, so the scale is display only.
        Me.Enabled = False
        Me.ClearSelection()

    End Sub
    ''' <summary>
    ''' Rewrites the same header cells as the constructor, choosing raw or converted text from the
    ''' new value of Converted.
    ''' </summary>
    Public Sub ToggleRawUnits()
        Converted = Not Converted
        Dim Div1X As Integer = Math.Max(Me.RowCount, Me.ColumnCount)

        'Create headers for the DataGrid
        If Me.ColumnCount > Me.RowCount Then
            For dgvCol As Integer = 1 To ColumnCount
                Dim RawValue = CInt(((dgvCol - 1) * (256 / Div1X)))
                If iParam.LogParameter Is Nothing Or Converted = False Then
                    Me.Rows.Item(0).Cells.Item(dgvCol - 1).Value = RawValue
                Else
                    Me.Rows.Item(0).Cells.Item(dgvCol - 1).Value = iParam.LogParameter.GetConversionObject.ConvertRawToString(RawValue)
                End If

                Me.Rows.Item(0).Cells.Item(dgvCol - 1).Style.BackColor = Color.Gray
            Next
        Else
            For dgvRow As Integer = 1 To RowCount
                Dim RawValue = CInt(((dgvRow - 1) * (256 / Div1X)))
                If iParam.LogParameter Is Nothing Or Converted = False Then
                    Me.Rows.Item(dgvRow - 1).Cells.Item(0).Value = RawValue
                Else
                    Me.Rows.Item(dgvRow - 1).Cells.Item(0).Value = iParam.LogParameter.GetConversionObject.ConvertRawToString(RawValue)
                End If
                Me.Rows.Item(dgvRow - 1).Cells.Item(0).Style.BackColor = Color.Gray
            Next
        End If

        ' The label text reads the log parameter's description, so a label should only be attached
        ' when LogParameter is set.
        If Not AxisLabel Is Nothing Then
            If Converted Then
                AxisLabel.Text = iParam.LogParameter.Description
            Else
                AxisLabel.Text = iParam.LogParameter.Description & " - Raw Data"
            End If
        End If

    End Sub
    Dim GridSizeX As Integer
    Dim GridSizeY As Integer
    Dim AxisLabel As Label
    ''' <summary>
    ''' Stores the label that ToggleRawUnits retitles; no label is updated until this is called.
    ''' </summary>
    Public Sub SetAxisLabelControl(ByRef AxisLabelCtrl As Label)
        AxisLabel = AxisLabelCtrl
    End Sub

    Friend WithEvents ConvertMenuItem As New ToolStripMenuItem

    ''' <summary>
    ''' Rows share the height equally and the font is rebuilt to fit one row, so text scales with
    ''' the control.
    ''' </summary>
    Private Sub ELRALIXDataGridView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        'Resize the rows proportionally to fill the control's space
        Me.ClearSelection()
        ' With a Height of 201 and 4 rows each row gets 50 pixels; the 1 pixel deducted keeps the
        ' rows within the control.
        Dim RowHeight As Integer = Math.Floor((Me.Height - 1) / Me.RowCount)

        For Each Row As DataGridViewRow In Me.Rows
            Row.Height = RowHeight
        Next

        ' One Font instance is built and assigned to every cell.
        Dim NewFont As Font = GetFontForTextBoxHeight(CInt(Me.Height / Me.RowCount), Me.DefaultCellStyle.Font)


        For Each Row As Object In Me.Rows 'and update the font accordingly in each cell
            For Each Cell As Object In Row.Cells
                Cell.Style.Font = NewFont
            Next
        Next

    End Sub


    Private Function GetFontForTextBoxHeight(ByVal TextBoxHeight As Integer, _
    ByVal OriginalFont As Font) As Font
        'this function labours to resize a font so that an appropriately sized font is obtained
        'such that a string printed in that font will be roughly equal in height to the value of TextBoxHeight.

        Dim PixelFontHeight As Single = TextBoxHeight
        ' Row heights below 10 pixels are treated as 10, so the font size formula never starts
        ' from a tiny or negative value.
        If PixelFontHeight < 10 Then 'catch unreasonably small font values
            PixelFontHeight = 10
        End If

        Dim WorkingFont As Font = New Font(OriginalFont.FontFamily, _
            OriginalFont.Size, _
            OriginalFont.Style, _
            GraphicsUnit.Pixel)

        ' Both metrics are in font design units, so their ratio turns a pixel line height into an
        ' em size.
        Dim FontEmHeight As Single = WorkingFont.FontFamily.GetEmHeight(WorkingFont.Style)
        Dim LineSpacing As Single = WorkingFont.FontFamily.GetLineSpacing(WorkingFont.Style)
        ' With a 40 pixel row, an em height of 2000 and a line spacing of 2500, the size is 35
        ' times 0.8, which is 28 pixels.
        Dim RevisedFontSize As Single = (PixelFontHeight - 5) * FontEmHeight / LineSpacing
        If RevisedFontSize < 2 Then
            RevisedFontSize = 2 'enforce a sane minimum of 2 for font
        End If
        ' The temporary font is used only to read metrics, so it is disposed before the real font
        ' is built.
        WorkingFont.Dispose()
        ' The returned font is always bold and pixel sized, whatever the original font's style and
        ' unit.
        WorkingFont = New Font(OriginalFont.FontFamily, _
            RevisedFontSize, _
            FontStyle.Bold, _
            GraphicsUnit.Pixel)

        Return WorkingFont
    End Function

    ''' <summary>
    ''' Clears the selection the grid makes on its first paint, so no highlighted cell is shown at
    ''' start.
    ''' </summary>
    Private Sub ELRALIXScaleGridView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Me.CurrentCell IsNot Nothing Then
            If OnFirstPaint Then
                OnFirstPaint = False
                Me.CurrentCell.Selected = False
            End If
        End If
    End Sub
End Class
