''' <summary>
''' A protocol that serves memory commands from the memory already known locally instead of a live
''' connection, raising a read event for each command. ProcessData empties the command list on every
''' call, taking background requests only when no foreground command is waiting. The session stays
''' open until EndSession sets a flag that IsSessionComplete reports, and the remaining overrides
''' report no status, no protocol change and no PIN.
''' </summary>
Public Class FileProtocol : Inherits GenericProtocol

    ''' <summary>
    ''' Set only by EndSession, and never cleared afterwards on the same instance.
    ''' </summary>
    Private bUserEndSession As Boolean

    Public Sub New()
        bUserEndSession = False
    End Sub

    Public Overrides Sub InitialiseProtocol(ByRef strOpenReference As String)

        'Turn Off Datalogging
        DataLog.LogTable.DisableTableLogging()

    End Sub

    Public Overrides Sub ProcessData()

        Dim objMemoryCommand As New List(Of MemoryCommand)

        '(1)Check for new Read/Write Command
        '---------------------------------------
        Memory.GetNextCommand(objMemoryCommand, 256, 256)

        ' Background requests are checked only when there are no regular commands in this pass.
        If objMemoryCommand.Count = 0 Then
            Memory.CheckBkgdlRequest(objMemoryCommand, 256)
            ' The Integer count converts to Boolean, so the loop runs while the count is non-zero,
            ' and RemoveAt(0) shrinks the list on each pass so the loop ends.
            While (objMemoryCommand.Count)
                Dim datavalue As Byte = 0
                ' datavalue starts at 0 and holds whatever GetKnownMemory supplies for the
                ' address.
                Memory.GetKnownMemory(objMemoryCommand(0).Address, datavalue)
                Memory.MemoryReadEvent(objMemoryCommand(0).Address, datavalue)
                objMemoryCommand.RemoveAt(0)
            End While
            Exit Sub
        End If

        While (objMemoryCommand.Count)
            If objMemoryCommand(0).ReadCommand Then
                Dim datavalue As Byte = 0
                Memory.GetKnownMemory(objMemoryCommand(0).Address, datavalue)
                Memory.MemoryReadEvent(objMemoryCommand(0).Address, datavalue)
            Else
                ' A write is reported back as a read event carrying the value being written, so
                ' listeners see the new value without a separate read.
                Memory.MemoryReadEvent(objMemoryCommand(0).Address, objMemoryCommand(0).DataValue)
            End If
            objMemoryCommand.RemoveAt(0)
        End While

    End Sub

    Public Overrides Sub EndSession()
        bUserEndSession = True
    End Sub

    Public Overrides Sub CloseSession()
        'Do Nothing
    End Sub
    Public Overrides Sub RequestRepair()
        'Do Nothing
    End Sub
    Public Overrides Function IsSessionComplete() As Boolean
        Return bUserEndSession
    End Function

    Public Overrides Function IsStatusUpdateAvailable() As Boolean
        Return False
    End Function

    Public Overrides Sub GetStatusUpdate(ByRef UpdateString As String, ByRef UpdateColor As System.Drawing.Color, ByRef UpdateIndex As Integer)
        'Not Implemented
        UpdateString = "Not Implemented"
        UpdateColor = Color.Silver
        UpdateIndex = 0
    End Sub
    Public Overrides Function IsProtocolChangeRequired() As Boolean
        Return False
    End Function

    Public Overrides Function GetNewProtocol() As GenericProtocol
        ' Returns a fresh instance, so the new protocol starts with its end-session flag cleared.
        Return New FileProtocol
    End Function

    Public Overrides Function IsUserPinRequired() As Boolean
        Return False
    End Function

End Class
