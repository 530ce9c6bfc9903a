' Runs a field-driven resistance test in two ways and keeps its setup in one database row per
' Setup and TestID. RunTest steps through a grid of pulse amplitudes (outer loop) and fields
' (inner loop); at each point it sets the field, fires one pulse and records one resistance
' reading per row. RunTestCustom drives a triangle field waveform built by GenerateTriangleWave
' and captures the response each cycle through DoRunFastTransfer and CopyToRsltData. It then
' reduces each cycle's forward and return curves to loop metrics in CalcTransferOhm or
' CalcTransferuV. SetDBase must run first, because RestoreParameters, StoreParameters and
' RemoveRecord act on the connection it sets. The sweep setters regenerate FieldBuf and VoltBuf,
' which the capture routines read.
Imports Quasi97

Public Class clsRVHScan
    Inherits clsQSTTestNET


    ''' <summary>
    ''' Connection handed in by SetDBase through GenericSetDBase. RestoreParameters and
    ''' StoreParameters return at once while it is Nothing. Both close it in Finally whenever its
    ''' State is non-zero, that is, not Closed.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection
    Private Const ERRModID As String = "clsRVHScan: "
    ''' <summary>
    ''' Table holding one parameter row per Setup and TestID pair. The INSERT in RestoreParameters
    ''' spells the same table name out literally, so a rename has to change both places.
    ''' </summary>
    Private Const MainTableName As String = "STT_RVHScan"


    ''' <summary>
    ''' Stress items run around the measurement. Both RunTestCustom and RunTest call RunStress2 on
    ''' it. Its settings are stored, restored and deleted together with this test's row under the
    ''' same TestID and Setup.
    ''' </summary>
    Public Stress As New clsStress With {.ID = "Stress"}
    ''' <summary>
    ''' Second stress set, used only by RunTestCustom, where its mode 1 call comes before Stress's.
    ''' Its parameters follow this test's row the same way as Stress.
    ''' </summary>
    Public PreConditioning As New clsStress With {.ID = "Preconditioning"}
    ''' <summary>
    ''' Chart settings that are saved, restored and pointed at the database alongside the test's own
    ''' parameters, keyed by TestID and Setup.
    ''' </summary>
    Public TestChartOptions As New ChartOptions With {.GoodXIncrement = 100, .GoodYIncrement = 1000}

    ''' <summary>
    ''' Field value per captured sample, rebuilt by every GenerateTriangleWave call. Its upper bound
    ''' is the sample count TotCnt used by the transfer routines, and CopyToRsltData reads its first
    ''' half for the field column.
    ''' </summary>
    Private FieldBuf() As Double
    ''' <summary>
    ''' Per-channel amplitude baseline, indexed by channel Mod 2. It is set on cycle 1, or whenever
    ''' ADCSaturatedFlag is still set after a capture, and is subtracted from every sample in
    ''' CopyToRsltData. Otherwise later cycles reuse the cycle-1 value.
    ''' </summary>
    Private DCIBefore(1) As Single
    ''' <summary>
    ''' Resistance and bias measured once, on cycle 1 of RunTestCustom, then shared by
    ''' DoRunFastTransfer, DoRunTransferSoftwareMode and CalcTransferuV for every cycle. In
    ''' DualChanMode they are copied from the Ch2 fields instead.
    ''' </summary>
    Private ActRes As Single
    Private ActBias As Single
    ''' <summary>
    ''' Amplitude read next to the resistance reading RunTestCustom keeps. The capture routines
    ''' compare it with both ends of VoltBuf to pick which end becomes the baseline.
    ''' </summary>
    Private AmpSnapshot As Single
    ''' <summary>
    ''' Values for the other channel, filled only when CaptureBothChannels is set. Cycle 1 copies
    ''' them into ActBias, ActRes and MeasI when DualChanMode is on.
    ''' </summary>
    Private Ch2ActRes As Single
    Private Ch2ActBias As Single
    Private Ch2MeasI As Single
    ''' <summary>
    ''' Returned by the TestID property, so every instance shares one identifier in database rows,
    ''' normalization and grading calls.
    ''' </summary>
    Public Shared SharedTestID As String = "RVHScan"


    ''' <summary>
    ''' Averaging count passed to every amplitude and resistance read; the Average setter keeps it
    ''' in the range 1 to 100.
    ''' </summary>
    Private mvarAverages As Short = 10
    ''' <summary>
    ''' Number of sweep cycles in RunTestCustom. The Cycles setter keeps it in the range 1 to 1000,
    ''' and one F and R column pair is created per cycle.
    ''' </summary>
    Private mvarCycles As Short = 1          'local copy
    ''' <summary>
    ''' Sweep limits and step in field units. The setters round From and To down to multiples of the
    ''' step and regenerate the waveform, and RunTestCustom aborts unless From is below To.
    ''' </summary>
    Private mvarSweepFrom As Single = -300
    Private mvarSweepInc As Single = 1
    Private mvarSweepTo As Single = 300
    ''' <summary>
    ''' When True, setting Symmetrical or SweepFrom forces SweepTo to the negated SweepFrom; for
    ''' example, -300 gives 300.
    ''' </summary>
    Private mvarSymmetrical As Boolean = True
    ''' <summary>
    ''' Selects the result unit labels in UpdateResultUnits. In RunTestCustom it also decides
    ''' whether data are rescaled and reduced by CalcTransferuV (showuV) or reduced directly by
    ''' CalcTransferOhm.
    ''' </summary>
    Private mvarTCUnit As eTCUnits = eTCUnits.showr
    Private mvarStaticField As Single = 0
    ''' <summary>
    ''' 0 applies the static field and 1 the field angle. RunTestCustom refuses a non-zero value of
    ''' the chosen one when no QPSSplit is present.
    ''' </summary>
    Private mvarPreconFieldOption As FieldOpt
    ''' <summary>
    ''' Bias level applied in RunTestCustom, used as is when BiasMode is True and scaled by 0.001
    ''' otherwise. StoreParameters and RestoreParameters do not save it.
    ''' </summary>
    Private mvarVmtj As Single? = 40
    Public Overridable Property Channel As Application.Channels = Application.Channels.RD
    ''' <summary>
    ''' Text of the form first;last;increment, parsed in RunTest. The default -100;100;10 gives 21
    ''' values from -100 to 100.
    ''' </summary>
    Dim mvarFieldSweepList As String = "-100;100;10"
    ''' <summary>
    ''' Same first;last;increment format; gives the pulse amplitudes for RunTest's outer loop.
    ''' </summary>
    Dim mvarPulseSweepList As String = "-100;100;10"
    ''' <summary>
    ''' In RunTest, ResetEachPulse calls ResetMTJ once per pulse amplitude and ResetEachField once
    ''' per field point. Inside ResetMTJ both flags are checked again.
    ''' </summary>
    Private mvarResetEachField As Boolean = False
    Private mvarResetEachPulse As Boolean = False
    ''' <summary>
    ''' When True, RunTest sets the field back to 0 after each pulse, so the resistance is read with
    ''' no field applied.
    ''' </summary>
    Private mvarFieldOffDuringRead As Boolean = False   'local copy
    ''' <summary>
    ''' DoPulse and DoPulse2 base their waits on this value divided by 1000, even when they are
    ''' called with another width such as mvarResetPulseWidth.
    ''' </summary>
    Private mvarPulseWidth As Single = 10       'us
    ''' <summary>
    ''' After each complete row of field points, RunTest waits this long with the field at 0; the
    ''' wait is compared against ElapsedTimems.
    ''' </summary>
    Private mvarMagnetCoolDownTime As Single = 10 'ms
    ''' <summary>
    ''' ResetMTJ holds the reset field on for half of this time before the pulse, and waits the
    ''' other half after switching it off.
    ''' </summary>
    Private mvarFieldOnTime As Single = 10 'ms
    Private mvarReadBias As Single = 50    'mV
    Private mvarResetPulseAmp As Single = 100 'mV
    Private mvarResetPulseWidth As Single = 10    'us
    Private mvarResetField As Single = 100      'Oe
    Private mvarResetFieldTimeOn As Single = 1 'ms

    ''' <summary>
    ''' Capture buffer indexed (channel, sample, cycle - 1). ReDimPDBuffer2 in RunTestCustom sizes
    ''' it for mvarAverages and mvarCycles before any capture.
    ''' </summary>
    Private pdBufferSub(,,) As Single
    ''' <summary>
    ''' Holds field DAC values after GenerateTriangleWave. The capture routines then reuse it for
    ''' one cycle's measured amplitude, sample by sample in the same order as FieldBuf.
    ''' </summary>
    Private VoltBuf() As Double

    Private Const INTTRANSFERCURVE As Integer = 1
    Private Const SIMULATETEMPCONT As Integer = 2
    Private Const SIMULATEESDCONT As Integer = 4
    Private Const DISABLEDRIFTCOMP As Integer = 8

    ''' <summary>
    ''' Result names. UpdateResultUnits rewrites the unit-dependent ones before RestoreParameters
    ''' registers them with RegisterResults2, and every AddResult2 call uses these strings as keys.
    ''' </summary>
    Private myNV As New NV

    ''' <summary>
    ''' Stored as BiasMode 0 when True and 1 when False. When Channel is 0, RunTestCustom switches
    ''' the pulser sense mode to match it.
    ''' </summary>
    Public Overridable Property VBiasMode As Boolean = True
    ''' <summary>
    ''' Angle applied through QPSSplit when PreconFieldOption is angle.
    ''' </summary>
    Public Property FieldAngle As Single
    ''' <summary>
    ''' Settling wait after each field step in DoRunTransferSoftwareMode, compared with the
    ''' stopwatch's ElapsedTime.
    ''' </summary>
    Public Property TransferDelayTimems As Single
    ''' <summary>
    ''' True keeps every cycle's F and R columns and plots each one as it is measured. False
    ''' averages all cycles into columns 1 and 2 after the loop and drops the rest.
    ''' </summary>
    Public Property CurvePerCycle As Boolean

    ''' <summary>
    ''' Registers the user-visible parameters. Each second argument matches a property of this
    ''' class, and each type is taken from the backing field. If an Add throws, the handler runs and
    ''' the parameters added before it remain.
    ''' </summary>
    Public Sub New()
        Try
            colParameters.Add(New clsTestParam("V Bias (mV)", "VBias", Me, mvarReadBias.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("FieldOffDuringRead", "FieldOffDuringRead", Me, mvarFieldOffDuringRead.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("MagnetCoolDownTime", "MagnetCoolDownTime", Me, mvarMagnetCoolDownTime.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Field Sweep List", "FieldSweepList", Me, mvarFieldSweepList.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pulse Sweep List", "PulseSweepList", Me, mvarPulseSweepList.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Field On Time (ms)", "FieldOnTime", Me, mvarFieldOnTime.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, mvarPulseWidth.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Field (Oe)", "ResetField", Me, mvarResetField.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Field Time (ms)", "ResetFieldTimeOn", Me, mvarResetFieldTimeOn.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset Pulse Amp (mV)", "ResetPulseAmp", Me, mvarResetPulseAmp.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Reset PulseWidth (us)", "ResetPulseWidth", Me, mvarResetPulseWidth.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Do Field Reset", "ResetEachField", Me, mvarResetEachField.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Do Pulse Reset", "ResetEachPulse", Me, mvarResetEachPulse.GetType, False, False, Nothing, Nothing))
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub

#Region "EvenMore Private"

    ''' <summary>
    ''' Only min, max, pkpk, hyst, bjfwd, bjrev and slope change with the unit; the other NV labels
    ''' stay fixed. Any other TCUnit value leaves the labels as they were. The TCUnits setter does
    ''' not call this, so the labels change on the next RestoreParameters.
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
    ''' Loads previously saved transfer data instead of measuring. Each text line becomes one row:
    ''' column 0 holds the field, followed by a forward and a return value for every cycle up to
    ''' cycle. Rows are added only past the current row count, so existing rows are overwritten in
    ''' place.
    ''' </summary>
    Private Sub TransferFromFile(ByRef rslt As ResultNet,
                            ByRef TotCnt As Integer,
                            ByRef cycle As Short,
                            ByRef FileName As String)

        Dim Idx As Integer = 0
        Try
            Dim ColCount As Integer = rslt.Data.Columns.Count
            Dim DelimStr As String

            ' Adds F/R column pairs from the current count up to 2 * cycle. When RunTestCustom has
            ' already created every cycle, ColCount is 2 * Cycles + 1, which is above 2 * cycle,
            ' so nothing is added.
            For Idx = ColCount To 2 * cycle Step 2
                rslt.Data.Columns.Add("F" & Idx \ 2)
                rslt.Data.Columns.Add("R" & Idx \ 2)
            Next

            Using sr As New IO.StreamReader(FileName)
                Idx = 0
                While Not sr.EndOfStream
                    Dim LineBuf = sr.ReadLine()
                    ' A line containing a comma is split on commas and any other line on tabs. The
                    ' choice is made per line, so files that mix both still parse.
                    If InStr(LineBuf, ",") Then
                        DelimStr = Chr(44)
                    Else
                        DelimStr = Chr(9)
                    End If
                    If Idx >= rslt.Data.Rows.Count Then rslt.Data.Rows.Add()
                    ' ParseNext is called in column order; Val turns text that is not a number
                    ' into 0 rather than throwing.
                    rslt.Data.Rows(Idx)(0) = Val(ParseNext(LineBuf, DelimStr))
                    For I As Short = 1 To cycle
                        rslt.Data.Rows(Idx)(2 * I - 1) = Val(ParseNext(LineBuf, DelimStr))
                        rslt.Data.Rows(Idx)(2 * I) = Val(ParseNext(LineBuf, DelimStr))
                    Next

                    Idx += 1
                End While
            End Using

        Catch ex As Exception
            ExceptionHandler("TransferFromFile", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' Fast path of one transfer cycle. With a file name, the data come from TransferFromFile.
    ''' Otherwise the hardware capture of the whole triangle waveform is extracted into VoltBuf, a
    ''' baseline is chosen, and CopyToRsltData turns the samples into rows. GenerateTriangleWave and
    ''' ReDimPDBuffer2 must have run first, because FieldBuf sets TotCnt and pdBufferSub holds the
    ''' capture.
    ''' </summary>
    Private Sub DoRunFastTransfer(ByRef rslt As ResultNet,
                                  ByRef cycle As Short,
                                  ByRef SetupNum As Short,
                                  PulserRout() As Single,
                               Optional ByRef FileName As String = "")

        Dim DCOffset As Single

        Dim rconst(1) As Single
        Try
            ' Example: a non-symmetric sweep from -300 to 300 in steps of 1 gives FieldBuf(1202),
            ' so TotCnt is 1202, with 601 rows per half.
            Dim TotCnt As Integer = UBound(FieldBuf)
            If FileName <> "" Then
                TransferFromFile(rslt, TotCnt, cycle, FileName)
                Exit Sub
            End If
            Dim CurChan As Byte = qst.QSTHardware.MRChannel
            Dim ctmp, mrBias As Single

            ' The comparison binds before And, so this combines CurrentSenseMode with Channel =
            ' RD; both must hold for the current-sense constants.
            If Pulsers(CurChan).CurrentSenseMode And Channel = Application.Channels.RD Then
                ' Example: ActBias 0.05, ActRes 950 and PulserRout 50 give 0.05 / 1000 = 0.00005
                ' for that channel.
                rconst(0) = ActBias / (ActRes + PulserRout(0))          'constant resistor
                rconst(1) = ActBias / (ActRes + PulserRout(1))          'constant resistor

                mrBias = ActBias            'constant resistor
            Else
                ' Example: ActBias 0.0001 and ActRes 1000 give mrBias 0.1, while rconst keeps
                ' ActBias itself for both channels.
                mrBias = ActBias * ActRes   'constant current
                rconst = {ActBias, ActBias} 'constant voltage
            End If

            With qst.QSTHardware                'system unit
                ' Set before capturing so that, if it is still True when checked after extraction,
                ' the baseline is taken again even after cycle 1.
                .ADCSaturatedFlag = True

                If Not .DualChanMode Then
                    ' MRChannel is switched to 2 for the capture and put back afterwards.
                    ' CaptureWaveform catches its own exceptions, so the restore line is still
                    ' reached.
                    .MRChannel = 2

                    ' DummyBuf only fills CaptureWaveform's field argument. That argument is read
                    ' only when the Symmetrical argument is True, and False is passed here.
                    Dim DummyBuf(0) As Double
                    ' Discards the field values GenerateTriangleWave left in VoltBuf before the
                    ' buffer is handed to ExtractWaveform.
                    ReDim VoltBuf(0)

                    'Required for TestStress generated before v2.9.1 upgrade
                    Dim Bar2G3CompOld As Boolean = qst.Barx2G3Parameters.DisableSenseRescompforCalibration
                    ' The calibration flag is forced on only in VBiasMode and is restored to its
                    ' earlier value right after the capture.
                    If VBiasMode Then
                        qst.Barx2G3Parameters.DisableSenseRescompforCalibration = True
                    End If
                    CaptureWaveform(DummyBuf, VoltBuf, mvarAverages, cycle, pdBufferSub, False)
                    qst.Barx2G3Parameters.DisableSenseRescompforCalibration = Bar2G3CompOld

                    .MRChannel = CurChan
                End If

                ' Runs in both single and dual channel mode; in dual mode the capture above is
                ' skipped and only the extraction happens.
                .ExtractWaveform(VoltBuf, mvarAverages, cycle, pdBufferSub)

                ctmp = CSng(IIf(Pulsers(CurChan).CurrentSenseMode And Channel = Application.Channels.RD,       'for Voltage, recalculate res
                                 Pulsers(CurChan).RRef, 1))

                ' The baseline is whichever end of VoltBuf is nearer AmpSnapshot. With AmpSnapshot
                ' 120, VoltBuf(0) 118 and VoltBuf(TotCnt - 1) 130, the gaps are 2 and 10, so 118
                ' is kept.
                If cycle = 1 Or .ADCSaturatedFlag Then
                    'always save the first saturated point
                    If Math.Abs(AmpSnapshot - VoltBuf(0)) < Math.Abs(AmpSnapshot - VoltBuf(TotCnt - 1)) Then
                        DCIBefore(CurChan Mod 2) = VoltBuf(0)
                    Else
                        DCIBefore(CurChan Mod 2) = VoltBuf(TotCnt - 1)
                    End If
                End If
            End With

            ' Later cycles without saturation reuse the value stored for this channel on cycle 1.
            DCOffset = DCIBefore(CurChan Mod 2)

            ' Matching CopyToRsltData's parameter order, rconst(CurChan) goes in as iBias, mrBias
            ' as vBias, and PulserRout as the per-channel resistance array.
            CopyToRsltData(rslt, TotCnt, CurChan, rconst(CurChan), mrBias, cycle, DCOffset, PulserRout)

        Catch ex As Exception
            ExceptionHandler("DoRunFastTransfer", ex, ERRModID)
        End Try


    End Sub

    ''' <summary>
    ''' Captures one cycle of the triangle waveform into pdBuffer slot cycle - 1 and scales it; in
    ''' DualChanMode it does nothing. Every path returns 0, and a failure sets AbortTest so the
    ''' caller's loop stops. With Symmetrical, the samples from ExtractStart onward are moved to the
    ''' front of the slot.
    ''' </summary>
    Function CaptureWaveform(ByRef FieldBuf() As Double,
                          ByRef VoltBuf() As Double,
                          ByVal Avg As Short,
                          ByVal cycle As Short,
                          ByRef pdBuffer(,,) As Single,
                          ByVal Symmetrical As Boolean) As Short

        Try

            If qst.QSTHardware.DualChanMode Then
                Return 0
            End If

            With qst.QSTHardware
                .TCSplitSetAvg(Avg)
                .TCSplitSelectInput(True)
                'first cycle could be wasted
                .TCSplitCaptureWaveform(pdBuffer, cycle, 1)
                ' Scaling uses the zero-based slot cycle - 1, the same slot the capture filled.
                .TCSplitScaleWaveform2(pdBuffer, cycle - 1, True)

                If Symmetrical Then

                    Dim WasteCycle As Short = cycle - 1

                    ' Wasted samples are added to Avg only to place ExtractStart; Avg is ByVal, so
                    ' the caller's count is unchanged.
                    Avg += .TCSplitWastedSamples()
                    ' Example: UBound(FieldBuf) 102 and Avg 10, with no wasted samples added, give
                    ' 100 * 0.2 * 10 - 1 = 199.
                    Dim ExtractStart As Integer = (UBound(FieldBuf) - 2) * 0.2 * Avg - 1

                    For ChanIDX As Short = 0 To 1
                        ' Bitwise And of MRChannel + 1 and ChanIDX + 1. MRChannel 0 moves only
                        ' channel 0 (1 And 1), MRChannel 1 only channel 1 (2 And 2), and MRChannel
                        ' 2 both channels (3 And 1, 3 And 2).
                        If qst.QSTHardware.MRChannel + 1 And ChanIDX + 1 Then
                            Dim J As Integer = 0
                            For I As Integer = ExtractStart To UBound(pdBuffer, 2)
                                ' Shifts samples left in place; entries past the last copied
                                ' position keep their old values.
                                pdBuffer(ChanIDX, J, WasteCycle) = pdBuffer(ChanIDX, I, WasteCycle)
                                J += 1
                            Next
                        End If
                    Next

                End If

            End With
            Return 0
        Catch ex As Exception
            ExceptionHandler("Capture Waveform", ex, ERRModID)
            qst.QuasiParameters.AbortTest = True
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Slow alternative to DoRunFastTransfer. It steps through FieldBuf point by point with
    ''' SetField and waits TransferDelayTimems while pumping events. It then reads both channels
    ''' with HReadAmpDual and stores the readings in pdBufferSub. The same baseline choice and
    ''' CopyToRsltData conversion follow. In DualChanMode the stepping is skipped and whatever
    ''' pdBufferSub already holds is used.
    ''' </summary>
    Private Sub DoRunTransferSoftwareMode(ByRef rslt As ResultNet,
                                          ByRef cycle As Short,
                                          ByRef SetupNum As Short,
                                          PulserRout() As Single,
                                       Optional ByRef FileName As String = "")

        Dim DCOffset As Single
        Dim ctmp As Single
        Dim CurChan As Byte
        Dim mrBias As Single
        Dim rconst(1) As Single
        Dim SWatch As New CStopWatchMM

        Try
            Dim TotCnt As Integer = UBound(FieldBuf)
            If FileName <> "" Then
                'File option currently not available
                TransferFromFile(rslt, TotCnt, cycle, FileName)
                Exit Sub
            End If

            CurChan = qst.QSTHardware.MRChannel

            If Pulsers(CurChan).CurrentSenseMode And Channel = Application.Channels.RD Then
                ' Gives the same per-channel values as the fast path, written relative to CurChan.
                ' For example, CurChan 1 fills rconst(1) from PulserRout(1) and rconst(0) from
                ' PulserRout(0).
                rconst(CurChan) = ActBias / (ActRes + PulserRout(CurChan))          'constant resistor
                rconst(1 - CurChan) = ActBias / (ActRes + PulserRout(1 - CurChan))          'constant resistor
                mrBias = ActBias                'constant resistor
            Else
                mrBias = ActBias * ActRes       'constant current
                rconst = {ActBias, ActBias}     'constant voltage
            End If

            ctmp = CSng(IIf((Pulsers(CurChan).CurrentSenseMode And Channel = Application.Channels.RD),       'for Voltage, recalculate res
                                 Pulsers(CurChan).RRef, 1))

            With qst.QSTHardware                'system unit
                .ADCSaturatedFlag = True

                If Not .DualChanMode Then
                    .MRChannel = 2

                    ' Runs to TotCnt inclusive, so the trailing default-field point that
                    ' GenerateTriangleWave appends is also applied and read.
                    For Idx As Integer = 0 To TotCnt
                        SWatch.Reset()

                        qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, FieldBuf(Idx))
                        Do
                            System.Windows.Forms.Application.DoEvents()
                            ' An abort leaves the Sub straight from the wait, so no data from this
                            ' cycle reach rslt.
                            If AbortTest Then
                                Exit Sub
                            End If
                        Loop While SWatch.ElapsedTime <= TransferDelayTimems
                        Dim V1, V2 As Double
                        qst.QSTHardware.HReadAmpDual(mvarAverages, V1, V2, True)
                        ' Readings are multiplied by 1e6, the same factor RunTestCustom applies to
                        ' HReadAmp for AmpSnapshot, so the baseline comparison below uses like
                        ' units.
                        pdBufferSub(0, Idx, cycle - 1) = V1 * 1000000
                        pdBufferSub(1, Idx, cycle - 1) = V2 * 1000000

                    Next
                    .MRChannel = CurChan
                End If
                ' Copies the active channel's slot into VoltBuf, which must hold TotCnt + 1
                ' entries; a non-symmetric GenerateTriangleWave sizes VoltBuf and FieldBuf alike.
                For Idx As Integer = 0 To TotCnt
                    VoltBuf(Idx) = pdBufferSub(.MRChannel, Idx, cycle - 1)
                Next
                If cycle = 1 Or .ADCSaturatedFlag Then
                    'always save the first saturated point
                    If Math.Abs(AmpSnapshot - VoltBuf(0)) < Math.Abs(AmpSnapshot - VoltBuf(TotCnt - 1)) Then
                        DCIBefore(CurChan Mod 2) = VoltBuf(0)
                    Else
                        DCIBefore(CurChan Mod 2) = VoltBuf(TotCnt - 1)
                    End If
                End If
            End With

            DCOffset = DCIBefore(CurChan Mod 2)

            CopyToRsltData(rslt, TotCnt, CurChan, rconst(CurChan), mrBias, cycle, DCOffset, PulserRout)

        Catch ex As Exception
            ExceptionHandler("DoRunTransferSoftwareMode", ex, ERRModID)
        End Try


    End Sub

    ''' <summary>
    ''' Turns one cycle of VoltBuf into resistance rows. The first totcnt \ 2 samples fill the
    ''' forward column 2 * cycle - 1 from row 0 downward. The next half fills the return column from
    ''' the last row back up, so both columns line up with the same field in column 0. The sample at
    ''' index totcnt is not used.
    ''' </summary>
    Private Sub CopyToRsltData(ByRef rslt As ResultNet,
                               ByVal totcnt As Integer,
                               ByVal mrChannel As Byte,
                               ByVal iBias As Single,
                               ByVal vBias As Single,
                               ByVal cycle As Integer,
                               ByVal dcOffset As Single,
                               rconst() As Single)
        Dim rowidx, Idx As Integer
        Dim curcol As Integer = 0
        Dim Volts As Double
        Dim Resistance As Single = 0    'line zero

        Try
            Dim colcnt As Integer = 2 * cycle - 1

            With rslt.Data
                ' Rows are added only while the table is shorter than totcnt \ 2, so later cycles
                ' write into the rows cycle 1 created. Rows.Add(Idx) puts Idx in column 0 until
                ' the field overwrites it.
                rowidx = .Rows.Count

                For Idx = rowidx To totcnt \ 2 - 1
                    .Rows.Add(Idx)
                Next

                If Pulsers(mrChannel).CurrentSenseMode And Channel = Application.Channels.RD Then                   'for Voltage, recalculate res

                    ' Current-sense conversion: Volts = (sample - dcOffset) / RRef, and R =
                    ' |vBias| / (Volts / 1000 + |iBias|) - rcon. Example: vBias 0.05, iBias
                    ' 0.00005, a sample equal to dcOffset and rcon 50 give 0.05 / 0.00005 - 50 =
                    ' 950.
                    Dim RRef As Single = Pulsers(mrChannel).RRef
                    Dim rcon As Single = rconst(mrChannel)

                    For Idx = 0 To totcnt \ 2 - 1
                        Volts = CSng(VoltBuf(Idx) - dcOffset) / RRef
                        ' Field values are rounded to one decimal; only the forward loop writes
                        ' column 0.
                        .Rows(curcol)(0) = Math.Round(FieldBuf(Idx), 1)
                        .Rows(curcol)(colcnt) = CSng(Math.Abs(vBias) / (Volts / 1000 + Math.Abs(iBias)) - rcon - Resistance)
                        curcol += 1
                    Next

                    colcnt += 1
                    ' curcol is decremented before each write, so the first return sample lands in
                    ' the last forward row; for example, row 600 when totcnt is 1202.
                    For Idx = totcnt \ 2 To totcnt - 1
                        curcol -= 1
                        Volts = CSng(VoltBuf(Idx) - dcOffset) / RRef
                        .Rows(curcol)(colcnt) = CSng(Math.Abs(vBias) / (Volts / 1000 + Math.Abs(iBias)) - rcon - Resistance)
                    Next
                Else
                    ' Voltage conversion: R = (|vBias| + Volts / 1000) / |iBias|. Example: vBias
                    ' 0.1, iBias 0.0001 and a sample 5 above dcOffset give (0.1 + 0.005) / 0.0001
                    ' = 1050.
                    For Idx = 0 To totcnt \ 2 - 1
                        Volts = CSng(VoltBuf(Idx) - dcOffset)
                        .Rows(curcol)(0) = Math.Round(FieldBuf(Idx), 1)
                        .Rows(curcol)(colcnt) = CSng((Math.Abs(vBias) + Volts / 1000) / Math.Abs(iBias))
                        curcol += 1
                    Next

                    colcnt += 1
                    For Idx = totcnt \ 2 To totcnt - 1
                        curcol -= 1
                        Volts = CSng(VoltBuf(Idx) - dcOffset)
                        .Rows(curcol)(colcnt) = CSng((Math.Abs(vBias) + Volts / 1000) / Math.Abs(iBias))
                    Next
                End If
            End With

        Catch ex As Exception
            ExceptionHandler("CopytoRsltData", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Reduces one cycle's forward and return columns to loop metrics and adds them as results for
    ''' that cycle. The rows are first unrolled into time order, the forward column top to bottom
    ''' followed by the return column bottom to top. tmp2buf holds the fields, tmpbuf the readings,
    ''' and diffbuf the step-to-step change.
    ''' </summary>
    Private Sub CalcTransferOhm(ByRef rslt As ResultNet,
                             ByRef Bias As Single,
                             ByRef res As Single,
                             ByRef cycle As Short)
        Try

            If AbortTest Then Exit Sub
            Dim fwd As Double
            Dim Idx As Integer

            ' Twice the row count; for example, 601 rows give 1202 entries, indexes 0 to 600
            ' forward and 601 to 1201 return.
            Dim tmp2buf(2 * rslt.Data.Rows.Count - 1) As Double
            Dim tmpbuf(UBound(tmp2buf)) As Double
            Dim diffbuf(UBound(tmp2buf)) As Double

            Dim minval As Single
            Dim maxval As Single

            With rslt.Data.Rows

                Dim diffmax As Double
                Dim ColIdx As Integer = cycle * 2 - 1
                Dim BufIdx As Integer = 1

                tmp2buf(0) = Val(.Item(0)(0))
                tmpbuf(0) = Val(.Item(0)(ColIdx))
                ' diffmax starts from the forward/return gap at row 0, and the loop keeps the row
                ' where the gap is widest; maxval and minval come from that row.
                diffmax = Math.Abs(tmpbuf(0) - Val(.Item(0)(ColIdx + 1)))
                ' maxval and minval hold the larger and smaller reading at the field where forward
                ' and return differ most.
                maxval = Math.Max(CSng(.Item(0)(ColIdx)), CSng(.Item(0)(ColIdx + 1)))     'we want the largest in case of abort
                minval = Math.Min(CSng(.Item(0)(ColIdx)), CSng(.Item(0)(ColIdx + 1)))     'we want the largest in case of abort

                Dim tmp As Double
                ' diffbuf(0) stays 0; every later entry is the reading minus the one before it in
                ' time order.
                For Idx = 1 To .Count - 1
                    tmp2buf(BufIdx) = .Item(Idx)(0)
                    tmpbuf(BufIdx) = .Item(Idx)(ColIdx)
                    diffbuf(BufIdx) = tmpbuf(BufIdx) - tmpbuf(BufIdx - 1)
                    tmp = Math.Abs(CDbl(.Item(Idx)(ColIdx)) - CDbl(.Item(Idx)(ColIdx + 1)))
                    If tmp > diffmax Then
                        diffmax = tmp
                        maxval = Math.Max(CSng(.Item(Idx)(ColIdx)), CSng(.Item(Idx)(ColIdx + 1)))     'maxval
                        minval = Math.Min(CSng(.Item(Idx)(ColIdx)), CSng(.Item(Idx)(ColIdx + 1)))     'minval
                    End If
                    BufIdx += 1
                Next
                ColIdx += 1
                ' Walking the rows backwards restores the return sweep's time order. With 601
                ' rows, diffbuf at index 601 compares the return reading at the last row with the
                ' forward reading at the same row.
                For Idx = .Count - 1 To 0 Step -1
                    tmp2buf(BufIdx) = .Item(Idx)(0)
                    tmpbuf(BufIdx) = .Item(Idx)(ColIdx)
                    diffbuf(BufIdx) = tmpbuf(BufIdx) - tmpbuf(BufIdx - 1)
                    BufIdx += 1
                Next
            End With
            Dim seg1, seg2 As Double()
            Dim Max1, Max2 As Double
            Dim midforward As Double
            Dim Fwdindex, Revindex As Integer
            Dim bjfwd As Double
            Dim bjfwdat As Double
            Dim bjrev As Double
            Dim bjrevat As Double
            ' Both halves split at (UBound + 1) \ 2, which is 601 for 1202 entries, so the forward
            ' half covers indexes 0 to 600.
            seg1 = Subset1D(tmp2buf, 0, (UBound(tmpbuf) + 1) \ 2)                'first field sweep
            seg2 = Reverse1D(Subset1D(tmp2buf, (UBound(tmp2buf) + 1) \ 2, (UBound(tmp2buf) + 1) \ 2))
            Dim resp1() As Double = Subset1D(tmpbuf, 0, (UBound(tmpbuf) + 1) \ 2)
            Dim resp2() As Double = Reverse1D(Subset1D(tmpbuf, (UBound(tmp2buf) + 1) \ 2, (UBound(tmpbuf) + 1) \ 2))
            Dim resp() As Double = tmpbuf
            Dim Maxindex, Minindex As Integer
            Dim pkpkabs, pkpkasym As Double

            Call MaxMin1D(resp, Max1, Maxindex, Max2, Minindex, 0, -1)      '+Peak and -Peak/reg Peak
            Dim fwdbits() As Double = SubArray(resp1, resp2)    'forward curve
            fwdbits = AbsArray(fwdbits)
            Dim allbits() As Double = AddArray(resp1, resp2)    'col1+col2 / difference making hyst zero
            allbits = LinEvArray(allbits, 0.5, -Max2)   'offsett
            ' Multiplying the summed point values by the field step gives a rectangle-rule area;
            ' for example, 601 points of 2 with step 1 give 1202.
            fwd = SumArray(fwdbits) * mvarSweepInc          'integrate   +hys

            pkpkabs = SumArray(AbsArray(allbits)) * mvarSweepInc            'Unsigned area
            '1/2
            Dim ar() As Double = Subset1D(diffbuf, 0, CShort(UBound(tmp2buf) / 2 + 0.5))   'baryHump just move from zero thus split the set in two

            Dim lpkr() As Double = AbsArray(ar) 'right peak of barkhause 1/2
            Call MaxMin1D(lpkr, bjfwd, bjfwdat, 0, Nothing, 0, -1)
            ' MaxMin1D gives the position of the largest jump in bjfwdat, which is then replaced
            ' by the field at that position.
            bjfwdat = tmp2buf(bjfwdat)

            ' The reverse search starts one past the split, at 602 for UBound 1201, and its length
            ' argument works out to 1201 - 601 - 1 = 599.
            ar = Subset1D(diffbuf, CShort(UBound(tmp2buf) / 2 + 0.5) + 1, UBound(tmp2buf) - CShort(UBound(tmp2buf) / 2 + 0.5) - 1)   'baryHump
            Dim lpkl() As Double = AbsArray(ar) 'left peak of barkhause
            Call MaxMin1D(lpkl, bjrev, bjrevat, 0, Nothing, 0, -1)  ' 2/2
            ' Adds the same 602 offset back, so the position indexes the full tmp2buf.
            bjrevat = tmp2buf(bjrevat + CShort(UBound(tmp2buf) / 2 + 0.5) + 1)


            Dim pkpk As Double
            pkpk = Max1 - Max2                      'Unssigned Peak-to-Peak
            If Max1 = 0 Then Max1 = 1.0E-10   'In the event that Max1 = 0, this avoids NaN on pkpkasym
            ' Example: Max1 1100 and Max2 900 give (1100 - 900) / (1100 + 900) * 100 = 10.
            pkpkasym = ((Math.Abs(Max1) - Math.Abs(Max2)) / (Math.Abs(Max1) + Math.Abs(Max2))) * 100   'asymmetry

            Dim reduceIfwd(UBound(allbits)), reduceIfwdfield(UBound(allbits)) As Double  'arrays for hystloop

            ' Pairs each allbits value with the field at the same index of seg1 for the
            ' regression. The sign of the resulting slope decides which crossing search runs
            ' below.
            For Idx = 0 To UBound(reduceIfwd)
                reduceIfwd(Idx) = allbits(Idx)     'hystloop
                reduceIfwdfield(Idx) = seg1(Idx)
            Next

            Dim hyst As Double      'normal hys
            Dim hysperc As Double
            Dim midres As Double        'center of the above
            Dim slope As Double         'inverse slope
            Call RegressionLin2(reduceIfwdfield, reduceIfwd, UBound(reduceIfwd), Nothing, slope, 0)
            ' With zero area, hysperc stays 0 instead of dividing by zero.
            If pkpkabs <> 0 Then
                hysperc = (fwd / pkpkabs) * 100 'integrated area
            End If

            midforward = (Max2 + Max1) / 2      'center of peak to peak
            Dim Rh, Rl, hh, hl As Single    'variable for Rh,Rl, hh, hl
            ' Rising response: the first forward point above midforward gives hh, and the point
            ' after it gives Rh. The return sweep, searched from the last forward index, gives hl
            ' and Rl at the first point below midforward. Example: midforward 1000 and forward
            ' readings 900, 950, 1010, 1050 at fields -2, -1, 0, 1 give hh 0 and Rh 1050.
            If slope >= 0 Then
                'cycle 0 to Imax
                For Fwdindex = 0 To (UBound(tmpbuf) + 1) \ 2 - 1
                    If tmpbuf(Fwdindex) > midforward Then Exit For
                Next
                hh = tmp2buf(Fwdindex)
                If Fwdindex < ((UBound(tmpbuf) + 1) / 2) - 1 Then Fwdindex += 1        '???  change the index

                Rh = tmpbuf(Fwdindex)


                ' The search starts at the last forward index rather than the first return index,
                ' and stops before the final entry.
                For Revindex = (UBound(tmpbuf) + 1) \ 2 - 1 To UBound(tmpbuf) - 1
                    If tmpbuf(Revindex) < midforward Then Exit For
                Next
                hl = tmp2buf(Revindex)
                If Revindex < (UBound(tmpbuf) - 1) Then Revindex += 1
                Rl = tmpbuf(Revindex)
            Else
                ' Falling response swaps the roles. The forward sweep's first point below
                ' midforward gives hl and Rl, and the return sweep's first point above it gives hh
                ' and Rh.
                For Fwdindex = 0 To (UBound(tmpbuf) + 1) \ 2 - 1
                    If tmpbuf(Fwdindex) < midforward Then Exit For
                Next
                hl = tmp2buf(Fwdindex)
                If Fwdindex < (UBound(tmpbuf) + 1) \ 2 - 1 Then Fwdindex += 1
                Rl = tmpbuf(Fwdindex)


                For Revindex = (UBound(tmpbuf) + 1) \ 2 - 1 To UBound(tmpbuf) - 1
                    If tmpbuf(Revindex) > midforward Then Exit For
                Next
                hh = tmp2buf(Revindex)
                If Revindex < UBound(tmpbuf) - 1 Then Revindex += 1
                Rh = tmpbuf(Revindex)

            End If
            Dim hoffs, hc As Single      'variable for hoffs and hc

            Dim tmr As Single

            rslt.AddResult2(myNV.Rl, Math.Round(Rl, 3), cycle, False)
            rslt.AddResult2(myNV.Rh, Math.Round(Rh, 3), cycle, False)
            rslt.AddResult2(myNV.hl, Math.Round(hl, 1), cycle, False)
            rslt.AddResult2(myNV.hh, Math.Round(hh, 1), cycle, False)
            ' Example: hh 20 and hl -10 give hoffs 5 and hc 15.
            hoffs = (hh + hl) / 2
            hc = (hh - hl) / 2
            rslt.AddResult2(myNV.hoffs, Math.Round(hoffs, 1), cycle, False)
            rslt.AddResult2(myNV.hc, Math.Round(hc, 1), cycle, False)
            ' Ratio taken from the widest forward/return gap found above; for example, maxval 1200
            ' and minval 1000 give 0.2. The value is reported as 0 when Rl is 0.
            tmr = (maxval - minval) / minval
            If Rl = 0 Then
                rslt.AddResult2(myNV.tmr, 0, cycle, False)        'defaults to zero if divide by zero
            Else
                rslt.AddResult2(myNV.tmr, Math.Round(tmr, 3), cycle, False)
            End If


            ' min and max carry Max2 and Max1 as found over the full curve, rounded to two places;
            ' their labels depend on TCUnit.
            rslt.AddResult2(myNV.min, Math.Round(Max2, 2), cycle, False)                 'output results
            rslt.AddResult2(myNV.max, Math.Round(Max1, 2), cycle, False)
            rslt.AddResult2(myNV.pkpk, Math.Round(pkpk, 2), cycle, False)
            rslt.AddResult2(myNV.pkpkasym, Math.Round(pkpkasym, 2), cycle, False)
            rslt.AddResult2(myNV.hyst, Math.Round(fwd, 2), cycle, False)
            rslt.AddResult2(myNV.hystperc, Math.Round(hysperc, 2), cycle, False)
            rslt.AddResult2(myNV.bjfwd, Math.Round(bjfwd, 2), cycle, False)
            rslt.AddResult2(myNV.bjfwdat, Math.Round(bjfwdat, 2), cycle, False)
            rslt.AddResult2(myNV.bjrev, Math.Round(bjrev, 2), cycle, False)
            rslt.AddResult2(myNV.bjrevat, Math.Round(bjrevat, 2), cycle, False)
            rslt.AddResult2(myNV.slope, Math.Round(slope, 4), cycle, False)
        Catch ex As Exception
            ExceptionHandler("CalcTransferNew", ex, ERRModID)
        End Try

    End Sub
    ''' <summary>
    ''' Same unrolling and metrics as CalcTransferOhm, applied to columns that RunTestCustom has
    ''' already rescaled to the showuV scale. There is no widest-gap search here. Rh and Rl are
    ''' converted back to resistance with ActBias and ActRes before output, TMR comes from (Rh - Rl)
    ''' / Rl, and slope is rounded to two places instead of four.
    ''' </summary>
    Private Sub CalcTransferuV(ByRef rslt As ResultNet,
                               ByRef Bias As Single,
                               ByRef res As Single,
                               ByRef cycle As Short)
        Try
            Dim Resis As Double = 0
            If AbortTest Then Exit Sub
            Dim fwd As Double
            Dim Idx As Integer

            Dim tmp2buf(2 * rslt.Data.Rows.Count - 1) As Double
            Dim tmpbuf(UBound(tmp2buf)) As Double
            Dim diffbuf(UBound(tmp2buf)) As Double

            With rslt.Data.Rows

                Dim ColIdx As Integer = cycle * 2 - 1
                Dim BufIdx As Integer = 1

                tmp2buf(0) = Val(.Item(0)(0))
                tmpbuf(0) = Val(.Item(0)(ColIdx))

                For Idx = 1 To .Count - 1
                    tmp2buf(BufIdx) = .Item(Idx)(0)
                    tmpbuf(BufIdx) = .Item(Idx)(ColIdx)
                    diffbuf(BufIdx) = tmpbuf(BufIdx) - tmpbuf(BufIdx - 1)
                    BufIdx += 1
                Next
                ColIdx += 1
                For Idx = .Count - 1 To 0 Step -1
                    tmp2buf(BufIdx) = .Item(Idx)(0)
                    tmpbuf(BufIdx) = .Item(Idx)(ColIdx)
                    diffbuf(BufIdx) = tmpbuf(BufIdx) - tmpbuf(BufIdx - 1)
                    BufIdx += 1
                Next
            End With
            ' The channel read here picks the sense mode used when converting Rh and Rl below.
            Dim CurChan As Short = qst.QSTHardware.MRChannel
            Dim seg1, seg2 As Double()
            Dim Max1, Max2 As Double
            Dim midforward As Single
            Dim Fwdindex, Revindex As Integer
            Dim bjfwd As Double
            Dim bjfwdat As Double
            Dim bjrev As Double
            Dim bjrevat As Double
            seg1 = Subset1D(tmp2buf, 0, (UBound(tmpbuf) + 1) \ 2)                'first field sweep
            seg2 = Reverse1D(Subset1D(tmp2buf, (UBound(tmp2buf) + 1) \ 2, (UBound(tmp2buf) + 1) \ 2))
            Dim resp1() As Double = Subset1D(tmpbuf, 0, (UBound(tmpbuf) + 1) \ 2)
            Dim resp2() As Double = Reverse1D(Subset1D(tmpbuf, (UBound(tmp2buf) + 1) \ 2, (UBound(tmpbuf) + 1) \ 2))
            Dim resp() As Double = tmpbuf
            Dim Maxindex, Minindex As Integer
            Dim pkpkabs, pkpkasym As Double

            Call MaxMin1D(resp, Max1, Maxindex, Max2, Minindex, 0, -1)      '+Peak and -Peak/reg Peak
            Dim fwdbits() As Double = SubArray(resp1, resp2)    'forward curve
            fwdbits = AbsArray(fwdbits)
            Dim allbits() As Double = AddArray(resp1, resp2)    'col1+col2 / difference making hyst zero
            allbits = LinEvArray(allbits, 0.5, -Max2)   'offsett
            fwd = SumArray(fwdbits) * mvarSweepInc          'integrate   +hys
            If IsDBNull(fwd) Then
                fwd = 0
            End If
            pkpkabs = SumArray(AbsArray(allbits)) * mvarSweepInc            'Unsigned area
            '1/2
            Dim ar() As Double = Subset1D(diffbuf, 0, CShort(UBound(tmp2buf) / 2 + 0.5))   'baryHump just move from zero thus split the set in two

            Dim lpkr() As Double = AbsArray(ar) 'right peak of barkhause 1/2
            Call MaxMin1D(lpkr, bjfwd, bjfwdat, 0, Nothing, 0, -1)
            bjfwdat = tmp2buf(bjfwdat)

            ar = Subset1D(diffbuf, CShort(UBound(tmp2buf) / 2 + 0.5) + 1, UBound(tmp2buf) - CShort(UBound(tmp2buf) / 2 + 0.5) - 1)  'baryHump
            Dim lpkl() As Double = AbsArray(ar) 'left peak of barkhause
            Call MaxMin1D(lpkl, bjrev, bjrevat, 0, Nothing, 0, -1)  ' 2/2
            bjrevat = tmp2buf(bjrevat + CShort(UBound(tmp2buf) / 2 + 0.5) + 1)

            Dim pkpk As Double
            pkpk = Max1 - Max2                      'Unssigned Peak-to-Peak
            If Max1 = 0 Then Max1 = 1.0E-10   'In the event that Max1 = 0, this avoids NaN on pkpkasym
            pkpkasym = ((Math.Abs(Max1) - Math.Abs(Max2)) / (Math.Abs(Max1) + Math.Abs(Max2))) * 100   'asymmetry

            Dim reduceIfwd(UBound(allbits)), reduceIfwdfield(UBound(allbits)) As Double  'arrays for hystloop

            For Idx = 0 To UBound(reduceIfwd)
                reduceIfwd(Idx) = allbits(Idx)     'hystloop
                reduceIfwdfield(Idx) = seg1(Idx)
            Next

            Dim hyst As Double      'normal hys
            Dim hysperc As Double
            Dim midres As Double        'center of the above
            Dim slope As Double         'inverse slope
            Call RegressionLin2(reduceIfwdfield, reduceIfwd, UBound(reduceIfwd), Nothing, slope, 0)

            If pkpkabs <> 0 Then
                hysperc = (fwd / pkpkabs) * 100 'integrated area
            End If

            midforward = (Max2 + Max1) / 2      'center of peak to peak
            Dim Rh, Rl, hh, hl As Single    'variable for Rh,Rl, hh, hl
            If slope >= 0 Then
                'cycle 0 to Imax
                For Fwdindex = 0 To (UBound(tmpbuf) + 1) \ 2 - 1
                    If tmpbuf(Fwdindex) > midforward Then Exit For
                Next
                hh = tmp2buf(Fwdindex)
                If Fwdindex < ((UBound(tmpbuf) + 1) / 2) - 1 Then Fwdindex += 1        '???  change the index
                Rh = tmpbuf(Fwdindex)

                For Revindex = (UBound(tmpbuf) + 1) \ 2 - 1 To UBound(tmpbuf) - 1
                    If tmpbuf(Revindex) < midforward Then Exit For
                Next
                hl = tmp2buf(Revindex)
                If Revindex < UBound(tmpbuf) - 1 Then Revindex += 1
                Rl = tmpbuf(Revindex)
            Else
                For Fwdindex = 0 To (UBound(tmpbuf) + 1) \ 2 - 1
                    If tmpbuf(Fwdindex) < midforward Then Exit For
                Next
                hl = tmp2buf(Fwdindex)
                If Fwdindex < ((UBound(tmpbuf) + 1) / 2) - 1 Then Fwdindex += 1
                Rl = tmpbuf(Fwdindex)

                For Revindex = (UBound(tmpbuf) + 1) \ 2 - 1 To UBound(tmpbuf) - 1
                    If tmpbuf(Revindex) > midforward Then Exit For
                Next
                hh = tmp2buf(Revindex)
                If Revindex < UBound(tmpbuf) - 1 Then Revindex += 1
                Rh = tmpbuf(Revindex)
            End If
            Dim hoffs, hc As Single      'variable for hoffs and hc
            Dim tmr As Single

            ' The IIf yields 0 only when the pulser is in CurrentSenseMode and Channel is RD.
            If CShort(IIf(Pulsers(CurChan).CurrentSenseMode And Channel = Application.Channels.RD, 0, 1)) = 0 Then              'bias is current
                Dim Ia As Single
                Dim Va As Single
                ' Inverts RunTestCustom's current-sense scaling. With ActBias 0.05 and ActRes
                ' 1000, Ia is 0.00005, and a reading of 5 gives (0.005 + 0.05) / 0.00005 = 1100,
                ' the resistance that produced 5.
                Ia = ActBias / ActRes
                Rh = (Rh / 1000 + ActBias) / Ia
                Rl = (Rl / 1000 + ActBias) / Ia
            Else
                Dim V As Single
                ' Inverts the voltage scaling. ActBias 0.0001 and ActRes 1000 give V 0.1, and a
                ' reading of 5 gives (0.005 + 0.1) / 0.0001 = 1050.
                V = ActBias * ActRes
                Rh = (Rh / 1000 + V) / ActBias
                Rl = (Rl / 1000 + V) / ActBias
            End If
            rslt.AddResult2(myNV.Rl, Math.Round(Rl, 3), cycle, False)
            rslt.AddResult2(myNV.Rh, Math.Round(Rh, 3), cycle, False)
            rslt.AddResult2(myNV.hl, Math.Round(hl, 1), cycle, False)
            rslt.AddResult2(myNV.hh, Math.Round(hh, 1), cycle, False)
            hoffs = (hh + hl) / 2
            hc = (hh - hl) / 2
            rslt.AddResult2(myNV.hoffs, Math.Round(hoffs, 1), cycle, False)
            rslt.AddResult2(myNV.hc, Math.Round(hc, 1), cycle, False)
            ' Uses the converted Rh and Rl; it is reported as 0 when Rl is 0.
            tmr = (Rh - Rl) / Rl
            If Rl = 0 Then
                rslt.AddResult2(myNV.tmr, 0, cycle, False)        'defaults to zero if divide by zero
            Else
                rslt.AddResult2(myNV.tmr, Math.Round(tmr, 3), cycle, False)
            End If

            rslt.AddResult2(myNV.min, Math.Round(Max2, 2), cycle, False)                 'output results
            rslt.AddResult2(myNV.max, Math.Round(Max1, 2), cycle, False)
            rslt.AddResult2(myNV.pkpk, Math.Round(pkpk, 2), cycle, False)
            rslt.AddResult2(myNV.pkpkasym, Math.Round(pkpkasym, 2), cycle, False)
            rslt.AddResult2(myNV.hyst, Math.Round(fwd, 2), cycle, False)
            rslt.AddResult2(myNV.hystperc, Math.Round(hysperc, 2), cycle, False)
            rslt.AddResult2(myNV.bjfwd, Math.Round(bjfwd, 2), cycle, False)
            rslt.AddResult2(myNV.bjfwdat, Math.Round(bjfwdat, 2), cycle, False)
            rslt.AddResult2(myNV.bjrev, Math.Round(bjrev, 2), cycle, False)
            rslt.AddResult2(myNV.bjrevat, Math.Round(bjrevat, 2), cycle, False)
            rslt.AddResult2(myNV.slope, Math.Round(slope, 2), cycle, False)
        Catch ex As Exception
            ExceptionHandler("CalcTransferNew", ex, ERRModID)
        End Try

    End Sub

#End Region

#Region " TC Properties"


    ''' <summary>
    ''' A rejected value leaves mvarCycles unchanged; accepted ones fit in Short because the range
    ''' tops out at 1000.
    ''' </summary>
    Public Overloads Overrides Property Cycles() As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal value As Integer)

            If ValidateItem(value, TestID & ": Cycles", 1, 1000) Then

                mvarCycles = value

            End If

        End Set
    End Property

    ''' <summary>
    ''' Out-of-range values are rejected by ValidateItem, and the previous count stays.
    ''' </summary>
    Public Property Average() As Short
        Get
            Average = mvarAverages
        End Get
        Set(ByVal Value As Short)


            If ValidateItem(Of Short)(Value, TestID & ": Averages", 1, 100) Then

                mvarAverages = Value

            End If

        End Set
    End Property
    ''' <summary>
    ''' True when the main hardware is present but the Barx2G3 parameters report no unit.
    ''' </summary>
    Public Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            Return qst.QSTHardware.Present And Not qst.Barx2G3Parameters.Present
        End Get
    End Property

    ''' <summary>
    ''' No range check. RunTest applies this value with SetBias on the current channel and, with
    ''' several pulsers, on the other one too.
    ''' </summary>
    Public Property VBias() As Single
        Get
            Return mvarReadBias
        End Get
        Set(ByVal Value As Single)
            mvarReadBias = Value
        End Set
    End Property

    Public Property StaticField() As Single
        Get
            Return mvarStaticField
        End Get
        Set(ByVal Value As Single)
            mvarStaticField = Value
        End Set
    End Property

    Public Property PreconFieldOption() As FieldOpt
        Get
            Return mvarPreconFieldOption
        End Get
        Set(ByVal Value As FieldOpt)
            ' Only 0 and 1 are accepted; anything else is ignored and the previous option stays.
            If Not (Value < 0 Or Value > 1) Then
                mvarPreconFieldOption = Value
            End If
        End Set
    End Property

    Public Property TCUnits() As eTCUnits
        Get
            Return mvarTCUnit
        End Get
        Set(ByVal Value As eTCUnits)
            ' Only showuV and showr are accepted. The labels are not refreshed here but in
            ' UpdateResultUnits, on the next RestoreParameters.
            If Not (Value < 0 Or Value > 1) Then
                mvarTCUnit = Value
            End If
        End Set
    End Property

    Public Property FieldOffDuringRead() As Boolean
        Get
            FieldOffDuringRead = mvarFieldOffDuringRead
        End Get
        Set(ByVal Value As Boolean)
            mvarFieldOffDuringRead = Value
        End Set
    End Property

    Public Property MagnetCoolDownTime() As Single
        Get
            Return mvarMagnetCoolDownTime
        End Get
        Set(ByVal Value As Single)
            mvarMagnetCoolDownTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as typed; the text is split and converted only when RunTest starts, so a bad entry
    ''' fails there.
    ''' </summary>
    Public Property FieldSweepList() As String
        Get
            Return mvarFieldSweepList
        End Get
        Set(ByVal Value As String)
            mvarFieldSweepList = Value
        End Set
    End Property

    Public Property PulseSweepList() As String
        Get
            Return mvarPulseSweepList
        End Get
        Set(ByVal Value As String)
            mvarPulseSweepList = Value
        End Set
    End Property

    Public Property FieldOnTime() As Single
        Get
            Return mvarFieldOnTime
        End Get
        Set(ByVal Value As Single)
            mvarFieldOnTime = Value
        End Set
    End Property

    Public Property PulseWidth() As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(ByVal Value As Single)
            mvarPulseWidth = Value
        End Set
    End Property
    Public Property ResetEachField() As Boolean
        Get
            Return mvarResetEachField
        End Get
        Set(ByVal Value As Boolean)
            mvarResetEachField = Value
        End Set
    End Property
    Public Property ResetEachPulse() As Boolean
        Get
            Return mvarResetEachPulse
        End Get
        Set(ByVal Value As Boolean)
            mvarResetEachPulse = Value
        End Set
    End Property

    Public Property ResetField() As Single
        Get
            Return mvarResetField
        End Get
        Set(ByVal Value As Single)
            mvarResetField = Value
        End Set
    End Property

    Public Property ResetPulseAmp() As Single
        Get
            Return mvarResetPulseAmp
        End Get
        Set(ByVal Value As Single)
            mvarResetPulseAmp = Value
        End Set
    End Property

    Public Property ResetPulseWidth() As Single
        Get
            Return mvarResetPulseWidth
        End Get
        Set(ByVal Value As Single)
            mvarResetPulseWidth = Value
        End Set
    End Property

    Public Property ResetFieldTimeOn() As Single
        Get
            Return mvarResetFieldTimeOn
        End Get
        Set(ByVal Value As Single)
            mvarResetFieldTimeOn = Value
        End Set
    End Property


    ''' <summary>
    ''' Loads this Setup/TestID row, inserting a row with only those two keys when none exists and
    ''' reading it back. It then refreshes the result labels and restores the chart, preconditioning
    ''' and stress settings in that order. The remaining columns of a new row hold whatever the
    ''' database gives them.
    ''' </summary>
    Public Overloads Overrides Sub RestoreParameters()
        If IsNothing(DBptr) Then Exit Sub

        Try
            DBptr.Open()

            Dim sqstring As String = "SELECT * FROM " & MainTableName & " WHERE Setup=" & _
                                     Setup.ToString & " AND TestID='" & TestID & "'"

            Dim cmd As New OleDb.OleDbCommand(sqstring, DBptr)
            Dim dbRead As OleDb.OleDbDataReader = cmd.ExecuteReader
            ' The first reader is closed before the insert and the same command runs again, so the
            ' Read below finds the new row.
            If Not dbRead.Read Then
                dbRead.Close()
                Dim insCmd As New OleDb.OleDbCommand("INSERT INTO STT_RVHScan (Setup,TestID) VALUES (" & _
                                 CInt(Setup) & ",'" & TestID & "')", DBptr)
                insCmd.ExecuteNonQuery()
                dbRead = cmd.ExecuteReader
                dbRead.Read()
            End If

            mvarReadBias = CSng(dbRead.Item("VBias"))
            ' BiasMode 0 means VBiasMode True, matching the IIf in StoreParameters.
            VBiasMode = CShort(dbRead.Item("BiasMode")) = 0
            mvarFieldSweepList = CStr(dbRead.Item("FieldSweepList"))
            mvarPulseSweepList = CStr(dbRead.Item("PulseSweepList"))
            mvarResetEachField = CBool(dbRead.Item("ResetEachField"))
            mvarResetEachPulse = CBool(dbRead.Item("ResetEachPulse"))
            mvarFieldOffDuringRead = CBool(dbRead.Item("FieldOffDuringRead"))
            mvarPulseWidth = CSng(dbRead.Item("PulseWidth"))
            mvarMagnetCoolDownTime = CSng(dbRead.Item("MagnetCoolDownTime"))
            mvarFieldOnTime = CSng(dbRead.Item("FieldOnTime"))
            mvarResetPulseAmp = CSng(dbRead.Item("ResetPulseAmp"))
            mvarResetPulseWidth = CSng(dbRead.Item("ResetPulseWidth"))
            mvarResetField = CSng(dbRead.Item("ResetField"))
            mvarResetFieldTimeOn = CSng(dbRead.Item("ResetFieldTimeOn"))

            ' Labels are updated before the names are cleared and re-registered, so the registered
            ' names carry the current unit.
            UpdateResultUnits()
            colResultNames.Clear()
            RegisterResults2(myNV)
            TestChartOptions.RestoreParameters(TestID, Setup)
            PreConditioning.RestoreParameters(TestID, Setup)
            Stress.RestoreParameters(TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' State is non-zero for any state other than Closed, so the connection is closed
            ' whenever it was left open.
            If DBptr.State Then DBptr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes this Setup/TestID row back through a data adapter. The command builder derives UPDATE
    ''' and INSERT from the SELECT, an empty fill adds a new row, and Update sends an INSERT or an
    ''' UPDATE depending on row state. Nothing here opens the connection; the adapter opens and
    ''' closes it itself. Stress, preconditioning and chart settings are stored afterwards.
    ''' </summary>
    Public Overloads Overrides Sub StoreParameters()

        If IsNothing(DBptr) Then Exit Sub

        Try

            Dim sqstring As String = "SELECT * FROM " & MainTableName & " WHERE Setup=" & Setup.ToString & _
                                     " AND TestID='" & TestID & "'"

            Dim cmd As New OleDb.OleDbCommand(sqstring, DBptr)
            Dim dbAdapter As New OleDb.OleDbDataAdapter(cmd)
            Dim dbCommandBuilder As New OleDb.OleDbCommandBuilder(dbAdapter)
            ' Bracket quoting lets the generated commands use column names that would otherwise
            ' clash with SQL keywords.
            dbCommandBuilder.QuotePrefix = "["
            dbCommandBuilder.QuoteSuffix = "]"
            dbAdapter.UpdateCommand = dbCommandBuilder.GetUpdateCommand
            dbAdapter.InsertCommand = dbCommandBuilder.GetInsertCommand
            Dim DBDataTable As New DataTable
            If dbAdapter.Fill(DBDataTable) = 0 Then
                DBDataTable.Rows.Add()
            End If

            With DBDataTable.Rows(0)
                .Item("Setup") = Setup
                .Item("TestID") = TestID
                .Item("VBias") = mvarReadBias
                ' True is stored as 0 and False as 1.
                .Item("BiasMode") = IIf(VBiasMode, 0, 1)
                .Item("FieldSweepList") = mvarFieldSweepList
                .Item("PulseSweepList") = mvarPulseSweepList
                .Item("ResetEachField") = mvarResetEachField
                .Item("ResetEachPulse") = mvarResetEachPulse
                .Item("FieldOffDuringRead") = mvarFieldOffDuringRead
                .Item("PulseWidth") = mvarPulseWidth
                .Item("MagnetCoolDownTime") = mvarMagnetCoolDownTime
                .Item("FieldOnTime") = mvarFieldOnTime
                .Item("ResetPulseAmp") = mvarResetPulseAmp
                .Item("ResetPulseWidth") = mvarResetPulseWidth
                .Item("ResetField") = mvarResetField
                .Item("ResetFieldTimeOn") = mvarResetFieldTimeOn
            End With

            dbAdapter.Update(DBDataTable)
            PreConditioning.StoreParametersNew(TestID, Setup)
            Stress.StoreParametersNew(TestID, Setup)
            TestChartOptions.StoreParameters(TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State Then DBptr.Close()
        End Try

    End Sub
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property
    ''' <summary>
    ''' Fires one pulse of pulselevel on chan. The sequence is stopped, set to one repetition with
    ''' the phase pattern, and started. The code then waits, polls CheckRunStatus until it stops or
    ''' the test aborts, and waits again before putting TestMode back. All waits use mvarPulseWidth
    ''' / 1000 except the last, which uses the PulseWidth argument.
    ''' </summary>
    Public Sub DoPulse(ByRef chan As Short,
                          ByRef pulselevel As Single,
                          ByRef PulseWidth As Single)

        Dim SWatch As New CStopWatchMM

        Try
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = PulseWidth
            Pulsers(chan).TestMode = 3    'suppress MR init

            Pulsers(chan).Repeatitions = 1
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
            Pulsers(chan).ContinuousMode = 0    'cont mode off

            Pulsers(chan).StartSequence()


            SWatch.Wait(mvarPulseWidth / 1000)

            While Pulsers(chan).CheckRunStatus() And Not AbortTest
                ' Events are pumped only when mvarPulseWidth / 1000 exceeds 100. With the default
                ' 10, the loop spins without DoEvents until the pulser stops or AbortTest is set.
                If mvarPulseWidth * 1 / 1000 > 100 Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            End While

            SWatch.Wait((mvarPulseWidth * 4 / 1000))
            Pulsers(chan).TestMode = 1    'restore MR
            SWatch.Wait(PulseWidth / 1000)
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Same as DoPulse, except that polling also continues until ElapsedTimems reaches 2 *
    ''' mvarPulseWidth / 1000, so it waits at least that long even if the pulser reports done
    ''' earlier. Its exception handler reports under the name DoPulse.
    ''' </summary>
    Public Sub DoPulse2(ByRef chan As Short,
                          ByRef pulselevel As Single,
                          ByRef PulseWidth As Single)

        Dim SWatch As New CStopWatchMM

        Try
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = PulseWidth
            Pulsers(chan).TestMode = 3    'suppress MR init

            Pulsers(chan).Repeatitions = 1
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
            Pulsers(chan).ContinuousMode = 0           'cont mode off

            Pulsers(chan).StartSequence()


            SWatch.Wait(mvarPulseWidth / 1000)

            While (Pulsers(chan).CheckRunStatus() Or SWatch.ElapsedTimems() < mvarPulseWidth * 2 / 1000) And Not AbortTest
                If mvarPulseWidth * 2 / 1000 > 100 Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            End While


            SWatch.Wait((mvarPulseWidth * 4 / 1000))
            Pulsers(chan).TestMode = 1    'restore MR
            SWatch.Wait(PulseWidth / 1000)
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Optionally applies mvarResetField for half of mvarFieldOnTime, then optionally fires the
    ''' reset pulse, then removes the field and waits the other half. Each part runs only when its
    ''' own flag is set, so a call made for ResetEachPulse also does the field part when
    ''' ResetEachField is on.
    ''' </summary>
    Public Sub ResetMTJ(ByVal CurChan As Short)

        Dim SWatch As New CStopWatchMM

        If mvarResetEachField Then
            ' QPSSplit drives the field when present; otherwise field channel 0 of the main
            ' hardware is used, the same choice RunTest makes.
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(mvarResetField)
            Else
                qst.QSTHardware.SetField(0, mvarResetField)
            End If
            SWatch.Wait(mvarFieldOnTime / 2)
        End If

        If mvarResetEachPulse Then
            DoPulse(CurChan, mvarResetPulseAmp, mvarResetPulseWidth)
        End If

        If mvarResetEachField Then
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(0)
            Else
                qst.QSTHardware.SetField(0, 0)
            End If

            SWatch.Wait(mvarFieldOnTime / 2)
        End If
    End Sub

#Region " Channel Param "
    ''' <summary>
    ''' Bit flags combined in FeatureVector; each member is a distinct power of two, so they can be
    ''' OR-ed.
    ''' </summary>
    Private Enum SYSFEATURES As Short
        INNERSENSOR = 1
        TEMPCONTROL = 2
        FASTTRANSFER = 4
        StaticTests = 8
        FEATAIRACTUATOR = 16
        DISVREGVERIFY = 32
        HIGHFIELDSYSTEM = 64
        DisMAGOVERHEAT = 128
        DisTestConfigLimit = 256
    End Enum
#End Region

#End Region

#Region " Exposed TC Methods"

    ''' <summary>
    ''' The order matches TCUnitStr's name array, so 0 shows uV and 1 shows Ohm.
    ''' </summary>
    Public Enum eTCUnits As Byte
        showuV = 0
        showr = 1
    End Enum

    ''' <summary>
    ''' Setting True forces SweepTo to the negated SweepFrom. The waveform is then rebuilt with its
    ''' symmetric argument False either way, so only the limits change.
    ''' </summary>
    Property Symmetrical() As Boolean
        Get
            Return mvarSymmetrical
        End Get
        Set(ByVal Value As Boolean)
            mvarSymmetrical = Value
            If mvarSymmetrical Then mvarSweepTo = mvarSweepFrom * -1
            GenerateTriangleWave(mvarSweepFrom, mvarSweepTo,
                                 mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)

        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            SweepTo = mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            ' Example: Value 123.7 with step 5 gives 123700 \ 5000 = 24, so SweepTo becomes 120.
            ' -123.7 gives -120, because integer division truncates toward zero.
            If ValidateItem(Value, TestID & ": Sweep To", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then
                'the following line forces SweepTo to be a multiple of Inc
                mvarSweepTo = (CLng(1000 * Value) \ CLng(1000 * mvarSweepInc)) * mvarSweepInc
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo,
                     mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)

            End If
        End Set
    End Property

    Public Property SweepInc() As Single
        Get
            SweepInc = mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            ' The smallest allowed step is one DAC count expressed in field units.
            Dim SweepIncMin As Single = qst.QSTHardware.FieldGain * qst.QSTHardware.FieldDacRes
            Dim SweepIncMax As Single

            ' When feature bit 4 is set, the upper limit is 5 or 50 depending on FieldGain.
            ' Otherwise it is the whole sweep span, e.g. 600 for -300 to 300.
            If qst.QSTHardware.CheckFeatureBit(4) Then
                If qst.QSTHardware.FieldGain < 1000 Then  '5*100*0.1kOe = 50kOe  '5*1000*0.1dkOe = 0.5kOe
                    SweepIncMax = 5
                Else
                    SweepIncMax = 50
                End If
            Else
                SweepIncMax = Math.Abs(mvarSweepTo - mvarSweepFrom)
            End If

            If ValidateItem(Value, TestID & ": Sweep Inc",
                            SweepIncMin, SweepIncMax) Then
                mvarSweepInc = Value
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo,
                                     mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)


            End If
        End Set
    End Property

    Public Property SweepFrom() As Single
        Get
            SweepFrom = mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            ' Rounding here scales by 100 instead of the 1000 SweepTo uses; for example, -301.5
            ' with step 1 gives -30150 \ 100 = -301.
            If ValidateItem(Value, TestID & ": Sweep From", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then

                'the following line forces SweepFrom to be a multiple of Inc
                mvarSweepFrom = (CLng(100 * Value) \ CLng(100 * mvarSweepInc)) * mvarSweepInc
                If mvarSymmetrical Then mvarSweepTo = mvarSweepFrom * -1
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo,
                                     mvarSweepInc, False, qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)

            End If
        End Set
    End Property


#End Region

#Region " Even More Public Methods "

    ''' <summary>
    ''' Builds the field waveform in DAC-quantised steps, writes it to the hardware FIFO, and fills
    ''' FieldBuf and VoltBuf to match. A non-symmetric sweep has two segments, From up to To and
    ''' back down. The symmetric form has four, the first of which goes to the FIFO but not to
    ''' FieldBuf. A default-field point is appended to FieldBuf after the sweep, and the static
    ''' locals end up holding the arguments of the last call.
    ''' </summary>
    Public Sub GenerateTriangleWave(ByVal SweepFrom As Single,
                                ByVal SweepTo As Single,
                                ByVal SweepInc As Single,
                                ByVal SweepSymmetrical As Boolean,
                                ByVal SweepFieldPolarity As Short,
                                ByRef VoltBuf() As Double)
        Static FromF As Single
        Static ToF As Single
        Static IncF As Single
        Static Opt2F As Boolean
        Static Polarity As Short
        Dim VI As Integer
        Dim VStart As Integer
        Dim VStop As Integer
        Dim VInc As Integer
        Dim FieldIdx As Single
        Dim FieldOffset As Single
        Dim FieldGain As Double
        Dim FieldDACRes As Double

        Try
            With qst.QSTHardware
                FieldOffset = .FieldOffset
                FieldGain = .FieldGain
                FieldDACRes = .FieldDacRes
            End With

            Dim WaveformBuf() As Double = Nothing

            Dim NumOfPts As Integer

            If SweepSymmetrical Then
                ' Symmetric sizing, e.g. SweepFrom -300 and step 1: NumOfPts = (600 + 1) * 2 =
                ' 1202, and the waveform buffer gets 300 extra entries for the lead-in segment.
                NumOfPts = CInt(Math.Abs(SweepFrom * 2 / SweepInc) + 1) * 2
                ReDim WaveformBuf(NumOfPts + Math.Abs(SweepFrom / SweepInc))
                ReDim VoltBuf(CInt(Math.Abs(SweepFrom * 2 / SweepInc) + 1) * 2 + Math.Abs(SweepFrom / SweepInc))
            Else
                ' Non-symmetric sizing, e.g. -300 to 300 in steps of 1: (600 + 1) * 2 = 1202, so
                ' each buffer has indexes 0 to 1202.
                NumOfPts = CInt(Math.Abs((SweepTo - SweepFrom) / SweepInc) + 1) * 2
                ReDim WaveformBuf(NumOfPts)
                ReDim VoltBuf(NumOfPts)
            End If

            ReDim FieldBuf(NumOfPts)

            Dim lcnt As Integer = 0
            Dim fcnt As Integer = 0

            Dim SweepOpt As Integer = 0

            ' Four segments when symmetric, two otherwise.
            Do While ((SweepOpt < 4) And SweepSymmetrical) Or ((SweepOpt < 2) And Not SweepSymmetrical)
                If SweepSymmetrical Then
                    Select Case SweepOpt
                        Case 0
                            ' Segment 0 runs from -|From| up to one step below 0, segment 1 from 0
                            ' to |From|, and segment 2 back down to -|From|. Segment 3 repeats
                            ' segment 0.
                            FromF = -Math.Abs(SweepFrom)
                            ToF = -SweepInc
                            IncF = SweepInc
                        Case 1
                            FromF = 0
                            ToF = Math.Abs(SweepFrom)
                            IncF = SweepInc
                        Case 2
                            FromF = Math.Abs(SweepFrom)
                            ToF = -Math.Abs(SweepFrom)
                            IncF = -SweepInc
                        Case 3
                            FromF = -Math.Abs(SweepFrom)
                            ToF = -SweepInc
                            IncF = SweepInc
                        Case Else
                    End Select
                Else
                    Select Case SweepOpt
                        Case 0
                            FromF = SweepFrom
                            ToF = SweepTo
                            IncF = SweepInc
                        Case 1
                            FromF = SweepTo
                            ToF = SweepFrom
                            IncF = -SweepInc
                    End Select
                End If

                ' Bounds are turned into integers in thousandths so the loop steps exactly; for
                ' example, -300 becomes -300000 and a step of 1 becomes 1000.
                VStart = FromF * 1000
                VStop = ToF * 1000
                VInc = IncF * 1000

                VI = VStart
                ' VInc >> 31 is 0 for a rising step and -1 for a falling one. Xor with -1 flips
                ' every bit and reverses the order, so one test means VI <= VStop when rising and
                ' VI >= VStop when falling. Example: VInc -1000 and VStop -300000 stop at VI
                ' -301000, since 300999 exceeds 299999.
                While (((VInc >> 31) Xor VI) <= ((VInc >> 31) Xor VStop))
                    ' The field is converted to a DAC value and rounded to a whole number of DAC
                    ' counts. For example, offset 0, gain 100 and resolution 0.01 turn 12.345 into
                    ' 0.12345, then 12 counts, 0.12, and field 12.
                    FieldIdx = ((VI / 1000.0F) - FieldOffset) / FieldGain
                    FieldIdx = (CInt(FieldIdx / FieldDACRes)) * FieldDACRes
                    ' FieldBuf skips symmetric segment 0, so its first field is 0, while the FIFO
                    ' waveform still includes that segment.
                    If SweepOpt > 0 Or Not SweepSymmetrical Then
                        FieldBuf(fcnt) = (FieldIdx * FieldGain) + FieldOffset
                        fcnt += 1
                    End If
                    WaveformBuf(lcnt) = (FieldIdx * FieldGain) + FieldOffset
                    ' VoltBuf receives the field without FieldOffset, unlike FieldBuf and the
                    ' waveform.
                    VoltBuf(lcnt) = FieldIdx * FieldGain
                    lcnt += 1
                    VI += VInc
                End While
                SweepOpt += 1
            Loop
            '2015 addition 
            '--------------------
            FieldIdx = qst.SystemParameters.DefaultField / FieldGain
            ' For -300 to 300 in steps of 1, the two segments leave fcnt at 1202. The default
            ' field therefore lands in FieldBuf(1202), the TotCnt index the transfer routines read
            ' last, and it is written without FieldOffset.
            FieldIdx = (CInt(FieldIdx / FieldDACRes)) * FieldDACRes
            FieldBuf(fcnt) = FieldIdx * FieldGain
            '--------------------------


            FromF = SweepFrom
            ' The statics are overwritten with this call's arguments after the loop has used them
            ' as segment bounds.
            ToF = SweepTo
            IncF = SweepInc
            Opt2F = SweepSymmetrical
            Polarity = SweepFieldPolarity
            With qst.QSTHardware
                ' Polarity is set before the waveform is written.
                .FieldPolarity = Polarity
                .WriteFIFO(WaveformBuf)
            End With

        Catch ex As Exception
            ExceptionHandler("GenerateTriangleWave", ex, ERRModID)
        End Try

    End Sub

    Public Overloads Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        ' Delegates to the shared record check, using this test's table.
        Return GenericCheckRecords(NewDBase, MainTableName)
    End Function

    Public Overloads Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
        ' Clears stored results and raises the event so any display can refresh.
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph As Short
        Get
            Return -1
        End Get
    End Property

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
            ' The OR gives 32 + 1 + 16 + 64 + 4 + 2 + 256 = 375; StaticTests and DisMAGOVERHEAT
            ' are not included.
            Return CUInt(SYSFEATURES.DISVREGVERIFY Or
                        SYSFEATURES.INNERSENSOR Or
                        SYSFEATURES.FEATAIRACTUATOR Or
                        SYSFEATURES.HIGHFIELDSYSTEM Or
                        SYSFEATURES.FASTTRANSFER Or
                        SYSFEATURES.TEMPCONTROL Or
                        SYSFEATURES.DisTestConfigLimit)

        End Get
    End Property
    Public Overloads Overrides Sub RemoveRecord()

        ' Removes this test's row first, then the stress and preconditioning rows tied to it.
        GenericRemoveRecord(DBptr, MainTableName)

        If Not Stress Is Nothing Then
            Stress.DeleteStressFromDB()
        End If

        If Not PreConditioning Is Nothing Then
            PreConditioning.DeleteStressFromDB()
        End If
    End Sub

    Public Function BiasUnitStr(ByVal vbmode As Object) As String
        ' True maps to mV, and any value that converts to False maps to uA.
        BiasUnitStr = IIf(CBool(vbmode), "mV", "uA")
    End Function
    Public Function ChannelStr(ByVal chan As Object) As String
        ChannelStr = ChannelNames(CInt(chan))
    End Function

    Public Function PreconString(ByVal preconOpt As Object) As String
        Dim Names() As String = {"Static Field", "Field Angle"}
        ' Indexes 0 and 1 follow FieldOpt.stat and FieldOpt.angle; any other value throws
        ' IndexOutOfRangeException.
        PreconString = Names(CInt(preconOpt))
    End Function

    ''' <summary>
    ''' Saves hardware state, sets up bias and field, and then for each cycle captures the triangle
    ''' sweep, converts it to rows and reduces it to results. Afterwards cycles are averaged unless
    ''' CurvePerCycle is set, results are graded and logged, and the saved state is put back. Most
    ''' setup and restore steps run only outside DualChanMode; in dual mode the values measured for
    ''' the second channel are reused. A file name makes DoRunFastTransfer read the data from that
    ''' file instead of capturing.
    ''' </summary>
    Public Sub RunTestCustom(Optional ByRef FileName As String = "")
        Dim StressOn As Boolean
        Dim CurChan, OtherChan As Short
        Dim OldStaticField As Single
        Dim OldUseQSTADC As Boolean
        Dim MeasI As Single
        Dim OldCurrentSense As Boolean
        Dim OldAxisControl As Short
        Dim OldSkipAutoLoGainCal As Boolean
        Dim OldField As Single
        Dim CycleIdx As Short
        Dim Idx As Integer
        Dim SWatch As New CStopWatchMM
        Dim OldDualChanMode As Boolean
        Dim rslt As New ResultNet
        Dim OldAngle(1) As Single
        Dim OldBias(1) As Single
        Dim BiasPerRes, Res2, Amp1, Res1 As Single
        Dim BiasMode As Boolean
        Dim AuxSave As New AuxSaveStruct
        AuxSave.Initialize()
        Dim VBiasTmp As Single
        Dim PulserRout(1) As Single

        Try
            AbortTest = qst.QuasiParameters.AbortTest
            If AbortTest Then Exit Sub
            ' A CurrentHead of -1 ends the run before any hardware state is touched.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            ' And binds tighter than Or. Without QPSSplit, the run therefore stops when the angle
            ' option has a non-zero FieldAngle or the static option has a non-zero static field.
            If QPSSplit Is Nothing AndAlso (PreconFieldOption = FieldOpt.angle And Math.Abs(FieldAngle) > 0 Or
                                            PreconFieldOption = FieldOpt.stat And Math.Abs(mvarStaticField) > 0) Then
                gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle or Static Field to value other than 0: Text Was not Run",
                            MsgBoxStyle.SystemModal, "STTRAM")
                Exit Sub
            End If

            ' These two flags are reset in Finally whatever happens, and the saved ADC and LoGain
            ' values are restored there as well.
            qst.QSTHardware.SkipFieldinAdjustoffset = True
            qst.QSTHardware.SensorsEnabled = False
            OldUseQSTADC = qst.Barx2G3Parameters.UseQSTADC
            OldSkipAutoLoGainCal = qst.QSTHardware.SkipAutoLoGainCal

            ' Any MRChannel other than 0 or 1 leaves both CurChan and OtherChan at 0.
            Select Case qst.QSTHardware.MRChannel
                Case 0
                    CurChan = 0
                    OtherChan = 1
                Case 1
                    CurChan = 1
                    OtherChan = 0
            End Select

            OldDualChanMode = qst.QSTHardware.DualChanMode

            ' Column 0 is the field, followed by one F/R pair per cycle; for example, 3 cycles
            ' give 7 columns. Result columns C2 onward are added for cycles after the first.
            With rslt.Data.Columns
                .Clear()
                .Add("Field (Oe)", GetType(Single))
                For CycleIdx = 1 To Cycles
                    .Add("F" & CycleIdx.ToString, GetType(Single))
                    .Add("R" & CycleIdx.ToString, GetType(Single))
                    If CycleIdx > 1 Then
                        rslt.Results.Columns.Add("C" & CycleIdx.ToString, GetType(Single))
                    End If
                Next
            End With

            If qst.OptionsParameters.AutoClearResults Then ClearResults(False)
            SWatch.Reset()
            qst.Normalization.InitTest2(TestID, Setup)
            qst.Normalization.GetAdaptParam2(TestID, Setup, "", 0)
            rslt.AddParameters(colParameters)
            colResults.Insert(0, rslt)

            ' Both limits are checked one unit beyond the sweep, along with the step itself. A
            ' failure sets the shared abort flag and leaves.
            If Not ValidateField(mvarSweepFrom - 1) Or Not ValidateField(mvarSweepTo + 1) Or Not ValidateField(mvarSweepInc) Then
                qst.QuasiParameters.AbortTest = True
                Exit Sub
            End If

            If mvarSweepFrom >= mvarSweepTo Then
                gUserMSGBox("Sweep To must be more positive than Sweep From", MsgBoxStyle.OkOnly, "STTRAM")
                qst.QuasiParameters.AbortTest = True
                Exit Sub
            End If

            ' Dual-channel capture is kept only when the sweep is symmetric in magnitude or both
            ' heads share field polarity. For example, -300 to 200 with opposite polarities turns
            ' it off for this run; it is set back from OldDualChanMode at the end.
            If Not (Math.Abs(mvarSweepFrom) = Math.Abs(mvarSweepTo) OrElse
                    qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.HeadByChannel(CurChan)) =
                    qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.HeadByChannel(OtherChan))) Then
                qst.QSTHardware.DualChanMode = False
            End If

            ' Blocks, pumping events, until the preheat timer is off.
            Do While qst.GetMainModNew.tmrPreHeatEnabled
                System.Windows.Forms.Application.DoEvents()
            Loop

            If Not qst.QSTHardware.DualChanMode Then
                ' StressOn is True when either stress set has enabled items. Mode 1 runs for both
                ' before the bias is set; mode 3 and mode 2 follow in the cycle loop and at
                ' restore.
                StressOn = Stress.HasEnabledStressItems()
                StressOn = StressOn Or PreConditioning.HasEnabledStressItems()
                If StressOn Then
                    Stress.EnableDualChannel = qst.QuasiParameters.CaptureBothChannels
                    PreConditioning.EnableDualChannel = qst.QuasiParameters.CaptureBothChannels
                    PreConditioning.RunStress2(CType(1, clsStress.StressMode))
                    Stress.RunStress2(CType(1, clsStress.StressMode))
                End If

                ' With Channel 0, the biases are saved and the pulser sense mode is switched to
                ' VBiasMode, then restored after the run. Other channels go through PrepareChannel
                ' and RestoreChannelParams instead.
                If Channel = 0 Then
                    OldBias(CurChan) = qst.QSTHardware.GetReadBias(CurChan)
                    If IsMultiPulsers Then OldBias(OtherChan) = qst.QSTHardware.GetReadBias(OtherChan)
                    ReaderTestFloatOthers(True, AuxSave, VBiasMode)
                    OldCurrentSense = Pulsers(CurChan).CurrentSenseMode
                    BiasMode = OldCurrentSense
                    If BiasMode <> VBiasMode Then
                        GVBiasMode(VBiasMode)
                        BiasMode = Pulsers(CurChan).CurrentSenseMode
                    End If
                Else
                    BiasMode = VBiasMode
                    PrepareChannel(CurChan, Channel, AuxSave)
                End If

                If StressOn Then
                    PreConditioning.RunStress2(CType(3, clsStress.StressMode))
                End If

                ' The current angle, static field and axis control are saved so they can be
                ' restored after the loop; without QPSSplit, only the main field is saved.
                If QPSSplit IsNot Nothing Then
                    QPSSplit.GetFieldAngle(OldAngle(0), OldAngle(1))
                    OldStaticField = QPSSplit.StaticField(1)
                    OldAxisControl = QPSSplit.AxisControl(1)
                    If PreconFieldOption = FieldOpt.angle Then
                        QPSSplit.SetFieldandAngle(0, FieldAngle, 0)
                    Else
                        QPSSplit.AxisControl(1) = 1
                    End If
                Else
                    OldField = qst.QSTHardware.GetField(0)
                End If

                ' The waveform and capture buffer are rebuilt here so that FieldBuf, VoltBuf and
                ' pdBufferSub match the current sweep and cycle count before any capture.
                GenerateTriangleWave(mvarSweepFrom, mvarSweepTo, mvarSweepInc, False,
                                     qst.QuasiParameters.GetFieldPolarity(qst.QuasiParameters.CurrentHead), VoltBuf)
                qst.QSTHardware.ReDimPDBuffer2(mvarAverages, mvarCycles, pdBufferSub)

                ' mvarVmtj is nullable. When it is Nothing, the comparison yields Nothing, the If
                ' treats that as False, and SetAuxBias is used.
                If Channel = 0 AndAlso mvarVmtj <> 0 Then
                    ' Applied as is in bias mode and divided by 1000 otherwise; the bias
                    ' MeasureVBias returns is kept in ActBias.
                    qst.QSTHardware.SetBias(CurChan, CSng(IIf(BiasMode, mvarVmtj, mvarVmtj / 1000)))
                    ActBias = MeasureVBias(CurChan, mvarAverages, PulserRout(CurChan))
                    If qst.QuasiParameters.CaptureBothChannels Then
                        qst.QSTHardware.SetBias(OtherChan, CSng(IIf(BiasMode, mvarVmtj, mvarVmtj / 1000)))
                        Ch2ActBias = MeasureVBias(OtherChan, mvarAverages, PulserRout(OtherChan))
                    End If
                Else
                    ActBias = SetAuxBias(CSng(IIf(BiasMode, mvarVmtj, mvarVmtj * 0.001)), BiasMode, CurChan, AuxSave,
                                         qst.Barx2G3Parameters.ResistanceGainSelect)
                    If qst.QuasiParameters.CaptureBothChannels Then
                        Ch2ActBias = SetAuxBias(CSng(IIf(BiasMode, mvarVmtj, mvarVmtj * 0.001)), BiasMode, OtherChan, AuxSave,
                                                qst.Barx2G3Parameters.ResistanceGainSelect)
                    End If
                End If
            Else
                BiasMode = VBiasMode
            End If

            For CycleIdx = 1 To mvarCycles
                If AbortTest Then Exit For

                If StressOn Then
                    Stress.RunStress2(CType(3, clsStress.StressMode))
                End If

                qst.QSTHardware.PreampABHV(True)

                If Not qst.QSTHardware.DualChanMode Then
                    ' Each cycle starts at SweepFrom. With the static option, QPSSplit also gets
                    ' the static field; with the angle option, QPSSplit sets field and angle
                    ' together.
                    If PreconFieldOption = FieldOpt.stat Then
                        If QPSSplit IsNot Nothing Then
                            QPSSplit.StaticField(1) = mvarStaticField
                        End If
                        qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarSweepFrom)
                    ElseIf QPSSplit IsNot Nothing Then
                        QPSSplit.SetFieldandAngle(mvarSweepFrom, FieldAngle, 0)
                    Else
                        qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarSweepFrom)
                    End If
                End If

                ' Resistance is measured only on cycle 1 and reused by all later cycles.
                If CycleIdx = 1 Then
                    If qst.QSTHardware.DualChanMode Then
                        ActBias = Ch2ActBias
                        ActRes = Ch2ActRes
                        MeasI = Ch2MeasI
                    Else
                        ' Takes three resistance readings, with an amplitude read after the first
                        ' and after the second. If the last reading differs from the middle one
                        ' more than the middle differs from the first, the middle reading and the
                        ' amplitude read after the first are kept. Example: 1000, 1001, 1005 give
                        ' 4 > 1, so ActRes becomes 1001 and AmpSnapshot becomes Amp1.
                        qst.QSTHardware.AdjustOffsetSmart(2, False)
                        qst.QSTHardware.SkipAutoLoGainCal = False
                        qst.Barx2G3Parameters.UseQSTADC = True
                        Res1 = MeasureQSTRes(255, CurChan, Channel)
                        qst.QSTHardware.SkipAutoLoGainCal = True
                        Amp1 = 1000000.0 * qst.QSTHardware.HReadAmp(CurChan, mvarAverages)
                        Res2 = MeasureQSTRes(255, CurChan, Channel)
                        AmpSnapshot = 1000000.0 * qst.QSTHardware.HReadAmp(CurChan, mvarAverages)
                        ActRes = MeasureQSTRes(255, CurChan, Channel)
                        If Math.Abs(ActRes - Res2) > Math.Abs(Res2 - Res1) Then
                            ActRes = Res2
                            AmpSnapshot = Amp1
                        End If
                        If BiasMode And Channel = Application.Channels.RD Then
                            MeasI = ActBias / (ActRes + PulserRout(CurChan))
                        End If

                        ' Repeats the measurement for the other channel, which overwrites
                        ' AmpSnapshot with that channel's reading.
                        If qst.QuasiParameters.CaptureBothChannels Then
                            qst.QSTHardware.AdjustOffsetSmart(2, False)
                            qst.QSTHardware.SkipAutoLoGainCal = False
                            Res1 = MeasureQSTRes(255, OtherChan, Channel)
                            qst.QSTHardware.SkipAutoLoGainCal = True
                            Amp1 = 1000000.0 * qst.QSTHardware.HReadAmp(OtherChan, mvarAverages)
                            Res2 = MeasureQSTRes(255, OtherChan, Channel)
                            AmpSnapshot = 1000000.0 * qst.QSTHardware.HReadAmp(OtherChan, mvarAverages)
                            Ch2ActRes = MeasureQSTRes(255, OtherChan, Channel)
                            If Math.Abs(Ch2ActRes - Res2) > Math.Abs(Res2 - Res1) Then
                                Ch2ActRes = Res2
                                AmpSnapshot = Amp1
                            End If
                            If BiasMode And Channel = Application.Channels.RD Then
                                Ch2MeasI = Ch2ActBias / (Ch2ActRes + PulserRout(OtherChan))
                            Else
                                Ch2MeasI = Ch2ActBias
                            End If
                        End If
                        qst.Barx2G3Parameters.UseQSTADC = OldUseQSTADC
                    End If
                End If

                ' A zero resistance becomes 0.000001 so the BiasPerRes division below stays
                ' finite.
                If ActRes = 0 Then ActRes = 0.000001

                ' Reports MeasI in current-sense mode on RD and ActBias otherwise, multiplied by
                ' 1000 and rounded to four places.
                rslt.AddResult2(myNV.iBias, Math.Round(1000 * CDbl(IIf(BiasMode And Channel = Application.Channels.RD, MeasI, ActBias)), 4), CycleIdx, False)
                rslt.AddResult2(myNV.res, Math.Round(ActRes, 5), CycleIdx, False)

                Dim MinSweep As Single = Math.Min(Math.Abs(mvarSweepFrom), Math.Abs(mvarSweepTo))

                ' Fills this cycle's F and R columns; CurvePerCycle decides later whether they
                ' stay.
                DoRunFastTransfer(rslt, CycleIdx, CShort(Setup), PulserRout, FileName)

                If qst.SystemParameters.SoftwareFieldReverse Then
                    ' MirrorTransfer swaps the halves of the column whose index equals CycleIdx.
                    MirrorTransfer(rslt.Data, CycleIdx)
                End If

                ' Rescales this cycle's two columns before CalcTransferuV. Current sense uses 1000
                ' * (ActBias / ActRes * R - ActBias); e.g. ActBias 0.05, ActRes 1000 and R 1100
                ' give 5. Voltage uses 1000 * (ActBias * R - ActBias * ActRes); e.g. 0.0001, 1000
                ' and 1050 give 5.
                If mvarTCUnit = eTCUnits.showuV Then
                    With rslt.Data
                        If BiasMode And Channel = Application.Channels.RD Then
                            BiasPerRes = ActBias / ActRes
                            For Idx = 0 To .Rows.Count - 1
                                .Rows(Idx)(2 * CycleIdx - 1) = 1000 * (Math.Abs(BiasPerRes) * CSng(.Rows(Idx)(2 * CycleIdx - 1)) - Math.Abs(ActBias))
                                .Rows(Idx)(2 * CycleIdx) = 1000 * (Math.Abs(BiasPerRes) * CSng(.Rows(Idx)(2 * CycleIdx)) - Math.Abs(ActBias))
                            Next
                        Else
                            VBiasTmp = ActBias * ActRes
                            For Idx = 0 To .Rows.Count - 1
                                .Rows(Idx)(2 * CycleIdx - 1) = CSng(1000.0 * (Math.Abs(ActBias) * CSng(.Rows(Idx)(2 * CycleIdx - 1)) - Math.Abs(VBiasTmp)))
                                .Rows(Idx)(2 * CycleIdx) = CSng(1000.0 * (Math.Abs(ActBias) * CSng(.Rows(Idx)(2 * CycleIdx)) - Math.Abs(VBiasTmp)))
                            Next
                        End If
                    End With
                    CalcTransferuV(rslt, ActBias, ActRes, CycleIdx)
                Else
                    CalcTransferOhm(rslt, ActBias, ActRes, CycleIdx)
                End If

                If CurvePerCycle Then
                    ' Cycle n plots columns 2n - 1 and 2n.
                    Dim CurveCol As Integer = 2 * (CycleIdx - 1)
                    RaiseNewDataAvailable(colResults.Count, CurveCol + 1, -1, CurveCol)
                    RaiseNewDataAvailable(colResults.Count, 1 + CurveCol + 1, -1, CurveCol + 1)
                End If

                ' Progress is the fraction of cycles done; for example, 2 of 4 gives 0.5.
                QSTProgress(Me) = CycleIdx / mvarCycles
            Next

            rslt.AddStressParameters(PreConditioning, PreConditioning.ID)
            rslt.AddStressParameters(Stress, Stress.ID)

            If Not qst.QSTHardware.DualChanMode Then
                ' With the static option, the axis control and static field are restored and the
                ' field returns to SweepFrom at angle 0. Otherwise only the saved angle is put
                ' back.
                If QPSSplit IsNot Nothing Then
                    If PreconFieldOption = FieldOpt.stat Then
                        QPSSplit.AxisControl(1) = OldAxisControl
                        QPSSplit.StaticField(1) = OldStaticField
                        QPSSplit.SetFieldandAngle(mvarSweepFrom, 0, 0)
                    Else
                        QPSSplit.SetFieldAngle(OldAngle(0), OldAngle(1))
                    End If
                Else
                    qst.QSTHardware.SetField(0, OldField)
                End If
            End If

            ' An abort skips averaging, statistics and logging, but still restores the hardware
            ' state.
            If AbortTest Then GoTo RestoreSettings

            ' Each row's columns 1 and 2 become the mean over all cycles; with 2 cycles, F1
            ' becomes (F1 + F2) / 2. Columns from index 3 onward are then removed.
            If Not CurvePerCycle Then
                For Each row As DataRow In rslt.Data.Rows
                    Dim ColIdx As Integer = 3
                    For Idx = 2 To Cycles
                        row(1) = CSng(row(1)) + CSng(row(ColIdx))
                        row(2) = CSng(row(2)) + CSng(row(ColIdx + 1))
                        ColIdx += 2
                    Next
                    row(1) = CSng(row(1)) / Cycles
                    row(2) = CSng(row(2)) / Cycles
                Next

                Do While rslt.Data.Columns.Count > 3
                    rslt.Data.Columns.RemoveAt(3)
                Loop

                RaiseNewDataAvailable(colResults.Count, 1, -1, 0)
                RaiseNewDataAvailable(colResults.Count, 2, -1, 1)
            End If

            ' Statistics, normalization and grading use the final table, then listeners are told
            ' that results and info are ready.
            rslt.CalcStats2(False, 1)
            qst.Normalization.AddResultforRecordNET2(TestID, Setup, "", rslt)
            qst.GradingParameters.GradeTestNet2(Me, 0)
            rslt.AddInfo2(Me, SWatch.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewResultsAvailable(0)
            RaiseNewInfoAvailable()

            ' Results are logged only when the run finished and production mode is off.
            If Not AbortTest AndAlso Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults2(Me, 0, 1, 1, True)
            End If

RestoreSettings:
            ' Outside DualChanMode only: stress mode 2 runs for both sets, the sense mode and
            ' biases return to their saved values, and the field returns to the default field.
            If Not qst.QSTHardware.DualChanMode Then
                If StressOn Then
                    Stress.RunStress2(CType(2, clsStress.StressMode))
                    PreConditioning.RunStress2(CType(2, clsStress.StressMode))
                    StressOn = False
                End If

                If Channel = 0 Then
                    If OldCurrentSense <> Pulsers(CurChan).CurrentSenseMode Then
                        GVBiasMode(OldCurrentSense)
                    End If
                    If mvarVmtj <> 0 Then
                        qst.QSTHardware.SetBias(CurChan, OldBias(CurChan))
                        If qst.QuasiParameters.CaptureBothChannels Then
                            qst.QSTHardware.SetBias(OtherChan, OldBias(OtherChan))
                        End If
                    End If
                    ReaderTestFloatOthers(False, AuxSave, VBiasMode)
                Else
                    RestoreChannelParams(AuxSave)
                End If

                qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, qst.SystemParameters.DefaultField)
            End If

            ' Dual-channel mode is put back here on both the normal and the aborted path.
            qst.QSTHardware.DualChanMode = OldDualChanMode

        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            qst.QSTHardware.SkipAutoLoGainCal = OldSkipAutoLoGainCal
            qst.Barx2G3Parameters.UseQSTADC = OldUseQSTADC
            qst.QSTHardware.SkipFieldinAdjustoffset = False
            qst.QSTHardware.SensorsEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds a pulse-field map. For each pulse amplitude in PulseSweepList and each field in
    ''' FieldSweepList, it sets the field, fires one pulse and optionally removes the field. It then
    ''' stores pulse, field and measured resistance in one row. Bias, field and LoGain/ADC settings
    ''' are saved before the Try and restored in Finally. After each pulse row, the field goes to 0
    ''' for MagnetCoolDownTime.
    ''' </summary>
    Public Overloads Overrides Sub RunTest()
        '----------------------
        Dim SWatch As New CStopWatchMM
        Dim rslt As New ResultNet
        Dim CurChan, ChanIDX As Short
        Dim StressOn As Boolean
        Dim OldBiasMode() As Single = {0, 0}
        Dim OldStatField As Single
        Dim OldCh2BiasMode As Boolean
        Dim currMeasI As Boolean
        Dim TestWatch As New CStopWatchMM
        Dim LoGainCalFlag As Boolean
        Dim BiasVolt(1), OldField As Single
        Dim VoltageBiases As New clsBias
        Dim OldUseQSTADC As Boolean
        '-----------

        'record the original bias values in order to reapply after the test

        Dim RowIdx As Short

        ' Any MRChannel other than 0 or 1 leaves CurChan and ChanIDX both 0.
        Select Case qst.QSTHardware.MRChannel
            Case 0
                CurChan = 0
                ChanIDX = 1
            Case 1
                CurChan = 1
                ChanIDX = 0
        End Select

        ' The biases saved here are set back in Finally, followed by VoltageBiases.Restore.
        With VoltageBiases
            .InitNSave(clsBias.eDevices.Def)
            BiasVolt(CurChan) = .GetBias(CurChan)
            If IsMultiPulsers Then BiasVolt(ChanIDX) = .GetBias(ChanIDX)
        End With

        'record the orril F1 if pg bias values in order to reapply alter the test
        If Not QPSSplit Is Nothing Then
            OldField = QPSSplit.GetField
        Else
            OldField = qst.QSTHardware.GetField(0)
        End If
        ' Saved sense mode. If it was off, GVBiasMode(True) is applied for the run and
        ' GVBiasMode(False) in Finally.
        currMeasI = Pulsers(CurChan).CurrentSenseMode

        OldUseQSTADC = qst.Barx2G3Parameters.UseQSTADC
        LoGainCalFlag = qst.QSTHardware.SkipAutoLoGainCal
        Try
            If qst.OptionsParameters.AutoClearResults Then ClearResults()
            qst.Normalization.GetAdaptParam2(TestID, Setup, "", 0)
            SWatch.Reset()
            colResults.Insert(0, rslt)
            With rslt.Data.Columns
                .Clear()

                ' Columns 0, 1 and 2 hold the pulse amplitude, field and resistance for each grid
                ' point.
                .Add("Pulse Amp (mV)", GetType(Single))

                .Add("Field (Oe)", GetType(Single))

                .Add("Resistance (Ohm)", GetType(Single))
            End With

            AbortTest = qst.QuasiParameters.AbortTest

            qst.Barx2G3Parameters.UseQSTADC = True      'skip autoLOgain cal
            qst.QSTHardware.SkipAutoLoGainCal = False

            ' Only Stress is used here, running mode 1 and mode 3 before measuring and mode 2
            ' after a normal finish.
            StressOn = Stress.HasEnabledStressItems

            If StressOn Then
                Stress.RunStress2(CType(1, clsStress.StressMode))
            End If

            rslt.AddParameters(colParameters)

            If StressOn Then
                'run UnStress
                Stress.RunStress2(CType(3, clsStress.StressMode))
            End If

            If Not currMeasI Then GVBiasMode(True)

            VoltageBiases.SetBias(CurChan, mvarReadBias)
            If IsMultiPulsers Then VoltageBiases.SetBias(ChanIDX, mvarReadBias)

            'get user sweep field list

            Dim TestVals() As String = Split(mvarFieldSweepList, ";")
            Dim FirstField As Single
            Dim LastField As Single
            Dim FieldIncrement As Single

            ' Only the first three entries are read; missing ones stay 0 and extra ones are
            ' ignored. A zero increment makes the count below infinite, and CInt then throws,
            ' which ends the run in Catch.
            For Idx As Integer = 0 To UBound(TestVals)
                If Idx = 0 Then FirstField = CSng(TestVals(0))
                If Idx = 1 Then LastField = CSng(TestVals(1))
                If Idx = 2 Then FieldIncrement = CSng(TestVals(2))
            Next

            ' Example: -100;100;10 gives CInt(200 / 10) + 1 = 21 fields: -100, -90, and so on up
            ' to 100.
            Dim NumHVals As Integer = CInt((LastField - FirstField) / FieldIncrement) + 1
            Dim HValsBuf(NumHVals - 1) As Single
            For Idx As Integer = 0 To UBound(HValsBuf)
                HValsBuf(Idx) = FirstField + (Idx * FieldIncrement)
            Next

            TestVals = Split(mvarPulseSweepList, ";")
            Dim FirstPulseAmp As Single
            Dim LastPulseAmp As Single
            Dim PulseAmpIncrement As Single

            For Idx As Integer = 0 To UBound(TestVals)
                If Idx = 0 Then FirstPulseAmp = CSng(TestVals(0))
                If Idx = 1 Then LastPulseAmp = CSng(TestVals(1))
                If Idx = 2 Then PulseAmpIncrement = CSng(TestVals(2))
            Next

            Dim NumIVals As Integer = CInt((LastPulseAmp - FirstPulseAmp) / PulseAmpIncrement) + 1
            Dim PulseAmpBuf(NumIVals - 1) As Single
            For Idx As Integer = 0 To UBound(PulseAmpBuf)
                PulseAmpBuf(Idx) = FirstPulseAmp + (Idx * PulseAmpIncrement)
            Next
            ' One row per pair: 21 pulse amplitudes and 21 fields give TotCnt 440, i.e. 441 rows.
            ' The product has to fit in Short.
            Dim TotCnt As Short = CShort(NumIVals * NumHVals - 1)
            For Idx As Short = 0 To TotCnt
                rslt.Data.Rows.Add(0)
            Next
            TestWatch.Reset()

            Dim PulserRouts() As Single = {0, 0, 0}
            Dim iBiasHVals() As Single = {0, 0, 0}

            qst.QSTHardware.SkipAutoLoGainCal = False
            ' SkipAutoLoGainCal is off for this first bias-and-current measurement and on for
            ' every later reading.
            VoltageBiases.MeasureI_mA(CurChan, mvarAverages, mvarReadBias)            'set IB and take a reading with VRes
            qst.QSTHardware.SkipAutoLoGainCal = True

            'only needed to get Rc
            PulserRouts(0) = VoltageBiases.MeasureR_ohm(CurChan, mvarAverages, clsBias.eDevices.Def)      'get RC after above setup

            ' Column 2 starts at 0 in every row. Rows an abort leaves unmeasured keep 0, the value
            ' marked below as DataValueToIgnore.
            For Each dRow As DataRow In rslt.Data.Rows
                dRow(2) = 0
            Next

            Dim CoolWatch As New CStopWatchMM
            ' Resistance grid indexed by pulse amplitude and field index.
            Dim CBin(UBound(PulseAmpBuf), UBound(HValsBuf), 0) As Single

            ' Starting at -1 makes the first increment point at row 0.
            RowIdx = -1

            ' Pulse amplitude is the outer loop, so rows come in blocks of one amplitude across
            ' all fields.
            For LoIdx As Integer = 0 To UBound(PulseAmpBuf)

                AbortTest = qst.QuasiParameters.AbortTest
                If AbortTest Then Exit For
                Dim PulseHi As Single = PulseAmpBuf(LoIdx)

                If mvarResetEachPulse Then
                    ResetMTJ(CurChan)
                End If

                For HiIdx As Integer = 0 To UBound(HValsBuf)
                    AbortTest = qst.QuasiParameters.AbortTest
                    If AbortTest Then Exit For

                    ' RowIdx equals LoIdx times the number of fields plus HiIdx; for example,
                    ' amplitude 1 and field 3 with 21 fields is row 24.
                    RowIdx += 1

                    Dim row As DataRow = rslt.Data.Rows(RowIdx)

                    If mvarResetEachField Then
                        ResetMTJ(CurChan)
                    End If

                    Dim Hint As Single = HValsBuf(HiIdx)

                    If Not QPSSplit Is Nothing Then
                        QPSSplit.SetField(Hint)
                    Else
                        qst.QSTHardware.SetField(0, Hint)
                    End If

                    ' The pulse is fired with the field on, and the resistance is read after it.
                    DoPulse(CurChan, PulseHi, mvarPulseWidth)

                    If mvarFieldOffDuringRead Then
                        If Not QPSSplit Is Nothing Then
                            QPSSplit.SetField(0)
                        Else
                            qst.QSTHardware.SetField(0, 0)
                        End If
                    End If

                    Dim resis As Single = VoltageBiases.MeasureR_ohm(CurChan, mvarAverages, clsBias.eDevices.Def)
                    CBin(LoIdx, HiIdx, 0) = resis
                    row.Item(0) = PulseHi
                    row.Item(1) = Hint
                    row.Item(2) = resis
                Next
                ' After each amplitude's full row of fields, the field is set to 0 and the loop
                ' waits MagnetCoolDownTime, pumping events, unless aborted.
                If Not QPSSplit Is Nothing Then
                    QPSSplit.SetField(0)
                Else
                    qst.QSTHardware.SetField(0, 0)
                End If
                CoolWatch.Restart()
                Do While (CoolWatch.ElapsedTimems() < mvarMagnetCoolDownTime And Not AbortTest)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                ' Fraction of grid points done; for example, 21 of 441 after the first amplitude.
                QSTProgress(Me) = (1.0F * (RowIdx + 1)) / ((UBound(PulseAmpBuf) + 1) * (UBound(HValsBuf) + 1))
            Next

            RowIdx += 1
            ' Reports the data as a block of pulse-amplitude count by field count.
            RaiseNewDataAvailable(colResults.Count, 1, UBound(PulseAmpBuf) + 1, UBound(HValsBuf) + 1)

            ' Zero resistances, including rows an abort left at 0, are marked as the value to
            ' ignore before statistics run.
            rslt.DataValueToIgnore = 0
            rslt.UseAllDataValues = False

            rslt.CalcStats2(False, 1)

            qst.Normalization.AddResultforRecordNET2(TestID, Setup, "", rslt)
            qst.GradingParameters.GradeTestNet2(Me, 0)
            rslt.AddInfo2(Me, SWatch.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewResultsAvailable(0)
            RaiseNewInfoAvailable()

            ' Not applies after Is, so this reads DBptr IsNot Nothing. Results are logged only
            ' after a run that was not aborted, with a database set and production mode off.
            If Not AbortTest And Not DBptr Is Nothing And Not qst.QuasiParameters.ProductionMode Then      'only save if user didnt abort
                qst.QuasiParameters.LogResults2(Me, 0, 1, 1, True)
            End If

            If StressOn Then
                Stress.RunStress2(CType(2, clsStress.StressMode))
            End If


        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' Runs on every path, including exceptions: the ADC and LoGain flags, sense mode, both
            ' biases and the field go back to their saved values.
            qst.Barx2G3Parameters.UseQSTADC = OldUseQSTADC
            qst.QSTHardware.SkipAutoLoGainCal = LoGainCalFlag

            'restore the original bias values

            If Not currMeasI Then GVBiasMode(False)
            VoltageBiases.SetBias(CurChan, BiasVolt(CurChan))
            If IsMultiPulsers Then VoltageBiases.SetBias(ChanIDX, BiasVolt(ChanIDX))
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(OldField)
            Else
                qst.QSTHardware.SetField(0, OldField)
            End If

            VoltageBiases.Restore()

        End Try
    End Sub
    ''' <summary>
    ''' Points this test and its stress, preconditioning and chart settings at the same database. It
    ''' also tells each one the owning TestID and Setup, which later Store and Restore calls key on.
    ''' </summary>
    Public Overloads Overrides Sub SetDBase(ByRef NewDBase As String,
                                   Optional ByRef voidParam As Object = Nothing)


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

    Public Function TCUnitStr(ByVal showopt As Object) As String
        ' Index 0 is uV and 1 is Ohm, the eTCUnits order.
        Dim Names() As String = {"uV", "Ohm"}
        TCUnitStr = Names(CInt(showopt))
    End Function

    ''' <summary>
    ''' Values used by PreconFieldOption and named by PreconString in the same order.
    ''' </summary>
    Public Enum FieldOpt As Byte
        stat = 0
        angle = 1
    End Enum

    ''' <summary>
    ''' Swaps the upper half of one column with the lower half row by row, keeping the order within
    ''' each half: with 4 rows, row 0 swaps with row 2 and row 1 with row 3. With 5 rows the middle
    ''' row takes part twice, and the original rows end in the order 2, 3, 4, 1, 0.
    ''' </summary>
    Private Sub MirrorTransfer(ByRef RsltData As Data.DataTable, ByVal DataColumnIDX As Short)
        Dim LowRow As Integer = 0
        Dim tmp As Object

        For HighRow As Integer = RsltData.Rows.Count \ 2 To RsltData.Rows.Count - 1
            tmp = RsltData.Rows(LowRow)(DataColumnIDX)
            RsltData.Rows(LowRow)(DataColumnIDX) = RsltData.Rows(HighRow)(DataColumnIDX)
            RsltData.Rows(HighRow)(DataColumnIDX) = tmp
            LowRow += 1
        Next

    End Sub

    ''' <summary>
    ''' Result name strings used as AddResult2 keys and registered by RestoreParameters. The seven
    ''' unit-dependent ones start with Ohm labels and are rewritten by UpdateResultUnits; the rest
    ''' keep their units.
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

#End Region

End Class
