' Starts an online session as the program has it once detection has handed over, behind the cable
' check (which stays in force): the stand-in ECU is an ELRALIX 97/98 Impreza holding Image, ECUVersion
' gets the definition and the map byte the protocol reads, the memory map is built as CreateMemoryMap
' builds it, and ELRALIXProtocol97Plus runs on the stand-in cable on a communications thread the way
' CommsUI's routine runs a protocol, telling Form1 that the memory is initialised.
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

End Module
