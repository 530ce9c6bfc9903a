Imports Xunit
Imports STTPulserLib

' The option's Diagnostics window (frmPulserDiag) as a user works it, on the simulated board 0
' and its cell (low: 1000 Ohm, 47.6 uA at 50 mV through the board's 50 Ohm; high: 24.4 uA).
Public Class DiagnosticsTests

    ' Opens the window and sets a static 50 mV on the output, as the DAC entry does.
    Private Shared Function DiagnosticsAt50mV(ByVal qst As Quasi97.Application) As frmPulserDiag
        ' Index 1 is test mode 1, as the DAC-entry test asserts; at 50 mV the low cell passes 1000
        ' * 50 / (1000 + 50) ≈ 47.6 uA, the current the comparator and scan tests here compare
        ' against.
        Dim diag As frmPulserDiag = OpenDiagnostics(qst)
        diag.cmbTestMode.SelectedIndex = 1
        Enter(diag.txtDirectDAC, "50")
        Return diag
    End Function

    <Fact>
    Public Sub WritingABusTestRegisterReadsBackTheSameWord()
        ' F003 hex is 61443, the same bus test register the Advanced IO csv below writes and
        ' echoes.
        Dim diag As frmPulserDiag = OpenDiagnostics(NewTester())
        Try
            diag.txtAddr.Text = "F003"
            diag.txtData.Text = "BEEF"
            Press(diag.btnSingleWrite)
            Press(diag.btnSingleRead)
            ' The label is compared as text, so the word read must show in the same four
            ' upper-case hex digits as typed.
            Assert.Equal("BEEF", diag.lblSingleRead.Text)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TestModeAndDacEntrySetTheDirectDacInMillivolts()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = DiagnosticsAt50mV(qst)
        Try
            ' The box is entered again after the helper's 50, so the asserts see only the last
            ' value.
            Enter(diag.txtDirectDAC, "120")
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            Assert.Equal(1S, pulser.TestMode)
            Assert.Equal("120", diag.txtDirectDAC.Text)
            ' The register at base + 2 holds the direct DAC as 2048 plus one count per mV: 120 mV
            ' gives 2168.
            Assert.Equal(2048 + 120, CInt(pulser.Root.GetRegWord(pulser.BaseAddress + 2)))
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ARunShowsRunningUntilItEndsOrIsAborted()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = OpenDiagnostics(qst)
        Try
            diag.cmbTestMode.SelectedIndex = 3
            Enter(diag.txtRepeatitions, "1000") ' 1000 pulses of two 1 us phases: 2 ms
            ' With continuous off, one pass is 2 ms, so the label must read running right after
            ' the press and stopped well within WaitUntil's default 3000 ms.
            Press(diag.cmdTestStart)
            Assert.Equal("Test is running...", diag.lblRunStatus.Text)
            Assert.True(WaitUntil(Function() diag.lblRunStatus.Text = "Test has stopped..."))

            ' In continuous mode the 300 ms wait spans about 150 passes of 2 ms, so a run status
            ' still true means the sequence keeps repeating.
            diag.chkRunContinuous.Checked = True
            Press(diag.cmdTestStart)
            WaitUntil(Function() False, 300) ' far past one pass
            Assert.True(OptionOf(qst, 0).Hardware.CheckRunStatus())
            ' Abort changes the label and the board's run status at once, with no wait between the
            ' press and the asserts.
            Press(diag.cmdAbortSequence)
            Assert.Equal("Sequence aborted...", diag.lblRunStatus.Text)
            Assert.False(OptionOf(qst, 0).Hardware.CheckRunStatus())
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LoadTestResultsOfASawRampGiveTheStepsWhereTheCellSwitched()
        Dim diag As frmPulserDiag = OpenDiagnostics(NewTester())
        Try
            ' 36 uA lies between the cell's 47.6 uA low and 24.4 uA high, so the comparator tells
            ' the states apart at phase 2's 50 mV read.
            Enter(diag._txtComThresh_1, "36")
            diag.cmbTestMode.SelectedIndex = 8 ' ramps from phase 3 down, then from phase 1 up, ...
            Enter(diag.txtRepeatitions, "4")
            Dim mV = {"-1000", "1000", "25", "0", "200", "50", "-200"} ' saw min, max, step; phases 0-3
            ' txtDAC is indexed from 1: boxes 1 to 3 take the saw's min, max and step, boxes 4 to
            ' 7 the four phases.
            For i As Integer = 0 To 6 : Enter(diag.txtDAC(i + 1), mV(i)) : Next
            Press(diag.cmdTestStart)
            Assert.True(WaitUntil(Function() diag.lblRunStatus.Text = "Test has stopped..."))
            ' Cleared so that after the load only the header and the records are in the list.
            diag.lstStatus.Items.Clear()

            Press(diag.cmdLoadTestResults)

            ' "#, Type, Location", then the records last first: type 1 rising (to low), 2 falling
            Dim rows = diag.lstStatus.Items.Cast(Of String)().Skip(1).Reverse().Select(Function(l) l.Split(","c).Select(Function(x) CInt(x)).ToArray()).ToArray()
            ' One record for each of the four repetitions.
            Assert.Equal(4, rows.Length)
            ' From phase 3's -200 mV down to -1000 mV in 25 mV steps is (1000 - 200) / 25 + 1 = 33
            ' points, all without a switch.
            Assert.Equal({0, 0, 33}, rows(0)) ' low already: no switch down to -1000 mV, 33 steps
            For r As Integer = 1 To 3
                ' Later ramps alternate direction, so rows 1 and 3 are falling (type 2) and row 2
                ' rising (type 1).
                Assert.Equal(If(r Mod 2 = 1, 2, 1), rows(r)(1))
                ' 1 us pulses of 200 + 25n mV: p < 0.001 up to n = 4 (300 mV), > 0.99 by n = 7
                Assert.InRange(rows(r)(2), 5, 7)
            Next
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ComparatorOutIsTheCellCurrentAgainstTheThreshold()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = DiagnosticsAt50mV(qst)
        Try
            Enter(diag._txtComThresh_1, "36")
            Press(diag.cmdGetCompOut)
            ' At 50 mV the low cell passes 47.6 uA, above the 36 uA threshold, so the comparator
            ' gives 1.
            Assert.Equal("1", diag.lblGetCompOut.Text)
            Enter(diag._txtComThresh_1, "abc") ' not a number: the box shows the threshold again
            Assert.Equal("36", diag._txtComThresh_1.Text)
            ' A field of 200 sets the cell high; its 24.4 uA is below 36, so the comparator now
            ' gives 0.
            qst.QSTHardware.SetField(0, 200)
            Press(diag.cmdGetCompOut)
            Assert.Equal("0", diag.lblGetCompOut.Text)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ThresholdScanFindsTheCellCurrent()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = DiagnosticsAt50mV(qst)
        Try
            diag.cmbScanMode.SelectedIndex = 2 ' comparator threshold, downward
            Press(diag.cmdScanThr)
            ' The result is in uA: 1000 * 50 / (Rlow + 50), 47.6 for a 1000 Ohm cell, within 1 uA.
            Assert.Equal(1000 * 50 / (qst.Tester.Cell.Rlow + 50), CDbl(diag.txtScanResult.Text), 1)
            diag.chkFBRes.Checked = True ' the increased range, with its own comparator calibration
            ' At 5 mV the current is a tenth, 1000 * 5 / 1050 ≈ 4.76 uA, still to be found within
            ' 1 uA.
            Enter(diag.txtDirectDAC, "5")
            Press(diag.cmdScanThr)
            Assert.Equal(1000 * 5 / (qst.Tester.Cell.Rlow + 50), CDbl(diag.txtScanResult.Text), 1)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ADownwardScanThatFindsNoChangeEndsWithTheThresholdRestored()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = DiagnosticsAt50mV(qst)
        Try
            Enter(diag.txtDirectDAC, "600") ' writes high; 293 uA, above every threshold code
            diag.cmbScanMode.SelectedIndex = 2
            Press(diag.cmdScanThr)
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            ' No threshold changed the comparator, so the hex result is "-" and register base + 35
            ' holds &HFFF (4095).
            Assert.Equal("-", diag.txtScanResHex.Text)
            Assert.Equal(&HFFF, CInt(pulser.Root.GetRegWord(pulser.BaseAddress + 35)))
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AverageScanShowsTheDistributionOfTheScannedThreshold()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = DiagnosticsAt50mV(qst)
        Try
            diag.cmbScanMode.SelectedIndex = 2
            diag._txtComThresh_2.Text = "100" ' uA, the scans start there and go down
            diag.txtRepeatSamples.Text = "10"
            ' Ten scans from 100 uA downward feed the distribution window opened by the press.
            Press(diag.cmdScanAVG)

            Dim distr As frmDistr = Opened(Of frmDistr)()
            Dim uA As Double = 1000 * 50 / (qst.Tester.Cell.Rlow + 50)
            Assert.Equal(uA, CDbl(distr.txtAverage.Text), 1)
            Assert.Equal(uA, CDbl(distr.txtMin.Text), 1)
            ' The tenth sample is plotted at x = 10 with the threshold it found as y.
            Assert.Equal(10.0, distr.grfData.PeData.X(0, 9))
            Assert.Equal(uA, distr.grfData.PeData.Y(0, 9), 1)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TimingSetThenGetShowsTheWrittenTimes()
        Dim diag As frmPulserDiag = OpenDiagnostics(NewTester())
        Try
            ' All five boxes are in ns.
            Dim boxes = {diag.txtT2, diag.txtT3, diag.txtTComp, diag.txtT4, diag.txtT5}
            Dim ns = {"100", "200", "50", "40", "500"}
            For i As Integer = 0 To 4 : boxes(i).Text = ns(i) : Next
            Press(diag.bSetTiming)
            ' Blanked so the values after Get can only come from the board.
            For Each b In boxes : b.Text = "" : Next
            Press(diag.bGetTiming)
            Assert.Equal(ns, boxes.Select(Function(b) b.Text))
            ' T2's 100 ns in 5 ns counts is 20, shown as 0x0014.
            Assert.Equal("0x0014", diag.txtHexT2.Text) ' 5 ns counts
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AdvancedIOScriptRunsTheRowsOfACsvOnTheBoard()
        Dim diag As frmPulserDiag = OpenDiagnostics(NewTester())
        Dim csv As String = IO.Path.GetTempFileName()
        ' Rows are address, two flags, data and a label: 61442 and 61443 are F002 and F003; 21845
        ' is 5555 hex and 10794 is 2A2A.
        IO.File.WriteAllLines(csv, {"61442,False,False,21845,bus test 0", "61443,False,False,10794,bus test 1",
                                    "61443,True,False,0,echo", "61442,True,True,1,burst"})
        Try
            Press(diag.cmdAdvancedIO)
            Dim aio As frmAdvancedIO = Opened(Of frmAdvancedIO)()
            Assert.Equal(0S, aio.ReadIOInstr(csv)) ' what Open does with the chosen file
            Press(aio.cmdRun)
            ' Reversed into run order: the echo of F003 gives back the 2A2A the second row wrote,
            ' and the burst of F002 with data 1 gives reads numbered 0 and 1 of 5555.
            Dim lines = aio.lstResult.Items.Cast(Of String)().Reverse().ToArray()
            Assert.Equal("SR 61443 [echo] = 2A2A", lines(3))
            Assert.Equal({"0) BR 61442 [burst] = 5555", "1) BR 61442 [burst] = 5555"}, lines.Skip(4).Take(2))
            Assert.StartsWith("DONE", lines.Last())
            aio.Close()
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DacCalibrationWithTheMetersManualEntryFitsTheBoardsDac()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = OpenDiagnostics(qst)
        Try
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            pulser.EESPI.EESetField(EEPROM.eVCalGain, "3") ' a wrong calibration
            pulser.DACOffset = 100
            ' Each point the calibration asks for is answered by the meter helper, which types
            ' board 0's OutputMV and presses Submit whenever txtUserVal is enabled.
            diag.txtNumSteps.Text = "5"
            ReadingTheMeter(qst, diag, Sub() Press(diag.cmdCalibrate))
            ' The fit replaces both the wrong gain of 3 and the offset of 100: gain to 4 decimals,
            ' offset to 2.
            Assert.Equal(qst.Tester.Boards(0).DacGain, CDbl(pulser.EESPI.EEGetField(EEPROM.eVCalGain)), 4)
            Assert.Equal(qst.Tester.Boards(0).DacOffset(0), pulser.DACOffset, 2)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ComparatorCalibrationWithoutAMeterFitsTheBoardsComparator()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = OpenDiagnostics(qst)
        Try
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            ' Without a meter the current comes from a resistance the user types, answered here
            ' with Rlow.
            diag.chkCalnoDMM.Checked = True
            diag.txtCompSteps.Text = "20" ' the first and last points within 128 codes of the threshold's ends
            ' The resistance asked for is the cell's, which the current runs through.
            AnsweringInputBox("SttPulserLib", qst.Tester.Cell.Rlow.ToString(), Sub() Press(diag.cmdCalibrateComp))
            Dim offs, gain As Single
            ' Offset and gain come back through the two arguments.
            pulser.GetCompDACoffs(offs, gain)
            ' The gain is compared to the board's for the gain selection the pulser has, to 1
            ' decimal; the offset to 0 decimals.
            Assert.Equal(qst.Tester.Boards(0).CompGain(0, pulser.CompGainSelecT), gain, 1)
            Assert.Equal(qst.Tester.Boards(0).CompOffset, offs, 0)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VerifyCalFitsTheOutputAgainstTheMeterAndWritesItsCsv()
        Dim qst = NewTester()
        Dim diag As frmPulserDiag = OpenDiagnostics(qst)
        Try
            ' Four steps give DAC codes 819, 1638, 2457 and 3276.
            diag.txtNumSteps.Text = "4"
            diag.chkVerify.Checked = True
            ReadingTheMeter(qst, diag, Sub() Press(diag.cmdCalibrate))
            ' Set and metered outputs agree, so the verify fit gives a gain of 1.
            Assert.Equal("0 Gain = 1.00000", diag.lstStatus.Items(2))
            ' The file name starts with 11476, the serial in field 0 of board 0's SPI EEPROM.
            Dim csv = IO.File.ReadAllLines(IO.Path.Combine(AppDataPath, "Files", "11476 Calibration.csv"))
            ' Each row pairs the value set with the value metered, both the code minus 2048: 819 -
            ' 2048 = -1229.
            Assert.Equal({"-1229,-1229", "-410,-410", "409,409", "1228,1228"}, csv) ' codes 819 * 1..4
        Finally
            diag.Close()
        End Try
    End Sub
End Class
