' Offline, the tab strip adds pages and swaps each page's windows.
Public Class TabPagesTests
    <Fact>
    Public Sub AddPageAddsPageTwoAndPagesSwapTheirWindows()
        ChooseDefinition(0)
        Dim Map As Form = OpenMap(0, 0)
        OnUi(Sub() Map.Location = New Drawing.Point(40, 30))
        ' Selecting index 1 adds Page 2 and stays on the new page, which has no windows open.
        OnUi(Sub() Main.TabControl1.SelectedIndex = 1)
        Assert.Equal(New String() {"Page 1", "Page 2", "Add Page"}, OnUi(Function() Main.TabControl1.TabPages.Cast(Of TabPage).Select(Function(Page) Page.Text).ToArray()))
        Assert.Equal(New String() {"Page 1", "Page 2"}, ParameterSpace.TabData.TabViewNames.ToArray())
        Assert.Equal(1, OnUi(Function() Main.TabControl1.SelectedIndex))
        Assert.Empty(OpenWindows())

        OnUi(Sub() Main.TabControl1.SelectedIndex = 0)
        ' Going back to Page 1 shows its map again at the location it was given before the switch.
        Assert.Equal(New String() {"Fuel Map at {X=40,Y=30}"}, OpenWindows())
        Assert.Equal(1, ParameterSpace.TabData.TabViewDataColl.Count)
    End Sub
End Class
