' Holds the parameter definition tree for the selected ECU and answers lookups over it.
' Create_Definition picks a builder from the ECU parameter definition and stores its result in
' iloadedcollection, the one piece of state every other method reads. That collection nests three
' levels: TreeObject groups holding UserObject items, which hold Parameter entries, and each
' lookup walks these levels in nested loops. Create_Definition must run first for most lookups,
' because only IsCollectionLoaded, GetAllDGVs and GetLoadedUserObjects check for Nothing.
' LoadUserObject flags a user object as loaded and builds data stores for its parameters, which
' GetLoadedUserObjects and GetAllDGVs then report on.
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Public Class DefinedObjects
    'This class is used to define parameters which are used within the RAMCODES to add GUI elements.
    'It contains the templates used to construct the parameters
    Public BoostParams As List(Of Parameter)
    ''' <summary>
    ''' Stays Nothing until Create_Definition meets a known definition; an unknown definition leaves
    ''' whatever was here before.
    ''' </summary>
    Private iloadedcollection As Collection = Nothing
    ''' <summary>
    ''' Loaded is set before the parameter lookup, so GetLoadedUserObjects lists this object from
    ''' here on. Parameters are found by name through GetParameters, so user objects sharing a name
    ''' all get their parameters' data stores built.
    ''' </summary>
    Sub LoadUserObject(ByRef User_Object As UserObject)
        User_Object.Loaded = True
        Dim loaded_name As String
        Dim ObjectList As List(Of Parameter) 'instead of collection
        loaded_name = User_Object.Name
        ObjectList = GetParameters(loaded_name)
        User_Object.Name = loaded_name
        For Each param In ObjectList
            'press into action on next foreach
            param.CreateDataStore()
        Next
    End Sub

    ''' <summary>
    ''' A Nothing name returns Nothing without touching the collection; any other name needs a
    ''' loaded definition. The scan never exits early, so with duplicate names the last group wins.
    ''' </summary>
    Function GetTreeObjectByName(ByRef ReqTreeObjStr As String) As Object
        Dim Treeobj As TreeObject
        GetTreeObjectByName = Nothing
        'custom item 'mapping'
        If Not ReqTreeObjStr Is Nothing Then
            For Each Treeobj In iloadedcollection
                If Treeobj.Name = ReqTreeObjStr Then
                    GetTreeObjectByName = Treeobj
                End If
            Next
        End If
        Return (GetTreeObjectByName)
    End Function

    ''' <summary>
    ''' Returns a Boolean boxed as Object, False only while no definition has been built.
    ''' </summary>
    Function IsCollectionLoaded() As Object
        'This function checks that a collection has been loaded
        IsCollectionLoaded = True

        If iloadedcollection Is Nothing Then
            IsCollectionLoaded = False

        End If
        Return (IsCollectionLoaded)
    End Function

    ''' <summary>
    ''' Adds one root node per group, skipping the group named "Data Logger"; throws if no
    ''' definition is loaded.
    ''' </summary>
    Sub PopulateGridTree(ByRef Tree As ELRALIXTreeView)
        Dim objtree As TreeObject
        'Add Tree Name to view

        For Each objtree In iloadedcollection
            If objtree.Name <> "Data Logger" Then
                AddTreeNode(Tree, objtree)
            End If
        Next
    End Sub

    Private Sub AddTreeNode(ByRef Tree As ELRALIXTreeView, ByRef tree_object As TreeObject)
        Dim tree_node As New TreeNode
        Dim mainnode As TreeNode
        Dim obj As UserObject
        mainnode = Tree.Nodes.Add(tree_object.Name)
        mainnode.ImageIndex = 0
        For Each obj In tree_object.Objects
            ' The last root node is mainnode, added just above, so each child lands under the
            ' current group.
            Tree.Nodes.Item(Tree.Nodes.Count - 1).Nodes.Add(obj.Name)
            tree_node = Tree.Nodes(Tree.Nodes.Count - 1).Nodes(Tree.Nodes(Tree.Nodes.Count - 1).Nodes.Count - 1)
            ' Tag carries the UserObject itself, tying the node back to its object.
            tree_node.Tag = obj
            ' Icons: 0 for the group node, 3 for three-dimensional grids, 2 for either
            ' two-dimensional kind, 1 for anything else; SelectedImageIndex matches so the icon
            ' stays the same when selected.
            If obj.Grid = UserObject.GridType.ThreeDGrid Then
                tree_node.ImageIndex = 3
                tree_node.SelectedImageIndex = 3
            ElseIf obj.Grid = UserObject.GridType.TwoDGrid Or obj.Grid = UserObject.GridType.TwoDGridNotContig Then
                tree_node.ImageIndex = 2
                tree_node.SelectedImageIndex = 2
            Else
                tree_node.ImageIndex = 1
                tree_node.SelectedImageIndex = 1
            End If

        Next
    End Sub

    ''' <summary>
    ''' Matches on Description across every group and user object, with no early exit, so the last
    ''' matching parameter wins and Nothing comes back when none match.
    ''' </summary>
    Function GetParameter(ByRef Input_Parameter_Name As String) As Object
        'this function gets a parameter based on its description
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iParam As Parameter

        GetParameter = Nothing
        'scan every object for a match
        For Each iTreeObj In iloadedcollection 'collection of Defined Object types
            For Each iUserObj In iTreeObj.Objects 'Use our own objects collection to add a parameter
                For Each iParam In iUserObj.Objects
                    If iParam.Description = Input_Parameter_Name Then
                        GetParameter = iParam
                    End If
                Next
            Next
        Next
        Return (GetParameter)
    End Function


    ''' <summary>
    ''' Same scan as GetParameter but compares GetNumericAddress; if two parameters share an
    ''' address, the later one in tree order is returned.
    ''' </summary>
    Function GetParameterbyAddress(ByVal Address As Int32) As Object
        'this function gets a parameter based on its address
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iParam As Parameter

        GetParameterbyAddress = Nothing
        'scan every object for a match
        For Each iTreeObj In iloadedcollection 'collection of Defined Object types
            For Each iUserObj In iTreeObj.Objects 'Use our own objects collection to add a parameter
                For Each iParam In iUserObj.Objects
                    If iParam.GetNumericAddress = Address Then
                        GetParameterbyAddress = iParam
                    End If
                Next
            Next
        Next
        Return (GetParameterbyAddress)
    End Function


    ''' <summary>
    ''' Returns an empty list, typed as Object, when no definition is loaded.
    ''' </summary>
    Function GetAllDGVs() As Object
        'Returns a list of DGVs of parameters that are loaded
        Dim iview As ELRALIXView
        Dim iparam As Parameter
        Dim imainobj As TreeObject
        Dim iObj As UserObject
        Dim iDGVList As List(Of ELRALIXDataGridView) = New List(Of ELRALIXDataGridView)

        If Not iloadedcollection Is Nothing Then
            For Each imainobj In iloadedcollection
                For Each iObj In imainobj.Objects
                    For Each iparam In iObj.Objects
                        ' Parameters without a loaded data store have no views to offer and are
                        ' skipped.
                        If iparam.IsParamDataStoreLoaded Then
                            For Each iview In iparam.ParamdataStore.iViewUpdate
                                ' The full runtime type name is compared as a string, so only
                                ' views of exactly this type are collected, not types derived from
                                ' it.
                                If iview.GetType.ToString = "MELTADOR.ELRALIXDataGridView" Then
                                    'its a ELRALIXDataGridView
                                    'get it 
                                    iDGVList.Add(iview)
                                End If
                            Next
                        End If
                    Next
                Next
            Next
        End If

        Return iDGVList
    End Function


    ''' <summary>
    ''' Returns a List(Of Parameter) typed as Object, joining the parameters of every user object
    ''' with this name; the list is empty when none match.
    ''' </summary>
    Function GetParameters(ByRef Input_User_Object_Name As String) As Object
        'this function gets the parameters of a user object based on its name
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iParam As Parameter
        Dim iparamlist As List(Of Parameter) = New List(Of Parameter)

        For Each iTreeObj In iloadedcollection
            For Each iUserObj In iTreeObj.Objects
                If Input_User_Object_Name = iUserObj.Name Then
                    For Each iParam In iUserObj.Objects
                        iparamlist.Add(iParam)
                    Next
                End If
            Next
        Next
        Return iparamlist
    End Function

    ''' <summary>
    ''' Returns a 1-based Collection of user objects that LoadUserObject has flagged; empty when no
    ''' definition is built.
    ''' </summary>
    Function GetLoadedUserObjects() As Object
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iUserObjList As New Collection
        If Not iloadedcollection Is Nothing Then
            For Each iTreeObj In iloadedcollection
                For Each iUserObj In iTreeObj.Objects
                    If iUserObj.Loaded Then
                        iUserObjList.Add(iUserObj)
                    End If
                Next
            Next
        End If
        Return iUserObjList
    End Function

    ''' <summary>
    ''' Same scan as GetParameter but returns the UserObject owning the last parameter whose
    ''' Description matches, or Nothing.
    ''' </summary>
    Function GetParentObjectbyParam(ByRef paramname As String) As Object
        'used in reflecting for previews, this searches for the ownner of the 
        'prameter in question.
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iParam As Parameter
        GetParentObjectbyParam = Nothing
        For Each iTreeObj In iloadedcollection
            For Each iUserObj In iTreeObj.Objects
                For Each iParam In iUserObj.Objects
                    If iParam.Description = paramname Then
                        GetParentObjectbyParam = iUserObj
                    End If
                Next
            Next
        Next
        Return (GetParentObjectbyParam)
    End Function
    ''' <summary>
    ''' Returns the last UserObject with this exact Name across all groups, or Nothing.
    ''' </summary>
    Function GetUserObjectbyName(ByRef objname As String) As Object
        'used in reflecting for previews, this searches for the user object
        'with the name in question.
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        GetUserObjectbyName = Nothing
        For Each iTreeObj In iloadedcollection
            For Each iUserObj In iTreeObj.Objects
                If objname = iUserObj.Name Then
                    GetUserObjectbyName = iUserObj
                End If
            Next
        Next
        Return (GetUserObjectbyName)
    End Function

    ''' <summary>
    ''' Lists every user object in group order whatever its Loaded flag, so a definition must
    ''' already be built.
    ''' </summary>
    Function GetUserObjects() As Object
        Dim iTreeObj As TreeObject
        Dim iUserObj As UserObject
        Dim iUserObjList As New Collection


        For Each iTreeObj In iloadedcollection
            For Each iUserObj In iTreeObj.Objects
                iUserObjList.Add(iUserObj)
            Next
        Next

        Return iUserObjList
    End Function
    ''' <summary>
    ''' Each builder replaces iloadedcollection as a whole, so objects flagged by earlier
    ''' LoadUserObject calls drop out of every lookup.
    ''' </summary>
    Sub Create_Definition()
        Dim tdefinitions As Collection = Nothing
        Select Case ECUHardware.Version.ParamDefinition
            Case ECUVersion.ParamDef.Subaru92_6
                CreateSubaru92_6()
            Case ECUVersion.ParamDef.Impreza97_8
                CreateSubaru97_8()
            Case ECUVersion.ParamDef.Legacy97_8
                CreateLegacy97_8()
            ' Forrester97_8 reuses the Impreza97_8 builder.
            Case ECUVersion.ParamDef.Forrester97_8
                CreateSubaru97_8()
            ' Only the local is cleared here; iloadedcollection keeps its previous value.
            Case Else
                tdefinitions = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' The three builders differ only in the definition class they construct; the empty Collection
    ''' first given to temp_def is replaced by the builder's result.
    ''' </summary>
    Private Sub CreateSubaru92_6()
        Dim temp_def As New Collection
        Dim tsubaru926 As Subaru926
        tsubaru926 = New Subaru926
        temp_def = tsubaru926.Create_Subaru926_Definition
        iloadedcollection = temp_def
    End Sub

    Private Sub CreateSubaru97_8()
        Dim temp_def As New Collection
        Dim tsubaru978 As Subaru978
        tsubaru978 = New Subaru978
        temp_def = tsubaru978.Create_Subaru978_Definition
        iloadedcollection = temp_def
    End Sub

    Private Sub CreateLegacy97_8()
        Dim temp_def As New Collection
        Dim tLegacy978 As Legacy978
        tLegacy978 = New Legacy978
        temp_def = tLegacy978.Create_Legacy97_8_Definition
        iloadedcollection = temp_def
    End Sub


End Class
