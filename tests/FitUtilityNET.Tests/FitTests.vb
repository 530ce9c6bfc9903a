Imports Xunit
Imports FitUtilityNET

' The fit module keeps its data in shared globals (XData, AllFits), so these tests run one at a time.
Public Class FitTests

    ''' <summary>
    ''' Writes the rows to a uniquely named file in the temp folder and returns its path, so each
    ''' test gets its own file; nothing here deletes it.
    ''' </summary>
    Private Shared Function WriteCsv(ByVal rows As IEnumerable(Of String)) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "fit_" & Guid.NewGuid().ToString("N") & ".csv")
        IO.File.WriteAllLines(path, rows)
        Return path
    End Function

    Private Shared Function LineCsv(ByVal n As Integer) As String
        ' A header row then n points on y = 2.5x − 4; for n = 3 the rows are 0,-4 then 1,-1.5 then
        ' 2,1. The header's first name is what the load exposes as XUnits.
        Return WriteCsv({"Time,Volt"}.Concat(Enumerable.Range(0, n).Select(Function(i) CStr(i) & "," & CStr(2.5 * i - 4))))
    End Function

    ''' <summary>
    ''' The fit type indexes gModels, and the model names the rows of a freshly initialised
    ''' parameter table.
    ''' </summary>
    Private Shared Function NewFitOfType(ByVal fittype As Short) As clsFit
        Dim fit As New clsFit
        fit.fittype = fittype
        fit.Parameters = InitParamTable()
        gModels(fittype).FillVariableNames(fit.Parameters)
        Return fit
    End Function

    <Fact>
    Public Sub OptimizeModelRecoversSharrockParameters()
        Dim app As New FitUtilityNET.Application
        Const H0 As Double = 100, alpha As Double = 60
        Dim x(20) As Double, y(20) As Double
        ' Index 0 stays at zero, since x = 0 would put an infinite argument into the logarithm.
        For i As Integer = 1 To 20
            x(i) = 10 * i
            y(i) = H0 * (1 - Math.Sqrt(Math.Log(1000000000.0 * H0 / (2 * alpha * x(i))) / alpha))
        Next
        ' Slots 1 and 2 start the search at H0 = 80 and alpha = 60's guess of 40, and are the
        ' slots the asserts read back.
        Dim coef() As Double = {0, 80, 40}
        Dim rsqr As Double, steps As Integer

        Assert.True(app.OptimizeModel(9, x, y, coef, rsqr, steps))
        Assert.Equal(H0, coef(1), 1)
        Assert.Equal(alpha, coef(2), 1)
        Assert.InRange(rsqr, 0.999, 1.001)
    End Sub

    <Fact>
    Public Sub FitOfALineRecoversSlopeAndIntercept()
        Dim app As New FitUtilityNET.Application
        Assert.True(LoadRawDataFile(LineCsv(12)))
        Assert.Equal("Time", XUnits)
        Dim fit As clsFit = NewFitOfType(0)

        fit.CalculateFit(False)

        ' For an exact line the rows hold slope 2.5, intercept −4 and a third value of 1.
        Assert.Equal(2.5, CDbl(fit.Parameters.Rows(0)("Fit")), 4)
        Assert.Equal(-4.0, CDbl(fit.Parameters.Rows(1)("Fit")), 4)
        Assert.Equal(1.0, CDbl(fit.Parameters.Rows(2)("Fit")), 4)
        Dim yv() As Single = Nothing
        fit.GetFittedYData(yv)
        Assert.Equal(12, yv.Length)
        ' The last of 12 points is at x = 11: 2.5·11 − 4 = 23.5.
        Assert.Equal(2.5F * 11 - 4, yv(11), 3)
    End Sub

    <Fact>
    Public Sub ModelAtTheGuessesIsChartedWithoutFitting()
        Dim app As New FitUtilityNET.Application
        Assert.True(LoadRawDataFile(LineCsv(5)))
        Dim fit As clsFit = NewFitOfType(1)
        ' With row 0 at 1, row 2 at 3 and row 1 left as it is, x = 0..4 charts as 3, 4, 7, 12, 19
        ' (for example 2² + 3 = 7). The Fit column stays 0 because no fit runs.
        fit.Parameters.Rows(0)("Guess") = 1.0
        fit.Parameters.Rows(2)("Guess") = 3.0

        fit.ChartFunction()

        Dim yv() As Single = Nothing
        fit.GetFittedYData(yv)
        Assert.Equal({3.0F, 4.0F, 7.0F, 12.0F, 19.0F}, yv)
        Assert.Equal(0.0, CDbl(fit.Parameters.Rows(0)("Fit")))
    End Sub

    <Fact>
    Public Sub TooFewPointsForAModelIsReportedNotThrown()
        Dim app As New FitUtilityNET.Application
        Assert.True(LoadRawDataFile(LineCsv(3)))
        ' Double Gauss has eight parameters.
        Dim fit As clsFit = NewFitOfType(3)
        ' Cleared so that item 0 is this run's message.
        gFrmFit.lstErrors.Items.Clear()

        fit.CalculateFit(False)

        Assert.Contains("greater than number of data points", CStr(gFrmFit.lstErrors.Items(0)))
        Dim yv() As Single = Nothing
        fit.GetFittedYData(yv)
        ' The fitted series still has one value per data point.
        Assert.Equal(3, yv.Length)
    End Sub

    <Fact>
    Public Sub AFileWithoutDataIsRefused()
        Dim app As New FitUtilityNET.Application
        ' A header with no data, a non-numeric value and a missing file are each refused.
        Assert.False(LoadRawDataFile(WriteCsv({"x only"})))
        Assert.False(LoadRawDataFile(WriteCsv({"x,y", "1,abc"})))
        Assert.False(LoadRawDataFile("/nonexistent/none.csv"))
    End Sub

    <Fact>
    Public Sub NamedGuessSetRoundTripsThroughParamsetsFile()
        Dim app As New FitUtilityNET.Application
        ' The current sets are saved so that the Finally block can restore them and rewrite the
        ' file.
        Dim saved As New List(Of String)(gParamSets)
        Try
            gParamSets.Clear()
            gParamSets.Add("steep,2.5,-4")
            gParamSets.Add("flat,0,1")
            StoreParamSets()
            gParamSets.Clear()

            RestoreParamSets()

            ' The sets come back in the order they were stored.
            Assert.Equal({"steep,2.5,-4", "flat,0,1"}, gParamSets)
        Finally
            gParamSets.Clear()
            gParamSets.AddRange(saved)
            StoreParamSets()
        End Try
    End Sub

End Class
