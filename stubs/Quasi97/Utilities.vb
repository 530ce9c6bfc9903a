' Stand-in for the host program (Quasi97), written from its callers: the small helpers the code
' uses (timing, least squares, an EEPROM field image) and the host's enums.
Imports System.Threading

''' <summary>Stopwatch in ms; it starts when made, Reset restarts it.</summary>
Public Class CStopWatchMM
    Private ReadOnly sw As Stopwatch = Stopwatch.StartNew()

    Public Sub Start()
        sw.Start()
    End Sub

    Public Sub Reset()
        sw.Restart()
    End Sub

    Public ReadOnly Property ElapsedTime As Double
        Get
            Return sw.Elapsed.TotalMilliseconds
        End Get
    End Property

    Public ReadOnly Property ElapsedTimems As Double
        Get
            Return sw.Elapsed.TotalMilliseconds
        End Get
    End Property

    Public ReadOnly Property ElapsedMilliseconds As Long
        Get
            Return sw.ElapsedMilliseconds
        End Get
    End Property

    ''' <summary>Waits ms milliseconds from now.</summary>
    Public Sub Wait(ByVal ms As Single)
        WaitFor(ms, False)
    End Sub

    ''' <summary>Waits ms milliseconds from now, letting the windows handle their events.</summary>
    Public Sub WaitDoEvents(ByVal ms As Single)
        WaitFor(ms, True)
    End Sub

    Private Shared Sub WaitFor(ByVal ms As Single, ByVal doEvents As Boolean)
        Dim t As Stopwatch = Stopwatch.StartNew()
        Do While t.Elapsed.TotalMilliseconds < ms
            If doEvents Then System.Windows.Forms.Application.DoEvents()
            If ms - t.Elapsed.TotalMilliseconds > 2 Then Thread.Sleep(1) Else Thread.SpinWait(20)
        Loop
    End Sub
End Class

Public Module regress
    ''' <summary>
    ''' Least-squares line y = a + b·x through points 0..n of x and y; r is the correlation
    ''' coefficient (r² is the goodness of the fit).
    ''' </summary>
    Public Sub RegressionLin(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByRef a As Double, ByRef b As Double, ByRef r As Double)
        Dim sx, sy, sxx, syy, sxy As Double
        Dim cnt As Integer = n + 1
        For i As Integer = 0 To n
            sx += x(i) : sy += y(i)
            sxx += x(i) * x(i) : syy += y(i) * y(i) : sxy += x(i) * y(i)
        Next
        Dim vx As Double = cnt * sxx - sx * sx, vy As Double = cnt * syy - sy * sy, cxy As Double = cnt * sxy - sx * sy
        b = cxy / vx
        a = (sy - b * sx) / cnt
        r = cxy / Math.Sqrt(vx * vy)
    End Sub
End Module

''' <summary>Field image of one of the host's EEPROMs (8-character fields by index).</summary>
Public Class clsEEImage
    Private ReadOnly fields As New Dictionary(Of Integer, String)

    Public Function EEGetField(ByVal idx As Integer) As String
        Dim v As String = Nothing
        Return If(fields.TryGetValue(idx, v), v, "0")
    End Function

    Public Sub EESetField(ByVal idx As Integer, ByVal value As String)
        fields(idx) = value
    End Sub

    ''' <summary>Writes the image to the EEPROM; the stand-in keeps it.</summary>
    Public Sub EESend()
    End Sub
End Class

''' <summary>Test modes the host sets on hardware.</summary>
Public Enum TestMode_e As Short
    ''' <summary>A head connected for measurement: the pulser drives its static DAC (mode 1).</summary>
    FOR_HEAD_ON_DISK = 1
End Enum
