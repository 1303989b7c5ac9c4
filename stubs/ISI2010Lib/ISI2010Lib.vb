' Stand-in, not the real ISI2010Lib: the tester's internal spectrum analyzer option "FMR", a plain device on the
' simulated bench (SimulatedBench.Bench). clsHOption (ProgID "ISI2010Lib.clsHOption") -> Hardware (clsHardware)
' -> Devices (1-based Collection with one clsSpectrum); clsSpectrum.Root.Root.Tag is the tester's serial number,
' from the environment variable FMR_BENCH_SERIAL (default "QST0000").
' clsSpectrum.GetTrace: start/stop/increment and the returned Freq() in MHz (grid start, start+inc, ... <= stop);
' Amp(0, k) = Bench.Amplitude(GHz) in nV rms (taken as per equivalent noise bandwidth, so nV and nV_eqnbw are the
' same), converted per AmpUnits: volt = V, db/db_eqnbw = dBV. Unless SkipBiasOffSubtract, a second trace is taken
' with Bench.ReadBias set to 0 for it, and subtracted in power; BaseLineOffset = its mean (in AmpUnits), added back in
' power unless SkipAddBaseLine. The bench is noiseless and flat: Averages, ACGaindB (referred back to the head),
' ReturnDataUnprocessed, the relays and the modes do not change the data; there is no frequency response to read
' (GetAmpFreqResponse returns False); MRRes is left as passed in.
' Limits: 200..20000 MHz, increment from 10 MHz (GetTrace takes any increment > 0), averages 1..255.
Imports SimulatedBench

Public Class clsHOption
    Private ReadOnly mHardware As clsHardware

    Public Sub New()
        mHardware = New clsHardware(Me)
    End Sub

    Public ReadOnly Property Hardware As clsHardware
        Get
            Return mHardware
        End Get
    End Property

    ''' <summary>The tester's serial number.</summary>
    Public ReadOnly Property Tag As String
        Get
            Dim s = Environment.GetEnvironmentVariable("FMR_BENCH_SERIAL")
            Return If(String.IsNullOrWhiteSpace(s), "QST0000", s.Trim())
        End Get
    End Property
End Class

Public Class clsHardware
    Public ReadOnly Property Root As clsHOption
    Public ReadOnly Property Devices As New Collection

    Friend Sub New(owner As clsHOption)
        Root = owner
        Devices.Add(New clsSpectrum(Me))
    End Sub
End Class

Public Class clsSpectrum
    Public Enum ScaleUnits As Short
        volt = 0
        db = 1
        db_eqnbw = 2
        nV = 3
        nV_eqnbw = 4
    End Enum

    Private mBaseLine As Double

    Friend Sub New(owner As clsHardware)
        Root = owner
    End Sub

    Public ReadOnly Property Root As clsHardware
    Public Property AmpUnits As ScaleUnits = ScaleUnits.nV_eqnbw
    Public Property ACGaindB As Single
    Public Property SkipAddBaseLine As Boolean
    Public Property SkipBiasOffSubtract As Boolean
    Public Property ReturnDataUnprocessed As Boolean
    Public Property SkipProcessing As Short
    Public Property SelectedAnalyzer As Short
    Public Property OperationMode As Short
    Public Property AlternateBiasDuringSweep As Short

    ''' <summary>Mean of the last bias-off trace, in AmpUnits (0 until one was taken).</summary>
    Public ReadOnly Property BaseLineOffset As Double
        Get
            Return mBaseLine
        End Get
    End Property

    Public Function Present() As Boolean
        Return True
    End Function

    Public Function CheckCalibration(Optional ByRef caloption As Short = 0) As Short
        Return 0
    End Function

    Public Function MinFrequency() As Single
        Return 200
    End Function

    Public Function MaxFrequency() As Single
        Return 20000
    End Function

    Public Function MinIncrement() As Single
        Return 10
    End Function

    Public Function MinAverages() As Short
        Return 1
    End Function

    Public Function MaxAverages() As Short
        Return 255
    End Function

    Public Sub SetSpectrumRelays(ByVal Relays As Short, ByVal Value As Short)
    End Sub

    Public Function GetAmpFreqResponse(ByRef CalMatrix(,) As Double) As Boolean
        Return False
    End Function

    Public Sub GetTrace(ByVal StartFreq As Single, ByVal StopFreq As Single, ByVal FreqInc As Single, ByVal Averages As Short,
                        ByRef Freq() As Double, ByRef Amp(,) As Double, ByRef MRRes As Single)
        If FreqInc <= 0 OrElse StopFreq < StartFreq Then
            Throw New ArgumentException("GetTrace: bad frequency range " & StartFreq & ".." & StopFreq & " step " & FreqInc)
        End If
        Dim n = CInt(Math.Floor((CDbl(StopFreq) - StartFreq) / FreqInc + 0.000001)) + 1
        Dim f(n - 1) As Double, a(0, n - 1) As Double
        For k = 0 To n - 1
            f(k) = StartFreq + k * CDbl(FreqInc)
            a(0, k) = Bench.Amplitude(f(k) / 1000)
        Next
        If Not SkipBiasOffSubtract Then
            Dim off(n - 1) As Double, bias = Bench.ReadBias
            Try
                Bench.ReadBias = 0
                For k = 0 To n - 1
                    off(k) = Bench.Amplitude(f(k) / 1000)
                Next
            Finally
                Bench.ReadBias = bias
            End Try
            Dim base = off.Average()
            For k = 0 To n - 1
                Dim p = Math.Max(a(0, k) ^ 2 - off(k) ^ 2, 0)
                a(0, k) = Math.Sqrt(If(SkipAddBaseLine, p, p + base * base))
            Next
            mBaseLine = ToUnits(base)
        End If
        For k = 0 To n - 1
            a(0, k) = ToUnits(a(0, k))
        Next
        Freq = f
        Amp = a
    End Sub

    Private Function ToUnits(nV As Double) As Double
        Select Case AmpUnits
            Case ScaleUnits.volt
                Return nV * 0.000000001
            Case ScaleUnits.db, ScaleUnits.db_eqnbw
                Return 20 * Math.Log10(nV * 0.000000001)
            Case Else
                Return nV
        End Select
    End Function
End Class
