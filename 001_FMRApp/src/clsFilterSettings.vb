' Holds FMR filtering, scaling and spectrum-analyzer options as public fields and persists them in
' the OLE DB table FMRSettings, one row per Category and SettingName with the value kept as text.
' SetDBase must be called first to build the connection; RestoreSettings and StoreSettings then
' each open it, read or write every setting, and close it again. Category names carry the
' RecordSetPrefix given to SetDBase, so different prefixes keep separate rows, except the analyzer
' choice, analyzer settings view and SkipProcessing, which use the plain categories. Any exception
' goes to ExceptionHandler and stops the remaining reads or writes.
Option Strict On
Option Explicit On 
Imports System.Data.OleDb

Public Class ClsFilterSettings
    Private Const ErrModID As String = "clsFilterSettings"
    'database to add the Filter results
    Public dbPtr As OleDbConnection
    Private Const FMRSettingsTable As String = "FMRSettings"
    Public FileName As String

    Private Enum FMRShowOpts As Integer
        Raw = 0
        Filtered = 1
        peakdet = 2
        peakdet2 = 3
    End Enum
    'variables for filter
    Public fs As Double         ' sampling frequency
    Public FC As Double         ' high cutoff freq
    Public Fl As Double         ' low cutoff freq
    Public MedianFilter As Integer 'kernel radius for median filter, using in despiking
    ''' <summary>
    ''' Persisted under the name PkDetFreq, with a default of 500.
    ''' </summary>
    Public DerivDF As Int16
    Public Ripple As Double     ' ripple factor
    Public Order As Integer     'number of points
    Public WindType As Integer   ' Hamming or  Hanning
    Public FilterType As Int16   ' 0=none, 1= FIR, 2 = IIR, 3 = moving average
    Public ShowOption As Int16   'either actual or filtered data, derivative
    Public SAType As Int16 'type of spectrum analyzer
    Public diagShowAll As Boolean 'True if show all
    Public AutoFCalibrate As Boolean
    Public GaussSigma As Single
    Public GaussEnable As Boolean
    Public ScaleResults As Boolean
    Public HeadCapacitance As Single
    Public ScaleResultsType As Short
    Public minPeakArea As Single 'the minimum area of peaks need to be considered 
    Public DefACGain As Single 'default AC gain applied
    Public AmpUnit As String 'user preferred amplitude unit (uV, nV or fV)
    Public SubtractOffset As Boolean 'True if to process and use offset-substracted data for scaling
    Public FineScanPeak As Boolean 'True if to  use FineScanPeak RunControl option
    Public FineScanRangeMhz As Single 'The search range for FineScanPeak (150MHz default)
    Public subtractbiasoff as Boolean 'True if to show AC amplitude after subtracting bias and offset
    Public SpectrumAnalyzer As Int16 '0=unspecified, 1 = ACCURT1, 2=ACCURT2
    Public SpectrumSettingsToShow As Int16 'to show HF settings only or also with LF settings
    Public SkipProcessing As Boolean ''True = skip the processing (smoothing) done in FMR program
    ''' <summary>
    ''' Prepended to the Filtering, Scaling and SA category names; empty unless SetDBase is given a
    ''' prefix.
    ''' </summary>
    Private RecordSetPrefix As String = ""
#Region "Private_functions"
    ''' <summary>
    ''' Looks up one row by category and name and converts its SettingValue to T, returning defValue
    ''' when no row matches. T is inferred from defValue, which is why callers pass CShort(...) or
    ''' an F suffix to match the type of the field being filled.
    ''' </summary>
    Private Function ReadFMRSetting(Of T)(ByVal Category As String, ByVal Setting As String, defValue As T) As T
        Dim cmd As OleDbCommand
        Dim dbSet As OleDbDataReader
        ' OLE DB binds ? placeholders by position, so parameters must be added in placeholder
        ' order; the names given to AddWithValue play no part in matching.
        cmd = New OleDbCommand("SELECT * FROM FMRSettings WHERE Category=? AND SettingName=?", dbPtr)
        cmd.Parameters.AddWithValue("@Category", Category)
        cmd.Parameters.AddWithValue("@SettingName", Setting)
        dbSet = cmd.ExecuteReader
        ' Only the first matching row is read; a value that cannot be converted to T throws into
        ' the caller's handler, leaving later settings unread.
        If (dbSet.Read) Then
            ReadFMRSetting = CType(dbSet.Item("SettingValue"), T)
        Else
            ReadFMRSetting = defValue
        End If
        dbSet.Close()
    End Function


    ''' <summary>
    ''' Replaces a setting by deleting every row with that category and name, then inserting a
    ''' single row holding value.ToString.
    ''' </summary>
    Private Sub SaveFMRSetting(Of T)(ByVal Category As String, ByVal setting As String, ByVal value As T)
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("DELETE * FROM FMRSettings WHERE Category=? AND SettingName=?", dbPtr)
        cmd.Parameters.AddWithValue("@Category", Category)
        cmd.Parameters.AddWithValue("@SettingName", setting)
        cmd.ExecuteNonQuery()
        ' A new command starts with an empty parameter list, so the three positional parameters
        ' line up with the three placeholders of the insert.
        cmd = New OleDbCommand("", dbPtr)
        cmd.CommandText = "INSERT INTO FMRSettings (Category,SettingName,SettingValue) VALUES (?,?,"
        cmd.CommandText &= "?)"
        cmd.Parameters.AddWithValue("@Category", Category)
        cmd.Parameters.AddWithValue("@SettingName", setting)
        cmd.Parameters.AddWithValue("@SettingValue", value.ToString)
        cmd.ExecuteNonQuery()

    End Sub

