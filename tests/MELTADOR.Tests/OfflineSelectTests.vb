' Choosing a definition offline: the toolbar's New button opens the selector, and Select takes the
' program offline on the chosen row's definition. The program goes offline once a process, so the
' other rows' definitions are built directly, as Select has them built.
Public Class OfflineSelectTests
    ''' <summary>
    ''' Joins the names of the current definition's user objects with "|" into one string, so that
    ''' two definitions can be compared by what they hold.
    ''' </summary>
    Private Function ObjectNames() As String
        Return OnUi(Function() String.Join("|", CType(ParameterSpace.Definition.GetUserObjects(), Collection).Cast(Of UserObject)().Select(Function(Item) Item.Name)))
    End Function

    <Fact>
    Public Sub NewButtonChoosesADefinitionOffline()
        Dim Rows As String() = OnUi(Function()
                                        Main.NewToolStripButton.PerformClick()
                                        Dim Selector As ECUDefinitionSelect = MELTADOR.My.MyProject.Forms.ECUDefinitionSelect
                                        Dim Names As String() = Selector.ECUDefSelList.Items.Cast(Of ListViewItem)().Select(Function(Item) Item.Text).ToArray()
                                        Selector.ECUDefSelList.Items(2).Selected = True
                                        Selector.ECUDefSelButton.PerformClick()
                                        Return Names
                                    End Function)
        Assert.Equal(New String() {"Subaru92_6", "Impreza97_8", "Legacy97_8", "Forrester97_8"}, Rows)
        Assert.Equal(ECUVersion.ParamDef.Legacy97_8, ECUHardware.Version.ParamDefinition)
        Assert.True(WaitFor(Function() Main.ToolStripStatusLabel1.Text = "Offline Mode"))
        Assert.True(OnUi(Function() Main.ESLTV.Nodes.Count > 0 AndAlso Main.ESLTVLog.Nodes.Count > 0))
        Dim Chosen As String = ObjectNames()

        Dim Built As New Dictionary(Of ECUVersion.ParamDef, String)
        ' Parses each row's text as a ParamDef, so every row must be spelled exactly like an enum
        ' member or Parse throws.
        For Each Row As ECUVersion.ParamDef In Rows.Select(Function(Name) [Enum].Parse(GetType(ECUVersion.ParamDef), Name))
            ' Setting ParamDefinition and then calling Create_Definition rebuilds the definition
            ' in place; after the loop, the last row's definition, Forrester97_8, is the one left
            ' loaded.
            OnUi(Sub()
                     ECUHardware.Version.ParamDefinition = Row
                     ParameterSpace.Definition.Create_Definition()
                 End Sub)
            Built(Row) = ObjectNames()
        Next
        ' The offline choice must give the same object names as building Legacy97_8 directly.
        Assert.Equal(Built(ECUVersion.ParamDef.Legacy97_8), Chosen)
        Assert.All(Built.Values, Sub(Names) Assert.NotEmpty(Names))
        ' The first three definitions must each give a different set of names; Forrester97_8 is
        ' not part of this count.
        Assert.Equal(3, New String() {Built(ECUVersion.ParamDef.Subaru92_6), Built(ECUVersion.ParamDef.Impreza97_8), Built(ECUVersion.ParamDef.Legacy97_8)}.Distinct().Count())
    End Sub
End Class
