''' <summary>
''' Lifecycle: created open, filled with AddNewSingle, then closed by FinishedDefinition or
''' SetCantUndoFlag. After that, the cell list no longer changes and only closed, undoable elements
''' execute.
''' </summary>
Public Class UndoRedoElement

    'This class represents a single user command, and all the individual parameter changes which are incurred as a result of it.
    Public UserDescription As String
    Public CmdDataStore As ParamDataStore
    Private bCantUndoItem As Boolean = False                                        'Only used for commands that can't be undone and redone. Describes 'can't undo'
    Private bElementComplete As Boolean = False                                     'Is this commandset complete?

    Public Class UndoRedoSingle
        Public XPosition As Integer
        Public YPosition As Integer
        Public UndoValue As Integer
        Public RedoValue As Integer
    End Class

    Public UndoRedoCommands As List(Of UndoRedoSingle)

    'Standard call for an UndoRedoElement - defines CmdDataStore. Other values are added later as part of defining the undo event.
    Public Sub New(ByRef MyPDS As ParamDataStore)
        UndoRedoCommands = New List(Of UndoRedoSingle)
        CmdDataStore = MyPDS
    End Sub

    'Special call for a non-undoable event. UserDescription is set to 'can't undo'.
    Public Sub New()
        ' UndoRedoCommands stays Nothing here. The execute methods never read it because
        ' bCantUndoItem is already set.
        CmdDataStore = Nothing
        UserDescription = "Can't Undo"
        bCantUndoItem = True
        bElementComplete = True
    End Sub


    'AddNewSingle: Add a new parameter change to this undo element. Param datastore should be previously defined before this is called.
    Public Sub AddNewSingle(ByVal CmdX As Integer, ByVal CmdY As Integer, ByVal CmdUndoValue As Integer, ByVal CmdRedoValue As Integer)
        Dim NewSingle As UndoRedoSingle

        ' Changes offered after the element is closed are silently ignored.
        If bElementComplete = False And bCantUndoItem = False Then
            NewSingle = New UndoRedoSingle
            NewSingle.XPosition = CmdX
            NewSingle.YPosition = CmdY
            NewSingle.UndoValue = CmdUndoValue
            NewSingle.RedoValue = CmdRedoValue
            UndoRedoCommands.Add(NewSingle)
        End If
    End Sub

    'FinishedDefinition: Add a user description to the element and declare the element to be finished
    Public Sub FinishedDefinition(ByVal InputDescription As String)
        ' Only the first close sets the description; later calls leave it unchanged.
        If bElementComplete = False Then
            bElementComplete = True
            UserDescription = InputDescription
        End If
    End Sub

    'SetCantUndoFlag: Declares this element is finished and 'can't undo'.
    Public Sub SetCantUndoFlag()
        If bElementComplete = False Then
            UserDescription = "Can't Undo"
            bElementComplete = True
            bCantUndoItem = True
        End If
    End Sub

    'ExecuteUndoCommand: Return all parameters to their original value.
    Public Function ExecuteUndoCommand() As Boolean
        'Actually reset everything. Return TRUE if the reset was successful, return FALSE if this is a Can't Undo.

        Dim UndoRedoItem As UndoRedoSingle

        If bElementComplete = True And bCantUndoItem = False Then
            ' Last change first, so a cell changed twice ends at its value before the command.
            For Each UndoRedoItem In Enumerable.Reverse(UndoRedoCommands)
                CmdDataStore.SetData(UndoRedoItem.XPosition, UndoRedoItem.YPosition, UndoRedoItem.UndoValue)
            Next
            ' Views are refreshed once, after every cell has been written, rather than once per
            ' cell.
            CmdDataStore.UpdateAttachedViews()

            Return True
        End If

        Return False
    End Function

    'ExecuteRedoCommand: Re-enact the undone changes.
    Public Function ExecuteRedoCommand() As Boolean
        'Actually reset everything. Return TRUE if the reset was successful, return FALSE if this is a Can't Undo.

        Dim UndoRedoItem As UndoRedoSingle

        If bElementComplete = True And bCantUndoItem = False Then
            For Each UndoRedoItem In UndoRedoCommands
                CmdDataStore.SetData(UndoRedoItem.XPosition, UndoRedoItem.YPosition, UndoRedoItem.RedoValue)
            Next
            CmdDataStore.UpdateAttachedViews()
            Return True
        End If

        Return False
    End Function
End Class
