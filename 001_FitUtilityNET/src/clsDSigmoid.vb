''' <summary>
''' Two sigmoid steps, f = y0 + A1/(1 + exp((xc1 - x)/w1)) + A2/(1 + exp((xc2 - x)/w2)), with
''' c(1..7) holding y0, A1, xc1, w1, A2, xc2 and w2. The arrays are used from index 1.
''' </summary>
Friend Class clsDSigmoid
    Implements iModel
    'Implements Double Sigmoid Model
    Private Const ErrModID As String = "clsDSigmoid: "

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
            ID = "2 Sigmoid"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)
        For i = 1 To N
            f(i) = c(1) + c(2) / (1 + Math.Exp((c(3) - x(i)) / c(4))) + c(5) / (1 + Math.Exp((c(6) - x(i)) / c(7)))
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer
        Dim s1, s2 As Double

        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)

        If Deriv_approx = True Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If

        For i = 1 To N
            ' s is the step's value 1/(1 + e); its slope s*(1 - s) gives the partials for the
            ' centre (-1/w) and the width (-(x - xc)/w^2).
            s1 = 1 / (1 + Math.Exp((c(3) - x(i)) / c(4)))
            s2 = 1 / (1 + Math.Exp((c(6) - x(i)) / c(7)))
            df(i, 1) = 1
            df(i, 2) = s1
            df(i, 3) = -c(2) * s1 * (1 - s1) / c(4)
            df(i, 4) = -c(2) * s1 * (1 - s1) * (x(i) - c(3)) / (c(4) ^ 2)
            df(i, 5) = s2
            df(i, 6) = -c(5) * s2 * (1 - s2) / c(7)
            df(i, 7) = -c(5) * s2 * (1 - s2) * (x(i) - c(6)) / (c(7) ^ 2)
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        ' Row order must match the parameter index, so row k names c(k).
        dt.Rows.Clear()

        dt.Rows.Add("y0")
        ' sigmoid 1
        dt.Rows.Add("A1")
        dt.Rows.Add("xc1")
        dt.Rows.Add("w1", 1)
        ' sigmoid 2
        dt.Rows.Add("A2")
        dt.Rows.Add("xc2")
        dt.Rows.Add("w2", 1)

        ' R2, which is last arg
        dt.Rows.Add("_R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        If UBound(args) < 7 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: Too few arguments")
        End If
        ' Zero widths would divide by zero in Funct and dFunct.
        If args(4) = 0 Or args(7) = 0 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: w1 and w2 can not be 0")
        End If
        ' There must be at least as many data points as parameters.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        validateParams = True
    End Function
End Class
