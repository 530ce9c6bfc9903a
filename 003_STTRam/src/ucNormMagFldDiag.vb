''' <summary>
''' A user control that shows and drives a clsNormMagCtrl. The user picks a calibration file, the
''' controller opens and fits it, and the control shows the forward and backward fit equations,
''' their R² values and the linear X range. The controller must be assigned through NormMagCtrl
''' before the control loads; otherwise the action buttons and the checkbox are disabled. The
''' checkbox writes straight into the controller's ApplyNormalization flag. The calculate button
''' asks the controller to adjust a typed X value in the chosen direction.
''' </summary>
Public Class ucNormMagFldDiag
    Private _NormMagCtrl As clsNormMagCtrl

    Public Property NormMagCtrl() As clsNormMagCtrl
        Get
            Return _NormMagCtrl
        End Get
        Set(ByVal value As clsNormMagCtrl)
            _NormMagCtrl = value
        End Set
    End Property

    ''' <summary>
    ''' Formats a fit as "Y = A * term ± |B|" with two decimals, picking the sign from B so that a
    ''' negative intercept reads as a subtraction. For example, A=1.5, B=-0.25 and term "X" give "Y
    ''' = 1.50 * X - 0.25". R² is shown with six decimals.
    ''' </summary>
    Private Sub DispEq(ByRef txtEq As TextBox, ByRef txtR2 As TextBox, ByVal XTerm As String, _
                       ByVal A As Double, ByVal B As Double, ByVal R2 As Double)
        txtEq.Text = "Y = " & A.ToString("F2") & " * " & XTerm & IIf(B >= 0, " + ", " - ") & Math.Abs(B).ToString("F2")
        txtR2.Text = R2.ToString("F6")
    End Sub

    Private Sub DispInfo()
        With NormMagCtrl
            txtCalibFile.Text = .CalibFilename
            ttpObj.SetToolTip(txtCalibFile, txtCalibFile.Text)
            chkAppNorm.Checked = .ApplyNormalization
            ' Each direction is filled in only when its fit exists, so the boxes of a missing fit
            ' keep whatever text they held before.
            If (.FwdNormMagFld IsNot Nothing) Then
                With .FwdNormMagFld
                    DispEq(txtFwdRight, txtFwdRightR2, "Log(X)", .RightLogA, .RightLogB, .RightLogR2)
                    DispEq(txtFwdLinear, txtFwdLinearR2, "X", .LinearA, .LinearB, .LinearR2)
                    DispEq(txtFwdLeft, txtFwdLeftR2, "Log(X)", .LeftLogA, .LeftLogB, .LeftLogR2)
                    txtFwdFrom.Text = .LinearLeftX.ToString
                    txtFwdTo.Text = .LinearRightX.ToString
                End With
            End If
            If (.BwdNormMagFld IsNot Nothing) Then
                With .BwdNormMagFld
                    DispEq(txtBwdRight, txtBwdRightR2, "Log(X)", .RightLogA, .RightLogB, .RightLogR2)
                    DispEq(txtBwdLinear, txtBwdLinearR2, "X", .LinearA, .LinearB, .LinearR2)
                    DispEq(txtBwdLeft, txtBwdLeftR2, "Log(X)", .LeftLogA, .LeftLogB, .LeftLogR2)
                    txtBwdFrom.Text = .LinearLeftX.ToString
                    txtBwdTo.Text = .LinearRightX.ToString
                End With
            End If

        End With

    End Sub

    Private Sub btnOpenCalibFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenCalibFile.Click
        ofdObj.FileName = txtCalibFile.Text
        If (ofdObj.ShowDialog(Me) = DialogResult.OK) Then
            txtCalibFile.Text = ofdObj.FileName
            ttpObj.SetToolTip(txtCalibFile, txtCalibFile.Text)
        End If
    End Sub

    Private Sub txtCalibFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCalibFile.TextChanged
        ttpObj.SetToolTip(txtCalibFile, txtCalibFile.Text)
    End Sub

    Private Sub btnOpenAndCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenAndCalc.Click
        ' The display is refreshed only when OpenAndCalc returns True; otherwise the earlier
        ' results stay on screen.
        If (NormMagCtrl.OpenAndCalc(txtCalibFile.Text)) Then
            DispInfo()
        End If
    End Sub

    Private Sub ucNormMagFldDiag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If (NormMagCtrl IsNot Nothing) Then
            DispInfo()
        Else
            ' With no controller assigned, these controls are disabled so the user cannot reach
            ' the handlers that call NormMagCtrl directly.
            btnOpenAndCalc.Enabled = False
            btnCalc.Enabled = False
            chkAppNorm.Enabled = False
        End If

    End Sub

    Private Sub chkAppNorm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppNorm.CheckedChanged
        NormMagCtrl.ApplyNormalization = chkAppNorm.Checked
    End Sub

    Private Sub btnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalc.Click
        Dim dTemp As Double?
        Dim AdjX As Double

        ' dTemp starts as NaN so it already holds a value before it is passed to FwdAdjX or
        ' BwdAdjX together with the raw, unparsed text.
        dTemp = Double.NaN
        If (chkFwdCalc.Checked) Then
            AdjX = NormMagCtrl.FwdAdjX(txtXValue.Text, dTemp)
        Else
            AdjX = NormMagCtrl.BwdAdjX(txtXValue.Text, dTemp)
        End If

        txtAdjX.Text = AdjX.ToString("F2")
        ' The Y value is shown only while normalization is checked; otherwise the box is cleared.
        If (chkAppNorm.Checked) Then
            txtYValue.Text = dTemp.Value.ToString("F2")
        Else
            txtYValue.Text = ""
        End If

    End Sub
End Class
