' Runs a pulse-width sweep by driving a linked V-Switch test once per width and collecting its RL
' and RH amplitudes into a five-column table. After the sweep, CalcColdResistance fits each
' amplitude against the natural log of the width in ns. AddFit then fills the fit columns from
' those coefficients, and RunTest evaluates both fits at TestAt. Sweep settings and the linked
' V-Switch setup number persist per Setup in the STT_PulseWidth table through SetDBase,
' RestoreParameters and StoreParameters, which do nothing until DBptr is set. RunTest changes the
' field, bias mode, dual-channel mode and the V-Switch pulse width, and puts them back in its
' Finally block.
Imports System.Data.OleDb
Imports Quasi97

Public Class clsPulseWidth
    Inherits clsQSTTestNET
    ''' <summary>
    ''' Set by SetDBase and cleared by RemoveRecord; while it is Nothing, RestoreParameters and
    ''' StoreParameters return at once, and each of them closes it again in Finally.
    ''' </summary>
    Dim DBptr As OleDbConnection
    Private Const ERRModID = "clsSwitchWidth: "
    ''' <summary>
    ''' Shared so the test can be identified without an instance; TestID returns it.
    ''' </summary>
    Public Shared SharedTestID As String = "Pulse Width"
    ''' <summary>
    ''' Holds one row per Setup, read by RestoreParameters and written by StoreParameters.
    ''' </summary>
    Private Const MyTableName = "STT_PulseWidth"
    ''' <summary>
    ''' TestID of the sub test this one drives; TestActionPending and QuasiTestsUpdated compare test
    ''' list entries against it.
    ''' </summary>
    Public Const MySubTest = "V-Switch"

    ''' <summary>
    ''' Chooses the fit CalcColdResistance performs; with NONE no fit results are added. The numeric
    ''' values index the labels in CurveFitSelectionStr.
    ''' </summary>
    Enum EFitSelection As Byte
        NONE = 0
        Linear = 1
    End Enum

    ''' <summary>
    ''' Chart axis increments; these options are stored and restored alongside the test parameters
    ''' under TestID and Setup.
    ''' </summary>
    Public TestChartOptions As New ChartOptions With { _
        .GoodXIncrement = 0.1, _
        .GoodYIncrement = 100.0 _
    }

    ''' <summary>
    ''' Raised by QuasiTestsUpdated after the V-Switch link may have changed.
    ''' </summary>
    Public Event RefreshTestsCMB()
    Public Event InitTestForms()

    Private mvarAverage As Int16 = 10
    ''' <summary>
    ''' Widths in us separated by ";", for example "0.01;0.1;1", used instead of the geometric sweep
    ''' when DiscreteSw is True.
    ''' </summary>
    Private mvarDiscreteVals As String = ""
    Public Property DiscreteVals() As String
        Get
            DiscreteVals = mvarDiscreteVals
        End Get
        Set(ByVal Value As String)
            mvarDiscreteVals = Value
        End Set
    End Property
    ''' <summary>
    ''' Sweep start in us; widths are multiplied by 1000 to get ns before the log is taken.
    ''' </summary>
    Private mvarSweepFrom As Single = 0.005  ' usec
    Private mvarSweepTo As Single = 1000
    ''' <summary>
    ''' Ratio between consecutive sweep widths, not an added step.
    ''' </summary>
    Private mvarSweepInc As Single = 10
    Private mvarCurveFitSelection As EFitSelection = EFitSelection.Linear
    Public Property CurveFitSelection() As EFitSelection
        Get
            CurveFitSelection = mvarCurveFitSelection
        End Get
        Set(ByVal Value As EFitSelection)
            mvarCurveFitSelection = Value
        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            SweepTo = mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            Const ParamName As String = " Sweep To"
            ' A value that ValidateItem rejects is dropped and the previous value stays; bounds
            ' are the MR channel pulser's minimum and maximum pulse width.
            If ValidateItem(Value, ParamName, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth) Then
                mvarSweepTo = Value
            End If
        End Set
    End Property
    Public Property SweepInc() As Single
        Get
            SweepInc = mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            Const ParamName As String = " Sweep Inc"
            ' Same rule and bounds as SweepTo.
            If ValidateItem(Value, ParamName, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth) Then
                mvarSweepInc = Value
            End If
        End Set
    End Property
    Public Property SweepFrom() As Single
        Get
            SweepFrom = mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            Const ParamName = " Sweep From"
            ' Same rule and bounds as SweepTo.
            If ValidateItem(Value, ParamName, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth) Then
                mvarSweepFrom = Value
            End If
        End Set
    End Property

    Public Property DiscreteSw As Boolean = False
    ''' <summary>
    ''' Setup number of the linked V-Switch test; 0 means none is linked and RunTest refuses to
    ''' start.
    ''' </summary>
    Public Property TestSetupNum As Int16 = 0
    ''' <summary>
    ''' Width in us at which both fitted lines are evaluated after the sweep; the default 0.01 us is
    ''' 10 ns, and ln 10 is about 2.303.
    ''' </summary>
    Public Property TestAt As Single = 0.01

    'specify not availability if 1) no pulser, 2) No Barx2G3 two
    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            ' True only when hardware is present and either Barx2G3 or the pulser is missing; with
            ' no hardware at all it returns False.
            Return CBool(qst.QSTHardware.Present And ((Not qst.Barx2G3Parameters.Present) Or (Not PulserPresent)))
        End Get
    End Property

    ''' <summary>
    ''' Turns a stored CurveFitSelection into its display label: 0 gives "None" and 1 gives "Linear
    ''' (ax+b)"; any other value falls outside the array and throws.
    ''' </summary>
    Public Function CurveFitSelectionStr(ByVal vdata As Object) As String
        Dim Opts() As String = {"None", "Linear (ax+b)"}
        Return Opts(CInt(vdata))
    End Function

    ''' <summary>
    ''' Fits RL (column 1) and RH (column 2) separately against the log of width in ns (column 0),
    ''' and records coefficients and correlation under the RLFit and RHFit keys for cycle iCycle.
    ''' </summary>
    Public Sub CalcColdResistance(ByRef rslt As ResultNet, ByRef iCycle As Short)
        Dim a, achi As Double
        Dim b, bchi As Double
        Dim i As Integer
        Dim LoCnt, HiCnt As Short
        Dim r, rchi As Double
        Dim dtbl As DataTable = rslt.Data
        LoCnt = 0 : HiCnt = 0
        Try
            Dim rws As Integer = dtbl.Rows.Count - 1
            ' Each array is sized to the row count, but only the first LoCnt or HiCnt entries are
            ' filled, and that count minus one is passed as the last index used.
            Dim X1(rws), Y1(rws), X2(rws), Y2(rws) As Double
            For i = 0 To rws
                ' A zero amplitude is left out of that curve's fit, while the same row can still
                ' count for the other curve; RL values 0, 12, 15 give LoCnt 2.
                If CSng(dtbl.Rows(i)(1)) <> 0 Then
                    ' Example: 0.5 us becomes 500 ns, and ln 500 is about 6.215, so the line
                    ' fitted is amplitude = a x ln(ns) + b.
                    X1(LoCnt) = Math.Log(CSng(dtbl.Rows(i)(0)) * 1000.0F)  'log of ns
                    Y1(LoCnt) = dtbl.Rows(i)(1)
                    LoCnt = LoCnt + 1
                End If
                If CSng(dtbl.Rows(i)(2)) <> 0 Then
                    X2(HiCnt) = Math.Log(CSng(dtbl.Rows(i)(0)) * 1000.0F)  'log of ns
                    Y2(HiCnt) = dtbl.Rows(i)(2)
                    HiCnt = HiCnt + 1
                End If
            Next i
            Select Case mvarCurveFitSelection
                Case EFitSelection.Linear
                    Try
                        ' The fifth argument is stored as fit a and the fourth as fit b; AddFit
                        ' and RunTest read them back under those keys.
                        regress.RegressionLin(X1, Y1, LoCnt - 1, a, achi, r)
                        rslt.AddResult(myNV.RLFita, achi, iCycle, True)
                        rslt.AddResult(myNV.RLFitb, a, iCycle, True)
                        rslt.AddResult(myNV.RLFitr, r, iCycle, True)
                    Catch
                        rslt.AddResult(myNV.RLFita, 0, iCycle, True)
                        rslt.AddResult(myNV.RLFitb, 0, iCycle, True)
                        rslt.AddResult(myNV.RLFitr, 0, iCycle, True)
                    End Try
                    Try
                        regress.RegressionLin(X2, Y2, HiCnt - 1, b, bchi, rchi)
                        rslt.AddResult(myNV.RHFita, bchi, iCycle, True)
                        rslt.AddResult(myNV.RHFitb, b, iCycle, True)
                        rslt.AddResult(myNV.RHFitr, rchi, iCycle, True)
                    Catch
                        rslt.AddResult(myNV.RHFita, 0, iCycle, True)
                        rslt.AddResult(myNV.RHFitb, 0, iCycle, True)
                        rslt.AddResult(myNV.RHFitr, 0, iCycle, True)
                    End Try
            End Select
        Catch Ex As Exception
            ExceptionHandler("CalcColdResistance", Ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Registers each editable parameter by display name and property name. CurveFitSelection and
    ''' TestSetupNum also pass a function that turns the stored value into display text, and
    ''' RegisterResults declares the keys in myNV.
    ''' </summary>
    Public Sub New()
        Try
            colParameters.Add(New clsTestParam("Sweep From (us)", "SweepFrom", Me, SweepFrom.GetType, True, True))
            colParameters.Add(New clsTestParam("Sweep To (us)", "SweepTo", Me, SweepTo.GetType, True, True))
            colParameters.Add(New clsTestParam("Sweep Inc", "SweepInc", Me, SweepInc.GetType, True, True))
            colParameters.Add(New clsTestParam("Discrete", "DiscreteSw", Me, DiscreteSw.GetType, False, False))
            colParameters.Add(New clsTestParam("DiscreteString", "DiscreteVals", Me, DiscreteVals.GetType, False, False))
            colParameters.Add(New clsTestParam("CurveFitSelection", "CurveFitSelection", Me, CurveFitSelection.GetType, False, False, , AddressOf CurveFitSelectionStr))
            colParameters.Add(New clsTestParam("V-Switch Test", "TestSetupNum", Me, TestSetupNum.GetType, False, False, , AddressOf VSwitchTest))
            colParameters.Add(New clsTestParam("Test at (us)", "TestAt", Me, TestAt.GetType, True, True))
            RegisterResults(myNV)
        Catch Ex As Exception
            ExceptionHandler("New", Ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the linked setup as the V-Switch test's "TestID.UserName" for the given setup number.
    ''' </summary>
    Public Function VSwitchTest(ByVal tSetNum As Object) As String
        With qst.QuasiParameters.TestObj(clsVSwitch.SharedTestID, CShort(tSetNum))
            Return .TestID & "." & .UserName
        End With
    End Function

    ''' <summary>
    ''' True when the given test list entry is the V-Switch setup this test is linked to.
    ''' </summary>
    Public Overrides Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        Dim tset As Int16 = qst.QuasiParameters.TestListLegacy(TestUniqueKey).Setup
        Dim ID As String = qst.QuasiParameters.TestListLegacy(TestUniqueKey).TestID
        If (ID = MySubTest) And (tset = TestSetupNum) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' When a V-Switch entry disappears, the link moves to the substitute's setup, or to 0 when no
    ''' substitute is given. For any non-empty key, whatever its test ID, parameters are then stored
    ''' and the selection list event is raised.
    ''' </summary>
    Public Overrides Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)
        If TestUniqueKey = "" Then Exit Sub
        'only gets called for unfound ID's
        If qst.QuasiParameters.TestListLegacy(TestUniqueKey).TestID = MySubTest Then
            If Substitute <> "" Then
                TestSetupNum = qst.QuasiParameters.TestListLegacy(Substitute).Setup
            Else
                'last connection has been removed
                TestSetupNum = 0
            End If
        End If
        StoreParameters()
        RaiseEvent RefreshTestsCMB()
    End Sub

    ''' <summary>
    ''' Fills Fit RL and Fit RH (columns 3 and 4) of every row as a x ln(width x 1000) + b from the
    ''' stored coefficients. Example: with a = 2, b = 5 and a width of 0.5 us, the value is 2 x
    ''' 6.215 + 5, about 17.43. It returns early when there are no results.
    ''' </summary>
    Private Sub AddFit(ByRef rslt As ResultNet)
        Dim MAfit, MBfit As Single
        Dim hiAfit, hiBfit As Single
        Dim i As Integer
        Dim row As DataRow
        If colResults.Count = 0 Then Exit Sub
        Try
            MAfit = rslt.GetResult(myNV.RLFita)
            MBfit = rslt.GetResult(myNV.RLFitb)
            hiAfit = rslt.GetResult(myNV.RHFita)
            hiBfit = rslt.GetResult(myNV.RHFitb)
            For i = 0 To rslt.Data.Rows.Count - 1
                row = rslt.Data.Rows(i)
                row(3) = Math.Log(CSng(rslt.Data.Rows(i)(0)) * 1000.0F) * MAfit + MBfit
                row(4) = Math.Log(CSng(rslt.Data.Rows(i)(0)) * 1000.0F) * hiAfit + hiBfit
            Next
        Catch Ex As Exception
            ExceptionHandler("DoPlot", Ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Sweeps each width through the linked V-Switch test, fits the collected amplitudes, evaluates
    ''' the fits at TestAt, then grades, reports and logs the result.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim SWidth, RlAmp(), RlColdOld As Single
        Dim i As Int16
        Dim rslt As New ResultNet
        Dim PS As clsParameterSet
        Dim MULTIChanEnabled As Boolean
        Dim tw As New CStopWatchMM
        Dim tstID, ParseItem As String
        Dim noCS As Boolean = True
        Dim tit As Single
        Dim Vswitch As clsVSwitch = Nothing
        Dim drow As DataRow

        ' Saved so Finally can restore it, because the sweep forces single-channel mode.
        MULTIChanEnabled = qst.Hardware.DualChanMode
        ' The field is read first and set back in Finally.
        If Not QPSSplit Is Nothing Then
            RlColdOld = QPSSplit.GetField()
        Else
            RlColdOld = qst.QSTHardware.GetField(0)
        End If
        ' Pulser 0's current sense mode decides whether GVBiasMode is switched on for the run and
        ' switched off again in Finally.
        noCS = Pulsers(0).CurrentSenseMode
        Try
            ' Exit Sub inside Try still runs Finally, so the field read above is written back even
            ' on an early exit.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub
            tw.Reset()
            ' Setup 0 means no V-Switch test is linked.
            If TestSetupNum = 0 Then
                gUserMSGBox("Select " & MySubTest & " test first", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            If qst.QuasiParameters.Test(MySubTest, TestSetupNum) Is Nothing Then
                gUserMSGBox("This " & MySubTest & " instance no longer exists", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            If qst.OptionsParameters.AutoClearResults = True Then ClearResults()
            qst.Normalization.InitTest(TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            Vswitch = qst.QuasiParameters.Test(MySubTest, TestSetupNum)
            GUITestKeys.Clear()
            GUITestKeys.Add(Vswitch.Key)
            RaiseEvent InitTestForms()

            ' The new result goes to index 0, which is the index that GradeTestNet and
            ' RaiseNewResultsAvailable use below.
            colResults.Insert(0, rslt)
            If noCS = False Then GVBiasMode(True)

            ' H-bias comes from the linked V-Switch, else from the STTMRAM parameter set.
            Dim adjust As Single = 0
            ' If neither source gives a value, the user is warned but the run continues with a
            ' field of 0.
            PS = qst.QuasiParameters.TestObj("STTMRAM", -1).TestPtr
            If Not (Vswitch.HBias Is Nothing) Then
                adjust = Vswitch.HBias
            ElseIf Not (PS Is Nothing) AndAlso Not (PS.GetCurrentValue("H Bias (Oe)") Is Nothing) Then
                adjust = PS.GetCurrentValue("H Bias (Oe)")
            Else
                gUserMSGBox("H-Bias has not been set. Please correct by either setting hbias to 0 in VSwitch test or through STTMRAM parameter set.", MsgBoxStyle.OkOnly)
            End If
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(adjust)
            Else
                qst.QSTHardware.SetField(0, adjust)
            End If

            ' Column order fixed for CalcColdResistance, AddFit and GetSeriesColor.
            With rslt.Data.Columns
                .Clear()
                .Add("Width (us)", GetType(Single))
                .Add("V RL (mV)", GetType(Single))
                .Add("V RH (mV)", GetType(Single))
                .Add("Fit RL (mV)", GetType(Single))
                .Add("Fit RH (mV)", GetType(Single))
            End With
            AbortTest = qst.QuasiParameters.AbortTest
            ' Kept off for the whole sweep; Finally restores the saved mode.
            qst.Hardware.DualChanMode = False
            rslt.AddParameters(colParameters)

            i = 0
            ' Room for at most 1001 widths; both loops also stop once i passes 1000.
            ReDim RlAmp(1000)
            If DiscreteSw = True Then
                ' Discrete widths: a ";" separated list in us.
                ParseItem = mvarDiscreteVals
                ' ParseNext consumes ParseItem until it is empty; an entry that Single.Parse
                ' cannot read throws and ends the run through the Catch.
                Do Until i > UBound(RlAmp) Or Len(ParseItem) <= 0
                    RlAmp(i) = Single.Parse(ParseNext(ParseItem, ";"))
                    i = i + 1
                Loop
            Else
                ' Geometric sweep: SweepInc is the ratio between widths.
                Do Until i > UBound(RlAmp) Or mvarSweepFrom * (mvarSweepInc ^ i) > mvarSweepTo
                    RlAmp(i) = CSng(mvarSweepFrom * (mvarSweepInc ^ i))
                    i = i + 1
                Loop
            End If
            ' i is still 0 when the discrete list is empty or when SweepFrom already exceeds
            ' SweepTo.
            If i = 0 Then
                gUserMSGBox("You must specify the discrete parameters", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' Trims the array to the widths actually filled, so the run loop ends at i - 1.
            ReDim Preserve RlAmp(0 To i - 1)

            Vswitch.ClearResults(False)
            ' The V-Switch's own width is saved here and restored in Finally.
            tit = Vswitch.PulseWidth
            tstID = qst.QuasiParameters.TestObj(MySubTest, TestSetupNum).Key
            For i = 0 To UBound(RlAmp)
                SWidth = RlAmp(i)
                ' Column 0 gets the width now; the amplitude columns are filled once the V-Switch
                ' run has returned.
                drow = rslt.Data.Rows.Add(SWidth)
                Vswitch.PulseWidth = SWidth
                ' Runs the linked test with the width just set; its result at index 0 supplies RL
                ' and RH.
                qst.QuasiParameters.TestListLegacy(tstID).RunTest()
                If Vswitch.colResults.Count < 1 Then
                    QSTStat = "No results found in " & MySubTest
                    Exit Sub
                End If
                ' Non-numeric results read 0 and are left out of the fits.
                drow(1) = Val(Vswitch.colResults(0).GetResult(clsVSwitch.myNV.RL))
                drow(2) = Val(Vswitch.colResults(0).GetResult(clsVSwitch.myNV.RH))
                ' With 6 widths, i / 5 climbs from 0 to 1.0; Math.Max avoids dividing by zero when
                ' there is only one width.
                QSTProgress(Me) = 1.0F * i / Math.Max(UBound(RlAmp), 1)
                ' Columns 1 and 2 are plotted point by point; fit columns 3 and 4 are raised once
                ' after fitting, with -1 as the row argument.
                RaiseNewDataAvailable(colResults.Count, 1, i, 0)
                RaiseNewDataAvailable(colResults.Count, 2, i, 1)
                ' Aborting keeps the rows measured so far; the fits and results below still use
                ' them, but the results are not logged.
                If AbortTest Then Exit For
            Next

            rslt.AddResult(myNV.RL, 0, 1)
            rslt.AddResult(myNV.RH, 0, 1)
            rslt.CalcStats("Data", 1)
            ' Order matters: the coefficients must exist before AddFit and the TestAt evaluation
            ' read them.
            CalcColdResistance(rslt, 1)
            AddFit(rslt)
            RaiseNewDataAvailable(colResults.Count, 3, -1, 2)
            RaiseNewDataAvailable(colResults.Count, 4, -1, 3)

            ' The fitted lines at TestAt (us).
            rslt.AddResult(myNV.RLAmp, CSng(rslt.GetResult(myNV.RLFita)) * Math.Log(TestAt * 1000.0) + CSng(rslt.GetResult(myNV.RLFitb)), 1)
            rslt.AddResult(myNV.RHAmp, CSng(rslt.GetResult(myNV.RHFita)) * Math.Log(TestAt * 1000.0) + CSng(rslt.GetResult(myNV.RHFitb)), 1)

            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rslt)
            qst.GradingParameters.GradeTestNet(Me, 0)
            RaiseNewResultsAvailable(0)
            rslt.AddInfo(Me, tw.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            If AbortTest = False And qst.QuasiParameters.ProductionMode = False Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
        Catch Ex As Exception
            ExceptionHandler("RunTest", Ex, ERRModID)
        Finally
            ' Runs on every exit path, restoring the field, bias mode, V-Switch width and
            ' dual-channel mode saved before the run.
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(RlColdOld)
            Else
                qst.QSTHardware.SetField(0, RlColdOld)
            End If
            If noCS = False Then GVBiasMode(False)
            ' Vswitch is still Nothing when the run exited before looking it up, and then its
            ' width was never changed.
            If Not Vswitch Is Nothing Then Vswitch.PulseWidth = tit
            qst.Hardware.DualChanMode = MULTIChanEnabled
        End Try
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)
        Return GenericCheckRecords(NewDBase, MyTableName)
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
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Matches RunTest, which turns dual-channel mode off for the sweep.
    ''' </summary>
    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return 113
        End Get
    End Property
    ''' <summary>
    ''' With DBptr cleared, StoreParameters and RestoreParameters do nothing until SetDBase is
    ''' called again.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MyTableName)
        TestChartOptions.RemoveRecord(TestID, Setup)
        DBptr = Nothing
    End Sub
    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim Cmd As OleDbCommand
        Dim InsCmd As OleDbCommand
        Dim dbReader As OleDbDataReader
        Try
            ' Reads this Setup's row; when none exists, a row holding only Setup is inserted and
            ' read again, so the assignments below always have a row.
            Cmd = New OleDbCommand("SELECT * FROM " & MyTableName & " WHERE Setup=" & Setup.ToString, DBptr)
            DBptr.Open()
            dbReader = Cmd.ExecuteReader()
            If Not dbReader.Read Then
                dbReader.Close()
                InsCmd = New OleDbCommand("INSERT INTO " & MyTableName & " (Setup) VALUES (" & CInt(Setup) & ")", DBptr)
                InsCmd.ExecuteNonQuery()
                dbReader = Cmd.ExecuteReader()
                dbReader.Read()
            End If
            ' Writes the backing fields directly, so stored values skip the setters' ValidateItem
            ' checks.
            mvarSweepFrom = dbReader!SweepFrom
            mvarSweepTo = dbReader!SweepTo
            mvarSweepInc = dbReader!SweepInc
            mvarCurveFitSelection = dbReader!CurveFitSelect
            TestAt = dbReader!TestAt
            TestSetupNum = dbReader!TestSetup
            DiscreteSw = dbReader!DiscreteSw
            mvarDiscreteVals = dbReader!DiscreteVals
            TestChartOptions.RestoreParameters(TestID, Setup)
        Catch Ex As Exception
            ExceptionHandler("RestoreParameters", Ex, ERRModID)
        Finally
            ' Closes the connection even when reading failed.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
    Public Overloads Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBptr, NewDBase)
        If TestChartOptions IsNot Nothing Then
            ' Chart options get the same Setup and TestID before their own SetDBase, so both are
            ' stored under one key.
            TestChartOptions.SetupNum = Setup
            TestChartOptions.TestID = TestID
            TestChartOptions.SetDBase(NewDBase)
        End If
    End Sub
    ''' <summary>
    ''' Columns 1 and 3 (RL data and fit) are red and columns 2 and 4 (RH) are light green; LineType
    ''' 1 marks measured points and 9 marks fitted lines. Other indices leave cl and LineType
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        Select Case dataColIDX
            Case 1
                cl = Color.Red
                LineType = 1
            Case 2
                cl = Color.LightGreen
                LineType = 1
            Case 3
                cl = Color.Red
                LineType = 9
            Case 4
                cl = Color.LightGreen
                LineType = 9
        End Select
    End Sub

    ''' <summary>
    ''' Loads this Setup's row; if none exists, an empty row is added, which the adapter writes with
    ''' its insert command, otherwise the update command is used. Bracket quoting wraps column names
    ''' in the generated commands.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim dtbl As New DataTable
        Try
            Dim cmd As New OleDbCommand("SELECT * FROM " & MyTableName & " WHERE Setup=" & Setup.ToString, DBptr)
            Dim dbAdapter As New OleDbDataAdapter(cmd)
            Dim DBCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(dbAdapter)
            DBCmdBuilder.QuotePrefix = "["
            DBCmdBuilder.QuoteSuffix = "]"
            DBptr.Open()
            dbAdapter.UpdateCommand = DBCmdBuilder.GetUpdateCommand
            dbAdapter.InsertCommand = DBCmdBuilder.GetInsertCommand
            If dbAdapter.Fill(dtbl) = 0 Then
                dtbl.Rows.Add()
            End If
            With dtbl.Rows(0)
                .Item("Setup") = Setup
                .Item("TestID") = TestID
                .Item("SweepFrom") = mvarSweepFrom
                .Item("SweepTo") = mvarSweepTo
                .Item("SweepInc") = mvarSweepInc
                .Item("CurveFitSelect") = mvarCurveFitSelection
                .Item("TestAt") = TestAt
                .Item("TestSetup") = TestSetupNum
                .Item("DiscreteSw") = DiscreteSw
                .Item("DiscreteVals") = mvarDiscreteVals
            End With
            dbAdapter.Update(dtbl)
            TestChartOptions.StoreParameters(TestID, Setup)
        Catch Ex As Exception
            ExceptionHandler("StoreParameters", Ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' Shared instance whose strings are the result keys used with AddResult and GetResult here and
    ''' declared through RegisterResults.
    ''' </summary>
    Public Shared myNV As New NV
    ''' <summary>
    ''' Each field holds the string key under which one result is stored and read back.
    ''' </summary>
    Public Class NV
        Public RL As String = "Rl Amplitude (mV)"
        Public RH As String = "Rh Amplitude (mV)"
        Public RLAmp As String = "Rl Amp at Test (mV)"
        Public RHAmp As String = "Rh Amp at Test (mV)"
        Public RLFita As String = "Rl Fit a"
        Public RLFitb As String = "Rl Fit b"
        Public RLFitr As String = "Rl Fit R"
        Public RHFita As String = "Rh Fit a"
        Public RHFitb As String = "Rh Fit b"
        Public RHFitr As String = "Rh Fit R"
    End Class
End Class
