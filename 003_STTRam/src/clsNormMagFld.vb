' Fits a curve of (X, Y) samples, with negative X at the start and non-negative X at the end,
' using a straight line around the zero crossing and a logarithmic curve on each side, then maps X
' values through those fits. The constructor validates the lists and calls CalculateCoeff, which
' grows the linear section outward from the zero crossing using running sums held in LinStat, then
' log-fits the remaining points on each side, with the left side's X negated. LinearLeftX and
' LinearRightX stay NaN until that succeeds, and AdjX and GetInitGuess throw until then. AdjX
' solves FcnLeft or FcnRight with NewtonSolver, and the target Y for the solve is stored in
' FcnLeftY or FcnRightY just before it runs.
Option Strict On
Option Explicit On

Imports System.Linq
Imports Quasi97

Public Class clsNormMagFld

#Region "Member Variables"
    Private _XValues As List(Of Double) = Nothing
    Private _YValues As List(Of Double) = Nothing
#End Region

#Region "Data Members"
    ''' <summary>
    ''' Fraction of the point count used as the first chunk size when growing the linear section;
    ''' the constructor also requires it to yield at least one point.
    ''' </summary>
    Const InitialPtFact As Double = 0.1
    ''' <summary>
    ''' Both edge indices stay -1 until CalculateCoeff runs; they mark the outermost points of the
    ''' linear section.
    ''' </summary>
    Dim m_IndexLeft As Integer = -1
    Dim m_IndexRight As Integer = -1
    ''' <summary>
    ''' NaN acts as the not-yet-calculated marker that AdjX and GetInitGuess check.
    ''' </summary>
    Dim m_LinearLeftX As Double = Double.NaN
    Dim m_LinearRightX As Double = Double.NaN
#End Region

#Region "Properties"

    Public ReadOnly Property XValues() As List(Of Double)
        Get
            Return _XValues
        End Get
    End Property

    Public ReadOnly Property YValues() As List(Of Double)
        Get
            Return _YValues
        End Get
    End Property

    Dim m_LinearA As Double

    Public ReadOnly Property LinearA() As Double
        Get
            Return m_LinearA
        End Get
    End Property

    Dim m_LinearB As Double

    Public ReadOnly Property LinearB() As Double
        Get
            Return m_LinearB
        End Get
    End Property

    Dim m_LinearR2 As Double

    Public ReadOnly Property LinearR2() As Double
        Get
            Return m_LinearR2
        End Get
    End Property

    Dim m_RightLogA As Double

    Public ReadOnly Property RightLogA() As Double
        Get
            Return m_RightLogA
        End Get
    End Property

    Dim m_RightLogB As Double

    Public ReadOnly Property RightLogB() As Double
        Get
            Return m_RightLogB
        End Get
    End Property

    Dim m_RightLogR2 As Double

    Public ReadOnly Property RightLogR2() As Double
        Get
            Return m_RightLogR2
        End Get
    End Property

    Dim m_LeftLogA As Double

    Public ReadOnly Property LeftLogA() As Double
        Get
            Return m_LeftLogA
        End Get
    End Property

    Dim m_LeftLogB As Double

    Public ReadOnly Property LeftLogB() As Double
        Get
            Return m_LeftLogB
        End Get
    End Property

    Dim m_LeftLogR2 As Double

    Public ReadOnly Property LeftLogR2() As Double
        Get
            Return m_LeftLogR2
        End Get
    End Property

    Public ReadOnly Property LinearLeftX() As Double
        Get
            Return m_LinearLeftX
        End Get
    End Property

    Public ReadOnly Property LinearRightX() As Double
        Get
            Return m_LinearRightX
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The lists are kept by reference, not copied. Every fitting method reads XValues and YValues,
    ''' so calling CalculateCoeff again later needs KeepData True. With KeepData False both
    ''' references are cleared after the fit.
    ''' </summary>
    Public Sub New(ByRef X As List(Of Double), ByRef Y As List(Of Double), Optional ByVal KeepData As Boolean = False)
        If X.Count <> Y.Count Then Throw New Exception("Number of items in the list is not the same")
        If X.Count = 0 Then Throw New Exception("Data list is empty")
        If X(0) >= 0 Then Throw New Exception("First element of X is not negative")
        If X(X.Count - 1) < 0 Then Throw New Exception("Last element of X is not positive")
        ' CInt rounds half to even, so 5 points give 0.5, which rounds to 0 and is rejected, while
        ' 6 points give 1 and pass.
        If CInt(X.Count * InitialPtFact) <= 0 Then Throw New Exception("Not enough data points")

        _XValues = X
        _YValues = Y

        CalculateCoeff()

        If Not KeepData Then
            _XValues = Nothing
            _YValues = Nothing
        End If

    End Sub
