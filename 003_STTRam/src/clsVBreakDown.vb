' Runs a breakdown voltage sweep on a sensor: it applies a list of stress bias levels, either a
' ramp or a repeated constant level, and after each level reruns the other tests named by the
' fail-on entries, recording each reading and its change from the unstressed reading. Property
' setters validate the parameters, and StoreParameters and RestoreParameters keep them in the
' STT_VBreakdown table as one row per fail-on entry, with the shared settings repeated in every
' row. RunTest builds the level list with GenerateRunTestArray, then loops RunStress,
' RunPostStressDelay, RunAllTests and TestMyResultsNew until a stopping limit fails, the test is
' aborted or the list ends. Result names are built by MyRegisterResults, AddResults and RunTest
' from the same entry order, so they must change together. Both persistence methods return at once
' while no connection has been set through SetDBase.
Option Strict Off
Option Explicit On
Imports System.Math
Public Class clsVBreakDown
    Inherits Quasi97.clsQSTTestNET
    ''' <summary>
    ''' Connection set by SetDBase; StoreParameters and RestoreParameters open it for one call and
    ''' close it in their Finally blocks.
    ''' </summary>
    Dim DBptr As OleDb.OleDbConnection
    Const ERRModID As String = "BreakDownVoltageTest: "
    Const MyTableName As String = "STT_VBreakdown"
    ''' <summary>
    ''' Runs the extra stress items before and after the sweep in RunTest; its stored settings
    ''' follow this test's setup through SetDBase, StoreParameters, RestoreParameters and
    ''' RemoveRecord.
    ''' </summary>
    Public Stress As New Quasi97.clsStress
    Const MaxNumberofSubsets As Short = 5
    Const MAXESDTESTRESULTS As Short = 1
    ''' <summary>
    ''' Readings from the unstressed step -1 of RunTest, one per fail-on entry; every later delta in
    ''' the same run is taken against these.
    ''' </summary>
    Dim BaseVals() As Single

    'Test Specific Parameters
    Public Event StartingTheTest()

    Dim mvarResetField As Single

    Dim mvarTestBias As Single = 0.05F
    Dim mvarStressTime As Single = 10
    Dim mvarStressBias As Single = 500
    Dim mvarStressCycles As Integer = 1
    Dim mvarTestOption As Byte = 0
    Dim mvarSweepTo As Single = 150
    Dim mvarSweepFrom As Single = 1
    Dim mvarLowInc As Single = 5
    ''' <summary>
    ''' Resistance measured after the fail-on tests at each step and passed to FailOnValue for every
    ''' entry of that step.
    ''' </summary>
    Dim LastResistanceReading As Single
    Dim mvarStressField As Single
    Dim mvarStressDelay As Single
    Dim mvarAlternateBiasPolarity As Boolean
    Public Property Channel As Channels = Channels.RD
    ''' <summary>
    ''' Ordered list of fail-on entries; the position of an entry gives its 1-based "[n]" in result
    ''' names and its FailOnGroup number in the database.
    ''' </summary>
    Public FailOnParams As New List(Of FailOnParam)
    Public Property PlotAllTests As Boolean = False
    Public Shared SharedTestID As String = "V-Breakdown"

    Public Property StressField() As Single
        Get
            StressField = mvarStressField
        End Get
        Set(ByVal Value As Single)
            Dim TestStr As String = "StressField"
            ' Accepts the value only inside the hardware field range; a rejected value leaves the
            ' previous field unchanged.
            If ValidateItem(Value, TestStr, {qst.QSTHardware.MinField, qst.QSTHardware.MaxField}) Then
                mvarStressField = Value
            End If
        End Set
    End Property

    Public Property SweepFrom() As Single
        Get
            SweepFrom = mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            Dim testv As String = " SweepFrom"
            ' SweepTo, TestBias and StressBias use the same ValidatePulseAmp check; a rejected
            ' value keeps the old one.
            If ValidatePulseAmp(Value, testv) = True Then
                mvarSweepFrom = Value
            End If

        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            SweepTo = mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            Dim testv As String = " SweepTo"
            If ValidatePulseAmp(Value, testv) = True Then
                mvarSweepTo = Value
            End If

        End Set
    End Property
    Public Property LowInc() As Single
        Get
            LowInc = mvarLowInc
        End Get
        Set(ByVal Value As Single)

            Dim TestStr As String = "LowInc"
            ' Zero passes this check; GenerateRunTestArray then uses a step of 1 instead.
            If ValidateItem(Value, TestStr, {0.0F, 1000.0F}) Then
                mvarLowInc = Value
            End If

        End Set
    End Property

    Public Property TestBias() As Single
        Get
            TestBias = mvarTestBias
        End Get
        Set(ByVal Value As Single)
            Dim testv As String = "TestBias"
            If ValidatePulseAmp(Value, testv) = True Then
                mvarTestBias = Value

            End If

        End Set
    End Property

    Public Property StressTime() As Single
        Get
            StressTime = mvarStressTime
        End Get
        Set(ByVal Value As Single)

            Dim TestStr As String = "StressTime"
            ' Seconds, up to one day; RunStress compares it in milliseconds, so 10 s waits 10000
            ' ms.
            If ValidateItem(Value, TestStr, {0.0F, 86400.0F}) Then
                mvarStressTime = Value
            End If


        End Set
    End Property

    Public Property StressDelay() As Single
        Get
            Return mvarStressDelay
        End Get
        Set(ByVal value As Single)

            Dim TestStr As String = "StressDelay"
            If ValidateItem(value, TestStr, {0.0F, 86400.0F}) Then
                mvarStressDelay = value
            End If

        End Set
    End Property

    Public Property StressBias() As Single
        Get
            Return mvarStressBias
        End Get
        Set(ByVal Value As Single)
            Dim testv As String = "BreakDownVotageTest: StressBias"
            If ValidatePulseAmp(Value, testv) = True Then
                mvarStressBias = Value

            End If

        End Set
    End Property

    Public Property StressCycles() As Integer
        Get
            StressCycles = mvarStressCycles
        End Get
        Set(ByVal Value As Integer)

            Dim TestStr As String = "StressCycles"
            ' At least one cycle, so the constant option always yields one or more levels.
            If ValidateItem(Value, TestStr, {1, 32000}) Then
                mvarStressCycles = Value
            End If


        End Set
    End Property

    Public Property TestOption() As Byte
        Get
            TestOption = mvarTestOption
        End Get
        Set(ByVal Value As Byte)
            ' Not validated here; GenerateRunTestArray builds levels only for 0 (ramp) and 1
            ' (constant), and for any other value RunTest returns before clearing results.
            mvarTestOption = Value
        End Set
    End Property

    Public Property ResetField() As Single
        Get
            ResetField = mvarResetField
        End Get
        Set(ByVal Value As Single)
            ' The label carries the TestID so a rejected value names this test.
            Dim TestStr As String = TestID & ": ResetField"
            If ValidateItem(Value, TestStr, {qst.QSTHardware.MinField, qst.QSTHardware.MaxField}) Then
                mvarResetField = Value

            End If

        End Set
    End Property

    Public Property AlternateBiasPolarity() As Boolean
        Get
            AlternateBiasPolarity = mvarAlternateBiasPolarity
        End Get
        Set(ByVal Value As Boolean)
            mvarAlternateBiasPolarity = Value
        End Set
    End Property

    ''' <summary>
    ''' One per fail-on entry per run; DeltaFailed is set once a delta exceeds its limit and stays
    ''' set, because nothing in the run clears it.
    ''' </summary>
    Public Class MeasItem
        Public Value As Single = 0
        Public DeltaVal As Single = 0
        Public DeltaFailed As Boolean = False
    End Class

    Public Sub New()
        MyBase.New()
        Try
            ' Each entry ties a display label to a property name given as text, so renaming a
            ' property needs the matching string changed too.
            colParameters.Add(New Quasi97.clsTestParam("Sweep From (mV)", "SweepFrom", Me, SweepFrom.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Sweep To (mV)", "SweepTo", Me, SweepTo.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Inc (mV)", "LowInc", Me, LowInc.GetType))
            colParameters.Add(New Quasi97.clsTestParam("ResetHh (Oe)", "ResetField", Me, ResetField.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Test Bias (mV)", "TestBias", Me, TestBias.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Stress Bias (mV)", "StressBias", Me, StressBias.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Stress Time (s)", "StressTime", Me, StressTime.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Stress Delay (s)", "StressDelay", Me, StressDelay.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Stress Cycles", "StressCycles", Me, StressCycles.GetType))
            colParameters.Add(New Quasi97.clsTestParam("Stress Field (Oe)", "StressField", Me, StressField.GetType))
            ' Channel and Test Option get converters so their stored numbers show as names through
            ' ChannelStr and TestOptionStr.
            colParameters.Add(New Quasi97.clsTestParam("Channel", "Channel", Me, Channel.GetType, False, False, Nothing, New Quasi97.clsTestParam.iValConverter(AddressOf ChannelStr)))
            colParameters.Add(New Quasi97.clsTestParam("Test Option", "TestOption", Me, TestOption.GetType, False, False, Nothing, New Quasi97.clsTestParam.iValConverter(AddressOf TestOptionStr)))
        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try

    End Sub




    Public Function ChannelStr(ByVal chan As Object) As String
        ' The channel value is used directly as the index into ChannelNames.
        Return ChannelNames(chan)
    End Function

    Public Function TestOptionStr(ByVal topt As Object) As String
        Dim l() As String = {"Ramp", "Constant"}
        ' Maps 0 to "Ramp" and 1 to "Constant", the two options GenerateRunTestArray handles.
        TestOptionStr = l(topt)
    End Function


    ''' <summary>
    ''' Fills RunSequence with the stress levels in run order and returns 0, or returns 1 when no
    ''' level was produced or an exception was raised, which makes RunTest stop before touching
    ''' results.
    ''' </summary>
    Private Function GenerateRunTestArray(ByRef RunSequence() As Single) As Integer
        Dim ValIDX As Single
        Dim Increment As Single
        Dim NumberofTests As Integer
        Dim orgList As New ArrayList
        Try

            Select Case mvarTestOption
                Case 0
                    If Increment = 0 Then Increment = 1
                    ValIDX = mvarSweepFrom
                    ' The sign of the step follows the sweep direction, so a falling sweep counts
                    ' down from SweepFrom.
                    If mvarSweepFrom < mvarSweepTo Then
                        Increment = Abs(mvarLowInc)
                    Else
                        Increment = -Abs(mvarLowInc)
                    End If
                    If Increment = 0 Then Increment = 1
                    NumberofTests = 0

                    ' The loop stops once a level lies half a step or more beyond SweepTo in the
                    ' step direction, so float rounding cannot drop the last point. Example: from 0
                    ' to 150 by 5 gives 0, 5, ... 150 (31 values), because 155 is not below 152.5.
                    ' An end point that is not on the grid is overshot by less than half a step:
                    ' from 1 to 150 by 5 ends at 151, and from 150 to 1 by 5 ends at 0.
                    While (mvarSweepFrom + Increment * NumberofTests - mvarSweepTo) * Sign(Increment) < Abs(Increment) * 0.5
                        orgList.Add(mvarSweepFrom + Increment * NumberofTests)
                        ' With alternating polarity each level is followed by its negative, so 1
                        ' to 11 by 5 gives 1, -1, 6, -6, 11, -11.
                        If mvarAlternateBiasPolarity Then
                            orgList.Add(-1 * (mvarSweepFrom + Increment * NumberofTests))
                        End If
                        NumberofTests = NumberofTests + 1
                    End While
                Case 1
                    ValIDX = mvarStressBias
                    ' The constant option repeats StressBias once per cycle, so 3 cycles at 500
                    ' give 500, 500, 500.
                    For NumberofTests = 0 To mvarStressCycles - 1
                        orgList.Add(ValIDX)
                    Next NumberofTests
                Case Else

            End Select
            If orgList.Count > 0 Then

                ' ToArray with the element type returns a typed array that converts to Single().
                RunSequence = orgList.ToArray(GetType(Single))
                Return 0

            End If

            Return 1
        Catch ex As Exception
            ExceptionHandler("GenerateRunTestArray", ex, ERRModID)
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Reports whether any fail-on entry refers to the given test key.
    ''' </summary>
    Public Overrides Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        For idx As Integer = 0 To FailOnParams.Count - 1
            If FailOnParams(idx).eTest = TestUniqueKey Then Return True
        Next
        Return False
    End Function
    Public Overrides Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)
        Dim idx As Integer
        Dim replaced As Boolean = False

        ' Refreshes each entry's key from its stored test name and setup first, so the keys match
        ' the current test list before any removal or rename.
        For idx = 0 To FailOnParams.Count - 1
            Dim tx As Quasi97.TestShell = qst.QuasiParameters.TestObj(FailOnParams(idx).TName, FailOnParams(idx).TSetup)
            If Not tx Is Nothing Then
                FailOnParams(idx).eTest = tx.Key
            End If
        Next

        ' An empty key only refreshes keys; nothing is removed and nothing is stored.
        If TestUniqueKey = "" Then Return
        idx = 0
        While idx < FailOnParams.Count
            If FailOnParams(idx).eTest = TestUniqueKey Then
                If Substitute = "" Then
                    ' The index is not advanced after RemoveAt, because the next entry has moved
                    ' into this slot.
                    FailOnParams.RemoveAt(idx)

                Else
                    ' A non-empty substitute renames the key, so the entry now points at the
                    ' replacement test.
                    FailOnParams(idx).eTest = Substitute
                    idx = idx + 1
                End If
                replaced = True
            Else
                idx = idx + 1
            End If
        End While
        ' Stores only when an entry was removed or renamed.
        If replaced Then StoreParameters()
    End Sub

    ''' <summary>
    ''' Registers "Result", then one name per entry, then a "Delta" and "Delta at" pair per entry;
    ''' two entries named R give R [1], R [2], R [1] Delta, R [1] Delta at, R [2] Delta, R [2] Delta
    ''' at.
    ''' </summary>
    Friend Sub MyRegisterResults()
        colResultNames.Clear()
        colResultNames.Add(New Quasi97.ResultName("Result"))
        For idx As Integer = 0 To FailOnParams.Count - 1
            colResultNames.Add(New Quasi97.ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "]"))
        Next

        For idx As Integer = 0 To FailOnParams.Count - 1
            colResultNames.Add(New Quasi97.ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta"))
            colResultNames.Add(New Quasi97.ResultName(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta at"))
        Next
    End Sub

    ''' <summary>
    ''' Seeds each per-entry result with 0 under the same names MyRegisterResults builds, before any
    ''' step adds real values.
    ''' </summary>
    Private Sub AddResults(ByRef rslt As Quasi97.ResultNet)
        Dim idx As Integer


        For idx = 0 To FailOnParams.Count - 1
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]", 0, 1)
        Next

        For idx = 0 To FailOnParams.Count - 1
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta", 0, 1)
            rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta at", 0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Returns each setup number found in the table once, in ascending order; an empty path returns
    ''' the empty list without opening anything.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)

        Dim dBuild As OleDb.OleDbConnectionStringBuilder
        Dim DBptr As OleDb.OleDbConnection

        Dim cmd As OleDb.OleDbCommand
        Dim rslt As OleDb.OleDbDataReader
        Dim tmpVal As Integer
        Dim ListSetups As New List(Of Short)

        CheckRecords = ListSetups
        If NewDBase = "" Then Exit Function

        Try
            dBuild = New OleDb.OleDbConnectionStringBuilder : cmd = New OleDb.OleDbCommand
            DBptr = New OleDb.OleDbConnection
            dBuild.Provider = "Microsoft.ACE.OLEDB.12.0"
            dBuild.DataSource = NewDBase
            DBptr.ConnectionString = dBuild.ConnectionString
            DBptr.Open()

            ' Several rows share a setup (one per fail-on entry), so sorting lets a single "last
            ' seen" value drop the repeats.
            cmd.CommandText = "SELECT Setup FROM STT_VBreakdown ORDER BY Setup"
            cmd.Connection = DBptr

            rslt = cmd.ExecuteReader
            ' Starts at -1 so the first setup read is always added.
            tmpVal = -1
            While rslt.Read
                If CInt(rslt("Setup")) <> tmpVal Then
                    ListSetups.Add(rslt("Setup"))
                    tmpVal = rslt("Setup")
                End If
            End While

            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        Catch ex As Exception
            ExceptionHandler("CheckRecords ", ex, ERRModID)
        Finally
            If rslt IsNot Nothing AndAlso Not rslt.IsClosed Then rslt.Close()
            If DBptr IsNot Nothing AndAlso DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try


    End Function

    ''' <summary>
    ''' Drops every result set before telling listeners, with or without a plot refresh.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        MyBase.RaiseResultsCleared(doRefreshPlot)

    End Sub
    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            ContainsGraph = -1
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean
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
            Return 112
        End Get
    End Property


    Public Overrides Sub RemoveRecord()
        ' Removes this setup's rows, then the stress items stored for it.
        GenericRemoveRecord(DBptr, MyTableName)
        If Stress Is Nothing = False Then
            Stress.DeleteStressFromDB()

        End If
    End Sub


    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub

        Try
            DBptr.Open()
            Dim rdr As OleDb.OleDbDataReader
            ' Sorting by FailOnGroup restores the entries in the order StoreParameters wrote them.
            Dim cmd As New OleDb.OleDbCommand("SELECT * FROM " & MyTableName & " WHERE Setup=" & Setup.ToString & " ORDER BY FailOnGroup", DBptr)
            rdr = cmd.ExecuteReader()
            If Not rdr.HasRows Then
                rdr.Close()
                ' A setup with no rows gets a row holding only its setup number, and the query is
                ' rerun, so the rest of the method always has a row to read.
                Dim cmdADD As New OleDb.OleDbCommand("INSERT INTO STT_VBreakdown (Setup) VALUES (" & Setup & ")", DBptr)
                cmdADD.ExecuteNonQuery()
                rdr = cmd.ExecuteReader()
            End If
            ' The entry list is rebuilt from scratch, so entries of a previous setup never carry
            ' over.
            FailOnParams.Clear()
            While rdr.Read
                ' Every row repeats the shared settings, so the values read last win;
                ' StoreParameters writes the same values into every row.
                mvarSweepFrom = rdr("SweepFrom")
                mvarSweepTo = rdr("SweepTo")
                mvarLowInc = rdr("LowInc")
                mvarTestBias = rdr("Test Bias")
                mvarStressTime = rdr("Stress Time")
                mvarStressCycles = rdr("Stress Cycles")
                mvarStressBias = rdr("Stress Bias")
                mvarTestOption = rdr("Test Option")
                mvarResetField = rdr("ResetField")
                PlotAllTests = rdr("PlotMode")
                mvarStressField = rdr("StressField")
                Channel = rdr("Channel")
                mvarStressDelay = rdr("Stress Delay")
                mvarAlternateBiasPolarity = CBool(rdr("AlternateBiasPolarity"))

                ' A row without a fail-on name ends the reading after its shared settings were
                ' taken, so it adds no entry.
                If RemoveOutsideQuotes(rdr("FailOnName")) = "" Then Exit While
                Dim TNP As New FailOnParam
                TNP.TName = RemoveOutsideQuotes(rdr("FailOnTestName"))
                TNP.TSetup = rdr("FailONTestSetup")
                TNP.eResult = RemoveOutsideQuotes(rdr("FailOnName"))
                TNP.ePlot = rdr("FailOnPlotEnab")
                TNP.eStop = rdr("FailOnEnab")
                TNP.eDelta = rdr("FailOnDelta")
                TNP.eMax = rdr("FailOnMax")
                TNP.eMin = rdr("FailOnMin")
                ' The statistic is stored one lower than it is held in memory; StoreParameters
                ' subtracts the same one.
                TNP.eStat = rdr("FailOnStatistic") + 1
                TNP.DeltaDir = rdr("FailOnDeltaDir")
                FailOnParams.Add(TNP)

            End While
            ' Result names are rebuilt from the restored entries so they match what RunTest
            ' reports.
            MyRegisterResults()


            Stress.RestoreParameters(TestID, Me.Setup)

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub


    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        Try
            ' The stress object receives the owner test and setup before its own database is set,
            ' so its records attach to this test and setup.
            GenericSetDBase(DBptr, NewDBase)
            Stress.OwnerTestID = TestID
            Stress.OwnerSetupNumber = Setup
            Stress.SetDBase(NewDBase, voidParam)
        Catch ex As Exception
            ExceptionHandler("SetDBase", ex, ERRModID)
        Finally

        End Try
    End Sub

    Public Overrides Sub StoreParameters()

        If DBptr Is Nothing Then Exit Sub
        Dim AddedPlaceholder As Boolean = False
        Try
            DBptr.Open()
            ' Read after the delete below, so the fill gives an empty table with the table's
            ' columns for the new rows.
            Dim cmd0 As New OleDb.OleDbCommand("SELECT * FROM " & MyTableName & " WHERE Setup=" & Setup.ToString, DBptr)

            ' All rows of this setup are deleted and then rewritten, so entries removed from the
            ' list leave no stale rows.
            Dim cmd1 As New OleDb.OleDbCommand("DELETE * FROM " & MyTableName & " WHERE Setup=" & Setup.ToString, DBptr)
            Dim da As New OleDb.OleDbDataAdapter(cmd0)
            Dim objCmdBuilder As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(da)
            ' Brackets are needed because several column names contain spaces, such as "Test
            ' Bias".
            objCmdBuilder.QuotePrefix = "["
            objCmdBuilder.QuoteSuffix = "]"
            da.UpdateCommand = objCmdBuilder.GetUpdateCommand()
            da.InsertCommand = objCmdBuilder.GetInsertCommand()
            da.DeleteCommand = objCmdBuilder.GetDeleteCommand()
            cmd1.ExecuteNonQuery()
            Dim dt As New DataTable
            Dim dr As DataRow
            da.Fill(dt)
            ' An empty list gets one default entry so the shared settings still have a row to be
            ' written in. That entry is removed from FailOnParams after the store.
            If FailOnParams.Count = 0 Then
                AddedPlaceholder = True
                FailOnParams.Add(New FailOnParam)
            End If
            For idx As Integer = 0 To FailOnParams.Count - 1
                dr = dt.NewRow
                dr("Setup") = Setup
                ' FailOnGroup records the entry position, which RestoreParameters sorts by.
                dr("FailOnGroup") = idx
                dr("SweepFrom") = mvarSweepFrom
                dr("SweepTo") = mvarSweepTo
                dr("LowInc") = mvarLowInc
                dr("Test Bias") = mvarTestBias
                dr("Stress Time") = mvarStressTime
                dr("Stress Cycles") = mvarStressCycles
                dr("Stress Bias") = mvarStressBias
                dr("Test Option") = mvarTestOption
                dr("ResetField") = mvarResetField
                dr("PlotMode") = PlotAllTests
                dr("StressField") = mvarStressField
                dr("Channel") = Channel
                dr("Stress Delay") = mvarStressDelay
                dr("AlternateBiasPolarity") = mvarAlternateBiasPolarity
                ' When the entry's key is found in the current test list, its test name and setup
                ' are refreshed before writing, so they can be resolved again after keys change.
                If qst.QuasiParameters.TestListLegacy.ContainsKey(FailOnParams(idx).eTest) Then
                    Dim tx As Quasi97.TestShell = qst.QuasiParameters.TestListLegacy(FailOnParams(idx).eTest)
                    FailOnParams(idx).TName = tx.TestID
                    FailOnParams(idx).TSetup = tx.Setup
                End If
                dr("FailOnTestName") = FailOnParams(idx).TName
                dr("FailOnTestSetup") = FailOnParams(idx).TSetup
                dr("FailOnName") = FailOnParams(idx).eResult
                dr("FailOnPlotEnab") = FailOnParams(idx).ePlot
                dr("FailOnEnab") = FailOnParams(idx).eStop
                dr("FailOnDelta") = FailOnParams(idx).eDelta
                dr("FailOnMax") = FailOnParams(idx).eMax
                dr("FailOnMin") = FailOnParams(idx).eMin
                dr("FailOnStatistic") = FailOnParams(idx).eStat - 1
                dr("FailOnDeltaDir") = FailOnParams(idx).DeltaDir
                dt.Rows.Add(dr)
            Next

            ' Inserts all new rows in one update, then stores the stress items for the same test
            ' and setup.
            da.Update(dt)
            Stress.StoreParametersNew(TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            ' Runs even when storing fails, so the placeholder never stays in the live list.
            If AddedPlaceholder Then FailOnParams.Clear()
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Applies one stress level to the selected channel under the stress field for StressTime,
    ''' returns the bias to TestBias, restores the previous field and returns the level it was
    ''' given.
    ''' </summary>
    Private Function RunStress(ByRef volt As Single, ByRef CurChan As Short, ByRef saveStruct As AuxSaveStruct) As Single
        Dim dtime As Single
        Dim dvad As Single
        Dim ppr As Single
        Dim ipr As Single
        Dim newBias As Single
        Dim rdr As New Quasi97.CStopWatchMM

        ' Waits the system pre-heat time before the stress is applied.
        rdr.WaitDoEvents(qst.SystemParameters.PreHeatTime)
        qst.Hardware.SensorsEnabled = True
        ' Stress for amount time specified.
        QSTStat = "Stressing at " & Math.Round(volt, 3) & " ..."
        ' The current field is saved so it can be put back after the stress, leaving the field as
        ' RunTest set it.
        Dim oldfield As Single = qst.QSTHardware.GetField(qst.QSTHardware.FieldChannel)
        qst.QSTHardware.SetField(qst.QSTHardware.FieldChannel, mvarStressField)
        ' Change stress conditions
        If Me.Channel = Channels.RD Then
            ' On the RD channel the level goes straight to the pulser of the MR channel; other
            ' channels go through SetAuxBias below.
            Pulsers(qst.QSTHardware.MRChannel).SetVBias(volt, 1)
            rdr.Reset()

            dtime = volt
            ' A zero level skips the timed wait.
            If Not dtime = 0.0! Then
                ' DoEvents keeps the interface responsive while waiting, and AbortTest can end the
                ' wait before the full time; 10 s runs until 10000 ms have passed.
                Do While rdr.ElapsedTimems < mvarStressTime * 1000 And Not AbortTest
                    System.Windows.Forms.Application.DoEvents()
                Loop
            End If

            Pulsers(qst.QSTHardware.MRChannel).SetVBias(mvarTestBias, 1)
        Else

            ' SetAuxBias returns a value that the loop below uses with the measured current to set
            ' the next bias.
            ppr = SetAuxBias(volt, True, CurChan, saveStruct)

            'Stress and Set Filed during Stress        
            dtime = volt

            rdr.Reset()

            If Not dtime = 0.0! Then


                ' Each pass reads the low-gain current of the channel, derives a new bias from it
                ' and the last value SetAuxBias returned, and applies that bias, until the stress
                ' time ends or the test is aborted.
                Do While rdr.ElapsedTimems < mvarStressTime * 1000 And Not AbortTest

                    ipr = 1000 * qst.QSTHardware.HReadLoGain(CurChan)

                    dvad = (ipr / ppr)
                    newBias = (ipr / dvad)

                    ppr = SetAuxBias(newBias, False, CurChan, saveStruct)

                    System.Windows.Forms.Application.DoEvents()

                Loop

                SetAuxBias(mvarTestBias, True, CurChan, saveStruct)
            End If

        End If

        qst.QSTHardware.SetField(qst.QSTHardware.FieldChannel, oldfield)
        Return (dtime)

    End Function

    ''' <summary>
    ''' Waits StressDelay seconds after each stress, ending early on abort; a zero delay returns at
    ''' once because the loop condition is already false.
    ''' </summary>
    Public Sub RunPostStressDelay()



        Dim MyTimer As New Quasi97.CStopWatchMM

        QSTStat = "Delaying For " & mvarStressDelay & " s ..."

        MyTimer.Reset()
        Do While MyTimer.ElapsedTimems < mvarStressDelay * 1000 And Not AbortTest

            System.Windows.Forms.Application.DoEvents()
        Loop


    End Sub


    ''' <summary>
    ''' Marks each entry whose delta exceeds its limit, then returns a fail label for the first
    ''' entry in list order whose stop flag is set and whose delta, minimum or maximum limit fails,
    ''' or an empty string when none does.
    ''' </summary>
    Public Function TestMyResultsNew(ByRef MeasVals As List(Of MeasItem)) As String
        For idx As Integer = 0 To FailOnParams.Count - 1
            ' Entries without the stop flag are marked as well, so RunTest can report where their
            ' delta first failed without ending the run.
            If MeasVals(idx).DeltaVal > FailOnParams(idx).eDelta Then MeasVals(idx).DeltaFailed = True

        Next
        For idx As Integer = 0 To FailOnParams.Count - 1
            ' Each stopping entry is checked for delta first, then min, then max, so a value that
            ' fails several limits is reported as "Delta"; for an entry named R with min 10 and
            ' value 8, the label is "R Min".
            If FailOnParams(idx).eStop Then
                If MeasVals(idx).DeltaVal > FailOnParams(idx).eDelta Then
                    Return FailOnParams(idx).eResult & " Delta"
                Else
                    If FailOnParams(idx).eMin > MeasVals(idx).Value Then
                        Return FailOnParams(idx).eResult & " Min"
                    End If
                    If MeasVals(idx).Value > FailOnParams(idx).eMax Then
                        Return FailOnParams(idx).eResult & " Max"
                    End If

                End If
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Runs each distinct test named by the fail-on entries once, adds the stress level as a
    ''' "Breakdown Stress (mV)" result to it, and logs it only when individual logging in production
    ''' is set; FirstRun turns on automatic result clearing for those tests during the call.
    ''' </summary>
    Private Sub RunAllTests(ByRef volt As Single, Optional ByVal FirstRun As Boolean = False)

        Dim ReportedTest As New List(Of String)
        Dim LogStatistics As Boolean
        Dim LogRawResults As Boolean
        Dim LogRawData As Boolean
        Dim LogTransferRawData As Boolean
        Dim LogPlots As Boolean


        Try
            Dim idx As Integer
            Dim rsltidx As Integer
            Dim max As Integer
            Dim cycle As Integer
            Dim FT As Boolean
            Dim CT As Quasi97.TestShell
            ' The five logging options are saved and turned off so the called tests do not log on
            ' their own; the Finally block puts them back.
            LogRawData = qst.OptionsParameters.LogRawData
            LogStatistics = qst.OptionsParameters.LogStatistics
            LogRawResults = qst.OptionsParameters.LogRawResults
            LogTransferRawData = qst.OptionsParameters.LogTransferRawData
            LogPlots = qst.OptionsParameters.LogPlots
            If FirstRun Then qst.OptionsParameters.AutoClearResults = True
            qst.OptionsParameters.LogTransferRawData = False
            qst.OptionsParameters.LogRawData = False
            qst.OptionsParameters.LogRawResults = False
            qst.OptionsParameters.LogStatistics = False
            qst.OptionsParameters.LogPlots = False

            For idx = 0 To FailOnParams.Count - 1

                ' The key must be in TestListLegacy, otherwise the lookup raises and the outer
                ' handler ends the whole step.
                CT = qst.QuasiParameters.TestListLegacy(FailOnParams(idx).eTest)
                ' ReportedTest prevents running the same test twice in one step when several
                ' entries share it.
                FT = (ReportedTest.Contains(FailOnParams(idx).eTest))

                If FT = False Then
                    rsltidx = 0
                    ' An entry that names this test itself is skipped, so the sweep never calls
                    ' itself.
                    If Not CT.TestPtr Is Me Then
                        ' Tests run through RunTest have their stress tag added to result set 0;
                        ' those run through RunTestNET get it on result set 1.
                        If CT.NETOBJ Then
                            rsltidx = 0
                            CT.RunTest()

                        Else
                            rsltidx = 1
                            Quasi97.TestShell.RunTestNET(CT.TestPtr)
                        End If
                        Try
                            ' One stress value is added per cycle only for tests that report
                            ' results per cycle; otherwise, or if reading the cycles fails, one is
                            ' added.
                            max = CT.TestPtr.cycles
                            If Not CT.TestPtr.ContainsResultPerCycle Then max = 1
                        Catch
                            max = 1
                        End Try


                        For cycle = 1 To max
                            CT.TestPtr.colResults(rsltidx).AddResult("Breakdown Stress (mV)", volt, max)
                        Next
                        Try

                            ' Logging options are restored only around this one log call and
                            ' turned off again afterwards, so the next test in the loop still runs
                            ' without logging.
                            If qst.OptionsParameters.LogIndividualInProduction Then
                                'Log the sensor info.
                                qst.OptionsParameters.LogStatistics = LogStatistics
                                qst.OptionsParameters.LogRawResults = LogRawResults
                                qst.OptionsParameters.LogRawData = LogRawData
                                qst.OptionsParameters.LogTransferRawData = LogTransferRawData
                                qst.OptionsParameters.LogPlots = LogPlots
                                qst.QuasiParameters.LogResults(CT.TestPtr, 1, 1, 1, True)
                                qst.OptionsParameters.LogStatistics = False
                                qst.OptionsParameters.LogRawResults = False
                                qst.OptionsParameters.LogRawData = False
                                qst.OptionsParameters.LogTransferRawData = False
                                qst.OptionsParameters.LogPlots = False
                            End If
                            ' A test that raised while logging is still marked as done, so it is
                            ' not run again in the same step.
                            ReportedTest.Add(FailOnParams(idx).eTest)


                        Catch ex As Exception
                            qst.OptionsParameters.LogStatistics = False
                            qst.OptionsParameters.LogRawResults = False
                            qst.OptionsParameters.LogRawData = False
                            qst.OptionsParameters.LogTransferRawData = False
                            qst.OptionsParameters.LogPlots = False
                            ReportedTest.Add(FailOnParams(idx).eTest)
                            ExceptionHandler("RunAllTests", ex, ERRModID)
                        End Try
                    End If

                End If
            Next

        Catch ex As Exception
            ExceptionHandler("RunAllTests", ex, ERRModID)
        Finally
            ' Automatic clearing is switched back off only when this call turned it on.
            If FirstRun Then qst.OptionsParameters.AutoClearResults = False

            qst.OptionsParameters.LogStatistics = LogStatistics
            qst.OptionsParameters.LogRawResults = LogRawResults
            qst.OptionsParameters.LogRawData = LogRawData
            qst.OptionsParameters.LogTransferRawData = LogTransferRawData
            qst.OptionsParameters.LogPlots = LogPlots
        End Try
    End Sub

    ''' <summary>
    ''' Reads the fail-on tests once before any stress, then for each stress level: stress, post
    ''' stress delay, the fail-on tests. Each step is one data row (stress, then each fail-on value);
    ''' deltas are taken from the first reading. The run stops at the first step a stopping fail-on
    ''' entry fails; "Result" names the limit it failed on.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim rslt As New Quasi97.ResultNet
        Dim RunSequence() As Single = Nothing
        Dim MeasVals As New List(Of MeasItem)
        Dim saveStruct As New AuxSaveStruct
        ' The MR channel is the default; PrepareChannel below handles any other selected channel.
        Dim CurChan As Short = qst.QSTHardware.MRChannel
        Dim tw As New Quasi97.CStopWatchMM
        Dim FailedOn As String = ""
        Dim volt As Single
        Dim idx, stp, plotIdx As Integer
        saveStruct.Initialize()
        Try
            ' No active head means no run, and results are left as they were.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub
            AbortTest = qst.QuasiParameters.AbortTest
            ' An empty level list ends the run before results are cleared, so the previous results
            ' remain.
            If GenerateRunTestArray(RunSequence) <> 0 Then Exit Sub
            tw.Reset()
            ' The form plots a run only while it is the one result set.
            ClearResults()
            MyRegisterResults()
            ' The new set goes first so index 0 used by RaiseNewResultsAvailable is this run.
            colResults.Insert(0, rslt)
            rslt.AddParameters(colParameters)
            ' Column 0 holds the stress level, and column n holds the value of entry n; drow(idx +
            ' 1) below writes in that order.
            rslt.Data.Columns.Add("Stress (mV)", GetType(Single))
            For idx = 0 To FailOnParams.Count - 1
                rslt.Data.Columns.Add(FailOnParams(idx).eResult & " [" & idx + 1 & "]", GetType(Single))
                MeasVals.Add(New MeasItem)
            Next
            ' Sized by entry count, indexed 0 to the count, so every entry has a base slot.
            ReDim BaseVals(FailOnParams.Count)
            rslt.AddResult("Result", "", 1)
            AddResults(rslt)
            RaiseEvent StartingTheTest()

            ' Channels other than RD are prepared here and restored in the Finally block.
            If Me.Channel <> Channels.RD Then PrepareChannel(CurChan, Me.Channel, saveStruct)
            If Stress.HasEnabledStressItems Then Stress.RunStress2(Quasi97.clsStress.StressMode.PreTest)
            ' The reset field is set once before the unstressed reading and each stress.
            qst.QSTHardware.SetField(qst.QSTHardware.FieldChannel, mvarResetField)

            ' Step -1 is the reading before any stress.
            For stp = -1 To UBound(RunSequence)
                ' Step -1 records level 0 and runs the fail-on tests with FirstRun set; later
                ' steps apply the level before reading.
                volt = 0
                If stp >= 0 Then
                    ' Progress uses the level count, so with 31 levels it runs from 0 at the first
                    ' step to 30/31 at the last.
                    QSTProgress(Me) = 1.0F * stp / (UBound(RunSequence) + 1)
                    volt = RunSequence(stp)
                    RunStress(volt, CurChan, saveStruct)
                    RunPostStressDelay()
                End If
                If AbortTest Then Exit For
                RunAllTests(volt, stp < 0)
                ' Measured after the fail-on tests so FailOnValue sees the resistance left by this
                ' step.
                LastResistanceReading = MeasureQSTRes(1, CurChan, Me.Channel)

                Dim drow As DataRow = rslt.Data.Rows.Add(volt)
                plotIdx = 0
                For idx = 0 To FailOnParams.Count - 1
                    With FailOnParams(idx)
                        ' The previous value of the entry is passed with the new resistance.
                        MeasVals(idx).Value = FailOnValue(FailOnParams(idx), Me, LastResistanceReading, MeasVals(idx).Value)
                        If stp < 0 Then BaseVals(idx) = MeasVals(idx).Value
                        MeasVals(idx).DeltaVal = FailOnDelta(FailOnParams(idx), MeasVals(idx).Value, BaseVals(idx))
                        drow(idx + 1) = MeasVals(idx).Value
                        If .ePlot Then
                            ' plotIdx counts only entries with plotting enabled, so plotted series
                            ' are numbered without gaps.
                            RaiseNewDataAvailable(colResults.Count, idx + 1, rslt.Data.Rows.Count - 1, plotIdx)
                            plotIdx += 1
                        End If
                    End With
                Next
                ' Copied before TestMyResultsNew so "Delta at" is written only at the step where a
                ' delta first fails; a delta failing at 20 and again at 25 records 20 once.
                Dim wasFailed As New List(Of Boolean)(MeasVals.Select(Function(m) m.DeltaFailed))
                FailedOn = TestMyResultsNew(MeasVals)
                For idx = 0 To FailOnParams.Count - 1
                    rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "]", MeasVals(idx).Value, 1)
                    rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta", MeasVals(idx).DeltaVal, 1)
                    If MeasVals(idx).DeltaFailed And Not wasFailed(idx) Then rslt.AddResult(FailOnParams(idx).eResult & " [" & idx + 1 & "] Delta at", volt, 1)
                Next
                ' A non-empty label ends the sweep after this step's results are written.
                If FailedOn <> "" Then Exit For
            Next
            ' "Result" is the fail label or stays empty when every level passed.
            rslt.AddResult("Result", FailedOn, 1)
            If Stress.HasEnabledStressItems Then Stress.RunStress2(Quasi97.clsStress.StressMode.PostTest)

            ' Normalization and grading run only after the post-test stress items.
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rslt)
            qst.GradingParameters.GradeTestNet(Me, 0)
            RaiseNewResultsAvailable(0)
            rslt.AddInfo(Me, tw.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            ' Results are logged here only when the run was not aborted and production mode is
            ' off.
            If Not AbortTest And Not qst.QuasiParameters.ProductionMode Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            ' Runs on every exit path after the try begins, so a prepared channel is always
            ' restored.
            If Me.Channel <> Channels.RD Then RestoreChannelParams(saveStruct)
            QSTStat = ""
        End Try
    End Sub

    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        ' The data column index picks the color and wraps around the color table with Mod.
        cl = VividColors(dataColIDX Mod VividColors.Length)
        LineType = 0
    End Sub
    Public Overrides ReadOnly Property TestNotAvailable As Boolean
        Get
            Return qst.QSTHardware.Present And Not (qst.Barx2G3Parameters.Present)
        End Get
    End Property

    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestID
        End Get
    End Property


    Public Sub DisplayResults(ByRef rsltidx As Short, Optional ByRef Refreshinfo As Boolean = False)

    End Sub
End Class
