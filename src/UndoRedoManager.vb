''' <summary>
''' The top of each stack is the next element to undo or redo. An element moves between stacks only
''' when its execute call returns True.
''' </summary>
Public Class UndoRedoManager

    Private UndoMasterList As Stack(Of UndoRedoElement)
    Private RedoMasterList As Stack(Of UndoRedoElement)


    'New UndoRedoManager: Initialise the undo/redo
    Public Sub New()
        UndoMasterList = New Stack(Of UndoRedoElement)
        RedoMasterList = New Stack(Of UndoRedoElement)
    End Sub

    'GetUndoMessage/GetRedoMessage: Return the message that should be displayed for this function
    Public Function GetUndoMessage() As String
        GetUndoMessage = "Undo"
        If UndoMasterList.Count > 0 Then
            GetUndoMessage = "Undo: " & UndoMasterList.Peek.UserDescription
        End If
    End Function

    Public Function GetRedoMessage() As String
        GetRedoMessage = "Redo"
        If RedoMasterList.Count > 0 Then
            GetRedoMessage = "Redo: " & RedoMasterList.Peek.UserDescription
        End If
    End Function


    'AddUndoRedoElement: Add a new command 'set' to be undone.
    Public Sub AddUndoRedoElement(ByRef ElementToAdd As UndoRedoElement)
        'On a new action, the redo master list is reset. We can't control the state of the ECU unless the undoable actions occur in a linear sequence.
        RedoMasterList.Clear()
        UndoMasterList.Push(ElementToAdd)
    End Sub

    'ExecuteUndoCommand: Perform an undo, and if this was successfully completed, add the command to the redo master list
    Public Function ExecuteUndoCommand() As Boolean

        ExecuteUndoCommand = False

        ' A Can't Undo element returns False and stays on top, so nothing beneath it can be undone
        ' while it is there.
        If UndoMasterList.Count > 0 AndAlso UndoMasterList.Peek.ExecuteUndoCommand() = True Then
            RedoMasterList.Push(UndoMasterList.Pop)
            ExecuteUndoCommand = True
        End If
    End Function

    'ExecuteRedoCommand: Re-enact the previously undone command, and move the command from the Redo to the Undo list. The Redo handler checks whether the repeated command was successful.
    Public Function ExecuteRedoCommand() As Boolean

        ExecuteRedoCommand = False

        ' As with undo, an element that fails to redo stays on the redo stack.
        If RedoMasterList.Count > 0 AndAlso RedoMasterList.Peek.ExecuteRedoCommand() = True Then
            UndoMasterList.Push(RedoMasterList.Pop)
            ExecuteRedoCommand = True
        End If
    End Function

End Class
