''' <summary>
''' A tree control whose nodes carry UserObject instances in their Tag and open an MDI child window
''' on Form1 for the object when a node is clicked or Enter is pressed on it. OpenObjectWindow loads
''' the object through ParameterSpace.Definition if needed, then picks the window class from the
''' object's Grid kind, or, when a grid window is already loaded, brings it to the front. ShowGraph
''' does the same for the object's Graph kind. Each new window is recorded as a ViewData entry
''' (current tab index, object name, location, size, type name) in
''' ParameterSpace.TabData.TabViewDataColl. Filling the tree is left to ParameterSpace.Definition
''' through Populate.
''' </summary>
Public Class ELRALIXTreeView : Inherits TreeView


    Public Sub New()
        MyBase.New
        Me.BackColor = SystemColors.MenuBar
        Me.Dock = DockStyle.Fill
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Size = New System.Drawing.Size(170, 500)

        Me.BackColor = SystemColors.MenuBar
        ' Images are indexed in the order they are added, so a node's image index 0 gives the
        ' folder and 1 to 3 give the three numbered resources.
        Dim myimagelist As ImageList = New ImageList
        myimagelist.Images.Add(My.Resources.Folder1)
        myimagelist.Images.Add(My.Resources._1)
        myimagelist.Images.Add(My.Resources._2)
        myimagelist.Images.Add(My.Resources._3)

        Me.ImageList = myimagelist
    End Sub
    Public Sub Populate()
        ParameterSpace.Definition.PopulateGridTree(Me)
    End Sub
    Public Sub ShowGraph(ByRef User_Object As UserObject)
        Dim CurView As ELRALIXChartView
        Dim CurLogView As ELRALIXLogView
        Dim CurViewData As ViewData
        ' Nothing happens when a graph window is already loaded, and Graph kinds other than the
        ' two below are ignored.
        If (Not (User_Object.IsGraphLoaded)) Then
            If (User_Object.Graph = UserObject.GraphType.TwoDGraph) Then

                CurView = New ELRALIXChartView(User_Object)
                ' Registers the window with the object before it is shown, so IsGraphLoaded can
                ' see it.
                User_Object.AddView(CurView)
                CurView.MdiParent = Form1
                CurView.StartPosition = FormStartPosition.Manual
                CurView.Show()
                ' The tab index is read after Show, so the entry records the tab selected at the
                ' moment the window opens together with its placed location and size.
                CurViewData = New ViewData(Form1.TabControl1.SelectedIndex, _
                     User_Object.Name, CurView.Location, CurView.Size, CurView.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData)
            ElseIf (User_Object.Graph = UserObject.GraphType.TwoDLog) Then

                CurLogView = New ELRALIXLogView(User_Object)
                User_Object.AddView(CurLogView)
                CurLogView.MdiParent = Form1
                CurLogView.StartPosition = FormStartPosition.Manual
                CurLogView.Show()
                CurViewData = New ViewData(Form1.TabControl1.SelectedIndex, _
                     User_Object.Name, CurLogView.Location, CurLogView.Size, CurLogView.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData)
            End If
        End If

    End Sub


    Private Sub ELRALIXTreeView_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

    End Sub
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ELRALIXTreeView
        '
        Me.ResumeLayout(False)

    End Sub

    Private Sub ELRALIXTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Me.NodeMouseClick
        Dim CurUserObj As UserObject

        ' Nodes without a UserObject in their Tag, such as folder nodes, are skipped.
        If e.Node.Tag IsNot Nothing AndAlso TypeOf e.Node.Tag Is UserObject Then
            CurUserObj = CType(e.Node.Tag, UserObject)
            OpenObjectWindow(CurUserObj)
            ' Stores the reference back because OpenObjectWindow takes the object ByRef and could
            ' replace it.
            e.Node.Tag = CurUserObj
        End If

    End Sub
    Private Sub OpenObjectWindow(ByRef InputUserObject As UserObject)
        Dim CurView As GridViewObject
        Dim CurViewData As ViewData
        Dim CurTXView As ESLSSMErrorView
        Dim CurByteSel As ELRALIXByteSelectView
        Dim CurViewData2 As ViewData
        Dim CurDIOView As ELRALIXDigitalLogView


        ' The object's definition is loaded on first use, so the window constructors below receive
        ' a loaded object.
        If (Not InputUserObject.Loaded) Then
            ParameterSpace.Definition.LoadUserObject(InputUserObject)
        End If
        If (Not (InputUserObject.IsGridLoaded())) Then
            ' Each Grid kind has its own window class, and any kind not listed falls through to
            ' the generic GridViewObject.
            If (InputUserObject.Grid = UserObject.GridType.LogGauge) Then
                CurDIOView = New ELRALIXDigitalLogView(InputUserObject)
                CurDIOView.Text = InputUserObject.Name
                CurDIOView.MdiParent = Form1
                CurDIOView.Show()
                CurDIOView.StartPosition = FormStartPosition.Manual
                CurDIOView.Show()
                CurViewData = New ViewData(Form1.TabControl1.SelectedIndex, _
                             InputUserObject.Name, CurDIOView.Location, CurDIOView.Size, CurDIOView.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData)
            ElseIf (InputUserObject.Grid = UserObject.GridType.ErrList) Then
                CurTXView = New ESLSSMErrorView(InputUserObject)
                CurTXView.MdiParent = Form1
                CurTXView.Show()
                CurViewData2 = New ViewData(Form1.TabControl1.SelectedIndex, InputUserObject.Name, CurTXView.Location, CurTXView.Size, CurTXView.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData2)
            ElseIf (InputUserObject.Grid = UserObject.GridType.ByteSelList) Then
                CurByteSel = New ELRALIXByteSelectView(InputUserObject)
                CurByteSel.MdiParent = Form1
                CurByteSel.Show()
                CurViewData2 = New ViewData(Form1.TabControl1.SelectedIndex, InputUserObject.Name, CurByteSel.Location, CurByteSel.Size, CurByteSel.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData2)
            Else
                ' Of the grid windows, only this one is registered with AddView on the object.
                CurView = New GridViewObject(InputUserObject)
                InputUserObject.AddView(CurView)
                CurView.Font = New System.Drawing.Font("Times New Roman", 12.75!, _
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                CurView.MdiParent = Form1
                CurView.Show()
                CurViewData = New ViewData(Form1.TabControl1.SelectedIndex, _
                              InputUserObject.Name, CurView.Location, CurView.Size, CurView.GetType.FullName)
                ParameterSpace.TabData.TabViewDataColl.Add(CurViewData)
            End If
        ElseIf InputUserObject.IsGridLoaded() Then
            Dim grvwobj As GridViewObject = Nothing
            ' With a grid already loaded, no new window or ViewData entry is made and the existing
            ' grid window is raised.
            grvwobj = DirectCast(InputUserObject.GetGrid(), GridViewObject)
            grvwobj.BringToFront()
        End If

    End Sub
    'checking if return key is pressed on an object

    Private Sub ELRALIXTreeView_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim KeyTypeObj As ELRALIXTreeView
        Dim CurUserObj As UserObject


        ' Enter opens the selected node's object in the same way as a mouse click.
        If e.KeyCode = Keys.Enter Then
            KeyTypeObj = DirectCast(sender, ELRALIXTreeView)

            If KeyTypeObj.SelectedNode IsNot Nothing Then
                If KeyTypeObj.SelectedNode.Tag IsNot Nothing Then
                    ' Unlike the click handler, the Tag is not type-checked here, so any non-empty
                    ' Tag must be a UserObject.
                    CurUserObj = DirectCast(KeyTypeObj.SelectedNode.Tag, UserObject)
                    OpenObjectWindow(CurUserObj)
                    KeyTypeObj.SelectedNode.Tag = CurUserObj
                    ' Returns focus to the tree after the new child window has been shown.
                    Me.Focus()
                End If
            End If
        End If

    End Sub
End Class
