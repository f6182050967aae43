' Plots live values from ECU memory addresses against the seconds elapsed since the first update.
' Each plotted parameter registers its address with ECUHardware.Memory, which calls MemoryUpdate.
' That method queues the raw byte under a reader-writer lock and posts uiupdate to the form's UI
' thread, which drains the queue into chart points and legend text. Addr keeps the registered
' addresses in the same order as Chart1.Series, so an address's index picks its series. Two track
' bars set the width and position of the visible time window, and closing the form deregisters it
' and removes its saved view entry.
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ELRALIXLogView
    Implements MemoryDataSink

    Private updatedvalue As Integer = 0
    Private iParam As Parameter
    Private iUserObj As UserObject
    Private LogAddress As Integer

    ''' <summary>
    ''' Shared between MemoryUpdate and uiupdate, and only touched while UpdateQLock's write lock is
    ''' held.
    ''' </summary>
    Dim UpdateQ As Queue(Of MemoryCommand)
    Dim UpdateQLock As ReaderWriterLockSlim
    Dim ShiftPts As Integer
    Dim starthours As Double
    Dim startmins As Double
    Dim startsecs As Double
    Dim firsttime As Boolean = True
    Dim CurTime As Double
    Dim WindowWidth As Double
    Dim Latched As Boolean = False
    ''' <summary>
    ''' Entry i is the address plotted by Chart1.Series(i). The constructor fills slot 0 for the
    ''' designer's first series, and AddSeries appends to both lists together, which keeps them
    ''' aligned.
    ''' </summary>
    Dim Addr As New List(Of Integer)
    Friend WithEvents DeleteMenuItem As ToolStripMenuItem = New ToolStripMenuItem

    ''' <summary>
    ''' When the list holds several parameters, only the last one is used. Only a new series
    ''' registers its address, so adding a duplicate gets no second memory callback.
    ''' </summary>
    Public Sub AddSeries(ByRef userobj As UserObject)
        Dim plist As List(Of Parameter) = ParameterSpace.Definition.GetParameters(userobj.Name)
        Dim iparam As Parameter = Nothing
        For Each ctrlparam In plist
            iparam = ctrlparam
        Next

        Dim newseries As New DataVisualization.Charting.Series
        newseries.ChartArea = "ChartArea1"
        newseries.ChartType = DataVisualization.Charting.SeriesChartType.Line
        newseries.Legend = "Legend1"
        newseries.Name = iparam.Description

        Dim flag As Boolean = False
        For i = 0 To Chart1.Series.Count - 1
            ' Legend text is compared up to the marker, since the latest value follows it.
            If Chart1.Series(i).LegendText.StartsWith(iparam.Description + "\n") Then
                flag = True
            End If
        Next
        If flag = False Then
            Chart1.Series.Add(newseries)

            ' The description plus the marker becomes the fixed prefix that uiupdate keeps and
            ' appends the latest converted value to.
            Chart1.Series(Chart1.Series.Count - 1).LegendText = iparam.Description + "\n"
            LogAddress = iparam.GetNumericAddress()
            ECUHardware.Memory.RegisterMemoryLocation(LogAddress, 1, Me)
            Addr.Add(LogAddress)
        End If
    End Sub

    Public Sub New(ByRef userobj As UserObject)

        ' This call is required by the designer.
        InitializeComponent()

        TrackBar1.Value = 50

        ' Add any initialization after the InitializeComponent() call.
        updatedvalue = 0
        iUserObj = userobj
        Me.Text = userobj.Name
        Me.Tag = userobj
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.StartPosition = FormStartPosition.Manual
        UpdateQLock = New ReaderWriterLockSlim
        UpdateQ = New Queue(Of MemoryCommand)
        Dim plist As List(Of Parameter) = ParameterSpace.Definition.GetParameters(userobj.Name)

        'Parameter Address and Increment
        For Each ctrlparam In plist
            iParam = ctrlparam
        Next
        ' Reuses the chart's existing first series instead of creating one, matching Addr slot 0.
        Chart1.Series(0).LegendText = iParam.Description + "\n"
        LogAddress = iParam.GetNumericAddress()
        ECUHardware.Memory.RegisterMemoryLocation(LogAddress, 1, Me)
        Addr.Add(LogAddress)

        Dim scm As ContextMenuStrip = New ContextMenuStrip
        Me.ContextMenuStrip = scm
        DeleteMenuItem.Text = "Delete Ranges"
        scm.Items.AddRange(New ToolStripItem() {DeleteMenuItem})

    End Sub

    ''' <summary>
    ''' Stores the raw byte in the queue, then uses BeginInvoke so the chart is only changed on the
    ''' UI thread.
    ''' </summary>
    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate
        UpdateQLock.EnterWriteLock()
        UpdateQ.Enqueue(New MemoryCommand(Address, DataUpdate, True, 0))
        UpdateQLock.ExitWriteLock()
        updatedvalue = CType(DataUpdate, Integer)
        Me.BeginInvoke(New delUpdateCmd(AddressOf uiupdate))
    End Sub

    Delegate Sub delUpdateCmd()

    Public Sub uiupdate()
        ' On the first drain, the wall-clock hour, minute and second become time zero for every
        ' later X value.
        If firsttime Then
            firsttime = False
            starthours = System.DateTime.Now.Hour
            startmins = System.DateTime.Now.Minute
            startsecs = System.DateTime.Now.Second
            Chart1.ChartAreas(0).AxisX.Minimum = 0
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "###"
        End If
        Dim i As Integer = 0
        Dim flag As Boolean = False
        ' Drains every queued update in one call. A later posted call may therefore find the queue
        ' empty and exit at once.
        While flag = False
            Dim cmd As MemoryCommand
            UpdateQLock.EnterWriteLock()
            If UpdateQ.Count = 0 Then
                UpdateQLock.ExitWriteLock()
                flag = True
            Else
                cmd = UpdateQ.Dequeue
                UpdateQLock.ExitWriteLock()
                Dim Milli As Double = System.DateTime.Now.Millisecond
                Dim secs As Double = System.DateTime.Now.Second - startsecs
                Dim mins As Double = System.DateTime.Now.Minute - startmins
                Dim hours As Double = (System.DateTime.Now.Hour - starthours + 24) Mod 24
                ' Seconds since the first update, from clock fields. Start 10:59:58 and now
                ' 11:00:03.250 give 3600 - 3540 - 55 + 0.25 = 5.25; past midnight the hours go on
                ' from 24.
                Dim XValue As Double = hours * 3600 + mins * 60 + secs + Milli / 1000
                CurTime = XValue
                Dim SeriesNum = Addr.FindIndex(Function(value) value = cmd.Address)
                Chart1.Series(SeriesNum).Points.AddXY(XValue, cmd.DataValue)

                Dim existingstring As String = Chart1.Series(SeriesNum).LegendText
                Dim loc As Integer = existingstring.IndexOf("\n")
                ' In Visual Basic, "\n" is two literal characters, so loc + 2 keeps the
                ' description and marker and drops the previous value.
                Dim firstpart As String = existingstring.Substring(0, loc + 2)
                ' The raw byte is plotted on the chart, but the legend shows the parameter's
                ' converted value.
                Dim val As Single = CType(ParameterSpace.Definition.GetParameterbyAddress(cmd.Address), Parameter).GetConversionObject.ConvertRawToString(cmd.DataValue)
                Chart1.Series(SeriesNum).LegendText = firstpart + val.ToString
                ' With the position bar at 100, the view follows new data. The axis maximum grows
                ' to at least 10, and the minimum is either 0 when latched or a trailing window of
                ' WindowWidth seconds.
                If TrackBar2.Value = 100 Then
                    Chart1.ChartAreas(0).AxisX.Maximum = Math.Max(Math.Ceiling(XValue + 1), 10)
                    If Latched Then
                        Chart1.ChartAreas(0).AxisX.Minimum = 0
                    Else
                        Chart1.ChartAreas(0).AxisX.Minimum = Math.Max(0, Math.Ceiling(CurTime - WindowWidth))
                    End If
                End If
            End If
        End While
    End Sub

    Private Sub GridViewObject_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' The FormClosing handler detaches the view from its user object, removes the last tab
        ' view entry whose name matches, then stops memory callbacks.
        iUserObj.DeleteView(Me)
        'delete views associated with the tag object
        If Not Me.Tag Is Nothing Then
            Dim tData As ViewData = Nothing
            For Each vData As ViewData In ParameterSpace.TabData.TabViewDataColl
                If vData.Name = iUserObj.Name Then
                    tData = vData
                End If
            Next

            If Not tData Is Nothing Then
                ParameterSpace.TabData.TabViewDataColl.Remove(tData)
            End If

        End If

        ECUHardware.Memory.Deregister(Me)
    End Sub

    Private Sub ViewClosing(ByVal sender As Object, ByVal e As EventArgs) Handles Me.HandleDestroyed
        ' Deregisters here only if the handle is destroyed while the form is still shown.
        If Me.Visible Then
            ECUHardware.Memory.Deregister(Me)
        End If
    End Sub
    Private Sub TrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar1.ValueChanged
        'if the scrollbar is latched (val = 100), scroll to latest data point and don't scroll
        If TrackBar1.Value = 100 Then
            Latched = True
        Else
            Latched = False
        End If
        Dim trackval As Double
        trackval = TrackBar1.Value

        ' The width is a percentage of the elapsed time, never below 10 seconds. For example, with
        ' CurTime 200 and value 50, WindowWidth is 100. If ShiftPts is 60, the center is 120, so
        ' the axis runs from 70 to 170.
        WindowWidth = Math.Max(10, ((trackval) / 100) * CurTime)
        If Not Latched Then
            Chart1.ChartAreas(0).AxisX.Minimum = Math.Max(0, Math.Ceiling((CurTime * (ShiftPts / 100)) - WindowWidth / 2))
            Chart1.ChartAreas(0).AxisX.Maximum = Math.Min(CurTime, Math.Ceiling((CurTime * (ShiftPts / 100)) + WindowWidth / 2))
        Else
            ' When latched at 100, the window equals the whole elapsed time. With CurTime 200, the
            ' axis runs from 0 to 201.
            Chart1.ChartAreas(0).AxisX.Minimum = Math.Max(0, Math.Ceiling(CurTime - WindowWidth))
            Chart1.ChartAreas(0).AxisX.Maximum = Math.Max(Math.Ceiling(CurTime + 1), 10)
        End If

    End Sub

    Private Sub TrackBar2_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar2.ValueChanged
        ' The value is the window center as a percentage of elapsed time. A latched view ignores
        ' it until the width bar leaves 100.
        ShiftPts = TrackBar2.Value
        If Not Latched Then
            Chart1.ChartAreas(0).AxisX.Minimum = Math.Max(0, Math.Ceiling((CurTime * (ShiftPts / 100)) - WindowWidth / 2))
            Chart1.ChartAreas(0).AxisX.Maximum = Math.Min(CurTime, Math.Ceiling((CurTime * (ShiftPts / 100)) + WindowWidth / 2))
        End If
    End Sub
End Class
