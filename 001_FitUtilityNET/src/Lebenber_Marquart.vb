''' <summary>
''' Fits a model's parameters to one-based x/y data by Levenberg–Marquardt least squares, using the
''' model held in gCurrentModel. Each pass builds damped normal equations in CalculateMcoef, solves
''' them with SolveLS, and keeps the step only if chi2, the unweighted sum of squared residuals,
''' does not rise. Index 0 of every array is unused.
''' </summary>
Module Lebenber_Marquart

''' <summary>
''' Stops after Itmax passes, when |Det| ≤ eps, or after Itmax \ 4 accepted steps that each changed
''' chi2 by under 0.1% relatively; with Itmax 100 that is 25 such steps. c is updated in place, and
''' ch2 returns chi2 of the final c.
''' </summary>
Public Sub LMNoLinearFit(ByRef x() As Double, ByRef y() As Double, ByRef c() As Double, ByRef ch2 As Double, ByRef Niter As Integer, Optional ByRef Itmax As Integer = 10000)
    Dim O1 As Double
    Dim lambda As Double
    Dim Inc As Double
    Dim Lambdac As Double
    Dim Ident As Integer
    Dim iphase As Integer
    Dim j As Integer
    Dim Mcoef(,) As Double = Nothing
    Dim Delta() As Double
    Dim Det As Double
    Dim difChi2 As Double
    Dim locc() As Double
    Dim eps As Double

    ReDim Delta(UBound(c))
    ReDim locc(UBound(c))

    lambda = 0.001 'Levemberg Marquardt factor
    iphase = 0   'initialization phase
    Niter = 0    'initialize the iteration counter to zero
    Lambdac = 10.0#
    eps = 2 * 10 ^ -16
    Ident = Itmax \ 4

    O1 = chi2(x, y, c)
    While (iphase < Ident And Niter < Itmax)
        CalculateMcoef(x, y, c, Mcoef, lambda) 'Calculate the modified Marquardt's matrix
        Solve_Linear_Sistems.SolveLS(Mcoef, Delta, Det)
        If (Math.Abs(Det) <= eps) Then Exit While
        For j = 1 To UBound(c)
            locc(j) = c(j) + Delta(j)
        Next j
        ch2 = chi2(x, y, locc)
        difChi2 = ch2 - O1
        ' Relative change: O1 = 10 and ch2 = 9.995 give −0.005/9.995 ≈ −0.0005, which counts
        ' toward convergence.
        If ch2 > eps Then difChi2 = difChi2 / ch2
        ' A step is rejected if chi2 grows; otherwise it is accepted.
        If ch2 > O1 Then
            lambda = lambda * Lambdac 'increase lambda
        Else 'chi2 was reduced
            If Math.Abs(difChi2) < 0.001 Then iphase = iphase + 1
            lambda = lambda / Lambdac
            For j = 1 To UBound(c)
                c(j) = locc(j)
            Next j
            O1 = ch2
        End If
        ' Every fourth pass, if lambda is back at its value from the previous check, the factor
        ' drops to 2 so lambda moves in finer steps; otherwise it returns to 10.
        If (Niter Mod 4 = 0) Then
            If Inc = lambda Then
                Lambdac = 2.0#
            Else
                Lambdac = 10
            End If
            Inc = lambda
        End If

        If gPlotEachStep = True Then
            gPlotCurModel(y, c, x)
        End If
        Niter = Niter + 1
    End While

    ch2 = chi2(x, y, c)
End Sub

Private Function chi2(ByRef x() As Double, ByRef y() As Double, ByRef c() As Double) As Double
    Dim f() As Double = Nothing
    Dim i As Integer
    gCurrentModel.Funct(f, c, x)

    chi2 = 0.0#
    For i = 1 To UBound(x)
        chi2 = chi2 + (y(i) - f(i)) ^ 2
    Next i
End Function

''' <summary>
''' Builds the n×(n+1) augmented system: columns 1..n hold JᵀJ, and column n+1 holds Jᵀ(y − f), with
''' J read as dy(point, parameter). The ReDim zeroes the matrix on every call, and the accumulating
''' sums depend on that.
''' </summary>
Public Sub CalculateMcoef(ByRef x() As Double, ByRef y() As Double, ByRef c() As Double, ByRef Mcoef(,) As Double, ByRef delta As Double)
    Dim dy(,) As Double = Nothing
    Dim yf() As Double = Nothing
    Dim i As Integer
    Dim k As Integer
    Dim j As Integer
    Dim dbgstr As String


    ReDim Mcoef(UBound(c), UBound(c) + 1)
    gCurrentModel.Funct(yf, c, x)
    gCurrentModel.dFunct(dy, c, x)

    ' Writes one CSV line per parameter: its index, then its derivative at every point.
    If gDebugLogFile Then
        For i = 1 To UBound(dy, 2)
            dbgstr = CStr(i)
            For j = 1 To UBound(dy, 1)
                dbgstr = dbgstr & "," & dy(j, i)
            Next
            PrintLine(gDebugLogFile, dbgstr)
        Next
        PrintLine(gDebugLogFile, "")
    End If
    For i = 1 To UBound(x)
        For k = 1 To UBound(c)
            Mcoef(k, UBound(c) + 1) = (y(i) - yf(i)) * dy(i, k) + Mcoef(k, UBound(c) + 1)
            For j = k To UBound(c)
                Mcoef(k, j) = dy(i, k) * dy(i, j) + Mcoef(k, j)
            Next j
        Next k
    Next i

    'simmetrization of matrix Mcoef.
    For k = 2 To UBound(c)
        For j = 1 To k - 1
            Mcoef(k, j) = Mcoef(j, k)
        Next j
    Next k

    For i = 1 To UBound(c)
        ' With delta = 0.001, a diagonal of 4.0 becomes 4.004, and a larger delta gives a shorter
        ' step.
        Mcoef(i, i) = Mcoef(i, i) * (1 + delta)
    Next i
End Sub

''' <summary>
''' Central difference: parameter k moves by ±0.00005 and the difference is divided by 0.0001. For f
''' = c1·x at x = 2 this gives 0.0002/0.0001 = 2.
''' </summary>
Public Sub DFunctApprox(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double)
    Dim fm() As Double = Nothing
    Dim fp() As Double = Nothing
    Dim lc() As Double
    Dim delta As Double = 0.0001
    Dim k As Integer
    Dim i As Integer
    Dim n As Integer
    Dim m As Integer

    n = UBound(c)

    ReDim lc(n)
    For k = 1 To n
        For i = 1 To n
            If i = k Then
                lc(i) = c(i) + delta / 2
            Else
                lc(i) = c(i)
            End If
        Next i
        gCurrentModel.Funct(fp, lc, x)
        For i = 1 To n
            If i = k Then
                lc(i) = c(i) - delta / 2
            Else
                lc(i) = c(i)
            End If
        Next i
        gCurrentModel.Funct(fm, lc, x)

        m = UBound(fp)
        If k = 1 Then
            ' df is sized once, from the point count that the first model call returns.
            ReDim df(m, n)
        End If
        For i = 1 To m
            df(i, k) = (fp(i) - fm(i)) / delta
        Next i
    Next k
End Sub

End Module 'Lebenber_Marquart
