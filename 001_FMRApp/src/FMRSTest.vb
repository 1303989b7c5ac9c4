' Defines a test that sweeps a frequency range for a set number of cycles, stores each cycle's
' amplitude curve in a ResultNet placed at the front of colResults, and derives peak frequency,
' amplitude, width and weight results from each curve. Setup values live in private fields behind
' validating properties, are loaded from and saved to the FMRS table row for the current Setup,
' and are offered to the framework through colParameters. RunTest saves the hardware, analyzer,
' field and stress state it changes, runs the sweep cycles, then puts that state back. RunFilter
' recomputes peak results from a run already stored and places them in a new front result. Both
' use the fmrCalc arrays FreqData and AmpData as working buffers, so a call to one overwrites what
' the other left there.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

Imports Quasi97


Public Class FMRSTest
    Inherits FMRSuiteTest

    ''' <summary>
    ''' Prefix handed to ExceptionHandler, so a reported error names this class and, together with
    ''' the method name, the step that failed.
    ''' </summary>
    Const ErrModID = "FRMSTest: "

    'Database info
    'Access,Jet objects
    Const MyTable = "FMRS"
    ''' <summary>
    ''' Connection set by GenericSetDBase in SetDBase; each database method returns at once while it
    ''' is Nothing, opens it for its own work and closes it again.
    ''' </summary>
    Private DBPtr As OleDbConnection

    ''' <summary>
    ''' Stress set run before the sweep when it has enabled items; its current settings are stored
    ''' before it runs and restored afterwards, and it is saved, restored and deleted alongside this
    ''' test's own record.
    ''' </summary>
    Public PreConditioning As clsStress
    ' The result set RunFilter put at the front last, which its next call replaces.
    Private LastFiltered As ResultNet

    ''' <summary>
    ''' Shared so every instance reports the same TestID; RunTest also uses it as the key for
    ''' normalization and field-control calls.
    ''' </summary>
    Public Shared SharedTestID As String = "FMRS"

    ''' <summary>
    ''' Display names of the built-in results; the same strings are registered in New and passed to
    ''' AddNativeResult, so a result is found by its exact text and renaming one changes its key.
    ''' </summary>
    Public Class nV
        Public MaxPeakF As String = "Max Peak Frequency (GHz)"
        Public MaxPeakA As String = "Max Peak Amplitude" & Unit
        Public MaxPeakW As String = "Max Peak Resonance Width (GHz)"
        Public MaxPeakM As String = "Max Peak Weight" & UnitMHz
        Public Peak2F As String = "2nd Peak Frequency (GHz)"
        Public Peak2A As String = "2nd Peak Amplitude" & Unit
        Public Peak2W As String = "2nd Peak Resonance Width (GHz)"
        Public Peak2M As String = "2nd Peak Weight" & UnitMHz
        Public Peak3F As String = "3rd Peak Frequency (GHz)"
        Public Peak3A As String = "3rd Peak Amplitude" & Unit
        Public Peak3W As String = "3rd Peak Resonance Width (GHz)"
        Public Peak3M As String = "3rd Peak Weight" & UnitMHz
        Public BaselineNoise As String = "Baseline Noise" & Unit
        Public MrRes As String = "MR Resistance (Ohm)"
        Public Capacitance As String = "Capacitance (pF)"
    End Class

    ''' <summary>
    ''' Names of the user-definable result types; CalculateUserResults and
    ''' ResultDefs_ValidateParameter choose their branch by comparing ResultType with these strings.
    ''' </summary>
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class

    Public myNV As New nV
    Private myRsType As New rsTypes

    ''' <summary>
    ''' Backing fields for the setup; RestoreParameters writes them straight from the database,
    ''' while the properties below store only values that ValidateItem accepts.
    ''' </summary>
    Private mvarXYAngle As Single
    Private mvarXZAngle As Single
    Private mvarfield As Single
    Private mvarFreqFrom As Single
    Private mvarFreqTo As Single
    ''' <summary>
    ''' Saved in the RBW column of the table.
    ''' </summary>
    Private mvarFreqInc As Single
    Private mvarAverages As Short

    ''' <summary>
    ''' Builds the result definitions before anything can use them: the fifteen native results
    ''' first, then the two user result types with their prompts, then RebuildNRDict and
    ''' RegisterResults, so that colResultNames lists them all.
    ''' </summary>
    Sub New()
        Try



            ResultDefs = New clsResultsDefinition

            Me.PreConditioning = New clsStress With {.ID = "PreConditioning"}

            ResultDefs.RegisterNativeResult(myNV.MaxPeakF, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakA, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakW, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakM, "", True)

            ResultDefs.RegisterNativeResult(myNV.Peak2F, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak2A, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak2W, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak2M, "", True)

            ResultDefs.RegisterNativeResult(myNV.Peak3F, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak3A, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak3W, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak3M, "", True)

            ResultDefs.RegisterNativeResult(myNV.BaselineNoise, "", True)
            ResultDefs.RegisterNativeResult(myNV.MrRes, "", True)
            ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)


            ResultDefs.RegisterResultType(myRsType.marker, _
                                          "Enter single frequency at which to report the value")
            ResultDefs.RegisterResultType(myRsType.intnoise, _
                                          "Enter two frequencies, separated by ; for calculating noise integral.")

            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)

            'Add parameters
            With colParameters
                ' The second argument of each parameter matches a property name of this class,
                ' with Me passed as the owner; XZAngle is stored and restored but is not offered
                ' here.
                .Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType(), False, False, Nothing, Nothing))
                .Add(New clsTestParam("Field (Oe)", "Field", Me, Field.GetType(), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType(), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType(), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType(), True, True, Nothing, Nothing))
                .Add(New clsTestParam("Field Angle (deg)", "FieldAngle", Me, FieldAngle.GetType(), True, True, Nothing, Nothing))
            End With

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the peak results from a run already in colResults and places the outcome at the
    ''' front as a new ResultNet, without touching the hardware. rsltNum indexes colResults after
    ''' any previous filtered result has been removed, and AddnotSub keeps that previous result in
    ''' place.
    ''' </summary>
    Public Sub RunFilter(Optional ByVal AddnotSub As Boolean = False, _
                         Optional ByVal rsltNum As Integer = 0)
        Dim swatch As New CStopWatchMM
        Dim RsltSet As ResultNet
        Dim i, k As Short
        Dim c As Integer

        Try
            swatch.Reset()

            ' Replaces the previous filtered result at the front instead of stacking another one,
            ' unless adding was requested or the front is a measurement.
            If Not AddnotSub And colResults.Count > 1 AndAlso colResults(0) Is LastFiltered Then
                colResults.RemoveAt(0)
            End If

            ' A negative index selects the last stored result. The index is applied after the
            ' previous filtered result has been removed.
            If rsltNum < 0 Then rsltNum = colResults.Count - 1
            ' With two results left, -1 becomes index 1, the oldest run in the list.
            RsltSet = colResults(rsltNum)
            ' One filtered curve for each curve of the selected run, whatever Cycles is now.
            Dim curves As Integer = RsltSet.Data.Columns.Count - 1
            ' Example: a run with a frequency column plus three amplitude columns gives curves =
            ' 3, Data columns C1 to C3 and Results columns C2 to C3.
            Dim filtered As New ResultNet
            For c = 2 To curves
                filtered.Results.Columns.Add("C" & c.ToString, GetType(Single))
            Next

            For c = 1 To curves
                filtered.Data.Columns.Add("C" & c.ToString, GetType(Single))
            Next
            filtered.AddParameters(colParameters)

            ' FreqData is resized to the run's row count and refilled from column 0 of the source.
            ' Each filtered row is created here with that frequency as its first value, and the
            ' curve loop below writes into these rows by index.
            ReDim fmrCalc.FreqData(RsltSet.Data.Rows.Count - 1)

            For i = 0 To CType(RsltSet.Data.Rows.Count - 1, Short)
                fmrCalc.FreqData(i) = CDbl(RsltSet.Data.Rows(i)(0))
                filtered.Data.Rows.Add(fmrCalc.FreqData(i))
            Next
            ' The new result goes to the front before any results are added, so index 0 and
            ' colResults.Count in the calls below refer to it; LastFiltered lets the next call
            ' replace it.
            colResults.Insert(0, filtered)
            LastFiltered = filtered



            ' For each curve k, AmpData is reloaded from column k of the source, CalcFMRSResults
            ' works on the two fmrCalc arrays, and five of the peak results are stored under cycle
            ' k.
            For k = 1 To CType(curves, Short)
                ReDim fmrCalc.AmpData(RsltSet.Data.Rows.Count - 1)

                For i = 0 To CType(RsltSet.Data.Rows.Count - 1, Short)
                    fmrCalc.AmpData(i) = CDbl(RsltSet.Data.Rows(i)(k))
                Next

                Dim rsltD As New FMRBasicResult(Of Double)
                fmrCalc.CalcFMRSResults(rsltD)

                ResultDefs.AddNativeResult(filtered, myNV.MaxPeakW, rsltD.maxpw50.ToString("F4"), k)
                ResultDefs.AddNativeResult(filtered, myNV.MaxPeakF, rsltD.MaxFreq.ToString("F4"), k)
                ResultDefs.AddNativeResult(filtered, myNV.MaxPeakA, rsltD.MaxPeakAmp.ToString("F4"), k)
                ResultDefs.AddNativeResult(filtered, myNV.Peak2F, rsltD.Max2Freq.ToString("F4"), k)
                ResultDefs.AddNativeResult(filtered, myNV.Peak2A, rsltD.Max2Amp.ToString("F4"), k)

                ' The values copied are those in AmpData after CalcFMRSResults has run on it, not
                ' the ones read from the source table.
                For i = 0 To CType(UBound(fmrCalc.AmpData), Short)
                    filtered.Data.Rows(i)(k) = fmrCalc.AmpData(i)
                Next

                RaiseNewDataAvailable(colResults.Count, k, -1, k - 1)
            Next

            ' Statistics and grading run on the finished set; grading passes index 0, which is now
            ' the filtered result.
            filtered.CalcStats("RESULT", 1)
            qst.GradingParameters.GradeTestNet(Me, 0)

            ' ElapsedTimems is divided by 1000, so 2500 ms is stored as 2.5 s.
            filtered.AddInfo(Me, swatch.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)
            ' An aborted run keeps its result in colResults but raises no info or result events
            ' and writes no log.
            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Integer() {0})

                If Not qst.QuasiParameters.ProductionMode Then
                    qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
                End If
            End If



        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunFilter")
        End Try


    End Sub

    ''' <summary>
    ''' Adds the enabled user-defined results for one cycle to rslt. It works on a Double array
    ''' filled from rslt.Data, so the column swap below does not change the stored table.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As ResultNet, ByRef cyclenum As Short)
        Dim usrValue As Double
        Dim ExtraParms As String
        Dim i As Short

        Dim data(,) As Double = Nothing

        Try
            Dim usrResults = Me.ResultDefs.UserResults
            CopyRsltData(rslt.Data, data)
            ' CalcMarker and CalcIntegralNoise read column 1, so it takes this cycle's curve.
            For i = 0 To CType(UBound(data), Short)
                ' For cycle 1 this copies column 1 onto itself; for cycle 3, column 3 replaces
                ' column 1 in each row.
                data(i, 1) = data(i, cyclenum)
            Next

            For i = 0 To CType(usrResults.Count - 1, Short)

                ' A disabled item adds nothing for this cycle, not even a zero.
                If usrResults.Item(i).Enable = False Then GoTo nextITEM

                Select Case usrResults.Item(i).ResultType
                    Case myRsType.marker
                        With usrResults.Item(i)
                            ' ResultParameters goes in through ExtraParms and is stored back after
                            ' the call, so any change the call makes to ExtraParms is kept.
                            ExtraParms = .ResultParameters
                            usrValue = fmrCalc.CalcMarker(data, ExtraParms)
                            .ResultParameters = ExtraParms
                        End With
                    Case myRsType.intnoise
                        With usrResults.Item(i)
                            ExtraParms = .ResultParameters
                            usrValue = fmrCalc.CalcIntegralNoise(data, ExtraParms)
                            .ResultParameters = ExtraParms
                        End With

                End Select
                ' Prefix is the key the value is stored under, so each enabled user result gets
                ' one value per cycle.
                rslt.AddResult(usrResults.Item(i).Prefix, usrValue, cyclenum, False)
