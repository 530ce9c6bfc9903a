Imports System.Reflection
Imports Xunit

' MTJ Resistance, H-Transfer and V-Transfer on the simulated cell of tester.ini. The plug-in is
' loaded as the start loads it (examples/HostRun): the tester's options made by ProgID through the
' host stand-in (two pulsers on channels 0 and 1, the QPS Splitter), STTRam.Application gets
' Initialize2 and the host makes one test object of each registered class; each test runs through
' TestShell.RunTestNET (or its form) and its results are checked against the cell: Rlow/Rhigh, a
' field above Hc+Hoff sets it high and below -Hc+Hoff low, and a voltage V held for t ns switches
' it with probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |V|/Vc))).
Public Class MeasurementTests
    Inherits PlugInBench

    ''' <summary>The output resistance of the pulser on channel 0, as the code reads it.</summary>
    Private ReadOnly Property ROut As Double
        Get
            Return CType(qst.HOptionManager.GetAddInsbyFunction("STTPulser")(0).GetHandle.Hardware, STTPulserLib.clsPulser).ROut
        End Get
    End Property

    ''' <summary>Result name of cycle (C1, C2, ...) as a number.</summary>
    Private Shared Function Cycle(ByVal r As Quasi97.ResultNet, ByVal name As String, ByVal c As Integer) As Double
        Return CDbl(r.Results.Rows.Cast(Of DataRow)().Single(Function(x) CStr(x(0)) = name)("C" & c))
    End Function

    Private Shared Sub AssertNear(ByVal expected As Double, ByVal actual As Double, ByVal tolerance As Double)
        Assert.InRange(actual, expected - tolerance, expected + tolerance)
    End Sub

    ''' <summary>
    ''' The loop of the cell on a sweep from -span by inc: the forward switch at the first point
    ''' above Hc+Hoff, the reverse one at the first point below -Hc+Hoff, and its per-cycle results.
    ''' </summary>
    Private Sub AssertLoop(ByVal r As Quasi97.ResultNet, ByVal cycles As Integer, ByVal span As Double, ByVal inc As Double, ByVal rTol As Double)
        Dim hh As Double = -span, hl As Double = span
        Do While hh <= cell.Hc + cell.Hoff : hh += inc : Loop
        Do While hl >= -cell.Hc + cell.Hoff : hl -= inc : Loop
        For c = 1 To cycles
            AssertNear(cell.Rlow, Cycle(r, "Rl (Ohm)", c), rTol * cell.Rlow)
            AssertNear(cell.Rhigh, Cycle(r, "Rh (Ohm)", c), rTol * cell.Rhigh)
            Assert.Equal(hh, Cycle(r, "Hh (Oe)", c))
            Assert.Equal(hl, Cycle(r, "Hl (Oe)", c))
            AssertNear(cell.Hc, Cycle(r, "Hc (Oe)", c), inc)
            AssertNear(cell.Hoff, Cycle(r, "Hoffs (Oe)", c), inc)
            AssertNear((cell.Rhigh - cell.Rlow) / cell.Rlow, Cycle(r, "TMR", c), 2 * rTol)
        Next
    End Sub

    <Fact>
    Public Sub MTJResistanceReadsTheStateItsFieldSetAndThe4PtContactIsThePulsersOutput()
        Dim mtj As STTRam.clsMTJRes = Test("MTJ Resistance")
        SetParams(mtj, "Cycles=3", "V Bias (mV)=40", "Field (Oe)=300")
        mtj.Measurecontact = True
        CType(Test("STTMRAM"), Quasi97.clsParameterSet).setCustomParamInteger("Pulser CH VBias 4pt Mode", 1)
        Quasi97.TestShell.RunTestNET(mtj)

        Dim r = mtj.colResults(0)
        Assert.Equal(3, r.Data.Rows.Count)
        AssertNear(cell.Rhigh, CDbl(r.GetResult("Resistance (Ohm)")), 0.001 * cell.Rhigh)
        ' The pulser drives 40 mV through its output resistance: the cell takes its share.
        AssertNear(40 * cell.Rhigh / (cell.Rhigh + ROut), CDbl(r.GetResult("Voltage (mV)")), 0.05)
        AssertNear(1000 * 40 / (cell.Rhigh + ROut), CDbl(r.GetResult("Current (uA)")), 0.05)
        AssertNear(ROut, CDbl(r.GetResult("Contact (Ohm)")), 0.5)
        Assert.Equal("", Messages())

        SetParams(mtj, "Field (Oe)=-300")
        Quasi97.TestShell.RunTestNET(mtj)
        AssertNear(cell.Rlow, CDbl(mtj.colResults(0).GetResult("Resistance (Ohm)")), 0.001 * cell.Rlow)
    End Sub

    <Fact>
    Public Sub MTJResistanceInIBiasModeDrivesTheCurrentAndReadsTheCellsVoltage()
        Dim mtj As STTRam.clsMTJRes = Test("MTJ Resistance")
        SetParams(mtj, "Bias Mode=uA", "V Bias (mV)=-40", "Field (Oe)=300")
        mtj.Measurecontact = True
        Quasi97.TestShell.RunTestNET(mtj)

        Dim r = mtj.colResults(0)
        AssertNear(cell.Rhigh, CDbl(r.GetResult("Resistance (Ohm)")), 0.001 * cell.Rhigh)
        AssertNear(-40 * cell.Rhigh / 1000, CDbl(r.GetResult("Voltage (mV)")), 0.01)
        AssertNear(-40, CDbl(r.GetResult("Current (uA)")), 0.01)
        ' The cell has no leads: the 2-point reading equals the 4-point one.
        AssertNear(0, CDbl(r.GetResult("Contact (Ohm)")), 0.5)
        Assert.True(CType(qst.HOptionManager.GetAddInsbyFunction("STTPulser")(0).GetHandle.Hardware, STTPulserLib.clsPulser).CurrentSenseMode)
    End Sub

    <Fact>
    Public Sub MTJResistanceOnAnELGChannelThroughItsFormFillsTheGridAndChartAndRefusesAveragesOutOfRange()
        Dim form = OpenForm("MTJ Resistance")
        Dim mtj As STTRam.clsMTJRes = Test("MTJ Resistance")
        Find(Of ComboBox)(form, "cmbDevice").SelectedIndex = 3 ' ELGB
        TypeInto(form, "txtField", "-300")
        TypeInto(form, "txtCycles", "4")
        Quasi97.TestShell.RunTestNET(mtj)

        Dim r = mtj.colResults(0)
        AssertNear(cell.Rlow, CDbl(r.GetResult("Resistance (Ohm)")), 0.001 * cell.Rlow)
        ' The ELG DAC's current was sought until the cell showed the bias.
        AssertNear(40, CDbl(r.GetResult("Voltage (mV)")), 1)
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(1), Enumerable.Range(0, 4).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))

        TypeInto(form, "txtAvg", "5")
        Assert.Contains("Averages. 5 is out of range: 10 .. 255; ", Messages())
        Assert.Equal(10S, mtj.Averages)
        ' Text that is no number is refused and the box shows the kept value again.
        TypeInto(form, "txtCycles", "four")
        Assert.Equal("4", Find(Of TextBox)(form, "txtCycles").Text)
    End Sub

    <Fact>
    Public Sub HTransferGivesTheCellsLoopPerCycleThroughItsFormAndRefusesCyclesOutOfRange()
        Dim form = OpenForm("H-Transfer")
        Dim ht As STTRam.clsHTransfer = Test("H-Transfer")
        TypeInto(form, "txtCycles", "2")
        TypeInto(form, "txtInc", "2")
        Quasi97.TestShell.RunTestNET(ht)

        Dim r = ht.colResults(0)
        AssertLoop(r, 2, 300, 2, 0.001)
        Assert.Equal("", Messages())
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(2), Enumerable.Range(0, r.Data.Rows.Count).Select(Function(p) CSng(form.grfdata.PeData.Y(1, p))))

        TypeInto(form, "txtCycles", "2000")
        Assert.Contains("H-Transfer: Cycles. 2000 is out of range: 1 .. 1000; ", Messages())
        Assert.Equal(2, ht.Cycles)
    End Sub

    <Fact>
    Public Sub HTransferInIBiasModeConvertsTheCapturedMicrovoltsToTheCellsLoop()
        Dim ht As STTRam.clsHTransfer = Test("H-Transfer")
        SetParams(ht, "Bias Mode=uA", "V Bias=40", "Sweep Inc (Oe)=5")
        Quasi97.TestShell.RunTestNET(ht)

        AssertNear(40, Cycle(ht.colResults(0), "I Bias (uA)", 1), 0.01)
        AssertLoop(ht.colResults(0), 1, 300, 5, 0.001)
    End Sub

    <Fact>
    Public Sub HTransferInSoftwareModeHoldsEachFieldItsDelayAndTheCellSwitchesByTheLawOfThatHold()
        Dim ht As STTRam.clsHTransfer = Test("H-Transfer")
        SetParams(ht, "Sweep From (Oe)=-200", "Sweep Inc (Oe)=5")
        ht.RunTransferInSoftwareMode = True
        ht.TransferDelayTimems = 5
        Quasi97.TestShell.RunTestNET(ht)

        ' Each field acts on the cell for the 5 ms it is held: the loop closes well short of ±Hc+Hoff.
        Dim r = ht.colResults(0)
        AssertNear(MeanSwitchingField(-200, 5, 5), Cycle(r, "Hc (Oe)", 1), 5)
        AssertNear(cell.Hoff, Cycle(r, "Hoffs (Oe)", 1), 5)
        AssertNear(cell.Rlow, Cycle(r, "Rl (Ohm)", 1), 0.001 * cell.Rlow)
        AssertNear(cell.Rhigh, Cycle(r, "Rh (Ohm)", 1), 0.001 * cell.Rhigh)
    End Sub

    ''' <summary>A transfer curve file of two cycles of a square loop: Rl 500/520, Rh 800/860, switching at +35/+45 and -45/-55 Oe.</summary>
    Private Shared Function TwoCycleLoopFile() As String
        Dim file As String = IO.Path.GetTempFileName()
        Dim lines As New List(Of String)
        For h = -100 To 100 Step 1
            Dim rows As New List(Of String) From {CStr(h)}
            For Each c In {New With {.rl = 500, .rh = 800, .up = 35, .down = -45}, New With {.rl = 520, .rh = 860, .up = 45, .down = -55}}
                rows.Add(CStr(If(h > c.up, c.rh, c.rl)))
                rows.Add(CStr(If(h < c.down, c.rl, c.rh)))
            Next
            lines.Add(String.Join(",", rows))
        Next
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    <Fact>
    Public Sub HTransferFromAFileAnalysesEachCycleOfTheCurveInTheFile()
        Dim file As String = TwoCycleLoopFile()
        Dim ht As STTRam.clsHTransfer = Test("H-Transfer")
        SetParams(ht, "Cycles=2", "Sweep From (Oe)=-100", "Curve Per Cycle=True")
        ht.RunTestCustom(file)
        IO.File.Delete(file)

        Dim r = ht.colResults(0)
        Assert.Equal("", Messages())
        Assert.Equal(201, r.Data.Rows.Count)
        Assert.Equal({500.0, 520.0}, {Cycle(r, "Rl (Ohm)", 1), Cycle(r, "Rl (Ohm)", 2)})
        Assert.Equal({800.0, 860.0}, {Cycle(r, "Rh (Ohm)", 1), Cycle(r, "Rh (Ohm)", 2)})
        Assert.Equal({36.0, 46.0}, {Cycle(r, "Hh (Oe)", 1), Cycle(r, "Hh (Oe)", 2)})
        Assert.Equal({-46.0, -56.0}, {Cycle(r, "Hl (Oe)", 1), Cycle(r, "Hl (Oe)", 2)})
        Assert.Equal({41.0, 51.0}, {Cycle(r, "Hc (Oe)", 1), Cycle(r, "Hc (Oe)", 2)})
        Assert.Equal({-5.0, -5.0}, {Cycle(r, "Hoffs (Oe)", 1), Cycle(r, "Hoffs (Oe)", 2)})
    End Sub

    <Fact>
    Public Sub RVHScanFromAFileAnalysesEachCycleOfTheCurveInTheFile()
        Dim file As String = TwoCycleLoopFile()
        Dim scan As STTRam.clsRVHScan = Test("RVHScan")
        scan.Cycles = 2
        scan.CurvePerCycle = True
        scan.RunTestCustom(file)
        IO.File.Delete(file)

        Dim r = scan.colResults(0)
        Assert.Equal("", Messages())
        Assert.Equal({500.0, 520.0}, {Cycle(r, "Rl (Ohm)", 1), Cycle(r, "Rl (Ohm)", 2)})
        Assert.Equal({800.0, 860.0}, {Cycle(r, "Rh (Ohm)", 1), Cycle(r, "Rh (Ohm)", 2)})
        Assert.Equal({41.0, 51.0}, {Cycle(r, "Hc (Oe)", 1), Cycle(r, "Hc (Oe)", 2)})
    End Sub

    <Fact>
    Public Sub VTransferAfterHTransferFindsTheSwitchVoltagesOfTheCellAndFitsEachBranchThroughItsForm()
        ' H Bias and TMR are left empty: the default parameter set links them to H-Transfer's
        ' Hoffs and TMR, which its run gives.
        Dim ht As STTRam.clsHTransfer = Test("H-Transfer")
        SetParams(ht, "Sweep Inc (Oe)=5")
        Quasi97.TestShell.RunTestNET(ht)
        Dim form = OpenForm("V-Transfer")
        Dim vt As STTRam.clsVTransfer = Test("V-Transfer")
        TypeInto(form, "txtFrom", "-500")
        TypeInto(form, "txtTo", "500")
        TypeInto(form, "txtInc", "10")
        TypeInto(form, "txtRThreshold", "50")
        TypeInto(form, "txtBiasOmit", "50")
        Assert.Null(vt.HBias)
        Quasi97.TestShell.RunTestNET(vt)

        Dim r = vt.colResults(0)
        Assert.Equal("", Messages())
        Assert.Null(vt.TMR)
        ' Held for each step (between 1 us and 1 s here), the cell switches where the law's
        ' exponent has come down to ln(t/Tau0): at 1 - ln(t/Tau0)/Delta of Vc, cell voltage being
        ' the pulser's share V·R/(R + ROut).
        Dim lowest As Double = cell.Vc * (1 - Math.Log(1000000000.0 / cell.Tau0) / cell.Delta)
        Dim highest As Double = cell.Vc * (1 - Math.Log(1000 / cell.Tau0) / cell.Delta)
        Dim rh As Double = CDbl(r.GetResult("Rh Switch Voltage (mV)")), rl As Double = CDbl(r.GetResult("Rl Switch Voltage (mV)"))
        Assert.InRange(rh * cell.Rlow / (cell.Rlow + ROut), lowest, highest + 10)
        Assert.InRange(-rl * cell.Rhigh / (cell.Rhigh + ROut), lowest, highest + 10)
        ' Each branch's current 1000·V/R against V: the low state before the Rh switch, the high
        ' one before the Rl switch.
        AssertNear(1000 / cell.Rlow, CDbl(r.GetResult("Rl Current X")), 0.001)
        AssertNear(0, CDbl(r.GetResult("Rl Current X2")), 0.000001)
        AssertNear(1000 / cell.Rhigh, CDbl(r.GetResult("Rh Current X")), 0.001)
        AssertNear(0, CDbl(r.GetResult("Rh Current X2")), 0.000001)
        Assert.Equal(1.0, CDbl(r.GetResult("Rh Current R")))
        Assert.Same(r.Results, form.grdStats.DataSource)
        Assert.Equal(r.GetDataColumn(1), Enumerable.Range(0, r.Data.Rows.Count).Select(Function(p) CSng(form.grfdata.PeData.Y(0, p))))

        TypeInto(form, "txtAvg", "500")
        Assert.Contains("Averages. 500 is out of range: 1 .. 100; ", Messages())
        Assert.Equal(10S, vt.Average)
    End Sub
End Class
