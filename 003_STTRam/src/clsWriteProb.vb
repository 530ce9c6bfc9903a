' Runs a switching-probability test that sweeps a pulse amplitude and measures, at each amplitude,
' the percentage of cycles in which the device's resistance switches state. RunTest sets the bias
' and field, resets the device by field or pulse, and measures a starting resistance. It then
' calls the routine chosen by TestMethod, which fills the four fixed Data columns (amplitude,
' probability and two resistance or percentage columns). After that it derives a 50% point and
' spread, optionally appends the raw resistance arrays, grades, logs, and restores hardware
' settings in Finally. Parameters persist per Setup in STT_WriteProb, which needs SetDBase to have
' set DBptr first.
Option Explicit On
Imports Quasi97
Imports QPS
Public Class clsWriteProb
    Inherits clsQSTTestNET

#Region " Constructor "
    ''' <summary>
    ''' Registers each user-editable parameter by display label and property name, passing a
    ''' formatter where a Boolean should show as text, then registers the shared result names. Any
    ''' exception is passed to ExceptionHandler rather than thrown, so a failure part-way leaves the
    ''' later parameters unregistered.
    ''' </summary>
    Public Sub New()
        Try
            colParameters.Add(New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep From (mV)", "SweepFrom", Me, SweepFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep To (mV)", "SweepTo", Me, SweepTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep Inc (mV)", "SweepInc", Me, SweepInc.GetType, True, True, Nothing, Nothing))
            ' The type is given explicitly because GetType on a Nullable boxes it. That returns
            ' Single when there is a value and throws when it is Nothing.
            colParameters.Add(New clsTestParam("H Bias (Oe)", "HBias", Me, GetType(Nullable(Of Single)), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("TMR", "TMR", Me, GetType(Nullable(Of Single)), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Field (Oe)", "ResetField", Me, ResetField.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Pulse Amp (mV)", "ResetPulseAmp", Me, ResetPulseAmp.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Pulse Width (us)", "ResetPulseWidth", Me, ResetPulseWidth.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("V Bias (mV)", "MeasVBias", Me, GetType(Nullable(Of Single)), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Option", "ResetUsingPulse", Me, ResetUsingPulse.GetType, False, False, Nothing, AddressOf ResetOptStr))
            colParameters.Add(New clsTestParam("Measure", "MeasureRL", Me, MeasureRL.GetType, False, False, Nothing, AddressOf MeasSignStr))
            colParameters.Add(New clsTestParam("RhPulsePolarity", "RhPulsePolarity", Me, RhPulsePolarity.GetType, True, True, Nothing, AddressOf rhpulsepolstr))
            ' myNV is Shared, so every instance registers the same result names.
            RegisterResults(myNV)
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub
#End Region

#Region " Public Variables, these variables are shown in the property box "
    ''' <summary>
    ''' RunTest calls RunStress(1) and RunStress(3) before the sweep and RunStress(2) after it, and
    ''' the Original method calls RunStress(3) again between amplitudes; SetDBase gives it its owner
    ''' test and setup.
    ''' </summary>
    Public Stress As New clsStress With {.ID = "Stress"}
    ''' <summary>
    ''' Its strings name the results that RunTest and CalculateNormDistParams add to each ResultNet.
    ''' </summary>
    Public Shared myNV As New NV 'set of unique results returned from this test
    'state vars
    Public Shared SharedTestID As String = "Write Probability"
#End Region
#Region " Private Declarations, not available to Properties Window. "
    ''' <summary>
    ''' Used by CheckRecords and RemoveRecord; the SQL in RestoreParameters and StoreParameters
    ''' spells the table name out, so a rename has to change both.
    ''' </summary>
    Private Const MainTableName As String = "STT_WriteProb"
    Private Const ERRModID As String = "WriteProb: "

    ''' <summary>
    ''' Set through GenericSetDBase in SetDBase and cleared by RemoveRecord; StoreParameters and
    ''' RestoreParameters do nothing while it is Nothing.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection 'pointer to the database connection
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Raw resistances, allocated in RunTest only when SaveRawRes is set: row i is amplitude step
    ''' i, column 0 holds the requested amplitude, and column c (1 to Cycles) holds the resistance
    ''' after the c-th pulse. Only DoRunTestOriginal fills it.
    ''' </summary>
    Private ResDataArray As Double(,)
    ''' <summary>
    ''' Same layout as ResDataArray, but holds the resistance measured before each pulse; it is
    ''' allocated only when MeasureResetResistance is also set, and column 0 is left at zero.
    ''' </summary>
    Private ResetResDataArray As Double(,)

#End Region

#Region " Shared Variables "
   
#End Region
#Region " Test Parameters - must know how to read & write them to disk "
    Private mvarHBias As Nullable(Of Single) = New Nullable(Of Single)(0)

    ''' <summary>
    ''' With these defaults RunTest computes |200-500|/10+1 = 31 amplitude steps.
    ''' </summary>
    Private mvarSweepFrom As Single = 200, mvarSweepTo As Single = 500, mvarSweepInc As Single = 10
    Private mvarPulseWidth As Single = 1
    Private mvarResetField As Single = 300
    Private mvarResetPulseAmp As Single = 500
    Private mvarresetpulsewidth As Single = 10
    Private mvarAverages As Short = 10
    Private mvarMeasVBias As Nullable(Of Single) = 20
    Private mvarCycles As Integer = 100 'Cycles that probability is measured at each amplitude
    ''' <summary>
    ''' Zero makes the Endurance and VSwitch routines derive the comparator threshold from
    ''' MeasVBias, the pulser output resistance and the expected resistances; any other value is
    ''' used directly as that threshold. The Original method does not read it.
    ''' </summary>
    Public Property OverrideThreshold As Single = 0
    ''' <summary>
    ''' The value is stored as a byte in the TestMethod column, and RunTest uses it to choose the
    ''' routine that fills the data rows.
    ''' </summary>
    Public Enum WPTestMethods As Byte
        Original = 0
        VSwitch = 1
        Endurance = 2
    End Enum
    Public Property TestMethod As WPTestMethods
    ''' <summary>
    ''' False gives PolDir = +1, where the starting resistance is taken as Rl and a switch means
    ''' rising past the midpoint; True reverses both. The formatter shows False as "RH" and True as
    ''' "RL".
    ''' </summary>
    Public Property MeasureRL As Boolean
    Public Property ResetUsingPulse As Boolean
    Public Overrides Property Cycles As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1 to 10,000,000 are dropped silently, so the old value stays.
            If ValidateItem(Of Integer)(Value, "Cycles", 1, 10000000) Then _
                mvarCycles = Value
        End Set
    End Property
    Public Property HBias() As Nullable(Of Single)
        Get
            Return mvarHBias
        End Get
        Set(ByVal Value As Nullable(Of Single))
            ' A value is checked against the hardware's field limits, while Nothing is stored
            ' without a check; RunTest and the field reset pass the Nullable straight to SetField.
            If Value.HasValue Then
                With qst.QSTHardware
                    If ValidateItem(Of Single)(Value.Value, "hBias", .MinField, .MaxField) Then _
                        mvarHBias = Value
                End With
            Else
                mvarHBias = Value
            End If
            
        End Set
    End Property
    Public Property SweepFrom() As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            ' The sign is removed before the check, so sweep direction comes only from how
            ' SweepFrom and SweepTo compare. A value equal to the current one returns early.
            Value = Math.Abs(Value)
            If ValidatePulseAmp(Value, "SweepFrom") Then
                If mvarSweepFrom = Value Then Exit Property
                mvarSweepFrom = Value
            End If
        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            Return mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            Value = Math.Abs(Value)
            If ValidatePulseAmp(Value, "SweepTo") Then
                If mvarSweepTo = Value Then Exit Property
                mvarSweepTo = Value
            End If
        End Set
    End Property
    Public Property SweepInc() As Single
        Get
            Return mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            Value = Math.Abs(Value)
            ' Limited to 0.25 to 2000 after Math.Abs, which keeps the step count in RunTest from
            ' dividing by zero.
            If ValidateItem(Of Single)(Value, "SweepInc", 0.25, 2000) Then
                If Value = mvarSweepInc Then Exit Property
                mvarSweepInc = Value
            End If
        End Set
    End Property
    Public Property PulseWidth() As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(ByVal Value As Single)
            ' Limits come from the pulser on the current MR channel at the moment of setting, so a
            ' later change of channel does not recheck the stored width.
            With Pulsers(CInt(qst.QSTHardware.MRChannel))
                If ValidateItem(Of Single)(Value, "PulserWidth", .MinPulseWidth, .MaxPulseWidth) Then _
                    mvarPulseWidth = Value
            End With
        End Set
    End Property
    Public Property ResetField() As Single
        Get
            Return mvarResetField
        End Get
        Set(ByVal Value As Single)
            If Not ValidateField(Value) Then Exit Property
            mvarResetField = Value
        End Set
    End Property
    Public Property ResetPulseAmp() As Single
        Get
            Return mvarResetPulseAmp
        End Get
        Set(ByVal Value As Single)
            ' As with the sweep limits, the magnitude is validated and stored; the reset pulse
            ' always goes opposite to the measuring pulse polarity.
            Value = Math.Abs(Value)
            If ValidatePulseAmp(Value, "ResetPulseAmp") Then
                If mvarResetPulseAmp = Value Then Exit Property
                mvarResetPulseAmp = Value
            End If
        End Set
    End Property
    Public Property ResetPulseWidth() As Single
        Get
            Return mvarresetpulsewidth
        End Get
        Set(ByVal Value As Single)
            With Pulsers(CInt(qst.QSTHardware.MRChannel))
                If ValidateItem(Of Single)(Value, "PulserWidth", .MinPulseWidth, .MaxPulseWidth) Then _
                    mvarresetpulsewidth = Value
            End With
        End Set
    End Property
    Public Property MeasureResetResistance As Boolean
    ''' <summary>
    ''' Accepted range is 1 to 255; it is the averaging count passed to every MeasureQSTRes call.
    ''' </summary>
    Public Property Averages() As Short
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Of Short)(Value, "Averages", 1, 255) Then _
                mvarAverages = Value
        End Set
    End Property
    Public Property MeasVBias() As Nullable(Of Single)
        Get
            Return mvarMeasVBias
        End Get
        Set(ByVal Value As Nullable(Of Single))
            ' Nothing is accepted unchecked, but SetPulser4phaseParameters and
            ' SetPulserRampParameters read .Value, so the Endurance and VSwitch methods need a
            ' value here.
            If Value.HasValue Then
                If ValidatePulseAmp(Value.Value, "MeasVBias") Then _
                mvarMeasVBias = Value
            Else
                mvarMeasVBias = Value
            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Ratio relating the two resistance states as Rh = Rl * (TMR + 1); with 0.5 and Rl = 1000 Ohm,
    ''' Rh is 1500 Ohm. The Original and Endurance methods read .Value, so they need it set.
    ''' </summary>
    Public Property TMR As Nullable(Of Single) = 0.5F
    Public Property SaveRawRes As Boolean
    Public Property RhPulsePolarity As Boolean = True

    ''' <summary>
    ''' True only when QST hardware is present but the Barx2G3 parameters or the pulser are missing;
    ''' with no QST hardware it returns False.
    ''' </summary>
    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            Return qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property

#End Region

#Region " Private Methods "


    ''' <summary>
    ''' Formatter for RhPulsePolarity; this and the next two receive the boxed Boolean and return
    ''' the text shown for the parameter.
    ''' </summary>
    Private Function rhpulsepolstr(ByVal pulsepol As Object) As String
        If CType(pulsepol, Boolean) Then
            Return "Pos"
        Else
            Return "Neg"
        End If
    End Function

    Private Function MeasSignStr(ByVal MeasRL As Object) As String
        If CType(MeasRL, Boolean) Then
            Return "RL"
        Else
            Return "RH"
        End If
    End Function
    Private Function ResetOptStr(ByVal ResetbyPulse As Object) As String
        If CType(ResetbyPulse, Boolean) Then
            Return "Pulse"
        Else
            Return "Field"
        End If
    End Function

    ''' <summary>
    ''' Runs one hardware-driven burst per amplitude step: it loads a four-phase sequence, polls
    ''' until the pulser stops or a time limit passes, then reads the pulser's high and low
    ''' transition counters. Each step adds a row of read-back amplitude, high-transition %,
    ''' low-transition % and InitRes. Amplitudes climb from SweepFrom by SweepInc for totCNT steps,
    ''' with SweepTo not consulted.
    ''' </summary>
    Private Sub DoRunTestEndurance(ByRef dtt As DataTable, ByVal CurChan As Short, ByRef Polarity As Short, ByVal InitRes As Single, ByVal PulsePolarity As Short, ByVal totCNT As Integer)
        Dim r, rnew, vbias As Single
        Dim Cnt As Integer
        Dim err As Short
        Dim lastrow, newrow As DataRowCollection
        Dim newr As DataRow
        Dim cnth, cntl As Integer
        Dim repeats As Integer
        Dim D0, D1, D0h, D1h As Single
        Dim sw As New CStopWatchMM
        Try
            ' Builds the resistance pair from the starting value; with Polarity > 0, InitRes 1000
            ' and TMR 0.5, r = 1500 and rnew = 1000.
            If Polarity > 0 Then
                rnew = InitRes
                r = rnew * (TMR.Value + 1)
            Else
                r = InitRes
                rnew = r / (TMR.Value + 1)
            End If

            Dim LPhaseAmpHigh, rampstart As Single
            Dim LPhaseAmpLow, rampend As Single
            ' Each threshold is the current 1000 * V / (ROut + R). For example, MeasVBias 20 and
            ' ROut 50 give 1000*20/1550 ≈ 12.9 for r = 1500 and 1000*20/1050 ≈ 19.0 for rnew =
            ' 1000, so vbias ≈ 16.0.
            If OverrideThreshold = 0 Then
                LPhaseAmpHigh = 1000 * (mvarMeasVBias / (Pulsers(CurChan).ROut + r)) 'Convert to uA
                LPhaseAmpLow = 1000 * (mvarMeasVBias / (Pulsers(CurChan).ROut + rnew))
            Else
                LPhaseAmpHigh = OverrideThreshold
                LPhaseAmpLow = OverrideThreshold
            End If
            vbias = (LPhaseAmpHigh + LPhaseAmpLow) / 2 'current threshold interpolated to halfway b/w Rh & Rl based on TMR
            For Cnt = 0 To totCNT - 1
                newr = dtt.NewRow
                ' Polarity, not PulsePolarity, gives the amplitude sign; the returned code is not
                ' checked.
                err = SetPulser4phaseParameters(CurChan, vbias, Polarity * (SweepFrom + Cnt * SweepInc))
                sw.Wait(CSng(4 * PulseWidth / 1000))

                sw.Reset()
                QSTProgress(Me) = CSng(1) * Cnt / totCNT
                ' Ends when the pulser stops, the test is aborted, or 4*Cycles*(PulseWidth+1)/1000
                ' has elapsed (0.8 for 100 cycles of width 1). DoEvents runs only when that limit
                ' is above 100, so short bursts never yield to the UI.
                Do While Pulsers(CurChan).CheckRunStatus And Not AbortTest And _
                sw.ElapsedTimems < (4 * Cycles) * (PulseWidth + 1) / 1000
                    If 4 * Cycles * (PulseWidth + 1) / 1000.0 > 100 Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Loop

                ' The counters and phase values are read before AbortSequence so the burst's
                ' results are taken first; TestMode 1 is then set after each step.
                Pulsers(CurChan).LoadTransitionCounters(cnth, cntl)
                Pulsers(CurChan).GetPhasePattern(0, D1h, 0, D1)
                Pulsers(CurChan).AbortSequence()
                Pulsers(CurChan).TestMode = 1
                ' The amplitude recorded is the mean magnitude of two phase values read back from
                ' the pulser, not the requested one.
                newr(0) = (Math.Abs(D1h) + Math.Abs(D1)) / 2
                ' Percentages are rounded to whole numbers; cnth = 37 with Cycles = 100 gives 37.
                newr(1) = Math.Round(100.0F * cnth / Cycles)
                newr(2) = Math.Round(100.0F * cntl / Cycles)
                newr(3) = InitRes

                dtt.Rows.Add(newr)
            Next
            ' Repeated after the loop so the pulser ends aborted and in mode 1 even when totCNT is
            ' zero.
            Pulsers(CurChan).AbortSequence()
            Pulsers(CurChan).TestMode = 1

        Catch ex As Exception
            ExceptionHandler("DoRunTestEndurance", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Programs and starts one burst: comparator threshold, a stop of any running sequence, phase
    ''' width, Cycles repetitions, a four-phase pattern of 0, +amp, MeasVBias and -amp, then mode 7.
    ''' Err is overwritten by StartSequenceNew, so that value is returned; an exception returns 0.
    ''' </summary>
    Private Function SetPulser4phaseParameters(ByRef chan As Short, ByRef threshuA As Single, ByRef PulseAmp As Single) As Short
        Dim Err As Short
        Dim sw As New CStopWatchMM
        Try
            With Pulsers(CInt(chan))
                .ComparatorThreshold(1) = threshuA
                Err = .Comparator
                .AbortSequence()
                .ContinuousMode = 0
                .PhaseWidth = PulseWidth
                .Repeatitions = Cycles
                .SetPhasePattern(0, PulseAmp, mvarMeasVBias.Value, -PulseAmp)
                .TestMode = 7
                .StartSequenceNew(Err)
                Return Err
            End With
        Catch ex As Exception
            ExceptionHandler("SetPulser4phaseParameters", ex, ERRModID)
            Return 0
        End Try
        
    End Function

    ''' <summary>
    ''' Uses the pulser's ramp mode: bursts of up to 251 ramps run in hardware, and for each ramp
    ''' the pulser reports the step at which each kind of switch happened. Those steps are turned
    ''' into cumulative counts per ramp step, so a row's count covers every ramp that had switched
    ''' by that step. The counts then become percentages of the total number of ramps.
    ''' </summary>
    Private Sub DoRunTestVSwitch(ByRef dtt As DataTable, ByVal CurChan As Short, ByRef Polarity As Short, ByVal InitRes As Single, ByVal PulsePolarity As Short)
        Dim LMax, IThreshold As Single 'current threshold
        Dim ramppulse, cnt2, hungbyCnt As Integer 'number of pulses in a single burst
        Dim cyclecnt, err As Short
        Dim ptr As Short
        Dim vstart, vend, vinc As Single
        Dim lowvswitchcnt(,), saSA1, sA2, segTotal As Integer
        Dim D0, D1, D2, D3 As Single
        Dim segCnt As Integer
        Dim spacechar As Char = " "
        Dim r, rnew, vbias As Single
        Dim Cnt As Integer
        Dim sw As New CStopWatchMM
        Dim DATA() As Short

        Try
            Const RampItrationLimit As Short = 251
            cyclecnt = RampItrationLimit

            Dim rampstart As Single
            Dim rampend As Single
            Dim r0, r1 As Single
            If OverrideThreshold = 0 Then
                rampstart = 1000 * (MeasVBias / (Pulsers(CurChan).ROut + InitRes)) 'Convert to uA
                rampend = 1000 * (MeasVBias / (Pulsers(CurChan).ROut + InitRes * (TMR + 1) ^ Polarity))
            Else
                rampstart = OverrideThreshold
                rampend = OverrideThreshold
            End If
            vbias = (rampstart + rampend) / 2

            ' Below 251 cycles there is one burst of Cycles ramps; otherwise the count rounds up
            ' past whole bursts. Cycles 600 gives (2+1)*251 = 753 ramps in three bursts, and 502
            ' also gives 753.
            If Cycles < cyclecnt Then
                segTotal = Cycles
                ramppulse = Cycles
            Else
                segTotal = (Cycles \ cyclecnt + 1) * cyclecnt
                ramppulse = cyclecnt
            End If
            hungbyCnt = segTotal
            ' Only the first burst programs the pulser; later bursts restart the same sequence, so
            ' all bursts share one threshold and ramp.
            For cnt2 = 0 To (segTotal - 1) \ cyclecnt
                If cnt2 = 0 Then
                    err = SetPulserRampParameters(CurChan, vbias, ramppulse)
                Else
                    Pulsers(CurChan).StartSequenceNew(err)
                End If

                sw.Wait(CSng(PulseWidth / 1000))  'makes sure that pulser has a chance to start
                sw.Reset()
                Do While Pulsers(CurChan).CheckRunStatus And Not AbortTest
                    ' Long bursts update progress and yield to the UI on every poll; short ones
                    ' update progress only on every 50th burst and never call DoEvents. The loop
                    ' has no time limit, so it ends only when the pulser stops or the test is
                    ' aborted.
                    If 2 * ramppulse * (PulseWidth + 1) / 1000.0 > 100 Then
                        QSTProgress(Me) = CSng(cnt2 * ramppulse / segTotal)
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        If cnt2 <> 0 And cnt2 Mod 50 = 0 Then _
                                QSTProgress(Me) = CSng(cnt2 * ramppulse / segTotal)
                    End If
                Loop
                ' Reset before each burst so that results from an earlier burst are not reused.
                ReDim lowvswitchcnt(0, 0)
                Pulsers(CurChan).LoadTestResults(lowvswitchcnt)

                ' Only on the first burst, one row per ramp step is built from the read-back ramp.
                ' For example, D0 = 500, r1 = 200 and D2 = 10 give |300/10|+2 = 32 rows with
                ' amplitudes 200, 210, ... 510, and zero counts.
                If cnt2 = 0 Then
                    Pulsers(CurChan).GetSawPattern(D0, D1, D2)
                    Pulsers(CurChan).GetPhasePattern(0, r0, 0, r1)
                    segCnt = Math.Abs((D0 - r1) / D2) + 1 + 1
                    For ptr = 0 To segCnt - 1
                        dtt.Rows.Add(Math.Abs(r1 + D2 * ptr), 0, 0, InitRes)
                    Next
                End If

                ' Skips the first two entries, then reads pairs: the first of each pair gives the
                ' step from which column 1 is incremented, and the second the step for column 2.
                ' Each increment runs to the last row, which makes the counts cumulative.
                For ptr = 2 To UBound(lowvswitchcnt, 1) - 1 Step 2
                    For cnt = lowvswitchcnt(ptr, 1) To segCnt - 1
                        dtt.Rows(cnt)(1) = CLng(dtt.Rows(cnt)(1)) + 1
                    Next
                    For cnt = lowvswitchcnt(ptr + 1, 1) To segCnt - 1
                        dtt.Rows(cnt)(2) = CLng(dtt.Rows(cnt)(2)) + 1
                    Next
                Next
                hungbyCnt -= cyclecnt
            Next
            ReDim DATA(1)
            ' Divides by segTotal, the ramps run including the rounded-up bursts, not by Cycles;
            ' 376 of 753 gives 49.93.
            For ptr = segCnt - 1 To 0 Step -1
                dtt.Rows(ptr)(1) = Math.Round(100 * CSng(dtt.Rows(ptr)(1)) / segTotal, 2)
                dtt.Rows(ptr)(2) = Math.Round(100 * CSng(dtt.Rows(ptr)(2)) / segTotal, 2)
            Next
            Pulsers(CurChan).AbortSequence()
            Pulsers(CurChan).TestMode = 1
        Catch ex As Exception
            ExceptionHandler("DoRunTestVSwitch", ex, ERRModID)
        End Try

    End Sub
    'Pulse priority has resets first
    Private Function SetPulserRampParameters(ByRef chan As Short, ByRef threshuA As Single, ByVal repeats As Integer) As Short
        Dim Err As Short
        Dim sw As New CStopWatchMM
        Try
            With Pulsers(CInt(chan))
                .ComparatorThreshold(1) = threshuA
                Err = .Comparator
                .AbortSequence()
                .ContinuousMode = 0
                .PhaseWidth = PulseWidth
                .Repeatitions = 2 + 2 * repeats
                .SetPhasePattern(0, mvarSweepFrom, mvarMeasVBias.Value, -mvarSweepFrom)
                .SetSAWPattern(-mvarSweepTo, mvarSweepTo, mvarSweepInc, True)
                .TestMode = 8 '2 reset followed by n samples
                .StartSequenceNew(Err)
                Return Err
            End With
        Catch ex As Exception
            ExceptionHandler("SetPulserRampParameters", ex, ERRModID)
            Return 0
        End Try
        
    End Function

    ''' <summary>
    ''' Runs the sweep in software. For every amplitude and every cycle it can measure the reset
    ''' state, fires one pulse with DoPulse, and measures the resistance. Any reading past the
    ''' midpoint LMax counts as a switch and is followed by a reset by field or pulse. After each
    ''' amplitude it writes one row and reports progress.
    ''' </summary>
    Private Sub DoRunTestOriginal(ByRef dtt As DataTable, CurChan As Short, ByRef Polarity As Short, ByVal InitRes As Single, ByVal PulsePolarity As Short, ByVal totcnt As Integer)
        Dim measres As Single
        Dim SwitchedDataFlag As Boolean
        Dim CycleCnt As Integer
        Dim RqstdPulseAmp As Single
        Dim Terr As Short
        Dim PulseCoarse As Short
        Dim Res2 As Single
        Dim CycleCntSwitched As Integer
        Dim TotalRes As Single
        Dim LRh, LRl As Single, ResetRes As Single
        Dim ResetToHighR As Boolean
        Dim ToggleResets As Boolean
        Dim LMax As Single
        Dim Lincr As Single
        Dim sw As New CStopWatchMM
        Dim NewRow As DataRow

        Try
            ' LMax is the midpoint of the two states; InitRes 1000 and TMR 0.5 give LRh = 1500 and
            ' LMax = 1250.
            If Polarity > 0 Then
                LRl = InitRes
                LRh = LRl * (TMR.Value + 1)
                LMax = LRl + (LRh - LRl) * Math.Abs(0.5)
            Else
                LRh = InitRes
                LRl = LRh / (TMR.Value + 1)
                LMax = LRh - (LRh - LRl) * Math.Abs(0.5)
            End If
            ' Stress between amplitudes runs only when enabled and skips the first amplitude,
            ' because RunTest has already run it before calling here.
            ToggleResets = Stress.HasEnabledStressItems
            ' Sets the sweep direction; From 500, To 200 and Inc 10 give 500, 490, ... 200 over
            ' the 31 steps RunTest computes.
            If mvarSweepTo > mvarSweepFrom Then
                Lincr = Math.Abs(mvarSweepInc)
            Else
                Lincr = -Math.Abs(mvarSweepInc)
            End If
            ' Stays True for the whole run unless MeasureResetResistance re-evaluates it each
            ' cycle, so without that option every detected switch is counted.
            ResetToHighR = True
            sw.Reset()
            For PulseCoarse = 0 To totcnt - 1
                If AbortTest Then
                    Exit For
                End If
                RqstdPulseAmp = mvarSweepFrom + Lincr * PulseCoarse
                CycleCntSwitched = 0
                TotalRes = 0
                If ToggleResets And PulseCoarse > 0 Then
                    Stress.RunStress(3)
                End If
                Res2 = 0
                If SaveRawRes Then ResDataArray(PulseCoarse, 0) = RqstdPulseAmp

                For CycleCnt = 0 To Cycles - 1
                    If AbortTest Then Exit For
                    If MeasureResetResistance Then
                        ResetRes = MeasureQSTRes(Averages, CurChan, Application.Channels.RD)
                        TotalRes += ResetRes
                        If SaveRawRes Then _
                            ResetResDataArray(PulseCoarse, CycleCnt + 1) = ResetRes
                        ' And binds tighter than Or, so each polarity is tested against LMax on
                        ' its own; the reset is accepted only when its resistance is still on the
                        ' starting side.
                        If (Polarity > 0 And ResetRes < LMax) Or _
                            Polarity < 0 And ResetRes > LMax Then
                            ResetToHighR = True
                        Else
                            ResetToHighR = False
                        End If
                    End If
                    DoPulse(CurChan, PulsePolarity * RqstdPulseAmp, mvarPulseWidth)
                    measres = MeasureQSTRes(Averages, CurChan, Application.Channels.RD)
                    If SaveRawRes Then ResDataArray(PulseCoarse, CycleCnt + 1) = measres
                    ' A reset is applied only after a detected switch, so when no switch is seen
                    ' the device is assumed to remain in its reset state for the next cycle.
                    If (Polarity > 0 And measres > LMax) Or _
                       (Polarity < 0 And measres < LMax) Then
                        If ResetToHighR Then
                            Res2 += measres
                            CycleCntSwitched += 1
                        End If
                        If Not ResetUsingPulse Then
                            ' Applies the reset field on channel 0 with a sign opposite to the
                            ' measured direction, waits 10, then restores HBias on the field
                            ' channel.
                            qst.QSTHardware.SetFieldNoDelay(0&, -1 * Polarity * mvarResetField)
                            GTimer.Wait(10.0F)
                            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias)
                        Else
                            DoPulse(CurChan, -1 * PulsePolarity * mvarResetPulseAmp, mvarresetpulsewidth)
                        End If
                    End If
                Next
                ' CycleCnt is the number of cycles actually run, Cycles unless aborted; 37
                ' switches out of 100 give 37%. The computed resistance fills one resistance
                ' column and the mean of the switched readings fills the other, or 0 when none
                ' switched.
                Dim NewDataRow As DataRow = dtt.Rows.Add()
                NewDataRow(0) = PulsePolarity * RqstdPulseAmp
                NewDataRow(1) = CycleCntSwitched / CycleCnt * 100
                If Polarity > 0 Then
                    NewDataRow(2) = LRl
                    If CycleCntSwitched > 0 Then
                        NewDataRow(3) = Res2 / CycleCntSwitched
                    Else
                        NewDataRow(3) = 0
                    End If
                Else
                    If CycleCntSwitched > 0 Then
                        NewDataRow(2) = Res2 / CycleCntSwitched
                    Else
                        NewDataRow(2) = 0
                    End If
                    NewDataRow(3) = LRh
                End If
                If CSng(NewDataRow(0)) = 0 Then NewDataRow(0) = 1 / 1000 'so that I can use a log scale

                PlotResult(1, PulseCoarse)
                ' Data is announced per amplitude, and DoEvents runs only after more than 500 has
                ' elapsed on sw, which keeps the UI from being serviced every step.
                RaiseNewDataAvailable(colResults.Count, 1, PulseCoarse, 0)
                QSTProgress(Me) = CSng(1) * PulseCoarse / totcnt
                If sw.ElapsedTimems > 500 Then
                    System.Windows.Forms.Application.DoEvents()
                    sw.Reset()
                End If
            Next

        Catch ex As Exception
            ExceptionHandler("DoRunTestOriginal", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the column count to BaseColCount + ColsToAdd, taking the first matching Case. From
    ''' the base count it adds "Cycle #" and then Res@PAmp_1 onward; an exact match or a count
    ''' within Cycles+ColsToAdd to the target is left as is. Fewer columns get more added, and more
    ''' get trimmed from the end. For 31 amplitudes RunTest passes 4 and 32, which gives 36 columns.
    ''' </summary>
    Private Sub ChecknUpdateDataColumns(ByRef dtt As DataTable, ByRef BaseColCount As Integer, ByRef ColsToAdd As Integer)

        With dtt.Columns
            Dim iii As Integer
            Select Case .Count
                Case BaseColCount
                    .Add("Cycle #")

                    iii = 1
                    While .Count < BaseColCount + ColsToAdd
                        .Add("Res@PAmp_" & iii)
                        iii += 1
                    End While
                Case BaseColCount + ColsToAdd
                Case Cycles + ColsToAdd To BaseColCount + ColsToAdd
                Case Is < BaseColCount + ColsToAdd
                    iii = .Count - BaseColCount
                    While .Count < BaseColCount + ColsToAdd
                        .Add("Res@PAmp_" & iii)
                        iii += 1
                    End While
                Case Else
                    While .Count > BaseColCount + ColsToAdd
                        .RemoveAt(.Count - 1)
                    End While
            End Select
        End With
    End Sub


    'Same as above, except for the fact that the function is the same but done
    'generically with a datacolumn object
    'used for the reset resistance raw data
    Private Sub ChecknUpdateDataColumns2(ByRef dtt As DataTable, ByRef BaseColCount As Integer, ByRef ColsToAdd As Integer)

        With dtt.Columns
            Dim iii As Integer
            Dim dtc As DataColumn
            Select Case .Count
                Case BaseColCount
                    dtc = .Add("Cycle #", GetType(Long))
                    dtc.DefaultValue = 0
                    iii = 1
                    While .Count < BaseColCount + ColsToAdd
                        dtc = .Add("RstRes@PAmp_" & iii, GetType(Single))
                        dtc.DefaultValue = 0
                        iii += 1
                    End While
                Case BaseColCount + ColsToAdd
                Case Cycles + ColsToAdd To BaseColCount + ColsToAdd
                Case Is < BaseColCount + ColsToAdd
                    iii = .Count - BaseColCount
                    While .Count < BaseColCount + ColsToAdd
                        dtc = .Add("Res@PAmp_" & iii, GetType(Single))
                        dtc.DefaultValue = 0
                        iii += 1
                    End While
                Case Else
                    While .Count > BaseColCount + ColsToAdd
                        .RemoveAt(.Count - 1)
                    End While
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Scans rows in order for the first pair where the probability column rises across a level,
    ''' then linearly interpolates the amplitude there. The 50% level gives the mean, and the
    ''' 15.864863% level gives a point whose distance from the mean is stored as the spread. Rows
    ''' (300,40) and (310,60) give 305; rows (280,10) and (290,20) give ≈285.86, so the spread is
    ''' ≈19.14. A level that is never crossed leaves its value at 0.
    ''' </summary>
    Private Sub CalculateNormDistParams(ByRef rslt As ResultNet)
        Dim LRow As Short
        Dim row0, row1 As DataRow
        Dim XValue, LMeanRs As Single, LSigmaRs As Single
        Try
            XValue = 50.0F
            For LRow = 1 To rslt.Data.Rows.Count - 1
                row0 = rslt.Data.Rows(LRow - 1)
                row1 = rslt.Data.Rows(LRow)
                If CSng(row0(1)) < XValue And CSng(row1(1)) >= XValue Then
                    LMeanRs = CSng(row0(0)) + (XValue - CSng(row0(1))) * (CSng(row1(0)) - CSng(row0(0))) / (CSng(row1(1)) - CSng(row0(1)))
                    Exit For
                End If
            Next
            XValue = 15.864863F
            For LRow = 1 To rslt.Data.Rows.Count - 1
                row0 = rslt.Data.Rows(LRow - 1)
                row1 = rslt.Data.Rows(LRow)
                If CSng(row0(1)) < XValue And CSng(row1(1)) >= XValue Then
                    LSigmaRs = CSng(row0(0)) + (XValue - CSng(row0(1))) * (CSng(row1(0)) - CSng(row0(0))) / (CSng(row1(1)) - CSng(row0(1)))
                    Exit For
                End If
            Next
            rslt.AddResult(myNV.Mean, LMeanRs, 1, False)
            rslt.AddResult(myNV.STd, Math.Abs(LMeanRs - LSigmaRs), 1, False)
        Catch ex As Exception
            ExceptionHandler("CalculateNormDistParams", ex, ERRModID)
        End Try

    End Sub

#Region " Graph Support Methods "

    Public Sub PlotResult(ByRef rsltidx As Short, Optional ByRef pointnum As Short = -1)
    End Sub

    ''' <summary>
    ''' Fires one pulse: it stops any sequence and sets mode 3 with a single repetition of pattern
    ''' (0, level, 0, 0). It then waits until the pulser stops and at least two widths have passed,
    ''' or the test is aborted. The PulseWidth argument shadows the property, so reset pulses use
    ''' the reset width passed in.
    ''' </summary>
    Public Sub DoPulse(ByRef chan As Short, ByRef pulselevel As Single, ByRef PulseWidth As Single)

        Dim sw As New CStopWatchMM
        Try
            With Pulsers(CInt(chan))
                .AbortSequence()
                .PhaseWidth = PulseWidth
                .TestMode = 3
                .Repeatitions = 1
                .SetPhasePattern(0, pulselevel, 0, 0)
                .ContinuousMode = 0
                .StartSequence()
                sw.Wait(CSng(PulseWidth / 1000))  'makes sure that pulser has a chance to start
                'Check not running, wait 2 additional pulse width before returning, make sure each pulse is generated completely
                Do While (.CheckRunStatus Or sw.ElapsedTimems < PulseWidth * 2 / 1000.0) And Not AbortTest
                    ' DoEvents only for pulses long enough that two widths exceed 100 after the
                    ' division by 1000.
                    If PulseWidth * 2 / 1000.0 > 100 Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Loop
                sw.Wait(CSng(PulseWidth * 4 / 1000))
                'wait to make sure pulser hardware always has time to finish itself, just in case
                .TestMode = 1
                sw.Wait(PulseWidth / 1000)
                'make sure pulser is completely finished with pulse and all timers and counters are 0 before returning
            End With
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try

    End Sub

#End Region 'graph support

#End Region 'private methods
#Region " Test properties that should not be changed unless you know what you are doing "
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)
        Return MyBase.GenericCheckRecords(NewDBase, MainTableName)
    End Function
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub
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
    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return &H71
        End Get
    End Property
    ''' <summary>
    ''' Deletes this setup's row and its stress settings, then drops the connection, so storing and
    ''' restoring do nothing until SetDBase runs again.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MainTableName)
        Stress.DeleteStressFromDB()
        DBptr = Nothing
    End Sub
    ''' <summary>
    ''' Reads the row for this Setup; if there is none it inserts a row holding only Setup and reads
    ''' again. Values go straight into the backing fields, skipping the property setters' validation
    ''' and Math.Abs, so stored values load unchanged. Nullable columns go through NullableFromDB,
    ''' and the connection is closed in Finally.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim RestoreRS As OleDb.OleDbDataReader, cmd, addcmd As OleDb.OleDbCommand
        If DBptr Is Nothing Then Exit Sub
        Try
            cmd = New OleDb.OleDbCommand("SELECT * FROM STT_WriteProb WHERE Setup=?", DBptr)
            cmd.Parameters.AddWithValue("@Setup", Setup)
            DBptr.Open()
            RestoreRS = cmd.ExecuteReader
            If Not RestoreRS.Read Then
                RestoreRS.Close()
                addcmd = New OleDb.OleDbCommand("INSERT INTO STT_WriteProb (Setup) VALUES (?)", DBptr)
                addcmd.Parameters.AddWithValue("@Setup", CInt(Setup))
                addcmd.ExecuteNonQuery()
                RestoreRS = cmd.ExecuteReader
                RestoreRS.Read()
            End If
            With RestoreRS
                mvarCycles = CInt(!Cycles)
                mvarSweepFrom = CSng(!SweepFrom)
                mvarSweepTo = CSng(!SweepTo)
                mvarSweepInc = CSng(!SweepInc)
                mvarPulseWidth = CSng(!PulseWidth)
                NullableFromDB(!HBias, mvarHBias)
                ' ResetOption and MeasureSign are stored as 0 or 1 by StoreParameters and read
                ' back as Booleans here.
                ResetUsingPulse = CShort(!ResetOption) <> 0S
                mvarResetField = CSng(!ResetField)
                mvarResetPulseAmp = CSng(!ResetPulseAmp)
                mvarresetpulsewidth = CSng(!ResetPulseWidth)
                MeasureResetResistance = CBool(!MeasureResetResistance)
                NullableFromDB(!MeasVBias, mvarMeasVBias)
                mvarAverages = CShort(!Average)
                NullableFromDB(!TMR, TMR)
                MeasureRL = (CShort(!MeasureSign) <> 0S)
                SaveRawRes = CBool(!SaveRawRes)
                RhPulsePolarity = CBool(!RhPulsePolarity)
                TestMethod = CType(CByte(!TestMethod), WPTestMethods)
                Stress.RestoreParameters(TestID, Setup)
            End With
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            If Not DBptr.State = ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Order matters. It makes the result and saves the biases and ADC flags, resets the device,
    ''' measures the starting resistance with auto gain calibration allowed, and then turns that
    ''' calibration off. It runs the chosen routine, computes statistics, appends raw data, grades
    ''' and logs. Finally restores the flags, bias mode, biases and sensors even when an exception
    ''' was handled.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim LPhaseChannel As Short
        Dim LCRes As Single
        Dim PtrBias0, PtrBias1 As Single
        Dim LPhaseSenseDefault, LCompSenseDefault, LCompChannel As Short
        Dim LOldSensorsEnabledSetting, LOldAutoLoGainCalSetting, SensorMode As Boolean
        Dim sw As New CStopWatchMM
        Dim jjj As Short
        Dim err As Short
        Dim RstResistance As Single
        Dim r1, r0 As Short
        Dim cCnt As Integer, totCNT As Integer, totPulseCnt As Integer
        Dim rslt As New ResultNet
        Dim BiasArray(1) As Single
        Dim swTestTimeElapsed As New CStopWatchMM
        Try
            AbortTest = qst.QuasiParameters.AbortTest
            If qst.OptionsParameters.AutoClearResults Then _
               ClearResults()
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)
            sw.Reset()
            ' Inserted at index 0, the newest result comes first, which is the index
            ' RaiseNewResultsAvailable and GradeTestNet are given.
            colResults.Insert(0, rslt)
            ' The four fixed columns are rebuilt on each run; raw-data columns are appended after
            ' them only when SaveRawRes is set.
            With rslt.Data.Columns
                .Clear()
                .Add("Pulse Amp (mV)", GetType(Single))
                .Add("Probability (%)", GetType(Single))
                .Add("Rl (Ohm)", GetType(Single))
                .Add("Rh (Ohm)", GetType(Single))
            End With
            For jjj = 1 To rslt.Results.Columns.Count - 1
                rslt.Results.Columns(jjj).DataType = GetType(Single)
            Next jjj
            ' The phase channel follows the MR channel and the comparator channel takes the other;
            ' any other MRChannel value leaves both at 0.
            Select Case qst.QSTHardware.MRChannel
                Case QSTHardware.Chan.RD
                    LPhaseChannel = 0
                    LCompChannel = 1
                Case QSTHardware.Chan.MR
                    LPhaseChannel = 1
                    LCompChannel = 0
            End Select
            RaiseNewInfoAvailable()


            'Version 3.0 - Test is 2 channel and must use 2 biases
            BiasArray(LPhaseChannel) = qst.QSTHardware.GetReadBias(LPhaseChannel)
            If IsMultiPulsers Then BiasArray(LCompChannel) = qst.QSTHardware.GetReadBias(LCompChannel)
            ' The names are crossed: LOldAutoLoGainCalSetting holds UseQSTADC and
            ' LOldSensorsEnabledSetting holds SkipAutoLoGainCal, but Finally writes each back to
            ' the property it came from.
            LOldAutoLoGainCalSetting = qst.Barx2G3Parameters.UseQSTADC
            LOldSensorsEnabledSetting = qst.QSTHardware.SkipAutoLoGainCal
            Dim HasStress As Boolean = Stress.HasEnabledStressItems
            If HasStress Then
                Stress.RunStress(1)
                Stress.RunStress(3)
            End If


            rslt.AddParameters(colParameters)


            ' With Option Strict off, True converts to -1. Measuring Rh gives (-1)^0 = +1 when
            ' RhPulsePolarity is True and (-1)^1 = -1 when False; measuring Rl adds one to the
            ' exponent, which flips the pulse sign.
            Dim PolDir, PulsePolDir As Short
            If Not MeasureRL Then
                PolDir = 1
                PulsePolDir = (-1) ^ (RhPulsePolarity + 1)
            Else
                PolDir = -1
                PulsePolDir = (-1) ^ (RhPulsePolarity + 2)
            End If
            ' Sensors stay off while the bias, field and reset are applied and are turned back on
            ' before the starting resistance is read.
            qst.QSTHardware.SensorsEnabled = False
            SensorMode = Pulsers(CInt(LPhaseChannel)).CurrentSenseMode
            ' GVBiasMode(True) is called only when the pulser is not in current-sense mode, and
            ' Finally calls GVBiasMode(False) under the same condition.
            If Not SensorMode Then GVBiasMode(True)
            'Version 3.x - Test Rebuilt to allow resetting RH after RL measurement - Reset field or pulse are now applied to both the
            'phase and comp channels
            qst.QSTHardware.SetBias(LPhaseChannel, MeasVBias)
            If IsMultiPulsers Then qst.QSTHardware.SetBias(LCompChannel, MeasVBias)
            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias)
            ' The starting reset uses the same field or pulse as the per-cycle reset in the
            ' Original method, with a sign opposite to the measured direction, so the sweep starts
            ' from the reset state.
            If Not ResetUsingPulse Then
                qst.QSTHardware.SetFieldNoDelay(0&, -1 * PolDir * mvarResetField)
                GTimer.Wait(10.0F)
                qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias)
            Else
                DoPulse(LPhaseChannel, -1 * PulsePolDir * mvarResetPulseAmp, mvarresetpulsewidth)
            End If

            qst.QSTHardware.SensorsEnabled = True
            QSTProgress(Me) = 0
            qst.Barx2G3Parameters.UseQSTADC = True
            qst.QSTHardware.SkipAutoLoGainCal = False
            ' This reading becomes InitRes for every routine, from which the other state is
            ' derived through TMR.
            RstResistance = MeasureQSTRes(Averages, LPhaseChannel, Application.Channels.RD)
            qst.QSTHardware.SkipAutoLoGainCal = True


            ' Placeholder values; the Mean and STd results are added later by
            ' CalculateNormDistParams.
            rslt.AddResult(myNV.Prob, 0, 1, True)
            rslt.AddResult(myNV.RL, 0, 1, True)
            rslt.AddResult(myNV.Rh, 0, 1, True)

            ' CInt rounds half to even: From 200, To 505 and Inc 10 give 31.5, so 32 steps, and
            ' the Original sweep then reaches 510.
            totPulseCnt = CInt(Math.Abs(mvarSweepFrom - mvarSweepTo) / Math.Abs(mvarSweepInc) + 1)
            ' Sized (steps, Cycles + 1), so column 0 holds the amplitude and columns 1 to Cycles
            ' hold one reading each.
            If SaveRawRes Then ReDim ResDataArray(totPulseCnt - 1, mvarCycles)

            If SaveRawRes And MeasureResetResistance Then
                ReDim ResetResDataArray(totPulseCnt - 1, mvarCycles)
            End If

            ' The VSwitch method ignores totPulseCnt and builds one row per ramp step instead.
            Select Case TestMethod
                Case WPTestMethods.Original
                    DoRunTestOriginal(rslt.Data, LPhaseChannel, PolDir, RstResistance, PulsePolDir, totPulseCnt)
                Case WPTestMethods.Endurance
                    DoRunTestEndurance(rslt.Data, LPhaseChannel, PolDir, RstResistance, PulsePolDir, totPulseCnt)
                Case WPTestMethods.VSwitch
                    Call DoRunTestVSwitch(rslt.Data, LPhaseChannel, PolDir, RstResistance, PulsePolDir)
            End Select
            If HasStress Then Stress.RunStress(2)

            ' Statistics are skipped on abort, but the 50% point and spread are computed either
            ' way.
            If Not AbortTest Then _
               CalcStatsNoFormat("Data", rslt, 1)
            CalculateNormDistParams(rslt)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rslt)

            If SaveRawRes Then 'do raw results for MR channel only
                'finally add the raw data, this prob should be done before Statistics
                Dim ColNumber As Short
                ColNumber = CShort(rslt.Data.Columns.Count - 1)
                If rslt.Data.Rows.Count - 1 < UBound(ResDataArray, 2) - 1 Then
                    totPulseCnt = UBound(ResDataArray, 2) - 1
                Else
                    totPulseCnt = rslt.Data.Rows.Count - 1
                End If
                ' ColNumber was taken before the columns grew, so ColNumber+1 is "Cycle #" and
                ' ColNumber+2+r1 is amplitude step r1.
                ChecknUpdateDataColumns(rslt.Data, 4, UBound(ResDataArray, 1) + 2)
                ' The raw data is transposed: row r0 - 1 is cycle r0, and each column after "Cycle
                ' #" is one amplitude. With more cycles than amplitudes, rows are added for the
                ' remaining cycles.
                For r0 = 1 To UBound(ResDataArray, 2)
                    If r0 > rslt.Data.Rows.Count Then rslt.Data.Rows.Add()
                    rslt.Data.Rows(r0 - 1)(ColNumber + 1) = r0
                    'You can't add results columns at this point, the results arrays are already allocated in a separate
                    'array, so I will put the raw data into datarows with an add
                    For r1 = 0 To UBound(ResDataArray, 1)
                        rslt.Data.Rows(r0 - 1)(ColNumber + r1 + 2) = ResDataArray(r1, r0)
                    Next
                Next
                'now do resetresistance data array

                If MeasureResetResistance Then
                    ColNumber = CShort(rslt.Data.Columns.Count - 1)
                    If rslt.Data.Rows.Count - 1 < UBound(ResetResDataArray, 2) - 1 Then
                        totPulseCnt = UBound(ResetResDataArray, 2) - 1
                    Else
                        totPulseCnt = rslt.Data.Rows.Count - 1
                    End If
                    ' The target counts a second block as wide as the first, and the reset data
                    ' starts after the columns that exist at this point.
                    ChecknUpdateDataColumns2(rslt.Data, 4, UBound(ResDataArray, 1) + 2 + UBound(ResetResDataArray, 1) + 2)
                    For r0 = 1 To UBound(ResetResDataArray, 2)
                        rslt.Data.Rows(r0 - 1)(ColNumber + 1) = r0
                        'You can't add results columns at this point, the results arrays are already allocated in a separate
                        'array, so I will put the raw data into datarows with an add
                        For r1 = 0 To UBound(ResetResDataArray, 1)
                            rslt.Data.Rows(r0 - 1)(ColNumber + r1 + 2) = ResetResDataArray(r1, r0)
                        Next
                    Next
                End If 'reset res data
            Else
                ' Without raw data only the four fixed columns are kept.
                While rslt.Data.Columns.Count > 4
                    rslt.Data.Columns.RemoveAt(4)
                End While
            End If ' need to save raw data

            RaiseNewResultsAvailable(0)
            qst.GradingParameters.GradeTestNet(Me, 0)
            ' sw was reset at the start, so the elapsed time covers the whole run in seconds.
            rslt.AddInfo(Me, sw.ElapsedMilliseconds / 1000.0F, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            qst.QSTHardware.SetField(0S, qst.SystemParameters.DefaultField)
            ' Logged only for a run that was not aborted and outside production mode.
            If (Not AbortTest) And (Not qst.QuasiParameters.ProductionMode) Then _
               qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' Runs even after an exception, so the ADC and calibration flags, bias mode, biases
            ' and sensors go back to their earlier state.
            qst.QSTHardware.SkipAutoLoGainCal = LOldSensorsEnabledSetting
            qst.Barx2G3Parameters.UseQSTADC = LOldAutoLoGainCalSetting
            If Not SensorMode Then GVBiasMode(False)
            qst.QSTHardware.SetBias(LPhaseChannel, BiasArray(LPhaseChannel))
            If IsMultiPulsers Then qst.QSTHardware.SetBias(LCompChannel, BiasArray(LCompChannel))
            qst.QSTHardware.SensorsEnabled = True
            QSTProgress(Me) = 0
        End Try
    End Sub

    ''' <summary>
    ''' Stress gets the same database and its owner test and setup, which its own store and restore
    ''' calls use.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        MyBase.GenericSetDBase(DBptr, NewDBase)
        Stress.OwnerTestID = TestID
        Stress.OwnerSetupNumber = Setup
        Stress.SetDBase(NewDBase, voidParam)
    End Sub
    ''' <summary>
    ''' Uses a command builder over the Setup query, with bracket-quoted names, to write one row.
    ''' Fill returning zero adds a blank row, which Update then inserts; otherwise the existing row
    ''' is updated. Stress is stored after this test's row.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim StoreRS As New DataTable
        Dim StoreAdapt As OleDb.OleDbDataAdapter
        Dim StoreCB As OleDb.OleDbCommandBuilder
        Dim SelectFromStore As OleDb.OleDbCommand
        Dim newrow As DataRow
        Try
            SelectFromStore = New OleDb.OleDbCommand("SELECT * FROM STT_WriteProb WHERE Setup=?", DBptr)
            SelectFromStore.Parameters.AddWithValue("@Setup", Setup)
            StoreAdapt = New OleDb.OleDbDataAdapter(SelectFromStore)
            StoreCB = New OleDb.OleDbCommandBuilder(StoreAdapt) With {.QuotePrefix = "[", .QuoteSuffix = "]"}
            DBptr.Open()
            StoreAdapt.UpdateCommand = StoreCB.GetUpdateCommand
            StoreAdapt.InsertCommand = StoreCB.GetInsertCommand
            If StoreAdapt.Fill(StoreRS) = 0 Then StoreRS.Rows.Add()
            newrow = StoreRS.Rows(0)
            newrow("Setup") = Setup : newrow("Cycles") = mvarCycles
            newrow("SweepFrom") = mvarSweepFrom : newrow("SweepTo") = mvarSweepTo : newrow("SweepInc") = mvarSweepInc
            newrow("PulseWidth") = mvarPulseWidth
            newrow("HBias") = NullableToDB(mvarHBias)
            newrow("ResetOption") = IIf(ResetUsingPulse, 1, 0)
            newrow("ResetField") = mvarResetField
            newrow("ResetPulseAmp") = mvarResetPulseAmp
            newrow("ResetPulseWidth") = mvarresetpulsewidth
            newrow("MeasureResetResistance") = MeasureResetResistance
            newrow("MeasVBias") = NullableToDB(mvarMeasVBias)
            newrow("Average") = mvarAverages

            newrow("TMR") = NullableToDB(TMR)
            newrow("MeasureSign") = IIf(MeasureRL, 1, 0)
            newrow("SaveRawRes") = SaveRawRes
            newrow("RhPulsePolarity") = RhPulsePolarity
            newrow("TestMethod") = TestMethod
            StoreAdapt.Update(StoreRS)
            'store stress object
            Stress.StoreParametersNew(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If Not DBptr.State = ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Names of the results registered and added per run; Prob, RL and Rh match the fixed data
    ''' column headers created in RunTest.
    ''' </summary>
    Public Class NV
        Public Prob As String = "Probability (%)"
        Public RL As String = "Rl (Ohm)"
        Public Rh As String = "Rh (Ohm)"
        Public Mean As String = "Mean (mV)"
        Public STd As String = "Standard Deviation"
    End Class
End Class
