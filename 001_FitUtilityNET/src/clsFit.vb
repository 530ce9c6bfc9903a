''' <summary>
''' One fit of the window: its alias, its model (fittype indexes gModels) and its Param/Guess/Fit
''' table, whose rows 0..n-2 are the parameters and whose last row holds R2. The fitted values are
''' kept one-based, one per point of XData.
''' </summary>
Public Class clsFit
    Private Const ErrModID As String = "clsFit: "

    Public FitAlias As String
    Public fittype As Short
    Public Parameters As DataTable
    Private FitY() As Double

    ''' <summary>
    ''' Fits the model to XData/YData starting from the Guess column; the result goes to the Fit
    ''' column and R2 to the last row. A model that refuses the data is reported, not thrown.
    ''' </summary>
    Public Sub CalculateFit(ByVal approx As Boolean)
        Dim x() As Double = Nothing
        Dim y() As Double = Nothing
        Dim coef() As Double = Nothing
        Dim Rsqr As Double
        Dim iter As Integer
        Dim i As Integer

        Try
            GetBase1Data(x, y, coef)
            If gCalcFit(fittype, x, y, coef, Rsqr, iter, approx) Then
                For i = 1 To UBound(coef)
                    Parameters.Rows(i - 1).Item("Fit") = coef(i)
                Next i
                Parameters.Rows(Parameters.Rows.Count - 1).Item("Fit") = Rsqr
                gModels(fittype).Funct(FitY, coef, x)
            End If
        Catch ex As Exception
            ExceptionHandler("CalculateFit", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the model at the guesses, without fitting.
    ''' </summary>
    Public Sub ChartFunction()
        Dim x() As Double = Nothing
        Dim y() As Double = Nothing
        Dim coef() As Double = Nothing

        Try
            GetBase1Data(x, y, coef)
            gModels(fittype).Funct(FitY, coef, x)
        Catch ex As Exception
            ExceptionHandler("ChartFunction", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Zero-based, one value per XData point; points not computed yet are 0.
    ''' </summary>
    Public Sub GetFittedYData(ByRef yv() As Single)
        Dim i As Integer
        ReDim yv(UBound(XData))
        For i = 0 To UBound(yv)
            If Not FitY Is Nothing AndAlso i + 1 <= UBound(FitY) Then yv(i) = CSng(FitY(i + 1))
        Next i
    End Sub

    Private Sub GetBase1Data(ByRef x() As Double, ByRef y() As Double, ByRef coef() As Double)
        Dim i As Integer
        ReDim x(UBound(XData) + 1)
        ReDim y(UBound(YData) + 1)
        For i = 0 To UBound(XData)
            x(i + 1) = XData(i)
            y(i + 1) = YData(i)
        Next i
        ReDim coef(Parameters.Rows.Count - 1)
        For i = 1 To UBound(coef)
            coef(i) = CDbl(Parameters.Rows(i - 1).Item("Guess"))
        Next i
    End Sub
End Class
