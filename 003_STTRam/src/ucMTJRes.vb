' A user control that edits the settings of a clsMTJRes test and plots resistance against cycle
' for it. RunTimeInit runs first: it stores the owning test, builds the default form and
' configures the chart. Load then restores the saved parameters and fills the controls. Each edit
' handler writes the entry into an OwnerTest property, then rewrites the control from that
' property so the form shows the stored value. Bias, bias-mode and gain changes all end in
' RefreshMinResValue, and disposal saves the parameters back.
Option Strict Off
Option Explicit On

Partial Public Class ucMTJRes
    Inherits Quasi97.ucGenericTestForm

    ''' <summary>
    ''' Set in RunTimeInit. Load exits early while it is Nothing, and Disposed clears it after
    ''' saving the parameters.
    ''' </summary>
    Public OwnerTest As clsMTJRes
    Private Const ERRModID As String = "ucMTJRes:"

    Private Sub chkMeasureContact_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMeasureContact.CheckedChanged
        OwnerTest.Measurecontact = chkMeasureContact.Checked
    End Sub

    Private Sub cmbBiasMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBiasMode.SelectedIndexChanged
        ' Index 0 means voltage bias (True). Load maps True back to index 0, so the combo's item
        ' order must stay matched to this test.
        OwnerTest.VBiasMode = IIf(cmbBiasMode.SelectedIndex = 0, True, False)

        ' Re-assigns the bias before the unit label and minimum-resistance label are refreshed, so
        ' both reflect the new mode.
        CheckBias()

        ' BiasUnitLookup is indexed by the Boolean mode, so the label unit follows the mode just
        ' set.
        lblCapBias.Text = "Bias (" & OwnerTest.BiasUnitLookup(OwnerTest.VBiasMode) & ")"

        RefreshMinResValue()

    End Sub

    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click

        ShowChartScaleMenu(grfdata, OwnerTest.TestChartOptions, ParentForm)


        ' After the scale menu closes, the checked image shows whether manual scaling is on for
        ' either axis.
        cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, _
         My.Resources.checked, My.Resources.unchecked)

    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click

        OwnerTest.Stress.ShowForm()

        ' The stress form may change the enabled items, so the icon is re-evaluated once it
        ' returns.
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)

    End Sub

    ''' <summary>
    ''' Passes the current bias back through its own setter with validation set to quiet, so the
    ''' value is re-evaluated without prompting the user. The previous global option is saved in a
    ''' Byte and put back afterwards.
    ''' </summary>
    Private Sub CheckBias()
        Dim restore As Byte
        restore = gValidateOption
        gValidateOption = ValidateOptions.eQuiet
        OwnerTest.Bias = OwnerTest.Bias 'recenter
        txtBias.Text = DisplayNullable(OwnerTest.Bias)
        gValidateOption = restore

    End Sub

    Private Sub cmbMeasureGain_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMeasureGain.SelectedIndexChanged
        ' The setting is stored as the list index. Load fills six entries (0 = "System Default"),
        ' and the same index selects MaxVoltage in RefreshMinResValue.
        OwnerTest.MeasureGain = cmbMeasureGain.SelectedIndex

        CheckBias() 'Fault protect

        RefreshMinResValue()
    End Sub

    Private Sub RefreshDependents()
        txtBias.Enabled = True
        cmbMeasureGain.Enabled = True
    End Sub

    ''' <summary>
    ''' Attached to the base form's Activate invoker in Load, so the caption shows TestID.UserName.
    ''' </summary>
    Private Sub myActivate()
        If OwnerTest Is Nothing Then Exit Sub
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
    End Sub

    ''' <summary>
    ''' Saves parameters before dropping the reference, so edits made in this control persist after
    ''' it closes.
    ''' </summary>
    Private Sub ucMTJRes_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If OwnerTest IsNot Nothing Then
            OwnerTest.StoreParameters()
        End If
        OwnerTest = Nothing
    End Sub

    Private Sub frmResistance_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Exit Sub
        Try

            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)

            ' Items must exist before SelectedIndex is set from MeasureGain. Setting it fires
            ' cmbMeasureGain_SelectedIndexChanged, which writes the same index back and runs
            ' CheckBias.
            cmbMeasureGain.Items.Clear()
            cmbMeasureGain.Items.Add("System Default")
            cmbMeasureGain.Items.Add("+/- 6500 mV")
            cmbMeasureGain.Items.Add("+/- 3000 mV")
            cmbMeasureGain.Items.Add("+/- 1000 mV")
            cmbMeasureGain.Items.Add("+/- 300 mV")
            cmbMeasureGain.Items.Add("+/- 100 mV")

            ' Must precede every read below. Otherwise the controls would show values from before
            ' the restore.
            OwnerTest.RestoreParameters()
            cmbMeasureGain.SelectedIndex = OwnerTest.MeasureGain

            txtBias.Text = DisplayNullable(OwnerTest.Bias)
            txtAvg.Text = OwnerTest.Averages
            txtCycles.Text = OwnerTest.Cycles
            txtCycleDelay.Text = OwnerTest.CycleDelay
            chkMeasureContact.Checked = OwnerTest.Measurecontact
            ' Inverse of the mapping in cmbBiasMode_SelectedIndexChanged: True selects index 0.
            cmbBiasMode.SelectedIndex = IIf(OwnerTest.VBiasMode, 0, 1)
            txtField.Text = CStr(OwnerTest.Field)
            cmbDevice.SelectedIndex = OwnerTest.Channel
            RefreshDependents()

            txtfirsptdelay.Text = OwnerTest.FirstPtDelay

            ScaleChart(grfdata, (OwnerTest.TestChartOptions))

            cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, _
             My.Resources.checked, My.Resources.unchecked)

            btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)

            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)


            Exit Sub
        Catch ex As Exception
            ExceptionHandler("Load", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the parameter panel is the only code here that makes the first-point-delay
    ''' box visible.
    ''' </summary>
    Private Sub pnlParams_DblClick() Handles pnlParameters.DoubleClick
        txtfirsptdelay.Visible = True
    End Sub

    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        Try
            ' A failed conversion leaves Averages unchanged. For example, "abc" raises
            ' InvalidCastException and "40000" exceeds the Short range, and in both cases the next
            ' line restores the previous value.
            OwnerTest.Averages = CShort(txtAvg.Text) 'to call assign
        Catch ex As InvalidCastException
        Catch ex As OverflowException
        End Try
        txtAvg.Text = OwnerTest.Averages
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        OwnerTest.Channel = cmbDevice.SelectedIndex
    End Sub

    Private Sub txtBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBias.Leave

        ' Bias is nullable and is parsed as Single. The text is then redisplayed from the stored
        ' value and the minimum resistance is recomputed.
        AssignNullable(txtBias.Text, OwnerTest.Bias, GetType(Single))

        txtBias.Text = DisplayNullable(OwnerTest.Bias)

        RefreshMinResValue()

    End Sub

    Private Sub RefreshMinResValue()
        ' A null Bias makes this comparison Nothing, which If treats as False, so "-" is shown. In
        ' voltage mode the label is Bias / (MaxVoltage(gain) / RRef of pulser 0), rounded. For
        ' example, bias 100, MaxVoltage 1000 and RRef 50 give 1000/50 = 20, so 100/20 = 5.
        If OwnerTest.Bias > 0 Then
            If OwnerTest.VBiasMode = True Then
                lblMinres.Text = Math.Round(CDbl(OwnerTest.Bias.Value / (MaxVoltage(OwnerTest.MeasureGain) / Pulsers(0).RRef)), 0)
            Else
                lblMinres.Text = "-"
            End If
        Else
            lblMinres.Text = "-"
        End If
    End Sub

    Private Sub txtBias_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBias.TextChanged
    End Sub

    Private Sub txtCycleDelay_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleDelay.Leave
        Try
            ' Same pattern as Averages but parsed as Single. Invalid or overflowing input reverts
            ' to the stored CycleDelay.
            OwnerTest.CycleDelay = CSng(txtCycleDelay.Text)
        Catch ex As InvalidCastException
        Catch ex As OverflowException
        End Try
        txtCycleDelay.Text = OwnerTest.CycleDelay
    End Sub

    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
        Try
            ' Cycles is parsed as Short. Entries outside -32768..32767 or non-numeric text leave
            ' the property unchanged.
            OwnerTest.Cycles = CShort(txtCycles.Text)
        Catch ex As InvalidCastException
        Catch ex As OverflowException
        End Try
        txtCycles.Text = OwnerTest.Cycles
    End Sub

    Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
        Try
            OwnerTest.Field = CSng(txtField.Text)
        Catch ex As InvalidCastException
        Catch ex As OverflowException
        End Try
        txtField.Text = CStr(OwnerTest.Field)
    End Sub

    Private Sub txtfirsptdelay_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfirsptdelay.Leave
        ' Unlike the other fields, this text is rewritten from the property only when the entry
        ' cannot be converted.
        Try
            OwnerTest.FirstPtDelay = CSng(txtfirsptdelay.Text)
        Catch ex As InvalidCastException
            txtfirsptdelay.Text = OwnerTest.FirstPtDelay
        Catch ex As OverflowException
            txtfirsptdelay.Text = OwnerTest.FirstPtDelay
        End Try
    End Sub

    ''' <summary>
    ''' Called before Load. OwnerTest, the stats-to-hide list and the context menu entry must be set
    ''' here, because Load and CustomizeResults rely on them.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)

        OwnerTestKey = OwnerTestptr.Key
        OwnerTest = OwnerTestptr
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions
        InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)
        contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)


        '---plot initialization
        With grfdata
            .PeString.YAxisLabel = "Resistance (Ohm)"
            .PeString.XAxisLabel = "Cycle"
            . _
            PePlot.Method = Gigasoft.ProEssentials.Enums.SGraphPlottingMethod.Line

            . _
            PePlot.MethodII = Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII.PointsPlot

            . _
            PePlot.PointSize = Gigasoft.ProEssentials.Enums.PointSize.Larger

            . _
            PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.DontChange

            . _
            PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.DontChange

            . _
            PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.AutoScaleMinMax

            . _
            PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.AutoScaleMinMax

            . _
            PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.VerticalHorizontal
            .PeGrid.Configure.AutoMinMaxPadding = 25

            . _
            PeUserInterface.Cursor.PromptTracking = True

            . _
            PeUserInterface.Cursor.PromptStyle = Gigasoft.ProEssentials.Enums.CursorPromptStyle.ActiveCurve

            .PeConfigure.PrepareImages = True

            . _
            PeData.SubsetByPoint = True

            .PeData.NullDataValueX = 0
            .PeData.NullDataValue = -1000000000
            ' The chart starts with one subset holding a single point at (0,0). Data autoscaling
            ' is off.
            .PeData.Points = 1

            .PeData.Subsets = 1
            .PeData.X(0) = 0
            .PeData.Y(0) = 0
            .PeData.AutoScaleData = False

            . _
            PePlot.Option.CurveGranularity = Gigasoft.ProEssentials.Enums.CurveGranularity.VeryFine


            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None

            'charting&line
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.SubsetsToLegend(0) = -1

            ' Rebuilds the cached chart image after the settings above, then invalidates so the
            ' control repaints with them.
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With

        ' Hides the statistics columns chosen by the export options assigned to StatsToHide above.
        Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

    End Sub

    Private Sub CustomizeResults(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim CustomControl As Quasi97.ucResultDefinition

        With tbResults.TabPages(0).Controls

            ' Toggle: the tab normally holds one control. Add appends the result editor at index
            ' 1, and BringToFront moves it to child index 0. The RemoveAt(0) on the next click
            ' therefore removes that editor again.
            If .Count = 1 Then
                CustomControl = New Quasi97.ucResultDefinition
                CustomControl.ownerObj = OwnerTest.ResDef
                .Add(CustomControl)

                .Item(1).Dock = DockStyle.Fill
                .Item(1).BringToFront()
            Else
                'remove control
                .RemoveAt(0)
            End If

        End With

    End Sub
End Class
