Public Class ConnectToCarTests
    <Fact>
    Public Sub ConnectToCarRefusesTheStandInCable()
        Main.BeginInvoke(New Action(Sub() Main.ConnectToCarToolStripMenuItem.PerformClick()))
        Dim PortDlg As SelectSerialPortDlg = Nothing
        Assert.True(WaitFor(Function()
                                PortDlg = Application.OpenForms.OfType(Of SelectSerialPortDlg)().FirstOrDefault()
                                Return PortDlg IsNot Nothing AndAlso PortDlg.Visible
                            End Function))
        OnUi(Sub() PortDlg.btnAccept.PerformClick())
        Dim Refusal As Form = Nothing
        Assert.True(WaitFor(Function()
                                Refusal = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(Box) Box.Text = "ELRALIX Live Mapping Utility")
                                Return Refusal IsNot Nothing
                            End Function))
        Dim Text As String = OnUi(Function() Refusal.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Refusal))
        OnUi(Sub() Refusal.Close())
        Assert.Equal("Not A Valid ELRALIX Cable", Text)
        Assert.True(WaitFor(Function() Not Comms.IsConnected()))
    End Sub
End Class
