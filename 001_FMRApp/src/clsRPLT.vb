' Runs a two-polarity frequency sweep. It reads the MR resistance, applies the field at the set
' magnitude and then at its negation (same angle), and sweeps the spectrum each time. From each
' sweep it records peak amplitude, frequency and width, then adds the differences between the
' polarities, the averaged baseline noise and any user-defined marker or integral-noise results.
' The sweep points go into a three-column table (frequency, positive amplitude, negative
' amplitude) that the user results read back. Parameters are range-checked by the property
' setters, kept per setup in a database table, and registered with the host framework in the
' constructor.
Imports Quasi97

Public Class clsRPLT
    Inherits FMRSuiteTest
    
    Public Shared SharedTestID As String = "RPLT"
    Private Const MyTable As String = "RPLT"
    Private Const ErrModID As String = "clsRPLT: "

    'Result names
    Public Class nV
        ''' <summary>
        ''' Each string is both the display name and the lookup key: New passes it to
        ''' RegisterNativeResult and RunTest to AddNativeResult, so changing one renames the stored
        ''' result. The amplitude and noise names end with Unit.
        ''' </summary>
        Public Fpos As String = "Frequency-POS (GHz)"
        Public Apos As String = "Amplitude-POS" & Unit
        Public Wpos As String = "Width-POS (GHz)"
        Public Fneg As String = "Frequency-NEG (GHz)"
        Public Aneg As String = "Amplitude-NEG" & Unit
        Public Wneg As String = "Width-NEG (GHz)"
        Public Fdelta As String = "Delta Freq (GHz)"
        Public Adelta As String = "Delta Amp" & Unit
        Public Wdelta As String = "Delta Width (GHz)"
        Public MrRes As String = "MR Resistance (Ohm)"
        Public BaselineNoise As String = "Baseline Noise" & Unit
        Public Capacitance As String = "Capacitance (pF)"
    End Class
    ''' <summary>
    ''' Public so callers can refer to the same result-name strings this test registers.
    ''' </summary>
    Public myNV As New nV

    ' result types
    Private Class rsTypes
        ''' <summary>
        ''' These strings must match in three places: RegisterResultType in New, the Select Case in
        ''' CalculateUserResults and the Select Case in ResultDefs_ValidateParameter.
        ''' </summary>
        Public MarkerP As String = "Marker-Pos"
        Public Markern As String = "Marker-Neg"
        Public IntNoiseP As String = "Integral Noise-Pos"
        Public IntNoiseN As String = "Integral Noise-Neg"
    End Class
    Private myRsType As New rsTypes

    ''' <summary>
    ''' Set through GenericSetDBase in SetDBase; RestoreParameters and StoreParameters return at
    ''' once while it is Nothing.
    ''' </summary>
    Private DBPtr As OleDb.OleDbConnection

    'test-specific variables
    Private mvarfield As Single  'Field
    ''' <summary>
    ''' Exposed as FieldAngle and kept in the XYAngle column.
    ''' </summary>
    Private mvarXYAngle As Single
    Private mvarFreqFrom As Single
    Private mvarFreqTo As Single
    ''' <summary>
    ''' Kept in the RBW database column. Its parameter label in New says MHz, while the From/To
    ''' limits are labelled GHz.
    ''' </summary>
    Private mvarFreqInc As Single
    Private mvarAverages As Short

    ''' <summary>
    ''' Without external spectrum capability, the step must lie in the analyzer's
    ''' MinFreqInc..MaxFreqInc range; otherwise the fixed 0.2 to 20000 range applies. The value is
    ''' assigned only when ValidateItem accepts it, so a rejected value leaves the old step.
    ''' </summary>
    Public Property FreqInc() As Single
        Get
            Return mvarFreqInc
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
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

    Public Property Averages() As Short
        Get
            Return mvarAverages
        End Get
        Set(ByVal Value As Short)
            If ValidateItem(Value, SA.MinAverages, SA.MaxAverages, "Averages") Then
                mvarAverages = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower bound is the current FreqFrom, and FreqFrom's upper bound is the current FreqTo,
    ''' so setting order matters. Example: with From 1 and To 5, moving to 6..8 needs FreqTo = 8
    ''' first, because FreqFrom = 6 would be checked against To = 5.
    ''' </summary>
    Public Property FreqTo() As Single
        Get
            FreqTo = mvarFreqTo
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, mvarFreqFrom, SA.MaxFrequency, "Frequency To") Then
                    mvarFreqTo = Value
                End If
            Else
                If ValidateItem(Value, mvarFreqFrom, 20.0F, "Frequency To") Then
                    mvarFreqTo = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower limit is the analyzer's MinFrequency, or 0 when an external spectrum source is
    ''' available. RunTest still raises the start to SA.MinFrequency before sweeping.
    ''' </summary>
    Public Property FreqFrom() As Single
        Get
            Return mvarFreqFrom
        End Get
        Set(ByVal Value As Single)
            If Not ExternalSpectrumCapable Then
                If ValidateItem(Value, SA.MinFrequency, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            Else
                If ValidateItem(Value, 0.0F, mvarFreqTo, "Frequency From") Then
                    mvarFreqFrom = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The range is symmetric about zero because RunTest applies both +Field and -Field, so any
    ''' accepted value is also valid negated.
    ''' </summary>
    Public Property Field() As Single
        Get
            Field = mvarfield
        End Get
        Set(ByVal Value As Single)
            If ValidateItem(Value, -FldCntrl.MaxField(0, 0), FldCntrl.MaxField(0, 0), "Field") Then mvarfield = Value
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
    ''' Always 0; no setter or stored column exists for it.
    ''' </summary>
    Public ReadOnly Property XZAngle() As Single
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Empties the result collection and notifies listeners. doRefreshPlot is passed on to say
    ''' whether plots should redraw.
    ''' </summary>
    Public Overrides Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>
    ''' Order: read MR resistance once, sweep at +Field, fill column 1, sweep at -Field, fill column
    ''' 2, then derive the deltas, user results and noise. Grading, normalization records and
    ''' logging follow. The Finally block puts back dual-channel mode and the field/angle even after
    ''' an early exit or an exception.
    ''' </summary>
    Public Overrides Sub RunTest()
        Dim k As Short
        Dim sweepNoise As Double
        Dim dNoise As Double
        Dim posResult As FMRBasicResult(Of Double)
        Dim negResult As FMRBasicResult(Of Double)
        Dim AdjFromFreq As Single
        Dim AdjFreqInc As Single
        Dim AdjToFreq As Single
        Dim mrRes As Single
        Dim res As ResultNet
        Dim fs As clsFieldControl.FieldSetting
        Dim savedDualChanMode As Boolean
        Dim myStopper As New CStopWatchMM
        posResult = New FMRBasicResult(Of Double)
        negResult = New FMRBasicResult(Of Double)

        Try
            ' Saved before any early Exit Sub, so the Finally block restores the real previous
            ' mode.
            savedDualChanMode = qst.Hardware.DualChanMode
            ' An Exit Sub inside the Try still runs the Finally block.
            If qst.QuasiParameters.CurrentHead = -1 Then Exit Sub
            If Not (SAPresent And FSBPresent) Or LicenseProblemAbort Then
                MyMesgBox("Can Not Run Test, because hardware is not present", MsgBoxStyle.OkOnly, "FMRApp")
                Exit Sub
            End If
            myStopper.Reset()
            'check calibration state
            If SA.CheckCalibration(0) <> 0 Then Exit Sub
            'clear results if autocleraresults
            If qst.OptionsParameters.AutoClearResults Then ClearResults()
            ' This test runs single-channel; the previous mode, kept in savedDualChanMode, is
            ' put back in Finally.
            qst.Hardware.DualChanMode = False
            ' Normalization is set up for this test ID before the adaptive parameters are fetched
            ' for the current setup.
            qst.Normalization.InitTest(Me.TestID, -1)
            qst.Normalization.GetAdaptParam(TestID, Setup, "", 0)

            SetStatusMessage("Running " & TestID)

            res = New ResultNet

            ' Column indices are fixed: 0 is frequency, 1 is positive-field amplitude and 2 is
            ' negative-field amplitude. CalculateUserResults and GetSeriesColor depend on these
            ' positions.
            Dim colres As DataColumnCollection = res.Data.Columns
            colres.Clear()
            colres.Add("Freq (GHz)", GetType(Single))
            colres.Add("Amp-POS" & Unit, GetType(Single))
            colres.Add("Amp-NEG" & Unit, GetType(Single))
            ' The sweep limits are clamped to the analyzer's own range even when the setters
            ' allowed wider external limits. For example, if FreqInc holds 0.2 and SA.MinFreqInc
            ' is 1, the sweep steps by 1; the stored parameter stays unchanged.
            If mvarFreqFrom < SA.MinFrequency Then
                AdjFromFreq = SA.MinFrequency
            Else
                AdjFromFreq = mvarFreqFrom
            End If
            If mvarFreqTo > SA.MaxFrequency Then
                AdjToFreq = SA.MaxFrequency
            Else
                AdjToFreq = mvarFreqTo
            End If
            If mvarFreqInc < SA.MinFreqInc Then
                AdjFreqInc = SA.MinFreqInc
            ElseIf mvarFreqInc > SA.MaxFreqInc Then
                AdjFreqInc = SA.MaxFreqInc
            Else
                AdjFreqInc = mvarFreqInc
            End If

            ' Inserting at index 0 keeps the newest result first; RaiseNewResultsAvailable({0})
            ' later refers to that slot.
            res.AddParameters(colParameters)
            colResults.Insert(0, res)

            ' The resistance is read once, used by both sweeps and reported as a result.
            mrRes = qst.Hardware.HReadRes(qst.Hardware.MRChannel, 10, 0, 0, 0, 0, 0)
            ' fs holds the field state to return to; both RestoreFieldAngle calls use it.
            fs = FldCntrl.SetFieldAndAngle(TestID, mvarfield, mvarXYAngle, 1000000.0F)

            ' dNoise keeps the first sweep's noise so it can be averaged with the second sweep's.
            fmrCalc.RunFMRSTest(AdjFromFreq, AdjToFreq, AdjFreqInc, mvarAverages, mrRes, sweepNoise)
            dNoise = sweepNoise
            fmrCalc.CalcFMRSResults(posResult)
            ResultDefs.AddNativeResult(res, myNV.Apos, posResult.MaxPeakAmp.ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Fpos, posResult.MaxFreq.ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Wpos, posResult.maxpw50.ToString("F4"), 1)
            ' Rows are created from FreqData, and AmpData then fills column 1 by the same index.
            ' If AmpData has more points than FreqData, Rows(k) fails and the Catch block handles
            ' the error.
            For k = 0 To UBound(fmrCalc.FreqData)
                res.Data.Rows.Add(fmrCalc.FreqData(k))
            Next
            For k = 0 To UBound(fmrCalc.AmpData)
                res.Data.Rows(k).Item(1) = fmrCalc.AmpData(k)
            Next

            RaiseNewDataAvailable(colResults.Count, 1, -1, 0)

            ' The return value is ignored, so fs still describes the state before the first field
            ' change.
            FldCntrl.SetFieldAndAngle(TestID, -mvarfield, mvarXYAngle, 1000000.0F)
            fmrCalc.RunFMRSTest(AdjFromFreq, AdjToFreq, AdjFreqInc, mvarAverages, mrRes, sweepNoise)

            ' Baseline noise is the mean of the two sweeps; for example, 0.40 and 0.60 give
            ' 0.5000.
            dNoise = (dNoise + sweepNoise) / 2

            fmrCalc.CalcFMRSResults(negResult)
            ResultDefs.AddNativeResult(res, myNV.Aneg, negResult.MaxPeakAmp.ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Fneg, negResult.MaxFreq.ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Wneg, negResult.maxpw50.ToString("F4"), 1)
            ' Writes into the rows created after the first sweep, so the second sweep must yield
            ' no more points than the first.
            For k = 0 To UBound(fmrCalc.AmpData)
                res.Data.Rows(k).Item(2) = fmrCalc.AmpData(k)
            Next
            ' Deltas are positive minus negative; for example, amplitudes of 3.2 and 2.9 give
            ' "0.3000".
            ResultDefs.AddNativeResult(res, myNV.Adelta, (posResult.MaxPeakAmp - negResult.MaxPeakAmp).ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Fdelta, (posResult.MaxFreq - negResult.MaxFreq).ToString("F4"), 1)
            ResultDefs.AddNativeResult(res, myNV.Wdelta, (posResult.maxpw50 - negResult.maxpw50).ToString("F4"), 1)

            RaiseNewDataAvailable(colResults.Count, 2, -1, 1)

            ' Runs only after both amplitude columns are filled, because the user tables are built
            ' from all three columns.
            CalculateUserResults(res, 1)
            ResultDefs.AddNativeResult(res, myNV.MrRes, CStr(mrRes), 1)

            If gFMRSettings.ScaleResults Then ResultDefs.AddNativeResult(res, myNV.Capacitance, CStr(gFMRSettings.HeadCapacitance), 1)
            ResultDefs.AddNativeResult(res, myNV.BaselineNoise, dNoise.ToString("F4"), 1)

            ' Also called in Finally, so on success the field is restored twice with the same
            ' setting.
            FldCntrl.RestoreFieldAngle(fs)
            res.CalcStats("RESULT", 1)
            qst.GradingParameters.GradeTestNet(Me, 0)
            qst.Normalization.AddResultforRecordNET(TestID, Setup, "", res)
            res.AddInfo(Me, myStopper.ElapsedTimems() / 1000, qst.QuasiParameters.CurInfo)
            ' Notifications and logging happen only when the test was not aborted. Grading and
            ' normalization records above run either way.
            If Not AbortTest Then
                RaiseNewInfoAvailable()
                RaiseNewResultsAvailable(New Integer() {0})
                If Not qst.QuasiParameters.ProductionMode Then
                    qst.QuasiParameters.LogResults(Me, 1, 1, 1, True)
                End If
            End If
        Catch myex As Exception
            ExceptionHandler(myex, ErrModID, "RunTest")
        Finally
            qst.Hardware.DualChanMode = savedDualChanMode
            FldCntrl.RestoreFieldAngle(fs)
        End Try
    End Sub

    ''' <summary>
    ''' Every enabled user-result item adds one value under its Prefix, and disabled items are
    ''' skipped. cyclenum tags each value with the cycle, which RunTest passes as 1.
    ''' </summary>
    Private Sub CalculateUserResults(ByRef rslt As ResultNet, ByRef cyclenum As Short)
        Dim qx As Short
        Dim qy As Short
        Dim negTable(,) As Double = Nothing
        Dim posTable(,) As Double = Nothing
        Dim dVals As Double(,) = Nothing
        Dim rsltValue As Double
        Dim WrkLst As List(Of clsResultsDefinition.UsrResultItem)

        Try
            WrkLst = ResultDefs.UserResults
            For qx = 0 To WrkLst.Count - 1
                If WrkLst(qx).Enable Then
                    ' The table is copied only once, on the first enabled item. posTable pairs
                    ' frequency with the positive amplitude, negTable pairs it with the negative
                    ' amplitude.
                    If dVals Is Nothing Then
                        ' GetVariantArray is called once, on the first enabled item, and reused
                        ' for all later items. Its first index is the row and its second the
                        ' column: 0 is frequency, 1 is POS amplitude, 2 is NEG amplitude.
                        dVals = GetVariantArray(rslt.Data)
                        ReDim posTable(UBound(dVals), 1)
                        ReDim negTable(UBound(dVals), 1)
                        For qy = 0 To UBound(dVals)
                            posTable(qy, 0) = dVals(qy, 0)
                            negTable(qy, 0) = dVals(qy, 0)
                            posTable(qy, 1) = dVals(qy, 1)
                            negTable(qy, 1) = dVals(qy, 2)
                        Next
                    End If

                    ' The marker types read one frequency from ResultParameters and the integral
                    ' types read a two-frequency range, as the hints registered in New describe.
                    Select Case WrkLst(qx).ResultType
                        Case myRsType.MarkerP
                            rsltValue = fmrCalc.CalcMarker(posTable, WrkLst(qx).ResultParameters)
                        Case myRsType.Markern
                            rsltValue = fmrCalc.CalcMarker(negTable, WrkLst(qx).ResultParameters)
                        Case myRsType.IntNoiseP
                            rsltValue = fmrCalc.CalcIntegralNoise(posTable, WrkLst(qx).ResultParameters)
                        Case myRsType.IntNoiseN
                            rsltValue = fmrCalc.CalcIntegralNoise(negTable, WrkLst(qx).ResultParameters)
                    End Select
                    rslt.AddResult(WrkLst(qx).Prefix, rsltValue, cyclenum, False)
                End If
            Next
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalculateUserResults")
        End Try
    End Sub

    ''' <summary>
    ''' Registration order matters. Native names and user result types go in first, RebuildNRDict
    ''' runs after all of them, and only then does RegisterResults fill colResultNames. Each
    ''' clsTestParam's second argument matches a property name on this class, so renaming a property
    ''' must update these strings as well.
    ''' </summary>
    Public Sub New()
        Try
            ResultDefs = New clsResultsDefinition
            ResultDefs.RegisterNativeResult(myNV.Fpos, "", True)
            ResultDefs.RegisterNativeResult(myNV.Apos, "", True)
            ResultDefs.RegisterNativeResult(myNV.Wpos, "", True)
            ResultDefs.RegisterNativeResult(myNV.Fneg, "", True)
            ResultDefs.RegisterNativeResult(myNV.Aneg, "", True)
            ResultDefs.RegisterNativeResult(myNV.Wneg, "", True)
            ResultDefs.RegisterNativeResult(myNV.Fdelta, "", True)
            ResultDefs.RegisterNativeResult(myNV.Adelta, "", True)
            ResultDefs.RegisterNativeResult(myNV.Wdelta, "", True)
            ResultDefs.RegisterNativeResult(myNV.MrRes, "", True)
            ResultDefs.RegisterNativeResult(myNV.BaselineNoise, "", True)
            ResultDefs.RegisterNativeResult(myNV.Capacitance, "", True)
            ResultDefs.RegisterResultType(myRsType.MarkerP, "Enter single frequency at which to report the value")
            ResultDefs.RegisterResultType(myRsType.Markern, "Enter single frequency at which to report the value")
            ResultDefs.RegisterResultType(myRsType.IntNoiseP, "Enter two frequencies, separated by semicolon, for calculating noise integral.")
            ResultDefs.RegisterResultType(myRsType.IntNoiseN, "Enter two frequencies, separated by semicolon, for calculating noise integral.")
            ResultDefs.RebuildNRDict()
            ResultDefs.RegisterResults(colResultNames)

            colParameters.Add(New Quasi97.clsTestParam("Averages", "Averages", Me, Averages.GetType, False, False, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field (Oe)", "Field", Me, Me.Field.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Field Angle (deg)", "FieldAngle", Me, Me.FieldAngle.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency From (GHz)", "FreqFrom", Me, Me.FreqFrom.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency To (GHz)", "FreqTo", Me, Me.FreqTo.GetType, True, True, Nothing, Nothing))
            colParameters.Add(New Quasi97.clsTestParam("Frequency Inc (MHz)", "FreqInc", Me, Me.FreqInc.GetType, True, True, Nothing, Nothing))
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "New")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a user result's parameter string is validated. For integral noise, the first two
    ''' ';'-separated parts must be numeric; otherwise the text is reset to "1;2". For example, "3"
    ''' has one part and fails, while "1;2;5" passes because only two parts are checked. For
    ''' markers, non-numeric text is reset to "0". Valid input leaves rtnValidFlag as the caller set
    ''' it.
    ''' </summary>
    Private Sub ResultDefs_ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean) Handles ResultDefs.ValidateParameter
        Dim parr() As String
        Select Case rsltType
            Case myRsType.IntNoiseN, myRsType.IntNoiseP
                parr = ParamValue.Split(";"c)
                ' Checking the part count first ensures parr(1) exists before the
                ' non-short-circuit Or reads it.
                If UBound(parr) = 0 Then
                    rtnValidFlag = False
                ElseIf Not IsNumeric(parr(0)) Or Not IsNumeric(parr(1)) Then
                    rtnValidFlag = False
                End If
                If rtnValidFlag = False Then ParamValue = "1;2"
            Case myRsType.Markern, myRsType.MarkerP
                If Not IsNumeric(ParamValue) Then
                    ParamValue = "0"
                    rtnValidFlag = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Column 1 (positive field) draws with line type 9 and other columns with 17, so both
    ''' polarities of one result share a color. The color index starts at 3 for ridx1 = 1 and wraps
    ''' with Mod; for example, ridx1 = 2 uses VividColors(4).
    ''' </summary>
    Public Overrides Sub GetSeriesColor(ByVal ridx1 As Integer, ByVal dataColIDX As Integer, ByRef cl As Color, ByRef LineType As Integer)
        If dataColIDX = 1 Then
            LineType = 9
        Else
            LineType = 17
        End If
        cl = VividColors((3 + (ridx1 - 1)) Mod VividColors.Length)
    End Sub

    ''' <summary>
    ''' Checks the stored records in this test's table of the given database.
    ''' </summary>
    Public Overrides Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, MyTable)
    End Function

    ''' <summary>
    ''' The owner setup and test ID are given to ResultDefs before its own SetDBase, so its stored
    ''' user results are tied to this setup.
    ''' </summary>
    Public Overrides Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        GenericSetDBase(DBPtr, NewDBase)
        ResultDefs.OwnerSetupNumber = Setup
        ResultDefs.OwnerTestID = TestID
        ResultDefs.SetDBase(NewDBase)
    End Sub

    ''' <summary>
    ''' Removes this setup's parameter row and the user-result definitions held by ResultDefs.
    ''' </summary>
    Public Overrides Sub RemoveRecord()
        GenericRemoveRecord(DBPtr, MyTable)
        ResultDefs.DeleteTestFromDB()
    End Sub

    ''' <summary>
    ''' Loads this setup's row; when none exists, a row holding only Setup is inserted and the query
    ''' is read again. Values go straight into the fields without the property range checks, and
    ''' user-result definitions are then reloaded and re-registered.
    ''' </summary>
    Public Overrides Sub RestoreParameters()
        Dim myCmd As OleDb.OleDbCommand
        Dim mySetupCmd As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        If DBPtr Is Nothing Then Exit Sub
        Try
            DBPtr.Open()
            myCmd = New OleDb.OleDbCommand("SELECT * FROM " & MyTable & " WHERE Setup=" & CStr(Setup))
            myCmd.Connection = DBPtr
            myCmd.ExecuteScalar()
            Reader = myCmd.ExecuteReader()

            If Not Reader.Read() Then
                Reader.Close()
                mySetupCmd = New OleDb.OleDbCommand("INSERT INTO " & MyTable & " (Setup) VALUES (" & CStr(Setup) & ")", DBPtr)
                mySetupCmd.ExecuteNonQuery()
                myCmd.ExecuteNonQuery()
                Reader = myCmd.ExecuteReader()
                Reader.Read()
            End If
            'Now restore parameters
            If Not Reader Is Nothing Then
                ' The frequency step comes from the RBW column, matching StoreParameters.
                mvarAverages = CShort(Reader("Averages"))
                mvarfield = CSng(Reader("Field"))
                mvarFreqFrom = CSng(Reader("FreqFrom"))
                mvarFreqTo = CSng(Reader("FreqTo"))
                mvarFreqInc = CSng(Reader("RBW"))
                mvarXYAngle = CSng(Reader("XYAngle"))
            End If
            ResultDefs.RestoreParameters()
            ResultDefs.RegisterResults(colResultNames)
        Catch Ex As Exception
            ExceptionHandler(Ex, ErrModID, "RestoreParameters")
        Finally
            ' The connection is closed whether or not reading succeeded.
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current fields into this setup's row, adding a row when none exists. The command
    ''' builder generates the update or insert. The second Try runs even when filling the table
    ''' failed, so ResultDefs.StoreParameters is still attempted.
    ''' </summary>
    Public Overrides Sub StoreParameters()
        Dim dt As DataTable
        Dim myAdapter As OleDb.OleDbDataAdapter
        Dim myCMDBuilder As OleDb.OleDbCommandBuilder
        If DBPtr Is Nothing Then Exit Sub

        dt = New DataTable
        myAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM " & MyTable & " WHERE Setup=" & CStr(Setup), DBPtr)
        myCMDBuilder = New OleDb.OleDbCommandBuilder(myAdapter)
        ' Brackets quote the column names in the generated SQL commands.
        myCMDBuilder.QuotePrefix = "["
        myCMDBuilder.QuoteSuffix = "]"

        Try
            DBPtr.Open()
            myAdapter.UpdateCommand = myCMDBuilder.GetUpdateCommand
            ' Fill returns the row count; zero means this setup has no row yet, so an empty row is
            ' added for the adapter to insert.
            If myAdapter.Fill(dt) = 0 Then
                dt.Rows.Add()
            End If
            dt.Rows(0)("Setup") = Setup
            dt.Rows(0)("Field") = mvarfield
            dt.Rows(0)("FreqFrom") = mvarFreqFrom
            dt.Rows(0)("FreqTo") = mvarFreqTo
            dt.Rows(0)("RBW") = mvarFreqInc
            dt.Rows(0)("Averages") = mvarAverages
            dt.Rows(0)("XYAngle") = mvarXYAngle
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        End Try

        Try
            myAdapter.Update(dt)
            ResultDefs.StoreParameters()
        Catch exStoreParams As Exception
            ExceptionHandler(exStoreParams, ErrModID, "StoreParameters2")
        Finally
            If DBPtr.State <> ConnectionState.Closed Then DBPtr.Close()
        End Try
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

    ''' <summary>
    ''' Matches RunTest, which switches dual-channel mode off for the run.
    ''' </summary>
    Public Overrides ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The flags are combined with a bitwise Or into one mask.
    ''' </summary>
    Public Overrides ReadOnly Property FeatureVector() As UInteger
        Get
            Return TestFeatures.SweepEnab Or TestFeatures.SweepBiasEnab Or TestFeatures.AdaptiveParameters Or TestFeatures.parametersregistered Or TestFeatures.localAbort
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared "RPLT" ID; the database table name is the separate MyTable constant.
    ''' </summary>
    Public Overrides ReadOnly Property TestID() As String
        Get
            Return SharedTestID
        End Get
    End Property

End Class
