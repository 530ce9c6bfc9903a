Option Explicit On

Imports QPSSplitLib.clsHardware
Imports Quasi97.Office

Module modMain

    ''' <summary>
    ''' Bit flags; each value is a distinct power of two so they can be combined with Or.
    ''' </summary>
    Public Enum TestFeatures As UInt32
        SweepEnab = 1
        SweepBiasEnab = 2
        SweepRegistersEnab = 4
        StaticHeadCapable = 8
        AdaptiveParameters = 16
        parametersregistered = 32
        localAbort = 64
        SingleThread = 128
    End Enum

    Public Enum StressMode As Byte
        strStoreParams = 1
        strrestoreparams = 2
        strRunStress = 3
    End Enum

    ' Warning handling flags
    Public Enum ValidateOptions As Byte
        enormal
        eQuiet
        eSkip
    End Enum

    Public Enum PulserModes As Byte
        eReset
        eStatic
        eSAW
        e2Phase
        e4Phase
        ''' <summary>
        ''' Values 5 and 6 are unused; eRampTest is 8 and e6PhaseTest is 9.
        ''' </summary>
        e4PhaseTest = 7
        eRampTest
        e6PhaseTest
    End Enum

    Enum eDACCHAN
        dfh0
        dfh1

        elg0
        elg1

        ''' <summary>
        ''' RD0 is 6 and RD1 is 7; 4 and 5 are unused.
        ''' </summary>
        RD0 = 6
        RD1
    End Enum


    Public gForceShowErrors As Boolean

    Public VividColors(7) As Color
    Public LicenseProblemAbort As Boolean

    Public Const OPERATOR_Renamed As Short = 0
    Public Const ENGINEER As Short = 1

    Const ErrModID As String = "modMain: "


    Public Sub OpenTestMenus()
        'Open Test menus for hidden tests (qp session is done during object instantiation)
        Try
            Dim prevTest = qst.GetMainModNew.CurTestNet
            With qst.QuasiParameters
                Dim i As Integer
                For i = 0 To GUITestKeys.Count - 1 'only hidden tests need to be activated here
                    ' Only .NET tests that have no control on the form are made current once, so
                    ' they initialise; the previous test is restored afterwards.
                    If Not .TestControls.ContainsKey(GUITestKeys(i)) AndAlso
                        .TestListLegacy(GUITestKeys(i)).NETOBJ Then
                        'this is cheap parts way of doing initialization of tests not containing GUI probably using Testcontrol instead
                        qst.GetMainModNew.CurTestNet = .TestListLegacy(GUITestKeys(i)).TestPtr 'this line is new tst
                    End If
                Next
            End With
            ' Lets queued UI messages run while the hidden tests are current, before the previous
            ' test is restored.
            System.Windows.Forms.Application.DoEvents()
            qst.GetMainModNew.CurTestNet = prevTest
        Catch ex As Exception
            ExceptionHandler("OpenTestMenus", ex, ErrModID)
        End Try
    End Sub

    Public Function gUserMSGBox(ByRef Prompt As String,
                                Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        ' Operators (security level 0) get no message unless gForceShowErrors is set, and the
        ' result stays Ok, so a Yes/No prompt reads as Ok for them.
        Dim LocalUse As Boolean = False
        gUserMSGBox = MsgBoxResult.Ok
        If qst IsNot Nothing Then LocalUse = (qst.QuasiParameters.SecurityLevel() = OPERATOR_Renamed) And Not gForceShowErrors
        If Not LocalUse Then
            If qst Is Nothing Then 'normally shouldnt happen
                gUserMSGBox = MsgBox(Prompt, style, appTitle)
            Else
                gUserMSGBox = qst.UserMsgBox(Prompt, style, appTitle, 0)
            End If
        End If
    End Function

    Public AppDataPath As String

    Public Const Manufacturer = "Example Instruments Ltd"

    ''' <summary>
    ''' AppDataPath stays Nothing until this is called.
    ''' </summary>
    Public Sub GetAppDataPath()
        Dim path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        path += "\" & Manufacturer & "\" & "Quasi97"
        AppDataPath = path
    End Sub

    Public Sub ExceptionHandler(FuncName As String, ex As Exception, ErrSource As String)
        ' This should be called ErrorHandler
        If qst IsNot Nothing Then
            qst.UserMsgBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, 0, ex.Source, 0)
        Else
            MsgBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, MsgBoxStyle.OkOnly, ex.Source)

        End If
    End Sub

    Public ValidateInProgress As Boolean
    ' This function validates a data item to ensure that it falls within a given range.
    Public Function ValidateItem(Of T As IComparable)(ByRef item As T, Min As T, max As T,
Optional label As String = "") As Boolean

        Dim stMessage As String

        Try
            ValidateInProgress = True
            stMessage = label & " is out of range: " & Min.ToString & " <= " & item.ToString & " >= " & max.ToString

            ' default valid
            ValidateItem = True

            If item.CompareTo(Min) < 0 Or item.CompareTo(max) > 0 Then
                ' The item does not fall within the given range.So, take action based
                ' on the warning handling option.
                Select Case GValidateOption
                    Case ValidateOptions.enormal
                        ' Display a warning message to the user and let the user
                        ' decide what action to take.
                        ValidateItem = False ' Assume an invalid value until the user changes it.
                        gUserMSGBox(stMessage, MsgBoxStyle.SystemModal)
                    Case ValidateOptions.eQuiet
                        ' Handle the warning quietly.
                        If Val(item) < Val(Min) Then item = Min
                        If Val(item) > Val(max) Then item = max
                        ValidateItem = True 'this value is valid because it has been forced to be valid. Don't ask user to check the value
                    Case ValidateOptions.eSkip
                        ValidateItem = True ' Valid until checked by the caller no value is set
                End Select
            End If
        Catch ex As Exception
            ExceptionHandler("ValidateItem", ex, ErrModID)
            ValidateItem = False
        End Try

        ' Reached even after a caught exception, so the flag is always cleared on return.
        ValidateInProgress = False
    End Function

    ''' <summary>
    ''' Not initialised, so it starts as enormal (0) and out-of-range values prompt the user.
    ''' </summary>
    Public GValidateOption As ValidateOptions

    ' Array of GUI tests. Once the GUI test is added to the form in the design environment,
    ' add the associated test key to this array.


    Public PSPresent As Boolean
    Public PulserPresent As Boolean

    Public QPSSplit As QPSSplitLib.clsHardware
    Public Pulsers() As STTPulserLib.clsPulser


    Public IsMultiPulsers As Boolean

    ' Mix modes

    Public Const MR1 As Short = 0
    Public Const MR2 As Short = 1
    Public Const MR1MR2 As Short = 2

    Public GUITestKeys As New List(Of String)

    Public qst As Quasi97.Application


    '____________________________________________________________________________________________________
    Public appTitle As String = "STTMRAM2"

    Public WriteOnly Property QSTProgress(t As Object) As Single
        Set(Value As Single)
            qst.QstStatus.ProgressDual(t) = Value
        End Set
    End Property
    Public WriteOnly Property QSTStat As String
        Set(value As String)
            qst.QstStatus.Message = value
        End Set
    End Property

    ' sets Iamp's bounds to the range expresed in uA
    Public Sub GCurrentSenseMode(ByRef doCurrentSense As Boolean)
        Dim np As Short, biasuAmpL As Single
        Try

            For np = 0 To UBound(Pulsers)
                If Pulsers(np) IsNot Nothing Then
                    ' Bias is read before the mode switch and written back after, so the bias
                    ' value survives the change. Empty pulser slots are skipped.
                    biasuAmpL = qst.QSTHardware.GetReadBias(np)
                    Pulsers(np).CurrentSenseMode = doCurrentSense
                    qst.QSTHardware.SetBias(np, biasuAmpL)
                End If
            Next np
        Catch ex As Exception
            ExceptionHandler("GcurrentSenseMode", ex, ErrModID)
        End Try
    End Sub

    Public Function MeasureQSTIBias(ByRef Avg As Short, Optional ByRef ch As Short = -1) As Single
        'measures Iamp (in mA) or Vamp (in Volts) depending upon if in currentsensemode (TRUE/FALSE)
        Try
            ' ch is ByRef, so a caller's variable holding a negative value is overwritten with the
            ' chosen channel.
            If ch < 0 Then ch = (qst.QSTHardware.MRChannel Mod 2)
            Dim HResult As Single = qst.QSTHardware.HReadLoGain(ch, Avg, 0)
            ' Offset is divided by 1000 before subtraction. Example: HResult 0.5, QstBOffset 100,
            ' RRef 200 gives 1000 * (0.5 - 0.1) / 200 = 2.
            MeasureQSTIBias = (1000 * (HResult - Pulsers(ch).QstBOffset / 1000)) / Pulsers(ch).RRef
            ' Never returns exactly zero from a reading, so MeasureQSTRes can divide by it. The
            ' error path still returns 0.
            If MeasureQSTIBias = 0 Then MeasureQSTIBias = 0.000001
        Catch ex As Exception
            ExceptionHandler("MeasureQSTIBias", ex, ErrModID)
            MeasureQSTIBias = 0
        End Try
    End Function


    ''' <summary>
    ''' measureQSTRes
    ''' </summary>
    Public Function MeasureQSTRes(ByVal Avg As Short, Optional CurChan As Short = 0,
                                  Optional Channel As Application.Channels = Application.Channels.RD) As Single
        'measures the Resistance of qst as a function of Gain setting
        'presently calibrated for rh(1mV - 5mV), rsw rh sweet - 2600mV
        Dim IBias As Single

        Try
            If Channel = Application.Channels.RD Then
                ' Pulsers are indexed by CurChan Mod 2, so channels 2 and 3 use the same pulsers
                ' as 0 and 1.
                If Pulsers(CurChan Mod 2).CurrentSenseMode Then
                    'Must be the bias on the head - bias set by the pulser not by the QST, so it may not be on this channel
                    'this only applies to legacy heads as rsw measurements do not use Iamp
                    MeasureQSTRes = qst.QSTHardware.GetBias(CurChan) / MeasureQSTIBias(Avg, CurChan) - Pulsers(CurChan Mod 2).ROut
                Else
                    MeasureQSTRes = qst.QSTHardware.HReadRes(CurChan, Avg, qst.QSTHardware.GetBias(CurChan) * 0.001)
                End If
            Else
                If Channel = Application.Channels.aux Then
                    ' Relies on dfh0/dfh1 being 0/1 and elg0/elg1 being 2/3; a CurChan above 1
                    ' reads the next group's bias.
                    IBias = qst.Barx2G3Parameters.AuxBias(eDACCHAN.dfh0 + CurChan) 'add GDACCH0aux0(dfh0, dfh1)
                Else
                    IBias = qst.Barx2G3Parameters.AuxBias(eDACCHAN.elg0 + CurChan) 'add GDACCH0aux0(dfh0, dfh1)
                End If

                ' Single division: an IBias of zero yields Infinity or NaN, not an exception, so
                ' -1 is not returned then.
                MeasureQSTRes = 1000 * qst.QSTHardware.HReadLoGain(CurChan, Avg) / IBias
            End If
        Catch ex As Exception
            ExceptionHandler("MeasureQSTRes", ex, ErrModID)
            MeasureQSTRes = -1
        End Try
    End Function


    Public Sub InitDefaultTestForm(ByVal genForm As Quasi97.ucGenericTestForm, ByVal OwnTest As Quasi97.clsQSTTestNET,
                             Optional ByRef paramMenu As Panel = Nothing)

        'initialize the splitter containers etc
        If (paramMenu IsNot Nothing) Then
            With genForm.pnlParamResult.Panel1
                'v4.5.03
                While (.Controls.Count > 0)
                    ' Clears Panel1 so only paramMenu remains in it.
                    .Controls.RemoveAt(0)
                End While
                genForm.Controls.Remove(paramMenu)
                .Controls.Add(paramMenu)
                genForm.pnlMain.Dock = DockStyle.Fill
                ' Sizes the panels to fit the menu. Example: pnlMain width 1000, AutoScrollMinSize
                ' width 300, margin width 10 gives a splitter distance of 690.
                genForm.pnlParamResult.SplitterDistance = paramMenu.AutoScrollMinSize.Height + paramMenu.Margin.Size.Height

                genForm.pnlMain.SplitterDistance = genForm.pnlMain.Width - (paramMenu.AutoScrollMinSize.Width + paramMenu.Margin.Size.Width)

                paramMenu.Dock = DockStyle.Fill
                .AutoScroll = True

            End With
        Else
            ' Without a panel, parameters are shown in the grid instead.
            genForm.grdTestParam.DataSource = OwnTest.colParameters
        End If
    End Sub

    ''' This function returns the characters up to (but not including) the first underscore 
    ''' encountered in a given string. In addition, the function removes the 
    ''' characters searched from the original string.
    'V1.07
    'This function returns the characters up to (but not including) the first delimiter
    'encountered in a given string. In addition, the function removes the 
    'characters searched from the original string.

    Public Function ParseNext(ByRef sLine As String, ByVal sDelim As String) As String
        Dim P As Integer
        Dim Delim As String
        Dim Key As String
        Dim Remainder As String

        'Get delimiter string of length 1-----------------------
        If sDelim = "" Then
            Delim = " "
        Else
            ' Only the first character of sDelim is used; an empty delimiter means a space.
            ' Example: "a_b_c" with "_" returns "a" and leaves "b_c"; with no delimiter the whole
            ' line is returned and sLine becomes "".
            Delim = Left(sDelim, 1)
        End If

        'Determine position of delimiter-----------------------
        P = InStr(sLine, Delim)

        'Parse next key from line------------------------------
        If P <> 0 Then      'Delimiter found

            'Get key up to delimiter
            Key = Left(sLine, P - 1)

            'Update line
            Remainder = Right(sLine, Len(sLine) - P)

        Else                'Delimiter not found

            'Return the entire line
            Key = sLine

            'Line is empty
            Remainder = ""

        End If

        'Assign resultant line and function return
        sLine = Remainder
        ParseNext = Key

        Return ParseNext

    End Function

#Region "Handle Type cast to/from DB nulls"

    Public Sub AssignNullable(Of T)(p1 As String, ByRef value As T, tt As Type)
        ' "-" is the null marker, matching DisplayNullable, so display and parse round-trip. For a
        ' non-nullable value type, Nothing sets the type's default, such as 0.
        If p1 = "-" Then
            value = Nothing
        Else
            value = CType(CTypeDynamic(p1, tt), T)
        End If
    End Sub
    Public Function DisplayNullable(tt As Object) As String
        If tt IsNot Nothing Then
            Return tt.ToString
        End If
        Return "-"
    End Function
    Public Function NullableToSQLString(v As Object) As String
        ' Returns the bare keyword NULL; other values are returned unquoted.
        If v Is Nothing Then Return "NULL"
        Return v.ToString
    End Function
    Public Function NullableToDB(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        ' Returns the text form of the value, not the typed value.
        Return v.ToString
    End Function

    Public Sub NullableFromDB(Of T)(FromVar As Object, ByRef ToVar As T)
        If IsDBNull(FromVar) Then
            ToVar = Nothing
        Else
            ToVar = CType(CTypeDynamic(FromVar, FromVar.GetType), T)
        End If
    End Sub

#End Region

#Region "Load icons in forms lblShapesUncheck1.Image = Resources.unchecked1"

    Public Sub ovalShape_Paint(sender As Object, e As PaintEventArgs)
        Dim l As Label = DirectCast(sender, Label)

        'Erase background
        e.Graphics.Clear(l.BackColor)
        ' Shrinks by one pixel per side, then moves to the origin. Example: a 20x10 client area
        ' gives an 18x8 outline, and the fill is 16x6 at (1,1), inside the outline.
        Dim r As Rectangle = Rectangle.Inflate(l.ClientRectangle, -1, -1)
        r.X = 0
        r.Y = 0
        'Draw Outline Of The Oval 
        e.Graphics.DrawEllipse(Pens.Black, r)
        Dim b As Brush = New SolidBrush(l.ForeColor)

        ' Fill An Oval With The Label Back Style
        e.Graphics.FillEllipse(b, Rectangle.Inflate(r, -1, -1))
        b.Dispose()
    End Sub

#End Region
End Module
