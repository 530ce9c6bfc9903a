' Plain data holder for one failure criterion: test and result names, plot and stop flags, a delta
' and its direction, a -10000 to 10000 limit window and a result statistic.
Imports Quasi97

Public Class FailOnParam
    Public Enum eDeltaDir As Byte
        ABS = 0
        POS = 1
        NEG = 2
    End Enum

    Public Property eTest As String = ""
    Public Property eResult As String = ""
    Public Property ePlot As Boolean = True
    Public Property eStop As Boolean = False
    Public Property eDelta As Single = 0
    Public Property eMax As Single = 10000
    Public Property eMin As Single = -10000
    Public Property eStat As Result.ResultStats = CType(1, Result.ResultStats)
    Public Property DeltaDir As eDeltaDir = eDeltaDir.ABS
    Public TName As String = ""
    Public TSetup As Short = 0


End Class
