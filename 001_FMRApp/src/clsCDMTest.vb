' Runs a frequency sweep under an applied field, stores its settings in an OleDb database, and
' turns the swept amplitudes into peak, width, noise and critical-dimension results. Property
' setters check each setting against hardware or fixed limits. RunTest clamps the sweep range,
' applies a pre-test field and then the test field, and calls RunFMRSTest and CalcFMRSResults. It
' then fills a new ResultNet from FreqData, AmpData and the peak values, and passes that result on
' for user results, grading, normalization and logging. SetDBase must run before RestoreParameters
' or StoreParameters, since both do nothing while DBPtr is Nothing. The constructor registers
' result names from nV and user result types from rsTypes, which ResultDefs_ValidateParameter and
' CalculateUserResults compare against.
Imports System.Data.OleDb
Imports Quasi97
Imports FMRApp.modMain

Public Class clsCDMTest
    Inherits FMRSuiteTest

    ''' <summary>
    ''' GenericCheckRecords and GenericRemoveRecord use this name, but the SQL in RestoreParameters
    ''' and StoreParameters spells out CDM itself, so renaming the table means changing both places.
    ''' </summary>
    Private Const MyTable As String = "CDM"
    Private Const ErrModID As String = "clsCDMTest: "

    ''' <summary>
    ''' Set only through GenericSetDBase in SetDBase; while it is Nothing, parameter restore and
    ''' store return at once.
    ''' </summary>
    Private DBPtr As OleDbConnection
    Public myNV As New nV
    Private myRsType As New rsTypes

    Private mvarXYAngle As Single
    Private mvarfield As Single
    Private mvarPreTestField As Single

    Private mvarFreqFrom As Single
    Private mvarFreqTo As Single
    Private mvarFreqInc As Single
    Private mvarAverages As Int16
    ''' <summary>
    ''' Shared by all instances and returned by TestID, which keys normalization, field control
    ''' calls and the results definition.
    ''' </summary>
    Public Shared sharedTestID As String = "CDM"

    ''' <summary>
    ''' Numerator of both critical-dimension results; it is persisted in the WaveVelocity column and
    ''' has no range check.
    ''' </summary>
    Private _WaveVelocity As Single

    Public Property WaveVelocity() As Single
        Get
            Return _WaveVelocity
        End Get
        Set(ByVal value As Single)
            _WaveVelocity = value
        End Set
    End Property

    ''' <summary>
    ''' The allowed step depends on ExternalSpectrumCapable: SA limits when it is False, a fixed 0.2
    ''' to 20000 when True. A value out of range leaves the stored step unchanged.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            FreqInc = mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not modMain.ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFreqInc, SA.MaxFreqInc, "Frequency Step") Then
                    mvarFreqInc = Value
                End If
            Else
                If ValidateItem(Value, 0.2F, 20000.0F, "Frequency Step") Then
                    mvarFreqInc = Value
                End If
            End If

        End Set
    End Property

    Public Property Averages() As Int16
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Int16)
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Averages") Then
                mvarAverages = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' FreqFrom and FreqTo each use the other as a bound, so the order of setting matters: with
    ''' From=1 and To=2, moving to 3..4 needs FreqTo=4 first, because FreqFrom=3 would be rejected
    ''' while To is still 2.
    ''' </summary>
    Public Property FreqTo() As Single
        Get
            FreqTo = mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            If Not modMain.ExternalSpectrumCapable Then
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
            If Not modMain.ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            Else
                ' In external mode the lower bound is 0 instead of SA.MinFrequency; RunTest still
                ' clamps StartB to SA.MinFrequency.
                If ValidateItem(Value, 0, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The range is symmetric about zero and depends on the current FieldAngle and XZAngle, so set
    ''' the angles before the field. For example, if MaxField gave 500, values from -500 to 500
    ''' would be accepted.
    ''' </summary>
    Public Property Field() As Single
        Get
            Field = mvarfield
        End Get
        Set(ByVal Value As Single)
            Dim lowLimit As Single
            Dim highLimit As Single

            lowLimit = -FldCntrl.MaxField(mvarXYAngle, XZAngle)
            highLimit = FldCntrl.MaxField(mvarXYAngle, XZAngle)


            If ValidateItem(Value, lowLimit, highLimit, "Field") Then
                mvarfield = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as Field, but the limit comes from the pre-test angles, so PreTestFieldAngle and
    ''' PreTestXZAngle should be set first.
    ''' </summary>
    Public Property PreTestField() As Single
        Get
            PreTestField = mvarPreTestField
        End Get
        Set(ByVal Value As Single)
            Dim lowLimit As Single
            Dim highLimit As Single

            lowLimit = -FldCntrl.MaxField(PreTestFieldAngle, PreTestXZAngle)

            highLimit = FldCntrl.MaxField(PreTestFieldAngle, PreTestXZAngle)


            If ValidateItem(Value, lowLimit, highLimit, "Pretest Field") Then
                mvarPreTestField = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' No validation here, and changing it does not recheck a Field value that is already stored.
    ''' </summary>
    Public Property XZAngle() As Single
        Get
            Return _XZAngle
        End Get
        Set(ByVal value As Single)
            _XZAngle = value
        End Set
    End Property
    Private _XZAngle As Single

    ''' <summary>
    ''' Only the XY angle is range-checked; a new angle does not recheck the stored Field against
    ''' the changed MaxField.
    ''' </summary>
    Public Property FieldAngle() As Single
        Get
            Return mvarXYAngle
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, FldCntrl.MinAngle, FldCntrl.MaxAngle, "FieldAngle") Then
                mvarXYAngle = Value
            End If
        End Set
    End Property
    Public Property PreTestXZAngle() As Single
        Get
            Return _PreTestXZAngle
        End Get
        Set(ByVal value As Single)
            _PreTestXZAngle = value
        End Set
    End Property
    Private _PreTestXZAngle As Single
    Public Property PreTestFieldAngle() As Single
        Get
            Return _PreTestFieldAngle
        End Get
        Set(ByVal value As Single)
            _PreTestFieldAngle = value
        End Set
    End Property
    Private _PreTestFieldAngle As Single

    ''' <summary>
    ''' The order is: checks, one-channel mode, normalization setup, range clamping, result table
    ''' creation, field setup, sweep, peak analysis, native and user results, then grading and
    ''' reporting. Any exception goes to ExceptionHandler, and Finally puts the hardware state back.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim baselineNoise As Double
        Dim i As Int16

        Dim zRes As New FMRBasicResult(Of Double)
        Dim mrRes As Single

        Dim Max2Freq As Double
        Dim Max2Amp As Double
        Dim Max3Freq As Double
        Dim Max3Amp As Double

        Dim maxFreq As Double
        Dim maxAmp As Double
        Dim mxpw50 As Double
        Dim crtlngth As Single

        Dim StartB As Single
        Dim StopB As Single
        Dim locFreqInc As Single

        Dim NewRes As ResultNet
        Dim presetState As clsFieldControl.FieldSetting
        Dim restoreDualChan As Boolean
        Dim tmr As CStopWatchMM

        tmr = New CStopWatchMM

        Try
            restoreDualChan = qst.Hardware.DualChanMode
            ' Each early Exit Sub still passes through Finally, which writes back the DualChanMode
            ' value captured just above.
            If qst.QuasiParameters.CurrentHead = -1 Then
                Exit Sub
            End If

            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present", MsgBoxStyle.OkOnly, "FMRApp")
                Exit Sub
            End If

            tmr.Reset()

            ' A True return from CheckCalibration ends the test before any result or field change
            ' is made.
            If SA.CheckCalibration(0) Then
                Exit Sub
            End If

            If qst.OptionsParameters.AutoClearResults Then
                ClearResults()
            End If


            ' This test reports DualChannelCapable = False, so the sweep runs on one channel; the
            ' mode is put back in Finally.
            qst.Hardware.DualChanMode = False

            With qst.Normalization
                .InitTest(TestID, -1)
                .GetAdaptParam(TestID, Setup, "", 0)
            End With


            SetStatusMessage("Running " & TestID)

            ' The stored range is clamped here, not rejected: a FreqFrom below SA.MinFrequency
            ' starts the sweep at SA.MinFrequency, and a FreqTo above SA.MaxFrequency stops it at
            ' SA.MaxFrequency. The stored settings stay as they are.
            If mvarFreqFrom < SA.MinFrequency Then
                StartB = SA.MinFrequency
            Else
                StartB = mvarFreqFrom
            End If

            If mvarFreqTo > SA.MaxFrequency Then
                StopB = SA.MaxFrequency
            Else
                StopB = mvarFreqTo
            End If


            ' The step is clamped into the SA limits even in external mode, where the setter
            ' allowed values up to 20000.
            If mvarFreqInc < SA.MinFreqInc Then
                locFreqInc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                locFreqInc = SA.MaxFreqInc
            Else
                locFreqInc = mvarFreqInc
            End If


            ' The table has two columns, frequency and amplitude. Rows are added after the sweep,
            ' and the amplitude column is filled later by index.
            NewRes = New ResultNet

            With NewRes.Data.Columns
                .Clear()
                .Add("Freq (GHz)", GetType(Single))
                .Add("Amp" & Unit, GetType(Single))
            End With

            NewRes.AddParameters(colParameters)
            ' The newest result goes in at index 0, which is the index later passed to
            ' RaiseNewResultsAvailable.
            colResults.Insert(0, NewRes)



            mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)


            ' The pre-test field is applied first and the state it returns is kept for restoring.
            ' The test field is then set on top of it.
            presetState = FldCntrl.SetFieldAndAngle(TestID, mvarPreTestField, PreTestFieldAngle, 1000000.0F)
            FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle, 1000000.0F)

            ' This reading, taken with the test field applied, is the MR resistance that gets
            ' reported.
            mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)

            RunFMRSTest(StartB, StopB, locFreqInc, mvarAverages, mrRes, baselineNoise)

            CalcFMRSResults(zRes)


            ' One row per FreqData entry; the amplitude loop below writes AmpData(i) into row i,
            ' so AmpData must not have more entries than FreqData.
            For i = 0 To UBound(FreqData)
                NewRes.Data.Rows.Add(FreqData(i))
            Next i


            mxpw50 = zRes.maxpw50


            maxFreq = zRes.MaxFreq
            maxAmp = zRes.MaxPeakAmp

            Max2Freq = zRes.Max2Freq
            Max2Amp = zRes.Max2Amp
            Max3Freq = zRes.Max3Freq
            Max3Amp = zRes.Max3Amp

            ' Formula: WaveVelocity / sqrt(4·(f2² − f1²)). With maxFreq=3 and Max2Freq=5,
            ' 4·(25−9)=64 and sqrt gives 8, so the result is WaveVelocity/8. A second peak at or
            ' below the main peak leaves the value at 0.
            If Max2Freq <> 0 Then
                If 4 * (Max2Freq ^ 2 - maxFreq ^ 2) > 0 Then
                    crtlngth = WaveVelocity / Math.Sqrt(4 * (Max2Freq ^ 2 - maxFreq ^ 2))
                End If
            End If

            ResultDefs.AddNativeResult(NewRes, myNV.MrRes, mrRes, 1)
            ResultDefs.AddNativeResult(NewRes, myNV.MaxPeakF, maxFreq.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.MaxPeakA, maxAmp.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.MaxPeakW, mxpw50.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.Peak2F, Max2Freq.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.Peak2A, Max2Amp.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.Peak3F, Max3Freq.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.Peak3A, Max3Amp.ToString("F4"), 1)
            ResultDefs.AddNativeResult(NewRes, myNV.CritDim2, crtlngth, 1)
            ' Reset so that CritDim3 reports 0, and not the second-peak value, when the third peak
            ' fails its checks.
            crtlngth = 0
            If Max3Freq <> 0 Then
                If 4 * (Max3Freq ^ 2 - maxFreq ^ 2) > 0 Then
                    crtlngth = WaveVelocity / Math.Sqrt(4 * (Max3Freq ^ 2 - maxFreq ^ 2))
                End If
            End If
            ResultDefs.AddNativeResult(NewRes, myNV.CritDim3, crtlngth, 1)
            ' Capacitance is reported only when results are scaled; otherwise the result stays
            ' blank for this run.
            If gFMRSettings.ScaleResults Then
                ResultDefs.AddNativeResult(NewRes, myNV.Capacitance, gFMRSettings.HeadCapacitance, 1)
            End If

            ResultDefs.AddNativeResult(NewRes, myNV.BaselineNoise, baselineNoise.ToString("F4"), 1)

            For i = 0 To UBound(AmpData)
                NewRes.Data.Rows(i).Item(1) = AmpData(i)
            Next i

            ' Must follow the amplitude loop, because user results read their data from rslt.Data.
            CalculateUserResults(NewRes, 1)
            RaiseNewDataAvailable(colResults.Count, 1, -1, 0)

            FldCntrl.RestoreFieldAngle(presetState)

            NewRes.CalcStats("RESULT", 1)

            ' Grading, normalization and run info come after the statistics, so they see the full
            ' set of results.
            qst.GradingParameters.GradeTestNet(Me, 0)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", NewRes)
            NewRes.AddInfo(Me, tmr.ElapsedTimems / 1000.0F, qst.QuasiParameters.CurInfo)
            ' An aborted run stays in colResults and has been graded, but no info/results events
            ' are raised and nothing is logged.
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
            ' This also runs when the sweep throws, so the dual-channel mode and the field are put
            ' back even on failure.
            qst.Hardware.DualChanMode = restoreDualChan
            If presetState.NotNull Then FldCntrl.RestoreFieldAngle(presetState)
        End Try

    End Sub

    ''' <summary>
    ''' Registers every native result name from myNV and the two user result types. It then builds
    ''' the lookup and result-name list, and lists the editable settings as clsTestParam entries
    ''' that bind a label to a property name on this instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ResultDefs = New FMRApp.clsResultsDefinition

            ResultDefs.RegisterNativeResult(myNV.MaxPeakF, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakA, "", True)
            ResultDefs.RegisterNativeResult(myNV.MaxPeakW, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak2F, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak2A, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak3F, "", True)
            ResultDefs.RegisterNativeResult(myNV.Peak3A, "", True)
            ResultDefs.RegisterNativeResult(myNV.CritDim2, "", True)
            ResultDefs.RegisterNativeResult(myNV.CritDim3, "", True)
            ResultDefs.RegisterNativeResult(myNV.MrRes, "", True)

            ResultDefs.RegisterNativeResult(myNV.BaselineNoise, "", True)
            ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)

            ' The prompt strings tell the user which parameter format ResultDefs_ValidateParameter
            ' will accept for each type.
            ResultDefs.RegisterResultType(myRsType.marker, "Enter single frequency at which to report the value")
            ResultDefs.RegisterResultType(myRsType.intnoise, "Enter two frequencies, separated by ; for calculating noise integral.")
            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)


            ' Each property name string must match a public property of this class, because
            ' clsTestParam gets it by name.
            colParameters.Add(New clsTestParam("Averages", "Averages", Me, Averages.GetType(), False, False, Nothing, Nothing))

            colParameters.Add(New clsTestParam("Field (Oe)", "Field", Me, Field.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Field Angle (deg)", "FieldAngle", Me, FieldAngle.GetType(), True, True, Nothing, Nothing))

            colParameters.Add(New clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pre-Test Field Angle (deg)", "PreTestFieldAngle", Me, PreTestField.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pre-Test XZ Angle (deg)", "PreTestXZAngle", Me, PreTestXZAngle.GetType(), True, True, Nothing, Nothing))
            colParameters.Add(New clsTestParam("Pre-Test Field (Oe)", "PreTestField", Me, PreTestField.GetType(), True, True, Nothing, Nothing))
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub


    ''' <summary>
    ''' Only sets rtnValidFlag to False, never to True, so the caller's starting value stands for
    ''' valid input. Invalid input is also replaced with a usable default.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, _
                                             ByRef ParamValue As String, _
                                             ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim tmpstrng() As String
        Select Case rsltType
            Case myRsType.intnoise
                ' "5" splits into one element (UBound 0) and is rejected; "a;3" fails IsNumeric.
                ' Both become "1;2". Parts after the second are ignored, so "1;2;9" passes.
                tmpstrng = ParamValue.Split(";")
                If UBound(tmpstrng) = 0 Then
                    rtnValidFlag = False
                Else
                    If Not IsNumeric(tmpstrng(0)) Or Not IsNumeric(tmpstrng(1)) Then
                        rtnValidFlag = False
                    End If
                End If
                If rtnValidFlag = False Then
                    ParamValue = "1;2"
                End If
            ' A non-numeric marker frequency is replaced with "0".
            Case myRsType.marker
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Colors cycle by result index starting at 1: with an 8-color palette, results 1 and 9 both
    ''' get VividColors(0).
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, _
                                        ByVal dataColIDX As Integer, _
                                        ByRef cl As System.Drawing.Color, _
                                        ByRef LineType As Integer)
        cl = VividColors((ridx1 - 1) Mod VividColors.Length)

        LineType = 9
    End Sub

    ''' <summary>
    ''' For each enabled user result, the marker or noise-integral value is computed from the result
    ''' table and added under the result's prefix for the given cycle.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As ResultNet, _
                                     ByRef cyclenum As Int16)
        Dim i As Int16
        Dim ursave As Double
        Dim dta As Double(,)

        Try
            With ResultDefs.UserResults
                For i = 0 To .Count - 1
                    If .Item(i).Enable Then
                        ' The table is turned into an array only once, and only if at least one
                        ' user result is enabled.
                        If dta Is Nothing Then
                            dta = GetVariantArray(rslt.Data)
                        End If
                        Select Case .Item(i).ResultType
                            Case myRsType.marker
                                ursave = CalcMarker(dta, .Item(i).ResultParameters)
                            Case myRsType.intnoise
                                ursave = CalcIntegralNoise(dta, .Item(i).ResultParameters)
                        End Select
                        rslt.AddResult(.Item(i).Prefix, ursave.ToString, cyclenum, False)
                    End If
                Next
            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try
    End Sub


    ''' <summary>
    ''' Loads the settings row for the current Setup. If there is none, it inserts one first, then
    ''' loads the result definitions. The connection is closed in Finally on every path.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim dbComm As OleDbCommand
        Dim dbComm2 As OleDbCommand
        Dim rsDBSet1 As OleDbDataReader

        If DBPtr Is Nothing Then Exit Sub

        Try
            DBPtr.Open()

            dbComm = New OleDbCommand("SELECT * FROM CDM WHERE Setup=" & Setup)
            dbComm.Connection = DBPtr
            With dbComm
                .ExecuteScalar()

                rsDBSet1 = .ExecuteReader
                ' If no row exists for this Setup, one holding only Setup is inserted and the
                ' query is run again, so the fields below read that new row.
                If rsDBSet1.Read() = False Then
                    rsDBSet1.Close()
                    dbComm2 = New OleDbCommand("INSERT INTO CDM (Setup) VALUES (" & Setup & ")", DBPtr)
                    dbComm2.ExecuteNonQuery()
                    .ExecuteNonQuery()
                    rsDBSet1 = .ExecuteReader()
                    rsDBSet1.Read()
                End If

            End With


            ' Values go straight into the backing fields, skipping the setter range checks. Stored
            ' settings therefore load even if they fall outside the current hardware limits.
            If Not rsDBSet1 Is Nothing Then
                mvarAverages = rsDBSet1("Averages")
                mvarfield = rsDBSet1("Field")
                mvarPreTestField = rsDBSet1("PreTestField")
                mvarXYAngle = rsDBSet1("XYAngle")
                XZAngle = rsDBSet1("XZAngle")
                PreTestFieldAngle = rsDBSet1("PreTestXYAngle")
                PreTestXZAngle = rsDBSet1("PreTestXZAngle")

                mvarFreqFrom = rsDBSet1("FreqFrom")
                mvarFreqTo = rsDBSet1("FreqTo")
                ' The frequency step is kept in the RBW column; StoreParameters writes mvarFreqInc
                ' back to the same column.
                mvarFreqInc = rsDBSet1("RBW")
                WaveVelocity = rsDBSet1("WaveVelocity")
            End If

            ' After the test's own row, the results definition restores its parameters, and the
            ' result-name list is rebuilt from it.
            ResultDefs.RestoreParameters()
            ResultDefs.RegisterResults(colResultNames)

            Exit Sub

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the row for the current Setup into a DataTable and copies every setting into it. The
    ''' adapter then writes it back.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        Dim DBadapter As OleDbDataAdapter
        Dim DBCommandBuilder As OleDbCommandBuilder
        Dim DBTable As DataTable

        If DBPtr Is Nothing Then Exit Sub

        DBTable = New DataTable
        DBadapter = New OleDbDataAdapter("SELECT * FROM CDM WHERE Setup=" & Setup, DBPtr)
        DBCommandBuilder = New OleDbCommandBuilder(DBadapter)
        With DBCommandBuilder
            ' Bracket quoting lets the generated commands handle column names that need quoting.
            .QuotePrefix = "["
            .QuoteSuffix = "]"
        End With
        Try
            DBPtr.Open()

            With DBadapter
                .UpdateCommand = DBCommandBuilder.GetUpdateCommand
                ' When no row exists, an empty row is added so that Rows(0) is always valid;
                ' Update then inserts it instead of updating.
                If .Fill(DBTable) = 0 Then
                    DBTable.Rows.Add()
                End If
                DBTable.Rows(0).Item("Setup") = Setup
                DBTable.Rows(0).Item("Field") = mvarfield
                DBTable.Rows(0).Item("PreTestField") = mvarPreTestField
                DBTable.Rows(0).Item("XYAngle") = mvarXYAngle
                DBTable.Rows(0).Item("XZAngle") = XZAngle
                DBTable.Rows(0).Item("PreTestXYAngle") = PreTestFieldAngle
                DBTable.Rows(0).Item("PreTestXZAngle") = PreTestXZAngle
                DBTable.Rows(0).Item("FreqFrom") = mvarFreqFrom
                DBTable.Rows(0).Item("FreqTo") = mvarFreqTo
                DBTable.Rows(0).Item("RBW") = mvarFreqInc
                DBTable.Rows(0).Item("Averages") = mvarAverages
                DBTable.Rows(0).Item("WaveVelocity") = WaveVelocity

            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try

        ' This runs even if filling the table failed above. Finally closes the connection opened
        ' in the first block.
        Try
            DBadapter.Update(DBTable)
            ResultDefs.StoreParameters()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' GenericSetDBase gives DBPtr its connection. The results definition receives the owner Setup
    ''' and TestID before its own SetDBase call.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Short)
        Return GenericCheckRecords(NewDBase, MyTable)
    End Function

    ''' <summary>
    ''' Removes this test's table record and its results definition from the database.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, MyTable)
        ResultDefs.DeleteTestFromDB()
    End Sub


    ''' <summary>
    ''' Clears every stored result and raises the cleared event; RunTest calls it when
    ''' AutoClearResults is set.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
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
            ContainsResultPerCycle = False
        End Get
    End Property

    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            DualChannelCapable = False
        End Get
    End Property

    ''' <summary>
    ''' A bitwise OR of the feature flags this test declares.
    ''' </summary>
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    Public Overrides ReadOnly Property TestID() As String
        Get
            TestID = sharedTestID
        End Get
    End Property


    ''' <summary>
    ''' Display names of the native results. Some end in Unit, which is appended when each instance
    ''' is built. The same strings are used to register and to add results, so they must match.
    ''' </summary>
    Public Class nV

        Public MaxPeakF As String = "Max Peak Frequency (GHz)"
        Public MaxPeakA As String = "Max Peak Amplitude" & Unit
        Public MaxPeakW As String = "Max Peak Resonance Width (GHz)"
        Public Peak2F As String = "2nd Max Peak Frequency (GHz)"
        Public Peak2A As String = "2nd Max Peak Amplitude" & Unit
        Public Peak3F As String = "3rd Max Peak Frequency (GHz)"
        Public Peak3A As String = "3rd Max Peak Amplitude" & Unit

        Public MrRes As String = "MR Resistance (Ohm)"
        Public CritDim2 As String = "Critical Dimension (2)"
        Public CritDim3 As String = "Critical Dimension (3)"
        Public BaselineNoise As String = "Baseline Noise" & Unit
        Public Capacitance As String = "Capacitance (pF)"

    End Class

    ''' <summary>
    ''' User result type names, compared against rsltType in ResultDefs_ValidateParameter and
    ''' against ResultType in CalculateUserResults.
    ''' </summary>
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class

End Class
