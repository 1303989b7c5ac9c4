' Holds the module-wide state and helpers shared by the FMR test code: the host application object
' qst, the active and the two per-analyzer filter settings, analyzer and field-control handles,
' and the current amplitude-unit suffixes. ModifyAmpUnits renames the results of this module's
' tests listed in TestListCol when the amplitude unit changes, then records the new unit in the
' settings and in Unit/UnitMHz. ModifyDataForAmpUnits converts measured amplitudes into whichever
' unit gFMRSettings holds. The other routines show messages through qst when it is set, validate
' ranges, split strings, convert between DataTables and arrays, and set up ProEssentials graphs.
' PlotSubset grows a graph's shared point buffers so several results can be drawn as subsets.
Option Strict Off
Option Explicit On

Imports System.Reflection

Module modMain
    ''' <summary>
    ''' Host application object; when it is Nothing, MyMesgBox and ExceptionHandler fall back to
    ''' MsgBox and SetStatusMessage does nothing.
    ''' </summary>
    Public qst As Quasi97.Application

    ''' <summary>
    ''' Prefix passed to ExceptionHandler as the error source from this module.
    ''' </summary>
    Private Const ErrModID As String = "modMain: "
    ''' <summary>
    ''' Native sort; the caller passes the first array element ByRef so the native routine receives
    ''' the array's storage, and StartIDX/EndIDX bound the range.
    ''' </summary>
    Public Declare Sub quickSort Lib "ISIServModC.dll" (ByRef Arr As Double, ByVal StartIDX As Integer, ByVal EndIDX As Integer)
    ''' <summary>
    ''' Native linear fit of N points from x and y, each passed by its first element; offset, slope
    ''' and r-squared come back through the ByRef arguments.
    ''' </summary>
    Public Declare Function RegressionLin Lib "ISIServModC.dll" (ByRef x As Double, ByRef y As Double, ByVal N As Integer, ByRef Offs As Double, ByRef slope As Double, ByRef rsq As Double) As Short
    Public gshowderiv As Boolean
    Public gSettingsMenu As New FMRApp.frmFilter

    ''' <summary>
    ''' Each member is a distinct power of two, so flags combine with Or and are tested
    ''' independently with And.
    ''' </summary>
    Public Enum TestFeatures As UInteger
        SweepEnab = &H1
        SweepBiasEnab = &H2
        SweepRegistersEnab = &H4
        StaticHeadCapable = &H8
        AdaptiveParameters = &H10
        parametersregistered = &H20
        localAbort = &H40
    End Enum

    ''' <summary>
    ''' Holds the three largest peaks, each with amplitude, frequency and pw50, plus a weight per
    ''' peak; every field has type T.
    ''' </summary>
    Public Class FMRBasicResult(Of T)
        Public MaxPeakAmp, MaxFreq, maxpw50, Max2Amp, Max2Freq, max2pw50, Max3Amp, Max3Freq, max3pw50, pkweight1, pkweight2, pkweight3 As T
    End Class
    Public AssyName As String = "FMRApp"
    ''' <summary>
    ''' Active settings; ModifyDataForAmpUnits and ApplytypicalGraphSettings read its AmpUnit.
    ''' </summary>
    Public gFMRSettings As New ClsFilterSettings
    ''' <summary>
    ''' Per-analyzer settings; ModifyAmpUnits keeps both AmpUnit values in step with the renamed
    ''' results.
    ''' </summary>
    Public IntFMRSettings As New ClsFilterSettings
    Public ExtFMRSettings As New ClsFilterSettings
    Public Const MINFMRMax As Single = 3.0

    Public Enum StressMode As Short
        strStoreParams = 1
        strrestoreparams = 2
        strRunStress = 3
    End Enum
    Public Enum FMRShowOpts As Short
        Raw = 0
        Filtered = 1
        peakdet = 2
        peakdet2 = 3
    End Enum
    Public Const MR1 As Short = 0
    Public Const MR2 As Short = 1
    Public Const MR1MR2 As Short = 2
    Public Const CONFIGHSA As Short = 1
    Public Const CONFIG2XBAR As Short = 4
    Public Const Manufacturer As String = "Sample Instruments Co"
    Public FSBPresent As Boolean
    Public SAPresent As Boolean
    Public LicenseProblemAbort As Boolean
    Public ExternalSpectrumCapable As Boolean
    Public SA As clsSA2010
    Public SAInt As clsSA2010
    Public SAExt As clsSA2010
    Public FldCntrl As clsFieldControl

    ''' <summary>
    ''' Result-name suffixes such as " (nV)" and " (nV*MHz)", set by ModifyAmpUnits only after a
    ''' matching test was found.
    ''' </summary>
    Public Unit, UnitMHz As String
    ''' <summary>
    ''' Test names that ModifyAmpUnits looks up in the host to rename results.
    ''' </summary>
    Public TestListCol As New List(Of String)


    Public Sub Main()
    End Sub

    'Global ShowForm subroutine
    Public Sub GShowForm(Of T As Form)(ByRef gf As T)
        ' Create the form if it is not already created
        If gf Is Nothing OrElse gf.IsDisposed Then gf = CType(Activator.CreateInstance(GetType(T)), T)
        ' Display the form
        gf.Show()
        ' Return the form to Normal state if it is minimized
        If gf.WindowState = FormWindowState.Minimized Then gf.WindowState = FormWindowState.Normal
        ' Select the form
        gf.Select()
        ' Bring the form the the front of the z-order
        gf.BringToFront()
    End Sub
    ''' <summary>
    ''' Stays empty until GetAppDataPath runs.
    ''' </summary>
    Public AppDataPath As String = ""

    Public Sub GetAppDataPath()
        Dim dpath As String

        ' The trailing backslash joins the shared program-data folder to the vendor subfolder
        ' appended next.
        dpath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\"
        AppDataPath = dpath & "Sample Instruments Co\Quasi97"
    End Sub


    ''' <summary>
    ''' Eight entries, indices 0 to 7; each is Color.Empty until InitVividColors runs.
    ''' </summary>
    Public VividColors(7) As System.Drawing.Color
    Public Sub InitVividColors()

        VividColors(0) = Color.FromArgb(0, 0, 255)
        VividColors(1) = Color.FromArgb(0, 136, 0)
        VividColors(2) = Color.FromArgb(204, 0, 0)
        VividColors(3) = Color.FromArgb(238, 136, 0)
        VividColors(4) = Color.FromArgb(0, 136, 136)
        VividColors(5) = Color.FromArgb(204, 0, 136)
        VividColors(6) = Color.FromArgb(15, 255, 0)
        VividColors(7) = Color.FromArgb(0, 0, 0)

    End Sub
    ''' <summary>
    ''' Replaces the old unit suffix with the new one in three places per test: the host's result
    ''' names, the test's NativeResults, and the string fields of its myNV object. The test then
    ''' rebuilds its name dictionary and stores parameters. Returns True when a test in TestListCol
    ''' has this module's ID, even if no name changed. Example: old unit nV, new dB turns "Amp (nV)"
    ''' into "Amp (dB)" and "Area (nV*MHz)" into "Area (dB*MHz)".
    ''' </summary>
    Public Function ModifyAmpUnits(ByRef UnitName As String, ByRef FilterSettings As ClsFilterSettings) As Boolean
        Dim uname, uname2 As String
        Dim prevuname, prevuname2 As String
        Dim i, ic, rc, it As Integer
        Dim curnamem As String
        Dim Test As Quasi97.TestShell
        Dim tst As Quasi97.clsQSTTestNET
        Dim tname As String
        Dim setupnum As Short
        Dim u As String

        Dim bret As Boolean = False
        ' The old suffixes come from FilterSettings, so its AmpUnit must still hold the unit the
        ' names carry now.
        u = FilterSettings.AmpUnit
        prevuname = " (" & u & ")"
        prevuname2 = " (" & u & "*MHz)"

        uname = " (" & UnitName & ")"

        uname2 = " (" & UnitName & "*MHz)"

        For it = 0 To TestListCol.Count - 1
            tname = TestListCol(it)
            Test = qst.QuasiParameters.TestObj(tname, -1)
            If Test.ModuleID = "FMRApp.Application" Then
                For setupnum = 1 To Test.NumberOfSetups
                    tst = Test.TestPtr
                    rc = tst.colResultNames.Count
                    ' A test with no result names is skipped whole: its NativeResults and stored
                    ' parameters are left as they are.
                    If rc <> 0 Then
                        For ic = 0 To rc - 1
                            curnamem = tst.colResultNames.item(ic).ResultID
                            ' For ordinary units the plain suffix " (u)" cannot end a name that
                            ' ends in "*MHz)", so the two branches never match the same name.
                            If Microsoft.VisualBasic.Right(curnamem, Len(prevuname)) = prevuname Then
                                curnamem = Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname)) & uname
                                tst.colResultNames.item(ic).ResultID = curnamem
                            ElseIf Microsoft.VisualBasic.Right(curnamem, Len(prevuname2)) = prevuname2 Then
                                curnamem = Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname2)) & uname2
                                tst.colResultNames.item(ic).ResultID = curnamem
                            End If
                        Next
                        ' The cast requires the test object to be an FMRSuiteTest; any other type
                        ' throws here.
                        With CType(tst, FMRSuiteTest).ResultDefs
                            For i = 0 To .NativeResults.Count - 1
                                curnamem = .NativeResults(i).Name
                                If Microsoft.VisualBasic.Right(curnamem, Len(prevuname)) = prevuname Then
                                    curnamem = Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname)) & uname
                                    .NativeResults(i).Name = curnamem
                                ElseIf Microsoft.VisualBasic.Right(curnamem, Len(prevuname2)) = prevuname2 Then
                                    curnamem = Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname2)) & uname2
                                    .NativeResults(i).Name = curnamem
                                End If
                            Next
                            ' The test adds its results under its myNV names, looked up in NRDict, so
                            ' those are renamed too.
                            Dim nv As Object = tst.GetType().GetField("myNV").GetValue(tst)
                            ' GetField and GetFields without binding flags see only public fields,
                            ' so the field must be public and named exactly myNV.
                            For Each f In nv.GetType().GetFields()
                                curnamem = f.GetValue(nv)
                                If Microsoft.VisualBasic.Right(curnamem, Len(prevuname)) = prevuname Then
                                    f.SetValue(nv, Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname)) & uname)
                                ElseIf Microsoft.VisualBasic.Right(curnamem, Len(prevuname2)) = prevuname2 Then
                                    f.SetValue(nv, Microsoft.VisualBasic.Left(curnamem, Len(curnamem) - Len(prevuname2)) & uname2)
                                End If
                            Next
                            ' Must follow the renames so the dictionary keys match the new names.
                            .RebuildNRDict()
                        End With
                        tst.StoreParameters()
                    End If
                Next
                bret = True
            End If
        Next
        ' When no matching test was found, the settings and suffixes keep the old unit, so the
        ' next call still matches the current names.
        If bret = True Then
            FilterSettings.AmpUnit = UnitName
            ' The result names are shared by both analyzers, so both sets take the unit.
            IntFMRSettings.AmpUnit = UnitName : ExtFMRSettings.AmpUnit = UnitName
            Unit = uname
            UnitMHz = uname2
        End If

        Return bret
    End Function

    ''' <summary>
    ''' Converts amplitudes in place by gFMRSettings.AmpUnit: nV leaves them, dB takes 20*log10 of
    ''' each, and nV^2 squares each less the squared offset. Offset is converted along with the data
    ''' so it stays in the same unit, and any other unit string leaves both untouched.
    ''' </summary>
    Public Sub ModifyDataForAmpUnits(ByRef AmpData() As Double, ByRef Offset As Double)

        Dim i, maprow As Integer, indarr(), signalstr As String
        Dim minamp As Double
        '***********************************************
        Select Case gFMRSettings.AmpUnit
            Case "nV"
            Case "dB"
                minamp = AmpData(0)
                signalstr = ""
                ' If no sample is positive, minamp stays 1e6, so every non-positive point becomes
                ' 20*log10(1e6) = 120 dB.
                minamp = 1000000.0
                For i = 0 To UBound(AmpData)
                    ' Zero or negative samples have no logarithm, so their indices are collected
                    ' in a semicolon list and later set to the dB value of the smallest positive
                    ' sample. Example: {4, 0, 10} gives minamp 4, so index 1 becomes 20*log10(4) ≈
                    ' 12.04 dB.
                    If AmpData(i) <= 0 Then
                        signalstr = signalstr & CStr(i) & ";" 'store the indices to set as minamp
                    Else
                        If AmpData(i) < minamp Then
                            minamp = AmpData(i)
                        End If
                        ' Math.Log is the natural log; dividing by Math.Log(10) gives log10, so
                        ' 1000 nV becomes 60 dB.
                        AmpData(i) = 20 * (Math.Log(AmpData(i))) / Math.Log(10)
                    End If
                Next
                If signalstr <> "" Then
                    ' Drops the trailing semicolon so Split yields no empty last element for CInt.
                    signalstr = Mid(signalstr, 1, Len(signalstr) - 1)
                    indarr = Split(signalstr, ";")
                    For i = 0 To UBound(indarr)
                        maprow = CInt(indarr(i))
                        AmpData(maprow) = 20 * Math.Log(minamp) / Math.Log(10)
                    Next
                End If
                ' The offset is reported as the baseline noise, in the same unit.
                If Offset > 0 Then Offset = 20 * Math.Log(Offset) / Math.Log(10)

            Case "nV^2" 'calculate amp squared

                For i = 0 To UBound(AmpData)
                    ' Subtracting the squared offset removes the baseline power, and negatives are
                    ' clamped to 0. Example: amplitude 5 with offset 3 gives 25 - 9 = 16, while
                    ' amplitude 2 gives 4 - 9, clamped to 0.
                    AmpData(i) = AmpData(i) ^ 2 - (Offset ^ 2)
                    If AmpData(i) < 0 Then AmpData(i) = 0
                Next
                ' Squared only after the loop, so every point uses the original offset.
                Offset = Offset ^ 2
        End Select
    End Sub

    Public Sub ExceptionHandler(ByVal ex As Exception, ByVal ErrSource As String, ByVal FuncName As String)
        If qst IsNot Nothing Then
            ' Shows the message and the stack trace in the host's dialog when a host is attached,
            ' otherwise in a plain MsgBox.
            qst.UserMsgBox("[" & FuncName & "] " & ex.Message & Chr(13) & ex.StackTrace & Chr(13), 0, AssyName, 0)
        Else
            MsgBox("[" & FuncName & "] " & ex.Message & Chr(13) & ex.StackTrace & Chr(13), , AssyName)
        End If
    End Sub

    ''' <summary>
    ''' Passes the bounds as a single inclusive min,max pair to the subset overload.
    ''' </summary>
    Public Function ValidateItem(Of T As IComparable)(ByRef item As T, ByVal min As T, ByVal max As T, ByVal label As String) As Boolean
        Return ValidateItem(item, label, New T() {min, max})
    End Function

    ''' <summary>
    ''' subsets holds inclusive ranges as consecutive min,max pairs, and item passes if it lies in
    ''' any one of them. Example: {1,5,10,20} accepts 3 and 15 but rejects 7, and the message lists
    ''' "1 .. 5; 10 .. 20; ". An odd count makes subsets(i + 1) throw, which ExceptionHandler
    ''' reports, and the call returns False.
    ''' </summary>
    Public Function ValidateItem(Of T As IComparable)(ByRef item As T, ByVal label As String, ByVal subsets() As T) As Boolean
        Dim found As Boolean
        Dim i As Integer
        Dim msg As String
        Dim ret As Boolean = False
        Dim maxval, minval As T
        Try
            msg = label & ". " & item.ToString() & " is out of range: "
            found = False
            For i = 0 To UBound(subsets) Step 2
                minval = subsets(i)
                maxval = subsets(i + 1)
                msg = msg & minval.ToString() & " .. " & maxval.ToString() & "; "
                If item.CompareTo(minval) >= 0 And item.CompareTo(maxval) <= 0 Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MyMesgBox(msg, MsgBoxStyle.Information, AssyName)
                Return ret
            End If
            ret = True
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "ValidateItem")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the text before the first delimiter and leaves the rest in sLine. Only the first
    ''' character of sDelim counts, and an empty sDelim means a space. Example: "a,b,c" with ","
    ''' returns "a" and leaves "b,c"; with no delimiter left, the whole line is returned and sLine
    ''' becomes empty.
    ''' </summary>
    Public Function ParseNext(ByRef sLine As String, ByRef sDelim As String) As String
        Dim pos As Short
        Dim rest, token, delim As String
        If sDelim = "" Then
            delim = " "
        Else
            delim = Left(sDelim, 1)
        End If
        pos = InStr(sLine, delim)
        If pos <> 0 Then
            token = Left(sLine, pos - 1)
            rest = Right(sLine, Len(sLine) - pos)
        Else
            token = sLine
            rest = ""
        End If
        sLine = rest
        ParseNext = token
    End Function

    Public Sub SetStatusMessage(ByRef msg As String)
        If qst IsNot Nothing Then
            qst.QstStatus.Message = msg
        End If
    End Sub

    ''' <summary>
    ''' With a host attached, the host's dialog result is cast to MsgBoxResult; otherwise MsgBox is
    ''' used.
    ''' </summary>
    Public Function MyMesgBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef title As String = "FMRApp") As MsgBoxResult
        Dim ret As MsgBoxResult
        If qst Is Nothing Then
            ret = MsgBox(Prompt, style, title)
        Else
            ret = CType(qst.UserMsgBox(Prompt, style, title, 0), MsgBoxResult)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' dest is reallocated to src's length, so the caller's array is replaced rather than reused.
    ''' </summary>
    Public Sub ArrayCopy(ByVal src() As Double, ByRef dest() As Double)
        ReDim dest(UBound(src))
        System.Array.Copy(src, dest, src.Length)
    End Sub

    ''' <summary>
    ''' Sizes the array rows by columns from the table and converts each cell with CDbl, so a DBNull
    ''' or non-numeric cell throws.
    ''' </summary>
    Public Sub CopyRsltData(ByVal Data As DataTable, ByRef SpectraArray(,) As Double)

        Dim i, j As Integer
        Dim rw As DataRow

        ReDim SpectraArray(Data.Rows.Count - 1, Data.Columns.Count - 1)

        For i = 0 To UBound(SpectraArray, 1)
            rw = Data.Rows(i)
            For j = 0 To UBound(SpectraArray, 2)
                SpectraArray(i, j) = CDbl(rw.Item(j))
            Next
        Next
    End Sub


    ''' <summary>
    ''' Same conversion as CopyRsltData, but a table with no rows or no columns returns a 1x1 array
    ''' holding 0.
    ''' </summary>
    Public Function GetVariantArray(ByRef dt As DataTable) As Double(,)
        Dim ar(,) As Double
        Dim i, j As Integer
        Dim rw As DataRow

        If dt.Rows.Count = 0 Or dt.Columns.Count = 0 Then
            Dim sgl(0, 0) As Double
            sgl(0, 0) = 0
            Return sgl
        End If

        ReDim ar(dt.Rows.Count - 1, dt.Columns.Count - 1)

        For i = 0 To UBound(ar, 1)
            rw = dt.Rows(i)
            For j = 0 To UBound(ar, 2)
                ar(i, j) = CDbl(rw.Item(j))
            Next
        Next
        Return ar
    End Function


    ''' <summary>
    ''' Adds unnamed columns until the table covers the array's second dimension, then replaces all
    ''' rows. Existing columns beyond the array are left unset in the new rows. Returns 0 on every
    ''' path, including a Nothing table.
    ''' </summary>
    Public Function SetfromVariantArray(ByRef sourceAr(,) As Double, ByRef targetDT As DataTable) As Short
        Dim i, j As Integer

        If targetDT Is Nothing Then Return 0

        ' Stops once the last column index reaches the array's last column index.
        Do Until targetDT.Columns.Count - 1 >= UBound(sourceAr, 2)
            targetDT.Columns.Add()
        Loop
        targetDT.Rows.Clear()

        Dim rw As DataRow
        For i = 0 To UBound(sourceAr, 1)
            rw = targetDT.NewRow
            For j = 0 To UBound(sourceAr, 2)
                rw.Item(j) = sourceAr(i, j)
            Next
            targetDT.Rows.Add(rw)
        Next

        Return 0
    End Function

    'helper function to force a rebind
    Public Sub DGVRebind(ByRef dgv As DataGridView)
        Dim bsrc As Object
        ' Clearing and reassigning DataSource makes the grid rebuild its rows and columns from the
        ' same source.
        bsrc = dgv.DataSource
        dgv.DataSource = Nothing
        dgv.DataSource = bsrc
        dgv.Refresh()
    End Sub

    Public Sub DoubleBufferedDGV(ByRef dgv As DataGridView, ByVal setting As Boolean)
        Dim dgvType As Type = dgv.[GetType]()
        ' DoubleBuffered is protected on Control, so it is reached through reflection with the
        ' NonPublic flag.
        Dim pi As PropertyInfo = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        pi.SetValue(dgv, setting, Nothing)
    End Sub


    ''' <summary>
    ''' Resets a graph to a one-point, one-subset line plot with manual scaling off and zooming on.
    ''' The y label takes the current amplitude unit, so the graph needs this call again after the
    ''' unit changes. The null values, 0 for x and -2000000 for y, are what PlotSubset writes to pad
    ''' unused points.
    ''' </summary>
    Public Sub ApplytypicalGraphSettings(ByVal pesgo As Gigasoft.ProEssentials.Pesgo)
        With pesgo
            .PeString.YAxisLabel = "Amplitude (" & gFMRSettings.AmpUnit & ")"
            .PeString.XAxisLabel = "Frequency (GHz)"
            .PePlot.Method = Gigasoft.ProEssentials.Enums.SGraphPlottingMethod.Line
            .PePlot.PointSize = Gigasoft.ProEssentials.Enums.PointSize.Micro
            .PePlot.Option.NullDataGaps = False
            .PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
            .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Normal
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 1
            .PeConfigure.PrepareImages = True
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = Gigasoft.ProEssentials.Enums.CursorPromptStyle.XYValues
            .PeData.SubsetByPoint = True
            .PeData.NullDataValueX = 0
            .PeData.NullDataValue = -2000000
            .PeData.ScaleForXData = 0 'all x similar often
            .PeData.ScaleForYData = 0
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.AutoScaleData = False
            .PePlot.Option.CurveGranularity = Gigasoft.ProEssentials.Enums.CurveGranularity.Medium
            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None
            .PeLegend.SubsetsToLegend(0) = -1
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
    End Sub

    ''' <summary>
    ''' Clears the first panel of pnlparamresult, moves paramMenu into it, and sizes both splitters
    ''' from the menu's AutoScrollMinSize plus margins. Example: pnlMain 1000 wide with a 300-wide
    ''' menu and 6 of margin puts the splitter at 694, leaving the menu's width to the second panel.
    ''' </summary>
    Public Sub InitDefaultTestForm(ByVal frm As UserControl, ByVal pnlMain As SplitContainer, _
                                    ByVal pnlparamresult As SplitContainer, _
                                    ByVal paramMenu As Panel)
        Dim t As SplitterPanel
        t = pnlparamresult.Panel1
        ' Removes controls from index 0 until the panel is empty.
        While (t.Controls.Count > 0)
            t.Controls.RemoveAt(0)
        End While
        frm.Controls.Remove(paramMenu)
        t.Controls.Add(paramMenu)
        pnlMain.Dock = DockStyle.Fill
        pnlparamresult.SplitterDistance = paramMenu.AutoScrollMinSize.Height + paramMenu.Margin.Size.Height
        pnlMain.SplitterDistance = pnlMain.Width - (paramMenu.AutoScrollMinSize.Width + paramMenu.Margin.Size.Width)
        paramMenu.Dock = DockStyle.Fill
        t.AutoScroll = True
    End Sub


    ''' <summary>
    ''' Writes one result's curve into graph subset CurSubsNum. The graph keeps all subsets in one
    ''' flat array of Points values each, so subset k starts at Points*k. A new result gets base
    ''' subset 0 if it is the first, otherwise the current subset count, and subsNum offsets from
    ''' that base. FullResetRet is set True when a result is new or Points grows, and it is never
    ''' cleared here.
    ''' </summary>
    Public Sub PlotSubset(ByVal grf As Gigasoft.ProEssentials.Pesgo, ByVal subsNum As Integer, _
                           ByVal rslt As Quasi97.ResultNet, ByVal XData() As Single, ByVal YData() As Single, _
                           ByVal MultipleResultsExist As Boolean, ByRef CurSubsNum As Integer, _
                            ByRef FullResetRet As Boolean, ByRef SubsetRsltCrossRef As List(Of Quasi97.ResultNet))
        Dim curSubset As Integer
        With grf

            ' Matches by reference, so the same ResultNet object keeps the same base subset.
            curSubset = SubsetRsltCrossRef.FindIndex(Function(r) r Is rslt)
            If curSubset < 0 Then
                If SubsetRsltCrossRef.Count = 0 Then
                    curSubset = 0
                Else
                    curSubset = .PeData.Subsets
                End If
                SubsetRsltCrossRef.Add(rslt)
                .PeData.RandomSubsetsToGraph(-1) = 0
                FullResetRet = True
            End If


            Dim NullX, NullY As Double
            NullX = .PeData.NullDataValueX
            NullY = .PeData.NullDataValue

            Dim updtpts As Integer = 0
            ' Points only grows: a longer curve widens every subset, and a shorter one is padded
            ' with nulls below.
            If (.PeData.Points < UBound(XData) + 1) Then
                If MultipleResultsExist = True Then
                    Dim j As Integer
                    Dim prepts As Integer = .PeData.Points 'keep track of points hence subset offset
                    Dim tXda(), tYda() As Single
                    ' Snapshot of both flat arrays in the old layout, taken before Points changes.
                    ReDim tXda(.PeData.Points * .PeData.Subsets - 1), tYda(UBound(tXda))
                    Gigasoft.ProEssentials.Api.PEvgetW(.PeSpecial.HObject, 2135, tXda)
                    Gigasoft.ProEssentials.Api.PEvgetW(.PeSpecial.HObject, 2140, tYda)

                    .PeData.Points = 1 + UBound(XData)
                    ' After resizing, both arrays are filled with the null values so unfilled
                    ' slots read as gaps.
                    Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2135, 0, .PeData.Points * .PeData.Subsets, 0, NullX)
                    Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2140, 0, .PeData.Points * .PeData.Subsets, 0, NullY)

                    Dim tX(.PeData.Points - 1), tY(UBound(tX)) As Single
                    ' Example: 2 subsets of 3 points growing to 5 move subset 1's old points from
                    ' 3..5 to 5..7, leaving 8..9 null.
                    For j = 0 To .PeData.Subsets - 1
                        'copy over old results per pt per subset
                        Array.ConstrainedCopy(tXda, j * prepts, tX, 0, prepts)
                        Array.ConstrainedCopy(tYda, j * prepts, tY, 0, prepts)

                        Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2135, .PeData.Points * j, prepts, tX, 0)
                        Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2140, .PeData.Points * j, prepts, tY, 0)
                    Next
                Else
                    .PeData.Points = 1 + UBound(XData)
                End If
                FullResetRet = True
            End If

            ' Count of null pad points after this curve; positive only when the curve is shorter
            ' than Points. Example: Points 100 with 80 values gives 20.
            updtpts = updtpts + .PeData.Points - (XData.Length)
            CurSubsNum = curSubset + subsNum
            ' The subset count and the cross-reference list grow to cover the target subset.
            If CurSubsNum >= .PeData.Subsets Then .PeData.Subsets = CurSubsNum + 1
            If CurSubsNum >= SubsetRsltCrossRef.Count Then SubsetRsltCrossRef.Add(rslt)
            If CurSubsNum < 0 Then CurSubsNum = 0

            Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2135, .PeData.Points * CurSubsNum, UBound(XData) + 1, XData, 0)
            Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2140, .PeData.Points * CurSubsNum, UBound(YData) + 1, YData, 0)

            'update none null values/data for subset
            If updtpts > 0 Then
                ' Nulls the tail of this subset so values left from a longer earlier curve are not
                ' drawn.
                Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2135, .PeData.Points * CurSubsNum + XData.Length, updtpts, 0, NullX)
                Gigasoft.ProEssentials.Api.PEvsetEx(.PeSpecial.HObject, 2140, .PeData.Points * CurSubsNum + YData.Length, updtpts, 0, NullY)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Appends _2, _3 and so on until the name is free. Example: with "Freq" and "Freq_2" present,
    ''' the new column is "Freq_3".
    ''' </summary>
    Public Sub AddNonUnique(ByRef Columns As DataColumnCollection, ByVal colName As String, ByVal colType As Type)
        Dim cntr As Integer = 2
        Dim strapp As String = ""
        Do While Columns.Contains(colName & strapp)
            strapp = "_" & cntr.ToString
            cntr = cntr + 1
        Loop
        Columns.Add(colName & strapp, colType)
    End Sub

End Module
