' An ECU whose identification the program doesn't know, behind the cable check.
Public Class UnknownEcuTests
    <Fact>
    Public Sub UnknownEcuEndsTheSessionWithTheErrorOnLabel1()
        D2XX_Unit_NET.ECU.RomID = New Byte() {&H12, &H34, &H56}
        StartBehindCableCheck()
        Assert.True(WaitFor(Function() Not Comms.IsConnected()))
        Assert.Equal(New String() {"Not Connected", "ECU Not Recognised"}, OnUi(Function() New String() {Main.ToolStripStatusLabel1.Text, Main.ToolStripStatusLabel2.Text}))
        Assert.False(ECUHardware.Version.IsMemoryMapInitialised())
    End Sub
End Class
