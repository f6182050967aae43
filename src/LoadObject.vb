''' <summary>
''' Reads a saved parameter file into a list of named objects, each holding named parameters with
''' integer matrices, and later writes chosen objects into the live parameter definition. The
''' constructor reads the whole file: ConnectToFile checks the two header lines, then
''' ReadThroughFile dispatches each line on its first word. It builds LoadingUserObject and
''' LoadingUserParameter entries while numeric rows collect in iMat until the next parameter or the
''' end of the file claims them. CheckValidity then compares shapes against the definition. Callers
''' read GetObjectNames and GetObjectFlags, parallel lists in file order, before calling Load.
''' </summary>
Public Class LoadObject

    Public Valid As Boolean = False

    Private iFilename As String = ""
    Private iStream As IO.StreamReader
    ''' <summary>
    ''' Set only by a recognised Definition: line, which is also the only thing that sets Valid to
    ''' true.
    ''' </summary>
    Private iECUtypedef As ECUVersion.ParamDef = ECUVersion.ParamDef.Unknown
    Private iUserObjectLoadList As New List(Of LoadingUserObject)
    ''' <summary>
    ''' Rows read for the current parameter; reset with ReDim iMat(-1) after each hand-over, so
    ''' Length 0 means no rows are pending.
    ''' </summary>
    Private iMat As Integer()()
    ''' <summary>
    ''' Cleared when the file's definition becomes the active one, so Setpdsdata then writes without
    ''' undo entries.
    ''' </summary>
    Private bIncludeUndo As Boolean = True

    Public ReadOnly Property ECUTypeDef
        Get
            Return iECUtypedef
        End Get
    End Property

    Public Sub New(ByRef Filename As String)
        iFilename = Filename

        ' ReDim to -1 gives a zero-length array rather than Nothing, so the Length checks work
        ' before any row has been read.
        ReDim iMat(-1)

        ReadThroughFile()
    End Sub

    Public Sub Load(ByRef Objectnames As List(Of String))
        For Each FoundObject In Objectnames
            For Each LoadUserObject In iUserObjectLoadList
                If LoadUserObject.Name = FoundObject Then
                    Dim DefUserObject As UserObject = ParameterSpace.Definition.GetUserObjectbyName(FoundObject)
                    If Not DefUserObject.Loaded Then
                        ParameterSpace.Definition.LoadUserObject(DefUserObject)
                    End If
                    ' Matching is by the definition parameter's Description against the name read
                    ' from the file; the Valid flags are not consulted here.
                    Dim DefUserParams As List(Of Parameter) = ParameterSpace.Definition.GetParameters(DefUserObject.Name)
                    For Each Param In DefUserParams
                        Dim ParamDS As ParamDataStore = Param.ParamdataStore
                        For Each LoadUserParam As LoadingUserParameter In LoadUserObject.Params
                            If Param.Description = LoadUserParam.Name Then
                                Setpdsdata(ParamDS, LoadUserParam.Data)
                            End If
                        Next
                    Next
                End If
            Next
        Next
    End Sub

    Private Sub Setpdsdata(NewPDS As ParamDataStore, LoadData As Integer()())
        Dim iX As Integer = 0
        Dim iY As Integer = 0
        Dim DataRow() As Integer
        Dim DataPt As Integer
        Dim PosX As Integer

        ' Wrapping all the SetData calls in one undo command lets a whole parameter be reverted in
        ' one step.
        If bIncludeUndo Then NewPDS.CreateUndoCommand()

        For PosY = 0 To LoadData.Length - 1
            DataRow = LoadData(PosY)
            ' Each row is one Y index and each value in it one X index, so LoadData(1)(3) lands at
            ' X 3, Y 1; iX restarts at 0 for every row.
            For PosX = 0 To DataRow.Length - 1
                iY = PosY
                DataPt = DataRow(PosX)
                NewPDS.SetData(iX, iY, DataPt)
                iX += 1
            Next
            iX = 0
        Next

        If bIncludeUndo Then NewPDS.FinishUndoCommand(" Page Load")

        ' Views refresh once, after the whole matrix has been written, rather than once per cell.
        NewPDS.UpdateAttachedViews()
    End Sub

    Public Function ConnectToFile() As Boolean
        Dim ValidFile As Boolean = False

        Try
            ' The reader stays open for ReadThroughFile, which closes it once the file is read; an
            ' invalid header closes it here.
            iStream = New IO.StreamReader(iFilename)
            ValidFile = True
        Catch ex As Exception
            MsgBox("Cannot Open File", vbOKOnly, "ELRALIX Live Mapping Utility")
            ValidFile = False
        End Try

        If ValidFile Then
            ValidFile = False

            Try
                Dim inpline As String
                inpline = iStream.ReadLine
                ' At end of file ReadLine returns Nothing, which compares unequal, so an empty or
                ' one-line file is rejected.
                If String.Compare(inpline, "ELRALIX Parameter File") = 0 Then
                    inpline = iStream.ReadLine
                    If String.Compare(inpline, "Version: 1.0") = 0 Then
                        ValidFile = True
                    End If
                End If
            Catch ex As Exception
                ValidFile = False
            End Try
            If Not ValidFile Then
                iStream.Close()
                MsgBox("Not an ELRALIX Parameter File", vbOKOnly, "ELRALIX Live Mapping Utility")
            End If
        End If
        Return ValidFile
    End Function

    Public Sub ReadThroughFile()
        Dim Compatible As Boolean

        If ConnectToFile() Then
            Compatible = True 'Will assume compatible and check for compatibility
            Dim inpline As String = iStream.ReadLine
            If Compatible Or Valid Then
                Compatible = False
                While Not inpline Is Nothing
                    If inpline <> "" Then
                        ' Only the first word selects the case; Remove then strips that keyword
                        ' and one space, so "Object: Fuel Map" passes "Fuel Map" intact.
                        Dim Words() As String = inpline.Split(" ")
                        Select Case Words(0)
                            Case "ELRALIXVersion:"
                                ECUHardware.Version.SetOfflineElralixVersion(Words(1))
                                ' An exact match on this one version string also sets the
                                ' MotorSport flag.
                                If Words(1) = "0.253" Then ECUHardware.MotorSport = True
                                ' Uses iECUtypedef, so the Definition: line must come before
                                ' ELRALIXVersion: for the file's definition to become active.
                                If ECUHardware.Version.ParamDefinition = ECUVersion.ParamDef.Unknown Then
                                    ECUHardware.Version.ParamDefinition = iECUtypedef
                                    Form1.NotifyMemoryInitialised(ParameterSpace.AppRunMode.OfflineMapping)
                                    bIncludeUndo = False
                                End If
                            Case "SSMVersion:"
                                ECUHardware.Version.SetOfflineSsmVersion(Words(1))
                            Case "Object:"
                                GetUserObjectListFromFile(inpline.Remove(0, Words(0).Length + 1))
                            Case "Parameter:"
                                GetParamListFromFile(inpline.Remove(0, Words(0).Length + 1))
                            Case "Definition:"
                                GetEcuTypeFromFile(inpline.Remove(0, Words(0).Length + 1))
                            Case Else
                                ' Numeric rows are kept only after a recognised Definition: line
                                ' has set Valid; rows before it are dropped.
                                If Me.Valid Then
                                    GetNumbersFromFile(inpline)
                                End If
                        End Select
                    End If
                    inpline = iStream.ReadLine
                End While
            End If
            iStream.Close()
        End If

        If Valid Then
            ' The final parameter's rows are still in iMat, since only a following Parameter: line
            ' hands rows over; Last needs at least one Object: line followed by a Parameter: line,
            ' or it throws.
            Dim LastObject As LoadingUserObject = iUserObjectLoadList.Last
            Dim LastParam As LoadingUserParameter = LastObject.Params.Last
            LastParam.Data = iMat
            CheckValidity()
        End If
    End Sub

    ''' <summary>
    ''' Names come back in file order; GetObjectFlags returns each object's flag at the same index.
    ''' </summary>
    Public Function GetObjectNames()
        Dim ObjNames As New List(Of String)
        For Each UserObj In iUserObjectLoadList
            ObjNames.Add(UserObj.Name)
        Next
        Return ObjNames
    End Function

    Public Function GetObjectFlags()
        Dim objectflags As New List(Of Boolean)
        For Each UserObj In iUserObjectLoadList
            objectflags.Add(UserObj.Valid)
        Next
        Return objectflags
    End Function

    Private Sub CheckValidity()
        For Each UserObj In iUserObjectLoadList
            If UserObj.Valid Then
                For Each Param In UserObj.Params
                    For Each DefParam As Parameter In ParameterSpace.Definition.GetParameters(UserObj.Name)
                        If DefParam.Description = Param.Name Then
                            'Parameter has a match so check the row count
                            If Not (Param.Data.GetLength(0) = DefParam.SizeY) Then
                                Param.Valid = False
                            End If
                        End If
                    Next
                    ' A parameter that matched nothing in the definition keeps the False it was
                    ' given during parsing, so it also invalidates its object.
                    If Not Param.Valid Then UserObj.Valid = False
                Next
            End If
        Next
    End Sub

    Private Sub GetEcuTypeFromFile(ByRef line As String)
        Dim TempType As ECUVersion.ParamDef = ECUVersion.ParamDef.Unknown
        Try
            ' Enum.Parse is case-sensitive and throws on an unknown name, which leaves TempType at
            ' Unknown so Valid stays false.
            TempType = [Enum].Parse(GetType(ECUVersion.ParamDef), line)
        Catch
            MsgBox("Not a recognised ELRALIX file")
        End Try
        If Not TempType = ECUVersion.ParamDef.Unknown Then
            iECUtypedef = TempType
            Valid = True
        End If
    End Sub

    Private Sub GetUserObjectListFromFile(ByRef line As String)
        Dim UserObject As New LoadingUserObject(line)
        For Each Obj As UserObject In ParameterSpace.Definition.GetUserObjects
            ' Objects absent from the definition are still listed with Valid False, so their rows
            ' are still parsed and flagged.
            If String.Equals(line, Obj.Name) Then
                UserObject.Valid = True
            End If
        Next
        iUserObjectLoadList.Add(UserObject)
    End Sub

    Private Function GetLastParameter()
        Dim LastObj As LoadingUserObject = iUserObjectLoadList.Last
        Dim LastParam As LoadingUserParameter
        If LastObj.Params.Count = 0 Then
            ' Right after an Object: line the new object has no parameters yet, so pending rows
            ' belong to the previous object's last parameter; this index needs at least two
            ' objects.
            Dim LastEmptyObj As LoadingUserObject = iUserObjectLoadList(iUserObjectLoadList.Count - 2)
            LastParam = LastEmptyObj.Params.Last
        Else
            LastParam = LastObj.Params.Last
        End If
        Return LastParam
    End Function

    Private Sub GetParamListFromFile(ByRef line)
        Dim LoadingUserParameter As New LoadingUserParameter(line)
        Dim LastLoadingUserObject As LoadingUserObject = iUserObjectLoadList.Last

        'Seems a parameter has been found see if there is a previous set of data to save
        If iMat.Length > 0 Then
            'Copy values into the previous parameter before creating a new one
            With CType(GetLastParameter(), LoadingUserParameter)
                ' The pending rows are stored before the new parameter is added, so
                ' GetLastParameter still returns the parameter they were read under.
                .Data = iMat
                ReDim iMat(-1)
            End With
        End If

        'Check to see if we have recognised the parameter from the definition

        With LastLoadingUserObject
            For Each FoundParam As Parameter In ParameterSpace.Definition.GetParameters(iUserObjectLoadList.Last.Name)
                If Object.Equals(line, FoundParam.Description) Then
                    'Cannot be invalid if a match is found in this case
                    LoadingUserParameter.Valid = True
                End If
            Next
        End With

        LastLoadingUserObject.Params.Add(LoadingUserParameter)
    End Sub

    Private Sub GetNumbersFromFile(ByRef line As String)
        Dim LastUserParameter As LoadingUserParameter = GetLastParameter()
        Dim UserParameter As Parameter = ParameterSpace.Definition.GetParameter(LastUserParameter.Name)
        If Not UserParameter Is Nothing Then
            Dim Words() As String = line.Split(",")
            Dim i As Integer = 0

            ' A line whose first field is not numeric is ignored entirely.
            If IsNumeric(Words(0)) Then
                Dim ThisLineMat() As Integer
                ReDim ThisLineMat(-1)
                For Each word As String In Words
                    ' i counts every field, so a blank between values leaves a 0 at that position
                    ' while trailing blanks add nothing: "5,,7," gives {5, 0, 7}.
                    If Not word.Trim() = "" Then
                        ReDim Preserve ThisLineMat(i)
                        Dim ImportNumber As Integer = Convert.ToInt32(word)
                        ' Out-of-range values are still stored; they only mark the parameter
                        ' invalid.
                        If ImportNumber < UserParameter.Min Or ImportNumber > UserParameter.Max Then
                            LastUserParameter.Valid = False
                        End If
                        ThisLineMat(i) = ImportNumber
                    End If
                    i += 1
                Next
                If Not ThisLineMat.Length = UserParameter.SizeX Then
                    LastUserParameter.Valid = False
                End If
                ' ReDim Preserve to the old Length grows the array by one, and the row goes into
                ' that new last slot.
                ReDim Preserve iMat(iMat.Length)
                iMat(iMat.Length - 1) = ThisLineMat
            End If
        Else
            ' A name with no definition parameter marks the parameter invalid, and none of its
            ' rows are kept.
            LastUserParameter.Valid = False
        End If
    End Sub

End Class
