' Sweeps an applied magnetic field through a list of points, first forward and then back in
' reverse. At each point it captures a frequency spectrum and records the highest peak's
' amplitude, frequency and width, along with any enabled user-defined marker or integral-noise
' results. RunTest drives the hardware, writes each spectrum into the result's Data table and each
' per-point value into its Results table, and raises chart and progress events as it goes. Before
' the sweep it changes the field, analyzer selection, SkipProcessing, DualChanMode and stress
' state, and it puts them back afterwards. Setup values live in the FMRTransfer table and are read
' and written by RestoreParameters and StoreParameters through DBPtr.
Imports Quasi97
Imports Quasi97.QuasiCls, Quasi97.Grading
Imports System.Data.OleDb
Public Class clsFMRTransfer
    Inherits FMRSuiteTest

    ''' <summary>
    ''' Returned by TestID, so every instance reports the same identifier to normalization, grading
    ''' and the stress and result-definition stores.
    ''' </summary>
    Public Shared SharedTestID As String = "FMR Transfer"
    ''' <summary>
    ''' Table holding one settings row per Setup number; the frequency step is stored in its RBW
    ''' column.
    ''' </summary>
    Private myTable As String = "FMRTransfer"
    Private Const ErrModID As String = "clsFMRTransfer: "

    ''' <summary>
    ''' Connection assigned in SetDBase; RestoreParameters and StoreParameters do nothing while it
    ''' is Nothing.
    ''' </summary>
    Private DBPtr As OleDb.OleDbConnection

    ''' <summary>
    ''' Optional stress sequence run before the sweeps and restored afterwards, only when it has
    ''' enabled items.
    ''' </summary>
    Public PreConditioning As Quasi97.clsStress
    Public myNV As New nV
    Private myRsType As New rsTypes

    Private mvarXYAngle As Single
    Private mvarFreqFrom As Single 'Interested span of frequency,
    Private mvarFreqTo As Single 'user settable, in GHz
    Private mvarFreqInc As Single 'Frequency point spacing user settable
    Private mvarFieldFrom As Single 'Listing of field to be used
    Private mvarFieldTo As Single
    Private mvarFieldInc As Single
    Private mvarAverages As Short
    ''' <summary>
    ''' Stored and restored with the other settings, but not read anywhere else in this class.
    ''' </summary>
    Public topplotpercent As Single = 50 'for visualization purpose, the percent of the stacked chart being rendered on Y axis

    Enum ePlotTransf As Short
        eSpect
        eAmp
        eFreq
        eWidth
    End Enum

    ''' <summary>
    ''' Chooses which chart series PlotCycle requests; eSpect and eAmp both map to the same series
    ''' index.
    ''' </summary>
    Private _PlotMode As ePlotTransf
    Public Property PlotMode() As ePlotTransf
        Get
            Return _PlotMode
        End Get
        Set(ByVal Value As ePlotTransf)
            _PlotMode = Value
        End Set
    End Property

    ''' <summary>
    ''' When ExternalSpectrumCapable is set, the SA limits are replaced by a fixed range of 0.2 to
    ''' 20000.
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

    Public Property Averages() As Short
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Averages") Then mvarAverages = Value
        End Set
    End Property
    ''' <summary>
    ''' The lower bound is the current FreqFrom, so moving the range upward means setting FreqTo
    ''' first. For example, going from 1–2 GHz to 3–4 GHz, FreqFrom=3 is rejected while FreqTo is
    ''' still 2.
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
    ''' The upper bound is the current FreqTo, which keeps FreqFrom at or below FreqTo for any value
    ''' accepted here.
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

    Public Property FieldFrom() As Single
        Get
            FieldFrom = mvarFieldFrom
        End Get
        Set(ByVal Value As Single)
            ' FieldFrom and FieldTo are each limited to plus or minus FldCntrl.MaxField(0, 0).
            ' Either may be the larger, and RunTest sweeps downward when FieldTo is below
            ' FieldFrom.
            If ValidateItem(Value, -FldCntrl.MaxField(0, 0), FldCntrl.MaxField(0, 0), "FieldFrom") Then mvarFieldFrom = Value
        End Set
    End Property
    Public Property FieldTo() As Single
        Get
            FieldTo = mvarFieldTo
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(0, 0), FldCntrl.MaxField(0, 0), "FieldTo") Then mvarFieldTo = Value
        End Set
    End Property

    Public Property FieldInc() As Single
        Get
            FieldInc = mvarFieldInc
        End Get
        Set(ByVal Value As Single)
            ' The upper bound of twice the maximum field allows a single step from -max to +max.
            ' The lower bound of 1 keeps the sweep list in RunTest finite and its F1-formatted
            ' column names distinct.
            If ValidateItem(Value, 1.0F, FldCntrl.MaxField(0, 0) * 2, "FieldInc") Then mvarFieldInc = Value
        End Set
    End Property

    Public Property FieldAngle() As Single
        Get
            FieldAngle = mvarXYAngle
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "FieldAngle") Then mvarXYAngle = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports 0; only the XY angle is settable for this test.
    ''' </summary>
    ReadOnly Property XZAngle() As Single
        Get
            XZAngle = 0
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds colResultNames from the enabled definitions. Each enabled user result yields two
    ''' names, Prefix-FOR and Prefix-REV, matching the two rows RunTest adds for it.
    ''' </summary>
    Public Sub myRegisterResults()
        colResultNames.Clear()
        Dim i, j As Short
        For j = 0 To ResultDefs.NativeResults.Count - 1 Step 1
            If ResultDefs.NativeResults(j).Enable Then colResultNames.Add(New Quasi97.ResultName(ResultDefs.NativeResults(j).Name))
        Next
        For i = 0 To ResultDefs.UserResults.Count - 1 Step 1
            If ResultDefs.UserResults(i).Enable Then
                colResultNames.Add(New Quasi97.ResultName(ResultDefs.UserResults(i).Prefix & "-FOR"))
                colResultNames.Add(New Quasi97.ResultName(ResultDefs.UserResults(i).Prefix & "-REV"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The forward sweep fills Data columns 1..N and the reverse sweep fills N+1..2N. Per-point
    ''' values for field runSeq(j) always go to Results column j+1, whichever direction produced
    ''' them.
    ''' </summary>
    Public Overrides Sub RunTest()
        Const FirstDataColumn As Short = 1
        Dim InitialResult As New FMRBasicResult(Of Double)
        Dim i As Short, PointNum As Short, j As Short, ReadingNumber As Short
        Dim stopwatchGUI As New CStopWatchMM
        Dim StopFreq As Single, StartFreq As Single, Finc As Single
        Dim rslt As ResultNet
        Dim AvgBaseLineOffset As Double, CycleNoise As Double
        Dim runSeq As New List(Of Single)
        Dim OldField As clsFieldControl.FieldSetting
        Dim savedDualChanMode, UseStressFlag As Boolean

        Try
            stopwatchGUI.Reset()
            savedDualChanMode = qst.Hardware.DualChanMode
            ' These early exits happen before any hardware or setting is changed, so nothing needs
            ' restoring yet.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            ' Both SAPresent and FSBPresent are required, and a license problem also stops the
            ' run.
            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then MyMesgBox("Can Not Run Test, because hardware is not present", , "FMRApp") : Exit Sub

            Dim SpectrumTimer As New Quasi97.CStopWatchMM
            SpectrumTimer.Reset()

            ' A True return from the calibration check ends the test before the stress or analyzer
            ' state is touched.
            If SA.CheckCalibration(0) Then Exit Sub

            If qst.OptionsParameters.AutoClearResults Then ClearResults()

            ' Recorded once so that both the normal path and Finally know whether stress
            ' parameters must be restored.
            UseStressFlag = PreConditioning.HasEnabledStressItems

            If UseStressFlag Then
                ' Parameters are stored before the stress runs, so strrestoreparams can put them
                ' back after the sweeps.
                Call PreConditioning.RunStress(StressMode.strStoreParams)
                Call PreConditioning.RunStress(StressMode.strRunStress)
            End If

            Dim curAnalyzer As Short
            Dim savedAnalyzer As Short

            ' Reads the current analyzer into curAnalyzer. It is switched only if it differs from
            ' the configured one, and the original is kept in savedAnalyzer for the end of the
            ' test.
            SA.CheckSetAnalyzer(curAnalyzer)
            savedAnalyzer = curAnalyzer
            If curAnalyzer <> gFMRSettings.SpectrumAnalyzer Then
                SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)
            End If

            ' The current SkipProcessing setting is saved here so it can be put back after the
            ' sweeps. DualChanMode, saved at the start, is forced off because this test reports
            ' DualChannelCapable False, and Finally restores it.
            Dim savedSkipProcessing As Boolean
            savedSkipProcessing = gFMRSettings.SkipProcessing
            Dim skipProc As Short
            ' A nonzero skipProc turns SkipProcessing on for the duration of the sweeps.
            SA.SkipProcessingCheck(skipProc)
            gFMRSettings.SkipProcessing = skipProc <> 0
            qst.Hardware.DualChanMode = False

            qst.Normalization.InitTest(TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            'Initialize field parameters and abort under adequate circumstances
            Dim dx As Integer = 0
            ' Builds the field list by stepping |FieldInc| from FieldFrom toward FieldTo without
            ' passing it. For example, From -100, To 100, Inc 50 gives -100, -50, 0, 50, 100. From
            ' 100, To -30, Inc 50 gives 100, 50, 0, since -50 would overshoot.
            If mvarFieldTo >= mvarFieldFrom Then
                Do While mvarFieldFrom + dx * Math.Abs(mvarFieldInc) <= mvarFieldTo
                    runSeq.Add(mvarFieldFrom + dx * Math.Abs(mvarFieldInc))
                    dx += 1
                Loop
            Else
                Do While mvarFieldFrom - dx * Math.Abs(mvarFieldInc) >= mvarFieldTo
                    runSeq.Add(mvarFieldFrom - dx * Math.Abs(mvarFieldInc))
                    dx += 1
                Loop
            End If
            ' An empty list is possible only when the loop condition fails at dx=0, which the two
            ' branches rule out for finite values; the check guards the runSeq(0) and
            ' runSeq(Count-1) indexing below.
            If runSeq.Count = 0 Then
                MyMesgBox("Check field sweep parameters", , "FMRApp") : Exit Sub
            End If
            ' Signed step in the sweep direction. It is used to pre-position the field one step
            ' before the first point and one step past the last.
            Dim stp As Single = If(mvarFieldTo >= mvarFieldFrom, 1, -1) * Math.Abs(mvarFieldInc)

            rslt = New ResultNet
            ' StartFreq is raised to SA.MinFrequency if needed, and StopFreq lowered to
            ' SA.MaxFrequency if needed. Both sweeps pass them in that order, with the step Finc
            ' kept within the analyzer's limits.
            If mvarFreqFrom < SA.MinFrequency Then
                StartFreq = SA.MinFrequency
            Else
                StartFreq = mvarFreqFrom
            End If
            If mvarFreqTo > SA.MaxFrequency Then
                StopFreq = SA.MaxFrequency
            Else
                StopFreq = mvarFreqTo
            End If
            If mvarFreqInc < SA.MinFreqInc Then
                Finc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                Finc = SA.MaxFreqInc
            Else
                Finc = mvarFreqInc
            End If
            rslt.AddParameters(colParameters)
            ' Inserted at index 0, so the newest result is always first; RaiseNewResultsAvailable
            ' later refers to it as index 0.
            colResults.Insert(0, rslt)

            AvgBaseLineOffset = 0

            ' Adds info with the elapsed time so far; it is added again at the end with the full
            ' run time.
            rslt.AddInfo(Me, CSng(SpectrumTimer.ElapsedTimems / 1000), qst.QuasiParameters.CurInfo)

            Dim mrRes As Single

            ' MR resistance is read once and passed unchanged to every RunFMRSTest call in both
            ' sweeps.
            mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)
            ' The returned setting is the field state before the test, restored at the end and
            ' again in Finally. Going to the last point first and then to one step before the
            ' first point means the first forward point is reached by a step in the sweep
            ' direction, like every later point.
            OldField = FldCntrl.SetFieldAndAngle(TestID, runSeq(runSeq.Count - 1), mvarXYAngle, 10 ^ 6)
            FldCntrl.SetFieldAndAngle(TestID, runSeq(0) - stp, mvarXYAngle, 10 ^ 6)

            ' Must run before any AddNativeResult call because it replaces the Results columns
            ' with one column per field point, which PointNum indexes below.
            FillDataColumns(rslt, runSeq)
            ' Each native row is seeded with "0" in column 1 so the rows exist before values are
            ' written per point.
            ResultDefs.AddNativeResult(rslt, myNV.Afor, "0", 1)
            ResultDefs.AddNativeResult(rslt, myNV.Ffor, "0", 1)
            ResultDefs.AddNativeResult(rslt, myNV.Wfor, "0", 1)
            ResultDefs.AddNativeResult(rslt, myNV.Arev, "0", 1)
            ResultDefs.AddNativeResult(rslt, myNV.Frev, "0", 1)
            ResultDefs.AddNativeResult(rslt, myNV.Wrev, "0", 1)

            With ResultDefs.UserResults
                For i = 0 To .Count - 1 Step 1
                    If .Item(i).Enable Then
                        ' User results get a forward and a reverse row each, matching the names
                        ' built in myRegisterResults.
                        rslt.AddResult(.Item(i).Prefix & "-FOR", "0", 1, True)
                        rslt.AddResult(.Item(i).Prefix & "-REV", "0", 1, True)
                    End If
                Next
            End With
            ReadingNumber = FirstDataColumn
            ' Forward sweep. PointNum and ReadingNumber advance together, so point j goes to
            ' Results column j+1 and Data column j+1.
            For j = 0 To runSeq.Count - 1 Step 1
                PointNum = j + 1
                If AbortTest Then Exit For
                FldCntrl.SetFieldAndAngle(TestID, runSeq(j), mvarXYAngle, 10 ^ 6)
                ' After this call and CalcFMRSResults, the code reads the latest spectrum from
                ' freqdata and ampdata and the peak values from InitialResult. CycleNoise is
                ' summed for the baseline-noise result.
                RunFMRSTest(StartFreq, StopFreq, Finc, mvarAverages, mrRes, CycleNoise)
                AvgBaseLineOffset += CycleNoise

                CalcFMRSResults(InitialResult)
                'Add the results here
                ResultDefs.AddNativeResult(rslt, myNV.Afor, InitialResult.MaxPeakAmp.ToString("F4"), PointNum)
                ResultDefs.AddNativeResult(rslt, myNV.Ffor, InitialResult.MaxFreq.ToString("F4"), PointNum)
                ResultDefs.AddNativeResult(rslt, myNV.Wfor, InitialResult.maxpw50.ToString("F4"), PointNum)


                'Save Raw spectra, for j=0
                If j = 0 Then
                    ' Rows are created only on the first point, one per frequency with column 0
                    ' holding the frequency. Every later spectrum is written into these rows by
                    ' index, so it must not have more points than the first.
                    For i = 0 To UBound(freqdata, 1) Step 1
                        rslt.Data.Rows.Add(freqdata(i))
                    Next
                End If
                'Add the data to the For Data Cycle
                For i = 0 To UBound(ampdata, 1) Step 1
                    rslt.Data.Rows(i).Item(ReadingNumber) = ampdata(i)
                Next
                ' Direction 0 selects the -FOR rows; the user-result column is j+1, matching the
                ' native results.
                CalculateUserResults(rslt, j + 1, ReadingNumber, 0, freqdata, ampdata)

                RaiseNewDataAvailable(colResults.Count, ReadingNumber, -1, ReadingNumber - 1)

                PlotCycle(ReadingNumber)
                ReadingNumber += 1

                ' Progress and DoEvents are throttled to about every 500 ms. The forward sweep
                ' covers 0 to 0.5, so with 5 points, j=2 reports 0.2.
                If stopwatchGUI.ElapsedTimems() > 500 Then
                    qst.QstStatus.ProgressDual(Me) = 0.5 * (j / runSeq.Count)
                    System.Windows.Forms.Application.DoEvents()
                    stopwatchGUI.Reset()
                End If

            Next j

            ' Places the field one step beyond the last point so the reverse sweep also approaches
            ' its first point by a step in its own direction.
            FldCntrl.Field = runSeq(runSeq.Count - 1) + stp
            ' Turns the forward sum into a mean. The reverse loop then adds N more readings, and
            ' the later division by N+1 treats that mean as one extra sample. For example, N=4
            ' with every reading 2 gives (2 + 8) / 5 = 2.
            AvgBaseLineOffset /= runSeq.Count
            ' Walking j downward while ReadingNumber keeps rising puts runSeq(N-1) in Data column
            ' N+1. This matches the descending -R column order made by FillDataColumns.
            For j = runSeq.Count - 1 To 0 Step -1
                If AbortTest Then Exit For
                PointNum = j + 1
                FldCntrl.SetFieldAndAngle(TestID, runSeq(j), mvarXYAngle, 10 ^ 6)
                RunFMRSTest(StartFreq, StopFreq, Finc, mvarAverages, mrRes, CycleNoise)
                AvgBaseLineOffset += CycleNoise
                CalcFMRSResults(InitialResult)
                'Add the data to the Rev Data Cycle
                For i = 0 To UBound(ampdata, 1) Step 1
                    rslt.Data.Rows(i).Item(ReadingNumber) = ampdata(i)
                Next
                ResultDefs.AddNativeResult(rslt, myNV.Arev, InitialResult.MaxPeakAmp.ToString("F4"), PointNum)
                ResultDefs.AddNativeResult(rslt, myNV.Frev, InitialResult.maxFreq.ToString("F4"), PointNum)
                ResultDefs.AddNativeResult(rslt, myNV.Wrev, InitialResult.maxpw50.ToString("F4"), PointNum)

                CalculateUserResults(rslt, j + 1, ReadingNumber, 1, freqdata, ampdata)

                RaiseNewDataAvailable(colResults.Count, ReadingNumber, -1, ReadingNumber - 1)
                PlotCycle(ReadingNumber)
                If stopwatchGUI.ElapsedTimems() > 500 Then
                    ' The reverse half covers 0.5 to 1. With 5 points, j=2 reports 0.5 + 0.5 × 3/5
                    ' = 0.8.
                    qst.QstStatus.ProgressDual(Me) = 0.5 + 0.5 * ((runSeq.Count - j) / runSeq.Count)
                    System.Windows.Forms.Application.DoEvents()
                    stopwatchGUI.Reset()
                End If
                ReadingNumber += 1
            Next j

            'Now that Test has been run, set field back to field before Test

            FldCntrl.RestoreFieldAngle(OldField)


            ' The flag is cleared so Finally does not run the stress restore a second time.
            If UseStressFlag Then PreConditioning.RunStress(StressMode.strrestoreparams) : UseStressFlag = False

            'Set the Analyzer back, mark inactive
            SA.CheckSetAnalyzer(curAnalyzer)
            ' Puts back the analyzer recorded before the test, but only if the current one differs
            ' from it.
            If curAnalyzer <> savedAnalyzer Then
                SA.SetAnalyzer(savedAnalyzer)
            End If
            'Set the state of the SA Processing back
            gFMRSettings.SkipProcessing = savedSkipProcessing

            If Not AbortTest Then
                ' Statistics are skipped on abort, leaving partially filled columns without
                ' summary values.
                rslt.CalcStats("RESULT", 1)
            End If

            If gFMRSettings.ScaleResults Then
                ResultDefs.AddNativeResult(rslt, myNV.Capacitance, CStr(gFMRSettings.HeadCapacitance), 1)
            End If

            ' Divides the running total by N+1 rather than N; see the note at the forward-mean
            ' step.
            AvgBaseLineOffset /= runSeq.Count + 1

            ResultDefs.AddNativeResult(rslt, myNV.BaselineNoise, AvgBaseLineOffset.ToString("F4"), 1)
            ' Grading and the normalization record run after all results, including baseline noise
            ' and capacitance, are in place.
            qst.GradingParameters.GradeTestNet(Me, 0)
            Call qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rslt)
            rslt.AddInfo(Me, CSng(SpectrumTimer.ElapsedTimems / 1000), qst.QuasiParameters.CurInfo)

            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Int32() {0})
                ' Results are logged only outside production mode, and only when the run was not
                ' aborted.
                If Not qst.QuasiParameters.ProductionMode Then qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")
        Finally
            ' Runs on success, exception or early Exit Sub. DualChanMode and the field are always
            ' put back, and the stress restore runs only if the normal path did not already do it.
            qst.Hardware.DualChanMode = savedDualChanMode
            FldCntrl.RestoreFieldAngle(OldField)
            If UseStressFlag Then PreConditioning.RunStress(StressMode.strrestoreparams)
        End Try
    End Sub

    ''' <summary>
    ''' Requests one chart point for the forward series and one for the reverse series of reading i.
    ''' </summary>
    Private Sub PlotCycle(ByVal i As Short)
        Dim PlotType As Integer

        Select Case PlotMode
            Case ePlotTransf.eFreq
                PlotType = 1
            Case ePlotTransf.eWidth
                PlotType = 2
            Case Else
                PlotType = 0
        End Select

        ' The forward series uses index 0–2 and the reverse adds 3, matching the order Afor, Ffor,
        ' Wfor, Arev, Frev, Wrev are added in RunTest. For example, eWidth requests 2 and 5.
        RaiseNewStatChartPoint(colResults.Count, PlotType, i, 0, "Pos")
        RaiseNewStatChartPoint(colResults.Count, PlotType + 3, i, 1, "Neg")
    End Sub

    Public Sub New()
        Try
            ' ResultDefs must exist before any native result or result type is registered below.
            Me.ResultDefs = New clsResultsDefinition
            PreConditioning = New clsStress
            PreConditioning.ID = "PreConditioning"

            ' Define native return values
            ResultDefs.RegisterNativeResult(myNV.Afor, "Amplitude of the highest peak for each field step on the forward field sweep", False)
            ResultDefs.RegisterNativeResult(myNV.Ffor, "Frequency of the highest peak for each field step on the forward field sweep", False)
            ResultDefs.RegisterNativeResult(myNV.Wfor, "Width of the FMR Peak for each field step on the forward field sweep", False)
            ResultDefs.RegisterNativeResult(myNV.Arev, "Amplitude of the highest peak for each field step on the reverse field sweep", False)
            ResultDefs.RegisterNativeResult(myNV.Frev, "Frequency of the highest peakfor each field step on the reverse field sweep", False)
            ResultDefs.RegisterNativeResult(myNV.Wrev, "Width of the FMR Peakfor each field step on the reverse field sweep", False)
            ' Baseline noise and capacitance are single values rather than per-point rows, and are
            ' registered with the opposite flag from the six sweep results.
            ResultDefs.RegisterNativeResult(myNV.BaselineNoise, "", True)
            ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)

            ' Define possible results
            ResultDefs.RegisterResultType(myRsType.marker, "Enter single frequency at which to report the value.", New String() {})
            ResultDefs.RegisterResultType(myRsType.intnoise, "Enter two frequencies, separated by semicolon, for calculating noise integral.", New String() {})
            ' The dictionary is rebuilt after all native results are registered, and the enabled
            ' names are then loaded into colResultNames.
            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)


            ' The second argument of each parameter is the name of a property of this class, so
            ' renaming a property means updating its string here.
            colParameters.Add(New Quasi97.clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field Angle (deg)", "FieldAngle", Me, FieldAngle.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field From (Oe)", "FieldFrom", Me, FieldFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field To (Oe)", "FieldTo", Me, FieldTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field Inc (Oe)", "FieldInc", Me, FieldInc.GetType, True, True, Nothing, Nothing))
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try

    End Sub

    ''' <summary>
    ''' Only ever clears rtnValidFlag, so a value is accepted unless one of these checks fails.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim TestArr() As String

        Select Case rsltType
            Case myRsType.intnoise
                ' Integral noise needs at least two semicolon-separated numeric fields, and any
                ' further fields are ignored. "1.5;3" passes, while "2" or "a;3" fails and is
                ' replaced by "1;2".
                TestArr = ParamValue.Split(";"c)

                If UBound(TestArr) = 0 Then
                    rtnValidFlag = False
                Else
                    If Not IsNumeric(TestArr(0)) Or Not IsNumeric(TestArr(1)) Then
                        rtnValidFlag = False
                    End If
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
    ''' The two-column matrix of frequency and amplitude is built once per call, and only when at
    ''' least one user result is enabled. It then feeds CalcMarker or CalcIntegralNoise for each
    ''' enabled definition.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As ResultNet, ByRef columnNum As Short, ByRef RawSpectraColumn As Short, ByRef SweepDirection As Short, freq As Double(), AmpData As Double())
        Dim i As Short, k As Short
        Dim siUsrResult As Double
        Dim data As Double(,) = Nothing

        Try
            With ResultDefs.UserResults
                For i = 0 To .Count - 1
                    If .Item(i).Enable Then
                        If data Is Nothing Then
                            ' The row count comes from freq, so AmpData must have at least as many
                            ' elements.
                            ReDim data(UBound(freq), 1)
                            For k = 0 To UBound(data)
                                data(k, 0) = freq(k)
                                data(k, 1) = AmpData(k)
                            Next
                        End If

                        Select Case .Item(i).ResultType
                            Case myRsType.marker
                                siUsrResult = CalcMarker(data, .Item(i).ResultParameters)
                            Case myRsType.intnoise
                                siUsrResult = CalcIntegralNoise(data, .Item(i).ResultParameters)
                        End Select

                        ' SweepDirection 0 writes to the -FOR row and any other value to the -REV
                        ' row, in the caller's point column.
                        If SweepDirection = 0 Then
                            rslt.AddResult(.Item(i).Prefix & "-FOR", siUsrResult, columnNum, True)
                        Else
                            rslt.AddResult(.Item(i).Prefix & "-REV", siUsrResult, columnNum, True)
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try

    End Sub

    ''' <summary>
    ''' With runseq -50, 0, 50, the Data columns become the frequency column, then -50.0 Oe-F, 0.0
    ''' Oe-F, 50.0 Oe-F, then 50.0 Oe-R, 0.0 Oe-R, -50.0 Oe-R. The Results table gets one column per
    ''' field point after its last existing column is removed.
    ''' </summary>
    Public Sub FillDataColumns(ByRef rslt As ResultNet, ByVal runseq As List(Of Single))
        Dim i As Integer
        'Remove the FMR Result
        rslt.Results.Columns.RemoveAt(rslt.Results.Columns.Count - 1)

        With rslt.Data.Columns
            .Clear()
            .Add("Freq (GHz) \ Amp" & Unit, GetType(Single))
            For i = 0 To runseq.Count - 1 Step 1
                .Add(runseq(i).ToString("F1") & " Oe-F", GetType(Single))
                AddNonUnique(rslt.Results.Columns, runseq(i).ToString("F1") & " Oe", GetType(Single))
            Next
            For i = runseq.Count - 1 To 0 Step -1
                .Add(runseq(i).ToString("F1") & " Oe-R", GetType(Single))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Forward and reverse spectra for the same field point get the same shade index, red for
    ''' forward and lime for reverse.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, ByVal dataColIDX As Integer, ByRef cl As Color, ByRef LineType As Integer)
        Try
            ' PointCount is N, the number of field points, because the data table has one
            ' frequency column plus 2N spectrum columns.
            Dim PointCount As Integer = (colResults(colResults.Count - ridx1).Data.Columns.Count - 1) \ 2
            If dataColIDX > PointCount Then
                ' Maps reverse column 2N-k back to shade k. With N=5, column 6 (runSeq(4)) becomes
                ' 4, the same shade as forward column 5.
                dataColIDX = (PointCount << 1) - dataColIDX
                cl = Quasi97.ColorTransform.CreateSubsetColor(Color.Lime, PointCount, dataColIDX, False)
            Else
                ' Forward columns 1..N become shade indexes 0..N-1.
                dataColIDX -= 1
                cl = Quasi97.ColorTransform.CreateSubsetColor(Color.Red, PointCount, dataColIDX, False)
            End If
            LineType = 0
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GetSeriesColor")
        End Try
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return MyBase.GenericCheckRecords(NewDBase, myTable)
    End Function

    ''' <summary>
    ''' The stress and result-definition objects get this test's Setup and TestID before their own
    ''' SetDBase, so they address this test's records.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        MyBase.GenericSetDBase(DBPtr, NewDBase)
        PreConditioning.OwnerSetupNumber = Setup
        PreConditioning.OwnerTestID = TestID
        PreConditioning.SetDBase(NewDBase, Nothing)
        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    ''' <summary>
    ''' Removes this test's settings row, its stored stress sequence and its result definitions.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        MyBase.GenericRemoveRecord(DBPtr, myTable)
        If PreConditioning IsNot Nothing Then PreConditioning.DeleteStressFromDB()
        ResultDefs.DeleteTestFromDB()
    End Sub

    ''' <summary>
    ''' Values are assigned straight to the backing fields, so the property range checks do not
    ''' apply to restored data.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim dr As OleDbDataReader
        Try
            DBPtr.Open()
            Dim cmdRead As New OleDb.OleDbCommand("SELECT * FROM " & myTable & " WHERE Setup=" & Setup)
            cmdRead.Connection = DBPtr
            cmdRead.ExecuteScalar()
            dr = cmdRead.ExecuteReader
            ' A missing row for this Setup is created with only the Setup column filled, then read
            ' back, so the remaining columns come from the table's defaults.
            If Not dr.Read Then   'If the Q test is new and the TestID not in direcotry yet
                dr.Close()
                Dim cmdInsert As OleDb.OleDbCommand = New OleDbCommand("INSERT INTO " & myTable & " (Setup) VALUES (" & Setup & ")", DBPtr)
                cmdInsert.ExecuteNonQuery()
                cmdRead.ExecuteNonQuery()
                dr = cmdRead.ExecuteReader
                dr.Read()     'Move the pointer to the first record
            End If

            If dr IsNot Nothing Then
                mvarAverages = dr("Averages")
                mvarFieldFrom = dr("FieldFrom")
                mvarFieldTo = dr("FieldTo")
                mvarFieldInc = dr("FieldInc")
                mvarFreqFrom = dr("FreqFrom")
                mvarFreqTo = dr("FreqTo")
                ' The RBW column holds the frequency step.
                mvarFreqInc = dr("RBW")
                mvarXYAngle = dr("FieldAngle")
                PlotMode = dr("PlotMode")
                topplotpercent = dr("TopPlotPercent")
            End If

            Call PreConditioning.RestoreParameters(TestID, Setup)
            Call ResultDefs.RestoreParameters()
            ' Result names are rebuilt after ResultDefs reloads, so the enable flags read from the
            ' database take effect.
            myRegisterResults()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            ' The connection is closed whether or not the read succeeded.
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    Public Overrides Sub StoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim dtTbl As New DataTable
        ' The command builder generates the UPDATE from this SELECT. Brackets quote the column
        ' names in the generated SQL.
        Dim Adp As New OleDb.OleDbDataAdapter("SELECT * FROM " & myTable & " WHERE Setup=" & Setup, DBPtr)
        Dim comm As OleDb.OleDbCommandBuilder = New OleDbCommandBuilder(Adp)
        comm.QuotePrefix = "["
        comm.QuoteSuffix = "]"
        Try
            DBPtr.Open()
            Adp.UpdateCommand = comm.GetUpdateCommand
            ' A new row is added when none exists for this Setup, so the first save of a setup has
            ' a row to fill.
            If Adp.Fill(dtTbl) = 0 Then dtTbl.Rows.Add()    'if no data in the Table, add a place holder to the row collection
            dtTbl.Rows(0)("Setup") = Setup
            dtTbl.Rows(0)("FieldAngle") = mvarXYAngle
            dtTbl.Rows(0)("FreqFrom") = mvarFreqFrom
            dtTbl.Rows(0)("FreqTo") = mvarFreqTo
            dtTbl.Rows(0)("RBW") = mvarFreqInc
            dtTbl.Rows(0)("Averages") = mvarAverages
            dtTbl.Rows(0)("FieldFrom") = mvarFieldFrom
            dtTbl.Rows(0)("FieldTo") = mvarFieldTo
            dtTbl.Rows(0)("FieldInc") = mvarFieldInc
            dtTbl.Rows(0)("PlotMode") = PlotMode
            dtTbl.Rows(0)("TopPlotPercent") = topplotpercent
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try

        Try
            ' Writes the row back, then saves the stress sequence and result definitions under the
            ' same TestID and Setup.
            Adp.Update(dtTbl)
            Call PreConditioning.StoreParametersNew(TestID, Setup)
            Call ResultDefs.StoreParameters()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    'If a Q-Test ever has a result per cylec, this function has to be overwritten
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        ' Empties the whole result list, so the next run's result is again at index 0, and
        ' notifies listeners.
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            ContainsGraph = -1
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            ContainsResultPerCycle = True
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            ' Declares sweep, bias-sweep, adaptive-parameter, registered-parameter and local-abort
            ' support by combining the flags.
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' Row labels for the native results. They are used both when registering in New and when
    ''' writing values in RunTest, so each string must stay identical across both.
    ''' </summary>
    Public Class nV
        Public Afor As String = "Amplitude-FOR " & Unit
        Public Ffor As String = "Frequency-FOR (GHz)"
        Public Wfor As String = "Width-FOR (GHz)"
        Public Arev As String = "Amplitude-REV " & Unit
        Public Frev As String = "Frequency-REV (GHz)"
        Public Wrev As String = "Width-REV (GHz)"
        Public MrRes As String = "MR Resistance (Ohm)"
        Public BaselineNoise As String = "Baseline Noise" & Unit
        Public Capacitance As String = "Capacitance (pF)"
    End Class

    ''' <summary>
    ''' Result-type keys compared in ResultDefs_ValidateParameter and CalculateUserResults. They
    ''' must match the strings registered in New.
    ''' </summary>
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class

End Class
