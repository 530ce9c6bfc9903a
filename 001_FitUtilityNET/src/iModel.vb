''' <summary>
''' Contract for a fit model: values f and Jacobian df(point, parameter) over one-based arrays,
''' parameter checks, and parameter names.
''' </summary>
Public Interface iModel

    ReadOnly Property ID As String
    Property Deriv_approx As Boolean
    Sub dFunct(ByRef df(,) As Double, ByRef c() As Double, ByRef x() As Double)
    Sub Funct(ByRef f() As Double, ByRef c() As Double, ByRef x() As Double)
    Function validateParams(ByRef args() As Double, ByRef ydat() As Double) As Boolean
    Sub FillVariableNames(ByRef dt As DataTable)

End Interface
