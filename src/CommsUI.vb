''' <summary>
''' Runs one connection session at a time, over a serial cable or from a file. It is guarded by
''' bConnectionMade, which each entry point tests and sets under SerialCommLock and which is cleared
''' when setup fails or the session ends. ConnectToCar checks the chosen cable's EEPROM against its
''' chip ID before starting SerialPortThreadRoutine on a new thread; OpenFile only records a file
''' name, which LaunchFileProtocol later hands to the same routine. The worker polls a
''' GenericProtocol, relays its status to the Form1 given by SetStatusCtrl (which must be set
''' first), and reacts to flags set by EndSession.
''' </summary>
Public Class CommsUI
    Public Enum ConnectionType
        SerialPortType = 1
        FileType = 2
    End Enum
    Private bConnectionMade As Boolean
    Private bSerialConnection As Boolean
    Private strPrimaryConnName As String
    Private ePrimaryConnectionType As ConnectionType
    Private StatusUpdateCtrl As Form1
    Private bUserEndSessionRequest As Boolean
    Private bUserRequestRepair As Boolean

    Private SerialCommLock As Threading.ReaderWriterLockSlim
    Private CommunicationsThread As Threading.Thread

    Public Sub New()
        bConnectionMade = False
        SerialCommLock = New Threading.ReaderWriterLockSlim()
    End Sub

    Public Sub SetStatusCtrl(ByRef TextControlToUpdate As Form1)
        StatusUpdateCtrl = TextControlToUpdate
    End Sub

    Public Sub ConnectToCar()
        ' The lock is released before the dialog opens, while the flag stays set to turn away
        ' other connection attempts.
        SerialCommLock.EnterWriteLock()
        If Not bConnectionMade Then
            bConnectionMade = True
            SerialCommLock.ExitWriteLock()
            'Need to select an appropriate serial port...
            Dim SerialPortDlg As SelectSerialPortDlg
            SerialPortDlg = New SelectSerialPortDlg
            Dim diaresult As System.Windows.Forms.DialogResult
            diaresult = SerialPortDlg.ShowDialog()
            If (diaresult = Windows.Forms.DialogResult.OK) Then
                'Successful selection... Need to determine if this is a ELRALIX cable...
                Dim SerialNumber As Integer
                Dim OutputArray() As Byte
                Dim NullTermString As String
                Dim SerialString() As Byte
                Dim iCount, iMemSize As Integer
                Dim hHandle As Integer
                Dim istatus As Integer
                Dim actuallyread As Integer
                Dim bResult1, bResult2, bResult As Boolean
                Dim DecryptUnit As Crypto

                strPrimaryConnName = SerialPortDlg.strSelectedString
                ePrimaryConnectionType = ConnectionType.SerialPortType
                ' The device description is the text between the last "(" and the last ")" of the
                ' chosen entry, so "Port 3 (ABC)" gives "ABC".
                NullTermString = Mid(strPrimaryConnName, InStrRev(strPrimaryConnName, "(") + 1, InStrRev(strPrimaryConnName, ")") - InStrRev(strPrimaryConnName, "(") - 1)

                'First try immediately reading EEProm...
                istatus = FT_OpenByDescription(NullTermString, 1, hHandle)
                istatus = FTID_GetChipIDFromHandle(hHandle, SerialNumber)
                OutputArray = BitConverter.GetBytes(SerialNumber)
                DecryptUnit = New Crypto
                ReDim SerialString(0 To 7)
                istatus = FT_EE_UASize(hHandle, iMemSize)
                istatus = FT_EE_UARead(hHandle, SerialString(iCount), 8, actuallyread)
                bResult = False
                ' The cable is accepted only if the decrypted 8 bytes pass XorCheckSum and, once
                ' cut to the 4 bytes BitConverter gives for the chip ID, equal those bytes. The
                ' checksum is taken before the cut.
                SerialString = DecryptUnit.Decrypt(SerialString, 8)
                bResult1 = DecryptUnit.XorCheckSum(SerialString, SerialString.Count - 1)
                ReDim Preserve SerialString(0 To OutputArray.Length - 1)
                bResult2 = DecryptUnit.AreArraysEqual(OutputArray, SerialString)
                bResult = bResult1 And bResult2
                ' On success the flag stays set for the worker, which clears it at session end; on
                ' failure it is cleared here.
                If (bResult) Then
                    istatus = FT_Close(hHandle)
                    ePrimaryConnectionType = ConnectionType.SerialPortType
                    CommunicationsThread = New Threading.Thread(AddressOf SerialPortThreadRoutine)
                    CommunicationsThread.Start()
                Else
                    istatus = FT_Close(hHandle)
                    MsgBox("Not A Valid ELRALIX Cable", MsgBoxStyle.OkOnly, "ELRALIX Live Mapping Utility")
                    SerialCommLock.EnterWriteLock()
                    bConnectionMade = False
                    SerialCommLock.ExitWriteLock()
                End If
            Else
                SerialCommLock.EnterWriteLock()
                bConnectionMade = False
                SerialCommLock.ExitWriteLock()
            End If
        Else
            SerialCommLock.ExitWriteLock()
            MessageBox.Show("Cannot Connect while Still Connected", "ELRALIX Live Mapping Utility", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Only records and reports the file: the flag is held just while the dialog runs and no
    ''' session starts, so LaunchFileProtocol must follow. If a connection is already flagged, it
    ''' returns silently.
    ''' </summary>
    Public Sub OpenFile()
        Dim OpenFileDlog As OpenFileDialog
        Dim diaresult As System.Windows.Forms.DialogResult
        OpenFileDlog = New OpenFileDialog
        SerialCommLock.EnterWriteLock()
        If Not (bConnectionMade) Then
            bConnectionMade = True
            SerialCommLock.ExitWriteLock()
            diaresult = OpenFileDlog.ShowDialog()
            If (diaresult = Windows.Forms.DialogResult.OK) Then
                strPrimaryConnName = OpenFileDlog.FileName
                ePrimaryConnectionType = ConnectionType.FileType
                StatusUpdateCtrl.RemoteUpdateStatusCtrl("File", Drawing.Color.LightBlue, 0)
                MessageBox.Show("Opening File " & strPrimaryConnName, "ELRALIX Live Mapping Utility", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SerialCommLock.EnterWriteLock()
                bConnectionMade = False
                SerialCommLock.ExitWriteLock()

            Else
                SerialCommLock.EnterWriteLock()
                bConnectionMade = False
                SerialCommLock.ExitWriteLock()
            End If
        Else
            SerialCommLock.ExitWriteLock()
        End If
    End Sub

    ''' <summary>
    ''' Uses the name last stored in strPrimaryConnName, so OpenFile should have picked a file
    ''' first.
    ''' </summary>
    Public Sub LaunchFileProtocol()
        SerialCommLock.EnterWriteLock()
        If (Not bConnectionMade) Then
            bConnectionMade = True
            SerialCommLock.ExitWriteLock()
            ePrimaryConnectionType = ConnectionType.FileType
            CommunicationsThread = New Threading.Thread(AddressOf SerialPortThreadRoutine)
            CommunicationsThread.Start()
        Else
            SerialCommLock.ExitWriteLock()
        End If
    End Sub

    Public Function IsConnected() As Boolean
        Return bConnectionMade
    End Function

    ''' <summary>
    ''' Only raises a request; the worker calls the protocol's EndSession on its next pass and keeps
    ''' looping until IsSessionComplete.
    ''' </summary>
    Public Sub EndSession(Optional ByVal Verbose As Boolean = False)
        If (bConnectionMade) Then
            bUserEndSessionRequest = True
        Else
            If (Verbose) Then
                MessageBox.Show("Cannot End Session unless Connected", "ELRALIX Live Mapping Utility", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub SerialPortThreadRoutine(ByVal InputData As Object)
        Dim bMemInitShare As Boolean
        Dim notifColour As System.Drawing.Color
        Dim notifIndex As Integer
        Dim SerialComm As GenericProtocol
        Dim StatusNotification As String
        Dim newCommsHandler As GenericProtocol

        ' Sampled before the loop so that the memory-initialised notice goes out once, and only if
        ' the map becomes initialised during this session.
        bMemInitShare = ECUHardware.Version.IsMemoryMapInitialised

        StatusNotification = ""
        bUserEndSessionRequest = False
        bUserRequestRepair = False

        If (ePrimaryConnectionType = ConnectionType.SerialPortType) Then
            SerialComm = New AutoDetectSerialProtocol
        ElseIf (ePrimaryConnectionType = ConnectionType.FileType) Then
            SerialComm = New FileProtocol
        Else
            Exit Sub
        End If

        SerialComm.InitialiseProtocol(strPrimaryConnName)

        Do
            SerialComm.ProcessData()

            If (bUserEndSessionRequest) Then
                'Jobs done - end session...
                SerialComm.EndSession()
                bUserEndSessionRequest = False
            End If

            If (bUserRequestRepair = True) Then
                SerialComm.RequestRepair()
                bUserRequestRepair = False
            End If

            ' Pending status updates are drained fully on each pass.
            Do While SerialComm.IsStatusUpdateAvailable()
                SerialComm.GetStatusUpdate(StatusNotification, notifColour, notifIndex)
                StatusUpdateCtrl.RemoteUpdateStatusCtrl(StatusNotification, notifColour, notifIndex)
            Loop
            ' The old protocol is closed before its successor, if any, is started with the same
            ' connection name.
            If (SerialComm.IsProtocolChangeRequired()) Then
                SerialComm.CloseSession()
                newCommsHandler = SerialComm.GetNewProtocol()
                If (newCommsHandler IsNot Nothing) Then
                    SerialComm = newCommsHandler
                    SerialComm.InitialiseProtocol(strPrimaryConnName)
                End If
            End If


            If (bMemInitShare = False) And (ECUHardware.Version.IsMemoryMapInitialised) Then
                bMemInitShare = True
                StatusUpdateCtrl.RemoteNotifyMemoryInitialised(ParameterSpace.AppRunMode.OnlineMapping)
            End If

            D2XX_Unit_NET.Sleep(10)
        Loop Until (SerialComm.IsSessionComplete())
        SerialComm.CloseSession()
        ' Only one further status update is relayed here, even if more are pending.
        If (SerialComm.IsStatusUpdateAvailable()) Then
            SerialComm.GetStatusUpdate(StatusNotification, notifColour, notifIndex)
            StatusUpdateCtrl.RemoteUpdateStatusCtrl(StatusNotification, notifColour, notifIndex)
        End If
        If (SerialComm.IsUserPinRequired()) Then
            'Automatically do a connection protocol...
            StatusUpdateCtrl.RemoteConnectWithPINToolStripMenuItem_Click()
        End If

        ' Cleared last, so no new connection can begin until closing, the final status update and
        ' any PIN request are done.
        SerialCommLock.EnterWriteLock()
        bConnectionMade = False
        SerialCommLock.ExitWriteLock()

    End Sub

    ''' <summary>
    ''' Abort stops the worker before it can clear the flag itself, so the flag is cleared here.
    ''' </summary>
    Public Sub EmergencyShutdownThread()
        'This can only be called on main thread unload event...
        SerialCommLock.EnterWriteLock()
        If (bConnectionMade) Then
            CommunicationsThread.Abort()
            bConnectionMade = False
        End If
        SerialCommLock.ExitWriteLock()
    End Sub

End Class
