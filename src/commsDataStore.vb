''' <summary>
''' The displayed map is this parameter's data plus SecondParameter's data, combined through a
''' DualParamDataStore.
''' </summary>
Public Class DualParameter
    Inherits Parameter

    'This class adds a secondary parameter to provide a masked addition to the base Parameter act as a data source for the 
    ' UI.  It therefore overrides the CreateDataStore command to create a DualParamDataStore object.  The Base class does
    ' not register an instance of itself as a viewer, so this class is NOT registered to view the DateStore updates, so
    ' the UIViewer/ParamterUI interfacing is changed to view the new DataStoreObject

    'Although I envision options like Masked additions, masked multiplications, masked selections, etc on this, I'll only sum the two.
    ' So no need to save the SecondParameter option choice, as the values are just summed.
    ' This would be stupid if the Masking was a masked data exchange, ala RRTMS implementation.

    'The view selector (a logical selection between the primary one, secondary one, or the result) should select the
    ' relevant base object to create the ParamDataStore for the DisplayUIViewer factory.
    ' This DualParameter picks up the necessaires and implements it.


    Private DualParam As Parameter

    Public Sub New(ByVal nstart As String, ByVal ndescrip As String, ByVal ntype As Parameter.ECUDataType, ByRef nConvert As Conversions, ByVal sizex As Integer, ByVal sizey As Integer, ByRef SecondParameter As Parameter, Optional ByVal LogParam As Parameter = Nothing)
        MyBase.New(nstart, ndescrip, ntype, nConvert, sizex, sizey, LogParam)
        DualParam = SecondParameter
    End Sub

    Public Overrides Sub CreateDataStore()
        ' The second store is created first, because the combined store reaches it through
        ' ParamdataStore for views, loading and data. It is called on every call, even when the
        ' combined store already exists.
        DualParam.CreateDataStore()
        ' The combined store is built once and kept on later calls.
        If iParamDS Is Nothing Then
            iParamDS = New DualParamDataStore(Me, DualParam, DualParamDataStore.CombineOperation.OperationSum)
            iParamDS.Initialise()
        End If
    End Sub


End Class

Public Class DualParamDataStore
    Inherits ParamDataStore
    'Class created to allow the Param Data Store interface to provide a mask overlay to a parameter, such that the data for
    ' display on screen is the controller parameter be overridden with a mask.
    'Concept taken from CMS, but implementation will take a variety of methods

    'The two parameters are simply added together to create a display dataset in this particular implementation.
    'I am going to model this as an addition, as such a masking approach could also be used for other contingency options such as multiplication or replacement

    'This modelling system is a really short term solution, and I'll probably want to model an extensive system in future that is an offline never ending save with various levels.
    'This is so rubbish.....
    'Particularly if I want to implement a non-linear fix, and solve constraint equations across the table - this attempt at masking is just going to break.

    '**  ohh, prime opportunity for delegates here.....      Added a "test version of the GetData call"


    Public Enum CombineOperation
        OperationSum
        OperationMultiply
    End Enum

    Private DualParameter As Parameter
    Private CombineMethod As CombineOperation

    Public Sub New(ByRef iParam As Parameter, ByRef SecondParam As Parameter, Optional ByVal MapCombineMethod As CombineOperation = CombineOperation.OperationSum)
        MyBase.New(iParam)
        DualParameter = SecondParam
        CombineMethod = MapCombineMethod
    End Sub

    ''' <summary>
    ''' Views are registered with both stores, so an update to either part redraws the combined
    ''' view. DeleteView must stay paired with this.
    ''' </summary>
    Public Overrides Sub AddView(ByRef View As ELRALIXView)
        'Spider view registrations down to the two datastores
        MyBase.AddView(View)
        DualParameter.ParamdataStore.AddView(View)
    End Sub

    Public Overrides Sub DeleteView(ByRef View As ELRALIXView)
        MyBase.DeleteView(View)
        DualParameter.ParamdataStore.DeleteView(View)
    End Sub

    ''' <summary>
    ''' Combined data counts as loaded, or synced, only when both parts are.
    ''' </summary>
    Public Overrides Function IsDataLoaded() As Boolean
        Return MyBase.IsDataLoaded And DualParameter.ParamdataStore.IsDataLoaded
    End Function

    ''' <summary>
    ''' Sums the two stores with no clamping: 100 and -20 show 80. Under VB's default overflow
    ''' checking, an Integer overflow raises OverflowException.
    ''' </summary>
    Public Overrides Function GetData(ByVal PosX As Integer, ByVal PosY As Integer) As Integer
        If CombineMethod = CombineOperation.OperationSum Then
            Return MyBase.GetData(PosX, PosY) + DualParameter.ParamdataStore.GetData(PosX, PosY)
        ElseIf CombineMethod = CombineOperation.OperationMultiply Then
            Return MyBase.GetData(PosX, PosY) * DualParameter.ParamdataStore.GetData(PosX, PosY)
        End If
        Return 0
    End Function

    Public Overrides Function IsDataSynced(ByVal PosX As Integer, ByVal PosY As Integer) As Boolean
        Return MyBase.IsDataSynced(PosX, PosY) And DualParameter.ParamdataStore.IsDataSynced(PosX, PosY)
    End Function

    'Communication between the datastore and the views is setout in such a way that the dual parameter 'wraps'
    ' the two parameter datastores, such that they respond as if to a view-level.
    'This means that the signals regarding updates to data that trigger screen redraws originate from the 
    ' deeper DS and pass up to the dual level....

    Public Overrides Sub UpdateAttachedViews()
        ' Both stores notify their views, so a view added through AddView hears from each.
        MyBase.UpdateAttachedViews()
        DualParameter.ParamdataStore.UpdateAttachedViews()
    End Sub


    'Concepts for this masking system.  The masking acts as an intermediate DS between the master parameter and its UI view
    'This probably matches one to many possibility.

End Class
