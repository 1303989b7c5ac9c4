' The single-spectrum tests (FMRS, CDM, RPLT) run from their forms on the internal analyzer and the
' magnet of the simulated bench (default peaks 4, 9 and 14 GHz at no field), behind the licence check.
Imports FMRApp
Imports Quasi97

''' <summary>
''' Each test opens an FMRS, CDM or RPLT test with its form on a fresh FMRApp start, runs it, and
''' reads the Results rows by name, with column 7 + cycle holding that cycle's value. The form's
''' controls are found by name and clicked, so the assertions cover what the forms feed the tests as
''' well as what the runs put on the chart and grids. Shared settings such as gFMRSettings flags are
''' set around a run and set back after it.
''' </summary>
Public Class FMRAppRunTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own StartModule.
    ''' </summary>
    Private ReadOnly app As FMRApp.Application = StartModule()

    ''' <summary>
    ''' form is ByRef, so callers that pass Nothing simply drop the opened form.
    ''' </summary>
    Private Function Opened(ByVal id As String, ByRef form As ucGenericTestForm) As FMRSuiteTest
        LicenseProblemAbort = False
        Dim test As FMRSuiteTest = AddTest(app, id)
        form = OpenForm(app, test)
        Return test
    End Function

    Private Shared Function Value(ByVal r As ResultNet, ByVal name As String, Optional ByVal cycle As Integer = 1) As Double
        Return CDbl(r.Results.Rows.Find(name)(7 + cycle))
    End Function

    Private Shared Sub Click(ByVal form As Control, ByVal name As String)
        CType(form.Controls.Find(name, True)(0), Button).PerformClick()
        ' Lets the click's queued window messages be handled before the test reads the result.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    <Fact>
    Public Sub FmrsReportsTheBenchPeaksPerCycle()
        Dim form As ucGenericTestForm = Nothing
        Dim test As FMRSTest = Opened("FMRS", form)
        test.Cycles = 3
        gFMRSettings.ScaleResults = True
        test.RunTest()
        ' Switched off again so the next tests run with unscaled results.
        gFMRSettings.ScaleResults = False
        Dim r = test.colResults(0)
        ' Frequency plus one amplitude column per cycle.
        Assert.Equal(4, r.Data.Columns.Count)
        For c = 1 To 3
            Assert.InRange(Value(r, test.myNV.MaxPeakF, c), 3.95, 4.05)
            Assert.InRange(Value(r, test.myNV.Peak2F, c), 8.95, 9.05)
            Assert.InRange(Value(r, test.myNV.Peak3F, c), 13.95, 14.05)
            Assert.Equal(5.0, Value(r, test.myNV.BaselineNoise, c), 3)
            Assert.Equal(600.0, Value(r, test.myNV.MrRes, c))
        Next
        Assert.NotNull(r.Results.Rows.Find(test.myNV.Capacitance))
        ' With three cycles, column 7 of the row holds 3.
        Assert.Equal(3.0, CDbl(r.Results.Rows.Find(test.myNV.MaxPeakF)(7)))
        Assert.Contains("FMRS", qst.GradingParameters.Graded)
        Assert.Contains("AddResultforRecordNET FMRS", qst.Normalization.Calls)
        Assert.Contains("FMRS", qst.QuasiParameters.Logged)
        Dim grf As Gigasoft.ProEssentials.Pesgo = form.Controls.Find("grfdata", True)(0)
        ' Each cycle's curve is one chart subset, labelled with the column name.
        Assert.Equal({"Amp (nV)", "Amp (nV) 2", "Amp (nV) 3"}, Enumerable.Range(0, 3).Select(Function(s) grf.PeString.SubsetLabels(s)))
    End Sub

    <Fact>
    Public Sub FmrsFineScanKeepsTheCoarseTraceToTheSweepsEnd()
        Dim test As FMRSTest = Opened("FMRS", Nothing)
        test.FreqTo = 18
        gFMRSettings.FineScanPeak = True
        test.RunTest()
        gFMRSettings.FineScanPeak = False
        Dim rows = test.colResults(0).Data.Rows
        Assert.Equal(18.0, CDbl(rows(rows.Count - 1)(0)), 3)
        ' The fine scan adds points near the peak, but the coarse trace's last point at 18 GHz
        ' stays, so the step before it is shorter than 50 MHz.
        Assert.InRange(CDbl(rows(rows.Count - 2)(0)), 17.9, 17.99)
    End Sub

    <Fact>
    Public Sub FmrsUserResultsComeFromEachCyclesCurve()
        Dim test As FMRSTest = Opened("FMRS", Nothing)
        test.Cycles = 3
        test.ResultDefs.UserResults.Add(New clsResultsDefinition.UsrResultItem With {.Prefix = "M", .ResultType = "Marker", .ResultParameters = "4"})
        test.ResultDefs.UserResults.Add(New clsResultsDefinition.UsrResultItem With {.Prefix = "N", .ResultType = "Integral Noise", .ResultParameters = "1;3"})
        Dim biases = New Queue(Of Double)({60.0, 140.0})
        ' Each new-data event changes the bench bias for the cycles after it, so the per-cycle
        ' values differ only if they come from each cycle's own curve.
        AddHandler test.NewDataAvailable, Sub() If biases.Count > 0 Then SimulatedBench.Bench.ReadBias = biases.Dequeue()
        test.RunTest()
        Dim r = test.colResults(0)
        ' A 25 MHz Gaussian filter over 50 MHz steps keeps the 60 nV peak over its 5 nV baseline.
        Assert.InRange(Value(r, test.myNV.MaxPeakA), 63.0, 64.2)
        Assert.InRange(Value(r, test.myNV.MaxPeakW), 0.2, 0.22)
        ' The marker "4" must read the last data row at or below 4 GHz, in each cycle's own
        ' column.
        Dim row = r.Data.Rows.Cast(Of DataRow).Last(Function(d) CDbl(d(0)) <= 4)
        For c = 1 To 3
            Assert.Equal(CDbl(row(c)), Value(r, "M", c), 3)
        Next
        Assert.True(Value(r, "N", 2) < Value(r, "N", 1) AndAlso Value(r, "N", 1) < Value(r, "N", 3))
    End Sub

    <Fact>
    Public Sub OverlayPeakDetectAddsTheDerivativeAndItsPeaks()
        Dim form As ucGenericTestForm = Nothing
        Dim test As FMRSTest = Opened("FMRS", form)
        test.RunTest()
        ' The run has one curve, whatever Cycles is now.
        test.Cycles = 3
        Dim info As DataGridView = form.Controls.Find("grdInfo", True)(0)
        info.CurrentCell = info.Rows(0).Cells(0)
        Click(form, "cmdOverlayPeakDet")
        Assert.Equal(2, test.colResults.Count)
        Assert.Equal(2, test.colResults(0).Data.Columns.Count)
        Assert.InRange(Value(test.colResults(0), test.myNV.MaxPeakF), 3.95, 4.05)
        ' The overlay becomes a new result at index 0 with one derivative column, and its values
        ' differ from the source run's at row 80.
        Assert.NotEqual(test.colResults(1).Data.Rows(80)(1), test.colResults(0).Data.Rows(80)(1))
    End Sub

    <Fact>
    Public Sub CdmGivesCriticalDimensionsFromTheWaveVelocityAndThePeaksAndChartsThem()
        Dim form As ucGenericTestForm = Nothing
        Dim test As clsCDMTest = Opened("CDM", form)
        test.WaveVelocity = 2
        test.PreTestXZAngle = 30
        test.RunTest()
        Dim r = test.colResults(0)
        Dim info As DataGridView = form.Controls.Find("grdInfo", True)(0)
        Assert.Contains("Pre-Test XZ Angle (deg) = 30", CStr(info.Rows(0).Cells("Parameters").Value))
        Dim grf As Gigasoft.ProEssentials.Pesgo = form.Controls.Find("grfdata", True)(0)
        Assert.Equal(Gigasoft.ProEssentials.Enums.ManualScaleControl.None, grf.PeGrid.Configure.ManualScaleControlY)
        Assert.Equal(Value(r, test.myNV.MaxPeakA), Enumerable.Range(0, grf.PeData.Points).Max(Function(p) grf.PeData.Y(0, p)), 2)
        ' Critical dimension = WaveVelocity / sqrt(4·(fn² − f1²)) with bench peaks 4, 9 and 14
        ' GHz. That gives 2 / sqrt(260) ≈ 0.124 and 2 / sqrt(720) ≈ 0.0745.
        Assert.Equal(2 / Math.Sqrt(4 * (81 - 16)), Value(r, "Critical Dimension (2)"), 3)
        Assert.Equal(2 / Math.Sqrt(4 * (196 - 16)), Value(r, "Critical Dimension (3)"), 3)
    End Sub

    <Fact>
    Public Sub RpltTakesSpectraAtPlusAndMinusTheFieldAndMarksTheirPeaks()
        Dim form As ucGenericTestForm = Nothing
        Dim test As clsRPLT = Opened("RPLT", form)
        test.Field = 1000
        test.RunTest()
        Dim r = test.colResults(0)
        Dim pos = Value(r, test.myNV.Fpos), neg = Value(r, test.myNV.Fneg)
        Assert.InRange(pos, Math.Sqrt(20) - 0.05, Math.Sqrt(20) + 0.05)
        ' The bench peak moves as sqrt(16 ± 0.004·1000), giving sqrt(20) at +1000 and sqrt(12) at
        ' −1000.
        Assert.InRange(neg, Math.Sqrt(12) - 0.05, Math.Sqrt(12) + 0.05)
        Assert.Equal(pos - neg, Value(r, test.myNV.Fdelta), 3)
        Dim grf As Gigasoft.ProEssentials.Pesgo = form.Controls.Find("grfdata", True)(0)
        Dim marks = Enumerable.Range(0, grf.PeData.Subsets).Where(Function(s) CStr(grf.PeString.SubsetLabels(s)).StartsWith("Peak")).ToList()
        Assert.Equal(2, marks.Count)
        ' Two extra subsets labelled "Peak…" mark the peaks, and the first one sits at the +field
        ' peak frequency.
        Assert.Equal(CSng(pos), grf.PeData.X(marks(0), 0), 3)
    End Sub

    <Theory>
    <InlineData("FMRS", "Marker", "Integral Noise", 63.6)>
    <InlineData("CDM", "Marker", "Integral Noise", 63.6)>
    <InlineData("RPLT", "Marker-Pos", "Integral Noise-Pos", 21.3)>
    Public Sub UserDefinedResultsAreComputedAndKept(ByVal id As String, ByVal marker As String, ByVal noise As String, ByVal markerValue As Double)
        Dim form As ucGenericTestForm = Nothing
        Dim test = Opened(id, form)
        ' Opens the result-definition panel on the form before the native result is disabled and
        ' the user results are added.
        Click(form, "cmdDefineResults")
        Dim native = test.ResultDefs.NativeResults(1)
        native.Enable = False
        test.ResultDefs.UserResults.Add(New clsResultsDefinition.UsrResultItem With {.Prefix = "M", .ResultType = marker, .ResultParameters = "4"})
        test.ResultDefs.UserResults.Add(New clsResultsDefinition.UsrResultItem With {.Prefix = "N", .ResultType = noise, .ResultParameters = "1;3"})
        Click(form, "btnClose")
        test.RunTest()
        Dim r = test.colResults(0)
        Assert.Null(r.Results.Rows.Find(native.Name))
        ' The marker at 4 GHz reads about 63.6 on FMRS and CDM, and about 21.3 on RPLT's +field
        ' spectrum.
        Assert.InRange(Value(r, "M"), markerValue - 1, markerValue + 1)
        Assert.InRange(Value(r, "N"), 1, 30)
        form.FindForm().Close()
        form = OpenForm(app, test)
        Click(form, "cmdDefineResults")
        ' A new form must open with the panel's button already checked.
        Assert.True(CType(form.Controls.Find("cmdDefineResults", True)(0), CheckedButton).Checked)
        Dim grid As DataGridView = form.Controls.Find("grdUserResults", True)(0)
        grid.CurrentCell = grid.Rows(1).Cells(0)
        test.ResultDefs.UserResults(1).ResultParameters = "5"
        Dim cancel As New System.ComponentModel.CancelEventArgs
        ' OnValidating is protected, so it is invoked by reflection to make the grid check the
        ' edited row.
        GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {cancel})
        ' A single-value range is rewritten to the default "1;2", and the disabled native result
        ' stays disabled.
        Assert.Equal("1;2", test.ResultDefs.UserResults(1).ResultParameters)
        Assert.False(test.ResultDefs.NativeResults(1).Enable)
    End Sub

    <Theory>
    <InlineData("FMRS")>
    <InlineData("CDM")>
    <InlineData("RPLT")>
    Public Sub BadEntriesKeepTheValuesAndTheSecondResultDefinitionClickRegisters(ByVal id As String)
        Dim form As ucGenericTestForm = Nothing
        Dim test = Opened(id, form)
        SlipsOnTheForm(form, test)
    End Sub

    <Fact>
    Public Sub PreconditioningIsSetOnTheHostAndRunAroundTheMeasurement()
        Dim form As ucGenericTestForm = Nothing
        Dim test As FMRSTest = Opened("FMRS", form)
        Answering(Sub() Click(form, "btnPreConditioning"), Sub(dialog)
                                                               CType(dialog.Controls(0), CheckBox).Checked = True
                                                               CType(dialog.Controls(1), Button).PerformClick()
                                                           End Sub)
        Assert.True(CType(form.Controls.Find("btnPreConditioning", True)(0), CheckedButton).Checked)
        test.RunTest()
        ' Preconditioning is run in the order its runs record: 1, then 3, then 2.
        Assert.Equal({1S, 3S, 2S}, test.PreConditioning.Runs)
        form.FindForm().Close()
        test.PreConditioning.Enabled = False
        test.RestoreParameters()
        ' RestoreParameters must bring back the stored stress items even though Enabled was
        ' switched off.
        Assert.True(test.PreConditioning.HasEnabledStressItems())
    End Sub

    <Fact>
    Public Sub ClearResultsEmptiesTheRunsAndAutoClearKeepsTheLastOne()
        Dim test = Opened("CDM", Nothing)
        test.RunTest()
        test.ClearResults(True)
        Assert.Empty(test.colResults)
        qst.OptionsParameters.AutoClearResults = True
        test.RunTest()
        test.RunTest()
        ' With AutoClearResults on, each run clears the earlier ones first, so two runs leave one
        ' result.
        Assert.Single(test.colResults)
    End Sub

    <Fact>
    Public Sub ARunWithoutAHeadDoesNothingAndAnInvertedRangeIsRefused()
        Dim test As FMRSTest = Opened("FMRS", Nothing)
        qst.QuasiParameters.CurrentHead = -1
        test.RunTest()
        Assert.Empty(test.colResults)
        ' Without a head the run adds no result and no message.
        Assert.Empty(qst.Messages)
        test.FreqTo = 0.3F
        Assert.Contains("out of range", qst.LastMessage)
        ' 0.3 GHz is refused with an out-of-range message, and FreqTo keeps 18.
        Assert.Equal(18.0F, test.FreqTo)
    End Sub

    <Fact>
    Public Sub RunFilterReplacesOnlyItsOwnFilteredResult()
        Dim test As FMRSTest = Opened("FMRS", Nothing)
        test.RunTest()
        test.RunTest()
        Dim runs = test.colResults.ToList()
        test.RunFilter()
        ' RunFilter puts its filtered result at index 0 and leaves the two runs after it. Running
        ' it again replaces only that filtered result.
        Assert.Equal(runs, test.colResults.Skip(1))
        test.RunFilter(False, -1)
        Assert.Equal(runs, test.colResults.Skip(1))
        Assert.Empty(qst.Messages)
    End Sub

    ' The external analyzer lets the stored range and step go past the internal analyzer's limits
    ' (0.2 GHz, 1000 MHz), which every sweep keeps to; the dual-channel mode is put back after a
    ' run, and a run without a head leaves it alone.
    <Theory>
    <InlineData("FMRS")>
    <InlineData("CDM")>
    <InlineData("FMRSweep")>
    <InlineData("FMR Transfer")>
    <InlineData("RPL Stability")>
    <InlineData("RPLT")>
    <InlineData("RPLT2")>
    <InlineData("SFT")>
    Public Sub ARunKeepsToTheAnalyzersLimitsAndPutsBackTheDualChannelMode(ByVal id As String)
        ' Lets the stored range and step go past the internal analyzer's limits, as the comment
        ' above describes.
        ExternalSpectrumCapable = True
        Dim test As Object = Opened(id, Nothing)
        test.FreqFrom = 0.1F
        test.FreqInc = 2000.0F
        qst.Hardware.DualChanMode = True
        qst.QuasiParameters.CurrentHead = -1
        test.RunTest()
        Assert.True(qst.Hardware.DualChanMode)
        qst.QuasiParameters.CurrentHead = 0
        test.RunTest()
        Assert.True(qst.Hardware.DualChanMode)
        Assert.Empty(qst.Messages)
        Dim rows As DataRowCollection = test.colResults(0).Data.Rows
        ' Each sweep clamps to 0.2 GHz and a 1 GHz step, so 0.2 to 17.2 GHz gives 18 rows.
        Assert.Equal(18, rows.Count)
        Assert.Equal(0.2, CDbl(rows(0)(0)), 3)
        Assert.Equal(1.0, CDbl(rows(1)(0)) - CDbl(rows(0)(0)), 3)
        Assert.DoesNotContain(rows.Cast(Of DataRow), Function(r) r.ItemArray.Any(Function(v) IsDBNull(v)))
    End Sub
End Class
