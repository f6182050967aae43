'This class consists of a collection of serial transactions. A class is used so the list of transactions is treated as a whole.

Public Class TransactionList
    ''' <summary>
    ''' The head of the queue is the command awaiting a reply. Replies are also checked against
    ''' LastTransaction, so the two are matched together in NewDataToCheck.
    ''' </summary>
    Public CommsList As Queue(Of SerialTransaction) = New Queue(Of SerialTransaction)     'The list of transactions to be automatically transmitted
    Private LastTransaction As SerialTransaction        'Stores either the last completed command or the initial command
    Private bTransmitData As Boolean = False            'Flag to indicate if new data must be transmitted
    Private bReloadCommand As Boolean = False           'Flage to indicate if the home screens should be refreshed
    Private NumTransmits As Integer = 0                 'The number of times data has been transmitted


    'Called when automated comms is enabled - Note: named FullReset because ResetTransactions() gets called first, only want this called when a new screen is selected
    Public Sub FullResetTransactions(ByRef InitialTransaction As SerialTransaction)
        ' Unlike ResetTransactions, this replaces LastTransaction and clears the transmit count,
        ' so the retry limit starts fresh for the new screen.
        CommsList.Clear()
        LastTransaction = InitialTransaction
        bTransmitData = False
        bReloadCommand = True
        NumTransmits = 0
    End Sub

    'Reset flags - Called when automated comms is disabled
    Public Sub ResetTransactions()
        CommsList.Clear()
        bTransmitData = False
        bReloadCommand = True
    End Sub


    'Add a new transaction
    Public Sub AddTransaction(ByRef NewTransaction As SerialTransaction)
        ' The transmit count restarts at zero on every add, even while earlier commands are still
        ' queued, and any add blocks a home screen reload until the queue drains.
        CommsList.Enqueue(NewTransaction)
        bReloadCommand = False
        bTransmitData = True
        NumTransmits = 0
    End Sub


    ''' <summary>
    ''' Consume1 consumes the reply to LastTransaction; Consume2 consumes the reply to the command
    ''' at the head of the queue.
    ''' </summary>
    Private Enum SyncAction
        ActionDoNothing = 0
        ActionConsume1 = 1
        ActionConsume2 = 2
        ActionRetryCommand = 3
        ActionRecoverLink = 4
        ActionResendPin = 5
    End Enum

    'Check to see if it is appropriate to consume the data in the buffer based on the return codes from checksync. Returns a control code to the parent function.
    Public Function NewDataToCheck(ByRef ReceivedData() As Byte, ByRef NumBytes As Integer, ByVal ReceiveTimeout As Integer) As Integer
        Dim bSyncErrorFinished As Boolean = False               'Flag to track whether the error handling is complete
        Dim Response As Integer = 0                             'The return code to the parent function
        Dim TmpNumBytes As Integer = NumBytes                   'The number of bytes in the receive buffer

        'Loop until sync is found
        Do While Not bSyncErrorFinished


            'Get the result from the last transaction
            Dim MostRecentResult As SerialTransaction.CheckSyncResult = LastTransaction.CheckSync(ReceivedData, NumBytes, ReceiveTimeout)
            Dim NextResult As SerialTransaction.CheckSyncResult
            Dim SyncRules As Integer

            'Get the result from the next transaction (or set a default value if the list is empty)
            If (CommsList.Count = 0) Then
                ' With an empty queue the head counts as incomplete and rule set 1 applies, so
                ' only a reply to LastTransaction (or a pin error) can act.
                NextResult = SerialTransaction.CheckSyncResult.SyncIncomplete
                SyncRules = 1
            Else
                NextResult = CommsList.Peek.CheckSync(ReceivedData, NumBytes, ReceiveTimeout)
                SyncRules = CommsList.Peek.GetSyncRules
            End If

            Select Case GetSyncResponse(MostRecentResult, NextResult, SyncRules)
                Case SyncAction.ActionConsume1
                    NumBytes = LastTransaction.ConsumeData(ReceivedData, NumBytes)
                    Response = 5

                Case SyncAction.ActionConsume2
                    NumBytes = CommsList.Peek.ConsumeData(ReceivedData, NumBytes)
                    Response = 1

                    'Reset the number of transmits
                    NumTransmits = 0

                    'Test whether this was a 'one shot' transaction. If so, discard it. Else, update LastTransaction
                    If CommsList.Peek.IsOneShot = True Then
                        CommsList.Dequeue()
                    Else
                        ' One-shot commands are dropped without replacing LastTransaction, so
                        ' GetCurrentState and later sync checks still follow the last persistent
                        ' command.
                        LastTransaction = CommsList.Dequeue
                    End If

                    ' Draining the queue is the only point here that allows the home screen to
                    ' reload.
                    If CommsList.Count = 0 Then
                        bTransmitData = False
                        bReloadCommand = True
                    Else
                        bTransmitData = True
                    End If

                Case SyncAction.ActionRetryCommand
                    If CommsList.Count = 0 Then bTransmitData = True

                Case SyncAction.ActionDoNothing
                    Response = 6

                Case SyncAction.ActionRecoverLink
                    Response = 2

                Case SyncAction.ActionResendPin
                    Response = 4

            End Select

            'Test if NumTransmits has exceeded its limit (except if sync was successful, because in this case we want to try again - sucess must pass)
            If Response <> 1 And NumTransmits >= 6 Then
                ' GetDataToTransmit stops sending after 5 attempts and then adds one per elapsed
                ' timeout. So after five sends and one more timeout without sync, the count
                ' reaches 6 and the link is recovered.
                Response = 2
            End If


            ' Repeats only while replies to LastTransaction keep consuming bytes. For example, 30
            ' bytes down to 20 loops again, but 20 left at 20 stops, so a reply that consumes
            ' nothing cannot loop forever.
            If Response = 5 And NumBytes > 0 And NumBytes <> TmpNumBytes Then
                'Loop required - Continue looping if data was consumed and data is present in the buffer
                bSyncErrorFinished = False
                TmpNumBytes = NumBytes
            Else
                bSyncErrorFinished = True
            End If
        Loop

        NewDataToCheck = Response
    End Function

    'Returns a sync response from the 'state machine' - From the two checksync results, return what action should be taken
    Private Function GetSyncResponse(ByVal ResultA As SerialTransaction.CheckSyncResult, ByVal ResultB As SerialTransaction.CheckSyncResult, ByVal SyncRules As Integer) As SyncAction
        GetSyncResponse = SyncAction.ActionDoNothing

        '*************************************************************
        'Section 1: Handle special cases - PinError 'match' all cases

        If ResultA = SerialTransaction.CheckSyncResult.SyncPinError Or ResultB = SerialTransaction.CheckSyncResult.SyncPinError Then
            GetSyncResponse = SyncAction.ActionResendPin
            Exit Function
        End If

        '**************************************************************
        'Section 2: Handle sync logic - there are two options
        'Rule set 1 - single transaction - the last transaction must be successful in order to proceed
        'Rule set 2 - automated transaction - if either are successful then proceed

        Select Case SyncRules

            ' Rule set 1: a successful head reply always wins. A successful last-transaction reply
            ' is consumed only if the head has not succeeded, and both in error means recover the
            ' link.
            Case 1
                If ResultA = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncSuccess Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncError Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionRecoverLink
                    End If
                End If

            ' Rule set 2: a successful last-transaction reply is always consumed first. The head
            ' is consumed only when the last transaction reports an error.
            Case 2
                If ResultA = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncSuccess Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncError Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionRecoverLink
                    End If
                End If

            ' Rule set 3 matches set 1, except that last transaction success with the head
            ' incomplete waits instead of consuming.
            Case 3
                If ResultA = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncSuccess Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionConsume1
                    End If

                ElseIf ResultA = SerialTransaction.CheckSyncResult.SyncError Then
                    If ResultB = SerialTransaction.CheckSyncResult.SyncIncomplete Then
                        GetSyncResponse = SyncAction.ActionDoNothing
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncSuccess Then
                        GetSyncResponse = SyncAction.ActionConsume2
                    ElseIf ResultB = SerialTransaction.CheckSyncResult.SyncError Then
                        GetSyncResponse = SyncAction.ActionRecoverLink
                    End If
                End If
        End Select
    End Function

    'A function to return the data that should be transmitted - to be called when NewDataToCheck() returns no action
    Public Sub GetDataToTransmit(ByRef TransmitData() As Byte, ByVal TimeSinceLastTx As Integer)
        If CommsList.Count <> 0 Then

            ' After five sends, each further timeout only raises the count, which drives the retry
            ' limit check in NewDataToCheck.
            If NumTransmits < 5 Then
                If bTransmitData = True Or TimeSinceLastTx > CommsList.Peek.GetDefaultTimeout Then
                    CommsList.Peek.GetDataToTransmit(TransmitData)

                    'Set the flag so the value isn't repeatedly sent every time the transmit buffer is empty (it can only be sent once)
                    bTransmitData = False
                    NumTransmits += 1
                End If

                'NumTransmits>=5. Add transaction failed - just wait
            ElseIf TimeSinceLastTx > CommsList.Peek.GetDefaultTimeout Then
                NumTransmits += 1
            End If
        End If
    End Sub

    'A function to determine whether the home screen is ready to be reloaded
    Public Function ReadyToReload() As Boolean
        ' True after either reset or once the queue drains; false after any AddTransaction.
        ReadyToReload = bReloadCommand
    End Function


    'Returns the current state of the ECU
    Public Function GetCurrentState() As Integer
        Return LastTransaction.GetSuccessState
    End Function

    'Returns the expected state of the ECU - once the end of the current queue is reached
    Public Function GetNextState() As Integer
        If CommsList.Count = 0 Then
            Return LastTransaction.GetSuccessState
        Else
            'Return the state that the last command in the queue was trying to get it to.
            Return CommsList.Last.GetSuccessState
        End If
    End Function

    'Checks whether the subsequent transaction is compatible with the current state of buffer
    Public Function CheckSyncCompatibility(ByRef NextTransaction As SerialTransaction) As Boolean
        If CommsList.Count = 0 Then
            Return LastTransaction.CheckSyncCompatibility(NextTransaction)
        Else
            ' A new command will follow the tail of the queue, or LastTransaction when the queue
            ' is empty, so compatibility is checked against that one.
            Return CommsList.Last.CheckSyncCompatibility(NextTransaction)
        End If
    End Function
End Class
