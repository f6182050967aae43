''' <summary>
''' One memory access: an address, a data byte, a read flag that defaults to true, and a WriteSync
''' value. CompareTo orders commands by address alone, so sorting groups commands that share an
''' address.
''' </summary>
Public Class MemoryCommand

    Implements IComparable(Of MemoryCommand)

    Public Address As Integer
    Public DataValue As Byte
    Public ReadCommand As Boolean
    Public WriteSync As Integer

    Public Sub New(Optional InAddress As Integer = 0, Optional InValue As Byte = 0, Optional bCommandType As Boolean = True, Optional nWriteSync As Integer = 0)
        Address = InAddress
        DataValue = InValue
        ReadCommand = bCommandType
        WriteSync = nWriteSync
    End Sub

    Public Function CompareTo(other As MemoryCommand) As Integer Implements IComparable(Of MemoryCommand).CompareTo
        Return Address.CompareTo(other.Address)
    End Function
End Class
