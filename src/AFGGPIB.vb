' A Windows Forms control that drives a GPIB instrument through one NI-488.2 Device session held
' in mbSession, with bnisOpen recording whether that session is open. Connect opens the device at
' BoardNo and PriAddress, asks for its *IDN? reply and keeps the session only if the reply names a
' matching instrument. The SendCMD variants write commands; ReadByBytes and ReadIncomBytes read
' replies; SendQuery does a write followed by a read. Most helpers append failures to
' ErrMessage.Message and return False, while SendQuery and GetIDN throw. Delay waits while still
' pumping window messages.
Imports System.Runtime.InteropServices
Imports NationalInstruments.NI4882

Public Class AFGGPIB
    Inherits Windows.Forms.Control

    ''' <summary>
    ''' Counter ticks per second, reloaded on every Delay call.
    ''' </summary>
    Private PerformFreq As Int64
    Private IConnected As Boolean = False
    Private bnisOpen As Boolean = False
    Private strPortName As String = "10"
    Private PriAddress As Int32 = 10
    Public mbSession As Device
    Public BoardNo As Int32 = 0

    Private ErrMessage As ErrorMessage
    ''' <summary>
    ''' Set by OnWriteComplete and polled by SendCMD_Bin_Asynchronous; it is the only link between
    ''' the two.
    ''' </summary>
    Private WriteCompleted As Boolean = False
    Private asyncHandle As IAsyncResult
    ''' <summary>
    ''' CR LF is appended to every text command sent by SendCMD and SendQuery.
    ''' </summary>
    Private Const DefaultSuffix As String = ControlChars.CrLf

#Region "Some API Timer Functions"
    Public Declare Function timeGetTime Lib "winmm.dll" () As UInteger
    Public Declare Function QueryPerformanceCounter Lib "Kernel32" (ByRef X As Int64) As Int16
    Public Declare Function QueryPerformanceFrequency Lib "Kernel32" (ByRef X As Int64) As Int16
