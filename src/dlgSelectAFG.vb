''' <summary>
''' Model picker; selectvalue is read by dlgSampleRate through afgselectvalue.
''' </summary>
Public Class dlgSelectAFG
    ''' <summary>
    ''' Holds 0 after an AFG3000 choice and 1 after an AFG2000 choice; text matching neither model
    ''' leaves it at its previous value, which is 0 before any choice.
    ''' </summary>
    Public selectvalue As Integer

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub dlgSelectAFG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Editing stays locked until dlgSampleRate's OK re-enables these.
        mdiMain.MenuStrip1.Enabled = False
        mdiMain.ToolStrip1.Enabled = False
        mdiMain.WaveFormToolsToolStrip.Enabled = False
        mdiMain.FileToolStrip.Enabled = False
        mdiMain.EditToolStrip.Enabled = False
    End Sub

    Private Sub dlgSelectAFG_UnLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Sub OK_Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' UCase makes the match case-insensitive, so "afg2000" takes the AFG2000 branch; other
        ' text changes no defaults, settings or menu states.
        Select Case UCase(ComboBox1.Text)
            Case "AFG3000"
                selectvalue = 0
                ' 2^20 = 1048576 points and 2^15 - 1 = 32767.
                DefaultPoints = Math.Pow(2, 20)
                DefaultVpp = (Math.Pow(2, 15) - 1)
                ' dlgSampleRate_Load clamps this to DefaultPoints.
                My.Settings.StartupHLength = 20000
                ' GPIB and RS232 are offered only for AFG3000.
                mdiMain.GPIBToolStripMenuItem.Enabled = True
                mdiMain.RS232ToolStripMenuItem.Enabled = True
                dlgOption.Label2.Visible = True
                dlgOption.cboGPIBDescript.Visible = True
            Case "AFG2000"
                selectvalue = 1
                ' 2^12 gives 4096 points, and 511 is 2^9 - 1.
                DefaultPoints = Math.Pow(2, 12)
                DefaultVpp = 511
                My.Settings.StartupHLength = 2000
                ' Undoes what the AFG3000 branch enables, so switching models in a later run
                ' leaves no GPIB or RS232 options showing.
                mdiMain.GPIBToolStripMenuItem.Enabled = False
                mdiMain.RS232ToolStripMenuItem.Enabled = False
                dlgOption.Label2.Visible = False
                dlgOption.cboGPIBDescript.Visible = False
        End Select

        ' The title uses the typed text in upper case, for example "AFG2000 Arbitrary Waveform
        ' Editing Software (Ver:" followed by the assembly version and ")".
        mdiMain.Text = UCase(ComboBox1.Text) & " Arbitrary Waveform Editing Software (Ver:" & My.Application.Info.Version.ToString & ")"
        ' Set before ShowNewActiveForm so later dialogs see the chosen model.
        afgselectvalue = Me
        mdiMain.button1OK = False
        mdiMain.ShowNewActiveForm(True)
        ' Closes only after the model globals, title and the new active form are set up.
        Me.Close()
    End Sub
End Class
