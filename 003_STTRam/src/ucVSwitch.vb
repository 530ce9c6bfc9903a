' A user control that edits the parameters of a clsVSwitch test and shows a
' resistance-versus-voltage chart for it. RunTimeInit must run first: it binds OwnerTest and
' prepares the chart. Load then restores the saved parameters into the input controls. Each text
' box's Leave handler converts the text, writes it to the test and redisplays the value the test
' holds. Disposal stores the parameters again, so the test's properties are the one shared state
' that all handlers read and write.
Option Strict Off
Option Explicit On
Imports STTRam.PulserMsg
Imports Quasi97.QSTUtils
Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums

Partial Public Class ucVSwitch
	Inherits Quasi97.ucGenericTestForm

	
	''' <summary>
	''' Set only in RunTimeInit. Load, myActivate and Disposed do nothing while it is Nothing, but
	''' the Leave and change handlers use it without a check.
	''' </summary>
	Public OwnerTest As clsVSwitch
	''' <summary>
	''' Passed to ExceptionHandler so errors raised here carry this control's prefix.
	''' </summary>
	Const ERRModID As String = "ucVSwitch:"

    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key

        ' Option Strict Off lets the clsQSTTestNET reference narrow to clsVSwitch at run time; a
        ' test of any other type makes this assignment throw.
        OwnerTest = OwnerTestptr

        ' The hidden stat list is taken from the options here and applied to grdStats once the
        ' chart is set up.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

        Call InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)


        'Configure PE control
        With grfdata

            With .PeString
                ' The chart plots resistance in ohms against voltage in millivolts.
                .YAxisLabel = "Resistance (Ohm)"
                .XAxisLabel = "Voltage (mV)"
            End With

            With .PePlot
                .Method = SGraphPlottingMethod.Line
                .MethodII = CType(0, SGraphPlottingMethodII)
            End With

            With .PeGrid
                .Configure.ManualScaleControlX = ManualScaleControl.None
                .Configure.ManualScaleControlY = ManualScaleControl.None
                .Configure.XAxisScaleControl = Enums.ScaleControl.Normal
                .Configure.YAxisScaleControl = Enums.ScaleControl.Normal

            End With

            .PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 25
            With .PeUserInterface.Cursor
                .PromptTracking = True
                .PromptStyle = CursorPromptStyle.XYValues
            End With

            .PeConfigure.PrepareImages = True


            ' Points with X equal to 1000000 or Y equal to 0 count as missing to the chart. With
            ' NullDataGaps off, the line is drawn across them instead of being broken.
            With .PeData
                .SubsetByPoint = True
                .NullDataValueX = 1000000
                .NullDataValue = 0
            End With
            .PePlot.Option.NullDataGaps = False


            'Clear the grid
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0, -1) = 0
            .PeData.Y(0, -1) = 0

            ' Automatic data scaling is off, so values are plotted as stored.
            .PeData.AutoScaleData = False
            .PePlot.Option.CurveGranularity = CurveGranularity.Medium
            .PePlot.DataShadows = DataShadows.None
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.SubsetsToLegend(0) = -1
            ' Rebuilds the chart image after all the property changes above, then forces a
            ' repaint.
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With

        Call Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)


    End Sub

	Private Sub chkStoponThreshold_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStoponThreshold.CheckedChanged
		OwnerTest.StopOnThreshold = chkStoponThreshold.Checked
	End Sub

	
	Private Sub CmbPulsePolarity_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPulsePolarity.SelectedIndexChanged
		' The combo's index is stored directly as the polarity, so the item order must match the
		' values the test expects; Load sets the index back from PulsePolarity.
		OwnerTest.PulsePolarity = CmbPulsePolarity.SelectedIndex
	End Sub


    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click
        ' After the scale menu closes, the button shows a check when xon or yon is set on the
        ' test's chart options.
        ShowChartScaleMenu(grfdata, OwnerTest.TestChartOptions, Me.ParentForm)
        cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)
    End Sub


	Private Sub btnStress_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnStress.Click
		' The button image shows a check only while the test has enabled stress items.
		OwnerTest.Stress.ShowForm()
		btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
	End Sub

	''' <summary>
	''' Installed as Activate during Load; gives the control the same TestID.UserName text used as
	''' the chart title.
	''' </summary>
	Private Sub myActivate()
		If OwnerTest Is Nothing = True Then Exit Sub
		Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName

	End Sub

	Private Sub ucVSwitch_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
		If OwnerTest Is Nothing = True Then Exit Sub
		' Saves the parameters when the control goes away, pairing with RestoreParameters in Load.
		OwnerTest.StoreParameters()

	End Sub

	''' <summary>
	''' Fills every input from the test. An exception anywhere stops the remaining assignments and
	''' goes to ExceptionHandler, leaving later controls at their designer values.
	''' </summary>
	Private Sub frmVSwitch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		If OwnerTest Is Nothing = True Then Exit Sub
		Try
			OwnerTest.RestoreParameters()

			txtBias.Text = DisplayNullable(OwnerTest.VBias)
			txtAvg.Text = CStr(OwnerTest.Averages)
			txtRThreshold.Text = CStr(OwnerTest.ResistanceThreshold)
			' Setting Checked and SelectedIndex can fire their change handlers, which only write
			' the same values back to the test.
			chkStoponThreshold.Checked = OwnerTest.StopOnThreshold
			txtResetField.Text = CStr(OwnerTest.ResetField)
			txtFrom.Text = CStr(OwnerTest.SweepFrom)
			txtTo.Text = CStr(OwnerTest.SweepTo)
			txtInc.Text = CStr(OwnerTest.SweepIncrement)
			' The width is shown rounded to three decimals, so 1.23456 appears as 1.235. Leaving
			' the box stores that rounded value.
			txtPulseON.Text = CStr(Math.Round(CDbl(OwnerTest.PulseWidth), 3))
			txtPulses.Text = CStr(OwnerTest.Pulses)
			txtHoffs.Text = DisplayNullable(OwnerTest.HBias)
			txtTMR.Text = DisplayNullable(OwnerTest.TMR)
			txtExtraSteps.Text = CStr(OwnerTest.ExtraSteps)
			txtCycles.Text = CStr(OwnerTest.Cycles)
			txtHAssist.Text = CStr(OwnerTest.HAssist)
			txtReportPercentile.Text = CStr(OwnerTest.ReportPercentile)

			CmbPulsePolarity.SelectedIndex = OwnerTest.PulsePolarity
			txtReportPercentile.Text = CStr(OwnerTest.ReportPercentile)
			Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)

			' Applies the saved axis scaling before the button image reflects it.
			ScaleChart(grfdata, (OwnerTest.TestChartOptions))
			cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)
			btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)

		Catch ex As System.Exception
			ExceptionHandler("Load", ex, ERRModID)
		End Try
	End Sub


	''' <summary>
	''' Text that is not numeric or lies outside -32768 to 32767 makes CShort throw out of the
	''' handler. Fractions round, so "3.6" is stored and shown as 4; redisplaying the property shows
	''' what the test actually kept.
	''' </summary>
	Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
		OwnerTest.Averages = CShort(txtAvg.Text)
		txtAvg.Text = CStr(OwnerTest.Averages)
	End Sub

	Private Sub txtBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBias.Leave
		' The bias can be empty, so it goes through AssignNullable and DisplayNullable instead of
		' the CSng and CStr pair used by the plain fields.
		AssignNullable(Of Single?)(txtBias.Text, OwnerTest.VBias, GetType(Single))
		txtBias.Text = DisplayNullable(OwnerTest.VBias)
	End Sub

	Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
		OwnerTest.Cycles = CShort(txtCycles.Text)
		txtCycles.Text = CStr(OwnerTest.Cycles)
	End Sub

	Private Sub txtExtraSteps_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExtraSteps.Leave
		OwnerTest.ExtraSteps = CShort(txtExtraSteps.Text)
		txtExtraSteps.Text = CStr(OwnerTest.ExtraSteps)
	End Sub

	Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
		' Writing back with CStr normalises the text, so "1.50" is shown as "1.5"; unparsable text
		' makes CSng throw.
		OwnerTest.SweepFrom = CSng(txtFrom.Text)
		txtFrom.Text = CStr(OwnerTest.SweepFrom)
	End Sub

	Private Sub txtHAssist_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHAssist.Leave
		OwnerTest.HAssist = CSng(txtHAssist.Text)
		txtHAssist.Text = CStr(OwnerTest.HAssist)
	End Sub

    Private Sub txtHoffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHoffs.Leave
        ' The field offset is nullable like the bias and uses the same assign-then-display
        ' pattern.
        AssignNullable(Of Single?)(txtHoffs.Text, OwnerTest.HBias, GetType(Single))
        txtHoffs.Text = DisplayNullable(OwnerTest.HBias)
    End Sub


	Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
		OwnerTest.SweepIncrement = CSng(txtInc.Text)
		txtInc.Text = CStr(OwnerTest.SweepIncrement)
	End Sub

	Private Sub txtPulseON_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulseON.Leave
		OwnerTest.PulseWidth = CSng(txtPulseON.Text)
		txtPulseON.Text = CStr(Math.Round(CDbl(OwnerTest.PulseWidth), 3))
	End Sub

	Private Sub txtPulses_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulses.Leave
		OwnerTest.Pulses = CShort(txtPulses.Text)
		txtPulses.Text = CStr(OwnerTest.Pulses)
	End Sub

	Private Sub txtReportPercentile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtReportPercentile.Leave
		' Any Single is accepted here; no range is checked before the value is stored.
		OwnerTest.ReportPercentile = CSng(txtReportPercentile.Text)
		txtReportPercentile.Text = CStr(OwnerTest.ReportPercentile)
	End Sub

	Private Sub txtResetField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetField.Leave
		OwnerTest.ResetField = CSng(txtResetField.Text)
		txtResetField.Text = CStr(OwnerTest.ResetField)
	End Sub

	Private Sub txtRThreshold_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRThreshold.Leave
		OwnerTest.ResistanceThreshold = CSng(txtRThreshold.Text)
		txtRThreshold.Text = CStr(OwnerTest.ResistanceThreshold)
	End Sub


    Private Sub txtTMR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTMR.Leave
        ' TMR is nullable, so it uses the same AssignNullable round trip as the bias and field
        ' offset.
        AssignNullable(Of Single?)(txtTMR.Text, OwnerTest.TMR, GetType(Single))
        txtTMR.Text = DisplayNullable(OwnerTest.TMR)
    End Sub

	Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
		' The sweep end is stored on its own, and its order against SweepFrom and SweepIncrement
		' is not checked here.
		OwnerTest.SweepTo = CSng(txtTo.Text)
		txtTo.Text = CStr(OwnerTest.SweepTo)
	End Sub

	Private Sub txtHoffs_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtHoffs.TextChanged

	End Sub

	Private Sub txtTMR_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTMR.TextChanged

	End Sub
End Class
