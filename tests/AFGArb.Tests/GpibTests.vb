Imports InstrumentEmulation

''' <summary>Send, read back and sample rate over GPIB (AFGGPIB and the NI-488.2 stand-in).</summary>
Public Class GpibTests

    ''' <summary>Starts with AFG3000 over GPIB at Address, chosen in Options.</summary>
    Private Shared Function Start(ByVal Address As String) As mdiMain
        ' StartWith returns only after the model and parameter dialogs are answered; the GPIB item
        ' is then clicked before Options, so the address below is taken with GPIB chosen.
        Dim Main As mdiMain = Ui.StartWith("AFG3000")
        Main.GPIBToolStripMenuItem.PerformClick()
        ' The answer is queued before the click that opens dlgOption, because Ui only answers
        ' forms while an answer is waiting at the head of its queue.
        Ui.Answer(Of dlgOption)(Sub(d)
                                    ' Ui's cleanup resets AFGGPIBDescript to "10" after each Run,
                                    ' so every test sets the address it needs here.
                                    d.cboGPIBDescript.Text = Address
                                    d.OK_Button.PerformClick()
                                End Sub)
        Main.OptionsToolStripMenuItem.PerformClick()
        Return Main
    End Function

    <Fact()> _
    Public Sub ALongWaveGoesInSectionsFromTheMemoryAddressAndTheRateIsSaved()
        ' Each test asks for its own address (21 to 25), so the emulated AFG a test prepares is
        ' the one its address reaches.
        Dim Afg As EmulatedAfg = EmulatedAfg.AtAddress(21)
        ' The wave has 1,100,000 points cycling from -30000 to 29999; for example, i = 60000 wraps
        ' back to -30000. Every value fits a Short, so the CShort comparison below is exact.
        Dim Wave() As Double = Enumerable.Range(0, 1100000).Select(Function(i) CDbl(i Mod 60000 - 30000)).ToArray()
        Ui.Run(Sub()
                   Dim Main As mdiMain = Start("21")
                   Module2.ActiveForm1.PasteWaveOver(Wave, True)
                   ' The saved rate is set to 50 and is later required to lie between 0.5 and 5,
                   ' so the send has to store a newly measured rate in place of this value.
                   Global.AFGArb.My.MySettings.Default.GPIBmsPerKB = 50
                   Dim Form As frmSendOutProgress = Nothing
                   Dim Remaining As String = ""
                   ' Two answers wait for the same form type in queue order. The first sets start
                   ' address 3 and sends; the second fires only once the progress bar has moved
                   ' and reads the message shown mid-send.
                   Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                        Form = f
                                                        f.txtStartAddress.Text = "3"
                                                        f.btnSend.PerformClick()
                                                    End Sub)
                   Ui.Answer(Of frmSendOutProgress)(Sub(f) Remaining = f.lblProgressMsg.Text, Function(f) f.ProgressBar1.Value > 0)
                   Main.SendToAFGToolStripMenuItem.PerformClick()
                   Assert.StartsWith("Evaluating remaining : ", Remaining)
                   Assert.Equal(100, Form.ProgressBar1.Value)
                   Assert.InRange(Global.AFGArb.My.MySettings.Default.GPIBmsPerKB, 0.5, 5)
               End Sub)
        ' The instrument is checked after Run has returned, so the send is complete: 3 + 1,100,000
        ' cells means the points start at address 3.
        Assert.Equal(3 + 1100000, Afg.Memory.Length)
        Assert.Equal(Wave.Select(Function(v) CShort(v)), Afg.Memory.Skip(3))
        ' The AFG must be out of remote mode once the send has finished.
        Assert.False(Afg.Remote)
    End Sub

    <Fact()> _
    Public Sub InterruptTerminatesTheWriteAndTheWindowCloses()
        Dim Afg As EmulatedAfg = EmulatedAfg.AtAddress(22)
        Ui.Run(Sub()
                   Dim Main As mdiMain = Start("22")
                   ' This wave is 1,048,576 zero points, long enough that the interrupt lands
                   ' while the write is still running.
                   Module2.ActiveForm1.PasteWaveOver(New Double(1048575) {}, True)
                   Dim Form As frmSendOutProgress = Nothing
                   Dim Message As String = ""
                   Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                        Form = f
                                                        f.btnSend.PerformClick()
                                                    End Sub)
                   ' The interrupt is clicked only after the progress bar has moved, so a write is
                   ' already under way when it is cut off.
                   Ui.Answer(Of frmSendOutProgress)(Sub(f) f.btnInterrupt.PerformClick(), Function(f) f.ProgressBar1.Value > 0)
                   ' The aborted write's error is shown, and the send then ends.
                   Ui.AnswerMessage(Sub(m) Message = m)
                   Main.SendToAFGToolStripMenuItem.PerformClick()
                   ' A non-empty message shows that the aborted write's error reached a message
                   ' box, and Form.Visible = False shows that the progress window closed.
                   Assert.NotEqual("", Message)
                   Assert.False(Form.Visible)
               End Sub)
        ' No points are kept and no input is left pending once the write has been interrupted.
        Assert.Empty(Afg.Memory)
        Assert.False(Afg.HasInput)
    End Sub

    <Fact()> _
    Public Sub ReadBackFromTheChosenAddressComesInSections()
        Dim Afg As EmulatedAfg = EmulatedAfg.AtAddress(23)
        ' The memory holds 30,000 values from -15000 to 14999.
        Afg.Memory = Enumerable.Range(0, 30000).Select(Function(i) CShort(i - 15000)).ToArray()
        Ui.Run(Sub()
                   Dim Main As mdiMain = Start("23")
                   Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                        f.txtImAFGStartPoint.Text = "2000"
                                                        f.txtImAFGLength.Text = "25000"
                                                        f.btnImport.PerformClick()
                                                    End Sub)
                   Main.ReadFromAFGToolStripMenuItem.PerformClick()
                   ' The import takes 25,000 points from start point 2000, so Pts(0) must equal
                   ' Memory(2000), which is -13000.
                   Assert.Equal(Afg.Memory.Skip(2000).Take(25000).Select(Function(v) CDbl(v)), Module2.ActiveForm1.Pts.Take(25000))
               End Sub)
    End Sub

    <Fact()> _
    Public Sub SampleRateDialogReachesTheChosenAddress()
        Dim Afg As EmulatedAfg = EmulatedAfg.AtAddress(24)
        ' A rate of 1234 Sa/s must be shown as "1.234" KSa/s; the new entry of 12.5 MSa/s must
        ' reach the AFG as 12,500,000.
        Afg.SampleRate = 1234
        Ui.Run(Sub()
                   Dim Main As mdiMain = Start("24")
                   Ui.Answer(Of dlgSetDUTSampleRate)(Sub(d)
                                                         Assert.Equal("1.234", d.txtMSRate.Text)
                                                         Assert.Equal("KSa/s", d.cboUnit.Text)
                                                         d.txtMSRate.Text = "12.5"
                                                         d.cboUnit.Text = "MSa/s"
                                                         d.OK_Button.PerformClick()
                                                     End Sub, Function(d) d.txtMSRate.Text <> "")
                   Main.AFGSampleRateToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal(12500000.0, Afg.SampleRate)
    End Sub

    <Fact()> _
    Public Sub SampleRateDialogStaysOpenWhenNoSessionCanBeMade()
        Ui.Run(Sub()
                   ' No GPIB session can be made at 300; each of the three attempts shows why.
                   Dim Main As mdiMain = Start("300")
                   Dim Messages As Integer = 0
                   ' The three message answers are queued before the dialog answer, and only the
                   ' head of the queue is tried, so all three boxes must close before Cancel is
                   ' clicked.
                   For i As Integer = 1 To 3
                       Ui.AnswerMessage(Sub(m) Messages += 1)
                   Next
                   Ui.Answer(Of dlgSetDUTSampleRate)(Sub(d) d.Cancel_Button.PerformClick())
                   Main.AFGSampleRateToolStripMenuItem.PerformClick()
                   ' Exactly three messages must have appeared, no more and no fewer.
                   Assert.Equal(3, Messages)
               End Sub)
    End Sub

    <Fact()> _
    Public Sub ConnectAcceptsOnlyAnIdentityWithAFGOrFI()
        Ui.Run(Sub()
                   ' Each row is an identity and whether Connect should accept it: "AFG-3051" and
                   ' "SFI-100" pass, "XYZ-100" is refused.
                   For Each Entry As Object() In {New Object() {"AFG-3051", True}, New Object() {"SFI-100", True}, New Object() {"XYZ-100", False}}
                       ' One emulated AFG at address 25 serves all three rows, and its model is
                       ' changed before each connect.
                       EmulatedAfg.AtAddress(25).Model = CStr(Entry(0))
                       Dim AFG As New AFGGPIB With {.PrimaryAddress = 25}
                       Assert.Equal(CBool(Entry(1)), AFG.Connect())
                       Assert.Equal(CBool(Entry(1)), AFG.IsOpen)
                       ' Disconnect runs after a refused connect as well, and the port must be
                       ' closed in either case.
                       AFG.Disconnect()
                       Assert.False(AFG.IsOpen)
                   Next
               End Sub)
    End Sub
End Class
