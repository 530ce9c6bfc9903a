' A dialog that switches manual min/max scaling on or off for the X and Y axes of the chart held
' by a ChartOptions object, and edits those limits. Load groups the numbered designer controls
' into arrays and fills them from TargetObject, so TargetObject must be set before the form is
' shown. Checkbox changes set the grid's scale mode and enable the matching limit boxes and step
' buttons. The plus and minus buttons rewrite box text, which raises TextChanged and writes the
' number to both TargetObject and the chart grid. Closing the form calls StoreParameters.
Option Strict Off
Option Explicit On

Friend Class frmChartControl
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be assigned before Load, because every handler dereferences it.
    ''' </summary>
    Public TargetObject As ChartOptions
    ''' <summary>
    ''' Module prefix passed to modMain.ExceptionHandler, so logged errors name this form.
    ''' </summary>
    Const ERRModID As String = "frmChartControl:"

    ''' <summary>
    ''' These arrays stay Nothing until Load fills them, and the handlers find a control's slot with
    ''' Array.IndexOf on them.
    ''' </summary>
    Public chkManualMinMax() As CheckBox
    Public cmdMinus() As Button
    Public cmdPlus() As Button
    Public txtManualMinMax() As TextBox

    ''' <summary>
    ''' Checkbox 0 controls X and checkbox 1 controls Y. Their limit boxes and buttons sit at slots
    ''' 2*Index and 2*Index+1, so the Y checkbox (Index 1) drives slots 2 and 3.
    ''' </summary>
    Private Sub chkManualMinMax_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkManualMinMax_2.CheckedChanged, _chkManualMinMax_0.CheckedChanged
        Dim Index As Integer
        Dim chkon As Boolean
        Index = Array.IndexOf(chkManualMinMax, eventSender)
        chkon = chkManualMinMax(Index).Checked

        Select Case Index
            Case 0
                TargetObject.xon = chkManualMinMax(Index).Checked
                If TargetObject.xon = True Then
                    TargetObject.grfdata.PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.MinMax
                Else
                    TargetObject.grfdata.PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
                End If
            Case 1
                TargetObject.yon = chkManualMinMax(Index).Checked
                If TargetObject.yon = True Then
                    TargetObject.grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.MinMax
                Else
                    TargetObject.grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
                End If
        End Select

        ' Runs for both axes after the Select, so the controls always match the check state.
        txtManualMinMax(2 * Index).Enabled = chkon
        txtManualMinMax(2 * Index + 1).Enabled = chkon
        cmdMinus(2 * Index).Enabled = chkon
        cmdPlus(2 * Index).Enabled = chkon

        cmdMinus(2 * Index + 1).Enabled = chkon
        cmdPlus(2 * Index + 1).Enabled = chkon

    End Sub

    ''' <summary>
    ''' Slots 0 and 1 are X min and max, and slots 2 and 3 are Y. For example, with box 0 holding
    ''' "10" and GoodXIncrement 5, the box becomes "5". Val reads non-numeric text as 0.
    ''' </summary>
    Private Sub cmdMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdMinus_3.Click, _cmdMinus_0.Click, _cmdMinus_2.Click, _cmdMinus_1.Click
        Dim Index As Integer
        Index = Array.IndexOf(CmdMinus, eventSender)
        If Index < 2 Then
            ' Assigning the Double to Text depends on Option Strict Off for the implicit
            ' conversion, and it raises TextChanged, which pushes the new limit to the chart.
            txtManualMinMax(Index).Text = Val(txtManualMinMax(Index).Text) - TargetObject.GoodXIncrement
        Else
            txtManualMinMax(Index).Text = Val(txtManualMinMax(Index).Text) - TargetObject.GoodYIncrement
        End If
    End Sub

    Private Sub cmdPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdPlus_0.Click, _cmdPlus_1.Click, _cmdPlus_2.Click, _cmdPlus_3.Click
        Dim Index As Integer
        Index = Array.IndexOf(CmdPlus, eventSender)
        If Index < 2 Then
            txtManualMinMax(Index).Text = Val(txtManualMinMax(Index).Text) + TargetObject.GoodXIncrement
        Else
            txtManualMinMax(Index).Text = Val(txtManualMinMax(Index).Text) + TargetObject.GoodYIncrement
        End If
    End Sub

    Private Sub frmChartControl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Setting Checked and Text below raises the change handlers, so these arrays must exist
        ' first.
        chkManualMinMax = New CheckBox() {_chkManualMinMax_0, _chkManualMinMax_2}
        cmdMinus = New Button() {_cmdMinus_0, _cmdMinus_1, _cmdMinus_2, _cmdMinus_3}
        cmdPlus = New Button() {_cmdPlus_0, _cmdPlus_1, _cmdPlus_2, _cmdPlus_3}
        txtManualMinMax = New TextBox() {_txtManualMinMax_0, _txtManualMinMax_1, _txtManualMinMax_2, _txtManualMinMax_3}

        If Not TargetObject Is Nothing Then
            With TargetObject
                chkManualMinMax(0).Checked = .xon
                chkManualMinMax(1).Checked = .yon
                ' When manual scaling is off, the stored limits are refreshed from the grid so the
                ' boxes show its current values. When it is on, the stored values are kept.
                If .xon = False Then
                    .xmin = .grfdata.PeGrid.Configure.ManualMinX
                    .xmax = .grfdata.PeGrid.Configure.ManualMaxX
                End If
                If .yon = False Then
                    .ymin = .grfdata.PeGrid.Configure.ManualMinY
                    .ymax = .grfdata.PeGrid.Configure.ManualMaxY
                End If
                txtManualMinMax(0).Text = CStr(.xmin)
                txtManualMinMax(1).Text = CStr(.xmax)

                txtManualMinMax(2).Text = CStr(.ymin)
                txtManualMinMax(3).Text = CStr(.ymax)
            End With
        End If

    End Sub


    Private Sub frmChartControl_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        TargetObject.StoreParameters("", 0)
    End Sub

    Private Sub txtManualMinMax_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtManualMinMax_1.TextChanged, _txtManualMinMax_2.TextChanged, _txtManualMinMax_3.TextChanged, _txtManualMinMax_0.TextChanged
        ' TextChanged can fire during designer initialisation, before Load builds the array.
        If txtManualMinMax Is Nothing Then Exit Sub
        Dim val As Double
        Dim index As Integer
        Index = Array.IndexOf(txtManualMinMax, eventSender)
        Try
            If IsNumeric(txtManualMinMax(Index).Text) Then
                val = CDbl(txtManualMinMax(Index).Text)
            Else
                ' Returning leaves the previous limit in both TargetObject and the grid, for
                ' example while a lone "-" is typed.
                Exit Sub ' non numeric reads zero! be careful
            End If


            ' Each box sets the stored value first and then copies it to the grid, so both stay in
            ' step.
            Select Case Index
                Case 0
                    TargetObject.xmin = val
                    TargetObject.grfdata.PeGrid.Configure.ManualMinX = TargetObject.xmin
                Case 1
                    TargetObject.xmax = val
                    TargetObject.grfdata.PeGrid.Configure.ManualMaxX = TargetObject.xmax
                Case 2
                    TargetObject.ymin = val
                    TargetObject.grfdata.PeGrid.Configure.ManualMinY = TargetObject.ymin
                Case 3
                    TargetObject.ymax = val
                    TargetObject.grfdata.PeGrid.Configure.ManualMaxY = TargetObject.ymax
            End Select

        Catch ex As Exception
            modMain.ExceptionHandler("txtManualMinMax_Change", ex, ERRModID)
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
End Class
