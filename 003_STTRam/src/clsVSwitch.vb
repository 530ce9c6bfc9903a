' Runs a pulse-voltage switching test on the MR channel. Each cycle applies a reset field,
' measures a baseline resistance, then steps the pulse amplitude from SweepFrom to SweepTo, firing
' pulses through DoPulse and reading the resistance after each step until it crosses a TMR-scaled
' threshold; a second sweep then looks for the return crossing. RunTest writes one resistance
' column per cycle and per-cycle results, named by the shared NV instance, into a new ResultNet at
' the head of colResults, then grades, records and logs it. Settings live in backing fields
' checked by the property setters and are saved and loaded per Setup in the STT_VSwitch table,
' over the connection SetDBase supplies.
Imports Quasi97.CurrentApplication
Imports STTPulserLib.clsPulser
Imports Quasi97
Imports QPSSplitLib
Public Class clsVSwitch
    Inherits clsQSTTestNET

    Private DBptr As OleDb.OleDbConnection
    ''' <summary>
    ''' Prefix passed to ExceptionHandler along with each method name.
    ''' </summary>
    Private Const ERRModID As String = "clsVSwitch: "
    ''' <summary>
    ''' Used by RemoveRecord and CheckRecords; the SQL in RestoreParameters and StoreParameters
    ''' spells the same table name out.
    ''' </summary>
    Private Const MainTableName As String = "STT_VSwitch"

    ''' <summary>
    ''' Display names of the per-cycle results. The one shared instance myNV both registers them in
    ''' the constructor and keys every AddResult in RunTest, so editing a string here renames the
    ''' result in both places.
    ''' </summary>
    Public Class NV
        ''' <summary>
        ''' R0 is read after the reset field. R1 is the first reading at or below the low threshold
        ''' in the first sweep, or a reading after a negative reset when there was none. R2 is the
        ''' first reading at or above the high threshold in the second sweep.
        ''' </summary>
        Public R0 As String = "R0 (Ohm)"
        Public R1 As String = "R1 (Ohm)"
        Public R2 As String = "R2 (Ohm)"
        ''' <summary>
        ''' RL and RH hold the pulse amplitudes at which the R1 and R2 crossings were found.
        ''' </summary>
        Public RL As String = "RL Switch Voltage (mV)"
        Public RH As String = "RH Switch Voltage (mV)"
        ''' <summary>
        ''' Reported as R0/(1+TMR*RThreshold/100) and R1*(1+TMR*RThreshold/100), the same limits the
        ''' sweeps test against.
        ''' </summary>
        Public RLThresh As String = "Rl Threshold (Ohm)"
        Public RHThresh As String = "Rh Threshold (Ohm)"
    End Class
    ''' <summary>
    ''' RunTest calls RunStress with stage 1 and 3 before the sweeps and stage 2 after a run that
    ''' reaches its end; SetDBase, StoreParameters, RestoreParameters and RemoveRecord carry its
    ''' database record along with this test's.
    ''' </summary>
    Public Stress As New clsStress With {.ID = "Stress"}
    ''' <summary>
    ''' Saved and restored under this test's TestID and Setup.
    ''' </summary>
    Public TestChartOptions As New ChartOptions With {.GoodXIncrement = 1.0!, _
                .GoodYIncrement = 10.0!}

    ''' <summary>
    ''' Formats PulsePolarity for display and is passed to that parameter in the constructor.
    ''' RunTest reads the index as a sweep plan: 0 and 1 run both sweeps, 2 and 3 only the first, 4
    ''' and 5 only the second. An index outside 0 to 5 makes the array lookup throw.
    ''' </summary>
    Public Function PulsePolStr(ByVal ppol As Object) As String
        Dim polStrings() As String = {"Start Negative", "Start Positive", _
                                        "Negative Pulse Only:RH -> RL", _
                                        "Positive Pulse Only:RH -> RL", _
                                        "Negative Pulse Only:RL -> RH", _
                                        "Positive Pulse Only:RL -> RH"}
        Return polStrings(CInt(ppol))
    End Function

    ''' <summary>
    ''' Fires one train of mvarPulses pulses of width mvarPulseWidth at pulselevel on chan and
    ''' blocks until the pulser stops running or AbortTest is set. Errors go to ExceptionHandler
    ''' instead of propagating, so RunTest goes on to its resistance read.
    ''' </summary>
    Public Sub DoPulse(ByRef chan As Short, ByRef pulselevel As Single, Optional ByRef SecondRun As Boolean = False)
        Dim psweepmode As Short
        Dim SW1 As New CStopWatchMM
        Dim SW2 As New CStopWatchMM
        Try
            psweepmode = Pulsers(chan).TestMode
            ' Any sequence still running is aborted before the phase width, mode, repetitions and
            ' pattern are changed.
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = mvarPulseWidth
            Pulsers(chan).TestMode = 3
            Pulsers(chan).Repeatitions = mvarPulses
            ' The pulse level is the second of four phase values; the other three are zero.
            Pulsers(chan).SetPhasePattern(0.0!, pulselevel, 0.0!, 0.0!)
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).StartSequence()
            ' Every wait here is the pulse width in microseconds divided by 1000: one width before
            ' polling, four after the run ends, one more after returning to TestMode 1.
            SW1.Wait(mvarPulseWidth / 1000)
            While Pulsers(chan).CheckRunStatus() And Not AbortTest
                ' The UI is pumped only when width*pulses/1000 exceeds 100; 200 us times 1000
                ' pulses gives 200 and pumps, while 1 us times 1000 gives 1 and polls tightly.
                If mvarPulseWidth * mvarPulses / 1000.0 > 100 Then System.Windows.Forms.Application.DoEvents()
            End While
            SW1.Wait(mvarPulseWidth * 4 / 1000)
            Pulsers(chan).TestMode = 1
            SW1.Wait(mvarPulseWidth / 1000)
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Registers each setting as a clsTestParam with its label, property name and type. Field
    ''' initializers have run by this point, so GetType on a current value gives its type. The
    ''' nullable settings name Nullable(Of Single) outright, because GetType on a Nullable value
    ''' reports Single, or fails when it holds Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            colParameters.Add _
                (New clsTestParam("Reset Field (Oe)", "ResetField", Me, ResetField.GetType, True, True))

            colParameters.Add _
                (New clsTestParam("V Bias (mV)", "VBias", Me, GetType(Nullable(Of Single)), True, True))
            colParameters.Add _
                (New clsTestParam("Sweep From (mV)", "SweepFrom", Me, SweepFrom.GetType, True, True))
            colParameters.Add _
                (New clsTestParam("Sweep To (mV)", "SweepTo", Me, SweepTo.GetType, True, True))
            colParameters.Add _
                (New clsTestParam("Sweep Inc (mV)", "SweepIncrement", Me, SweepIncrement.GetType, True, True))

            colParameters.Add _
                (New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True, True))
            colParameters.Add _
                (New clsTestParam("Pulses", "Pulses", Me, Pulses.GetType, True, True))
            colParameters.Add _
                (New clsTestParam("Average", "Averages", Me, Averages.GetType))
            ' TMR and HBias accept a blank value; VBias has a nullable type but no AllowNull here.
            colParameters.Add _
                (New clsTestParam("TMR", "TMR", Me, GetType(Nullable(Of Single)), True, True) With {.AllowNull = True})
            colParameters.Add _
                (New clsTestParam("H Bias (Oe)", "HBias", Me, GetType(Nullable(Of Single)), True, True) With {.AllowNull = True})
            colParameters.Add _
                (New clsTestParam("H Assist (Oe)", "HAssist", Me, HAssist.GetType, True, True))

            ' PulsePolStr is passed as the formatter, so the numeric polarity is shown as its
            ' text.
            colParameters.Add _
                (New clsTestParam("Pulse Polarity", "PulsePolarity", Me, PulsePolarity.GetType, _
                                                                    , , , AddressOf PulsePolStr))
            colParameters.Add _
                (New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType))

            ' With no DefaultParamSet the nullable parameters are not registered with it.
            If DefaultParamSet IsNot Nothing Then DefaultParamSet.RegisterNullableParams(colParameters)

            ' Registers the result names held in the shared NV instance.
            RegisterResults(myNV)
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Returned by TestID, so every instance reports the same ID.
    ''' </summary>
    Public Shared SharedTestID As String = "V-Switch"
    Public Shared myNV As New NV

    ''' <summary>
    ''' Picks each stored result's base colour from VividColors, wrapping when there are more
    ''' results than colours. Columns within one result keep the first two packed HLS components and
    ''' vary only the low one, so its cycles differ in shade; every series gets LineType 9.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        Try
            Dim r0 As Byte
            Dim g0 As Byte
            Dim b0 As Byte
            Dim r1 As Byte
            Dim g1 As Byte
            Dim b1 As Byte
            Dim i As System.Drawing.Color
            Dim I2 As UInt32

            i = VividColors(Ridx Mod VividColors.Length)
            I2 = modMain.RGBtoHLS(CUInt(i.ToArgb() And CLng(Not (&HFF000000UI))))
            r0 = I2 >> 16 And &HFF
            g0 = I2 >> 8 And &HFF
            b0 = I2 And &HFF
            ' Ridx counts from the oldest result because RunTest inserts each new result at index
            ' 0; Ridx 0 (no result set) takes this test's Cycles. The low byte of the HLS value is
            ' spread over the cycles: with 208 and 4 cycles, column 2 gets 48 + 2*(160/4) = 128.
            b1 = 48 + dataColIDX * ((b0 - 48) / CInt(If(Ridx > 0 And Ridx <= colResults.Count, Me.colResults(Me.colResults.Count - (Ridx)).GetParameter("Cycles"), mvarCycles)))
            r1 = r0
            g1 = g0
            cl = Color.FromArgb(&HFF000000 Or modMain.HLStoRGB(r1, g1, b1))
            LineType = 9
        Catch ex As Exception
            ExceptionHandler("GetSeriesColor", ex, ERRModID)
        End Try
    End Sub

