' Runs a field write probability measurement by driving a linked "H-Transfer" test once per
' transfer delay and collecting its Hc, Hl and Hh results into one result table. RunTest builds
' the delay list from either a discrete string or a From/To/Inc sweep. For each delay it either
' programs two EE fields from CalculateOptimalADCSettle or switches the sub-test into software
' transfer mode, then runs the sub-test and copies its results into a row. After the loop,
' GetFitResults fits the collected columns and FitModel writes a fitted curve back into the same
' rows, before normalization, grading and logging. Setup values persist in an OleDb table keyed by
' Setup through the connection that SetDBase supplies, and TestSetupNum links to the sub-test,
' with QuasiTestsUpdated keeping that link current.
Option Explicit On

Imports STTPulserLib
Imports Quasi97

Public Class clsFieldWriteProb
    Inherits clsQSTTestNET

    Private Const ERRModID As String = "clsFieldWriteProb: "
    ''' <summary>
    ''' CheckRecords and RemoveRecord use this constant, but the SQL in RestoreParameters and
    ''' StoreParameters spells the table name out, so renaming the table means changing both places.
    ''' </summary>
    Private Const MyTableName As String = "STT_FieldWriteProb"
    ''' <summary>
    ''' Test ID used to look up the linked sub-test by setup number and to recognise it in
    ''' TestActionPending and QuasiTestsUpdated.
    ''' </summary>
    Private Const MySubTest As String = "H-Transfer"

    Public Shared SharedTestID As String = "Field Write Probability"
    ''' <summary>
    ''' CWS and Exponential are aliases that share the values of NONE and Sharrock, so code that
    ''' selects on Sharrock also handles Exponential, and CWS behaves like NONE.
    ''' </summary>
    Public Enum FldWrtProbFitSelection As Byte
        NONE = 0
        Linear
        Sharrock
        CWS = NONE
        Exponential = Sharrock
    End Enum
    ''' <summary>
    ''' Result names shared by GetFitResults, which writes fit values under them, and FitModel,
    ''' which reads them back, so these strings must stay identical in both places.
    ''' </summary>
    Private Class NV
        Public ho As String = "Ho (Oe)"
        Public alpha As String = "alpha"
        Public Fita As String = "Fit a"
        Public Fitb As String = "Fit b"
        Public Fitr As String = "Fit R"
        Public Hominus As String = "Ho- (Oe)"
        Public Alphaminus As String = "alpha-"
        Public HOPlus As String = "Ho+ (Oe)"
        Public AlphaPlus As String = "alpha+"
    End Class

    ''' <summary>
    ''' Set by SetDBase and cleared by RemoveRecord; while it is Nothing, RestoreParameters and
    ''' StoreParameters return without doing anything.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection = Nothing

    Public TestChartOptions As New ChartOptions() With {.GoodXIncrement = 0.1, .GoodYIncrement = 100}

    'Eta calculations
    Private mvarFitUtility As FitUtilityNET.Application

    ''' <summary>
    ''' Single instance so every method uses the same result-name strings.
    ''' </summary>
    Private myNV As New NV()
    '   Other test parameters
    Private mvarAverage As Short
    Private mvarDiscreteVals As String = ""
    Private mvarSweepFrom As Single        'ms
    ''' <summary>
    ''' Transfer delay in ms where the sweep starts; the setter keeps the old value unless
    ''' ValidateItem accepts the new one against the MR channel pulser's pulse-width range.
    ''' </summary>
    Public Property SweepFrom() As Single
        Get
            SweepFrom = mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            Dim limits() As Single = New Single() {Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth(), Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth()}
            If ValidateItem(Value, "Sweep From", limits) Then mvarSweepFrom = Value
        End Set
    End Property
    Private mvarSweepTo As Single
    Public Property SweepTo() As Single
        Get
            SweepTo = mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            Dim limits() As Single = New Single() {Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth(), Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth()}
            If ValidateItem(Value, " Sweep To", limits) Then mvarSweepTo = Value
        End Set
    End Property
    Private mvarSweepInc As Single
    ''' <summary>
    ''' The step is checked against the same pulse-width range as the endpoints, so it cannot be set
    ''' below the pulser's minimum width.
    ''' </summary>
    Public Property SweepInc() As Single
        Get
            SweepInc = mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            Dim limits() As Single = New Single() {Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth(), Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth()}
            If ValidateItem(Value, " Sweep Inc", limits) Then mvarSweepInc = Value
        End Set
    End Property

    '   Control parameters
    Private mvarCurveFitSelection As FldWrtProbFitSelection
    Private mvarTestSetupNum As Short
    Private mvarTestAt As String

    ''' <summary>
    ''' True makes RunTest take its delays from DiscreteVals; False makes it build them from
    ''' SweepFrom, SweepTo and SweepInc.
    ''' </summary>
    Public Property DiscreteSw As Boolean
    ''' <summary>
    ''' Semicolon-separated delay list in ms, read only when DiscreteSw is True.
    ''' </summary>
    Public Property DiscreteVals As String
        Get
            DiscreteVals = mvarDiscreteVals
        End Get
        Set(ByVal Value As String)
            mvarDiscreteVals = Value

        End Set
    End Property

    Public Property TestAt() As String
        Get
            TestAt = mvarTestAt
        End Get
        Set(ByVal Value As String)
            mvarTestAt = Value
        End Set
    End Property

    ''' <summary>
    ''' Setup number of the linked H-Transfer test; 0 makes RunTest exit at once and is also what
    ''' QuasiTestsUpdated sets when the linked test is removed.
    ''' </summary>
    Public Property TestSetupNum() As Short
        Get
            TestSetupNum = mvarTestSetupNum
        End Get
        Set(ByVal Value As Short)
            mvarTestSetupNum = Value
        End Set
    End Property

    Public Property CurveFitSelection() As FldWrtProbFitSelection
        Get
            CurveFitSelection = mvarCurveFitSelection
        End Get
        Set(ByVal Value As FldWrtProbFitSelection)
            mvarCurveFitSelection = Value
        End Set
    End Property

    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            ' True only when QST hardware is present but the Barx2G3 parameters or the pulser are
            ' missing; with no hardware present the test reports itself available.
            TestNotAvailable = qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent)
        End Get
    End Property

    '*********************************************************




    Public Function CurveFitSelectionStr(ByVal vdata As Object) As String
        Dim idx As Integer = CInt(vdata)

        ' A negative argument means "use the current selection", so callers can pass -1 to get the
        ' active fit name.
        If idx < 0 Then idx = mvarCurveFitSelection

        ' Indexes a three-entry list, so values 0 to 2 map to names and anything above 2 throws.
        CurveFitSelectionStr = New String() {"None", "Linear (ax+b)", "Sharrock"}(idx)
    End Function
    '**********************************************************************
    '*  FUNCTION     : RunTest
    '*  DESCRIPTION  : Runs test
    '*  PARAMETERS   : none
    '*  RETURNS      : none
    '**********************************************************************
    Public Overrides Sub RunTest()
        Dim swTimer As New CStopWatchMM
        Dim ldata As New ResultNet
        Dim FldWrtTestPtr As clsHTransfer = Nothing
        Dim hTransferNV As New clsHTransfer.NV

        Try
            ' A current head of -1 means no head is selected, so nothing is measured.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            swTimer.Reset()

            If mvarTestSetupNum = 0 Then Exit Sub
            If qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum) Is Nothing Then Exit Sub


            Dim SubTestUserName = qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum).UserName
            qst.Normalization.InitTest(TestID, -1)

            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            '   Pointer to pulse test sub-test
            FldWrtTestPtr = CType(qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum).TestPtr, clsHTransfer)
            ' Copies the global abort flag once here; the measurement loop checks this copy after
            ' each point.
            AbortTest = qst.QuasiParameters.AbortTest

            ' The sub-test's SweepInc is the numerator of the rate column below, so the rate
            ' depends on the H-Transfer setup and not on this test's sweep.
            Dim hTransferTimeNS = FldWrtTestPtr.SweepInc
            '   Clear old test results
            If qst.OptionsParameters.AutoClearResults Then ClearResults()

            ' Store current parameters
            ldata.AddParameters(colParameters)
            ' Inserted at index 0 so colResults(0) is always the run in progress.
            colResults.Insert(0, ldata)

            ' Column order is relied on by position elsewhere: 0 rate, 1 delay, 2 Hc, 3 Hl, 4 Hh,
            ' 5 fit; GetFitResults reads 0 and 2 to 4, FitModel writes 5, and GetSeriesColor keys
            ' on index 2.
            With ldata.Data.Columns
                .Clear()
                Dim dc As DataColumn

                '   Define columns
                dc = .Add("Rate (Oe/s)", GetType(Single))
                dc.DefaultValue = 0
                dc = .Add("Delay (ms)", GetType(Single))
                dc.DefaultValue = 0
                dc = .Add(hTransferNV.hc, GetType(Single))
                dc.DefaultValue = 0
                dc = .Add(hTransferNV.hl, GetType(Single))
                dc.DefaultValue = 0

                dc = .Add(hTransferNV.hh, GetType(Single))
                dc.DefaultValue = 0

                dc = .Add("Hc Fit", GetType(Single))
                dc.DefaultValue = 0


            End With


            Dim source As Single
            ldata.AddInfo(Me, 0, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()

            Dim iTemp As Integer = 0
            ' Room for at most 1001 delays (indices 0 to 1000); both fill loops stop when that is
            ' reached.
            Dim fTransferTime(1000) As Single
            Dim sDiscreteStr As String
            If DiscreteSw Then
                sDiscreteStr = mvarDiscreteVals
                ' Stops once the discrete string is used up or the array is full, whichever comes
                ' first.
                Do Until iTemp > UBound(fTransferTime) Or Len(sDiscreteStr) <= 0
                    fTransferTime(iTemp) = ParseNext(sDiscreteStr, ";")
                    iTemp = iTemp + 1
                Loop
            Else
                source = mvarSweepFrom
                ' The end test is inclusive: From 1, To 2, Inc 0.5 gives 1, 1.5 and 2, leaving
                ' iTemp at 3.
                Do Until iTemp > UBound(fTransferTime) Or mvarSweepFrom + mvarSweepInc * iTemp > mvarSweepTo

                    fTransferTime(iTemp) = mvarSweepFrom + mvarSweepInc * iTemp

                    iTemp = iTemp + 1
                Loop
            End If

            ' Trims the array to the points actually filled, so the UBound used by the loop and
            ' progress below equals the point count minus one.
            If iTemp > 0 Then ReDim Preserve fTransferTime(0 To iTemp - 1)
            ' No points at all (an empty discrete string or From above To) stops the run after a
            ' message, before any hardware is touched.
            If iTemp = 0 Then
                Dim vstr As String
                Dim intStyle As MsgBoxStyle

                vstr = "you must specify the discrete parameters"
                intStyle = MsgBoxStyle.OkOnly
                gUserMSGBox(vstr, intStyle, "STTRAM")
                Exit Sub

            End If

            ' Clears the sub-test's results so that after each run its colResults(0) holds only
            ' that run's data.
            FldWrtTestPtr.ClearResults(False)

            source = mvarSweepFrom
            ' have to initailize here, because if the delay begin is not webber, it become fixed.



            Dim testkey = qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum).Key


            iTemp = 0

            ' Saves EE fields 16 and 27 and the register bits so the Finally block can put them
            ' back even if a run throws or the loop exits early.
            Dim oldcpmr As Single = qst.QSTHardware.MainEE.EEGetField(16)
            Dim oldcpap As Single = qst.QSTHardware.MainEE.EEGetField(27)

            Dim avg As Short = FldWrtTestPtr.Average

            Dim rbits As Short = qst.QSTHardware.GetRegBits(-32767, -1)
            Dim tempbits As Short = (rbits And -4096) Or -1

            qst.QSTHardware.SetRegBits(-32767, -1, tempbits)


            ' The inner Try/Finally guarantees the restore even on the "No results" Exit Sub
            ' below.
            Try
                Do Until iTemp > UBound(fTransferTime)

                    Dim patternResult As DataRow = ldata.Data.NewRow

                    source = fTransferTime(iTemp)
                    ' Rate = sub-test SweepInc divided by the delay in seconds; for example, an
                    ' increment of 20 at a 2 ms delay gives 20 / 0.002 = 10000.
                    patternResult(0) = hTransferTimeNS / (source / 1000)
                    patternResult(1) = source

                    ' Returns 0 when no averaging count from Avg+1 to 252 gives a settle value of
                    ' 8192 or less; with Avg 4 that happens once the delay is above about 203 ms.
                    Dim temp = CalculateOptimalADCSettle(avg, source) ' make adcSettle variable so that is becomes completely data-averaging
                    ' A non-zero settle value is written to the EE fields; a zero value falls back
                    ' to having the sub-test apply the delay itself in software mode.
                    If temp Then
                        qst.QSTHardware.MainEE.EESetField(16, Str(source))
                        qst.QSTHardware.MainEE.EESetField(27, Str(temp))
                    Else
                        FldWrtTestPtr.TransferDelayTimems = source
                        FldWrtTestPtr.RunTransferInSoftwareMode = True
                    End If


                    ' Runs the sub-test through TestShell by its key, so it uses that setup's own
                    ' parameters apart from the delay overrides set above.
                    Dim xrunTestPtr = CType(qst.QuasiParameters.TestListLegacy(testkey).TestPtr, clsQSTTestNET)
                    TestShell.RunTestNET(xrunTestPtr)

                    ' Resets the software-mode overrides after every point so one point's delay
                    ' cannot carry into the next or into later standalone runs of the sub-test.
                    FldWrtTestPtr.TransferDelayTimems = 0
                    FldWrtTestPtr.RunTransferInSoftwareMode = False


                    ' A sub-test run that gave no result ends the whole measurement without
                    ' fitting, grading or logging.
                    If FldWrtTestPtr.colResults.Count < 1 Then
                        QSTStat = "No results found in H-Transfer"
                        Exit Sub
                    End If


                    ' Results are stored as absolute values, so the fits see only magnitudes
                    ' whatever sign the sub-test reports.
                    patternResult(2) = Math.Abs(Val(FldWrtTestPtr.colResults(0).GetResult(hTransferNV.hc)))

                    patternResult(3) = Math.Abs(Val(FldWrtTestPtr.colResults(0).GetResult(hTransferNV.hl)))

                    patternResult(4) = Math.Abs(Val(FldWrtTestPtr.colResults(0).GetResult(hTransferNV.hh)))

                    ' Fraction done; with 3 points, after the first point it is 1 / 3.
                    QSTProgress(Me) = 1.0F * (iTemp + 1) / (UBound(fTransferTime) + 1)
                    ldata.Data.Rows.Add(patternResult)

                    RaiseNewDataAvailable(colResults.Count(), 2, CInt(iTemp), 0)


                    ' An abort keeps the points collected so far; fitting still runs on them, but
                    ' FitModel skips and results are not logged.
                    If AbortTest Then Exit Do

                    iTemp = iTemp + 1

                Loop
            Finally
                '   Restore modified pulse-shape info
                qst.QSTHardware.MainEE.EESetField(16, Str(oldcpmr))
                qst.QSTHardware.MainEE.EESetField(27, Str(oldcpap))

                qst.QSTHardware.SetRegBits(-32767, -1, rbits)
            End Try


            ' GetFitResults must run first because FitModel reads the fit coefficients it adds to
            ' ldata.
            GetFitResults(ldata)

            FitModel(ldata)

            RaiseNewDataAvailable(colResults.Count(), 5, -1, 1)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", ldata)
            RaiseNewResultsAvailable(New Integer(0) {})

            qst.GradingParameters.GradeTestNet(Me, 0)

            ldata.AddInfo(Me, swTimer.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            ' Results are logged only when the run was not aborted and production mode is off.
            If Not AbortTest AndAlso qst.QuasiParameters.ProductionMode = False Then _
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)

            Exit Sub

        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Returns a copy one element longer with the data starting at index 1 and element 0 left at 0,
    ''' e.g. {3, 4} becomes {0, 3, 4}, for OptimizeModel's 1-based arrays.
    ''' </summary>
    Function ShiftToBase1(ByVal vs As Double()) As Double()
        Dim vt(UBound(vs) + 1) As Double
        Array.Copy(vs, 0, vt, 1, vs.Length)

        Return vt

    End Function

    Function ShiftToBase1(ByVal vs As Single()) As Single()
        Dim vt(UBound(vs) + 1) As Single
        Array.Copy(vs, 0, vt, 1, vs.Length)

        Return vt

    End Function

    ''' <summary>
    ''' Fits Hc (column 2) against rate (column 0) and, in the Sharrock case, also Hl and Hh, adding
    ''' the coefficients to rslt; NONE and any other selection add nothing.
    ''' </summary>
    Public Sub GetFitResults(ByRef rslt As ResultNet)
        Dim Fitb As Double
        Dim Fita As Double
        Dim YFit As Double
        Dim results As DataTable = rslt.Data

        ' Slots 1 and 2 carry the starting values into OptimizeModel and are read back afterwards;
        ' slot 0 is not used here.
        Dim coefficient(2) As Double
        Dim fitOption As Integer

        Try
            Const otherfunction As Short = 1
            Dim Fitr As Double
            Dim maxRows As Integer
            ' An empty table gives maxRows = -1 and zero-length arrays, which are then passed to
            ' the fits unchanged.
            maxRows = results.Rows.Count - 1
            Dim xValues(maxRows) As Double
            Dim stdVals(maxRows) As Double
            Dim minVals(maxRows) As Double
            Dim maxVals(maxRows) As Double


            For i = 0 To maxRows

                xValues(i) = results.Rows(i)(0)
                stdVals(i) = results.Rows(i)(2)
                minVals(i) = results.Rows(i)(3)
                maxVals(i) = results.Rows(i)(4)
            Next

            Select Case mvarCurveFitSelection
                Case FldWrtProbFitSelection.Linear
                    '   Retrieve regression results
                    Try
                        ' Each fit has its own Try, so a failed fit is reported and the remaining
                        ' fits in this method still run.
                        RegressionLin(xValues, stdVals, CShort(maxRows), Fita, Fitb, Fitr)
                        rslt.AddResult(myNV.Fita, Fitb, otherfunction, True)
                        rslt.AddResult(myNV.Fitb, Fita, otherfunction, True)
                        rslt.AddResult(myNV.Fitr, Fitr, otherfunction, True)

                    Catch ex As Exception
                        ExceptionHandler("GetFitResults", ex, ERRModID)
                    End Try

                Case FldWrtProbFitSelection.Sharrock
                    '   make the fitting results to fit utility.
                    Try

                        RegressionLin(xValues, stdVals, CShort(maxRows), Fita, Fitb, Fitr)

                        ' Seeds the model with the linear fit so OptimizeModel starts from the
                        ' least-squares line.
                        coefficient(2) = Fitb
                        coefficient(1) = Fita

                        mvarFitUtility.OptimizeModel(9, ShiftToBase1(xValues), ShiftToBase1(stdVals), coefficient, YFit, fitOption)
                        ' In this branch the Fit R result holds OptimizeModel's YFit rather than
                        ' the linear correlation value.
                        Fitr = YFit
                        rslt.AddResult(myNV.Fita, Fitb, otherfunction, True)
                        rslt.AddResult(myNV.Fitb, Fita, otherfunction, True)
                        rslt.AddResult(myNV.Fitr, Fitr, otherfunction, True)

                        ' Ho and alpha come from the coefficients after optimization, rounded to 5
                        ' decimal places; FitModel later reads them back by these names.
                        rslt.AddResult(myNV.ho, System.Math.Round(coefficient(1), 5), otherfunction, True)
                        rslt.AddResult(myNV.alpha, System.Math.Round(coefficient(2), 5), otherfunction, True)

                    Catch ex As Exception
                        ExceptionHandler("GetFitResults", ex, ERRModID)
                    End Try
                    ' Repeats the same seed-then-optimize sequence on Hl, giving the minus pair,
                    ' and after that on Hh, giving the plus pair.
                    Try
                        '   Retrieve regression results
                        RegressionLin(xValues, minVals, CShort(maxRows), Fita, Fitb, Fitr)

                        coefficient(2) = Fitb
                        coefficient(1) = Fita

                        mvarFitUtility.OptimizeModel(9, ShiftToBase1(xValues), ShiftToBase1(minVals), coefficient, YFit, fitOption)
                        Fitr = YFit
                        rslt.AddResult(myNV.Hominus, System.Math.Round(coefficient(1), 5), otherfunction, True)
                        rslt.AddResult(myNV.Alphaminus, System.Math.Round(coefficient(2), 5), otherfunction, True)

                    Catch ex As Exception
                        ExceptionHandler("GetFitResults", ex, ERRModID)
                    End Try
                    Try
                        '   Retrieve regression results
                        RegressionLin(xValues, maxVals, CShort(maxRows), Fita, Fitb, Fitr)

                        coefficient(2) = Fitb
                        coefficient(1) = Fita

                        mvarFitUtility.OptimizeModel(9, ShiftToBase1(xValues), ShiftToBase1(maxVals), coefficient, YFit, fitOption)
                        Fitr = YFit

                        rslt.AddResult(myNV.HOPlus, System.Math.Round(coefficient(1), 5), otherfunction, True)
                        rslt.AddResult(myNV.AlphaPlus, System.Math.Round(coefficient(2), 5), otherfunction, True)

                    Catch ex As Exception
                        ExceptionHandler("GetFitResults", ex, ERRModID)
                    End Try
            End Select


        Catch ex As Exception
            ExceptionHandler("GetFitResults", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' Registers each parameter by property name for the setup dialog and stores; the last two use
    ''' CurveFitSelectionStr and TestUserName to format their values for display.
    ''' </summary>
    Public Sub New()

        Try
            ' Created here because the Sharrock branch of GetFitResults calls it directly.
            mvarFitUtility = New FitUtilityNET.Application

            colParameters.Add(New clsTestParam("Sweep From (ms)", "SweepFrom", Me, SweepFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep To (ms)", "SweepTo", Me, SweepTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep Inc", "SweepInc", Me, SweepInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Discrete", "DiscreteSw", Me, DiscreteSw.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("DiscreteString", "DiscreteVals", Me, DiscreteVals.GetType, False, False, Nothing, Nothing))

            colParameters.Add(New clsTestParam("CurveFitSelection", "CurveFitSelection", Me, CurveFitSelection.GetType, False, False, Nothing, AddressOf CurveFitSelectionStr))
            colParameters.Add(New clsTestParam("H-Transfer Test", "TestSetupNum", Me, TestSetupNum.GetType, False, False, Nothing, AddressOf TestUserName))

        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try


    End Sub
    ''' <summary>
    ''' Looks up the name of the currently linked setup (mvarTestSetupNum), not of tSetup, and
    ''' returns an empty string when that setup no longer exists.
    ''' </summary>
    Function TestUserName(ByVal tSetup As Object) As String
        Dim tsObj As TestShell

        tsObj = qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum)
        If tsObj IsNot Nothing Then
            TestUserName = tsObj.UserName
        Else
            TestUserName = ""
        End If
    End Function
    '**********************************************************************
    '*  FUNCTION     : TestActionPending
    '*  DESCRIPTION  : Tests whether test will be scheduled at current temp
    '**********************************************************************
    Public Overrides Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        Dim ts As TestShell

        ' Pending only when the linked H-Transfer setup exists and carries the expected test ID
        ' and setup number.
        ts = qst.QuasiParameters.TestObj(MySubTest, mvarTestSetupNum)
        If ts Is Nothing Then
            TestActionPending = False
        Else
            TestActionPending = (ts.TestID = MySubTest And ts.Setup = mvarTestSetupNum)
        End If
    End Function

    ''' <summary>
    ''' Called when a test in the list changes; only a change to the linked H-Transfer setup affects
    ''' this test.
    ''' </summary>
    Public Overrides Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)

        If TestUniqueKey = "" Then Exit Sub
        Dim ts As TestShell

        ts = qst.QuasiParameters.TestListLegacy(TestUniqueKey)
        If ts Is Nothing Then Exit Sub
        If ts.TestID = MySubTest And ts.Setup = TestSetupNum Then
            If Substitute <> "" Then
                ' Points the link at the substitute's setup number so the link survives the
                ' replacement.
                mvarTestSetupNum = qst.QuasiParameters.TestListLegacy(Substitute).Setup
            Else
                mvarTestSetupNum = 0
            End If
            ' Saved at once so the database does not keep the old setup number.
            StoreParameters()
        End If

    End Sub

    ''' <summary>
    ''' Searches averaging counts i from Avg+1 to 252 for the smallest settle value whose total time
    ''' (settle times i) is lowest, with a settle value of at most 8192 ADC steps of 0.1 µs.
    ''' </summary>
    Private Function CalculateOptimalADCSettle(ByRef Avg As Short,
                                                            ByRef mrtsource As Single) As Integer

        Const ADCRESOLUTION As Single = 0.0000001

        Dim mrtnp As Single
        Dim mrtnsminp As Single

        mrtnp = mrtsource / 1000
        '   Check to make sure result is within bounds

        Dim mrtmin As Single = 10000000000.0 'min
        Dim mrtsum As Single
        Dim mrtadcsettle As Single
        Dim mrttau As Single = 0.0
        ' With mrttau at 0 the sum is mrtnp*i/(i-Avg), which falls as i rises, so the loop usually
        ' reaches 252. For example, Avg 4 and 1 ms skips i=5 (10000) and ends at i=252 with
        ' 0.001/248/1e-7 ≈ 40.3.
        For i = Avg + 1 To 252

            mrtnsminp = ((mrtnp / (i - Avg)) / ADCRESOLUTION)
            ' Settle values above 8192 are skipped rather than clipped.
            If mrtnsminp > 8192 Then
                Continue For
            End If

            mrtsum = ((mrtnsminp * ADCRESOLUTION + mrttau) * i)
            If mrtsum < mrtmin Then
                mrtmin = mrtsum
                mrtadcsettle = mrtnsminp
            Else
                Exit For
            End If
        Next i
        ' Rounded to an integer; if every i was skipped, or Avg is 252 or more, the result is 0.
        CalculateOptimalADCSettle = CInt(mrtadcsettle)
    End Function
    Private Function MeasADCConvertTime() As Single
        Const adcrtime As Single = 4.5
        MeasADCConvertTime = adcrtime
    End Function
    ''' <summary>
    ''' Reads the file twice: the first pass counts lines and takes the field count from the last
    ''' line, the second fills xdata from field 0 and ydata from fields 1 to 3.
    ''' </summary>
    Private Sub openfwpdatafile(ByRef xdata() As Single, ByRef ydata(,) As Single)

        Dim RdFileName As String = My.Application.Info.DirectoryPath & "\fwp_data.txt"
        Dim RdFileNumber As Integer = FreeFile()

        FileOpen(RdFileNumber, RdFileName, OpenMode.Input)

        Dim numlines As Integer
        Dim columnum As Integer
        Dim StrLine As String
        Dim StrList() As String

        While Not EOF(RdFileNumber)
            StrLine = LineInput(RdFileNumber)
            StrList = (Trim(StrLine)).Split(New Char() {","c})
            columnum = UBound(StrList)
            numlines = numlines + 1
        End While
        FileClose(RdFileNumber)

        ' columnum is UBound, so four fields per line give columnum 3 and a second dimension of 0
        ' to 2, which matches the three ydata writes.
        ReDim ydata(numlines - 1, columnum - 1)
        ReDim xdata(numlines - 1)

        RdFileNumber = FreeFile()
        numlines = 0

        FileOpen(RdFileNumber, RdFileName, OpenMode.Input)
        While Not EOF(RdFileNumber)
            StrLine = LineInput(RdFileNumber)
            StrList = (Trim(StrLine)).Split(New Char() {","c})
            xdata(numlines) = StrList(0)
            ydata(numlines, 0) = StrList(1)
            ydata(numlines, 1) = StrList(2)
            ydata(numlines, 2) = StrList(3)

            numlines = numlines + 1
        End While

        FileClose(RdFileNumber)
    End Sub

    'DB functions ****************************************************************************************************

    '**********************************************************************
    '*  FUNCTION     : CheckRecords
    '*  DESCRIPTION  :
    '*  PARAMETERS   : none
    '*  RETURNS      : List of Setup numbers with records
    '**********************************************************************
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        CheckRecords = GenericCheckRecords(NewDBase, MyTableName)
    End Function
    ''' <summary>
    ''' Clears this test's results only; the linked sub-test's results are cleared separately in
    ''' RunTest.
    ''' </summary>
    Public Overloads Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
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
            Return True                  'ResultsPerSample
        End Get
    End Property


    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            DualChannelCapable = False
        End Get
    End Property
    '   Data entry masks (used to control test setup dialog)
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            FeatureVector = 113
        End Get
    End Property

    '**********************************************************************
    '*  FUNCTION     : RemoveRecord
    '*  DESCRIPTION  :
    '*  PARAMETERS   : none
    '*  RETURNS      : none
    '**********************************************************************
    Public Overrides Sub RemoveRecord()
        ' After the record is removed the connection is dropped, so later store and restore calls
        ' do nothing until SetDBase is called again.
        GenericRemoveRecord(DBptr, MyTableName)

        TestChartOptions.RemoveRecord(Me.TestID, Setup)

        DBptr = Nothing
    End Sub

    '**********************************************************************
    '*  FUNCTION     : RestoreParameters
    '*  DESCRIPTION  :
    '*  PARAMETERS   : none
    '*  RETURNS      : none
    '**********************************************************************
    Public Overrides Sub RestoreParameters()
        ' Needs SetDBase first; without a connection the current values are left unchanged.
        If DBptr Is Nothing Then Exit Sub
        Try
            Dim SQLcmd As OleDb.OleDbCommand
            Dim InsertCMD As OleDb.OleDbCommand
            Dim Data As OleDb.OleDbDataReader

            SQLcmd = New OleDb.OleDbCommand("SELECT * FROM STT_FieldWriteProb WHERE Setup=?",
                                            DBptr)
            SQLcmd.Parameters.AddWithValue("Setup", Setup)
            DBptr.Open()
            Data = SQLcmd.ExecuteReader()
            ' A missing row for this Setup is created with only Setup filled in and then re-read,
            ' so the fields below come from the table's column defaults.
            If Not Data.Read() Then
                Data.Close()
                '   Default record doesn't exist, create it
                InsertCMD = New OleDb.OleDbCommand("INSERT INTO STT_FieldWriteProb (Setup) VALUES (?)",
                                                   DBptr)
                InsertCMD.Parameters.AddWithValue("Setup", Setup)
                InsertCMD.ExecuteNonQuery()

                Data = SQLcmd.ExecuteReader()
                Data.Read()
            End If
            mvarSweepFrom = Data("SweepFrom")
            mvarSweepTo = Data("SweepTo")
            mvarSweepInc = Data("SweepInc")
            ' Stored as a byte in the table and converted back into the enum here.
            mvarCurveFitSelection = CByte(Data("CurveFitSelect"))
            mvarTestSetupNum = Data("TestSetup")
            DiscreteSw = Data("DiscreteSw")
            mvarDiscreteVals = Data("DiscreteVals")

            TestChartOptions.RestoreParameters(Me.TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try

    End Sub

    '**********************************************************************
    '*  FUNCTION     : SetDBase
    '*  DESCRIPTION  :
    '*  PARAMETERS   : none
    '*  RETURNS      : none
    '**********************************************************************
    Public Overrides Sub SetDBase(ByRef NewDBase As String,
                                  Optional ByRef voidParam As Object = Nothing)
        ' TestID and Setup are copied to the chart options before its SetDBase so it loads and
        ' saves the matching record.
        Call GenericSetDBase(DBptr, NewDBase)

        '   Propagate change to associated objects
        TestChartOptions.TestID = Me.TestID
        TestChartOptions.SetupNum = Me.Setup
        TestChartOptions.SetDBase(NewDBase)
    End Sub

    '**********************************************************************
    '*  FUNCTION     : StoreParameters
    '*  DESCRIPTION  :
    '*  PARAMETERS   : none
    '*  RETURNS      : none
    '**********************************************************************
    Public Overrides Sub StoreParameters()
        ' Without a connection, nothing is saved; the Finally below closes the connection only if
        ' it was opened.
        If DBptr Is Nothing Then Exit Sub
        Dim dt As New DataTable
        Try
            Dim SQLcmd As OleDb.OleDbCommand
            Dim DBadapter As OleDb.OleDbDataAdapter
            Dim DBcommandbuilder As OleDb.OleDbCommandBuilder
            Dim dr As DataRow

            SQLcmd = New OleDb.OleDbCommand("SELECT * FROM STT_FieldWriteProb WHERE Setup=?",
                                            DBptr)
            SQLcmd.Parameters.AddWithValue("Setup", Setup)
            DBadapter = New OleDb.OleDbDataAdapter(SQLcmd)
            ' Bracket quoting lets the generated UPDATE and INSERT handle column names that would
            ' otherwise need escaping.
            DBcommandbuilder = New OleDb.OleDbCommandBuilder(DBadapter)
            With DBcommandbuilder
                .QuotePrefix = "["
                .QuoteSuffix = "]"
            End With

            DBptr.Open()

            DBadapter.UpdateCommand = DBcommandbuilder.GetUpdateCommand
            DBadapter.InsertCommand = DBcommandbuilder.GetInsertCommand

            ' An empty result adds a new row, so Update issues an INSERT; an existing row is
            ' changed and saved with an UPDATE.
            If DBadapter.Fill(dt) = 0 Then
                dt.Rows.Add()
            End If

            dr = dt.Rows(0)

            dr("Setup") = Setup
            dr("SweepFrom") = CSng(mvarSweepFrom)
            dr("SweepTo") = CSng(mvarSweepTo)
            dr("SweepInc") = CSng(mvarSweepInc)
            dr("CurveFitSelect") = mvarCurveFitSelection
            dr("TestSetup") = CShort(mvarTestSetupNum)
            dr("DiscreteSw") = CBool(DiscreteSw)
            dr("DiscreteVals") = CStr(mvarDiscreteVals)
            DBadapter.Update(dt)

            TestChartOptions.StoreParameters(Me.TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try

    End Sub
    Public Overrides ReadOnly Property TestID() As String
        Get
            TestID = SharedTestID
        End Get
    End Property
    ''' <summary>
    ''' Writes a fitted Hc value into column 5 of every row using the coefficients GetFitResults
    ''' added; it does nothing when there are no results or the run was aborted.
    ''' </summary>
    Friend Sub FitModel(ByRef rslt As ResultNet)
        Dim Fita As Single
        Dim Fitb As Single
        Dim StdVal() As Single
        Dim i As Integer
        Dim YFitMin As Single
        Dim YFitMax As Single

        If colResults.Count = 0 Then Exit Sub
        If AbortTest Then Exit Sub

        Try

            '   Process each result record


            Select Case mvarCurveFitSelection
                Case FldWrtProbFitSelection.Linear

                    ' Values are read back by the same NV names that GetFitResults wrote them
                    ' under. Sharrock uses alpha together with Ho.
                    Fita = rslt.GetResult(myNV.Fita)
                    Fitb = rslt.GetResult(myNV.Fitb)


                Case FldWrtProbFitSelection.Sharrock
                    ' Fita and Fitb are reused here to hold alpha and Ho, so in the formula below
                    ' Fita means alpha and Fitb means Ho.
                    Fita = rslt.GetResult(myNV.alpha)
                    Fitb = rslt.GetResult(myNV.ho)


                Case Else
                    Fita = rslt.GetResult(myNV.Fita)
                    Fitb = rslt.GetResult(myNV.Fitb)


            End Select
            Dim dt = rslt.Data 'make data table from the results.

            ReDim StdVal(dt.Rows.Count - 1)
            ' An empty table throws here and goes to the handler, leaving no fit values.
            YFitMax = CSng(dt.Rows(0).Item(2))
            YFitMin = CSng(dt.Rows(0).Item(2))

            For i = 0 To dt.Rows.Count - 1

                If mvarCurveFitSelection = FldWrtProbFitSelection.Sharrock Then
                    Dim mFitA As Single = 1.0 / 0.000000001
                    Dim mFitY As Single = 0.5

                    ' T1 = 1e9 * Ho / (2 * alpha * rate); for example, Ho 1000, alpha 50 and rate
                    ' 10000 give 1e12 / 1e6 = 1e6.
                    Dim T1 As Single = mFitA * Fitb / (2 * Fita * CSng(dt.Rows(i).Item(0)))

                    ' A non-positive T1 is forced to 1 so the log gives 0 and the fitted value is
                    ' just Ho.
                    If T1 <= 0 Then T1 = 1
                    ' Log base e, so this is the natural log; ln(1e6) ≈ 13.82.
                    Dim fT As Single = Math.Log(T1) / Math.Log(Math.Exp(1))

                    ' fH = sqrt(ln(T1) / alpha); continuing the example, sqrt(13.82 / 50) ≈ 0.526,
                    ' so the fitted value is 1000 * (1 - 0.526) ≈ 474.
                    Dim fH As Single = (1 / Fita * fT) ^ mFitY

                    StdVal(i) = (Fitb * (1 - fH))
                Else
                    ' The Linear and all other selections use fit = rate * Fita + Fitb.
                    StdVal(i) = CSng(dt.Rows(i).Item(0)) * Fita + Fitb
                End If

                If StdVal(i) < YFitMin Then YFitMin = StdVal(i)
                If StdVal(i) > YFitMax Then YFitMax = StdVal(i)
                ' Written into the existing row so the fit plots against the same rate as the
                ' measured values.
                dt.Rows(i).Item(5) = StdVal(i)

            Next

        Catch ex As Exception
            ExceptionHandler("FitModel", ex, ERRModID)
        End Try
    End Sub

    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        ' Column 2, the measured Hc, gets its own colour and line type; every other series,
        ' including the fit, uses the second style.
        If dataColIDX = 2 Then
            cl = VividColors(3)
            LineType = 5

        Else
            cl = VividColors(2)
            LineType = 10 'LINETYPE_LINELEGEND
        End If
    End Sub
End Class
