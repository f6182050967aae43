' Gives the tab strip one page per saved layout of MDI child windows on Form1, with a final "Add
' Page" tab that creates pages. TabData.TabViewNames keeps one name per page at the page's index.
' TabData.TabViewDataColl keeps each saved window's name, type, page, position and size. Switching
' pages records the open windows with UpdateStoredTabData, closes them with CloseAllOpenForms,
' then reopens the saved windows of the new page. A context menu removes the selected page or
' renames it from a text box committed with Enter.
Partial Public Class ELRALIXTabControl
    Inherits System.Windows.Forms.TabControl
    Public Sub New()


        ' The "Page 1" name has no page yet; PopulateTabs creates a page for each stored name.
        ContextMenuStrip = New ContextMenuStrip

        RemoveMenuItem.Text = "Remove Selected Tab"
        ChangeNameMenuItem.Text = "Change Tab Name"
        ChangeNameMenuItem.DropDownItems.AddRange(New ToolStripItem() {NameChangeTextBox})
        ContextMenuStrip.Items.AddRange(New ToolStripItem() {RemoveMenuItem, ChangeNameMenuItem})

        TabData.TabViewNames.Add("Page 1")
        AddHandler SelectedIndexChanged, AddressOf me_SelectedIndexChanged
    End Sub

    Public Sub CloseAllOpenForms()
        Dim open_form As Form
        Dim open_forms() As Form = Form1.MdiChildren

        For i As Integer = 0 To open_forms.Length - 1

            open_form = open_forms(i)
            ' Log views are only hidden, so a page switch can show the same window again. Other
            ' windows lose their Tag before closing, so their FormClosing keeps their saved
            ' ViewData.
            If open_form.GetType.Name = _
                            "ELRALIXLogView" Then
                open_form.Visible = False
            Else
                open_form.Tag = Nothing
                open_form.Close()
            End If
        Next
    End Sub
    Public Sub UpdateStoredTabData()

        Dim setView As Form
        Dim setUserObj As UserObject
        Dim TabLoc As Point
        Dim TabSize As Size

        ' Every MDI child, hidden log views included, must hold a UserObject in Tag. An entry
        ' takes this window's position and size when name and type match, on whatever page it was
        ' saved.
        For i As Integer = 0 To Form1.MdiChildren.Length - 1
            setView = Form1.MdiChildren(i)
            setUserObj = setView.Tag

            For Each Item As ViewData In TabData.TabViewDataColl
                If Item.Name = setUserObj.Name And Item.Type = Form1.MdiChildren(i).GetType.FullName Then
                    TabLoc = setView.Location
                    TabSize = setView.Size
                    Item.Postion = TabLoc

                    Item.Size = TabSize
                    Item.Type = Form1.MdiChildren(i).GetType.FullName
                End If

            Next
        Next
    End Sub
    Friend WithEvents RemoveMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeNameMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NameChangeTextBox As New System.Windows.Forms.ToolStripTextBox

    Private Sub RemoveMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMenuItem.Click
        Dim nextTab As Integer
        ' The index is read first because removing the selected page changes SelectedIndex.
        ' Example: removing index 3 selects index 2.
        nextTab = SelectedIndex
        TabData.RemoveTabView(SelectedIndex)
        TabPages.Remove(SelectedTab)
        If nextTab > 1 Then
            SelectedIndex = nextTab - 1
        End If

    End Sub

    Private Sub FillStripTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NameChangeTextBox.KeyPress
        ' The name at the same index is replaced, so names stay aligned with pages for
        ' PopulateTabs.
        If e.KeyChar = ChrW(Keys.Return) Then
            TabPages(SelectedIndex).Text = NameChangeTextBox.Text
            TabData.TabViewNames.RemoveAt(SelectedIndex)
            TabData.TabViewNames.Insert(SelectedIndex, NameChangeTextBox.Text)

            ContextMenuStrip.Hide()
        End If
    End Sub

    Public Sub PopulateTabs()
        Dim tab_to_add As TabPage
        ' Each page goes just before the last, keeping "Add Page" last. Example: names A, B give
        ' [Add Page], [A, Add Page], [A, B, Add Page].
        TabPages.Clear()
        TabPages.Add("Add Page")

        For Each item As String In TabData.TabViewNames

            tab_to_add = New TabPage()
            TabPages.Insert(TabPages.Count - 1, tab_to_add)
            TabPages(TabPages.Count - 2).Text = item
        Next


    End Sub


    Private Sub ChangeNameMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeNameMenuItem.DropDownClosed
        ' The next rename starts from an empty box.
        NameChangeTextBox.Clear()
    End Sub
