' A WinForms control that edits and plots a clsRPLT test. RunTimeInit sets OwnerTest and builds
' the graph legend. Load then restores the saved parameters into the text boxes. Each box's Leave
' handler parses its text back into the test and redisplays the stored value, and disposal stores
' the parameters and drops the test. Load and Disposed do nothing unless RunTimeInit has set
' OwnerTest first. The "Customize Results" menu item and the define-results button both toggle a
' result-definition editor on the first results tab.
Option Strict On
Option Explicit On

Imports Quasi97
Imports System.Windows.Forms
Friend Class ucRPLT
	Inherits ucGenericTestForm
	
	''' <summary>
	''' Typed view of the test passed to RunTimeInit; the Disposed handler clears it after storing
	''' its parameters.
	''' </summary>
	Public OwnerTest As clsRPLT
	
	''' <summary>
	''' Prefix passed to ExceptionHandler so errors from this control can be told apart.
	''' </summary>
	Private Const ErrModID As String = "frmRPLT: "

	Private Sub CustomizeResults(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim uc As ucResultDefinition
		' After BringToFront the definition control sits at index 0, so disposing index 0 takes it
		' off again and the tab toggles between its original content and the editor.
		With tbResults.TabPages(0).Controls
			' A count of 1 means the tab holds only its own content, so the editor is added; any
			' other count means the editor is already there and is removed.
			If .Count = 1 Then
				uc = New ucResultDefinition
				uc.ownerObj = OwnerTest.ResultDefs
				.Add(uc)
				.Item(1).Dock = DockStyle.Fill
				.Item(1).BringToFront()
				_customresultsshown = True
				' Disposing the editor on the next toggle runs CustResultsUpdated, which refreshes
				' the button and re-registers the result names.
				AddHandler uc.Disposed, AddressOf CustResultsUpdated
			Else
				.Item(0).Dispose()
			End If
		End With
	End Sub

	''' <summary>
	''' True while the result-definition editor is on the results tab.
	''' </summary>
	Dim _customresultsshown As Boolean = False
	Public Sub CustResultsUpdated(ByVal sender As Object, ByVal e As EventArgs)
		_customresultsshown = False
		' The button shows as checked whenever the result definitions differ from the default
		' selection.
		cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
		OwnerTest.ResultDefs.RegisterResults(OwnerTest.colResultNames)
	End Sub

	Private Sub myActivate()
		If OwnerTest Is Nothing Then Exit Sub
		' For example, TestID 3 and UserName "A" give the title "3.A - Reference-Pinning Layer
		' Test".
		Me.grfdata.PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName & " - Reference-Pinning Layer Test"
	End Sub

	Private Sub frmRPLT_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
		If OwnerTest Is Nothing Then Exit Sub
		' Parameters are stored before the reference is cleared, because nothing can be stored
		' once OwnerTest is Nothing.
		OwnerTest.StoreParameters()
		OwnerTest = Nothing
	End Sub
	
	Private Sub frmRPLT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If OwnerTest Is Nothing Then Exit Sub

		Try
			' Restoring first makes the boxes below show the saved values rather than the
			' defaults.
			OwnerTest.RestoreParameters()

			txtField.Text = CStr(OwnerTest.Field)
			txtAverages.Text = CStr(OwnerTest.Averages)
			txtXYAngle.Text = CStr(OwnerTest.FieldAngle)

			txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
			txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
			txtFreqInc.Text = CStr(OwnerTest.FreqInc)

			grfdata.PeString.MainTitle = "Reference-Pinning Layer Plot"
			' The generic title set above is replaced at once by myActivate; keeping it in
			' Activate lets the test-specific title be reapplied whenever that delegate is
			' invoked.
			Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
			myActivate()

			cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()

		Catch e As Exception
			ExceptionHandler(e, ErrModID, "Load")
		End Try

	End Sub
	
	Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
		Try
			MyBase.RunTimeInit(OwnerTestptr)

			OwnerTestKey = OwnerTestptr.Key

			' CType throws if the test is not a clsRPLT; the Catch below reports it, and OwnerTest
			' then stays unset.
			OwnerTest = CType(OwnerTestptr, clsRPLT)
			OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions

			InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)
			With contextMenuParams
				.Items.Add("Customize Results", Nothing, New System.EventHandler(AddressOf CustomizeResults))
			End With

			ApplytypicalGraphSettings(grfdata)
			With grfdata
				'Annotate the left and right graphs' colors and data source
				.PeLegend.AnnotationText(0) = "Pos"
				Dim col As Color, pat As Integer
				' Legend colors come from the test's own series colors.
				OwnerTestptr.GetSeriesColor(0, 1, col, pat)
				.PeLegend.AnnotationColor(0) = col
				.PeLegend.AnnotationType(0) = 38

				.PeLegend.AnnotationText(1) = "Neg"
				OwnerTestptr.GetSeriesColor(0, 2, col, pat)
				.PeLegend.AnnotationColor(1) = col
				.PeLegend.AnnotationType(1) = 40

				.PeAnnotation.Show = True
				.PeLegend.SubsetsToLegend(0) = -1
				.PeData.NullDataValueX = 0
				' The chart treats Y values equal to -99999 as missing points.
				.PeData.NullDataValue = -99999
			End With
			' Hides the statistics columns listed in StatsToHide, which was set from the options
			' above.
			clsQSTTestNET.RefreshStatColumns(Me.grdStats, OwnerTest.StatsToHide)

		Catch e As Exception
			ExceptionHandler(e, ErrModID, "RunTimeInit")
		End Try
	End Sub
	
	Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
		' Int16.Parse throws on empty text, non-integers or values outside -32768 to 32767; the
		' Catch reports it and the box shows the value kept.
		Try
			OwnerTest.Averages = System.Int16.Parse(txtAverages.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtAverages")
		End Try
		txtAverages.Text = CStr(OwnerTest.Averages)
	End Sub

    Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
        Try
            ' Single.Parse throws on empty or non-numeric text. The Catch reports it, and the next
            ' line puts the kept value back, so bad input is discarded.
            OwnerTest.Field = System.Single.Parse(txtField.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtField")
        End Try
        ' Rewriting the box also normalises valid input, so "5.50" is shown as "5.5".
        txtField.Text = CStr(OwnerTest.Field)
    End Sub
	
	Private Sub txtFrequencyFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
		Try
			' The frequency boxes follow the same parse, catch and redisplay pattern.
			OwnerTest.FreqFrom = System.Single.Parse(txtFrequencyFrom.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
		End Try
		txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
	End Sub
	
	Private Sub txtFrequencyTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
		Try
			OwnerTest.FreqTo = System.Single.Parse(txtFrequencyTo.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
		End Try
		txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
	End Sub
	
	Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
		Try
			OwnerTest.FreqInc = System.Single.Parse(txtFreqInc.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFreqInc")
		End Try
		txtFreqInc.Text = CStr(OwnerTest.FreqInc)
	End Sub
	
    Private Sub txtXYAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXYAngle.Leave
        Try
            OwnerTest.FieldAngle = System.Single.Parse(txtXYAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtXYAngle")
        End Try
		txtXYAngle.Text = CStr(OwnerTest.FieldAngle)
    End Sub
	
	Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
		' The button and the context-menu item share one toggle; the sender is not used.
		CustomizeResults(Nothing, New EventArgs)
	End Sub
	
	Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
		With Me.grfdata.PeGrid.Configure
			' Automatic scaling is switched off the manual maximum before the base call, so the
			' base class can set up the axis first.
			.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
			MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
			' If ManualMaxY is below MINFMRMax after the base call, it is raised to MINFMRMax and
			' pinned. Otherwise the Y axis stays automatic.
			If .ManualMaxY < MINFMRMax Then
				.ManualMaxY = MINFMRMax
				.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
			Else
				.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
			End If
		End With
	End Sub
	Protected Overrides Sub ShowSubsets(ByVal rslist() As Integer)
		MyBase.ShowSubsets(rslist)
		' Once the base class has shown the subsets, the peaks of those same results are
		' annotated.
		ColorTransform.AnnotatePeaks(grfdata, lookupRawDataHighlight(rslist))
	End Sub
	Private Function lookupRawDataHighlight(ByVal rslist() As Integer) As PointF()
		Dim pts As New List(Of PointF)

		' With no test this returns Nothing rather than an empty array, and that is what
		' AnnotatePeaks receives.
		If OwnerTest Is Nothing Then Return Nothing
		' Each valid index adds two points, positive then negative. With three results, rslist {0,
		' 5} gives two points, because index 5 is skipped.
		For Each ridx As Integer In rslist
			If ridx < OwnerTest.colResults.Count Then
				Dim res As ResultNet = OwnerTest.colResults(ridx)
				'enter maintbl 1 for the lookup
				pts.Add(fmrCalc.GetPeak(res, 1, OwnerTest.myNV.Fpos, OwnerTest.myNV.Apos))
				pts.Add(fmrCalc.GetPeak(res, 1, OwnerTest.myNV.Fneg, OwnerTest.myNV.Aneg))
			End If
		Next
		Return pts.ToArray
	End Function

End Class
