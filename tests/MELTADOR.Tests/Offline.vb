' Drives the offline jobs as a user runs them, and closes the window at the end of a test class
' the way the user does, so the file protocol's session ends before the process does.
Public Module Offline
    ''' <summary>
    ''' User Views > Load View with no definition loaded shows the selector; Select takes the row.
    ''' </summary>
    Public Sub ChooseDefinition(ByVal Row As Integer)
        OnUi(Sub()
                 If ParameterSpace.Definition.IsCollectionLoaded Then Exit Sub
                 Main.LoadViewToolStripMenuItem.PerformClick()
                 Dim Selector As ECUDefinitionSelect = MELTADOR.My.MyProject.Forms.ECUDefinitionSelect
                 Selector.ECUDefSelList.Items(Row).Selected = True
                 Selector.ECUDefSelButton.PerformClick()
             End Sub)
    End Sub

    ''' <summary>
    ''' Raises a component's event through its protected On... method, as the component itself does.
    ''' </summary>
    Public Sub Raise(ByVal Target As Object, ByVal OnEvent As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(OnEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, New Object() {Args})
    End Sub

    ''' <summary>
    ''' Waits for the message box the job shows, reads its text (Mono's MessageBoxForm keeps it in
    ''' msgbox_text) and closes it.
    ''' </summary>
    Public Function CloseMessageBox() As String
        Dim Box As Form = Nothing
        WaitFor(Function()
                    Box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(Open) Open.GetType().Name = "MessageBoxForm")
                    Return Box IsNot Nothing
                End Function)
        If Box Is Nothing Then Return Nothing
        Return OnUi(Function()
                        Dim Text As String = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)
                        Box.Close()
                        Return Text
                    End Function)
    End Function
End Module

''' <summary>
''' A class fixture: File > Exit once the class's tests are done, after closing any dialog a failed
''' test left open.
''' </summary>
Public Class ExitAfterwards
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        OnUi(Sub()
                 For Each Open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(Item) Item.Modal).ToList()
                     Open.Close()
                 Next
             End Sub)
        OnUi(Sub() Main.ExitToolStripMenuItem.PerformClick())
    End Sub
End Class
