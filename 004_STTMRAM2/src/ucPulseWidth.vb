''' <summary>
''' A settings panel for a pulse-width test object. It shows the owner test's sweep range, discrete
''' values, test-at value, curve-fit choice and linked sub-test in its controls, writes each edit
''' back to the owner, and redisplays what the owner kept. RunTimeInit must run before Load, because
''' it binds OwnerTest and sets up the graph and the stats grid. Load then fills the combos,
''' restores stored parameters and hooks myActivate. ComboMirror is shared by RefreshTestsCMB and
''' the cmbTest handler to turn a combo row into a setup number.
''' </summary>
Public Class ucPulseWidth
    Inherits Quasi97.ucGenericTestForm

    ''' <summary>
    ''' WithEvents lets this form handle the InitTestForms and RefreshTestsCMB events raised by the
    ''' owner test.
    ''' </summary>
    Public WithEvents OwnerTest As clsPulseWidth
    ''' <summary>
    ''' Element i holds the Setup number of the test in cmbTest row i. Row 0 is "no test" and is
    ''' never assigned, so it keeps the default 0.
    ''' </summary>
    Private ComboMirror() As Short
    Private Const ERRModID As String = "frmSwitchWidth: "
    '
    Private Sub lOwnerTest_InitTestForms() Handles OwnerTest.InitTestForms
        ' Invoke runs OpenTestMenus on the thread that owns this control, whatever thread raised
        ' the event.
        Me.Invoke(ptrInitSubTests)
    End Sub
    Private ptrInitSubTests As System.Windows.Forms.MethodInvoker = AddressOf OpenTestMenus

    Private Sub chkDiscrete_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDiscrete.CheckedChanged
        OwnerTest.DiscreteSw = chkDiscrete.Checked
    End Sub

    Private Sub cmbTest_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTest.SelectedIndexChanged
        If cmbTest.SelectedIndex < 0 Then Exit Sub
        ' Maps the visible row to a setup number through ComboMirror, so picking "no test" stores
        ' 0.
        OwnerTest.TestSetupNum = ComboMirror(cmbTest.SelectedIndex)
    End Sub

    Private Sub cmbTrendLineType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTrendLineType.SelectedIndexChanged
        ' The row index is cast straight to EFitSelection, so the row order set in Load must match
        ' the enum values.
        OwnerTest.CurveFitSelection = CType(cmbTrendLineType.SelectedIndex, clsPulseWidth.EFitSelection)
    End Sub

    Public Sub myActivate()
        If OwnerTest Is Nothing Then
            Exit Sub
        End If

        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
        RefreshTestsCMB()
    End Sub

    Private Sub ucPulseWidth_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If OwnerTest IsNot Nothing Then
            ' Saves the owner's parameters before the reference is dropped, so edits made in this
            ' panel persist after it closes.
            OwnerTest.StoreParameters()
        End If
        OwnerTest = Nothing
    End Sub

    Private Sub frmSwitchWidth_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If OwnerTest Is Nothing Then Exit Sub

        Try
            cmbTrendLineType.Items.Clear()
            cmbTrendLineType.Items.Add(OwnerTest.CurveFitSelectionStr(0))
            cmbTrendLineType.Items.Add(OwnerTest.CurveFitSelectionStr(clsPulseWidth.EFitSelection.Linear))

            RefreshTestsCMB()

            ' Stored parameters are restored before the controls are filled. Setting SelectedIndex
            ' and Checked below fires their handlers, which write the same values back to the
            ' owner.
            OwnerTest.RestoreParameters()
            txtTo.Text = CStr(OwnerTest.SweepTo)
            txtInc.Text = CStr(OwnerTest.SweepInc)
            txtFrom.Text = CStr(OwnerTest.SweepFrom)
            cmbTrendLineType.SelectedIndex = OwnerTest.CurveFitSelection
            txtTestAt.Text = CStr(OwnerTest.TestAt)
            txtDiscrete.Text = OwnerTest.DiscreteVals
            chkDiscrete.Checked = OwnerTest.DiscreteSw

            ' Lets the base form call myActivate, which refreshes the caption and the sub-test
            ' list.
            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
        Catch ex As Exception
            ExceptionHandler("Load", ex, ERRModID)
        End Try
    End Sub

    Public Overloads Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key
        OwnerTest = CType(OwnerTestptr, clsPulseWidth)

        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

        InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)

        ' specific to this test
        With grfdata
            .PeString.YAxisLabel = "Pulse Amp (mV)"
            .PeString.XAxisLabel = "Pulse Width (us)"
            .PePlot.Method = CType(8, Gigasoft.ProEssentials.Enums.SGraphPlottingMethod)
            .PePlot.MethodII = CType(6, Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII)
            .PeGrid.Configure.ManualScaleControlX = CType(1, Gigasoft.ProEssentials.Enums.ManualScaleControl)
            .PeGrid.Configure.ManualScaleControlY = CType(0, Gigasoft.ProEssentials.Enums.ManualScaleControl)
            .PeGrid.Configure.XAxisScaleControl = CType(2, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeGrid.Configure.YAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeUserInterface.Allow.Zooming = CType(3, Gigasoft.ProEssentials.Enums.AllowZooming)
            .PeGrid.Configure.AutoMinMaxPadding = 25
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = CType(3, Gigasoft.ProEssentials.Enums.CursorPromptStyle)
            .PeConfigure.PrepareImages = True
            .PeData.SubsetByPoint = True
            .PeData.NullDataValueX = 1000000
            .PeData.NullDataValue = 0
            .PePlot.Option.NullDataGaps = True

            ' Starts the graph with one subset holding a single point at (0, 0) until real data is
            ' plotted.
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0, -1) = 0.0
            .PeData.Y(0, -1) = 0.0
            .PeData.AutoScaleData = False
            .PePlot.Option.CurveGranularity = CType(1, Gigasoft.ProEssentials.Enums.CurveGranularity)

            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None

            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeString.SubTitle = ""

            .PeLegend.AnnotationText(0) = "RL Fit"
            Dim c As Color
            Dim i As Int32
            ' GetSeriesColor returns its colour through c by reference. Series 1 gives the RL
            ' legend colour and series 2 the RH colour.
            OwnerTest.GetSeriesColor(0, 1, c, i)
            .PeLegend.AnnotationColor(0) = c
            .PeLegend.AnnotationType(0) = 5
            .PeLegend.AnnotationText(1) = "RH Fit"
            OwnerTest.GetSeriesColor(0, 2, c, i)
            .PeLegend.AnnotationColor(1) = c
            .PeLegend.AnnotationType(1) = 5
            .PeAnnotation.Show = True

            .PeLegend.SubsetsToLegend(0) = -1
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With

        Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
    End Sub

    Public Sub RefreshTestsCMB() Handles OwnerTest.RefreshTestsCMB
        Dim i As Short
        Dim nRow As Int32
        Dim RowOfKey As Int32
        Dim PrevKeySaved As Int16
        ' save the currently selected TestSetupkey so we can restore cmbTest to same setting

        PrevKeySaved = OwnerTest.TestSetupNum
        ' Sized ahead of the loop and trimmed by ReDim Preserve once the number of matching tests
        ' is known.
        ReDim ComboMirror(100)

        With cmbTest
            .Items.Clear()
            .Items.Add("no test")
            i = 0
            For Each cTest As Quasi97.TestShell In qst.QuasiParameters.Tests
                ' Lists only tests with a positive setup whose TestID equals MySubTest. Example:
                ' matches with setups 3 and 7 give the rows "no test", A and B, and ComboMirror
                ' {0, 3, 7}. If the previous key was 7, RowOfKey becomes 2.
                If cTest.Setup > 0 And cTest.TestID = clsPulseWidth.MySubTest Then
                    .Items.Add(cTest.TestID & "." & cTest.UserName)
                    i = CType(i + 1S, Short)
                    ComboMirror(i) = cTest.Setup
                    If cTest.Setup = PrevKeySaved Then RowOfKey = .Items.Count - 1
                End If
            Next cTest
        End With
        nRow = RowOfKey
        ReDim Preserve ComboMirror(i)
        ' When the previous key is not found, RowOfKey stays 0 and "no test" is selected. Setting
        ' SelectedIndex fires the cmbTest handler, which writes the matching setup back to the
        ' owner.
        cmbTest.SelectedIndex = nRow
    End Sub

    Private Sub txtDiscrete_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDiscrete.Leave
        ' Reads the value back so the box shows what the owner stored rather than the raw typed
        ' text.
        OwnerTest.DiscreteVals = txtDiscrete.Text
        txtDiscrete.Text = OwnerTest.DiscreteVals
    End Sub
    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        ' CSng parses using the current culture. The value is then redisplayed from the owner, as
        ' with the other sweep fields.
        OwnerTest.SweepFrom = CSng(txtFrom.Text)
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
    End Sub
    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        OwnerTest.SweepInc = CSng(txtInc.Text)
        txtInc.Text = CStr(OwnerTest.SweepInc)
    End Sub
    Private Sub txtTestAt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTestAt.Leave
        ' Uses ToString rather than CStr, but the round trip matches the other fields: write to
        ' the owner, then show what it kept.
        OwnerTest.TestAt = CSng(txtTestAt.Text)
        txtTestAt.Text = OwnerTest.TestAt.ToString
    End Sub

    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        OwnerTest.SweepTo = CSng(txtTo.Text)
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub
End Class
