' The SpectrumAnalyzer hardware option's jobs, through its own classes as the host joins them.
Imports SpectrumAnalyzer

''' <summary>
''' Each started option is kept in opt so that Dispose, which xUnit calls after every test, releases
''' it even when an assertion fails.
''' </summary>
Public Class SpectrumAnalyzerTests
    Implements IDisposable

    Private opt As Object

    Public Sub Dispose() Implements IDisposable.Dispose
        If opt IsNot Nothing Then opt.Dispose()
    End Sub

    <Fact>
    Public Sub StartConnectsIdentifiesAndSetsTestDefaults()
        ' The instance is "address;model". FMR_BENCH_GPIB puts an E4440A at 18, so start-up must
        ' pick ClsSAE4440A, and the instrument must then answer averages 7 and gain 1.
        opt = StartAnalyzer("18;E4440A")
        Assert.IsType(Of ClsSAE4440A)(objDevice.SAType)
        Assert.Contains("E4440A", Ask("*IDN?"))
        Assert.Equal("7", Ask("AVER:COUN?"))
        Assert.Equal("1", Ask("POW:GAIN?"))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("18")>
    Public Sub AnInstanceWithoutAddressAndModelScansTheBus(ByVal instance As String)
        ' With no model in the instance, the device found on the bus decides. The bench's only
        ' device is an N9020A at 7, so that class is chosen and the gain band reads FULL.
        opt = StartAnalyzer(instance, "7:N9020A")
        Assert.IsType(Of ClsSAN9020A)(objDevice.SAType)
        Assert.Equal("FULL", Ask("POW:GAIN:BAND?"))
    End Sub

    <Fact>
    Public Sub AnUnknownModelGetsTheN9020ACommands()
        ' A model name that is not recognised falls back to ClsSAN9020A.
        opt = StartAnalyzer("18;XYZ")
        Assert.IsType(Of ClsSAN9020A)(objDevice.SAType)
    End Sub

    <Fact>
    Public Sub DetectDevicesListsTheAddresses()
        ' DetectAllNew fills the ByRef array with Nothing at index 0 and the addresses from index
        ' 1 on.
        opt = StartAnalyzer("18;E4440A", "18:E4440A,20:N9020A")
        Dim found() As String = Nothing
        opt.DetectAllNew(found)
        Assert.Equal({Nothing, "18", "20"}, found)
    End Sub

    <Fact>
    Public Sub UserMenuOptionsAreStoredAndRestored()
        opt = StartAnalyzer("18;E4440A")
        ' DoEvents lets the menu show before its controls change. Leaving the resolution box
        ' applies the menu, so with the pre-amp box checked the gain reads 0. Closing writes the
        ' INI, and a restart with keepIni must load all four values into curHDW.
        opt.ShowUserMenu()
        System.Windows.Forms.Application.DoEvents()
        Dim menu = gfrmUSer
        menu.ChkDoNotUsePreAmp.CheckState = CheckState.Checked
        menu.ChkMatchAvgtoRBW.CheckState = CheckState.Unchecked
        menu.TxtVideoBW.Text = "2.5"
        menu.TxtResolutionBW.Text = "0.3"
        LeaveBox(menu.TxtResolutionBW)
        Assert.Equal("0", Ask("POW:GAIN?"))
        menu.Close()
        Assert.Equal("True", GetDataFromIniFile(IniPath, "Options", "DoNotUseInternalPreAmp"))
        Assert.Equal("2.5", GetDataFromIniFile(IniPath, "Options", "VideoBandwith"))
        opt.Dispose()
        opt = StartAnalyzer("18;E4440A", keepIni:=True)
        Assert.True(curHDW.DoNotUseInternalPreAmp)
        Assert.False(curHDW.MatchAveragesToTestRBW)
        Assert.Equal(2.5F, curHDW.VideoBandWidth)
        Assert.Equal(0.3F, curHDW.ResolutionBandWidth)
    End Sub

    <Fact>
    Public Sub UserMenuOptionsAreStoredWhenNoIniExistsYet()
        ' With both INI copies deleted, closing the menu must create IniPath without a message and
        ' also store the GPIB address 18.
        opt = StartAnalyzer("18;E4440A")
        IO.File.Delete(IniPath)
        IO.File.Delete(IO.Path.Combine(My.Application.Info.DirectoryPath, "ExtSpectrumSetup.ini"))
        opt.ShowUserMenu()
        System.Windows.Forms.Application.DoEvents()
        gfrmUSer.TxtVideoBW.Text = "2.5"
        gfrmUSer.Close()
        Assert.Empty(QST.Messages)
        Assert.Equal("2.5", GetDataFromIniFile(IniPath, "Options", "VideoBandwith"))
        Assert.Equal("18", GetDataFromIniFile(IniPath, "Options", "GPIBAddress"))
    End Sub

    <Fact>
    Public Sub AMissingIniWarnsAndKeepsTheDefaults()
        ' With no INI, RestoreParameters opens exactly one box, which Answering closes. It returns
        ' False and leaves curHDW's defaults: averages matched to RBW, internal pre-amp used.
        opt = StartAnalyzer("18;E4440A")
        IO.File.Delete(IniPath)
        IO.File.Delete(IO.Path.Combine(My.Application.Info.DirectoryPath, "ExtSpectrumSetup.ini"))
        curHDW = New ClsExtHardware With {.VideoBandWidth = 0}
        Dim restored As Boolean = True
        Assert.Equal(1, Answering(Sub() restored = RestoreParameters(), Sub(box) box.Close()))
        Assert.False(restored)
        Assert.True(curHDW.MatchAveragesToTestRBW)
        Assert.False(curHDW.DoNotUseInternalPreAmp)
    End Sub

    <Fact>
    Public Sub DiagnosticsDriveTheAnalyzer()
        ' Write then Read puts the ID reply into ListResponse. A request for 50 points leaves 101
        ' as the actual count, and start 1 GHz becomes the first X value, 1E9 Hz.
        opt = StartAnalyzer("18;E4440A")
        opt.ShowDiagnostics()
        System.Windows.Forms.Application.DoEvents()
        Dim d = gFrmDiag
        d.TxtCommand.Text = "*IDN?"
        d.CmdWrite.PerformClick()
        d.CmdRead.PerformClick()
        Assert.Contains("E4440A", CStr(d.ListResponse.Items(0)))
        d.TxtStartFreq.Text = "1" : d.ChkStartFreq.Checked = True
        d.TxtStopFreq.Text = "5" : d.ChkStopFreq.Checked = True
        d.CmdSetValues.PerformClick()
        d.TxtSweepPoints.Text = "50"
        d.CmdSetSweepPoints.PerformClick()
        Assert.Contains("101", d.LblActualpoints.Text)
        d.CmdGetSpectrum2.PerformClick()
        With d.Pesgo1.PeData
            Assert.Equal(1000000000.0F, .X(0, 0))
            ' The bench's first peak, 4 GHz at no field, is the highest point.
            Dim top = Enumerable.Range(0, .Points).OrderByDescending(Function(i) .Y(0, i)).First()
            Assert.InRange(.X(0, top), 3.95E+9F, 4.05E+9F)
        End With
        ' The spectrum-modes list holds three entries. The bias delay reaches the host hardware as
        ' a 5 ms settle time, and the resolution offset shows in its label.
        d.CmdGetModes.PerformClick()
        Assert.Equal(3, d.CmbSpectrumModes.Items.Count)
        d.TxtBiasDelay.Text = "5"
        d.CmdSetBiasDelay.PerformClick()
        Assert.Equal(5.0F, QST.QSTHardware.ReadBiasSettleTime_ms)
        d.TxtResOffset.Text = "3"
        d.CmdSetResOffset.PerformClick()
        Assert.Contains("3", d.LblResOffset.Text)
    End Sub

    <Fact>
    Public Sub GoLocalBeforeAnyDeviceIsOpenReportsTheError()
        ' GpibDevice is cleared, and the bench holds only a 34401A at 25, so no analyzer device
        ' opens. Go Local must then report an error tagged with its handler's name.
        GpibDevice = Nothing
        opt = StartAnalyzer("", "25:34401A")
        opt.ShowDiagnostics()
        System.Windows.Forms.Application.DoEvents()
        gFrmDiag.CmdGoLocal.PerformClick()
        Assert.StartsWith("[CmdGoLocal_Click]", QST.LastMessage)
    End Sub

    ''' <summary>The diagnostics window swept 2-16 GHz at 701 points, in the data format given.</summary>
    Private Function Spectrum(ByVal format As String) As Gigasoft.ProEssentials.PesgoData
        ' The order matters: range and point count are set before the data format, and the format
        ' before the fetch, so the trace read holds 701 points from 2 to 16 GHz.
        opt.ShowDiagnostics()
        Dim d = gFrmDiag
        d.TxtStartFreq.Text = "2" : d.ChkStartFreq.Checked = True
        d.TxtStopFreq.Text = "16" : d.ChkStopFreq.Checked = True
        d.CmdSetValues.PerformClick()
        d.TxtSweepPoints.Text = "701"
        d.CmdSetSweepPoints.PerformClick()
        d.CmbDataReturnFormat.Text = format
        d.CmdDataFormat.PerformClick()
        d.CmdGetSpectrum.PerformClick()
        Return d.Pesgo1.PeData
    End Function

    <Fact>
    Public Sub GetSpectrumPlotsEveryTracePoint()
        opt = StartAnalyzer("18;E4440A")
        ' 701 points over 2–16 GHz put the last point, index 700, at 16E9 Hz.
        Dim data = Spectrum("ASCii")
        Assert.Equal(701, data.Points)
        Assert.Equal(16000000000.0F, data.X(0, 700))
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(350)>
    Public Sub AShortenedTraceKeepsTheSweepFrequencies(ByVal n As Integer)
        ' 701 points over 14 GHz are spaced 20 MHz apart. Asking for n points must give upper
        ' bound n-1, with row 1 on the sweep grid within 10 kHz; for example k=350 sits at 9 GHz.
        opt = StartAnalyzer("18;E4440A")
        objDevice.SetStartFrequency(2000000000.0F)
        objDevice.SetStopFrequency(16000000000.0F)
        objDevice.SetNumberOfSweepPoints(701)
        Dim trace(,) As Double = Nothing
        objDevice.GetSingleSpectrumTrace(trace, n)
        Assert.Equal(n - 1, trace.GetUpperBound(1))
        For k = 0 To n - 1
            Assert.InRange(trace(1, k) - (2000000000.0 + k * 20000000.0), -10000.0, 10000.0)
        Next
    End Sub

    <Fact>
    Public Sub TheBinaryTraceFormatsGiveTheAsciiTrace()
        opt = StartAnalyzer("18;E4440A")
        ' The ASCII trace is the reference. Each binary format must give the same point count,
        ' match every point within 0.001 and raise no message.
        Dim data = Spectrum("ASCii"), ascii = Enumerable.Range(0, data.Points).Select(Function(i) data.Y(0, i)).ToArray()
        For Each dataFormat In {"INTeger,32", "REAL,32", "REAL,64"}
            data = Spectrum(dataFormat)
            Assert.Equal(ascii.Length, data.Points)
            For i = 0 To ascii.Length - 1
                Assert.Equal(CDbl(ascii(i)), CDbl(data.Y(0, i)), 0.001)
            Next
        Next
        Assert.Empty(QST.Messages)
    End Sub
End Class
