' Stand-in code: an emulated GDS-series oscilloscope whose channels digitise the signals given
' on the command line.
Imports InstrumentEmulation

''' <summary>
''' Answers *IDN?, Channel&lt;n&gt;:Scale?, Channel&lt;n&gt;:offset?, Timebase:Scale?,
''' MEASure:SOURce, MEASure:VPP?, :ACQuire:LENGth and :ACQuire&lt;n&gt;:MEMory? from its own state.
''' </summary>
Public Class EmulatedGds
    Inherits EmulatedInstrument

    ''' <summary>AD counts a vertical division.</summary>
    Private Const CountsPerDivision As Double = 25
    Private ReadOnly Model As String
    Private ReadOnly Amplitude(4) As Double
    Private ReadOnly Frequency(4) As Double
    Private ReadOnly Scale() As Double = {1, 1, 1, 1, 1}
    Private ReadOnly Offset(4) As Double
    Private Timebase As Double = 0.001
    Private MeasureChannel As Integer = 1
    Private RecordLength As Integer = 500

    ''' <summary>Signals as "&lt;channel&gt;:&lt;amplitude V&gt;,&lt;frequency Hz&gt;", a sine each.</summary>
    Public Sub New(ByVal Model As String, ByVal Signals() As String)
        Me.Model = Model
        For Each Signal As String In Signals
            Dim Parts() As String = Signal.Split(":"c, ","c)
            Amplitude(CInt(Parts(0))) = ParseNumber(Parts(1))
            Frequency(CInt(Parts(0))) = ParseNumber(Parts(2))
        Next
    End Sub

    Private ReadOnly Property SampleRate() As Double
        Get
            ' A record spans the ten divisions of the screen.
            Return RecordLength / (10 * Timebase)
        End Get
    End Property

    ''' <summary>The record of a channel in AD counts, through its volts a division and offset.</summary>
    Private Function Samples(ByVal Channel As Integer) As Short()
        Dim Values(RecordLength - 1) As Short
        For i As Integer = 0 To RecordLength - 1
            Dim Volts As Double = Amplitude(Channel) * Math.Sin(2 * Math.PI * Frequency(Channel) * i / SampleRate)
            Dim Counts As Double = Math.Round((Volts + Offset(Channel)) / Scale(Channel) * CountsPerDivision)
            Values(i) = CShort(Math.Max(-128, Math.Min(127, Counts)))
        Next
        Return Values
    End Function

    Protected Overrides Sub Execute(ByVal Line As String)
        Dim Upper As String = Line.ToUpperInvariant()
        Dim Channel As Integer = If(Upper.Length > 7 AndAlso Char.IsDigit(Upper(7)), AscW(Upper(7)) - 48, 0)
        If Upper = "*IDN?" Then
            Reply("EMULATION," & Model & ",EM000001,V1.00")
        ElseIf Upper.StartsWith("CHANNEL") And Upper.EndsWith(":SCALE?") Then
            Reply(Number(Scale(Channel)))
        ElseIf Upper.StartsWith("CHANNEL") And Upper.EndsWith(":OFFSET?") Then
            Reply(Number(Offset(Channel)))
        ElseIf Upper = "TIMEBASE:SCALE?" Then
            Reply(Number(Timebase))
        ElseIf Upper.StartsWith("MEASURE:SOURCE ") Then
            MeasureChannel = CInt(Line.Substring(15))
        ElseIf Upper = "MEASURE:VPP?" Then
            Dim Values() As Short = Samples(MeasureChannel)
            Reply(Number((Values.Max() - CInt(Values.Min())) * Scale(MeasureChannel) / CountsPerDivision))
        ElseIf Upper.StartsWith(":ACQUIRE:LENGTH ") Then
            RecordLength = {500, 1250, 2500, 5000}(CInt(Line.Substring(16)))
        ElseIf Upper.StartsWith(":ACQUIRE") And Upper.EndsWith(":MEMORY?") Then
            Reply(MemoryBlock(CInt(Upper.Substring(8, Upper.Length - 16))))
        End If
    End Sub

    ''' <summary>
    ''' '#', the count of length digits, the byte count, the sample rate as a big-endian Single,
    ''' four more header bytes, then the samples as big-endian 16-bit AD values.
    ''' </summary>
    Private Function MemoryBlock(ByVal Channel As Integer) As Byte()
        Dim Values() As Short = Samples(Channel)
        Dim Count As String = CStr(8 + 2 * Values.Length)
        Dim Block As New List(Of Byte)(System.Text.Encoding.ASCII.GetBytes("#" & Count.Length & Count))
        Dim Rate() As Byte = BitConverter.GetBytes(CSng(SampleRate))
        If BitConverter.IsLittleEndian Then Array.Reverse(Rate)
        Block.AddRange(Rate)
        Block.AddRange(New Byte() {0, 0, 0, CByte(Channel)})
        For Each Value As Short In Values
            Block.Add(CByte((Value >> 8) And &HFF))
            Block.Add(CByte(Value And &HFF))
        Next
        Return Block.ToArray()
    End Function
End Class
