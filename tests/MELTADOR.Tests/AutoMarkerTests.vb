''' <summary>
''' Checks auto-marking on the knock counter two ways: one fact feeds an AutoMarker timed log lines
''' and counts the sink's callbacks to pin down the change rule, its hold-off and duplicate and
''' removed sinks; the other records a log through the program's store with auto-mark trace on and
''' expects the grid's trace cell to keep the mark colour.
''' </summary>
Public Class AutoMarkerTests
    Private Const KnockAddress As Integer = &HF31

    ''' <summary>
    ''' Every line carries the same 0x1000 entry, so only the knock value and the timestamp differ
    ''' from line to line.
    ''' </summary>
    Private Shared Function Line(TimeStamp As Integer, Value As Byte) As LogLine
        Dim NewLine As New LogLine
        NewLine.AddLogEntry(&H1000, 7, True)
        NewLine.AddLogEntry(KnockAddress, Value, True)
        NewLine.SetLineTimeStamp(TimeStamp)
        Return NewLine
    End Function

    <Fact>
    Public Sub MarksOncePerChangeOutsideTheHoldOffAndStopsWhenTheSinkIsRemoved()
        Dim Marker As New AutoMarker
        Dim Marks As Integer = 0
        Dim Sink As New AutoMarkSink.CallbackAutoMarkEvent(Sub() Marks += 1)
        Marker.SetAutoMarkRule(KnockAddress, AutoMarker.AutoMarkRuleType.RuleChanges, 1000, 0)
        Marker.AddAutoMarkNotifications(Sink)
        ' Added twice, yet the change at 200 counts once, and one removal below stops all calls.
        Marker.AddAutoMarkNotifications(Sink)

        Marker.SubmitLogLine(Line(0, 3))
        Marker.SubmitLogLine(Line(100, 3))
        Assert.Equal(0, Marks)
        Marker.SubmitLogLine(Line(200, 4))
        Assert.Equal(1, Marks)
        ' 700 - 200 = 500, inside the 1000 hold-off, so the change to 5 doesn't mark; at 1300 the
        ' gap is 1100, so it does.
        Marker.SubmitLogLine(Line(700, 5))
        Assert.Equal(1, Marks)
        Marker.SubmitLogLine(New LogLine)
        Marker.SubmitLogLine(Line(1300, 6))
        Assert.Equal(2, Marks)

        Marker.RemoveAutoMarkNotifications(Sink)
        Marker.SubmitLogLine(Line(5000, 9))
        Assert.Equal(2, Marks)
    End Sub

    <Fact>
    Public Sub RecordedLineWithTheCounterChangedMarksTheTraceCellOfAnAutoMarkGrid()
        ChooseDefinition(0)
        Dim Knock As Integer = CType(ParameterSpace.Definition.GetParameter("Knock Event Counter"), Parameter).GetNumericAddress
        Dim Map As GridViewObject = OpenMap(0, 0)
        OnUi(Sub() Map.AutoMarkTraceBtn.PerformClick())
        Dim Grid As ELRALIXDataGridView = OnUi(Function() CType(ParameterSpace.Definition.GetAllDGVs(), List(Of ELRALIXDataGridView)).First(Function(D) D.RowCount > 1 And D.ColumnCount > 1))
        ' The trace sits on column 2, row 3, the cell checked at the end.
        OnUi(Sub() Grid.UpdateMainMapTrace(2, 3))

        Dim Store As DLStoreReplay = ECUHardware.DataLog.LogStore
        OnUi(Sub() Store.UIPressRecordAdHoc())
        For Each Value As Byte In New Byte() {1, 1, 2}
            Dim NewLine As New LogLine
            NewLine.AddLogEntry(Knock, Value, True)
            Store.SubmitLogLine(NewLine)
        Next
        OnUi(Sub() Store.UIPressStop())

        ' Moved off, the cell keeps the mark's colour rather than the trail's.
        OnUi(Sub() Grid.UpdateMainMapTrace(0, 0))
        Assert.Equal(UserPreferences.UserColours.GetMarkColour(), OnUi(Function() Grid.Rows(3).Cells(2).Style.BackColor))
    End Sub
End Class
