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
