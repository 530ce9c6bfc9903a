''' <summary>
''' Names the register numbers (REGS) and the bit masks inside those registers (REGBITS), each
''' stored as a Short. Each mask's prefix names the register it applies to, and code combines a mask
''' with a register value using And to read fields or Or to set them.
''' </summary>
Module gen3Const
    ''' <summary>
    ''' Members are not in numeric order: PAGEADDRESS = 15 sits among higher numbers, so check the
    ''' whole list before adding a value.
    ''' </summary>
    Public Enum REGS As Short
        STATUSREG = 8
        SOFTRESET = 14
        I2CEE = 24
        WRHD0 = 25
        WRHD1 = 26
        ADCREG = 27
        VCLAMPDAC = 40
        DACa = 41
        DACb = 42
        DACc = 43
        DACd = 44
        DACALL = 45

        DCMEAS = 56
        dfh = 57
        ELG1REG = 58
        iso = 60
        acch = 61
        adcctrl = 62
        PAGEADDRESS = 15
        INT6xCONFIG = 88
        INT6xSTATUS = 89
        INT6xTESTENABLE = 90
        BiasPulseConfig = 72
        BiasPulseStatus = 73
        BiasPulseOnTime = 74
        BiasPulseOffTime = 75
        BiasPulseCycleCNT = 76
        BiasPulseSTART = 77
    End Enum
    Public Enum REGBITS As Short
        ''' <summary>
        ''' The S suffix makes &amp;H8000S a Short literal equal to -32768. Plain &amp;H8000 would
        ''' be the Integer 32768, which does not fit this Short enum; the same holds for the other
        ''' &amp;H8000S masks.
        ''' </summary>
        STAT_PWR = &H8000S
        STAT_WRFLT0 = &H2000
        STAT_WRFLT1 = &H4000
        STAT_CABLE1 = &H1000
        STAT_CABLE2 = &H800
        STAT_INDEXt = &H400
        STAT_INDEXB = &H200
        STAT_CLAMP1 = &H100
        STAT_CLAMP2 = &H80
        ''' <summary>
        ''' STAT_INTADDR covers bits 0-2, so (status And STAT_INTADDR) gives 0 to 7 without
        ''' shifting.
        ''' </summary>
        STAT_INTADDR = &H7

        DCMEAS_MUX = &HFF
        ''' <summary>
        ''' DCMEAS_GAIN spans bits 8-11; for example, &amp;HA37 And &amp;HF00 = &amp;HA00, and
        ''' dividing by &amp;H100 gives 10.
        ''' </summary>
        DCMEAS_GAIN = &HF00

        ''' <summary>
        ''' Masks for different registers reuse values: DFH_VOLTMODE, ELG_VOLTMODE and ACCH_CHSEL
        ''' are all 1. Turning a REGBITS value back into a name cannot tell which register it
        ''' belongs to.
        ''' </summary>
        DFH_VOLTMODE = 1
        dfh_currentout = 2
        DFH_VOLTAGEOUT = 4
        DFH_DYNWRITEGATE = 8
        dfh_gainctrl = &H10
        DFH_SENSOR1K = &H20
        DFH_REFLOADOff = &H40
        DFH_SOURCEOUT = &H80
        DFH_NRETURNGROUND = &H200
        DFH_SWITCHCONSTANTFAST = &H1000

        ELG_VOLTMODE = 1
        elg_CURRENTOUT = 2
        elg_VOLTAGEOUT = 4
        ELG_DYNWRITEGATE = 8
        ELG_GAINCTRL = &H10
        ELG_SENSOR1K = &H20
        elg_refloadoff = &H40
        ELG_1SOURCEOUT = &H80
        ELG_2SOURCEOUT = &H100
        ELG_NRETURNGROUND = &H200
        ELG_SWITCHCONSTANTFAST = &H1000

        ISO_MEASPT = &H7
        iso_DFHGND = &H8
        ISO_SHLDGND = &H10
        ISO_ELG1GND = &H20
        ISO_ELG2GND = &H40
        ISO_WRGNDDN = &H80
        ISO_WRGNDUP = &H100
        ''' <summary>
        ''' This two-bit field covers bits 9-10.
        ''' </summary>
        ISO_AUXSENSE = &H600
        ISO_TST2V = &H1000
        ISO_TST200mV = &H2000
        ISO_TST20mV = &H4000

        ACCH_CHSEL = 1
        ACCH_nRDENABLE = 2
        ACCH_RnWCH0 = 4
        ACCH_RnWCH1 = 8
        ACCH_g1 = &H10
        ACCH_G2 = &H20
        ACCH_P1L = &H40
        ACCH_P2L = &H80
        ACCH_HD0ENAB = &H100
        ACCH_HD1ENAB = &H200
        ACCH_BIAS = &H400
        ACCH_DIAG = &H800
        ACCH_GRDEN = &H1000
        ACCH_USEELGFORREAD = &H2000
        ACCH_ACSTATIC = &H4000
        ACCH_ADCchnum = &H8000S

        ADC_AVG = &HFF

        INT6XCONFIG_INTSEL = &H7
        INT6xCONFIG_SIMWRITE = &H8

        int6xSTATUS_POWER = &H3F
        INT6xSTATUS_SNS = &HC0

        INT6xTESTEN_5S = &H3F
        int6xTESTEN_RW = &H3F00
        int6xTESTEN_WRDIS = &H4000
        int6xTESTEN_WREN = &H8000S

        BCFG_H0Stress = &H1
        BCFG_H1Stress = &H2

    End Enum
End Module
