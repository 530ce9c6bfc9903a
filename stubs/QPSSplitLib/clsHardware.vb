' Stand-in for the splitter library (QPSSplitLib), written from its callers (003/004 tests): the
' splitter that drives the field. The field goes to the host's field (QSTHardware.SetField/
' GetField, channel 0), so the simulated tester's cell sees it; the angles, static fields and axis
' selections of its two outputs are kept and given back.

Public Class clsHardware
    Private ReadOnly host As Quasi97.Application
    Private ReadOnly angles(1) As Single
    Private ReadOnly staticFields(1) As Single
    Private ReadOnly axes(1) As Short

    ''' <summary>The largest field the splitter gives in any direction (Oe).</summary>
    Public Property MaxField360 As Single = 1000
    ''' <summary>True once the splitter is connected to its host.</summary>
    Public ReadOnly Property Present As Boolean
    ''' <summary>The address the option was configured with.</summary>
    Public ReadOnly Property Address As String

    Public Sub New(ByVal q As Quasi97.Application)
        host = q
    End Sub

    ''' <summary>Connects the splitter (at address) to the host.</summary>
    Public Sub Initialize(ByVal simulated As Boolean, ByVal address As String)
        _Address = address
        _Present = host IsNot Nothing
    End Sub

    Public Function GetField() As Single
        Return host.QSTHardware.GetField(0)
    End Function

    Public Sub SetField(ByVal field As Single)
        host.QSTHardware.SetField(0, field)
    End Sub

    Public Sub GetFieldAngle(ByRef angle0 As Single, ByRef angle1 As Single)
        angle0 = angles(0) : angle1 = angles(1)
    End Sub

    Public Sub SetFieldAngle(ByVal angle0 As Single, ByVal angle1 As Single)
        angles(0) = angle0 : angles(1) = angle1
    End Sub

    ''' <summary>Sets the angle of output ch and the field.</summary>
    Public Sub SetFieldandAngle(ByVal field As Single, ByVal angle As Single, ByVal ch As Short)
        angles(ch) = angle
        SetField(field)
    End Sub

    Public Property StaticField(ByVal ch As Short) As Single
        Get
            Return staticFields(ch)
        End Get
        Set(ByVal value As Single)
            staticFields(ch) = value
        End Set
    End Property

    Public Property AxisControl(ByVal ch As Short) As Short
        Get
            Return axes(ch)
        End Get
        Set(ByVal value As Short)
            axes(ch) = value
        End Set
    End Property
End Class
