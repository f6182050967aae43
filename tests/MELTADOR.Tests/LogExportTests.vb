' Saving a long log (twenty channels) from the ELRALIX 97/98 stand-in, started behind the cable check.
Public Class LogExportTests
    <Fact>
    Public Sub FailedSaveLeavesTheLogToBeSaved()
        StartOnline()
        Dim Channels As String() = OnUi(Function() Main.ESLTVLog.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(Node) Node.Text).Take(20).ToArray())
        TickChannels(Channels)
        StartLog()
        Threading.Thread.Sleep(3000)
        OnUi(Sub() Main.StopLogToolStripMenuItem.PerformClick())
        ' A full disk fails the save while lines are written (the log is longer than the file's
        ' 4 KB buffer); the next save writes every line.
        Assert.ThrowsAny(Of IO.IOException)(Sub() ECUHardware.DataLog.LogStore.WriteLogToFile("/dev/full"))
        Dim CsvFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "LogExportTests.csv")
        ECUHardware.DataLog.LogStore.WriteLogToFile(CsvFile)
        Dim Lines As String() = IO.File.ReadAllLines(CsvFile)
        IO.File.Delete(CsvFile)
        Assert.True(Lines.Sum(Function(Line) Line.Length) > 4096)
        Assert.All(Lines.Skip(1), Sub(Line) Assert.Equal(21, Line.Split(","c).Length))
    End Sub
End Class
