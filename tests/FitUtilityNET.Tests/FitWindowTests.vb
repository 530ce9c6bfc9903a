Imports Xunit
Imports FitUtilityNET

' The fit window as a user reaches it: the host stand-in makes FitUtilityNET.clsHOption by ProgID
' (as examples/HostRun does) and the option's User menu opens frmFit. Loading the CSV goes the
' way cmdLoadCSV does after its file dialog.
Public Class FitWindowTests

    <Fact>
    Public Sub UserMenuOpensTheFitWindowAndAddFitFitsTheLoadedCsv()
        Quasi97.Application.Scripted = True
        Dim qst As New Quasi97.Application
        qst.HOptionManager.AddModule("FitUtilityNET.clsHOption", "*", "Fit Utility", "")
        qst.HOptionManager.GetPointerByFunction("Fit Utility").GetHandle.ShowUserMenu()
        Dim frm As frmFit = gFrmFit
        Try
            Assert.True(frm.Visible)
            Dim csv As String = IO.Path.Combine(IO.Path.GetTempPath(), "fitwin_" & Guid.NewGuid().ToString("N") & ".csv")
            IO.File.WriteAllLines(csv, {"Time,Volt"}.Concat(Enumerable.Range(0, 12).Select(Function(i) i & "," & (2.5 * i - 4))))
            Assert.True(LoadRawDataFile(csv))
            GetType(frmFit).GetMethod("PlotData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
            frm.cmdAddFit.Enabled = True

            frm.cmdAddFit.PerformClick() ' model 0, the line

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
End Class
