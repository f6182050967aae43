' Offline, User Views > Save View and Load View keep the pages and their windows.
Public Class TabViewFileTests
    <Fact>
    Public Sub LoadViewBringsBackSavedPagesAndFirstPageWindows()
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(Folder)
        ChooseDefinition(0)
        Dim Map As Form = OpenMap(0, 0)
        OnUi(Sub() Map.Location = New Drawing.Point(40, 30))
        OnUi(Sub() Main.TabControl1.SelectedIndex = 1)
        OpenMap(1, 0)
        FileOk(Main.SaveFileDialog2, IO.Path.Combine(Folder, "View.xml"))

        ' A third page, and the first page's map closed by the user, on the first page.
        OnUi(Sub() Main.TabControl1.SelectedIndex = 2)
        OnUi(Sub() Main.TabControl1.SelectedIndex = 0)
        OnUi(Sub() Main.ActiveMdiChild.Close())
        FileOk(Main.OpenFileDialog2, IO.Path.Combine(Folder, "View.xml"))

        Assert.Equal(New String() {"Page 1", "Page 2", "Add Page"}, OnUi(Function() Main.TabControl1.TabPages.Cast(Of TabPage).Select(Function(Page) Page.Text).ToArray()))
        Assert.Equal(New String() {"Fuel Map at {X=40,Y=30}"}, OpenWindows())
        Assert.Equal(2, ParameterSpace.TabData.TabViewDataColl.Count)
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
