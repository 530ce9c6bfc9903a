' Stand-in for the chart control used by the parts, written from its callers (the parts' own
' sources): the property objects of Pesgo. They hold what the parts set, with the members the parts
' call and no others.

Imports Gigasoft.ProEssentials.Enums

Namespace Gigasoft.ProEssentials

    Public Class PeDataProps
        Private ReadOnly xs As New IndexedValues(Of Double)
        Private ReadOnly ys As New IndexedValues(Of Double)
        Private ReadOnly zs As New IndexedValues(Of Double)
        Private ReadOnly randomSubsets As New IndexedValues(Of Integer)

        Public Property Subsets As Integer
        Public Property Points As Integer
        Public Property AutoScaleData As Boolean
        Public Property SubsetByPoint As Boolean
        Public Property NullDataValue As Double
        Public Property NullDataValueX As Double
        Public Property ScaleForXData As Integer
        Public Property ScaleForYData As Integer

        Public Property X(subset As Integer, point As Integer) As Double
            Get
                Return xs.GetValue(subset, point)
            End Get
            Set(value As Double)
                xs.SetValue(subset, point, value)
            End Set
        End Property

        Public Property Y(subset As Integer, point As Integer) As Double
            Get
                Return ys.GetValue(subset, point)
            End Get
            Set(value As Double)
                ys.SetValue(subset, point, value)
            End Set
        End Property

        ' One index: counted through the data subset after subset (index = subset*Points + point).
        Public Property X(index As Integer) As Double
            Get
                Return X(SubsetOf(index), PointOf(index))
            End Get
            Set(value As Double)
                X(SubsetOf(index), PointOf(index)) = value
            End Set
        End Property

        Public Property Y(index As Integer) As Double
            Get
                Return Y(SubsetOf(index), PointOf(index))
            End Get
            Set(value As Double)
                Y(SubsetOf(index), PointOf(index)) = value
            End Set
        End Property

        Public Property RandomSubsetsToGraph(index As Integer) As Integer
            Get
                Return randomSubsets.GetValue(index)
            End Get
            Set(value As Integer)
                randomSubsets.SetValue(index, 0, value)
            End Set
        End Property

        Private Function SubsetOf(index As Integer) As Integer
            If index < 0 OrElse Points <= 0 Then Return index
            Return index \ Points
        End Function

        Private Function PointOf(index As Integer) As Integer
            If index < 0 OrElse Points <= 0 Then Return index
            Return index Mod Points
        End Function

        ' Filled by Api.PEvsetEx/PEvsetW: property 2135 = X, 2140 = Y, 2900 = Z, flat from start.
        Friend Sub SetFlat(propId As Integer, start As Integer, data() As Single, count As Integer)
            Dim store As IndexedValues(Of Double)
            Select Case propId
                Case 2135 : store = xs
                Case 2140 : store = ys
                Case 2900 : store = zs
                Case Else : Return
            End Select
            If data Is Nothing Then Return
            For k = 0 To Math.Min(count, data.Length) - 1
                Dim i = start + k
                store.SetValue(SubsetOf(i), PointOf(i), data(k))
            Next
        End Sub
    End Class

    Public Class PeStringProps
        Private ReadOnly labels As New IndexedValues(Of String)

        Public Property MainTitle As String = ""
        Public Property SubTitle As String = ""
        Public Property XAxisLabel As String = ""
        Public Property YAxisLabel As String = ""

        Public Property SubsetLabels(index As Integer) As String
            Get
                Return labels.GetValue(index)
            End Get
            Set(value As String)
                labels.SetValue(index, 0, value)
            End Set
        End Property
    End Class

    Public Class PePlotProps
        Private ReadOnly colors As PeColorProps
        Private ReadOnly lineTypes As New IndexedValues(Of LineType)
        Private ReadOnly pointTypes As New IndexedValues(Of PointType)
        Private ReadOnly pointColorValues As New IndexedValues(Of Color)
        Private ReadOnly methodValues As New IndexedValues(Of SGraphPlottingMethods)

        Friend Sub New(colors As PeColorProps)
            Me.colors = colors
        End Sub

        Public Property Method As SGraphPlottingMethod
        Public Property MethodII As SGraphPlottingMethodII
        Public Property DataShadows As DataShadows
        Public Property PointSize As PointSize
        Public ReadOnly Property [Option] As New PePlotOptionProps
        Public ReadOnly Property Allow As New PePlotAllowProps

        ' The same subset colours as PeColor.SubsetColors.
        Public Property SubsetColors(index As Integer) As Color
            Get
                Return colors.SubsetColors(index)
            End Get
            Set(value As Color)
                colors.SubsetColors(index) = value
            End Set
        End Property

        Public Property SubsetLineTypes(index As Integer) As LineType
            Get
                Return lineTypes.GetValue(index)
            End Get
            Set(value As LineType)
                lineTypes.SetValue(index, 0, value)
            End Set
        End Property

        Public Property SubsetPointTypes(index As Integer) As PointType
            Get
                Return pointTypes.GetValue(index)
            End Get
            Set(value As PointType)
                pointTypes.SetValue(index, 0, value)
            End Set
        End Property

        Public Property PointColors(subset As Integer, point As Integer) As Color
            Get
                Return pointColorValues.GetValue(subset, point)
            End Get
            Set(value As Color)
                pointColorValues.SetValue(subset, point, value)
            End Set
        End Property

        Public Property Methods(index As Integer) As SGraphPlottingMethods
            Get
                Return methodValues.GetValue(index)
            End Get
            Set(value As SGraphPlottingMethods)
                methodValues.SetValue(index, 0, value)
            End Set
        End Property
    End Class

    Public Class PePlotOptionProps
        Public Property CurveGranularity As CurveGranularity
        Public Property NullDataGaps As Boolean
        Public Property GraphDataLabels As Boolean
        Public Property SortPlotMethods As Boolean
    End Class

    Public Class PePlotAllowProps
        Public Property Line As Boolean
        Public Property Point As Boolean
        Public Property Bar As Boolean
        Public Property Area As Boolean
        Public Property Spline As Boolean
        Public Property SplineArea As Boolean
        Public Property PointsPlusLine As Boolean
        Public Property PointsPlusSpline As Boolean
        Public Property BestFitCurve As Boolean
        Public Property BestFitLine As Boolean
        Public Property Stick As Boolean
        Public Property ContourColors As Boolean
        Public Property ContourLines As Boolean
    End Class

    Public Class PeGridProps
        Private ReadOnly multiAxes As New IndexedValues(Of Integer)

        Public ReadOnly Property Configure As New PeGridConfigureProps
        Public ReadOnly Property [Option] As New PeGridOptionProps
        Public Property InFront As Boolean
        Public Property LineControl As GridLineControl
        Public Property WorkingAxis As Integer

        Public Property MultiAxesSubsets(index As Integer) As Integer
            Get
                Return multiAxes.GetValue(index)
            End Get
            Set(value As Integer)
                multiAxes.SetValue(index, 0, value)
            End Set
        End Property
    End Class

    Public Class PeGridConfigureProps
        Public Property ManualScaleControlX As ManualScaleControl
        Public Property ManualScaleControlY As ManualScaleControl
        Public Property ManualMinX As Double
        Public Property ManualMaxX As Double
        Public Property ManualMinY As Double
        Public Property ManualMaxY As Double
        Public Property ManualZAxisLine As Double
        Public Property XAxisScaleControl As ScaleControl
        Public Property YAxisScaleControl As ScaleControl
        Public Property AutoMinMaxPadding As Integer
    End Class

    Public Class PeGridOptionProps
        Public Property MultiAxesSeparators As MultiAxesSeparators
    End Class

    Public Class PeLegendProps
        Private ReadOnly toLegend As New IndexedValues(Of Integer)
        Private ReadOnly texts As New IndexedValues(Of String)
        Private ReadOnly colors As New IndexedValues(Of Color)
        Private ReadOnly types As New IndexedValues(Of Integer)

        Public Property Location As LegendLocation
        Public Property Show As Boolean
        Public Property ContourStyle As Boolean

        Public Property SubsetsToLegend(index As Integer) As Integer
            Get
                Return toLegend.GetValue(index)
            End Get
            Set(value As Integer)
                toLegend.SetValue(index, 0, value)
            End Set
        End Property

        Public Property AnnotationText(index As Integer) As String
            Get
                Return texts.GetValue(index)
            End Get
            Set(value As String)
                texts.SetValue(index, 0, value)
            End Set
        End Property

        Public Property AnnotationColor(index As Integer) As Color
            Get
                Return colors.GetValue(index)
            End Get
            Set(value As Color)
                colors.SetValue(index, 0, value)
            End Set
        End Property

        Public Property AnnotationType(index As Integer) As Integer
            Get
                Return types.GetValue(index)
            End Get
            Set(value As Integer)
                types.SetValue(index, 0, value)
            End Set
        End Property
    End Class

    Public Class PeColorProps
        Private ReadOnly colors As New IndexedValues(Of Color)
        Private ReadOnly shades As New IndexedValues(Of Color)

        Public Property Text As Color
        Public Property Desk As Color
        Public Property BitmapGradientMode As Boolean
        Public Property QuickStyle As QuickStyle

        Public Property SubsetColors(index As Integer) As Color
            Get
                Return colors.GetValue(index)
            End Get
            Set(value As Color)
                colors.SetValue(index, 0, value)
            End Set
        End Property

        Public Property SubsetShades(index As Integer) As Color
            Get
                Return shades.GetValue(index)
            End Get
            Set(value As Color)
                shades.SetValue(index, 0, value)
            End Set
        End Property
    End Class

    Public Class PeConfigureProps
        Public Property PrepareImages As Boolean
        Public Property AntiAliasGraphics As Boolean
        Public Property AntiAliasText As Boolean
        Public Property CacheBmp As Boolean
        Public Property BorderTypes As TABorder
        Public Property RenderEngine As RenderEngine
        Public Property TextShadows As TextShadows
    End Class

    Public Class PeUserInterfaceProps
        Public ReadOnly Property Allow As New PeAllowProps
        Public ReadOnly Property Cursor As New PeCursorProps
        Public ReadOnly Property Dialog As New PeDialogProps
        Public ReadOnly Property Scrollbar As New PeScrollbarProps
    End Class

    Public Class PeAllowProps
        Public Property Zooming As AllowZooming
        Public Property ZoomStyle As ZoomStyle
        Public Property Customization As Boolean
    End Class

    Public Class PeCursorProps
        Public Property PromptTracking As Boolean
        Public Property PromptStyle As CursorPromptStyle
    End Class

    Public Class PeDialogProps
        Public Property Axis As Boolean
        Public Property Style As Boolean
        Public Property Subsets As Boolean
        Public Property ExportSizeDef As ExportSizeDef
        Public Property ExportTypeDef As ExportTypeDef
        Public Property ExportDestDef As ExportDestDef
        Public Property ExportUnitXDef As String
        Public Property ExportUnitYDef As String
        Public Property ExportImageDpi As Integer
    End Class

    Public Class PeScrollbarProps
        Public Property MouseDraggingX As Boolean
        Public Property MouseDraggingY As Boolean
        Public Property ScrollingHorzZoom As Boolean
        Public Property ScrollingVertZoom As Boolean
    End Class

    Public Class PeFunctionProps
        Private ReadOnly chart As Pesgo

        Friend Sub New(chart As Pesgo)
            Me.chart = chart
        End Sub

        Public Sub ReinitializeResetImage()
            ' Only repaints the control; the library's ReinitializeResetImage also rebuilds the
            ' chart image from the current properties and data, which this stub does not do.
            chart.Invalidate()
        End Sub

        Public Sub PartialReinitializeResetImage()
            ' Same as above: only a repaint here, with no partial rebuild of the image as in the
            ' library.
            chart.Invalidate()
        End Sub
    End Class

    Public Class PeSpecialProps
        Friend Sub New(hObject As IntPtr)
            Me.HObject = hObject
        End Sub

        Public ReadOnly Property HObject As IntPtr
        Public Property AutoImageReset As Boolean
        Public Property DpiX As Integer
        Public Property DpiY As Integer
    End Class

    Public Class PeFontProps
        Public Property FontSize As FontSize
        Public Property Fixed As Boolean
        Public ReadOnly Property MainTitle As New PeFontItemProps
        Public ReadOnly Property SubTitle As New PeFontItemProps
        Public ReadOnly Property Label As New PeFontItemProps
    End Class

    Public Class PeFontItemProps
        Public Property Bold As Boolean
    End Class

    Public Class PeAnnotationProps
        Public Property Show As Boolean
    End Class

End Namespace
