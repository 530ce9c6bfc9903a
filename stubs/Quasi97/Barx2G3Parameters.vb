' Stand-in for the host program (Quasi97), written from its callers: the front-end board's
' settings (Application.Barx2G3Parameters). It stores what is set and gives it back.

Public Class cls2xBarG3
    Private ReadOnly regs As New Dictionary(Of Integer, Integer)

    Public Property PulserSplitterPresent As Boolean
    Public Property SliderType As Short
    Public Property MuxAddr As Short
    Public Property UseQSTADC As Boolean
    Public Property ResistanceGainSelect As Short
    Public Property AmplitudeGainSelect As Short
    Public ReadOnly Property PREEprom1 As New clsEEImage

    ''' <summary>Sets the bits of mask in register reg to value.</summary>
    Public Sub SetRegBits(ByVal reg As Integer, ByVal mask As Integer, ByVal value As Integer)
        regs(reg) = (RegValue(reg) And Not mask) Or (value And mask)
    End Sub

    Private Function RegValue(ByVal reg As Integer) As Integer
        Dim v As Integer
        regs.TryGetValue(reg, v)
        Return v
    End Function

    ''' <summary>The read-ground bit of a channel (none on the stand-in board).</summary>
    Public ReadOnly Property RdGNDBit(ByVal ch As Integer) As Short
        Get
            Return 0
        End Get
    End Property

    Public Sub FastReadHeadGround(ByVal ground As Boolean)
    End Sub

    Public Sub SafeSwitch(ByVal ch As Short, ByVal elgPins As Short, ByVal auxMode As Short, ByVal bias1 As Double, ByVal bias2 As Double, ByVal onInRead As Short)
    End Sub
End Class
