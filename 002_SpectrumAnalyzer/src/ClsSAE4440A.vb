' Sends SCPI setting commands to one spectrum analyzer model on behalf of the iSpectAnalyzer
' interface, writing each command with IBWrt and reading query replies back with IBRead.
' ClsGPIBInterface.InitDevice creates this class only after it has opened the GPIB device and sent
' *CLS and *RST. Its wrapper methods then pass each call through to this class. Every number is
' formatted with the invariant culture, so the decimal separator is a period whatever the PC's
' locale is.
Option Strict Off
Option Explicit On

Class ClsSAE4440A
    Implements iSpectAnalyzer
    Const ErrModId As String = "ClsSAE4440A"
#Region "Variables Declaration"
    Private mvarFrequencySpan As Single
    Private mvarFrequencyFrom As Single
    Private mvarFrequencyTo As Single
    Private mvarFrequencyInc As Single
    Private mvarMaxAverages As Integer
    ''' <summary>
    ''' Holds the module-level SpectrumYUnits text, which YUnitTypes hands back unchanged.
    ''' </summary>
    Const mvarYUnitTyes As String = SpectrumYUnits

#End Region

#Region "Properties Section"
    Public Property FrequencyCenter As Single Implements iSpectAnalyzer.FrequencyCenter

    Public ReadOnly Property YUnitTypes As String Implements iSpectAnalyzer.YUnitTypes
        Get
            YUnitTypes = mvarYUnitTyes
        End Get
    End Property
#End Region

    Sub New()

    End Sub
#Region "Frequency Related"
    '
    'Set to default frequency values
    Public Sub SetFrequencyValues(Optional ByRef CenterFreq As Single = 0, Optional ByRef FreqSpan As Single = 0, Optional ByRef StartFreq As Single = 0, Optional ByRef StopFreq As Single = 0) Implements iSpectAnalyzer.SetFrequencyValues
        'Set the specified spectrum analyzer's frequency

    End Sub

    '
    'Set to default frequency values
    Public Sub SetCenterFrequency(ByRef CenterFreq As Single) Implements iSpectAnalyzer.SetCenterFrequency
        'Set the specified spectrum analyzer's frequency
        IBWrt("FREQ:CENT " & CenterFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Frequencies are sent with no unit suffix, unlike the two bandwidth setters below. For
    ''' example, a span of 1.5e9 is sent as "FREQ:SPAN 1.5E+09".
    ''' </summary>
    Public Sub SetFrequencySpan(ByRef FreqSpan As Single) Implements iSpectAnalyzer.SetFrequencySpan
        'Set the specified spectrum analyzer's frequency
        IBWrt("FREQ:SPAN " & FreqSpan.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    Public Sub SetStartFrequency(ByRef StartFreq As Single) Implements iSpectAnalyzer.SetStartFrequency
        'Set the specified spectrum analyzer's frequency
        IBWrt("FREQ:STAR " & StartFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    Public Sub SetStopFrequency(ByRef StopFreq As Single) Implements iSpectAnalyzer.SetStopFrequency
        'Set the specified spectrum analyzer's frequency
        IBWrt("FREQ:STOP " & StopFreq.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' The bandwidth argument is taken in MHz because " MHZ" is appended to it. For example, 0.1
    ''' sends "BAND:VID 0.1 MHZ".
    ''' </summary>
    Public Sub SetVideoBW(ByRef BandWith As Single) Implements iSpectAnalyzer.SetVideoBW
        'Set the specified spectrum analyzer's video bandwidth
        IBWrt("BAND:VID " & BandWith.ToString(Globalization.CultureInfo.InvariantCulture) & " MHZ")
    End Sub
    ''' <summary>
    ''' Uses the same MHz convention as SetVideoBW, sending the plain BAND command: 3 becomes "BAND
    ''' 3 MHZ".
    ''' </summary>
    Public Sub SetResolutionBW(ByRef BandWith As Single) Implements iSpectAnalyzer.SetResolutionBW
        'Set the specified spectrum analyzer's resolution bandwidth
        IBWrt("BAND " & BandWith.ToString(Globalization.CultureInfo.InvariantCulture) & " MHZ")
    End Sub

    ''' <summary>
    ''' Returns the trimmed reply to the mode catalog query in ModeAvailable. If the write or the
    ''' read throws, ExceptionHandler receives the error and ModeAvailable keeps the value the
    ''' caller passed in.
    ''' </summary>
    Public Sub GetSpectrumModes(ByRef ModeAvailable As String) Implements iSpectAnalyzer.GetSpectrumModes
        Try
            IBWrt("INST:CAT?")
            ModeAvailable = Trim(IBRead())
        Catch ex As Exception
            ExceptionHandler("InitDevice", ex, ErrModId)
        End Try
    End Sub

    Public Sub SetSpectrumMode(ByRef ModeString As String) Implements iSpectAnalyzer.SetSpectrumMode
        'Set spectrum mode
        Try
            ' ModeString is appended verbatim, so it must already be a mode name the instrument
            ' accepts, such as one taken from the GetSpectrumModes reply.
            IBWrt("INST:SEL " & ModeString)
        Catch ex As Exception
            ExceptionHandler("InitDevice", ex, ErrModId)
        End Try
    End Sub


    Public Sub SetYAxisUnit(ByRef UnitType As String) Implements iSpectAnalyzer.SetYAxisUnit
        IBWrt("UNIT:POW " + UnitType)

    End Sub

    Public Sub GetYAxisUnit(ByRef UnitType As String) Implements iSpectAnalyzer.GetYAxisUnit
        IBWrt("UNIT:POW?")

        ' The unit reply goes through TrimMe rather than Trim before it is handed back in
        ' UnitType.
        UnitType = TrimMe(IBRead())
    End Sub


    ''' <summary>
    ''' Writes the requested count, then queries it back and returns the count the instrument
    ''' reports rather than NumofPoints. There is no Try, so a non-numeric reply makes CInt throw to
    ''' the caller.
    ''' </summary>
    Public Function SetNumberOfSweepPoints(ByRef NumofPoints As Integer) As Integer Implements iSpectAnalyzer.SetNumberOfSweepPoints
        IBWrt("SWE:POIN " & NumofPoints)

        IBWrt("SWE:POIN?")

        Return CInt(Trim(IBRead()))

    End Function

    ''' <summary>
    ''' Follows the same write-then-query pattern. The returned text, for example "INT,32", is what
    ''' GetSingleSpectrumTrace later splits on the comma to decode binary trace blocks.
    ''' </summary>
    Public Function SetTraceDataFormat(ByRef strFormat As String) As String Implements iSpectAnalyzer.SetTraceDataFormat

        IBWrt("FORM:TRAC:DATA " + strFormat)

        IBWrt("FORM:TRAC:DATA?")
        Return Trim(IBRead())

    End Function

    Public Function GetMaxAverages() As Integer Implements iSpectAnalyzer.GetMaxAverages


    End Function

#End Region

#Region "OTHER GPIB Parameters"

    Public Sub SetTraceType(ByRef TraceType As String) Implements iSpectAnalyzer.SetTraceType
        ' Only a TraceType equal to "AVER" turns averaging on. Any other value, including an empty
        ' string, sends "AVER OFF".
        If TraceType = "AVER" Then
            IBWrt("AVER ON")
        Else
            IBWrt("AVER OFF")
        End If

    End Sub

    Public Sub SetAverages(ByRef NumofAverages As Integer) Implements iSpectAnalyzer.SetAverages
        ' CStr turns the count into text, so 16 is sent as "AVER:COUN 16".
        IBWrt("AVER:COUN " + CStr(NumofAverages))
    End Sub

    Public Sub SetInternalPreAmp(ByRef TurnOn As Boolean, Optional ByRef PreAmpRange As String = "") Implements iSpectAnalyzer.SetInternalPreAmp
        If TurnOn Then
            IBWrt("POW:GAIN ON")
        Else
            IBWrt("POW:GAIN OFF")
        End If
    End Sub

    Public Sub SetAttenuationLevel(ByRef AttenLvl As Single) Implements iSpectAnalyzer.SetAttenuationLevel
        ' The attenuation level is sent with no unit suffix, formatted with the invariant culture.
        IBWrt("POW:ATT " + AttenLvl.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

#End Region
End Class
