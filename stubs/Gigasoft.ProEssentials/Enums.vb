' Stand-in for the chart control used by the parts, written from its callers (the parts' own
' sources): the enumerations they name. Only the values the parts write by name are named; values
' the parts give by number (CType(n, EnumName)) need no name. The numbers are this stand-in's own.

Namespace Gigasoft.ProEssentials.Enums

    Public Enum SGraphPlottingMethod
        Line
        PointsPlusLine
    End Enum

    Public Enum SGraphPlottingMethodII
        None
        Line
        Normal
        PointsPlot
        PointsPlusLine
        Blocks
    End Enum

    Public Enum SGraphPlottingMethods
        Line
        PointXY
    End Enum

    Public Enum ManualScaleControl
        None
        Min
        Max
        MinMax
        DontChange
    End Enum

    Public Enum ScaleControl
        None
        Normal
        Log
        AutoScaleMinMax
    End Enum

    Public Enum AllowZooming
        None
        HorzAndVert
        VerticalHorizontal
    End Enum

    Public Enum CursorPromptStyle
        None
        XYValues
        ActiveCurve
    End Enum

    Public Enum CurveGranularity
        Medium
        Smoother
        VeryFine
        SmoothAccurate
    End Enum

    Public Enum DataShadows
        None
    End Enum

    Public Enum LegendLocation
        Left
        Right
    End Enum

    Public Enum LineType
        MediumSolid
    End Enum

    Public Enum PointType
        None
    End Enum

    Public Enum PointSize
        Micro
        Larger
    End Enum

    Public Enum MultiAxesSeparators
        Medium
    End Enum

    Public Enum QuickStyle
        MediumNoBorder
    End Enum

    Public Enum TABorder
        Inset
    End Enum

    Public Enum GridLineControl
        Both
    End Enum

    Public Enum FontSize
        Small
        Medium
    End Enum

    Public Enum RenderEngine
        GdiPlus
    End Enum

    Public Enum TextShadows
        None
    End Enum

    Public Enum ZoomStyle
        None
    End Enum

    Public Enum ExportSizeDef
        None
    End Enum

    Public Enum ExportTypeDef
        None
    End Enum

    Public Enum ExportDestDef
        None
    End Enum

    ' Written as GraphPlotStyleEnum.ePlotType.PlotLinesOnly (a legend annotation type).
    Public NotInheritable Class GraphPlotStyleEnum
        Private Sub New()
        End Sub

        Public Enum ePlotType
            PlotLinesOnly
        End Enum
    End Class

End Namespace
