' Settings panel for a field-sweep transfer test that keeps its controls in step with a
' clsHTransfer owner object. Each edited value is written to the owner on Leave or selection
' change, then read back, so the box shows whatever value the owner kept. RunTimeInit must run
' first to set OwnerTest: Load exits early without it, and most handlers use it unchecked. Load
' restores saved parameters and fills the controls, Disposed stores them, and the chart plots
' Forward and Reverse subsets whose Y label follows TCUnits. A Ctrl+right-click on the parameter
' panel runs the test on a chosen CSV file.
Option Strict Off
Option Explicit On

Imports Quasi97
Imports Gigasoft.ProEssentials.Enums
Imports STTPulserLib

Partial Public Class ucHTransfer
	Inherits ucGenericTestForm
	'=============================================================
	Const ERRModID As String = "ucHTransfer: "
	''' <summary>
	''' Set in RunTimeInit and cleared in the Disposed handler; only myActivate, Load and Disposed
	''' check it for Nothing before use.
	''' </summary>
	Public OwnerTest As clsHTransfer 'owner test object
	'=============================================================
	Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
		MyBase.RunTimeInit(OwnerTestptr)
		OwnerTestKey = OwnerTestptr.Key
		' With Option Strict Off, the clsQSTTestNET argument is implicitly cast to clsHTransfer,
		' so passing any other test type throws InvalidCastException here.
		OwnerTest = OwnerTestptr
        ' Must be filled before RefreshStatColumns at the end of this method, which reads it to
        ' decide which stat columns to hide.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()
        Dim SeriesWidth As Integer
        Dim SeriesColor As System.Drawing.Color
        InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)

        'setup preference labels of graph   ----------------------------------
        With grfdata
            .PeString.XAxisLabel = "Field (Oe)"
            ' The same label is rebuilt in cmbShowOption_SelectedIndexChanged, so both places must
            ' keep the same format.
            .PeString.YAxisLabel = "Amplitude (" & OwnerTest.TCUnitStr(OwnerTest.TCUnits) & ")"
        End With
        With grfdata.PeLegend
            .AnnotationText(0) = "Forward"
            ' SeriesColor and SeriesWidth are reused for both subsets; only the colour read after
            ' each call is applied to the legend, and the width is not used.
            OwnerTest.GetSeriesColor(0, 1, SeriesColor, SeriesWidth)
            .AnnotationColor(0) = SeriesColor
            .AnnotationType(0) = GraphPlotStyleEnum.ePlotType.PlotLinesOnly
            .AnnotationText(1) = "Reverse"
            OwnerTest.GetSeriesColor(0, 2, SeriesColor, SeriesWidth)
            .AnnotationColor(1) = SeriesColor
            .AnnotationType(1) = GraphPlotStyleEnum.ePlotType.PlotLinesOnly
        End With

        grfdata.PeAnnotation.Show = True 'show reject points 
		With grfdata
			.PeLegend.SubsetsToLegend(0) = -1 'add all subsets to the legend; not using eSubsetToLegendEnum
			' Re-initialising and then invalidating makes the chart apply the property changes
			' above and redraw.
			.PeFunction.ReinitializeResetImage()
			.Invalidate()
		End With

		clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
	End Sub
	'=============================================================
    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The combo index is stored directly as the channel, so the order of the combo items must
        ' match the channel numbering.
        OwnerTest.Channel = cmbDevice.SelectedIndex
	End Sub
	'=============================================================
	Private Sub cmbBiasMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBiasMode.SelectedIndexChanged
        ' Index 0 sets VBiasMode True and any other index sets it False; CheckBias then re-applies
        ' the current bias value under the new mode.
        OwnerTest.VBiasMode = (cmbBiasMode.SelectedIndex = 0)
        CheckBias()
        lblCapVBias.Text = "Bias (" & OwnerTest.BiasUnitStr(OwnerTest.VBiasMode) & ")"
    End Sub
    '=============================================================
    Private Sub btnPrecon_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPrecon.Click
        OwnerTest.PreConditioning.ShowForm()
        ' IIf evaluates both resources and returns Object, which Option Strict Off lets this
        ' assign to Image; the icon shows whether any preconditioning item is enabled after
        ' ShowForm returns.
        btnPrecon.Image = IIf(OwnerTest.PreConditioning.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub
    '=============================================================
    Private Sub cmbShowOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbShowOption.SelectedIndexChanged
        OwnerTest.TCUnits = cmbShowOption.SelectedIndex
        grfdata.PeString.YAxisLabel = "Amplitude (" & OwnerTest.TCUnitStr(OwnerTest.TCUnits) & ")"
    End Sub
    '=============================================================
    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click
        ShowChartScaleMenu(grfdata, OwnerTest.TestChartOptions, Me.ParentForm)
        ' Shows the checked icon when either xon or yon is set in the chart options.
        cmdChartControl.Image = IIf((OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon), My.Resources.checked, My.Resources.unchecked)
    End Sub
    '=============================================================
    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        OwnerTest.Stress.ShowForm()
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub
    '=============================================================
    Private Sub chkCurvePerCycle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCurvePerCycle.Leave
        OwnerTest.CurvePerCycle = chkCurvePerCycle.Checked
        ' Reading the value back shows what the owner actually stored.
        chkCurvePerCycle.Checked = OwnerTest.CurvePerCycle
    End Sub
    '=============================================================
    Private Sub chkSymmetrical_checkedchanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkSymmetrical.CheckedChanged
        OwnerTest.Symmetrical = chkSymmetrical.Checked
        ' Assigning Checked raises CheckedChanged again only if the owner returned a different
        ' value.
        chkSymmetrical.Checked = OwnerTest.Symmetrical
        txtTo.Enabled = Not OwnerTest.Symmetrical
        ' SweepTo is reloaded in case the owner changed it while applying Symmetrical.
        txtTo.Text = OwnerTest.SweepTo
    End Sub
    '=============================================================
    Private Sub myActivate()
        ' Installed as the Activate delegate in Load; it only refreshes the two stress icons while
        ' the panel is visible.
        If OwnerTest Is Nothing Then Exit Sub
        If Me.Visible And (OwnerTest IsNot Nothing) Then
            btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
            btnPrecon.Image = IIf(OwnerTest.PreConditioning.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
        End If
    End Sub
    '=============================================================
    Private Sub frmTransfer_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Parameters are stored before the reference is dropped, so later events see Nothing.
        If OwnerTest IsNot Nothing Then OwnerTest.StoreParameters()
        OwnerTest = Nothing
    End Sub
    '=============================================================
    Private Sub frmTransfer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Exit Sub
        Try
            Activate = AddressOf myActivate
            OwnerTest.RestoreParameters()
            ' Setting SelectedIndex raises that combo's handler whenever the index changes. Here
            ' the text boxes are still unfilled, so the QPSSplit warning check in
            ' cmbPreconOption's handler is skipped when they are empty.
            cmbPreconOption.SelectedIndex = OwnerTest.PreconFieldOption
            ' This can trigger CheckBias, which writes txtV_mtj before the next line overwrites it
            ' with the nullable display form.
            cmbBiasMode.SelectedIndex = IIf(OwnerTest.VBiasMode, 0, 1)
            txtV_mtj.Text = DisplayNullable(OwnerTest.VBias)
            txtFieldAngle.Text = OwnerTest.FieldAngle
            txtStaticField.Text = OwnerTest.StaticField
            ' The handler writes Channel back to the owner, which is harmless because the value is
            ' unchanged.
            cmbDevice.SelectedIndex = OwnerTest.Channel
            txtCycles.Text = OwnerTest.Cycles
            txtAvg.Text = OwnerTest.Average
            txtFrom.Text = OwnerTest.SweepFrom
            txtTo.Text = OwnerTest.SweepTo
            txtInc.Text = OwnerTest.SweepInc
            chkCurvePerCycle.Checked = OwnerTest.CurvePerCycle
            ' This can raise chkSymmetrical's handler, which writes Symmetrical and reloads txtTo
            ' after it was filled above.
            chkSymmetrical.Checked = OwnerTest.Symmetrical
            cmbShowOption.SelectedIndex = OwnerTest.TCUnits

			ScaleChart(grfdata, OwnerTest.TestChartOptions)
			cmdChartControl.Image = IIf((OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon), My.Resources.checked, My.Resources.unchecked)

			Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
			' Repeated here because the CheckedChanged handler does not run when the restored
			' value equals the checkbox's current state.
			txtTo.Enabled = Not chkSymmetrical.Checked
			Activate = AddressOf myActivate
		Catch e As Exception
			' An exception leaves every control after the failing line unfilled.
			ExceptionHandler("Load", e, ERRModID)
		End Try
	End Sub
    '=============================================================
    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        ' Non-numeric input is discarded, and the next line restores the owner's value, e.g.
        ' typing "abc" brings back the stored Average.
        If IsNumeric(txtAvg.Text) Then OwnerTest.Average = txtAvg.Text
        txtAvg.Text = OwnerTest.Average
    End Sub
    '=============================================================
    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
        If IsNumeric(txtCycles.Text) Then OwnerTest.Cycles = txtCycles.Text
        txtCycles.Text = OwnerTest.Cycles
    End Sub
    '=============================================================
    Private Sub txtFieldAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldAngle.Leave
        If IsNumeric(txtFieldAngle.Text) Then OwnerTest.FieldAngle = CType(txtFieldAngle.Text, Single)
        txtFieldAngle.Text = OwnerTest.FieldAngle

        ' This only warns, and the angle stays stored. The text was just reloaded from the owner,
        ' so the Double conversion receives a number, and the non-short-circuit And is harmless.
        If QPSSplit Is Nothing AndAlso txtFieldAngle.Text <> "" AndAlso ((cmbPreconOption.SelectedIndex = 1) And Math.Abs(CType(txtFieldAngle.Text, Double)) > 0) Then
            gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle to Number other than 0", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "STTRAM")
        End If
    End Sub
    '=============================================================
    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        If IsNumeric(txtFrom.Text) Then OwnerTest.SweepFrom = CType(txtFrom.Text, Single)
        ' txtTo is refreshed too, in case the owner changed SweepTo while setting SweepFrom.
        txtFrom.Text = OwnerTest.SweepFrom
        txtTo.Text = OwnerTest.SweepTo
    End Sub
    '=============================================================
    Private Sub txtStaticField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStaticField.Leave
        If IsNumeric(txtStaticField.Text) Then OwnerTest.StaticField = CType(txtStaticField.Text, Single)
        txtStaticField.Text = OwnerTest.StaticField
        If QPSSplit Is Nothing AndAlso txtStaticField.Text <> "" AndAlso (cmbPreconOption.SelectedIndex = 0 And (Math.Abs(CType(txtStaticField.Text, Double)) > 0)) Then
            gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Static Field to Number other than 0", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "STTRAM")
        End If
    End Sub
    '=============================================================
    Private Sub txtV_mtj_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtV_mtj.Leave
        ' The text is parsed as Single into the nullable VBias and then redisplayed through
        ' DisplayNullable.
        AssignNullable(txtV_mtj.Text, OwnerTest.VBias, GetType(Single))
        txtV_mtj.Text = DisplayNullable(OwnerTest.VBias)

    End Sub
    '=============================================================
    Private Sub CheckBias()
        ' Saves the global validation mode, switches it to quiet, and restores it afterwards, so
        ' re-validating VBias under the new bias mode shows no messages.
        Dim [rem] As Short = gValidateOption
        gValidateOption = ValidateOptions.eQuiet
        ' Self-assignment re-runs the VBias setter so the value is checked against the current
        ' VBiasMode.
        OwnerTest.VBias = OwnerTest.VBias
        txtV_mtj.Text = OwnerTest.VBias
        gValidateOption = [rem]
    End Sub
    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        If IsNumeric(txtInc.Text) Then OwnerTest.SweepInc = CType(txtInc.Text, Single)
        txtInc.Text = OwnerTest.SweepInc
        OwnerTest.SweepFrom = OwnerTest.SweepFrom 'trigger adjustments on from, to, and inc.
        txtFrom.Text = OwnerTest.SweepFrom
        ' To is reassigned after From, so it is checked against the From and Inc values just
        ' adjusted.
        OwnerTest.SweepTo = OwnerTest.SweepTo
        txtTo.Text = OwnerTest.SweepTo
    End Sub
    '=============================================================
    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        If IsNumeric(txtTo.Text) Then OwnerTest.SweepTo = CType(txtTo.Text, Single)
        txtTo.Text = OwnerTest.SweepTo
    End Sub

    Private Sub cmbPreconOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPreconOption.SelectedIndexChanged
        OwnerTest.PreconFieldOption = cmbPreconOption.SelectedIndex
        ' Exactly one of the two boxes is enabled, matching the selected field option; any other
        ' option disables both.
        txtStaticField.Enabled = (OwnerTest.PreconFieldOption = clsHTransfer.FieldOpt.stat)
        txtFieldAngle.Enabled = (OwnerTest.PreconFieldOption = clsHTransfer.FieldOpt.angle)

        ' Both boxes must be non-empty, because the And below evaluates each CType conversion even
        ' when the index test is already false.
        If QPSSplit Is Nothing AndAlso (txtStaticField.Text <> "" And txtFieldAngle.Text <> "") Then
            If cmbPreconOption.SelectedIndex = 0 And (Math.Abs(CType(txtStaticField.Text, Double)) > 0) Then
                gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Static Field to Number other than 0", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "STTRAM")
            ElseIf cmbPreconOption.SelectedIndex = 1 And (Math.Abs(CType(txtFieldAngle.Text, Double)) > 0) Then
                gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle to Number other than 0", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "STTRAM")
            End If
        End If
    End Sub

    Private Sub pnlParameters_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlParameters.MouseDown
        Try
            ' Hidden gesture: only a right-click with Ctrl held opens the dialog.
            If e.Button = Windows.Forms.MouseButtons.Right And My.Computer.Keyboard.CtrlKeyDown Then
                'can change folder and choose file in one dialog.
                Dim f As New OpenFileDialog
                With f
                    .Filter = "Transfer Curve File  (*.csv)|*.csv|All Files (*.*)|*.*"
                    .ShowReadOnly = False
                    .ShowDialog()
                    ' Cancelling leaves FileName empty, so the dialog result itself is not
                    ' checked.
                    If Len(.FileName) = 0 Then Exit Sub
                    ' Runs the test against the chosen file path.
                    OwnerTest.RunTestCustom(.FileName)
                End With
            End If
        Catch ex As Exception
            ExceptionHandler("mnuFileOpen_Click", ex, ERRModID)
        End Try

    End Sub

    Private Sub txtV_mtj_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtV_mtj.TextChanged

    End Sub
End Class
