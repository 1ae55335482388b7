''' <summary>
''' The MDI main window: asks for the AFG model when first shown, holds the wave windows and
''' opens the AFG dialogs.
''' </summary>
Public Class mdiMain
    ''' <summary>True unless the user interface culture is Chinese.</summary>
    Public languageOK As Boolean = Not Globalization.CultureInfo.CurrentUICulture.Name.StartsWith("zh")
    Public button1OK As Boolean

    ''' <summary>
    ''' Makes a new wave window the active one; with AskParameters the initial sample rate and
    ''' length are asked next.
    ''' </summary>
    Public Sub ShowNewActiveForm(ByVal AskParameters As Boolean)
        Dim frm As New Form1
        frm.MdiParent = Me
        ActiveForm1 = frm
        frm.Show()
        If AskParameters Then
            Dim dlg As New dlgSampleRate
            dlg.ShowDialog()
        End If
    End Sub

    Private Sub mdiMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowInterface()
    End Sub

    Private Sub mdiMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim dlg As New dlgSelectAFG
        dlg.ShowDialog()
    End Sub

    Private Sub ShowInterface()
        GPIBToolStripMenuItem.Checked = (SelectedInterface = "GPIB")
        RS232ToolStripMenuItem.Checked = (SelectedInterface = "RS232")
        USBToolStripMenuItem.Checked = (SelectedInterface = "USB")
    End Sub

    Private Sub InterfaceItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GPIBToolStripMenuItem.Click, RS232ToolStripMenuItem.Click, USBToolStripMenuItem.Click
        SelectedInterface = CType(sender, ToolStripMenuItem).Text
        ShowInterface()
    End Sub

    Private Sub SendToAFGToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToAFGToolStripMenuItem.Click
        isSendOut = True
        SendOutWaveStartPoint = 0
        SendOutWaveStopPoint = UBound(ActiveForm1.Pts)
        Dim frm As New frmSendOutProgress
        frm.ShowDialog()
    End Sub

    Private Sub ReadFromAFGToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadFromAFGToolStripMenuItem.Click
        isSendOut = False
        Dim frm As New frmSendOutProgress
        frm.ShowDialog()
    End Sub

    Private Sub AFGSampleRateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AFGSampleRateToolStripMenuItem.Click
        Dim dlg As New dlgSetDUTSampleRate
        dlg.ShowDialog()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        dlgOption.ShowDialog()
    End Sub
End Class
