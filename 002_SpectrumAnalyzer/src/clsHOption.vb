' Acts as the COM-visible entry object for the host program and ties the user interface, the
' hardware settings and the GPIB driver together. Initialize3 must be called first. It stores the
' host object, creates the shared hardware and ClsGPIBInterface objects, restores saved
' parameters, then parses an "address;model" string and initialises the device. Registered
' notifier objects receive progress messages through late-bound Message and Progress members.
' Dispose closes any open forms, resets the GPIB board and releases the host reference.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class clsHOption
    Implements IDisposable

    Private Const ErrModId As String = "clsHOption: "
    ''' <summary>
    ''' Holds late-bound listener objects. Each one is expected to expose writable Message and
    ''' Progress members.
    ''' </summary>
    Private Notifier As New List(Of Object)
    Public WriteOnly Property NetHostCallBack() As Object
        Set(ByVal value As Object)

        End Set
    End Property

    Public ReadOnly Property EventInterests() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Sub AddNotifier(ByRef n As Object)
        ' A notifier that is already registered is ignored, so each object appears in the list at
        ' most once.
        If Notifier.Contains(n) Then Return
        Notifier.Add(n)
    End Sub

    Public Sub RemoveNotifier(ByRef n As Object)
        If Notifier.Contains(n) Then
            Notifier.Remove(n)
        End If
    End Sub


    Public Function GetNewProperties2(ByRef propDetails(,) As String) As Object
        Try
            Dim outDynArr As New ArrayList
            ' curHDW fills outDynArr and may also update propDetails. On failure, an empty
            ' ArrayList is returned instead of throwing to the COM caller.
            curHDW.GetNewProperties(outDynArr, propDetails)
            Return outDynArr
        Catch ex As Exception
            ExceptionHandler("getNewProperties2", ex, ErrModId)
            Return New ArrayList
        End Try
    End Function

    Public Sub UpdateUserFeedback(ByRef lastUserFeeback As String, ByRef prg As Single)
        Try
            Dim ork As Object
            ' If any notifier lacks Message or Progress, the exception stops the loop, and
            ' notifiers later in the list miss this update.
            For Each ork In Notifier
                ork.Message = lastUserFeeback
                ork.Progress = prg
            Next
        Catch ex As Exception
            ExceptionHandler("clsHOption: UpdateUserFeedback", ex, ErrModId)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters: the device object and the saved parameters must exist before InitDevice
    ''' and SetAnalyzerToTestDefault run.
    ''' </summary>
    Public Sub Initialize3(strInstance As String, ByRef qs As Object)

        Dim strAddress As String = ""
        Dim strModel As String = ""
        Try
            UpdateUserFeedback("Connecting to QST", 0)

            QST = qs


            GetAppDataPath()
            curHDW = New ClsExtHardware
            objDevice = New ClsGPIBInterface()

            RestoreParameters()

            Dim strSplt As String
            ' A semicolon is preferred over a comma as the separator. For example, "18;SAE4440A"
            ' gives address "18" and model "SAE4440A".
            If strInstance.Contains(";") Then

                strSplt = ";"
            ElseIf strInstance.Contains(",") Then
                strSplt = ","
            Else
                strSplt = ""
            End If

            If strSplt <> "" Then
                Dim vals() As String = Split(strInstance, strSplt)
                ' A string with no separator, such as "18", leaves both parts empty, and
                ' InitDevice then scans the bus for a recognised analyzer.
                If UBound(vals) > 0 Then
                    strAddress = vals(0)
                    strModel = vals(1)
                End If
            End If

            ' The model from the instance string is set before InitDevice so that it takes
            ' priority over the instrument's *IDN? reply.
            objDevice.SpectrumID = strModel
            objDevice.InitDevice(strAddress)
            'REM STEP 2: SET STATIONARY PARAMETERS THAT WILL NOT BE TESTED AND THEREFORE NOT IN CONFIGURATION FILE

            SetAnalyzerToTestDefault()
        Catch ex As Exception
            ExceptionHandler("Driver: Initialize", ex, ErrModId)

        End Try

    End Sub
    Public ReadOnly Property Status() As Short

        Get
            Return 0

        End Get
    End Property

    ''' <summary>
    ''' The values are distinct powers of two, so the states can be combined as bit flags.
    ''' </summary>
    Private Enum HDWOptStat As Integer
        Missing = 1
        DeadUnrec = 2
        Suspended = 4
        SkipCheckHealth = 8
        AppBusy = &H10
    End Enum


    ''' <summary>
    ''' Addresses are copied starting at index 1 of an array one longer than the list, so DevAr(0)
    ''' is not assigned. For example, addresses 5 and 18 give DevAr(1) = "5" and DevAr(2) = "18".
    ''' </summary>
    Public Sub DetectAllNew(ByRef DevAr() As String)

        Try
            Dim y As Integer
            Dim addr() As Byte = Nothing

            addr = ClsGPIBInterface.FindAllDevices()
            If Not addr Is Nothing Then
                ReDim DevAr(addr.Length)
                For y = 0 To UBound(addr)
                    DevAr(1 + y) = addr(y)
                Next y
            End If

        Catch ex As Exception
            ExceptionHandler("DetectAllNew", ex, ErrModId)
        End Try


    End Sub

    Public Sub NotifyOptionsUpdated()
    End Sub

    Public Function CheckHealth(ByRef usrdescr As String, ByVal PartLoadedState As Byte) As Short

        Return 0
    End Function


    Public Function Recover(ByRef usrdescr As String) As Short
        Return 0
    End Function


    Public Sub ShowUserMenu()

        ' An existing form is reused unless it is Nothing or has been disposed, so repeated calls
        ' bring one window forward instead of opening copies.
        If Not gfrmUSer Is Nothing Then
            If gfrmUSer.IsDisposed Then
                gfrmUSer = New FrmUserMenu()
            End If
        Else
            gfrmUSer = New FrmUserMenu()
        End If
        gfrmUSer.Show()
        gfrmUSer.BringToFront()
    End Sub

    Public Sub ShowDiagnostics()

        ' Uses the same reuse rule as ShowUserMenu for the diagnostics form.
        If Not gFrmDiag Is Nothing Then
            If gFrmDiag.IsDisposed Then
                gFrmDiag = New FrmDiagnostics()
            End If
        Else
            gFrmDiag = New FrmDiagnostics()
        End If
        gFrmDiag.Show()
        gFrmDiag.BringToFront()

    End Sub

    Public Function Hardware() As ClsExtHardware
        Return curHDW

    End Function


#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only once; after the first call, disposedValue makes later calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Add code here to release the managed resources.
                If Not gFrmDiag Is Nothing Then
                    gFrmDiag.Close()
                End If
                If Not gfrmUSer Is Nothing Then
                    gfrmUSer.Close()
                End If
                ' Resets the GPIB board through the driver object before the host reference is
                ' released.
                objDevice.CloseDevice()
                QST = Nothing
            End If

            ' Add code here to release the unmanaged resources.
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    Public Sub ConnectHead(ByRef doConnect As Byte)
        'do nothing
    End Sub

    Public Sub CurrentHeadInitiate(ByRef hdnum As Short)

    End Sub

    Public Sub CurrentHeadTerminate(ByVal hdNum As Short)

    End Sub

    Public Sub GetChannels(ByRef Channels() As Short)

    End Sub
    Public Sub SetChannels(ByRef Channels() As Short)

    End Sub

    Public Sub SetupOpenClose(ByVal DoOpen As Boolean)

    End Sub

    Public Sub StartStop(ByRef doStart As Boolean)

    End Sub

    Public Sub Terminate()

    End Sub

    Public ReadOnly Property UserControl As String
        Get
            Return Nothing
        End Get
    End Property
#End Region

End Class
