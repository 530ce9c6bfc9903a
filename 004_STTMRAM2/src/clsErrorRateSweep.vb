''' <summary>
''' Runs a pulse sweep on a magnetic tunnel junction and turns repeated write/reset pulse pairs into
''' switching-probability and error-rate curves. RunTest saves the channel bias, current-sense and
''' ADC state, runs preconditioning and builds a six-column result table. It then asks
''' GenerateRunArray for the sweep values and hands them to DoRunSweep, restoring the saved state at
''' the end. On the first point DoRunSweep resets the device, can raise the read bias, measures the
''' resistance and fixes a comparator threshold; each point is then pulsed through
''' SetPulser4phaseParameters and its failures counted. After the sweep two linearised least-squares
''' fits fill the fit columns. Settings persist per Setup row in an OleDb table;
''' lastPointProbability, mvarAutoVBiasSet and OverridThresholduA carry state between these methods
''' and across runs.
''' </summary>
Public Class clsErrorRateSweep
    Inherits Quasi97.clsQSTTestNET

    ''' <summary>
    ''' Returned by TestID, so it is also the key this test uses with the normalization and
    ''' result-record calls in RunTest.
    ''' </summary>
    Public Shared sharedTEstID As String = "Prob-Error Sweep"
    Const ErrModID As String = "clsErrorRateSweep: "
    ''' <summary>
    ''' Table name concatenated into every SQL statement in RestoreParameters, StoreParameters,
    ''' CheckRecords and RemoveRecord; one row per Setup.
    ''' </summary>
    Private myTable As String = "STT2_ErrorRateSweep"
    ''' <summary>
    ''' Chooses which pulser quantity the sweep values drive: UpdateSweepItem writes them to pAmp or
    ''' to pWidth. The value also indexes swoptlabels, which gives the header of data column 0.
    ''' </summary>
    Public Enum swOptEnum As Byte
        PulseAmp
        PulseWidth
    End Enum
    ''' <summary>
    ''' Set through SetDBase; while it is Nothing, RestoreParameters and StoreParameters return
    ''' without touching anything.
    ''' </summary>
    Dim dbPTR As OleDb.OleDbConnection

    'the way parent record is implemented, you must create child object which will load child records.
    Public PreCon As New Quasi97.clsStress With {.ID = "PreConditioning"}
    ''' <summary>
    ''' These strings serve both as data-column names and as result names, and the constructor
    ''' registers them with RegisterResults. RunTest adds Prob, ER, ERfit, NAN and Probfit as
    ''' columns 1 to 5, in that order, and DoRunSweep addresses those columns by number.
    ''' </summary>
    Private Class nvRes
        Public Prob As String = "Probability" ' This is the measured data
        Public ER As String = "Error Rate"
        Public ERfit As String = "Error Rate Fit" ' fit from subthreshold slope
        Public NAN As String = "NaN"
        Public Probfit As String = "Probability Fit" ' fit from subthreshold slope
        ''' <summary>
        ''' Name under which DoRunSweep reports VoltageOfTP, the first sweep value whose probability
        ''' exceeds targetProbability.
        ''' </summary>
        Public resProb As String = "Voltage of Certain Probability (mV)"
        Public resThermalConst As String = "Thermal Constant"
        Public resInitRes As String = "Init Res (Ohm)"
        Public resThr As String = "Threshold (uA)"
        Public resAutoVBias As String = "AutoVBias (mV)"
        ''' <summary>
        ''' DoRunSweep stores the mean squared residual returned by SimpleApproximationExpExp under
        ''' this name.
        ''' </summary>
        Public resR2 As String = "BER standard deviation, R^2"
        Public ThrDetect As String = "Threshold Detect"
    End Class
    ''' <summary>
    ''' swOptionLabel indexes this by SweepWhat, so the entry at each swOptEnum value becomes the
    ''' header of the x column and the display text of the Sweep Option parameter.
    ''' </summary>
    Public swoptlabels() As String = {"Pulse Amp (mV)", "Pulse Width (us)", "HBias (Oe)", "Number Of Cycles"}
    ''' <summary>
    ''' Indexed by resetoptLookup with the numeric ResetOptEnum value, so the order must match that
    ''' enum.
    ''' </summary>
    Public ResetOptLabels() As String = {"Keep State", "Reset By Pulse", "Reset By Field"}
    ''' <summary>
    ''' Reported as a number through the ThrDetect result: -1 when no override detection ran, 1 or 0
    ''' for the outcome of the Pulse or Field detection.
    ''' </summary>
    Private Enum ThrDetectEnum As Short
        Skipped = -1
        Success = 1
        fail = 0
    End Enum
    ''' <summary>
    ''' Order matches the AutoDetectMethodEnum values 0 to 2.
    ''' </summary>
    Public AutoDetectLabels() As String = {"Keep", "Pulse", "Field"}

    ''' <summary>
    ''' Used only when useOverrideThresh is set. Pulse runs GetOverTHreshold(10), Field runs
    ''' GetOverTHresholdFieldCoarseSteps(10), and KeepValue leaves OverridThresholduA as stored.
    ''' </summary>
    Public Enum AutoDetectMethodEnum As Byte
        KeepValue = 0
        Pulse = 1
        Field = 2 ' simpler, only two steps.
    End Enum
    ''' <summary>
    ''' Applied only on the first sweep point in DoRunSweep, to put the device into a known state
    ''' before the initial resistance is measured.
    ''' </summary>
    Public Enum ResetOptEnum As Byte
        KeepPreviousState = 0
        ResetByPulse = 1
        ResetbyField = 2
    End Enum
    Dim myNV As New nvRes
    ''' <summary>
    ''' Reset pulse width in microseconds. The t5 setter limits it to 0..100, but RestoreParameters
    ''' and DoRunSweep write this field directly.
    ''' </summary>
    Dim mvart5 As Double = 1 'us Reset pulse Width in asymmetric pulses
    Dim mvarAutoDetectMaxVBias As Single = 100
    ''' <summary>
    ''' Read-bias level in mV that is actually sent as the third phase of the pattern and used in
    ''' the threshold-current formula. DoRunSweep resets it to VBias each run and may raise it to
    ''' the auto-detected level.
    ''' </summary>
    Dim mvarAutoVBiasSet As Single = 40
    ''' <summary>
    ''' Repetitions per sweep point, and the denominator of the probability unless coarse cycles are
    ''' in effect.
    ''' </summary>
    Public Overrides Property Cycles As Integer = 10000
    ''' <summary>
    ''' Used instead of Cycles when isCoarseCycles is set and the previous point's probability was
    ''' at most 50%. SetPulser4phaseParameters and DoRunSweep apply the same test, so the
    ''' repetitions and the denominator match.
    ''' </summary>
    Public Property CoarseCycles As Integer = 1000
    ''' <summary>
    ''' Fixed write width during an amplitude sweep. It is also the width of every DoResetPulse,
    ''' scales the settling waits, and becomes the time t, in seconds, of the probability fit (times
    ''' 1e-6).
    ''' </summary>
    Public Property ConstPulseWidth As Single = 1
    ''' <summary>
    ''' Write amplitude used when sweeping pulse width; its sign follows isNegSide.
    ''' </summary>
    Public Property ConstPulseAmp As Single = 100
    ''' <summary>
    ''' Reset-phase amplitude, used only when AsymPulses is set; otherwise the reset amplitude comes
    ''' from SweepTo or ConstPulseAmp.
    ''' </summary>
    Public Property ResetPulseAmp As Single = 100
    ''' <summary>
    ''' When set, the reset phase uses ResetPulseAmp and its own width from mvart5 instead of values
    ''' mirrored from the write pulse.
    ''' </summary>
    Public Property AsymPulses As Boolean = False
    ''' <summary>
    ''' Fields in Oe applied by the field-based threshold detection: SetField for the up
    ''' measurement, SetDownField for the down measurement.
    ''' </summary>
    Public Property SetField As Single = 300 'Oe
    Public Property SetDownField As Single = -300 'Oe
    ''' <summary>
    ''' Field applied for the initial reset when InitialResetOption is ResetbyField; its negative is
    ''' used as the opposite state when measuring both resistances.
    ''' </summary>
    Public Property ResetField As Single = -300 'Oe
    Public Property InitialResetOption As ResetOptEnum = ResetOptEnum.ResetByPulse
    Public Property InitStateRl As Boolean = True
    ''' <summary>
    ''' Relative resistance change. DoRunSweep reads its Value to derive the unmeasured state, so a
    ''' null value throws there. Example: measured 2000 Ohm as the low state with TMR 1 gives 4000
    ''' Ohm for the high state.
    ''' </summary>
    Public Property TMR As Single? = 1
    ''' <summary>
    ''' Read bias in mV. RunTest and DoRunSweep both read its Value, so a null value ends the run in
    ''' the exception handler.
    ''' </summary>
    Public Property VBias As Single? = 0
    ''' <summary>
    ''' Field in Oe held during the sweep. DoRunSweep applies it after the initial resistance
    ''' measurement and restores the previous field when it finishes.
    ''' </summary>
    Public Property magfield As Single? = 0
    ''' <summary>
    ''' Amplitude sweep range in mV. GenerateRunArray negates all three values when isNegSide is
    ''' set, and SweepTo also sets the symmetric reset amplitude.
    ''' </summary>
    Public Property SweepFrom As Single = 100
    Public Property SweepTo As Single = 500
    Public Property SweepInc As Single = 50
    ''' <summary>
    ''' Width sweep range, labelled in microseconds. It is never negated, whatever isNegSide says.
    ''' </summary>
    Public Property SweepFromWidth As Single = 0.1
    Public Property SweepToWidth As Single = 2
    Public Property SweepIncWidth As Single = 0.1
    Public Property SweepWhat As swOptEnum = swOptEnum.PulseAmp 'simple way how to change an object
    ' Error Rate is Number of failures / number of repeats. For obtaining more repeats, the pulser is already averaging within one cycle, errror rate thus can be very small
    ' we repeat the pulse many times and count how many failures we have. The result is a total-current-through-MTJ.
    ' we must make sure, that this total-current-through-MTJ is not run over the ADC limits though ...
    Public Property SweepDiscrete As Boolean = False
    ''' <summary>
    ''' Semicolon-separated list used when SweepDiscrete is set. Entries that are not numeric are
    ''' dropped, for example "100;x;200" gives 100 and 200.
    ''' </summary>
    Public Property DiscreteVals As String = ""
    Public Property LogScaleX As Boolean = False
    Public Property LogScaleY As Boolean = False
    ''' <summary>
    ''' Comparator threshold in uA used when useOverrideThresh is set. The field-based detection
    ''' overwrites it with the computed value, or with 0 when the up/down difference is too small.
    ''' </summary>
    Public Property OverridThresholduA As Short = 0
    Public Property useOverrideThresh As Boolean = False
    Public Property inPercent As Boolean = False

    ''' <summary>
    ''' Phase timings kept in the same units as the pulser value times 5. DoRunSweep divides each by
    ''' 5 before writing it to the pulser and then reads it back times 5, so the stored value
    ''' follows whatever the pulser kept.
    ''' </summary>
    Public Property t2 As Short = 75
    Public Property t3 As UShort = 1000
    Public Property t4 As Short = 75
    ''' <summary>
    ''' Reset pulse width in microseconds, backed by mvart5.
    ''' </summary>
    Public Property t5 As Double
        Get
            Return mvart5
        End Get
        Set(ByVal value As Double)
            ' ValidateItem limits the value to 0..100; when it fails, the previous width is kept.
            If ValidateItem(value, 0, 100, TestID & ":ResetPulseWidth") Then
                mvart5 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritten by DoRunSweep on every run as t3 - 50. For example, t3 = 1000 gives 950, which
    ''' goes to the pulser as 190.
    ''' </summary>
    Public Property tComp As UShort = 950

    ''' <summary>
    ''' Mapped to the pulser's EightPhaseMode (1 when set, 0 otherwise) at the start of each sweep.
    ''' </summary>
    Public Property isVerifyAfterReset As Boolean = False
    ''' <summary>
    ''' Minimum difference between the up and down threshold readings for field-based detection to
    ''' count as a success; it is also passed to the pulser's threshold routines.
    ''' </summary>
    Public Property noiseDACResolution As Short = 50
    ''' <summary>
    ''' Raw threshold readings from the field-based detection, taken at SetField (upI) and
    ''' SetDownField (downI).
    ''' </summary>
    Public Property upI As Short = 0
    Public Property downI As Short = 0

    ''' <summary>
    ''' When set, each point measuring exactly 100% is counted, and after three such points the rest
    ''' of the sweep values are skipped without adding rows.
    ''' </summary>
    Public Property isTermEarly As Boolean = False
    Public Property isCoarseCycles As Boolean = False

    ''' <summary>
    ''' Chooses whether the final plot event shows a fit column (5 for probability, 3 for error
    ''' rate) or column 4.
    ''' </summary>
    Public Property isPlotFitting As Boolean = False
    ''' <summary>
    ''' Decimal exponent of the smallest error rate down to which the error-rate fit is
    ''' extrapolated. With -7, extra rows are added one decade at a time down to 1e-7.
    ''' </summary>
    Public Property fittingOrder As Single = -7 ' that is fit from affecting, usually start with perfect switching and stop when overturning
    ''' <summary>
    ''' Zero probabilities are stored as 10 to this power (1e-15 by default). That value doubles as
    ''' the zero marker when the probability-fit window is searched and as the lower limit of the
    ''' back-filled fit points.
    ''' </summary>
    Public Property fittingOrderProb As Single = -15 ' that is when displaying fit of a probability, where igh probabilities are overwritten
    ''' <summary>
    ''' Compared with column 2, a fraction: the error-rate fit starts at the first row whose value
    ''' there is below this.
    ''' </summary>
    Public Property fitStart As Single = 0.8 ' start fit just when drops
    ''' <summary>
    ''' Upper end, in percent of column 1, of the probability-fit window.
    ''' </summary>
    Public Property fitEnd As Single = 50 ' how high probability to include to final graph, 2 parameter as the default should reconstruct the curve and fit only when close to the end
    ''' <summary>
    ''' Stored inverted as CalcErrorRate. It selects whether column 1 (probability) or column 2
    ''' (error rate) is plotted.
    ''' </summary>
    Public Property isProbability As Boolean = True

    ''' <summary>
    ''' Percent result of the previous point, which both SetPulser4phaseParameters and DoRunSweep
    ''' test before choosing CoarseCycles. Nothing shown resets it at the start of a run, so the
    ''' first point sees the last value of the previous run.
    ''' </summary>
    Public Property lastPointProbability As Single = 0 ' help parameter for CoarseCycles to distinguish between Probabilies below 50%, then we need to be using more cycles
    ' also the Probability is then computed from failures (above 50% , it s computed from success rate
    Public Property isNegSide As Boolean = False
    ''' <summary>
    ''' Swaps which resistance state the initial measurement represents, and inverts how failures
    ''' become the percent result and the fraction.
    ''' </summary>
    Public Property isReverseMTJ As Boolean = False

    ''' <summary>
    ''' Receives the intercept of the probability fit and is reported as the Thermal Constant
    ''' result.
    ''' </summary>
    Public Property deltaThermal As Double = 0 ' set at fittingOrderProb
    ''' <summary>
    ''' In percent. VoltageOfTP becomes the first sweep value whose result exceeds it and stays 0
    ''' when no point does.
    ''' </summary>
    Public Property targetProbability As Single = 50 'output (all for thermal activation) to show how much voltage it takes to reach given probability
    Public Property VoltageOfTP As Single = 0

    ''' <summary>
    ''' Upper limit for the read bias raised by auto-detection in DoRunSweep.
    ''' </summary>
    Public Property AutoDetectMaxVBias As Single
        Get
            Return mvarAutoDetectMaxVBias
        End Get
        Set(ByVal value As Single)
            ' The accepted range is plus or minus ClampVoltage times 1000, which matches the mV
            ' unit of the bias.
            If ValidateItem(value, qst.SystemParameters.ClampVoltage * -1000, qst.SystemParameters.ClampVoltage * 1000, TestID & ":AutoDetectMaxVBias") Then
                mvarAutoDetectMaxVBias = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the base helper with this test's table.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, myTable)
    End Function

    ''' <summary>
    ''' Empties colResults and raises the cleared event, passing on whether the plot should refresh.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>
    ''' In VB, True converts to -1, so this reports a graph.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsGraph As Short
        Get
            'this test contains a graph
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            'No this test doesn't contains results for each cycle (or system parameters)
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            'No this test is not dual channel 
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            'Does Include Pre-Conditioning
            'Does Need Cycles
            'Does Include DualChannel
            'Does Include BERT Very Old
            'Does Include Results Per Cycle
            'Does have a Graph for old LV code (not used anymore !!)
            Return 1 + 16 + 32 + 0 + 0 + 0 + 64
        End Get
    End Property

    ''' <summary>
    ''' Only consulted when useOverrideThresh is set.
    ''' </summary>
    Public Property AutoDetectThresholdBy As AutoDetectMethodEnum = AutoDetectMethodEnum.KeepValue
    ''' <summary>
    ''' When set, the first sweep point measures both resistance states after the reset and may
    ''' raise the read bias from them.
    ''' </summary>
    Public Property AutoDetectVBias As Boolean = True


    ''' <summary>
    ''' Delegates deletion of this Setup's row to the base helper.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(dbPTR, myTable)
    End Sub
    ''' <summary>
    ''' Opens the connection, reads this Setup's row, inserts a row holding only Setup when none
    ''' exists and reads again, and copies each column into its property. Preconditioning settings
    ''' are restored last. Any exception goes to ExceptionHandler, and the Finally block closes the
    ''' connection only if it is open.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If dbPTR Is Nothing Then Exit Sub

        Dim restart As Boolean
        'If there is no database at this moment, then immediateley return
        Try
            dbPTR.Open()

            Dim SQLstring As String = "SELECT * FROM " & myTable & " WHERE Setup=" & Setup
            Dim cmd As New OleDb.OleDbCommand(SQLstring)
            cmd.Connection = dbPTR
            cmd.ExecuteScalar()

            'for enhanced speed make only one instance of command and datareader when going through element n. 0
            Dim tempReader As OleDb.OleDbDataReader
            tempReader = cmd.ExecuteReader()
            ' An empty result means no row for this Setup, so a default row is inserted and
            ' re-read. That row's other columns keep whatever defaults the table defines.
            If Not tempReader.Read Then
                'No records in the database then insert a default record and re-read it
                tempReader.Close()
                Dim SQLstring2 As String = "INSERT INTO " & myTable & " (Setup) VALUES (" & Setup & ")"
                Dim cmd2 As New OleDb.OleDbCommand(SQLstring2, dbPTR)
                cmd2.ExecuteNonQuery()
                cmd.ExecuteNonQuery()

                tempReader = cmd.ExecuteReader()
                tempReader.Read()
            End If
            If tempReader IsNot Nothing Then
                ' The three nullable properties go through NullableFromDB. The others are assigned
                ' directly, so a DBNull in any of those columns throws into the Catch and leaves
                ' the properties after it unchanged.
                NullableFromDB(tempReader("VBias"), Me.VBias)
                Me.ResetField = tempReader("ResetField")
                Me.ConstPulseWidth = tempReader("PulseWidth")
                NullableFromDB(tempReader("TMR"), Me.TMR)
                Me.Cycles = tempReader("Cycles")
                Me.ConstPulseAmp = tempReader("PulseAmplitude")
                Me.ResetPulseAmp = tempReader("ResetPulseAmp")
                Me.AsymPulses = tempReader("Asym")
                Me.InitialResetOption = tempReader("InitResetOption")
                Me.AutoDetectThresholdBy = tempReader("AutoDetectThresholdBy")
                ' CInt rounds the stored field to a whole number of Oe before it is assigned to
                ' the Single property.
                Me.SetField = CInt(tempReader("SetUpField"))
                Me.SetDownField = CInt(tempReader("SetDwnField"))
                Me.AutoDetectVBias = tempReader("AutoDetectVBias")
                ' Goes through the validating setter, so a stored value outside the clamp range is
                ' ignored.
                Me.AutoDetectMaxVBias = tempReader("AutoDetectMaxVBias")
                Me.SweepFrom = tempReader("SweepFrom")
                Me.SweepTo = tempReader("SweepTo")
                Me.SweepInc = tempReader("SweepInc")
                Me.SweepWhat = CType(tempReader("SweepOption"), clsErrorRateSweep.swOptEnum)
                ' The table stores the opposite flag, hence the Not here and again in
                ' StoreParameters.
                Me.isProbability = Not (CType(tempReader("CalcErrorRate"), Boolean))
                Me.SweepDiscrete = CType(tempReader("SweepDiscrete"), Boolean)
                Me.DiscreteVals = tempReader("DiscreteValues")
                Me.LogScaleX = CType(tempReader("LogScaleX"), Boolean)
                NullableFromDB(tempReader("MagField"), Me.magfield)
                Me.t2 = tempReader("T2")
                Me.t3 = tempReader("T3")
                Me.t4 = tempReader("T4")
                ' Written to the backing field, so the 0..100 check in t5 is not applied to the
                ' stored value.
                Me.mvart5 = CSng(tempReader("ResetPulseWidth"))
                Me.tComp = tempReader("TComp")
                Me.useOverrideThresh = tempReader("useOverrideThresh")
                Me.SweepFromWidth = tempReader("SweepFromWidth")
                Me.SweepToWidth = tempReader("SweepToWidth")
                Me.SweepIncWidth = tempReader("SweepIncWidth")
                Me.isTermEarly = tempReader("isTermEarly")
                Me.isCoarseCycles = tempReader("isCoarseCycles")
                Me.CoarseCycles = tempReader("CoarseCycles")
                Me.isPlotFitting = tempReader("isPlotFitting")
                Me.fittingOrder = tempReader("FittingOrder")
                Me.fitStart = tempReader("FitStart")
                Me.isReverseMTJ = tempReader("isReverseMTJ")
                Me.isNegSide = tempReader("isNegSide")
                Me.LogScaleY = tempReader("LogScaleY")
                Me.fittingOrderProb = tempReader("fittingOrderProb")
                Me.fitEnd = tempReader("fitEnd")
                Me.targetProbability = tempReader("targetProbability")
            End If
            ' Preconditioning items are restored under the same TestID and Setup as this row.
            Me.PreCon.RestoreParameters(Me.TestID, Me.Setup)
            If restart Then
                StoreParameters()
            End If
            RaiseRestoreParams()
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ErrModID)
        Finally
            If dbPTR.State = ConnectionState.Open Then
                dbPTR.Close()
            End If
        End Try
    End Sub
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(dbPTR, NewDBase)
    End Sub
    ''' <summary>
    ''' Builds an adapter on this Setup's row with a command builder, fills a DataTable, adds a
    ''' blank row when none exists, and writes every property into row 0. Update then stores the
    ''' row, and the preconditioning settings are saved under the same key.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If dbPTR Is Nothing Then Exit Sub
        Dim untypeTable As New DataTable
        Dim untypeAdapt As New OleDb.OleDbDataAdapter("SELECT * FROM " & myTable & " WHERE Setup=" & Setup, dbPTR)
        Dim untypeBuild As OleDb.OleDbCommandBuilder
        untypeBuild = New OleDb.OleDbCommandBuilder(untypeAdapt)
        ' Brackets quote the column names in the commands the builder generates.
        untypeBuild.QuotePrefix = "["
        untypeBuild.QuoteSuffix = "]"
        Try
            dbPTR.Open()
            untypeAdapt.UpdateCommand = untypeBuild.GetUpdateCommand()
            ' Fill returns the number of rows read. A zero count gets a new row, which Update
            ' later inserts instead of updating.
            If untypeAdapt.Fill(untypeTable) = 0 Then
                untypeTable.Rows.Add()
            End If
            untypeTable.Rows(0)("Setup") = Setup
            untypeTable.Rows(0)("VBias") = NullableToDB(VBias)
            untypeTable.Rows(0)("ResetField") = ResetField
            untypeTable.Rows(0)("PulseWidth") = ConstPulseWidth
            untypeTable.Rows(0)("PulseAmplitude") = ConstPulseAmp
            untypeTable.Rows(0)("ResetPulseAmp") = ResetPulseAmp
            untypeTable.Rows(0)("TMR") = NullableToDB(TMR)
            untypeTable.Rows(0)("Cycles") = Cycles
            untypeTable.Rows(0)("Asym") = AsymPulses
            untypeTable.Rows(0)("InitResetOption") = InitialResetOption
            untypeTable.Rows(0)("AutoDetectThresholdBy") = AutoDetectThresholdBy
            untypeTable.Rows(0)("SetUpField") = SetField
            untypeTable.Rows(0)("SetDwnField") = SetDownField
            untypeTable.Rows(0)("AutoDetectVBias") = AutoDetectVBias
            untypeTable.Rows(0)("AutoDetectMaxVBias") = AutoDetectMaxVBias
            untypeTable.Rows(0)("SweepFrom") = SweepFrom
            untypeTable.Rows(0)("SweepTo") = SweepTo
            untypeTable.Rows(0)("SweepInc") = SweepInc
            untypeTable.Rows(0)("SweepOption") = SweepWhat
            untypeTable.Rows(0)("CalcErrorRate") = Not (isProbability)
            untypeTable.Rows(0)("SweepDiscrete") = SweepDiscrete
            untypeTable.Rows(0)("DiscreteValues") = DiscreteVals
            untypeTable.Rows(0)("LogScaleX") = LogScaleX
            untypeTable.Rows(0)("MagField") = NullableToDB(magfield)
            untypeTable.Rows(0)("T2") = t2
            untypeTable.Rows(0)("T3") = t3
            untypeTable.Rows(0)("T4") = t4
            untypeTable.Rows(0)("ResetPulseWidth") = mvart5
            untypeTable.Rows(0)("TComp") = tComp
            untypeTable.Rows(0)("useOverrideThresh") = useOverrideThresh
            untypeTable.Rows(0)("SweepFromWidth") = SweepFromWidth
            untypeTable.Rows(0)("SweepToWidth") = SweepToWidth
            untypeTable.Rows(0)("SweepIncWidth") = SweepIncWidth
            untypeTable.Rows(0)("isTermEarly") = isTermEarly
            untypeTable.Rows(0)("isCoarseCycles") = isCoarseCycles
            untypeTable.Rows(0)("CoarseCycles") = CoarseCycles
            untypeTable.Rows(0)("isPlotFitting") = isPlotFitting
            untypeTable.Rows(0)("FittingOrder") = fittingOrder
            untypeTable.Rows(0)("isReverseMTJ") = isReverseMTJ
            untypeTable.Rows(0)("FitStart") = fitStart
            untypeTable.Rows(0)("isNegSide") = isNegSide
            untypeTable.Rows(0)("LogScaleY") = LogScaleY
            untypeTable.Rows(0)("fittingOrderProb") = fittingOrderProb
            untypeTable.Rows(0)("fitEnd") = fitEnd
            untypeTable.Rows(0)("targetProbability") = targetProbability
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ErrModID)
        End Try

        ' Runs even when filling the row raised, so Update writes the row with whichever fields
        ' were set before the failure.
        Try
            untypeAdapt.Update(untypeTable)
            PreCon.StoreParametersNew(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters2", ex, ErrModID)
        Finally
            ' Closed unconditionally here, unlike RestoreParameters, which checks the state first.
            dbPTR.Close()
        End Try

    End Sub


    Public Overrides ReadOnly Property TestID As String
        Get
            Return sharedTEstID
        End Get
    End Property
    ''' <summary>
    ''' Colour cycles through VividColors by result index. Column 1 (probability) gets line type 0,
    ''' the fit columns 3 and 5 get type 5, and every other column gets type 1.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As Color, ByRef LineType As Integer)
        cl = VividColors(Ridx Mod VividColors.Length)
        If (dataColIDX = 1) Then
            LineType = 0
        ElseIf (dataColIDX = 3) Or (dataColIDX = 5) Then
            LineType = 5
        Else
            LineType = 1
        End If
        'in this test we have two varaibles that we can witch, and we show curls of Error Rate, Threshold and Vbias
    End Sub

    ''' <summary>
    ''' Lookup delegate for the Sweep Option parameter, also used by RunTest to name the x column.
    ''' </summary>
    Private Function swOptionLabel(ByVal v As Object) As String
        Return Me.swoptlabels(CType(v, swOptEnum))
    End Function
    Private Function resetoptLookup(ByVal v As Object) As String
        Return Me.ResetOptLabels(CType(v, Integer))
    End Function
    ''' <summary>
    ''' Registers the parameters shown by the framework and copied into each result by
    ''' AddParameters. Only the properties listed here are recorded; the width range, timing and fit
    ''' settings are not. The three nullable ones are marked AllowNull.
    ''' </summary>
    Sub New()
        Try
            colParameters.Add(New Quasi97.clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Pulse Width (us)", "ConstPulseWidth", Me, ConstPulseWidth.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Pulse Amp (mV)", "ConstPulseAmp", Me, ConstPulseAmp.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Reset Pulse Amp (mV)", "ResetPulseAmp", Me, ResetPulseAmp.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Asymmetric", "AsymPulses", Me, AsymPulses.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("TMR", "TMR", Me, GetType(Single?), True, True, Nothing, Nothing) With {.AllowNull = True})
            colParameters.Add(New Quasi97.clsTestParam("V Bias (mV)", "VBias", Me, GetType(Single?), True, True, Nothing, Nothing) With {.AllowNull = True})
            colParameters.Add(New Quasi97.clsTestParam("H Bias (Oe)", "magfield", Me, GetType(Single?), True, True, Nothing, Nothing) With {.AllowNull = True})
            colParameters.Add(New Quasi97.clsTestParam("Sweep From", "SweepFrom", Me, SweepFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Sweep To", "SweepTo", Me, SweepTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Sweep Inc", "SweepInc", Me, SweepInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Sweep Option", "SweepWhat", Me, SweepWhat.GetType, False, False, Nothing, AddressOf swOptionLabel))
            colParameters.Add(New Quasi97.clsTestParam("Sweep Discrete", "SweepDiscrete", Me, SweepDiscrete.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Discrete Values", "DiscreteVals", Me, (DiscreteVals.GetType), False, False, Nothing, Nothing))

            colParameters.Add(New Quasi97.clsTestParam("Initial Reset Option", "InitialResetOption", Me, InitialResetOption.GetType, False, False, Nothing, AddressOf resetoptLookup))
            colParameters.Add(New Quasi97.clsTestParam("Logarithmic Scale on X", "LogScaleX", Me, GetType(Boolean), False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Reset Field (Oe)", "ResetField", Me, ResetField.GetType, True, True, Nothing, Nothing))

            ' Registers the nvRes name strings as this test's result names.
            Me.RegisterResults(myNV)

        Catch ex As Exception
            ExceptionHandler("New", ex, ErrModID)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the channel read biases, current-sense mode and ADC choice, runs the sweep between
    ''' preconditioning phases, then grades and publishes the result. The Finally block restores the
    ''' saved hardware state even when the sweep fails.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim swt As New Quasi97.CStopWatchMM
        Dim result As New Quasi97.ResultNet
        Dim setR As Boolean
        Dim SelectedChannels As Single() = {0, 0} ' read bias of both channels, restored after the test
        Dim LastChanelToUse As Short
        Dim OtherChannel As Short
        Dim UseQStadc As Boolean
        Dim cursense As Boolean
        Try
            ' Any MRChannel other than 0 or 1 leaves both Short locals at 0, so both refer to
            ' channel 0.
            Select Case qst.QSTHardware.MRChannel
                Case 0
                    LastChanelToUse = 0
                    OtherChannel = 1
                Case 1
                    LastChanelToUse = 1
                    OtherChannel = 0
            End Select
            ' Read biases are saved here and written back in the Finally block; the other channel
            ' only when several pulsers exist.
            SelectedChannels(LastChanelToUse) = qst.QSTHardware.GetReadBias(LastChanelToUse)
            If IsMultiPulsers Then
                SelectedChannels(OtherChannel) = qst.QSTHardware.GetReadBias(OtherChannel)
            End If
            cursense = Pulsers(LastChanelToUse).CurrentSenseMode
            UseQStadc = qst.Barx2G3Parameters.UseQSTADC
        Catch ex As Exception
            ExceptionHandler("SavingCurState", ex, ErrModID)
        End Try

        Try
            If qst.OptionsParameters.AutoClearResults Then
                ClearResults()
            End If
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            swt.Reset()
            ' The new result goes in at index 0, so the newest result comes first and
            ' colResults.Count already includes it when DoRunSweep raises data events.
            colResults.Insert(0, result)
            AbortTest = qst.QuasiParameters.AbortTest
            ' setR decides all three RunStress calls: 1 before the columns are built, 3 just
            ' before the sweep and 2 after it.
            setR = PreCon.HasEnabledStressItems()

            If setR Then PreCon.RunStress(1)

            result.AddParameters(Me.colParameters)
            result.AddStressParameters(Me.PreCon, Me.PreCon.ID)

            ' The column order is fixed because DoRunSweep and the fitting code address columns 0
            ' to 5 by index.
            result.Data.Columns.Clear()

            result.Data.Columns.Add(swOptionLabel(SweepWhat), GetType(Single))
            result.Data.Columns.Add(myNV.Prob, GetType(Single))
            result.Data.Columns.Add(myNV.ER, GetType(Single))
            result.Data.Columns.Add(myNV.ERfit, GetType(Single))
            result.Data.Columns.Add(myNV.NAN, GetType(Single))
            result.Data.Columns.Add(myNV.Probfit, GetType(Single))

            If setR Then
                PreCon.RunStress(3)
            End If


            ' Error Rate Sweep Code
            qst.Barx2G3Parameters.UseQSTADC = True
            ' The sweep needs current-sense mode. It is switched on only if it was off, and
            ' switched off again in Finally under the same condition.
            If Not (cursense) Then GCurrentSenseMode(True)

            ' Uses VBias.Value, so a null VBias throws here and skips the sweep; the Finally block
            ' still restores the hardware state.
            qst.QSTHardware.SetBias(LastChanelToUse, VBias.Value) ' set proper bias for this channel
            If IsMultiPulsers Then
                qst.QSTHardware.SetBias(OtherChannel, 0) 'set the other bias to 0, as safe backup.
            End If
            Dim RArray() As Single
            ' An empty sweep array skips the sweep and the statistics, but grading, info and the
            ' new-results event still run.
            If GenerateRunArray(RArray) Then
                'now do the run
                DoRunSweep(RArray, LastChanelToUse, result)
                result.CalcStats("Result", 1)

                qst.Normalization.AddResultforRecordNET(sharedTEstID, Setup, "", result)
            End If

            ' Post  conditioning stress
            If setR Then
                PreCon.RunStress(2)
            End If

            qst.GradingParameters.GradeTestNet(Me, 0)
            result.AddInfo(Me, swt.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewInfoAvailable()
            RaiseNewResultsAvailable(New Integer() {0})
            ' Results are logged only when the run was not aborted and production mode is off.
            If Not AbortTest And Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ErrModID)
        Finally
            If Not (cursense) Then GCurrentSenseMode(False)

            qst.QSTHardware.SetBias(LastChanelToUse, SelectedChannels(LastChanelToUse))
            If IsMultiPulsers Then
                qst.QSTHardware.SetBias(OtherChannel, SelectedChannels(OtherChannel))
            End If
            qst.Barx2G3Parameters.UseQSTADC = UseQStadc
        End Try
    End Sub

    ''' <summary>
    ''' Fires one pulse of ConstPulseWidth at pulselevel in test mode 3, waits for the sequence to
    ''' finish, then returns the pulser to mode 1. With isNegSide set the level is negated, and
    ''' because pulselevel is ByRef the negated value is written back when the caller passes a
    ''' variable.
    ''' </summary>
    Public Sub DoResetPulse(ByRef chan As Short, ByRef pulselevel As Single)
        Dim temptestmode As Short
        Dim watch As New Quasi97.CStopWatchMM
        Dim tWatch As New Quasi97.CStopWatchMM

        Try
            temptestmode = Pulsers(chan).TestMode 'this is a property
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = ConstPulseWidth

            Pulsers(chan).TestMode = 3
            Pulsers(chan).Repeatitions = 1 ' Set () of property
            If isNegSide Then
                pulselevel = -pulselevel
            End If
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).StartSequence()
            ' The waits scale with ConstPulseWidth: one width before polling, four after the
            ' sequence ends, and one more after the mode change.
            watch.Wait(ConstPulseWidth / 1000)
            ' Busy-waits until the pulser stops or the test is aborted. UI events are pumped only
            ' when ConstPulseWidth / 1000 exceeds 100; the default width of 1 never pumps.
            While Pulsers(chan).CheckRunStatus And Not AbortTest
                If (ConstPulseWidth * 1 / 1000 > 100) Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            End While
            watch.Wait(ConstPulseWidth * 4 / 1000)
            Pulsers(chan).TestMode = 1 ' set to normal mode
            watch.Wait(ConstPulseWidth / 1000)
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ErrModID)
        End Try
    End Sub
    ''' <summary>
    ''' Loads one sweep point into the pulser: comparator threshold, repetitions, width, the four
    ''' phase levels (0, write pAmp, read bias, reset tAmp) and initial-state mode, then starts the
    ''' sequence in mode 9. It returns the status from StartSequenceNew, or -1 after an exception.
    ''' </summary>
    Private Function SetPulser4phaseParameters(ByRef chan As Short, ByRef threshuA As Single,
                                  ByVal pAmp As Single, ByVal pWidth As Single, ByVal nCycles As Single) As Short
        Dim res As Short
        Dim swt As New Quasi97.CStopWatchMM
        Dim tAmp As Single
        Try
            ' make sure comparator is set to level 1
            Pulsers(chan).ComparatorThreshold(1) = threshuA
            ' res starts as the Comparator value, is passed to StartSequenceNew and is returned as
            ' it comes back.
            res = Pulsers(chan).Comparator 'this is a property 
            Pulsers(chan).AbortSequence()
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).PhaseWidth = pWidth
            ' Uses the same condition as the denominator in DoRunSweep, which evaluates it before
            ' lastPointProbability is updated. For example, with the previous point at 30% and
            ' isCoarseCycles set, this point runs 1000 repetitions instead of 10000.
            If (Me.lastPointProbability <= 50 And Me.isCoarseCycles = True) Then
                Pulsers(chan).Repeatitions = Me.CoarseCycles ' here we use coarse cycles only if a) set b) if the point before dropped bellow 50%
            Else
                Pulsers(chan).Repeatitions = Me.Cycles
            End If

            ' In an amplitude sweep pAmp arrives from the sweep array, already negative when
            ' isNegSide is set. The symmetric reset uses -SweepTo, the largest swept magnitude.
            If (SweepWhat = swOptEnum.PulseAmp) Then ' sweeping Pulse amp
                If (AsymPulses) Then
                    tAmp = -ResetPulseAmp
                Else
                    tAmp = -SweepTo ' always in mV
                End If
            ElseIf (SweepWhat = swOptEnum.PulseWidth) Then
                ' In a width sweep the write amplitude is fixed here, replacing the caller's pAmp,
                ' which stays 0 in that mode.
                If Me.isNegSide Then
                    pAmp = -ConstPulseAmp
                Else
                    pAmp = ConstPulseAmp
                End If
                If (AsymPulses) Then
                    tAmp = -ResetPulseAmp
                Else
                    tAmp = -ConstPulseAmp  'real pulse amp in mV
                End If
            End If

            Pulsers(chan).HighInitStateMode = 0 ' this specifies that the R0 is the starting state. This mode also automatically compares the finial resistance state to the initial state and determines if the pulse was successful

            ' On the negative side the reset sign flips and the initial state is taken as high.
            ' For example, SweepTo 500 with symmetric pulses gives tAmp -500, and +500 with
            ' isNegSide.
            If Me.isNegSide Then
                tAmp = -tAmp
                Pulsers(chan).HighInitStateMode = 1
            End If

            Pulsers(chan).SetPhasePattern(0, pAmp, mvarAutoVBiasSet, tAmp)
            Pulsers(chan).TestMode = 9
            Pulsers(chan).StartSequenceNew(res)
            Return res
        Catch ex As Exception
            ExceptionHandler("SetPulserParam", ex, ErrModID)
            Return -1S
        End Try
    End Function

    ''' <summary>
    ''' Runs the whole sweep on CurChan and fills rslt. The first point does the reset, the optional
    ''' bias raise, the resistance measurement and the threshold calculation; every point is then
    ''' pulsed, counted and added as a row. The fits are appended afterwards. It returns the last
    ''' point's actFail / Cycles, or 0 after an exception, and the previous field is always
    ''' restored.
    ''' </summary>
    Private Function DoRunSweep(ByVal rar() As Single, ByVal CurChan As Short, ByVal rslt As Quasi97.ResultNet) As Single

        Dim res, R0 As Single
        Dim tprob, r, RAth As Single
        Dim circuitfact, phaseAmp3 As Single
        Dim swt As New Quasi97.CStopWatchMM
        Dim actFail As Integer
        Dim actFail2 As Integer
        Dim failCount As Integer
        Dim oldField As Single
        ' Counts points at exactly 100% when isTermEarly is set. These points need not be
        ' consecutive.
        Dim tempfortevent As Short = 0 ' counts points with full switching
        ' The field in place before the sweep, taken from QPSSplit when it exists, otherwise from
        ' hardware channel 0, and restored in Finally.
        If Not (QPSSplit Is Nothing) Then oldField = QPSSplit.GetField() Else oldField = qst.QSTHardware.GetField(0)

        Try
            Dim aa As Double
            Dim bb As Double
            Dim indexmin As Integer
            Dim indexmax As Integer
            Dim mm As Integer
            Dim lookForStart As Integer
            Dim yy As Double
            Dim yyLimit As Double
            Dim dy As Double
            Dim Array1() As Double
            Dim Array2() As Double
            Dim Array3() As Double
            Dim isweptthrough As ThrDetectEnum
            Dim upThresh As Single
            Dim downThresh As Single
            Dim overThresh As Single
            Dim DownR As Single
            Dim UpR As Single
            Dim UpRthr As Single
            Dim DownRthr As Single
            Dim threshuA As Single
            Dim k As Integer
            Dim cvg As Single
            Dim fail As Single
            Dim actR2 As Double
            Dim half As Single
            Dim dchi2 As Double
            Dim actY As Double
            Dim yyArray1() As Double
            Dim xxArray1() As Double
            Dim yyFit() As Double
            Dim yyerror As Double
            Dim pfv As Single
            Dim pAmp As Single
            Dim pWidth As Single
            Dim nCycles As Single

            'setup "sweep" parameters
            pfv = magfield.Value
            ' Starts each run from VBias; the auto-detection on the first point may raise it.
            mvarAutoVBiasSet = VBias.Value
            pWidth = ConstPulseWidth

            ' Timings are divided by 5 for the pulser. For example, t3 = 1000 becomes 200.
            Pulsers(CurChan).T2 = Math.Abs(t2 / 5) 'This is for the first portion of the pulse
            Pulsers(CurChan).T3 = Math.Abs(t3 / 5) 'This is the center portion of the pulse
            Pulsers(CurChan).T4 = Math.Abs(t4 / 5) 'This is the final portion of the pulse
            ' The reset width T5 comes from mvart5 for asymmetric pulses, mirrors ConstPulseWidth
            ' in a symmetric amplitude sweep, and is 1 in a symmetric width sweep. For example, 1
            ' us times 1000 / 5 gives 200.
            If Me.AsymPulses Then
                Pulsers(CurChan).T5 = Math.Abs(mvart5 * 1000 / 5) 'This is the length of the reset pulse for an asymmetric Pulse pair
            ElseIf Me.SweepWhat = swOptEnum.PulseAmp Then
                Pulsers(CurChan).T5 = Math.Abs(ConstPulseWidth * 1000 / 5)
            ElseIf Me.SweepWhat = swOptEnum.PulseWidth Then
                Pulsers(CurChan).T5 = 1
            End If
            ' tComp always follows t3 here, so the stored or restored value has no effect on the
            ' pulser.
            tComp = t3 - 50
            Pulsers(CurChan).TComp = Math.Abs(tComp / 5)
            ' Reads the values back so the stored timings match what the pulser kept.
            t2 = Pulsers(CurChan).T2 * 5
            t3 = Pulsers(CurChan).T3 * 5
            t4 = Pulsers(CurChan).T4 * 5
            If Me.AsymPulses Then
                ' Reverses the conversion at the top, so mvart5 = 1 goes to T5 = 200 and returns
                ' as 1.
                t5 = Pulsers(CurChan).T5 * 5 / (1000) 'stored in seconds
            End If
            tComp = Pulsers(CurChan).TComp * 5
            If Me.isVerifyAfterReset Then
                Pulsers(CurChan).EightPhaseMode = 1
            Else
                Pulsers(CurChan).EightPhaseMode = 0
            End If

            ' VoltageOfTP = 0 marks that no point has passed targetProbability yet, so only the
            ' first crossing is recorded.
            VoltageOfTP = 0 'as initial placeholder, so we know we reached Target probability
            For Row = 0 To UBound(rar)
                ' Sets only the swept one of pAmp and pWidth; the other keeps its earlier value.
                UpdateSweepItem(rar(Row), pfv, pAmp, pWidth, nCycles)

                ' After three full-switching points the remaining values are skipped, so the table
                ' can have fewer rows than the sweep array.
                If tempfortevent > 2 Then
                    Continue For
                End If

                ' Row 0 always runs, so RAth, threshuA, overThresh and isweptthrough are set
                ' before any point is pulsed and are reused for every later row.
                If Row = 0 Then ' calculate stuff called just once
                    Select Case Me.InitialResetOption
                        Case ResetOptEnum.KeepPreviousState
                        Case ResetOptEnum.ResetbyField
                            ' Applies ResetField, and when AutoDetectVBias is set measures
                            ' resistance at ResetField and at -ResetField. GetHiandLowValues ends
                            ' by reapplying ResetField, so the reset state is kept.
                            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(ResetField) Else qst.QSTHardware.SetField(0, ResetField)
                            If AutoDetectVBias Then
                                GetHiandLowValues(0, ResetField, -ResetField, UpR, DownR)
                            End If
                        Case ResetOptEnum.ResetByPulse
                            If (Me.AsymPulses) Then
                                ' The reset level is passed as the up value of GetHiandLowValues,
                                ' which applies it again last, leaving the device in the reset
                                ' state before RAth is read.
                                DoResetPulse(CurChan, -ResetPulseAmp)
                                If AutoDetectVBias Then
                                    GetHiandLowValues(1, -ResetPulseAmp, ResetPulseAmp, UpR, DownR)
                                End If
                            Else
                                DoResetPulse(CurChan, -SweepTo)
                                If AutoDetectVBias Then
                                    GetHiandLowValues(1, -SweepTo, SweepTo, UpR, DownR)
                                End If
                            End If
                    End Select
                    'establish threshold and cal coeffs
                    If AutoDetectVBias Then
                        ' Estimates a bias from the two resistances, 0.01 * Rhigh * Rlow / (Rhigh
                        ' - Rlow). For example, 4000 and 2000 Ohm give 40 mV; with VBias 30 the
                        ' bias becomes min(40, AutoDetectMaxVBias = 100) = 40. Equal resistances
                        ' divide by zero and give Infinity, so the cap is used. When
                        ' AutoDetectVBias is off, overThresh stays 0 and is reported as such.
                        upThresh = Math.Max(UpR, DownR)
                        downThresh = Math.Min(UpR, DownR)
                        half = 0.01 * upThresh / ((upThresh - downThresh) / downThresh) 'backcalculation of the Reset treshhold 
                        'in virtual adaptation  we prefer to go for higher

                        If (VBias < half) Then
                            overThresh = Math.Min(half, Me.AutoDetectMaxVBias)
                            mvarAutoVBiasSet = overThresh ' this allows to extend the actual VBias to the Higher res side
                            ' Raises the hardware bias on MRChannel to match the level used in the
                            ' phase pattern.
                            qst.QSTHardware.SetBias(qst.QSTHardware.MRChannel, overThresh)
                        Else
                            overThresh = VBias.Value
                            mvarAutoVBiasSet = overThresh
                        End If
                    End If

                    ' Measured in the reset state at the reset bias, before the sweep field pfv is
                    ' applied.
                    RAth = MeasureQSTRes(255, CurChan, Application.Channels.RD)

                    If Not QPSSplit Is Nothing Then QPSSplit.SetField(pfv) Else qst.QSTHardware.SetField(0, pfv)

                    ' Should have a ratio of resistances (R1 - R0)/R0 = TMR
                    If isReverseMTJ Then
                        If isNegSide Then
                            R0 = RAth
                            r = R0 * (Me.TMR.Value + 1)
                        Else
                            r = RAth
                            R0 = r / (Me.TMR.Value + 1)
                        End If
                    Else
                        If isNegSide Then
                            r = RAth
                            R0 = r / (Me.TMR.Value + 1)
                        Else
                            R0 = RAth
                            r = R0 * (Me.TMR.Value + 1)
                        End If
                    End If
                    'include threshold here 
                    isweptthrough = ThrDetectEnum.Skipped

                    ' Detection runs only for the Pulse and Field methods; KeepValue leaves
                    ' isweptthrough at Skipped and uses the stored OverridThresholduA.
                    If useOverrideThresh Then
                        If (AutoDetectThresholdBy = AutoDetectMethodEnum.Pulse) Then
                            If Me.GetOverTHreshold(10) Then
                                isweptthrough = ThrDetectEnum.Success
                            Else
                                isweptthrough = ThrDetectEnum.fail
                            End If
                        ElseIf (AutoDetectThresholdBy = AutoDetectMethodEnum.Field) Then
                            If Me.GetOverTHresholdFieldCoarseSteps(10) Then
                                isweptthrough = ThrDetectEnum.Success
                            Else
                                isweptthrough = ThrDetectEnum.fail
                            End If
                        End If
                    End If
                    'new implementation for less variability
                    If Not useOverrideThresh Then
                        ' Currents in uA from mV / Ohm * 1000 for each resistance state. For
                        ' example, 40 mV with ROut 50: r = 4000 gives about 9.88 and R0 = 2000
                        ' about 19.51, so threshuA is about 14.7, halfway between the two state
                        ' currents.
                        UpRthr = 1000 * (mvarAutoVBiasSet / (Pulsers(CurChan).ROut + r))
                        DownRthr = 1000 * (mvarAutoVBiasSet / (Pulsers(CurChan).ROut + R0))
                    Else
                        ' With the override, both currents equal OverridThresholduA, which the
                        ' detection above may have just changed, or set to 0 when field detection
                        ' failed.
                        UpRthr = Me.OverridThresholduA
                        DownRthr = Me.OverridThresholduA
                    End If

                    threshuA = (UpRthr + DownRthr) / 2

                End If

                ' The threshold from row 0 is used for every point; the status returned here is
                ' not checked.
                SetPulser4phaseParameters(CurChan, threshuA, pAmp, pWidth, nCycles)
                swt.Wait(4 * ConstPulseWidth / 1000)
                'Do the run

                swt.Reset()

                ' Polls until the point's repetitions finish. UI events are pumped only when
                ' Cycles * 4 * (pWidth + 2) / 1000 > 100; for example, 10000 cycles at width 1
                ' gives 120, so they are pumped.
                While Pulsers(CurChan).CheckRunStatus And Not AbortTest
                    If (Cycles * 4 * (pWidth + 2) / 1000 > 100) Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End While
                'Run done so now get results for point
                Pulsers(CurChan).LoadTransitionCounters6ph(actFail, actFail2)
                Pulsers(CurChan).GetPhasePattern(0, circuitfact, 0, phaseAmp3)

                Pulsers(CurChan).AbortSequence()
                ' Mode 1 after every point returns the device to its original resistance state
                ' before the next point.
                Pulsers(CurChan).TestMode = 1 'this needs to make sure we get the original resistance state back

                ' The negative side counts failures with the second transition counter.
                If (isNegSide) Then
                    failCount = actFail2 ' if we need to consider failure as Write 0 that is the count1
                Else
                    failCount = actFail
                End If

                ' Percent result for the point. For example, 2500 failures of 10000 gives 25%, or
                ' 75% with isReverseMTJ. The denominator matches the repetitions chosen in
                ' SetPulser4phaseParameters.
                If Me.lastPointProbability <= 50 And Me.isCoarseCycles = True Then
                    If (isReverseMTJ) Then
                        res = 100.0F * (CoarseCycles - failCount) / CoarseCycles ' failurs = ((cycles - ch0out) / cycles) * 100%
                    Else
                        res = 100.0F * failCount / CoarseCycles
                    End If
                ElseIf (isReverseMTJ) Then
                    res = 100.0F * (Cycles - failCount) / Cycles ' failurs = ((cycles - ch0out) / cycles) * 100%
                Else
                    res = 100.0F * failCount / Cycles
                End If

                ' if Probability is zero we set it to the lowest fitting order value and do not generate -infinity
                If (res = 0) Then
                    res = 10 ^ (Me.fittingOrderProb)
                End If

                If (res = 100 And Me.isTermEarly = True) Then ' treatment for full swicthing state
                    tempfortevent = tempfortevent + 1
                End If
                ' Records only the first crossing because VoltageOfTP is nonzero afterwards,
                ' unless the crossing sweep value itself is 0.
                If (res > Me.targetProbability And Me.VoltageOfTP = 0) Then ' that is the first value above the threshold level
                    VoltageOfTP = rar(Row)
                End If

                ' tprob is the complementary fraction of res. For example, 2500 failures of 10000
                ' gives res 25 and tprob 0.75; in the reverse case res 75 and tprob 0.25. It fills
                ' column 2 and drives the error-rate fit.
                If (lastPointProbability <= 50 And Me.isCoarseCycles = True) Then
                    If (isReverseMTJ) Then
                        tprob = failCount / CoarseCycles
                    Else
                        tprob = (CoarseCycles - failCount) / CoarseCycles
                    End If
                ElseIf (isReverseMTJ) Then
                    tprob = failCount / Cycles
                Else
                    tprob = (Cycles - failCount) / Cycles
                End If
                ' Updated only after both the denominator tests above, so the next point's cycle
                ' choice depends on this point's percent.
                lastPointProbability = res 'used to keep the last working probability value
                ' Fills only columns 0 to 2; the loop after the sweep sets columns 3 to 5 to 0 for
                ' every row.
                rslt.Data.Rows.Add(rar(Row), res, tprob) 'failures

                If (isProbability) Then
                    RaiseNewDataAvailable(colResults.Count, 1, Row, 0) ' probability
                Else
                    RaiseNewDataAvailable(colResults.Count, 2, Row, 0) ' error rate
                End If
            Next

            ' ---- part after sweeping 
            Pulsers(CurChan).GetCompDACoffs(cvg, fail)

            ' Single-value results for the run, recorded after the sweep from the row-0 values and
            ' VoltageOfTP.
            rslt.AddResult(myNV.resProb, VoltageOfTP, 1, True)
            rslt.AddResult(myNV.resInitRes, RAth, 1, True)
            rslt.AddResult(myNV.resThr, threshuA, 1, True)
            rslt.AddResult(myNV.resAutoVBias, overThresh, 1, True)
            rslt.AddResult(myNV.ThrDetect, CShort(isweptthrough).ToString, 1, True)

            ' Uses the last point's actFail over Cycles, whatever isNegSide, isReverseMTJ or
            ' coarse cycles were in effect.
            DoRunSweep = actFail / (Cycles) ' probabibility I believe
            For k = 0 To rslt.Data.Rows.Count - 1
                rslt.Data.Rows(k)(3) = 0 'myNV.ERfit
                rslt.Data.Rows(k)(4) = 0 'myNV.NAN
                rslt.Data.Rows(k)(5) = 0 'myNV.Probfit
            Next
            ' Both fits run only for amplitude sweeps; in a width sweep the fit columns stay 0.
            If (Me.SweepWhat = swOptEnum.PulseAmp) Then
                ' Error-rate window: from the first row with tprob below fitStart up to the last
                ' row before tprob reaches 0. For example, tprob 0.95, 0.7, 0.3, 0.05, 0 with
                ' fitStart 0.8 gives rows 1 to 3 and mm = 2.
                indexmin = 0

                ' starting point the first one bellow fitStart
                While (CType(rslt.Data.Rows(indexmin)(2), Single) >= Me.fitStart)
                    indexmin = indexmin + 1
                    If (indexmin >= rslt.Data.Rows.Count) Then
                        Exit While
                    End If
                End While
                indexmax = indexmin
                If (indexmin < rslt.Data.Rows.Count) Then
                    While (CType(rslt.Data.Rows(indexmax)(2), Single) > 1 / 1000000000000000)
                        indexmax = indexmax + 1
                        If (indexmax >= rslt.Data.Rows.Count) Then
                            Exit While
                        End If
                    End While
                End If

                ' When every row after indexmin is nonzero, indexmax stops at the row count, and
                ' this step takes it back to the last row.
                indexmax = indexmax - 1 ' We are going one point too far, so index max is the first value with fail zero
                mm = indexmax - indexmin

                ' mm is the number of points minus one, so a single-point window (mm = 0) is not
                ' fitted.
                If (mm <> 0) Then
                    ReDim Array1(mm) 'x-data
                    ReDim Array2(mm) 'n-data (Error Rate)
                    ReDim Array3(mm)

                    For k = 0 To mm
                        Array1(k) = rslt.Data.Rows(k + indexmin)(0)  'x-data
                        Array2(k) = rslt.Data.Rows(k + indexmin)(2)  'n-data
                    Next
                    ' Fits tprob = exp(-exp(bb * x + aa)); aa and bb are used below to invert the
                    ' model.
                    dchi2 = SimpleApproximationExpExp(Array1, Array2, Array3, mm, aa, bb)
                    rslt.AddResult(myNV.resR2, dchi2, 1, True)

                    'Do Adding of fit data point 
                    For k = 0 To mm
                        rslt.Data.Rows(k + indexmin)(3) = Array3(k)  'Fit y-data
                    Next

                    ' Do analytical data points below the last regressed value
                    If k > 0 Then
                        k = k - 1
                        yyLimit = 10 ^ (Me.fittingOrder)
                        yy = Array3(k) / 10 'value 10% below the last regressed value
                        While yy >= yyLimit
                            ' Inverts the model: x = (ln(-ln yy) - aa) / bb.
                            dy = Math.Log(-1 * Math.Log(yy))
                            actY = (dy - aa) / bb
                            ' Appended rows carry 0 in column 1, which ends the probability-fit
                            ' window and is ignored by the start search.
                            rslt.Data.Rows.Add(actY, 0, 0, yy, 0, 0)
                            yy = yy / 10
                        End While
                    End If

                End If

                ' Probability window start: the first row above the zero marker after the last row
                ' equal to it, because every zero row reopens the search. For example, res 1e-15,
                ' 1e-15, 2, 10, 40, 80 gives indexmin 2.
                lookForStart = 1
                For k = 0 To rslt.Data.Rows.Count() - 1
                    If (CType(rslt.Data.Rows(k)(1), Single) > CSng(10 ^ (Me.fittingOrderProb))) And lookForStart = 1 Then
                        indexmin = k
                        lookForStart = 0
                    ElseIf (CType(rslt.Data.Rows(k)(1), Single) = CSng(10 ^ (Me.fittingOrderProb))) Then 'that is first 0
                        lookForStart = 1
                    End If
                Next

                indexmax = indexmin
                If (indexmin < rslt.Data.Rows.Count And indexmin >= 0) Then
                    ' fitEnd is compared against column 1, which is in percent. fitStart, by
                    ' contrast, is compared against column 2, which is a fraction. The window also
                    ' ends at the first extrapolated row, which carries 0 in column 1.
                    While (CType(rslt.Data.Rows(indexmax)(1), Single) < Me.fitEnd) And (CType(rslt.Data.Rows(indexmax)(1), Single) > 0)   'Find first tprob value above end
                        indexmax = indexmax + 1
                        If (indexmax >= rslt.Data.Rows.Count) Then
                            Exit While
                        End If
                    End While
                End If

                ' For example, with fitEnd 50 and res 2, 10, 40, 80 starting at row 2, the loop
                ' stops at row 5, and indexmax becomes 4 with mm = 2.
                indexmax = indexmax - 1 ' We are going one point too far
                mm = indexmax - indexmin
                If (mm <> 0) Then
                    ReDim xxArray1(mm)   'x-data (pulse amplitude)
                    ReDim yyArray1(mm)   'n-data (Probability)
                    ReDim yyFit(mm)

                    For k = 0 To mm
                        xxArray1(k) = rslt.Data.Rows(k + indexmin)(0)
                        ' Percent to fraction, since the model works in probabilities.
                        yyArray1(k) = CDbl(rslt.Data.Rows(k + indexmin)(1)) / 100
                    Next

                    ' The width in microseconds times 1e-6 gives seconds. The intercept goes to
                    ' deltaThermal and the slope comes back in actR2.
                    SimpleApproximationExpExpDelta(xxArray1, yyArray1, yyFit, mm, ConstPulseWidth * 0.000001, Me.deltaThermal, actR2)

                    ' This changes probability back to percent values
                    For k = 0 To mm
                        rslt.Data.Rows(k + indexmin)(5) = yyFit(k) * 100  'y-fit data
                    Next
                    rslt.AddResult(myNV.resThermalConst, Me.deltaThermal, 1, True)

                    ' this appends the calculated points before the fitted region
                    For k = indexmin - 1 To 0 Step -1
                        yyerror = (1 - Math.Exp(-1 * (ConstPulseWidth * 0.000001) * 1000000000.0 / Math.Exp(actR2 * CDbl(rslt.Data.Rows(k)(0)) + Me.deltaThermal))) * 100
                        If (yyerror < (10 ^ (Me.fittingOrderProb))) Then
                            Exit For
                        End If
                        rslt.Data.Rows(k)(5) = yyerror
                    Next
                End If
            End If

            ' The fit column is chosen as in ReplotCurves, with -1 as the row argument.
            If Me.isPlotFitting Then
                If isProbability Then
                    RaiseNewDataAvailable(colResults.Count, 5, -1, 1)
                Else
                    RaiseNewDataAvailable(colResults.Count, 3, -1, 1)
                End If
            Else
                RaiseNewDataAvailable(colResults.Count, 4, -1, 1)
            End If

        Catch ex As Exception
            ExceptionHandler("DoRunTestEndurance", ex, ErrModID)
            DoRunSweep = 0.0#
        Finally
            ' The field is restored even after an exception, using the same source it was read
            ' from.
            If Not QPSSplit Is Nothing Then QPSSplit.SetField(oldField) Else qst.QSTHardware.SetField(0, oldField)
        End Try

    End Function
    ''' <summary>
    ''' Fits P = 1 - exp(-t * 1e9 / exp(c * x + a)) by linearising to ln(-1e9 * t / ln(1 - P)) = c *
    ''' x + a, then ordinary least squares over indices 0 to numberOfPoints inclusive. yArray is
    ''' overwritten with the linearised values. result receives the model at each x, and a and c are
    ''' returned by reference.
    ''' </summary>
    Private Sub SimpleApproximationExpExpDelta(ByRef xArray As Double(), ByRef yArray As Double(),
                                          ByRef result() As Double, ByVal numberOfPoints As Integer, t As Double, ByRef a As Double, ByRef c As Double)
        Dim i As Integer
        Dim x As Double
        Dim x2 As Double
        Dim y As Double
        Dim xy As Double
        i = 0
        x = 0
        x2 = 0
        y = 0
        ' a as constant
        xy = 0

        For i = 0 To numberOfPoints
            ' Needs 0 < P < 1. For example, P = 0.5 and t = 1e-6 give ln(1000 / 0.693), about
            ' 7.27.
            yArray(i) = Math.Log((-1 * 1000000000.0 * t / (Math.Log(1 - yArray(i)))))
            x += xArray(i)
            x2 += xArray(i) ^ 2
            y += yArray(i)
            xy += xArray(i) * yArray(i)
        Next
        x /= (numberOfPoints + 1)
        x2 /= (numberOfPoints + 1)
        y /= (numberOfPoints + 1)
        xy /= (numberOfPoints + 1)
        ' Slope and intercept from the means of x, x^2, y and x*y. If every x is equal, the
        ' denominator is 0 and both come out as NaN or Infinity.
        c = (xy - y * x) / (x2 - x ^ 2)
        a = (x2 * y - x * xy) / (x2 - x ^ 2)
        For i = 0 To numberOfPoints
            result(i) = 1 - Math.Exp(-1 * t * 1000000000.0 / (Math.Exp(c * xArray(i) + a)))
        Next
    End Sub

    ''' <summary>
    ''' Fits Y = exp(-exp(c * x + a)) by least squares on ln(-ln Y) over indices 0 to numberOfPoints
    ''' inclusive. The linearised values go into yt, so yArray is left unchanged. It returns the
    ''' mean squared residual of the fitted Y against yArray, and result holds the fitted Y.
    ''' </summary>
    Private Function SimpleApproximationExpExp(ByRef xArray As Double(), ByRef yArray As Double(),
                                          ByRef result() As Double, numberOfPoints As Integer, ByRef a As Double, ByRef c As Double) As Double
        Dim i As Integer
        Dim x As Double
        Dim x2 As Double
        Dim y As Double
        Dim xy As Double
        Dim ChiSqr As Double
        Dim yt() As Double
        ReDim yt(numberOfPoints)
        ChiSqr = 0

        i = 0
        'a as constant
        x = 0.0
        x2 = 0.0
        y = 0.0
        xy = 0.0

        For i = 0 To numberOfPoints
            ' Needs 0 < Y < 1. For example, Y = 0.5 gives ln(0.693), about -0.367.
            yt(i) = Math.Log(-1 * Math.Log(yArray(i)))
            x += xArray(i)
            x2 += xArray(i) ^ 2
            y += yt(i)
            xy += xArray(i) * yt(i)
        Next
        x /= (numberOfPoints + 1)
        x2 /= (numberOfPoints + 1)
        y /= (numberOfPoints + 1)
        xy /= (numberOfPoints + 1)
        c = (xy - y * x) / (x2 - x ^ 2)
        a = (x2 * y - x * xy) / (x2 - x ^ 2)
        For i = 0 To numberOfPoints
            result(i) = c * xArray(i) + a
            result(i) = Math.Exp(-1 * Math.Exp(result(i)))
            ChiSqr += ((result(i) - yArray(i)) ^ 2)
        Next
        'return the best Chi Squared for the Dchi calculation
        Return ChiSqr / (numberOfPoints + 1)
    End Function

    ''' <summary>
    ''' Fits y = c * x^2 + a by least squares in x^2. Here numberOfPoints is a count, not a last
    ''' index as in the two fits above, and the x accumulator holds the sum of squares.
    ''' </summary>
    Private Sub SimpleApproximation(ByRef xArray As Single(), ByRef yArray As Single(), ByRef result() As Single, numberOfPoints As Integer, ByRef a As Double, ByRef c As Double)
        Dim i As Integer
        Dim x As Double
        Dim y As Double
        Dim x2 As Double
        Dim x4 As Double
        Dim xy As Double
        i = 0
        x = 0
        y = 0
        x2 = 0
        x4 = 0
        xy = 0
        For i = 0 To numberOfPoints - 1
            y += yArray(i)
            x += xArray(i) ^ 2
            xy += (xArray(i) ^ 2) * yArray(i)
            x4 += xArray(i) ^ 4
        Next
        ' Slope over u = x^2: (sum(u*y) - sum(u) * sum(y) / n) / (sum(u^2) - sum(u)^2 / n). A
        ' count of 0 divides by zero.
        c = (xy - x * y / numberOfPoints) / (x4 - x ^ 2 / numberOfPoints)
        a = (y / numberOfPoints) - x * c / numberOfPoints
        For i = 0 To numberOfPoints - 1
            result(i) = CType((c * (xArray(i) ^ 2) + a), Single)
        Next
    End Sub

    ''' <summary>
    ''' Re-raises the data event for every stored result: first the measured column for the current
    ''' display mode, then its fit column or column 4, choosing columns the same way as the end of
    ''' DoRunSweep.
    ''' </summary>
    Public Sub ReplotCurves()
        Dim curres As Integer
        For curres = 0 To colResults.Count - 1
            If isProbability Then
                RaiseNewDataAvailable(curres + 1, 1, -1, 0) ' probability
                If Me.isPlotFitting Then
                    RaiseNewDataAvailable(curres + 1, 5, -1, 1)
                Else
                    RaiseNewDataAvailable(curres + 1, 4, -1, 1)
                End If
            Else
                RaiseNewDataAvailable(curres + 1, 2, -1, 0) ' error real
                If Me.isPlotFitting Then
                    RaiseNewDataAvailable(curres + 1, 3, -1, 1)
                Else
                    RaiseNewDataAvailable(curres + 1, 4, -1, 1)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the swept value is changed, so mField and nCycles are never written here.
    ''' </summary>
    Private Sub UpdateSweepItem(ByVal RArItem As Single, ByRef mField As Single,
                                 ByRef pAmp As Single, ByRef pWidth As Single, ByRef nCycles As Single)
        'set the parameters according to the sweep option
        'set nothing else here !
        Select Case SweepWhat
            Case swOptEnum.PulseAmp
                pAmp = RArItem           'The Dependent setting Is pulse amplitude
            Case swOptEnum.PulseWidth
                pWidth = RArItem
        End Select
    End Sub
    ''' <summary>
    ''' Fills RAr with the sweep values and returns True, or returns False when no value is produced
    ''' or an exception occurs.
    ''' </summary>
    Private Function GenerateRunArray(ByRef RAr() As Single) As Boolean
        'generates an array of sweep values from the sweep range or from the discrete values
        Dim RunAr As New List(Of Single)
        Dim HighVal As Single
        Dim LowVal As Single
        Dim AppIncr As Single
        Dim wnncc As Short
        Dim ArrayIndex As Integer
        Dim strsplit() As String
        Try
            RunAr.Clear() 'clear RunArray

            If Not (Me.SweepDiscrete) Then 'create the array interactively with DO loop

                If (Me.SweepWhat = swOptEnum.PulseAmp) Then  'x-Var- sweeping Pulse amp
                    If (isNegSide) Then
                        LowVal = -SweepFrom
                        HighVal = -SweepTo
                        ' The negative side negates the start, end and step, so the loop runs
                        ' downwards. For example, 100 to 500 by 50 gives -100, -150 and so on down
                        ' to -500.
                        AppIncr = -Math.Abs(SweepInc)
                    Else
                        LowVal = SweepFrom
                        HighVal = SweepTo
                        AppIncr = Math.Abs(SweepInc)
                    End If
                ElseIf (Me.SweepWhat = swOptEnum.PulseWidth) Then  'x-Var- sweeping Pulse width

                    LowVal = SweepFromWidth
                    HighVal = SweepToWidth
                    AppIncr = Math.Abs(Me.SweepIncWidth)

                End If
                wnncc = 2
                ArrayIndex = 0
                ' Each value is computed as start + index * step, so no rounding builds up across
                ' steps. The end is included only if the Single arithmetic does not overshoot it.
                ' A step of 0, or an end on the wrong side of the start, gives no values and the
                ' method returns False.
                While ((AppIncr > 0 And (LowVal + ArrayIndex * AppIncr <= HighVal)) Or (AppIncr < 0 And (LowVal + ArrayIndex * AppIncr >= HighVal)))
                    RunAr.Add(LowVal + ArrayIndex * AppIncr)
                    ArrayIndex = ArrayIndex + 1 'index ArrayIndex
                End While
            Else 'create array from user input defined in the discrete values
                ' Discrete values are used exactly as entered: isNegSide does not negate them, and
                ' SweepWhat only decides how they are applied.
                strsplit = Me.DiscreteVals.Split(";")
                For ArrayIndex = 0 To UBound(strsplit)
                    If IsNumeric(strsplit(ArrayIndex)) Then
                        RunAr.Add(Val(strsplit(ArrayIndex)))
                    End If
                Next
            End If
            If RunAr.Count > 0 Then
                ' RAr is resized to the count and filled with CopyTo.
                ReDim Preserve RAr(RunAr.Count - 1) 'set size of run array
                'pass the array back to the caller
                RunAr.CopyTo(RAr)
                Return True ' return value
            Else
                Return False
            End If
        Catch ex As Exception
            ExceptionHandler("GenerateRunArray", ex, ErrModID)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Picks the pulser from MRChannel and takes the write (mhp) and reset (lhp) amplitudes from
    ''' the sweep settings, converted to Int16. A step of 1 uses GetThreshold; any other step uses
    ''' GetThresholdCoarseScan with a fixed start of 65535 and step 10. It returns the pulser's
    ''' Boolean result.
    ''' </summary>
    Public Function GetOverTHreshold(Optional ThreshHoldStep As Integer = 1) As Boolean
        Dim tester As Short
        Dim lhp As Short
        Dim mhp As Short

        'the AutoDetectThresholdBy parameter is telling us which way to do it.
        Select Case qst.QSTHardware.MRChannel
            Case 0
                tester = 0
            Case 1
                tester = 1
        End Select
        Select Case SweepWhat
            Case swOptEnum.PulseAmp
                ' Convert.ToInt16 rounds to the nearest whole number and throws for values outside
                ' the Int16 range.
                mhp = Convert.ToInt16(SweepTo)
                If (AsymPulses) Then
                    lhp = Convert.ToInt16(-ResetPulseAmp)
                Else
                    lhp = Convert.ToInt16(-SweepTo)
                End If
            Case swOptEnum.PulseWidth
                mhp = Convert.ToInt16(ConstPulseAmp)
                If (AsymPulses) Then
                    lhp = Convert.ToInt16(-ResetPulseAmp)
                Else
                    lhp = Convert.ToInt16(-ConstPulseAmp)
                End If
        End Select
        If (ThreshHoldStep = 1) Then
            Return Pulsers(tester).GetThreshold(mhp, lhp, Convert.ToInt16(mvarAutoVBiasSet), False, Me.noiseDACResolution, OverridThresholduA)
        Else
            Return Pulsers(tester).GetThresholdCoarseScan(mhp, lhp, Convert.ToInt16(mvarAutoVBiasSet), False, Me.noiseDACResolution, OverridThresholduA, 65535, 10)
        End If

    End Function
    ''' <summary>
    ''' Measures a threshold at SetField and at SetDownField, then restores the field that was
    ''' applied before. When the two readings differ by at least noiseDACResolution, the midpoint is
    ''' converted to uA as (mid - offset) / gain, rounded to two decimals, into OverridThresholduA,
    ''' and True is returned; otherwise the value is set to 0 and False is returned.
    ''' </summary>
    Public Function GetOverTHresholdField() As Boolean
        'the AutoDetectThresholdBy parameter is telling us which way to do it.
        Dim currentField As Single
        Dim channelNo As Short
        Dim cvg, fail As Single
        Select Case qst.QSTHardware.MRChannel
            Case 0
                channelNo = 0
            Case 1
                channelNo = 1
        End Select

        Try
            If Not (QPSSplit Is Nothing) Then currentField = QPSSplit.GetField() Else currentField = qst.QSTHardware.GetField(0)

            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(SetField) Else qst.QSTHardware.SetField(0, SetField)

            upI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, 65535, 1)
            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(SetDownField) Else qst.QSTHardware.SetField(0, SetDownField)
            downI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, 65535, 1)
            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(currentField) Else qst.QSTHardware.SetField(0, currentField)
        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ErrModID)
        End Try

        ' should be representing the threshold current
        If Convert.ToInt16(Math.Abs(upI - downI)) >= Me.noiseDACResolution Then
            Pulsers(channelNo).GetCompDACoffs(cvg, fail)
            OverridThresholduA = Math.Round(((upI + downI) / 2 - cvg) / fail, 2)

            Return True
        End If
        OverridThresholduA = 0
        'R state has not been changed and it is fine

        Return False
    End Function
    ''' <summary>
    ''' Same as GetOverTHresholdField, but each reading is a two-stage search: a coarse scan from
    ''' 65535 in steps of ThreshholdCoarseSteps, then a fine scan in steps of 1.
    ''' </summary>
    Public Function GetOverTHresholdFieldCoarseSteps(ByVal ThreshholdCoarseSteps As Integer) As Boolean
        'the AutoDetectThresholdBy parameter is telling us which way to do it.
        Dim currentField As Single
        Dim channelNo As Short
        Dim cvg, fail As Single
        Dim upTempI As Short
        Dim downTempI As Short
        Select Case qst.QSTHardware.MRChannel
            Case 0
                channelNo = 0
            Case 1
                channelNo = 1
        End Select

        Try
            If Not (QPSSplit Is Nothing) Then currentField = QPSSplit.GetField() Else currentField = qst.QSTHardware.GetField(0)

            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(SetField) Else qst.QSTHardware.SetField(0, SetField)
            upTempI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, 65535, ThreshholdCoarseSteps)
            ' The fine scan starts two coarse steps below the coarse result, clamped at 0. For
            ' example, a coarse result of 340 with step 10 starts the fine scan at 320.
            upI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, Math.Max(0, upTempI - (2 * ThreshholdCoarseSteps)), 1)
            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(SetDownField) Else qst.QSTHardware.SetField(0, SetDownField)
            downTempI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, 65535, ThreshholdCoarseSteps)
            downI = Pulsers(channelNo).GetThresholdAt(mvarAutoVBiasSet, True, Math.Max(0, downTempI - (2 * ThreshholdCoarseSteps)), 1)
            If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(currentField) Else qst.QSTHardware.SetField(0, currentField)
        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ErrModID)
        End Try

        ' should be representing the threshold current
        If Convert.ToInt16(Math.Abs(upI - downI)) >= Me.noiseDACResolution Then
            Pulsers(channelNo).GetCompDACoffs(cvg, fail)
            OverridThresholduA = Math.Round(((upI + downI) / 2 - cvg) / fail, 2)

            Return True
        End If
        OverridThresholduA = 0
        'R state has not been changed and it is fine

        Return False
    End Function
    ''' <summary>
    ''' Sets the up state and measures it, then the down state and measures it, then applies the up
    ''' value once more, by field (SetBy 0) or by pulse (SetBy 1). DoRunSweep passes its reset level
    ''' as the up value, so the device ends in the reset state. It returns 0 on success and 1 on an
    ''' exception or any other SetBy.
    ''' </summary>
    Public Function GetHiandLowValues(ByVal SetBy As Integer, ByVal UpValueToSet As Single, ByVal DownValueToSet As Single, ByRef UpResult As Single, ByRef DownResult As Single) As Integer

        'set the resistance state to the right one 
        Try
            If (SetBy = 0) Then ' SetBy = field
                If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(UpValueToSet) Else qst.QSTHardware.SetField(0, UpValueToSet)

                UpResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Application.Channels.RD)
                If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(DownValueToSet) Else qst.QSTHardware.SetField(0, DownValueToSet)

                DownResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Application.Channels.RD)

                If Not (QPSSplit Is Nothing) Then QPSSplit.SetField(UpValueToSet) Else qst.QSTHardware.SetField(0, UpValueToSet)
                Return 0
            ElseIf (SetBy = 1) Then ' SetBy = pulse

                ' The parentheses pass a copy, so the ByRef negation in DoResetPulse cannot alter
                ' UpValueToSet before it is used again at the end.
                DoResetPulse(qst.QSTHardware.MRChannel, (UpValueToSet))

                UpResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Application.Channels.RD)

                DoResetPulse(qst.QSTHardware.MRChannel, DownValueToSet)

                DownResult = MeasureQSTRes(255, qst.QSTHardware.MRChannel, Application.Channels.RD)

                ' we need to find the high resistance too because we need to backpropagate the status its bias current up to see what value 
                DoResetPulse(qst.QSTHardware.MRChannel, UpValueToSet)

                Return 0
            End If
        Catch ex As Exception
            ExceptionHandler("can't setup a field", ex, ErrModID)
            Return 1
        End Try
        ' Reached only when SetBy is neither 0 nor 1.
        Return 1
    End Function


End Class
