''' <summary>
''' Converts between raw integer values and scaled numbers using value = raw × scale + offset +
''' recip ÷ raw. ConvertRawToString and ConvertRawToNumber share this forward formula, differing
''' only in the string format applied. ConvertNumberToRaw inverts it through either the scale term
''' or the reciprocal term.
''' </summary>
Public Class LinearConversion
    Inherits Conversions

    Private ScaleConvert As Single
    Private OffsetConvert As Single
    Private RecipConvert As Single
    Private FormatConvert As String
    Public Sub New(iScale As Single, iOffset As Single, iRecip As Single, iFormat As String)
        ScaleConvert = iScale
        OffsetConvert = iOffset
        RecipConvert = iRecip
        FormatConvert = iFormat

        'Sanity check, if we only have offset for scale and recip
        If iScale = 0 And iRecip = 0 Then
            ' With both scale and recip at zero, every raw value would map to the offset, so scale
            ' 1 makes it a plain offset conversion.
            ScaleConvert = 1
        End If
    End Sub

    Public Overrides Function ConvertRawToString(RawValue As Integer) As String
        Dim NewVal As Double
        NewVal = RawValue * ScaleConvert + OffsetConvert
        ' A zero raw value cannot divide recip, so recip is added as is; e.g. scale 0, offset 0,
        ' recip 100: raw 4 gives 25 and raw 0 gives 100.
        If RawValue <> 0 Then
            NewVal = NewVal + (RecipConvert / RawValue)
        Else
            NewVal = NewVal + RecipConvert
        End If
        Return NewVal.ToString(FormatConvert)
    End Function

    Public Overrides Function ConvertRawToNumber(RawValue As Integer) As Single
        Dim NewVal As Double
        NewVal = RawValue * ScaleConvert + OffsetConvert
        If RawValue <> 0 Then
            NewVal = NewVal + (RecipConvert / RawValue)
        Else
            NewVal = NewVal + RecipConvert
        End If
        Return NewVal
    End Function

    Public Overrides Function ConvertNumberToRaw(UnitValue As Single) As Integer
        Dim ReturnVal As Integer
        ' A nonzero scale is inverted on its own, ignoring recip; Math.Round rounds halves to
        ' even, so scale 0.5, offset 10, value 11.25 gives 2.5, then 2.
        If ScaleConvert <> 0 Then
            ReturnVal = Math.Round((UnitValue - OffsetConvert) / ScaleConvert)
        ElseIf Math.Abs(UnitValue - OffsetConvert) < 0.0000001 Then
            ReturnVal = RecipConvert
        Else
            ReturnVal = Math.Round(RecipConvert / (UnitValue - OffsetConvert))
        End If
        Return ReturnVal
    End Function

    Public Overrides Function InvertRawVal() As Boolean
        InvertRawVal = False
        If RecipConvert <> 0 Then InvertRawVal = True
    End Function

    Function Inverted()
        Inverted = False
        If RecipConvert <> 0 Then Inverted = True
    End Function
End Class
