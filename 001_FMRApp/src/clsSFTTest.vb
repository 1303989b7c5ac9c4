' Measures a stiffness field. For each applied field in a list it sweeps the spectrum analyser
' over a frequency band, finds the main resonance peak, and fits the squared peak frequency
' against field to report one stiffness value. Sweep settings sit in the private fields; the
' property setters check them against analyser and field-controller limits, and RestoreParameters
' and StoreParameters load and save them in the SFT table row for the current Setup. RunTest gets
' the field list from GenerateRunReq and fills one ResultNet with a frequency column plus one
' amplitude column per field. It passes each sweep to CalculateUserResults and at the end hands
' the collected peak points to CalcSFT. User-defined result parameters are checked by the
' ResultDefs.ValidateParameter handler.
Option Strict Off
Option Explicit On

Public Class clsSFTTest
    Inherits FMRSuiteTest
    ''' <summary>
    ''' Prefix passed to ExceptionHandler together with the method name, so logged errors show which
    ''' class and routine failed.
    ''' </summary>
    Private Const ErrModID As String = "clsSFTTest: "
    ''' <summary>
    ''' Set by SetDBase through GenericSetDBase; RestoreParameters and StoreParameters return at
    ''' once while it is Nothing.
    ''' </summary>
    Private DBPtr As OleDb.OleDbConnection

    ''' <summary>
    ''' Parameter table for this test, keyed by one row per Setup number.
    ''' </summary>
    Private Const MyTable As String = "SFT"
    Public Shared SharedTestID As String = "SFT"

    ''' <summary>
    ''' These strings are both the display names and the lookup keys of the native results. New
    ''' registers them and RunTest adds values under the same instance, so editing a string renames
    ''' the result everywhere.
    ''' </summary>
    Public Class NV
        Public MaxPeakF As String = "Max Peak Frequency (GHz)"
        Public MaxPeakA As String = "Max Peak Amplitude" & Unit
        Public MaxPeakW As String = "Max Peak Resonance Width (GHz)"
        Public Stiff As String = "Stiffness Field (Oe)"
        Public MRRes As String = "MR Resistance (Ohm)"
        Public BaseNoise As String = "Baseline Noise" & Unit
        Public Capacitance As String = "Capacitance (pF)"
    End Class
    Public myNV As New NV

    ''' <summary>
    ''' Names of the two user-defined result types. New registers them, and CalculateUserResults and
    ''' the ValidateParameter handler match on them with Select Case.
    ''' </summary>
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class
    Private myRsType As New rsTypes

    'Variables for holding parameters
    Private mvarXYAngle As Single 'local copy
    Private mvarXZAngle As Single 'local copy
    Private mvarfield As Single 'local copy
    Private mvarFieldFrom As Single 'local copy
    Private mvarFieldTo As Single 'local copy
    Private mvarFieldInc As Single 'local copy
    Private mvarFreqFrom As Single 'local copy
    Private mvarFreqTo As Single 'local copy
    Private mvarFreqInc As Single 'local copy
    Private mvarAverages As Short 'local copy
    ''' <summary>
    ''' In MHz, as its parameter label says; CalcSFT divides it by 1000 before comparing it with
    ''' peak frequencies in GHz.
    ''' </summary>
    Private _DetectThreshold As Single
    Private _AutoDetectSFT As Boolean
    ''' <summary>
    ''' Used by CalcSFT only when AutoDetectSFT is False: points whose field magnitude does not
    ''' exceed it are left out of the fit.
    ''' </summary>
    Private _SaturationField As Single
    Public Property DetectThreshold As Single
        Get
            DetectThreshold = _DetectThreshold
        End Get
        Set(ByVal Value As Single)
            _DetectThreshold = Value
        End Set
    End Property
    Public Property AutoDetectSFT As Boolean
        Get
            AutoDetectSFT = _AutoDetectSFT
        End Get
        Set(ByVal Value As Boolean)
            _AutoDetectSFT = Value
        End Set
    End Property
    Public Property SaturationField As Single
        Get
            SaturationField = _SaturationField
        End Get
        Set(ByVal Value As Single)
            _SaturationField = Value
        End Set
    End Property
    ''' <summary>
    ''' Only stored and restored here; RestoreParameters reads it back through a Short, so a
    ''' fractional value loses its fraction on reload.
    ''' </summary>
    Public TopPlotPercent As Single = 50

    ''' <summary>
    ''' Analyser limits apply unless ExternalSpectrumCapable is set, in which case the range is 0.2
    ''' to 20000. In every setter here a value that ValidateItem rejects is dropped, and the
    ''' previous value stays.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            FreqInc = mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFreqInc, SA.MaxFreqInc, "Frequency Step") Then
                    mvarFreqInc = Value
                End If
            Else
                If ValidateItem(Value, 0.2F, 20000, "Frequency Step") Then
                    mvarFreqInc = Value
                End If
            End If

        End Set
    End Property

    Public Property Averages() As Short
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Short)
            ' Bounded by the analyser's averaging limits; RunTest passes the stored value to each
            ' sweep unchanged.
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Average") Then
                mvarAverages = Value
            End If
        End Set
    End Property
    Private _EnabDiscrete As Boolean
    Public Property EnabDiscrete As Boolean
        Get
            EnabDiscrete = _EnabDiscrete
        End Get
        Set(ByVal Value As Boolean)
            _EnabDiscrete = Value
        End Set
    End Property

    ''' <summary>
    ''' Semicolon-separated field list in Oe, read by GenerateRunReq only when EnabDiscrete is True.
    ''' </summary>
    Private _DiscreteFields As String = ""
    Public Property DiscreteFields As String
        Get
            DiscreteFields = _DiscreteFields
        End Get
        Set(ByVal NewNVal As String)
            _DiscreteFields = NewNVal
        End Set
    End Property
    ''' <summary>
    ''' The lower bound is the current FreqFrom, and FreqFrom is bounded above by the current
    ''' FreqTo. To move a 1 to 5 GHz band up to 6 to 10 GHz, set FreqTo first; setting FreqFrom=6
    ''' first is rejected because 6 exceeds 5.
    ''' </summary>
    Public Property FreqTo() As Single
        Get
            FreqTo = mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            ' With an external spectrum source the ceiling is fixed at 20 instead of
            ' SA.MaxFrequency.
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, mvarFreqFrom, SA.MaxFrequency, "Frequency To") Then
                    mvarFreqTo = Value
                End If
            Else
                If ValidateItem(Value, mvarFreqFrom, 20, "Frequency To") Then
                    mvarFreqTo = Value
                End If
            End If

        End Set
    End Property

    Public Property FreqFrom() As Single
        Get
            FreqFrom = mvarFreqFrom
        End Get
        Set(ByVal Value As Single)
            ' With an external spectrum source the floor is 0 rather than SA.MinFrequency; the
            ' ceiling is always the current FreqTo.
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            Else
                If ValidateItem(Value, 0, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' The limit is ±MaxField at the angles stored when this runs, so set the angles first. A later
    ''' angle change does not recheck an already stored field.
    ''' </summary>
    Public Property FieldFrom() As Single
        Get
            FieldFrom = mvarFieldFrom
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), "FieldFrom") Then
                mvarFieldFrom = Value
            End If
        End Set
    End Property


    Public Property FieldTo() As Single
        Get
            FieldTo = mvarFieldTo
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), "FieldTo") Then
                mvarFieldTo = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The allowed step depends on the current FieldFrom and FieldTo, so set those first. For 0 to
    ''' 1000 Oe the step must lie in 0.1..1000. For 500 to -500 it must lie in -1000..-0.1. Equal
    ''' ends force the step to 0 whatever value is passed.
    ''' </summary>
    Public Property FieldInc() As Single
        Get
            FieldInc = mvarFieldInc
        End Get
        Set(ByVal Value As Single)
            If mvarFieldTo > mvarFieldFrom Then
                If ValidateItem(Value, 0.1F, FieldTo - FieldFrom, "FieldInc") Then
                    mvarFieldInc = Value
                End If
            Else
                If mvarFieldTo = mvarFieldFrom Then
                    mvarFieldInc = 0
                Else
                    If ValidateItem(Value, FieldTo - FieldFrom, -0.1F, "FieldInc") Then
                        mvarFieldInc = Value
                    End If
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Only limits FieldFrom and FieldTo and is persisted; RunTest does not pass this angle to
    ''' SetFieldAndAngle.
    ''' </summary>
    Public Property XZAngle() As Single
        Get
            XZAngle = mvarXZAngle
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "XZAngle") Then
                mvarXZAngle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept in mvarXYAngle, the angle RunTest applies with each field and that the field limits
    ''' use.
    ''' </summary>
    Public Property FieldAngle() As Single
        Get
            FieldAngle = mvarXYAngle
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "FieldAngle") Then
                mvarXYAngle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs one measurement and inserts a new ResultNet at the front of colResults. Field steps are
    ''' taken in GenerateRunReq order, with one analyser sweep per field. Per-field peak, amplitude,
    ''' width and user results go to columns 1..n, while stiffness, MR resistance, optional
    ''' capacitance and baseline noise go to column 1.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim myStpWtch As New Quasi97.CStopWatchMM
        Dim sweepNoise As Double
        Dim mrres As Single
        Dim StartFreq, EndFreq, StepFreq As Single
        Dim j As Short
        Dim k As Short
        Dim locresult As Quasi97.ResultNet
        Dim SavedFSet As clsFieldControl.FieldSetting
        Dim savedDualChanMode As Boolean
        Dim myPts() As PointF = Nothing

        Try
            ' Saved before any early exit so that Finally can always put the dual-channel mode
            ' back.
            savedDualChanMode = qst.Hardware.DualChanMode
            If qst.QuasiParameters.CurrentHead = -1 Then
                Exit Sub
            End If

            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present")
                Exit Sub
            End If

            myStpWtch.Reset()
            ' A non-zero return from the calibration check ends the test before any result object
            ' is created.
            If SA.CheckCalibration(0) <> 0 Then
                Exit Sub
            End If

            ' Adds to existing results unless the options ask for clearing first.
            If qst.OptionsParameters.AutoClearResults Then ClearResults()



            ' This test is single-channel only, since DualChannelCapable returns False; the mode is
            ' put back in Finally.
            qst.Hardware.DualChanMode = False

            ' Adaptive parameters for this test and setup are loaded before the sweep settings are
            ' read.
            qst.Normalization.InitTest(TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            SetStatusMessage("Running " & TestID)

            locresult = New Quasi97.ResultNet

            Dim i As Integer

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''Setup SA
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If mvarFreqFrom < SA.MinFrequency Then StartFreq = SA.MinFrequency Else StartFreq = mvarFreqFrom
            If mvarFreqTo > SA.MaxFrequency Then EndFreq = SA.MaxFrequency Else EndFreq = mvarFreqTo
            ' The requested band is clamped to the analyser, and the step is clamped on both
            ' sides. For example, a step below SA.MinFreqInc becomes SA.MinFreqInc, and one above
            ' SA.MaxFreqInc becomes SA.MaxFreqInc.
            If mvarFreqInc < SA.MinFreqInc Then StepFreq = SA.MinFreqInc Else StepFreq = mvarFreqInc
            If mvarFreqInc > SA.MaxFreqInc Then StepFreq = SA.MaxFreqInc

            ' set data collection parameters
            locresult.AddParameters(colParameters)
            ' Newest result goes to index 0; GetSeriesColor counts its ridx1 from the end of
            ' colResults with this order in mind.
            colResults.Insert(0, locresult)

            ' Element 0 is always a zero field, whichever mode built the list; CalcSFT takes it as
            ' the reference point.
            Dim genfields() As Single = GenerateRunReq()

            locresult.Results.Columns.RemoveAt(locresult.Results.Columns.Count - 1) 'remove unused mrres column
            locresult.Data.Columns.Clear()

            ' Data table layout: column 0 holds the frequency points and column j+1 holds the
            ' amplitude trace for genfields(j).
            locresult.Data.Columns.Add("Freq (GHz) \ Amp" & Unit, GetType(System.Single))
            With locresult.Results.Columns
                For i = 0 To UBound(genfields)
                    Dim fieldStr As String = genfields(i).ToString("F1")
                    Dim colName As String = fieldStr & " Oe"
                    ' Labels use one decimal, so two fields can give the same name, such as the
                    ' leading 0 and a sweep point at 0 both giving "0.0 Oe"; such names go through
                    ' AddNonUnique.
                    AddNonUnique(locresult.Results.Columns, colName, GetType(System.Single))
                    AddNonUnique(locresult.Data.Columns, colName, GetType(System.Single))
                Next i
            End With

            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Get res from FSB
            '''''''''''''''''''''''''''''''''''''''''''''''''''''

            mrres = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)

            Dim peakResult As FMRBasicResult(Of Double)

            peakResult = New FMRBasicResult(Of Double)


            ' The three peak results are first added with value 0 at column 1 so the names are
            ' present before the loop writes a value for each field.
            ResultDefs.AddNativeResult(locresult, myNV.MaxPeakF, 0, 1)
            ResultDefs.AddNativeResult(locresult, myNV.MaxPeakA, 0, 1)
            ResultDefs.AddNativeResult(locresult, myNV.MaxPeakW, 0, 1)


            ' Keeps the field setting in force before the sweep; it is restored after the loop and
            ' again in Finally.
            SavedFSet = FldCntrl.SetFieldAndAngle(TestID, 1000000.0F, 1000000.0F, 1000000.0F)

            Dim baseline_noise As Double = 0

            ' One point per field: X is the field in Oe and Y is the squared peak frequency, the
            ' input to CalcSFT.
            ReDim myPts(UBound(genfields))

            For j = 0 To UBound(genfields)
                FldCntrl.SetFieldAndAngle(TestID, genfields(j), mvarXYAngle, 1000000.0F)
                ' The sweep fills FreqData and AmpData, sets sweepNoise, and uses the MR
                ' resistance read once before the loop.
                RunFMRSTest(StartFreq, EndFreq, StepFreq, mvarAverages, mrres, sweepNoise)
                baseline_noise += sweepNoise
                CalcFMRSResults(peakResult)
                myPts(j).X() = genfields(j)
                ' Squared so that CalcSFT can fit a straight line of f² against field.
                myPts(j).Y() = peakResult.MaxFreq ^ 2
                ' Frequency rows are created only on the first sweep; later sweeps fill existing
                ' rows by index, so each must return no more points than the first.
                If j = 0 Then
                    For k = 0 To UBound(FreqData)
                        locresult.Data.Rows.Add(New Object() {FreqData(k)})
                    Next k
                End If

                ' Column index for this field, one past j because column 0 holds frequency.
                Dim jj As Short = CType(j + 1, Short)

                For k = 0 To UBound(AmpData)
                    locresult.Data.Rows(k).Item(jj) = AmpData(k)
                Next k

                ResultDefs.AddNativeResult(locresult, myNV.MaxPeakF, peakResult.MaxFreq.ToString("F4"), jj)
                ResultDefs.AddNativeResult(locresult, myNV.MaxPeakA, peakResult.MaxPeakAmp.ToString("F4"), jj)
                ResultDefs.AddNativeResult(locresult, myNV.MaxPeakW, peakResult.maxpw50.ToString("F4"), jj)

                ' Passes j; CalculateUserResults writes to column j+1, matching jj.
                CalculateUserResults(locresult, FreqData, AmpData, j)

                ' Notifies listeners per field so plots update during the sweep rather than only
                ' at the end.
                RaiseNewDataAvailable(colResults.Count, jj, -1, j)
                RaiseNewStatChartPoint(colResults.Count, 0, j, 0, "")

            Next j
            FldCntrl.RestoreFieldAngle(SavedFSet)

            ' Statistics are computed before the single-column results below are added.
            locresult.CalcStats("RESULT", 1)
            ResultDefs.TrimResults(locresult)
            'now calc stiff

            ResultDefs.AddNativeResult(locresult, myNV.Stiff, CalcSFT(myPts).ToString("F1"), 1)
            ' The resistance read once before the sweep is reported with two decimals.
            ResultDefs.AddNativeResult(locresult, myNV.MRRes, mrres.ToString("F2"), 1)

            If gFMRSettings.ScaleResults Then
                ResultDefs.AddNativeResult(locresult, myNV.Capacitance, gFMRSettings.HeadCapacitance, 1)
            End If

            ' Mean noise per sweep: the sum over all fields is divided by the field count times
            ' Cycles. For example, 10 fields with Cycles=2 divides the sum by 20.
            baseline_noise = baseline_noise / (genfields.Length * (Cycles))
            ResultDefs.AddNativeResult(locresult, myNV.BaseNoise, baseline_noise.ToString("F4"), 1)
            ResultDefs.TrimResults(locresult)

            ' Grading runs after all results, including stiffness and noise, are in place.
            qst.GradingParameters.GradeTestNet(Me, 0)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", locresult)

            locresult.AddInfo(Me, myStpWtch.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)
            ' An aborted run is still stored in colResults and the normalization record, but it
            ' raises no info or results events and is not logged.
            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Integer() {0})
                If Not qst.QuasiParameters.ProductionMode Then
                    qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
                End If

            End If

            Exit Sub

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")
        Finally
            ' Runs on success, early exit and exception alike, so the hardware mode and field
            ' setting are put back whatever happened.
            qst.Hardware.DualChanMode = savedDualChanMode
            FldCntrl.RestoreFieldAngle(SavedFSet)
        End Try

    End Sub

    ''' <summary>
    ''' Evaluates every enabled user-defined result on one sweep. Each result gets a two-column
    ''' array of frequency and amplitude, and the calculation is chosen by ResultType. The value is
    ''' stored in result column CycleIDX_0+1.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As Quasi97.ResultNet, ByVal freqData() As Double, ByVal ampdata() As Double, ByRef CycleIDX_0 As Short)
        Dim UsrResult As Short 'index of the user defined results iteration
        Dim PresentValue As Double
        Dim RawData(,) As Double = Nothing

        Dim i As Short


        Dim ParameterString As String

        Try

            With ResultDefs.UserResults
                For UsrResult = 0 To .Count - 1
                    If Not .Item(UsrResult).Enable Then
                        Continue For
                    End If

                    ' The frequency and amplitude arrays are copied into an N×2 array, row i
                    ' holding freqData(i) and ampdata(i).
                    If Not IsDBNull(RawData) Then
                        ReDim RawData(UBound(freqData), 1)
                        For i = 0 To UBound(RawData)
                            RawData(i, 0) = freqData(i)
                            RawData(i, 1) = ampdata(i)
                        Next
                    End If

                    Select Case .Item(UsrResult).ResultType
                        Case myRsType.marker
                            ' The parameter string is passed ByRef and written back, so whatever
                            ' text CalcMarker leaves in it becomes the stored parameter.
                            ParameterString = .Item(UsrResult).ResultParameters
                            PresentValue = CalcMarker(RawData, ParameterString)
                            .Item(UsrResult).ResultParameters = ParameterString

                        Case myRsType.intnoise
                            ParameterString = .Item(UsrResult).ResultParameters
                            ' For integral noise the string holds two frequencies separated by a
                            ' semicolon, as the ValidateParameter handler enforces.
                            PresentValue = CalcIntegralNoise(RawData, ParameterString)
                            .Item(UsrResult).ResultParameters = ParameterString
                    End Select

                    ' Uses the result's Prefix as the name, the same one-based column as the
                    ' native per-field results.
                    rslt.AddResult(.Item(UsrResult).Prefix, PresentValue.ToString, CycleIDX_0 + 1, False)
                Next
            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try
    End Sub
    ''' <summary>
    ''' Works out stiffness as f0² divided by the slope of f² against field, where f0² is the Y of
    ''' the zero-field point at index 0. Example: Y0=4 (2 GHz), with points (1000, 6) and (2000, 8)
    ''' kept, gives a slope of 0.002 and a result of 4/0.002 = 2000. Points kept for the fit are
    ''' packed from index 0, and j counts them.
    ''' </summary>
    Private Function CalcSFT(ByRef SFTVals() As PointF) As Double
        'Calculates the SFT from the X and Y values given
        Dim xs(UBound(SFTVals)) As Double
        Dim ys(UBound(xs)) As Double
        Dim Yint As Double
        Dim Slope As Double
        Dim RSquared As Double
        Dim i As Short
        Dim j As Short

        ' Keeps points whose peak frequency, the root of Y, differs from the zero-field peak by
        ' more than the threshold. A threshold of 50 MHz means a shift above 0.05 GHz.
        If AutoDetectSFT Then
            j = 0
            For i = 1 To UBound(SFTVals)
                If Math.Abs(Math.Sqrt(SFTVals(i).Y) - Math.Sqrt(SFTVals(0).Y)) > DetectThreshold / 1000 Then
                    xs(j) = SFTVals(i).X
                    ys(j) = SFTVals(i).Y
                    j = j + 1
                End If
            Next

        Else

            j = 0
            For i = 1 To UBound(SFTVals)
                ' Manual mode keeps only points beyond the saturation field in magnitude, for
                ' either sign of field.
                If Math.Abs((SFTVals(i).X)) > SaturationField Then
                    xs(j) = SFTVals(i).X
                    ys(j) = SFTVals(i).Y
                    j = j + 1
                End If
            Next
        End If
        ' Returned unchanged when fewer than two points pass the filter or the fitted slope is not
        ' positive.
        CalcSFT = 100000.0#

        If j > 1 Then
            'do linear fit to non saturated data.
            Quasi97.regress.RegressionLin(xs, ys, j - 1, Yint, Slope, RSquared)

            If Slope > 0 Then
                CalcSFT = SFTVals(0).Y / Slope
            End If
        End If
    End Function

    ''' <summary>
    ''' Registers the native results and the two user result types, rebuilds the result lookup, then
    ''' exposes the editable settings. A failure in any step is reported through ExceptionHandler
    ''' rather than thrown to the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ResultDefs = New clsResultsDefinition
            ResultDefs.RegisterNativeResult(myNV.MaxPeakF, "Reports the frequency of the main peak in GHz.", False)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakA, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakW, "", True)
            ResultDefs.RegisterNativeResult(myNV.Stiff, "", True)
            ResultDefs.RegisterNativeResult(myNV.MRRes, "", True)
            ResultDefs.RegisterNativeResult(myNV.BaseNoise, "", True)
            ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)
            ResultDefs.RegisterResultType(myRsType.marker, "Enter single frequency at which to report the value")
            ResultDefs.RegisterResultType(myRsType.intnoise, "Enter two frequencies, separated by semicolon, for calculating noise integral.")
            ' The lookup is rebuilt after every native result is registered, and before the names
            ' are copied into colResultNames.
            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)

            ' The second argument must equal a property name of this class exactly. The first is
            ' the label shown to users, such as "Frequency Inc (MHz)" for FreqInc.
            colParameters.Add(New Quasi97.clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field Angle (deg)", "FieldAngle", Me, FieldAngle.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field From (Oe)", "FieldFrom", Me, FieldFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field To (Oe)", "FieldTo", Me, FieldTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field Inc (Oe)", "FieldInc", Me, FieldInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Discrete", "EnabDiscrete", Me, EnabDiscrete.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Discrete List (Oe)", "DiscreteFields", Me, DiscreteFields.GetType, False, False, Nothing, Nothing))

            colParameters.Add(New Quasi97.clsTestParam("AutoDetect", "AutoDetectSFT", Me, AutoDetectSFT.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Threshold (MHz)", "DetectThreshold", Me, DetectThreshold.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Sat Field (Oe)", "SaturationField", Me, SaturationField.GetType, False, False, Nothing, Nothing))
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the list of fields to apply. A leading 0 always comes first, then either the parsed
    ''' discrete list or an evenly spaced sweep from FieldFrom toward FieldTo.
    ''' </summary>
    Private Function GenerateRunReq() As Single()
        Dim lst As New List(Of Single)
        If EnabDiscrete Then
            lst.Add(0)
            ' Each entry must parse as a Single; an empty or non-numeric entry throws, and
            ' RunTest's catch handles that.
            Dim dscrt() As String = DiscreteFields.Split(";")
            For i = 0 To UBound(dscrt)
                lst.Add(Single.Parse(dscrt(i)))
            Next
        Else
            ' Number of sweep points including both ends. For FieldFrom=-1000, FieldTo=1000 and
            ' FieldInc=250 this is Fix(8+0.0001)+1 = 9; the 0.0001 keeps a ratio stored as 7.99999
            ' from dropping a point. A zero step gives one point at FieldFrom.
            Dim Numpts As Integer = If(FieldInc = 0, 0, CType(Fix(Math.Abs((FieldTo - FieldFrom) / FieldInc) + 0.0001), Short)) + 1
            lst.Add(0)
            For i = 0 To Numpts - 1
                ' Direction comes from the range and step size from the magnitude, so the sign of
                ' FieldInc does not matter. From 500 to -500 in steps of 250 gives 500, 250, 0,
                ' -250, -500.
                lst.Add(mvarFieldFrom + Math.Sign(FieldTo - FieldFrom) * Math.Abs(FieldInc) * i)
            Next
        End If

        Return lst.ToArray()

    End Function

    ''' <summary>
    ''' Checks user-result parameter text. This handler only ever sets rtnValidFlag to False, so its
    ''' starting value comes from the caller, and it resets invalid text to a usable default.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim arr() As String
        Select Case rsltType
            Case myRsType.intnoise
                arr = ParamValue.Split(";")
                ' Integral noise needs at least two semicolon-separated parts, and the first two
                ' must be numeric; otherwise the text becomes "1;2".
                If UBound(arr) = 0 Then
                    rtnValidFlag = False
                Else
                    If Not IsNumeric(arr(0)) Or Not IsNumeric(arr(1)) Then
                        rtnValidFlag = False
                    End If
                End If
                If Not rtnValidFlag Then
                    ParamValue = "1;2"
                End If
            Case myRsType.marker
                ' A marker needs one numeric frequency; anything else is replaced by "0".
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Empties the result list, then tells listeners, passing on whether the plot should be
    ''' redrawn.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub
    ''' <summary>
    ''' ridx1 is one-based from the end of colResults, so ridx1 = Count picks index 0, the newest
    ''' run. Base colours cycle through VividColors; with 8 colours, ridx1=9 reuses the first. Each
    ''' data column then gets a shade within that run's colour.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)

        Try
            Dim MaxCol As Integer = colResults(colResults.Count - ridx1).Data.Columns.Count - 1
            cl = ColorTransform.CreateSubsetColor(VividColors((ridx1 - 1) Mod VividColors.Length), MaxCol, dataColIDX, False)
            LineType = 0
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GetSeriesColor")
        End Try


    End Sub

    Public Overrides ReadOnly Property ContainsGraph As Short
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property DualChannelCapable As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Flags are combined bitwise into one mask that the framework can test feature by feature.
    ''' </summary>
    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property
    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' ResultDefs gets this test's Setup and TestID before its own SetDBase, so its records are
    ''' tied to the same owner as the SFT row.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    ''' <summary>
    ''' Checks the SFT table of the given database through the shared helper, returning a list of
    ''' Short values.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, MyTable)
    End Function

    ''' <summary>
    ''' Deletes this test's SFT row and also the user-result records held by ResultDefs.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, MyTable)
        ResultDefs.DeleteTestFromDB()
    End Sub

    ''' <summary>
    ''' Loads the SFT row for the current Setup into the fields. The private fields are set
    ''' directly, so the property range checks are skipped. If no row exists, one holding only the
    ''' Setup number is inserted and read back. The connection is closed in Finally even on error.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim dbRead As OleDb.OleDbDataReader = Nothing
        Dim dbCmd As OleDb.OleDbCommand
        Dim dbinsert As OleDb.OleDbCommand
        If DBPtr Is Nothing Then Exit Sub
        Try
            DBPtr.Open()
            dbCmd = New OleDb.OleDbCommand("SELECT * FROM " & MyTable & " WHERE Setup=" & Setup)

            dbCmd.Connection = DBPtr
            dbCmd.ExecuteScalar()

            dbRead = dbCmd.ExecuteReader()
            ' The reader is closed before the insert runs on the same connection, then reopened to
            ' pick up the new row's column defaults.
            If Not dbRead.Read() Then
                dbRead.Close()
                dbinsert = New OleDb.OleDbCommand("INSERT INTO " & MyTable & " (Setup) VALUES (" & Setup & ")", DBPtr)
                dbinsert.ExecuteNonQuery()
                dbCmd.ExecuteNonQuery()
                dbRead = dbCmd.ExecuteReader()
                dbRead.Read()
            End If

            If Not dbRead Is Nothing Then
                mvarAverages = CType(dbRead("Averages"), Short)
                mvarXYAngle = CType(dbRead("XYAngle"), Single)
                mvarXZAngle = CType(dbRead("XZAngle"), Single)
                mvarFieldFrom = CType(dbRead("FieldFrom"), Single)
                mvarFieldTo = CType(dbRead("FieldTo"), Single)
                mvarFieldInc = CType(dbRead("FieldInc"), Single)
                mvarFreqFrom = CType(dbRead("FreqFrom"), Single)
                mvarFreqTo = CType(dbRead("FreqTo"), Single)
                ' The step is kept in the column named RBW, and StoreParameters writes it there
                ' too.
                mvarFreqInc = CType(dbRead("RBW"), Single)
                TopPlotPercent = CType(dbRead("TopPlotPercent"), Short)
                EnabDiscrete = CType(dbRead("EnabDiscrete"), Boolean)
                DiscreteFields = CType(dbRead("DiscreteFields"), String)
                AutoDetectSFT = CType(dbRead("AutoDetectSFT"), Boolean)
                DetectThreshold = CType(dbRead("DetectThreshold"), Single)
                SaturationField = CType(dbRead("SaturationField"), Single)
            End If

            ' User-result definitions are restored after the test's own settings, then result
            ' names are registered again so colResultNames shows the restored user results.
            ResultDefs.RestoreParameters()
            ResultDefs.RegisterResults(colResultNames)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            If Not DBPtr.State = ConnectionState.Closed Then DBPtr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the current settings into the SFT row for this Setup, adding the row first if the
    ''' select returns none. The command builder produces the update from the select. The update
    ''' runs in a second Try, so it is still attempted after an error while filling the row.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        Dim SFTmds As DataTable
        Dim SFTTA As OleDb.OleDbDataAdapter
        Dim SFTCB As OleDb.OleDbCommandBuilder
        If DBPtr Is Nothing Then Exit Sub


        SFTmds = New DataTable
        SFTTA = New OleDb.OleDbDataAdapter("SELECT * FROM " & MyTable & " WHERE Setup=" & Setup, DBPtr)
        SFTCB = New OleDb.OleDbCommandBuilder(SFTTA)
        ' Brackets quote column names in the generated commands, so names that clash with SQL
        ' words still work.
        SFTCB.QuotePrefix = "["
        SFTCB.QuoteSuffix = "]"
        Try
            DBPtr.Open()
            SFTTA.UpdateCommand = SFTCB.GetUpdateCommand()

            ' A new empty row is added when none exists for this Setup, so the assignments below
            ' always have row 0 to write to.
            If SFTTA.Fill(SFTmds) = 0 Then
                SFTmds.Rows.Add(New Object() {})
            End If

            SFTmds.Rows(0)("Setup") = Setup
            SFTmds.Rows(0)("XYAngle") = mvarXYAngle
            SFTmds.Rows(0)("XZAngle") = mvarXZAngle
            SFTmds.Rows(0)("FieldInc") = mvarFieldInc
            SFTmds.Rows(0)("FieldFrom") = mvarFieldFrom
            SFTmds.Rows(0)("FieldTo") = mvarFieldTo
            SFTmds.Rows(0)("FreqFrom") = mvarFreqFrom
            SFTmds.Rows(0)("FreqTo") = mvarFreqTo
            SFTmds.Rows(0)("RBW") = mvarFreqInc
            SFTmds.Rows(0)("Averages") = mvarAverages
            SFTmds.Rows(0)("TopPlotPercent") = TopPlotPercent
            SFTmds.Rows(0)("EnabDiscrete") = EnabDiscrete
            SFTmds.Rows(0)("DiscreteFields") = DiscreteFields
            SFTmds.Rows(0)("AutoDetectSFT") = AutoDetectSFT
            SFTmds.Rows(0)("SaturationField") = SaturationField
            SFTmds.Rows(0)("DetectThreshold") = DetectThreshold

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try

        Try
            ' Sends the changed or added row to the database, then saves the user-result
            ' definitions.
            SFTTA.Update(SFTmds)
            ResultDefs.StoreParameters()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If Not DBPtr.State = ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

End Class
