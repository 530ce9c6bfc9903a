' Stand-in for the host program (Quasi97), written from its callers (003's H-Transfer and R-V-H
' scan): the tester's fast field sweep. The field waveform written to the FIFO (Oe per point) is
' stepped through point by point; at each point both read channels are read (HReadAmp, V) and kept
' in µV in the capture buffer pd(channel, point, cycle - 1), which ExtractWaveform copies out for
' the MR channel.

Partial Public Class QST2001Plus
    Private fifo() As Double = {}
    Private captureAverages As Short = 1

    ''' <summary>The input of the capture: True, the read channels.</summary>
    Public Property CaptureInput As Boolean = True

    ''' <summary>Loads the field waveform (Oe per point).</summary>
    Public Sub WriteFIFO(ByVal wave() As Double)
        fifo = CType(wave.Clone(), Double())
    End Sub

    ''' <summary>Sizes the capture buffer: 2 channels, the FIFO's points, cycles.</summary>
    Public Sub ReDimPDBuffer2(ByRef FieldBuf() As Double, ByVal avg As Short, ByVal cycles As Short, ByRef pd(,,) As Single, ByVal symmetrical As Boolean)
        ReDimPDBuffer2(avg, cycles, pd)
    End Sub

    Public Sub ReDimPDBuffer2(ByVal avg As Short, ByVal cycles As Short, ByRef pd(,,) As Single)
        ReDim pd(1, Math.Max(fifo.Length - 1, 0), Math.Max(cycles - 1, 0))
    End Sub

    Public Sub TCSplitSetAvg(ByVal avg As Short)
        captureAverages = Math.Max(avg, 1S)
    End Sub

    Public Sub TCSplitSelectInput(ByVal readChannels As Boolean)
        CaptureInput = readChannels
    End Sub

    ''' <summary>
    ''' Sweeps the FIFO's field and keeps both channels' readings (µV) in slot cycle - 1. Each point
    ''' holds its field for the point time of the capture timing, main EEPROM field 16 (ms; 0 unless
    ''' set), before it is read.
    ''' </summary>
    Public Sub TCSplitCaptureWaveform(ByRef pd(,,) As Single, ByVal cycle As Short, ByVal passes As Short)
        Dim pointNs As Double = Val(MainEE.EEGetField(16)) * 1000000.0
        Tester.Cell.Sweeping = True
        For i As Integer = 0 To Math.Min(fifo.Length, pd.GetLength(1)) - 1
            SetField(FieldChannel, CSng(fifo(i)))
            Tester.Cell.HoldField(fifo(i), pointNs)
            pd(0, i, cycle - 1) = CSng(HReadAmp(0, captureAverages) * 1000000.0)
            pd(1, i, cycle - 1) = CSng(HReadAmp(1, captureAverages) * 1000000.0)
        Next
        Tester.Cell.Sweeping = False
    End Sub

    ''' <summary>Scales the slot's raw samples to µV: the capture keeps µV already.</summary>
    Public Sub TCSplitScaleWaveform2(ByRef pd(,,) As Single, ByVal slot As Integer, ByVal toMicroVolt As Boolean)
    End Sub

    ''' <summary>Samples the capture drops before the first point: none.</summary>
    Public Function TCSplitWastedSamples() As Short
        Return 0
    End Function

    ''' <summary>Captures one cycle of the sweep; capField gets the field of each point.</summary>
    Public Sub CaptureWaveform(ByRef capField() As Double, ByRef VoltBuf() As Double, ByVal avg As Short, ByVal cycle As Short, ByRef pd(,,) As Single, ByVal symmetrical As Boolean)
        TCSplitSetAvg(avg)
        TCSplitCaptureWaveform(pd, cycle, 1)
        capField = CType(fifo.Clone(), Double())
    End Sub

    ''' <summary>VoltBuf gets the MR channel's readings (µV) of cycle.</summary>
    Public Sub ExtractWaveform(ByRef VoltBuf() As Double, ByVal avg As Short, ByVal cycle As Short, ByRef pd(,,) As Single)
        ReDim VoltBuf(pd.GetLength(1) - 1)
        For i As Integer = 0 To UBound(VoltBuf)
            VoltBuf(i) = pd(MRChannel Mod 2, i, cycle - 1)
        Next
    End Sub

    ''' <summary>Reads both channels (V).</summary>
    Public Sub HReadAmpDual(ByVal avg As Short, ByRef v1 As Double, ByRef v2 As Double, ByVal simultaneous As Boolean)
        v1 = HReadAmp(0, avg)
        v2 = HReadAmp(1, avg)
    End Sub
End Class
