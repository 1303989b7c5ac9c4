' Edits and displays a critical dimension measurement test through the test object stored in
' OwnerTest. RunTimeInit sets that reference, and Load does nothing without it. Load restores the
' test's parameters and copies each one into a text box. Each Leave handler parses its box, writes
' the value to the test and echoes the property back. Disposal stores the parameters again. A
' toggled result-definition editor re-registers result names when it closes, and the graph
' overrides force a minimum Y scale and mark three peaks per shown result.
Imports Quasi97

Friend Class ucCDM
    Inherits Quasi97.ucGenericTestForm
	
    ''' <summary>
    ''' Set in RunTimeInit and cleared on disposal; every parameter read and write goes through it.
    ''' </summary>
    Public OwnerTest As clsCDMTest

    ''' <summary>
    ''' Prefix passed to ExceptionHandler so errors show which form and handler raised them.
    ''' </summary>
    Private Const ErrModID As String = "frmCDM: "

	''' <summary>
	''' Shows or hides the result-definition editor on the first results tab; both the button and
	''' the "Customize Results" context menu item call it. Hiding disposes the editor, which raises
	''' its Disposed event and runs CustResultsUpdated.
	''' </summary>
	Private Sub CustomizeResults(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim newResults As ucResultDefinition
        With Me.tbResults.TabPages(0).Controls
            ' The tab page starts with one control, so a count of 1 means the result editor is not
            ' shown yet. Any other count disposes the control at index 0.
            If .Count = 1 Then
                newResults = New ucResultDefinition
                ' The editor works on the test's own ResultDefs object.
                newResults.ownerObj = Me.OwnerTest.ResultDefs
                .Add(newResults)
                .Item(1).Dock = DockStyle.Fill
                ' BringToFront moves the editor to index 0, which is the control the next toggle
                ' disposes.
                .Item(1).BringToFront()
                Me._CustomResultsShown = True
                ' Closing the editor by disposal is the only path that refreshes the button and
                ' re-registers results.
                AddHandler newResults.Disposed, AddressOf CustResultsUpdated
            Else
                .Item(0).Dispose()
            End If
        End With
	End Sub

    ''' <summary>
    ''' Runs when the editor is disposed. It checks the button when a non-default result set is
    ''' selected, then registers the current definitions against the test's result-name collection.
    ''' </summary>
    Public Sub CustResultsUpdated(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me._CustomResultsShown = False
        Me.cmdDefineResults.Checked = Not Me.OwnerTest.ResultDefs.DefaultSelected
        Me.OwnerTest.ResultDefs.RegisterResults(Me.OwnerTest.colResultNames)
    End Sub

    ''' <summary>
    ''' Set when the editor is added and cleared in CustResultsUpdated.
    ''' </summary>
    Private _CustomResultsShown As Boolean = False

    Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        CustomizeResults(Nothing, New EventArgs())
    End Sub

    ''' <summary>
    ''' Builds the graph title from the test ID and user name, for example ID 3 and name "A" give
    ''' "3.A - Critical Dimension Measurement". Load also installs it as the Activate delegate so
    ''' the title is rebuilt on each activation.
    ''' </summary>
    Private Sub MyActivate()
        If OwnerTest Is Nothing Then Exit Sub
        grfdata.PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName & " - Critical Dimension Measurement"
    End Sub
	
	''' <summary>
	''' Parameters are stored before the reference is dropped, so values entered through the Leave
	''' handlers reach storage.
	''' </summary>
	Private Sub frmCDM_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not OwnerTest Is Nothing Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
	End Sub

	Private Sub frmCDM_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If OwnerTest Is Nothing Then Exit Sub
            ' Restore runs before the boxes are filled, so they show the stored values.
            OwnerTest.RestoreParameters()
            Me.txtPreTestXYAngle.Text = Me.OwnerTest.PreTestFieldAngle
            Me.txtPreTestField.Text = Me.OwnerTest.PreTestField
            Me.txtAverages.Text = Me.OwnerTest.Averages
            Me.txtXYAngle.Text = Me.OwnerTest.FieldAngle
            Me.txtField.Text = Me.OwnerTest.Field
            Me.txtWaveVelocity.Text = Me.OwnerTest.WaveVelocity
            Me.txtFrequencyFrom.Text = Me.OwnerTest.FreqFrom
            Me.txtFrequencyTo.Text = Me.OwnerTest.FreqTo
            Me.txtFreqInc.Text = Me.OwnerTest.FreqInc
            Me.txtPreTestXZAngle.Text = Me.OwnerTest.PreTestXZAngle
            Me.txtXZAngle.Text = Me.OwnerTest.XZAngle
            ' The button appears checked whenever the test uses a non-default result set.
            Me.cmdDefineResults.Checked = Not Me.OwnerTest.ResultDefs.DefaultSelected
            Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf Me.MyActivate)
            Me.MyActivate()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Load")
		End Try
	End Sub
	
	Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
		' Text goes through Int16.Parse, so a fraction or a value over 32767 throws and is reported.
		' Writing the property back shows the value the test kept.
		Try
			OwnerTest.Averages = System.Int16.Parse(txtAverages.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtAverages")
		End Try
		txtAverages.Text = OwnerTest.Averages
	End Sub
	
	''' <summary>
	''' Same parse, store and echo pattern as txtAverages, but Single.Parse accepts fractions and
	''' uses the current culture's decimal separator. On a parse error the property keeps its old
	''' value, and the echo replaces the bad text. The handlers below follow the same pattern.
	''' </summary>
	Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
		Try
			OwnerTest.Field = System.Single.Parse(txtField.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtField")
		End Try
		txtField.Text = OwnerTest.Field
	End Sub
	
	Private Sub txtFrequencyFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
		Try
			OwnerTest.FreqFrom = System.Single.Parse(txtFrequencyFrom.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
		End Try
		txtFrequencyFrom.Text = OwnerTest.FreqFrom
	End Sub
	
	Private Sub txtFrequencyTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
		Try
			OwnerTest.FreqTo = System.Single.Parse(txtFrequencyTo.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
		End Try
		txtFrequencyTo.Text = OwnerTest.FreqTo
	End Sub
	
	Private Sub txtPreTestField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPreTestField.Leave
		Try
			OwnerTest.PreTestField = System.Single.Parse(txtPreTestField.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtPreTestField")
		End Try
		txtPreTestField.Text = OwnerTest.PreTestField
	End Sub
	
	Private Sub txtPreTestXYAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPreTestXYAngle.Leave
		Try
			OwnerTest.PreTestFieldAngle = System.Single.Parse(txtPreTestXYAngle.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtPreTestXYAngle")
		End Try
		txtPreTestXYAngle.Text = OwnerTest.PreTestFieldAngle
	End Sub
	
	Private Sub txtPreTestXZAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPreTestXZAngle.Leave
		Try
			OwnerTest.PreTestXZAngle = System.Single.Parse(txtPreTestXZAngle.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtPreTestXZAngle")
		End Try
		txtPreTestXZAngle.Text = OwnerTest.PreTestXZAngle
	End Sub
	
	Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
		Try
			OwnerTest.FreqInc = System.Single.Parse(txtFreqInc.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtFreqInc")
		End Try
		txtFreqInc.Text = OwnerTest.FreqInc
	End Sub
	
	Private Sub txtWaveVelocity_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWaveVelocity.Leave
		Try
			OwnerTest.WaveVelocity = System.Single.Parse(txtWaveVelocity.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtWaveVelocity")
		End Try
		txtWaveVelocity.Text = OwnerTest.WaveVelocity
	End Sub
	
	Private Sub txtXYAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXYAngle.Leave
		Try
			OwnerTest.FieldAngle = System.Single.Parse(txtXYAngle.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtXYAngle")
		End Try
		txtXYAngle.Text = OwnerTest.FieldAngle
	End Sub
	
	Private Sub txtXZAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXZAngle.Leave
		Try
			OwnerTest.XZAngle = System.Single.Parse(txtXZAngle.Text)
		Catch ex As Exception
			ExceptionHandler(ex, ErrModID, "txtXZAngle")
		End Try
		txtXZAngle.Text = OwnerTest.XZAngle
	End Sub


    ''' <summary>
    ''' The base class is initialised first. After that come the key, OwnerTest and the hidden-stat
    ''' list. RefreshStatColumns reads StatsToHide, so it must be assigned before the grid is
    ''' refreshed.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        Try
            MyBase.RunTimeInit(OwnerTestptr)
            OwnerTestKey = OwnerTestptr.Key
            OwnerTest = OwnerTestptr

            ' Which statistics are hidden comes from the global export options, not from the
            ' test's own settings.
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions

            InitDefaultTestForm(Me, pnlMain, Me.pnlParamResult, pnlParams)
            ' CustomizeResults has an event-handler signature, so the menu item and the button
            ' toggle the same editor.
            contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)

            ' setup the graph
            ApplytypicalGraphSettings(grfdata)
            clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTimeInit")
        End Try
    End Sub

    ''' <summary>
    ''' Autoscaling is switched on before the base adds data, so ManualMaxY after the call holds the
    ''' autoscaled top. If that top is below MINFMRMax, Max mode pins only the upper limit to
    ''' MINFMRMax and the lower limit stays automatic. Otherwise full autoscaling is kept.
    ''' </summary>
    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        'make sure we are in autoscaling mode
        grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None

        'call the base class to add the data
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        'make sure that the top of the graph (Y point) is at least 3
        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            grfdata.PeGrid.Configure.ManualMaxY = MINFMRMax
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End If
    End Sub

    ''' <summary>
    ''' The base draws the chosen result indices first, then peak markers are placed for the same
    ''' indices.
    ''' </summary>
    Protected Overloads Overrides Sub ShowSubsets(ByVal rslist() As Integer)
        MyBase.ShowSubsets(rslist)

        'annotate the peaks
        ColorTransform.AnnotatePeaks(Me.grfdata, lookupRawDataHighlight(rslist))
    End Sub

    ''' <summary>
    ''' Returns three points per valid result index, in order: main peak, second peak, third peak.
    ''' Each uses the frequency and amplitude fields of OwnerTest.myNV. Indices at or above
    ''' colResults.Count are skipped; for example, {0, 5} with three results gives three points. The
    ''' function returns Nothing without a test and an empty array when no index qualifies.
    ''' </summary>
    Private Function lookupRawDataHighlight(ByVal rslist() As Integer) As PointF()
        Dim points As New List(Of PointF)
        If OwnerTest Is Nothing Then Return Nothing
        For Each resnum As Integer In rslist
            If resnum < OwnerTest.colResults.Count Then
                Dim res As ResultNet = OwnerTest.colResults(resnum)
                'find the peaks
                points.Add(fmrCalc.GetPeak(res, 1, OwnerTest.myNV.MaxPeakF, OwnerTest.myNV.MaxPeakA))
                points.Add(fmrCalc.GetPeak(res, 1, OwnerTest.myNV.Peak2F, OwnerTest.myNV.Peak2A))
                points.Add(fmrCalc.GetPeak(res, 1, OwnerTest.myNV.Peak3F, OwnerTest.myNV.Peak3A))
            End If
        Next
        Return points.ToArray
    End Function
		
End Class
