Imports System.Drawing
Public MustInherit Class ColourScheme
    ' The range specifies the range over which the colour blend goes from blue to red, above and below this
    ' range buckets are filled with pure blue and pure red
    Public MustOverride Function GetScalingColour(ByVal ScaleValue As Integer, ByVal MinimumValue As Integer, ByVal Range As Integer) As System.Drawing.Color
    ''' <summary>
    ''' Fixed highlight colours for sync, trail, trace and mark cells.
    ''' </summary>
    Public MustOverride Function GetSyncColour() As System.Drawing.Color
    Public MustOverride Function GetTrailColour() As System.Drawing.Color
    Public MustOverride Function GetTraceColour() As System.Drawing.Color
    Public MustOverride Function GetMarkColour() As System.Drawing.Color
    ''' <summary>
    ''' Returns a text colour chosen to stay readable on the given background.
    ''' </summary>
    Public MustOverride Function GetFontColour(ByRef BackgndColour As System.Drawing.Color) As System.Drawing.Color
End Class
