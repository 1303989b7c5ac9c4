' Stand-in, not the real host: the host's generic test form. Its constructor makes the controls the
' test forms' designers use: the data chart (grfdata) left, the parameter area and the result tabs
' (grdStats: the Results table; grdInfo: one row per run, row i = colResults(i)) right.
' RunTimeInit joins the test's events: new data is plotted as a subset, new results fill the grids
' and show the newest run, selecting runs in grdInfo shows them.
Imports System.Drawing
Imports System.Windows.Forms
Imports Gigasoft.ProEssentials

''' <summary>
''' Keeps one Curve per chart subset in Curves, each built from a run's Data table (column 0 as x,
''' each later column as y), and Plot pushes the whole list to the Pesgo chart on every change.
''' PlottedCount holds the run number being drawn point by point: new data from a different run
''' starts a fresh set of curves, and showing or clearing runs resets it to -1. Refreshing is raised
''' while the grids are rebound, so the selection events that rebinding fires are ignored. Every
''' test event reaches the form through OnUi, which drops calls once the control is disposed.
''' </summary>
Public Class ucGenericTestForm
    Inherits UserControl

    Protected pnlMain As SplitContainer
    Protected pnlParamResult As SplitContainer
    Protected tbResults As TabControl
    Protected grfdata As Pesgo
    Protected grdStats As DataGridView
    Protected grdInfo As DataGridView
    Protected contextMenuParams As ContextMenuStrip
    ''' <summary>Called by the host when the form is activated again.</summary>
    Protected Activate As MethodInvoker
    Protected OwnerTestKey As String

    Private Class Curve
        Public Pts As PointF(), Label As String, Color As Color, LineType As Integer
    End Class

    Private Test As clsQSTTestNET
    Private ReadOnly Curves As New List(Of Curve)
    Private PlottedCount As Integer = -1
    Private Refreshing As Boolean

    Public Sub New()
        pnlMain = New SplitContainer With {.Name = "pnlMain", .Dock = DockStyle.Fill}
        pnlParamResult = New SplitContainer With {.Name = "pnlParamResult", .Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        grfdata = New Pesgo With {.Name = "grfdata", .Dock = DockStyle.Fill}
        tbResults = New TabControl With {.Name = "tbResults", .Dock = DockStyle.Fill}
        grdStats = NewGrid("grdStats")
        grdInfo = NewGrid("grdInfo")
        grdInfo.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        contextMenuParams = New ContextMenuStrip
        Dim pgStats As New TabPage("Results"), pgInfo As New TabPage("Info")
        pgStats.Controls.Add(grdStats)
        pgInfo.Controls.Add(grdInfo)
        tbResults.TabPages.AddRange({pgStats, pgInfo})
        pnlParamResult.Panel1.ContextMenuStrip = contextMenuParams
        pnlParamResult.Panel2.Controls.Add(tbResults)
        pnlMain.Panel1.Controls.Add(grfdata)
        pnlMain.Panel2.Controls.Add(pnlParamResult)
        Controls.Add(pnlMain)
        AddHandler grdInfo.SelectionChanged, AddressOf InfoSelectionChanged
        AddHandler grdInfo.DataBindingComplete, Sub() If grdInfo.Columns.Count > 0 Then grdInfo.Columns.Cast(Of DataGridViewColumn).ToList().ForEach(Sub(c) c.SortMode = DataGridViewColumnSortMode.NotSortable)
        AddHandler grdStats.DataBindingComplete, Sub() If Test IsNot Nothing Then clsQSTTestNET.RefreshStatColumns(grdStats, Test.StatsToHide)
    End Sub

    Private Shared Function NewGrid(ByVal name As String) As DataGridView
        Return New DataGridView With {.Name = name, .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
    End Function

    ''' <summary>Attaches the form to its test (called by the host after creating the form).</summary>
    Public Overridable Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        Detach()
        Test = OwnerTestptr
        OwnerTestKey = Test.Key
        AddHandler Test.NewDataAvailable, AddressOf OnNewData
        AddHandler Test.NewInfoAvailable, AddressOf OnNewInfo
        AddHandler Test.NewResultsAvailable, AddressOf OnNewResults
        AddHandler Test.ResultsCleared, AddressOf OnResultsCleared
        RefreshGrids()
    End Sub

    Private Sub Detach()
        If Test Is Nothing Then Return
        RemoveHandler Test.NewDataAvailable, AddressOf OnNewData
        RemoveHandler Test.NewInfoAvailable, AddressOf OnNewInfo
        RemoveHandler Test.NewResultsAvailable, AddressOf OnNewResults
        RemoveHandler Test.ResultsCleared, AddressOf OnResultsCleared
        Test = Nothing
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Detach()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>Runs a on the form's thread (the test may raise its events on another).</summary>
    Protected Sub OnUi(ByVal a As MethodInvoker)
        If IsDisposed Then Return
        If InvokeRequired Then Invoke(a) Else a()
    End Sub
    Private Sub OnNewData(ByVal ColResultsCount As Integer, ByVal ColIDX As Integer, ByVal DataPointNum As Integer, ByVal SubsNum As Integer)
        OnUi(Sub() AddSubset(ColResultsCount, ColIDX, DataPointNum, CShort(SubsNum)))
    End Sub
    Private Sub OnNewInfo()
        OnUi(AddressOf RefreshGrids)
    End Sub
    Private Sub OnNewResults(ByVal CycNums As Integer())
        OnUi(Sub()
                 RefreshGrids()
                 If Test IsNot Nothing AndAlso Test.colResults.Count > 0 Then ShowSubsets(New Integer() {0})
             End Sub)
    End Sub
    Private Sub OnResultsCleared(ByVal doRefreshPlot As Boolean)
        OnUi(Sub()
                 Curves.Clear()
                 PlottedCount = -1
                 RefreshGrids()
                 If doRefreshPlot Then Plot()
             End Sub)
    End Sub

    ''' <summary>Plots Data column colIDX of the result that was number ColResultsCount as subset subsnum (-1: the next).</summary>
    Public Overridable Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        If Test Is Nothing Then Exit Sub
        Dim r = Test.colResults.Count - ColResultsCount
        If r < 0 OrElse r >= Test.colResults.Count Then Exit Sub
        If ColResultsCount <> PlottedCount Then
            Curves.Clear()
            PlottedCount = ColResultsCount
        End If
        Dim s As Integer = If(subsnum < 0, Curves.Count, subsnum)
        While Curves.Count <= s
            Curves.Add(Nothing)
        End While
        Curves(s) = MakeCurve(Test.colResults(r), ColResultsCount, colIDX, DataPointNum)
        Plot()
    End Sub

    ''' <summary>Shows every data column of the results colResults(i), i in rslist.</summary>
    Protected Overridable Sub ShowSubsets(ByVal rslist() As Integer)
        Curves.Clear()
        PlottedCount = -1
        If Test IsNot Nothing AndAlso rslist IsNot Nothing Then
            For Each r In rslist
                If r < 0 OrElse r >= Test.colResults.Count Then Continue For
                For col = 1 To Test.colResults(r).Data.Columns.Count - 1
                    Curves.Add(MakeCurve(Test.colResults(r), Test.colResults.Count - r, col, -1))
                Next
            Next
        End If
        Plot()
    End Sub

    Private Function MakeCurve(ByVal rslt As ResultNet, ByVal ridx1 As Integer, ByVal col As Integer, ByVal lastPoint As Integer) As Curve
        Dim d = rslt.Data
        If col < 1 OrElse col >= d.Columns.Count Then Return Nothing
        Dim last = If(lastPoint < 0, d.Rows.Count - 1, Math.Min(lastPoint, d.Rows.Count - 1))
        Dim pts As New List(Of PointF)
        For i = 0 To last
            Dim x = d.Rows(i)(0), y = d.Rows(i)(col)
            If IsNumeric(x) AndAlso IsNumeric(y) Then pts.Add(New PointF(CSng(x), CSng(y)))
        Next
        Dim c As New Curve With {.Pts = pts.ToArray(), .Label = d.Columns(col).ColumnName}
        Test.GetSeriesColor(ridx1, col, c.Color, c.LineType)
        Return c
    End Function

    Private Sub Plot()
        Dim n = Math.Max(1, Curves.Count), np = 1
        For Each c In Curves
            If c IsNot Nothing Then np = Math.Max(np, c.Pts.Length)
        Next
        With grfdata.PeData
            .Subsets = n
            .Points = np
            For s = 0 To n - 1
                .X(s, -1) = CSng(.NullDataValueX)
                .Y(s, -1) = CSng(.NullDataValue)
                Dim c = If(s < Curves.Count, Curves(s), Nothing)
                If c Is Nothing Then Continue For
                For p = 0 To c.Pts.Length - 1
                    .X(s, p) = c.Pts(p).X
                    .Y(s, p) = c.Pts(p).Y
                Next
                grfdata.PePlot.SubsetColors(s) = c.Color
                grfdata.PePlot.SubsetLineTypes(s) = c.LineType
                grfdata.PeString.SubsetLabels(s) = c.Label
            Next
        End With
        grfdata.PeFunction.ReinitializeResetImage()
        grfdata.Invalidate()
    End Sub

    Protected Sub RefreshGrids()
        If Test Is Nothing Then Return
        Refreshing = True
        grdStats.DataSource = If(Test.colResults.Count > 0, Test.colResults(0).Results, Nothing)
        clsQSTTestNET.RefreshStatColumns(grdStats, Test.StatsToHide)
        Dim t As New DataTable("Info")
        t.Columns.Add("Run", GetType(Integer))
        t.Columns.Add("Test")
        t.Columns.Add("Time", GetType(Date))
        t.Columns.Add("Test time (s)", GetType(Double))
        t.Columns.Add("Info")
        t.Columns.Add("Parameters")
        For i = 0 To Test.colResults.Count - 1
            With Test.colResults(i)
                t.Rows.Add(Test.colResults.Count - i, .TestName, .TimeStamp, .TestTime, .Info, String.Join("; ", .Parameters))
            End With
        Next
        grdInfo.DataSource = t
        Refreshing = False
    End Sub

    Private Sub InfoSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Refreshing OrElse Test Is Nothing Then Return
        Dim sel = grdInfo.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).Where(Function(i) i < Test.colResults.Count).OrderBy(Function(i) i).ToArray()
        If sel.Length = 0 Then Return
        grdStats.DataSource = Test.colResults(sel(0)).Results
        ShowSubsets(sel)
    End Sub
End Class
