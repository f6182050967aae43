''' <summary>
''' Identity conversion: the displayed value is the raw value, with no units, scaling or inversion.
''' </summary>
Public Class UnityConversion
    Inherits Conversions

    Public Sub New()

    End Sub


    'ConvertRawToString: Converts the provided raw data into a string, without units, for display in a parameter edit dialog (as '2' rather than '2 rpm')
    Public Overrides Function ConvertRawToString(ByVal RawValue As Integer) As String
        ' F0 on an integer gives plain digits with no decimals or group separators, so 1234 shows
        ' as "1234".
        Return RawValue.ToString("F0")
    End Function

    'ConvertRawToNumber: Converts the provided number into an float representing raw data. For use in matrix/array equations and in graphing.
    Public Overrides Function ConvertRawToNumber(ByVal RawValue As Integer) As Single
        Return RawValue
    End Function

    'ConvertNumberToRaw: Converts the provided float (representing raw data) back into an number with the appropriate size. For use in matrix/array equations.
    Public Overrides Function ConvertNumberToRaw(ByVal UnitValue As Single) As Integer
        ' Math.Round defaults to banker's rounding (2.5 gives 2, 3.5 gives 4). The Double result
        ' is then narrowed to Integer, so values outside Integer range raise an overflow.
        Return Math.Round(UnitValue)
    End Function

    'InvertRawVal: Returns whether or not the raw values should be inverted for display (e.g. a 10 vs 11 checkbox should be inverted, or a throttle pot (open at 0% and closes on 100%) should be inverted for display.
    Public Overrides Function InvertRawVal() As Boolean
        Return False
    End Function
End Class
