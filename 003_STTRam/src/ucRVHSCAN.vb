' Provides the settings and plotting panel for the clsRVHScan test, binding each input control to
' a property of the test object. RunTimeInit must run first because it sets OwnerTest, which the
' Load handler and every edit handler use. Load fills the controls from OwnerTest, and each Leave,
' Changed or Click handler writes one value back, usually reading it straight back so the box
' shows what the test kept. AddSubset takes one stored result table and draws it as a contour
' chart of pulse amplitude against field, and Disposed saves the parameters before releasing the
' test.
Imports Quasi97
Imports System.IO
Imports Gigasoft.ProEssentials.Enums
Imports STTRam.Application.Channels
Public Class ucRVHSCAN
    Inherits ucGenericTestForm
    Private Const ERRModID As String = "ucRVHSCAN: "
    ''' <summary>
    ''' Set only by RunTimeInit and cleared on Disposed; handlers other than Load, Disposed and
    ''' myActivate use it without a Nothing check, so they assume RunTimeInit has already run.
    ''' </summary>
    Public OwnerTest As clsRVHScan

    ''' <summary>
    ''' The base call comes first, then the cast; DirectCast throws if the pointer is not a
    ''' clsRVHScan, so the axis labels below never run on a wrong test type.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        Me.OwnerTestKey = OwnerTestptr.Key
        OwnerTest = DirectCast(OwnerTestptr, clsRVHScan)
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions
        InitDefaultTestForm(Me, OwnerTestptr, Me.pnlParameters)

        With grfdata
            .PeString.XAxisLabel = "Field (Oe)"
            ' Needs OwnerTest from the line above, since the unit text comes from the test's
            ' current TCUnits.
            .PeString.YAxisLabel = "Pulse Amplitude (" & OwnerTest.TCUnitStr(OwnerTest.TCUnits) & ")"

            'Init Graph
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
        ' Hides the stat grid columns listed in StatsToHide, which was just loaded from the export
        ' options.
        clsQSTTestNET.RefreshStatColumns(Me.grdStats, OwnerTest.StatsToHide)
    End Sub


    ''' <summary>
    ''' Left empty, so calls that reach this override draw nothing; all plotting is done in
    ''' AddSubset.
    ''' </summary>
    Protected Overloads Overrides Sub ShowSubsets(ByVal rslist() As Integer)

    End Sub

    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        Try
            Dim xval() As Single
            Dim yval() As Single
            Dim zval() As Single
            Dim i As Integer
            'MAKE CONTOUR PLOT
            Dim ColResultsIDX As Integer = OwnerTest.colResults.Count - ColResultsCount
            'ColResultsCount=1, means plot last data in ColResults
            If ColResultsIDX < 0 Then Exit Sub
            If ColResultsIDX >= OwnerTest.colResults.Count Then Exit Sub

            With Me.grfdata
                Dim resobj As ResultNet = OwnerTest.colResults.Item(ColResultsIDX)
                ' Column 1 is the X axis and column 0 the Y axis, and colIDX is offset by one, so
                ' colIDX 0 picks column 1 as the contour value.
                xval = resobj.GetDataColumn(1)
                yval = resobj.GetDataColumn(0)
                zval = resobj.GetDataColumn(colIDX + 1)
                If .PeString.YAxisLabel = "" Then .PeString.YAxisLabel = resobj.Data.Columns(0).ColumnName
                If .PeString.XAxisLabel = "" Then .PeString.XAxisLabel = resobj.Data.Columns(1).ColumnName

                ' All three copies are sized from xval, so the Y and Z columns must have at least
                ' as many entries as the X column or the copy loop throws and the handler below
                ' reports it.
                Dim xvaln(UBound(xval)) As Single
                Dim yvaln(UBound(xval)) As Single
                Dim zvaln(UBound(xval)) As Single
                ' Sentinels are replaced by the first real value; the loop leaves zmax and zmin as
                ' the largest and smallest contour values, used later for the Z axis line spacing.
                Dim zmax As Double = -9999999.9
                Dim zmin As Double = 9999999.9
                For i = 0 To UBound(xval)
                    xvaln(i) = xval(i)
                    yvaln(i) = yval(i)
                    zvaln(i) = zval(i)
                    If zvaln(i) > zmax Then zmax = zvaln(i)
                    If zvaln(i) < zmin Then zmin = zvaln(i)
                Next

                Dim lSize, lSubsets, lengths As Integer
                lengths = DataPointNum
                lSubsets = subsnum
                ' The grid is DataPointNum subsets by subsnum points, and lSize is the number of
                ' values passed for each axis; with both optional arguments left at -1 the product
                ' is 1.
                lSize = lengths * lSubsets

                .PeUserInterface.Scrollbar.MouseDraggingX = True
                .PeUserInterface.Scrollbar.MouseDraggingY = True

                ' Subsets takes DataPointNum and Points takes subsnum, which fixes how the flat
                ' arrays are read back as a grid.
                .PeData.Subsets = lengths
                .PeData.Points = lSubsets
                'Create Contours data
                Gigasoft.ProEssentials.Api.PEvsetW(.PeSpecial.HObject, 2135, xvaln, lSize)
                Gigasoft.ProEssentials.Api.PEvsetW(.PeSpecial.HObject, 2140, yvaln, lSize)
                Gigasoft.ProEssentials.Api.PEvsetW(.PeSpecial.HObject, 2900, zvaln, lSize)

                ' Spacing is derived from the Z range: a range of 100 gives 100/33 = 3.03, times
                ' 10 is 30.3, truncated to 30, divided by 10 and truncated to 3, plus 1 gives 4;
                ' any range under 33 gives 1.
                Dim mzmin As Double = (zmax - zmin) / 33
                mzmin *= 10
                mzmin = Fix(Fix(mzmin) / 10)
                mzmin += 1

                .PeGrid.Configure.ManualZAxisLine = mzmin

                Dim ii As Integer
                For ii = 0 To 10
                    ' Subsets 0 to 10 step blue-green from (0,31,95) to (0,241,245), and 11 to 21
                    ' step green from 95 to 245; every channel stays under 256, as Color.FromArgb
                    ' requires.
                    .PeColor.SubsetColors(ii) = Color.FromArgb(0, CInt(31 + ii * 21), CInt(95 + ii * 15))
                    .PeColor.SubsetColors(ii + 11) = Color.FromArgb(0, CInt(95 + ii * 15), 0)
                Next ii
                For ii = 0 To 14
                    ' Subsets 22 to 36 are greys from 128 up to 254, so the three ramps fill 37
                    ' contour colour slots in order.
                    .PeColor.SubsetColors(ii + 22) = Color.FromArgb(CInt(128 + ii * 9), CInt(128 + ii * 9), CInt(128 + ii * 9))
                Next ii
                For ii = 0 To 33
                    ' 34 grey shades from 20 up to 251, the highest at ii = 33 being 20 + 231.
                    .PeColor.SubsetShades(ii) = Color.FromArgb(CInt(20 + ii * 7), CInt(20 + ii * 7), CInt(20 + ii * 7))
                Next ii
                .PeLegend.ContourStyle = True
                .PePlot.Option.GraphDataLabels = True

                .PeColor.BitmapGradientMode = True
                .PeColor.QuickStyle = QuickStyle.MediumNoBorder
                .PeConfigure.BorderTypes = TABorder.Inset
                .PePlot.Allow.ContourColors = True
                .PePlot.Allow.ContourLines = True
                .PeLegend.Show = True
                .PeLegend.ContourStyle = True
                .PePlot.Method = CType(15, SGraphPlottingMethod)
                .PeLegend.Location = LegendLocation.Left
                .PeGrid.InFront = True
                .PeGrid.LineControl = GridLineControl.Both

                .PeConfigure.PrepareImages = True
                .PeConfigure.CacheBmp = True
                ' Standard line, point, bar, spline and fit styles are switched off below, leaving
                ' the contour method set above as the way the data is drawn.
                .PeUserInterface.Allow.ZoomStyle = CType(1, ZoomStyle)
                .PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert
                .PePlot.Allow.Line = False
                .PePlot.Allow.Point = False
                .PePlot.Allow.Bar = False
                .PePlot.Allow.Area = False
                .PePlot.Allow.Spline = False
                .PePlot.Allow.SplineArea = False
                .PePlot.Allow.PointsPlusLine = False
                .PePlot.Allow.PointsPlusSpline = False
                .PePlot.Allow.BestFitCurve = False
                .PePlot.Allow.BestFitLine = False
                .PePlot.Allow.Stick = False
                .PeGrid.Configure.AutoMinMaxPadding = 0
                .PeFont.FontSize = FontSize.Small
                .PeFont.Fixed = True

                .PeUserInterface.Dialog.Axis = False
                .PeUserInterface.Dialog.Style = False
                .PeUserInterface.Dialog.Subsets = False
                .PeUserInterface.Scrollbar.ScrollingVertZoom = True
                .PeUserInterface.Scrollbar.ScrollingHorzZoom = True

                'always have shadow text, always bold labels
                .PeConfigure.TextShadows = CType(1, TextShadows)
                .PeFont.MainTitle.Bold = True
                .PeFont.SubTitle.Bold = True
                .PeFont.Label.Bold = True
                ' Medium replaces the Small size set earlier in this block, so labels render at
                ' medium size.
                .PeFont.FontSize = FontSize.Medium

                .PeConfigure.RenderEngine = RenderEngine.GdiPlus
                .PeConfigure.AntiAliasText = True
                .PeSpecial.DpiX = 600
                .PeSpecial.DpiY = 600
                .PeUserInterface.Dialog.ExportSizeDef = CType(0, ExportSizeDef)
                .PeUserInterface.Dialog.ExportTypeDef = CType(3, ExportTypeDef)
                .PeUserInterface.Dialog.ExportDestDef = CType(0, ExportDestDef)
                .PeUserInterface.Dialog.ExportUnitXDef = "1280"
                .PeUserInterface.Dialog.ExportUnitYDef = "768"
                .PeUserInterface.Dialog.ExportImageDpi = 300
                ' Rebuilds the chart image from all the properties set above; Refresh then
                ' repaints the control.
                .PeFunction.ReinitializeResetImage()
                .Refresh()
            End With
        Catch ex As Exception
            ' Any failure, such as a short column array, is reported with the method name and
            ' module prefix and leaves the chart as it was.
            ExceptionHandler("AddSubset", ex, ERRModID)
        End Try
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The list order must match the Channels enum values, since the selected index is cast
        ' straight to a channel.
        OwnerTest.Channel = CType(cmbDevice.SelectedIndex, Application.Channels)
    End Sub

    Private Sub cmbBiasMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBiasMode.SelectedIndexChanged
        ' Index 0 means VBiasMode is True, the same mapping that Load uses in reverse when it
        ' selects the item.
        OwnerTest.VBiasMode = cmbBiasMode.SelectedIndex = 0
        ' Reapplies the bias under the new mode before the label is changed to that mode's units.
        CheckBias()
        lblCapVBias.Text = "Bias (" & OwnerTest.BiasUnitStr(OwnerTest.VBiasMode) & ")"
    End Sub

    Private Sub btnPrecon_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPrecon.Click
        OwnerTest.PreConditioning.ShowForm()
        ' After the dialog closes the icon shows whether any preconditioning stress item is
        ' enabled.
        btnPrecon.Image = IIf(OwnerTest.PreConditioning.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub

    Private Sub cmbShowOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbShowOption.SelectedIndexChanged
        OwnerTest.TCUnits = CType(cmbShowOption.SelectedIndex, clsRVHScan.eTCUnits)
        ' Only relabels the Y axis; the plotted values are not redrawn by this handler.
        grfdata.PeString.YAxisLabel = "Amplitude (" & OwnerTest.TCUnitStr(OwnerTest.TCUnits) & ")"
    End Sub

    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click
        ShowChartScaleMenu(grfdata, OwnerTest.TestChartOptions, Me.ParentForm)
        ' The icon is checked when either axis has a manual scale set in the chart options.
        cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)
    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        OwnerTest.Stress.ShowForm()
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub

    Private Sub chkCurvePerCycle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCurvePerCycle.Leave
        ' Applied only when the box loses focus, not on each click, then read back from the test.
        OwnerTest.CurvePerCycle = chkCurvePerCycle.Checked
        chkCurvePerCycle.Checked = OwnerTest.CurvePerCycle
    End Sub

    Private Sub chkSymmetrical_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSymmetrical.CheckedChanged
        OwnerTest.Symmetrical = chkSymmetrical.Checked
        chkSymmetrical.Checked = OwnerTest.Symmetrical
        ' A symmetrical sweep has no separate end point to enter, so txtTo is locked and refreshed
        ' from SweepTo.
        txtTo.Enabled = Not OwnerTest.Symmetrical
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub

    ''' <summary>
    ''' Invoked through the Activate delegate set in Load, so the stress and preconditioning icons
    ''' are refreshed each time the panel is shown.
    ''' </summary>
    Private Sub myActivate()
        If OwnerTest Is Nothing Then Exit Sub
        If Not (Me.Visible And (Not OwnerTest Is Nothing)) Then Exit Sub
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
        btnPrecon.Image = IIf(OwnerTest.PreConditioning.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub

    Private Sub frmTransfer_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not OwnerTest Is Nothing Then
            ' Saves the test's settings before the reference is dropped; the Nothing check covers
            ' a panel disposed before RunTimeInit ran.
            OwnerTest.StoreParameters()
        End If
        OwnerTest = Nothing
    End Sub

    Private Sub frmTransfer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        If Not OwnerTest Is Nothing Then

            Try
                ' RestoreParameters must run before the controls are filled, or they would show
                ' the values held before restoring.
                Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf Me.myActivate)
                OwnerTest.RestoreParameters()
                txtVBias.Text = DisplayNullable(OwnerTest.VBias)
                ' Setting SelectedIndex fires cmbBiasMode_SelectedIndexChanged, which writes the
                ' same mode back and rewrites txtVBias through CheckBias.
                cmbBiasMode.SelectedIndex = CInt(IIf(OwnerTest.VBiasMode, 0, 1))
                cmbDevice.SelectedIndex = CInt(OwnerTest.Channel)
                txtFieldAngle.Text = CStr(OwnerTest.FieldAngle)
                txtStaticField.Text = CStr(OwnerTest.StaticField)
                ' The field and angle boxes are filled first, so the option handler fired here
                ' sees their values and can raise its warning while loading.
                cmbPreconOption.SelectedIndex = CInt(OwnerTest.PreconFieldOption)

                '2005-3-23 Lifetime Cycle Averages Sweep parameters
                txtCycles.Text = CStr(OwnerTest.Cycles)
                txtAvg.Text = CStr(OwnerTest.Average)
                txtFrom.Text = CStr(OwnerTest.SweepFrom)
                txtTo.Text = CStr(OwnerTest.SweepTo)
                txtInc.Text = CStr(OwnerTest.SweepInc)
                chkCurvePerCycle.Checked = OwnerTest.CurvePerCycle
                ' Setting Checked fires the symmetrical handler, which also refreshes txtTo.
                chkSymmetrical.Checked = OwnerTest.Symmetrical
                cmbShowOption.SelectedIndex = CInt(OwnerTest.TCUnits)
                chkFieldOffDuringRead.Checked = OwnerTest.FieldOffDuringRead
                txtMagnetCoolDownTime.Text = CStr(OwnerTest.MagnetCoolDownTime)

                txtFieldDiscrete.Text = OwnerTest.FieldSweepList
                txtPulseDiscrete.Text = OwnerTest.PulseSweepList
                txtFieldOnTime.Text = CStr(OwnerTest.FieldOnTime)
                txtPulseWidth.Text = CStr(OwnerTest.PulseWidth)

                chkResetField.Checked = OwnerTest.ResetEachField
                chkResetPulse.Checked = OwnerTest.ResetEachPulse
                txtResetField.Text = CStr(OwnerTest.ResetField)
                txtResetPulse.Text = CStr(OwnerTest.ResetPulseAmp)
                txtResetFieldTimeOn.Text = CStr(OwnerTest.ResetFieldTimeOn)
                ' Setting this text fires its TextChanged handler, which stores the same value
                ' back into the test.
                txtResetPulseWidth.Text = CStr(OwnerTest.ResetPulseWidth)
                ScaleChart(grfdata, OwnerTest.TestChartOptions)
                cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)

                Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
                ' Repeats what the symmetrical handler does, so txtTo matches the box even if no
                ' change event fired.
                txtTo.Enabled = Not chkSymmetrical.Checked
                Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf Me.myActivate)
            Catch ex As Exception
                ' A failure part way through leaves the remaining controls at their designer
                ' values.
                ExceptionHandler("Load", ex, ERRModID)
            End Try

        End If
    End Sub

    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        ' Non-numeric text is ignored, and the box is reset to the stored Average either way.
        If IsNumeric(txtAvg.Text) Then OwnerTest.Average = CShort(txtAvg.Text)
        txtAvg.Text = CStr(OwnerTest.Average)
    End Sub

    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
        ' CInt rounds Cycles the same way; a count outside 1 to 1000 is refused by the test.
        If IsNumeric(txtCycles.Text) Then OwnerTest.Cycles = CInt(txtCycles.Text)
        txtCycles.Text = CStr(OwnerTest.Cycles)
    End Sub

    Private Sub txtFieldAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldAngle.Leave
        ' The angle is stored even when the warning below is shown; the message does not undo the
        ' entry.
        If IsNumeric(txtFieldAngle.Text) Then OwnerTest.FieldAngle = CSng(txtFieldAngle.Text)
        txtFieldAngle.Text = CStr(OwnerTest.FieldAngle)
        If QPSSplit Is Nothing Then
            If txtFieldAngle.Text <> "" Then
                ' Warns only when QPSSplit is Nothing, precon option 1 is selected and the angle
                ' is non-zero.
                If (cmbPreconOption.SelectedIndex = 1) And (Math.Abs(CDbl(txtFieldAngle.Text)) > 0) Then
                    gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle to Number other than 0", MsgBoxStyle.SystemModal, "STTRAM")
                End If
            End If
        End If
    End Sub

    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        If IsNumeric(txtFrom.Text) Then OwnerTest.SweepFrom = CSng(txtFrom.Text)
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub

    Private Sub txtStaticField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStaticField.Leave
        If IsNumeric(txtStaticField.Text) Then OwnerTest.StaticField = CSng(txtStaticField.Text)
        txtStaticField.Text = CStr(OwnerTest.StaticField)
        If QPSSplit Is Nothing Then
            If txtStaticField.Text <> "" Then
                ' Same rule as the angle box, but for precon option 0 and the static field value.
                If (cmbPreconOption.SelectedIndex = 0) And (Math.Abs(CDbl(txtStaticField.Text)) > 0) Then
                    gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Static Field to Number other than 0", MsgBoxStyle.SystemModal, "STTRAM")
                End If
            End If
        End If
    End Sub

    Private Sub txtV_mtj_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVBias.Leave
        ' Parsed as a Single through the nullable helper, then redisplayed from the test so the
        ' box matches the stored value.
        AssignNullable(txtVBias.Text, OwnerTest.VBias, GetType(Single))
        txtVBias.Text = DisplayNullable(OwnerTest.VBias)
    End Sub

    'update the vbias text in the GUI
    Private Sub CheckBias()
        ' The previous validation mode is saved and restored, so quieting it here does not change
        ' how later entries are checked.
        Dim prevstate As ValidateOptions = gValidateOption
        gValidateOption = ValidateOptions.eQuiet
        ' Assigning VBias to itself runs its setter again under the current bias mode while
        ' validation messages are quiet.
        OwnerTest.VBias = OwnerTest.VBias
        txtVBias.Text = CStr(OwnerTest.VBias)
        gValidateOption = CType(prevstate, ValidateOptions)
    End Sub

    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        If IsNumeric(txtInc.Text) Then OwnerTest.SweepInc = CSng(txtInc.Text)
        txtInc.Text = CStr(OwnerTest.SweepInc)
        ' Self-assignments rerun the SweepFrom and SweepTo setters with the new increment, and
        ' both boxes are refreshed from the results.
        OwnerTest.SweepFrom = OwnerTest.SweepFrom
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
        OwnerTest.SweepTo = OwnerTest.SweepTo
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub

    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        If IsNumeric(txtTo.Text) Then OwnerTest.SweepTo = CSng(txtTo.Text)
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub

    Private Sub cmbPreconOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPreconOption.SelectedIndexChanged
        OwnerTest.PreconFieldOption = CType(cmbPreconOption.SelectedIndex, clsRVHScan.FieldOpt)
        ' Only the box that matches the chosen option stays enabled: stat enables the static field
        ' and angle enables the field angle.
        txtStaticField.Enabled = OwnerTest.PreconFieldOption = clsRVHScan.FieldOpt.stat
        txtFieldAngle.Enabled = OwnerTest.PreconFieldOption = clsRVHScan.FieldOpt.angle

        If QPSSplit Is Nothing Then
            ' Both boxes must hold text before CDbl is called, and only one warning is shown
            ' because the first one exits.
            If (txtStaticField.Text <> "") And (txtFieldAngle.Text <> "") Then
                If (cmbPreconOption.SelectedIndex = 0) And (Math.Abs(CDbl(txtStaticField.Text)) > 0) Then
                    gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Static Field to Number other than 0", MsgBoxStyle.SystemModal, "STTRAM")
                    Exit Sub
                End If
                If (cmbPreconOption.SelectedIndex = 1) And (Math.Abs(CDbl(txtFieldAngle.Text)) > 0) Then
                    gUserMSGBox("QPSSplitter was Not Detected, Cannot Set Field Angle to Number other than 0", MsgBoxStyle.SystemModal, "STTRAM")
                End If
            End If
        End If
    End Sub

    Private Sub pnlParameters_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlParameters.MouseDown
        Try
            ' Only a right click with Ctrl held opens the file dialog, so ordinary clicks on the
            ' panel do nothing.
            If e.Button = Windows.Forms.MouseButtons.Right And My.Computer.Keyboard.CtrlKeyDown Then
                Dim fbrowse As New OpenFileDialog
                Dim filter As String = "Transfer Curve File  (*.csv)|*.csv|All Files (*.*)|*.*"
                fbrowse.Filter = filter
                fbrowse.ShowReadOnly = False
                fbrowse.ShowDialog()
                Dim fname As String
                ' Cancelling the dialog leaves FileName empty, which ends the handler without
                ' running the custom test.
                If Len(fbrowse.FileName) = 0 Then Exit Sub
                fname = fbrowse.FileName
                OwnerTest.RunTestCustom(fname)
            End If
        Catch ex As Exception
            ExceptionHandler("mnuFileOpen_Click", ex, ERRModID)
        End Try
    End Sub

    Private Sub txtFieldDiscrete_Leave(sender As Object, e As EventArgs) Handles txtFieldDiscrete.Leave
        ' The list text is stored as typed, with no parsing or check in this handler.
        OwnerTest.FieldSweepList = txtFieldDiscrete.Text
    End Sub

    Private Sub txtPulseDiscrete_Leave(sender As Object, e As EventArgs) Handles txtPulseDiscrete.Leave
        OwnerTest.PulseSweepList = txtPulseDiscrete.Text
    End Sub

    Private Sub txtFieldOnTime_Leave(sender As Object, e As EventArgs) Handles txtFieldOnTime.Leave
        ' Unlike the earlier Leave handlers, a valid entry is stored without rewriting the box,
        ' and only invalid text is replaced by the stored value.
        If IsNumeric(txtFieldOnTime.Text) Then
            OwnerTest.FieldOnTime = CSng(txtFieldOnTime.Text)
        Else
            txtFieldOnTime.Text = CStr(OwnerTest.FieldOnTime)
        End If
    End Sub

    Private Sub txtPulseWidth_Leave(sender As Object, e As EventArgs) Handles txtPulseWidth.Leave
        If IsNumeric(txtPulseWidth.Text) Then
            OwnerTest.PulseWidth = CSng(txtPulseWidth.Text)
        Else
            txtPulseWidth.Text = CStr(OwnerTest.PulseWidth)
        End If
    End Sub

    Private Sub chkResetField_CheckedChanged(sender As Object, e As EventArgs) Handles chkResetField.CheckedChanged
        OwnerTest.ResetEachField = chkResetField.Checked
    End Sub

    Private Sub chkResetPulse_CheckedChanged(sender As Object, e As EventArgs) Handles chkResetPulse.CheckedChanged
        OwnerTest.ResetEachPulse = chkResetPulse.Checked
    End Sub

    Private Sub txtResetField_Leave(sender As Object, e As EventArgs) Handles txtResetField.Leave
        If IsNumeric(txtResetField.Text) Then
            OwnerTest.ResetField = CSng(txtResetField.Text)
        Else
            txtResetField.Text = CStr(OwnerTest.ResetField)
        End If
    End Sub

    Private Sub txtResetPulse_Leave(sender As Object, e As EventArgs) Handles txtResetPulse.Leave
        If IsNumeric(txtResetPulse.Text) Then
            OwnerTest.ResetPulseAmp = CSng(txtResetPulse.Text)
        Else
            txtResetPulse.Text = CStr(OwnerTest.ResetPulseAmp)
        End If
    End Sub

    Private Sub txtResetFieldTimeOn_Leave(sender As Object, e As EventArgs) Handles txtResetFieldTimeOn.Leave
        If IsNumeric(txtResetFieldTimeOn.Text) Then
            OwnerTest.ResetFieldTimeOn = CSng(txtResetFieldTimeOn.Text)
        Else
            txtResetFieldTimeOn.Text = CStr(OwnerTest.ResetFieldTimeOn)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so text that is not yet numeric, such as an empty box, is reverted
    ''' at once to the stored width; that rewrite fires this handler again, and it stops because the
    ''' restored text is numeric.
    ''' </summary>
    Private Sub txtResetPulseWidth_TextChanged(sender As Object, e As EventArgs) Handles txtResetPulseWidth.TextChanged
        If IsNumeric(txtResetPulseWidth.Text) Then
            OwnerTest.ResetPulseWidth = CSng(txtResetPulseWidth.Text)
        Else
            txtResetPulseWidth.Text = CStr(OwnerTest.ResetPulseWidth)
        End If
    End Sub

    Private Sub chkFieldOffDuringRead_CheckedChanged(sender As Object, e As EventArgs) Handles chkFieldOffDuringRead.CheckedChanged
        ' Checkbox changes are applied immediately, with no read-back.
        OwnerTest.FieldOffDuringRead = chkFieldOffDuringRead.Checked
    End Sub

    Private Sub txtMagnetCoolDownTime_Leave(sender As Object, e As EventArgs) Handles txtMagnetCoolDownTime.Leave
        ' Same pattern as the other reset fields: numeric text is stored, anything else is
        ' replaced by the stored cool-down time.
        If IsNumeric(txtMagnetCoolDownTime.Text) Then
            OwnerTest.MagnetCoolDownTime = CSng(txtMagnetCoolDownTime.Text)
        Else
            txtMagnetCoolDownTime.Text = CStr(OwnerTest.MagnetCoolDownTime)
        End If
    End Sub
End Class
