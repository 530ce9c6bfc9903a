' Stand-in for the host program (Quasi97), written from its callers: the tester's own hardware
' (bias per channel, field, flags). It stores what is set and gives it back; its measurements and
' the field read and drive the simulated tester's MTJ cell (SimTester.vb).

Public Class QST2001Plus
    ''' <summary>Raised by GetBias after it read the bias; a handler may replace the value.</summary>
    Public Event GetBiasTerminate(ByVal chan As Short, ByRef Bias As Single)
    ''' <summary>Raised by SetBias before it sets the bias; a handler may act on (or change) it.</summary>
    Public Event SetBiasInitiate(ByVal chan As Short, ByRef Bias As Single)

    Private ReadOnly bias(15) As Single
    Private ReadOnly dcGain(15) As Single
    Private ReadOnly loGainOffset(15) As Single
    Private fieldOe As Single
    ''' <summary>The simulated tester whose cell the measurements read (set when it is made).</summary>
    Friend Tester As SimTester
    ''' <summary>The front end's mux address of the current sense: the low gain reads the pulser's sense resistor.</summary>
    Private Const CurrentSenseMux As Short = 231

    ''' <summary>Hardware version of a QST2002 USB system: 3.0.</summary>
    Public Const HardwareMajor As Integer = 3, HardwareMinor As Integer = 0

    Public Property MRChannel As Short
    Public Property SkipAutoLoGainCal As Boolean
    Public Property ADCSaturatedFlag As Boolean
    Public ReadOnly Property MainEE As New clsEEImage

    ''' <summary>True when this hardware is at least version major.minor.</summary>
    Public Function ValidateHardwareVersion(ByVal major As Integer, ByVal minor As Integer) As Boolean
        Return major < HardwareMajor OrElse (major = HardwareMajor AndAlso minor <= HardwareMinor)
    End Function

    ''' <summary>Sets the bias of a channel in mV.</summary>
    Public Sub SetBias(ByVal ch As Short, ByVal mV As Single)
        Tester.Settle()
        RaiseEvent SetBiasInitiate(ch, mV)
        bias(ch) = mV
    End Sub

    ''' <summary>The bias of a channel in mV.</summary>
    Public Function GetBias(ByVal ch As Short) As Single
        Dim b As Single = bias(ch)
        RaiseEvent GetBiasTerminate(ch, b)
        Return b
    End Function

    ''' <summary>The bias of a channel as set (in current mode mA), without asking the pulsers.</summary>
    Public Function GetReadBias(ByVal ch As Short) As Single
        Return bias(ch)
    End Function

    Public Function GetField(Optional ByVal ch As Short = 0) As Single
        Return fieldOe
    End Function

    ''' <summary>Sets the field (Oe) on the cell; every field reaches the cell this way.</summary>
    Public Sub SetField(Optional ByVal ch As Short = 0, Optional ByVal field As Single = 0)
        Tester.Settle()
        Tester.Cell.ApplyField(field)
        fieldOe = field
    End Sub

    ''' <summary>
    ''' Low-gain reading of a channel (V). On the current-sense mux with the channel's pulser driving:
    ''' (I·RRef + offset + V·VDep)/1000 of that board's sense path (I mA, V its output mV), which
    ''' MeasureQSTI inverts; on an aux/ELG mux the cell's voltage under that DAC's current; on any
    ''' other mux the cell's voltage I·R/1000 (the one cell's, whichever channel biases it).
    ''' </summary>
    Public Function HReadLoGain(ByVal ch As Short, Optional ByVal avg As Short = 1, Optional ByVal mode As Integer = 0) As Single
        Tester.Settle()
        Dim aux As Double? = Tester.FrontEnd.AuxCurrent(ch, Tester.Cell.Resistance)
        If aux.HasValue Then Return CSng(aux.Value * Tester.Cell.Resistance / 1000)
        Dim b As PulserBoard = Tester.Board(ch)
        If Tester.FrontEnd.MuxAddr = CurrentSenseMux AndAlso b IsNot Nothing AndAlso b.Drives Then Return CSng(b.SenseReading(Tester.Current(ch)) / 1000)
        Return CSng(Tester.CellVoltage() / 1000)
    End Function

    ''' <summary>Resistance read on a channel at a bias (V): the cell's.</summary>
    Public Function HReadRes(ByVal ch As Short, ByVal avg As Short, ByVal biasV As Single, Optional ByVal a As Integer = 0, Optional ByVal b As Integer = 0, Optional ByVal c As Integer = 0, Optional ByVal d As Integer = 0) As Single
        Tester.Settle()
        Return CSng(Tester.Cell.Resistance)
    End Function

    ''' <summary>
    ''' Amplitude reading of a channel (V): with the channel's pulser driving (its voltage mode) the
    ''' read channel carries that board's current sense, (I·RRef + offset + V·VDep)/1000, which the
    ''' code's VBias conversions divide by RRef; otherwise (and on an aux/ELG mux, under that DAC's
    ''' current) the magnitude of the cell's voltage.
    ''' </summary>
    Public Function HReadAmp(ByVal ch As Short, ByVal avg As Short) As Single
        Tester.Settle()
        Dim aux As Double? = Tester.FrontEnd.AuxCurrent(ch, Tester.Cell.Resistance)
        If aux.HasValue Then Return CSng(Math.Abs(aux.Value * Tester.Cell.Resistance) / 1000)
        Dim b As PulserBoard = Tester.Board(ch)
        If b IsNot Nothing AndAlso b.Drives Then Return CSng(b.SenseReading(Tester.Current(ch)) / 1000)
        Return CSng(Math.Abs(Tester.CellVoltage()) / 1000)
    End Function

    Public Sub AdjustOffset()
    End Sub

    Public Property DCGainAdditional(ByVal ch As Short) As Single
        Get
            Return dcGain(ch)
        End Get
        Set(ByVal value As Single)
            dcGain(ch) = value
        End Set
    End Property

    Public Property LowGainOffsetAdditional(ByVal ch As Short) As Single
        Get
            Return loGainOffset(ch)
        End Get
        Set(ByVal value As Single)
            loGainOffset(ch) = value
        End Set
    End Property
End Class
