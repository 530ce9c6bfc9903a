''' <summary>
''' Solves the augmented n×(n+1) system in Mc, with n taken from UBound(sol), by Gaussian
''' elimination with scaled row pivoting (tm, Pivot) followed by back substitution (solveTS). Mc is
''' overwritten with its triangular form, and det returns the product of the final diagonal.
''' </summary>
Module Solve_Linear_Sistems

Public Sub SolveLS(ByRef Mc(,) As Double, ByRef sol() As Double, ByRef det As Double)
    Dim n As Short
    n = UBound(sol)
    Call tm(n, Mc)
    Call solveTS(Mc, sol, det)
End Sub

Public Sub tm(ByRef n As Short, ByRef Mc(,) As Double)
    Dim j, i, k As Short
    Dim m(,) As Double

    ReDim m(n, n)

    For j = 1 To n
        Call Pivot(j, n, Mc)
        For i = j + 1 To n
            ' A zero pivot skips this column, and elimination continues with the next one.
            If Mc(j, j) = 0.0# Then Exit For
            m(i, j) = Mc(i, j) / Mc(j, j)
            Mc(i, j) = 0
            ' The elimination also updates column n+1, the right-hand side.
            For k = j + 1 To n + 1
                Mc(i, k) = Mc(i, k) - m(i, j) * Mc(j, k)
            Next k
        Next i
    Next j
End Sub

Private Sub Pivot(ByRef rin As Short, ByRef n As Short, ByRef Mc(,) As Double)

    Dim c() As Double
    Dim Cmax As Double
    Dim Aux As Double
    Dim l, j As Short

    ReDim c(n)

    ' normalization
    For j = rin To n
        ' Each row's candidate pivot is scaled by that row's largest entry in columns rin..n, so
        ' rows (1, 100) and (2, 3) give 0.01 and 0.67, and the second row moves up.
        c(j) = Math.Abs(Mc(j, rin))
        For l = rin + 1 To n
            If Math.Abs(Mc(j, l)) > c(j) Then c(j) = Math.Abs(Mc(j, l))
        Next l
    Next j
    For j = rin To n
        If c(j) <> 0.0# Then c(j) = Math.Abs(Mc(j, rin)) / c(j)
    Next j
    Cmax = c(rin)
    If Cmax = 0.0# Then Exit Sub
    For j = rin + 1 To n
        If Cmax < c(j) Then
            For l = rin To n + 1
                Aux = Mc(rin, l)
                Mc(rin, l) = Mc(j, l)
                Mc(j, l) = Aux
            Next l
            Cmax = c(j)
        End If
    Next j
End Sub

Private Sub solveTS(ByRef Mc(,) As Double, ByRef sol() As Double, ByRef det As Double)
    Dim i As Short
    Dim j As Short
    Dim n As Short

    n = UBound(sol)

    det = 1.0#
    For j = 1 To n
        ' A zero diagonal entry is set to 0.001 before it enters det and the divisions below.
        If Mc(j, j) = 0.0# Then
            Mc(j, j) = 0.001!
        End If
        det = Mc(j, j) * det
    Next j

    If det = 0.0# Then Exit Sub

    For i = n To 1 Step -1
        sol(i) = Mc(i, n + 1) / Mc(i, i)
    Next i
    For i = n - 1 To 1 Step -1
        For j = i + 1 To n
            sol(i) = sol(i) - Mc(i, j) / Mc(i, i) * sol(j)
        Next j
    Next i
End Sub

End Module
