''' <summary>
''' Each method here only queues SerialTransactions on CommsTransList and sends nothing itself.
''' </summary>
Public Class ELRALIXProtocol92Plus
    Inherits FTSerialProtocol

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Same line settings as ELRALIXProtocol97Plus.
    ''' </summary>
    Protected Overrides Sub GetSerialSpecification(ByRef BaudRate As Integer, ByRef DataBits As Integer, ByRef StopBits As Integer, ByRef Parity As Integer)
        ' Set the BSL TX Baud rate
        BaudRate = 1954
        ' Set Data bits
        DataBits = 8
        ' Set Stopbits
        StopBits = 0
        ' Set Parity
        Parity = 2
    End Sub

    Public Overrides Sub DoSingleByteRead(ByRef ReadCommand As MemoryCommand)

        ' Override the base function to deal with the way LT1s older protocols
        ' handle O/S reads :

        Dim LowCommandByte As Integer = ReadCommand.Address Mod 256
        ' The final Mod 256 keeps the high byte in Byte range, e.g. 0x12345 splits into high 0x23
        ' and low 0x45. The other methods have no Mod, so there an address of 65536 or more
        ' overflows the Byte conversion.
        Dim HighCommandByte As Integer = ((ReadCommand.Address - LowCommandByte) / 256) Mod 256
        Dim LowByte As Byte = CType(LowCommandByte, Byte)
        Dim HighByte As Byte = CType(HighCommandByte, Byte)

        Dim NewTrans As New SerialTransaction

        ' Deal with different comand depending on area

        If ReadCommand.Address < 5376 Then
            ' Below 5376 (0x1500) reads use command 120, and from 5376 up they use 117.
            ' DoSingleByteWrite splits at <= 5376, so address 5376 is read with 117 but written
            ' with 170.
            NewTrans.SetParameters(New Byte() {120, HighByte, LowByte, 0}, New Integer() {-1, -1, +ReadCommand.Address}, New Byte() {HighByte, LowByte, 0}, 2, 500, False, 0)

        Else

            If ReadCommand.Address > 32767 Then
                ' High byte map addresses

                HighByte += Convert.ToByte(16)

                ' e.g. 0x8000 gives high byte 0x80, plus 16 is 0x90, and map 2 takes 128 off to
                ' send 0x10.
                If (ECUHardware.Version.GetMapNumber() = 2) Then HighByte -= Convert.ToByte(128)
            End If

            NewTrans.SetParameters(New Byte() {117, HighByte, LowByte, 0}, New Integer() {-1, -1, +ReadCommand.Address}, New Byte() {HighByte, LowByte, 0}, 2, 500, False, 0)

        End If

        CommsTransList.AddTransaction(NewTrans)

    End Sub
    Public Overrides Sub GetAdHocLogData()
        Dim NextAdHocAddress As Integer = 0
        Dim LowCommandByte As Integer
        Dim HighCommandByte As Integer
        Dim LowByte As Byte
        Dim HighByte As Byte
        NextAdHocAddress = ECUHardware.DataLog.GetNextAdHocAddress
        ' -1 means there is no ad hoc address to read, so a pause is queued in place of a read.
        If NextAdHocAddress = -1 Then PauseSession() : Exit Sub

        LowCommandByte = NextAdHocAddress Mod 256
        HighCommandByte = (NextAdHocAddress - LowCommandByte) / 256
        LowByte = CType(LowCommandByte, Byte)
        ' Addresses must be below 65536, because the high part is not reduced Mod 256 before the
        ' Byte conversion.
        HighByte = CType(HighCommandByte, Byte)


        Dim NewTrans As New SerialTransaction


        ' Same 5376 split as DoSingleByteRead, but addresses above 32767 are sent without the high
        ' byte map offset. Only the 117 form accepts the alternate sync reply.
        If NextAdHocAddress < 5376 Then
            NewTrans.SetParameters(New Byte() {120, HighByte, LowByte, 0}, New Integer() {-1, -1, +NextAdHocAddress}, New Byte() {HighByte, LowByte, 0}, 2, 500, False, 0)
        Else

            NewTrans.SetParameters(New Byte() {117, HighByte, LowByte, 0}, New Integer() {-1, -1, +NextAdHocAddress}, New Byte() {HighByte, LowByte, 0}, 2, 500, False, 0)

            NewTrans.AddAltSync(New Byte() {255, 165, 2}, SerialTransaction.CheckSyncResult.SyncPinError)
        End If

        NewTrans.SetSyncRules(3)
        NewTrans.SetDataLogFlag(True)
        CommsTransList.AddTransaction(NewTrans)
    End Sub
    Public Overrides Sub AnnounceTableLogCapabilities()
        ' Announces the presence of a high speed table data logging function

        ' Define the high speed logging properties here.

        ECUHardware.DataLog.LogTable.SetTableParameters(&H2200, 4, &H1F, 0, 4, 1, &H1F, 0, 8)

    End Sub
    Public Overrides Sub GetTableLogData()
        ' Override this to read the table data in ECUs with the older families of protocols.

        ' This older version of the table data protocol is far less elegant - it requires
        ' a serial TX to be sent to the ECU for EVERY DATAPOINT...


        Dim NewTrans As New SerialTransaction
        Dim Length As Integer
        Dim StartPoint As Integer
        Dim TXAddress() As Integer
        Dim TXByte() As Byte
        Dim i As Integer


        StartPoint = ECUHardware.DataLog.LogTable.GetCurrentStartPoint
        Length = ECUHardware.DataLog.LogTable.GetCurrentLength

        ' Two header entries, then one slot tagged -501 - StartPoint, e.g. start point 5 gives
        ' -506, then -500 slots, for Length data slots in all.
        TXAddress = New Integer() {-1, -1, -501 - StartPoint}
        Array.Resize(TXAddress, Length + 2)

        ' The length must be 1 to 255, or the Byte conversions here and in the command overflow.
        ' Length 8 gives arrays of 10 entries and sends 7 as the zero-indexed count.
        TXByte = New Byte() {&H20, 0, CType(Length, Byte)}
        Array.Resize(TXByte, Length + 2)

        ' Filling starts at index 3, so slot 2 keeps its -501 - StartPoint tag.
        For i = 3 To Length + 1
            TXAddress(i) = -500
            TXByte(i) = 1
        Next

        ' Position at database entry
        NewTrans.SetParameters(New Byte() {117, &H20, 0, CType(Length - 1, Byte)}, TXAddress, TXByte, 2, 2000, False, 0)
        CommsTransList.AddTransaction(NewTrans)

    End Sub
    Public Overrides Sub DoSingleByteWrite(ByRef WriteCommand As MemoryCommand)
        Dim LowCommandByte As Integer
        Dim HighCommandByte As Integer
        Dim NewTrans As SerialTransaction
        Dim LowByte As Byte
        Dim HighByte As Byte

        ' The RAM / IOBase range here is 0 to 5376 inclusive.
        If WriteCommand.Address >= 0 And WriteCommand.Address <= 5376 Then
            ' Address is in RAM / IOBase area so different transmission mode is needed
            If CommsTransList.GetNextState <> 2 Then
                ' Queued only when GetNextState is not 2. Both this transaction and the write
                ' below pass 2 in that same argument position.
                NewTrans = New SerialTransaction
                NewTrans.SetParameters(New Byte() {120, 127, 0, 0}, New Integer() {-1, -1, -2}, New Byte() {127, 0, 0}, 2, 500, False, 0)
                CommsTransList.AddTransaction(NewTrans)
            End If

            LowCommandByte = WriteCommand.Address Mod 256
            HighCommandByte = (WriteCommand.Address - LowCommandByte) / 256
            LowByte = CType(LowCommandByte, Byte)
            HighByte = CType(HighCommandByte, Byte)
            NewTrans = New SerialTransaction
            ' Command 170 writes in this area, and the expected reply is the high and low address
            ' bytes followed by 1.
            NewTrans.SetParameters(New Byte() {170, HighByte, LowByte, WriteCommand.DataValue}, New Integer() {-1, -1, +WriteCommand.Address}, New Byte() {HighByte, LowByte, 1}, 2, 500, False, 0)
            CommsTransList.AddTransaction(NewTrans)

        Else
            LowCommandByte = WriteCommand.Address Mod 256
            HighCommandByte = (WriteCommand.Address - LowCommandByte) / 256
            LowByte = CType(LowCommandByte, Byte)
            HighByte = CType(HighCommandByte, Byte)


            ' Check for high byte mapping :
            If WriteCommand.Address > 32767 Then
                ' Same offset as DoSingleByteRead, e.g. 0x9000 sends 0xA0, or 0x20 on map 2.
                HighByte += Convert.ToByte(16)
                ' High byte map addresses
                If (ECUHardware.Version.GetMapNumber() = 2) Then HighByte -= Convert.ToByte(128)
            End If


            NewTrans = New SerialTransaction
            NewTrans.SetParameters(New Byte() {58, HighByte, LowByte, WriteCommand.DataValue}, New Integer() {-1, -1, +WriteCommand.Address}, New Byte() {HighByte, LowByte, 1}, 2, 500, False, 0)
            CommsTransList.AddTransaction(NewTrans)
        End If
    End Sub
    ''' <summary>
    ''' 64 matches DoMultiByteRead, whose count byte is capped at 63 because the count is
    ''' zero-indexed.
    ''' </summary>
    Public Overrides Function GetMaxReadBytes() As Integer
        ' Returns the maximum number of byte which can be read from the ECU
        ' in a single transaction.
        Return 64
    End Function
    Public Overrides Sub DoMultiByteRead(ByRef ReadCommand As List(Of MemoryCommand))
        ' Dooes a multibyte read from the ECU.
        ' Sends a liner communications request based on the values within ReadCommand.
        Dim NumBytes As Integer
        Dim LowCommandByte As Integer
        Dim HighCommandByte As Integer
        Dim LowByte As Byte
        Dim HighByte As Byte
        Dim StartAddress As Integer
        Dim EndAddress As Integer
        Dim NewTrans As SerialTransaction
        Dim Command As MemoryCommand
        Dim HighByteMap As Boolean
        Dim ExtraCommByte As Byte
        Dim Pointer As Integer
        Dim AddressMap() As Integer
        Dim ByteMap() As Byte

        ' First throws InvalidOperationException on an empty list, so callers must pass at least
        ' one command.
        StartAddress = ReadCommand.First.Address


        ' First do check to see that address is within calibration region (within 64 of the start+)
        ' and check for calibration / OS overlap :
        NumBytes = 0
        EndAddress = StartAddress

        For Each Command In ReadCommand
            ' Only commands strictly after the first one and within 63 of it are counted.
            ' Duplicates each count, and at least four are needed for a block read.
            If Command.Address > StartAddress And Command.Address <= StartAddress + 63 And Command.Address >= 0 And Command.Address < &H10000 Then
                ' Within region
                NumBytes += 1
                If Command.Address > EndAddress Then EndAddress = Command.Address
            End If
        Next


        ' Worth doing a multi read ?
        If NumBytes > 3 Then
            ' Multibyte read justified

            NumBytes = EndAddress - StartAddress
            ' Don't forget that numbytes is zero indexed at the D/L side...
            If NumBytes > 63 Then
                NumBytes = 63
                EndAddress = StartAddress + 63
            End If

            If NumBytes < 0 Then NumBytes = 0 : EndAddress = StartAddress

            ' The count is zero-indexed: start 0x2000 and end 0x2010 give 16 and read 17 bytes.
            ExtraCommByte = CType(NumBytes, Byte)

            HighByteMap = False
            LowCommandByte = StartAddress Mod 256
            HighCommandByte = (StartAddress - LowCommandByte) / 256
            LowByte = CType(LowCommandByte, Byte)
            HighByte = CType(HighCommandByte, Byte)


            ' 30 means 0x1E00 onward. Lower starts have 32 added to the high byte instead, e.g.
            ' start 0x1500 sends 0x35. Block reads always use command 117.
            If HighByte >= 30 Then
                HighByteMap = True
                If HighByte > 127 Then
                    HighByte += Convert.ToByte(16)
                    ' High byte map addresses
                    If (ECUHardware.Version.GetMapNumber() = 2) Then HighByte -= Convert.ToByte(128)
                End If
            End If

            ' Clear the array of commands
            AddressMap = New Integer() {}
            ByteMap = New Byte() {}
            ' Two header entries plus NumBytes + 1 data entries, e.g. 19 for NumBytes 16.
            ' Addresses between the requested ones are read as well.
            Array.Resize(AddressMap, NumBytes + 3)
            Array.Resize(ByteMap, NumBytes + 3)

            ' Fill the command area :
            AddressMap(0) = -1 ' not stored
            ByteMap(0) = HighByte
            AddressMap(1) = -1 ' not stored
            ByteMap(1) = LowByte

            For Pointer = 0 To NumBytes
                AddressMap(Pointer + 2) = StartAddress + Pointer
                ByteMap(Pointer + 2) = 0
            Next

            NewTrans = New SerialTransaction
            If HighByteMap = True Then
                ByteMap(0) = HighByte
                ' The trailing figure grows with the block at 400 + 10 per byte, e.g. 1030 for
                ' NumBytes 63.
                NewTrans.SetParameters(New Byte() {117, HighByte, LowByte, ExtraCommByte}, AddressMap, ByteMap, 2, 400 + (10 * NumBytes), False, 0)
            Else
                HighByte += Convert.ToByte(32)
                ByteMap(0) = HighByte
                NewTrans.SetParameters(New Byte() {117, HighByte, LowByte, ExtraCommByte}, AddressMap, ByteMap, 2, 400 + (10 * NumBytes), False, 0)
            End If


            CommsTransList.AddTransaction(NewTrans)


            ' Then add the remainder of the non fitting commands :
            For Each ToMuchByteRead In ReadCommand
                ' Commands outside StartAddress to EndAddress, including any below the first
                ' command, are read singly. Those inside are covered by the block.
                If ToMuchByteRead.Address < StartAddress Or ToMuchByteRead.Address > EndAddress Then
                    ' Do a single byte read
                    DoSingleByteRead(ToMuchByteRead)
                End If
            Next
        Else
            ' Its not worth doing a multibyte read - so send individual commands for each byte.
            For Each SingleByteRead In ReadCommand
                DoSingleByteRead(SingleByteRead)
            Next
        End If
    End Sub
    Public Overrides Sub DoMultiByteWrite(ByRef WriteCommand As System.Collections.Generic.List(Of MemoryCommand))
        For Each SingleByteWrite In WriteCommand
            DoSingleByteWrite(SingleByteWrite)
        Next
    End Sub
    ''' <summary>
    ''' Returns when the current state is 1, the value this pause transaction passes, so repeated
    ''' calls while one is current add nothing.
    ''' </summary>
    Public Overrides Sub PauseSession()
        Dim NewTrans As SerialTransaction
        Dim TXByte() As Byte
        ' Quick way of downloading a tune - do a session reset and create a comms pause...
        If CommsTransList.GetCurrentState = 1 Then Exit Sub

        NewTrans = New SerialTransaction
        TXByte = New Byte() {18}
        ' Sends one byte, 18, with no reply bytes mapped.
        NewTrans.SetParameters(TXByte, New Integer() {}, New Byte() {}, 1, 1000, False, 400)
        NewTrans.SetSyncRules(3)

        CommsTransList.AddTransaction(NewTrans)

    End Sub
    Public Overrides Function ResendPinNumber() As Boolean
        ' As this protocol does not obey the ECU's sync pin, there is no need to raise
        Return False
    End Function


End Class
