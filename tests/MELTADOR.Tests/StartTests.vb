''' <summary>
''' Checks the start state of the main window: the three status labels show their idle texts, and
''' each tree sits in its own panel of the split container.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowLoadsBehindTheLicence()
        Dim Labels As String() = OnUi(Function() New String() {Main.ToolStripStatusLabel1.Text, Main.ToolStripStatusLabel2.Text, Main.ToolStripStatusLabel3.Text})
        Assert.Equal(New String() {"No Connection", "ECU Type", "Logging Off"}, Labels)
        Assert.True(OnUi(Function() Main.SplitContainer1.Panel1.Controls.Contains(Main.ESLTV) AndAlso Main.SplitContainer1.Panel2.Controls.Contains(Main.ESLTVLog)))
    End Sub
End Class
