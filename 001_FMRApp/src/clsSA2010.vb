' Wraps a late-bound spectrum-analyzer hardware object held in FMRHDW: it finds the object, keeps
' the sweep settings, captures amplitude/frequency traces and post-processes them. Initialize or
' SetAnalyzer must bind FMRHDW first. Until then, Present is False, GetTrace returns a two-point
' placeholder, and the range and averaging limits fall back to fixed defaults. GetTrace
' temporarily overrides the hardware's processing flags and amplitude units from gFMRSettings,
' captures, and can merge a fine rescan around the peak. It then converts and scales the data and
' restores the flags. SetAnalyzer swaps both FMRHDW and gFMRSettings between the internal and
' external analyzers.
Option Strict Off
Option Explicit On

Imports Quasi97
Imports ISI2010Lib
Public Class clsSA2010

    ''' <summary>
    ''' GetTrace converts these numeric codes with CType into ISI2010Lib's clsSpectrum.ScaleUnits,
    ''' so the numbers here are what reach the hardware.
    ''' </summary>
    Enum ScaleUnits As Short
        volt = 0
        db = 1
        db_eqnbw = 2
        nV = 3
        nV_eqnbw = 4
    End Enum

    Private mvarStartFreq As Single
    Private mvarStopFreq As Single
    Private mvarFreqIncrement As Single
    Private mvarAverages As Short
    Private mvarSweepTime As Single

    ''' <summary>
    ''' Late-bound under Option Strict Off, so every member call on it is resolved at run time.
    ''' Nothing means no hardware is bound.
    ''' </summary>
    Public FMRHDW As Object

    Const ErrModID As String = "clsSA2010: "

    Public ConvFactor As Single

    Public ChannelSelection As Short

    Public TestCaseFileName As String

    Private mvarLastMode As Short

    Public BaseLineOffset As Double


    Public Sub ShowTestSettings(Optional ByRef paramString As String = "")
        GShowForm(Of frmFilter)(gSettingsMenu)
    End Sub

    Public Function CheckCalibration(Optional ByRef caloption As Short = 0) As Short
        ' With no hardware the function is never assigned and returns the Short default, 0.
        If Present Then
            CheckCalibration = FMRHDW.CheckCalibration(caloption)
        End If
    End Function

    Public ReadOnly Property Present() As Boolean
        Get
            If (FMRHDW Is Nothing) Then
                Present = False
            Else
                Present = FMRHDW.Present()
            End If
        End Get
    End Property

    Public Property StartFrequency() As Single
        Get
            StartFrequency = mvarStartFreq
        End Get
        Set(ByVal Value As Single)
            ' Out-of-range values are silently ignored and the previous start frequency is kept.
            ' With no hardware, the accepted range is 0.2 to 20.
            If (Value >= MinFrequency And Value <= MaxFrequency) Then
                mvarStartFreq = Value
            Else
            End If
        End Set
    End Property

    Public Property SweepTime() As Single
        Get
            SweepTime = mvarSweepTime
        End Get
        Set(ByVal Value As Single)
            mvarSweepTime = Value
        End Set
    End Property

    Public Property StopFrequency() As Single
        Get
            StopFrequency = mvarStopFreq
        End Get
        Set(ByVal Value As Single)
            ' Same rule as StartFrequency: a value outside MinFrequency..MaxFrequency leaves the
            ' stored stop frequency unchanged.
            If (Value >= MinFrequency And Value <= MaxFrequency) Then
                mvarStopFreq = Value
            Else
            End If
        End Set
    End Property

    Public Property FreqInc() As Single
        Get
            FreqInc = mvarFreqIncrement
        End Get
        Set(ByVal Value As Single)
            ' Not range-checked against MinFreqInc/MaxFreqInc. GetTrace passes it to the hardware
            ' without the x1000 scaling applied to frequencies.
            mvarFreqIncrement = Value
        End Set
    End Property

    Public ReadOnly Property MaxFrequency() As Single
        Get
            If (FMRHDW Is Nothing) Then
                MaxFrequency = 20
            Else
                ' The hardware limit is divided by 1000 so it is in the same units as
                ' StartFrequency and StopFrequency.
                MaxFrequency = FMRHDW.MaxFrequency() / 1000.0F
            End If

        End Get
    End Property

    Public ReadOnly Property MinFrequency() As Single
        Get
            If (FMRHDW Is Nothing) Then
                MinFrequency = 0.2
            Else
                MinFrequency = FMRHDW.MinFrequency / 1000.0F
            End If
        End Get
    End Property

    Public ReadOnly Property MinFreqInc() As Single
        Get
            If (FMRHDW Is Nothing) Then
                MinFreqInc = 50
            Else
                ' Taken from the hardware as is, not divided by 1000, matching how FreqInc is
                ' passed unscaled.
                MinFreqInc = FMRHDW.MinIncrement
            End If
        End Get
    End Property

    Public ReadOnly Property MaxFreqInc() As Single
        Get
            MaxFreqInc = 1000
        End Get
    End Property

    Public Property Averages() As Short
        Get
            Averages = mvarAverages
        End Get
        Set(ByVal Value As Short)
            'extract highest averaging value
            Dim i As Short
            Dim avgPow2 As Short

            ' Keeps only the highest set bit among bits 0 to 7, rounding the value down to a power
            ' of two. For example, 100 (binary 1100100) has bits 2, 5 and 6 set, so 64 is stored.
            ' Values outside the limits are ignored.
            If (Value >= MinAverages And Value <= MaxAverages) Then
                For i = 0 To 7
                    If (((1 << i) And (Value)) <> 0) Then
                        avgPow2 = (1 << (i And &HF))
                    End If
                Next i
                mvarAverages = avgPow2
            End If
        End Set
    End Property

    Public ReadOnly Property MinAverages() As Short
        Get
            If (FMRHDW Is Nothing) Then
                MinAverages = 1
            Else
                MinAverages = FMRHDW.MinAverages()
            End If
        End Get
    End Property

    Public ReadOnly Property MaxAverages() As Short
        Get
            If (FMRHDW Is Nothing) Then
                MaxAverages = 255
            Else
                MaxAverages = FMRHDW.MaxAverages()
            End If
        End Get
    End Property

    ' Property Max/Min AverageMod and NumIncrements cannot be queried from ISI2010.
    ' The values needs to be taken from hardware settings.

    Public ReadOnly Property QSTSerialNumber() As String
        Get
            QSTSerialNumber = ""
            ' Returns the empty string unless hardware is bound and the SpectrumAnalyzer setting
            ' is 0. In that case the tag of the hardware's root's root is returned.
            If FMRHDW Is Nothing Then
                Exit Property
            End If
            If (gFMRSettings.SpectrumAnalyzer = 0) Then
                QSTSerialNumber = FMRHDW.Root.Root.Tag
            End If
        End Get
    End Property


    Public ReadOnly Property QSTSN() As String
        Get
            QSTSN = QSTSerialNumber
        End Get
    End Property

    Public Sub Initialize(ByRef hopt As Quasi97.clsHardwareOption)
        ' مقدار دهی برای مینی سه و سایر حالت ها
        Dim i As Short
        Dim tempdev As Object

        Try

            ' Cleared first so that an unrecognized option or a failed search leaves no stale
            ' device bound.
            FMRHDW = Nothing

            If (Not hopt Is Nothing) Then
                If (Not hopt.GetHandle() Is Nothing) Then
                    ' For an ISI2010Lib option, the first device whose type name is clsSpectrum in
                    ' its 1-based Devices collection is used. For a SpectrumAnalyzer option, the
                    ' Hardware object itself is used.
                    If (hopt.ClassName = "ISI2010Lib.clsHOption") Then
                        'For minis devices
                        tempdev = hopt.GetHandle().Hardware.Devices
                        For i = 1 To tempdev.count
                            If (TypeName(tempdev(i)) = "clsSpectrum") Then
                                FMRHDW = tempdev(i)
                                Exit For
                            End If
                        Next i
                    ElseIf (hopt.ClassName = "SpectrumAnalyzer.clsHOption") Then
                        FMRHDW = hopt.GetHandle().Hardware
                    End If
                End If

            End If
            If (Not (FMRHDW Is Nothing)) Then
                ' The default AC gain is pushed only to hardware that reports itself present.
                If (FMRHDW.Present()) Then
                    FMRHDW.ACGaindB = gFMRSettings.DefACGain
                End If

            End If

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Initialize")
        End Try

    End Sub


    ' -------------------------------------------------------------------------
    ' Keep this sub for backward compatibility. Use GetTrace
    ' instead in new code.
    ' -------------------------------------------------------------------------
    Public Sub CaptureWaveform(ByRef FreqData() As Double, ByRef AmpData() As Double, ByRef MRRes As Single, ByRef Offset As Double)
        GetTrace(FreqData, AmpData, MRRes, Offset)
    End Sub


    Public Sub GetTrace(ByRef FreqData() As Double, ByRef AmpData() As Double, ByRef MRRes As Single, ByRef Offset As Double)

        Dim k, l As Integer

        Dim FineFreq() As Double
        Dim FineAmp(,) As Double

        Dim Amp(,) As Double
        Dim CoarseFreq() As Double

        Dim SkipAddBaseLine, SkipBiasOffSubtract, ReturnDataUnprocessed As Boolean
        Dim AmpUnitsCode As Short
        Dim OrigAmpUnits As Short


        ' Placeholder result returned when no hardware is bound: FreqData is {0, 1} and AmpData is
        ' {0, 0}.
        AmpData = New Double(1) {}
        FreqData = New Double(1) {}

        FreqData(1) = 1

        ReDim Amp(0, 0), FineFreq(0), FineAmp(0, 0), CoarseFreq(0)

        If (FMRHDW Is Nothing) Then Exit Sub


        Try
            ' The current units and three processing flags are saved so the hardware is left as
            ' found. The flags are restored after the Try, so this happens even when the capture
            ' throws; the units are restored inside it.
            OrigAmpUnits = FMRHDW.AmpUnits

            SkipAddBaseLine = FMRHDW.SkipAddBaseLine
            SkipBiasOffSubtract = FMRHDW.SkipBiasOffSubtract

            ReturnDataUnprocessed = FMRHDW.ReturnDataUnprocessed


            AmpUnitsCode = GetValidAmpUnits(gFMRSettings.AmpUnit)
            If (AmpUnitsCode <> -1) Then
                FMRHDW.AmpUnits = CType(AmpUnitsCode, ISI2010Lib.clsSpectrum.ScaleUnits)
            End If


            ' SubtractOffset drives the hardware's skip-baseline flag, and the bias-off flag is
            ' inverted, so each setting maps onto the opposite-sense hardware switch.
            FMRHDW.SkipAddBaseLine = gFMRSettings.SubtractOffset

            FMRHDW.SkipBiasOffSubtract = Not gFMRSettings.subtractbiasoff
            FMRHDW.ReturnDataUnprocessed = gFMRSettings.SkipProcessing

            ' Properties here hold frequencies 1000 times coarser than the hardware uses, so
            ' they are multiplied going in and the returned CoarseFreq values are divided by 1000.
            FMRHDW.GetTrace((StartFrequency * 1000), (StopFrequency * 1000), FreqInc, Averages, CoarseFreq, Amp, MRRes)

            ' The offset is reported only when it was subtracted; otherwise callers receive 0.
            If gFMRSettings.SubtractOffset Then
                Offset = FMRHDW.BaseLineOffset
            Else
                Offset = 0
            End If

            If gFMRSettings.FineScanPeak Then

                Dim PeakIdx As Integer = 0

                ' Find Peak Frequency Amplitude

                For k = 0 To UBound(CoarseFreq)
                    ' Strict comparison on row 0, so among equal maxima the first point wins.
                    If Amp(0, k) > Amp(0, PeakIdx) Then PeakIdx = k
                Next

                ' Re-Capture High Resolution Trace
                FMRHDW.GetTrace(CSng(CoarseFreq(PeakIdx) - gFMRSettings.FineScanRangeMhz), CSng(CoarseFreq(PeakIdx) + gFMRSettings.FineScanRangeMhz), 0.5, Averages, FineFreq, FineAmp, MRRes)

                ' Sets size of New Merged Data Array

                ReDim FreqData(UBound(CoarseFreq) + 1 + UBound(FineFreq) + 20)
                ' Both arrays are sized for every coarse and fine point plus 20 spare slots. They
                ' are trimmed to the last written index once merging ends.
                ReDim AmpData(UBound(FreqData))

                ' Loads First Part of Coarse Data Into New Merged Array
                k = 0
                l = -1
                ' Copies coarse points lying below the first fine frequency. The comparison uses
                ' raw hardware units, and only the stored copies are divided by 1000.
                While CoarseFreq(k) < FineFreq(0)
                    l = l + 1
                    FreqData(l) = CoarseFreq(k) / 1000
                    AmpData(l) = Amp(0, k)
                    k = k + 1
                End While
                ' Loads High Resolution Fine Data Into New Merged Array
                For k = 0 To UBound(FineFreq)
                    l = l + 1
                    FreqData(l) = FineFreq(k) / 1000
                    AmpData(l) = FineAmp(0, k)
                Next

                ' Loads Last Part of Coarse Data Into New Merged Array
                k = 0
                ' Skips the coarse points that the fine segment already covers. CoarseFreq is
                ' divided by 1000 here because FreqData already holds scaled values.
                While (CoarseFreq(k) / 1000) < FreqData(l)
                    k = k + 1
                    If k > UBound(CoarseFreq) Then Exit While
                End While

                ' Example: coarse 1000, 2000, 3000, 4000 and fine 1500 to 2500 give 1, then the
                ' fine points 1.5 to 2.5, then 3 and 4. Coarse 2000 is dropped because it lies
                ' inside the fine span.
                While k <= UBound(CoarseFreq)
                    l = l + 1
                    FreqData(l) = CoarseFreq(k) / 1000
                    AmpData(l) = Amp(0, k)
                    k = k + 1
                End While

                ' Removes the unused slack, leaving l + 1 merged points.
                ReDim Preserve FreqData(l)
                ReDim Preserve AmpData(l)

            Else

                ReDim AmpData(UBound(CoarseFreq))
                ReDim FreqData(UBound(CoarseFreq))

                For k = 0 To UBound(FreqData)
                    AmpData(k) = Amp(0, k)
                    ' Negative amplitudes are clamped to zero only in this single-scan branch, and
                    ' only when processing is enabled.
                    If AmpData(k) < 0 And gFMRSettings.SkipProcessing = False Then AmpData(k) = 0
                    FreqData(k) = CoarseFreq(k) / 1000
                Next
            End If
            ' End Inserted Code
            If (Not gFMRSettings.SkipProcessing) Then
                ' Unit conversion uses the offset chosen above and is skipped when raw data is
                ' requested.
                ModifyDataForAmpUnits(AmpData, Offset)
            End If

            ' Only restored when the units were changed above, since AmpUnitsCode is -1 for
            ' unrecognized unit strings.
            If (AmpUnitsCode <> -1) Then
                'restore preset value
                FMRHDW.AmpUnits = CType(OrigAmpUnits, ISI2010Lib.clsSpectrum.ScaleUnits)
            End If


            If (gFMRSettings.ScaleResults And (Not gFMRSettings.SkipProcessing)) Then
                For k = 0 To UBound(FreqData)
                    If (gFMRSettings.ScaleResultsType = 0) Then
                        ' Type 0 multiplies by MRRes/50 + 2π·f·MRRes·C·0.001 + 1, with f the
                        ' scaled frequency. For example, MRRes 100, f 10 and C 1 give 2 + 6.283 +
                        ' 1 = 9.283. Any other type multiplies by (MRRes + 50)/50, so MRRes 50
                        ' doubles the amplitude.
                        AmpData(k) = (MRRes / 50 + 2 * Math.PI * FreqData(k) * MRRes * gFMRSettings.HeadCapacitance * 0.001 + 1) * AmpData(k)
                    Else
                        AmpData(k) = (AmpData(k) * (MRRes + 50) / 50)
                    End If
                Next k
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "GetTrace")
        End Try

        ' FMRHDW is known to be bound here, because GetTrace returned earlier when it was Nothing.
        FMRHDW.SkipAddBaseLine = SkipAddBaseLine
        FMRHDW.SkipBiasOffSubtract = SkipBiasOffSubtract
        FMRHDW.ReturnDataUnprocessed = ReturnDataUnprocessed

    End Sub

    Public Sub RestoreParameters()

    End Sub

    Public Sub StoreParameters()

    End Sub

    Private Sub Class_Terminate_Renamed()

        FMRHDW = Nothing
    End Sub


    Public Function GetValidAmpUnits(ByRef AmpUnit As String) As Short
        Select Case (AmpUnit)
            Case ("Volt")
                GetValidAmpUnits = ScaleUnits.volt
            Case ("dB")
                ' "dB" maps to code 4, nV_eqnbw, the same code as "nV" and "nV^2". Matching is
                ' exact and case-sensitive.
                GetValidAmpUnits = ScaleUnits.nV_eqnbw
            Case "nV", "nV^2"
                GetValidAmpUnits = ScaleUnits.nV_eqnbw '??? not supported yet nV
            Case Else
                ' -1 tells GetTrace to leave the hardware's amplitude units unchanged and not
                ' restore them afterwards.
                GetValidAmpUnits = -1
        End Select
    End Function

    Public Sub SetAnalyzer(ByRef SelAnalyzer As Short)
        Try

            Dim i As Short
            Dim Devices As Object
            Dim CalMatrix(,) As Double
            Dim ResponseRead As Boolean

            ' Does nothing unless some hardware was already bound, even though the device is
            ' searched again below.
            If (FMRHDW Is Nothing) Then Exit Sub


            ReDim CalMatrix(0, 0)

            Dim HWOption As Object = qst.HOptionManager.GetPointerByFunction(Application.InternalAnalyzerOption)


            Devices = HWOption.GetHandle().Hardware.Devices

            ' Rebinds FMRHDW to the first clsSpectrum device of the internal analyzer option. If
            ' none is found, the previous binding stays.
            For i = 1 To Devices.count
                If (TypeName(Devices(i)) = "clsSpectrum") Then
                    FMRHDW = Devices(i)
                    Exit For
                End If
            Next i

            ' Only 0 and 1 are handled. For any other value FMRHDW stays on the internal device
            ' and gFMRSettings is unchanged.
            Select Case SelAnalyzer
                Case 0
                    'Include Minis
                    FMRHDW.OperationMode = 0

                    ' Selects relay setting 5 for the internal analyzer, then switches the global
                    ' settings to the internal set.
                    FMRHDW.SetSpectrumRelays(5, 100)
                    FMRHDW.AlternateBiasDuringSweep = 1
                    FMRHDW.SelectedAnalyzer = 0
                    gFMRSettings = IntFMRSettings

                Case 1
                    ' Run an Extra UUT
                    FMRHDW.AlternateBiasDuringSweep = 1
                    FMRHDW.SelectedAnalyzer = 1

                    FMRHDW.SetSpectrumRelays(6, 100)

                    ' The calibration matrix must be read from the internal device before FMRHDW
                    ' is reassigned below. After the reassignment only the external hardware is
                    ' reachable.
                    ResponseRead = FMRHDW.GetAmpFreqResponse(CalMatrix)

                    HWOption = qst.HOptionManager.GetPointerByFunction(Application.ExternalAnalyzerOption)

                    ' From here on FMRHDW is the external analyzer's hardware object, not a
                    ' clsSpectrum device.
                    FMRHDW = HWOption.GetHandle().Hardware

                    With FMRHDW
                        ' Frequency-response correction is enabled only if the internal device
                        ' returned a matrix. The matrix is loaded either way.
                        .ApplyFrequencyResponse = ResponseRead
                        .ReadAmpFreqResponse(CalMatrix)

                    End With


                    ' Subsequent captures use the external analyzer's settings set.
                    gFMRSettings = ExtFMRSettings

            End Select
            Exit Sub

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetAnalyzer")
        End Try

    End Sub

    Public Sub CheckSetAnalyzer(ByRef SelAnalyzer As Short)

        Dim i As Short
        Dim Devices, FMROption As Object
        Dim s As Object = Nothing

        Try
            ' Begin Inserted Code for Mini USB
            FMROption = qst.HOptionManager.GetPointerByFunction(Application.InternalAnalyzerOption)
            ' Returns quietly, leaving SelAnalyzer unchanged, when the internal option, its handle
            ' or its hardware is missing.
            If Not FMROption Is Nothing Then
                If FMROption.gethandle() Is Nothing Then Exit Sub
                If FMROption.gethandle().hardware Is Nothing Then Exit Sub
            Else
                Exit Sub
            End If
            ' Sets Object = Hardware Devices
            Devices = FMROption.GetHandle().Hardware.Devices

            ' Loops throuth devices looking for Spectrum
            For i = 1 To Devices.count
                If (TypeName(Devices(i)) = "clsSpectrum") Then
                    s = Devices(i)
                    ' Reads the selection from the internal spectrum device without rebinding
                    ' FMRHDW. If no such device exists, the argument keeps its value.
                    SelAnalyzer = s.SelectedAnalyzer
                    Exit For
                End If
            Next i

            ' End Inserted Code for Mini USB


        Catch exp As Exception
            ExceptionHandler(exp, ErrModID, "CheckSelectedAnalyzer")
        End Try

    End Sub

    Public Sub SkipProcessingCheck(ByRef SkipProcessing As Short)

        Dim i As Short
        Dim Devices, FMROption As Object
        Dim s As Object = Nothing

        Try
            FMROption = qst.HOptionManager.GetPointerByFunction(Application.InternalAnalyzerOption)
            If Not FMROption Is Nothing Then
                If FMROption.gethandle() Is Nothing Then Exit Sub
                If FMROption.gethandle().hardware Is Nothing Then Exit Sub
            Else
                Exit Sub
            End If
            ' Sets Object = Hardware Devices
            Devices = FMROption.GetHandle().Hardware.Devices

            ' Loops throuth devices looking for Spectrum
            For i = 1 To Devices.count
                If (TypeName(Devices(i)) = "clsSpectrum") Then
                    s = Devices(i)
                    Exit For
                End If
            Next i

            ' The caller's value is overwritten only when a clsSpectrum device was found;
            ' otherwise it is left as passed in.
            If Not s Is Nothing Then
                SkipProcessing = s.SkipProcessing
            End If
            Exit Sub
        Catch exp As Exception
            ExceptionHandler(exp, ErrModID, "CheckSelectedAnalyzer")
        End Try

    End Sub
End Class
