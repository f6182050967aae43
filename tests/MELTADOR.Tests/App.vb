' Runs the program's main window on one UI thread with its message loop, as the program runs it,
' so that the communications thread's BeginInvoke calls reach it. Tests drive it through OnUi.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module App
    Private UiThread As Threading.Thread
    Private MainWindow As Form1

    Public ReadOnly Property Main As Form1
        Get
            If UiThread Is Nothing Then
                ' Behind the licence: the key that Agree writes.
                Dim Handler As New RegistryHandler
                If Not Handler.DoesKeyExist() Then
                    Handler.CreateKey("ELRALIX")
                    Handler.CreateSubKey("FirstRead", True)
                    Handler.CreateSubKey("CurrentMap", False)
                End If
                Dim Shown As New Threading.ManualResetEvent(False)
                UiThread = New Threading.Thread(Sub()
                                                    MainWindow = MELTADOR.My.MyProject.Forms.Form1
                                                    AddHandler MainWindow.Shown, Sub() Shown.Set()
                                                    Application.Run(MainWindow)
                                                End Sub)
                UiThread.IsBackground = True
                UiThread.SetApartmentState(Threading.ApartmentState.STA)
                UiThread.Start()
                Shown.WaitOne()
                ' The test run ends as a user ends the program: Exit closes the window, which ends the session.
                AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() OnUi(Sub() MainWindow.Close())
            End If
            Return MainWindow
        End Get
    End Property

    Public Function OnUi(Of T)(Work As Func(Of T)) As T
        Return Main.Invoke(Work)
    End Function

    Public Sub OnUi(Work As Action)
        Main.Invoke(Work)
    End Sub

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
    ''' File > Load with the file chosen: returns the UserObjectSelect dialog it shows.
    ''' </summary>
    Public Function LoadFile(ByVal FileName As String) As UserObjectSelect
        Main.BeginInvoke(New Action(Sub()
                                        Main.OpenFileDialog1.FileName = FileName
                                        Raise(Main.OpenFileDialog1, "OnFileOk", New ComponentModel.CancelEventArgs())
                                    End Sub))
        Dim Dialog As UserObjectSelect = Nothing
        Assert.True(WaitFor(Function()
                                Dialog = Application.OpenForms.OfType(Of UserObjectSelect)().FirstOrDefault()
                                Return Dialog IsNot Nothing
                            End Function))
        Return Dialog
    End Function

    ''' <summary>
    ''' A click on the map's node in the main tree, as the user opens it; returns the map's object.
    ''' </summary>
    Public Function Open(ByVal Name As String) As UserObject
        Return OnUi(Function()
                        Dim Node As TreeNode = Main.ESLTV.Nodes.Cast(Of TreeNode)().SelectMany(Function(Root) Root.Nodes.Cast(Of TreeNode)()).First(Function(Child) Child.Text = Name)
                        Raise(Main.ESLTV, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node, MouseButtons.Left, 1, 0, 0))
                        Return CType(Node.Tag, UserObject)
                    End Function)
    End Function

    ''' <summary>
    ''' The grid showing Map, once its object is open.
    ''' </summary>
    Public Function Grid(ByVal Map As Parameter) As ELRALIXDataGridView
        Return OnUi(Function() Map.ParamdataStore.iViewUpdate.OfType(Of ELRALIXDataGridView)().First())
    End Function

    ''' <summary>
    ''' The item of a view's context menu that shows Text.
    ''' </summary>
    Public Function MenuItem(ByVal View As Control, ByVal Text As String) As ToolStripItem
        Return View.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(Item) Item.Text = Text)
    End Function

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

    ''' <summary>
    ''' Types Text into a grid cell, as the user edits it.
    ''' </summary>
    Public Sub EditCell(ByVal Grid As DataGridView, ByVal Row As Integer, ByVal Column As Integer, ByVal Text As String)
        OnUi(Sub()
                 Grid.CurrentCell = Grid.Rows(Row).Cells(Column)
                 Grid.BeginEdit(True)
                 Grid.EditingControl.Text = Text
                 Grid.EndEdit()
             End Sub)
    End Sub

    ' Polls Condition on the UI thread until it holds or TimeoutMs passes.
    Public Function WaitFor(Condition As Func(Of Boolean), Optional TimeoutMs As Integer = 10000) As Boolean
        Dim Timer As Stopwatch = Stopwatch.StartNew()
        Do
            If OnUi(Condition) Then Return True
            Threading.Thread.Sleep(50)
        Loop While Timer.ElapsedMilliseconds < TimeoutMs
        Return False
    End Function
End Module
