''' <summary>Start, model choice, initial parameters, interface and options (mdiMain and its dialogs).</summary>
Public Class StartTests

    <Fact()> _
    Public Sub ChoosingAFG3000LeadsToAWaveWindowWithTheChosenLengthAndRate()
        Ui.Run(Sub()
                   Dim Main As mdiMain = Ui.StartWith("AFG3000", Sub(d)
                                                                     d.nupdnHLength.Value = 30000
                                                                     d.cboFreqUnit.SelectedIndex = 1
                                                                     d.nupdnSamplerate.Value = 1500
                                                                 End Sub)
                   Assert.Equal(1048576, Module2.DefaultPoints)
                   Assert.Equal(32767, Module2.DefaultVpp)
                   Assert.StartsWith("AFG3000 Arbitrary Waveform Editing Software", Main.Text)
                   Assert.True(Main.GPIBToolStripMenuItem.Enabled And Main.RS232ToolStripMenuItem.Enabled)
                   Assert.True(Main.ToolStrip1.Enabled And Main.EditToolStrip.Enabled)
                   Assert.Same(Main, Module2.ActiveForm1.MdiParent)
                   Assert.Equal(30000, Module2.ActiveForm1.Pts.Length)
                   Assert.Equal(29999, Module2.ActiveForm1.UndoArray(0).EditWidth)
                   Assert.Equal("Wave - 30,000 points, 1,500,000 Sa/s", Module2.ActiveForm1.Text)
                   Assert.Equal(0, Module2.afgselectvalue.selectvalue)
               End Sub)
    End Sub
End Class
