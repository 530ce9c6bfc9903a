Imports Quasi97
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<Guid("61723339-5867-4DD4-8855-A22933666650")> _
Partial Public Class clsPulser

#Region "private constants and variables"
    ''' <summary>
    ''' Prefix passed to ExceptionHandler along with the failing method's name, so logged errors
    ''' show which class raised them.
    ''' </summary>
    Private Const errModID = "clsPulser: "

    Private Const DACWIDTH As Int16 = 12, ADCWIDTH As Int16 = 12
    ''' <summary>
    ''' Host application object. Every method that reaches QSTHardware or Barx2G3Parameters
    ''' dereferences it, and only the CurrentSenseMode setter checks it for Nothing first.
    ''' </summary>
    Friend QST As Quasi97.Application

    ''' <summary>
    ''' Table of supported boards, one row each. Column 0 holds the board ID string matched against
    ''' the EEPROM BRDID field, and column 1 holds the name DeviceName returns. New fills a single
    ''' row.
    ''' </summary>
    Private BRDIDs(,) As String
#End Region
#Region "registers access and enums"
    ''' <summary>
    ''' Set by Initialize from the scan, power and bus checks. VerifyPower and InitializeBus skip
    ''' hardware access while it is False, and VerifyPower clears it when the user answers anything
    ''' but Retry.
    ''' </summary>
    Private mvarPresent As Boolean
    ''' <summary>
    ''' Base of the board's register window. Every Regs member is an offset added to it, while
    ''' DEFUSB addresses are used as they stand.
    ''' </summary>
    Private mvarBaseAddr As UInt16

    'defined by the low level protocol
    Private Enum Regs As UInt16
        ''' <summary>
        ''' DACPhase0 to DACPhase3 and DACSawMin to DACSawMax must stay consecutive, because
        ''' SetPhasePattern and SetSAWPattern add a loop index to the first of each group.
        ''' PhaseWidth and TestMode on newer boards also write the register one below PulseWdth.
        ''' </summary>
        tCTRL = 0
        tStart = 1
        eDirectDAC = 2
        Repeatlsb = 3
        Repeatmsb = 4
        DACSawMin = 5
        DACSawMax = 6
        DACSawstep = 7
        DACPhase0 = 8
        DACPhase1 = 9
        DACPhase2 = 10
        DACPhase3 = 11
        CycleCntLSB = 12
        CycleCntMSB = 13
        PulseWdth = 20
        DACCOMP = 34
        DACCOMP2 = 35
        PosTR_CTR_LS = 37
        PosTR_CTRmS = 38
        NegTR_CTR_LS = 39
        negTR_CTRmS = 40
        ErrLocSelect = 41
        TRErrRB = 42
        numerrors = 43
        CompGatePort = 44
        TestWidthCTRL = 45
        VGAPort = 46
        FirmwareRev = 47
        ReadPulseWidth = 48
        PausePulseWidth = 49
        ResetPulseWidth = 50
        CompClockPosition = 51
        TST_6PH_POS_LS = 52
        TST_6PH_POS_MS = 53
        TST_6PH_NEG_LS = 54
        TST_6PH_NEG_MS = 55
    End Enum

    ''' <summary>
    ''' Masks inside tCTRL. The four DACSeqMode bits hold the test mode, and TestMode clears them
    ''' together with CompInit (mask &amp;H40F) before writing a new mode.
    ''' </summary>
    Private Enum tCtrl_ As UInt16
        DACSeqMode = 15
        QSTBiasSource = 256 '0 for breakout box connected
        CompInit = 1024
        CLKDivider = &HF0
        PLSWIDTH = &HFFFF
        SixEightPhaseMode = 2048
        HighInitState = 64 'initial state is 3.3V
        RangeSwitch = 128
    End Enum

    ''' <summary>
    ''' testStart launches a sequence, tRunning is polled by CheckRunStatus in the higher modes, and
    ''' tInitThresh is optionally set by StartSequenceNew.
    ''' </summary>
    Private Enum tStart_ As UInt16
        testStart = 1
        tContineous = 2
        tRunning = 4
        tInitThresh = 8
    End Enum

    Friend Enum MUXCOMBO As Short
        TSTREF = 1
        TSTREFpGND = 241
        TSTREFnGND = 240
        rd2pt = &HF0 + 7
        rdup = 2 + 48
        rddown = 4 + 16 + 64
        DFH2PT = 252
        DFH4PT = 153
        ELGA2PT = 253
        ELGA4PT = 186
        ELGB2PT = 254
        ELGb4PT = 219
        iso = 248
        GND = 255
        ELGC4PT = &H7F And &HE6
        ELGC2PT = 127
    End Enum
    ''' <summary>
    ''' Absolute addresses used without mvarBaseAddr: BUSTEST0 and BUSTEST1 for VerifyBus, CONT0 for
    ''' power control, and STAT2xMB16 for the configuration jumper check.
    ''' </summary>
    Private Enum DEFUSB As UInt16
        FIRMWARE = &HF001
        BUSTEST0 = &HF002
        BUSTEST1 = &HF003
        STAT2xMB16 = &HF004
        CONT0 = &HF005
    End Enum
    ''' <summary>
    ''' Bits of CONT0. VerifyPower waits on PWR_ON and expects PWR_Drop to be set as well;
    ''' InitializeBus sets PWR_Drop.
    ''' </summary>
    Private Enum CONT0_ As UInt16
        LED_R = &H1
        LED_G = &H2
        LED1 = &H4
        LED2 = &H8
        LED3 = &H10
        BUFF_CSn = &H100
        GPIO_OEn = &H200
        GPIO916_DIR = &H400
        MSTR_SLV = &H800
        PWR_Drop = &H4000
        PWR_ON = &H8000
    End Enum

    Private Enum STAT2xMB16_ As UInt16
        CNFG = &HF
        MSTR_SLV = &H10
        BUFF_DIR = &H20
        BUFF_CSn = &H40
        GPIO_OEn = &H80
        GPIO815_DRI = &H100
        POWERBIT = &H1000
    End Enum
    ''' <summary>
    ''' Register numbers passed to QST.Barx2G3Parameters.SetRegBits; within this class,
    ''' CurrentSenseMode writes acch.
    ''' </summary>
    Private Enum G3REGS As Short
        STATUSREG = &H8
        SOFTRESET = &HE
        'I2C register addresses
        I2CEE = &H18
        WRHD0 = &H19
        WRHD1 = &H1A
        ADCREG = &H1B
        VCLAMPDAC = &H28
        DACa = &H29
        DACb = &H2A
        DACc = &H2B
        DACd = &H2C
        DACALL = &H2D
        DCMEAS = &H38
        dfh = &H39
        ELG1REG = &H3A
        iso = &H3C
        acch = &H3D
        adcctrl = &H3E

        'BPC registers
        PAGEADDRESS = &HF
        INT6xCONFIG = &H58
        INT6xSTATUS = &H59
        INT6xTESTENABLE = &H5A

        'BPs registers
        BiasPulseConfig = &H48
        BiasPulseStatus = &H49
        BiasPulseOnTime = &H4A
        BiasPulseOffTime = &H4B
        BiasPulseCycleCNT = &H4C
        BiasPulseSTART = &H4D
    End Enum

    Private Enum G3REGBITS As Short
        STAT_PWR = &H8000S   'power ok bit
        STAT_WRFLT0 = &H2000  'write feedback tap 0 fault
        STAT_WRFLT1 = &H4000  'write feedback tap 1 fault
        STAT_CABLE1 = &H1000  'cable 1 engaged
        STAT_CABLE2 = &H800   'cable 2 engaged
        STAT_INDEXt = &H400   'index read press
        STAT_INDEXB = &H200   'index write press
        STAT_CLAMP1 = &H100   'overvoltage state of clamp 1
        STAT_CLAMP2 = &H80    'overvoltage state of clamp 2
        STAT_INTADDR = &H7    'internal address pins

        VCLMP_SEL = &H300 'between 00 and 11 indicates a clamp to enable
        VCLMP_MASK = &HFF

        DCMEAS_MUX = &HFF 'dc measurement mux
        DCMEAS_GAIN = &HF00 'dc Measurement gain
        DCMEAS_G3BAware = &H8000S 'makes the write gate for preamp follow the switch output

        'dfh
        DFH_VOLTMODE = &H1    'voltage measurement mode
        dfh_currentout = &H2   'push out current
        DFH_VOLTAGEOUT = &H4   'force a voltage on the lead
        DFH_DYNWRITEGATE = &H8     'write gate op amp valid
        dfh_gainctrl = &H10   'gain control
        DFH_SENSOR1K = &H20   'I sense accuracy enhancement bit
        DFH_REFLOADOff = &H40   'reference load control bit
        DFH_SOURCEOUT = &H80   'activates the source for transistor tests or load for VBE scan
        DFH_NRETURNGROUND = &H200  'return through diag
        DFH_SWITCHCONSTANTFAST = &H1000    'fast rise/fall of switch constant control
        DFH_CLMP_EN = &H2000   'damping control on dfh output

        'elg1
        ELG_VOLTMODE = &H1    'voltage measurement mode
        elg_CURRENTOUT = &H2   'push out current
        elg_VOLTAGEOUT = &H4   'force a voltage on the lead
        ELG_DYNWRITEGATE = &H8     'write gate op amp valid
        ELG_GAINCTRL = &H10   'gain control
        ELG_SENSOR1K = &H20   'I sense accuracy enhancement bit
        elg_refloadoff = &H40 'reference load control bit
        ELG_1SOURCEOUT = &H80   'activates the source for transistor tests or load for VBE scan
        ELG_2SOURCEOUT = &H100  'elg tap2 source out control OUT
        ELG_NRETURNGROUND = &H200  'return through diag

        ELG_FloatRetA = &H200  'return through diag
        ELG_FloatRetb = &H400  'return through diode front
        ELG_FloatRetc = &H800  'return to back of diode like a drain
        ELG_3SourceOUt = &H1000 'elg tap 3 source out control OUT
        ELG_CLMP_EN = &H2000   'damping control on dfh output
        ELG_AUXB_ON = &H4000   'activates the aux B pins
        ELG_AUXB_out = &H8000S  'auxiliary B pin function selection
        ElG_AUXB = &HC000S

        ELG_SWITCHCONSTANTFAST = &H1000 'fast rise/fall of switch constant control

        'iso
        ISO_MEASPT = &H7 'measurement point selection
        iso_DFHGND = &H8   'ground the dfh
        ISO_SHLDGND = &H10  'ground the ELG SHIELD
        ISO_ELG3GND = &H10  'ground the ELG SHIELD
        ISO_ELG1GND = &H20   'ground ELG lead x
        ISO_ELG2GND = &H40   'ground ELG lead x
        ISO_WRGNDDN = &H80   'common down gate strobe for all preamps
        ISO_WRGNDUP = &H100  'common upgate strobe for all preamps
        ISO_AUXSENSE = &H600  'upper aux sense selection
        ISO_GND_A6 = &H800
        ISO_TST2V = &H1000
        ISO_TST200mV = &H2000
        ISO_TST20mV = &H4000
        ISO_HGA_nBar_CLMP = &H8000S 'makes the write gate for preamp follow the switch output

        'acch
        ACCH_CHSEL = &H1   'amp channel selection
        ACCH_nRDENABLE = &H2  'enable for the AC ch gate signals
        ACCH_RnWCH0 = &H4 'these two bits control the read/write
        ACCH_RnWCH1 = &H8
        ACCH_g1 = &H10   'guard 1
        ACCH_G2 = &H20   'guard 2
        ACCH_P1L = &H40    'probe one lift config 0=1lift 1=lift all
        ACCH_P2L = &H80   'probe two lift 0==1lift 1=all lift
        ACCH_HD0ENAB = &H100
        ACCH_HD1ENAB = &H200
        ACCH_HDBOTHENAB = &H300

        ACCH_BIAS = &H400
        ACCH_DIAG = &H800
        ACCH_GRDEN = &H1000
        ACCH_USEELGFORREAD = &H2000
        ACCH_ACSTATIC = &H4000

        ACCH_ADCchnum = &H8000S

        'adcctrl
        ADC_AVG = &HFF   '2^ADC_AVG=number of avgs

        'bpc regs
        INT6XCONFIG_INTSEL = &H7
        int6xSTATUS_POWER = &H3F
        INT6xSTATUS_SNS = &HC0
        INT6xTESTEN_5S = &H3F
        int6xTESTEN_RW = &H3F00
        int6xTESTEN_WRDIS = &H4000
        int6xTESTEN_WREN = &H8000S

        'bps regs
        bpc_powerMon = 4
        bps_powerMonFB = 16

    End Enum

    Private Enum VGAPort_ As UInt16
        CompVGA = &H3
    End Enum
    Private Enum CompGatePort_ As UInt16
        CMPSize = &HFF
        CMPPos = &HFF00
    End Enum
    Private Enum TestWidthCTRL_ As UInt16
        MEAS_W = &HFF
        CLK_POS = &HFF00
    End Enum

    ''' <summary>
    ''' Values written into the four-bit DACSeqMode field. FourPhaseTest is pinned to 7, so
    ''' StepLadder is 8 and SixEightPhaseTest is 9, and CheckRunStatus treats every mode above 6 as
    ''' one that reports through tRunning.
    ''' </summary>
    Private Enum TstMode As Short
        PwrOnRst
        StaticDac
        SawDac
        TwoPhase
        FourPhase
        FourPhaseTest = 7
        StepLadder
        SixEightPhaseTest
    End Enum

    ''' <summary>
    ''' Order of the three words in each error record that LoadTestResults reads from TRErrRB.
    ''' </summary>
    Private Enum ErrRBRecord As UInt16
        ErrPosLS = 0
        ErrPosMS
        ErrType
    End Enum

    Private Enum ADC
        ADCa = 0
        ADCb = 1
    End Enum

    'these definitions have to map to the defrec in the real board info!!
    Private Enum EEi2cFields As Short
        ''' <summary>
        ''' InitEEPROM adds one item per member in enum order, so each member's numeric value is the
        ''' field index passed to EEGetField.
        ''' </summary>
        BRDID = 0
        CRCField
        BRDSN
        brdRev
        brdCH
    End Enum
    ''' <summary>
    ''' Same index rule as the I2C fields. Comparator conversions add CompGainSelecT (0 to 3) to
    ''' Compoffs0, compgain0, CompOffs1Res2 and CompGain1Res2, so each of those four groups must
    ''' keep four consecutive members.
    ''' </summary>
    Friend Enum EEspiFields As Short
        BRDID = 0
        CRCField
        DacOFFS
        DACGAIN
        Compoffs0
        CompOffs1
        CompOffs2
        CompOffs3
        ADCBRefRes
        ROutRes
        QSTBOffs
        MechRLYDelay
        compgain0
        CompGain1
        CompGain2
        CompGain3
        ADCBRefRes2
        AutoCalVals
        QSTBOffsRes2
        CompOffs1Res2
        CompOffs2Res2
        CompOffs5Res2
        CompOffs10Res2
        CompGain1Res2
        CompGain2Res2
        CompGain5Res2
        CompGain10Res2
        OpAmpVDepCoef1
        OpAmpVDepCoef2
        DacOffset2
    End Enum

