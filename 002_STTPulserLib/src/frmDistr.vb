' Collects a series of single-precision samples and plots each one against its 1-based sample
' number on the current subset of the grfData chart, while showing the running min, max, average
' and range in text boxes. ResetStats clears the accumulators and the current subset, and
' AddSample then feeds the series one value at a time. The subset buttons change SubsOffs, which
' picks the subset that later samples are written to, so new runs overlay earlier ones. Load fills
' Colors, which cmdAddSubset reads.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Friend Class frmDistr
    Inherits System.Windows.Forms.Form

    Public SubsOffs As Short

    Private Colors() As System.Drawing.Color
    Private MinVal, MaxVal, Sum As Single
    Private SamplesCollected As Integer

    Private YSamples() As Single

    Private Sub cmdResetSubset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetSubset.Click
        ' Going back to one subset with SubsOffs 0 sends later samples to the first subset again.
        grfData.PeData.Subsets = 1
        grfData.PeData.RandomSubsetsToGraph(-1) = 0
        SubsOffs = 0
    End Sub

    Private Sub cmdAddSubset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddSubset.Click
        SubsOffs = SubsOffs + 1
        grfData.PeData.Subsets = SubsOffs + 1
        ' The colour index reduces to SubsOffs Mod 5, so with SubsOffs 6 the colour is Colors(1).
        grfData.PePlot.SubsetColors(SubsOffs) = Colors(((SubsOffs + 1) - 1) Mod (UBound(Colors) + 1))
        grfData.PePlot.SubsetLineTypes(SubsOffs) = Gigasoft.ProEssentials.Enums.LineType.MediumSolid
    End Sub

    Private Sub frmDistr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        grfData.PeData.NullDataValueX = 0
        ReDim Colors(4)
        grfData.PePlot.Method = CType(8, Gigasoft.ProEssentials.Enums.SGraphPlottingMethod)

        Colors(0) = System.Drawing.ColorTranslator.FromWin32(RGB(80, 255, 80))
        Colors(1) = System.Drawing.ColorTranslator.FromWin32(RGB(0, 255, 255))
        Colors(2) = System.Drawing.ColorTranslator.FromWin32(RGB(255, 255, 0))
        Colors(3) = System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 255))
        Colors(4) = System.Drawing.ColorTranslator.FromWin32(RGB(255, 255, 255))

        grfData.PePlot.SubsetColors(0) = Colors(0)
    End Sub

    Public Sub ResetStats()
        ' These are sentinels, so the first sample in range replaces both.
        MinVal = 1000000
        MaxVal = -1000000
        Sum = 0
        SamplesCollected = 0

        txtMin.Text = "-"
        txtMax.Text = "-"
        txtAverage.Text = "-"
        txtRange.Text = "-"
        txtSTD.Text = "-"

        ' Setting X to 0 matches NullDataValueX from Load, so old points in this subset count as
        ' null.
        For I As Short = 0 To grfData.PeData.Points - 1
            grfData.PeData.X(SubsOffs, I) = 0
        Next

        ReDim YSamples(0)
        grfData.PeFunction.ReinitializeResetImage()
    End Sub

    Public Sub AddSample(ByRef v As Single)
        If v < MinVal Then MinVal = v
        If v > MaxVal Then MaxVal = v

        Sum = Sum + v
        ' SamplesCollected is an Integer, so long runs without a reset keep counting.
        SamplesCollected = SamplesCollected + 1

        ReDim Preserve YSamples(SamplesCollected - 1)
        YSamples(SamplesCollected - 1) = v

        ' X is the sample count, so it is never 0. For example, the third sample sits at index 2
        ' with X = 3.
        grfData.PeData.X(SubsOffs, SamplesCollected - 1) = SamplesCollected
        grfData.PeData.Y(SubsOffs, SamplesCollected - 1) = v

        txtMin.Text = CStr(Round(MinVal, 4))
        txtMax.Text = CStr(Round(MaxVal, 4))
        ' For samples 1, 2 and 4, the average is 7/3, shown as 2.333.
        txtAverage.Text = CStr(Round(Sum / SamplesCollected, 3))
        txtRange.Text = CStr(Round(MaxVal - MinVal, 4))

        grfData.Invalidate()
        ' This lets the invalidated chart repaint while the caller is still looping.
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
