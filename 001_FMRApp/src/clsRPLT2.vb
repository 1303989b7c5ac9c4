' Sweeps an applied magnetic field through a series of steps, and at each step records a spectrum
' amplitude curve over a clamped frequency range together with per-step peak results. Each run
' produces one ResultNet: column 0 of the Data table holds frequency, and each further column
' holds one field step. Test settings are stored in the RPLT2 table, one row per Setup. SetDBase
' must run before RestoreParameters or StoreParameters, because both exit silently while the
' connection is Nothing. The property setters check each value against hardware limits and against
' each other, so the order in which values are set decides which ones are accepted.
Imports System.Data.OleDb
Imports Quasi97
Imports Gigasoft.ProEssentials
Imports System.Drawing


Public Class clsRPLT2
    Inherits FMRSuiteTest

    ''' <summary>
    ''' The SQL text in RestoreParameters and StoreParameters also spells out RPLT2, so a rename
    ''' must change both places.
    ''' </summary>
    Const myTable As String = "RPLT2"
    Private DBPtr As OleDbConnection
    Private Const ErrModID As String = "clsRPLT2: "

    ''' <summary>
    ''' These strings are the keys passed to RegisterNativeResult and AddNativeResult, so editing
    ''' the text changes the name each result is registered and stored under.
    ''' </summary>
    Public myNV As nV = New nV

    Public Class nV
        Public Max2F As String = "2nd Max Peak Frequency (GHz)"
        Public Max2A As String = "2nd Max Peak Amplitude" + FMRApp.Unit
        Public MrRes As String = "MR Resistance (Ohm)"
        Public BaselineNoise As String = "Baseline Noise" + FMRApp.Unit
        Public Capacitance As String = "Capacitance (pF)"
    End Class

    ''' <summary>
    ''' These are the result-type names that ResultDefs_ValidateParameter recognises.
    ''' </summary>
    Private myRsType As rsTypes = New rsTypes
    Private Class rsTypes
        Public marker As String = "Marker"
        Public intnoise As String = "Integral Noise"
    End Class

    ''' <summary>
    ''' No setter changes either angle here, so field limits and SetFieldAndAngle always use XY 90
    ''' and XZ 0.
    ''' </summary>
    Private mvarXYAngle As Single = 90
    Private mvarXZAngle As Single = 0
    ''' <summary>
    ''' Holds the field of the current sweep step. The first SetFieldAndAngle in RunTest runs before
    ''' the loop assigns it, so that call uses whatever value it still holds (0 on a new instance).
    ''' </summary>
    Dim mvarfield As Single
    Dim mvarFieldInc As Single
    Dim mvarFieldFrom As Single
    Dim mvarFieldTo As Single
    Dim mvarFreqFrom As Single
    Dim mvarFreqTo As Single
    ''' <summary>
    ''' Persisted in the RBW column, not in a column named FreqInc.
    ''' </summary>
    Dim mvarFreqInc As Single
    Dim mvarAverages As Int16
    ''' <summary>
    ''' Restored through CShort, so a fractional value read back from the table is rounded to a
    ''' whole number.
    ''' </summary>
    Public topplotpercent As Single = 50

    Public Sub New()
        Dim lParam As clsTestParam
        Try
            ResultDefs = New clsResultsDefinition

            MyBase.ResultDefs.RegisterNativeResult(myNV.Max2F)
            MyBase.ResultDefs.RegisterNativeResult(myNV.Max2A)
            MyBase.ResultDefs.RegisterNativeResult(myNV.MrRes, "", True)
            MyBase.ResultDefs.RegisterNativeResult(myNV.BaselineNoise, "", True)
            MyBase.ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)
            ' The native-result dictionary is rebuilt after all five natives are registered and
            ' before the result names are registered.
            ResultDefs.RebuildNRDict()
            MyBase.ResultDefs.RegisterResults(colResultNames)


            ' The second argument of each clsTestParam matches the name of a property declared
            ' below, and the type comes from calling that property.
            lParam = New clsTestParam("Averages", "Averages", Me, Averages.GetType)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Field From (Oe)", "FieldFrom", Me, FieldFrom.GetType, False, True)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Field To (Oe)", "FieldTo", Me, FieldTo.GetType, False, True)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Field Inc (Oe)", "FieldInc", Me, FieldInc.GetType, False, True)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Frequency From (GHz)", "FreqFrom", Me, FreqFrom.GetType, False, True)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Frequency To (GHz)", "FreqTo", Me, FreqTo.GetType, False, True)
            colParameters.Add(lParam)
            lParam = New clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, FreqInc.GetType, False, True)
            colParameters.Add(lParam)


        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub


    ''' <summary>
    ''' Integral Noise needs a "low;high" pair. For example, "3.5;7" passes, while "3.5" (one part)
    ''' or "a;7" is rejected and replaced with "1;2". Only the first two parts are checked. A
    ''' non-numeric Marker becomes "0". rtnValidFlag is only ever cleared here, so it starts from
    ''' whatever value the caller passed in.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim TSplit() As String
        Select Case rsltType
            Case myRsType.intnoise
                TSplit = ParamValue.Split(";")
                If UBound(TSplit) = 0 Then
                    rtnValidFlag = False
                ElseIf Not IsNumeric(TSplit(0)) Or Not IsNumeric(TSplit(1)) Then
                    rtnValidFlag = False
                End If
                If Not rtnValidFlag Then ParamValue = "1;2"
            Case myRsType.marker
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' ridx1 counts runs from the end of colResults, and new runs are inserted at index 0, so ridx1
    ''' = 1 is the oldest run. The base colour wraps through VividColors; with four colours, ridx1 =
    ''' 5 reuses the first. dataColIDX then shades that colour across the run's data columns.
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, ByVal dataColIDX As Integer, ByRef cl As Color, ByRef LineType As Integer)
        Try
            Dim maxidx As Integer = colResults(colResults.Count - ridx1).Data.Columns.Count - 1
            cl = ColorTransform.CreateSubsetColor(VividColors((ridx1 - 1) Mod VividColors.Length), maxidx, dataColIDX)
            LineType = 0
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GetSeriesColor")
        End Try
    End Sub

    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, myTable)
        ResultDefs.DeleteTestFromDB()
    End Sub

    Public Overrides Function CheckRecords(ByVal NewDBase As String) As System.Collections.Generic.List(Of Int16)
        Return GenericCheckRecords(NewDBase, myTable)
    End Function

    ''' <summary>
    ''' Setup and TestID are given to ResultDefs before its own SetDBase, so it works against the
    ''' same setup row.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, _
                                  Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        ResultDefs.OwnerSetupNumber = Me.Setup
        ResultDefs.OwnerTestID = Me.TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    Public ReadOnly Property XZAngle() As Single
        Get
            Return mvarXZAngle
        End Get
    End Property

    Public ReadOnly Property FieldAngle() As Single
        Get
            Return mvarXYAngle
        End Get
    End Property

    ''' <summary>
    ''' If no row exists for this Setup, a row holding only Setup is inserted and read back, so the
    ''' other values come from the table's column defaults. The connection is opened here and always
    ''' closed in Finally. If reading fails part way, the fields not yet read keep their previous
    ''' values.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim dr As OleDbDataReader
        If (DBPtr Is Nothing) Then Exit Sub
        Try
            DBPtr.Open()

            Dim dc As OleDbCommand
            dc = New OleDbCommand("SELECT * FROM RPLT2 WHERE Setup=" & CStr(Setup))

            dc.Connection = DBPtr

            ' Runs the query once and discards the result before the reader runs it again.
            dc.ExecuteScalar()
            dr = dc.ExecuteReader
            If Not dr.Read Then
                dr.Close()
                Dim dbcmd As New OleDbCommand("INSERT INTO RPLT2 (Setup) VALUES (" & CStr(Setup) & ")", DBPtr)
                dbcmd.ExecuteNonQuery()
                dc.ExecuteNonQuery()
                dr = dc.ExecuteReader
                dr.Read()
            End If


            If Not dr Is Nothing Then
                mvarAverages = dr.Item("Averages")
                mvarFieldFrom = dr.Item("FieldFrom")
                mvarFieldTo = dr.Item("FieldTo")
                mvarFieldInc = dr.Item("FieldInc")
                mvarFreqFrom = dr.Item("FreqFrom")
                mvarFreqTo = dr.Item("FreqTo")
                mvarFreqInc = dr.Item("RBW")
                topplotpercent = CShort(dr.Item("TopPlotPercent"))
            End If

            ' The result definitions are restored after this test's own fields, and then the
            ' result names are registered again.
            ResultDefs.RestoreParameters()
            ResultDefs.RegisterResults(colResultNames)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally
            If (DBPtr.State <> ConnectionState.Closed) Then DBPtr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The brackets quote column names in the generated commands. An empty Fill adds a new row, so
    ''' Update writes an insert instead of an update. The second Try still attempts Update when
    ''' filling the row failed, and its Finally closes the connection.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        If (DBPtr Is Nothing) Then Exit Sub
        Dim D As DataTable = New DataTable
        Dim DBDataAdapter As New OleDbDataAdapter("SELECT * FROM RPLT2 WHERE Setup=" & CStr(Setup), DBPtr)
        Dim DBCommandBuilder As New OleDbCommandBuilder(DBDataAdapter)
        DBCommandBuilder.QuotePrefix = "["
        DBCommandBuilder.QuoteSuffix = "]"

        Try
            DBPtr.Open()
            DBDataAdapter.UpdateCommand = DBCommandBuilder.GetUpdateCommand
            If DBDataAdapter.Fill(D) = 0 Then D.Rows.Add()
            D.Rows(0).Item("Setup") = Setup
            D.Rows(0).Item("FieldInc") = mvarFieldInc
            D.Rows(0).Item("FieldFrom") = mvarFieldFrom
            D.Rows(0).Item("FieldTo") = mvarFieldTo
            D.Rows(0).Item("FreqFrom") = mvarFreqFrom
            D.Rows(0).Item("FreqTo") = mvarFreqTo
            D.Rows(0).Item("RBW") = mvarFreqInc
            D.Rows(0).Item("Averages") = mvarAverages
            D.Rows(0).Item("TopPlotPercent") = topplotpercent
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try
        Try
            DBDataAdapter.Update(D)
            ResultDefs.StoreParameters()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters2")
        Finally
            If (DBPtr.State <> ConnectionState.Closed) Then DBPtr.Close()
        End Try
    End Sub

    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overrides ReadOnly Property ContainsGraph() As Short
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub RunTest()
        Dim BaseNoise As Double
        Dim BaseNoiseSum As Double
        Dim myResult As FMRBasicResult(Of Double) = New FMRBasicResult(Of Double)
        Dim fSetting As clsFieldControl.FieldSetting
        Dim savedDualChanMode As Boolean
        Try
            ' The dual-channel mode is saved before the test forces single-channel operation, and
            ' put back in Finally.
            savedDualChanMode = qst.Hardware.DualChanMode
            Dim freqIdx As Short
            Dim colIDX As Integer
            Dim MinFreq, MaxFreq, CurFreqInc As Single
            Dim MrRes As Single

            Dim tmpNames As String
            Dim FieldIdxMax As Int16
            Dim rl As ResultNet
            Dim idx As Short
            Dim FieldData As List(Of Single) = New List(Of Single)
            Dim swRuntest = New CStopWatchMM()
            Dim fsteps As Single

            ' Exit Sub inside the Try still runs Finally, so on these early exits
            ' RestoreFieldAngle receives fSetting with its default value.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub

            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present")
                Exit Sub
            End If

            swRuntest.Reset()

            ' A nonzero calibration check aborts before any hardware state is changed.
            If SA.CheckCalibration() <> 0 Then Exit Sub

            If qst.OptionsParameters.AutoClearResults Then ClearResults()

            qst.Hardware.DualChanMode = False

            qst.Normalization.InitTest(TestID)
            qst.Normalization.GetAdaptParam(TestID, Setup)

            SetStatusMessage("Running " & TestID)

            ' The stored values are clamped to the analyzer's limits for this run only. For
            ' example, a FreqFrom below SA.MinFrequency measures from SA.MinFrequency, while the
            ' stored parameter stays unchanged.
            If mvarFreqFrom < SA.MinFrequency Then
                MinFreq = SA.MinFrequency
            Else
                MinFreq = mvarFreqFrom
            End If
            If mvarFreqTo > SA.MaxFrequency Then
                MaxFreq = SA.MaxFrequency
            Else
                MaxFreq = mvarFreqTo
            End If
            If mvarFreqInc < SA.MinFreqInc Then
                CurFreqInc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                CurFreqInc = SA.MaxFreqInc
            Else
                CurFreqInc = mvarFreqInc
            End If

            rl = New ResultNet
            rl.AddParameters(colParameters)

            ' Gives the highest step index. From 0, To 1000, Inc 250 gives 4, i.e. five columns.
            ' Inc 300 gives Fix(3.33) = 3, i.e. 0, 300, 600 and 900 Oe, so To is not reached. The
            ' 0.0001 keeps a quotient such as 3.99999 from truncating to 3. With Inc 0 there is a
            ' single step at FieldFrom.
            FieldIdxMax = If(FieldInc = 0, 0, Fix(Math.Abs((FieldTo - FieldFrom) / FieldInc) + 0.0001))

            FieldData.Clear()
            ' The direction comes from From versus To, and only the size of FieldInc is used.
            If (mvarFieldFrom <= mvarFieldTo) Then
                fsteps = Math.Abs(FieldInc)
            Else
                fsteps = -Math.Abs(FieldInc)
            End If

            ' The Data columns are rebuilt from scratch: a frequency column first, then one column
            ' per field step. The one-decimal names can repeat when steps are smaller than 0.05
            ' Oe, and they are added through AddNonUnique.
            rl.Results.Columns.RemoveAt(rl.Results.Columns.Count - 1)
            With rl.Data.Columns
                .Clear()
                .Add("Freq (GHz) \ Amp" & FMRApp.Unit, GetType(Single))
                For idx = 0 To FieldIdxMax
                    FieldData.Add(mvarFieldFrom + fsteps * idx)
                    tmpNames = FieldData(idx).ToString("F1") & " Oe"
                    AddNonUnique(rl.Results.Columns, tmpNames, GetType(Single))
                    AddNonUnique(rl.Data.Columns, tmpNames, GetType(Single))
                Next
            End With

            ' The MR resistance is read once before the sweep, passed to every measurement and
            ' reported for every step.
            MrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The setting returned by this first call is what gets restored after the sweep and
            ' again in Finally.
            fSetting = FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle)
            ' The run is inserted before any data exists, so the events raised in the loop refer
            ' to a run that is already in colResults.
            colResults.Insert(0, rl)

            BaseNoiseSum = 0

            ' Each step sets the field, measures, and then reads BaseNoise, which RunFMRSTest
            ' fills, into the running sum.
            For colIDX = 0 To FieldIdxMax
                mvarfield = FieldData.Item(colIDX)
                FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle)
                fmrCalc.RunFMRSTest(MinFreq, MaxFreq, CurFreqInc, mvarAverages, MrRes, BaseNoise)
                BaseNoiseSum = BaseNoiseSum + BaseNoise
                fmrCalc.CalcFMRSResults(myResult)

                ' Column 0 is frequency, so step n writes to column n + 1. The same index tags
                ' that step's native results.
                idx = colIDX + 1

                With rl.Data
                    ' Frequency rows are created only from the first step's FreqData. Later steps
                    ' write their amplitudes by row index into those same rows.
                    If colIDX = 0 Then
                        For freqIdx = 0 To UBound(fmrCalc.FreqData)
                            .Rows.Add(fmrCalc.FreqData(freqIdx))
                        Next
                    End If

                    For freqIdx = 0 To UBound(fmrCalc.AmpData)
                        rl.Data.Rows.Item(freqIdx).Item(idx) = fmrCalc.AmpData(freqIdx)
                    Next
                End With

                ResultDefs.AddNativeResult(rl, myNV.Max2F, myResult.Max2Freq.ToString("F4"), idx)
                ResultDefs.AddNativeResult(rl, myNV.Max2A, myResult.Max2Amp.ToString("F4"), idx)
                ResultDefs.AddNativeResult(rl, myNV.MrRes, MrRes, idx)
                RaiseNewDataAvailable(colResults.Count, idx, -1, colIDX)
                RaiseNewStatChartPoint(colResults.Count, 0, colIDX, 0)
            Next
            ' Statistics are computed once, after every field column has been filled.
            rl.CalcStats("RESULT")

            If gFMRSettings.ScaleResults Then
                ' Capacitance and baseline noise are whole-run values, so they are recorded only
                ' once, against column 1.
                ResultDefs.AddNativeResult(rl, myNV.Capacitance, gFMRSettings.HeadCapacitance, 1)
            End If

            ' Mean over all steps: three steps with noise 1.0, 2.0 and 3.0 give "2.0000".
            BaseNoiseSum = BaseNoiseSum / (FieldIdxMax + 1)
            ResultDefs.AddNativeResult(rl, myNV.BaselineNoise, BaseNoiseSum.ToString("F4"), 1)

            FldCntrl.RestoreFieldAngle(fSetting)

            ResultDefs.TrimResults(rl)

            qst.GradingParameters.GradeTestNet(Me)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", rl)

            ' ElapsedTimems / 1000 gives the run time in seconds.
            rl.AddInfo(Me, swRuntest.ElapsedTimems / 1000, qst.QuasiParameters.CurInfo)
            ' An aborted run stays in colResults, but it raises no result events and is not
            ' logged.
            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Int32() {0})
                If Not qst.QuasiParameters.ProductionMode Then
                    qst.QuasiParameters.LogResults(Me)
                End If
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTest")
        Finally
            ' Single-channel mode and the field angle are put back even after an exception.
            qst.Hardware.DualChanMode = savedDualChanMode
            FldCntrl.RestoreFieldAngle(fSetting)
        End Try
    End Sub

    Public Property PlotMode As Int16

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

    Public Overrides ReadOnly Property FeatureVector As UInteger
        Get
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    ''' <summary>
    ''' Shared so the ID can be read without an instance; TestID returns this same value.
    ''' </summary>
    Public Shared SharedTestID As String = "RPLT2"

    Public Overrides ReadOnly Property TestID As String
        Get
            Return SharedTestID
        End Get
    End Property

    ''' <summary>
    ''' When ValidateItem fails, the old value is kept. The allowed range is the analyzer's step
    ''' limits, or 0.2 to 20000 when ExternalSpectrumCapable.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            Return mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFreqInc, SA.MaxFreqInc, "Frequency Step") Then mvarFreqInc = Value
            Else
                If ValidateItem(Value, 0.2F, 20000, "Frequency Step") Then mvarFreqInc = Value
            End If
        End Set
    End Property

    Public Property Averages() As Int16
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Int16)
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Averages") Then mvarAverages = Value
        End Set
    End Property

    ''' <summary>
    ''' The lower bound is the current FreqFrom. To move a range from 1–2 up to 3–4, set FreqTo = 4
    ''' first, because FreqFrom = 3 would be rejected while FreqTo is still 2.
    ''' </summary>
    Public Property FreqTo() As Single
        Get
            Return mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, mvarFreqFrom, SA.MaxFrequency, "Frequency To") Then mvarFreqTo = Value
            Else
                If ValidateItem(Value, mvarFreqFrom, 20, "Frequency To") Then mvarFreqTo = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The upper bound is the current FreqTo, so this setter depends on the order described above.
    ''' </summary>
    Public Property FreqFrom() As Single
        Get
            Return mvarFreqFrom
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then mvarFreqFrom = Value
            Else
                If ValidateItem(Value, 0, mvarFreqTo, "Frequency From") Then mvarFreqFrom = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Bounded symmetrically by the maximum field at the fixed angles; FieldTo uses the same
    ''' bounds.
    ''' </summary>
    Public Property FieldFrom() As Single
        Get
            Return mvarFieldFrom
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), "FieldFrom") Then mvarFieldFrom = Value
        End Set
    End Property

    Public Property FieldTo() As Single
        Get
            Return mvarFieldTo
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), FldCntrl.MaxField(mvarXYAngle, mvarXZAngle), "FieldTo") Then mvarFieldTo = Value
        End Set
    End Property

    ''' <summary>
    ''' The step is checked against the current span and direction, so set it after FieldFrom and
    ''' FieldTo. Later changes to those two values do not re-check it. For From 0, To 100 the valid
    ''' range is 0.1 to 100; for From 100, To 0 it is −100 to −0.1; when From equals To, the step is
    ''' forced to 0.
    ''' </summary>
    Public Property FieldInc() As Single
        Get
            Return mvarFieldInc
        End Get
        Set(ByVal Value As Single)
            If mvarFieldTo > mvarFieldFrom Then
                If ValidateItem(Value, 0.1F, FieldTo - FieldFrom, "FieldInc") Then mvarFieldInc = Value
            ElseIf mvarFieldTo = mvarFieldFrom Then
                mvarFieldInc = 0
            Else
                If ValidateItem(Value, FieldTo - FieldFrom, -0.1F, "FieldInc") Then mvarFieldInc = Value
            End If
        End Set
    End Property

End Class
