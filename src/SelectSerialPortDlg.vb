''' <summary>
''' Lists attached devices found through D2XX_Unit_NET in cbSerialPortList. On Accept, the chosen
''' entry's full text is left in strSelectedString with DialogResult OK. On load, an empty list
''' closes the dialog with Cancel, and Cancel leaves strSelectedString empty.
''' </summary>
Public Class SelectSerialPortDlg

    Public strSelectedString As String

    Private Sub PopulatePortListControl()
        Dim RetVal As Long
        Dim NumDevs As Int32
        Dim TxBuf As String = Nothing
        Dim CurDev As Int32
        Dim SerialNum As String
        Dim Description As String
        Dim LocID As Int32

        ' On failure the message is shown and the list keeps its old items, since it is only
        ' cleared after this check.
        RetVal = D2XX_Unit_NET.FT_GetNumberOfDevices(NumDevs, TxBuf, &H80000000)
        If RetVal <> 0 Then
            MessageBox.Show("Error while trying to find Communications Port", "ELRALIX Serial Comms Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        cbSerialPortList.Items.Clear()

        ' The calls take zero-based device indexes, hence CurDev - 1.
        For CurDev = 1 To NumDevs
            ' The buffers are pre-filled with 256 spaces for the call to write into, then cut at
            ' the first null character.
            SerialNum = Space(256)
            Description = Space(256)

            RetVal = D2XX_Unit_NET.FT_GetDeviceString(CurDev - 1, SerialNum, 1073741826)
            ' A device whose serial number can't be read is left out of the list.
            If RetVal <> 0 Then
                Continue For
            End If

            If InStr(1, SerialNum, vbNullChar) > 1 Then
                SerialNum = Strings.Left(SerialNum, InStr(1, SerialNum, vbNullChar) - 1)
            End If

            RetVal = D2XX_Unit_NET.FT_GetDeviceString(CurDev - 1, Description, 1073741825)
            If RetVal <> 0 Then
                Description = "(unknown serial#)"
            End If

            If InStr(1, Description, vbNullChar) > 1 Then
                Description = Strings.Left(Description, InStr(1, Description, vbNullChar) - 1)
            End If

            RetVal = D2XX_Unit_NET.FT_GetDeviceNumber(CurDev - 1, LocID, 1073741828)
            ' A failed location lookup still lists the device, shown as Port -1.
            If RetVal <> 0 Then
                LocID = -1
                RetVal = 0
            End If
            If RetVal = 0 Then
                ' Entries read like "A1 at Port 3 (Cable)".
                cbSerialPortList.Items.Add(SerialNum.Trim & " at Port " & LocID.ToString & " (" & Description.Trim & ")")
            End If
        Next
        Exit Sub

    End Sub

    Private Sub SelectSerialPortDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strSelectedString = ""

        PopulatePortListControl()

        ' With no entries, the dialog returns Cancel before any selection exists.
        If cbSerialPortList.Items.Count = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            MessageBox.Show("Cannot Find Any Serial Ports", "ELRALIX Live Map Utilitah")
            Me.Close()
        Else
            ' Preselecting the first entry gives btnAccept_Click a SelectedItem to read.
            cbSerialPortList.SelectedIndex = 0
        End If
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' The whole display text is returned, not only the serial number.
        strSelectedString = cbSerialPortList.SelectedItem.ToString
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
