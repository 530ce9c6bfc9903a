' Shared state and helpers for the STTRAM test assembly. It holds the application handle qst, the
' Pulsers array and DefaultParamSet, which most routines read directly, along with hardware
' constants, enums and mux codes. Channel routines work as a set: PrepareChannel or
' ReaderTestFloatOthers saves board state into an AuxSaveStruct and reroutes the board, SetAuxBias
' drives the selected DAC, and RestoreChannelParams puts the saved state back. Other routines
' measure bias and resistance through the pulsers, compute statistics in result DataTables,
' validate input, convert colours between RGB and HLS, and map nullable values to and from text
' and the database. qst must be assigned and Pulsers filled before the measuring and channel
' routines run; the message helpers fall back to MsgBox while qst is Nothing.
#Region "Inherits"
Imports Quasi97
Imports Quasi97.Utilities
Imports QPSSplitLib
Imports STTPulserLib
Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums
Imports Channels = Quasi97.Application.Channels
#End Region

#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Drawing.Color
#End Region
Module modMain

#Region "Properties"
    'will be used for all retrieving and writing data from application
    Public qst As Quasi97.Application
    Public QPSSplit As QPSSplitLib.clsHardware
    ''' <summary>
    ''' Indexed by reader channel number. MeasureQSTRes and MeasureQSTIBias reduce the channel Mod 2
    ''' before indexing; GResistanceRange and GVBiasMode skip Nothing entries.
    ''' </summary>
    Public Pulsers() As STTPulserLib.clsPulser
#End Region