#End Region

#Region "private events / properites"
    ''' <summary>
    ''' Declared WithEvents so root_PopHDWMessage can relay hardware messages. New and Initialize
    ''' replace it with a fresh clsRootCOM, and ShutDownDevice sets it to Nothing.
    ''' </summary>
    Public WithEvents Root As clsRootCOM

    ''' <summary>
    ''' Last width accepted by PhaseWidth after quantization. TestMode writes it back to hardware
    ''' when leaving the static modes.
    ''' </summary>
    Private mvarPhaseWidth As Single
    ''' <summary>
    ''' Repeat count as the hardware will run it, cached by Repeatitions.
    ''' </summary>
    Private mvarRepeatNum As Single

    ''' <summary>
    ''' True when the first character of FABRev is C or later. It chooses the 24-bit, 200-per-unit
    ''' width encoding over the 16-bit, 50-per-unit one, and the limits reported by MinPulseWidth
    ''' and MaxPulseWidth.
    ''' </summary>
    Private gen2board As Boolean

    ''' <summary>
    ''' I2C EEPROM image holding the board ID, serial, revision and channel fields.
    ''' </summary>
    Public EEI2C As EEPROM

    ''' <summary>
    ''' SPI EEPROM image holding DAC, comparator and measurement calibration. Its fields are text,
    ''' parsed with Single.Parse or Val wherever a conversion needs them.
    ''' </summary>
    Public EESPI As EEPROM
    Public NumberOfChannels As Short

    ''' <summary>
    ''' Row index into BRDIDs, set by the ID match in Initialize and clamped to the last row when no
    ''' ID matched.
    ''' </summary>
    Public BoardType As Short
    ''' <summary>
    ''' Backing flag for CurrentSenseMode; the getter returns only this flag, not hardware state.
    ''' </summary>
    Private mvarCSM As Boolean
    Public LogADC As Boolean

    Event UpdateUserFeedback(ByRef laststatus As String, ByRef prg As Single)
    ''' <summary>
    ''' Selects whether CurrentSenseMode also drives acch bit 2 and whether MeasChannel reports
    ''' AssignedChannel or 0.
    ''' </summary>
    Public PulserSplitterON As Boolean

    Public AssignedChannel As Short

    ''' <summary>
    ''' When nonzero, the MeasWidth, CompAvg and CompStart setters return without writing.
    ''' </summary>
    Property ValidateOption() As Short = 0

    ''' <summary>
    ''' Bias as read back after the last DirectDAC write by SetVBias; HeadConnected puts it back
    ''' when the head is reconnected.
    ''' </summary>
    Private lastVBias As Single
    ''' <summary>
    ''' While False, DirectDAC writes are dropped and SetVBias leaves lastVBias alone. New starts it
    ''' True.
    ''' </summary>
    Private mvarHeadConnected As Boolean

#End Region

    ''' <summary>
    ''' Channel for host-side reads: the assigned channel when the splitter is on, channel 0
    ''' otherwise.
    ''' </summary>
    <ComVisible(False)> _
    ReadOnly Property MeasChannel() As Int16
        Get
            If PulserSplitterON Then
                MeasChannel = AssignedChannel
            Else
                MeasChannel = 0
            End If
        End Get
    End Property

    Function FirmwareRevision() As UInt16
        ' Reads the whole 16-bit firmware revision register.
        FirmwareRevision = Root.GetRegB(mvarBaseAddr + Regs.FirmwareRev, &HFFFF)
    End Function

    ''' <summary>
    ''' Each counter is 32 bits split over two 16-bit registers, with the MS word scaled by 65536,
    ''' so lsw 5 and mssw 2 give 131077.
    ''' </summary>
    Sub LoadTransitionCounters(ByRef PosTrans As Integer, ByRef NegTrans As Integer)
        Dim lsw As UInt16, mssw As UInt16
        lsw = Root.GetRegWord(mvarBaseAddr + Regs.PosTR_CTR_LS)
        mssw = Root.GetRegWord(mvarBaseAddr + Regs.PosTR_CTRmS)
        PosTrans = ((mssw * (&H10000)) + lsw)

        lsw = Root.GetRegWord(mvarBaseAddr + Regs.NegTR_CTR_LS)
        mssw = Root.GetRegWord(mvarBaseAddr + Regs.negTR_CTRmS)
        NegTrans = ((mssw * (&H10000)) + lsw)
    End Sub
    ''' <summary>
    ''' Same assembly as LoadTransitionCounters, but from the six/eight-phase test counters.
    ''' </summary>
    Sub LoadTransitionCounters6ph(ByRef PosTrans As Integer, ByRef NegTrans As Integer)
        Dim lsw As UInt16, mssw As UInt16
        lsw = Root.GetRegWord(mvarBaseAddr + Regs.TST_6PH_POS_LS)
        mssw = Root.GetRegWord(mvarBaseAddr + Regs.TST_6PH_POS_MS)
        PosTrans = ((mssw * (&H10000)) + lsw)

        lsw = Root.GetRegWord(mvarBaseAddr + Regs.TST_6PH_NEG_LS)
        mssw = Root.GetRegWord(mvarBaseAddr + Regs.TST_6PH_NEG_MS)
        NegTrans = ((mssw * (&H10000)) + lsw)
    End Sub

    Function LoadTestResults(ByRef ResultAr(,) As Integer) As Short
        '    [ErrPosLS] Position of the first error (bits[15:0])(R)
        '   If the average number of cycles is greater than one,
        '   the error position returns -1 in the event of a failure.
        '    [ErrPosMS] Position of the first error (bits[15:0])(R)
        '    [ErrType] Type of first error (R)
        '    The application writes the location of the specific error to be
        '    retrieved in the error location selection register.

        Dim I As Short
        ' ResultAr gets one row per error, with the error type in column 0 and the position in
        ' column 1.
        Dim byn As Short, numerr As Short
        Dim tmp16kAr() As UInt16
        Try
            ' Number of recorded errors. Zero or less is returned as is and leaves ResultAr as
            ' passed.
            numerr = Root.GetRegB(mvarBaseAddr + Regs.numerrors, &HFFFF)
            If numerr > 0 Then
                ReDim ResultAr(numerr, 1)
                ReDim tmp16kAr(numerr * 3 - 1)
                ' Location 0 is selected before the block read so the readback starts at the first
                ' record.
                Root.SetRegB(mvarBaseAddr + Regs.ErrLocSelect, &HFFFF, 0)
                Root.GetRegBlock(mvarBaseAddr + Regs.TRErrRB, tmp16kAr, 1)
                byn = 0
                For I = 0 To numerr - 1
                    ' Bit 15 of the MS word being set yields -1 in place of a position.
                    If (tmp16kAr(byn + 1) And &H8000) <> 0 Then
                        ResultAr(I, 1) = -1
                    Else
                        ' Position is the LS word plus the low 15 bits of the MS word shifted up
                        ' by 16. Words &H10, &H2, &H3 give position 131088 and type 3.
                        ResultAr(I, 1) = tmp16kAr(byn) + ((tmp16kAr(byn + 1) And &H7FFF) << 16)
                    End If
                    ' Only the low four bits of the third word carry the error type.
                    ResultAr(I, 0) = tmp16kAr(byn + 2) And &HF
                    byn += 3
                Next
            End If
            LoadTestResults = numerr
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "LoadTestResults")
        End Try

    End Function

    ''' <summary>
    ''' Switches the host read path between current sensing through this pulser and voltage bias
    ''' from the host. Both splitter branches run the same steps, except that the splitter branch
    ''' also sets or clears acch bit 2.
    ''' </summary>
    Public Property CurrentSenseMode() As Boolean
        Set(ByVal value As Boolean)
            mvarCSM = value

            If QST Is Nothing Then Return
            With QST.QSTHardware
                ' Field 11 of the preamp EEPROM is parsed as hex so that bit 0 can be cleared for
                ' current sense and set otherwise; it is then written back as hex.
                Dim a As Integer = Integer.Parse(QST.Barx2G3Parameters.PREEprom1.EEGetField(11), Globalization.NumberStyles.HexNumber)
                If PulserSplitterON Then
                    ' Current sense: the host bias path is parked by FastReadHeadGround and
                    ' SafeSwitch, and this board's DAC is zeroed through SetVBias. IBiasMode False
                    ' then clears QSTBiasSource and waits out the relay if the bit changed.
                    If value Then
                        QST.Barx2G3Parameters.SetRegBits(G3REGS.acch, 2, 2)

                        QST.Barx2G3Parameters.SliderType = 2
                        QST.Barx2G3Parameters.MuxAddr = 231
                        QST.Barx2G3Parameters.PREEprom1.EESetField(11, Hex(a And Not 1))

                        QST.Barx2G3Parameters.FastReadHeadGround(True)   'this should set the gates also
                        QST.Barx2G3Parameters.SafeSwitch(2, 0, 4, 0.0#, 0.0#, 0)
                        SetVBias(0.0F, 1)
                        IBiasMode = False
                    Else
                        ' Voltage mode: the host bias is zeroed before switching, then
                        ' QSTBiasSource is set, and finally the read-ground bit for index 0 is set
                        ' in acch.
                        QST.Barx2G3Parameters.SetRegBits(G3REGS.acch, 2, 0)
                        QST.Barx2G3Parameters.SliderType = 0
                        QST.Barx2G3Parameters.MuxAddr = MUXCOMBO.rddown
                        QST.Barx2G3Parameters.PREEprom1.EESetField(11, Hex(a Or 1))

                        .SetBias(QST.QSTHardware.MRChannel, 0.0F)

                        QST.Barx2G3Parameters.SafeSwitch(2, 3, 4, 0.0#, 0.0#, 1)
                        QST.Barx2G3Parameters.FastReadHeadGround(True)
                        IBiasMode = True

                        QST.Barx2G3Parameters.SetRegBits(G3REGS.acch, QST.Barx2G3Parameters.RdGNDBit(0), QST.Barx2G3Parameters.RdGNDBit(0))
                    End If
                Else
                    ' Same sequence as the splitter branch, without the acch bit 2 write.
                    If value Then
                        QST.Barx2G3Parameters.SliderType = 2
                        QST.Barx2G3Parameters.MuxAddr = 231
                        QST.Barx2G3Parameters.PREEprom1.EESetField(11, Hex(a And Not 1))

                        QST.Barx2G3Parameters.FastReadHeadGround(True)   'this should set the gates also
                        QST.Barx2G3Parameters.SafeSwitch(2, 0, 4, 0.0#, 0.0#, 0)
                        SetVBias(0.0F, 1)
                        IBiasMode = False
                    Else
                        QST.Barx2G3Parameters.SliderType = 0
                        QST.Barx2G3Parameters.MuxAddr = MUXCOMBO.rddown
                        QST.Barx2G3Parameters.PREEprom1.EESetField(11, Hex(a Or 1))

                        .SetBias(QST.QSTHardware.MRChannel, 0.0F)

                        QST.Barx2G3Parameters.SafeSwitch(2, 3, 4, 0.0#, 0.0#, 1)
                        QST.Barx2G3Parameters.FastReadHeadGround(True)
                        IBiasMode = True

                        QST.Barx2G3Parameters.SetRegBits(G3REGS.acch, QST.Barx2G3Parameters.RdGNDBit(0), QST.Barx2G3Parameters.RdGNDBit(0))
                    End If
                End If
            End With
        End Set
        Get
            CurrentSenseMode = mvarCSM
        End Get
    End Property

    ''' <summary>
    ''' Compares against the current hardware bit first, so the relay delay from MechRLYDelay
    ''' (parsed as Single and passed to GTimer.Wait) is paid only when the bit actually changes.
    ''' </summary>
    Public Property IBiasMode() As Boolean
        Set(ByVal value As Boolean)
            Dim swst As Boolean
            swst = Not (IBiasMode = value)
            If value Then
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.QSTBiasSource, tCtrl_.QSTBiasSource)
            Else
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.QSTBiasSource, 0)
            End If
            If swst Then
                GTimer.Wait(Single.Parse(EESPI.EEGetField(EEspiFields.MechRLYDelay)))
            End If
        End Set
        Get
            ' Reads QSTBiasSource from tCTRL; any nonzero value counts as True.
            IBiasMode = Not (Root.Item(mvarBaseAddr + Regs.tCTRL, tCtrl_.QSTBiasSource) = 0)
        End Get
    End Property

#Region "EEProm Info"
    ''' <summary>
    ''' Board ID text from the I2C image.
    ''' </summary>
    ReadOnly Property FABNum() As String
        Get
            FABNum = EEI2C.EEGetField(EEi2cFields.BRDID)
        End Get
    End Property
    ReadOnly Property FABRev() As String
        Get
            Dim strx As String
            ' The revision text is passed through ParseNext with "-". Initialize uses the first
            ' character of the result to set gen2board.
            strx = EEI2C.EEGetField(EEi2cFields.brdRev)
            Dim iBase As String = "-"
            ParseNext(strx, iBase)
            FABRev = strx
        End Get
    End Property
    ReadOnly Property BoardCH() As Short
        Get
            ' The channel field is text converted implicitly to Short, so a non-numeric value
            ' throws.
            BoardCH = EEI2C.EEGetField(EEi2cFields.brdCH)
        End Get
    End Property
