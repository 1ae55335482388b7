Imports InstrumentEmulation

''' <summary>Send, read back and sample rate over RS232/USB (AFGCOM) against an emulated AFG on a serial line.</summary>
Public Class SerialAfgTests

    ''' <summary>Starts with Model over Interface, the AFG on Line, and a ramp of Points in the wave window.</summary>
    Private Shared Function Start(ByVal Model As String, ByVal Line As SerialPair, ByVal InterfaceName As String, Optional ByVal Points As Integer = 200) As mdiMain
        ' Any interface name other than "RS232" selects USB.
        Dim Main As mdiMain = Ui.StartWith(Model)
        If InterfaceName = "RS232" Then Main.RS232ToolStripMenuItem.PerformClick() Else Main.USBToolStripMenuItem.PerformClick()
        ' With no pair, the port name is a path that does not exist, so connecting fails; the
        ' read-back test relies on this for its wrong-port case.
        Module2.AFGCOMPortName = If(Line Is Nothing, "/nonexistent/port", Line.PortName)
        ' The ramp is (i mod 200 − 100)·300, which runs from -30000 to 29700 in steps of 300; for
        ' example, i = 5 gives -28500.
        Module2.ActiveForm1.PasteWaveOver(Enumerable.Range(0, Points).Select(Function(i) (i Mod 200 - 100) * 300.0).ToArray(), True)
        Return Main
    End Function

    <Fact()> _
    Public Sub SendPutsThePointsAtTheMemoryAddressLowByteFirst()
        Dim Afg As New EmulatedAfg("AFG-3051")
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       Dim Main As mdiMain = Start("AFG3000", Line, "RS232")
                       Dim Form As frmSendOutProgress = Nothing
                       Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                            Form = f
                                                            ' With no parameters given to StartWith, the send
                                                            ' dialog must show a default length of "20,000".
                                                            Assert.Equal("20,000", f.txtLength.Text)
                                                            ' Start point 5, length 150 and address 7 mean wave
                                                            ' points 5 to 154 go to memory cells 7 to 156.
                                                            f.txtStartPoint.Text = "5"
                                                            f.txtLength.Text = "150"
                                                            f.txtStartAddress.Text = "7"
                                                            f.btnSend.PerformClick()
                                                        End Sub)
                       Main.SendToAFGToolStripMenuItem.PerformClick()
                       Assert.Equal(100, Form.ProgressBar1.Value)
                       Assert.Equal("Sending Progress", Form.Text)
                   End Sub)
        End Using
        ' 7 + 150 = 157 cells, of which the first seven stay unwritten.
        Assert.Equal(157, Afg.Memory.Length)
        ' The expected values are the ramp from i = 5 on; for example, Memory(7) = (5 − 100)·300 =
        ' -28500.
        Assert.Equal(Enumerable.Range(5, 150).Select(Function(i) CShort((i - 100) * 300)), Afg.Memory.Skip(7))
    End Sub

    <Fact()> _
    Public Sub AFG2000RangeChecksShowTheirMessageAndSendNothing()
        Dim Afg As New EmulatedAfg("AFG-2125")
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       Dim Main As mdiMain = Start("AFG2000", Line, "USB")
                       ' Each row holds a start point, length, address and the message expected.
                       ' For example, the second row overruns 4096 by 4000 + 98 = 4098, and the
                       ' third gives address 10, past 9.
                       For Each Entry As String() In {New String() {"4095", "1", "0", "Start point for 0 to 4095!"},
                                                      New String() {"4000", "98", "0", "Wave length for 1 to 4096!"},
                                                      New String() {"0", "10", "10", "Address for 0 to 9!"}}
                           Dim Message As String = ""
                           Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                                f.txtStartPoint.Text = Entry(0)
                                                                f.txtLength.Text = Entry(1)
                                                                f.txtStartAddress.Text = Entry(2)
                                                                f.btnSend.PerformClick()
                                                                ' After the refused send, Cancel closes the dialog
                                                                ' so the menu click returns before the next row
                                                                ' begins.
                                                                f.btnCancel.PerformClick()
                                                            End Sub)
                           ' The message answer is queued after the dialog answer, so it waits
                           ' until the send dialog has been answered.
                           Ui.AnswerMessage(Sub(m) Message = m)
                           Main.SendToAFGToolStripMenuItem.PerformClick()
                           Assert.Equal(Entry(3), Message)
                       Next
                   End Sub)
        End Using
        ' None of the three rows may write to the AFG.
        Assert.Empty(Afg.Memory)
    End Sub

    <Fact()> _
    Public Sub SendWithAFG3000ChosenStopsAtAnAFG2000Instrument()
        Dim Afg As New EmulatedAfg("AFG-2125")
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       ' AFG3000 is chosen in the program while the emulated instrument reports
                       ' AFG-2125.
                       Dim Main As mdiMain = Start("AFG3000", Line, "USB")
                       Dim Message As String = ""
                       Ui.Answer(Of frmSendOutProgress)(Sub(f) f.btnSend.PerformClick())
                       Ui.AnswerMessage(Sub(m) Message = m)
                       Main.SendToAFGToolStripMenuItem.PerformClick()
                       ' The expected text is compared character for character with the program's
                       ' message, so it must not be altered here.
                       Assert.Equal("The machine don't AFG3000", Message)
                   End Sub)
        End Using
        Assert.Empty(Afg.Memory)
    End Sub

    <Fact()> _
    Public Sub InterruptStopsALongSend()
        Dim Afg As New EmulatedAfg("AFG-3051")
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       ' 1,048,576 points make the send long enough to be interrupted while it is
                       ' in progress.
                       Dim Main As mdiMain = Start("AFG3000", Line, "USB", 1048576)
                       Dim Form As frmSendOutProgress = Nothing
                       Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                            Form = f
                                                            f.btnSend.PerformClick()
                                                        End Sub)
                       Ui.Answer(Of frmSendOutProgress)(Sub(f) f.btnInterrupt.PerformClick(), Function(f) f.ProgressBar1.Value > 0)
                       Main.SendToAFGToolStripMenuItem.PerformClick()
                       ' InterruptSend is checked inside Run, because Ui's cleanup resets it to
                       ' False when Run ends.
                       Assert.True(Module2.InterruptSend)
                       Assert.False(Form.Visible)
                   End Sub)
            ' The unfinished block is dropped, and the AFG takes commands again.
            Threading.Thread.Sleep(1500)
            Assert.False(Afg.HasInput)
            Assert.Empty(Afg.Memory)
        End Using
    End Sub

    <Fact()> _
    Public Sub ReadBackPastesThePointsFromTheStartPoint()
        Dim Afg As New EmulatedAfg("AFG-3051")
        ' The memory holds i·7 − 9000 for 3000 cells; for example, Memory(1000) = -2000.
        Afg.Memory = Enumerable.Range(0, 3000).Select(Function(i) CShort(i * 7 - 9000)).ToArray()
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       Dim Main As mdiMain = Start("AFG3000", Line, "RS232")
                       Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                            ' Opened from the read menu item, the dialog must
                                                            ' show its import panel.
                                                            Assert.True(f.panelImport.Visible)
                                                            f.txtImAFGStartPoint.Text = "1000"
                                                            f.txtImAFGLength.Text = "1500"
                                                            f.btnImport.PerformClick()
                                                        End Sub)
                       Main.ReadFromAFGToolStripMenuItem.PerformClick()
                       ' Only the first 1500 points of the window are compared, since the import
                       ' pastes over the 200-point ramp from the start.
                       Assert.Equal(Afg.Memory.Skip(1000).Take(1500).Select(Function(v) CDbl(v)), Module2.ActiveForm1.Pts.Take(1500))
                   End Sub)
        End Using
    End Sub

    <Fact()> _
    Public Sub ReadBackRefusesAnAFG2000AndReportsAWrongPort()
        Dim Afg As New EmulatedAfg("AFG-2125")
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       ' With "line" the real pair and an AFG2000 are used. With "" no pair is
                       ' used, so Start points at a path that does not exist.
                       For Each Entry As String() In {New String() {"line", "SORRY ! AFG2000 don't open this function now !"},
                                                      New String() {"", "Failed to connect to arbitrary function generator."}}
                           Dim Main As mdiMain = Start("AFG3000", If(Entry(0) = "", Nothing, Line), "USB")
                           Dim Message As String = ""
                           Ui.Answer(Of frmSendOutProgress)(Sub(f) f.btnImport.PerformClick())
                           Ui.AnswerMessage(Sub(m) Message = m)
                           Main.ReadFromAFGToolStripMenuItem.PerformClick()
                           Assert.Equal(Entry(1), Message)
                           ' Pts(0) keeps the ramp value (0 − 100)·300 = -30000, which shows that
                           ' nothing was pasted.
                           Assert.Equal(-30000.0, Module2.ActiveForm1.Pts(0))
                           ' Setting the My.Forms default instance to Nothing disposes it, so the
                           ' next row's StartWith gets a new main window.
                           Global.AFGArb.My.MyProject.Forms.mdiMain = Nothing
                       Next
                   End Sub)
        End Using
    End Sub

    <Fact()> _
    Public Sub ImportLengthIsClampedToTheModelsPoints()
        Ui.Run(Sub()
                   ' No serial pair is made here, because the dialog is cancelled before any
                   ' import.
                   Dim Main As mdiMain = Ui.StartWith("AFG2000")
                   Ui.Answer(Of frmSendOutProgress)(Sub(f)
                                                        For Each Typed As String In {"5000", "0"}
                                                            f.txtImAFGLength.Text = Typed
                                                            ' ValidateChildren runs the validation that clamps
                                                            ' the length; both 5000 and 0 must come out as the
                                                            ' AFG2000's 4096.
                                                            f.ValidateChildren()
                                                            Assert.Equal("4096", f.txtImAFGLength.Text)
                                                        Next
                                                        ' The dialog is cancelled and closed so the menu
                                                        ' click returns without importing anything.
                                                        f.btnIMCancel.PerformClick()
                                                        f.Close()
                                                    End Sub)
                   Main.ReadFromAFGToolStripMenuItem.PerformClick()
               End Sub)
    End Sub

    <Fact()> _
    Public Sub SampleRateDialogShowsAndSetsTheAFGsRate()
        ' 2,500,000 Sa/s must be shown as "2.5" MSa/s, and 3.75 KSa/s must reach the AFG as 3750.
        Dim Afg As New EmulatedAfg("AFG-3051") With {.SampleRate = 2500000}
        Using Line As New SerialPair(Afg)
            Ui.Run(Sub()
                       Dim Main As mdiMain = Start("AFG3000", Line, "USB")
                       Ui.Answer(Of dlgSetDUTSampleRate)(Sub(d)
                                                             Assert.Equal("2.5", d.txtMSRate.Text)
                                                             Assert.Equal("MSa/s", d.cboUnit.Text)
                                                             d.txtMSRate.Text = "3.75"
                                                             d.cboUnit.Text = "KSa/s"
                                                             d.OK_Button.PerformClick()
                                                         End Sub, Function(d) d.txtMSRate.Text <> "")
                       Main.AFGSampleRateToolStripMenuItem.PerformClick()
                   End Sub)
        End Using
        Assert.Equal(3750.0, Afg.SampleRate)
    End Sub
End Class
