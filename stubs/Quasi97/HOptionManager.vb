' Stand-in for the host program (Quasi97), written from its callers: the hardware options of the
' tester. AddModule creates an option class by its ProgID (its full name, any case) from the
' assemblies in the folder of this assembly, initialises it as the host does and keeps it.
Imports System.IO
Imports System.Reflection

Public Class HOptionManager
    Private ReadOnly host As Application
    Private ReadOnly modules As New List(Of clsHardwareOption)

    Friend Sub New(ByVal owner As Application)
        host = owner
    End Sub

    ''' <summary>Every configured option, in the order added.</summary>
    Public ReadOnly Property Options As IList(Of clsHardwareOption)
        Get
            Return modules.AsReadOnly()
        End Get
    End Property

    ''' <summary>
    ''' Adds an option: channels "0", "0,1" or "*" (any), address = what the option's Initialize3
    ''' gets first (a pulser takes its board serial there). An option that cannot be created stays
    ''' configured with GetHandle Nothing, and the host says so.
    ''' </summary>
    Public Sub AddModule(ByVal progID As String, ByVal channels As String, ByVal func As String, ByVal address As String)
        Dim opt As New clsHardwareOption(progID, channels, func, address)
        modules.Add(opt)
        Try
            Dim t As Type = FindType(progID)
            If t Is Nothing Then Throw New TypeLoadException("class " & progID & " was not found beside the host")
            Dim o As Object = Activator.CreateInstance(t)
            opt.handle = o
            o.Initialize3(address, host)
            ' The option takes its channels once Initialize3 has made its hardware object.
            Dim chans() As Short = opt.ChannelList
            If chans.Length > 0 AndAlso t.GetMethod("SetChannels") IsNot Nothing Then o.SetChannels(chans)
            ' Bit 16 of EventInterests asks for the setup open/close events; the setup opens now.
            If (CInt(o.EventInterests) And 16) <> 0 Then o.SetupOpenClose(True)
        Catch ex As Exception
            Dim e As Exception = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
            host.UserMsgBox("Hardware option " & func & " (" & progID & "): " & e.Message, MsgBoxStyle.OkOnly, "Quasi97", 0)
        End Try
    End Sub

    Public Function GetPointerByFunction(ByVal func As String) As clsHardwareOption
        Return modules.FirstOrDefault(Function(m) String.Equals(m.FunctionName, func, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetAddInsbyFunction(ByVal func As String) As List(Of clsHardwareOption)
        Return modules.Where(Function(m) String.Equals(m.FunctionName, func, StringComparison.OrdinalIgnoreCase)).ToList()
    End Function

    ''' <summary>The options of a function, ordered by their channel, into a (1-based) Collection.</summary>
    Public Sub GetAddInsByChannel(ByVal func As String, ByRef opts As Collection)
        opts = New Collection
        For Each m In GetAddInsbyFunction(func).OrderBy(Function(x) If(x.ChannelList.Length > 0, x.ChannelList(0), Short.MaxValue))
            opts.Add(m)
        Next
    End Sub

    Private Shared Function FindType(ByVal progID As String) As Type
        Dim folder As String = Path.GetDirectoryName(GetType(HOptionManager).Assembly.Location)
        For Each f In Directory.GetFiles(folder, "*.dll").Concat(Directory.GetFiles(folder, "*.exe"))
            Dim name As String = Path.GetFileNameWithoutExtension(f)
            If progID.StartsWith(name & ".", StringComparison.OrdinalIgnoreCase) Then
                Dim t As Type = Assembly.LoadFrom(f).GetType(progID, False, True)
                If t IsNot Nothing Then Return t
            End If
        Next
        Return AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(progID, False, True)).FirstOrDefault(Function(t) t IsNot Nothing)
    End Function
End Class

''' <summary>One configured hardware option; GetHandle is the option object itself.</summary>
Public Class clsHardwareOption
    Public ReadOnly Property ProgID As String
    Public ReadOnly Property Channels As String
    Public ReadOnly Property FunctionName As String
    Public ReadOnly Property Address As String
    Friend handle As Object

    Public ReadOnly Property GetHandle As Object
        Get
            Return handle
        End Get
    End Property

    Friend Sub New(ByVal progID As String, ByVal channels As String, ByVal func As String, ByVal address As String)
        Me.ProgID = progID : Me.Channels = channels : FunctionName = func : Me.Address = address
    End Sub

    ''' <summary>The channel numbers of Channels ("*" or "" give none).</summary>
    Public ReadOnly Property ChannelList As Short()
        Get
            Return Channels.Split({","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries).Where(Function(s) IsNumeric(s)).Select(Function(s) CShort(s)).ToArray()
        End Get
    End Property
End Class
