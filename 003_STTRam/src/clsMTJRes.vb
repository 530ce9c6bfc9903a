' Runs a magnetic-tunnel-junction resistance test: it holds the test parameters, stores and
' restores them in the STT_MTJRes table, and drives the hardware to fill a table of resistance
' samples. RunTest saves the hardware state, applies field and gain, and builds the result
' columns. It then calls MeasureReadResistance when Channel is 0, or MeasureAuxELGResistance
' otherwise, and both write rows into those columns by index. Afterwards it adds offsets,
' statistics, grading and logging, and restores the saved state in its Finally block. SetDBase
' must run before RestoreParameters, StoreParameters or RemoveRecord do any database work, since
' each of them needs DBptr.
Option Explicit On
Imports System.Math
Imports STTRam.modMain
Imports Quasi97

Public Class clsMTJRes
    Inherits clsQSTTestNET
    ''' <summary>
    ''' Used by the generic check and remove helpers; the SQL in RestoreParameters and
    ''' StoreParameters names the same table literally, so renaming the table means changing both.
    ''' </summary>
    Const MainTableName As String = "STT_MTJRes"
    Const ERRModID As String = "MTJRes: "

    ''' <summary>
    ''' Returned by TestID, so it is the TestID key of every stored parameter row, chart option and
    ''' stress record for this test.
    ''' </summary>
    Public Shared SharedTestID As String = "MTJ Resistance"

    ''' <summary>
    ''' Stays Nothing until SetDBase runs; RestoreParameters and StoreParameters then do nothing,
    ''' and RunTest skips grading and logging.
    ''' </summary>
    Dim DBptr As Data.OleDb.OleDbConnection

    ''' <summary>
    ''' Indexed by BiasUnitLookup: element 0 when VBiasMode is True, element 1 otherwise.
    ''' </summary>
    Dim biasUnits() As String = {"mV", "uA"}

    Public Stress As clsStress

    ''' <summary>
    ''' Nullable so the bias can be left unset; MeasureReadResistance then skips SetBias and keeps
    ''' the hardware's present bias, because a comparison with a Nothing value is not True in an If.
    ''' </summary>
    Private mvarBias As Nullable(Of Single) = 40 '''QST parameter V bias

    Private mvarMeasureGain As Int16 = 0      ''' Multiplier used to determine gain for the preamp
    Private mvarAverages As Int16 = 10        ''' QST parameter Averages
    Private mvarCycles As Int16 = 1          ''' QST parameter Cycles
    Private mvarCycleDelay As Single = 0.0 '''QST parameter Cycle delay in ms
    Private mvarField As Single = 0.0 '''Specifies field value for Sense Res measurement in Oe

    ''' <summary>
    ''' Busy-waited before the first sample in both measurement paths.
    ''' </summary>
    Public FirstPtDelay As Single = 0
    Public TestChartOptions As ChartOptions

    ''' <summary>
    ''' The strings in nv serve as DataTable column headers in RunTest and as native result names in
    ''' ResDef, so editing one changes both the column and the result name.
    ''' </summary>
    Private myNV As New nv
    Private Class nv
        Public Res As String = "Resistance (Ohm)"
        Public Volt As String = "Voltage (mV)"
        Public Cur As String = "Current (uA)"
        Public Cont As String = "Contact (Ohm)"
        Public [OF] As String = "OverFlow"
        Public QSTIOffset As String = "QST I Offset"
        Public PulserBiasOFfset As String = "Pulser Bias Offset"
    End Class

    Public Overridable Property Channel() As Int16 = 0
    Public WithEvents ResDef As clsResultsDefinition
    Public Overridable Property VBiasMode As Boolean = True
    ''' <summary>
    ''' The accepted range is plus or minus QPSSplit.MaxField360 when a QPSSplit is present,
    ''' otherwise plus or minus the system MaximumField; the stored value changes only when
    ''' ValidateItem accepts it.
    ''' </summary>
    Property Field As Single
        Get
            Return mvarField
        End Get
        Set(value As Single)
            If QPSSplit IsNot Nothing Then
                If ValidateItem(Of Single)(value, "Field", -CSng(QPSSplit.MaxField360), CSng(QPSSplit.MaxField360)) Then
                    mvarField = value
                End If
            Else
                If ValidateItem(Of Single)(value, "Field", -CSng(qst.SystemParameters.MaximumField), CSng(qst.SystemParameters.MaximumField)) Then
                    mvarField = value
                End If
            End If
        End Set
    End Property

    Property Measurecontact As Boolean

    Property CycleDelay As Single
        Get
            Return mvarCycleDelay
        End Get
        Set(value As Single)
            If ValidateItem(Of Single)(value, "CycleDelay", 0, 100) Then
                mvarCycleDelay = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing is always accepted; a numeric value must pass the -2000 to 2000 check, and if it
    ''' fails the earlier bias stays in place.
    ''' </summary>
    Property Bias As Nullable(Of Single)
        Get
            Return mvarBias
        End Get
        Set(ByVal newValue As Nullable(Of Single))
            If newValue Is Nothing Then
                mvarBias = newValue
            Else
                Dim InRange As Boolean
                If Not VBiasMode Then
                    InRange = ValidateItem(Of Single)(newValue.Value, "Bias", -2000, 2000)
                Else
                    InRange = ValidateItem(Of Single)(newValue.Value, "Bias", -2000, 2000)
                End If
                If InRange Then mvarBias = newValue
            End If
        End Set
    End Property


    ''' <summary>
    ''' Values outside 10 to 255 are refused by ValidateItem, so RestoreParameters cannot load a
    ''' smaller stored count through this setter.
    ''' </summary>
    Property Averages() As Int16
        ''' QST parameter Averages
        Get
            Return mvarAverages
        End Get
        Set(ByVal newValue As Int16)
            If ValidateItem(Of Integer)(newValue, "Averages", 10, 255) Then mvarAverages = newValue
        End Set
    End Property

    ''' <summary>
    ''' Narrowed to Int16 for storage; the 1 to 10000 range keeps CShort from overflowing.
    ''' </summary>
    Overrides Property Cycles As Integer
        ''' QST parameter Cycles
        Get
            Return mvarCycles
        End Get
        Set(ByVal newValue As Integer)
            If ValidateItem(Of Integer)(newValue, "Cycles", 1, 10000) Then mvarCycles = CShort(newValue)
        End Set
    End Property

    ''' <summary>
    ''' Read by RunTest: 0 leaves ResistanceGainSelect as it is, 1 selects 4, and n greater than 1
    ''' selects n minus 2, so 2 gives 0 and 6 gives 4.
    ''' </summary>
    Property MeasureGain() As Int16
        ''' Multiplier used to determine gain for Sense Res
        Get
            Return mvarMeasureGain
        End Get
        Set(ByVal newValue As Int16)
            If ValidateItem(Of Integer)(newValue, "MeasureGain", 0, 6) Then mvarMeasureGain = newValue
        End Set
    End Property

    ''' <summary>
    ''' The chart options and stress objects exist only when a test form is needed. RunTest,
    ''' RestoreParameters and StoreParameters use Stress and TestChartOptions without checking them,
    ''' while RemoveRecord and SetDBase check them.
    ''' </summary>
    Sub New()
        Try
            If Not TestFormNotNeeded Then
                Stress = New clsStress
                TestChartOptions = New ChartOptions
                TestChartOptions.GoodXIncrement = 1
                TestChartOptions.GoodYIncrement = 10
            End If

            ' The list order sets the display order. The Bias entry is built apart so AllowNull
            ' can be set before it is added and before DefaultParamSet registers the nullable
            ' parameters.
            colParameters.Clear()
            colParameters.Add(New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True, True))
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, True, True))
            colParameters.Add(New clsTestParam("Cycle Delay (ms)", "CycleDelay", Me, CycleDelay.GetType, True, True))
            Dim alp As New clsTestParam("V Bias (mV)", "Bias", Me, GetType(Nullable(Of Single)), True, True)
            alp.AllowNull = True
            colParameters.Add(alp)
            colParameters.Add(New clsTestParam("Field (Oe)", "Field", Me, Field.GetType, True, True))
            colParameters.Add(New clsTestParam("Measure Gain", "MeasureGain", Me, MeasureGain.GetType))
            ' The converter shows the bias unit ("mV" or "uA") in place of the Boolean value.
            colParameters.Add(New clsTestParam("Bias Mode", "VBiasMode", Me, VBiasMode.GetType, , , , New clsTestParam.iValConverter(AddressOf BiasUnitLookup)))
            colParameters.Add(New clsTestParam("Channel", "Channel", Me, Channel.GetType, , , , New clsTestParam.iValConverter(AddressOf ChannelStr)))

            ResDef = New clsResultsDefinition
            If modMain.DefaultParamSet IsNot Nothing Then modMain.DefaultParamSet.RegisterNullableParams(colParameters)

            ResDef.RegisterAllNativeResults(myNV)

        Catch ex As Exception
            ExceptionHandler("New", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Converts the boxed channel number to an index into ChannelNames, so it relies on Channel
    ''' being a valid index there.
    ''' </summary>
    Function ChannelStr(ByVal chan As Object) As String
        Return ChannelNames(CInt(chan))
    End Function
    Friend Function BiasUnitLookup(ByVal vbmode As Object) As String
        If CBool(vbmode) Then
            Return biasUnits(0)
        Else
            Return biasUnits(1)
        End If
    End Function

    ''' <summary>
    ''' Takes the auxiliary-channel path: it prepares the channel with AuxItems, sets a bias, and
    ''' then for each cycle records resistance from a low-gain read, with an optional contact
    ''' reading. AuxItems carries the saved channel settings that RestoreChannelParams puts back
    ''' after the Try block.
    ''' </summary>
    Private Sub MeasureAuxELGResistance(ByRef rslt As ResultNet, ByRef CurChan As Int16)
        Dim Chan As Int16
        Dim Rr As Int16
        Dim MaxChan As Int32
        Dim VBias As Single
        Dim InvCond As Single
        Dim Resistance As Single
        Dim auxi As New CStopWatchMM
        Dim AuxItems As New modMain.AuxSaveStruct
        AuxItems.Initialize()

        Try
            Call PrepareChannel(CurChan, CType(CByte(Channel), Application.Channels), AuxItems)
            ' IIf evaluates both arguments; in current mode the bias is scaled by 0.001, so a Bias
            ' of 40 is passed as 0.04. SetAuxBias returns the VBias used as the divisor below.
            VBias = SetAuxBias(CSng(IIf(VBiasMode, Bias, Bias * 0.001)), VBiasMode, CurChan, AuxItems, mvarMeasureGain)

            ' Holds only the value-4 bit of the hardware feature vector; a nonzero Rr selects the
            ' plain divide by VBias rather than the corrected divisor.
            Rr = CShort(qst.Barx2G3Parameters.FeatureVector And 4)
            If FirstPtDelay > 0 Then
                auxi.Reset()
                ' This busy-wait blocks the thread until FirstPtDelay has elapsed.
                Do
                Loop While auxi.ElapsedTime < FirstPtDelay
            End If
            auxi.Reset()
            ' Cycles samples, numbered 1 to Cycles in column 0, with no warm-up read on this path.
            For MaxChan = 1 To Cycles
                Resistance = 1000 * qst.QSTHardware.HReadLoGain(CurChan, Averages, 0)
                Dim DR As DataRow = rslt.Data.NewRow
                If Rr <> 0 Then
                    Resistance = Resistance / VBias
                Else
                    ' The divisor is VBias less the reading over 500000; for example, a reading of
                    ' 1000 and a VBias of 1 divide by 0.998 rather than 1.
                    Resistance = Resistance / (VBias - Resistance / 500000.0F)
                End If
                If MaxChan > 0 Then
                    DR.Item(0) = MaxChan
                    DR.Item(1) = System.Math.Round(Resistance, 4)
                    ' Round with no digit count rounds to a whole number, so the voltage and
                    ' current columns are integers on this path.
                    DR.Item(2) = Round(Resistance * VBias)
                    DR.Item(3) = Round(1000 * VBias)
                    ' The contact and overflow columns start at 0; only the contact column is
                    ' overwritten below, and overflow stays 0 on this path.
                    DR.Item(4) = 0
                    DR.Item(5) = 0
                End If

                If Measurecontact Then
                    ' The contact reading is taken at a different mux address and is corrected the
                    ' same way as the resistance; column 4 gets the difference between the two.
                    qst.Barx2G3Parameters.MuxAddr = ProperMuxAddr(CType(CByte(Channel), Application.Channels), True)
                    InvCond = 1000 * qst.QSTHardware.HReadLoGain(CurChan, Averages, 0)
                    If Chan = 4 Then InvCond = -InvCond
                    If Rr <> 0 Then
                        InvCond = InvCond / VBias
                    Else
                        InvCond = InvCond / (VBias - InvCond / 500000.0F)
                    End If
                    If MaxChan > 0 Then DR.Item(4) = (Round(InvCond - Resistance, 4))
                    ' The mux goes back to the Base channel address after each contact read, not
                    ' to whatever address was set before the test.
                    qst.Barx2G3Parameters.MuxAddr = ProperMuxAddr(Application.Channels.Base, False)
                End If
                rslt.Data.Rows.Add(DR)
                ' The target grows with the sample number, so the delays form a fixed schedule
                ' from the reset above: sample 3 ends no earlier than three CycleDelay periods
                ' after the first sample started.
                Do While auxi.ElapsedTime < MaxChan * CycleDelay
                Loop
            Next
        Catch ex As Exception
            ExceptionHandler("MeasureAuxELGResistance", ex, ERRModID)
        End Try
        RestoreChannelParams(AuxItems)
    End Sub
    ''' <summary>
    ''' Takes the pulser path. It saves the mux, the read biases and the sense mode, then switches
    ''' mode and bias as needed. It runs one unrecorded read followed by Cycles recorded samples,
    ''' and the Finally block restores everything it changed, even on abort or error.
    ''' </summary>
    Private Sub MeasureReadResistance(ByRef rslt As ResultNet, ByRef CurChan As Int16)
        Dim VBias As Single
        Dim counts As Integer
        Dim I_val As Single
        Dim V_val As Single
        Dim isSense As Boolean
        Dim BiasChanged As Boolean
        Dim Offender As Int16
        Dim GVBptXlines As Single
        Dim MuxRestoreBuf As Int16
        Dim wbiasRestoreBuf(1) As Single
        Dim gsbptr As Int16
        Dim VLimFlag As Single
        Dim VDelta As Single

        Dim Common As New CStopWatchMM
        MuxRestoreBuf = qst.Barx2G3Parameters.MuxAddr
        ' gsbptr names the other pulser; for any CurChan other than 0 or 1 it stays 0.
        Select Case CurChan
            Case 0 : gsbptr = 1
            Case 1 : gsbptr = 0
        End Select
        ' The array holds two entries, indexed by pulser number, so CurChan and gsbptr must be 0
        ' or 1.
        wbiasRestoreBuf(CurChan) = qst.QSTHardware.GetReadBias(CurChan)
        If IsMultiPulsers Then
            wbiasRestoreBuf(gsbptr) = qst.QSTHardware.GetReadBias(gsbptr)
        End If
        isSense = Pulsers(CurChan).CurrentSenseMode

        Dim Crrnt_additional_gain As Single
        Dim Crrnt_additional_offset As Single

        Crrnt_additional_gain = qst.QSTHardware.DCGainAdditional(CurChan)
        Crrnt_additional_offset = qst.QSTHardware.LowGainOffsetAdditional(CurChan)

        Try

            ' BiasChanged is also set when only the mode is switched, so the Finally block
            ' rewrites the saved bias in that case too.
            If isSense <> VBiasMode Then
                GVBiasMode(VBiasMode)
                BiasChanged = True
            End If
            qst.QSTHardware.SkipAutoLoGainCal = False
            ' In current mode the stored value is divided by 1000, so 40 is set as 0.04; in
            ' voltage mode it is set unchanged.
            If mvarBias <> 0 Then
                If VBiasMode = True Then
                    qst.QSTHardware.SetBias(CurChan, mvarBias.Value)
                    If IsMultiPulsers Then qst.QSTHardware.SetBias(gsbptr, mvarBias.Value)
                    BiasChanged = True
                Else
                    qst.QSTHardware.SetBias(CurChan, mvarBias.Value / 1000)
                    If IsMultiPulsers Then qst.QSTHardware.SetBias(gsbptr, mvarBias.Value / 1000)
                    BiasChanged = True
                End If
            End If
            ' The bias read back after setting; in current mode it is the divisor for resistance
            ' and the value reported in column 3.
            GVBptXlines = qst.QSTHardware.GetReadBias(CurChan)

            GTimer.Wait(FirstPtDelay)
            ' The current limit is the gain's maximum voltage over the reference resistance; a
            ' current above 95% of it marks the sample as overflow.
            VLimFlag = CSng(Abs(MaxVoltage(mvarMeasureGain) / Pulsers(CurChan).RRef))
            Common.Reset()      ' this general timer is for entire MultiCycle delay

            ' The loop runs Cycles plus one times: pass 0 only primes the reader and turns off
            ' auto low-gain calibration, and passes 1 to Cycles add rows.
            For counts = 0 To Cycles
                ' Exit Sub inside the Try still runs the Finally block, so an abort restores the
                ' mode, mux and bias.
                If AbortTest Then Exit Sub
                Dim dr As DataRow = rslt.Data.NewRow
                dr(0) = counts
                If counts > 0 Then
                    If VBiasMode Then
                        ' measure VBias
                        VDelta = 0
                        VBias = MeasureVBias(CurChan, mvarAverages, VDelta)

                        If CInt(DefaultParamSet.GetCurrentValue(myParams.FourptMode)) = 2 Then
                            VDelta = 0  ' 2-ptmode
                        End If

                        qst.Barx2G3Parameters.MuxAddr = 231
                        ' measure IBias
                        I_val = MeasureQSTIBias(Averages, VBias, CurChan)

                        ' The resistance is |VBias / I| less VDelta in every branch; the branches
                        ' only set the overflow flag: 1 near the current limit, -1 for zero
                        ' current or a bias under 1% of the maximum voltage, 0 otherwise. For
                        ' example, VBias 40 and I 0.4 give 100 before VDelta is subtracted.
                        If Abs(I_val) > 0.95 * VLimFlag Then
                            dr.Item(1) = Round(Abs(VBias / I_val - VDelta), 4)
                            Offender = 1
                        ElseIf I_val = 0 Or VBias < 0.01 * MaxVoltage(mvarMeasureGain) Then
                            dr.Item(1) = Round(Abs(VBias / I_val - VDelta), 4)
                            Offender = -1
                        Else
                            dr.Item(1) = Round(Abs(VBias / I_val - VDelta), 4)
                            Offender = 0
                        End If
                        dr.Item(2) = Round(VBias - I_val * VDelta, 4)
                        dr.Item(3) = Round(1000 * I_val, 4)
                        dr.Item(5) = Offender
                        If Measurecontact And Abs(I_val) > 0 Then
                            qst.Barx2G3Parameters.MuxAddr = 84
                            V_val = 1000 * qst.QSTHardware.HReadLoGain(CurChan, mvarAverages, 0)

                            ' The contact value is the gap between the read-back bias and the
                            ' measured bias, divided by the current, less VDelta.
                            dr.Item(4) = (GVBptXlines - VBias) / I_val - VDelta

                        Else : dr.Item(4) = 0
                        End If

                    Else
                        qst.Barx2G3Parameters.MuxAddr = 84
                        VBias = 1000 * qst.QSTHardware.HReadLoGain(CurChan, mvarAverages, 0)
                        ' With a zero read-back bias, column 1 is not written and Offender keeps
                        ' its value from the previous sample.
                        If GVBptXlines <> 0 Then
                            ' The overflow test uses both 95% of the clamp voltage, times 1000,
                            ' and the gain's maximum voltage; either one flags the sample.
                            If VBias > 0.95 * qst.SystemParameters.ClampVoltage * 1000 Or VBias > MaxVoltage(mvarMeasureGain) Then
                                dr.Item(1) = Round(Abs(VBias / GVBptXlines), 4)
                                Offender = 1
                            ElseIf VBias < 0.01 * MaxVoltage(mvarMeasureGain) Then
                                dr.Item(1) = Round(Abs(VBias / GVBptXlines), 4)
                                Offender = -1
                            Else
                                dr.Item(1) = Round(Abs(VBias / GVBptXlines), 4)
                                Offender = 0
                            End If
                        End If
                        dr.Item(2) = Round(VBias, 4)
                        dr.Item(3) = Round(1000 * GVBptXlines, 4)
                        dr.Item(5) = Offender
                        If Measurecontact And Abs(VBias) > 0 Then
                            qst.Barx2G3Parameters.MuxAddr = 247
                            ' With a single pulser, the contact voltage is read on the other
                            ' channel, 1 - CurChan; with several pulsers it is read on CurChan.
                            If IsMultiPulsers Then
                                V_val = 1000 * qst.QSTHardware.HReadLoGain(CurChan, mvarAverages, 0)
                            Else
                                V_val = 1000 * qst.QSTHardware.HReadLoGain(CShort(1 - CurChan), mvarAverages, 0)
                            End If
                            dr.Item(4) = (V_val - VBias) / GVBptXlines
                        Else : dr.Item(4) = 0
                        End If
                    End If

                    ' Each row is added only after its point on the cumulative CycleDelay schedule
                    ' has been reached.
                    Do While Common.ElapsedTimems() < counts * CycleDelay
                    Loop
                    rslt.Data.Rows.Add(dr)
                Else
                    If Measurecontact Then
                        qst.Barx2G3Parameters.MuxAddr = 231
                        V_val = qst.QSTHardware.HReadLoGain(CurChan, mvarAverages, 0)
                    Else
                        V_val = qst.QSTHardware.HReadLoGain(CurChan, mvarAverages, 0)
                    End If
                    ' Set after the priming read, so only that first read may auto-calibrate;
                    ' RunTest restores the earlier setting.
                    qst.QSTHardware.SkipAutoLoGainCal = True
                End If
            Next counts

        Catch ex As Exception
            ExceptionHandler("MeasureReadResistance", ex, ERRModID)
        Finally
            ' The sense mode is compared with the pulser's current mode, not with BiasChanged, so
            ' a mode switch is undone even if the bias was never set.
            If isSense <> Pulsers(CurChan).CurrentSenseMode Then

                GVBiasMode(isSense)
            End If
            qst.Barx2G3Parameters.MuxAddr = MuxRestoreBuf
            If BiasChanged = True Then
                qst.QSTHardware.SetBias(CurChan, wbiasRestoreBuf(CurChan))
                If IsMultiPulsers Then
                    qst.QSTHardware.SetBias(gsbptr, wbiasRestoreBuf(gsbptr))
                End If
                BiasChanged = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the shared helper with this test's table name.
    ''' </summary>
    Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Int16)
        Return GenericCheckRecords(NewDBase, MainTableName)
    End Function

    Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>
    ''' True converted to Int16 is -1.
    ''' </summary>
    Overrides ReadOnly Property ContainsGraph() As Int16
        Get
            Return True
        End Get
    End Property

    Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return False
        End Get
    End Property

    Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            Return 369UI
        End Get
    End Property

    ''' <summary>
    ''' Deletes the parameter row, then the chart options and stress records, each only when that
    ''' object exists.
    ''' </summary>
    Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBptr, MainTableName)
        If Me.TestChartOptions IsNot Nothing Then TestChartOptions.RemoveRecord(Me.TestID, Setup)
        If Stress IsNot Nothing Then Stress.DeleteStressFromDB()
    End Sub

    ''' <summary>
    ''' Loads the row for this Setup and TestID. When none exists it inserts a row holding only
    ''' those keys and reads it back, so missing settings take the table's column defaults.
    ''' </summary>
    Overrides Sub RestoreParameters()

        If DBptr Is Nothing Then Exit Sub
        Dim DataReader As Data.OleDb.OleDbDataReader
        Try
            '' Create an OleDbCommand
            Dim tcmd As New Data.OleDb.OleDbCommand("SELECT * FROM STT_MTJRes WHERE Setup=? AND TestID=?", Me.DBptr)
            tcmd.Parameters.AddWithValue("@Setup", CInt(Setup))
            tcmd.Parameters.AddWithValue("@TestID", Me.TestID)
            DBptr.Open()
            DataReader = tcmd.ExecuteReader()

            If Not DataReader.Read Then
                DataReader.Close()
                Dim writecmd As New Data.OleDb.OleDbCommand( _
                "INSERT INTO STT_MTJRes (Setup,TestID) VALUES (?,?)", Me.DBptr)
                writecmd.Parameters.AddWithValue("@Setup", CInt(Setup))
                writecmd.Parameters.AddWithValue("@TestID", Me.TestID)
                writecmd.ExecuteNonQuery()
                DataReader = tcmd.ExecuteReader()
                DataReader.Read()
            End If

            ' MeasureGain and Field are assigned to their fields directly, skipping range checks,
            ' while Averages, Cycles and CycleDelay pass through their setters, which can refuse
            ' stored values and keep the current ones.
            mvarMeasureGain = CShort(DataReader.Item("MeasureGain"))
            NullableFromDB(DataReader.Item("Bias"), mvarBias)
            Averages = CShort(DataReader.Item("Averages"))
            Cycles = CInt(DataReader.Item("Cycles"))
            CycleDelay = CSng(DataReader.Item("CycleDelay"))
            ' BiasMode 0 stands for voltage mode, matching the IIf in StoreParameters.
            VBiasMode = CShort(DataReader.Item("BiasMode")) = 0
            Measurecontact = CBool(DataReader.Item("MeasureContact"))
            mvarField = CSng(DataReader!Field)
            Channel = CShort(DataReader!Channel)
            TestChartOptions.RestoreParameters(Me.TestID, Setup)
            Stress.RestoreParameters(Me.TestID, Setup)
            ResDef.RestoreParameters()
            ResDef.FillColResultNames(colResultNames)
        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            ' Closing here covers every path, including a failed read or a failed insert.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the hardware settings it will change, builds a fresh result table at index 0 of
    ''' colResults, runs stress phases around the measurement, and publishes, grades and logs the
    ''' result. The Finally block restores field, mux, gain select, ADC use and auto-calibration.
    ''' </summary>
    Overrides Sub RunTest()
        Dim isSenseMode As Boolean
        Dim d As CStopWatchMM = New CStopWatchMM
        Dim Chan As Short, lastchn As Short

        Dim CurrentResults As New ResultNet
        If qst Is Nothing Then Exit Sub
        Dim saveAdc As Boolean
        Dim SaveDCHMode As Boolean = qst.QSTHardware.DualChanMode
        Dim SaveField As Single
        Dim saveResistanceGainSelect As Short = qst.Barx2G3Parameters.ResistanceGainSelect

        ''' New stuff
        Dim savedMux As Int16 = qst.Barx2G3Parameters.MuxAddr
        Dim saveAC As Short = qst.QSTHardware.SkipAutoLoGainCal
        Try
            AbortTest = qst.QuasiParameters.AbortTest
            If qst.OptionsParameters.AutoClearResults Then ClearResults(True)
            qst.Normalization.GetAdaptParam(Me.TestID, Setup, "", 0)
            d.Reset()
            ' The column order is a contract with both measure methods, which write by index: 0
            ' sample, 1 resistance, 2 voltage, 3 current, 4 contact, 5 overflow.
            With CurrentResults.Data.Columns
                .Clear()
                .Add("Sample #")
                .Add(myNV.Res)
                .Add(myNV.Volt)
                .Add(myNV.Cur)
                .Add(myNV.Cont)
                .Add(myNV.OF)
            End With
            colResults.Insert(0, CurrentResults)

            If QPSSplit IsNot Nothing Then
                SaveField = QPSSplit.GetField
            Else
                SaveField = qst.QSTHardware.GetField(qst.SystemParameters.FieldChannel)
            End If

            saveAdc = qst.Barx2G3Parameters.UseQSTADC
            ' The QST ADC is forced on for the measurement; the saved value is restored in
            ' Finally.
            qst.Barx2G3Parameters.UseQSTADC = True
            ' Stress phase 1 runs before the parameters are copied into the result, phase 3 after,
            ' and phase 2 after the measurement.
            Dim bWorthStressing As Boolean = Stress.HasEnabledStressItems

            If bWorthStressing Then Stress.RunStress(1)
            CurrentResults.AddParameters(colParameters)
            If bWorthStressing Then Stress.RunStress(3)

            ResDef.AddNativeResult(CurrentResults, myNV.Res, 0, 1, Nothing)
            ResDef.AddNativeResult(CurrentResults, myNV.Volt, 0, 1, Nothing)
            ResDef.AddNativeResult(CurrentResults, myNV.Cur, 0, 1, Nothing)
            ResDef.AddNativeResult(CurrentResults, myNV.Cont, 0, 1, Nothing)
            ResDef.AddNativeResult(CurrentResults, myNV.OF, 0, 1, Nothing)

            ' Chan follows the hardware's MR channel; for values other than 0 and 1 it stays 0,
            ' and lastchn is not used later.
            Select Case qst.QSTHardware.MRChannel
                Case 0
                    Chan = 0
                    lastchn = 1
                Case 1
                    Chan = 1
                    lastchn = 0
            End Select

            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(mvarField)
            Else
                qst.QSTHardware.SetField(0, mvarField)
            End If

            If MeasureGain = 1 Then
                qst.Barx2G3Parameters.ResistanceGainSelect = 4
            ElseIf MeasureGain > 1 Then
                qst.Barx2G3Parameters.ResistanceGainSelect = CShort(MeasureGain - 1 - 1)
            End If

            ' A Channel of 0 selects the pulser path; any other value selects the auxiliary path.
            If Channel = 0 Then
                MeasureReadResistance(CurrentResults, Chan)
            Else
                MeasureAuxELGResistance(CurrentResults, Chan)
            End If
            ''' end New stuff

            CurrentResults.AddResult(myNV.QSTIOffset, _
                                     Pulsers(Chan).QstBOffset.ToString("F3"), 1, True)
            CurrentResults.AddResult(myNV.PulserBiasOFfset, _
                                    Pulsers(Chan).EESPI.EEGetField(2).ToString, 1, True)

            ' Statistics are skipped on abort, since the data table may be incomplete.
            If Not AbortTest Then CurrentResults.CalcStats("Data", 1)

            If bWorthStressing Then Stress.RunStress(2)

            qst.Normalization.AddResultforRecordNET(Me.TestID, Setup, "", CurrentResults)

            ' Grading, and later logging, need a database; logging is also skipped on abort and in
            ' production mode.
            If Not DBptr Is Nothing Then qst.GradingParameters.GradeTestNet(Me, 0)
            CurrentResults.AddInfo(Me, d.ElapsedTimems() / 1000, qst.QuasiParameters.CurInfo)
            Me.RaiseNewDataAvailable(colResults.Count, 1, -1, 0)
            Me.RaiseNewResultsAvailable(New Int32() {0})
            RaiseNewInfoAvailable()
            If Not AbortTest And Not DBptr Is Nothing AndAlso Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If
        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ERRModID)
        Finally
            If QPSSplit IsNot Nothing Then
                QPSSplit.SetField(SaveField)
            Else
                qst.QSTHardware.SetField(0, SaveField)
            End If
            qst.Barx2G3Parameters.MuxAddr = savedMux
            qst.Barx2G3Parameters.ResistanceGainSelect = saveResistanceGainSelect
            qst.Barx2G3Parameters.UseQSTADC = saveAdc
            qst.QSTHardware.SkipAutoLoGainCal = saveAC
        End Try
    End Sub

    ''' <summary>
    ''' And binds more loosely than =, so this reads: QST hardware present and Barx2G3 not present.
    ''' </summary>
    Overrides ReadOnly Property TestNotAvailable() As Boolean
        Get
            Return qst.QSTHardware.Present And qst.Barx2G3Parameters.Present = False
        End Get
    End Property

    ''' <summary>
    ''' Passes the same database, setup number and TestID to the results definition, the stress
    ''' object and the chart options, so their records line up with this test's parameter row.
    ''' </summary>
    Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBptr, NewDBase)
        ResDef.OwnerSetupNumber = Setup
        ResDef.OwnerTestID = Me.TestID
        ResDef.SetDBase(NewDBase)
        If Stress IsNot Nothing Then
            Stress.OwnerTestID = Me.TestID
            Stress.OwnerSetupNumber = Setup
            Stress.SetDBase(NewDBase, voidParam)
        End If
        If Me.TestChartOptions IsNot Nothing Then
            TestChartOptions.TestID = Me.TestID
            TestChartOptions.SetupNum = Setup
            TestChartOptions.SetDBase(NewDBase)
        End If
    End Sub

    ''' <summary>
    ''' Selects rows by Setup alone; the first row filled is updated, or one is added if there are
    ''' none, and the command builder derives the update and insert statements from that query.
    ''' </summary>
    Overrides Sub StoreParameters()
        If DBptr Is Nothing Then Exit Sub
        Dim temp As New DataTable
        Dim dAdapt As Data.OleDb.OleDbDataAdapter
        Dim cb As Data.OleDb.OleDbCommandBuilder
        Dim Cmd As Data.OleDb.OleDbCommand

        Try
            Cmd = New Data.OleDb.OleDbCommand("SELECT * FROM STT_MTJRes WHERE Setup=" & Setup.ToString, DBptr)
            dAdapt = New Data.OleDb.OleDbDataAdapter(Cmd)
            '' Specify quote to allow use names such as Percent Change
            cb = New Data.OleDb.OleDbCommandBuilder(dAdapt)
            ' Bracket quoting lets the builder emit column names that contain spaces.
            cb.QuotePrefix = "["
            cb.QuoteSuffix = "]"

            DBptr.Open()

            dAdapt.UpdateCommand = cb.GetUpdateCommand
            dAdapt.InsertCommand = cb.GetInsertCommand

            If dAdapt.Fill(temp) = 0 Then temp.Rows.Add()
            With temp.Rows(0)
                .Item("Setup") = Setup
                .Item("TestID") = Me.TestID
                .Item("Bias") = NullableToDB(mvarBias)
                .Item("Averages") = mvarAverages
                .Item("Cycles") = mvarCycles
                .Item("MeasureGain") = mvarMeasureGain
                .Item("CycleDelay") = mvarCycleDelay
                ' Voltage mode is stored as 0 and current mode as 1.
                .Item("BiasMode") = IIf(VBiasMode, 0, 1)
                .Item("MeasureContact") = Measurecontact
                .Item("Field") = mvarField
                .Item("Channel") = Channel
            End With
            dAdapt.Update(temp)
            TestChartOptions.StoreParameters(Me.TestID, Setup)
            Stress.StoreParametersNew(Me.TestID, Setup)
            ResDef.StoreParameters()
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' Colors repeat by result index: with eight vivid colors, index 9 gets color 1.
    ''' </summary>
    Overrides Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        cl = VividColors(Ridx Mod VividColors.Length)
        LineType = 9
    End Sub
End Class
