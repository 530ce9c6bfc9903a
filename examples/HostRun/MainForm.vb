' HostRun's window: the tester's hardware options with their Diagnostics and User menu; the add-ins'
' tests and peripherals get their list beside them.

Public Class MainForm
    Inherits Form

    Private ReadOnly lstOptions As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly lstTests As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        Text = "HostRun - Quasi97 stand-in"
        Size = New Size(720, 420)
        For Each c In {"Function", "ProgID", "Channels", "Address", "Status"}
            lstOptions.Columns.Add(c, If(c = "ProgID", 170, 75))
        Next
        For Each o In Qst.HOptionManager.Options
            lstOptions.Items.Add(New ListViewItem({o.FunctionName, o.ProgID, o.Channels, o.Address, StatusOf(o)}) With {.Tag = o})
        Next
        If lstOptions.Items.Count > 0 Then lstOptions.Items(0).Selected = True

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        buttons.Controls.Add(NewButton("Diagnostics", Sub(h) h.ShowDiagnostics()))
        buttons.Controls.Add(NewButton("User menu", Sub(h) h.ShowUserMenu()))
        Dim grpOptions As New GroupBox With {.Text = "Hardware options", .Dock = DockStyle.Fill}
        grpOptions.Controls.Add(lstOptions)
        grpOptions.Controls.Add(buttons)
        Dim grpTests As New GroupBox With {.Text = "Tests and peripherals", .Dock = DockStyle.Right, .Width = 220}
        grpTests.Controls.Add(lstTests)
        Controls.Add(grpOptions)
        Controls.Add(grpTests)
    End Sub

    Private Function NewButton(ByVal caption As String, ByVal show As Action(Of Object)) As Button
        Dim b As New Button With {.Text = caption, .AutoSize = True}
        AddHandler b.Click, Sub()
                                If lstOptions.SelectedItems.Count = 0 Then Exit Sub
                                Dim h As Object = CType(lstOptions.SelectedItems(0).Tag, Quasi97.clsHardwareOption).GetHandle
                                Try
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
            Return If((CInt(o.GetHandle.Status()) And 1) <> 0, "missing", "present")
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
