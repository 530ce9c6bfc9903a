' Runs one DUT current threshold scan on the pulser wired to the active MR channel, surrounded by
' optional preconditioning stress from a clsStress instance, and passes the result to
' normalization, grading, logging and plotting. Parameters are kept in OLE DB rows of the
' STT2_ThreshScan table selected by Setup, and PreCon saves and restores the stress settings
' alongside them. SetDBase must run before RestoreParameters or StoreParameters do anything, since
' both return early without the connection it creates. The constructor creates PreCon, which the
' test, database and parameter methods all call into.
Imports Quasi97
Imports System.Data.OleDb

Public Class clsThreshSweep
    Inherits clsQSTTestNET

    ''' <summary>
    ''' Shared so that one key names the test both through TestID and in the normalization record
    ''' written by RunTest.
    ''' </summary>
    Shared Public SharedTestId As String = "ThreshScan"
    Const ErrModId As String = "clsThreshSweep: "
    Private dbPTR As OleDb.OleDbConnection
    Public PreCon As clsStress

    Protected myTable As String = "STT2_ThreshScan"
    Private myNV As New nvRes
    ''' <summary>
    ''' The field's text becomes the result name: the constructor passes this object to
    ''' RegisterResults, and RunTest adds the threshold under the same string.
    ''' </summary>
    Private Class nvRes
        Public Thresh As String = "DUT current (uA)"
    End Class

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)
        Return GenericCheckRecords(NewDBase, myTable)
    End Function

    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        'Clear result array.
        colResults.Clear()
        Me.RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1 '= True (i.e. not False)
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            Return 119
        End Get
    End Property

    Public Overrides Sub RemoveRecord()
        ' The test's own row is deleted first, then PreCon removes its stress entries, which
        ' SetDBase tied to this test ID and setup.
        GenericRemoveRecord(dbPTR, myTable)
        PreCon.DeleteStressFromDB()
    End Sub

    Public Overrides Sub RestoreParameters()
        ' Without a connection from SetDBase there is nothing to read, so the current property
        ' values stay as they are.
        If dbPTR Is Nothing Then Exit Sub
        Dim bDoSave As Boolean

        Try
            dbPTR.Open()

            Dim myCommand As New OleDbCommand("SELECT * FROM " & myTable & " WHERE Setup=" & Setup)
            myCommand.Connection = dbPTR
            myCommand.ExecuteScalar()
            Dim myReader As OleDb.OleDbDataReader = myCommand.ExecuteReader

            ' Check if there is a record in the table, otherwise add the record with just the ID field

            If myReader.Read = False Then
                myReader.Close()
                Dim AddIDCommand As New OleDb.OleDbCommand("INSERT INTO " & myTable & " (Setup) VALUES (" & Setup & ")", dbPTR)
                AddIDCommand.ExecuteNonQuery()
                myCommand.ExecuteNonQuery()
                myReader = myCommand.ExecuteReader()
                myReader.Read()
            End If

            If Not myReader Is Nothing Then
                ' VBias is Single?, so the column is read through NullableFromDB rather than by a
                ' direct cast.
                NullableFromDB(myReader.Item("VBias"), VBias)
            End If

            ' Stress settings are restored under the same test ID and setup as this row.
            PreCon.RestoreParameters(TestID, Setup)

            If bDoSave Then
                StoreParameters()
            End If
            RaiseRestoreParams()

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ErrModId)
        Finally
            ' The connection is closed on success and failure alike, because opening an already
            ' open OleDbConnection throws on the next call.
            If dbPTR.State = ConnectionState.Open Then
                dbPTR.Close()
            End If
        End Try
    End Sub

    Public Overrides Sub RunTest()
        Dim mySW As New CStopWatchMM
        Dim Pulser As Short, OtherPulser As Short
        Dim Out As New ResultNet
        Dim VBiasSaved(1) As Single
        Dim SenseModeSaved, bPtrStressEnabled As Boolean
        Dim Thresh As Single
        Try
            Dim NA As String = ""

            If qst.OptionsParameters.AutoClearResults Then Me.ClearResults()

            qst.Normalization.GetAdaptParam(TestID, Setup, NA)

            mySW.Reset()
            ' The new result goes in at index 0, the same index that RaiseNewResultsAvailable
            ' announces further down.
            Me.colResults.Insert(0, Out)

            AbortTest = qst.QuasiParameters.AbortTest

            'If requested, run stress before applying parameters.
            bPtrStressEnabled = PreCon.HasEnabledStressItems
            ' Stress phases run in this order: code 1 before the parameters are captured, code 3
            ' right after, and code 2 at the end of the run.
            If bPtrStressEnabled Then PreCon.RunStress(1)
            Out.AddParameters(colParameters)
            'If requested, run stress after applying parameters.
            If bPtrStressEnabled Then PreCon.RunStress(3)

            'Look up IDs of pulsers hooked to narrow DUT.
            Select Case qst.QSTHardware.MRChannel
                ' MRChannel 0 selects pulser 0 and 1 selects pulser 1, with the remaining one
                ' becoming OtherPulser; any other value leaves both at 0.
                Case 0
                    Pulser = 0
                    OtherPulser = 1
                Case 1
                    Pulser = 1
                    OtherPulser = 0
            End Select

            'Set circuit for low-current sense.
            SenseModeSaved = Pulsers(Pulser).CurrentSenseMode
            ' Low-current sense is switched on only when it was off, and it is switched off again
            ' after the scan under the same condition.
            If SenseModeSaved = False Then GCurrentSenseMode(True)

            'Set bias.
            qst.QSTHardware.SetBias(Pulser, CSng(VBias))
            If IsMultiPulsers Then qst.QSTHardware.SetBias(OtherPulser, CSng(VBias))

            'Scan.
            Pulsers(Pulser).ScanThreshold(1, Thresh)

            ' The scan yields a single sample under the registered threshold name, so CalcStats
            ' runs over a cycle count of 1.
            Out.AddResult(myNV.Thresh, Thresh, 1, False)
            Out.CalcStats("Result", 1)
            qst.Normalization.AddResultforRecordNET(SharedTestId, Setup, "", Out)
            qst.GradingParameters.GradeTestNet(Me, 0)

            ' The stopwatch's elapsed time divided by 1000 is passed as the test time.
            Out.AddInfo(Me, mySW.ElapsedTime / 1000, qst.QuasiParameters.CurInfo)
            Me.RaiseNewInfoAvailable()

            Me.RaiseNewResultsAvailable({0})

            ' Results are logged only when the run was not aborted and production mode is off.
            If Not AbortTest And Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If

            'If requested, run stress at end of cycling loop.
            If bPtrStressEnabled Then PreCon.RunStress(2)

            If SenseModeSaved = False Then GCurrentSenseMode(False)
            qst.QSTHardware.SetBias(Pulser, VBiasSaved(Pulser))
            If IsMultiPulsers Then qst.QSTHardware.SetBias(OtherPulser, VBiasSaved(OtherPulser))

        Catch ex As Exception
            ExceptionHandler("RunTest", ex, ErrModId)
        End Try
    End Sub

    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(dbPTR, NewDBase)
        ' PreCon gets its owning test ID and setup before its own SetDBase runs, so the stress
        ' rows it stores are keyed to this test.
        PreCon.OwnerTestID = TestID
        PreCon.OwnerSetupNumber = Setup
        PreCon.SetDBase(NewDBase)
    End Sub

    Public Overrides Sub StoreParameters()
        If dbPTR Is Nothing Then Exit Sub

        Dim DataTable As New DataTable
        ' The command builder derives the UPDATE from this SELECT, and its bracket quote prefix
        ' and suffix escape column names.
        Dim CaDBA As New OleDb.OleDbDataAdapter("SELECT * FROM " & myTable & " WHERE Setup=" & Setup, dbPTR)

        Dim CaDBCB As New OleDb.OleDbCommandBuilder(CaDBA) With {
            .QuotePrefix = "[",
            .QuoteSuffix = "]"}

        Try
            dbPTR.Open()
            CaDBA.UpdateCommand = CaDBCB.GetUpdateCommand()
            ' When Fill returns no rows, an empty row is added so that Rows(0) exists for the
            ' assignments below.
            If CaDBA.Fill(DataTable) = 0 Then DataTable.Rows.Add()

            DataTable.Rows(0).Item("Setup") = Setup
            DataTable.Rows(0).Item("VBias") = NullableToDB(VBias)

        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ErrModId)
        End Try
        ' This is a separate Try, so Update and the stress save are still attempted even if
        ' filling or assigning failed. The Finally block closes the connection in either case.
        Try
            CaDBA.Update(DataTable)
            PreCon.StoreParametersNew(TestID, Setup)

        Catch ex As Exception
            ExceptionHandler("StoreParameters2", ex, ErrModId)
        Finally
            dbPTR.Close()
        End Try
    End Sub

    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestId
        End Get
    End Property

    Public Property VBias() As Single?

    Public Property prePulseAmp() As Single

    Public Property prePulseWidth() As Single

    Public Sub New()

        ' PreCon is created first because RunTest, SetDBase, RemoveRecord and both parameter
        ' methods dereference it.
        PreCon = New clsStress
        With PreCon
            .ID = "PreConditioning"
        End With


        VBias = 0
        prePulseAmp = 0
        prePulseWidth = 0

        Try
            ' AllowNull lets the V Bias parameter be left empty, which matches its Single? type.
            colParameters.Add(New clsTestParam("V Bias (mV)", NameOf(VBias), Me, GetType(Single?)) With {
                        .AllowNull = True})

            colParameters.Add(New clsTestParam("Pre-Pulse amplitude (mV)", NameOf(prePulseAmp), Me, prePulseAmp.GetType))
            colParameters.Add(New clsTestParam("Pre-Pulse width (us)", NameOf(prePulseWidth), Me, prePulseWidth.GetType))

            RegisterResults(myNV)


        Catch ex As Exception
            ExceptionHandler("New", ex, ErrModId)
        End Try
    End Sub

End Class
