''' <summary>
''' Starts every serial session: reads the ECU's identification and the add-on version bytes into
''' ECUHardware.Version, builds the memory map and then asks CommsUI to hand the connection over to
''' the protocol that suits the ECU. An unknown ECU, a refused check or a missing PIN ends the
''' session instead.
''' </summary>
Public Class AutoDetectSerialProtocol
    Inherits FTSerialProtocol

    Private DetectStage As Integer = 0
    Private bEndRequested As Boolean = False
    Private bProtocolChange As Boolean = False
    Private bPinRequired As Boolean = False

    ''' <summary>
    ''' Runs once each time the transaction list drains: stage 0 asks for the identification,
    ''' stage 1 identifies the ECU and asks for its version bytes, stage 2 decides. An end request
    ''' is honoured as the base class honours it.
    ''' </summary>
    Protected Overrides Sub FetchNextCommand()
        If (Not bEndRequested) Then
            Select Case (DetectStage)
                Case 0
                    'Plain SSM identification read: three ID bytes, each registered as a version byte
                    ECUHardware.Version.ResetSSMRead()
                    Dim IDTrans As New SerialTransaction
                    IDTrans.SetParameters(New Byte() {0, &H46, &H48, &H49}, New Integer() {ECUVersion.VerMsgType.ECUVER_JECS_SSM_INC, ECUVersion.VerMsgType.ECUVER_JECS_SSM_INC, ECUVersion.VerMsgType.ECUVER_JECS_SSM_INC}, New Byte() {0, 0, 0}, 2, 500)
                    CommsTransList.AddTransaction(IDTrans)
                Case 1
                    ECUHardware.Version.FinishedSSMVersion()
                    Select Case (ECUHardware.Version.GetECUType())
                        Case ECUVersion.EcuTypeDef.ECU_UNKNOWN, ECUVersion.EcuTypeDef.ECU_VersionReadError
                            EndDetection("ECU Not Recognised")
                        Case Else
                            'Version bytes at the addresses the definitions name for them
                            If (ECUHardware.Version.ParamDefinition = ECUVersion.ParamDef.Subaru92_6) Then
                                AddVersionRead(&H2104, ECUVersion.VerMsgType.ECUVER_MAFLESSMODE)
                                AddVersionRead(&H2105, ECUVersion.VerMsgType.ECUVER_BOOSTSCALE)
                                AddVersionRead(&H2107, ECUVersion.VerMsgType.ECUVER_CURRENTMAP)
                            ElseIf (ECUHardware.Version.ParamDefinition <> ECUVersion.ParamDef.Unknown) Then
                                AddVersionRead(&H4001, ECUVersion.VerMsgType.ECUVER_ELRALIX_MINOR)
                                AddVersionRead(&H4002, ECUVersion.VerMsgType.ECUVER_CURRENTMAP)
                                AddVersionRead(&H4005, ECUVersion.VerMsgType.ECUVER_BOOSTSCALE)
                                AddVersionRead(&H400E, ECUVersion.VerMsgType.ECUVER_MAFLESSMODE)
                            End If
                    End Select
                Case 2
                    DecideProtocol()
            End Select
            DetectStage += 1
        End If
        If (bEndRequested) Then
            MyBase.FetchNextCommand()
        End If
    End Sub

    'AddVersionRead: queues a read of one byte in the protocols' framing, tagged with a VerMsgType code
    Private Sub AddVersionRead(ByVal Address As Integer, ByVal VerCode As ECUVersion.VerMsgType)
        Dim LoAddressB As Byte = Address Mod 256
        Dim HiAddressB As Byte = (Address - LoAddressB) / 256
        Dim NewTrans As New SerialTransaction
        NewTrans.SetParameters(New Byte() {&H78, HiAddressB, LoAddressB, 0}, New Integer() {-1, -1, VerCode}, New Byte() {HiAddressB, LoAddressB, 0}, 2, 500)
        CommsTransList.AddTransaction(NewTrans)
    End Sub

    'DecideProtocol: runs the ECU's checks, builds the memory map and asks for the hand-over
    Private Sub DecideProtocol()
        Dim bAccepted As Boolean = True
        ECUHardware.Version.DeclareESLECU()
        Dim EcuType As ECUVersion.EcuTypeDef = ECUHardware.Version.GetECUType()
        Dim bELRALIX As Boolean = (EcuType = ECUVersion.EcuTypeDef.ECU_JECS_92_96_ELRALIX Or EcuType = ECUVersion.EcuTypeDef.ECU_JECS_96_98_ELRALIX Or EcuType = ECUVersion.EcuTypeDef.ECU_JECS_96_98_Legacy)
        Dim b978 As Boolean = (EcuType = ECUVersion.EcuTypeDef.ECU_JECS_96_98_Impreza Or EcuType = ECUVersion.EcuTypeDef.ECU_JECS_96_98_ELRALIX Or EcuType = ECUVersion.EcuTypeDef.ECU_JECS_96_98_Legacy)
        Dim strEra As String = If(b978, "97-98 ", "92-96 ")
        If (ECUHardware.Version.IsMemoryMapInitialised()) Then
            bAccepted = ECUHardware.Version.VerifyMatchingECU()
        ElseIf (bELRALIX) Then
            bAccepted = ECUHardware.Version.IsELRALIXSerialNumberValid()
        End If
        If (Not bAccepted) Then
            EndDetection("ECU Not Accepted")
        ElseIf (ECUHardware.Version.IsPINRequired() And Not ECUHardware.Version.IsUserPinSet()) Then
            bPinRequired = True
            EndSession()
        Else
            ECUHardware.Version.CreateMemoryMap()
            If (Not ECUHardware.Version.IsMemoryMapInitialised()) Then
                EndDetection(ECUHardware.Version.GetECUDescription() & " Not Supported")
            Else
                ECUHardware._978 = b978
                SetStatusMessageAndColor(ECUHardware.Version.GetECUDescription(), Drawing.Color.Lime, 1)
                If (Not bELRALIX) Then
                    SetStatusMessageAndColor("Connect: " & strEra & "SSM", Drawing.Color.Lime, 0)
                ElseIf (ECUHardware.CurrentMap And b978) Then
                    SetStatusMessageAndColor("Connect: CURRENT Map 97-98 ELRALIX", Drawing.Color.Lime, 0)
                Else
                    SetStatusMessageAndColor("Connect: Map " & ECUHardware.Version.GetMapNumber().ToString & " " & strEra & "ELRALIX", Drawing.Color.Lime, 0)
                End If
                bProtocolChange = True
            End If
        End If
    End Sub

    'EndDetection: reports why the ECU can't be used on status label 1 and ends the session
    Private Sub EndDetection(ByVal strReason As String)
        SetStatusMessageAndColor(strReason, Drawing.Color.Red, 1)
        EndSession()
    End Sub

    Public Overrides Sub EndSession()
        bEndRequested = True
        MyBase.EndSession()
    End Sub

    Public Overrides Function IsProtocolChangeRequired() As Boolean
        Return bProtocolChange
    End Function

    ''' <summary>
    ''' Stock ECUs get the SSM protocols, ELRALIX ECUs the ELRALIX ones; the 92/96 firmware that
    ''' the 92/96 definition sets apart (0.35) gets ELRALIXProtocoli92.
    ''' </summary>
    Public Overrides Function GetNewProtocol() As GenericProtocol
        Select Case (ECUHardware.Version.GetECUType())
            Case ECUVersion.EcuTypeDef.ECU_JECS_92_96_Impreza
                Return New SSMProtocoli92()
            Case ECUVersion.EcuTypeDef.ECU_JECS_96_98_Impreza
                Return New SSMProtocoli97()
            Case ECUVersion.EcuTypeDef.ECU_JECS_92_96_ELRALIX
                If (ECUHardware.Version.IsELRALIXVersionValid() And ECUHardware.Version.GetELRALIXMajorVersion() = 0 And ECUHardware.Version.GetELRALIXMinorVersion() = 35) Then
                    Return New ELRALIXProtocoli92()
                End If
                Return New ELRALIXProtocol92Plus()
            Case Else
                Return New ELRALIXProtocol97Plus()
        End Select
    End Function

    Public Overrides Function IsUserPinRequired() As Boolean
        Return bPinRequired
    End Function
End Class
