''' <summary>
''' Exposes a fixed set of host-facing members. Most report constant success values or do nothing.
''' The two show methods bring up the shared fit form, and construction runs modMain.Main.
''' </summary>
Public Class clsHOption
    ''' <summary>
    ''' Holds registered objects without duplicates. Nothing in this class calls them.
    ''' </summary>
    Private Notifier As New List(Of Object)

    Public Sub AddNotifier(ByRef n As Object)
        ' Adding an object already in the list is ignored, so each object appears once.
        If Notifier.Contains(n) Then Exit Sub
        Notifier.Add(n)
    End Sub

    Public Sub RemoveNotifier(ByRef n As Object)
        ' Removing an object that is not registered leaves the list unchanged.
        Notifier.Remove(n)
    End Sub

    Public WriteOnly Property NetHostCallBack() As Object
        Set(value As Object)
            ' do nothing
        End Set
    End Property

    Public ReadOnly Property Present() As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property EventInterests() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Function GetUserControlClass() As String
        Return ""
    End Function
    Public Sub ShowDiagnostics()
        ' A closed form is disposed and cannot be shown again, so a new frmFit replaces the shared
        ' reference before Show.
        If (gFrmFit.IsDisposed) Then
            gFrmFit = New frmFit
        End If
        gFrmFit.Show()
    End Sub
    Public Sub ShowUserMenu()
        If (gFrmFit.IsDisposed) Then
            gFrmFit = New frmFit
        End If
        gFrmFit.Show()
    End Sub
    Public Sub Initialize3(ByRef currentapp As String, ByRef qs As Object)
    End Sub

    Public Sub Initialize(Optional ByRef currentapp As String = "")
        Initialize3(currentapp, Nothing)
    End Sub

    Public Sub DetectAllNew(ByRef DevAr() As String)
        ' This leaves DevAr with two elements, indices 0 and 1, both Nothing.
        ReDim DevAr(1)
    End Sub
    Public Function ID() As String
        ID = "FitUtilityLib.clsHOption"
    End Function
    Public Function CheckHealth(ByRef usrDescr As String, ByRef PartLoadedState As Byte) As Short
        Return 0
    End Function
    Public Function Recover(ByRef usrDescr As String) As Short
        Return 0
    End Function
    Public Function Status() As Short
        Dim Stat As Short = 0
        Return Stat
    End Function

    Public Sub NotifyOptionsUpdated()
    End Sub
    Public Sub StartStop(ByRef doStart As Boolean)

    End Sub
    Public Sub ConnectHead(ByRef doconnect As Byte)

    End Sub
    Public Sub SetupOpenClose(ByVal DoOpen As Boolean)

    End Sub

    Public Sub New()
        ' Each new instance runs modMain.Main again.
        modMain.Main()
    End Sub
End Class
