Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Public Class ELRALIXChartView
    Inherits System.Windows.Forms.Form
    Implements MemoryDataSink, ELRALIXView
    Private iParam As Parameter
    Private RawDataStore As ParamDataStore  'This is the data strore class for the param....the generic data container.

    Private iUserObj As UserObject
    Private LogAddress As Integer

    Public Sub New(ByRef userobj As UserObject)
        InitializeComponent()  'Required for windows forms,

        'Form Setup...Manual position meanes that after minimising they can be returned to their original location.
        Me.BackColor = Drawing.SystemColors.Window
        Me.StartPosition = FormStartPosition.Manual
        Me.Text = userobj.Name  'Set the window name to be the userobject name.

        iUserObj = userobj
        Me.Tag = userobj
        Dim tempparamlist As List(Of Parameter)
        tempparamlist = ParameterSpace.Definition.GetParameters(userobj.Name)
        ' Each pass rebinds the series, so only the last parameter stays charted and held in
        ' iParam. The list must not be empty.
        For Each tempparam As Parameter In tempparamlist
            iParam = tempparam
            Me.Chart1.Series(0).Points.DataBindY(New Collections.IEnumerable() {iParam.ParamdataStore.DataTable})
        Next

        RawDataStore = iParam.ParamdataStore

        RawDataStore.AddView(Me)  'Add view to the dataobject so that when data is changed I get the update subrutine called.
        ' Memory callbacks are only registered for parameters with a log parameter, covering one
        ' byte at their address.
        If (iParam.LogParameter IsNot Nothing) Then
            LogAddress = iParam.GetNumericAddress()  'Get the parameters raw address in HEX
            ECUHardware.Memory.RegisterMemoryLocation(LogAddress, 1, Me)  'Add it to the memory callback list
        End If
    End Sub
    Private Sub UpdateAll()
        Me.Chart1.Series(0).Points.DataBindY(New Collections.IEnumerable() {iParam.ParamdataStore.DataTable})
    End Sub
    Public Delegate Sub ChartViewUpdate()
    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll
        If Me.InvokeRequired Then         'Check if required, should be always.
            Me.BeginInvoke(New ChartViewUpdate(AddressOf UpdateAll))
        Else
            UpdateAll()
        End If
    End Sub
    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate
        ' The address and byte are ignored; the whole table is rebound.
        Me.Chart1.Series(0).Points.DataBindY(New Collections.IEnumerable() {iParam.ParamdataStore.DataTable})
    End Sub
    Private Sub GridViewObject_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        iUserObj.DeleteView(Me)  'Remove itself from the view list to prevent update attepts to a closed form
        'Also want to remove the data used by the form so that it can re-load if required
        Dim TargetTabData As ViewData = Nothing
        If Not Me.Tag Is Nothing Then
            ' The match is kept and removed after the loop, since removing inside For Each breaks
            ' the enumeration. With several matches, only the last is removed.
            For Each tempview As ViewData In ParameterSpace.TabData.TabViewDataColl
                If tempview.Name = iUserObj.Name Then
                    TargetTabData = tempview
                End If
            Next
            If TargetTabData IsNot Nothing Then
                ParameterSpace.TabData.TabViewDataColl.Remove(TargetTabData)
            End If
        End If
    End Sub
    Private Sub ViewClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        ' Unhooks from memory and the data store so no callback reaches the destroyed form.
        ECUHardware.Memory.Deregister(Me)
        RawDataStore.DeleteView(Me)
    End Sub
End Class
