''' <summary>
''' Maps raw integers to boost values on a straight line: value = raw × (ECUHardware.BoostScale ×
''' 10.8375 / 65025) + offset. The scale is recomputed on every call, and the offset is fixed at
''' construction. ConvertNumberToRaw reverses the mapping and rounds the result, and InvertRawVal
''' always returns False.
''' </summary>
Public Class BoostConversion
    Inherits Conversions

    Private OffsetConvert As Single

    Public Sub New(ByVal iOffset As Single)
        MyBase.New()
        OffsetConvert = iOffset
    End Sub

    Public Overrides Function ConvertRawToString(ByVal RawValue As Integer) As String
        Dim ResultNumber As Double
        Dim Scaler As Double
        Scaler = (ECUHardware.BoostScale * 10.8375 / 65025)
        ResultNumber = (RawValue * Scaler) + OffsetConvert
        Return (ResultNumber.ToString("F2"))
    End Function

    Public Overrides Function ConvertRawToNumber(ByVal RawValue As Integer) As Single
        Dim ResultNumber As Double
        Dim Scaler As Double
        Scaler = (ECUHardware.BoostScale * 10.8375 / 65025)
        ResultNumber = (RawValue * Scaler) + OffsetConvert
        Return (CSng(ResultNumber))
    End Function

    Public Overrides Function ConvertNumberToRaw(ByVal UnitValue As Single) As Integer
        Dim ResultNumber As Double
        Dim Scaler As Double
        Scaler = (ECUHardware.BoostScale * 10.8375 / 65025)
        ' Math.Round without a mode rounds halves to even, so a quotient of 2.5 gives raw 2 and
        ' 3.5 gives raw 4.
        ResultNumber = Math.Round((UnitValue - OffsetConvert) / Scaler)
        Return (CInt(ResultNumber))
    End Function

    Public Overrides Function InvertRawVal() As Boolean
        Return (False)
    End Function

End Class
