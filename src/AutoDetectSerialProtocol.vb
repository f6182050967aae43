' PLACEHOLDER
Public Class AutoDetectSerialProtocol
    Inherits FTSerialProtocol
End Class
