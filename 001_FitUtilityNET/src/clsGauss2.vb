''' <summary>
''' Models data as the sum of two Gaussian peaks, each with its own baseline, height, centre and
''' width at parameter indices 1–4 and 5–8. A fitting routine calls Funct for model values and
''' dFunct for partial derivatives. Points and parameters are read from index 1, so element 0 of
''' each array is never used. validateParams rejects a zero width because both Funct and dFunct
''' divide by the widths c(4) and c(8).
''' </summary>
Friend Class clsGauss2
    Implements iModel
    'Implements Double Gauss Model
    Private Const ErrModID As String = "clsGauss2: "


    Private _Deriv_Approx As Boolean

    Public Property Deriv_approx() As Boolean Implements iModel.Deriv_approx
        ' TRUE means that approximate values will be used for the partial derivatives.
        ' False means that algebraic values will be used.
        Get
            Deriv_approx = _Deriv_Approx
        End Get
        Set(ByVal Value As Boolean)
            _Deriv_Approx = Value
        End Set
    End Property

    Public ReadOnly Property ID() As String Implements iModel.ID
        Get
            ID = "2 Gauss"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        Dim amp As Double
        N = UBound(x)
        ReDim f(N)
        For i = 1 To N
            ' This is the exponent of the first peak. With c(3)=0, c(4)=1 and x=1 it is -0.5, so
            ' the peak term is |c(2)|·0.61.
            amp = -0.5 * (((x(i) - c(3)) / c(4)) ^ 2)
            ' Baseline and height enter through Math.Abs, so a negative fitted value behaves like
            ' its positive counterpart.
            f(i) = Math.Abs(c(1)) + Math.Abs(c(2)) * Math.Exp(amp)
            amp = -0.5 * (((x(i) - c(7)) / c(8)) ^ 2)
            f(i) = f(i) + Math.Abs(c(5)) + Math.Abs(c(6)) * Math.Exp(amp)
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer
        Dim amp As Double

        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)

        ' When approximation is on, the freshly sized df goes to the shared approximation routine
        ' instead of the closed-form partials below.
        If Deriv_approx = True Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If

        For i = 1 To N
            'partials for function 3
            amp = x(i) - c(3)
            amp = Math.Exp(-0.5 * ((amp / c(4)) ^ 2))
            ' The derivative of |c(1)| is its sign, which is 0 when c(1) is exactly 0.
            df(i, 1) = Math.Sign(c(1))
            df(i, 2) = Math.Sign(c(2)) * amp
            ' This equals amp·|c(2)|·(x−c(3))/c(4)^2, since the 0.5 and the factor 2 cancel. At x
            ' = c(3) it is 0.
            df(i, 3) = (0.5 * amp * Math.Abs(c(2)) * (2 * x(i) - 2 * c(3))) / (c(4) ^ 2)
            df(i, 4) = (amp * Math.Abs(c(2)) * (x(i) - c(3)) ^ 2) / (c(4) ^ 3)
            ' partials for function 7
            amp = x(i) - c(7)
            amp = Math.Exp(-0.5 * ((amp / c(8)) ^ 2))
            df(i, 5) = Math.Sign(c(5))
            df(i, 6) = Math.Sign(c(6)) * amp
            df(i, 7) = (0.5 * amp * Math.Abs(c(6)) * (2 * x(i) - 2 * c(7))) / (c(8) ^ 2)
            df(i, 8) = (amp * Math.Abs(c(6)) * (x(i) - c(7)) ^ 2) / (c(8) ^ 3)
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        dt.Rows.Clear()

        ' Gaussian 1 first three
        dt.Rows.Add("y1")
        dt.Rows.Add("A1")
        dt.Rows.Add("x1")
        ' Only the width rows get 1 in the table's second column. Rows follow parameter order 1 to
        ' 8, with the R2 row after them.
        dt.Rows.Add("w1", 1)

        ' Gaussian 2 first three
        dt.Rows.Add("y2")
        dt.Rows.Add("A2")
        dt.Rows.Add("x2")
        dt.Rows.Add("w2", 1)

        ' R2, which is last arg
        dt.Rows.Add("_R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        ' Indices 1 to 8 must exist. Extra elements, such as a trailing R2 slot, pass this check.
        If UBound(args) < 8 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: Too few arguments")
        End If
        If args(4) = 0 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: w1 can not be 0")
        End If
        If args(8) = 0 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: w2 can not be 0")
        End If
        ' ydat must have an upper bound at least as high as args.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        validateParams = True
    End Function
End Class
