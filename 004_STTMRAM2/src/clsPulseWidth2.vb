' Declares a test type deriving from clsQSTTestNET whose overrides all have empty bodies. RunTest
' and the database and result-clearing methods return without acting, and CheckRecords returns
' Nothing. Each read-only property yields its type's default, so TestID is Nothing, the numeric
' properties are 0 and the Boolean ones are False.
Imports Quasi97

Public Class clsPulseWidth2
    Inherits clsQSTTestNET

    Public Overrides ReadOnly Property TestID() As String
        Get
        End Get
    End Property

    Public Overrides Sub RunTest()

    End Sub

    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)

    End Sub

    Public Overrides Sub StoreParameters()

    End Sub

    Public Overrides Sub RestoreParameters()

    End Sub

    Public Overrides Sub RemoveRecord()

    End Sub

    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)

    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)

    End Function

    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
        End Get
    End Property

    ''' <summary>
    ''' With no Return, ContainsGraph yields 0, which is False under the -1/0 convention the sibling
    ''' test uses.
    ''' </summary>
    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
        End Get
    End Property
End Class
