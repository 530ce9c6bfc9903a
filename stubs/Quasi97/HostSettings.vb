' Stand-in for the host program (Quasi97), written from its callers (the add-ins' start-up code and
' tests): the host's parameter groups (system, options, DUT board, status, normalisation,
' grading) and the tester's settings the add-ins read and set. Plain: each holds what is set and
' gives it back; the defaults are those of the configured tester (a QST2002 USB system with a
' 2xBar Gen3 front end and a field of +-1000 Oe).

Partial Public Class Application
    ''' <summary>The measurement channels of the front end.</summary>
    Public Enum Channels As Byte
        RD
        aux
        elga
        elgb
        elgc
        elgd
    End Enum

    ''' <summary>The test (or parameter set) whose parameters the host shows as current.</summary>
    Public Property CurTestParameters As clsQSTTestNET
    Public ReadOnly Property DutBoardParameters As New clsDutBoard
    Public ReadOnly Property SystemParameters As New clsSystem
    Public ReadOnly Property OptionsParameters As New clsOptions
    Public ReadOnly Property Normalization As New clsNormalization
    Public ReadOnly Property GradingParameters As New clsGrading
    Public ReadOnly Property QstStatus As New clsStatus
    Public ReadOnly Property GetMainModNew As New clsMainMod

    ''' <summary>The tester hardware (the same object as QSTHardware).</summary>
    Public ReadOnly Property Hardware As QST2001Plus
        Get
            Return QSTHardware
        End Get
    End Property
End Class

''' <summary>The DUT board: its interface mode (0..3).</summary>
Public Class clsDutBoard
    Public Property DutInterface As Short
End Class

''' <summary>The system parameters of the tester.</summary>
Public Class clsSystem
    ''' <summary>Largest bias voltage the bias source gives (V).</summary>
    Public Property ClampVoltage As Single = 2
    ''' <summary>The field the magnet rests at between tests (Oe).</summary>
    Public Property DefaultField As Single = 0
    Public Property FieldChannel As Short = 0
    ''' <summary>Largest field magnitude (Oe).</summary>
    Public Property MaximumField As Single = 1000
    ''' <summary>Time the head is biased before a test (ms).</summary>
    Public Property PreHeatTime As Single = 0
    ''' <summary>The resistance gain range of the system.</summary>
    Public Property ResGain As Short = 0
    ''' <summary>Start value of the aux bias DAC when a voltage is sought.</summary>
    Public Property VIBias As Single = 1
    ''' <summary>The field is reversed in software (the transfer curve is mirrored).</summary>
    Public Property SoftwareFieldReverse As Boolean
End Class

''' <summary>The host's options of logging and result handling.</summary>
Public Class clsOptions
    Public Property AutoClearResults As Boolean
    Public Property LogIndividualInProduction As Boolean
    Public Property LogPlots As Boolean
    Public Property LogRawData As Boolean
    Public Property LogRawResults As Boolean
    Public Property LogStatistics As Boolean
    Public Property LogTransferRawData As Boolean
    ''' <summary>Names of the statistics the options leave out of the result grids.</summary>
    Public ReadOnly Property HiddenStats As New List(Of String)

    Public Function ExportStatsFromOptions() As List(Of String)
        Return New List(Of String)(HiddenStats)
    End Function
End Class

''' <summary>Normalisation of results: none is configured, so each value stays as measured.</summary>
Public Class clsNormalization
    Public Sub InitTest(ByVal TestID As String, ByVal Setup As Integer)
    End Sub

    Public Sub InitTest2(ByVal TestID As String, ByVal Setup As Integer)
    End Sub

    ''' <summary>Applies the adaptive parameters of the test setup: none are configured.</summary>
    Public Sub GetAdaptParam(ByVal TestID As String, ByVal Setup As Integer, Optional ByVal param As String = "", Optional ByVal flags As Integer = 0)
    End Sub

    Public Sub GetAdaptParam2(ByVal TestID As String, ByVal Setup As Integer, Optional ByVal param As String = "", Optional ByVal flags As Integer = 0)
    End Sub

    Public Sub AddResultforRecordNET(ByVal TestID As String, ByVal Setup As Integer, Optional ByVal param As String = "", Optional ByVal rslt As ResultNet = Nothing)
    End Sub

    Public Sub AddResultforRecordNET2(ByVal TestID As String, ByVal Setup As Integer, ByVal param As String, ByVal rslt As ResultNet)
    End Sub

    ''' <summary>value is normalised to value * norm0 + norm1: 1 and 0.</summary>
    Public Sub GetNormParams(ByVal resultName As Object, ByRef norm0 As Double, ByRef norm1 As Double)
        norm0 = 1 : norm1 = 0
    End Sub
End Class

''' <summary>Grading of results: no grades are configured.</summary>
Public Class clsGrading
    Public Sub GradeTestNet(ByVal test As clsQSTTestNET, Optional ByVal flags As Integer = 0)
    End Sub

    Public Sub GradeTestNet2(ByVal test As clsQSTTestNET, Optional ByVal flags As Integer = 0)
    End Sub
End Class

''' <summary>The host's status line and progress per running object.</summary>
Public Class clsStatus
    Private ReadOnly progress As New Dictionary(Of Object, Single)

    Public Property Message As String = ""

    Public Property ProgressDual(ByVal owner As Object) As Single
        Get
            Dim p As Single
            progress.TryGetValue(owner, p)
            Return p
        End Get
        Set(ByVal value As Single)
            progress(owner) = value
        End Set
    End Property
End Class

''' <summary>The host's main module: the test shown and the pre-heat timer.</summary>
Public Class clsMainMod
    Public Property tmrPreHeatEnabled As Boolean
    Public Property CurTestNet As Object
End Class

Partial Public Class QuasiParameters
    Private ReadOnly polarity As New Dictionary(Of Short, Short)

    ''' <summary>The field polarity of a head: 0 normal, 1 reversed.</summary>
    Public Property GetFieldPolarity(ByVal head As Short) As Short
        Get
            Dim p As Short
            polarity.TryGetValue(head, p)
            Return p
        End Get
        Set(ByVal value As Short)
            polarity(head) = value
        End Set
    End Property

    ''' <summary>The head on a channel: head n is on channel n.</summary>
    Public ReadOnly Property HeadByChannel(ByVal ch As Short) As Short
        Get
            Return ch
        End Get
    End Property

    ''' <summary>Logs a test's results to the setup's log: the host stand-in keeps them in the test's colResults only.</summary>
    Public Sub LogResults(ByVal test As Object, Optional ByVal logStats As Short = 1, Optional ByVal logRaw As Short = 1, Optional ByVal logPlots As Short = 1, Optional ByVal append As Boolean = True)
    End Sub

    Public Sub LogResults2(ByVal test As Object, Optional ByVal logStats As Short = 1, Optional ByVal logRaw As Short = 1, Optional ByVal logPlots As Short = 1, Optional ByVal append As Boolean = True)
    End Sub
End Class

Partial Public Class cls2xBarG3
    ''' <summary>The aux/ELG DACs: DFH and ELG of channel A (0, 2) and B (1, 3).</summary>
    Public Enum eDACCHAN As Short
        A_DFH1 = 0
        B_DFH1 = 1
        A_ELG1 = 2
        B_ELG1 = 3
    End Enum

    ''' <summary>Aux bias modes.</summary>
    Public Enum EAuxMode As Short
        ExtMeasure = 4
    End Enum

    ''' <summary>The ELG pin selections.</summary>
    Public Enum eELGPins As Short
        ELGA = 1
        ELGB = 2
        ELGC = 4
        ELGD = 5
    End Enum

    Private ReadOnly auxBiasValues(7) As Single
    Private ReadOnly auxEnable(7) As Short
    Private ReadOnly auxMode(7) As Short
    Private ReadOnly auxOnInRead(7) As Short
    Private ReadOnly elgPinValues(7) As Short
    Private ReadOnly isoOffsets(1) As Single
    Private ReadOnly isoAmpOffsets(1) As Single
    Private ReadOnly isoGains() As Single = {1, 1}

    Public Property Present As Boolean = True
    Public Property SkipProbeCardRead As Boolean
    Public Property DisableSenseRescompforCalibration As Boolean
    Public Property Gen3B As Boolean
    ''' <summary>Feature bits of the front end.</summary>
    Public Property FeatureVector As Integer
    Public Property ISOMuxAddr As Short
    Public Property ISOGroundOutputs As Short
    Public Property ISOGroundReturns As Short

    Public Function CheckFeatureBit(ByVal bit As Integer) As Boolean
        Return (FeatureVector And bit) <> 0
    End Function

    ''' <summary>The aux bias DAC of a channel (eDACCHAN).</summary>
    Public Property AuxBias(ByVal ch As Integer) As Single
        Get
            Return auxBiasValues(ch)
        End Get
        Set(ByVal value As Single)
            auxBiasValues(ch) = value
        End Set
    End Property

    ''' <summary>The largest value of an aux bias DAC (mA; its 32768 counts span it).</summary>
    Public ReadOnly Property AuxBiasMaxVal(ByVal ch As Integer, ByVal mode As EAuxMode) As Single
        Get
            Return 10
        End Get
    End Property

    Public Property AuxBiasEnable(ByVal ch As Integer) As Short
        Get
            Return auxEnable(ch)
        End Get
        Set(ByVal value As Short)
            auxEnable(ch) = value
        End Set
    End Property

    Public Property AuxBiasMode(ByVal ch As Integer) As Short
        Get
            Return auxMode(ch)
        End Get
        Set(ByVal value As Short)
            auxMode(ch) = value
        End Set
    End Property

    Public Property AuxBiasOnInReadMode(ByVal ch As Integer) As Short
        Get
            Return auxOnInRead(ch)
        End Get
        Set(ByVal value As Short)
            auxOnInRead(ch) = value
        End Set
    End Property

    Public Property ELGPins(ByVal ch As Integer) As Short
        Get
            Return elgPinValues(ch)
        End Get
        Set(ByVal value As Short)
            elgPinValues(ch) = value
        End Set
    End Property

    ''' <summary>The isolation amplifier's offsets and gains per channel.</summary>
    Public ReadOnly Property ISOMeasureOffset(ByVal ch As Integer) As Single
        Get
            Return isoOffsets(ch)
        End Get
    End Property

    Public ReadOnly Property ISOAmpOffset(ByVal ch As Integer) As Single
        Get
            Return isoAmpOffsets(ch)
        End Get
    End Property

    Public ReadOnly Property ISOMeasureGain(ByVal ch As Integer) As Single
        Get
            Return isoGains(ch)
        End Get
    End Property

    ''' <summary>Calibrates the low-gain path: the stand-in front end needs no calibration.</summary>
    Public Sub AutoLoGainCal(ByVal mode As Short, ByVal ch As Short)
    End Sub
End Class

Partial Public Class QST2001Plus
    Private ReadOnly regBits As New Dictionary(Of Integer, Integer)

    Public Property Present As Boolean = True
    ''' <summary>The tester configuration: 8, a 2xBar Gen3 front end.</summary>
    Public Property TesterConfig As Short = 8
    Public Property DualChanMode As Boolean
    Public Property SensorsEnabled As Boolean = True
    Public Property SkipFieldinAdjustoffset As Boolean
    Public Property CalSwitch As Boolean
    Public Property PreampHV As Boolean
    Public Property FieldChannel As Short = 0
    ''' <summary>Field range (Oe).</summary>
    Public Property MaxField As Single = 1000
    Public Property MinField As Single = -1000
    ''' <summary>Field per volt of the field DAC (Oe/V) and the DAC's step (V).</summary>
    Public Property FieldGain As Single = 100
    Public Property FieldDacRes As Single = 10.0F / 32768
    Public Property FieldOffset As Single = 0
    Public Property FieldPolarity As Short
    ''' <summary>System feature bits: 4 = fast (FIFO) field transfer.</summary>
    Public Property Features As Integer = 4

    Public Function GetFeature() As Integer
        Return Features
    End Function

    Public Function CheckFeatureBit(ByVal bit As Integer) As Boolean
        Return (Features And bit) <> 0
    End Function

    ''' <summary>Switches the preamp's high-voltage supply.</summary>
    Public Sub PreampABHV(ByVal onOff As Boolean)
        PreampHV = onOff
    End Sub

    ''' <summary>Sets the field without waiting for it to settle.</summary>
    Public Sub SetFieldNoDelay(ByVal ch As Short, ByVal field As Single)
        SetField(ch, field)
    End Sub

    ''' <summary>Adjusts the read channels' offsets: the stand-in has none to adjust.</summary>
    Public Sub AdjustOffsetSmart(ByVal mode As Short, ByVal withField As Boolean)
    End Sub

    ''' <summary>The bits of mask of control register reg.</summary>
    Public Function GetRegBits(ByVal mask As Integer, ByVal reg As Integer) As Short
        Dim v As Integer
        regBits.TryGetValue(reg, v)
        Dim r As Integer = v And mask And &HFFFF
        Return CShort(If(r > 32767, r - 65536, r))
    End Function

    Public Sub SetRegBits(ByVal mask As Integer, ByVal reg As Integer, ByVal value As Integer)
        Dim v As Integer
        regBits.TryGetValue(reg, v)
        regBits(reg) = (v And Not mask) Or (value And mask)
    End Sub
End Class