#End Region

#Region "Board Interface"

    ReadOnly Property BaseAddress() As UInt16
        Get
            BaseAddress = mvarBaseAddr
        End Get
    End Property
    ''' <summary>
    ''' Threshold in calibrated units from the 12-bit comparator DAC (DACCOMP2), computed as (code -
    ''' offset) / gain. The Res2 pair is used when IncreasedRange is set and the base pair
    ''' otherwise, each indexed by CompGainSelecT. With gain 100 and offset 2000, code 2500 reads as
    ''' 5.
    ''' </summary>
    Default Property ComparatorThreshold(ByVal compIDX As Short) As Single
        Get
            Dim r As Single
            Dim str As UInt16

            str = Root.Item(mvarBaseAddr + Regs.DACCOMP2, &HFFF)
            If IncreasedRange Then
                Dim vfpl As Single
                vfpl = Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT))
                ' A zero gain, such as the "0" default a field gets in InitEEPROM, is treated as 1
                ' so the division stays finite.
                If vfpl = 0 Then vfpl = 1
                r = (str - Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))) / vfpl
            Else
                Dim vfpl As Single
                vfpl = Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
                If vfpl = 0 Then vfpl = 1
                r = (str - Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))) / vfpl
            End If
            ComparatorThreshold = r
        End Get
        Set(ByVal value As Single)
            ' Inverts the getter as code = gain * value + offset, then clamps to 0..4095 before
            ' the 12-bit write. A value of 5 with gain 100 and offset 2000 writes 2500.
            Dim str As Int64
            If IncreasedRange Then
                str = (Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT)) * value) + Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))
            Else
                str = (Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT)) * value) + Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))
            End If
            If str < 0 Then str = 0
            If str > 4095 Then str = 4095
            Root.SetRegB(mvarBaseAddr + Regs.DACCOMP2, &HFFF, str)
        End Set
    End Property

    ''' <summary>
    ''' Two-bit CompVGA field of VGAPort. Its value also picks which of the four calibration entries
    ''' every comparator conversion uses, so it must be set before thresholds are converted.
    ''' </summary>
    Property CompGainSelecT() As Byte
        Set(ByVal value As Byte)
            Root.SetRegB(mvarBaseAddr + Regs.VGAPort, 3, CType(value, UInt16))
        End Set
        Get
            Dim tmp As UShort
            tmp = Root.GetRegB(mvarBaseAddr + Regs.VGAPort, 3)
            CompGainSelecT = CType(tmp, Byte)
        End Get
    End Property
    ''' <summary>
    ''' Any nonzero value sets tContineous; zero clears it.
    ''' </summary>
    Property ContinuousMode() As Short
        Get
            ContinuousMode = Math.Abs(Root.Item(mvarBaseAddr + 1, &H2))
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then
                Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.tContineous, tStart_.tContineous)
            Else
                Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.tContineous, 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns 1 when the bit is set and 0 otherwise: CShort(True) is -1 and Math.Abs turns it into
    ''' 1. HighInitStateMode and IncreasedRange use the same pattern.
    ''' </summary>
    Property EightPhaseMode() As Short
        Get
            EightPhaseMode = Math.Abs(CShort(Root.Item(mvarBaseAddr + Regs.tCTRL, tCtrl_.SixEightPhaseMode) <> 0))
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.SixEightPhaseMode, tCtrl_.SixEightPhaseMode)
            Else
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.SixEightPhaseMode, 0)
            End If
        End Set
    End Property
    Property HighInitStateMode() As Short
        Get
            HighInitStateMode = Math.Abs(CShort(Root.Item(mvarBaseAddr + Regs.tCTRL, tCtrl_.HighInitState) <> 0))
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.HighInitState, tCtrl_.HighInitState)
            Else
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.HighInitState, 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Besides the hardware bit, this chooses which EEPROM set (base or Res2) DACOffset, RRef,
    ''' QstBOffset, OpampVDepCoef and the comparator conversions read. Those values therefore change
    ''' meaning when it toggles.
    ''' </summary>
    Property IncreasedRange() As Short
        Get
            IncreasedRange = Math.Abs(CShort(Root.Item(mvarBaseAddr + Regs.tCTRL, tCtrl_.RangeSwitch) <> 0))
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.RangeSwitch, tCtrl_.RangeSwitch)
            Else
                Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.RangeSwitch, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' T4 is the low byte of PausePulseWidth and T2 the high byte; the masks let each be written
    ''' without disturbing the other.
    ''' </summary>
    Property T4() As Short
        Get
            T4 = Root.GetRegB(mvarBaseAddr + Regs.PausePulseWidth, 255)
        End Get
        Set(ByVal value As Short)
            Root.SetRegB(mvarBaseAddr + Regs.PausePulseWidth, 255, value)
        End Set
    End Property
    Property T3() As UInt16
        Get
            T3 = Root.GetRegB(mvarBaseAddr + Regs.ReadPulseWidth, 65535)
        End Get
        Set(ByVal value As UInt16)
            Root.SetRegB(mvarBaseAddr + Regs.ReadPulseWidth, 65535, value)
        End Set
    End Property
    Property TComp() As UInt16
        Get
            TComp = Root.GetRegB(mvarBaseAddr + Regs.CompClockPosition, 65535)
        End Get
        Set(ByVal value As UInt16)
            Root.SetRegB(mvarBaseAddr + Regs.CompClockPosition, 65535, value)
        End Set
    End Property

    ''' <summary>
    ''' The field sits in the upper byte, so it is shifted down by 8 after reading and up by 8
    ''' before writing.
    ''' </summary>
    Property T2() As Short
        Get
            T2 = Root.GetRegB(mvarBaseAddr + Regs.PausePulseWidth, &HFF00) >> 8
        End Get
        Set(ByVal value As Short)
            Root.SetRegB(mvarBaseAddr + Regs.PausePulseWidth, &HFF00, CUShort(value) << 8)
        End Set
    End Property
    Property T5() As UInt16
        Get
            T5 = Root.GetRegB(mvarBaseAddr + Regs.ResetPulseWidth, 65535)
        End Get
        Set(ByVal value As UInt16)
            Root.SetRegB(mvarBaseAddr + Regs.ResetPulseWidth, 65535, value)
        End Set
    End Property

    ''' <summary>
    ''' Accepts values above 0 and below 2^32. The count is split across two 16-bit registers, and
    ''' the cache holds one more than the written value; in TwoPhase the value is reduced by one
    ''' before writing.
    ''' </summary>
    Property Repeatitions() As Single
        Get
            Repeatitions = mvarRepeatNum
        End Get
        Set(ByVal value As Single)
            If value > 0 And value < 4294967296.0F Then
                If TestMode = TstMode.TwoPhase Then value -= 1
                Dim lswbytes As UInt16, msbytes As UInt16
                ' Example: 100000 outside TwoPhase writes LS 34464 and MS 1, and the cache becomes
                ' 1 + 34464 + 65536 = 100001. In TwoPhase, 99999 is written and 100000 is cached.
                Dim rptval As Int64 = CLng(value)
                msbytes = CUShort(rptval >> 16)
                lswbytes = CUShort(rptval And &HFFFF)
                Root.SetRegB(mvarBaseAddr + Regs.Repeatlsb, &HFFFF, lswbytes)
                Root.SetRegB(mvarBaseAddr + Regs.Repeatmsb, &HFFFF, msbytes)
                mvarRepeatNum = 1 + lswbytes + (CLng(msbytes) << 16)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Upper bound matching the range Repeatitions accepts.
    ''' </summary>
    ReadOnly Property MaxRepetitions() As Single
        Get
            MaxRepetitions = 4294967296.0F
        End Get
    End Property

    Property PhaseWidth() As Single
        Get
            PhaseWidth = mvarPhaseWidth
        End Get
        Set(ByVal value As Single)
            ' Older boards: the width maps to a 16-bit count i = 65536 - 50 * value. A value of 1
            ' gives 65486 and caches 1 / (50 / 50) = 1. Values outside 0.02..1300 are ignored.
            If Not gen2board Then
                If value >= 0.02 And value <= 1300.0F Then
                    Dim i As Integer = 65536.0F - (50.0F / (1.0F / value))
                    If i >= 0 And i <= 65536 Then
                        ' Hardware is written only in modes above StaticDac. In the static modes
                        ' the width is just cached for TestMode to apply later.
                        If TestMode > TstMode.StaticDac Then Root.SetRegB(mvarBaseAddr + Regs.PulseWdth, &HFFFF, UShort.Parse(Hex(i), Globalization.NumberStyles.HexNumber))
                        ' The cache is recomputed from i, so it holds the width the integer count
                        ' represents rather than the requested value.
                        mvarPhaseWidth = 1 / (50.0F / (65536 - i))
                    End If
                End If
            Else
                ' Newer boards: 24-bit count i = 16777216 - 200 * value, with a zero width
                ' replaced by 0.001. A value of 1 gives 16777016.
                If value = 0 Then value = 0.001F
                Dim i As Integer = (16777216.0F - (200.0F / (1.0F / value)))
                If i >= 0 And i <= 16777215 Then
                    If TestMode > TstMode.StaticDac Then
                        ' The count's top byte goes into the upper byte of the register below
                        ' PulseWdth, and its low 16 bits into PulseWdth. For 16777016 those are
                        ' &HFF00 and &HFF38.
                        Root.SetRegB(mvarBaseAddr + Regs.PulseWdth - 1, &HFF00, (i And &HFF0000) >> 8)
                        Root.SetRegB(mvarBaseAddr + Regs.PulseWdth, &HFFFF, i And &HFFFF)
                    End If
                    mvarPhaseWidth = 1 / (200.0F / (16777216 - i))
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the four-bit DACSeqMode field; the setter ignores values outside 0..15.
    ''' </summary>
    Property TestMode() As Short
        Get
            TestMode = Root.Item(mvarBaseAddr + Regs.tCTRL, tCtrl_.DACSeqMode)
        End Get
        Set(ByVal value As Short)
            If value < 0 Or value > tCtrl_.DACSeqMode Then Exit Property
            ' DACPhase0 is loaded with the calibrated zero (DACOffset) before the mode changes.
            Root.SetRegB(mvarBaseAddr + Regs.DACPhase0, 4095, DACOffset)
            ' Clearing the mode bits and CompInit before writing the new value makes every mode
            ' change pass through mode 0.
            Root.SetRegB(mvarBaseAddr + Regs.tCTRL, &H40F, &H0)
            Root.SetRegB(mvarBaseAddr + Regs.tCTRL, &H40F, value)
            ' Static modes get a fixed clock setting on older boards or fixed width registers on
            ' newer ones. Other modes get the cached PhaseWidth back, since PhaseWidth skipped the
            ' write while the mode was static.
            If TestMode <= TstMode.StaticDac Then
                If Not gen2board Then
                    Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.CLKDivider, &HE)
                Else
                    Root.SetRegB(mvarBaseAddr + Regs.PulseWdth - 1, &HFFFF, &HFFFF)
                    Root.SetRegB(mvarBaseAddr + Regs.PulseWdth, &HFFFF, &HFFF0)
                End If
            Else
                'try to restore the initial value
                PhaseWidth = mvarPhaseWidth
            End If
        End Set
    End Property
    Public ReadOnly Property Present() As Short
        Get
            ' CType of True to Short gives -1, so a present board reads -1 and an absent one 0.
            Present = CType(mvarPresent, Short)
        End Get
    End Property
    ReadOnly Property DeviceName() As String
        Get
            ' Name column of the BRDIDs row picked by BoardType.
            DeviceName = BRDIDs(BoardType, 1)
        End Get
    End Property

    ''' <summary>
    ''' Bias in calibrated units, (code - DACOffset) / DACGAIN, unless Direct is True, in which case
    ''' the raw 12-bit code is used.
    ''' </summary>
    Public Property DirectDAC(Optional ByVal Direct As Boolean = False) As Single
        Get
            If Root Is Nothing Then Return 0
            If Not Direct Then
                DirectDAC = (Root.Item(mvarBaseAddr + Regs.eDirectDAC, 4095) - Me.DACOffset()) / Single.Parse(EESPI.EEGetField(EEspiFields.DACGAIN))
            Else
                DirectDAC = Root.Item(mvarBaseAddr + Regs.eDirectDAC, 4095)
            End If
        End Get
        Set(ByVal Value As Single)
            Dim vfpl As UInt16
            Try
                If Direct Then
                    vfpl = Value
                Else
                    ' Calibrated values become code = value * DACGAIN + DACOffset. If parsing or
                    ' the UInt16 conversion throws, vfpl stays 0 and code 0 is written.
                    vfpl = CType((Value * Single.Parse(EESPI.EEGetField(EEspiFields.DACGAIN))) + Me.DACOffset(), UInt16)
                End If
            Catch ex As Exception
            End Try
            If vfpl < 0 Then vfpl = 0
            ' Codes above 4095 are clamped to the 12-bit full scale.
            If vfpl > 4095 Then vfpl = 4095
            If Root Is Nothing Then Exit Property
            ' Writes happen only while a head is connected; otherwise the setter leaves the
            ' hardware as it is.
            If mvarHeadConnected Then Root.SetRegB(mvarBaseAddr + Regs.eDirectDAC, 4095, vfpl)
        End Set
    End Property

    ''' <summary>
    ''' Limits for PhaseWidth: newer boards 0.005 to 83886.08 (16777216 / 200), older boards 0.02 to
    ''' 1350.
    ''' </summary>
    Function MinPulseWidth() As Single
        If gen2board Then
            MinPulseWidth = 0.5 / 100.0F
        Else
            MinPulseWidth = 0.02F
        End If
    End Function
    Function MaxPulseWidth() As Single
        If gen2board Then
            MaxPulseWidth = 16777216.0F / 200.0F
        Else
            MaxPulseWidth = 1350.0F
        End If
    End Function

    ''' <summary>
    ''' Each phase level is converted as code = level * DACGAIN + DACOffset and clamped to 4095. The
    ''' four registers are consecutive from DACPhase0, so the loop index is added to that offset.
    ''' </summary>
    Sub SetPhasePattern(ByRef p0 As Single, ByRef p1 As Single, ByRef p2 As Single, ByRef p3 As Single)
        Dim i As UInt16
        Dim vfpl(3) As UInt16
        Dim rr As Single, off As Single
        rr = CType(EESPI.EEGetField(EEspiFields.DACGAIN), Single)
        off = DACOffset()
        vfpl(0) = (p0 * rr) + off
        vfpl(1) = (p1 * rr) + off
        vfpl(2) = (p2 * rr) + off
        vfpl(3) = (p3 * rr) + off

        For i = 0 To 3
            If vfpl(i) < 0 Then vfpl(i) = 0
            If vfpl(i) >= 4095 Then vfpl(i) = 4095
            Root.SetRegB(mvarBaseAddr + Regs.DACPhase0 + i, 4095, vfpl(i))
        Next

    End Sub

    ''' <summary>
    ''' Returns the cached bias from the last SetVBias or HeadConnected restore without reading
    ''' hardware.
    ''' </summary>
    Function GetVBias() As Single
        Return lastVBias
    End Function

    ''' <summary>
    ''' Writes through DirectDAC and reads the result back, so the cached and returned value is the
    ''' quantized, clamped bias rather than the one requested. While the head is disconnected, the
    ''' previous value is returned unchanged.
    ''' </summary>
    Function SetVBias(ByRef value As Single, Optional ByRef avgof As Short = 1) As Single
        If mvarHeadConnected Then
            DirectDAC(False) = value
            lastVBias = DirectDAC(False)
        End If
        Return lastVBias
    End Function

    Property HeadConnected() As Boolean
        Set(ByVal value As Boolean)
            ' DirectDAC writes only while connected: the flag is set before the last bias goes
            ' back, and cleared after the zero.
            If value Then
                mvarHeadConnected = value
                DirectDAC(False) = lastVBias
            Else
                DirectDAC(False) = 0.0F
            End If
            mvarHeadConnected = value
        End Set
        Get
            HeadConnected = mvarHeadConnected
        End Get
    End Property

    ''' <summary>
    ''' The DAC covers codes 0..4095, mapped by (code - DACOffset) / DACGAIN, and a negative gain
    ''' swaps the ends. With gain 2 and offset 2048, MaxVBias is 1023.5 and MinVBias is -1024.
    ''' </summary>
    Function MaxVBias() As Single
        Dim rr As Single = Single.Parse(EESPI.EEGetField(EEspiFields.DACGAIN))
        If rr > 0 Then Return (4095 - DACOffset) / rr
        Return (0 - DACOffset) / rr
    End Function

    Function MinVBias() As Single
        Dim rr As Single = Single.Parse(EESPI.EEGetField(EEspiFields.DACGAIN))
        If rr > 0 Then Return (0 - DACOffset) / rr
        Return (4095 - DACOffset) / rr
    End Function

    ''' <summary>
    ''' Inverse of SetPhasePattern, computing (code - DACOffset) / DACGAIN for each phase register,
    ''' with a zero gain treated as 1.
    ''' </summary>
    Sub GetPhasePattern(ByRef p0 As Single, ByRef p1 As Single, ByRef p2 As Single, ByRef p3 As Single)
        Dim rr As Single = CType(EESPI.EEGetField(EEspiFields.DACGAIN), Single)
        Dim off As Single = DACOffset
        If rr = 0 Then rr = 1
        p0 = (Root.Item(mvarBaseAddr + Regs.DACPhase0, 4095) - off) / rr
        p1 = (Root.Item(mvarBaseAddr + Regs.DACPhase1, 4095) - off) / rr
        p2 = (Root.Item(mvarBaseAddr + Regs.DACPhase2, 4095) - off) / rr
        p3 = (Root.Item(mvarBaseAddr + Regs.DACPhase3, 4095) - off) / rr
    End Sub

    ''' <summary>
    ''' FromVal and toVal become the min and max codes. The step is its magnitude times DACGAIN,
    ''' limited to 2047, with bit &amp;H800 set when isNormalMTJ is True.
    ''' </summary>
    Sub SetSAWPattern(ByRef FromVal As Single, ByRef toVal As Single, ByRef stepval As Single, Optional ByVal isNormalMTJ As Boolean = True)
        Dim i As UInt16
        Dim vfpl(2) As UInt16
        Dim rr As Single, off As Single
        rr = CType(EESPI.EEGetField(EEspiFields.DACGAIN), Single)
        off = DACOffset()
        vfpl(0) = (FromVal * rr) + off
        vfpl(1) = (toVal * rr) + off
        vfpl(2) = Math.Abs(stepval) * rr
        For i = 0 To 1
            If vfpl(i) < 0 Then vfpl(i) = 0
            If vfpl(i) >= 4095 Then vfpl(i) = 4095
            Root.SetRegB(mvarBaseAddr + Regs.DACSawMin + i, 4095, vfpl(i))
        Next

        ' Example: a step of 1 with gain 100 gives 100, and with isNormalMTJ the register receives
        ' 100 Or &H800 = 2148.
        If vfpl(2) >= 2047 Then vfpl(2) = &H7FF
        If isNormalMTJ Then
            vfpl(2) = vfpl(2) Or &H800
        End If
        Root.SetRegB(mvarBaseAddr + Regs.DACSawstep, 4095, vfpl(2))
    End Sub
    ''' <summary>
    ''' Bit &amp;H800 of the step register is read as a sign, so the 2148 above reads back as -1
    ''' with gain 100. A zero gain is treated as 1.
    ''' </summary>
    Sub GetSawPattern(ByRef FromVal As Single, ByRef toVal As Single, ByRef stepval As Single)
        Dim rr As Single, off As Single
        rr = CType(EESPI.EEGetField(EEspiFields.DACGAIN), Single)
        off = DACOffset()
        If rr = 0.0 Then rr = 1.0
        FromVal = (Root.Item(mvarBaseAddr + Regs.DACSawMin, 4095) - off) / rr
        toVal = (Root.Item(mvarBaseAddr + Regs.DACSawMax, 4095) - off) / rr
        Dim vfpl As UInt16 = Root.Item(mvarBaseAddr + Regs.DACSawstep, 4095)
        stepval = CShort(vfpl And &H7FF) / rr
        If (vfpl And &H800) <> 0 Then stepval = -stepval

    End Sub

    ''' <summary>
    ''' Returns -1 when Vi is 0 and 0 when Vv is 0. Otherwise R = Vv / Vi is combined with the load
    ''' ROutRes as R * RL / |R - RL|, so R 200 with RL 1000 gives 250.
    ''' </summary>
    Function CalculateResistance(ByRef Vv As Single, ByRef Vi As Single) As Single
        Dim mvarRESIST_LOAD As Single
        If Vi = 0 Then
            CalculateResistance = -1
        ElseIf Vv = 0 Then
            CalculateResistance = 0
        Else
            mvarRESIST_LOAD = Single.Parse(EESPI.EEGetField(EEspiFields.ROutRes))
            CalculateResistance = ((Vv / Vi) * mvarRESIST_LOAD) / Math.Abs((Vv / Vi) - mvarRESIST_LOAD)
        End If
    End Function
    ''' <summary>
    ''' In current-sense mode the resistance is the bias voltage over the measured current, minus
    ''' ROut. Otherwise the host reads it using its own bias scaled by 0.001. Any exception returns
    ''' 0.
    ''' </summary>
    Function ReadResistance(ByVal Avg As Short) As Single
        Try
            If CurrentSenseMode Then
                Dim rrc As Single, vb As Single
                vb = MeasureVBias(Avg, rrc)
                ReadResistance = vb / MeasureQSTI(Avg, vb) - rrc
                Exit Function
            Else
                ReadResistance = QST.QSTHardware.HReadRes(MeasChannel, Avg, QST.QSTHardware.GetBias(MeasChannel) * 0.001, 0, 0, 0, 0)
            End If
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "ReadResistance")
            ReadResistance = 0
        End Try
    End Function
#End Region
#Region "Eeprom paramenters"
    ''' <summary>
    ''' ROutRes is parsed with Val, so non-numeric text yields 0 instead of throwing.
    ''' </summary>
    Function ROut() As Double
        Dim val_Renamed As Double
        val_Renamed = Val(EESPI.EEGetField(EEspiFields.ROutRes))
        ROut = val_Renamed
    End Function

    ''' <summary>
    ''' Reference resistor from the Res2 or base field depending on IncreasedRange; the setter
    ''' writes the same field through FormatEENum with 8.
    ''' </summary>
    Property RRef() As Double
        Get
            If IncreasedRange Then Return Val(EESPI.EEGetField(EEspiFields.ADCBRefRes2)) Else Return Val(EESPI.EEGetField(EEspiFields.ADCBRefRes))
        End Get
        Set(ByVal value As Double)
            If IncreasedRange Then
                EESPI.EESetField(EEspiFields.ADCBRefRes2, FormatEENum(value, 8))
            Else
                EESPI.EESetField(EEspiFields.ADCBRefRes, FormatEENum(value, 8))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Current offset subtracted by MeasureQSTI, stored per range like RRef. The calibration
    ''' routines clear it before measuring and then write the fitted value.
    ''' </summary>
    Property QstBOffset() As Double
        Get
            If IncreasedRange Then Return Val(EESPI.EEGetField(EEspiFields.QSTBOffsRes2)) Else Return Val(EESPI.EEGetField(EEspiFields.QSTBOffs))
        End Get
        Set(ByVal value As Double)
            If IncreasedRange Then
                EESPI.EESetField(EEspiFields.QSTBOffsRes2, FormatEENum(value, 8))
            Else
                EESPI.EESetField(EEspiFields.QSTBOffs, FormatEENum(value, 8))
            End If
        End Set
    End Property

