Public Class DLStoreReplay

    Private DLData As New List(Of LogLine)
    Private DLDataLock As New Threading.ReaderWriterLockSlim
    Private DoLogType As DataLogger.LoggingMethod = DataLogger.LoggingMethod.LM_AdHoc
    Dim DataLogTimer As New Stopwatch
    Dim bIgnoreNextLine As Boolean = False
    Private LastUpdate As Integer = 0
    Private LogTypeString As String = "ListLog: "
    ''' <summary>
    ''' Resized by WriteAddressLine to match the column count of each header row.
    ''' </summary>
    Private LogConversions(1) As Conversions

    'Some knowledge to convert addresses to parameter labels?
    Private LogParameterMap As TreeObject
    Private bLogParameterMapSet As Boolean = False
    'Attempt at including wideband Lambda data into the Logged data
    'This should resolve any problems with trying to separate the two in the plotting
    'And analysis software, and should allow easier replay with the lambda conversion
    Private LastWidebandUpdateAFR As Byte
    Private LastWidebandUpdateValid As Boolean = False
    Private LastWidebandUpdateTime As Integer
    Private WidebandLoggingEnabled As Boolean = False
    Private bDLLogging As Boolean = False


    Public Function IsLogRunning() As Boolean
        Return bDLLogging
    End Function

    Public Sub UIPressRecordAdHoc()
        If bDLLogging = False Then
            DoLogType = DataLogger.LoggingMethod.LM_AdHoc
            ECUHardware.DataLog.SetLoggerState(DoLogType)
            LogTypeString = "ListLog: "
            DLDataLock.EnterWriteLock()
            DLData = New List(Of LogLine)
            ' SubmitLogLine discards the first line submitted after recording starts.
            bIgnoreNextLine = True
            LastWidebandUpdateValid = False
            DLDataLock.ExitWriteLock()
            bDLLogging = True
        End If
    End Sub

    Public Sub UIPressRecordTable()
        If bDLLogging = False Then
            If ECUHardware.DataLog.LogTable.IsTableLogAvailable Then
                ' The lock is held while the logger state is switched. bDLLogging is set only if
                ' the logger reports table mode back.
                DLDataLock.EnterWriteLock()
                DoLogType = DataLogger.LoggingMethod.LM_Table
                ECUHardware.DataLog.SetLoggerState(DoLogType)
                If ECUHardware.DataLog.GetLoggerState() = DoLogType Then
                    LogTypeString = "TableLog: "
                    DLData = New List(Of LogLine)
                    bIgnoreNextLine = True
                    LastWidebandUpdateValid = False
                    bDLLogging = True
                End If
                DLDataLock.ExitWriteLock()
            Else
                MsgBox("Table data logging not available", MsgBoxStyle.OkOnly, "ELRALIX Live Mapping Utility")
            End If
        End If
    End Sub

    Public Sub UIPressStop()
        If bDLLogging = True Then
            ' bDLLogging is cleared before the logger is switched off, so SubmitLogLine drops
            ' lines that arrive in between.
            bDLLogging = False
            ECUHardware.DataLog.SetLoggerState(DataLogger.LoggingMethod.LM_LogOff)
        End If
    End Sub

    ''' <summary>
    ''' Logging is stopped first so that SubmitLogLine adds no lines while the store is walked.
    ''' </summary>
    Public Sub UIPressReplay()
        'Should switch modes to replay mode, which replays the existing data store through the same interface as the log entry point
        'Replay mode mustn't be possible (forced off) when a "measured" data set is loaded
        UIPressStop()

        Dim LineIdx As Integer = 0
        Dim InnerLoop As Integer
        Dim AutoTrace As Boolean = False
        Dim TimeArray() As Integer

        ReDim TimeArray(DLData.Count)

        For LineIdx = 0 To DLData.Count - 1
            TimeArray(LineIdx) = DLData(LineIdx).GetLineTimeStamp()
            For InnerLoop = 0 To DLData(LineIdx).GetLineLength() - 1
                DLData(LineIdx).GetLogEntryIndex(InnerLoop)
            Next
        Next
    End Sub

    Public Sub UIExportLogData()
        ' Export is refused while recording.
        If bDLLogging = True Then
            MsgBox("Write to file while logging not yet available", MsgBoxStyle.OkOnly, "ELRALIX Live Mapping Utility")
            Exit Sub
        End If


        Dim SaveFileHandle As New SaveFileDialog
        Dim UserResult As DialogResult
        SaveFileHandle.Filter = "Comma Separated Value Files (*.csv)|*.csv|Tab Delimited Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        ' Zero-padded parts give names of the form Log_YYYY_MM_DD_time_hhH_mm.csv, with the hour
        ' from 0 to 23.
        SaveFileHandle.FileName = "Log_" & Now.Year.ToString("D4") & "_" & Now.Month.ToString("D2") & "_" & Now.Day.ToString("D2") & "_time_" & Now.Hour.ToString("D2") & "H_" & Now.Minute.ToString("D2") & ".csv"
        UserResult = SaveFileHandle.ShowDialog
        If UserResult = DialogResult.OK Then
            Call WriteLogToFile(SaveFileHandle.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Only changes the selected type and its label; the logger state is set when recording starts.
    ''' </summary>
    Public Sub UIToggleLogType()
        If bDLLogging = True Then
            MsgBox("Stop logging before switching log type", MsgBoxStyle.OkOnly, "ELRALIX Live Mapping Utility")
        Else
            If DoLogType = DataLogger.LoggingMethod.LM_AdHoc Then
                If ECUHardware.DataLog.LogTable.IsTableLogAvailable Then
                    DoLogType = DataLogger.LoggingMethod.LM_Table
                    ECUHardware.DataLog.MainAppStatusUpdate("Table Logging Selected", Color.Yellow)
                    LogTypeString = "TableLog: "
                Else
                    ECUHardware.DataLog.MainAppStatusUpdate("List Logging Selected", Color.Yellow)
                    MsgBox("Table logging not supported by this protocol")
                End If
            Else
                DoLogType = DataLogger.LoggingMethod.LM_AdHoc
                ECUHardware.DataLog.MainAppStatusUpdate("List Logging Selected", Color.Yellow)
                LogTypeString = "ListLog: "
            End If
        End If

    End Sub

    Public Sub SubmitLogLine(ByRef NewLogLine As LogLine)
        'Add to the collection of data lines in the current data log
        'Thread safe allows storing from multiple threads

        If bDLLogging = False Then Exit Sub
        If bIgnoreNextLine Then
            bIgnoreNextLine = False
            Exit Sub
        End If
        DLDataLock.EnterWriteLock()
        ' The timer restarts on the first stored line, so timestamps are milliseconds since that
        ' line and the first one is near 0.
        If DLData.Count = 0 Then
            DataLogTimer.Reset()
            DataLogTimer.Start()
            ' -5000 lets the first line pass the one-second test below, so status shows at once.
            LastUpdate = -5000
        End If

        Dim TimeStamp As Integer = CInt(DataLogTimer.ElapsedMilliseconds)
        NewLogLine.SetLineTimeStamp(TimeStamp)

        'Add in the wb lambda bit here
        If WidebandLoggingEnabled Then
            ' The wideband value is used only if it arrived within 500 ms before this line.
            ' Otherwise the entry is marked invalid and exported as "na". The -1000 entry is added
            ' to every line while wideband logging is enabled, so the column layout stays the same
            ' and no extra header row is written.
            If LastWidebandUpdateValid And (TimeStamp - LastWidebandUpdateTime) < 500 Then
                NewLogLine.AddLogEntry(-1000, LastWidebandUpdateAFR, True)
            Else
                NewLogLine.AddLogEntry(-1000, 0, False)
            End If
        End If

        ' AutoMarkTool sees the line with its timestamp and wideband entry before it is stored,
        ' while the write lock is held.
        ECUHardware.AutoMarkTool.SubmitLogLine(NewLogLine)

        DLData.Add(NewLogLine)
        DLDataLock.ExitWriteLock()
        If LastUpdate > TimeStamp Then
            'The clock has wrapped (probably about 49.7 days).....
            LastUpdate = TimeStamp
        ElseIf (LastUpdate + 1000) < TimeStamp Then
            ' Status updates at most about once a second; 12345 ms shows "Logging: 12.3".
            ECUHardware.DataLog.MainAppStatusUpdate("Logging: " & (TimeStamp / 1000).ToString("F1"), Color.Lime)
            LastUpdate = TimeStamp
        End If

    End Sub

    ''' <summary>
    ''' Holds the write lock for the whole export, so SubmitLogLine waits until the file is written;
    ''' the lock and the file are released even when the writing fails.
    ''' Each data row is converted with the LogConversions built by the most recent header row.
    ''' </summary>
    Public Sub WriteLogToFile(ByVal InputFilename As String)
        Dim LineIndex As Integer = 0
        Dim EntryIndex As Integer
        Dim LogFileStream As New IO.StreamWriter(InputFilename, False)
        Dim OldAddresses As Boolean
        Dim BufferLine As LogLine


        DLDataLock.EnterWriteLock()
        Try
            'Write a header row to the file - designed to be compatible with Logworks
            If DLData.Count > 0 Then
                BufferLine = DLData.ElementAt(0)
                WriteAddressLine(LogFileStream, BufferLine)
            End If
            For LineIndex = 0 To DLData.Count - 1
                If LineIndex <> 0 Then
                    'Check if address list is different to previous line
                    OldAddresses = False
                    If DLData.ElementAt(LineIndex).GetLineLength() <> DLData.ElementAt(LineIndex - 1).GetLineLength() Then
                        OldAddresses = True
                    Else
                        For EntryIndex = 0 To DLData.ElementAt(LineIndex).GetLineLength() - 1
                            ' Any difference in entry count or address order starts a new header row,
                            ' which also rebuilds LogConversions for the rows after it.
                            If DLData.ElementAt(LineIndex).GetLogEntryIndex(EntryIndex).EntryAddress <> DLData.ElementAt(LineIndex - 1).GetLogEntryIndex(EntryIndex).EntryAddress Then
                                OldAddresses = True
                            End If
                        Next
                    End If
                    If OldAddresses Then
                        'Create a new address line?
                        'Confirmed, this is valid CSV from an existing file type
                        BufferLine = DLData.ElementAt(LineIndex)
                        WriteAddressLine(LogFileStream, BufferLine)
                    End If
                End If
                LogFileStream.Write(DLData.ElementAt(LineIndex).GetLineTimeStamp.ToString)
                For EntryIndex = 0 To DLData.ElementAt(LineIndex).GetLineLength() - 1
                    LogFileStream.Write(", ")
                    If DLData.ElementAt(LineIndex).GetLogEntryIndex(EntryIndex).EntryValid Then
                        LogFileStream.Write(LogConversions(EntryIndex).ConvertRawToString(DLData.ElementAt(LineIndex).GetLogEntryIndex(EntryIndex).EntryData))
                    Else
                        LogFileStream.Write("na")
                    End If
                Next
                LogFileStream.WriteLine()
            Next
        Finally
            DLDataLock.ExitWriteLock()
            LogFileStream.Close()
        End Try
    End Sub

    Public Sub UISetLogParameterMap(ByRef RefParameterMap As TreeObject)
        LogParameterMap = RefParameterMap
        bLogParameterMapSet = True
    End Sub

    Private Sub WriteAddressLine(ByRef DLFile As IO.StreamWriter, ByRef LogAddrData As LogLine)
        Dim EntryIndex As Integer = 0
        DLFile.Write("Time")
        ' ReDim gives one more slot than there are entries. Each column defaults to
        ' UnityConversion and is replaced when GetAddressLineString matches a parameter.
        ReDim LogConversions(LogAddrData.GetLineLength)
        For EntryIndex = 0 To LogAddrData.GetLineLength() - 1
            LogConversions(EntryIndex) = New UnityConversion
            DLFile.Write(", ")
            DLFile.Write(GetAddressLineString(LogAddrData.GetLogEntryIndex(EntryIndex).EntryAddress, EntryIndex))
        Next
        DLFile.WriteLine()
    End Sub

    Private Function GetAddressLineString(ByVal EntryAddress As Integer, ByVal ConversionIdx As Integer) As String
        Dim ReturnString As String
        Dim ParamCandidate As Parameter
        Dim BufAddress As Integer
        Dim NextParam As UserObject

        ' The default label is the address in hex with at least 4 digits: 6699 gives 0x1A2B.
        ReturnString = "0x" & EntryAddress.ToString("X4")
        'Can I do this address to value substitution?

        '*Doesn't work as some Parameter objects are actually programmed in the parent tree
        'As "Location" not "Parameter" (eg DSV option templates)
        If bLogParameterMapSet Then
            ' Every object in the map must hold a Parameter at Objects(1), or CType raises
            ' InvalidCastException. The loop does not stop at a match, so the last matching
            ' parameter sets the label and conversion.
            For Each NextParam In LogParameterMap.Objects
                ParamCandidate = CType(NextParam.Objects(1), Parameter)
                BufAddress = ParamCandidate.GetNumericAddress
                If EntryAddress = BufAddress Then
                    ReturnString = ParamCandidate.Description
                    LogConversions(ConversionIdx) = ParamCandidate.GetConversionObject
                End If
            Next
        End If
        Return ReturnString
    End Function

    ''' <summary>
    ''' Allowed only while stopped, so every line of one recording has the same columns.
    ''' </summary>
    Public Sub UIEnableWidebandLogging(ByVal Enabling As Boolean)
        If bDLLogging Then
            MessageBox.Show("Cannot change wideband lambda log status while logging in progress", "ELRALIX Live Mapping Utility", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            WidebandLoggingEnabled = Enabling
        End If
    End Sub

    ''' <summary>
    ''' Readings are dropped while not logging or before the timer has ever started. The time uses
    ''' the same millisecond base as the line timestamps, so SubmitLogLine can compare them.
    ''' </summary>
    Public Sub SubmitWidebandLogData(ByVal LatestValue As Byte)
        If bDLLogging = False Then Exit Sub
        If DataLogTimer.IsRunning = False Then Exit Sub
        LastWidebandUpdateAFR = LatestValue
        LastWidebandUpdateTime = CInt(DataLogTimer.ElapsedMilliseconds)
        LastWidebandUpdateValid = True
    End Sub

End Class

Public Class DLTableMapper
    Implements MemoryDataSink

    Private RawAddressTable() As Byte
    Private RawATValid() As Boolean
    Private AddressTable() As Integer
    Private AddressTableValid() As Boolean

    Private RawATValidCount As Integer
    Private CurrentStart As Integer
    Private CurrentLength As Integer

    Private ValidStartMin As Integer
    Private ValidStartMax As Integer
    Private ValidLengthMin As Integer
    Private ValidLengthMax As Integer
    Private ShortLineLength As Integer

    Private RawATStart As Integer
    Private RawATType As Integer
    Private ByteTypeLength As Integer
    Private LittleEndian As Boolean

    Private bTableValid As Boolean
    Private bLogRunning As Boolean

    'Logging info for the address metadata update service
    Private LogStart As Integer
    Private LogLength As Integer
    Private LogPosition As Integer
    'Logging info for the address data output  Block
    Private CurrentLogLine As New LogLine
    Private LogLock As New Threading.ReaderWriterLockSlim

    Public Sub New()
        'Called when the table logging feature is enabled.....?
        ReDim RawAddressTable(-1)
        ReDim RawATValid(-1)
        ReDim AddressTable(-1)
        ReDim AddressTableValid(-1)
        RawATValidCount = 0
        CurrentStart = 0
        CurrentLength = 2
        ValidStartMin = 0
        ValidStartMax = 0
        ValidLengthMin = 2
        ValidLengthMax = 2
        ShortLineLength = 0
        bTableValid = False
        bLogRunning = False
    End Sub

    Protected Overrides Sub Finalize()
        ECUHardware.Memory.Deregister(Me)
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' The flag is cleared under the lock and deregistration happens after the lock is released. A
    ''' second call finds the flag clear and deregisters nothing.
    ''' </summary>
    Public Sub DisableTableLogging()
        Dim NeedsDispose As Boolean = False
        LogLock.EnterWriteLock()
        If bTableValid Then
            bTableValid = False
            NeedsDispose = True
        End If
        LogLock.ExitWriteLock()

        If NeedsDispose Then
            ECUHardware.Memory.Deregister(Me)
        End If
    End Sub

    ''' <summary>
    ''' Requests outside the valid ranges are ignored without a message, and the current value is
    ''' kept. The length is then clipped to the decoded table: 64 entries with start 60 and length
    ''' 16 give length 4. The Object parameters are compared with late binding.
    ''' </summary>
    Public Sub SetTableReadRange(ByVal RequestedStartPoint As Object, ByVal RequestedLength As Object)
        If bTableValid = False Then
            Exit Sub
        End If
        If ECUHardware.DataLog.LogStore.IsLogRunning Then
            If RequestedStartPoint <> CurrentStart Or RequestedLength <> CurrentLength Then
                MessageBox.Show("Table Data Log Ranges can only be changed while logging is stopped", "ELRALIX Live Mapping Utility", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            If RequestedStartPoint >= ValidStartMin And RequestedStartPoint <= ValidStartMax Then
                CurrentStart = CInt(RequestedStartPoint)
            End If
            If RequestedLength >= ValidLengthMin And RequestedLength <= ValidLengthMax Then
                CurrentLength = CInt(RequestedLength)
            End If
            If (CurrentStart + CurrentLength) > AddressTable.Count Then
                CurrentLength = AddressTable.Count - CurrentStart
            End If
        End If
    End Sub

    Public Function GetCurrentStartPoint() As Integer
        Return CurrentStart
    End Function

    Public Function GetCurrentLength() As Integer
        Return CurrentLength
    End Function

    ''' <summary>
    ''' No return type is given, so these functions return Object.
    ''' </summary>
    Public Function GetCurrentMinLength()
        Return ValidLengthMin
    End Function

    Public Function GetCurrentMaxLength()
        Return ValidLengthMax
    End Function

    ''' <summary>
    ''' Replaces the table layout. The table is invalidated and deregistered first, so MemoryUpdate
    ''' and LogUpdate ignore it while the arrays are resized. The defaults are taken as given and
    ''' are not checked against the min/max ranges.
    ''' </summary>
    Public Sub SetTableParameters(ByVal RawTableStart As Integer, ByVal RawTableType As Integer, ByVal NumTableEntries As Integer, ByVal StartMin As Integer, ByVal StartMax As Integer, ByVal LengthMin As Integer, ByVal LengthMax As Integer, ByVal DefaultStart As Integer, ByVal DefaultLength As Integer)
        Dim NeedsDispose As Boolean = False
        Dim AddressIndex As Integer
        Dim RawIndex As Integer
        LogLock.EnterWriteLock()
        If bTableValid Then
            bTableValid = False
            NeedsDispose = True
        End If
        LogLock.ExitWriteLock()
        If NeedsDispose Then
            ECUHardware.Memory.Deregister(Me)
        End If

        RawATType = RawTableType
        ' Odd type codes are big-endian and even ones little-endian. Codes 1 to 8 give widths of
        ' 1, 1, 2, 2, 3, 3, 4 and 4 bytes. Any other code is read as single bytes, big-endian.
        Select Case RawATType
            Case 1
                ByteTypeLength = 1
                LittleEndian = False
            Case 2
                ByteTypeLength = 1
                LittleEndian = True
            Case 3
                ByteTypeLength = 2
                LittleEndian = False
            Case 4
                ByteTypeLength = 2
                LittleEndian = True
            Case 5
                ByteTypeLength = 3
                LittleEndian = False
            Case 6
                ByteTypeLength = 3
                LittleEndian = True
            Case 7
                ByteTypeLength = 4
                LittleEndian = False
            Case 8
                ByteTypeLength = 4
                LittleEndian = True
            Case Else
                ByteTypeLength = 1
                LittleEndian = False
        End Select

        ' 64 entries of type 4 give 128 raw bytes. ReDim Preserve keeps the old bytes, but all
        ' valid flags are cleared below, so nothing is decoded until it is read again. Zero
        ' entries give empty arrays.
        ReDim Preserve RawAddressTable(NumTableEntries * ByteTypeLength - 1)
        ReDim Preserve RawATValid(NumTableEntries * ByteTypeLength - 1)
        ReDim Preserve AddressTable(NumTableEntries - 1)
        ReDim Preserve AddressTableValid(NumTableEntries - 1)

        For RawIndex = 0 To NumTableEntries * ByteTypeLength - 1
            RawATValid(RawIndex) = False
        Next
        For AddressIndex = 0 To NumTableEntries - 1
            AddressTableValid(AddressIndex) = False
        Next
        RawATStart = RawTableStart
        RawATValidCount = 0
        ValidStartMin = StartMin
        ValidStartMax = StartMax
        ValidLengthMin = LengthMin
        ValidLengthMax = LengthMax
        CurrentStart = DefaultStart
        CurrentLength = DefaultLength
        ' The flag is set before registering so that the replies to the reads below are not
        ' ignored.
        LogLock.EnterWriteLock()
        bTableValid = True
        LogLock.ExitWriteLock()
        ECUHardware.Memory.RegisterMemoryLocation(RawATStart, NumTableEntries * ByteTypeLength, Me)
        'Refresh by asking to read all the atble area
        For RawIndex = 0 To NumTableEntries * ByteTypeLength - 1
            ' Each byte is requested on its own, and entries become valid as MemoryUpdate receives
            ' their bytes.
            ECUHardware.Memory.ReadMemoryAdHoc(RawATStart + RawIndex, False)
        Next
    End Sub

    ''' <summary>
    ''' Decodes the table-log stream. An InAddress of -501 or below starts a block at table index
    ''' -501 minus InAddress (-505 gives 4), holding InType values, and each -500 advances one
    ''' position. Any other InAddress only runs the read-back check below. LogStart plus LogLength
    ''' must not exceed the decoded table, or the AddressTable lookups raise
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function LogUpdate(ByVal InAddress As Integer, ByVal InData As Byte, ByVal InType As Byte, ByRef RetAddress As Integer) As Boolean
        'Returns true if a new address is decoded neede
        'Parse and format the log data (and thread in the variable decode data for CAN.....)

        Dim RetVal As Boolean = False
        LogLock.EnterWriteLock()

        If bTableValid = False Then
            'Not in a table logging mode, how can a table be logged?
            LogLock.ExitWriteLock()
            Exit Function
        End If

        ' A start message is handled the same way while a block is already running: the line built
        ' so far is submitted and a new block begins.
        If InAddress <= -501 Then
            If bLogRunning = False Then
                'New logging period, therefore new log line?
                If CurrentLogLine.IsEmpty = False Then
                    ' SubmitLogLine runs while LogLock is held for writing.
                    ECUHardware.DataLog.SubmitLogLine(CurrentLogLine)
                    CurrentLogLine = New LogLine
                Else
                    'Nothing to submit?
                End If
                LogStart = -501 - InAddress
                LogLength = InType
                bLogRunning = True
                LogPosition = 0
                CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
            Else
                'First line of log data
                If CurrentLogLine.IsEmpty = False Then
                    ECUHardware.DataLog.SubmitLogLine(CurrentLogLine)
                    CurrentLogLine = New LogLine
                Else
                    'Nothing to submit?
                End If
                LogStart = -501 - InAddress
                LogLength = InType
                bLogRunning = True
                LogPosition = 0
                CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
            End If
        ElseIf InAddress = -500 Then
            'Continuing logging (probably) though it is meaningless if no log start message was received
            If bLogRunning Then
                'Decode the table address from the log start and the current data
                LogPosition = LogPosition + 1
                ' When the position reaches LogLength it wraps to 0, so this value belongs to the
                ' block start and begins a new line.
                If LogPosition = LogLength Then
                    'End of this set of data
                    LogPosition = 0
                    'Prepare for next set of data
                    If CurrentLogLine.IsEmpty = False Then
                        ECUHardware.DataLog.SubmitLogLine(CurrentLogLine)
                        CurrentLogLine = New LogLine
                        CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
                    Else
                        'Nothing to submit?
                    End If
                Else
                    'Need to check how to break the line up (For this, use the "short line length" feature - This is discovered by the Address update)
                    If ShortLineLength > 0 Then
                        'Need to check if we are at a point to break the line
                        If LogPosition Mod ShortLineLength = 0 Then
                            'New line here
                            ECUHardware.DataLog.SubmitLogLine(CurrentLogLine)
                            ' With ShortLineLength 8 and a block of 32, lines break at positions
                            ' 8, 16 and 24, so each stored line holds 8 values.
                            CurrentLogLine = New LogLine
                            CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
                        Else
                            'No need to start a new line
                            CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
                        End If
                    Else
                        CurrentLogLine.AddLogEntry(AddressTable(LogPosition + LogStart), InData, True)
                    End If
                End If
            End If
        End If


        ' True tells the caller to read the address at the current position. RetAddress is left
        ' unchanged when False is returned.
        If bLogRunning Then
            'Check if we should now be reading memory....
            If AddressTableValid(LogPosition + LogStart) Then
                RetAddress = AddressTable(LogPosition + LogStart)
                ' An &HFFFF (65535) table entry is never returned as an address to read.
                If RetAddress <> &HFFFF Then
                    'Should actually be an ECUDatapointer check ????
                    RetVal = True
                End If
            End If
        End If

        LogLock.ExitWriteLock()
        Return RetVal

    End Function

    ''' <summary>
    ''' Each raw byte is stored as it arrives, and an entry is decoded only once every byte of it is
    ''' present. With ByteTypeLength 2, a byte at TableIndex 5 has offset 1 and base 4, so it fills
    ''' entry 2. Bytes 0x12 then 0x34 decode to 0x1234 (4660) big-endian, or 0x3412 (13330)
    ''' little-endian. A later change to any byte re-decodes the entry.
    ''' </summary>
    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate
        'Called by the memory subsystem to indicate a change that we've registered.
        LogLock.EnterReadLock()
        If bTableValid Then
            Dim TableIndex As Integer = Address - RawATStart
            If TableIndex >= 0 And TableIndex < RawAddressTable.Length Then
                RawAddressTable(TableIndex) = DataUpdate
                RawATValid(TableIndex) = True
                Dim AddressValid As Boolean = True
                Dim IndexBase As Integer
                Dim IndexOffset As Integer = TableIndex Mod ByteTypeLength
                IndexBase = TableIndex - IndexOffset
                For i = 0 To ByteTypeLength - 1
                    If RawATValid(IndexBase + i) = False Then AddressValid = False
                Next
                If AddressValid Then
                    'We can now decode the bytes in the RawAddressTable to form an Address Translation Entry (Ate).
                    Dim AddressOffset As Integer = CInt(IndexBase / ByteTypeLength)
                    Dim BufTranslate As Integer = 0
                    Dim Loopidx As Integer
                    If LittleEndian Then
                        For Loopidx = ByteTypeLength - 1 To 0 Step -1
                            BufTranslate = 256 * BufTranslate + RawAddressTable(IndexBase + Loopidx)
                        Next
                    Else
                        For Loopidx = 0 To ByteTypeLength - 1
                            ' + +Loopidx is a unary plus, so the index is IndexBase + Loopidx.
                            BufTranslate = 256 * BufTranslate + RawAddressTable(IndexBase + +Loopidx)
                        Next
                    End If
                    AddressTable(AddressOffset) = BufTranslate
                    AddressTableValid(AddressOffset) = True
                End If

            End If
            'When compete, check the table length.  If the table length is repeated, then record the table height, for graph line increments....such as with DSV table/dataset.

            'First check that we have the min and max range all at the same value - otherwise we can't use this feature

            If ValidStartMin = ValidStartMax And ValidLengthMin = ValidLengthMax Then
                'We are ready to test for the table line length

                Dim CurrentCheckLength As Integer = ValidLengthMin
                ' Short-line detection halves the window while its first half equals its second
                ' half. It stops at an odd length, at the first mismatch or undecoded entry, or at
                ' 2. With a fixed length of 32 and addresses repeating every 8, the checks pass at
                ' 32 and 16 and fail at 8, giving ShortLineLength 8. Every entry from
                ' ValidStartMin to ValidStartMin plus the length must lie within AddressTable.
                ' This runs on every memory update, including bytes outside the table.
                Dim CurrentStartIndex As Integer = ValidStartMin
                ' TestIndex is a Double and the half length comes from Double division. The
                ' indices stay exact because the length is even whenever the loop body runs.
                Dim TestIndex As Double
                Dim FinishedRangeCheck As Boolean = False
                Dim FoundMismatch As Boolean
                Do While FinishedRangeCheck = False
                    If (CurrentCheckLength Mod 2) = 0 Then
                        'Only an even number can be checked for line length mutliples.
                        'Check if the latest value matches
                        FoundMismatch = False
                        CurrentStartIndex = ValidStartMin
                        For TestIndex = 1 To CurrentCheckLength / 2
                            'Check 2 places along.  
                            'Processor overhead? minimum length 4 if check at 512 byteline only...(10%)
                            'Shouldn't occur during Table logging unless AddressTableValid is cleared for some reason.

                            If AddressTableValid(CurrentStartIndex + TestIndex - 1) And AddressTableValid(CurrentStartIndex + CurrentCheckLength / 2 + TestIndex - 1) Then
                                If AddressTable(CurrentStartIndex + TestIndex - 1) <> AddressTable(CurrentStartIndex + CurrentCheckLength / 2 + TestIndex - 1) Then
                                    FoundMismatch = True
                                End If
                            Else
                                'If no confirmed answer yet, then count the unknown ones as a mismatch.....
                                FoundMismatch = True
                            End If

                        Next
                        If FoundMismatch Then
                            'Can reduce the table length for testing
                            FinishedRangeCheck = True
                        Else
                            CurrentCheckLength = CInt(CurrentCheckLength / 2)
                            If CurrentCheckLength = 2 Then FinishedRangeCheck = True
                        End If
                    Else
                        'Destructive to the final value, but the highest value will be found by the old code (as there will be more hits for any possible match). 
                        FinishedRangeCheck = True
                    End If
                Loop
                ' A result equal to the full length means no repeat was found, and 0 turns off
                ' line splitting in LogUpdate.
                If CurrentCheckLength < ValidLengthMin Then
                    'We've found a short line feature
                    ShortLineLength = CurrentCheckLength
                Else
                    'No short line feature found (or if I've improved the feature and it repeats each line as a 2 line repeat then we don't need a short line)
                    ShortLineLength = 0
                End If

            Else
                'Min and max ranges don't match, therefore short line mode is disabled.
                ShortLineLength = 0
            End If

        End If
        LogLock.ExitReadLock()
    End Sub

    Public Function IsTableValid() As Boolean
        Return bTableValid
    End Function

    Public Function IsTableLogAvailable() As Boolean
        Return bTableValid
    End Function


End Class

Public MustInherit Class DLWideband

    Public MustOverride Function UISelectAndConnect() As Boolean
    Public MustOverride Function IsConnected() As Boolean
    Public MustOverride Sub Disconnect()
    Public MustOverride Sub MainThreadProcedure()
    Public MustOverride Function IsThreadRunning() As Boolean
    Public MustOverride Function KillThread() As Boolean
End Class
