' Starts an online session as the program has it once detection has handed over, behind the cable
' check (which stays in force): the stand-in ECU is an ELRALIX 97/98 Impreza holding Image, ECUVersion
' gets the definition and the map byte the protocol reads, the memory map is built as CreateMemoryMap
' builds it, and ELRALIXProtocol97Plus runs on the stand-in cable on a communications thread the way
' CommsUI's routine runs a protocol, telling Form1 that the memory is initialised. Then the steps the
' online tests share on the log tree.
Public Module OnlineSession
    Private Started As Boolean = False

    ''' <summary>
    ''' The test image: Load Limit (0x18B0) 100, 105, ...; engine speed (0x0F38) 120; knock counter
    ''' (0x0F31) 3; coolant (0x0F37) 140; map byte (0x4002) 0 for map 1; the log table (0x4080) empty.
    ''' </summary>
    Public Function TestImage() As Byte()
        Dim Image(&HFFFF) As Byte
        For i As Integer = 0 To 15
            Image(&H18B0 + i) = 100 + 5 * i
        Next
        Image(&HF38) = 120
        Image(&HF31) = 3
        Image(&HF37) = 140
        For i As Integer = &H4080 To &H417F
            Image(i) = &HFF
        Next
        Return Image
    End Function

    Public Sub StartOnline()
        If Started Then Exit Sub
        Started = True
        Dim Window As Form1 = Main
        D2XX_Unit_NET.ECU = New StandInECU With {.IsELRALIX = True, .Image = TestImage()}
        ECUHardware.Version.ParamDefinition = ECUVersion.ParamDef.Impreza97_8
        ECUHardware.Version.RegisterVerByte(D2XX_Unit_NET.ECU.Image(&H4002), ECUVersion.VerMsgType.ECUVER_CURRENTMAP)
        ECUHardware.Version.CreateMemoryMapFromFile()
        ECUHardware._978 = True
        Dim Comms As New Threading.Thread(Sub()
                                              Dim Protocol As New ELRALIXProtocol97Plus
                                              Dim Text As String = ""
                                              Dim Colour As Drawing.Color
                                              Dim Index As Integer
                                              Protocol.InitialiseProtocol(ConnectionName)
                                              Window.RemoteNotifyMemoryInitialised(ParameterSpace.AppRunMode.OnlineMapping)
                                              Do
                                                  Protocol.ProcessData()
                                                  Do While Protocol.IsStatusUpdateAvailable()
                                                      Protocol.GetStatusUpdate(Text, Colour, Index)
                                                      Window.RemoteUpdateStatusCtrl(Text, Colour, Index)
                                                  Loop
                                                  D2XX_Unit_NET.Sleep(10)
                                              Loop Until Protocol.IsSessionComplete()
                                          End Sub)
        Comms.IsBackground = True
        Comms.Start()
        Assert.True(WaitFor(Function() ParameterSpace.Definition.IsCollectionLoaded AndAlso Main.ESLTVLog.Nodes.Count > 0))
    End Sub

    Public Function FindNode(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        For Each Node As TreeNode In Nodes
            If Node.Text = Text Then Return Node
            Dim Found As TreeNode = FindNode(Node.Nodes, Text)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    'TickChannels: ticks each channel's box in the log tree with the mouse, then waits for the table to sync
    Public Sub TickChannels(ParamArray Channels As String())
        StartOnline()
        Dim Tree As ELRALIXLogTreeView = Main.ESLTVLog
        Assert.True(WaitFor(Function() Tree.RawDataStore.IsDataLoaded(), 20000))
        For Each Channel As String In Channels
            OnUi(Sub()
                     Dim Node As TreeNode = FindNode(Tree.Nodes, Channel)
                     If Node.Checked Then Exit Sub
                     Node.EnsureVisible()
                     Dim Box As New MouseEventArgs(MouseButtons.Left, 1, Node.Bounds.Left - 8, Node.Bounds.Top + Node.Bounds.Height \ 2, 0)
                     Raise(Tree, "OnMouseDown", Box)
                     Raise(Tree, "OnMouseUp", Box)
                 End Sub)
        Next
        Assert.True(WaitFor(Function() Tree.RawDataStore.IsDataSynced(0, 0) And Tree.RawDataStore.IsDataSynced(1, 0) And Tree.RawDataStore.IsDataSynced(2, 0)))
    End Sub

    'StartLog: Logging > Start Log once the tree allows table logging, then waits for the first line
    Public Sub StartLog()
        Assert.True(WaitFor(Function()
                                Main.StartLogToolStripMenuItem.PerformClick()
                                Return ECUHardware.DataLog.LogStore.IsLogRunning()
                            End Function))
        ' The status counts the seconds once the first line is stored.
        Assert.True(WaitFor(Function() Main.ToolStripStatusLabel3.Text.StartsWith("Logging: ") And Main.ToolStripStatusLabel3.Text <> "Logging: Table"))
    End Sub
End Module
