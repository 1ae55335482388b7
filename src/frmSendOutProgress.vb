' Runs a progress dialog that either sends a range of waveform points to an arbitrary function
' generator or reads a range back from it, chosen by isSendOut when the form loads. Sending
' converts each point to a 16-bit integer and packs up to SectionLength points per section into a
' DATA:DAC command: a header, a length-prefixed binary block, then CR LF. Over serial/USB that
' command is written in parts; over GPIB it goes out as one asynchronous write. Reading issues
' DATA:READ per section, gathers the arriving bytes and decodes them two bytes per point into the
' caller's array. Both paths open a new AFG connection with up to five tries, share the
' InterruptSend, CountDown and ImCancel flags with the buttons, and call DoEvents while they poll
' so those buttons stay live.
Imports NationalInstruments.NI4882

Public Class frmSendOutProgress
    ''' <summary>
    ''' Point count of the current send, StopPoint - StartPoint + 1; the section loop in
    ''' SendWaveToAFG_USB_SingleTime bounds itself by it.
    ''' </summary>
    Dim WaveLength As Long
    ''' <summary>
    ''' Points per send section: 2^20 = 1,048,576, so a send of up to that many points goes out as a
    ''' single command.
    ''' </summary>
    Dim SectionLength As Long = 1 * 2 ^ 20
    ''' <summary>
    ''' Seconds left in the wait after a send. Interrupt sets it to 0 to end that wait early, and
    ''' clicking lblWait adds CountInitVal to it.
    ''' </summary>
    Dim CountDown As Long = 1
    ''' <summary>
    ''' The connect loops set this to 1, so after a send the wait normally makes one pass of
    ''' AFG.Delay(1000).
    ''' </summary>
    Dim CountInitVal As Integer = 10 ' Wait some seconds
    ''' <summary>
    ''' Holds the 15th character of the instrument's identification reply; a value of "2" stops the
    ''' read, and during a send it stops only when selectvalue is 0.
    ''' </summary>
    Public SeriesDigit As String
    ''' <summary>
    ''' Full command for one section: ASCII header, two bytes per point, then CR LF.
    ''' SendCMD_Bin_Asynchronous reads its length for the time estimate, so it must hold the section
    ''' being written.
    ''' </summary>
    Dim cmdByte() As Byte
    Dim ThisTimePoints As Integer
    Dim ThisTimePointBytes As Integer
    Dim RemainPoints As Integer
    Dim CharArray() As Char
    Dim PByte() As Byte
    Dim cmdHead As String
    Dim cmdHeadLen As Integer
    Dim cmdTail As String = vbCrLf
    ''' <summary>
    ''' Set by OnWriteComplete and polled by SendCMD_Bin_Asynchronous; it must be reset to False
    ''' before each BeginWrite, or the wait loop ends at once.
    ''' </summary>
    Dim WriteCompleted As Boolean
    Dim asyncHandle As IAsyncResult
    ''' <summary>
    ''' Milliseconds per 1000 bytes for GPIB writes. It is loaded from settings before a write, used
    ''' to estimate progress, and replaced by the measured rate afterwards.
    ''' </summary>
    Dim SpendPerKB As Double
    Dim ImportStart As Long
    Dim ImportLength As Long
    ''' <summary>
    ''' Set by btnIMCancel; it ends both read loops, and while it is set no data is copied to the
    ''' caller.
    ''' </summary>
    Dim ImCancel As Boolean = False
    ''' <summary>
    ''' Declared without a type, so it is an Object and every call on it is late-bound. It holds
    ''' either the GPIB or the COM connection that the current send or read created.
    ''' </summary>
    Dim AFG


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the shared InterruptSend flag, which both the serial write loop and the asynchronous
    ''' GPIB wait poll. It also zeroes CountDown so the wait after a send ends, and returns Abort.
    ''' </summary>
    Private Sub btnInterrupt_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInterrupt.Click
        Module2.InterruptSend = True
        CountDown = 0
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub


    Private Sub frmSendOutProgress_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The reference is kept: Mono closes a modal form as soon as Interrupt sets its
        ' DialogResult, while the send that runs under btnSend_Click still uses AFG.
        If Not IsNothing(AFG) Then
            AFG.dispose()
        End If

    End Sub

    Private Sub frmSendOutProgress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' NumberStyles.Any accepts the thousands separators the combo shows, so "10,000" saves
            ' as 10000. On any parse error the saved setting stays as it was.
            My.Settings.SendSectionLength = Long.Parse(cboSectionLength.Text, Globalization.NumberStyles.Any)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub frmSendOutProgress_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub


    Private Sub frmSendOutProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SendOutString As String
        Dim ImportString As String
        Dim IName As String = ""

        Me.Cursor = Windows.Forms.Cursors.Default
        ' Used only for the title text: anything that is not GPIB, in any letter case, is shown as
        ' RS232/USB.
        Select Case UCase(SelectedInterface)
            Case "GPIB"
                IName = "GPIB"
            Case Else
                IName = "RS232/USB"
        End Select
        If mdiMain.languageOK Then
            SendOutString = "Send waveform to AFG (Interface:"
            ImportString = "Read waveform data from AFG (Interface:"
        Else
            SendOutString = "发送波形到AFG (接口:"
            ImportString = "从AFG读取波形参数 (接口:"
        End If

        ' One form serves both directions; only the panel for the current direction is shown.
        If isSendOut Then
            Me.panelSend.Visible = True
            Me.panelImport.Visible = False
            Me.Text = SendOutString & IName & ")"
        Else
            Me.panelSend.Visible = False
            Me.panelImport.Visible = True
            Me.Text = ImportString & IName & ")"
        End If

        txtStartPoint.ReadOnly = False
        txtLength.ReadOnly = False
        txtStartAddress.ReadOnly = False
        btnCancel.Enabled = True
        btnSend.Enabled = True
        lblWait.Text = ""
        ' Fills the combo with 1,000, 10,000, 100,000 and 1,000,000; i reaches 10,000,000 and the
        ' loop stops. DefaultPoints is added after them.
        Dim i As Long = 1000
        cboSectionLength.Items.Clear()
        Do While i <= 1000000
            cboSectionLength.Items.Add(Format(i, "###,###"))
            i *= 10
        Loop
        cboSectionLength.Items.Add(Format(Module2.DefaultPoints, "###,###"))
        cboSectionLength.Text = Format(My.Settings.SendSectionLength, "###,###")

        txtStartPoint.Text = FormatNumber(SendOutWaveStartPoint, 0, , , True)
        ' Length is shown inclusive of both ends: start 0 and stop 4095 show 4,096.
        txtLength.Text = FormatNumber(SendOutWaveStopPoint - SendOutWaveStartPoint + 1, 0, , , True)
        txtStartAddress.Text = FormatNumber(SendToMemoryAddress, 0, , , True)

        lblProgressMsg.Text = ""
        lblReadProgress.Text = ""
        ProgressBar1.Value = ProgressBar1.Minimum
        ProgressBar2.Value = ProgressBar2.Minimum

    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Dim ts As Long
        ts = timeGetTime()
        ' Blank fields become 0 so the Long.Parse calls below do not throw on empty text.
        If Trim(txtStartPoint.Text) = "" Then txtStartPoint.Text = 0
        If Trim(txtLength.Text) = "" Then txtLength.Text = 0
        If Trim(txtStartAddress.Text) = "" Then txtStartAddress.Text = 0

        Module2.SendOutWaveStartPoint = Long.Parse(txtStartPoint.Text, Globalization.NumberStyles.Any)
        ' The stop point is inclusive: start 100 with length 50 gives stop 149.
        Module2.SendOutWaveStopPoint = Long.Parse(txtLength.Text, Globalization.NumberStyles.Any) + SendOutWaveStartPoint - 1
        Module2.SendToMemoryAddress = Long.Parse(txtStartAddress.Text, Globalization.NumberStyles.Any)

        ' Range checks run only when selectvalue is 1: start must be 0 to DefaultPoints - 2, stop
        ' at most DefaultPoints, and address 0 to 9. A failed check returns before any field is
        ' locked.
        Select Case afgselectvalue.selectvalue
            Case 1
                If Module2.SendOutWaveStartPoint > DefaultPoints - 2 Or Module2.SendOutWaveStartPoint < 0 Then
                    If mdiMain.languageOK Then
                        MsgBox("Start point for 0 to 4095!")
                    Else
                        MsgBox("起始点范围 0-4095!")
                    End If
                    Exit Sub
                End If
                If Module2.SendOutWaveStopPoint > DefaultPoints Then
                    If mdiMain.languageOK Then
                        MsgBox("Wave length for 1 to 4096!")
                    Else
                        MsgBox("波长范围1-4096!")
                    End If
                    Exit Sub
                End If
                If Module2.SendToMemoryAddress > 9 Or Module2.SendToMemoryAddress < 0 Then
                    If mdiMain.languageOK Then
                        MsgBox("Address for 0 to 9!")
                    Else
                        MsgBox("地址范围0-9!")
                    End If
                    Exit Sub
                End If
            Case Else

        End Select


        ' Inputs and buttons are locked while sending, because the send calls DoEvents and the
        ' user could otherwise click again mid-transfer.
        txtStartPoint.ReadOnly = True
        txtLength.ReadOnly = True
        txtStartAddress.ReadOnly = True
        btnCancel.Enabled = False
        btnSend.Enabled = False

        CountDown = 60 * 10 ' Wait ten minutes

        ' Both interface groups take the same path; the method branches on SelectedInterface
        ' itself. For any other value nothing is sent, yet the dialog still closes with OK.
        Select Case Module2.SelectedInterface
            Case "RS232", "USB"
                SendWaveToAFG_USB_SingleTime(ActiveForm1.Pts, SendOutWaveStartPoint, SendOutWaveStopPoint, SendToMemoryAddress)
            Case "GPIB"
                SendWaveToAFG_USB_SingleTime(ActiveForm1.Pts, SendOutWaveStartPoint, SendOutWaveStopPoint, SendToMemoryAddress)
        End Select
        btnSend.Enabled = True
        System.Windows.Forms.Application.DoEvents()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Debug.Print("Spent time on sending wave = " & (timeGetTime - ts) / 1000 & "seconds")
        Me.Close()
    End Sub
    Public Sub SendWaveToAFG_USB_SingleTime(ByRef WaveData() As Double, ByVal StartPoint As Long, ByVal StopPoint As Long, Optional ByVal StartMemoryAddress As Long = 0)

        Dim Cur As Windows.Forms.Cursor
        Cur = Me.Cursor
        Dim Msg As String
        Dim em As String
        ' Inclusive count: StartPoint 0 and StopPoint 4095 give 4096.
        WaveLength = StopPoint - StartPoint + 1
        Dim MsgString As String
        Dim i As Long
        Dim j As Long
        Dim l As Long = 0
        Dim ts As Long
        Dim cmdStr As String = ""
        Dim Connected As Boolean = False

        Try
            InterruptSend = False
            Cur = Me.Cursor
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            If mdiMain.languageOK Then
                MsgString = "Sending Progress"
            Else
                MsgString = "传输进度"
            End If
            Me.Text = MsgString
            lblProgressMsg.Text = ""
            System.Windows.Forms.Application.DoEvents()
            i = 0
            ' Makes up to five tries, each with a new connection object. A Connect that returns
            ' False counts as a failed try. An exception also counts, disposes the object and
            ' waits 100 ms first.
            Do While Not Connected And i < 5
                Try
                    Select Case SelectedInterface
                        Case "GPIB"
                            AFG = New AFGGPIB
                            AFG.primaryaddress = AFGGPIBDescript
                            CountInitVal = 1
                        Case Else
                            AFG = New AFGCOM
                            AFG.PortName = AFGCOMPortName
                            CountInitVal = 1
                    End Select
                    If AFG.Connect Then
                        Connected = True
                    Else
                        Connected = False
                        i += 1
                    End If
                Catch ex As Exception
                    Connected = False
                    AFG.Dispose()
                    Delay(100)
                    i += 1
                End Try
            Loop


            ts = timeGetTime()
            If Connected Then
                j = 0
                ' The test divides as floating point, so j runs from 0 until j exceeds WaveLength
                ' / SectionLength. With 4096 points, 4096 / 1,048,576 ≈ 0.004, so only j = 0 runs.
                ' The RemainPoints check below ends the loop when an exact multiple leaves nothing
                ' for the last pass.
                Do While j <= WaveLength / SectionLength
                    RemainPoints = StopPoint - StartPoint + 1 - j * SectionLength
                    If RemainPoints <= 0 Then Exit Do
                    If RemainPoints > SectionLength Then
                        ThisTimePoints = SectionLength
                    Else
                        ThisTimePoints = RemainPoints
                    End If
                    Dim IDN As String
                    ' The identification is queried again on every section. When selectvalue is 0
                    ' and the 15th character is "2", the send shows a message and returns.
                    IDN = AFG.getidn
                    SeriesDigit = Mid(IDN, 15, 1)
                    Select Case afgselectvalue.selectvalue
                        Case 0
                            If mdiMain.languageOK Then
                                Msg = "The machine don't AFG3000"

                                If SeriesDigit = "2" Then
                                    MsgBox(Msg)
                                    Exit Sub
                                End If
                            Else
                                Msg = "仪器不是3000系列"

                                If SeriesDigit = "2" Then
                                    MsgBox(Msg)
                                    Exit Sub
                                End If
                            End If
                    End Select
                    ThisTimePointBytes = ThisTimePoints * 2
                    Dim sb As New System.Text.StringBuilder()
                    ' The header's first number is StartMemoryAddress moved on by j sections. It
                    ' is followed by a definite-length block: "#", the digit count of the byte
                    ' count, then the byte count. For 4096 points at address 0 this gives
                    ' "DATA:DAC VOLATILE,0,#48192", 26 characters.
                    sb.Append("DATA:DAC VOLATILE," & StartMemoryAddress + j * SectionLength)
                    sb.Append(",#")
                    sb.Append(Len(ThisTimePointBytes.ToString))
                    sb.Append(ThisTimePointBytes)
                    cmdStr = sb.ToString

                    CharArray = cmdStr.ToCharArray
                    cmdHeadLen = cmdStr.Length
                    ' ReDim takes an upper bound, so the array holds header + data + 2 bytes. The
                    ' last two are kept for CR and LF. In the example above that is 26 + 8192 + 2
                    ' = 8220.
                    ReDim cmdByte(ThisTimePointBytes + cmdHeadLen + 1)
                    For i = 0 To CharArray.GetUpperBound(0)
                        cmdByte(i) = Asc(CharArray(i))
                    Next i
                    Dim StopPoints As Long
                    StopPoints = UBound(WaveData)
                    ' Copying stops early if k passes the end of WaveData or StopPoint. After the
                    ' loop, i is the number of points placed, and the send below runs only when i
                    ' > 0.
                    For i = 0 To ThisTimePoints - 1
                        Dim k As Long
                        k = StartPoint + i + j * SectionLength
                        If k > StopPoints Or k > StopPoint Then
                            Exit For
                        End If
                        ' CShort rounds to the nearest integer and throws OverflowException
                        ' outside -32768..32767. The outer Catch then shows the error and the send
                        ' ends. The two bytes are stored in the machine's byte order.
                        PByte = BitConverter.GetBytes(CShort(WaveData(k)))
                        cmdByte(cmdHeadLen + i * 2) = PByte(0)
                        cmdByte(cmdHeadLen + i * 2 + 1) = PByte(1)
                    Next i
                    cmdByte(UBound(cmdByte) - 1) = 13
                    cmdByte(UBound(cmdByte)) = 10

                    Debug.Print("Spent time on build array (bytes:" & l & ", Points:" & WaveLength & ") => " & (timeGetTime - ts) / 1000 & "Seconds")

                    If i > 0 Then
                        Select Case SelectedInterface
                            Case "RS232", "USB"
                                Dim sentCount As Integer = 0
                                Dim PartLen As Integer = 4000
                                Dim CurPartFinishedPercent As Double = 0
                                Dim CmdByteLen As Integer = cmdByte.Length

                                ' Part size depends on total length: under 4000 bytes a single
                                ' write; under 200,000 parts of 10,000; under 2,000,000 parts of
                                ' 20,000; larger commands stay at 4000. The 8220-byte example goes
                                ' in one write of 10,000 trimmed to 8220.
                                If CmdByteLen < 4000 Then
                                ElseIf CmdByteLen < 200000 Then
                                    PartLen = 10000
                                ElseIf CmdByteLen < 2000000 Then
                                    PartLen = 20000
                                End If
                                Dim tsByteSent As Long = timeGetTime ' Timestap on Byte Sent

                                Dim MinTimeRemain As Integer = 10000
                                Dim ThisTimeRemain As Integer
                                Do While sentCount < cmdByte.Length And Not InterruptSend
                                    ' The last part is cut down to what remains, so the Write
                                    ' never reads past the end of cmdByte.
                                    If (sentCount + PartLen) >= cmdByte.Length Then
                                        PartLen = cmdByte.Length - sentCount
                                    End If
                                    AFG.Write(cmdByte, sentCount, PartLen)
                                    sentCount += PartLen
                                    CurPartFinishedPercent = sentCount * 100 / cmdByte.Length
                                    If CurPartFinishedPercent > ProgressBar1.Maximum Then
                                        CurPartFinishedPercent = ProgressBar1.Maximum
                                    End If
                                    ProgressBar1.Value = CInt(CurPartFinishedPercent)
                                    ' Remaining seconds are elapsed / percent × (100 − percent) /
                                    ' 1000 + 1. After 2000 ms at 25% that is 2000/25×75/1000 + 1 =
                                    ' 7. Only the smallest estimate seen is shown, so the figure
                                    ' never rises.
                                    ThisTimeRemain = CInt(((timeGetTime - tsByteSent) / CurPartFinishedPercent) * (100 - CurPartFinishedPercent) / 1000 + 1)
                                    If MinTimeRemain > ThisTimeRemain Then
                                        MinTimeRemain = ThisTimeRemain
                                    End If
                                    If mdiMain.languageOK Then
                                        Msg = "Evaluating remaining : "
                                    Else
                                        Msg = "预计剩余时间为："
                                    End If
                                    lblProgressMsg.Text = Msg & MinTimeRemain & " Sec."
                                    System.Windows.Forms.Application.DoEvents()
                                Loop

                            Case "GPIB"
                                ' The stored rate is used for this write's estimate, and the rate
                                ' measured by the write is saved back for the next one.
                                SpendPerKB = My.Settings.GPIBmsPerKB
                                SendCMD_Bin_Asynchronous(cmdByte)
                                My.Settings.GPIBmsPerKB = SpendPerKB
                            Case Else
                                If mdiMain.languageOK Then
                                    Msg = "Invalid interface !"
                                    MsgBox(Msg)
                                Else
                                    Msg = "无效的界面！"
                                    MsgBox(Msg)
                                End If

                        End Select
                    End If
                    l += ThisTimePoints
                    j += 1
                Loop
                ' CountDown is reset here, so any earlier value is dropped. With CountInitVal at
                ' 1, the loop waits one second before disconnecting unless Interrupt zeroes
                ' CountDown or lblWait adds to it.
                CountDown = CountInitVal
                Do Until CountDown <= 0
                    AFG.Delay(1000)
                    CountDown -= 1
                Loop
                AFG.Disconnect()
                ProgressBar1.Value = ProgressBar1.Maximum
                lblProgressMsg.Text = "Evaluating remaining : 0 Sec."
                System.Windows.Forms.Application.DoEvents()
            Else
                If mdiMain.languageOK Then
                    em = "Failed to connect to arbitrary function generator."
                Else
                    em = "连接任意函数发生器失败."
                End If

                MsgBox(em, MsgBoxStyle.Critical, "Error")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Error")
        Finally
            Me.Cursor = Cur
        End Try

    End Sub

    Public Sub ReadWaveFromAFG(ByRef WaveData() As Double, ByVal StartPoint As Long, ByVal WaveLength As Long, Optional ByVal SectionLength As Long = 1 * 2 ^ 20)

        Dim Cur As Windows.Forms.Cursor
        Cur = Me.Cursor
        Dim i As Long
        Dim WaveBytes As Byte()
        Dim ChunkBytes() As Byte
        Dim indexing As Long
        Dim TotalSets As Long
        Dim msg As String
        Dim MinSec As Integer

        Dim DataArrived As Boolean
        DataArrived = False
        Dim BufLen As Long = 0

        Dim ErrString As String
        Dim ts As Long
        Dim dataSendTS As Long
        Dim ThisSectionStartIdx As Long
        Dim ThisSectionLen As Long
        Dim TimeOutExpired As Boolean = False
        Dim DataLen As Long = 0
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        ' TotalSets is the ceiling of WaveLength / SectionLength. For 10,000 points with sections
        ' of 4096: 10000 mod 4096 = 1808, so Int(2.44) + 1 = 3 sets, read as 4096, 4096 and 1808
        ' points.
        If WaveLength Mod SectionLength <> 0 Then
            TotalSets = Int(WaveLength / SectionLength) + 1
        Else
            TotalSets = Int(WaveLength / SectionLength)
        End If


        ProgressBar2.Maximum = 100
        ProgressBar2.Minimum = 0

        Try
            InterruptSend = False
            Cur = Me.Cursor
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            If mdiMain.languageOK Then
                msg = "Reading Progress"
            Else
                msg = "读取进度"
            End If
            Me.Text = msg
            lblProgressMsg.Text = ""
            System.Windows.Forms.Application.DoEvents()
            i = 0
            Dim Connected As Boolean = False
            ' Up to five tries, as in the send. Here AFG is also set to Nothing after a failed
            ' try, so FormClosed does not dispose it a second time.
            Do While Not Connected And i < 5

                Select Case SelectedInterface
                    Case "GPIB"
                        AFG = New AFGGPIB
                        AFG.PrimaryAddress = AFGGPIBDescript
                        CountInitVal = 1
                    Case Else
                        AFG = New AFGCOM
                        AFG.PortName = AFGCOMPortName
                        CountInitVal = 1
                End Select
                Try
                    If AFG.Connect Then
                        Connected = True
                    Else
                        Connected = False
                        i += 1
                    End If
                Catch ex As Exception
                    Connected = False
                    AFG.Dispose()
                    AFG = Nothing
                    Delay(100)
                    i += 1

                    Me.Cursor = Cur
                End Try
            Loop

            If Connected Then
                Dim WaitLen As Integer
                WaitLen = 10000
                ts = timeGetTime()
                Dim IsSectionReadFinished As Boolean = False
                For j As Long = 1 To TotalSets
                    ' A timeout or cancel in an earlier section skips all later sections.
                    If TimeOutExpired Or ImCancel Then
                        Exit For
                    End If

                    ThisSectionStartIdx = (j - 1) * SectionLength
                    If j < TotalSets Then
                        ThisSectionLen = SectionLength
                    Else
                        If WaveLength Mod SectionLength = 0 Then
                            ThisSectionLen = SectionLength
                        Else
                            ThisSectionLen = WaveLength - SectionLength * (j - 1)
                        End If
                    End If
                    Dim IDN As String = AFG.getidn
                    SeriesDigit = Mid(IDN, 15, 1)
                    ' This check runs regardless of selectvalue. Returning here passes through
                    ' Finally, so the cursor is restored and WaveData is left as the caller passed
                    ' it.
                    If SeriesDigit = "2" Then
                        If mdiMain.languageOK Then
                            msg = "SORRY ! AFG2000 don't open this function now !"
                            MsgBox(msg)
                        Else
                            msg = "抱歉！AFG2000 现在没有开放该功能！"
                            MsgBox(msg)
                        End If
                        Exit Sub
                    End If
                    ' Each section asks for ThisSectionLen points starting at StartPoint plus
                    ' ThisSectionStartIdx; replies arrive as two bytes per point.
                    AFG.SendCMD("DATA:READ " & StartPoint + ThisSectionStartIdx & "," & ThisSectionLen, vbCrLf)
                    AFG.delay(300)
                    DataLen = 0
                    IsSectionReadFinished = False
                    dataSendTS = timeGetTime
                    Dim FinishedFraction As Double
                    Do ' The whole loop for read the whole wave. Including the wave data come in several serial data-package.
                        ' DataLen adds every chunk length whether or not DataArrived is True, but
                        ' only arrivals with data are appended to WaveBytes.
                        DataArrived = AFG.ReadbyBytes(ChunkBytes)
                        BufLen = ChunkBytes.Length
                        DataLen += BufLen
                        ' Any nonempty chunk resets the idle timer, so the one-second timeout
                        ' below counts from the last data and not from the request.
                        If BufLen > 0 Then
                            dataSendTS = timeGetTime
                        End If
                        If BufLen > 0 And DataArrived Then
                            ' WaveBytes grows by each arrived chunk. ReDim Preserve copies the whole
                            ' array each time, so the cost grows with the data read so far.
                            If IsNothing(WaveBytes) Then
                                ReDim WaveBytes(BufLen - 1)
                                ChunkBytes.CopyTo(WaveBytes, 0)
                            Else
                                indexing = UBound(WaveBytes)
                                ReDim Preserve WaveBytes(indexing + BufLen)
                                ChunkBytes.CopyTo(WaveBytes, indexing + 1)
                            End If
                            ' The share of the whole wave read so far, from 0 to 1, at two bytes
                            ' per point. Example: 5,000 of 20,000 expected bytes after 3,000 ms
                            ' give 0.25 and a bar of 25. The estimate is 3000/25*75/1000 = 9,
                            ' shown as 10 s.
                            FinishedFraction = (WaveBytes.Length / (2 * WaveLength))

                            MinSec = CInt((timeGetTime - ts) / (FinishedFraction * 100) * (100 - FinishedFraction * 100) / 1000)
                            ProgressBar2.Value = CInt(FinishedFraction * 100)
                            ' The shown wait is the smallest non-negative estimate so far, plus
                            ' one. A negative estimate, possible when the fraction passes 1, is
                            ' ignored.
                            If WaitLen > MinSec And MinSec >= 0 Then
                                WaitLen = MinSec
                            End If
                            If mdiMain.languageOK Then
                                msg = "Evaluating remaining : "
                            Else
                                msg = "预计剩余时间为："
                            End If
                            lblReadProgress.Text = msg & WaitLen + 1 & " Sec."
                            AFG.delay(100)
                            ' A section ends once at least two bytes per requested point have
                            ' arrived in it: 4096 points need 8192 bytes.
                            If DataLen >= ThisSectionLen * 2 Then
                                IsSectionReadFinished = True
                            End If
                        End If
                        ' More than 1000 ms without data ends this section and every later one.
                        ' Bytes already read are still decoded below.
                        If (timeGetTime - dataSendTS) > 1000 Then
                            TimeOutExpired = True
                        End If
                        If Not IsSectionReadFinished Then
                            AFG.delay(100)
                        End If
                    Loop While Not (IsSectionReadFinished Or TimeOutExpired Or ImCancel)
                Next
                AFG.Disconnect()
                Application.DoEvents()
                ' On cancel nothing is written to WaveData, so the caller's array stays Nothing
                ' and no paste happens. The point count is half the byte count, rounded down, so
                ' an odd trailing byte is ignored.
                If Not IsNothing(WaveBytes) And Not ImCancel Then
                    ReDim WaveData(Int(WaveBytes.Length / 2) - 1)
                    For i = 0 To UBound(WaveData)
                        WaveData(i) = BitConverter.ToInt16(WaveBytes, i * 2)
                    Next i
                End If
                ProgressBar2.Value = ProgressBar2.Maximum
                lblReadProgress.Text = "Evaluating remaining : 0 Sec."
                System.Windows.Forms.Application.DoEvents()
            Else
                If mdiMain.languageOK Then
                    ErrString = "Failed to connect to arbitrary function generator."
                Else
                    ErrString = "连接任意函数发生器失败."
                End If

                MsgBox(ErrString, MsgBoxStyle.Critical, "Error")
            End If

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Error")
        Finally
            Me.Cursor = Cur
        End Try
    End Sub

    Private Sub lblWait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblWait.Click
        CountDown += CountInitVal

    End Sub

#Region "Asyn Mode; Sending Wave Command"
    Public Function SendCMD_Bin_Asynchronous(ByRef CommandString As Byte()) As Boolean
        Try
            Dim ts As Long
            Dim l As Long
            Dim MinTimeRemain As Integer = 10000
            ts = timeGetTime
            ' The form's own progress estimate runs while this loop waits. WriteCompleted is
            ' cleared before BeginWrite so the loop cannot end on a flag left from an earlier
            ' write.
            AFG.mbSession.SynchronizeCallbacks = True
            WriteCompleted = False
            asyncHandle = AFG.mbSession.BeginWrite(CommandString, New AsyncCallback(AddressOf OnWriteComplete), Nothing)
            Do While Not WriteCompleted
                Dim Pct As Double
                ' A rate of zero or below would break the division, so 2.4 ms per 1000 bytes is
                ' used instead.
                If SpendPerKB <= 0 Then
                    SpendPerKB = 2.4 ' millseconds per 1000 bytes.   
                End If
                ' Percent done is elapsed time over the expected time, SpendPerKB × KB. For 8220
                ' bytes at 2.4 the expected time is about 19.7 ms, so 10 ms elapsed gives about
                ' 51%.
                Pct = ((timeGetTime - ts) * 100) / (SpendPerKB * (cmdByte.Length / 1000))
                If Pct > 0 Then
                    Dim ThisTimeRemain As Integer
                    ThisTimeRemain = CInt((timeGetTime - ts) / Pct * (100 - Pct) / 1000 + 1)
                    If MinTimeRemain > ThisTimeRemain Then
                        MinTimeRemain = ThisTimeRemain
                        lblProgressMsg.Text = "Evaluating remaining : " & MinTimeRemain & " Sec."
                    End If
                    ' Estimates of 100% or more leave the bar unchanged, since the guess can pass
                    ' the maximum before the write ends.
                    If Pct < ProgressBar1.Maximum Then ProgressBar1.Value = CInt(Pct)
                    System.Windows.Forms.Application.DoEvents()
                End If
                ' Terminate is called on every pass while InterruptSend is set, until the callback
                ' marks the write complete.
                If Module2.InterruptSend Then
                    AFG.mbSession.Terminate(asyncHandle)
                End If
            Loop
            SendCMD_Bin_Asynchronous = True
            l = timeGetTime - ts
            ' The measured rate becomes SpendPerKB: 8220 bytes in 41 ms gives 41 × 1000 / 8220 ≈
            ' 4.99 ms per 1000 bytes, saved to settings by the caller.
            SpendPerKB = l * 1000 / cmdByte.Length
            Debug.Print("Spent time on transfer (bytes:" & cmdByte.Length & ") => " & l / 1000 & "Seconds.  mS/KB = " & SpendPerKB)
        Catch ex As Exception

            ' Timeouts end the write with False and no message; any other error is shown.
            If Not ex.GetType().Name = "TimeoutException" Then
                MsgBox(ex.Message)
            End If
            SendCMD_Bin_Asynchronous = False
        End Try


    End Function
    Private Sub OnWriteComplete(ByVal result As IAsyncResult)
        Try
            ' WriteCompleted is set when EndWrite returns and when it throws, as it does after
            ' Terminate, so that the waiting loop ends either way.
            AFG.mbSession.EndWrite(result)
            WriteCompleted = True

        Catch ex As Exception
            WriteCompleted = True
            MessageBox.Show(ex.Message)

        End Try
    End Sub
#End Region

    Private Sub btnIMCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIMCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Returns Cancel and sets ImCancel, which the read loop checks after each poll; the read
        ' then stops and keeps no data.
        ImCancel = True
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        Dim timeImportBegin As Long = timeGetTime
        Dim WaveImport() As Double
        btnImport.Enabled = False
        ImCancel = False
        ' Blank fields become 0 before parsing, the same as in btnSend_Click.
        If Trim(txtImAFGStartPoint.Text) = "" Then txtImAFGStartPoint.Text = 0
        If Trim(txtImAFGLength.Text) = "" Then txtImAFGLength.Text = 0
        ImportStart = Long.Parse(txtImAFGStartPoint.Text, Globalization.NumberStyles.Any)
        ImportLength = Long.Parse(txtImAFGLength.Text, Globalization.NumberStyles.Any)

        ' Serial/USB reads use DefaultPoints as the section size and GPIB uses 10,000. Any other
        ' interface reads nothing, so WaveImport stays Nothing and no paste happens.
        Select Case Module2.SelectedInterface
            Case "RS232", "USB"
                ReadWaveFromAFG(WaveImport, ImportStart, ImportLength, DefaultPoints)
            Case "GPIB"
                ReadWaveFromAFG(WaveImport, ImportStart, ImportLength, 10000)
            Case Else

        End Select

        ' WaveImport is filled through the ByRef parameter; it is Nothing after a failed
        ' connection, an early return, a cancel, or a read that got no bytes.
        If Not IsNothing(WaveImport) Then
            ActiveForm1.PasteWaveOver(WaveImport, True)
        End If
        Debug.Print("Read Wave 時間：" & (timeGetTime - timeImportBegin) / 1000 & " 秒 , 長度：" & ImportLength)
        btnImport.Enabled = True
        ' The form waits half a second after the import, then closes.
        Delay(500)
        Me.Close()

    End Sub

    Private Sub txtImAFGLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImAFGLength.TextChanged

    End Sub

    Private Sub txtImAFGLength_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImAFGLength.Validated
        ' Lengths above DefaultPoints, and any below 1 including text Val reads as 0, are replaced
        ' by DefaultPoints.
        If Val(txtImAFGLength.Text) > DefaultPoints Then txtImAFGLength.Text = DefaultPoints
        If Val(txtImAFGLength.Text) < 1 Then txtImAFGLength.Text = DefaultPoints
    End Sub

    Private Sub panelImport_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panelImport.Paint

    End Sub

    Private Sub txtImAFGStartPoint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImAFGStartPoint.TextChanged

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub

    Private Sub txtImToWave_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImToWave.TextChanged

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub TableLayoutPanel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel2.Paint

    End Sub
End Class