#Region " Declarations "
    ''' <summary>
    ''' Passed straight to SetBias on the MR channel, and on the other channel when there are
    ''' multiple pulsers; Nothing is allowed.
    ''' </summary>
    Private mvarVBias As Nullable(Of Single) = 20.0F
    Private mvarAverages As Short = 10
    Private mvarPulses As Short = 1
    Private mvarResetField As Single = 300.0F
    ''' <summary>
    ''' The amplitude sweep runs from mvarStartingV (SweepFrom) to mvarStopV (SweepTo) in steps of
    ''' mvarVInc (SweepIncrement), all in mV.
    ''' </summary>
    Private mvarStartingV As Single = 100.0F
    ''' <summary>
    ''' Pulse voltage level
    ''' </summary>
    Private mvarStopV As Single = 500.0F
    Private mvarVInc As Single = 10.0F
    ''' <summary>
    ''' Pulse width in microseconds, bounded by the MR channel pulser's limits.
    ''' </summary>
    Private mvarPulseWidth As Single = 1.0F
    Private mvarHBias As Nullable(Of Single) = 0.0F
    Private mvarCycles As Integer = 1
    Private mvarHAssist As Single = 0.0F
    ''' <summary>
    ''' Only saved and restored in this class.
    ''' </summary>
    Public ReportPercentile As Single

    Public Property HAssist() As Single
        Get
            HAssist = mvarHAssist
        End Get
        Set(ByVal Value As Single)
            ' When ValidateItem rejects the value, the old one stays; the field limits come from
            ' the QST hardware.
            If ValidateItem(Value, TestID & ": HAssist", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then mvarHAssist = Value
        End Set
    End Property

#End Region

    Public Overrides Property Cycles() As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1 to 100 are dropped without a message; the limit also bounds the
            ' C2.. result columns RunTest adds.
            If Value < 1 Or Value > 100 Then Exit Property
            mvarCycles = Value
        End Set
    End Property

    Public Property HBias() As Nullable(Of Single)
        Get
            Return mvarHBias
        End Get
        Set(ByVal Value As Nullable(Of Single))
            ' Nothing is stored without a check; a number must lie within the hardware field
            ' range.
            If Value.HasValue Then
                If Not ValidateItem(Value.Value, TestID & ": HBias", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then Exit Property
            End If
            mvarHBias = Value
        End Set
    End Property

    Public Property PulseWidth() As Single
        Get
            PulseWidth = mvarPulseWidth
        End Get
        Set(ByVal Value As Single)
            ' The limits come from the pulser on the MR channel, so Pulsers must already hold that
            ' channel when this is set.
            If ValidateItem(Value, TestID & "." & UserName & " : PulseWidth", _
                                Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth(), Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth()) Then mvarPulseWidth = Value
        End Set
    End Property


    Public Property ResetField() As Single
        Get
            ResetField = mvarResetField
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, TestID & ": ResetField", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then mvarResetField = Value
        End Set
    End Property


    Public Property SweepFrom() As Single
        Get
            SweepFrom = mvarStartingV
        End Get
        Set(ByVal Value As Single)
            ' Each bound is checked alone against 10 to 2000 mV.
            If ValidateItem(Value, "BiasSweepFrom", 10.0!, 2000.0!) Then mvarStartingV = Value
        End Set
    End Property

    Public Property SweepTo() As Single
        Get
            SweepTo = mvarStopV
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, "BiasSweepTO", 10.0!, 2000.0!) Then mvarStopV = Value
        End Set
    End Property


    Public Property SweepIncrement() As Single
        Get
            SweepIncrement = mvarVInc
        End Get
        Set(ByVal Value As Single)
            ' The step sets the number of rows: the row count in RunTest grows with
            ' (SweepTo-SweepFrom)/SweepIncrement.
            If ValidateItem(Value, "BiasSweepIncrement", 1.0!, 1000.0!) Then mvarVInc = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of further rows measured after the crossing row when StopOnThreshold is set:
    ''' detection leaves iswitch at 1, and the sweep ends once it reaches 1+ExtraSteps.
    ''' </summary>
    Public Property ExtraSteps() As Short = 1

    ''' <summary>
    ''' TMR multiplies ResistanceThreshold in every threshold; it has no range check and may be
    ''' Nothing.
    ''' </summary>
    Private lTMR As Nullable(Of Single) = 0.5F

    Public Property TMR() As Nullable(Of Single)
        Get
            Return lTMR
        End Get
        Set(ByVal Value As Nullable(Of Single))
            lTMR = Value
        End Set
    End Property

    ''' <summary>
    ''' Percent of TMR that sets the threshold factor 1+TMR*RThreshold/100; with TMR 0.5 and 50 the
    ''' factor is 1.25.
    ''' </summary>
    Public Property ResistanceThreshold() As Single = 50

    ''' <summary>
    ''' When True, pulsing stops at the crossing and the sweep ends ExtraSteps rows later; when
    ''' False every step is pulsed and the sweep runs to SweepTo.
    ''' </summary>
    Public Property StopOnThreshold() As Boolean = True

    ''' <summary>
    ''' Not range-checked here; the value is the index PulsePolStr and RunTest read.
    ''' </summary>
    Public Property PulsePolarity() As Short = 0

    Public Property VBias() As Nullable(Of Single)
        Get
            Return mvarVBias
        End Get
        Set(ByVal Value As Nullable(Of Single))
            ' Nothing is stored directly; a number must lie in 10 to 1000 mV.
            If Not Value.HasValue Then
                mvarVBias = Value
            ElseIf ValidateItem(Value.Value, "VBias", 10.0!, 1000.0!) Then
                mvarVBias = Value
            End If
        End Set
    End Property

    Public Property Averages() As Short
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Short)
            ' Readings averaged per MeasureQSTRes and MeasureQSTIBias call, limited to 10 to 255.
            If ValidateItem(Value, "Averages", 10S, 255S) Then mvarAverages = Value
        End Set
    End Property

    Public Property Pulses() As Short
        Get
            Pulses = mvarPulses
        End Get
        Set(ByVal Value As Short)
            ' Pulses per DoPulse train, 1 to 1000.
            If ValidateItem(Of Short)(Value, "Pulses", 1, 1000) Then mvarPulses = Value
        End Set
    End Property

    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            ' True only when QST hardware is present but the Barx2G3 or the pulser is missing;
            ' without QST hardware this is False.
            Return qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property

    ''' <summary>
    ''' Runs every cycle's sweeps, then computes stats, grades, records and logs. Bias, field, ADC
    ''' choice and bias mode are saved before the Try and put back in Finally, even after an error
    ''' or abort.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim ch0 As Short
        Dim ch1 As Short
        Dim icount As Short
        Dim conditioningcount As Short
        Dim curBias As Single
        Dim icount1 As Short
        Dim iresult1 As Short
        Dim PV As Single
        Dim DCSweepDone As Boolean
        Dim SWTotal As New CStopWatchMM
        Dim tReturn As New ResultNet
        Dim SW1 As CStopWatchMM
        Dim dData As Single
        Dim HiResVal() As Single
        Dim SwitchVals() As Single
        Dim savedChans(1) As Single
        Dim UseField As Single
        Dim CurrentSenseMode As Boolean
        Dim SaveBarxAdc As Boolean

        SW1 = New CStopWatchMM

        ' ch0 is the MR channel and ch1 the other one; any other MRChannel leaves both at 0.
        Select Case qst.QSTHardware.MRChannel
            Case &H0S
                ch0 = 0S
                ch1 = 1S
            Case &H1S
                ch0 = 1S
                ch1 = 0S
        End Select

        ' Read biases are saved so Finally can restore them; ch1 is saved only with multiple
        ' pulsers, matching the SetBias calls.
        savedChans(ch0) = qst.QSTHardware.GetReadBias(ch0)
        If IsMultiPulsers Then savedChans(ch1) = qst.QSTHardware.GetReadBias(ch1)

        ' QPSSplit is used for the field whenever present, else hardware field 0; every later
        ' SetField makes the same choice, so the restore uses the source that was read.
        If QPSSplit IsNot Nothing Then
            UseField = QPSSplit.GetField()
        Else
            UseField = qst.QSTHardware.GetField(0S)
        End If
        CurrentSenseMode = Pulsers(ch0).CurrentSenseMode
        SaveBarxAdc = qst.Barx2G3Parameters.UseQSTADC

        Try
            If qst.OptionsParameters.AutoClearResults Then ClearResults(False)
            qst.Normalization.GetAdaptParam(TestID, Setup)
            SWTotal.Reset()
            ' New results go to index 0, so colResults runs newest first; GetSeriesColor and
            ' RaiseNewResultsAvailable({0}) rely on this order.
            colResults.Insert(0, tReturn)
            With tReturn.Data.Columns
                .Clear()
                ' Column 0 holds the pulse amplitude, column 1 the first cycle and column ic cycle
                ' ic, which is why rows are written through .Item(ic).
                .Add("Pulse Amp (mV)", GetType(System.Single))
                .Add("Resistance (Ohm)", GetType(System.Single))
            End With
            AbortTest = qst.QuasiParameters.AbortTest
            ' The QST ADC is forced on for the run and SaveBarxAdc restores it.
            qst.Barx2G3Parameters.UseQSTADC = True
            qst.QSTHardware.SkipAutoLoGainCal = False

            Dim PRstress As Boolean = Me.Stress.HasEnabledStressItems
            Dim iswitch As Short

            If PRstress Then Me.Stress.RunStress(1)

            tReturn.AddParameters(colParameters)

            If PRstress Then Me.Stress.RunStress(3)

            With tReturn.Results.Columns
                ' Cycles 2 and up each get a C<n> column in both Results and Data; a single cycle
                ' adds none.
                For i As Short = 2 To mvarCycles
                    Dim cName As String = "C" & i.ToString & " (Ohm)"
                    .Add(cName, GetType(Single))
                    tReturn.Data.Columns.Add(cName, GetType(Single))
                Next
            End With

            ' Voltage bias mode is entered only when the pulser is not in current sense mode, and
            ' Finally leaves it under the same condition.
            If CurrentSenseMode = False Then GVBiasMode(True)
            qst.QSTHardware.SetBias(ch0, mvarVBias)
            If IsMultiPulsers Then qst.QSTHardware.SetBias(ch1, mvarVBias)
            ' Polarities 0 and 1 need room for two sweeps: with 100 to 500 mV in 10 mV steps, PV =
            ' 8+2*40 = 88 rows and the second sweep starts after row 44. Single-sweep modes get
            ' 8+40 = 48 rows and start the second sweep at row 2.
            If Me.PulsePolarity <= 1 Then
                PV = CInt(8 + 2 * (mvarStopV - mvarStartingV) / mvarVInc)
                conditioningcount = CShort(PV \ 2)
            Else
                PV = CInt(8.0F + (mvarStopV - mvarStartingV) / mvarVInc)
                conditioningcount = 1
            End If
            Dim rowCount As Integer = CInt(PV)
            For icount1 = 0 To rowCount - 1
                tReturn.Data.Rows.Add(New Object() {0})
            Next
            tReturn.Data.Rows.Add(New Object() {0})
            SW1.Reset()
            For ic As Short = 1 To mvarCycles
                If AbortTest Then Exit For
                ' HiResVal holds R0, R1 and R2; SwitchVals(1) and SwitchVals(2) hold the crossing
                ' amplitudes. Both are rebuilt each cycle, so a sweep with no crossing reports 0.
                ReDim HiResVal(2)
                ReDim SwitchVals(2)
                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(mvarResetField)
                Else
                    qst.QSTHardware.SetField(0S, mvarResetField)
                End If

                ' The bias current is read with automatic low-gain calibration allowed; it is then
                ' turned off for the resistance reads of the rest of the cycle.
                qst.QSTHardware.SkipAutoLoGainCal = False
                curBias = MeasureQSTIBias(mvarAverages, mvarVBias, ch0)
                qst.QSTHardware.SkipAutoLoGainCal = True
                ' R0 is read right after the reset field, and both thresholds derive from it.
                HiResVal(0S) = MeasureQSTRes(mvarAverages, ch0)

                ' Clears this cycle's column so rows the sweeps never reach hold 0.
                For Each Rw As DataRow In tReturn.Data.Rows
                    Rw(ic) = 0
                Next

                ' icount is the row, icount1 the step (starting at -1 so row 1 pulses at
                ' SweepFrom), and iswitch stays -1 until a crossing, then counts rows.
                icount = -1
                icount1 = -1
                iswitch = -1
                iresult1 = 0S
                ' First sweep, used by polarities 0 to 3.
                If Me.PulsePolarity <= 1 Or Me.PulsePolarity = 2 Or Me.PulsePolarity = 3 Then
                    Do
                        icount += 1S
                        With tReturn.Data.Rows(icount)
                            ' Row 0 gets no pulse and amplitude 0, recording the state just after
                            ' the reset field.
                            If icount = 0 Then
                                dData = 0
                            Else
                                If icount = 1 Then
                                    If QPSSplit IsNot Nothing Then
                                        ' On row 1 the field changes from reset to
                                        ' sign*HAssist+HBias, with sign (-1)^(pol+1): negative for
                                        ' 0 and 2, positive for 1 and 3, as for the pulses.
                                        QPSSplit.SetField(CSng((-1) ^ (Me.PulsePolarity + 1) * Me.mvarHAssist + Me.mvarHBias))
                                    Else
                                        qst.QSTHardware.SetField(0, CSng((-1) ^ (Me.PulsePolarity + 1) * Me.mvarHAssist + Me.mvarHBias))
                                    End If
                                End If
                                ' Polarity 0, From 100, Inc 10: row 3 has icount1 = 2 and pulses
                                ' at -120 mV.
                                dData = (-1) ^ (Me.PulsePolarity + 1) * (mvarStartingV + mvarVInc * icount1)

                                ' After the crossing, with StopOnThreshold set, the remaining rows
                                ' are measured without pulsing.
                                If (iswitch < 0) Or Not Me.StopOnThreshold Then
                                    Me.DoPulse(ch0, dData, icount <> 1)
                                End If
                            End If
                            .Item(ic) = MeasureQSTRes(mvarAverages, ch0)
                            .Item(0S) = dData
                            ' In this sweep a reading of exactly 0 is stored as 1, keeping it
                            ' apart from the 0 of unreached rows.
                            If CSng(.Item(ic)) = 0.0! Then .Item(ic) = 1
                            ' Pumps the UI at most about every 500 ms during the sweep.
                            If SW1.ElapsedTimems > 500 Then
                                SW1.Reset()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            icount1 += 1S
                            ' Low-state test: R0 1000, TMR 0.5 and RThreshold 50 give a limit of
                            ' 1000/1.25 = 800 Ohm.
                            If ((CSng(.Item(ic)) <= (HiResVal(0) / (1 + (TMR * Me.ResistanceThreshold) / 100)))) Then
                                If iswitch < 0 Then
                                    HiResVal(1) = CSng(.Item(ic))
                                    SwitchVals(1) = CSng(.Item(0))
                                    If HiResVal(1) = 0.0! Then HiResVal(1) = 1.0!
                                    iswitch = 0
                                End If
                            End If
                            ' With ExtraSteps 1, iswitch is 1 on the crossing row and 2 on the
                            ' next, which ends the loop.
                            If iswitch >= 0 Then iswitch += 1S
                            ' Done once the next amplitude would exceed SweepTo: with 100 to 500
                            ' in steps of 10, the 500 mV row raises icount1 to 41, which gives
                            ' 510.
                            DCSweepDone = ((mvarStartingV + (mvarVInc * icount1)) > mvarStopV)
                            If (icount = 0) Then
                                CType(tReturn.Data.Rows(tReturn.Data.Rows.Count - 1), DataRow).Item(ic) = CType(.Item(ic), Object)
                            End If
                        End With
                    Loop Until DCSweepDone Or (iswitch >= (1 + ExtraSteps) And Me.StopOnThreshold) Or AbortTest Or HiResVal(0S) < 0.0!
                End If
                ' The second sweep starts at row conditioningcount+1, wherever the first one
                ' stopped.
                icount = conditioningcount
                icount1 = -1
                iswitch = -1
                If Me.PulsePolarity <= 1 Or Me.PulsePolarity = 4 Or Me.PulsePolarity = 5 Then
                    Do
                        icount += 1S
                        With tReturn.Data.Rows(icount)
                            If icount = conditioningcount + 1 Then
                                dData = 0
                                ' When R1 was never set, because the first sweep was skipped or
                                ' found no crossing, a negative reset field is applied and its
                                ' reading becomes R1.
                                If HiResVal(1) = 0.0! Then
                                    If QPSSplit IsNot Nothing Then
                                        QPSSplit.SetField(-mvarResetField)
                                    Else
                                        qst.QSTHardware.SetField(0, -mvarResetField)
                                    End If
                                    HiResVal(1) = MeasureQSTRes(mvarAverages, ch0)
                                End If
                            Else
                                ' The field sign is (-1)^(pol+2): positive for 0 and 4, negative
                                ' for 1 and 5.
                                If icount = (conditioningcount + 2) Then
                                    If QPSSplit IsNot Nothing Then
                                        QPSSplit.SetField(CSng((-1) ^ (Me.PulsePolarity + 2) * Me.HAssist + Me.mvarHBias))
                                    Else
                                        qst.QSTHardware.SetField(0, CSng((-1) ^ (Me.PulsePolarity + 2) * Me.HAssist + Me.mvarHBias))
                                    End If
                                End If
                                ' Polarities 0 and 1 pulse with the opposite sign to their first
                                ' sweep; polarity 4 pulses negative and 5 positive.
                                If Me.PulsePolarity <= 1 Then
                                    dData = (-1) ^ (Me.PulsePolarity + 2) * (mvarStartingV + mvarVInc * icount1)
                                Else
                                    dData = (-1) ^ (Me.PulsePolarity + 1) * (mvarStartingV + mvarVInc * icount1)
                                End If

                                If (iswitch < 0) Or Not Me.StopOnThreshold Then
                                    Me.DoPulse(ch0, dData, icount <> 1)
                                End If
                            End If
                            .Item(0) = dData
                            ' Unlike the first sweep, a reading of 0 is kept as is.
                            .Item(ic) = MeasureQSTRes(mvarAverages, ch0)
                            If SW1.ElapsedTimems > 500 Then
                                SW1.Reset()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            icount1 += 1S
                            ' High-state test against R1*(1+TMR*RThreshold/100): with R1 800 and
                            ' factor 1.25 the limit is 1000 Ohm.
                            If ((CSng(.Item(ic)) >= (HiResVal(1) * (1 + (TMR * Me.ResistanceThreshold) / 100)))) Then
                                If iswitch < 0 Then
                                    HiResVal(2) = CSng(.Item(ic))
                                    SwitchVals(2) = CSng(.Item(0))
                                    iswitch = 0
                                End If
                            End If
                            If iswitch >= 0 Then iswitch += 1S
                            DCSweepDone = ((mvarStartingV + (mvarVInc * icount1)) > mvarStopV)
                        End With
                    Loop Until DCSweepDone Or (iswitch >= (1 + ExtraSteps) And Me.StopOnThreshold) Or AbortTest Or HiResVal(0S) < 0.0!
                End If

                icount += 1S
                ' Reports the cycle's column as new data before the per-cycle results are added.
                RaiseNewDataAvailable(colResults.Count, ic, , ic - 1)

                ' Results are keyed by cycle ic; R2 and the amplitudes stay 0 when no crossing was
                ' found.
                tReturn.AddResult(myNV.R0, HiResVal(0), ic)
                tReturn.AddResult(myNV.R1, HiResVal(1), ic)
                tReturn.AddResult(myNV.R2, HiResVal(2), ic)
                tReturn.AddResult(myNV.RL, SwitchVals(1), ic)
                tReturn.AddResult(myNV.RH, SwitchVals(2), ic)

                ' These are the same limits the two sweeps tested against.
                tReturn.AddResult(myNV.RLThresh, HiResVal(0) / (1 + (TMR * Me.ResistanceThreshold) / 100), ic)
                tReturn.AddResult(myNV.RHThresh, HiResVal(1) * (1 + TMR * Me.ResistanceThreshold / 100), ic)

                ' Progress as a fraction of cycles done: cycle 2 of 4 gives 0.5.
                QSTProgress(Me) = (1.0F * ic) / mvarCycles

            Next

            ' 0 is set as the value to ignore, the value left in rows the sweeps never reached.
            tReturn.DataValueToIgnore = 0
            tReturn.UseAllDataValues = False
            tReturn.CalcStats("Result")

            ' The result is recorded for normalization after its stats are computed and before
            ' grading.
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", tReturn)
            qst.GradingParameters.GradeTestNet(Me)

            ' Stopwatch milliseconds are divided by 1000, giving seconds.
            tReturn.AddInfo(Me, SWTotal.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewResultsAvailable(New Integer() {0})

            RaiseNewInfoAvailable()

            ' Results are logged only when the run was not aborted, a database is set and
            ' production mode is off.
            If (Not AbortTest And DBptr IsNot Nothing) And Not qst.QuasiParameters.ProductionMode Then qst.QuasiParameters.LogResults(Me)

            If PRstress Then Me.Stress.RunStress(2)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' Restores the state saved before the Try, even after an error or abort.
            qst.Barx2G3Parameters.UseQSTADC = SaveBarxAdc
            If CurrentSenseMode = False Then GVBiasMode(False)
            qst.QSTHardware.SetBias(ch0, savedChans(ch0))
            If IsMultiPulsers Then qst.QSTHardware.SetBias(ch1, savedChans(ch1))
            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(UseField)
            Else
                qst.QSTHardware.SetField(0, UseField)
            End If
        End Try
    End Sub

    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Per-cycle results are added under cycle index ic.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The sweeps pulse and measure the MR channel only.
    ''' </summary>
    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return 113UI
        End Get
    End Property

    ''' <summary>
    ''' Deletes this Setup's rows for the test, its stress items and its chart options. DBptr is
    ''' cleared, so RestoreParameters and StoreParameters return at once until SetDBase is called
    ''' again.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MainTableName)
        If Stress IsNot Nothing Then Stress.DeleteStressFromDB()
        If TestChartOptions IsNot Nothing Then TestChartOptions.RemoveRecord(TestID, Setup)
        DBptr = Nothing
    End Sub

    ''' <summary>
    ''' Loads this Setup's row into the backing fields, then restores stress and chart options;
    ''' without a connection nothing changes.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Try
            Dim mycmd As New OleDb.OleDbCommand("SELECT * FROM STT_VSwitch WHERE Setup=" & Me.Setup.ToString, DBptr)
            Dim ddr As OleDb.OleDbDataReader
            Dim cmd As OleDb.OleDbCommand
            DBptr.Open()
            ddr = mycmd.ExecuteReader
            ' When no row exists, one holding only Setup is inserted and read back, so the other
            ' columns take the table's defaults.
            If Not ddr.Read Then
                ddr.Close()
                cmd = New OleDb.OleDbCommand("INSERT INTO STT_VSwitch (Setup) VALUES (" & CStr(Me.Setup) & ")", DBptr)
                cmd.ExecuteNonQuery()
                ddr = mycmd.ExecuteReader
                ddr.Read()
            End If
            ' Values go straight into the fields and bypass the setters' range checks.
            mvarAverages = CType(ddr("Averages"), Short)
            mvarPulses = CType(ddr("Pulses"), Short)
            mvarResetField = CType(ddr("ResetField"), Single)
            mvarStartingV = CType(ddr("SweepFrom"), Single)
            mvarStopV = CType(ddr("SweepTo"), Single)
            mvarVInc = CType(ddr("SweepInc"), Single)
            mvarPulseWidth = CType(ddr("PulseWidth"), Single)
            ResistanceThreshold = CType(ddr("RThreshold"), Single)
            StopOnThreshold = CType(ddr("StopOnThreshold"), Boolean)
            ExtraSteps = CType(ddr("ExtraSteps"), Short)
            mvarCycles = CType(ddr("Cycles"), Integer)
            mvarHAssist = CType(ddr("HAssist"), Single)
            PulsePolarity = CType(ddr("PulsePolarity"), Short)
            ReportPercentile = CType(ddr("ReportPercentile"), Single)
            ' The nullable columns go through NullableFromDB, so database nulls can come back as
            ' Nothing.
            NullableFromDB(ddr("VBias"), mvarVBias)
            NullableFromDB(ddr("HBias"), mvarHBias)
            NullableFromDB(ddr("TMR"), lTMR)

            Stress.RestoreParameters(TestID, Setup)
            TestChartOptions.RestoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' The connection is closed even after an error.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes every setting into this Setup's row, then saves stress and chart options.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim localDatatable As New DataTable
        Try
            Dim mycmd As New OleDb.OleDbCommand("SELECT * FROM STT_VSwitch WHERE Setup=" & Me.Setup.ToString, DBptr)
            Dim da As New OleDb.OleDbDataAdapter(mycmd)
            ' Column names are quoted with brackets in the generated update and insert commands.
            Dim CB As New OleDb.OleDbCommandBuilder(da) With {.QuotePrefix = "[", .QuoteSuffix = "]"}

            DBptr.Open()
            da.UpdateCommand = CB.GetUpdateCommand()
            da.InsertCommand = CB.GetInsertCommand()
            ' When no row was found, a new row is added and Update inserts it; otherwise the
            ' fetched row is updated.
            If da.Fill(localDatatable) = 0 Then
                localDatatable.Rows.Add()
            End If
            With localDatatable.Rows(0)
                .Item("Setup") = Me.Setup
                .Item("Averages") = mvarAverages
                .Item("Pulses") = mvarPulses
                .Item("VBias") = NullableToDB(mvarVBias)
                .Item("ResetField") = mvarResetField
                .Item("SweepFrom") = mvarStartingV
                .Item("SweepTo") = mvarStopV
                .Item("SweepInc") = mvarVInc
                .Item("PulseWidth") = mvarPulseWidth
                .Item("RThreshold") = Me.ResistanceThreshold
                .Item("StopOnThreshold") = Me.StopOnThreshold
                .Item("HBias") = NullableToDB(mvarHBias)
                .Item("TMR") = NullableToDB(TMR)
                .Item("ExtraSteps") = Me.ExtraSteps
                .Item("Cycles") = mvarCycles
                .Item("HAssist") = mvarHAssist
                .Item("PulsePolarity") = Me.PulsePolarity
                .Item("ReportPercentile") = Me.ReportPercentile
            End With
            da.Update(localDatatable)
            Stress.StoreParametersNew(TestID, Setup)
            TestChartOptions.StoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Stress and chart options get this test's ID and Setup before their own SetDBase, so their
    ''' records are stored under this test.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBptr, NewDBase)
        If Me.Stress IsNot Nothing Then
            Me.Stress.OwnerTestID = Me.TestID
            Me.Stress.OwnerSetupNumber = Me.Setup
            Me.Stress.SetDBase(NewDBase, voidParam)
        End If
        If Me.TestChartOptions IsNot Nothing Then
            TestChartOptions.TestID = TestID
            TestChartOptions.SetupNum = Setup
            TestChartOptions.SetDBase(NewDBase)
        End If
    End Sub

    ''' <summary>
    ''' Checks records in this test's main table.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return MyBase.GenericCheckRecords(NewDBase, MainTableName)
    End Function

    ''' <summary>
    ''' Returns the shared ID, the same for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property TestID() As String
        Get
            TestID = SharedTestID
        End Get
    End Property

End Class
