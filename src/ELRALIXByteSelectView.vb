Imports System.Windows.Forms
Public Class ELRALIXByteSelectView
    Inherits System.Windows.Forms.Form
    Implements ELRALIXView
    Private iUserObj As UserObject
    Private ByteSelParam As ByteSelectParameter
    Private RawDataStore As ParamDataStore

    ''' <summary>
    ''' Objects(1) must be a ByteSelectParameter, or the cast throws.
    ''' </summary>
    Public Sub New(ByRef UsrObj As UserObject)
        iUserObj = UsrObj
        ByteSelParam = CType(iUserObj.Objects(1), ByteSelectParameter)   'Get the target parameter.
        Me.Tag = iUserObj            'Store the userobject in the tag so it can be retrieved when creating the save file.

        Me.InitializeComponent()         'Required for windows forms compatibility
        Me.Text = iUserObj.Name    'Set the window name to be the userobject name.
        ' Stays disabled until UpdateAll sees loaded data or offline mapping on a writable object.
        cbParamSel.Enabled = False

        ' Item i matches option i, which the selection handler relies on.
        For i As Integer = 0 To ByteSelParam.GetNumberPossibleValues - 1
            cbParamSel.Items.Add(ByteSelParam.GetByteSelectionString(i)) 'set all the byte select combo box options
        Next
        ByteSelDescription.Text = ByteSelParam.Description
        RawDataStore = ByteSelParam.ParamdataStore 'Get the directdata store for the param.
        RawDataStore.AddView(Me)          'register this view for the dataobject update
        ' Runs after the items are filled, so a SelectedIndex can be set.
        Me.UpdateAll()
    End Sub
    Public Sub UpdateAll()
        ' This only ever enables the list; nothing here disables it again.
        If (RawDataStore.IsDataLoaded() Or ParameterSpace.ApplicationStatus = ParameterSpace.AppRunMode.OfflineMapping) And (Not iUserObj.ReadOnlyObj) Then
            cbParamSel.Enabled = True
        End If
        If Me.RawDataStore.IsDataLoaded Then  'Only change value if data acutally loaded
            Dim TempVal As Integer = CType(Me.GetData, Integer)
            Dim TempSellIndex = Me.ByteSelParam.GetIndexByByteValue(TempVal)
            ' Setting SelectedIndex raises SelectedIndexChanged, so it is only set when it
            ' differs.
            If Not (cbParamSel.SelectedIndex = TempSellIndex) Then
                cbParamSel.SelectedIndex = TempSellIndex  'Get from the store (ideally memory class)....value to display.
            End If
        End If
        If RawDataStore.IsDataSynced(0, 0) Then  'Check the sync status to change colours.
            ByteSelDescription.BackColor = UserPreferences.UserColours.GetScalingColour(1, 0, 1)
        Else
            ByteSelDescription.BackColor = UserPreferences.UserColours.GetSyncColour
        End If
    End Sub
    Public Delegate Sub gridViewUpdate()
    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll
        If Me.InvokeRequired Then         'Check if required, should be always.
            ' BeginInvoke queues the update on the UI thread without blocking the caller.
            Me.BeginInvoke(New gridViewUpdate(AddressOf UpdateAll))
        Else
            UpdateAll()
        End If
    End Sub
    Public Function GetData() As Object
        Return RawDataStore.GetData(0, 0)
    End Function
    Public Sub SetData(ByVal val As Integer)
        RawDataStore.SetData(0, 0, val)
        UpdateAll()
    End Sub
    Private Sub cbParamSel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbParamSel.SelectedIndexChanged
        Dim OptionString As String = ""
        Dim OptionValue As Integer
        Dim SelectedOption As Integer = cbParamSel.SelectedIndex
        If Me.ByteSelParam.GetByteSelectionOption(SelectedOption, OptionString, OptionValue) Then
            ' Skipping equal values stops SetData and UpdateAll from writing back what was just
            ' read.
            If GetData() <> OptionValue Then
                SetData(OptionValue)
            End If
        End If
    End Sub
End Class
