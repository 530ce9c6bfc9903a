''' <summary>
''' Fitting without the window, for other parts: OptimizeModel fits model number fittype (the
''' order of modMain.Main, e.g. 9 = Sharrock) to one-based x and y, starting from coef(1..n).
''' </summary>
Public Class Application

    Public Sub New()
        ' The models are registered once, as the hardware option does.
        If gModels.Count = 0 Then modMain.Main()
    End Sub

    ''' <summary>
    ''' coef returns the fitted parameters, Rsqr the R-squared and opt the steps taken.
    ''' </summary>
    Public Function OptimizeModel(ByVal fittype As Short, ByRef x() As Double, ByRef y() As Double, ByRef coef() As Double, ByRef Rsqr As Double, ByRef opt As Integer) As Boolean
        Return gCalcFit(fittype, x, y, coef, Rsqr, opt)
    End Function
End Class
