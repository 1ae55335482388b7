' Stand-in code: carries bytes between a serial port and an emulated instrument.
Imports System.IO.Ports
Imports InstrumentEmulation

''' <summary>
''' Feeds what arrives on the port to the instrument and writes its replies back. Input that
''' stops arriving for a second unfinished (as after an Interrupt) is dropped.
''' </summary>
Public Class SerialLink
    Implements IDisposable

    Private ReadOnly Port As SerialPort
    Private ReadOnly Instrument As EmulatedInstrument
    Private Stopping As Boolean
    Private Worker As Threading.Thread

    Public Sub New(ByVal PortName As String, ByVal Instrument As EmulatedInstrument)
        Me.Instrument = Instrument
        Port = New SerialPort(PortName, 19200, Parity.None, 8, StopBits.One)
        Port.ReadTimeout = 50
        Port.Open()
    End Sub

    ''' <summary>Runs the link on a background thread until Dispose.</summary>
    Public Sub Start()
        Worker = New Threading.Thread(AddressOf Run)
        Worker.IsBackground = True
        Worker.Start()
    End Sub

    Public Sub Run()
        Dim Buffer(65535) As Byte
        Dim LastByte As DateTime = DateTime.UtcNow
        Do Until Stopping
            Dim Count As Integer = 0
            Try
                Count = Port.Read(Buffer, 0, Buffer.Length)
            Catch ex As TimeoutException
            End Try
            If Count > 0 Then
                Instrument.Receive(Buffer, 0, Count)
                LastByte = DateTime.UtcNow
            ElseIf Instrument.HasInput AndAlso (DateTime.UtcNow - LastByte).TotalMilliseconds > 1000 Then
                Instrument.Clear()
            End If
            Dim Reply() As Byte = Instrument.TakeOutput()
            If Reply.Length > 0 Then Port.Write(Reply, 0, Reply.Length)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Stopping = True
        If Worker IsNot Nothing Then Worker.Join()
        Port.Close()
    End Sub
End Class
