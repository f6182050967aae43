''' <summary>
''' Contract for a view offering one parameterless RemoteUpdateAll refresh call.
''' </summary>
Public Interface ELRALIXView
    Sub RemoteUpdateAll()
End Interface
