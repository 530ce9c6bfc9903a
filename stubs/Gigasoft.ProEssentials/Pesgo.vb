' Stand-in for the chart control used by the parts, written from its callers (the parts' own
' sources). The control keeps what the parts set through its property objects (see Parts.vb) and
' draws the stored subsets as plain lines; nothing more.

Imports Gigasoft.ProEssentials.Enums

Namespace Gigasoft.ProEssentials

    Public Class Pesgo
        Inherits Control

        ' Handles given out by PeSpecial.HObject, so Api.PEvsetEx/PEvsetW find the chart again.
        Private Shared ReadOnly charts As New Dictionary(Of IntPtr, WeakReference(Of Pesgo))
        Private Shared lastHandle As Integer

        Public ReadOnly Property PeData As PeDataProps
        Public ReadOnly Property PeString As New PeStringProps
        Public ReadOnly Property PePlot As PePlotProps
        Public ReadOnly Property PeGrid As New PeGridProps
        Public ReadOnly Property PeLegend As New PeLegendProps
        Public ReadOnly Property PeColor As New PeColorProps
        Public ReadOnly Property PeConfigure As New PeConfigureProps
        Public ReadOnly Property PeUserInterface As New PeUserInterfaceProps
        Public ReadOnly Property PeFunction As PeFunctionProps
        Public ReadOnly Property PeSpecial As PeSpecialProps
        Public ReadOnly Property PeFont As New PeFontProps
        Public ReadOnly Property PeAnnotation As New PeAnnotationProps

        Public Sub New()
            PeData = New PeDataProps()
            PePlot = New PePlotProps(PeColor)
            PeFunction = New PeFunctionProps(Me)
            SyncLock charts
                lastHandle += 1
                PeSpecial = New PeSpecialProps(New IntPtr(lastHandle))
                charts(PeSpecial.HObject) = New WeakReference(Of Pesgo)(Me)
            End SyncLock
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Friend Shared Function FromHObject(hObject As IntPtr) As Pesgo
            Dim w As WeakReference(Of Pesgo) = Nothing
            Dim chart As Pesgo = Nothing
            SyncLock charts
                If charts.TryGetValue(hObject, w) Then w.TryGetTarget(chart)
            End SyncLock
            Return chart
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            SyncLock charts
                charts.Remove(PeSpecial.HObject)
            End SyncLock
            MyBase.Dispose(disposing)
        End Sub

        ' Each subset 0..Subsets-1 (Points values each) as a polyline, scaled to the data's
        ' min/max or to the manual min/max where set. Null points are left out.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim lines As New List(Of List(Of PointF))
            Dim xmin = Single.MaxValue, xmax = Single.MinValue, ymin = Single.MaxValue, ymax = Single.MinValue
            For s = 0 To PeData.Subsets - 1
                Dim line As New List(Of PointF)
                For p = 0 To PeData.Points - 1
                    Dim x = PeData.X(s, p), y = PeData.Y(s, p)
                    If x = PeData.NullDataValueX OrElse y = PeData.NullDataValue Then Continue For
                    If Double.IsNaN(x) OrElse Double.IsNaN(y) OrElse Double.IsInfinity(x) OrElse Double.IsInfinity(y) Then Continue For
                    line.Add(New PointF(CSng(x), CSng(y)))
                    xmin = Math.Min(xmin, CSng(x)) : xmax = Math.Max(xmax, CSng(x))
                    ymin = Math.Min(ymin, CSng(y)) : ymax = Math.Max(ymax, CSng(y))
                Next
                lines.Add(line)
            Next
            Dim c = PeGrid.Configure
            If c.ManualScaleControlX = ManualScaleControl.Min OrElse c.ManualScaleControlX = ManualScaleControl.MinMax Then xmin = CSng(c.ManualMinX)
            If c.ManualScaleControlX = ManualScaleControl.Max OrElse c.ManualScaleControlX = ManualScaleControl.MinMax Then xmax = CSng(c.ManualMaxX)
            If c.ManualScaleControlY = ManualScaleControl.Min OrElse c.ManualScaleControlY = ManualScaleControl.MinMax Then ymin = CSng(c.ManualMinY)
            If c.ManualScaleControlY = ManualScaleControl.Max OrElse c.ManualScaleControlY = ManualScaleControl.MinMax Then ymax = CSng(c.ManualMaxY)
            If xmax < xmin OrElse ymax < ymin Then Return
            If xmax = xmin Then xmin -= 1 : xmax += 1
            If ymax = ymin Then ymin -= 1 : ymax += 1
            Dim r = ClientRectangle
            r.Inflate(-10, -10)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            ' Only a gray frame and one plain line per subset are drawn here, with no axis scales,
            ' tick labels, grid lines, titles or legend, unlike the ProEssentials Pesgo, which
            ' draws its scales and titles around the plotted data.
            e.Graphics.DrawRectangle(Pens.Gray, r)
            For s = 0 To lines.Count - 1
                If lines(s).Count < 2 Then Continue For
                Dim pts = lines(s).Select(Function(q) New PointF(
                    r.Left + (q.X - xmin) / (xmax - xmin) * r.Width,
                    r.Bottom - (q.Y - ymin) / (ymax - ymin) * r.Height)).ToArray()
                Dim col = PeColor.SubsetColors(s)
                If col.A = 0 Then col = ForeColor
                Using pen As New Pen(col)
                    e.Graphics.DrawLines(pen, pts)
                End Using
            Next
        End Sub

    End Class

    ' Growable storage behind the indexed properties, keyed by one or two indices. A negative
    ' index in a write (e.g. SubsetsToLegend(-1) = 0, X(0, -1) = 0) resets the list; reads of
    ' unset entries give the type's default.
    Friend NotInheritable Class IndexedValues(Of T)
        Private ReadOnly values As New Dictionary(Of Long, T)

        Private Shared Function Key(a As Integer, b As Integer) As Long
            Return (CLng(a) << 32) Or (CLng(b) And &HFFFFFFFFL)
        End Function

        Public Function GetValue(a As Integer, Optional b As Integer = 0) As T
            Dim v As T = Nothing
            SyncLock values
                values.TryGetValue(Key(a, b), v)
            End SyncLock
            Return v
        End Function

        Public Sub SetValue(a As Integer, b As Integer, v As T)
            SyncLock values
                If a < 0 OrElse b < 0 Then values.Clear() Else values(Key(a, b)) = v
            End SyncLock
        End Sub
    End Class

End Namespace
