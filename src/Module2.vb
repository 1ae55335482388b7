''' <summary>
''' State shared by the main window, the wave window and the AFG dialogs.
''' </summary>
Module Module2
    Public InterruptSend As Boolean = False
    ''' <summary>Longest wave of the chosen model, set by dlgSelectAFG.</summary>
    Public DefaultPoints As Long = 2 ^ 20
    ''' <summary>Largest DAC value of the chosen model, drawn at the top of the wave window.</summary>
    Public DefaultVpp As Integer = 2 ^ 15 - 1
    Public SendOutWaveStartPoint As Long
    Public SendOutWaveStopPoint As Long
    Public SendToMemoryAddress As Long
    ''' <summary>"GPIB", "RS232" or "USB".</summary>
    Public SelectedInterface As String = "USB"
    ''' <summary>GPIB primary address of the AFG.</summary>
    Public AFGGPIBDescript As String = "10"
    Public AFGCOMPortName As String = "COM1"
    ''' <summary>True when frmSendOutProgress sends, False when it reads back.</summary>
    Public isSendOut As Boolean
    ''' <summary>The dlgSelectAFG whose OK chose the model.</summary>
    Public afgselectvalue As dlgSelectAFG
    Public ActiveForm1 As Form1

    Public Declare Function timeGetTime Lib "winmm.dll" () As UInteger

    ''' <summary>
    ''' Waits Delay_mS milliseconds, polling every 10 ms and pumping messages so the form stays
    ''' responsive.
    ''' </summary>
    Public Sub Delay(ByVal Delay_mS As Int64)
        Dim FirstTime As Int64 = timeGetTime()
        Do While timeGetTime() - FirstTime < Delay_mS
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub
End Module
