''' <summary>
''' Exponential f = y0 + A*exp(x/t), with c(1..3) holding y0, A and t. The arrays are used from
''' index 1.
''' </summary>
Friend Class clsExp
    Implements iModel
    'Implements Exponential Model
    Private Const ErrModID As String = "clsExp: "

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
            ID = "y0+A*exp(x/t)"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)
        For i = 1 To N
            f(i) = c(1) + c(2) * Math.Exp(x(i) / c(3))
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer
        Dim ex As Double

        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)
        If Deriv_approx Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If
        For i = 1 To N
            ex = Math.Exp(x(i) / c(3))
            df(i, 1) = 1
            df(i, 2) = ex
            df(i, 3) = -c(2) * ex * x(i) / (c(3) ^ 2)
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        ' Row order matches c(1..3), with R2 last.
        dt.Rows.Clear()

        dt.Rows.Add("y0")
        dt.Rows.Add("A")
        dt.Rows.Add("t", 1)
        ' R2, which is last arg
        dt.Rows.Add("R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        ' A zero time constant would divide by zero in Funct and dFunct.
        If args(3) = 0 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: t can not be 0")
        End If
        ' There must be at least as many data points as parameters.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        Return True
    End Function
End Class
