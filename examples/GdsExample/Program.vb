' Runs GDSSerialPort's calls against a GDS scope on the serial port given as the argument.
Imports AFGArb

Module Program
    Function Main(ByVal args() As String) As Integer
        ' Exit code 2 means bad usage, 1 means the scope did not connect, and 0 means success.
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: GdsExample <port> [channel]")
            Return 2
        End If
        ' The optional second argument picks the channel and defaults to 1. A non-numeric argument
        ' makes CInt throw.
        Dim Channel As Integer = If(args.Length > 1, CInt(args(1)), 1)
        Dim Scope As New GDSSerialPort
        Scope.PortName = args(0)
        Scope.Connect()
        Console.WriteLine("Model: " & Scope.ModelName & ", serial number: " & Scope.SerialNumber & ", series: " & Scope.ProductSeries & ", connected: " & Scope.Connected)
        If Not Scope.Connected Then
            ' The port is still released when the connection fails.
            Scope.Disconnect()
            Return 1
        End If
        Console.WriteLine("Channel " & Channel & ": " & Scope.GetVoltScale(Channel) & " V/div, offset " & Scope.GetVoltOffset(Channel) & " V; timebase " & Scope.GetTimebase() & " s/div")
        ' The measurement source is set before the Vpp query so that the query reads this channel.
        Scope.SetMeasChannel(Channel)
        Console.WriteLine("Vpp: " & Scope.GetMeasVpp() & " V")
        Dim Wave() As Integer = Nothing
        Dim SampleRate As Single
        Scope.ReadWave(Wave, SampleRate, Channel)
        Console.WriteLine("Sample rate: " & SampleRate & " Sa/s, points: " & Wave.Length)
        ' Take(10) prints fewer points when the wave is shorter than ten.
        Console.WriteLine("First points: " & String.Join(" ", Wave.Take(10)))
        Scope.Disconnect()
        Return 0
    End Function
End Module
