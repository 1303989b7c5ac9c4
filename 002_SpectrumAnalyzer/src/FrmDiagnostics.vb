' Provides a diagnostics window for a GPIB spectrum analyzer. Its buttons send raw commands, read
' replies and serial-poll the instrument, and they drive objDevice calls that set frequencies,
' modes, units, data format and sweep points or fetch traces for PlotData. Load builds control
' arrays from the designer's labels and radio buttons, fills the unit and format combos from
' pipe-separated lists, and checks the analyzer option that matches the identified model. These
' arrays must exist before UpdateStatusBits or OptAnalToUse_CheckedChanged runs. State is shared
' through globals such as GpibDevice, GPIBIF, objDevice, curHDW and QST, and most handlers pass
' exceptions to ExceptionHandler with ErrModId so a failed instrument call is reported rather than
' ending the handler's caller.
Option Strict Off
Option Explicit On
Imports Quasi97


Partial Public Class FrmDiagnostics
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Control arrays filled in FrmDiagnostics_Load from the designer controls whose names end in
	''' the same index, so that code can address a label or option by number.
	''' </summary>
	Private LblGGPIBGlobals() As Label
	Private LblGPIBStatus() As Label
	Private OptAnalToUse() As RadioButton
	''' <summary>
	''' Module name handed to ExceptionHandler with every caught exception in this form.
	''' </summary>
	Private Const ErrModId As String = "FrmDiagnostics"

    Private Sub ChkReturnAllData_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkReturnAllData.CheckStateChanged


        ' Only Checked enables the option. Indeterminate counts as off.
        If ChkReturnAllData.CheckState = CheckState.Checked Then
            curHDW.ReturnAllDataPoints = True
        Else
            curHDW.ReturnAllDataPoints = False
        End If

    End Sub

    ''' <summary>
    ''' Like the return-all-data box, the flag is written to curHDW on every state change, not on a
    ''' button press, and only the Checked state sets it True.
    ''' </summary>
    Private Sub ChkReturnDataUnprocessed_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkReturnDataUnprocessed.CheckStateChanged

        If ChkReturnDataUnprocessed.CheckState = CheckState.Checked Then
            curHDW.ReturnDataUnprocessed = True
        Else
            curHDW.ReturnDataUnprocessed = False
        End If

    End Sub

    ''' <summary>
    ''' The typed address must pass IsNumeric and then Byte.Parse, so text such as "3.5" or "300"
    ''' passes the first check but throws at Byte.Parse and goes to ExceptionHandler before any
    ''' device object is created.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdConnect.Click
        Try

            If IsNumeric(TxtGPIBAddress.Text) Then

                GPIBIF = New NationalInstruments.NI4882.Board(BoardIndex)

                ' The board object for BoardIndex is created first, and the device is then opened
                ' on that same board at the typed primary address.
                GpibDevice = New NationalInstruments.NI4882.Device(BoardIndex, Byte.Parse(TxtGPIBAddress.Text))

                ' The SRQ handler is connected only after both the board and the device objects
                ' exist.
                ConnectSRQHandler()
            End If

        Catch ex As Exception

            ExceptionHandler("cmdConnect_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdDataFormat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDataFormat.Click

        Try

            ' The combo text is passed as typed or selected, so a value that is not in the list
            ' reaches SetTraceDataFormat unchanged.
            objDevice.SetTraceDataFormat(CmbDataReturnFormat.Text)


        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try

    End Sub

    Private Sub CmdDebug_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDebug.Click
        objDevice.TestRoutines()
    End Sub

    Private Sub CmdGetModes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdGetModes.Click

        Dim sResponse As String = ""
        Dim sResp2() As String
        Dim sResp3() As String
        Dim i As Integer


        Try

            ' sResponse is filled by GetSpectrumModes and then parsed here.
            objDevice.GetSpectrumModes(sResponse)
            'typical response
            '  "SPECTRUM,BASIC,SERVICE"

            sResp2 = sResponse.Split(Chr(34))
            sResp3 = sResp2(1).Split(",")

            ' The combo is rebuilt from scratch each time, with each mode trimmed of spaces, and
            ' its text is set to the first mode returned.
            CmbSpectrumModes.Items.Clear()
            For i = 0 To UBound(sResp3)
                CmbSpectrumModes.Items.Add(Trim(sResp3(i)))
            Next
            CmbSpectrumModes.Text = CStr(CmbSpectrumModes.Items(0))

        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try
    End Sub


    Private Sub CmdGetSpectrum_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdGetSpectrum.Click

        Dim ResultArray(,) As Double = Nothing

        Try

            ' ResultArray is filled through the call, and the 0 argument is passed as it stands,
            ' then the 2-D array goes straight to PlotData.
            objDevice.GetSingleSpectrumTrace(ResultArray, 0)
            PlotData(ResultArray)

        Catch ex As Exception

            ExceptionHandler("cmdWrite_Click", ex, ErrModId)
        End Try
    End Sub

    Private Sub CmdGetSpectrum2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdGetSpectrum2.Click
        Dim YArray As Double() = Nothing
        Dim XY_Array(,) As Double = Nothing
        Dim i As Integer
        Dim XY_Array2(,) As Double

        Try

            ' Getrace2 returns a separate value array and a two-row array, and the plot array is
            ' rebuilt from them below.
            curHDW.Getrace2(YArray, XY_Array)

            ' The new array has two rows and as many columns as XY_Array, so XY_Array(1, 0..500)
            ' gives XY_Array2(1, 500). YArray must have at least that many elements, or the loop
            ' throws and nothing is plotted.
            ReDim XY_Array2(1, UBound(XY_Array, 2))

            For i = 0 To UBound(XY_Array, 2)
                ' Row 1 is copied from XY_Array and row 0 is replaced by YArray, so XY_Array's own
                ' row 0 is never used.
                XY_Array2(1, i) = XY_Array(1, i)
                XY_Array2(0, i) = YArray(i)
            Next

            PlotData(XY_Array2)

        Catch ex As Exception

            ExceptionHandler("cmdWrite_Click", ex, ErrModId)
        End Try
    End Sub

    Private Sub CmdGoLocal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdGoLocal.Click

        Try

            ' This acts on the GpibDevice created by Connect, and if that object does not exist
            ' the call throws and is reported through ExceptionHandler.
            GpibDevice.GoToLocal()

        Catch ex As Exception

            ExceptionHandler("CmdGoLocal_Click", ex, ErrModId)

        End Try

    End Sub

    Private Sub CmdSetBiasDelay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetBiasDelay.Click
        ' A blank or non-numeric delay is ignored silently, and no message is shown.
        If QST IsNot Nothing And IsNumeric(TxtBiasDelay.Text) Then

            QST.QSTHardware.ReadBiasSettleTime_ms = Single.Parse(TxtBiasDelay.Text)

        End If

    End Sub

    Private Sub CmdSetMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetMode.Click

        Try

            ' An empty mode text is skipped, so pressing Set before Get Modes sends nothing.
            If CmbSpectrumModes.Text <> "" Then
                objDevice.SetSpectrumMode(CmbSpectrumModes.Text)
            End If

        Catch ex As Exception

            ExceptionHandler("cmdWrite_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdInitialize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdInitialize.Click

        Try

            ' Text that is not a number is rejected, and no device is initialized.
            If IsNumeric(TxtGPIBAddress.Text) Then
                ' Val converts the text to a number, so "7" initializes the device at address 7.
                objDevice.InitDevice(Val(TxtGPIBAddress.Text))
            End If

        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try


    End Sub

    Private Sub CmdRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRead.Click
        Try
            ' The reply is trimmed and inserted at index 0, so the newest response always sits at
            ' the top of the list.
            ListResponse.Items.Insert(0, Trim(IBRead()))
            ' The status display is refreshed after the read so it shows the status and count left
            ' by that read.
            UpdateStatusBits()

        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdSetResOffset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetResOffset.Click
        If IsNumeric(TxtResOffset.Text) And QST IsNot Nothing Then
            ' The offset is applied to the channel QST reports as MRChannel and then read back
            ' with GetResOffs, so the label shows the stored value and not the typed text.
            QST.QSTHardware.SetResOffs(QST.QSTHardware.MRChannel, Single.Parse(TxtResOffset.Text))
            LblResOffset.Text = "Resistance Offset, Ch 1: = " & QST.QSTHardware.GetResOffs(QST.QSTHardware.MRChannel) & " Ohms"
        End If

    End Sub

    Private Sub CmdSetSweepPoints_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetSweepPoints.Click
        Dim res As Integer

        Try

            ' The raw text is passed, and the label shows the count the call returns, which can
            ' differ from what was typed.
            res = objDevice.SetNumberOfSweepPoints(TxtSweepPoints.Text)
            LblActualpoints.Text = "Actual Points Set = " & res


        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdSetValues_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetValues.Click
        Try

            ' Each checked box is sent independently in the order start, stop, center, span.
            ' Values are entered in GHz and multiplied by 1e9, so "2.5" is sent as 2.5E9. A
            ' non-numeric entry makes CSng throw, which stops the remaining settings while any
            ' earlier ones in this sequence stay applied.
            If ChkStartFreq.CheckState = CheckState.Checked Then
                objDevice.SetStartFrequency(CSng(TxtStartFreq.Text) * 1000000000)
            End If

            If ChkStopFreq.CheckState = CheckState.Checked Then
                objDevice.SetStopFrequency(CSng(TxtStopFreq.Text) * 1000000000)
            End If

            If ChkCenterFreq.CheckState = CheckState.Checked Then
                objDevice.SetCenterFrequency(CSng(TxtCenterFreq.Text) * 1000000000)
            End If

            If ChkFreqSpan.CheckState = CheckState.Checked Then
                objDevice.SetFrequencySpan(CSng(TxtFreqSpan.Text) * 1000000000)
            End If

        Catch ex As Exception

            ExceptionHandler("cmdReceive_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdSetYAxisUnit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetYAxisUnit.Click
        Try

            ' An empty unit text is not sent.
            If CmbYUnitTypes.Text <> "" Then
                objDevice.SetYAxisUnit(CmbYUnitTypes.Text)
            End If

        Catch ex As Exception

            ExceptionHandler("cmdWrite_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub cmdSRQ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSRQ.Click
        Dim lSRQ As Integer
        Try

            ' The poll goes to the stored PrimaryAddress, not to the address box, and the board's
            ' LastStatus is logged in hex, so a status of &H8100 shows as "SRQ 8100".
            GPIBIF.SerialPoll(New NationalInstruments.NI4882.Address(PrimaryAddress))
            lSRQ = GPIBIF.LastStatus
            ListResponse.Items.Insert(0, "SRQ " & Hex(lSRQ))


        Catch ex As Exception

            ExceptionHandler("cmdSRQ_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub CmdWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdWrite.Click
        Try
            ' If the write throws, neither the status refresh nor the log line runs, so only
            ' completed writes are listed.
            IBWrt(TxtCommand.Text)
            UpdateStatusBits()
            ListResponse.Items.Insert(0, "WR " & TxtCommand.Text)
        Catch ex As Exception

            ExceptionHandler("cmdWrite_Click", ex, ErrModId)

        End Try
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Opens the text export dialog of the Pesgo1 chart control.
        Pesgo1.PeFunction.Dialog.TextExport()
    End Sub

    Private Sub FrmDiagnostics_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim strModel As String = ""
        ' The label and option arrays are sized to match the designer controls, with indexes 0 to
        ' 2, 0 to 13 and 0 to 1.
        ReDim LblGGPIBGlobals(2)
        LblGGPIBGlobals(0) = _LblGGPIBGlobals_0
        LblGGPIBGlobals(1) = _LblGGPIBGlobals_1
        LblGGPIBGlobals(2) = _LblGGPIBGlobals_2

        ReDim LblGPIBStatus(13)
        LblGPIBStatus(0) = _LblGPIBStatus_0
        LblGPIBStatus(1) = _LblGPIBStatus_1
        LblGPIBStatus(2) = _LblGPIBStatus_2

        LblGPIBStatus(3) = _LblGPIBStatus_3
        LblGPIBStatus(4) = _LblGPIBStatus_4
        LblGPIBStatus(5) = _LblGPIBStatus_5
        LblGPIBStatus(6) = _LblGPIBStatus_6
        LblGPIBStatus(7) = _LblGPIBStatus_7
        LblGPIBStatus(8) = _LblGPIBStatus_8
        LblGPIBStatus(9) = _LblGPIBStatus_9
        LblGPIBStatus(10) = _LblGPIBStatus_10
        LblGPIBStatus(11) = _LblGPIBStatus_11
        LblGPIBStatus(12) = _LblGPIBStatus_12
        LblGPIBStatus(13) = _LblGPIBStatus_13

        ReDim OptAnalToUse(1)
        OptAnalToUse(0) = _OptAnalToUse_0
        OptAnalToUse(1) = _OptAnalToUse_1

        ' Saved parameters are restored before the address box is filled from PrimaryAddress.
        RestoreParameters()

        TxtGPIBAddress.Text = PrimaryAddress
        TxtCommand.Text = "*IDN?"
        Dim sResp2() As String
        Dim i As Integer

        ' The unit list is split on "|" into combo items. Split always returns at least one
        ' element, so Items(0) exists even when the list is empty.
        sResp2 = SpectrumYUnits.Split("|")

        CmbYUnitTypes.Items.Clear()
        For i = 0 To UBound(sResp2)

            CmbYUnitTypes.Items.Add(sResp2(i))

        Next
        CmbYUnitTypes.Text = CStr(CmbYUnitTypes.Items(0))

        sResp2 = SpectrumDataFormats.Split("|")

        CmbDataReturnFormat.Items.Clear()
        For i = 0 To UBound(sResp2)

            CmbDataReturnFormat.Items.Add(sResp2(i))

        Next
        CmbDataReturnFormat.Text = CStr(CmbDataReturnFormat.Items(0))

        ' The model is looked up only when objDevice already has an ID, and a model matching
        ' neither name leaves both options unchecked.
        If objDevice.SpectrumID <> "" Then
            strModel = objDevice.DetermineSAType(objDevice.SpectrumID)
        End If

        If strModel = "SAE4440A" Then
            ' Setting Checked here raises OptAnalToUse_CheckedChanged, which replaces AType, so
            ' this must run after OptAnalToUse is filled above.
            OptAnalToUse(0).Checked = True
        ElseIf strModel = "SAN9020A" Then
            OptAnalToUse(1).Checked = True
        End If
        ' The QST fields are shown only when QST exists; otherwise the label and delay box keep
        ' their designer text.
        If QST IsNot Nothing Then
            LblResOffset.Text = "Resistance Offset, Ch 1: = " & QST.QSTHardware.GetResOffs(QST.QSTHardware.MRChannel) & " Ohms"
            TxtBiasDelay.Text = QST.QSTHardware.ReadBiasSettleTime_ms.ToString

        End If

    End Sub



    Private Sub OptAnalToUse_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptAnalToUse_0.CheckedChanged, _OptAnalToUse_1.CheckedChanged


        ' Both buttons raise the event when the selection moves, and the one being unchecked is
        ' ignored, so only the newly checked button changes AType.
        If Not eventSender.Checked Then Exit Sub
        ' The index is found by searching the control array for the sender, so 0 creates the first
        ' analyzer class and 1 the second. An unmatched sender gives -1, and AType is then left
        ' Nothing.
        Dim Index As Integer = Array.IndexOf(OptAnalToUse, eventSender)

        AType = Nothing
        If (Index = 0) Then
            AType = New ClsSAE4440A

        ElseIf (Index = 1) Then
            AType = New ClsSAN9020A

        End If

    End Sub

    Private Sub UpdateStatusBits()
        Try




            ' The status and count are read from GpibDevice, so this reflects the last device call
            ' and not the board-level serial poll.
            Dim ibsta As NationalInstruments.NI4882.GpibStatusFlags
            Dim ibcntl As Long
            ibsta = GpibDevice.LastStatus
            ibcntl = GpibDevice.LastCount

            LblGGPIBGlobals(0).Text = "ibsta: " & ibsta.ToString("X")
            LblGGPIBGlobals(1).Text = "iberr: " & LastGPIBError.ToString("X")
            ' When bit 15 is set, a line with the decimal error code and its text from
            ' GetGpibError is added to the response list.
            If (ibsta And (1 << 15)) <> 0 Then
                ListResponse.Items.Insert(0, "iberr: " & CInt(LastGPIBError) & " : " & GetGpibError())
            End If

            LblGGPIBGlobals(2).Text = "ibcnt: " & ibcntl

            ' Labels 0 to 13 map to bits 15 to 11 and then 8 to 0, so bits 10 and 9 have no label.
            ' A set bit gives its label one colour and a clear bit the other, so ibsta &H8100
            ' marks labels 0 and 5.
            If (ibsta And (1 << 15)) <> 0 Then LblGPIBStatus(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)


            If (ibsta And (1 << 14)) <> 0 Then LblGPIBStatus(1).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(1).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 13)) <> 0 Then LblGPIBStatus(2).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(2).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 12)) <> 0 Then LblGPIBStatus(3).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(3).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 11)) <> 0 Then LblGPIBStatus(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 8)) <> 0 Then LblGPIBStatus(5).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(5).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 7)) <> 0 Then LblGPIBStatus(6).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(6).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 6)) <> 0 Then LblGPIBStatus(7).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(7).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 5)) <> 0 Then LblGPIBStatus(8).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(8).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 4)) <> 0 Then LblGPIBStatus(9).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(9).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 3)) <> 0 Then LblGPIBStatus(10).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(10).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 2)) <> 0 Then LblGPIBStatus(11).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(11).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 1)) <> 0 Then LblGPIBStatus(12).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(12).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            If (ibsta And (1 << 0)) <> 0 Then LblGPIBStatus(13).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF) Else LblGPIBStatus(13).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
        Catch ex As Exception

            ExceptionHandler("UpdateStatusBits", ex, ErrModId)

        End Try


    End Sub

    Private Function GetGpibError() As String
        Dim Returnstring As String = ""
        Try

            ' Maps LastGPIBError to its mnemonic and a short description, and a code not listed
            ' returns an empty string.
            Select Case LastGPIBError

                Case NationalInstruments.NI4882.GpibError.Edvr
                    Returnstring = "EDVR <DOS Error>"
                Case NationalInstruments.NI4882.GpibError.Ecic ' //Not Cic'
                    Returnstring = "ECIC <Not CIC>"
                Case NationalInstruments.NI4882.GpibError.Enol ' //no Listener"
                    Returnstring = "ENOL <No Listener>"
                Case NationalInstruments.NI4882.GpibError.Eadr ' // bad address'
                    Returnstring = "EADR <Address Error>"
                Case NationalInstruments.NI4882.GpibError.Earg ' //bad argument'
                    Returnstring = "EARG <Invalid argument>"
                Case NationalInstruments.NI4882.GpibError.Esac '//Not Sys Ctrlr'
                    Returnstring = "ESAC <Not Sys Ctrlr>"
                Case NationalInstruments.NI4882.GpibError.Eabo '//Op. aborted'
                    Returnstring = "EABO <Op. aborted>"
                Case NationalInstruments.NI4882.GpibError.Eneb ' //No Gpib,'
                    Returnstring = "ENEB <No GPIB board>"
                Case NationalInstruments.NI4882.GpibError.Eoip ' //in prog
                    Returnstring = "EOIP <Async I/O in prg>"
                Case NationalInstruments.NI4882.GpibError.Ecap ' //No Cap
                    Returnstring = "ECAP <No capability>"
                Case NationalInstruments.NI4882.GpibError.Efso ' //File Sys
                    Returnstring = "EFSO <File sys. error>"
                Case NationalInstruments.NI4882.GpibError.Ebus
                    Returnstring = "EBUS <Command error>"
                Case NationalInstruments.NI4882.GpibError.Estb
                    Returnstring = "ESTB <Status byte lost>"
                Case NationalInstruments.NI4882.GpibError.Esrq
                    Returnstring = "ESRQ <SRQ stuck high>"
                Case NationalInstruments.NI4882.GpibError.Etab
                    Returnstring = "ETAB <Table overflow>"

            End Select

            Return Returnstring
        Catch ex As Exception

            ExceptionHandler("GetGPIBError", ex, ErrModId)
            ' An empty string is also returned when the lookup throws, so callers always receive a
            ' string.
            Return ""

        End Try


    End Function

End Class
