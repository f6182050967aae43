' Shows the data logger's channels as a checkbox tree and keeps the checked set in step with a
' parameter data store that holds one logged address per slot. Populate builds the tree and
' registers the control as a view of that store. A user check first passes the limits in
' BeforeCheck, then AfterCheck calls PopulateLogger to write addresses into the store. The store
' calls back through RemoteUpdateAll, which runs UpdateAll on the UI thread to rebuild the check
' marks and the logger read range from the stored slots. bForceInternalCheck lets UpdateAll change
' check marks without the handlers vetoing or rewriting them.
Imports System.Windows.Forms
Partial Public Class ELRALIXLogTreeView
    Implements ELRALIXView
    Private LoggerParameters As UserObject
    Private AddressMaps() As Integer
    ''' <summary>
    ''' Set when the store may differ from the tree; UpdateAll rebuilds only while it is set, and
    ''' clears it.
    ''' </summary>
    Private bSomethingChanged As Boolean
    ''' <summary>
    ''' Becomes True the first time UpdateAll sees loaded store data and is not cleared again here;
    ''' until then BeforeCheck cancels every check.
    ''' </summary>
    Private bLogViewSynced As Boolean = False
    ''' <summary>
    ''' True only while UpdateAll rewrites check marks, so both check handlers let those changes
    ''' through untouched.
    ''' </summary>
    Private bForceInternalCheck As Boolean = False


    Dim LogTreeObject As TreeObject
    Dim iParam As Parameter
    ''' <summary>
    ''' Store of the Table Logger's last parameter; index (slot, 0) holds the address logged in that
    ''' slot.
    ''' </summary>
    Public RawDataStore As ParamDataStore


    ''' <summary>
    ''' bSomethingChanged starts True so the first UpdateAll after data loads does a full rebuild.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        bSomethingChanged = True
        Me.BackColor = System.Drawing.SystemColors.MenuBar
        Me.Dock = DockStyle.Fill
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Size = New System.Drawing.Size(170, 500)

        Me.BackColor = System.Drawing.SystemColors.MenuBar
        Me.CheckBoxes = True
    End Sub

    ''' <summary>
    ''' Does nothing unless both named definitions exist. Registering as a view makes later store
    ''' changes come back through RemoteUpdateAll.
    ''' </summary>
    Public Sub Populate()
        LogTreeObject = ParameterSpace.Definition.GetTreeObjectByName("Data Logger")
        Dim tObject As UserObject = ParameterSpace.Definition.GetUserObjectbyName("Table Logger")
        If Not LogTreeObject Is Nothing And Not tObject Is Nothing Then
            ParameterSpace.Definition.LoadUserObject(tObject)
            LoggerParameters = tObject
            ' Objects is indexed from 1, so Item(Count) is the last entry.
            iParam = tObject.Objects.Item(tObject.Objects.Count)
            RawDataStore = iParam.ParamdataStore
            RawDataStore.AddView(Me)
            AddLogTreeNode(LogTreeObject)
            ECUHardware.DataLog.LogTable.SetTableReadRange(0, LogTreeObject.Objects.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Builds one root node named after the tree object, with a child per user object whose Tag
    ''' holds that object. tempNode ends as the last child added, and passing it to Remove detaches
    ''' it from its parent. The root therefore keeps Count - 1 children, which matches the 1 To
    ''' Count - 1 loops in UpdateAll, where child i - 1 stands for Objects.Item(i).
    ''' </summary>
    Private Sub AddLogTreeNode(ByRef tree_object As TreeObject)
        Dim tempNode As New System.Windows.Forms.TreeNode()
        Me.Nodes.Add(tree_object.Name)
        Dim user_object As UserObject
        For Each user_object In tree_object.Objects
            Me.Nodes(Me.Nodes.Count - 1).Nodes.Add(user_object.Name)
            tempNode = Me.Nodes.Item(Me.Nodes.Count - 1).Nodes.Item(Me.Nodes.Item(Me.Nodes.Count - 1).Nodes.Count - 1)
            tempNode.Tag = user_object
        Next
        Me.Nodes.Remove(tempNode)
    End Sub

    Public Delegate Sub logTreeViewUpdate()

    ''' <summary>
    ''' Opens a window only when the object has no graph loaded: a chart view for TwoDGraph or a log
    ''' view for TwoDLog, and nothing for other types. Each opened window is recorded with the
    ''' current tab index, location, size and type name.
    ''' </summary>
    Public Sub ShowGraph(ByRef User_Object As UserObject)
        If Not User_Object.IsGraphLoaded Then
            If User_Object.Graph = UserObject.GraphType.TwoDGraph Then
                Dim GraphWindow2 As New ELRALIXChartView(User_Object)
                User_Object.AddView(GraphWindow2)
                GraphWindow2.MdiParent = Form1
                GraphWindow2.StartPosition = FormStartPosition.Manual
                GraphWindow2.Show()

                ParameterSpace.TabData.TabViewDataColl.Add(New ViewData(Form1.TabControl1.SelectedIndex, User_Object.Name, GraphWindow2.Location, GraphWindow2.Size, GraphWindow2.GetType.FullName))
            ElseIf User_Object.Graph = UserObject.GraphType.TwoDLog Then
                Dim GraphWindow2 As New ELRALIXLogView(User_Object)
                User_Object.AddView(GraphWindow2)
                GraphWindow2.Text = User_Object.Name
                GraphWindow2.MdiParent = Form1
                GraphWindow2.StartPosition = FormStartPosition.Manual
                GraphWindow2.Show()

                ParameterSpace.TabData.TabViewDataColl.Add(New ViewData(Form1.TabControl1.SelectedIndex, User_Object.Name, GraphWindow2.Location, GraphWindow2.Size, GraphWindow2.GetType.FullName))
            End If

        End If
    End Sub
    ''' <summary>
    ''' Counts checked children of the first root node only; the tree must already be populated, or
    ''' Item(0) throws.
    ''' </summary>
    Private Function CheckedNodesNumber() As Integer
        Dim nodeNum As Integer = 0
        Dim childNode As TreeNode
        For Each childNode In Me.Nodes.Item(0).Nodes
            If (childNode.Checked = True) Then
                nodeNum = nodeNum + 1
            End If
        Next
        Return nodeNum
    End Function

    ''' <summary>
    ''' For user checks, rejects every change until the store is synced, and always while the logger
    ''' is in table mode. Otherwise it enforces the table length limits on the count before the
    ''' change applies. With a minimum of 2 and 2 boxes checked, unchecking is cancelled; with a
    ''' maximum of 8 and 8 checked, checking another is cancelled.
    ''' </summary>
    Private Sub ELRALIXLogTreeView_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeCheck
        If Not bForceInternalCheck Then
            If (bLogViewSynced = False) Then
                e.Cancel = True
            Else
                If ECUHardware.DataLog.GetLoggerState = DataLogger.LoggingMethod.LM_Table Then
                    e.Cancel = True
                ElseIf e.Node.Checked = True Then
                    If (CheckedNodesNumber() <= (ECUHardware.DataLog.LogTable.GetCurrentMinLength)) Then
                        e.Cancel = True
                    End If
                Else
                    If Me.CheckedNodesNumber >= ECUHardware.DataLog.LogTable.GetCurrentMaxLength Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub ELRALIXTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterCheck
        Dim Param As Parameter = Nothing
        Dim User_Object As UserObject = Nothing
        If e.Node.Tag IsNot Nothing Then
            User_Object = CType(e.Node.Tag, UserObject)
            ' The first parameter's address decides what a node means: a negative address on the
            ' node named Wideband toggles wideband logging instead of taking a table slot.
            Param = User_Object.Objects.Item(1)
        End If
        If Not bForceInternalCheck Then
            If Param IsNot Nothing AndAlso Param.GetNumericAddress < 0 AndAlso e.Node.Text = "Wideband" Then

                If e.Node.Checked Then
                    ECUHardware.DataLog.LogStore.UIEnableWidebandLogging(True)
                Else
                    ECUHardware.DataLog.LogStore.UIEnableWidebandLogging(False)
                End If
            End If
            ' Only mouse or keyboard changes rewrite the store; programmatic changes stop here.
            If e.Action = TreeViewAction.ByMouse Or e.Action = TreeViewAction.ByKeyboard Then
                If e.Node.Checked = False Then
                    ' The count here is taken after the uncheck, so dropping below the minimum
                    ' restores the check before the store is rewritten.
                    If (CheckedNodesNumber() < (ECUHardware.DataLog.LogTable.GetCurrentMinLength)) Then
                        e.Node.Checked = True
                    End If
                End If

                PopulateLogger()

            End If
        End If
    End Sub



    ''' <summary>
    ''' Rewrites every slot from 0 to SizeX - 1 using the checked nodes in tree order. nodeIndex
    ''' keeps advancing across slots, so each checked node with a non-negative address fills exactly
    ''' one slot, and leftover slots get &amp;HFFFF. Example: checked nodes at addresses 10 and 20,
    ''' an unchecked node between them and SizeX 4 give slots 10, 20, &amp;HFFFF, &amp;HFFFF.
    ''' </summary>
    Private Sub PopulateLogger()
        Dim x As Integer = 0



        Dim currLength As Integer = 0
        Dim nodeIndex As Integer = 0


        While (x < iParam.SizeX)
            Dim eof As Boolean
            Dim Selected As Boolean = False
            Dim parAddr As Integer = &HFFFF

            ' Once all nodes are consumed, the scan is skipped and the slot keeps the &HFFFF end
            ' marker.
            eof = (nodeIndex >= Me.Nodes.Item(0).Nodes.Count)
            While (Not eof)
                If Me.Nodes.Item(0).Nodes.Item(nodeIndex).Checked Then
                    Dim Uobj As UserObject = CType(Me.Nodes.Item(0).Nodes.Item(nodeIndex).Tag, UserObject)
                    If Uobj IsNot Nothing Then
                        Dim tempParam As Parameter = CType(Uobj.Objects.Item(1), Parameter)
                        If (tempParam.GetNumericAddress >= 0) Then
                            parAddr = tempParam.GetNumericAddress
                            currLength = currLength + 1
                            eof = True
                        End If
                    End If
                End If
                nodeIndex = nodeIndex + 1

                If nodeIndex >= Me.Nodes.Item(0).Nodes.Count Then
                    eof = True
                End If
            End While


            Dim Unsynced As Boolean = True

            ' A slot is written only when the store has no loaded, synced value equal to the new
            ' address, so unchanged slots keep their synced state.
            If (RawDataStore.IsDataLoaded AndAlso RawDataStore.IsDataSynced(x, 0)) Then
                If (RawDataStore.GetData(x, 0) = parAddr) Then
                    Unsynced = False
                End If
            End If
            If (Unsynced) Then
                RawDataStore.SetData(x, 0, parAddr)

            End If

            x = x + 1
        End While

        ' Flagging a change and notifying views lets UpdateAll rebuild the check marks from what
        ' was just written.
        bSomethingChanged = True

        RawDataStore.UpdateAttachedViews()
    End Sub

    ''' <summary>
    ''' A node named Graph adds a series to the open log view. Any other tagged node opens a digital
    ''' log view for its object, unless one with the same object name is already an MDI child.
    ''' </summary>
    Public Sub ELRALIXTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelect
        If (Not e.Node.Tag Is Nothing) Then
            Dim User_Object As UserObject = CType(e.Node.Tag, UserObject)
            Dim X2 As Parameter = CType(User_Object.Objects.Item(1), Parameter)

            If e.Node.Text = "Graph" Then
                GraphClick(User_Object)
            Else
                Dim Ignore As Boolean = True

                For i As Integer = 0 To Form1.MdiChildren.Length - 1
                    If Form1.MdiChildren(i).GetType.ToString = "MELTADOR.ELRALIXDigitalLogView" Then
                        Dim graph As ELRALIXDigitalLogView = CType(Form1.MdiChildren(i), ELRALIXDigitalLogView)
                        If graph.iUserObj.Name = User_Object.Name Then
                            Ignore = False
                        End If

                    End If
                Next
                If (Ignore) Then
                    Dim GraphWindow2 As New ELRALIXDigitalLogView(User_Object)

                    GraphWindow2.Text = User_Object.Name
                    GraphWindow2.MdiParent = Form1
                    GraphWindow2.Show()
                    GraphWindow2.StartPosition = FormStartPosition.Manual
                    GraphWindow2.Show()


                    ParameterSpace.TabData.TabViewDataColl.Add(New ViewData(Form1.TabControl1.SelectedIndex, User_Object.Name, GraphWindow2.Location, GraphWindow2.Size, GraphWindow2.GetType.FullName))


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the object as a series to every open log view matched by type name, and opens and
    ''' records a new log view only when none is open. User_Object is typed Object, so its members
    ''' bind late.
    ''' </summary>
    Public Sub GraphClick(ByVal User_Object As Object)
        Dim popIt As Boolean = True

        For i As Integer = 0 To Form1.MdiChildren.Length - 1
            If Form1.MdiChildren(i).GetType.ToString = "MELTADOR.ELRALIXLogView" Then
                Dim graphWindow2 As ELRALIXLogView = CType(Form1.MdiChildren(i), ELRALIXLogView)
                graphWindow2.AddSeries(User_Object)
                popIt = False
            End If
        Next
        If popIt Then
            Dim GraphWindow2 As New ELRALIXLogView(User_Object)
            User_Object.AddView(GraphWindow2)
            GraphWindow2.Text = User_Object.Name
            GraphWindow2.MdiParent = Form1
            GraphWindow2.StartPosition = FormStartPosition.Manual
            GraphWindow2.Show()


            ParameterSpace.TabData.TabViewDataColl.Add(New ViewData(Form1.TabControl1.SelectedIndex, User_Object.Name, GraphWindow2.Location, GraphWindow2.Size, GraphWindow2.GetType.FullName))
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the check marks from the store, the reverse direction of PopulateLogger.
    ''' </summary>
    Public Sub UpdateAll()
        If (Me.Nodes.Count > 0) Then

            If (bLogViewSynced = False AndAlso RawDataStore.IsDataLoaded) Then
                bLogViewSynced = True
            End If



            If (bLogViewSynced And bSomethingChanged) Then      'If the log view is not synced to the device, don't update the log view data
                bForceInternalCheck = True 'Prevent the before and after check treenode being handler from intervening in this function
                Dim stillSynced As Boolean = True

                bSomethingChanged = False   'Reset this flag as the data is now synced up



                Dim index As Integer = 0
                Dim eof As Boolean = False

                Dim i As Integer = 0
                Dim tempParam As Parameter
                Dim addr As Integer
                Dim uObj As UserObject
                Dim maxLength As Integer = 0


                ' Clears every check and colour first, so only addresses still present in the
                ' store end up checked.
                For i = 1 To LogTreeObject.Objects.Count - 1
                    Me.Nodes.Item(0).Nodes.Item(i - 1).Checked = False
                    Me.Nodes.Item(0).Nodes.Item(i - 1).ForeColor = Color.FromArgb(0, 0, 0)
                Next




                ' Walks slots from 0 until the 65535 marker or the logger's current maximum
                ' length. Each slot checks every node whose address matches it, and an unsynced
                ' slot paints that node purple. An unsynced slot also sets stillSynced to False,
                ' including the slot that ends the walk, because its sync state is read before the
                ' end test.
                While (Not eof)
                    addr = RawDataStore.GetData(index, 0)
                    If Not RawDataStore.IsDataSynced(index, 0) Then
                        stillSynced = False
                    End If

                    Dim populateLog As Boolean = False
                    If ((addr <> 65535) And (index < ECUHardware.DataLog.LogTable.GetCurrentMaxLength)) Then
                        For i = 1 To LogTreeObject.Objects.Count - 1
                            uObj = CType(LogTreeObject.Objects.Item(i), UserObject)
                            tempParam = CType(uObj.Objects.Item(1), Parameter)
                            If tempParam.GetNumericAddress = addr Then
                                populateLog = True
                                Me.Nodes.Item(0).Nodes.Item(i - 1).Checked = True
                                If Not RawDataStore.IsDataSynced(index, 0) Then
                                    Me.Nodes.Item(0).Nodes.Item(i - 1).ForeColor = Color.FromArgb(128, 0, 128)
                                End If


                            End If


                        Next
                    Else
                        eof = True
                        ' The first slot past the data becomes the read range's upper value; slots
                        ' 10, 20, 65535 give maxLength 2.
                        maxLength = index
                    End If
                    index = index + 1
                End While

                ECUHardware.DataLog.LogTable.SetTableReadRange(0, maxLength)

                ' Table logging is allowed only when every slot read was synced.
                If stillSynced Then
                    ECUHardware.DataLog.UIReadyForTableLogging()
                Else
                    ECUHardware.DataLog.UIDisallowTableLogging()
                End If


                bForceInternalCheck = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The store may call this off the UI thread. BeginInvoke queues UpdateAll without waiting, and
    ''' the flag is set first so that the queued run rebuilds.
    ''' </summary>
    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll
        bSomethingChanged = True
        If Me.InvokeRequired Then
            Me.BeginInvoke(New logTreeViewUpdate(AddressOf UpdateAll))
        Else
            UpdateAll()
        End If

    End Sub
End Class
