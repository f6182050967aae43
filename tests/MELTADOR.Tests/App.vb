' Runs the program's main window on one UI thread with its message loop, as the program runs it,
' so that the communications thread's BeginInvoke calls reach it. Tests drive it through OnUi.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module App
    Private UiThread As Threading.Thread
    Private MainWindow As Form1

    Public ReadOnly Property Main As Form1
        Get
            If UiThread Is Nothing Then
                ' Behind the licence: the key that Agree writes.
                Dim Handler As New RegistryHandler
                If Not Handler.DoesKeyExist() Then
                    Handler.CreateKey("ELRALIX")
                    Handler.CreateSubKey("FirstRead", True)
                    Handler.CreateSubKey("CurrentMap", False)
                End If
                Dim Shown As New Threading.ManualResetEvent(False)
                UiThread = New Threading.Thread(Sub()
                                                    MainWindow = MELTADOR.My.MyProject.Forms.Form1
                                                    AddHandler MainWindow.Shown, Sub() Shown.Set()
                                                    Application.Run(MainWindow)
                                                End Sub)
                UiThread.IsBackground = True
                UiThread.SetApartmentState(Threading.ApartmentState.STA)
                UiThread.Start()
                Shown.WaitOne()
                ' The test run ends as a user ends the program: Exit closes the window, which ends the session.
                AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() OnUi(Sub() MainWindow.Close())
            End If
            Return MainWindow
        End Get
    End Property

    Public Function OnUi(Of T)(Work As Func(Of T)) As T
        Return Main.Invoke(Work)
    End Function

    Public Sub OnUi(Work As Action)
        Main.Invoke(Work)
    End Sub

    ' Polls Condition on the UI thread until it holds or TimeoutMs passes.
    Public Function WaitFor(Condition As Func(Of Boolean), Optional TimeoutMs As Integer = 10000) As Boolean
        Dim Timer As Stopwatch = Stopwatch.StartNew()
        Do
            If OnUi(Condition) Then Return True
            Threading.Thread.Sleep(50)
        Loop While Timer.ElapsedMilliseconds < TimeoutMs
        Return False
    End Function
End Module
