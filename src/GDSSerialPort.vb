' Wraps a SerialPort in a Windows Forms Control so a program can send text commands to a
' GDS-series oscilloscope and read back identity, settings, measurements and waveforms. Connect
' opens the port, asks *IDN?, and uses the reported model to set ProductSeries and Connected;
' ReadWave later uses ProductSeries to pick its acquisition-length command. SendCMD,
' ReadIncomBytes and SendQuery send and poll for replies, waiting through Delay, which keeps the
' message loop running. The Get* query methods instead write directly and block on ReadLine.
' ReadWave fills the shared RdByte, RawData and TPointCount, which GetDisplayPoints then reads, so
' it must run after them.
Imports System.IO.Ports
Imports System.Threading
Imports System.Windows.Forms
Public Class GDSSerialPort
    Inherits Control

    Public WithEvents SerialPort1 As SerialPort = New SerialPort
    ''' <summary>
    ''' Millisecond clock, used to measure the timeouts in SendQuery and ReadWave.
    ''' </summary>
    Declare Function timeGetTime Lib "winmm.dll" Alias "timeGetTime" () As UInteger
    ''' <summary>
    ''' This counter and the frequency below let Delay measure elapsed time finer than a
    ''' millisecond.
    ''' </summary>
    Declare Function QueryPerformanceCounter Lib "Kernel32" Alias "QueryPerformanceCounter" (ByRef X As Long) As Short
    Declare Function QueryPerformanceFrequency Lib "Kernel32" Alias "QueryPerformanceFrequency" (ByRef X As Long) As Short
    ''' <summary>
    ''' Whole raw reply to ReadWave's memory query, sized from the length in that reply's header.
    ''' </summary>
    Private RdByte() As Byte
    ''' <summary>
    ''' Decoded 16-bit samples; ReadWave re-sizes this to TPointCount, so the 500-element size holds
    ''' only until the first read.
    ''' </summary>
    Private RawData(499) As Int16
    Private VScale As Double
    Private TimeScale As Double
    Private VOffset As Double
    Public Enum SeriesName
        GDS800 = 0
        GDS2000 = 1
        GDS1000 = 2
        GDS1000A = 3
        GDS3000 = 4
    End Enum
    ''' <summary>
    ''' Scratch byte count reused by each poll in ReadWave.
    ''' </summary>
    Private inBytes As Integer
    ''' <summary>
    ''' Ticks per second, filled by Delay on every call before it converts ticks to milliseconds.
    ''' </summary>
    Private PerformFreq As Long
    ''' <summary>
    ''' SendCMD, ReadIncomBytes and the string SendQuery append text here; nothing in this class
    ''' clears it.
    ''' </summary>
    Private ErrMessage As ErrorMessage
    ''' <summary>
    ''' Number of 16-bit samples in the last waveform, taken from the reply header in ReadWave.
    ''' </summary>
    Private TPointCount As Integer
    ''' <summary>
    ''' Starts as GDS1000; Connect overwrites it from the model name, with -1 for an unrecognised
    ''' instrument.
    ''' </summary>
    Private IProductSeries As Integer = SeriesName.GDS1000

    ''' <summary>
    ''' The shown code never changes these limits; they are only exposed through the read-only
    ''' properties.
    ''' </summary>
    Private IADFullScale As Integer = 100
    Private IADBaseScale As Integer = -100
    Private IModel As String = ""
    Private IConnected As Boolean = False
    Private ISerialNumber As String = ""
    Public ReadOnly Property Connected As Boolean
        Get
            Connected = IConnected
        End Get
    End Property
    Public Property ProductSeries As Integer
        Get
            ProductSeries = IProductSeries
        End Get
        Set(value As Integer)
            IProductSeries = value
        End Set
    End Property
    Public ReadOnly Property ModelName As String
        Get
            ModelName = IModel
        End Get
    End Property
    Public ReadOnly Property SerialNumber As String
        Get
            SerialNumber = ISerialNumber
        End Get
    End Property
    Public ReadOnly Property ADFullScaleValue As Integer
        Get
            ADFullScaleValue = IADFullScale
        End Get
    End Property
    Public ReadOnly Property ADBaseScaleValue As Integer
        Get
            ADBaseScaleValue = IADBaseScale
        End Get
    End Property
    Public ReadOnly Property IsOpen As Boolean
        Get
            IsOpen = SerialPort1.IsOpen
        End Get
    End Property
    Public Property PortName As String
        Get
            PortName = SerialPort1.PortName
        End Get
        Set(value As String)
            SerialPort1.PortName = value
        End Set
    End Property
    ''' <summary>
    ''' Does nothing when the port is already open, so Connected and the identity fields keep their
    ''' earlier values. Parity is switched to Even here, replacing the None set in the constructor,
    ''' while the baud rate and data bits stay as the constructor set them.
    ''' </summary>
    Public Sub Connect()
        Dim strVersion As String = ""
        Dim strCMD As String = ""
        Dim ErrAmount As Integer = 0
        Dim tryagain As Boolean = False
        Do
            tryagain = False
            Try
                If SerialPort1.IsOpen = False Then
                    SerialPort1.StopBits = StopBits.One
                    SerialPort1.Parity = Parity.Even
                    SerialPort1.Handshake = Handshake.None
                    Delay(200)
                    SerialPort1.Open()
                    Delay(200)
                    ' Arguments are positional: the first receives the manufacturer field and the
                    ' fourth the firmware field. Connect keeps neither.
                    GetDUTID(strVersion, IModel, ISerialNumber, strCMD)
                    IModel = Trim(IModel)
                    ISerialNumber = Trim(ISerialNumber)
                    If IModel <> "" Then
                        IConnected = True
                    Else
                        IConnected = False
                    End If
                    ' Spaces are removed and letters upper-cased before matching, so "gds-1102a"
                    ' from the instrument matches "GDS-1102A" and selects GDS1000A.
                    Select Case Replace(UCase(IModel), " ", "")
                        Case "GDS-1022", "GDS-1042", "GDS-1062", "GDS-1102" : IProductSeries = SeriesName.GDS1000     'GDSN
                        Case "GDS-1062A", "GDS-1102A", "GDS-1152A" : IProductSeries = SeriesName.GDS1000A 'GDSN2
                        Case "GDS-2062", "GDS-2102", "GDS-2202", "GDS-2064", "GDS-2104", "GDS-2204" : IProductSeries = SeriesName.GDS2000 'GDSX
                        Case "GDS-806C", "GDS-810C", "GDS-820C", "GDS-840C", _
                        "GDS-806S", "GDS-810S", "GDS-820S", "GDS-840S", "GDS-806", "GDS-810", "GDS-820", "GDS-840" : IProductSeries = SeriesName.GDS800     'GDS800
                        Case Else
                            ' Any model that is not listed but contains "DS" (any case) is treated
                            ' as GDS1000. Anything else gets -1 and Connected is False.
                            If InStr(IModel, "DS", CompareMethod.Text) > 0 Then
                                IProductSeries = SeriesName.GDS1000
                            Else
                                IProductSeries = -1
                                IConnected = False
                            End If
                    End Select
                    Delay(100)
                End If
            Catch ex As Exception
                ErrAmount += 1
                ' UnauthorizedAccessException is retried. The fourth one is rethrown. An
                ' IOException ends Connect silently with Connected False.
                If ex.GetType.Name = "UnauthorizedAccessException" And ErrAmount <= 3 Then
                    tryagain = True
                ElseIf ex.GetType.Name = "IOException" Then
                    IConnected = False
                Else
                    Throw ex
                End If
            End Try
        Loop Until tryagain = False
    End Sub
    ''' <summary>
    ''' Any exception from Close is rethrown before Connected is cleared, so Connected may then
    ''' still be True.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If SerialPort1.IsOpen Then SerialPort1.Close()
            IConnected = False
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Open and Close use the port directly, skipping identification, and leave Connected and the
    ''' model fields unchanged.
    ''' </summary>
    Public Sub Open()
        SerialPort1.Open()
    End Sub
    Public Sub Close()
        SerialPort1.Close()
    End Sub
    ''' <summary>
    ''' Waits by sleeping 1 ms at a time and calling DoEvents, so UI events, including re-entrant
    ''' calls into this control, can run during the wait. Elapsed ms is 1000 × ticks / frequency; at
    ''' 10,000,000 ticks per second, 2,000,000 ticks gives 200. A zero or negative Delay_mS returns
    ''' at once.
    ''' </summary>
    Public Sub Delay(ByVal Delay_mS As Long)
        Dim StartFreqCounter As Long
        Dim EndFreqCounter As Long
        Dim TimePassed As Long
        Try
            QueryPerformanceFrequency(PerformFreq)
            QueryPerformanceCounter(StartFreqCounter)
            Do While TimePassed < Delay_mS
                Call System.Threading.Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
                QueryPerformanceCounter(EndFreqCounter)
                TimePassed = 1000 * (EndFreqCounter - StartFreqCounter) / PerformFreq
            Loop
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Returns False without writing or logging anything when the port is closed. Timeout
    ''' exceptions return False but are not added to ErrMessage.
    ''' </summary>
    Public Function SendCMD(ByVal CommandString As String, Optional Suffix As String = vbCrLf) As Boolean
        Try
            If SerialPort1.IsOpen Then
                SerialPort1.Write(CommandString & Suffix)
                SendCMD = True
            End If
        Catch ex As Exception
            If ex.GetType.Name <> "TimeoutException" Then
                ErrMessage.Message = ErrMessage.Message & ex.Message
            End If
            SendCMD = False
        End Try
    End Function
    ''' <summary>
    ''' The array is re-sized to exactly the bytes waiting; when none are waiting it is left
    ''' untouched and the result is False.
    ''' </summary>
    Public Function ReadIncomBytes(ByRef InByte() As Byte) As Boolean
        Dim Amount As Integer
        Try
            Amount = SerialPort1.BytesToRead
            If Amount > 0 Then
                ReDim InByte(Amount - 1)
                SerialPort1.Read(InByte, 0, Amount)
                ReadIncomBytes = True
            Else
                ReadIncomBytes = False
            End If
        Catch ex As System.TimeoutException
            ErrMessage.Message = ErrMessage.Message & ex.Message
            ReadIncomBytes = False
        Catch ex As Exception
            ErrMessage.Message = ErrMessage.Message & ex.Message
            ReadIncomBytes = False
        End Try
    End Function

    ''' <summary>
    ''' ReadExisting decodes the waiting bytes with the port's Encoding and returns them all at
    ''' once.
    ''' </summary>
    Public Function ReadIncomBytes(ByRef inString As String) As Boolean
        Dim Amount As Integer
        Try
            Amount = SerialPort1.BytesToRead
            If Amount > 0 Then
                inString = SerialPort1.ReadExisting()
                ReadIncomBytes = True
            Else
                ReadIncomBytes = False
            End If
        Catch ex As System.TimeoutException
            ErrMessage.Message = ErrMessage.Message & ex.Message
            ReadIncomBytes = False
        Catch ex As Exception
            ErrMessage.Message = ErrMessage.Message & ex.Message
            ReadIncomBytes = False
        End Try
    End Function
    ''' <summary>
    ''' Polls until at least BytesMustRecieve bytes are waiting or the timeout passes; with the
    ''' default of 0 the loop ends right after the first delay. The timeout is checked before each
    ''' further delay, so the wait can run over by up to Delay_mS. The result is True whenever the
    ''' command was sent, even after a timeout or with no data, so callers must check inbyte.
    ''' </summary>
    Public Function SendQuery(ByVal Command As String, ByRef inbyte() As Byte, Optional ByVal Delay_mS As Long = 10, Optional ByVal BytesMustRecieve As Integer = 0, Optional ByVal TimeOut_S As Integer = 1) As Boolean
        Dim Bytes As Integer
        Dim IsSuccess As Boolean = False
        Dim tickCount As Long
        Dim TimeoutFlag As Boolean = False
        TimeOut_S = TimeOut_S * 1000
        tickCount = timeGetTime
        If SendCMD(Command, vbCrLf) Then
            Delay(Delay_mS)
            Bytes = SerialPort1.BytesToRead
            Do Until Bytes >= BytesMustRecieve Or TimeoutFlag = True
                If timeGetTime - tickCount >= TimeOut_S Then
                    TimeoutFlag = True
                Else
                    TimeoutFlag = False
                End If
                Delay(Delay_mS)
                Bytes = SerialPort1.BytesToRead
            Loop
            Call ReadIncomBytes(inbyte)
            IsSuccess = True
        Else
            IsSuccess = False
        End If
        SendQuery = IsSuccess
    End Function
    ''' <summary>
    ''' Gathers text until EOFChar appears or the timeout passes, then reads once more to pick up
    ''' anything after the terminator. With Delay_mS 200 and a 1 s timeout, about five polls fit
    ''' before the timeout flag is set. Exceptions are logged to ErrMessage and rethrown.
    ''' </summary>
    Public Function SendQuery(ByVal Command As String, ByRef inString As String, Optional ByVal Delay_mS As Long = 10, Optional ByVal EOFChar As Char = ControlChars.Cr, Optional ByVal TimeOut_S As Integer = 1) As Boolean
        Dim tickCount As Long
        Dim IsSuccess As Boolean = False
        Dim TimeoutFlag As Boolean = False
        Dim inData As String = ""
        Try
            TimeOut_S = TimeOut_S * 1000
            tickCount = timeGetTime
            If SendCMD(Command, vbCrLf) Then
                Delay(Delay_mS)
                inData = SerialPort1.ReadExisting
                Do Until InStr(inData, EOFChar) > 0 Or TimeoutFlag = True
                    If timeGetTime - tickCount >= TimeOut_S Then
                        TimeoutFlag = True
                    Else
                        TimeoutFlag = False
                    End If
                    Delay(Delay_mS)
                    inData = inData & SerialPort1.ReadExisting
                Loop
                inData = inData & SerialPort1.ReadExisting
                IsSuccess = True
            Else
                IsSuccess = False
            End If
        Catch ex As Exception
            ErrMessage.Message = ErrMessage.Message & ex.Message
            IsSuccess = False
            Throw ex
        End Try
        inString = inData
        Return IsSuccess
    End Function
    ''' <summary>
    ''' Uses SendQuery's defaults: 10 ms polling, carriage-return terminator and a 1 s timeout.
    ''' </summary>
    Public Function GetIDN() As String
        Dim IDNResult As String = ""
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Call SendQuery("*IDN?", IDNResult)
        GetIDN = IDNResult
    End Function
    ''' <summary>
    ''' The reply needs at least four comma-separated fields, for example
    ''' "Maker,GDS-1102A,SN1,V1.0"; fields after the fourth are ignored. Fewer fields leave all four
    ''' outputs empty, and Connect then treats that as not connected.
    ''' </summary>
    Public Sub GetDUTID(ByRef Manufacturer As String, ByRef ModelName As String, ByRef SerialNumber As String, ByRef FirmwareVer As String)
        Dim outstring As String = ""
        Dim Result_Array() As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        SendQuery("*IDN?", outstring, 200, ControlChars.Cr, 1)
        Result_Array = Split(outstring, ",")
        If Result_Array Is Nothing = False AndAlso UBound(Result_Array) >= 3 Then
            Manufacturer = Trim(Result_Array(0))
            ModelName = Trim(Result_Array(1))
            SerialNumber = Trim(Result_Array(2))
            FirmwareVer = Trim(Result_Array(3))
        Else
            Manufacturer = ""
            ModelName = ""
            SerialNumber = ""
            FirmwareVer = ""
        End If
    End Sub
    ''' <summary>
    ''' Pending input is discarded first so that ReadLine returns this query's reply. ReadLine
    ''' blocks until the port's NewLine arrives or ReadTimeout (1000 ms from the constructor)
    ''' passes, and the resulting TimeoutException is rethrown. Val parses the leading number, so
    ''' "2.000E-01" gives 0.2 and non-numeric text gives 0.
    ''' </summary>
    Public Function GetVoltScale(Optional ByVal CH As Integer = 1) As Double
        Dim Str As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Try
            Str = SerialPort1.ReadExisting
            SerialPort1.Write("Channel" & CH.ToString & ":Scale?" & vbCrLf)
            Application.DoEvents()
            Str = SerialPort1.ReadLine
            GetVoltScale = Val(Str)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same discard, write and ReadLine sequence as GetVoltScale, for the channel offset.
    ''' </summary>
    Public Function GetVoltOffset(Optional ByVal CH As Integer = 1) As Double
        Dim Str As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Try
            Str = SerialPort1.ReadExisting
            SerialPort1.Write("Channel" & CH.ToString & ":offset?" & vbCrLf)
            Application.DoEvents()
            Str = SerialPort1.ReadLine
            GetVoltOffset = Val(Str)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GetVoltScale, for the horizontal scale.
    ''' </summary>
    Public Function GetTimebase() As Double
        Dim Str As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Try
            Str = SerialPort1.ReadExisting
            SerialPort1.Write("Timebase:Scale?" & vbCrLf)
            Application.DoEvents()
            Str = SerialPort1.ReadLine
            GetTimebase = Val(Str)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GetVoltScale; it measures whichever source SetMeasChannel last selected.
    ''' </summary>
    Public Function GetMeasVpp() As Double
        Dim Str As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Try
            Str = SerialPort1.ReadExisting
            SerialPort1.Write("MEASure:VPP?" & vbCrLf)
            Application.DoEvents()
            Str = SerialPort1.ReadLine
            GetMeasVpp = Val(Str)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' No reply is read, so any response is left for the next method's discard of pending input.
    ''' </summary>
    Public Sub SetMeasChannel(Optional ByVal CH As Integer = 1)
        Dim Str As String
        If SerialPort1.IsOpen = False Then Throw New Exception("Serialport Closed")
        Try
            Str = SerialPort1.ReadExisting
            SerialPort1.Write("MEASure:SOURce " & CH.ToString & vbCrLf)
            Application.DoEvents()
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
    ''' <summary>
    ''' Both outputs are filled only on success. Any exception is caught at the end, so the caller
    ''' gets no exception and may get WaveData and SampleRate unchanged.
    ''' </summary>
    Public Sub ReadWave(ByRef WaveData() As Integer, ByRef SampleRate As Single, Optional ByVal CH As Integer = 1)
        Dim vbytes(1) As Byte
        Dim VStart As Integer
        Dim i, j As Integer
        Dim Tickstart, tickCount As Long
        Dim TimeoutFlag As Boolean = False
        Dim rvd(3) As Byte
        Dim InAmounts As Integer = 0
        Dim inArray() As Byte
        Dim TempStr As String = ""
        Dim TStartIdx As Integer
        Dim DataIdx_Start, DataIdx_End As Integer
        Try
            ' GDS3000, -1 or any other value sends no length command.
            Select Case ProductSeries
                Case SeriesName.GDS1000 'N
                    SerialPort1.Write(":ACQuire:LENGth 0" & vbCrLf)
                Case SeriesName.GDS1000A 'N2
                    SerialPort1.Write(":ACQuire:LENGth 0" & vbCrLf)
                Case SeriesName.GDS2000 'X
                    SerialPort1.Write(":ACQuire:LENGth 1" & vbCrLf)
                Case SeriesName.GDS800 '800
                    SerialPort1.Write(":ACQuire:LENGth 3" & vbCrLf)
            End Select
            ' After 100 ms, whatever has arrived is drained so that the memory reply starts at the
            ' front of the buffer. With nothing waiting, the array is empty and the read takes
            ' zero bytes.
            Delay(100)
            inBytes = SerialPort1.BytesToRead
            ReDim inArray(inBytes - 1)
            SerialPort1.Read(inArray, 0, inBytes)
            SerialPort1.Write(":ACQuire" & CH.ToString & ":MEMory?" & vbCrLf)
            Application.DoEvents()
            Delay(50)
            Dim CountRecByte As Integer = 0
            Dim rdByteIdx As Integer = 0
            Tickstart = timeGetTime
            j = 0
            ' Polls every 200 ms until a poll finds no new bytes or 30 s pass. j is both the
            ' first-chunk flag and the copy loop's index, so the header is parsed only from the
            ' first non-empty chunk.
            Do
                Delay(200)
                inBytes = SerialPort1.BytesToRead
                If inBytes > 0 Then
                    CountRecByte = CountRecByte + inBytes
                    ReDim inArray(inBytes - 1)
                    SerialPort1.Read(inArray, 0, inBytes)
                    If j = 0 Then
                        ' The header is read as: byte 1 is a digit N, and bytes 2 to N+1 are the
                        ' decimal length of the rest. For "#48008…", N is 4, the length is 8008,
                        ' TPointCount is (8008 − 8) / 2 = 4000, samples start at 2 + 4 + 8 = 14,
                        ' and RdByte holds 14 + 8000 bytes.
                        VStart = Val(Chr(inArray(1)))
                        TStartIdx = 2 + VStart + 4 + 1 + 3
                        For i = 2 To VStart + 2 - 1
                            TempStr = TempStr & Chr(inArray(i))
                        Next i
                        InAmounts = Val(TempStr)
                        TPointCount = (InAmounts - 8) / 2
                        ReDim RdByte(TStartIdx + TPointCount * 2 - 1)
                    End If
                    For j = 0 To UBound(inArray)
                        RdByte(rdByteIdx) = inArray(j)
                        rdByteIdx = rdByteIdx + 1
                    Next j
                End If
                tickCount = timeGetTime
                Debug.Print("讀回 => " & CountRecByte & " / " & RdByte.Length)
                If Math.Abs(tickCount - Tickstart) > 30000 Then
                    Debug.Print("共執迴圈 " & j & " 次 , " & Math.Abs(tickCount - Tickstart))
                    TimeoutFlag = True
                End If
                j = j + 1
            Loop Until inBytes = 0 Or TimeoutFlag = True
            ' Keeps at least one point so the ReDim bounds below stay valid when no header was
            ' parsed.
            If TPointCount < 1 Then TPointCount = 1
            ReDim RawData(TPointCount - 1)
            ' j also steps inside the body, so it advances two bytes per sample. Each pair is
            ' swapped because the data is big-endian and BitConverter uses the machine's order, so
            ' bytes 0x01,0x02 give 258.
            For j = TStartIdx To UBound(RdByte) - 1
                If (j - TStartIdx) / 2 > UBound(RawData) Then Exit For
                vbytes(0) = RdByte(j + 1)
                vbytes(1) = RdByte(j)
                RawData((j - TStartIdx) / 2) = System.BitConverter.ToInt16(vbytes, 0)
                j = j + 1
            Next j
            ' The four bytes right after the length digits are reversed into rvd and read as a
            ' Single, which gives the sample rate.
            DataIdx_Start = 2 + VStart
            DataIdx_End = DataIdx_Start + 3
            For i = DataIdx_Start To DataIdx_End
                rvd(DataIdx_End - i) = RdByte(i)
            Next i

            ' WaveData gets the full point count, and GetDisplayPoints fills it from the centre of
            ' RawData.
            ReDim WaveData(TPointCount - 1)
            If WaveData Is Nothing = False Then GetDisplayPoints(WaveData)
            SampleRate = System.BitConverter.ToSingle(rvd, 0)
        Catch ex As Exception
            ' Errors are shown in a message box unless their message contains the given text.
            If InStr(ex.Message, "作業逾時") = 0 Then MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies a window the size of DisplayPoints centred on the middle of RawData. With 4000 points
    ''' and a 4000-element target, the centre is 2000, StartP is 0, EndP is 4000 and is clamped to
    ''' 3999, so all samples are copied.
    ''' </summary>
    Private Sub GetDisplayPoints(ByRef DisplayPoints() As Integer)
        Dim j As Integer
        Dim DPCnt As Integer = 250
        Dim StartP, EndP As Integer
        DPCnt = TPointCount / 2
        StartP = DPCnt - Int((UBound(DisplayPoints) + 1) / 2)
        EndP = DPCnt + Int((UBound(DisplayPoints) + 1) / 2)
        If StartP < 0 Then StartP = 0
        If EndP > UBound(RawData) Then EndP = UBound(RawData)
        For j = StartP To EndP
            DisplayPoints(j - StartP) = RawData(j)
        Next j
    End Sub
    ''' <summary>
    ''' Message starts as Nothing; VB string concatenation treats that as empty, so appending works
    ''' before Clear is ever called.
    ''' </summary>
    Public Structure ErrorMessage
        Public Message As String
        Public Sub Clear()
            Message = ""
        End Sub
    End Structure
    Public Structure DisplayPoint  '顯示 points
        Dim AD_Val As Integer    '點數
        Dim Paint_Val As Single
    End Structure
    '*2015_05_15---建構、解構預設事件函式
    Public Sub New()
        MyBase.New()

        ' Sets the defaults of 19200 baud, 8 data bits, no parity and one stop bit; Connect later
        ' changes parity to Even. The 32000-byte read buffer holds large waveform replies, and the
        ' 1000 ms timeouts limit how long ReadLine and Write can block.
        SerialPort1.BaudRate = 19200
        SerialPort1.DataBits = 8
        SerialPort1.StopBits = System.IO.Ports.StopBits.One
        SerialPort1.Parity = System.IO.Ports.Parity.None
        SerialPort1.Handshake = System.IO.Ports.Handshake.None
        SerialPort1.ReadBufferSize = 32000
        SerialPort1.WriteBufferSize = 1024
        SerialPort1.ReadTimeout = 1000
        SerialPort1.WriteTimeout = 1000
    End Sub
    ''' <summary>
    ''' Disposes the serial port together with the control.
    ''' </summary>
    Private Sub GDSSerialPort_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        SerialPort1.Dispose()
    End Sub

End Class
