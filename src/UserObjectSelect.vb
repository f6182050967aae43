' Lets the user choose which named objects from a LoadObject to load, then hands the checked names
' back to it. Initialise must run before the form is used: it stores the LoadObject, lists every
' name checked, and greys and unchecks those whose flag is false. The ItemCheck handler blocks
' check changes on greyed items. The select button passes the checked names to Load and closes,
' while cancel clears checks and closes without loading.
Imports System.Windows.Forms

Public Class UserObjectSelect
    Dim iloadobject As LoadObject
    Sub Initialise(ByVal loadobj As LoadObject)
        iloadobject = loadobj
        Dim objName = loadobj.GetObjectNames
        Dim objFlags = loadobj.GetObjectFlags
        Dim item As ListViewItem
        Dim obj As Object
        Me.Text = "Loading " + iloadobject.ECUTypeDef.ToString + " into " + ECUHardware.Version.ParamDefinition.ToString

        'one by one
        For Each obj In objName
            item = UserObjectListView.Items.Add(obj)
            item.Checked = True
            ' Flags are matched to names by position; IndexOf returns the first match, so
            ' duplicate names all take the first name's flag.
            If Not objFlags(objName.IndexOf(obj)) Then
                item.ForeColor = Color.Gray
                item.Checked = False
            End If
        Next

    End Sub

    Private Sub ParamSelectButton_Click(sender As System.Object, e As System.EventArgs) Handles ParamSelectButton.Click
        Dim selectedItem As ListViewItem
        Dim items As New Collections.Generic.List(Of String)

        For Each selectedItem In UserObjectListView.CheckedItems
            Call items.Add(selectedItem.Text)
        Next
        ' Only the checked item texts reach Load, in the list's order.
        iloadobject.Load(items)
        Me.Close()

    End Sub

    Private Sub UserObjectListView_ItemCheck(sender As System.Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles UserObjectListView.ItemCheck
        Dim selecteditm As ListViewItem
        selecteditm = UserObjectListView.Items(e.Index)

        If selecteditm.ForeColor = Color.Gray Then
            ' Reverting the requested value keeps greyed items at their current check state.
            e.NewValue = e.CurrentValue
        End If

    End Sub

    Private Sub SelectAllBtn_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllBtn.Click
        Dim selecteditm As ListViewItem
        For Each selecteditm In UserObjectListView.Items
            If selecteditm.ForeColor = Color.Gray Then
                selecteditm.Checked = False
            Else
                selecteditm.Checked = True
            End If
        Next
    End Sub

    Private Sub ClearAllBtn_Click(sender As System.Object, e As System.EventArgs) Handles ClearAllBtn.Click
        Dim selecteditm As ListViewItem
        For Each selecteditm In UserObjectListView.Items
            selecteditm.Checked = False
        Next
    End Sub

    Private Sub CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click
        'clean up the form and close it
        Dim selecteditm As ListViewItem
        For Each selecteditm In UserObjectListView.Items
            selecteditm.Checked = False
        Next
        Me.Close()
    End Sub
End Class
