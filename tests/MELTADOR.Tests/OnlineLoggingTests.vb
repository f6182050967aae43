' The online jobs on an ELRALIX 97/98 ECU (the stand-in), started behind the cable check. Each test
' sets the image bytes it reads and ticks the channels it logs, so the order does not matter.
Public Class OnlineLoggingTests
    ''' <summary>
    ''' FindNode matches the whole node text, so these must equal the tree labels exactly; with 25
    ''' rpm per count, raw 120 shows as 3000 and raw 140 as 3500.
    ''' </summary>
    Private Const EngineSpeed As String = "Engine Speed (25 rpm)"
    Private Const KnockCount As String = "Cyclical Knock Count"

    'OpenGauge: logs Engine Speed at 120 (3000 rpm) and selects it in the log tree, which opens its gauge
    Private Function OpenGauge() As ELRALIXDigitalLogView
        D2XX_Unit_NET.ECU.Image(&HF38) = 120
        TickChannels(EngineSpeed, KnockCount)
        StartLog()
        OnUi(Sub() Main.ESLTVLog.SelectedNode = FindNode(Main.ESLTVLog.Nodes, EngineSpeed))
        ' Single throws unless exactly one Engine Speed gauge window is open.
        Return OnUi(Function() Main.MdiChildren.OfType(Of ELRALIXDigitalLogView)().Single(Function(View) View.iUserObj.Name = EngineSpeed))
    End Function

    Private Function OpenGrid(ByVal Name As String) As ELRALIXDataGridView
        StartOnline()
        OnUi(Sub()
                 Main.ESLTV.SelectedNode = FindNode(Main.ESLTV.Nodes, Name)
                 ' Enter on the selected map node opens its grid window.
                 Raise(Main.ESLTV, "OnKeyDown", New KeyEventArgs(Keys.Enter))
             End Sub)
        Dim Grid As ELRALIXDataGridView = Nothing
        Assert.True(WaitFor(Function()
                                ' A grid counts only once it has a parent and its form's Tag names
                                ' the map; the wait allows up to 20000 ms for its data to load.
                                Grid = CType(ParameterSpace.Definition.GetAllDGVs(), List(Of ELRALIXDataGridView)).FirstOrDefault(Function(Each1) Each1.Parent IsNot Nothing AndAlso Each1.FindForm().Tag.Name = Name)
                                Return Grid IsNot Nothing AndAlso Grid.RawDataStore.IsDataLoaded()
                            End Function, 20000))
        Return Grid
    End Function

    <Fact>
    Public Sub MapGridShowsTheEcuBytesAndWritesAnEdit()
        Dim Grid As ELRALIXDataGridView = OpenGrid("Load Limit")
        ' Column 2 shows the byte at 0x18B2, which the test image holds as 110, so it reads 55.0;
        ' the same halving puts 60.0 in column 3 into 0x18B3 as 120.
        Assert.True(WaitFor(Function() CStr(Grid.Rows(0).Cells(2).Value) = "55.0"))
        EditCell(Grid, 0, 3, "60.0")
        Assert.True(WaitFor(Function() D2XX_Unit_NET.ECU.Image(&H18B3) = 120))
        ' The cell must have left the sync colour and also be reported as synced, so the write
        ' went to the ECU and the display caught up.
        Assert.True(WaitFor(Function() Grid.Rows(0).Cells(3).Style.BackColor <> UserPreferences.UserColours.GetSyncColour() And Grid.IsDataSynced(3, 0)))
        Assert.Equal("60.0", OnUi(Function() CStr(Grid.Rows(0).Cells(3).Value)))
    End Sub

    <Fact>
    Public Sub TickingChannelsFillsTheEcuLogTable()
        TickChannels(EngineSpeed, KnockCount)
        Dim Table As Byte() = D2XX_Unit_NET.ECU.Image.Skip(&H4080).Take(6).ToArray()
        Assert.Equal(New Byte() {&H38, &HF, &H31, &HF, &HFF, &HFF}, Table)
        ' Two ticked channels give a log table length of 2.
        Assert.Equal(2, ECUHardware.DataLog.LogTable.GetCurrentLength())
        StartLog()
        ' Stopping the log leaves logging off for whichever test runs next.
        OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
    End Sub

    <Fact>
    Public Sub LogRecordsLinesAndSavesThemAsCsv()
        D2XX_Unit_NET.ECU.Image(&HF38) = 120
        D2XX_Unit_NET.ECU.Image(&HF31) = 3
        TickChannels(EngineSpeed, KnockCount)
        StartLog()
        Threading.Thread.Sleep(500)
        OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
        Assert.True(WaitFor(Function() Main.ToolStripStatusLabel3.Text = "Logging Off"))
        Dim CsvFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "OnlineLoggingTests.csv")
        ' The stored log goes to a temp file, which is deleted once read, so nothing is left
        ' behind.
        ECUHardware.DataLog.LogStore.WriteLogToFile(CsvFile)
        Dim Lines As String() = IO.File.ReadAllLines(CsvFile)
        IO.File.Delete(CsvFile)
        ' The header uses each channel's log name and unit, not its tree label.
        Assert.Equal("Time, Engine Speed (RPM), Knock Event Counter", Lines(0))
        Assert.True(Lines.Length > 3)
        ' Every data line ends with 3000, which is 120 times 25 rpm, and the raw knock count of 3.
        Assert.All(Lines.Skip(1), Sub(Line) Assert.EndsWith(", 3000, 3", Line))
    End Sub

    <Fact>
    Public Sub ChannelGaugeFollowsTheEcuValue()
        Dim Gauge As ELRALIXDigitalLogView = OpenGauge()
        Try
            Assert.True(WaitFor(Function() Gauge.Label1.Text = "3000"))
            ' Changing the image byte while logging runs must reach the gauge label through the
            ' next poll.
            D2XX_Unit_NET.ECU.Image(&HF38) = 140
            Assert.True(WaitFor(Function() Gauge.Label1.Text = "3500"))
            ' Convert with the limit box emptied shows the maximum raw, then converted again.
            OnUi(Sub()
                     Gauge.TextBox1.Text = ""
                     MenuItem(Gauge, "Convert").PerformClick()
                 End Sub)
            ' Convert with an empty limit box shows the largest raw value seen, 140; converting
            ' again gives 140 × 25 = 3500.
            Assert.Equal("140", OnUi(Function() Gauge.Label3.Text))
            OnUi(Sub() MenuItem(Gauge, "Convert").PerformClick())
            Assert.Equal("3500", OnUi(Function() Gauge.Label3.Text))
        Finally
            OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
        End Try
    End Sub

    <Fact>
    Public Sub GaugeGraphChartsTheLoggedValue()
        Dim Gauge As ELRALIXDigitalLogView = OpenGauge()
        Try
            Assert.Equal(New String() {"Convert", "Set Limit", "Graph", "Reset Limits"}, OnUi(Function() Gauge.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Select(Function(Item) Item.Text).ToArray()))
            OnUi(Sub() MenuItem(Gauge, "Graph").PerformClick())
            ' Graph opens exactly one chart window; its first series is the one watched.
            Dim Chart As ELRALIXLogView = OnUi(Function() Main.MdiChildren.OfType(Of ELRALIXLogView)().Single())
            Dim Points = Chart.Chart1.Series(0).Points
            ' The chart plots raw bytes, 120 and then 140, not converted rpm.
            Assert.True(WaitFor(Function() Points.Any(Function(Point) Point.YValue = 120)))
            D2XX_Unit_NET.ECU.Image(&HF38) = 140
            Assert.True(WaitFor(Function() Points.Any(Function(Point) Point.YValue = 140)))
            ' Graph again, once the legend shows the latest value, adds no second series.
            OnUi(Sub() MenuItem(Gauge, "Graph").PerformClick())
            Assert.Equal(1, OnUi(Function() Chart.Chart1.Series.Count))
        Finally
            OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
        End Try
    End Sub

    <Fact>
    Public Sub ConnectionTypeIsStoredAndShown()
        ' Connection type is enabled only once a session is online, so the session is started
        ' first.
        StartOnline()
        OnUi(Sub() Main.ToolsToolStripMenuItem.PerformClick())
        Assert.True(OnUi(Function() Main.ConnectionTypeToolStripMenuItem.Enabled))
        Dim Registry As New RegistryHandler
        Try
            OnUi(Sub() Main.CurrentMapToolStripMenuItem.PerformClick())
            Assert.True(OnUi(Function() Main.CurrentMapToolStripMenuItem.Checked And Not Main.MapNToolStripMenuItem.Checked))
            ' The Current Map choice is kept in the registry under CurrentMap, as well as in the
            ' menu checks.
            Assert.True(Registry.ReadSubKey("CurrentMap"))
            Assert.True(WaitFor(Function() Main.ToolStripStatusLabel1.Text = "Connect: CURRENT Map 97-98 ELRALIX"))
        Finally
            ' Map 1 is restored in Finally, so a failed assertion does not leave Current Map
            ' selected for other tests.
            OnUi(Sub() Main.MapNToolStripMenuItem.PerformClick())
        End Try
        Assert.True(OnUi(Function() Main.MapNToolStripMenuItem.Checked And Not Main.CurrentMapToolStripMenuItem.Checked))
        Assert.False(Registry.ReadSubKey("CurrentMap"))
        Assert.True(WaitFor(Function() Main.ToolStripStatusLabel1.Text = "Connect: Map 1 97-98 ELRALIX"))
    End Sub

    <Fact>
    Public Sub KnockCounterChangeMarksTheTraceCell()
        D2XX_Unit_NET.ECU.Image(&HF38) = 120
        D2XX_Unit_NET.ECU.Image(&HF31) = 3
        Dim Grid As ELRALIXDataGridView = OpenGrid("Load Limit")
        ' Auto mark trace must be switched on before logging starts, so that knock changes can be
        ' marked.
        OnUi(Sub() CType(Grid.FindForm(), GridViewObject).AutoMarkTraceBtn.PerformClick())
        TickChannels(EngineSpeed, KnockCount)
        StartLog()
        ' 120 of 256 over 16 cells: the trace sits on cell 8.
        Assert.True(WaitFor(Function() Grid.Rows(0).Cells(8).Style.BackColor = UserPreferences.UserColours.GetTraceColour()))
        ' The knock count rises from 3 to 4 while the trace sits on cell 8; the sleep lets a poll
        ' see the change.
        D2XX_Unit_NET.ECU.Image(&HF31) = 4
        Threading.Thread.Sleep(500)
        OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
        OnUi(Sub() Main.TraceOffToolStripMenuItem.PerformClick())
        ' Once logging stops and the trace is turned off, the cell that was under the trace when
        ' the knock rose keeps the mark colour.
        Assert.Equal(UserPreferences.UserColours.GetMarkColour(), OnUi(Function() Grid.Rows(0).Cells(8).Style.BackColor))
    End Sub
End Class
