''' <summary>
''' Serializable record of a view's tab, name, position, size and type; the empty constructor leaves
''' defaults, the other copies each argument.
''' </summary>
<System.Serializable()>
Public Class ViewData
    Public Tab As Integer
    Public Name As String
    Public Postion As Point
    Public Size As Size
    Public Type As String

    Public Sub New(ByRef iTab As Integer, ByRef iName As String, ByRef iPos As Point, ByRef iSize As Size, ByRef iType As String)
        Me.Tab = iTab
        Me.Name = iName
        Me.Postion = iPos
        Me.Size = iSize
        Me.Type = iType
    End Sub
    Public Sub New()
    End Sub

End Class
