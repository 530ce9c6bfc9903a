' Runs an endurance test on an MTJ device. The device is cycled in blocks by driving a pulser with
' an Rl/Rh phase pattern under a set bias field, and after each block a user-chosen list of other
' tests is rerun and one value is read from each. GenerateRunTestArray sets the block sizes,
' either as a geometric sweep or as a semicolon list, capped by MaxIterations. In RunTest,
' RunStress does the cycling and restores the hardware, RunAllTests runs the fail-on tests with
' logging muted, and TestMyResultsNew checks each value and its drift from the first reading.
' Settings and the fail-on list persist to the STT_Endurance table, one row per fail-on entry.
Option Explicit On

Imports Quasi97
Imports QPSSplitLib
Imports STTPulserLib
Imports System.Data.OleDb
Imports System.Drawing

Public Class clsEnduranceTest
    Inherits clsQSTTestNET
    ''' <summary>
    ''' Connection set by SetDBase through GenericSetDBase and opened only for the duration of
    ''' RestoreParameters, StoreParameters and RemoveRecord; each of those returns early or does
    ''' nothing useful while it is Nothing.
    ''' </summary>
    Dim DBptr As OleDbConnection
    Const ERRModID = "clsEnduranceTest: "
    Const MyTableName As String = "STT_Endurance"
    Public TestChartOptions As ChartOptions
    ''' <summary>
    ''' Per-entry readings taken at the pre-cycling step of RunTest; every later delta is measured
    ''' against these, so they must be filled before any delta is computed.
    ''' </summary>
    Dim BaseVals() As Single
    ''' <summary>
    ''' Most recent resistance from MeasureQSTRes, handed to FailOnValue for every fail-on entry on
    ''' that step.
    ''' </summary>
    Dim LastResistanceReading As Single
    Const MAXESDTESTRESULTS As Int16 = 1
    Const MaxNumberofSubsets As Int16 = 5
    Public Shared SharedTestID As String = "Endurance"

    ''' <summary>
    ''' Raised once per run after the result table and its columns are built and just before the
    ''' first reading, so listeners can prepare for incoming rows.
    ''' </summary>
    Public Event StartingThetest()

    Public Property MaxIterations As Double
        Get
            Return mvarMaxIterations
        End Get
        Set(value As Double)
            ' Values below 1 are silently ignored, so the previous cap stays in force; a cap of 0
            ' is only reachable by loading it from the database.
            If value >= 1 Then
                mvarMaxIterations = value
            End If
        End Set
    End Property


    Public Property HBias As Single
        Get
            Return mvarHBias
        End Get
        Set(value As Single)
            ' The bias field must lie within the hardware's field range; an out-of-range value
            ' leaves the old bias unchanged.
            If ValidateItem(value, TestID & ": ResetField", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then
                mvarHBias = value
            End If
        End Set
    End Property
    Public Property PlotAllTests() As Boolean
        Get
            Return _PlotAllTests
        End Get
        Set(value As Boolean)
            _PlotAllTests = value
        End Set
    End Property

    Public Property DiscreteSw() As Boolean
        Get
            Return _DiscreteSw
        End Get
        Set(value As Boolean)
            _DiscreteSw = value
        End Set
    End Property

    Public Property DiscreteVals() As String
        Get
            Return mvarDiscreteVals
        End Get
        Set(value As String)
            mvarDiscreteVals = value
        End Set
    End Property

    Public Property RlPulseAmp() As Single
        Get
            Return mvarRlPulse
        End Get
        Set(value As Single)
            ' Invalid amplitudes are dropped without changing the stored value, matching every
            ' other validated setter in this class.
            If ValidatePulseAmp(value, "Rl Pulse Amp") Then mvarRlPulse = value
        End Set
    End Property

    Public Property RhPulseAmp() As Single
        Get
            Return mvarRhPulse
        End Get
        Set(value As Single)
            If ValidatePulseAmp(value, "Rh Pulse Amp") Then mvarRhPulse = value
        End Set
    End Property
    Public Property PulseWidth() As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(value As Single)
            ' Bounds come from the MR channel's pulser, so the accepted range depends on which
            ' channel is active when the value is set.
            If ValidateItem(value, "Pulse Width", Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth) Then mvarPulseWidth = value
        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            Return mvarSweepTo
        End Get
        Set(value As Single)
            ' The upper bound is the pulser's maximum repetitions, the same cap
            ' GenerateRunTestArray applies to each discrete value.
            If ValidateItem(value, "Sweep To", 1, Pulsers(qst.QSTHardware.MRChannel).MaxRepetitions) Then mvarSweepTo = value
        End Set
    End Property
    Public Property SweepInc() As Single
        Get
            Return mvarSweepInc
        End Get
        Set(value As Single)
            ' Used as the ratio of a geometric sweep; a value of 1 gives equal steps that repeat
            ' until MaxIterations is reached.
            If ValidateItem(value, " Sweep Inc", 1, 1000) Then mvarSweepInc = value
        End Set
    End Property
    Public Property SweepFrom() As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(value As Single)
            If ValidateItem(value, " Sweep From", 1, 1000000) Then mvarSweepFrom = value
        End Set
    End Property



    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            ' True only when the tester hardware is present but either the Barx2G3 parameters or a
            ' pulser are missing; with no hardware at all the test reports itself as available.
            TestNotAvailable = qst.QSTHardware.Present And ((Not qst.Barx2G3Parameters.Present) Or (Not PulserPresent))
        End Get
    End Property

    Private mvarDiscreteVals As String = ""
    Private mvarSweepFrom As Single
    Private mvarSweepTo As Single
    Private mvarSweepInc As Single

    Private mvarTestAt As String
    Private mvarRlPulse As Single
    Private mvarRhPulse As Single
    Private mvarPulseWidth As Single
    Private mvarHBias As Single
    Private mvarMaxIterations As Double

    Public FailOnParams As New List(Of FailOnParam)

    Private _PlotAllTests As Boolean
    Private _DiscreteSw As Boolean = False

    ''' <summary>
    ''' Cycles the device NumofIter times and returns the count to add to the running total. The
    ''' Finally block assigns NumofIter as the return value last, so the caller receives the
    ''' requested count even after an abort, an exception or a skipped pulse.
    ''' </summary>
    Private Function RunStress(ByRef chan As Int16, ByRef NumofIter As Single) As Single
        Dim tdx As Single
        Dim SavedField As Single
        Dim SavedSenseMode As Boolean
        Dim StateSaved As Boolean = False

        Dim BiasTimer As New CStopWatchMM
        Dim VoltTimer As New CStopWatchMM
        Dim ParamLoopTimer As New CStopWatchMM
        Dim SavedReadBias(1) As Single
        Dim SavedTestMode(1) As Int16

        Try
            ' make sure the test is enabled before continuing
            If NumofIter = 0 Then Exit Try
            ' In dual-channel mode no pulses are sent; StateSaved stays False, so the Finally
            ' block restores nothing and only returns the requested count.
            If qst.QSTHardware.DualChanMode Then
                RunStress = NumofIter
                Exit Try
            End If
            ' Set before any hardware state is changed, so the Finally block restores only what
            ' was actually saved.
            StateSaved = True

            If IsMultiPulsers Then
                SavedTestMode(0) = Pulsers(0).TestMode
                SavedTestMode(1) = Pulsers(1).TestMode
            Else
                SavedTestMode(0) = Pulsers(chan).TestMode            'Remember the test mode
            End If

            ' Test modes and read biases are captured for both pulsers when two are fitted, and
            ' only for chan otherwise, mirroring the restore in the Finally block.
            BiasTimer.Reset()
            If IsMultiPulsers Then
                SavedReadBias(0) = qst.QSTHardware.GetReadBias(0)
                SavedReadBias(1) = qst.QSTHardware.GetReadBias(1)
            Else
                SavedReadBias(0) = qst.QSTHardware.GetReadBias(chan)
            End If

            ' The bias field goes through QPSSplit when that object exists, otherwise through
            ' hardware field channel 0; the same choice is made when the saved field is put back.
            If Not QPSSplit Is Nothing Then
                'Qpssplit Present
                SavedField = QPSSplit.GetField()
                QPSSplit.SetField(mvarHBias)
            Else
                SavedField = qst.QSTHardware.GetField(0)
                qst.QSTHardware.SetField(0, mvarHBias)
            End If
            ' The sense mode is read from the pulser selected by MRChannel Mod 2. If it is off,
            ' GVBiasMode(True) turns it on for the stress and the Finally block turns it off
            ' again.
            SavedSenseMode = Pulsers(qst.QSTHardware.MRChannel Mod 2).CurrentSenseMode
            If SavedSenseMode = False Then GVBiasMode(True)


            'Make sure its a valid paramter
            If mvarPulseWidth <= Pulsers(chan).MaxPulseWidth Then
                ' Both pulsers are driven with identical settings only when two are fitted and
                ' both channels are captured; otherwise only chan's pulser is cycled.
                If IsMultiPulsers And qst.QuasiParameters.CaptureBothChannels Then

                    Pulsers(0).PhaseWidth = mvarPulseWidth
                    Pulsers(1).PhaseWidth = mvarPulseWidth
                    Pulsers(0).TestMode = (clsPulser.iTestMode.XXTSS)
                    Pulsers(1).TestMode = (clsPulser.iTestMode.XXTSS)
                    Pulsers(0).Repeatitions = NumofIter
                    Pulsers(1).Repeatitions = NumofIter
                    ' The four-phase pattern is Rl, 0, Rh, 0, so one repetition lasts four pulse
                    ' widths; the progress estimate and the final wait both rely on this.
                    Pulsers(0).SetPhasePattern(mvarRlPulse, 0, mvarRhPulse, 0)
                    Pulsers(1).SetPhasePattern(mvarRlPulse, 0, mvarRhPulse, 0)

                    Pulsers(0).StartSequence()
                    Pulsers(1).StartSequence()
                    VoltTimer.Reset()
                    QSTStat = "Cycling MTJ (" & NumofIter & ") ..."

                    ' Pulse width is in microseconds, so dividing by 1000 converts it; one pulse
                    ' width is waited out before the run status is polled.
                    tdx = mvarPulseWidth / 1000
                    BiasTimer.Wait(tdx)

                    ' Loops until either pulser stops or an abort is flagged. The body updates the
                    ' status text at most every 250 ms and calls DoEvents so the UI, and through
                    ' it the abort flag, can react.
                    While Pulsers(0).CheckRunStatus And Pulsers(1).CheckRunStatus And Not AbortTest
                        If ParamLoopTimer.ElapsedTimems > 250 Then
                            ' Estimated cycles done is elapsed ms divided by 4 × width / 1000.
                            ' With a width of 10 µs one cycle takes 0.04 ms, so 400 ms elapsed
                            ' shows 10000.
                            QSTStat = "Cycling MTJ (" & Math.Round(VoltTimer.ElapsedTimems / ((4.0 * mvarPulseWidth) / 1000), 0) & " of " & NumofIter & ") ..."
                            ParamLoopTimer.Reset()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End While
                    ' Four pulse widths, one full repetition, are waited out before the sequences
                    ' are aborted, so the last repetition can finish.
                    tdx = mvarPulseWidth * 4.0F / 1000
                    BiasTimer.Wait(tdx)
                    Pulsers(0).AbortSequence()
                    Pulsers(1).AbortSequence()
                    RunStress = 0
                Else
                    Pulsers(chan).PhaseWidth = mvarPulseWidth
                    Pulsers(chan).TestMode = (clsPulser.iTestMode.XXTSS)
                    Pulsers(chan).Repeatitions = NumofIter
                    Pulsers(chan).SetPhasePattern(mvarRlPulse, 0, mvarRhPulse, 0)

                    Pulsers(chan).StartSequence()
                    VoltTimer.Reset()
                    QSTStat = "Cycling MTJ (" & NumofIter & ") ..."

                    tdx = mvarPulseWidth / 1000
                    BiasTimer.Wait(tdx)

                    ' Same polling loop as the two-pulser branch, driven only by chan's run
                    ' status.
                    While Pulsers(chan).CheckRunStatus And Not AbortTest
                        If ParamLoopTimer.ElapsedTimems > 250 Then
                            QSTStat = "Cycling MTJ (" & Math.Round(VoltTimer.ElapsedTimems / ((4.0 * mvarPulseWidth) / 1000), 0) & " of " & NumofIter & ") ..."
                            ParamLoopTimer.Reset()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End While
                    tdx = mvarPulseWidth * 4.0F / 1000
                    BiasTimer.Wait(tdx)
                    Pulsers(chan).AbortSequence()
                    RunStress = 0
                End If
            End If          ' Pulse Width Validated
        Catch ex As Exception
            ExceptionHandler("RunStress", ex, "clsEndurnace.vb")

        Finally
            If StateSaved Then
                ' Undoes the sense-mode switch only when this call made it.
                If SavedSenseMode = False Then GVBiasMode(False)

                'restore the read biases and test modes
                If IsMultiPulsers Then
                    qst.QSTHardware.SetBias(0, SavedReadBias(0))
                    qst.QSTHardware.SetBias(1, SavedReadBias(1))
                    Pulsers(0).TestMode = SavedTestMode(0)
                    Pulsers(1).TestMode = SavedTestMode(1)
                Else
                    ' The single-pulser restore writes the bias to MRChannel, while the value was
                    ' read from chan; the two match only when chan is MRChannel, as it is when
                    ' called from RunTest.
                    qst.QSTHardware.SetBias(qst.QSTHardware.MRChannel, SavedReadBias(0))
                    Pulsers(chan).TestMode = SavedTestMode(0)
                End If

                ' One pulse width is waited before the saved field is put back.
                GTimer.Wait(mvarPulseWidth / 1000)
                If Not QPSSplit Is Nothing Then
                    'Qpssplit Present
                    QPSSplit.SetField(SavedField)
                Else
                    qst.QSTHardware.SetField(0, SavedField)
                End If
            End If
            QSTStat = ""
            RunStress = NumofIter
        End Try

    End Function
    Public Sub New()
        MyBase.New()
        ' The chart increments are starting values; RestoreParameters later loads the saved chart
        ' options for the setup.
        TestChartOptions = New ChartOptions()
        TestChartOptions.GoodXIncrement = 0.1
        TestChartOptions.GoodYIncrement = 100
        DiscreteSw = False
        Try
            ' Each entry binds a display label to the property named in the second argument; these
            ' names must match the property names exactly. The type is taken from the property's
            ' current value.
            colParameters.Add(New clsTestParam("Sweep From", "SweepFrom", Me, SweepFrom.GetType, True))
            colParameters.Add(New clsTestParam("Sweep To", "SweepTo", Me, SweepTo.GetType, True))
            colParameters.Add(New clsTestParam("Sweep Inc", "SweepInc", Me, SweepInc.GetType, True))
            colParameters.Add(New clsTestParam("Rh Pulse Amp (mV)", "RhPulseAmp", Me, RhPulseAmp.GetType, True, True))
            colParameters.Add(New clsTestParam("Rl Pulse Amp (mV)", "RlPulseAmp", Me, RlPulseAmp.GetType, True, True))
            colParameters.Add(New clsTestParam("HBias (Oe)", "HBias", Me, HBias.GetType, True, True))
            colParameters.Add(New clsTestParam("Max Iterations", "MaxIterations", Me, MaxIterations.GetType, True, True))
            colParameters.Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True, True))
            colParameters.Add(New clsTestParam("Discrete", "DiscreteSw", Me, DiscreteSw.GetType))
            colParameters.Add(New clsTestParam("Discrete String", "DiscreteVals", Me, DiscreteVals.GetType))
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Marks an entry's DeltaFailed whenever its delta exceeds eDelta. The flag is never cleared,
    ''' so it stays set across later steps. Then, in list order, the first entry with eStop set that
    ''' breaks a limit decides the result: the delta is checked before the minimum, and the minimum
    ''' before the maximum. Entries without eStop are flagged but never stop the run. Returns ""
    ''' when nothing fails.
    ''' </summary>
    Public Function TestMyResultsNew(ByRef MeasVals As List(Of MeasItem)) As String
        Dim idx As Integer
        ' Indexes MeasVals and FailOnParams in step, so both lists must hold the same number of
        ' entries; RunTest builds MeasVals with one item per fail-on entry.
        For idx = 0 To FailOnParams.Count - 1
            If MeasVals(idx).DeltaVal > FailOnParams(idx).eDelta Then MeasVals(idx).DeltaFailed = True
        Next
        For idx = 0 To FailOnParams.Count - 1
            If FailOnParams(idx).eStop Then
                If MeasVals(idx).DeltaVal > FailOnParams(idx).eDelta Then
                    Return FailOnParams(idx).eResult() & " Delta"
                ElseIf FailOnParams(idx).eMin > MeasVals(idx).Value Then
                    Return FailOnParams(idx).eResult() & " Min"
                ElseIf MeasVals(idx).Value > FailOnParams(idx).eMax Then
                    Return FailOnParams(idx).eResult() & " Max"
                End If
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Fills RunSequence with the cycle counts for each stress block and returns their sum in
    ''' TotalTime. Returns 0 on success, 1 on an invalid or unparsable value or an exception, and 10
    ''' when no block was produced.
    ''' </summary>
    Private Function GenerateRunTestArray(ByRef RunSequence() As Single, ByRef TotalTime As Single) As Int32
        Dim RunSequenceAL As New ArrayList
        Dim MRmax As Single
        Dim sweepVal As Single
        Dim idx As Int32

        Try
            MRmax = Pulsers(qst.QSTHardware.MRChannel).MaxRepetitions
            TotalTime = 0
            RunSequenceAL.Clear()

            If DiscreteSw Then
                ' Values are separated by ';' and parsed with Single.Parse, so an empty entry,
                ' such as a trailing separator or an empty string, throws and the catch returns 1.
                Dim DiscreteVals = mvarDiscreteVals.Split(";"c)
                For idx = 0 To UBound(DiscreteVals)
                    ' The cap is checked before each value is added, so the last value kept can
                    ' push the total past MaxIterations. With the list "100;500;1000" and a cap of
                    ' 550, the first two values are kept, totalling 600.
                    If TotalTime >= MaxIterations Then
                        Exit For
                    Else
                        Dim tmp As Single = Single.Parse(DiscreteVals(idx))
                        ' A value outside 1 to the pulser's maximum repetitions aborts the whole
                        ' sequence instead of skipping that value.
                        If ValidateItem(tmp, "Discrete Sweep Value", 1, MRmax) Then
                            RunSequenceAL.Add(tmp)
                            TotalTime = TotalTime + tmp
                        Else
                            Return 1
                        End If
                    End If
                Next
            Else
                ' clean up parameters before adding to array
                sweepVal = mvarSweepFrom
                idx = 0
                ' Blocks grow geometrically as SweepFrom × SweepInc^idx. With From 10, Inc 10, To
                ' 1000 and a large cap the blocks are 10, 100, 1000, totalling 1110. With Inc 1,
                ' From 100 and a cap of 1000 there are ten blocks of 100.
                While mvarSweepFrom * (Math.Pow(mvarSweepInc, idx)) <= mvarSweepTo And
                  TotalTime < MaxIterations
                    RunSequenceAL.Add(CSng(mvarSweepFrom * (Math.Pow(mvarSweepInc, idx))))
                    TotalTime = TotalTime + (mvarSweepFrom * (Math.Pow(mvarSweepInc, idx)))
                    idx += 1
                End While
            End If
            ' Reached in sweep mode when SweepFrom is already above SweepTo or MaxIterations is
            ' not positive, and in discrete mode when the cap is not positive.
            If RunSequenceAL.Count = 0 Then
                gUserMSGBox("You must specify the discrete parameters", vbOKOnly, "STTRAM")
                Return 10
            End If
            RunSequence = CType(RunSequenceAL.ToArray(GetType(Single)), Single())
            GenerateRunTestArray = 0
        Catch ex As Exception
            ExceptionHandler("GenerateRunTestArray", ex, ERRModID)
            GenerateRunTestArray = 1
        End Try


    End Function
    ''' <summary>
    ''' Reports whether any fail-on entry depends on the given test, which tells the caller that
    ''' this test has an action pending on it.
    ''' </summary>
    Public Overrides Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        For idx As Int32 = 0 To FailOnParams.Count - 1
            If FailOnParams(idx).eTest = TestUniqueKey Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' First re-resolves every entry's test key from its stored name and setup, since keys can
    ''' change when the test list is rebuilt. Then, for a non-empty key, entries using that key are
    ''' removed when Substitute is empty or redirected to Substitute otherwise. The list is saved
    ''' only if something changed.
    ''' </summary>
    Public Overrides Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)
        Dim idx As Integer
        Dim test As TestShell
        Dim changes As Boolean = False

        For idx = 0 To FailOnParams.Count - 1
            test = qst.QuasiParameters.TestObj(FailOnParams(idx).TName, FailOnParams(idx).TSetup)
            If test IsNot Nothing Then FailOnParams(idx).eTest = test.Key
        Next

        If TestUniqueKey = "" Then Exit Sub
        ' Indexes by hand because RemoveAt shifts later entries down; the index advances only when
        ' nothing was removed, so no entry is skipped.
        idx = 0
        While idx < FailOnParams.Count()
            If FailOnParams(idx).eTest = TestUniqueKey Then
                If Substitute = "" Then
                    FailOnParams.RemoveAt(idx)
                Else
                    FailOnParams(idx).eTest = Substitute
                    idx += 1
                End If
                changes = True
            Else
                idx += 1
            End If
        End While

        If changes Then StoreParameters()
    End Sub
    ''' <summary>
    ''' Result names are registered in a fixed order: "Result", then one value name per entry, then
    ''' a Delta and a "Delta at" pair per entry. The " [n]" suffix, counted from 1, keeps names
    ''' distinct when two entries share a result name. AddResults and RunTest use the same strings.
    ''' </summary>
    Friend Sub MyRegisterResults()
        Dim idx As Integer
        colResultNames.Clear()
        ' populate result names

        colResultNames.Add(New ResultName("Result"))

        For idx = 0 To FailOnParams.Count - 1
            colResultNames.Add(New ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "]"))
        Next
        For idx = 0 To FailOnParams.Count - 1
            colResultNames.Add(New ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta"))
            colResultNames.Add(New ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta at"))
        Next
    End Sub
    ''' <summary>
    ''' Pre-creates every per-entry value, Delta and "Delta at" result with 0, so each appears even
    ''' when a step never writes it; "Delta at" stays 0 if the delta limit is never crossed.
    ''' </summary>
    Private Sub AddResults(ByRef rslt As ResultNet)
        Dim idx As Integer
        For idx = 0 To FailOnParams.Count - 1
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]", 0, 1, False)
        Next
        For idx = 0 To FailOnParams.Count - 1
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta", 0, 1, False)
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta at", 0, 1, False)
        Next

    End Sub


    ''' <summary>
    ''' Runs each distinct test referenced by the fail-on list once, tagging each of its cycles with
    ''' the cumulative cycle count as a "Cycling Stress" result. Logging options are switched off
    ''' for the runs and restored afterwards. On the first call AutoClearResults is turned on so
    ''' earlier results are discarded.
    ''' </summary>
    Private Sub RunAllTests(ByRef volt As Single, Optional ByVal FirstRun As Boolean = False)
        Dim idx, jdx, MaxCycle As Integer
        Dim RunBefore As Boolean
        Dim RunList As New List(Of String)
        Dim origState, origraw, origTF, origStat, origPlot As Boolean
        Dim test As TestShell

        Try
            origraw = qst.OptionsParameters.LogRawData
            origStat = qst.OptionsParameters.LogStatistics
            origTF = qst.OptionsParameters.LogRawResults
            origState = qst.OptionsParameters.LogTransferRawData
            origPlot = qst.OptionsParameters.LogPlots

            If FirstRun Then qst.OptionsParameters.AutoClearResults = True
            qst.OptionsParameters.LogTransferRawData = False
            qst.OptionsParameters.LogRawData = False
            qst.OptionsParameters.LogRawResults = False
            qst.OptionsParameters.LogStatistics = False
            qst.OptionsParameters.LogPlots = False

            ' RunList ensures a test named by several entries runs only once per step; the
            ' endurance test itself is marked as already run so it never runs recursively.
            For idx = 0 To FailOnParams.Count - 1
                ' Looked up by key without a presence check; a stale key throws and the outer
                ' catch stops running the remaining entries for this step.
                test = qst.QuasiParameters.TestListLegacy.Item(FailOnParams(idx).eTest)
                RunBefore = RunList.Contains(FailOnParams(idx).eTest)
                Dim resIdx As Int32
                ' The index of the result collection depends on NETOBJ: 0 for those tests, 1
                ' otherwise.
                If test.NETOBJ Then resIdx = 0 Else resIdx = 1
                If test.TestPtr Is Me Then RunBefore = True
                If Not RunBefore Then
                    test.RunTest()
                    Try
                        ' Tests without per-cycle results, or whose cycles cannot be read, get a
                        ' single "Cycling Stress" entry.
                        MaxCycle = CType(test.TestPtr.cycles, Integer)
                        If Not test.TestPtr.ContainsResultPerCycle Then MaxCycle = 1
                    Catch
                        MaxCycle = 1
                    End Try
                    For jdx = 1 To MaxCycle
                        test.TestPtr.colResults(resIdx).AddResult("Cycling Stress", volt, MaxCycle)
                    Next

                    Try
                        ' When individual production logging is on, the caller's logging options
                        ' are briefly put back so this one test is logged normally, then muted
                        ' again for the next test.
                        If qst.OptionsParameters.LogIndividualInProduction Then
                            qst.OptionsParameters.LogStatistics = origStat
                            qst.OptionsParameters.LogRawResults = origTF
                            qst.OptionsParameters.LogRawData = origraw
                            qst.OptionsParameters.LogTransferRawData = origState
                            qst.OptionsParameters.LogPlots = origPlot

                            qst.QuasiParameters.LogResults(test.TestPtr, 1, 1, 1, True)

                            qst.OptionsParameters.LogStatistics = False
                            qst.OptionsParameters.LogRawResults = False
                            qst.OptionsParameters.LogRawData = False
                            qst.OptionsParameters.LogTransferRawData = False
                            qst.OptionsParameters.LogPlots = False
                        End If
                        RunList.Add(FailOnParams(idx).eTest)
                    Catch ex As Exception
                        qst.OptionsParameters.LogStatistics = False
                        qst.OptionsParameters.LogRawResults = False
                        qst.OptionsParameters.LogRawData = False
                        qst.OptionsParameters.LogTransferRawData = False
                        qst.OptionsParameters.LogPlots = False
                        ' The test is recorded as run even if logging failed, so it is not run a
                        ' second time in this step.
                        RunList.Add(FailOnParams(idx).eTest)
                        ExceptionHandler("RunAllTests", ex, ERRModID)
                    End Try

                End If      ' RunBefore
            Next            ' each failon 
        Catch ex As Exception
            ExceptionHandler("RunAllTests", ex, ERRModID)
        Finally
            ' The Finally block restores the caller's logging options on every exit path,
            ' including after an exception.
            If FirstRun Then qst.OptionsParameters.AutoClearResults = False

            qst.OptionsParameters.LogStatistics = origStat
            qst.OptionsParameters.LogRawResults = origTF
            qst.OptionsParameters.LogRawData = origraw
            qst.OptionsParameters.LogTransferRawData = origState
            qst.OptionsParameters.LogPlots = origPlot
        End Try

    End Sub
    ''' <summary>
    ''' Reads the fail-on tests once before any cycling, then for each step of the sweep: cycles the
    ''' MTJ, then the fail-on tests. Each step is one data row (cycles so far, then each fail-on
    ''' value); deltas are taken from the first reading. The run stops at the first step a stopping
    ''' fail-on entry fails; "Result" names the limit it failed on.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim rslt As New ResultNet
        Dim RunSequence() As Single = Nothing
        Dim TotalTime As Single
        Dim MeasVals As New List(Of MeasItem)
        Dim chan As Int16 = qst.QSTHardware.MRChannel
        Dim tw As New CStopWatchMM
        Dim FailedOn As String = ""
        Dim cycled As Single = 0
        Dim idx, stp, plotIdx As Integer
        Try
            ' Does nothing without a selected head, and returns quietly if the run sequence cannot
            ' be built.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub
            AbortTest = qst.QuasiParameters.AbortTest
            If GenerateRunTestArray(RunSequence, TotalTime) <> 0 Then Exit Sub
            tw.Reset()
            ClearResults()
            MyRegisterResults()
            ' The new result goes to index 0 of colResults, and the data-row notifications below
            ' use colResults.Count to refer to it.
            colResults.Insert(0, rslt)
            rslt.AddParameters(colParameters)
            ' Data column 0 holds the cumulative cycles, and column idx + 1 holds fail-on entry
            ' idx; the writes to drow below depend on this layout.
            rslt.Data.Columns.Add("Cycles", GetType(Single))
            For idx = 0 To FailOnParams.Count - 1
                rslt.Data.Columns.Add(FailOnParams(idx).eResult & " [" & idx + 1 & "]", GetType(Single))
                MeasVals.Add(New MeasItem)
            Next
            ' Sized to Count, which gives one element more than the number of entries; only
            ' indices 0 to Count − 1 are used.
            ReDim BaseVals(FailOnParams.Count)
            rslt.AddResult("Result", "", 1)
            AddResults(rslt)
            RaiseEvent StartingThetest()

            ' Step -1 is the reading before any cycling.
            For stp = -1 To UBound(RunSequence)
                ' The baseline pass at stp = −1 cycles nothing and reads at 0 cycles; each later
                ' pass adds the block's cycles to the running total before reading.
                If stp >= 0 Then
                    ' Progress is the fraction of blocks started. With four blocks, steps 0 to 3
                    ' report 0, 0.25, 0.5 and 0.75.
                    QSTProgress(Me) = 1.0F * stp / (UBound(RunSequence) + 1)
                    cycled = cycled + RunStress(chan, RunSequence(stp))
                End If
                ' Checked after the stress, so an abort during cycling skips that step's readings.
                If AbortTest Then Exit For
                RunAllTests(cycled, stp < 0)
                LastResistanceReading = MeasureQSTRes(1, chan)

                Dim drow As DataRow = rslt.Data.Rows.Add(cycled)
                plotIdx = 0
                For idx = 0 To FailOnParams.Count - 1
                    With FailOnParams(idx)
                        ' The previous value is passed in with the new resistance, so FailOnValue
                        ' can fall back on or build from the last reading.
                        MeasVals(idx).Value = FailOnValue(FailOnParams(idx), Me, LastResistanceReading, MeasVals(idx).Value)
                        ' On the baseline pass each value becomes its own reference, so every
                        ' delta starts from that pass.
                        If stp < 0 Then BaseVals(idx) = MeasVals(idx).Value
                        MeasVals(idx).DeltaVal = FailOnDelta(FailOnParams(idx), MeasVals(idx).Value, BaseVals(idx))
                        drow(idx + 1) = MeasVals(idx).Value
                        If .ePlot Then
                            ' The plot index counts only entries with ePlot set, so plotted series
                            ' are numbered consecutively even when some entries are not plotted.
                            RaiseNewDataAvailable(colResults.Count, idx + 1, rslt.Data.Rows.Count - 1, plotIdx)
                            plotIdx += 1
                        End If
                    End With
                Next
                ' Snapshot of the flags before this step's check; comparing with it records "Delta
                ' at" only on the first step an entry's delta crosses its limit, since the flag
                ' never resets.
                Dim wasFailed As New List(Of Boolean)(MeasVals.Select(Function(m) m.DeltaFailed))
                FailedOn = TestMyResultsNew(MeasVals)
                For idx = 0 To FailOnParams.Count - 1
                    rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]", MeasVals(idx).Value, 1, False)
                    rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta", MeasVals(idx).DeltaVal, 1, False)
                    If MeasVals(idx).DeltaFailed And Not wasFailed(idx) Then rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]" & " Delta at", cycled, 1, False)
                Next
                ' Stopping leaves later blocks unrun, and the final "Result" holds the entry and
                ' limit that failed, or "" if all blocks completed.
                If FailedOn <> "" Then Exit For
            Next
            rslt.AddResult("Result", FailedOn, 1)

            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rslt)
            qst.GradingParameters.GradeTestNet(Me, 0)
            RaiseNewResultsAvailable(0)
            rslt.AddInfo(Me, tw.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            ' Results are logged here only in non-production mode and only when the run was not
            ' aborted.
            If Not AbortTest And Not qst.QuasiParameters.ProductionMode Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        End Try
    End Sub
    Public Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
        colResults.Clear()
        MyBase.RaiseResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>
    ''' Returns −1 as the graph flag, the usual VB value of True.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
        End Get
    End Property
    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Opens the given Access file through the ACE OLE DB provider and lists each setup number that
    ''' has rows in STT_Endurance. Returns an empty list for an empty path or when the query fails.
    ''' </summary>
    Public Overrides Function CheckRecords(NewDBase As String) As List(Of Short)
        Dim TestResults As New List(Of Short)
        Dim dbStr As String
        Dim DBptr As OleDbConnection
        Dim Dbb As OleDbConnectionStringBuilder

        Dim cmd As OleDbCommand

        If NewDBase = "" Then Return TestResults

        Try
            Dbb = New OleDbConnectionStringBuilder : cmd = New OleDbCommand
            DBptr = New OleDbConnection
            Dbb.Provider = "Microsoft.ACE.OLEDB.12.0"
            Dbb.DataSource = NewDBase
            dbStr = Dbb.ConnectionString
            DBptr.ConnectionString = dbStr
            DBptr.Open()

            ' 2 Colums per test Stress and resistance so count the number of unique setups.
            cmd.CommandText = "SELECT Setup FROM STT_Endurance ORDER BY Setup"
            cmd.Connection = DBptr
            Dim dr As OleDbDataReader = cmd.ExecuteReader

            ' Rows arrive sorted by setup, so comparing with the previous value is enough to keep
            ' each setup once. Starting at −1 makes the first row always count.
            Dim lastSetup As Integer = -1
            Do While dr.Read
                If CType(dr("Setup"), Integer) <> lastSetup Then
                    TestResults.Add(CType(dr("Setup"), Short))
                    lastSetup = CType(dr("Setup"), Integer)
                End If
            Loop

            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()

        Catch ex As Exception
            ExceptionHandler("CheckRecords ", ex, ERRModID)
            If DBptr IsNot Nothing AndAlso DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
        Return TestResults
    End Function

    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            ' The sum of four distinct powers of two, so the value is the bitwise OR of bits 0, 4,
            ' 5 and 6.
            Return CUInt(1 + 16 + 32 + 64)
        End Get
    End Property
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MyTableName)
    End Sub


    ''' <summary>
    ''' Loads the settings and fail-on list for the current setup. Every stored row repeats the
    ''' general settings, so they are read again from each row and the last row read wins. Each row
    ''' with a non-empty FailOnName adds one entry, in FailOnGroup order. The result names are
    ''' re-registered afterwards so they match the restored list.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim dr As OleDbDataReader
        Dim cmd, cmd1 As OleDbCommand
        Dim FoP As FailOnParam

        If DBptr Is Nothing Then Exit Sub
        Try
            DBptr.Open()
            cmd = New OleDbCommand("SELECT * FROM STT_Endurance WHERE Setup=" & Setup.ToString & " ORDER BY FailOnGroup", DBptr)
            dr = cmd.ExecuteReader
            ' A setup with no rows gets a new row holding only the setup number, and the query is
            ' rerun so the loop reads that row.
            If dr.HasRows = False Then
                dr.Close()
                cmd1 = New OleDbCommand("INSERT INTO STT_Endurance (Setup) VALUES (" & Setup & ")", DBptr)
                cmd1.ExecuteNonQuery()
                dr = cmd.ExecuteReader
            End If
            FailOnParams.Clear()

            While dr.Read
                mvarSweepFrom = CType(dr("SweepFrom"), Single)
                mvarSweepTo = CType(dr("SweepTo"), Single)
                mvarSweepInc = CType(dr("SweepInc"), Single)
                DiscreteSw = CType(dr("DiscreteSw"), Boolean)
                mvarDiscreteVals = CType(dr("DiscreteVals"), String)

                mvarRhPulse = CType(dr("RhPulseAmp"), Single)
                mvarRlPulse = CType(dr("RlPulseAmp"), Single)
                mvarPulseWidth = CType(dr("PulseWidth"), Single)
                ' PlotMode is stored as a number, 0 or −1; converting it to Boolean gives True for
                ' any non-zero value.
                PlotAllTests = CType(dr("PlotMode"), Int16)      ' 0 -1
                mvarHBias = CType(dr("HBias"), Single)
                mvarMaxIterations = CType(dr("MaxIterations"), Double)

                FoP = New FailOnParam
                ' A row with an empty result name ends reading. The general settings from that row
                ' are already applied, but no entry is added.
                If RemoveOutsideQuotes(CType(dr("FailOnName"), String)) = "" Then Exit While 'End of records

                FoP.TName = RemoveOutsideQuotes(CType(dr("FailOnTestName"), String))
                FoP.TSetup = CType(dr("FailONTestSetup"), Int16)
                FoP.eResult = RemoveOutsideQuotes(CType(dr("FailOnName"), String))
                FoP.ePlot = CType(dr("FailOnPlotEnab"), Boolean)
                FoP.eStop = CType(dr("FailOnEnab"), Boolean)
                FoP.eDelta = CType(dr("FailOnDelta"), Single)
                FoP.eMax = CType(dr("FailOnMax"), Single)
                FoP.eMin = CType(dr("FailOnMin"), Single)
                ' The statistic is stored one lower than its enum value, and StoreParameters
                ' subtracts the same 1, so the two must change together.
                FoP.eStat = CType(CType(dr("FailOnStatistic"), Int16) + 1, Result.ResultStats)
                FoP.DeltaDir = CType(CType(dr("FailOnDeltaDir"), Byte), FailOnParam.eDeltaDir)
                FailOnParams.Add(FoP)
            End While
            MyRegisterResults()
            TestChartOptions.RestoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The chart options take the test ID and setup before their own database is set, so they read
    ''' and write under the same key as the test.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBptr, NewDBase)
        TestChartOptions.TestID = TestID
        TestChartOptions.SetupNum = Setup
        TestChartOptions.SetDBase(NewDBase)
    End Sub
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        ' The colour follows the data column, not the result index, and wraps round the
        ' VividColors palette once the column index passes its length.
        cl = VividColors(dataColIDX Mod VividColors.Length)
        LineType = 0
    End Sub
    ''' <summary>
    ''' Replaces the stored rows for the current setup: existing rows are deleted, the now-empty
    ''' table is filled to get its schema, one row per fail-on entry is added, and the adapter
    ''' inserts them. FailOnGroup stores each entry's position so RestoreParameters reloads them in
    ''' the same order.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        Dim dr As DataRow
        Dim dt As DataTable
        Dim cmd, cmd1 As OleDbCommand
        Dim oleDA As OleDbDataAdapter
        Dim oleCB As OleDbCommandBuilder

        Dim test As TestShell
        Dim AddedPlaceholder As Boolean = False

        If DBptr Is Nothing Then Exit Sub
        Try
            DBptr.Open()
            cmd = New OleDbCommand("SELECT * FROM STT_Endurance WHERE Setup=" & Setup.ToString, DBptr)
            oleDA = New OleDbDataAdapter(cmd)

            cmd1 = New OleDbCommand("DELETE * FROM STT_Endurance WHERE Setup=" & Setup.ToString, DBptr)
            ' Bracket quoting lets the generated commands handle column names that need quoting.
            oleCB = New OleDbCommandBuilder(oleDA) With {
                .QuotePrefix = "[",
                .QuoteSuffix = "]"
            }

            cmd1.ExecuteNonQuery()

            oleDA.UpdateCommand = oleCB.GetUpdateCommand
            oleDA.InsertCommand = oleCB.GetInsertCommand
            oleDA.DeleteCommand = oleCB.GetDeleteCommand

            dt = New Data.DataTable
            oleDA.Fill(dt)


            ' At least one row is always written, so the settings persist with no fail-on entries.
            ' The added empty entry is removed from the list after the store.
            AddedPlaceholder = FailOnParams.Count = 0
            ' The added empty entry is the same kind of object RestoreParameters creates before it
            ' reads a row's fields.
            If AddedPlaceholder Then FailOnParams.Add(New FailOnParam)
            For idx As Integer = 0 To FailOnParams.Count - 1
                dr = dt.NewRow
                dr.Item("Setup") = Setup

                dr.Item("SweepFrom") = mvarSweepFrom
                dr.Item("SweepTo") = mvarSweepTo
                dr.Item("SweepInc") = mvarSweepInc

                dr.Item("DiscreteSw") = DiscreteSw
                dr.Item("DiscreteVals") = mvarDiscreteVals

                dr.Item("PulseWidth") = mvarPulseWidth
                dr.Item("RhPulseAmp") = mvarRhPulse
                dr.Item("RlPulseAmp") = mvarRlPulse
                dr.Item("PlotMode") = PlotAllTests
                dr.Item("HBias") = mvarHBias
                dr.Item("MaxIterations") = mvarMaxIterations

                dr.Item("FailOnGroup") = idx
                ' When the entry's key is still in the live test list, its name and setup are
                ' refreshed from the test before saving, so a later restore can re-resolve the
                ' key.
                If qst.QuasiParameters.TestListLegacy.ContainsKey(FailOnParams(idx).eTest) Then        ' could have been substituted
                    test = qst.QuasiParameters.TestListLegacy(FailOnParams(idx).eTest)
                    FailOnParams(idx).TName = test.TestID
                    FailOnParams(idx).TSetup = test.Setup
                End If
                dr.Item("FailOnTestName") = FailOnParams(idx).TName
                dr.Item("FailONTestSetup") = FailOnParams(idx).TSetup

                dr.Item("FailOnName") = FailOnParams(idx).eResult
                dr.Item("FailOnPlotEnab") = FailOnParams(idx).ePlot
                dr.Item("FailOnEnab") = FailOnParams(idx).eStop
                dr.Item("FailOnDelta") = FailOnParams(idx).eDelta
                dr.Item("FailOnMax") = FailOnParams(idx).eMax
                dr.Item("FailOnMin") = FailOnParams(idx).eMin
                dr.Item("FailOnStatistic") = CType(FailOnParams(idx).eStat, Int16) - 1
                dr.Item("FailOnDeltaDir") = FailOnParams(idx).DeltaDir
                dt.Rows.Add(dr)
            Next
            oleDA.Update(dt)
            TestChartOptions.StoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            ' The placeholder is removed even when the store fails, so the in-memory list stays
            ' empty as before.
            If AddedPlaceholder Then FailOnParams.Clear()
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property
    Private Sub PlotInitialize(ByRef rslt As Result)
        ' Plotting Not used
    End Sub
    Private Sub PlotPoint(ByRef rslt As ResultNet, ByVal PtIndx As Int16)
        ' Plotting Not used
    End Sub

    ''' <summary>
    ''' Holds the live reading for one fail-on entry during a run: its current value, its drift from
    ''' the baseline, and a flag that stays set once the drift has exceeded the entry's delta limit.
    ''' </summary>
    Public Class MeasItem
        Public Value As Single = 0
        Public DeltaVal As Single = 0
        Public DeltaFailed As Boolean = False
    End Class

End Class
