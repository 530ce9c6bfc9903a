Imports Xunit
Imports STTPulserLib

' The pulser options as the host makes them (HOptionManager.AddModule by ProgID, one per channel
' with its board serial), on the simulated tester's boards and MTJ cell; the pulser API as the
' plug-ins call it.
Public Class PulserOptionTests

    <Fact>
    Public Sub EachOptionFindsTheBoardOfItsSerialAndDetectAllNewListsBoth()
        Dim qst = NewTester()
        For ch As Short = 0 To 1
            Dim opt As clsHOption = OptionOf(qst, ch)
            Assert.Equal(0S, opt.Status()) ' present, not suspended
            Assert.Equal(qst.Tester.Settings("Pulser" & ch & "Serial"), opt.Hardware.SerialNumber)
            Assert.Equal(ch, opt.Hardware.AssignedChannel)
        Next

        Dim serials(0) As String
        OptionOf(qst, 0).DetectAllNew(serials)
        Assert.Equal({"1", "2"}, serials.Skip(1))
    End Sub

    <Fact>
    Public Sub InCurrentSenseModeThePulserTakesTheHostBiasOfItsOwnChannel()
        Dim qst = NewTester()
        Dim pulser As clsPulser = OptionOf(qst, 1).Hardware
        pulser.CurrentSenseMode = True

        qst.QSTHardware.SetBias(1, 100.4F)
        qst.QSTHardware.SetBias(0, 100.4F)

        Assert.Equal(2048 + 100, CInt(pulser.Root.GetRegWord(pulser.BaseAddress + 2))) ' its DAC: 1 count per mV over 2048
        Assert.Equal(100.0F, qst.QSTHardware.GetBias(1)) ' read back as the pulser set it
        Assert.Equal(100.4F, qst.QSTHardware.GetBias(0)) ' another channel's stays the host's
    End Sub

    <Fact>
    Public Sub ReadResistanceGivesTheCellsResistanceInVoltageAndCurrentBias()
        Dim qst = NewTester()
        Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
        pulser.CurrentSenseMode = True ' the pulser drives 50 mV, the host senses the current
        qst.QSTHardware.SetBias(0, 50)
        Assert.Equal(qst.Tester.Cell.Rlow, pulser.ReadResistance(1), 2)

        qst.QSTHardware.SetField(0, 200) ' beyond Hc + Hoff: high
        Assert.Equal(qst.Tester.Cell.Rhigh, pulser.ReadResistance(1), 2)

        pulser.CurrentSenseMode = False ' the host's current (mA) through the board
        qst.QSTHardware.SetBias(0, 0.02F)
        Assert.Equal(qst.Tester.Cell.Rhigh, pulser.ReadResistance(1), 2)
    End Sub

    ' One two-phase pulse of mV for 1 us, as the plug-ins' DoPulse gives it.
    Private Shared Sub Pulse(ByVal pulser As clsPulser, ByVal mV As Single)
        pulser.AbortSequence()
        pulser.PhaseWidth = 1
        pulser.TestMode = 3
        pulser.Repeatitions = 1
        pulser.SetPhasePattern(0, mV, 0, 0)
        pulser.ContinuousMode = 0
        pulser.StartSequence()
        Assert.True(WaitUntil(Function() Not pulser.CheckRunStatus()))
        pulser.TestMode = 1
    End Sub

    <Fact>
    Public Sub APulseBeyondVcWritesTheCellByItsSignAndOneFarBelowDoesNot()
        Dim qst = NewTester()
        Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
        pulser.CurrentSenseMode = True
        qst.QSTHardware.SetBias(0, 50)

        Pulse(pulser, 500)
        Assert.Equal(qst.Tester.Cell.Rhigh, pulser.ReadResistance(1), 2)
        Pulse(pulser, -250) ' exp(-60 * (1 - 250/400)) * 1000 ns / 1 ns: p = 2e-7
        Assert.Equal(qst.Tester.Cell.Rhigh, pulser.ReadResistance(1), 2)
        Pulse(pulser, -500)
        Assert.Equal(qst.Tester.Cell.Rlow, pulser.ReadResistance(1), 2)
    End Sub

    <Fact>
    Public Sub FourPhaseTestCountsTheComparatorTransitionsOfEachWrite()
        Dim qst = NewTester()
        Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
        pulser.ComparatorThreshold(1) = 36 ' uA, between the cell's 47.6 (low) and 24.4 (high) at 50 mV
        pulser.AbortSequence()
        pulser.PhaseWidth = 1
        pulser.Repeatitions = 10
        pulser.SetPhasePattern(0, 500, 50, -500) ' write high, read, write low
        pulser.TestMode = 7
        pulser.StartSequenceNew(0) ' the comparator starts as 0 (high)
        Assert.True(WaitUntil(Function() Not pulser.CheckRunStatus()))

        Dim rising, falling As Integer
        pulser.LoadTransitionCounters(rising, falling)
        Assert.Equal(10, rising) ' every -500 mV write to low
        Assert.Equal(9, falling) ' every later +500 mV write to high
    End Sub

    <Fact>
    Public Sub AReadErrorNamesTheFunctionThatFailed()
        Dim qst = NewTester()
        Dim opt As clsHOption = OptionOf(qst, 0)
        Dim pulser As clsPulser = opt.Hardware
        opt.Dispose() ' the host let go of it
        Dim out As New IO.StringWriter
        Dim old As IO.TextWriter = Console.Out
        Console.SetOut(out)
        Try
            Assert.Equal(0.0F, pulser.ReadResistance(1))
        Finally
            Console.SetOut(old)
        End Try
        Assert.StartsWith("[STTPulserLib] [ReadResistance] ", out.ToString())
    End Sub
End Class
