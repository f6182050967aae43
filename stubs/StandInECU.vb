''' <summary>
''' Stand-in for the ECU behind the stand-in cable (D2XX_Unit_NET.ECU). Whoever starts it sets
''' which ECU it is and its memory image; it starts as a stock 97/98 Impreza with an empty image.
''' It answers, from its identity and its image, the requests the protocols in src/ send: the
''' identification request (first byte 0) with RomID; reads (0x78, and 0x75 on an ELRALIX ECU)
''' with the two address bytes as sent and the bytes from the image; writes (0xAA, and 0x3A on an
''' ELRALIX ECU) by changing the image and answering the address and the new value; the ELRALIX
''' table-log request with the current bytes at the addresses in its log table; 0x12 with nothing.
''' The answer to an identification, a read or a table log repeats until the next request.
''' An ELRALIX framing's map offsets name the same image bytes for either map.
''' </summary>
Public Class StandInECU
    ''' <summary>
    ''' The identity bytes the identification request returns (ECUVersion.FinishedSSMVersion's
    ''' stock 97/98 Impreza to start with).
    ''' </summary>
    Public RomID As Byte() = {&HA3, &H1, &H13}
    ''' <summary>
    ''' True for the 97/98 family's framings, False for the 92/96 family's.
    ''' </summary>
    Public Is9798 As Boolean = True
    ''' <summary>
    ''' True when the ECU also answers the ELRALIX framings (0x75, 0x3A, table log).
    ''' </summary>
    Public IsELRALIX As Boolean = False
    ''' <summary>
    ''' The ECU's memory, by the addresses the program uses.
    ''' </summary>
    Public Image As Byte() = New Byte(&HFFFF) {}

    Private Streamed As Byte()

    ''' <summary>
    ''' Takes one request; returns its answer, or Nothing when none comes.
    ''' </summary>
    Public Function Request(ByVal Sent As Byte()) As Byte()
        Streamed = Nothing
        If Sent.Length = 0 Then Return Nothing
        Select Case Sent(0)
            Case 0, &H78
                If Sent.Length = 4 Then Streamed = Sent
            Case &H75
                If IsELRALIX And Sent.Length = 4 Then Streamed = Sent
            Case &HAA
                If Sent.Length = 4 Then Return Write(Sent(1), Sent(2), Sent(1) * 256 + Sent(2), Sent(3))
            Case &H3A
                'The 97/98 framing carries a 0 before the value
                If IsELRALIX And Sent.Length = If(Is9798, 5, 4) Then Return Write(Sent(1), Sent(2), MapAddress(Sent(1), Sent(2), 0), Sent(Sent.Length - 1))
        End Select
        Return Repeat()
    End Function

    ''' <summary>
    ''' The answer to the last identification, read or table-log request, from the image as it is
    ''' now; Nothing after any other request.
    ''' </summary>
    Public Function Repeat() As Byte()
        If Streamed Is Nothing Then Return Nothing
        Dim High As Byte = Streamed(1)
        Dim Low As Byte = Streamed(2)
        Dim Count As Byte = Streamed(3)
        If Streamed(0) = 0 Then
            Return RomID.Clone()
        ElseIf Streamed(0) = &H78 Then
            Return ReadAt(High, Low, High * 256 + Low, Count)
        ElseIf Count > 0 And If(Is9798, High = &HFF, High = &H20 And Low = 0) Then
            Return TableLog(High, Low, Count)
        Else
            Return ReadAt(High, Low, MapAddress(High, Low, Count), Count)
        End If
    End Function

    'ReadAt: the two address bytes as sent, then Count + 1 bytes of the image from Address on
    Private Function ReadAt(ByVal High As Byte, ByVal Low As Byte, ByVal Address As Integer, ByVal Count As Integer) As Byte()
        Dim Answer(Count + 2) As Byte
        Answer(0) = High
        Answer(1) = Low
        For i As Integer = 0 To Count
            Answer(i + 2) = Image((Address + i) Mod Image.Length)
        Next
        Return Answer
    End Function

    'Write: changes the image and answers the address bytes as sent and the new value
    Private Function Write(ByVal High As Byte, ByVal Low As Byte, ByVal Address As Integer, ByVal Value As Byte) As Byte()
        Image(Address Mod Image.Length) = Value
        Return New Byte() {High, Low, Value}
    End Function

    ''' <summary>
    ''' The table log: the log table (at 0x4080 on a 97/98 ELRALIX ECU, 0x2200 on a 92/96 one, as
    ''' the protocols announce it) holds two-byte addresses, low byte first. 97/98: 0x75 0xFF Start
    ''' Count gives 0, Start; 92/96: 0x75 0x20 0 Count gives 0x20, 0 from entry 0. Then the image
    ''' bytes at Count + 1 entries' addresses.
    ''' </summary>
    Private Function TableLog(ByVal High As Byte, ByVal Low As Byte, ByVal Count As Integer) As Byte()
        Dim TableStart As Integer = If(Is9798, &H4080, &H2200)
        Dim FirstEntry As Integer = If(Is9798, Low, 0)
        Dim Answer(Count + 2) As Byte
        Answer(0) = If(Is9798, 0, High)
        Answer(1) = Low
        For i As Integer = 0 To Count
            Dim Entry As Integer = TableStart + 2 * (FirstEntry + i)
            Answer(i + 2) = Image((Image(Entry) + 256 * Image(Entry + 1)) Mod Image.Length)
        Next
        Return Answer
    End Function

    ''' <summary>
    ''' The image address an ELRALIX framing names. 97/98: 0x1000-0x2FFF go with 0x80 (map 1) or
    ''' 0xC0 (map 2) added to the high byte. 92/96: above 0x7FFF with 0x10 added, and block reads
    ''' (Count above 0) below 0x1E00 with 0x20 added.
    ''' </summary>
    Private Function MapAddress(ByVal High As Byte, ByVal Low As Byte, ByVal Count As Byte) As Integer
        Dim H As Integer = High
        If Is9798 Then
            If H >= &H90 And H <= &HAF Then H -= &H80
            If H >= &HD0 And H <= &HEF Then H -= &HC0
        ElseIf H >= &H90 Then
            H -= &H10
        ElseIf Count > 0 And H >= &H20 And H <= &H3D Then
            H -= &H20
        End If
        Return H * 256 + Low
    End Function
End Class
