''' <summary>
''' Shows one parameter's values as a fixed-size grid of cells and lets the user edit them. The
''' parameter's ParamDataStore holds the raw values, and each cell shows its value either raw or
''' through the parameter's conversion object. Each cell is coloured by its value, its sync state,
''' its mark flag and its trail flag. A one-byte memory location tied to the log parameter drives a
''' live trace: MemoryUpdate queues UpdateTrace on the UI thread, and UpdateTrace finds the matching
''' cell and can pass its index to the first grid in a shared array through UpdateMainMapTrace. All
''' edits (typing, PageUp/PageDown, paste, interpolation, and the Add, Scale and Fill menus) clamp
''' raw values to the parameter's Min and Max and write them through SetData inside one
''' CreateUndoCommand/FinishUndoCommand pair, then redisplay. SetFormDGVs must be given the sibling
''' grids before trace and trail toggles, focus clearing and font sharing can reach them.
''' </summary>
Public Class ELRALIXDataGridView
    Inherits DataGridView
    Implements MemoryDataSink, ELRALIXView, AutoMarkSink

    ''' <summary>
    ''' Lets MemoryUpdate, which can run on a non-UI thread, queue UpdateTrace onto the control's
    ''' thread with BeginInvoke.
    ''' </summary>
    Delegate Sub GhostTrace()
    ''' <summary>
    ''' Lets RemoteUpdateAll queue UpdateAll onto the control's thread with BeginInvoke.
    ''' </summary>
    Delegate Sub gridViewUpdate()

    ''' <summary>
    ''' Set by the constructor and cleared by the Paint handler the first time a current cell
    ''' exists, so the initial selection is removed only once.
    ''' </summary>
    Dim OnFirstPaint As Boolean
    Private iParam As Parameter
    ''' <summary>
    ''' When True, cells show and accept values in converted units through the conversion object;
    ''' when False, they show and accept raw integers.
    ''' </summary>
    Public Converted As Boolean = True
    Public RawDataStore As ParamDataStore
    Public EscapePressed As Boolean = False

    Private User_Object As UserObject

    ''' <summary>
    ''' The last raw byte received from the log address; UpdateTrace reads it to place the trace.
    ''' </summary>
    Private LastLogValue As Integer
    Private LogAddress As Integer
    ''' <summary>
    ''' When True, MemoryUpdate accepts a log byte even if it equals LastLogValue; Trace_On sets it
    ''' so that turning the trace on again re-traces at once.
    ''' </summary>
    Private ForceAcceptLogAddress As Boolean = True

    ''' <summary>
    ''' Current trace position as a column index (X) and a row index (Y) into this grid.
    ''' </summary>
    Private ThreeDXindex As Integer
    Private ThreeDYindex As Integer
    ''' <summary>
    ''' Previous trace position, used to repaint the cell the trace just left and to record it as a
    ''' trail cell.
    ''' </summary>
    Private LastThreeDXindex As Integer
    Private LastThreeDYindex As Integer
    ''' <summary>
    ''' The trace cell is painted only when both axes are valid; on a main map each axis becomes
    ''' valid when its own index first arrives through UpdateMainMapTrace.
    ''' </summary>
    Private TraceXValid As Boolean = False
    Private TraceYValid As Boolean = False

    ''' <summary>
    ''' Indexed (column, row) and sized to match the grid; a marked cell takes the mark colour ahead
    ''' of the trail and scaling colours.
    ''' </summary>
    Private MarkFlags(,) As Boolean
    ''' <summary>
    ''' Indexed (column, row); UpdateMainMapTrace sets a cell's flag when the trace leaves it while
    ''' trailing is on.
    ''' </summary>
    Private TrailFlags(,) As Boolean

    Private AutoMarkTraceOn As Boolean = False
    Private AutoMarkDelegate As AutoMarkSink.CallbackAutoMarkEvent = Nothing

    Public TrailOn As Boolean
    Public TraceOn As Boolean

    Private GridSizeX As Integer
    Private GridSizeY As Integer

    Private LastWidth As Double

    ''' <summary>
    ''' Together with bUpdateTriggered, these fold refresh requests that arrive while UpdateAll is
    ''' already running on the UI thread into one more pass of its loop.
    ''' </summary>
    Private bUpdatingOnThisThread As Boolean = False
    Private bUpdateTriggered As Boolean = False

    ''' <summary>
    ''' Sibling grids on the same form, shared by reference; the array stays empty until SetFormDGVs
    ''' is called.
    ''' </summary>
    Private ELRALIXDataGridViews() As ELRALIXDataGridView

    ''' <summary>
    ''' Cells to receive a typed value, captured when editing begins and consumed in OnCellEndEdit.
    ''' </summary>
    Private SelList As List(Of GridPairs)

    ''' <summary>
    ''' Builds a grid with Param.SizeX columns and Param.SizeY rows, registers it for log memory
    ''' updates and store refreshes, fills it with the current data, and builds its context menu.
    ''' </summary>
    Public Sub New(ByRef Param As Parameter, ByRef uo As UserObject)

        User_Object = uo

        DoubleBuffered = True
        OnFirstPaint = True
        TraceOn = True
        TrailOn = True

        iParam = Param

        If iParam.LogParameter IsNot Nothing Then
            LogAddress = iParam.LogParameter.GetNumericAddress
            ' Registers a one-byte watch at the log address so that MemoryUpdate is called when
            ' that byte changes.
            ECUHardware.Memory.RegisterMemoryLocation(LogAddress, 1, Me)
        End If

        LastLogValue = 0
        ForceAcceptLogAddress = True

        ThreeDXindex = 0
        ThreeDYindex = 0
        LastThreeDXindex = 0
        LastThreeDYindex = 0

        ' Starts empty so that loops over sibling grids do nothing until SetFormDGVs supplies the
        ' array.
        ELRALIXDataGridViews = New ELRALIXDataGridView() {}

        ' GridSizeX and GridSizeY are the highest valid indexes, not counts; for example, SizeX 16
        ' gives columns 0 to 15.
        GridSizeX = Param.SizeX - 1
        GridSizeY = Param.SizeY - 1
        ColumnCount = GridSizeX + 1

        Rows.Clear()
        For i As Integer = 0 To GridSizeY
            Rows.Add()
        Next

        Me.Name = Param.Description

        ' ReDim bounds are inclusive upper indexes, so the flag arrays get exactly one entry per
        ' cell.
        ReDim MarkFlags(GridSizeX, GridSizeY)
        ClearAllMarkFlags()

        ReDim TrailFlags(GridSizeX, GridSizeY)
        ClearAllTrailFlags()

        RawDataStore = iParam.ParamdataStore
        ' Adding this grid as a view lets the store call RemoteUpdateAll whenever its data
        ' changes.
        RawDataStore.AddView(CType(Me, ELRALIXView))

        ' The grid starts disabled; UpdateAll enables it only when data is loaded or offline
        ' mapping is running, and only if the object is not read-only.
        Enabled = False
        UpdateAll()

        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        AllowUserToResizeColumns = False
        AllowUserToResizeRows = False
        BorderStyle = Windows.Forms.BorderStyle.None
        ScrollBars = Windows.Forms.ScrollBars.None
        AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Dock = DockStyle.Fill
        TabIndex = 0
        ColumnHeadersVisible = False
        RowHeadersVisible = False

        BackgroundColor = SystemColors.Window
        GridColor = Color.White

        'Make the gridview itself... 
        Dim ELRALIXDataGridViewMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextMenuStrip = ELRALIXDataGridViewMenu

        'add menu for copy and paste
        GraphMenuItem.Text = "Graph"
        TrailMenuItem.Text = "Trail Off"
        TraceMenuItem.Text = "Trace Off"

        ClearTraceMenuItem.Text = "Clear Trace"

        SelectAllMenuItem.Text = "Select All"
        ConvertMenuItem.Text = "Convert"
        CopyMenuItem.Text = "Copy"
        PasteMenuItem.Text = "Paste"
        AddMenuItem.Text = "Add"
        InterpMenuItem.Text = "Interpolate"
        InterpMenuItemV.Text = "Interpolate(V)"
        InterpMenuItemH.Text = "Interpolate(H)"

        ClearMarksMenuItem.Text = "Clear Marked Cells"
        MarkSelectedCellsMenuItem.Text = "Mark Selected Cells"
        ManualMarkTraceMenuItem.Text = "Manual Mark Trace Cell"

        AddMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {AddStripTextBox})
        ScaleMenuItem.Text = "Scale"
        ScaleMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {ScaleStripTextBox})
        FillMenuItem.Text = "Fill"
        FillMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {FillStripTextBox})


        ELRALIXDataGridViewMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {GraphMenuItem, ConvertMenuItem, CopyMenuItem, PasteMenuItem, _
                                                                                     InterpMenuItem, InterpMenuItemH, InterpMenuItemV, _
                                                                                     SelectAllMenuItem, TraceMenuItem, ClearTraceMenuItem, TrailMenuItem, _
                                                                                     ClearMarksMenuItem, MarkSelectedCellsMenuItem, ManualMarkTraceMenuItem, _
                                                                                     AddMenuItem, _
                                                                                     ScaleMenuItem, _
                                                                                     FillMenuItem})

        ' Gives every column the same minimum width and fill weight, so with Fill sizing the
        ' columns share the width equally.
        For dgvCol As Integer = 1 To ColumnCount
            Columns(dgvCol - 1).MinimumWidth = 20
            Columns(dgvCol - 1).FillWeight = 50
        Next

    End Sub

    ''' <summary>
    ''' Moves the trace highlight on this grid. Either axis can be passed on its own, so one caller
    ''' can update X and another Y, and an axis left as Nothing keeps its previous index.
    ''' </summary>
    Public Sub UpdateMainMapTrace(Optional Xval As Object = Nothing, Optional Yval As Object = Nothing)
        ' The trail mark goes on the cell being left, and only if a complete position was already
        ' shown there.
        If TrailOn And TraceXValid And TraceYValid Then
            TrailFlags(LastThreeDXindex, LastThreeDYindex) = True
        End If

        If Xval IsNot Nothing Then
            TraceXValid = True
            ThreeDXindex = CInt(Xval)
        End If

        If Yval IsNot Nothing Then
            TraceYValid = True
            ThreeDYindex = CInt(Yval)
        End If

        ' The new indexes are already stored, so the old cell no longer matches the trace position
        ' and is repainted in its mark, trail, sync or scaling colour instead of the trace colour.
        DataGridColorSingleCell(LastThreeDXindex, LastThreeDYindex)

        ' The "last" indexes are updated only after the repaint; doing this earlier would make the
        ' repaint target the new cell instead of the old one.
        If Xval IsNot Nothing Then LastThreeDXindex = ThreeDXindex
        If Yval IsNot Nothing Then LastThreeDYindex = ThreeDYindex

        ' The new trace cell is painted last so that it overrides whatever colour
        ' DataGridColorSingleCell gave it.
        If TraceOn And TraceXValid And TraceYValid Then Rows(ThreeDYindex).Cells(ThreeDXindex).Style.BackColor = UserPreferences.UserColours.GetTraceColour

    End Sub

    ''' <summary>
    ''' Stores a reference to the caller's array, so every grid given the same array shares one list
    ''' of siblings.
    ''' </summary>
    Public Sub SetFormDGVs(ByRef TopLevelELRALIXDataGridViews() As ELRALIXDataGridView)
        ELRALIXDataGridViews = TopLevelELRALIXDataGridViews
    End Sub

    ''' <summary>
    ''' Turns LastLogValue into a cell index and highlights that cell. A 3D map searches its first
    ''' row or column for the converted value nearest the log value; a 2D array scales the raw byte
    ''' across the cells. Nothing happens until data is loaded and the trace is on.
    ''' </summary>
    Public Sub UpdateTrace()

        ' Highlight current trace spot
        Dim LogValueToUse As Single
        Dim TopIndex As Integer
        Dim TempIndex As Integer
        Dim FoundIt As Boolean = False
        Dim StillGoing As Boolean = True
        Dim TraceDistance As Integer

        If iParam.ParamdataStore.IsDataLoaded And TraceOn Then
            If User_Object.Type = UserObject.UserObjectType.ThreeDMap Then
                ' Worked example with 16 columns and 1 row: TraceDistance becomes 8, the search
                ' starts at index 7, and the step becomes 4. Later steps of 2 and 1 let it reach
                ' any index from 0 to 14, and the neighbour check can reach 15. CInt rounds halves
                ' to even, so CInt(2.5) is 2.
                TraceDistance = CInt(Math.Max(ColumnCount, RowCount) / 2)
                TempIndex = TraceDistance - 1
                TraceDistance = CInt(TraceDistance / 2)
                ' The log byte is converted with the log parameter's own conversion, while cell
                ' values use this parameter's conversion, so both are compared in converted units.
                LogValueToUse = iParam.LogParameter.GetConversionObject.ConvertRawToNumber(LastLogValue)
                ' work out where to put TempIndex in 3D map
                If GridSizeX > GridSizeY Then
                    If TempIndex < 0 Then TempIndex = 0
                    If TempIndex > GridSizeX Then TempIndex = GridSizeX
                    ' A halving search along row 0. It steps lower when the cell value is at least
                    ' the target and higher otherwise, so it finds a meaningful position only when
                    ' values rise with the column index.
                    While (Not FoundIt)

                        ' Compare the new log value with the value in the Ecu cell at TempIndex
                        If iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex, 0)) >= LogValueToUse Then
                            TempIndex = TempIndex - TraceDistance
                        Else
                            TempIndex = TempIndex + TraceDistance
                        End If
                        If TempIndex < 0 Then TempIndex = 0
                        If TempIndex > GridSizeX Then TempIndex = GridSizeX

                        ' Adjust loop termination flags
                        If TraceDistance <= 1 Then
                            If StillGoing Then
                                FoundIt = True
                            Else
                                StillGoing = False
                            End If
                        Else
                            TraceDistance = CInt(TraceDistance / 2)
                        End If
                    End While
                    ' If we think we are out by less than one cell
                    ' then check fine structure
                    If iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex, 0)) <= LogValueToUse Then
                        ' The cell at TempIndex reads lower than the current value 
                        If TempIndex < GridSizeX Then
                            ' The search can stop one cell away from the best match, so the
                            ' neighbour on the other side of the target is taken when its
                            ' converted value lies closer to the log value.
                            If Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex, 0)) - LogValueToUse) > Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex + 1, 0)) - LogValueToUse) Then
                                TempIndex = TempIndex + 1
                            End If
                        End If
                    Else
                        ' The cell at TempIndex reads higher than the current value 
                        If TempIndex > 0 Then
                            ' Here the cell reads above the target, so only the lower neighbour
                            ' can be closer; index 0 has no lower neighbour and is kept.
                            If Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex, 0)) - LogValueToUse) > Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(TempIndex - 1, 0)) - LogValueToUse) Then
                                TempIndex = TempIndex - 1
                            End If
                        End If

                    End If
                Else
                    ' This is the same search run down column 0, used when the grid has at least
                    ' as many rows as columns.
                    If TempIndex < 0 Then TempIndex = 0
                    If TempIndex > GridSizeY Then TempIndex = GridSizeY
                    While (Not FoundIt)

                        ' Compare the new log value with the value in the Ecu cell at TempIndex
                        If iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex)) >= LogValueToUse Then
                            ' Stepping up the rows when the cell value is at or above the target
                            ' assumes values rise with the row index.
                            TempIndex = TempIndex - TraceDistance
                        Else
                            TempIndex = TempIndex + TraceDistance
                        End If
                        If TempIndex < 0 Then TempIndex = 0
                        If TempIndex > GridSizeY Then TempIndex = GridSizeY

                        ' Adjust loop termination flags
                        If TraceDistance <= 1 Then
                            ' As in the column search, the loop ends on the first pass whose step
                            ' is 1 or less.
                            If StillGoing Then
                                FoundIt = True
                            Else
                                StillGoing = False
                            End If
                        Else
                            TraceDistance = CInt(TraceDistance / 2)
                        End If
                    End While
                    ' If we think we are out by less than one cell
                    ' then check fine structure
                    If iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex)) <= LogValueToUse Then
                        ' The cell at TempIndex reads lower than the current value 
                        If TempIndex < GridSizeY Then
                            ' Takes the next row down when its converted value lies closer to the
                            ' log value.
                            If Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex)) - LogValueToUse) > Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex + 1)) - LogValueToUse) Then
                                TempIndex = TempIndex + 1
                            End If
                        End If
                    Else
                        ' The cell at TempIndex reads higher than the current value
                        If TempIndex > 0 Then
                            ' Takes the row above when its converted value lies closer; row 0 is
                            ' kept as it is.
                            If Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex)) - LogValueToUse) > Math.Abs(iParam.GetConversionObject().ConvertRawToNumber(GetData(0, TempIndex - 1)) - LogValueToUse) Then
                                TempIndex = TempIndex - 1
                            End If
                        End If
                    End If
                End If

                ' now update the ECU Data and the 3D Map, if it is being displayed
                TopIndex = TempIndex

                ' The index is applied only when the shared array holds more than one grid, and it
                ' is forwarded to its first entry; with no siblings set, the 3D trace is not
                ' shown.
                If ELRALIXDataGridViews.Length > 1 Then

                    ' Entry 0 receives the index through UpdateMainMapTrace, which trails and
                    ' repaints only the affected cells.
                    Dim oELRALIXDataGridView As ELRALIXDataGridView = ELRALIXDataGridViews(0)

                    ' Clear the previous trace cell
                    ' OK - we'll trace in 3DSpin View
                    TraceXValid = True
                    ' This grid is a single row or column, so once one axis is set the other is
                    ' always index 0 and both axes count as valid.
                    TraceYValid = True
                    ' A wide grid traces along row 0 and sends only an X index to the main map; a
                    ' tall grid traces down column 0 and sends only a Y index.
                    If ColumnCount > RowCount Then
                        ThreeDXindex = TopIndex
                        LastThreeDXindex = TopIndex
                        DataGridColor()
                        Rows(0).Cells(TopIndex).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
                        Refresh()

                        ' Passing only X leaves the main map's Y index as it was, so its trace
                        ' combines this axis with another grid's axis.
                        oELRALIXDataGridView.UpdateMainMapTrace(TopIndex)
                    Else
                        ThreeDYindex = TopIndex
                        LastThreeDYindex = TopIndex
                        DataGridColor()
                        Rows(TopIndex).Cells(0).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
                        Refresh()

                        ' The empty first argument passes only the Y index to the main map.
                        oELRALIXDataGridView.UpdateMainMapTrace(, TopIndex)
                    End If
                End If

            ElseIf User_Object.Type = UserObject.UserObjectType.TwoDArray Then
                ' A 2D array needs no search: the raw byte maps directly onto the cells.
                TraceXValid = True
                TraceYValid = True
                Dim MaxSize As Integer = Math.Max(RowCount, ColumnCount)
                ' The byte range 0 to 255 is scaled linearly across the cells; for example, with
                ' 16 cells a byte of 128 gives 128 * 16 / 256 = 8. The clamps below keep the
                ' result within 0 to MaxSize - 1.
                TopIndex = CInt(LastLogValue * MaxSize / 256)
                If TopIndex < 0 Then TopIndex = 0
                If TopIndex > (MaxSize - 1) Then TopIndex = (MaxSize - 1)
                ' The axis with more cells carries the trace, and the other index stays 0.
                If ColumnCount > RowCount Then
                    ThreeDXindex = TopIndex
                    LastThreeDXindex = TopIndex
                    DataGridColor()
                    Rows(0).Cells(TopIndex).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
                    Refresh()
                Else
                    ThreeDYindex = TopIndex
                    LastThreeDYindex = TopIndex
                    DataGridColor()
                    Rows(TopIndex).Cells(0).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
                    Refresh()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Receives memory notifications for the registered log byte and queues a trace update when the
    ''' value changes.
    ''' </summary>
    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate

        ' Only the log address is handled; notifications for any other address are ignored.
        If (Address = LogAddress) Then
            'If this notification is ALREADY on the SAME cell as the last one we got, 
            'don't bother re-trace it - cuts down on overhead and reduces cpu hit.
            If (LastLogValue <> DataUpdate) Or ForceAcceptLogAddress Then
                ' The value is stored before anything is queued, so the queued UpdateTrace reads
                ' the latest byte.
                LastLogValue = DataUpdate
                ' The trace update is queued only when this is called from a thread other than the
                ' control's own thread; a call already on that thread stores the value but does
                ' not re-trace.
                If InvokeRequired Then BeginInvoke(New GhostTrace(AddressOf UpdateTrace))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes every cell's text and then its colour. If a refresh request arrives through
    ''' RemoteUpdateAll while this runs on the UI thread, it only sets bUpdateTriggered, and this
    ''' loop makes one more full pass.
    ''' </summary>
    Public Sub UpdateAll()

        ' The grid can be enabled here but is never disabled here, so once it is enabled a later
        ' refresh leaves it enabled.
        If RawDataStore.IsDataLoaded Or ParameterSpace.ApplicationStatus = ParameterSpace.AppRunMode.OfflineMapping Then
            If User_Object.ReadOnlyObj = False Then Enabled = True
        End If

        bUpdatingOnThisThread = True
        ' bUpdateTriggered is reset at the start of each pass, so only requests that arrive during
        ' the pass cause another one.
        Do
            bUpdateTriggered = False
            DisplayAll()
            DataGridColor()
        Loop While bUpdateTriggered

        bUpdatingOnThisThread = False
    End Sub

    ''' <summary>
    ''' Called by the data store when its data changes. Calls from other threads are queued to
    ''' UpdateAll; calls made while UpdateAll is running on this thread set a flag instead of
    ''' re-entering it.
    ''' </summary>
    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll

        If InvokeRequired Then
            BeginInvoke(New gridViewUpdate(AddressOf UpdateAll))
        Else
            ' A nested call here would repaint while the outer pass is still in progress; setting
            ' the flag defers the work to the outer loop instead.
            If bUpdatingOnThisThread Then
                bUpdateTriggered = True
            Else
                UpdateAll()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a typed value to every cell in SelList. The text is read as raw when Converted is
    ''' False, otherwise it is converted back to raw; either way it is clamped to Min and Max and
    ''' written as one undo step. The grid is redrawn afterwards, including when the text is not
    ''' numeric.
    ''' </summary>
    Protected Overloads Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)


        'need to get actual datagrid cell id!
        Dim CellVal As Double
        Dim index As Integer

        ' Control_PreviewKeyDown sets EscapePressed, so a cancelled edit only redraws the stored
        ' data and writes nothing.
        If EscapePressed Then
            DisplayAll()
            DataGridColor()
            EscapePressed = False
            Return
        End If

        ' Non-numeric text is not written; the redisplay below puts the stored value back into the
        ' cell.
        If IsNumeric(CurrentCell.Value) Then

            CellVal = CurrentCell.Value

            ' In raw mode the text is rounded to an integer with CInt, so typing 12.5 stores 12
            ' (CInt rounds halves to even).
            If Converted = False Then
                index = CInt(CellVal)
            Else
                Dim ConvertedValue As Double = CDbl(CurrentCell.Value)

                ' Keeps the converted value within ±10,000,000 before the single-precision
                ' conversion back to raw.
                If ConvertedValue > 10000000 Then ConvertedValue = 10000000
                If ConvertedValue < -10000000 Then ConvertedValue = -10000000

                index = ConvertBackToRaw(ConvertedValue)
                ' A conversion result of -1 returns straight away, without writing anything and
                ' without the redisplay at the end.
                If index = -1 Then Return
            End If

            ' Clamping happens before the undo command opens, so every cell receives the same
            ' clamped raw value.
            index = RawLimitCheck(index)

            ' All writes between CreateUndoCommand and FinishUndoCommand form one undo step, so
            ' one undo reverses the whole multi-cell edit.
            RawDataStore.CreateUndoCommand()

            For SelIndex As Integer = 0 To SelList.Count - 1
                SetData(SelList(SelIndex).XPos, SelList(SelIndex).YPos, index)

            Next

            RawDataStore.FinishUndoCommand("edit")

        End If

        DisplayAll()
        DataGridColor()

    End Sub


    ''' <summary>
    ''' Records the cells that the coming edit will fill: the edited cell first, then every other
    ''' selected cell, each only once.
    ''' </summary>
    Private Sub ELRALIXDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Me.CellBeginEdit
        SelList = New List(Of GridPairs)
        ' The current cell is added first, and the loop below skips it, so it never appears twice.
        SelList.Add(New GridPairs(CurrentCell.ColumnIndex, CurrentCell.RowIndex))

        For A As Integer = 0 To GetCellCount(DataGridViewElementStates.Selected) - 1
            If SelectedCells(A).ColumnIndex <> CurrentCell.ColumnIndex Or SelectedCells(A).RowIndex <> CurrentCell.RowIndex Then
                SelList.Add(New GridPairs(SelectedCells(A).ColumnIndex, SelectedCells(A).RowIndex))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A simple column/row pair giving a grid position; XPos is the column index and YPos is the
    ''' row index.
    ''' </summary>
    Public Class GridPairs

        Public XPos As Integer
        Public YPos As Integer

        Public Sub New(ByVal NewX As Integer, ByVal NewY As Integer)
            XPos = NewX
            YPos = NewY
        End Sub

    End Class

    ''' <summary>
    ''' Handles the editing shortcuts. Ctrl+V and Ctrl+C paste and copy; Ctrl+I, Ctrl+H and Ctrl+E
    ''' interpolate across the selection, horizontally, and vertically. PageUp and PageDown add to
    ''' the raw values of the selection, with Ctrl making the step ten times larger.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)


        Dim SendBase As Boolean = True
        Dim UseValue As Integer

        ' Single-type parameters step by 1 raw unit and all other types by 10; for example,
        ' Ctrl+PageUp adds 10 to a single and 100 to any other type.
        If (iParam.Type = Parameter.ECUDataType.ECUSingle) Or (iParam.Type = Parameter.ECUDataType.ECUSignedSingle) Then
            UseValue = 1
        Else
            UseValue = 10
        End If


        ' Requires Ctrl and no other modifier key; Ctrl+Shift combinations fall through to the
        ' base handler.
        If (ModifierKeys = Keys.Control) Then

            If (e.KeyCode = Keys.V) Then
                DataGridPaste()
                SendBase = False

            ElseIf (e.KeyCode = Keys.C) Then
                DataGridCopy()
                SendBase = False

            ElseIf (e.KeyCode = Keys.I) Then
                ' The interpolation shortcuts leave SendBase True, so the base DataGridView still
                ' processes these keys as well.
                DataGridInterp()

            ElseIf (e.KeyCode = Keys.H) Then
                DataGridInterpHori()

            ElseIf (e.KeyCode = Keys.E) Then
                DataGridInterpVert()

            ElseIf (e.KeyCode = Keys.PageUp) Then
                ' NoConv True makes DataModLoop add the step to raw values even when the grid is
                ' showing converted values.
                DataModified(10 * UseValue, "Add", True)
                SendBase = False
            ElseIf (e.KeyCode = Keys.PageDown) Then
                DataModified(-10 * UseValue, "Add", True)
                SendBase = False
            End If
        ElseIf (e.KeyCode = Keys.PageUp) Then
            DataModified(1 * UseValue, "Add", True)
            SendBase = False
        ElseIf (e.KeyCode = Keys.PageDown) Then
            DataModified(-1 * UseValue, "Add", True)
            SendBase = False
        End If
        ' Keys handled here are kept from the base DataGridView, so PageUp and PageDown do not
        ' also scroll or move the current cell.
        If SendBase Then MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Returns True only when values are shown converted and the conversion object's InvertRawVal
    ''' is set.
    ''' </summary>
    Private Function ConvertedInverted() As Object
        Dim CItmp As Boolean = False
        If Converted Then
            With iParam.GetConversionObject
                If .InvertRawVal Then
                    CItmp = True
                End If
            End With
        End If
        Return CItmp
    End Function

    ''' <summary>
    ''' Converts a value in display units to raw through ConvertNumberToRaw, after first narrowing
    ''' it to Single.
    ''' </summary>
    Public Function ConvertBackToRaw(ByVal ConvertedValue As Object) As Object
        Return iParam.GetConversionObject().ConvertNumberToRaw(CSng(ConvertedValue))
    End Function

    ''' <summary>
    ''' Clamps a raw value to the parameter's Min and Max; for example, with Max 255 a value of 300
    ''' becomes 255, and values already in range are returned as they are.
    ''' </summary>
    Public Function RawLimitCheck(ByVal RawValue As Object) As Object
        If RawValue > iParam.Max Then
            RawValue = iParam.Max
        ElseIf RawValue < iParam.Min Then
            RawValue = iParam.Min
        End If
        Return RawValue
    End Function

    ''' <summary>
    ''' Reads the raw value stored at (column, row) in the data store; the other grid code reads
    ''' cell data only through this method.
    ''' </summary>
    Public Function GetData(ByVal dgvcols As Integer, ByVal dgvrows As Integer) As Object
        Return RawDataStore.GetData(dgvcols, dgvrows)
    End Function

    Public Sub SetData(ByVal dgvcols As Integer, ByVal dgvrows As Integer, ByVal val As Integer)
        RawDataStore.SetData(dgvcols, dgvrows, val)
    End Sub

    ''' <summary>
    ''' Asks the store whether the cell at (column, row) is synced; DataGridColor and
    ''' DataGridColorSingleCell use the answer to choose the sync colour.
    ''' </summary>
    Public Function IsDataSynced(ByVal dgvcols As Integer, ByVal dgvrows As Integer) As Object
        Return RawDataStore.IsDataSynced(dgvcols, dgvrows)
    End Function

    ''' <summary>
    ''' Writes every cell's text from the store: raw values with no decimals, or converted values as
    ''' strings produced by the conversion object. Colours are not changed.
    ''' </summary>
    Public Sub DisplayAll()

        Dim Value As Single

        For ti As Integer = 0 To GridSizeX
            For tj As Integer = 0 To GridSizeY
                ' Converted is read for every cell, so toggling it followed by one call to this
                ' method switches the whole grid.
                If Not Converted Then
                    Value = GetData(ti, tj)
                    Rows(tj).Cells(ti).Value = Value.ToString("F0")
                Else
                    Value = GetData(ti, tj)
                    ' The raw value passes through a Single and CInt before conversion.
                    Rows(tj).Cells(ti).Value = iParam.GetConversionObject().ConvertRawToString(CInt(Value))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Recolours every cell, then draws the trace cell over the result. The colour for each cell is
    ''' chosen in this order: sync colour, mark colour, trail colour, then a value-scaled colour.
    ''' </summary>
    Public Sub DataGridColor()

        Dim Cell As Integer
        Dim max As Integer
        Dim min As Integer

        ' The store returns its current minimum and maximum raw values, which become the base and
        ' span for the scaled colours.
        RawDataStore.GetMinMax(min, max)

        Dim range As Integer = max - min

        'Set Colors in DataGridView !

        For tj As Integer = 0 To GridSizeX
            ' The sync check is skipped while the memory map is not initialised, so in that state
            ' every cell shows its data colours.
            For kj As Integer = 0 To GridSizeY
                If IsDataSynced(tj, kj) Or (Not ECUHardware.Version.IsMemoryMapInitialised) Then
                    ' A mark takes precedence over a trail, and both take precedence over the
                    ' value-scaled colour.
                    If (MarkFlags(tj, kj)) Then
                        Rows(kj).Cells(tj).Style.BackColor = UserPreferences.UserColours.GetMarkColour()
                    ElseIf (TrailFlags(tj, kj)) Then
                        Rows(kj).Cells(tj).Style.BackColor = UserPreferences.UserColours.GetTrailColour()
                    Else
                        ' The colour scale is built from the raw value, the store's minimum, and
                        ' its range.
                        Cell = GetData(tj, kj)
                        Rows(kj).Cells(tj).Style.BackColor = UserPreferences.UserColours.GetScalingColour(Cell, min, range)
                    End If
                Else
                    ' ECU data not synced
                    Rows(kj).Cells(tj).Style.BackColor = UserPreferences.UserColours.GetSyncColour()
                End If
                ' The text colour is derived from whatever background colour was just chosen.
                Rows(kj).Cells(tj).Style.ForeColor = UserPreferences.UserColours.GetFontColour(Rows(kj).Cells(tj).Style.BackColor)
            Next
        Next

        ' The trace cell is painted after the loop so it overrides mark, trail and sync colours
        ' alike.
        If TraceOn = True And TraceXValid = True And TraceYValid = True Then
            Rows(ThreeDYindex).Cells(ThreeDXindex).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
        End If

    End Sub

    ''' <summary>
    ''' Recolours a single cell with the same precedence as DataGridColor, so UpdateMainMapTrace can
    ''' move the trace without repainting the whole grid.
    ''' </summary>
    Public Sub DataGridColorSingleCell(CellCol As Object, CellRow As Object)
        Dim Cell As Integer
        Dim max As Integer
        Dim min As Integer

        ' If this cell is the current trace cell, it gets the trace colour and the method returns
        ' at once, leaving its text colour as it was.
        If (TraceOn And TraceXValid And TraceYValid) And (ThreeDXindex = CellCol) And (ThreeDYindex = CellRow) Then
            Rows(ThreeDYindex).Cells(ThreeDXindex).Style.BackColor = UserPreferences.UserColours.GetTraceColour()
            Exit Sub
        End If

        ' The minimum and maximum are fetched again for each call, so one repainted cell is scaled
        ' consistently with a full repaint.
        RawDataStore.GetMinMax(min, max)

        Dim range As Integer = max - min

        ''SetColors in DataGridView!

        If IsDataSynced(CellCol, CellRow) Or (Not ECUHardware.Version.IsMemoryMapInitialised) Then
            ' The colour is chosen in the same order as in the full repaint: mark, then trail,
            ' then value scale.
            If (MarkFlags(CellCol, CellRow)) Then
                Rows(CellRow).Cells(CellCol).Style.BackColor = UserPreferences.UserColours.GetMarkColour()
            ElseIf (TrailFlags(CellCol, CellRow)) Then
                Rows(CellRow).Cells(CellCol).Style.BackColor = UserPreferences.UserColours.GetTrailColour()
            Else
                Cell = GetData(CellCol, CellRow)
                Rows(CellRow).Cells(CellCol).Style.BackColor = UserPreferences.UserColours.GetScalingColour(Cell, min, range)
            End If
        Else
            ' ECU data not synced
            Rows(CellRow).Cells(CellCol).Style.BackColor = UserPreferences.UserColours.GetSyncColour()
        End If
        Rows(CellRow).Cells(CellCol).Style.ForeColor = UserPreferences.UserColours.GetFontColour(Rows(CellRow).Cells(CellCol).Style.BackColor)
    End Sub


#Region "Clipboard"

    ''' <summary>
    ''' Puts the selected cells on the clipboard in the formats that the DataGridView itself
    ''' produces, and does nothing when there is nothing to copy.
    ''' </summary>
    Public Sub DataGridCopy()
        If GetClipboardContent() IsNot Nothing Then
            Clipboard.SetDataObject(GetClipboardContent())
        End If
    End Sub

    ' DataGridPaste() Copies the Clipboard into the Selection, anchored to top left
    Public Sub DataGridPaste()
        Dim ClipText As String
        Dim ClipLine() As String
        Dim ClipCell() As String
        ' The number of selected cells; nothing is pasted when it is zero.
        Dim Cells As Integer = GetCellCount(DataGridViewElementStates.Selected)
        Dim TopRow As Integer
        Dim FirstCol As Integer
        Dim rowsBound As Integer
        Dim colsBound As Integer
        Dim i As String
        Dim j As String
        Dim clipNumValue As Double
        Dim val As Integer


        If (Cells > 0) Then

            ' The anchor is the last entry in SelectedCells; clipboard rows and columns are laid
            ' out from that cell.
            TopRow = SelectedCells(Cells - 1).RowIndex
            FirstCol = SelectedCells(Cells - 1).ColumnIndex
            rowsBound = Me.RowCount
            colsBound = Me.ColumnCount

            ' The clipboard text is expected as lines separated by CRLF, with values on each line
            ' separated by tabs.
            ClipText = My.Computer.Clipboard.GetText()

            ' RemoveEmptyEntries drops blank lines, so a trailing CRLF does not produce an extra
            ' row.
            ClipLine = ClipText.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            ' The whole paste becomes one undo step named "paste".
            RawDataStore.CreateUndoCommand()

            ' For example, with the anchor at column 2, row 1, the text "1<tab>2", CRLF, "3<tab>4"
            ' writes 1 and 2 to row 1 and 3 and 4 to row 2, in columns 2 and 3.
            For Each i In ClipLine
                ' Rows that run past the grid are skipped, but TopRow still advances, so later
                ' rows stay aligned with the clipboard.
                ClipCell = i.Split(CChar(vbTab))
                'For longer tables scrolls off the screen:
                If TopRow < rowsBound Then
                    For Each j In ClipCell
                        ' Values beyond the last column or that are not numeric are skipped, but
                        ' the column counter still advances, so the values after them stay in
                        ' their own columns.
                        If (FirstCol < colsBound) And (IsNumeric(j)) Then
                            If (Converted = False) Then
                                val = CInt(j)
                            ElseIf (Converted = True) Then
                                clipNumValue = CDbl(j)
                                ' Converted text is turned back into raw before clamping, the same
                                ' way as for a typed edit.
                                val = ConvertBackToRaw(clipNumValue)
                            End If
                            val = RawLimitCheck(val)
                            SetData(FirstCol, TopRow, val)
                        End If
                        FirstCol = FirstCol + 1
                    Next
                    ' Subtracting the number of values on the line returns the column counter to
                    ' the anchor column for the next line.
                    FirstCol = FirstCol - ClipCell.Length
                End If
                TopRow = TopRow + 1

            Next
            RawDataStore.FinishUndoCommand("paste")
            DisplayAll()
            DataGridColor()
        End If
    End Sub

    ''' <summary>
    ''' Interpolates each column of the selection's bounding box, running from the value in its top
    ''' row to the value in its bottom row, and writes every row except the bottom one. All columns
    ''' in the box are changed, even if only some of their cells were selected.
    ''' </summary>
    Public Sub DataGridInterpVert()

        Dim GridSize As Integer = GetCellCount(DataGridViewElementStates.Selected)
        Dim FirstIndex As Integer
        Dim LastIndex As Integer
        Dim dInkIndex As Double
        Dim InkIndex As Integer
        Dim InkValueTop As Integer
        Dim InkFromRow As Integer
        Dim InkToRow As Integer
        Dim val As Integer

        ' Fewer than three selected cells leaves the data unchanged.
        If GridSize <= 2 Then Exit Sub
        Dim highRow As Integer = 0
        Dim highCol As Integer = 0
        Dim lowRow As Integer = 10000
        Dim lowCol As Integer = 10000

        ' Finds the bounding box of the selection: its lowest and highest row and column indexes.
        For ti As Integer = 0 To GridSize - 1
            If SelectedCells(ti).RowIndex > highRow Then highRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).RowIndex < lowRow Then lowRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).ColumnIndex > highCol Then highCol = SelectedCells(ti).ColumnIndex
            If SelectedCells(ti).ColumnIndex < lowCol Then lowCol = SelectedCells(ti).ColumnIndex
        Next

        InkToRow = highRow - lowRow
        InkFromRow = highCol - lowCol
        RawDataStore.CreateUndoCommand()

        ' For example, top value 10 and bottom value 40 over rows 0 to 3 give a step of 30 / 3 =
        ' 10, so rows 0 to 2 get 10, 20 and 30, and row 3 keeps 40.
        For InkIndex = lowCol To highCol
            FirstIndex = 0

            ' The step is computed as a Double from the two end values before any cell in the
            ' column is changed.
            dInkIndex = (GetData(InkIndex, highRow) - GetData(InkIndex, lowRow)) / InkToRow
            InkValueTop = GetData(InkIndex, lowRow)
            ' The bottom row is left as it is because it is the end point of the line.
            For LastIndex = lowRow To highRow - 1
                val = CInt(InkValueTop + dInkIndex * FirstIndex)
                val = RawLimitCheck(val)
                SetData(InkIndex, LastIndex, val)
                FirstIndex = FirstIndex + 1
            Next
            ' No need to adjust last one

        Next
        RawDataStore.FinishUndoCommand("v interp")

        DisplayAll()
        DataGridColor()

    End Sub


    ''' <summary>
    ''' Interpolates each row of the selection's bounding box, running from its leftmost value to
    ''' its rightmost value, and writes every column except the rightmost.
    ''' </summary>
    Public Sub DataGridInterpHori()
        Dim GridSize As Integer = GetCellCount(DataGridViewElementStates.Selected)
        Dim FirstIndex As Integer
        Dim LastIndex As Integer
        Dim dInkIndex As Double
        Dim InkIndex As Integer
        Dim InkValueLeft As Integer
        Dim InkFromCol As Integer
        Dim InkToCol As Integer
        Dim val As Integer


        ' Fewer than three selected cells leaves the data unchanged.
        If GridSize <= 2 Then Exit Sub
        Dim highRow As Integer = 0
        Dim highCol As Integer = 0
        Dim lowRow As Integer = 10000
        Dim lowCol As Integer = 10000

        For ti As Integer = 0 To GridSize - 1
            If SelectedCells(ti).RowIndex > highRow Then highRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).RowIndex < lowRow Then lowRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).ColumnIndex > highCol Then highCol = SelectedCells(ti).ColumnIndex
            If SelectedCells(ti).ColumnIndex < lowCol Then lowCol = SelectedCells(ti).ColumnIndex
        Next
        InkToCol = highRow - lowRow
        InkFromCol = highCol - lowCol
        RawDataStore.CreateUndoCommand()

        ' Each row is handled on its own, using its left and right end values in the bounding box.
        For InkIndex = lowRow To highRow
            FirstIndex = 0
            ' For example, a left value of 0 and a right value of 30 over columns 0 to 3 give a
            ' step of 10, so columns 0 to 2 get 0, 10 and 20.
            dInkIndex = (GetData(highCol, InkIndex) - GetData(lowCol, InkIndex)) / (InkFromCol)
            InkValueLeft = CInt(GetData(lowCol, InkIndex))
            ' The rightmost column is the end point and is left as it is.
            For LastIndex = lowCol To highCol - 1
                val = CInt(InkValueLeft + dInkIndex * FirstIndex)
                val = RawLimitCheck(val)
                SetData(LastIndex, InkIndex, val)
                FirstIndex = FirstIndex + 1
            Next
            ' No need to adjust last one
        Next
        RawDataStore.FinishUndoCommand("h interp")

        DisplayAll()
        DataGridColor()

    End Sub

    ''' <summary>
    ''' Fills the selection's bounding box from its four corner values. It first interpolates the
    ''' left and right edge columns down from the top corners to the bottom corners, then
    ''' interpolates every row across from its left edge to its right edge.
    ''' </summary>
    Public Sub DataGridInterp()

        Dim GridSize As Integer = GetCellCount(DataGridViewElementStates.Selected)
        Dim FirstIndex As Integer
        Dim LastIndex As Integer
        Dim dInkIndex As Double
        Dim InkIndex As Integer

        ' Fewer than three selected cells leaves the data unchanged.
        If GridSize <= 2 Then Exit Sub

        ' Gather row limits
        Dim highRow As Integer = 0
        Dim highCol As Integer = 0
        Dim lowRow As Integer = 10000
        Dim lowCol As Integer = 10000

        Dim RowLeft As Integer
        Dim RowRight As Integer
        Dim startRowLeft As Integer
        Dim startRowRight As Integer
        Dim endRowLeft As Integer
        Dim InkToRow As Integer
        Dim InkFromCol As Integer
        Dim endRowRight As Integer

        Dim dInkRowLeft As Double
        Dim dInkRowRight As Double
        Dim InkValueLeft As Integer
        Dim InkValueRight As Integer


        For ti As Integer = 0 To GridSize - 1
            If SelectedCells(ti).RowIndex > highRow Then highRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).RowIndex < lowRow Then lowRow = SelectedCells(ti).RowIndex
            If SelectedCells(ti).ColumnIndex > highCol Then highCol = SelectedCells(ti).ColumnIndex
            If SelectedCells(ti).ColumnIndex < lowCol Then lowCol = SelectedCells(ti).ColumnIndex
        Next

        ' These spans are the row and column distances between opposite edges of the box; each
        ' interpolation step is a difference divided by one of them.
        InkToRow = highRow - lowRow
        InkFromCol = highCol - lowCol

        ' The four bounding-box corners. endRowLeft holds the bottom-left value and endRowRight the
        ' bottom-right value.
        startRowLeft = GetData(lowCol, lowRow)
        ' All four corner values are read before anything is written, so the edge pass works only
        ' from the original corners.
        startRowRight = GetData(highCol, lowRow)
        endRowLeft = GetData(lowCol, highRow)
        endRowRight = GetData(highCol, highRow)

        ' For example, with rows 0 to 2 and columns 0 to 3 and corners 0 (top left), 30 (top
        ' right), 60 (bottom left) and 90 (bottom right), both edge steps are 30. Row 1 then gets
        ' 30 on the left and 60 on the right, and the row pass fills it as 30, 40, 50, 60.
        dInkRowLeft = (endRowLeft - startRowLeft) / InkToRow
        dInkRowRight = (endRowRight - startRowRight) / InkToRow

        InkIndex = 1
        RawDataStore.CreateUndoCommand()

        ' Only the interior rows of the two edge columns are written; the corners keep their
        ' values.
        For LastIndex = lowRow + 1 To highRow - 1
            RowLeft = CInt(startRowLeft + InkIndex * dInkRowLeft)
            RowRight = CInt(startRowRight + InkIndex * dInkRowRight)
            RowLeft = RawLimitCheck(RowLeft)
            RowRight = RawLimitCheck(RowRight)
            SetData(lowCol, LastIndex, RowLeft)
            SetData(highCol, LastIndex, RowRight)
            InkIndex = InkIndex + 1
        Next

        ' This pass must run after the edge pass, because each row reads its left and right values
        ' back from the store after they have been written.
        For OuterLoop As Integer = lowRow To highRow
            FirstIndex = 0

            ' Could score based on whether one of these equals the other
            ' and set the others to be the same before o/i look

            dInkIndex = (GetData(highCol, OuterLoop) - GetData(lowCol, OuterLoop)) / (InkFromCol)
            ' The rightmost column keeps the value written by the edge pass, since the loop below
            ' stops one column before it.
            InkValueLeft = GetData(lowCol, OuterLoop)
            For LastIndex = lowCol To highCol - 1
                InkValueRight = CInt(InkValueLeft + dInkIndex * FirstIndex)
                InkValueRight = RawLimitCheck(InkValueRight)
                SetData(LastIndex, OuterLoop, InkValueRight)
                FirstIndex = FirstIndex + 1
            Next
        Next
        RawDataStore.FinishUndoCommand("interp")

        DisplayAll()
        DataGridColor()

    End Sub

    ''' <summary>
    ''' Applies Add, Scale or Fill with InputValue to every selected cell, clamps each result, and
    ''' records the whole change as one undo step named after the operation. The grid is redrawn
    ''' only if some cell was selected.
    ''' </summary>
    Public Sub DataModified(ByVal InputValue As Double, ByVal Operation As String, Optional ByRef NoConv As Boolean = False)

        Dim value As Integer
        ' Selecting the current cell first ensures it is included in the change, even if the
        ' selection had left it out.
        CurrentCell.Selected = True ' Trap for clean undo commands

        Dim Cells As Integer = GetCellCount(DataGridViewElementStates.Selected)

        If (Cells > 0) Then
            RawDataStore.CreateUndoCommand()
            For CellLoop As Integer = 0 To Cells - 1
                ' DataModLoop gives each cell's new raw value; in converted mode it works from the
                ' cell's displayed value.
                value = DataModLoop(NoConv, Operation, InputValue, SelectedCells(CellLoop))
                value = RawLimitCheck(value)
                SetData(SelectedCells(CellLoop).ColumnIndex, SelectedCells(CellLoop).RowIndex, value)
            Next
            RawDataStore.FinishUndoCommand(Operation)

            DisplayAll()
            DataGridColor()
        End If

    End Sub

    ''' <summary>
    ''' Calculates one cell's new raw value. In raw mode, or when NoConv is set, it uses integer
    ''' arithmetic on the stored value. Otherwise it uses floating-point arithmetic on the cell's
    ''' displayed value and converts the result back to raw.
    ''' </summary>
    Public Function DataModLoop(ByVal NoConv As Object, ByVal Operation As Object, ByVal InputValue As Object, ByVal Cell As Object)
        Dim valueToUse As Integer
        Dim ConvValue As Double
        Dim ReturnValue As Integer

        ' NoConv lets the PageUp and PageDown keys step raw values even while the grid is showing
        ' converted values.
        If Not Converted Or NoConv Then
            valueToUse = CInt(GetData(CInt(Cell.ColumnIndex), CInt(Cell.RowIndex)))
            Select Case Operation
                Case "Add"
                    ' InputValue is rounded with CInt, so adding 2.6 in raw mode adds 3.
                    ReturnValue = valueToUse + CInt(InputValue)
                Case "Scale"
                    ' Raw scaling also rounds the factor with CInt first; for example, a factor of
                    ' 1.4 becomes 1 and leaves the value unchanged.
                    ReturnValue = valueToUse * CInt(InputValue)
                Case "Fill"
                    ReturnValue = CInt(InputValue)
            End Select

        Else
            ' Reads the cell's text as a Double, so the result depends on what DisplayAll last
            ' wrote to the cell.
            ConvValue = Cell.Value
            Select Case Operation
                Case "Add"
                    ConvValue = ConvValue + InputValue
                Case "Scale"
                    ConvValue = ConvValue * InputValue
                Case "Fill"
                    ConvValue = InputValue
            End Select

            ' The result in display units is converted back to raw here; DataModified then clamps
            ' it.
            ReturnValue = ConvertBackToRaw(ConvValue)
        End If
        Return ReturnValue
    End Function
#End Region

#Region "Context Menu"

    ''' <summary>
    ''' Context-menu items and their text boxes. The constructor sets their text and adds them to
    ''' the menu, and the handlers below are connected to them through WithEvents.
    ''' </summary>
    Friend WithEvents GraphMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrailMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearTraceMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TraceMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScaleMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FillMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InterpMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InterpMenuItemV As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InterpMenuItemH As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearMarksMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkSelectedCellsMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualMarkTraceMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddStripTextBox As New System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ScaleStripTextBox As New System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FillStripTextBox As New System.Windows.Forms.ToolStripTextBox


    Public Sub ClearMarksMenuItem_Click(sender As Object, e As System.EventArgs) Handles ClearMarksMenuItem.Click
        MenuClearAllMarks()
    End Sub

    Public Sub MarkSelectedCellsMenuItem_Click(sender As Object, e As EventArgs) Handles MarkSelectedCellsMenuItem.Click
        MenuMarkSelection()
    End Sub

    Public Sub ManualMarkTraceMenuItem_Click(sender As Object, e As EventArgs) Handles ManualMarkTraceMenuItem.Click
        MenuMarkTrace()
    End Sub

    ''' <summary>
    ''' Clears the trail on this grid only, unlike the trace and trail toggles, which act on every
    ''' sibling grid.
    ''' </summary>
    Public Sub ClearTraceMenuItem_Click(sender As Object, e As System.EventArgs) Handles ClearTraceMenuItem.Click
        ClearAllTrailFlags()
        DataGridColor()

    End Sub

    ''' <summary>
    ''' Toggles the trace on every grid in the shared array, this one included. Each grid flips its
    ''' own state, so grids that differ stay out of step with each other.
    ''' </summary>
    Private Sub TraceMenuItem_Click(sender As Object, e As System.EventArgs) Handles TraceMenuItem.Click
        ' We need to get all the Escope.GridViews, test them for Tracing, then turn trace on or off

        For Each ELRALIXDataGridView As ELRALIXDataGridView In ELRALIXDataGridViews
            With ELRALIXDataGridView

                ' Each grid's menu text is updated by its own TraceOff or Trace_On.
                If .TraceOn = True Then
                    .TraceOff()
                Else
                    .Trace_On()
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Turning the trace off clears both valid flags, so a new X and Y must arrive before a trace
    ''' position is shown again.
    ''' </summary>
    Public Sub TraceOff()
        TraceOn = False
        TraceXValid = False
        TraceYValid = False
        TraceMenuItem.Text = "Trace On"
        'Hide old Datagridview trace position
        DataGridColor()
    End Sub

    ''' <summary>
    ''' Forcing the next log byte to be accepted lets the trace reappear without waiting for the
    ''' logged value to change.
    ''' </summary>
    Public Sub Trace_On()
        TraceOn = True
        ForceAcceptLogAddress = True
        TraceMenuItem.Text = "Trace Off"
    End Sub

    ''' <summary>
    ''' Turning the trail on does not repaint; trail cells appear as UpdateMainMapTrace records
    ''' them.
    ''' </summary>
    Public Sub Trail_On()
        TrailOn = True
        TrailMenuItem.Text = "Trail Off"
    End Sub

    ''' <summary>
    ''' Turning the trail off also discards every trail flag collected so far.
    ''' </summary>
    Public Sub TrailOff()
        TrailOn = False
        ClearAllTrailFlags()
        TrailMenuItem.Text = "Trail On"
        'Hide Old Datagridview trace position
        DataGridColor()
    End Sub

    ''' <summary>
    ''' Toggles the trail on every grid in the shared array, with each grid flipping its own state.
    ''' </summary>
    Private Sub TrailMenuItem_Click(sender As Object, e As System.EventArgs) Handles TrailMenuItem.Click
        ' We need to get all the Escope.GridViews, test them for Trailing, then turn trail on or off

        For Each ELRALIXDataGridView As ELRALIXDataGridView In ELRALIXDataGridViews
            With ELRALIXDataGridView

                If .TrailOn = True Then
                    .TrailOff()
                Else
                    .Trail_On()
                End If
            End With
        Next
    End Sub

    Private Sub SelectAllMenuItem_Click(sender As Object, e As System.EventArgs) Handles SelectAllMenuItem.Click
        SelectAll()
    End Sub

    ''' <summary>
    ''' Only the text is rewritten; colours come from raw values and do not depend on Converted.
    ''' </summary>
    Private Sub ConvertMenuItem_Click(sender As Object, e As System.EventArgs) Handles ConvertMenuItem.Click
        Converted = Not Converted
        DisplayAll()
    End Sub

    Private Sub CopyMenuItem_Click(sender As Object, e As System.EventArgs) Handles CopyMenuItem.Click
        DataGridCopy()
    End Sub

    Private Sub InterpMenuItem_Click(sender As Object, e As System.EventArgs) Handles InterpMenuItem.Click
        DataGridInterp()
    End Sub

    Private Sub InterpMenuItemH_Click(sender As Object, e As System.EventArgs) Handles InterpMenuItemH.Click
        DataGridInterpHori()
    End Sub

    Private Sub InterpMenuItemV_Click(sender As Object, e As System.EventArgs) Handles InterpMenuItemV.Click
        DataGridInterpVert()
    End Sub

    Private Sub PasteMenuItem_Click(sender As Object, e As System.EventArgs) Handles PasteMenuItem.Click
        DataGridPaste()
    End Sub

    ''' <summary>
    ''' Enter (ChrW(13)) with numeric text applies the typed value. NoConv is left False, so in
    ''' converted mode the value is in display units.
    ''' </summary>
    Private Sub AddStripTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles AddStripTextBox.KeyPress
        If (e.KeyChar = ChrW(13)) And IsNumeric(AddStripTextBox.Text) Then
            DataModified(CDbl(AddStripTextBox.Text), "Add")
        End If
    End Sub

    ''' <summary>
    ''' Enter with numeric text multiplies every selected cell by the typed factor.
    ''' </summary>
    Private Sub ScaleStripTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ScaleStripTextBox.KeyPress
        If (e.KeyChar = ChrW(13)) And IsNumeric(ScaleStripTextBox.Text) Then
            DataModified(CDbl(ScaleStripTextBox.Text), "Scale")
        End If
    End Sub

    ''' <summary>
    ''' Enter with numeric text sets every selected cell to the typed value.
    ''' </summary>
    Private Sub FillStripTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles FillStripTextBox.KeyPress
        If (e.KeyChar = ChrW(13)) And IsNumeric(FillStripTextBox.Text) Then
            DataModified(CDbl(FillStripTextBox.Text), "Fill")
        End If
    End Sub