End Class

Partial Public Class ELRALIXTabControl
    ''' <summary>
    ''' Selecting "Add Page" (the last tab) inserts a new page before it and selects that page. While
    ''' PopulateTabs fills the strip, "Add Page" is selected before every name has its page, and no
    ''' page is added then. Selecting any other page stores and closes the open windows and opens
    ''' the saved views of that page where they were.
    ''' </summary>
    Private Sub me_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim NewIndex As Integer = SelectedIndex
        Dim PageName As String
        Dim UserObj As UserObject
        Dim View As Form

        ' The first test sees "Add Page" chosen, the second that every name already has a page.
        ' Example: pages [Page 1, Page 2, Add Page] and two names; index 2 passes both, so "Page
        ' 3" is added.
        If NewIndex = TabPages.Count - 1 And NewIndex = TabData.TabViewNames.Count Then
            ' Named as the first page is, by its place in the strip.
            PageName = "Page " & (NewIndex + 1)
            TabPages.Insert(NewIndex, PageName)
            TabData.TabViewNames.Insert(NewIndex, PageName)
            ' The insert may already have moved the selection onto the new page, and then this
            ' raises no event; the new page's views are opened below in either case.
            SelectedIndex = NewIndex
        End If
        ' After an insert Count has grown, so the new page passes this test.
        If NewIndex < TabPages.Count - 1 Then
            UpdateStoredTabData()
            CloseAllOpenForms()
            ' Each saved view opens as its opener opens it, and keeps its saved ViewData.
            For Each SavedView As ViewData In TabData.TabViewDataColl
                If SavedView.Tab = NewIndex Then
                    UserObj = ParameterSpace.Definition.GetUserObjectbyName(SavedView.Name)
                    View = Nothing
                    If SavedView.Type = GetType(ELRALIXLogView).FullName Then
                        ' CloseAllOpenForms only hid it, so the hidden one is shown again.
                        For Each OpenView As Form In Form1.MdiChildren
                            ' CloseAllOpenForms left this window's Tag set, so it is found by its
                            ' UserObject.
                            If TypeOf OpenView Is ELRALIXLogView AndAlso OpenView.Tag Is UserObj Then View = OpenView
                        Next
                        If View Is Nothing Then
                            View = New ELRALIXLogView(UserObj)
                            UserObj.AddView(View)
                        End If
                    ElseIf SavedView.Type = GetType(ELRALIXDigitalLogView).FullName Then
                        View = New ELRALIXDigitalLogView(UserObj)
                    Else
                        ' Log and digital log views open without this load.
                        If Not UserObj.Loaded Then ParameterSpace.Definition.LoadUserObject(UserObj)
                        Select Case SavedView.Type
                            Case GetType(GridViewObject).FullName
                                View = New GridViewObject(UserObj)
                                UserObj.AddView(View)
                                View.Font = New System.Drawing.Font("Times New Roman", 12.75!, _
                                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                            Case GetType(ELRALIXChartView).FullName
                                View = New ELRALIXChartView(UserObj)
                                UserObj.AddView(View)
                            Case GetType(ESLSSMErrorView).FullName
                                View = New ESLSSMErrorView(UserObj)
                            Case GetType(ELRALIXByteSelectView).FullName
                                View = New ELRALIXByteSelectView(UserObj)
                        End Select
                    End If
                    View.MdiParent = Form1
                    ' The saved position is applied after Show.
                    View.StartPosition = FormStartPosition.Manual
                    View.Show()
                    View.Location = SavedView.Postion
                    View.Size = SavedView.Size
                End If
            Next
        End If
    End Sub
End Class
