' Supplies fixed display colours, derives a cell colour from a value's position in a range, and
' picks a text colour from background brightness.
Imports Microsoft.VisualBasic
Imports System.Drawing
Public Class DefaultColScheme
    Inherits ColourScheme

    Public Overrides Function GetScalingColour(ByVal ScaleValue As Integer, ByVal MinimumValue As Integer, ByVal Range As Integer) As System.Drawing.Color
        Dim iColSetting As Integer
        ' At or above MinimumValue + Range, or whenever Range is 0, the colour is full green;
        ' below MinimumValue the clamp gives full red. For example, minimum 10, range 100 and
        ' value 60 give 255 × 50 / 100 = 127.5, which CInt rounds to 128, producing RGB (127, 128,
        ' 0).
        If (ScaleValue - MinimumValue) >= Range Or Range = 0 Then
            iColSetting = 255
        ElseIf (Range = 0) Then
            iColSetting = 255
        Else
            iColSetting = CInt(255 * (ScaleValue - MinimumValue) / Range)
        End If

        iColSetting = Math.Min(Math.Max(iColSetting, 0), 255)
        Return (System.Drawing.Color.FromArgb(255 - iColSetting, iColSetting, 0))
    End Function

    Public Overrides Function GetSyncColour() As System.Drawing.Color
        Return (Color.FromArgb(255, 0, 255))
    End Function

    Public Overrides Function GetTrailColour() As System.Drawing.Color
        Return (Color.Cyan)
    End Function

    Public Overrides Function GetTraceColour() As System.Drawing.Color
        Return (Color.Blue)
    End Function

    Public Overrides Function GetMarkColour() As System.Drawing.Color
        Return (Color.FromArgb(255, 255, 0))
    End Function

    Public Overrides Function GetFontColour(ByRef BackgndColour As System.Drawing.Color) As System.Drawing.Color
        Dim dBrightness As Single
        ' A weighted brightness above 0.3 picks black text: pure green scores 0.5 and gets black,
        ' while pure blue scores 0.11 and gets white.
        dBrightness = (BackgndColour.R * 0.39 + BackgndColour.G * 0.5 + BackgndColour.B * 0.11) / 255.0
        If (dBrightness > 0.3) Then
            Return (Color.Black)
        End If
        Return (Color.White)
    End Function

End Class
