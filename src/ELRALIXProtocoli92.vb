''' <summary>
''' Queues serial transactions that read and write ECU memory through the shared CommsTransList
''' queue, choosing between two command families by address range. Addresses below &amp;HF000 for
''' reads, and 0 to &amp;H14FF for writes, use four-byte commands that carry the address high byte
''' first. Higher addresses first go through GetELRALIXModeGoing, which queues a mode switch only
''' when the queue's next state is not 3. They then go through ELRALIXModeAddressLatch, which queues
''' an address-set command and reports whether the address is odd; that flag picks the follow-up
''' read or write command byte. Multi-byte reads collapse into a 30-address block read when enough
''' addresses follow the first one.
''' </summary>
Public Class ELRALIXProtocoli92
    Inherits FTSerialProtocol

    ''' <summary>
    ''' Hands the port settings back through the four ByRef arguments instead of a return value, so
    ''' the caller must read them after the call.
    ''' </summary>
    Protected Overrides Sub GetSerialSpecification(ByRef BaudRate As Integer, ByRef DataBits As Integer, ByRef StopBits As Integer, ByRef Parity As Integer)
        BaudRate = 1954
        DataBits = 8
        StopBits = 0
        Parity = 2
    End Sub
    ''' <summary>
    ''' 30 matches the span of the block read in DoMultiByteRead, which covers 15 address pairs.
    ''' </summary>
    Public Overrides Function GetMaxReadBytes() As Integer
        Return 10 * 3
    End Function
    ''' <summary>
    ''' Pushes a fixed set of table logging parameters into the shared data log; nothing is sent on
    ''' the serial line here.
    ''' </summary>
    Public Overrides Sub AnnounceTableLogCapabilities()
        ECUHardware.DataLog.LogTable.SetTableParameters( _
             &HFF80, _
             4, &H20, 0, 0, _
             &H20, &H20, _
             0, _
             &H20)
    End Sub
    ''' <summary>
    ''' Queues one read transaction, and for high addresses also the mode switch and address latch
    ''' that must come before it.
    ''' </summary>
    Public Overrides Sub DoSingleByteRead(ByRef ReadCommand As MemoryCommand)

        Dim ActualAddress As Integer = ReadCommand.Address
        ' Subtracting the low byte first makes the division exact, and Mod 256 keeps the result
        ' within a Byte; for &HF123 this gives high &HF1 and low &H23.
        Dim HighByte As Integer = (ActualAddress - (ActualAddress Mod 256)) / 256 Mod 256
        Dim LowAddress As Byte = ActualAddress Mod 256
        Dim HighAddress As Byte = HighByte
        ' Addresses below &HF000 use the direct &H78 read; everything from &HF000 up goes through
        ' the latched command family.
        If ActualAddress < &HF000 Then

            ' XX rAQ HH LL
            Dim TempTransaction As New SerialTransaction
            TempTransaction.SetParameters( _
                {&H78, HighAddress, LowAddress, 0}, _
                {-1, -1, ActualAddress}, _
                {HighAddress, LowAddress, 0}, _
                2, 500)
            CommsTransList.AddTransaction(TempTransaction)
        Else
            '0xA5 0x04 0x(67/66) HH
            GetELRALIXModeGoing()
            ' The latch returns True for odd addresses, which are read with &H67; even addresses
            ' use &H66. The latch transaction is queued before either read.
            If ELRALIXModeAddressLatch(ReadCommand.Address) Then
                Dim TempTransaction As New SerialTransaction
                TempTransaction.SetParameters( _
                     {&HA5, &H4, &H67, &HFF}, _
                     {-1, ReadCommand.Address, -1}, _
                     {&HA9, &H0, &H67}, _
                     3, 500, True)
                CommsTransList.AddTransaction(TempTransaction)
            Else

                Dim TempTransaction As New SerialTransaction
                TempTransaction.SetParameters( _
                     {&HA5, &H4, &H66, &HFF}, _
                     {-1, ReadCommand.Address, -1}, _
                     {&HA9, &H0, &H66}, _
                     3, 500, True)
                CommsTransList.AddTransaction(TempTransaction)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Queues the next ad hoc log read, or pauses the session when the data log returns -1 to
    ''' signal no address.
    ''' </summary>
    Public Overrides Sub GetAdHocLogData()

        Dim ActualAddress As Integer = ECUHardware.DataLog.GetNextAdHocAddress()

        If ActualAddress = -1 Then
            PauseSession()
            Exit Sub
        End If

        ' There is no Mod 256 here, so the address must be below 65536 for HighByte to fit in the
        ' Byte conversion.
        Dim HighByte As Integer = (ActualAddress - (ActualAddress Mod 256)) / 256
        Dim LowAddress As Byte = ActualAddress Mod 256
        Dim HighAddress As Byte = HighByte
        Dim NewTransaction As New SerialTransaction
        NewTransaction.SetParameters( _
             {&H78, HighAddress, LowAddress, 0}, _
             {-1, -1, ActualAddress}, _
             {HighAddress, LowAddress, 0}, _
             2, 500)
        NewTransaction.SetSyncRules(3)
        ' Apart from the sync rules and this flag, the request matches the low-address read in
        ' DoSingleByteRead.
        NewTransaction.SetDataLogFlag(True)
        CommsTransList.AddTransaction(NewTransaction)
    End Sub
    ''' <summary>
    ''' Only makes sure the mode switch is queued; repeated calls queue nothing more once the next
    ''' state is 3.
    ''' </summary>
    Public Overrides Sub GetTableLogData()
        GetELRALIXModeGoing()
    End Sub
    ''' <summary>
    ''' Handles two address ranges; addresses outside 0 to &amp;H14FF and &amp;H8000 to &amp;H17FFF
    ''' queue nothing.
    ''' </summary>
    Public Overrides Sub DoSingleByteWrite(ByRef WriteCommand As MemoryCommand)

        Dim ActualAddress As Integer = WriteCommand.Address

        If ActualAddress >= 0 And ActualAddress <= &H14FF Then
            'Switch to PPR mode
            If CommsTransList.GetNextState <> 2 Then
                ' Queued only when the queue's next state is not already 2, so consecutive writes
                ' share one switch.
                Dim TempTransaction As New SerialTransaction
                TempTransaction.SetParameters( _
                     {&H78, &H80, &H81, 0}, _
                     {-1, -1, -2}, _
                     {&H80, &H81, 0}, _
                     2, 500)
                CommsTransList.AddTransaction(TempTransaction)
            End If
            'Write Data using RAM mapper
            ' XX wAQ HH LL
            'Write High Byte
            Dim LowByte As Integer = ActualAddress Mod 256
            ' For &H1234 this gives LowByte &H34 and HighByte &H12, sent high byte first.
            Dim HighByte As Integer = (ActualAddress - LowByte) / 256
            Dim HighAddress As Byte = HighByte
            Dim LowAddress As Byte = LowByte
            Dim NewTransaction As New SerialTransaction
            NewTransaction.SetParameters( _
                 {&HAA, HighAddress, LowAddress, WriteCommand.DataValue}, _
                 {-1, -1, ActualAddress}, _
                 {HighAddress, LowAddress, 1}, _
                 2, 500)
            'If Sync is needed go back into ROM mode
            If CommsTransList.CheckSyncCompatibility(NewTransaction) = False Then
                ' Compatibility is checked against the pending write before it is queued, so this
                ' transaction always goes ahead of it.
                Dim TempTransaction As New SerialTransaction
                TempTransaction.SetParameters( _
                     {&H78, &H82, &H83, 0}, _
                     {-1, -1, -2}, _
                     {&H82, &H83, 0}, _
                     2, 500)
                CommsTransList.AddTransaction(TempTransaction)
            End If

            CommsTransList.AddTransaction(NewTransaction)
            '################################################## 
        ElseIf ActualAddress >= &H8000 And ActualAddress <= &H17FFF Then
            '################################################## 
            GetELRALIXModeGoing()
            '0xA5 0x04 0x67 HH
            If ELRALIXModeAddressLatch(ActualAddress) Then
                'Continue writing to the ELRALIX Address we already have
                Dim TempTransaction As New SerialTransaction
                'Local Write command 1 byte
                TempTransaction.SetParameters({&HA5, &H12, &H0, WriteCommand.DataValue}, {-1, -2, -2}, {&HA9, &H1, &H1}, 3, 500, True)
                ' Odd addresses (latch True) send the value as the fourth byte after &H12; even
                ' addresses send it as the third byte after &H22. Both record the address and
                ' value through AddSpecialReport.
                TempTransaction.AddSpecialReport(ActualAddress, WriteCommand.DataValue, 1)
                CommsTransList.AddTransaction(TempTransaction)
            Else
                'Continue writing to the ELRALIX Address we already have
                Dim TempTransaction As New SerialTransaction
                'Local Write command 1 byte
                TempTransaction.SetParameters({&HA5, &H22, WriteCommand.DataValue, &H0}, {-1, -2, -2}, {&HA9, &H1, &H1}, 3, 500, True)
                TempTransaction.AddSpecialReport(ActualAddress, WriteCommand.DataValue, 1)
                CommsTransList.AddTransaction(TempTransaction)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes go one byte at a time in list order, so each write may queue its own mode switch or
    ''' latch.
    ''' </summary>
    Public Overrides Sub DoMultiByteWrite(ByRef WriteCommand As System.Collections.Generic.List(Of MELTADOR.MemoryCommand))

        For Each Command As MemoryCommand In WriteCommand
            DoSingleByteWrite(Command)
        Next
    End Sub
    ''' <summary>
    ''' Uses one block read when more than three addresses sit above the first one; otherwise every
    ''' address is read singly.
    ''' </summary>
    Public Overrides Sub DoMultiByteRead(ByRef ReadCommand As System.Collections.Generic.List(Of MELTADOR.MemoryCommand))

        ' The list must not be empty, because First throws on an empty sequence.
        Dim StartingPoint = ReadCommand.First.Address
        Dim MatchCounter As Integer = 0
        For Each Command As MemoryCommand In ReadCommand
            ' Only addresses strictly above the first one and between 1 and 65535 count towards
            ' the block decision.
            If Command.Address > StartingPoint And Command.Address > 0 And Command.Address < 65536 Then
                MatchCounter += 1
            End If
        Next

        ' The start is clamped to 65506 so the 30-address block ends at 65535 at most.
        If MatchCounter > 3 Then
            GetELRALIXModeGoing()
            'Use the special multi-block read command
            'A5 0A XX HH

            If StartingPoint > 65506 Then StartingPoint = 65506
            ' After ReDim both arrays hold 45 entries, indices 0 to 44, which is 15 groups of
            ' three.
            Dim CMDHeaderRead(-1) As Integer
            Dim CMDDataWrite(-1) As Byte
            ReDim Preserve CMDHeaderRead(44)
            ReDim Preserve CMDDataWrite(44)

            ' Group i pairs addresses StartingPoint+2i and +2i+1; for a start of &H9000 the groups
            ' cover &H9000 to &H901D.
            For i As Integer = 0 To 14
                CMDHeaderRead((i * 3)) = -1
                CMDHeaderRead((i * 3) + 1) = StartingPoint + (i * 2)
                CMDHeaderRead((i * 3) + 2) = StartingPoint + (i * 2) + 1
                CMDDataWrite(i * 3) = &H74
                CMDDataWrite((i * 3) + 1) = &H0
                CMDDataWrite((i * 3) + 2) = &H0
            Next

            ' Unlike the &H78 commands, the block read sends the low address byte before the high
            ' byte.
            Dim LowByte As Integer = StartingPoint Mod 256
            Dim HighByte As Integer = (StartingPoint - LowByte) / 256
            Dim LowAddressByte As Byte = LowByte
            Dim HighAddressByte As Byte = HighByte
            Dim NewTransaction As New SerialTransaction
            NewTransaction.SetParameters( _
                 {&HA5, 10, LowAddressByte, HighAddressByte}, _
                 CMDHeaderRead, _
                 CMDDataWrite, _
                 3, 1000, True)
            CommsTransList.AddTransaction(NewTransaction)
            ' Addresses outside the block, including any below a clamped start, fall back to
            ' single reads.
            For Each Command As MemoryCommand In ReadCommand
                If Command.Address < StartingPoint Or Command.Address >= StartingPoint + (30) Or Command.Address >= 65536 Then
                    DoSingleByteRead(Command)
                End If
            Next
        Else
            For Each Command As MemoryCommand In ReadCommand
                DoSingleByteRead(Command)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Queues the single-byte pause command unless the queue's current state is already 1.
    ''' </summary>
    Public Overrides Sub PauseSession()
        If CommsTransList.GetCurrentState <> 1 Then

            Dim TempTransaction As New SerialTransaction
            TempTransaction.SetParameters({&H12}, {}, {}, 1, 1000, False, 500)
            TempTransaction.SetSyncRules(3)
            CommsTransList.AddTransaction(TempTransaction)
        End If
    End Sub
    ''' <summary>
    ''' Queues a two-step switch, so callers may invoke it freely before each high-address command
    ''' without duplicating it.
    ''' </summary>
    Private Sub GetELRALIXModeGoing()
        If CommsTransList.GetNextState <> 3 Then
            Dim TempTransaction As New SerialTransaction
            TempTransaction.SetParameters({&H77, 0, 0, 0}, {-1, -501, -500}, {&H77, &H20, 1}, 3, 500)
            CommsTransList.AddTransaction(TempTransaction)
            TempTransaction = New SerialTransaction
            TempTransaction.SetParameters({}, {-1, -500, -500}, {&H77, 1, 1}, 3, 500)
            CommsTransList.AddTransaction(TempTransaction)
        End If
    End Sub
    ''' <summary>
    ''' Queues an address-set for the even address at or below AddressLatch and returns True when
    ''' AddressLatch is odd.
    ''' </summary>
    Private Function ELRALIXModeAddressLatch(ByVal AddressLatch As Integer) As Boolean
        '0xA5 0x04 0x67

        Dim LowByte As Integer = AddressLatch Mod 256
        ' Mod 256 means only the low 16 bits are latched, so &H17FFF latches as high &H7F.
        Dim HighByte As Integer = ((AddressLatch - LowByte) / 256) Mod 256
        Dim HighAddressByte As Boolean
        Dim LowAddressByte As Byte
        ' For &H9123 the low byte &H23 is odd, so &H22 is latched and True is returned; the caller
        ' then targets the upper byte of the pair.
        If LowByte Mod 2 = 0 Then
            HighAddressByte = False
            LowAddressByte = LowByte
        Else
            HighAddressByte = True
            LowAddressByte = LowByte - 1
        End If
        Dim HighAddress As Byte = HighByte
        Dim NewTransaction As New SerialTransaction
        NewTransaction.SetParameters( _
             {&HA5, 0, LowAddressByte, HighAddress}, _
             {-1, -1, -1}, _
             {&HA9, &H11, LowAddressByte}, _
             3, 500, True)
        CommsTransList.AddTransaction(NewTransaction)
        Return HighAddressByte

    End Function

End Class
