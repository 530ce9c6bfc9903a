' Runs a single-pulse test on an STT device, reads the resistance afterwards, and saves its
' settings in the STT_SinglePulse table, one row per Setup. RunTest saves the read bias, the field
' and the sense mode, then applies VBias and HBias. It then either fires a plain pulse train
' (DoPulse) or runs a comparator-checked endurance sequence that yields an error rate
' (DoRunTestEndurance with SetPulser4phaseParameters). Last, it measures the averaged resistance,
' records, grades and logs it, and puts the hardware back in Finally. The stress items attached to
' the test share its database and Setup, and run before the test, after setup and after the test.
Imports Quasi97
Imports Quasi97.Quasi97GUI
Imports Quasi97.Quasi97Global
Imports Quasi97.Grading
Imports QPSSplitLib.QPSSplit

Public Class clsSinglePulse
    Inherits clsQSTTestNET
    ''' <summary>
    ''' Set by SetDBase and cleared by RemoveRecord; while it is Nothing, RestoreParameters and
    ''' StoreParameters do nothing and RunTest skips grading and logging.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection
    Const ERRModID = "clsSinglePulse: "
    Const MainTableName = "STT_SinglePulse"
    Public Shared SharedTestID As String = "Single Pulse"

    ''' <summary>
    ''' Its database location is set in SetDBase, and it is stored and restored together with this
    ''' test's row; RunTest runs it only when it has enabled items.
    ''' </summary>
    Public Stress As New clsStress With {.ID = "Stress"}

    Private mvarResetPulseAmp As Single
    Private mvarVBias? As Single
    Private mvarAverages As Short
    Private mvarPulses As Short
    Private mvarPulseAmplitude As Single
    Private mvarPulseWidth As Single
    Private mvarHBias? As Single
    ''' <summary>
    ''' Zero makes DoRunTestEndurance work out both comparator thresholds from VBias and the
    ''' expected resistances; any other value is used for both thresholds.
    ''' </summary>
    Public Property OverrideThreshold As Single = 0 '! mV
    Public Property CalcErrorRate As Boolean = False
    ''' <summary>
    ''' Ratio between the two resistance states, used as high = low * (TMR + 1); e.g. TMR 1 turns a
    ''' 1000 Ohm low state into a 2000 Ohm high state.
    ''' </summary>
    Public Property TMR As Single?

    ''' <summary>
    ''' Holds the result names passed to RegisterResults, which RunTest then uses as keys in
    ''' rc.AddResult.
    ''' </summary>
    Public Class NV
        Public res As String = "Resistance (Ohm)"
        Public ERate As String = "Error Rate (%)"

        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    Public Shared myNV As New NV

    Public Property ResetPulseAmp As Single
        Get
            Return mvarResetPulseAmp
        End Get
        Set(ByVal value As Single)
            ' A value whose magnitude is 2000 or more is dropped silently and the old value kept,
            ' so -1999 is stored and 2000 is not.
            If Math.Abs(value) >= 2000 Then Return
            mvarResetPulseAmp = value
        End Set
    End Property
    Public Property HBias As Single?
        Get
            Return mvarHBias
        End Get
        Set(ByVal value? As Single)
            ' Nothing is stored with no range check; a number must pass ValidateItem against the
            ' hardware's MinField..MaxField, otherwise the previous value stays.
            If value IsNot Nothing Then
                If Not ValidateItem(value.Value, TestID & ": " & "ResetField", qst.QSTHardware.MinField, qst.QSTHardware.MaxField) Then Exit Property
            End If
            mvarHBias = value
        End Set
    End Property
    Public Property PulseWidth As Single
        Get
            Return mvarPulseWidth
        End Get
        Set(ByVal value As Single)
            ' The limits come from the pulser of the MR channel selected when the value is set, so
            ' the accepted range follows that channel.
            If ValidateItem(value, TestID & "." & UserName & " : PulseWidth", Pulsers(qst.qsthardware.MRChannel).MinPulseWidth, Pulsers(qst.qsthardware.MRChannel).MaxPulseWidth) Then mvarPulseWidth = value
        End Set
    End Property
    Public Property PulseAmplitude() As Single
        Get
            Return mvarPulseAmplitude
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, "PulseAmplitude", -2000, 2000) Then mvarPulseAmplitude = Value
        End Set
    End Property
    Public Property VBias As Single?
        Get
            Return mvarVBias
        End Get
        Set(ByVal value As Single?)
            If value IsNot Nothing Then
                ' Nothing skips the 10..1000 check and is stored as is.
                If Not ValidateItem(value.Value, "VBias", 10, 1000) Then Exit Property
            End If
            mvarVBias = value
        End Set
    End Property
    Public Property Averages As Short
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Short)
            ' The accepted range is 10..255; DoRunTestEndurance does its own reading with 255
            ' averages.
            If ValidateItem(Of Short)(Value, "Averages", 10, 255) Then mvarAverages = Value
        End Set
    End Property
    Public Property Pulses As Short
        Get
            Return mvarPulses
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Of Short)(Value, "Pulses", 1, 1000) Then mvarPulses = Value
        End Set
    End Property
    Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            ' Reports unavailable only when QST hardware is present and either the Barx2G3
            ' parameters or a pulser are missing; without the hardware the test counts as
            ' available.
            Return qst.qsthardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property

    ''' <summary>
    ''' Non-nullable parameters take their type from the current value; the nullable ones pass
    ''' GetType(Single?) explicitly, because calling GetType on an empty nullable throws.
    ''' </summary>
    Sub New()
        Try
            colParameters.Add(New clsTestParam("Pulse Amplitude (mV)", "PulseAmplitude", Me, PulseAmplitude.GetType, True, True))
            colParameters.Add(New clsTestParam("Pulse Width (us)", "PulseWidth", Me, PulseWidth.GetType, True, True))
            colParameters.Add(New clsTestParam("Pulses", "Pulses", Me, Pulses.GetType, True, True))
            colParameters.Add(New clsTestParam("H Bias (Oe)", "HBias", Me, GetType(Single?), True, True) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("TMR", "TMR", Me, GetType(Single?), True, True) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("V Bias (mV)", "VBias", Me, GetType(Single?), True, True) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False))

            ' The null-conditional call skips the registration when there is no DefaultParamSet.
            DefaultParamSet?.RegisterNullableParams(colParameters)

            RegisterResults(myNV)
        Catch ex As Exception
            ExceptionHandler("new", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the fraction of pulses that switched, FullCx / Pulses, or 0 after an exception,
    ''' which RunTest reports as a 100% error rate. A positive Polarity treats the measured
    ''' resistance as the low state, so with Res 1000 and TMR 1 it gives Switch 1000 and Reset 2000;
    ''' otherwise Res is the high state and the low state is Res / (TMR + 1).
    ''' </summary>
    Private Function DoRunTestEndurance(ByVal CurChan As Short, ByRef Polarity As Short) As Single
        Dim ResetLevel As Single
        Dim PulseLevel As Single
        Dim Status As Short
        Dim ResetHZ As Single
        Dim RepCntr As Single
        Dim PrntCx As Integer
        Dim FullCx As Integer
        Dim Res As Single
        Dim SwitchHZFromNormal As Single
        Dim ErrorThreshold As Single
        Dim SwitchThreshold As Single
        Dim stpw As New CStopWatchMM

        Try
            Res = MeasureQSTRes(255, CurChan, Channels.RD) 'The normal resistance measured for the chan
            If Polarity > 0 Then
                SwitchHZFromNormal = Res
                ResetHZ = SwitchHZFromNormal * (TMR.Value + 1)
            Else
                ResetHZ = Res
                SwitchHZFromNormal = ResetHZ / (TMR.Value + 1)
            End If
            ' VBias in mV divided by (ROut + R) in Ohm gives mA, and the factor 1000 turns it into
            ' uA. E.g. VBias 100, ROut 50, ResetHZ 2000 gives about 48.8; SwitchHZ 1000 gives
            ' about 95.2.
            If OverrideThreshold = 0 Then
                ErrorThreshold = CSng(1000 * (mvarVBias / (Pulsers(CurChan).ROut + ResetHZ)))
                SwitchThreshold = CSng(1000 * (mvarVBias / (Pulsers(CurChan).ROut + SwitchHZFromNormal)))
            Else
                ErrorThreshold = OverrideThreshold
                SwitchThreshold = OverrideThreshold
            End If
            ' The midpoint of the two expected currents, about 72.0 in the example above, lets the
            ' comparator tell the two states apart.
            Dim MaxThresh As Single : MaxThresh = (ErrorThreshold + SwitchThreshold) / 2
            Status = SetPulser4phaseParameters(CurChan, MaxThresh)
            stpw.Wait(4 * mvarPulseWidth / 1000) 'Wait for pulses to start
            stpw.Reset()
            ' The wait is capped at the four phases of each pulse, 4 * Pulses * (PulseWidth + 1) /
            ' 1000 ms, even if the pulser still reports running. For example, 100 pulses of 9 us
            ' allow 4 ms.
            Do While Pulsers(CurChan).CheckRunStatus And Not AbortTest And stpw.ElapsedTimems < (4 * Pulses) * (mvarPulseWidth + 1) / 1000
                ' The UI gets a turn only when the expected run is over 100 ms; 100 pulses of 9 us
                ' (4 ms) never yield.
                If (Pulses * 4) * (mvarPulseWidth + 1) / 1000.0 > 100 Then System.Windows.Forms.Application.DoEvents()
            Loop
            Pulsers(CurChan).LoadTransitionCounters(FullCx, PrntCx)
            Pulsers(CurChan).GetPhasePattern(0, PulseLevel, 0, ResetLevel) 'Fetch states after pulsing for logging etc
            Pulsers(CurChan).AbortSequence()
            Pulsers(CurChan).TestMode = 1
            ' E.g. 95 full transitions over 100 pulses give 0.95, which RunTest reports as 5%
            ' errors.
            RepCntr = FullCx / Pulses
            Pulsers(CurChan).AbortSequence() : Pulsers(CurChan).TestMode = 1 'Restore pulser settings
        Catch exc As Exception
            ExceptionHandler("DoRunTestEndurance", exc, ERRModID)
            RepCntr = 0
        End Try
        Return RepCntr
    End Function

    ''' <summary>
    ''' Sets the comparator threshold and starts it, then loads the four-phase pattern (0,
    ''' PulseAmplitude, VBias, ResetPulseAmp) with the width and repetition count. It switches to
    ''' TestMode 7 and starts the sequence with the comparator reading. It returns that reading, or
    ''' 0 after an exception.
    ''' </summary>
    Private Function SetPulser4phaseParameters(ByRef chan As Short, ByRef threshuA As Single) As Short
        Dim Res As Short
        Dim stpw As New CStopWatchMM
        Try
            Pulsers(chan).ComparatorThreshold(1) = threshuA 'Set error threshold
            Res = Pulsers(chan).Comparator 'Start the comparator
            Pulsers(chan).AbortSequence() 'Stop current pattern
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).PhaseWidth = mvarPulseWidth
            Pulsers(chan).Repeatitions = Pulses
            With Pulsers(chan)
                Dim Zero As Single = 0
                .SetPhasePattern(Zero, PulseAmplitude, VBias.Value, ResetPulseAmp)
            End With
            Pulsers(chan).TestMode = 7
            Pulsers(chan).StartSequenceNew(Res)
            Return Res
        Catch exc As Exception
            ExceptionHandler("SetPulser4phaseParameters", exc, ERRModID)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Fires Pulses single-level pulses in TestMode 3 with no comparator, waits for the pulser to
    ''' stop, then sets TestMode 1.
    ''' </summary>
    Sub DoPulse(ByRef chan As Short, ByRef pulselevel As Single, Optional ByRef SecondRun As Boolean = False)
        Dim SeqStatus As Short
        Dim stpw As New CStopWatchMM
        Dim ContinueWaiting As New CStopWatchMM
        Try
            SeqStatus = Pulsers(chan).TestMode
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = mvarPulseWidth
            Pulsers(chan).TestMode = 3
            Pulsers(chan).Repeatitions = mvarPulses
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).StartSequence()
            ' Widths are in us; like the other waits, the value is divided by 1000. Waiting one
            ' width before polling gives the sequence time to start.
            stpw.Wait(mvarPulseWidth / 1000)
            Do While Pulsers(chan).CheckRunStatus And Not AbortTest
                ' This loop has no time limit; it ends when the pulser stops or AbortTest is set.
                ' It yields to the UI only when PulseWidth * Pulses / 1000 exceeds 100, e.g. 200
                ' pulses of 1000 us.
                If (mvarPulseWidth * mvarPulses) / 1000 > 100 Then System.Windows.Forms.Application.DoEvents()
            Loop
            ' Four pulse widths of settling before the pulser is taken out of pulse mode.
            stpw.Wait((mvarPulseWidth * 4) / 1000)
            Pulsers(chan).TestMode = 1
            stpw.Wait(mvarPulseWidth / 1000)
        Catch exc As Exception
            ExceptionHandler("DoPulse", exc, ERRModID)
        End Try
    End Sub

    Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        ' Delegates to the shared check, using this test's table.
        Return GenericCheckRecords(NewDBase, MainTableName)
    End Function

    Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Overrides ReadOnly Property ContainsGraph As Short
        Get
            Return 0
        End Get
    End Property

    Overrides ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            Return True
        End Get
    End Property

    Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return False
        End Get
    End Property

    Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return 113
        End Get
    End Property

    ''' <summary>
    ''' Deletes this Setup's row, then the stress items' rows, and drops the connection, so Store
    ''' and Restore do nothing until SetDBase runs again.
    ''' </summary>
    Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MainTableName)
        Stress.DeleteStressFromDB()
        DBptr = Nothing
    End Sub

    ''' <summary>
    ''' Values go straight into the backing fields, so the property setters' range checks are
    ''' skipped; nullable columns go through NullableFromDB.
    ''' </summary>
    Overrides Sub RestoreParameters()
        Dim ThisRowReader As OleDb.OleDbDataReader
        Dim SQLCmd As OleDb.OleDbCommand
        Dim InsCmd As OleDb.OleDbCommand

        If DBptr Is Nothing Then
            Exit Sub
        End If

        Try
            SQLCmd = New OleDb.OleDbCommand("SELECT * FROM STT_SinglePulse WHERE Setup=" & Setup.ToString, DBptr)
            DBptr.Open()
            ThisRowReader = SQLCmd.ExecuteReader
            ' When this Setup has no row yet, an insert that sets only Setup creates one. The
            ' query is then run again, because the first reader is already closed.
            If Not ThisRowReader.Read Then
                ThisRowReader.Close()
                InsCmd = New OleDb.OleDbCommand("INSERT INTO STT_SinglePulse (Setup) VALUES (" & Setup & ")", DBptr)
                InsCmd.ExecuteNonQuery()
                ThisRowReader = SQLCmd.ExecuteReader
                ThisRowReader.Read()
            End If
            With ThisRowReader
                mvarAverages = !Averages
                mvarPulses = !Pulses
                NullableFromDB(!VBias, mvarVBias)
                mvarPulseWidth = !PulseWidth
                NullableFromDB(!HBias, mvarHBias)
                mvarPulseAmplitude = !PulseAmplitude
                CalcErrorRate = !CalcErrorRate
                NullableFromDB(!TMR, TMR)
                mvarResetPulseAmp = !ResetPulseAmp
            End With
            ' Stress items are restored only after this test's own row has been read without
            ' error.
            Stress.RestoreParameters(TestID, Setup)
        Catch exc As Exception
            ExceptionHandler("RestoreParameters", exc, ERRModID)
        Finally
            ' Closed in Finally, so an exception during the read still releases the connection.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here: the hardware state is captured before bias and field change, and
    ''' StateSaved gates the restore in Finally.
    ''' </summary>
    Overrides Sub RunTest()
        Dim stw As New CStopWatchMM()
        Dim CurChan As Short
        Dim AvgResult As Single
        Dim rc As New ResultNet

        Dim CurrentBias(1) As Single
        Dim prevField As Single
        Dim OtherChan As Short
        Dim SenseMode As Boolean
        Dim TestStress As Boolean
        Dim UseQSTADC As Boolean
        Dim CurrentHField As Single
        Dim StateSaved As Boolean = False

        ' The ADC choice is forced on for this test and put back in Finally.
        Dim orgUseQSTADC = qst.Barx2G3Parameters.UseQSTADC
        Try
            'Reset the results buffer
            If qst.OptionsParameters.AutoClearResults Then ClearResults()

            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)
            stw.Reset()
            ' Inserted at index 0, so the newest result comes first; RaiseNewResultsAvailable({0})
            ' points at it.
            colResults.Insert(0, rc)
            ' Both pulse loops stop early when this is set.
            AbortTest = qst.quasiParameters.AbortTest

            qst.Barx2G3Parameters.UseQSTADC = True
            qst.QSTHardware.SkipAutoLoGainCal = False

            TestStress = Stress.HasEnabledStressItems
            If TestStress Then Stress.RunStress(StressTest.PreTest)

            rc.AddParameters(colParameters)

            If TestStress Then Stress.RunStress(StressTest.PostSetup)

            Select Case qst.QSTHardware.MRChannel
                Case Channels.ChanLeft
                    CurChan = Channels.ChanLeft
                    OtherChan = Channels.ChanRight
                Case Channels.ChanRight
                    CurChan = Channels.ChanRight
                    OtherChan = Channels.ChanLeft
            End Select
            ' CurrentBias has two entries indexed by channel, so the channel value must be 0 or 1.
            ' OtherChan is used only when IsMultiPulsers.
            CurrentBias(CurChan) = qst.QSTHardware.GetReadBias(CurChan)
            If IsMultiPulsers Then
                CurrentBias(OtherChan) = qst.QSTHardware.GetReadBias(OtherChan)
            End If
            ' Read from QPSSplit when present, otherwise from the QST hardware; the same source is
            ' used to set and to restore the field.
            CurrentHField = If(QPSSplit IsNot Nothing, QPSSplit.GetField(), qst.QSTHardware.GetField(Nothing))

            With rc.Data.Columns
                .Clear()
                .Add("Pulse Amp (mV)", GetType(Single))
                .Add("Resistance (Ohm)", GetType(Single))
            End With

            SenseMode = Pulsers(CurChan).CurrentSenseMode
            StateSaved = True
            ' Bias mode is switched on only when the sense mode was off, and switched off in
            ' Finally under the same test.
            If SenseMode = False Then GVBiasMode(True)

            qst.QSTHardware.SetBias(CurChan, mvarVBias)
            If IsMultiPulsers Then
                qst.QSTHardware.SetBias(OtherChan, mvarVBias)
            End If

            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(mvarHBias.Value)
            Else
                qst.QSTHardware.SetField(Nothing, mvarHBias)
            End If

            ' A zero amplitude skips pulsing, and only the resistance is measured; otherwise
            ' CalcErrorRate chooses between the comparator endurance run and a plain pulse train.
            If mvarPulseAmplitude <> 0 Then
                If CalcErrorRate Then
                    ' The sign of the amplitude picks which state the measured resistance is taken
                    ' as. The pulses that did not switch are the errors.
                    rc.AddResult(myNV.ERate, 100 * (1 - DoRunTestEndurance(CurChan, Math.Sign(mvarPulseAmplitude))), 1, False)
                Else
                    DoPulse(CurChan, mvarPulseAmplitude)
                End If
            End If
            ' Measured after any pulsing, so it reflects the state the pulses left; it fills the
            ' data row and the resistance result.
            AvgResult = MeasureQSTRes(mvarAverages, CurChan, Channels.RD)

            rc.Data.Rows.Add(New Object() {mvarPulseAmplitude, AvgResult})
            rc.AddResult(myNV.res, AvgResult, 1, False)
            rc.CalcStats("Result", 1)

            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rc)

            RaiseNewResultsAvailable({0})

            ' Grading and logging need a database; logging is also skipped after an abort or in
            ' production mode.
            If DBptr IsNot Nothing Then
                qst.GradingParameters.GradeTestNet(Me, 0)
            End If
            rc.AddInfo(Me, stw.ElapsedTime / 1000, qst.quasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            If Not AbortTest And DBptr IsNot Nothing And Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If

            ' Runs only on the normal path, because an exception jumps past it to Catch.
            If TestStress Then Stress.RunStress(StressTest.PostTest)
        Catch exc As Exception
            ExceptionHandler("RunTest", exc, ERRModID)
        Finally
            ' After an error too, once they were captured.
            If StateSaved Then
                If SenseMode = False Then GVBiasMode(False)

                qst.QSTHardware.SetBias(CurChan, CurrentBias(CurChan))
                If IsMultiPulsers Then
                    qst.QSTHardware.SetBias(OtherChan, CurrentBias(OtherChan))
                End If

                If QPSSplit IsNot Nothing Then
                    QPSSplit.SetField(CurrentHField)
                Else
                    qst.QSTHardware.SetField(Nothing, CurrentHField)
                End If
            End If
            ' Restored whether or not StateSaved was set.
            qst.Barx2G3Parameters.UseQSTADC = orgUseQSTADC
        End Try
    End Sub

    ''' <summary>
    ''' The stress owner's test ID and Setup are assigned before its SetDBase call.
    ''' </summary>
    Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        Try
            GenericSetDBase(DBptr, NewDBase)
            Stress.OwnerTestID = TestID
            Stress.OwnerSetupNumber = Setup
            Stress.SetDBase(NewDBase, voidParam)
        Catch exc As Exception
            ExceptionHandler("SetDBase", exc, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the backing fields into this Setup's row, with nullables through NullableToDB, then
    ''' saves the stress items.
    ''' </summary>
    Overrides Sub StoreParameters()
        Dim ThisRow As DataRow
        Dim DataCopy As New DataTable
        Dim SQLCmd As OleDb.OleDbCommand
        Dim MyAdapter As OleDb.OleDbDataAdapter
        Dim NewCommandBuilder As OleDb.OleDbCommandBuilder

        If DBptr Is Nothing Then
            Exit Sub
        End If

        Try
            SQLCmd = New OleDb.OleDbCommand("SELECT * FROM STT_SinglePulse WHERE Setup=" & Setup.ToString, DBptr)
            MyAdapter = New OleDb.OleDbDataAdapter(SQLCmd)
            NewCommandBuilder = New OleDb.OleDbCommandBuilder(MyAdapter)
            With NewCommandBuilder
                ' Square-bracket quoting lets the generated update and insert commands quote the
                ' column names.
                .QuotePrefix = "["
                .QuoteSuffix = "]"
            End With
            DBptr.Open()
            MyAdapter.UpdateCommand = NewCommandBuilder.GetUpdateCommand
            MyAdapter.InsertCommand = NewCommandBuilder.GetInsertCommand
            ' When Fill finds no row, an empty row is added, and Update then runs the insert
            ' command instead of the update.
            If MyAdapter.Fill(DataCopy) = 0 Then DataCopy.Rows.Add()
            ThisRow = DataCopy.Rows(0)
            With ThisRow
                .Item("Setup") = Setup
                .Item("Averages") = mvarAverages
                .Item("Pulses") = mvarPulses
                .Item("VBias") = NullableToDB(mvarVBias)
                .Item("PulseWidth") = mvarPulseWidth
                .Item("HBias") = NullableToDB(mvarHBias)
                .Item("PulseAmplitude") = mvarPulseAmplitude
                .Item("CalcErrorRate") = CalcErrorRate
                .Item("TMR") = NullableToDB(TMR)
                .Item("ResetPulseAmp") = mvarResetPulseAmp
            End With
            MyAdapter.Update(DataCopy)
            Stress.StoreParametersNew(TestID, Setup)
        Catch exc As Exception
            ExceptionHandler("StoreParameters", exc, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub


    Overrides ReadOnly Property TestID As String
        Get
            ' Every instance returns the same shared ID, which is used in labels, database keys
            ' and stress ownership.
            Return SharedTestID
        End Get
    End Property

End Class
