' Builds serial transactions for single-byte reads and writes and for block reads, queuing each on
' CommsTransList. A read sends a four-byte request and expects the two address bytes echoed back
' before the data. DoMultiByteRead gathers up to 64 consecutive addresses from a request list into
' one block request, matching GetMaxReadBytes, and reads the leftovers singly. Writes are limited
' to addresses 0 through 4097, and PauseSession queues a timed quiet transaction unless the
' current state is already 1.
Imports System.IO.Ports

Public Class SSMProtocoli97
    Inherits FTSerialProtocol

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub GetSerialSpecification(ByRef BaudRate As Int32, ByRef DataBits As Int32, ByRef StopBits As Int32, ByRef Parity As Int32)
        BaudRate = 1954
        DataBits = 8
        StopBits = 0
        Parity = 2
    End Sub

    Public Overrides Sub DoSingleByteRead(ByRef ReadCommand As MemoryCommand)
        Dim LSByte As Int32 = ReadCommand.Address Mod 256
        ' MSByte is masked with Mod 256, so addresses of 65536 and above wrap instead of
        ' overflowing CByte. For example, 65556 gives MSByte 0 and LSByte 20. Negative addresses
        ' still throw, since Mod keeps the sign.
        Dim MSByte As Int32 = CInt(((ReadCommand.Address - LSByte) / 256) Mod 256)

        Dim lb As Byte = CByte(LSByte)
        Dim mb As Byte = CByte(MSByte)

        Dim ReadTran As New SerialTransaction

        ' The two -1 entries must echo mb and lb, and the third reply byte is reported as the
        ' value at the address. Success moves to state 2.
        ReadTran.SetParameters(New Byte() {&H78, mb, lb, 0}, _
            New Int32() {-1, -1, ReadCommand.Address}, _
            New Byte() {mb, lb, 0}, 2, 500)

        CommsTransList.AddTransaction(ReadTran)
    End Sub

    Public Overrides Sub GetAdHocLogData()
        Dim NextAddress As Int32 = ECUHardware.DataLog.GetNextAdHocAddress
        Dim LSByte, MSByte As Int32
        Dim rb, mb As Byte

        ' -1 means no ad-hoc address is pending, so the link is quieted instead of read.
        If NextAddress = -1 Then
            PauseSession()
            Exit Sub
        End If

        LSByte = NextAddress Mod 256
        ' There is no Mod 256 mask here, so NextAddress must lie in 0..65535 or CByte throws
        ' OverflowException.
        MSByte = CInt(((NextAddress - LSByte) / 256))

        rb = CByte(LSByte)
        mb = CByte(MSByte)
        Dim ReadTran As New SerialTransaction

        ReadTran.SetParameters(New Byte() {&H78, mb, rb, 0}, _
            New Int32() {-1, -1, NextAddress}, _
            New Byte() {mb, rb, 0}, 2, 500)
        ReadTran.SetSyncRules(3)
        ' Both flags must be set after SetParameters, which resets them. The data-log flag sends
        ' the byte to DataLogEvent as well.
        ReadTran.SetDataLogFlag(True)
        CommsTransList.AddTransaction(ReadTran)
    End Sub
    Public Overrides Sub GetTableLogData()
        PauseSession()
        Exit Sub
    End Sub

    Public Overrides Sub DoSingleByteWrite(ByRef WriteCommand As MemoryCommand)
        ' Only 0..4097 inclusive are written; other addresses are dropped without queuing
        ' anything.
        If WriteCommand.Address < 0 Then
            Exit Sub
        End If

        If WriteCommand.Address > 4097 Then
            Exit Sub
        End If

        ' Unless the queue's next state is already 2, a WriteRomID read goes ahead of the write.
        ' Its -2 third entry is accepted unchecked and ignored by ConsumeData.
        If CommsTransList.GetNextState() <> 2 Then
            Dim WriteRomID As New SerialTransaction
            WriteRomID.SetParameters(New Byte() {&H78, &H80, 0, 0}, _
                New Int32() {-1, -1, -2}, _
                New Byte() {&H80, 0, 0}, 2, 500)

            CommsTransList.AddTransaction(WriteRomID)
        End If

        Dim LSByte As Int32 = WriteCommand.Address Mod 256
        Dim MSByte As Int32 = CInt(((WriteCommand.Address - LSByte) / 256))

        Dim lb As Byte = CByte(LSByte)
        Dim mb As Byte = CByte(MSByte)

        Dim WriteTran As New SerialTransaction

        ' The data value is the fourth byte, and the reply's third byte is reported to
        ' MemoryReadEvent as the value at the address.
        WriteTran.SetParameters(New Byte() {&HAA, mb, lb, WriteCommand.DataValue}, _
            New Int32() {-1, -1, WriteCommand.Address}, _
            New Byte() {mb, lb, 1}, 2, 500)

        CommsTransList.AddTransaction(WriteTran)
    End Sub

    Public Overrides Function GetMaxReadBytes() As Int32
        ' 64 matches the baseaddress..baseaddress+63 window used by DoMultiByteRead.
        Return 64
    End Function

    Public Overrides Sub DoMultiByteRead(ByRef ReadCommand As List(Of MemoryCommand))
        ' First throws InvalidOperationException on an empty list, so at least one command is
        ' required.
        Dim baseaddress As Int32 = ReadCommand.First.Address
        Dim targetAddress As Int32
        Dim QualifyingCommands As Int32 = 0
        targetAddress = baseaddress

        For Each subcommand As MemoryCommand In ReadCommand
            ' Only commands after the first address and within the next 63 bytes count. The first
            ' command is not counted but still falls inside the block. Duplicates count each time,
            ' so four copies of one address qualify.
            If subcommand.Address > baseaddress And subcommand.Address <= (baseaddress + 63) Then
                If subcommand.Address >= 0 And subcommand.Address < 65536 Then
                    QualifyingCommands += 1

                    If subcommand.Address > targetAddress Then
                        targetAddress = subcommand.Address
                    End If
                End If
            End If
        Next

        ' For example, addresses 4096, 4100, 4110, 4120 and 4130 give four qualifying commands and
        ' targetAddress 4130, so a block read is sent. With three or fewer, every command is read
        ' singly.
        If QualifyingCommands > 3 Then
            ' This block sends a new Multi-Read SSM Protocol Command.

            Dim RangeOfTargetAddresses As Int32 = targetAddress - baseaddress
            Dim TransAddresses() As Int32 = New Int32() {}
            Dim TransData() As Byte = New Byte() {}
            Dim i As Int32

            If RangeOfTargetAddresses > 63 Then
                RangeOfTargetAddresses = 63
                targetAddress = baseaddress + 63
            End If
            If RangeOfTargetAddresses < 0 Then
                RangeOfTargetAddresses = 0
                targetAddress = baseaddress
            End If

            ' The count byte sent is one less than the number of data bytes expected. A range of
            ' 34 sends 34 but maps 35 data bytes.
            Dim numreads As Byte = CByte(RangeOfTargetAddresses)
            Dim LSByte As Int32 = baseaddress Mod 256
            Dim MSByte As Int32 = CInt(((baseaddress - LSByte) / 256))
            Dim rb, mb As Byte

            rb = CByte(LSByte)
            mb = CByte(MSByte)

            ' The reply layout is two echo entries plus Range+1 data entries, with data entry i
            ' mapped to baseaddress+i. The data constants are 0 and are never checked.
            Array.Resize(TransAddresses, RangeOfTargetAddresses + 3)
            Array.Resize(TransData, RangeOfTargetAddresses + 3)

            TransAddresses(0) = -1
            TransData(0) = mb
            TransAddresses(1) = -1
            TransData(1) = rb

            For i = 0 To RangeOfTargetAddresses
                TransAddresses(i + 2) = baseaddress + i
                TransData(i + 2) = 0
            Next

            Dim ReadTran As New SerialTransaction

            ' The timeout grows with block size; a range of 34 gives 400 + 340 = 740 ms.
            ReadTran.SetParameters(New Byte() {&H78, mb, rb, numreads}, _
                TransAddresses, _
                TransData, 2, 400 + 10 * RangeOfTargetAddresses)
            CommsTransList.AddTransaction(ReadTran)

            ' Commands below the base or past targetAddress are queued singly after the block
            ' read, so their replies follow it.
            For Each subcommand As MemoryCommand In ReadCommand
                If subcommand.Address < baseaddress Or subcommand.Address > targetAddress Then
                    DoSingleByteRead(subcommand)
                End If
            Next

        Else
            For Each subcommand As MemoryCommand In ReadCommand
                ' This block just queues up the SSM Protocol Commands to be sent.
                '  Not the most efficient, but it is reasonably effective.
                DoSingleByteRead(subcommand)
            Next
        End If
    End Sub
    Public Overrides Sub DoMultiByteWrite(ByRef WriteCommand As List(Of MemoryCommand))
        For Each subcommand As MemoryCommand In WriteCommand
            DoSingleByteWrite(subcommand)
        Next

    End Sub

    Public Overrides Sub PauseSession()
        ' State 1 is the quiet transaction's success state, so repeated pauses queue nothing more.
        If CommsTransList.GetCurrentState() = 1 Then
            Exit Sub
        End If

        Dim QuietLink As New SerialTransaction

        'We want the session to be Quiet here
        QuietLink.SetParameters(New Byte() {&H12}, _
            New Int32() {}, _
            New Byte() {}, 1, 1000, , 400)
        QuietLink.SetSyncRules(3)
        CommsTransList.AddTransaction(QuietLink)

    End Sub

End Class
