''' <summary>
''' Declares what a caller needs to drive a link protocol: open it with a reference string, call
''' ProcessData repeatedly, poll completion and queued status updates, request repair or ending, and
''' obtain a replacement through GetNewProtocol.
''' </summary>
Public MustInherit Class GenericProtocol
    'Generic MustInherit Protocol Class
    Public MustOverride Sub InitialiseProtocol(ByRef strOpenReference As String)
    Public MustOverride Sub ProcessData()
    Public MustOverride Sub EndSession()
    Public MustOverride Sub CloseSession()
    Public MustOverride Sub RequestRepair()
    Public MustOverride Function IsSessionComplete() As Boolean
    Public MustOverride Function IsStatusUpdateAvailable() As Boolean
    Public MustOverride Sub GetStatusUpdate(ByRef UpdateString As String, ByRef UpdateColor As System.Drawing.Color, ByRef UpdateIndex As Integer)
    Public MustOverride Function IsProtocolChangeRequired() As Boolean
    Public MustOverride Function GetNewProtocol() As GenericProtocol
    Public MustOverride Function IsUserPinRequired() As Boolean
End Class
