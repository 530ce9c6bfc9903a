''' <summary>
''' Fits y = c(1)/x^c(2) + c(3). Funct gives model values and dFunct gives partial derivatives,
''' either in closed form or, when Deriv_approx is True, from the shared approximation routine.
''' Points and parameters are read from index 1.
''' </summary>
Friend Class clsInverse
    Implements iModel
    'Implements Inverse Fit Model
    Private Const ErrModID As String = "clsInverse: "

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
            ID = "A/(x^B)+C"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)

        For i = 1 To N
            ' Exponentiation binds before division, so this is c(1)/(x^c(2)). With c = (2, 2, 1)
            ' and x = 2 it gives 2/4 + 1 = 1.5.
            f(i) = c(1) / x(i) ^ c(2) + c(3)
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer

        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)
        If Deriv_approx = True Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
        Else
            For i = 1 To N
                df(i, 1) = x(i) ^ (-c(2))
                ' Math.Log needs x(i) > 0. In this column, zero gives negative infinity and
                ' negative values give NaN.
                df(i, 2) = -c(1) * (x(i) ^ (-c(2))) * Math.Log(x(i))
                ' The offset c(3) always has a partial derivative of 1.
                df(i, 3) = 1.0#
            Next i
        End If
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        dt.Rows.Clear()

        ' A,B,and c
        dt.Rows.Add("A")
        dt.Rows.Add("B")
        dt.Rows.Add("C")
        ' R2, which is last arg
        dt.Rows.Add("R2_")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        ' Only the count is checked. No parameter value is rejected.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        Return True
    End Function
End Class
