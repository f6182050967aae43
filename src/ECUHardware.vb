''' <summary>
''' Holds process-wide shared state as Shared fields: memory map, version, logger, auto-marker,
''' boost scale and mode flags.
''' </summary>
Public Class ECUHardware
    Public Shared Memory As MemoryMap = New MemoryMap()
    Public Shared Version As ECUVersion = New ECUVersion()
    Public Shared DataLog As DataLogger = New DataLogger()
    Public Shared AutoMarkTool As AutoMarker = New AutoMarker()
    Public Shared BoostScale As Byte = 0
    ''' <summary>
    ''' A single lock shared across threads; each Enter call must be paired with its matching Exit.
    ''' </summary>
    Public Shared GlobalLock As System.Threading.ReaderWriterLockSlim = New System.Threading.ReaderWriterLockSlim()
    Public Shared CurrentMap As Boolean = False
    Public Shared _978 As Boolean = False
    Public Shared MotorSport As Boolean = False
End Class
