' Keeps a byte-level cache of an address space split into pages, passes incoming values to
' registered sinks, and queues read and write commands for a consumer that polls GetNextCommand.
' Sequenced commands go into a priority queue, and the head is handed out until MemoryReadEvent
' receives data for its address. Ad hoc commands go to separate read and write queues, which a
' background thread processes every 50 ms. Background-download requests are flagged per byte and
' drained as contiguous runs through CheckBkgdlRequest. Pages should be added before sinks
' register, because registration only attaches to pages that already exist.
Imports System.Threading

Public Class MemoryMap
    Partial Public Class MemoryBlock
        Private StartAddress As Integer = -1
        Private BlockLength As Integer = -1
        ''' <summary>
        ''' When true, cached values are never reported as known or replayed to new sinks,
        ''' background requests are ignored, and duplicate writes are not suppressed.
        ''' </summary>
        Private [Volatile] As Boolean = False
        Private Writable As Boolean = False
        Private MemoryValues() As Byte
        ''' <summary>
        ''' Set once a value arrives through UpdatedData and never cleared by the shown code.
        ''' </summary>
        Private MemoryValid() As Boolean
        ''' <summary>
        ''' Pending background-read flag, set by AddBkgdlRequest and cleared only when data for the
        ''' byte arrives.
        ''' </summary>
        Private MemoryBkgdl() As Boolean
        ''' <summary>
        ''' Set by a scan that finds no flagged byte and cleared by any new background request.
        ''' </summary>
        Private MemoryBkgdlDone As Boolean
        ''' <summary>
        ''' Per-byte count of accepted ad hoc writes, returned to callers as the write's sequence
        ''' number.
        ''' </summary>
        Private MemoryWriteSync() As Integer
        ''' <summary>
        ''' Last value written, or the first value seen, which UpdateWriteSync compares against to
        ''' drop duplicate writes.
        ''' </summary>
        Private MemoryLastValueWritten() As Byte
        Private MemoryLVWrittenValid() As Boolean

        ''' <summary>
        ''' Maps a byte index to its callback list in NotifyLinkList, with -1 meaning no sinks. Each
        ''' byte gets its own list, and lists are never removed, so these indices stay valid.
        ''' </summary>
        Private NotifyCrossLink() As Integer
        Private NotifyLinkList As List(Of List(Of MemoryDataSink.CallbackMemoryUpdate))

        Private BlockLock As New ReaderWriterLockSlim

        Public Sub New(ByVal iStartAddress As Integer, ByVal iBlockLength As Integer, ByVal Volatility As Boolean, ByVal Writability As Boolean)
            Me.StartAddress = iStartAddress
            Me.BlockLength = iBlockLength
            Me.Volatile = Volatility
            Me.Writable = Writability
            ReDim MemoryValues(iBlockLength - 1)
            ReDim MemoryValid(iBlockLength - 1)
            ReDim MemoryBkgdl(iBlockLength - 1)
            ReDim MemoryLastValueWritten(iBlockLength - 1)
            ReDim MemoryLVWrittenValid(iBlockLength - 1)
            Me.MemoryBkgdlDone = False
            ReDim Me.NotifyCrossLink(iBlockLength - 1)
            ReDim Me.MemoryWriteSync(iBlockLength - 1)
            ' Only NotifyCrossLink needs a value that differs from the array default, because -1
            ' marks a byte without sinks.
            For idx As Integer = 1 To iBlockLength
                MemoryValid(idx - 1) = False
                MemoryBkgdl(idx - 1) = False
                MemoryLVWrittenValid(idx - 1) = False
                NotifyCrossLink(idx - 1) = -1
                MemoryWriteSync(idx - 1) = 0
            Next
            NotifyLinkList = New List(Of List(Of MemoryDataSink.CallbackMemoryUpdate))
        End Sub
        Public Function IsInBlock(ByVal Address As Integer) As Boolean
            ' Example: with StartAddress 100 and BlockLength 16, addresses 100 to 115 are in the
            ' block and 116 is not.
            IsInBlock = (Address >= StartAddress) And ((Address - StartAddress) < BlockLength)
        End Function
        ''' <summary>
        ''' Addresses outside this block are skipped, so a caller can pass a range that spans
        ''' several pages. Registering the same sink twice adds a second callback, which is then
        ''' invoked twice per update.
        ''' </summary>
        Public Sub AddNotification(ByVal Address As Integer, ByVal NumberOfAddresses As Integer, ByRef NotifyObject As MemoryDataSink)
            Dim TempIndex As Integer
            For AddressOffset As Integer = 0 To NumberOfAddresses - 1
                If IsInBlock(AddressOffset + Address) Then
                    TempIndex = AddressOffset + Address - StartAddress
                    Me.BlockLock.EnterWriteLock()
                    If Me.NotifyCrossLink(TempIndex) = -1 Then
                        ' The new list goes at index Count, which is exactly where the following
                        ' Add puts it.
                        Me.NotifyCrossLink(TempIndex) = Me.NotifyLinkList.Count()
                        NotifyLinkList.Add(New List(Of MemoryDataSink.CallbackMemoryUpdate))
                    End If
                    Me.NotifyLinkList(Me.NotifyCrossLink(TempIndex)).Add(New MemoryDataSink.CallbackMemoryUpdate(AddressOf NotifyObject.MemoryUpdate))
                    ' A new sink immediately receives the cached value with hint 0, while the
                    ' write lock is still held.
                    If Me.MemoryValid(TempIndex) And Not Me.Volatile Then
                        Me.NotifyLinkList(Me.NotifyCrossLink(TempIndex)).Last().Invoke(AddressOffset + Address, Me.MemoryValues(TempIndex), 0)
                    End If
                    Me.BlockLock.ExitWriteLock()
                End If
            Next
        End Sub
        ''' <summary>
        ''' Stores the value, marks it valid, clears any pending background flag, and then calls
        ''' every sink for the byte with the caller's WriteHint.
        ''' </summary>
        Public Sub UpdatedData(ByVal Address As Integer, ByVal DataValue As Byte, ByVal WriteHint As Integer)
            Dim TempIndex As Integer
            If IsInBlock(Address) Then
                Me.BlockLock.EnterReadLock()
                Me.MemoryValues(Address - Me.StartAddress) = DataValue
                Me.MemoryValid(Address - Me.StartAddress) = True
                Me.MemoryBkgdl(Address - Me.StartAddress) = False
                ' Only the first value seeds the duplicate-write check. After that, only
                ' UpdateWriteSync changes MemoryLastValueWritten, so incoming data never
                ' overwrites it.
                If Not Me.MemoryLVWrittenValid(Address - Me.StartAddress) Then
                    Me.MemoryLVWrittenValid(Address - Me.StartAddress) = True
                    Me.MemoryLastValueWritten(Address - Me.StartAddress) = DataValue
                End If
                TempIndex = Me.NotifyCrossLink(Address - Me.StartAddress)
                If TempIndex <> -1 Then
                    For Each Call_list As MemoryDataSink.CallbackMemoryUpdate In NotifyLinkList(TempIndex)
                        Call_list(Address, DataValue, WriteHint)
                    Next
                End If
                Me.BlockLock.ExitReadLock()
            End If
        End Sub
        ''' <summary>
        ''' Besides answering, this replays the cached value with hint 0 to every sink for the byte,
        ''' so a reader of a known address is notified without a device read.
        ''' </summary>
        Public Function IsMemoryAlreadyKnown(ByVal Address As Integer) As Boolean
            Dim TempLinkIndex As Integer
            IsMemoryAlreadyKnown = False
            If (Not Me.Volatile) And IsInBlock(Address) Then
                If Me.MemoryValid(Address - Me.StartAddress) Then
                    Me.BlockLock.EnterReadLock()
                    TempLinkIndex = Me.NotifyCrossLink(Address - Me.StartAddress)
                    If TempLinkIndex <> -1 Then
                        For Each Call_List As MemoryDataSink.CallbackMemoryUpdate In Me.NotifyLinkList(TempLinkIndex)
                            Call_List(Address, Me.MemoryValues(Address - Me.StartAddress), 0)
                        Next
                    End If
                    Me.BlockLock.ExitReadLock()
                    IsMemoryAlreadyKnown = True
                End If
            End If
        End Function
        ''' <summary>
        ''' Unlike IsMemoryAlreadyKnown, this calls no sinks. ReturnData is left untouched when the
        ''' result is False.
        ''' </summary>
        Public Function GetKnownMemory(ByVal Address As Integer, ByRef ReturnData As Byte) As Boolean
            GetKnownMemory = False
            If (Not Me.Volatile) And IsInBlock(Address) Then
                If Me.MemoryValid(Address - Me.StartAddress) Then
                    ReturnData = Me.MemoryValues(Address - Me.StartAddress)
                    GetKnownMemory = True
                End If
            End If
        End Function
        ''' <summary>
        ''' Returns 0 when the address is outside the block. In a non-volatile block it returns -1
        ''' when the value equals the last one written. Otherwise it returns the incremented
        ''' counter. Example: last written 5, counter 3: writing 5 gives -1, and writing 7 gives 4
        ''' and records 7.
        ''' </summary>
        Public Function UpdateWriteSync(ByVal Address As Integer, ByVal DataUpdate As Byte) As Integer
            Dim WriteSync As Boolean
            UpdateWriteSync = 0
            If IsInBlock(Address) Then
                WriteSync = True
                Me.BlockLock.EnterWriteLock()
                If Me.MemoryLVWrittenValid(Address - Me.StartAddress) And (Not Me.Volatile) Then
                    If Me.MemoryLastValueWritten(Address - Me.StartAddress) = DataUpdate Then
                        WriteSync = False
                    End If
                End If
                If WriteSync Then
                    Me.MemoryWriteSync(Address - Me.StartAddress) += 1
                    UpdateWriteSync = Me.MemoryWriteSync(Address - Me.StartAddress)
                    Me.MemoryLastValueWritten(Address - Me.StartAddress) = DataUpdate
                    Me.MemoryLVWrittenValid(Address - Me.StartAddress) = True
                Else
                    UpdateWriteSync = -1
                End If
                Me.BlockLock.ExitWriteLock()
            End If
        End Function
        ''' <summary>
        ''' Returns 0 for addresses outside the block, which is the same as the starting counter
        ''' value.
        ''' </summary>
        Public Function GetWriteSync(ByVal Address As Integer) As Integer
            GetWriteSync = 0
            If IsInBlock(Address) Then
                Me.BlockLock.EnterReadLock()
                GetWriteSync = Me.MemoryWriteSync(Address - Me.StartAddress)
                Me.BlockLock.ExitReadLock()
            End If
        End Function
        ''' <summary>
        ''' Each in-range byte is flagged individually, and every flag clears the done marker so the
        ''' next scan runs.
        ''' </summary>
        Public Sub AddBkgdlRequest(ByVal BkgdlStart As Integer, ByVal BkgdlLength As Integer)
            If Not Me.Volatile Then
                For idx As Integer = 0 To BkgdlLength - 1
                    If IsInBlock(idx + BkgdlStart) Then
                        Me.BlockLock.EnterWriteLock()
                        Dim tempIDX As Integer = idx + BkgdlStart - StartAddress
                        Me.MemoryBkgdl(tempIDX) = True
                        Me.MemoryBkgdlDone = False
                        Me.BlockLock.ExitWriteLock()
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Finds the lowest-indexed run of consecutive flagged bytes, up to nMaxBytes long, returns
        ''' its length and sets BkgdlStart to its first address. Flags are not cleared here, so
        ''' repeated calls return the same run until data arrives. Example: flags at indices 3, 4, 5
        ''' and 9 with StartAddress 100 give 103 and 3 when nMaxBytes is 10, and 103 and 2 when
        ''' nMaxBytes is 2. BkgdlStart is unchanged when the result is 0.
        ''' </summary>
        Public Function CheckBkgdlRequest(ByRef BkgdlStart As Integer, ByVal nMaxBytes As Integer) As Integer
            Dim idx As Integer
            Dim [Continue] As Boolean
            CheckBkgdlRequest = 0
            [Continue] = True
            ' Once the done flag is set, scanning is skipped until AddBkgdlRequest clears it. The
            ' scan holds the block lock, so a request added meanwhile is not marked done.
            Me.BlockLock.EnterWriteLock()
            If Not Me.MemoryBkgdlDone Then
                For idx = 0 To Me.BlockLength - 1
                    If [Continue] Then
                        If Me.MemoryBkgdl(idx) Then
                            If CheckBkgdlRequest = 0 Then BkgdlStart = idx + Me.StartAddress
                            CheckBkgdlRequest += 1
                            If CheckBkgdlRequest >= nMaxBytes Then
                                [Continue] = False
                            End If
                        Else
                            If CheckBkgdlRequest > 0 Then
                                [Continue] = False
                            End If
                        End If
                    End If
                Next
                ' Done is recorded only when no byte in the block is flagged.
                If CheckBkgdlRequest = 0 Then Me.MemoryBkgdlDone = True
            End If
            Me.BlockLock.ExitWriteLock()
        End Function
        Public Function IsBkgdlDone() As Boolean
            Return Me.MemoryBkgdlDone
        End Function
        Public Function IsBlockVolatile() As Boolean
            Return Me.Volatile
        End Function
        'RemoveAllNotifications: Take the callback out of every notification list; the indices stay as they are.
        Public Sub RemoveAllNotifications(ByVal Callback As MemoryDataSink.CallbackMemoryUpdate)
            Me.BlockLock.EnterWriteLock()
            For Each NotifyList In Me.NotifyLinkList
                ' Delegate equality compares target and method, so a separately built AddressOf on
                ' the same sink matches the stored callbacks.
                NotifyList.RemoveAll(Function(Item) Item.Equals(Callback))
            Next
            Me.BlockLock.ExitWriteLock()
        End Sub
    End Class
    Public Class CommsCommand
        Public Address As Integer
        Public DataValue As Byte
        Public ReadCommand As Boolean
    End Class


    ''' <summary>
    ''' Every page is offered every address. Where pages overlap, the value-returning methods take
    ''' their result from the last matching page.
    ''' </summary>
    Private MemoryPages As New List(Of MemoryBlock)
    Private PageLock As New ReaderWriterLockSlim

    ''' <summary>
    ''' Sequenced commands. The head is peeked, not removed, by GetNextCommand and is dequeued only
    ''' when MemoryReadEvent sees data for its address.
    ''' </summary>
    Private PriorityCommand As New Queue(Of MemoryCommand)
    Private CommandLock As New ReaderWriterLockSlim
    Private LastCommandPriority As Boolean
    Private CommandRetrieved As Boolean = False

    Private AdHocReadCommQ As New CommandQueue
    Private AdHocWriteCommQ As New CommandQueue
    Private bQueueTidyThreadRunning As Boolean = False
    ''' <summary>
    ''' Despite its name, the tidy loop runs while this is True, and KillQueueTidyThread sets it to
    ''' False.
    ''' </summary>
    Private bStopQueueTidy As Boolean = True

    Private StatusUpdateCtrl As Form1 = Nothing

    ''' <summary>
    ''' While False, GetNextCommand skips the ad hoc write queue entirely.
    ''' </summary>
    Private bWriteQueueEnabled As Boolean = True
    ''' <summary>
    ''' Entry point for data arriving from the device. It computes a hint from the command queues,
    ''' retires the matching priority command, and then pushes the value to every page.
    ''' </summary>
    Public Sub MemoryReadEvent(ByVal Address As Integer, ByVal DataValue As Byte)
        Dim WriteHint As Integer
        Dim TempWriteHint As Integer = 0
        'determine write hint
        WriteHint = Me.AdHocReadCommQ.SpecialMemoryUpdate(Address, DataValue)
        TempWriteHint = Me.AdHocWriteCommQ.SpecialMemoryUpdate(Address, DataValue)
        ' Both queues are always updated, but a nonzero hint from the read queue wins over the
        ' write queue's hint.
        If WriteHint = 0 Then WriteHint = TempWriteHint
        Me.CommandLock.EnterWriteLock()
        If Me.PriorityCommand.Count <> 0 Then
            ' Only the head is checked, so data for any other address leaves the priority queue
            ' unchanged.
            If Me.PriorityCommand.Peek.Address = Address Then Me.PriorityCommand.Dequeue()
        End If
        Me.CommandLock.ExitWriteLock()
        ' Pages are updated under GlobalLock and then PageLock, so sink callbacks run with both
        ' locks held.
        GlobalLock.EnterWriteLock()
        Me.PageLock.EnterReadLock()
        For Each Page As MemoryBlock In Me.MemoryPages
            Page.UpdatedData(Address, DataValue, WriteHint)
        Next
        Me.PageLock.ExitReadLock()
        GlobalLock.ExitWriteLock()
    End Sub
    Public Sub AddMemoryPage(ByVal iStartAddress As Integer, ByVal iBlockLength As Integer, ByVal Volatility As Boolean, ByVal Writability As Boolean)
        Me.PageLock.EnterWriteLock()
        Me.MemoryPages.Add(New MemoryBlock(iStartAddress, iBlockLength, Volatility, Writability))
        Me.PageLock.ExitWriteLock()
    End Sub
    Public Sub ResetMemoryData()
    End Sub
    ''' <summary>
    ''' Each page ignores the addresses it does not contain. Pages added later do not receive this
    ''' registration.
    ''' </summary>
    Public Sub RegisterMemoryLocation(ByVal Address As Integer, ByVal BlockLength As Integer, ByRef NotifyObject As MemoryDataSink)
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In MemoryPages
            MemoryPage.AddNotification(Address, BlockLength, NotifyObject)
        Next
        Me.PageLock.ExitReadLock()
    End Sub
    ''' <summary>
    ''' Builds a delegate for the same sink method so that RemoveAllNotifications can match it in
    ''' every page.
    ''' </summary>
    Public Sub Deregister(ByRef NotifyObject As MemoryDataSink)
        Dim Callback As MemoryDataSink.CallbackMemoryUpdate = AddressOf NotifyObject.MemoryUpdate
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            MemoryPage.RemoveAllNotifications(Callback)
        Next
        Me.PageLock.ExitReadLock()
    End Sub
    ''' <summary>
    ''' Unlike WriteMemoryAdHoc, this applies no duplicate suppression and no write-sync counting.
    ''' </summary>
    Public Sub WriteMemorySequenced(ByVal Address As Integer, ByVal WriteValue As Byte)
        Dim tempCommand As New MemoryCommand(Address, WriteValue, False, 0)
        Me.CommandLock.EnterWriteLock()
        Me.PriorityCommand.Enqueue(tempCommand)
        Me.CommandLock.ExitWriteLock()
    End Sub
    Public Sub ReadMemorySequenced(ByVal Address As Integer)
        Dim tempCommand As New MemoryCommand(Address, 0, True, 0)
        Me.CommandLock.EnterWriteLock()
        Me.PriorityCommand.Enqueue(tempCommand)
        Me.CommandLock.ExitWriteLock()
    End Sub
    ''' <summary>
    ''' Returns the last nonzero page result. A result of -1 means the write duplicates the last
    ''' value and is dropped. A result of 0 means no page holds the address, and the command is
    ''' still queued with sync 0.
    ''' </summary>
    Public Function WriteMemoryAdHoc(ByVal Address As Integer, ByVal WriteValue As Byte) As Integer
        Dim Result As Integer
        WriteMemoryAdHoc = 0
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            Result = MemoryPage.UpdateWriteSync(Address, WriteValue)
            If Result <> 0 Then WriteMemoryAdHoc = Result
        Next
        Me.PageLock.ExitReadLock()
        If WriteMemoryAdHoc <> -1 Then
            Dim tempCommand As New MemoryCommand(Address, WriteValue, False, WriteMemoryAdHoc)
            Me.AdHocWriteCommQ.AddNewCommand(tempCommand)
        End If
    End Function
    Public Function GetMemoryWriteSync(ByVal Address As Integer) As Integer
        Dim Result As Integer
        GetMemoryWriteSync = 0
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            Result = MemoryPage.GetWriteSync(Address)
            If Result <> 0 Then GetMemoryWriteSync = Result
        Next
        Me.PageLock.ExitReadLock()
    End Function
    ''' <summary>
    ''' Or evaluates every page, so a byte held in several pages is replayed from each. With
    ''' bForceRead the cache is bypassed and a read is always queued.
    ''' </summary>
    Public Sub ReadMemoryAdHoc(ByVal Address As Integer, Optional ByVal bForceRead As Boolean = False)
        Dim bMemAlreadyKnown As Boolean = False
        If Not bForceRead Then
            Me.PageLock.EnterReadLock()
            For Each MemoryPage As MemoryBlock In Me.MemoryPages
                bMemAlreadyKnown = bMemAlreadyKnown Or MemoryPage.IsMemoryAlreadyKnown(Address)
            Next
            Me.PageLock.ExitReadLock()
        End If
        If Not bMemAlreadyKnown Then
            Dim tempCommand As New MemoryCommand(Address, 0, True, 0)
            Me.AdHocReadCommQ.AddNewCommand(tempCommand)
        End If
    End Sub
    Public Sub AddBkgdlAddress(ByVal BkgdlAddress As Integer, ByVal BkgdlLength As Integer)
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            MemoryPage.AddBkgdlRequest(BkgdlAddress, BkgdlLength)
        Next
        Me.PageLock.ExitReadLock()
    End Sub
    ''' <summary>
    ''' Only the first page that reports a run contributes. One read command per address is
    ''' appended, and NextCommand is not cleared first.
    ''' </summary>
    Public Sub CheckBkgdlRequest(ByRef NextCommand As List(Of MemoryCommand), ByVal nMaxBytes As Integer)
        Dim nLength As Integer = 0
        Dim nStart As Integer = 0
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            If nLength = 0 Then nLength = MemoryPage.CheckBkgdlRequest(nStart, nMaxBytes)
        Next
        Me.PageLock.ExitReadLock()
        If nLength > 0 Then
            For idx As Integer = 1 To nLength
                NextCommand.Add(New MemoryCommand(nStart + idx - 1, 0, True, 0))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True when there are no pages, and stops asking pages once one returns False.
    ''' </summary>
    Public Function IsBkgdlDone() As Boolean
        IsBkgdlDone = True
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            If IsBkgdlDone Then IsBkgdlDone = MemoryPage.IsBkgdlDone()
        Next
        Me.PageLock.ExitReadLock()
    End Function
    Public Sub EnableWriteQueue()
        Me.bWriteQueueEnabled = True
    End Sub
    Public Sub DisableWriteQueue()
        Me.bWriteQueueEnabled = False
    End Sub
    Public Function IsWriteQueueEnabled() As Boolean
        IsWriteQueueEnabled = Me.bWriteQueueEnabled
    End Function
    ''' <summary>
    ''' ReturnQueue is expected to be empty on entry, because reads are consulted only when it is
    ''' still empty after writes. A pending priority command is returned again on every call until
    ''' its data arrives.
    ''' </summary>
    Public Sub GetNextCommand(ByRef ReturnQueue As List(Of MemoryCommand), Optional ByVal ReadAhead As Integer = 1, Optional ByVal WriteAhead As Integer = 1)
        Me.CommandLock.EnterWriteLock()
        If Me.PriorityCommand.Count() = 0 Then
            If Me.bWriteQueueEnabled Then
                Me.AdHocWriteCommQ.GetNextCommand(ReturnQueue, WriteAhead)
            End If

            If ReturnQueue.Count = 0 Then
                Me.AdHocReadCommQ.GetNextCommand(ReturnQueue, ReadAhead)
            End If
        Else
            ReturnQueue.Add(Me.PriorityCommand.Peek())
        End If
        Me.CommandLock.ExitWriteLock()
    End Sub
    ''' <summary>
    ''' The flags are set before the thread starts, so a repeated call while the thread is running
    ''' does nothing.
    ''' </summary>
    Public Sub LaunchQueueTidyThread()
        If Not Me.bQueueTidyThreadRunning Then
            Me.bStopQueueTidy = True
            Me.bQueueTidyThreadRunning = True
            Dim LaunchThread As New Thread(AddressOf Me.KeepCommandQueuesTidy)
            LaunchThread.Start()
        End If
    End Sub
    Public Sub KillQueueTidyThread()
        If Me.bQueueTidyThreadRunning Then Me.bStopQueueTidy = False
    End Sub
    ''' <summary>
    ''' The flags are read and written without a lock, and a stop request takes effect on the next
    ''' 50 ms cycle.
    ''' </summary>
    Private Sub KeepCommandQueuesTidy()
        While (Me.bStopQueueTidy)
            Me.AdHocReadCommQ.ProcessQueues()
            Me.AdHocWriteCommQ.ProcessQueues()
            ' Status is pushed only after SetStatusUpdateCtrl has supplied a form.
            If Not IsNothing(Me.StatusUpdateCtrl) Then Me.StatusUpdateCtrl.RemoteUpdateCommQStatus(Me.AdHocWriteCommQ.EstimateQueueLength(), Me.AdHocReadCommQ.EstimateQueueLength())
            Sleep(50)
        End While
        Me.bQueueTidyThreadRunning = False
    End Sub
    Public Sub SetStatusUpdateCtrl(ByRef statusUpdateForm As Form1)
        Me.StatusUpdateCtrl = statusUpdateForm
    End Sub
    Public Function GetKnownMemory(ByVal Address As Integer, ByRef ReturnData As Byte) As Boolean
        GetKnownMemory = False

        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            ' Or evaluates every page, so when several pages know the byte, ReturnData holds the
            ' last one's value.
            GetKnownMemory = GetKnownMemory Or MemoryPage.GetKnownMemory(Address, ReturnData)
        Next
        Me.PageLock.ExitReadLock()
    End Function
    Public Function IsMemoryAddressVolatile(ByVal Address As Integer) As Boolean
        IsMemoryAddressVolatile = False
        Me.PageLock.EnterReadLock()
        For Each MemoryPage As MemoryBlock In Me.MemoryPages
            ' The last page containing the address decides. The result is False when no page
            ' contains it.
            If MemoryPage.IsInBlock(Address) Then IsMemoryAddressVolatile = MemoryPage.IsBlockVolatile()
        Next
        Me.PageLock.ExitReadLock()
    End Function
End Class
