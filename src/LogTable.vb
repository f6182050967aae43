''' <summary>
''' Registers as a view on the data store of the logger set's last parameter, whose values are raw
''' addresses. After each change it looks every address up among the other parameters to find a
''' description, falling back to a hexadecimal label. It also records the start point and length of
''' the hardware data log table. The data store calls RemoteUpdateAll, and closing the form removes
''' the view.
''' </summary>
Public Class LogTable

    Implements ELRALIXView

    Public Delegate Sub logTableViewUpdate()

    Private LoggerParameters As UserObject
    Private AddressMaps() As Integer
    ''' <summary>
    ''' Set by the constructor and by RemoteUpdateAll, so the address lookup reruns only after the
    ''' data has changed.
    ''' </summary>
    Private bSomethingChanged As Boolean
    Private PreviousStart As Integer
    Private PreviousLength As Integer
    Private iParam As Parameter
    Public RawDataStore As ParamDataStore

    Public Sub New(ByRef ParamList As UserObject)
        LoggerParameters = ParamList
        iParam = ParamList.Objects(ParamList.Objects.Count) 'last param will be log x2 with the values
        RawDataStore = iParam.ParamdataStore
        RawDataStore.AddView(Me)
        bSomethingChanged = True
        ' -1 differs from any real start or length, so the first UpdateAll always records the
        ' current values.
        PreviousStart = -1
        PreviousLength = -1
    End Sub

    Public Sub UpdateAll()
        Dim RawValue As Integer
        Dim LogDescription As String

        If bSomethingChanged = True Then
            bSomethingChanged = False

            For LogEntry = 1 To iParam.SizeX
                RawValue = RawDataStore.GetData(LogEntry - 1, 0)
                ' X4 pads to four uppercase hex digits, so raw 418 gives "Unknown (0x01A2)".
                LogDescription = "Unknown (0x" & RawValue.ToString("X4") & ")"
                ' The loop stops before the last object, which holds the log values themselves.
                For AddressCheck = 1 To LoggerParameters.Objects.Count - 1
                    If LoggerParameters.Objects(AddressCheck).GetNumericAddress = RawValue Then
                        LogDescription = LoggerParameters.Objects(AddressCheck).Description
                    End If
                Next

            Next
        End If

        'Check the log start point and length
        If ECUHardware.DataLog.LogTable.GetCurrentStartPoint <> PreviousStart Or ECUHardware.DataLog.LogTable.GetCurrentLength <> PreviousLength Then
            PreviousStart = ECUHardware.DataLog.LogTable.GetCurrentStartPoint
            PreviousLength = ECUHardware.DataLog.LogTable.GetCurrentLength
        End If

    End Sub

    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll
        bSomethingChanged = True
        UpdateAll()
    End Sub

    Private Sub LogTableView_FormClosing(sender As Object, e As FormClosingEventArgs)
        RawDataStore.DeleteView(Me)
    End Sub

    Private Sub ChangeParamBtn_Click(sender As Object, e As EventArgs)

        Dim MenuOption As Integer

        If MenuOption >= 0 And MenuOption < LoggerParameters.Objects.Count - 1 Then
            UpdateAll()
        End If
    End Sub

End Class
