Imports Quasi97
Imports STTPulserLib
Imports QPSSplitLib
Imports System.Data.OleDb
Imports Quasi97.modQuasi97
Imports STTMRAM2.modMain
''' <summary>
''' Switching probability test: optional reset, a train of 4-phase write pulses, then a count of
''' positive transitions against a comparator threshold.
''' </summary>
Public Class clsErrorRate : Inherits clsQSTTestNET
    Protected myTable As String = "STT2_ErrorRate"
    Const ErrModId As String = "clsErrorRate: "
    Private dbPTR As System.Data.OleDb.OleDbConnection
    Public PreCon As New clsStress With {.ID = "PreConditioning"}
    ''' <summary>
    ''' These strings are the result names registered in New and used as keys when adding results.
    ''' </summary>
    Private Class nvRes
        Public PosTransitions As String = "Number of Positive Transition"
        Public PrimaryErr As String = "Success Rate (%)"
        Public InitRes As String = "Init Res (Ohm)"
        Public Thr As String = "Threshold (uA)"
    End Class
    Private myNV As New nvRes
    'Sequence for each cycle is I+ (6ph) then (6ph) Ipulse- then (6ph) I- (6ph) then Ipulse+
    'Each cycle has 4x(6ph)
    'In this test we assume that I+ vs I- determines the state of the MTJ
    'Also, that I+ is at rd1 and I- is at rd2


    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return MyBase.GenericCheckRecords(NewDBase, myTable)
    End Function
    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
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
    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            ' Bit flags summing to 119, with the 8 bit left clear.
            Return 1 + 2 + 4 + 16 + 32 + 64
        End Get
    End Property
    Public Overrides Sub RemoveRecord()
        MyBase.GenericRemoveRecord(dbPTR, myTable)
        ' Removing the record also deletes this setup's preconditioning stress.
        PreCon.DeleteStressFromDB()
    End Sub
    Public Overrides Sub RestoreParameters()
        ' Without a database, the defaults from New stay in effect.
        If IsNothing(dbPTR) Then Exit Sub
        Dim flgNoParam As Boolean
        Dim rs As System.Data.OleDb.OleDbDataReader
        Dim cmd As OleDbCommand
        Try
            dbPTR.Open()
            cmd = New OleDbCommand("SELECT * FROM " & myTable & " WHERE Setup=" & Setup)
            cmd.Connection = dbPTR
            cmd.ExecuteScalar()
            rs = cmd.ExecuteReader
            ' If no row exists for this Setup, one is inserted holding only Setup and is read
            ' back, so the other columns take the table defaults.
            If Not rs.Read Then
                rs.Close()
                Dim cmd2 As New OleDbCommand("INSERT INTO " & myTable & " (Setup) VALUES (" & Setup & ")", dbPTR)
                cmd2.ExecuteNonQuery()
                cmd.ExecuteNonQuery()
                rs = cmd.ExecuteReader
                rs.Read()
            End If
            If Not IsNothing(rs) Then
                ResetField = rs.Item("ResetField")
                PulseWidth = rs.Item("PulseWidth")
                Cycles = rs.Item("Cycles")
                PulseAmp = rs.Item("PulseAmplitude")
                ResetPulseAmp = rs.Item("ResetPulseAmp")
                AsymPulses = rs.Item("Asym")
                InitialResetOption = rs.Item("InitResetOption")
                ' Database nulls map to empty nullable values for VBias and TMR.
                NullableFromDB(rs.Item("VBias"), VBias)
                NullableFromDB(rs.Item("TMR"), TMR)
            End If
            'read all the stress parameters
            PreCon.RestoreParameters(TestID, Setup)
            ' record this setting in DB if needed
            If flgNoParam Then StoreParameters()
            RaiseRestoreParams()
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ErrModId)
        Finally
            ' The connection is closed on every path, including errors.
            If dbPTR.State = ConnectionState.Open Then dbPTR.Close()
        End Try
    End Sub
    Public Overrides Sub RunTest()
        Dim swTC As New CStopwatchMM
        Dim chan As Short
        Dim otherChan As Short
        Dim SuccessRate As Single
        Dim ResS As New Quasi97.ResultNet
        Dim SaveMeasureQSTADC As Boolean
        Dim Biases(1) As Single
        Dim OldField As Single
        Dim OldSenseMode, doStress As Boolean
        Dim adcSaved, biasSaved, fieldSaved, senseSaved As Boolean
        Try
            If qst.OptionsParameters.AutoClearResults Then
                ClearResults()
            End If
            ' The stress stages run in order 1, 3, 2: stage 1 before the parameters are copied
            ' into the result, stage 3 after, and stage 2 after logging.
            qst.Normalization.GetAdaptParam(TestID, Setup) 'this will not have a result values unless called from Automation
            swTC.Reset()
            colResults.Insert(0, ResS)
            AbortTest = qst.QuasiParameters.AbortTest
            ' The caller's ADC choice is kept here and put back at the end, because the high-speed
            ' ADC is forced for this test.
            SaveMeasureQSTADC = qst.Barx2G3Parameters.UseQSTADC   'With new pulsers can measure resistance at end of wdw
            adcSaved = True
            qst.Barx2G3Parameters.UseQSTADC = True  'Use High speed ADC
            qst.QSTHardware.SkipAutoLoGainCal = False
            doStress = PreCon.HasEnabledStressItems
            If doStress Then PreCon.RunStress(1)
            ResS.AddParameters(colParameters)
            If doStress Then PreCon.RunStress(3)

            'Select which Rd- Rd+ pulsers are used for subtraction
            Select Case qst.QSTHardware.MRChannel
                ' Any other MRChannel value leaves both chan and otherChan at 0.
                Case 0
                    chan = 0 'rd+
                    otherChan = 1 'rd-
                Case 1
                    chan = 1  'rd+
                    otherChan = 0 'rd-
            End Select

            ' The read biases are saved so they can be restored once VBias has been applied below.
            Biases(chan) = qst.QSTHardware.GetReadBias(chan)
            If IsMultiPulsers Then
                Biases(otherChan) = qst.QSTHardware.GetReadBias(otherChan)
            End If
            biasSaved = True
            If Not QPSSplit Is Nothing Then
                ' The field is saved so it can be restored after an SAF reset changes it.
                OldField = QPSSplit.GetField
            Else
                OldField = qst.QSTHardware.GetField
            End If
            fieldSaved = True
            Select Case InitialResetOption
                Case 0  ' None
                    ' Do nothing

                Case 1  ' SAF Strap Method                    
                    ' The SAF reset drives ResetField (default -300 Oe) and then returns to zero
                    ' field before pulsing.
                    If Not QPSSplit Is Nothing Then
                        QPSSplit.SetField(ResetField)
                    Else
                        qst.QSTHardware.SetField(0, ResetField)
                    End If
                    If Not QPSSplit Is Nothing Then
                        QPSSplit.SetField(0)
                    Else
                        qst.QSTHardware.SetField(0, 0)
                    End If

                Case 2  'I Strap Method
                    DoPulse(chan, ResetPulseAmp)
            End Select

            ' Current sense mode is needed during the test and is switched back off only if it was
            ' off before.
            OldSenseMode = Pulsers(chan).CurrentSenseMode
            senseSaved = True
            If OldSenseMode = False Then
                GCurrentSenseMode(True)
            End If

            'ADDED 5/30/2013.  IF LOAD IS SET, USE VBIAS TO DETERMINE IPOS AND INEG
            qst.QSTHardware.SetBias(chan, VBias.Value)
            If IsMultiPulsers Then
                qst.QSTHardware.SetBias(otherChan, VBias.Value)
            End If

            SuccessRate = DoRunTestEndurance(chan, ResS)
            'UPDATE FINAL RESISTANCE IN RESULTS
            Dim FinalRes As Single = MeasureQSTRes(10, chan, Application.Channels.RD)

            'Average result is same for both rd+ and rd- channels.
            'It should be the same for both pulsers so setup number should be same too.
            ResS.AddResult(myNV.InitRes, FinalRes, 1)
            ResS.CalcStats("Result")
            'results for probability distribution.  Account for both Rd- and Rd+ calculations
            qst.Normalization.AddResultforRecordNET(SharedTestId, Setup, , ResS)
            qst.GradingParameters.GradeTestNet(Me)
            ResS.AddInfo(Me, CSng(swTC.ElapsedTime / 1000), qst.QuasiParameters.CurInfo)
            RaiseNewInfoAvailable()
            RaiseNewResultsAvailable(New Integer() {0})

            'Dont log results if test was aborted or if its not a Production Test
            If Not AbortTest And Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me)
            End If
            If doStress Then PreCon.RunStress(2)
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ErrModId)
        Finally
            Try
                If senseSaved AndAlso OldSenseMode = False Then
                    GCurrentSenseMode(False)
                End If

                If biasSaved Then
                    qst.QSTHardware.SetBias(chan, Biases(chan))
                    If IsMultiPulsers Then
                        qst.QSTHardware.SetBias(otherChan, Biases(otherChan))
                    End If
                End If

                If fieldSaved Then
                    If Not QPSSplit Is Nothing Then
                        QPSSplit.SetField(OldField)
                    Else
                        qst.QSTHardware.SetField(0, OldField)
                    End If
                End If
                If adcSaved Then qst.Barx2G3Parameters.UseQSTADC = SaveMeasureQSTADC  'Use ADC specified in Options Tab of QuasiDB program
            Catch ex As Exception
                ExceptionHandler("RunTest", ex, ErrModId)
            End Try
        End Try
    End Sub

    Public Sub DoPulse(ByRef chan As Short, ByRef pulselevel As Single)
        Dim CurStatus As Short
        Dim SWPulse As New CStopwatchMM
        Dim timebtwPulse As New CStopwatchMM
        Try
            CurStatus = Pulsers(chan).TestMode

            ' The running sequence is aborted before reconfiguring, since the pulser is
            ' reprogrammed for one two-phase pulse.
            Pulsers(chan).AbortSequence()
            Pulsers(chan).PhaseWidth = PulseWidth
            Pulsers(chan).TestMode = 3  'Single Pulse with 2 phases
            Pulsers(chan).Repeatitions = 1 'Single pulse
            Pulsers(chan).SetPhasePattern(0, pulselevel, 0, 0)
            Pulsers(chan).ContinuousMode = 0
            Pulsers(chan).StartSequence()

            SWPulse.Wait(CSng(PulseWidth / 1000))  'Wait at least the duration of the pulse
            ' Messages are pumped only when one pulse exceeds 100 ms, i.e. PulseWidth above 100000
            ' us.
            While Pulsers(chan).CheckRunStatus() And AbortTest = False
                'JUST WAIT UNTIL SEQUENCE COMPLETES
                'DISABLE MESSAGE QUEUE CHECKING EXCEPT FOR SLOW RESPONSIVE PLSES
                If (((PulseWidth) * 1 / 1000) > 100) Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            End While
            ' Waits of four pulse widths and then one pulse width surround the switch back to
            ' TestMode 1.
            SWPulse.Wait(CSng((PulseWidth * 4) / 1000))
            Pulsers(chan).TestMode = 1
            SWPulse.Wait(CSng(PulseWidth / 1000))
        Catch ex As Exception
            ExceptionHandler("DoPulse", ex, ErrModId)
        End Try

    End Sub

    Private Function DoRunTestEndurance(ByVal CurChan As Short, ByVal rs As ResultNet) As Single
        Dim swEndurance As New CStopwatchMM
        Dim endres As Single
        Dim sThr As Single, phaseVBias As Single
        Dim errcode As Short, npos As Integer, nneg As Integer
        Dim Ir1 As Single, maxthrsh As Single, minthrsh As Single
        Dim avethr As Single
        Try
            ' The measured resistance is taken as the current state, and the other state is
            ' estimated as R*(TMR+1), e.g. 1000 Ohm with TMR 1 gives 2000 Ohm. A null TMR throws
            ' at .Value and ends up in the Catch, which returns 0.
            endres = MeasureQSTRes(255, CurChan, Application.Channels.RD)
            'BASED ON THE FINAL RESISTANCE, DETERMINE THE RESISTANCE OF THE OPPOSITE STATE AS WELL.  THIS WILL
            'BE USED TO DETERMINE THE RAW THRESHOLD FOR THE UPCOMING PULSES.
            Ir1 = endres * (TMR.Value + 1)

            'MODIFIED 11/1/2016 TO HANLDE ASYMMETRIC LOADS
            If OverridThresholduA = 0 Then
                'here we assume that vbias is always less than the amplitude of the pulses.
                'Assume worst case (highest current) will be bigger current.
                maxthrsh = 1000 * (VBias / (Pulsers(CurChan).ROut() + Ir1))
                ' VBias in mV over ohms gives mA, so the factor 1000 gives uA. For example, VBias
                ' 100, ROut 50, endres 1000 and TMR 1 give Ir1 2000, maxthrsh about 48.8, minthrsh
                ' about 95.2 and avethr about 72.0.
                minthrsh = 1000 * (VBias / (Pulsers(CurChan).ROut() + endres))
            Else
                maxthrsh = OverridThresholduA
                minthrsh = OverridThresholduA
            End If
            'END OF MODIFICATION 11/1/2016


            avethr = (maxthrsh + minthrsh) / 2

            ' The comparator threshold is the midpoint of the currents expected for the two
            ' states, so either state falls on one side of it. With the override set, both ends
            ' equal the override.
            errcode = SetPulser4phaseParameters(CurChan, avethr)

            ' swEndurance is reset right after this wait, so the timeout below counts from the end
            ' of the wait.
            swEndurance.Wait(CSng(4 * PulseWidth / 1000))    'purposefully wiat longer in case there is any padding to the first pulse.
            swEndurance.Reset()
            ' The timeout is 4*Cycles*(PulseWidth+2) us expressed in ms. The defaults of 100
            ' cycles and 1 us give 1.2 ms. The loop also ends when the pulser stops or the test is
            ' aborted.
            While Pulsers(CurChan).CheckRunStatus() And (AbortTest = False) And (swEndurance.ElapsedTimems() < (CInt(4 * Cycles) * (PulseWidth + 2) / 1000))
                'DISABLE MESSAGE QUEUE CHECKING EXCEPT FOR SLOW RESPONSIVE PLSES
                If (((CInt(Cycles) * 4 * (PulseWidth + 2)) / 1000) > 100) Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            End While

            ' The counters and the pattern are read before AbortSequence. TestMode 1 afterwards is
            ' the same mode DoPulse leaves the pulser in.
            Pulsers(CurChan).LoadTransitionCounters6ph(npos, nneg)
            Pulsers(CurChan).GetPhasePattern(0, phaseVBias, 0, sThr)
            Pulsers(CurChan).AbortSequence()
            Pulsers(CurChan).TestMode = 1
            rs.AddResult(myNV.PosTransitions, npos, 1, True)
            ' Only positive transitions count as successes. 73 of 100 cycles gives 73. With Cycles
            ' 0 the floating-point division yields NaN or infinity instead of throwing.
            rs.AddResult(myNV.PrimaryErr, 100.0F * npos / Cycles, 1, True)
            rs.AddResult(myNV.Thr, avethr, 1, True)

            ' Returns a fraction from 0 to 1, while the logged result is in percent.
            DoRunTestEndurance = npos / Cycles
        Catch ex As Exception
            ExceptionHandler("DoRunTestEndurance", ex, ErrModId)
            ' Any failure returns 0, the same value as a run with no switching.
            DoRunTestEndurance = 0
        End Try
    End Function
    Private Function SetPulser4phaseParameters _
      (ByRef chan As Short, ByRef threshuA As Single) As Short
        'WE WANT TO KEEP THE SETTINGS INTACT SO USER CAN COPY TO CLIPBOARD, AND ALSO DON'T WANT TO 
        'GENERATE A BUNCH OF LOG WHEN SWITCHING.
        Dim CurClick As Short, NewClick As Short
        Dim resetamp As Single
        Dim sw As New CStopwatchMM
        'USE THIS TO STORE THE CURRENT WRITING POLARITY BEFORE HALTING PULSER
        'MUST SET THIS PARAMETER BEFORE HALTIN PULSER OR MESSAGES EXCEPTIONS OCCURE DUE TO SENDING 
        'COMMAND DURNING PULSER REALIGN MODE.
        'GET THE CURRENTLY SET THRESHOLD FROM THE PULSER.  IF USER CLICKED ON READ CHANNEL THEN WE WANT THIS
        'VALUE IN sThr.  IF USER CLICKED ON THRESHOLD TAB THEN CALL FUNCTION TO CALCULATE THE THRESHOLD.
        ' ALSO VERIFY IF WE ARE IN LOW OR HI SENSE AND SET PARAMETERS ACCORDGLY

        'GET THE CURRENT COMPARATOR ERR
        Try
            Pulsers(chan).ComparatorThreshold(1) = threshuA
            CurClick = Pulsers(chan).Comparator

            Pulsers(chan).AbortSequence()
            Pulsers(chan).ContinuousMode = 0

            'LOAD PHASE AND VOLTAGE PATTERN
            'PULSER ALREADY HAS MAX WIDTH SO IF USER CHANGES SO WIDTH CAN'T BE BIGGER IT DOESN'T MATTER
            'USER IS ALLOWE TO CHANGE WIDTH, PATTERN, CYCLES WHILE PULSER IS OPERATION MODE
            'USER MUST CLICK ON RD+ OR RD- CHANNEL IF  HE CHANGES WRITE PARAMETERS TO SET PULSER SO
            'm_TestId STORES WHETHER RD+ OR RD-
            Pulsers(chan).PhaseWidth = PulseWidth
            Pulsers(chan).Repeatitions = Cycles
            If AsymPulses Then
                resetamp = ResetPulseAmp
            Else
                ' Symmetric mode writes and resets with equal and opposite amplitude, e.g.
                ' PulseAmp 100 gives -100.
                resetamp = -PulseAmp
            End If
            ' The pattern is 0, write amplitude, VBias, reset amplitude. VBias.Value throws if
            ' VBias is null.
            Pulsers(chan).SetPhasePattern(0, PulseAmp, VBias.Value, resetamp)
            'ALWAYS CONFIGURE AUTOMATIC CONTINUATION IN CASE THERE IS AN ERROR FROM THE PULSE WDW
            Pulsers(chan).TestMode = 9 'Continuous Pulse (8Single, 9 for 4+4pulse)
            ' The comparator selection read before the abort is handed back when restarting.
            Pulsers(chan).StartSequenceNew(CurClick)
            ' Returns the comparator selection, or -1 if configuration failed.
            SetPulser4phaseParameters = CurClick
        Catch ex As Exception
            ExceptionHandler("SetPulserParam", ex, ErrModId)
            SetPulser4phaseParameters = -1
        End Try
    End Function
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        MyBase.GenericSetDBase(dbPTR, NewDBase)
        PreCon.OwnerTestID = TestID
        PreCon.OwnerSetupNumber = Setup
        PreCon.SetDBase(NewDBase)
    End Sub
    Public Overrides Sub StoreParameters()
        If IsNothing(dbPTR) Then Exit Sub
        Dim Osetup As New DataTable
        Dim rsSetup As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM " & myTable & " WHERE Setup=" & Setup, dbPTR)
        Dim addSetup As OleDbCommandBuilder = New OleDbCommandBuilder(rsSetup)
        ' Brackets quote the table and column names in the SQL the builder generates.
        addSetup.QuotePrefix = "["
        addSetup.QuoteSuffix = "]"
        Try
            dbPTR.Open()
            rsSetup.UpdateCommand = addSetup.GetUpdateCommand
            ' With no stored row, a blank one is added. Update then inserts it through the command
            ' builder, and an existing row is updated.
            If rsSetup.Fill(Osetup) = 0 Then Osetup.Rows.Add()
            Osetup.Rows(0).Item("Setup") = Setup
            Osetup.Rows(0).Item("ResetField") = ResetField
            Osetup.Rows(0).Item("PulseWidth") = PulseWidth
            Osetup.Rows(0).Item("PulseAmplitude") = PulseAmp
            Osetup.Rows(0).Item("ResetPulseAmp") = ResetPulseAmp
            Osetup.Rows(0).Item("Cycles") = Cycles
            Osetup.Rows(0).Item("Asym") = AsymPulses
            Osetup.Rows(0).Item("InitResetOption") = InitialResetOption
            Osetup.Rows(0).Item("VBias") = NullableToDB(VBias)
            Osetup.Rows(0).Item("TMR") = NullableToDB(TMR)
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ErrModId)
        End Try
        Try
            rsSetup.Update(Osetup)
            PreCon.StoreParametersNew(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler("StoreParameters2", ex, ErrModId)
        Finally
            ' The connection opened for the fill is closed even if the update fails.
            dbPTR.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Shared so that normalization records use the same ID as the TestID property.
    ''' </summary>
    Public Shared SharedTestId As String = "Switch Prob"
    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestId
        End Get
    End Property

    Private _Cycles As Integer
    Public Overrides Property Cycles As Integer
        Get
            Return _Cycles
        End Get
        Set(ByVal nuVal As Integer)
            _Cycles = nuVal
        End Set
    End Property

    Private _PulseWidth As Single
    Public Property PulseWidth As Single
        Get
            Return _PulseWidth
        End Get
        Set(ByVal nuVal As Single)
            _PulseWidth = nuVal
        End Set
    End Property
    Private _PulseAmp As Single
    Public Property PulseAmp As Single
        Get
            Return _PulseAmp
        End Get
        Set(ByVal nuVal As Single)
            _PulseAmp = nuVal
        End Set
    End Property

    Private _ResetPulseAmp As Single
    Public Property ResetPulseAmp As Single
        Get
            Return _ResetPulseAmp
        End Get
        Set(ByVal nuVal As Single)
            _ResetPulseAmp = nuVal
        End Set
    End Property

    Private _AsymPulses As Boolean
    Public Property AsymPulses As Boolean
        Get
            Return _AsymPulses
        End Get
        Set(ByVal nuVal As Boolean)
            _AsymPulses = nuVal
        End Set
    End Property

    Private _TMR As Nullable(Of Single)
    Public Property TMR As Nullable(Of Single)
        Get
            Return _TMR
        End Get
        Set(nuVal As Nullable(Of Single))
            _TMR = nuVal
        End Set
    End Property

    Private _ResetField As Single
    Public Property ResetField As Single
        Get
            Return _ResetField
        End Get
        Set(ByVal nuVal As Single)
            _ResetField = nuVal
        End Set
    End Property

    Private _InitialResetOption As Byte
    Public Property InitialResetOption As Byte
        Get
            Return _InitialResetOption
        End Get
        Set(ByVal nuVal As Byte)
            _InitialResetOption = nuVal
        End Set
    End Property

    Private _VBias As Nullable(Of Single)
    Public Property VBias() As Nullable(Of Single)
        Get
            Return _VBias
        End Get
        Set(ByVal nuVal As Nullable(Of Single))
            _VBias = nuVal
        End Set
    End Property

    Private _OverridThresholduA As Single
    Public Property OverridThresholduA As Single
        Get
            Return _OverridThresholduA
        End Get
        Set(ByVal nuVal As Single)
            _OverridThresholduA = nuVal
        End Set
    End Property

    Public Sub New()
        Cycles = 100
        PulseWidth = 1
        PulseAmp = 100
        ResetPulseAmp = -100
        AsymPulses = False
        TMR = 1
        ResetField = -300
        InitialResetOption = 0
        ' With VBias 0 and no override, the computed threshold is 0 uA.
        VBias = 0
        OverridThresholduA = 0
        Try
            colParameters.Add(New clsTestParam("Cycles", NameOf(Cycles), Me, Cycles.GetType))
            colParameters.Add(New clsTestParam("Pulse Width (us)", NameOf(PulseWidth), Me, PulseWidth.GetType))
            colParameters.Add(New clsTestParam("Pulse Amp (mV)", NameOf(PulseAmp), Me, PulseAmp.GetType))
            colParameters.Add(New clsTestParam("Reset Pulse Amp (mV)", NameOf(ResetPulseAmp), Me, ResetPulseAmp.GetType))
            colParameters.Add(New clsTestParam("Asymmetric", NameOf(AsymPulses), Me, AsymPulses.GetType, False, False))
            ' TMR and VBias accept null, and both must have values before RunTest can use them.
            colParameters.Add(New clsTestParam("TMR", NameOf(TMR), Me, GetType(Nullable(Of Single))) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("Reset Field (Oe)", NameOf(ResetField), Me, ResetField.GetType))
            colParameters.Add(New clsTestParam("Initial Reset Option", NameOf(InitialResetOption), Me, InitialResetOption.GetType, False, False))
            colParameters.Add(New clsTestParam("V Bias (mV)", NameOf(VBias), Me, GetType(Nullable(Of Single)), False, False) With {.AllowNull = True})
            colParameters.Add(New clsTestParam("Override Threshold (uA)", NameOf(OverridThresholduA), Me, OverridThresholduA.GetType))

            RegisterResults(myNV)

        Catch ex As Exception
            ExceptionHandler("New", ex, ErrModId)
        End Try
    End Sub
End Class
