''' <summary>
''' The wave window: holds the points in DAC units and draws them as a line between plus and
''' minus DefaultVpp.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Structure UndoRecord
        Public EditWidth As Long
    End Structure

    Public Pts(0) As Double
    Public SampleRate As Double
    ''' <summary>The point count less one.</summary>
    Public EditWidth As Long
    Public UndoArray(0) As UndoRecord

    Public Sub New()
        Me.DoubleBuffered = True
        Me.BackColor = Color.Black
        Me.ClientSize = New Size(640, 300)
        Me.Name = "Form1"
        Me.Text = "Wave"
    End Sub

    ''' <summary>
    ''' With Resize the points are resized to EditWidth + 1, keeping those they have; then the
    ''' window is repainted.
    ''' </summary>
    Public Sub RedrawForm(ByVal Resize As Boolean)
        If Resize Then ReDim Preserve Pts(EditWidth)
        Me.Text = "Wave - " & Format(UBound(Pts) + 1, "#,##0") & " points, " & Format(SampleRate, "#,##0.######") & " Sa/s"
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Writes NewPts over the wave from point 0, lengthening it where they run past its end.
    ''' </summary>
    Public Sub PasteWaveOver(ByVal NewPts() As Double, ByVal Redraw As Boolean)
        If UBound(NewPts) > EditWidth Then EditWidth = UBound(NewPts)
        ReDim Preserve Pts(EditWidth)
        Array.Copy(NewPts, Pts, NewPts.Length)
        If Redraw Then RedrawForm(False)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim w As Integer = ClientSize.Width - 1
        Dim h As Integer = ClientSize.Height - 1
        If w < 1 Or h < 1 Then Exit Sub
        ' One vertex a pixel column; +DefaultVpp is drawn at the top and -DefaultVpp at the bottom.
        Dim Line(w) As PointF
        For x As Integer = 0 To w
            Dim y As Double = Pts(CLng(x * CDbl(UBound(Pts)) / w))
            Line(x) = New PointF(x, CSng(h / 2 - y * h / (2 * DefaultVpp)))
        Next
        e.Graphics.DrawLines(Pens.Lime, Line)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub
End Class
