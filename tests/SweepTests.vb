'' The sweep tests run from their forms on the simulated bench, whose peaks move as f(H) =
' sqrt(f0² + k·H) (4 GHz with k 0.004, 9 GHz with k 0.002 by default); and the rules they rest on.
Imports FMRApp
Imports Gigasoft.ProEssentials
Imports Quasi97
Imports SimulatedBench
Imports Types = FMRApp.clsFMRSweep.SweepFields.swTypes

''' <summary>
''' Drives each sweep-type test (FMR sweep, transfer, RPL stability, RPLT2, SFT) through its form on
''' the simulated bench, then checks results, chart subsets and bench state against the peak law in
''' the header. Opened stores the opened form in the shared form field, and the Find, Box and Click
''' helpers act on that form, so Opened must run before any of them. Value reads result cells by row
''' key and column, Peak compares a frequency with the law, and MarksOnDrawnCurves checks that each
''' peak mark sits on a drawn curve point.
''' </summary>
Public Class SweepTests
    Private ReadOnly app As FMRApp.Application = StartModule()
    Private form As ucGenericTestForm

    ''' <summary>
    ''' Clears the license-abort flag before adding the test, then replaces the form field with the
    ''' newly opened form.
    ''' </summary>
    Private Function Opened(id As String) As FMRSuiteTest
        LicenseProblemAbort = False
        Dim test As FMRSuiteTest = AddTest(app, id)
        form = OpenForm(app, test)
        Return test
    End Function

    Private Shared Function Find(form As Control, name As String) As Object
        ' Searches all nested controls and returns the first match; a missing name fails with an
        ' index error on the empty array.
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Box(form As Control, name As String, text As String)
        Find(form, name).Text = text
        ' Fires the box's OnLeave handler so the form validates and stores the text as it would
        ' when the user leaves the box.
        LeaveBox(Find(form, name), "OnLeave")
    End Sub

    Private Shared Sub Click(form As Control, name As String)
        CType(Find(form, name), Button).PerformClick()
        ' Pumps pending messages so handlers queued by the click finish before the test goes on.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Shared Function Value(r As ResultNet, name As String, column As Object) As Double
        ' Looks up the row by its key; a string column is used as a column name, and a number c
        ' maps to index 7 + c. For example, spectrum 1 is column 8, the first spectrum column
        ' named in the FMRSweep test.
        Return CDbl(r.Results.Rows.Find(name)(If(TypeOf column Is String, column, 7 + CInt(column))))
    End Function

    ' The peak marks on a chart.
    Private Shared Function Marks(chart As Pesgo) As List(Of Integer)
        Return Enumerable.Range(0, chart.PeData.Subsets).Where(Function(s) CStr(chart.PeString.SubsetLabels(s)).StartsWith("Peak")).ToList()
    End Function

    ' One mark per spectrum of the run, each on a point of one of the curves drawn before the marks.
    Private Shared Sub MarksOnDrawnCurves(chart As Pesgo, run As ResultNet)
        Dim d = chart.PeData, m = Marks(chart)
        ' Expects one mark for every data column after the first.
        Assert.Equal(run.Data.Columns.Count - 1, m.Count)
        ' Keeps the subsets in draw order up to the first mark, so marks may only match curves
        ' drawn before any mark.
        Dim curves = Enumerable.Range(0, d.Subsets).Select(Function(i) d.RandomSubsetsToGraph(i)).TakeWhile(Function(c) Not m.Contains(c)).ToList()
        For Each k In m
            Assert.Contains(curves, Function(c) Enumerable.Range(0, d.Points).Any(Function(p) d.X(c, p) = d.X(k, 0) AndAlso d.Y(c, p) = d.Y(k, 0) AndAlso d.X(c, p) <> CSng(d.NullDataValueX)))
        Next
    End Sub

    ' A frequency (GHz) against the bench's peak f0, k at the field H (Oe).
    Private Shared Sub Peak(f0 As Double, k As Double, H As Double, actual As Double)
        ' Compares within 0.01 GHz. For example, f0 4, k 0.004 and H 1000 give sqrt(20) ≈ 4.472,
        ' and H −1000 gives sqrt(12) ≈ 3.464.
        Assert.Equal(Math.Sqrt(f0 * f0 + k * H), actual, 0.01)
    End Sub

    <Fact>
    Sub FmrSweepStepsTheGridRowsAndChartsThePlotOption()
        Dim test As clsFMRSweep = Opened("FMRSweep"), nv = test.myNV
        Dim grid As DataGridView = Find(form, "grdSweep")
        For row = 0 To 1
            ' Row 0 takes the first parameter in the combo list and row 1 takes the second.
            grid.CurrentCell = grid(0, row) : grid.BeginEdit(True)
            grid.EditingControl.Text = CStr(CType(grid.EditingControl, ComboBox).Items(row))
            grid.EndEdit()
        Next
        ' Row 0 steps 0, 500, 1000 and row 1 takes the discrete values 50 and 100. The column
        ' names expected below show that row 0 varies fastest.
        grid(1, 0).Value = Types.FIXED_STEP : grid(2, 0).Value = "0" : grid(3, 0).Value = "1000" : grid(4, 0).Value = "500"
        grid(1, 1).Value = Types.DISCRETE : grid(5, 1).Value = "50;100"
        Dim plot As ComboBox = Find(form, "cmbPlotOpt")
        plot.SelectedIndex = 3
        LeaveBox(plot, "OnLeave") : LeaveBox(plot, "OnLeave")
        ' Scaling is switched on only for this run and restored afterward, so later tests see the
        ' default.
        gFMRSettings.ScaleResults = True
        test.RunTest()
        gFMRSettings.ScaleResults = False
        Dim r = test.colResults(0), chart As Pesgo = Find(form, "grfResults")
        Assert.Equal({"0/50", "500/50", "1000/50", "0/100", "500/100", "1000/100"}, r.Results.Columns.Cast(Of DataColumn).Skip(8).Select(Function(c) c.ColumnName))
        Peak(4, 0.004, 1000, Value(r, nv.MaxF, "1000/100"))
        ' Spectrum 1 is "0/50", the first spectrum of the run.
        Assert.Equal({0.0, 1000.0, 5.0}, {Value(r, nv.Minsw1, 1), Value(r, nv.Maxsw1, 1), Value(r, nv.bln, 1)})
        Assert.NotNull(r.Results.Rows.Find(nv.Cap))
        Peak(9, 0.002, 1000, chart.PeData.Y(1, 2))
        ' After the run the field is back at 0, and the read bias equals the last discrete entry,
        ' 100.
        Assert.Equal({0.0, 100.0}, {Bench.Field, Bench.ReadBias})
        ' A read-bias sweep alone, at the test's field.
        grid(0, 0).Value = clsFMRSweep.SwpReadBias : grid(2, 0).Value = "50" : grid(3, 0).Value = "150" : grid(4, 0).Value = "50"
        grid(1, 1).Value = Types.OFF
        Box(form, "txtField", "500")
        test.RunTest()
        r = test.colResults(0)
        ' With row 1 off, the column names carry only the bias value followed by "/".
        For Each c In {"50/", "100/", "150/"}
            Peak(4, 0.004, 500, Value(r, nv.MaxF, c))
        Next
        ' The amplitude at 150 must exceed the one at 100, so the bias setting must reach the
        ' bench.
        Assert.True(Value(r, nv.MaxA, "150/") > Value(r, nv.MaxA, "100/"))
    End Sub

    <Fact>
    Sub FmrTransferGivesForwardAndReverseResultsAndChartsThePlotOption()
        Dim test As clsFMRTransfer = Opened("FMR Transfer")
        Box(form, "txtFieldInc", "500")
        CType(Find(form, "cmbPlotOpt"), ComboBox).SelectedIndex = clsFMRTransfer.ePlotTransf.eFreq
        Click(form, "cmdDefineResults")
        ' A Marker item with prefix M must register a forward result and a reverse result, checked
        ' next as M-FOR and M-REV.
        test.ResultDefs.UserResults.Add(New clsResultsDefinition.UsrResultItem With {.Prefix = "M", .ResultType = "Marker", .ResultParameters = "4"})
        Click(form, "btnClose")
        Assert.Equal(2, test.colResultNames.Where(Function(n) n.ResultID = "M-FOR" Or n.ResultID = "M-REV").Count)
        test.RunTest()
        Dim r = test.colResults(0), chart As Pesgo = Find(form, "grfResults")
        For c = 1 To 3
            ' Columns 1 to 3 are taken at −500, 0 and 500 Oe, so column c sits at 500·(c − 2).
            Peak(4, 0.004, 500 * (c - 2), Value(r, test.myNV.Ffor, c))
            Peak(4, 0.004, 500 * (c - 2), Value(r, test.myNV.Frev, c))
            ' With the frequency plot option, chart subset 0 plots the forward frequencies, one
            ' point per column.
            Assert.Equal(Value(r, test.myNV.Ffor, c), chart.PeData.Y(0, c - 1), 0.001)
        Next
        Assert.True(Value(r, "M-FOR", 2) > Value(r, "M-REV", 3))
    End Sub

    <Fact>
    Sub RplStabilityTrendsPlusMinusAndDeltaAndKeepsItsPreconditioning()
        Dim test As clsRPLStab = Opened("RPL Stability"), nv = test.myNV
        Box(form, "txtCycles", "3") : Box(form, "txtField", "1000")
        CType(Find(form, "cmbPlotOpt"), ComboBox).SelectedIndex = 2
        ' The dialog's first control is the enable check box, and its second control is the button
        ' that accepts it.
        Answering(Sub() Click(form, "btnPreConditioning"),
                  Sub(dialog)
                      CType(dialog.Controls(0), CheckBox).Checked = True
                      CType(dialog.Controls(1), Button).PerformClick()
                  End Sub)
        Assert.True(CType(Find(form, "btnPreConditioning"), CheckedButton).Checked)
        test.RunTest()
        Assert.Equal({1S, 3S, 2S}, test.PreConditioning.Runs)
        Dim r = test.colResults(0), chart As Pesgo = Find(form, "grfResults")
        For c = 1 To 3
            Peak(4, 0.004, 1000, Value(r, nv.Fpos, c))
            Peak(4, 0.004, -1000, Value(r, nv.Fneg, c))
            ' Chart subset 2 is the plus-minus difference, about 4.472 − 3.464 ≈ 1.008 GHz at
            ' ±1000 Oe.
            Assert.Equal(Value(r, nv.Fpos, c) - Value(r, nv.Fneg, c), chart.PeData.Y(2, c - 1), 0.001)
        Next
        form.FindForm().Close()
        ' A fresh test added after the form closes still has enabled stress items, so the
        ' preconditioning setting persists beyond the form.
        Assert.True(CType(AddTest(app, "RPL Stability"), clsRPLStab).PreConditioning.HasEnabledStressItems())
    End Sub

    <Theory>
    <InlineData(-1000, 1000, 500, 5)>
    <InlineData(1000, 0, -250, 5)>
    <InlineData(0, 5000, 3000, 2)>
    Sub Rplt2ReportsTheSecondPeakAtEachFieldAppliedAndMarksIt(from As Single, [to] As Single, inc As Single, points As Integer)
        Dim test As clsRPLT2 = Opened("RPLT2")
        test.FieldFrom = from : test.FieldTo = [to] : test.FieldInc = inc
        test.RunTest()
        ' There is one data column per field plus one more column.
        Assert.Equal(points + 1, test.colResults(0).Data.Columns.Count)
        For c = 1 To points
            Peak(9, 0.002, from + (c - 1) * inc, Value(test.colResults(0), test.myNV.Max2F, c))
        Next
        MarksOnDrawnCurves(Find(form, "grfResults"), test.colResults(0))
    End Sub

    <Theory>
    <InlineData(0, 1000, 100, "", False, 0, "4:0.004:60:0.3", 4000)>
    <InlineData(1000, 0, -250, "", False, 0, "4:0.004:60:0.3", 4000)>
    <InlineData(0, 1000, 100, "200;400;800", False, 0, "5:0.01:60:0.3", 2500)>
    <InlineData(0, 1000, 100, "", True, 0, "4:0.004:60:0.3", 4000)>
    <InlineData(0, 1000, 100, "", False, 950, "4:0.004:60:0.3", 100000)>
    <InlineData(200, 5000, 3000, "", False, 0, "4:0.004:60:0.3", 4000)>
    Sub SftFitsTheBenchsStiffnessFieldAboveSaturation(from As Single, [to] As Single, inc As Single, discrete As String, auto As Boolean, saturation As Single, peaks As String, sft As Double)
        ' Reconfigures the bench peaks for this case only; the Finally block clears the variable
        ' and reloads, so later tests get the default bench.
        Environment.SetEnvironmentVariable("FMR_BENCH_PEAKS", peaks)
        Bench.Reload()
        Try
            Dim test As clsSFTTest = Opened("SFT")
            test.FieldFrom = from : test.FieldTo = [to] : test.FieldInc = inc
            test.EnabDiscrete = discrete <> "" : test.DiscreteFields = discrete
            test.AutoDetectSFT = auto : test.SaturationField = saturation
            test.RunTest()
            ' Allows ±2%. In most cases the expected value is the string's first field squared
            ' divided by its second, for example 16/0.004 = 4000 and 25/0.01 = 2500.
            Assert.InRange(Value(test.colResults(0), test.myNV.Stiff, 1), sft * 0.98, sft * 1.02)
        Finally
            Environment.SetEnvironmentVariable("FMR_BENCH_PEAKS", Nothing)
            Bench.Reload()
        End Try
    End Sub

    <Theory>
    <InlineData("FMRSweep")>
    <InlineData("FMR Transfer")>
    <InlineData("RPL Stability")>
    <InlineData("RPLT2")>
    <InlineData("SFT")>
    Sub BadEntriesKeepTheValuesAndTheSecondResultDefinitionClickRegisters(id As String)
        Dim test = Opened(id)
        SlipsOnTheForm(form, test)
    End Sub

    <Theory>
    <InlineData("FMRSweep", "txtField", "250")>
    <InlineData("FMR Transfer", "txtFieldInc", "250")>
    <InlineData("RPL Stability", "txtCycles", "2")>
    <InlineData("RPLT2", "txtFieldInc", "250")>
    <InlineData("SFT", "txtFieldInc", "250")>
    Sub FormsKeepParametersOpenResultDefinitionsAndMarkTheRun(id As String, name As String, text As String)
        Dim test = Opened(id)
        ' For FMRSweep, gives both sweep rows small explicit ranges before the form is used.
        If id = "FMRSweep" Then CType(test, clsFMRSweep).Sweep(0) = New clsFMRSweep.SweepFields With {.Parameter = clsFMRSweep.SwpField, .swFrom = "0", .SwTo = "500", .Inc = "250"}
        If id = "FMRSweep" Then CType(test, clsFMRSweep).Sweep(1) = New clsFMRSweep.SweepFields With {.Parameter = clsFMRSweep.SwpReadBias, .SweepType = Types.DISCRETE, .DiscreteString = "50;100;150"}
        Box(form, name, text)
        ' Only forms that have a preconditioning button get it set; on the other forms TryCast
        ' leaves the variable Nothing and the dialog steps are skipped.
        Dim precondition = TryCast(form.Controls.Find("btnPreConditioning", True).FirstOrDefault(), CheckedButton)
        If precondition IsNot Nothing Then Answering(Sub() Click(form, "btnPreConditioning"), Sub(dialog)
                                                                                             CType(dialog.Controls(0), CheckBox).Checked = True
                                                                                             CType(dialog.Controls(1), Button).PerformClick()
                                                                                         End Sub)
        Dim page = CType(Find(form, "tbResults"), TabControl).TabPages(0)
        Click(form, "cmdDefineResults")
        ' The result definition editor opens inside the first results tab page, and closing it
        ' must leave exactly one control there.
        Assert.IsType(Of ucResultDefinition)(page.Controls(0))
        Click(form, "btnClose")
        Assert.Equal(1, page.Controls.Count)
        form.FindForm().Close()
        ' Reopens the form on the same test object, so the box text and preconditioning state must
        ' come back from the test.
        form = OpenForm(app, test)
        Assert.Equal(text, Find(form, name).Text)
        If precondition IsNot Nothing Then Assert.True(CType(Find(form, "btnPreConditioning"), CheckedButton).Checked)
        test.RunTest()
        ' Every curve of the run is drawn, then its marks.
        Dim chart As Pesgo = Find(form, "grfResults"), d = chart.PeData
        ' Draw order must be exactly the subset order, with each curve followed by its marks.
        Assert.Equal(Enumerable.Range(0, d.Subsets), Enumerable.Range(0, d.Subsets).Select(Function(i) d.RandomSubsetsToGraph(i)))
        MarksOnDrawnCurves(chart, test.colResults(0))
    End Sub

    <Theory>
    <InlineData("FMRSweep")>
    <InlineData("FMR Transfer")>
    Sub MarksSitOnTheRunsOwnPointsAfterALongerRun(id As String)
        Dim test = Opened(id)
        If id = "FMRSweep" Then CType(test, clsFMRSweep).Sweep(1) = New clsFMRSweep.SweepFields With {.Parameter = clsFMRSweep.SwpReadBias, .SweepType = Types.DISCRETE, .DiscreteString = "50;100;150"}
        ' The first run uses 0 to 1500 (4 fields) and the second uses 0 to 1000 (3 fields). The
        ' marks must then match the shorter run's points, not points left from the longer one.
        For Each [to] In {"1500", "1000"}
            If id = "FMRSweep" Then
                CType(test, clsFMRSweep).Sweep(0) = New clsFMRSweep.SweepFields With {.Parameter = clsFMRSweep.SwpField, .swFrom = "0", .SwTo = [to], .Inc = "500"}
            Else
                Box(form, "txtFieldFrom", "0") : Box(form, "txtFieldTo", [to]) : Box(form, "txtFieldInc", "500")
            End If
            test.RunTest()
        Next
        MarksOnDrawnCurves(Find(form, "grfResults"), test.colResults(0))
        ' Selecting a run in the Info list draws its own curves under its marks.
        Dim info As DataGridView = Find(form, "grdInfo")
        ' Selecting Info row n must redraw the chart for the run held at the same index in the
        ' results collection.
        For Each run In {1, 0}
            info.ClearSelection()
            info.Rows(run).Selected = True
            MarksOnDrawnCurves(Find(form, "grfResults"), test.colResults(run))
        Next
    End Sub

    <Fact>
    Sub AFieldStepOutsideTheRangeIsRefused()
        Opened("RPLT2")
        Box(form, "txtFieldInc", "5000")
        ' A step of 5000 is refused with a message, and the box text reverts to 100.
        Assert.Contains("FieldInc. 5000 is out of range", qst.LastMessage)
        Assert.Equal("100", Find(form, "txtFieldInc").Text)
    End Sub

    <Theory>
    <InlineData("Field (Oe)", 1, "0", "10", "3", "", "0|3|6|9")>
    <InlineData("Field (Oe)", 1, "10", "0", "-3", "", "10|7|4|1")>
    <InlineData("Field (Oe)", 1, "0", "1000", "350", "", "0|350|700")>
    <InlineData("Read Bias (mA/mV)", 1, "50", "150", "60", "", "50|110")>
    <InlineData("Read Bias (mA/mV)", 1, "0", "40", "10", "", "30|40")>
    <InlineData("Field (Oe)", 2, "", "", "", "1;2;;3", "1|2||3")>
    Sub RunSequencesFollowTheRowsRange(param As String, type As Integer, from As String, [to] As String, inc As String, discrete As String, expected As String)
        Dim test As clsFMRSweep = AddTest(app, "FMRSweep")
        test.Sweep(0) = New clsFMRSweep.SweepFields With {.Parameter = param, .SweepType = type, .swFrom = from, .SwTo = [to], .Inc = inc, .DiscreteString = discrete}
        ' The count returned by GenerateRunSequence must equal the length of the stored sequence.
        Assert.Equal(expected.Split("|"c).Length, CInt(test.GenerateRunSequence(False)))
        Assert.Equal(expected, String.Join("|", test.Sweep(0).RunSequence))
    End Sub

    <Theory>
    <InlineData(-500, 500, 500, "-500F 0F 500F 500R 0R -500R")>
    <InlineData(500, -500, 500, "500F 0F -500F -500R 0R 500R")>
    <InlineData(300, 300, 100, "300F 300R")>
    Sub TransferTakesEachSpectrumAtItsFieldForwardThenBack(from As Single, [to] As Single, inc As Single, order As String)
        Dim test As clsFMRTransfer = Opened("FMR Transfer")
        test.FieldFrom = from : test.FieldTo = [to] : test.FieldInc = inc
        test.RunTest()
        Dim data = test.colResults(0).Data
        Assert.Equal(order, String.Join(" ", data.Columns.Cast(Of DataColumn).Skip(1).Select(Function(c) Val(c.ColumnName) & c.ColumnName.Last)))
        For c = 1 To data.Columns.Count - 1
            ' The row with the largest value in column c holds the peak, and its first cell must
            ' match sqrt(16 + 0.004·H) within 0.05 for that column's field.
            Dim top = data.Rows.Cast(Of DataRow).OrderByDescending(Function(row) CSng(row(c))).First()
            Assert.Equal(Math.Sqrt(16 + 0.004 * Val(data.Columns(c).ColumnName)), CDbl(top(0)), 0.05)
        Next
        ' The bench field must be back at 0 after the transfer run.
        Assert.Equal(0.0, Bench.Field)
    End Sub
End Class
