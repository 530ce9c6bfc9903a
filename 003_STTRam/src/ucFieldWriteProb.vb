' A user control that edits the settings of a field-write-probability test and shows its results
' on a log-log chart of Hc against field sweep rate. RunTimeInit must run first: it binds
' OwnerTest and sets up the chart. Load then fills the controls from the test's restored
' parameters. After that, each control's change or focus-loss handler writes straight into an
' OwnerTest property. A combo lists the "H-Transfer" setups, and ComboMirror maps each combo
' position back to a setup number.
Option Strict On
Option Explicit On

Imports Gigasoft.ProEssentials.Enums
Imports Quasi97

Partial Public Class ucFieldWriteProb
    Inherits Quasi97.ucGenericTestForm

    Const ERRModID As String = "frmFieldWriteProb: "
    ''' <summary>
    ''' Parallel to cmbTest items: element 0 stays 0 for "no test", and element i holds the Setup of
    ''' combo item i, so the chosen setup is read by index.
    ''' </summary>
    Private ComboMirror() As Int16

    Public OwnerTest As clsFieldWriteProb

    Private Sub cmbTest_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTest.SelectedIndexChanged
        OwnerTest.TestSetupNum = ComboMirror(cmbTest.SelectedIndex)
    End Sub

    Private Sub cmbTrendLineType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTrendLineType.SelectedIndexChanged
        ' Casting the index to the enum only works while the combo items are added in enum order,
        ' as Load does.
        OwnerTest.CurveFitSelection = CType(cmbTrendLineType.SelectedIndex, clsFieldWriteProb.FldWrtProbFitSelection)
    End Sub

    ''' <summary>
    ''' Re-titles the control and rebuilds the setup list, so setups added or renamed elsewhere show
    ''' up when the control is reactivated.
    ''' </summary>
    Private Sub myActivate()
        If OwnerTest Is Nothing Then Exit Sub
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
        RefreshTestsCMB()
    End Sub

    Private Sub ucFieldWriteProb_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
        ' Saves the parameters before dropping the reference, so edits survive closing the
        ' control.
        If OwnerTest IsNot Nothing Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub

    Private Sub frmFieldWriteProb_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Exit Sub

        Try
            ' Items must follow the FldWrtProbFitSelection order (CWS, Linear, Exponential),
            ' because SelectedIndex is cast directly to that enum.
            cmbTrendLineType.Items.Add(OwnerTest.CurveFitSelectionStr(clsFieldWriteProb.FldWrtProbFitSelection.CWS))
            cmbTrendLineType.Items.Add(OwnerTest.CurveFitSelectionStr(clsFieldWriteProb.FldWrtProbFitSelection.Linear))
            cmbTrendLineType.Items.Add(OwnerTest.CurveFitSelectionStr(clsFieldWriteProb.FldWrtProbFitSelection.Exponential))

            RefreshTestsCMB()

            ' Restore saved parameters to form
            OwnerTest.RestoreParameters()
            txtTo.Text = CStr(OwnerTest.SweepTo)
            txtInc.Text = CStr(OwnerTest.SweepInc)
            txtFrom.Text = CStr(OwnerTest.SweepFrom)
            cmbTrendLineType.SelectedIndex = CInt(OwnerTest.CurveFitSelection)
            txtDiscrete.Text = OwnerTest.DiscreteVals
            txtTestAt.Text = OwnerTest.TestAt
            chkDiscrete.Checked = OwnerTest.DiscreteSw

            ScaleChart(grfdata, OwnerTest.TestChartOptions)
            ' The chart button shows a checked image when either axis is under manual scale
            ' control.
            cmdChartControl.Image = CType(IIf((OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon), My.Resources.checked, My.Resources.unchecked), System.Drawing.Image)

            ' Registering myActivate lets the base form refresh the title and setup list each time
            ' the control is activated.
            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
            myActivate()

        Catch ex As Exception
            ExceptionHandler("Load", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' Binds the control to its test, applies the exported-stat filter, and configures the chart:
    ''' labels, log axes, line plotting, zooming, cursor prompts and legend annotations.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        MyBase.OwnerTestKey = OwnerTestptr.Key
        OwnerTest = CType(OwnerTestptr, clsFieldWriteProb)
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions

        InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)

        With grfdata

            .PeString.YAxisLabel = "Hc (Oe)"

            .PeString.XAxisLabel = "Field Sweep Rate (Oe/s)"

            .PePlot.Method = SGraphPlottingMethod.Line
            .PePlot.MethodII = SGraphPlottingMethodII.None
            .PePlot.PointSize = PointSize.Micro

            ' Only the X minimum is manually controlled; the rest of the X range and the whole Y
            ' range are auto-scaled.
            .PeGrid.Configure.ManualScaleControlX = ManualScaleControl.Min
            .PeGrid.Configure.ManualScaleControlY = ManualScaleControl.None
            .PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
            .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log

            .PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert  'real-time zooming

            .PeGrid.Configure.AutoMinMaxPadding = 25   'percent

            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = CursorPromptStyle.XYValues

            .PeConfigure.PrepareImages = True

            .PeData.SubsetByPoint = True

            .PeData.NullDataValueX = 0
            .PeData.NullDataValue = -1000000000

            ' The chart starts with one point in two subsets (measured Hc and its fit), set to 0,
            ' as a placeholder until data arrives.
            .PeData.Points = 1
            .PeData.Subsets = 2

            .PeData.X(0, -1) = 0.0!
            .PeData.Y(0, -1) = 0.0!

            .PeData.AutoScaleData = False

            'Optimizations
            .PePlot.Option.CurveGranularity = CurveGranularity.Smoother  ' smooth curve granularity

            ' Fixes the up/down edges and shows only line 
            .PePlot.DataShadows = DataShadows.None

            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName

            .PeString.SubTitle = ""

            'No Setup name
            .PeLegend.SubsetsToLegend(0) = -1

            .PeFunction.ReinitializeResetImage()

            'NEW way that puts text in legend.
            'Just set AnnotationText and Tyoe & Color arrays
            .PeLegend.AnnotationText(0) = "Hc"
            Dim junk3 As Drawing.Color
            Dim junk4 As Integer
            OwnerTest.GetSeriesColor(0, 1, junk3, junk4)
            .PeLegend.AnnotationColor(0) = VividColors(3)
            .PeLegend.AnnotationType(0) = 5 ' border is diamond symbol

            .PeLegend.AnnotationText(1) = "Hc Fit"
            OwnerTest.GetSeriesColor(0, 2, junk3, junk4)
            .PeLegend.AnnotationColor(1) = VividColors(2)
            .PeLegend.AnnotationType(1) = 5 ' border is diamond symbol

            .PeAnnotation.Show = True

            ScaleChart(grfdata, OwnerTest.TestChartOptions)

            .Invalidate()

        End With

        clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

    End Sub

    ''' <summary>
    ''' Rebuilds cmbTest from every H-Transfer test with Setup &gt; 0 and reselects the current
    ''' setup. For example, with setups 3 and 7 and a current setup of 7, the items become "no
    ''' test", "….3", "….7", ComboMirror becomes {0,3,7}, and index 2 is selected.
    ''' </summary>
    Public Sub RefreshTestsCMB()

        ' Captured first because setting SelectedIndex at the end fires the handler, which
        ' overwrites TestSetupNum.
        Dim OldSetupNum As Short = OwnerTest.TestSetupNum
        Dim ComboMirrorNdx As Int16
        Dim CmbNdx As Int16

        ReDim ComboMirror(100)
        cmbTest.Items.Clear()
        cmbTest.Items.Add("no test")

        ComboMirrorNdx = 0

        For Each tst As Quasi97.TestShell In qst.QuasiParameters.Tests
            If tst.TestID = "H-Transfer" And tst.Setup > 0 Then
                cmbTest.Items.Add(tst.TestID & "." & tst.UserName)
                ComboMirrorNdx += 1S
                ComboMirror(ComboMirrorNdx) = tst.Setup
                ' CmbNdx stays 0 when the old setup is not found, so "no test" is selected and
                ' TestSetupNum becomes 0.
                If tst.Setup = OldSetupNum Then CmbNdx = CShort(cmbTest.Items.Count - 1)
            End If
        Next tst

        ' Trims the mirror to the number of items found, keeping slot 0.
        ReDim Preserve ComboMirror(ComboMirrorNdx)
        cmbTest.SelectedIndex = CmbNdx
    End Sub

    Private Sub txtDiscrete_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDiscrete.LostFocus
        OwnerTest.DiscreteVals = txtDiscrete.Text
        ' Reading the value back shows the user whatever form the property stored.
        txtDiscrete.Text = OwnerTest.DiscreteVals
    End Sub

    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.LostFocus
        ' Val parses only the leading number, so "12abc" becomes 12 and non-numeric text becomes
        ' 0. The echoed value shows what was kept.
        OwnerTest.SweepFrom = CSng(Val(txtFrom.Text))
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
    End Sub

    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.LostFocus
        OwnerTest.SweepInc = CSng(Val(txtInc.Text))
        txtInc.Text = CStr(OwnerTest.SweepInc)
    End Sub

    Private Sub txtTestAt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTestAt.LostFocus
        OwnerTest.TestAt = (txtTestAt.Text)
        txtTestAt.Text = OwnerTest.TestAt
    End Sub

    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.LostFocus
        OwnerTest.SweepTo = CSng(Val(txtTo.Text))
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub


    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click
        ShowChartScaleMenu(grfdata, OwnerTest.TestChartOptions, Me.ParentForm)
        cmdChartControl.Image = CType(IIf((OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon), My.Resources.checked, My.Resources.unchecked), System.Drawing.Image)
    End Sub

    Private Sub chkDiscrete_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDiscrete.CheckedChanged
        OwnerTest.DiscreteSw = chkDiscrete.Checked
        refreshsweepfields()
    End Sub

    ''' <summary>
    ''' The discrete list and the From/To/Inc range exclude each other: only the set matching
    ''' chkDiscrete is enabled.
    ''' </summary>
    Public Sub refreshsweepfields()
        Dim DisSW As Boolean

        DisSW = chkDiscrete.Checked

        txtDiscrete.Enabled = DisSW
        txtFrom.Enabled = Not DisSW
        lblCapFrom.Enabled = Not DisSW
        txtTo.Enabled = Not DisSW
        lblCapTo.Enabled = Not DisSW
        txtInc.Enabled = Not DisSW
        lblInc.Enabled = Not DisSW
    End Sub
End Class
