''' <summary>
''' Fits a sine wave riding on a straight line, y = c(1)·sin(c(2)·x + c(3)) + c(4)·x + c(5). Funct
''' gives model values and dFunct gives the five partials, either closed-form or, when Deriv_approx
''' is True, from the shared approximation routine. Points and parameters are read from index 1, and
''' element 0 is unused.
''' </summary>
Public Class clsSinSloped
    Implements iModel
    'Implements Sinusoidal plus a slope

    Private Const ErrModID As String = "clsSinSloped: "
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
            ID = "a*sin(bx+c)+dx+f"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        Dim i As Integer
        Dim N As Integer
        N = UBound(x)
        ReDim f(N)

        For i = 1 To N
            ' With c = (2, 1, 0, 0.5, 1) and x = 0 this gives 0 + 0 + 1 = 1.
            f(i) = c(1) * Math.Sin(c(2) * x(i) + c(3)) + c(4) * x(i) + c(5)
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
        For i = 1 To N
            df(i, 1) = Math.Sin(c(2) * x(i) + c(3))
            ' By the chain rule, the phase argument's derivative with respect to c(2) is x, so
            ' this column is zero wherever x is 0.
            df(i, 2) = c(1) * Math.Cos(c(2) * x(i) + c(3)) * x(i)
            ' With c(1)=2 and a phase argument of 0, the partial for c(3) is 2.
            df(i, 3) = c(1) * Math.Cos(c(2) * x(i) + c(3))
            df(i, 4) = x(i)
            df(i, 5) = 1
        Next i

    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        dt.Rows.Clear()

        ' A, B, C, D, F
        dt.Rows.Add("A")
        dt.Rows.Add("B")
        dt.Rows.Add("C")
        dt.Rows.Add("D")
        ' Rows follow parameter order 1 to 5, and the R2 row comes last.
        dt.Rows.Add("F")

        ' R2, which is last arg
        dt.Rows.Add("R2_")

    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams

        ' Parameter values are not checked. A zero frequency c(2) simply makes the sine term
        ' constant.
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
                "ValidateParams: Number of arguments is greater than number of data points")
        End If
        Return True
    End Function
End Class
