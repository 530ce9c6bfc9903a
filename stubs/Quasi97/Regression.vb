' Stand-in for the host program (Quasi97), written from its callers (the add-ins' tests): the
' least-squares fits of module regress beside RegressionLin, and the stopwatch's pause/restart.

Partial Public Module regress
    ''' <summary>Least-squares line y = a + b·x through points 0..n; r is the correlation coefficient.</summary>
    Public Sub RegressionLin2(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByRef a As Double, ByRef b As Double, ByRef r As Double)
        RegressionLin(x, y, n, a, b, r)
    End Sub

    ''' <summary>Least-squares y = A + B·ln(x) through points 0..n; r is the correlation coefficient.</summary>
    Public Sub RegressionLog(ByVal x() As Object, ByVal y() As Double, ByVal n As Integer, ByRef B As Double, ByRef A As Double, ByRef r As Double)
        Dim lx(n) As Double
        For i As Integer = 0 To n
            lx(i) = Math.Log(CDbl(x(i)))
        Next
        RegressionLin(lx, y, n, A, B, r)
    End Sub

    ''' <summary>
    ''' Least-squares parabola y = a2·x² + a1·x + a0 through the first n points; r is the
    ''' correlation coefficient of fit and data, r2 its square (the goodness of the fit).
    ''' </summary>
    Public Sub RegressionQ(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByRef a2 As Double, ByRef a1 As Double, ByRef a0 As Double, ByRef r As Double, ByRef r2 As Double)
        ' Normal equations of the three coefficients, solved by Cramer's rule.
        Dim s(4) As Double, t(2) As Double
        For i As Integer = 0 To n - 1
            For k As Integer = 0 To 4
                s(k) += x(i) ^ k
            Next
            For k As Integer = 0 To 2
                t(k) += y(i) * x(i) ^ k
            Next
        Next
        Dim m(,) As Double = {{s(4), s(3), s(2)}, {s(3), s(2), s(1)}, {s(2), s(1), s(0)}}
        Dim v() As Double = {t(2), t(1), t(0)}
        Dim d As Double = Det3(m)
        Dim c(2) As Double
        For k As Integer = 0 To 2
            Dim mk(,) As Double = CType(m.Clone(), Double(,))
            For row As Integer = 0 To 2
                mk(row, k) = v(row)
            Next
            c(k) = Det3(mk) / d
        Next
        a2 = c(0) : a1 = c(1) : a0 = c(2)
        Dim mean As Double = t(0) / n, ssTot As Double, ssRes As Double
        For i As Integer = 0 To n - 1
            ssTot += (y(i) - mean) ^ 2
            ssRes += (y(i) - (a2 * x(i) ^ 2 + a1 * x(i) + a0)) ^ 2
        Next
        r2 = If(ssTot > 0, 1 - ssRes / ssTot, 1)
        r = Math.Sqrt(Math.Max(r2, 0))
    End Sub

    Private Function Det3(ByVal m(,) As Double) As Double
        Return m(0, 0) * (m(1, 1) * m(2, 2) - m(1, 2) * m(2, 1)) - m(0, 1) * (m(1, 0) * m(2, 2) - m(1, 2) * m(2, 0)) + m(0, 2) * (m(1, 0) * m(2, 1) - m(1, 1) * m(2, 0))
    End Function
End Module

Partial Public Class CStopWatchMM
    ''' <summary>Starts timing again from zero.</summary>
    Public Sub Restart()
        sw.Restart()
    End Sub

    ''' <summary>Goes on timing (after StopTiming).</summary>
    Public Sub StartTiming()
        sw.Start()
    End Sub

    ''' <summary>Pauses the timing; the elapsed time stays.</summary>
    Public Sub StopTiming()
        sw.Stop()
    End Sub
End Class
