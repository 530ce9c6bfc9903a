' Plugs the STTMRAM test suite into a Quasi97 host application. Initialize2 checks the host
' version and hardware, builds and registers a default parameter set, finds the QPS Splitter and
' STT pulser hardware options, adjusts host hardware settings and registers each test class with
' its user control. The host pointer qst, the Pulsers array, QPSSplit and DefaultParamSet are
' shared variables that the rest of the class fills and clears. A clsMessageTransf object is
' attached as notifier to each hardware option handle, so that its SuspendFlag event can drop or
' rebuild those hardware pointers. Dispose undoes the registrations and restores the host settings
' Initialize2 changed.
Imports Quasi97
Imports System.IO
Imports System.Security.Permissions
Imports QPSSplitLib
Imports STTPulserLib
Imports System.Data.OleDb

'import custom dll's
Public Class Application
    Implements IDisposable

#Region "Member Variables"

    ''' <summary>
    ''' Prefix passed to ExceptionHandler so logged errors name this class.
    ''' </summary>
    Private Const ERRModID As String = "Application: "
    ''' <summary>
    ''' File name appended to AppDataPath to locate the module database that Initialize2
    ''' synchronizes with the host setup file.
    ''' </summary>
    Const MYDBASETABLE As String = "\STTRam.mda"

    ''' <summary>
    ''' Peripheral name registered with the host in Initialize2; Dispose unregisters the same
    ''' literal text, so both must change together.
    ''' </summary>
    Private Const sttramctrlpanel As String = "STTRAM Control Panel"

    Private _ModuleDescr As String
    Private _ModuleID As String
    Public Property ModuleDescr() As String
        Get
            Return _ModuleDescr
        End Get
        Set(ByVal value As String)
            _ModuleDescr = value
        End Set
    End Property
    Public Property ModuleID() As String
        Get
            Return _ModuleID
        End Get
        Set(ByVal value As String)
            _ModuleID = value
        End Set
    End Property
    ''' <summary>
    ''' Hardware option for the QPS Splitter; Nothing when the host has none or the lookup threw.
    ''' </summary>
    Dim QSplitOpt As clsHardwareOption

    'Full complement of STT Pulsers is two pet Board
    Dim STTOpt() As clsHardwareOption
    ''' <summary>
    ''' Attached as notifier to the splitter and pulser option handles; its SuspendFlag event drives
    ''' MSGTransf_SuspendFlag.
    ''' </summary>
    Private WithEvents MSGTransf As clsMessageTransf

    ''' <summary>
    ''' Guards Dispose so the cleanup runs at most once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Byte values follow declaration order, RD = 0 through elgd = 5. LeftChannel and RightChannel
    ''' are the pulser channels 0 and 1, Off is MR channel 2 (both channels captured) and Base is
    ''' the reader.
    ''' </summary>
    Public Enum Channels As Byte
        RD
        aux
        elga
        elgb
        elgc
        elgd
        LeftChannel = 0
        RightChannel = 1
        Off = 2
        Base = 0
    End Enum

    ''' <summary>
    ''' Numeric values 0 to 3 are compared directly with the host's Short DutInterface setting.
    ''' </summary>
    Private Enum DUTINTERFMODE As Byte
        TRISTATEGND
        TRISTATEUNGND
        NORMALGND
        NORMALUNGND
    End Enum
    'Hardware version ennumeration available IN QST:
    Private Enum HardwareVersionEnum As Byte
        HVer2001
        HVer2001Plus
        HVer2002
        HVer2002USB
        HVer2002USB2
    End Enum

    Public ReadOnly Property QuasiAddIn() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Sets the module name and ID the host shows, and fills the eight entries of the shared
    ''' VividColors palette, index 0 blue through index 7 black.
    ''' </summary>
    Public Sub New()
        ModuleDescr = "STTMRAM Tests Suite"
        ModuleID = "STTMRAM"
        VividColors(0) = Color.Blue
        VividColors(1) = Color.FromArgb(0, 136, 0)
        VividColors(2) = Color.FromArgb(204, 0, 0)
        VividColors(3) = Color.FromArgb(238, 136, 0)
        VividColors(4) = Color.FromArgb(0, 136, 136)
        VividColors(5) = Color.FromArgb(204, 0, 136)
        VividColors(6) = Color.FromArgb(15, 255, 0)
        VividColors(7) = Color.Black
    End Sub

    ''' <summary>
    ''' Opens the host's setup temp file through the ACE OLEDB provider and, when the control panel
    ''' table exists there, loads the saved control panel values into a fresh clsControlPanel.
    ''' </summary>
    Private Sub MigrateOldCtrlPanelSettings()
        Dim myTestCTRLPanel = New clsControlPanel
        Try
        Dim oCon As OleDbConnectionStringBuilder = New OleDbConnectionStringBuilder
        oCon.Provider = "Microsoft.ACE.OLEDB.12.0"
        oCon.DataSource = qst.QuasiParameters.SetupTmpFileName
        myTestCTRLPanel.dbPTR = New OleDbConnection(oCon.ConnectionString)
        If ADOUtils.TableExists(myTestCTRLPanel.dbPTR, myTestCTRLPanel.myTable) Then
            myTestCTRLPanel.RestoreCTRLParameters()
        End If
        ' The connection reference is dropped once the restore is done; the panel object itself is
        ' discarded when the method returns.
        myTestCTRLPanel.dbPTR = Nothing
        Catch ex As NotImplementedException 'no OleDb on this platform: no setup table, the panel keeps its defaults
        End Try
    End Sub

