' Lets the user edit and plot the FMR Transfer test held by a clsFMRTransfer owner. RunTimeInit
' must run first: it casts the owner and configures the two ProEssentials charts, and the Load
' handler then copies the owner's settings into the text boxes. Each text box writes back to the
' owner when it loses focus, and Disposed saves the splitter position and all parameters. Result
' rows are plotted on grfResults as forward and reverse subsets, and highlight lookups map a
' selected data column back to a chart point.
Option Explicit On
Imports Gigasoft.ProEssentials.Enums
Imports Gigasoft.ProEssentials
Imports Quasi97

Friend Class ucFMRTC
    Inherits ucGenericForm

    Public OwnerTest As clsFMRTransfer
    Const ErrModID As String = "frmFMRTransfer: "

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Private _customresultsshown As Boolean = False

    ''' <summary>
    ''' Toggles the result-definition editor on the Results tab. It is reached from the button and
    ''' from the "Customize Results" context-menu item added in RunTimeInit.
    ''' </summary>
    Private Sub CustomizeResults(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsForm As ucResultDefinition
        Dim Ctls As Control.ControlCollection
        Ctls = tbResults.TabPages(0).Controls
        ' The tab page normally holds one control. A second one means the editor is open, and
        ' since BringToFront moved it to index 0, disposing index 0 takes the editor away.
        If Ctls.Count = 1 Then
            OptionsForm = New ucResultDefinition
            OptionsForm.ownerObj = OwnerTest.ResultDefs
            Ctls.Add(OptionsForm)
            Ctls.Item(1).Dock = DockStyle.Fill
            Ctls.Item(1).BringToFront()
            _customresultsshown = True
            ' When the editor is disposed by the next toggle, CustResultsUpdated runs and the
            ' owner re-registers its results with the edited definitions.
            AddHandler OptionsForm.Disposed, AddressOf CustResultsUpdated
        Else
            Ctls.Item(0).Dispose()
        End If
    End Sub

    Public Sub CustResultsUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        _customresultsshown = False
        ' The button shows as checked only while a non-default result definition is selected, so
        ' the user can see that custom results are active.
        cmdDefineResults.Checked = Not (OwnerTest.ResultDefs.DefaultSelected)
        OwnerTest.myRegisterResults()
    End Sub


    Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        CustomizeResults(Nothing, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Sends the request to the spectrum or result plot based on the owner's PlotMode, which
    ''' cmbPlotOpt sets.
    ''' </summary>
    Friend Sub DoPlot(ByRef rsltidx As Short, Optional ByRef pointNum As Short = -1)
        If OwnerTest.PlotMode = clsFMRTransfer.ePlotTransf.eSpect Then
            PlotSpectrum(rsltidx, pointNum)
        Else
            PlotResult(rsltidx, pointNum)
        End If
    End Sub

    Friend Sub RevealSubsets(ByRef rsltidx As Short)
    End Sub

    Friend Sub PlotSpectrum(ByRef rsltidx As Short, ByVal pointNum As Short)
    End Sub
    Friend Sub PlotResult(ByRef rsltidx As Short, ByRef pointNum As Short)

    End Sub

    Public Sub FillPlotOptions()
    End Sub

    Private Sub btnPreConditioning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPreConditioning.Click
        OwnerTest.PreConditioning.ShowForm()
        ' Re-reads the stress items after the preconditioning form closes, so the button's checked
        ' state shows whether any are enabled.
        btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems
    End Sub

    Private Sub cmbPlotOpt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPlotOpt.SelectedIndexChanged
        ' Casts the list index straight to ePlotTransf, so the combo items must stay in the same
        ' order as the enum values. Load does the reverse mapping.
        OwnerTest.PlotMode = CType(cmbPlotOpt.SelectedIndex, clsFMRTransfer.ePlotTransf)

    End Sub
    Private Sub RefreshDataSubset()
    End Sub

    Private Sub myActivate()
        grfResults.PeString.MainTitle = OwnerTest.UserName & " - FMR Transfer Test"
    End Sub

    ''' <summary>
    ''' Saves the splitter as a percentage of the client height so the layout survives a different
    ''' control size. For example, a distance of 300 in a height of 600 is stored as 50. The guard
    ''' skips a control that was never initialized, and clearing OwnerTest makes any later Disposed
    ''' call skip as well.
    ''' </summary>
    Private Sub frmFMRTransfer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If OwnerTest Is Nothing Then Exit Sub
        OwnerTest.topplotpercent = 100 * splDualChart.SplitterDistance / splDualChart.ClientRectangle.Height
        OwnerTest.StoreParameters()
        OwnerTest = Nothing
    End Sub

    ''' <summary>
    ''' Needs RunTimeInit to have set OwnerTest already, or it does nothing. RestoreParameters runs
    ''' before any field is read, so the boxes show the restored values.
    ''' </summary>
    Private Sub frmFMRTransfer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If OwnerTest Is Nothing Then Exit Sub
            Me.OwnerTest.RestoreParameters()
            ' Reverses the percentage saved on dispose. For example, 50 percent of an 800-high
            ' client area puts the splitter at 400.
            Me.splDualChart.SplitterDistance = CInt(CSng(Me.splDualChart.ClientRectangle.Height * (Me.OwnerTest.topplotpercent / 100)))
            Me.txtAverages.Text = OwnerTest.Averages
            Me.txtFieldAngle.Text = CStr(OwnerTest.FieldAngle)
            Me.txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
            Me.txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
            Me.txtFreqInc.Text = CStr(OwnerTest.FreqInc)
            Me.txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
            Me.txtFieldTo.Text = CStr(OwnerTest.FieldTo)
            Me.txtFieldInc.Text = CStr(OwnerTest.FieldInc)
            Me.cmbPlotOpt.SelectedIndex = OwnerTest.PlotMode
            cmdDefineResults.Checked = Not (OwnerTest.ResultDefs.DefaultSelected)
            btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems
            Me.FillPlotOptions()

            ' Registering myActivate as the Activate delegate refreshes the chart title each time
            ' the control is activated. The direct call sets it now.
            Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf Me.myActivate)
            myActivate()

        Catch ex As System.Exception
            ExceptionHandler(ex, "frmRPLT", "Load")
        End Try
    End Sub

    Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
        ' Short.Parse throws on empty or non-numeric text and on values beyond 32767; the Catch
        ' reports it. The box is then refilled from the owner so it shows the value actually held.
        Try
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        Me.txtAverages.Text = CStr(OwnerTest.Averages)
    End Sub

    ''' <summary>
    ''' Uses the same parse, report and refill steps as the averages box, with Single values. Text
    ''' the current culture cannot parse leaves the owner value unchanged.
    ''' </summary>
    Private Sub txtFieldAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldAngle.Leave
        Try
            OwnerTest.FieldAngle = Single.Parse(txtFieldAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldAngle")
        End Try
        Me.txtFieldAngle.Text = CStr(OwnerTest.FieldAngle)
    End Sub

    Private Sub txtFieldFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldFrom.Leave
        Try
            OwnerTest.FieldFrom = Single.Parse(txtFieldFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldFrom")
        End Try
        Me.txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
    End Sub

    Private Sub txtFieldInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldInc.Leave
        Try
            OwnerTest.FieldInc = Single.Parse(txtFieldInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldInc")
        End Try
        Me.txtFieldInc.Text = CStr(OwnerTest.FieldInc)
    End Sub

    Private Sub txtFieldTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldTo.Leave
        Try
            OwnerTest.FieldTo = Single.Parse(txtFieldTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldTo")
        End Try
        Me.txtFieldTo.Text = CStr(OwnerTest.FieldTo)
    End Sub

    Private Sub txtFrequencyFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
        Try
            OwnerTest.FreqFrom = Single.Parse(txtFrequencyFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
        End Try
        Me.txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
    End Sub

    Private Sub txtFrequencyTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
        Try
            OwnerTest.FreqTo = Single.Parse(txtFrequencyTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
        End Try
        Me.txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
    End Sub

    Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        Me.txtFreqInc.Text = CStr(OwnerTest.FreqInc)
    End Sub

    ''' <summary>
    ''' The cast to clsFMRTransfer throws if the owner is another test type. The Catch reports it,
    ''' and OwnerTest is then left unset, so Load does nothing.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        Try
            MyBase.RunTimeInit(OwnerTestptr) 'Call Base.

            OwnerTestKey = OwnerTestptr.Key
            OwnerTest = CType(OwnerTestptr, clsFMRTransfer)
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions
            InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)

            contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)
            ApplytypicalGraphSettings(grfdata)
            With grfdata
                .PeGrid.Configure.AutoMinMaxPadding = 1
                ' ProEssentials treats Y values equal to NullDataValue as missing, so zero
                ' readings are left out of the raw data chart.
                .PeData.NullDataValue = 0
            End With

            ApplytypicalGraphSettings(grfResults)
            With grfResults
                .PeString.XAxisLabel = "Field (Oe)"
                .PeString.YAxisLabel = "Frequency (GHz)"
                .PeLegend.Location = LegendLocation.Top
                .PeGrid.Configure.AutoMinMaxPadding = 1
                ' X values of -10^7 are treated as missing, and so are zero Y values, so unfilled
                ' points in the field/frequency subsets are not drawn.
                .PeData.NullDataValueX = -1 * 10 ^ 7
                .PeData.NullDataValue = 0
                .PeGrid.Option.MultiAxesSeparators = MultiAxesSeparators.ThickPlusTick

                'Set up labels for forward/reverse highlighting
                .PeLegend.AnnotationText(0) = "Forward"
                .PeLegend.AnnotationColor(0) = Color.Red
                .PeLegend.AnnotationType(0) = 38
                .PeLegend.AnnotationText(1) = "Reverse"
                .PeLegend.AnnotationColor(1) = Color.Lime
                .PeLegend.AnnotationType(1) = 38

                .PeAnnotation.Show = True

                ' Annotation entries 0 and 1 form the Forward/Reverse legend whose colours match
                ' the first entries of the palettes in DecorateSubset.
                .PeLegend.SubsetsToLegend(0) = -1
            End With
            clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTimeInit")
        End Try
    End Sub

    ''' <summary>
    ''' Each result row r is plotted as two subsets: r for the forward sweep and r+1 for the reverse
    ''' sweep, with the reverse columns counted backward. With 5 points, column 3 maps to subset r,
    ''' point 2. Column 7 maps to subset r+1, point 2*5-7 = 3, and column 10 maps to point 0.
    ''' </summary>
    Protected Overrides Function LookUpSelResultHighlight(ByVal r As Integer, ByVal dtcol As Integer) As PointF()
        Dim ptlist As List(Of PointF) = New List(Of PointF)
        Dim subsetIDX As Integer, pointIDX As Integer, pointCount As Integer
        pointCount = SubsetPoints(r)
        If dtcol > pointCount Then
            'is reverse 
            subsetIDX = r + 1
            pointIDX = 2 * pointCount - dtcol
        Else
            subsetIDX = r
            pointIDX = dtcol - 1
        End If

        ptlist.Add(New PointF(grfResults.PeData.X(subsetIDX, pointIDX), grfResults.PeData.Y(subsetIDX, pointIDX)))
        If ptlist.Count = 0 Then Return Nothing
        Return ptlist.ToArray
    End Function

    ''' <summary>
    ''' On the raw data chart the owner chooses the colour and line type. On the results chart,
    ''' ColumnSelection below 3 takes the forward palette and other values take the reverse palette.
    ''' The palette index cycles, so rsltNum_0 = 5 gives index 1 (Maroon or Green).
    ''' </summary>
    Public Overrides Sub DecorateSubset(ByVal grf As Gigasoft.ProEssentials.Pesgo, ByVal rsltNum_0 As Short, ByVal ColumnSelection As Integer, ByVal OverallSubset As Integer, ByVal PlottedSubset As Integer, ByVal subsLabel As String)
        Dim lTyp As Integer
        Dim c As Color
        With grf
            .PeString.SubsetLabels(OverallSubset) = subsLabel
            If grf Is grfdata Then
                OwnerTest.GetSeriesColor(rsltNum_0 + 1, ColumnSelection, c, lTyp)
            Else
                Dim ForwardColors As Color() = New Color() {Color.Red, Color.Maroon, Color.Purple, Color.DeepPink}
                Dim ReverseColors As Color() = New Color() {Color.Lime, Color.Green, Color.LightGreen, Color.GreenYellow}
                If ColumnSelection < 3 Then
                    c = ForwardColors(rsltNum_0 Mod ForwardColors.Length)
                Else
                    c = ReverseColors(rsltNum_0 Mod ReverseColors.Length)
                End If
                lTyp = 9
            End If
            .PePlot.SubsetLineTypes(OverallSubset) = lTyp
            .PePlot.SubsetColors(OverallSubset) = c
            If GetPlottingMethod IsNot Nothing Then
                ' Plot-method sorting is turned off so each subset keeps the method given to it,
                ' in subset order.
                .PePlot.Option.SortPlotMethods = False
                .PePlot.Methods(OverallSubset) = GetPlottingMethod(rsltNum_0 + 1, ColumnSelection)
            End If

            .PeLegend.SubsetsToLegend(0) = -1

            ' Maps the displayed slot PlottedSubset to the stored subset OverallSubset, which lets
            ' subsets be shown in any order.
            .PeData.RandomSubsetsToGraph(PlottedSubset) = OverallSubset

        End With
    End Sub

    Public Overrides Sub AddStatSubset(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, ByVal Subsnum As Integer, ByVal subsLabel As String)
        Dim subsidx As Integer
        Dim redrawscreen As Boolean
        Dim XVals As Single() = Nothing
        Dim YVals As Single() = Nothing
        Try
            Dim resultcalcIDX As Integer
            ' ColResultsCount counts from the end of colResults. With 3 results, 1 gives index 2
            ' and 3 gives index 0. A value of 0 gives 3 and a value of 4 gives -1, and both exit
            ' below.
            resultcalcIDX = OwnerTest.colResults.Count - ColResultsCount ' reversed list box.
            If resultcalcIDX < 0 Then Exit Sub
            If resultcalcIDX >= OwnerTest.colResults.Count Then Exit Sub

            With grfResults

                Dim aResult As ResultNet = OwnerTest.colResults.Item(resultcalcIDX)
                Dim yAxisLabel As String

                yAxisLabel = ParseRawResultColumns(aResult, RowIDX, XVals, YVals)

                If subsLabel = "" Then
                    subsLabel = yAxisLabel
                End If
                ' Without an explicit subset number, row 1 is plotted as subset 0.
                If Subsnum < 0 Then Subsnum = CShort(RowIDX - 1)
                PlotSubset(grfResults, Subsnum, aResult, XVals, YVals, OwnerTest.colResults.Count > 1, subsidx, redrawscreen, SubsetRsltCrossRef2)


                .PeString.SubsetLabels(subsidx) = subsLabel


                ' Only the first subset rebuilds the Y-axis title. The text returned up to "-"
                ' becomes the name, and whatever stays in yAxisLabel after the "(" parse is
                ' appended inside parentheses.
                If Subsnum = 0 Then 'row = 0 then get the yaxis label from first col.
                    Dim resultnm As String = ParseNext(yAxisLabel, "-")
                    ParseNext(yAxisLabel, "(")
                    If yAxisLabel <> "" Then
                        .PeString.YAxisLabel = resultnm & " (" & yAxisLabel
                    Else
                        .PeString.YAxisLabel = resultnm
                    End If
                End If


                ' Count-1-resultcalcIDX equals ColResultsCount-1, so the most recent result gets
                ' palette index 0.
                DecorateSubset(grfResults, OwnerTest.colResults.Count - 1 - resultcalcIDX, RowIDX, subsidx, Subsnum, subsLabel)
                ' Each added subset triggers a full reinitialization and image reset, so the chart
                ' always shows the new subset and its colours.
                redrawscreen = True
                If redrawscreen Then
                    With .PeFunction
                        .ReinitializeResetImage()
                    End With
                Else
                    'not working well yet.
                    With .PeConfigure
                        .CacheBmp = True
                    End With
                    .PeSpecial.AutoImageReset = False
                    .PeFunction.PartialReinitializeResetImage()
                End If

                .Invalidate()
                ' Clearing grfDataRefreshed tells the shared form logic that the raw data chart no
                ' longer matches the latest results.
                grfDataRefreshed = False
            End With


        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "AddStatSubset")
        End Try
    End Sub

    ''' <summary>
    ''' The data columns start at index 8. Each column name begins with its X value before the first
    ''' space, so "2.5 GHz" gives x = 2.5, and the cell in the given row gives Y. Reading stops at
    ''' the first DBNull cell, so the arrays can be shorter than the column count or empty. A name
    ''' whose first word is not a number makes Single.Parse throw to the caller. The returned label
    ''' is the text of column 0.
    ''' </summary>
    Protected Overrides Function ParseRawResultColumns(ByVal rslt As Quasi97.ResultNet, ByVal rowIDX As Integer, ByRef xVals As Single(), ByRef YVals As Single()) As String
        Dim CurCol As String
        Dim AxisText As String
        Dim values As String()
        Dim p As Integer
        With rslt.Results
            Dim xValues As New List(Of Single)
            Dim yValues As New List(Of Single)
            For p = 8 To .Columns.Count - 1
                CurCol = .Columns(p).ColumnName 'Number without braces or asterisk.
                values = CurCol.Split(New [Char]() {" "c})
                AxisText = values(0)
                If IsDBNull(.Rows(rowIDX)(p)) Then Exit For
                xValues.Add(Single.Parse(AxisText))
                yValues.Add(CType(.Rows(rowIDX)(p), Single))
            Next
            xVals = xValues.ToArray
            YVals = yValues.ToArray
            Return .Rows(rowIDX)(0).ToString
        End With
    End Function

    ''' <summary>
    ''' The Y scale is set back to automatic before the base class adds the subset. Afterwards, if
    ''' ManualMaxY is below MINFMRMax, the maximum is held at MINFMRMax, so small signals are not
    ''' stretched to fill the plot. Otherwise scaling stays automatic.
    ''' </summary>
    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)
        grfdata.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.None
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            grfdata.PeGrid.Configure.ManualMaxY = MINFMRMax
            grfdata.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.Max
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.None
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no owner or no result. The data columns are split in half: the
    ''' first half uses the forward peak values from myNV and the second half is mirrored onto the
    ''' reverse values. With 11 columns, (11-1)\2 = 5, so columns 1 to 5 are forward, and column 6
    ''' maps to reverse index 11-6 = 5 while column 10 maps to 1.
    ''' </summary>
    Protected Overrides Function LookupRawDataHighlight(ByVal r As Quasi97.ResultNet, ByVal dtcol As Integer) As System.Drawing.PointF()
        If OwnerTest Is Nothing Then Return Nothing
        If r IsNot Nothing Then
            Dim ptlist As New List(Of PointF)
            'x,y is freq vs power
            If (dtcol - 1) < ((r.Data.Columns.Count - 1) \ 2) Then
                'FOR values
                ptlist.Add(fmrCalc.GetPeak(r, dtcol, OwnerTest.myNV.Ffor, OwnerTest.myNV.Afor))
            Else
                ptlist.Add(fmrCalc.GetPeak(r, r.Data.Columns.Count - dtcol, OwnerTest.myNV.Frev, OwnerTest.myNV.Arev))
            End If
            Return ptlist.ToArray
        End If
        Return Nothing
    End Function
End Class
