''' <summary>
''' A dialog that, once shown, opens a session to the waveform generator over the link chosen in
''' SelectedInterface, reads its arbitrary-waveform sample rate and shows it scaled into MSa/s,
''' KSa/s or Sa/s. On OK it parses the typed value, scales it back to samples per second by the
''' chosen unit and sends it as the new rate. Closing the form disconnects. Both the read on show
''' and the write on OK run only while AFGIsConnected is True.
''' </summary>
Public Class dlgSetDUTSampleRate
    Dim AFG
    Dim AFGIsConnected As Boolean = False
    ''' <summary>
    ''' Holds the cursor to put back after the wait cursor; Connect saves it, and the Finally blocks
    ''' of Connect and SetRate restore it.
    ''' </summary>
    Dim cu As Cursor = Me.Cursor

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The rate is sent before Close, because closing triggers FormClosing, which disconnects.
        SetRate()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub Connect()

        Dim iconnect As Integer

        AFGIsConnected = False

        Select Case (SelectedInterface)
            Case "RS232", "USB"
                AFG = New AFGCOM
                AFG.PortName = AFGCOMPortName
            Case "GPIB"
                AFG = New AFGGPIB
                AFG.PrimaryAddress = AFGGPIBDescript
        End Select
        Try
            InterruptSend = False

            cu = Me.Cursor()
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the connection attempts block the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()

            iconnect = 0
            ' Makes up to three attempts. A False result and an exception each count as a failure,
            ' so fail, fail, succeed ends connected after the third attempt.
            While Not (AFGIsConnected Or iconnect >= 3)
                Try
                    If AFG.Connect() Then
                        ' successful connection
                        AFGIsConnected = True
                    Else

                        AFGIsConnected = False
                        iconnect = iconnect + 1
                    End If
                Catch ex As Exception

                    AFGIsConnected = False
                    iconnect = iconnect + 1
                End Try

            End While
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            'restore original cursor
            Me.Cursor = cu
        End Try

    End Sub
    Private Sub Disconnect()
        AFG.disconnect()
        AFGIsConnected = False
    End Sub
    Private Sub SetRate()
        Dim rate As Double

        Try

            If AFGIsConnected = True Then

                rate = Double.Parse(txtMSRate.Text, Globalization.NumberStyles.Any)

                ' UCase makes the match ignore case. For example, 2.5 with MSa/s becomes 2500000,
                ' and any other unit, such as Sa/s, is sent unscaled.
                Select Case UCase(cboUnit.Text)

                    Case "MSA/S"

                        rate = rate * 1000000

                    Case "KSA/S"

                        rate = rate * 1000
                    Case Else

                End Select
                ' The invariant culture keeps the decimal separator a point whatever the local
                ' settings are.
                AFG.sendcmd("SOURce1:ARB:RATE " & rate.ToString(Globalization.CultureInfo.InvariantCulture)) 'SEE ALSO KNOT COMMAND

                Delay(300)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")

        Finally
            'reset original cursor
            Me.Cursor = cu
        End Try
    End Sub
    Private Sub dlgSetDUTSampleRate_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Disconnect()
    End Sub

    Private Sub dlgSetDUTSampleRate_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim s As String = ""
        Dim rate As Double
        Call Connect()
        Call Delay(300)
        ' Without a connection there is no session to ask, and the fields stay as they are.
        If AFGIsConnected Then AFG.SendQuery("SOURce1:ARB:RATE?", s)
        Try
            ' If no reply was read, Parse throws, and the empty Catch leaves the fields unchanged.
            rate = Double.Parse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture)

            ' For example, 48000 gives "48.0" with KSa/s.
            Select Case rate
                Case Is >= 1000000

                    txtMSRate.Text = Format(rate / 1000000, "###,###,##0.0#####")
                    cboUnit.Text = "MSa/s"
                Case Is >= 1000
                    txtMSRate.Text = Format(rate / 1000, "###,###,##0.0#####")
                    cboUnit.Text = "KSa/s"

                Case Else
                    txtMSRate.Text = Format(rate, "###,###,##0.0#####")
                    cboUnit.Text = "Sa/s"
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgSetDUTSampleRate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
