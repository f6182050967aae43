''' <summary>
''' Contract for receiving a byte update at an address with a write hint, plus matching delegate.
''' </summary>
Public Interface MemoryDataSink
    Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer)

    Delegate Sub CallbackMemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer)

End Interface
