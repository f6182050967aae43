''' <summary>
''' Shared application-wide state: defined objects, tab view data, the undo/redo manager that
''' parameter stores add to, and the run mode, starting unselected.
''' </summary>
Public Class ParameterSpace
    Public Shared Definition As DefinedObjects = New DefinedObjects
    Public Shared TabData As TabViewDataColln = New TabViewDataColln
    Public Shared UserUndo As UndoRedoManager = New UndoRedoManager
    Public Enum AppRunMode
        NotYetSelected
        OnlineMapping
        OnlineLogging
        OfflineMapping
        OfflineLogging
    End Enum
    Public Shared ApplicationStatus As AppRunMode = AppRunMode.NotYetSelected

End Class
