Option Explicit On

''' <summary>
''' The object type is fixed at construction, and the grid, graph and list presentation is derived
''' from it once.
''' </summary>
Public Class UserObject
    Inherits TreeObject

    'The type of user object
    Private iUserObjectType As UserObjectType                               'The user object input on instantiation
    Private iGrid As GridType                                               'Grid to displayed views
    Public Enum UserObjectType
        ThreeDMap
        TwoDArray
        OneDValue
        TwoDNonContig
        OneDCollection
        List
        Chkbox
        LoggerList
        LoggerTable
        SSMErrorList
        LogParam
        ByteSelList
    End Enum
    Public Enum GridType
        ThreeDGrid
        TwoDGrid
        TwoDGridNotContig
        OneDGrid
        OneDColln
        LogGauge
        ErrList
        ByteSelList
        None
    End Enum

    Private iGraph As GraphType                                             'Graph type for displayed views
    Public Enum GraphType
        ThreeDGraph
        TwoDGraph
        TwoDGraphNotContig
        TwoDLog
        None
    End Enum

    Private iList As ListType                                               'The method by which the objects are listed
    Public Enum ListType
        List
        Chkbox
        LogList
        LogTable
        None
    End Enum


    'This indicates whether this object has been previously loaded to a
    'view.  A bit inefficient as each object only has 1 view, but allows
    'multiple views to be implemented at a later date.
    Private iViewColln As Collection
    Private iLoaded As Boolean

    Public ReadOnlyObj As Boolean

    ''' <summary>
    ''' ReadOnlyObj defaults to False, so objects are editable unless the caller says otherwise.
    ''' </summary>
    Public Sub New(ByVal nname As String, ByVal UserObjectType As UserObjectType, Optional ByVal ReadOnlyObjPara As Boolean = False)

        'Run the constructor in the base class
        MyBase.New(nname)

        ReadOnlyObj = ReadOnlyObjPara
        iUserObjectType = UserObjectType
        iViewColln = New Collection
        iLoaded = False

        'Set up grid and graph type for the user specified object type
        Select Case iUserObjectType
            Case UserObjectType.ThreeDMap
                iGrid = GridType.ThreeDGrid
                iGraph = GraphType.ThreeDGraph
                iList = ListType.None

            Case UserObjectType.TwoDArray
                iGrid = GridType.TwoDGrid
                iGraph = GraphType.TwoDGraph
                iList = ListType.None

            Case UserObjectType.OneDValue
                iGrid = GridType.OneDGrid
                iGraph = GraphType.None
                iList = ListType.None

            Case UserObjectType.TwoDNonContig
                iGrid = GridType.TwoDGridNotContig
                iGraph = GraphType.TwoDGraphNotContig
                iList = ListType.None

            ' OneDCollection is the only type given both a grid and a list.
            Case UserObjectType.OneDCollection
                iGrid = GridType.OneDColln
                iGraph = GraphType.TwoDGraphNotContig
                iList = ListType.List

            Case UserObjectType.List
                iGrid = GridType.None
                iGraph = GraphType.None
                iList = ListType.List

            Case UserObjectType.Chkbox
                iGrid = GridType.None
                iGraph = GraphType.None
                iList = ListType.Chkbox

            Case UserObjectType.LoggerList
                iGrid = GridType.None
                iGraph = GraphType.None
                iList = ListType.LogList

            Case UserObjectType.LoggerTable
                iGrid = GridType.None
                iGraph = GraphType.None
                iList = ListType.LogTable

            Case UserObjectType.SSMErrorList
                iGrid = GridType.ErrList
                iGraph = GraphType.None
                iList = ListType.None

            Case UserObjectType.LogParam
                iGrid = GridType.LogGauge
                iGraph = GraphType.TwoDLog
                iList = ListType.None

            Case UserObjectType.ByteSelList
                iGrid = GridType.ByteSelList
                iGraph = GraphType.None
                iList = ListType.None

        End Select
    End Sub

    'Grid for this object
    Public Property Grid() As GridType
        Get
            Return iGrid
        End Get
        Set(ByVal vNewValue As GridType)
        End Set
    End Property

    'Object type for this treeobject
    Public Property Type()
        Get
            Return iUserObjectType
        End Get
        Set(ByVal vNewValue)
        End Set
    End Property

    'Graph type for this object - e.g. 3d Graph, 2d Graph, etc
    Public Property Graph() As GraphType
        Get
            Return iGraph
        End Get
        Set(ByVal vNewValue As GraphType)
        End Set
    End Property

    'List type for this object - 0: List
    Public Property List() As ListType
        Get
            Return iList
        End Get
        Set(ByVal vNewValue As ListType)
        End Set
    End Property

    'Add a parameter to the specified collection
    Public Overloads Sub Add(ByRef nobj As Parameter)
        'Add this new object to a treeobject collection
        iObjColln.Add(nobj)
    End Sub

    'Add a View to the ViewColln
    Public Sub AddView(ByRef View As System.Windows.Forms.Form)
        ' There is no duplicate check, so the same form added twice is stored twice.
        iViewColln.Add(View)
    End Sub

    'Delete a view
    Public Sub DeleteView(ByRef vu As System.Windows.Forms.Form)
        ' Views are matched by form type name, not by instance. Only the last match is removed,
        ' and ind stays 0 when nothing matches, so nothing is removed.
        Dim ind As Integer
        Dim i As Integer
        For i = 1 To iViewColln.Count

            If iViewColln.Item(i).GetType.Name = vu.GetType.Name Then
                ind = i
            End If
        Next
        If ind Then iViewColln.Remove(ind)
    End Sub

    Public Property Loaded() As Boolean
        Get
            Return iLoaded
        End Get
        Set(ByVal vNewValue As Boolean)
            iLoaded = vNewValue
        End Set
    End Property

    'IsGridLoaded - Returns true if a grid window is currently open viewing this object
    Public Function IsGridLoaded()
        ' The result is an untyped Object holding a Boolean, and it is True if any stored view is
        ' a GridViewObject.
        Dim vu As Object

        IsGridLoaded = False
        For Each vu In iViewColln
            If TypeOf (vu) Is GridViewObject Then
                IsGridLoaded = True
            End If
        Next vu
    End Function

    'GetGrid - Returns the window object for the grid window
    Public Function GetGrid()
        ' Returns the last GridViewObject found, or Nothing when no grid view is stored.
        Dim vu As Object

        GetGrid = Nothing
        For Each vu In iViewColln
            If TypeOf (vu) Is GridViewObject Then
                GetGrid = vu
            End If
        Next vu
    End Function

    'IsGraphLoaded - Returns true if a graph window is currently open viewing this object
    Public Function IsGraphLoaded()
        ' The result is an untyped Object holding a Boolean, and it is True if any stored view is
        ' a ELRALIXChartView.
        Dim vu As Object

        IsGraphLoaded = False
        For Each vu In iViewColln
            If TypeOf (vu) Is ELRALIXChartView Then
                IsGraphLoaded = True
            End If
        Next vu
    End Function

End Class
