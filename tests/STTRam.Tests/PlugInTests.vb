Imports Xunit

' The plug-in is loaded as the host loads it (examples/HostRun): the tester's options are made by
' ProgID through the host stand-in (two pulsers on channels 0 and 1 with the board serials of the
' simulated tester, the QPS Splitter), then STTRam.Application gets Initialize2 with the host.
Public Class PlugInTests

    Private Shared ReadOnly TestIDs() As String = {"MTJ Resistance", "H-Transfer", "V-Switch", "Pulse Width", "V-Transfer", "V-Breakdown",
                                                   "Endurance", "Read Disturb", "Write Probability", "Single Pulse", "Field Write Probability", "RVHScan"}
    Private Const Panel As String = "STTRAM Control Panel"

    ''' <summary>
    ''' Makes a fresh scripted host and adds both pulsers and the splitter before Initialize2, so
    ''' the plug-in finds its options already in place. The host comes back through qst because the
    ''' tests need it as well as the add-in.
    ''' </summary>
    Private Shared Function LoadPlugIn(ByRef qst As Quasi97.Application) As STTRam.Application
        Quasi97.Application.Scripted = True
        qst = New Quasi97.Application
        Dim settings = qst.Tester.Settings
        ' The pulsers take channels "0" and "1" with serials read from the tester settings. Pulser
        ' indexes the STTPulser add-ins by position, so ch matches the channel as long as that
        ' list keeps this adding order.
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", settings("Pulser0Serial"))
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "1", "STTPulser", settings("Pulser1Serial"))
        qst.HOptionManager.AddModule("QPSSplitLib.clsHOption", "*", "QPS Splitter", "")
        Dim addIn As New STTRam.Application
        addIn.Initialize2(qst)
        Return addIn
    End Function

    ''' <summary>
    ''' Goes from the add-in through its handle to the pulser's hardware object, where the tests
    ''' read and set the channel state.
    ''' </summary>
    Private Shared Function Pulser(ByVal qst As Quasi97.Application, ByVal ch As Integer) As STTPulserLib.clsPulser
        Return qst.HOptionManager.GetAddInsbyFunction("STTPulser")(ch).GetHandle.Hardware
    End Function

    ''' <summary>Runs act and gives the message boxes the host printed meanwhile ("[title] prompt -> answer").</summary>
    Private Shared Function Printed(ByVal act As Action) As String
        ' The original writer is kept so Finally can restore it even when act throws; otherwise
        ' later output would keep going into this tee.
        Dim saved = Console.Out
        Dim tee As New TeeWriter(saved)
        Console.SetOut(tee)
        Try
            act()
        Finally
            Console.SetOut(saved)
        End Try
        ' Only lines starting with "[" are message-box output. Other console text is dropped, so
        ' an empty result means no box was shown, which is what the tests assert for "no error".
        Return String.Join(vbLf, tee.Lines.Where(Function(l) l.StartsWith("[")))
    End Function

    ''' <summary>Passes everything on and keeps the lines written.</summary>
    Private Class TeeWriter
        Inherits IO.StringWriter
        ''' <summary>
        ''' Receives a copy of every write, so output still reaches the real console while it is
        ''' captured.
        ''' </summary>
        Private ReadOnly target As IO.TextWriter

        Public Sub New(ByVal passTo As IO.TextWriter)
            target = passTo
        End Sub

        Public ReadOnly Property Lines As String()
            Get
                ' Drops empty entries, so "a" CRLF CRLF "b" gives {"a", "b"}.
                Return ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            End Get
        End Property

        ''' <summary>
        ''' Each override writes to the captured buffer and then to the target, so the console and
        ''' Lines see the same text.
        ''' </summary>
        Public Overrides Sub Write(ByVal value As Char)
            MyBase.Write(value)
            target.Write(value)
        End Sub

        Public Overrides Sub Write(ByVal value As String)
            MyBase.Write(value)
            target.Write(value)
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer)
            MyBase.Write(buffer, index, count)
            target.Write(buffer, index, count)
        End Sub
    End Class

    ''' <summary>
    ''' Loading must show no message box and register the twelve tests with icons, the panel and the
    ''' STTMRAM object. Dispose must remove them all, again silently.
    ''' </summary>
    <Fact>
    Public Sub Initialize2RegistersTheTestsAndThePanelAndDisposeUnregistersThem()
        Dim qst As Quasi97.Application = Nothing
        Dim addIn As STTRam.Application = Nothing
        ' Printed takes a plain Action, so the lambda sets addIn and qst through the closure.
        Dim messages = Printed(Sub() addIn = LoadPlugIn(qst))

        Assert.Equal("", messages)
        ' Both sides are sorted, so registration order is free, but a missing, extra or duplicated
        ' ID still fails.
        Assert.Equal(TestIDs.OrderBy(Function(s) s), qst.QuasiParameters.TestClasses.Select(Function(r) r.TestID).OrderBy(Function(s) s))
        Assert.All(TestIDs, Sub(id) Assert.NotNull(qst.QuasiParameters.IconOfTest(id)))
        Assert.Contains(Panel, qst.QuasiParameters.Peripherals.Select(Function(p) p.Name))
        Assert.NotNull(qst.QuasiParameters.TestObj("STTMRAM", -1))

        Assert.Equal("", Printed(Sub() addIn.Dispose()))

        Assert.Empty(qst.QuasiParameters.TestClasses)
        Assert.Empty(qst.QuasiParameters.Peripherals)
        Assert.Empty(qst.QuasiParameters.Tests)
    End Sub

    ''' <summary>
    ''' Showing the panel makes its STTMRAM set current. RestoreParameters pushes bias mode and
    ''' range into both pulsers: CurrentSenseMode True means VBias, and IncreasedRange 1 means High
    ''' Resistance.
    ''' </summary>
    <Fact>
    Public Sub TheControlPanelsSetAppliesBiasModeAndResistanceRangeToBothPulsersWhenRestored()
        Dim qst As Quasi97.Application = Nothing
        Dim addIn = LoadPlugIn(qst)
        qst.QuasiParameters.ShowPeripheral(Panel)
        Dim ps = Assert.IsType(Of Quasi97.clsParameterSet)(qst.CurTestParameters)
        Assert.Equal("STTMRAM", ps.TestID)
        For ch = 0 To 1 ' the defaults: VBias mode, low resistance range
            Assert.True(Pulser(qst, ch).CurrentSenseMode)
            Assert.Equal(0S, Pulser(qst, ch).IncreasedRange)
        Next

        ps.CustomList.First(Function(p) p.ParamName = "Default Bias Mode").FormulaOrValue = "IBias"
        ps.CustomList.First(Function(p) p.ParamName = "Resistance Range").FormulaOrValue = "High Resistance"
        ps.RestoreParameters()
        For ch = 0 To 1
            Assert.False(Pulser(qst, ch).CurrentSenseMode)
            Assert.Equal(1S, Pulser(qst, ch).IncreasedRange)
        Next

        ' Setting the values by index 0 instead of by text must bring both pulsers back to the
        ' defaults.
        ps.setCustomParamInteger("Default Bias Mode", 0)
        ps.setCustomParamInteger("Resistance Range", 0)
        ps.RestoreParameters()
        For ch = 0 To 1
            Assert.True(Pulser(qst, ch).CurrentSenseMode)
            Assert.Equal(0S, Pulser(qst, ch).IncreasedRange)
        Next
        addIn.Dispose()
    End Sub

    <Fact>
    Public Sub EachRegisteredTestsFormOpensWithItsTestAndClosesWithoutAnError()
        Dim qst As Quasi97.Application = Nothing
        Dim addIn = LoadPlugIn(qst)
        ' Adds one test of each registered class.
        qst.QuasiParameters.AddTestOfEachClass()
        Dim failures As New List(Of String)
        ' ToList takes a snapshot before any form is created.
        For Each ts In qst.QuasiParameters.Tests.ToList()
            Dim messages = Printed(Sub()
                                       ' The form is built inside Printed, so boxes raised while
                                       ' creating or showing it are charged to this test.
                                       Dim ctl As Control = qst.QuasiParameters.CreateTestForm(ts)
                                       Using win As New Form
                                           ctl.Dock = DockStyle.Fill
                                           win.Controls.Add(ctl)
                                           win.Show()
                                           ' DoEvents lets the shown form's pending messages run
                                           ' before the check.
                                           System.Windows.Forms.Application.DoEvents()
                                           Assert.Same(ctl, qst.QuasiParameters.TestControls(ts.Key))
                                       End Using
                                   End Sub)
            ' Failures are collected rather than asserted, so one run reports every bad form.
            If messages <> "" Then failures.Add(ts.TestID & ": " & messages)
            ' Once the Using block disposes the window, the control must be gone from
            ' TestControls.
            Assert.False(qst.QuasiParameters.TestControls.ContainsKey(ts.Key))
        Next
        Assert.Empty(failures)
        addIn.Dispose()
    End Sub
End Class
