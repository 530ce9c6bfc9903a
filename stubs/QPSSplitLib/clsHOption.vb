' Stand-in for the splitter library (QPSSplitLib), written from its callers (003/004
' Application.InitSplitter and the start examples/HostRun): the hardware option the host adds as
' "QPS Splitter". Initialize3 makes the splitter's hardware object on the host it is given.

Public Class clsHOption
    Private ReadOnly notifiers As New List(Of Object)
    Private curHDW As clsHardware

    ''' <summary>The host creates the option and hands it its address and itself.</summary>
    Public Sub Initialize3(ByVal address As String, ByRef q As Object)
        curHDW = New clsHardware(TryCast(q, Quasi97.Application))
        curHDW.Initialize(False, address)
    End Sub

    ''' <summary>The splitter (field and angles) this option drives.</summary>
    Public Function Hardware() As clsHardware
        Return curHDW
    End Function

    Public Sub AddNotifier(ByRef notobj As Object)
        If Not notifiers.Contains(notobj) Then notifiers.Add(notobj)
    End Sub

    Public Sub RemoveNotifier(ByRef notobj As Object)
        notifiers.Remove(notobj)
    End Sub

    ''' <summary>The host events the option asks for: none.</summary>
    Public ReadOnly Property EventInterests As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>Bit 1 set: the splitter is missing.</summary>
    Public Function Status() As Short
        Return CShort(If(curHDW IsNot Nothing AndAlso curHDW.Present, 0, 1))
    End Function
End Class
