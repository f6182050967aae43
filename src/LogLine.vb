''' <summary>
''' Holds one logged sample: a timestamp plus an ordered list of entries, each with an address, a
''' data byte and a validity flag. WriteToFile turns the sample into one comma-separated text row.
''' </summary>
Public Class LogLine
    Public Class LogEntry
        Public EntryAddress As Integer
        Public EntryData As Byte
        Public EntryValid As Boolean
    End Class

    Private LogLineData As List(Of LogEntry)
    Private LineTimeStamp As Int64

    Public Sub New()
        LogLineData = New List(Of LogEntry)
        LineTimeStamp = 0
    End Sub

    Public Sub AddLogEntry(InAddress As Integer, InData As Byte, InValid As Boolean)
        Dim NewEntry As New LogEntry
        NewEntry.EntryAddress = InAddress
        NewEntry.EntryData = InData
        NewEntry.EntryValid = InValid
        LogLineData.Add(NewEntry)
    End Sub

    Public Function IsEmpty() As Boolean
        Return (LogLineData.Count = 0)
    End Function

    Public Sub SetLineTimeStamp(InLineTimeStamp As Int64)
        LineTimeStamp = InLineTimeStamp
    End Sub

    Public Function GetLineTimeStamp() As Integer
        Return LineTimeStamp
    End Function

    Public Sub WriteToFile(ByRef SelectedFile As IO.StreamWriter)
        With SelectedFile
            ' The stamp is divided by 1000 and printed with the invariant culture, so the decimal
            ' point is always a dot: stamp 1500 with data 12 and 34 gives "1.5,12,34".
            Dim TimeSec As Double = LineTimeStamp / 1000

            .Write(TimeSec.ToString(Globalization.CultureInfo.InvariantCulture))

            ' Only the data bytes are written; addresses and validity flags are not.
            For Each Entry In LogLineData
                SelectedFile.Write(",")
                SelectedFile.Write(Entry.EntryData.ToString)

            Next

            SelectedFile.WriteLine()
        End With
    End Sub

    Public Function GetLogEntryIndex(ReqIndex As Integer) As LogEntry
        ' An index past the end returns Nothing instead of throwing.
        If ReqIndex < LogLineData.Count Then
            Return LogLineData.ElementAt(ReqIndex)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetLineLength() As Integer
        Return LogLineData.Count
    End Function
End Class
