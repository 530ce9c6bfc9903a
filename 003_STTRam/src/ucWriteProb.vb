' Binds the parameter controls of a write-probability test panel to the fields of its owning test
' object, and sets up the result chart. RunTimeInit must run first: it stores the owner test,
' builds the default form into the parameter panel and configures the graph. The Load handler then
' restores saved parameters and copies them into the controls. After that, each Leave,
' CheckedChanged or SelectedIndexChanged handler writes the edited value back to the owner test,
' and most Leave handlers echo the stored value back into the box. On disposal the parameters are
' stored again and the reference is dropped.
Imports Gigasoft.ProEssentials.Enums
Public Class ucWriteProb

    Inherits Quasi97.ucGenericTestForm
    ''' <summary>
    ''' Set in RunTimeInit and cleared in the Disposed handler; every handler dereferences it, so
    ''' none of them may run before RunTimeInit or after disposal.
    ''' </summary>
    Public OwnerTest As clsWriteProb
#Region "Constants"
    'The name of this module for error reporting
    Const ERRModID As String = "ucWriteProb: "
#End Region

    Public Overrides Sub RunTimeInit(ByRef OwnerTestPTR As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestPTR)
        Me.OwnerTestKey = OwnerTestPTR.Key
        OwnerTest = OwnerTestPTR

        ' The hidden stats are recorded on the test before the form and grid are built, so the
        ' RefreshStatColumns call at the end of this method uses them.
        OwnerTestPTR.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

        Call InitDefaultTestForm(Me, OwnerTestPTR, Me.pnlParameters)

        Dim pg = Me.grfdata

        pg.PeString.YAxisLabel = "Probability (%)"
        pg.PeString.XAxisLabel = "Pulse Amp (mV)"
        pg.PePlot.Method = SGraphPlottingMethod.PointsPlusLine
        pg.PePlot.MethodII = SGraphPlottingMethodII.PointsPlusLine
        pg.PeGrid.Configure.ManualScaleControlX = ManualScaleControl.None
        pg.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.MinMax
        ' Y is fixed from -1 to 105 so that 0% and 100% points sit inside the frame rather than on
        ' its edges, while X has no manual scale.
        pg.PeGrid.Configure.ManualMaxY = 105
        pg.PeGrid.Configure.ManualMinY = -1
        pg.PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
        pg.PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
        pg.PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert
        pg.PeGrid.Configure.AutoMinMaxPadding = 10
        pg.PeUserInterface.Cursor.PromptTracking = True
        pg.PeUserInterface.Cursor.PromptStyle = CursorPromptStyle.XYValues
        pg.PeConfigure.PrepareImages = True
        pg.PeData.SubsetByPoint = True
        pg.PeData.NullDataValueX = 0
        ' Any Y equal to -100 counts as missing data, and with NullDataGaps on it breaks the line
        ' instead of being drawn.
        pg.PeData.NullDataValue = -100
        pg.PePlot.Option.NullDataGaps = True
        ' The chart starts with one subset holding one point at (0,0), so it has valid data before
        ' any results are written.
        pg.PeData.Points = 1
        pg.PeData.Subsets = 1
        pg.PeData.X(0, -1) = 0
        pg.PeData.Y(0, -1) = 0
        pg.PeData.AutoScaleData = False
        pg.PePlot.Option.CurveGranularity = CurveGranularity.Medium

        pg.PePlot.DataShadows = DataShadows.None
        pg.PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
        pg.PeLegend.SubsetsToLegend(0) = -1
        ' All property changes are applied first; the image is then rebuilt (PrepareImages is on)
        ' and Invalidate repaints it.
        pg.PeFunction.ReinitializeResetImage()
        pg.Invalidate()
        pg = Nothing
        Call Quasi97.clsQSTTestNET.RefreshStatColumns(Me.grdStats, OwnerTest.StatsToHide)
    End Sub

    Private Sub ChkMeasureResetResistance_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMeasureResetResistance.CheckedChanged

        ' CheckState converts to 0 when unchecked and 1 when checked, so CBool gives False or
        ' True; Indeterminate (2) would also give True.
        OwnerTest.MeasureResetResistance = CBool(ChkMeasureResetResistance.CheckState)
    End Sub

    Private Sub ChkStoreRawRes_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkStoreRawRes.CheckedChanged
        OwnerTest.SaveRawRes = CBool(ChkStoreRawRes.CheckState)
    End Sub

    Private Sub cmbMeasure_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMeasure.SelectedIndexChanged
        ' Only index 1 sets MeasureRL; index 0, or -1 when nothing is selected, gives False.
        OwnerTest.MeasureRL = cmbMeasure.SelectedIndex = 1
    End Sub

    Private Sub cmbResetOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbResetOption.SelectedIndexChanged
        ' Index 0 means reset by field, and any higher index means reset by pulse; the inputs
        ' below are toggled so only the chosen method's inputs can be edited.
        OwnerTest.ResetUsingPulse = (cmbResetOption.SelectedIndex > 0)

        Dim bEnabled As Boolean = OwnerTest.ResetUsingPulse
        'Disable the reset field since reset amp is being used instead
        Me.lblCapResetHh.Enabled = Not bEnabled
        Me.txtResetField.Enabled = Not bEnabled

        'Enable the Reset Amp and Reset Width since reset pulse is being used
        Me.lblCapVoltage.Enabled = bEnabled
        Me.lblCapWidth.Enabled = bEnabled
        Me.txtResetAmp.Enabled = bEnabled
        Me.txtResetWidth.Enabled = bEnabled
    End Sub

    Private Sub CmbRhPulsePolarity_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbRhPulsePolarity.SelectedIndexChanged
        OwnerTest.RhPulsePolarity = CmbRhPulsePolarity.SelectedIndex = 1
    End Sub

    Private Sub cmbtestMethod_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbtestMethod.SelectedIndexChanged
        ' The index is cast straight to WPTestMethods, so the combo's item order must match the
        ' enum values; Load maps the enum back to the index the same way.
        OwnerTest.TestMethod = CType(cmbtestMethod.SelectedIndex, clsWriteProb.WPTestMethods)
    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        OwnerTest.Stress.ShowForm()
        ' The image is refreshed after ShowForm returns: checked if any stress item is enabled,
        ' unchecked otherwise.
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems(), My.Resources.checked, My.Resources.unchecked)
    End Sub

    Sub myActivate()
        ' Same text as the chart's main title built in RunTimeInit.
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
    End Sub

    Private Sub ucWriteProb_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' The check skips the save when OwnerTest was never set or was already cleared; otherwise
        ' the values edited here are persisted before the reference is released.
        If Not OwnerTest Is Nothing Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub

    Private Sub frmWriteProb_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Saved values are restored before any control is filled. Setting the combo indexes
            ' and check states below can raise their change handlers, which write the same values
            ' back to OwnerTest.
            OwnerTest.RestoreParameters()
            txtSweepFrom.Text = OwnerTest.SweepFrom
            txtSweepTo.Text = OwnerTest.SweepTo
            txtSweepInc.Text = OwnerTest.SweepInc
            txtCycles.Text = OwnerTest.Cycles
            ' Rounded to three decimals only for display. For example, 1.23456 shows as 1.235, and
            ' leaving the box then stores 1.235 through Val.
            txtPulseWidth.Text = Math.Round(OwnerTest.PulseWidth, 3)
            txtHBias.Text = DisplayNullable(OwnerTest.HBias)
            ' When this changes the index, cmbResetOption_SelectedIndexChanged runs and enables
            ' the field or pulse inputs to match.
            cmbResetOption.SelectedIndex = IIf(OwnerTest.ResetUsingPulse, 1, 0)
            txtResetField.Text = OwnerTest.ResetField
            txtResetAmp.Text = OwnerTest.ResetPulseAmp
            txtResetWidth.Text = OwnerTest.ResetPulseWidth

            txtAvg.Text = OwnerTest.Averages
            txtTMR.Text = DisplayNullable(OwnerTest.TMR)
            txtMeasVBias.Text = DisplayNullable(OwnerTest.MeasVBias)

            cmbMeasure.SelectedIndex = CInt(IIf(OwnerTest.MeasureRL, 1, 0))

            CmbRhPulsePolarity.SelectedIndex = CInt(IIf(OwnerTest.RhPulsePolarity, 1, 0))

            cmbtestMethod.SelectedIndex = OwnerTest.TestMethod

            If OwnerTest.SaveRawRes Then ChkStoreRawRes.CheckState = System.Windows.Forms.CheckState.Checked Else ChkStoreRawRes.CheckState = System.Windows.Forms.CheckState.Unchecked
            If OwnerTest.MeasureResetResistance Then ChkMeasureResetResistance.CheckState = System.Windows.Forms.CheckState.Checked Else ChkMeasureResetResistance.CheckState = System.Windows.Forms.CheckState.Unchecked

            ' The threshold controls are shown only when OverrideThreshold is non-zero, since
            ' CBool maps 0 to False.
            txtThreshold.Visible = CBool(OwnerTest.OverrideThreshold)
            lblThreshold.Visible = CBool(OwnerTest.OverrideThreshold)
            txtThreshold.Text = OwnerTest.OverrideThreshold

            btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems(), My.Resources.checked, My.Resources.unchecked)
            ' Activate is given a delegate to myActivate, which is then called once so the title
            ' is set at once.
            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
            Call myActivate()
        Catch ex As Exception
            ' A failure on any step is reported with this module's prefix, and the remaining Load
            ' steps are skipped.
            ExceptionHandler("Load", ex, ERRModID)
        End Try
    End Sub

    Private Sub pnlParams_DblClick()
        Dim Password As String = InputBox("Password")
        txtThreshold.Visible = Password = "Quasi97"
        lblThreshold.Visible = Password = "Quasi97"
    End Sub

    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        ' Val reads the leading number and ignores trailing text, so "8x" gives 8 and an empty or
        ' non-numeric entry gives 0; writing the property back shows the value actually stored.
        OwnerTest.Averages = Val(txtAvg.Text)
        txtAvg.Text = OwnerTest.Averages
    End Sub

    Private Sub txtHBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHBias.Leave

        ' AssignNullable takes OwnerTest.HBias as its target; the box is then redrawn with
        ' DisplayNullable, the same formatting Load uses.
        Call AssignNullable(txtHBias.Text, OwnerTest.HBias, GetType(Single))
        txtHBias.Text = DisplayNullable(OwnerTest.HBias)

    End Sub

    Private Sub txtPulseWidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulseWidth.Leave
        ' Same Val pattern as the averages box: "12.5ns" stores 12.5.
        OwnerTest.PulseWidth = Val(txtPulseWidth.Text)
        txtPulseWidth.Text = OwnerTest.PulseWidth
    End Sub

    Private Sub txtMeasVbias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMeasVBias.Leave
        Call AssignNullable(txtMeasVBias.Text, OwnerTest.MeasVBias, GetType(Single))
        txtMeasVBias.Text = DisplayNullable(OwnerTest.MeasVBias)
    End Sub

    Private Sub txtResetAmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetAmp.Leave
        OwnerTest.ResetPulseAmp = Val(txtResetAmp.Text)
        txtResetAmp.Text = OwnerTest.ResetPulseAmp
    End Sub

    Private Sub txtResetField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetField.Leave
        OwnerTest.ResetField = Val(txtResetField.Text)
        txtResetField.Text = OwnerTest.ResetField
    End Sub

    Private Sub txtResetWidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetWidth.Leave
        OwnerTest.ResetPulseWidth = Val(txtResetWidth.Text)
        txtResetWidth.Text = OwnerTest.ResetPulseWidth
    End Sub

    Private Sub txtSweepFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSweepFrom.Leave
        ' Sweep bounds and step are each stored on their own with no cross-check here, so the test
        ' receives them exactly as entered.
        OwnerTest.SweepFrom = Val(txtSweepFrom.Text)
        txtSweepFrom.Text = OwnerTest.SweepFrom
    End Sub

    Private Sub txtSweepTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSweepTo.Leave
        OwnerTest.SweepTo = Val(txtSweepTo.Text)
        txtSweepTo.Text = OwnerTest.SweepTo

    End Sub

    Private Sub txtSweepInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSweepInc.Leave
        OwnerTest.SweepInc = Val(txtSweepInc.Text)
        txtSweepInc.Text = OwnerTest.SweepInc
    End Sub

    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave

        OwnerTest.Cycles = Val(txtCycles.Text)
        txtCycles.Text = OwnerTest.Cycles

    End Sub

    Private Sub txtThreshold_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtThreshold.Leave

        ' Entering 0 here makes Load hide the threshold controls the next time the form opens.
        OwnerTest.OverrideThreshold = Val(txtThreshold.Text)
        txtThreshold.Text = OwnerTest.OverrideThreshold

    End Sub

    Private Sub txtTMR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTMR.Leave

        ' Same nullable path as HBias and MeasVBias: the text is parsed into the Single target,
        ' then shown back in DisplayNullable form.
        Call AssignNullable(txtTMR.Text, OwnerTest.TMR, GetType(Single))

        txtTMR.Text = DisplayNullable(OwnerTest.TMR)

    End Sub
End Class
