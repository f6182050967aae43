Public Class TreeObject

    'Name of this treeobject
    Private iName As String

    'Object collection of this treeobject
    Protected iObjColln As Collection

    'Default new routine, which sets up the treeobject
    Public Sub New(ByVal nname As String)
        'Set up the treeobject
        iName = nname
        ' A VB Collection, indexed from 1. Subclasses add to it directly, so it can hold more than
        ' UserObject items.
        iObjColln = New Collection
    End Sub

    Public Overridable Sub Add(ByRef nobj As UserObject)
        'Add this new object to the object collection
        iObjColln.Add(nobj)
    End Sub

    'Name property
    Public Property Name() As String
        Get
            Return iName
        End Get
        Set(ByVal vNewValue As String)
            iName = vNewValue
        End Set
    End Property

    'Child objects
    Public Property Objects() As Collection
        Get
            Return iObjColln
        End Get
        Set(ByVal vNewValue As Collection)
        End Set
    End Property

End Class
