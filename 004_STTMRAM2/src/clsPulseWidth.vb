' Sweeps a pulse width across a list of widths, and for each width runs a chosen V-Switch2 test
' instance and records its RL and RH switching voltages in a five-column result table. After the
' sweep it fits each voltage column against ln(width × 1000), writes the fitted curves into the
' table, and evaluates both fits at TestAt. Settings are saved and loaded per Setup in the
' STT2_PulseWidth table, but only after SetDBase has supplied a connection. RunTest saves the
' field, current-sense mode, dual-channel mode and the V-Switch pulse width before the sweep and
' puts them back in its Finally block.
Imports Quasi97
Public Class clsPulseWidth
    Inherits Quasi97.clsQSTTestNET

    ''' <summary>
    ''' Values index the text array in CurveFitSelectionStr (NONE → "None", Linear → "Linear
    ''' (ax+b)"). Only Linear makes CalcColdResistance run a regression.
    ''' </summary>
    Public Enum EFitSelection As Byte
        NONE
        Linear
    End Enum

    ''' <summary>
    ''' Set by SetDBase through GenericSetDBase and cleared by RemoveRecord. StoreParameters and
    ''' RestoreParameters do nothing while it is Nothing.
    ''' </summary>
    Private DBptr As OleDb.OleDbConnection
    Const ERRModID As String = "clsSwitchWidth: "

    Const MyTableName As String = "STT2_PulseWidth"

    ''' <summary>
    ''' These strings are result names, registered in the constructor, and are the keys for every
    ''' AddResult/GetResult call here. Renaming one renames the stored result everywhere.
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
    Public Shared myNV As New NV

    ''' <summary>
    ''' TestID of the sub test this sweep drives. TestActionPending, QuasiTestsUpdated and RunTest
    ''' compare against it or look instances up by it.
    ''' </summary>
    Public Shared MySubTest As String = "V-Switch2"
    Public Shared SharedTestID As String = "Pulse Width 2"
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

    Public Event RefreshTestsCMB()
    Public Event InitTestForms()

    ''' <summary>
    ''' With the sweep defaults below, the geometric sweep gives 0.005, 0.05, 0.5, 5, 50, 500; the
    ''' next value, 5000, exceeds 1000 and ends the list.
    ''' </summary>
    Private mvarAverage As Int16 = 10
    Private mvarDiscreteVals As String = ""
    Private mvarSweepFrom As Single = 0.005
    Private mvarSweepTo As Single = 1000
    ''' <summary>
    ''' Used as a multiplier between points, not an additive step.
    ''' </summary>
    Private mvarSweepInc As Single = 10
    Private mvarCurveFitSelection As EFitSelection = EFitSelection.Linear

    Public Property DiscreteSw As Boolean
    Public Property TestSetupNum As Short

    Public Property TestAt As Single

    Public Property DiscreteVals() As String
        Get
            Return mvarDiscreteVals
        End Get
        Set(ByVal Value As String)
            mvarDiscreteVals = Value
        End Set
    End Property
    Public Property CurveFitSelection() As EFitSelection
        Get
            Return mvarCurveFitSelection
        End Get
        Set(ByVal Value As EFitSelection)
            mvarCurveFitSelection = Value
        End Set
    End Property
    Public Property SweepTo() As Single
        Get
            Return mvarSweepTo
        End Get
        Set(ByVal Value As Single)
            ' When ValidateItem rejects the value, the previous value stays. The limits are the
            ' MR-channel pulser's min and max pulse width, and RestoreParameters writes the
            ' backing fields directly without this check.
            If ValidateItem(Value, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth, " Sweep To") Then
                mvarSweepTo = Value
            End If
        End Set
    End Property

    Public Property SweepInc() As Single
        Get
            Return mvarSweepInc
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth, " Sweep Inc") Then
                mvarSweepInc = Value
            End If
        End Set
    End Property

    Public Property SweepFrom() As Single
        Get
            Return mvarSweepFrom
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, Pulsers(qst.QSTHardware.MRChannel).MinPulseWidth, Pulsers(qst.QSTHardware.MRChannel).MaxPulseWidth, " Sweep From") Then
                mvarSweepFrom = Value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            ' True only when QST hardware is present and either the Barx2G3 parameters or the
            ' pulser are missing. With no hardware present, the test reports itself available.
            Return (qst.QSTHardware.Present And (Not qst.Barx2G3Parameters.Present Or Not PulserPresent))
        End Get
    End Property

    Public Function CurveFitSelectionStr(ByVal vdata As Object) As String
        Dim CurveFitSelectionText() As String = {"None", "Linear (ax+b)"}
        ' The enum value is used directly as an array index, so anything outside 0..1 throws.
        Return CurveFitSelectionText(CInt(vdata))
    End Function
    ''' <summary>
    ''' Collects separate RL and RH point lists, with x = ln(width × 1000) and y = the measured
    ''' voltage. Rows whose voltage is 0 are left out of that channel's fit but stay in the table.
    ''' Example: width 0.005 gives x = ln(5) ≈ 1.609. Fit a, b and R are stored under the cycle
    ''' passed in.
    ''' </summary>
    Public Sub CalcColdResistance(ByRef rslt As ResultNet, ByRef iCycle As Int16)
        Dim btemp, bRHtemp, atemp, aRHtemp As Double
        Dim rRLtemp, rRHtemp As Double

        With rslt.Data
            Dim iDataPoints, MaxRows As Integer
            Dim IRLidx, IRHidx As Int16
            Dim XRLVals(), YRLVals(), XRHVals(), YRHVals() As Double

            IRLidx = 0
            IRHidx = 0

            Try

                ' The arrays are sized for every row; IRLidx and IRHidx count how many entries are
                ' actually filled.
                MaxRows = .Rows.Count - 1

                ReDim XRLVals(MaxRows)
                ReDim YRLVals(MaxRows)
                ReDim XRHVals(MaxRows)
                ReDim YRHVals(MaxRows)
                For iDataPoints = 0 To MaxRows
                    ' Column 1 holds RL and column 2 holds RH, matching the column layout built in
                    ' RunTest.
                    If CSng(.Rows(iDataPoints)(1)) <> 0 Then

                        XRLVals(IRLidx) = Math.Log((CSng(.Rows(iDataPoints)(0)) * 1000))
                        YRLVals(IRLidx) = CDbl(.Rows(iDataPoints)(1))

                        IRLidx = CShort(IRLidx + 1)

                    End If

                    If CSng(.Rows(iDataPoints)(2)) <> 0 Then
                        XRHVals(IRHidx) = Math.Log((CSng(.Rows(iDataPoints)(0)) * 1000))
                        YRHVals(IRHidx) = CDbl(.Rows(iDataPoints)(2))

                        IRHidx = CShort(IRHidx + 1)
                    End If

                Next iDataPoints
                Select Case mvarCurveFitSelection
                    Case EFitSelection.Linear
                        Try
                            ' The outputs are passed in the order btemp, atemp, rRLtemp, and atemp
                            ' is stored as Fit a. AddFit and RunTest use the model y =
                            ' a·ln(width×1000) + b, so swapping these arguments would exchange
                            ' slope and offset. The count argument is the last filled index, not
                            ' the count.
                            regress.RegressionLin(XRLVals, YRLVals, IRLidx - 1, btemp, atemp, rRLtemp)
                            rslt.AddResult(myNV.RLFita, atemp, iCycle)
                            rslt.AddResult(myNV.RLFitb, btemp, iCycle)
                            rslt.AddResult(myNV.RLFitr, rRLtemp, iCycle)
                        Catch
                            rslt.AddResult(myNV.RLFita, 0, iCycle)
                            rslt.AddResult(myNV.RLFitb, 0, iCycle)
                            rslt.AddResult(myNV.RLFitr, 0, iCycle)

                        End Try
                        ' A separate Try, so a failed RH fit does not discard the RL results
                        ' already added.
                        Try
                            regress.RegressionLin(XRHVals, YRHVals, IRHidx - 1, bRHtemp, aRHtemp, rRHtemp)
                            rslt.AddResult(myNV.RHFita, aRHtemp, iCycle)
                            rslt.AddResult(myNV.RHFitb, bRHtemp, iCycle)
                            rslt.AddResult(myNV.RHFitr, rRHtemp, iCycle)
                        Catch
                            rslt.AddResult(myNV.RHFita, 0, iCycle)
                            rslt.AddResult(myNV.RHFitb, 0, iCycle)
                            rslt.AddResult(myNV.RHFitr, 0, iCycle)
                        End Try

                End Select

            Catch Ex As Exception
                ' Catches conversion errors while reading cells, such as an empty cell that CSng
                ' cannot convert.
                ExceptionHandler("CalcColdResistance", Ex, ERRModID)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Sets property defaults, then registers each user-editable parameter with its display name
    ''' and backing property name. CurveFitSelection and TestSetupNum get converters that turn their
    ''' stored numbers into display text.
    ''' </summary>
    Public Sub New()
        DiscreteSw = False
        TestSetupNum = 0
        TestAt = 0.01

        Try
            colParameters.Add(New clsTestParam("Sweep From (us)", "SweepFrom", Me, (Me.SweepFrom).GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep To (us)", "SweepTo", Me, (Me.SweepTo).GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep Inc", "SweepInc", Me, (Me.SweepInc).GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Discrete", "DiscreteSw", Me, (Me.DiscreteSw).GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("DiscreteString", "DiscreteVals", Me, Me.DiscreteVals.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("CurveFitSelection", "CurveFitSelection", Me, (Me.CurveFitSelection).GetType, False, False, Nothing, New clsTestParam.iValConverter(AddressOf Me.CurveFitSelectionStr)))
            ' TestSetupNum is shown through VSwitchTest as "TestID.UserName" of the bound
            ' instance.
            colParameters.Add(New clsTestParam("V-Switch Test", "TestSetupNum", Me, (Me.TestSetupNum).GetType, False, False, Nothing, New clsTestParam.iValConverter(AddressOf Me.VSwitchTest)))
            colParameters.Add(New clsTestParam("Test at (us)", "TestAt", Me, (Me.TestAt).GetType, True, True, Nothing, Nothing))

            RegisterResults(myNV)

        Catch Ex As Exception
            ExceptionHandler("New", Ex, ERRModID)
        End Try
    End Sub

    Public Function VSwitchTest(ByVal tSetNum As Object) As String
        ' Looks the instance up by clsVSwitch2.SharedTestID and the setup number taken from the
        ' parameter value.
        Dim tshell As TestShell = qst.QuasiParameters.TestObj(clsVSwitch2.SharedTestID, CShort(tSetNum))
        Return tshell.TestID + "." + tshell.UserName
    End Function
    ''' <summary>
    ''' Returns True only when the key names the V-Switch2 instance this test is bound to. Any other
    ''' key falls off the end and returns the Boolean default, False.
    ''' </summary>
    Public Overrides Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        Dim pSetup As Short = qst.QuasiParameters.TestListLegacy(TestUniqueKey).Setup
        Dim pName As String = qst.QuasiParameters.TestListLegacy(TestUniqueKey).TestID
        If pName = MySubTest And pSetup = Me.TestSetupNum Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' When a V-Switch2 instance changes, rebinds TestSetupNum to the substitute's setup, or to 0
    ''' when there is no substitute. A 0 makes RunTest refuse to run. Parameters are saved and the
    ''' combo refresh is raised for any non-empty key, related or not.
    ''' </summary>
    Public Overrides Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)
        If TestUniqueKey = "" Then
            Exit Sub
        End If

        If qst.QuasiParameters.TestListLegacy(TestUniqueKey).TestID = MySubTest Then
            If Substitute <> "" Then
                TestSetupNum = qst.QuasiParameters.TestListLegacy(Substitute).Setup
            Else
                TestSetupNum = 0
            End If
        End If

        StoreParameters()
        RaiseEvent RefreshTestsCMB()
    End Sub

    ''' <summary>
    ''' Fills columns 3 and 4 with a·ln(width×1000) + b using the fit results stored by
    ''' CalcColdResistance, so it must run after that method. Example: a = 2, b = 10, width 0.5
    ''' gives 2·ln(500) + 10 ≈ 22.43.
    ''' </summary>
    Private Sub AddFit(ByRef rslt As ResultNet)
        If colResults.Count = 0 Then Exit Sub

        Dim aRL As Single
        Dim aRH As Single
        Dim bRL As Single
        Dim bRH As Single
        Dim i As Integer
        Dim dRow As DataRow

        Try
            aRL = CSng(rslt.GetResult(myNV.RLFita))
            bRL = CSng(rslt.GetResult(myNV.RLFitb))
            aRH = CSng(rslt.GetResult(myNV.RHFita))
            bRH = CSng(rslt.GetResult(myNV.RHFitb))


            For i = 0 To rslt.Data.Rows.Count - 1
                dRow = rslt.Data.Rows(i)
                ' Uses the same x transform as CalcColdResistance; changing one without the other
                ' would mismatch the plotted curve.
                dRow(3) = Math.Log((CSng(rslt.Data.Rows(i)(0)) * 1000)) * aRL + bRL
                dRow(4) = Math.Log((CSng(rslt.Data.Rows(i)(0)) * 1000)) * aRH + bRH
            Next i

        Catch ex As Exception
            ExceptionHandler("DoPlot", ex, ERRModID)
        End Try

    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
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


    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            Return (1 + 16 + 32 + 64)
        End Get
    End Property

    Public Overrides Sub RemoveRecord()
        ' Deletes this setup's row, then drops the connection so later Store/Restore calls do
        ' nothing until SetDBase is called again.
        GenericRemoveRecord(DBptr, MyTableName)
        DBptr = Nothing
    End Sub

    ''' <summary>
    ''' Loads the row for this Setup. When none exists, it inserts a row holding only Setup and
    ''' reads it back, so the other columns come from what the table gives a new row.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBptr Is Nothing Then Exit Sub

        Try
            Dim DBcmd As New OleDb.OleDbCommand("SELECT * FROM STT2_PulseWidth WHERE Setup=" & Me.Setup.ToString, DBptr)
            Dim DBinsertcmd As OleDb.OleDbCommand
            Dim DBReader As OleDb.OleDbDataReader
            ' open database
            DBptr.Open()

            DBReader = DBcmd.ExecuteReader()
            ' get values
            If Not DBReader.Read() Then
                ' The reader must be closed before the same connection can run the INSERT.
                DBReader.Close()
                DBinsertcmd = New OleDb.OleDbCommand("INSERT INTO STT2_PulseWidth (Setup) VALUES (" & Me.Setup & ")", DBptr)
                DBinsertcmd.ExecuteNonQuery()

                DBReader = DBcmd.ExecuteReader()
                ' get values
                DBReader.Read()
            End If

            mvarSweepFrom = DBReader("SweepFrom")
            mvarSweepTo = DBReader("SweepTo")
            mvarSweepInc = DBReader("SweepInc")
            ' The stored number is converted implicitly to the enum.
            mvarCurveFitSelection = DBReader("CurveFitSelect")
            TestAt = CType(DBReader("TestAt"), Single)
            TestSetupNum = CType(DBReader("TestSetup"), Int16)
            DiscreteSw = CBool(DBReader("DiscreteSw"))
            mvarDiscreteVals = DBReader("DiscreteVals")

        Catch Ex As Exception
            ExceptionHandler("RestoreParameters", Ex, ERRModID)
        Finally
            ' Closes the connection whether the read succeeded or threw.
            If DBptr.State <> ConnectionState.Closed Then
                DBptr.Close()
            End If

        End Try
    End Sub

    Public Overrides Sub RunTest()

        Dim SWidth, RlAmp(), RlColdOld As Single
        Dim i As Int16
        Dim rslt As New ResultNet
        Dim PS As clsParameterSet
        Dim MULTIChanEnabled As Boolean
        Dim tw As New CStopWatchMM
        Dim tstID, pSetupName, ParseItem As String
        Dim noCS As Boolean = True
        Dim isCurTest As Boolean
        Dim tit As Single
        Dim Vswitch As clsVSwitch2 = Nothing
        Dim drow As DataRow

        ' Captured here and again before the sweep; the Finally block writes it back.
        MULTIChanEnabled = qst.Hardware.DualChanMode


        ' The field is read before the Try so the Finally block can always restore it, even on an
        ' early Exit Sub.
        If Not QPSSplit Is Nothing Then
            RlColdOld = QPSSplit.GetField()
        Else
            RlColdOld = qst.QSTHardware.GetField(0)
        End If

        ' When pulser 0 is not in current-sense mode, current sense is switched on for the sweep
        ' and off again in Finally.
        noCS = Pulsers(0).CurrentSenseMode


        Try

            ' Exit Sub inside Try still runs Finally. Vswitch is still Nothing there, so its pulse
            ' width is left alone.
            If qst.QuasiParameters.CurrentHead = -1 Then
                Exit Sub
            End If
            tw.Reset()

            ' A TestSetupNum of 0 means no V-Switch2 instance is bound.
            If Me.TestSetupNum = 0 Then
                ' Let the user know that no TEST was selected 
                gUserMSGBox("Select " & MySubTest & " test first", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' check if test is in list
            If qst.QuasiParameters.Test(MySubTest, Me.TestSetupNum) Is Nothing Then
                gUserMSGBox("This " & MySubTest & " instance no longer exists", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' now get test shell 
            pSetupName = qst.QuasiParameters.Test(MySubTest, Me.TestSetupNum).UserName

            If qst.OptionsParameters.AutoClearResults = True Then Me.ClearResults()


            qst.Normalization.InitTest(Me.TestID, -1)
            qst.Normalization.GetAdaptParam(Me.TestID, Me.Setup, "", 0)


            Vswitch = qst.QuasiParameters.Test(MySubTest, Me.TestSetupNum)

            GUITestKeys.Clear()
            GUITestKeys.Add(Vswitch.Key)
            RaiseEvent InitTestForms()

            ' The new result set goes in at index 0 before any data is added, so colResults.Count
            ' already includes it in the RaiseNewDataAvailable calls.
            colResults.Insert(0, rslt)
            If noCS = False Then
                GCurrentSenseMode(True)
            End If

            Dim adjust As Single = 0
            ' The H-bias comes from the V-Switch instance first, then from the STTMRAM parameter
            ' set. When neither has a value, the user is warned but the sweep still runs with
            ' adjust = 0.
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


            ' Column order is 0 width, 1 RL, 2 RH, 3 RL fit, 4 RH fit. CalcColdResistance, AddFit
            ' and GetSeriesColor use these positions by number.
            With rslt.Data.Columns
                .Clear()
                .Add("Width (us)", GetType(Single))
                .Add("V RL (mV)", GetType(Single))
                .Add("V RH (mV)", GetType(Single))
                .Add("Fit RL (mV)", GetType(Single))
                .Add("Fit RH (mV)", GetType(Single))
            End With

            AbortTest = qst.QuasiParameters.AbortTest

            MULTIChanEnabled = qst.Hardware.DualChanMode
            ' Dual-channel mode is forced off during the sweep.
            qst.Hardware.DualChanMode = False

            rslt.AddParameters(colParameters)

            i = 0

            ' Room for at most 1001 widths (indices 0..1000); both loops below stop there.
            ReDim RlAmp(1000)

            If DiscreteSw = True Then
                ParseItem = mvarDiscreteVals
                ' Parses a semicolon-separated list, e.g. "0.01;0.1;1" gives three widths. A
                ' non-numeric entry makes Single.Parse throw, which ends the test through the
                ' Catch.
                Do Until i > UBound(RlAmp) Or Len(ParseItem) <= 0
                    RlAmp(i) = Single.Parse(ParseNext(ParseItem, ";"))
                    i = CShort(i + 1)
                Loop

            Else
                SWidth = mvarSweepFrom
                ' Point i is SweepFrom·SweepInc^i. With SweepInc ≤ 1 and SweepFrom ≤ SweepTo the
                ' product never passes SweepTo, so the list fills all 1001 slots.
                Do Until i > UBound(RlAmp) Or mvarSweepFrom * (mvarSweepInc ^ i) > mvarSweepTo
                    RlAmp(i) = CSng(mvarSweepFrom * (mvarSweepInc ^ i))
                    i = CShort(i + 1)
                Loop
            End If

            If i > 0 Then
                ' Trims the array to the widths actually produced, so UBound below is the last
                ' real point.
                ReDim Preserve RlAmp(0 To i - 1)
            End If

            ' Reached when the discrete string is empty or SweepFrom already exceeds SweepTo.
            If i = 0 Then
                gUserMSGBox("You must specify the discrete parameters", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            Vswitch.ClearResults(False)
            ' The V-Switch pulse width is saved here and restored in Finally.
            tit = Vswitch.PulseWidth
            SWidth = mvarSweepFrom
            tstID = qst.QuasiParameters.TestObj(MySubTest, Me.TestSetupNum).Key
            i = 0

            If qst.CurTestParameters Is Me Then
                isCurTest = True
            End If

            ' For each width: add a row holding only the width, set it on the V-Switch instance,
            ' run that instance through the test list, and read the RL/RH switching voltages from
            ' its newest result set.
            For i = 0 To UBound(RlAmp)
                SWidth = CSng(RlAmp(i))
                drow = rslt.Data.Rows.Add(SWidth)
                Vswitch.PulseWidth = SWidth

                qst.QuasiParameters.TestListLegacy(tstID).RunTest()
                ' Without a result the sweep stops; Finally still restores the hardware state.
                If Vswitch.colResults.Count < 1 Then
                    QSTStat = "No results found in " & MySubTest
                    Exit Sub
                End If
                ' Val returns 0 for non-numeric text, and CalcColdResistance then leaves that
                ' point out of the fit.
                drow(1) = Val(Vswitch.colResults(0).GetResult(clsVSwitch2.myNres.rlSwV))
                drow(2) = Val(Vswitch.colResults(0).GetResult(clsVSwitch2.myNres.rhSwV))
                QSTProgress(Me) = 1.0F * i / UBound(RlAmp)

                RaiseNewDataAvailable(colResults.Count, 1, i - 1, 0)
                RaiseNewDataAvailable(colResults.Count, 2, i - 1, 1)

                ' On abort the sweep stops early, but fitting and grading still run on the points
                ' collected.
                If AbortTest Then
                    Exit For
                End If


            Next

            ' The field is restored right after the sweep and again in Finally.
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(RlColdOld)
            Else
                qst.QSTHardware.SetField(0, RlColdOld)
            End If

            ' RL and RH are added with value 0 for cycle 1 before statistics and fits are
            ' calculated.
            rslt.AddResult(myNV.RL, 0, 1)
            rslt.AddResult(myNV.RH, 0, 1)
            rslt.CalcStats("Data", 1)
            ' The order matters: CalcColdResistance stores the fit terms, AddFit reads them to
            ' fill the table, and the next lines read them again.
            CalcColdResistance(rslt, 1)

            AddFit(rslt)

            RaiseNewDataAvailable(colResults.Count, 3, -1, 2)
            RaiseNewDataAvailable(colResults.Count, 4, -1, 3)


            ' Evaluates the fit at TestAt. Example: TestAt 0.01 gives ln(10) ≈ 2.303; with a = 2,
            ' b = 10 the result is ≈ 14.61.
            rslt.AddResult(myNV.RLAmp, CSng(rslt.GetResult(myNV.RLFita)) * Math.Log(TestAt * 1000.0) + CSng(rslt.GetResult(myNV.RLFitb)), 1)
            rslt.AddResult(myNV.RHAmp, CSng(rslt.GetResult(myNV.RHFita)) * Math.Log(TestAt * 1000.0) + CSng(rslt.GetResult(myNV.RHFitb)), 1)

            qst.Normalization.AddResultforRecordNET(Me.TestID, Me.Setup, "", rslt)

            qst.GradingParameters.GradeTestNet(Me, 0)
            RaiseNewResultsAvailable(New Integer() {0})

            rslt.AddInfo(Me, tw.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewInfoAvailable()

            If AbortTest = False Then
                ' Logged only when the sweep was not aborted and the program is not in production
                ' mode.
                If qst.QuasiParameters.ProductionMode = False Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If


        Catch Ex As Exception
            ExceptionHandler("RunTest", Ex, ERRModID)

        Finally
            ' Runs on success, error or early exit, and restores the field, current sense,
            ' V-Switch pulse width and dual-channel mode saved above.
            If Not QPSSplit Is Nothing Then
                QPSSplit.SetField(RlColdOld)
            Else
                qst.QSTHardware.SetField(0, RlColdOld)
            End If
            If noCS = False Then
                GCurrentSenseMode(False)
            End If
            If Not Vswitch Is Nothing Then
                Vswitch.PulseWidth = tit
            End If
            qst.Hardware.DualChanMode = MULTIChanEnabled

        End Try
    End Sub

    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)

        GenericSetDBase(DBptr, NewDBase)

    End Sub

    ''' <summary>
    ''' Colours follow the data-table column index; column 0 (width) leaves cl unchanged.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        Select Case dataColIDX
            Case 1
                cl = Color.Red
            Case 2
                cl = Color.LightGreen
            Case 3
                cl = Color.Pink
            Case 4
                cl = Color.Violet
        End Select

        LineType = 9
    End Sub
    ''' <summary>
    ''' Writes all settings into this Setup's row, adding the row when none exists, through a
    ''' command builder that generates the UPDATE and INSERT.
    ''' </summary>
    Public Overrides Sub StoreParameters()

        If DBptr Is Nothing Then Exit Sub

        Dim tbl As New DataTable

        Dim dRow As DataRow
        Dim DBAdapter As OleDb.OleDbDataAdapter
        Dim DBCmdBuilder As OleDb.OleDbCommandBuilder
        Dim dbcmd As OleDb.OleDbCommand


        Try

            dbcmd = New OleDb.OleDbCommand("SELECT * FROM STT2_PulseWidth WHERE Setup=" & Me.Setup.ToString, DBptr)
            DBAdapter = New OleDb.OleDbDataAdapter(dbcmd)
            DBCmdBuilder = New OleDb.OleDbCommandBuilder(DBAdapter)
            ' Brackets quote table and column names in the generated SQL.
            DBCmdBuilder.QuotePrefix = "["
            DBCmdBuilder.QuoteSuffix = "]"

            ' Open connection to database
            DBptr.Open()

            DBAdapter.UpdateCommand = DBCmdBuilder.GetUpdateCommand()
            DBAdapter.InsertCommand = DBCmdBuilder.GetInsertCommand()

            ' Fill returns the row count. With 0 rows a blank row is added, and Update then sends
            ' it as an INSERT.
            If DBAdapter.Fill(tbl) = 0 Then
                tbl.Rows.Add()
            End If

            dRow = tbl.Rows(0)

            dRow("Setup") = Me.Setup
            dRow("SweepFrom") = mvarSweepFrom
            dRow("SweepTo") = mvarSweepTo
            dRow("SweepInc") = mvarSweepInc
            dRow("CurveFitSelect") = mvarCurveFitSelection
            dRow("TestAt") = TestAt
            dRow("TestSetup") = Me.TestSetupNum
            dRow("DiscreteSw") = Me.DiscreteSw
            dRow("DiscreteVals") = mvarDiscreteVals
            ' update database
            DBAdapter.Update(tbl)

        Catch Ex As Exception
            ExceptionHandler("StoreParameters", Ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then
                DBptr.Close()
            End If
        End Try

    End Sub

End Class
