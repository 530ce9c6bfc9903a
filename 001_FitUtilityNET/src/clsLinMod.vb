''' <summary>
''' Fits the straight line y = c(1)·x + c(2), supplying model values and partial derivatives to the
''' fitting routine. The derivatives can instead come from the shared approximation routine. Points
''' are read from index 1.
''' </summary>
Friend Class clsLinMod
    Implements iModel
    'Implements Linear Fit Model (y = ax + b format)

    Private Const ErrModID As String = "clsLinMod: "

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
            ID = "ax+b"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i, N As Integer
        N = UBound(x)
        ReDim f(N)
        For i = 1 To N
            ' With c(1)=2, c(2)=3 and x=4 this gives 11.
            f(i) = c(1) * x(i) + c(2)
        Next i
    End Sub
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim i, n2, n1 As Integer

        n2 = UBound(c)
        n1 = UBound(x)
        ' df is sized before either branch, so the approximation routine receives an array with
        ' one row per point and one column per parameter index.
        ReDim df(n1, n2)
        If Deriv_approx Then
            Lebenber_Marquart.DFunctApprox(df, c, x)
            Exit Sub
        End If
        ' Exact partials do not depend on c, so each row is just (x, 1).
        For i = 1 To n1
            df(i, 1) = x(i)
            df(i, 2) = 1
        Next i
    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        dt.Rows.Clear()

        ' A and b
        dt.Rows.Add("a")
        ' Row order matches c(1), then c(2), then R2.
        dt.Rows.Add("b")
        ' R2, which is last arg
        dt.Rows.Add("R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams

        ' Fewer points than parameters raises an exception rather than returning False.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        Return True
    End Function
End Class
