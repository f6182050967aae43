''' <summary>
''' Lists the error codes held in one byte per parameter of a UserObject, split into current and
''' stored codes. The constructor takes each parameter's address and persistence, registers the form
''' for those bytes and asks for a first read. MemoryUpdate stores each byte and redraws through
''' RemoteUpdateAll on the UI thread, where UpdateAll turns set bits into described codes. The
''' progress bar counts addresses updated since the last refresh.
''' </summary>
Public Class ESLSSMErrorView
    Implements MemoryDataSink, ELRALIXView

    Public Delegate Sub gridViewUpdate()
    Dim iUserObj As UserObject
    Dim ArrayLengths As Integer
    Dim AddressList() As Integer
    Dim ErrorCodes() As Byte
    Dim CodePersistence() As SSMErrorParameter.SSMErrorPersistence
    Dim tBitParam() As SSMErrorParameter
    Dim bUpdatedSinceRefresh() As Boolean
    Public Sub New(ByRef UsrObj As UserObject)

        iUserObj = UsrObj

        ' ArrayLengths is the last array index; Objects is read from index 1. Example: three
        ' objects give ArrayLengths 2 and items 1 to 3; none give -1 and loops that never run.
        ArrayLengths = iUserObj.Objects.Count - 1

        System.Array.Resize(AddressList, ArrayLengths + 1)
        System.Array.Resize(ErrorCodes, ArrayLengths + 1)
        System.Array.Resize(tBitParam, ArrayLengths + 1)
        System.Array.Resize(CodePersistence, ArrayLengths + 1)
        System.Array.Resize(bUpdatedSinceRefresh, ArrayLengths + 1)

        For i As Integer = 0 To ArrayLengths
            tBitParam(i) = iUserObj.Objects.Item(i + 1)

            AddressList(i) = tBitParam(i).GetNumericAddress()
            CodePersistence(i) = tBitParam(i).GetPersistence()
            ErrorCodes(i) = 0
            bUpdatedSinceRefresh(i) = False
        Next

        ' ELRALIXTabControl reads this Tag as the window's UserObject.
        tag = iUserObj
        ' Add any initialization after the InitializeComponent() call.
        Me.InitializeComponent()

        Text = iUserObj.Name
        pbLoading.Minimum = 0
        pbLoading.Maximum = ArrayLengths + 1
        pbLoading.Value = 0
        For i As Integer = 0 To ArrayLengths
            ' Registered for one byte each, so changes arrive through MemoryUpdate.
            ECUHardware.Memory.RegisterMemoryLocation(AddressList(i), 1, Me)
            ECUHardware.Memory.ReadMemoryAdHoc(AddressList(i), False)
        Next
        
    End Sub
    

    ''' <summary>
    ''' Can run off the UI thread; every entry with this address is updated.
    ''' </summary>
    Public Sub MemoryUpdate(ByVal Address As Integer, ByVal DataUpdate As Byte, ByVal WriteHint As Integer) Implements MemoryDataSink.MemoryUpdate
        For i As Integer = 0 To ArrayLengths
            If AddressList(i) = Address Then
                ErrorCodes(i) = DataUpdate
                bUpdatedSinceRefresh(i) = True
                RemoteUpdateAll()
            End If
        Next
    End Sub

    Public Sub UpdateAll()
        Dim bit_set As Integer
        Dim updatedCount As Integer
        Dim temp As Integer
        Dim tempString As String

        tempString = ""

        lbCurrentCodes.Items.Clear()
        lbStoredCodes.Items.Clear()
        updatedCount = 0
        For i As Integer = 0 To ArrayLengths
            bit_set = ErrorCodes(i)

            ' Bits are read low to high. Example: 5 reports bit 0, becomes 2, skips bit 1, then 1
            ' reports bit 2.
            For count As Integer = 0 To 7
                If bit_set Mod 2 = 1 Then
                    bit_set = bit_set - 1

                    ' Only bits that GetErrorDescription describes are listed, with the code it
                    ' returns in temp.
                    If (tBitParam(i).GetErrorDescription(count, temp, tempString)) Then


                        If CodePersistence(i) = SSMErrorParameter.SSMErrorPersistence.ErrorBitLive Then
                            lbCurrentCodes.Items.Add("(" & temp.ToString & ") " & tempString)
                        Else
                            lbStoredCodes.Items.Add("(" & temp.ToString & ") " & tempString)
                        End If

                    End If
                End If
                bit_set = bit_set >> 1
            Next
            If bUpdatedSinceRefresh(i) Then updatedCount = updatedCount + 1
        Next

        pbLoading.Minimum = 0
        pbLoading.Maximum = ArrayLengths + 1
        ' Example: two of four addresses updated fill half the bar.
        pbLoading.Value = updatedCount

    End Sub

    Public Sub RemoteUpdateAll() Implements ELRALIXView.RemoteUpdateAll
        If Me.InvokeRequired Then
            ' UpdateAll is queued on the UI thread without waiting.
            BeginInvoke(New gridViewUpdate(AddressOf UpdateAll))
        Else
            UpdateAll()
        End If

    End Sub

    Private Sub GridViewClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        ' No further updates reach a form whose handle is gone.
        ECUHardware.Memory.Deregister(Me)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        For i As Integer = 0 To ArrayLengths
            ' Flags are reset first, so the bar counts only replies to this refresh.
            bUpdatedSinceRefresh(i) = False
            ECUHardware.Memory.ReadMemoryAdHoc(AddressList(i), False)
        Next
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        For i As Integer = 0 To ArrayLengths
            ' Only stored-code addresses are reset and zeroed; the lists change when MemoryUpdate
            ' reports the new values.
            If CodePersistence(i) = SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric Then
                bUpdatedSinceRefresh(i) = False
            End If
        Next

        pbLoading.Value = 0
        For i As Integer = 0 To ArrayLengths
            If CodePersistence(i) = SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric Then
                ECUHardware.Memory.WriteMemoryAdHoc(AddressList(i), 0)
            End If
        Next
    End Sub

    Private Sub GridViewObject_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim TabViewFindData As ViewData = Nothing
        iUserObj.DeleteView(Me)


        ' A null Tag means a page switch closed the window, so its saved layout stays. Otherwise
        ' the last entry with this name is removed, of any type or page.
        If Not Tag Is Nothing Then

            For Each item As ViewData In TabData.TabViewDataColl
                If item.Name = iUserObj.Name Then
                    TabViewFindData = item
                End If
            Next

            If Not TabViewFindData Is Nothing Then

                TabData.TabViewDataColl.Remove(TabViewFindData)
            End If

        End If
    End Sub

End Class
