' Analyses one swept spectrum, held as the module-level FreqData and AmpData arrays, to find and
' measure its three strongest peaks. Those arrays are filled by RunFMRSTest or ImportData and then
' read by CalcFMRSResults. CalcFMRSResults smooths the amplitudes with GaussianFilter and takes a
' sliding-regression slope with GetDerivative. FindSections then splits the trace at the slope's
' minus-to-plus crossings and gives each section a weight. StripPeakdF, called three times, picks
' a section and reports its peak frequency, amplitude and half-width into the result, marking used
' sections with -1 in the shared weight array. CalcMarker, CalcIntegralNoise and GetPeak work
' separately on tabulated spectra or stored results.
Imports System.IO

Module fmrCalc
    Private Const ErrModID As String = "fmrCalc"
    ''' <summary>
    ''' Used only by StripPeakGauss, which passes it GaussianModel, the sampled points between the
    ''' half-max crossings and a three-element starting guess of amplitude, centre and width.
    ''' </summary>
    Public myLMSolver As FitUtilityNET.Application
    ''' <summary>
    ''' Frequencies of the current sweep. Every routine here indexes them in step with AmpData, so
    ''' both arrays must keep the same length.
    ''' </summary>
    Public FreqData() As Double
    ''' <summary>
    ''' Amplitudes matching FreqData point for point. CalcFMRSResults reads them as input and then,
    ''' depending on ShowOption, may overwrite them with the filtered, derivative or stripped trace,
    ''' so a second run works on that replaced data.
    ''' </summary>
    Public AmpData() As Double
    ''' <summary>
    ''' Runs the whole peak pipeline in a fixed order: filter, derivative, sections, then three peak
    ''' strips. Each step consumes the previous step's arrays. Any exception is passed to
    ''' ExceptionHandler, so rslt may be left partly filled.
    ''' </summary>
    Public Sub CalcFMRSResults(ByRef rslt As FMRBasicResult(Of Double))
        Try
            ' With processing skipped, rslt and AmpData are left untouched.
            If gFMRSettings.SkipProcessing Then Exit Sub

            Dim pkIDX As Short
            Dim BNoise As Double
            Dim df_fDeriv() As Double
            Dim filteredData() As Double
            ReDim filteredData(UBound(AmpData))
            If gFMRSettings.GaussEnable Then
                GaussianFilter(FreqData, AmpData, gFMRSettings.GaussSigma, filteredData)
            Else
                ArrayCopy(AmpData, filteredData)
            End If
            Dim sortedData() As Double
            ' Sorting works on a copy so that filteredData keeps its frequency order for the later
            ' steps. QuickSort receives the first element by reference plus the index range.
            ArrayCopy(filteredData, sortedData)
            QuickSort(sortedData(0), 0, UBound(sortedData))
            BNoise = sortedData(0) 'this variable holds the baseline noise
            ' Converts the DerivDF setting into a point count over the sweep. For example, DerivDF
            ' 5, a span of 1.0 (×1000 gives 1000) and 1001 points give 5/1000×1001 = 5.005, which
            ' CShort rounds to 5.
            Dim DiffFactor As Short = CShort(Math.Abs(gFMRSettings.DerivDF / (1000 * (FreqData(UBound(FreqData)) - FreqData(0)))) * (UBound(FreqData) + 1))
            GetDerivative(filteredData, df_fDeriv, DiffFactor)
            Dim PeakLocs() As Short
            Dim PeakWeights() As Double
            ' StartPt 0 makes the first section begin at index 0 and be recorded. pkIDX comes back
            ' as the index of the last section.
            FindSections(df_fDeriv, filteredData, PeakWeights, PeakLocs, pkIDX, 0)

            Dim tmpar() As Double
            ' StripPeakdF overwrites parts of tmpar with its fitted lines, so it works on this
            ' copy and filteredData stays unmodified for the Filtered display option.
            ArrayCopy(filteredData, tmpar)

            ' Each call takes one section and marks it, and every section before it, with -1. For
            ' weights 5, 9, 0, 7, the first call takes index 1 and the second takes index 3. The
            ' third finds only -1 and leaves its outputs at zero.
            StripPeakdF(PeakWeights, PeakLocs, pkIDX, rslt.pkweight1, rslt.MaxPeakAmp, rslt.MaxFreq, rslt.maxpw50, tmpar)
            StripPeakdF(PeakWeights, PeakLocs, pkIDX, rslt.pkweight2, rslt.Max2Amp, rslt.Max2Freq, rslt.max2pw50, tmpar)
            StripPeakdF(PeakWeights, PeakLocs, pkIDX, rslt.pkweight3, rslt.Max3Amp, rslt.Max3Freq, rslt.max3pw50, tmpar)

            ' Any other ShowOption leaves AmpData as captured.
            Select Case gFMRSettings.ShowOption
                Case FMRShowOpts.Filtered
                    ArrayCopy(filteredData, AmpData)
                Case FMRShowOpts.peakdet
                    ArrayCopy(df_fDeriv, AmpData)
                Case FMRShowOpts.peakdet2
                    ArrayCopy(tmpar, AmpData)
            End Select
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalcFMRSResults")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the column-1 value of the row found by binary search on column 0, which must be
    ''' ascending. Val reads the leading number of rsltParameter, so non-numeric text searches for
    ''' 0. UBound on the 2-D array gives the row bound.
    ''' </summary>
    Public Function CalcMarker(ByRef SpectraArray(,) As Double, ByRef rsltParameter As String) As Double
        CalcMarker = 0
        Try
            'Get the index corresponding to rsltParameter
            Dim targetValue As Double = Val(rsltParameter)
            'Use binary search as the array is sorted
            Dim leftVal As Integer = 0
            Dim rightVal As Integer = UBound(SpectraArray)
            Dim loc As Integer
            Do
                ' Shifting right by one halves the sum, giving the midpoint index.
                loc = (leftVal + rightVal) >> 1
                If SpectraArray(loc, 0) > targetValue Then
                    rightVal = loc
                Else
                    leftVal = loc
                End If
            Loop While Math.Abs(leftVal - rightVal) > 1

            CalcMarker = SpectraArray(leftVal, 1)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalcMarker")
        End Try
    End Function
    ''' <summary>
    ''' Sums amplitude times bin width from the row at or below the first frequency in rsltParameter
    ''' up to the second. The parameter is written as "f1;f2" or just "f1". A value that cannot be
    ''' converted raises an exception, which is logged, and 0 is returned.
    ''' </summary>
    Public Function CalcIntegralNoise(ByRef SpectraArray(,) As Double, ByRef rsltParameter As String) As Double
        CalcIntegralNoise = 0
        Try
            Dim splitstr() As String
            splitstr = rsltParameter.Split(";"c)

            'Get the index corresponding to rsltParameter
            Dim targetValue1 As Double = splitstr(0)
            Dim targetValue2 As Double
            If UBound(splitstr) = 0 Then
                ' With no upper bound given, the sum runs until 10000 in column-0 units or until
                ' the end of the table.
                targetValue2 = 10000
            Else
                targetValue2 = splitstr(1)
            End If

            'Use binary search as the array is sorted
            Dim leftVal As Integer = 0
            Dim rightVal As Integer = UBound(SpectraArray)
            Dim loc As Integer
            Do
                ' Same bracketing search as CalcMarker, using integer division instead of a shift.
                loc = (leftVal + rightVal) \ 2
                If SpectraArray(loc, 0) > targetValue1 Then
                    rightVal = loc
                Else
                    leftVal = loc
                End If
            Loop While Math.Abs(leftVal - rightVal) > 1

            loc = leftVal
            CalcIntegralNoise = 0
            ' Rectangle-rule integration. For example, rows at 1.0 and 1.5 with amplitudes 2 and 4
            ' and a target2 of 2.0 add 2×0.5 + 4×Δf of the next row. The bound UBound − 1 keeps
            ' loc + 1 inside the array.
            Do While loc < UBound(SpectraArray) - 1 And SpectraArray(loc, 0) < targetValue2
                CalcIntegralNoise = CalcIntegralNoise + SpectraArray(loc, 1) * (SpectraArray(loc + 1, 0) - SpectraArray(loc, 0))
                loc = loc + 1
            Loop
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "CalcIntegralNoise")
        End Try
    End Function
    ''' <summary>
    ''' Smooths AData by convolving it with a Gaussian window that spans about ±5 sigma, normalised
    ''' by the coefficient sum. Near each end, where the window would run past the data, it reads
    ''' from a padded copy in which the end sample is repeated.
    ''' </summary>
    Private Sub GaussianFilter(ByRef FData() As Double, ByRef AData() As Double, ByRef SigmaFreq As Single, ByRef filteredar() As Double)
        '******************************************************************************  
        ' Applies a 1 dimensional Gaussian filter to the given data array       
        '  (NOT the discreet implementation as Press, et.al.)                 
        ' AData:  Store time series data and resulting filtered time series data
        '  the array indexes from 0 until UBound()                                
        ' SigmaFreq:  Sigma of the Gaussian filter                               
        '******************************************************************************

        Try
            ' The spacing comes from the module FreqData, not FData. For example, a span of 1.0
            ' over 1001 points gives 1000/1001 ≈ 0.999.
            Dim dfFilter As Single = CSng((FreqData(UBound(FreqData)) - FreqData(0)) * 1000 / (UBound(FreqData) + 1)) ' dF, in MHz
            ' Zero spacing would divide by zero below, so the data is copied unfiltered.
            If dfFilter = 0 Then ArrayCopy(AData, filteredar) : Exit Sub

            ' Create an array to hold the Gaussian coefficients
            Dim npts As Short = CShort(10 * SigmaFreq / dfFilter)

            If npts Mod 2 = 0 Then npts += 1   ' always odd
            Dim halfLen As Short = CShort((npts - 1) >> 1)

            Dim GCoeffs(npts - 1) As Double, SumOfCoeffs As Double = 0

            Dim ii As Int32
            For ii = 0 To UBound(GCoeffs)
                ' Each coefficient depends on the offset in MHz from the centre. Dividing by
                ' SumOfCoeffs later keeps a flat input flat.
                GCoeffs(ii) = Math.Exp(-((ii - halfLen) * dfFilter) ^ 2 / (2 * SigmaFreq ^ 2))
                SumOfCoeffs += GCoeffs(ii)
            Next

            Dim a() As Double
            ' The padded array has halfLen + npts + 1 slots. Its first halfLen + 1 slots repeat
            ' AData(0) and the rest hold AData(1) onward, so a window starting at slot ii is
            ' centred on sample ii.
            ReDim a(halfLen + npts)
            For ii = 0 To halfLen
                a(ii) = AData(0)
            Next
            Dim jj As Int16 = 1
            For ii = halfLen + 1 To UBound(a)
                a(ii) = AData(jj)
                jj += 1
            Next

            ReDim filteredar(UBound(AData))
            'Apply the FIR filter to the leading edge
            Dim index As Int16
            Dim kk As Int32
            ' Outputs 0 to halfLen − 1 read windows from the padded array, so their missing left
            ' neighbours count as AData(0).
            For ii = 0 To halfLen - 1
                filteredar(ii) = 0
                index = CShort(ii)
                For kk = 0 To UBound(GCoeffs)
                    filteredar(ii) = filteredar(ii) + GCoeffs(kk) * a(index)
                    index += 1
                Next
                filteredar(ii) = filteredar(ii) / SumOfCoeffs
            Next
            'Apply the FIR filter to the real data
            For ii = halfLen To UBound(filteredar) - halfLen
                filteredar(ii) = 0
                index = CShort(ii - halfLen)
                For kk = 0 To UBound(GCoeffs)
                    filteredar(ii) = filteredar(ii) + GCoeffs(kk) * AData(index)
                    index += 1
                Next
                filteredar(ii) = filteredar(ii) / SumOfCoeffs
            Next
            'Apply the FIR filter to the end edge
            index = CShort(UBound(AData))
            For ii = UBound(a) To UBound(a) - halfLen Step -1
                a(ii) = AData(index)
            Next
            index = CShort(UBound(AData) - 1)
            For ii = UBound(a) - halfLen - 1 To 0 Step -1
                a(ii) = AData(index)
                index -= 1
            Next
            For ii = UBound(filteredar) - halfLen + 1 To UBound(filteredar)
                filteredar(ii) = 0
                ' For ii = UBound, index is halfLen + 1, so the window's centre lands on slot
                ' UBound(a) − halfLen, which holds the last sample.
                index = CShort(halfLen - (UBound(filteredar) - ii) + 1)
                For kk = 0 To UBound(GCoeffs)
                    filteredar(ii) = filteredar(ii) + GCoeffs(kk) * a(index)
                    index += 1
                Next
                filteredar(ii) = filteredar(ii) / SumOfCoeffs
            Next

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GaussianFilter")
        End Try
    End Sub
    ''' <summary>
    ''' Splits the trace into sections that start where the derivative turns from negative to
    ''' non-negative. It records each section's start index in PeakLocs and its summed absolute
    ''' slope times spacing in PeakWeights, and sets pkIDX to the last filled index.
    ''' </summary>
    Private Sub FindSections(ByRef Deriv() As Double, ByRef filteredData() As Double, ByRef PeakWeights() As Double, ByRef PeakLocs() As Short, ByRef pkIDX As Short, ByRef StartPt As Short)
        Try
            ReDim PeakLocs(UBound(filteredData))
            ReDim PeakWeights(UBound(filteredData))
            'Find all the peaks and the corresponding weights
            Dim iter As Int32
            Dim MiniLoc As Short
            Dim MiniWeight As Double
            Dim df As Single = CSng((FreqData(UBound(FreqData)) - FreqData(0)) * 1000 / (1 + UBound(FreqData))) 'rhs is the conversion to MHz
            'make sure the index StartPt-1 does not go below 0
            If StartPt > 0 Then
                pkIDX = -1
            Else
                pkIDX = 0
            End If
            For iter = StartPt + 1 To UBound(Deriv)
                'accumulate the weight of the current section
                MiniWeight += Math.Abs(Deriv(iter - 1) * df)
                If Deriv(iter - 1) < 0 And Deriv(iter) >= 0 Then
                    If pkIDX >= 0 Then
                        PeakLocs(pkIDX) = MiniLoc
                        PeakWeights(pkIDX) = MiniWeight
                    End If
                    pkIDX += 1
                    MiniWeight = 0
                    MiniLoc = CShort(iter)
                End If
            Next
            'Make the last entry
            PeakLocs(pkIDX) = MiniLoc
            PeakWeights(pkIDX) = MiniWeight

            For iter = 0 To pkIDX
                ' Sections below minPeakArea get weight 0, so the strip routines never choose them
                ' as long as a positive weight remains.
                If PeakWeights(iter) < gFMRSettings.minPeakArea Then PeakWeights(iter) = 0
            Next
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "FindSections")
        End Try
    End Sub
    ''' <summary>
    ''' Variant of the peak strip that fits a Gaussian, with myLMSolver, to the points between the
    ''' half-max crossings of the heaviest section. It overwrites that span of Fitteddata with the
    ''' fitted curve and returns the section's start index, or −1.
    ''' </summary>
    Private Function StripPeakGauss(ByRef pkWeights() As Double, ByRef PeakLocs() As Short, ByRef LastPeakIDX As Short, ByRef baseNoise As Double, _
                                    ByRef MaxPeakAmp As Double, ByRef MaxFreq As Double, ByRef maxpw50 As Double, ByRef Fitteddata() As Double) As Short
        StripPeakGauss = -1
        Try
            Dim StripLoc As Short
            'determine the highest weight
            StripLoc = 0
            Dim iter As Int32
            For iter = 1 To LastPeakIDX
                If pkWeights(iter) > pkWeights(StripLoc) Then
                    StripLoc = CShort(iter)
                End If
            Next
            ' Only a negative best weight stops here, so a section with weight 0 is still
            ' processed.
            If pkWeights(StripLoc) < 0 Then Exit Function
            'Strip out the peak
            Dim HalfMaxLeft As Int32, HalfMaxright As Int32, MaxLoc As Int32, rightEdge As Int32, leftEdge As Int32
            ' The section runs from its own start to the next section's start, or to the array end
            ' for the last section.
            If StripLoc = LastPeakIDX Then
                rightEdge = UBound(Fitteddata)
            Else
                rightEdge = PeakLocs(StripLoc + 1)
            End If
            If StripLoc = 0 Then
                leftEdge = 0
            Else
                leftEdge = PeakLocs(StripLoc)
            End If
            HalfMaxLeft = leftEdge
            MaxLoc = leftEdge
            Dim jj As Int32
            ' Finds the maximum and the minimum of the section. The minimum index is kept in
            ' HalfMaxLeft only long enough to set the baseline for HalfMaxVal.
            For jj = leftEdge + 1 To rightEdge
                If Fitteddata(jj) > Fitteddata(MaxLoc) Then MaxLoc = jj
                If Fitteddata(jj) < Fitteddata(HalfMaxLeft) Then HalfMaxLeft = jj
            Next
            Dim HalfMaxVal As Double = Fitteddata(HalfMaxLeft) + 0.5 * (Fitteddata(MaxLoc) - Fitteddata(HalfMaxLeft))
            Dim myAr(1) As Double
            Dim fqAr(1) As Double
            HalfMaxright = MaxLoc - 1
            ' Walks outward from the maximum until the first point below half-max, or until the
            ' section edge. The left walk below mirrors it.
            Do
                HalfMaxright += 1
            Loop Until Fitteddata(HalfMaxright) < HalfMaxVal Or HalfMaxright >= rightEdge
            HalfMaxLeft = MaxLoc + 1
            Do
                HalfMaxLeft -= 1
            Loop Until Fitteddata(HalfMaxLeft) < HalfMaxVal Or HalfMaxLeft <= leftEdge
            'fit a Gaussian between the half max points
            Dim rsltIDX As Short = 0
            Dim jjj As Int32
            ' At least five points are needed to fit; otherwise MaxFreq keeps its incoming value.
            If HalfMaxright - HalfMaxLeft > 3 Then
                ReDim myAr(HalfMaxright - HalfMaxLeft)
                ReDim fqAr(UBound(myAr))
                rsltIDX = 0
                For jjj = HalfMaxLeft To HalfMaxright
                    myAr(rsltIDX) = FreqData(jjj)
                    fqAr(rsltIDX) = Fitteddata(jjj)
                    rsltIDX += 1
                Next
                Dim solnt(2) As Double
                solnt(0) = Fitteddata(MaxLoc)
                solnt(1) = FreqData(MaxLoc)
                ' The width guess is the full half-max span, and it is used as sigma in
                ' GaussianModel.
                solnt(2) = FreqData(HalfMaxright) - FreqData(HalfMaxLeft)
                myLMSolver.BuildModel(AddressOf GaussianModel, Nothing, myAr, fqAr, solnt)
                MaxPeakAmp = solnt(0)
                MaxFreq = solnt(1)
                maxpw50 = solnt(2)
            End If
            ' A MaxFreq of 0 means no fit was made, so the raw maximum sample is used instead.
            If MaxFreq = 0 Then
                MaxFreq = FreqData(MaxLoc)
                MaxPeakAmp = Fitteddata(MaxLoc)
            Else
                For jjj = HalfMaxLeft To HalfMaxright
                    Fitteddata(jjj) = MaxPeakAmp * Math.Exp(-(FreqData(jjj) - MaxFreq) ^ 2 / (2 * maxpw50 ^ 2))
                Next
                ' Multiplying sigma by 2.35482 (that is, 2√(2 ln 2)) turns it into the full width
                ' at half maximum.
                maxpw50 = Math.Abs(maxpw50 * 2.35482)
            End If

            For iter = StripLoc To 0 Step -1
                pkWeights(iter) = -1
            Next
            StripPeakGauss = PeakLocs(StripLoc)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StripPeak")
        End Try
    End Function
    ''' <summary>
    ''' Variant of the peak strip that fits a straight line to each flank of the heaviest section
    ''' and places the peak where the lines meet. It takes the half-max crossings from two-point
    ''' regressions of frequency against amplitude.
    ''' </summary>
    Private Function StripPeak(ByRef pkWeights() As Double, ByRef PeakLocs() As Short, ByRef LastPeakIDX As Short, ByRef baseNoise As Double, _
                               ByRef MaxPeakAmp As Double, ByRef MaxFreq As Double, ByRef maxpw50 As Double, ByRef Fitteddata() As Double) As Short
        StripPeak = -1
        Try
            Dim StripLoc As Short
            'determine the highest weight
            StripLoc = 0
            Dim iter As Int32
            For iter = 1 To LastPeakIDX
                If pkWeights(iter) > pkWeights(StripLoc) Then
                    StripLoc = CShort(iter)
                End If
            Next
            If pkWeights(StripLoc) < 0 Then Exit Function
            'Strip out the peak
            Dim HalfMaxLeft As Int32, HalfMaxright As Int32, MaxLoc As Int32, rightEdge As Int32, leftEdge As Int32
            If StripLoc = LastPeakIDX Then
                rightEdge = UBound(Fitteddata)
            Else
                rightEdge = PeakLocs(StripLoc + 1)
            End If
            If StripLoc = 0 Then
                leftEdge = 0
            Else
                leftEdge = PeakLocs(StripLoc)
            End If
            HalfMaxLeft = leftEdge
            MaxLoc = leftEdge
            Dim jj As Int32
            For jj = leftEdge + 1 To rightEdge
                If Fitteddata(jj) > Fitteddata(MaxLoc) Then MaxLoc = jj
                If Fitteddata(jj) < Fitteddata(HalfMaxLeft) Then HalfMaxLeft = jj
            Next
            Dim HalfMaxVal As Double = Fitteddata(HalfMaxLeft) + 0.5 * (Fitteddata(MaxLoc) - Fitteddata(HalfMaxLeft))
            Dim slope1, slope2, Intrcpt1, Intrcpt2, mu, xdt, xdi, r, halfmaxfreq_left, halfmaxfreq_right As Double
            Dim myAr(1) As Double
            Dim fqAr(1) As Double
            HalfMaxright = MaxLoc - 1
            Do
                HalfMaxright += 1
            Loop Until Fitteddata(HalfMaxright) < HalfMaxVal Or HalfMaxright >= rightEdge
            halfmaxfreq_right = 0
            'make sure there is a point before and after HalfMaxright
            If HalfMaxright < rightEdge Then
                myAr(0) = Fitteddata(HalfMaxright)
                fqAr(0) = FreqData(HalfMaxright)
                myAr(1) = Fitteddata(HalfMaxright - 1)
                fqAr(1) = FreqData(HalfMaxright - 1)
                If myAr(0) <> myAr(1) Then 'no point in doing a regression if points are the same
                    RegressionLin(myAr(0), fqAr(0), 2, Intrcpt2, slope2, r)
                    If r * r > 0.5 Then halfmaxfreq_right = slope2 * HalfMaxVal + Intrcpt2
                End If
            End If
            HalfMaxLeft = MaxLoc + 1
            Do
                HalfMaxLeft -= 1
            Loop Until Fitteddata(HalfMaxLeft) < HalfMaxVal Or HalfMaxLeft <= leftEdge
            halfmaxfreq_left = 0
            'make sure there is a point after HalfMaxLeft
            If HalfMaxLeft > leftEdge Then
                myAr(0) = Fitteddata(HalfMaxLeft)
                fqAr(0) = FreqData(HalfMaxLeft)
                myAr(1) = Fitteddata(HalfMaxLeft + 1)
                fqAr(1) = FreqData(HalfMaxLeft + 1)
                If myAr(0) <> myAr(1) Then 'no point in doing a regression if points are the same
                    RegressionLin(myAr(0), fqAr(0), 2, Intrcpt2, slope2, r)
                    If r * r > 0.5 Then halfmaxfreq_left = slope2 * HalfMaxVal + Intrcpt2
                End If
            End If
            ' The rising flank runs from HalfMaxLeft to MaxLoc and gives slope1 and Intrcpt1. The
            ' falling flank runs from MaxLoc to HalfMaxright and gives xdt and xdi.
            If HalfMaxright - MaxLoc > 0 And MaxLoc - HalfMaxLeft > 0 Then 'make sure there are at least 2 points to fit
                ReDim myAr(HalfMaxright - MaxLoc)
                ReDim fqAr(UBound(myAr))
                Dim jjj As Int16 = 0
                For iter = MaxLoc To HalfMaxright
                    myAr(jjj) = FreqData(iter)
                    fqAr(jjj) = Fitteddata(iter)
                    jjj += 1
                Next
                RegressionLin(myAr(0), fqAr(0), jjj, xdi, xdt, r)
                ReDim myAr(MaxLoc - HalfMaxLeft)
                ReDim fqAr(UBound(myAr))
                jjj = 0
                For iter = HalfMaxLeft To MaxLoc
                    myAr(jjj) = FreqData(iter)
                    fqAr(jjj) = Fitteddata(iter)
                    jjj += 1
                Next
                RegressionLin(myAr(0), fqAr(0), jjj, Intrcpt1, slope1, r)
                ' The lines must rise then fall. For example, y = 2x and y = −2x + 8 give mu = (0
                ' − 8)/(−2 − 2) = 2 and an amplitude of 4.
                If xdt - slope1 <> 0 And slope1 > 0 And xdt < 0 Then
                    mu = (Intrcpt1 - xdi) / (xdt - slope1)
                    If mu < FreqData(HalfMaxLeft) Or mu > FreqData(HalfMaxright) Then mu = 0
                End If
            End If
            If mu = 0 Then
                mu = FreqData(MaxLoc)
                MaxPeakAmp = Fitteddata(MaxLoc)
                MaxFreq = mu
            Else
                MaxFreq = mu
                MaxPeakAmp = xdt * mu + xdi
                ' Writes the rising line up to the first point past mu, then the falling line from
                ' that point on.
                For iter = HalfMaxLeft To HalfMaxright
                    Fitteddata(iter) = slope1 * FreqData(iter) + Intrcpt1
                    If FreqData(iter + 1) > mu Then Exit For
                Next
                For iter = iter To HalfMaxright
                    Fitteddata(iter) = xdt * FreqData(iter) + xdi
                Next
            End If
            ' If both crossings exist, the width is their gap. If one exists, the width is twice
            ' its distance from mu; for example, a left crossing at 1.2 with mu at 1.5 gives 0.6.
            ' With none, the width is the span between the walked half-max samples.
            If halfmaxfreq_right <> 0 And halfmaxfreq_left <> 0 Then
                maxpw50 = Math.Abs(halfmaxfreq_right - halfmaxfreq_left)
            ElseIf halfmaxfreq_left <> 0 Then
                maxpw50 = Math.Abs(mu - halfmaxfreq_left) * 2
            ElseIf halfmaxfreq_right <> 0 Then
                maxpw50 = Math.Abs(halfmaxfreq_right - mu) * 2
            Else
                maxpw50 = Math.Abs(FreqData(HalfMaxright) - FreqData(HalfMaxLeft))
            End If

            For iter = StripLoc To 0 Step -1
                pkWeights(iter) = -1
            Next
            StripPeak = PeakLocs(StripLoc)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StripPeak")
        End Try
    End Function
    ''' <summary>
    ''' Strips one peak per call. It picks a section, finds half-max crossings from short line fits
    ''' on each flank, and places the peak at the vertex of a quadratic fitted between them. It
    ''' writes the flank fits into Fitteddata, marks the section and earlier ones −1, and returns
    ''' the section start, or −1 with all outputs zero.
    ''' </summary>
    Private Function StripPeakdF(ByRef pkWeights() As Double, ByRef PeakLocs() As Short, ByRef LastPeakIDX As Short, ByRef pkWeight As Double, _
                                 ByRef MaxPeakAmp As Double, ByRef MaxFreq As Double, ByRef maxpw50 As Double, ByRef Fitteddata() As Double) As Short
        Dim slopes(1) As Double
        Dim intercepts(1) As Double
        Dim RightFitRange(1) As Int32
        Dim LeftFitRange(1) As Int32
        StripPeakdF = -1
        Try
            'For dF we use slopes over neighboring points on either side to find the left and right 1/2 point
            'Calculate 1/2 value for nV and nV^2.
            Dim halfvaluefactor As Single
            ' In dB, half power is 10·|log10 0.5| ≈ 3.0103 below the peak. An AmpUnit outside
            ' these cases leaves the factor at 0, so HalfMaxVal becomes the section minimum.
            Select Case gFMRSettings.AmpUnit
                Case "nV", "nV^2"
                    halfvaluefactor = 0.5
                Case "dB"
                    halfvaluefactor = CSng(10 * Math.Abs((Math.Log(0.5) / Math.Log(10))))
            End Select

            ' Clearing the outputs first means an early exit reports zeros rather than stale
            ' values.
            pkWeight = 0
            MaxPeakAmp = 0
            MaxFreq = 0
            maxpw50 = 0

            'determine the highest weight
            Dim StripLoc As Short = 0
            Dim iter As Int32
            If pkWeights(0) = -1 Then 'the peaks stripped so far are marked with -1, so take the first one after them
                ' If no positive weight is found, iter finishes at LastPeakIDX, so that last
                ' section is the one tested below.
                For iter = 1 To LastPeakIDX - 1
                    If pkWeights(iter) > 0 Then Exit For
                Next
                StripLoc = CShort(iter)
            Else
                For iter = 1 To LastPeakIDX
                    If pkWeights(iter) > pkWeights(StripLoc) Then
                        StripLoc = CShort(iter)
                    End If
                Next
            End If
            ' Both −1 (already stripped) and 0 (below minPeakArea) end the call here.
            If pkWeights(StripLoc) <= 0 Then Exit Function
            pkWeight = pkWeights(StripLoc)

            'number of points used for the slope regressions
            Dim spreadFactor As Int16 = 3

            'Strip out the peak
            Dim HalfMaxLeft As Int32, HalfMaxright As Int32, MaxLoc As Int32, rightEdge As Int32, leftEdge As Int32
            If StripLoc = LastPeakIDX Then
                rightEdge = UBound(Fitteddata)
            Else
                rightEdge = PeakLocs(StripLoc + 1)
            End If
            If StripLoc = 0 Then
                leftEdge = 0
            Else
                leftEdge = PeakLocs(StripLoc)
            End If

            'Find peak max and half left and half right points
            HalfMaxLeft = leftEdge
            MaxLoc = leftEdge
            Dim jj As Int32
            For jj = leftEdge + 1 To rightEdge
                If Fitteddata(jj) > Fitteddata(MaxLoc) Then MaxLoc = jj
                If Fitteddata(jj) < Fitteddata(HalfMaxLeft) Then HalfMaxLeft = jj
            Next
            Dim HalfMaxVal As Double = Fitteddata(HalfMaxLeft) + halfvaluefactor * (Fitteddata(MaxLoc) - Fitteddata(HalfMaxLeft))
            ' In nV, half power is taken as sqrt(min² + 0.5·(max² − min²)); for example, min 0 and
            ' max 10 give √50 ≈ 7.07. In nV^2 the value is linear halfway. In dB it is the maximum
            ' minus 3.01.
            Select Case gFMRSettings.AmpUnit
                Case "nV"
                    HalfMaxVal = Math.Sqrt(Fitteddata(HalfMaxLeft) ^ 2 + halfvaluefactor * (Fitteddata(MaxLoc) ^ 2 - Fitteddata(HalfMaxLeft) ^ 2))                        '(maxV^2-minV^2)/2 + HL^2
                Case "nV^2"
                    HalfMaxVal = Fitteddata(HalfMaxLeft) + halfvaluefactor * (Fitteddata(MaxLoc) - Fitteddata(HalfMaxLeft))
                Case "dB"
                    HalfMaxVal = Fitteddata(MaxLoc) - halfvaluefactor
            End Select
            'this half max value is used to get the slopes between filteredData(HalfMaxLeft...HalfMaxLeft+spreadFactor) and filteredData(HalfMaxright-spreadFactor-1...HalfMaxright)
            'and use that to calculate the half max positions

            Dim regPoints(gFMRSettings.DerivDF) As Double
            ' regPoints has DerivDF + 1 slots, and the windows below use at most spreadFactor of
            ' them.
            Dim regAmps(UBound(regPoints)) As Double
            Dim nPts As Short
            Dim r As Double
            Dim halfmaxfreq_left, halfmaxfreq_right, mu As Double
            HalfMaxright = CShort(MaxLoc - 1)
            Do
                HalfMaxright += 1
            Loop Until Fitteddata(HalfMaxright) < HalfMaxVal Or HalfMaxright >= rightEdge
            halfmaxfreq_right = 0
            nPts = 0
            ' The window holds the crossing sample and its neighbours, at most spreadFactor
            ' points, and never passes MaxLoc or rightEdge. RightFitRange keeps its first and last
            ' index so the fitted line can be written back later.
            If HalfMaxright < rightEdge Then
                ' The backward pass takes HalfMaxright and, if it is not below MaxLoc, the point
                ' before it; nPts then reaches 2 with spreadFactor 3.
                iter = HalfMaxright
                Do
                    regPoints(nPts) = (FreqData(iter))
                    regAmps(nPts) = (Fitteddata(iter))
                    iter -= 1
                    nPts += 1
                Loop Until nPts > spreadFactor \ 2 Or iter < MaxLoc
                RightFitRange(0) = (iter + 1)
                ' The forward pass starts again at HalfMaxright and stops once nPts reaches
                ' spreadFactor or the pass passes rightEdge.
                iter = HalfMaxright
                Do
                    regPoints(nPts) = (FreqData(iter))
                    regAmps(nPts) = (Fitteddata(iter))
                    iter += 1
                    nPts += 1
                Loop Until nPts >= spreadFactor Or iter > rightEdge
                RightFitRange(1) = (iter - 1)
                ' A fit needs three samples and an r² above 0.5. The crossing frequency then comes
                ' from solving the line for HalfMaxVal.
                If nPts > 2 Then
                    RegressionLin(regPoints(0), regAmps(0), nPts, intercepts(0), slopes(0), r)
                    If r * r > 0.5 And slopes(0) <> 0 Then halfmaxfreq_right = (HalfMaxVal - intercepts(0)) / slopes(0)
                End If
            End If
            'Now get the slopes between filteredData(HalfMaxLeft...HalfMaxLeft+spreadFactor) and filteredData(HalfMaxright-spreadFactor-1...HalfMaxright)
            '   and use that to calculate the half max positions
            HalfMaxLeft = MaxLoc + 1
            ' Walks left from the maximum to the first point below half-max, or to the section
            ' start.
            Do
                HalfMaxLeft -= 1
            Loop Until Fitteddata(HalfMaxLeft) < HalfMaxVal Or HalfMaxLeft <= leftEdge
            halfmaxfreq_left = 0
            If HalfMaxLeft > leftEdge Then
                iter = HalfMaxLeft
                nPts = 0
                Do
                    regPoints(nPts) = (FreqData(iter))
                    regAmps(nPts) = (Fitteddata(iter))
                    iter += 1
                    nPts += 1
                Loop Until nPts > spreadFactor \ 2 Or iter > MaxLoc
                LeftFitRange(1) = (iter - 1)
                iter = HalfMaxLeft
                Do
                    regPoints(nPts) = (FreqData(iter))
                    regAmps(nPts) = (Fitteddata(iter))
                    iter -= 1
                    nPts += 1
                Loop Until nPts >= spreadFactor Or iter < leftEdge
                LeftFitRange(0) = (iter + 1)
                If nPts > 2 Then
                    ' Unlike the right side, the count passed here is one less than the number of
                    ' samples gathered.
                    RegressionLin(regPoints(0), regAmps(0), nPts - 1, intercepts(1), slopes(1), r)
                    If r * r > 0.5 And slopes(1) <> 0 Then halfmaxfreq_left = (HalfMaxVal - intercepts(1)) / slopes(1)
                End If
            End If
            'quadratic regression between the half max points gives the peak position
            If HalfMaxright - HalfMaxLeft > 3 Then
                ' Needs at least five points between the crossings; otherwise mu is 0 and the
                ' maximum sample is used.
                ReDim regPoints(HalfMaxright - HalfMaxLeft)
                ReDim regAmps(UBound(regPoints))
                nPts = -1
                For iter = HalfMaxLeft To HalfMaxright
                    nPts += 1
                    regPoints(nPts) = (FreqData(iter))
                    regAmps(nPts) = (Fitteddata(iter))
                Next
                Dim a, b, var As Double
                Dim tmp As Short
                ' Returns var, a and b, which the next lines treat as the x², x and constant
                ' terms.
                Quasi97.regress.RegressionQ(regPoints, regAmps, nPts, var, a, b, r, tmp)
                If var < 0 Then
                    ' A negative var means the parabola opens downward, so its vertex −a/(2·var)
                    ' is the peak; for example, var −2 and a 8 give mu 2. A vertex outside the
                    ' half-max span is rejected.
                    mu = (-a / (2 * var))
                    If mu > FreqData(HalfMaxright) Or mu < FreqData(HalfMaxLeft) Then mu = 0
                    If mu <> 0 Then
                        'set the amplitude at the peak position
                        Dim ttmp As Int32
                        ' The peak amplitude is interpolated linearly between the two samples that
                        ' straddle mu.
                        For ttmp = HalfMaxLeft To HalfMaxright - 1
                            If FreqData(ttmp) < mu And FreqData(ttmp + 1) >= mu Then
                                MaxPeakAmp = (mu - FreqData(ttmp)) * (Fitteddata(ttmp + 1) - Fitteddata(ttmp)) / (FreqData(ttmp + 1) - FreqData(ttmp)) + Fitteddata(ttmp)
                                Exit For
                            End If
                        Next
                        ' If no pair straddles mu, the amplitude at HalfMaxright is used.
                        If ttmp >= HalfMaxright Then MaxPeakAmp = Fitteddata(HalfMaxright)
                    End If
                End If
            Else
                mu = 0
            End If
            If mu = 0 Then
                'if the regression gives no peak position then just use MaxLoc
                mu = FreqData(MaxLoc)
                MaxPeakAmp = Fitteddata(MaxLoc)
                MaxFreq = mu
            Else
                MaxFreq = mu
            End If

            If halfmaxfreq_right <> 0 And halfmaxfreq_left <> 0 Then
                maxpw50 = Math.Abs(halfmaxfreq_right - halfmaxfreq_left)
            ElseIf halfmaxfreq_left <> 0 Then
                maxpw50 = Math.Abs(mu - halfmaxfreq_left) * 2
            ElseIf halfmaxfreq_right <> 0 Then
                maxpw50 = Math.Abs(halfmaxfreq_right - mu) * 2
            Else
                maxpw50 = Math.Abs(FreqData(HalfMaxright) - FreqData(HalfMaxLeft))
            End If

            ' Only flanks whose crossing was accepted are overwritten with their fitted line, over
            ' the window recorded while gathering points.
            If halfmaxfreq_right <> 0 Then
                For iter = RightFitRange(0) To RightFitRange(1)
                    Fitteddata(iter) = FreqData(iter) * slopes(0) + intercepts(0)
                Next
            End If
            If halfmaxfreq_left <> 0 Then
                For iter = LeftFitRange(0) To LeftFitRange(1)
                    Fitteddata(iter) = FreqData(iter) * slopes(1) + intercepts(1)
                Next
            End If

            ' Marking every index up to StripLoc lets the next call know, from pkWeights(0), that
            ' it should look after them.
            For iter = StripLoc To 0 Step -1
                pkWeights(iter) = -1
            Next
            StripPeakdF = PeakLocs(StripLoc)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StripPeakdF")
            ' On failure the current sweep is also saved for inspection.
            dumpdebugfile()
        End Try
    End Function
    ''' <summary>
    ''' Overwrites strippeakDEBUG.csv under AppDataPath with one "frequency,amplitude" line per
    ''' point of the module arrays.
    ''' </summary>
    Private Sub dumpdebugfile()
        Dim pkIDX As Int32
        Using sr As New StreamWriter(AppDataPath & "\strippeakDEBUG.csv", False)
            For pkIDX = 0 To UBound(FreqData)
                sr.WriteLine(FreqData(pkIDX).ToString & "," & AmpData(pkIDX).ToString)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Fills Deriv with the slope of a linear regression of sourceAr against FreqData over a short
    ''' window around each point. Near the ends the window is shortened so it does not leave the
    ''' array.
    ''' </summary>
    Private Sub GetDerivative(ByRef sourceAr() As Double, ByRef Deriv() As Double, ByRef diffFactor As Short)
        '************************************************************************
        ' sourceAr --- the data to differentiate against FreqData
        ' Deriv --- the resulting derivative
        ' DiffFactor --- the differentiation half-width in terms of number of data points
        '            for data arrays of size ranging from 512 to 4096, the diffFactor was varied from
        '            from 2 to 4, and 5; Fitting half-width was dependent on the diffFactor and
        '            the number of data points per division. Rule of thumb is to use odd number
        '            points for Fitting half-width (be greater than 7 but not more than 15 points)
        '            and differentiation factor (3 <diffFactor <5)       
        '************************************************************************ 

        Dim intercept, slope As Double
        Dim iter As Int32
        Dim xArray(diffFactor) As Double
        Dim fqArray(diffFactor) As Double
        ReDim Deriv(UBound(sourceAr))

        'Derivative for the leading edge
        Dim lEdge As Int32
        lEdge = 0
        ' For diffFactor 5, the half-width is 2, so indices 0 and 1 use windows starting at 0 with
        ' lengths 2 and 3.
        For iter = 0 To diffFactor \ 2 - 1
            Dim jj As Int32 = iter + diffFactor \ 2
            If jj > UBound(sourceAr) Then jj = UBound(sourceAr) - lEdge
            RegressionLin(FreqData(lEdge), sourceAr(lEdge), jj, intercept, slope, 0)
            Deriv(iter) = slope
        Next
        ' Derivative for the middle section
        For iter = diffFactor \ 2 To UBound(sourceAr) - diffFactor \ 2 - 1
            ' Interior points use a full diffFactor window that starts half a width before the
            ' point.
            lEdge = iter - diffFactor \ 2
            RegressionLin(FreqData(lEdge), sourceAr(lEdge), diffFactor, intercept, slope, 0)
            Deriv(iter) = slope
        Next
        ' Derivative for the trailing edge
        For iter = UBound(sourceAr) - diffFactor \ 2 To UBound(sourceAr)
            ' At the end, the window length shrinks from diffFactor\2 + diffFactor\2 down to
            ' diffFactor\2 as iter reaches the last index.
            Dim jj As Int32 = diffFactor \ 2 + UBound(sourceAr) - iter
            lEdge = UBound(sourceAr) - jj
            RegressionLin(FreqData(lEdge), sourceAr(lEdge), jj, intercept, slope, 0)
            Deriv(iter) = slope
        Next
    End Sub
    ''' <summary>
    ''' Copies the sweep settings across, then passes the module arrays FreqData and AmpData to
    ''' CaptureWaveform, so CalcFMRSResults works on whatever that call leaves in them.
    ''' </summary>
    Public Sub RunFMRSTest(ByRef FreqFrom As Single, ByRef FreqTo As Single, ByRef FreqStep As Single, _
                           ByRef Avg As Short, ByRef MRRes As Single, ByRef Offset As Double)
        SA.StartFrequency = FreqFrom
        SA.StopFrequency = FreqTo
        SA.FreqInc = FreqStep
        SA.Averages = Avg
        SA.CaptureWaveform(FreqData, AmpData, MRRes, Offset)
    End Sub
    ''' <summary>
    ''' Loads a "frequency,amplitude" text file in two passes: the first counts lines to size the
    ''' arrays, and the second parses them. A line without a comma, or with an unparsable number,
    ''' raises an exception, which is logged and leaves the arrays partly filled.
    ''' </summary>
    Public Sub ImportData(ByRef FreqData() As Double, ByRef AmpData() As Double, ByRef FileName As String)
        Dim co As Int32
        Try
            Dim Line As String
            co = 0
            'First read to find the number of lines
            Using Reader As New StreamReader(FileName)
                While Not Reader.EndOfStream
                    Line = Reader.ReadLine()
                    co += 1
                End While
            End Using

            ' An empty file gives arrays with upper bound −1, that is, no elements.
            ReDim FreqData(co - 1)
            ReDim AmpData(co - 1)
            Dim strsplit() As String
            co = 0
            Using Reader As New StreamReader(FileName)
                While Not Reader.EndOfStream
                    Line = Reader.ReadLine()
                    strsplit = Split(Line, ",")
                    FreqData(co) = CDbl(strsplit(0))
                    AmpData(co) = CDbl(strsplit(1))
                    co += 1
                End While
            End Using
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "ImportData")
        End Try
    End Sub
    ''' <summary>
    ''' Appends one "frequency, amplitude" line per point, and the file is created if it does not
    ''' exist. The arrays are read in step, so AmpData must be at least as long as FreqData. Errors
    ''' are logged under the name LogErrors.
    ''' </summary>
    Public Sub LogData(ByRef FreqData() As Double, ByRef AmpData() As Double, ByVal FileName As String)
        Dim pkIDX As Int32
        Try
            Using sr As New IO.StreamWriter(FileName, True)
                For pkIDX = 0 To UBound(FreqData)
                    sr.WriteLine(FreqData(pkIDX) & ", " & AmpData(pkIDX))
                Next
            End Using
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "LogErrors")
        End Try
    End Sub
    ''' <summary>
    ''' Evaluates amplitude·exp(−(x − centre)²/(2·sigma²)) at every X. The coefficient order is
    ''' amplitude, centre, sigma, matching the guess built in StripPeakGauss.
    ''' </summary>
    Private Sub GaussianModel(ByRef X() As Double, ByRef Y() As Double, ByRef Coefs() As Double)
        Dim mu, sigma, Maxi As Double
        Maxi = Coefs(0)
        mu = Coefs(1)
        sigma = Coefs(2)
        Dim xi As Int32
        For xi = 0 To UBound(X)
            Y(xi) = Maxi * Math.Exp(-(X(xi) - mu) ^ 2 / (2 * sigma ^ 2))
        Next
    End Sub
    ''' <summary>
    ''' Looks up the frequency and amplitude rows by key with Rows.Find and reads column 7 + col_1
    ''' from each. A missing row returns −1000 for that coordinate; for example, a missing amplitude
    ''' row returns the found X with Y still −1000.
    ''' </summary>
    Public Function GetPeak(ByVal rslt As Quasi97.ResultNet, ByVal col_1 As Int32, ByVal MaxPeakF As String, ByVal MaxPeakA As String) As System.Drawing.PointF
        Dim DR As System.Data.DataRow = Nothing

        Dim pt As New System.Drawing.PointF(-1000, -1000)
        DR = rslt.Results.Rows.Find(MaxPeakF)
        If DR Is Nothing Then Return pt
        pt.X = CSng(DR.Item(7 + col_1))
        DR = rslt.Results.Rows.Find(MaxPeakA)
        If DR Is Nothing Then Return pt
        pt.Y = CSng(DR.Item(7 + col_1))

        Return pt
    End Function

End Module
