Imports System.Reflection
Imports Xunit

' The linked tests of STTRam (Pulse Width, V-Breakdown, Endurance, Field Write Probability) and the
' R-V-H scan, run as the host runs them: the plug-in is loaded as examples/HostRun loads it, the host
' makes one test object of each registered class, and each test runs through TestShell.RunTestNET on
' the simulated cell of tester.ini. The results are checked against the cell's law: a pulse of V mV
' for t ns switches it with probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |V|/Vc))); a field beyond
' ±Hc+Hoff sets it, and a field H short of it held for t ns switches it with probability
' 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |H - Hoff|/Hc)²)).
Public Class LinkedTests
    Inherits PlugInBench

    ''' <summary>
    ''' Opens the form of testID with a fail-on row that stops the run when MTJ Resistance's
    ''' resistance leaves its limits; its test is picked in the row's Test combo as a user picks it.
    ''' </summary>
    Private Function OpenWithResistanceFailOn(ByVal testID As String, ByVal failOns As List(Of STTRam.FailOnParam), ByVal maxOhm As Single, ByVal delta As Single) As Object
        failOns.Add(New STTRam.FailOnParam With {.eResult = "Resistance (Ohm)", .eStop = True, .eMax = maxOhm, .eDelta = delta})
        Dim form = OpenForm(testID)
        Dim grd = Find(Of DataGridView)(form, "grdFailOns")
        grd.CurrentCell = grd.Rows(0).Cells("colTest")
        grd.BeginEdit(True)
        Dim combo = CType(grd.EditingControl, ComboBox)
        combo.SelectedIndex = combo.FindStringExact("MTJ Resistance.Setup 1")
        grd.EndEdit()
        Return form
    End Function

    <Fact>
    Public Sub PulseWidthRunsTheLinkedVSwitchAtEachWidthAndFitsTheCellsLogLawThroughItsForm()
        Dim form = OpenForm("Pulse Width")
        Dim pw As STTRam.clsPulseWidth = Test("Pulse Width")
        SetParams(Test("V-Switch"), "Cycles=10", "Reset Field (Oe)=300", "Sweep From (mV)=100", "Sweep To (mV)=600", "Sweep Inc (mV)=2",
                  "Pulse Width (us)=1", "V Bias (mV)=20", "H Bias (Oe)=0")
        Quasi97.TestShell.RunTestNET(pw)
        Assert.Contains("Select V-Switch test first", Messages())
        Assert.Empty(pw.colResults)

        Find(Of ComboBox)(form, "cmbTest").SelectedIndex = 1
        TypeInto(form, "txtFrom", "0.01")
        TypeInto(form, "txtInc", "10")
        TypeInto(form, "txtTo", "10")
        Quasi97.TestShell.RunTestNET(pw)

        Dim r = pw.colResults(0)
        Assert.Equal({0.01F, 0.1F, 1.0F, 10.0F}, r.GetDataColumn(0).Select(Function(x) CSng(Math.Round(x, 3))))
        ' The switching voltage falls by Vc/Delta per e-fold of the width (the ramp's steps and the
        ' spread of single switchings leave about 10 % each on four widths of ten cycles).
        Dim slope As Double = cell.Vc / cell.Delta
        Assert.InRange(CDbl(r.GetResult("Rh Fit a")), -1.2 * slope, -0.8 * slope)
        Assert.InRange(CDbl(r.GetResult("Rl Fit a")), 0.8 * slope, 1.2 * slope)
        Assert.Equal(1.0F, CType(Test("V-Switch"), STTRam.clsVSwitch).PulseWidth)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(4), Enumerable.Range(0, 4).Select(Function(p) CSng(form.grfdata.PeData.Y(3, p))))
    End Sub

    <Fact>
    Public Sub VBreakdownStopsAtTheStressStepThatSwitchesTheCellAsItsFailOnTestSees()
        Dim vb As STTRam.clsVBreakDown = Test("V-Breakdown")
        Dim form = OpenWithResistanceFailOn("V-Breakdown", vb.FailOnParams, 10000, CSng((cell.Rhigh - cell.Rlow) / 2))
        TypeInto(form, "txtResetField", "0")
        TypeInto(form, "txtFrom", "100")
        TypeInto(form, "txtTo", "400")
        TypeInto(form, "txtInc", "20")
        TypeInto(form, "txtStressTime", "0.05")
        Quasi97.TestShell.RunTestNET(vb)

        ' The ramp's step by which the stress held StressTime at each level has switched the cell
        ' with probability 1/2; one step (20 mV) raises the hazard e^3-fold.
        Dim v As Double = 100, h As Double = Hazard(100, 0.05 * 1000000000.0)
        Do While h < Math.Log(2)
            v += 20 : h += Hazard(v, 0.05 * 1000000000.0)
        Loop
        Dim r = vb.colResults(0)
        Dim rows = r.Data.Rows.Cast(Of DataRow).ToList()
        Assert.Equal(0.0F, CSng(rows.First()(0)))
        Assert.InRange(CDbl(rows.First()(1)), 0.99 * cell.Rlow, 1.01 * cell.Rlow)
        Assert.InRange(CDbl(rows.Last()(0)), v - 20, v)
        Assert.InRange(CDbl(rows.Last()(1)), 0.99 * cell.Rhigh, 1.01 * cell.Rhigh)
        Assert.Equal("Resistance (Ohm) Delta", r.GetResult("Result"))
        Assert.Equal(CDbl(rows.Last()(0)), CDbl(r.GetResult("Resistance (Ohm) [1] Delta at")))
        Assert.Equal(CDbl(rows.Last()(0)), CDbl(CType(Test("MTJ Resistance"), Quasi97.clsQSTTestNET).colResults(0).GetResult("Breakdown Stress (mV)")))
        ' The form's chart: the fail-on resistance against the stress, on an axis of its own.
        Assert.Equal(2, form.grfdata.PeData.Subsets)
        Assert.Equal(CSng(rows.Last()(1)), CSng(form.grfdata.PeData.Y(0, rows.Count - 1)))
        Assert.Equal(CSng(rows.Last()(0)), CSng(form.grfdata.PeData.X(0, rows.Count - 1)))
    End Sub

    <Fact>
    Public Sub VBreakdownRampsDownWhenSweepFromLiesAboveSweepTo()
        Dim vb As STTRam.clsVBreakDown = Test("V-Breakdown")
        Dim form = OpenWithResistanceFailOn("V-Breakdown", vb.FailOnParams, 10000, 10000)
        TypeInto(form, "txtFrom", "60")
        TypeInto(form, "txtTo", "1")
        TypeInto(form, "txtInc", "20")
        TypeInto(form, "txtStressTime", "0.001")
        Quasi97.TestShell.RunTestNET(vb)

        ' The reading before any stress, then each level down to the one within half a step of 1.
        Assert.Equal({0.0F, 60.0F, 40.0F, 20.0F, 0.0F}, vb.colResults(0).GetDataColumn(0))
    End Sub

    ''' <summary>Types text into the box a user finds beside the label caption (same row, nearest to its right).</summary>
    Private Shared Sub TypeBeside(ByVal form As Control, ByVal caption As String, ByVal text As String)
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Nothing
        all = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(all(x)))
        Dim lbl As Label = all(form).OfType(Of Label)().Single(Function(l) l.Text = caption)
        Dim box As TextBox = lbl.Parent.Controls.OfType(Of TextBox)().Where(Function(t) t.Left >= lbl.Right - 5).
            OrderBy(Function(t) 10 * Math.Abs(t.Top + t.Height / 2 - lbl.Top - lbl.Height / 2) + t.Left - lbl.Right).First()
        TypeInto(form, box.Name, text)
    End Sub

    <Fact>
    Public Sub EnduranceCyclesTheCellAndStopsWhenItsFailOnTestReadsTheHighStateAboveItsMax()
        Dim en As STTRam.clsEnduranceTest = Test("Endurance")
        ' The last phase of each repetition writes the cell high.
        Dim form = OpenWithResistanceFailOn("Endurance", en.FailOnParams, CSng((cell.Rlow + cell.Rhigh) / 2), 10000)
        SetParams(en, "Sweep From=10", "Sweep To=1000", "Sweep Inc=10", "Max Iterations=2000", "Pulse Width (us)=0.1")
        TypeBeside(form, "Rh Pulse Amp (mV)", "600")
        TypeBeside(form, "Rl Pulse Amp (mV)", "-600")
        Quasi97.TestShell.RunTestNET(en)

        Dim r = en.colResults(0)
        Assert.Equal({0.0F, 10.0F}, r.GetDataColumn(0))
        Assert.InRange(r.GetDataColumn(1)(0), 0.99 * cell.Rlow, 1.01 * cell.Rlow)
        Assert.InRange(r.GetDataColumn(1)(1), 0.99 * cell.Rhigh, 1.01 * cell.Rhigh)
        Assert.Equal("Resistance (Ohm) Max", r.GetResult("Result"))
        Assert.Equal(10.0, CDbl(CType(Test("MTJ Resistance"), Quasi97.clsQSTTestNET).colResults(0).GetResult("Cycling Stress")))
        Assert.Equal(1, form.grfdata.PeData.Subsets)
        Assert.Equal("10", r.GetParameter("Sweep From"))
    End Sub

    <Fact>
    Public Sub FieldWriteProbabilityFitsTheSharrockLawOfTheCellsSwitchingFieldsThroughItsForm()
        Dim form = OpenForm("Field Write Probability")
        Dim fw As STTRam.clsFieldWriteProb = Test("Field Write Probability")
        SetParams(Test("H-Transfer"), "Cycles=10", "Sweep From (Oe)=-150", "Sweep To (Oe)=150", "Sweep Inc (Oe)=1")
        Find(Of ComboBox)(form, "cmbTest").SelectedIndex = 1
        Dim delays() As Double = {0.013, 0.03, 0.1, 0.3, 1, 3, 10, 30, 100, 190}
        SetParams(fw, "Discrete=True", "DiscreteString=" & String.Join(";", delays), "CurveFitSelection=Sharrock")
        Quasi97.TestShell.RunTestNET(fw)

        ' Data made from the cell: the mean switching field at each rate (1 Oe per delay), fitted
        ' with the same Sharrock model; the measurement averages 20 switchings (σ ≈ 2 Oe each).
        Dim r = fw.colResults(0)
        Dim made() As Double = delays.Select(Function(ms) MeanSwitchingField(-150, 1, ms)).ToArray()
        Assert.All(r.GetDataColumn(0).Zip(delays, Function(rate, ms) rate * ms / 1000), Sub(q) Assert.InRange(q, 0.9999, 1.0001))
        For i As Integer = 0 To delays.Length - 1
            Assert.InRange(CDbl(r.GetDataColumn(2)(i)), made(i) - 2, made(i) + 2)
        Next
        Dim coef() As Double = {0, cell.Hc, cell.Delta}, rsqr As Double, steps As Integer
        Dim rates() As Double = {0.0}.Concat(delays.Select(Function(ms) 1000 / ms)).ToArray()
        Assert.True(New FitUtilityNET.Application().OptimizeModel(9, rates, {0.0}.Concat(made).ToArray(), coef, rsqr, steps))
        Assert.InRange(CDbl(r.GetResult("Ho (Oe)")), 0.95 * coef(1), 1.05 * coef(1))
        Assert.InRange(CDbl(r.GetResult("alpha")), 0.9 * coef(2), 1.1 * coef(2))
        ' "Fit a" is the slope and "Fit b" the intercept of the line through Hc against the rate.
        Dim x = r.GetDataColumn(0).Select(Function(v) CDbl(v)).ToArray(), y = r.GetDataColumn(2).Select(Function(v) CDbl(v)).ToArray()
        Dim slope As Double = (x.Length * x.Zip(y, Function(a, b) a * b).Sum() - x.Sum() * y.Sum()) / (x.Length * x.Sum(Function(a) a * a) - x.Sum() ^ 2)
        Assert.Equal(slope, CDbl(r.GetResult("Fit a")), 6)
        Assert.Equal((y.Sum() - slope * x.Sum()) / x.Length, CDbl(r.GetResult("Fit b")), 3)
        ' The chart: Hc and the Sharrock curve of the fit against the rate.
        Assert.Equal(r.GetDataColumn(2), Enumerable.Range(0, delays.Length).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))
        Assert.Equal(r.GetDataColumn(5), Enumerable.Range(0, delays.Length).Select(Function(p) CSng(form.grfdata.PeData.Y(1, p))))
        Assert.All(r.GetDataColumn(5).Zip(r.GetDataColumn(2), Function(f, m) f - m), Sub(d) Assert.InRange(d, -2.0F, 2.0F))
    End Sub

    <Fact>
    Public Sub FieldWriteProbabilityRunsShortDelaysInSoftwareModeWhereEachFieldActsForTheTimeItIsHeld()
        Dim fw As STTRam.clsFieldWriteProb = Test("Field Write Probability")
        SetParams(Test("H-Transfer"), "Sweep From (Oe)=-150", "Sweep To (Oe)=150", "Sweep Inc (Oe)=1")
        ' Below 12 µs per point the capture timing rounds to nothing: the sub-test steps the field
        ' itself, and each field acts on the cell for at least the delay (and the stepping's own
        ' time, here taken below 1 s), short of ±Hc+Hoff.
        SetParams(fw, "H-Transfer Test=1", "Discrete=True", "DiscreteString=0.005;0.01", "CurveFitSelection=Linear (ax+b)")
        Quasi97.TestShell.RunTestNET(fw)

        Dim r = fw.colResults(0)
        Assert.All(r.GetDataColumn(2), Sub(hc) Assert.InRange(hc, MeanSwitchingField(-150, 1, 1000) - 2, MeanSwitchingField(-150, 1, 0.005) + 2))
        Assert.False(CType(Test("H-Transfer"), STTRam.clsHTransfer).RunTransferInSoftwareMode)
    End Sub

    <Fact>
    Public Sub RVHScanReadsTheCellOverTheGridOfFieldsAndPulsesThroughItsForm()
        Dim form = OpenForm("RVHScan")
        Dim scan As STTRam.clsRVHScan = Test("RVHScan")
        SetParams(scan, "Field Sweep List=-200;200;100", "Pulse Sweep List=-600;600;400", "Pulse Width (us)=10")
        Quasi97.TestShell.RunTestNET(scan)

        ' At each point the field is set, the pulse given (±600 mV switches the cell for certain,
        ' ±200 mV with a hazard below 1e-8) and the cell read in the field, which, held 1 µs or more,
        ' sets it beyond ±Hc+Hoff or where its hazard passes 20. The first field sets it low.
        Dim high As Boolean = False
        Dim r = scan.colResults(0)
        Dim expected As New List(Of Single)
        For Each mV In {-600, -200, 200, 600}
            For Each oe In {-200, -100, 0, 100, 200}
                If Hazard(mV, 10000) > 20 Then high = mV > 0
                Dim h As Double = (oe - cell.Hoff) / cell.Hc
                If Math.Abs(h) >= 1 OrElse 1000 / cell.Tau0 * Math.Exp(-cell.Delta * (1 - Math.Abs(h)) ^ 2) > 20 Then high = h > 0
                expected.Add(CSng(If(high, cell.Rhigh, cell.Rlow)))
            Next
        Next
        Assert.Equal(20, r.Data.Rows.Count)
        Assert.All(r.GetDataColumn(2).Zip(expected, Function(m, e) m / e), Sub(q) Assert.InRange(q, 0.99F, 1.01F))
        Assert.Equal({-200.0F, -100.0F, 0.0F, 100.0F, 200.0F}, r.GetDataColumn(1).Take(5))
        Assert.Equal("", Messages())

        TypeInto(form, "txtCycles", "40000")
        Assert.Contains("Cycles. 40000 is out of range", Messages())
        Assert.Equal("1", Find(Of TextBox)(form, "txtCycles").Text)
    End Sub

    ''' <summary>When a form named name shows (a modal dialog), act on it.</summary>
    Private Shared Sub WhenShown(ByVal name As String, ByVal act As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = name AndAlso x.Visible)
                               If f Is Nothing Then Exit Sub
                               t.Stop()
                               t.Dispose()
                               act(f)
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub TheChartButtonsScaleDialogFixesTheChartsAxes()
        Dim form = OpenForm("Field Write Probability")
        Dim fw As STTRam.clsFieldWriteProb = Test("Field Write Probability")
        WhenShown("frmChartControl", Sub(dlg)
                                         Find(Of CheckBox)(dlg, "_chkManualMinMax_0").Checked = True
                                         Find(Of TextBox)(dlg, "_txtManualMinMax_0").Text = "10"
                                         Find(Of TextBox)(dlg, "_txtManualMinMax_1").Text = "100000"
                                         Find(Of CheckBox)(dlg, "_chkManualMinMax_2").Checked = True
                                         Find(Of TextBox)(dlg, "_txtManualMinMax_2").Text = "40"
                                         Find(Of Button)(dlg, "_cmdPlus_3").PerformClick()
                                         dlg.Close()
                                     End Sub)
        Find(Of Button)(form, "cmdChartControl").PerformClick()

        With form.grfdata.PeGrid.Configure
            Assert.Equal(Gigasoft.ProEssentials.Enums.ManualScaleControl.MinMax, .ManualScaleControlX)
            Assert.Equal(Gigasoft.ProEssentials.Enums.ManualScaleControl.MinMax, .ManualScaleControlY)
            Assert.Equal(10.0, .ManualMinX)
            Assert.Equal(100000.0, .ManualMaxX)
            Assert.Equal(40.0, .ManualMinY)
            Assert.Equal(fw.TestChartOptions.GoodYIncrement, .ManualMaxY, 3)
        End With
        Assert.True(fw.TestChartOptions.xon And fw.TestChartOptions.yon)
    End Sub
End Class
