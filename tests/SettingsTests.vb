' The FMR settings dialog's jobs: edit, save and restore both sets, its visible buttons, the amplitude
' unit, the default AC gain, non-numeric entries; and the rules they rest on.
Imports FMRApp

''' <summary>
''' Tests drive frmFilter through gSettingsMenu and read results back from IntFMRSettings and
''' ExtFMRSettings or from the FMRSettings table. CmbSpectrumSettingsToShow picks which of the two
''' sets the boxes edit, and SpectrumAnalyzer 0 or 1 picks which set gFMRSettings uses.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' TestListCol is cleared so only the given IDs are registered. LicenseProblemAbort, which
    ''' start-up leaves set, is cleared before the form opens.
    ''' </summary>
    Friend Function Start(ParamArray ids() As String) As frmFilter
        Dim app = StartModule()
        TestListCol.Clear()
        For Each id In ids
            AddTest(app, id)
        Next
        LicenseProblemAbort = False
        app.ShowSettings()
        Return gSettingsMenu
    End Function

    ''' <summary>The control with this caption that a user sees (not covered by another).</summary>
    Function Seen(f As Form, caption As String) As Control
        ' The walk lists children before their parent. Single throws on zero or on several
        ' matches, so a duplicate caption hidden behind another panel is ruled out by hit-testing
        ' the point (5,5) inside each candidate.
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(k) all(k).Append(k))
        Return all(f).Single(Function(c) c.Text = caption AndAlso Hit(f, c.PointToScreen(New Drawing.Point(5, 5))) Is c)
    End Function
    ''' <summary>
    ''' Hit descends through the child under screen point p at each level and returns the deepest
    ''' one, or c itself when no child covers p.
    ''' </summary>
    Function Hit(c As Control, p As Drawing.Point) As Control
        Dim k = c.GetChildAtPoint(c.PointToClient(p))
        Return If(k Is Nothing, c, Hit(k, p))
    End Function

    ''' <summary>
    ''' Setting Text and then raising Leave matches a user typing and tabbing away, which is when
    ''' the form's handlers check and commit the value.
    ''' </summary>
    Sub Enter(box As TextBox, text As String)
        box.Text = text
        LeaveBox(box, "OnLeave")
    End Sub

    ''' <summary>
    ''' Rows.Find looks the result name up as the key of the first result table, and the value
    ''' compared is column 8 of that row.
    ''' </summary>
    Function Result(t As Quasi97.clsQSTTestNET, name As String) As Double
        Return t.colResults(0).Results.Rows.Find(name)(8)
    End Function

    <Fact>
    Public Sub ASetWithoutADatabaseKeepsItsValuesOnRestore()
        ' With an empty database path there is nothing to read, so RestoreSettings keeps the value
        ' held in memory.
        StartModule()
        IntFMRSettings.GaussSigma = 12.5F
        IntFMRSettings.SetDBase("")
        IntFMRSettings.RestoreSettings()
        Assert.Equal(12.5F, IntFMRSettings.GaussSigma)
    End Sub

    <Fact>
    Public Sub BothSetsAreSavedAndShownAgainAfterARestart()
        ' The first five entries go into set 0. After switching to set 1, 33.5 goes into that set
        ' only, and one Save stores both sets.
        Dim f = Start()
        Enter(f.txtGaussSigma, "12.5") : Enter(f.txtMinPeakArea, "12.5") : Enter(f.txtDf, "300")
        Enter(f.txtHeadCapacitance, "0.25") : Enter(f.txtFineScanRange, "75.5")
        f.chkScaleResults.Checked = True : f.chkRescan.Checked = True : f.cmbSubractBOffOption.SelectedIndex = 2
        f.CmbSpectrumSettingsToShow.SelectedIndex = 1
        Enter(f.txtGaussSigma, "33.5")
        CType(Seen(f, "Save Settings"), Button).PerformClick()
        f.Close()
        ' New settings objects and a new Application on the same SetupDB force every value to come
        ' back from the database rather than from memory.
        IntFMRSettings = New ClsFilterSettings : ExtFMRSettings = New ClsFilterSettings
        Dim host As New Quasi97.Application
        host.HOptionManager.AddOption("FMR", "ISI2010Lib.clsHOption")
        Dim app As New FMRApp.Application
        app.Initialize(host, SetupDB)
        app.ShowSettings()
        f = gSettingsMenu
        Assert.Equal("33.5", f.txtGaussSigma.Text)
        f.CmbSpectrumSettingsToShow.SelectedIndex = 0
        Assert.Equal({"12.5", "12.5", "300", "0.25", "75.5"}, {f.txtGaussSigma.Text, f.txtMinPeakArea.Text, f.txtDf.Text, f.txtHeadCapacitance.Text, f.txtFineScanRange.Text})
        Assert.True(f.chkScaleResults.Checked And f.chkRescan.Checked)
        Assert.Equal(2, f.cmbSubractBOffOption.SelectedIndex)
        f.Close()
    End Sub

    <Fact>
    Public Sub TheVisibleSaveAndResetButtonsSaveAndReset()
        Dim f = Start()
        Enter(f.txtGaussSigma, "40")
        CType(Seen(f, "Save Settings"), Button).PerformClick()
        ' Save writes the value as text under Category 'Filtering'. Reset reloads from that row,
        ' which undoes the unsaved 50 in both the box and IntFMRSettings.
        Assert.Equal("40", Query("SELECT SettingValue FROM FMRSettings WHERE Category='Filtering' AND SettingName='GaussSigma'"))
        Enter(f.txtGaussSigma, "50")
        CType(Seen(f, "Reset"), Button).PerformClick()
        Assert.Equal("40", f.txtGaussSigma.Text)
        Assert.Equal(40.0F, IntFMRSettings.GaussSigma)
        f.Close()
    End Sub

    <Fact>
    Public Sub AUnitChangeGivesTheNextRunsOfEveryTestThatUnitAndNames()
        ' The first FMRS run reports in nV. After set 1's unit becomes dB, the next runs of both
        ' tests must report 20·log10 of the nV values, so a 10 nV noise would read 20 dB. The peak
        ' may differ by 0.5 dB, and no message may be raised.
        Dim f = Start("FMRS", "SFT")
        Dim fmrs = qst.QuasiParameters.TestObj("FMRS", 1).TestPtr, sft = qst.QuasiParameters.TestObj("SFT", 1).TestPtr
        fmrs.RunTest()
        Dim noise = Result(fmrs, "Baseline Noise (nV)"), amp = Result(fmrs, "Max Peak Amplitude (nV)")
        f.CmbSpectrumSettingsToShow.SelectedIndex = 1
        f.CmbYUnits.SelectedItem = "dB"
        f.Close()
        fmrs.RunTest()
        sft.RunTest()
        Assert.Equal(20 * Math.Log10(noise), Result(fmrs, "Baseline Noise (dB)"), 3)
        Assert.InRange(Result(fmrs, "Max Peak Amplitude (dB)"), 20 * Math.Log10(amp) - 0.5, 20 * Math.Log10(amp) + 0.5)
        Assert.Equal(20 * Math.Log10(noise), Result(sft, "Baseline Noise (dB)"), 3)
        For Each t In {fmrs, sft}
            ' Every registered result name must appear in the rows' first column, so the renamed
            ' names and the produced rows agree.
            Dim rows = t.colResults(0).Results.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToHashSet()
            Assert.Subset(t.colResultNames.Select(Function(n) n.ResultID).ToHashSet(), rows)
            Assert.Contains("Max Peak Amplitude (dB)", rows)
        Next
        Assert.Empty(qst.Messages)
    End Sub

    <Fact>
    Public Sub TheDefaultACGainReachesTheAnalyzerAndTheChosenOneTakesItsSetsGain()
        ' Passing an instance string starts the external analyzer first. Gain 6 in set 0 reaches
        ' SA.FMRHDW at once; gain 10 in set 1 applies only when analyzer 1 is chosen, which swaps
        ' FMRHDW to ClsExtHardware, and choosing 0 restores clsSpectrum at 6.
        Dim app = StartModule("18;E4440A")
        LicenseProblemAbort = False
        app.ShowSettings()
        Dim f = gSettingsMenu
        Enter(f.txtDefACGain, "6")
        Assert.Equal(6.0F, SA.FMRHDW.ACGaindB)
        f.CmbSpectrumSettingsToShow.SelectedIndex = 1
        Enter(f.txtDefACGain, "10")
        For Each chosen In {1, 0}
            f.CmbSpectrumAnalyzerToUse.SelectedIndex = chosen
            Assert.Equal(If(chosen = 1, "ClsExtHardware", "clsSpectrum"), TypeName(SA.FMRHDW))
            Assert.Equal(If(chosen = 1, 10.0F, 6.0F), SA.FMRHDW.ACGaindB)
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub TheStartPutsTheStoredAnalyzerInForceAtItsSetsGain()
        ' Each pass stores the choice in both sets, drops the in-memory sets and restarts the
        ' analyzer on the kept INI and then the module. The FMRS run must then use the stored
        ' hardware, make that set gFMRSettings and apply that set's gain.
        StartModule("18;E4440A")
        IntFMRSettings.DefACGain = 6 : ExtFMRSettings.DefACGain = 10
        For Each stored As Short In {1, 0}
            IntFMRSettings.SpectrumAnalyzer = stored : ExtFMRSettings.SpectrumAnalyzer = stored
            IntFMRSettings.StoreSettings() : ExtFMRSettings.StoreSettings()
            IntFMRSettings = New ClsFilterSettings : ExtFMRSettings = New ClsFilterSettings
            StartAnalyzer("18;E4440A", keepIni:=True)
            Dim host = SpectrumAnalyzer.QST
            host.HOptionManager.AddOption("FMR", "ISI2010Lib.clsHOption")
            host.HOptionManager.AddOption("FSB", "QPSSplitLib.clsHOption")
            Dim app As New FMRApp.Application
            app.Initialize(host, SetupDB)
            Dim fmrs = AddTest(app, "FMRS")
            LicenseProblemAbort = False
            fmrs.RunTest()
            Assert.Equal(If(stored = 1, "ClsExtHardware", "clsSpectrum"), TypeName(SA.FMRHDW))
            Assert.Same(If(stored = 1, ExtFMRSettings, IntFMRSettings), gFMRSettings)
            Assert.Equal(If(stored = 1, 10.0F, 6.0F), SA.FMRHDW.ACGaindB)
        Next
    End Sub

    <Theory>
    <InlineData("txtDefACGain", "DefACGain")>
    <InlineData("txtDf", "DerivDF")>
    <InlineData("txtFineScanRange", "FineScanRangeMhz")>
    <InlineData("txtHeadCapacitance", "HeadCapacitance")>
    <InlineData("txtMinPeakArea", "minPeakArea")>
    <InlineData("txtGaussSigma", "GaussSigma")>
    Public Sub ANonNumericEntryGetsAMessageAndKeepsTheOldValue(box As String, field As String)
        ' The field is read by reflection before and after the entry, to prove "abc" raised a
        ' message but changed nothing.
        Dim f = Start()
        Dim old = GetType(ClsFilterSettings).GetField(field).GetValue(IntFMRSettings)
        Enter(f.Controls.Find(box, True)(0), "abc")
        Assert.NotEmpty(qst.Messages)
        Assert.Equal(old, GetType(ClsFilterSettings).GetField(field).GetValue(IntFMRSettings))
        f.Close()
    End Sub

    ''' <summary>
    ''' CTypeDynamic turns the text into the field's type. The third value is the field's ToString
    ''' after a restore into a new object, so DefACGain stored as -3 comes back as "3".
    ''' </summary>
    <Theory>
    <InlineData("FC", "10.5", "10.5")>
    <InlineData("GaussSigma", "12.5", "12.5")>
    <InlineData("minPeakArea", "12.5", "12.5")>
    <InlineData("DerivDF", "300", "300")>
    <InlineData("Order", "9", "9")>
    <InlineData("GaussEnable", "False", "False")>
    <InlineData("ScaleResults", "True", "True")>
    <InlineData("SubtractOffset", "False", "False")>
    <InlineData("AmpUnit", "nV^2", "nV^2")>
    <InlineData("DefACGain", "-3", "3")>
    <InlineData("SpectrumAnalyzer", "1", "1")>
    Public Sub ASettingComesBackAsStored(field As String, value As String, back As String)
        StartModule()
        Dim fi = GetType(ClsFilterSettings).GetField(field)
        fi.SetValue(IntFMRSettings, CTypeDynamic(value, fi.FieldType))
        IntFMRSettings.StoreSettings()
        Dim s As New ClsFilterSettings
        s.SetDBase(SetupDB)
        s.RestoreSettings()
        Assert.Equal(back, fi.GetValue(s).ToString)
    End Sub

    <Theory>
    <InlineData("nV", "3;-1", 2, "3;-1", 2)>
    <InlineData("dB", "0.5;-1;100", 5, "-6.0206;-6.0206;40", 13.9794)>
    <InlineData("nV^2", "3;1", 2, "5;0", 4)>
    Public Sub AmplitudesAndOffsetTakeTheUnit(unit As String, amps As String, offset As Double, want As String, wantOffset As Double)
        ' ModifyDataForAmpUnits rewrites the array and the offset in place by
        ' gFMRSettings.AmpUnit. nV leaves both unchanged. dB takes 20·log10, so 0.5 becomes
        ' -6.0206, 100 becomes 40 and offset 5 becomes 13.9794. nV^2 squares offset 2 to 4 and
        ' turns 3 into 5, that is 9 minus 4.
        gFMRSettings = New ClsFilterSettings With {.AmpUnit = unit}
        Dim a = amps.Split(";"c).Select(Function(x) CDbl(x)).ToArray()
        ModifyDataForAmpUnits(a, offset)
        Assert.Equal(want, String.Join(";", a.Select(Function(x) Math.Round(x, 4))))
        Assert.Equal(wantOffset, offset, 4)
    End Sub

    <Fact>
    Public Sub AUnitChangeRenamesTheUnitSuffixesOnlyWhenTheModuleHasTests()
        Start("FMRS").Close()
        Dim t As FMRSTest = qst.QuasiParameters.TestObj("FMRS", 1).TestPtr
        ' With an FMRS test registered, ModifyAmpUnits returns True and renames the suffixes in
        ' result names, in myNV.MaxPeakM and in the global Unit. With TestListCol empty it returns
        ' False and Unit keeps " (nV^2)".
        Assert.True(ModifyAmpUnits("nV^2", IntFMRSettings))
        Dim names = t.colResultNames.Select(Function(n) n.ResultID).ToList()
        Assert.Equal({"Max Peak Frequency (GHz)", "Max Peak Amplitude (nV^2)", "Max Peak Weight (nV^2*MHz)"}, {names(0), names(1), names(3)})
        Assert.Equal("Max Peak Weight (nV^2*MHz)", t.myNV.MaxPeakM)
        Assert.Equal(" (nV^2)", Unit)
        TestListCol.Clear()
        Assert.False(ModifyAmpUnits("dB", IntFMRSettings))
        Assert.Equal(" (nV^2)", Unit)
    End Sub
End Class
