Imports InstrumentEmulation

''' <summary>A socat pseudo-terminal pair with an emulated instrument on one end.</summary>
Public Class SerialPair
    Implements IDisposable

    ''' <summary>The end for the program.</summary>
    Public ReadOnly PortName As String
    Private ReadOnly Socat As Process
    Private ReadOnly Link As SerialLink

    Public Sub New(ByVal Instrument As EmulatedInstrument)
        ' A fresh random directory keeps the link names of one pair apart from those of any other
        ' pair.
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(Dir)
        PortName = Dir & "/port"
        ' socat joins two raw pseudo-terminals without echo and links them at "port" for the
        ' program and "instrument" for the emulator.
        Socat = Process.Start("socat", "pty,raw,echo=0,link=" & PortName & " pty,raw,echo=0,link=" & Dir & "/instrument")
        ' The loop polls every 20 ms until socat has created both links, because SerialLink opens
        ' the instrument end next.
        Do Until IO.File.Exists(PortName) And IO.File.Exists(Dir & "/instrument")
            Threading.Thread.Sleep(20)
        Loop
        Link = New SerialLink(Dir & "/instrument", Instrument)
        Link.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The link is disposed before socat is killed, so it stops using the instrument end before
        ' the terminals go away.
        Link.Dispose()
        Socat.Kill()
    End Sub
End Class
