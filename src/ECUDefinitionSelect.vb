''' <summary>
''' Lists every ParamDef value except Unknown and, on a button click, stores the chosen one in the
''' shared ECUHardware.Version, switches to offline mapping with fixed version strings, and closes.
''' </summary>
Public Class ECUDefinitionSelect

    Private Sub ECUDefinitionSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        For Each ParamDef As ECUVersion.ParamDef In System.Enum.GetValues(GetType(ECUVersion.ParamDef))
            If ParamDef = ECUVersion.ParamDef.Unknown Then Continue For
            ECUDefSelList.Items.Add(ParamDef.ToString())
        Next
    End Sub

    Private Sub ECUDefSelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ECUDefSelButton.Click

        ' return the selected definition 
        If ECUDefSelList.SelectedIndices.Count > 0 Then
            ' The list index maps back to the enum by adding one, so picking the first listed
            ' entry (index 0) stores 1; this relies on Unknown coming before the listed values in
            ' enum order.
            ECUHardware.Version.ParamDefinition = ECUDefSelList.SelectedIndices(0) + 1
            Form1.NotifyMemoryInitialised(ParameterSpace.AppRunMode.OfflineMapping)
            ECUHardware.Version.SetOfflineElralixVersion("0.6")
            ECUHardware.Version.SetOfflineSsmVersion("A30113")
            Close()
        End If
    End Sub
End Class
