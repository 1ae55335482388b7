' Stand-in code: an emulated arbitrary function generator, the same for the NI-488.2 stand-in
' (one at each primary address) and for the serial stand-in program.
Namespace InstrumentEmulation
    ''' <summary>
    ''' Answers *IDN?, DATA:DAC VOLATILE (a binary block of 16-bit points, low byte first),
    ''' DATA:READ, SOURce1:ARB:RATE and system:local from its own memory and rate.
    ''' </summary>
    Public Class EmulatedAfg
        Inherits EmulatedInstrument

        Private Shared ReadOnly AtAddresses As New Dictionary(Of Integer, EmulatedAfg)

        ''' <summary>The model, as *IDN? names it: AFG-3xxx or AFG-2xxx.</summary>
        Public Model As String
        Public Memory(-1) As Short
        Public SampleRate As Double = 200000000.0
        Public Remote As Boolean

        Public Sub New(ByVal Model As String)
            Me.Model = Model
        End Sub

        ''' <summary>The AFG at a GPIB primary address, kept for the life of the process.</summary>
        Public Shared Function AtAddress(ByVal PrimaryAddress As Integer) As EmulatedAfg
            SyncLock AtAddresses
                If Not AtAddresses.ContainsKey(PrimaryAddress) Then
                    AtAddresses(PrimaryAddress) = New EmulatedAfg("AFG-3051")
                End If
                Return AtAddresses(PrimaryAddress)
            End SyncLock
        End Function

        ''' <summary>Takes lines, and a DATA:DAC binary block whole, whatever bytes it holds.</summary>
        Protected Overrides Sub Parse()
            Do
                Dim Hash As Integer = Input.IndexOf(35)
                Dim lf As Integer = Input.IndexOf(10, 0, If(Hash >= 0, Hash, Input.Count))
                If lf < 0 AndAlso Hash >= 0 AndAlso Text(0, Hash).Trim().StartsWith("DATA:DAC", StringComparison.OrdinalIgnoreCase) Then
                    ' #<n><count><bytes>: n digits give the byte count.
                    If Input.Count < Hash + 2 Then Exit Do
                    Dim Digits As Integer = Input(Hash + 1) - 48
                    If Input.Count < Hash + 2 + Digits Then Exit Do
                    Dim Count As Integer = CInt(Text(Hash + 2, Digits))
                    Need = Hash + 2 + Digits + Count
                    If Input.Count < Need Then Exit Do
                    Dim Fields() As String = Text(0, Hash).Split(","c)
                    StorePoints(CInt(Fields(1)), Input.GetRange(Hash + 2 + Digits, Count).ToArray())
                    Input.RemoveRange(0, Need)
                    Need = 0
                Else
                    If lf < 0 Then lf = Input.IndexOf(10)
                    If lf < 0 Then Exit Do
                    TakeLine(lf)
                End If
            Loop
        End Sub

        Private Sub StorePoints(ByVal Address As Integer, ByVal Block() As Byte)
            Dim Count As Integer = Block.Length \ 2
            If Address + Count > Memory.Length Then ReDim Preserve Memory(Address + Count - 1)
            For i As Integer = 0 To Count - 1
                Dim Value As Integer = Block(2 * i) Or (CInt(Block(2 * i + 1)) << 8)
                Memory(Address + i) = CShort(If(Value >= 32768, Value - 65536, Value))
            Next
        End Sub

        Protected Overrides Sub Execute(ByVal Line As String)
            Remote = True
            Dim Upper As String = Line.ToUpperInvariant()
            If Upper = "*IDN?" Then
                ' A nine-character maker field, so the model number's first digit is character 15.
                Reply("EMULATION," & Model & ",EM000001,V1.00")
            ElseIf Upper.StartsWith("DATA:READ ") Then
                Dim Fields() As String = Line.Substring(10).Split(","c)
                Dim Start As Integer = CInt(Fields(0))
                Dim Bytes(2 * CInt(Fields(1)) - 1) As Byte
                For i As Integer = 0 To Bytes.Length \ 2 - 1
                    Dim Value As Short = If(Start + i < Memory.Length, Memory(Start + i), 0S)
                    Bytes(2 * i) = CByte(Value And &HFF)
                    Bytes(2 * i + 1) = CByte((Value >> 8) And &HFF)
                Next
                Reply(Bytes)
            ElseIf Upper = "SOURCE1:ARB:RATE?" Then
                Reply(Number(SampleRate))
            ElseIf Upper.StartsWith("SOURCE1:ARB:RATE ") Then
                SampleRate = ParseNumber(Line.Substring(17))
            ElseIf Upper = "SYSTEM:LOCAL" Then
                Remote = False
            End If
        End Sub
    End Class
End Namespace
