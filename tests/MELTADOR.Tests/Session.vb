' Reaches the program's CommsUI, which Form1 keeps private, and starts its communications routine
' as ConnectToCar starts it once the cable check has passed (the check itself stays in force).
Public Module Session
    Public ReadOnly Property Comms As CommsUI
        Get
            Return GetType(Form1).GetField("PrimaryComms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main)
        End Get
    End Property

    ' The stand-in cable's entry as SelectSerialPortDlg lists it.
    Public ReadOnly ConnectionName As String = D2XX_Unit_NET.CableSerialNumber & " at Port 1 (" & D2XX_Unit_NET.CableDescription & ")"

    Public Sub StartBehindCableCheck()
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim Target As CommsUI = Comms
        GetType(CommsUI).GetField("bConnectionMade", Flags).SetValue(Target, True)
        GetType(CommsUI).GetField("strPrimaryConnName", Flags).SetValue(Target, ConnectionName)
        GetType(CommsUI).GetField("ePrimaryConnectionType", Flags).SetValue(Target, CommsUI.ConnectionType.SerialPortType)
        Dim Routine As Reflection.MethodInfo = GetType(CommsUI).GetMethod("SerialPortThreadRoutine", Flags)
        Dim CommunicationsThread As New Threading.Thread(Sub() Routine.Invoke(Target, New Object() {Nothing}))
        GetType(CommsUI).GetField("CommunicationsThread", Flags).SetValue(Target, CommunicationsThread)
        CommunicationsThread.Start()
    End Sub
End Module
