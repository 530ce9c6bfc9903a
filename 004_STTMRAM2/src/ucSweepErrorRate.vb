''' <summary>
''' Binds one error-rate sweep test to its parameter panel and result chart, keeping the test
''' object's settings and the on-screen controls in step. RunTimeInit must run first: it stores the
''' owning test, builds the chart and fills the option combo boxes. The Load handler then restores
''' the saved parameters, sets isLoaded and replays the change handlers so every control's enabled
''' state and the chart axes match the stored values. From then on, each control handler writes its
''' value straight into the owning test and re-derives dependent controls or axis scaling, and the
''' threshold buttons run a blocking search on the test and show the outcome with a colored
''' indicator.
''' </summary>
Public Class ucSweepErrorRate

    ''' <summary>
    ''' The test this control edits. Every handler reads or writes it, so it must be set by
    ''' RunTimeInit before Load or any user event runs.
    ''' </summary>
    Public OwnerTest As clsErrorRateSweep
    ''' <summary>
    ''' Prefix passed to ExceptionHandler so that logged errors can be traced to this control.
    ''' </summary>
    Private ErrModID As String = "ucSweepErrorRate: "

    ''' <summary>
    ''' Initialization order matters: OwnerTest must be assigned before the chart setup, which calls
    ''' OwnerTest.GetSeriesColor, and before the combo boxes are filled from the test's label
    ''' arrays.
    ''' </summary>
    Public Overloads Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key

        OwnerTest = OwnerTestptr
        ' StatsToHide is set here so the RefreshStatColumns call after the chart setup hides the
        ' columns chosen in the exported options.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions

        ' Moves pnlParams out of this control and into the left half of the split panel.
        InitDefaultTestForm(pnlParams)

        With grfdata
            .PeData.AutoScaleData = False
            .PeString.XAxisLabel = "Pulse Amplitude (mV)"
            .PeString.YAxisLabel = "Probability %"
            Dim indColor As Drawing.Color
            Dim lType As Integer
            OwnerTest.GetSeriesColor(1, 1, indColor, lType)
            .PePlot.Method = Gigasoft.ProEssentials.Enums.SGraphPlottingMethod.PointsPlusLine
            .PePlot.MethodII = Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII.Blocks
            .PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Min
            .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
            ' With only the Y minimum under manual control, the axis bottom is fixed at -10 while
            ' the top still scales to the data; this matches the linear probability case in the
            ' Y-scale handlers.
            .PeGrid.Configure.ManualMinY = -10.0
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 25
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = Gigasoft.ProEssentials.Enums.CursorPromptStyle.XYvalues
            .PeData.SubsetByPoint = True
            ' Zero is set as the null-data marker for both X and Y.
            .PeData.NullDataValueX = 0
            .PeData.NullDataValue = 0

            .PePlot.Option.CurveGranularity = Gigasoft.ProEssentials.Enums.CurveGranularity.SmoothAccurate
            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None

            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.AnnotationText(0) = "Primary Pulse (mV)"
            OwnerTest.GetSeriesColor(1, 1, indColor, lType)
            .PeLegend.AnnotationColor(0) = indColor
            .PeLegend.AnnotationType(0) = lType
            ' Starts with one point in one subset; the real point and subset counts come from
            ' whatever plots the results.
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeAnnotation.Show = True
            .PeLegend.SubsetsToLegend(0) = -1
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
        Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

        Try
            ' The grid callback asks GetPlotMeth how to draw each column.
            GetPlottingMethod = AddressOf GetPlotMeth
            txtFrom.Text = OwnerTest.SweepFrom.ToString
            txtTo.Text = OwnerTest.SweepTo.ToString
            txtInc.Text = OwnerTest.SweepInc.ToString

            Dim dt As DataTable
            dt = New DataTable
            dt.Columns.Add("Disp", GetType(String))
            dt.Columns.Add("Value", GetType(clsErrorRateSweep.swOptEnum))

            ' Each row pairs the label at index i with the i-th enum value, so swoptlabels must
            ' list its labels in the same order as the enum and have at least as many entries, or
            ' the Add call throws and the remaining combo setup is skipped.
            Dim ary() As Byte = System.Enum.GetValues(GetType(clsErrorRateSweep.swOptEnum))
            For i As Integer = 0 To UBound(ary)
                dt.Rows.Add(OwnerTest.swoptlabels(i), CSng(ary(i)))
            Next
            ' Binding a DataSource selects the first row and raises SelectedIndexChanged; the
            ' isLoaded guard in that handler keeps this from overwriting the stored sweep option.
            cmbSweepOpt.DataSource = dt
            cmbSweepOpt.ValueMember = "Value"
            cmbSweepOpt.DisplayMember = "Disp"

            Dim dt2 As DataTable
            dt2 = New DataTable
            dt2.Columns.Add("Disp", GetType(String))
            dt2.Columns.Add("Value", GetType(clsErrorRateSweep.ResetOptEnum))

            ' Built the same way as the sweep option table, so ResetOptLabels must follow the
            ' ResetOptEnum order.
            Dim ary2() As Byte = System.Enum.GetValues(GetType(clsErrorRateSweep.ResetOptEnum))
            For i As Integer = 0 To UBound(ary2)
                dt2.Rows.Add(OwnerTest.ResetOptLabels(i), ary2(i))
            Next
            cmbInitReset.DataSource = dt2
            cmbInitReset.ValueMember = "Value"
            cmbInitReset.DisplayMember = "Disp"

            Dim dt3 As DataTable
            dt3 = New DataTable
            dt3.Columns.Add("Disp", GetType(String))
            dt3.Columns.Add("Value", GetType(clsErrorRateSweep.AutoDetectMethodEnum))

            ' AutoDetectLabels must follow the AutoDetectMethodEnum order; Load later selects the
            ' item by using the stored enum value as a list index.
            Dim ary3() As Byte = System.Enum.GetValues(GetType(clsErrorRateSweep.AutoDetectMethodEnum))
            For i As Integer = 0 To UBound(ary3)
                dt3.Rows.Add(OwnerTest.AutoDetectLabels(i), ary3(i))
            Next
            CmbAutoDetectBy.DataSource = dt3
            CmbAutoDetectBy.ValueMember = "Value"
            CmbAutoDetectBy.DisplayMember = "Disp"
        Catch ex As Exception
            ExceptionHandler("RuntimeInit", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Columns 3 and 5 are drawn as lines and every other column as XY points; for example, colidx
    ''' 4 gives PointXY.
    ''' </summary>
    Private Function GetPlotMeth(ByVal rowidx As Integer, ByVal colidx As Integer) As Gigasoft.ProEssentials.Enums.SGraphPlottingMethods
        If colidx = 3 Or colidx = 5 Then
            Return Gigasoft.ProEssentials.Enums.SGraphPlottingMethods.Line
        Else
            Return Gigasoft.ProEssentials.Enums.SGraphPlottingMethods.PointXY
        End If
    End Function

    ''' <summary>
    ''' With a panel, it clears the split panel's first half and moves the given panel into it.
    ''' Without one, it binds the generic parameter grid to the test's parameter collection instead.
    ''' </summary>
    Protected Sub InitDefaultTestForm(Optional ByRef paramMenu As Panel = Nothing)
        If Not paramMenu Is Nothing Then
            With pnlParamResult.Panel1
                ' Remove existing control
                Do Until .Controls.Count <= 0
                    .Controls.RemoveAt(0)
                Loop

                ' The panel is removed from this control's own Controls before it is added to the
                ' split panel.
                Me.Controls.Remove(paramMenu)
                ' Add custom parameter panel to split panel
                .Controls.Add(paramMenu)    ' Parameter Panel
                pnlMain.Dock = DockStyle.Fill

                ' Resize to parameter to fit if possible
                pnlParamResult.SplitterDistance = .Controls(0).MinimumSize.Height
                pnlMain.SplitterDistance = pnlMain.Width - .Controls(0).MinimumSize.Width

                paramMenu.Dock = DockStyle.Fill
                .AutoScroll = True

            End With
        Else
            grdTestParam.DataSource = OwnerTest.colParameters
        End If
    End Sub

    ''' <summary>
    ''' Runs when the form is activated (through the Activate delegate set in Load). It makes this
    ''' test the current one for the host, refreshes the title and shows whether any stress item is
    ''' enabled.
    ''' </summary>
    Private Sub Myactivate()
        If OwnerTest Is Nothing Then Exit Sub
        If qst.CurTestParameters IsNot OwnerTest Then qst.CurTestParameters = OwnerTest
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
        grfdata.PeString.MainTitle = Me.Text
        btnStress.Image = IIf(OwnerTest.PreCon.HasEnabledStressItems, My.Resources.checked1, My.Resources.unchecked1)
    End Sub

    ''' <summary>
    ''' Stays False until Load has restored the test's parameters. The combo handlers check it so
    ''' that events raised during binding do not push default selections into the test.
    ''' </summary>
    Dim isLoaded As Boolean = False

    Private Sub ucSweepErrorRate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Exit Sub
        Try

            ' Parameters are restored before the binding source is attached, so the bound controls
            ' show the saved values rather than the defaults.
            OwnerTest.RestoreParameters()
            ClsErrorRateSweepBindingSource.DataSource = OwnerTest

            ' Set before the handlers below are replayed, because the guarded ones would otherwise
            ' exit without doing anything.
            isLoaded = True
            chkLogScaleonX_CheckedChanged()

            ' Each handler is called by hand with Nothing arguments to bring dependent enabled
            ' states and axis labels into line with the restored values; none of these handlers
            ' reads sender or e.
            cmbSweepOpt_SelectedIndexChanged(Nothing, Nothing)
            cmbInitReset_SelectedIndexChanged(Nothing, Nothing)
            chkDiscrete_CheckedChanged(Nothing, Nothing)
            chkAsymPulses_CheckedChanged(Nothing, Nothing)
            ' Uses the enum value as a list index, which holds only while the enum values are 0,
            ' 1, 2 and so on in the same order as the combo rows.
            CmbAutoDetectBy.SelectedIndex = OwnerTest.AutoDetectThresholdBy
            txtUp.Text = OwnerTest.SetField
            txtDown.Text = OwnerTest.SetDownField

            TxtBxAutoVBias.Text = OwnerTest.AutoDetectMaxVBias
            If OwnerTest.AutoDetectVBias = True Then ChkBxAutoDetectVBias.Checked = True Else ChkBxAutoDetectVBias.Checked = False
            tbT5.Text = OwnerTest.t5
            ' The indicator starts in the neutral control color until a threshold search colors it
            ' green or red.
            ovalShape1.ForeColor = SystemColors.Control
            ovalShape1.BorderStyle = BorderStyle.None
            AddHandler ovalShape1.Paint, AddressOf ovalShape_Paint

            ' The threshold and resolution inputs stay hidden until they are revealed by the
            ' double-click on the parameter panel.
            txtThreshold.Visible = False
            lblThreshold.Visible = False
            txtResolution.Visible = False
            lblResolution.Visible = False

            ' Checking a radio button fires rbNeg_CheckedChanged, which writes the same side back
            ' to the test.
            If OwnerTest.isNegSide = True Then rbNeg.Checked = True Else rbPos.Checked = True

            ' Changing the index fires cbChooseTest_SelectedIndexChanged_1, which writes
            ' isProbability back and sets the Y axis to match.
            If OwnerTest.isProbability = True Then cbChooseTest.SelectedIndex = 0 Else cbChooseTest.SelectedIndex = 1

            Activate = AddressOf Myactivate
            Myactivate()
        Catch ex As Exception
            ExceptionHandler("Load", ex, ErrModID)
        End Try
    End Sub

    Private Sub btnStress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStress.Click
        ' Shows the stress setup form, then updates the button icon because the form may have
        ' enabled or disabled stress items.
        OwnerTest.PreCon.ShowForm()
        btnStress.Image = IIf(OwnerTest.PreCon.HasEnabledStressItems, My.Resources.checked1, My.Resources.unchecked1)
    End Sub

    ''' <summary>
    ''' Has no parameters, so Load can call it directly; only the X axis scale changes, and nothing
    ''' is stored in the test.
    ''' </summary>
    Private Sub chkLogScaleonX_CheckedChanged() Handles chkLogScaleonX.CheckedChanged
        If chkLogScaleonX.Checked Then
            grfdata.PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
        Else
            grfdata.PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
        End If
    End Sub

    Private Sub cmbInitReset_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInitReset.SelectedIndexChanged
        If Not isLoaded Then Exit Sub
        Try
            Dim tmpopt As clsErrorRateSweep.ResetOptEnum = cmbInitReset.SelectedValue
            OwnerTest.InitialResetOption = tmpopt
            ' The reset field input is active only for the ResetbyField option. The reset pulse
            ' input is active when asymmetric pulses are on or the option is ResetByPulse, and
            ' chkAsymPulses_CheckedChanged applies the same rule.
            txtResetField.Enabled = (OwnerTest.InitialResetOption = clsErrorRateSweep.ResetOptEnum.ResetbyField)
            lblResetField.Enabled = txtResetField.Enabled
            If OwnerTest.AsymPulses = True Then
                txtResetPulse.Enabled = True
                lblResetPulse.Enabled = True
            Else
                txtResetPulse.Enabled = (OwnerTest.InitialResetOption = clsErrorRateSweep.ResetOptEnum.ResetByPulse)
                lblResetPulse.Enabled = (OwnerTest.InitialResetOption = clsErrorRateSweep.ResetOptEnum.ResetByPulse)
            End If

        Catch ex As Exception
            ExceptionHandler("cmbInitRes", ex, ErrModID)
        End Try
    End Sub

    Private Sub cmbSweepOpt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSweepOpt.SelectedIndexChanged
        If Not isLoaded Then Exit Sub
        Dim tmpOpt As clsErrorRateSweep.swOptEnum
        Try
            ' The quantity being swept has its fixed-value input disabled. For example, sweeping
            ' PulseAmp disables the primary pulse input but leaves the pulse width input active.
            tmpOpt = cmbSweepOpt.SelectedValue
            OwnerTest.SweepWhat = tmpOpt
            lblPulseWidth.Enabled = Not (tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth)
            txtPulseWidth.Enabled = Not (tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth)
            lblPrimaryPulse.Enabled = Not (tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp)
            txtPrimaryPulse.Enabled = Not (tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp)

            With grfdata
                ' Amplitude and width keep separate From/To/Inc values in the test; switching
                ' options reloads the boxes from the matching set and relabels the X axis. Any
                ' other option leaves the boxes and label as they are.
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                    txtFrom.Text = OwnerTest.SweepFrom.ToString
                    txtTo.Text = OwnerTest.SweepTo.ToString
                    txtInc.Text = OwnerTest.SweepInc.ToString
                    .PeString.XAxisLabel = "Pulse Amplitude (mV)"
                Else
                    If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then
                        txtFrom.Text = OwnerTest.SweepFromWidth.ToString
                        txtTo.Text = OwnerTest.SweepToWidth.ToString
                        txtInc.Text = OwnerTest.SweepIncWidth.ToString
                        .PeString.XAxisLabel = "Pulse Width (uS)"
                    End If
                End If
            End With

        Catch ex As Exception
            ExceptionHandler("cmbSweepOpt", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' A discrete value list and the From/To/Inc range are mutually exclusive inputs: enabling one
    ''' disables the other.
    ''' </summary>
    Private Sub chkDiscrete_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDiscrete.CheckedChanged
        Try

            Dim b As Boolean = chkDiscrete.Checked
            txtDiscreteVals.Enabled = b
            lblDiscreteVals.Enabled = b
            txtFrom.Enabled = Not b
            txtTo.Enabled = Not b
            txtInc.Enabled = Not b
            lblCapFrom.Enabled = Not b
            lblCapTo.Enabled = Not b
            lblSwInc.Enabled = Not b


        Catch ex As Exception
            ExceptionHandler("chkDiscrete", ex, ErrModID)

        End Try
    End Sub
    Private Sub chkAsymPulses_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAsymPulses.CheckedChanged
        Try

            Dim b As Boolean = chkAsymPulses.Checked
            ' Matches the rule in cmbInitReset_SelectedIndexChanged, so the reset pulse input
            ' stays enabled for ResetByPulse even when asymmetric pulses are off.
            txtResetPulse.Enabled = b Or (OwnerTest.InitialResetOption = clsErrorRateSweep.ResetOptEnum.ResetByPulse)
            lblResetPulse.Enabled = txtResetPulse.Enabled

            ' The t5 input is editable only with asymmetric pulses.
            tbT5.Enabled = b

        Catch ex As Exception
            ExceptionHandler("chkAsymPulses", ex, ErrModID)

        End Try
    End Sub

    Private Sub pnlParams_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlParams.DoubleClick
        ' Only an entry matching the fixed string reveals the threshold, resolution and up/down
        ' field inputs; any other entry, including Cancel, changes nothing.
        Dim str As String = InputBox("Enter Password")
        If str = "Quasi97" Then
            txtThreshold.Visible = True
            lblThreshold.Visible = True
            txtResolution.Visible = True
            lblResolution.Visible = True
            txtUp.Visible = True
            txtDown.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Y-axis setup depends on both log scale and test type. Probability on log: fully automatic.
    ''' Probability on linear: minimum fixed at -10. Bit error rate on log: maximum fixed at 1.5.
    ''' Bit error rate on linear: minimum fixed at -0.1. cbChooseTest_SelectedIndexChanged_1 uses
    ''' the same four cases, so both must be changed together.
    ''' </summary>
    Private Sub chkLogScaleonY_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogScaleonY.CheckedChanged
        OwnerTest.LogScaleY = chkLogScaleonY.Checked

        With Me.grfdata
            If OwnerTest.LogScaleY Then
                If OwnerTest.isProbability Then
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
                Else
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
                    .PeGrid.Configure.ManualMaxY = 1.5
                End If
            Else
                If OwnerTest.isProbability Then
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Min
                    .PeGrid.Configure.ManualMinY = -10
                Else
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Min
                    .PeGrid.Configure.ManualMinY = -0.1
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Index 0 selects the probability view and index 1 the bit error rate view. Any other index
    ''' leaves the test and axes unchanged but still replots.
    ''' </summary>
    Private Sub cbChooseTest_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbChooseTest.SelectedIndexChanged
        Dim tmp As Integer

        If cbChooseTest.SelectedIndex = 0 Then
            OwnerTest.isProbability = True
            With Me.grfdata
                If OwnerTest.LogScaleY Then
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
                Else
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Min
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
                    .PeGrid.Configure.ManualMinY = -10
                End If
                .PeString.YAxisLabel = "Probability %"
            End With

        ElseIf cbChooseTest.SelectedIndex = 1 Then
            OwnerTest.isProbability = False
            With Me.grfdata
                If OwnerTest.LogScaleY Then
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
                    .PeGrid.Configure.ManualMaxY = 1.5
                Else
                    .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
                    .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Min
                    .PeGrid.Configure.ManualMinY = -0.1
                End If
                .PeString.YAxisLabel = "Bit Error Rate"
            End With
        End If

        ' Nothing is replotted when the result grid has no current row.
        If grdInfo.CurrentRow Is Nothing Then Exit Sub
        tmp = grdInfo.CurrentRow.Index
        ' Redraws every curve with the new mode, then lets pending window messages run before the
        ' row is reselected.
        OwnerTest.ReplotCurves()
        System.Windows.Forms.Application.DoEvents()

        ' Moving the current cell to row 0 and back to the saved row makes the grid raise a fresh
        ' selection change for that row, so its curve is shown again after the replot.
        grdInfo.CurrentCell = grdInfo.Rows(0).Cells(0)
        grdInfo.CurrentCell = grdInfo.Rows(tmp).Cells(0)
    End Sub

    ''' <summary>
    ''' The override inputs and both threshold search buttons are enabled only while the override is
    ''' checked; the TMR input is enabled only while it is unchecked.
    ''' </summary>
    Private Sub chbOverrideThresh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbOverrideThresh.CheckedChanged

        bGetThresholdByField.Enabled = chbOverrideThresh.Checked
        txtThrUpField.Enabled = chbOverrideThresh.Checked
        txtThrDownField.Enabled = chbOverrideThresh.Checked

        lbThrUpField.Enabled = chbOverrideThresh.Checked
        lbThrDownField.Enabled = chbOverrideThresh.Checked

        bGetThreshByPulse.Enabled = chbOverrideThresh.Checked
        txtThreshold.Enabled = chbOverrideThresh.Checked
        lblThreshold.Enabled = chbOverrideThresh.Checked
        txtResolution.Enabled = chbOverrideThresh.Checked
        lblResolution.Enabled = chbOverrideThresh.Checked

        txtTMR.Enabled = Not (chbOverrideThresh.Checked)
        lblCapTMR.Enabled = Not (chbOverrideThresh.Checked)
        OwnerTest.useOverrideThresh = (chbOverrideThresh.Checked)
    End Sub

    Private Sub bGetThresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGetThreshByPulse.Click
        ' Timer start
        Dim sw As Quasi97.CStopWatchMM = New Quasi97.CStopWatchMM
        ' This flag chooses between the two threshold searches; with its value of 1, the
        ' GetOverTHreshold(10) branch runs.
        Dim getByPulse As Integer = 1

        sw.Reset()
        ' Both search buttons are disabled while the blocking search runs, so a second search
        ' cannot be started on top of it.
        bGetThreshByPulse.Enabled = False
        bGetThresholdByField.Enabled = False

        If getByPulse = 0 Then
            ' On success the found threshold is shown and the indicator turns green. On failure
            ' the stored threshold is set to 0, so a failed search leaves no stale override, and
            ' the indicator turns red.
            If OwnerTest.GetOverTHreshold(1) = True Then
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Green
            Else
                OwnerTest.OverridThresholduA = 0
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Red
            End If
        Else
            If OwnerTest.GetOverTHreshold(10) = True Then
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Green
            Else
                OwnerTest.OverridThresholduA = 0
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Red
            End If
        End If
        ' Forces the indicator to repaint at once with its new color, since the handler holds the
        ' UI thread until it returns.
        ovalShape1.Refresh()
        bGetThreshByPulse.Enabled = True
        bGetThresholdByField.Enabled = True

        ' Timer end
        Dim elapsedTime As Double = sw.ElapsedTime
    End Sub

    Private Sub bGetThresholdByField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGetThresholdByField.Click
        ' Timer start
        Dim sw As Quasi97.CStopWatchMM = New Quasi97.CStopWatchMM
        ' Chooses between the two field-based searches; with its value of 1,
        ' GetOverTHresholdFieldCoarseSteps(10) runs.
        Dim getByField As Integer = 1

        sw.Reset()
        bGetThreshByPulse.Enabled = False
        bGetThresholdByField.Enabled = False

        If getByField = 0 Then
            ' Same outcome handling as the pulse search: success shows the threshold in green,
            ' failure stores 0 and shows red.
            If OwnerTest.GetOverTHresholdField() = True Then
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Green
            Else
                OwnerTest.OverridThresholduA = 0
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Red
            End If
        Else
            If OwnerTest.GetOverTHresholdFieldCoarseSteps(10) = True Then
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Green
            Else
                OwnerTest.OverridThresholduA = 0
                txtThreshold.Text = OwnerTest.OverridThresholduA.ToString
                ovalShape1.ForeColor = Color.Red
            End If
        End If
        ovalShape1.Refresh()
        bGetThreshByPulse.Enabled = True
        bGetThresholdByField.Enabled = True

        ' Timer end
        Dim elapsedTime As Double = sw.ElapsedTime
    End Sub

    Private Sub txtFrom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.Leave
        Try
            ' Val reads the leading number and gives 0 for empty text. A negative start, or a
            ' start above the end, resets the start to 0; for example, From 50 with To 30 becomes
            ' 0.
            If (Val(txtFrom.Text) < 0) Or (Val(txtFrom.Text) > Val(txtTo.Text)) Then txtFrom.Text = "0"
            ' The value is stored in the amplitude or width range according to the current sweep
            ' option; any other option stores nothing.
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepFrom = Val(txtFrom.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepFromWidth = Val(txtFrom.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtTo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTo.Leave
        Try
            ' A negative end, or an end below the start, is set equal to the start; for example,
            ' From 10 with To 5 gives To 10.
            If (Val(txtTo.Text) < 0) Or (Val(txtTo.Text) < Val(txtFrom.Text)) Then txtTo.Text = txtFrom.Text
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepTo = Val(txtTo.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepToWidth = Val(txtTo.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtInc_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInc.Leave
        Try
            ' A negative increment is set to 0; the value is then stored in the amplitude or width
            ' set, like the bounds.
            If Val(txtInc.Text) < 0 Then txtInc.Text = "0"
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepInc = Val(txtInc.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepIncWidth = Val(txtInc.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtResetPulse_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResetPulse.Leave
        Try
            ' Only clamps a negative entry to 0; this handler does not write the value into the
            ' test.
            If Val(txtResetPulse.Text) < 0 Then txtResetPulse.Text = "0"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same clamp and store as txtFrom_Leave when focus arrives, so the test already holds
    ''' the box's value before editing starts.
    ''' </summary>
    Private Sub txtFrom_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.Enter
        Try
            If (Val(txtFrom.Text) < 0) Or (Val(txtFrom.Text) > Val(txtTo.Text)) Then txtFrom.Text = "0"
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepFrom = Val(txtFrom.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepFromWidth = Val(txtFrom.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same clamp and store as txtTo_Leave, applied on entry.
    ''' </summary>
    Private Sub txtTo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTo.Enter
        Try
            If (Val(txtTo.Text) < 0) Or (Val(txtTo.Text) < Val(txtFrom.Text)) Then txtTo.Text = txtFrom.Text
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepTo = Val(txtTo.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepToWidth = Val(txtTo.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same clamp and store as txtInc_Leave, applied on entry.
    ''' </summary>
    Private Sub txtInc_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInc.Enter
        Try
            If Val(txtInc.Text) < 0 Then txtInc.Text = "0"
            Dim tmpOpt As clsErrorRateSweep.swOptEnum = cmbSweepOpt.SelectedValue
            If tmpOpt = clsErrorRateSweep.swOptEnum.PulseAmp Then
                OwnerTest.SweepInc = Val(txtInc.Text)
            Else
                If tmpOpt = clsErrorRateSweep.swOptEnum.PulseWidth Then OwnerTest.SweepIncWidth = Val(txtInc.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same negative-to-zero clamp as txtResetPulse_Leave, applied on entry.
    ''' </summary>
    Private Sub txtResetPulse_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResetPulse.Enter
        Try
            If Val(txtResetPulse.Text) < 0 Then txtResetPulse.Text = "0"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only enables or disables the coarse cycle count input; the check state is not written to the
    ''' test here.
    ''' </summary>
    Private Sub chbCoarseCycles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbCoarseCycles.CheckedChanged
        txtCoarseCycles.Enabled = chbCoarseCycles.Checked
        lbCoarseCycles.Enabled = chbCoarseCycles.Checked
    End Sub

    Private Sub chbInterpol_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbInterpol.CheckedChanged
        ' The fitting flag is stored first so the replot below uses it; the current row is then
        ' reselected so that its curve is shown again.
        OwnerTest.isPlotFitting = chbInterpol.Checked

        If grdInfo.CurrentRow Is Nothing Then Exit Sub
        Dim lCurrentRow As Integer = grdInfo.CurrentRow.Index
        OwnerTest.ReplotCurves()
        System.Windows.Forms.Application.DoEvents()

        grdInfo.CurrentCell = grdInfo.Rows(0).Cells(0)
        grdInfo.CurrentCell = grdInfo.Rows(lCurrentRow).Cells(0)
    End Sub

    ''' <summary>
    ''' Handles both radio buttons. The button being unchecked also raises the event, so only the
    ''' newly checked one updates the side.
    ''' </summary>
    Private Sub rbNeg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNeg.CheckedChanged, rbPos.CheckedChanged
        Dim rb As RadioButton = sender
        If Not rb.Checked Then Exit Sub
        If sender Is rbNeg Then
            OwnerTest.isNegSide = True
        Else
            OwnerTest.isNegSide = False
        End If
    End Sub

    Private Sub CmbAutoDetectBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbAutoDetectBy.SelectedIndexChanged
        ' Guarded by isLoaded because binding the DataSource in RunTimeInit selects the first row,
        ' which would otherwise overwrite the stored detection method.
        If Not isLoaded Then Exit Sub
        Dim tmpopt As clsErrorRateSweep.AutoDetectMethodEnum = CmbAutoDetectBy.SelectedValue
        OwnerTest.AutoDetectThresholdBy = tmpopt
    End Sub

    Private Sub ChkBxAutoDetectVBias_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkBxAutoDetectVBias.CheckedChanged
        ' Load sets this checkbox from the stored value, which fires this handler and writes the
        ' same value back.
        If ChkBxAutoDetectVBias.Checked = True Then OwnerTest.AutoDetectVBias = True Else OwnerTest.AutoDetectVBias = False
    End Sub

    Private Sub TxtBxAutoVBias_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBxAutoVBias.Leave
        ' The text is converted implicitly. Non-numeric text is rejected and the stored value is shown again.
        ' Reading the property back shows the value in the form the test stored it.
        Try
            OwnerTest.AutoDetectMaxVBias = TxtBxAutoVBias.Text
        Catch ex As Exception
        End Try
        TxtBxAutoVBias.Text = OwnerTest.AutoDetectMaxVBias
    End Sub

    Private Sub tbT5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbT5.Leave
        ' Single.Parse uses the current culture and throws on empty or non-numeric text. Such
        ' text is rejected and the stored value is shown again.
        Try
            OwnerTest.t5 = Single.Parse(tbT5.Text)
        Catch ex As Exception
        End Try
        tbT5.Text = OwnerTest.t5
    End Sub

    Private Sub rbPos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPos.CheckedChanged

    End Sub
End Class
