' HostRun's window: the tester's hardware options with their Diagnostics and User menu (and the
' physical act a calibration asks for: "Cell in socket", the simulated tester's LoadConnected), beside
' them the tests (with their icons) and the peripherals the add-ins registered. Opening a test shows
' the form registered for it (the host creates it and calls RunTimeInit with the test) in a window
' with Run; opening a peripheral calls the method it registered and shows the parameters it made
' current.

Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' One row per hardware option; each row's Tag holds its clsHardwareOption, which NewButton and
    ''' StatusOf read back. Multi-select is off because both buttons act only on SelectedItems(0).
    ''' </summary>
    Private ReadOnly lstOptions As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    ''' <summary>
    ''' Each row's Tag holds either a TestShell or a RegisteredPeripheral, and OpenSelected chooses
    ''' what to open by that type.
    ''' </summary>
    Private ReadOnly lstTests As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .HeaderStyle = ColumnHeaderStyle.None}
    ''' <summary>
    ''' FillTests rebuilds this list together with the rows, so an item's ImageIndex is the position
    ''' its icon was added at.
    ''' </summary>
    Private ReadOnly icons As New ImageList With {.ImageSize = New Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}

    Public Sub New()
        Text = "HostRun - Quasi97 stand-in"
        Size = New Size(900, 480)
        For Each c In {"Function", "ProgID", "Channels", "Address", "Status"}
            lstOptions.Columns.Add(c, If(c = "ProgID", 170, 75))
        Next
        For Each o In Qst.HOptionManager.Options
            ' The Status column is worked out once, here, and is not refreshed afterwards.
            lstOptions.Items.Add(New ListViewItem({o.FunctionName, o.ProgID, o.Channels, o.Address, StatusOf(o)}) With {.Tag = o})
        Next
        ' Selecting the first option lets Diagnostics and User menu work before the user clicks a
        ' row.
        If lstOptions.Items.Count > 0 Then lstOptions.Items(0).Selected = True

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        buttons.Controls.Add(NewButton("Diagnostics", Sub(h) h.ShowDiagnostics()))
        buttons.Controls.Add(NewButton("User menu", Sub(h) h.ShowUserMenu()))
        Dim chkCell As New CheckBox With {.Name = "chkCellInSocket", .Text = "Cell in socket", .AutoSize = True, .Checked = Qst.Tester.LoadConnected}
        ' The box starts from the tester's current LoadConnected, and each tick or untick writes
        ' straight back to it.
        AddHandler chkCell.CheckedChanged, Sub() Qst.Tester.LoadConnected = chkCell.Checked
        buttons.Controls.Add(chkCell)
        Dim grpOptions As New GroupBox With {.Text = "Hardware options", .Dock = DockStyle.Fill}
        grpOptions.Controls.Add(lstOptions)
        ' Docking is laid out from the last-added control first, so the button bar claims the
        ' bottom strip and the list fills what is left; the same order lets grpOptions fill beside
        ' grpTests.
        grpOptions.Controls.Add(buttons)

        lstTests.Columns.Add("Name", 300)
        lstTests.SmallImageList = icons
        FillTests()
        Dim btnOpen As New Button With {.Text = "Open", .Dock = DockStyle.Bottom}
        AddHandler btnOpen.Click, Sub() OpenSelected()
        AddHandler lstTests.ItemActivate, Sub() OpenSelected()
        Dim grpTests As New GroupBox With {.Text = "Tests and peripherals", .Dock = DockStyle.Right, .Width = 330}
        grpTests.Controls.Add(lstTests)
        grpTests.Controls.Add(btnOpen)
        Controls.Add(grpOptions)
        Controls.Add(grpTests)
    End Sub

    ''' <summary>Every test object with the icon registered for its TestID, then the peripherals.</summary>
    Private Sub FillTests()
        lstTests.Items.Clear()
        ' The images are cleared along with the rows so that icon indices restart at 0.
        icons.Images.Clear()
        For Each t In Qst.QuasiParameters.Tests
            Dim item As New ListViewItem(t.TestID & "." & t.UserName) With {.Tag = t}
            Dim ic As Icon = Qst.QuasiParameters.IconOfTest(t.TestID)
            If ic IsNot Nothing Then
                icons.Images.Add(ic)
                ' Points at the image just added. A test with no icon keeps ImageIndex -1 and
                ' shows no image.
                item.ImageIndex = icons.Images.Count - 1
            End If
            lstTests.Items.Add(item)
        Next
        For Each p In Qst.QuasiParameters.Peripherals
            lstTests.Items.Add(New ListViewItem(p.Name) With {.Tag = p})
        Next
    End Sub

    Private Sub OpenSelected()
        If lstTests.SelectedItems.Count = 0 Then Exit Sub
        Try
            Dim tag As Object = lstTests.SelectedItems(0).Tag
            ' Any tag that is not a TestShell is cast as a peripheral; if that cast fails, the
            ' Catch below shows the message.
            If TypeOf tag Is Quasi97.TestShell Then
                ShowTestWindow(CType(tag, Quasi97.TestShell))
            Else
                ' The peripheral's method makes its parameters current; the host shows them.
                Qst.QuasiParameters.ShowPeripheral(CType(tag, Quasi97.RegisteredPeripheral).Name)
                ' Finds the test object that is the same instance as CurTestParameters after the
                ' peripheral's method ran; if there is none, no window opens.
                Dim cur = Qst.QuasiParameters.Tests.FirstOrDefault(Function(s) s.TestPtr Is Qst.CurTestParameters)
                If cur IsNot Nothing Then ShowTestWindow(cur)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Open")
        End Try
    End Sub

    ''' <summary>A window with the test's registered form; Run runs the test once as the host does.</summary>
    Private Sub ShowTestWindow(ByVal shell As Quasi97.TestShell)
        Dim existing As Control = Nothing
        ' Keeps one window per test: if the host already holds a control under this Key, its form
        ' is brought forward instead of creating a second one.
        If Qst.QuasiParameters.TestControls.TryGetValue(shell.Key, existing) Then
            existing.FindForm().Activate()
            Exit Sub
        End If
        Dim ctl As Control = Qst.QuasiParameters.CreateTestForm(shell)
        ctl.Dock = DockStyle.Fill
        ' The content area is at least 700×400, plus room for the border and the button bar; e.g.
        ' a 500×300 control gives a 720×480 window.
        Dim win As New Form With {.Text = shell.TestID & "." & shell.UserName, .Size = New Size(Math.Max(ctl.Width, 700) + 20, Math.Max(ctl.Height, 400) + 80)}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        Dim test = TryCast(shell.TestPtr, Quasi97.clsQSTTestNET)
        ' Parameter sets get no Run or Clear buttons.
        If Not TypeOf test Is Quasi97.clsParameterSet Then
            Dim btnRun As New Button With {.Text = "Run", .AutoSize = True}
            AddHandler btnRun.Click, Sub()
                                         ' Clears the abort flag before every run.
                                         Qst.QuasiParameters.AbortTest = False
                                         Quasi97.TestShell.RunTestNET(test)
                                     End Sub
            Dim btnClear As New Button With {.Text = "Clear results", .AutoSize = True}
            AddHandler btnClear.Click, Sub() test.ClearResults(True)
            bar.Controls.Add(btnRun)
            bar.Controls.Add(btnClear)
        End If
        win.Controls.Add(ctl)
        ' The control is added before the bar so that the Top bar docks first and the control
        ' fills the rest.
        win.Controls.Add(bar)
        ' The host makes the test current and calls the form's Activate when its window comes forward.
        AddHandler win.Activated, Sub()
                                      ' Runs each time this window comes forward, so
                                      ' CurTestParameters follows whichever test window is active.
                                      Qst.CurTestParameters = test
                                      Dim act As MethodInvoker = Nothing
                                      ' Only these two form types get their Activate called; for
                                      ' any other control, act stays Nothing.
                                      If TypeOf ctl Is Quasi97.ucGenericTestForm Then act = CType(ctl, Quasi97.ucGenericTestForm).Activate
                                      If TypeOf ctl Is Quasi97.ucGenericNoGraph Then act = CType(ctl, Quasi97.ucGenericNoGraph).Activate
                                      If act IsNot Nothing Then act.Invoke()
                                  End Sub
        ' Owned by the main form, so it stays above it and closes with it.
        win.Show(Me)
    End Sub

    ''' <summary>
    ''' Shared by Diagnostics and User menu; show receives the handle of the selected option.
    ''' </summary>
    Private Function NewButton(ByVal caption As String, ByVal show As Action(Of Object)) As Button
        Dim b As New Button With {.Text = caption, .AutoSize = True}
        AddHandler b.Click, Sub()
                                If lstOptions.SelectedItems.Count = 0 Then Exit Sub
                                Dim h As Object = CType(lstOptions.SelectedItems(0).Tag, Quasi97.clsHardwareOption).GetHandle
                                Try
                                    ' An option with no handle (listed as "not created") makes the
                                    ' click do nothing.
                                    If h IsNot Nothing Then show(h)
                                Catch ex As Exception
                                    MessageBox.Show(Me, ex.Message, caption)
                                End Try
                            End Sub
        Return b
    End Function

    Private Shared Function StatusOf(ByVal o As Quasi97.clsHardwareOption) As String
        If o.GetHandle Is Nothing Then Return "not created"
        Try
            ' Only bit 0 of Status counts: e.g. 3 gives "missing" and 2 gives "present". If Status
            ' throws, its message becomes the column text.
            Return If((CInt(o.GetHandle.Status()) And 1) <> 0, "missing", "present")
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
