Imports Xunit
Imports FitUtilityNET

' The fit window as a user reaches it: the host stand-in makes FitUtilityNET.clsHOption by ProgID
' (as examples/HostRun does) and the option's User menu opens frmFit. Loading the CSV goes the
' way cmdLoadCSV does after its file dialog.
Public Class FitWindowTests

    ' Opens the window through the option, loads y = 2.5x - 4 and presses Add Fit with model 0.
    Private Shared Function OpenWindowAndAddFitOfALine() As frmFit
        Quasi97.Application.Scripted = True
        Dim qst As New Quasi97.Application
        qst.HOptionManager.AddModule("FitUtilityNET.clsHOption", "*", "Fit Utility", "")
        qst.HOptionManager.GetPointerByFunction("Fit Utility").GetHandle.ShowUserMenu()
        Dim frm As frmFit = gFrmFit
        Assert.True(frm.Visible)
        Dim csv As String = IO.Path.Combine(IO.Path.GetTempPath(), "fitwin_" & Guid.NewGuid().ToString("N") & ".csv")
        IO.File.WriteAllLines(csv, {"Time,Volt"}.Concat(Enumerable.Range(0, 12).Select(Function(i) i & "," & (2.5 * i - 4))))
        Assert.True(LoadRawDataFile(csv))
        GetType(frmFit).GetMethod("PlotData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
        frm.cmdAddFit.Enabled = True

        frm.cmdAddFit.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub UserMenuOpensTheFitWindowAndAddFitFitsTheLoadedCsv()
        Dim frm As frmFit = OpenWindowAndAddFitOfALine()
        Try
            Dim params As DataTable = frm.grdFitParams.DataSource
            Assert.Equal(2.5, CDbl(params.Rows(0)("Fit")), 4)
            Assert.Equal(-4.0, CDbl(params.Rows(1)("Fit")), 4)
            Assert.Equal(2, frm.grfData.PeData.Subsets)
            For p As Integer = 0 To 11
                Assert.Equal(2.5 * p - 4, frm.grfData.PeData.Y(1, p), 3)
            Next
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RedoFitOfAStoredFitPlotsEachStepIntoItsOwnSubset()
        Dim frm As frmFit = OpenWindowAndAddFitOfALine()
        Try
            Assert.Equal(2, frm.cmbCurrentFit.SelectedIndex) ' the stored fit
            frm.chkStep.Checked = True
            gStepDelaymS = 0
            frm.txtDelaymS.Text = "" ' cleared and left: the delay stays, and the box shows it
            GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.txtDelaymS, {EventArgs.Empty})
            Assert.Equal("0", frm.txtDelaymS.Text)
            frm.lstErrors.Items.Clear()

            frm.cmdRedoFit.PerformClick()

            Assert.Empty(frm.lstErrors.Items)
            Assert.True(frm.cmdRedoFit.Enabled)
            Assert.Equal(2, frm.grfData.PeData.Subsets)
            Assert.Equal(2.5 * 11 - 4, frm.grfData.PeData.Y(1, 11), 3)
        Finally
            frm.chkStep.Checked = False
            frm.Close()
        End Try
    End Sub
End Class
