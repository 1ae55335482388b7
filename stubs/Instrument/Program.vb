' Stand-in program for an instrument on a serial line: runs an emulated AFG (the same
' EmulatedAfg as the NI-488.2 stand-in) or GDS scope on one end of a socat pseudo-terminal pair.
Imports InstrumentEmulation

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: Instrument afg <port> <AFG model>")
            Console.Error.WriteLine("       Instrument gds <port> <GDS model> [<channel>:<amplitude V>,<frequency Hz> ...]")
            Return 2
        End If
        Dim Instrument As EmulatedInstrument
        If args(0).ToLowerInvariant() = "gds" Then
            Instrument = New EmulatedGds(args(2), args.Skip(3).ToArray())
        Else
            Instrument = New EmulatedAfg(args(2))
        End If
        Console.WriteLine(args(2) & " emulated on " & args(1))
        Using Link As New SerialLink(args(1), Instrument)
            Link.Run()
        End Using
        Return 0
    End Function
End Module
