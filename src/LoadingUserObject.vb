''' <summary>
''' Named object read from a file, with its parameters and validity flag.
''' </summary>
Public Class LoadingUserObject
    Public Name As String = ""
    Public Params As New List(Of LoadingUserParameter)
    Public Valid As Boolean = False

    Sub New(InpName As String)
        Name = InpName
    End Sub
End Class
