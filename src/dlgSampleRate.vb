''' <summary>
''' Dialog that collects a sample rate with its unit and a horizontal length in points, then applies
''' them to ActiveForm1. Load sets the length range from DefaultPoints and restores the saved
''' length. While the user edits, the value and unit handlers cap the rate according to
''' afgselectvalue.selectvalue. OK converts the rate to samples per second, pushes both values into
''' ActiveForm1, redraws it, saves the length to settings and re-enables the menus and toolbars of
''' mdiMain.
''' </summary>
Public Class dlgSampleRate
    ''' <summary>
    ''' Rate in samples per second, set only by the OK handler; for example 2.5 with kSa/s gives 2.5
    ''' * 10^3 = 2500.
    ''' </summary>
    Dim SampleRate As Double

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Upper-casing and removing spaces lets "MSa / s" match "MSA/S". Any unrecognised text is
        ' treated as mega, and the combo box is rewritten to say so.
        Select Case Replace(UCase(cboFreqUnit.Text), " ", "")
            Case "MSA/S" : SampleRate = nupdnSamplerate.Value * 10 ^ 6
            Case "KSA/S" : SampleRate = nupdnSamplerate.Value * 10 ^ 3
            Case "SA/S" : SampleRate = nupdnSamplerate.Value
            Case Else : cboFreqUnit.Text = "MSA/S" : SampleRate = nupdnSamplerate.Value * 10 ^ 6
        End Select

        ActiveForm1.SampleRate = SampleRate
        ' The edit width is the length minus one, so 1000 points gives 999. Undo entry 0 is given
        ' the same width after the redraw.
        ActiveForm1.EditWidth = nupdnHLength.Value - 1
        ActiveForm1.RedrawForm(True)
        ActiveForm1.UndoArray(0).EditWidth = ActiveForm1.EditWidth
        My.Settings.StartupHLength = nupdnHLength.Value
        mdiMain.MenuStrip1.Enabled = True
        mdiMain.ToolStrip1.Enabled = True
        mdiMain.WaveFormToolsToolStrip.Enabled = True
        mdiMain.FileToolStrip.Enabled = True
        mdiMain.EditToolStrip.Enabled = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgSampleRate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboFreqUnit.SelectedIndex = 0
        ' The saved length is clipped before it is assigned, because NumericUpDown throws if Value
        ' lies outside Minimum..Maximum.
        nupdnHLength.Maximum = DefaultPoints
        nupdnHLength.Minimum = 10
        If My.Settings.StartupHLength > DefaultPoints Then My.Settings.StartupHLength = DefaultPoints
        nupdnHLength.Value = My.Settings.StartupHLength
    End Sub

    Private Sub nupdnSamplerate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupdnSamplerate.ValueChanged
        ' In mode 0 the cap is 200 MSa/s (200000 in kSa/s), and plain Sa/s is not checked. In mode
        ' 1 every unit is capped at 20 MSa/s. Other modes apply no cap.
        Select Case afgselectvalue.selectvalue
            Case 0
                Select Case UCase(cboFreqUnit.Text)
                    Case "MSA/S" : If nupdnSamplerate.Value > 200 Then nupdnSamplerate.Value = 200
                    Case "KSA/S" : If nupdnSamplerate.Value > 200000 Then nupdnSamplerate.Value = 200000
                    Case "SA/S"

                End Select
            Case 1
                Select Case UCase(cboFreqUnit.Text)
                    Case "MSA/S" : If nupdnSamplerate.Value > 20 Then nupdnSamplerate.Value = 20
                    Case "KSA/S" : If nupdnSamplerate.Value > 20000 Then nupdnSamplerate.Value = 20000
                    Case "SA/S"
                        If nupdnSamplerate.Value > 20000000 Then nupdnSamplerate.Value = 20000000

                End Select
        End Select
    End Sub

    Private Sub cboFreqUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFreqUnit.SelectedIndexChanged
        ' The caps are reapplied on a unit change, since the number stays while its meaning grows.
        ' For example, 5000 in kSa/s switched to MSa/s becomes 200 in mode 0.
        Select Case afgselectvalue.selectvalue
            Case 0
                Select Case UCase(cboFreqUnit.Text)
                    Case "MSA/S" : If nupdnSamplerate.Value > 200 Then nupdnSamplerate.Value = 200
                    Case "KSA/S" : If nupdnSamplerate.Value > 200000 Then nupdnSamplerate.Value = 200000
                    Case "SA/S"

                End Select
            Case 1
                Select Case UCase(cboFreqUnit.Text)
                    Case "MSA/S" : If nupdnSamplerate.Value > 20 Then nupdnSamplerate.Value = 20
                    Case "KSA/S" : If nupdnSamplerate.Value > 20000 Then nupdnSamplerate.Value = 20000
                    Case "SA/S"
                        If nupdnSamplerate.Value > 20000000 Then nupdnSamplerate.Value = 20000000

                End Select
        End Select
    End Sub

    Private Sub nupdnHLength_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupdnHLength.ValueChanged
        ' Only mode 1 holds the length to DefaultPoints here.
        Select Case afgselectvalue.selectvalue
            Case 1
                If nupdnHLength.Value > DefaultPoints Then nupdnHLength.Value = DefaultPoints
        End Select
    End Sub
End Class
