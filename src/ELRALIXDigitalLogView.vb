' Shows one logged parameter as a live value with its running minimum and maximum, and turns the
' value red once it reaches a set limit. The constructor binds the form to a parameter of its user
' object and registers one byte at that parameter's address with the memory layer, which then
' calls MemoryUpdate, possibly off the UI thread. MemoryUpdate queues each byte under a lock and
' posts uiupdate to the UI thread, which drains the queue and refreshes the labels. Values are
' stored raw throughout; Convert only switches the labels between raw numbers and the parameter's
' converted text.
Imports System.Threading

Public Class ELRALIXDigitalLogView
    Implements MemoryDataSink

    Delegate Sub delUpdateCmd()
    Private updatedvalue As Integer
    Private iParam As Parameter
    ''' <summary>
    ''' Minval and Maxval hold raw extremes. Limit is a raw threshold that the limit editors keep
    ''' within 0 to 255.
    ''' </summary>
    Private Minval As Integer
    Private Maxval As Integer
    Private Limit As Integer
    Private LimitColourToggle = False
    ''' <summary>
    ''' When True, labels show converted text; when False, raw numbers. Stored values are raw either
    ''' way.
    ''' </summary>
    Private Converted As Boolean
    Public iUserObj As UserObject
    Private LogAddress As Integer

    ''' <summary>
    ''' These are shared by MemoryUpdate, which may run on another thread, and uiupdate on the UI
    ''' thread. Every access to UpdateQ goes through the write lock.
    ''' </summary>
    Private UpdateQLock As ReaderWriterLockSlim
    Private UpdateQ As Queue(Of MemoryCommand)

    Public Sub New(ByRef userobj As UserObject)
        Me.InitializeComponent()
        Me.Text = userobj.Name
        Me.Converted = True
        Me.StartPosition = FormStartPosition.Manual

        Me.UpdateQLock = New System.Threading.ReaderWriterLockSlim
        Me.UpdateQ = New Queue(Of MemoryCommand)
        Me.iUserObj = userobj
        Me.Tag = userobj
        Me.updatedvalue = 0

        ' Each pass overwrites iParam, so the form ends up bound to the last parameter returned
        ' for this name.
        For Each m As Parameter In ParameterSpace.Definition.GetParameters(userobj.Name)
            Me.iParam = m
        Next

        ' Min and max start swapped at opposite ends of the range, so the first in-range sample
        ' replaces both. With Min 0 and Max 255, a first value of 40 sets Minval and Maxval to 40.
        Me.Minval = Me.iParam.Max
        Me.Maxval = Me.iParam.Min
        Me.Limit = Me.iParam.Max
        Me.LogAddress = Me.iParam.GetNumericAddress

        ' The memory layer calls MemoryUpdate with each new byte at this address until ViewClosing
        ' deregisters the form.
        ECUHardware.Memory.RegisterMemoryLocation(Me.LogAddress, 1, Me)


        Dim scm As New ContextMenuStrip

        Me.ContextMenuStrip = scm

        ConvertMenuItem.Text = "Convert"
        LimitMenuItem.Text = "Set Limit"
        TwoDLog.Text = "Graph"
        Reset.Text = "Reset Limits"

        LimitMenuItem.DropDownItems.AddRange(New ToolStripItem() {LimitStripTextBox})
        scm.Items.AddRange(New ToolStripItem() {ConvertMenuItem, LimitMenuItem, TwoDLog, Reset})
        NameLabel.Text = userobj.Name

    End Sub

    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate

        Me.UpdateQLock.EnterWriteLock()

        Me.UpdateQ.Enqueue(New MemoryCommand(Address, DataUpdate, True, 0))

        Me.UpdateQLock.ExitWriteLock()
        Me.updatedvalue = DataUpdate

        ' The label work is posted rather than run here, so controls are touched only on the UI
        ' thread. BeginInvoke returns without waiting, so the caller is not held up by drawing.
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New delUpdateCmd(AddressOf uiupdate))

        End If

    End Sub

    Public Sub uiupdate()
        Dim bStop As Boolean = False

        While bStop = False


            ' The lock covers only the check and the dequeue and is released before any label
            ' work, so MemoryUpdate waits only for the dequeue. One call drains every queued item,
            ' so later posted calls may find the queue empty and return at once.
            Me.UpdateQLock.EnterWriteLock()

            If (Me.UpdateQ.Count = 0) Then
                Me.UpdateQLock.ExitWriteLock()
                bStop = True
            Else

                Dim m As MemoryCommand = Me.UpdateQ.Dequeue

                Me.UpdateQLock.ExitWriteLock()


                If (Converted = False) Then
                    Me.Label1.Text = CStr(m.DataValue)
                Else
                    Me.Label1.Text = Me.iParam.GetConversionObject.ConvertRawToString(m.DataValue)
                End If

                ' The test is inclusive. With Limit 200, a value of 200 turns red and 199 restores
                ' the default colour.
                If (Me.Limit <= m.DataValue) Then

                    Me.Label1.BackColor = Color.Red

                Else

                    Me.Label1.BackColor = Form.DefaultBackColor

                End If

                ' The min and max labels are rewritten only when a new extreme arrives, in the
                ' current display units.
                If (Me.Minval > m.DataValue) Then
                    Me.Minval = m.DataValue

                    If (Converted = True) Then
                        Me.Label2.Text = Me.iParam.GetConversionObject.ConvertRawToString(Me.Minval)
                    Else
                        Me.Label2.Text = CStr(Me.Minval)
                    End If

                End If
                If (Me.Maxval < m.DataValue) Then
                    Me.Maxval = m.DataValue
                    If (Converted = True) Then
                        Me.Label3.Text = Me.iParam.GetConversionObject.ConvertRawToString(Me.Maxval)
                    Else
                        Me.Label3.Text = CStr(Me.Maxval)
                    End If

                End If
            End If
        End While
    End Sub


    Private Sub GridViewObject_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        Me.iUserObj.DeleteView(Me)

        ' The loop keeps the last ViewData whose name matches, and only that one entry is removed,
        ' after the loop ends.
        If Me.Tag IsNot Nothing Then

            Dim vd As ViewData = Nothing
            For Each v As ViewData In ParameterSpace.TabData.TabViewDataColl
                If v.Name = Me.iUserObj.Name Then

                    vd = v
                End If
            Next
            If vd IsNot Nothing Then
                ParameterSpace.TabData.TabViewDataColl.Remove(vd)

            End If
        End If

    End Sub

    Private Sub ViewClosing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        ' This stops further MemoryUpdate calls once the window handle is gone.
        ECUHardware.Memory.Deregister(Me)
    End Sub

    Friend WithEvents ConvertMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimitMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoDLog As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Reset As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimitStripTextBox As New System.Windows.Forms.ToolStripTextBox

    Private Sub LimitStripTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LimitStripTextBox.KeyPress

        ' Only Enter with numeric text sets the limit, and in converted mode the typed value is
        ' first mapped back to raw. The clamp below runs on every key press and holds Limit to the
        ' byte range of the incoming data, so entering 300 raw gives 255.
        If e.KeyChar = Chr(13) And IsNumeric(LimitStripTextBox.Text) = True Then
            If Me.Converted = True Then
                Limit = Me.ConvertBackToRaw(LimitStripTextBox.Text)
            Else
                Limit = LimitStripTextBox.Text
            End If
        End If
        If Limit > 255 Then
            Limit = 255
        End If
        If Limit < 0 Then
            Limit = 0
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = Chr(13) And IsNumeric(TextBox1.Text) = True Then
            If Me.Converted = True Then
                Limit = Me.ConvertBackToRaw(TextBox1.Text)
            Else
                Limit = TextBox1.Text
            End If
            If Limit > 255 Then
                Limit = 255
            End If
            If Limit < 0 Then
                Limit = 0
            End If
            ' The box is rewritten with the clamped limit in the current units, so it shows the
            ' value actually applied.
            If Me.Converted = True Then
                TextBox1.Text = Me.iParam.GetConversionObject.ConvertRawToString(Limit)
            Else
                TextBox1.Text = Limit
            End If
        End If
    End Sub

    Private Sub ConvertMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertMenuItem.Click
        Dim d As Double
        Dim c As Double
        Dim x As Double
        ' The flag is flipped first, so each label is redrawn from its present text into the new
        ' units. The labels always hold numeric text; the limit box is redrawn only when it does.
        Me.Converted = Not Me.Converted


        c = CDbl(Me.Label2.Text)
        If Me.Converted = True Then
            Me.Label2.Text = Me.iParam.GetConversionObject.ConvertRawToString(c)
        Else
            Me.Label2.Text = Me.ConvertBackToRaw(c)
        End If

        d = CDbl(Me.Label3.Text)
        If Me.Converted = True Then
            Me.Label3.Text = Me.iParam.GetConversionObject.ConvertRawToString(d)
        Else
            Me.Label3.Text = Me.ConvertBackToRaw(d)
        End If

        If IsNumeric(Me.TextBox1.Text) Then
            x = CDbl(Me.TextBox1.Text)
            If Me.Converted = True Then
                Me.TextBox1.Text = Me.iParam.GetConversionObject.ConvertRawToString(x)
            Else
                Me.TextBox1.Text = Me.ConvertBackToRaw(x)
            End If
        End If



    End Sub
    Private Sub TwoDLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwoDLog.Click
        Dim iLV As ELRALIXLogView
        Dim iUserObj As UserObject
        Dim MAKENEW As Boolean = True
        Dim loFrmNo As Integer
        Dim newEDV As ELRALIXLogView
        iUserObj = ParameterSpace.Definition.GetParentObjectbyParam(Me.iParam.Description)
        ' Every open MDI child of that exact type gets a new series for the parameter's parent
        ' object. A new graph window is made only when none is open.
        For loFrmNo = 0 To Form1.MdiChildren.Length - 1
            If Form1.MdiChildren(loFrmNo).GetType.ToString = "MELTADOR.ELRALIXLogView" Then
                iLV = Form1.MdiChildren(loFrmNo)
                iLV.AddSeries(iUserObj)
                MAKENEW = False
            End If
        Next
        If MAKENEW = True Then
            newEDV = New ELRALIXLogView(iUserObj)
            iUserObj.AddView(newEDV)
            newEDV.Text = iUserObj.Name
            newEDV.MdiParent = Form1
            newEDV.StartPosition = FormStartPosition.Manual
            newEDV.Show()

            ' The window's tab index, name, position, size and type go into the same collection
            ' that FormClosing removes entries from by name.
            ParameterSpace.TabData.TabViewDataColl.Add(New ViewData(Form1.TabControl1.SelectedIndex, iUserObj.Name, newEDV.Location, newEDV.Size, newEDV.GetType.FullName))

        End If

    End Sub

    Public Function ConvertBackToRaw(ByVal ConvertedValue As Object) As Object

        ' Maps a value in converted units back to raw through the parameter's conversion object.
        ' The limit editors and the Convert toggle both use it.
        Return Me.iParam.GetConversionObject.ConvertNumberToRaw(ConvertedValue)
    End Function

    Private Sub Reset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Reset.Click

        ' The extremes go back to their swapped starting values, so the next sample sets both. The
        ' min and max labels keep their old text until a new extreme arrives.
        Me.Minval = Me.iParam.Max
        Me.Maxval = Me.iParam.Min

    End Sub
End Class
