' STAND-IN for the veto of Windows Forms' ListView.ItemCheck, which Mono's ListView lacks: its
' ListViewItem.Checked ignores the NewValue an ItemCheck handler sets, so UserObjectSelect's
' greyed (invalid) objects could be checked. This unchecks them again, as the veto keeps them.
Partial Class UserObjectSelect

    Private Sub UserObjectListView_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles UserObjectListView.ItemChecked
        If e.Item.Checked AndAlso e.Item.ForeColor = Color.Gray Then e.Item.Checked = False
    End Sub
End Class
