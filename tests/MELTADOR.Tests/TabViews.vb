' Steps the tab tests share: a map opened by a click on its node in the main tree, and the view files.
Public Module TabViews
    ' Clicks the map node at Group, Item in the main tree and returns the window it opened.
    Public Function OpenMap(ByVal Group As Integer, ByVal Item As Integer) As Form
        Return OnUi(Function()
                        Dim Node As TreeNode = Main.ESLTV.Nodes(Group).Nodes(Item)
                        Raise(Main.ESLTV, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node, MouseButtons.Left, 1, 0, 0))
                        Return Main.ActiveMdiChild
                    End Function)
    End Function

    ' Raises a file dialog's FileOk, as choosing a file in it does.
    Public Sub FileOk(ByVal Dialog As FileDialog, ByVal FileName As String)
        OnUi(Sub()
                 Dialog.FileName = FileName
                 Raise(Dialog, "OnFileOk", New ComponentModel.CancelEventArgs())
             End Sub)
    End Sub

    Public Function OpenWindows() As String()
        Return OnUi(Function() Main.MdiChildren.Where(Function(View) View.Visible).Select(Function(View) CType(View.Tag, UserObject).Name & " at " & View.Location.ToString()).ToArray())
    End Function
End Module
