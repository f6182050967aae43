''' <summary>
''' Plain OK/Cancel dialog; each button sets the matching DialogResult before closing, so a caller
''' of ShowDialog can read which was chosen.
''' </summary>
Public Class UserPinNumberDlg

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