nextITEM:
            Next

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")

        End Try
    End Sub

    ''' <summary>
    ''' Runs Cycles frequency sweeps at the set field and angle and stores every curve and its
    ''' results in a new ResultNet at the front of colResults. Hardware state it changes is saved
    ''' first and put back afterwards. The Finally block restores dual-channel mode, field and
    ''' angle, and any stresses still applied.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim ErrorStr As String
        Dim savedAnalyzer As Short
        Dim wasPreconditioned As Boolean
        Dim savedSkipProcessing As Boolean
        Dim y, curAnalyzer As Short

        Dim baselineNoise As Double
        Dim rsltD As New FMRBasicResult(Of Double)

        Dim cycle As Short
        Dim fromfreq As Single
        Dim tofreq As Single
        Dim locFreqInc As Single
        Dim RsltSet As Quasi97.ResultNet
        Dim ModeSave As clsFieldControl.FieldSetting
        Dim savedDualChanMode As Boolean
        Dim swatch As New CStopWatchMM

        Try
            'ID#5051
            savedDualChanMode = qst.Hardware.DualChanMode
            ' Leaving here still runs the Finally block; DualChanMode was read just above, so it
            ' is written back unchanged.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            If Not SAPresent Or LicenseProblemAbort Then
                ErrorStr = "Can Not Run Test, because hardware is not present"
                MyMesgBox(ErrorStr, MsgBoxStyle.OkOnly, "FMRApp")
                Exit Sub
            End If

            swatch.Reset()

            'Check if calibration file is loaded. If not try loading it.
            If SA.CheckCalibration(0) <> 0 Then Exit Sub

            ' Clearing happens before the new result is inserted, so with AutoClearResults the run
            ' ends as the only entry.
            If qst.OptionsParameters.AutoClearResults Then Me.ClearResults(False)

            ' Forced off for the sweep, in line with DualChannelCapable returning False; the saved
            ' value is written back in Finally.
            qst.Hardware.DualChanMode = False
            qst.Normalization.InitTest(TestID, -1)

            ' Normalization is set up and the adaptive parameters for this Setup are fetched
            ' before the sweep; the finished set is recorded under the same ID and Setup at the
            ' end.
            qst.Normalization.GetAdaptParam(SharedTestID, Setup, "", 0)

            SetStatusMessage("Running " & TestID)

            RsltSet = New Quasi97.ResultNet

            'Apply preconditioning stresses
            If PreConditioning.HasEnabledStressItems = True Then
                ' The stress parameters are recorded in the result set, and the current settings
                ' are stored before the stress runs so that strrestoreparams can put them back
                ' later; wasPreconditioned tells both the normal path and Finally to do that.
                RsltSet.AddStressParameters(PreConditioning, PreConditioning.ID)
                PreConditioning.RunStress(StressMode.strStoreParams)
                PreConditioning.RunStress(StressMode.strRunStress)
                wasPreconditioned = True
            End If

            ' The active analyzer is read and saved, and it is switched to the configured one only
            ' when they differ; after the sweep it is switched back only if it differs from the
            ' saved one.
            SA.CheckSetAnalyzer(curAnalyzer)
            savedAnalyzer = curAnalyzer
            If curAnalyzer <> gFMRSettings.SpectrumAnalyzer Then
                SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)
            End If


            ' SkipProcessing is saved and replaced by the analyzer's answer for the sweep, then
            ' set back after the loop; CBool turns any nonzero y into True.
            savedSkipProcessing = gFMRSettings.SkipProcessing

            'ID#4972
            SA.SkipProcessingCheck(y)
            gFMRSettings.SkipProcessing = CBool(y)

            ' The requested range is clamped to what the analyzer supports, and the stored setup
            ' is left unchanged. Example: with limits 0.1 to 10 and a setup of 0.05 to 12, the
            ' sweep runs from 0.1 to 10. The step is clamped the same way at both ends.
            If mvarFreqFrom < SA.MinFrequency Then
                fromfreq = SA.MinFrequency
            Else
                fromfreq = mvarFreqFrom
            End If

            If mvarFreqTo > SA.MaxFrequency Then
                tofreq = SA.MaxFrequency
            Else
                tofreq = mvarFreqTo
            End If

            If mvarFreqInc < SA.MinFreqInc Then
                locFreqInc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                locFreqInc = SA.MaxFreqInc
            Else
                locFreqInc = mvarFreqInc
            End If


            ' Parameters are attached and the set is inserted at index 0 before any data, so the
            ' per-cycle events below find it at the front. The columns are rebuilt from scratch:
            ' with Cycles = 3 they are Freq, Amp, Amp 2 and Amp 3, so the column index equals the
            ' cycle number.
            RsltSet.AddParameters(colParameters)
            colResults.Insert(0, RsltSet)
            With RsltSet.Data.Columns
                .Clear()
                .Add("Freq (GHz)", GetType(Single))
                .Add("Amp" & Unit, GetType(Single))
                For cycle = 2 To CType(Cycles, Short)
                    .Add("Amp" & Unit & " " & cycle, GetType(Single)).DefaultValue = 0.0F
                Next
            End With

            ' MR resistance is read once, before the field is applied, and reported unchanged for
            ' every cycle.
            Dim mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)


            'Goto Field and angle
            ModeSave = FldCntrl.SetFieldAndAngle(SharedTestID, Me.mvarfield, mvarXYAngle, 1000000)

            For cycle = 1 To CType(Cycles, Short)
                'Measure the baseline noise of the head.
                fmrCalc.RunFMRSTest(fromfreq, tofreq, locFreqInc, Me.mvarAverages, mrRes, baselineNoise)

                ' CalcFMRSResults runs after RunFMRSTest on the same fmrCalc state; all twelve
                ' peak results are stored as text with four decimals under this cycle.
                fmrCalc.CalcFMRSResults(rsltD)
                ResultDefs.AddNativeResult(RsltSet, myNV.MaxPeakF, rsltD.MaxFreq.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.MaxPeakA, rsltD.MaxPeakAmp.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.MaxPeakW, rsltD.maxpw50.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.MaxPeakM, rsltD.pkweight1.ToString("F4"), cycle)

                ResultDefs.AddNativeResult(RsltSet, myNV.Peak2F, rsltD.Max2Freq.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak2A, rsltD.Max2Amp.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak2W, rsltD.max2pw50.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak2M, rsltD.pkweight2.ToString("F4"), cycle)

                ResultDefs.AddNativeResult(RsltSet, myNV.Peak3F, rsltD.Max3Freq.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak3A, rsltD.Max3Amp.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak3W, rsltD.max3pw50.ToString("F4"), cycle)
                ResultDefs.AddNativeResult(RsltSet, myNV.Peak3M, rsltD.pkweight3.ToString("F4"), cycle)


                ' Rows are created only on the first cycle, each with its frequency and 0 in the
                ' first amplitude column. Every cycle then writes its curve into column cycle by
                ' row index, so later sweeps must return no more points than the first.
                If cycle = 1 Then
                    For y = 0 To CType(UBound(fmrCalc.AmpData), Short)
                        RsltSet.Data.Rows.Add(fmrCalc.FreqData(y), 0)
                    Next
                End If

                For y = 0 To CType(UBound(fmrCalc.AmpData), Short)
                    RsltSet.Data.Rows(y).Item(cycle) = fmrCalc.AmpData(y)
                Next

                ' Capacitance is reported only when ScaleResults is set.
                ResultDefs.AddNativeResult(RsltSet, myNV.MrRes, mrRes.ToString("F2"), cycle)
                If gFMRSettings.ScaleResults Then
                    ResultDefs.AddNativeResult(RsltSet, myNV.Capacitance, CStr(gFMRSettings.HeadCapacitance), cycle)
                End If

                'Calculate any user defined results
                CalculateUserResults(RsltSet, cycle)

                ' baselineNoise is passed to RunFMRSTest and set nowhere else here; it is added
                ' after the cycle's user results.
                ResultDefs.AddNativeResult(RsltSet, myNV.BaselineNoise, baselineNoise.ToString("F4"), cycle)

                RaiseNewDataAvailable(colResults.Count, cycle, -1, cycle - 1)
            Next

            FldCntrl.RestoreFieldAngle(ModeSave)

            'Remove preconditioning stresses
            If wasPreconditioned Then
                ' wasPreconditioned is cleared after restoring so that the Finally block does not
                ' restore the stresses a second time.
                PreConditioning.RunStress(StressMode.strrestoreparams)
                wasPreconditioned = False
            End If

            ' The analyzer is read again and switched back only if it differs from the one saved
            ' before the sweep.
            SA.CheckSetAnalyzer(curAnalyzer)
            If curAnalyzer <> savedAnalyzer Then SA.SetAnalyzer(savedAnalyzer)
            gFMRSettings.SkipProcessing = savedSkipProcessing

            ' Statistics, grading of the front result and the normalization record all work on the
            ' finished set.
            RsltSet.CalcStats("RESULT", 1)
            qst.GradingParameters.GradeTestNet(Me, 0)
            qst.Normalization.AddResultforRecordNET(SharedTestID, Setup, "", RsltSet)

            RsltSet.AddInfo(Me, swatch.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)

            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Integer() {0})

                If Not qst.QuasiParameters.ProductionMode Then
                    qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
                End If
            End If

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")
        Finally
            ' Runs even after an exception, so the dual-channel mode, field, angle and
            ' preconditioning stresses are put back whether or not the sweep finished.
            qst.Hardware.DualChanMode = savedDualChanMode
            FldCntrl.RestoreFieldAngle(ModeSave)
            'Remove preconditioning stresses
            If wasPreconditioned Then
                PreConditioning.RunStress(StressMode.strrestoreparams)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Colors go by result index, which starts at 1 and wraps: with a palette of 8, indexes 1 and 9
    ''' both get VividColors(0).
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, _
                               ByVal dataColIDX As Integer, _
                               ByRef cl As System.Drawing.Color, _
                               ByRef LineType As Integer)
        cl = VividColors((ridx1 - 1) Mod VividColors.Length)
        LineType = 5
    End Sub

    ''' <summary>
    ''' The accepted range depends on ExternalSpectrumCapable: the analyzer's step limits when it is
    ''' False, 0.2 to 20000 when it is True. A rejected value leaves the old one in place.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            Return mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, "Frequency Step", New Single() {SA.MinFreqInc, SA.MaxFreqInc}) Then
                    mvarFreqInc = Value
                End If
            Else
                If ValidateItem(Value, "Frequency Step", New Single() {0.2F, 20000.0F}) Then
                    mvarFreqInc = Value
                End If
            End If
        End Set
    End Property

    Public Property Averages() As Short
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Value, "Averages", New Short() {SA.MinAverages, SA.MaxAverages}) Then
                mvarAverages = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower bound is the current FreqFrom, and FreqFrom's upper bound is the current FreqTo,
    ''' so the order of assignment matters. Example: to move from 1 to 2 up to 3 to 4, set FreqTo =
    ''' 4 first, then FreqFrom = 3; the other order checks 3 against the old upper end 2.
    ''' </summary>
    Property FreqTo() As Single
        Get
            Return mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, "Frequency To", New Single() {mvarFreqFrom, SA.MaxFrequency}) Then
                    mvarFreqTo = Value
                End If
            Else
                If ValidateItem(Value, "Frequency To", New Single() {mvarFreqFrom, 20.0F}) Then
                    mvarFreqTo = Value
                End If
            End If

        End Set
    End Property

    Property FreqFrom() As Single
        Get
            Return mvarFreqFrom
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, "Frequency From", New Single() {SA.MinFrequency, mvarFreqTo}) Then
                    mvarFreqFrom = Value
                End If
            Else
                If ValidateItem(Value, "Frequency From", New Single() {0, mvarFreqTo}) Then
                    mvarFreqFrom = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The limits are plus and minus MaxField at the current angles, so set the angles before the
    ''' field; changing an angle later does not recheck the stored field.
    ''' </summary>
    Property Field() As Single
        Get
            Return mvarfield
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, "Field", _
             New Single() {-FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), FldCntrl.MaxField(mvarXYAngle, mvarXZAngle)}) Then
                mvarfield = Value
            End If
        End Set
    End Property

    Property XZAngle() As Single
        Get
            Return mvarXZAngle
        End Get
        Set(ByVal Value As Single)

            If ValidateItem(Value, "XZAngle", New Single() {FldCntrl.MinAngle, FldCntrl.MaxAngle}) Then
                mvarXZAngle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the XY angle that RunTest passes to SetFieldAndAngle.
    ''' </summary>
    Property FieldAngle() As Single
        Get
            Return mvarXYAngle
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "FieldAngle") Then
                mvarXYAngle = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Emptying colResults also drops the entry LastFiltered points to, so the next RunFilter finds
    ''' nothing of its own at the front to remove.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)


    End Sub

    ''' <summary>
    ''' Deletes this setup's row, then its stress records, then its result definitions.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, MyTable)
        If Me.PreConditioning IsNot Nothing Then Me.PreConditioning.DeleteStressFromDB()
        Me.ResultDefs.DeleteTestFromDB()
    End Sub


    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        'Returns a list of setup numbers for which there is no corresponding record in MyTable
        Return GenericCheckRecords(NewDBase, MyTable)
    End Function

    ''' <summary>
    ''' Loads the row for Setup, creating it first when it is missing, and copies its columns into
    ''' the backing fields. It then restores the stresses and result definitions and registers the
    ''' result names again so that colResultNames matches the restored definitions.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim rsRead As OleDbDataReader
        Dim cmGetRecord As OleDbCommand
        Dim cmInsertRecord As OleDbCommand

        If DBPtr Is Nothing Then Exit Sub

        Try
            DBPtr.Open()

            cmGetRecord = New OleDbCommand("SELECT * FROM FMRS WHERE Setup=?")
            cmGetRecord.Connection = DBPtr
            cmGetRecord.Parameters.AddWithValue("Setup", CInt(Setup))
            cmGetRecord.ExecuteScalar()

            rsRead = cmGetRecord.ExecuteReader
            ' A missing row is inserted with only Setup set and then read back, so the other
            ' columns hold whatever defaults the table gives them; a DBNull there makes the casts
            ' below throw, and the handler reports it.
            If Not rsRead.Read Then
                rsRead.Close()
                'No RunTest record for this setup number. Add one.
                cmInsertRecord = New OleDbCommand("INSERT INTO FMRS (Setup) VALUES (?)", DBPtr)
                cmInsertRecord.Parameters.AddWithValue("Setup", CInt(Setup))
                cmInsertRecord.ExecuteNonQuery()

                cmGetRecord.ExecuteNonQuery()
                rsRead = cmGetRecord.ExecuteReader
                rsRead.Read()
            End If

            If Not rsRead Is Nothing Then
                mvarAverages = CShort(rsRead("Averages"))
                mvarXYAngle = CType(rsRead("XYAngle"), Single)
                mvarXZAngle = CType(rsRead("XZAngle"), Single)

                mvarfield = CType(rsRead("Field"), Single)
                mvarFreqFrom = CType(rsRead("FreqFrom"), Single)
                mvarFreqTo = CType(rsRead("FreqTo"), Single)
                mvarFreqInc = CType(rsRead("RBW"), Single)
            End If

            PreConditioning.RestoreParameters(TestID, Setup)
            ResultDefs.RestoreParameters()
            ResultDefs.RegisterResults(colResultNames)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            ' The connection is closed on every exit after Open, including a failed read.
            If DBPtr.State = ConnectionState.Open Then DBPtr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Points this test and its two helpers at the new database; each helper gets the owner Setup
    ''' and TestID before its own SetDBase call, so it knows which test and setup it belongs to.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        'What to do if a new connection string is specified.
        GenericSetDBase(DBPtr, NewDBase)

        PreConditioning.OwnerSetupNumber = Me.Setup
        PreConditioning.OwnerTestID = Me.TestID
        PreConditioning.SetDBase(NewDBase, Nothing)

        ResultDefs.OwnerSetupNumber = Me.Setup
        ResultDefs.OwnerTestID = Me.TestID
        ResultDefs.SetDBase(NewDBase)

    End Sub

    ''' <summary>
    ''' Writes the backing fields into the row for Setup, adding the row when Fill finds none, then
    ''' saves the stresses and result definitions.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        Dim DBadapter As OleDbDataAdapter
        Dim DBCommandBuilder As OleDbCommandBuilder
        Dim DBTable As DataTable

        If DBPtr Is Nothing Then Exit Sub

        DBTable = New DataTable
        DBadapter = New OleDbDataAdapter("SELECT * FROM FMRS WHERE Setup=?", DBPtr)
        DBadapter.SelectCommand.Parameters.AddWithValue("Setup", CInt(Setup))

        DBCommandBuilder = New OleDbCommandBuilder(DBadapter)
        ' Brackets quote the column names in the generated SQL.
        DBCommandBuilder.QuotePrefix = "["
        DBCommandBuilder.QuoteSuffix = "]"

        Try
            DBPtr.Open()
            ' The update command is built from the SELECT while the connection is open; a row
            ' added because Fill found none is written through the builder's insert command
            ' instead.
            DBadapter.UpdateCommand = DBCommandBuilder.GetUpdateCommand
            If DBadapter.Fill(DBTable) = 0 Then
                DBTable.Rows.Add()
            End If


            ' Values are written from the fields as they are, including any that RestoreParameters
            ' loaded without going through the setters.
            DBTable.Rows(0)("Setup") = Setup
            DBTable.Rows(0)("XYAngle") = mvarXYAngle
            DBTable.Rows(0)("XZAngle") = mvarXZAngle
            DBTable.Rows(0)("Field") = mvarfield
            DBTable.Rows(0)("FreqFrom") = mvarFreqFrom
            DBTable.Rows(0)("FreqTo") = mvarFreqTo
            DBTable.Rows(0)("RBW") = mvarFreqInc
            DBTable.Rows(0)("Averages") = mvarAverages


        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try

        ' A separate Try lets Update and the helper saves run even if filling the row failed; the
        ' connection opened in the first block is closed in this Finally.
        Try
            DBadapter.Update(DBTable)

            PreConditioning.StoreParametersNew(TestID, Setup)

            ResultDefs.StoreParameters()

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return -1
        End Get
    End Property

    Overrides ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' RunTest also turns dual-channel mode off for the run.
    ''' </summary>
    Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The flags are combined with Or into one bit mask.
    ''' </summary>
    Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get

    End Property

    Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' Checks the parameter text of a user result against its type and replaces it with a default
    ''' when it is invalid. rtnValidFlag is only ever set to False here, so it keeps the caller's
    ''' value when the text passes.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Select Case rsltType
            Case myRsType.intnoise
                Dim rsltParam() As String

                rsltParam = ParamValue.Split(CChar(";"))

                ' Example: 1;2 splits into two numbers and passes; 5 gives one part, UBound 0, and
                ' fails; a;2 fails the numeric test; 1;2;3 passes because only the first two parts
                ' are checked.
                If UBound(rsltParam) = 0 Then
                    rtnValidFlag = False
                Else
                    If Not IsNumeric(rsltParam(0)) Or Not IsNumeric(rsltParam(1)) Then rtnValidFlag = False
                End If

                If Not rtnValidFlag Then ParamValue = "1;2"

            Case myRsType.marker
                ' A marker needs a single number; anything else becomes 0 and is flagged invalid.
                If Not IsNumeric(ParamValue) Then ParamValue = "0" : rtnValidFlag = False

        End Select
    End Sub
End Class
