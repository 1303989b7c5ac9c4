' Shared module for an external spectrum analyzer driver: it holds the GPIB board and device
' handles, the hardware settings object and the analyzer interface, plus helpers used across the
' program. Settings are kept in an INI file under the common application-data folder through the
' Win32 profile-string functions, so GetAppDataPath must run before StoreParameters,
' RestoreParameters or LogData, and curHDW must be set before the parameter routines touch it.
' Device traffic goes through IBWrt and IBRead, which keep a short history of written commands so
' a failed read can resend the last command and report what was sent. Errors are funnelled into
' ExceptionHandler, which shows them through the host application when QST is set. The
' iSpectAnalyzer interface at the end lists the frequency, unit, trace and bandwidth operations an
' analyzer driver must provide.
Imports Quasi97
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports NationalInstruments.NI4882
Module ModMain

    ''' <summary>
    ''' Host application object; when it is Nothing, ExceptionHandler falls back to a plain Windows
    ''' Forms message box.
    ''' </summary>
    Public QST As Quasi97.Application
    Const ErrModId = "ModMain"

    Private Const MyDBFileN = "\ExtSpectrumSetup.ini"
    ''' <summary>
    ''' IBWrt fills these three fields. LastWriteCommand2 is the most recent command,
    ''' LastWriteCommand3 the one before it, and LastWriteCommand joins them for error messages.
    ''' </summary>
    Public LastWriteCommand As String 'board write/read
    Public LastWriteCommand2 As String
    Public LastWriteCommand3 As String
    Public GPIBIF As NationalInstruments.NI4882.Board
    Public GpibDevice As NationalInstruments.NI4882.Device
    Public notifyUpdateStatusHandler As NationalInstruments.NI4882.NotifyCallback
    Public LastGPIBError As NationalInstruments.NI4882.GpibError
    Public objDevice As ClsGPIBInterface
    Public curHDW As ClsExtHardware
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
    (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    Public Declare Function GetPrivateProfileString Lib "Kernel32" _
    Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Int32, _
    ByVal lpFileName As String) As Int32

    Public Declare Function MedianFilter Lib "VELVOVOServModC.dll" (ByRef numbers As Double, ByVal num_elements As Integer, ByVal medianfactor As Integer, ByRef rsltArray As Double) As Short

    ''' <summary>
    ''' Both forms are created when the module loads. PlotData draws into the chart on gFrmDiag.
    ''' </summary>
    Public gFrmDiag As New FrmDiagnostics
    Public gfrmUSer As New FrmUserMenu

    Public Const BoardIndex = 0
    ''' <summary>
    ''' Pipe-separated lists of accepted values.
    ''' "|" separates the entries because some formats, such as "INTeger,32", contain commas.
    ''' Entries are passed unchanged to the device, in SCPI long-form spelling.
    ''' </summary>
    Public Const SpectrumYUnits As String = "DBM|DBMV|DBMA|V|W|A|DBUV|DBUA|DBUVM|DBUAM|DBPT|DBG"
    Public Const SpectrumDataFormats As String = "ASCii|INTeger,32|REAL,32|REAL,64"
    Public Const Manufacturer As String = "DalviDor Int'l"
    ''' <summary>
    ''' Also used as the fallback address in RestoreParameters when the INI file has no GPIBAddress
    ''' key.
    ''' </summary>
    Public PrimaryAddress As Byte = 18      'analyzer address
    Public SecondaryAddress As Byte = 0
    Public AType As iSpectAnalyzer
    Public Sub Main()

    End Sub

    Public AppDataPath As String = ""
    ''' <summary>
    ''' Builds the settings folder path from the machine-wide application-data folder and a fixed
    ''' vendor and product subfolder. The path has no trailing backslash, which is why MyDBFileN
    ''' starts with one.
    ''' </summary>
    Public Sub GetAppDataPath()
        Dim strApplicationDirectory As String = _
        Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        strApplicationDirectory &= "\" & "DalviDor Int'l" & "\" & _
                                        "VELVOVO2010"

        AppDataPath = strApplicationDirectory
    End Sub

    Public Sub ExceptionHandler(ByVal FuncName As String, ByVal ex As Exception, ByVal ErrSource As String)

        If Not (QST Is Nothing) Then
            QST.UserMsgBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, 0, ErrSource, 0)
        Else
            MessageBox.Show("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, ErrSource, MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' Writes the GPIB address, the preamp and averaging flags and both bandwidths to the "Options"
    ''' section. A read-only file only triggers a warning, and the writes are still attempted
    ''' afterwards. If curHDW is Nothing, the resulting exception goes to ExceptionHandler.
    ''' </summary>
    Public Sub StoreParameters()
        Try
            Dim strDBpath As String

            strDBpath = AppDataPath & MyDBFileN
            ' A file that does not exist yet is created by the first write below.
            Dim attr As FileAttributes = If(File.Exists(strDBpath), File.GetAttributes(strDBpath), FileAttributes.Normal)

            If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                MsgBox("The \ExtSpectrumSetup.ini is read-only. settings were not saved.")
            End If

            WriteDataToIniFile(strDBpath, "Options", "GPIBAddress", PrimaryAddress)
            WriteDataToIniFile(strDBpath, "Options", "DoNotUseInternalPreAmp", curHDW.DoNotUseInternalPreAmp)
            WriteDataToIniFile(strDBpath, "Options", "MatchAveragesToTestRBW", curHDW.MatchAveragesToTestRBW)

            WriteDataToIniFile(strDBpath, "Options", "VideoBandwith", curHDW.VideoBandWidth.ToString())
            WriteDataToIniFile(strDBpath, "Options", "ResolutionBandWidth", curHDW.ResolutionBandWidth.ToString())

        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ErrModId)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every value was read and converted. An exception stops the method
    ''' partway, so the settings assigned before the failing line keep their new values.
    ''' </summary>
    Public Function RestoreParameters() As Boolean
        Dim strDBpath As String

        Try
            strDBpath = AppDataPath & MyDBFileN

            ' When no settings file exists in the data folder yet, a copy beside the executable is
            ' moved there once. If neither location has a file, the method warns and returns
            ' False, leaving the current values unchanged.
            If Not File.Exists(strDBpath) Then
                If File.Exists(My.Application.Info.DirectoryPath + MyDBFileN) Then
                    File.Move(My.Application.Info.DirectoryPath + MyDBFileN, strDBpath)
                Else
                    MsgBox("Warning!" & vbCr & "ExtSpectrumSetup.ini file was not found. All system parameters will be set to default." & vbCr)
                    Return False
                End If
            End If

            ' The INI text is converted implicitly to Byte and Boolean. A value that cannot be
            ' converted throws, and the Catch block turns that into a False result.
            PrimaryAddress = GetDataFromIniFile(strDBpath, "Options", "GPIBAddress", 18)

            curHDW.DoNotUseInternalPreAmp = GetDataFromIniFile(strDBpath, "Options", "DoNotUseInternalPreAmp", False)
            curHDW.MatchAveragesToTestRBW = GetDataFromIniFile(strDBpath, "Options", "MatchAveragesToTestRBW", True)


            curHDW.VideoBandWidth = Single.Parse(GetDataFromIniFile(strDBpath, "Options", "VideoBandwith", "0"))
            curHDW.ResolutionBandWidth = Single.Parse(GetDataFromIniFile(strDBpath, "Options", "ResolutionBandWidth", "0"))

            Return True

        Catch ex As Exception
            ExceptionHandler("clsProber: RestoreParameters", ex, ErrModId)
            Return False
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Reads a single key into a buffer of 250 characters, so longer values come back truncated.
    ''' For a missing key, the API copies DefParam into the buffer, and the caller receives that
    ''' default.
    ''' </summary>
    Public Function GetDataFromIniFile(ByVal FileName As String, ByVal Section As String, ByVal item As String, Optional ByVal DefParam As String = "Not Found") As String
        Dim sb As New StringBuilder(250)
        Dim resultCode As Int32
        resultCode = GetPrivateProfileString(Section, item, DefParam, sb, sb.Capacity, FileName)
        Return IIf(sb.ToString = "Not Found", DefParam, sb.ToString)

    End Function

    Public Sub WriteDataToIniFile(ByVal FileName As String, ByVal Section As String, ByVal item As String, ByVal data As String)
        WritePrivateProfileString(Section, item, data, FileName)
    End Sub

    ''' <summary>
    ''' Expects a two-row array: row 0 holds Y values and row 1 holds X frequencies, one column per
    ''' point. For example, an array of size (1, 500) gives 501 plotted points.
    ''' </summary>
    Public Sub PlotData(ByRef Xdata(,) As Double)
        Try
            Dim i As Integer
            Const SUBSET1 = 0
            With gFrmDiag.Pesgo1
                .PeData.Subsets = 1
                .PeData.Points = Xdata.GetUpperBound(1) + 1

                For i = 0 To Xdata.GetUpperBound(1)
                    .PeData.X(SUBSET1, i) = Xdata(1, i)
                    .PeData.Y(SUBSET1, i) = Xdata(0, i)

                Next
                ' Style 9 is cast directly to the chart library's QuickStyle enum. Each setting
                ' here is applied before ReinitializeResetImage, so the chart is rebuilt with the
                ' new data and labels.
                .PeColor.QuickStyle = CType(9, Gigasoft.ProEssentials.Enums.QuickStyle)
                .PeString.MainTitle = "Frequency Spectrum"
                .PeString.SubTitle = ""
                .PeString.YAxisLabel = "Y-UNIT"
                .PeString.XAxisLabel = "Frequency(GHz)"
                .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert
                .PePlot.Method = Gigasoft.ProEssentials.Enums.SGraphPlottingMethod.Line
                .PeFunction.ReinitializeResetImage()
                .Invalidate()
            End With
        Catch ex As Exception
            ExceptionHandler("ModMainWriteDataToIniFile", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the analyzer into the measurement state used for testing: preamp on at the "FULL" range
    ''' unless the configuration disables it, zero attenuation, and an averaging trace with 7
    ''' averages. objDevice must already be assigned.
    ''' </summary>
    Public Sub SetAnalyzerToTestDefault()
        If curHDW.DoNotUseInternalPreAmp = False Then
            objDevice.SetInternalPreAmp(True, "FULL")
        Else
            objDevice.SetInternalPreAmp(False, "")
        End If
        objDevice.SetAttenuationLevel(0)
        objDevice.SetTraceType("AVER")
        objDevice.SetAverages(7)
    End Sub

    ''' <summary>
    ''' VB Trim removes only spaces, so up to two trailing CR or LF characters are stripped by hand.
    ''' For example, " 1.5" &amp; vbCr &amp; vbLf becomes "1.5". The argument is passed ByRef but is
    ''' never modified.
    ''' </summary>
    Public Function TrimMe(ByRef StringVal As String) As String
        Dim TmpStr As String
        TmpStr = Trim(StringVal)
        If Right(TmpStr, 1) = vbLf Or Right(TmpStr, 1) = vbCr Then
            TmpStr = Trim(Mid(TmpStr, 1, Len(TmpStr) - 1))
        End If
        If Right(TmpStr, 1) = vbLf Or Right(TmpStr, 1) = vbCr Then
            TmpStr = Trim(Mid(TmpStr, 1, Len(TmpStr) - 1))
        End If
        TrimMe = Trim(TmpStr)
    End Function

    ''' <summary>
    ''' Appends objptr and records its five descriptive fields in the column whose index equals the
    ''' new count. The first object therefore goes in column 1, and column 0 is never filled here.
    ''' ReDim Preserve can grow only the last dimension, which is why objects are indexed by column.
    ''' </summary>
    Public Sub AddCustomProperty(ByRef UsrName As String, ByRef PropName As String, ByRef RestrChoice As Boolean, ByRef availlist As String, _
                ByRef seqstress As Boolean, ByRef colobjects As ArrayList, ByRef propDetails(,) As String, ByRef objptr As Object)
        Dim ind As Integer
        colobjects.Add(objptr)
        ind = colobjects.Count()
        ReDim Preserve propDetails(4, colobjects.Count())
        propDetails(0, ind) = UsrName
        propDetails(1, ind) = PropName
        propDetails(2, ind) = CStr(RestrChoice)
        propDetails(3, ind) = availlist
        propDetails(4, ind) = CStr(seqstress)
    End Sub

    ''' <summary>
    ''' Returns "" when no device is open or when any read fails.
    ''' </summary>
    Public Function IBRead() As String
        If GpibDevice Is Nothing = True Then Return ""
        Try

            Return GpibDevice.ReadString()
        Catch ex As NationalInstruments.NI4882.GpibException
            ' On an Eabo error, the last written command is sent again and the read is tried once
            ' more. Other GPIB errors return "" without showing a message.
            If ex.ErrorCode = NationalInstruments.NI4882.GpibError.Eabo Then
                Try

                    IBWrt(LastWriteCommand2)
                    Return GpibDevice.ReadString()
                Catch ex2 As Exception
                    ExceptionHandler("ibread2", ex2, ErrModId)
                    Return ""
                End Try
            End If
            Return ""
        Catch ex As Exception
            ExceptionHandler("IBRead: " & LastWriteCommand, ex, ErrModId)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shifts the command history before writing, so the history also records a command whose write
    ''' fails. For example, writing "A" and then "B" leaves LastWriteCommand2 = "B",
    ''' LastWriteCommand3 = "A" and LastWriteCommand = "B: A".
    ''' </summary>
    Public Sub IBWrt(ByVal str As String)
        If GpibDevice Is Nothing = True Then Return
        Try
            LastWriteCommand3 = LastWriteCommand2
            LastWriteCommand2 = str
            LastWriteCommand = LastWriteCommand2 & ": " & LastWriteCommand3
            GpibDevice.Write(str)
        Catch ex As Exception
            ExceptionHandler("IBWrt: " & str, ex, ErrModId)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Registers SRQNotify on the device for the given status mask. If GpibDevice is Nothing, the
    ''' call throws and the error is reported through ExceptionHandler.
    ''' </summary>
    Public Sub ConnectSRQHandler()
        Try
            GpibDevice.Notify(CType(-30720, GpibStatusFlags), AddressOf SRQNotify, "SRQ")
        Catch ex As Exception
            ExceptionHandler("ConnectSRQHandler", ex, ErrModId)
        End Try
    End Sub
    ''' <summary>
    ''' Callback for the notify registration; it only records the error code carried by the event in
    ''' LastGPIBError.
    ''' </summary>
    Public Sub SRQNotify(ByVal sender As Object, ByVal nData As NotifyData)
        LastGPIBError = nData.Error
    End Sub

    ''' <summary>
    ''' Appends to ErrorLog.txt in the data folder and returns False if any file operation throws.
    ''' Print writes without a line break. In multi-line mode, the text is split on EndLineText and
    ''' PrintLine writes each piece on its own line, so "a;b" with ";" gives two lines.
    ''' </summary>
    Public Function LogData(ByVal logstr As String, Optional ByVal LogMultiLines As Boolean = False, Optional ByVal EndLineText As String = "") As Boolean
        Dim lineArray As Array
        Dim txtl As Long

        Try

            Dim fileNum As Integer
            Dim filepath As String

            filepath = AppDataPath & "/" & "ErrorLog.txt"
            fileNum = FreeFile()

            FileOpen(fileNum, filepath, OpenMode.Append)

            If Not LogMultiLines Then
                Print(fileNum, logstr)
            ElseIf EndLineText.Equals(VariantType.Empty) Or EndLineText = "" Then
                Print(fileNum, logstr)
            Else
                lineArray = Split(logstr, EndLineText)
                ' UBound is 0 when the separator does not occur, and that value is False, so the
                ' whole string is printed unchanged.
                If UBound(lineArray) Then
                    For txtl = 0 To UBound(lineArray)
                        PrintLine(fileNum, lineArray.GetValue(txtl))
                    Next txtl
                Else
                    Print(fileNum, logstr)
                End If
            End If

            FileClose(fileNum)

            Return True
        Catch ex As Exception
            ExceptionHandler("ModMainLogData", ex, ErrModId)
            Return False
        Finally

        End Try

    End Function

End Module

''' <summary>
''' Contract for analyzer drivers; AType holds the active implementation. Frequencies are in GHz,
''' and accepted units and formats are device strings such as those in SpectrumYUnits and
''' SpectrumDataFormats.
''' </summary>
Public Interface iSpectAnalyzer
    Property FrequencyCenter() As Single
    ReadOnly Property YUnitTypes() As String

    ''' <Summary>
    ''' Sets frequency Settngs
    ''' </Summary>
    ''' <param name="CenterFreq">Center frequency in GHz</param>
    ''' <param name="FreqSpan">Frequency Span in GHz</param>
    ''' <param name="StartFreq">Start Freq in GHz</param>
    ''' <param name="StopFreq">Stop Freq in GHz</param>
    ''' <remarks></remarks>
    Sub SetFrequencyValues(Optional ByRef CenterFreq As Single = Nothing, Optional ByRef FreqSpan As Single = Nothing, Optional ByRef StartFreq As Single = Nothing, Optional ByRef StopFreq As Single = Nothing)
    Sub SetCenterFrequency(ByRef CenterFreq As Single)
    Sub SetFrequencySpan(ByRef FreqSpan As Single)
    Sub SetStartFrequency(ByRef StartFreq As Single)
    Sub SetStopFrequency(ByRef StopFreq As Single)

    Sub GetSpectrumModes(ByRef ModeAvailable As String)
    ''' <Summary>Selects the Y units</Summary>
    ''' <param name="UnitType">Possible values include dBm,dBV, etc. use GetYAxisUnits to get the available values</param>
    ''' <remarks></remarks>
    Sub SetYAxisUnit(ByRef UnitType As String)
    ''' <Summary>Defines the number of spectrum sweep points. Some 
    ''' Spectrum Analyzers provides discrete choice of number of points
    ''' </Summary>
    ''' <param name="NumofPoints">Used to define the number of spectrum sweep points (not 
    ''' guaranteed due to mechanical limitations). The 
    ''' function actually returns the number set by the instrument</param>
    ''' <returns>The numnber of sweep points that are set to the instrument</returns>
    ''' <remarks></remarks>
    Function SetNumberOfSweepPoints(ByRef NumofPoints As Integer) As Integer
    ''' <Summary>
    ''' Defines the spectrum trace data format
    ''' </Summary>
    ''' <param name="strFormat">
    ''' Int,16|Int,32|REAL,32|REAL,64|ASC,0; Typical values. Check your 
    ''' spectrum analyzer specifications for actual values
    ''' </param>
    ''' <returns>The format that is set to the instrument</returns>
    ''' <remarks></remarks>
    Function SetTraceDataFormat(ByRef strFormat As String) As String
    Function GetMaxAverages() As Integer
    ''' <Summary>
    ''' Defines the trace type: "AVERage" to use Averaging; MAX Hold; MIN hold; WRITE over each other; BLANK; etc
    ''' </Summary>
    ''' <remarks></remarks>
    Sub SetTraceType(ByRef TraceType As String)

    ''' <Summary>
    ''' Used to define the number of averages
    ''' </Summary>
    ''' <remarks></remarks>
    Sub SetAverages(ByRef NumofAverages As Integer)
    ''' <summary>
    ''' PreAmpRange is a device-specific range string, such as "FULL" in SetAnalyzerToTestDefault.
    ''' An empty string is passed when the preamp is turned off.
    ''' </summary>
    Sub SetInternalPreAmp(ByRef TurnOn As Boolean, Optional ByRef PreAmpRange As String = "")
    Sub SetAttenuationLevel(ByRef AttenLvl As Single)

    Sub GetYAxisUnit(ByRef UnitType As String) '(requires IEEE compatibility 488.2)

    Sub SetSpectrumMode(ByRef ModeString As String) 'spectrum analyzer, vector signal analyzer or Multi-carrier power

    Sub SetVideoBW(ByRef BandWith As Single)
    Sub SetResolutionBW(ByRef BandWith As Single)
End Interface
