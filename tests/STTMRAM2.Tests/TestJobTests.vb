Imports System.Reflection
Imports Xunit

' The two plug-ins are loaded as a tester loads them (examples/HostRun): the tester's options are
' made by ProgID through the host stand-in (two pulsers on channels 0 and 1, the QPS Splitter),
' STTRam and STTMRAM2 get Initialize2 with the host (Pulse Width 2 reads STTRam's "STTMRAM"
' parameter set) and the host makes one test object of each registered class. The tests run on
' the simulated cell of tester.ini and check the results against its law: a pulse of V mV for t ns
' switches it with probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |V|/Vc))).
Public Class TestJobTests
    Inherits PlugInBench

    Public Sub New()
        MyBase.New(New STTMRAM2.Application())
    End Sub

    ''' <summary>Asserts that each probability (%) of a sweep's rows is the cell's within 5 %.</summary>
    Private Sub AssertLaw(ByVal rows As IEnumerable(Of DataRow), ByVal percentOf As Func(Of Double, Double))
        Assert.All(rows, Sub(r) Assert.InRange(CDbl(r(1)), percentOf(CDbl(r(0))) - 5, percentOf(CDbl(r(0))) + 5))
    End Sub

    <Fact>
    Public Sub Initialize2RegistersTheThreeTestsBesideSTTRams()
        Dim ids = qst.QuasiParameters.TestClasses.Where(Function(r) r.Group = "STTMRAM2").Select(Function(r) r.TestID).ToList()
        Assert.Equal({"Prob-Error Sweep", "Pulse Width 2", "V-Switch2"}, ids.OrderBy(Function(s) s))
        Assert.All(ids, Sub(id) Assert.NotNull(qst.QuasiParameters.IconOfTest(id)))
        Assert.Contains(qst.QuasiParameters.TestClasses, Function(r) r.TestID = "V-Switch")
        Assert.Equal("", Messages())
    End Sub

    <Fact>
    Public Sub VSwitch2GivesPerCycleTheRampsSwitchVoltagesOfTheCellThroughItsForm()
        Dim form = OpenForm("V-Switch2")
        Dim vs As STTMRAM2.clsVSwitch2 = Test("V-Switch2")
        SetParams(vs, "Cycles=10", "Reset Field (Oe)=300", "Sweep From (mV)=100", "Sweep To (mV)=600", "Sweep Inc (mV)=5",
                  "Pulse Width (us)=1", "V Bias (mV)=40", "H Bias (Oe)=0", "TMR=1")
        Quasi97.TestShell.RunTestNET(vs)

        ' The step of a ramp from 100 mV by which half the ramps have switched the cell.
        Dim v As Double = 100, h As Double = Hazard(100, 1000)
        Do While h < Math.Log(2)
            v += 5 : h += Hazard(v, 1000)
        Loop
        Dim r = vs.colResults(0)
        For Each col In {1, 2}
            Dim values = r.GetDataColumn(col)
            Assert.All(values, Sub(x) Assert.Equal(If(col = 1, -1, 1), Math.Sign(x)))
            Assert.InRange(CDbl(values.Select(Function(x) Math.Abs(x)).OrderBy(Function(x) x).ElementAt(4)), v - 10, v + 10)
        Next
        Assert.InRange(CDbl(r.GetResult("Init Rh (Ohm)")), 0.99 * cell.Rhigh, 1.01 * cell.Rhigh)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(2), Enumerable.Range(0, 10).Select(Function(p) CSng(form.grfdata.PeData.Y(1, p))))

        TypeInto(form, "txtInc", "5000")
        Assert.Contains("BiasSweepIncrement is out of range", Messages())
        Assert.Equal(5.0F, vs.SweepIncrement)
        TypeInto(form, "txtBias", "-")
        Assert.Null(vs.VBias)
        ' A run with V Bias empty stops with the error and puts the ADC choice and the pulser's mode back.
        qst.Barx2G3Parameters.UseQSTADC = True
        Dim senseMode As Boolean = Pulser(0).CurrentSenseMode
        Quasi97.TestShell.RunTestNET(vs)
        Assert.Contains("Nullable object must have a value", Messages())
        Assert.True(qst.Barx2G3Parameters.UseQSTADC)
        Assert.Equal(senseMode, Pulser(0).CurrentSenseMode)

        ' A tester without the splitter: the reset field reaches the cell through the host.
        GetType(STTMRAM2.Application).Assembly.GetType("STTMRAM2.modMain").GetField("QPSSplit").SetValue(Nothing, Nothing)
        TypeInto(form, "txtBias", "40")
        qst.QSTHardware.SetField(0, -300)
        Quasi97.TestShell.RunTestNET(vs)
        Assert.InRange(CDbl(vs.colResults(0).GetResult("Init Rh (Ohm)")), 0.99 * cell.Rhigh, 1.01 * cell.Rhigh)
    End Sub

    <Fact>
    Public Sub VSwitch2sThresholdButtonsSetTheCurrentMidwayBetweenTheCellsStates()
        Dim form = OpenForm("V-Switch2")
        Dim vs As STTMRAM2.clsVSwitch2 = Test("V-Switch2")
        Dim rOut As Double = CType(qst.HOptionManager.GetAddInsbyFunction("STTPulser")(0).GetHandle.Hardware, STTPulserLib.clsPulser).ROut
        Dim midway As Double = (1000 * 200 / (cell.Rlow + rOut) + 1000 * 200 / (cell.Rhigh + rOut)) / 2
        Find(Of CheckBox)(form, "chbOverrideThresh").Checked = True
        TypeInto(form, "txtBias", "200")
        TypeInto(form, "tbOvThreshUP", "600")
        TypeInto(form, "tbOvThreshDOWN", "-600")
        Find(Of Button)(form, "bGetThresh").PerformClick()
        Assert.InRange(CDbl(vs.OverrideThreshold), midway - 1.5, midway + 1.5)
        Assert.Equal(vs.OverrideThreshold.ToString(), Find(Of TextBox)(form, "txtThreshold").Text)

        vs.OverrideThreshold = 0
        TypeInto(form, "tbOvThreshUPfield", "300")
        TypeInto(form, "tbOvThreshDOWNfield", "-300")
        Find(Of Button)(form, "bGetThreshField").PerformClick()
        Assert.InRange(CDbl(vs.OverrideThreshold), midway - 1.5, midway + 1.5)
    End Sub

    <Fact>
    Public Sub ProbErrorSweepOfAmplitudeRisesAcrossVcWithBothFitsThroughItsForm()
        Dim form = OpenForm("Prob-Error Sweep")
        Dim sw As STTMRAM2.clsErrorRateSweep = Test("Prob-Error Sweep")
        SetParams(sw, "Cycles=1000", "Sweep From=300", "Sweep To=420", "Sweep Inc=5", "V Bias (mV)=40", "H Bias (Oe)=0", "Reset Pulse Amp (mV)=500")
        Quasi97.TestShell.RunTestNET(sw)

        Dim r = sw.colResults(0)
        Dim measured = r.Data.Rows.Cast(Of DataRow).Take(25).ToList()
        AssertLaw(measured, Function(mV) Percent(mV, 1000))
        Dim v50 As Double = cell.Vc * (1 - Math.Log(1000 / (cell.Tau0 * Math.Log(2))) / cell.Delta)
        Assert.InRange(CDbl(r.GetResult("Voltage of Certain Probability (mV)")), v50, v50 + 5)
        ' The probability fit 1 - exp(-t/exp(c·V + a)) has a = Delta + ln(Tau0 / 1 ns).
        Dim a As Double = cell.Delta + Math.Log(cell.Tau0)
        Assert.InRange(CDbl(r.GetResult("Thermal Constant")), 0.9 * a, 1.1 * a)
        Assert.InRange(CDbl(r.GetResult("BER standard deviation, R^2")), 0, 0.001)
        Assert.True(measured.Where(Function(x) CSng(x(3)) > 0).Count() >= 2)
        Assert.True(measured.Where(Function(x) CSng(x(5)) > 0).Count() >= 2)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(measured.Select(Function(x) CSng(x(1))), Enumerable.Range(0, 25).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))

        TypeInto(form, "tbT5", "150")
        Assert.Contains("ResetPulseWidth is out of range", Messages())
        Assert.Equal(1.0, sw.t5)

        ' A sweep that ends short of fitEnd (50 %), reset at 500 mV: the probability fit keeps to the measured rows.
        SetParams(sw, "Sweep From=330", "Sweep To=350", "Sweep Inc=2", "Asymmetric=True")
        Quasi97.TestShell.RunTestNET(sw)
        Assert.InRange(CDbl(sw.colResults(0).GetResult("Thermal Constant")), 0.9 * a, 1.1 * a)
    End Sub

    <Fact>
    Public Sub ProbErrorSweepOnTheNegativeSideStartsFromTheHighStateAndSwitchesAcrossMinusVc()
        Dim sw As STTMRAM2.clsErrorRateSweep = Test("Prob-Error Sweep")
        SetParams(sw, "Cycles=1000", "Sweep From=330", "Sweep To=380", "Sweep Inc=10", "V Bias (mV)=40", "H Bias (Oe)=0", "Reset Pulse Amp (mV)=500")
        sw.isNegSide = True
        Quasi97.TestShell.RunTestNET(sw)

        Dim r = sw.colResults(0)
        Assert.InRange(CDbl(r.GetResult("Init Res (Ohm)")), 0.99 * cell.Rhigh, 1.01 * cell.Rhigh)
        Assert.Equal({-330.0F, -340.0F, -350.0F, -360.0F, -370.0F, -380.0F}, r.GetDataColumn(0).Take(6))
        AssertLaw(r.Data.Rows.Cast(Of DataRow).Take(6), Function(mV) Percent(mV, 1000))
    End Sub

    <Fact>
    Public Sub ProbErrorSweepOfWidthRisesWithTheWidthAsTheCellsLaw()
        Dim sw As STTMRAM2.clsErrorRateSweep = Test("Prob-Error Sweep")
        Dim pulser As STTPulserLib.clsPulser = qst.HOptionManager.GetAddInsbyFunction("STTPulser")(0).GetHandle.Hardware
        SetParams(sw, "Cycles=1000", "Sweep Option=Pulse Width (us)", "Pulse Amp (mV)=360", "Asymmetric=True", "Reset Pulse Amp (mV)=500",
                  "V Bias (mV)=40", "H Bias (Oe)=0")
        Quasi97.TestShell.RunTestNET(sw)

        Dim rows = sw.colResults(0).Data.Rows.Cast(Of DataRow).ToList()
        Assert.Equal(0.1F, CSng(rows.First()(0)))
        Assert.True(rows.Count >= 19)
        AssertLaw(rows, Function(us) Percent(360, 1000 * us))
        ' Without asymmetric pulses the reset of a width sweep takes one 5 ns step.
        SetParams(sw, "Asymmetric=False", "Sweep Discrete=True", "Discrete Values=0.5")
        Quasi97.TestShell.RunTestNET(sw)
        Assert.Equal(CUShort(1), pulser.T5)
    End Sub

    <Fact>
    Public Sub PulseWidth2RunsTheLinkedVSwitch2AtEachWidthAndFitsTheCellsLogLawThroughItsForm()
        Dim form = OpenForm("Pulse Width 2")
        Dim pw As STTMRAM2.clsPulseWidth = Test("Pulse Width 2")
        SetParams(Test("V-Switch2"), "Cycles=10", "Reset Field (Oe)=300", "Sweep From (mV)=100", "Sweep To (mV)=600", "Sweep Inc (mV)=2",
                  "Pulse Width (us)=1", "V Bias (mV)=40", "H Bias (Oe)=0", "TMR=1")
        Find(Of ComboBox)(form, "cmbTest").SelectedIndex = 1
        TypeInto(form, "txtFrom", "0.01")
        TypeInto(form, "txtInc", "10")
        TypeInto(form, "txtTo", "10")
        qst.Hardware.DualChanMode = True
        Quasi97.TestShell.RunTestNET(pw)

        Dim r = pw.colResults(0)
        Assert.Equal({0.01F, 0.1F, 1.0F, 10.0F}, r.GetDataColumn(0).Select(Function(x) CSng(Math.Round(x, 3))))
        ' The switching voltage falls by Vc/Delta per e-fold of the width.
        Dim slope As Double = cell.Vc / cell.Delta
        Assert.InRange(CDbl(r.GetResult("Rh Fit a")), -1.2 * slope, -0.8 * slope)
        Assert.InRange(CDbl(r.GetResult("Rl Fit a")), 0.8 * slope, 1.2 * slope)
        Assert.True(qst.Hardware.DualChanMode)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(4), Enumerable.Range(0, 4).Select(Function(p) CSng(form.grfdata.PeData.Y(3, p))))

        TypeInto(form, "txtFrom", "0.001")
        Assert.Contains("Sweep From is out of range", Messages())
        Assert.Equal(0.01F, pw.SweepFrom)
    End Sub
End Class
