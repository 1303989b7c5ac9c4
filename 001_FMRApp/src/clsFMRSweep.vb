' Runs a spectrum scan at each point of up to two nested parameter sweeps and collects the scans
' and their peak results into one ResultNet. RunTest checks the hardware, builds each row's point
' list with GenerateRunSequence, runs preconditioning stress, selects the analyzer and clamps the
' frequency step, then calls RunSweepRecursive from row 1 down. Row 1 is the outer loop and row 0
' the inner one; at index -1 AddSingleFMRScan takes one scan and adds one amplitude column and one
' results column named after the current sweep values. RunTest then derives min/max and baseline
' summaries and puts the hardware back. StoreParameters and RestoreParameters keep the setup in
' one table row per Setup.
Option Strict On

Imports System.Data.OleDb
Imports System.Text
Imports Quasi97

Public Class clsFMRSweep
    Inherits FMRSuiteTest
    ''' <summary>
    ''' Assigned by GenericSetDBase in SetDBase. StoreParameters and RestoreParameters do nothing
    ''' while it is Nothing, and each of them opens and closes it within its own call.
    ''' </summary>
    Private DBPtr As OleDbConnection
    ''' <summary>
    ''' Prefix passed to ExceptionHandler so that reports can be traced to this class.
    ''' </summary>
    Private Const ErrModID As String = "clsFMRAngleSweepTest: "
    ''' <summary>
    ''' Table that holds one row per Setup; the queries in StoreParameters, RestoreParameters and
    ''' RemoveRecord all filter on Setup.
    ''' </summary>
    Dim myTable As String = "FMRAngleSweep"
    ''' <summary>
    ''' Stress items that RunTest stores and runs before the sweep and restores after it. Its
    ''' database owner is set in SetDBase.
    ''' </summary>
    Public PreConditioning As clsStress
    ''' <summary>
    ''' Holds the custom stress parameter values that a custom-parameter sweep row stores before its
    ''' loop and restores after it.
    ''' </summary>
    Dim lStressParamLayer As clsParamLayer
    ''' <summary>
    ''' RunTest sets this to GenerateRunSequence's product of point counts. The progress percentage
    ''' divides the data column count by it.
    ''' </summary>
    Public EstimatedDataColumnCount As Short = 1
    Public myNV As New NV
    Private myRsType As New rsTypes
    ''' <summary>
    ''' Both constants act as sweep-row parameter names and as Select Case keys. Any other Parameter
    ''' text is treated as a custom stress parameter.
    ''' </summary>
    Public Const SwpReadBias As String = "Read Bias (mA/mV)"
    Public Const SwpField As String = "Field (Oe)"
    Private mvarFieldMagn As Single
    Private mvarFreqFrom As Single
    Private mvarFreqTo As Single
    Private mvarFreqInc As Single
    ' The step of this run's scans, FreqInc clamped to the analyzer's limits by RunTest.
    Private locFreqInc As Single
    Private mvarAverages As Short
    ''' <summary>
    ''' The constructor adds exactly two rows. Sweep1, Sweep2, StoreParameters and RestoreParameters
    ''' all index rows 0 and 1.
    ''' </summary>
    Public Sweep As New List(Of SweepFields)
    ''' <summary>
    ''' Row of the results table that PlotCycle charts; PlotCycle clamps it first.
    ''' </summary>
    Private _PlotMode As Short
    Public Topplotpercent As Single = 50
    Public Shared sharedtestID As String = "FMRSweep"

    ''' <summary>
    ''' Plain backing property with no range check; PlotCycle does the clamping when it plots.
    ''' </summary>
    Public Property PlotMode() As Short
        Get
            PlotMode = _PlotMode
        End Get
        Set(ByVal Value As Short)
            _PlotMode = Value
        End Set
    End Property

    ''' <summary>
    ''' With external spectrum capability the step is checked against fixed bounds instead of the
    ''' analyzer's, so it can lie outside SA's limits. RunTest later clamps it into locFreqInc. A
    ''' value that ValidateItem rejects leaves the stored step unchanged.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            FreqInc = mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFreqInc, SA.MaxFreqInc, "Frequency Step") Then mvarFreqInc = Value
            Else
                If ValidateItem(Value, 0.2F, 20000.0F, "Frequency Step") Then mvarFreqInc = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Checked against the analyzer's average limits; a rejected value keeps the old count.
    ''' </summary>
    Public Property Averages() As Short
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Averages") Then mvarAverages = Value
        End Set
    End Property


    ''' <summary>
    ''' The allowed range is symmetric, from minus to plus FldCntrl.MaxField(0, 0), so negative
    ''' fields are accepted.
    ''' </summary>
    Public Property Field() As Single
        Get
            Field = mvarFieldMagn
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(0, 0), FldCntrl.MaxField(0, 0), "Field") Then mvarFieldMagn = Value
        End Set
    End Property


    ''' <summary>
    ''' The lower bound is the current FreqFrom, so the order of setting matters. To move a 1–2
    ''' range to 3–4, set FreqTo to 4 first; setting FreqFrom to 3 first would be rejected because 3
    ''' is above the old FreqTo of 2.
    ''' </summary>
    Public Property FreqTo() As Single
        Get
            FreqTo = mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, mvarFreqFrom, SA.MaxFrequency, "Frequency To") Then mvarFreqTo = Value
            Else
                If ValidateItem(Value, mvarFreqFrom, 20.0F, "Frequency To") Then mvarFreqTo = Value
            End If

        End Set
    End Property


    ''' <summary>
    ''' The upper bound is the current FreqTo. To move the range downward, set FreqFrom before
    ''' FreqTo.
    ''' </summary>
    Public Property FreqFrom() As Single
        Get
            FreqFrom = mvarFreqFrom
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then mvarFreqFrom = Value
            Else
                If ValidateItem(Value, 0.0F, mvarFreqTo, "Frequency From") Then mvarFreqFrom = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes one scan at the current sweep point. It reads the MR resistance, clamps the range to
    ''' the analyzer, runs the scan and adds its noise to AvgBaseLineOffset. It then adds an
    ''' amplitude column and a results column named after resultTags. For example, tags {"0.5",
    ''' "100"} give the name "0.5/100", with the row 0 value first.
    ''' </summary>
    Private Sub AddSingleFMRScan(ByVal rslt As ResultNet, ByRef AvgBaseLineOffset As Double, ByVal resultTags As List(Of String))
        Dim scanNoise As Double
        Dim TotalFlds As Short
        Try
            With qst.Hardware

                Dim b0 As Single
                Dim b01 As Single
                Dim b02 As Single
                Dim b03 As Single
                Dim b04 As Single
                ' Measures resistance on the MR channel. The five extra outputs are not used after
                ' this call; only the return value is reported as MR Resistance.
                Dim resist As Single = .HReadRes(qst.Hardware.MRChannel, 10, b0, b01, b02, b03, b04)

                Dim locFreqFrom As Single
                ' Clamped again on every scan, independently of RunTest, so the stored FreqFrom
                ' and FreqTo stay as the user entered them.
                If mvarFreqFrom < SA.MinFrequency Then
                    locFreqFrom = SA.MinFrequency
                Else
                    locFreqFrom = mvarFreqFrom
                End If

                Dim locFreqTo As Single
                If mvarFreqTo > SA.MaxFrequency Then
                    locFreqTo = SA.MaxFrequency
                Else
                    locFreqTo = mvarFreqTo
                End If

                ' locFreqInc is set by RunTest, so this method is only valid during a run started
                ' from RunTest.
                RunFMRSTest(locFreqFrom, locFreqTo, locFreqInc, mvarAverages, resist, scanNoise)
                AvgBaseLineOffset += scanNoise

                Dim FMRPts As New FMRBasicResult(Of Double)
                CalcFMRSResults(FMRPts)

                ' Read before the column is added, so TotalFlds is the index of the new column.
                ' The first scan sees only the frequency column created by RunTest and gets index
                ' 1; the third scan gets index 3.
                TotalFlds = CShort(rslt.Data.Columns.Count)

                Dim ResultTag As String = String.Join("/", resultTags.ToArray)


                'freq column
                AddNonUnique(rslt.Data.Columns, ResultTag, GetType(System.Single))
                ' Only the first scan creates the rows and fills column 0 with frequencies. Later
                ' scans write their amplitudes into those existing rows.
                If TotalFlds = 1 Then
                    For i As Integer = 0 To CShort(UBound(fmrCalc.FreqData))
                        rslt.Data.Rows.Add(New Object() {fmrCalc.FreqData(i)})
                    Next
                End If

                'amplitude column
                For i As Integer = 0 To CShort(UBound(fmrCalc.AmpData))
                    ' Row i of the new column holds the amplitude at the frequency in column 0 of
                    ' the same row.
                    rslt.Data.Rows(i).Item(CInt(TotalFlds)) = fmrCalc.AmpData(i)
                Next

                'results column
                AddNonUnique(rslt.Results.Columns, ResultTag, GetType(System.Single))
                ' Every per-scan native result goes into the column with the same index TotalFlds,
                ' so data column n and results column n describe the same scan.
                ResultDefs.AddNativeResult(rslt, myNV.MaxF, FMRPts.MaxFreq.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.MaxA, FMRPts.MaxPeakAmp.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.MaxW, FMRPts.maxpw50.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.pk2F, FMRPts.Max2Freq.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.pk2A, FMRPts.Max2Amp.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.pk2W, FMRPts.max2pw50.ToString("F4"), TotalFlds)
                ResultDefs.AddNativeResult(rslt, myNV.MRR, resist.ToString("F1"), TotalFlds)

                CalculateUserResults(rslt, TotalFlds, fmrCalc.FreqData, fmrCalc.AmpData)

                RaiseNewDataAvailable(colResults.Count, TotalFlds, -1, TotalFlds - 1)
            End With

        Catch ex As Exception
            ' An exception is handled here and the method returns, so the calling sweep loop goes
            ' on to its next point.
            ExceptionHandler(ex, ErrModID, "AddSingleFMRScan")
        End Try
    End Sub

    ''' <summary>
    ''' Clamps PlotMode into the results rows before charting. A negative value plots row 0, and
    ''' PlotMode 5 with 3 rows plots row 2. Callers pass the current data column count as the point
    ''' index i.
    ''' </summary>
    Private Sub PlotCycle(ByVal rslt As ResultNet, ByVal i As Short)
        Dim plotrw As Integer = PlotMode
        If plotrw < 0 Then
            plotrw = 0
        End If
        If plotrw > rslt.Results.Rows.Count Then
            plotrw = rslt.Results.Rows.Count - 1
        End If
        RaiseNewStatChartPoint(colResults.Count, plotrw, i, 0, "")
    End Sub

    ''' <summary>
    ''' Recurses from row SwpIdx down to -1 and takes one scan at each leaf. Each level inserts its
    ''' current value at index 0 of resultID before recursing and removes it afterwards, so at a
    ''' leaf the list holds one value per row with row 0 first. That list becomes the column name.
    ''' </summary>
    Private Sub RunSweepRecursive(ByRef rslt As ResultNet, ByVal SwpIdx As Short, ByRef AvgBaseLineOffset As Double, ByRef resultID As List(Of String))
        Try
            ' A new stopwatch is created in every call. At a leaf it therefore times only that one
            ' scan, and progress, plotting and DoEvents happen only when a single scan took longer
            ' than 500 ms.
            Dim stpw As New CStopWatchMM
            stpw.Reset()

            'this loop will run until we get to the inner "single Angle sweep"
            If SwpIdx < 0 Then
                AddSingleFMRScan(rslt, AvgBaseLineOffset, resultID)
                If stpw.ElapsedTimems > 500 Then
                    qst.QstStatus.Progress = CSng(rslt.Data.Columns.Count / EstimatedDataColumnCount * 100)
                    PlotCycle(rslt, CShort(rslt.Data.Columns.Count))
                    ' Lets the UI process pending messages, such as a user abort, during a long
                    ' sweep.
                    System.Windows.Forms.Application.DoEvents()
                    stpw.Reset()
                End If
                Exit Sub
            End If

            ' An OFF row changes nothing and loops once. It inserts an empty tag so the column
            ' name still has one part per row; with row 0 OFF, a name looks like "/100".
            If Sweep(SwpIdx).SweepType = SweepFields.swTypes.OFF Then
                resultID.Insert(0, "")
                RunSweepRecursive(rslt, CShort(SwpIdx - 1), AvgBaseLineOffset, resultID)
                resultID.RemoveAt(0)
                Exit Sub
            End If

            SetStatusMessage("Sweeping " & Sweep(SwpIdx).Parameter)
            ' savedValue holds whichever value this row changes (the bias, or the field for a field
            ' row) so it can be put back after the loop.
            Dim savedValue As Single
            ' Custom parameters are saved as a whole through lStressParamLayer rather than as a
            ' single value.
            Select Case Sweep(SwpIdx).Parameter
                Case SwpReadBias
                    savedValue = qst.Hardware.GetReadBias(qst.Hardware.MRChannel)
                Case SwpField
                    savedValue = qst.QSTHardware.GetField(qst.QSTHardware.FieldChannel)
                Case Else
                    qst.CustomStressParameters.StoreCustomStressParameters(lStressParamLayer)
            End Select


            Dim idx As Short
            ' An empty entry ends this row's loop. A discrete list "1;;3" runs only the point 1.
            For idx = 0 To CShort(Sweep(SwpIdx).RunSequence.Count - 1)
                Select Case Sweep(SwpIdx).RunSequence.Item(idx).ToString
                    Case ""
                        Exit For
                    Case Else
                        ' Checked before each point. After an abort the loop exits and the saved
                        ' value below is still put back.
                        If AbortTest Then Exit For
                        Select Case Sweep(SwpIdx).Parameter
                            Case SwpReadBias
                                ' Entries are parsed with Single.Parse. A non-numeric entry throws
                                ' into this method's handler.
                                qst.Hardware.SetBias(qst.Hardware.MRChannel, Single.Parse(Sweep(SwpIdx).RunSequence.Item(idx).ToString))
                            Case SwpField
                                Dim setfld As Single = Single.Parse(Sweep(SwpIdx).RunSequence.Item(idx).ToString)
                                FldCntrl.SetFieldAndAngle(TestID, setfld, FldCntrl.XYAngle, CSng(1000000.0))
                            Case Else
                                ' Builds a command of the form "()" + parameter + "@" + value. For
                                ' example, parameter A.B with value 5 gives "()A.B@5".
                                Dim teststr As String = "()" & Sweep(SwpIdx).Parameter & "@" & Sweep(SwpIdx).RunSequence.Item(idx).ToString
                                qst.CustomStressParameters.RunExternalCustomStress(lStressParamLayer, "", teststr)
                        End Select
                        resultID.Insert(0, Sweep(SwpIdx).RunSequence.Item(idx).ToString)
                        RunSweepRecursive(rslt, CShort(SwpIdx - 1), AvgBaseLineOffset, resultID)
                        resultID.RemoveAt(0)
                End Select
            Next idx

            ' Puts back the value saved before the loop once every point of this row is done or
            ' the loop was aborted.
            Select Case Sweep(SwpIdx).Parameter
                Case SwpReadBias
                    qst.Hardware.SetBias(qst.QSTHardware.MRChannel, savedValue)
                Case SwpField
                    qst.QSTHardware.SetField(qst.QSTHardware.FieldChannel, savedValue)
                Case Else
                    qst.CustomStressParameters.RestoreCustomStressParameters(lStressParamLayer)
            End Select
            ' Plots once per completed row, on top of the timed plotting at the leaves.
            PlotCycle(rslt, CShort(rslt.Data.Columns.Count))

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "DoRunSweep")
        End Try
    End Sub

    ''' <summary>
    ''' Fills each row's RunSequence and returns the total scan count, which is the product of the
    ''' non-empty row lengths. Row 0 fixed 0 to 10 step 5 (3 points) and row 1 discrete "1;2" give
    ''' 6. Two OFF rows give 1, and any exception gives 0.
    ''' </summary>
    Public Function GenerateRunSequence(ByVal byUser As Boolean) As Short
        'run sequence in reversed order
        'returns number of runs
        Dim nRuns As Short = 1
        GenerateRunSequence = 1
        Try
            For i As Short = 0 To CShort(Sweep.Count - 1)
                ' Every row is cleared first, so an OFF row ends up empty and is skipped by the
                ' product below.
                Sweep(i).RunSequence.Clear()
                If Sweep(i).SweepType = SweepFields.swTypes.FIXED_STEP Then
                    Dim from As Single = Single.Parse(Sweep(i).swFrom)
                    Dim act_inc As Single
                    Dim val_to As Single = Single.Parse(Sweep(i).SwTo)
                    ' The sign of the step comes from the direction of the range, and the user's
                    ' sign is ignored. From 5 to 1 with Inc 2 the step is -2.
                    If from > val_to Then
                        act_inc = -Math.Abs(Single.Parse(Sweep(i).Inc))
                    Else
                        act_inc = +Math.Abs(Single.Parse(Sweep(i).Inc))
                    End If

                    ' The number of points is nn + 1, and Fix truncates the quotient, so the last
                    ' point is the last one at or before val_to. From 0 to 10 step 4, 2.5 gives 2:
                    ' 0, 4, 8. From 10 to 0 step 3 gives 10, 7, 4, 1. A zero step makes the quotient
                    ' non-finite, the conversion throws, and the method returns 0.
                    Dim nn As Short = CShort(Fix((val_to - from) / act_inc + 0.0001))
                    For j As Short = 0 To nn
                        Dim vv As Double = from + act_inc * j       'short cut for modifying readbias
                        ' For a read-bias row with either end beyond magnitude 20, points with
                        ' magnitude 20 or less are dropped. From -30 to 30 step 10 this keeps only
                        ' -30 and 30.
                        If (Sweep(i).Parameter = SwpReadBias) And (Math.Abs(from) > 20 Or Math.Abs(val_to) > 20) And Math.Abs(vv) <= 20.0# Then Continue For
                        ' Stored with ToString and read back with Single.Parse, so both use the
                        ' same culture formatting.
                        Sweep(i).RunSequence.Add(vv.ToString)
                    Next j
                ElseIf Sweep(i).SweepType = SweepFields.swTypes.DISCRETE Then
                    ' Entries are kept exactly as typed, empty ones included. "1;2;" counts 3
                    ' here, although the sweep stops at the empty entry.
                    Dim Sweeps() As String = Sweep(i).DiscreteString.Split(";"c)
                    For j As Integer = 0 To UBound(Sweeps)
                        Sweep(i).RunSequence.Add(Sweeps(j))
                    Next
                End If
                ' Skipping empty rows keeps an OFF row from making the product 0.
                If Sweep(i).RunSequence.Count > 0 Then nRuns = CShort(nRuns * Sweep(i).RunSequence.Count)
            Next i

            'check row switching
            If byUser And Sweep(0).RunSequence.Count = 0 And Sweep(1).RunSequence.Count > 1 Then
                If MyMesgBox("Your setup can only generate 1 point ber subset. Do you wish to switch sweep rows?", MsgBoxStyle.YesNo, "FMRApp") = MsgBoxResult.Yes Then
                    Dim tmp As SweepFields = Sweep(0)
                    Sweep.RemoveAt(0)
                    Sweep.Add(tmp)
                    Return GenerateRunSequence(False)
                Else
                    ' Exit Try skips Return nRuns, so the function returns the 1 assigned at its
                    ' start.
                    Exit Try
                End If
            End If

            Return nRuns
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetSweepValArray")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Runs the whole test. The order is: checks, normalization setup, run sequences,
    ''' preconditioning stress, analyzer selection, frequency-step clamping, base field, the
    ''' recursive sweep, then restoring the field, stress and analyzer, and finally deriving summary
    ''' results, grading and logging. Finally puts back dual-channel mode and status on every exit,
    ''' including the early Exit Sub paths.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim i As Short
        Dim SingleRslt As ResultNet
        Dim FldSettings As clsFieldControl.FieldSetting
        Dim savedDualChanMode As Boolean
        Dim stress_present As Boolean
        Dim curAnalyzer As Short
        Dim savedAnalyzer As Short
        Dim stpw As New CStopWatchMM
        Dim analyzerSkipProcessing As Short
        Dim savedSkipProcessing As Boolean

        Dim updateStatusMsgs As Boolean = True

        Try
            ' Saved before the first early exit so that Finally can always restore it.
            savedDualChanMode = qst.Hardware.DualChanMode
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub       'not ready to test

            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present", MsgBoxStyle.OkOnly, "FMRApp")
                Exit Sub
            End If

            ' Status messages and progress are only updated when this object is the current test.
            updateStatusMsgs = (qst.CurTestParameters Is Me)
            stpw.Reset()

            ' A non-zero calibration result ends the test without a message.
            If SA.CheckCalibration(0) <> 0 Then Exit Sub

            If qst.OptionsParameters.AutoClearResults Then ClearResults()


            qst.Hardware.DualChanMode = False
            qst.Normalization.InitTest(TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Me.Setup, "", 0)

            If updateStatusMsgs Then SetStatusMessage("Running " & TestID)

            EstimatedDataColumnCount = GenerateRunSequence(True)

            ' The stress parameters are stored and then the stress is run. stress_present stays
            ' True until the normal-path restore, so Finally restores them if an exception comes
            ' first.
            stress_present = PreConditioning.HasEnabledStressItems()
            If stress_present Then
                PreConditioning.RunStress(StressMode.strStoreParams)       'load condition
                PreConditioning.RunStress(StressMode.strRunStress)
            End If

            ' CheckSetAnalyzer returns the analyzer currently in use through curAnalyzer. It is
            ' remembered so the same analyzer can be selected again after the run.
            SA.CheckSetAnalyzer(curAnalyzer)
            savedAnalyzer = curAnalyzer
            If curAnalyzer <> gFMRSettings.SpectrumAnalyzer Then
                SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)             'select analyzer
            End If

            ' The global flag is saved and then overridden from the analyzer's own report for the
            ' duration of the run.
            savedSkipProcessing = gFMRSettings.SkipProcessing
            SA.SkipProcessingCheck(analyzerSkipProcessing)
            gFMRSettings.SkipProcessing = (analyzerSkipProcessing <> 0)


            Dim locFreqFrom As Single
            If mvarFreqFrom < SA.MinFrequency Then
                locFreqFrom = SA.MinFrequency
            Else
                locFreqFrom = mvarFreqFrom
            End If

            Dim locFreqTo As Single
            If mvarFreqTo > SA.MaxFrequency Then
                locFreqTo = SA.MaxFrequency
            Else
                locFreqTo = mvarFreqTo
            End If


            ' Writes the field that AddSingleFMRScan uses for every scan. A step outside SA's
            ' limits, which FreqInc allows with external spectrum capability, runs at the nearest
            ' limit.
            If mvarFreqInc < SA.MinFreqInc Then
                locFreqInc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                locFreqInc = SA.MaxFreqInc
            Else
                locFreqInc = mvarFreqInc
            End If


            ' FldSettings holds what RestoreFieldAngle needs to put the field back after the
            ' sweep.
            FldSettings = FldCntrl.SetFieldAndAngle(TestID, mvarFieldMagn, CSng(1000000), CSng(1000000))

            SingleRslt = New ResultNet

            ' Data starts with a single frequency column. Each scan then adds one amplitude
            ' column, so the column count minus 1 is the number of scans taken.
            SingleRslt.Data.Columns.Clear()
            SingleRslt.Data.Columns.Add("Freq (GHz) \ Amp" & Unit, GetType(Single))
            SingleRslt.Results.Columns.RemoveAt(SingleRslt.Results.Columns.Count - 1)

            '---- Results Parameters

            SingleRslt.AddParameters(colParameters)
            ' Inserted at index 0, so the index 0 used by GradeTestNet and
            ' RaiseNewResultsAvailable refers to this run.
            colResults.Insert(0, SingleRslt)
            SingleRslt.AddInfo(Me, 0, qst.QuasiParameters.CurInfo)

            RaiseNewInfoAvailable()

            Dim AvgBaseLineOffset As Double = 0

            ' Starts at row 1 so that row 1 is the outer loop and row 0 the inner one.
            RunSweepRecursive(SingleRslt, 1, AvgBaseLineOffset, New List(Of String))

            FldCntrl.RestoreFieldAngle(FldSettings)


            If stress_present Then
                PreConditioning.RunStress(StressMode.strrestoreparams)       'run cycles
                ' Cleared so that Finally does not restore the stress a second time.
                stress_present = False
            End If


            SA.CheckSetAnalyzer(curAnalyzer)
            If savedAnalyzer <> curAnalyzer Then   'if lost or not = saved val then set back
                SA.SetAnalyzer(savedAnalyzer)            'select analyzer
            End If

            'set skip processing flag back to what it was
            gFMRSettings.SkipProcessing = savedSkipProcessing

            SingleRslt.CalcStats("RESULT", 1)

            'setting read error
            If gFMRSettings.ScaleResults Then
                ResultDefs.AddNativeResult(SingleRslt, myNV.Cap, CStr(gFMRSettings.HeadCapacitance), 1)
            End If

            Dim MinMax As List(Of String())
            Dim MinMaxV As List(Of Single)
            MinMax = New List(Of String())
            MinMaxV = New List(Of Single)
            ' From results column 8 on, each column name is split at "/" into its row 0 and row 1
            ' sweep values, and the value in results row 0 is kept beside it.
            For i = 8 To CShort(SingleRslt.Results.Columns.Count - 1)
                MinMax.Add(SingleRslt.Results.Columns.Item(i).ColumnName.Split("/"c))
                MinMaxV.Add(CSng(SingleRslt.Results.Rows(0).Item(i)))
            Next i

            If ResultDefs.NativeResultsEnabled(New String() {myNV.Minsw1, myNV.Minsw2}) Then
                Dim minsw As Short = 0
                For i = 0 To CShort(MinMax.Count - 1)
                    ' Keeps the first smallest value on ties: values 3, 1, 1 select index 1.
                    If MinMaxV.Item(i) < Val(MinMaxV.Item(minsw)) Then
                        minsw = i
                    End If
                Next i

                ' Reports the sweep values of the chosen column. Val turns an empty part from an
                ' OFF row into 0.
                ResultDefs.AddNativeResult(SingleRslt, myNV.Minsw1, Val(MinMax.Item(minsw)(0)).ToString, 1)
                ResultDefs.AddNativeResult(SingleRslt, myNV.Minsw2, Val(MinMax.Item(minsw)(1)).ToString, 1)
            End If

            If ResultDefs.NativeResultsEnabled(New String() {myNV.Maxsw1, myNV.Maxsw2}) Then
                Dim maxsw As Short = 0
                For i = 0 To CShort(MinMax.Count - 1)
                    If MinMaxV.Item(i) > Val(MinMaxV.Item(maxsw)) Then
                        maxsw = i
                    End If
                Next i

                ResultDefs.AddNativeResult(SingleRslt, myNV.Maxsw1, Val(MinMax.Item(maxsw)(0)).ToString, 1)
                ResultDefs.AddNativeResult(SingleRslt, myNV.Maxsw2, Val(MinMax.Item(maxsw)(1)).ToString, 1)
            End If

            ' Averages the accumulated scan noise over the scans taken. A sum of 0.6 over three
            ' amplitude columns gives 0.2000.
            ResultDefs.AddNativeResult(SingleRslt, myNV.bln, (AvgBaseLineOffset / (SingleRslt.Data.Columns.Count - 1)).ToString("F4"), 1)

            qst.GradingParameters.GradeTestNet(Me, 0)
            qst.Normalization.AddResultforRecordNET(TestID, Me.Setup, "", SingleRslt)

            ' Called again after the sweep with the elapsed time in seconds.
            SingleRslt.AddInfo(Me, stpw.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)

            RaiseNewResultsAvailable(New Integer() {0})

            ' Results are logged only after a run that was not aborted and outside production
            ' mode.
            If Not AbortTest AndAlso Not qst.QuasiParameters.ProductionMode Then
                qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")

        Finally
            qst.Hardware.DualChanMode = savedDualChanMode
            If updateStatusMsgs Then
                qst.QstStatus.Progress = 0
                SetStatusMessage("")
            End If
            ' Only still True when an exception skipped the normal restore above.
            If stress_present Then
                PreConditioning.RunStress(StressMode.strrestoreparams)       'run cycles
            End If

        End Try
    End Sub


    ''' <summary>
    ''' Creates the result definitions, the preconditioning stress, the parameter layer and the two
    ''' sweep rows. It then registers the native results, the two user result types and the editable
    ''' parameters. The second argument of each clsTestParam is the name of the property it binds
    ''' to.
    ''' </summary>
    Public Sub New()
        Try
            ResultDefs = New clsResultsDefinition
            PreConditioning = New clsStress
            PreConditioning.ID = "PreConditioning"
            lStressParamLayer = New clsParamLayer

            Sweep.Add(New SweepFields)
            Sweep.Add(New SweepFields)

            'results 
            ResultDefs.RegisterNativeResult(myNV.MaxF, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxA, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxW, "", True)
            ResultDefs.RegisterNativeResult(myNV.pk2F, "", True)
            ResultDefs.RegisterNativeResult(myNV.pk2A, "", True)
            ResultDefs.RegisterNativeResult(myNV.pk2W, "", True)
            ResultDefs.RegisterNativeResult(myNV.MRR, "", True)
            ResultDefs.RegisterNativeResult(myNV.Cap, "", True)
            ResultDefs.RegisterNativeResult(myNV.Minsw1, "", True)
            ResultDefs.RegisterNativeResult(myNV.Minsw2, "", True)
            ResultDefs.RegisterNativeResult(myNV.Maxsw1, "", True)
            ResultDefs.RegisterNativeResult(myNV.Maxsw2, "", True)
            ResultDefs.RegisterNativeResult(myNV.bln, "", True)

            ' These two types are checked by ResultDefs_ValidateParameter when the user enters
            ' their parameters.
            ResultDefs.RegisterResultType(myRsType.marker, "Enter single frequency at which to report the value", New String() {})
            ResultDefs.RegisterResultType(myRsType.intnoise, "Enter two frequencies, separated by semicolon, between which to report the noise integral.", New String() {})
            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)

            'parameters
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam(SwpField, "Field", Me, Field.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep1", "Sweep1", Me, Sweep1.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Sweep2", "Sweep2", Me, Sweep2.GetType, False, False, Nothing, Nothing))


        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub


    ''' <summary>
    ''' Sweep1 and Sweep2 give display text for rows 0 and 1 through ParameterString, and are
    ''' registered as parameters in the constructor.
    ''' </summary>
    Public ReadOnly Property Sweep1() As String
        Get
            Return Sweep.Item(0).ParameterString
        End Get
    End Property
    Public ReadOnly Property Sweep2() As String
        Get
            Return Sweep.Item(1).ParameterString
        End Get
    End Property

    ''' <summary>
    ''' Only ever clears rtnValidFlag and never sets it, so the caller's incoming value stands for
    ''' valid input. An integral-noise entry needs at least two parts with the first two numeric:
    ''' "5" or "1;x" is reset to "1;2", while "1;2;3" passes.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Select Case rsltType
            Case myRsType.intnoise
                Dim param() As String = ParamValue.Split(";"c)
                If UBound(param) = 0 Then
                    rtnValidFlag = False
                ElseIf Not IsNumeric(param(0)) Or Not IsNumeric(param(1)) Then
                    rtnValidFlag = False
                End If
                If Not rtnValidFlag Then ParamValue = "1;2"
            Case myRsType.marker
                ' A non-numeric marker frequency is replaced by "0" and flagged invalid.
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Computes the enabled user results for one scan and stores them in column CycleNum. The
    ''' n-by-2 point array, with frequency in column 0 and amplitude in column 1, is built only when
    ''' the first enabled result is found and is then reused for the others.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As ResultNet, ByVal CycleNum As Short, ByVal fData() As Double, ByVal ampdata() As Double)
        Dim pointCopy(,) As Double = Nothing
        Try
            Dim res As Double
            With ResultDefs.UserResults
                For i As Integer = 0 To CShort(.Count - 1)
                    If .Item(i).Enable Then
                        If pointCopy Is Nothing Then
                            ' ReDim gives UBound(fData) + 1 rows. ampdata must have at least as
                            ' many elements as fData.
                            ReDim pointCopy(UBound(fData), 1)
                            For j As Short = 0 To CShort(UBound(pointCopy))
                                pointCopy(j, 0) = fData(j)
                                pointCopy(j, 1) = ampdata(j)
                            Next j
                        End If

                        Select Case .Item(i).ResultType
                            Case myRsType.marker
                                res = fmrCalc.CalcMarker(pointCopy, .Item(i).ResultParameters)
                            Case myRsType.intnoise
                                res = fmrCalc.CalcIntegralNoise(pointCopy, .Item(i).ResultParameters)
                        End Select
                        rslt.AddResult(.Item(i).Prefix, res.ToString("F4"), CycleNum, True)
                    End If
                Next i
            End With

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this setup's row and also the database records of the preconditioning stress and
    ''' result definitions.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, myTable)
        If PreConditioning IsNot Nothing Then
            PreConditioning.DeleteStressFromDB()
        End If
        ResultDefs.DeleteTestFromDB()
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, myTable)
    End Function

    ''' <summary>
    ''' The owner Setup and TestID are set before each child's SetDBase so that the children attach
    ''' to this test's setup.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        PreConditioning.OwnerSetupNumber = Setup
        PreConditioning.OwnerTestID = TestID
        PreConditioning.SetDBase(NewDBase, Nothing)
        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    ''' <summary>
    ''' Reads this Setup's row, adds a blank row if there is none, copies the settings into it and
    ''' writes it back through the command builder. FreqInc is stored in the RBW column. Enable is
    ''' true for fixed-step and discrete rows, and DiscreteEnable only for discrete rows;
    ''' RestoreParameters reverses this mapping.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim rs As New DataTable
        Dim sqlStr As String = "SELECT * FROM " & myTable & " WHERE Setup=" & CStr(Setup)

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(sqlStr, DBPtr)
        Dim ocb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
        ocb.QuotePrefix = "[" : ocb.QuoteSuffix = "]"
        Try
            ' Opened explicitly so that Fill and Update use one open connection, which Finally
            ' closes.
            DBPtr.Open()
            da.UpdateCommand = ocb.GetUpdateCommand()
            If da.Fill(rs) = 0 Then
                rs.Rows.Add()
            End If
            rs.Rows(0).Item("Setup") = Setup
            rs.Rows(0).Item("Field") = mvarFieldMagn
            rs.Rows(0).Item("FreqFrom") = mvarFreqFrom
            rs.Rows(0).Item("FreqTo") = mvarFreqTo
            rs.Rows(0).Item("RBW") = mvarFreqInc
            rs.Rows(0).Item("Averages") = mvarAverages
            rs.Rows(0).Item("PlotMode") = PlotMode
            rs.Rows(0).Item("TopPlotPercent") = Topplotpercent
            Dim inm = {"Sweep1", "Sweep2"}
            For as_field As Integer = 0 To 1
                rs.Rows(0).Item(inm(as_field) & "ParamText") = Sweep.Item(as_field).Parameter
                rs.Rows(0).Item(inm(as_field) & "From") = Sweep.Item(as_field).swFrom
                rs.Rows(0).Item(inm(as_field) & "To") = Sweep.Item(as_field).SwTo
                rs.Rows(0).Item(inm(as_field) & "Inc") = Sweep.Item(as_field).Inc
                rs.Rows(0).Item(inm(as_field) & "Discrete") = Sweep.Item(as_field).DiscreteString
                rs.Rows(0).Item(inm(as_field) & "Enable") = (Sweep.Item(as_field).SweepType > SweepFields.swTypes.OFF)
                rs.Rows(0).Item(inm(as_field) & "DiscreteEnable") = (Sweep.Item(as_field).SweepType = SweepFields.swTypes.DISCRETE)
            Next
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try
        ' Has its own handler, so the write and the children's stores are still attempted after a
        ' failure while filling the row.
        Try
            da.Update(rs)
            ResultDefs.StoreParameters()
            PreConditioning.StoreParametersNew(TestID, Me.Setup)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads this Setup's row into the fields, inserting a blank row first when none exists. Sweep
    ''' rows get their type back from Enable and DiscreteEnable. A row whose parameter is neither
    ''' read bias nor field is registered as a custom stress parameter before any sweep can use it.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Try
            Dim rs As OleDbDataReader
            Dim ocmdS, ocmdI As OleDbCommand
            Dim inm() As String
            Dim prmVal() As String
            Dim i As Integer
            Dim ownerName As String

            Try
                DBPtr.Open()
                ocmdS = New OleDbCommand("SELECT * FROM " & myTable & " WHERE Setup=" & CStr(Setup))
                ocmdS.Connection = DBPtr
                ocmdS.ExecuteScalar()
                rs = ocmdS.ExecuteReader

                'if the result set is empty
                If Not rs.Read Then
                    rs.Close()
                    ocmdI = New OleDbCommand("INSERT INTO " & myTable & " (Setup) VALUES (" & CStr(Setup) & ")", DBPtr)
                    ocmdI.ExecuteNonQuery()     'create a blank record for the setup
                    ocmdS.ExecuteNonQuery()
                    rs = ocmdS.ExecuteReader    'read again 
                    rs.Read()         'move on to the first record
                End If

                If Not rs Is Nothing Then
                    mvarAverages = CShort(rs.Item("Averages"))
                    mvarFieldMagn = CSng(rs.Item("Field"))
                    mvarFreqFrom = CSng(rs.Item("FreqFrom"))
                    mvarFreqTo = CSng(rs.Item("FreqTo"))
                    mvarFreqInc = CSng(rs.Item("RBW"))
                    PlotMode = CShort(rs.Item("PlotMode"))
                    Topplotpercent = CSng(rs.Item("TopPlotPercent"))

                    inm = {SwpReadBias, SwpField}
                    prmVal = {"Sweep1", "Sweep2"}

                    For i = 0 To Sweep.Count - 1
                        ' A null ParamText keeps the default read bias for row 0 and field for row
                        ' 1.
                        If Not IsDBNull(rs.Item(prmVal(i) & "ParamText")) Then
                            inm(i) = CStr(rs.Item(prmVal(i) & "ParamText")) : End If
                        If inm(i) = "Field Angle (deg)" Then inm(i) = "QPS Splitter.Field Angle XY"
                        Sweep.Item(i).Parameter = inm(i)
                        Sweep.Item(i).swFrom = CStr(rs.Item(prmVal(i) & "From"))
                        Sweep.Item(i).SwTo = CStr(rs.Item(prmVal(i) & "To"))
                        Sweep.Item(i).Inc = CStr(rs.Item(prmVal(i) & "Inc"))
                        Sweep.Item(i).DiscreteString = CStr(rs.Item(prmVal(i) & "Discrete"))
                        If CBool(rs.Item(prmVal(i) & "Enable")) And CBool(rs.Item(prmVal(i) & "DiscreteEnable")) Then
                            Sweep.Item(i).SweepType = SweepFields.swTypes.DISCRETE
                        ElseIf CBool(rs.Item(prmVal(i) & "Enable")) Then
                            Sweep.Item(i).SweepType = SweepFields.swTypes.FIXED_STEP
                        Else
                            Sweep.Item(i).SweepType = SweepFields.swTypes.OFF
                        End If
                        If Sweep.Item(i).Parameter <> SwpField And Sweep.Item(i).Parameter <> SwpReadBias Then
                            ' Brackets are stripped, so "[A.B]" becomes "A.B", before the owner
                            ' name is taken with ParseNext.
                            If Left(inm(i), 1) = "[" Then
                                inm(i) = Mid(inm(i), 2, Len(inm(i)) - 2)
                            End If

                            ownerName = ParseNext(inm(i), ".")

                            qst.CustomStressParameters.RegisterStressParameter(
                                ownerName,
                                inm(i),
                                New String() {""}, False, False)
                        End If
                    Next
                End If
                PreConditioning.RestoreParameters(TestID, Me.Setup)

                ResultDefs.RestoreParameters()
                ResultDefs.RegisterResults(colResultNames)

            Catch ex As Exception
                ExceptionHandler(ex, ErrModID, "RestoreParameters")
            End Try
        Finally
            ' Runs even when the inner handler has caught an error, so the connection never stays
            ' open.
            If DBPtr.State = ConnectionState.Open Then DBPtr.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Empties the stored runs and raises the event so views can clear, refreshing the plot only
    ''' when asked.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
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

    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            ' Combines the feature flags this test supports into one bit mask.
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    Public Overrides ReadOnly Property TestID() As String
        Get
            Return sharedtestID
        End Get
    End Property

    ''' <summary>
    ''' Result names, used as keys both when registering and when adding native results. Unit is
    ''' appended to the amplitude and noise names.
    ''' </summary>
    Public Class NV
        Public MaxF As String = "Max Peak Frequency (GHz)"
        Public MaxA As String = "Max Peak Amplitude" & Unit
        Public MaxW As String = "Max Peak Resonance Width (GHz)"
        Public pk2F As String = "2nd Peak Frequency (GHz)"
        Public pk2A As String = "2nd Peak Amplitude" & Unit
        Public pk2W As String = "2nd Peak Resonance Width (GHz)"
        Public MRR As String = "MR Resistance (Ohm)"
        Public Cap As String = "Capacitance (pF)"
        Public Minsw1 As String = "Min Frequency at sw1"
        Public Minsw2 As String = "Min Frequency at sw2"
        Public Maxsw1 As String = "Max Frequency at sw1"
        Public Maxsw2 As String = "Max Frequency at sw2"
        Public bln As String = "Baseline Noise" & Unit
    End Class

    ''' <summary>
    ''' Names of the two user result types handled by CalculateUserResults and
    ''' ResultDefs_ValidateParameter.
    ''' </summary>
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class

    ''' <summary>
    ''' One sweep row. Range values stay strings until GenerateRunSequence parses them into
    ''' RunSequence, which RunSweepRecursive then walks.
    ''' </summary>
    Public Class SweepFields
        Public Shadows Enum swTypes As Short
            OFF = 0
            FIXED_STEP = 1
            DISCRETE = 2
        End Enum


        Public Property Parameter() As String = ""
        ''' <summary>
        ''' A new row starts as fixed step with empty range strings, so GenerateRunSequence throws
        ''' on it until values are set.
        ''' </summary>
        Public Property SweepType() As swTypes = swTypes.FIXED_STEP
        Public Property swFrom() As String = ""
        Public Property SwTo() As String = ""
        Public Property Inc() As String = ""
        Public Property DiscreteString() As String = ""
        Public RunSequence As New List(Of String)

        ''' <summary>
        ''' Returns "OFF" for an off row. Otherwise it returns the parameter followed by the range
        ''' or the list, for example "Field (Oe) (0;100;10)" or "Field (Oe) (1;2)".
        ''' </summary>
        Public Function ParameterString() As String
            If SweepType = clsFMRSweep.SweepFields.swTypes.OFF Then Return "OFF"
            Dim str As New StringBuilder
            str.Append(Parameter)
            If SweepType = clsFMRSweep.SweepFields.swTypes.FIXED_STEP Then
                str.Append(" (" & swFrom & ";" & SwTo & ";" & Inc & ")")
            Else
                str.Append(" (" & DiscreteString & ")")
            End If
            Return str.ToString
        End Function
    End Class
End Class
