' PLACEHOLDER: to be replaced by the stand-in for the FTDI D2XX driver.
Public Module D2XX_Unit_NET
    Public Function FT_GetNumberOfDevices(ByRef NumDevs As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
        NumDevs = 0
        Return 0
    End Function
    Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Text As String, ByVal Flags As Integer) As Integer
        Return 2
    End Function
    Public Function FT_GetDeviceNumber(ByVal Index As Integer, ByRef LocID As Integer, ByVal Flags As Integer) As Integer
        Return 2
    End Function
    Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Return 2
    End Function
    Public Function FTID_GetChipIDFromHandle(ByVal Handle As Integer, ByRef ChipID As Integer) As Integer
        Return 1
    End Function
    Public Function FT_EE_UASize(ByVal Handle As Integer, ByRef Size As Integer) As Integer
        Return 1
    End Function
    Public Function FT_EE_UARead(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Length As Integer, ByRef Read As Integer) As Integer
        Return 1
    End Function
    Public Function FT_Close(ByVal Handle As Integer) As Integer
        Return 0
    End Function
    Public Function FT_ResetDevice(ByVal Handle As Integer) As Integer
        Return 1
    End Function
    Public Function FT_SetBaudRate(ByVal Handle As Integer, ByVal Baud As Integer) As Integer
        Return 1
    End Function
    Public Function FT_SetDataCharacteristics(ByVal Handle As Integer, ByVal Bits As Integer, ByVal StopBits As Integer, ByVal Parity As Integer) As Integer
        Return 1
    End Function
    Public Function FT_SetFlowControl(ByVal Handle As Integer, ByVal Flow As Integer, ByVal XOn As Integer, ByVal XOff As Integer) As Integer
        Return 1
    End Function
    Public Function FT_SetTimeouts(ByVal Handle As Integer, ByVal ReadTimeout As Integer, ByVal WriteTimeout As Integer) As Integer
        Return 1
    End Function
    Public Function FT_Purge(ByVal Handle As Integer, ByVal Mask As Integer) As Integer
        Return 1
    End Function
    Public Function FT_GetModemStatus(ByVal Handle As Integer, ByRef Status As Integer) As Integer
        Return 4
    End Function
    Public Function FT_Read_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef Read As Integer) As Integer
        Return 4
    End Function
    Public Function FT_Write_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef Written As Integer) As Integer
        Return 4
    End Function
    Public Sub Sleep(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub
End Module
