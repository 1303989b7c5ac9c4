' Lets the user view and edit measurement settings held in the shared curHDW object. On load, the
' controls are filled from curHDW and FormOpened is set. After that, control events write each
' edit straight back into curHDW, and the preamp checkbox also switches the internal preamp on
' objDevice at once. Closing the form calls StoreParameters.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class FrmUserMenu
    Inherits System.Windows.Forms.Form

	Const ErrModID As String = "frmUserMenu"

    Private Sub ChkDoNotUsePreAmp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkDoNotUsePreAmp.CheckStateChanged
        ' Checked means the internal preamp is turned off, and unchecked turns it on at the "Full"
        ' setting. When Load assigns Checked from a stored True value, this event also fires, so
        ' the device is set as the form opens.
        If ChkDoNotUsePreAmp.CheckState = ((System.Windows.Forms.CheckState.Checked)) Then
            curHDW.DoNotUseInternalPreAmp = True
            objDevice.SetInternalPreAmp(False, "")
        Else
            curHDW.DoNotUseInternalPreAmp = False
            objDevice.SetInternalPreAmp(True, "Full")
        End If
    End Sub

	
    Private Sub ChkMatchAvgtoRBW_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMatchAvgtoRBW.CheckStateChanged
        If ChkMatchAvgtoRBW.CheckState = ((System.Windows.Forms.CheckState.Checked)) Then
            curHDW.MatchAveragesToTestRBW = True
        Else
            curHDW.MatchAveragesToTestRBW = False
        End If
    End Sub

	
    Private Sub CmbYUnitTypes_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbYUnitTypes.TextChanged
        Try
            ' Blank text is skipped, so clearing the box never erases a stored unit.
            If CmbYUnitTypes.Text <> "" Then
                curHDW.MeterAmpYUnit = CmbYUnitTypes.Text
            End If
        Catch ex As Exception
            ExceptionHandler("cmdWrite_Click", ex, ErrModID)
        End Try
    End Sub

	
    Private Sub CmbYUnitTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbYUnitTypes.SelectedIndexChanged
        Try
            If CmbYUnitTypes.Text <> "" Then
                curHDW.MeterAmpYUnit = CmbYUnitTypes.Text
            End If
        Catch ex As Exception
            ExceptionHandler("cmdWrite_Click", ex, ErrModID)
        End Try
    End Sub

	
    Private Sub FrmUserMenu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try

            ChkDoNotUsePreAmp.Checked = curHDW.DoNotUseInternalPreAmp
            ChkMatchAvgtoRBW.Checked = curHDW.MatchAveragesToTestRBW

            If curHDW.MeterAmpYUnit <> "" Then
                CmbYUnitTypes.Text = curHDW.MeterAmpYUnit
            End If

            ' These assignments raise TextChanged, which is ignored until FormOpened is set below,
            ' so loading does not write the values back.
            TxtVideoBW.Text = curHDW.VideoBandWidth
            TxtResolutionBW.Text = curHDW.ResolutionBandWidth

            FormOpened = True
        Catch ex As Exception
            ExceptionHandler("frmUser_Load", ex, ErrModID)
        End Try



    End Sub

	
    Private Sub FrmUserMenu_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        StoreParameters()
    End Sub

	
    Private Sub TxtVideoBW_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtVideoBW.LostFocus
        If curHDW Is Nothing Then Exit Sub
        ' Val reads only the leading number, so "10k" stores 10 and non-numeric text stores 0.
        curHDW.VideoBandWidth = Val(TxtVideoBW.Text)
    End Sub

    ''' <summary>
    ''' Stays False until Load has filled the controls. After that, video bandwidth typing is
    ''' applied on every keystroke.
    ''' </summary>
    Private FormOpened As Boolean = False
    Private Sub TxtVideoBW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtVideoBW.TextChanged
        If curHDW Is Nothing Then Exit Sub
        If Not FormOpened Then Exit Sub
        curHDW.VideoBandWidth = Val(TxtVideoBW.Text)
    End Sub

    ''' <summary>
    ''' Unlike video bandwidth, resolution bandwidth is updated only when the box loses focus.
    ''' </summary>
    Private Sub TxtResolutionBW_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtResolutionBW.LostFocus
        If curHDW Is Nothing Then Exit Sub
        curHDW.ResolutionBandWidth = Val(TxtResolutionBW.Text)
    End Sub
End Class
