' Binds a test object's sweep settings (averages, frequency and field ranges) to text boxes and
' shows its results on two graphs. RunTimeInit stores the owning test and sets up the graphs and
' context menu. Load then restores the saved parameters into the boxes and the splitter. Each
' box's Leave handler parses its text into the test and shows the stored value again. Disposing
' writes the splitter ratio back and stores the parameters. A results-definition panel can be
' toggled from a button or the context menu, and its closing re-registers the result names.
Option Strict Off
Option Explicit On

''' <summary> GUI for the Pinned Layer test (2nd Form) </summary>
Friend Class ucRPLT2
    Inherits ucGenericForm

#Region "Public Properties (access control objects)"

    ''' <summary>
    ''' Assigned in RunTimeInit and cleared in Disposed; Load, myActivate and LookupRawDataHighlight
    ''' return early while it is Nothing.
    ''' </summary>
    Public OwnerTest As clsRPLT2
    Private Const ErrModID As String = "frmRPLT2: "
    ''' <summary>
    ''' Set True when the results-definition panel is added and False when that panel is disposed.
    ''' </summary>
    Private _customresultsshown As Boolean = False

#End Region

#Region " Parameter loading and TestType position, etc. "

    ''' <summary>
    ''' Works as a toggle. With only the page's own control present it adds the definition panel;
    ''' otherwise it disposes the control at index 0, which is the panel after BringToFront. That
    ''' Dispose raises Disposed, so CustResultsUpdated runs.
    ''' </summary>
    Private Sub CustomizeResults(ByVal sender As Object, ByVal e As EventArgs)
        Dim c As Control.ControlCollection = tbResults.TabPages(0).Controls
        If c.Count = 1 Then
            Dim rd As New ucResultDefinition
            'next line sets parent's context for return values.
            rd.ownerObj = OwnerTest.ResultDefs
            'these line shows the results definition panel
            c.Add(rd)
            c.Item(1).Dock = DockStyle.Fill
            ' BringToFront moves the panel to index 0, which is what the Dispose below relies on
            ' to close it.
            c.Item(1).BringToFront()
            _customresultsshown = True
            ' Hooked to Disposed, so the definitions are re-registered whichever way the panel is
            ' closed.
            AddHandler rd.Disposed, AddressOf CustResultsUpdated
        Else
            c.Item(0).Dispose()
        End If
    End Sub

    ''' <summary> This is called when the window closes after a user has edited the result definitions.
    ''' It registers any changes with the test, and saves the state of the checkbutton for future runs
    ''' in this session. 
    ''' State isn't persistent across Hsweep sessions. </summary>
    Public Sub CustResultsUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        _customresultsshown = False
        ' The button shows checked only while a non-default result selection is active.
        cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
        OwnerTest.ResultDefs.RegisterResults(OwnerTest.colResultNames)
    End Sub

    Private Sub myActivate()
        If OwnerTest Is Nothing Then Exit Sub
        ' Sets the results graph title from the test's ID and user name.
        grfResults.PeString.MainTitle = OwnerTest.TestID & "." & _
                    OwnerTest.UserName & " - Reference-Pinned Layer Test 2"
    End Sub

    ''' <summary>
    ''' Any exception skips the remaining assignments and is reported through ExceptionHandler.
    ''' </summary>
    Private Sub frmRPLT2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If OwnerTest Is Nothing Then Exit Sub
        Try
            OwnerTest.RestoreParameters()
            ' Turns the saved percentage into pixels, e.g. a height of 400 and topplotpercent 25
            ' give a splitter distance of 100.
            splDualChart.SplitterDistance = CInt(CSng(splDualChart.ClientRectangle.Height) * (OwnerTest.topplotpercent / 100))
            txtAverages.Text = CStr(OwnerTest.Averages)
            txtFrequencyFrom.Text = CStr(OwnerTest.FreqFrom)
            txtFrequencyTo.Text = CStr(OwnerTest.FreqTo)
            txtFreqInc.Text = CStr(OwnerTest.FreqInc)
            txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
            txtFieldTo.Text = CStr(OwnerTest.FieldTo)
            txtFieldInc.Text = CStr(OwnerTest.FieldInc)
            cmdDefineResults.Checked = Not OwnerTest.ResultDefs.DefaultSelected()
            ' Stores myActivate in the Activate delegate as well as calling it once now.
            Me.Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
            myActivate()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Load")
        End Try
    End Sub

#End Region

