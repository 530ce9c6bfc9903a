' Stand-in for the host program (Quasi97), written from its callers: the tester's own hardware
' (bias per channel, field, flags). It stores what is set and gives it back. The measurements are
' single small methods returning what is stored (or zero); the simulated tester reads its MTJ
' cell there.

Public Class QST2001Plus
    ''' <summary>Raised by GetBias after it read the bias; a handler may replace the value.</summary>
    Public Event GetBiasTerminate(ByVal chan As Short, ByRef Bias As Single)
    ''' <summary>Raised by SetBias before it sets the bias; a handler may act on (or change) it.</summary>
    Public Event SetBiasInitiate(ByVal chan As Short, ByRef Bias As Single)

    Private ReadOnly bias(15) As Single
    Private ReadOnly dcGain(15) As Single
    Private ReadOnly loGainOffset(15) As Single
    Private fieldOe As Single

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
        RaiseEvent SetBiasInitiate(ch, mV)
        bias(ch) = mV
    End Sub

    ''' <summary>The bias of a channel in mV.</summary>
    Public Function GetBias(ByVal ch As Short) As Single
        Dim b As Single = bias(ch)
        RaiseEvent GetBiasTerminate(ch, b)
        Return b
    End Function

    Public Function GetField(Optional ByVal ch As Short = 0) As Single
        Return fieldOe
    End Function

    Public Sub SetField(Optional ByVal ch As Short = 0, Optional ByVal field As Single = 0)
        fieldOe = field
    End Sub

    ''' <summary>Low-gain reading of a channel (V).</summary>
    Public Function HReadLoGain(ByVal ch As Short, ByVal avg As Short, Optional ByVal mode As Integer = 0) As Single
        Return 0
    End Function

    ''' <summary>Resistance read on a channel at a bias (V).</summary>
    Public Function HReadRes(ByVal ch As Short, ByVal avg As Short, ByVal biasV As Single, Optional ByVal a As Integer = 0, Optional ByVal b As Integer = 0, Optional ByVal c As Integer = 0, Optional ByVal d As Integer = 0) As Single
        Return 0
    End Function

    ''' <summary>Amplitude reading of a channel.</summary>
    Public Function HReadAmp(ByVal ch As Short, ByVal avg As Short) As Single
        Return 0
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
