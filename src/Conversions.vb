''' <summary>
''' Sets what every converter must provide: raw integer to text and to Single, Single back to raw
''' integer, and an InvertRawVal flag.
''' </summary>
Public MustInherit Class Conversions
    Public MustOverride Function ConvertRawToString(ByVal RawValue As Integer) As String
    Public MustOverride Function ConvertRawToNumber(ByVal RawValue As Integer) As Single
    Public MustOverride Function ConvertNumberToRaw(ByVal UnitValue As Single) As Integer
    Public MustOverride Function InvertRawVal() As Boolean
End Class
