' Stand-in for NationalInstruments.NI4882.Device (the NI-488.2 driver cannot be had here). Each
' primary address reaches an emulated AFG (InstrumentEmulation.EmulatedAfg) in this process.
Imports System.Threading
Imports InstrumentEmulation

Namespace NationalInstruments.NI4882
    <Flags()> _
    Public Enum GpibStatusFlags
        None = 0
        IOComplete = &H100
        [End] = &H2000
    End Enum

    Public Class GpibException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class Device
        Implements IDisposable

        Private Const TimeoutMs As Integer = 1000
        ''' <summary>Bytes a read takes at the most, as the driver's default buffer does.</summary>
        Private Const DefaultBufferSize As Integer = 1000
        ''' <summary>Bytes a chunk of BeginWrite; one chunk a millisecond is about 1 MB/s.</summary>
        Private Const ChunkBytes As Integer = 1000
        Private ReadOnly Afg As EmulatedAfg
        Private Status As GpibStatusFlags

        Public Property SynchronizeCallbacks As Boolean

        Public Sub New(ByVal boardNumber As Integer, ByVal primaryAddress As Byte)
            Afg = EmulatedAfg.AtAddress(primaryAddress)
        End Sub

        Public ReadOnly Property LastStatus As GpibStatusFlags
            Get
                Return Status
            End Get
        End Property

        Public Sub Write(ByVal data As String)
            Write(System.Text.Encoding.ASCII.GetBytes(data))
        End Sub

        Public Sub Write(ByVal data() As Byte)
            Afg.Receive(data, 0, data.Length)
            Status = GpibStatusFlags.IOComplete Or GpibStatusFlags.End
        End Sub

        Public Function ReadString() As String
            Return System.Text.Encoding.ASCII.GetString(ReadByteArray())
        End Function

        ''' <summary>
        ''' Reads the AFG's pending reply, DefaultBufferSize bytes at the most; TimeoutException when
        ''' none comes in time.
        ''' </summary>
        Public Function ReadByteArray() As Byte()
            Dim Until As DateTime = DateTime.UtcNow.AddMilliseconds(TimeoutMs)
            Do
                Dim Bytes() As Byte = Afg.TakeOutput(DefaultBufferSize)
                If Bytes.Length > 0 Then
                    Status = GpibStatusFlags.IOComplete Or GpibStatusFlags.End
                    Return Bytes
                End If
                Thread.Sleep(5)
            Loop While DateTime.UtcNow < Until
            Throw New TimeoutException("GPIB read timed out.")
        End Function

        ''' <summary>
        ''' Writes on a worker thread in chunks at a bus-like pace, then calls back, on the thread
        ''' that began the write when SynchronizeCallbacks is True.
        ''' </summary>
        Public Function BeginWrite(ByVal data() As Byte, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
            Dim Op As New WriteOperation(state)
            Dim Context As SynchronizationContext = If(SynchronizeCallbacks, SynchronizationContext.Current, Nothing)
            Dim Worker As New Thread(Sub()
                                         Dim Sent As Integer = 0
                                         Dim Started As DateTime = DateTime.UtcNow
                                         Do While Sent < data.Length And Not Op.Terminated
                                             Dim Count As Integer = Math.Min(ChunkBytes, data.Length - Sent)
                                             Afg.Receive(data, Sent, Count)
                                             Sent += Count
                                             Dim Ahead As Double = Sent / ChunkBytes - (DateTime.UtcNow - Started).TotalMilliseconds
                                             If Ahead >= 1 Then Thread.Sleep(CInt(Ahead))
                                         Loop
                                         If Op.Terminated Then Afg.Clear()
                                         Op.Complete()
                                         If callback Is Nothing Then Exit Sub
                                         If Context Is Nothing Then
                                             callback(Op)
                                         Else
                                             Context.Post(Sub(o) callback(Op), Nothing)
                                         End If
                                     End Sub)
            Worker.IsBackground = True
            Worker.Start()
            Return Op
        End Function

        ''' <summary>Waits for the write; a terminated one ends in a GpibException, as an aborted one does.</summary>
        Public Sub EndWrite(ByVal asyncResult As IAsyncResult)
            asyncResult.AsyncWaitHandle.WaitOne()
            If CType(asyncResult, WriteOperation).Terminated Then Throw New GpibException("Asynchronous I/O operation aborted.")
            Status = GpibStatusFlags.IOComplete Or GpibStatusFlags.End
        End Sub

        ''' <summary>
        ''' Stops a pending write and clears the AFG's input; EndWrite then throws.
        ''' </summary>
        Public Sub Terminate(ByVal asyncResult As IAsyncResult)
            CType(asyncResult, WriteOperation).Terminated = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Class WriteOperation
            Implements IAsyncResult

            Public Terminated As Boolean
            Private ReadOnly State As Object
            Private ReadOnly Done As New ManualResetEvent(False)

            Public Sub New(ByVal State As Object)
                Me.State = State
            End Sub

            Public Sub Complete()
                Done.Set()
            End Sub

            Public ReadOnly Property AsyncState As Object Implements IAsyncResult.AsyncState
                Get
                    Return State
                End Get
            End Property

            Public ReadOnly Property AsyncWaitHandle As WaitHandle Implements IAsyncResult.AsyncWaitHandle
                Get
                    Return Done
                End Get
            End Property

            Public ReadOnly Property CompletedSynchronously As Boolean Implements IAsyncResult.CompletedSynchronously
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property IsCompleted As Boolean Implements IAsyncResult.IsCompleted
                Get
                    Return Done.WaitOne(0)
                End Get
            End Property
        End Class
    End Class
End Namespace