#End Region

#Region "OwnerDraw DGV "

    ''' <summary>
    ''' Draws string cell text itself, without wrapping or trimming, so text that does not fit in
    ''' the cell is clipped instead of shortened. All other cell content is drawn by the default
    ''' painter.
    ''' </summary>
    Private Sub ELRALIXDataGridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles Me.CellPainting
        Dim handled As Boolean = False

        ' Header cells have a negative index and are left to the default painting.
        If ((e.RowIndex >= 0) AndAlso (e.ColumnIndex >= 0)) Then

            If e.Value IsNot Nothing AndAlso e.Value.[GetType]() = GetType(String) Then

                ' The background is drawn with the selection state, so selected cells keep their
                ' selection highlight.
                e.PaintBackground(e.CellBounds, (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected)

                Dim sf As New StringFormat(StringFormat.GenericDefault)
                sf.Trimming = StringTrimming.None
                sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap

                sf.LineAlignment = StringAlignment.Center

                ' Maps the cell style's middle-left and middle-right alignments to Near and Far;
                ' every other alignment is centred horizontally.
                sf.Alignment = If((e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft), StringAlignment.Near, If((e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight), StringAlignment.Far, StringAlignment.Center))

                Dim stSize = e.Graphics.MeasureString(DirectCast(e.Value, String), e.CellStyle.Font, e.CellBounds.Location, sf)

                If stSize.Width >= e.CellBounds.Width Then

                End If

                ' Selected cells use the selection text colour so the text stays readable on the
                ' highlight.
                Dim fontColor As SolidBrush
                If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                    fontColor = New SolidBrush(e.CellStyle.SelectionForeColor)
                Else
                    fontColor = New SolidBrush(e.CellStyle.ForeColor)
                End If

                ' The text is drawn inside a rectangle inset 2 pixels on each side of the cell
                ' bounds.
                e.Graphics.DrawString(DirectCast(e.Value, String), _
                                      e.CellStyle.Font, _
                                      fontColor, _
                                      New Rectangle(e.CellBounds.X + 2, e.CellBounds.Y + 2, e.CellBounds.Width - 4, e.CellBounds.Height - 4), sf)
                fontColor.Dispose()
                sf.Dispose()
            Else
                ' Values that are not strings are painted with every default paint part.
                e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            End If

            ' Marking the event handled stops the default painter from drawing over the custom
            ' text.
            e.Handled = True
            handled = True

        End If

        If Not handled Then
            e.Handled = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Stops memory notifications, store refreshes and auto-mark events from reaching a control
    ''' whose handle is gone.
    ''' </summary>
    Private Sub GridViewClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed

        ECUHardware.Memory.Deregister(Me)
        RawDataStore.DeleteView(CType(Me, ELRALIXView))
        ' This also removes the auto-mark callback and clears AutoMarkDelegate, so Finalize has no
        ' callback left to remove.
        SetAutoMarkStatus(False)

    End Sub

    ''' <summary>
    ''' Runs during garbage collection. It repeats the memory deregistration and removes the
    ''' auto-mark callback only if one is still held.
    ''' </summary>
    Protected Overrides Sub Finalize()

        ECUHardware.Memory.Deregister(Me)

        If AutoMarkDelegate IsNot Nothing Then
            ECUHardware.AutoMarkTool.RemoveAutoMarkNotifications(AutoMarkDelegate)
            AutoMarkDelegate = Nothing
        End If

        MyBase.Finalize()

    End Sub

    ''' <summary>
    ''' The grid-line colour shows which grid has focus: white when it loses focus and black when it
    ''' gains it.
    ''' </summary>
    Private Sub ELRALIXDataGridView_LostFocus(sender As Object, e As System.EventArgs) Handles MyBase.LostFocus
        MyBase.GridColor = Color.White
    End Sub

    Private Sub ELRALIXDataGridView_GotFocus(sender As Object, e As System.EventArgs) Handles MyBase.GotFocus
        MyBase.GridColor = Color.Black

        ' Clears the selection in every other grid in the shared array, so selection-based
        ' commands act on one grid only.
        For i As Integer = 0 To ELRALIXDataGridViews.Length - 1
            If ELRALIXDataGridViews(i) IsNot Me Then ELRALIXDataGridViews(i).ClearSelection()
        Next

    End Sub

    Private Sub ELRALIXDataGridView_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' On the first paint that has a current cell, that cell is deselected so the grid first
        ' appears with no highlighted cell.
        If (CurrentCell IsNot Nothing) AndAlso (OnFirstPaint) Then
            OnFirstPaint = False
            CurrentCell.Selected = False
        End If

    End Sub

    Private Sub GraphMenuItem_Click(sender As Object, e As System.EventArgs) Handles GraphMenuItem.Click
        Form1.ESLTV.ShowGraph(User_Object)
    End Sub

    Private Sub ELRALIXDataGridView_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        Dim ufont As Font

        ' Splits the height evenly among the rows, rounding down; for example, a height of 161
        ' with 8 rows gives each row 20 pixels.
        Dim iHeight As Integer = CInt(Math.Floor((Me.Height - 1) / Me.RowCount))
        Dim r As DataGridViewRow
        For Each r In Rows
            r.Height = iHeight
        Next

        ' Uses the first cell's font as the base if it has one, otherwise the default cell font.
        If Rows(0).Cells(0).Style.Font Is Nothing Then
            ufont = GetFontForTextBoxHeight(CInt(Me.Height / Me.RowCount), DefaultCellStyle.Font)
        Else
            ufont = GetFontForTextBoxHeight(CInt(Me.Height / Me.RowCount), Rows(0).Cells(0).Style.Font)
        End If

        ' Every cell in this grid gets the new font.
        For Each row In Rows
            For Each cell In row.Cells
                cell.Style.Font = ufont
            Next
        Next

        ' The same font is applied to every sibling grid, so they all share the size derived from
        ' this grid's row height.
        If ELRALIXDataGridViews IsNot Nothing Then
            For iESLDGVindex As Integer = 0 To ELRALIXDataGridViews.Length - 1
                For Each row In ELRALIXDataGridViews(iESLDGVindex).Rows
                    For Each cell In row.Cells
                        cell.Style.Font = ufont
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates a bold font in pixel units that fits a row of the given height. It removes 6 pixels
    ''' of padding and scales by the family's em height divided by its line spacing, because a
    ''' font's size sets its em height while rows must fit its line spacing.
    ''' </summary>
    Private Function GetFontForTextBoxHeight(ByVal TextBoxHeight As Integer, ByVal OriginalFont As Font) As Font
        Dim UserFontSize As Single = TextBoxHeight
        Dim NewDGVFontSize As Single
        Dim TestFont As Font = New Font(OriginalFont.FontFamily, OriginalFont.Size, OriginalFont.Style, GraphicsUnit.Pixel)
        Dim EmHeight As Single
        Dim LineSpacing As Single

        ' Heights below 10 are treated as 10 before the padding is subtracted.
        If UserFontSize < 10.0F Then UserFontSize = 10.0F

        EmHeight = TestFont.FontFamily.GetEmHeight(TestFont.Style)
        LineSpacing = TestFont.FontFamily.GetLineSpacing(TestFont.Style)
        ' For example, a 20-pixel row in a family whose line spacing is 1.15 times its em height
        ' gives (20 - 6) / 1.15, about 12.2 pixels.
        NewDGVFontSize = (UserFontSize - 6.0F) * EmHeight / LineSpacing

        ' The size never goes below 2 pixels.
        If NewDGVFontSize < 2.0F Then NewDGVFontSize = 2.0F

        TestFont = New Font(TestFont.FontFamily, NewDGVFontSize, FontStyle.Bold, GraphicsUnit.Pixel)

        Return TestFont

    End Function

