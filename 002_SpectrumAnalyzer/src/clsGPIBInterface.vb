' Exposes one COM-visible object that owns the GPIB connection to a spectrum analyzer. InitDevice
' must run first. It clears the bus, scans for a known model if no address is given, opens and
' resets the device, and picks an iSpectAnalyzer implementation into SAType from the identity
' reply. Most setters then forward to SAType and do nothing while it is Nothing.
' GetSingleSpectrumTrace instead talks to the device directly through IBWrt and IBRead. It
' triggers a single sweep, reads the trace as ASCII or as a binary block, and returns amplitudes
' paired with computed frequencies.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Math
Imports NationalInstruments.NI4882

Imports Quasi97


<ComVisible(True),
ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class ClsGPIBInterface

    Const ErrModId As String = "ClsGPIBInterface"

#Region "Variables Declaration"
    Private mvarFrequencySpan As Single
    Private mvarFrequencyFrom As Single
    Private mvarFrequencyTo As Single
    Private mvarFrequencyInc As Single
    Private mvarMaxAverages As Integer
    ''' <summary>
    ''' Set only by InitDevice. It stays Nothing until a numeric address has been opened, and the
    ''' forwarding methods below test it before every call.
    ''' </summary>
    Public SAType As iSpectAnalyzer
    ''' <summary>
    ''' Initialize3 can preset this model key before InitDevice runs, and a preset value takes
    ''' priority over the *IDN? reply when the implementation is chosen.
    ''' </summary>
    Public SpectrumID As String
    Const mvarYUnitTyes As String = SpectrumYUnits
    ''' <summary>
    ''' Only two writes in GetSingleSpectrumTrace append this terminator; every other command is
    ''' sent without it.
    ''' </summary>
    Public EOStr As String = vbCrLf
    Private Const mvarWaitForSelfCalibrationDelay As Single = 100

#End Region

#Region "Properties Section"
    Public Property FrequencyCenter As Single

    Public ReadOnly Property YUnitTypes As String
        Get
            YUnitTypes = mvarYUnitTyes
        End Get
    End Property
#End Region

#Region "MUST CALL FIRST, AUTOMATICALLY, TO INITIALIZE DEVICE"
    ''' <summary>
    ''' strPrimaryAddress is ByRef. When it is empty or "Main", a successful bus scan overwrites the
    ''' caller's variable with the address that was found.
    ''' </summary>
    Public Sub InitDevice(ByRef strPrimaryAddress As String)

        Dim intAddrIndex As Short
        Dim strLine As String = ""
        Dim strModel As String

        Try
            'create the GPIBInterface

            GPIBIF = New NationalInstruments.NI4882.Board(BoardIndex)

            ' Clears the interface before the scan and before the device is opened, so every
            ' listener starts from a known bus state.
            GPIBIF.SendInterfaceClear()

            If (strPrimaryAddress = "") Or strPrimaryAddress = "Main" Then
                Dim addr() As Byte
                addr = FindAllDevices()
                intAddrIndex = 0
                While 1
                    ' The scan stops after the last address, or at the first address whose *IDN?
                    ' reply DetermineSAType recognises.
                    If intAddrIndex > UBound(addr) OrElse addr(intAddrIndex) = -1 Then

                        Exit While
                    Else
                        Dim scanDevice As New Device(BoardIndex, addr(intAddrIndex), 0)

                        ' Each candidate is cleared before it is asked *IDN?, so a reply left over
                        ' from an earlier exchange is not read as its identity.
                        scanDevice.Clear()

                        scanDevice.Write("*IDN?")
                        strLine = scanDevice.ReadString()
                        strModel = DetermineSAType(strLine)
                        If strModel = "SAE4440A" Or strModel = "SAN9020A" Then
                            SpectrumID = strModel
                            ' The Byte address is converted to text here, and IsNumeric then
                            ' accepts it below.
                            strPrimaryAddress = addr(intAddrIndex)
                            Exit While
                        End If

                        intAddrIndex += 1
                    End If

                End While
            End If

            ' A non-numeric address, including an empty one left over from a scan that matched
            ' nothing, skips opening. SAType then stays Nothing.
            If IsNumeric(strPrimaryAddress) Then
                PrimaryAddress = CType(strPrimaryAddress, Byte)
                ' Opens the device with a 30 s I/O timeout, which also covers the long
                ' single-sweep reads made later.
                GpibDevice = New Device(BoardIndex, PrimaryAddress, SecondaryAddress, TimeoutValue.T30s)

                If GpibDevice.LastStatus And &H8000 Then
                End If
                GpibDevice.Clear()
                If GpibDevice.LastStatus And &H8000 Then
                End If
                IBWrt("*CLS")
                IBWrt("*RST")
                IBWrt("*IDN?")
                strLine = IBRead()

                ' Drops any implementation from an earlier InitDevice call so that the model is
                ' chosen again from scratch.
                If Not SAType Is Nothing Then SAType = Nothing
                ' Example: when SpectrumID is "SAE4440A" from Initialize3, the model comes from
                ' that text even if *IDN? reports something else.
                If SpectrumID <> "" Then
                    strModel = DetermineSAType(SpectrumID)
                Else
                    strModel = DetermineSAType(strLine)
                End If

                If strModel = "SAE4440A" Then
                    SAType = New ClsSAE4440A()
                ElseIf strModel = "SAN9020A" Then
                    SAType = New ClsSAN9020A()
                Else
                    SAType = New ClsSAN9020A()
                End If

                ' Sets the standard event enable to 60 (4+8+16+32) and the service request enable
                ' to 96 (32+64), using bit masks from IEEE 488.2.
                IBWrt("*ESE 60")
                IBWrt("*SRE 96")
            End If

        Catch ex As Exception
            ExceptionHandler("ClsGPIBInterfaceInitDevice", ex, ErrModId)
        End Try



    End Sub

