' Stand-in, not the real hardware: the one simulated bench behind the device stand-ins
' (NI4882 analyzers, ISI2010Lib internal analyzer, QPSSplitLib magnet) and the host's bias and
' resistance reads. A head whose FMR spectrum is a flat baseline noise plus Lorentzian peaks; each
' peak's centre follows the applied field as f(H) = sqrt(f0^2 + k*H), its height the read bias.
' Settings (environment variables, read when first used; Reload reads them again):
'   FMR_BENCH_PEAKS  "f0GHz:kGHz2perOe:heightnV:widthGHz;..."  default "4:0.004:60:0.3;9:0.002:30:0.4;14:0.001:15:0.5"
'   FMR_BENCH_NOISE  baseline noise in nV rms                 default 5
'   FMR_BENCH_BIAS   read bias at which the heights hold      default 100
'   FMR_BENCH_MRRES  MR resistance in ohm                     default 600
'   FMR_BENCH_GPIB   GPIB analyzers "address:model,..."       default "18:E4440A"
Imports System.Globalization

Namespace SimulatedBench
    Public Structure Peak
        Public F0 As Double, K As Double, Height As Double, Width As Double
    End Structure

    Public Module Bench
        Public Peaks As New List(Of Peak)
        Public Noise As Double
        Public ReferenceBias As Double
        Public MRResistance As Double
        Public Analyzers As New Dictionary(Of Integer, String)
        ''' <summary>Applied field in Oe (set by the magnet).</summary>
        Public Field As Double
        ''' <summary>Read bias (set by the host); the peak heights scale with it.</summary>
        Public ReadBias As Double

        Sub New()
            Reload()
        End Sub

        Private Function Setting(name As String, def As String) As String
            Dim v = Environment.GetEnvironmentVariable(name)
            Return If(String.IsNullOrWhiteSpace(v), def, v)
        End Function

        Public Sub Reload()
            Dim inv = CultureInfo.InvariantCulture
            Peaks.Clear()
            For Each p In Setting("FMR_BENCH_PEAKS", "4:0.004:60:0.3;9:0.002:30:0.4;14:0.001:15:0.5").Split(";"c)
                Dim v = p.Split(":"c)
                Peaks.Add(New Peak With {.F0 = Double.Parse(v(0), inv), .K = Double.Parse(v(1), inv),
                                         .Height = Double.Parse(v(2), inv), .Width = Double.Parse(v(3), inv)})
            Next
            Noise = Double.Parse(Setting("FMR_BENCH_NOISE", "5"), inv)
            ReferenceBias = Double.Parse(Setting("FMR_BENCH_BIAS", "100"), inv)
            MRResistance = Double.Parse(Setting("FMR_BENCH_MRRES", "600"), inv)
            ReadBias = ReferenceBias
            Field = 0
            Analyzers.Clear()
            For Each a In Setting("FMR_BENCH_GPIB", "18:E4440A").Split(","c)
                Dim v = a.Split(":"c)
                Analyzers(Integer.Parse(v(0))) = v(1).Trim()
            Next
        End Sub

        ''' <summary>Resonance frequency in GHz of a peak at the present field.</summary>
        Public Function PeakFrequency(p As Peak) As Double
            Return Math.Sqrt(Math.Max(0, p.F0 * p.F0 + p.K * Field))
        End Function

        ''' <summary>The head's spectrum in nV rms at a frequency in GHz.</summary>
        Public Function Amplitude(fGHz As Double) As Double
            Dim a = Noise
            For Each p In Peaks
                Dim hw = p.Width / 2, d = fGHz - PeakFrequency(p)
                a += p.Height * ReadBias / ReferenceBias * hw * hw / (d * d + hw * hw)
            Next
            Return a
        End Function
    End Module
End Namespace
