''' <summary>
''' Holds the program's shared state and its entry points for data, parameter sets and fitting. Main
''' fills the color table, loads the saved parameter sets and registers the models, and the position
''' of each model in gModels is the fittype index that gCalcFit uses. gCalcFit stores the chosen
''' model in gCurrentModel, which the fitting routines and gPlotCurModel read, so only one fit runs
''' at a time. Messages pass through gUserMsgBox, which also logs them to the form's error list.
''' </summary>
Module modMain

    Private Const ErrModID As String = "modMain: "

    Public AssyTitle As String = "FitUtilityNet"
    Public VividColors(7) As Drawing.Color
    Public gModels As New List(Of iModel)
    Public gParamSets As New List(Of String)
    Public gFrmFit As New frmFit
    Public XData() As Single
    Public YData() As Single
    Public XUnits As String
    Public YUnits As String
    ''' <summary>
    ''' Holds the file number that CalculateMcoef writes derivative rows to, and zero turns the log
    ''' off.
    ''' </summary>
    Public gDebugLogFile As Integer  'nonzero writes logfile for debugging
    Public gPlotEachStep As Boolean
    Public gCurrentModel As iModel
    ''' <summary>
    ''' Pause after each plotted fit step, and Main sets it to 100.
    ''' </summary>
    Public gStepDelaymS As Single
    Public GTimer As New Stopwatch
    Public AllFits As New List(Of clsFit)

    ''' <summary>
    ''' Builds an empty table with Param (string), Guess and Fit columns, each defaulting to 0.
    ''' </summary>
    Public Function InitParamTable() As DataTable
        Dim tmpTbl As New DataTable
        Dim tmpColumns As DataColumnCollection
        Dim Col As DataColumn

        tmpColumns = tmpTbl.Columns
        tmpColumns.Clear()

        Col = tmpColumns.Add("Param", GetType(String))
        Col.DefaultValue = 0
        Col = tmpColumns.Add("Guess", GetType(Double))
        Col.DefaultValue = 0
        Col = tmpColumns.Add("Fit", GetType(Double))
        Col.DefaultValue = 0

        tmpColumns = Nothing
        Return tmpTbl


    End Function
    Public Sub ExceptionHandler(FuncName As String, ex As Exception, ErrSource As String)

        Dim msgstr As String

        msgstr = "[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr
        gUserMsgBox(msgstr, vbOKOnly Or vbInformation, AssyTitle)

    End Sub
    ''' <summary>
    ''' Each line of paramsets.csv in the application folder becomes one gParamSets entry. The list
    ''' is cleared only once the file has been found to exist.
    ''' </summary>
    Public Sub RestoreParamSets()
        Dim infile As Integer
        Dim sInRow As String

        infile = FreeFile()

        Try
            If Not System.IO.File.Exists(My.Application.Info.DirectoryPath() & "\paramsets.csv") Then

                Exit Sub
            End If
            FileOpen(infile, My.Application.Info.DirectoryPath() & "\paramsets.csv", OpenMode.Input)
            gParamSets.Clear()
            Do Until EOF(infile)
                sInRow = LineInput(infile)

                gParamSets.Add(sInRow)

            Loop

        Catch ex As Exception
            ExceptionHandler("RestoreParamSets", ex, ErrModID)

        Finally
            FileClose(infile)
        End Try


    End Sub

    ''' <summary>
    ''' OpenMode.Output replaces the file, writing one entry per line, which is the form
    ''' RestoreParamSets reads back.
    ''' </summary>
    Public Sub StoreParamSets()
        Dim outfile As Integer
        Dim i As Int16

        outfile = FreeFile()

        Try
            FileOpen(outfile, My.Application.Info.DirectoryPath() & "\paramsets.csv", OpenMode.Output)

            For i = 0 To gParamSets.Count - 1
                PrintLine(outfile, gParamSets(i))
            Next i

        Catch ex As Exception
            ExceptionHandler("StoreParamSets", ex, ErrModID)

        Finally
            FileClose(outfile)
        End Try

    End Sub

    Sub Main()

        AllFits.Clear()
        VividColors(0) = Drawing.Color.Blue
        VividColors(1) = Drawing.Color.FromArgb(0, 136, 0)
        VividColors(2) = Drawing.Color.FromArgb(204, 0, 0)
        VividColors(3) = Drawing.Color.FromArgb(238, 136, 0)
        VividColors(4) = Drawing.Color.FromArgb(0, 136, 136)
        VividColors(5) = Drawing.Color.FromArgb(204, 0, 136)
        VividColors(6) = Drawing.Color.FromArgb(15, 255, 0)
        VividColors(7) = Drawing.Color.Black

        gStepDelaymS = 100
        RestoreParamSets()

        ' The order of these Add calls fixes the index that gCalcFit takes as fittype.
        gModels.Add(New clsLinMod)
        gModels.Add(New clsQuadFunc)
        gModels.Add(New clsGauss)
        gModels.Add(New clsGauss2)
        gModels.Add(New clsExp)
        gModels.Add(New clsInverse)
        gModels.Add(New clsDSigmoid)
        gModels.Add(New clsSinSloped)
        gModels.Add(New clsSplineMod)
        gModels.Add(New ClsSharrock)
        gModels.Add(New clsExp2)

    End Sub
    ''' <summary>
    ''' Validates the starting vector, runs at most 100 LM iterations on ArgumentVector in place,
    ''' and then replaces Rsqr, which first receives chi2 from the fit, with R² of the fitted curve.
    ''' Returns False only when validateParams rejects the parameters.
    ''' </summary>
    Public Function gCalcFit(ByVal fittype As Short, ByRef xdbldata() As Double, ByRef YdblData() As Double,
                             ByRef ArgumentVector() As Double, ByRef Rsqr As Double, ByRef iter As Integer,
                             Optional ByRef numJacApprox As Boolean = False) As Boolean
        Dim yfit() As Double = Nothing

        gCalcFit = False
        gCurrentModel = gModels(fittype)

        If Not gCurrentModel.validateParams(ArgumentVector, YdblData) Then Exit Function
        ' Set before the fit so that the model's derivative choice applies to this run.
        gCurrentModel.Deriv_approx = numJacApprox
        LMNoLinearFit(xdbldata, YdblData, ArgumentVector, Rsqr, iter, 100)
        gCurrentModel.Funct(yfit, ArgumentVector, xdbldata)
        Rsqr = CalcRSquared(YdblData, yfit)

        gCalcFit = True

    End Function
    ''' <summary>
    ''' Variance of the fitted values divided by variance of the data, over one-based arrays. For
    ''' example, y = 1,2,3 with fit = 1,2,3 gives 2/2 = 1. Constant y makes Denom zero.
    ''' </summary>
    Public Function CalcRSquared(ByRef YdblData() As Double, ByRef FittedYData() As Double) As Double
        Dim i As Integer
        Dim Num As Double
        Dim Denom As Double
        Dim yfitMean As Double
        Dim yMean As Double


        yfitMean = 0
        yMean = 0

        For i = 1 To UBound(YdblData)
            yMean = yMean + YdblData(i)
            yfitMean = yfitMean + FittedYData(i)
        Next i
        ' UBound is the point count because index 0 is unused.
        yMean = yMean / UBound(YdblData)
        yfitMean = yfitMean / UBound(YdblData)

        For i = 1 To UBound(YdblData)
            Num = Num + (FittedYData(i) - yfitMean) ^ 2
            Denom = Denom + (YdblData(i) - yMean) ^ 2
        Next i

        CalcRSquared = Num / Denom
    End Function
    Public Sub gPlotCurModel(ByRef y() As Double, ByRef coef() As Double, ByRef x() As Double)
        Dim pts() As Single
        Dim i As Integer
        Dim fit(UBound(x)) As Double

        ' Index 0 of the fit selector means no curve is plotted.
        If gFrmFit.cmbCurrentFit.SelectedIndex = 0 Then Exit Sub

        Call gCurrentModel.Funct(fit, coef, x)

        ' fit is one-based, so fit(0..5) gives pts(0..4), which holds five points.
        ReDim pts(UBound(fit) - 1)
        For i = 0 To UBound(pts)   'fit array is one based, so should add 1
            pts(i) = CSng(fit(i + 1))
        Next i

        ' A stored fit is list item n + 2; a new fit is the last one added.
        Dim fitNum As Integer = gFrmFit.cmbCurrentFit.SelectedIndex - 2
        If fitNum < 0 Then fitNum = AllFits.Count - 1
        gFrmFit.PlotFit(fitNum, pts)
        ' DoEvents lets the form repaint during a fit that runs on the UI thread, and Sleep slows
        ' the steps so they can be seen.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(CInt(gStepDelaymS))
    End Sub
    Public Function gUserMsgBox(ByRef prompt As String, Optional ByRef buttons As MsgBoxStyle = MsgBoxStyle.Information, Optional ByRef title As String = "FitUtility", Optional ByRef features As Integer = 0) As MsgBoxResult
        Dim rsp As MsgBoxResult

        ' A dialog appears only when the low four button bits are nonzero. vbOKOnly is 0, so
        ' vbOKOnly Or vbInformation (64) only logs, and rsp stays 0.
        If (buttons And 15) <> 0 Then rsp = MsgBox(prompt, buttons, title & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        ' The newest message goes to the top of the list, with its response code just below it.
        gFrmFit.lstErrors.Items.Insert(0, prompt)
        gFrmFit.lstErrors.Items.Insert(1, "RESP:" & Hex(rsp))
        gUserMsgBox = rsp
    End Function
    ''' <summary>
    ''' Reads a CSV file in two passes: the first counts the rows after the header, and the second
    ''' fills the zero-based XData and YData from the first two fields. A header plus three rows
    ''' gives XData(0..2), and the header's first two fields become the unit labels.
    ''' </summary>
    Public Function LoadRawDataFile(ByRef fileName As String) As Boolean
        Dim iFile As Integer
        Dim raw() As String
        Dim line As String
        Dim numobs As Integer

        numobs = 0
        Try
            If Not System.IO.File.Exists(fileName) Then
                gUserMsgBox("Could not find the file " & fileName, vbOKOnly)
                Return False
            End If
            iFile = FreeFile()
            FileOpen(iFile, fileName, OpenMode.Input)
            line = LineInput(iFile)
            raw = line.Split(",")
            If UBound(raw) < 1 Then
                gUserMsgBox("the log file must have at two columns", vbOKOnly)
                Return False
            End If
            XUnits = raw(0)
            YUnits = raw(1)

            Do
                line = LineInput(iFile)
                numobs = numobs + 1
            Loop Until EOF(iFile)
            FileClose(iFile)
            ' Zeroing iFile after each close stops the Finally block from closing the file a
            ' second time.
            iFile = 0

            ReDim XData(numobs - 1)
            ReDim YData(numobs - 1)

            iFile = FreeFile()
            FileOpen(iFile, fileName, OpenMode.Input)
            line = LineInput(iFile) 'skip header
            numobs = 0
            Do
                line = LineInput(iFile)
                raw = line.Split(",")
                ' CSng raises on a non-numeric field, and the handler reports it and returns
                ' False.
                XData(numobs) = CSng(raw(0))
                YData(numobs) = CSng(raw(1))
                numobs = numobs + 1
            Loop Until EOF(iFile)

            FileClose(iFile)
            iFile = 0
            LoadRawDataFile = True

        Catch ex As Exception
            ExceptionHandler("LoadRawDataFile", ex, ErrModID)
            LoadRawDataFile = False

        Finally
            ' Closes the file only when an exception left it open.
            If iFile Then FileClose(iFile)
        End Try
    End Function

End Module
