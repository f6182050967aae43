' The offline mapping jobs on one definition (Impreza97_8), chosen once through User Views > Load
' View; each test opens what it needs from the tree.
Public Class OfflineMappingTests
    ''' <summary>
    ''' xUnit builds a new instance for each fact, but ChooseDefinition exits once a definition is
    ''' loaded, so only the first fact to run picks row 1.
    ''' </summary>
    Public Sub New()
        ChooseDefinition(1)
    End Sub

    <Fact>
    Public Sub EditedCellReachesStoreAndMemoryAndUndoes()
        Dim Map As Parameter = ParameterSpace.Definition.GetParameter("Fuelling (AFR)")
        Open("Fuel Map")
        Dim View As ELRALIXDataGridView = Grid(Map)
        ' The map's bytes lie column by column, SizeY to a column: column 2, row 3 is 2 * SizeY +
        ' 3 bytes past the start (35 when SizeY is 16).
        Dim Address As Integer = Map.GetNumericAddress() + 2 * Map.SizeY + 3
        ' Before must be read only after the map's bytes have arrived, or it holds no loaded
        ' value.
        Assert.True(WaitFor(Function() Map.ParamdataStore.IsDataLoaded()))
        Dim Before As Integer = OnUi(Function() Map.ParamdataStore.GetData(2, 3))
        ' Row 3, column 2 in the grid is GetData(2, 3); an AFR of 10.0 is stored as raw 188.
        EditCell(View, 3, 2, "10.0")
        Assert.Equal(188, OnUi(Function() Map.ParamdataStore.GetData(2, 3)))
        Dim Memory As Func(Of Integer) = Function()
                                              Dim Value As Byte
                                              ECUHardware.Memory.GetKnownMemory(Address, Value)
                                              Return Value
                                          End Function
        ' Memory follows the store later, so it is polled rather than read once.
        Assert.True(WaitFor(Function() Memory() = 188))
        ' Undo and redo each must restore both the store, at once, and memory, after a wait.
        OnUi(Sub() Main.UndoToolStripMenuItem.PerformClick())
        Assert.Equal(Before, OnUi(Function() Map.ParamdataStore.GetData(2, 3)))
        Assert.True(WaitFor(Function() Memory() = Before))
        OnUi(Sub() Main.RedoToolStripMenuItem.PerformClick())
        Assert.Equal(188, OnUi(Function() Map.ParamdataStore.GetData(2, 3)))
        Assert.True(WaitFor(Function() Memory() = 188))
    End Sub

    <Fact>
    Public Sub InterpolateAndCtrlPageUpUndoInOneStep()
        Dim Map As Parameter = ParameterSpace.Definition.GetParameter("Fuelling (AFR)")
        Open("Fuel Map")
        Dim View As ELRALIXDataGridView = Grid(Map)
        ' Rows and columns 8 to 10: corners at 10.0 (188) and the left edge's middle at 12.0, which
        ' Interpolate sets twice, to the corners' 188.
        For Each Corner As Integer() In {New Integer() {8, 8}, New Integer() {8, 10}, New Integer() {10, 8}, New Integer() {10, 10}}
            EditCell(View, Corner(0), Corner(1), "10.0")
        Next
        EditCell(View, 9, 8, "12.0")
        ' Edge is the raw value that 12.0 gave column 8, row 9, the middle of the block's left
        ' edge.
        Dim Edge As Integer = OnUi(Function() Map.ParamdataStore.GetData(8, 9))
        OnUi(Sub()
                 View.ClearSelection()
                 ' Cell \ 3 picks the row and Cell Mod 3 the column: Cell 4 selects row 9, column
                 ' 9, the block's centre.
                 For Cell As Integer = 0 To 8
                     View.Rows(8 + Cell \ 3).Cells(8 + Cell Mod 3).Selected = True
                 Next
                 MenuItem(View, "Interpolate").PerformClick()
             End Sub)
        Assert.Equal(188, OnUi(Function() Map.ParamdataStore.GetData(8, 9)))
        ' One Undo returns the edge to Edge, so Interpolate counts as a single undo step.
        OnUi(Sub() Main.UndoToolStripMenuItem.PerformClick())
        Assert.Equal(Edge, OnUi(Function() Map.ParamdataStore.GetData(8, 9)))

        ' Ctrl+PageUp adds ten raw steps as one undo step. Control.ModifierKeys reads Mono's key
        ' state table, where the Ctrl key is held down here.
        EditCell(View, 12, 12, "10.0")
        ' The table is fetched on the UI thread through non-public static and instance fields of
        ' Mono's XplatUIX11 keyboard.
        Dim KeyStates As Byte() = OnUi(Function()
                                           Dim Keyboard As Object = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
                                           Return Keyboard.GetType().GetField("key_state_table", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Keyboard)
                                       End Function)
        OnUi(Sub()
                 View.ClearSelection()
                 ' &H80 marks the key as down; it is cleared straight after so that no later step
                 ' sees Ctrl still held.
                 KeyStates(Keys.ControlKey) = &H80
                 Raise(View, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.PageUp))
                 KeyStates(Keys.ControlKey) = 0
             End Sub)
        ' Starting from 188, ten raw steps give 198; a single Undo returns to 188.
        Assert.Equal(198, OnUi(Function() Map.ParamdataStore.GetData(12, 12)))
        OnUi(Sub() Main.UndoToolStripMenuItem.PerformClick())
        Assert.Equal(188, OnUi(Function() Map.ParamdataStore.GetData(12, 12)))
    End Sub

    <Fact>
    Public Sub PasteButtonFillsTheGridUnderTheCursor()
        Dim Map As Parameter = ParameterSpace.Definition.GetParameter("Fuelling (AFR)")
        Open("Fuel Map")
        Dim View As ELRALIXDataGridView = Grid(Map)
        OnUi(Sub()
                 ' A small window, with the cursor 10 pixels inside the grid's bottom-left corner,
                 ' puts the grid under the cursor for the paste button.
                 View.FindForm().Bounds = New Drawing.Rectangle(0, 0, 400, 300)
                 View.Focus()
                 View.ClearSelection()
                 View.Rows(14).Cells(1).Selected = True
                 Cursor.Position = View.PointToScreen(New Drawing.Point(10, View.Height - 10))
                 Clipboard.SetText("10.0")
                 Main.PasteToolStripButton.PerformClick()
             End Sub)
        ' The paste lands on the selected cell, column 1, row 14, as raw 188.
        Assert.Equal(188, OnUi(Function() Map.ParamdataStore.GetData(1, 14)))
    End Sub

    <Fact>
    Public Sub VerticalAxisLabelIsDrawnCentred()
        Dim Table As UserObject = Open("MAF Calibration")
        Dim Inked As List(Of Integer) = Nothing
        ' The label is painted into a white bitmap of its own size; Inked collects every pixel row
        ' with any pixel darker than half brightness.
        Dim Height As Integer = OnUi(Function()
                                         Dim Label As RotatedLabel = CType(Table.GetGrid(), GridViewObject).Tablelayoutpanels.Controls.OfType(Of RotatedLabel)().Single()
                                         Dim Picture As New Drawing.Bitmap(Label.Width, Label.Height)
                                         Using Graphics As Drawing.Graphics = Drawing.Graphics.FromImage(Picture)
                                             Graphics.Clear(Drawing.Color.White)
                                             Raise(Label, "OnPaint", New PaintEventArgs(Graphics, Label.ClientRectangle))
                                         End Using
                                         Inked = Enumerable.Range(0, Picture.Height).Where(Function(Y) Enumerable.Range(0, Picture.Width).Any(Function(X) Picture.GetPixel(X, Y).GetBrightness() < 0.5)).ToList()
                                         Return Label.Height
                                     End Function)
        ' For example, inked rows 40 to 80 in a 120-high label give a middle offset of 60 - 60 =
        ' 0, inside the allowed -10 to 10.
        Assert.NotEmpty(Inked)
        ' Centred: the text's middle is nearer the label's middle than a quarter of the text's length.
        Assert.InRange((Inked.First() + Inked.Last()) / 2 - Height / 2, (Inked.First() - Inked.Last()) / 4, (Inked.Last() - Inked.First()) / 4)
    End Sub

    <Fact>
    Public Sub GraphButtonOpensTheChart()
        Dim Map As UserObject = Open("Boost Limit")
        OnUi(Sub() CType(Map.GetGrid(), GridViewObject).Graph.PerformClick())
        ' The chart must be an MDI child titled Boost Limit whose first series has 16 points.
        Assert.True(OnUi(Function() Main.MdiChildren.OfType(Of ELRALIXChartView)().Any(Function(Chart) Chart.Text = "Boost Limit" AndAlso Chart.Chart1.Series(0).Points.Count = 16)))
    End Sub

    <Fact>
    Public Sub GridMenuActsOnEveryOpenGrid()
        Open("Fuel Map")
        Open("Boost Limit")
        Dim Map As ELRALIXDataGridView = Grid(ParameterSpace.Definition.GetParameter("Fuelling (AFR)"))
        ' Grids is taken once, so each toggle below must act on these same grid objects.
        Dim Grids As List(Of ELRALIXDataGridView) = OnUi(Function() CType(ParameterSpace.Definition.GetAllDGVs(), List(Of ELRALIXDataGridView)))
        Assert.True(Grids.Count >= 4)
        ' Each click flips the menu item's text and every grid's flag; a second click restores
        ' both.
        OnUi(Sub() Main.TraceOffToolStripMenuItem.PerformClick())
        Assert.Equal("Trace On", Main.TraceOffToolStripMenuItem.Text)
        Assert.True(Grids.All(Function(View) Not View.TraceOn))
        OnUi(Sub() Main.TraceOffToolStripMenuItem.PerformClick())
        Assert.Equal("Trace Off", Main.TraceOffToolStripMenuItem.Text)
        Assert.True(Grids.All(Function(View) View.TraceOn))
        OnUi(Sub() Main.TrailOnToolStripMenuItem.PerformClick())
        Assert.Equal("Trail On", Main.TrailOnToolStripMenuItem.Text)
        Assert.True(Grids.All(Function(View) Not View.TrailOn))
        OnUi(Sub() Main.TrailOnToolStripMenuItem.PerformClick())
        Assert.Equal("Trail Off", Main.TrailOnToolStripMenuItem.Text)
        Assert.True(Grids.All(Function(View) View.TrailOn))
        ' A trace that moves leaves a trail on the cell it left; Clear Trail takes it off.
        Dim Trail As Drawing.Color = UserPreferences.UserColours.GetTrailColour()
        ' Moving the trace from (0, 0) to (1, 1) leaves the trail colour on the cell at row 0,
        ' column 0.
        OnUi(Sub()
                 Map.UpdateMainMapTrace(0, 0)
                 Map.UpdateMainMapTrace(1, 1)
             End Sub)
        Assert.Equal(Trail, OnUi(Function() Map.Rows(0).Cells(0).Style.BackColor))
        OnUi(Sub() Main.ClearTrailToolStripMenuItem.PerformClick())
        Assert.NotEqual(Trail, OnUi(Function() Map.Rows(0).Cells(0).Style.BackColor))
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Main.BeginInvoke(New Action(Sub() Main.AboutToolStripMenuItem.PerformClick()))
        Assert.Equal("ELRALIX Live Mapping Utility Version : " & GetType(Form1).Assembly.GetName().Version.ToString() & Chr(13) & "Copyright ELRALIX 2011", CloseMessageBox())
    End Sub

    ''' <summary>
    ''' Values flattens a map row by row: Cell Mod SizeX is the column and Cell \ SizeX the row, so
    ''' with SizeX 16, Cell 17 is column 1, row 1.
    ''' </summary>
    Private Function Values(ByVal Description As String) As Integer()
        Dim Store As ParamDataStore = CType(ParameterSpace.Definition.GetParameter(Description), Parameter).ParamdataStore
        Return OnUi(Function() Enumerable.Range(0, Store.iParam.SizeX * Store.iParam.SizeY).Select(Function(Cell) Store.GetData(Cell Mod Store.iParam.SizeX, Cell \ Store.iParam.SizeX)).ToArray())
    End Function

    <Fact>
    Public Sub SavedFileLoadsTheChosenValidObjects()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "OfflineMappingTests.txt")
        ' The save waits, up to 30 seconds, until ECUHardware.Memory.IsBkgdlDone reports True.
        Assert.True(WaitFor(Function() ECUHardware.Memory.IsBkgdlDone(), 30000))
        FileOk(Main.SaveFileDialog1, FileName)
        Dim Lines As List(Of String) = IO.File.ReadAllLines(FileName).ToList()
        Assert.Equal(New String() {"ELRALIX Parameter File", "Version: 1.0", "Definition: Impreza97_8", "ELRALIXVersion: 0.6", "SSMVersion: A30113"}, Lines.Take(5))
        Assert.StartsWith("DateStamp: ", Lines.Last())
        ' Writable lists, in the collection's order, each user object that isn't read-only, isn't
        ' a log parameter and isn't Total Ignition Map; the file's Object lines must match it
        ' exactly.
        Dim Writable As IEnumerable(Of String) = CType(ParameterSpace.Definition.GetUserObjects(), Collection).Cast(Of UserObject)().Where(Function(Item) Not Item.ReadOnlyObj AndAlso Item.Type <> UserObject.UserObjectType.LogParam AndAlso Item.Name <> "Total Ignition Map").Select(Function(Item) "Object: " & Item.Name)
        Assert.Equal(Writable, Lines.Where(Function(Line) Line.StartsWith("Object: ")))
        Dim FuelMap As Integer() = Values("Fuelling (AFR)")
        ' The line after a Parameter header holds the map's first 16 values in row-by-row order,
        ' joined by a comma and a space.
        Assert.Equal(String.Join(", ", FuelMap.Take(16)), Lines(Lines.IndexOf("Parameter: Fuelling (AFR)") + 1))

        ' Edited: Fuel Enrichment (to be chosen), Idle (left unchosen), Fuel Map (a value out of range).
        Lines(Lines.IndexOf("Parameter: Fuel Enrichment (IAT)") + 1) = String.Join(", ", Enumerable.Repeat(100, 16))
        Lines(Lines.IndexOf("Parameter: Engine Speed Target at Idle (Coolant Temp)") + 1) = String.Join(", ", Enumerable.Repeat(50, 16))
        ' 300 can't fit in a byte, so the file's Fuel Map is expected to be greyed as invalid.
        Lines(Lines.IndexOf("Parameter: Fuelling (AFR)") + 1) = "300, " & String.Join(", ", Enumerable.Repeat(77, 15))
        IO.File.WriteAllLines(FileName, Lines)
        ' Idle is kept from before the load to show that an edited but unchosen object stays as it
        ' was.
        Dim Idle As Integer() = Values("Engine Speed Target at Idle (Coolant Temp)")
        Dim Dialog As UserObjectSelect = LoadFile(FileName)
        Dim Marked As Drawing.Color = Nothing
        Dim Chosen As String() = OnUi(Function()
                                          ' The colour is read before ClearAll, while the item
                                          ' still shows how the load judged it.
                                          Marked = Dialog.UserObjectListView.FindItemWithText("Fuel Map").ForeColor
                                          Dialog.ClearAllBtn.PerformClick()
                                          ' Checking the greyed Fuel Map is undone by
                                          ' UserObjectSelect's ItemChecked handler, so only Fuel
                                          ' Enrichment stays checked.
                                          Dialog.UserObjectListView.FindItemWithText("Fuel Map").Checked = True
                                          Dialog.UserObjectListView.FindItemWithText("Fuel Enrichment").Checked = True
                                          Dim Checked As String() = Dialog.UserObjectListView.CheckedItems.Cast(Of ListViewItem)().Select(Function(Item) Item.Text).ToArray()
                                          Dialog.ParamSelectButton.PerformClick()
                                          Return Checked
                                      End Function)
        Assert.Equal(Drawing.Color.Gray, Marked)
        Assert.Equal(New String() {"Fuel Enrichment"}, Chosen)
        ' Only the chosen object takes the file's values; Idle and the Fuel Map keep theirs.
        Assert.Equal(Enumerable.Repeat(100, 16), Values("Fuel Enrichment (IAT)"))
        Assert.Equal(Idle, Values("Engine Speed Target at Idle (Coolant Temp)"))
        Assert.Equal(FuelMap, Values("Fuelling (AFR)"))
    End Sub

    <Fact>
    Public Sub ErrorTableShowsLoadedErrorBytesAsCodes()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "OfflineMappingErrors.txt")
        ' 92B Errors holds 5 and DD4 Errors holds 1; the view is expected to list two current
        ' codes and one stored code from them.
        IO.File.WriteAllLines(FileName, {"ELRALIX Parameter File", "Version: 1.0", "Definition: Impreza97_8", "Object: SSM Error Table", "Parameter: 92B Errors", "5", "", "Parameter: DD4 Errors", "1", ""})
        Open("SSM Error Table")
        Dim View As ESLSSMErrorView = OnUi(Function() Main.MdiChildren.OfType(Of ESLSSMErrorView)().First())
        ' The view's own first reads are answered (its bar is full) before the file is chosen, as
        ' a user sees; offline, a read of these volatile bytes answers 0.
        Assert.True(WaitFor(Function() View.pbLoading.Value = View.pbLoading.Maximum))
        Dim Dialog As UserObjectSelect = LoadFile(FileName)
        OnUi(Sub() Dialog.ParamSelectButton.PerformClick())
        ' The lists fill asynchronously, so both counts are polled together.
        Assert.True(WaitFor(Function() View.lbCurrentCodes.Items.Count = 2 AndAlso View.lbStoredCodes.Items.Count = 1))
        Assert.Equal(New String() {"(21) Engine Coolant Temperature Sensor Fault", "(23) Mass Air Flow Sensor Fault"}, OnUi(Function() View.lbCurrentCodes.Items.Cast(Of String)().ToArray()))
        Assert.Equal("(21) Engine Coolant Temperature Sensor Fault", OnUi(Function() View.lbStoredCodes.Items(0)))
    End Sub
End Class
