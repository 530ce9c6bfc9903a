' Stand-in for the chart control used by the parts, written from its callers (the parts' own
' sources): the two data-array calls. hObject is a chart's PeSpecial.HObject; the values go into
' that chart's arrays flat, subset after subset (index = subset*Points + point), from start.
' Property 2135 = X, 2140 = Y, 2900 = Z (contour data); other property numbers are ignored.

Namespace Gigasoft.ProEssentials

    Public NotInheritable Class Api
        Private Sub New()
        End Sub

        Public Shared Function PEvsetEx(hObject As IntPtr, propId As Integer, start As Integer, count As Integer, data() As Single, flag As Integer) As Integer
            Dim chart = Pesgo.FromHObject(hObject)
            If chart Is Nothing Then Return 0
            chart.PeData.SetFlat(propId, start, data, count)
            Return 1
        End Function

        Public Shared Function PEvsetW(hObject As IntPtr, propId As Integer, data() As Single, count As Integer) As Integer
            Return PEvsetEx(hObject, propId, 0, count, data, 0)
        End Function
    End Class

End Namespace
