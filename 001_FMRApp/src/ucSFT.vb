' Binds a stiffness-field test object to a parameter and results form and keeps the two in step.
' RunTimeInit must run first: it sets OwnerTest, lays out the panels, adds the context menu and
' configures both charts; Load then restores the stored parameters and copies them into the
' controls. Each Leave handler parses its box, writes the test property and rewrites the box from
' that property, and Disposed saves the splitter position and parameters before releasing
' OwnerTest. The chart overrides supply subset styling, a Y-scale floor and a peak marker to the
' base form, and a toggle adds or removes a result-definition page.
Option Explicit On
Option Strict On

Imports Quasi97
Imports FitUtilityNET
Friend Class ucSFT
    Inherits ucGenericForm


    ''' <summary>
    ''' Set by RunTimeInit and cleared when the control is disposed; Load and MyActivate return
    ''' early while it is Nothing.
    ''' </summary>
    Public OwnerTest As clsSFTTest
    ''' <summary>
    ''' Prefix passed to ExceptionHandler with each error report from this form.
    ''' </summary>
    Private Const ErrModID = "frmSFT: "
    ''' <summary>
    ''' Set to True when the definition page is added and back to False when that page is disposed.
    ''' </summary>
    Dim _customresultsshown As Boolean = False

    ''' <summary>
    ''' Toggles the result-definition page on the first results tab, and is shared by the
    ''' context-menu item and the Define Results button.
    ''' </summary>
    Private Sub CustomizeResults(sender As Object, e As EventArgs)
        Dim newpg As ucResultDefinition
        With tbResults.TabPages(0).Controls
            ' One control means only the original content is present; a second control means the
            ' definition page is already showing.
            If .Count = 1 Then
                newpg = New ucResultDefinition
                newpg.ownerObj = OwnerTest.ResultDefs
                .Add(newpg)
                ' Item(1) is the new page only until BringToFront moves it to index 0. The Else
                ' branch depends on that, so disposing index 0 takes the definition page off again.
                .Item(1).Dock = DockStyle.Fill
                .Item(1).BringToFront()
                _customresultsshown = True
                ' Whichever way the page is later disposed, CustResultsUpdated runs, so the button
                ' state and registered results are refreshed.
                AddHandler newpg.Disposed, AddressOf CustResultsUpdated
            Else
                .Item(0).Dispose()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The button appears checked whenever a non-default result definition is selected, and the
    ''' result names are registered again so later runs use the edited definitions.
    ''' </summary>
    Public Sub CustResultsUpdated(sender As Object, e As EventArgs)
        _customresultsshown = False
        cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
        OwnerTest.ResultDefs.RegisterResults(OwnerTest.colResultNames)
    End Sub
    Private Sub chkAutoDetectSFT_CheckStateChanged( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles chkAutoDetectSFT.CheckedChanged

        ' Auto-detection and a fixed saturation field exclude each other, so exactly one of the
        ' two boxes is enabled.
        OwnerTest.AutoDetectSFT = chkAutoDetectSFT.Checked
        txtSaturationField.Enabled = Not OwnerTest.AutoDetectSFT
        txtSFTThreshold.Enabled = OwnerTest.AutoDetectSFT
    End Sub

    Private Sub chkEnabDiscrete_CheckStateChanged( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles chkEnabDiscrete.CheckedChanged

        ' A discrete field list replaces the From/Inc/To range, so enabling one set of boxes
        ' disables the other.
        Dim enab As Boolean = chkEnabDiscrete.Checked
        OwnerTest.EnabDiscrete = enab
        txtFieldFrom.Enabled = Not enab
        txtFieldInc.Enabled = Not enab
        txtFieldTo.Enabled = Not enab
        txtDiscrete.Enabled = enab
    End Sub
    Private Sub MyActivate()
        If OwnerTest Is Nothing Then Return
        ' The title is joined as TestID, a dot, UserName, then the suffix; for example ID 3 and
        ' user A give "3.A - Stiffness Field Test".
        grfResults.PeString.MainTitle = _
            OwnerTest.TestID & "." & OwnerTest.UserName & _
            " - Stiffness Field Test"
    End Sub

    Private Sub frmSFT_Disposed( _
            ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Disposed

        ' The guard skips saving when RunTimeInit never bound a test.
        If Not OwnerTest Is Nothing Then
            ' The splitter is stored as a percentage of the height, so it survives a resize; a
            ' splitter at 150 in a 600-pixel area saves 25.
            OwnerTest.TopPlotPercent = CSng(100 * (splDualChart.SplitterDistance / splDualChart.ClientRectangle.Height))
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If

    End Sub

    Private Sub frmSFT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Return
        Try
            ' Parameters are restored before any box is filled, so every control shows the
            ' restored values.
            OwnerTest.RestoreParameters()
            ' Inverse of the save in Disposed: 25 percent of a 600-pixel height puts the splitter
            ' at 150, and CInt rounds fractional pixels.
            splDualChart.SplitterDistance = CInt(splDualChart.ClientRectangle.Height * (OwnerTest.TopPlotPercent / 100))
            txtAverages.Text = CStr(OwnerTest.Averages)
            txtXYAngle.Text = CStr(OwnerTest.FieldAngle)
            txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
            txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
            txtFreqInc.Text = CStr(OwnerTest.FreqInc)

            txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
            txtFieldInc.Text = CStr(OwnerTest.FieldInc)
            txtFieldTo.Text = CStr(OwnerTest.FieldTo)

            txtDiscrete.Text = OwnerTest.DiscreteFields
            ' Setting Checked raises CheckedChanged only when the value actually changes; that
            ' handler then writes the value back and switches the enabled boxes.
            chkEnabDiscrete.Checked = OwnerTest.EnabDiscrete

            chkAutoDetectSFT.Checked = OwnerTest.AutoDetectSFT
            txtSFTThreshold.Text = CStr(OwnerTest.DetectThreshold)
            txtSaturationField.Text = CStr(OwnerTest.SaturationField)
            txtXZAngle.Text = CStr(OwnerTest.XZAngle)

            cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()

            ' Activate is given MyActivate so the title can be refreshed later through it; the
            ' direct call sets the title now.
            Activate = New System.Windows.Forms.MethodInvoker(AddressOf MyActivate)
            MyActivate()
            ' Set explicitly because CheckedChanged does not fire when the restored value equals
            ' the current check state.
            txtSaturationField.Enabled = Not OwnerTest.AutoDetectSFT
            txtSFTThreshold.Enabled = OwnerTest.AutoDetectSFT

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Load")
        End Try
    End Sub
    ''' <summary>
    ''' Must be called before Load; CType throws if the test is not a clsSFTTest, and
    ''' ExceptionHandler reports that failure.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        Try
            MyBase.RunTimeInit(OwnerTestptr)
            OwnerTestKey = OwnerTestptr.Key
            OwnerTest = CType(OwnerTestptr, clsSFTTest)
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()
            InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)
            contextMenuParams.Items.Add("Customize Results", Nothing, _
                            AddressOf CustomizeResults)
            ApplytypicalGraphSettings(grfdata)
            With grfdata
                .PeLegend.Location = Gigasoft.ProEssentials.Enums.LegendLocation.Right
                ' The raw-data chart treats X = 0 and Y = -10,000,000 as missing points; the
                ' results chart below swaps these two null values between the axes.
                .PeData.NullDataValueX = 0
                .PeData.NullDataValue = -1 * (10 ^ 7)
            End With
            ApplytypicalGraphSettings(grfResults)
            With grfResults
                .PeString.XAxisLabel = "Field (Oe)"
                .PeString.YAxisLabel = "Max Peak Frequency (GHz)"
                .PeLegend.Location = Gigasoft.ProEssentials.Enums.LegendLocation.Top
                .PeData.NullDataValueX = -1 * (10 ^ 7)
                .PeData.NullDataValue = 0
            End With
            ' Refreshes the statistics grid columns so they match the StatsToHide set from the
            ' options.
            clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTimeInit")
        End Try
    End Sub

    Private Sub txtAverages_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtAverages.Leave

        ' Short.Parse throws on empty, non-numeric or out-of-range text (outside -32768 to 32767);
        ' the Catch reports it. The box is then refilled from the stored property.
        Try
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        txtAverages.Text = CStr(OwnerTest.Averages)
    End Sub
    ''' <summary>
    ''' No parsing here; the box is rewritten with whatever the DiscreteFields property returns.
    ''' </summary>
    Private Sub txtDiscrete_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtDiscrete.Leave

        OwnerTest.DiscreteFields = txtDiscrete.Text
        txtDiscrete.Text = OwnerTest.DiscreteFields
    End Sub


    ''' <summary>
    ''' Single.Parse throws on empty or non-numeric text and the Catch reports it; the box is
    ''' rewritten from the property either way, so rejected input reverts and accepted input shows
    ''' as CStr formats it, for example "1.50" becomes "1.5".
    ''' </summary>
    Private Sub txtFieldFrom_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFieldFrom.Leave

        Try
            OwnerTest.FieldFrom = Single.Parse(txtFieldFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldFrom")
        End Try
        txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
    End Sub


    Private Sub txtFieldInc_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFieldInc.Leave

        Try
            OwnerTest.FieldInc = Single.Parse(txtFieldInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldInc")
        End Try
        txtFieldInc.Text = CStr(OwnerTest.FieldInc)
    End Sub


    Private Sub txtFieldTo_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFieldTo.Leave

        Try
            OwnerTest.FieldTo = Single.Parse(txtFieldTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldTo")
        End Try
        txtFieldTo.Text = CStr(OwnerTest.FieldTo)
    End Sub


    Private Sub txtFrequencyFrom_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFrequencyFrom.Leave

        Try
            OwnerTest.FreqFrom = Single.Parse(txtFrequencyFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
        End Try
        txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
    End Sub


    Private Sub txtFrequencyTo_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFrequencyTo.Leave

        Try
            OwnerTest.FreqTo = Single.Parse(txtFrequencyTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
        End Try
        txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
    End Sub


    Private Sub txtFreqInc_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtFreqInc.Leave

        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        txtFreqInc.Text = CStr(OwnerTest.FreqInc)
    End Sub


    Private Sub txtSaturationField_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtSaturationField.Leave

        Try
            ' CSng goes through Visual Basic string conversion instead of Single.Parse; a failure
            ' is caught and reported in the same way.
            OwnerTest.SaturationField = CSng(txtSaturationField.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtSaturationField")
        End Try
        txtSaturationField.Text = CStr(OwnerTest.SaturationField)
    End Sub


    Private Sub txtSFTThreshold_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtSFTThreshold.Leave

        Try
            OwnerTest.DetectThreshold = Single.Parse(txtSFTThreshold.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtSFTThreshold")
        End Try
        txtSFTThreshold.Text = CStr(OwnerTest.DetectThreshold)
    End Sub


    Private Sub txtXYAngle_Leave( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles txtXYAngle.Leave

        Try
            OwnerTest.FieldAngle = Single.Parse(txtXYAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtXYAngle")
        End Try
        txtXYAngle.Text = CStr(OwnerTest.FieldAngle)
    End Sub

    Private Sub cmdDefineResults_Click( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles cmdDefineResults.Click

        ' The button reuses the menu's toggle, passing no sender and empty event args.
        CustomizeResults(Nothing, New EventArgs())
    End Sub

    ''' <summary>
    ''' Labels and styles one subset: the colour and line type come from GetSeriesColor with a
    ''' 1-based result number, the raw-data chart keeps that line type, and the results chart always
    ''' draws medium solid lines.
    ''' </summary>
    Public Overrides Sub DecorateSubset( _
        ByVal grf As Gigasoft.ProEssentials.Pesgo, _
        ByVal rsltNum_0 As Int16, _
        ByVal ColumnSelection As Integer, _
        ByVal OverallSubset As Integer, _
        ByVal PlottedSubset As Integer, _
        ByVal subsLabel As String)

        Dim outcolor As Color
        Dim outltype As Integer, legendSlot As Integer
        With grf
            .PeString.SubsetLabels(OverallSubset) = subsLabel
            OwnerTest.GetSeriesColor(1 + rsltNum_0, ColumnSelection, outcolor, outltype)
            If grf Is grfdata Then
                .PePlot.SubsetLineTypes(OverallSubset) = CType(outltype, Gigasoft.ProEssentials.Enums.LineType)
            Else
                .PePlot.SubsetLineTypes(OverallSubset) = Gigasoft.ProEssentials.Enums.LineType.MediumSolid
            End If
            .PePlot.SubsetColors(OverallSubset) = outcolor
            ' Plot methods are set only when a GetPlottingMethod delegate exists; method sorting
            ' is turned off so each subset keeps the method assigned here.
            If Not GetPlottingMethod Is Nothing Then
                .PePlot.Option.SortPlotMethods = False
                .PePlot.Methods(OverallSubset) = GetPlottingMethod(1 + rsltNum_0, ColumnSelection)
            End If
            ' Plotted subsets 0 to 5 keep their own legend slot; later ones alternate between
            ' slots 4 and 5 by parity, so 6 goes to 4, 7 to 5 and 8 to 4, overwriting earlier
            ' entries.
            legendSlot = PlottedSubset
            If legendSlot > 5 Then
                legendSlot = 4 + (PlottedSubset And 1)
            End If
            .PeLegend.SubsetsToLegend(legendSlot) = OverallSubset
            ' Maps the plotted position to the overall subset index so only the selected subsets
            ' are drawn.
            .PeData.RandomSubsetsToGraph(PlottedSubset) = OverallSubset
        End With
    End Sub
    ''' <summary>
    ''' Clears manual Y scaling before the base call so the new subset is autoscaled; afterwards, if
    ''' ManualMaxY is below MINFMRMax, the maximum is raised to that floor and only the maximum is
    ''' fixed, otherwise scaling stays automatic.
    ''' </summary>
    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, _
                                ByVal colIDX As Integer, _
                                Optional ByVal DataPointNum As Integer = -1, _
                                Optional ByVal subsnum As Integer = -1)
        grfdata.PeGrid.Configure.ManualScaleControlY = _
            Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            With grfdata.PeGrid.Configure
                .ManualMaxY = MINFMRMax
                .ManualScaleControlY = _
                    Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
            End With
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = _
                Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End If
    End Sub

    ''' <summary>
    ''' Passes straight through to the base implementation.
    ''' </summary>
    Protected Overrides Sub ShowSubsets(ByVal rslist() As Integer)
        MyBase.ShowSubsets(rslist)
    End Sub
    ''' <summary>
    ''' Returns a single-point array with the peak that fmrCalc.GetPeak finds in column dtcol, using
    ''' the test's MaxPeakF and MaxPeakA settings; it returns Nothing when there is no test or no
    ''' result.
    ''' </summary>
    Protected Overrides Function LookupRawDataHighlight(r As ResultNet, dtcol As Integer) As PointF()
        If OwnerTest Is Nothing Then Return Nothing
        If Not r Is Nothing Then
            Dim output(0) As PointF
            output(0) = fmrCalc.GetPeak(r, dtcol, OwnerTest.myNV.MaxPeakF, OwnerTest.myNV.MaxPeakA)
            Return output
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Typing does not update the test; values are committed only in the Leave handlers.
    ''' </summary>
    Private Sub txtFieldTo_TextChanged(sender As Object, e As EventArgs) Handles txtFieldTo.TextChanged

    End Sub

    Private Sub txtFieldInc_TextChanged(sender As Object, e As EventArgs) Handles txtFieldInc.TextChanged

    End Sub

    Private Sub txtXYAngle_TextChanged(sender As Object, e As EventArgs) Handles txtXYAngle.TextChanged

    End Sub
End Class
