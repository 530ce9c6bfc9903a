' Runs a field-sweep transfer test. The magnetic field goes up and back down along a quantized
' triangle waveform while the device signal on the selected channel is sampled, giving a forward
' curve, a reverse curve and loop metrics for each cycle. RunTest calls RunTestCustom, which sets
' bias, field source and stress, then for each cycle captures through DoRunFastTransfer or
' DoRunTransferSoftwareMode, fills the table via CopyToRsltData and scores it with CalcTransferOhm
' or CalcTransferuV. GenerateTriangleWave must run before a capture, since it fills FieldBuf,
' VoltBuf and the hardware FIFO. ActBias, ActRes, AmpSnapshot and DCIBefore are class fields
' shared by these steps, and settings persist in one database row per setup and test ID.
Imports Quasi97.Quasi97Global
Imports Quasi97

''' <summary>
''' The parameter collection, result collection, setup number and the events raised during a run all
''' come from clsQSTTestNET; the parameters a user can edit are the ones the constructor adds.
''' </summary>
Public Class clsHTransfer
    Inherits clsQSTTestNET

    ''' <summary>
    ''' Shared identifier returned by TestID; it keys normalization, grading, logging and the
    ''' database rows, so rows stored under another value would not be found.
    ''' </summary>
    Public Shared SharedTestID As String = "H-Transfer"

    ''' <summary>
    ''' Registers each user-editable setting in colParameters with its display label, its property
    ''' name (taken with NameOf so renames stay in step), the owning test and its value type. Where
    ''' a last argument is given, it is a formatter that turns the stored enum or Boolean into
    ''' display text. The type comes from the current value, so it is taken from the field defaults
    ''' declared further down.
    ''' </summary>
    Public Sub New()
        Try
            Me.colParameters.Add(New clsTestParam("Average", NameOf(Average), Me, Average.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Cycles", NameOf(Cycles), Me, Cycles.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Sweep From (Oe)", NameOf(SweepFrom), Me, mvarSweepFrom.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Sweep Inc (Oe)", NameOf(SweepInc), Me, mvarSweepInc.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Sweep To (Oe)", NameOf(SweepTo), Me, mvarSweepTo.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Symmetrical", NameOf(Symmetrical), Me, mvarSymmetrical.GetType, False, False, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("V Bias", NameOf(VBias), Me, VBias.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Bias Mode", NameOf(VBiasMode), Me, VBiasMode.GetType, False, False, Nothing, AddressOf BiasUnitStr))
            Me.colParameters.Add(New clsTestParam("Static Field (Oe)", NameOf(StaticField), Me, StaticField.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Field Angle (deg)", NameOf(FieldAngle), Me, FieldAngle.GetType, True, True, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Curve Per Cycle", NameOf(CurvePerCycle), Me, CurvePerCycle.GetType, False, False, Nothing, Nothing))
            Me.colParameters.Add(New clsTestParam("Channel", NameOf(Channel), Me, Channel.GetType, False, False, Nothing, AddressOf ChannelStr))
            Me.colParameters.Add(New clsTestParam("Field Option", NameOf(PreconFieldOption), Me, Me.PreconFieldOption.GetType, False, False, Nothing, AddressOf PreconString))
            Me.colParameters.Add(New clsTestParam("TC Units", NameOf(TCUnits), Me, TCUnits.GetType, False, False, Nothing, AddressOf TCUnitStr))
        Catch ex As Exception
            ' A failure is reported but not rethrown, so the object is still created, holding only
            ' the parameters added before the error.
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Formatter for the Bias Mode parameter: True, the default VBiasMode, displays as mV and False
    ''' as uA.
    ''' </summary>
    Public Function BiasUnitStr(vbmode As Object) As String
        If CBool(vbmode) Then Return "mV"
        Return "uA"
    End Function

    ''' <summary>
    ''' Formatter for the Channel parameter; the enum's integer value indexes ChannelNames directly,
    ''' so that list must follow the enum order.
    ''' </summary>
    Public Function ChannelStr(chan As Object) As String
        Return ChannelNames(CInt(chan))
    End Function

    ''' <summary>
    ''' Formatter for Field Option: 0 (FieldOpt.stat) gives Static Field and 1 (FieldOpt.angle)
    ''' gives Field Angle, so the array order must match the enum; any other number throws.
    ''' </summary>
    Public Function PreconString(preconOpt As Object) As String
        Dim names() As String = New String() {"Static Field", "Field Angle"}
        Return names(CInt(preconOpt))
    End Function

    ''' <summary>
    ''' Formatter for TC Units, in eTCUnits order: showuV (0) gives uV and showr (1) gives Ohm.
    ''' </summary>
    Public Function TCUnitStr(showopt As Object) As String
        Dim names() As String = New String() {"uV", "Ohm"}
        Return names(CInt(showopt))
    End Function

    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestID
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsGraph As Short
        Get
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' True because every metric is added with its cycle number, one set per cycle.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return 375
        End Get
    End Property

    ''' <summary>
    ''' Unavailable only when QST hardware is present without Barx2G3 parameters; with no hardware
    ''' at all the test still shows as available.
    ''' </summary>
    Public Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            Return qst.QSTHardware.Present And Not qst.Barx2G3Parameters.Present
        End Get
    End Property

    ''' <summary>
    ''' Bit flags compared against QSTHardware.GetFeature(). In this class only FASTTRANSFER is
    ''' tested, in the SweepInc setter, where it switches the increment limit to a fixed 5 or 50 Oe.
    ''' </summary>
    Private Enum SYSFEATURES As Short
        INNERSENSOR = 1
        TEMPCONTROL = 2
        FASTTRANSFER = 4
        StaticTests = 8
        FEATAIRACTUATOR = 16  'obsolete now
        DISVREGVERIFY = 32
        HIGHFIELDSYSTEM = 64
        DisMAGOVERHEAT = 128
        DisTestConfigLimit = 256
    End Enum

    'defaults' internal parameters no need for public access
    Private Const INTTRANSFERCURVE As Integer = 1
    Private Const SIMULATETEMPCONT As Integer = 2
    Private Const SIMULATEESDCONT As Integer = 4
    Private Const DISABLEDRIFTCOMP As Integer = 8

    ''' <summary>
    ''' Read channel selector. RD uses the pulser read bias and sense mode directly; any other value
    ''' goes through PrepareChannel and SetAuxBias, and RestoreChannelParams undoes it at the end of
    ''' a run.
    ''' </summary>
    Public Overridable Property Channel As Application.Channels = Application.Channels.RD
    ''' <summary>
    ''' Applied only when PreconFieldOption is angle and a QPS splitter is present; a nonzero value
    ''' without a splitter makes RunTestCustom refuse to run.
    ''' </summary>
    Public Property FieldAngle As Single
    ''' <summary>
    ''' Settle time per field point, used only by DoRunTransferSoftwareMode. The wait lasts until
    ''' the stopwatch passes this value, so zero still waits one message-loop pass. It is neither
    ''' registered as a parameter nor stored in the database.
    ''' </summary>
    Public Property TransferDelayTimems As Single
    ''' <summary>
    ''' When True, each cycle keeps its own F/R column pair and is plotted as it finishes. When
    ''' False, the cycles are averaged into the first pair after the loop and the other columns are
    ''' dropped.
    ''' </summary>
    Public Property CurvePerCycle As Boolean
    Public RunTransferInSoftwareMode As Boolean = False 'set manually in code to run slower transverse

    ''' <summary>
    ''' Stress and preconditioning runs placed around the sweep when any item is enabled in
    ''' single-channel mode. Both get RunStress(1) before biasing. PreConditioning gets RunStress(3)
    ''' once and Stress gets it at the start of each cycle. Both get RunStress(2) after results are
    ''' logged.
    ''' </summary>
    Public Stress As clsStress = New clsStress With {.ID = "Stress"}
    Public PreConditioning As clsStress = New clsStress With {.ID = "Preconditioning"}

    ''' <summary>
    ''' Drives one complete run. A non-empty FileName makes the capture steps read curves from a
    ''' text file instead of the hardware, while bias and field are still set. The order is:
    ''' validate, build columns, set bias and field source, then per cycle set the start field, take
    ''' the cycle-1 baseline, capture, convert units and score; finally average, grade, log and
    ''' restore hardware.
    ''' </summary>
    Public Sub RunTestCustom(Optional ByRef FileName As String = "")
        Dim iBias As Single
        Dim pBias As Single
        Dim transferSTRAM As ResultNet = New ResultNet
        Dim FastTransfer As Boolean
        Dim Pchan As Short
        Dim Nchan As Short
        Dim DualModeSaved As Boolean

        Dim mystopwatchMM As New CStopWatchMM
        Dim Psav As Boolean, AxisSav As Short, ASav As Single
        Dim FieldSav As Single
        Dim ChSav() As Single = New Single() {0.0#, 0.0#}
        Dim nBias() As Single = New Single() {0, 0}
        Dim INTERNALStressParameters As AuxSaveStruct
        INTERNALStressParameters.Initialize()
        Dim IBiasSav() As Single = New Single() {0.0#, 0.0#}
        Dim BeforeV As Single, BeforeI As Single, MeasI As Single
        Dim RsltData As DataTable
        Dim RowCount As Integer
        Dim ColIdx As Integer
        Dim LBfield As Single
        Dim PresetVIbias As Single
        Dim PrevVI As Boolean
        Dim QSTADCInternal As Boolean
        Dim AutoLOGainSavedState As Boolean
        Dim cycle As Short

        Try

            ' Quits before touching hardware if an abort is already pending; the flag is checked
            ' again at each cycle start and after the loop.
            AbortTest = qst.QuasiParameters.AbortTest
            If AbortTest Then Exit Sub

            If qst.QuasiParameters.CurrentHead = Head.CH_NONE Then Exit Sub

            ' Without a splitter the test cannot set an angle or a static field, so a nonzero
            ' value for whichever option is selected stops the run after a message. Zero is
            ' allowed and falls back to the plain field channel. AbortTest is not set on this
            ' path.
            If QPSSplit Is Nothing AndAlso (((PreconFieldOption = FieldOpt.angle) And (Math.Abs(FieldAngle) > 0)) Or ((PreconFieldOption = FieldOpt.stat) And
                (Math.Abs(mvarStaticField) > 0))) Then
                gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle or Static Field to value other than 0: Text Was not Run",
                MsgBoxStyle.SystemModal, "STTRAM")

                Exit Sub
            End If

            ' Field skipping during offset adjustment and disabled sensors last for the whole run.
            ' The Finally block sets them back to False and True, and restores auto LO gain and
            ' ADC selection from the copies saved here.
            qst.QSTHardware.SkipFieldinAdjustoffset = True
            qst.QSTHardware.SensorsEnabled = False
            QSTADCInternal = qst.Barx2G3Parameters.UseQSTADC
            AutoLOGainSavedState = qst.QSTHardware.SkipAutoLoGainCal

            ' Pchan is the active MR channel and Nchan the opposite one; both index the
            ' two-element bias arrays and Pulsers.
            Select Case qst.QSTHardware.MRChannel
                Case Application.Channels.LeftChannel
                    Pchan = Application.Channels.LeftChannel
                    Nchan = Application.Channels.RightChannel
                Case Application.Channels.RightChannel
                    Pchan = Application.Channels.RightChannel
                    Nchan = Application.Channels.LeftChannel
            End Select

            ' Dual-channel mode may be switched off below for asymmetric sweeps; this saved value
            ' is written back near the end of the run.
            DualModeSaved = qst.QSTHardware.DualChanMode
            ' Column 0 holds the field. For cycle n, column Fn sits at index 2n-1 and column Rn at
            ' index 2n, holding the forward and reverse values at the same field. For example,
            ' Cycles = 3 gives Field, F1, R1, F2, R2, F3, R3. CopyToRsltData, the unit conversion
            ' and the averaging all rely on these indexes.
            With transferSTRAM.Data.Columns
                .Clear()
                .Add("Field (Oe)", GetType(System.Single))
                For cycle = 1 To Cycles
                    .Add("F" & cycle.ToString, GetType(System.Single))
                    .Add("R" & cycle.ToString, GetType(System.Single))
                    If cycle > 1 Then
                        'add none-standard columns (first 2 normalized) not added automatically
                        transferSTRAM.Results.Columns.Add("C" & cycle.ToString, GetType(System.Single))
                    End If
                Next
            End With

            If qst.OptionsParameters.AutoClearResults Then ClearResults(False)

            'start the stopwatch
            mystopwatchMM.Reset()

            ' Normalization is set up for this test and setup before any result exists;
            ' AddResultforRecordNET at the end records the finished result against the same keys.
            qst.Normalization.InitTest(TestID, Setup)

            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0) 'this must be called

            ' Attaches the current parameter set to this result.
            transferSTRAM.AddParameters(colParameters)

            'Insert result in the beginning of the result collection, so that when the graph 
            'is drawn it is the topmost item in the XY Graph control
            colResults.Insert(0, transferSTRAM)

            ' Each sweep limit is checked with a one-Oe margin beyond it, and the increment on its
            ' own. Any failure sets AbortTest and returns before hardware is configured.
            If Not ValidateField(mvarSweepFrom - 1) Or Not ValidateField(mvarSweepTo + 1) Or Not ValidateField(mvarSweepInc) Then
                qst.QuasiParameters.AbortTest = True
                Exit Sub
            End If

            ' Equal limits are rejected too: From = 300 with To = 300 would give a sweep with no
            ' span.
            If mvarSweepFrom >= mvarSweepTo Then
                gUserMSGBox("Sweep To must be more positive than Sweep From", MsgBoxStyle.OkOnly, "STTRAM")
                qst.QuasiParameters.AbortTest = True
                Exit Sub
            End If

            ' An asymmetric sweep, for example -300 to 200 Oe, is not shared by two heads whose
            ' field polarities differ, so dual-channel mode is turned off for this run. Symmetric
            ' sweeps keep it.
            If Math.Abs(mvarSweepFrom) <> Math.Abs(mvarSweepTo) Then
                If qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.HeadByChannel(Pchan)) <> qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.HeadByChannel(Nchan)) Then
                    qst.QSTHardware.DualChanMode = False
                End If
            End If
            ' Blocks until the preheat timer stops, pumping Windows messages so the UI and that
            ' timer keep running.
            Do While qst.GetMainModNew.tmrPreHeatEnabled
                System.Windows.Forms.Application.DoEvents()
            Loop

            ' Bias, stress and field-source setup happen only in single-channel mode. In
            ' dual-channel mode only the bias mode is taken from VBiasMode, and cycle 1 copies the
            ' second-channel fields instead of measuring.
            If Not qst.QSTHardware.DualChanMode Then

                ' Fast transfer here just means at least one stress or preconditioning item is
                ' enabled. Both then follow CaptureBothChannels for dual-channel stress.
                FastTransfer = Stress.HasEnabledStressItems()
                FastTransfer = FastTransfer Or PreConditioning.HasEnabledStressItems()
                If FastTransfer Then 'if fast transfer is specified then only run with both channel on for stress and turn off after preconditioning
                    Stress.EnableDualChannel = qst.QuasiParameters.CaptureBothChannels
                    PreConditioning.EnableDualChannel = qst.QuasiParameters.CaptureBothChannels
                    PreConditioning.RunStress(1)
                    Stress.RunStress(1)
                End If

                ' For RD the current read biases are saved in nBias for later restoring, the
                ' second one only with multiple pulsers. The pulser sense mode is saved in PrevVI
                ' and switched to VBiasMode if it differs. Psav is then read back from the pulser,
                ' so later branches use the mode actually in effect.
                If Channel = Application.Channels.RD Then
                    nBias(Pchan) = qst.QSTHardware.GetReadBias(Pchan)
                    If IsMultiPulsers Then
                        nBias(Nchan) = qst.QSTHardware.GetReadBias(Nchan)
                    End If
                    PrevVI = Pulsers(Pchan).CurrentSenseMode
                    Psav = PrevVI
                    If Psav <> VBiasMode Then
                        GVBiasMode(VBiasMode)
                        Psav = Pulsers(Pchan).CurrentSenseMode
                    End If
                Else
                    ' For other channels Psav simply follows VBiasMode, and PrepareChannel saves
                    ' channel state into INTERNALStressParameters for RestoreChannelParams.
                    Psav = VBiasMode
                    PrepareChannel(Pchan, Channel, INTERNALStressParameters)
                End If

                If FastTransfer Then
                    PreConditioning.RunStress(3)
                End If

                ' Splitter angles, static field and axis control are saved for restoring after the
                ' loop. With the angle option the field is set to zero at FieldAngle. With the
                ' static option axis control 1 is set to 1 before the cycles apply StaticField.
                If QPSSplit IsNot Nothing Then

                    QPSSplit.GetFieldAngle(ChSav(0), ChSav(1)) 'save angles
                    ASav = QPSSplit.StaticField(1)
                    AxisSav = QPSSplit.AxisControl(1)
                    If PreconFieldOption = FieldOpt.angle Then
                        'set field to transfer start value
                        QPSSplit.SetFieldandAngle(0, FieldAngle, 0)
                    Else
                        QPSSplit.AxisControl(1) = 1
                    End If
                Else
                    ' Without a splitter only field channel 0 is saved; it is written back after
                    ' the loop.
                    FieldSav = qst.QSTHardware.GetField(0)

                End If

                ' The waveform is rebuilt, always as a non-symmetrical sweep, for the current
                ' head's polarity. FieldBuf therefore exists before ReDimPDBuffer2 sizes
                ' pdBufferSub from it for the configured averages and cycles.
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
                qst.QSTHardware.ReDimPDBuffer2(FieldBuf, mvarAverage, mvarCycles, pdBufferSub, Symmetrical)

                ' When Psav is True, VBias is used unchanged; otherwise it is divided by 1000, so
                ' 40 becomes 40 or 0.04. For RD with a nonzero value, MeasureVBias returns the
                ' actual bias into ActBias and fills IBiasSav for that channel. That value is
                ' later added to ActRes in the current formula and passed to the capture as the
                ' series resistance.
                If Channel = Application.Channels.RD AndAlso mvarVmtj <> 0 Then
                    qst.QSTHardware.SetBias(Pchan, CSng(IIf(Psav, mvarVmtj, mvarVmtj / 1000)))
                    ActBias = MeasureVBias(Pchan, mvarAverage, IBiasSav(Pchan))
                    If qst.QuasiParameters.CaptureBothChannels Then
                        qst.QSTHardware.SetBias(Nchan, CSng(IIf(Psav, mvarVmtj, mvarVmtj / 1000)))
                        Ch2ActBias = MeasureVBias(Nchan, mvarAverage, IBiasSav(Nchan))
                    End If
                Else
                    ' Other channels, or a zero VBias on RD, go through SetAuxBias with the same
                    ' scaling and the resistance gain setting; its return value becomes the actual
                    ' bias.
                    ActBias = SetAuxBias(CSng(IIf(Psav, mvarVmtj, mvarVmtj * 0.001)), Psav, Pchan, INTERNALStressParameters, qst.Barx2G3Parameters.ResistanceGainSelect)
                    If qst.QuasiParameters.CaptureBothChannels Then
                        Ch2ActBias = SetAuxBias(CSng(IIf(Psav, mvarVmtj, mvarVmtj * 0.001)), Psav, Nchan, INTERNALStressParameters, qst.Barx2G3Parameters.ResistanceGainSelect)
                    End If
                End If
            Else
                Psav = VBiasMode
            End If


            ' One pass per cycle. An abort at the start of a cycle leaves at once, and the Finally
            ' block still resets the hardware flags.
            For cycle = 1 To mvarCycles
                If AbortTest Then Exit Sub

                If FastTransfer Then
                    Stress.RunStress(3)
                End If

                ' The preamp and calibration switch are applied again at every cycle, before the
                ' start field is set.
                qst.QSTHardware.PreampABHV(True)
                qst.QSTHardware.CalSwitch = True

                ' Moves the field to SweepFrom before the capture. With the static option the
                ' splitter's static field is set first and the sweep uses the field channel. With
                ' the angle option the splitter sets field and angle together, or the field
                ' channel alone when no splitter exists.
                If Not qst.QSTHardware.DualChanMode Then 'skip for dualchanmode. already set field
                    'go to field start value
                    If PreconFieldOption = FieldOpt.stat Then
                        If QPSSplit IsNot Nothing Then
                            QPSSplit.StaticField(1) = mvarStaticField
                        End If
                        qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarSweepFrom)
                    Else
                        If QPSSplit IsNot Nothing Then
                            QPSSplit.SetFieldandAngle(mvarSweepFrom, FieldAngle, 0)
                        Else
                            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarSweepFrom)
                        End If
                    End If
                End If

                ' The baseline is taken on cycle 1 only; later cycles reuse ActBias, ActRes, iBias
                ' and AmpSnapshot. In dual-channel mode the second-channel values are copied in
                ' instead.
                If cycle = 1 Then
                    If qst.QSTHardware.DualChanMode Then
                        ActBias = Ch2ActBias
                        ActRes = Ch2ActRes
                        iBias = Ch2MeasI

                    Else 'if 2 chan mode already set
                        'dcioffset measured each cycle
                        qst.QSTHardware.AdjustOffsetSmart(2, False)
                        qst.QSTHardware.SkipAutoLoGainCal = False
                        qst.Barx2G3Parameters.UseQSTADC = True
                        pBias = MeasureQSTRes(255, Pchan, Channel)
                        qst.QSTHardware.SkipAutoLoGainCal = True
                        BeforeV = 1000000.0# * qst.QSTHardware.HReadAmp(Pchan, mvarAverage)
                        MeasI = MeasureQSTRes(255, Pchan, Channel)
                        AmpSnapshot = 1000000.0# * qst.QSTHardware.HReadAmp(Pchan, mvarAverage)
                        ActRes = MeasureQSTRes(255, Pchan, Channel) 'measure resistance

                        ' Keeps the steadier reading: if the third differs from the second by more
                        ' than the second differs from the first, the second wins, with BeforeV as
                        ' its snapshot. Example: readings 1000, 1002, 1010 give 8 > 2, so ActRes =
                        ' 1002.
                        If Math.Abs(ActRes - MeasI) > Math.Abs(MeasI - pBias) Then
                            ActRes = MeasI
                            AmpSnapshot = BeforeV
                        End If

                        ' In voltage-sense RD mode the bias current is the bias over device plus
                        ' series resistance, for example 0.04 / (1000 + 50) = 3.81e-5. In the
                        ' other modes ActBias itself is reported as the bias below.
                        If Psav And Channel = Application.Channels.RD Then
                            iBias = ActBias / (ActRes + IBiasSav(Pchan))
                        End If

                        ' Runs the same baseline procedure on the opposite channel and stores it
                        ' in the Ch2 fields, which dual-channel runs copy on cycle 1. AmpSnapshot
                        ' is overwritten here with the second channel's snapshot.
                        If qst.QuasiParameters.CaptureBothChannels Then
                            qst.QSTHardware.AdjustOffsetSmart(2, False)
                            qst.QSTHardware.SkipAutoLoGainCal = False
                            pBias = MeasureQSTRes(255, Nchan, Channel) 'measure resistance
                            qst.QSTHardware.SkipAutoLoGainCal = True
                            BeforeV = 1000000.0# * qst.QSTHardware.HReadAmp(Nchan, mvarAverage)

                            MeasI = MeasureQSTRes(255, Nchan, Channel)
                            AmpSnapshot = 1000000.0# * qst.QSTHardware.HReadAmp(Nchan, mvarAverage)
                            Ch2ActRes = MeasureQSTRes(255, Nchan, Channel) 'measure resistance

                            If Math.Abs(Ch2ActRes - MeasI) > Math.Abs(MeasI - pBias) Then
                                Ch2ActRes = MeasI
                                AmpSnapshot = BeforeV
                            End If

                            If Psav And Channel = Application.Channels.RD Then
                                Ch2MeasI = Ch2ActBias / (Ch2ActRes + IBiasSav(Nchan)) ' use the system bias shunt
                            Else
                                Ch2MeasI = Ch2ActBias
                            End If
                        End If
                        qst.Barx2G3Parameters.UseQSTADC = QSTADCInternal
                    End If
                End If

                ' Keeps ActRes usable as a divisor in the uV conversion below and in
                ' CalcTransferuV's conversion back to ohms.
                If ActRes = 0 Then ActRes = 0.000001

                ' The bias is reported times 1000 and rounded to 4 places, so 3.81e-5 gives
                ' 0.0381. In voltage-sense RD mode this is the computed current; otherwise it is
                ' ActBias.
                transferSTRAM.AddResult(myNV.iBias, Math.Round(1000.0# * CDbl(IIf(Psav And Channel = Application.Channels.RD, iBias, ActBias)), 4), cycle, False)
                transferSTRAM.AddResult(myNV.res, Math.Round(ActRes, 5), cycle, False)
                LBfield = Math.Min(Math.Abs(mvarSweepFrom), Math.Abs(mvarSweepTo))

                ' Both capture paths fill the current cycle's F and R columns through
                ' CopyToRsltData, or read them from FileName when one is given.
                If RunTransferInSoftwareMode Then
                    DoRunTransferSoftwareMode(transferSTRAM, cycle, 1, IBiasSav, FileName)
                Else
                    DoRunFastTransfer(transferSTRAM, cycle, 1, IBiasSav, FileName)
                End If

                ' With software field reversal, MirrorTransfer exchanges the first and second
                ' halves of rows within the column index it is given; here that index is the cycle
                ' number.
                If qst.SystemParameters.SoftwareFieldReverse Then MirrorTransfer(transferSTRAM.Data, cycle)

                ' The uV option rewrites this cycle's ohm values as voltage change from the
                ' baseline. In voltage-sense RD mode, I = ActBias / ActRes and value = 1000 x (|I|
                ' x R - |ActBias|); with ActBias 0.04, ActRes 1000 and R 1010 that is 1000 x
                ' (0.0404 - 0.04) = 0.4. Otherwise the baseline voltage is ActBias x ActRes, and
                ' with ActBias 4e-5 the result is the same 0.4.
                If mvarTCUnit = eTCUnits.showuV Then
                    ' RsltData refers to the live table, so these writes change transferSTRAM.Data
                    ' directly.
                    RsltData = transferSTRAM.Data  'get rslt buffer ref
                    If Psav And Channel = Application.Channels.RD Then
                        PresetVIbias = ActBias / ActRes
                        For RowCount = 0 To RsltData.Rows.Count - 1
                            RsltData.Rows(RowCount)(2 * cycle - 1) = 1000 * (Math.Abs(PresetVIbias) * CSng(RsltData.Rows(RowCount)(2 * cycle - 1)) - Math.Abs(ActBias))
                            RsltData.Rows(RowCount)(2 * cycle) = 1000 * (Math.Abs(PresetVIbias) * CSng(RsltData.Rows(RowCount)(2 * cycle)) - Math.Abs(ActBias))
                        Next
                    Else
                        BeforeI = ActBias * ActRes
                        For RowCount = 0 To RsltData.Rows.Count - 1
                            RsltData.Rows(RowCount)(2 * cycle - 1) = CSng(1000.0# * (Math.Abs(ActBias) * CSng(RsltData.Rows(RowCount)(2 * cycle - 1)) - Math.Abs(BeforeI)))
                            RsltData.Rows(RowCount)(2 * cycle) = CSng(1000.0# * (Math.Abs(ActBias) * CSng(RsltData.Rows(RowCount)(2 * cycle)) - Math.Abs(BeforeI)))
                        Next
                    End If
                    RsltData = Nothing
                    ' CalcTransferuV gets ActBias and ActRes so it can turn its crossing values
                    ' back into ohms with the inverse of the formulas above.
                    CalcTransferuV(transferSTRAM, ActBias, ActRes, cycle)
                Else
                    CalcTransferOhm(transferSTRAM, ActBias, ActRes, cycle)
                End If

                ' For cycle n, X = 2(n - 1), so the two events name columns 2n-1 and 2n, the Fn/Rn
                ' pair; cycle 2 announces columns 3 and 4.
                If CurvePerCycle Then
                    Dim X As Integer = 2 * (cycle - 1)
                    RaiseNewDataAvailable(Me.colResults.Count, X + 1, -1, X)
                    RaiseNewDataAvailable(Me.colResults.Count, X + 1 + 1, -1, X + 1)
                End If

                ' Progress as a fraction; cycle 3 of 4 reports 0.75.
                QSTProgress(Me) = cycle / mvarCycles
            Next
            ' Stress and preconditioning settings are attached once the loop ends, under their
            ' IDs.
            transferSTRAM.AddStressParameters(PreConditioning, PreConditioning.ID)
            transferSTRAM.AddStressParameters(Stress, Stress.ID)

            If AbortTest Then Exit Sub

            ' Restores the field source saved before the loop. The static option puts back axis
            ' control and static field and leaves the field at SweepFrom with angle 0. The angle
            ' option restores both saved angles. Without a splitter, field channel 0 returns to
            ' its saved value.
            If Not qst.QSTHardware.DualChanMode Then
                'restore state of bias source
                If Not QPSSplit Is Nothing Then
                    If PreconFieldOption = FieldOpt.stat Then
                        QPSSplit.AxisControl(1) = AxisSav
                        QPSSplit.StaticField(1) = ASav
                        QPSSplit.SetFieldandAngle(mvarSweepFrom, 0, 0)
                    Else
                        QPSSplit.SetFieldAngle(ChSav(0), ChSav(1))
                    End If
                Else
                    qst.QSTHardware.SetField(0, FieldSav)
                End If
            End If

            ' Averages each row's cycles into columns 1 and 2. Example with 3 cycles and F1 = 10,
            ' F2 = 12, F3 = 14: columns 3 and 5 are added to column 1, giving 36, which is divided
            ' by 3 to give 12; the R values use columns 2, 4 and 6. Per-cycle metrics are not
            ' recomputed.
            If Not CurvePerCycle Then 'aver results

                For Each transverr As DataRow In transferSTRAM.Data.Rows
                    ColIdx = 3
                    For RowCount = 2 To Cycles
                        transverr(1) = CSng(transverr(1)) + CSng(transverr(ColIdx)) 'offset
                        transverr(2) = CSng(transverr(2)) + CSng(transverr(ColIdx + 1)) 'offset
                        ColIdx = ColIdx + 2
                    Next
                    transverr(1) = CSng(transverr(1)) / Cycles 'offset
                    transverr(2) = CSng(transverr(2)) / Cycles 'offset
                Next
                ' Everything beyond Field, F1 and R1 is removed, leaving one averaged pair for
                ' later readers.
                Do While transferSTRAM.Data.Columns.Count > 3
                    transferSTRAM.Data.Columns.RemoveAt(3) 'remove unnecessary column
                Loop

                RaiseNewDataAvailable(colResults.Count, 1, -1, 0)
                RaiseNewDataAvailable(colResults.Count, 2, -1, 1)
            End If
            ' Statistics, the normalization record, grading and info follow in this order; the
            ' info gets the elapsed stopwatch time divided by 1000. Listeners are then told that
            ' results and info changed. Results are logged only when not aborted and not in
            ' production mode.
            transferSTRAM.CalcStats("Result", 1)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", transferSTRAM)
            qst.GradingParameters.GradeTestNet(Me, 0)
            transferSTRAM.AddInfo(Me, mystopwatchMM.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewResultsAvailable({0})
            RaiseNewInfoAvailable()
            If Not AbortTest AndAlso Not qst.QuasiParameters.ProductionMode Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            'get back to original state
            If Not qst.QSTHardware.DualChanMode Then
                ' Puts the single-channel setup back: the final stress step, the original sense
                ' mode, the saved read biases when a bias was applied (or the auxiliary channel
                ' parameters otherwise), and finally the system default field.
                If FastTransfer Then
                    Stress.RunStress(2)
                    PreConditioning.RunStress(2)
                    FastTransfer = False
                End If
                If Channel = Application.Channels.RD Then
                    If PrevVI <> Pulsers(Pchan).CurrentSenseMode Then
                        GVBiasMode(PrevVI)
                    End If
                    If mvarVmtj <> 0 Then
                        qst.QSTHardware.SetBias(Pchan, nBias(Pchan))
                        If qst.QuasiParameters.CaptureBothChannels Then qst.QSTHardware.SetBias(Nchan, nBias(Nchan))
                    End If
                Else
                    RestoreChannelParams(INTERNALStressParameters)
                End If
                qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, qst.SystemParameters.DefaultField)
            End If
            ' Restores the dual-channel mode saved at the start.
            qst.QSTHardware.DualChanMode = DualModeSaved
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' Runs on every exit from the Try, including early returns and exceptions.
            qst.QSTHardware.SkipAutoLoGainCal = AutoLOGainSavedState
            qst.Barx2G3Parameters.UseQSTADC = QSTADCInternal
            qst.QSTHardware.SkipFieldinAdjustoffset = False
            qst.QSTHardware.SensorsEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Standard entry point; captures from hardware, never from a file.
    ''' </summary>
    Public Overrides Sub RunTest()
        RunTestCustom("")
    End Sub

    ''' <summary>
    ''' True selects the voltage-sense bias mode, shown as mV and stored as BiasMode 0; False is uA,
    ''' stored as 1.
    ''' </summary>
    Public Overridable Property VBiasMode As Boolean = True

    ''' <summary>
    ''' Nullable bias value backed by mvarVmtj. RunTestCustom uses it unchanged in voltage mode and
    ''' divided by 1000 otherwise; NullableToDB and NullableFromDB carry it to and from the
    ''' database.
    ''' </summary>
    Public Property VBias As Single?
        Get
            Return mvarVmtj
        End Get
        Set(value As Single?)
            mvarVmtj = value
        End Set
    End Property
    ''' <summary>
    ''' Static field applied through the splitter when PreconFieldOption is stat; without a splitter
    ''' a run accepts only 0.
    ''' </summary>
    Public Property StaticField As Single
        Get
            Return mvarStaticField
        End Get
        Set(value As Single)
            mvarStaticField = value
        End Set
    End Property

    ''' <summary>
    ''' Values other than stat or angle are ignored silently. RestoreParameters writes the backing
    ''' field directly and so does not go through this check.
    ''' </summary>
    Public Property PreconFieldOption As FieldOpt
        Get
            Return mvarPreconFieldOption
        End Get
        Set(value As FieldOpt)
            If (value <> FieldOpt.stat) AndAlso (value <> FieldOpt.angle) Then Exit Property

            mvarPreconFieldOption = value
        End Set
    End Property


    ''' <summary>
    ''' Chooses whether curves are shown in ohms or as voltage change, and invalid values are
    ''' ignored. Result names are relabelled by UpdateResultUnits, which only RestoreParameters
    ''' calls.
    ''' </summary>
    Public Property TCUnits As eTCUnits
        Get
            Return mvarTCUnit
        End Get
        Set(value As eTCUnits)
            If value <> eTCUnits.showr AndAlso value <> eTCUnits.showuV Then Exit Property
            mvarTCUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Turning symmetry on sets SweepTo to -SweepFrom (From -300 gives To 300) without SweepTo's
    ''' validation or rounding, then rebuilds the waveform. The waveform is still generated as
    ''' non-symmetrical, since every call in this class passes False.
    ''' </summary>
    Public Property Symmetrical As Boolean
        Get
            Return mvarSymmetrical
        End Get
        Set(value As Boolean)
            mvarSymmetrical = value
            If mvarSymmetrical Then mvarSweepTo = mvarSweepFrom * -1
            GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
        End Set
    End Property

    ''' <summary>
    ''' After the min/max field check, the value is truncated to a whole number of increments,
    ''' working in thousandths. 305.5 with increment 2 gives 305500 \ 2000 = 152, so 304. -305.5
    ''' gives -152, so -304, because \ truncates toward zero. The waveform is then regenerated.
    ''' </summary>
    Public Property SweepTo As Single
        Get
            Return mvarSweepTo
        End Get
        Set(value As Single)
            If ValidateItem(value, TestID & ": Sweep To", New Single() {qst.QSTHardware.MinField, qst.QSTHardware.MaxField}) Then
                mvarSweepTo = (CLng(1000 * value) \ CLng(1000 * mvarSweepInc)) * mvarSweepInc
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower limit is one DAC step in field units, FieldGain x FieldDacRes. With the
    ''' FASTTRANSFER feature bit the upper limit is 5 Oe when FieldGain is below 1000 and 50 Oe
    ''' otherwise. Without it the limit is the current span, for example 600 for -300 to 300.
    ''' SweepFrom and SweepTo are not re-rounded to the new increment.
    ''' </summary>
    Public Property SweepInc As Single
        Get
            Return mvarSweepInc
        End Get
        Set(value As Single)
            Dim minInc As Single = qst.QSTHardware.FieldGain * qst.QSTHardware.FieldDacRes
            Dim maxInc As Single
            If (qst.QSTHardware.GetFeature() And SYSFEATURES.FASTTRANSFER) <> 0 Then
                If qst.QSTHardware.FieldGain < 1000 Then
                    maxInc = 5
                Else
                    maxInc = 50
                End If
            Else
                maxInc = Math.Abs(mvarSweepTo - mvarSweepFrom)
            End If
            If ValidateItem(value, TestID & ": Sweep Inc", New Single() {minInc, maxInc}) Then
                mvarSweepInc = value
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same check and truncation as SweepTo but in hundredths: -305.5 with increment 2 gives -30550
    ''' \ 200 = -152, so -304. In symmetric mode SweepTo then becomes the negated result.
    ''' </summary>
    Public Property SweepFrom As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(value As Single)
            If ValidateItem(value, TestID & ": Sweep From", New Single() {qst.QSTHardware.MinField, qst.QSTHardware.MaxField}) Then
                mvarSweepFrom = (CLng(100 * value) \ CLng(100 * mvarSweepInc)) * mvarSweepInc
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
                If mvarSymmetrical Then mvarSweepTo = mvarSweepFrom * -1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 1 to 1000; the value also sets how many F/R column pairs a run creates.
    ''' </summary>
    Public Overrides Property Cycles As Integer
        Get
            Return mvarCycles
        End Get
        Set(value As Integer)
            If ValidateItem(value, TestID & ": Cycles", New Integer() {1, 1000}) Then
                mvarCycles = CShort(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 1 to 100 readings averaged per point; the value is passed to every amplitude read
    ''' and capture.
    ''' </summary>
    Public Property Average As Short
        Get
            Return mvarAverage
        End Get
        Set(value As Short)
            Dim avg As Integer = value
            If ValidateItem(avg, TestID & ": Averages", New Integer() {1, 100}) Then
                mvarAverage = CShort(avg)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing fields, defaulting to 10 averages, 1 cycle and a -300 to 300 Oe sweep in 1 Oe steps;
    ''' RestoreParameters overwrites them without range checks.
    ''' </summary>
    Private mvarAverage As Short = 10
    Private mvarCycles As Short = 1
    Private mvarSweepFrom As Single = -300.0#
    Private mvarSweepInc As Single = 1.0#
    Private mvarSweepTo As Single = 300.0#
    Private mvarSymmetrical As Boolean = True
    Private mvarTCUnit As eTCUnits = eTCUnits.showr

    Private mvarStaticField As Single = 0
    Private mvarPreconFieldOption As FieldOpt
    ''' <summary>
    ''' Default bias value of 40, read according to the bias mode.
    ''' </summary>
    Private mvarVmtj As Single? = 40


    ''' <summary>
    ''' Capture buffer indexed (channel, point, cycle - 1). ReDimPDBuffer2 sizes it, and either the
    ''' hardware capture or the software loop fills it point by point.
    ''' </summary>
    Private pdBufferSub(,,) As Single  'cycle version
    ''' <summary>
    ''' Holds the generated field voltages after GenerateTriangleWave and the measured amplitudes
    ''' after each capture; CopyToRsltData and the DC-offset choice read it as measurement data.
    ''' </summary>
    Dim VoltBuf() As Double
    ''' <summary>
    ''' Renames the unit-dependent result labels in myNV to uV or Ohm; it must run before
    ''' RegisterResults so the registered names match the chosen unit.
    ''' </summary>
    Private Sub UpdateResultUnits()
        With myNV
            Select Case mvarTCUnit
                Case eTCUnits.showuV
                    .min = "Min (uV)"
                    .max = "Max (uV)"
                    .pkpk = "Pk-Pk Amp (uV)"
                    .hyst = "Hysteresis (uV*Oe)"
                    .bjfwd = "Barkh. Jump Fwd (uV)"
                    .bjrev = "Barkh. Jump Rev (uV)"
                    .slope = "Slope (uV/Oe)"
                Case eTCUnits.showr
                    .min = "Min (Ohm)"
                    .max = "Max (Ohm)"
                    .pkpk = "Pk-Pk Amp (Ohm)"
                    .hyst = "Hysteresis (Ohm*Oe)"
                    .bjfwd = "Barkh. Jump Fwd (Ohm)"
                    .bjrev = "Barkh. Jump Rev (Ohm)"
                    .slope = "Slope (Ohm/Oe)"
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Loads curves from a comma- or tab-separated text file, where each line is the field followed
    ''' by F and R for cycles 1 to cycle, parsed with Val. The column loop adds pairs only when the
    ''' table is narrower than needed. The table built by RunTestCustom already has 2 x Cycles + 1
    ''' columns (5 for two cycles), so For 5 To 4 adds nothing.
    ''' </summary>
    Private Sub TransferFromFile(ByRef rslt As ResultNet, ByRef TotCnt As Integer, ByRef cycle As Short, ByRef FileName As String)
        Dim ColCnt As Integer
        Dim sep As String
        Dim FileHandle As Integer
        Dim TxtLine As String
        Dim ReadIdx, ColIdx As Integer
        Dim CycleIdx As Short
        Try
            ColCnt = rslt.Data.Columns.Count
            For ColIdx = ColCnt To 2 * cycle Step 2
                rslt.Data.Columns.Add("F" & ColIdx \ 2)
                rslt.Data.Columns.Add("R" & ColIdx \ 2)
            Next
            FileHandle = FreeFile()
            FileOpen(FileHandle, FileName, OpenMode.Input)
            ReadIdx = 0
            Do While Not EOF(FileHandle)             ' Loop
                TxtLine = LineInput(FileHandle)
                ' The separator is chosen for each line: a comma anywhere means comma-separated,
                ' otherwise tab.
                If InStr(TxtLine, ",") <> 0 Then
                    sep = ","
                Else
                    sep = vbTab
                End If
                ' Each cycle reads the file again: rows are added only on the first pass, and the
                ' line's pair n goes to Fn, Rn (columns 2n-1, 2n).
                If ReadIdx >= rslt.Data.Rows.Count Then rslt.Data.Rows.Add()
                rslt.Data.Rows(ReadIdx).Item(0) = Val(ParseNext(TxtLine, sep))
                For CycleIdx = 1 To cycle
                    rslt.Data.Rows(ReadIdx).Item(2 * CycleIdx - 1) = Val(ParseNext(TxtLine, sep))
                    rslt.Data.Rows(ReadIdx).Item(2 * CycleIdx) = Val(ParseNext(TxtLine, sep))
                Next
                ReadIdx += 1
            Loop
        Catch ex As Exception
            ExceptionHandler("TransferFromFile", ex, ERRModID)
        End Try
        ' Sits outside the Try, so the file is also closed after a parse error.
        FileClose(FileHandle)
    End Sub

    ''' <summary>
    ''' Hardware capture of one cycle. It derives the bias voltage and per-channel bias current,
    ''' captures the sweep with the MR channel switched off, extracts this cycle's signal into
    ''' VoltBuf, picks a DC offset and hands everything to CopyToRsltData.
    ''' </summary>
    Private Sub DoRunFastTransfer(ByRef rslt As ResultNet, ByRef cycle As Short, ByRef SetupNum As Short,
                                  ByVal PulserRout() As Single, Optional ByRef FileName As String = "")
        Dim vBias As Single = 0 'set default arguement
        Dim DBOffsetBefore As Single
        Dim ibf() = New Single() {0.0#, 0.0#}
        Dim rConst As Single
        Dim accessChan As Byte
        Dim totcnt As Integer
        Dim capField() As Double
        Dim QSTHardwarebase As QST2001Plus
        Try
            ' totcnt is FieldBuf's upper bound, which equals the number of sweep points because
            ' FieldBuf carries one extra trailing entry for the default field.
            totcnt = UBound(FieldBuf)
            If FileName <> "" Then
                TransferFromFile(rslt, totcnt, cycle, FileName)
                Exit Sub
            End If

            'get the mr channel
            accessChan = CByte(qst.QSTHardware.MRChannel)  'index into pulser array

            ' vBias is the bias voltage (ActBias * ActRes in the else branch) and ibf(accessChan)
            ' the bias current, as CopyToRsltData takes them.
            If Pulsers(accessChan).CurrentSenseMode And Channel = Application.Channels.RD Then
                ' In voltage-sense RD mode the current per channel = ActBias / (ActRes + series
                ' resistance), for example 0.04 / (1000 + 50). Otherwise ActBias is the current
                ' and the bias voltage is ActBias x ActRes, for example 4e-5 x 1000 = 0.04.
                ibf(0) = ActBias / (ActRes + PulserRout(0))
                ibf(1) = ActBias / (ActRes + PulserRout(1))
                vBias = ActBias
            Else
                'conversion from voltage to current
                vBias = ActBias * ActRes
                ibf = New Single() {ActBias, ActBias}
            End If

            QSTHardwarebase = qst.QSTHardware
            QSTHardwarebase.ADCSaturatedFlag = True 'disable saturation check
            If Not QSTHardwarebase.DualChanMode Then
                QSTHardwarebase.MRChannel = Application.Channels.Off 'first get the lockin data
                ' Both arrays are cut to one element before the capture call receives them.
                ReDim capField(0)
                ReDim VoltBuf(0)
                QSTHardwarebase.CaptureWaveform(capField, VoltBuf, mvarAverage, cycle, pdBufferSub, False)
                QSTHardwarebase.MRChannel = Math.Abs(accessChan) 'restore the original
            End If
            ' ExtractWaveform is given VoltBuf and this cycle's index into pdBufferSub; afterwards
            ' VoltBuf is read as the measured signal.
            QSTHardwarebase.ExtractWaveform(VoltBuf, mvarAverage, cycle, pdBufferSub)
            rConst = IIf(Pulsers(accessChan).CurrentSenseMode And Channel = Application.Channels.RD, Pulsers(accessChan).RRef, 1)

            ' On cycle 1, or whenever the saturation flag reads True after capture, the DC offset
            ' is chosen again as whichever end of the curve lies nearer the baseline AmpSnapshot.
            ' Example: snapshot 500, first point 498 and last point 520 pick 498. Index totcnt - 1
            ' is the last reverse point, at the same field as the first. The choice is kept per
            ' channel in DCIBefore for later cycles.
            If cycle = 1 Or QSTHardwarebase.ADCSaturatedFlag Then
                If Math.Abs(AmpSnapshot - VoltBuf(0)) < Math.Abs(AmpSnapshot - VoltBuf(totcnt - 1)) Then
                    DCIBefore(accessChan Mod 2) = VoltBuf(0)
                Else
                    DCIBefore(accessChan Mod 2) = VoltBuf(totcnt - 1)
                End If
            End If
            QSTHardwarebase = Nothing
            DBOffsetBefore = DCIBefore(accessChan Mod 2)
            ' Only the active channel's current is passed, together with the series resistances of
            ' both channels.
            CopyToRsltData(rslt, totcnt, accessChan, ibf(accessChan), vBias, cycle, DBOffsetBefore, PulserRout)

        Catch ex As Exception
            ExceptionHandler("DoRunFastTransfer", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Absolute field per sweep point, forward then reverse, plus one trailing default-field entry.
    ''' For -300 to 300 in 1 Oe steps each half has 601 points, so UBound is 1202: points 0-600 are
    ''' forward, 601-1201 reverse, and 1202 is the default.
    ''' </summary>
    Private FieldBuf() As Double

    ''' <summary>
    ''' Slower alternative to DoRunFastTransfer. It steps the field point by point, waits
    ''' TransferDelayTimems, reads both channels with averaging and stores the readings in
    ''' pdBufferSub scaled by 1e6, then continues like the fast path.
    ''' </summary>
    Private Sub DoRunTransferSoftwareMode(ByRef rslt As ResultNet, ByRef cycle As Short, ByRef SetupNum As Short,
                                          ByVal PulserRout() As Single, Optional ByRef FileName As String = "")
        Dim vBias As Single
        Dim ibf() As Single = {0, 0}
        Dim rConst As Single
        Dim accessChan As Byte
        Dim DBOffsetBefore As Single
        Dim pbuffDM1, pbuffDM2 As Double
        Dim totcnt As Integer
        Dim iCnt As Integer
        Dim StopWatch As New CStopWatchMM
        Try

            totcnt = UBound(FieldBuf)
            If FileName <> "" Then
                TransferFromFile(rslt, totcnt, cycle, FileName)
                Exit Sub
            End If

            'get the mr channel
            accessChan = CByte(qst.QSTHardware.MRChannel)

            If Pulsers(accessChan).CurrentSenseMode Then
                ibf(accessChan) = ActBias / (ActRes + PulserRout(accessChan))
                ibf(1 - accessChan) = ActBias / (ActRes + PulserRout(1 - accessChan))
                vBias = ActBias
            Else
                'conversion from voltage to current
                vBias = ActBias * ActRes
                ibf = New Single() {ActBias, ActBias}
            End If
            rConst = IIf(Pulsers(accessChan).CurrentSenseMode And Channel = Application.Channels.RD, Pulsers(accessChan).RRef, 1)


            With qst.QSTHardware
                .ADCSaturatedFlag = True 'disable saturation check
                If Not .DualChanMode Then
                    .MRChannel = Application.Channels.Off 'first get the lockin data
                    ' The loop includes index totcnt, the trailing default-field entry, so the
                    ' field ends at the default. An abort during a wait leaves the field at the
                    ' current point.
                    For iCnt = 0 To totcnt
                        StopWatch.Reset()
                        qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, CSng(FieldBuf(iCnt)))
                        Do
                            System.Windows.Forms.Application.DoEvents()
                            If AbortTest Then Exit Sub
                        Loop Until StopWatch.ElapsedTime > TransferDelayTimems
                        qst.QSTHardware.HReadAmpDual(mvarAverage, pbuffDM1, pbuffDM2, True)
                        pdBufferSub(0, iCnt, cycle - 1) = pbuffDM1 * 1000000.0
                        pdBufferSub(1, iCnt, cycle - 1) = pbuffDM2 * 1000000.0
                    Next
                    .MRChannel = Math.Abs(accessChan) 'restore the original column
                End If
                ' VoltBuf is filled from the MR channel's slice for this cycle. In dual-channel
                ' mode the stepping above is skipped and whatever pdBufferSub holds is used.
                For iCnt = 0 To totcnt
                    VoltBuf(iCnt) = pdBufferSub(.MRChannel, iCnt, cycle - 1)
                Next

                If cycle = 1 Or .ADCSaturatedFlag Then
                    If Math.Abs(AmpSnapshot - VoltBuf(0)) < Math.Abs(AmpSnapshot - VoltBuf(totcnt - 1)) Then
                        DCIBefore(accessChan Mod 2) = VoltBuf(0)
                    Else
                        DCIBefore(accessChan Mod 2) = VoltBuf(totcnt - 1)
                    End If
                End If
            End With
            DBOffsetBefore = DCIBefore(accessChan Mod 2)
            CopyToRsltData(rslt, totcnt, accessChan, ibf(accessChan), vBias, cycle, DBOffsetBefore, PulserRout)

        Catch ex As Exception
            ExceptionHandler("DoRunFastTransfer", ex, ERRModID)
        End Try
    End Sub


    ''' <summary>
    ''' Turns one cycle's signal into resistance rows. The first half of VoltBuf (forward sweep)
    ''' fills rows top-down in the F column, with the field in column 0. The second half (reverse
    ''' sweep) fills the R column bottom-up, so each row pairs forward and reverse values at the
    ''' same field. With totcnt 1202, points 0 and 1201 both land in row 0, and point 601 in row
    ''' 600.
    ''' </summary>
    Private Sub CopyToRsltData(ByRef rslt As ResultNet, totcnt As Integer, ByVal mrChannel As Byte, ByVal iBias As Single, ByVal vBias As Single,
                          ByVal cycle As Integer, ByVal dcOffset As Single, ByVal rconst() As Single)
        Dim ColIdx As Integer
        Dim IndexOut As Integer = 0
        Dim offset2 As Single = 0.0#
        Dim CycleIn As Double
        Dim RowCount As Integer
        Dim VImInversion As Single
        Dim RConstant As Single
        Try
            ColIdx = 2 * cycle - 1 'first column
            With rslt.Data
                ' Adds rows until there are totcnt \ 2. Rows.Add with one value puts that number
                ' in column 0, which the field overwrites below.
                For RowCount = .Rows.Count To totcnt \ 2 - 1  'make sure the output table is big enough
                    .Rows.Add(RowCount)
                Next
                ' In voltage-sense RD mode, the signal minus offset is divided by RRef to give a
                ' current change, and R = |vBias| / (change / 1000 + |iBias|) minus the series
                ' resistance. With no change, 0.04 / 4e-5 - 50 gives 950.
                If Pulsers(mrChannel).CurrentSenseMode And Channel = Application.Channels.RD Then
                    VImInversion = Pulsers(mrChannel).RRef
                    RConstant = rconst(mrChannel)
                    For RowCount = 0 To totcnt \ 2 - 1  'positive part only
                        CycleIn = CSng(VoltBuf(RowCount) - dcOffset) / VImInversion
                        .Rows(IndexOut)(0) = Math.Round(FieldBuf(RowCount), 1)
                        .Rows(IndexOut)(ColIdx) = CSng(Math.Abs(vBias) / (CycleIn / 1000 + Math.Abs(iBias)) - RConstant - offset2)
                        IndexOut += 1
                    Next

                    ColIdx += 1
                    For RowCount = totcnt \ 2 To totcnt - 1  'neg part only
                        IndexOut -= 1
                        CycleIn = CSng(VoltBuf(RowCount) - dcOffset) / VImInversion
                        .Rows(IndexOut)(ColIdx) = CSng(Math.Abs(vBias) / (CycleIn / 1000 + Math.Abs(iBias)) - RConstant - offset2)
                    Next

                Else
                    'convert to Ohms
                    For RowCount = 0 To totcnt \ 2 - 1  'positive part only
                        ' Current-bias path: R = (|vBias| + change / 1000) / |iBias|. For example
                        ' vBias 0.04, change 0.4 and iBias 4e-5 give 0.0404 / 4e-5 = 1010, the
                        ' inverse of the uV conversion in RunTestCustom.
                        CycleIn = CSng(VoltBuf(RowCount) - dcOffset)
                        .Rows(IndexOut)(0) = Math.Round(FieldBuf(RowCount), 1)
                        .Rows(IndexOut)(ColIdx) = CSng((Math.Abs(vBias) + (CycleIn / 1000)) / Math.Abs(iBias))
                        IndexOut += 1
                    Next

                    ColIdx += 1
                    For RowCount = totcnt \ 2 To totcnt - 1  'neg part only
                        IndexOut -= 1
                        CycleIn = CSng(VoltBuf(RowCount) - dcOffset)
                        'convert to Ohms
                        .Rows(IndexOut)(ColIdx) = CSng((Math.Abs(vBias) + (CycleIn / 1000)) / Math.Abs(iBias))
                    Next
                End If
            End With
        Catch ex As Exception
            ExceptionHandler("CopytoRsltData", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Computes loop metrics for one cycle from its F and R columns. The forward column read
    ''' top-down and the reverse column read bottom-up are joined into Field and Yaxis in sweep
    ''' order, and Fluxaxis holds the point-to-point steps. The two halves are then aligned by field
    ''' to get hysteresis area, switching fields, jumps, asymmetry and slope.
    ''' </summary>
    Private Sub CalcTransferOhm(ByRef rslt As ResultNet, ByRef Bias As Single, ByRef res As Single,
                            ByRef cycle As Short)
        Dim Maxy As Double
        Dim Miny As Double
        Dim TMR As Double
        Dim Asymmetry As Double
        Dim i As Integer
        Dim Maxdy As Double
        Dim Hoffset As Double
        Dim HystTC As Double
        Dim HystField As Double
        Dim HystSpan As Double
        Dim Hysteresis As Double
        Dim slope As Double
        Dim ed As Double

        Dim AbsHystTC() As Double

        Dim BarkbIdxFwd As Integer
        Dim BarkbDField As Double
        Dim BarkbIdxRev As Integer
        Dim BarkbDFieldRev As Double
        Dim Hcpfreq As Double

        Dim MinR As Single
        Dim MaxR As Single
        Dim Rl As Single
        Dim Rh As Single
        Dim HcpFieldl As Single
        Dim HcpFieldr As Single
        Dim TempV As Double
        Dim Field() As Double
        Dim Yaxis() As Double
        Dim Fluxaxis() As Double
        Dim Yaxisleft() As Double
        Dim Ybuf() As Double
        Dim ColCount As Integer
        Dim xLeft() As Double
        Dim xLeftR() As Double
        Dim YLeftR() As Double
        Dim xFit() As Double
        Dim FieldBufL() As Double
        Dim j As Integer
        Dim ZeroHcpFreq As Double

        Try
            If AbortTest Then Exit Sub

            ReDim Field(2 * rslt.Data.Rows.Count - 1)
            ReDim Yaxis(UBound(Field))
            ReDim Fluxaxis(UBound(Field))
            'Load up the array
            With rslt.Data.Rows
                ' ColCount starts at this cycle's F column (2n-1); the R column is the next one.
                ColCount = cycle * 2 - 1
                i = 1

                Field(0) = Val(.Item(0)(0)) 'field
                Yaxis(0) = Val(.Item(0)(ColCount))
                ' TMR here tracks the widest forward-reverse gap over all rows, and MaxR/MinR are
                ' that row's two values. For example F 1000 and R 1100 give a gap of 100 and a
                ' reported TMR of 0.1.
                TMR = Math.Abs(Yaxis(0) - Val(.Item(0)(ColCount + 1)))
                MaxR = Math.Max(CSng(.Item(0)(ColCount)), CSng(.Item(0)(ColCount + 1)))
                MinR = Math.Min(CSng(.Item(0)(ColCount)), CSng(.Item(0)(ColCount + 1)))
                For j = 1 To .Count - 1
                    Field(i) = CDbl(.Item(j)(0)) 'field
                    Yaxis(i) = CDbl(.Item(j)(ColCount))
                    Fluxaxis(i) = Yaxis(i) - Yaxis(i - 1)
                    TempV = Math.Abs(CDbl(.Item(j)(ColCount)) - CDbl(.Item(j)(ColCount + 1)))
                    If TempV > TMR Then
                        TMR = TempV
                        MaxR = Math.Max(CSng(.Item(j)(ColCount)), CSng(.Item(j)(ColCount + 1)))
                        MinR = Math.Min(CSng(.Item(j)(ColCount)), CSng(.Item(j)(ColCount + 1)))
                    End If
                    i = i + 1
                Next
                ColCount = ColCount + 1
                ' The reverse column is read from the last row upward, so Yaxis continues in the
                ' order the field was swept back; the first Fluxaxis step of this half is the jump
                ' between the two halves.
                For j = .Count - 1 To 0 Step -1
                    Field(i) = CDbl(.Item(j)(0)) 'field
                    Yaxis(i) = CDbl(.Item(j)(ColCount))
                    Fluxaxis(i) = Yaxis(i) - Yaxis(i - 1)
                    i = i + 1
                Next
            End With
            ' xLeft and Yaxisleft are the forward half; xLeftR and YLeftR are the reverse half
            ' flipped, so index k of both halves refers to the same field.
            xLeft = Subset1D(Field, 0, (UBound(Yaxis) + 1) \ 2)
            xLeftR = Reverse1D(Subset1D(Field, (UBound(Field) + 1) \ 2, (UBound(Field) + 1) \ 2))
            Yaxisleft = Subset1D(Yaxis, 0, (UBound(Yaxis) + 1) \ 2)
            YLeftR = Reverse1D(Subset1D(Yaxis, (UBound(Field) + 1) \ 2, (UBound(Yaxis) + 1) \ 2))

            MaxMin1D(Yaxis, Maxy, 0, Miny, 0, 0, -1)

            ' Amp2 is |forward - reverse| at each field; its sum times SweepInc is the loop area
            ' HystTC, so gaps 0, 10, 10, 0 at 1 Oe steps give 20.
            Dim Amp2() As Double = SubArray(Yaxisleft, YLeftR)
            Amp2 = AbsArray(Amp2)

            'calculate hysteresis area
            Ybuf = AddArray(Yaxisleft, YLeftR)
            ' The forward-plus-reverse sum, passed through LinEvArray with 0.5 and -Miny, gives
            ' the curve whose summed magnitude times SweepInc is HystField; the slope regression
            ' fits this same curve against the forward fields.
            Ybuf = LinEvArray(Ybuf, 0.5, -Miny)
            HystTC = SumArray(Amp2) * mvarSweepInc
            HystField = SumArray(AbsArray(Ybuf)) * mvarSweepInc

            ' Forward Barkhausen jump: the largest absolute step in the first half, and the field
            ' where it occurs. For 601 rows UBound(Field) is 1201, so Subset1D gets start 0 and
            ' length CShort(1201 / 2 + 0.5) = 601.
            AbsHystTC = AbsArray(Subset1D(Fluxaxis, 0, CShort(UBound(Field) / 2 + 0.5)))

            MaxMin1D(AbsHystTC, Maxdy, BarkbIdxFwd, 0, 0, 0, -1)
            BarkbDField = Maxdy
            Hcpfreq = Field(BarkbIdxFwd)


            ' Reverse jump: for 601 rows the subset starts at 602 with length 599, and the found
            ' index is shifted by 602 to look up its field.
            AbsHystTC = AbsArray(Subset1D(Fluxaxis, CShort(UBound(Field) / 2 + 0.5) + 1, UBound(Field) - CShort(UBound(Field) / 2 + 0.5) - 1))
            MaxMin1D(AbsHystTC, Maxdy, BarkbIdxRev, 0, 0, 0, -1)
            BarkbDFieldRev = Maxdy
            ZeroHcpFreq = Field(BarkbIdxRev + CShort(UBound(Field) / 2 + 0.5) + 1)

            ' Asymmetry = (|Max| - |Min|) / (|Max| + |Min|) x 100, so 1100 and 1000 give 4.76.
            ' Maxy is nudged away from 0 so an all-zero curve does not divide by zero.
            ed = Maxy - Miny
            If Maxy = 0 Then Maxy = 0.0000000001
            Asymmetry = (Math.Abs(Maxy) - Math.Abs(Miny)) / (Math.Abs(Maxy) + Math.Abs(Miny)) * 100.0#
            ReDim FieldBufL(UBound(Ybuf))
            ReDim xFit(UBound(Ybuf))
            For i = 0 To UBound(FieldBufL)
                FieldBufL(i) = Ybuf(i) 'low field part
                xFit(i) = xLeft(i)
            Next
            ' Linear fit of the combined curve against the forward fields. Its sign chooses which
            ' scan below finds the rising crossing and which the falling one, and its value is
            ' reported as Slope.
            RegressionLin(xFit, FieldBufL, UBound(FieldBufL), 0, slope, 0)
            HystSpan = Maxy - Miny
            If HystField <> 0 Then Hysteresis = HystTC / HystField * 100
            ' Hoffset is the midpoint between minimum and maximum. For a rising loop, the forward
            ' scan finds the first point above it (HcpFieldl, with the next point as Rh). The scan
            ' from the last forward point through the reverse half finds the first point below it
            ' (HcpFieldr, with the next point as Rl). A falling loop swaps the comparisons. With
            ' no crossing, the For loop leaves i one past its end.
            Hoffset = (Miny + Maxy) / 2.0#
            If slope >= 0 Then
                For i = 0 To (UBound(Yaxis) + 1) \ 2 - 1
                    If Yaxis(i) > Hoffset Then Exit For
                Next
                HcpFieldl = Field(i)
                If i < (UBound(Yaxis) + 1) / 2 - 1 Then i = i + 1
                Rh = Yaxis(i)
                For i = (UBound(Yaxis) + 1) \ 2 - 1 To UBound(Yaxis) - 1
                    If Yaxis(i) < Hoffset Then Exit For
                Next
                HcpFieldr = Field(i)
                If i < UBound(Yaxis) - 1 Then i = i + 1
                Rl = Yaxis(i)
            Else
                For i = 0 To (UBound(Yaxis) + 1) \ 2 - 1
                    If Yaxis(i) < Hoffset Then Exit For
                Next
                HcpFieldr = Field(i)
                If i < (UBound(Yaxis) + 1) \ 2 - 1 Then i = i + 1
                Rl = Yaxis(i)
                For i = (UBound(Yaxis) + 1) \ 2 - 1 To UBound(Yaxis) - 1
                    If Yaxis(i) > Hoffset Then Exit For
                Next
                HcpFieldl = Field(i)
                If i < UBound(Yaxis) - 1 Then i = i + 1
                Rh = Yaxis(i)
            End If
            'for compatibility with previous versions.  One of the columns needs to be called C2
            rslt.AddResult(myNV.Rl, Math.Round(Rl, 3), cycle, False)
            rslt.AddResult(myNV.Rh, Math.Round(Rh, 3), cycle, False)
            ' Hl takes HcpFieldr and Hh takes HcpFieldl; Hoffs is their mean and Hc half their
            ' difference, so 50 and -30 give 10 and 40.
            rslt.AddResult(myNV.hl, Math.Round(HcpFieldr, 1), cycle, False)
            rslt.AddResult(myNV.hh, Math.Round(HcpFieldl, 1), cycle, False)
            rslt.AddResult(myNV.hoffs, Math.Round((HcpFieldl + HcpFieldr) / 2, 1), cycle, False)
            rslt.AddResult(myNV.hc, Math.Round((HcpFieldl - HcpFieldr) / 2, 1), cycle, False)
            ' TMR is (MaxR - MinR) / MinR from the widest-gap row, reported as 0 when Rl is 0.
            If Rl = 0 Then
                rslt.AddResult(myNV.tmr, 0, cycle, False)
            Else
                rslt.AddResult(myNV.tmr, Math.Round((MaxR - MinR) / MinR, 3), cycle, False)
            End If

            rslt.AddResult(myNV.min, Math.Round(Miny, 2), cycle, False) 'minimum
            rslt.AddResult(myNV.max, Math.Round(Maxy, 2), cycle, False) 'maxmum
            rslt.AddResult(myNV.pkpk, Math.Round(ed, 2), cycle, False) 'peak to peak
            rslt.AddResult(myNV.pkpkasym, Math.Round(Asymmetry, 2), cycle, False) 'peak to peak asymmetry
            rslt.AddResult(myNV.hyst, Math.Round(HystTC, 2), cycle, False) 'area
            rslt.AddResult(myNV.hystperc, Math.Round(Hysteresis, 2), cycle, False) 'area percentage
            rslt.AddResult(myNV.bjfwd, Math.Round(BarkbDField, 2), cycle, False) 'Barkhausen jump forward
            rslt.AddResult(myNV.bjfwdat, Math.Round(Hcpfreq, 2), cycle, False) 'Barkhausen jump at
            rslt.AddResult(myNV.bjrev, Math.Round(BarkbDFieldRev, 2), cycle, False) 'Barkhausen jump forward
            rslt.AddResult(myNV.bjrevat, Math.Round(ZeroHcpFreq, 2), cycle, False) 'Barkhausen jump at
            rslt.AddResult(myNV.slope, Math.Round(slope, 4), cycle, False) 'slope
        Catch ex As Exception
            ExceptionHandler("CalcTransferNew", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same loop analysis as CalcTransferOhm on the voltage-change columns, then converts
    ''' the two crossing values back to ohms with the class fields ActBias and ActRes. Min, max,
    ''' jumps, area and slope stay in the curve's uV units.
    ''' </summary>
    Private Sub CalcTransferuV(ByRef rslt As ResultNet, ByRef Bias As Single, ByRef res As Single,
                                ByRef cycle As Short)
        'this method uses ohmic results round calculated slope but pots voltage in graph
        Dim Maxy As Double
        Dim Miny As Double
        Dim Asymmetry As Double
        Dim ColSep As Short

        Dim i As Integer
        Dim Maxdy As Double
        Dim Hoffset As Single
        Dim HystTC As Double
        Dim HystField As Double
        Dim HystSpan As Double
        Dim Hysteresis As Double
        Dim slope As Double
        Dim ed As Double
        Dim AbsHystTC() As Double

        Dim BarkbIdxFwd As Integer
        Dim BarkbDField As Double
        Dim BarkbIdxRev As Integer
        Dim BarkbDFieldRev As Double
        Dim Hcpfreq As Double

        Dim Rl As Single
        Dim Rh As Single
        Dim HcpFieldl As Single
        Dim HcpFieldr As Single
        Dim Field() As Double
        Dim Yaxis() As Double
        Dim Fluxaxis() As Double
        Dim Yaxisleft() As Double
        Dim Ybuf() As Double
        Dim ColCount As Integer
        Dim xLeft() As Double
        Dim xLeftR() As Double
        Dim YLeftR() As Double
        Dim xFit() As Double
        Dim FieldBufL() As Double
        Dim j As Integer
        Dim ZeroHcpFreq As Double
        Dim pat As Single
        Dim Pres As Single
        Dim nchan As Short
        Dim lowR As Single, hiR As Single
        Try

            If AbortTest Then Exit Sub

            ReDim Field(2 * rslt.Data.Rows.Count - 1)
            ReDim Yaxis(UBound(Field))
            ReDim Fluxaxis(UBound(Field))
            'Load up the array
            With rslt.Data.Rows
                ColCount = cycle * 2 - 1
                i = 1

                Field(0) = Val(.Item(0)(0)) 'field
                Yaxis(0) = Val(.Item(0)(ColCount))

                For j = 1 To .Count - 1
                    Field(i) = CDbl(.Item(j)(0)) 'field
                    Yaxis(i) = CDbl(.Item(j)(ColCount))
                    Fluxaxis(i) = Yaxis(i) - Yaxis(i - 1)
                    i = i + 1
                Next
                ColCount = ColCount + 1
                For j = .Count - 1 To 0 Step -1
                    Field(i) = CDbl(.Item(j)(0)) 'field
                    Yaxis(i) = CDbl(.Item(j)(ColCount))
                    Fluxaxis(i) = Yaxis(i) - Yaxis(i - 1)
                    i = i + 1
                Next
            End With

            ' calculate the tmr at resistance change
            nchan = qst.QSTHardware.MRChannel
            xLeft = Subset1D(Field, 0, (UBound(Yaxis) + 1) \ 2)
            xLeftR = Reverse1D(Subset1D(Field, (UBound(Field) + 1) \ 2, (UBound(Field) + 1) \ 2))
            Yaxisleft = Subset1D(Yaxis, 0, (UBound(Yaxis) + 1) \ 2)
            YLeftR = Reverse1D(Subset1D(Yaxis, (UBound(Field) + 1) \ 2, (UBound(Yaxis) + 1) \ 2))

            MaxMin1D(Yaxis, Maxy, 0, Miny, 0, 0, -1)

            Dim Amp2() As Double = SubArray(Yaxisleft, YLeftR)
            Amp2 = AbsArray(Amp2)

            'calculate hysteresis area
            Ybuf = AddArray(Yaxisleft, YLeftR)
            Ybuf = LinEvArray(Ybuf, 0.5, -Miny)
            HystTC = SumArray(Amp2) * mvarSweepInc 'loop operating area ohm-oersted

            If IsDBNull(HystTC) Then HystTC = 0
            HystField = SumArray(AbsArray(Ybuf)) * mvarSweepInc 'loop operating area ohm-oersted

            AbsHystTC = AbsArray(Subset1D(Fluxaxis, 0, CShort(UBound(Field) / 2 + 0.5)))
            MaxMin1D(AbsHystTC, Maxdy, BarkbIdxFwd, 0, 0, 0, -1)
            BarkbDField = Maxdy
            Hcpfreq = Field(BarkbIdxFwd)

            AbsHystTC = AbsArray(Subset1D(Fluxaxis, CShort(UBound(Field) / 2 + 0.5) + 1, UBound(Field) - CShort(UBound(Field) / 2 + 0.5) - 1))
            MaxMin1D(AbsHystTC, Maxdy, BarkbIdxRev, 0, 0, 0, -1)
            BarkbDFieldRev = Maxdy
            ZeroHcpFreq = Field(BarkbIdxRev + CShort(UBound(Field) / 2 + 0.5) + 1)

            ed = Maxy - Miny
            If Maxy = 0 Then Maxy = 0.0000000001
            Asymmetry = (Math.Abs(Maxy) - Math.Abs(Miny)) / (Math.Abs(Maxy) + Math.Abs(Miny)) * 100.0#

            ReDim FieldBufL(UBound(Ybuf))
            ReDim xFit(UBound(Ybuf))
            For i = 0 To UBound(FieldBufL)
                FieldBufL(i) = Ybuf(i) 'low field part
                xFit(i) = xLeft(i)
            Next

            RegressionLin(xFit, FieldBufL, UBound(FieldBufL), 0, slope, 0)
            HystSpan = Maxy - Miny
            If HystField <> 0 Then Hysteresis = HystTC / HystField * 100
            Hoffset = (Miny + Maxy) / 2.0#
            ' Crossing scan as in CalcTransferOhm, except that the value after the rising crossing
            ' goes to Rl and the value after the falling crossing to Rh.
            If slope >= 0 Then
                For i = 0 To (UBound(Yaxis) + 1) \ 2 - 1
                    If Yaxis(i) > Hoffset Then Exit For
                Next
                HcpFieldl = Field(i)
                If i < (UBound(Yaxis) + 1) / 2 - 1 Then i = i + 1
                Rl = Yaxis(i)
                For i = (UBound(Yaxis) + 1) \ 2 - 1 To UBound(Yaxis) - 1
                    If Yaxis(i) < Hoffset Then Exit For
                Next
                HcpFieldr = Field(i)
                If i < UBound(Yaxis) - 1 Then i = i + 1
                Rh = Yaxis(i)
            Else
                For i = 0 To (UBound(Yaxis) + 1) \ 2 - 1
                    If Yaxis(i) < Hoffset Then Exit For
                Next
                HcpFieldr = Field(i)
                If i < (UBound(Yaxis) + 1) / 2 - 1 Then i = i + 1
                Rh = Yaxis(i)
                For i = (UBound(Yaxis) + 1) \ 2 - 1 To UBound(Yaxis) - 1
                    If Yaxis(i) > Hoffset Then Exit For
                Next
                HcpFieldl = Field(i)
                If i < UBound(Yaxis) - 1 Then i = i + 1
                Rl = Yaxis(i)
            End If

            ' ColSep 0 means voltage-sense RD. The conversion back to ohms inverts the uV
            ' formulas: current = ActBias / ActRes and R = (V / 1000 + ActBias) / current, so 0.4
            ' with 0.04 and 1000 gives 1010. Otherwise R = (V / 1000 + ActBias x ActRes) /
            ' ActBias.
            ColSep = IIf(Pulsers(nchan).CurrentSenseMode And Channel = Application.Channels.RD, 0, 1)
            If ColSep = 0 Then
                'correct for divider
                pat = ActBias / ActRes
                'convert to ohms
                lowR = (Rl / 1000 + ActBias) / pat
                hiR = (Rh / 1000 + ActBias) / pat
            Else
                Pres = ActBias * ActRes
                lowR = (Rl / 1000 + Pres) / ActBias
                hiR = (Rh / 1000 + Pres) / ActBias
            End If

            'for compatibility with previous versions.  One of the columns needs to be called C2
            rslt.AddResult(myNV.Rl, Math.Round(hiR, 3), cycle, False)
            ' hiR, converted from Rh, is reported as Rl, and lowR, from Rl, as Rh. TMR below is
            ' (lowR - hiR) / hiR, or 0 when hiR is 0.
            rslt.AddResult(myNV.Rh, Math.Round(lowR, 3), cycle, False)

            rslt.AddResult(myNV.hl, Math.Round(HcpFieldr, 1), cycle, False)
            rslt.AddResult(myNV.hh, Math.Round(HcpFieldl, 1), cycle, False)
            rslt.AddResult(myNV.hoffs, Math.Round((HcpFieldl + HcpFieldr) / 2, 1), cycle, False)
            rslt.AddResult(myNV.hc, Math.Round((HcpFieldl - HcpFieldr) / 2, 1), cycle, False)
            If hiR = 0 Then
                rslt.AddResult(myNV.tmr, 0, cycle, False)
            Else
                rslt.AddResult(myNV.tmr, Math.Round((lowR - hiR) / hiR, 3), cycle, False)
            End If

            rslt.AddResult(myNV.min, Math.Round(Miny, 2), cycle, False) 'minimum
            rslt.AddResult(myNV.max, Math.Round(Maxy, 2), cycle, False) 'maxmum
            rslt.AddResult(myNV.pkpk, Math.Round(ed, 2), cycle, False) 'peak to peak
            rslt.AddResult(myNV.pkpkasym, Math.Round(Asymmetry, 2), cycle, False) 'peak to peak asymmetry
            rslt.AddResult(myNV.hyst, Math.Round(HystTC, 2), cycle, False) 'area
            rslt.AddResult(myNV.hystperc, Math.Round(Hysteresis, 2), cycle, False) 'area percentage
            rslt.AddResult(myNV.bjfwd, Math.Round(BarkbDField, 2), cycle, False) 'Barkhausen jump forward
            rslt.AddResult(myNV.bjfwdat, Math.Round(Hcpfreq, 2), cycle, False) 'Barkhausen jump at
            rslt.AddResult(myNV.bjrev, Math.Round(BarkbDFieldRev, 2), cycle, False) 'Barkhausen jump forward
            rslt.AddResult(myNV.bjrevat, Math.Round(ZeroHcpFreq, 2), cycle, False) 'Barkhausen jump at
            ' Slope is rounded to 2 places here, against 4 in the ohm version.
            rslt.AddResult(myNV.slope, Math.Round(slope, 2), cycle, False) 'slope

        Catch ex As Exception

            ExceptionHandler("CalcTransferNew", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Values 0 and 1 are stored as ShowOption and index the TCUnitStr names.
    ''' </summary>
    Public Enum eTCUnits As Byte
        showuV
        showr
    End Enum


    ''' <summary>
    ''' Stored as PreconFieldOption; values 0 and 1 index the PreconString names.
    ''' </summary>
    Public Enum FieldOpt As Byte
        stat
        angle
    End Enum

    ''' <summary>
    ''' Result-name holder whose strings key every AddResult; UpdateResultUnits rewrites the
    ''' unit-dependent names and RegisterResults registers them.
    ''' </summary>
    Private myNV As New NV
    ''' <summary>
    ''' Plain set of result labels; the unit-dependent ones start as ohm labels.
    ''' </summary>
    Public Class NV
        Public iBias As String = "I Bias (uA)"
        Public res As String = "Resistance (Ohm)"
        Public Rl As String = "Rl (Ohm)"
        Public Rh As String = "Rh (Ohm)"
        Public hl As String = "Hl (Oe)"
        Public hh As String = "Hh (Oe)"
        Public hoffs As String = "Hoffs (Oe)"
        Public hc As String = "Hc (Oe)"
        Public tmr As String = "TMR"
        Public pkpkasym As String = "Pk-Pk Asym (%)"
        Public hystperc As String = "Hysteresis (%)"
        Public bjfwdat As String = "Barkh. Jump Fwd At (Oe)"
        Public bjrevat As String = "Barkh. Jump Rev At (Oe)"
        Public min As String = "Min (Ohm)"
        Public max As String = "Max (Ohm)"
        Public pkpk As String = "Pk-Pk Amp (Ohm)"
        Public hyst As String = "Hysteresis (Ohm*Oe)"
        Public bjfwd As String = "Barkh. Jump Fwd (Ohm)"
        Public bjrev As String = "Barkh. Jump Rev (Ohm)"
        Public slope As String = "Slope (Ohm/Oe)"
    End Class

    ''' <summary>
    ''' Last parameters given to GenerateTriangleWave. Start, stop and step also serve as scratch
    ''' inside its segment loop and are set to the requested values at its end; only sweepPolarity
    ''' is passed on, to the hardware.
    ''' </summary>
    Private sweepPolarity As Short
    Private sweepStop As Single
    Private sweepStart As Single
    Private sweepStep As Single
    Private sweepSym As Boolean

    ''' <summary>
    ''' set up test waveform in the FIFO for fast field control
    ''' </summary>
    Public Sub GenerateTriangleWave(SweepFrom As Single, SweepTo As Single, SweepInc As Single,
                     SweepSymmetrical As Boolean, SweepFieldPolarity As Short, ByRef VoltBuf As Double())
        ' Each field is quantized to the field DAC: steps = (field - FieldOffset) / FieldGain /
        ' FieldDacRes, rounded to an integer, then converted back. With gain 100, resolution 0.001
        ' and offset 0, 12.34 gives 0.1234 / 0.001 = 123.4, rounded to 123, so 12.3. The quantized
        ' values go to FieldBuf (with the offset), VoltBuf (without it) and the FIFO waveform.
        Dim iFieldCalFixed As Single
        Dim stepCalFixed As Integer
        Dim tmpValFixed As Single
        Dim FieldOffset As Single
        Dim FieldGain As Double
        Dim FieldDACRes As Double
        Dim fieldWaveFormm As Double()
        Dim nPoints As Integer
        Dim segIdx As Integer
        Dim waveIdx As Integer
        Dim fieldIdx As Integer
        Try
            With qst.QSTHardware
                FieldOffset = .FieldOffset
                FieldGain = .FieldGain
                FieldDACRes = .FieldDacRes
                fieldWaveFormm = Nothing

                ' The symmetrical layout has four segments. The first runs from -|From| to one
                ' step below 0 and goes into the waveform only, so the arrays get |From| / Inc
                ' extra slots, and FieldBuf records segments 1 to 3.
                If SweepSymmetrical Then
                    nPoints = CInt(Math.Abs(SweepFrom * 2 / SweepInc) + 1) * 2
                    ReDim fieldWaveFormm(nPoints + Math.Abs(SweepFrom / SweepInc))
                    ReDim VoltBuf(CInt(Math.Abs(SweepFrom * 2 / SweepInc) + 1) * 2 + Math.Abs(SweepFrom / SweepInc))
                Else
                    ' Non-symmetrical size: points per half = |To - From| / Inc + 1, doubled. -300
                    ' to 300 in steps of 1 gives 601 x 2 = 1202, and the arrays get 1203 slots.
                    nPoints = CInt(Math.Abs((SweepTo - SweepFrom) / SweepInc) + 1) * 2
                    ReDim fieldWaveFormm(nPoints)
                    ReDim VoltBuf(nPoints)
                End If
                ReDim FieldBuf(nPoints)
                segIdx = 0
                waveIdx = 0
                fieldIdx = 0
                Do While (segIdx < 4 And SweepSymmetrical) Or (segIdx < 2 And Not SweepSymmetrical) '2 or 4 segment
                    If SweepSymmetrical Then
                        Select Case segIdx
                            Case 0
                                sweepStart = -Math.Abs(SweepFrom)
                                sweepStop = -SweepInc
                                sweepStep = SweepInc
                            Case 1
                                sweepStart = 0.0#
                                sweepStop = Math.Abs(SweepFrom)
                                sweepStep = SweepInc
                            Case 2
                                sweepStart = Math.Abs(SweepFrom)
                                sweepStop = -Math.Abs(SweepFrom)
                                sweepStep = -SweepInc
                            Case 3
                                sweepStart = -Math.Abs(SweepFrom)
                                sweepStop = -SweepInc
                                sweepStep = SweepInc
                        End Select
                    Else
                        Select Case segIdx
                            Case 0
                                sweepStart = SweepFrom
                                sweepStop = SweepTo
                                sweepStep = SweepInc
                            Case 1
                                sweepStart = SweepTo
                                sweepStop = SweepFrom
                                sweepStep = -SweepInc
                        End Select
                    End If
                    ' Loop bounds are integers in thousandths, so repeated Single steps do not
                    ' drift: -300 to 300 in steps of 1 runs from -300000 to 300000 in steps of
                    ' 1000, both ends included.
                    Dim LBVar As Integer = sweepStart * 1000
                    Dim UBVar As Integer = sweepStop * 1000
                    Dim StepVar As Integer = sweepStep * 1000
                    For fieldCtr As Integer = LBVar To UBVar Step StepVar
                        iFieldCalFixed = fieldCtr / 1000.0F
                        tmpValFixed = (iFieldCalFixed - FieldOffset) / FieldGain
                        stepCalFixed = tmpValFixed / FieldDACRes
                        tmpValFixed = (stepCalFixed * FieldDACRes)
                        'absolute fields
                        If segIdx > 0 Or Not SweepSymmetrical Then
                            FieldBuf(fieldIdx) = tmpValFixed * FieldGain + FieldOffset
                            fieldIdx = fieldIdx + 1
                        End If
                        fieldWaveFormm(waveIdx) = tmpValFixed * FieldGain + FieldOffset
                        VoltBuf(waveIdx) = tmpValFixed * FieldGain  'offset not applied to voltage
                        waveIdx = waveIdx + 1
                    Next
                    segIdx = segIdx + 1
                Loop
                'add default to end of output curve (avoid intererence with magnet field)
                tmpValFixed = qst.SystemParameters.DefaultField / FieldGain
                ' The default field is quantized the same way but without the offset, and is
                ' written only to FieldBuf's final entry, not to the waveform.
                stepCalFixed = tmpValFixed / FieldDACRes
                tmpValFixed = (stepCalFixed * FieldDACRes)
                FieldBuf(fieldIdx) = tmpValFixed * FieldGain   'offset not applied to default field

                sweepStart = SweepFrom
                sweepStop = SweepTo
                sweepStep = SweepInc
                sweepSym = SweepSymmetrical
                sweepPolarity = SweepFieldPolarity
                ' The polarity goes to the hardware before the waveform is written to the FIFO.
                .FieldPolarity = sweepPolarity
                .WriteFIFO(fieldWaveFormm)
            End With
        Catch ex As Exception
            ExceptionHandler("GenerateTriangleWave", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Chart increments for this test; SetDBase, RestoreParameters and StoreParameters persist
    ''' these options under this test's ID and setup.
    ''' </summary>
    Public TestChartOptions As ChartOptions = New ChartOptions With {
           .GoodXIncrement = 100.0#,
           .GoodYIncrement = 1000.0#
       }

    Private Const ERRModID As String = "clsTransfer: "

    ''' <summary>
    ''' DC baseline per channel (index channel mod 2), chosen by the capture on cycle 1 and reused
    ''' on later cycles.
    ''' </summary>
    Private DCIBefore() As Single = New Single() {0, 0} 'will be filled in with DC offset current before
    ''' <summary>
    ''' Baseline resistance of the active channel from cycle 1, shared with the capture and
    ''' calculation methods. The Ch2 fields hold the opposite channel's values and are copied in for
    ''' dual-channel runs.
    ''' </summary>
    Private ActRes As Single
    Private ActBias As Single ' Acturaly measured constant current bias
    ''' <summary>
    ''' Amplitude snapshot from the cycle-1 baseline, scaled by 1e6; it decides which curve end
    ''' becomes the DC offset.
    ''' </summary>
    Private AmpSnapshot As Single
    Private Ch2ActRes As Single
    Private Ch2ActBias As Single
    Private Ch2MeasI As Single

    ''' <summary>
    ''' Connection set by SetDBase; while it is Nothing, RestoreParameters and StoreParameters
    ''' return at once.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection
    ''' <summary>
    ''' Holds one row of this test's settings per Setup and TestID.
    ''' </summary>
    Private Const MainTableName As String = "STT_HTransfer"

    ''' <summary>
    ''' Connects to the database, then gives Stress, PreConditioning and the chart options this
    ''' test's ID and setup so their records line up with the main row.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)

        GenericSetDBase(DBptr, NewDBase)
        If Not Stress Is Nothing Then
            Stress.OwnerTestID = TestID
            Stress.OwnerSetupNumber = Setup
            Stress.SetDBase(NewDBase, Nothing)
        End If
        If Not PreConditioning Is Nothing Then
            PreConditioning.OwnerTestID = TestID
            PreConditioning.OwnerSetupNumber = Setup
            PreConditioning.SetDBase(NewDBase, Nothing)
        End If
        TestChartOptions.TestID = TestID
        TestChartOptions.SetupNum = Setup
        TestChartOptions.SetDBase(NewDBase)
    End Sub

    ''' <summary>
    ''' Within one column, swaps row j with row half + j, starting from j = 0. With 4 rows the order
    ''' becomes rows 2, 3, 0, 1. With an odd count, row half takes part in two swaps.
    ''' </summary>
    Private Sub MirrorTransfer(ByRef RsltData As DataTable, ByVal DataColumnIDX As Short)
        Dim tmp As Object
        Dim i As Integer, j As Integer
        j = 0
        For i = RsltData.Rows.Count \ 2 To RsltData.Rows.Count - 1
            tmp = RsltData.Rows(j)(DataColumnIDX)
            RsltData.Rows(j)(DataColumnIDX) = RsltData.Rows(i)(DataColumnIDX)
            RsltData.Rows(i)(DataColumnIDX) = tmp
            j = j + 1
        Next
    End Sub

    ''' <summary>
    ''' Loads the settings for the current setup. A missing row is created with only Setup and
    ''' TestID and then read back, so its other columns come from database defaults. Values go
    ''' straight into the backing fields without validation. The waveform, unit labels, result
    ''' names, chart options, preconditioning and stress are then refreshed in that order.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub

        Dim mycommand As OleDb.OleDbCommand
        Dim CBcommand As OleDb.OleDbCommand
        Dim myreader As OleDb.OleDbDataReader
        Try
            DBptr.Open()
            'Get the average and cycles
            mycommand = New OleDb.OleDbCommand("SELECT * FROM " & MainTableName &
                                               " WHERE Setup=? AND TestID=?", DBptr)
            mycommand.Parameters.AddWithValue("@Setup", Setup)
            mycommand.Parameters.AddWithValue("@TestID", If(TestID, ""))
            myreader = mycommand.ExecuteReader()
            If Not myreader.Read() Then
                myreader.Close()
                CBcommand = New OleDb.OleDbCommand("INSERT INTO " & MainTableName & " (Setup,TestID) VALUES (?,?)", DBptr)
                CBcommand.Parameters.AddWithValue("@Setup", Setup)
                CBcommand.Parameters.AddWithValue("@TestID", If(TestID, ""))
                CBcommand.ExecuteNonQuery()
                myreader = mycommand.ExecuteReader()
                myreader.Read()
            End If
            mvarCycles = CShort(myreader("Cycles"))
            mvarAverage = CShort(myreader("Averages"))
            mvarSweepFrom = CSng(myreader("FromField"))
            mvarSweepTo = CSng(myreader("ToField"))
            mvarSweepInc = CSng(myreader("IncField"))
            mvarSymmetrical = CBool(myreader("Symmetrical"))
            CurvePerCycle = CType(myreader("CurvePerCycle"), Boolean)
            FieldAngle = CSng(myreader("FieldAngle"))
            mvarStaticField = CSng(myreader("StaticField"))
            mvarPreconFieldOption = CType(myreader("PreconFieldOption"), FieldOpt)
            mvarTCUnit = CType(myreader("ShowOption"), eTCUnits)
            NullableFromDB(myreader("VBias"), mvarVmtj)
            ' BiasMode 0 means voltage mode (VBiasMode True).
            VBiasMode = CShort(myreader("BiasMode")) = 0
            Channel = CType(myreader("Channel"), Application.Channels)
            GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)  'abs Field
            UpdateResultUnits()
            Me.colResultNames.Clear()
            RegisterResults(myNV)

            TestChartOptions.RestoreParameters(TestID, Setup)
            Me.PreConditioning.RestoreParameters(TestID, Setup)
            Me.Stress.RestoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)

        Finally
            ' The connection is closed whether or not loading succeeded.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Saves every setting through a data adapter. The select fills zero or one row, a new row is
    ''' added when none exists, and Update sends the builder's INSERT or UPDATE. Brackets quote
    ''' column names in the generated SQL. The adapter opens the closed connection itself.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub

        Dim mycommand As OleDb.OleDbCommand
        Dim CBDataAdapter As OleDb.OleDbDataAdapter
        Try
            mycommand = New OleDb.OleDbCommand("SELECT * FROM " & MainTableName &
                                               " WHERE Setup=? AND TestID=?", DBptr)
            mycommand.Parameters.AddWithValue("@Setup", Setup)
            mycommand.Parameters.AddWithValue("@TestID", If(TestID, ""))
            CBDataAdapter = New OleDb.OleDbDataAdapter(mycommand)
            Dim builder As OleDb.OleDbCommandBuilder
            builder = New OleDb.OleDbCommandBuilder(CBDataAdapter)
            builder.QuotePrefix = "["
            builder.QuoteSuffix = "]"
            CBDataAdapter.UpdateCommand = builder.GetUpdateCommand
            CBDataAdapter.InsertCommand = builder.GetInsertCommand
            Dim dbrecords As New DataTable
            If CBDataAdapter.Fill(dbrecords) = 0 Then dbrecords.Rows.Add()
            Dim currentRow As DataRow = dbrecords.Rows(0)
            currentRow("Setup") = Setup
            currentRow("TestID") = TestID
            currentRow("Cycles") = mvarCycles
            currentRow("Averages") = mvarAverage
            currentRow("FromField") = mvarSweepFrom
            currentRow("ToField") = mvarSweepTo
            currentRow("IncField") = mvarSweepInc
            currentRow("Symmetrical") = mvarSymmetrical
            currentRow("CurvePerCycle") = CurvePerCycle
            currentRow("FieldAngle") = FieldAngle
            currentRow("StaticField") = mvarStaticField
            currentRow("ShowOption") = mvarTCUnit
            currentRow("PreconFieldOption") = mvarPreconFieldOption
            currentRow("VBias") = NullableToDB(mvarVmtj)
            currentRow("BiasMode") = IIf(VBiasMode = True, 0, 1)
            currentRow("Channel") = Channel
            CBDataAdapter.Update(dbrecords)
            PreConditioning.StoreParametersNew(TestID, Setup)
            Stress.StoreParametersNew(TestID, Setup)
            TestChartOptions.StoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try

    End Sub

    Public Overrides Function CheckRecords(NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, MainTableName)
    End Function

    ''' <summary>
    ''' Deletes this test's main row along with the stress and preconditioning records.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MainTableName)
        If Not Stress Is Nothing Then
            Stress.DeleteStressFromDB()
        End If
        If Not PreConditioning Is Nothing Then
            PreConditioning.DeleteStressFromDB()
        End If
    End Sub

    ''' <summary>
    ''' Drops all stored results and notifies listeners; refreshing the plot is optional.
    ''' </summary>
    Public Overloads Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

End Class
