Imports System.Threading

''' <summary>
''' Runs the tests' window work on one thread, as the program runs it, and answers the dialogs
''' and message boxes that the program opens, in the order the test expects them.
''' </summary>
Public Module Ui
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread
    Private ReadOnly Answers As New Queue(Of Func(Of Form, Boolean))
    Private Poll As Windows.Forms.Timer

    Public Sub Run(ByVal Body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
                UiThread = New Thread(Sub()
                                          For Each Job As Action In Work.GetConsumingEnumerable()
                                              Job()
                                          Next
                                      End Sub)
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.IsBackground = True
                UiThread.Start()
            End If
        End SyncLock
        Dim Failure As Exception = Nothing
        Dim Done As New ManualResetEvent(False)
        Work.Add(Sub()
                     Try
                         Body()
                     Catch ex As Exception
                         Failure = ex
                     Finally
                         If Failure Is Nothing Then Failure = HandlerFailure
                         HandlerFailure = Nothing
                         CloseAll()
                         Done.Set()
                     End Try
                 End Sub)
        If Not Done.WaitOne(120000) Then Throw New TimeoutException("The program did not return in two minutes.")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>Answers the next form of type T to show, once Ready says it may.</summary>
    Public Sub Answer(Of T As Form)(ByVal Handler As Action(Of T), Optional ByVal Ready As Func(Of T, Boolean) = Nothing)
        Answers.Enqueue(Function(f As Form)
                            If Not TypeOf f Is T OrElse Not f.Visible Then Return False
                            If Ready IsNot Nothing AndAlso Not Ready(CType(f, T)) Then Return False
                            Answers.Dequeue()
                            ' Posted, so that the tick ends first: a timer does not tick inside its
                            ' own handler, and the handler may open the next dialog.
                            f.BeginInvoke(New Action(Sub() Guard(Sub() Handler(CType(f, T)))))
                            Return True
                        End Function)
        If Poll Is Nothing Then
            Poll = New Windows.Forms.Timer With {.Interval = 20}
            AddHandler Poll.Tick, AddressOf Answer_Tick
            Poll.Start()
        End If
    End Sub

    ''' <summary>Closes the next message box and hands on its text.</summary>
    Public Sub AnswerMessage(ByVal Handler As Action(Of String))
        Answer(Of Form)(Sub(f)
                            Handler(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                            f.Close()
                        End Sub, Function(f) f.GetType().Name = "MessageBoxForm")
    End Sub

    Private HandlerFailure As Exception

    ''' <summary>
    ''' Keeps the first failure of a handler for Run to throw, and closes the dialogs so that
    ''' the program's code returns.
    ''' </summary>
    Private Sub Guard(ByVal Handler As Action)
        Try
            Handler()
        Catch ex As Exception
            If HandlerFailure Is Nothing Then HandlerFailure = ex
            Answers.Clear()
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If f.Modal Then f.Close()
            Next
        End Try
    End Sub

    Private Sub Answer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Answers.Count > 0 AndAlso Answers.Peek()(f) Then Exit For
        Next
    End Sub

    ''' <summary>Pumps messages until Condition holds; fails after the timeout.</summary>
    Public Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30)
        Dim Until As DateTime = DateTime.UtcNow.AddSeconds(Seconds)
        Do Until Condition()
            If DateTime.UtcNow > Until Then Throw New TimeoutException("Waited in vain; " & Answers.Count & " answers left.")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Starts the program's main window, chooses Model in dlgSelectAFG and takes the initial
    ''' parameters with Parameters, as a user would.
    ''' </summary>
    Public Function StartWith(ByVal Model As String, Optional ByVal Parameters As Action(Of dlgSampleRate) = Nothing) As mdiMain
        Answer(Of dlgSelectAFG)(Sub(d)
                                    d.ComboBox1.Text = Model
                                    d.OK_Button1.PerformClick()
                                End Sub)
        Answer(Of dlgSampleRate)(Sub(d)
                                     If Parameters IsNot Nothing Then Parameters(d)
                                     d.OK_Button.PerformClick()
                                 End Sub)
        Dim Main As mdiMain = Global.AFGArb.My.MyProject.Forms.mdiMain
        Main.Show()
        WaitFor(Function() Answers.Count = 0 AndAlso Main.MenuStrip1.Enabled)
        Return Main
    End Function

    Private Sub CloseAll()
        Answers.Clear()
        Global.AFGArb.My.MyProject.Forms.mdiMain = Nothing
        Global.AFGArb.My.MyProject.Forms.dlgOption = Nothing
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
        Module2.SelectedInterface = "USB"
        Module2.AFGGPIBDescript = "10"
        Module2.InterruptSend = False
    End Sub
End Module