#End Region

#Region "Calculations"


    Dim _FcnLeftY As Double = 0.0#

    Public Property FcnLeftY() As Double
        Get
            Return _FcnLeftY
        End Get
        Set(ByVal Value As Double)
            _FcnLeftY = Value
        End Set
    End Property

    Public Function FcnLeft(ByVal X As Double) As Double
        ' This is the residual of the left log model against the stored target, so its root is the
        ' positive x at which the model reaches FcnLeftY. Newton's method only passes x, which is
        ' why the target travels through the property.
        Return LeftLogA * Math.Log(X) + LeftLogB - Me.FcnLeftY
    End Function

    Public Function DervFcnLeft(ByVal X As Double) As Double
        ' Derivative of A*ln(x) with respect to x; Newton steps divide by it.
        Return LeftLogA / X
    End Function

    Dim _FcnRightY As Double = 0.0#

    Public Property FcnRightY() As Double
        Get
            Return _FcnRightY
        End Get
        Set(ByVal Value As Double)
            _FcnRightY = Value
        End Set
    End Property

    Public Function FcnRight(ByVal X As Double) As Double
        ' Same residual form as FcnLeft, but for the right-side model, with the target taken from
        ' FcnRightY.
        Return RightLogA * Math.Log(X) + RightLogB - Me.FcnRightY
    End Function

    Public Function DervFcnRight(ByVal X As Double) As Double
        Return RightLogA / X
    End Function

    Public Function AdjX(ByVal X As Double,
                         Optional ByRef Y As Double? = Nothing) As Double

        AdjX = X

        If Double.IsNaN(Me.LinearRightX) OrElse Double.IsNaN(Me.LinearLeftX) Then Throw New Exception("Coefficients are not calculated")

        ' FitY is the linear section's prediction at X. Outside the section, X is replaced by the
        ' point where the log model gives that same Y.
        Dim FitY As Double = Me.LinearA * X + Me.LinearB

        If X < Me.LinearLeftX Then
            Me.FcnLeftY = FitY
            ' The left model was fitted on negated X, so the guess is negated into positive
            ' territory and the root is negated back. GetInitGuess(FitY) inverts the linear fit,
            ' so the guess equals X itself.
            AdjX = -NewtonSolver(AddressOf FcnLeft, AddressOf DervFcnLeft, FitY, -GetInitGuess(FitY), 0.001)
        ElseIf X <= Me.LinearRightX Then
            AdjX = X
        Else
            Me.FcnRightY = FitY
            ' Example: with LinearA=2, LinearB=0, RightLogA=4, RightLogB=2 and X=5, FitY is 10 and
            ' the guess is 5. The first Newton step goes to about 6.95, and the solve converges to
            ' e^2, about 7.389, where 4·ln x + 2 = 10.
            AdjX = NewtonSolver(AddressOf FcnRight, AddressOf DervFcnRight, FitY, GetInitGuess(FitY), 0.001)
        End If

        ' Y is written only when the caller passed a value in, so the default Nothing leaves it
        ' untouched.
        If Y.HasValue Then
            Y = FitY
        End If
    End Function

    Private Function ZeroIndex() As Integer
        ' Starts at the middle index. If that point is negative, it walks right to the last index
        ' before a positive X. Otherwise it walks left to the first non-negative X, stopping at
        ' index 1 so that ZeroIndex - 1 is always a valid start for the leftward search.
        ZeroIndex = XValues.Count >> 1
        If XValues(ZeroIndex) < 0 Then
            While ZeroIndex < XValues.Count - 1
                If XValues(ZeroIndex + 1) > 0 Then Exit While
                ZeroIndex += 1
            End While
        Else
            While ZeroIndex > 1
                If XValues(ZeroIndex - 1) < 0 Then Exit While
                ZeroIndex -= 1
            End While
        End If
    End Function

    ''' <summary>
    ''' Running sums over the contiguous range NdxFrom..NdxTo. NdxTo is the growing end, which moves
    ''' up when FwdInc is True and down otherwise. R2 holds the signed correlation that CalcR2
    ''' computes.
    ''' </summary>
    Private Structure LinStat
        Public SumX As Double
        Public SumY As Double
        Public SumXY As Double
        Public SumX2 As Double
        Public SumY2 As Double
        Public R2 As Double
        Public NdxFrom As Integer
        Public NdxTo As Integer
        Public FwdInc As Boolean
    End Structure

    Private Sub CalcCoeff(ByRef Ctxt As LinStat, ByRef A As Double, ByRef B As Double)
        Dim PtCnt As Double = CDbl(Ctxt.NdxTo - Ctxt.NdxFrom + 1)
        ' Ordinary least-squares slope and intercept from the sums. This relies on NdxFrom ≤ NdxTo
        ' so that PtCnt is positive.
        A = (PtCnt * Ctxt.SumXY - Ctxt.SumX * Ctxt.SumY) / (PtCnt * Ctxt.SumX2 - Ctxt.SumX * Ctxt.SumX)
        B = (Ctxt.SumY - A * Ctxt.SumX) / PtCnt
    End Sub

    Private Function CalcR2(ByRef Ctxt As LinStat) As Boolean
        Dim PtCnt As Double = CDbl(Math.Abs(Ctxt.NdxTo - Ctxt.NdxFrom) + 1)
        ' Product of the X and Y spread terms. It is zero or less when all X or all Y in the range
        ' are equal, for example with a single point, and then R2 is left as it was.
        Dim Var As Double = (PtCnt * Ctxt.SumX2 - Ctxt.SumX * Ctxt.SumX) * (PtCnt * Ctxt.SumY2 - Ctxt.SumY * Ctxt.SumY)
        If Var <= 0 Then
            Return False
        Else
            ' Pearson correlation, between -1 and 1; it is not squared.
            Ctxt.R2 = (PtCnt * Ctxt.SumXY - Ctxt.SumX * Ctxt.SumY) / Math.Sqrt(Var)
            Return True
        End If
    End Function

    Private Function CalcAccumR2(ByVal PtCnt As Integer,
                                 ByRef inCtxt As LinStat,
                                 ByRef outCtxt As LinStat) As Boolean
        ' Works on a copy, so the caller can reject the extension and keep its current context.
        outCtxt = inCtxt

        Dim Ndx1 As Integer
        Dim Ndx2 As Integer
        Dim Step1 As Integer
        If inCtxt.FwdInc Then
            Ndx1 = inCtxt.NdxTo + 1
            ' Returns False when the range already reaches the list end, which ends SearchLinear's
            ' loop.
            If Ndx1 >= XValues.Count Then Return False
            Ndx2 = Ndx1 + PtCnt - 1
            ' The chunk is clipped at the list ends. Example: with 10 points, NdxTo=7 and a chunk
            ' of 5, indices 8..9 are added.
            If Ndx2 >= XValues.Count Then Ndx2 = XValues.Count - 1
            Step1 = 1
        Else
            Ndx1 = inCtxt.NdxTo - 1
            If Ndx1 < 0 Then Return False
            Ndx2 = Ndx1 - PtCnt + 1
            If Ndx2 < 0 Then Ndx2 = 0
            Step1 = -1
        End If

        For I As Integer = Ndx1 To Ndx2 Step Step1
            outCtxt.SumX += XValues(I)
            outCtxt.SumY += YValues(I)
            outCtxt.SumXY += XValues(I) * YValues(I)
            outCtxt.SumX2 += XValues(I) * XValues(I)
            outCtxt.SumY2 += YValues(I) * YValues(I)
        Next

        outCtxt.NdxTo = Ndx2

        Return CalcR2(outCtxt)
    End Function

    Private Sub SearchLinear(ByVal zNdx As Integer, ByVal FwdInc As Boolean, ByVal R2Limit As Double, ByRef Ctxt As LinStat)
        Dim TempCtxt As LinStat

        Ctxt.SumX = XValues(zNdx)
        Ctxt.SumY = YValues(zNdx)
        Ctxt.SumXY = XValues(zNdx) * YValues(zNdx)
        Ctxt.SumX2 = XValues(zNdx) * XValues(zNdx)
        Ctxt.SumY2 = YValues(zNdx) * YValues(zNdx)
        Ctxt.R2 = 0.0#
        Ctxt.NdxFrom = zNdx
        Ctxt.NdxTo = zNdx
        Ctxt.FwdInc = FwdInc

        ' Example: with 100 points the chunk starts at 10, then halves to 5, 2, 1 and 0 each time
        ' an extension fails to help.
        Dim PtCnt As Integer = CInt(XValues.Count * InitialPtFact)
        While CalcAccumR2(PtCnt, Ctxt, TempCtxt)
            ' An extension is kept if it raises the correlation or still meets R2Limit. Otherwise
            ' the chunk is halved and retried from the same range, so growth stops once even a
            ' single added point lowers the fit.
            If TempCtxt.R2 > Ctxt.R2 OrElse TempCtxt.R2 >= R2Limit Then
                Ctxt = TempCtxt
            Else
                PtCnt >>= 1
                If PtCnt <= 0 Then Exit While
            End If
        End While
    End Sub

    Private Sub NegateArray(ByRef Src() As Double,
                            ByRef Dest() As Double)
        ' Array.ConvertAll returns a new array, so Dest is replaced even when it is the same
        ' variable as Src.
        Dest = Array.ConvertAll(Of Double, Double)(Src, Function(s) -s)
    End Sub

    Private Sub DoubleToObject(ByRef Src() As Double,
                               ByRef Dest() As Object)
        Dim DToO As Converter(Of Double, Object) = Function(s) CObj(s)
        Dest = Array.ConvertAll(Of Double, Object)(Src, DToO)
    End Sub

    Private Sub ExtractRange(ByVal NdxFrom As Integer,
                             ByVal NdxTo As Integer,
                             ByVal NegVal As Boolean,
                             ByRef RngValX() As Object,
                             ByRef RngValY() As Double)
        ' The left side passes NegVal so its X values become positive, which the log model needs.
        Dim TempData() As Double = XValues.GetRange(NdxFrom, NdxTo - NdxFrom + 1).ToArray
        If NegVal Then NegateArray(TempData, TempData)
        DoubleToObject(TempData, RngValX)
        RngValY = YValues.GetRange(NdxFrom, NdxTo - NdxFrom + 1).ToArray
    End Sub

    Private Function LogFit(ByVal NdxFrom As Integer,
                    ByVal NdxTo As Integer,
                    ByVal NegVal As Boolean,
                    ByRef A As Double,
                    ByRef B As Double,
                    ByRef R2 As Double) As Boolean

        Dim RngValX() As Object = Nothing
        Dim RngValY() As Double = Nothing

        ExtractRange(NdxFrom, NdxTo, NegVal, RngValX, RngValY)

        Dim UpperBound As Short = CShort(UBound(RngValX))
        ' The outputs are received in the order B, A, R2. The upper bound is the last index of the
        ' range, passed as a Short.
        regress.RegressionLog(RngValX, RngValY, UpperBound, B, A, R2)
        ' Only the size of the fit statistic is kept, not its sign.
        R2 = Math.Abs(R2)
        Return True
    End Function

#End Region

    Public Function SearchLinearSection(ByRef IndexLeft As Integer,
                                        ByRef IndexRight As Integer,
                                        ByRef A As Double,
                                        ByRef B As Double,
                                        ByRef R2 As Double,
                                        Optional ByVal R2Limit As Double = 0.9999) As Boolean

        Dim CtxtZToRight As LinStat
        Dim CtxtZToLeft As LinStat

        Dim ZNdx As Integer = ZeroIndex()

        SearchLinear(ZNdx, True, R2Limit, CtxtZToRight)
        ' The left search starts one index below ZNdx, so the two ranges do not overlap and their
        ' sums can be added.
        SearchLinear(ZNdx - 1, False, R2Limit, CtxtZToLeft)

        IndexLeft = CtxtZToLeft.NdxTo
        IndexRight = CtxtZToRight.NdxTo

        Dim CtxtFinal As New LinStat
        CtxtFinal.SumX = CtxtZToRight.SumX + CtxtZToLeft.SumX
        CtxtFinal.SumY = CtxtZToRight.SumY + CtxtZToLeft.SumY
        CtxtFinal.SumXY = CtxtZToRight.SumXY + CtxtZToLeft.SumXY
        CtxtFinal.SumX2 = CtxtZToRight.SumX2 + CtxtZToLeft.SumX2
        CtxtFinal.SumY2 = CtxtZToRight.SumY2 + CtxtZToLeft.SumY2
        ' NdxFrom and NdxTo span the union of both ranges, so CalcCoeff counts every point once.
        CtxtFinal.NdxFrom = CtxtZToLeft.NdxTo
        CtxtFinal.NdxTo = CtxtZToRight.NdxTo
        CtxtFinal.FwdInc = True
        ' If the combined variance is not positive, R2 keeps the zero value from New LinStat.
        CalcR2(CtxtFinal)
        CalcCoeff(CtxtFinal, A, B)
        R2 = CtxtFinal.R2
        Return True

    End Function

    Public Function LogFitLeft(ByVal StartIndex As Integer,
                               ByRef A As Double,
                               ByRef B As Double,
                               ByRef R2 As Double) As Boolean
        ' Fits indices 0 to StartIndex with X negated.
        Return LogFit(0, StartIndex, True, A, B, R2)
    End Function

    Public Function LogFitRight(ByVal StartIndex As Integer,
                                ByRef A As Double,
                                ByRef B As Double,
                                ByRef R2 As Double) As Boolean
        Return LogFit(StartIndex, XValues.Count - 1, False, A, B, R2)
    End Function

    Public Function CalculateCoeff() As Boolean
        ' AndAlso stops at the first False, in which case the edge X values stay NaN. The log fits
        ' start one point outside each end of the linear section.
        CalculateCoeff = SearchLinearSection(m_IndexLeft, m_IndexRight, m_LinearA, m_LinearB, m_LinearR2, 0.9999) AndAlso
                         LogFitRight(m_IndexRight + 1, m_RightLogA, m_RightLogB, m_RightLogR2) AndAlso
                         LogFitLeft(m_IndexLeft - 1, m_LeftLogA, m_LeftLogB, m_LeftLogR2)

        If CalculateCoeff Then
            m_LinearLeftX = XValues(m_IndexLeft)
            m_LinearRightX = XValues(m_IndexRight)
        End If
    End Function

    Public Shared Function NewtonSolver(ByVal Fcn As Func(Of Double, Double),
                                        ByVal DervFcn As Func(Of Double, Double),
                                        ByVal YValue As Double,
                                        ByVal InitGuess As Double,
                                        Optional ByVal AbsErr As Double = 0.001) As Double
        NewtonSolver = InitGuess
        Dim I As Integer
        For I = 1 To 20
            Dim OldSol As Double = NewtonSolver
            ' Standard Newton step; a zero derivative, which means the matching LogA is zero,
            ' makes the step non-finite.
            NewtonSolver -= Fcn(NewtonSolver) / DervFcn(NewtonSolver)
            If Math.Abs(OldSol - NewtonSolver) < AbsErr Then
                Exit For
            End If
        Next

        If I > 20 Then NewtonSolver = Double.NaN
    End Function

    Public Function GetInitGuess(ByVal YValue As Double) As Double
        If Double.IsNaN(Me.LinearRightX) OrElse Double.IsNaN(Me.LinearLeftX) Then Throw New Exception("Coefficients are not calculated")
        ' Inverts Y = LinearA·X + LinearB to get a starting X for the Newton solve.
        Return (YValue - Me.LinearB) / Me.LinearA
    End Function
End Class
