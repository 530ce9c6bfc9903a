' Runs a voltage-switching test on the device through the pulser on the active MR channel, and
' keeps its settings in the STT2_VSwitch2 table, one row per Setup. RunTest saves the hardware
' state and can pick a read bias from measured low and high resistances. It then measures the
' starting resistance, computes or searches a comparator threshold in uA, loads a ramp sequence
' with SetPulserRampParameters and waits for it to finish. Pulser counts become per-cycle Rl and
' Rh switching amplitudes, and statistics, grading and logging follow. The threshold searches and
' GetHiandLowValues move the field or fire single pulses through DoResetPulse, and RunTest's
' Finally puts the biases, field, comparator mode and ADC selection back.
Imports System.Data.OleDb
Imports Quasi97
Imports System.Windows.Forms
Imports QPSSplitLib
Imports STTPulserLib

Public Class clsVSwitch2
    Inherits clsQSTTestNET
    ''' <summary>
    ''' Registers every user-editable setting by display name and property name so the framework can
    ''' show and set them. It also registers the result names from myNres. VBias, HBias and TMR are
    ''' registered as nullable, so they may be left empty.
    ''' </summary>
    Public Sub New()
        Try
            colParameters.Add(New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True))
            colParameters.Add(New clsTestParam("Reset Field (Oe)", "ResetField", Me, ResetField.GetType, True))
            colParameters.Add(New clsTestParam("Sweep From (mV)", "SweepFrom", Me, SweepFrom.GetType, True))
            colParameters.Add(New clsTestParam("Sweep To (mV)", "SweepTo", Me, SweepTo.GetType, True))
            colParameters.Add(New clsTestParam("Sweep Inc (mV)", "SweepIncrement", Me, SweepIncrement.GetType, True))
            colParameters.Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True))
            colParameters.Add(New clsTestParam("V Bias (mV)", "VBias", Me, GetType(Nullable(Of Single)), True) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("H Bias (Oe)", "HBias", Me, GetType(Nullable(Of Single)), True) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("TMR", "TMR", Me, GetType(Nullable(Of Single)), True) With {.AllowNull = True})

            RegisterResults(myNres)
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try


        ' Starts with no override threshold, so RunTest computes the threshold from bias and
        ' resistance until a search sets a nonzero value.
        OverrideThreshold = 0
    End Sub
    Private Const myTableName As String = "STT2_VSwitch2"
    Private DBPtr As OleDbConnection
    ''' <summary>
    ''' Prefix added to every message sent to ExceptionHandler from this class.
    ''' </summary>
    Private Const ERRModID As String = "clsVSwitchFast: "
    Public Shared SharedTestID As String = "V-Switch2"
    ''' <summary>
    ''' Display names of the scalar results. RunTest adds results under these names, and the
    ''' constructor registers them.
    ''' </summary>
    Public Class NRes
        Public rlSwV As String = "Rl Switch Voltage (mV)"
        Public rhSwV As String = "Rh Switch Voltage (mV)"
        Public initRh As String = "Init Rh (Ohm)"
        Public Thresh As String = "Threshold (uA)"
        Public resAutoVBias As String = "AutoVBias (mV)"

    End Class
    ''' <summary>
    ''' Shared by every instance, so all instances report results under the same names.
    ''' </summary>
    Public Shared myNres As New NRes
    Dim mvarAutoDetectMaxVBias As Single = 100
    ''' <summary>
    ''' Bias in mV that RunTest actually uses as the middle phase level and for coarse threshold
    ''' scans. The VBias setter and RunTest both overwrite it.
    ''' </summary>
    Dim mvarAutoVBiasSet As Single = 40
    ''' <summary>
    ''' Comparator threshold that replaces the computed midpoint when useOverrideThresh is on and
    ''' the value is nonzero. The threshold searches write it and set it to 0 when a search fails.
    ''' </summary>
    Public OverrideThreshold As Single
    Public useOverrideThresh As Boolean = False

    ''' <summary>
    ''' Smallest up/down threshold separation, in comparator DAC counts, that a field threshold
    ''' search accepts as a real switch.
    ''' </summary>
    Public Property noiseDACResolution As Short = 50
    ''' <summary>
    ''' The field threshold searches overwrite up and down with the thresholds measured at the set
    ''' and reset fields. They are not stored to the database.
    ''' </summary>
    Public Property up As Short = 10
    Public Property down As Short = 10
    ''' <summary>
    ''' Chooses which phase-pattern level is read as the high-bias level. Passed on to the saw
    ''' pattern as well.
    ''' </summary>
    Public Property normalMTJ As Boolean = True

    Dim mvarVBias As Nullable(Of Single)
    Dim mvarPulses As Short
    Public mvarSetField As Single
    Public mvarResetField As Single
    Public mvarThreshHighField As Single
    Public mvarThreshLowField As Single
    Public mvarThreshHighPulse As Single
    Public mvarThreshLowPulse As Single

    Dim mvarStartingV As Single 'mV
    Dim mvarStopV As Single
    Dim mvarVInc As Single 'mV
    Dim mvarPulseWidth As Single 'us
    Dim mvarHBias As Nullable(Of Single)
    Dim mvarTMR As Nullable(Of Single)
    Dim mvarCycles As Short
    Dim mvarAutoDetectThresholdBy As Integer = 0 '0 not use, 1 = Pulse, 2 = Field

    Public ReportPercentile As Single
    Public Stress As New clsStress With {.ID = "Stress"}

    ''' <summary>
    ''' Out-of-range values (below 1 or above 25000) are ignored silently, and the previous count is
    ''' kept.
    ''' </summary>
    Public Overrides Property Cycles As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal value As Integer)
            If value < 1 Or value > 25000 Then Exit Property
            mvarCycles = CShort(value)
        End Set
    End Property

    Public Property TMR As Nullable(Of Single)
        Get
            Return mvarTMR
        End Get
        Set(ByVal value As Nullable(Of Single))
            mvarTMR = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is always accepted. A value is kept only if it lies within the hardware field
    ''' limits, otherwise the old value stays.
    ''' </summary>
    Public Property HBias As Nullable(Of Single)
        Get
            Return mvarHBias
        End Get
        Set(ByVal value As Nullable(Of Single))
            If Not value.HasValue Then
                mvarHBias = value
            ElseIf ValidateItem(value.Value, qst.QSTHardware.MinField, qst.QSTHardware.MaxField, TestID & ": HBias") Then
                mvarHBias = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Limits come from the pulser on the current MR channel, so the allowed range follows
    ''' whichever channel is active when the value is set.
    ''' </summary>
    Public Property PulseWidth As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth, TestID & "." & UserName & " : PulseWidth") Then
                mvarPulseWidth = value
            End If
        End Set
    End Property

    Public Property ResetField As Single
        Get
            Return mvarResetField
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, qst.QSTHardware.MinField, qst.QSTHardware.MaxField, TestID & ": ResetField") Then
                mvarResetField = value
            End If
        End Set
    End Property

    Public Property SweepFrom As Single
        Get
            Return mvarStartingV
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, -2000, 2000, "BiasSweepFrom") Then
                mvarStartingV = value
            End If
        End Set
    End Property

    Public Property SweepTo As Single
        Get
            Return mvarStopV
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, -2000, 2000, "BiasSweepTO") Then
                mvarStopV = value
            End If
        End Set
    End Property

    Public Property SweepIncrement As Single
        Get
            Return mvarVInc
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, 1, 1000, "BiasSweepIncrement") Then
                mvarVInc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A valid bias also becomes the working auto bias, so the next run starts from the user's
    ''' value.
    ''' </summary>
    Public Property VBias As Nullable(Of Single)
        Get
            Return mvarVBias
        End Get
        Set(ByVal value As Nullable(Of Single))
            If Not value.HasValue Then
                mvarVBias = value
            ElseIf ValidateItem(value.Value, 10, 1000, "VBias") Then
                mvarVBias = value
                mvarAutoVBiasSet = mvarVBias.Value
            End If
        End Set
    End Property

    Public Property AutoDetectThresholdBy As Integer
        Get
            Return mvarAutoDetectThresholdBy
        End Get
        Set(ByVal value As Integer)
            mvarAutoDetectThresholdBy = value
        End Set
    End Property

    Public Property AutoDetectVBias As Boolean = True

    ''' <summary>
    ''' The range is the clamp voltage scaled by 1000 in both directions. For example, a clamp of
    ''' 1.5 allows -1500 to 1500.
    ''' </summary>
    Public Property AutoDetectMaxVBias As Single
        Get
            Return mvarAutoDetectMaxVBias
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, qst.SystemParameters.ClampVoltage * -1000, qst.SystemParameters.ClampVoltage * 1000, TestID & ":AutoDetectMaxVBias") Then
                mvarAutoDetectMaxVBias = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the shared base-class check against this test's table.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, myTableName)
    End Function


    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)

    End Sub

    ''' <summary>
    ''' -1 means the UI draws no graph for this test.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsGraph As Short  'UI to use graph(s), if >=0 then its the data series index to be graphed 
        Get
            Return -1
        End Get
    End Property
    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean ' Indicates if there is a Result vector (per cycle)
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Sums to 119: bits 1, 2, 4, 16, 32 and 64 set, and bit 8 clear.
    ''' </summary>
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            '64: isAdvanceRunning()
            Return 1 + 2 + 4 + 16 + 32 + 64 'IsPulser + IsQPS + IsR2G3 + QPSUpdateInfo  '+ QST needs Advance
        End Get
    End Property
    ''' <summary>
    ''' Deletes this Setup's row and then the matching stress settings, so the two do not fall out
    ''' of step.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, myTableName)
        If Stress IsNot Nothing Then
            Stress.DeleteStressFromDB()
        End If
    End Sub

    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        Stress.SetDBase(NewDBase)
    End Sub
    Public Overrides ReadOnly Property TestID As String  'used in DB
        Get
            Return SharedTestID
        End Get
    End Property
    ''' <summary>
    ''' True only when QST hardware is present but the Barx2G3 unit or a pulser is absent. Without
    ''' QST hardware the test reports itself available.
    ''' </summary>
    Public Overrides ReadOnly Property TestNotAvailable As Boolean 'returns True if Test is Not available (Hardware missing etc.)
        Get
            Return qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property
    Public Property ThreshHighField As Single
        Get
            Return mvarThreshHighField
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, qst.QSTHardware.MinField, qst.QSTHardware.MaxField, TestID & ": TresholdDetectHighField") Then
                mvarThreshHighField = value
            End If
        End Set
    End Property
    Public Property ThreshlowField As Single
        Get
            Return mvarThreshLowField
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, qst.QSTHardware.MinField, qst.QSTHardware.MaxField, TestID & ": TresholdDetectLowField") Then
                mvarThreshLowField = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rounded to a whole number by CShort before being stored, although the field is Single.
    ''' </summary>
    Public Property ThreshHighPulse As Single
        Get
            Return mvarThreshHighPulse
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, Pulsers(qst.QSTHardware.MRChannel).MinVBias, Pulsers(qst.QSTHardware.MRChannel).MaxVBias, TestID & "." & UserName & " : TresholdDetectHighPulse") Then
                mvarThreshHighPulse = CShort(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same limits and rounding as ThreshHighPulse.
    ''' </summary>
    Public Property ThreshLowPulse As Single
        Get
            Return mvarThreshLowPulse
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, Pulsers(qst.QSTHardware.MRChannel).MinVBias, Pulsers(qst.QSTHardware.MRChannel).MaxVBias, TestID & "." & UserName & " : TresholdDetectLowPulse") Then
                mvarThreshLowPulse = CShort(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads this Setup's row into the backing fields. Most values bypass the property validators;
    ''' AutoDetectMaxVBias goes through its setter and is range-checked. If no row exists, one is
    ''' inserted with only Setup filled, then read back.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim StoreAfter As Boolean
        Try
            DBPtr.Open()

            Dim DBdata As OleDbDataReader
            Dim DBCmd As New OleDbCommand("SELECT * FROM STT2_VSwitch2 WHERE Setup=" & Setup)
            Dim DBCmd2 As OleDbCommand
            DBCmd.Connection = DBPtr
            DBCmd.ExecuteScalar()
            DBdata = DBCmd.ExecuteReader()
            ' No row for this Setup: the reader must be closed before the insert can run on the
            ' same connection.
            If DBdata.Read = False Then
                ' make up a new record for user
                DBdata.Close()
                DBCmd2 = New OleDbCommand("INSERT INTO STT2_VSwitch2 (Setup) VALUES (" & Setup & ")", DBPtr)
                DBCmd2.ExecuteNonQuery()
                DBCmd.ExecuteNonQuery()
                DBdata = DBCmd.ExecuteReader()
                DBdata.Read()
            End If
            ' Column names here must match those written in StoreParameters, including the
            ' Treshold spelling.
            If DBdata IsNot Nothing Then
                NullableFromDB(DBdata("VBias"), mvarVBias)
                mvarResetField = DBdata("ResetField")
                mvarStartingV = DBdata("SweepFrom") 'mV
                mvarStopV = DBdata("SweepTo")
                mvarVInc = DBdata("SweepInc")
                mvarPulseWidth = DBdata("PulseWidth")
                NullableFromDB(DBdata("HBias"), mvarHBias)
                NullableFromDB(DBdata("TMR"), mvarTMR)
                mvarCycles = DBdata("Cycles")
                ReportPercentile = DBdata("ReportPercentile")
                normalMTJ = DBdata("normalMTJ")
                mvarThreshHighField = DBdata("TresholdHighField")
                mvarThreshLowField = DBdata("TresholdLowField")
                mvarThreshHighPulse = DBdata("TresholdHighPulse")
                mvarThreshLowPulse = DBdata("TresholdLowPulse")
                mvarAutoDetectThresholdBy = DBdata("AutoDetectThresholdBy")
                useOverrideThresh = DBdata("useOverrideThresh")
                AutoDetectVBias = DBdata("AutoDetectVBias")
                AutoDetectMaxVBias = DBdata("AutoDetectMaxVBias")
            End If
            ' Stress settings are restored for the same TestID and Setup, then listeners are told
            ' the parameters changed.
            Stress.RestoreParameters(TestID, Setup)
            If StoreAfter Then StoreParameters()
            RaiseRestoreParams()

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' The connection is closed even after a failure, so later database calls can open it
            ' again.
            If DBPtr.State = ConnectionState.Open Then
                DBPtr.Close()
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Runs one measurement. The Finally block puts back the original hardware state even if a step
    ''' throws. StateSaved stays False until the comparator mode has been captured, so an early
    ''' failure does not restore values that were never read.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim PulserIDX As Short
        Dim OtherPulser As Short
        Dim V_Bias_other(1) As Single
        Dim CurrentField As Single
        Dim oldComparatorState As Boolean
        Dim StateSaved As Boolean = False
        ' The ADC selection is saved and forced off for the test. Finally puts it back.
        Dim varUseQSTADC As Boolean = qst.Barx2G3Parameters.UseQSTADC
        Try
            Dim V As Single
            Dim sw As New CStopWatchMM
            Dim NewR As New ResultNet
            Dim vBiasSet As Single
            NewR.DataValueToIgnore = 0.000001

            Dim res As Single
            If qst.OptionsParameters.AutoClearResults Then ClearResults()
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            sw.Reset()
            ' The new result goes first in colResults, so index 0 is always the latest run.
            colResults.Insert(0, NewR)

            qst.Barx2G3Parameters.UseQSTADC = False
            qst.QSTHardware.SkipAutoLoGainCal = False
            Dim StressOn As Boolean = Stress.HasEnabledStressItems
            If StressOn Then Stress.RunStress(clsStress.eCallPoint.atBefore)
            NewR.AddParameters(colParameters)


            If StressOn Then Stress.RunStress(clsStress.eCallPoint.atAfter)

            ' Only channels 0 and 1 are mapped. The other pulser is the one not under test.
            Select Case qst.QSTHardware.MRChannel
                Case 0
                    PulserIDX = 0
                    OtherPulser = 1
                Case 1
                    PulserIDX = 1
                    OtherPulser = 0
            End Select
            ' Read biases are captured before they are changed, so Finally can restore them.
            V_Bias_other(PulserIDX) = qst.QSTHardware.GetReadBias(PulserIDX)
            If IsMultiPulsers Then V_Bias_other(OtherPulser) = qst.QSTHardware.GetReadBias(OtherPulser)

            If QPSSplit IsNot Nothing Then
                CurrentField = QPSSplit.GetField
            Else
                CurrentField = qst.QSTHardware.GetField
            End If
            ' Current-sense mode is switched on only if it was off, and Finally switches it back
            ' off only in that case.
            oldComparatorState = Pulsers(PulserIDX).CurrentSenseMode
            StateSaved = True
            If Not oldComparatorState Then GCurrentSenseMode(True)

            qst.QSTHardware.SetBias(PulserIDX, mvarVBias)
            If IsMultiPulsers Then qst.QSTHardware.SetBias(OtherPulser, 0)

            ' Columns are rebuilt for each run: the cycle number plus the low- and high-state
            ' switching amplitudes in mV.
            Dim MysystemData As DataColumnCollection = NewR.Data.Columns
            MysystemData.Clear()
            MysystemData.Add("Cycle", GetType(Integer))
            MysystemData.Add("Rl Amp (mV)", GetType(Single))
            MysystemData.Add("Rh Amp (mV)", GetType(Single))

            ' Seeds the working bias with the user's VBias. It stays there unless auto detection
            ' raises it.
            mvarAutoVBiasSet = mvarVBias
            Dim UpToSet As Single
            Dim DownToSet As Single
            Dim UpResult As Single
            Dim DownResult As Single
            Dim AutovBias As Single
            ' Measures both resistance states, with pulses for mode 1 or with plus and minus
            ' ResetField for mode 2, and derives a bias of 0.01 × Rhigh × Rlow / (Rhigh − Rlow).
            If AutoDetectVBias Then

                If AutoDetectThresholdBy = 1 Then
                    GetHiandLowValues(1, mvarThreshHighPulse, mvarThreshLowPulse, UpResult, DownResult)
                ElseIf AutoDetectThresholdBy = 2 Then
                    GetHiandLowValues(0, ResetField, -ResetField, UpResult, DownResult)
                End If

                UpToSet = Math.Max(UpResult, DownResult)
                DownToSet = Math.Min(UpResult, DownResult)
                ' For example, Rhigh 2000 and Rlow 1000 give 0.01 × 2000 / (1000 / 1000) = 20 mV.
                AutovBias = 0.01 * UpToSet / ((UpToSet - DownToSet) / DownToSet)
                ' The bias is only ever raised, never lowered, and never above AutoDetectMaxVBias.
                ' For example, with VBias 10, a computed 20 and a max of 100, the bias becomes 20.
                If VBias.Value < AutovBias Then
                    vBiasSet = Math.Min(AutovBias, AutoDetectMaxVBias)
                    mvarAutoVBiasSet = vBiasSet
                    qst.QSTHardware.SetBias(qst.QSTHardware.MRChannel, vBiasSet)
                Else
                    vBiasSet = VBias.Value
                    mvarAutoVBiasSet = vBiasSet
                End If
            End If
            ' Resets the device with ResetField before reading the initial resistance at the full
            ' 255 setting.
            If QPSSplit IsNot Nothing Then QPSSplit.SetField(mvarResetField) Else qst.QSTHardware.SetField(, mvarResetField)

            res = MeasureQSTRes(255, PulserIDX, Channels.RD)
            ' HBias must hold a value.
            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(mvarHBias.Value)
            Else
                qst.QSTHardware.SetField(, mvarHBias.Value)
            End If


            Dim CurrentThresholdH As Single
            Dim CurrentThresholdL As Single
            ' A successful search stores a nonzero OverrideThreshold, which the next block then
            ' uses for both thresholds.
            If useOverrideThresh Then
                If AutoDetectThresholdBy = 1 Then
                    GetOverTHresholdCoarseSteps(mvarThreshHighPulse, mvarThreshLowPulse, mvarAutoVBiasSet, 10)
                ElseIf AutoDetectThresholdBy = 2 Then
                    GetOverTHresholdFieldCoarseSteps(mvarThreshHighField, mvarThreshLowField, 10)
                End If
            End If
            ' Without an override, the thresholds are the currents in uA at the working bias
            ' through ROut plus the high resistance, and through ROut plus the resistance reduced
            ' by TMR.
            If OverrideThreshold = 0 Or (useOverrideThresh = False) Then
                CurrentThresholdH = 1000 * (mvarAutoVBiasSet / (Pulsers(PulserIDX).ROut + res))
                ' For example, bias 40 mV, ROut 50, res 2000 and TMR 1 give H = 40000 / 2050 ≈
                ' 19.5 uA and L = 40000 / 1050 ≈ 38.1 uA.
                CurrentThresholdL = 1000 * (mvarAutoVBiasSet / (Pulsers(PulserIDX).ROut + res / (TMR.Value + 1)))
            Else
                CurrentThresholdH = OverrideThreshold
                CurrentThresholdL = OverrideThreshold
            End If
            ' The comparator is set halfway between the two state currents; in the example above,
            ' about 28.8 uA.
            V = (CurrentThresholdH + CurrentThresholdL) / 2
            SetPulserRampParameters(PulserIDX, V)

            Dim sw2 As New CStopWatchMM
            ' Waits one pulse width before polling, so the sequence has started.
            sw2.Wait(mvarPulseWidth / 1000)
            sw2.Reset()
            While (CBool(Pulsers(PulserIDX).CheckRunStatus And Not AbortTest))
                ' The UI message loop is pumped only when the estimated run is long. For example,
                ' 1000 cycles at 50 us give 2 × 1000 × 52 / 1000 = 104 > 100.
                If ((2 * mvarCycles) * (mvarPulseWidth + 2) / 1000 > 100) Then System.Windows.Forms.Application.DoEvents()
            End While

            ' The sequence is stopped and the pulser put in mode 1 before the counts are read
            ' back.
            Pulsers(PulserIDX).AbortSequence()
            Pulsers(PulserIDX).TestMode = 1
            Dim Y As Integer

            ' One row per cycle, first with a large placeholder amplitude.
            For Y = 0 To mvarCycles - 1
                NewR.Data.Rows.Add(Y + 1, 10000, 10000)     '~10000
            Next Y
            Dim ptr(,) As Integer
            ReDim ptr(0, 0)
            Pulsers(PulserIDX).LoadTestResults(ptr)
            Dim testcount As Integer
            Dim SawMinSV As Single
            Dim HbiasSV As Single
            Dim LBiasSV As Single
            testcount = 2

            Pulsers(PulserIDX).GetSawPattern(0, 0, SawMinSV)
            If normalMTJ Then
                Pulsers(PulserIDX).GetPhasePattern(0, HbiasSV, 0, LBiasSV)
            Else
                Pulsers(PulserIDX).GetPhasePattern(0, LBiasSV, 0, HbiasSV)
            End If

            ' Placeholders are replaced with a near-zero value, so cycles the pulser did not
            ' report stay nonzero but negligible.
            For Y = 0 To NewR.Data.Rows.Count - 1
                NewR.Data.Rows(Y).Item(1) = CDbl(0.000000000000001)
                NewR.Data.Rows(Y).Item(2) = CDbl(0.000000000000001)
            Next Y

            ' Results are read in pairs from the third entry on: first the low-state count, then
            ' the high-state count. With (1 + Cycles) × 2 repetitions, skipping the first pair
            ' leaves two entries per cycle. Each count is scaled by the saw step and offset from
            ' its phase level. Filling stops when the entries run out.
            For Y = 0 To NewR.Data.Rows.Count - 1
                If (testcount > UBound(ptr, 1)) Then Exit For
                NewR.Data.Rows(Y).Item(1) = (LBiasSV + (ptr(testcount, 1) * SawMinSV))
                testcount = testcount + 1
                If (testcount > UBound(ptr, 1)) Then Exit For
                NewR.Data.Rows(Y).Item(2) = (HbiasSV - (ptr(testcount, 1) * SawMinSV))
                testcount = testcount + 1
            Next Y

            ' Placeholders for the two switching-voltage results. CalcStats over the Data table
            ' follows.
            NewR.AddResult(myNres.rlSwV, "0")
            NewR.AddResult(myNres.rhSwV, "0")
            NewR.DataValueToIgnore = 0
            NewR.UseAllDataValues = False

            NewR.CalcStats("Data")

            NewR.AddResult(myNres.initRh, res)
            NewR.AddResult(myNres.Thresh, V)
            ' vBiasSet stays 0 when AutoDetectVBias is off.
            NewR.AddResult(myNres.resAutoVBias, vBiasSet, True)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", NewR)
            qst.GradingParameters.GradeTestNet(Me)
            NewR.AddInfo(Me, sw.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()

            RaiseNewDataAvailable(colResults.Count, 1, -1, 0)
            RaiseNewDataAvailable(colResults.Count, 2, -1, 1)
            RaiseNewResultsAvailable(New Integer() {0})

            ' Aborted runs and production mode are not logged.
            If (Not AbortTest) And (Not qst.QuasiParameters.ProductionMode) Then
                qst.QuasiParameters.LogResults(Me)
            End If
            If StressOn Then Stress.RunStress(clsStress.eCallPoint.atForever)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' The run finishes, after an error too, by restoring the ADC selection and, once they
            ' were captured, the comparator mode, both read biases and the field.
            'store info here:
            qst.Barx2G3Parameters.UseQSTADC = varUseQSTADC
            If StateSaved Then
                If Not oldComparatorState Then GCurrentSenseMode(False)
                qst.QSTHardware.SetBias(PulserIDX, V_Bias_other(PulserIDX))
                If IsMultiPulsers Then qst.QSTHardware.SetBias(OtherPulser, V_Bias_other(OtherPulser))
                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(CurrentField)
                Else
                    qst.QSTHardware.SetField(, CurrentField)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Column 1 (Rl) is drawn with line type 1, the others with 0. Colours repeat through
    ''' VividColors by result index.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        If dataColIDX = 1 Then LineType = 1 Else LineType = 0
        cl = VividColors(Ridx Mod VividColors.Length)
    End Sub

    ''' <summary>
    ''' Loads and starts the ramp sequence. The comparator threshold is set first, and the
    ''' comparator selection read back is passed to StartSequenceNew. Any running sequence is
    ''' aborted before reprogramming. Repetitions are (1 + Cycles) × 2; for example, 5 cycles give
    ''' 12.
    ''' </summary>
    Public Sub SetPulserRampParameters(ByRef chan As Short, ByRef threshuA As Single)
        Dim CS As Short
        Dim sw As CStopWatchMM
        sw = New CStopWatchMM
        Try
            Pulsers(chan).ComparatorThreshold(1) = threshuA
            CS = Pulsers(chan).Comparator
            Pulsers(chan).AbortSequence()
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).PhaseWidth = mvarPulseWidth
            Pulsers(chan).Repeatitions = (1 + (mvarCycles)) * 2
            ' Phases are: SweepFrom, the working bias, then minus SweepFrom. RunTest reads the
            ' second and fourth levels back as the high and low biases.
            Pulsers(chan).SetPhasePattern(0, mvarStartingV, mvarAutoVBiasSet, -mvarStartingV)
            Pulsers(chan).SetSAWPattern(-mvarStopV, mvarStopV, SweepIncrement, normalMTJ)
            Pulsers(chan).TestMode = 8
            Pulsers(chan).StartSequenceNew(CS)
        Catch ex As Exception
            ExceptionHandler("SetPulserRampParameters", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the current fields to this Setup's row, adding a blank row first when none exists.
    ''' The update runs in a second Try, so it is still attempted if filling the row failed part
    ''' way. The command builder brackets the column names.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        'read existing records
        If DBPtr Is Nothing Then Exit Sub
        Dim DBtable As New DataTable
        Dim DBdata As New OleDbDataAdapter("SELECT * FROM STT2_VSwitch2 WHERE Setup=" & Setup, DBPtr)
        Dim DBCmdB As New OleDbCommandBuilder(DBdata) With {.QuotePrefix = "[", .QuoteSuffix = "]"}
        Try
            DBPtr.Open()
            DBdata.UpdateCommand = DBCmdB.GetUpdateCommand()
            If DBdata.Fill(DBtable) = 0 Then DBtable.Rows.Add(New Object() {})
            DBtable.Rows(0)("Setup") = Setup
            DBtable.Rows(0)("VBias") = NullableToDB(mvarVBias)
            DBtable.Rows(0)("ResetField") = mvarResetField
            DBtable.Rows(0)("SweepFrom") = mvarStartingV 'mv
            DBtable.Rows(0)("SweepTo") = mvarStopV
            DBtable.Rows(0)("SweepInc") = mvarVInc
            DBtable.Rows(0)("PulseWidth") = mvarPulseWidth
            DBtable.Rows(0)("HBias") = NullableToDB(mvarHBias)
            DBtable.Rows(0)("TMR") = NullableToDB(mvarTMR)
            DBtable.Rows(0)("Cycles") = mvarCycles
            DBtable.Rows(0)("ReportPercentile") = ReportPercentile
            DBtable.Rows(0)("normalMTJ") = normalMTJ
            DBtable.Rows(0)("TresholdHighField") = mvarThreshHighField
            DBtable.Rows(0)("TresholdLowField") = mvarThreshLowField
            DBtable.Rows(0)("TresholdHighPulse") = mvarThreshHighPulse
            DBtable.Rows(0)("TresholdLowPulse") = mvarThreshLowPulse
            DBtable.Rows(0)("AutoDetectThresholdBy") = mvarAutoDetectThresholdBy
            DBtable.Rows(0)("useOverrideThresh") = useOverrideThresh
            DBtable.Rows(0)("AutoDetectVBias") = AutoDetectVBias
            DBtable.Rows(0)("AutoDetectMaxVBias") = AutoDetectMaxVBias
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        End Try
        Try
            DBdata.Update(DBtable)
            Stress.StoreParametersNew(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters2", ex, ERRModID)
        Finally
            ' Closed in Finally, so the connection is not left open after a failed update.
            DBPtr.Close()
        End Try
    End Sub

    'GetThreshold Data
    'Return =True Threshold find sucessed , =False find faild
    Public Function GetOverTHreshold(ByVal Up As Short,
                                     ByVal Down As Short,
                                     ByVal Read As Short) As Boolean

        ' Picks the pulser from the MR channel (0 or 1). The search result goes into
        ' OverrideThreshold.
        Dim CS As Short

        Select Case qst.QSTHardware.MRChannel
            Case 0
                CS = 0
            Case 1
                CS = 1
        End Select

        Return Pulsers(CS).GetThreshold(Up, Down, Read, 0, noiseDACResolution, OverrideThreshold)

    End Function

    Public Function GetOverTHresholdCoarseSteps(ByVal Up As Short,
                                 ByVal Down As Short,
                                 ByVal Read As Short,
                                 ByVal ThreshholdCoarseSteps As Integer) As Boolean

        Dim CS As Short

        ' Same channel choice as GetOverTHreshold, but with a coarse scan and fixed arguments
        ' 65535 and 10.
        Select Case qst.QSTHardware.MRChannel
            Case 0
                CS = 0
            Case 1
                CS = 1
        End Select

        Return Pulsers(CS).GetThresholdCoarseScan(Up, Down, Read, 0, noiseDACResolution, OverrideThreshold, 65535, 10)

    End Function


    'GetThreshold Field
    Public Function GetOverTHresholdField(ByVal setF As Single,
                                          ByVal resetF As Single) As Boolean

        ' Measures the comparator threshold at the set field and at the reset field, then puts the
        ' original field back. The two results are stored in up and down.
        Dim CS As Short

        Select Case qst.QSTHardware.MRChannel
            Case 0
                CS = 0
            Case 1
                CS = 1
        End Select

        Dim field As Single
        Dim coffOffset As Single
        Dim coffset As Single

        Try
            If QPSSplit IsNot Nothing Then
                field = QPSSplit.GetField
            Else
                field = qst.QSTHardware.GetField
            End If


            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(setF)
            Else
                qst.QSTHardware.SetField(, setF)
            End If
            up = Pulsers(CS).GetThresholdAt(VBias, True)

            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(resetF)
            Else
                qst.QSTHardware.SetField(, resetF)
            End If
            down = Pulsers(CS).GetThresholdAt(VBias, True)


            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(field)
            Else
                qst.QSTHardware.SetField(, field)
            End If

        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ERRModID)
        End Try

        ' If the two thresholds differ by at least noiseDACResolution, their midpoint is turned
        ' into a threshold through the comparator DAC offset and scale. For example, up 300 and
        ' down 200 give a midpoint of 250; with offset 10 and scale 2 that is (250 − 10) / 2 =
        ' 120. A smaller gap clears the override and returns False.
        If System.Convert.ToInt16(Math.Abs(CShort(up - down))) >= noiseDACResolution Then
            Pulsers(CS).GetCompDACoffs(coffset, coffOffset)
            OverrideThreshold = CShort(Math.Round((((CShort(up + down) / 2.0) - coffset) / coffOffset), 2))
            Return True
        Else
            OverrideThreshold = 0
            Return False
        End If

    End Function

    Public Function GetOverTHresholdFieldCoarseSteps(ByVal setF As Single,
                                     ByVal resetF As Single,
                                     ByVal ThreshholdCoarseSteps As Integer) As Boolean

        ' Same as GetOverTHresholdField, but each threshold is found in two passes at the working
        ' bias: a coarse scan, then a fine scan starting two coarse steps lower, clamped at 0. For
        ' example, a coarse result of 130 with 10-count steps starts the fine scan at 110.
        Dim CS As Short

        Select Case qst.QSTHardware.MRChannel
            Case 0
                CS = 0
            Case 1
                CS = 1
        End Select

        Dim field As Single
        Dim coffOffset As Single
        Dim coffset As Single
        Dim getUpDown As Short
        Dim downThreshHoldStart As Integer
        Try
            If QPSSplit IsNot Nothing Then
                field = QPSSplit.GetField
            Else
                field = qst.QSTHardware.GetField
            End If


            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(setF)
            Else
                qst.QSTHardware.SetField(, setF)
            End If
            getUpDown = Pulsers(CS).GetThresholdAt(mvarAutoVBiasSet, True,, ThreshholdCoarseSteps)
            downThreshHoldStart = Math.Max(0, getUpDown - (2 * ThreshholdCoarseSteps))
            up = Pulsers(CS).GetThresholdAt(mvarAutoVBiasSet, True, downThreshHoldStart)

            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(resetF)
            Else
                qst.QSTHardware.SetField(, resetF)
            End If
            getUpDown = Pulsers(CS).GetThresholdAt(mvarAutoVBiasSet, True,, ThreshholdCoarseSteps)
            downThreshHoldStart = Math.Max(0, getUpDown - (2 * ThreshholdCoarseSteps))
            down = Pulsers(CS).GetThresholdAt(mvarAutoVBiasSet, True, downThreshHoldStart)


            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(field)
            Else
                qst.QSTHardware.SetField(, field)
            End If

        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ERRModID)
        End Try

        ' Same acceptance rule and conversion as in GetOverTHresholdField.
        If System.Convert.ToInt16(Math.Abs(CShort(up - down))) >= noiseDACResolution Then
            Pulsers(CS).GetCompDACoffs(coffset, coffOffset)
            OverrideThreshold = CShort(Math.Round((((CShort(up + down) / 2.0) - coffset) / coffOffset), 2))
            Return True
        Else
            OverrideThreshold = 0
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads the resistance in the up state and then the down state, set by field when SetBy is 0
    ''' or by single pulses when SetBy is 1. It finishes by applying the up value again, so the
    ''' device is left in the up state. Returns 0 on success, and 1 for any other SetBy or on an
    ''' exception.
    ''' </summary>
    Public Function GetHiandLowValues(ByVal SetBy As Integer,
                                   ByVal UpValueToSet As Single,
                                   ByVal DownValueToSet As Single,
                                   ByRef UpResult As Single,
                                   ByRef DownResult As Single) As Integer

        Try
            If SetBy = 0 Then
                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(UpValueToSet)
                Else
                    qst.QSTHardware.SetField(, UpValueToSet)
                End If


                UpResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Channels.RD)

                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(DownValueToSet)
                Else
                    qst.QSTHardware.SetField(, DownValueToSet)
                End If

                DownResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Channels.RD)

                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(UpValueToSet)
                Else
                    qst.QSTHardware.SetField(, UpValueToSet)
                End If

                Return 0

            ElseIf SetBy = 1 Then


                DoResetPulse(qst.QSTHardware.MRChannel, UpValueToSet)

                UpResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Channels.RD)

                DoResetPulse(qst.QSTHardware.MRChannel, DownValueToSet)

                DownResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Channels.RD)

                DoResetPulse(qst.QSTHardware.MRChannel, UpValueToSet)

                Return 0
            Else
                Return 1
            End If

        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ERRModID)
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Fires one square pulse at pulselevel in mode 3 and waits for it to finish. It then waits
    ''' four more pulse widths and returns the pulser to mode 1, followed by one more pulse-width
    ''' wait. The mode in force before the call is not restored. The UI is pumped only for pulse
    ''' widths above 100000 us.
    ''' </summary>
    Public Sub DoResetPulse(ByRef chan As Short, ByRef pulselevel As Single)

        Dim currentTestMode As Short

        Dim sw1 As New CStopWatchMM
        Dim sw As CStopWatchMM
        sw = New CStopWatchMM

        Try

            currentTestMode = Pulsers(chan).TestMode
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = mvarPulseWidth
            Pulsers(chan).TestMode = 3
            Pulsers(chan).Repeatitions = 1
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0) 'Square Single Pulse
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).StartSequence()

            sw1.Wait(mvarPulseWidth / 1000)

            While (CBool(Pulsers(chan).CheckRunStatus() And Not AbortTest))
                If ((mvarPulseWidth * 1 / 1000) > 100) Then System.Windows.Forms.Application.DoEvents()
            End While

            sw1.Wait((mvarPulseWidth * 4) / 1000)

            Pulsers(chan).TestMode = 1
            sw1.Wait(mvarPulseWidth / 1000)
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try

    End Sub

End Class
