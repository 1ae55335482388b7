''' <summary>Start, model choice, initial parameters, interface and options (mdiMain and its dialogs).</summary>
Public Class StartTests

    <Fact()> _
    Public Sub ChoosingAFG3000LeadsToAWaveWindowWithTheChosenLengthAndRate()
        Ui.Run(Sub()
                   ' With unit index 1, the rate 1500 shows as 1,500,000 Sa/s in the title, which
                   ' means this unit multiplies by 1000.
                   Dim Main As mdiMain = Ui.StartWith("AFG3000", Sub(d)
                                                                     d.nupdnHLength.Value = 30000
                                                                     d.cboFreqUnit.SelectedIndex = 1
                                                                     d.nupdnSamplerate.Value = 1500
                                                                 End Sub)
                   ' AFG3000 must give 1,048,576 default points and a default peak value of 32767.
                   Assert.Equal(1048576, Module2.DefaultPoints)
                   Assert.Equal(32767, Module2.DefaultVpp)
                   Assert.StartsWith("AFG3000 Arbitrary Waveform Editing Software", Main.Text)
                   Assert.True(Main.GPIBToolStripMenuItem.Enabled And Main.RS232ToolStripMenuItem.Enabled)
                   Assert.True(Main.ToolStrip1.Enabled And Main.EditToolStrip.Enabled)
                   Assert.Same(Main, Module2.ActiveForm1.MdiParent)
                   Assert.Equal(30000, Module2.ActiveForm1.Pts.Length)
                   ' EditWidth of 29999 is the wave length minus one.
                   Assert.Equal(29999, Module2.ActiveForm1.UndoArray(0).EditWidth)
                   Assert.Equal("Wave - 30,000 points, 1,500,000 Sa/s", Module2.ActiveForm1.Text)
                   Assert.Equal(0, Module2.afgselectvalue.selectvalue)
               End Sub)
    End Sub

    <Fact()> _
    Public Sub ChoosingAFG2000CapsTheParametersAndOffersUSBOnly()
        Ui.Run(Sub()
                   ' The default length for AFG2000 must be 2000. The test raises the Maximum to
                   ' 10000 only so that it can type 5000.
                   Dim Main As mdiMain = Ui.StartWith("AFG2000", Sub(d)
                                                                     Assert.Equal(2000, d.nupdnHLength.Value)
                                                                     d.nupdnHLength.Maximum = 10000
                                                                     d.nupdnHLength.Value = 5000
                                                                     d.nupdnSamplerate.Value = 50
                                                                 End Sub)
                   ' Although 5000 points and a rate of 50 were typed, the window must report
                   ' 4,096 points and 20,000,000 Sa/s, so the limits are applied after the dialog.
                   Assert.Equal(4096, Module2.DefaultPoints)
                   Assert.Equal(511, Module2.DefaultVpp)
                   Assert.False(Main.GPIBToolStripMenuItem.Enabled Or Main.RS232ToolStripMenuItem.Enabled)
                   Assert.True(Main.USBToolStripMenuItem.Enabled And Main.MenuStrip1.Enabled)
                   Assert.Equal("Wave - 4,096 points, 20,000,000 Sa/s", Module2.ActiveForm1.Text)
                   Ui.Answer(Of dlgOption)(Sub(d)
                                               ' With AFG2000 the GPIB label and address box must
                                               ' be hidden in Options.
                                               Assert.False(d.Label2.Visible Or d.cboGPIBDescript.Visible)
                                               d.Cancel_Button.PerformClick()
                                           End Sub)
                   Main.OptionsToolStripMenuItem.PerformClick()
               End Sub)
    End Sub

    <Fact()> _
    Public Sub SampleRateCapsFollowTheUnit()
        Ui.Run(Sub()
                   Ui.StartWith("AFG3000", Sub(d)
                                               d.cboFreqUnit.SelectedIndex = 1
                                               ' With unit index 1, 300000 is clamped to 200000.
                                               ' Switching to index 0 with 150000 entered gives
                                               ' 200, and the window rate is 200,000,000; the cap
                                               ' is the same 200 MSa/s in both units (200000·1000 =
                                               ' 200·1,000,000).
                                               d.nupdnSamplerate.Value = 300000
                                               Assert.Equal(200000, d.nupdnSamplerate.Value)
                                               d.nupdnSamplerate.Value = 150000
                                               d.cboFreqUnit.SelectedIndex = 0
                                               Assert.Equal(200, d.nupdnSamplerate.Value)
                                           End Sub)
                   Assert.Equal(200000000.0, Module2.ActiveForm1.SampleRate)
               End Sub)
    End Sub

    <Fact()> _
    Public Sub InterfaceItemsAndOptionsSetTheConnection()
        Ui.Run(Sub()
                   Dim Main As mdiMain = Ui.StartWith("AFG3000")
                   ' USB is checked at start, matching the "USB" that Ui's cleanup restores after
                   ' each Run.
                   Assert.True(Main.USBToolStripMenuItem.Checked)
                   Main.GPIBToolStripMenuItem.PerformClick()
                   Assert.Equal("GPIB", Module2.SelectedInterface)
                   Assert.True(Main.GPIBToolStripMenuItem.Checked And Not Main.USBToolStripMenuItem.Checked)
                   Ui.Answer(Of dlgOption)(Sub(d)
                                               ' "10" is the default address, which Ui's cleanup
                                               ' also restores.
                                               Assert.Equal("10", d.cboGPIBDescript.Text)
                                               Assert.True(d.cboGPIBDescript.Visible)
                                               d.cboCOMPortName.Text = "/tmp/afg-port"
                                               d.cboGPIBDescript.Text = "12"
                                               d.OK_Button.PerformClick()
                                           End Sub)
                   Main.OptionsToolStripMenuItem.PerformClick()
                   Assert.Equal("/tmp/afg-port", Module2.AFGCOMPortName)
                   Assert.Equal("12", Module2.AFGGPIBDescript)
                   Ui.Answer(Of dlgOption)(Sub(d)
                                               ' The port name chosen earlier must be shown again
                                               ' when Options reopens.
                                               Assert.Equal("/tmp/afg-port", d.cboCOMPortName.Text)
                                               d.cboGPIBDescript.Text = "3"
                                               ' Cancel discards the typed "3", so the descriptor
                                               ' stays "12".
                                               d.Cancel_Button.PerformClick()
                                           End Sub)
                   Main.OptionsToolStripMenuItem.PerformClick()
                   Assert.Equal("12", Module2.AFGGPIBDescript)
               End Sub)
    End Sub
End Class
