''' <summary>
''' Fixed one-by-one parameter with a set description and type; the ntype argument is not used, and
''' CreateDataStore builds its store only once.
''' </summary>
Public Class MaxBoostParameter
    Inherits Parameter

    Sub New(nstart As String, ntype As ECUDataType, nconv As Conversions)
        MyBase.New(nstart, "Maximum Required Boost (bar)", ECUDataType.ECUSingle, nconv, 1, 1, Nothing)
    End Sub

    Public Overrides Sub CreateDataStore()
        If iParamDS Is Nothing Then
            iParamDS = New MaxBoostParamDataStore(Me)
            iParamDS.Initialise()
        End If
    End Sub
End Class