#End Region
#Region "Shared Interface between G2 and G3 boards"

    ''' <summary>
    ''' Clears only the start bit.
    ''' </summary>
    Sub AbortSequence()
        Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart, 0)
    End Sub
    ''' <summary>
    ''' Clearing and then setting the start bit produces a fresh 0-to-1 transition even when the bit
    ''' was already set.
    ''' </summary>
    Sub StartSequence()
        Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart, 0)
        Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart, tStart_.testStart)
    End Sub
    ''' <summary>
    ''' The first write clears the start bit and sets or clears tInitThresh according to InitThresh.
    ''' The second write's mask covers only the start bit, so it sets start while tInitThresh keeps
    ''' its value from the first write.
    ''' </summary>
    Sub StartSequenceNew(Optional ByRef InitThresh As Short = 0)
        Dim stv As UInt16
        If InitThresh <> 0 Then stv = tStart_.tInitThresh
        Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart Or tStart_.tInitThresh, stv)
        Root.SetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart, tStart_.testStart Or stv)
    End Sub
#End Region

    ''' <summary>
    ''' Starts with the head marked connected, a fresh interface, the fixed base address and a
    ''' one-row board table, then creates the EEPROM images with their field lists.
    ''' </summary>
    Sub New()
        mvarHeadConnected = True
        Root = New clsRootCOM
        mvarBaseAddr = 61745
        ReDim BRDIDs(0, 1)
        BRDIDs(0, 0) = "11476"
        BRDIDs(0, 1) = "Pulser"
        InitEEPROM()
    End Sub

    ''' <summary>
    ''' Serial text from the I2C image.
    ''' </summary>
    Function SerialNumber() As String
        SerialNumber = EEI2C.EEGetField(EEi2cFields.BRDSN)
    End Function

    'I2C EEPROM (board id, serial, revision) beside the SPI one (calibration), CRC in row 1 of both
    Private Sub InitEEPROM()
        ' Items are added in enum order, so each enum value is the item's index. I2C fields start
        ' empty, and SPI fields after CRCField start at "0", so the numeric parses elsewhere
        ' succeed before calibration is loaded.
        EEI2C = New EEPROM With {.AddressType = EEPROM.EETYPE.EEI2C, .Address = &H8001, .SubAddress = 0, .CRCField = EEi2cFields.CRCField, .ID = "STTPulser I2C"}
        For Each f As EEi2cFields In [Enum].GetValues(GetType(EEi2cFields)) : EEI2C.AddItem(f.ToString, "") : Next
        EESPI = New EEPROM With {.AddressType = EEPROM.EETYPE.SPI, .Address = &H8002, .CRCField = EEspiFields.CRCField, .ID = "STTPulser SPI"}
        For Each f As EEspiFields In [Enum].GetValues(GetType(EEspiFields)) : EESPI.AddItem(f.ToString, If(f > EEspiFields.CRCField, "0", "")) : Next
    End Sub

    ReadOnly Property PulserType() As iQSTPulser.PulserSysType
        Get
            ' Reports a single-output system with bias through the host.
            PulserType = iQSTPulser.PulserSysType.SingleOutputPulserSys 'bias through the host
        End Get
    End Property

    'this board keeps no custom values
    Function GetCustom(ByVal id As String) As String
        GetCustom = ""
    End Function

    Public Enum iTestMode As Short
        ''' <summary>
        ''' Public alias exposing FourPhase to callers.
        ''' </summary>
        XXTSS = TstMode.FourPhase 'repeated four-phase pattern
    End Enum

    ''' <summary>
    ''' With targetSN, each detected board is opened in turn and its I2C image read, until the
    ''' serial matches on an image whose Initialized is 1. Without targetSN, only the first board is
    ''' opened. On success, Root.TAG takes the serial, which VerifyPower later shows in its prompt.
    ''' </summary>
    Friend Function ScanPulsers(ByVal targetSN As String, Optional ByRef AllPulsers() As String = Nothing) As Boolean
        Dim strdet() As String = Nothing
        Dim I As Short

        Dim detcnt As Short = 0
        Dim retval As Boolean = False
        Root.DetectAllBoards(strdet)

        ' Entries are used from index 1, so an upper bound of 0 means nothing was found.
        If UBound(strdet) = 0 Then
            RaiseEvent UpdateUserFeedback("No compatible USB Devices were found", Nothing)
            Return False
        End If
        If targetSN <> "" Then
            targetSN = targetSN.Trim
            For I = 1 To UBound(strdet)
                Root.Initialize(strdet(I))
                Root.VerifyBus(&HF002, &HF003)
                EEI2C.Intrf = Root : EEI2C.EEReceive()
                ' When a list is requested, it receives every serial read up to and including the
                ' match, starting at index 1.
                If Not AllPulsers Is Nothing Then
                    detcnt += 1
                    ReDim Preserve AllPulsers(detcnt)
                    AllPulsers(detcnt) = EEI2C.EEGetReadField(EEi2cFields.BRDSN).ToString.Trim
                End If
                If EEI2C.Initialized = 1 And EEI2C.EEGetReadField(EEi2cFields.BRDSN) = targetSN Then
                    retval = True
                    Exit For
                End If
            Next
            If Not retval Then
                RaiseEvent UpdateUserFeedback("Could not find STTPulser with SN=" & targetSN, Nothing)
                ' With no match, the interface is re-initialized with an empty device string.
                Root.Initialize("")
            Else
                RaiseEvent UpdateUserFeedback("STTPulser SN" & targetSN & " Detected", Nothing)
                Root.TAG = EEI2C.EEGetReadField(EEi2cFields.BRDSN)
            End If
        ElseIf UBound(strdet) > 0 Then
            Root.Initialize(strdet(1))
            Root.VerifyBus(&HF002, &HF003)
            EEI2C.Intrf = Root : EEI2C.EEReceive()
            If EEI2C.Initialized = 1 Then
                retval = True
                RaiseEvent UpdateUserFeedback("STTPulser Detected", Nothing)
                Root.TAG = EEI2C.EEGetReadField(EEi2cFields.BRDSN)
            Else
                RaiseEvent UpdateUserFeedback("EEPROM CRC is wrong or Board ID", Nothing)
            End If
        End If
        Return retval
    End Function

#Region "Board Specific Properties & Methods"

    ''' <summary>
    ''' Writes the measurement width to the low byte and a clock position one less to the high byte.
    ''' Zero is treated as 1 for the clock position, so width 10 gives clock position 9.
    ''' </summary>
    Public Property MeasWidth() As Byte
        Get
            MeasWidth = Root.Item(mvarBaseAddr + Regs.TestWidthCTRL, TestWidthCTRL_.MEAS_W)
        End Get
        Set(ByVal value As Byte)
            If ValidateOption Then Exit Property
            Root.SetRegB(mvarBaseAddr + Regs.TestWidthCTRL, TestWidthCTRL_.MEAS_W, CType(value, UInt16))
            If value = 0 Then value = 1
            Root.SetRegB(mvarBaseAddr + Regs.TestWidthCTRL, TestWidthCTRL_.CLK_POS, CUShort(value - 1) << 8)

        End Set
    End Property

    ''' <summary>
    ''' Low byte of CompGatePort; it shares the register with CompStart through the masks.
    ''' </summary>
    Public Property CompAvg() As Byte
        Get
            CompAvg = CType(Root.Item(mvarBaseAddr + Regs.CompGatePort, CompGatePort_.CMPSize), Byte)
        End Get
        Set(ByVal Value As Byte)
            If ValidateOption Then Exit Property
            Root.SetRegB(mvarBaseAddr + Regs.CompGatePort, CompGatePort_.CMPSize, Value)
        End Set
    End Property

    ''' <summary>
    ''' High byte of CompGatePort, shifted by 8 in each direction.
    ''' </summary>
    Public Property CompStart() As Byte
        Get
            CompStart = CType(Root.Item(mvarBaseAddr + Regs.CompGatePort, CompGatePort_.CMPPos) >> 8, Byte)
        End Get
        Set(ByVal Value As Byte)
            If ValidateOption Then Exit Property
            Root.SetRegB(mvarBaseAddr + Regs.CompGatePort, CompGatePort_.CMPPos, CUShort(Value) << 8)
        End Set
    End Property

#End Region

#Region "Initialization and other required initialization calls"
    ''' <summary>
    ''' Order matters: locate the board with Retry prompts, turn on power, check power and bus, then
    ''' read the I2C image to pick BoardType and derive gen2board. Only after that are calibration
    ''' read and the hardware put in a known state. Any exception goes to ExceptionHandler and skips
    ''' the remaining steps.
    ''' </summary>
    Sub Initialize(ByRef targetSN As String)
        Dim vfpl As Int32
        Try
            Root = New clsRootCOM
            Do
                mvarPresent = ScanPulsers(targetSN)
                If Not mvarPresent Then
                    ' gUserMsgBox returns 4 for Retry (MsgBoxResult.Retry). Any other answer ends
                    ' the loop with mvarPresent False.
                    vfpl = gUserMsgBox("Could not locate STTPulser " & targetSN & ". Please check connection.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.SystemModal, "STTPulser")
                End If
            Loop Until mvarPresent Or (vfpl <> 4)
            ' Sets PWR_ON in CONT0, at its absolute address, before VerifyPower checks it.
            Root.SetRegB(&HF005, &H8000, &H8000)
            mvarPresent = mvarPresent And (Root.Present)
            mvarPresent = mvarPresent And InitializeBus()
            mvarBaseAddr = 61745

            'collect the correct data form eeproms
            EEI2C.Intrf = Root : EEI2C.EEReceive()
            With Me
                ' BoardType itself is the loop variable. With no match it ends one past the last
                ' row and is clamped below.
                For Me.BoardType = 0 To UBound(BRDIDs)
                    If EEI2C.Initialized <> 0 And EEI2C.EEGetReadField(EEi2cFields.BRDID).ToString = BRDIDs(.BoardType, 0) Then
                        EEI2C.EEImageCopyReadToWrite()
                        mvarPresent = True
                        EEI2C.ID = EEI2C.ID
                        RaiseEvent UpdateUserFeedback(EEI2C.ID & " was detected", 0.0F)
                        Exit For
                    End If
                Next
            End With
            ' Revisions from C onward count as newer boards. This must come before PhaseWidth
            ' below, which picks its encoding from gen2board.
            gen2board = (Asc(FABRev) >= Asc("C"))
            If BoardType > UBound(BRDIDs) Then BoardType = UBound(BRDIDs)

            With Me
                EESPI.Intrf = Root : EESPI.Address = &H8002
                If mvarPresent Then
                    EESPI.EEReceive()
                    ' Calibration is copied into the write image only when the SPI image is valid
                    ' and its board ID equals the expected one.
                    If EESPI.Initialized <> 0 And EESPI.EEGetReadField(EEspiFields.BRDID) = BRDIDs(.BoardType, 0) Then
                        EESPI.EEImageCopyReadToWrite()
                        EESPI.ID = EESPI.ID
                        RaiseEvent UpdateUserFeedback(EESPI.ID & " was detected", 0.0F)
                    End If

                    'put the system in a defined state
                    TestMode = TstMode.PwrOnRst
                    ' Because the mode was set to PwrOnRst first, PhaseWidth only caches 1, and
                    ' the DAC and its patterns are zeroed before any sequence runs.
                    PhaseWidth = 1
                    DirectDAC() = 0
                    SetPhasePattern(0, 0, 0, 0)
                    SetSAWPattern(0, 0, 1, True)
                End If
                ' Selects gain entry 3 whether or not the board was found.
                .CompGainSelecT = 3
            End With
            If BoardType > UBound(BRDIDs) Then BoardType = UBound(BRDIDs)
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "Initialize")
        End Try
    End Sub

    Public Function isMyType(ByRef boardid As String) As Boolean
        Dim I As Short
        For I = 0 To UBound(BRDIDs)
            If BRDIDs(I, 0) = boardid Then Exit For
        Next
        isMyType = (I <= UBound(BRDIDs))
    End Function

    ''' <summary>
    ''' Drops the interface from this object and from both EEPROM images; Initialize must run again
    ''' before any further hardware access.
    ''' </summary>
    Public Sub ShutDownDevice()
        Root = Nothing
        EEI2C.Intrf = Nothing
        EESPI.Intrf = Nothing
    End Sub

    ''' <summary>
    ''' Sets CompInit, then reads it back, returning 1 if the bit reads nonzero and 0 otherwise.
    ''' ScanForComparatorChange calls it after every threshold step.
    ''' </summary>
    Function Comparator() As Short
        Root.SetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.CompInit, tCtrl_.CompInit)
        Comparator = Math.Abs(CType(CInt(Root.GetRegB(mvarBaseAddr + Regs.tCTRL, tCtrl_.CompInit) <> 0), Short))
    End Function

    Public Function CheckRunStatus() As Boolean
        ' Modes 7 to 9 report activity through tRunning; lower modes report through the start bit.
        If TestMode > 6 Then
            CheckRunStatus = Root.GetRegB(mvarBaseAddr + Regs.tStart, tStart_.tRunning) <> 0
            Exit Function
        End If
        CheckRunStatus = Root.GetRegB(mvarBaseAddr + Regs.tStart, tStart_.testStart) <> 0
    End Function

    Public Function CyclesCompleted() As Integer
        Dim ls As Int32
        Dim ms As Int32
        ls = Root.GetRegWord(mvarBaseAddr + Regs.CycleCntLSB)
        ms = Root.GetRegWord(mvarBaseAddr + Regs.CycleCntMSB)
        CyclesCompleted = 0
    End Function

    ''' <summary>
    ''' Waits for PWR_ON, prompting Abort/Retry/Ignore unless quiet, in which case it aborts at
    ''' once. Any answer but Retry marks the board absent. Returns 0 when the loop had to wait or
    ''' PWR_ON and PWR_Drop are not both set, and 1 otherwise, including when the board is absent.
    ''' </summary>
    Function VerifyPower(Optional ByVal quietoption As Boolean = False) As Short
        Dim userans As Int32 = MsgBoxResult.Retry, lstat As UInt16, cstat As Boolean
        If mvarPresent Then
            Do While (Root.GetRegB(DEFUSB.CONT0, CONT0_.PWR_ON) = 0) And userans = MsgBoxResult.Retry
                If quietoption Then
                    userans = MsgBoxResult.Abort
                Else
                    userans = gUserMsgBox("Turn on the power to STTPulser " & Root.TAG & " to continue.", MsgBoxStyle.AbortRetryIgnore, "STTPulser")
                End If
                cstat = True
            Loop
            If userans <> MsgBoxResult.Retry Then mvarPresent = False
            lstat = Root.GetRegB(DEFUSB.CONT0, CONT0_.PWR_ON Or CONT0_.PWR_Drop)
            If lstat <> (CONT0_.PWR_Drop Or CONT0_.PWR_ON) Then
                cstat = True
            End If
        End If
        VerifyPower = IIf(cstat, 0, 1)
    End Function

    Public Function InitializeBus() As Boolean

        VerifyPower()
        Dim bok As Boolean
        If mvarPresent Then
            Dim vfpl As Single
            ' PWR_Drop is set before the bus test, and a failed test is retried once after
            ' GTimer.WaitDoEvents(1000).
            Root.SetRegB(DEFUSB.CONT0, CONT0_.PWR_Drop, CONT0_.PWR_Drop)
            bok = Root.VerifyBus(DEFUSB.BUSTEST0, DEFUSB.BUSTEST1)
            If Not bok Then
                GTimer.WaitDoEvents(1000.0F)
                bok = Root.VerifyBus(DEFUSB.BUSTEST0, DEFUSB.BUSTEST1)
            End If
            If bok Then
                vfpl = 0.0F
                RaiseEvent UpdateUserFeedback("Verify Bus Test - OK", vfpl)
            Else
                vfpl = 0.0F
                RaiseEvent UpdateUserFeedback("Verify Bus Test - Fail", vfpl)
            End If
        End If

        ' Checks bit 0 (the mask value of LED_R) within the configuration field of STAT2xMB16 and
        ' asks for the jumper to be removed when it is set.
        If (Root.GetRegB(DEFUSB.STAT2xMB16, STAT2xMB16_.CNFG) And CONT0_.LED_R) <> 0 Then gUserMsgBox("Please remove the local gclk40 jumper", MsgBoxStyle.OkOnly, "STTPulser")
        Root.SetRegB(DEFUSB.CONT0, CONT0_.PWR_Drop, CONT0_.PWR_Drop)
        ' False when the board is absent, since the bus test is then skipped.
        InitializeBus = bok
    End Function
