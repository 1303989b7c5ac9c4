Option Strict Off
Option Explicit On

Imports Quasi97
Imports Quasi97.qstUtil
Imports Gigasoft.ProEssentials.Enums


''' <summary>
''' Panel for the reference-pinning layer field stability test. It copies clsRPLStab parameters into
''' the text boxes, writes edits back on Leave, and plots one result row per subset in grfResults.
''' </summary>
Friend Class ucRPLStab
    Inherits FMRApp.ucGenericForm

    'local variable(s) to hold property value(s)
    Public OwnerTest As clsRPLStab 'Local copy
    '***Imp: uniquely identify errors from this module
    Const ErrModID As String = "frmRPLTStab: "
    Dim _customresultsshown As Boolean = False

    'customize the results shown in the grid
    Private Sub CustomizeResults(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rslttab As Control

        rslttab = tbResults.TabPages.Item(0)
        ' When the tab holds only its original control, the definition editor is added; otherwise
        ' the control at index 0 is disposed. BringToFront moved the editor to index 0, so that is
        ' the one disposed.
        If rslttab.Controls.Count = 1 Then
            Dim cont As New ucResultDefinition
            cont.ownerObj = Me.OwnerTest.ResultDefs
            rslttab.Controls.Add(cont)
            ' The new control was appended after the single existing one, so it sits at index 1
            ' until BringToFront moves it.
            rslttab.Controls.Item(1).Dock = DockStyle.Fill
            rslttab.Controls.Item(1).BringToFront()
            _customresultsshown = True
            ' Result names are registered again only when the editor is disposed.
            AddHandler cont.Disposed, AddressOf CustResultsUpdated

        Else
            rslttab.Controls.Item(0).Dispose()
        End If

    End Sub


    'the window containing result definitions is closed, populate results if needed
    Sub CustResultsUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        _customresultsshown = False
        ' A checked button means the result definitions differ from the default selection.
        cmdDefineResults.Checked = Not Me.OwnerTest.ResultDefs.DefaultSelected
        OwnerTest.ResultDefs.RegisterResults(Me.OwnerTest.colResultNames)
    End Sub

    Private Sub btnPreConditioning_Click(eventSender As Object, eventArgs As EventArgs) Handles btnPreConditioning.Click
        Me.OwnerTest.PreConditioning.ShowForm()
        ' The check state is read again after ShowForm returns, so it shows whether any stress
        ' item is enabled.
        Me.btnPreConditioning.Checked = Me.OwnerTest.PreConditioning.HasEnabledStressItems()
    End Sub

    Private Sub cmbPlotOpt_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmbPlotOpt.SelectedIndexChanged
        Me.OwnerTest.PlotMode = Me.cmbPlotOpt.SelectedIndex
        ' The plot-mode index doubles as a row index into the first result table.
        showrowhint(Me.OwnerTest.PlotMode)
    End Sub

    Private Sub cmbPlotOpt_Leave(sender As System.Object, e As System.EventArgs) Handles cmbPlotOpt.Leave
    End Sub

    'parses and shows the first column of the row indicated by its index
    Private Sub showrowhint(ByVal i As Integer)
        Dim txt As String
        txt = "-"

        If OwnerTest.colResults.Count > 0 Then
            ' With no results, or fewer rows than the index, the hint stays "-".
            If i < OwnerTest.colResults.Item(0).Results.Rows.Count Then
                txt = OwnerTest.colResults.Item(0).Results.Rows.Item(i).Item(0).ToString
            End If
        End If
        Me.lblPlotColumn.Text = txt
    End Sub

    Private Sub myActivate()
        If Me.OwnerTest Is Nothing Then Exit Sub
        Me.grfResults.PeString.MainTitle = Me.OwnerTest.UserName & " - Reference-Pinning Layer Field Stability Test"
    End Sub

    'save settings, determined later on during runtime
    Private Sub frmRPLTStab_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If Not OwnerTest Is Nothing Then
            ' The splitter position is stored as a percentage of the client height before
            ' StoreParameters persists it. For example, 150 of 300 pixels stores 50.
            OwnerTest.TopPlotPercent = 100 * splDualChart.SplitterDistance / splDualChart.ClientRectangle.Height
            OwnerTest.StoreParameters()
            OwnerTest = Nothing

        End If
    End Sub

    'upon loading, set the values of the control using the referenced parameters
    Private Sub frmRPLTStab_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If Me.OwnerTest Is Nothing Then Exit Sub
            ' Stored values are restored before the splitter and text boxes read them. OwnerTest
            ' must already be set by RunTimeInit, or Load does nothing.
            Me.OwnerTest.RestoreParameters()


            '---restore plot view settings
            Me.splDualChart.SplitterDistance = CSng(Me.splDualChart.ClientRectangle.Height * (Me.OwnerTest.TopPlotPercent / 100))

            Me.txtCycles.Text = CStr(Me.OwnerTest.Cycles)
            Me.txtField.Text = CStr(Me.OwnerTest.Field)
            Me.txtAverages.Text = CStr(Me.OwnerTest.Averages)

            Me.txtXYAngle.Text = CStr(Me.OwnerTest.FieldAngle)
            Me.txtFrequencyFrom.Text = CStr(Me.OwnerTest.FreqFrom)
            Me.txtFrequencyTo.Text = CStr(Me.OwnerTest.FreqTo)
            Me.txtFreqInc.Text = CStr(Me.OwnerTest.FreqInc)
            ' A stored mode outside the list falls back to 0. Setting SelectedIndex raises
            ' SelectedIndexChanged, which writes the chosen index back to PlotMode.
            If OwnerTest.PlotMode < Me.cmbPlotOpt.Items.Count And OwnerTest.PlotMode >= 0 Then
                Me.cmbPlotOpt.SelectedIndex = OwnerTest.PlotMode
            Else
                Me.cmbPlotOpt.SelectedIndex = 0
            End If


            Activate = New MethodInvoker(AddressOf myActivate)
            ' Called once here so the title is set on load, not only when the delegate is invoked.
            myActivate()
            Me.cmdDefineResults.Checked = Not Me.OwnerTest.ResultDefs.DefaultSelected
            Me.btnPreConditioning.Checked = Me.OwnerTest.PreConditioning.HasEnabledStressItems()

        Catch ex As Exception ' If exceptions are found, then...
            ExceptionHandler(ex, ErrModID, "Load")
        End Try
    End Sub

    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)

        Try
            Me.OwnerTestKey = OwnerTestptr.Key
            ' OwnerTest must be set here, because Load exits early while it is Nothing.
            OwnerTest = OwnerTestptr
            MyBase.RunTimeInit(OwnerTestptr)

            'load the statistics from parameters
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

            'set arrangement of controls for the form
            InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)
            Me.contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)
            ApplytypicalGraphSettings(Me.grfdata)
            With Me.grfdata
                .PeData.NullDataValueX = 0.0#
                ' Points whose Y equals this value are treated as missing in the raw-data chart.
                .PeData.NullDataValue = -99999
                .PeLegend.AnnotationText(0) = "Pos"
                .PeAnnotation.Show = True
                .PeLegend.SubsetsToLegend(0) = -1
            End With

            ApplytypicalGraphSettings(Me.grfResults)
            With Me.grfResults
                .PeString.MainTitle = "Reference-Pinning Layer Field Stability Plot"
                .PeString.XAxisLabel = "Cycle #"
                .PeString.YAxisLabel = "Frequency (GHz)"
                .PeString.RYAxisLabel = "Delta"

                .PeData.NullDataValueX = 0
                .PeData.NullDataValue = -1000000.0#
                ' There are three subsets, matching the Pos, Neg and Delta annotations below.
                .PeData.Subsets = 3
                .PeGrid.Option.MultiAxesSeparators = MultiAxesSeparators.ThinPlusTick
                ' Only the last subset, Delta, is plotted against the right Y axis.
                .PePlot.RYAxisComparisonSubsets = 1
                .PeLegend.SubsetsToLegend(0) = -1

                .PeLegend.AnnotationText(0) = "Pos"
                .PeLegend.AnnotationColor(0) = VividColors(2)
                .PeLegend.AnnotationType(0) = 38
                .PeLegend.AnnotationText(1) = "Neg"
                .PeLegend.AnnotationColor(1) = VividColors(2)
                .PeLegend.AnnotationType(1) = 40
                .PeLegend.AnnotationText(2) = "Delta"
                .PeLegend.AnnotationColor(2) = VividColors(2)
                .PeLegend.AnnotationType(2) = 109
                .PeLegend.Location = LegendLocation.Top

                .PeAnnotation.Show = True
                .PeLegend.SubsetsToLegend(0) = -1
            End With

            Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, Me.OwnerTest.StatsToHide)


        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTimeInit")

        End Try
    End Sub

    '-----event handlers for the parameters installed within the ui-----

    Private Sub txtAverages_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtAverages.Leave
        ' Short.Parse throws on empty text, non-numeric text, or values outside -32768..32767; the
        ' Catch reports it. Writing the property back shows the value the test object kept.
        Try
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        txtAverages.Text = CStr(OwnerTest.Averages)

    End Sub

    Private Sub txtCycles_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtCycles.Leave
        Try
            OwnerTest.Cycles = Short.Parse(txtCycles.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtCycles")
        End Try
        txtCycles.Text = CStr(OwnerTest.Cycles)

    End Sub

    Private Sub txtField_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtField.Leave
        ' Single.Parse follows the current culture's decimal separator.
        Try
            OwnerTest.Field = Single.Parse(txtField.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtField")
        End Try
        txtField.Text = CStr(OwnerTest.Field)

    End Sub

    Private Sub txtFrequencyFrom_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
        Try
            OwnerTest.FreqFrom = Single.Parse(txtFrequencyFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
        End Try

        txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)

    End Sub

    Private Sub txtFrequencyTo_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
        Try
            OwnerTest.FreqTo = Single.Parse(txtFrequencyTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
        End Try
        txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)

    End Sub

    Private Sub txtFreqInc_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtFreqInc.Leave
        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        txtFreqInc.Text = CStr(OwnerTest.FreqInc)

    End Sub

    Private Sub txtXYAngle_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtXYAngle.Leave
        Try
            OwnerTest.FieldAngle = Single.Parse(txtXYAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtXYAngle")
        End Try
        txtXYAngle.Text = CStr(OwnerTest.FieldAngle)

    End Sub

    Private Sub cmdDefineResults_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        CustomizeResults(Nothing, New System.EventArgs)
    End Sub

    'identifies the data point to highlight when a result point is clicked on (2 points on the
    ' plot grid for each result column (+ column and - column)
    Protected Overrides Function LookUpSelResultHighlight(r As Integer, dtcol As Integer) As System.Drawing.PointF()
        Dim pch As New List(Of PointF)
        With grfResults
            ' Each result column pair maps to one point: odd dtcol gives subset 0 and even gives
            ' subset 1. For example, dtcol 5 gives subset 0, point 2.
            Dim subsetIDX As Integer = (dtcol - 1) Mod 2
            Dim pointidx As Integer = (dtcol - 1) \ 2
            pch.Add(New PointF(.PeData.X(subsetIDX, pointidx), .PeData.Y(subsetIDX, pointidx)))

        End With
        If pch.Count = 0 Then Return Nothing
        Return pch.ToArray

    End Function
    'sets the custom color and symbol for a subset in a setup
    Public Overrides Sub DecorateSubset(grf As Gigasoft.ProEssentials.Pesgo, rsltNum0 As Short, ColumnSelection As Integer, ByVal OverallSubset As Integer, ByVal PlottedSubset As Integer, ByVal subsLabel As String)

        With grf
            'set the subset's label
            .PeString.SubsetLabels(OverallSubset) = subsLabel
            Dim vclr As Drawing.Color
            Dim scheme As Integer

            'in the data chart, only result data is shown, so its using the result flexifmr's color scheme.
            'In results emulator, other color schemes shall not be considered
            If grf Is Me.grfdata Then
                ' The raw-data chart takes its colours from the test, using a 1-based result
                ' number.
                OwnerTest.GetSeriesColor(1 + rsltNum0, ColumnSelection, vclr, scheme)
            Else
                'get the vivid color; this represents the overall one
                vclr = VividColors((2 + rsltNum0) Mod VividColors.Length)
                'based on the fmr subset index, determine the shading to apply on the vivid color
                If ColumnSelection < 3 Then
                    scheme = 0 'vivid
                ElseIf ColumnSelection < 6 Then
                    scheme = 2 'pastel
                ElseIf ColumnSelection < 9 Then
                    scheme = 20 'frwinter
                Else
                    scheme = 0 'vivid
                End If

            End If

            .PePlot.SubsetLineTypes(OverallSubset) = scheme
            .PePlot.SubsetColors(OverallSubset) = vclr
            If Not GetPlottingMethod Is Nothing Then
                .PePlot.Option.SortPlotMethods = False
                .PePlot.Methods(OverallSubset) = GetPlottingMethod(1 + rsltNum0, ColumnSelection)
            End If

            'include this subset in the list for rendering
            grf.PeData.RandomSubsetsToGraph(PlottedSubset) = OverallSubset
        End With
    End Sub

    'registers the references for subsets to include in the stats grid
    Public Overrides Sub AddStatSubset(ColResultsCount As Integer, RowIDX As Integer, CycleIDX As Integer, Subsnum As Integer, subsLabel As String)
        Dim plottedsubset As Integer
        Dim datarefreshed As Boolean

        Dim xvals() As Single = Nothing
        Dim yvals() As Single = Nothing

        Try
            'add a plotted result
            Dim rsltnum0 As Integer = OwnerTest.colResults.Count - ColResultsCount
            ' ColResultsCount counts back from the end of colResults. With 5 results, 5 selects
            ' index 0, and values above 5 or at or below 0 are rejected.
            If rsltnum0 < 0 Then Exit Sub
            If rsltnum0 >= OwnerTest.colResults.Count Then Exit Sub

            With grfResults
                Dim rslt As ResultNet = OwnerTest.colResults(rsltnum0)

                Dim name As String = Me.ParseRawResultColumns(rslt, RowIDX, xvals, yvals)

                'append the subset label with the plot mode label (defined by the user) if available, otherwise use the current row header
                If subsLabel = "" Then
                    subsLabel = name
                End If

                ' With no explicit subset, row 1 goes to subset 0, row 2 to subset 1, and so on.
                If Subsnum < 0 Then Subsnum = CShort(RowIDX - 1)

                'plot the subset in the result grid
                PlotSubset(grfResults, Subsnum, rslt, xvals, yvals, Me.OwnerTest.colResults.Count > 1, plottedsubset, datarefreshed, Me.SubsetRsltCrossRef2)
                'label the subset
                .PeString.SubsetLabels(plottedsubset) = subsLabel
                ' Only the first subset sets the Y axis label from its row header, so later rows
                ' do not overwrite it.
                If Subsnum = 0 Then 'only parse and encode the y axis for the first subset
                    Dim name0 As String = ParseNext(name, "-")
                    ParseNext(name, "(")

                    If name <> "" Then
                        .PeString.YAxisLabel = name0 & " (" & name
                    Else
                        .PeString.YAxisLabel = name0
                    End If
                End If

                ' The index is reversed, so the newest result gets 0. With 3 results, rsltnum0 2
                ' passes 0. plottedsubset is passed as the overall subset and Subsnum as the
                ' plotted one.
                Call DecorateSubset(grfResults, CShort(OwnerTest.colResults.Count - (1 + rsltnum0)), RowIDX, plottedsubset, Subsnum, subsLabel)

                'refresh the data to show the data
                datarefreshed = True

                If datarefreshed Then
                    'refresh the grid
                    .PeFunction.ReinitializeResetImage()
                Else
                    .PeConfigure.CacheBmp = True
                    .PeSpecial.AutoImageReset = False
                    .PeFunction.PartialReinitializeResetImage()
                End If
                'need to call invalidate, otherwise the temp plot values ainit computed (garbage in graph)
                .Invalidate()
                grfDataRefreshed = False
            End With

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "AddStatSubset")
        End Try
    End Sub

    'loads the x values from the column names and the y values from the given row
    Protected Overrides Function ParseRawResultColumns(ByVal rslt As ResultNet, ByVal rowIDX As Integer, ByRef xVals() As Single, ByRef YVals() As Single) As String
        ' Now deriving frequency data from the column name. Each column name is composed
        ' of both field and frequency.
        Dim rsltTbl As DataTable = rslt.Results

        ' Column 0 holds the row header and columns 1 to 7 are fixed, so per-frequency data starts
        ' at column 8.
        Dim dataColIdx As Integer
        Dim colname As String
        Dim xPart As String
        ' Split the string if it contains space
        Dim strs() As String
        Dim xValues As New List(Of Single)
        Dim YVals1 As New List(Of Single)
        ' The X value is the number before the first space in each data column name. A name
        ' starting "2.4 " gives X = 2.4.
        For dataColIdx = 8 To rslt.Results.Columns.Count - 1
            colname = rsltTbl.Columns.Item(dataColIdx).ColumnName
            strs = colname.Split(" "c)
            xPart = strs(0)
            ' A DBNull ends the loop before its X is added, so xVals and YVals stay the same length.
            If IsDBNull(rsltTbl.Rows(rowIDX).Item(dataColIdx)) Then
                Exit For
            Else
                xValues.Add(Single.Parse(xPart))
                YVals1.Add(CSng(rsltTbl.Rows(rowIDX).Item(dataColIdx)))
            End If
        Next


        xVals = xValues.ToArray
        YVals = YVals1.ToArray
        ' The row header is returned as the subset name.
        Return rsltTbl.Rows(rowIDX).Item(0).ToString
    End Function
    'extends normal subset clearing routines and initializes GridItem values to initial levels
    Public Overrides Sub ClearResults(Optional ByVal DoRefreshMenu As Boolean = False)
        Me.SubsetRsltCrossRef.Clear()
        Me.SubsetRsltCrossRef2.Clear()

        With Me.grfResults
            ' Resets to the same three subsets that RunTimeInit configures.
            .PeData.Subsets = 3
            .PeData.Points = 1
            .PeData.X(0, -1) = 0
            .PeData.Y(0, -1) = 0
        End With

        With Me.grfdata
            .PeData.Subsets = 1
            .PeData.Points = 1
            .PeData.X(0, -1) = 0
            .PeData.Y(0, -1) = 0
        End With

        ' Charts and grids are redrawn only when requested, so a caller can clear several times
        ' and refresh once.
        If DoRefreshMenu Then
            'refresh the empty data plot grphs
            Me.grfResults.PeFunction.ReinitializeResetImage()
            Me.grfResults.Invalidate()
            Me.grfdata.PeFunction.ReinitializeResetImage()
            Me.grfdata.Invalidate()
            Me.grfDataRefreshed = False

            'refresh the info grid and its plot
            DisplayInfo()

            'clear any information in the results grid
            DisplayResults()
        End If
    End Sub

    'adds a subset within the main display
    Public Overrides Sub AddSubset(ColResultsCount As Integer, colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)
        'when a subset is added, keep the scale at automatic
        grfdata.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.None
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        'plot only data between zero and three
        With grfdata.PeGrid.Configure
            ' After the base class autoscales, a Y maximum below 3 is pinned at 3. A larger
            ' maximum keeps autoscaling.
            If .ManualMaxY < MINFMRMax Then
                .ManualMaxY = MINFMRMax
                .ManualScaleControlY = ManualScaleControl.Max
            Else
                .ManualScaleControlY = ManualScaleControl.None
            End If
        End With
    End Sub

    Protected Overrides Function LookupRawDataHighlight(r As ResultNet, dtcol As Integer) As PointF()
        If Me.OwnerTest Is Nothing Then Return Nothing
        If Not r Is Nothing Then
            Dim cllst As New List(Of PointF)
            'get the frequency and amplitude corresponding to the column and row and store  to the list
            If (dtcol - 1) Mod 2 = 0 Then
                cllst.Add(fmrCalc.GetPeak(r, 1 + (dtcol - 1) \ 2, Me.OwnerTest.myNV.Fpos, Me.OwnerTest.myNV.Apos))
            Else
                cllst.Add(fmrCalc.GetPeak(r, 1 + (dtcol - 1) \ 2, Me.OwnerTest.myNV.Fneg, Me.OwnerTest.myNV.Aneg))
            End If


            Return cllst.ToArray

        End If
        Return Nothing
    End Function
End Class
