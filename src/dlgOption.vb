''' <summary>
''' Interface options: the serial port name (a device path may be typed) and the GPIB primary
''' address, which dlgSelectAFG hides for AFG2000.
''' </summary>
Public Class dlgOption

    Private Sub dlgOption_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        cboCOMPortName.Items.Clear()
        cboCOMPortName.Items.AddRange(IO.Ports.SerialPort.GetPortNames())
        cboCOMPortName.Text = AFGCOMPortName
        cboGPIBDescript.Items.Clear()
        For i As Integer = 0 To 30
            cboGPIBDescript.Items.Add(CStr(i))
        Next
        cboGPIBDescript.Text = AFGGPIBDescript
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        AFGCOMPortName = Trim(cboCOMPortName.Text)
        AFGGPIBDescript = Trim(cboGPIBDescript.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
