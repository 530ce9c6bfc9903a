''' <summary>
''' One Gaussian on an offset, f = y0 + A*exp(-0.5*((x - xc)/w)^2), with c(1..4) holding y0, A, xc
''' and w. The arrays are used from index 1.
''' </summary>
Friend Class clsGauss
    Implements iModel
    'Implements Gauss Model
    Private Const ErrModID As String = "clsGauss: "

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
            ID = "Gauss"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)
        For i = 1 To N
            f(i) = c(1) + c(2) * Math.Exp(-0.5 * (((x(i) - c(3)) / c(4)) ^ 2))
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, N, nc As Integer
        Dim amp As Double

        nc = UBound(c)
        N = UBound(x)
        ReDim df(N, nc)

        If Deriv_approx = True Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If

        For i = 1 To N
            amp = Math.Exp(-0.5 * (((x(i) - c(3)) / c(4)) ^ 2))
            df(i, 1) = 1
            df(i, 2) = amp
            df(i, 3) = amp * c(2) * (x(i) - c(3)) / (c(4) ^ 2)
            df(i, 4) = amp * c(2) * (x(i) - c(3)) ^ 2 / (c(4) ^ 3)
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        ' Row order must match the parameter index, so row k names c(k).
        dt.Rows.Clear()

        dt.Rows.Add("y0")
        dt.Rows.Add("A")
        dt.Rows.Add("xc")
        dt.Rows.Add("w", 1)

        ' R2, which is last arg
        dt.Rows.Add("_R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        If UBound(args) < 4 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: Too few arguments")
        End If
        If args(4) = 0 Then
            Throw New Exception(ErrModID & _
                    "ValidateParams: w can not be 0")
        End If
        ' There must be at least as many data points as parameters.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        validateParams = True
    End Function
End Class
