''' <summary>
''' The AFG on a serial port (RS232, or USB as a virtual COM port), used late bound by
''' frmSendOutProgress and dlgSetDUTSampleRate in the same way as AFGGPIB.
''' </summary>
Public Class AFGCOM
    Inherits GDSSerialPort

    ''' <summary>
    ''' Opens the port; True when the *IDN? reply contains "AFG" or "FI" (any case), otherwise
    ''' the port is closed again and False is returned.
    ''' </summary>
    Public Shadows Function Connect() As Boolean
        Open()
        Delay(100)
        Dim IDN As String = GetIDN()
        If InStr(IDN, "AFG", CompareMethod.Text) > 0 Or InStr(IDN, "FI", CompareMethod.Text) > 0 Then
            Return True
        End If
        Close()
        Return False
    End Function

    ''' <summary>
    ''' Reads the bytes that have arrived; InByte is always left an array, empty when nothing came.
    ''' </summary>
    Public Function ReadByBytes(ByRef InByte() As Byte) As Boolean
        InByte = New Byte() {}
        Return ReadIncomBytes(InByte)
    End Function

    Public Sub Write(ByVal Buffer() As Byte, ByVal Offset As Integer, ByVal Count As Integer)
        SerialPort1.Write(Buffer, Offset, Count)
    End Sub
End Class
