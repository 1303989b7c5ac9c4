''' <summary>
''' Drives a spectrum analyzer through the iSpectAnalyzer interface by sending SCPI text commands
''' with IBWrt and reading replies with IBRead. Most setters send one command and return. Some send
''' a setting and then query it back, so the caller gets the value the instrument reports rather
''' than the one requested. Every query is followed at once by its IBRead. Numeric values are
''' formatted with the invariant culture.
''' </summary>
Friend Class ClsSAN9020A
    Implements iSpectAnalyzer
    Const ErrModId As String = "ClsSAN9020A"
    Dim mvarFrequencySpan As Single
    Dim mvarFrequencyFrom As Single
    Dim mvarFrequencyTo As Single
    Dim mvarFrequencyInc As Single
    Dim mvarMaxAverages As Integer
    Const mvarYUnitTyes As String = SpectrumYUnits
    Dim EOStr As String
    Dim _FrequencyCenter As Single
    ''' <summary>
    ''' Only caches the value in this object; setting it sends nothing to the instrument, which
    ''' SetCenterFrequency does.
    ''' </summary>
    Public Property FrequencyCenter() As Single Implements iSpectAnalyzer.FrequencyCenter
        Get
            Return _FrequencyCenter
        End Get
        Set(ByVal Value As Single)
            _FrequencyCenter = Value
        End Set
    End Property
    Public ReadOnly Property YUnitTypes() As String Implements iSpectAnalyzer.YUnitTypes
        Get
            YUnitTypes = mvarYUnitTyes
        End Get
    End Property

    Public Sub SetFrequencyValues(Optional ByRef CenterFreq As Single = 0.0#, Optional ByRef FreqSpan As Single = 0.0#, Optional ByRef StartFreq As Single = 0.0#, Optional ByRef StopFreq As Single = 0.0#) Implements iSpectAnalyzer.SetFrequencyValues

    End Sub

    Public Sub SetCenterFrequency(ByRef CenterFreq As Single) Implements iSpectAnalyzer.SetCenterFrequency
        ' No unit suffix is added here, and the number is written with a decimal point whatever
        ' the current culture.
        Call IBWrt("FREQ:CENT " & CenterFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub
    Public Sub SetFrequencySpan(ByRef FreqSpan As Single) Implements iSpectAnalyzer.SetFrequencySpan
        Call IBWrt("FREQ:SPAN " & FreqSpan.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub
    Public Sub SetStartFrequency(ByRef StartFreq As Single) Implements iSpectAnalyzer.SetStartFrequency
        Call IBWrt("FREQ:STAR " & StartFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub
    Public Sub SetStopFrequency(ByRef StopFreq As Single) Implements iSpectAnalyzer.SetStopFrequency
        Call IBWrt("FREQ:STOP " & StopFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Unlike the frequency setters, bandwidth carries an explicit " MHZ" suffix, so BandWith = 3
    ''' sends "BAND:VID 3 MHZ" and the argument is always taken in megahertz.
    ''' </summary>
    Public Sub SetVideoBW(ByRef BandWith As Single) Implements iSpectAnalyzer.SetVideoBW
        Call IBWrt("BAND:VID " & BandWith.ToString(Globalization.CultureInfo.InvariantCulture) & " MHZ")
    End Sub

    Public Sub SetResolutionBW(ByRef BandWith As Single) Implements iSpectAnalyzer.SetResolutionBW
        ' Plain "BAND" addresses the resolution bandwidth in SCPI, with the same megahertz suffix
        ' as the video bandwidth.
        Call IBWrt("BAND " & BandWith.ToString(Globalization.CultureInfo.InvariantCulture) & " MHZ")
    End Sub
    Public Sub GetSpectrumModes(ByRef ModeAvailable As String) Implements iSpectAnalyzer.GetSpectrumModes
        Try
            ' The trimmed catalogue reply goes back through ByRef ModeAvailable; if the write or
            ' read throws, ExceptionHandler is called and ModeAvailable keeps its incoming value.
            Call IBWrt("INST:CAT?")
            ModeAvailable = Trim(IBRead())
        Catch ex As Exception
            Call ExceptionHandler("ClsSAN9020AInitDevice", ex, ErrModId)
        End Try
    End Sub

    Public Sub SetSpectrumMode(ByRef ModeString As String) Implements iSpectAnalyzer.SetSpectrumMode
        Dim ModeSplit() As String
        Try
            ' Only the text before the first space is sent, so "SA Spectrum" sends "INST:SEL SA".
            ' A string with no space yields one element (UBound 0) and is sent whole, including an
            ' empty string.
            ModeSplit = ModeString.Split(" "c)
            If UBound(ModeSplit) > 0 Then
                Call IBWrt("INST:SEL " & ModeSplit(0))
            Else
                Call IBWrt("INST:SEL " & ModeString)
            End If
        Catch ex As Exception
            Call ExceptionHandler("ClsSAN9020AInitDevice", ex, ErrModId)
        End Try
    End Sub
    Public Sub SetYAxisUnit(ByRef UnitType As String) Implements iSpectAnalyzer.SetYAxisUnit
        Call IBWrt("UNIT:POW " & UnitType)
    End Sub
    Public Sub GetYAxisUnit(ByRef UnitType As String) Implements iSpectAnalyzer.GetYAxisUnit
        Call IBWrt("UNIT:POW?")
        UnitType = TrimMe(IBRead())
    End Sub

    Public Function SetNumberOfSweepPoints(ByRef NumofPoints As Integer) As Integer Implements iSpectAnalyzer.SetNumberOfSweepPoints
        ' The read-back count is parsed with CType and there is no Try here, so a non-numeric
        ' reply raises an exception that reaches the caller.
        Call IBWrt("SWE:POIN " & NumofPoints)
        Call IBWrt("SWE:POIN?")
        SetNumberOfSweepPoints = CType(Trim(IBRead()), Integer)
    End Function
    Public Function SetTraceDataFormat(ByRef strFormat As String) As String Implements iSpectAnalyzer.SetTraceDataFormat
        ' Same write-then-query pattern: the returned string is the format the instrument reports,
        ' trimmed.
        Call IBWrt("FORM:TRAC:DATA " & strFormat)
        Call IBWrt("FORM:TRAC:DATA?")
        SetTraceDataFormat = Trim(IBRead())
    End Function

    Public Function GetMaxAverages() As Integer Implements iSpectAnalyzer.GetMaxAverages
        Return 0
    End Function

    Public Sub SetTraceType(ByRef TraceType As String) Implements iSpectAnalyzer.SetTraceType
        Call IBWrt("TRAC:Type " & TraceType)
    End Sub

    Public Sub SetAverages(ByRef NumofAverages As Integer) Implements iSpectAnalyzer.SetAverages
        Call IBWrt("AVER:COUN " & NumofAverages)
    End Sub

    Public Sub SetInternalPreAmp(ByRef TurnOn As Boolean, Optional ByRef PreAmpRange As String = "") Implements iSpectAnalyzer.SetInternalPreAmp
        ' PreAmpRange is sent only when turning the preamp on with a non-empty range. Turning it
        ' off ignores the range.
        If TurnOn Then
            Call IBWrt("POW:GAIN ON")
            If PreAmpRange <> "" Then
                Call IBWrt("POW:GAIN:BAND " & PreAmpRange)
            End If
        Else
            Call IBWrt("POW:GAIN OFF")
        End If
    End Sub

    Public Sub SetAttenuationLevel(ByRef AttenLvl As Single) Implements iSpectAnalyzer.SetAttenuationLevel
        ' Attenuation is sent without a unit suffix, as a plain invariant-culture number.
        Call IBWrt("POW:ATT " & AttenLvl.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

End Class
