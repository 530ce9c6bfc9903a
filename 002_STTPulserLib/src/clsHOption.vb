' Hosts one clsPulser device as a COM-visible option inside Quasi97 and relays the host's
' lifecycle calls to it. Initialize3 creates the device and hands it the host object,
' SetupOpenClose attaches to the QST2001Plus bias events, and CheckHealth, Recover, StartStop and
' ConnectHead drive the device from host events. Listeners registered with AddNotifier receive
' progress text and suspend flags. CheckHealth, Recover and Status share HDWSuspended, and members
' that read curHDW need Initialize3 to have run first, because curHDW is Nothing until then.
Option Explicit On

Imports Quasi97

<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
<System.Runtime.InteropServices.Guid("3472D7F0-1A4F-4BC4-9D52-55D47EEBD416")> _
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsHOption
    Implements IDisposable

    Private Const errModID As String = "clsHOption: "

    ''' <summary>
    ''' Entries are late-bound, so UpdateUserFeedback and CheckHealth need each listener to expose
    ''' Message, Progress and DoEvent.
    ''' </summary>
    Private Notifier As New List(Of Object) 'collection of interested host object to be notified

    ''' <summary>
    ''' Indexed 0 to 15; SetChannels fills it and isMyChannel reads it, so a channel number outside
    ''' that range raises IndexOutOfRangeException.
    ''' </summary>
    Dim channelLUT(15) As Boolean 'true if this pulser "owns" that tip
    Dim PeriphName As String


    ''' <summary>
    ''' Set to 2 by CheckHealth on power loss and reset to 0 by Recover; Recover also clears a value
    ''' of 1, which nothing in this class sets.
    ''' </summary>
    Private HDWSuspended As Short

    Dim mvarCurrentApp As String
    Dim objFrmPulserDiag As New frmPulserDiag
    Dim objFrmUser As New frmSTTRAMCTRL

    ''' <summary>
    ''' Bit flags that Status combines with Or; this class only sets Missing and Suspended.
    ''' </summary>
    Public Enum HDWOptStat As Short
        Missing = &H1 'hardware is not connected
        DeadUnrec = &H2 'hardware is powered down
        Suspended = &H4 'there was an error and hardware was suspended
        SkipCheckHealth = &H8 'skip system checkheath when possible
        AppBusy = &H10 'when possible, program should block some command
    End Enum

    ''' <summary>
    ''' Powers of two, so EventInterests can sum them into a single mask.
    ''' </summary>
    Private Enum eEventInt As Short
        eCheckHealth = 1
        eRecover = 2
        eStartStop = 4
        eConnectHead = 8
        eSetupOpenClose = 16
    End Enum

    Public Sub AddNotifier(ByRef notobj As Object)
        ' The Contains check stops one listener from being added twice and then receiving every
        ' update twice.
        If Not Notifier.Contains(notobj) Then Notifier.Add(notobj)
    End Sub
    Public Sub RemoveNotifier(ByRef notobj As Object)
        ' List.Remove does nothing for an object that is not in the list, so only Nothing needs an
        ' explicit guard.
        If notobj Is Nothing Then Exit Sub
        Notifier.Remove(notobj)
    End Sub

    Public Sub SetChannels(ByRef Channels() As Short)
        Try
            ' ReDim to the caller's upper bound gives an empty array for empty input;
            ' mvarChannels(0) then throws, and the Catch reports it after the table has already
            ' been cleared.
            ReDim mvarChannels(UBound(Channels))
            Array.Copy(Channels, mvarChannels, Channels.Length)

            ' Clearing first means a new channel set replaces the old ownership instead of adding
            ' to it.
            For x As Short = 0 To UBound(channelLUT)
                channelLUT(x) = False
            Next
            For x As Short = 0 To UBound(mvarChannels)
                channelLUT(mvarChannels(x)) = True
            Next

            ' Only the first channel's parity is used: for Channels {3, 5}, entries 3 and 5 become
            ' True and AssignedChannel = 3 Mod 2 = 1.
            curHDW.AssignedChannel = mvarChannels(0) Mod 2
        Catch ex As Exception
            gUserMsgBox(errModID & "SetChannels " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub

    'Add new device specific properties to be displayed in the GUI
    'Users can set these new properties in a CMC file
    Public Function GetNewProperties2(ByRef propDetails(,) As String) As System.Collections.ArrayList
        Dim goption = New System.Collections.ArrayList()

        Dim Frmname As String = "Fast Meas Window"
        Dim fldname As String = "MeasWidth"
        Dim ReadOnlyFld As Boolean = False
        Dim lenval As String = "0;255"
        Dim mandatory As Boolean = False
        ' Each call registers one curHDW field under a display name with the range "0;255"; the
        ' three blocks differ only in those names.
        AddCustomProperty(Frmname, fldname, ReadOnlyFld, lenval, mandatory, goption, propDetails, curHDW)

        Frmname = "Fast Meas Samples"
        fldname = "CompAVG"
        ReadOnlyFld = False
        lenval = "0;255"
        mandatory = False
        AddCustomProperty(Frmname, fldname, ReadOnlyFld, lenval, mandatory, goption, propDetails, curHDW)


        Frmname = "Fast Meas StartPos"
        fldname = "CompStart"
        ReadOnlyFld = False
        lenval = "0;255"
        mandatory = False
        AddCustomProperty(Frmname, fldname, ReadOnlyFld, lenval, mandatory, goption, propDetails, curHDW)

        Return goption
    End Function

    ''' <summary>
    ''' Set by SetupOpenClose; the two bias handlers below only run while this holds an object.
    ''' </summary>
    Private WithEvents QST2001Events As QST2001Plus 'enables cross-library events callback 
    Private WithEvents curHDW As clsPulser


    Public Function Hardware() As clsPulser
        Return curHDW
    End Function

    Public Function GetUserControlClass() As String
        Return ""
    End Function

    Public Sub ShowDiagnostics()
        ' A closed form is disposed and cannot be shown again, so a new instance is created;
        ' otherwise the open one is reused.
        If objFrmPulserDiag.IsDisposed Then
            objFrmPulserDiag = New frmPulserDiag
        End If
        objFrmPulserDiag.DeviceObj = curHDW
        objFrmPulserDiag.Show()
    End Sub

    Public Sub ShowUserMenu()
        If objFrmUser.IsDisposed Then
            objFrmUser = New frmSTTRAMCTRL
        End If
        objFrmUser.DeviceObj = curHDW
        objFrmUser.Show()
    End Sub

    Private Sub curHDW_UpdateUserFeedback(ByRef laststatus As String, ByRef prg As Single)
        Call UpdateUserFeedback(laststatus, prg)
    End Sub

    Public Sub UpdateUserFeedback(ByRef lastUserFeeback As String, ByRef prg As Single)
        Try
            ' One Try wraps the whole loop, so a listener that throws stops the listeners after it
            ' from being updated.
            For Each n In Notifier
                n.Message = lastUserFeeback
                n.Progress = prg
            Next
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "UpdateUserFeedback")
        End Try
    End Sub

    Private mvarChannels() As Short
    Dim disposedValue As Boolean
    Private _NetHostCallBack As Object

    Public Sub Initialize3(ByVal currentApp As String, ByRef q As Object)
        Try
            mvarCurrentApp = currentApp.Trim
            Call UpdateUserFeedback("Connecting to Quasi97", 0)
            ' Closes open forms so they do not keep working against the device that is about to be
            ' replaced.
            If Not objFrmPulserDiag.IsDisposed Then objFrmPulserDiag.Close()
            If Not objFrmUser.IsDisposed Then objFrmUser.Close()

            curHDW = New clsPulser
            curHDW.QST = q

            ' The same host object is also stored in the module-level QSt.
            QSt = q 'set global variable
            UpdateUserFeedback("Initializing hardware", 0)
            curHDW.Initialize(mvarCurrentApp)

            'needed by optivolt pulser to change the hardware channel gain if needed.
            If QSt IsNot Nothing Then
                ' Read through q, which is the same object as QSt, so the Nothing check above
                ' covers it.
                curHDW.PulserSplitterON = q.Barx2G3Parameters.PulserSplitterPresent
            End If
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "Initialize3")
        End Try
    End Sub

    Public Sub DetectAllNew(ByRef DevAr() As String)
        Try
            Dim tmppulser As New clsPulser
            ' A throwaway pulser with its own root is enough for ScanPulsers, which fills DevAr.
            tmppulser.Root = New clsRootCOM
            tmppulser.ScanPulsers("?", DevAr)
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "DetectAll")
        End Try
    End Sub

    Public Function ID() As String
        Dim classname As String = "STTPulser.clsHOption"
        Return classname
    End Function

    Public ReadOnly Property EventInterests() As Integer
        Get
            ' 1 + 2 + 4 + 8 + 16 = 31, so every event in eEventInt is requested.
            Const evinterest As Integer = eEventInt.eCheckHealth + _
                            eEventInt.eRecover + eEventInt.eStartStop + _
                        eEventInt.eConnectHead + eEventInt.eSetupOpenClose
            EventInterests = evinterest
        End Get
    End Property

    Public ReadOnly Property Present() As Boolean
        Get
            ' Any nonzero device value counts as present.
            Present = curHDW.Present <> 0
        End Get
    End Property


    Public Function CheckHealth(ByRef usrDescr As String, ByRef PartLoadedState As Byte) As Short
        Dim ret As Short
        Try
            ' ret stays 0 unless VerifyPower returns 0. The host therefore gets 1001 on power loss
            ' and 0 otherwise, including when an exception is caught.
            If curHDW.VerifyPower(True) = 0 Then
                ret = 1001
                usrDescr = "Power loss has been detected"
                gUserMsgBox(usrDescr, MsgBoxStyle.Critical, "STTPulser")

                For Each n In Notifier
                    n.DoEvent(Me, "SuspendFlag", True)
                Next

                ' The value 2 tells Recover to do a full re-initialization instead of just
                ' clearing the flag.
                HDWSuspended = 2
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "CheckHealth")
        End Try

        CheckHealth = ret
    End Function

    Public Sub Recover(ByRef usrDescr As String)
        If HDWSuspended = 1 Then
            HDWSuspended = 0
        ElseIf HDWSuspended = 2 Then
            ' The forms are closed before re-initializing so they drop the old device state.
            ' Listeners are told the suspension is over only after Initialize succeeds.
            objFrmPulserDiag.Close()
            objFrmUser.Close()
            curHDW.Initialize(mvarCurrentApp)
            For Each n In Notifier
                n.DoEvent(Me, "SuspendFlag", False)
            Next
            HDWSuspended = 0
        End If
    End Sub

    Public Function Status() As Short
        Dim stat As Short
        ' For example, a missing and suspended device gives 1 Or 4 = 5.
        If Not Present Then stat = stat Or HDWOptStat.Missing
        If HDWSuspended <> 0 Then stat = stat Or HDWOptStat.Suspended
        Status = stat
    End Function

    Public Sub NotifyOptionsUpdated()
        'nothing to do
    End Sub

    Public Sub StartStop(ByRef doStart As Boolean)
        If doStart Then
            ' Assigning the property to itself runs its setter again with the current value.
            curHDW.CurrentSenseMode = curHDW.CurrentSenseMode
        End If
    End Sub

    Private Sub QST2001Events_GetBiasTerminate(ByVal chan As Short, ByRef Bias As Single) Handles QST2001Events.GetBiasTerminate
        ' VB's And evaluates both sides, so isMyChannel is checked even when current-sense mode is
        ' off. Bias is overwritten only for owned channels in that mode.
        If curHDW.CurrentSenseMode And isMyChannel(chan) Then Bias = curHDW.GetVBias()
    End Sub

    Private Sub QST2001Events_SetBiasInitiate(ByVal chan As Short, ByRef Bias As Single) Handles QST2001Events.SetBiasInitiate
        ' For an owned channel in current-sense mode, the requested bias is passed to the pulser
        ' through SetVBias.
        If curHDW.CurrentSenseMode And isMyChannel(chan) Then
            curHDW.SetVBias(Bias, 1)
        End If

    End Sub

    Private Function isMyChannel(ByVal ch As Short) As Boolean
        isMyChannel = channelLUT(ch) 'true if this pulser "owns" that channel
    End Function

    Public Sub ConnectHead(ByRef doconnect As Byte)

        If doconnect > 0 Then
            ' Both branches leave TestMode at FOR_HEAD_ON_DISK. On connect, the head is marked
            ' connected before the current-sense offsets are calibrated.
            If curHDW.TestMode <> TestMode_e.FOR_HEAD_ON_DISK Then curHDW.TestMode = TestMode_e.FOR_HEAD_ON_DISK

            If curHDW.CurrentSenseMode Then
                curHDW.HeadConnected = True
                curHDW.AutoCalIsenseOffsets(curHDW.AutoCalBias)
            End If
        Else
            If curHDW.CurrentSenseMode Then
                curHDW.HeadConnected = False
            End If
            If curHDW.TestMode <> TestMode_e.FOR_HEAD_ON_DISK Then curHDW.TestMode = TestMode_e.FOR_HEAD_ON_DISK
        End If

    End Sub


    Public Sub SetupOpenClose(ByVal DoOpen As Boolean)
        If DoOpen Then
            ' Assigning a WithEvents field hooks its Handles methods, and assigning Nothing
            ' unhooks them.
            QST2001Events = curHDW.QST.QSTHardware
        Else
            QST2001Events = Nothing
        End If
    End Sub

    Public Sub Terminate()
        Dispose()
    End Sub


    Public Sub New()
        GetAppDataPath()
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose or Terminate calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Notifier.Clear()
                If objFrmPulserDiag IsNot Nothing Then
                    objFrmPulserDiag.DeviceObj = Nothing
                    objFrmPulserDiag.Close()
                End If
                If objFrmUser IsNot Nothing Then
                    objFrmUser.DeviceObj = Nothing
                    objFrmUser.Close()
                End If
                ' The device's Root and QST references are cleared before curHDW itself is
                ' released.
                If curHDW IsNot Nothing Then
                    curHDW.Root = Nothing
                    curHDW.QST = Nothing
                End If
                curHDW = Nothing
            End If

            QST2001Events = Nothing
        End If

        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Property NetHostCallBack() As Object
        Get
            Return _NetHostCallBack
        End Get
        Set(ByVal value As Object)
            ' Only stored and returned here; nothing else in this class reads it.
            _NetHostCallBack = value
        End Set
    End Property
End Class
