Imports Quasi97
Imports STTPulserLib

Public Class Application
    Private Const ERRModID As String = "Application: "
    Private Const MYDBASETABLE As String = "\STTMRAM2.mda"

    'define the hardware options used by the application
    Private QSplitOpt As clsHardwareOption
    Private STTOpt() As clsHardwareOption

    Private WithEvents MSGTransf As clsMessageTransf

    Public Sub New()
        ModuleDescr = appTitle & " Tests Suite"
        ModuleID = appTitle
    End Sub

    Public ReadOnly Property QuasiAddIn() As Boolean
        Get
            Return True
        End Get
    End Property

    Private _ModuleDescr As String
    Public Property ModuleDescr() As String
        Get
            Return _ModuleDescr
        End Get
        Set(ByVal value As String)
            _ModuleDescr = value
        End Set
    End Property

    Private _ModuleID As String
    Public Property ModuleID() As String
        Get
            Return _ModuleID
        End Get
        Set(ByVal value As String)
            _ModuleID = value
        End Set
    End Property

    'defines hardware channel numbers....maximum 32

    Public Enum Channels
        RD 'read channel
        aux 'auxiliary channel
        elga 'electrode a
        elgb 'electrode b
        elgc 'electrode c
        elgd 'electrode d
    End Enum

    Private Enum DUTINTERFMODE
        TRISTATEGND
        TRISTATEUNGND
        NORMALGND
        NORMALUNGND
    End Enum

    Private Enum HardwareVersionEnum
        HVer2001 = 0
        HVer2001Plus = 1
        HVer2002 = 2
        HVer2002USB = 3
        HVer2002USB2 = 4
    End Enum

    Public Sub Initialize2(ByRef qs As Quasi97.Application)
        'application initialization code...called before basic initialization
        Dim dutMode As Short = DUTINTERFMODE.NORMALUNGND
        Dim myDBtable As String

        Try
            'insert initialization code here such as loading forms, initiating parameters etc.....
            GetAppDataPath()
            qst = qs
            gForceShowErrors = True
            VividColors(0) = System.Drawing.Color.Blue
            VividColors(1) = System.Drawing.Color.FromArgb(34816)
            VividColors(2) = System.Drawing.Color.FromArgb(13369344)
            VividColors(3) = System.Drawing.Color.FromArgb(15632384)
            VividColors(4) = System.Drawing.Color.FromArgb(34952)
            VividColors(5) = System.Drawing.Color.FromArgb(13369480)
            VividColors(6) = System.Drawing.Color.FromArgb(1048320)
            VividColors(7) = System.Drawing.Color.FromArgb(0)

            Dim arv() As String = qst.AppVersion.Split(".")
            ' Packs the dotted version into one number as major*100 + minor + build/10000, so
            ' "5.3.6" gives 500 + 3 + 0.0006 = 503.0006. A version with fewer than three parts
            ' throws here and skips the rest of the setup through the Catch below.
            Dim intv As Single = CSng(Val(arv(0)) * 100 + Val(arv(1)) + Val(arv(2)) / 10000)

            ' 503.0006 is the packed form of 5.3.6, the lowest accepted version.
            If intv < 503.0006 Then
                gUserMSGBox("Quasi97 version 5.3.6 or later is needed.")
                LicenseProblemAbort = True
            End If

            'check to see if Quasi97-based hardware is properly installed. Otherwise abort application
            If Not qst.QSTHardware.ValidateHardwareVersion(3, 0) Then
                gUserMSGBox(My.Application.Info.AssemblyName & " requires QST2002 USB system to run.")
                LicenseProblemAbort = True
            Else
                LicenseProblemAbort = False
            End If

            ' Must exist before InitSplitter and InitPulsers, which register this object as a
            ' notifier on each hardware handle.
            MSGTransf = New clsMessageTransf

            InitSplitter()

            'check the identity of the pulsers and splitter - more than one pulser appears as an array of pulsers
            IsMultiPulsers = qst.Barx2G3Parameters.PulserSplitterPresent
            ' Runs after InitSplitter, so IsMultiPulsers reflects the splitter state just read.
            InitPulsers()

            GetAppDataPath()
            myDBtable = AppDataPath & MYDBASETABLE
            ADOUtils.SynchronizeDatabases(myDBtable, qst.QuasiParameters.SetupTmpFileName)

            If Not qst Is Nothing Then
                qst.Barx2G3Parameters.SkipProbeCardRead = True
                ' InitPulsers always leaves exactly two entries, using clsPulser for gaps. These
                ' checks matter only if InitPulsers failed part way.
                If Not Pulsers(0) Is Nothing Then
                    Pulsers(0).SetVBias(0.0F, 1)
                    Pulsers(0).TestMode = 1
                End If

                If Not Pulsers(1) Is Nothing Then
                    Pulsers(1).SetVBias(0.0F, 1)
                    Pulsers(1).TestMode = 1
                End If
            End If

            qst.QuasiParameters.RegisterTestClassNET(clsVSwitch2.SharedTestID, appTitle, appTitle & ".clsVSwitch2", My.Resources.Vswitchright, appTitle & ".ucVSwitch2")
            qst.QuasiParameters.RegisterTestClassNET(clsErrorRateSweep.sharedTEstID, appTitle, appTitle & ".clsErrorRateSweep", My.Resources.errorsw, appTitle & ".ucSweepErrorRate")
            qst.QuasiParameters.RegisterTestClassNET(clsPulseWidth.SharedTestID, appTitle, appTitle & ".clsPulseWidth", My.Resources.PulseWidth, appTitle & ".ucPulseWidth")

            ' Reached only without an exception. After a failure, errors stay forced visible.
            gForceShowErrors = False
        Catch ex As Exception
            ExceptionHandler("Initialize2", ex, ERRModID)
        End Try

        If dutMode <> DUTINTERFMODE.NORMALUNGND Then
            qst.DutBoardParameters.DutInterface = dutMode
        End If
    End Sub

    Private Sub InitSplitter()
        'initialize the QPS Splitter - this splits the 600/1200 pulses to 2 or four channel pulses.
        Try
            ' A lookup that throws is treated the same as a splitter that is not configured.
            QSplitOpt = qst.HOptionManager.GetPointerByFunction("QPS Splitter")
        Catch ex As Exception
            QSplitOpt = Nothing
        End Try

        'if the HOptionOnitemselect function was created, it should be called 
        'to each instrument to allow override of the default settings established at the instrument's OnItemSelect
        QPSSplit = Nothing
        If QSplitOpt Is Nothing Then
            If gUserMSGBox("QPS Splitter module was not found in hardware configuration - would you like to add it?", _
                            MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore) = MsgBoxResult.Yes Then
                ' Re-fetch after adding, so the new module is used in this same call.
                qst.HOptionManager.AddModule("QPSSplitLib.clsHOption", "*", "QPS Splitter", "")
                QSplitOpt = qst.HOptionManager.GetPointerByFunction("QPS Splitter")
            Else
                PSPresent = False
            End If
        End If
        If (Not QSplitOpt Is Nothing) Then
            ' A configured option with no handle counts as absent hardware.
            If QSplitOpt.GetHandle Is Nothing Then
                PSPresent = False
            Else
                QPSSplit = QSplitOpt.GetHandle.Hardware
                QSplitOpt.GetHandle.Addnotifier(Me.MSGTransf)
                PSPresent = QPSSplit.Present
            End If
        Else
            PSPresent = False
        End If
        ' Any path that leaves no real splitter falls back to the simulator. If that also fails,
        ' QPSSplit stays Nothing and only the error is reported.
        If QPSSplit Is Nothing Then
            Try
                'attempt to use the QPS Splitter simulator if it is installed. Otherwise an error is the result.
                QPSSplit = CreateObject("QPSSplitLib.Simulator")
                QPSSplit.Initialize(False, "")
            Catch ex As Exception
                ExceptionHandler("InitSplitter", ex, ERRModID)
            End Try
        End If
    End Sub

    Private Sub InitPulsers()
        'initialize the STT Pulsers for this application
        Dim capt2opts As New Collection
        Dim i As Short
        Dim added() As Short
        Try
            qst.HOptionManager.GetAddInsByChannel("STTPulser", capt2opts)
            If qst.HOptionManager.GetAddInsbyFunction("STTPulser").Count = 0 Then
                If gUserMSGBox("Could not find STTPulser in hardware options - do you wish to add it on this tester -", _
                           MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore) = MsgBoxResult.Yes Then
                    'without this code, everything would work until the crash involving logging in as a different user name -
                    'discovered under quasi 5.0 or above
                    'adds the STT Pulser info to the database
                    qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "", "STTPulser", "0")
                    ' Re-query so capt2opts holds the module just added.
                    qst.HOptionManager.GetAddInsByChannel("STTPulser", capt2opts)
                End If
            End If
            If capt2opts.Count = 0 Then
                PulserPresent = False
                ReDim STTOpt(0)
                ReDim Pulsers(0)
                ' With no pulser configured, a single stub stands in. If that class cannot be
                ' created, the Catch below reports it.
                Pulsers(0) = CreateObject("STTRAM.clsPulserStub")
            Else
                PulserPresent = False
                ReDim STTOpt(capt2opts.Count - 1)
                ReDim Pulsers(capt2opts.Count - 1)
                ReDim added(capt2opts.Count - 1)
                For i = 0 To capt2opts.Count - 1
                    ' A VB Collection is 1-based while the arrays are 0-based, hence i + 1.
                    STTOpt(i) = capt2opts(i + 1)
                    If Not STTOpt(i) Is Nothing Then
                        If Not STTOpt(i).GetHandle Is Nothing Then
                            Pulsers(i) = STTOpt(i).GetHandle.Hardware
                            STTOpt(i).GetHandle.AddNotifier(Me.MSGTransf)
                            ' -1 is True in VB, so the Or below turns PulserPresent True once any
                            ' option has a handle.
                            added(i) = -1
                        Else
                            added(i) = 0
                        End If

                    End If
                    PulserPresent = PulserPresent Or added(i)
                Next
            End If
            ' Pulsers is fixed at two entries. Extra configured pulsers are dropped, while STTOpt
            ' keeps one entry per option.
            ReDim Preserve Pulsers(1)
            If Pulsers(0) Is Nothing Then
                Pulsers(0) = New clsPulser
            End If
            If Pulsers(1) Is Nothing Then
                Pulsers(1) = New clsPulser
            End If
        Catch ex As Exception
            ExceptionHandler("InitPulsers", ex, ERRModID)
        End Try
    End Sub

    Private Sub RemoveMSGTransf(ByRef hopt As Object)
        If Not hopt Is Nothing Then
            If Not hopt.GetHandle Is Nothing Then
                Try
                    hopt.GetHandle.RemoveNotifier(Me.MSGTransf)
                Catch
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' v True means the source was suspended, so its handle is dropped. v False re-runs the full
    ''' initialization, which fetches the handle and registers the notifier again.
    ''' </summary>
    Private Sub MSGTransf_SuspendFlag(ByRef srcobj As Object, ByVal v As Boolean) Handles MSGTransf.SuspendFlag
        Dim i As Short
        If Not QSplitOpt Is Nothing Then
            If srcobj Is QSplitOpt.GetHandle Then
                If v Then
                    QPSSplit = Nothing
                Else
                    InitSplitter()
                End If
            End If
        End If

        For i = 0 To UBound(STTOpt)
            If Not STTOpt(i) Is Nothing Then
                If srcobj Is STTOpt(i).GetHandle Then
                    If v Then
                        If i <= UBound(Pulsers) Then Pulsers(i) = Nothing
                    Else
                        ' Rebuilds STTOpt and Pulsers for every pulser, not only index i.
                        InitPulsers()
                    End If
                End If
            End If
        Next
    End Sub