#End Region

    ReadOnly Property IsOpen() As Boolean
        Get
            Return bnisOpen
        End Get
    End Property
    Property PortName() As String
        Get
            Return strPortName
        End Get
        Set(ByVal value As String)
            strPortName = value
        End Set
    End Property
    Property PrimaryAddress() As Int32
        Get
            Return PriAddress
        End Get
        Set(ByVal value As Int32)
            PriAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a session is open and its identification reply contains "AFG" or
    ''' "FI". A failed open leaves bnisOpen False, so GetIDN throws "Port Closed". That exception
    ''' reaches the last branch of the outer handler and is rethrown. An UnauthorizedAccessException
    ''' gets exactly one retry, because ErrAmount must still be 1. An IOException is swallowed;
    ''' pName stays empty and the call returns False.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim ErrAmount As Int32
        ErrAmount = 0
        Dim tryagain As Boolean = False
        Dim pName As String = ""
        Do
            tryagain = False
            Try

                Try
                    ' PriAddress must fit in a byte; outside 0 to 255 CByte throws, and the
                    ' general handler below shows it in a message box. A session left from an
                    ' earlier attempt is released first.
                    If (bnisOpen) Then
                        mbSession.Dispose()
                        bnisOpen = False
                    End If
                    mbSession = New Device(BoardNo, CByte(PriAddress))
                    'The resource is ready to use 
                    bnisOpen = True
                Catch ex As System.InvalidCastException
                    MsgBox(ex.ToString)
                Catch ei As System.Reflection.TargetInvocationException
                    Debug.Print(ei.ToString)
                    ' do nothing for a scope  
                Catch es As System.Exception
                    MessageBox.Show(es.ToString)
                Finally
                    Cursor.Current = Cursors.Default
                End Try
                pName = GetIDN()
                Delay(100)
            Catch ee As Exception
                ErrAmount += 1
                If ee.GetType().Name = "UnauthorizedAccessException" And ErrAmount <= 1 Then
                    tryagain = True
                ElseIf ee.GetType().Name = "IOException" Then
                    ' do nothing for a scope
                Else
                    If (bnisOpen) Then
                        mbSession.Dispose()
                        bnisOpen = False
                    End If
                    Throw ee
                End If
            End Try
        Loop While tryagain
        ' InStr gives a 1-based position or 0, and Or-ing the two positions is nonzero when either
        ' text is found. For a reply "XYZ,AFG", the first InStr is 5 and the second is 0, so 5 Or
        ' 0 = 5 and the result is True. CompareMethod.Text makes the match case-insensitive.
        If ((InStr(pName, "AFG", CompareMethod.Text) Or _
            InStr(pName, "FI", CompareMethod.Text)) <> 0) Then
            Return True
        Else
            If (bnisOpen) Then
                mbSession.Dispose()
                bnisOpen = False
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends "system:local" while the session is still open, waits 100 ms, then disposes the
    ''' session. When the port is closed, nothing happens.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If (bnisOpen) Then
                Me.SendCMD(("system:local"))
                Delay(100)
                mbSession.Dispose()
                bnisOpen = False
            End If
        Catch e As Exception
            Throw e
        End Try

    End Sub

    ''' <summary>
    ''' Loops in 10 ms sleeps and calls DoEvents on each pass, so the real wait can exceed Delay_mS
    ''' by up to one pass. Other UI events may run during the wait. With a frequency of 10,000,000
    ''' and 1,000,000 ticks elapsed, the elapsed time is 1000*1,000,000/10,000,000 = 100 ms. A
    ''' Delay_mS of 0 or less returns at once, because ElapsedTime starts at 0.
    ''' </summary>
    Public Sub Delay(ByVal Delay_mS As Int64)
        Dim FirstTime, SecondTime, ElapsedTime As Int64

        Try
            QueryPerformanceFrequency(PerformFreq)
            QueryPerformanceCounter(FirstTime)
            Do While ElapsedTime < Delay_mS
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
                QueryPerformanceCounter(SecondTime)
                ElapsedTime = (1000 * (SecondTime - FirstTime)) / PerformFreq
            Loop
        Catch e As Exception
            Throw e
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the session is open and Write did not throw. A timeout returns False
    ''' without adding to ErrMessage.
    ''' </summary>
    Public Function SendCMD(ByVal CommandString As String, Optional ByVal Suffix As String = DefaultSuffix) As Boolean
        Try
            If (Me.IsOpen) Then
                mbSession.Write(CommandString + Suffix)
                Return True
            End If
        Catch e As Exception
            If (e.GetType().Name <> "TimeoutException") Then
                ErrMessage.Message = ErrMessage.Message & e.Message
            End If
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends the bytes exactly as given; no suffix is added.
    ''' </summary>
    Public Function SendCMD_Bin(ByRef CommandString() As Byte) As Boolean
        Try
            If (Me.IsOpen) Then
                mbSession.Write(CommandString)
                Return True
            End If
        Catch e As Exception
            If (e.GetType().Name <> "TimeoutException") Then
                ErrMessage.Message = ErrMessage.Message & e.Message
            End If
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Starts the write, then spins on DoEvents until the callback sets WriteCompleted. It returns
    ''' True even when EndWrite failed, because the callback sets the flag on both paths.
    ''' </summary>
    Public Function SendCMD_Bin_Asynchronous(ByRef CommandString() As Byte) As Boolean
        Try
            If (Me.IsOpen) Then
                WriteCompleted = False
                asyncHandle = mbSession.BeginWrite(CommandString, New AsyncCallback(AddressOf OnWriteComplete), Nothing)
                While Not WriteCompleted
                    Application.DoEvents()
                End While
                Return True
            End If
        Catch e As Exception
            If (e.GetType().Name <> "TimeoutException") Then
                ErrMessage.Message = ErrMessage.Message & e.Message
            End If
            Return False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Called when the asynchronous write finishes; it releases the waiting loop, and a failed
    ''' EndWrite is shown first.
    ''' </summary>
    Private Sub OnWriteComplete(ByVal result As IAsyncResult)
        Try
            mbSession.EndWrite(result)
            WriteCompleted = True
        Catch ex As Exception
            WriteCompleted = True
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' n is never assigned, so the ReDim builds an empty array. That array is then replaced by
    ''' whatever ReadByteArray returns, and a Nothing result counts as failure.
    ''' </summary>
    Public Function ReadByBytes(ByRef InByte() As Byte) As Boolean
        Dim n As Int32
        Try
            ReDim InByte(0 To n - 1)
            InByte = mbSession.ReadByteArray()
            If (InByte Is Nothing) Then
                Return False
            Else
                Return True
            End If
        Catch te As TimeoutException
            ErrMessage.Message = ErrMessage.Message & te.Message
            Return False
        Catch e As Exception
            ErrMessage.Message = ErrMessage.Message & e.Message
            Return False
        End Try
    End Function

    Public Function ReadIncomBytes(ByRef InByte() As Byte) As Boolean
        Return ReadByBytes(InByte)
    End Function

    ''' <summary>
    ''' An empty reply counts as failure, the same as an exception.
    ''' </summary>
    Public Function ReadIncomBytes(ByRef inString As String) As Boolean
        Try
            inString = ""
            inString = mbSession.ReadString()
            If Len(inString) = 0 Then
                Return False
            Else
                Return True
            End If
        Catch te As TimeoutException
            ErrMessage.Message = ErrMessage.Message & te.Message
            Return False
        Catch e As Exception
            ErrMessage.Message = ErrMessage.Message & e.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Writes Command with CR LF and reads a single string; it returns True when that string is
    ''' non-empty. Unlike the send and read helpers, errors are both logged and rethrown, which lets
    ''' Connect react to them.
    ''' </summary>
    Public Function SendQuery(ByVal Command As String, ByRef inString As String, _
                Optional ByVal Delay_mS As Int64 = 10, _
                Optional ByVal EOFChar As Char = ControlChars.Cr, _
                Optional ByVal TimeOut_S As Integer = 1) As Boolean
        Dim status As Boolean = False
        Dim ts As String
        ts = ""

        Try
            mbSession.Write(Command & DefaultSuffix)
            ts = mbSession.ReadString()
            If (Len(ts) > 0) Then
                status = True
            Else
                status = False
            End If
        Catch e As Exception
            ErrMessage.Message = ErrMessage.Message & e.Message
            Throw e
        End Try
        inString = ts
        Return status
    End Function

    ''Query Identification string
    Public Function GetIDN() As String
        Dim result As String = ""
        ' Checked before any I/O, so a closed session fails here rather than on mbSession.
        If (Not bnisOpen) Then
            Throw New System.Exception("Port Closed")
        End If
        SendQuery("*IDN?", result, 10, ControlChars.Cr, 1)
        Return result
    End Function
#Region "Private Structures"
    ''' <summary>
    ''' Collects messages by concatenation; a Message that is still Nothing acts as an empty string
    ''' under &amp;. Because ErrMessage is a structure field, each update changes the field itself.
    ''' </summary>
    Structure ErrorMessage
        Dim Message As String
        Sub Clear()
            Message = ""
        End Sub
    End Structure
#End Region
End Class
