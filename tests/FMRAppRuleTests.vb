' Rules the FMRApp jobs rest on: peak detection, marker and integral-noise values, the user-result
' parameter corrections, and native results switched off.
Imports FMRApp

''' <summary>
''' Calls FMRApp's calculation and result-definition code directly, without a bench run. Spectrum
''' fills fmrCalc's shared frequency and amplitude arrays before each CalcFMRSResults call. The
''' remaining tests work on a new FMRS test's ResultDefs, checking how parameters are rewritten, how
''' disabled native results are added, and which switches a stored setup brings back.
''' </summary>
Public Class FMRAppRuleTests

    ''' <summary>A baseline of 2 with Lorentzian peaks (GHz, height, half width at half height), 0.5 to 10 GHz by 25 MHz.</summary>
    Private Shared Sub Spectrum(ParamArray peaks As Double())
        ReDim fmrCalc.FreqData(380) : ReDim fmrCalc.AmpData(380)
        For i = 0 To 380
            fmrCalc.FreqData(i) = 0.5 + i * 0.025
            fmrCalc.AmpData(i) = 2
            For p = 0 To peaks.Length - 1 Step 3
                ' Each peak adds height·w² / ((f − f0)² + w²). That equals the height at f0 and
                ' half of it at f0 ± w. The grid runs over 381 points, from 0.5 to 10.0 GHz.
                fmrCalc.AmpData(i) += peaks(p + 1) * peaks(p + 2) ^ 2 / ((fmrCalc.FreqData(i) - peaks(p)) ^ 2 + peaks(p + 2) ^ 2)
            Next
        Next
    End Sub

    <Fact>
    Public Sub PeaksAreTheHighestAndTheNextOnesAboveIt()
        StartModule()
        Dim r As New FMRBasicResult(Of Double)
        Spectrum(3, 60, 0.25, 6, 30, 0.25, 9, 15, 0.25)
        fmrCalc.CalcFMRSResults(r)
        Assert.Equal({3.0, 6.0, 9.0}, {r.MaxFreq, r.Max2Freq, r.Max3Freq}.Select(Function(f) Math.Round(f, 1)))
        Assert.True(r.MaxPeakAmp > r.Max2Amp AndAlso r.Max2Amp > r.Max3Amp)
        ' Here the highest peak (7 GHz) lies above the 3 GHz one, so no second peak is reported
        ' and Max2Freq stays 0.
        Spectrum(3, 20, 0.25, 7, 60, 0.5)
        fmrCalc.CalcFMRSResults(r)
        Assert.Equal(7.0, r.MaxFreq, 1)
        Assert.Equal(0.0, r.Max2Freq)
    End Sub

    <Fact>
    Public Sub MarkerReadsTheSpectrumAndIntegralNoiseSumsItOverTheRange()
        StartModule()
        Dim data(,) As Double = {{1.0, 2}, {1.1, 3}, {1.2, 5}, {1.3, 7}, {1.4, 11}}
        Assert.Equal(5.0, fmrCalc.CalcMarker(data, "1.2"))
        ' Rows are (frequency, amplitude). The range 1 to 1.2 sums amplitude × 0.1 for the 1.0 and
        ' 1.1 points only, giving 0.5.
        Assert.Equal(2 * 0.1 + 3 * 0.1, fmrCalc.CalcIntegralNoise(data, "1;1.2"), 6)
    End Sub

    <Theory>
    <InlineData("Integral Noise", "5", "1;2", False)>
    <InlineData("Integral Noise", "1;x", "1;2", False)>
    <InlineData("Integral Noise", "1;3", "1;3", True)>
    <InlineData("Marker", "abc", "0", False)>
    Public Sub UserResultParametersAreCorrectedByTheTestsRule(ByVal type As String, ByVal given As String, ByVal kept As String, ByVal valid As Boolean)
        Dim test As FMRSTest = AddTest(StartModule(), "FMRS")
        Assert.Equal(valid, test.ResultDefs.ValidateResultParameter(type, given))
        ' ValidateResultParameter rewrites given in place. A single value or a non-number becomes
        ' the default "1;2", and a bad marker becomes "0".
        Assert.Equal(kept, given)
    End Sub

    <Fact>
    Public Sub ASwitchedOffOptionalResultIsLeftOutAndAMandatoryOneLosesItsName()
        Dim test As FMRSTest = AddTest(StartModule(), "FMRS")
        Dim defs = test.ResultDefs
        ' Registered with False as the third argument, which the assertions show keeps the result
        ' even when it is disabled, under an empty name.
        defs.RegisterNativeResult("Kept", "", False)
        defs.RebuildNRDict()
        defs.NativeResults.ForEach(Sub(n) n.Enable = False)
        Dim r As New Quasi97.ResultNet
        ' A disabled optional result is refused with -1 and adds no row.
        Assert.Equal(-1, defs.AddNativeResult(r, test.myNV.MaxPeakF, "4", 1))
        Assert.Null(r.Results.Rows.Find(test.myNV.MaxPeakF))
        Assert.NotEqual(-1, defs.AddNativeResult(r, "Kept", "4", 1))
        Assert.NotNull(r.Results.Rows.Find(""))
    End Sub

    <Fact>
    Public Sub RestoringASetupSwitchesOnTheNativeResultsItDoesNotSwitchOff()
        Dim test As FMRSTest = AddTest(StartModule(), "FMRS")
        Dim natives = test.ResultDefs.NativeResults
        natives(2).Enable = False
        ' The stored setup has only natives(2) off. Restoring switches natives(1) back on and puts
        ' its name back into colResultNames.
        test.ResultDefs.StoreParameters()
        natives(1).Enable = False
        test.RestoreParameters()
        Assert.True(natives(1).Enable)
        Assert.False(natives(2).Enable)
        Assert.Contains(test.colResultNames, Function(n) n.ResultID = natives(1).Name)
    End Sub
End Class