End Class

''' <summary>
''' Receives notifications from hardware options. Message and Progress discard what is set and
''' always read back as empty or zero.
''' </summary>
Public Class clsMessageTransf
    Property Message() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Property Progress() As Single
        Get
            Return 0
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    ''' <summary>
    ''' Only "SuspendFlag" is forwarded; other event types are ignored. p(0) must be present and
    ''' convert to Boolean.
    ''' </summary>
    Sub DoEvent(ByRef srcobj As Object, ByRef eventtype As String, ByVal ParamArray p() As Object)
        'fires the modifier status event
        Select Case eventtype
            Case "SuspendFlag"
                RaiseEvent SuspendFlag(srcobj, p(0))
        End Select
    End Sub
    Public Event SuspendFlag(ByRef srcobj As Object, ByVal v As Boolean)

End Class

''' <summary>
''' Pulser simulator: most methods do nothing, and reads return stored or random values.
''' </summary>
Public Class clsPulserSim
#Region "properties"
    Public Property ROut As Single = 75
    Public Property RREf As Single = 575
    Public Property QSTBOffset As Single = 0
    Public Property MaxPulseWidth As Single = 1300
    Public Property MinPulseWidth As Single = 0.005
    Public Property TestMode As Short
    Public Property CurrentSenseMode As Boolean
    Public Property PhaseWidth As Single
    Public Property Repeatitions As Long
    Public Property Comparator As Boolean
    Public Property ContinuousMode As Boolean
    Private lastCT As Single
#End Region

    Private lasta As Single, lastb As Single, lastC As Single, lastd As Single

    Sub SetVBias(ByVal newvb As Single)
        'set the VBias voltage
    End Sub
    Public Sub LoadTestResults(ByVal rsltAr(,) As Integer)
        ReDim rsltAr(1, 10)

        'load the error rate Pos and Neg transition counts
    End Sub

    Public Sub LoadTransitionCounters(ByRef posTrans As Long, ByRef negTrans As Long)
        ' Random counts from 0 to 10000 each call.
        posTrans = Rnd() * 10000
        negTrans = Rnd() * 10000
        'load the error rate Pos and Neg transition counts
    End Sub

    Public Sub StartSequence()
        'initiate the error sweep output buffer
    End Sub

    ''' <summary>
    ''' idx is ignored; all indexes share one threshold.
    ''' </summary>
    Default Public Property ComparatorThreshold(ByVal idx As Short) As Single
        'set the threshold (of comparator) to 0.1V
        Get
            Return lastCT
        End Get
        Set(ByVal value As Single)
            lastCT = value
        End Set
    End Property

    Public Sub ScanThreshold(ByVal comp As Single, ByVal newTH As Single)
        'set the threshold (of comparator) 0.1V or 0.05 V
        newTH = Rnd()
    End Sub

    ''' <summary>
    ''' Returns True on roughly one call in ten at random, so polling loops on a simulated run
    ''' eventually finish.
    ''' </summary>
    Public Function CheckRunStatus() As Boolean
        'checks to see if the run is complete
        Return CInt(Rnd() * 1000) Mod 10 = 0
    End Function

    Public Sub GetPhasePattern(ByRef a As Single, ByRef b As Single, ByRef c As Single, ByRef d As Single)
        'get the 4 phase patterns a,b,c,d along with the delay
        a = lasta
        b = lastb
        c = lastC
        d = lastd
    End Sub

    Public Sub SetPhasePattern(ByVal a As Single, ByVal b As Single, ByVal c As Single, ByVal d As Single)
        'set the 4 phase patterns a,b,c,d
        lasta = a
        lastb = b
        lastC = c
        lastd = d
    End Sub

    ''' <summary>
    ''' SetSAWPattern stores nothing, so this returns the a, b and c last given to SetPhasePattern,
    ''' or zero if none were set.
    ''' </summary>
    Public Sub GetSawPattern(ByRef a As Single, ByRef b As Single, ByRef c As Single)
        'get the three control patterns vlp, vn and vp
        a = lasta
        b = lastb
        c = lastC
    End Sub

    Public Sub AbortSequence()
    End Sub

    Public Sub Initialize()
    End Sub

    Public Sub SetSAWPattern(ByVal a As Single, ByVal b As Single, ByVal c As Single)
        'set the three control patterns vlp, vn and vp
    End Sub

    Public Sub StartSequenceNew(ByVal compval As Boolean)
        'initiate the error sweep output buffer
    End Sub
End Class

''' <summary>
''' Present defaults to True, so the simulator reports itself as present.
''' </summary>
Public Class clsQPSSim
    'simulates the QPSSplitterLib. This class is used when the actual library is not installed
#Region "properties"
    Property Present() As Boolean = True
#End Region

    Private lastField As Single
    Sub Initialize()
    End Sub

    ''' <summary>
    ''' Returns 0 until SetField has been called.
    ''' </summary>
    Public Function GetField() As Single
        'Get the last Vd voltage for the vertical Hard Bit
        Return lastField
    End Function


    Public Sub SetField(ByVal vd As Single)
        'Set the vertical Hard Bit voltage
        lastField = vd
    End Sub

End Class
