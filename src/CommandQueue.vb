''' <summary>
''' Collects memory read and write commands from any thread and hands them to a serial worker in
''' batches. AddNewCommand puts commands on AppendQueue; ProcessQueues moves them to DemandQueue,
''' sorts them and merges them into MainQueue by address. GetNextCommand takes the next command plus
''' nearby followers and keeps copies in HoldingQueue, which it sends back to AppendQueue on its
''' next call unless SpecialMemoryUpdate has removed them. A write whose WriteSync no longer equals
''' ECUHardware.Memory.GetMemoryWriteSync for its address is dropped when merged beside existing
''' entries or when handed out. Each list has its own lock, and bSerialCommsWaiting lets
''' GetNextCommand cut a running merge short.
''' </summary>
Public Class CommandQueue
    Private MainQueue As List(Of MemoryCommand)
    ''' <summary>
    ''' Staging list touched only by ProcessQueues; commands left over when a merge is cut short
    ''' wait here for the next call.
    ''' </summary>
    Private DemandQueue As List(Of MemoryCommand)
    Private AppendQueue As Queue(Of MemoryCommand)
    Private HoldingQueue As Queue(Of MemoryCommand)
    Private CommandsWaiting As Integer
    ''' <summary>
    ''' Set for the whole of GetNextCommand and polled by the merge loop in ProcessQueues, which
    ''' then stops so that MainQLock is freed.
    ''' </summary>
    Private bSerialCommsWaiting As Boolean

    Private MainQLock As Threading.ReaderWriterLockSlim
    Private DemandQLock As Threading.ReaderWriterLockSlim
    Private AppendQLock As Threading.ReaderWriterLockSlim
    Private HoldingQLock As Threading.ReaderWriterLockSlim

    Public Sub New()
        MainQueue = New List(Of MemoryCommand)
        DemandQueue = New List(Of MemoryCommand)
        AppendQueue = New Queue(Of MemoryCommand)
        HoldingQueue = New Queue(Of MemoryCommand)
        CommandsWaiting = 0
        bSerialCommsWaiting = False
        'Create locks...
        MainQLock = New Threading.ReaderWriterLockSlim()
        DemandQLock = New Threading.ReaderWriterLockSlim()
        AppendQLock = New Threading.ReaderWriterLockSlim()
        HoldingQLock = New Threading.ReaderWriterLockSlim()
    End Sub

    Public Sub AddNewCommand(ByRef NewCommand As MemoryCommand)
        AppendQLock.EnterWriteLock()
        AppendQueue.Enqueue(NewCommand)
        AppendQLock.ExitWriteLock()
    End Sub

    ''' <summary>
    ''' Takes the first usable command, then any following MainQueue commands whose addresses lie
    ''' strictly between its address and that address plus ReadAhead, stopping at the first one
    ''' outside. For example, from 1000 with ReadAhead 4, addresses 1001 to 1003 are taken and 1004
    ''' ends the batch. The window is measured from ReturnQueue.First(), so the caller should pass
    ''' an empty list.
    ''' </summary>
    Public Sub GetNextCommand(ByRef ReturnQueue As List(Of MemoryCommand), ByVal ReadAhead As Integer)
        Dim bRecordItemFirst As Boolean
        'If the holding queue contains item, they get appended back to the list
        bSerialCommsWaiting = True
        ' Commands handed out last time go back to AppendQueue, so any that SpecialMemoryUpdate
        ' has not cleared since then are merged and sent again.
        HoldingQLock.EnterWriteLock()
        If (HoldingQueue.Count() <> 0) Then
            AppendQLock.EnterWriteLock()
            Do While (HoldingQueue.Count <> 0)
                AppendQueue.Enqueue(HoldingQueue.Dequeue())
            Loop
            AppendQLock.ExitWriteLock()
        End If

        MainQLock.EnterWriteLock()
        bRecordItemFirst = False
        ' Stale writes at the front are discarded until a read or current write is found; if the
        ' list empties first, ReturnQueue is left unchanged.
        Do While bRecordItemFirst = False
            If (MainQueue.Count <> 0) Then
                If ((MainQueue.ElementAt(0).ReadCommand)) Then
                    ReturnQueue.Add(MainQueue.First())
                    HoldingQueue.Enqueue(MainQueue.First())
                    MainQueue.RemoveAt(0)
                    bRecordItemFirst = True
                ElseIf (MainQueue.ElementAt(0).WriteSync = ECUHardware.Memory.GetMemoryWriteSync(MainQueue.ElementAt(0).Address)) Then
                    ReturnQueue.Add(MainQueue.First())
                    HoldingQueue.Enqueue(MainQueue.First())
                    MainQueue.RemoveAt(0)
                    bRecordItemFirst = True
                Else
                    MainQueue.RemoveAt(0)
                End If
            Else
                bRecordItemFirst = True
            End If
        Loop

        'Now put all items coming in on read-ahead into the queue
        If (MainQueue.Count <> 0) Then
            Dim FirstRecord As Integer
            FirstRecord = ReturnQueue.First().Address
            bRecordItemFirst = False
            Do While (bRecordItemFirst = False)
                If (MainQueue.Count <> 0) Then
                    If (((MainQueue.First().Address > FirstRecord) And (MainQueue.First().Address < (FirstRecord + ReadAhead)))) Then
                        'Record is within appropriate bounds
                        If (MainQueue.ElementAt(0).ReadCommand) Then
                            ReturnQueue.Add(MainQueue.First())
                            HoldingQueue.Enqueue(MainQueue.First())
                            MainQueue.RemoveAt(0)
                        ElseIf (MainQueue.ElementAt(0).WriteSync = ECUHardware.Memory.GetMemoryWriteSync(MainQueue.ElementAt(0).Address)) Then
                            ReturnQueue.Add(MainQueue.First())
                            HoldingQueue.Enqueue(MainQueue.First())
                            MainQueue.RemoveAt(0)
                        Else
                            MainQueue.RemoveAt(0)
                        End If
                    Else
                        bRecordItemFirst = True
                    End If
                Else
                    bRecordItemFirst = True
                End If
            Loop
        End If
        bSerialCommsWaiting = False
        MainQLock.ExitWriteLock()
        HoldingQLock.ExitWriteLock()

    End Sub

    ''' <summary>
    ''' Addresses are treated as circular: when current exceeds next, the order has wrapped, and the
    ''' demand address fits if it is above current or below next. With 100 and 20, addresses 150 and
    ''' 10 fit but 50 does not; with 20 and 100, 50 fits but 20 and 100 do not.
    ''' </summary>
    Private Function InsertRecordTest(ByVal CurrMainQ As Integer, ByVal NextMainQ As Integer, ByVal CurrDemandQ As Integer) As Boolean
        'Checks to see if a demand queue record lays between two mainqueue records...
        Dim bRes As Boolean
        bRes = False
        If (CurrMainQ > NextMainQ) Then
            If ((CurrDemandQ > CurrMainQ) Or (CurrDemandQ < NextMainQ)) Then
                bRes = True
            End If
        Else
            If ((CurrDemandQ > CurrMainQ) And (CurrDemandQ < NextMainQ)) Then
                bRes = True
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' DemandQLock is held throughout so that sorting and merging see a stable list. AppendQLock is
    ''' released right after the transfer so that producers are not kept waiting.
    ''' </summary>
    Public Sub ProcessQueues()
        'Note: Never call this twice concurrently.
        AppendQLock.EnterWriteLock()
        DemandQLock.EnterWriteLock()
        If (AppendQueue.Count() <> 0) Then
            DemandQueue.AddRange(AppendQueue)
            AppendQueue.Clear()
        End If
        AppendQLock.ExitWriteLock()
        DemandQueue.Sort()
        MainQLock.EnterWriteLock()
        If (MainQueue.Count <> 0) Or (DemandQueue.Count() <> 0) Then
            ' An empty MainQueue is seeded with the first demand command without the WriteSync
            ' check, which GetNextCommand applies later.
            If (MainQueue.Count = 0) Then
                'Transfer from demand to main queue...
                MainQueue.Add(DemandQueue.ElementAt(0))
                DemandQueue.RemoveAt(0)
            End If
            If (DemandQueue.Count <> 0) Then
                Dim bInsertAllDemand As Boolean
                Dim DemandIndex, MainIndex, LastQAddress As Integer

                Dim State As Byte
                State = 1
                bInsertAllDemand = False
                LastQAddress = MainQueue.First().Address
                MainIndex = 0
                DemandIndex = 0

                Do Until (bInsertAllDemand = True)
                    Select Case State
                        Case 1 'Locate Adress On Main Queue
                            ' State 1 starts at the first demand command at or above the front of
                            ' MainQueue, or at index 0 if there is none. For example, a front of
                            ' 500 with demand 100, 600, 700 starts at 600.
                            If (DemandQueue.ElementAt(DemandIndex).Address >= LastQAddress) Then
                                State = 2
                            ElseIf ((DemandQueue.Count - 1) <= DemandIndex) Then
                                State = 2
                                DemandIndex = 0
                            Else
                                DemandIndex = DemandIndex + 1
                            End If
                        Case 2 'Append or insert test record
                            ' InsertMainFromDemand either consumes the command or returns True to
                            ' step MainIndex on. When DemandIndex passes the end it wraps to 0, so
                            ' lower addresses land after the wrap point.
                            If (InsertMainFromDemand(MainIndex, DemandIndex)) Then
                                MainIndex = MainIndex + 1
                            End If
                            If (DemandQueue.Count <= DemandIndex) Then
                                DemandIndex = 0
                                If (DemandQueue.Count = 0) Then
                                    bInsertAllDemand = True
                                End If
                            End If
                        Case Else
                            bInsertAllDemand = True
                    End Select
                    If (bSerialCommsWaiting) Then
                        bInsertAllDemand = True
                    End If
                Loop
            End If
            CommandsWaiting = DemandQueue.Count() + MainQueue.Count()
        Else
            CommandsWaiting = 0
        End If
        MainQLock.ExitWriteLock()
        DemandQLock.ExitWriteLock()

    End Sub

    ''' <summary>
    ''' Places one demand command relative to MainQueue(nMainIndex), returning True when the caller
    ''' should advance MainIndex.
    ''' </summary>
    Private Function InsertMainFromDemand(ByVal nMainIndex As Integer, ByVal nDemandIndex As Integer) As Boolean
        Dim bRes, bRecordInserted As Boolean
        Dim AddressCurrMain, AddressNextMain, CurrDemandAdd As Integer

        bRes = False

        AddressCurrMain = MainQueue.ElementAt(nMainIndex).Address
        CurrDemandAdd = DemandQueue.ElementAt(nDemandIndex).Address

        ' Same address: the demand command is removed either way, and only a current write
        ' overwrites the main entry's data, sync and read flag. Returning False keeps MainIndex
        ' where it is, so the next command meets the same entry.
        If (AddressCurrMain = CurrDemandAdd) Then
            bRecordInserted = False
            If (DemandQueue.ElementAt(nDemandIndex).ReadCommand = False) Then
                If (DemandQueue.ElementAt(nDemandIndex).WriteSync = ECUHardware.Memory.GetMemoryWriteSync(CurrDemandAdd)) Then
                    MainQueue.ElementAt(nMainIndex).DataValue = DemandQueue.ElementAt(nDemandIndex).DataValue
                    MainQueue.ElementAt(nMainIndex).WriteSync = DemandQueue.ElementAt(nDemandIndex).WriteSync
                    MainQueue.ElementAt(nMainIndex).ReadCommand = DemandQueue.ElementAt(nDemandIndex).ReadCommand
                End If
            End If
            DemandQueue.RemoveAt(nDemandIndex)
        ElseIf ((MainQueue.Count - 1) <= nMainIndex) Then
            'Main is at end of queue...
            If (DemandQueue.ElementAt(nDemandIndex).ReadCommand) Then
                ' At the end of MainQueue, a read or current write is appended and becomes the
                ' current entry; a stale write is only removed.
                MainQueue.Add(DemandQueue.ElementAt(nDemandIndex))
                bRecordInserted = True
            ElseIf (DemandQueue.ElementAt(nDemandIndex).WriteSync = ECUHardware.Memory.GetMemoryWriteSync(CurrDemandAdd)) Then
                MainQueue.Add(DemandQueue.ElementAt(nDemandIndex))
                bRecordInserted = True
            End If
            DemandQueue.RemoveAt(nDemandIndex)
        Else
            AddressNextMain = MainQueue.ElementAt(nMainIndex + 1).Address
            ' If the address does not fit between this entry and the next, returning True moves on
            ' and the command stays for the next pair.
            If (InsertRecordTest(AddressCurrMain, AddressNextMain, CurrDemandAdd)) Then
                bRecordInserted = False
                If (DemandQueue.ElementAt(nDemandIndex).ReadCommand) Then
                    MainQueue.Insert(nMainIndex + 1, DemandQueue.ElementAt(nDemandIndex))
                    bRecordInserted = True
                ElseIf (DemandQueue.ElementAt(nDemandIndex).WriteSync = ECUHardware.Memory.GetMemoryWriteSync(CurrDemandAdd)) Then
                    MainQueue.Insert(nMainIndex + 1, DemandQueue.ElementAt(nDemandIndex))
                    bRecordInserted = True
                End If
                DemandQueue.RemoveAt(nDemandIndex)
            Else
                bRecordInserted = True
            End If
        End If
        Return bRecordInserted

    End Function

    ''' <summary>
    ''' Rotates through HoldingQueue exactly once, keeping the order of whatever stays. At Address,
    ''' reads are removed, writes carrying DataUpdate are removed and their WriteSync returned, and
    ''' other writes stay; a return of 0 means no match. For example, holding read@5, write@5 with
    ''' data 7 and sync 3, and write@9, a call with 5 and 7 returns 3 and leaves only write@9.
    ''' </summary>
    Public Function SpecialMemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte) As Integer
        Dim iWriteSync As Integer
        Dim iHoldQLength As Integer
        Dim iLoop As Integer
        iWriteSync = 0
        HoldingQLock.EnterWriteLock()
        iHoldQLength = HoldingQueue.Count()
        For iLoop = 1 To iHoldQLength
            'Check the address...
            If (HoldingQueue.Peek.Address = Address) Then
                'Address is same - kill the record and update...
                If (HoldingQueue.Peek.ReadCommand = False) Then
                    If (HoldingQueue.Peek.DataValue = DataUpdate) Then
                        iWriteSync = HoldingQueue.Peek.WriteSync
                        HoldingQueue.Dequeue()
                    Else
                        HoldingQueue.Enqueue(HoldingQueue.Dequeue())
                    End If
                Else
                    'Kill this record...
                    HoldingQueue.Dequeue()
                End If
            Else
                HoldingQueue.Enqueue(HoldingQueue.Dequeue())
            End If
        Next
        HoldingQLock.ExitWriteLock()
        Return iWriteSync
    End Function

    ''' <summary>
    ''' No lock is taken, so the sum can mix counts from before and after a concurrent transfer.
    ''' </summary>
    Public Function EstimateQueueLength() As Integer
        Return AppendQueue.Count() + MainQueue.Count() + DemandQueue.Count() + HoldingQueue.Count()
    End Function

End Class