#Region "Declarations"
    Public Const CONFIGHSA As Short = 1
    Public Const CONFIG2XHGA As Short = 3
    Public Const CONFIG2XBAR As Short = 4
    Public Const CONFIG2XBARG3 As Short = 8

    Public Const MR1 As Short = 0 'update
    Public Const MR2 As Short = 1 'manually here and in Declarations.h
    Public Const MR1MR2 As Short = 2

    Public Const HDTYPEAMR As Short = 0
    Public Const HDTYPEGMR As Short = 1
    Public Const HDTYPETMR As Short = 2

    ''' <summary>
    ''' Each flag is a distinct power of two, so flags combine with Or and are tested with And.
    ''' HASBEPIN (&amp;H10 = 16) is also used by RGBtoHLS as a shift count, so changing its value
    ''' changes the colour packing too.
    ''' </summary>
    Public Const CRNTSNS As Integer = &H1
    Public Const ESDENAB As Integer = &H2
    Public Const FLTSEPARATE As Integer = &H4
    Public Const HASBEBIT As Integer = &H8                 'has back end bit detect
    Public Const HASBEPIN As Integer = &H10                'has back end pin detect
    Public Const ACBIASCAPABLE As Integer = &H20            'this channel capable of AC bias mode
    Public Const HSAGAINMODIFIER As Integer = &H40      'can modify HSA gain, typically in I Mode
    Public Const HSABOARDSOFTCONTROL As Integer = &H80      'low here means use jumpers of board for gain select

    ''' <summary>
    ''' The order matches result columns 1 to 7 as CalcStatsNoFormat fills them (1 average, 2 max, 3
    ''' min, 4 range, 5 std dev, 6 std/avg, 7 range/avg). FailOnValue uses a statistic's number
    ''' directly as the column index.
    ''' </summary>
    Public StatNameArr() As String = {"AVG", "MAX", "MIN", "RNG", "STD", "COV", "COD"}
    Public ChannelNames() As String = {"Reader", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"}
#End Region

#Region "Outstanding variables"
    Private Const ERRModID As String = "modMain: "
    Public Const Manufacturer As String = "Contoso Instruments"
    ''' <summary>
    ''' Used as the title of the boxes that ExceptionHandler shows.
    ''' </summary>
    Public AssyName As String = "STTRAM"
    ''' <summary>
    ''' MeasureVBias reads the four-point mode and contact resistance from this set, so it must be
    ''' assigned before any VBias-mode resistance measurement.
    ''' </summary>
    Public DefaultParamSet As clsParameterSet
    Public PSPresent As Boolean
    Public PulserPresent As Boolean
    Public VividColors(7) As Color
    Public LicenseProblemAbort As Boolean
    Public gSavedSkipAutoLowGainCal As Boolean
    Public TestFormNotNeeded As Boolean
    Public GTimer As New CStopWatchMM()
#End Region
#Region "named custom parameters"
    ''' <summary>
    ''' The field values are the parameter names used for lookup, for example in MeasureVBias.
    ''' Editing the text changes which custom parameter is read.
    ''' </summary>
    Friend myParams As New clsMyParams
    Friend Class clsMyParams
        Public VBiasMode As String = "Default Bias Mode"
        Public ResistanceRange As String = "Resistance Range"
        Public FourptMode As String = "Pulser CH VBias 4pt Mode"
        Public ContactR As String = "Contact Resistance (Ohm)"
        Public HBias As String = "H Bias (Oe)"
        Public TMR As String = "TMR"
        Public VBias As String = "V Bias (mV)"
    End Class

#End Region
#Region "Enums"
    'Restore default or engineer features
    Public Const ENGINEER As Short = 1
    Public lpPrevWndProc As Integer
    Public ValidateInProgress As Boolean
    Public LostFocusinProcess As Boolean
    ''' <summary>
    ''' Read by ValidateItem on every call. It starts as eNormal (0), which shows a message and
    ''' rejects out-of-range input.
    ''' </summary>
    Public gValidateOption As ValidateOptions
    Public Const NORMAL As Short = 0, REVERSE As Short = 1
    Public Enum eFourPt As Byte
        TwoPt
        FourPt
        Mixed
    End Enum
    Public Enum eDACCHAN As Byte
        dfh0 = 0
        dfh1 = 1
        elg0 = 2
        elg1 = 3
        RD0 = 6
        RD1 = 7
    End Enum
    Public Enum PulserModes As Byte
        eReset = 0
        eStatic = 1
        eSAW = 2
        e2Phase = 3
        e4Phase = 4
        e4PhaseTest = 7
        eRampTest = 8
    End Enum
    Public Enum StressMode As Byte
        strStoreParams = 1
        strrestoreparams = 2
        strRunStress = 3
    End Enum
    Public IsMultiPulsers As Boolean
    Public AWK As muParserNET.Parser
    Public AppDataPath As String
#End Region
#Region "Enum definitions"
    ' bit values for TestFeatures (0 bit start and doubling progression (< ULONG_MAX))
    Public Enum TestFeatures As UInteger
        SweepEnab = &H1 'sweepenab; /* supports sweep feature  */
        SweepBiasEnab = &H2 'sweepbiasenab; /* supports bias sweep using testform  (derivitive of Sweep Enab)  */
        SweepRegistersEnab = &H4 'sweepregistersenab; /* supports preforming a register sweep using register name in user script  */
        StaticHeadCapable = &H8 '
        AdaptiveParameters = &H10 'hastestspecificparameters;  /*shows and filters test specific parameters  */
        parametersregistered = &H20 'parametersregistered; /* Quasi97 should not try to register the paramterSet for test used to set testparams in DataBase */
        localabort = &H40 '
        singleThread = &H80 '
        dbShared = &H100 'dbshared; /* Modules already setup the Database Connection  */
    End Enum
    ''' <summary>
    ''' In ValidateItem, eNormal reports the value and returns False, eQuiet clamps the value to the
    ''' last range checked and returns True, and eSkip accepts the value unchanged.
    ''' </summary>
    Public Enum ValidateOptions As Byte
        eNormal = 0
        eQuiet = 1
        eSkip = 2
    End Enum
#End Region

    Public Sub Main()

    End Sub

#Region "Start declarations"
    ''' <summary>
    ''' Appends the separator by hand and stores the result in the global AppDataPath. It does not
    ''' create the folder or check that it exists.
    ''' </summary>
    Public Sub GetAppDataPath()
        Dim CSIDLPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        CSIDLPath += "\"
        AppDataPath = CSIDLPath & "Contoso Instruments\Quasi97"
    End Sub
    ''' <summary>
    ''' Full-scale voltage for an ADC gain. An explicit gain of 1 to 5 maps to 5000, 3000, 1000, 300
    ''' and 100; for example, mGain 3 gives 1000. Any value of zero or below, including the default
    ''' -1, falls through to the board's current ResistanceGainSelect. An unknown explicit gain
    ''' returns 0.
    ''' </summary>
    Public Function MaxVoltage(Optional ByVal mGain As Short = -1) As Single
        If mGain > 0 Then
            Select Case mGain
                Case 1
                    Return 5000
                Case 2
                    Return 3000
                Case 3
                    Return 1000
                Case 4
                    Return 300
                Case 5
                    Return 100
                Case Else
                    Return 0
            End Select
        End If
        ' This table is ordered differently from the explicit one: select 0 gives 3000 and select
        ' 4 gives 5000, while explicit gain 1 gives 5000.
        With qst.Barx2G3Parameters
            Select Case .ResistanceGainSelect()
                Case 0
                    Return 3000
                Case 1
                    Return 1000
                Case 2
                    Return 300
                Case 3
                    Return 100
                Case 4
                    Return 5000
                Case Else
                    Return 0
            End Select
        End With
    End Function
    ''' <summary>
    ''' With a panel, it clears the left split area, moves the panel out of the form's own controls
    ''' into that area and sizes both splitters to the panel's scroll size plus margin. Without a
    ''' panel, it binds the generic parameter grid to the test's parameters instead.
    ''' </summary>
    Public Sub InitDefaultTestForm(ByVal genForm As ucGenericTestForm, ByVal OwnTest As clsQSTTestNET, Optional ByRef paramMenu As Panel = Nothing)
        If paramMenu IsNot Nothing Then
            With genForm.pnlParamResult.Panel1
                While .Controls.Count > 0
                    .Controls.RemoveAt(0)
                End While
                genForm.Controls.Remove(paramMenu)
                .Controls.Add(paramMenu)
                genForm.pnlMain.Dock() = DockStyle.Fill
                ' For example, an AutoScrollMinSize height of 400 and a margin height of 6 put the
                ' splitter at 406, so the panel fits without scrolling vertically.
                genForm.pnlParamResult.SplitterDistance = paramMenu.AutoScrollMinSize.Height + paramMenu.Margin.Size.Height
                genForm.pnlMain.SplitterDistance = genForm.pnlMain.Width - (paramMenu.AutoScrollMinSize.Width + paramMenu.Margin.Size.Width)
                paramMenu.Dock() = DockStyle.Fill
                .AutoScroll = True
            End With
        Else
            genForm.grdTestParam.DataSource() = OwnTest.colParameters()
        End If

    End Sub
    ''' <summary>
    ''' Two modes. In current mode (isVbias False), valueMilli is written to the DAC only when
    ''' saveStruct asks for a reset. In voltage mode, the DAC is adjusted over repeated measurements
    ''' until the measured voltage is close to the target. Either way, the return value is the DAC
    ''' setting read back from the board, not the last value computed. saveStruct should come from
    ''' PrepareChannel.
    ''' </summary>
    Public Function SetAuxBias(ByVal valueMilli As Single, ByRef isVbias As Boolean, ByRef CurChan As Short, ByRef saveStruct As AuxSaveStruct, Optional ByRef selADCgain As Short = -1) As Single
        Dim locChan As Quasi97.cls2xBarG3.eDACCHAN, locOpmlim As Single, opmdistfactor As Single, SrcImp As Single, auxval As Single, auximp As Single
        ' Damping factors indexed by the loop count. The first correction moves half way, the
        ' second 90 percent and later ones the full amount. The loop ends once LoopCnt passes 5,
        ' so at most six passes run and indexes stay within 0 to 5.
        Dim initialguess(5) As Single
        initialguess(0) = 0.5
        initialguess(1) = 0.9
        initialguess(2) = 1
        initialguess(3) = 1
        initialguess(4) = 1
        initialguess(5) = 1
        Dim LoopCnt As Integer
        Dim VLimit As Single
        Dim VSign As Short
        Dim SetV As Single

        If isVbias Then SetV = valueMilli Else auxval = valueMilli
        ' Clears bit 0 of the saved DAC channel (&HFFFES is -2 as a Short) and adds CurChan to
        ' pick one member of the pair. For example, auxChan 3 becomes 2, and CurChan 1 makes it 3
        ' again.
        locChan = CType((CShort(saveStruct.auxChan) And &HFFFES) + CurChan, cls2xBarG3.eDACCHAN)
        If Not isVbias Then
            If saveStruct.NeedAuxBiasReset Then
                qst.Barx2G3Parameters.AuxBias(locChan) = auxval
            End If
        Else
            ' Maximum aux bias for this channel, expressed per 1/32768. It is multiplied back by
            ' 32768 to clamp the setting, and half of it is the step size below which the loop
            ' stops.
            locOpmlim = qst.Barx2G3Parameters.AuxBiasMaxVal(locChan, CType(-1, cls2xBarG3.EAuxMode)) / 32768

            VLimit = MaxVoltage(selADCgain)
            ' One ADC count in millivolts at the chosen gain. For example, VLimit 1000 gives about
            ' 0.0305, so the plus or minus three count band is about 0.092 mV.
            opmdistfactor = VLimit / 32768
            ' A target of exactly zero counts as negative for the clamps below.
            If SetV > 0 Then VSign = 1 Else VSign = -1
            ' The first DAC value tried is the system VIBias setting.
            SrcImp = qst.SystemParameters.VIBias
            Do
                auxval = SrcImp

                qst.Barx2G3Parameters.AuxBias(locChan) = auxval 'set auxval as new output from out bias circuit
                ' The low-gain reading over 10 averages, times 1000 and divided by the DAC value
                ' just set, gives a load factor. auximp * auxval in the exit test is therefore the
                ' measured voltage in millivolts.
                auximp = 1000 * qst.QSTHardware.HReadLoGain(CurChan, 10, 0) / auxval

                ' Scales the target by the measured load factor, then damps it. For example, SetV
                ' 100 with auximp 50 gives 2, and the first pass halves that to 1.
                SrcImp = SetV / auximp * initialguess(LoopCnt)
                ' Keeps the magnitude between 0.001 and the channel maximum, using the sign of the
                ' target rather than the sign of the computed value.
                If (Math.Abs(SrcImp) < 0.001) Then SrcImp = VSign * 0.001
                If (Math.Abs(SrcImp) > (locOpmlim * 32768)) Then SrcImp = VSign * locOpmlim * 32768
                'Limit the voltage setting to the maximum achievable based on the gain.
                LoopCnt += 1
            Loop Until Math.Abs(SrcImp - auxval) < locOpmlim / 2 _
            Or auximp * auxval < SetV + opmdistfactor * 3 And auximp * auxval > SetV - opmdistfactor * 3 _
            Or auximp * auxval > VLimit _
            Or LoopCnt > 5
        End If

        SetAuxBias = qst.Barx2G3Parameters.AuxBias(locChan)

    End Function
    ''' <summary>
    ''' Undoes PrepareChannel or ReaderTestFloatOthers using the state saved in saveStruct.
    ''' ISOMuxAddr is cleared first, for elgd only, since only PrepareChannel's elgd branch sets it.
    ''' Then the pins, range, both DAC values of the pair and the drive enable are reapplied in one
    ''' SafeSwitch, and the read-mode flag and mux address are restored. SaveBias must hold two
    ''' entries.
    ''' </summary>
    Public Sub RestoreChannelParams(ByRef saveStruct As AuxSaveStruct)
        If saveStruct.Channel = Channels.elgd Then
            qst.Barx2G3Parameters.ISOMuxAddr = 0
        End If
        ' CShort(True) is -1, so Abs turns the saved flag into the 1 or 0 that SafeSwitch expects
        ' for enable.
        qst.Barx2G3Parameters.SafeSwitch(saveStruct.auxChan, saveStruct.SavedELGSelect, saveStruct.SavedBiasRange, saveStruct.SaveBias(0), saveStruct.SaveBias(1), Math.Abs(CShort(saveStruct.BiasON)))
        qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan) = saveStruct.BiasOnRead
        qst.Barx2G3Parameters.MuxAddr = saveStruct.MuxAddr
    End Sub
    ''' <summary>
    ''' Saves the current mux address, pins, enable, read-mode flag, both DAC values of the pair and
    ''' the bias mode into saveStruct. It then routes the mux to the channel, switches the DAC to
    ''' mode 4 with both biases at zero and the drive on, and forces read-mode bias on. The aux
    ''' channel uses DAC 0 or 1 and the ELG channels use DAC 2 or 3. AuxChanNot is the other member
    ''' of that pair. NeedAuxBiasReset is True after every call, so a following current-mode
    ''' SetAuxBias writes the DAC.
    ''' </summary>
    Public Sub PrepareChannel(ByRef curChanNum As Short, ByVal Channel As Channels, ByRef saveStruct As AuxSaveStruct)
        saveStruct.Channel = Channel
        saveStruct.MuxAddr = qst.Barx2G3Parameters.MuxAddr
        Dim locSelect As Quasi97.cls2xBarG3.eELGPins
        If Channel = Channels.aux Then
            saveStruct.auxChan = CType(0 + curChanNum, Quasi97.cls2xBarG3.eDACCHAN)
            saveStruct.AuxChanNot = CShort(1 - curChanNum)
            saveStruct.SavedELGSelect = qst.Barx2G3Parameters.ELGPins(saveStruct.auxChan)
            ' Pin selection codes: aux and elga use 1, elgb uses 2, elgc uses 4 and elgd uses 5.
            ' Any other channel in the ELG branch leaves locSelect at 0.
            locSelect = CShort(1)
            saveStruct.BiasON = qst.Barx2G3Parameters.AuxBiasEnable(saveStruct.auxChan) <> 0
            saveStruct.BiasOnRead = qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan)
        Else
            saveStruct.auxChan = CType(2 + curChanNum, Quasi97.cls2xBarG3.eDACCHAN)
            saveStruct.AuxChanNot = CShort(3 - curChanNum)
            saveStruct.SavedELGSelect = qst.Barx2G3Parameters.ELGPins(saveStruct.auxChan)
            saveStruct.BiasON = qst.Barx2G3Parameters.AuxBiasEnable(saveStruct.auxChan) <> 0
            saveStruct.BiasOnRead = qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan)
            Select Case Channel
                Case Channels.elga
                    locSelect = CShort(1)
                Case Channels.elgb
                    locSelect = CShort(2)
                Case Channels.elgc
                    locSelect = CShort(4)
                Case Channels.elgd
                    ' Set only for elgd; RestoreChannelParams clears it again for this channel.
                    qst.Barx2G3Parameters.ISOMuxAddr = CShort(48)
                    locSelect = CShort(5)
            End Select
            If qst.Barx2G3Parameters.ELGPins(saveStruct.auxChan) <> locSelect Then saveStruct.NeedAuxBiasReset = True
        End If


        qst.Barx2G3Parameters.MuxAddr = ProperMuxAddr(Channel)
        ' The pair's base DAC is auxChan with bit 0 cleared. For example, auxChan 3 saves DACs 2
        ' and 3.
        saveStruct.SaveBias(0) = qst.Barx2G3Parameters.AuxBias(CType(CShort(saveStruct.auxChan) And &HFFFES, cls2xBarG3.eDACCHAN))
        saveStruct.SaveBias(1) = qst.Barx2G3Parameters.AuxBias(CType((CShort(saveStruct.auxChan) And &HFFFES) + 1, cls2xBarG3.eDACCHAN))
        saveStruct.SavedBiasRange = qst.Barx2G3Parameters.AuxBiasMode(saveStruct.auxChan)
        ' Same argument order as the restoring call in RestoreChannelParams: channel, pins, mode,
        ' the two DAC values and enable.
        qst.Barx2G3Parameters.SafeSwitch(saveStruct.auxChan, locSelect, CType(4, cls2xBarG3.EAuxMode), 0, 0, 1)
        saveStruct.NeedAuxBiasReset = True
        If qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan) = 0 Then qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan) = 1
    End Sub
    ''' <summary>
    ''' For a reader test: True saves the ELG pair's pins, bias and mode into saveStruct (call
    ''' saveStruct.Initialize first) and floats the pair, False puts them back. VBiasMode is the
    ''' reader's bias mode; the ELG pair floats in either.
    ''' </summary>
    Public Sub ReaderTestFloatOthers(ByVal doFloat As Boolean, ByRef saveStruct As AuxSaveStruct, ByVal VBiasMode As Boolean)
        If doFloat Then
            saveStruct.Channel = Channels.RD
            saveStruct.MuxAddr = qst.Barx2G3Parameters.MuxAddr
            ' The ELG pair is fixed here as A_ELG1 and B_ELG1, whatever the reader channel.
            ' Channel is set to RD so the restore leaves ISOMuxAddr alone.
            saveStruct.auxChan = cls2xBarG3.eDACCHAN.A_ELG1
            saveStruct.SavedELGSelect = qst.Barx2G3Parameters.ELGPins(saveStruct.auxChan)
            saveStruct.BiasON = qst.Barx2G3Parameters.AuxBiasEnable(saveStruct.auxChan) <> 0
            saveStruct.BiasOnRead = qst.Barx2G3Parameters.AuxBiasOnInReadMode(saveStruct.auxChan)
            saveStruct.SaveBias(0) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.A_ELG1)
            saveStruct.SaveBias(1) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.B_ELG1)
            saveStruct.SavedBiasRange = qst.Barx2G3Parameters.AuxBiasMode(saveStruct.auxChan)
            ' No pins, both DACs of the pair at zero and the drive off: the pair floats.
            qst.Barx2G3Parameters.SafeSwitch(saveStruct.auxChan, 0, saveStruct.SavedBiasRange, 0, 0, 0)
        Else
            ' Must receive the same saveStruct that the True call filled, because only that call
            ' records the mux and pair state being restored.
            RestoreChannelParams(saveStruct)
        End If
    End Sub
    ''' <summary>
    ''' The value a fail-on entry reads after a stress step: ownValue when the entry names the
    ''' running test itself, else the chosen statistic of the named test's result (Results columns
    ''' 1-7: AVG ... COD); lastValue when that result has no such row.
    ''' </summary>
    Public Function FailOnValue(ByVal fop As FailOnParam, ByVal self As Object, ByVal ownValue As Single, ByVal lastValue As Single) As Single
        ' For a .NET test the results set at index 0 is read, otherwise the one at index 1. If
        ' several rows carry the result name, the last one wins, and Val turns a non-numeric cell
        ' into 0.
        Dim CT As Quasi97.TestShell = qst.QuasiParameters.TestListLegacy(fop.eTest)
        If CT.TestPtr Is self Then Return ownValue
        For Each rrow As DataRow In CT.TestPtr.colResults(If(CT.NETOBJ, 0, 1)).Results.Rows
            If CStr(rrow(0)) = fop.eResult Then lastValue = Val(rrow(CInt(fop.eStat)))
        Next
        Return lastValue
    End Function
    ''' <summary>The change of a fail-on value from its first reading, in the entry's direction.</summary>
    Public Function FailOnDelta(ByVal fop As FailOnParam, ByVal value As Single, ByVal base As Single) As Single
        ' For example, base 10 and value 12 give 2 for POS, -2 for NEG and 2 otherwise; value 8
        ' gives -2, 2 and 2.
        Select Case fop.DeltaDir
            Case FailOnParam.eDeltaDir.POS
                Return value - base
            Case FailOnParam.eDeltaDir.NEG
                Return base - value
            Case Else
                Return Math.Abs(value - base)
        End Select
    End Function
    ''' <summary>
    ''' Maps a channel and a two-point or four-point choice to a board mux address. Elgd four-point
    ''' and RD two-point use literal codes that are not in MUXCOMBO, and any unlisted channel
    ''' returns 0. PrepareChannel always asks for the four-point address.
    ''' </summary>
    Public Function ProperMuxAddr(ByVal testtype As Channels, Optional ByRef for2pt As Boolean = False) As Short
        Select Case testtype
            Case Channels.aux
                If for2pt Then
                    Return MUXCOMBO.DFH2PT
                Else
                    Return MUXCOMBO.DFH4PT
                End If
            Case Channels.elga
                If for2pt Then
                    Return MUXCOMBO.ELGA2PT
                Else
                    Return MUXCOMBO.ELGA4PT
                End If
            Case Channels.elgb
                If for2pt Then
                    Return MUXCOMBO.ELGB2PT
                Else
                    Return MUXCOMBO.ELGb4PT
                End If
            Case Channels.elgc
                If for2pt Then
                    Return MUXCOMBO.ELGC2PT
                Else
                    Return MUXCOMBO.ELGC4PT
                End If
            Case Channels.elgd
                If for2pt Then
                    Return MUXCOMBO.iso
                Else
                    Return 152
                End If
            Case Channels.RD
                If for2pt Then
                    Return 231
                Else
                    Return MUXCOMBO.rddown
                End If
            Case Else
                Return 0

        End Select
    End Function
    ''' <summary>
    ''' Applies the range to every pulser that is present. An unset Pulsers array makes UBound
    ''' throw, which is caught and reported rather than raised to the caller.
    ''' </summary>
    Public Sub GResistanceRange(ByVal ResistanceRange As Short)
        Dim i As Short
        Try
            For i = 0 To UBound(Pulsers)
                If Pulsers(i) IsNot Nothing Then Pulsers(i).IncreasedRange() = ResistanceRange
            Next
        Catch ex As Exception
            ExceptionHandler("GResistanceRange", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Reads each channel's bias before switching the sense mode and writes it back afterwards, so
    ''' the setpoint survives the mode change. Reversing the order would apply the old bias value
    ''' under the new mode.
    ''' </summary>
    Public Sub GVBiasMode(ByVal doVBias As Boolean)
        Dim i As Short
        Dim HBias As Single
        Try
            For i = 0 To UBound(Pulsers)
                If Pulsers(i) IsNot Nothing Then
                    HBias = qst.QSTHardware.GetReadBias(i)
                    Pulsers(i).CurrentSenseMode() = doVBias
                    qst.QSTHardware.SetBias(i, HBias)
                End If
            Next
        Catch ex As Exception
            ExceptionHandler("GVBiasMode", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>Keys of the tests a linked test runs (Pulse Width's V-Switch); OpenTestMenus initialises those without a form.</summary>
    Public GUITestKeys As New List(Of String)
    ''' <summary>
    ''' Remembers the current test, then in turn makes each listed .NET test current if it has no
    ''' control yet, lets the UI catch up and restores the previous test. On an exception the
    ''' previous test may not be restored.
    ''' </summary>
    Public Sub OpenTestMenus()
        Try
            Dim prevTest = qst.GetMainModNew.CurTestNet
            With qst.QuasiParameters
                For i As Integer = 0 To GUITestKeys.Count - 1
                    ' Only .NET tests without a form are made current once, so they initialise.
                    If Not .TestControls.ContainsKey(GUITestKeys(i)) AndAlso .TestListLegacy(GUITestKeys(i)).NETOBJ Then
                        qst.GetMainModNew.CurTestNet = .TestListLegacy(GUITestKeys(i)).TestPtr
                    End If
                Next
            End With
            ' Lets window messages queued by the switches run before the original test is made
            ' current again.
            System.Windows.Forms.Application.DoEvents()
            qst.GetMainModNew.CurTestNet = prevTest
        Catch ex As Exception
            ExceptionHandler("OpenTestMenus", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Falls back to a plain MsgBox while qst is not yet set, so it works during startup.
    ''' </summary>
    Public Function gUserMSGBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef title As String = "STTRAM") As MsgBoxResult
        If qst Is Nothing Then
            Return MsgBox(Prompt, style, title)
        Else
            Return qst.UserMsgBox(Prompt, style, title, 0)
        End If
    End Function
    ''' <summary>
    ''' Bias current in milliamps, or equivalent units, from the pulser's reference resistor. The
    ''' offset plus the VB-dependent term is divided by 1000 and subtracted from the low-gain
    ''' reading, then scaled by 1000/RRef. A zero result or an exception gives 1e-6, so callers that
    ''' divide by the result never divide by zero.
    ''' </summary>
    Public Function MeasureQSTIBias(ByRef Avg As Short, ByVal VB As Single, Optional ByVal ch As Short = -1) As Single
        Dim LoVolt As Single
        Try
            ' Without a channel, the MR channel reduced Mod 2 picks the pulser.
            If ch < 0 Then ch = qst.QSTHardware.MRChannel Mod 2
            Dim measchan As Integer = Pulsers(ch).MeasChannel
            LoVolt = qst.QSTHardware.HReadLoGain(measchan, Avg, 0)
            ' For example, LoVolt 0.5, QstBOffset 10, VB 100, OpampVDepCoef 0.1 and RRef 1000 give
            ' 1000 * (0.5 - 0.02) / 1000 = 0.48.
            MeasureQSTIBias = 1000 * (LoVolt - (Pulsers(ch).QstBOffset + VB * Pulsers(ch).OpampVDepCoef) / 1000) / Pulsers(ch).RRef
            If MeasureQSTIBias = 0 Then MeasureQSTIBias = 0.000001
        Catch ex As Exception
            ExceptionHandler("MeasureQSTIBias", ex, ERRModID)
            Return 0.000001
        End Try
    End Function
    ''' <summary>
    ''' Write-only and indexed; t selects which of the dual progress bars receives the value.
    ''' </summary>
    Public WriteOnly Property QSTProgress(ByVal t As Object) As Single
        Set(ByVal Value As Single)
            qst.QstStatus.ProgressDual(t) = Value
        End Set
    End Property

    Public WriteOnly Property QSTStat() As String
        Set(ByVal Value As String)
            qst.QstStatus.Message() = Value
        End Set
    End Property
    ''' <summary>
    ''' RD in VBias mode measures voltage and current and returns their ratio minus the series
    ''' resistance that MeasureVBias reports. RD in current mode lets the hardware compute
    ''' resistance at the present bias, converted by 0.001. Aux and ELG channels divide 1000 times
    ''' the low-gain reading by that channel's DAC bias. Any exception returns 0.
    ''' </summary>
    Public Function MeasureQSTRes(ByVal Avg As Short, Optional ByVal CurChan As Short = 0, Optional ByVal Channel As Channels = Channels.RD) As Single
        Dim locVBQST As Single, QSTVB As Single

        Try
            If Channel = Channels.RD Then
                If Pulsers(CurChan Mod 2).CurrentSenseMode Then
                    'VBias mode
                    QSTVB = 0
                    ' QSTVB is filled by reference with the contact or output resistance for the
                    ' chosen four-point mode. For example, 200 over 2 is 100 ohms, and with QSTVB
                    ' at 10 the result is 90.
                    locVBQST = MeasureVBias(CurChan, 10, QSTVB)
                    MeasureQSTRes = locVBQST / MeasureQSTIBias(Avg, locVBQST, CurChan) - QSTVB
                Else
                    MeasureQSTRes = qst.QSTHardware.HReadRes(CurChan, Avg, qst.QSTHardware.GetBias(CurChan) * 0.001, 0, 0, 0, 0)
                End If
            Else
                If Channel = Channels.aux Then
                    locVBQST = qst.Barx2G3Parameters.AuxBias(CType(0 + CurChan, Quasi97.cls2xBarG3.eDACCHAN))
                Else
                    locVBQST = qst.Barx2G3Parameters.AuxBias(CType(2 + CurChan, Quasi97.cls2xBarG3.eDACCHAN))
                End If
                MeasureQSTRes = (1000 * qst.QSTHardware.HReadLoGain(CurChan, Avg, 0)) / locVBQST
            End If

        Catch ex As Exception
            ExceptionHandler("MeasureQSTRes", ex, ERRModID)
            MeasureQSTRes = 0
        End Try
    End Function
    ''' <summary>
    ''' The message contains the function name, exception text and stack trace. It goes through the
    ''' application box when qst exists, otherwise through MsgBox titled with AssyName.
    ''' </summary>
    Public Sub ExceptionHandler(ByVal FuncName As String, ByVal ex As Exception, ByVal ErrSource As String)
        If Not qst Is Nothing Then
            qst.UserMsgBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, 0, AssyName, 0)
        Else
            MsgBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, MsgBoxStyle.OkOnly, AssyName)
        End If
    End Sub
    ''' <summary>
    ''' Sample standard deviation from running sums: var = (sum of squares - sum^2/n)/(n-1). For
    ''' example, the values 1, 2 and 3 give sqsum 14, sum 6 and n 3, so (14 - 12)/2 = 1 and the
    ''' result is 1. It returns 0 for n of 1 or less, a non-positive sqsum, or a variance that
    ''' rounding made zero or negative.
    ''' </summary>
    Public Function StdDev(ByVal sqsum As Single, ByVal ValSum As Single, ByVal n As Short) As Single
        Dim locVarN1 As Single
        Try
            If n > 1 And sqsum > 0 Then
                locVarN1 = (sqsum - (ValSum ^ 2) / n) / (n - 1)
                If locVarN1 > 0 Then
                    StdDev = Math.Sqrt(locVarN1)
                Else
                    StdDev = 0
                End If
            Else
                StdDev = 0
            End If
        Catch ex As Exception
            ExceptionHandler("StdDev", ex, ERRModID)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Subsets are read as min, max pairs, and the item passes if it lies within any pair, ends
    ''' included. For example, item 7 with 0, 5, 10, 20 fails with "label. 7 is out of range: 0 ..
    ''' 5; 10 .. 20; ", and in quiet mode it is clamped to 10 because clamping uses the last pair
    ''' checked. An odd count makes the last max lookup throw, which is caught and returns False.
    ''' </summary>
    Public Function ValidateItem(Of T As IComparable)(ByRef item As T, ByRef label As String, ByVal ParamArray Subsets() As T) As Boolean
        Dim i As Short, Min As T, Max As T, RangeOK As Boolean, Instr As T, SubStr As String
        Try
            Instr = item
            SubStr = label & ". " & Instr.ToString & " is out of range: "
            RangeOK = False
            For i = 0 To UBound(Subsets) Step 2
                If Not IsNothing(Subsets(i)) Then
                    Min = Subsets(i) : Max = Subsets(i + 1)
                    SubStr &= Min.ToString & " .. " & Max.ToString & "; "
                    If Instr.CompareTo(Min) >= 0 And Instr.CompareTo(Max) <= 0 Then
                        RangeOK = True : Exit For
                    End If
                End If
            Next
            If Not RangeOK Then
                If gValidateOption = ValidateOptions.eQuiet Then 'option = quiet limit the value
                    If item.CompareTo(Min) < 0 Then item = Min
                    If item.CompareTo(Max) > 0 Then item = Max
                    Return True
                ElseIf gValidateOption = ValidateOptions.eNormal Then
                    gUserMSGBox(SubStr, MsgBoxStyle.Information, "Quasi97")
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ExceptionHandler("ValidateItem", ex, ERRModID)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Compares magnitudes only, so the limit applies symmetrically to both signs. An out-of-range
    ''' field is reported and rejected, never clamped.
    ''' </summary>
    Public Function ValidateField(ByRef newField As Single) As Boolean
        Try
            If Math.Abs(newField) > Math.Abs(qst.SystemParameters.MaximumField) Then

                gUserMSGBox("Field out of range: " & (-qst.SystemParameters.MaximumField) & " <= " & newField & " >= " & qst.SystemParameters.MaximumField, , "STTRAM")
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ExceptionHandler("ValidateField", ex, ERRModID)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reloads the chart options with an empty key before the dialog opens, attaches the graph so
    ''' the dialog can rescale it and shows it modally over ownerform. The form is disposed once it
    ''' closes.
    ''' </summary>
    Public Sub ShowChartScaleMenu(ByRef grfdata As Pesgo, ByRef targchart As ChartOptions, ByRef ownerform As Form)
        Dim frmChart As New frmChartControl
        targchart.RestoreParameters("", 0)
        frmChart.TargetObject = targchart
        frmChart.TargetObject.grfdata = grfdata
        frmChart.ShowDialog(ownerform)
        frmChart.Dispose()
        Return
    End Sub
    ''' <summary>
    ''' Limits are always written, but each axis uses them only when its on flag is set; otherwise
    ''' that axis scales automatically.
    ''' </summary>
    Public Sub ScaleChart(ByRef grfdata As Pesgo, ByRef targchart As ChartOptions)
        With grfdata
            .PeGrid.Configure.ManualMaxX() = targchart.xmax
            .PeGrid.Configure.ManualMinX() = targchart.xmin
            If targchart.xon Then .PeGrid.Configure.ManualScaleControlX() = ManualScaleControl.MinMax Else .PeGrid.Configure.ManualScaleControlX() = ManualScaleControl.None
            .PeGrid.Configure.ManualMaxY() = targchart.ymax
            .PeGrid.Configure.ManualMinY() = targchart.ymin
            If targchart.yon Then .PeGrid.Configure.ManualScaleControlY() = ManualScaleControl.MinMax Else .PeGrid.Configure.ManualScaleControlY() = ManualScaleControl.None
        End With
    End Sub
    ''' <summary>
    ''' Strips one pair of enclosing double quotes, and only when both ends have one. "\"abc\""
    ''' becomes abc, "\"\"" becomes an empty string and a lone quote stays as it is.
    ''' </summary>
    Public Function RemoveOutsideQuotes(ByVal locstr As String) As String
        If Len(locstr) > 1 And Left$(locstr, 1) = """" And Right$(locstr, 1) = """" Then
            RemoveOutsideQuotes = Mid$(locstr, 2, Len(locstr) - 2)
        Else
            RemoveOutsideQuotes = locstr
        End If
    End Function

    ''' <summary>
    ''' The single allowed range is the current MR channel pulser's VBias limits, so the outcome
    ''' depends on gValidateOption just as in ValidateItem.
    ''' </summary>
    Public Function ValidatePulseAmp(ByRef item As Single, ByRef label As String) As Boolean
        Dim vrng(1) As Single
        vrng(0) = Pulsers(qst.QSTHardware.MRChannel).MinVBias()
        vrng(1) = Pulsers(qst.QSTHardware.MRChannel).MaxVBias()
        Return ValidateItem(item, label, vrng)
    End Function
    ''' <summary>
    ''' Result columns: 0 is the name, 1 to 7 hold AVG, MAX, MIN, RNG, STD, std/avg and range/avg,
    ''' and column 8 onward holds raw values. In "RESULT" mode, each row's statistics are recomputed
    ''' from its own raw columns. In "DATA" mode, result row i summarises Data column i + StrtCol
    ''' after normalisation. Values equal to DataValueToIgnore are skipped unless UseAllDataValues
    ''' is set, and other ResType values change nothing.
    ''' </summary>
    Public Sub CalcStatsNoFormat(ByVal ResType As String, ByRef Rslts As ResultNet, Optional StrtCol As Short = 1)
        Dim i As Integer, n As Integer, locdataval As Double, locresval As Double, norm0 As Double, norm1 As Double
        Dim last As Short, j As Integer
        Dim DevSum As Double
        ' The last statistics column. Raw values start at max + 1, which is column 8.
        Dim max As Short = 7
        Try
            With Rslts

                Select Case UCase(ResType)
                    Case "RESULT"
                        For i = 0 To .Results.Rows.Count - 1
                            ' A numeric AVG cell selects numeric statistics; anything else is
                            ' treated as text, and its values are joined instead.
                            If IsNumeric(.Results.Rows(i).Item(1)) Then
                                'single row with single avg value
                                .Results.Rows(i).Item(3) = Val(.Results.Rows(i).Item(max + 1))
                                .Results.Rows(i).Item(2) = Val(.Results.Rows(i).Item(max + 1))
                                n = 0
                                .Results.Rows(i).Item(1) = 0 'this will be the running sum in the Avg column now
                                .Results.Rows(i).Item(5) = 0 'this will be the running sum sqare; then the stddev when converted
                                DevSum = 0
                                For j = max + 1 To .Results.Columns.Count - 1
                                    locdataval = Val(.Results.Rows(i).Item(j))
                                    ' Parsed as (Not ignored) Or UseAllDataValues, so the flag
                                    ' admits every value.
                                    If Not (locdataval = .DataValueToIgnore) Or .UseAllDataValues Then
                                        .Results.Rows(i).Item(3) = Math.Min(Val(.Results.Rows(i).Item(3)), locdataval)
                                        .Results.Rows(i).Item(2) = Math.Max(Val(.Results.Rows(i).Item(2)), locdataval)
                                        .Results.Rows(i).Item(5) = Val(.Results.Rows(i).Item(5)) + locdataval ^ 2
                                        DevSum += locdataval
                                        n += 1
                                    End If
                                Next
                                If n > 0 Then
                                    .Results.Rows(i).Item(1) = Math.Round(DevSum / n, 3)
                                Else
                                    .Results.Rows(i).Item(1) = 0
                                End If
                                .Results.Rows(i).Item(4) = Math.Round(.Results.Rows(i).Item(2) - .Results.Rows(i).Item(3), 3)
                                .Results.Rows(i).Item(2) = Math.Round(.Results.Rows(i).Item(2), 3)
                                If .Results.Rows(i).Item(1) <> 0 And .Results.Rows(i).Item(5) <> 0 Then
                                    .Results.Rows(i).Item(5) = Math.Round(StdDev(.Results.Rows(i).Item(5), DevSum, n), 5)
                                    .Results.Rows(i).Item(3) = Math.Round(.Results.Rows(i).Item(3), 3)
                                    ' For example, std 0.5 over avg 10 gives 0.05, and range 2
                                    ' over avg 10 gives 0.2.
                                    .Results.Rows(i).Item(6) = Math.Round(.Results.Rows(i).Item(5) / .Results.Rows(i).Item(1), 3)
                                    'covar
                                    .Results.Rows(i).Item(7) = Math.Round(.Results.Rows(i).Item(4) / .Results.Rows(i).Item(1), 3)
                                Else
                                    .Results.Rows(i).Item(6) = 0
                                    .Results.Rows(i).Item(7) = 0
                                End If
                            Else
                                ' Joins differing text with "_" and skips blanks. A, A, B gives
                                ' "A_B". After the first join, any later value differs from the
                                ' joined string, so A, B, B gives "A_B_B".
                                For j = max + 1 To .Results.Columns.Count - 1
                                    If j = max + 1 Then   'first data value in a row gets set to avg col
                                        .Results.Rows(i).Item(1) = .Results.Rows(i).Item(j)
                                    Else
                                        'copy merged values to avg col
                                        If .Results.Rows(i).Item(1) <> .Results.Rows(i).Item(j) _
                                            And .Results.Rows(i).Item(j) <> "" Then
                                            .Results.Rows(i).Item(1) = .Results.Rows(i).Item(1).ToString & "_" & .Results.Rows(i).Item(j).ToString
                                        End If
                                    End If
                                Next
                                ' A text row has no statistics, so every statistic column shows
                                ' the joined text.
                                .Results.Rows(i).Item(4) = .Results.Rows(i).Item(1)
                                .Results.Rows(i).Item(2) = .Results.Rows(i).Item(1)
                                .Results.Rows(i).Item(5) = .Results.Rows(i).Item(1)
                                .Results.Rows(i).Item(3) = .Results.Rows(i).Item(1)
                                .Results.Rows(i).Item(6) = .Results.Rows(i).Item(1)
                                .Results.Rows(i).Item(7) = .Results.Rows(i).Item(1)
                            End If
                        Next
                    Case "DATA"
                        ' Caps the row count so that Data column i + StrtCol exists. For example,
                        ' 10 result rows, 6 Data columns and StrtCol 1 limit the loop to rows 0 to
                        ' 4.
                        last = .Results.Rows.Count - 1
                        If last > .Data.Columns.Count - 1 - StrtCol Then
                            last = .Data.Columns.Count - 1 - StrtCol
                        End If
                        For i = 0 To last
                            .Results.Rows(i).Item(1) = 0 'this will be the running sum in the Avg column now
                            .Results.Rows(i).Item(5) = 0 'this will be the running sum sqare; then the stddev when converted
                            DevSum = 0
                            n = 0
                            .Results.Rows(i).Item(3) = 0
                            .Results.Rows(i).Item(2) = 0

                            ' Each result's values are normalised as raw * norm0 + norm1, with
                            ' parameters looked up by the result name.
                            qst.Normalization.GetNormParams(.Results.Rows(i).Item(0), norm0, norm1)
                            Dim rcnt As Short = .Data.Rows.Count - 1
                            ' The first pass seeds min and max from the first value that is kept.
                            For j = 0 To rcnt
                                locresval = Val(.Data.Rows(j).Item(i + StrtCol)) * norm0 + norm1
                                If .UseAllDataValues Or locresval <> .DataValueToIgnore Then
                                    .Results.Rows(i).Item(3) = locresval
                                    .Results.Rows(i).Item(2) = locresval
                                    Exit For
                                End If
                            Next
                            For j = 0 To rcnt
                                ' The stop test looks at column i, while the values come from
                                ' column i + StrtCol.
                                If IsNothing(.Data.Rows(j).Item(i)) Then Exit For
                                locresval = Val(.Data.Rows(j).Item(i + StrtCol)) * norm0 + norm1
                                If (.UseAllDataValues = False And locresval = .DataValueToIgnore) Then Continue For
                                .Results.Rows(i).Item(1) = Val(.Results.Rows(i).Item(1)) + locresval
                                .Results.Rows(i).Item(3) = Math.Min(Val(.Results.Rows(i).Item(3)), locresval)
                                .Results.Rows(i).Item(2) = Math.Max(Val(.Results.Rows(i).Item(2)), locresval)
                                .Results.Rows(i).Item(5) = Val(.Results.Rows(i).Item(5)) + locresval ^ 2
                                DevSum += locresval
                                n += 1
                            Next
                            If n <> 0 Then 'if any data
                                ' The average is kept to 9 decimals, while min, max and range are
                                ' rounded to 3.
                                .Results.Rows(i).Item(1) = Math.Round(.Results.Rows(i).Item(1) / n, 9)
                                If Math.Abs(.Results.Rows(i).Item(1)) > 0 And Math.Abs(.Results.Rows(i).Item(1)) < 0.001 Then .Results.Rows(i).Item(1) = .Results.Rows(i).Item(1)
                                ' The average is also copied into the first raw column.
                                .Results.Rows(i).Item(max + 1) = .Results.Rows(i).Item(1)

                                .Results.Rows(i).Item(4) = Math.Round(.Results.Rows(i).Item(2) - .Results.Rows(i).Item(3), 3)
                                .Results.Rows(i).Item(5) = Math.Round(StdDev(.Results.Rows(i).Item(5), DevSum, n), 5)
                                .Results.Rows(i).Item(3) = Math.Round(.Results.Rows(i).Item(3), 3)
                                .Results.Rows(i).Item(2) = Math.Round(.Results.Rows(i).Item(2), 3)
                            Else 'if no data points were found the use the repeated avgerage
                                ' When nothing was kept, j is one past the last Data row, so j - 1
                                ' is that last row, and its raw, unnormalised value fills the
                                ' average, min and max. An empty Data table makes j - 1 equal -1,
                                ' and the exception is caught and reported.
                                .Results.Rows(i).Item(1) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)
                                .Results.Rows(i).Item(max + 1) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)


                                .Results.Rows(i).Item(4) = 0
                                .Results.Rows(i).Item(5) = 0
                                .Results.Rows(i).Item(3) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)
                                .Results.Rows(i).Item(2) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)

                            End If
                            ' The ratios need a nonzero average; otherwise columns 6 and 7 get the
                            ' last row's raw value rounded to 2 decimals.
                            If .Results.Rows(i).Item(1) <> 0 Then
                                .Results.Rows(i).Item(6) = Math.Round(.Results.Rows(i).Item(5) / .Results.Rows(i).Item(1), 5)
                                'covar
                                .Results.Rows(i).Item(7) = Math.Round(.Results.Rows(i).Item(4) / .Results.Rows(i).Item(1), 3)
                            Else
                                .Results.Rows(i).Item(6) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)
                                .Results.Rows(i).Item(7) = Math.Round(.Data.Rows(j - 1).Item(i + StrtCol), 2)
                            End If
                        Next
                End Select
            End With
        Catch ex As Exception
            ExceptionHandler("CalcStatsNoFormat", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Only the first character of sDelim counts, and an empty delimiter means a space. For
    ''' example, "a,b,c" with "," returns "a" and leaves "b,c" in sLine. With no delimiter present,
    ''' the whole line is returned and sLine becomes empty.
    ''' </summary>
    Public Function ParseNext(ByRef sLine As String, ByVal sDelim As String) As String
        'finds the next data item and returns it
        Dim sChar As String
        Dim Position As Short
        Dim locStrA As String, locStrB As String

        If sDelim = "" Then
            sChar = " "
        Else
            sChar = Left$(sDelim, 1)
        End If
        Position = InStr(sLine, sChar)
        If Position Then
            locStrA = Left$(sLine, Position - 1)
            locStrB = Right(sLine, Len(sLine) - Position)

        Else
            locStrA = sLine
            locStrB = ""

        End If
        sLine = locStrB
        ParseNext = locStrA

    End Function
    ''' <summary>
    ''' For "Constant" or an unknown key it returns early, leaving VItemCol untouched and unsorted.
    ''' .NET tests list result names from 0, while other tests are read late-bound from 1 to count.
    ''' A name is added when (HeadResult And AddNormal) Or (SystemResult And AddStatic). The list is
    ''' sorted even after a caught exception.
    ''' </summary>
    Public Sub FillResultValueItems(ByRef VItemCol As ArrayList, ByRef TestKey As String, ByVal AddStatic As Boolean, ByVal AddNormal As Boolean)
        Dim i As Short
        Dim locTest As clsQSTTestNET
        Dim locResname As ResultName
        Dim locParams As Object
        Dim locParam As ResultName
        If TestKey = "Constant" Then Return
        If qst.QuasiParameters.TestListLegacy.ContainsKey(TestKey) = False Then Return
        If qst.QuasiParameters.TestListLegacy.Item(TestKey).NETOBJ Then
            locTest = DirectCast(qst.QuasiParameters.TestListLegacy.Item(TestKey).TestPtr, clsQSTTestNET)
            Try
                VItemCol.Clear()
                If locTest.colResultNames.Count > 0 Then
                    For i = 0 To locTest.colResultNames.Count - 1
                        locResname = locTest.colResultNames.Item(i)
                        If locResname.HeadResult And AddNormal Or locResname.SystemResult And AddStatic Then VItemCol.Add(locResname.ResultID)
                    Next
                End If
            Catch ex As Exception
                ExceptionHandler("FillResultValueItems ", ex, ERRModID)
            End Try
        Else
            Try
                locParams = qst.QuasiParameters.TestListLegacy.Item(TestKey).TestPtr
                With VItemCol
                    .Clear()
                    If locParams.colResultNames.count > 0 Then
                        For i = 1 To locParams.colResultNames.count
                            locParam = locParams.colResultNames.item(i)
                            If locParam.HeadResult And AddNormal Or locParam.SystemResult And AddStatic Then .Add(locParam.ResultID)
                        Next
                    End If
                End With
            Catch ex As Exception
                ExceptionHandler("FillResultValueItems ", ex, ERRModID)
            End Try
        End If
        VItemCol.Sort()
    End Sub
    ''' <summary>
    ''' Builds the new rows in a clone first and then replaces dt's rows. The result is a blank
    ''' first row followed by every test that has a TestPtr and a TestID different from
    ''' ExcludeTestID, shown as "TestID.UserName" and sorted by that column. dt needs two columns
    ''' that accept strings.
    ''' </summary>
    Public Sub FillTestValueItems(ByRef dt As DataTable, ByRef ExcludeTestID As String)
        Dim i As Short
        Dim locTest As TestShell
        Dim locDt As DataTable
        Dim locRowArr() As DataRow
        Dim locRcnt As Integer

        Try
            locDt = dt.Clone
            With locDt.Rows
                .Clear()
                .Add(New String() {"", ""})
                For i = 0 To qst.QuasiParameters.TestListLegacy.Count - 1
                    locTest = qst.QuasiParameters.TestListLegacy.Values.Item(i)
                    If Not locTest.TestID = ExcludeTestID And Not locTest.TestPtr Is Nothing Then
                        .Add(New String() {locTest.Key, locTest.TestID & "." & locTest.UserName})
                    End If
                Next
            End With
            dt.Rows.Clear()

            ' Sorting the clone keeps the blank entry first, since an empty string sorts before
            ' any name.
            locRowArr = locDt.Select(Nothing, dt.Columns(1).ColumnName & " ASC")


            For locRcnt = 0 To UBound(locRowArr)
                dt.Rows.Add(locRowArr(locRcnt).ItemArray)
            Next
        Catch ex As Exception
            ExceptionHandler("FillTestValueItems ", ex, ERRModID)
        End Try
    End Sub
    ''' <summary>
    ''' Column V has the enum's underlying type and D holds the member name. For example,
    ''' PulserModes gives rows (0, "eReset") through (8, "eRampTest"). cmbbox is late-bound, so any
    ''' control with DataSource, DisplayMember and ValueMember works.
    ''' </summary>
    Public Sub CreateEnumDSource(ByVal dd As Type, ByRef cmbbox As Object)
        Dim tb As New DataTable
        tb.Columns.Add("V", System.Enum.GetUnderlyingType(dd))
        tb.Columns.Add("D", GetType(String))
        Dim EnumValue As Object
        For Each EnumValue In System.Enum.GetValues(dd)
            tb.Rows.Add(EnumValue, EnumValue.ToString)
        Next
        cmbbox.DataSource = tb
        cmbbox.DisplayMember = "D"
        cmbbox.ValueMember = "V"
    End Sub

    ''' <summary>
    ''' HLS components use the 0 to 240 scale and RGB components 0 to 255. UNDEFINED is hue 160,
    ''' given to greys, where hue has no meaning.
    ''' </summary>
    Private Const HLSMAX As UShort = 240
    Private Const RGBMAX As UShort = 255
    Private Const UNDEFINED As UShort = (HLSMAX * 2 / 3)
    ''' <summary>
    ''' Input packs R in bits 0 to 7, G in bits 8 to 15 and B in bits 16 to 23, the layout RGB()
    ''' produces. Output packs H &lt;&lt; 16, L &lt;&lt; 8 and S. For example, pure red (R 255)
    ''' gives L = (255*240 + 255)/510 = 120.5, rounded to 120, S = 240 and H = 0.
    ''' </summary>
    Public Function RGBtoHLS(ByVal lRGBColor As UInteger) As UInteger
        Dim R, G, B As UShort
        Dim H, L, S As UShort
        Dim cMax, cMin As Byte
        Dim Rdelta, Gdelta, Bdelta As UShort

        R = lRGBColor And &HFFS
        G = (lRGBColor >> 8) And &HFFS
        B = (lRGBColor >> HASBEPIN) And &HFFS

        cMax = Math.Max(Math.Max(R, G), B)
        cMin = Math.Min(Math.Min(R, G), B)
        ' Adding RGBMAX before dividing by 2*RGBMAX rounds the lightness instead of truncating it.
        L = CUShort((((CInt(cMax) + cMin) * HLSMAX) + RGBMAX) / (2 * RGBMAX))

        If cMax = cMin Then
            S = 0
            H = UNDEFINED
        Else
            If L <= (HLSMAX / 2) Then
                S = ((((cMax - cMin) * HLSMAX) + ((cMax + cMin) / 2)) / (cMax + cMin))
            Else
                S = CUShort((((cMax - cMin) * HLSMAX) + ((2 * RGBMAX - cMax - cMin) / 2)) / (2 * RGBMAX - cMax - cMin))
            End If

            ' Each delta is how far that component sits below the maximum, in sixths of the hue
            ' circle. The hue is taken from the deltas of the other two components.
            Rdelta = CUShort(((((cMax - R) * (HLSMAX / 6)) + ((cMax - cMin) / 2)) / (cMax - cMin)))
            Gdelta = CUShort(((((cMax - G) * (HLSMAX / 6)) + ((cMax - cMin) / 2)) / (cMax - cMin)))
            Bdelta = CUShort(((((cMax - B) * (HLSMAX / 6)) + ((cMax - cMin) / 2)) / (cMax - cMin)))

            If R = cMax Then
                H = CUShort((CInt(Bdelta) - Gdelta + HLSMAX) Mod HLSMAX)
            Else
                If G = cMax Then
                    H = CUShort((HLSMAX / 3) + Rdelta - Bdelta)
                Else
                    H = CUShort((2 * HLSMAX / 3) + Gdelta - Rdelta)
                End If
            End If

            If H < 0 Then H = H + HLSMAX
            If H > HLSMAX Then H = H - HLSMAX

        End If

        RGBtoHLS = CULng(H) << HASBEPIN Or (L << 8) Or S
        Return RGBtoHLS
    End Function

    ''' <summary>
    ''' Returns one component on the HLS scale from the two magic values. It rises from n1 to n2 for
    ''' hue below 40, holds n2 below 120, falls back below 160 and is n1 otherwise. A Byte hue
    ''' cannot be negative, so only the upper clamp to 240 has effect.
    ''' </summary>
    Public Function HueToRGB(ByVal n1 As Byte, ByVal n2 As Byte, ByVal hue As Byte) As UInteger
        'Range check:
        If hue < 0 Then
            hue = 0
        End If
        If hue > HLSMAX Then
            hue = HLSMAX
        End If

        'Return r,g, or b value from this tridrant
        If hue < (HLSMAX / 6) Then
            Return CUInt(n1 + ((((CInt(n2) - n1) * hue) + (HLSMAX / 12)) / (HLSMAX / 6)))
        End If
        If hue < (HLSMAX / 2) Then
            Return n2
        End If
        If hue < ((HLSMAX * 2 / 3)) Then
            Return CUInt(n1 + ((((CInt(n2) - n1) * (((HLSMAX * 2 / 3)) - hue)) + (HLSMAX / 12)) / (HLSMAX / 6)))
        Else
            Return n1
        End If
    End Function

    ''' <summary>
    ''' Inverse of RGBtoHLS. Saturation 0 gives a grey with LUM * 255/240 on every channel, so LUM
    ''' 240 is white. For red (H 0, L 120, S 240), Magic2 is 240 and Magic1 is 0; R comes out as
    ''' 255.5, rounded to 256 and clamped to 255, while G and B are 0, giving RGB(255, 0, 0).
    ''' </summary>
    Public Function HLStoRGB(ByVal hue As Byte, ByVal LUM As Byte, ByVal sat As Byte) As UInteger

        Dim Magic2, Magic1, R, G, B As UShort

        If sat = 0 Then
            R = CUShort((LUM * RGBMAX) / HLSMAX)
            G = R
            B = R

        Else

            If LUM <= (HLSMAX / 2) Then
                Magic2 = CType((((LUM * (HLSMAX + sat)) + (HLSMAX / 2)) / HLSMAX), UShort)
            Else
                Magic2 = CType(CInt(LUM) + sat - ((CInt(LUM) * sat) + (HLSMAX / 2)) / HLSMAX, UShort)
            End If

            Magic1 = CUShort(2 * LUM - Magic2)
            ' Red and blue sample the hue a third of the circle (80) ahead of and behind green.
            ' Adding HLSMAX before Mod keeps blue's offset from going negative.
            R = CType(((HueToRGB(CType(Magic1, Byte), CType(Magic2, Byte), CByte((hue + (HLSMAX / 3)) Mod HLSMAX)) * RGBMAX) + (HLSMAX / 2)) / HLSMAX, UShort)
            G = CType(((HueToRGB(CType(Magic1, Byte), CType(Magic2, Byte), CByte(hue And &HFF)) * RGBMAX) + (HLSMAX / 2)) / HLSMAX, UShort)
            B = CType(((HueToRGB(CType(Magic1, Byte), CType(Magic2, Byte), CByte((hue - (HLSMAX / 3) + HLSMAX) Mod HLSMAX)) * RGBMAX) + (HLSMAX / 2)) / HLSMAX, UShort)

            If R > RGBMAX Then R = RGBMAX
            If G > RGBMAX Then G = RGBMAX
            If B > RGBMAX Then B = RGBMAX

        End If
        Return RGB(R, G, B)

    End Function


    ''' <summary>
    ''' The custom parameter FourptMode picks the method. Mode 2 takes the series resistance from
    ''' the Contact Resistance parameter (0 if unset) and returns the set bias corrected by
    ''' OpampVAdjCoef/RRef. Mode 1 measures directly with the mux at rddown, then restores the mux
    ''' and reports zero series resistance. Any other mode returns the same computed bias with the
    ''' pulser's ROut as series resistance.
    ''' </summary>
    Public Function MeasureVBias(ByVal CurChan As Short, ByVal AVG As Short, ByRef Rconst As Single) As Single
        Select Case DefaultParamSet.GetCustomParamInteger(myParams.FourptMode)
            Case 2 ' "2 Two Point Measurement"
                Dim conRes As Object = DefaultParamSet.GetCurrentValue(myParams.ContactR)
                If conRes Is Nothing Then
                    Rconst = 0
                Else
                    Rconst = CSng(conRes)
                End If
                Return qst.QSTHardware.GetBias(CurChan) - Pulsers(CurChan).OpampVAdjCoef() / Pulsers(CurChan).RRef()
            Case 1 'Mr2 measurements
                Dim orgmuxaddr As Short
                orgmuxaddr = qst.Barx2G3Parameters.MuxAddr()
                qst.Barx2G3Parameters.MuxAddr() = MUXCOMBO.rddown
                MeasureVBias = 1000 * qst.QSTHardware.HReadLoGain(CurChan, AVG, 0)
                qst.Barx2G3Parameters.MuxAddr() = orgmuxaddr
                Rconst = 0
                Return MeasureVBias
            Case Else  'Default case Bias value
                Rconst = Pulsers(CurChan).ROut()
                Return qst.QSTHardware.GetBias(CurChan) - Pulsers(CurChan).OpampVAdjCoef() / Pulsers(CurChan).RRef()
        End Select
    End Function

    ''' <summary>
    ''' "-" stands for Nothing; any other text is converted to tt at run time. This matches
    ''' DisplayNullable, which writes "-" for Nothing.
    ''' </summary>
    Public Sub AssignNullable(Of T)(ByVal p1 As String, ByRef value As T, tt As Type)
        If p1 = "-" Then
            value = Nothing
        Else
            value = CTypeDynamic(p1, tt)
        End If
    End Sub

    Public Function DisplayNullable(tt As Object) As String
        If tt Is Nothing Then Return "-" Else Return tt.ToString
    End Function

    ''' <summary>
    ''' Nothing becomes the unquoted SQL keyword NULL; any other value is its ToString text.
    ''' </summary>
    Public Function NullableToSQLString(v As Object) As String
        If v Is Nothing Then Return "NULL" Else Return v.ToString
    End Function

    Public Function NullableToDB(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value Else Return v.ToString
    End Function

    ''' <summary>
    ''' DBNull becomes Nothing; any other value is converted to its own runtime type and then
    ''' assigned to T.
    ''' </summary>
    Public Sub NullableFromDB(Of T)(ByVal FromVar As Object, ByRef ToVar As T)
        If IsDBNull(FromVar) Then
            ToVar = Nothing
        Else
            ToVar = CTypeDynamic(FromVar, FromVar.GetType)
        End If
    End Sub

    ''' <summary>
    ''' A value type, so the channel routines take it ByRef to keep what they save. SaveBias stays
    ''' Nothing until Initialize is called, and it then holds the two DAC values of the pair.
    ''' </summary>
    Public Structure AuxSaveStruct
        Public Channel As Channels
        Public AuxVoltage As Single
        Public SavedELGSelect As Quasi97.cls2xBarG3.eELGPins
        Public SaveBias() As Single
        Public BiasON As Boolean
        Public SavedBiasRange As Quasi97.cls2xBarG3.EAuxMode
        Public BiasOnRead As Short
        Public auxChan As Quasi97.cls2xBarG3.eDACCHAN
        Public AuxChanNot As Short
        Public NeedAuxBiasReset As Boolean
        Public MuxAddr As Short
        Public Sub Initialize()
            ' Bound 1 gives exactly indexes 0 and 1, the two members of the DAC pair.
            ReDim SaveBias(1)
        End Sub

    End Structure

    ''' <summary>
    ''' Byte mux codes that ProperMuxAddr and MeasureVBias write to MuxAddr; each two-point and
    ''' four-point routing has its own code.
    ''' </summary>
    Public Enum MUXCOMBO As Byte
        TSTREF = 1
        TSTREFpGND = &HF1
        TSTREFnGND = &HF0
        rd2pt = &HF7
        rdup = &H32
        rddown = &H54
        DFH2PT = &HFC
        DFH4PT = &H99
        ELGA2PT = &HFD
        ELGA4PT = &HBA
        ELGB2PT = &HFE
        ELGb4PT = &HDB
        iso = &HF8
        GND = &HFF
        ELGC4PT = &H66
        ELGC2PT = &H7F
    End Enum
#End Region
End Module
