' Steps the tab tests share: offline on a definition chosen as ECUDefinitionSelect chooses it, and a map
' opened by a click on its node in the main tree.
Public Module TabViews
    Public Sub GoOffline()
        OnUi(Sub()
                 ' With no definition loaded, User Views > Load View shows the selector.
                 Main.LoadViewToolStripMenuItem.PerformClick()
                 Dim Dlg As ECUDefinitionSelect = MELTADOR.My.MyProject.Forms.ECUDefinitionSelect
                 Dlg.ECUDefSelList.Items(0).Selected = True
                 Dlg.ECUDefSelButton.PerformClick()
             End Sub)
    End Sub

    ' Clicks the map node at Group, Item in the main tree and returns the window it opened.
    Public Function OpenMap(ByVal Group As Integer, ByVal Item As Integer) As Form
        Return OnUi(Function()
                        Dim Node As TreeNode = Main.ESLTV.Nodes(Group).Nodes(Item)
                        Dim Click As Reflection.MethodInfo = GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Click.Invoke(Main.ESLTV, New Object() {New TreeNodeMouseClickEventArgs(Node, MouseButtons.Left, 1, 0, 0)})
                        Return Main.ActiveMdiChild
                    End Function)
    End Function

    ' Raises a file dialog's FileOk, as choosing a file in it does.
    Public Sub FileOk(ByVal Dialog As FileDialog, ByVal FileName As String)
        OnUi(Sub()
                 Dialog.FileName = FileName
                 GetType(FileDialog).GetMethod("OnFileOk", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Dialog, New Object() {New ComponentModel.CancelEventArgs()})
             End Sub)
    End Sub

    Public Function OpenWindows() As String()
        Return OnUi(Function() Main.MdiChildren.Where(Function(View) View.Visible).Select(Function(View) CType(View.Tag, UserObject).Name & " at " & View.Location.ToString()).ToArray())
    End Function
End Module
