''' <summary>
''' Local mirror of one parameter's bytes in unit memory. Raw arrays are indexed by byte offset from
''' RawATStart, and DataTable by (X, Y), where element = X * SizeY + Y.
''' </summary>
<Serializable()> _
Public Class ParamDataStore
    Implements MemoryDataSink
    Private RawDataTable() As Byte 'Should be in multiples of the data type length (ie: for signed int, lots of 2 bytes)
    Private RawATValid() As Boolean
    ''' <summary>
    ''' Holds the highest write hint accepted per byte. Data carrying a lower hint is dropped in
    ''' MemoryUpdate.
    ''' </summary>
    Private RawATSync() As Integer
    Private RawATSyncValid() As Boolean
    Public DataTable(,) As Integer 'This should range from min to max of the parameter (That is, don't need to be stored as signed)
    Private DataTableValid(,) As Boolean
    Private RawATValidCount As Integer
    Private RawATStart As Integer
    Public iParam As Parameter
    Private HelperParam As Parameter
    Public iViewUpdate As List(Of ELRALIXView) 'A record of which views use this parameter for updates
    Private PDSLock As New System.Threading.ReaderWriterLockSlim()

    Private ByteTypeLength As Integer

    Private CurrentMin As Integer
    Private CurrentMax As Integer
    Private MinMaxValid As Boolean = False
    Private bUndoCmdReady As Boolean = False
    Private CurrentUndoRedo As UndoRedoElement

    Public Sub New(ByRef Param As MELTADOR.Parameter)
        iParam = Param
        HelperParam = Nothing
        iViewUpdate = New List(Of ELRALIXView)
    End Sub
    Public Overridable Sub AddView(ByRef View As ELRALIXView)
        iViewUpdate.Add(View) 'A record of which views use this parameter for updates
    End Sub

    Public Overridable Sub DeleteView(ByRef View As ELRALIXView)
        iViewUpdate.Remove(View)
    End Sub

    Public Sub Initialise()
        ' Emptying first means a repeat Initialise starts from blank arrays, and the ReDim
        ' Preserve below keeps no old bytes.
        ReDim RawDataTable(-1)
        ReDim RawATValid(-1)
        ReDim RawATSync(-1)
        ReDim RawATSyncValid(-1)

        ReDim DataTable(-1, -1)
        ReDim DataTableValid(-1, -1)

        RawATValidCount = 0

        ' Raw byte count is elements times bytes per element, e.g. 16 x 1 ECUDouble gives 32
        ' bytes. ECUBit and unknown types take 1 byte each.
        Dim iTotalData As Integer = iParam.SizeX * iParam.SizeY
        Select Case iParam.Type
            Case Parameter.ECUDataType.ECUSingle
                ByteTypeLength = 1
            Case Parameter.ECUDataType.ECUDouble
                ByteTypeLength = 2
            Case Else
                ByteTypeLength = 1
        End Select

        ReDim Preserve RawDataTable(iTotalData * ByteTypeLength - 1)
        ReDim Preserve RawATValid(iTotalData * ByteTypeLength - 1)
        ReDim Preserve RawATSync(iTotalData * ByteTypeLength - 1)
        ReDim Preserve RawATSyncValid(iTotalData * ByteTypeLength - 1)


        ReDim DataTable(iParam.SizeX - 1, iParam.SizeY - 1)
        ReDim DataTableValid(iParam.SizeX - 1, iParam.SizeY - 1)

        Dim iX As Integer
        Dim iY As Integer
        Dim i As Integer

        For i = 0 To iTotalData * ByteTypeLength - 1
            RawATValid(i) = False 'Raw memory locations are invalid
            RawATSync(i) = 0 'Raw memory locations are not synced
            RawATSyncValid(i) = False 'Raw memory locations are also invalid (can't sync what you haven't got)
        Next i

        For iX = 0 To iParam.SizeX - 1
            For iY = 0 To iParam.SizeY - 1
                DataTableValid(iX, iY) = False 'DataTable locations are also invalid
            Next iY
        Next iX

        RawATStart = iParam.GetNumericAddress()
        ' Data for this range comes back through MemoryUpdate, which this store implements as the
        ' sink.
        ECUHardware.Memory.RegisterMemoryLocation(RawATStart, iTotalData * ByteTypeLength, Me) 'Register the memory locations with the 
        'background updater Memory Watcher, which will request data for those locations automatically

        'The following section should initially load the data into the Raw Data Table at the start and fill out the boolean validity arrays
        If RawATStart >= 0 Then
            For i = 0 To (iTotalData * ByteTypeLength - 1)
                ECUHardware.Memory.ReadMemoryAdHoc(RawATStart + i, False) 'Don't bother requesting data - background updater will do that
            Next i
        End If
    End Sub

    Protected Overrides Sub Finalize()
        ' Stops the memory updater delivering to this store once it is collected.
        ECUHardware.Memory.Deregister(Me)
        MyBase.Finalize()
    End Sub

    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate
        'This subroutine is used to update the ParamDataStore memory with the new information
        Dim ByteOffset As Integer = Address - RawATStart
        Dim bByteValid As Boolean

        ' Bytes outside this store's range are ignored.
        If ByteOffset >= 0 And ByteOffset < RawDataTable.Length Then
            PDSLock.EnterWriteLock()
            ' A byte is accepted only when its hint is at least the stored one. After SetData
            ' records a write's hint, only data with that hint or later marks the byte synced
            ' again.
            If RawATSync(ByteOffset) <= WriteHint Then
                RawATSync(ByteOffset) = WriteHint
                RawATSyncValid(ByteOffset) = True
                RawDataTable(ByteOffset) = DataUpdate

                If RawATValid(ByteOffset) = False Then
                    RawATValidCount += 1
                    RawATValid(ByteOffset) = True
                End If

                'Update the Data Table if it hasn't changed
                bByteValid = True

                ' Finds the element holding this byte, e.g. two bytes per element and ByteOffset 7
                ' give curbyte 1, curfirstbyte 6, element 3.
                Dim curbyte As Integer = ByteOffset Mod ByteTypeLength
                Dim curfirstbyte As Integer = ByteOffset - curbyte

                For i = 0 To ByteTypeLength - 1
                    ' The element is decoded only once every one of its bytes has arrived and is
                    ' synced.
                    If RawATValid(curfirstbyte + i) = False Or RawATSyncValid(curfirstbyte + i) = False Then
                        bByteValid = False
                    End If
                Next

                If bByteValid = True Then
                    Dim tmpPosn As Integer = curfirstbyte / ByteTypeLength
                    Dim tmpVal As Integer = 0
                    ' Lowest address is the low byte, so bytes 0x34, 0x12 give 0x1234 = 4660.
                    For i = ByteTypeLength - 1 To 0 Step -1
                        tmpVal = tmpVal * 256 + RawDataTable(curfirstbyte + i)
                    Next i

                    ' Element index to cell, e.g. SizeY 4 and tmpPosn 9 give Y 1, X 2.
                    Dim tmpposY As Integer = tmpPosn Mod iParam.SizeY
                    Dim tmpposX As Integer = (tmpPosn - tmpposY) / iParam.SizeY

                    If iParam.Type = Parameter.ECUDataType.ECUSignedSingle Then
                        ' Reads the byte as two's complement, e.g. 200 gives (328 Mod 256) - 128 =
                        ' -56, while 100 stays 100.
                        DataTable(tmpposX, tmpposY) = (tmpVal + 128) Mod 256 - 128
                        DataTableValid(tmpposX, tmpposY) = True
                    Else
                        DataTable(tmpposX, tmpposY) = tmpVal
                        DataTableValid(tmpposX, tmpposY) = True
                    End If
                End If
                MinMaxValid = False
                ' Views are notified after the lock is released, so their update work does not run
                ' inside the write lock.
                PDSLock.ExitWriteLock()

                If bByteValid = True Then
                    For Each iEV As ELRALIXView In iViewUpdate
                        iEV.RemoteUpdateAll()
                    Next
                End If
            Else
                ' Every path through the lock must release it, including a rejected stale update.
                PDSLock.ExitWriteLock()
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only once every raw byte has arrived at least once. A zero-size table counts as loaded
    ''' straight away.
    ''' </summary>
    Public Overridable Function IsDataLoaded() As Boolean
        'Return a boolean detailing whether the data is loaded and valid
        If RawATValidCount = RawDataTable.Count Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Sub SetData(ByVal PosX As Integer, ByVal PosY As Integer, ByVal DataValue As Integer)
        'The PosX, PosY location is used to update the memory.  This also needs to
        'create and push undo information back to the undo/redo command stack
        If bUndoCmdReady = True Then
            ' The old value is captured before DataTable is overwritten. A cell never loaded
            ' cannot be undone, so the whole command is flagged instead.
            If DataTableValid(PosX, PosY) = True Then
                CurrentUndoRedo.AddNewSingle(PosX, PosY, DataTable(PosX, PosY), DataValue)
            Else
                CurrentUndoRedo.SetCantUndoFlag()
            End If
        End If

        ' Byte offset of the cell, e.g. SizeY 4, X 2, Y 1 and two bytes give (8 + 1) * 2 = 18.
        Dim RawLocation As Integer = (PosX * iParam.SizeY + PosY) * ByteTypeLength
        Dim RawNumericLocation As Integer = RawATStart + RawLocation
        Dim SyncValue As Integer = 0

        Select Case iParam.Type
            Case Parameter.ECUDataType.ECUSingle
                ' GlobalLock is always taken before PDSLock and released after it. Keep that order
                ' in every branch so two threads cannot each hold one lock.
                ECUHardware.GlobalLock.EnterWriteLock()
                PDSLock.EnterWriteLock()
                DataTable(PosX, PosY) = DataValue
                SyncValue = ECUHardware.Memory.WriteMemoryAdHoc(RawNumericLocation, DataValue)
                ' A positive hint marks the byte unsynced until data with that hint returns. Zero
                ' or less leaves its sync state unchanged.
                If SyncValue > 0 Then
                    RawATSync(RawLocation) = SyncValue
                    RawATSyncValid(RawLocation) = False
                End If
                PDSLock.ExitWriteLock()
                ECUHardware.GlobalLock.ExitWriteLock()
            Case Parameter.ECUDataType.ECUSignedSingle
                ECUHardware.GlobalLock.EnterWriteLock()
                PDSLock.EnterWriteLock()
                DataTable(PosX, PosY) = DataValue
                ' Stored back as an unsigned byte, e.g. -56 becomes 200.
                SyncValue = ECUHardware.Memory.WriteMemoryAdHoc(RawNumericLocation, (DataValue + 256) Mod 256)
                If SyncValue > 0 Then
                    RawATSync(RawLocation) = SyncValue
                    RawATSyncValid(RawLocation) = False
                End If
                PDSLock.ExitWriteLock()
                ECUHardware.GlobalLock.ExitWriteLock()
            Case Parameter.ECUDataType.ECUDouble
                ECUHardware.GlobalLock.EnterWriteLock()
                PDSLock.EnterWriteLock()
                DataTable(PosX, PosY) = DataValue
                ' Low byte goes to the lower address, matching the read order in MemoryUpdate,
                ' e.g. 4660 gives valBot 52 and valTop 18.
                Dim valBot As Integer = DataValue Mod 256
                Dim valTop As Integer = (DataValue - valBot) / 256

                SyncValue = ECUHardware.Memory.WriteMemoryAdHoc(RawNumericLocation, valBot)
                If SyncValue > 0 Then
                    RawATSync(RawLocation) = SyncValue
                    RawATSyncValid(RawLocation) = False
                End If
                SyncValue = ECUHardware.Memory.WriteMemoryAdHoc(RawNumericLocation + 1, valTop)
                If SyncValue > 0 Then
                    RawATSync(RawLocation + 1) = SyncValue
                    RawATSyncValid(RawLocation + 1) = False
                End If
                PDSLock.ExitWriteLock()
                ECUHardware.GlobalLock.ExitWriteLock()
            ' ECUBit cells are neither stored nor written.
            Case Else
                'Do nothing
        End Select

        MinMaxValid = False
    End Sub

    ''' <summary>
    ''' Cells not yet loaded read as 0, the same as a real zero.
    ''' </summary>
    Public Overridable Function GetData(ByVal PosX As Integer, ByVal PosY As Integer) As Integer
        'Return the value of the data required
        If DataTableValid(PosX, PosY) = True Then
            Return DataTable(PosX, PosY)
        Else
            Return 0
        End If
    End Function

    Public Overridable Function IsDataSynced(ByVal PosX As Integer, ByVal PosY As Integer) As Boolean
        'Return a boolean as to whether the data desired is synced to the remote parameter space
        Dim RawLocation As Integer = (PosX * iParam.SizeY + PosY) * ByteTypeLength
        IsDataSynced = False

        ' A position outside the table reports unsynced instead of throwing.
        If RawLocation >= 0 And RawLocation < RawATSyncValid.Length Then
            Select Case iParam.Type
                Case Parameter.ECUDataType.ECUSingle
                    IsDataSynced = RawATSyncValid(RawLocation)
                Case Parameter.ECUDataType.ECUSignedSingle
                    IsDataSynced = RawATSyncValid(RawLocation)
                Case Parameter.ECUDataType.ECUDouble
                    IsDataSynced = RawATSyncValid(RawLocation) And RawATSyncValid(RawLocation + 1)
                Case Else
                'Do nothing
            End Select
        End If
    End Function

    Public Function RefreshIfVolatile(ByVal bUpdateViews As Boolean)
        Dim bVolatile As Boolean = False
        ' Only a volatile start address triggers a re-read. Every byte is then marked unsynced
        ' until fresh data arrives, and the return tells whether this happened.
        If ECUHardware.Memory.IsMemoryAddressVolatile(iParam.GetNumericAddress()) = True Then
            bVolatile = True
            Dim i As Integer
            Dim RawTotal As Integer = iParam.SizeX * iParam.SizeY
            Dim RawLocation As Integer = iParam.GetNumericAddress()
            If RawLocation >= 0 Then
                For i = 0 To RawTotal * ByteTypeLength - 1
                    ECUHardware.Memory.ReadMemoryAdHoc(RawLocation + i, False) 'Don't bother requesting data - background updater will do that
                    RawATSyncValid(i) = False
                Next i
            End If
            If bUpdateViews = True Then
                For Each iEV As ELRALIXView In iViewUpdate
                    iEV.RemoteUpdateAll()
                Next
            End If
        End If
        RefreshIfVolatile = bVolatile
    End Function

    Public Overridable Sub UpdateAttachedViews()
        'Manually call to update all attached views
        For Each ev As ELRALIXView In iViewUpdate
            ev.RemoteUpdateAll()
        Next
    End Sub
    Public Sub CreateUndoCommand()
        'This sub sets up for the data storage to record all undoable actions
        'until FinishUndoCommand is called
        bUndoCmdReady = True
        ' Starting a new command drops any element not yet finished.
        CurrentUndoRedo = New UndoRedoElement(Me)
    End Sub

    Public Sub FinishUndoCommand(ByVal ExtraDescription As String)
        'This sub closes down the undo command, setups a description of the 
        'undoable action and adds the element to the UndoRedoManager attribute of
        'the application
        If bUndoCmdReady = True Then
            bUndoCmdReady = False
            CurrentUndoRedo.FinishedDefinition(iParam.Description & " " & ExtraDescription)
            ParameterSpace.UserUndo.AddUndoRedoElement(CurrentUndoRedo)
        End If
    End Sub

    Public Sub GetMinMax(ByRef MinValue As Integer, ByRef MaxValue As Integer)
        'Get the max and min for the parameter dataset.
        Dim TempVal As Integer
        If MinMaxValid = False Then
            ' Starting from the opposite limits lets the first cell replace both bounds.
            CurrentMin = iParam.Max
            CurrentMax = iParam.Min
            For iRawX = 0 To (iParam.SizeX - 1) Step 1
                For iRawY = 0 To (iParam.SizeY - 1) Step 1
                    TempVal = Me.GetData(iRawX, iRawY)
                    If TempVal < CurrentMin Then CurrentMin = TempVal
                    If TempVal > CurrentMax Then CurrentMax = TempVal
                Next iRawY
            Next iRawX
        End If
        ' An empty table leaves min above max, so fall back to 0..1 and give callers a non-zero
        ' span.
        If CurrentMin > CurrentMax Then
            CurrentMin = 0
            CurrentMax = 1
        End If
        MinValue = CurrentMin
        MaxValue = CurrentMax
    End Sub
End Class

''' <summary>
''' Definition of one calibration table: address, element type, size and value conversion.
''' </summary>
<Serializable()> _
Public Class Parameter
    'Variables that hold certain bits of data
    Private iStart_Address As String 'Address of the data
    Private iDescription As String 'Description of parameter (more likely name, but to consider)
    Private iType As ECUDataType 'Type of parameter being queried / defined
    Private iMin As Integer 'Minimum value for parameter
    Private iMax As Integer 'Maximum value for parameter
    Private iSizeX As Integer 'X direction size - equivalent of vector length
    Private iSizeY As Integer 'Y direction size - for a vector this should be 1
    Private iLogParam As Parameter 'Associated parameter for the logged values
    Protected iParamDS As ParamDataStore 'Used to store the values for the parameter in real time
    Private NumericValue As Integer
    Private iParamConvert As Conversions 'Conversion function between hardware and real parameter values


    'Public Variables for holding enumerated types within the class
    Public Enum ECUDataType
        ECUSingle
        ECUDouble
        ECUBit
        ECUSignedSingle
    End Enum


    'Creator Functions
    Public Sub New(ByVal nstart As Integer, ByVal ndescrip As String, ByVal ntype As ECUDataType, _
                   ByVal sizex As Integer, ByVal sizey As Integer, ByVal nform As String, _
                   Optional ByVal LogParam As Parameter = Nothing)
        NumericValue = nstart
        ' Address text is 4 hex digits up to 65535 and 6 beyond, with "-" in front of negatives,
        ' e.g. 4660 gives "1234", 70000 gives "011170" and -16 gives "-000010".
        If nstart >= 0 And nstart <= 65535 Then
            iStart_Address = nstart.ToString("X4")
        ElseIf nstart < 0 Then
            iStart_Address = "-" & (-nstart).ToString("X6")
        Else
            iStart_Address = nstart.ToString("X6")
        End If
        iLogParam = LogParam
        iDescription = ndescrip
        iType = ntype
        ' Values pass through unconverted.
        iParamConvert = New UnityConversion
        iSizeX = sizex
        iSizeY = sizey
        iParamDS = Nothing
        Dim bytetypelen As Integer = 1

        'Catch min/max based on pre-known values
        If ntype = ECUDataType.ECUBit Then
            iMin = 0
            iMax = 1
        ElseIf ntype = ECUDataType.ECUSingle Then
            iMin = 0
            iMax = 255
        ElseIf ntype = ECUDataType.ECUDouble Then
            iMin = 0
            iMax = 65535
            bytetypelen = 2
        ElseIf ntype = ECUDataType.ECUSignedSingle Then
            iMin = -128
            iMax = 127
        End If

        'This should push the hex address range into the Memory background loader
        'but only for the bytes associated with parameters
        ECUHardware.Memory.AddBkgdlAddress(NumericValue, SizeX * SizeY * bytetypelen)
    End Sub

    Public Sub New(ByVal nstart As String, ByVal ndescrip As String, ByVal ntype As ECUDataType, _
                   ByVal nconv() As Single, ByVal sizex As Integer, ByVal sizey As Integer, _
                   ByVal nform As String, Optional ByVal LogParam As Parameter = Nothing)
        iLogParam = LogParam
        iStart_Address = nstart
        iDescription = ndescrip
        iType = ntype
        ' nconv needs at least three entries.
        iParamConvert = New LinearConversion(nconv(0), nconv(1), nconv(2), nform)
        iSizeX = sizex
        iSizeY = sizey
        iParamDS = Nothing
        Dim bytetypelen As Integer = 1

        'Catch min/max based on pre-known values
        If ntype = ECUDataType.ECUBit Then
            iMin = 0
            iMax = 1
        ElseIf ntype = ECUDataType.ECUSingle Then
            iMin = 0
            iMax = 255
        ElseIf ntype = ECUDataType.ECUDouble Then
            iMin = 0
            iMax = 65535
            bytetypelen = 2
        ElseIf ntype = ECUDataType.ECUSignedSingle Then
            iMin = -128
            iMax = 127
        End If

        ' Parsed after iStart_Address is set, since ComputeNumericAddress reads it.
        NumericValue = ComputeNumericAddress() 
        ECUHardware.Memory.AddBkgdlAddress(NumericValue, SizeX * SizeY * bytetypelen)
    End Sub

    Public Sub New(ByVal nstart As String, ByVal ndescrip As String, ByVal ntype As ECUDataType, _
                   ByRef nConvert As Conversions, ByVal sizex As Integer, ByVal sizey As Integer, _
                   Optional ByVal LogParam As Parameter = Nothing)
        iLogParam = LogParam
        iStart_Address = nstart
        iDescription = ndescrip
        iType = ntype
        iParamConvert = nConvert
        iSizeX = sizex
        iSizeY = sizey
        iParamDS = Nothing
        Dim bytetypelen As Integer = 1

        'Catch min/max based on pre-known values
        If ntype = ECUDataType.ECUBit Then
            iMin = 0
            iMax = 1
        ElseIf ntype = ECUDataType.ECUSingle Then
            iMin = 0
            iMax = 255
        ElseIf ntype = ECUDataType.ECUDouble Then
            iMin = 0
            iMax = 65535
            bytetypelen = 2
        ElseIf ntype = ECUDataType.ECUSignedSingle Then
            iMin = -128
            iMax = 127
        End If

        NumericValue = ComputeNumericAddress()
        ECUHardware.Memory.AddBkgdlAddress(NumericValue, SizeX * SizeY * bytetypelen)
    End Sub


    'Properties for definition of the parameter

    Public Property SizeX() As Integer
        Get
            Return iSizeX
        End Get
        Set(ByVal value As Integer)
            iSizeX = value
        End Set
    End Property

    Public Property SizeY() As Integer
        Get
            Return iSizeY
        End Get
        Set(ByVal value As Integer)
            iSizeY = value
        End Set
    End Property

    Public Property Min() As Integer
        Get
            Return iMin
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property Max() As Integer
        Get
            Return iMax
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property Start_Address() As String
        Get
            Return iStart_Address
        End Get
        Set(ByVal value As String)
            iStart_Address = value
            ' Keeps the numeric address in step with the text. An existing ParamDataStore keeps
            ' the start it read in Initialise.
            NumericValue = ComputeNumericAddress()
        End Set
    End Property

    Public Property Description() As String
        Get
            Return iDescription
        End Get
        Set(ByVal value As String)
            iDescription = value
        End Set
    End Property

    Public Property Type() As ECUDataType
        Get
            Return iType
        End Get
        Set(ByVal value As ECUDataType)
            iType = value
        End Set
    End Property

    Public Property LogParameter() As Parameter
        Get
            Return iLogParam
        End Get

        Set(ByVal value As Parameter)
            iLogParam = value
        End Set
    End Property

    Public Property ParamdataStore() As ParamDataStore
        Get
            'Create the data store on first use
            If iParamDS Is Nothing Then
                ' The store is created and Initialise starts reading memory on first access.
                CreateDataStore()
            End If
            Return iParamDS
        End Get
        Set(ByVal value As ParamDataStore)
            iParamDS = value
        End Set
    End Property

    'Subroutines and functions associated with the Parameter class

    Private Function ComputeNumericAddress() As Integer
        If iStart_Address.Length > 0 Then
            If iStart_Address.Substring(0, 1) = "-" Then
                ' Text is hex with an optional "-" prefix, and empty text gives 0. Text that is
                ' not hex makes Integer.Parse throw.
                ComputeNumericAddress = -Integer.Parse(Start_Address.Substring(1), System.Globalization.NumberStyles.HexNumber)
            Else
                ComputeNumericAddress = Integer.Parse(Start_Address, System.Globalization.NumberStyles.HexNumber)
            End If
        Else
            ComputeNumericAddress = 0
        End If
    End Function

    Public Function GetNumericAddress() As Integer
        Return NumericValue
    End Function

    Public Function GetConversionObject() As Conversions
        Return iParamConvert
    End Function

    Public Function IsParamDataStoreLoaded() As Boolean
        If iParamDS Is Nothing Then
            Return False
        End If
        Return True
    End Function

    'These are parameter database functions
    Public Overridable Sub CreateDataStore() 'Use this to load up the remote and local values from the remote ECU
        ' Repeat calls keep the existing store.
        If iParamDS Is Nothing Then
            iParamDS = New ParamDataStore(Me)
            iParamDS.Initialise()
        End If
    End Sub

End Class
