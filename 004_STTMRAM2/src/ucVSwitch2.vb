' Hosts the parameter panel and pulse-amplitude graph for a clsVSwitch2 test inside the Quasi97
' framework. RunTimeInit binds the control to its test once. It then moves the parameter panel
' into the split layout, sets up the graph, restores the saved parameters and copies them into the
' edit boxes, and registers Myactivate as the framework's activation callback. After that, each
' Leave, CheckedChanged or SelectedIndexChanged handler writes one control straight into the
' matching test property, and text boxes then show the stored value again. The two threshold
' buttons run a threshold search on the test and show the result with a green or red indicator.
Imports Quasi97
Partial Public Class ucVSwitch2
    Inherits Quasi97.ucGenericTestForm

    ''' <summary>
    ''' Typed reference to the owning test, set in RunTimeInit; every handler reads and writes
    ''' through it, so the handlers assume RunTimeInit has already run.
    ''' </summary>
    Public OwnerTest As clsVSwitch2
    ''' <summary>
    ''' Prefix passed to ExceptionHandler so a reported error can be traced to this control.
    ''' </summary>
    Private Const ErrModId As String = "ucVSwitch2: "

    Public Sub New()
        InitializeComponent()
    End Sub

    'RunTimeInit assigns the test to do a particular type of testing
    'RunTimeInit is called once per test Object when the test object constructor is called
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        Dim i As Integer, clr As Color
        'You must call the BASE's mu-class to init some important things
        MyBase.RunTimeInit(OwnerTestptr)
        ' The key is copied before the cast below, so the base form knows its test even though
        ' OwnerTest is only set on the next step.
        OwnerTestKey = OwnerTestptr.Key

        'Set a pointer to the instantiating Test object
        OwnerTest = CType(OwnerTestptr, STTMRAM2.clsVSwitch2)      'Creates a pointer with the fields of the object

        ' The stats columns chosen in the options are kept on the test, so RefreshStatColumns at
        ' the end of this method can hide them in grdStats.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

        'Force Initial DefaultForm to break-up ParanResult Control to display ParamMenu
        Call InitDefaultTestForm(pnlParams)


        With grfdata
            'Customize the setup of the Graph Object
            .PeData.AutoScaleData = False
            'Assign Textual information
            .PeString.XAxisLabel = "Cycle"
            .PeString.YAxisLabel = "Pulse Amplitude (mV)"

            Call OwnerTest.GetSeriesColor(1, 1, clr, i)
            .PePlot.Method = CType(8, Gigasoft.ProEssentials.Enums.SGraphPlottingMethod)
            .PePlot.MethodII = CType(6, Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII)
            .PeGrid.Configure.ManualScaleControlX = CType(0, Gigasoft.ProEssentials.Enums.ManualScaleControl)
            .PeGrid.Configure.ManualScaleControlY = CType(0, Gigasoft.ProEssentials.Enums.ManualScaleControl)
            .PeGrid.Configure.XAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeGrid.Configure.YAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeUserInterface.Allow.Zooming = CType(3, Gigasoft.ProEssentials.Enums.AllowZooming)
            .PeGrid.Configure.AutoMinMaxPadding = 25
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = CType(3, Gigasoft.ProEssentials.Enums.CursorPromptStyle)
            .PeData.SubsetByPoint = True
            .PeData.NullDataValueX = 0.0
            ' Points holding -10000000000 are treated by the chart as empty rather than drawn, and
            ' a zero X value marks an empty X.
            .PeData.NullDataValue = -10000000000.0
            .PePlot.Option.CurveGranularity = CType(1, Gigasoft.ProEssentials.Enums.CurveGranularity)
            .PePlot.DataShadows = CType(0, Gigasoft.ProEssentials.Enums.DataShadows)

            ' The same TestID.UserName title is rebuilt in Myactivate, so a renamed test shows its
            ' new title the next time the form is activated.
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.AnnotationText(0) = "Rh Pulse (mV)"
            ' GetSeriesColor returns both the colour and the annotation type through its
            ' arguments; the second index (1 or 2) chooses the legend entry being styled.
            Call OwnerTest.GetSeriesColor(1, 1, clr, i)
            .PeLegend.AnnotationColor(0) = clr
            .PeLegend.AnnotationType(0) = i

            .PeLegend.AnnotationText(1) = "Rl Pulse (mV)"
            Call OwnerTest.GetSeriesColor(1, 2, clr, i)
            .PeLegend.AnnotationColor(1) = clr
            .PeLegend.AnnotationType(1) = i

            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeAnnotation.Show = True
            'Do not delete ALL the subsets by default
            .PeLegend.SubsetsToLegend(0) = -1
            'No Data is specified here, it is from the Test object returning a reference to the Data Model object
            .PeFunction.ReinitializeResetImage() ' Saves graph properties
            ' The graph properties are saved before Invalidate, so a later image reset returns to
            ' this setup.
            .Invalidate()

        End With

        Try
            ' Exit Sub leaves the whole method here, so the stats-column refresh after the Try
            ' block is skipped as well.
            If OwnerTest Is Nothing Then Exit Sub
            ' Saved parameters are restored before any box is filled, so the boxes show the
            ' restored values rather than defaults.
            Call OwnerTest.RestoreParameters()

            'Programmatically assign parameters to the UI elements of the form
            txtBias.Text = DisplayNullable(OwnerTest.VBias)
            txtResetField.Text = OwnerTest.ResetField
            txtFrom.Text = OwnerTest.SweepFrom
            txtTo.Text = OwnerTest.SweepTo
            txtInc.Text = OwnerTest.SweepIncrement
            ' The pulse width is shown rounded to three decimals; txtPulseON_Leave compares
            ' against this same rounded text.
            txtPulseON.Text = Math.Round(OwnerTest.PulseWidth, 3)
            txtHoffs.Text = DisplayNullable(OwnerTest.HBias)
            txtTMR.Text = DisplayNullable(OwnerTest.TMR)
            txtCycles.Text = OwnerTest.Cycles
            txtReportPercentile.Text = OwnerTest.ReportPercentile
            txtThreshold.Text = OwnerTest.OverrideThreshold

            ' Both reset-field boxes display the one ResetField property.
            TxtRhResetField.Text = OwnerTest.ResetField
            ' Setting SelectedIndex or Checked raises the matching change handler only when the
            ' value actually changes; that handler writes the same value back to the test, and for
            ' chbOverrideThresh it also enables or disables the override controls.
            CmbBoxAutoDetectBy.SelectedIndex = OwnerTest.AutoDetectThresholdBy
            chbOverrideThresh.Checked = OwnerTest.useOverrideThresh

            tbOvThreshUP.Text = OwnerTest.ThreshHighPulse
            tbOvThreshDOWN.Text = OwnerTest.ThreshLowPulse

            tbOvThreshUPfield.Text = OwnerTest.ThreshHighField
            tbOvThreshDOWNfield.Text = OwnerTest.ThreshlowField

            ' The box is the inverse of normalMTJ: ticked means normalMTJ is False.
            ' ChkBxNormalMTJ_CheckedChanged inverts it again, so the two stay consistent.
            ChkBxNormalMTJ.Checked = Not OwnerTest.normalMTJ

            TxtBxAutoVBias.Text = OwnerTest.AutoDetectMaxVBias
            If OwnerTest.AutoDetectVBias = True Then
                ChkBxAutoDetectVBias.Checked = True
            Else
                ChkBxAutoDetectVBias.Checked = False
            End If

            'This line assigns a procedure to be executed whenever the menu form is invoked via "activate button in framework
            'This effectively registers a callback funciton for the framework to call when form activation occurs.
            Activate = New MethodInvoker(AddressOf Myactivate)

        Catch ex As Exception
            ' A throw while loading any field also skips the Activate registration above it, while
            ' the stats refresh below still runs.
            ExceptionHandler("ucVSwitch2", ex, ErrModId)
        End Try

        Call Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
    End Sub
    ''' <summary>
    ''' Moves the given panel into the first pane of pnlParamResult, replacing whatever that pane
    ''' held, and sizes both splitters from the panel's MinimumSize; when no panel is given, it
    ''' binds the default parameter grid to the test's parameter collection instead.
    ''' </summary>
    Protected Sub InitDefaultTestForm(Optional ByRef paramMenu As Panel = Nothing)
        'Forces the default form to use the larger available space in this UC for the ParamMenu

        If paramMenu IsNot Nothing Then
            With Me.pnlParamResult.Panel1
                ' Removing index 0 until the pane is empty leaves paramMenu as its only control
                ' once it is added, so .Controls(0) below refers to it.
                Do Until .Controls.Count = 0
                    .Controls.RemoveAt(0)
                Loop
                Me.Controls.Remove(paramMenu)
                .Controls.Add(paramMenu)

                pnlMain.Dock = DockStyle.Fill
                pnlParamResult.SplitterDistance = .Controls(0).MinimumSize.Height
                ' For example, a minimum size of 320 x 400 with pnlMain 1000 wide puts the first
                ' splitter at 400 and the main splitter at 680, leaving exactly the menu's minimum
                ' width past it.
                pnlMain.SplitterDistance = Me.pnlMain.Width - .Controls(0).MinimumSize.Width
                paramMenu.Dock = DockStyle.Fill
                .AutoScroll = True
            End With
        Else
            'Automatically assign the Parameters to the Parameters Collection
            'To the default data grid via data-binding
            'The Data Grid will reflect  the changes
            grdTestParam.DataSource = OwnerTest.colParameters
        End If

    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        Call OwnerTest.Stress.ShowForm()

        ' After the stress form closes, the button image is checked only if at least one stress
        ' item is enabled.
        btnStress.Image = CType(IIf(OwnerTest.Stress.HasEnabledStressItems(), My.Resources.checked1, My.Resources.unchecked1), Image)

    End Sub
    Private Sub txtBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBias.Leave
        'Programmatically assign parameters to the UI elements of the form
        AssignNullable(txtBias.Text, OwnerTest.VBias, GetType(Single))
        txtBias.Text = DisplayNullable(OwnerTest.VBias)


    End Sub
    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
        ' The text must parse as a whole number; otherwise Integer.Parse throws before Cycles
        ' changes.
        OwnerTest.Cycles = Integer.Parse(txtCycles.Text)
        txtCycles.Text = OwnerTest.Cycles

    End Sub
    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        OwnerTest.SweepFrom = Single.Parse(txtFrom.Text)
        txtFrom.Text = OwnerTest.SweepFrom
    End Sub
    Private Sub txtHoffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHoffs.Leave
        AssignNullable(txtHoffs.Text, OwnerTest.HBias, GetType(Single))
        txtHoffs.Text = DisplayNullable(OwnerTest.HBias)

    End Sub
    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        OwnerTest.SweepIncrement = Single.Parse(txtInc.Text)
        txtInc.Text = OwnerTest.SweepIncrement
    End Sub
    Private Sub txtPulseON_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulseON.Leave
        ' The value is parsed only if the text differs from the rounded display. For example, a
        ' stored 0.12345 shows as 0.123, and leaving the box untouched keeps 0.12345 instead of
        ' storing 0.123.
        If txtPulseON.Text <> CStr(Math.Round(OwnerTest.PulseWidth, 3)) Then OwnerTest.PulseWidth = Single.Parse(txtPulseON.Text)
        txtPulseON.Text = Math.Round(OwnerTest.PulseWidth, 3)
    End Sub
    Private Sub txtReportPercentile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtReportPercentile.Leave
        OwnerTest.ReportPercentile = Single.Parse(txtReportPercentile.Text)
        txtReportPercentile.Text = OwnerTest.ReportPercentile
    End Sub
    Private Sub txtResetField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetField.Leave
        ' Only this box is rewritten; TxtRhResetField keeps its old text until RunTimeInit fills
        ' it again.
        OwnerTest.ResetField = Single.Parse(txtResetField.Text)
        txtResetField.Text = OwnerTest.ResetField
    End Sub
    Private Sub txtThreshold_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtThreshold.Leave

        OwnerTest.OverrideThreshold = Single.Parse(txtThreshold.Text)
        txtThreshold.Text = OwnerTest.OverrideThreshold
    End Sub
    Private Sub txtTMR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTMR.Leave
        AssignNullable(txtTMR.Text, OwnerTest.TMR, GetType(Single))
        txtTMR.Text = DisplayNullable(OwnerTest.TMR)
    End Sub
    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        OwnerTest.SweepTo = Single.Parse(txtTo.Text)
        txtTo.Text = OwnerTest.SweepTo
    End Sub

    Private Sub Myactivate() 'automatically invoked whenever the form is activated in the framework
        If OwnerTest Is Nothing Then Exit Sub
        ' Makes this test the framework's current test parameters whenever its form is activated.
        If qst.CurTestParameters IsNot OwnerTest Then qst.CurTestParameters = OwnerTest

        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
        grfdata.PeString.MainTitle = Me.Text
        ' The stress button turns blue only while the form is visible and the test has enabled
        ' stress items.
        If Me.Visible Then
            btnStress.ForeColor = IIf(OwnerTest.Stress.HasEnabledStressItems(), Color.Blue, System.Drawing.SystemColors.ControlText)
        End If

    End Sub

    Private Sub pnlParams_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlParams.DoubleClick
        ' A correct password reveals the threshold, resolution, up and down boxes; a cancelled
        ' prompt returns an empty string and changes nothing, and no code here hides these boxes
        ' again.
        If InputBox("Enter Password") = "Quasi97" Then
            txtThreshold.Visible = True
            lblThreshold.Visible = True
            txtResolution.Visible = True
            lblResolution.Visible = True
            txtUp.Visible = True
            txtDown.Visible = True
        End If
    End Sub

    Private Sub pnlParams_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlParams.Paint

    End Sub

    Private Sub chbOverrideThresh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbOverrideThresh.CheckedChanged
        ' One checkbox drives the enabled state of both search buttons, their limit boxes and the
        ' threshold and resolution boxes, and its value is stored as useOverrideThresh.
        bGetThresh.Enabled = chbOverrideThresh.Checked
        lOvThreshUP.Enabled = chbOverrideThresh.Checked
        lOvThreshDOWN.Enabled = chbOverrideThresh.Checked
        tbOvThreshUP.Enabled = chbOverrideThresh.Checked
        tbOvThreshDOWN.Enabled = chbOverrideThresh.Checked

        bGetThreshField.Enabled = chbOverrideThresh.Checked
        lOvThreshUPfield.Enabled = chbOverrideThresh.Checked
        lOvThreshDOWNfield.Enabled = chbOverrideThresh.Checked
        tbOvThreshUPfield.Enabled = chbOverrideThresh.Checked
        tbOvThreshDOWNfield.Enabled = chbOverrideThresh.Checked

        txtThreshold.Enabled = chbOverrideThresh.Checked
        lblThreshold.Enabled = chbOverrideThresh.Checked
        txtResolution.Enabled = chbOverrideThresh.Checked
        lblResolution.Enabled = chbOverrideThresh.Checked

        OwnerTest.useOverrideThresh = chbOverrideThresh.Checked
    End Sub

    Private Sub bGetThresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bGetThresh.Click
        Dim StopWatch As New CStopWatchMM, ret As Boolean, time As Double = 0
        Dim coarse As Integer = 1
        StopWatch.Reset()
        ' Both search buttons stay disabled while the search runs and are re-enabled on either
        ' outcome.
        bGetThresh.Enabled = False
        bGetThreshField.Enabled = False

        ' With coarse fixed at 1, the coarse-step search runs, with 10 as its last argument.
        If coarse = 0 Then
            ret = OwnerTest.GetOverTHreshold(Convert.ToInt16(Val(tbOvThreshUP.Text)), Convert.ToInt16(Val(tbOvThreshDOWN.Text)), Convert.ToInt16(Val(txtBias.Text)))
        Else
            ' The limits and bias are read straight from the boxes through Val and
            ' Convert.ToInt16. For example, "12.5abc" gives 12.5, which rounds to even as 12;
            ' non-numeric text gives 0, and values outside -32768 to 32767 throw.
            ret = OwnerTest.GetOverTHresholdCoarseSteps(Convert.ToInt16(Val(tbOvThreshUP.Text)), Convert.ToInt16(Val(tbOvThreshDOWN.Text)), Convert.ToInt16(Val(txtBias.Text)), 10)
        End If
        If ret Then
            txtThreshold.Text = OwnerTest.OverrideThreshold.ToString
            OvalShape1.ForeColor = System.Drawing.Color.Green
        Else
            ' A failed search stores 0 as the override threshold, so the box shows 0 next to a red
            ' indicator.
            OwnerTest.OverrideThreshold = 0
            txtThreshold.Text = OwnerTest.OverrideThreshold.ToString
            OvalShape1.ForeColor = System.Drawing.Color.Red
        End If
        ' Refresh repaints the indicator at once rather than waiting for the next paint.
        OvalShape1.Refresh()
        bGetThresh.Enabled = True
        bGetThreshField.Enabled = True
        time = StopWatch.ElapsedTime
    End Sub

    Private Sub bGetThreshField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bGetThreshField.Click
        Dim StopWatch As New CStopWatchMM, ret As Boolean, time As Double = 0
        Dim coarse As Integer = 1
        StopWatch.Reset()
        bGetThresh.Enabled = False
        bGetThreshField.Enabled = False

        If coarse = 0 Then
            ret = OwnerTest.GetOverTHresholdField(CSng(Val(tbOvThreshUPfield.Text)), CSng(Val(tbOvThreshDOWNfield.Text)))
        Else
            ' CSng keeps fractional field limits, unlike the Int16 conversion in the pulse search.
            ret = OwnerTest.GetOverTHresholdFieldCoarseSteps(CSng(Val(tbOvThreshUPfield.Text)), CSng(Val(tbOvThreshDOWNfield.Text)), 10)
        End If
        If ret Then
            txtThreshold.Text = OwnerTest.OverrideThreshold.ToString
            OvalShape1.ForeColor = System.Drawing.Color.Green
        Else
            OwnerTest.OverrideThreshold = 0
            txtThreshold.Text = OwnerTest.OverrideThreshold.ToString
            OvalShape1.ForeColor = System.Drawing.Color.Red
        End If
        OvalShape1.Refresh()

        ' The up and down results left on the test by the field search are shown in their boxes,
        ' which stay hidden until the password reveal.
        txtUp.Text = OwnerTest.up
        txtDown.Text = OwnerTest.down
        bGetThresh.Enabled = True
        bGetThreshField.Enabled = True
        time = StopWatch.ElapsedTime
    End Sub

    Private Sub ChkBxNormalMTJ_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkBxNormalMTJ.CheckedChanged
        ' Stores the inverse of the box, matching how RunTimeInit loads it.
        OwnerTest.normalMTJ = Not ChkBxNormalMTJ.Checked
    End Sub

    Private Sub txtResolution_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResolution.Leave
        ' Int16.Parse limits the resolution to -32768 to 32767 and throws on other text.
        OwnerTest.noiseDACResolution = Int16.Parse(txtResolution.Text)
        txtResolution.Text = OwnerTest.noiseDACResolution
    End Sub

    Private Sub TxtRhResetField_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRhResetField.Leave
        OwnerTest.ResetField = Single.Parse(TxtRhResetField.Text)
        TxtRhResetField.Text = OwnerTest.ResetField
    End Sub

    Private Sub CmbBoxAutoDetectBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbBoxAutoDetectBy.SelectedIndexChanged
        ' The selected index is stored as is, so the list order must match the values the test
        ' expects.
        OwnerTest.AutoDetectThresholdBy = CmbBoxAutoDetectBy.SelectedIndex
    End Sub

    Private Sub tbOvThreshUP_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOvThreshUP.Leave
        ' These limits are stored on the test, but the search buttons read the box text directly,
        ' so an edited value is used even before focus leaves the box.
        OwnerTest.ThreshHighPulse = Single.Parse(tbOvThreshUP.Text)
        tbOvThreshUP.Text = OwnerTest.ThreshHighPulse
    End Sub

    Private Sub tbOvThreshDOWN_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOvThreshDOWN.Leave
        OwnerTest.ThreshLowPulse = Single.Parse(tbOvThreshDOWN.Text)
        tbOvThreshDOWN.Text = OwnerTest.ThreshLowPulse
    End Sub

    Private Sub tbOvThreshUPfield_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOvThreshUPfield.Leave
        OwnerTest.ThreshHighField = Single.Parse(tbOvThreshUPfield.Text)
        tbOvThreshUPfield.Text = OwnerTest.ThreshHighField
    End Sub

    Private Sub tbOvThreshDOWNfield_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOvThreshDOWNfield.Leave
        OwnerTest.ThreshlowField = Single.Parse(tbOvThreshDOWNfield.Text)
        tbOvThreshDOWNfield.Text = OwnerTest.ThreshlowField
    End Sub

    Private Sub txtBias_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBias.TextChanged

    End Sub

    Private Sub ChkBxAutoDetectVBias_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkBxAutoDetectVBias.CheckedChanged
        ' Mirrors the checkbox into AutoDetectVBias; RunTimeInit sets the box from the same flag.
        If ChkBxAutoDetectVBias.Checked = True Then
            OwnerTest.AutoDetectVBias = True
        Else
            OwnerTest.AutoDetectVBias = False
        End If
    End Sub

    Private Sub TxtBxAutoVBias_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBxAutoVBias.Leave
        ' CType from String to Single uses the current culture's number format and throws
        ' InvalidCastException on text that is not a number.
        OwnerTest.AutoDetectMaxVBias = CType(TxtBxAutoVBias.Text, Single)
        TxtBxAutoVBias.Text = OwnerTest.AutoDetectMaxVBias
    End Sub

End Class
