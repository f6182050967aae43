Public Class TabViewDataColln
    Public TabViewDataColl As List(Of ViewData)
    Public TabViewNames As List(Of String)              'XMLLoad
    Public Defn As ECUVersion.ParamDef                  'Defined at runtime
    Public Ver As String                                'XMLLoad

    Public Sub New()
        TabViewDataColl = New List(Of ViewData)
        TabViewNames = New List(Of String)
    End Sub

    ''' <summary>
    ''' Iterates a copy so removal mid-loop is allowed. Views on later tabs shift down one so Tab
    ''' indexes still line up with TabViewNames after RemoveAt.
    ''' </summary>
    Public Sub RemoveTabView(ByRef TabInd As Integer)
        Dim vData As ViewData

        'Remove the tabview
        For Each vData In TabViewDataColl.ToArray
            If vData.Tab = TabInd Then
                TabViewDataColl.Remove(vData)
            End If

            'Readjust tab indexes
            If vData.Tab > TabInd Then
                vData.Tab -= 1
            End If
        Next

        'Remove the tab name from the list
        TabViewNames.RemoveAt(TabInd)
    End Sub
End Class
