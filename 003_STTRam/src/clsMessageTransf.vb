' Exposed to COM through a dual interface, it turns string-named calls to DoEvent into typed
' events; Message and Progress discard writes and read back empty and zero.
Imports System.Runtime.InteropServices
<ComVisible(True)> <ClassInterface(ClassInterfaceType.AutoDual)> Public Class clsMessageTransf

    Public Event SuspendFlag(ByRef srcobj As Object, v As Boolean)
    '*********************************************************************************************
    Property Message() As String

        Get
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    Property Progress() As Single

        Get
            Return 0
        End Get
        Set(value As Single)
        End Set
    End Property

    Sub DoEvent(ByRef srcobj As Object, ByRef eventtype As String, ParamArray p() As Object)

        Select Case eventtype

            ' Other event names are ignored; here p(0) must exist and convert to Boolean, or an
            ' exception reaches the caller.
            Case "SuspendFlag"
                RaiseEvent SuspendFlag(srcobj, CBool(p(0)))
        End Select


    End Sub
    '*********************************************************************************************
End Class
