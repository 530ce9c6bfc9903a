Friend Class clsQuadFunc
    Implements iModel
    'Implements the quadratic fit (y = ax^2 + bx + c format)

    Private Const ErrModID As String = "clsQuadFunc: "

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
            ID = "Poly1"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)
        ' Example: c = 1, -2, 5 at x = 3 gives 9 - 6 + 5 = 8.
        For i = 1 To N
            f(i) = c(1) * x(i) * x(i) + c(2) * x(i) + c(3)
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer
        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)
        If Deriv_approx Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If
        ' The model is linear in a, b and c, so each row is x^2, x, 1 regardless of c(). At x = 3
        ' the row is 9, 3, 1.
        For i = 1 To N
            df(i, 1) = x(i) * x(i)
            df(i, 2) = x(i)
            df(i, 3) = 1
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        ' Row order matches c(1..3), with R2 last.
        dt.Rows.Clear()

        ' A and B and C
        dt.Rows.Add("a")
        dt.Rows.Add("b")
        dt.Rows.Add("c")
        ' R2, which is last arg
        dt.Rows.Add("R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams

        ' There must be at least as many data points as parameters, or the fit is underdetermined.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        Return True
    End Function
End Class
