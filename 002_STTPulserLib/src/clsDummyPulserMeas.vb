' Stands in for pulser measurement hardware: every member of the measurement interface is
' satisfied without touching a device. Writable properties either keep the written value or
' discard it, read-only values are fixed constants, and the calibration and result methods hand
' back zeroed or neutral data. The bias setter and getter share one field, so a bias read returns
' whatever was last set. Assigning the application object also records whether the application
' reports a pulser splitter.
Imports Quasi97
Public Class clsDummyPulserMeas
    Implements iQSTPulserMeas
    Private m_qst As Quasi97.Application = Nothing
    Private m_isMultiPulsers As Boolean
    Public Property QST() As Quasi97.Application
        Get
            Return m_qst
        End Get
        Set(ByVal value As Quasi97.Application)
            m_qst = value
            ' The new value must not be Nothing, because the splitter flag is read from it as soon
            ' as it is assigned.
            m_isMultiPulsers = m_qst.Barx2G3Parameters.PulserSplitterPresent()
        End Set
    End Property

#Region " iQSTPulserMeas"

    Dim m_compThres As Single = 0
    ''' <summary>
    ''' compIDX is ignored, so one threshold is shared by every comparator index; writing 0.5
    ''' through index 1 makes index 0 read 0.5 as well.
    ''' </summary>
    Public Overridable Property ComparatorThreshold(ByVal compIDX As Int16) As Single
        Get
            Return m_compThres
        End Get
        Set(ByVal Value As Single)
            m_compThres = Value
        End Set
    End Property

    Private m_senseMode As Boolean = False
    Public Overridable Property CurrentSenseMode() As Boolean Implements iQSTPulserMeas.CurrentSenseMode
        Get
            Return m_senseMode
        End Get
        Set(ByVal Value As Boolean)
            m_senseMode = Value
        End Set
    End Property
    Private m_incRange As Short = 0
    Public Overridable Property IncreasedRange() As Short Implements iQSTPulserMeas.IncreasedRange
        Get
            Return m_incRange
        End Get
        Set(ByVal Value As Short)
            m_incRange = Value
        End Set
    End Property

    ''' <summary>
    ''' The fixed range runs from -10000 to 10000, but SetVBias does not clamp its input to it.
    ''' </summary>
    Public Overridable ReadOnly Property MaxVBias() As Single Implements iQSTPulserMeas.MaxVBias
        Get
            Return 10000
        End Get
    End Property

    Public Overridable ReadOnly Property MeasChannel() As Short Implements iQSTPulserMeas.MeasChannel
        Get
            Return 0
        End Get
    End Property

    Public Overridable ReadOnly Property MinVBias() As Single Implements iQSTPulserMeas.MinVBias
        Get
            Return -10000
        End Get
    End Property

    ''' <summary>
    ''' The setter discards its input, so this always reads 0; OpampVDepCoef and QstBOffset behave
    ''' the same way.
    ''' </summary>
    Public Overridable Property OpampVAdjCoef() As Single Implements iQSTPulserMeas.OpampVAdjCoef
        Get
            Return 0
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property

    Public Overridable Property OpampVDepCoef() As Single Implements iQSTPulserMeas.OpampVDepCoef
        Get
            Return 0
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property

    Public Overridable ReadOnly Property PulserBiasOffset() As String Implements iQSTPulserMeas.PulserBiasOffset
        Get
            Return "0"
        End Get
    End Property

    Public Overridable Property QstBOffset() As Double Implements iQSTPulserMeas.QstBOffset
        Get
            Return 0
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

    ''' <summary>
    ''' Writes are dropped, so RRef always reads 1.
    ''' </summary>
    Public Overridable Property RRef() As Double Implements iQSTPulserMeas.RRef
        Get
            Return 1
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

    ''' <summary>
    ''' Both counters are zeroed through ByRef, overwriting whatever the caller passed in.
    ''' </summary>
    Public Overridable Sub LoadTransitionCounters(ByRef PosTrans As Integer, ByRef NegTrans As Integer) Implements iQSTPulserMeas.LoadTransitionCounters
        PosTrans = 0
        NegTrans = 0
    End Sub

    Public Overridable Function AutoCalBias() As Double() Implements iQSTPulserMeas.AutoCalBias
        ' New Double(0) creates a one-element array whose only entry is 0.0.
        Return New Double(0) {}
    End Function

    ''' <summary>
    ''' Bvals is left untouched and success is reported.
    ''' </summary>
    Public Overridable Function AutoCalIsenseOffsets(ByRef Bvals() As Double) As Boolean Implements iQSTPulserMeas.AutoCalIsenseOffsets
        Return True
    End Function

    Public Overridable Function Comparator() As Short Implements iQSTPulserMeas.Comparator
        Return 0
    End Function

    Private m_lastVBias As Single = 0
    Public Overridable Function GetVBias() As Single Implements iQSTPulserMeas.GetVBias
        Return m_lastVBias
    End Function

    Public Overridable Function LoadTestResults(ByRef ResultAr(,) As Integer) As Short Implements iQSTPulserMeas.LoadTestResults
        ' ReDim replaces the caller's array with a 1x1 array of zero, and no results are reported.
        ReDim ResultAr(0, 0)
        Return 0
    End Function


    Public Overridable Function ROut() As Double Implements iQSTPulserMeas.ROut
        Return 0
    End Function

    ''' <summary>
    ''' avgof is ignored and the value is stored unchanged, so SetVBias(2.5) makes GetVBias return
    ''' 2.5; before any set, GetVBias returns 0.
    ''' </summary>
    Public Overridable Function SetVBias(ByRef value As Single, Optional ByRef avgof As Short = 1) As Single Implements iQSTPulserMeas.SetVBias
        m_lastVBias = value
        Return m_lastVBias
    End Function

#End Region

    
End Class
