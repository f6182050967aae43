''' <summary>
''' Stand-in for FTDI's D2XX driver and the USB cable on it, built with the program in place of the
''' Windows-only module. It lists one cable, whose chip ID and EEPROM user area are its own (not an
''' ELRALIX cable's, so the cable check refuses it), and passes what is written to the stand-in ECU
''' behind it (StandInECU, set through ECU), whose answers come back through FT_Read_Bytes. The
''' ECU repeats its answer to a read until the next request, as a real link streams it.
''' Only the members the program calls; 0 is success.
''' </summary>
Public Module D2XX_Unit_NET
    'The stand-in cable: what the device list shows, and its own chip ID and EEPROM user area
    Public Const CableDescription As String = "Stand-in Cable"
    Public Const CableSerialNumber As String = "STANDIN1"
    Private Const CableChipID As Integer = &H53544E44
    Private ReadOnly CableUserArea As Byte() = System.Text.Encoding.ASCII.GetBytes("STAND-IN")
    Private Const CableHandle As Integer = 1

    ''' <summary>
    ''' The ECU behind the cable; whoever starts a test or a try sets it (or its members).
    ''' </summary>
    Public ECU As New StandInECU

    Private bOpen As Boolean = False
    Private RxBytes As New List(Of Byte)
    Private LastFrameTime As New Stopwatch
    Private Const RepeatMillisecs As Integer = 40
    Private LinkLock As New Object

    Public Function FT_GetNumberOfDevices(ByRef NumDevs As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
        NumDevs = 1
        Return 0
    End Function

    Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Text As String, ByVal Flags As Integer) As Integer
        If Index <> 0 Then Return 2
        'Flag bit 1 asks for the serial number, bit 0 for the description
        If (Flags And 2) <> 0 Then
            Text = CableSerialNumber & vbNullChar
        Else
            Text = CableDescription & vbNullChar
        End If
        Return 0
    End Function

    Public Function FT_GetDeviceNumber(ByVal Index As Integer, ByRef LocID As Integer, ByVal Flags As Integer) As Integer
        If Index <> 0 Then Return 2
        LocID = 1
        Return 0
    End Function

    Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        If Description <> CableDescription Then Return 2
        SyncLock LinkLock
            bOpen = True
            RxBytes.Clear()
            ECU.Request(New Byte() {&H12})
        End SyncLock
        Handle = CableHandle
        Return 0
    End Function

    Public Function FTID_GetChipIDFromHandle(ByVal Handle As Integer, ByRef ChipID As Integer) As Integer
        If Not IsOpen(Handle) Then Return 1
        ChipID = CableChipID
        Return 0
    End Function

    Public Function FT_EE_UASize(ByVal Handle As Integer, ByRef Size As Integer) As Integer
        If Not IsOpen(Handle) Then Return 1
        Size = CableUserArea.Length
        Return 0
    End Function

    Public Function FT_EE_UARead(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Length As Integer, ByRef Read As Integer) As Integer
        If Not IsOpen(Handle) Then Return 1
        Read = Math.Min(Length, CableUserArea.Length)
        For i As Integer = 0 To Read - 1
            System.Runtime.CompilerServices.Unsafe.Add(Buffer, i) = CableUserArea(i)
        Next
        Return 0
    End Function

    Public Function FT_Close(ByVal Handle As Integer) As Integer
        If Not IsOpen(Handle) Then Return 1
        SyncLock LinkLock
            bOpen = False
            RxBytes.Clear()
        End SyncLock
        Return 0
    End Function

    Public Function FT_ResetDevice(ByVal Handle As Integer) As Integer
        Return If(IsOpen(Handle), 0, 1)
    End Function

    Public Function FT_SetBaudRate(ByVal Handle As Integer, ByVal Baud As Integer) As Integer
        Return If(IsOpen(Handle), 0, 1)
    End Function

    Public Function FT_SetDataCharacteristics(ByVal Handle As Integer, ByVal Bits As Integer, ByVal StopBits As Integer, ByVal Parity As Integer) As Integer
        Return If(IsOpen(Handle), 0, 1)
    End Function

    Public Function FT_SetFlowControl(ByVal Handle As Integer, ByVal Flow As Integer, ByVal XOn As Integer, ByVal XOff As Integer) As Integer
        Return If(IsOpen(Handle), 0, 1)
    End Function

    Public Function FT_SetTimeouts(ByVal Handle As Integer, ByVal ReadTimeout As Integer, ByVal WriteTimeout As Integer) As Integer
        Return If(IsOpen(Handle), 0, 1)
    End Function

    Public Function FT_Purge(ByVal Handle As Integer, ByVal Mask As Integer) As Integer
        If Not IsOpen(Handle) Then Return 1
        SyncLock LinkLock
            RxBytes.Clear()
        End SyncLock
        Return 0
    End Function

    Public Function FT_GetModemStatus(ByVal Handle As Integer, ByRef Status As Integer) As Integer
        If Not IsOpen(Handle) Then Return 4
        Status = 0
        Return 0
    End Function

    ''' <summary>
    ''' Hands over what the ECU has sent, up to Count bytes from Buffer on. When all is taken, the
    ''' ECU's streamed answer comes again once RepeatMillisecs have passed.
    ''' </summary>
    Public Function FT_Read_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef Read As Integer) As Integer
        Read = 0
        If Not IsOpen(Handle) Then Return 4
        SyncLock LinkLock
            If RxBytes.Count = 0 And LastFrameTime.ElapsedMilliseconds >= RepeatMillisecs Then
                QueueFrame(ECU.Repeat())
            End If
            Read = Math.Min(Count, RxBytes.Count)
            For i As Integer = 0 To Read - 1
                System.Runtime.CompilerServices.Unsafe.Add(Buffer, i) = RxBytes(i)
            Next
            RxBytes.RemoveRange(0, Read)
        End SyncLock
        Return 0
    End Function

    ''' <summary>
    ''' Sends Count bytes from Buffer on to the ECU as one request; its answer, if any, waits for
    ''' the next FT_Read_Bytes.
    ''' </summary>
    Public Function FT_Write_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef Written As Integer) As Integer
        Written = 0
        If Not IsOpen(Handle) Then Return 4
        Dim Sent(Count - 1) As Byte
        For i As Integer = 0 To Count - 1
            Sent(i) = System.Runtime.CompilerServices.Unsafe.Add(Buffer, i)
        Next
        SyncLock LinkLock
            QueueFrame(ECU.Request(Sent))
        End SyncLock
        Written = Count
        Return 0
    End Function

    Public Sub Sleep(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub

    Private Function IsOpen(ByVal Handle As Integer) As Boolean
        Return bOpen And Handle = CableHandle
    End Function

    'QueueFrame: puts a whole answer from the ECU on the receive side
    Private Sub QueueFrame(ByVal Frame As Byte())
        If Frame IsNot Nothing AndAlso Frame.Length > 0 Then
            RxBytes.AddRange(Frame)
            LastFrameTime.Restart()
        End If
    End Sub
End Module
