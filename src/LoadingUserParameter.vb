''' <summary>
''' Named parameter read from a file, with its row matrix and validity flag.
''' </summary>
Public Class LoadingUserParameter
    Public Name As String = ""
    Public Data As Integer()()
    Public Valid As Boolean = False

    Sub New(InpName As String)
        Name = InpName
    End Sub
End Class
