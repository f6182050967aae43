' STAND-IN for System.Windows.Forms.DataVisualization.Charting, whose Mono build throws
' NotImplementedException from Chart.BeginInit, ChartAreas.Add and Series.Add: the members the
' chart and log views use, drawing each series as a line over its points.
Namespace Global.System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Only Line exists here, and this stub draws every series as a line whatever its ChartType,
    ''' unlike the library, where a series defaults to Column and each chart type is drawn its own
    ''' way.
    ''' </summary>
    Public Enum SeriesChartType
        Line
    End Enum

    Public Class LabelStyle
        ''' <summary>
        ''' This stub keeps Format but never applies it, so axis values print with plain ToString,
        ''' unlike the library, which formats axis labels with it.
        ''' </summary>
        Public Property Format As String = ""
    End Class

    ''' <summary>
    ''' NaN leaves that end of the axis to the points.
    ''' </summary>
    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis
    End Class

    Public Class Legend
        Public Property Name As String = ""
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValue As Double
    End Class

    ''' <summary>
    ''' Points may be added on any thread; the chart redraws on its own.
    ''' </summary>
    Public Class DataPointCollection
        Inherits ObjectModel.Collection(Of DataPoint)
        Friend Chart As Chart

        'DataBindY: Replace the points by the values, numbered from 1 in the order they enumerate.
        Public Sub DataBindY(ByVal ParamArray YValues As IEnumerable())
            SyncLock Me
                Clear()
                For Each Values As IEnumerable In YValues
                    For Each Value As Object In Values
                        Add(New DataPoint With {.XValue = Count + 1, .YValue = CDbl(Value)})
                    Next
                Next
            End SyncLock
            Redraw()
        End Sub

        Public Function AddXY(ByVal XValue As Double, ByVal YValue As Double) As Integer
            SyncLock Me
                Add(New DataPoint With {.XValue = XValue, .YValue = YValue})
            End SyncLock
            Redraw()
            Return Count - 1
        End Function

        Private Sub Redraw()
            If Chart IsNot Nothing AndAlso Chart.IsHandleCreated Then Chart.BeginInvoke(New MethodInvoker(AddressOf Chart.Invalidate))
        End Sub
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property LegendText As String = ""
        Public Property ChartType As SeriesChartType
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class SeriesCollection
        Inherits ObjectModel.Collection(Of Series)
        Private ReadOnly Chart As Chart

        Friend Sub New(ByVal Owner As Chart)
            Chart = Owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal Index As Integer, ByVal Item As Series)
            Item.Points.Chart = Chart
            MyBase.InsertItem(Index, Item)
            Chart.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' Draws every series of the first chart area as a line, scaled to the axis limits or to its
    ''' points, with each series' legend text (or name) at the top.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public ReadOnly Property ChartAreas As New ObjectModel.Collection(Of ChartArea)
        Public ReadOnly Property Legends As New ObjectModel.Collection(Of Legend)
        Public ReadOnly Property Series As SeriesCollection

        Public Sub New()
            Series = New SeriesCollection(Me)
            DoubleBuffered = True
            BackColor = Drawing.Color.White
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Plot As New Drawing.Rectangle(40, 20, Width - 60, Height - 40)
            If Plot.Width < 1 OrElse Plot.Height < 1 Then Exit Sub
            e.Graphics.DrawRectangle(Drawing.Pens.Gray, Plot)
            Dim Colours As Drawing.Color() = {Drawing.Color.Blue, Drawing.Color.Red, Drawing.Color.Green, Drawing.Color.Orange}
            ' This stub ignores Series.ChartArea and Series.Legend: every series shares one plot
            ' and the first area's X limits. The library draws each series in the area it names
            ' and puts its text in the named legend.
            For Index As Integer = 0 To Series.Count - 1
                Dim Points As DataPoint()
                SyncLock Series(Index).Points
                    Points = Series(Index).Points.ToArray()
                End SyncLock
                Dim Colour As Drawing.Color = Colours(Index Mod Colours.Length)
                Dim Text As String = If(Series(Index).LegendText <> "", Series(Index).LegendText, Series(Index).Name)
                e.Graphics.DrawString(Text.Replace("\n", " "), Font, New Drawing.SolidBrush(Colour), 40 + 150 * Index, 2)
                If Points.Length = 0 Then Continue For
                Dim MinX As Double = Points.Min(Function(Point) Point.XValue)
                Dim MaxX As Double = Points.Max(Function(Point) Point.XValue)
                If ChartAreas.Count > 0 Then
                    If Not Double.IsNaN(ChartAreas(0).AxisX.Minimum) Then MinX = ChartAreas(0).AxisX.Minimum
                    If Not Double.IsNaN(ChartAreas(0).AxisX.Maximum) Then MaxX = ChartAreas(0).AxisX.Maximum
                End If
                Dim MinY As Double = Math.Min(0, Points.Min(Function(Point) Point.YValue))
                Dim MaxY As Double = Points.Max(Function(Point) Point.YValue)
                If MaxX <= MinX Then MaxX = MinX + 1
                If MaxY <= MinY Then MaxY = MinY + 1
                e.Graphics.DrawString(MaxY.ToString(), Font, Drawing.Brushes.Black, 2, Plot.Top)
                e.Graphics.DrawString(MinY.ToString(), Font, Drawing.Brushes.Black, 2, Plot.Bottom - Font.Height)
                Dim Line As Drawing.PointF() = Points.Select(Function(Point) New Drawing.PointF(CSng(Plot.Left + (Point.XValue - MinX) / (MaxX - MinX) * Plot.Width), CSng(Plot.Bottom - (Point.YValue - MinY) / (MaxY - MinY) * Plot.Height))).ToArray()
                e.Graphics.SetClip(Plot)
                Using Pen As New Drawing.Pen(Colour, 2)
                    If Line.Length > 1 Then e.Graphics.DrawLines(Pen, Line) Else e.Graphics.DrawEllipse(Pen, Line(0).X - 2, Line(0).Y - 2, 4, 4)
                End Using
                e.Graphics.ResetClip()
            Next
        End Sub
    End Class
End Namespace