#End Region
#Region "Public_Functions"
    ''' <summary>
    ''' The prefix is set even when the path is empty. An empty path clears the connection, after
    ''' which StoreSettings saves nothing and RestoreSettings reads nothing. The connection is only configured here, not opened.
    ''' </summary>
    Public Sub SetDBase(ByVal NewDBase As String, Optional ByVal rsPrefix As String = "")
        Dim pStr As OleDbConnectionStringBuilder
        RecordSetPrefix = rsPrefix
        Try
            pStr = New OleDbConnectionStringBuilder

            If (NewDBase = "") Then
                dbPtr = Nothing
                Exit Sub
            End If

            dbPtr = New OleDbConnection
            ' The ACE OLE DB 12.0 provider opens Access database files; DataSource is the file
            ' path, and the builder assembles the connection string from both.
            pStr.Provider = "Microsoft.ACE.OLEDB.12.0"
            pStr.DataSource = NewDBase
            dbPtr.ConnectionString = pStr.ConnectionString
        Catch ex As Exception
            Call ExceptionHandler(ex, ErrModID, "SetDbase")
        End Try
    End Sub
    Public Sub RestoreSettings()
        If (dbPtr Is Nothing) Then
            Exit Sub
        End If

        Try
            ' The connection is opened per call, and the Finally closes it whether or not a read
            ' throws.
            dbPtr.Open()
            'filter settings
            FC = ReadFMRSetting(RecordSetPrefix & "Filtering", "FC", 10.0)
            fs = ReadFMRSetting(RecordSetPrefix & "Filtering", "FS", 20.0)
            Fl = ReadFMRSetting(RecordSetPrefix & "Filtering", "FL", 2.0)
            Ripple = ReadFMRSetting(RecordSetPrefix & "Filtering", "Ripple", 0.5)
            Order = ReadFMRSetting(RecordSetPrefix & "Filtering", "Order", 7)
            WindType = ReadFMRSetting(RecordSetPrefix & "Filtering", "WindowType", 1)
            FilterType = ReadFMRSetting(RecordSetPrefix & "Filtering", "FilterType", CShort(0))
            MedianFilter = ReadFMRSetting(RecordSetPrefix & "Filtering", "MedFilterKernel", 1)
            DerivDF = ReadFMRSetting(RecordSetPrefix & "Filtering", "PkDetFreq", CShort(500))
            minPeakArea = ReadFMRSetting(RecordSetPrefix & "Filtering", "PkDetMinArea", 50.0F)
            ShowOption = ReadFMRSetting(RecordSetPrefix & "Filtering", "ShowOption", CShort(1))
            GaussSigma = ReadFMRSetting(RecordSetPrefix & "Filtering", "GaussSigma", 25.0F)
            GaussEnable = ReadFMRSetting(RecordSetPrefix & "Filtering", "GaussEnable", True)

            ScaleResults = ReadFMRSetting(RecordSetPrefix & "Scaling", "Enable", False)
            HeadCapacitance = ReadFMRSetting(RecordSetPrefix & "Scaling", "HeadCapacitance", 0.1F)
            ScaleResultsType = ReadFMRSetting(RecordSetPrefix & "Scaling", "ScaleResultsType", CShort(0))

            ' Not persisted: reset to False on every restore, and StoreSettings never writes it.
            diagShowAll = False 'strt up with False
            SAType = ReadFMRSetting(RecordSetPrefix & "SA", "SAType", CShort(3))
            AutoFCalibrate = ReadFMRSetting(RecordSetPrefix & "SA", "AutoFCalibrate", True)

            DefACGain = ReadFMRSetting(RecordSetPrefix & "SA", "DefaultACGain", 0.0F)
            AmpUnit = ReadFMRSetting(RecordSetPrefix & "SA", "ShownAmpUnit", "nV")
            SubtractOffset = ReadFMRSetting(RecordSetPrefix & "SA", "SubtractOffset", True)
            FineScanPeak = ReadFMRSetting(RecordSetPrefix & "SA", "FineScanPeak", False)
            FineScanRangeMhz = ReadFMRSetting(RecordSetPrefix & "SA", "FineScanRangeMHz", 150.0F)
            subtractbiasoff = ReadFMRSetting(RecordSetPrefix & "SA", "SubtractBiasOFf", TRUE)
            ' Labels are built from IntFMRSettings.AmpUnit rather than this instance's field, so
            ' they match the value just read when this object is IntFMRSettings; with nV they
            ' become " (nV)" and " (nV*MHz)".
            Unit = " (" & IntFMRSettings.AmpUnit & ")"
            UnitMHz = " (" & IntFMRSettings.AmpUnit & "*MHz)"

            ' These three use unprefixed categories, so all prefixes share one value for each.
            SpectrumAnalyzer = ReadFMRSetting("SA", "AnalyzerToUse", CShort(0))
            SpectrumSettingsToShow = ReadFMRSetting("SA", "AnalyzerSettingsToShow", CShort(0))
            SkipProcessing = ReadFMRSetting("Filtering", "SkipProcessing", False)

        Catch ex As Exception
            Call ExceptionHandler(ex, ErrModID, "RestoreSettings")
        Finally
            dbPtr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Store the settings in database
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StoreSettings()
        ' Without a database path nothing is saved and the fields keep their current values.
        If (dbPtr Is Nothing) Then
            Exit Sub
        End If

        Try
            dbPtr.Open()
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "FC", FC)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "FS", fs)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "FL", Fl)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "Ripple", Ripple)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "Order", Order)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "WindowType", WindType)
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "FilterType", CStr(FilterType))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "MedFilterKernel", CStr(MedianFilter))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "PkDetMinArea", CStr(minPeakArea))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "PkDetFreq", CStr(DerivDF))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "ShowOption", CStr(ShowOption))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "GaussSigma", CStr(GaussSigma))
            Call SaveFMRSetting(RecordSetPrefix & "Filtering", "GaussEnable", CStr(GaussEnable))
            ' Booleans are written in three text forms: Math.Abs(CInt(b)) gives 1 or 0,
            ' CStr(CShort(b)) gives -1 or 0, and CStr(b) for GaussEnable gives True or False;
            ' ReadFMRSetting must turn each back into a Boolean.
            Call SaveFMRSetting(RecordSetPrefix & "Scaling", "Enable", CStr(Math.Abs(CInt(ScaleResults))))
            Call SaveFMRSetting(RecordSetPrefix & "Scaling", "HeadCapacitance", CStr(HeadCapacitance))
            Call SaveFMRSetting(RecordSetPrefix & "Scaling", "ScaleResultsType", CStr(ScaleResultsType))

            Call SaveFMRSetting(RecordSetPrefix & "SA", "SAType", CStr(SAType))
            Call SaveFMRSetting(RecordSetPrefix & "SA", "AutoFCalibrate", CStr(Math.Abs(CInt(AutoFCalibrate))))
            ' The absolute value is stored, so a gain of -3.5 is saved and later restored as 3.5.
            Call SaveFMRSetting(RecordSetPrefix & "SA", "DefaultACGain", CStr(Math.Abs(DefACGain)))
            Call SaveFMRSetting(RecordSetPrefix & "SA", "ShownAmpUnit", AmpUnit)
            Call SaveFMRSetting(RecordSetPrefix & "SA", "SubtractOffset", CStr(CShort(SubtractOffset)))
            Call SaveFMRSetting(RecordSetPrefix & "SA", "FineScanPeak", CStr(CShort(FineScanPeak)))
            Call SaveFMRSetting(RecordSetPrefix & "SA", "FineScanRangeMHz", CStr(FineScanRangeMhz))
            Call SaveFMRSetting(RecordSetPrefix & "SA", "SubtractBiasOFf", CStr(CShort(subtractbiasoff)))
            ' Unprefixed, matching the reads in RestoreSettings.
            Call SaveFMRSetting("SA", "AnalyzerToUse", CStr(SpectrumAnalyzer))
            Call SaveFMRSetting("SA", "AnalyzerSettingsToShow", CStr(SpectrumSettingsToShow))
            Call SaveFMRSetting("Filtering", "SkipProcessing", CStr(CShort(SkipProcessing)))

        Catch ex As Exception
            Call ExceptionHandler(ex, ErrModID, "StoreSettings")
        Finally
            ' Closes only when the connection is not already closed, which covers an Open that
            ' failed.
            If (dbPtr.State <> ConnectionState.Closed) Then dbPtr.Close()
        End Try
    End Sub

#End Region

End Class
