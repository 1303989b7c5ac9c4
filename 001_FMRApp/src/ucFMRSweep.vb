' Edits and plots an FMR sweep test held in a clsFMRSweep object. Load does nothing until
' RunTimeInit has set OwnerTest. Once it is set, Load restores the test's parameters, fills the
' text boxes and binds the sweep grid. Each Leave handler parses its box back into the test and
' then rewrites the box from the stored value. AddStatSubset takes one row of a result table
' through myDataParser, plots each column group as a subset and styles it through DecorateSubset.
' The plot-option combo, FillPlotOptions and showrowhint all share the test's PlotMode, and
' Dispose saves the splitter position and parameters before releasing the test.
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Quasi97

''' <summary>
''' FMR Sweep Test Form
''' </summary>
''' <remarks></remarks>
Friend Class ucFMRSweep
    Inherits ucGenericForm

    ''' <summary>
    ''' Helps to avoid circular references
    ''' </summary>
    ''' <remarks></remarks>
    Public OwnerTest As clsFMRSweep
    ''' <summary>
    ''' Prefix passed to ExceptionHandler by every catch block in this form, so a reported error
    ''' names this form and the handler where it happened.
    ''' </summary>
    Const ErrModID As String = "frmFMRAngleSweep: "

    ''' <summary>
    ''' Displays or hides a panel to define which results are stored and which are only used.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomizeResults(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim resultsfrm As ucResultDefinition
        Dim ctls As Control.ControlCollection
        ctls = tbResults.TabPages(0).Controls
        ' A count of exactly one means no definition panel is open. Any other count closes the
        ' panel instead, so both the toolbar button and the context-menu entry act as a toggle.
        If ctls.Count = 1 Then

            resultsfrm = New ucResultDefinition
            resultsfrm.ownerObj = OwnerTest.ResultDefs
            ctls.Add(resultsfrm)
            ctls(1).Dock = DockStyle.Fill
            ' BringToFront moves the definition panel to index 0. That is why the Dispose below
            ' takes this panel off on the next toggle, not the tab's own content.
            ctls(1).BringToFront()
            _customresultsshown = True
            ' The panel is closed by disposing it, and re-registering results happens in this
            ' Disposed handler. Result changes therefore take effect only when the panel closes.
            AddHandler resultsfrm.Disposed, AddressOf CustResultsUpdated
        Else
            ctls.Item(0).Dispose()
        End If
    End Sub
    Private _customresultsshown As Boolean = False
    Public Sub CustResultsUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        _customresultsshown = False
        ' The button stays checked whenever the result selection differs from the default one.
        cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()

        'Register selected results with the statistics grid view
        OwnerTest.ResultDefs.RegisterResults(OwnerTest.colResultNames)
        ' Called after RegisterResults because FillPlotOptions rebuilds the combo from the number
        ' of entries in colResultNames.
        FillPlotOptions()
    End Sub

    Private Sub btnPreConditioning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPreConditioning.Click
        OwnerTest.PreConditioning.ShowForm()
        btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems
    End Sub

    Private Sub cmbPlotOpt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPlotOpt.Leave
        ' The entry must begin with a number, which is a 1-based row. Text after the first space
        ' is ignored, so "3 xyz" gives PlotMode 2. Other text is reported and PlotMode kept.
        Try
            OwnerTest.PlotMode = Short.Parse(ParseNext((cmbPlotOpt.Text), " ")) - 1
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "cmbPlotOpt")
        End Try
        ' Runs even after a failed parse, so the label matches the PlotMode that was kept.
        showrowhint(OwnerTest.PlotMode)
    End Sub

    Private Sub cmbPlotOpt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPlotOpt.SelectedIndexChanged
        ' SelectedIndex is already 0-based, while typed text is 1-based and reduced by one.
        OwnerTest.PlotMode = cmbPlotOpt.SelectedIndex
        showrowhint(OwnerTest.PlotMode)
    End Sub

    Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        CustomizeResults(Nothing, New System.EventArgs)
    End Sub

    Private Sub myActivate()
        ' Builds the title as TestID, a dot, then UserName. For example, ID 3 and name "Sweep"
        ' give "3.Sweep - FMR Sweep Test".
        grfResults.PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName & " - FMR Sweep Test"
    End Sub
    Private Sub frmFMRAngleSweep_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not OwnerTest Is Nothing Then
            ' Stores the splitter as a percentage of the client height, for example 150 px of 300
            ' gives 50. Load multiplies it back to pixels.
            OwnerTest.Topplotpercent = 100 * (splDualChart.SplitterDistance / splDualChart.ClientRectangle.Height)
            OwnerTest.StoreParameters()
            ' Clearing the reference makes the guard above skip storing if Disposed is raised
            ' again.
            OwnerTest = Nothing
        End If
    End Sub
    Private Sub frmFMRAngleSweep_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If OwnerTest Is Nothing Then Return
            OwnerTest.RestoreParameters()
            ' The reverse of the save in Disposed: 50 percent of a 300 px height gives a 150 px
            ' splitter distance.
            splDualChart.SplitterDistance = splDualChart.ClientRectangle.Height * (OwnerTest.Topplotpercent / 100)

            ' The sweep option column offers every value of the swTypes enum as its choices.
            colSwOption.DataSource = [Enum].GetValues(GetType(clsFMRSweep.SweepFields.swTypes))

            'Get sweep specific data from clsFMRSweep
            txtAverages.Text = OwnerTest.Averages
            txtField.Text = OwnerTest.Field
            txtFrequencyFrom.Text = OwnerTest.FreqFrom
            txtFrequencyTo.Text = OwnerTest.FreqTo
            txtFreqInc.Text = OwnerTest.FreqInc

            ' Grid edits go straight into the test's Sweep data through this binding, not through
            ' Leave handlers.
            SweepFieldsBindingSource.DataSource = OwnerTest.Sweep
            cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
            btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems
            FillPlotOptions()
            ' Kept as the Activate delegate so the title can be rebuilt later, and also called
            ' once now.
            Me.Activate = AddressOf myActivate
            myActivate()
        Catch exc As Exception
            ExceptionHandler(exc, ErrModID, "Load")
        End Try
    End Sub

    Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
        ' The value is written back from the test, so the box shows what was stored. Text that
        ' cannot be parsed is reported and the stored value kept.
        Try
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        txtAverages.Text = OwnerTest.Averages
    End Sub

    Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
        Try
            ' Same parse-and-write-back pattern as Averages, but as Single. Single.Parse follows
            ' the current culture, so the decimal separator depends on system settings.
            OwnerTest.Field = Single.Parse(txtField.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtField")
        End Try
        txtField.Text = OwnerTest.Field
    End Sub

    Private Sub txtFrequencyFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
        Try
            OwnerTest.FreqFrom = Single.Parse(txtFrequencyFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
        End Try
        txtFrequencyFrom.Text = OwnerTest.FreqFrom
    End Sub

    Private Sub txtFrequencyTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
        Try
            OwnerTest.FreqTo = Single.Parse(txtFrequencyTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
        End Try
        txtFrequencyTo.Text = OwnerTest.FreqTo
    End Sub

    Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        txtFreqInc.Text = OwnerTest.FreqInc
    End Sub

    Public Sub FillPlotOptions()
        Dim i As Integer
        ' Only when there are at least two result names are the items rebuilt, always as the seven
        ' fixed entries "1" to "7". Otherwise the existing items stay.
        If OwnerTest.colResultNames.Count - 1 > 0 Then
            cmbPlotOpt.Items.Clear()
            For i = 0 To 6
                cmbPlotOpt.Items.Add((i + 1).ToString)
            Next
        End If

        ' Any PlotMode outside the item range falls back to the first entry. For example, PlotMode
        ' 9 with seven items selects index 0.
        If OwnerTest.PlotMode < cmbPlotOpt.Items.Count And OwnerTest.PlotMode >= 0 Then
            cmbPlotOpt.SelectedIndex = OwnerTest.PlotMode
        Else
            cmbPlotOpt.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Reads columns 8 onward of one row. Each column name is "x/subset", and consecutive columns
    ''' with the same subset part form one Y array. With columns "1/A", "2/A", "1/B", "2/B", the
    ''' result is xVals {1,2}, two YVals arrays and the return value {"A","B"}.
    ''' </summary>
    Protected Function myDataParser(ByVal rslt As ResultNet, ByVal rowIDX As Integer, ByRef xVals() As Single, ByRef YVals As List(Of Single()) _
                                   ) As String()
        Dim xList As List(Of Single)
        Dim yList As List(Of Single)
        Dim subsList As List(Of String)
        Dim k As Integer
        Dim colname As String
        Dim xText As String
        Dim split_str As String()

        With rslt.Results

            xList = New List(Of Single)
            yList = New List(Of Single)
            subsList = New List(Of String)
            YVals.Clear()


            ' Columns before index 8 are not read as data points.
            For k = 8 To .Columns.Count - 1
                colname = .Columns(k).ColumnName
                split_str = colname.Split(New Char() {"/"c})
                xText = split_str(0)
                ' Only a change from the previous column starts a new group, so a subset name that
                ' repeats later, not next to itself, opens a second group.
                If subsList.Count = 0 OrElse subsList(subsList.Count - 1) <> split_str(1) Then
                    If subsList.Count > 0 Then YVals.Add(yList.ToArray)
                    subsList.Add(split_str(1))
                    yList = New List(Of Single)
                End If
                ' X values come from the first group only, so every later group is plotted against
                ' the first group's X values.
                If subsList.Count < 2 Then xList.Add(Single.Parse(xText))
                yList.Add(.Rows(rowIDX).Item(k))
            Next
        End With
        ' The last group is added here because, inside the loop, a group is only closed when the
        ' next one begins.
        YVals.Add(yList.ToArray)
        xVals = xList.ToArray
        Return subsList.ToArray
    End Function
    Public Overrides Sub AddStatSubset(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, ByVal Subsnum As Integer, ByVal subsLabel As String)
        Dim plottedSubset As Integer
        Dim redrawscreen As Boolean
        Dim xArray As Single() = Nothing
        Dim yArrayList As New List(Of Single())
        Dim rsltIDX As Integer

        Try
            ' ColResultsCount counts back from the end of colResults. With 3 results, a value of 1
            ' gives index 2, the newest; values that fall outside the list leave without plotting.
            rsltIDX = OwnerTest.colResults.Count - ColResultsCount
            If rsltIDX < 0 Then Exit Sub
            If rsltIDX >= OwnerTest.colResults.Count Then Exit Sub

            With grfResults
                Dim rsltnet As ResultNet
                Dim labels As String()
                Dim subsindex As Integer
                rsltnet = OwnerTest.colResults(rsltIDX)
                labels = myDataParser(rsltnet, RowIDX, xArray, yArrayList)
                ' A negative Subsnum means start numbering at RowIDX - 1.
                If Subsnum < 0 Then Subsnum = CShort(RowIDX - 1)
                For subsindex = 0 To yArrayList.Count - 1
                    ' Plots one subset per column group. The multi-result flag is set when
                    ' colResults holds more than one entry.
                    PlotSubset(grfResults, Subsnum, rsltnet, xArray, yArrayList(subsindex), (OwnerTest.colResults.Count > 1), plottedSubset, redrawscreen, SubsetRsltCrossRef2)
                    subsLabel = labels(subsindex)
                    ' The result number is counted from the newest. With 3 results, rsltIDX 2
                    ' gives 0, so the newest result takes the first colour.
                    DecorateSubset(grfResults, OwnerTest.colResults.Count - (1 + rsltIDX), RowIDX, plottedSubset, Subsnum, subsLabel)
                    Subsnum += 1
                Next
                ' The Y axis is labelled with column 0 of the plotted row, which showrowhint also
                ' uses as the row's name.
                .PeString.YAxisLabel = rsltnet.Results.Rows(RowIDX)(0).ToString

                redrawscreen = True
                If redrawscreen Then
                    .PeFunction.ReinitializeResetImage()
                Else ' skip the following if the last subset caused re-init
                    .PeConfigure.CacheBmp = True
                    .PeSpecial.AutoImageReset = False
                    .PeFunction.PartialReinitializeResetImage()
                End If
                .Invalidate()
                grfDataRefreshed = False
            End With
        Catch exc As Exception
            ExceptionHandler(exc, ErrModID, "AddStatSubset")
        End Try
    End Sub

    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        Try
            ' The key is stored before the cast. If the test is not a clsFMRSweep, DirectCast
            ' throws, and the error is reported by the catch below.
            OwnerTestKey = OwnerTestptr.Key
            OwnerTest = DirectCast(OwnerTestptr, clsFMRSweep)

            MyBase.RunTimeInit(OwnerTestptr)
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

            Call InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams) 'Sets and positions display returns the percentage to scale the parameter panel

            ' Opens the same toggle as the Define Results button.
            contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)

            ApplytypicalGraphSettings(grfdata)
            With grfdata
                .PeLegend.Location = Gigasoft.ProEssentials.Enums.LegendLocation.Right
                ' In ProEssentials, points equal to NullDataValue are not drawn, so zero readings
                ' are left out of the raw-data graph.
                .PeData.NullDataValue = 0
                .Invalidate()
            End With

            ApplytypicalGraphSettings(grfResults)
            With grfResults
                .PeString.XAxisLabel = "Read Bias (mV/mA)"
                .PeString.YAxisLabel = "Frequency (GHz)"

                .PeLegend.Location = Gigasoft.ProEssentials.Enums.LegendLocation.Right
                ' A far-off null value lets zero values plot normally on the results graph.
                .PeData.NullDataValueX = -1000000000.0
                .PeData.NullDataValue = -1000000000.0
            End With
            clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

        Catch exc As Exception
            ExceptionHandler(exc, ErrModID, "RunTimeInit")
        End Try
    End Sub

    ''' <summary>
    ''' Supresses error handling.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdSweep_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdSweep.DataError
        ' Handling the event keeps the grid from showing its default error dialog for bad cell
        ' values.
        e.Cancel = True
    End Sub

    Private Sub grdSweep_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdSweep.EditingControlShowing
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If dgv.CurrentCell Is Nothing Then Return
        Try
            ' The parameter list is rebuilt each time the editor opens, so it reflects the current
            ' enabled state of the custom stress parameters.
            If dgv.CurrentCell.OwningColumn Is colSwParameter Then
                Dim cmb As dgvEditControl = e.Control
                Dim idx As Short, paramName As String
                cmb.Items.Clear()
                cmb.Items.Add("Field (Oe)")
                cmb.Items.Add("Read Bias (mA/mV)")
                ' Runs from 0 to CountStress inclusive. Only external parameters are listed after
                ' the two fixed entries, and disabled ones appear in brackets, for example
                ' "[Temp]".
                For idx = 0 To qst.CustomStressParameters.CountStress()
                    If qst.CustomStressParameters.IsExternal(idx) Then
                        paramName = qst.CustomStressParameters.GetName(idx)
                        If Not qst.CustomStressParameters.IsEnabled(idx) Then paramName = "[" & paramName & "]"
                        cmb.Items.Add(paramName)
                    End If
                Next
            End If
        Catch exc As Exception
            ExceptionHandler(exc, ErrModID, "EditControlShowing")
        End Try
    End Sub
    Private Sub grdSweep_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSweep.Leave
        ' Leaving the sweep grid flags the statistics columns for a reset, since the sweep
        ' definition may have changed.
        ResetStatColumnsNeeded = True
    End Sub

    Private Sub showrowhint(ByVal i As Integer)
        Dim hintText As String
        hintText = "-"
        ' With results present, the hint is column 0 of row i of the first result, and an i past
        ' the last row leaves "-". Without results, fixed names are shown for indexes within the
        ' combo's item count.
        If OwnerTest.colResults.Count > 0 Then
            If i < OwnerTest.colResults(0).Results.Rows.Count Then
                hintText = OwnerTest.colResults(0).Results.Rows(i)(0).ToString
            End If
        ElseIf i < cmbPlotOpt.Items.Count Then
            Select Case i
                Case 0 : hintText = "Max Peak Frequency (GHZ)"
                Case 1 : hintText = "Max Peak Amplitude"
                Case 2 : hintText = "Max Peak Resonance Width"
                Case 3 : hintText = "2nd Peak Frequency (GHZ)"
                Case 4 : hintText = "2nd Peak Amplitude"
                Case 5 : hintText = "2nd Peak Resonance Width"
                Case 6 : hintText = "MR Resistance"
                Case Else : hintText = "---"
            End Select
        End If
        lblPlotColumn.Text = hintText
    End Sub

    ''' <summary>
    ''' Make results plot have linestyle
    ''' </summary>
    ''' <param name="grf"></param>
    ''' <param name="rsltNum_0"></param>
    ''' <param name="OverallSubset"></param>
    ''' <param name="PlottedSubset"></param>
    ''' <param name="subsLabel"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DecorateSubset(ByVal grf As Gigasoft.ProEssentials.Pesgo, ByVal rsltNum_0 As Short, ByVal ColumnSelection As Integer, ByVal OverallSubset As Integer, ByVal PlottedSubset As Integer, ByVal subsLabel As String)
        Dim subsetColor As System.Drawing.Color

        With grf
            .PeString.SubsetLabels(OverallSubset) = subsLabel
            If grf Is grfResults Then
                Dim colorSteps As Integer
                ' The number of shading steps is the size of Sweep(1).RunSequence, at least 1.
                ' Subsets of one result share a base colour, chosen by wrapping rsltNum_0 over
                ' VividColors, and differ in shade.
                colorSteps = OwnerTest.Sweep(1).RunSequence.Count
                If colorSteps <= 0 Then colorSteps = 1
                subsetColor = ColorTransform.CreateSubsetColor(VividColors(rsltNum_0 Mod VividColors.Length), colorSteps, PlottedSubset, False)
                .PePlot.SubsetLineTypes(OverallSubset) = Gigasoft.ProEssentials.Enums.LineType.MediumSolid
            Else
                ' shouldn't need this...
                subsetColor = ColorTransform.CreateSubsetColor(VividColors(rsltNum_0 Mod VividColors.Length), _
                                                OwnerTest.EstimatedDataColumnCount, PlottedSubset, False)
                .PePlot.SubsetLineTypes(OverallSubset) = Gigasoft.ProEssentials.Enums.LineType.ThinSolid

            End If
            .PePlot.SubsetColors(OverallSubset) = subsetColor
            ' Plot methods are set per subset only when GetPlottingMethod is set, and sorting is
            ' turned off so each subset keeps its own method.
            If GetPlottingMethod IsNot Nothing Then
                .PePlot.Option.SortPlotMethods = False
                .PePlot.Methods(OverallSubset) = GetPlottingMethod(1 + rsltNum_0, ColumnSelection)
            End If

            Dim legendSlot As Integer
            legendSlot = PlottedSubset
            ' Subsets 0 to 5 get their own legend slot. Later ones alternate between slots 4 and 5
            ' by parity (6 goes to 4, 7 to 5, 8 to 4), so the legend never lists more than six
            ' entries.
            If legendSlot > 5 Then legendSlot = 4 + (PlottedSubset And 1)
            .PeLegend.SubsetsToLegend(legendSlot) = OverallSubset
            .PeData.RandomSubsetsToGraph(PlottedSubset) = OverallSubset
        End With

    End Sub

    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)
        ' Scaling is set to automatic before the base call adds the subset.
        grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        ' After the base call, a ManualMaxY below MINFMRMax pins the Y maximum at MINFMRMax.
        ' Otherwise automatic scaling is kept.
        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            grfdata.PeGrid.Configure.ManualMaxY = MINFMRMax
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End If
    End Sub

    ''' <summary>
    ''' Returns the main peak and the second peak as points, taken from fmrCalc.GetPeak with the
    ''' myNV frequency and amplitude fields. Returns Nothing when there is no test or no result.
    ''' </summary>
    Protected Overrides Function LookupRawDataHighlight(ByVal r As ResultNet, ByVal dtcol As Integer) As System.Drawing.PointF()
        Dim rsltList As List(Of System.Drawing.PointF)
        If OwnerTest Is Nothing Then Return Nothing
        If r IsNot Nothing Then
            rsltList = New List(Of System.Drawing.PointF)

            rsltList.Add(fmrCalc.GetPeak(r, dtcol, OwnerTest.myNV.MaxF, OwnerTest.myNV.MaxA))
            rsltList.Add(fmrCalc.GetPeak(r, dtcol, OwnerTest.myNV.pk2F, OwnerTest.myNV.pk2A))
            Return rsltList.ToArray
        End If

        Return Nothing
    End Function
End Class
