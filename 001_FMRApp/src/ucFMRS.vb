' A WinForms user control edits the settings of an FMRSTest object and shows its results on a
' graph, a grid and a statistics table. RunTimeInit has to run first: it sets OwnerTest and builds
' the layout. Load then restores the test's parameters and copies them into the text boxes, and
' each Leave handler parses a box back into the test. When the control is disposed, the parameters
' are stored and the reference is dropped. After the base class draws result subsets, the graph is
' annotated with up to three peak points for each shown result.
Imports Quasi97.clsQSTTestNET
Imports System.Windows.Forms
Imports Quasi97

Friend Class ucFMRS
    Inherits Quasi97.ucGenericTestForm

    ''' <summary>
    ''' Set by RunTimeInit and cleared on Disposed. Load and myActivate check it for Nothing, but
    ''' the Leave handlers and button handlers use it directly.
    ''' </summary>
    Public OwnerTest As FMRSTest

    ''' <summary>
    ''' Prefix passed to ExceptionHandler so that reported errors name this form.
    ''' </summary>
    Const ErrModID As String = "frmFMRS: "

    ''' <summary>
    ''' Set to True when a result definition editor is added and back to False when that editor is
    ''' disposed.
    ''' </summary>
    Dim _customresultsshown As Boolean = False

#Region "Form Handlers"
    Private Sub CustomizeResults(sender As Object, e As EventArgs)
        'add a control for specifying detail
        Dim pageControls = Me.tbResults.TabPages.Item(0).Controls
        ' When the first tab holds only one control, a result definition editor is added over it.
        ' With any other count, the control at index 0 (the editor) is disposed instead.
        If pageControls.Count = 1 Then
            ' The editor gets the test's result definitions as its owner object, so edits act on
            ' the test directly.
            Dim resultDef As New ucResultDefinition()
            resultDef.ownerObj = OwnerTest.ResultDefs
            pageControls.Add(resultDef)
            ' The control count was 1 before the Add, so index 1 is the new editor.
            pageControls.Item(1).Dock = Windows.Forms.DockStyle.Fill
            pageControls.Item(1).BringToFront()
            Me._customresultsshown = True
            ' Hooking Disposed means the toggle's second click, or any other disposal of the
            ' editor, runs CustResultsUpdated.
            AddHandler resultDef.Disposed, AddressOf CustResultsUpdated
        Else
            pageControls.Item(0).Dispose()
        End If
    End Sub

    Sub CustResultsUpdated(sender As Object, e As EventArgs)
        Me._customresultsshown = False
        ' The button shows checked while a result definition other than the default is selected.
        ' It then passes the test's result name collection to RegisterResults.
        Me.cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
        OwnerTest.ResultDefs.RegisterResults(OwnerTest.colResultNames)
    End Sub

    Private Sub btnPreConditioning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPreConditioning.Click
        ' ShowForm is called before the button state is read, so the checked state reflects any
        ' stress items enabled in that form.
        OwnerTest.PreConditioning.ShowForm()
        btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems()
    End Sub

    Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        ' The toolbar button and the "Customize Results" menu item share this handler, so each
        ' click toggles the editor on or off.
        CustomizeResults(Nothing, New System.EventArgs)
    End Sub

    Private Sub cmdOverlayPeakDet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOverlayPeakDet.Click

        ' The selected grid row's index picks which result row RunFilter works on. With no current
        ' cell, nothing happens.
        If grdInfo.CurrentCell Is Nothing Then Exit Sub

        Dim savedShowOption As Short = gFMRSettings.ShowOption
        ' ShowOption is switched to peak detect only for this RunFilter call, and the saved value
        ' is put back right after.
        gFMRSettings.ShowOption = FMRShowOpts.peakdet
        OwnerTest.RunFilter(True, grdInfo.CurrentCell.RowIndex)
        gFMRSettings.ShowOption = savedShowOption
    End Sub
#End Region

#Region "Form Initialization"
    Private Sub myActivate()
        ' Both Load and the Activate delegate call this, so it returns early when no test is
        ' attached.
        If OwnerTest Is Nothing Then Exit Sub
        grfdata.PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName & " - Ferro Magnetic Resonance Spectrum"
    End Sub

    Private Sub ucFMRS_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Parameters are stored before the reference is cleared, so values edited in the text
        ' boxes persist.
        If OwnerTest Is Nothing = False Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub

    Private Sub frmFMRS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try

            ' Without a prior RunTimeInit call, Load leaves the boxes empty.
            If OwnerTest Is Nothing Then Exit Sub

            ' RestoreParameters runs before the boxes are filled, so they show the restored values
            ' rather than the object's initial ones.
            OwnerTest.RestoreParameters()
            txtXYAngle.Text = CStr(OwnerTest.FieldAngle)
            txtField.Text = CStr(OwnerTest.Field)
            txtAverages.Text = CStr(OwnerTest.Averages)
            txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
            txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
            txtFreqInc.Text = CStr(OwnerTest.FreqInc)
            txtXZAngle.Text = CStr(OwnerTest.XZAngle)
            btnPreConditioning.Checked = OwnerTest.PreConditioning.HasEnabledStressItems
            cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()

            ' Storing the delegate lets the title be recomputed whenever Activate is invoked, not
            ' only at load.
            Me.Activate = AddressOf myActivate
            myActivate()

        Catch ex As Exception

            ExceptionHandler(ex, ErrModID, "Form_Load")

        End Try
    End Sub

    Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
        Try
            ' Every Leave handler follows the same pattern. If parsing fails, the error is
            ' reported and the property is left unchanged. The box is then rewritten from the
            ' property, so "abc", or "40000" (which overflows Short), reverts to the previous
            ' value.
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        txtAverages.Text = CStr(OwnerTest.Averages)
    End Sub
    Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
        Try
            OwnerTest.Field = Single.Parse(txtField.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtField")
        End Try
        txtField.Text = CStr(OwnerTest.Field)
    End Sub
    Private Sub txtFrequencyFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyFrom.Leave
        Try
            OwnerTest.FreqFrom = Single.Parse(txtFrequencyFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyFrom")
        End Try
        txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
    End Sub
    Private Sub txtFrequencyTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrequencyTo.Leave
        Try
            OwnerTest.FreqTo = Single.Parse(txtFrequencyTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFrequencyTo")
        End Try
        txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
    End Sub
    Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        txtFreqInc.Text = CStr(OwnerTest.FreqInc)
    End Sub
    Private Sub txtXYAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXYAngle.Leave
        Try
            OwnerTest.FieldAngle = Single.Parse(txtXYAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtXYAngle")
        End Try
        txtXYAngle.Text = OwnerTest.FieldAngle.ToString
    End Sub
    Private Sub txtXZAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXZAngle.Leave
        Try
            OwnerTest.XZAngle = Single.Parse(txtXZAngle.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtXZAngle")
        End Try
        txtXZAngle.Text = CStr(OwnerTest.XZAngle)
    End Sub
#End Region

    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        Try

            MyBase.RunTimeInit(OwnerTestptr)
            ' The base initialisation runs first, then the key and reference are taken from the
            ' same object.
            OwnerTestKey = OwnerTestptr.Key

            OwnerTest = OwnerTestptr

            ' StatsToHide must be set before RefreshStatColumns reads it below.
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

            InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)
            ' This menu item calls the same toggle as cmdDefineResults, passing a real sender that
            ' CustomizeResults ignores.
            Me.contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf CustomizeResults)

            ApplytypicalGraphSettings(Me.grfdata)
            With Me.grfdata
                .PeGrid.Configure.AutoMinMaxPadding = 5
            End With
            clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

        Catch ex As Exception

            ExceptionHandler(ex, ErrModID, "RunTimeInit")
        End Try
    End Sub

    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        'overriden to set the scale
        grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)
        ' Y scaling is reset to automatic before the base class adds the subset, so ManualMaxY
        ' here reflects the new data. If that maximum is below MINFMRMax, the axis top is pinned
        ' at MINFMRMax; otherwise it stays automatic.
        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            grfdata.PeGrid.Configure.ManualMaxY = MINFMRMax
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End If
    End Sub

    Protected Overrides Sub ShowSubsets(ByVal rslist() As Integer)
        MyBase.ShowSubsets(rslist)

        ' Peak markers are added after the base class has drawn the subsets, so they sit on the
        ' current plot.
        ColorTransform.AnnotatePeaks(grfdata, lookupRawDataHighlight(rslist))
    End Sub

    Private Function lookupRawDataHighlight(ByVal rslist() As Integer) As PointF()
        Dim HlS As New List(Of PointF)
        ' Returns Nothing rather than an empty array when no test is attached.
        If OwnerTest Is Nothing Then Return Nothing

        For Each r In rslist
            ' Indices at or beyond the result count are skipped. For example, rslist {0, 5} with
            ' three results yields three points, all from result 0.
            If r < OwnerTest.colResults.Count Then
                Dim rs = OwnerTest.colResults(r)

                ' Each result gives three points, from the myNV frequency and amplitude field
                ' pairs named for the maximum, second and third peaks, in that order.
                HlS.Add(fmrCalc.GetPeak(rs, 1, OwnerTest.myNV.MaxPeakF, OwnerTest.myNV.MaxPeakA))
                HlS.Add(fmrCalc.GetPeak(rs, 1, OwnerTest.myNV.Peak2F, OwnerTest.myNV.Peak2A))
                HlS.Add(fmrCalc.GetPeak(rs, 1, OwnerTest.myNV.Peak3F, OwnerTest.myNV.Peak3A))

            End If
        Next

        Return HlS.ToArray
    End Function
End Class
