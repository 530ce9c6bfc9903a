Imports System.Reflection
Imports Xunit

' STTRam's pulse tests (V-Switch, Single Pulse, Write Probability, Read Disturb) run as a tester
' runs them: the tester's options are made by ProgID through the host stand-in (two pulsers on
' channels 0 and 1, the QPS Splitter), STTRam gets Initialize2 with the host and the host makes one
' test object of each registered class. The tests run on the simulated cell of tester.ini and check
' the results against its law: a pulse (or a held bias) of V mV for t ns switches it with
' probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |V|/Vc))), positive V writing high, negative low.
Public Class PulseTests
    Inherits PlugInBench

    ''' <summary>Asserts a percentage measured on n trials against the expected one: three binomial deviations and slack.</summary>
    Private Shared Sub AssertPercent(ByVal expected As Double, ByVal measured As Object, ByVal n As Integer, Optional ByVal slack As Double = 2)
        Dim tol As Double = 300 * Math.Sqrt(expected / 100 * (1 - expected / 100) / n) + slack
        Assert.InRange(CDbl(measured), expected - tol, expected + tol)
    End Sub

    ''' <summary>The amplitude step of a ramp (from mV by stepMV, 1 us pulses) at which half the ramps have switched the cell.</summary>
    Private Function RampV50(ByVal fromMV As Double, ByVal stepMV As Double) As Double
        Dim v As Double = fromMV, h As Double = Hazard(fromMV, 1000)
        Do While h < Math.Log(2)
            v += stepMV : h += Hazard(v, 1000)
        Loop
        Return v
    End Function

    ''' <summary>The per-cycle values (C1, C2 …) of a result.</summary>
    Private Shared Function PerCycle(ByVal r As Quasi97.ResultNet, ByVal name As String, ByVal cycles As Integer) As Double()
        Dim row As DataRow = r.Results.Rows.Cast(Of DataRow).First(Function(x) CStr(x(0)) = name)
        Return Enumerable.Range(1, cycles).Select(Function(c) CDbl(row("C" & c))).ToArray()
    End Function

    Private Shared Function Median(ByVal values As IEnumerable(Of Double)) As Double
        Dim s = values.OrderBy(Function(x) x).ToList()
        Return s(s.Count \ 2)
    End Function

    <Fact>
    Public Sub VSwitchGivesPerCycleTheCellsSwitchVoltagesOfBothSignsThroughItsForm()
        Dim form As Quasi97.ucGenericTestForm = OpenForm("V-Switch")
        Dim vs As STTRam.clsVSwitch = Test("V-Switch")
        SetParams(vs, "Cycles=10", "Reset Field (Oe)=300", "V Bias (mV)=20", "Sweep From (mV)=100", "Sweep To (mV)=500", "Sweep Inc (mV)=5",
                  "Pulse Width (us)=1", "Pulses=1", "TMR=1", "H Bias (Oe)=0", "Pulse Polarity=Start Negative")
        Quasi97.TestShell.RunTestNET(vs)

        Dim r = vs.colResults(0), v50 As Double = RampV50(100, 5)
        Dim rl = PerCycle(r, "RL Switch Voltage (mV)", 10), rh = PerCycle(r, "RH Switch Voltage (mV)", 10)
        Assert.All(rl, Sub(v) Assert.True(v < 0))
        Assert.All(rh, Sub(v) Assert.True(v > 0))
        Assert.InRange(Median(rl.Select(Function(v) -v)), v50 - 10, v50 + 10)
        Assert.InRange(Median(rh), v50 - 10, v50 + 10)
        Assert.All(PerCycle(r, "R0 (Ohm)", 10), Sub(v) Assert.InRange(v, 0.99 * cell.Rhigh, 1.01 * cell.Rhigh))
        Assert.All(PerCycle(r, "R1 (Ohm)", 10), Sub(v) Assert.InRange(v, 0.99 * cell.Rlow, 1.01 * cell.Rlow))

        ' Each cycle is its own subset of the chart, told apart by colour.
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(1).Take(20), Enumerable.Range(0, 20).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))
        Assert.Equal(10, Enumerable.Range(0, 10).Select(Function(s) form.grfdata.PePlot.SubsetColors(s)).Distinct().Count())
        Dim cl As Color, lineType As Integer
        vs.GetSeriesColor(0, 1, cl, lineType)
        Assert.Equal(9, lineType)
        Assert.True(Messages() = "", Messages())

        TypeInto(form, "txtFrom", "5")
        Assert.Contains("BiasSweepFrom. 5 is out of range", Messages())
        Assert.Equal(100.0F, vs.SweepFrom)
    End Sub

    <Fact>
    Public Sub VSwitchPulsePolaritySweepsOnlyTheChosenDirectionWithItsSign()
        Dim vs As STTRam.clsVSwitch = Test("V-Switch")
        SetParams(vs, "Cycles=3", "Reset Field (Oe)=300", "V Bias (mV)=20", "Sweep From (mV)=100", "Sweep To (mV)=500", "Sweep Inc (mV)=5",
                  "Pulse Width (us)=1", "TMR=1", "H Bias (Oe)=0")
        Dim v50 As Double = RampV50(100, 5)

        SetParams(vs, "Pulse Polarity=Positive Pulse Only:RL -> RH")
        Quasi97.TestShell.RunTestNET(vs)
        Assert.All(PerCycle(vs.colResults(0), "RL Switch Voltage (mV)", 3), Sub(v) Assert.Equal(0, v))
        Assert.All(PerCycle(vs.colResults(0), "RH Switch Voltage (mV)", 3), Sub(v) Assert.InRange(v, v50 - 15, v50 + 15))

        SetParams(vs, "Pulse Polarity=Negative Pulse Only:RH -> RL")
        Quasi97.TestShell.RunTestNET(vs)
        Assert.All(PerCycle(vs.colResults(0), "RL Switch Voltage (mV)", 3), Sub(v) Assert.InRange(v, -v50 - 15, -v50 + 15))
        Assert.All(PerCycle(vs.colResults(0), "RH Switch Voltage (mV)", 3), Sub(v) Assert.Equal(0, v))
        Assert.True(Messages() = "", Messages())
    End Sub

    <Fact>
    Public Sub SinglePulseSwitchesTheCellOnlyBeyondVcWithTheRightSignThroughItsForm()
        Dim form As Quasi97.ucGenericNoGraph = OpenForm("Single Pulse")
        Dim sp As STTRam.clsSinglePulse = Test("Single Pulse")
        SetParams(sp, "Pulse Width (us)=1", "Pulses=1", "H Bias (Oe)=0", "TMR=1", "V Bias (mV)=20", "Averages=10")
        ' One pulse of 1 us switches with probability 3e-4 at 300 mV and certainly at 500 mV (Vc 400).
        Assert.InRange(Percent(300, 1000), 0, 0.1)
        Assert.InRange(Percent(500, 1000), 99.9, 100)
        For Each pt In {(300, cell.Rlow), (500, cell.Rhigh), (-300, cell.Rhigh), (-500, cell.Rlow)}
            SetParams(sp, "Pulse Amplitude (mV)=" & pt.Item1)
            Quasi97.TestShell.RunTestNET(sp)
            Assert.InRange(CDbl(sp.colResults(0).GetResult("Resistance (Ohm)")), 0.99 * pt.Item2, 1.01 * pt.Item2)
        Next
        Assert.Same(sp.colResults(0).Results, form.grdStats.DataSource)
        Assert.True(Messages() = "", Messages())

        TypeInto(form, "txtPulseAmp", "2500")
        Assert.Contains("PulseAmplitude. 2500 is out of range", Messages())
        Assert.Equal(-500.0F, sp.PulseAmplitude)

        ' H Bias left empty: the run stops with the error, and the bias and ADC choice are put back.
        qst.Barx2G3Parameters.UseQSTADC = False
        Dim bias As Single = qst.QSTHardware.GetReadBias(0)
        SetParams(sp, "H Bias (Oe)=")
        Quasi97.TestShell.RunTestNET(sp)
        Assert.Contains("Nullable object must have a value", Messages())
        Assert.Equal(bias, qst.QSTHardware.GetReadBias(0))
        Assert.False(qst.Barx2G3Parameters.UseQSTADC)
    End Sub

    <Fact>
    Public Sub SinglePulseErrorRateIsTheShareOfTheTrainsPulsesThatDidNotSwitch()
        Dim form As Control = OpenForm("Single Pulse")
        Dim sp As STTRam.clsSinglePulse = Test("Single Pulse")
        SetParams(sp, "Pulse Width (us)=1", "Pulses=1000", "H Bias (Oe)=0", "TMR=1", "V Bias (mV)=20", "Averages=10")
        Find(Of CheckBox)(form, "chkCalcErrorRate").Checked = True
        TypeInto(form, "txtResetPulseAmp", "-500", "LostFocus")
        For Each mV In {350, 500}
            SetParams(sp, "Pulse Amplitude (mV)=" & mV)
            Quasi97.TestShell.RunTestNET(sp)
            AssertPercent(100 - Percent(mV, 1000), sp.colResults(0).GetResult("Error Rate (%)"), 1000)
        Next
        Assert.True(Messages() = "", Messages())
    End Sub

    <Fact>
    Public Sub WriteProbabilityRisesAcrossVcWithItsMeanAndSpreadThroughItsForm()
        Dim form As Quasi97.ucGenericTestForm = OpenForm("Write Probability")
        Dim wp As STTRam.clsWriteProb = Test("Write Probability")
        SetParams(wp, "Cycles=40", "Sweep From (mV)=320", "Sweep To (mV)=380", "Sweep Inc (mV)=10", "Pulse Width (us)=1", "H Bias (Oe)=0",
                  "Reset Field (Oe)=300", "V Bias (mV)=20", "Reset Option=Field", "Measure=RH", "RhPulsePolarity=Pos")
        Assert.Equal(0, Find(Of ComboBox)(form, "cmbtestMethod").SelectedIndex)
        Quasi97.TestShell.RunTestNET(wp)

        Dim r = wp.colResults(0), rows = r.Data.Rows.Cast(Of DataRow).ToList()
        Assert.Equal({320.0F, 330.0F, 340.0F, 350.0F, 360.0F, 370.0F, 380.0F}, rows.Select(Function(x) CSng(x(0))))
        Assert.All(rows, Sub(x) AssertPercent(Percent(CDbl(x(0)), 1000), x(1), 40))
        ' The 50 % point and its distance to the 15.9 % point (one standard deviation of a normal).
        Dim vAt As Func(Of Double, Double) = Function(pc) cell.Vc * (1 - Math.Log(1000 / -Math.Log(1 - pc / 100)) / cell.Delta)
        Assert.InRange(CDbl(r.GetResult("Mean (mV)")), vAt(50) - 5, vAt(50) + 5)
        Assert.InRange(CDbl(r.GetResult("Standard Deviation")), vAt(50) - vAt(15.87) - 7, vAt(50) - vAt(15.87) + 7)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(1), Enumerable.Range(0, 7).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))
        Assert.True(Messages() = "", Messages())

        TypeInto(form, "txtSweepInc", "0.1")
        Assert.Contains("SweepInc. 0.1 is out of range", Messages())
        Assert.Equal(10.0F, wp.SweepInc)
    End Sub

    <Fact>
    Public Sub WriteProbabilityByVSwitchRampsGivesTheCumulativeSwitchingOfBothDirections()
        Dim form As Control = OpenForm("Write Probability")
        Dim wp As STTRam.clsWriteProb = Test("Write Probability")
        SetParams(wp, "Cycles=50", "Sweep From (mV)=300", "Sweep To (mV)=420", "Sweep Inc (mV)=10", "Pulse Width (us)=1", "H Bias (Oe)=0", "V Bias (mV)=20")
        Find(Of ComboBox)(form, "cmbtestMethod").SelectedIndex = 1
        Quasi97.TestShell.RunTestNET(wp)

        ' Row k: the share of the 50 ramps (negative in column 1, positive in 2) switched by 300 + 10·k mV.
        Dim rows = wp.colResults(0).Data.Rows.Cast(Of DataRow).ToList(), h As Double = 0
        Assert.Equal(14, rows.Count)
        For k = 0 To 12
            h += Hazard(300 + 10 * k, 1000)
            Assert.Equal(300.0F + 10 * k, CSng(rows(k)(0)))
            AssertPercent(100 * (1 - Math.Exp(-h)), rows(k)(1), 50, 2)
            AssertPercent(100 * (1 - Math.Exp(-h)), rows(k)(2), 50, 2)
        Next
        Assert.True(Messages() = "", Messages())
    End Sub

    <Fact>
    Public Sub WriteProbabilityByEnduranceCountsTheFourPhaseTrainsTransitions()
        Dim form As Control = OpenForm("Write Probability")
        Dim wp As STTRam.clsWriteProb = Test("Write Probability")
        SetParams(wp, "Cycles=100", "Sweep From (mV)=320", "Sweep To (mV)=380", "Sweep Inc (mV)=10", "Pulse Width (us)=1", "H Bias (Oe)=0", "V Bias (mV)=20")
        Find(Of ComboBox)(form, "cmbtestMethod").SelectedIndex = 2
        Quasi97.TestShell.RunTestNET(wp)

        ' Each cycle writes +V, reads, writes -V, reads: with p the switching probability of one
        ' pulse, the cell returns to low (a rising comparator transition) in p/(2 - p) of the cycles.
        Dim rows = wp.colResults(0).Data.Rows.Cast(Of DataRow).ToList()
        Assert.Equal(7, rows.Count)
        For Each x In rows
            Dim p As Double = Percent(CDbl(x(0)), 1000) / 100
            AssertPercent(100 * p / (2 - p), x(1), 100, 2)
        Next
        Assert.True(Messages() = "", Messages())
    End Sub

    <Fact>
    Public Sub WriteProbabilityResetByPulseMeasuringRlKeepsEachCyclesReadingWhenCyclesExceedTheSweep()
        Dim wp As STTRam.clsWriteProb = Test("Write Probability")
        SetParams(wp, "Cycles=10", "Sweep From (mV)=330", "Sweep To (mV)=370", "Sweep Inc (mV)=20", "Pulse Width (us)=1", "H Bias (Oe)=0", "V Bias (mV)=20",
                  "Reset Option=Pulse", "Reset Pulse Amp (mV)=500", "Reset Pulse Width (us)=10", "Measure=RL", "RhPulsePolarity=Pos")
        wp.SaveRawRes = True
        Quasi97.TestShell.RunTestNET(wp)

        ' Negative pulses write low; each switch is reset by a +500 mV pulse, so the weak -330 mV
        ' pulses stay near the law's 3 % instead of finding the cell still low.
        Dim data = wp.colResults(0).Data, rows = data.Rows.Cast(Of DataRow).ToList()
        Assert.Equal(10, rows.Count)
        Assert.Equal({-330.0F, -350.0F, -370.0F}, rows.Take(3).Select(Function(x) CSng(x(0))))
        Assert.All(rows.Take(3), Sub(x) AssertPercent(Percent(CDbl(x(0)), 1000), x(1), 10))
        Assert.Equal(100.0F, CSng(rows(2)(1)))
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(c) c.ToString()), rows.Select(Function(x) CStr(x("Cycle #"))))
        For j = 0 To 2
            Dim raw = rows.Select(Function(x) CDbl(x("Res@PAmp_" & (j + 1)))).ToList()
            Assert.All(raw, Sub(v) Assert.True(Math.Abs(v - cell.Rlow) < 10 OrElse Math.Abs(v - cell.Rhigh) < 20))
            Assert.Equal(CSng(rows(j)(1)), 10.0F * raw.Where(Function(v) v < (cell.Rlow + cell.Rhigh) / 2).Count())
        Next
        Assert.True(Messages() = "", Messages())
    End Sub

    ''' <summary>
    ''' Asserts each cumulative column of Read Disturb (row k: the share of cycles switched within
    ''' (k + 0.5) time bins, the code rounding each time to its bin) against the cell holding that
    ''' column's bias, within the 99.9 % Kolmogorov band of n cycles; gives the rows where each
    ''' column passes 50 %.
    ''' </summary>
    Private Function AssertHoldLaw(ByVal r As Quasi97.ResultNet, ByVal biases() As Double, ByVal binMs As Double, ByVal n As Integer) As Integer()
        Dim band As Double = 100 * 1.95 / Math.Sqrt(n)
        Dim rows = r.Data.Rows.Cast(Of DataRow).ToList()
        For c = 0 To biases.Length - 1
            Dim expected = Enumerable.Range(0, rows.Count).Select(Function(k) 100 * (1 - Math.Exp(-Hazard(biases(c), 1000000.0 * (k + 0.5) * binMs))))
            Dim col = c + 1
            Assert.All(expected.Zip(rows, Function(e, x) e - CDbl(x(col))), Sub(d) Assert.InRange(d, -band, band))
        Next
        Return Enumerable.Range(1, biases.Length).Select(Function(col) rows.FindIndex(Function(x) CDbl(x(col)) >= 50)).ToArray()
    End Function

    <Fact>
    Public Sub ReadDisturbSwitchingTimesShortenWithTheHeldBiasAsTheCellsLawThroughItsForm()
        Dim form As Quasi97.ucGenericTestForm = OpenForm("Read Disturb")
        Dim rd As STTRam.clsReadDisturb = Test("Read Disturb")
        SetParams(rd, "Cycles=30", "Sweep From (mV)=285", "Sweep To (mV)=305", "Sweep Inc (mV)=10", "Timeout (s)=0.1", "Time Bins=100",
                  "Reset Option=Field", "Reset Field (Oe)=300", "H Bias (Oe)=0", "TMR=1", "Meas V-Bias (mV)=20", "Threshold (%)=50",
                  "Averages=1", "Measure=Rh")
        Quasi97.TestShell.RunTestNET(rd)

        Dim r = rd.colResults(0)
        Assert.Equal({"Time (ms)", "V Bias 285", "V Bias 295", "V Bias 305"}, r.Data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' Median times of the law: 21.5, 4.8 and 1.1 ms.
        Dim medians = AssertHoldLaw(r, {285, 295, 305}, 1, 30)
        Assert.Equal({0.0F, 1.0F, 2.0F}, r.GetDataColumn(0).Take(3)) ' row k: k bins of 1 ms
        Assert.True(medians(0) > medians(1) AndAlso medians(1) > medians(2), String.Join(",", medians))
        Assert.Same(r.Results, form.grdStats.DataSource)
        For c = 1 To 3
            Assert.Equal(r.GetDataColumn(c), Enumerable.Range(0, 100).Select(Function(p) CSng(form.grfdata.PeData.Y(c - 1, p))))
        Next
        Assert.True(Messages() = "", Messages())

        TypeInto(form, "txtBins", "5")
        Assert.Contains("TimeBins. 5 is out of range", Messages())
        Assert.Equal(100S, rd.TimeBins)
    End Sub

    <Fact>
    Public Sub ReadDisturbResetsByPulseThroughTheMRChannelsPulser()
        ' A tester whose pulsers reach the MR channel through the pulser splitter (what the pulser
        ' option takes from the host's PulserSplitterPresent), measuring on channel 1.
        Pulser(0).PulserSplitterON = True
        Pulser(1).PulserSplitterON = True
        qst.QSTHardware.MRChannel = 1
        Dim rd As STTRam.clsReadDisturb = Test("Read Disturb")
        SetParams(rd, "Cycles=20", "Sweep From (mV)=305", "Sweep To (mV)=305", "Sweep Inc (mV)=10", "Timeout (s)=0.02", "Time Bins=20",
                  "Reset Option=Pulse", "Pulse Amp (mV)=500", "Pulse Width (us)=10", "TMR=1", "Meas V-Bias (mV)=20", "Threshold (%)=50",
                  "Averages=1", "Measure=Rh")
        Dim p0 = New Single(3) {}
        Pulser(0).GetPhasePattern(p0(0), p0(1), p0(2), p0(3))
        qst.QSTHardware.SetBias(1, 15)
        Quasi97.TestShell.RunTestNET(rd)
        Assert.Equal(15.0F, qst.QSTHardware.GetReadBias(1)) ' the MR channel's bias put back

        AssertHoldLaw(rd.colResults(0), {305}, 1, 20)
        Dim p1 = New Single(3) {}
        Pulser(1).GetPhasePattern(p1(0), p1(1), p1(2), p1(3))
        Assert.InRange(p1(1), -501, -499)
        Assert.Equal(10.0, CDbl(Pulser(1).PhaseWidth), 2)
        Dim p0After = New Single(3) {}
        Pulser(0).GetPhasePattern(p0After(0), p0After(1), p0After(2), p0After(3))
        Assert.Equal(p0, p0After)
        Assert.True(Messages() = "", Messages())
    End Sub
End Class
