Public Class clsSplineMod
    Implements iModel
    ' Builds a custom cubic spline model based on user choice of spline points.
    ' This Model should be used with the Spline Model Optimizer, which 
    ' sets the optimum Ordinate values as the arguments.


    Private Const ErrModID As String = "clsSplineMod: "
    Private _Deriv_Approx As Boolean 'Whether to  approximate partial derivatives (ignored)

    Dim Yt() As Double
    Dim Xin(), Yin() As Double

    Public Property Deriv_approx() As Boolean Implements iModel.Deriv_approx
        ' For Spline the partial derivatives are always approximated.
        Get
            Deriv_approx = _Deriv_Approx
        End Get
        Set(ByVal Value As Boolean)
            _Deriv_Approx = Value
        End Set
    End Property

    Public ReadOnly Property ID() As String Implements iModel.ID
        Get
            ID = "Spline"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef X() As Double) Implements iModel.Funct

        '-----------------------------------------------------------------
        ' Purpose: Generates a cubic spline y-values given a set of x-values
        '          x1-x6 and y-values y1-y6; does not extrapolate.
        '
        ' Input: c() is a 1-D array of 12 parameters x1..y6 (x1 y1 ... x6 y6)
        '        which contains the points that determine the spline.
        '-----------------------------------------------------------------

        ' CRC Standard Mathematical Tables, 22nd Edition, p. 546-547

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer

        Dim a, b, differ As Double
        Dim Npoints As Integer

        Npoints = UBound(X)
        ReDim f(Npoints)

        'Donate x and y values to globals YT and XIN()...
        'And compute the Yt array
        CalcSpline(c)

        'Fill in the model array f
        For i = 1 To UBound(X)
            'x is in the spline range...
            j = 1
            k = UBound(Xin)
            Do
                m = k - j
                If Xin(m) > X(i) Then
                    k = m
                Else
                    j = m
                End If
                m = k - j
            Loop While m > 1

            ' a and b are linear weights that sum to 1; midway between the knots both are 0.5. The
            ' two bracketing knots must differ in x, or this divides by zero.
            differ = Xin((k)) - Xin((j))
            a = (Xin((k)) - X(i)) / differ
            b = (X(i) - Xin((j))) / differ
            ' The cubic term vanishes at each knot, where a or b is 0 or 1, so the curve passes
            ' through Yin(j) and Yin(k).
            f((i)) = (a * Yin((j)) + b * Yin((k)) + ((a ^ 3 - a) * Yt((j)) + (b ^ 3 - b) * Yt((k))) * differ ^ 2 / 6)

        Next i

    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef X() As Double) Implements iModel.dFunct

        Dim Npars, Npts As Integer

        Npars = UBound(c)
        Npts = UBound(X)

        ReDim df(Npts, Npars)
        ' The partials are always numeric, whatever Deriv_approx holds.
        Lebenber_Marquart.DFunctApprox(df, c, X)
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        dt.Rows.Clear()

        ' Column 1 is name of variable
        ' X1, Y1, X2,..., Y6.
        dt.Rows.Add("X1")
        dt.Rows.Add("Y1")
        dt.Rows.Add("X2")
        dt.Rows.Add("Y2")
        dt.Rows.Add("X3")
        dt.Rows.Add("Y3")
        dt.Rows.Add("X4")
        dt.Rows.Add("Y4")
        dt.Rows.Add("X5")
        dt.Rows.Add("Y5")
        dt.Rows.Add("X6")
        dt.Rows.Add("Y6")
        ' R2, which is last arg
        dt.Rows.Add("R2")

    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        validateParams = True
        ' This always returns TRUE. Errors are returned from the 
        ' Built-in Spline optimization algorithim and console window.
    End Function


    Public Function CalcSpline(ByRef XYAr() As Double) As Short
        '-----------------------------------------------------------------
        ' Purpose: Computes the second derivatives (Yt values) of a cubic
        '          spline through the points x1-x6 / y1-y6.
        '
        ' Input: XYAr() is a 1-D array of 12 parameters x1..y6 (x1 y1 ... x6 y6)
        '        which contains the points that determine the spline.
        '-----------------------------------------------------------------

        ' CRC Standard Mathematical Tables, 22nd Edition, p. 546-547

        Dim i, k As Integer
        Dim a, b As Double
        Dim N As Integer

        ' Calculate the gradient (Yt values) of the spline function...
        '   At each point p.
        '

        ' Assign values to global ordinate and abscissae arrays
        N = UBound(XYAr) \ 2
        ReDim Xin(N)
        ReDim Yin(N)
        For i = 1 To N
            ' Odd indexes hold abscissae and even indexes hold ordinates, so XYAr(1)=x1,
            ' XYAr(2)=y1 and XYAr(11)=x6.
            Xin(i) = XYAr((1 + 2 * (i - 1)))
            Yin(i) = XYAr(1 + 2 * (i - 1) + 1)
        Next i

        ' Step 1
        ' ------
        Dim U() As Double
        Dim c, d As Double
        ReDim Yt(N)
        ReDim U(N)
        ' Zero second derivative at the first point is the natural end condition.
        Yt(1) = 0
        U(1) = 0

        ' Step 2
        ' ------
        For i = 2 To N - 1
            ' Forward sweep of the tridiagonal system for the second derivatives, with U carrying
            ' the right-hand side. Adjacent x values must differ, or these divisions fail.
            a = (Xin(i) - Xin(i - 1)) / (Xin(i + 1) - Xin(i - 1))
            b = a * Yt(i - 1) + 2
            Yt(i) = (a - 1) / b
            U(i) = (Yin(i + 1) - Yin(i)) / (Xin(i + 1) - Xin(i)) - (Yin(i) - Yin(i - 1)) / (Xin(i) - Xin(i - 1))
            U(i) = ((6 * U(i)) / (Xin(i + 1) - Xin(i - 1)) - a * U(i - 1)) / b
        Next i

        ' Step 3:  d = 0
        c = 0
        d = 0
        Yt(N) = (d - c * U(N - 1)) / (c * Yt(N - 1) + 1)
        ' Back substitution. The pass at k = 0 writes only the unused slot 0, and Yt(1) stays 0
        ' because U(1) is 0.
        For k = N - 1 To 0 Step -1
            Yt(k) = Yt(k) * Yt(k + 1) + U(k)
        Next k
        ' This always returns 0.
        CalcSpline = 0
    End Function

End Class