#End Region

    ''' <summary>
    ''' Forwards hardware messages from Root to this class's UpdateUserFeedback listeners.
    ''' </summary>
    Private Sub root_PopHDWMessage(ByRef strVal As String, ByRef prg As Single) Handles Root.PopHDWMessage
        RaiseEvent UpdateUserFeedback(strVal, prg)
    End Sub

    ''' <summary>
    ''' Sweeps the comparator threshold from the base-range offset of the current gain entry:
    ''' downward when DirectDAC is positive, upward otherwise. The code found is converted with the
    ''' base-range offset and gain, so offset 2000, gain 100 and code 2500 give 5.
    ''' </summary>
    Public Function ScanThreshold(ByVal Direction As Short, ByRef detValref As Single) As Boolean
        Dim tvalu As UInt16
        Try
            If ScanForComparatorChange(IIf(DirectDAC() > 0, -1, 1), tvalu, True, UShort.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT)), 1) Then
                detValref = (tvalu - Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))) / Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
                ScanThreshold = True
            Else
                detValref = 0
                ScanThreshold = False
            End If
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "ScanThreshold")
            ScanThreshold = False
        End Try

    End Function

    ''' <summary>
    ''' Steps either the direct DAC (offset 2) or the comparator DAC (offset &amp;H23, DACCOMP2)
    ''' until Comparator differs from its starting value. DetValref gets the code at which it
    ''' flipped, and the register is set back to the start code afterwards.
    ''' </summary>
    Friend Function ScanForComparatorChange(ByVal Direction As Short, ByRef DetValref As UInt16, Optional ByVal ByThreshSw As Boolean = True, Optional ByVal startVal As Int32 = 65535, Optional ByVal ThreshStep As Integer = 1) As Boolean
        Dim addrthr As UInt16

        Dim compst As Short, dir As Short
        Dim tvalu As Integer
        Dim vme As UInt16

        Try

            If Not ByThreshSw Then
                addrthr = 2
            Else
                addrthr = &H23
            End If

            ' 65535 means no start was given: upward scans then begin at 0 and downward scans at
            ' 4095.
            If startVal = 65535 Then
                If Direction >= 0 Then
                    vme = 0
                Else
                    vme = &HFFF
                End If
            Else
                vme = startVal
            End If

            If Direction >= 0 Then
                dir = 1
            Else
                dir = -1
            End If
            With Me
                Dim a As UInt16 = .BaseAddress
                Root.SetRegWord(a + addrthr, vme)
                compst = .Comparator

                Dim bval As UInt16 = Math.Abs(ThreshStep)
                If dir = 1 Then
                    ' Example: start 0, step 1 and a flip at 1234 give DetValref 1234. When no
                    ' flip occurs, the loop runs past 4095 (or below 0), which is reported as 0
                    ' with a False result.
                    For tvalu = vme To 4095 Step bval
                        Root.SetRegWord(a + addrthr, tvalu)
                        If .Comparator <> compst Then
                            ScanForComparatorChange = True
                            Exit For
                        End If
                    Next
                Else
                    tvalu = vme
                    Do While tvalu >= 0
                        Root.SetRegWord(a + addrthr, tvalu)
                        If .Comparator <> compst Then
                            ScanForComparatorChange = True
                            Exit Do
                        End If
                        tvalu -= bval
                    Loop
                End If
                Root.SetRegWord(a + addrthr, vme)

                If tvalu >= 0 And tvalu <= 4095 Then
                    DetValref = tvalu
                Else
                    DetValref = CType(0, UInt16)
                End If

            End With
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "ScanForComparatorChange")
            ScanForComparatorChange = False
        End Try
    End Function
#Region "New Threshold Methods"
    ''' <summary>
    ''' Measures the comparator threshold twice in static DAC mode: once after driving the DAC to
    ''' switchDOWN, once after switchUP, each followed by readOUT. Returns True when the two
    ''' thresholds differ by more than bitResolution codes; thr gets their midpoint.
    ''' </summary>
    Function GetThreshold(ByVal switchUP As Short, ByVal switchDOWN As Short, ByVal readOUT As Short, ByVal inDACbits As Boolean, ByVal bitResolution As Short, ByRef thr As Short) As Boolean

        Dim vme As UInt16, vmin As Single, vmax As Single

        Dim tmc As Short
        Dim tthr As UInt16
        tmc = TestMode
        ' The caller's mode is saved here and restored after both scans.
        TestMode = TstMode.StaticDac

        GetThreshold = False
        DirectDAC() = switchDOWN
        DirectDAC() = readOUT
        Dim threshDown As UInt16
        ScanForComparatorChange(+1, threshDown, True)
        DirectDAC() = switchUP
        DirectDAC() = readOUT
        ScanForComparatorChange(+1, vme, True)
        If Convert.ToInt16(Math.Abs(CSng(threshDown) - CSng(vme))) > bitResolution Then GetThreshold = True
        TestMode = tmc
        ' Midpoint by shift, so 1000 and 1200 give 1100. In calibrated units it becomes (code -
        ' offset) / gain, rounded to 2 decimals and then to a whole Short.
        tthr = (threshDown + vme) >> 1
        If Me.IncreasedRange Then
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT))
        Else
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
        End If
        If inDACbits Then
            thr = tthr
        Else
            thr = CShort(Math.Round((tthr - vmin) / vmax, 2))
        End If
    End Function
    ''' <summary>
    ''' Same as GetThreshold, but each scan runs coarse first from StartThreshLoc with
    ''' ThreshHoldStep, then fine with step 1 starting two coarse steps below the coarse hit.
    ''' </summary>
    Function GetThresholdCoarseScan(ByVal switchUP As Short, ByVal switchDOWN As Short, ByVal readOUT As Short, ByVal inDACbits As Boolean, ByVal bitResolution As Short, ByRef thr As Short, Optional ByVal StartThreshLoc As Integer = 65535, Optional ByVal ThreshHoldStep As Integer = 1) As Boolean

        Dim vme As UInt16, vfpl As UInt16, vmin As Single, vmax As Single

        Dim tmc As Short
        Dim tthr As UInt16
        tmc = TestMode
        TestMode = TstMode.StaticDac
        GetThresholdCoarseScan = False
        DirectDAC() = switchDOWN
        DirectDAC() = readOUT

        Dim threshvalueDown, threshValueUP As UInt16
        ScanForComparatorChange(+1, threshValueUP, True, StartThreshLoc, ThreshHoldStep)

        ' With step 16 and a coarse hit at 1600, the fine scan starts at 1568. Math.Max keeps the
        ' start at 0 or above.
        Dim vdac2 As Integer = Math.Max(0, threshValueUP - (2 * ThreshHoldStep))
        ScanForComparatorChange(1, threshvalueDown, True, vdac2, 1)

        DirectDAC() = switchUP
        DirectDAC() = readOUT
        ScanForComparatorChange(+1, vme, True, StartThreshLoc, ThreshHoldStep)
        Dim vdac As Integer = Math.Max(0, vme - (2 * ThreshHoldStep))

        ScanForComparatorChange(1, vfpl, True, vdac, 1)
        ' Only the two fine results are compared and averaged.
        If Convert.ToInt16(Math.Abs(CSng(threshvalueDown) - CSng(vfpl))) > bitResolution Then GetThresholdCoarseScan = True
        TestMode = tmc
        tthr = (threshvalueDown + vfpl) >> 1
        If Me.IncreasedRange Then
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT))
        Else
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
        End If
        If inDACbits Then
            thr = tthr
        Else
            thr = CShort(Math.Round((tthr - vmin) / vmax, 2))
        End If
    End Function
    ''' <summary>
    ''' One scan at a single readout level, returned as a code or converted with the current range's
    ''' offset and gain.
    ''' </summary>
    Function GetThresholdAt(ByVal readOUT As Short, ByVal inDACbits As Boolean, Optional ByVal StartThreshLoc As Integer = 65535, Optional ByVal ThreshHoldStep As Integer = 1) As Short

        Dim tmc As Short
        Dim threshvalue As UInt16
        tmc = TestMode
        TestMode = TstMode.StaticDac
        DirectDAC() = readOUT
        ScanForComparatorChange(+1, threshvalue, True, StartThreshLoc, ThreshHoldStep)
        TestMode = tmc
        Dim vmin As Single, vmax As Single
        If Me.IncreasedRange Then
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT))
        Else
            vmin = Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))
            vmax = Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
        End If
        If inDACbits Then
            GetThresholdAt = threshvalue
        Else
            GetThresholdAt = CShort(Math.Round((threshvalue - vmin) / vmax, 2))
        End If

    End Function
    ''' <summary>
    ''' The offset and gain pair that every threshold conversion uses, for the current range and
    ''' gain entry.
    ''' </summary>
    Sub GetCompDACoffs(ByRef offs As Single, ByRef gain As Single)
        If Me.IncreasedRange Then
            offs = Single.Parse(EESPI.EEGetField(EEspiFields.CompOffs1Res2 + CompGainSelecT))
            gain = Single.Parse(EESPI.EEGetField(EEspiFields.CompGain1Res2 + CompGainSelecT))
        Else
            offs = Single.Parse(EESPI.EEGetField(EEspiFields.Compoffs0 + CompGainSelecT))
            gain = Single.Parse(EESPI.EEGetField(EEspiFields.compgain0 + CompGainSelecT))
        End If
    End Sub