#End Region 'Member Variables

#Region "Methods"

    Public Property QSTPtr() As Quasi97.Application
        Get
            Return qst
        End Get
        Set(ByVal value As Quasi97.Application)
            qst = value
        End Set
    End Property

    ''' <summary>
    ''' Sequence matters: the splitter is set up before the pulsers, AppDataPath must be set before
    ''' the database sync, and pulser defaults and the DUT interface change need InitPulsers to have
    ''' filled both Pulsers slots.
    ''' </summary>
    Public Sub Initialize2(ByRef qs As Quasi97.Application)

        ' Starts as NORMALUNGND so the Finally block restores nothing if an exception occurs
        ' before the real mode is read.
        Dim SavedDutInterface As Short = DUTINTERFMODE.NORMALUNGND

        Try

            qst = qs
            AWK = InitParser() 'initialize muParse
            Dim v = qst.AppVersion.Split(".")
            ' Version text is packed as 100*major + minor + build/10000; "7.8.0" gives 700 + 8 + 0
            ' = 708, and "7.10.5" gives 710.0005, so any minor above 8 passes the check.
            Dim Ver As Single = 100 * Val(v(0)) + Val(v(1)) + Val(v(2)) / 10000
            If Ver < 708.0 Then
                gUserMSGBox("Quasi97 version 7.8.0 or later is needed.", MsgBoxStyle.OkOnly, "STTRAM")
                LicenseProblemAbort = True
            End If
            'test hardwaree and getmodulelicense here
            If Not qst.QSTHardware.ValidateHardwareVersion(3, 0) Then
                gUserMSGBox(My.Application.Info.AssemblyName & " requires QST2002 USB system to run.", MsgBoxStyle.OkOnly, "STTRAM")
                LicenseProblemAbort = True
            Else
                LicenseProblemAbort = False
            End If

            MSGTransf = New clsMessageTransf

            ' The parameter set carries the suite's shared settings; it is later shown through the
            ' generic ucGenParamSet control.
            DefaultParamSet = New Quasi97.clsParameterSet
            DefaultParamSet.UserName = "STTMRAM"

            If DefaultParamSet Is Nothing Then
                'new STTMRAM default param set
                DefaultParamSet = New Quasi97.clsParameterSet
                DefaultParamSet.UserName = "QST_Defaults"
            End If
            'setup file for the new user
            DefaultParamSet.SetDBase(qst.QuasiParameters.SetupTmpFileName, Nothing)
            'add common parameters:
            DefaultParamSet.ParamList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.TMR, _
                                                                              .FormulaOrValue = "x", _
                                                                              .Registered = True, _
                                                                              .TestID = "H-Transfer", _
                                                                              .TestSetup = 1, _
                                                                              .ResultID = "TMR"})
            DefaultParamSet.ParamList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.HBias, _
                                                                              .FormulaOrValue = "x", _
                                                                              .Registered = True, _
                                                                              .TestID = "H-Transfer", _
                                                                              .TestSetup = 1, _
                                                                              .ResultID = "Hoffs (Oe)"})
            'to add virtual parameter in the spirit of QST.
            DefaultParamSet.ParamList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.VBias, _
                                                                              .FormulaOrValue = "50", _
                                                                              .Registered = True})
            DefaultParamSet.ParamList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.ContactR, _
                                                                              .FormulaOrValue = "x", _
                                                                              .Registered = True, _
                                                                              .TestID = "MTJ Resistance", _
                                                                              .TestSetup = 1, _
                                                                              .ResultID = "Contact (Ohm)"})

            ' Custom entries are restricted to the keyword lists given;
            ' restoreDefaultParamsHandler reads VBiasMode and ResistanceRange back as integers.
            DefaultParamSet.CustomList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.VBiasMode, _
                                                                              .FormulaOrValue = "VBias", _
                                                                  .Registered = True, .FormulaKeywords = {"VBias", "IBias"}})
            DefaultParamSet.CustomList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.ResistanceRange, _
                      .FormulaOrValue = "Low Resistance", _
                      .Registered = True, .FormulaKeywords = {"Low Resistance", "High Resistance"}})
            DefaultParamSet.CustomList.Add(New clsParameterSet.paramItem With {.ParamName = myParams.FourptMode, _
              .FormulaOrValue = "use 2-Pt (no sense lines / fastest)", _
                    .Registered = True, .FormulaKeywords = {"use 2-Pt (no sense lines / fastest)", "true 4-Pt (slow)", "mixed 2pt and 4pt"}})


            ' Runs only after every entry has been added, so the restore has the complete list to
            ' fill.
            DefaultParamSet.RestoreParameters()

            'and bind it to the CTRL Panel:

            qst.QuasiParameters.RegisterTestControl(DefaultParamSet.TestID, AssyName, "Quasi97.ucGenParamSet", My.Resources.cabinet)
            qst.QuasiParameters.RegisterTest(DefaultParamSet, DefaultParamSet.TestID)

            qst.QuasiParameters.RegisterIconForTest(DefaultParamSet.TestID, My.Resources.cabinet)


            ' The splitter is found first and gets the message notifier before the pulsers are
            ' looked up.
            InitSplitter()

            IsMultiPulsers = qst.Barx2G3Parameters.PulserSplitterPresent

            InitPulsers()

            GetAppDataPath()
            ' Merges the module database from AppDataPath into the host setup temp file;
            ' GetAppDataPath must run first to set that path.
            ADOUtils.SynchronizeDatabases(AppDataPath & MYDBASETABLE, qst.QuasiParameters.SetupTmpFileName)


            ' The host's auto low-gain calibration flag is saved here and forced on; Dispose puts
            ' the saved value back.
            gSavedSkipAutoLowGainCal = qst.QSTHardware.SkipAutoLoGainCal
            qst.QSTHardware.SkipAutoLoGainCal = True

            MigrateOldCtrlPanelSettings()

            ' The host calls ShowControlMenu by name when this peripheral's menu entry is chosen.
            qst.QuasiParameters.RegisterPeripheralNew(Me, "ShowControlMenu", sttramctrlpanel, "")

            'finally setup system defaults:
            If Not qst Is Nothing Then
                qst.Barx2G3Parameters.SkipProbeCardRead = True
                ' Both slots are non-Nothing after InitPulsers unless it threw, since it puts
                ' placeholder pulsers in empty slots.
                If Not Pulsers(0) Is Nothing Then
                    Pulsers(0).SetVBias(0, 1)
                    Pulsers(0).TestMode = 1
                End If
                If Not Pulsers(1) Is Nothing Then
                    Pulsers(1).SetVBias(0, 1)
                    Pulsers(1).TestMode = 1
                End If
                ' The current DUT interface mode is saved, so the Finally block can put it back
                ' after setup runs in NORMALUNGND.
                SavedDutInterface = qst.DutBoardParameters.DutInterface
                If SavedDutInterface <> DUTINTERFMODE.NORMALUNGND Then
                    qst.DutBoardParameters.DutInterface = DUTINTERFMODE.NORMALUNGND
                    ' Short pause after switching the DUT interface before the parameter handler
                    ' drives the hardware.
                    Threading.Thread.Sleep(100)
                End If
                ' Applies the stored bias mode and resistance range once now; the event hookup
                ' below repeats this whenever the set is restored later.
                restoreDefaultParamsHandler()
            End If


            AddHandler DefaultParamSet.RestoreParams, AddressOf restoreDefaultParamsHandler

            ' Each test class is registered under its shared test ID, with its class and
            ' user-control names built from the assembly name and an icon resource.
            qst.QuasiParameters.RegisterTestClassNET(clsMTJRes.SharedTestID, AssyName, AssyName & ".clsMTJRes", My.Resources.MTJRes, AssyName & ".ucMTJRes")
            qst.QuasiParameters.RegisterTestClassNET(clsHTransfer.SharedTestID, AssyName, AssyName & ".clsHTransfer", My.Resources.HTransf, AssyName & ".ucHTransfer")
            qst.QuasiParameters.RegisterTestClassNET(clsVSwitch.SharedTestID, AssyName, AssyName & ".clsVSwitch", My.Resources.VSwitch, AssyName & ".ucVSwitch")
            qst.QuasiParameters.RegisterTestClassNET(clsPulseWidth.SharedTestID, AssyName, AssyName & ".clsPulseWidth", My.Resources.PulseWidth, AssyName & ".ucPulseWidth")
            qst.QuasiParameters.RegisterTestClassNET(clsVTransfer.SharedTestID, AssyName, AssyName & ".clsVTransfer", My.Resources.Vtransf, AssyName & ".ucVTransfer")
            qst.QuasiParameters.RegisterTestClassNET(clsVBreakDown.SharedTestID, AssyName, AssyName & ".clsVBreakDown", My.Resources.Breakdown, AssyName & ".ucVBreakDown")
            qst.QuasiParameters.RegisterTestClassNET(clsEnduranceTest.SharedTestID, AssyName, AssyName & ".clsEnduranceTest", My.Resources.endurance, AssyName & ".ucEnduranceTest")
            qst.QuasiParameters.RegisterTestClassNET(clsReadDisturb.SharedTestID, AssyName, AssyName & ".clsReadDisturb", My.Resources.ReadDist, AssyName & ".ucReadDisturb")
            qst.QuasiParameters.RegisterTestClassNET(clsWriteProb.SharedTestID, AssyName, AssyName & ".clsWriteProb", My.Resources.WriteProb, AssyName & ".ucWriteProb")
            qst.QuasiParameters.RegisterTestClassNET(clsSinglePulse.SharedTestID, AssyName, AssyName & ".clsSinglePulse", My.Resources.singlepulse, AssyName & ".ucSinglePulse")
            qst.QuasiParameters.RegisterTestClassNET(clsFieldWriteProb.SharedTestID, AssyName, AssyName & ".clsFieldWriteProb", My.Resources.fldwprobability, AssyName & ".ucFieldWriteProb")
            qst.QuasiParameters.RegisterTestClassNET(clsRVHScan.SharedTestID, AssyName, AssyName & ".clsRVHScan", My.Resources.VTransf2, AssyName & ".ucRVHSCAN")
        Catch ex As Exception
            ExceptionHandler("Initialize", ex, ERRModID)
        Finally
            ' Puts back the DUT interface read in the Try block whether setup finished or failed.
            If SavedDutInterface <> DUTINTERFMODE.NORMALUNGND And Not qst Is Nothing Then
                qst.DutBoardParameters.DutInterface = SavedDutInterface
            End If
        End Try
    End Sub 'Initialize

    ''' <summary>
    ''' Makes the default parameter set the host's current test parameters; the argument is not
    ''' used.
    ''' </summary>
    Public Sub ShowControlMenu(Optional ByVal arg1 As String = "")
        qst.CurTestParameters = DefaultParamSet
    End Sub

    Private Sub InitSplitter()
        Try
            ' A failed lookup is treated the same as a missing option.
            QSplitOpt = qst.HOptionManager.GetPointerByFunction("QPS Splitter")
        Catch ex As Exception
            QSplitOpt = Nothing
        End Try

        QPSSplit = Nothing
        If QSplitOpt Is Nothing Then
            ' Offers to add the splitter module to the hardware configuration, then looks it up
            ' again if it was added.
            If gUserMSGBox("QPS Splitter module was not found in hardware configuration - would you like to add it?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, "STTRAM") = MsgBoxResult.Yes Then
                qst.HOptionManager.AddModule("QPSSplitLib.clsHOption", "*", "QPS Splitter", "")
                QSplitOpt = qst.HOptionManager.GetPointerByFunction("QPS Splitter")
            Else
                PSPresent = False
            End If
        End If
        ' PSPresent ends True only when the option, its handle and the hardware's own Present flag
        ' all check out.
        If QSplitOpt Is Nothing Then
            PSPresent = False
        ElseIf QSplitOpt.GetHandle Is Nothing Then
            PSPresent = False
        Else
            QPSSplit = QSplitOpt.GetHandle.Hardware
            ' Registers the notifier so that splitter suspend and resume events reach
            ' MSGTransf_SuspendFlag.
            QSplitOpt.GetHandle.addnotifier(MSGTransf)
            PSPresent = QPSSplit.Present
        End If

        If PSPresent = False Then
            gUserMSGBox("QPS Splitter option was not found, some features will not run correctly in the tests", MsgBoxStyle.OkOnly, "STTRAM")
        End If
    End Sub 'initializing splitter

    Private Sub InitPulsers()
        'get pointers to pulsers:

        Dim c As New Microsoft.VisualBasic.Collection
        Try
            'get all instances
            qst.HOptionManager.GetAddInsByChannel("STTPulser", c)
            If qst.HOptionManager.GetAddInsbyFunction("STTPulser").Count = 0 Then
                If gUserMSGBox("Could not find STTPulser in hardware options - do you wish to add it on this tester -", _
                                                             MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, "STTRAM") = MsgBoxResult.Yes Then
                    qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "", "STTPulser", "0")
                    qst.HOptionManager.GetAddInsByChannel("STTPulser", c)
                End If
            End If

            If c.Count = 0 Then
                PulserPresent = False
                ' With no pulsers found, both arrays get one slot; Pulsers is widened to two slots
                ' further down.
                ReDim STTOpt(0)
                ReDim Pulsers(0)
            Else
                PulserPresent = False
                'assume up to 2 pulsers are present in splitter config
                ReDim STTOpt(c.Count - 1)
                ReDim Pulsers(c.Count - 1)
                Dim values(c.Count - 1) As Short
                For i As Short = 0 To c.Count - 1
                    ' Microsoft.VisualBasic.Collection is 1-based, hence i + 1 for the zero-based
                    ' arrays.
                    STTOpt(i) = c.Item(i + 1)
                    If Not STTOpt(i) Is Nothing Then
                        If Not STTOpt(i).GetHandle Is Nothing Then
                            Pulsers(i) = STTOpt(i).GetHandle.Hardware
                            STTOpt(i).GetHandle.AddNotifier(MSGTransf)
                            values(i) = True
                        Else
                            values(i) = False
                        End If
                    End If
                    ' PulserPresent becomes True once any option has a live handle; True stored in
                    ' a Short is nonzero.
                    PulserPresent = PulserPresent Or values(i)
                Next i
            End If

            ' Resizes Pulsers to exactly two slots, left and right, keeping the first two found
            ' and cutting off any others.
            ReDim Preserve Pulsers(1)
            ' Empty slots get a bare clsPulser, so later code can call pulser methods without
            ' checking for Nothing.
            If Pulsers(0) Is Nothing Then Pulsers(0) = New clsPulser

            If Pulsers(1) Is Nothing Then Pulsers(1) = New clsPulser

        Catch ex As Exception
            ExceptionHandler("InitPulsers", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the notifier from one option handle, swallowing any error raised by a handle that
    ''' is already gone.
    ''' </summary>
    Private Sub RemoveMSGTransf(ByRef hopt As Object)
        If Not hopt Is Nothing Then
            Try
                If Not hopt.GetHandle Is Nothing Then
                    hopt.GetHandle.RemoveNotifier(MSGTransf)
                End If
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' v True means the source hardware is suspended, so its pointer is dropped; v False means it
    ''' resumed, so the whole splitter or pulser lookup runs again.
    ''' </summary>
    Private Sub MSGTransf_SuspendFlag(ByRef srcobj As Object, ByVal v As Boolean) Handles MSGTransf.SuspendFlag
        If Not QSplitOpt Is Nothing Then
            If srcobj Is QSplitOpt.GetHandle Then
                If v Then
                    QPSSplit = Nothing
                Else
                    InitSplitter()
                End If
            End If
        End If
        For i As Short = 0 To UBound(STTOpt)
            If Not STTOpt(i) Is Nothing Then
                If srcobj Is STTOpt(i).GetHandle Then
                    If v Then
                        ' The bound check matters because STTOpt can have more entries than the
                        ' two Pulsers slots.
                        If i <= UBound(Pulsers) Then Pulsers(i) = Nothing
                    Else
                        ' Resuming rebuilds every pulser slot, not only the one matching srcobj.
                        InitPulsers()
                    End If

                End If
            End If
        Next
    End Sub
#End Region 'Methods

#Region "IDisposable "

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try

                    ' Host-side cleanup, skipped when Initialize2 never set qst; it unregisters
                    ' the same test IDs that Initialize2 registered.
                    If Not qst Is Nothing Then
                        qst.QuasiParameters.UnregisterTestClass(clsVBreakDown.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsEnduranceTest.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsPulseWidth.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsReadDisturb.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsWriteProb.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsVTransfer.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsVSwitch.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsHTransfer.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsMTJRes.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsSinglePulse.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsFieldWriteProb.SharedTestID)
                        qst.QuasiParameters.UnregisterTestClass(clsRVHScan.SharedTestID)

                        'release default param set
                        qst.QuasiParameters.UnRegisterTest(DefaultParamSet, DefaultParamSet.TestID)
                        ' Detached before disposal so a later RestoreParams cannot call the
                        ' handler on a disposed set.
                        RemoveHandler DefaultParamSet.RestoreParams, AddressOf restoreDefaultParamsHandler
                        DefaultParamSet.Dispose()
                        DefaultParamSet = Nothing
                        qst.QuasiParameters.UnregisterPeripheral("STTRAM Control Panel")
                        'release hardware assignments 
                        ReDim Pulsers(0)
                        ' Restores the probe-card read and slider type, and puts back the
                        ' calibration flag saved in Initialize2.
                        qst.Barx2G3Parameters.SkipProbeCardRead = False
                        qst.Barx2G3Parameters.SliderType = 0
                        qst.QSTHardware.SkipAutoLoGainCal = gSavedSkipAutoLowGainCal
                    End If

                    ' Removes the notifier from each pulser handle and the splitter, then clears
                    ' the hardware references.
                    For i As Short = 0 To UBound(STTOpt)
                        If Not (STTOpt(i) Is Nothing) Then
                            If Not (STTOpt(i).GetHandle Is Nothing) Then
                                STTOpt(i).GetHandle.RemoveNotifier(MSGTransf)
                            End If
                        End If
                    Next i
                    If Not QSplitOpt Is Nothing Then
                        RemoveMSGTransf(QSplitOpt.GetHandle)
                    End If
                    QPSSplit = Nothing
                    ReDim STTOpt(0)
                    QSplitOpt = Nothing

                    qst = Nothing
                Catch ex As Exception
                    ExceptionHandler("Terminate", ex, ERRModID)
                End Try
            End If

        End If
        ' Set even when already disposed, so repeated calls do nothing.
        Me.disposedValue = True
    End Sub

#End Region

#Region "IDisposable Support"
    ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Part of the standard dispose pattern; a finalizer would have no further cleanup to do.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Returns False; the two stress entry points below have empty bodies.
    ''' </summary>
    Public ReadOnly Property CustomStressSupport As Boolean
        Get
            Return False
        End Get
    End Property


    Public Sub RunCustomStress(sM As Quasi97.clsStress.StressMode, UniqueEventID As Short, ByRef EventParams As String)

    End Sub

    Public Sub ValidateStressParam(eID As Short, ByRef ParamValue As String, ByRef RetValue As Boolean)

    End Sub


    ''' <summary>
    ''' Passes True to GVBiasMode when the stored VBiasMode integer is 0, and passes the
    ''' ResistanceRange integer on unchanged.
    ''' </summary>
    Private Sub restoreDefaultParamsHandler()
        GVBiasMode(DefaultParamSet.GetCustomParamInteger(myParams.VBiasMode) = 0)
        GResistanceRange(DefaultParamSet.GetCustomParamInteger(myParams.ResistanceRange))
    End Sub

End Class
