' Stand-in code: the emulated instruments behind the NI-488.2 stand-in and the serial stand-in
' program. They take bytes as an instrument's input buffer does and queue their replies.
Namespace InstrumentEmulation
    ''' <summary>
    ''' An instrument that reads commands from a byte stream, one a line, and queues its replies.
    ''' </summary>
    Public MustInherit Class EmulatedInstrument
        Protected ReadOnly Input As New List(Of Byte)
        Private ReadOnly Output As New List(Of Byte)
        Private ReadOnly Gate As New Object
        ''' <summary>The input count that a binary block still waits for; 0 outside a block.</summary>
        Protected Need As Integer

        Public Sub Receive(ByVal Data() As Byte, ByVal Offset As Integer, ByVal Count As Integer)
            SyncLock Gate
                For i As Integer = Offset To Offset + Count - 1
                    Input.Add(Data(i))
                Next
                If Input.Count >= Need Then Parse()
            End SyncLock
        End Sub

        ''' <summary>Takes the reply bytes queued so far, Most at the most; empty when there is none.</summary>
        Public Function TakeOutput(Optional ByVal Most As Integer = Integer.MaxValue) As Byte()
            SyncLock Gate
                Dim Bytes() As Byte = Output.Take(Most).ToArray()
                Output.RemoveRange(0, Bytes.Length)
                Return Bytes
            End SyncLock
        End Function

        Public ReadOnly Property HasInput() As Boolean
            Get
                SyncLock Gate
                    Return Input.Count > 0
                End SyncLock
            End Get
        End Property

        ''' <summary>Drops the input not yet taken, as a device clear does.</summary>
        Public Sub Clear()
            SyncLock Gate
                Input.Clear()
                Need = 0
            End SyncLock
        End Sub

        ''' <summary>Executes each complete line of the input.</summary>
        Protected Overridable Sub Parse()
            Dim lf As Integer = Input.IndexOf(10)
            Do While lf >= 0
                TakeLine(lf)
                lf = Input.IndexOf(10)
            Loop
        End Sub

        Protected Sub TakeLine(ByVal lf As Integer)
            Dim Line As String = Text(0, lf).Trim()
            Input.RemoveRange(0, lf + 1)
            If Line <> "" Then Execute(Line)
        End Sub

        Protected Function Text(ByVal Start As Integer, ByVal Count As Integer) As String
            Return System.Text.Encoding.ASCII.GetString(Input.GetRange(Start, Count).ToArray())
        End Function

        Protected MustOverride Sub Execute(ByVal Line As String)

        Protected Sub Reply(ByVal Line As String)
            Reply(System.Text.Encoding.ASCII.GetBytes(Line & vbCrLf))
        End Sub

        Protected Sub Reply(ByVal Bytes() As Byte)
            Output.AddRange(Bytes)
        End Sub

        Protected Shared Function Number(ByVal Value As Double) As String
            Return Value.ToString("R", Globalization.CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function ParseNumber(ByVal Value As String) As Double
            Return Double.Parse(Value.Trim(), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
