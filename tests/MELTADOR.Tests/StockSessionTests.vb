' A stock 97/98 ECU on the stand-in cable, behind the cable check.
Public Class StockSessionTests
    <Fact>
    Public Sub StockEcuIsIdentifiedMappedReadAndEnded()
        D2XX_Unit_NET.ECU.Image(&H2B19) = 77
        StartBehindCableCheck()
        Assert.True(WaitFor(Function() Main.ESLTV.Nodes.Count > 0 AndAlso Main.ESLTVLog.Nodes.Count > 0))
        Assert.Equal(New String() {"Connect: 97-98 SSM", "ECU MY97/MY98 Impreza"}, OnUi(Function() New String() {Main.ToolStripStatusLabel1.Text, Main.ToolStripStatusLabel2.Text}))
        Assert.True(ECUHardware._978)
        Dim Store As ParamDataStore = OnUi(Function() CType(ParameterSpace.Definition.GetParameter("Boost (Bar)"), Parameter).ParamdataStore)
        Assert.True(WaitFor(Function() Store.IsDataLoaded()))
        Assert.Equal(77, Store.GetData(1, 1))
        OnUi(Sub() Main.EndSessionToolStripMenuItem.PerformClick())
        Assert.True(WaitFor(Function() Not Comms.IsConnected() AndAlso Main.ToolStripStatusLabel1.Text = "Not Connected"))
        ' The protocol's own log of what it sent: SSMProtocoli97's block read of the map.
        Assert.Contains("TX: 120 43 16 63", IO.File.ReadAllText("OutLog.txt"))
    End Sub
End Class