#End Region

#Region "Frequency Related"
    '
    'Set to default frequency values
    Public Sub SetFrequencyValues(Optional ByRef CenterFreq As Single = -1, Optional ByRef FreqSpan As Single = -1, Optional ByRef StartFreq As Single = -1, Optional ByRef StopFreq As Single = -1)
        'Set the specified spectrum analyzer's frequency

        If Not SAType Is Nothing Then
            ' The -1 defaults mean "not given". Any value above -1, including 0, is sent, in the
            ' order center, span, start, stop.
            If CenterFreq > -1 Then
                SAType.SetCenterFrequency(CenterFreq)
            End If

            If FreqSpan > -1 Then
                SAType.SetFrequencySpan(FreqSpan)
            End If
            If StartFreq > -1 Then
                SAType.SetStartFrequency(StartFreq)
            End If
            If StopFreq > -1 Then
                SAType.SetStopFrequency(StopFreq)
            End If

        End If

    End Sub

    '
    'Set to default frequency values
    Public Sub SetCenterFrequency(ByRef CenterFreq As Single)
        'Set the specified spectrum analyzer's frequency
        If Not SAType Is Nothing Then
            SAType.SetCenterFrequency(CenterFreq)

        End If

    End Sub

    Public Sub SetFrequencySpan(ByRef FreqSpan As Single)
        'Set the specified spectrum analyzer's frequency
        If Not SAType Is Nothing Then
            SAType.SetFrequencySpan(FreqSpan)
        End If
    End Sub

    Public Sub SetStartFrequency(ByRef StartFreq As Single)
        'Set the specified spectrum analyzer's frequency
        If Not SAType Is Nothing Then
            SAType.SetStartFrequency(StartFreq)
        End If
    End Sub

    Public Sub SetStopFrequency(ByRef StopFreq As Single)
        'Set the specified spectrum analyzer's frequency
        If Not SAType Is Nothing Then
            SAType.SetStopFrequency(StopFreq)
        End If
    End Sub

    Public Sub SetVideoBW(ByRef BandWith As Single)
        'Set the specified spectrum analyzer's video bandwidth
        If Not SAType Is Nothing Then
            SAType.SetVideoBW(BandWith)
        End If
    End Sub
    Public Sub SetResolutionBW(ByRef BandWith As Single)
        'Set the specified spectrum analyzer's resolution bandwidth
        If Not SAType Is Nothing Then
            SAType.SetResolutionBW(BandWith)
        End If
    End Sub

    Public Sub GetSpectrumModes(ByRef ModeAvailable As String)
        Try

            If Not SAType Is Nothing Then
                ' Without an implementation, ModeAvailable is cleared to "" rather than left
                ' unchanged.
                SAType.GetSpectrumModes(ModeAvailable)
            Else
                ModeAvailable = ""
            End If

        Catch ex As Exception
            ExceptionHandler("InitDevice", ex, ErrModId)
        End Try
    End Sub

    Public Sub SetSpectrumMode(ByRef ModeString As String)
        'Set spectrum mode
        Try
            ' There is no Nothing check here. Before InitDevice has chosen a model, this call
            ' throws, and the Catch hands the error to ExceptionHandler.
            SAType.SetSpectrumMode(ModeString)
        Catch ex As Exception
            ExceptionHandler("InitDevice", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Fills rsltArr so that row 0 holds amplitudes and row 1 holds frequencies. The current
    ''' frequency settings and point count are read before triggering, so the frequencies match the
    ''' trace.
    ''' </summary>
    Public Sub GetSingleSpectrumTrace(ByRef rsltArr(,) As Double, Optional ByRef NumOfPointsToReturn As Integer = 0)
        Dim IsSweepPending As Boolean
        'Get one trace from spectrum analyzer

        Dim rsltString As String
        Dim ShortenResult As Boolean
        Dim ndx As Integer
        Dim sngtInc As Single
        Dim NumOfPoints As Integer
        Dim TraceFormat As String
        Dim OperCondition As Integer
        Dim Status As String
        Dim LastIndex As Integer
        Dim StopWatch As New Quasi97.CStopWatchMM

        IBWrt("FREQ:CENT?")

        ' Every reply is parsed with the invariant culture because the instrument answers with a
        ' period as the decimal separator.
        Dim fCenter As Single = Single.Parse(Trim(IBRead()), Globalization.CultureInfo.InvariantCulture)
        IBWrt("FREQ:SPAN?")

        Dim fSpan As Single = Single.Parse(Trim(IBRead()), Globalization.CultureInfo.InvariantCulture)
        IBWrt("FREQ:STAR?")

        Dim fStart As Single = Single.Parse(Trim(IBRead()), Globalization.CultureInfo.InvariantCulture)
        IBWrt("FREQ:STOP?")

        Dim fStop As Single = Single.Parse(Trim(IBRead()), Globalization.CultureInfo.InvariantCulture)

        IBWrt("SWE:POIN?" & EOStr)
        NumOfPoints = CInt(Trim(IBRead()))
        If Not IsNothing(NumOfPointsToReturn) Then
            ' A request only shortens the result when it lies between 1 and NumOfPoints-1. With
            ' 1001 points, a request of 101 returns 101 points, while 0 or 2000 returns all 1001.
            If NumOfPointsToReturn < NumOfPoints And NumOfPointsToReturn >= 1 Then
                ShortenResult = True
            End If
        End If

        ' Asks for normal byte order so that the binary decoding below can reverse each value's
        ' bytes for BitConverter.
        IBWrt(":FORM:BORD NORM")

        ' Switches to single-sweep mode and starts one sweep. Continuous mode is restored at the
        ' end of this method.
        IBWrt("INIT:CONT 0")
        IBWrt("INIT:IMM")

        StopWatch.Reset()
        ' Polls the operation condition register every 20 ms until bit 0 clears or StopWatch
        ' passes 100000. Each poll is logged.
        Do

            Thread.Sleep(20)
            IBWrt(":STAT:OPER:COND?")
            Status = Trim(IBRead())
            OperCondition = CInt(Status)
            ' ANDing with 1 keeps only bit 0. For example, a reply of "9" gives 1, which is True,
            ' and the loop continues.
            IsSweepPending = (OperCondition And 1)
            LogData(("loopStatus: = " + Status + "---Time:= " + CStr(StopWatch.ElapsedTimems())), False, "")
        Loop While StopWatch.ElapsedTimems() < 100000 And IsSweepPending

        IBWrt("INIT:IMM")
        ' Starts another sweep and uses *WAI so that commands sent after it are not processed
        ' until pending operations finish.
        IBWrt("*WAI")
        IBWrt(":STAT:OPER:COND?")
        Status = Trim(IBRead())
        LogData(("Status9: = " + Status), False, "")

        ' Allows about 30 characters per point for the read. For example, 1001 points give a
        ' 30030-byte buffer.
        GpibDevice.DefaultBufferSize = NumOfPoints * 30

        IBWrt(":TRAC:DATA? TRACE1" & EOStr)
        rsltString = IBRead()

        IBWrt("FORM:TRAC:DATA?")
        TraceFormat = IBRead()
        Dim TraceFormatParts() As String = Trim(TraceFormat).Split(",")

        ' A format reply split on the comma gives a kind and a bit width, for example "INT" and
        ' "32". Any other kind leaves rsltString as the ASCII comma list.
        If TraceFormatParts(0) = "INT" Or TraceFormatParts(0) = "REAL" Then
            Dim byteCnt As Int32
            Dim strByteCnt As String
            Dim valCount As Integer
            Dim valArr() As Double
            strByteCnt = Mid(rsltString, 1, 1)
            If strByteCnt = "#" Then
                strByteCnt = Mid(rsltString, 2, 1)

                ' In a definite-length block, the digit after '#' gives how many length digits
                ' follow. For example, "#3800" means 800 data bytes.
                byteCnt = Mid(rsltString, 3, CInt(strByteCnt))
                ' The value count is bytes divided by bytes per value. For 800 bytes of INT,32,
                ' 800/(32/8) gives 200 values of 4 bytes each.
                valCount = byteCnt / (Val(TraceFormatParts(1)) / 8)
                ' The block's values, big-endian as ":FORM:BORD NORM" asks (INT,32 in thousandths
                ' of the unit), become the comma list that the ASCii parsing below reads.
                ReDim valArr(valCount - 1)
                For ndx = 0 To valCount - 1
                    ' Each value starts after '#', the count digit and the length digits, which is
                    ' offset 5 for "#3800". Each character is taken as one byte, and the bytes are
                    ' reversed for BitConverter.
                    Dim b() As Byte = rsltString.Substring(2 + CInt(strByteCnt) + ndx * byteCnt / valCount, byteCnt / valCount).Select(Function(c) CByte(AscW(c))).Reverse().ToArray()
                    ' REAL values are read as Double when 8 bytes long and as Single otherwise.
                    ' INT values are divided by 1000.
                    valArr(ndx) = If(TraceFormatParts(0) = "INT", BitConverter.ToInt32(b, 0) / 1000, If(b.Length = 8, BitConverter.ToDouble(b, 0), BitConverter.ToSingle(b, 0)))
                Next
                rsltString = String.Join(",", valArr.Select(Function(v) v.ToString("R", Globalization.CultureInfo.InvariantCulture)))
            End If
        End If

            Dim ReplyLines() As String = Trim(rsltString).Split(Chr(10))
            Dim result() As String

            ' If the reply holds exactly two lines split on LF, only the first is parsed.
            ' Otherwise the whole trimmed reply is split on commas.
            If UBound(ReplyLines) = 1 Then

                result = Split(ReplyLines(0), ",")
            Else
                result = Split(Trim(rsltString), ",")

            End If

            If ShortenResult Then
                LastIndex = NumOfPointsToReturn - 1
            Else
                LastIndex = UBound(result)
            End If

            ' The first dimension has two rows, amplitude and frequency, and the second holds
            ' LastIndex+1 points.
            ReDim rsltArr(1, (LastIndex))
            ' The step spreads start to stop over the whole trace's UBound(result) intervals, also
            ' when fewer points are returned. For example, start 1 MHz, stop 2 MHz and 1001 points
            ' give a 1000 Hz step.
            sngtInc = (fStop - fStart) / UBound(result)

            For ndx = 0 To LastIndex

                rsltArr(0, ndx) = Double.Parse(Trim(result(ndx)), Globalization.CultureInfo.InvariantCulture)
                rsltArr(1, ndx) = fStart + ndx * sngtInc
            Next ndx
        ' Returns the analyzer to continuous sweeping. The status is then read and logged with the
        ' end marker.
        IBWrt("INIT:CONT 1")
        IBWrt(":STAT:OPER:COND?")
        Status = Trim(IBRead())
        LogData(("Status12: = " + Status + "END;"), True, ";")


    End Sub


    Public Sub SetYAxisUnit(ByRef UnitType As String)
        If Not SAType Is Nothing Then
            SAType.SetYAxisUnit(UnitType)
        End If
    End Sub

    Public Sub GetYAxisUnit(ByRef UnitType As String)
        If Not SAType Is Nothing Then
            SAType.GetYAxisUnit(UnitType)
        Else
            UnitType = ""
        End If

    End Sub


    Public Function SetNumberOfSweepPoints(ByRef NumofPoints As Integer) As Integer
        If Not SAType Is Nothing Then
            Return SAType.SetNumberOfSweepPoints(NumofPoints)
        Else
            ' Returns 0 when no model has been chosen, so a caller can tell that nothing was sent.
            Return 0
        End If
    End Function

    Public Function SetTraceDataFormat(ByRef strFormat As String) As String

        If Not SAType Is Nothing Then
            Return SAType.SetTraceDataFormat(strFormat)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Resets the board object that InitDevice created. If InitDevice never ran, the resulting
    ''' error goes to ExceptionHandler.
    ''' </summary>
    Public Sub CloseDevice()
        Try
            GPIBIF.Reset()
        Catch ex As Exception
            ExceptionHandler("CloseDevice", ex, ErrModId)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Shared, so callers can scan the bus without an instance. It builds its own Board, sends
    ''' interface clear and lists the primary address of every listener.
    ''' </summary>
    Public Shared Function FindAllDevices() As Byte()
        Dim ans As New List(Of Byte)
        Try
            Dim iBoard As New Board(BoardIndex)
            iBoard.SendInterfaceClear()

            Dim allListeners As AddressCollection = iBoard.FindListeners()

            For i As Integer = 0 To allListeners.Count - 1
                ans.Add(allListeners(i).PrimaryAddress)
            Next i

        Catch ex As Exception
            ' If the scan fails partway, the addresses collected so far are still returned, and no
            ' addresses at all gives an empty array.
            ExceptionHandler("FindAllDevices", ex, ErrModId)
        End Try


        Return ans.ToArray
    End Function

    Public Sub TestRoutines()
        FindAllDevices()
    End Sub

    Public Sub New()

    End Sub

#Region "Private sub to be used internally"

    Private Sub SavemyData(ByRef data As String)
    End Sub

#End Region

#Region "Special GPIB Parameters"


    Public Sub SetTraceType(ByRef TraceType As String)

        If Not SAType Is Nothing Then
            SAType.SetTraceType(TraceType)
        End If
    End Sub
    Public Sub SetAverages(ByRef NumofAverages As Integer)
        If Not SAType Is Nothing Then
            SAType.SetAverages(NumofAverages)
        End If
    End Sub
    Public Sub SetInternalPreAmp(ByRef TurnOn As Boolean, Optional ByRef PreAmpRange As String = "")
        If Not SAType Is Nothing Then
            If Not IsNothing(PreAmpRange) Then
                SAType.SetInternalPreAmp(TurnOn, PreAmpRange)
            Else
                SAType.SetInternalPreAmp(TurnOn, "")
            End If
        End If
    End Sub

    Public Sub SetAttenuationLevel(ByRef AttenLvl As Single)
        If Not SAType Is Nothing Then
            SAType.SetAttenuationLevel(AttenLvl)
        End If
    End Sub


#End Region

#Region "Private functions supporting others"
    ''' <summary>
    ''' Matching ignores letter case, and the first model substring is tested before the second. A
    ''' reply containing neither returns "", which InitDevice treats as an unknown model.
    ''' </summary>
    Public Function DetermineSAType(ByRef MeterName As String) As String
        If InStr(1, MeterName, "E4440A", CompareMethod.Text) <> 0 Then
            Return "SAE4440A"
        ElseIf InStr(1, MeterName, "N9020A", CompareMethod.Text) <> 0 Then
            Return "SAN9020A"
        Else
            Return ""
        End If
    End Function

#End Region
End Class
