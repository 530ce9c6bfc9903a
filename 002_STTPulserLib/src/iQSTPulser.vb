Imports Quasi97

''' <summary>
''' Joins the generator and measurement contracts, so one reference reaches pulse control and
''' bias measurement alike.
''' </summary>
Public Interface iQSTPulser
    Inherits iQSTPulseGenerator
    Inherits iQSTPulserMeas


    ReadOnly Property Present() As Boolean
    ReadOnly Property DeviceName() As String
    ReadOnly Property PulserType() As PulserSysType


    Function GetCustom(ByVal id As String) As String
    Sub SetCustom(ByVal id As String, ByVal val As String)

    Enum PulserSysType As Byte
        eISI
        eExtGen
        SingleOutputPulserSys = eISI
        DualOutputPulserSys = eExtGen
    End Enum
End Interface

Public Interface iQSTPulseGenerator
    Sub StartSequence()
    Sub AbortSequence() ' added for compatibillity with other pulsers

    Sub StartSequenceNew(Optional ByRef InitThresh As Int16 = 0)

    Sub GetPhasePattern(ByRef p0 As Single, ByRef p1 As Single, ByRef p2 As Single, ByRef p3 As Single)
    Sub SetPhasePattern(ByRef p0 As Single, ByRef p1 As Single, ByRef p2 As Single, ByRef p3 As Single)

    ''' <summary>
    ''' Overloads the four-Single form; the argument types pick the version, and this one
    ''' carries a per-phase amplitude and width array.
    ''' </summary>
    Sub GetPhasePattern(ByRef setup() As Phase64Pulse)
    Sub SetPhasePattern(ByRef setup() As Phase64Pulse)

    Enum e64PhaseModes As Byte
        ePrecision
        eUniform
    End Enum

    Enum PulserModes As Byte
        eReset
        eStatic
        eSAW
        e2Phase
        e4Phase
        e64Phase
        ''' <summary>
        ''' Values 0 to 5 follow declaration order and 6 has no member; since TestMode is Int16,
        ''' reordering or inserting members changes the stored numbers.
        ''' </summary>
        e4PhaseTest = 7
        eRampTest = 8
    End Enum

    Property e64Mode() As e64PhaseModes

    Sub GetSawPattern(ByRef FromVal As Single, ByRef toVal As Single, ByRef stepval As Single)
    ''' <summary>
    ''' When isNormalMTJ is omitted it is True.
    ''' </summary>
    Sub SetSAWPattern(ByRef FromVal As Single, ByRef toVal As Single, ByRef stepval As Single, Optional ByVal isNormalMTJ As Boolean = True)

    Function CheckRunStatus() As Boolean ' true if active
    Sub SaveContext(ByRef ctxt As SetupContext)
    Sub RestoreContext(ByRef ctxt As SetupContext)

    ''' <summary>
    ''' A value type, but Phase64 is an array reference, so a copied context shares its Phase64
    ''' elements with the original.
    ''' </summary>
    Structure SetupContext
        Dim PhaseWidth As Single
        Dim TestMode As Int16
        Dim Repeatitions As Single
        Dim P1 As Single
        Dim P2 As Single
        Dim P3 As Single
        Dim P4 As Single
        Dim Phase64() As Phase64Pulse
        Dim ContinuousMode As Int16
    End Structure
    Structure Phase64Pulse
        Dim PhaseAmp As Single
        Dim PhaseWidth As Single
    End Structure

    'properties
    ' p0 saw start magnitude
    ' p1 saw peak magnitude, if -1 then 2 phase pulse
    ' p2 smallest area = (2*i*p3+1)*vmin*p2
    ' p3 equields area = 2*i*p3*Vmax*p2
    ReadOnly Property MinPulseWidth() As Single
    ReadOnly Property MaxPulseWidth() As Single
    ReadOnly Property MaxRepetitions() As Single
    ReadOnly Property SerialNumber() As String
    Function TestModeSupported(ByVal mode As PulserModes) As Boolean

    Property PhaseWidth() As Single
    Property Repeatitions() As Single
    Property TestMode() As Int16
    ''' <summary>
    ''' Int16, though the comment speaks of True; callers pass numeric values.
    ''' </summary>
    Property ContinuousMode() As Int16 'True for continuous activation of Barx2G3 pulser
    Property MeasUnit() As Int16

End Interface


Public Interface iQSTPulserMeas

    ReadOnly Property MeasChannel() As Int16
    ReadOnly Property MinVBias() As Single
    ReadOnly Property MaxVBias() As Single
    'empty string if no revision 2
    ReadOnly Property PulserBiasOffset() As String
    Property CurrentSenseMode() As Boolean ' ture current sense, false adc sense
    ''' <summary>
    ''' Int16 here as well, not Boolean, despite the true/false wording.
    ''' </summary>
    Property IncreasedRange() As Int16    'true indicates the expand measurement range 
    'for low resistances. Note the incresed resolution is only availably with BARx2GE with R2 boards
    ' the true value is returned is resistance measurements are less than 5ohn...
    Property QstBOffset() As Double
    Property OpampVDepCoef() As Single
    Property RRef() As Double
    Property OpampVAdjCoef() As Single
    ''' <summary>
    ''' Auto calibrates the bias offset input. It returns 3 auto values 
    ''' elements element(0)=negative offset, element(1)=positive offset, element(2)=mean
    ''' </summary>
    ''' <remarks>Must be set to hi current density or non precision pulse mode</remarks>
    Function AutoCalBias() As Double()

    ''' <summary>
    ''' Automatic calibration of sense resistor switches.
    ''' </summary>
    ''' <param name="Bvals">returns the calibrated resistor values</param>
    Function AutoCalIsenseOffsets(ByRef Bvals() As Double) As Boolean


    Function Comparator() As Int16
    Function GetVBias() As Single
    Function LoadTestResults(ByRef ResultAr(,) As Int32) As Int16


    Sub LoadTransitionCounters(ByRef PosTrans As Int32, ByRef NegTrans As Int32)

    Function ROut() As Double        'sens resistance

    ''' <summary>
    ''' Both arguments are ByRef, so an implementation may change the caller's variables; the
    ''' Single result is the bias actually applied.
    ''' </summary>
    Function SetVBias(ByRef value As Single, Optional ByRef avgof As Short = 1) As Single

End Interface
