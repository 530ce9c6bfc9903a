''' <summary>
''' Builds and transforms zero-based Double arrays for waveform work: triangle and sine generators,
''' plus element-wise scaling, addition, subtraction, reversal, slicing, filling, absolute value,
''' summing and a max/min search. The generators take phase in degrees and frequency in cycles per
''' sample. Most routines size their result from the first input's upper bound, so paired inputs
''' must be at least that long. TriangleWave leaves its ByRef phase at the last sample's phase,
''' while SineWave leaves it unchanged.
''' </summary>
Module modArrayFunc
    Public Function TriangleWave(ByVal nsamples As Integer, ByVal Amp As Double, ByVal Freq As Double, ByRef phase As Double) As Double()
        Dim wave() As Double
        Dim phi0 As Double
        Dim i As Integer
        phi0 = phase
        ReDim wave(0 To nsamples - 1)
        ' Converts cycles per sample to degrees per sample; 0.25 gives 90 degrees between samples.
        Freq *= 360.0R
        For i = 0 To UBound(wave)
            phase = phi0 + Freq * i
            wave(i) = Amp * Tri(phase)
        Next i
        Return wave
    End Function

    ''' <summary>
    ''' Maps degrees to a unit triangle: rising 0 to 1 over 0-90, falling 1 to -1 over 90-270,
    ''' rising -1 to 0 over 270-360. For example, 135 gives 2*(1-0.75)=0.5.
    ''' </summary>
    Private Function Tri(ByVal p As Double) As Double
        p = p Mod 360.0R
        ' Mod keeps the dividend's sign, so negative phases are shifted into range; -30 becomes
        ' 330.
        If p < 0.0R Then p += 360.0R
        If p >= 0.0R And p < 90.0R Then
            Return 2 * p / 180.0R
        ElseIf p >= 90.0R And p < 270.0R Then
            Return 2 * (1.0R - p / 180.0R)
        Else
            Return 2 * (p / 180.0R - 2.0R)
        End If
    End Function

    Public Function SineWave(ByVal nsamples As Integer, ByVal Amp As Double, ByVal Freq As Double, ByRef phase As Double) As Double()
        'given the phase, generate sine wave for n samples
        Dim sin() As Double
        Dim i As Integer
        Dim dtheta As Double
        Freq *= 360.0R
        Const deg2rad As Double = Math.PI / 180.0R
        ReDim sin(0 To nsamples - 1)
        For i = 0 To UBound(sin)
            ' Phase and step are in degrees and are turned into radians only for Math.Sin.
            dtheta = deg2rad * (phase + Freq * i)
            sin(i) = Amp * Math.Sin(dtheta)
        Next
        Return sin
    End Function

    Public Function LinEvArray(ByVal src() As Double, ByVal sl As Double, ByVal offs As Double) As Double()
        Dim i As Integer
        Dim v() As Double
        ReDim v(0 To UBound(src))
        For i = 0 To UBound(src)
            v(i) = (src(i) * sl) + offs
        Next i
        Return v
    End Function

    Public Function AddArray(ByVal a1() As Double, ByVal a2() As Double) As Double()
        Dim i As Integer
        Dim sum() As Double
        ' Length comes from a1; if a2 is shorter, indexing throws.
        ReDim sum(0 To UBound(a1))
        For i = 0 To UBound(sum)
            sum(i) = a1(i) + a2(i)
        Next
        Return sum
    End Function

    Public Function SubArray(ByVal a1() As Double, ByVal a2() As Double) As Double()
        Dim i As Integer
        Dim sum() As Double
        ReDim sum(0 To UBound(a1))
        For i = 0 To UBound(sum)
            sum(i) = a1(i) - a2(i)
        Next
        Return sum
    End Function

    Public Function Reverse1D(ByVal arr() As Double) As Double()
        Dim rev() As Double
        Dim i, cnt As Integer
        cnt = UBound(arr)
        ReDim rev(0 To UBound(arr))
        For i = 0 To UBound(arr)
            ' cnt walks down from the last index, so element i lands at UBound - i.
            rev(cnt) = arr(i)
            cnt -= 1
        Next
        Return rev
    End Function

    Public Function Subset1D(ByVal arr() As Double, ByVal fridx As Integer, ByVal numElements As Integer) As Double()
        Dim arrsub() As Double
        Dim i, cnt As Integer
        cnt = 0
        ' Copies numElements items starting at fridx; fridx + numElements - 1 must be a valid
        ' index of arr.
        ReDim arrsub(0 To numElements - 1)
        For i = fridx To fridx + numElements - 1
            arrsub(cnt) = arr(i)
            cnt += 1
        Next
        Return arrsub
    End Function
    Public Sub SetArray(ByRef Arr() As Double, ByVal lev As Double)
        Dim i, n As Integer
        n = UBound(Arr)
        For i = 0 To n
            Arr(i) = lev
        Next
    End Sub

    Public Function AbsArray(ByRef var() As Double) As Double()
        Dim n As Integer = UBound(var)
        Dim AbsVar(0 To n) As Double
        Dim i As Integer
        For i = 0 To n
            AbsVar(i) = Math.Abs(var(i))
        Next
        Return AbsVar
    End Function

    Public Function SumArray(ByVal var() As Double) As Double
        Dim s As Double
        Dim i As Integer
        Try
            ' Any exception raised while summing makes the function return 0 instead of
            ' propagating.
            s = 0
            For i = 0 To UBound(var)
                s += var(i)
            Next
            Return s
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub MaxMin1D(ByVal dar() As Double, ByRef VMax As Double, ByRef imax As Integer, ByRef vMin As Double, ByRef imin As Integer, Optional ByVal startIdx As Integer = 0, Optional ByVal stopidx As Integer = -1)
        Dim i0 As Integer
        If stopidx = -1 Then
            stopidx = UBound(dar)
        End If
        ' The maximum starts at startIdx and the minimum at stopidx, and both are compared
        ' strictly. So imax is the earliest maximum. imin stays at stopidx when that element is a
        ' minimum, otherwise it is the earliest minimum. For example, [3,1,1] gives imax 0 and
        ' imin 2.
        imax = startIdx : imin = stopidx
        For i0 = startIdx To stopidx
            If dar(i0) > dar(imax) Then imax = i0
            If dar(i0) < dar(imin) Then imin = i0
        Next
        VMax = dar(imax)
        vMin = dar(imin)
    End Sub

End Module
