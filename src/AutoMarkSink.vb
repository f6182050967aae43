''' <summary>
''' Contract for receiving a parameterless auto-mark notification, plus a matching callback
''' delegate.
''' </summary>
Public Interface AutoMarkSink
    Sub AutoMarkEvent()

    Delegate Sub CallbackAutoMarkEvent()

End Interface
