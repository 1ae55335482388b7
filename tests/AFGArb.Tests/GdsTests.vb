''' <summary>GDSSerialPort against an emulated GDS scope on a serial line.</summary>
Public Class GdsTests

    ''' <summary>Connects a GDSSerialPort to an emulated Model with Signals and runs Body on it.</summary>
    Private Shared Sub WithScope(ByVal Model As String, ByVal Signals() As String, ByVal Body As Action(Of GDSSerialPort))
        ' The pair stays open for the whole body, because Ui.Run returns only after the body has
        ' run on the UI thread or the two-minute wait has expired.
        Using Line As New SerialPair(New EmulatedGds(Model, Signals))
            Ui.Run(Sub()
                       Dim Scope As New GDSSerialPort With {.PortName = Line.PortName}
                       Scope.Connect()
                       Try
                           ' Disconnect sits in Finally so that a failed assertion still releases
                           ' the port before the Using kills socat; Ui.Run rethrows the captured
                           ' failure afterwards.
                           Body(Scope)
                       Finally
                           Scope.Disconnect()
                       End Try
                   End Sub)
        End Using
    End Sub

    <Fact()> _
    Public Sub ConnectIdentifiesTheScope()
        WithScope("GDS-1102A", {}, Sub(Scope)
                                       Assert.Equal("GDS-1102A", Scope.ModelName)
                                       Assert.Equal("EM000001", Scope.SerialNumber)
                                       Assert.Equal(3, Scope.ProductSeries)
                                       Assert.True(Scope.Connected)
                                       ' The Finally in WithScope calls Disconnect a second time,
                                       ' so this test passes only if that second call does not
                                       ' throw, since Ui.Run would report the throw.
                                       Scope.Disconnect()
                                       Assert.False(Scope.Connected)
                                   End Sub)
    End Sub

    <Fact()> _
    Public Sub TheModelGivesTheSeries()
        ' Each row is the model name, the expected ProductSeries and the expected Connected state;
        ' for example, "ABC-100" must give series -1 and leave the scope unconnected.
        For Each Entry As Object() In {New Object() {"GDS-2104", 1, True}, New Object() {"GDS-820C", 0, True},
                                       New Object() {"GDS-1062", 2, True}, New Object() {"XDS-9", 2, True}, New Object() {"ABC-100", -1, False}}
            WithScope(CStr(Entry(0)), {}, Sub(Scope)
                                              Assert.Equal(CInt(Entry(1)), Scope.ProductSeries)
                                              Assert.Equal(CBool(Entry(2)), Scope.Connected)
                                          End Sub)
        Next
    End Sub

    <Fact()> _
    Public Sub ChannelSettingsAndVppFollowTheSignal()
        WithScope("GDS-2104", {"2:1.5,1000"}, Sub(Scope)
                                                  Assert.Equal(1.0, Scope.GetVoltScale(2))
                                                  Assert.Equal(0.0, Scope.GetVoltOffset(2))
                                                  Assert.Equal(0.001, Scope.GetTimebase())
                                                  Scope.SetMeasChannel(2)
                                                  ' The accepted Vpp window of 2.96 to 3.04 is centred
                                                  ' on 3, twice the 1.5 in the signal string, with
                                                  ' about 1% of room either side.
                                                  Assert.InRange(Scope.GetMeasVpp(), 2.96, 3.04)
                                              End Sub)
    End Sub

    <Fact()> _
    Public Sub ReadWaveDecodesTheRateAndTheBigEndianSamples()
        WithScope("GDS-1102A", {"1:2,1000"}, Sub(Scope)
                                                 Dim Wave() As Integer = Nothing
                                                 Dim SampleRate As Single
                                                 Scope.ReadWave(Wave, SampleRate, 1)
                                                 Assert.Equal(50000.0F, SampleRate)
                                                 ' The expected wave is 500 samples of
                                                 ' 50·sin(2π·1000·i/50000), which is 50 samples per
                                                 ' period and 10 periods in all; for example, i = 12
                                                 ' gives round(50·sin(0.48π)) = 50 and i = 25 gives
                                                 ' 0.
                                                 Assert.Equal(Enumerable.Range(0, 500).Select(Function(i) CInt(Math.Round(50 * Math.Sin(2 * Math.PI * 1000 * i / 50000)))), Wave)
                                             End Sub)
    End Sub
End Class
