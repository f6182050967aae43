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
        OnUi(Sub()
                 Dim Group As TreeNode = Main.ESLTV.Nodes.Cast(Of TreeNode)().Single(Function(Node) Node.Text = "Traction Control")
                 Raise(Main.ESLTV, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Group.Nodes.Cast(Of TreeNode)().Single(Function(Node) Node.Text = "TC Fuel Enrich"), MouseButtons.Left, 1, 0, 0))
             End Sub)
        Dim Grid As ELRALIXDataGridView = OnUi(Function() CType(ParameterSpace.Definition.GetParameter("TC Fuel Enrich"), Parameter).ParamdataStore.iViewUpdate.OfType(Of ELRALIXDataGridView)().Single())
        Assert.True(WaitFor(Function() Enumerable.Range(0, 3).Select(Function(Column) CStr(Grid.Rows(0).Cells(Column).Value)).SequenceEqual({"1.00", "0.50", "0.25"})))

        ' The late spark channel reads 0 to 255 as -65 to 190 degrees.
        Assert.True(OnUi(Function() Main.ESLTVLog.Nodes.Cast(Of TreeNode)().Any(Function(Node) Node.Nodes.Cast(Of TreeNode)().Any(Function(Channel) Channel.Text = "Late Spark Angle"))))
        Assert.Equal("5.0", CType(ParameterSpace.Definition.GetParameter("Late Spark Angle"), Parameter).GetConversionObject().ConvertRawToString(70))
    End Sub
End Class
