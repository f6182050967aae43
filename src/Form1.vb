' Runs the main MDI window of the mapping tool. It holds the two tree views, the status strip, the
' menus and the tool buttons, and it passes their commands to the shared ECUHardware and
' ParameterSpace objects and to one CommsUI instance. Load checks the registry handler, restores
' the map choice and fills the three status slots. It then gives this form to the memory, comms
' and data-log objects, whose threads call back through the Remote methods; those methods queue
' the UI work onto the form's thread with BeginInvoke. Once memory initialisation is reported, the
' form builds the definition and fills the trees, and it handles parameter files, XML user views,
' undo, logging and the grid toggles.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Public Class Form1
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Both tree views are put into the split container's panels in Load. NotifyMemoryInitialised
    ''' clears and repopulates them once a definition is loaded.
    ''' </summary>
    Public ESLTV As New ELRALIXTreeView
    Public ESLTVLog As New ELRALIXLogTreeView

    ''' <summary>
    ''' These parallel arrays hold three status slots: 0 is connection, 1 is ECU type and 2 is
    ''' logging, as seeded in Load. Load sizes both to three. RemoteUpdateStatusCtrl writes them
    ''' from other threads and checks its index against that size, and UpdateStatusCtrl copies them
    ''' onto the three labels.
    ''' </summary>
    Private strStatusString() As String
    Private colStatusColour() As Color
    ''' <summary>
    ''' These hold the queue lengths from the last report to RemoteUpdateCommQStatus, so a report
    ''' with the same counts posts no redraw.
    ''' </summary>
    Dim nWriteQueueLength As Integer
    Dim nReadQueueLength As Integer

    ''' <summary>
    ''' Serialises writers of the status arrays on caller threads against the UI thread copying them
    ''' into the labels.
    ''' </summary>
    Private StatusUpdateLock As New System.Threading.ReaderWriterLockSlim
    ''' <summary>
    ''' Main must return True or the form closes during Load. The handler also keeps the
    ''' "CurrentMap" choice between runs.
    ''' </summary>
    Dim RegHdlr As New RegistryHandler
    ''' <summary>
    ''' Created in Load, so every handler that uses it relies on Load having finished.
    ''' </summary>
    Dim PrimaryComms As CommsUI

    ''' <summary>
    ''' Order matters here. The status arrays are filled and shown before this form is handed to the
    ''' memory, comms and data-log objects, so any callback through RemoteUpdateStatusCtrl finds
    ''' three slots ready. The queue tidy thread starts last, once everything it may report to is
    ''' wired up.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RegHdlr.Main Then

        Else
            ' When RegHdlr.Main returns False the window closes at once, and none of the setup
            ' below runs.
            Me.Close()
            Exit Sub
        End If

        ' Restores the saved map mode. The two menu items are kept mutually exclusive, and
        ' ECUHardware.CurrentMap follows whichever one is checked.
        If RegHdlr.ReadSubKey("CurrentMap") Then
            CurrentMapToolStripMenuItem.Checked = True
            MapNToolStripMenuItem.Checked = False
            ECUHardware.CurrentMap = True
        Else
            CurrentMapToolStripMenuItem.Checked = False
            MapNToolStripMenuItem.Checked = True
            ECUHardware.CurrentMap = False
        End If


        Me.IsMdiContainer = True
        Me.Text = "ELRALIX Live Subaru Engine Mapping Software"
        Me.ClientSize = New System.Drawing.Size(600, 400)
        SplitContainer1.Panel1.Controls.Add(ESLTV)
        SplitContainer1.Panel2.Controls.Add(ESLTVLog)

        ' The arrays start as Nothing, so Array.Resize creates each with three slots.
        Array.Resize(Me.strStatusString, 3)
        Array.Resize(Me.colStatusColour, 3)
        strStatusString(0) = "No Connection"
        colStatusColour(0) = Color.Silver
        strStatusString(1) = "ECU Type"
        colStatusColour(1) = Color.Silver
        strStatusString(2) = "Logging Off"
        colStatusColour(2) = Color.Silver
        UpdateStatusCtrl()

        nWriteQueueLength = 0
        nReadQueueLength = 0

        ECUHardware.Memory.SetStatusUpdateCtrl(Me)
        PrimaryComms = New CommsUI()
        PrimaryComms.SetStatusCtrl(Me)
        ECUHardware.DataLog.SetMainFormWindow(Me)
        ' This thread is stopped in FormClosing by KillQueueTidyThread.
        ECUHardware.Memory.LaunchQueueTidyThread()


    End Sub

    Private Sub ConnectToCarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToCarToolStripMenuItem.Click

        ' Once the application has committed to offline mapping, connecting is refused with a
        ' message; in any other mode the request goes to PrimaryComms.
        If ParameterSpace.ApplicationStatus <> AppRunMode.OfflineMapping Then
            PrimaryComms.ConnectToCar()
        Else
            MsgBox("Cannot connect to car in Offline Mode", , "ELRALIX Live Mapping Utility")
        End If
    End Sub

    Private Sub EndSessionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndSessionToolStripMenuItem.Click
        ' In offline mode there is no car session, so the call is skipped.
        If ParameterSpace.ApplicationStatus <> AppRunMode.OfflineMapping Then
            PrimaryComms.EndSession(False)
        End If
    End Sub

    ''' <summary>
    ''' Copies the three status slots onto the three strip labels. It touches controls, so it must
    ''' run on the UI thread, which the remote callers reach through BeginInvoke. It takes the write
    ''' lock even though it only reads, so no writer can change a slot partway through the copy.
    ''' </summary>
    Sub UpdateStatusCtrl()


        StatusUpdateLock.EnterWriteLock()
        ToolStripStatusLabel1.Text = strStatusString(0)
        ToolStripStatusLabel1.BackColor = colStatusColour(0)
        ToolStripStatusLabel2.Text = strStatusString(1)
        ToolStripStatusLabel2.BackColor = colStatusColour(1)
        ToolStripStatusLabel3.Text = strStatusString(2)
        ToolStripStatusLabel3.BackColor = colStatusColour(2)
        StatusUpdateLock.ExitWriteLock()

    End Sub

    ''' <summary>
    ''' This delegate has no parameters, so RemoteConnectWithPINToolStripMenuItem_Click also uses it
    ''' for ConnectWithUserPin.
    ''' </summary>
    Delegate Sub delUpdateStatusCtrl()

    ''' <summary>
    ''' Can be called from any thread. It stores text and colour in one slot under the lock, then
    ''' posts UpdateStatusCtrl without waiting for it. An index outside 0 to 2 is ignored without
    ''' notice. For example, index 2 with "Logging On" changes only the third label, and leaving the
    ''' index out writes the connection slot.
    ''' </summary>
    Public Sub RemoteUpdateStatusCtrl(ByVal InStatusUpdate As String, ByVal InStatusColour As Color, Optional ByVal statusIndex As Integer = 0)
        If statusIndex >= 0 And statusIndex < strStatusString.Count Then
            StatusUpdateLock.EnterWriteLock()
            strStatusString(statusIndex) = InStatusUpdate
            colStatusColour(statusIndex) = InStatusColour
            StatusUpdateLock.ExitWriteLock()
            Me.BeginInvoke(New delUpdateStatusCtrl(AddressOf UpdateStatusCtrl))

        End If
    End Sub


    Delegate Sub delNotifyMemInit(ByVal InitType As AppRunMode)

    ''' <summary>
    ''' Acts only while ApplicationStatus is still NotYetSelected. Once it sets the status to
    ''' InitType, later notifications do nothing. For offline mapping it first builds the memory map
    ''' from file and starts the file protocol. Then it clears both trees, creates the definition
    ''' and, if that loads, fills the trees and sets the auto-mark rule.
    ''' </summary>
    Public Sub NotifyMemoryInitialised(ByVal InitType As AppRunMode)

        If ParameterSpace.ApplicationStatus = AppRunMode.NotYetSelected Then
            If InitType = AppRunMode.OfflineMapping Then
                'Allocate Memory Here
                ECUHardware.Version.CreateMemoryMapFromFile()


                'Offline Initialisation
                PrimaryComms.LaunchFileProtocol()
            End If

            ' The mode is set before Create_Definition, so anything that runs from there already
            ' sees the chosen mode.
            ParameterSpace.ApplicationStatus = InitType
            ESLTV.Nodes.Clear()
            ESLTVLog.Nodes.Clear()
            ParameterSpace.Definition.Create_Definition()

            If ParameterSpace.Definition.IsCollectionLoaded Then
                ESLTV.Populate()
                ESLTVLog.Populate()
                ConfigureAutoMarkTool()
            End If

            If InitType = AppRunMode.OfflineMapping Then
                ' Offline mode fixes BoostScale at 64. It writes slot 0 directly and refreshes,
                ' which works because this method runs on the UI thread.
                ECUHardware.BoostScale = 64
                strStatusString(0) = "Offline Mode"
                colStatusColour(0) = Color.Lime
                UpdateStatusCtrl()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Entry point for other threads. It posts NotifyMemoryInitialised to the UI thread, with the
    ''' mode packed as a one-element argument array.
    ''' </summary>
    Public Sub RemoteNotifyMemoryInitialised(ByVal InputInitType As AppRunMode)

        Me.BeginInvoke(New delNotifyMemInit(AddressOf NotifyMemoryInitialised), New Object() {InputInitType})


    End Sub

    ''' <summary>
    ''' Stops background work before the window goes: the tidy thread first, then the wideband link.
    ''' If a memory map exists, it asks the comms session to end and then blocks the UI thread until
    ''' the connection drops.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ECUHardware.Memory.KillQueueTidyThread()
        ECUHardware.DataLog.DisconnectFromWideband(False)

        If ECUHardware.Version.IsMemoryMapInitialised Then

            PrimaryComms.EndSession(False)

            Dim SafetyCounter As Integer
            Dim IsClosing As Boolean
            IsClosing = False
            SafetyCounter = 0
            ' Each pass sleeps 50 ms. At pass 20, about 1 s in, EndSession is asked again. At pass
            ' 41, about 2.05 s in, the user is told and the comms thread is stopped by
            ' EmergencyShutdownThread. The loop ends as soon as IsConnected turns False.
            Do Until IsClosing
                Sleep(50)
                SafetyCounter = SafetyCounter + 1
                If Not PrimaryComms.IsConnected Then
                    IsClosing = True
                ElseIf SafetyCounter = 20 Then
                    PrimaryComms.EndSession(False)
                ElseIf SafetyCounter > 40 Then
                    MsgBox("Serial Comms Thread Failed to Shut Down")
                    PrimaryComms.EmergencyShutdownThread()
                    IsClosing = True
                End If
            Loop
        End If


    End Sub

    ''' <summary>
    ''' While connected, the file dialog opens only once a definition is loaded; when not connected
    ''' it opens regardless. The file is read in OpenFileDialog1_FileOk.
    ''' </summary>
    Private Sub LoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadToolStripMenuItem.Click
        If PrimaryComms.IsConnected Then
            If ParameterSpace.Definition.IsCollectionLoaded Then
                OpenFileDialog1.ShowDialog()
            End If
        Else
            OpenFileDialog1.ShowDialog()
        End If
    End Sub


    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveFileDialog1.Title = "Save ELRALIX File"
        SaveFileDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Writes the parameter text file. It has five header lines, then an "Object:" line for each
    ''' eligible user object. Under each object go a "Parameter:" line per parameter, one
    ''' comma-separated line per data row and a blank line. A "DateStamp:" line ends the file. While
    ''' IsBkgdlDone is False nothing is written, but the dialog still closes because e.Cancel is not
    ''' set.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        If Not (ECUHardware.Memory.IsBkgdlDone) Then
            MsgBox("ECU still downloading in background", , "ELRALIX Live Mapping Utility")
            Exit Sub
        End If

        If Not (SaveFileDialog1.FileName = "") Then
            If ParameterSpace.Definition.IsCollectionLoaded Then

                Dim WriteFile As StreamWriter
                WriteFile = New StreamWriter(SaveFileDialog1.FileName)

                WriteFile.WriteLine("ELRALIX Parameter File")
                WriteFile.WriteLine("Version: 1.0")
                WriteFile.WriteLine("Definition: " + ECUHardware.Version.ParamDefinition.ToString)
                WriteFile.WriteLine("ELRALIXVersion: " + ECUHardware.Version.GetELRALIXVersionString())
                WriteFile.WriteLine("SSMVersion: " + ECUHardware.Version.GetSSMVersionString())

                For Each uo As UserObject In ParameterSpace.Definition.GetUserObjects
                    ' Log parameters, log lists, log tables and the object named "Total Ignition
                    ' Map" are left out. Objects not yet loaded are loaded first so their values
                    ' exist. Read-only objects are loaded but not written.
                    If (uo.Type <> UserObject.UserObjectType.LogParam) And (uo.List <> UserObject.ListType.LogList) And (uo.List <> UserObject.ListType.LogTable) And (uo.Name <> "Total Ignition Map") Then
                        If Not uo.Loaded Then
                            ParameterSpace.Definition.LoadUserObject(uo)
                        End If
                        If Not uo.ReadOnlyObj Then
                            WriteFile.WriteLine("Object: " + uo.Name)
                            For Each prm As Parameter In uo.Objects
                                WriteFile.WriteLine("Parameter: " + prm.Description)
                                Dim cntr, cellValue As Integer
                                cntr = 0
                                cellValue = -1
                                Dim rowText As String = ""

                                ' The outer loop runs over rows (k up to SizeY) and the inner loop
                                ' over columns (i up to SizeX), so GetData takes column then row.
                                ' For example, SizeX 3 and SizeY 2 give two lines of three values
                                ' such as "10, 12, 14".
                                For k As Integer = 0 To prm.ParamdataStore.iParam.SizeY - 1
                                    For i As Integer = 0 To prm.ParamdataStore.iParam.SizeX - 1
                                        cellValue = prm.ParamdataStore.GetData(i, k)
                                        rowText = rowText + cellValue.ToString + ", "

                                        cntr = cntr + 1
                                    Next

                                    ' Removing the last two characters drops the trailing ", "
                                    ' left by the inner loop.
                                    WriteFile.WriteLine(rowText.Remove(rowText.Length - 2))
                                    rowText = ""

                                Next
                                WriteFile.WriteLine()
                            Next

                        End If
                    End If
                Next
                WriteFile.Write("DateStamp: ")
                ' The time is written in the current culture's format.
                WriteFile.WriteLine(DateTime.Now())
                WriteFile.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' LoadObject parses the chosen file. Only a valid result opens the selection dialog, modally
    ''' and initialised with that parsed file. An invalid file is dropped without a message.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

        Dim LoadTarget As New LoadObject(OpenFileDialog1.FileName)
        If LoadTarget.Valid Then
            Dim UserSelectForm As New UserObjectSelect
            UserSelectForm.Initialise(LoadTarget)
            UserSelectForm.ShowInTaskbar = True
            UserSelectForm.ShowDialog()
        End If


    End Sub

    ''' <summary>
    ''' Finds the control under the mouse pointer within ActiveControl, then looks one level deeper
    ''' if that child is a TableLayoutPanel. It returns Nothing when nothing is under the pointer or
    ''' the child is any other control. So the clipboard buttons can only reach a control inside a
    ''' table layout panel that sits directly in the active control.
    ''' </summary>
    Private Function GetRealChild() As Object

        Dim child As Control = ActiveControl.GetChildAtPoint(ActiveControl.PointToClient(Cursor.Position))
        Dim realChild As Control = Nothing
        If Not child Is Nothing Then

            'check to see if the child found is a TableLayoutPanel
            If child.GetType().ToString = "System.Windows.Forms.TableLayoutPanel" Then
                ' The string comparison matches the exact type only, so a class derived from
                ' TableLayoutPanel is not looked into.
                realChild = child.GetChildAtPoint(child.PointToClient(Cursor.Position))
            End If
        End If
        Return realChild
    End Function

    ''' <summary>
    ''' The definition selection form opens only before a memory map exists. After that the button
    ''' does nothing.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripButton.Click
        If Not (ECUHardware.Version.IsMemoryMapInitialised) Then
            ECUDefinitionSelect.Visible = True
        End If
    End Sub

    Private Sub OpenToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripButton.Click
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        SaveFileDialog1.Title = "Save ELRALIX File"
        SaveFileDialog1.ShowDialog()
    End Sub

    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripButton.Click
        PrintDialog1.ShowDialog()

    End Sub

    Private Sub CutToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripButton.Click

        ' Like the Copy button, this calls DataGridCopy on the grid under the pointer and does
        ' nothing when the pointer is over anything else.
        Dim ctrl As Control = CType(GetRealChild, Control)
        Dim ESLDGV As ELRALIXDataGridView

        If Not (ctrl Is Nothing) Then
            ' The type test is exact, so a class derived from ELRALIXDataGridView is not handled
            ' here.
            If ctrl.GetType Is GetType(ELRALIXDataGridView) Then
                ESLDGV = CType(ctrl, ELRALIXDataGridView)
                ESLDGV.DataGridCopy()
                Exit Sub
            End If
        End If


    End Sub

    Private Sub CopyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripButton.Click
        Dim ctrl As Control = CType(GetRealChild, Control)
        Dim ESLDGV As ELRALIXDataGridView

        If Not (ctrl Is Nothing) Then
            If ctrl.GetType Is GetType(ELRALIXDataGridView) Then
                ESLDGV = CType(ctrl, ELRALIXDataGridView)
                ESLDGV.DataGridCopy()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pastes into the grid under the pointer. As with copy, only an exact ELRALIXDataGridView
    ''' reached through GetRealChild is affected.
    ''' </summary>
    Private Sub PasteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripButton.Click
        Dim ctrl As Control = CType(GetRealChild, Control)
        Dim ESLDGV As ELRALIXDataGridView

        If Not (ctrl Is Nothing) Then
            If ctrl.GetType Is GetType(ELRALIXDataGridView) Then
                ESLDGV = CType(ctrl, ELRALIXDataGridView)
                ESLDGV.DataGridPaste()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub HelpToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripButton.Click

    End Sub

    Private Sub TabControl1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseClick
        ' A right-click shows the click position in a message box.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            MsgBox(e.Location.ToString)
        End If
    End Sub

    Private Sub SaveViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveViewToolStripMenuItem.Click

        ' User views can be saved only once a definition is loaded; otherwise the menu item does
        ' nothing.
        If ParameterSpace.Definition.IsCollectionLoaded Then
            SaveFileDialog2.Title = "Save User View"
            SaveFileDialog2.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' UpdateStoredTabData runs first, so TabData holds the current tab layout before it is
    ''' serialised. The version is stamped as "1", which OpenFileDialog2_FileOk requires, and Defn
    ''' is stamped from the current definition. An existing file at the path is overwritten.
    ''' </summary>
    Private Sub SaveFileDialog2_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog2.FileOk
        TabControl1.UpdateStoredTabData()
        If Not (SaveFileDialog2.FileName = "") Then

            ParameterSpace.TabData.Ver = "1"
            ' A ParamDefinition of Unknown means nothing is written and no message is shown.
            If ECUHardware.Version.ParamDefinition = ECUVersion.ParamDef.Unknown Then
                Exit Sub
            Else

                ParameterSpace.TabData.Defn = ECUHardware.Version.ParamDefinition

                Dim XMLWriter As StreamWriter
                XMLWriter = New StreamWriter(SaveFileDialog2.FileName)

                ' The serialiser takes its type from the live TabData object, and loading uses the
                ' same type.
                Dim serializer As XmlSerializer = New XmlSerializer(ParameterSpace.TabData.GetType)
                serializer.Serialize(XMLWriter, ParameterSpace.TabData)
                XMLWriter.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a saved user view into TabData. The XML reader has DTD processing prohibited and no
    ''' resolver, so a file that contains a DTD fails to deserialise and takes the error branch
    ''' below.
    ''' </summary>
    Private Sub OpenFileDialog2_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk
        Dim XMLReader As StreamReader = Nothing
        Dim XMLFile As TabViewDataColln = New TabViewDataColln
        Dim strFileName As String

        ' Without a loaded definition the chosen file is not opened at all.
        If ParameterSpace.Definition.IsCollectionLoaded Then

            strFileName = OpenFileDialog2.FileName

            Dim serializer As XmlSerializer = New XmlSerializer(ParameterSpace.TabData.GetType)
            Dim readerSettings As New XmlReaderSettings()
            readerSettings.DtdProcessing = DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing

            ' Any failure to open or deserialise the file closes it, says so and leaves TabData
            ' unchanged.
            Try

                XMLReader = New StreamReader(strFileName)
                XMLFile = CType(serializer.Deserialize(System.Xml.XmlReader.Create(XMLReader, readerSettings)), TabViewDataColln)
            Catch
                If XMLReader IsNot Nothing Then XMLReader.Close()
                MsgBox("Cannot Load User View Data File", , "ELRALIX Live Mapping Utility")
                Exit Sub
            End Try

            XMLReader.Close()

            ' Only version "1" is accepted. Its fields are copied one by one into the existing
            ' TabData, and the open view forms are closed before the tabs are rebuilt from the new
            ' data.
            If XMLFile.Ver = "1" Then
                'Correct File Version
                ParameterSpace.TabData.TabViewDataColl = XMLFile.TabViewDataColl
                ParameterSpace.TabData.TabViewNames = XMLFile.TabViewNames
                ParameterSpace.TabData.Ver = XMLFile.Ver
                ParameterSpace.TabData.Defn = XMLFile.Defn
                TabControl1.CloseAllOpenForms()
                TabControl1.PopulateTabs()
                ' From no selection, so that the first page's views open also when it was selected.
                TabControl1.SelectedIndex = -1
                TabControl1.SelectedIndex = 0

            Else
                ' On a version mismatch TabData and the open tabs stay as they were.
                MsgBox("Incorrect Version of User View Data File", , "ELRALIX Live Mapping Utility")

            End If

        End If

    End Sub

    Private Sub LoadViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadViewToolStripMenuItem.Click
        ' Without a definition, the definition selection form opens in place of the file dialog.
        If ParameterSpace.Definition.IsCollectionLoaded Then
            OpenFileDialog2.ShowDialog()
        Else
            ECUDefinitionSelect.Visible = True
        End If
    End Sub

    Private Sub StartLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartLogToolStripMenuItem.Click
        ' The Play button calls the same LogStore method, and Stop and Pause likewise share
        ' UIPressStop.
        ECUHardware.DataLog.LogStore.UIPressRecordTable()
    End Sub

    Private Sub StopLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopLogToolStripMenuItem.Click
        ECUHardware.DataLog.LogStore.UIPressStop()
    End Sub

    Private Sub SaveLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogToolStripMenuItem.Click
        ECUHardware.DataLog.LogStore.UIExportLogData()
    End Sub


    ''' <summary>
    ''' Connects the wideband link before enabling wideband logging. Disconnecting below runs in the
    ''' reverse order, with logging disabled before the link closes.
    ''' </summary>
    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ECUHardware.DataLog.UIConnectToWideband()
        ECUHardware.DataLog.LogStore.UIEnableWidebandLogging(True)
    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ECUHardware.DataLog.LogStore.UIEnableWidebandLogging(False)
        ECUHardware.DataLog.DisconnectFromWideband(True)

    End Sub

    Private Sub PauseToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseToolStripButton.Click
        ECUHardware.DataLog.LogStore.UIPressStop()
    End Sub

    Private Sub PlayToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayToolStripButton.Click
        ECUHardware.DataLog.LogStore.UIPressRecordTable()
    End Sub


    ''' <summary>
    ''' Cancelling the font dialog changes nothing. On OK, each grid from GetAllDGVs gets a new
    ''' DataGridViewCellStyle carrying the chosen font, replacing its previous default cell style.
    ''' Its row template's minimum height is set from the font's point size, converted to a whole
    ''' number, so 9.75 pt gives 10.
    ''' </summary>
    Private Sub FontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FlDlg As New FontDialog
        Dim ctrls As List(Of ELRALIXDataGridView)
        Dim dgvc As DataGridViewCellStyle
        If FlDlg.ShowDialog = DialogResult.OK Then

            ctrls = ParameterSpace.Definition.GetAllDGVs()
            For Each dgv As ELRALIXDataGridView In ctrls
                dgvc = New DataGridViewCellStyle()
                dgv.DefaultCellStyle = dgvc
                dgvc.Font = FlDlg.Font
                dgv.RowTemplate.MinimumHeight = FlDlg.Font.Size
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clears the trail on every grid that GetAllDGVs returns.
    ''' </summary>
    Private Sub ClearTrailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearTrailToolStripMenuItem.Click
        Dim ctrls As List(Of ELRALIXDataGridView)
        ctrls = ParameterSpace.Definition.GetAllDGVs()
        For Each dgv As ELRALIXDataGridView In ctrls
            dgv.MenuClearTrail()
        Next
    End Sub

    ''' <summary>
    ''' The menu text holds the toggle state. "Trace Off" means tracing is on, so a click turns it
    ''' off on each grid and recolours it; the other branch turns it back on. The label is set
    ''' inside the loops, so with no grids it does not change.
    ''' </summary>
    Private Sub TraceOffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraceOffToolStripMenuItem.Click
        Dim ctrls As List(Of ELRALIXDataGridView)
        ctrls = ParameterSpace.Definition.GetAllDGVs()
        If (TraceOffToolStripMenuItem.Text = "Trace Off") Then
            For Each dgv As ELRALIXDataGridView In ctrls
                dgv.TraceOff()
                dgv.DataGridColor()
                TraceOffToolStripMenuItem.Text = "Trace On"
            Next
        Else
            For Each dgv As ELRALIXDataGridView In ctrls
                dgv.Trace_On()
                TraceOffToolStripMenuItem.Text = "Trace Off"
            Next

        End If
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it posts ConnectWithUserPin with
    ''' BeginInvoke; on the UI thread it calls it directly.
    ''' </summary>
    Public Sub RemoteConnectWithPINToolStripMenuItem_Click()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New delUpdateStatusCtrl(AddressOf ConnectWithUserPin))
        Else
            ConnectWithUserPin()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the PIN dialog until a PIN is valid or the user backs out. Cancelling the dialog
    ''' ends the loop. An invalid PIN shows a warning: OK on the warning reopens the dialog, and
    ''' Cancel sets result to Cancel and ends the loop.
    ''' </summary>
    Private Sub ConnectWithUserPin()

        Dim PasswordOK As Boolean
        Dim result As DialogResult

        Dim UserPinNumberDialog As New UserPinNumberDlg
        PasswordOK = False
        Do Until PasswordOK
            UserPinNumberDialog.ShowInTaskbar = True
            result = UserPinNumberDialog.ShowDialog()

            If result = DialogResult.OK Then
                If ECUHardware.Version.IsThisPinValid(UserPinNumberDialog.PasswordTextBox.Text()) Then
                    PasswordOK = True
                Else
                    result = MessageBox.Show("Password not valid: must be 6 to 32 characters, and may only contain upper and lower case characters, numbers and some punctuation symbols", "ELRALIX Mapping Utility", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                    If result <> DialogResult.OK Then
                        PasswordOK = True
                    End If
                End If
            Else
                PasswordOK = True

            End If


        Loop

        ' Result can be OK here only after a valid PIN, because OK on the warning loops again.
        ' Only then is the PIN stored and a connection started.
        If result = DialogResult.OK Then
            ECUHardware.Version.SetUserPinNumberText(UserPinNumberDialog.PasswordTextBox.Text)
            PrimaryComms.ConnectToCar()
        End If
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button share this handler. Only the button gets its tooltip
    ''' refreshed with the new undo message, then it is hidden and shown again.
    ''' </summary>
    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click, UndoToolButton.Click
        If Not ParameterSpace.UserUndo.ExecuteUndoCommand Then
            MsgBox("Could not complete Undo Command", , "ELRALIX Mapping Utility")
        End If
        If TypeOf (sender) Is ToolStripButton Then
            Dim UT As ToolStripButton
            UT = CType(sender, ToolStripButton)
            UT.ToolTipText = ParameterSpace.UserUndo.GetUndoMessage
            UT.Visible = False
            UT.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the undo handler using the redo command and message.
    ''' </summary>
    Private Sub RedoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click, RedoToolButton.Click
        If Not ParameterSpace.UserUndo.ExecuteRedoCommand Then
            MsgBox("Could not complete Redo Command", , "ELRALIX Mapping Utility")
        End If
        If TypeOf (sender) Is ToolStripButton Then
            Dim UT As ToolStripButton
            UT = CType(sender, ToolStripButton)
            UT.ToolTipText = ParameterSpace.UserUndo.GetRedoMessage
            UT.Visible = False
            UT.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Reads the undo message afresh each time the pointer enters, so the tooltip follows the
    ''' latest GetUndoMessage even after edits made through other controls.
    ''' </summary>
    Private Sub UndoToolButton_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolButton.MouseEnter
        If TypeOf (sender) Is ToolStripButton Then
            Dim UT As ToolStripButton
            UT = CType(sender, ToolStripButton)
            UT.ToolTipText = ParameterSpace.UserUndo.GetUndoMessage
        End If
    End Sub

    ''' <summary>
    ''' Does the same for redo using GetRedoMessage.
    ''' </summary>
    Private Sub RedoToolButton_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolButton.MouseEnter
        If TypeOf (sender) Is ToolStripButton Then
            Dim RT As ToolStripButton
            RT = CType(sender, ToolStripButton)
            RT.ToolTipText = ParameterSpace.UserUndo.GetRedoMessage
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' The deployment version is read only when no debugger is attached; under a debugger the
        ' text "Debug Mode" is shown instead.
        Dim DebugMode = System.Diagnostics.Debugger.IsAttached
        Dim VerNum As String
        If Not DebugMode Then
            VerNum = "Version : " + My.Application.Deployment.CurrentVersion.ToString
        Else
            VerNum = "Debug Mode"
        End If
        MsgBox("ELRALIX Live Mapping Utility " + VerNum + Chr(13) + "Copyright ELRALIX 2011", , "ELRALIX Live Mapping Utility")
    End Sub

    ''' <summary>
    ''' Works like the trace toggle, using "Trail Off" and "Trail On" as the state held in the menu
    ''' text.
    ''' </summary>
    Private Sub TrailOnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrailOnToolStripMenuItem.Click
        Dim ctrls As List(Of ELRALIXDataGridView)
        ctrls = ParameterSpace.Definition.GetAllDGVs()
        If (TrailOnToolStripMenuItem.Text = "Trail Off") Then
            For Each dgv As ELRALIXDataGridView In ctrls
                dgv.TrailOff()
                dgv.DataGridColor()
                TrailOnToolStripMenuItem.Text = "Trail On"
            Next
        Else
            For Each dgv As ELRALIXDataGridView In ctrls
                dgv.Trail_On()
                TrailOnToolStripMenuItem.Text = "Trail Off"
            Next
        End If

    End Sub

    Delegate Sub delUpdateCommQStatus()
    ''' <summary>
    ''' Called with the current counts from outside the UI thread. It posts UpdateCommQStatus only
    ''' when either count differs from the stored one, so repeated identical reports cost no UI
    ''' work. The new counts are stored before posting, so the UI thread reads them from the fields.
    ''' </summary>
    Public Sub RemoteUpdateCommQStatus(ByVal PendingWrites As Integer, ByVal PendingReads As Integer)

        If (PendingWrites <> nWriteQueueLength) Or (PendingReads <> nReadQueueLength) Then
            nWriteQueueLength = PendingWrites
            nReadQueueLength = PendingReads
            Me.BeginInvoke(New delUpdateCommQStatus(AddressOf UpdateCommQStatus))

        End If
    End Sub

    ''' <summary>
    ''' Shows each count as three zero-padded digits, or "+++" above 999. For example, 7 pending
    ''' writes and 1234 pending reads display as "WQ: 007 RQ: +++".
    ''' </summary>
    Public Sub UpdateCommQStatus()
        Dim PendingWrites As String
        Dim PendingReads As String

        Select Case nWriteQueueLength
            Case Is > 999
                PendingWrites = "+++"

            Case Else
                PendingWrites = nWriteQueueLength.ToString("D3")

        End Select


        Select Case nReadQueueLength
            Case Is > 999
                PendingReads = "+++"

            Case Else
                PendingReads = nReadQueueLength.ToString("D3")

        End Select
        CommQueueStatusLabel.Text = "WQ: " + PendingWrites + " RQ: " + PendingReads

    End Sub

    Private Sub SaveLogStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogStripButton1.Click

        ECUHardware.DataLog.LogStore.UIExportLogData()


    End Sub

    ''' <summary>
    ''' Looks up "Knock Event Counter" in the loaded definition. If it exists, a RuleChanges
    ''' auto-mark rule is set on its numeric address with 1000 and 0 as given; if it is absent, no
    ''' rule is set.
    ''' </summary>
    Private Sub ConfigureAutoMarkTool()
        If ParameterSpace.Definition.IsCollectionLoaded Then
            Dim KnockCountParamTarget As Parameter
            KnockCountParamTarget = CType(ParameterSpace.Definition.GetParameter("Knock Event Counter"), Parameter)
            If (Not KnockCountParamTarget Is Nothing) Then
                ECUHardware.AutoMarkTool.SetAutoMarkRule(KnockCountParamTarget.GetNumericAddress, AutoMarker.AutoMarkRuleType.RuleChanges, 1000, 0)
            End If


        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets current-map mode, checks this item and unchecks the other. It writes the registry only
    ''' when the saved value differs. Because CurrentMap has just been set True, the CURRENT Map
    ''' text goes into the connection status slot.
    ''' </summary>
    Private Sub CurrentMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentMapToolStripMenuItem.Click
        ECUHardware.CurrentMap = True
        CurrentMapToolStripMenuItem.Checked = True
        MapNToolStripMenuItem.Checked = False
        If Not RegHdlr.ReadSubKey("CurrentMap") Then
            RegHdlr.WriteSubKey("CurrentMap", True)
        End If
        If ECUHardware.CurrentMap Then
            RemoteUpdateStatusCtrl("Connect: CURRENT Map 97-98 ELRALIX", Color.Lime)

        Else
            RemoteUpdateStatusCtrl("Connect: Map " + ECUHardware.Version.GetMapNumber().ToString + " 97-98 ELRALIX", Color.Lime)

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the current-map handler for a numbered map. CurrentMap is now False, so the status
    ''' text shows the number from GetMapNumber.
    ''' </summary>
    Private Sub MapNToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapNToolStripMenuItem.Click
        ECUHardware.CurrentMap = False
        CurrentMapToolStripMenuItem.Checked = False
        MapNToolStripMenuItem.Checked = True
        If RegHdlr.ReadSubKey("CurrentMap") Then
            RegHdlr.WriteSubKey("CurrentMap", False)
        End If
        If ECUHardware.CurrentMap Then
            RemoteUpdateStatusCtrl("Connect: CURRENT Map 97-98 ELRALIX", Color.Lime)

        Else
            RemoteUpdateStatusCtrl("Connect: Map " + ECUHardware.Version.GetMapNumber().ToString + " 97-98 ELRALIX", Color.Lime)

        End If
    End Sub

    ''' <summary>
    ''' Enables the Connection Type item when the Tools menu is clicked and ECUHardware._978 is
    ''' True. Nothing here disables it again.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.Click
        If ECUHardware._978 Then
            ConnectionTypeToolStripMenuItem.Enabled = True

        End If
    End Sub
End Class
