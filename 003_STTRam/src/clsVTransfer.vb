' Runs a four-leg bias sweep on the selected channel under a set bias field, builds a table of
' bias against readings from both sweep directions, and derives switch voltages, switch currents,
' regression fits and a resistance delta from it. RunTest checks the settings, prepares the result
' object and gain, and calls DoRunTest to drive the hardware and fill the Data table. It then
' scans that table for thresholds, and reports, grades and logs the results. Settings live in
' private fields behind validating properties and are persisted per Setup and TestID in the
' STT_VTransfer table; SetDBase must run first, since StoreParameters and RestoreParameters do
' nothing while the connection is Nothing. Hardware state changed during a run (gain select, dual
' channel mode, biases, sense mode, ADC flags, field, sensors) is saved first and put back in
' Finally blocks.
Option Strict On
Imports Quasi97

Public Class clsVTransfer
    Inherits clsQSTTestNET

    ''' <summary>
    ''' Set by SetDBase through GenericSetDBase and cleared by RemoveRecord; StoreParameters and
    ''' RestoreParameters open and close it themselves and exit at once while it is Nothing.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection
    ''' <summary>
    ''' Prefix passed with every ExceptionHandler call in this class.
    ''' </summary>
    Const ERRModID As String = "clsResDelta: "

    ''' <summary>
    ''' Used by CheckRecords and RemoveRecord; the SQL text in StoreParameters and RestoreParameters
    ''' names the same table directly, so a rename has to touch both.
    ''' </summary>
    Const MyTableName As String = "STT_VTransfer"

    ''' <summary>
    ''' Chart settings kept in step with this test's own record: SetDBase, StoreParameters,
    ''' RestoreParameters and RemoveRecord each pass it the same TestID and Setup.
    ''' </summary>
    Public TestChartOptions As New ChartOptions With {.GoodXIncrement = 0.1, .GoodYIncrement = 100}

    ''' <summary>
    ''' Default until RestoreParameters loads the stored value; that value is written to the field
    ''' directly and so skips the 1 to 100 check in Average.
    ''' </summary>
    Private mvarAverage As Short = 10

    ''' <summary>
    ''' Sweep limits and step in mV, per the parameter labels; the defaults sweep -1000 to 1000 in
    ''' steps of 100. DoRunTest sizes its buffers from these three values.
    ''' </summary>
    Private mvarSweepFrom As Single = -1000, mvarSweepTo As Single = 1000, mvarSweepInc As Single = 100
    ''' <summary>
    ''' ResetHl is the first field applied in DoRunTest; HAssist is added to HBias for the first
    ''' pair of sweep legs and subtracted for the second pair.
    ''' </summary>
    Private mvarResetHl As Single, mvarHAssist As Single
    ''' <summary>
    ''' May be null as a parameter, but RunTest and DoRunTest both read .Value, so a value must be
    ''' set before a run.
    ''' </summary>
    Private mvarHBias As Single?
    Private _Channel As Application.Channels
    Public Overridable Property Channel() As Application.Channels
        Get
            Return _Channel
        End Get
        Set(value As Application.Channels)
            _Channel = value
        End Set
    End Property

    ''' <summary>
    ''' SkipBias is the bias magnitude at which every sweep leg starts or ends near zero; it is
    ''' stored and restored but not registered as a parameter.
    ''' </summary>
    Public VoltageThresholdV As Single, SkipBias As Single
    ''' <summary>
    ''' A positive value picks the gain select in RunTest and the range in MaxVoltage; zero or less
    ''' keeps the system gain.
    ''' </summary>
    Public mvarMeasureGain As Short


    Public Property SkipPointDelay As Single = 30
    ''' <summary>
    ''' Wait in ms after each bias step in DoRunTest; zero or less skips the wait.
    ''' </summary>
    Public Property StepDelayms As Single = 0
    ''' <summary>
    ''' True means voltage bias (shown as mV), False current bias (shown as uA); it also chooses the
    ''' formula for Data columns 3 and 4. Stored as BiasMode 0 for True and 1 for False.
    ''' </summary>
    Public Overridable Property VBiasMode As Boolean = True
    ''' <summary>
    ''' Zero plots Data columns 1 and 2 at the end of DoRunTest; any other value plots columns 3 and
    ''' 4.
    ''' </summary>
    Public Property PlotOption As Short

    Public Property HAssist As Single
        Get
            Return mvarHAssist
        End Get
        Set(value As Single)
            ' A value outside the hardware field limits is rejected and the previous value kept,
            ' as in the other validated setters.
            If ValidateItem(value, TestID & ": HAssist", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then
                mvarHAssist = value
            End If

        End Set
    End Property
    Public Property ResetHl As Single
        Get
            Return mvarResetHl
        End Get
        Set(value As Single)
            ' No range check, unlike HAssist and HBias.
            mvarResetHl = value
        End Set
    End Property

    Public Property MeasureGain As Short
        Get
            Return mvarMeasureGain
        End Get
        Set(value As Short)
            mvarMeasureGain = value
        End Set
    End Property
    Public Property HBias As Single?
        Get
            Return mvarHBias
        End Get
        Set(value As Single?)
            ' Null is accepted without a check; a non-null value must lie within the hardware
            ' field limits, or the old value stays.
            If value.HasValue AndAlso ValidateItem(value.Value, "HBias", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) = False Then
                Exit Property
            End If

            mvarHBias = value
        End Set
    End Property
    Public Property SweepTo As Single
        Get
            Return mvarSweepTo
        End Get
        Set(value As Single)
            ' ValidatePulseAmp decides the limits; a rejected value leaves the old one.
            If ValidatePulseAmp(value, " Sweep To") Then
                mvarSweepTo = value
            End If
        End Set
    End Property
    Public Property SweepInc As Single
        Get
            Return mvarSweepInc
        End Get
        Set(value As Single)
            ' The upper limit is the current span abs(SweepTo - SweepFrom), so the outcome depends
            ' on setting order: with From -1000 and To 1000 any step up to 2000 passes, but with
            ' From equal to To the allowed maximum is zero.
            If ValidateItem(Of Single)(value, "Sweep Inc", 0.001, Math.Abs(mvarSweepTo - mvarSweepFrom)) Then
                mvarSweepInc = value
            End If
        End Set
    End Property
    Public Property SweepFrom As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(value As Single)
            If ValidatePulseAmp(value, " Sweep From") Then
                mvarSweepFrom = value
            End If
        End Set
    End Property

    Public Property Average As Short
        Get
            Return mvarAverage
        End Get
        Set(value As Short)
            ' Averages are limited to 1 to 100.
            If ValidateItem(Of Short)(value, "Averages", 1, 100) Then
                mvarAverage = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A percentage multiplied by TMR to form the switch factor 1 + TMR * ResistanceThreshold /
    ''' 100; TMR 0.5 and 20 give 1.1. When TMR is null the factor is null, every comparison using it
    ''' is Nothing, and no switch is ever detected.
    ''' </summary>
    Public Property ResistanceThreshold As Single
    ''' <summary>
    ''' With StopOnThreshold set, DoRunTest ends legs 0 and 2 early once a switch is seen, after
    ''' ExtraSteps further points.
    ''' </summary>
    Public Property StopOnThreshold As Boolean
    Public Property ExtraSteps As Short
    Public Property TMR As Single?

    Public Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            ' Unavailable when qst.QSTHardware is present but qst.Barx2G3Parameters is not.
            Return qst.QSTHardware.Present And Not qst.Barx2G3Parameters.Present
        End Get
    End Property

    ''' <summary>
    ''' Registers each user-visible setting in colParameters by property name and marks the two
    ''' nullable ones with AllowNull. It hands them to DefaultParamSet when there is one and
    ''' registers the result names from myNV.
    ''' </summary>
    Public Sub New()
        MyBase.New

        Try
            colParameters.Add(New clsTestParam("Averages", NameOf(Average), Me, Average.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep From (mV)", NameOf(SweepFrom), Me, SweepFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep To (mV)", NameOf(SweepTo), Me, SweepTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep Inc (mV)", NameOf(SweepInc), Me, SweepInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("H Bias (Oe)", NameOf(HBias), Me, GetType(Single?), True, True, Nothing, Nothing) With {.AllowNull = True})

            colParameters.Add(New clsTestParam("Reset Hl (Oe)", NameOf(ResetHl), Me, ResetHl.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("H Assist (Oe)", NameOf(HAssist), Me, HAssist.GetType, True, True, Nothing, Nothing))

            colParameters.Add(New clsTestParam("TMR", NameOf(TMR), Me, GetType(Single?), True, True, Nothing, Nothing) With {.AllowNull = True})

            ' The remaining parameters are registered with both flags False; Bias Mode and Channel
            ' get display converters.
            colParameters.Add(New clsTestParam("Delay (ms)", NameOf(StepDelayms), Me, StepDelayms.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Skip Range Delay (ms)", NameOf(SkipPointDelay), Me, SkipPointDelay.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Measure Gain", NameOf(MeasureGain), Me, MeasureGain.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Bias Mode", NameOf(VBiasMode), Me, VBiasMode.GetType, False, False, Nothing, AddressOf BiasUnits))
            colParameters.Add(New clsTestParam("Channel", NameOf(Channel), Me, Channel.GetType, False, False, Nothing, AddressOf ChannelStr))
            If DefaultParamSet IsNot Nothing Then
                DefaultParamSet.RegisterNullableParams(colParameters)
            End If
            RegisterResults(CObj(myNV))
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Display converter for the Channel parameter: the enum value is used as the index into
    ''' ChannelNames.
    ''' </summary>
    Function ChannelStr(chan As Object) As String
        Return ChannelNames(CInt(chan))
    End Function
    ''' <summary>
    ''' Display converter for Bias Mode: True shows mV, False uA.
    ''' </summary>
    Function BiasUnits(vbMode As Object) As String
        Return If(CBool(vbMode), "mV", "uA")
    End Function

    ''' <summary>
    ''' A positive MeasureGain picks the range directly (1 gives 5000 down to 5 giving 100);
    ''' otherwise qst.SystemParameters.ResGain picks it, with ResGain n matching MeasureGain n + 2
    ''' and ResGain 4 matching MeasureGain 1, the same pairing RunTest uses for
    ''' ResistanceGainSelect. Unlisted values give 0.
    ''' </summary>
    Function MaxVoltage() As Single
        Dim myRange As Single

        If MeasureGain > 0 Then
            Select Case MeasureGain
                Case 1
                    myRange = 5000 '1=5 uA H1
                Case 2
                    myRange = 3000 '2=3uA H3
                Case 3
                    myRange = 1000 '3=1uA H10
                Case 4
                    myRange = 300 '4=0.3 uA H30
                Case 5
                    myRange = 100 '5=0.1 uA H100
                Case Else
                    myRange = 0
            End Select

        Else
            Select Case qst.SystemParameters.ResGain
                Case 0
                    myRange = 3000 '2=3uA H3
                Case 1
                    myRange = 1000 '3=1uA H10
                Case 2
                    myRange = 300 '4=0.3 uA H30
                Case 3
                    myRange = 100 '5=0.1 uA H100
                Case 4
                    myRange = 5000 '1=5 uA H1
                Case Else
                    myRange = 0
            End Select
        End If

        Return myRange
    End Function

    ''' <summary>
    ''' Only Gainselect is used, and only when TesterConfig is 8; the default -1 leaves
    ''' ResistanceGainSelect unchanged.
    ''' </summary>
    Private Sub SelectProperGain(ByRef Channel As Short, Optional ByRef Gainselect As Short = -1)

        If qst.QSTHardware.TesterConfig = 8 Then 'gain settings for Barx2 only
            With qst.Barx2G3Parameters
                If Gainselect >= 0 Then .ResistanceGainSelect = Gainselect
                'voltage setting is dependend on the setup
            End With
        End If
    End Sub
    Public Overrides Function CheckRecords(NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, MyTableName)
    End Function

    ''' <summary>
    ''' Empties colResults and notifies listeners, optionally asking for a plot refresh.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional doRefreshPlot As Boolean = False)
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
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return 369UI
        End Get
    End Property

    ''' <summary>
    ''' Deletes this test's row and its chart options, then drops the connection, so Store and
    ''' Restore do nothing until SetDBase runs again.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MyTableName)
        TestChartOptions.RemoveRecord(TestID, Setup)
        DBptr = Nothing
    End Sub

    ''' <summary>
    ''' Loads each persisted setting for the current Setup and TestID straight into the backing
    ''' fields, bypassing the property checks; only Channel and the plain properties go through
    ''' their setters.
    ''' </summary>
    Public Overrides Sub RestoreParameters()

        If DBptr Is Nothing Then Exit Sub
        Try
            Dim Reader As OleDb.OleDbDataReader
            Dim SQLcmd As OleDb.OleDbCommand, InsertCmd As OleDb.OleDbCommand


            ' Positional OleDb parameters: the order of the AddWithValue calls must match the ?
            ' marks.
            SQLcmd = New OleDb.OleDbCommand("SELECT * FROM STT_VTransfer WHERE Setup=? AND TestID=?", DBptr)
            SQLcmd.Parameters.AddWithValue("@Setup", Setup)
            SQLcmd.Parameters.AddWithValue("@TestID", TestID)

            DBptr.Open()
            Reader = SQLcmd.ExecuteReader

            ' When no row exists, a row holding only the keys is inserted and read back, so the
            ' other columns hold whatever the table gives a new row; a null there makes the
            ' conversions below throw into the Catch.
            If Reader.Read = False Then     ' No setup yet, insert record
                Reader.Close()
                InsertCmd = New OleDb.OleDbCommand("INSERT INTO STT_VTransfer (Setup,TestID) VALUES (?,?)", DBptr)
                InsertCmd.Parameters.AddWithValue("@Setup", CInt(Setup))
                InsertCmd.Parameters.AddWithValue("@TestID", TestID)
                InsertCmd.ExecuteNonQuery()
                Reader = SQLcmd.ExecuteReader
                Reader.Read()
            End If

            ' Column names differ from property names (FromBias for SweepFrom, RThreshold for
            ' ResistanceThreshold, DelayMs for StepDelayms) and must match those written in
            ' StoreParameters.
            mvarMeasureGain = CShort(Reader("MeasureGain"))
            mvarAverage = CShort(Reader("Averages"))
            mvarSweepFrom = CSng(Reader("FromBias"))
            mvarSweepTo = CSng(Reader("ToBias"))
            mvarSweepInc = CSng(Reader("IncBias"))
            ' HBias and TMR may be null, so they go through NullableFromDB instead of a plain
            ' conversion.
            NullableFromDB(Reader("HBias"), mvarHBias)
            SkipBias = CSng(Reader("SkipBias"))
            ResistanceThreshold = CSng(Reader("RThreshold"))
            StopOnThreshold = CBool(Reader("StopOnThreshold"))
            NullableFromDB(Reader("TMR"), TMR)
            ExtraSteps = CShort(Reader("ExtraSteps"))
            mvarResetHl = CSng(Reader("ResetHl"))
            mvarHAssist = CSng(Reader("HAssist"))
            StepDelayms = CSng(Reader("DelayMs"))
            PlotOption = CShort(Reader("PlotOption"))
            ' BiasMode 0 means voltage bias, matching the IIf in StoreParameters.
            VBiasMode = CShort(Reader("BiasMode")) = 0
            Channel = CType(Reader("Channel"), Application.Channels)

            TestChartOptions.RestoreParameters(TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' Closes the connection on every path, including when the read throws.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one measurement. It checks the settings, puts a new ResultNet at index 0 of colResults
    ''' and sets the gain. DoRunTest fills the Data table, and this method then derives the switch
    ''' points, regressions and resistance delta, and publishes, grades and logs them.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim Rhslope As Double, Rlslope As Double, Rh_R2 As Double, Rl_R2 As Double
        Dim xx As Short, bb As Short, nPts As Short
        Dim TurnRes As Single
        Dim Rhrpearson As Double, Rlrpearson As Double
        Dim myResult As New ResultNet
        Dim myCurGainSelect As Short
        Dim myextendedSense As Boolean
        Dim NC As Short
        Dim myCStopwatch As New CStopWatchMM
        Dim myFieldOK As Boolean
        Dim IHigh() As Double, Rhigh() As Double
        Dim Turn As Short


        Try
            ' Saved so Finally can restore the gain select; it is changed only when MeasureGain is
            ' positive.
            myCurGainSelect = CShort(qst.Barx2G3Parameters.ResistanceGainSelect)
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            qst.Normalization.InitTest(TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            ' Or does not short-circuit, so all three checks run; any failure sets the global
            ' abort flag. HBias.Value throws when HBias is null, which lands in the Catch.
            If ValidatePulseAmp(mvarSweepFrom, "SweepFrom") = False _
            Or ValidatePulseAmp(mvarSweepTo, "Sweep To") = False _
            Or ValidateItem(mvarHBias.Value, "hBias", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) = False Then
                qst.QuasiParameters.AbortTest = True
                Exit Sub
            End If

            ' Local copy of the abort state that the sweep loop in DoRunTest checks.
            AbortTest = qst.QuasiParameters.AbortTest

            ' Dual channel mode is forced off for the run and restored in Finally.
            myextendedSense = qst.Hardware.DualChanMode
            qst.Hardware.DualChanMode = False

            If qst.OptionsParameters.AutoClearResults Then ClearResults(False)
            myCStopwatch.Restart()

            ' Inserted at index 0, so the newest result is first; RaiseNewResultsAvailable({0})
            ' below refers to that index.
            colResults.Insert(0, myResult)

            myResult.AddParameters(colParameters)

            ' Data layout used throughout: column 0 is the bias axis, 1 the reading from legs
            ' stepping toward SweepTo, 2 from legs stepping toward SweepFrom, and 3 and 4 values
            ' derived from column 0 with 1 and 2.
            With myResult.Data.Columns
                .Clear()
                .Add("Bias (mV)", GetType(Single))
                .Add("Forw (Ohm)", GetType(Single))
                .Add("Rev (Ohm)", GetType(Single))

                If VBiasMode Then
                    .Add("Forw (mA)", GetType(Single))
                    .Add("Rev (mA)", GetType(Single))
                Else
                    .Add("Forw (mV)", GetType(Single))
                    .Add("Rev (mV)", GetType(Single))
                End If
            End With

            myResult.AddResult(myNV.Forw, 0, 1, True)
            myResult.AddResult(myNV.Rev, 0, 1, True)
            myResult.AddResult(myResult.Data.Columns(3).ColumnName, 0, 1, True)  'Hold res values
            myResult.AddResult(myResult.Data.Columns(4).ColumnName, 0, 1, True)  'Hold res values

            ' MeasureGain 1 selects gain 4, and higher values select MeasureGain - 2 (2 gives 0, 5
            ' gives 3), mirroring MaxVoltage; zero or less leaves the current selection.
            Select Case MeasureGain
                Case 1
                    qst.Barx2G3Parameters.ResistanceGainSelect = 4
                Case Is > 1
                    qst.Barx2G3Parameters.ResistanceGainSelect = CType((MeasureGain - 1) - 1, Short)
            End Select

            DoRunTest(myResult, 1)

            myResult.CalcStats("Data", 1)

            ' Turn becomes the first row with positive bias; if there is none it stays 0.
            For xx = 0 To CShort(myResult.Data.Rows.Count - 1)
                If CSng(myResult.Data.Rows(xx).Item(0)) > 0 Then
                    Turn = xx
                    Exit For
                End If
            Next

            ' The forward resistance at that row is the base for both switch thresholds below.
            TurnRes = CSng(myResult.Data.Rows(Turn).Item(1))

            ' Rh switch: the first row whose forward resistance reaches TurnRes times the switch
            ' factor; for TurnRes 1000 and factor 1.1, the first row at or above 1100. Its bias is
            ' recorded as RHV and 1000 * bias / resistance as RHI.
            For xx = 0 To CShort(myResult.Data.Rows.Count - 1)
                If CSng(myResult.Data.Rows(xx).Item(1)) >= TurnRes * (1 + TMR * ResistanceThreshold / 100) Then
                    myFieldOK = True
                    myResult.AddResult(myNV.RHV, myResult.Data.Rows(xx).Item(0), 1, False)
                    ' A zero resistance is overwritten with 0.001 in the table, so the RHI
                    ' division has a non-zero divisor.
                    If CSng(myResult.Data.Rows(xx).Item(1)) = 0 Then myResult.Data.Rows(xx).Item(1) = 0.001
                    myResult.AddResult(myNV.RHI, 1000 * CSng(myResult.Data.Rows(xx).Item(0)) / CSng(myResult.Data.Rows(xx).Item(1)), 1, False)
                    ' NC marks the switch row and is where the Rl search below starts.
                    NC = xx
                    Exit For
                End If
            Next

            ' Sized for every row; only the first nPts entries go to the regression.
            ReDim IHigh(0 To myResult.Data.Rows.Count - 1)
            ReDim Rhigh(0 To UBound(IHigh))

            nPts = 0
            ' After the search loop, xx is the switch row, or Rows.Count when none was found, so
            ' the fit covers Turn up to the row before the switch, or to the last row.
            For bb = Turn To CShort(xx - 1)
                IHigh(nPts) = CDbl(myResult.Data.Rows(bb).Item(0))
                Rhigh(nPts) = 1000 * CSng(myResult.Data.Rows(bb).Item(0)) / CSng(myResult.Data.Rows(bb).Item(1))

                nPts += 1S
            Next

            ' Fits 1000 * bias / resistance against bias; the slope, R2 and r variables are the
            ' ones reported below.
            regress.RegressionQ(IHigh, Rhigh, nPts, Rhslope, Rh_R2, 0, Rhrpearson, 0)

            ' Without an Rh switch, the Rl search starts from the last row.
            If Not myFieldOK Then
                NC = CShort(myResult.Data.Rows.Count - 1)
            End If

            ' Turn is reused: scanning down, it becomes the highest-indexed row with negative
            ' bias.
            Turn = -1
            If TurnRes > 0 Then  ' only look at negative resistance values if the test bias was greater than zero
                ' Rl switch: scanning down from NC, the first row whose reverse resistance is at
                ' most TurnRes times the same factor used for Rh. A hit leaves xx on that row; no
                ' hit leaves xx at -1.
                For xx = NC To 0 Step -1
                    If CSng(myResult.Data.Rows(xx).Item(0)) < 0 And Turn < 0 Then Turn = xx

                    If CSng(myResult.Data.Rows(xx).Item(2)) <= TurnRes * (1 + TMR * ResistanceThreshold / 100) Then
                        myFieldOK = True
                        myResult.AddResult(myNV.RLV, myResult.Data.Rows(xx).Item(0), 1, False)
                        If CSng(myResult.Data.Rows(xx).Item(2)) = 0 Then myResult.Data.Rows(xx).Item(2) = 0.001
                        myResult.AddResult(myNV.RLI, 1000 * CSng(myResult.Data.Rows(xx).Item(0)) / CSng(myResult.Data.Rows(xx).Item(2)), 1, False)

                        Exit For
                    End If
                Next
            Else
                ' With TurnRes not positive, xx and Turn are both -1, so the Rl fit loop below
                ' runs zero times.
                xx = -1
            End If

            Dim Ilow() As Double, Rlow() As Double
            ReDim Ilow(0 To myResult.Data.Rows.Count - 1)
            ReDim Rlow(0 To UBound(Ilow))

            nPts = 0
            ' Steps down from the last negative-bias row to the row just above the Rl switch; with
            ' Turn at -1 it does not run.
            For bb = Turn To CShort(xx + 1) Step -1
                Ilow(nPts) = CSng(myResult.Data.Rows(bb).Item(0))
                Rlow(nPts) = 1000 * CSng(myResult.Data.Rows(bb).Item(0)) / CSng(myResult.Data.Rows(bb).Item(2))
                nPts += 1S
            Next

            regress.RegressionQ(Ilow, Rlow, nPts, Rlslope, Rl_R2, 0, Rlrpearson, 0)
            If Not myFieldOK Then
                NC = CShort(myResult.Data.Rows.Count - 1)
            End If

            ' The fit from the Rh rows is stored under the RLX2, RLX and RLR names, and the Rl fit
            ' under RHX2, RHX and RHR; slope and R2 are rounded to 6 places, r to 1.
            myResult.AddResult(myNV.RLX2, System.Math.Round(Rhslope, 6), 1, False)
            myResult.AddResult(myNV.RLX, System.Math.Round(Rh_R2, 6), 1, False)
            myResult.AddResult(myNV.RLR, System.Math.Round(Rhrpearson, 1), 1, False)

            myResult.AddResult(myNV.RHX2, System.Math.Round(Rlslope, 6), 1, False)
            myResult.AddResult(myNV.RHX, System.Math.Round(Rl_R2, 6), 1, False)
            myResult.AddResult(myNV.RHR, System.Math.Round(Rlrpearson, 1), 1, False)


            ' resDelta is 100 times half the ratio of the fifth to the second column in the first
            ' Results row; 10 and 1000 give 0.5. A zero divisor records a fixed 1000000 instead.
            If CSng(myResult.Results.Rows(0)(1)) <> 0 Then
                myResult.AddResult(myNV.resDelta, 100 * (CSng(myResult.Results.Rows(0)(4)) / CSng(myResult.Results.Rows(0)(1)) / 2), 1, True)
            Else
                myResult.AddResult(myNV.resDelta, 1000000, 1, True)
            End If

            ' After normalization the result is announced and graded, its elapsed seconds are
            ' stored, and it is logged when not aborted and outside production mode.
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", myResult)


            RaiseNewResultsAvailable({0})
            qst.GradingParameters.GradeTestNet(Me, 0)
            myResult.AddInfo(Me, myCStopwatch.ElapsedMilliseconds / 1000.0F, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            If AbortTest = False Then
                If qst.QuasiParameters.ProductionMode = False Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)

            End If




        Catch ex As Exception

            ExceptionHandler("RunTest", ex, ERRModID)
        Finally

            ' Puts back only what this run changed: the gain select when MeasureGain was positive,
            ' and the dual channel mode.
            If MeasureGain > 0 Then qst.Barx2G3Parameters.ResistanceGainSelect = myCurGainSelect
            qst.Hardware.DualChanMode = myextendedSense
        End Try
    End Sub

    ''' <summary>
    ''' Adds the first three comma-separated fields of each line of rdeltatest.csv, in the
    ''' application folder, as rows of rslt.Data; a line with fewer fields throws into the Catch,
    ''' which reports under the name RunTest.
    ''' </summary>
    Private Sub ReadTestFile(ByRef rslt As ResultNet)
        Dim filenumber As Integer
        Dim xstr() As String
        Dim readstr As String
        Dim linecnt As Short
        Try
            filenumber = FreeFile()
            FileSystem.FileOpen(filenumber, My.Application.Info.DirectoryPath & "\rdeltatest.csv", OpenMode.Input)

            linecnt = -1
            With rslt.Data
                Do While Not EOF(filenumber)

                    readstr = LineInput(filenumber)

                    linecnt += 1S
                    xstr = readstr.Split(CChar(","))

                    rslt.Data.Rows.Add(xstr(0), xstr(1), xstr(2))

                Loop
            End With
            FileSystem.FileClose(filenumber)


        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        End Try

    End Sub


    ''' <summary>
    ''' Maps 1 to 2, 2 to 0, 3 and 4 to themselves, and anything else to 0.
    ''' </summary>
    Private Function NewBiasRange(ByRef mybiaslistidx As Short) As Short
        Select Case mybiaslistidx
            Case 1S
                Return 2S
            Case 2S
                Return 0S
            Case 3S
                Return 3S
            Case 4S
                Return 4S

            Case Else
                Return 0S
        End Select

    End Function
    ''' <summary>
    ''' Runs four sweep legs, each a SweepTable row of start, end and step, then merges them into
    ''' rslt.Data so that each row holds one bias point with readings from both directions. Bias,
    ''' sense mode, ADC flags, field and sensors are changed for the sweep and restored in Finally.
    ''' </summary>
    Private Sub DoRunTest(ByRef rslt As ResultNet, ByRef cycle As Short)

        Dim myListidx As Short
        Dim SweepTable(0 To 3, 0 To 2) As Single

        Dim mysetBias As Single
        Dim myReadVal As Single, i As Short, myMaxbias As Short
        Dim NewR As Boolean

        Dim myBiasR As Short, myBiasF As Short
        Dim myFWDR As Short
        Dim mySense As Boolean
        Dim myRevBias As Single
        Dim retTestbias As Single

        Dim myResults(0 To 1) As Single, myBias(0 To 1) As Single
        Dim myStepcnt As Integer
        Dim mydonesweep As Boolean, myPastEnd As Boolean

        Dim myCStopwatch As New CStopWatchMM, mySkipStopwatch As New CStopWatchMM

        Dim myCVoltage As Single, myQSTadcVoltage As Single

        Dim myAuxSaveStruct As New AuxSaveStruct

        Dim myBiasSetting As Single
        Dim mysave0QSTADC As Boolean, mysave0AutoLoGainCal As Boolean
        Dim NC As Short, bb As Short


        Try


            Dim My_qst_system As clsSystem = qst.SystemParameters
            Dim mypulser As QST2001Plus = qst.QSTHardware

            ' MRChannel 0 uses pulser 0 for the forward bias and 1 for the other; 1 swaps them.
            ' Any other value leaves both at 0.
            Select Case qst.QSTHardware.MRChannel
                Case 0
                    myBiasF = 0
                    myBiasR = 1
                Case 1
                    myBiasF = 1
                    myBiasR = 0
            End Select


            ' Original biases are kept for the Finally block.
            myBias(myBiasF) = qst.QSTHardware.GetBias(myBiasF)

            If IsMultiPulsers Then
                myBias(myBiasR) = qst.QSTHardware.GetReadBias(myBiasR)
            End If
            mysave0QSTADC = qst.Barx2G3Parameters.UseQSTADC
            mysave0AutoLoGainCal = qst.QSTHardware.SkipAutoLoGainCal


            qst.QSTHardware.SkipAutoLoGainCal = False
            qst.Barx2G3Parameters.UseQSTADC = True
            ' On RD, the pulser's sense mode is switched to match VBiasMode, and the second pulser
            ' is zeroed when there are several. Other channels go through PrepareChannel, which
            ' fills myAuxSaveStruct for RestoreChannelParams.
            If Channel = Application.Channels.RD Then
                mySense = Pulsers(myBiasF).CurrentSenseMode
                If mySense <> VBiasMode Then
                    GVBiasMode(VBiasMode)
                End If

                If IsMultiPulsers Then qst.QSTHardware.SetBias(myBiasR, 0)
            Else
                PrepareChannel(myBiasF, CType(Channel, Quasi97.Application.Channels), myAuxSaveStruct)
            End If

            ' Sensors stay off for the whole sweep; the field goes first to ResetHl, then to HBias
            ' + HAssist.
            qst.QSTHardware.SensorsEnabled = False
            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarResetHl)
            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias.Value + mvarHAssist)
            myStepcnt = 0

            ' Points allowed per leg: 10 plus the full span in steps; -1000 to 1000 by 100 gives
            ' 30, so the arrays hold indices 0 to 30.
            Dim mynumptstolookat As Integer = CInt(10 + Math.Abs(mvarSweepTo - mvarSweepFrom) / mvarSweepInc)
            Dim myVa(0 To 3, 0 To mynumptstolookat) As Single
            Dim myIa(0 To 3, 0 To mynumptstolookat) As Single
            Dim myDonecnt(0 To 3) As Short

            ' myRevBias is the step, signed toward SweepTo.
            If mvarSweepTo > mvarSweepFrom Then
                myRevBias = Math.Abs(mvarSweepInc)
            Else
                myRevBias = -Math.Abs(mvarSweepInc)
            End If

            ' Legs in run order: 0 from SkipBias (signed like SweepTo) out to SweepTo, 1 back from
            ' SweepTo, 2 from SkipBias (signed like SweepFrom) out to SweepFrom, 3 back. With
            ' -1000, 1000, step 100 and SkipBias 0: 0 to 1000, 1000 to 0, 0 to -1000, -1000 to 0.
            SweepTable(2, 0) = Math.Sign(mvarSweepFrom) * SkipBias
            SweepTable(2, 1) = mvarSweepFrom
            SweepTable(2, 2) = -myRevBias
            ' myMaxbias is the larger leg length in steps and scales the progress value; in the
            ' example this line gives -10 and the next 10, so it is 10.
            myListidx = CShort((mvarSweepFrom - Math.Sign(mvarSweepFrom) * SkipBias) / myRevBias)
            If myListidx > myMaxbias Then myMaxbias = myListidx

            SweepTable(3, 0) = mvarSweepFrom
            SweepTable(3, 1) = Math.Sign(mvarSweepFrom) * SkipBias
            SweepTable(3, 2) = myRevBias

            SweepTable(0, 0) = Math.Sign(mvarSweepTo) * SkipBias
            SweepTable(0, 1) = mvarSweepTo
            SweepTable(0, 2) = myRevBias

            myListidx = CShort((mvarSweepTo - Math.Sign(mvarSweepTo) * SkipBias) / myRevBias)
            If myListidx > myMaxbias Then myMaxbias = myListidx

            SweepTable(1, 0) = mvarSweepTo
            SweepTable(1, 1) = Math.Sign(mvarSweepTo) * SkipBias
            SweepTable(1, 2) = -myRevBias

            ' Low-gain calibration runs once here with SkipAutoLoGainCal cleared, then the flag is
            ' set for the sweep; the saved value returns in Finally.
            qst.QSTHardware.SkipAutoLoGainCal = False
            qst.Barx2G3Parameters.AutoLoGainCal(2S, -1)
            qst.QSTHardware.SkipAutoLoGainCal = True

            ' The table is grown to one row more than the point limit only when it is short;
            ' surplus rows are cut after the sweep.
            If rslt.Data.Rows.Count < mynumptstolookat + 1 Then
                rslt.Data.Rows.Clear()
                For myStepcnt = 0 To mynumptstolookat
                    rslt.Data.Rows.Add()
                Next
            End If

            mydonesweep = True
            For myListidx = 0S To 3S
                i = 0
                ' Field HBias + HAssist holds for legs 0 and 1, and HBias - HAssist for legs 2 and
                ' 3.
                If myListidx = 0 Then
                    qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias.Value + HAssist)
                ElseIf myListidx = 2 Then
                    qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, mvarHBias.Value - HAssist)
                End If

                ' Counts points from a detected switch; -1 means none yet in this leg.
                myFWDR = -1S

                If myListidx = 2 Then mydonesweep = True

                Do
                    ' Each setting is start + step * i, rounded to 5 places so float error does
                    ' not creep into the points.
                    myBiasSetting = CSng(Math.Round(CDbl(SweepTable(myListidx, 0) + SweepTable(myListidx, 2) * i), 5))


                    If Channel = Application.Channels.RD Then
                        ' In voltage mode the mV setting goes to the pulser as is; in current mode
                        ' it is divided by 1000.
                        qst.QSTHardware.SetBias(myBiasF, CSng(IIf(VBiasMode, myBiasSetting, myBiasSetting / 1000)))

                    Else

                        ' Other channels take the setting scaled by 0.001; SetAuxBias returns the
                        ' bias used, which divides the reading below.
                        mysetBias = myBiasSetting * 0.001F

                        NewR = False

                        retTestbias = SetAuxBias(mysetBias, NewR, myBiasF, myAuxSaveStruct, mvarMeasureGain)
                    End If

                    If StepDelayms > 0 Then GTimer.Wait(StepDelayms)

                    ' Voltage mode on RD: the reading is measured voltage over measured current,
                    ' less the ADC voltage from MeasureVBias, and the voltage itself is the bias
                    ' axis value.
                    If VBiasMode And Channel = Application.Channels.RD Then
                        myCVoltage = MeasureVBias(myBiasF, mvarAverage, myQSTadcVoltage)
                        retTestbias = MeasureQSTIBias(Average, myCVoltage, myBiasF)
                        myReadVal = CSng(myCVoltage / retTestbias - myQSTadcVoltage)
                        myIa(myListidx, i) = myCVoltage
                    Else

                        ' Otherwise the reading is 1000 times the low-gain read over the bias, and
                        ' the bias times 1000 is the axis value.
                        If Channel = Application.Channels.RD Then retTestbias = qst.QSTHardware.GetBias(myBiasF)

                        myCVoltage = 1000 * qst.QSTHardware.HReadLoGain(myBiasF, mvarAverage, 0)

                        myReadVal = myCVoltage / retTestbias

                        myIa(myListidx, i) = CSng(retTestbias * 1000)
                    End If
                    myVa(myListidx, i) = myReadVal

                    ' Switch detection happens only in legs 0 and 2. Leg 0 looks for a rise to the
                    ' previous point times the factor, and leg 2 for a drop to the previous point
                    ' times 1 - TMR * ResistanceThreshold / 100. Only the first hit in a leg
                    ' counts.
                    If myListidx = 0 And i > 0 Then
                        If myVa(myListidx, i) >= myVa(myListidx, i - 1) * (1 + TMR * ResistanceThreshold / 100) Then
                            If myFWDR < 0 Then

                                myResults(0) = myIa(myListidx, i)
                                myFWDR = 0
                            End If
                        End If


                    ElseIf myListidx = 2 And i > 0 Then

                        If myVa(myListidx, i) <= myVa(myListidx, i - 1) * (1 - TMR * ResistanceThreshold / 100) AndAlso myFWDR < 0 Then

                            myResults(1) = myIa(myListidx, i)
                            myFWDR = 0
                        End If
                    End If

                    ' The counter reaches 1 on the detecting point; with ExtraSteps 2 and
                    ' StopOnThreshold set, the loop ends after two more points.
                    If myFWDR >= 0 Then
                        myFWDR += 1S
                    End If

                    i += 1S

                    ' A leg ends once the next setting passes the end by more than half a step, so
                    ' float error cannot drop the end point: for 0 to 1000 by 100, i = 11 gives
                    ' 1100 > 1050, ending the leg after 11 points.
                    If SweepTable(myListidx, 2) > 0 Then
                        myPastEnd = SweepTable(myListidx, 0) + SweepTable(myListidx, 2) * i > SweepTable(myListidx, 1) + SweepTable(myListidx, 2) / 2

                    Else
                        myPastEnd = SweepTable(myListidx, 0) + SweepTable(myListidx, 2) * i < SweepTable(myListidx, 1) + SweepTable(myListidx, 2) / 2

                    End If
                    ' Progress is (leg * myMaxbias + i) / (4 * myMaxbias); leg 2 at i = 5 with
                    ' myMaxbias 10 gives 0.625.
                    QSTProgress(Me) = CSng((myListidx * myMaxbias + i) / (4 * myMaxbias))
                Loop Until AbortTest Or myFWDR >= 1S + ExtraSteps And StopOnThreshold Or myPastEnd

                ' After an early stop, the return leg starts from the last setting, so legs 1 and
                ' 3 retrace the grid of legs 0 and 2.
                If (myListidx = 0 Or myListidx = 2) And StopOnThreshold = True Then
                    SweepTable(myListidx + 1S, 0) = myBiasSetting

                End If

                ' Points measured per leg, used to pair the legs below.
                myDonecnt(myListidx) = i

                If AbortTest Then Exit For
            Next

            If AbortTest = False Then

                i = 0S

                ' NC is the shorter of legs 0 and 1 and bb the shorter of legs 2 and 3, so each
                ' row gets a reading from both directions; the table is then cut to NC + bb rows.
                If myDonecnt(1) < myDonecnt(0) Then
                    NC = myDonecnt(1)
                Else
                    NC = myDonecnt(0)
                End If

                If myDonecnt(2) < myDonecnt(3) Then
                    bb = myDonecnt(2)
                Else
                    bb = myDonecnt(3)
                End If


                Do While rslt.Data.Rows.Count > NC + bb
                    rslt.Data.Rows.RemoveAt(NC + bb)
                Loop


                ' Columns 0 and 1 fill in bias order: leg 3 (SweepFrom toward zero), then leg 0
                ' (zero toward SweepTo). Walking i back down, leg 1 and then leg 2 fill column 2,
                ' so each reverse reading lands on the row with the same setting.
                For myStepcnt = 0 To bb - 1
                    rslt.Data.Rows(i).Item(0) = myIa(3, myStepcnt)
                    rslt.Data.Rows(i).Item(1) = myVa(3, myStepcnt)

                    i += 1S
                Next

                For myStepcnt = 0 To NC - 1
                    rslt.Data.Rows(i).Item(0) = myIa(0, myStepcnt)
                    rslt.Data.Rows(i).Item(1) = myVa(0, myStepcnt)

                    i += 1S
                Next

                For myStepcnt = 0 To NC - 1
                    i -= 1S
                    rslt.Data.Rows(i).Item(2) = myVa(1, myStepcnt)
                Next

                For myStepcnt = 0 To bb - 1
                    i -= 1S
                    rslt.Data.Rows(i).Item(2) = myVa(2, myStepcnt)
                Next
            End If


            ' Columns 3 and 4 for every row: voltage mode gives 1000 * column 0 / resistance (500
            ' over 1000 gives 500), and current mode 0.001 * column 0 * resistance (500 and 1000
            ' give 500).
            For myStepcnt = 0 To rslt.Data.Rows.Count - 1

                Dim ra As DataRow = rslt.Data.Rows(myStepcnt)
                If VBiasMode Then

                    ra.Item(3) = 1000 * CSng(ra.Item(0)) / CSng(ra.Item(1))
                    ra.Item(4) = 1000 * CSng(ra.Item(0)) / CSng(ra.Item(2))
                Else

                    ra.Item(3) = 0.001F * CSng(ra.Item(0)) * CSng(ra.Item(1))
                    ra.Item(4) = 0.001F * CSng(ra.Item(0)) * CSng(ra.Item(2))
                End If

            Next

            If PlotOption = 0 Then
                RaiseNewDataAvailable(colResults.Count, 1, -1, 0)
                RaiseNewDataAvailable(colResults.Count, 2, -1, 1)
            Else

                RaiseNewDataAvailable(colResults.Count, 3, -1, 0)
                RaiseNewDataAvailable(colResults.Count, 4, -1, 1)
            End If

        Catch ex As Exception
            ExceptionHandler("DoRunTest", ex, ERRModID)
        Finally
            ' Undoes the setup on every path: sense mode and both biases on RD, the auxiliary
            ' channel otherwise, then the ADC flags, the default field and the sensors.
            If Channel = Application.Channels.RD Then
                If mySense <> Pulsers(myBiasF).CurrentSenseMode Then
                    GVBiasMode(mySense)
                End If
                qst.QSTHardware.SetBias(myBiasF, myBias(myBiasF))
                If IsMultiPulsers Then qst.QSTHardware.SetBias(myBiasR, myBias(myBiasR))

            Else
                RestoreChannelParams(myAuxSaveStruct)
            End If

            qst.Barx2G3Parameters.UseQSTADC = mysave0QSTADC
            qst.QSTHardware.SkipAutoLoGainCal = mysave0AutoLoGainCal

            qst.QSTHardware.SetField(qst.SystemParameters.FieldChannel, qst.SystemParameters.DefaultField)
            qst.QSTHardware.SensorsEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Points this test and its chart options at NewDBase; the chart options need Setup and TestID
    ''' set before their own SetDBase.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        Try
            GenericSetDBase(DBptr, NewDBase)
            TestChartOptions.SetupNum = Setup
            TestChartOptions.TestID = TestID

            TestChartOptions.SetDBase(NewDBase)

        Catch ex As Exception
            ExceptionHandler("SetDBase", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Writes each persisted setting to the row for the current Setup and TestID, updating that row
    ''' or adding it when the query returns none.
    ''' </summary>
    Public Overrides Sub StoreParameters()

        If DBptr Is Nothing Then Exit Sub
        Dim localDT As New DataTable

        Try


            Dim SQLcmd As OleDb.OleDbCommand
            Dim daTests As OleDb.OleDbDataAdapter

            Dim MyRow As DataRow

            SQLcmd = New OleDb.OleDbCommand("SELECT * FROM STT_VTransfer WHERE Setup=? AND TestID=?", DBptr)
            SQLcmd.Parameters.AddWithValue("@Setup", Setup)
            SQLcmd.Parameters.AddWithValue("@TestID", TestID)

            daTests = New OleDb.OleDbDataAdapter(SQLcmd)
            ' The command builder derives the update and insert from the SELECT; the brackets
            ' quote column names.
            Dim cb As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(daTests)
            cb.QuotePrefix = "["
            cb.QuoteSuffix = "]"
            DBptr.Open()
            daTests.UpdateCommand = cb.GetUpdateCommand()
            daTests.InsertCommand = cb.GetInsertCommand()

            ' An empty fill means no stored row yet; the added row becomes an insert on Update.
            If daTests.Fill(localDT) = 0 Then
                localDT.Rows.Add()
            End If

            MyRow = localDT.Rows(0)

            MyRow.Item("Setup") = Setup
            MyRow.Item("TestID") = TestID
            MyRow.Item("Averages") = mvarAverage
            MyRow.Item("FromBias") = mvarSweepFrom
            MyRow.Item("ToBias") = mvarSweepTo
            MyRow.Item("IncBias") = mvarSweepInc
            MyRow.Item("HBias") = NullableToDB(mvarHBias)
            MyRow.Item("MeasureGain") = mvarMeasureGain
            MyRow.Item("SkipBias") = SkipBias
            MyRow.Item("RThreshold") = ResistanceThreshold
            MyRow.Item("StopOnThreshold") = StopOnThreshold
            MyRow.Item("TMR") = NullableToDB(TMR)
            MyRow.Item("ExtraSteps") = ExtraSteps
            MyRow.Item("ResetHl") = mvarResetHl
            MyRow.Item("HAssist") = mvarHAssist
            MyRow.Item("DelayMs") = StepDelayms
            MyRow.Item("PlotOption") = PlotOption
            ' Voltage mode is stored as 0 and read back as True in RestoreParameters.
            MyRow.Item("BiasMode") = IIf(VBiasMode, 0, 1)
            MyRow.Item("Channel") = Channel
            daTests.Update(localDT)

            TestChartOptions.StoreParameters(TestID, Setup)


        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Every instance reports SharedTestID, so changing that shared field renames all of them.
    ''' </summary>
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property
    Public Shared SharedTestID As String = "V-Transfer"

    ''' <summary>
    ''' One shared set of result names, used by RegisterResults in the constructor and as result
    ''' keys in RunTest.
    ''' </summary>
    Public Shared myNV As New NV

    ''' <summary>
    ''' Display names for the result entries; each field's text is the key under which a value is
    ''' added.
    ''' </summary>
    Public Class NV

        Public Forw As String = "Forward (Ohm)"
        Public Rev As String = "Reverse (Ohm)"
        Public Trend As String = "Trendline Res"
        Public resDelta As String = "Res Delta %"
        Public RHV As String = "Rh Switch Voltage (mV)"
        Public RLV As String = "Rl Switch Voltage (mV)"
        Public RHI As String = "Rh Switch Current (uA)"
        Public RLI As String = "Rl Switch Current (uA)"
        Public RLX2 As String = "Rl Current X2"
        Public RLX As String = "Rl Current X"
        Public RLR As String = "Rl Current R"
        Public RHX2 As String = "Rh Current X2"
        Public RHX As String = "Rh Current X"
        Public RHR As String = "Rh Current R"
    End Class

End Class
