''' <summary>
''' Sigmoid f = H0 * (1 - Sigma) with c(1)=H0 and c(2)=a. Its partials are always computed
''' numerically.
''' </summary>
Public Class ClsSharrock
    'Implements a Sharrock model
    ' (a sigmoidal curve).

    Implements iModel

    Private Const ErrModID As String = "clsSharrock: "
    Private _Deriv_Approx As Boolean 'Whether to approximate partial derivatives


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
            ID = "Sharrock"
        End Get
    End Property
    Public Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.Funct
        'Sharrock Model

        Dim i, N As Integer
        Dim Ae As Double
        Dim Be As Single
        Dim int1, int2, Sigma As Double
        N = UBound(x)
        ReDim f(N)

        Ae = 1000000000.0#
        Be = 0.5

        For i = 1 To N

            int1 = (Ae * c(1)) / (2 * c(2) * x(i))
            ' A non-positive log argument is replaced by 1, so Log gives 0, Sigma is 0 and f
            ' equals c(1).
            If int1 <= 0 Then int1 = 1
            ' Dividing by Log(e), which is 1, leaves the natural logarithm.
            int2 = Math.Log(int1) / Math.Log(Math.Exp(1))
            ' This equals (int2 / c(2))^0.5 and is real only while int2 / c(2) is not negative.
            ' Example: int2 = 4 and c(2) = 1 give Sigma = 2 and f = -c(1).
            Sigma = (1 / (c(2)) * int2) ^ Be
            f(i) = c(1) * (1 - Sigma)

        Next i

    End Sub
    ''' <summary>
    ''' Deriv_approx is ignored here.
    ''' </summary>
    Public Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double) Implements iModel.dFunct
        Dim nx, nc As Integer

        nc = UBound(c)
        nx = UBound(x)

        ReDim df(nx, nc)
        ' always use approximate partial derivatives
        Lebenber_Marquart.DFunctApprox(df, c, x)

    End Sub
    Public Sub FillVariableNames(ByRef dt As DataTable) Implements iModel.FillVariableNames
        ' Row order matches c(1)=H0 and c(2)=a.
        dt.Rows.Clear()
        ' used in the array for Sharrock-taylor sigmoid
        ' names are H0 and a

        'first fill H0
        dt.Rows.Add("H0")
        'second fill a
        dt.Rows.Add("a")
        'R2 is last
        dt.Rows.Add("R2")
    End Sub
    Public Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean Implements iModel.validateParams
        If UBound(ydat) < UBound(args) Then
            Throw New Exception(ErrModID & _
            "ValidateParams " & vbCr & "Number of arguments is greater than number of data points")
        End If
        validateParams = True
    End Function
End Class