#Region " Overrides and overloaded methods "

    ''' <summary>
    ''' Load does nothing until this has set OwnerTest.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        'Let's put the param data in the TestPts grid
        Try
            MyBase.RunTimeInit(OwnerTestptr) 'parent's key is set to owner's key in myBase
            OwnerTestKey = OwnerTestptr.Key
            ' A test that is not a clsRPLT2 makes CType throw, and the Catch reports it.
            OwnerTest = CType(OwnerTestptr, clsRPLT2)
            ' set default for OwnerTest stats to hide
            OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

            'put standard prep in this statemetn.
            InitDefaultTestForm(Me, pnlMain, pnlParamResult, pnlParams)

            ' Calls the same toggle as the Define Results button.
            contextMenuParams.Items.Add("Customize Results", Nothing, AddressOf Me.CustomizeResults)
            ApplytypicalGraphSettings(grfdata)
            With grfdata
                ' On the data graph a Y value of -10000000 marks a missing point.
                .PeData.NullDataValueX = 0
                .PeData.NullDataValue = -10000000.0
            End With
            ApplytypicalGraphSettings(grfResults)
            With grfResults
                .PeString.XAxisLabel = "Field (Oe)"
                .PeString.YAxisLabel = "Frequency (GHz)"
                ' On the results graph it is an X value of -10000000 that marks a missing point.
                .PeData.NullDataValueX = -10000000.0
                .PeData.NullDataValue = 0
            End With

            Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RunTimeInit")
        End Try

    End Sub

#End Region

#Region " Control Event Handlers (control's class name and '_' and event name) "

    Private Sub txtAverages_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAverages.Leave
        ' Short.Parse throws on empty, non-numeric or out-of-range text; the Catch reports it.
        Try
            OwnerTest.Averages = Short.Parse(txtAverages.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtAverages")
        End Try
        ' Showing the test's value again undoes a rejected entry: typing "abc" throws, the
        ' property keeps its old value, and the box shows that old value.
        txtAverages.Text = CStr(OwnerTest.Averages)
    End Sub

    Private Sub txtFieldFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldFrom.Leave
        Try
            ' Single.Parse follows the current culture's number format. As with Averages, failed
            ' input leaves the old value, which the last line shows again.
            OwnerTest.FieldFrom = Single.Parse(txtFieldFrom.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldFrom")
        End Try
        txtFieldFrom.Text = CStr(OwnerTest.FieldFrom)
    End Sub

    Private Sub txtFieldInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldInc.Leave
        Try
            OwnerTest.FieldInc = Single.Parse(txtFieldInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldInc")
        End Try
        txtFieldInc.Text = CStr(OwnerTest.FieldInc)
    End Sub

    Private Sub txtFreqInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFreqInc.Leave
        Try
            OwnerTest.FreqInc = Single.Parse(txtFreqInc.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFreqInc")
        End Try
        txtFreqInc.Text = CStr(OwnerTest.FreqInc)
    End Sub

    Private Sub txtFieldTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldTo.Leave
        Try
            OwnerTest.FieldTo = Single.Parse(txtFieldTo.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFieldTo")
        End Try
        txtFieldTo.Text = CStr(OwnerTest.FieldTo)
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

    Private Sub frmRPLT2_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not OwnerTest Is Nothing Then
            ' The reverse of Load's calculation: a distance of 100 in a height of 400 is stored as
            ' 25.
            OwnerTest.topplotpercent = CSng(100 * (splDualChart.SplitterDistance / splDualChart.ClientRectangle.Height))
            OwnerTest.StoreParameters()
            ' Clearing the reference makes any later call to myActivate or LookupRawDataHighlight
            ' return early.
            OwnerTest = Nothing
        End If
    End Sub

    Private Sub cmdDefineResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefineResults.Click
        ' Passes Nothing and an empty EventArgs because CustomizeResults uses neither argument.
        CustomizeResults(Nothing, New EventArgs)
    End Sub

#End Region

#Region "Hsweep Specific overrides"

#Region "For the custom displaySubset; otherwise just base()."

    ''' <summary>
    ''' Turns off manual Y scaling before the base adds the subset. If the resulting ManualMaxY is
    ''' still below MINFMRMax, the maximum is pinned at MINFMRMax; otherwise scaling stays
    ''' automatic.
    ''' </summary>
    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)

        With grfdata
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End With
        MyBase.AddSubset(ColResultsCount, colIDX, DataPointNum, subsnum)

        If grfdata.PeGrid.Configure.ManualMaxY < MINFMRMax Then
            grfdata.PeGrid.Configure.ManualMaxY = MINFMRMax
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.Max
        Else
            grfdata.PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
        End If
    End Sub

#End Region

#Region "GraphLookupRawDataHighlight"

    ''' <summary>
    ''' Returns a one-point array with the peak that fmrCalc.GetPeak finds for the given result and
    ''' column, using the test's myNV Max2F and Max2A values. It returns Nothing when there is no
    ''' test or no result.
    ''' </summary>
    Protected Overrides Function LookupRawDataHighlight(ByVal r As Quasi97.ResultNet, ByVal dtcol As Integer) As PointF()
        If OwnerTest Is Nothing Then
            Return Nothing
        End If

        If Not r Is Nothing Then
            Dim points(0) As PointF
            'get peak value of highlighted result
            points(0) = fmrCalc.GetPeak(r, dtcol, OwnerTest.myNV.Max2F, OwnerTest.myNV.Max2A)
            Return points
        Else
            Return Nothing
        End If
    End Function

#End Region

#End Region

End Class
