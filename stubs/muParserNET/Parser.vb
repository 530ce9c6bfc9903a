' Stand-in for the expression parser library (muParserNET), written from its callers (003
' modParser.InitParser): the parser keeps the separators, operators and functions defined on it.
' Nothing evaluates expressions with it.

''' <summary>A binary operator: the value of v1 op v2.</summary>
Public Delegate Function BinaryOperatorDelegate(ByVal v1 As Double, ByVal v2 As Double) As Double
''' <summary>A function of one argument.</summary>
Public Delegate Function Fun1Delegate(ByVal v1 As Double) As Double

Public Class Parser
    Public ReadOnly Property ThousandsSep As Char
    Public ReadOnly Property DecSep As Char = "."c
    Public ReadOnly Property ArgSep As Char = ","c
    ''' <summary>The operators defined on this parser with their priority, by name.</summary>
    Public ReadOnly Property Operators As New Dictionary(Of String, KeyValuePair(Of BinaryOperatorDelegate, Integer))
    ''' <summary>The functions defined on this parser, by name.</summary>
    Public ReadOnly Property Functions As New Dictionary(Of String, Fun1Delegate)

    Public Sub SetThousandsSep(ByVal sep As Char)
        _ThousandsSep = sep
    End Sub

    Public Sub SetDecSep(ByVal sep As Char)
        _DecSep = sep
    End Sub

    Public Sub SetArgSep(ByVal sep As Char)
        _ArgSep = sep
    End Sub

    Public Sub DefineOprt(ByVal name As String, ByVal func As BinaryOperatorDelegate, ByVal priority As Integer)
        Operators(name) = New KeyValuePair(Of BinaryOperatorDelegate, Integer)(func, priority)
    End Sub

    Public Sub DefineFun(ByVal name As String, ByVal func As Fun1Delegate)
        Functions(name) = func
    End Sub
End Class
