' Builds serial transactions for one request format and queues them on CommsTransList. Each
' single-byte read or write becomes a four-byte request, and its reply must echo the two address
' bytes before a third byte is taken as the value at that address. Writes are limited to addresses
' 4096 through 5375, and a WriteRomID read is queued before a write unless the queue's next state
' is 2. Logging requests with nothing to read fall back to PauseSession.
Imports System.IO.Ports

Public Class SSMProtocoli92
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
        ' Splits the address into two bytes. For example, 4660 (&H1234) gives LSByte 52 (&H34) and
        ' MSByte 18 (&H12), and subtracting LSByte first makes the division exact. Addresses must
        ' lie in 0..65535, since CByte throws OverflowException outside 0..255.
        Dim LSByte As Int32 = ReadCommand.Address Mod 256
        Dim MSByte As Int32 = CInt(((ReadCommand.Address - LSByte) / 256))

        Dim lb As Byte = CByte(LSByte)
        Dim mb As Byte = CByte(MSByte)

        Dim ReadTran As New SerialTransaction

        ' Three reply bytes are expected. The two -1 entries must equal mb and lb in CheckSync,
        ' and ConsumeData reports the third as the value at the address. Success moves to state 2,
        ' with a 500 ms default timeout.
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
        MSByte = CInt(((NextAddress - LSByte) / 256))

        rb = CByte(LSByte)
        mb = CByte(MSByte)
        Dim ReadTran As New SerialTransaction

        ReadTran.SetParameters(New Byte() {&H78, mb, rb, 0}, _
            New Int32() {-1, -1, NextAddress}, _
            New Byte() {mb, rb, 0}, 2, 500)
        ReadTran.SetSyncRules(3)
        ' Both flags must be set after SetParameters, which resets them. The data-log flag makes
        ' ConsumeData also pass the byte to DataLogEvent.
        ReadTran.SetDataLogFlag(True)
        CommsTransList.AddTransaction(ReadTran)
    End Sub
    Public Overrides Sub GetTableLogData()
        PauseSession()
        Exit Sub
    End Sub

    Public Overrides Sub DoSingleByteWrite(ByRef WriteCommand As MemoryCommand)
        ' Only 4096..5375 (&H1000..&H14FF) inclusive are written; any other address is dropped
        ' without queuing anything.
        If WriteCommand.Address < 4096 Then
            Exit Sub
        End If

        If WriteCommand.Address > 5375 Then
            Exit Sub
        End If

        ' The WriteRomID reply's third entry is -2, which CheckSync accepts unchecked and
        ' ConsumeData ignores.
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

        ' The data value goes out as the fourth byte, and the reply's third byte is reported to
        ' MemoryReadEvent as the value at the address.
        WriteTran.SetParameters(New Byte() {&HAA, mb, lb, WriteCommand.DataValue}, _
            New Int32() {-1, -1, WriteCommand.Address}, _
            New Byte() {mb, lb, 1}, 2, 500)

        CommsTransList.AddTransaction(WriteTran)
    End Sub

    Public Overrides Sub DoMultiByteRead(ByRef ReadCommand As List(Of MemoryCommand))
        For Each subcommand As MemoryCommand In ReadCommand
            DoSingleByteRead(subcommand)
        Next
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
            New Byte() {}, 1, 1000, , 500)
        QuietLink.SetSyncRules(3)
        CommsTransList.AddTransaction(QuietLink)

    End Sub


End Class
