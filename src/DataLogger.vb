''' <summary>
''' Shared between the UI thread and the ECU polling thread. The ad-hoc arrays, the cursor and the
''' logging state are changed only under DataLogLock.
''' </summary>
Public Class DataLogger
    'This is the primary high level class for the store/replay of data
    'It also contains the implemenation for the 3rd party wideband interface
    'It will communicate ONLY with the log store/replay class
    'It needs to be told what to log from main, itself

    Enum LoggingMethod
        LM_LogOff = 0                       'Logging is off
        LM_AdHoc = 1                        'Randon ad-hoc addresses
        LM_Table = 2                        'Table of addresses - react to first passed group
        LM_Replay = 3
    End Enum

    Public LogTable As DLTableMapper        'Contains a maping of groups to addresses to expect
    Public LogStore As DLStoreReplay        'Log store/replay - physical nuts and bolts of logging
    Public LogWideband As DLWideband        'Interface to centralised wideband parameters
    ''' <summary>
    ''' The three arrays run in parallel by position and hold no elements until SetAdHocLogAddresses
    ''' is called.
    ''' </summary>
    Private AdHocLogCount As Integer = 0
    Private AdHocLogAddresses(-1) As Integer
    Private bAdHocFilled(-1) As Boolean
    Private AdHocData(-1) As Byte
    Private AdHocNumAddresses As Integer = 0
    Private MainAppWindow As Form1                  'Interface into Form1
    Private bForm1Valid As Boolean = False                              'Flag to indicate if form reference is populated.

    Public WidebandThreadStarted As Boolean = False    'Is the wideband comms thread running?
    Public WidebandFormStarted As Boolean = False      'Is the wideband form running?

    Private DataLogLock As System.Threading.ReaderWriterLockSlim = New System.Threading.ReaderWriterLockSlim

    Private LoggingState As LoggingMethod = LoggingMethod.LM_LogOff

    Private bTreeViewTableLogReady As Boolean = False 'Is the UI ready to accept logging

    Sub New()
        'Instantiate the relevant objects, wideband will be created if and when it is needed
        LogTable = New DLTableMapper
        LogStore = New DLStoreReplay

    End Sub

    ''' <summary>
    ''' Keeps a reference to the caller's array, not a copy. Clears every filled flag and restarts
    ''' polling from the first address. An empty array makes GetNextAdHocAddress return -1.
    ''' </summary>
    Sub SetAdHocLogAddresses(ByRef NewAddrList() As Integer)
        'Called by the UI when it needs to add a lump of AdHoc logs.
        'Resize the array        
        DataLogLock.EnterWriteLock()
        AdHocLogAddresses = NewAddrList
        ReDim AdHocData(-1)             'empty these arrays
        ReDim bAdHocFilled(-1)
        AdHocNumAddresses = NewAddrList.Count
        ReDim Preserve bAdHocFilled(AdHocNumAddresses - 1)
        ReDim Preserve AdHocData(AdHocNumAddresses - 1)

        For i = 0 To (AdHocNumAddresses - 1)
            bAdHocFilled(i) = False
        Next
        AdHocLogCount = 0
        DataLogLock.ExitWriteLock()
    End Sub

    ''' <summary>
    ''' Resizes the caller's array to the current address count and copies the addresses into it.
    ''' The write lock stops a new list being swapped in during the copy.
    ''' </summary>
    Sub GetAdHocLogAddresses(ByRef ArrayToFill() As Integer)
        'Called by the UI to get access to whatever the logging book thinks is in the array.
        'Used when we need to do something which requires a stop logging assed on user wisdom
        DataLogLock.EnterWriteLock()        'Ensure we dont seize whilst doing the write
        ReDim Preserve ArrayToFill(AdHocLogAddresses.Count - 1)
        System.Array.Copy(AdHocLogAddresses, ArrayToFill, ArrayToFill.Count)
        DataLogLock.ExitWriteLock()
    End Sub


    Function GetLoggerState() As LoggingMethod
        Return LoggingState
    End Function

    Sub UIReadyForTableLogging()
        'This flag is called to turn on the possiblity of table logging and gets called
        'by the UI if table logging is legal
        bTreeViewTableLogReady = True
    End Sub

    Sub UIDisallowTableLogging()
        'This flag is called to turn off the possiblity of table logging and gets called
        'by the UI if table logging is no longer legal
        bTreeViewTableLogReady = False
        ' Stops a running table log through the global ECUHardware.DataLog, not through this
        ' instance.
        If LoggingState = LoggingMethod.LM_Table Then
            ECUHardware.DataLog.LogStore.UIPressStop()
        End If
    End Sub

    ''' <summary>
    ''' Asking for the current state does nothing. A Table request before UIReadyForTableLogging is
    ''' dropped silently, with no status change.
    ''' </summary>
    Sub SetLoggerState(ByVal NewState As LoggingMethod)
        Dim Transition_OK As Boolean = True
        DataLogLock.EnterWriteLock()
        If NewState <> LoggingState Then
            'We have a new state
            'check if it is actually allowed in the current situation
            Select Case NewState
                Case LoggingMethod.LM_AdHoc
                    MainAppStatusUpdate("Logging: Random Access", Color.Lime)
                Case LoggingMethod.LM_Table
                    If bTreeViewTableLogReady = True Then
                        MainAppStatusUpdate("Logging: Table", Color.Lime)
                    Else
                        Transition_OK = False
                    End If
                Case LoggingMethod.LM_Replay
                    MainAppStatusUpdate("Log Replay", Color.Yellow)
                Case LoggingMethod.LM_LogOff
                    MainAppStatusUpdate("Logging Off", Color.Silver)
            End Select
            If Transition_OK Then
                LoggingState = NewState
            End If
        End If
        DataLogLock.ExitWriteLock()
    End Sub


    ''' <summary>
    ''' Until this is called, status messages are discarded.
    ''' </summary>
    Public Sub SetMainFormWindow(ByRef TopLevelForm As Form1)
        'The main form is not in existance when the LoggingBook is init'd, therefore,
        'a hook will be needed.
        MainAppWindow = TopLevelForm
        bForm1Valid = True
    End Sub

    Public Sub MainAppStatusUpdate(ByVal NewMessage As String, ByVal NewColor As Color)
        'Posts a message to the parent Form1's status bar
        If bForm1Valid = True Then
            MainAppWindow.RemoteUpdateStatusCtrl(NewMessage, NewColor, 2)
        End If

    End Sub

    Sub SubmitLogLine(ByRef NewLogLine As LogLine)
        'Called by the Data Log tabs for storage from ECU Interface
        'Implementation is in Store/Replay class
        LogStore.SubmitLogLine(NewLogLine)

    End Sub

    ''' <summary>
    ''' Hands out addresses in turn and wraps around. With three addresses it returns a0, a1, a2,
    ''' then a0 again.
    ''' </summary>
    Function GetNextAdHocAddress() As Integer
        'Called by the ECU interface to an address which is suitable for polling
        'This will iterate to the next along logically
        'If the logging is off then return -1
        DataLogLock.EnterWriteLock()
        If AdHocNumAddresses = 0 Then
            GetNextAdHocAddress = -1
        Else
            GetNextAdHocAddress = AdHocLogAddresses(AdHocLogCount)
            AdHocLogCount += 1
            If AdHocLogCount >= AdHocLogAddresses.Count Then
                AdHocLogCount = 0
            End If
        End If
        DataLogLock.ExitWriteLock()
    End Function

    ''' <summary>
    ''' A value fills every slot holding that address. Addresses not in the list are ignored. A line
    ''' is built only once every slot has a value since the last line. For example, with addresses
    ''' 10 and 20, the event for 10 waits and the event for 20 submits both values.
    ''' </summary>
    Sub DataLogEvent(ByVal LoggedAddress As Integer, ByVal LoggedValue As Byte)
        'this is run in the thread context of the ECU polling loop and not UI so we need to be thread safe
        Dim i As Integer                'Local index
        Dim AllFilled As Boolean = True
        Dim TempLogLine As LogLine

        DataLogLock.EnterWriteLock()        'Ensure we dont seize whilst doing the write
        'Mode is AdHoc, we got here for a good reason...
        For i = 1 To AdHocNumAddresses
            If AdHocLogAddresses(i - 1) = LoggedAddress Then
                'This is an address that we want..
                bAdHocFilled(i - 1) = True
                AdHocData(i - 1) = LoggedValue
            End If
            If bAdHocFilled(i - 1) = False Then
                AllFilled = False
            End If
        Next
        'If all the addresses are filled then we should submit this logline
        'Otherwise we add this event to the line
        If (AllFilled = True) And (Not (AdHocNumAddresses = 0)) Then
            TempLogLine = New LogLine
            'Yes, all the addresses in our array are filled.
            For i = 1 To AdHocNumAddresses
                TempLogLine.AddLogEntry(AdHocLogAddresses(i - 1), AdHocData(i - 1), True)
                ' Only the flags are cleared, so the next line needs a fresh value for every
                ' address.
                bAdHocFilled(i - 1) = False
            Next
            DataLogLock.ExitWriteLock()
            ' Submitted after the lock is released, so storage work does not hold up the polling
            ' thread or the UI.
            SubmitLogLine(TempLogLine)
        Else
            'not all the addresses are filled
            DataLogLock.ExitWriteLock()
        End If


    End Sub

    Sub UIConnectToWideband()
        Dim ArchInfo As Integer = GenerateArchitecture()
        If ArchInfo = 64 Then
            MsgBox("Innovate Wideband SDK does not support 64 bit OS")
            Exit Sub
        End If
        ' The flag is set before the thread starts, so repeated clicks launch only one form
        ' thread.
        If Not WidebandFormStarted Then
            WidebandFormStarted = True
            Dim tLaunchFormThread As System.Threading.Thread
            tLaunchFormThread = New System.Threading.Thread(AddressOf Me.LaunchFormThread)
            tLaunchFormThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Any machine whose first processor identifier lacks the text x86 is treated as 64-bit.
    ''' </summary>
    Public Shared Function GenerateArchitecture() As Integer
        If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0").GetValue("Identifier").ToString.Contains("x86") Then
            Return 32
        End If
        Return 64
    End Function

    Private Sub LaunchFormThread()

    End Sub

    Sub DisconnectFromWideband(ByVal Verbose As Boolean)

    End Sub

End Class
