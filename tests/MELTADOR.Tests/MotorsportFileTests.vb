' File > Load as the first step: a parameter file of a motorsport ELRALIX (0.253) takes the program
' offline on its definition, with the motorsport groups and log channels.
Public Class MotorsportFileTests
    <Fact>
    Public Sub MotorsportFileLoadsItsTablesAndChannels()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "MotorsportFileTests.txt")
        IO.File.WriteAllLines(FileName, {"ELRALIX Parameter File", "Version: 1.0", "Definition: Impreza97_8", "ELRALIXVersion: 0.253", "Object: TC Fuel Enrich", "Parameter: TC Fuel Enrich", "128, 64, 32, 16, 8, 4, 2, 1"})
        Dim Dialog As UserObjectSelect = LoadFile(FileName)
        OnUi(Sub() Dialog.ParamSelectButton.PerformClick())
        Assert.True(ECUHardware.MotorSport)

        ' The table shows its 1/128 steps to two places, once the loaded bytes are through memory.
        Open("TC Fuel Enrich")
        Dim Table As ELRALIXDataGridView = Grid(ParameterSpace.Definition.GetParameter("TC Fuel Enrich"))
        Assert.True(WaitFor(Function() Enumerable.Range(0, 3).Select(Function(Column) CStr(Table.Rows(0).Cells(Column).Value)).SequenceEqual({"1.00", "0.50", "0.25"})))

        ' The late spark channel reads 0 to 255 as -65 to 190 degrees.
        Assert.NotNull(OnUi(Function() FindNode(Main.ESLTVLog.Nodes, "Late Spark Angle")))
        Assert.Equal("5.0", CType(ParameterSpace.Definition.GetParameter("Late Spark Angle"), Parameter).GetConversionObject().ConvertRawToString(70))
    End Sub
End Class
