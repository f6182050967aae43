Public Class ConnectToCarTests
    <Fact>
    Public Sub ConnectToCarRefusesTheStandInCable()
        ' BeginInvoke, since the click's modal dialog would hold an Invoke until it closes.
        Main.BeginInvoke(New Action(Sub() Main.ConnectToCarToolStripMenuItem.PerformClick()))
        Dim PortDlg As SelectSerialPortDlg = Nothing
        Assert.True(WaitFor(Function()
                                PortDlg = Application.OpenForms.OfType(Of SelectSerialPortDlg)().FirstOrDefault()
                                Return PortDlg IsNot Nothing AndAlso PortDlg.Visible
                            End Function))
        OnUi(Sub() PortDlg.btnAccept.PerformClick())
        Assert.Equal("Not A Valid ELRALIX Cable", CloseMessageBox())
        Assert.True(WaitFor(Function() Not Comms.IsConnected()))
    End Sub
End Class
