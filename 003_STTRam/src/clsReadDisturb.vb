' Runs a read-disturb test on a spin-torque device. For each bias in a voltage sweep, the device
' is reset by a field or a pulse, then held at that bias while its resistance is read until it
' crosses a threshold or the timeout ends. The crossing times form a histogram per sweep point,
' which is then turned into cumulative percentages. MyRegisterResults builds one result name per
' sweep point whenever the sweep changes, and RunTest builds one data column from each name, so
' both must walk the sweep the same way. SetDBase must come before RestoreParameters or
' StoreParameters, which persist one table row per Setup.
Imports Quasi97
Imports System.Data.OleDb
Imports FitUtilityNET
Imports System.Math
Public Class clsReadDisturb
    Inherits clsQSTTestNET

    ''' <summary>
    ''' The SQL in RestoreParameters and StoreParameters writes this table name out literally
    ''' instead of using the constant, so a rename has to touch all three places.
    ''' </summary>
    Const MainTableName As String = "STT_ReadDisturb"

    Const ERRModID As String = "clsReadDisturb: "

    Dim DBptr As OleDbConnection
    ''' <summary>
    ''' Stress items are bound to this test's ID and Setup in SetDBase. RunTest calls them with code
    ''' 1 before the sweep, code 3 at each sweep point and code 2 after it.
    ''' </summary>
    Public Stress As New clsStress

    Public TestChartOptions As New ChartOptions With {.GoodXIncrement = 1, .GoodYIncrement = 10}

    Public Shared SharedTestID As String = "Read Disturb"

    ' member variables.
    Dim mvarCycles As Integer
    Dim mvarSweepFrom As Single
    Dim mvarSweepTo As Single
    Dim mvarSweepInc As Single
    Dim mvarResetField As Single
    Dim mvarResetOption As Int16
    Dim mvarPulseAmp As Single
    Dim mvarPulseWidth As Single
    Dim mvarThreshold As Single
    Dim mvarAverages As Int16
    Dim mvarFeatureVector As Int16
    Dim mvarTimeout As Single
    Dim mvarTimeBins As Int16
    ''' <summary>
    ''' Nothing means no bias field value is held, but RunTest reads .Value when it applies the
    ''' field reset.
    ''' </summary>
    Dim mvarHBias As Nullable(Of Single) = 0.0F
    Dim mvarMeasVBias As Single
    Public Smoothing As Int16
    Dim mvarMeasureSign As Byte
    ''' <summary>
    ''' The value must pass pulse-amplitude validation. Zero is then ignored, so the bias for the
    ''' reference read can never be set to 0 here.
    ''' </summary>
    Public Property MeasVBias() As Single
        Get
            Return mvarMeasVBias
        End Get
        Set(ByVal Value As Single)
            If ValidatePulseAmp(Value, "MeasVBias") = True Then
                If Value <> 0 Then mvarMeasVBias = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 0 selects "Rh" and gives RunTest a positive sign (the reset goes negative and it waits for
    ''' resistance to rise). 1 selects "Rl" and reverses both.
    ''' </summary>
    Public Property MeasureSign As Byte
        Get
            Return mvarMeasureSign
        End Get
        Set(ByVal Value As Byte)

            If Value < 0 Or Value > 1 Then Exit Property
            mvarMeasureSign = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing is stored without checks. Any other value must lie within the hardware's minimum and
    ''' maximum field.
    ''' </summary>
    Public Property HBias As Nullable(Of Single)
        Get
            Return mvarHBias
        End Get
        Set(ByVal Value As Nullable(Of Single))
            If (Value Is Nothing) Then
                mvarHBias = Value
            Else
                If ValidateItem(Value.Value, TestID & ": ResetField",
                                                    New Single() {qst.QSTHardware.MinField, qst.QSTHardware.MaxField}) = True Then
                    mvarHBias = Value.Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Accepted range is 10 to 1000. The bin count sets how many time rows RunTest makes and the
    ''' width of each bin, Timeout/TimeBins.
    ''' </summary>
    Public Property TimeBins As Int16
        Get
            Return mvarTimeBins
        End Get
        Set(ByVal Value As Int16)
            If ValidateItem(Value, "TimeBins", New Int16() {10, 1000}) = True Then
                If Not mvarTimeBins = Value Then mvarTimeBins = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Result names are rebuilt only when the value really changes, so the per-point columns stay
    ''' in step with the sweep.
    ''' </summary>
    Public Property SweepFrom As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            If (ValidatePulseAmp(Value, "SweepFrom") = True) Then
                If Value <> mvarSweepFrom Then
                    mvarSweepFrom = Value
                    MyRegisterResults()
                End If
            End If
        End Set
    End Property
    Public Property SweepTo As Single
        Get
            Return mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            If (ValidatePulseAmp(Value, "SweepTo") = True) Then
                If Value <> mvarSweepTo Then
                    mvarSweepTo = Value
                    MyRegisterResults()
                End If
            End If
        End Set
    End Property
    Public Property SweepInc As Single
        Get
            Return mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            ' The 0.1 lower bound keeps the sweep step nonzero, so the loops in MyRegisterResults
            ' and RunTest move toward SweepTo.
            If (ValidateItem(Value, "SweepInc", New Single() {0.1, 1000}) = True) Then
                If Value <> mvarSweepInc Then
                    mvarSweepInc = Value
                    MyRegisterResults()
                End If
            End If
        End Set
    End Property
    Public Overrides Property Cycles As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal Value As Integer)
            If ValidateItem(Value, "Cycles", New Int32() {1, 10000}) = True Then
                mvarCycles = Value
            End If
        End Set
    End Property
    Public Property Averages As Int16
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Int16)
            If ValidateItem(Value, "Averages", New Int16() {1, 10000}) = True Then
                mvarAverages = Value
            End If
        End Set
    End Property
    Public Property ResetField As Single
        Get
            Return mvarResetField
        End Get
        Set(ByVal Value As Single)
            If ValidateField(Value) = True Then
                mvarResetField = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Used as a ratio between the two resistance states: high = low × (1 + TMR). RunTest needs it
    ''' to hold a value when it computes the switching target.
    ''' </summary>
    Public Property TMR As Nullable(Of Single) = 0.5F
    Public Property Threshold As Single
        Get
            Return mvarThreshold
        End Get
        Set(ByVal Value As Single)
            ' The sign is dropped before the range check, so -30 is stored as 30. 0 and values of
            ' 1000 or more are ignored.
            Value = Abs(Value)
            If Value > 0 And Value < 1000 Then
                mvarThreshold = Value
            End If
        End Set
    End Property
    Public Property TimeOut As Single
        Get
            Return mvarTimeout
        End Get
        Set(ByVal Value As Single)
            ' Anything at or below 0.001 s is ignored, leaving the previous timeout in place.
            If Value > 0.001 Then mvarTimeout = Value
        End Set
    End Property
    Public Property ResetOption As Int16
        Get
            Return mvarResetOption
        End Get
        Set(ByVal Value As Int16)
            ' 0 resets by field and 1 by pulse, matching resetOptStr. Other values leave the
            ' setting unchanged.
            If Value < 0 Or Value > 1 Then Exit Property
            mvarResetOption = Value
        End Set
    End Property
    Public Property PulseAmp As Single
        Get
            Return mvarPulseAmp
        End Get
        Set(ByVal Value As Single)
            If ValidatePulseAmp(Value, "PulseAmp") = True Then
                mvarPulseAmp = Value
            End If
        End Set
    End Property
    Public Property PulseWidth As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(ByVal Value As Single)
            ' Limits come from the pulser on the channel the hardware reports as the MR channel,
            ' so the valid range follows that pulser.
            If ValidateItem(Value, "PulserWidth", New Single() {Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth}) Then
                mvarPulseWidth = Value
            End If

        End Set
    End Property
    Public Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            ' Reports unavailable only when the QST hardware is present but the Barx2G3 parameters
            ' or the pulser are missing.
            Return qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the result names, one per sweep point, labelled with the bias rounded to two
    ''' decimals. The step takes the sign of the sweep direction.
    ''' </summary>
    Friend Sub MyRegisterResults()
        Try
            Me.colResultNames.Clear()
            Dim value As Single
            Dim i As Int16

            Dim sweepStep As Single
            If mvarSweepFrom > mvarSweepTo Then
                sweepStep = -Abs(Me.mvarSweepInc)
            Else
                sweepStep = Abs(Me.mvarSweepInc)
            End If
            ' Keeps adding points while the next one is strictly closer to SweepTo. From 0 to 90
            ' by 25 gives 0, 25, 50, 75 and 100, because 100 (10 away) is closer than 75 (15
            ' away). With From equal to To, one point is made.
            i = 0
            Do
                value = mvarSweepFrom + i * sweepStep
                Me.colResultNames.Add(New ResultName("V Bias " & Round(value, 2)))
                i += 1
            Loop While (Abs(mvarSweepTo - (mvarSweepFrom + i * sweepStep)) < Abs(mvarSweepTo - value))


        Catch ex As Exception
            ExceptionHandler("RegisterResults", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Each parameter is registered under a display label and the name of the property that backs
    ''' it. MeasureSign and ResetOption also get formatters that turn 0/1 into text.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            With colParameters
                .Add(New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Sweep From (mV)", "SweepFrom", Me, mvarSweepFrom.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Sweep To (mV)", "SweepTo", Me, SweepTo.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Sweep Inc (mV)", "SweepInc", Me, SweepInc.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Timeout (s)", "Timeout", Me, TimeOut.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Reset Field (Oe)", "ResetField", Me, ResetField.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Pulse Amp (mV)", "PulseAmp", Me, PulseAmp.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True, True, Nothing, Nothing))
                .Add(New clsTestParam("TMR", "TMR", Me, GetType(Nullable(Of Single)), True, False, Nothing, Nothing))
                .Add(New clsTestParam("H Bias (Oe)", "HBias", Me, GetType(Nullable(Of Single)), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Meas V-Bias (mV)", "MeasVBias", Me, MeasVBias.GetType(), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Smoothing", "Smoothing", Me, Smoothing.GetType, False, False, Nothing, Nothing))
                .Add(New clsTestParam("Measure", "MeasureSign", Me, MeasureSign.GetType, False, False, Nothing, AddressOf MeasureSignStr))
                .Add(New clsTestParam("Time Bins", "TimeBins", Me, TimeBins.GetType, False, False, Nothing, Nothing))
                .Add(New clsTestParam("Threshold (%)", "Threshold", Me, Threshold.GetType, False, False, Nothing, Nothing))
                .Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
                .Add(New clsTestParam("Reset Option", "ResetOption", Me, ResetOption.GetType, False, False, Nothing, AddressOf resetOptStr))

            End With
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub
    Function MeasureSignStr(ByVal measopt) As String
        ' Maps 0 to "Rh" and 1 to "Rl", the same 0..1 range the MeasureSign setter allows.
        MeasureSignStr = New String() {"Rh", "Rl"}(measopt)
    End Function
    Function resetOptStr(ByVal rOpt) As String
        resetOptStr = New String() {"Field", "Pulse"}(rOpt)
    End Function
    ''' <summary>
    ''' Fires one pulse on the given channel and blocks until the pulser finishes and the settle
    ''' waits are over.
    ''' </summary>
    Sub DoPulse(ByRef chan As Int16, ByRef pulselevel As Single,
                Optional ByRef SecondRun As Boolean = False)
        Dim miniSW As New CStopWatchMM
        Try

            ' Aborts any sequence still running so the new settings and start are not mixed with
            ' it.
            Pulsers(chan).AbortSequence()

            ' The single-phase pattern is programmed only on the first call. RunTest passes
            ' SecondRun = i > 0, so after the first sweep point the stored pattern is reused.
            If Not SecondRun Then
                Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
                Pulsers(chan).Repeatitions = 1
                Pulsers(chan).PhaseWidth = mvarPulseWidth
                Pulsers(chan).ContinuousMode = 0
            End If
            Pulsers(chan).TestMode = 3
            Pulsers(chan).StartSequence()


            ' The pulse width is entered in microseconds, so it is divided by 1000 for the waits.
            ' This first wait covers the pulse itself before status polling starts.
            miniSW.Wait(mvarPulseWidth / 1000)

            ' Polls until the pulser stops or the test is aborted. Window messages are pumped only
            ' for pulse widths above 50000 us, where the wait could freeze the UI.
            Do While Pulsers(chan).CheckRunStatus And Not AbortTest
                If mvarPulseWidth * 2 / 1000.0 > 100.0 Then System.Windows.Forms.Application.DoEvents()
            Loop

            ' Waits four pulse widths, returns the pulser to mode 1 and then waits one more pulse
            ' width, so the device settles before the next read.
            miniSW.Wait(4 * mvarPulseWidth / 1000)
            Pulsers(chan).TestMode = 1
            GTimer.Wait(mvarPulseWidth / 1000)

        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Turns runs of equal values in one column into a linear ramp up to the next distinct value.
    ''' For example, 0, 0, 0, 30 becomes 0, 10, 20, 30.
    ''' </summary>
    Private Sub SmoothDataArray(ByRef dataar As DataTable, ByRef cycleNum As Int16)
        Dim i As Int16, j As Int16
        Dim repeats As Int16
        i = 1
        While i <= dataar.Rows.Count - 1
            repeats = 1
            Do While CSng(dataar.Rows(i - 1)(cycleNum)) = CSng(dataar.Rows(i - 1 + repeats)(cycleNum))
                ' Stops the run at the last row so the look-ahead index stays inside the table.
                If i - 1 + repeats >= dataar.Rows.Count - 1 Then Exit Do
                repeats += 1
            Loop
            If repeats > 1 Then
                Dim stepsize As Single
                stepsize = (CSng(dataar.Rows(i - 1 + repeats)(cycleNum)) - CSng(dataar.Rows(i - 1)(cycleNum))) / (1 * repeats)
                ' A run that reaches the end of the table compares against its own value, so the
                ' step is 0 and a trailing plateau is left as is.
                If stepsize <> 0 Then
                    For j = i To i - 1 + repeats - 1
                        dataar.Rows(j)(cycleNum) = CSng(dataar.Rows(i - 1)(cycleNum)) + (j - i + 1) * stepsize
                    Next
                End If

            End If
            i += repeats
        End While
    End Sub


    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, MainTableName)
    End Function

    Public Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph As Short
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return 113
        End Get
    End Property

    ''' <summary>
    ''' Deletes this Setup's row together with its stress and chart records. Clearing DBptr makes
    ''' later store and restore calls do nothing until SetDBase runs again.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        Try
            GenericRemoveRecord(DBptr, MainTableName)
            Stress.DeleteStressFromDB()
            TestChartOptions.RemoveRecord(TestID, Setup)
            DBptr = Nothing
        Catch ex As Exception
            ExceptionHandler("RemoveRecord", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Loads this Setup's parameters from the database. It does nothing if SetDBase has not
    ''' supplied a connection.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim RS As OleDbDataReader
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand("SELECT * FROM STT_ReadDisturb WHERE Setup=" & Setup.ToString, DBptr)
            DBptr.Open()
            RS = cmd.ExecuteReader
            ' When the Setup has no row, one is inserted with only Setup filled in and read back,
            ' so every other value comes from the table's column defaults.
            If RS.Read = False Then
                RS.Close()
                Dim cmd2 As OleDbCommand
                cmd2 = New OleDbCommand("INSERT INTO STT_ReadDisturb (Setup) VALUES (" & CInt(Setup) & ")", DBptr)
                cmd2.ExecuteNonQuery()
                RS = cmd.ExecuteReader
                RS.Read()
            End If
            ' Values go straight into the fields and skip the property validation and side
            ' effects, so the result names are rebuilt explicitly at the end.
            mvarSweepFrom = RS("SweepFrom")
            mvarSweepTo = RS("SweepTo")
            mvarSweepInc = RS("SweepInc")
            mvarCycles = RS("Cycles")
            mvarResetField = RS("HReset")
            mvarAverages = RS("Average")
            NullableFromDB(RS("TMR"), TMR)
            mvarThreshold = RS("Threshold")
            mvarTimeout = RS("TimeOut")
            mvarResetOption = RS("ResetOption")
            mvarPulseAmp = RS("PulseAmp")
            mvarPulseWidth = RS("PulseWidth")
            mvarTimeBins = RS("TimeBins")
            NullableFromDB(RS("HBias"), mvarHBias)
            mvarMeasureSign = RS("MeasureSign")
            Smoothing = RS("Smoothing")
            mvarMeasVBias = RS("MeasVBias")

            Stress.RestoreParameters(TestID, Setup)
            TestChartOptions.RestoreParameters(TestID, Setup)
            MyRegisterResults()
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' The connection is closed whether or not the reads succeeded.
            If Not (DBptr.State = ConnectionState.Closed) Then DBptr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the line color for one data column of result Ridx, which is 1-based into colResults.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(Ridx As Integer, dataColIDX As Integer, ByRef cl As Drawing.Color, ByRef LineType As Integer)
        Try
            Dim hls As UInt32
            Dim l As Byte, h As Byte, s As Byte
            Dim ColValue As Byte
            Dim baseColor As Drawing.Color = VividColors(Ridx Mod VividColors.Length)
            hls = RGBtoHLS(baseColor.ToArgb And 16777215)
            l = hls >> 16 And 255
            h = hls >> 8 And 255
            s = hls And 255
            ' The hue spreads columns over 0..200 in proportion to their index. Column 3 of 5
            ' gives 3 × 40 = 120.
            ColValue = 255 And (dataColIDX * (200 / colResults(Ridx - 1).Data.Columns.Count))
            ' The color is built only from that hue with fixed lightness 120 and saturation 140,
            ' and ORing in &HFF000000 makes it fully opaque.
            cl = Drawing.Color.FromArgb(&HFF000000 Or HLStoRGB(ColValue, 120, 140))
            LineType = 9

        Catch ex As Exception
            ExceptionHandler("GetSeriesColor", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole sweep. It saves the read biases, ADC choice, gain-calibration flag and sense
    ''' mode first, and the Finally block puts them back even after an error.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim mySW As New CStopWatchMM
        Dim i As Int16
        Dim current As Single
        Dim j As Int16, k As Int16
        Dim doEventsSW As New CStopWatchMM
        Dim pulsetariftorh As Single
        Dim mrmeas As Single
        Dim mr2 As Single, mr1 As Single
        Dim reachthresholdAt As Int16

        Dim deltatime As Single

        Dim ptset As Boolean
        Dim rampsweep As Single

        Dim inloopsw As New CStopWatchMM
        Dim ans As Boolean
        Dim mrchannel As Int16
        Dim mrsign As Int16
        Dim tempch As Int16
        Dim DataCl As DataColumn
        Dim results As New ResultNet

        Dim pulse() As Single = New Single(1) {}
        Dim savedhqst As Boolean = qst.Barx2G3Parameters.UseQSTADC
        Dim savedslac As Boolean = qst.QSTHardware.SkipAutoLoGainCal

        ' The channels are assigned before their biases and sense mode are saved.
        Select Case qst.QSTHardware.MRChannel
            Case 0
                mrchannel = 0
                tempch = 1
            Case 1
                mrchannel = 1
                tempch = 0
        End Select

        ' The current read bias of each channel is kept, both to restore in Finally and as the
        ' bias applied between cycles.
        pulse(mrchannel) = qst.QSTHardware.GetReadBias(mrchannel)
        If IsMultiPulsers Then
            pulse(tempch) = qst.QSTHardware.GetReadBias(tempch)
        End If


        ' Read before the Try so that Finally knows whether to undo the bias-mode switch.
        Dim SavedSenseMode As Boolean = Pulsers(mrchannel).CurrentSenseMode
        Try
            AbortTest = qst.QuasiParameters.AbortTest
            If qst.OptionsParameters.AutoClearResults Then ClearResults()
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)
            mySW.Reset()

            ' The new result goes in at index 0, so colResults holds the newest run first.
            colResults.Insert(0, results)

            ' These two flags are forced for the run and restored from the saved copies in
            ' Finally.
            qst.Barx2G3Parameters.UseQSTADC = True
            qst.QSTHardware.SkipAutoLoGainCal = True
            ' GVBiasMode() will default to checking against Range-Based Bias
            If Not SavedSenseMode Then GVBiasMode(True)
            ' With several pulsers, the channel that is not measured is held at zero bias for the
            ' run.
            If IsMultiPulsers Then qst.QSTHardware.SetBias(CShort(tempch), 0)
            '
            Dim usestress As Boolean = Me.Stress.HasEnabledStressItems
            If usestress Then Stress.RunStress(1)
            results.AddParameters(colParameters)
            If mvarMeasureSign = 0 Then
                mrsign = 1
            Else
                mrsign = -1
            End If
            ' Bin width in milliseconds. A timeout of 1 s with 100 bins gives 10 ms per row.
            Dim timep As Single = mvarTimeout / mvarTimeBins
            timep = 1000 * timep
            Dim nosweeps As Int32 = 1 + Abs(mvarSweepTo - mvarSweepFrom) / mvarSweepInc
            With results.Data.Columns
                .Clear()
                .Add("Time (ms)", GetType(Single))
                ' Column 0 is time, and each result name adds a column with default 0 so counts
                ' can be added to it. This is why sweep point i is stored in column i + 1.
                For i = 0 To colResultNames.Count - 1
                    DataCl = .Add(colResultNames(i).ResultID, GetType(Single))
                    DataCl.DefaultValue = 0
                    results.AddResult(colResultNames(i).ResultID, 0, 1, True)
                Next
            End With

            ' Row r counts the flips whose time rounds to r bins below, so it is labelled r * timep.
            With results.Data.Rows
                For i = 1 To mvarTimeBins
                    .Add(New Object() {0 + timep * (i - 1)})
                Next
            End With

            ' Same direction rule as MyRegisterResults, so the sweep points match the registered
            ' columns.
            Dim sweepStep As Single
            If mvarSweepFrom > mvarSweepTo Then
                sweepStep = -Abs(Me.mvarSweepInc)
            Else
                sweepStep = Abs(Me.mvarSweepInc)
            End If

            doEventsSW.Reset()

            i = 0
            Do
                If AbortTest Then Exit Do
                If usestress Then Stress.RunStress(3)
                current = mvarSweepFrom + sweepStep * i
                ' The field reset drives toward the opposite sign of the measure direction, waits
                ' and then applies the H Bias field.
                If mvarResetOption = 0 Then
                    qst.QSTHardware.SetFieldNoDelay(0, -1 * mrsign * mvarResetField)
                    GTimer.Wait(10)
                    qst.QSTHardware.SetField(CShort(0), mvarHBias.Value)
                Else
                    DoPulse(mrchannel, -1 * mrsign * mvarPulseAmp, i > 0)
                End If
                If i = 0 Then
                    ' The switching target is set only once, from a read at Meas V-Bias just after
                    ' the first reset. Every later sweep point reuses it. TMR must hold a value at
                    ' this point.
                    qst.QSTHardware.SetBias(mrchannel, mvarMeasVBias) ' @ measuring bias for threshold
                    ' Example with sign +1: a read of 1000 at TMR 0.5 gives a high state of 1500,
                    ' and a 50% threshold puts the target at 1250. With sign -1, a read of 1500 is
                    ' taken as the high state, the low state is 1000 and the target is also 1250.
                    mrmeas = MeasureQSTRes(mvarAverages, mrchannel, Application.Channels.RD)
                    If mrsign > 0 Then
                        mr2 = mrmeas
                        mr1 = mr2 * (TMR.Value + 1)
                        pulsetariftorh = mr2 + (mr1 - mr2) * Abs(mvarThreshold / 100)
                    Else
                        mr1 = mrmeas
                        mr2 = mr1 / (TMR.Value + 1)
                        pulsetariftorh = mr2 + (mr1 - mr2) * Abs(mvarThreshold / 100)
                    End If
                End If
                ' Each cycle times one approach to switching at the current bias. Cycles that
                ' reach the timeout add no count.
                For j = 1 To mvarCycles
                    If AbortTest Then Exit For
                    ptset = False
                    inloopsw.StopTiming()
                    ans = False
                    inloopsw.Reset()
                    ' Abs(mrsign) is always 1, so the sweep bias is applied as it is, whatever the
                    ' measure sign.
                    qst.QSTHardware.SetBias(mrchannel, Abs(mrsign) * current)
                    Do
                        rampsweep = MeasureQSTRes(mvarAverages, mrchannel, Application.Channels.RD) ' THE MEAT
                        ' The target is crossed upward for sign +1 and downward for sign -1. The
                        ' watch starts only on the first read that has not crossed, and a crossing
                        ' stops it.
                        If (mrsign > 0 And rampsweep > pulsetariftorh) Or (mrsign < 0 And rampsweep < pulsetariftorh) Then
                            ptset = True
                            inloopsw.StopTiming()
                        ElseIf Not ans Then
                            inloopsw.StartTiming() ' Start first time thru
                            ans = True
                        End If
                    Loop While inloopsw.ElapsedTimems() < 1000 * mvarTimeout And Not ptset
                    ' Between cycles the channel goes back to the read bias saved at the start.
                    qst.QSTHardware.SetBias(mrchannel, pulse(mrchannel)) ' @ zero bias
                    If ptset Then
                        ' The time is converted to a bin index when assigned to Int16. 37 ms with
                        ' 10 ms bins gives 4, and anything past the last bin is clamped into it.
                        reachthresholdAt = inloopsw.ElapsedTimems() / timep

                        If reachthresholdAt >= mvarTimeBins Then reachthresholdAt = mvarTimeBins - 1
                        results.Data.Rows(reachthresholdAt)(i + 1) = CSng(results.Data.Rows(reachthresholdAt)(i + 1)) + 1
                        ' The device is reset again only after a crossing. After a timeout it is
                        ' left as it is for the next cycle.
                        If mvarResetOption = 0 Then
                            qst.QSTHardware.SetFieldNoDelay(0, -1 * mrsign * mvarResetField)
                            GTimer.Wait(10)
                            qst.QSTHardware.SetField(CShort(0), mvarHBias.Value)
                        Else
                            DoPulse(mrchannel, -1 * mrsign * mvarPulseAmp, i > 0)
                        End If
                    End If
                    ' Progress is completed cycles over Cycles times the number of sweep columns,
                    ' leaving out the time column.
                    QSTProgress(Me) = (j + i * mvarCycles) / (mvarCycles * (results.Data.Columns.Count - 1))
                    If doEventsSW.ElapsedTimems() > 250 Then
                        System.Windows.Forms.Application.DoEvents()
                        doEventsSW.Reset()
                    End If
                Next
                ' Turns the counts into a cumulative percentage of all cycles. With 4 cycles and
                ' counts 1, 0, 2, 0 the column becomes 25, 25, 75, 75. Timeouts keep the final
                ' value below 100.
                deltatime = 0
                For k = 0 To results.Data.Rows.Count - 1
                    deltatime += CSng(results.Data.Rows(k)(i + 1)) / mvarCycles
                    results.Data.Rows(k)(i + 1) = Round(100 * deltatime, 2)
                Next
                ' Any nonzero Smoothing counts as enabled.
                If Smoothing Then SmoothDataArray(results.Data, i + 1)
                PlotProbability(1, i)
                i += 1
            Loop While Abs(current - mvarSweepTo) > Abs(sweepStep * i + mvarSweepFrom - mvarSweepTo)
            ' Eventually let's create the plots we need.
            If usestress Then Stress.RunStress(2)
            ' The field is zeroed once after the sweep, including when the sweep was aborted.
            qst.QSTHardware.SetField(CShort(0), 0)
            For i = 1 To results.Data.Columns.Count - 1
                ' Raises a new-data event for each sweep column, numbered from 1 past the time
                ' column.
                RaiseNewDataAvailable(colResults.Count, i, -1, i - 1)
            Next
            ' Statistics are skipped on abort, but normalization, grading and info are still
            ' recorded.
            If Not AbortTest Then results.CalcStats("Data", 1)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", results)
            RaiseNewResultsAvailable(New Integer() {0})
            With qst.GradingParameters
                .GradeTestNet(Me, 0)
                ' Elapsed time is passed in seconds, from the stopwatch reset at the start of the
                ' run.
                results.AddInfo(Me, mySW.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)
                RaiseNewInfoAvailable()
                If Not (AbortTest Or qst.QuasiParameters.ProductionMode) Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End With
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
            ' The Finally block still runs, so hardware state is restored after an error.
            Exit Sub
        Finally
            ' Bias mode is switched back only if this run changed it.
            If Not SavedSenseMode Then GVBiasMode(False)
            qst.QSTHardware.SkipAutoLoGainCal = savedslac
            qst.Barx2G3Parameters.UseQSTADC = savedhqst
            qst.QSTHardware.SetBias(mrchannel, pulse(mrchannel))
            If IsMultiPulsers Then qst.QSTHardware.SetBias(tempch, pulse(tempch))
        End Try

    End Sub

    ''' <summary>
    ''' Opens the database and binds Stress to this test's ID and Setup before giving it the same
    ''' database.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        Try
            GenericSetDBase(DBptr, NewDBase)
            Stress.OwnerTestID = TestID
            Stress.OwnerSetupNumber = Setup
            Stress.SetDBase(NewDBase, voidParam)
            TestChartOptions.SetDBase(NewDBase)
        Catch ex As Exception
            ExceptionHandler("SetDBase", ex, ERRModID)
        End Try

    End Sub
    ''' <summary>
    ''' Writes every parameter to this Setup's row. It does nothing if SetDBase has not supplied a
    ''' connection.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim tmpDataTable As New DataTable
        Dim row As DataRow
        Dim DA As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim cmdBldr As OleDbCommandBuilder
        Try

            cmd = New OleDbCommand("SELECT * FROM STT_ReadDisturb WHERE Setup=" & Setup.ToString, DBptr)
            DA = New OleDbDataAdapter(cmd)
            cmdBldr = New OleDbCommandBuilder(DA)
            ' Brackets quote the generated column names in the update and insert commands.
            cmdBldr.QuotePrefix = "["
            cmdBldr.QuoteSuffix = "]"
            DBptr.Open()
            DA.UpdateCommand = cmdBldr.GetUpdateCommand()
            DA.InsertCommand = cmdBldr.GetInsertCommand()
            ' If no row exists yet a blank one is added, so Update inserts it instead of updating.
            If DA.Fill(tmpDataTable) = 0 Then tmpDataTable.Rows.Add()
            row = tmpDataTable.Rows(0)
            row("Setup") = Setup
            row("SweepFrom") = mvarSweepFrom
            row("SweepTo") = mvarSweepTo
            row("SweepInc") = mvarSweepInc
            row("Cycles") = mvarCycles
            row("HReset") = mvarResetField
            row("Average") = mvarAverages
            row("TMR") = NullableToDB(TMR)
            row("Threshold") = mvarThreshold
            row("Timeout") = mvarTimeout
            row("ResetOption") = mvarResetOption
            row("PulseAmp") = mvarPulseAmp
            row("PulseWidth") = mvarPulseWidth
            row("TimeBins") = mvarTimeBins
            row("HBias") = NullableToDB(mvarHBias)
            row("MeasureSign") = mvarMeasureSign
            row("Smoothing") = Smoothing
            row("MeasVBias") = mvarMeasVBias
            DA.Update(tmpDataTable)

            Stress.StoreParametersNew(TestID, Setup)
            TestChartOptions.StoreParameters(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If Not (DBptr.State = ConnectionState.Closed) Then DBptr.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Every instance reports the shared ID, which also keys the stress and chart records.
    ''' </summary>
    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestID
        End Get
    End Property


    '  This may be called by  InfoToResultCalc list
    Sub PlotProbability(ByRef rsltidx As Int16, ByRef pointnum As Int16)

    End Sub
    Sub RevealSubsets(ByRef rsltidx As Int16)

    End Sub


End Class
