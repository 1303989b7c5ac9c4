Imports System.Runtime.InteropServices

''' <summary>
''' The external analyzer as the host and FMRApp reach it (clsHOption.Hardware). The properties only
''' store their values, because RestoreParameters sets them before the GPIB device exists; the
''' instrument is set when a trace is taken.
''' </summary>
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class ClsExtHardware

    Private Const ErrModId As String = "ClsExtHardware"
    ''' <summary>Kernel radius of the median filter that removes spikes from a trace.</summary>
    Private Const MedianFactor As Integer = 1

    Public Property DoNotUseInternalPreAmp As Boolean = False
    Public Property MatchAveragesToTestRBW As Boolean = True
    ''' <summary>MHz; 0 leaves the analyzer's automatic value.</summary>
    Public Property VideoBandWidth As Single = 0
    ''' <summary>MHz; 0 leaves the analyzer's automatic value.</summary>
    Public Property ResolutionBandWidth As Single = 0
    ''' <summary>The unit the analyzer reports in (UNIT:POW), one of SpectrumYUnits.</summary>
    Public Property MeterAmpYUnit As String = "DBM"
    Public Property ReturnAllDataPoints As Boolean = False
    Public Property ReturnDataUnprocessed As Boolean = False

    ' FMRApp's external-analyzer members (late-bound through clsSA2010). Frequencies are in MHz.
    Public ReadOnly Property MinFrequency As Single = 0
    Public ReadOnly Property MaxFrequency As Single = 20000
    Public ReadOnly Property MinIncrement As Single = 0.2
    Public Function MinAverages() As Short
        Return 1
    End Function
    Public Function MaxAverages() As Short
        Return 255
    End Function
    ''' <summary>Gain ahead of the analyzer in dB; GetTrace refers the amplitudes back to the head.</summary>
    Public Property ACGaindB As Single = 0
    ''' <summary>GetTrace's amplitude unit, as FMRApp's ScaleUnits: 0 V, 1 and 2 dBV, 3 and 4 nV.</summary>
    Public Property AmpUnits As Short = 4
    Public Property SkipAddBaseLine As Boolean = False
    Public Property SkipBiasOffSubtract As Boolean = False
    ''' <summary>Divide the amplitudes by the response that ReadAmpFreqResponse kept.</summary>
    Public Property ApplyFrequencyResponse As Boolean = False
    Private RespF(), RespG() As Double
    ''' <summary>Mean of the last bias-off trace, in AmpUnits (0 until one was taken).</summary>
    Public ReadOnly Property BaseLineOffset As Double

    ''' <summary>True when an analyzer was identified at start.</summary>
    Public Function Present() As Boolean
        Return objDevice IsNot Nothing AndAlso objDevice.SAType IsNot Nothing
    End Function

    ''' <summary>The analyzer calibrates itself: always 0 (OK).</summary>
    Public Function CheckCalibration(Optional ByRef caloption As Short = 0) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Keeps the internal analyzer's response for ApplyFrequencyResponse. Its layout is ISI2010Lib's,
    ''' taken as row 0 frequency in MHz (ascending), row 1 the linear gain; two columns are read as two
    ''' rows; fewer than two points mean none.
    ''' </summary>
    Public Sub ReadAmpFreqResponse(ByRef CalMatrix(,) As Double)
        RespF = Nothing : RespG = Nothing
        If CalMatrix Is Nothing Then Exit Sub
        Dim rows = UBound(CalMatrix, 1) = 1, n = If(rows, UBound(CalMatrix, 2), UBound(CalMatrix, 1)) + 1
        If n < 2 OrElse Not rows AndAlso UBound(CalMatrix, 2) <> 1 Then Exit Sub
        ReDim RespF(n - 1), RespG(n - 1)
        For i = 0 To n - 1
            RespF(i) = If(rows, CalMatrix(0, i), CalMatrix(i, 0))
            RespG(i) = If(rows, CalMatrix(1, i), CalMatrix(i, 1))
        Next
    End Sub

    ''' <summary>
    ''' A spectrum on the grid StartFreq, StartFreq + FreqInc, ... up to StopFreq (MHz in and out);
    ''' Amp(0, i) in AmpUnits. The analyzer sweeps the grid's span with one point per grid point
    ''' (101 to 8192 points); each grid point takes the nearest analyzer point, or with
    ''' MatchAveragesToTestRBW the mean of those within FreqInc/2. Unless SkipBiasOffSubtract, a trace
    ''' with the read bias off is subtracted in power and its mean (BaseLineOffset) added back in power
    ''' unless SkipAddBaseLine. MRRes is left as given. Throws when no analyzer answers.
    ''' </summary>
    Public Sub GetTrace(ByVal StartFreq As Single, ByVal StopFreq As Single, ByVal FreqInc As Single, ByVal Averages As Short,
                        ByRef Freq() As Double, ByRef Amp(,) As Double, ByRef MRRes As Single)
        If Not Present() Then Throw New InvalidOperationException("No spectrum analyzer answers at GPIB address " & PrimaryAddress & ".")
        If FreqInc <= 0 OrElse StopFreq <= StartFreq Then Throw New ArgumentException("Bad frequency range " & StartFreq & " to " & StopFreq & " MHz, step " & FreqInc)
        Dim n = CInt(Math.Floor((CDbl(StopFreq) - StartFreq) / FreqInc + 0.000001)) + 1
        Dim unit = If(MeterAmpYUnit = "", "DBM", MeterAmpYUnit.ToUpperInvariant())
        SetAnalyzerToTestDefault()
        If MatchAveragesToTestRBW Then objDevice.SetAverages(Math.Max(1, CInt(Averages)))
        objDevice.SetTraceDataFormat("ASCii")
        objDevice.SetYAxisUnit(unit)
        objDevice.SetStartFrequency(StartFreq * 1000000.0F)
        objDevice.SetStopFrequency(CSng(If(n > 1, StartFreq + (n - 1) * CDbl(FreqInc), StopFreq) * 1000000.0))
        If VideoBandWidth > 0 Then objDevice.SetVideoBW(VideoBandWidth)
        If ResolutionBandWidth > 0 Then objDevice.SetResolutionBW(ResolutionBandWidth)
        objDevice.SetNumberOfSweepPoints(Math.Min(8192, Math.Max(101, n)))

        Dim raw(,) As Double = Nothing, off(,) As Double = Nothing
        objDevice.GetSingleSpectrumTrace(raw, 0)
        If Not SkipBiasOffSubtract AndAlso QST IsNot Nothing Then
            Dim ch = QST.Hardware.MRChannel, bias = QST.Hardware.GetReadBias(ch)
            Try
                QST.Hardware.SetBias(ch, 0)
                Threading.Thread.Sleep(CInt(QST.QSTHardware.ReadBiasSettleTime_ms))
                objDevice.GetSingleSpectrumTrace(off, 0)
            Finally
                QST.Hardware.SetBias(ch, bias)
            End Try
        End If
        Dim m = UBound(raw, 2) + 1, v(m - 1) As Double, base As Double
        If off IsNot Nothing Then
            For k = 0 To m - 1
                base += Volts(off, k, unit) / m
            Next
            _BaseLineOffset = ToUnits(base)
        End If
        For k = 0 To m - 1
            v(k) = Volts(raw, k, unit)
            ' The baseline goes back in power, as the bias-off trace comes out.
            If off IsNot Nothing Then v(k) = Math.Sqrt(Math.Max(v(k) ^ 2 - Volts(off, k, unit) ^ 2, 0) + If(SkipAddBaseLine, 0, base * base))
        Next
        If Not ReturnDataUnprocessed Then
            Dim unfiltered() As Double = CType(v.Clone(), Double())
            MedianFilter(unfiltered(0), m, MedianFactor, v(0))
        End If

        Dim f0 = raw(1, 0) / 1000000.0, df = (raw(1, m - 1) / 1000000.0 - f0) / Math.Max(1, m - 1)
        Dim h = If(MatchAveragesToTestRBW AndAlso df > 0, CInt(Math.Floor(FreqInc / 2 / df + 0.000001)), 0)
        ReDim Freq(n - 1), Amp(0, n - 1)
        For i = 0 To n - 1
            Freq(i) = StartFreq + i * CDbl(FreqInc)
            Dim c = If(df > 0, Math.Min(m - 1, Math.Max(0, CInt(Math.Round((Freq(i) - f0) / df)))), 0)
            Dim lo = Math.Max(0, c - h), hi = Math.Min(m - 1, c + h)
            Amp(0, i) = ToUnits(Enumerable.Range(lo, hi - lo + 1).Average(Function(k) v(k)))
        Next
    End Sub

    ''' <summary>
    ''' Point k of a trace as rms volts at the head: from the analyzer's unit (50 ohm), less ACGaindB and,
    ''' with ApplyFrequencyResponse, the kept response (linearly interpolated, held at the ends).
    ''' </summary>
    Private Function Volts(ByVal raw(,) As Double, ByVal k As Integer, ByVal unit As String) As Double
        Dim x = raw(0, k), v As Double
        Select Case unit
            Case "V" : v = x
            Case "A" : v = 50 * x
            Case "W" : v = Math.Sqrt(50 * x)
            Case "DBM" : v = Math.Sqrt(0.05 * 10 ^ (x / 10))
            Case "DBMV", "DBUV" : v = 10 ^ (x / 20) / If(unit = "DBMV", 1000.0, 1000000.0)
            Case "DBMA", "DBUA" : v = 50 * 10 ^ (x / 20) / If(unit = "DBMA", 1000.0, 1000000.0)
            Case Else : Throw New NotSupportedException("The analyzer unit " & unit & " is not a voltage, current or power.")
        End Select
        v /= 10 ^ (ACGaindB / 20)
        If ApplyFrequencyResponse AndAlso RespF IsNot Nothing Then
            Dim f = raw(1, k) / 1000000.0, i = 0
            While i < RespF.Length - 2 AndAlso f > RespF(i + 1)
                i += 1
            End While
            Dim t = Math.Min(1, Math.Max(0, (f - RespF(i)) / (RespF(i + 1) - RespF(i))))
            Dim g = RespG(i) + t * (RespG(i + 1) - RespG(i))
            If g > 0 Then v /= g
        End If
        Return v
    End Function

    ''' <summary>The "per equivalent noise bandwidth" units are taken as the reading itself, as on the internal analyzer.</summary>
    Private Function ToUnits(ByVal v As Double) As Double
        Select Case AmpUnits
            Case 0 : Return v
            Case 1, 2 : Return 20 * Math.Log10(v)
            Case Else : Return v * 1000000000.0
        End Select
    End Function

    Public Sub GetNewProperties(ByRef outDynArr As ArrayList, ByRef propDetails(,) As String)
        AddCustomProperty("Do Not Use Internal Pre-Amp", "DoNotUseInternalPreAmp", False, "", False, outDynArr, propDetails, Me)
        AddCustomProperty("Match Averages to Test RBW", "MatchAveragesToTestRBW", False, "", False, outDynArr, propDetails, Me)
        AddCustomProperty("VBW (MHz)", "VideoBandWidth", False, "", False, outDynArr, propDetails, Me)
        AddCustomProperty("RBW (MHz)", "ResolutionBandWidth", False, "", False, outDynArr, propDetails, Me)
        AddCustomProperty("Amplitude Units", "MeterAmpYUnit", True, SpectrumYUnits, False, outDynArr, propDetails, Me)
    End Sub

    ''' <summary>
    ''' One sweep at the analyzer's present settings: XY_Array as GetSingleSpectrumTrace gives it
    ''' (row 0 amplitude, row 1 frequency in Hz), YArray the amplitudes, median-filtered unless
    ''' ReturnDataUnprocessed.
    ''' </summary>
    Public Sub Getrace2(ByRef YArray() As Double, ByRef XY_Array(,) As Double)
        objDevice.GetSingleSpectrumTrace(XY_Array, 0)
        Dim n As Integer = UBound(XY_Array, 2) + 1
        ReDim YArray(n - 1)
        For i As Integer = 0 To n - 1
            YArray(i) = XY_Array(0, i)
        Next
        If Not ReturnDataUnprocessed Then
            Dim raw() As Double = CType(YArray.Clone(), Double())
            MedianFilter(raw(0), n, MedianFactor, YArray(0))
        End If
    End Sub

End Class