#Region " Ink Trace "


    ''' <summary>
    ''' Clears every mark flag without repainting; MenuClearAllMarks clears them and repaints.
    ''' </summary>
    Private Sub ClearAllMarkFlags()
        For i As Integer = 0 To GridSizeX
            For j As Integer = 0 To GridSizeY
                MarkFlags(i, j) = False
            Next
        Next
    End Sub

    Public Sub MenuClearAllMarks()
        ClearAllMarkFlags()
        DataGridColor()
    End Sub

    ''' <summary>
    ''' Clears every trail flag without repainting; callers repaint afterwards.
    ''' </summary>
    Private Sub ClearAllTrailFlags()
        For i As Integer = 0 To GridSizeX
            For j As Integer = 0 To GridSizeY
                TrailFlags(i, j) = False
            Next
        Next
    End Sub

    Public Sub MenuClearTrail()
        ClearAllTrailFlags()
        DataGridColor()
    End Sub

    ''' <summary>
    ''' Sets the mark flag for each selected cell, using the cell's column and row indexes.
    ''' </summary>
    Private Sub MarkCurrentSelection()

        For TempIndex As Integer = 0 To GetCellCount(DataGridViewElementStates.Selected) - 1
            MarkFlags(SelectedCells(TempIndex).ColumnIndex, SelectedCells(TempIndex).RowIndex) = True
        Next
    End Sub

    Public Sub MenuMarkSelection()
        MarkCurrentSelection()
        DataGridColor()
    End Sub

    ''' <summary>
    ''' Marks the current trace cell when a full trace position exists; the mark appears at the next
    ''' full repaint.
    ''' </summary>
    Public Sub MenuMarkTrace()
        If TraceOn And TraceXValid And TraceYValid Then
            MarkFlags(ThreeDXindex, ThreeDYindex) = True
        End If
    End Sub

    ''' <summary>
    ''' Called through the delegate registered with the auto-mark tool. It marks the current trace
    ''' cell only while auto-marking and the trace are on and both axes are valid, and it does not
    ''' repaint.
    ''' </summary>
    Public Sub AutoMarkEvent() Implements AutoMarkSink.AutoMarkEvent
        If TraceOn And TraceXValid And TraceYValid And AutoMarkTraceOn Then
            MarkFlags(ThreeDXindex, ThreeDYindex) = True
        End If
    End Sub

    ''' <summary>
    ''' Does the same marking as AutoMarkEvent, but also requires loaded data, and returns whether a
    ''' cell was marked.
    ''' </summary>
    Private Function AutoMarkTrace() As Boolean
        If iParam.ParamdataStore.IsDataLoaded And TraceOn And AutoMarkTraceOn And TraceXValid And TraceYValid Then
            MarkFlags(ThreeDXindex, ThreeDYindex) = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Turning auto-marking on registers the callback with the auto-mark tool; turning it off
    ''' unregisters the callback and drops the delegate.
    ''' </summary>
    Public Sub SetAutoMarkStatus(ByVal TurnOn As Boolean)

        If TurnOn Then
            AutoMarkTraceOn = True
            ' An existing delegate is reused, so the object that is registered is the same one
            ' that is later passed for removal.
            If AutoMarkDelegate Is Nothing Then AutoMarkDelegate = New AutoMarkSink.CallbackAutoMarkEvent(AddressOf AutoMarkEvent)
            ECUHardware.AutoMarkTool.AddAutoMarkNotifications(AutoMarkDelegate)
        Else
            AutoMarkTraceOn = False
            ' Removal happens only if a delegate is held, so turning auto-marking off twice is
            ' harmless.
            If AutoMarkDelegate IsNot Nothing Then
                ECUHardware.AutoMarkTool.RemoveAutoMarkNotifications(AutoMarkDelegate)
                AutoMarkDelegate = Nothing
            End If
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Connects Escape detection to the editing control, which the DataGridView can reuse from one
    ''' edit to the next.
    ''' </summary>
    Private Sub ELRALIXDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Me.EditingControlShowing
        ' Removing the handler before adding it keeps exactly one handler attached, so one key
        ' press is never handled twice.
        RemoveHandler e.Control.PreviewKeyDown, AddressOf Control_PreviewKeyDown
        AddHandler e.Control.PreviewKeyDown, AddressOf Control_PreviewKeyDown
    End Sub

    ''' <summary>
    ''' Sets EscapePressed so that OnCellEndEdit discards the edit instead of writing it.
    ''' </summary>
    Private Sub Control_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            EscapePressed = True
        End If
    End Sub

End Class
