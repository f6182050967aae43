''' <summary>
''' On every write, also copies the value into ECUHardware.BoostScale as a byte and redraws all data
''' grid views, since other displays may depend on it.
''' </summary>
Public Class MaxBoostParamDataStore
    Inherits ParamDataStore

    Public Sub New(ByRef Param As Parameter)
        MyBase.New(Param)
    End Sub

    Public Overrides Sub SetData(PosX As Integer, PosY As Integer, DataValue As Integer)
        MyBase.SetData(PosX, PosY, DataValue)
        ECUHardware.BoostScale = CByte(DataValue)
        'Update all data views in case they are dependent
        Dim DGVList As List(Of ELRALIXDataGridView)
        DGVList = ParameterSpace.Definition.GetAllDGVs()
        For Each DGV In DGVList
            DGV.DisplayAll()
        Next
    End Sub
End Class