#End Region
#Region "Auto Calibration Routines"

    ''' <summary>
    ''' Sweeps the host bias over Bvals plus an extra 0 point, recording the read-back bias and the
    ''' low-gain current (times 1000) at each. It picks the pair with the smallest current-to-bias
    ''' slope, fits a line through that pair and stores the fit's first output, rounded to 3 places,
    ''' as QstBOffset. Bvals is ByRef, so the caller's array comes back one element longer.
    ''' </summary>
    Function AutoCalIsenseOffsets(ByRef Bvals() As Double) As Boolean

        If Bvals Is Nothing Then Return False

        ' Host and mode settings captured here are restored in Finally, whether the calibration
        ' succeeds, is rejected or throws.
        Dim hrc As Boolean = CurrentSenseMode
        Dim voff As Single, sm As Short

        Dim hsreed As Boolean
        hsreed = QST.Barx2G3Parameters.UseQSTADC
        Dim biasar() As Double, isensear() As Double
        Dim I As Short, bd As Integer, bt As Integer, bMinIdx As Integer, bMaxidx As Integer, btmp As Single
        Dim bMax As Single, el As Double, k As Double, b As Double
        Dim gs As Short

        Dim holdkoff As Boolean
        holdkoff = QST.QSTHardware.SkipAutoLoGainCal
        voff = QST.QSTHardware.GetBias(Me.AssignedChannel)
        sm = QST.Barx2G3Parameters.MuxAddr

        gs = QST.Barx2G3Parameters.ResistanceGainSelect
        Try
            ReDim Preserve Bvals(UBound(Bvals) + 1)
            Bvals(UBound(Bvals)) = 0
            ReDim biasar(Bvals.Length - 1)
            ReDim isensear(Bvals.Length - 1)
            ' Cleared before the sweep and not restored in Finally, so a rejected fit leaves it at
            ' 0.
            QstBOffset = 0
            CurrentSenseMode = True

            If Me.IncreasedRange Then
                ' Gain select 2 in the increased range, 3 otherwise.
                QST.Barx2G3Parameters.ResistanceGainSelect = 2
            Else
                QST.Barx2G3Parameters.ResistanceGainSelect = 3
            End If
            QST.Barx2G3Parameters.MuxAddr = 231
            For I = 0 To UBound(biasar)

                ' The recorded bias is what the host reports after setting, not the requested
                ' value, so the fit uses what was applied.
                QST.QSTHardware.SetBias(AssignedChannel, Bvals(I))
                biasar(I) = QST.QSTHardware.GetBias(AssignedChannel)
                isensear(I) = 1000 * QST.QSTHardware.HReadLoGain(MeasChannel, 255, 0)
            Next
            bMax = 10000000.0F

            ' Pairs are compared on absolute slope, and bMax starts at 1e7, so the first pair with
            ' a smaller slope replaces it.
            For bd = 0 To UBound(biasar)
                For bt = bd + 1 To UBound(biasar)
                    btmp = System.Math.Abs((isensear(bt) - isensear(bd)) / (biasar(bt) - biasar(bd)))

                    If btmp < bMax Then
                        bMax = btmp : bMinIdx = bd : bMaxidx = bt
                    End If
                Next
            Next

            Dim tb() As Double = New Double() {biasar(bMinIdx), biasar(bMaxidx)}
            Dim tit() As Double = New Double() {isensear(bMinIdx), isensear(bMaxidx)}

            regress.RegressionLin(tb, tit, 1, k, b, el)
            ' The fit is rejected when the square of its third output is below 0.85.
            If (el ^ 2) < 0.85 Then
                Return False
            End If
            QstBOffset = Math.Round(k, 3)

            Return True
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdCalibrateQSTOffs_Click")
            Return False

        Finally
            QST.Barx2G3Parameters.MuxAddr = sm
            QST.Barx2G3Parameters.UseQSTADC = hsreed
            CurrentSenseMode = hrc
            QST.Barx2G3Parameters.ResistanceGainSelect = gs
            QST.QSTHardware.SkipAutoLoGainCal = holdkoff
            ' Restoring the bias last returns the host to the bias it had before the sweep.
            QST.QSTHardware.SetBias(AssignedChannel, voff)

        End Try

    End Function
    ''' <summary>
    ''' Parses the comma-separated AutoCalVals field into doubles; "-100,0,100" yields three values.
    ''' Fewer than two entries returns Nothing, and a non-numeric entry throws.
    ''' </summary>
    Function AutoCalBias() As Double()
        Dim vals As String = EESPI.EEGetField(EEspiFields.AutoCalVals).ToString
        Dim b() As String
        Dim I As Integer, oar() As Double = Nothing
        b = vals.Split(","c)
        If UBound(b) <= 0 Then Return Nothing
        ReDim oar(UBound(b))
        For I = 0 To UBound(oar)
            oar(I) = Double.Parse(b(I))
        Next
        Return oar
    End Function
    ' To be determined with measure of error on resistance as function of VBias
    Property OpampVDepCoef() As Single
        Get
            ' Stored times 1000 in the EEPROM, per range, and divided back on read. MeasureQSTI
            ' multiplies it by the bias.
            If Me.IncreasedRange Then
                Return (Single.Parse(EESPI.EEGetField(EEspiFields.OpAmpVDepCoef2))) / 1000.0F
            Else
                Return (Single.Parse(EESPI.EEGetField(EEspiFields.OpAmpVDepCoef1))) / 1000.0F
            End If
        End Get
        Set(ByVal value As Single)
            If Me.IncreasedRange Then
                EESPI.EESetField(EEspiFields.OpAmpVDepCoef2, FormatEENum((value * 1000.0), 8))
            Else
                EESPI.EESetField(EEspiFields.OpAmpVDepCoef1, FormatEENum((value * 1000.0), 8))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fits the low-gain current against the read-back bias over nine points. The first fit output
    ''' is stored as QstBOffset (3 places) and the second as OpampVDepCoef (8 places), matching the
    ''' offset-plus-bias term MeasureQSTI subtracts. Both are cleared first, and a fit whose third
    ''' output squared is below 0.8 leaves them cleared.
    ''' </summary>
    Function AutoCalVdep() As Boolean

        Dim hrc As Boolean = CurrentSenseMode
        Dim voff As Single, freeAdc As Boolean, sm As Short
        Dim holdkoff As Boolean, gs As Short
        freeAdc = QST.Barx2G3Parameters.UseQSTADC
        holdkoff = QST.QSTHardware.SkipAutoLoGainCal
        voff = QST.QSTHardware.GetBias(AssignedChannel)
        sm = QST.Barx2G3Parameters.MuxAddr
        gs = QST.Barx2G3Parameters.ResistanceGainSelect

        Try
            ' Nine bias points, symmetric about zero in steps of 250.
            Dim biasar() As Single = New Single() {-1000, -750, -500, -250, 0, 250, 500, 750, 1000}
            Dim I As Short, biasred() As Double, isenseRes() As Double, slope As Double, Offset As Double, qparam As Double

            ReDim biasred(biasar.Length - 1)
            ReDim isenseRes(biasar.Length - 1)

            OpampVDepCoef = 0
            QstBOffset = 0
            CurrentSenseMode = True

            If Me.IncreasedRange Then
                QST.Barx2G3Parameters.ResistanceGainSelect = 2
            Else
                QST.Barx2G3Parameters.ResistanceGainSelect = 3
            End If

            QST.Barx2G3Parameters.MuxAddr = 231
            For I = 0 To UBound(biasred)

                QST.QSTHardware.SetBias(AssignedChannel, biasar(I))
                biasred(I) = QST.QSTHardware.GetBias(AssignedChannel)
                isenseRes(I) = 1000 * QST.QSTHardware.HReadLoGain(MeasChannel, 255, 0)

            Next I
            ' The last index is passed as the count argument, as AutoCalIsenseOffsets does with
            ' its two-point fit.
            regress.RegressionLin(biasred, isenseRes, biasred.Length - 1, slope, Offset, qparam)

            If (qparam ^ 2) < 0.8 Then
                AutoCalVdep = False
            Else
                QstBOffset = Math.Round(slope, 3)
                Me.OpampVDepCoef = Math.Round(Offset, 8)
                AutoCalVdep = True
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "AutoCalVDep")
            AutoCalVdep = False
        Finally
            QST.Barx2G3Parameters.MuxAddr = sm
            QST.Barx2G3Parameters.UseQSTADC = freeAdc
            CurrentSenseMode = hrc
            QST.Barx2G3Parameters.ResistanceGainSelect = gs
            QST.QSTHardware.SkipAutoLoGainCal = holdkoff
            QST.QSTHardware.SetBias(AssignedChannel, voff)
        End Try

    End Function

    ''' <summary>
    ''' Not stored in the EEPROM, so it stays 0 unless a caller sets it. MeasureVBias subtracts it
    ''' divided by RRef.
    ''' </summary>
    Property OpampVAdjCoef() As Single

    ''' <summary>
    ''' Calibrated DAC code for zero output, from DacOffset2 in the increased range and DacOFFS
    ''' otherwise. Every bias, phase and saw conversion adds it.
    ''' </summary>
    Property DACOffset() As Single
        Get
            If Me.IncreasedRange Then
                Return (Single.Parse(EESPI.EEGetField(EEspiFields.DacOffset2)))
            Else
                Return (Single.Parse(EESPI.EEGetField(EEspiFields.DacOFFS)))
            End If
        End Get
        Set(ByVal value As Single)
            If Me.IncreasedRange Then
                EESPI.EESetField(EEspiFields.DacOffset2, FormatEENum((value), 8))
            Else
                EESPI.EESetField(EEspiFields.DacOFFS, FormatEENum((value), 8))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Drives eight biases of alternating sign into a known resistor and computes (ROut + knownR)
    ''' times the measured current at each. That product is fitted against the read-back bias, and
    ''' vAdj is stored as (RRef + ROut) times a fitted coefficient. knownR must be positive.
    ''' </summary>
    Function autoCalVAdj(ByVal knownR As Single, ByRef vAdj As Single) As Boolean

        If knownR <= 0 Then Return False
        Dim hrc As Boolean = CurrentSenseMode
        Dim voff As Single, freeAdc As Boolean, sm As Short
        Dim holdkoff As Boolean, gs As Short

        freeAdc = QST.Barx2G3Parameters.UseQSTADC
        holdkoff = QST.QSTHardware.SkipAutoLoGainCal
        voff = QST.QSTHardware.GetBias(AssignedChannel)
        sm = QST.Barx2G3Parameters.MuxAddr
        gs = QST.Barx2G3Parameters.ResistanceGainSelect

        Try
            Dim biasvals() As Single = New Single() {100, -100, 75, -75, 50, -50, 25, -25}
            Dim I As Short, biasred() As Double, biasredvadj() As Double, slope As Double, Offset As Double, qparam As Double
            Dim vtest As Single
            ReDim biasred(biasvals.Length - 1)
            ReDim biasredvadj(biasvals.Length - 1)
            vAdj = 0
            ' vtest picks the resistance gain: knownR 50 and RRef 1000 give 0.5 × 2 × 1000 = 1000,
            ' which falls in the under-3000 band and selects 0. At 5000 or more, the Short keeps
            ' its default 0.
            vtest = 0.5 * Math.Abs((biasvals(0) / knownR) * RRef)
            Dim gtovdivid As Short

            If vtest < 100 Then
                gtovdivid = 3
            ElseIf vtest < 300 Then
                gtovdivid = 2
            ElseIf vtest < 1000 Then
                gtovdivid = 1
            ElseIf vtest < 3000 Then
                gtovdivid = 0
            ElseIf vtest < 5000 Then
                gtovdivid = 4
            End If
            CurrentSenseMode = True

            QST.Barx2G3Parameters.ResistanceGainSelect = gtovdivid
            QST.Barx2G3Parameters.MuxAddr = 231
            For I = 0 To UBound(biasred)
                QST.QSTHardware.SetBias(AssignedChannel, biasvals(I))
                biasred(I) = QST.QSTHardware.GetBias(AssignedChannel)
                biasredvadj(I) = (ROut() + knownR) * MeasureQSTI(100, biasvals(I))
            Next

            regress.RegressionLin(biasred, biasredvadj, biasred.Length - 1, slope, Offset, qparam)

            If (qparam ^ 2) > 0.85 And Offset <> 0 Then 'Offset holds the fit's slope (RegressionLin gives the intercept first)
                vAdj = Math.Round(((Me.RRef + ROut()) * slope), 8)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "AutoCalVAdj")
            Return False
        Finally
            QST.Barx2G3Parameters.MuxAddr = sm
            QST.Barx2G3Parameters.UseQSTADC = freeAdc
            CurrentSenseMode = hrc
            QST.Barx2G3Parameters.ResistanceGainSelect = gs
            QST.QSTHardware.SkipAutoLoGainCal = holdkoff
            QST.QSTHardware.SetBias(AssignedChannel, voff)
        End Try
    End Function
#End Region
#Region "Needed For autorange Code"
    Private Function MeasureQSTI(ByRef Avg As Short, ByVal VB As Single) As Single
        Try
            Dim hm As Single
            hm = QST.QSTHardware.HReadLoGain(MeasChannel, Avg, 0)
            MeasureQSTI = CSng(1000 * (hm - ((QstBOffset + VB * OpampVDepCoef) / 1000))) / RRef
            If MeasureQSTI = 0 Then MeasureQSTI = 0.000001
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "MeasureQSTIBias")
            MeasureQSTI = 0.000001
        End Try
    End Function
    ''' <summary>
    ''' Returns the host bias on MeasChannel minus OpampVAdjCoef / RRef, and hands back ROut as the
    ''' source resistance that ReadResistance subtracts.
    ''' </summary>
    Private Function MeasureVBias(ByVal AVG As Short, ByRef Rconst As Single) As Single 'voltage , calculated  source resistance
        Rconst = CType(ROut, Single)
        MeasureVBias = CType(QST.QSTHardware.GetBias(MeasChannel) - (OpampVAdjCoef / RRef), Single)
    End Function
#End Region

End Class
