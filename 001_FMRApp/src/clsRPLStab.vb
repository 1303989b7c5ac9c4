' Runs a stability test that sweeps a spectrum analyzer over a frequency band, first with a bias
' field applied in the positive direction and then in the negative direction. For each cycle it
' records peak amplitude, peak frequency and width for both directions, plus their differences.
' Parameters are set through validated properties and kept in one database row per setup by
' RestoreParameters and StoreParameters. Those two methods also pass the database to the
' preconditioning stress object and the result-definition object. RunTest fills a ResultNet and
' per-cycle native and user results, then puts back the hardware state it changed, with field,
' dual-channel mode and stress also restored in its Finally block.
Option Strict On
Option Explicit On
Imports Quasi97


Public Class clsRPLStab : Inherits FMRSuiteTest
    ''' <summary>
    ''' Database table holding one parameter row per Setup, used by RestoreParameters,
    ''' StoreParameters, CheckRecords and RemoveRecord.
    ''' </summary>
    Private myTable As String = "RPLTStab"
    ''' <summary>
    ''' Connection assigned by GenericSetDBase in SetDBase. RestoreParameters and StoreParameters
    ''' exit at once while it is Nothing.
    ''' </summary>
    Private DBPtr As OleDb.OleDbConnection
    Private Const ErrModID As String = "clsRPLTStability: "
    Public PreConditioning As clsStress
    Public myNV As New nV
    Private myRsType As New rsTypes

    Private mvarfield As Single
    Private mvarXYAngle As Single
    Private mvarFreqFrom As Single
    Private mvarFreqTo As Single
    Private mvarFreqInc As Single
    Private mvarAverages As Short
    ''' <summary>
    ''' Defaults to one cycle so a new test sweeps at least once before any parameters are restored.
    ''' </summary>
    Private mvarcycles As Short = 1
    ''' <summary>
    ''' Only stored and restored here. It is written back as the TopPlotPercent column.
    ''' </summary>
    Public TopPlotPercent As Single = 50

    ''' <summary>
    ''' Accepts 1 through 999 and silently keeps the old value otherwise, so 0 or 1000 leaves Cycles
    ''' unchanged. The value is narrowed to Short for storage.
    ''' </summary>
    Public Overrides Property Cycles() As Integer
        Get
            Return mvarcycles
        End Get
        Set(ByVal value As Integer)
            If value > 0 And value < 1000 Then
                mvarcycles = CShort(value)
            End If
        End Set
    End Property

    Public Property FreqInc() As Single
        Get
            Return mvarFreqInc
        End Get
        Set(ByVal value As Single)
            ' The analyzer's own step limits apply unless the test is external-spectrum capable,
            ' in which case a fixed wider range is checked. RunTest still clamps the step to the
            ' analyzer limits before sweeping.
            If Not ExternalSpectrumCapable Then
                If ValidateItem(value, SA.MinFreqInc, SA.MaxFreqInc, "Frequency Step") Then
                    mvarFreqInc = value
                Else
                    Exit Property
                End If
            Else
                If ValidateItem(value, 0.2!, 20000.0F, "Frequency Step") Then mvarFreqInc = value
            End If
        End Set
    End Property

    Public Property Averages() As Short
        Get
            Return mvarAverages
        End Get
        Set(ByVal value As Short)
            If ValidateItem(value, SA.MinAverages, SA.MaxAverages, "Averages") Then
                mvarAverages = value
            Else
                Exit Property
            End If
        End Set
    End Property

    Public Property FreqTo() As Single
        Get
            Return mvarFreqTo
        End Get
        Set(ByVal value As Single)
            ' The lower bound is the current FreqFrom, so FreqTo cannot be set below it. To move
            ' the band upward, for example from 1–5 to 6–8, set FreqTo to 8 before setting
            ' FreqFrom to 6.
            If Not ExternalSpectrumCapable Then
                If ValidateItem(value, mvarFreqFrom, SA.MaxFrequency, "Frequency To") Then
                    mvarFreqTo = value
                Else
                    Exit Property
                End If
            Else
                If ValidateItem(value, mvarFreqFrom, 20.0F, "Frequency To") Then mvarFreqTo = value
            End If
        End Set
    End Property

    Public Property FreqFrom() As Single
        Get
            Return mvarFreqFrom
        End Get
        Set(ByVal value As Single)
            If Not ExternalSpectrumCapable Then
                ' The upper bound is the current FreqTo, so FreqFrom is rejected when it exceeds
                ' the present end of the band. The order in which the two limits are assigned
                ' therefore matters.
                If ValidateItem(value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = value
                Else
                    Exit Property
                End If
            Else
                If ValidateItem(value, 0.0F, mvarFreqTo, "Frequency From") Then mvarFreqFrom = value
            End If
        End Set
    End Property

    Public Property Field() As Single
        Get
            Return mvarfield
        End Get
        Set(ByVal value As Single)
            With FldCntrl
                ' The range is symmetric about zero because RunTest also applies the negated field
                ' for the negative sweep. Any accepted value keeps both directions within
                ' MaxField.
                If ValidateItem(value, -.MaxField(0, 0), .MaxField(0, 0), "Field") Then
                    mvarfield = value
                Else
                    Exit Property
                End If
            End With
        End Set
    End Property

    Public Property FieldAngle() As Single
        Get
            FieldAngle = mvarXYAngle
        End Get
        Set(ByVal value As Single)
            If ValidateItem(value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "FieldAngle") Then
                mvarXYAngle = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No XZ angle is applied by this test; the property always reports 0.
    ''' </summary>
    Public ReadOnly Property XZAngle() As Single
        Get
            XZAngle = 0.0F
        End Get
    End Property



    ''' <summary>
    ''' Sweeps the band once with +Field and once with −Field in each cycle. It writes both
    ''' amplitude traces into a shared table and derives per-cycle results. It only proceeds when a
    ''' head is selected, the hardware is present and licensed, and the analyzer calibration check
    ''' returns 0.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim sweepNoise As Double
        Dim swatch As New CStopWatchMM
        Dim posResult As New FMRBasicResult(Of Double)
        Dim negResult As New FMRBasicResult(Of Double)
        Dim PlotWatch As New CStopWatchMM

        Dim i As Short
        Dim cyc As Short
        Dim noiseSum As Double
        Dim FSett As clsFieldControl.FieldSetting
        Dim StressOn As Boolean
        Dim DualChanPreviousState As Boolean
        Dim savedAnalyzer As Short
        Try
            PlotWatch.Reset()
            ' Captured before any early exit so the Finally block can put dual-channel mode back
            ' on every path.
            DualChanPreviousState = qst.Hardware.DualChanMode

            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present", MsgBoxStyle.OkOnly, "FMRApp")
                Exit Sub

            End If

            swatch.Reset()
            If Not (SA.CheckCalibration(0) <> 0) Then

                ClearResults()

                ' The stress parameters are stored before the stress runs so they can be restored
                ' after the loop and in Finally.
                StressOn = PreConditioning.HasEnabledStressItems
                If StressOn Then
                    PreConditioning.RunStress(StressMode.strStoreParams)
                    PreConditioning.RunStress(StressMode.strRunStress)
                End If

                Dim curAnalyzer As Short
                Dim savedSkipProcessing As Boolean

                ' savedAnalyzer keeps the analyzer in use before the test, which is put back
                ' after the loop.
                SA.CheckSetAnalyzer(curAnalyzer)
                savedAnalyzer = curAnalyzer
                ' The analyzer is only switched when the one in use differs from the configured
                ' one. This avoids an unnecessary SetAnalyzer call.
                If curAnalyzer <> gFMRSettings.SpectrumAnalyzer Then
                    SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)
                End If

                ' The global flag is overwritten from the analyzer for the duration of the test
                ' and restored from this copy after the loop.
                savedSkipProcessing = gFMRSettings.SkipProcessing
                Dim SkipPr As Short
                SA.SkipProcessingCheck(SkipPr)
                gFMRSettings.SkipProcessing = (SkipPr <> 0)

                ' The test does not support dual-channel operation, so the mode is forced off here
                ' and restored in Finally.
                qst.Hardware.DualChanMode = False

                qst.Normalization.InitTest(TestID, -1)
                qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)
                Dim FreqSwResults As ResultNet
                Dim CycleN As Integer

                FreqSwResults = New ResultNet()
                ' The last default column of the summary table is dropped. One Single column per
                ' cycle is then added, named "1" to "N".
                FreqSwResults.Results.Columns.RemoveAt(FreqSwResults.Results.Columns.Count - 1)
                For CycleN = 1 To mvarcycles
                    FreqSwResults.Results.Columns.Add(CycleN.ToString(), GetType(Single))
                Next CycleN

                Dim AdjFromFreq As Single
                ' The stored band may exceed what the current analyzer supports, for example when
                ' it was entered under the external-spectrum limits. Each end and the step are
                ' clamped to the analyzer limits. A FreqInc below SA.MinFreqInc sweeps at
                ' SA.MinFreqInc.
                If mvarFreqFrom < SA.MinFrequency Then AdjFromFreq = SA.MinFrequency Else AdjFromFreq = mvarFreqFrom
                Dim AdjToFreq As Single
                If mvarFreqTo > SA.MaxFrequency Then AdjToFreq = SA.MaxFrequency Else AdjToFreq = mvarFreqTo

                Dim FreqStp As Single
                If mvarFreqInc < SA.MinFreqInc Then
                    FreqStp = SA.MinFreqInc
                ElseIf mvarFreqInc > SA.MaxFreqInc Then
                    FreqStp = SA.MaxFreqInc
                Else
                    FreqStp = mvarFreqInc
                End If

                FreqSwResults.AddParameters(colParameters)

                ' Column 0 holds frequency, and cycle c owns columns 2c−1 (+) and 2c (−). With 2
                ' cycles the columns are Freq, "1 +", "1 -", "2 +", "2 -".
                With FreqSwResults.Data.Columns
                    .Clear()
                    .Add("Freq (GHz) \ Amp" & Unit, GetType(Single))
                    For CycleN = 1 To Cycles
                        .Add(CycleN.ToString & " +")
                        .Add(CycleN.ToString & " -")
                    Next
                End With
                ' The new result is inserted at the front of colResults. GetSeriesColor and the
                ' raised events address it by colResults.Count.
                colResults.Insert(0, FreqSwResults)

                ' Elapsed time is recorded in seconds now and again after the loop, so the final
                ' info reflects the full run.
                FreqSwResults.AddInfo(Me, swatch.ElapsedTimems / 1000.0F, qst.QuasiParameters.CurInfo)
                Dim mrRes As Single
                ' The MR resistance is read once before the loop and reported unchanged for every
                ' cycle.
                mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10)

                ' FSett keeps the setting returned by the first call. It is used to restore the
                ' field after the loop and in Finally.
                FSett = FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle, 1000000.0F)
                Dim count As Short
                count = 0
                For cyc = 1 To mvarcycles
                    If AbortTest Then Exit For
                    ' Each earlier cycle ended at the negative field, so cycles after the first
                    ' re-apply the positive field before sweeping.
                    If cyc > 1 Then
                        FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle, 1000000.0F)
                    End If

                    RunFMRSTest(AdjFromFreq, AdjToFreq, FreqStp, mvarAverages, mrRes, sweepNoise)
                    ' noiseSum adds sweepNoise from the positive and negative sweeps, and Baseline
                    ' Noise reports their mean. For example, 0.4 and 0.6 report 0.5.
                    noiseSum = sweepNoise
                    CalcFMRSResults(posResult)

                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Apos, posResult.MaxPeakAmp.ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Fpos, posResult.MaxFreq.ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Wpos, posResult.maxpw50.ToString("F4"), cyc)

                    ' Frequency rows are created only in the first cycle. Later cycles write
                    ' amplitudes into these existing rows by index, so every sweep must return no
                    ' more points than the first one.
                    If (cyc = 1) Then
                        For i = 0 To CShort(UBound(FreqData))
                            FreqSwResults.Data.Rows.Add(New Object() {FreqData(i)})
                        Next i
                    End If
                    ' count advances once per sweep and selects the amplitude column. Cycle 1
                    ' writes columns 1 and 2, cycle 2 writes columns 3 and 4.
                    count += CShort(1)
                    For i = 0 To CShort(UBound(AmpData))
                        FreqSwResults.Data.Rows(i)(count) = AmpData(i)
                    Next i

                    Dim posAmpData() As Double
                    posAmpData = Nothing
                    ' posAmpData keeps the positive-sweep amplitudes for the user results, because
                    ' the negative sweep below refills AmpData.
                    ArrayCopy(AmpData, posAmpData)
                    ' Signals that the column just filled is ready for plotting, passing the new
                    ' column index and the one before it.
                    Me.RaiseNewDataAvailable(colResults.Count, count, -1, count - CShort(1))

                    ' The field is reversed with the same angle, and the same band, step and
                    ' averages are used for the negative sweep.
                    FldCntrl.SetFieldAndAngle(TestID, -mvarfield, mvarXYAngle, 1000000.0F)
                    RunFMRSTest(AdjFromFreq, AdjToFreq, FreqStp, mvarAverages, mrRes, sweepNoise)
                    noiseSum += sweepNoise
                    CalcFMRSResults(negResult)

                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Aneg, negResult.MaxPeakAmp.ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Fneg, negResult.MaxFreq.ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Wneg, negResult.maxpw50.ToString("F4"), cyc)

                    count += CShort(1)
                    For i = 0 To CShort(UBound(AmpData))
                        FreqSwResults.Data.Rows(i)(count) = AmpData(i)
                    Next i

                    Me.RaiseNewDataAvailable(colResults.Count, count, -1, count - CShort(1))

                    ' Deltas are positive minus negative. For example, a +sweep peak of 1.2 and a
                    ' −sweep peak of 0.9 give "0.3000".
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Adelta, (posResult.MaxPeakAmp - negResult.MaxPeakAmp).ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Fdelta, (posResult.MaxFreq - negResult.MaxFreq).ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.Wdelta, (posResult.maxpw50 - negResult.maxpw50).ToString("F4"), cyc)
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.MrRes, CStr(mrRes), cyc)
                    ' Capacitance is reported only when results are scaled. Otherwise that native
                    ' result gets no value for the cycle.
                    If gFMRSettings.ScaleResults Then
                        ResultDefs.AddNativeResult(FreqSwResults, myNV.Capacitance, CStr(gFMRSettings.HeadCapacitance), cyc)
                    End If
                    ResultDefs.AddNativeResult(FreqSwResults, myNV.BaselineNoise, (noiseSum / 2.0).ToString("F4"), cyc)

                    ' AmpData still holds the negative sweep here, while posAmpData holds the
                    ' positive one.
                    CalculateUserResults(FreqSwResults, cyc, FreqData, posAmpData, AmpData)

                    ' Progress and message pumping run at most about every 500 ms. DoEvents lets
                    ' the UI react, including setting AbortTest, which is checked at the top of
                    ' the next cycle. With cycle 3 of 10, progress is set to 0.3.
                    If PlotWatch.ElapsedTimems > 500 Then
                        qst.QstStatus.ProgressDual(Me) = CSng(cyc) / mvarcycles
                        System.Windows.Forms.Application.DoEvents()
                        PlotWatch.Reset()
                    End If

                    PlotCycle(cyc)
                Next cyc

                FldCntrl.RestoreFieldAngle(FSett)

                ' StressOn is cleared after the restore so the Finally block does not restore the
                ' stress parameters a second time.
                If StressOn Then
                    PreConditioning.RunStress(StressMode.strrestoreparams)
                    StressOn = False
                End If

                SA.CheckSetAnalyzer(curAnalyzer)
                If curAnalyzer <> savedAnalyzer Then SA.SetAnalyzer(savedAnalyzer)

                gFMRSettings.SkipProcessing = savedSkipProcessing
                ' Statistics, grading and the normalization record are computed even when the loop
                ' was aborted early. Only the notifications and logging below depend on AbortTest.
                FreqSwResults.CalcStats("RESULT", 1)
                qst.GradingParameters.GradeTestNet(Me, 0)
                qst.Normalization.AddResultforRecordNET(TestID, Setup, "", FreqSwResults)

                FreqSwResults.AddInfo(Me, swatch.ElapsedTimems / 1000.0F, qst.QuasiParameters.CurInfo)

                If Not AbortTest Then
                    Me.RaiseNewInfoAvailable()
                    Me.RaiseNewResultsAvailable(New Int32() {0})

                    ' Results are logged only outside production mode.
                    If Not qst.QuasiParameters.ProductionMode Then
                        qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
                    End If

                End If
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")
        Finally
            ' Runs on success, abort and exception alike, so the field, dual-channel mode and any
            ' stress left active are always put back.
            qst.Hardware.DualChanMode = DualChanPreviousState
            FldCntrl.RestoreFieldAngle(FSett)
            If StressOn Then PreConditioning.RunStress(StressMode.strrestoreparams)
        End Try
    End Sub

    ''' <summary>
    ''' ridx1 is counted from the end of colResults, so ridx1 = colResults.Count picks index 0, the
    ''' result RunTest inserted. CyclesN counts the amplitude columns, excluding frequency, which is
    ''' twice the cycle count. Each result gets a base colour rotated through VividColors, and each
    ''' column gets a shade of it. Odd columns (+) and even columns (−) get different line types:
    ''' column 1 gives 0 and column 2 gives 2.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ridx1 As Int32, dataColIDX As Int32, ByRef cl As System.Drawing.Color, ByRef LineType As Int32)
        Try
            Dim CyclesN As Int32 = colResults(colResults.Count - (ridx1)).Data.Columns.Count - 1
            cl = ColorTransform.CreateSubsetColor(VividColors((2 + (ridx1 - 1)) Mod VividColors.Length), CyclesN, dataColIDX, False)
            If (dataColIDX - 1) Mod 2 = 0 Then LineType = 0 Else LineType = 2
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GetSeriesColor")
        End Try
    End Sub

    Public Sub New()
        Try
            ' Result definitions must exist before the native results and user result types are
            ' registered on them below.
            ResultDefs = New clsResultsDefinition

            PreConditioning = New clsStress
            PreConditioning.ID = "PreConditioning"

            With ResultDefs
                .RegisterNativeResult(myNV.Fpos, "", True)
                .RegisterNativeResult(myNV.Apos, "", True)
                .RegisterNativeResult(myNV.Wpos, "", True)
                .RegisterNativeResult(myNV.Fneg, "", True)
                .RegisterNativeResult(myNV.Aneg, "", True)
                .RegisterNativeResult(myNV.Wneg, "", True)
                .RegisterNativeResult(myNV.Fdelta, "", True)
                .RegisterNativeResult(myNV.Adelta, "", True)
                .RegisterNativeResult(myNV.Wdelta, "", True)
                .RegisterNativeResult(myNV.MrRes, "", True)
                .RegisterNativeResult(myNV.BaselineNoise, "", True)
                .RegisterNativeResult(myNV.Capacitance, "", True)

                .RegisterResultType(myRsType.MarkerP, "Enter single frequency at which to report the value")
                .RegisterResultType(myRsType.Markern, "Enter single frequency at which to report the value")
                .RegisterResultType(myRsType.IntNoiseP, "Enter two frequencies, separated by semicolon, for calculating noise integral.")
                .RegisterResultType(myRsType.IntNoiseN, "Enter two frequencies, separated by semicolon, for calculating noise integral.")
                ' The name dictionary is rebuilt after all registrations and before the names are
                ' exported to colResultNames.
                .RebuildNRDict()
                .RegisterResults(colResultNames)
            End With


            ' Each parameter is bound by its property name as a string, so these names must match
            ' the property names exactly.
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Field (Oe)", "Field", Me, Field.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("FreqInc", "FreqInc", Me, FreqInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Field Angle (deg)", "FieldAngle", Me, FieldAngle.GetType, True, True, Nothing, Nothing))

            colParameters.Add(New clsTestParam("Cycles", "Cycles", Me, Cycles.GetType, True, True, Nothing, Nothing))

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the text a user enters for a user result. Noise integrals need at least two numeric
    ''' values separated by ";", for example "1.5;3". A single value such as "2" or a non-numeric
    ''' part marks the entry invalid and resets it to "1;2". Only the first two parts are checked.
    ''' Markers need one numeric value and fall back to "0". The flag is only ever cleared here,
    ''' never set.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim vals() As String

        Select Case rsltType
            Case myRsType.IntNoiseN, myRsType.IntNoiseP
                vals = ParamValue.Split(";"c)
                If UBound(vals) = 0 Then
                    rtnValidFlag = False
                ElseIf Not IsNumeric(vals(0)) Or Not IsNumeric(vals(1)) Then
                    rtnValidFlag = False
                End If
                If Not rtnValidFlag Then
                    ParamValue = "1;2"
                End If

            Case myRsType.Markern, myRsType.MarkerP
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Evaluates each enabled user result for one cycle from the two sweeps, adding the value under
    ''' the item's prefix and cycle number. The two-column arrays are built only once, when the
    ''' first enabled item is met, so nothing is allocated when all items are disabled. Column 0
    ''' holds frequency and column 1 holds amplitude. Both sets share fdata, so posData and negData
    ''' must be at least as long as fdata.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As Quasi97.ResultNet, ByRef cyclenum As Short, ByVal fdata As Double(), ByVal posData As Double(), ByVal negData As Double())
        Dim PItem As clsResultsDefinition.UsrResultItem
        Dim ResultValue As Double
        Dim DataSet As Double(,) = Nothing
        Dim DataSetNeg As Double(,) = Nothing
        Dim i As Short

        Try
            With ResultDefs.UserResults
                For idx As Short = 0 To CShort(.Count - 1)
                    PItem = .Item(idx)
                    If PItem.Enable Then
                        If DataSet Is Nothing Then
                            ReDim DataSet(UBound(fdata), 1), DataSetNeg(UBound(fdata), 1)
                            For i = 0 To CShort(UBound(fdata))
                                DataSet(i, 0) = fdata(i) : DataSetNeg(i, 0) = fdata(i)
                                DataSet(i, 1) = posData(i) : DataSetNeg(i, 1) = negData(i)
                            Next i
                        End If

                        Select Case PItem.ResultType
                            Case myRsType.MarkerP
                                ResultValue = CalcMarker(DataSet, PItem.ResultParameters)
                            Case myRsType.Markern
                                ResultValue = CalcMarker(DataSetNeg, PItem.ResultParameters)
                            Case myRsType.IntNoiseP
                                ResultValue = CalcIntegralNoise(DataSet, PItem.ResultParameters)
                            Case myRsType.IntNoiseN
                                ResultValue = CalcIntegralNoise(DataSetNeg, PItem.ResultParameters)
                        End Select

                        rslt.AddResult(PItem.Prefix, ResultValue, cyclenum, False)
                    End If
                Next idx
            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)
        ' Delegates to the shared check with this test's table.
        Return GenericCheckRecords(NewDBase, myTable)
    End Function

    Public Overloads Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        ' The owner setup and test ID are assigned before each child SetDBase so that their
        ' records are tied to this test.
        MyBase.GenericSetDBase(DBPtr, NewDBase)

        PreConditioning.OwnerSetupNumber = Setup
        PreConditioning.OwnerTestID = TestID
        PreConditioning.SetDBase(NewDBase, Nothing)

        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    Public Overrides Sub RemoveRecord()
        ' Deletes this test's parameter row and then the preconditioning and result-definition
        ' records that share its setup.
        MyBase.GenericRemoveRecord(DBPtr, myTable)
        If Not PreConditioning Is Nothing Then PreConditioning.DeleteStressFromDB()
        ResultDefs.DeleteTestFromDB()

    End Sub

    ''' <summary>
    ''' Loads the parameter row for the current Setup. If none exists, it inserts a row containing
    ''' only Setup and reads it again, so the remaining columns come from the table's defaults.
    ''' Fields are assigned directly and bypass property validation, except Cycles, which goes
    ''' through its setter and keeps the old value if the stored one is out of range.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim Rdr As OleDb.OleDbDataReader
        Dim OleDbCommand2 As OleDb.OleDbCommand
        Try
            DBPtr.Open()

            OleDbCommand2 = New OleDb.OleDbCommand("SELECT * FROM " & myTable & " WHERE Setup=" & Setup)
            OleDbCommand2.Connection = DBPtr
            OleDbCommand2.ExecuteScalar()
            Rdr = OleDbCommand2.ExecuteReader()
            If Not Rdr.Read Then
                Rdr.Close()
                Dim OleDbComm3 As New OleDb.OleDbCommand("INSERT INTO " & myTable & " (Setup) VALUES (" & Setup & ")", DBPtr)
                OleDbComm3.ExecuteNonQuery()
                OleDbCommand2.ExecuteNonQuery()
                Rdr = OleDbCommand2.ExecuteReader()
                Rdr.Read()
            End If
            If Not Rdr Is Nothing Then
                mvarAverages = CShort(Rdr("Averages"))
                mvarfield = CSng(Rdr("Field"))
                mvarFreqFrom = CSng(Rdr("FreqFrom"))
                mvarFreqTo = CSng(Rdr("FreqTo"))
                ' The frequency step is stored in the RBW column.
                mvarFreqInc = CSng(Rdr("RBW"))
                mvarXYAngle = CSng(Rdr("XYAngle"))
                Cycles = CInt(Rdr("Cycles"))
                ' PlotMode is stored one higher than in memory, matching the +1 in
                ' StoreParameters. A stored 0 reads as −1 and is clamped to 0 below.
                PlotMode = CShort(Rdr("PlotMode")) - 1S
                TopPlotPercent = CShort(Rdr("TopPlotPercent"))

            End If

            If PlotMode < 0 Then PlotMode = 0

            PreConditioning.RestoreParameters(TestID, Setup)

            ResultDefs.RestoreParameters()
            ' Names are registered again after restoring, because the restored user results can
            ' change colResultNames.
            ResultDefs.RegisterResults(colResultNames)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    Public Overrides Sub StoreParameters()
        If DBPtr Is Nothing Then Exit Sub
        Dim MyDataSet As New DataTable
        ' The command builder derives the UPDATE statement from this SELECT. The square-bracket
        ' quoting keeps column names safe to use as identifiers in the generated SQL.
        Dim Dadapter As New OleDb.OleDbDataAdapter("SELECT * FROM " & myTable & " WHERE Setup=" & Setup, DBPtr)
        Dim DBComm As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(Dadapter)

        DBComm.QuotePrefix = "["
        DBComm.QuoteSuffix = "]"

        Try
            DBPtr.Open()
            Dadapter.UpdateCommand = DBComm.GetUpdateCommand()
            ' A new blank row is added when no row exists for this Setup, so Rows(0) is always
            ' available below.
            If Dadapter.Fill(MyDataSet) = 0 Then MyDataSet.Rows.Add()

            MyDataSet.Rows(0)("Setup") = Setup
            MyDataSet.Rows(0)("Field") = mvarfield
            MyDataSet.Rows(0)("FreqFrom") = mvarFreqFrom
            MyDataSet.Rows(0)("FreqTo") = mvarFreqTo
            MyDataSet.Rows(0)("RBW") = mvarFreqInc
            MyDataSet.Rows(0)("Averages") = mvarAverages
            MyDataSet.Rows(0)("XYAngle") = mvarXYAngle
            MyDataSet.Rows(0)("Cycles") = mvarcycles
            MyDataSet.Rows(0)("PlotMode") = PlotMode + 1
            MyDataSet.Rows(0)("TopPlotPercent") = TopPlotPercent
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try
        ' The database update runs in a separate Try, so it is still attempted after a failure
        ' while filling the row. The connection is closed in Finally either way.
        Try
            Dadapter.Update(MyDataSet)
            ResultDefs.StoreParameters()
            PreConditioning.StoreParametersNew(TestID, Setup)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Clearing the collection empties the results that GetSeriesColor and PlotCycle index by
    ''' colResults.Count.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        Me.RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FeatureVector() As UInt32
        Get
            ' A bitwise OR of the feature flags this test supports.
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    Public Overrides ReadOnly Property TestID As String
        Get
            Return sharedTestID
        End Get
    End Property


    ''' <summary>
    ''' Shared across instances and returned as TestID.
    ''' </summary>
    Public Shared sharedTestID As String = "RPL Stability"
    Public Property PlotMode As Int16
    ''' <summary>
    ''' Raises the per-cycle statistic chart points. Mode 0 plots series 0, 3 and 6, and modes 1 to
    ''' 3 plot PlotMode−1 plus 0, 3 and 6. Mode 2, for example, plots 1, 4 and 7, and mode 1 gives
    ''' the same series as mode 0. Any higher mode plots only the single series with index PlotMode.
    ''' </summary>
    Private Sub PlotCycle(i As Short)
        If PlotMode = 0 Then
            RaiseNewStatChartPoint(colResults.Count, 0 + PlotMode, i, 0, "Pos")
            RaiseNewStatChartPoint(colResults.Count, 3 + PlotMode, i, 1, "Neg")
            RaiseNewStatChartPoint(colResults.Count, 6 + PlotMode, i, 2, "Delta")
        ElseIf PlotMode <= 3 Then
            RaiseNewStatChartPoint(colResults.Count, PlotMode - 1 + 0, i, 0, "Pos")
            RaiseNewStatChartPoint(colResults.Count, PlotMode - 1 + 3, i, 1, "Neg")
            RaiseNewStatChartPoint(colResults.Count, PlotMode - 1 + 6, i, 2, "Delta")
        Else
            RaiseNewStatChartPoint(colResults.Count, PlotMode, i, 0, "Pos")
        End If
    End Sub

    ''' <summary>
    ''' Display names of the native results, used when registering them in New and when adding
    ''' per-cycle values in RunTest. The amplitude and noise names carry the Unit suffix.
    ''' </summary>
    Public Class nV
        Public Fpos As String = "Frequency-POS (GHz)"
        Public Apos As String = "Amplitude-POS" & Unit
        Public Wpos As String = "Width-POS (GHz)"

        Public Fneg As String = "Frequency-NEG (GHz)"
        Public Aneg As String = "Amplitude-NEG" & Unit
        Public Wneg As String = "Width-NEG (GHz)"

        Public Fdelta As String = "Delta Freq (GHz)"
        Public Adelta As String = "Delta Amp" & Unit
        Public Wdelta As String = "Delta Width (GHz)"
        Public MrRes As String = "Resistance (Ohm)"
        Public BaselineNoise As String = "Baseline Noise" & Unit
        Public Capacitance As String = "Capacitance (pF)"
    End Class
    ''' <summary>
    ''' Type keys for user results, matched against ResultType in CalculateUserResults and against
    ''' rsltType in ResultDefs_ValidateParameter.
    ''' </summary>
    Private Class rsTypes
        Public MarkerP As String = "Marker-Pos"
        Public Markern As String = "Marker-Neg"
        Public IntNoiseP As String = "Integral Noise-Pos"
        Public IntNoiseN As String = "Integral Noise-Neg"
    End Class

End Class
