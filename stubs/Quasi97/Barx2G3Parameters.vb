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

    ''' <summary>
    ''' Switches aux/ELG channel ch (eDACCHAN): its pin selection and mode, both DACs of its pair
    ''' (bias1 the even, bias2 the odd one) and whether it drives (enable).
    ''' </summary>
    Public Sub SafeSwitch(ByVal ch As Short, ByVal pins As Short, ByVal mode As Short, ByVal bias1 As Double, ByVal bias2 As Double, ByVal enable As Short)
        ELGPins(ch) = pins
        AuxBiasMode(ch) = mode
        AuxBias(ch And Not 1) = CSng(bias1)
        AuxBias((ch And Not 1) + 1) = CSng(bias2)
        AuxBiasEnable(ch) = enable
    End Sub

    ''' <summary>
    ''' The current (mA) through a load of r Ohm from the aux/ELG DAC that the selected mux reads on
    ''' read channel ch: DAC ch on the aux (DFH) muxes, DAC 2 + ch on the ELG muxes, its value while
    ''' enabled, less what the input's 500 kOhm takes unless FeatureVector has bit 4; Nothing on the
    ''' read path's muxes.
    ''' </summary>
    Friend Function AuxCurrent(ByVal ch As Integer, ByVal r As Double) As Double?
        Dim dac As Integer
        Select Case MuxAddr
            Case &HFC, &H99 : dac = ch And 1
            Case &HFD, &HBA, &HFE, &HDB, &H7F, &H66, &HF8, 152 : dac = 2 + (ch And 1)
            Case Else : Return Nothing
        End Select
        Return If(AuxBiasEnable(dac) <> 0, AuxBias(dac), 0) * If(CheckFeatureBit(4), 1, 500000 / (r + 500000))
    End Function
End Class
