' FMRApp's tests on the external analyzer (the SpectrumAnalyzer option "FMR2", ClsExtHardware), and
' the unit and grid rules of its GetTrace.
Imports FMRApp
Imports SimulatedBench
Imports SpectrumAnalyzer

''' <summary>
''' Drives FMRApp against the simulated bench, whose GPIB analyzers are listed in the analyzers
''' string with the address first, while the instance string gives the address the app talks to.
''' Choose switches the FMR settings between the internal analyzer (index 0) and the external one
''' (index 1). The run tests then check the FMRS peaks, the analyzer state read back with Ask, and
''' the host's message list. The GetTrace tests call the current hardware object directly with
''' ReturnDataUnprocessed set, and compare each returned point with Bench.Amplitude within one or
''' two percent.
''' </summary>
Public Class ExternalAnalyzerTests

    Private Function StartWithAnalyzer(ByVal instance As String, Optional ByVal analyzers As String = "18:E4440A") As FMRApp.Application
        Dim app = StartModule(instance, analyzers)
        ' Cleared after StartModule, so the licence flag is off when the test begins.
        LicenseProblemAbort = False
        Return app
    End Function

    ''' <summary>Chooses the analyzer in the FMR settings' "Spectrum Analyzer To Use".</summary>
    Private Sub Choose(ByVal app As FMRApp.Application, ByVal index As Integer)
        ' The combo's new index is set while the settings window is open, and it takes effect when
        ' the window closes. After this call, index 1 makes SA.FMRHDW the external hardware object
        ' with ExtFMRSettings, and index 0 brings back IntFMRSettings.
        app.ShowSettings()
        gSettingsMenu.CmbSpectrumAnalyzerToUse.SelectedIndex = index
        gSettingsMenu.Close()
    End Sub

    ''' <summary>Runs FMRS at 500 Oe and checks its three peaks against the bench's, within the 50 MHz step.</summary>
    Private Sub RunFMRSAndCheckPeaks(ByVal app As FMRApp.Application)
        Dim test As FMRSTest = AddTest(app, "FMRS")
        test.Field = 500
        test.RunTest()
        Dim r = test.colResults(0).Results.Rows
        Dim names = {"Max Peak", "2nd Peak", "3rd Peak"}
        For i = 0 To 2
            ' Column 8 of the result row is the first cycle's value. The expected peak is sqrt(F0²
            ' + K·500). For example, a bench peak with F0 4 GHz and K 0.004 gives sqrt(16 + 2) ≈
            ' 4.243 GHz, and the tolerance is ±0.05 GHz.
            Assert.InRange(CDbl(r.Find(names(i) & " Frequency (GHz)")(8)) - Math.Sqrt(Bench.Peaks(i).F0 ^ 2 + Bench.Peaks(i).K * 500), -0.05, 0.05)
        Next
    End Sub

    <Fact>
    Public Sub ChoosingTheExternalAnalyzerSwitchesToThePlugInAndItsSettings()
        Dim app = StartWithAnalyzer("18;E4440A")
        Choose(app, 1)
        Assert.Same(curHDW, SA.FMRHDW)
        Assert.Same(ExtFMRSettings, gFMRSettings)
        ' The option's device records the choice as well, so the hardware layer and the settings
        ' agree.
        Assert.Equal(1, FMRApp.qst.HOptionManager.GetPointerByFunction("FMR").GetHandle().Hardware.Devices(1).SelectedAnalyzer)
    End Sub

    <Theory>
    <InlineData("18;E4440A", "18:E4440A")>
    <InlineData("18;N9020A", "18:N9020A")>
    Public Sub FMRSOnTheExternalAnalyzerFindsTheBenchPeaksThroughGPIB(ByVal instance As String, ByVal analyzers As String)
        Dim app = StartWithAnalyzer(instance, analyzers)
        Choose(app, 1)
        RunFMRSAndCheckPeaks(app)
        Assert.Empty(FMRApp.qst.Messages)
        ' 351 sweep points is (18000 − 500) / 50 + 1, the same count as the first row of the grid
        ' theory below.
        Assert.Equal("351", Ask("SWE:POIN?"))
        Assert.Equal("16", Ask("AVER:COUN?"))
    End Sub

    ' The host's own analyzer option has switched to the external analyzer while the FMR settings
    ' name the internal one: the run takes its spectra on the internal one and switches back.
    <Theory>
    <InlineData("FMRS")>
    <InlineData("FMRSweep")>
    <InlineData("FMR Transfer")>
    <InlineData("RPL Stability")>
    Public Sub ARunUsesTheChosenAnalyzerAndPutsBackTheOneInUse(ByVal id As String)
        Dim app = StartWithAnalyzer("18;E4440A")
        Dim device = FMRApp.qst.HOptionManager.GetPointerByFunction("FMR").GetHandle().Hardware.Devices(1)
        Dim test As Quasi97.clsQSTTestNET = AddTest(app, id)
        ' Set late-bound because the variable has the base type. Each of the four test classes
        ' must accept FreqInc this way.
        CObj(test).FreqInc = 500.0F
        device.SelectedAnalyzer = 1S
        Dim used As New List(Of String)
        ' Records which analyzer object is in place at each new data point, so the assertions
        ' below check the analyzer used during the sweep, not just the one left at the end.
        AddHandler test.NewDataAvailable, Sub() used.Add(TypeName(SA.FMRHDW))
        test.RunTest()
        Assert.NotEmpty(used)
        Assert.All(used, Sub(name) Assert.Equal("clsSpectrum", name))
        ' The device's choice of analyzer (1) must still be in place after the run.
        Assert.Equal(1, device.SelectedAnalyzer)
        Assert.Same(curHDW, SA.FMRHDW)
        Assert.Empty(FMRApp.qst.Messages)
    End Sub

    <Fact>
    Public Sub ChoosingTheInternalAnalyzerAgainRunsOnIt()
        Dim app = StartWithAnalyzer("18;E4440A")
        Choose(app, 1)
        Choose(app, 0)
        ' With no GPIB analyzer left on the bench, the run can only pass by taking its spectra on
        ' the internal analyzer.
        Bench.Analyzers.Clear()
        RunFMRSAndCheckPeaks(app)
        Assert.Same(IntFMRSettings, gFMRSettings)
        Assert.Empty(FMRApp.qst.Messages)
    End Sub

    <Fact>
    Public Sub ARunWithNoAnalyzerAtTheAddressEndsWithTheMessage()
        Dim app = StartWithAnalyzer("18;E4440A", "19:E4440A")
        Choose(app, 1)
        AddTest(app, "FMRS").RunTest()
        ' The app asks address 18 (from the instance string) while the bench's only analyzer sits
        ' at 19, so the run ends in GetTrace's message.
        Assert.StartsWith("[GetTrace] No spectrum analyzer answers at GPIB address 18.", FMRApp.qst.LastMessage)
    End Sub

    <Theory>
    <InlineData("DBM", 4, 0, True, True)>
    <InlineData("V", 0, 0, False, True)>
    <InlineData("DBUV", 1, 0, False, False)>
    <InlineData("DBMA", 3, 20, True, True)>
    Public Sub GetTraceConvertsTheAnalyzerUnitToTheAskedOne(ByVal unit As String, ByVal ampUnits As Short, ByVal gain As Single, ByVal skipOff As Boolean, ByVal skipAdd As Boolean)
        StartAnalyzer("18;E4440A")
        Dim f() As Double = Nothing, a(,) As Double = Nothing
        With curHDW
            .MeterAmpYUnit = unit : .AmpUnits = ampUnits : .ACGaindB = gain
            .SkipBiasOffSubtract = skipOff : .SkipAddBaseLine = skipAdd : .ReturnDataUnprocessed = True
            .GetTrace(3000, 5000, 20, 4, f, a, 0)
        End With
        For i = 0 To 100
            ' The expected value is the bench amplitude b. Only when SkipBiasOffSubtract is off
            ' and SkipAddBaseLine is on is the noise taken out in quadrature, as sqrt(b² −
            ' Noise²). The result is then divided by the gain (20 dB divides by 10) and scaled
            ' from nV to V.
            Dim b = Bench.Amplitude(f(i) / 1000), e = If(skipOff Or Not skipAdd, b, Math.Sqrt(b * b - Bench.Noise ^ 2)) / 10 ^ (gain / 20) * 0.000000001
            ' AmpUnits 0 compares in volts, 1 in 20·log10 of volts, and any other value in nV. A
            ' 3000 to 5000 MHz trace in 20 MHz steps has 101 points, indices 0 to 100.
            Assert.InRange(a(0, i) / If(ampUnits = 0, e, If(ampUnits = 1, 20 * Math.Log10(e), e * 1000000000.0)), 0.99, 1.01)
        Next
    End Sub

    <Fact>
    Public Sub GetTraceDividesByTheKeptFrequencyResponse()
        StartAnalyzer("18;E4440A")
        Dim f() As Double = Nothing, a(,) As Double = Nothing
        With curHDW
            ' The kept response rises linearly from 2 at 3000 MHz to 4 at 5000 MHz. At 3500 MHz
            ' the trace is divided by 2.5, so multiplying by 2 + (f − 3000) / 1000 must give back
            ' the bench amplitude.
            .ReadAmpFreqResponse({{3000, 4000, 5000}, {2, 3, 4}})
            .ApplyFrequencyResponse = True : .SkipBiasOffSubtract = True : .ReturnDataUnprocessed = True
            .GetTrace(3000, 5000, 20, 4, f, a, 0)
        End With
        For i = 0 To 100
            Assert.InRange(a(0, i) * (2 + (f(i) - 3000) / 1000) / Bench.Amplitude(f(i) / 1000), 0.99, 1.01)
        Next
    End Sub

    <Fact>
    Public Sub GetTraceUnderACommaDecimalCultureSendsAndReadsDecimalPoints()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, so both the command text and the parsed trace must
        ' ignore the thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            StartAnalyzer("18;E4440A")
            objDevice.SetVideoBW(0.1F)
            Assert.Equal("BAND:VID 0.1 MHZ", LastWriteCommand2)
            Dim f() As Double = Nothing, a(,) As Double = Nothing
            curHDW.SkipBiasOffSubtract = True : curHDW.ReturnDataUnprocessed = True
            curHDW.GetTrace(3000, 5000, 20, 4, f, a, 0)
            For i = 0 To 100
                Assert.InRange(a(0, i) / Bench.Amplitude(f(i) / 1000), 0.99, 1.01)
            Next
        Finally
            ' Restored in Finally, so a failed assertion does not leave the comma culture on the
            ' thread for later tests.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Theory>
    <InlineData(500, 18000, 50, 351, 351)>
    <InlineData(500, 1020, 100, 6, 101)>
    <InlineData(4000, 4010, 2, 6, 101)>
    <InlineData(200, 20000, 1, 19801, 8192)>
    Public Sub GetTraceReturnsTheTestGridFromTheNearestOrAveragedSweepPoints(ByVal start As Single, ByVal [stop] As Single, ByVal inc As Single, ByVal n As Integer, ByVal sweepPoints As Integer)
        StartAnalyzer("18;E4440A")
        Dim f() As Double = Nothing, a(,) As Double = Nothing
        curHDW.ReturnDataUnprocessed = True
        curHDW.GetTrace(start, [stop], inc, 4, f, a, 0)
        ' From the four cases: 500 to 18000 by 50 gives 351 points and 351 sweep points. 500 to
        ' 1020 by 100 stops at 1000 (6 points) on a 101-point sweep. 4000 to 4010 by 2 also uses
        ' 101. 200 to 20000 by 1 gives 19801 points on an 8192-point sweep, so test points are
        ' read from the nearest sweep point or from an average of sweep points.
        Assert.Equal(CStr(sweepPoints), Ask("SWE:POIN?"))
        Assert.Equal(n, f.Length)
        Assert.Equal(n - 1, a.GetUpperBound(1))
        For i = 0 To n - 1
            Assert.Equal(start + i * inc, f(i), 6)
            Assert.InRange(a(0, i) / Bench.Amplitude(f(i) / 1000), 0.98, 1.02)
        Next
    End Sub
End Class
