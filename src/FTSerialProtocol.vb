''' <summary>
''' Drives a serial link through the D2XX_Unit_NET device calls, polling for received bytes and
''' writing queued frames each time ProcessData runs. InitialiseProtocol must be called first: it
''' opens the device named by the text inside the last parentheses of its argument, configures it,
''' and starts the stopwatch that times replies. Each cycle appends read bytes to RxReadBuffer,
''' hands them to CommsTransList for matching, steps through recovery stages on errors, asks
''' FetchNextCommand for new work when the list is ready, and transmits whatever the list yields.
''' Status messages are queued under QLock and drained through IsStatusUpdateAvailable and
''' GetStatusUpdate.
''' </summary>
Public Class FTSerialProtocol
    Inherits GenericProtocol

    Private SerialPortHandle As Integer
    Private bSerialHandleValid As Boolean
    Private bUserEndSession As Boolean
    Private bRequestEndSession As Boolean
    Private strSerialCode As String
    ''' <summary>
    ''' The three status queues are always enqueued and dequeued together under QLock, so their
    ''' heads line up as one message, color and index.
    ''' </summary>
    Private strStatusMessageQ As Queue(Of String)
    Private colStatusColorQ As Queue(Of System.Drawing.Color)
    Private nStatusIndex As Queue(Of Integer)
    Private QLock As System.Threading.ReaderWriterLockSlim

    Protected strCloseStatusMessage As String = "Not Connected"

    ''' <summary>
    ''' Received bytes accumulate from index 0, and RxReadBufferPtr is the count held so far; reads
    ''' only ask for the room left below 1024.
    ''' </summary>
    Private RxReadBuffer(1024) As Byte
    Private RxReadBufferPtr As Integer
    ''' <summary>
    ''' Counts consecutive repair attempts and selects the AttemptRecovery stage; only a CheckResult
    ''' of 1 returns it to 0.
    ''' </summary>
    Private RecoveryStatus As Integer
    Private bDoRepair As Boolean
    Protected CommsTransList As TransactionList
    ''' <summary>
    ''' TimeoutTimer restarts on each transmit and LastReceivedBytes holds its reading at the last
    ''' receipt, so ElapsedMilliseconds - LastReceivedBytes is the quiet time since data last
    ''' arrived, or since the transmit while it is still 0.
    ''' </summary>
    Protected TimeoutTimer As Stopwatch
    Protected LastReceivedBytes As Integer

    ''' <summary>
    ''' DebugWriteBytes and DebugWriteBytesHex use DebugWriter directly, so they need
    ''' StartDebugWriter to have run first, which InitialiseProtocol does at its end.
    ''' </summary>
    Dim DebugFlag As Boolean = False
    Dim DebugWriter As IO.StreamWriter

    ''' <summary>
    ''' The port stays closed here; only the queues, lock, stopwatch and transaction list are built,
    ''' and the list is seeded before any device exists.
    ''' </summary>
    Sub New()
        'start with an empty transaction list
        bSerialHandleValid = False
        bUserEndSession = False
        bRequestEndSession = False
        strSerialCode = ""
        RxReadBufferPtr = 0
        QLock = New System.Threading.ReaderWriterLockSlim()
        strStatusMessageQ = New Queue(Of String)
        colStatusColorQ = New Queue(Of System.Drawing.Color)
        nStatusIndex = New Queue(Of Integer)
        TimeoutTimer = New Stopwatch()
        RecoveryStatus = 0
        bDoRepair = False
        CommsTransList = New TransactionList()
        ResetTransactionList()
    End Sub

    ''' <summary>
    ''' FullResetTransactions replaces everything in the list with the first transaction, then a
    ''' single-byte &amp;H12 transaction is queued behind it. AttemptRecovery stage 1 builds the
    ''' same pair with 600 instead of 1000 in the fifth argument.
    ''' </summary>
    Protected Overridable Sub ResetTransactionList()
        'append two master requirement that are checked periodically
        Dim NewTrans As New SerialTransaction
        With NewTrans
            .SetParameters(New Byte() {1, 2, 3, 4}, New Integer() {-1, -1, -1, -1}, New Byte() {1, 2, 3, 4}, 0, 1000, False, 0)
        End With
        CommsTransList.FullResetTransactions(NewTrans)
        NewTrans = New SerialTransaction
        With NewTrans
            .SetParameters(New Byte() {&H12}, New Integer() {}, New Byte() {}, 1, 1000, False, 300)
        End With
        CommsTransList.AddTransaction(NewTrans)
    End Sub

    ''' <summary>
    ''' Subclasses override this to change line settings; the values pass unchanged to
    ''' FT_SetBaudRate and FT_SetDataCharacteristics.
    ''' </summary>
    Protected Overridable Sub GetSerialSpecification(ByRef BaudRate As Integer, ByRef DataBits As Integer, ByRef StopBits As Integer, ByRef Parity As Integer)
        BaudRate = 1954
        DataBits = 8
        StopBits = 0
        Parity = 2
    End Sub

    Public Overrides Sub InitialiseProtocol(ByRef strOpenReference As String)
        'opens the FTD2xx port and configures it for communicating with the ECU
        strSerialCode = Mid(strOpenReference, InStrRev(strOpenReference, "(") + 1, InStrRev(strOpenReference, ")") - InStrRev(strOpenReference, "(") - 1)
        ' strSerialCode is the text between the last '(' and the last ')': for "Cable (A1B2) " the
        ' brackets sit at 7 and 12, so Mid(s, 8, 4) gives A1B2.
        Dim iFTStatus As Integer = D2XX_Unit_NET.FT_OpenByDescription(strSerialCode, 1, SerialPortHandle)
        Dim Baud, Bits, [Stop], Par As Integer
        ' Each setup step runs only if every earlier one returned 0, so the first nonzero status
        ' survives in iFTStatus and decides the report below.
        If (iFTStatus = 0) Then
            bSerialHandleValid = True
            GetSerialSpecification(Baud, Bits, [Stop], Par)
            iFTStatus = D2XX_Unit_NET.FT_ResetDevice(SerialPortHandle)
        End If
        If (iFTStatus = 0) Then
            iFTStatus = D2XX_Unit_NET.FT_SetBaudRate(SerialPortHandle, Baud)
        End If
        If (iFTStatus = 0) Then
            iFTStatus = D2XX_Unit_NET.FT_SetDataCharacteristics(SerialPortHandle, Bits, [Stop], Par)
        End If
        If (iFTStatus = 0) Then
            iFTStatus = D2XX_Unit_NET.FT_SetFlowControl(SerialPortHandle, 0, 0, 0)
        End If
        If (iFTStatus = 0) Then
            iFTStatus = D2XX_Unit_NET.FT_SetTimeouts(SerialPortHandle, 20, 20)
        End If
        ' The stopwatch starts whether or not opening succeeded, since ProcessData measures reply
        ' gaps against it.
        TimeoutTimer.Reset()
        LastReceivedBytes = 0
        TimeoutTimer.Start()

        'Update windows
        If (iFTStatus <> 0) Then
            ' Marks the session complete; if the open itself failed, bSerialHandleValid stays
            ' False and ProcessData does nothing.
            SetStatusMessageAndColor("Unable to open Serial Port", Drawing.Color.Red, 0)
            bUserEndSession = True
        Else
            'Announce logging capabilities for Table type logger, as the comm list should now be initialised
            AnnounceTableLogCapabilities()
        End If

        ' Passing False truncates OutLog.txt in the working directory on every open, including
        ' reopens from AttemptRecovery.
        StartDebugWriter()
    End Sub

    ''' <summary>
    ''' Order matters in this cycle: new bytes are checked against the list before anything is sent,
    ''' and the reply timer is restarted only after a write.
    ''' </summary>
    Public Overrides Sub ProcessData()
        'pushes queued writes to the Serial port, and collects all available read data into the transaction list

        If (bSerialHandleValid) Then
            'read as many bytes are available, and write as many as possible
            Dim FTStatus As Integer
            Dim VoltageStatus, BytesRead, BytesWritten As Integer
            'process rx bytes
            Dim ForceClose As Boolean = False

            ' The read lands at RxReadBuffer(RxReadBufferPtr) and asks for at most the space left,
            ' e.g. with 1000 bytes held, at most 24 more.
            If ((RxReadBufferPtr < 1024) And bSerialHandleValid) Then
                FTStatus = D2XX_Unit_NET.FT_Read_Bytes(SerialPortHandle, RxReadBuffer(RxReadBufferPtr), 1024 - RxReadBufferPtr, BytesRead)
                If ((FTStatus = 0) And (BytesRead > 0)) Then
                    FTStatus = D2XX_Unit_NET.FT_GetModemStatus(SerialPortHandle, VoltageStatus)
                    DebugWriteBytesHex("MODEMSTATUS: ", VoltageStatus)
                    ' Only these three modem status values accept the new bytes; any other value
                    ' drops the whole buffer, purges and resets the device, rebuilds the
                    ' transaction list and forces the CheckResult 1 path.
                    If (VoltageStatus = &H6000 Or VoltageStatus = 0 Or VoltageStatus = &H7000) Then
                        'Overrun flag is part of the voltage status
                        If (BytesRead <> 0) Then
                            'show these
                            DebugWriteBytes("RX:", RxReadBuffer, RxReadBufferPtr, BytesRead)
                            RxReadBufferPtr += BytesRead
                            LastReceivedBytes = TimeoutTimer.ElapsedMilliseconds
                        End If
                    Else
                        'some overrun or data error has occured. flush incoming buffers for next chance.
                        RxReadBufferPtr = 0 'reset rx buffer
                        D2XX_Unit_NET.FT_Purge(SerialPortHandle, 3)
                        D2XX_Unit_NET.FT_ResetDevice(SerialPortHandle)
                        ResetTransactionList()
                        FTStatus = D2XX_Unit_NET.FT_GetModemStatus(SerialPortHandle, VoltageStatus)
                        ForceClose = True
                        Console.WriteLine("Modem status error: " & VoltageStatus.ToString("X"))
                    End If
                ElseIf (FTStatus = 4) Then
                    'Device access failure is indicative of the device having been disconnected.
                    FTStatus = D2XX_Unit_NET.FT_GetModemStatus(SerialPortHandle, VoltageStatus)
                    ' Here the session is marked complete so the caller can stop, and ForceClose
                    ' also skips checking the emptied buffer.
                    RxReadBufferPtr = 0 'reset rx buffer
                    ForceClose = True
                    bUserEndSession = True 'just close down comms.
                End If
            End If

            'process all the data that can be processed, whilst moving unprocessed data back to the start of the uproc buffer
            DebugWriteBytes("RXBUF: ", RxReadBuffer, 0, RxReadBufferPtr)
            Dim CheckResult As Integer
            ' ForceClose bypasses NewDataToCheck and takes the CheckResult 1 branch, which clears
            ' RecoveryStatus and any pending repair.
            If (ForceClose) Then
                CheckResult = 1
            Else
                'important to check for new comms data immediately after receipt - otherwise, frames may be fed in in small chunks and be processed before they are complete
                CheckResult = CommsTransList.NewDataToCheck(RxReadBuffer, RxReadBufferPtr, TimeoutTimer.ElapsedMilliseconds - LastReceivedBytes)
            End If
            ' Results 1, 2 and 4 are handled; any other value leaves bDoRepair as it was,
            ' including a repair set through RequestRepair.
            Select Case (CheckResult)
                Case 1
                    RecoveryStatus = 0
                    bDoRepair = False
                Case 2
                    bDoRepair = True
                Case 4
                    ' ResendPinNumber returns False in this class, so a result of 4 leads to
                    ' repair unless a subclass overrides it.
                    If (Not ResendPinNumber()) Then
                        'If there's no user pin to send, switch into a repair mode
                        bDoRepair = True
                    End If
            End Select
            DebugWriteBytes("WATCH: ", New Byte() {CByte(CheckResult)}, 0, 1)

            'If the comm status is an error, try automatic repair
            If (bDoRepair) Then
                'increment repair strategy, and partially reset session
                RecoveryStatus += 1
                ' Repeated failures escalate: stage 1 resets the list, stage 2 closes and reopens
                ' the port, stage 3 ends the session, unless ECUHardware.CurrentMap diverts every
                ' stage to a list reset.
                AttemptRecovery(RecoveryStatus)
                bDoRepair = False
            End If

            'identify the next command(s) for logging, prioritising background reads when logging is uninterupted
            If (CommsTransList.ReadyToReload) Then
                FetchNextCommand()
            End If

            'Write serial data to buffer as transaction list dictates
            Dim TxBuffer(-1) As Byte
            ' An empty TxBuffer after this call means nothing is due at the given time, and no
            ' write happens this cycle.
            CommsTransList.GetDataToTransmit(TxBuffer, TimeoutTimer.ElapsedMilliseconds)
            If (TxBuffer.Count <> 0) Then
                ' After a write the timer restarts and LastReceivedBytes is zeroed, so the next
                ' NewDataToCheck gap is measured from this transmit.
                FTStatus = D2XX_Unit_NET.FT_Write_Bytes(SerialPortHandle, TxBuffer(0), TxBuffer.Count - 1, BytesWritten)
                TimeoutTimer.Reset()
                LastReceivedBytes = 0
                TimeoutTimer.Start()
                DebugWriteBytes("TX:", TxBuffer, 0, TxBuffer.Count - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only when CommsTransList reports ReadyToReload, which is also where a pending end
    ''' request becomes completion. Memory read and write requests come first; with none pending,
    ''' the logger state decides: ad hoc and table logging queue their own reads, while logging off
    ''' or replay fall back to background reads, and with none of those PauseSession is called.
    ''' </summary>
    Protected Overridable Sub FetchNextCommand()
        If (bRequestEndSession) Then
            bUserEndSession = True
        Else
            'obtain all read and write requests, and sort them into lists for single and multi-byte
            'read commands.
            Dim GeneralCommsCommands As New List(Of MemoryCommand)
            ECUHardware.Memory.GetNextCommand(GeneralCommsCommands, GetMaxReadBytes(), GetMaxWriteBytes())
            If (GeneralCommsCommands.Count <> 0) Then
                ' The first command's ReadCommand flag chooses read or write for the whole list,
                ' and a count of one chooses the single-byte path.
                If (GeneralCommsCommands.First.ReadCommand) Then
                    If (GeneralCommsCommands.Count = 1) Then
                        DoSingleByteRead(GeneralCommsCommands.First)
                    Else
                        DoMultiByteRead(GeneralCommsCommands)
                    End If
                Else
                    If (GeneralCommsCommands.Count = 1) Then
                        DoSingleByteWrite(GeneralCommsCommands.First)
                    Else
                        DoMultiByteWrite(GeneralCommsCommands)
                    End If
                End If
            Else
                'Only produce datalog commands if there are no pending read or write requests
                Dim InterruptBackgroundLogFlag As Boolean = False
                Select Case (ECUHardware.DataLog.GetLoggerState())
                    Case DataLogger.LoggingMethod.LM_LogOff
                        InterruptBackgroundLogFlag = True
                    Case DataLogger.LoggingMethod.LM_AdHoc
                        GetAdHocLogData()
                    Case DataLogger.LoggingMethod.LM_Table
                        GetTableLogData()
                    Case DataLogger.LoggingMethod.LM_Replay
                        InterruptBackgroundLogFlag = True
                End Select
                If (InterruptBackgroundLogFlag) Then
                    'Produce background read commands unless logging mode has been disabled or bumped
                    ECUHardware.Memory.CheckBkgdlRequest(GeneralCommsCommands, GetMaxReadBytes())
                    If (GeneralCommsCommands.Count = 0) Then
                        PauseSession()
                    Else
                        If (GeneralCommsCommands.Count = 1) Then
                            DoSingleByteRead(GeneralCommsCommands.First)
                        Else
                            DoMultiByteRead(GeneralCommsCommands)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Subclasses override these to change the limits handed to GetNextCommand and
    ''' CheckBkgdlRequest.
    ''' </summary>
    Public Overridable Function GetMaxReadBytes() As Integer
        Return 1
    End Function

    Public Overridable Function GetMaxWriteBytes() As Integer
        Return 1
    End Function

    ''' <summary>
    ''' Splits the address into bytes: for &amp;H1234 (4660), LoAddress = 4660 Mod 256 = 52
    ''' (&amp;H34) and HiAddress = (4660 - 52) / 256 = 18 (&amp;H12). Addresses must lie in 0 to
    ''' 65535, since a HiAddress above 255 does not fit the Byte conversion. The address itself
    ''' fills the third slot of the integer array, after two -1 entries.
    ''' </summary>
    Public Overridable Sub DoSingleByteRead(ByRef ReadCommand As MemoryCommand)
        Dim LoAddress As Integer = ReadCommand.Address Mod 256
        Dim HiAddress As Integer = (ReadCommand.Address - LoAddress) / 256
        Dim LoAddressB As Byte = LoAddress
        Dim HiAddressB As Byte = HiAddress
        Dim NewTrans As New SerialTransaction
        With NewTrans
            .SetParameters(New Byte() {&H78, HiAddressB, LoAddressB, 0}, New Integer() {-1, -1, ReadCommand.Address}, New Byte() {HiAddressB, LoAddressB, 0}, 2, 500, False, 0)
        End With
        CommsTransList.AddTransaction(NewTrans)
    End Sub

    ''' <summary>
    ''' A value of -1 from GetNextAdHocAddress means no address is queued, and the session pauses
    ''' instead. Otherwise the frame matches DoSingleByteRead, then takes SetSyncRules(3) and the
    ''' data-log flag.
    ''' </summary>
    Public Overridable Sub GetAdHocLogData()
        Dim AdHocLogItemAddress As Integer
        Dim LoAddress As Integer
        Dim HiAddress As Integer
        Dim LoAddressB As Byte
        Dim HiAddressB As Byte
        AdHocLogItemAddress = ECUHardware.DataLog.GetNextAdHocAddress
        If (AdHocLogItemAddress = -1) Then
            PauseSession()
        Else
            LoAddress = AdHocLogItemAddress Mod 256
            HiAddress = (AdHocLogItemAddress - LoAddress) / 256
            LoAddressB = LoAddress
            HiAddressB = HiAddress
            Dim NewTrans As New SerialTransaction
            With NewTrans
                .SetParameters(New Byte() {&H78, HiAddressB, LoAddressB, 0}, New Integer() {-1, -1, AdHocLogItemAddress}, New Byte() {HiAddressB, LoAddressB, 0}, 2, 500, False, 0)
            End With
            NewTrans.SetSyncRules(3)
            NewTrans.SetDataLogFlag(True)
            CommsTransList.AddTransaction(NewTrans)
        End If
    End Sub

    ''' <summary>
    ''' Queues the same fixed &amp;H77 frame on every call, flagged as a data-log transaction;
    ''' unlike the ad hoc path it never pauses.
    ''' </summary>
    Public Overridable Sub GetTableLogData()
        Dim TblTrans As New SerialTransaction
        With TblTrans
            .SetParameters(New Byte() {&H77, 1, 2, 3}, New Integer() {-1, -501, -500}, New Byte() {&H77, 0, 0}, 3, 500, False, 0)
        End With
        TblTrans.SetDataLogFlag(True)
        CommsTransList.AddTransaction(TblTrans)
    End Sub

    Public Overridable Sub DoSingleByteWrite(ByRef WriteCommand As MemoryCommand)

    End Sub

    Public Overridable Sub DoMultiByteRead(ByRef ReadCommand As List(Of MemoryCommand))

    End Sub

    Public Overridable Sub DoMultiByteWrite(ByRef WriteCommand As List(Of MemoryCommand))

    End Sub

    ''' <summary>
    ''' Calls made while the list reports state 1 add nothing, so a pause transaction is not queued
    ''' again in that state.
    ''' </summary>
    Public Overridable Sub PauseSession()
        If (CommsTransList.GetCurrentState <> 1) Then
            Dim PauseTrans As New SerialTransaction
            With PauseTrans
                .SetParameters(New Byte() {&H12}, New Integer() {}, New Byte() {}, 1, 1000, False, 500)
            End With
            PauseTrans.SetSyncRules(3)
            CommsTransList.AddTransaction(PauseTrans)
        End If
    End Sub

    ''' <summary>
    ''' The first call only sets bRequestEndSession, which FetchNextCommand turns into completion on
    ''' its next run; a second call marks the session complete at once.
    ''' </summary>
    Public Overrides Sub EndSession()
        'sets a marked so that is processed in the next sesion processing cycle
        If (Not bRequestEndSession) Then
            bRequestEndSession = True
        Else
            bUserEndSession = True
        End If
    End Sub

    ''' <summary>
    ''' Each part is guarded, so a repeated call only reruns DisableTableLogging; AttemptRecovery
    ''' stage 2 also calls this before reopening.
    ''' </summary>
    Public Overrides Sub CloseSession()
        'forces wrap down; Call during form close events
        If (bSerialHandleValid) Then
            Dim CloseStatus As Integer = D2XX_Unit_NET.FT_Close(SerialPortHandle)
            SetStatusMessageAndColor(strCloseStatusMessage, Drawing.Color.Silver, 0)
            bSerialHandleValid = False
        End If
        If (DebugFlag = True) Then
            DebugWriter.Close()
            DebugFlag = False
        End If
        ECUHardware.DataLog.LogTable.DisableTableLogging()
    End Sub

    ''' <summary>
    ''' bDoRepair is read in the next ProcessData cycle and escalates RecoveryStatus like any other
    ''' failure, unless that cycle's check returns 1, which clears it.
    ''' </summary>
    Public Overrides Sub RequestRepair()
        bDoRepair = True
    End Sub

    Public Overrides Function IsSessionComplete() As Boolean
        IsSessionComplete = bUserEndSession
    End Function

    ''' <summary>
    ''' Enqueues under the write lock so the three queues stay aligned when GetStatusUpdate dequeues
    ''' them.
    ''' </summary>
    Protected Sub SetStatusMessageAndColor(ByVal strStatusMessageUpdate As String, ByVal colStatusColorUpdate As System.Drawing.Color, Optional ByVal StatusIndex As Integer = 0)
        QLock.EnterWriteLock()
        strStatusMessageQ.Enqueue(strStatusMessageUpdate)
        colStatusColorQ.Enqueue(colStatusColorUpdate)
        nStatusIndex.Enqueue(StatusIndex)
        QLock.ExitWriteLock()
    End Sub

    Public Overrides Function IsStatusUpdateAvailable() As Boolean
        QLock.EnterReadLock()
        IsStatusUpdateAvailable = strStatusMessageQ.Count <> 0
        QLock.ExitReadLock()
    End Function

    ''' <summary>
    ''' Returns one entry per call, oldest first; with nothing queued it yields an empty string,
    ''' Silver and 0.
    ''' </summary>
    Public Overrides Sub GetStatusUpdate(ByRef UpdateString As String, ByRef UpdateColor As System.Drawing.Color, ByRef UpdateIndex As Integer)
        If (strStatusMessageQ.Count <> 0) Then
            QLock.EnterWriteLock()
            UpdateString = strStatusMessageQ.Dequeue
            UpdateColor = colStatusColorQ.Dequeue
            UpdateIndex = nStatusIndex.Dequeue
            QLock.ExitWriteLock()
        Else
            UpdateString = ""
            UpdateColor = System.Drawing.Color.Silver
            UpdateIndex = 0
        End If
    End Sub

    Public Overrides Function IsProtocolChangeRequired() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns a fresh, unopened instance; in this class IsProtocolChangeRequired always returns
    ''' False.
    ''' </summary>
    Public Overrides Function GetNewProtocol() As GenericProtocol
        Return New FTSerialProtocol()
    End Function

    ''' <summary>
    ''' When ECUHardware.CurrentMap is true, every stage only rebuilds the transaction list. Stage
    ''' values above 3 match no case and do nothing.
    ''' </summary>
    Protected Overridable Sub AttemptRecovery(ByVal Stage As Integer)
        If (ECUHardware.CurrentMap) Then
            ResetTransactionList()
        Else
            Select Case (Stage)
                Case 1
                    'just clean the pending request list and reset all sync testing; 
                    Dim NewTrans As New SerialTransaction
                    With NewTrans
                        .SetParameters(New Byte() {1, 2, 3, 4}, New Integer() {-1, -1, -1, -1}, New Byte() {1, 2, 3, 4}, 0, 1000, False, 0)
                    End With
                    CommsTransList.FullResetTransactions(NewTrans)
                    NewTrans = New SerialTransaction
                    With NewTrans
                        .SetParameters(New Byte() {&H12}, New Integer() {}, New Byte() {}, 1, 600, False, 300)
                    End With
                    CommsTransList.AddTransaction(NewTrans)
                Case 2
                    'close comms completely, and reopen
                    CloseSession()
                    ' Wrapping the code in parentheses lets InitialiseProtocol extract it again:
                    ' A1B2 becomes " (A1B2) ", whose brackets at 2 and 7 give Mid(s, 3, 4) = A1B2.
                    InitialiseProtocol(" (" & strSerialCode & ") ")
                Case 3
                    bUserEndSession = True 'just close down comms.
            End Select
        End If
    End Sub

    Public Overridable Function ResendPinNumber() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Runs only after a successful open; this default disables table logging, and subclasses
    ''' override it to announce their own capabilities.
    ''' </summary>
    Public Overridable Sub AnnounceTableLogCapabilities()
        ECUHardware.DataLog.LogTable.DisableTableLogging()
    End Sub

    Public Sub StartDebugWriter()
        DebugFlag = True
        DebugWriter = New IO.StreamWriter("OutLog.txt", False)
    End Sub

    ''' <summary>
    ''' Writes each byte as a decimal number after a space; a NumBytes of 0 writes just the prefix
    ''' and a newline.
    ''' </summary>
    Private Sub DebugWriteBytes(ByRef PrefixString As String, ByRef ByteArray() As Byte, ByVal StartPosition As Integer, ByVal NumBytes As Integer)
        Dim ItemIndex As Integer
        DebugWriter.Write(PrefixString)
        For ItemIndex = StartPosition To StartPosition + NumBytes - 1
            DebugWriter.Write(" ")
            DebugWriter.Write(ByteArray(ItemIndex))
        Next
        DebugWriter.WriteLine()
    End Sub

    Private Sub DebugWriteBytesHex(ByRef PrefixString As String, ByVal WriteValue As Integer)
        DebugWriter.Write(PrefixString)
        DebugWriter.Write(WriteValue.ToString("X"))
        DebugWriter.WriteLine()
    End Sub

    Public Overrides Function IsUserPinRequired() As Boolean
        Return False
    End Function

End Class
