Imports Gigasoft.ProEssentials

''' <summary>
''' The two-chart test form of the sweep tests: the host's generic test form, with the raw-data
''' chart (grfdata) above a results chart (grfResults) in one splitter. Besides the host form's
''' joins it plots the test's NewStatChartPoint on grfResults through AddStatSubset; for the runs
''' shown (the newest, or those selected in the run list) it marks their peaks on grfdata
''' (LookupRawDataHighlight) and their points on grfResults (LookUpSelResultHighlight).
''' </summary>
Public Class ucGenericForm
    Inherits Quasi97.ucGenericTestForm

    Protected pnlInfoPlot As SplitContainer
    ''' <summary>The splitter between grfdata and grfResults (the same control as pnlInfoPlot).</summary>
    Protected splDualChart As SplitContainer
    Protected grfResults As Pesgo
    Protected SubsetRsltCrossRef As New List(Of Quasi97.ResultNet)
    Protected SubsetRsltCrossRef2 As New List(Of Quasi97.ResultNet)
    Protected grfDataRefreshed As Boolean
    Protected ResetStatColumnsNeeded As Boolean
    ''' <summary>Plotting method of a results-chart subset: (1-based result number, row) to method.</summary>
    Protected GetPlottingMethod As Func(Of Integer, Integer, Enums.SGraphPlottingMethod)

    Private OwnerSuiteTest As FMRSuiteTest
    ''' <summary>grfResults' subset count before the marks were added (-1: no marks).</summary>
    Private UnmarkedSubsets As Integer = -1

    Public Sub New()
        MyBase.New()
        pnlInfoPlot = New SplitContainer With {.Name = "pnlInfoPlot", .Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        splDualChart = pnlInfoPlot
        grfResults = New Pesgo With {.Name = "grfResults", .Dock = DockStyle.Fill}
        pnlMain.Panel1.Controls.Remove(grfdata)
        pnlInfoPlot.Panel1.Controls.Add(grfdata)
        pnlInfoPlot.Panel2.Controls.Add(grfResults)
        pnlMain.Panel1.Controls.Add(pnlInfoPlot)
    End Sub

    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        Detach()
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerSuiteTest = TryCast(OwnerTestptr, FMRSuiteTest)
        If OwnerSuiteTest Is Nothing Then Return
        AddHandler OwnerSuiteTest.NewStatChartPoint, AddressOf OnNewStatChartPoint
        AddHandler OwnerSuiteTest.ResultsCleared, AddressOf OnResultsCleared
        AddHandler OwnerSuiteTest.NewResultsAvailable, AddressOf OnNewResults
    End Sub

    Private Sub Detach()
        If OwnerSuiteTest Is Nothing Then Return
        RemoveHandler OwnerSuiteTest.NewStatChartPoint, AddressOf OnNewStatChartPoint
        RemoveHandler OwnerSuiteTest.ResultsCleared, AddressOf OnResultsCleared
        RemoveHandler OwnerSuiteTest.NewResultsAvailable, AddressOf OnNewResults
        OwnerSuiteTest = Nothing
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Detach()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub OnNewStatChartPoint(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, ByVal Subsnum As Integer, ByVal subsLabel As String)
        OnUi(Sub()
                 Unmark()
                 AddStatSubset(ColResultsCount, RowIDX, CycleIDX, Subsnum, subsLabel)
             End Sub)
    End Sub
    Private Sub OnResultsCleared(ByVal doRefreshPlot As Boolean)
        UnmarkedSubsets = -1
        OnUi(Sub() ClearResults(doRefreshPlot))
    End Sub

    ''' <summary>Removes the marks from grfResults.</summary>
    Private Sub Unmark()
        If UnmarkedSubsets >= 0 AndAlso UnmarkedSubsets <= grfResults.PeData.Subsets Then grfResults.PeData.Subsets = UnmarkedSubsets
        UnmarkedSubsets = -1
    End Sub
    Private Sub OnNewResults(ByVal CycNums As Integer())
        If Not ResetStatColumnsNeeded Then Return
        ResetStatColumnsNeeded = False
        OnUi(Sub() Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerSuiteTest.StatsToHide))
    End Sub

    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        AddSubset(ColResultsCount, colIDX, DataPointNum, CInt(subsnum))
    End Sub

    ''' <summary>Plots Data column colIDX of the result that was number ColResultsCount on grfdata.</summary>
    Public Overridable Overloads Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, CShort(subsnum))
    End Sub

    ''' <summary>Plots row RowIDX of the result that was number ColResultsCount on grfResults.</summary>
    Public Overridable Sub AddStatSubset(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, ByVal Subsnum As Integer, ByVal subsLabel As String)
        If OwnerSuiteTest Is Nothing Then Return
        Dim rsltnum0 As Integer = OwnerSuiteTest.colResults.Count - ColResultsCount
        If rsltnum0 < 0 OrElse rsltnum0 >= OwnerSuiteTest.colResults.Count Then Return
        Dim rslt As Quasi97.ResultNet = OwnerSuiteTest.colResults(rsltnum0)
        Dim xvals() As Single = Nothing, yvals() As Single = Nothing
        Dim name As String = ParseRawResultColumns(rslt, RowIDX, xvals, yvals)
        If subsLabel = "" Then subsLabel = name
        If Subsnum < 0 Then Subsnum = RowIDX - 1
        Dim plottedsubset As Integer, refreshed As Boolean
        PlotSubset(grfResults, Subsnum, rslt, xvals, yvals, OwnerSuiteTest.colResults.Count > 1, plottedsubset, refreshed, SubsetRsltCrossRef2)
        DecorateSubset(grfResults, CShort(OwnerSuiteTest.colResults.Count - (1 + rsltnum0)), RowIDX, plottedsubset, Subsnum, subsLabel)
        grfResults.PeString.YAxisLabel = name
        grfResults.PeFunction.ReinitializeResetImage()
        grfResults.Invalidate()
        grfDataRefreshed = False
    End Sub

    ''' <summary>Labels and colours a subset and puts it among the subsets drawn.</summary>
    Public Overridable Sub DecorateSubset(ByVal grf As Pesgo, ByVal rsltNum_0 As Short, ByVal ColumnSelection As Integer, ByVal OverallSubset As Integer, ByVal PlottedSubset As Integer, ByVal subsLabel As String)
        With grf
            .PeString.SubsetLabels(OverallSubset) = subsLabel
            .PePlot.SubsetColors(OverallSubset) = VividColors((rsltNum_0 + ColumnSelection) Mod VividColors.Length)
            If GetPlottingMethod IsNot Nothing Then .PePlot.Methods(OverallSubset) = GetPlottingMethod(1 + rsltNum_0, ColumnSelection)
            .PeData.RandomSubsetsToGraph(PlottedSubset) = OverallSubset
        End With
    End Sub

    ''' <summary>X: the first word of each value column's name (from column 8); Y: the row's values. Returns the row's name.</summary>
    Protected Overridable Function ParseRawResultColumns(ByVal rslt As Quasi97.ResultNet, ByVal rowIDX As Integer, ByRef xVals As Single(), ByRef YVals As Single()) As String
        Dim tbl As DataTable = rslt.Results
        Dim xs As New List(Of Single), ys As New List(Of Single)
        For c As Integer = 8 To tbl.Columns.Count - 1
            Dim v As Object = tbl.Rows(rowIDX)(c)
            If IsDBNull(v) OrElse Not IsNumeric(v) Then Exit For
            xs.Add(CSng(Val(tbl.Columns(c).ColumnName.Split(" "c)(0))))
            ys.Add(CSng(v))
        Next
        xVals = xs.ToArray
        YVals = ys.ToArray
        Return tbl.Rows(rowIDX)(0).ToString
    End Function

    ''' <summary>Shows the runs rslist and marks their peaks on grfdata and their points on grfResults.</summary>
    Protected Overrides Sub ShowSubsets(ByVal rslist() As Integer)
        MyBase.ShowSubsets(rslist)
        If OwnerSuiteTest Is Nothing OrElse rslist Is Nothing Then Return
        Dim pts As New List(Of PointF), marks As New List(Of PointF), graphed As New List(Of Integer)
        Unmark()
        For Each r In rslist
            If r < 0 OrElse r >= OwnerSuiteTest.colResults.Count Then Continue For
            Dim rslt As Quasi97.ResultNet = OwnerSuiteTest.colResults(r)
            Dim first As Integer = SubsetRsltCrossRef2.IndexOf(rslt)
            graphed.AddRange(Enumerable.Range(0, SubsetRsltCrossRef2.Count).Where(Function(s) SubsetRsltCrossRef2(s) Is rslt))
            For col As Integer = 1 To rslt.Data.Columns.Count - 1
                Dim p As PointF() = LookupRawDataHighlight(rslt, col)
                If p IsNot Nothing Then pts.AddRange(p)
                p = If(first < 0, Nothing, LookUpSelResultHighlight(first, col))
                If p IsNot Nothing Then marks.AddRange(p)
            Next
        Next
        Quasi97.ColorTransform.AnnotatePeaks(grfdata, pts.ToArray)
        ' The shown runs' own subsets are drawn, then the marks after them.
        UnmarkedSubsets = grfResults.PeData.Subsets
        If marks.Count > 0 Then Quasi97.ColorTransform.AnnotatePeaks(grfResults, marks.ToArray)
        graphed.AddRange(Enumerable.Range(UnmarkedSubsets, grfResults.PeData.Subsets - UnmarkedSubsets))
        grfResults.PeData.RandomSubsetsToGraph(-1) = 0
        For i As Integer = 0 To graphed.Count - 1
            grfResults.PeData.RandomSubsetsToGraph(i) = graphed(i)
        Next
    End Sub

    ''' <summary>The peaks to mark for Data column dtcol of a result on grfdata.</summary>
    Protected Overridable Function LookupRawDataHighlight(ByVal r As Quasi97.ResultNet, ByVal dtcol As Integer) As PointF()
        Return Nothing
    End Function

    ''' <summary>
    ''' The point to mark on grfResults for Data column dtcol of the result whose first subset there is r:
    ''' by default point (dtcol - 1) of its subsets taken one after another.
    ''' </summary>
    Protected Overridable Function LookUpSelResultHighlight(ByVal r As Integer, ByVal dtcol As Integer) As PointF()
        Dim n As Integer = SubsetPoints(r)
        If n = 0 Then Return Nothing
        Dim s As Integer = r + (dtcol - 1) \ n, p As Integer = (dtcol - 1) Mod n
        If s >= grfResults.PeData.Subsets Then Return Nothing
        Return {New PointF(grfResults.PeData.X(s, p), grfResults.PeData.Y(s, p))}
    End Function

    ''' <summary>The points of subset s on grfResults before its null padding: its run's own count, where PeData.Points is the longest run's.</summary>
    Protected Function SubsetPoints(ByVal s As Integer) As Integer
        Dim n As Integer = 0
        While n < grfResults.PeData.Points AndAlso grfResults.PeData.X(s, n) <> CSng(grfResults.PeData.NullDataValueX)
            n += 1
        End While
        Return n
    End Function

    ''' <summary>Empties both charts; with DoRefreshMenu they and the grids are redrawn.</summary>
    Public Overridable Sub ClearResults(Optional ByVal DoRefreshMenu As Boolean = False)
        SubsetRsltCrossRef.Clear()
        SubsetRsltCrossRef2.Clear()
        For Each grf As Pesgo In {grfResults, grfdata}
            grf.PeData.Subsets = 1
            grf.PeData.Points = 1
            grf.PeData.X(0, -1) = 0
            grf.PeData.Y(0, -1) = 0
        Next
        If DoRefreshMenu Then
            grfResults.PeFunction.ReinitializeResetImage()
            grfResults.Invalidate()
            grfdata.PeFunction.ReinitializeResetImage()
            grfdata.Invalidate()
            grfDataRefreshed = False
            DisplayInfo()
            DisplayResults()
        End If
    End Sub

    ''' <summary>Refreshes the run list.</summary>
    Protected Sub DisplayInfo()
        RefreshGrids()
    End Sub

    ''' <summary>Refreshes the results grid.</summary>
    Protected Sub DisplayResults()
        RefreshGrids()
    End Sub
End Class
