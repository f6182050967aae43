''' <summary>
''' Describes one request and reply exchange: the bytes to send, what each reply byte must be or
''' where it belongs, the state to move to on success, and the timeouts. CheckSync decides from the
''' bytes received so far whether the reply is complete and matches, or matches an alternative
''' sequence. ConsumeData then hands each reply byte to ECUHardware and shifts the unconsumed bytes
''' to the front of the buffer. A QuietLinkTimeout above 1 turns the transaction into a timed quiet
''' period that needs no reply.
''' </summary>
Public Class SerialTransaction
    Public Enum CheckSyncResult As Int32
        SyncIncomplete = 0
        SyncError = 1
        SyncSuccess = 2
        SyncTimeout = 3
        SyncPinError = 4
    End Enum

    Private Class AltSyncCode
        Public ByteStream() As Byte
        Public AltSyncResult As CheckSyncResult
    End Class

    Private TxCode() As Byte
    ''' <summary>
    ''' Each entry covers one expected reply byte. -1 means the byte must equal the matching
    ''' SequenceConst entry, 0 and above is a memory address, -3 to -299 goes to RegisterVerByte,
    ''' and -500 to -999 is a log-table entry. Any other value, such as -2, is received but ignored.
    ''' </summary>
    Private SequenceAddr() As Int32
    Private SequenceConst() As Byte
    Private SyncRulesType As Int32
    Private SuccessState As Int32
    Private TimeoutMillisecs As Int32
    Private bFlagIsOneShot As Boolean
    ''' <summary>
    ''' Above 1, CheckSync succeeds on elapsed time alone and ConsumeData consumes nothing.
    ''' </summary>
    Private DeadLinkTimeout As Int32
    Private bDataLogTrans As Boolean
    Private bSpecialReport As Boolean = False
    Private SpecRepAddress As Int32
    Private SpecRepData As Byte
    Private SpecRepType As Byte
    Private OtherSyncList As List(Of AltSyncCode)

    Public Sub New()
    End Sub

    Public Sub SetParameters(ByVal iTxCode() As Byte, _
        ByVal iSequenceAddr() As Int32, ByVal iSequenceConst() As Byte, _
        ByVal TransitionToState As Int32, ByVal DefaultTimeout As Int32, _
        Optional ByVal OneShotFlag As Boolean = False, Optional ByVal QuietLinkTimeout As Int32 = 0)

        ' The arrays are copied, so callers may reuse their own arrays after the call.
        ReDim TxCode(iTxCode.Length - 1)
        System.Array.Copy(iTxCode, TxCode, iTxCode.Length)
        ReDim SequenceAddr(iSequenceAddr.Length - 1)
        System.Array.Copy(iSequenceAddr, SequenceAddr, iSequenceAddr.Length)
        ReDim SequenceConst(iSequenceConst.Length - 1)
        System.Array.Copy(iSequenceConst, SequenceConst, iSequenceConst.Length)
        SuccessState = TransitionToState
        TimeoutMillisecs = DefaultTimeout
        bFlagIsOneShot = OneShotFlag
        DeadLinkTimeout = QuietLinkTimeout

        ' These resets undo any earlier SetSyncRules or SetDataLogFlag, so those must be called
        ' after this.
        SyncRulesType = 1
        bDataLogTrans = False
    End Sub

    Public Sub SetSyncRules(ByVal NewRules As Int32)
        SyncRulesType = NewRules
    End Sub

    Public Sub SetDataLogFlag(ByVal bNewFlagSetting As Boolean)
        bDataLogTrans = bNewFlagSetting
    End Sub

    Public Function IsDataLogTransaction() As Boolean
        Return bDataLogTrans
    End Function

    Public Function CheckSync(ByRef RxInputData As Byte(), ByRef RxCount As Int32, ByVal ElapsedTime As Int32) As CheckSyncResult
        CheckSync = SerialTransaction.CheckSyncResult.SyncIncomplete

        If DeadLinkTimeout > 1 Then
            ' With a 500 ms quiet timeout, an elapsed time of 499 stays SyncIncomplete and 500
            ' returns SyncSuccess.
            If ElapsedTime >= DeadLinkTimeout Then
                CheckSync = SerialTransaction.CheckSyncResult.SyncSuccess
            End If
            Exit Function
        End If

        Dim i As Int32

        ''  Check for Received Data to mark Received Byte(s) as Successful Completion
        ''  No Support for Re-Syncing Yet -- debatable if that is necessary given the current architecture.

        If RxCount >= SequenceAddr.Length Then
            ' Once as many bytes as SequenceAddr entries have arrived, the result is success
            ' unless a -1 entry differs from its constant; extra bytes are ignored here. For
            ' example, expecting &H12 &H34 and receiving &H12 &H35 &H07 gives SyncError. An empty
            ' SequenceAddr succeeds at once.
            CheckSync = SerialTransaction.CheckSyncResult.SyncSuccess

            For i = 0 To SequenceAddr.Length - 1
                If SequenceAddr(i) = -1 Then
                    If SequenceConst(i) <> RxInputData(i) Then
                        CheckSync = SerialTransaction.CheckSyncResult.SyncError
                    End If
                End If
            Next
        End If

        ' Alternatives are consulted only when the normal check did not succeed and AddAltSync has
        ' been called.
        If CheckSync = CheckSyncResult.SyncSuccess Or (Me.OtherSyncList Is Nothing) Then
            Exit Function
        End If

        Dim SyncAttempted As Boolean = False
        Dim SyncIndex As Int32

        If OtherSyncList.Count = 0 Then
            SyncAttempted = True
        End If

        SyncIndex = 0

        Dim CheckOneSequence As Boolean

        ' Each alternative is compared with the first ByteStream.Length received bytes. The first
        ' match in list order sets the result; otherwise the earlier result stands.
        While (Not SyncAttempted)
            If RxCount >= Me.OtherSyncList(SyncIndex).ByteStream.Length Then
                CheckOneSequence = True

                For i = 0 To Me.OtherSyncList(SyncIndex).ByteStream.Length - 1
                    If RxInputData(i) <> Me.OtherSyncList(SyncIndex).ByteStream(i) Then
                        CheckOneSequence = False
                    End If
                Next

                If CheckOneSequence Then
                    SyncAttempted = True
                    CheckSync = Me.OtherSyncList(SyncIndex).AltSyncResult
                End If
            End If

            SyncIndex += 1
            If SyncIndex >= Me.OtherSyncList.Count Then
                SyncAttempted = True
            End If
        End While

    End Function

    Public Function ConsumeData(ByRef RxReadData As Byte(), ByVal ValidBytes As Int32) As Int32

        Dim TargetMappableAddresses As Int32 = -1

        If DeadLinkTimeout > 1 Then
            Return 0
        End If

        ' LogUpdate sets TargetMappableAddresses by reference, and only when it returns True is
        ' the byte also reported as a memory read at that address.
        For i As Int32 = 0 To SequenceAddr.Length - 1
            If SequenceAddr(i) < -2 And SequenceAddr(i) > -300 Then
                ' If the Represented Address is a Responding ID Block Entry
                ECUHardware.Version.RegisterVerByte(RxReadData(i), SequenceAddr(i))
            ElseIf SequenceAddr(i) > -1 Then
                ' If the Represented Address is a Traditional Memory Address
                ECUHardware.Memory.MemoryReadEvent(SequenceAddr(i), RxReadData(i))
                If bDataLogTrans Then
                    ECUHardware.DataLog.DataLogEvent(SequenceAddr(i), RxReadData(i))
                End If
            ElseIf SequenceAddr(i) <= -500 And SequenceAddr(i) >= -999 Then
                ' If the Represented Address is a LogTable Entry
                If ECUHardware.DataLog.LogTable.LogUpdate(SequenceAddr(i), RxReadData(i), SequenceConst(i), TargetMappableAddresses) Then
                    ' This is the first Byte for this LogTable Entry
                    ECUHardware.Memory.MemoryReadEvent(TargetMappableAddresses, RxReadData(i))
                End If
            End If
        Next

        ' The special report is sent once, after all reply bytes.
        If bSpecialReport Then
            ECUHardware.Memory.MemoryReadEvent(SpecRepAddress, SpecRepData)
        End If

        ' Leftover bytes move to the front. With 37 valid bytes and three entries, the bytes from
        ' index 3 move to index 0 and 34 is returned. The loop runs to ValidBytes inclusive, so
        ' the buffer must hold at least ValidBytes+1 elements.
        For i As Int32 = SequenceAddr.Length To ValidBytes
            RxReadData(i - SequenceAddr.Length) = RxReadData(i)
        Next

        Return ValidBytes - SequenceAddr.Length

    End Function

    Public Function GetSuccessState() As Int32
        Return SuccessState
    End Function

    Public Function IsOneShot() As Boolean
        Return bFlagIsOneShot
    End Function

    Public Function GetDefaultTimeout() As Int32
        Return TimeoutMillisecs
    End Function

    Public Sub GetDataToTransmit(ByRef DataToTransmit As Byte())
        ' ReDim takes an upper bound, so the output is one element longer than TxCode and ends in
        ' a zero byte.
        ReDim DataToTransmit(TxCode.Length)
        System.Array.Copy(TxCode, DataToTransmit, TxCode.Length)
    End Sub

    Public Function GetSyncRules() As Int32
        Return SyncRulesType
    End Function


    Public Sub AddSpecialReport(ByVal ReportAddress As Int32, ByVal ReportData As Int32, Optional ByVal ReportType As Byte = 0)
        ' Hey - This is *HACK USEAGE* only, do not use this for anything other
        ' than Register_Value_Pair Responding ID elements!!!!

        bSpecialReport = True
        SpecRepAddress = ReportAddress
        ' CByte throws OverflowException unless ReportData is within 0..255.
        SpecRepData = CByte(ReportData)
        SpecRepType = ReportType
    End Sub

    Public Function CheckSyncCompatibility(ByRef NextTransaction As SerialTransaction) As Boolean

        ' Returns True when exactly one of the two transactions is a quiet period, and False when
        ' both are.
        If Me.DeadLinkTimeout <= 1 And NextTransaction.DeadLinkTimeout > 1 Then
            Return True
        End If

        If Me.DeadLinkTimeout > 1 And NextTransaction.DeadLinkTimeout <= 1 Then
            Return True
        End If

        If Me.DeadLinkTimeout > 1 And NextTransaction.DeadLinkTimeout > 1 Then
            Return False
        End If

        CheckSyncCompatibility = False
        Dim i As Int32
        Dim j As Int32 = Math.Min(Me.SequenceAddr.Length, NextTransaction.SequenceAddr.Length)

        ' Otherwise returns True only if some position where both expect a constant holds
        ' different constants. For example, &H10 &H00 against &H10 &H20 returns True.
        For i = 0 To j - 1
            If Me.SequenceAddr(i) = -1 And NextTransaction.SequenceAddr(i) = -1 Then
                ' Whatever is passed here *MUST* match what we have here.
                If Me.SequenceConst(i) <> NextTransaction.SequenceConst(i) Then
                    CheckSyncCompatibility = True
                End If
            End If
        Next

    End Function

    Public Sub AddAltSync(ByRef ByteSequence As Byte(), ByVal ReportSyncType As CheckSyncResult)
        Dim NewSync As New AltSyncCode
        ' The array is stored by reference, not copied, so later changes to it change what
        ' CheckSync matches.
        NewSync.ByteStream = ByteSequence
        NewSync.AltSyncResult = ReportSyncType

        If IsNothing(OtherSyncList) Then
            OtherSyncList = New List(Of AltSyncCode)
        End If

        OtherSyncList.Add(NewSync)
    End Sub
End Class
