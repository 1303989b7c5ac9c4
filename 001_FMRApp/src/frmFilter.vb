' Edits spectrum-analysis settings for either an internal or an external analyzer in one form.
' frmFMRSettings points at IntFMRSettings or ExtFMRSettings, and each control handler writes its
' value into that object. frmFilter_Load and ReShowFormSettings copy the selected object into the
' controls. The settings-to-show selector switches which object is edited. The analyzer selector
' sets which object becomes gFMRSettings and applies it to SA. Save and reset always act on both
' objects, whichever one is shown.
Imports System.IO

Friend Class frmFilter
	Inherits System.Windows.Forms.Form
	
	Public OptScaleResults1() As System.Windows.Forms.RadioButton
	Public cmdAddFiltered() As System.Windows.Forms.Button

	''' <summary>
	''' Passed as the module prefix to ExceptionHandler together with a tag naming the control or
	''' routine that failed.
	''' </summary>
	Private Const ErrModID As String = "frmFilter: "
	
	''' <summary>
	''' Load replaces this with IntFMRSettings or ExtFMRSettings before any control is filled, and
	''' the settings-to-show selector replaces it again later.
	''' </summary>
	Dim frmFMRSettings As New ClsFilterSettings
	
	
	Private Sub chkAutoCalibrate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutoCalibrate.CheckedChanged
		frmFMRSettings.AutoFCalibrate = chkAutoCalibrate.Checked
	End Sub

	Private Sub chkGaussFilter_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGaussFilter.CheckedChanged
		frmFMRSettings.GaussEnable = chkGaussFilter.Checked
		' The sigma box is only editable while the Gaussian filter is on.
		txtGaussSigma.Enabled = frmFMRSettings.GaussEnable
	End Sub

	
	Private Sub chkRescan_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRescan.CheckedChanged
		frmFMRSettings.FineScanPeak = chkRescan.Checked
	End Sub
	
	Private Sub chkScaleResults_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkScaleResults.CheckedChanged
		frmFMRSettings.ScaleResults = chkScaleResults.Checked
		' Head capacitance and scale type only matter when scaling is on, so both controls follow
		' the checkbox.
		txtHeadCapacitance.Enabled = chkScaleResults.Checked
		cmbScaleResults.Enabled = chkScaleResults.Checked
	End Sub
	
	Private Sub chkShowAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowAll.CheckedChanged
		frmFMRSettings.diagShowAll = chkShowAll.Checked
	End Sub
	
    Private Sub cmbFilterType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFilterType.SelectedIndexChanged
        Try

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "cmbFilterType")
        End Try
    End Sub
	
	Private Sub cmbScaleResults_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbScaleResults.SelectedIndexChanged
		' Index 0 maps to type 0, and every other index, including -1 for no selection, maps to
		' type 1.
		If cmbScaleResults.SelectedIndex = 0 Then
			frmFMRSettings.ScaleResultsType = 0
		Else
			frmFMRSettings.ScaleResultsType = 1
		End If
	End Sub
	
	Private Sub cmbShowOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbShowOption.SelectedIndexChanged
		frmFMRSettings.ShowOption = cmbShowOption.SelectedIndex
	End Sub
	
	Private Sub CmbSpectrumAnalyzerToUse_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbSpectrumAnalyzerToUse.SelectedIndexChanged
		' Both settings objects get the same analyzer index, so they agree whichever one
		' gFMRSettings becomes.
		If CmbSpectrumAnalyzerToUse.SelectedIndex = 0 Then ' internal analyzer
			IntFMRSettings.SpectrumAnalyzer = 0
			ExtFMRSettings.SpectrumAnalyzer = 0
            gFMRSettings = IntFMRSettings
        Else
			IntFMRSettings.SpectrumAnalyzer = 1
			ExtFMRSettings.SpectrumAnalyzer = 1
            gFMRSettings = ExtFMRSettings
        End If
        ' SA is switched to the chosen analyzer before the gain is applied, so the gain goes to
        ' the hardware just selected; it is skipped when SAPresent is false.
        SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)
        If SAPresent Then SA.FMRHDW.ACGaindB = gFMRSettings.DefACGain
    End Sub


    Private Sub CmbSpectrumSettingsToShow_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbSpectrumSettingsToShow.SelectedIndexChanged

        ' Only the object being edited changes here; the analyzer in use stays as it is. Both
        ' objects store the same show index, so either one reports the current choice.
        If (CmbSpectrumSettingsToShow.SelectedIndex = 0) Then 'Show Internal settings
            frmFMRSettings = IntFMRSettings
            IntFMRSettings.SpectrumSettingsToShow = 0
            ExtFMRSettings.SpectrumSettingsToShow = 0
        Else ' Show external Settings
            frmFMRSettings = ExtFMRSettings
            IntFMRSettings.SpectrumSettingsToShow = 1
            ExtFMRSettings.SpectrumSettingsToShow = 1
        End If
        ' Repaints every control from the newly chosen object so the form never shows values from
        ' the other analyzer.
        ReShowFormSettings()

    End Sub
	
	Private Sub cmbSubractBOffOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSubractBOffOption.SelectedIndexChanged
		' Index 0 subtracts bias-off only, 1 subtracts both bias-off and offset, and 2 subtracts
		' offset only. No entry turns both off, and any other index, such as -1, changes nothing.
		Select Case cmbSubractBOffOption.SelectedIndex
			Case 0
				frmFMRSettings.subtractbiasoff = True
				frmFMRSettings.SubtractOffset = False
			Case 1
				frmFMRSettings.subtractbiasoff = True
				frmFMRSettings.SubtractOffset = True
			Case 2
				frmFMRSettings.subtractbiasoff = False
				frmFMRSettings.SubtractOffset = True
		End Select
	End Sub
	
	Private Sub cmbWindType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWindType.SelectedIndexChanged
		' Filter Details //  Window type Selected
		Try
			' WindType is 1-based while the combo is 0-based, so index 2 stores WindType 3; Load
			' subtracts 1 to reverse this.
			frmFMRSettings.WindType = cmbWindType.SelectedIndex + 1
		Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "cmbWindType")
        End Try
    End Sub

    Private Sub CmbYUnits_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbYUnits.SelectedIndexChanged


        ' Unit conversion runs only on a real change, so Load writing back the stored unit does
        ' not convert anything.
        If frmFMRSettings.AmpUnit <> CmbYUnits.Text Then
            ModifyAmpUnits(CmbYUnits.Text, frmFMRSettings)
        End If

    End Sub

	
	Private Sub cmdAddFiltered_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdAddFiltered_2.Click, _cmdAddFiltered_3.Click, _cmdAddFiltered_1.Click, _cmdAddFiltered_0.Click
	End Sub
	
	Private Sub cmdReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReset.Click, Command2.Click
        ' Both objects are restored, then Load is rerun so the controls show the restored values.
        IntFMRSettings.RestoreSettings()
        ExtFMRSettings.RestoreSettings()
        frmFilter_Load(Me, New System.EventArgs())
    End Sub

    Private Sub cmdSaveSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveSettings.Click, Command1.Click
        ' Both objects are stored, so edits made to the analyzer not currently shown are saved
        ' too.
        IntFMRSettings.StoreSettings()
        ExtFMRSettings.StoreSettings()
    End Sub
	
	Private Sub flDiag_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles flDiag.SelectedIndexChanged
		' Only the file name is kept from the list entry, which is a full path from
		' EnumerateFiles, and it is joined to the Files folder under AppDataPath.
		SA.TestCaseFileName = AppDataPath & "\Files\" & Path.GetFileName(flDiag.SelectedItem.ToString)
	End Sub
	
	Private Sub frmFilter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.DoubleClick
	End Sub
	
	Private Sub frmFilter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' set form propertie to selected one ( int/ext)
            CmbSpectrumSettingsToShow.SelectedIndex = gFMRSettings.SpectrumSettingsToShow
            ' This repeats the selection here because the event above does not fire when the index
            ' is unchanged.
            If gFMRSettings.SpectrumSettingsToShow = 0 Then
                frmFMRSettings = IntFMRSettings
            Else
                frmFMRSettings = ExtFMRSettings
            End If
            ' Setting a control's value fires its own changed handler only when the value differs,
            ' and those handlers write the same value back into frmFMRSettings.
            chkShowAll.Checked = frmFMRSettings.diagShowAll

            txtripple.Text = frmFMRSettings.Ripple.ToString
            txtorder.Text = frmFMRSettings.Order.ToString
            txtfc.Text = frmFMRSettings.FC.ToString
            txtfs.Text = frmFMRSettings.fs.ToString
            txtFL.Text = frmFMRSettings.Fl.ToString

            txtMedianFilter.Text = frmFMRSettings.MedianFilter
            txtDf.Text = frmFMRSettings.DerivDF
            txtMinPeakArea.Text = frmFMRSettings.minPeakArea
            cmbFilterType.SelectedIndex = frmFMRSettings.FilterType
            cmbWindType.SelectedIndex = frmFMRSettings.WindType - 1

            chkAutoCalibrate.Checked = frmFMRSettings.AutoFCalibrate


            cmbShowOption.SelectedIndex = frmFMRSettings.ShowOption
            txtGaussSigma.Text = frmFMRSettings.GaussSigma
            ' This is set after the sigma text. Its CheckedChanged updates the sigma box's Enabled
            ' state only if the check value changes.
            chkGaussFilter.Checked = frmFMRSettings.GaussEnable


            If Directory.Exists(AppDataPath & "\files") Then
                ' Load lists every file in the folder, while ReShowFormSettings lists only .dat
                ' and .csv files. If the folder is missing, the list keeps its previous contents.
                flDiag.DataSource = Directory.EnumerateFiles(AppDataPath & "\files", "*.*", SearchOption.TopDirectoryOnly).ToList()
            End If


            chkScaleResults.Checked = frmFMRSettings.ScaleResults
            ' The capacitance is shown as a magnitude, so a stored -2.5 appears as 2.5.
            txtHeadCapacitance.Text = Math.Abs(frmFMRSettings.HeadCapacitance)
            cmbScaleResults.SelectedIndex = frmFMRSettings.ScaleResultsType
            txtDefACGain.Text = frmFMRSettings.DefACGain
            txtFineScanRange.Text = frmFMRSettings.FineScanRangeMhz
            chkRescan.Checked = frmFMRSettings.FineScanPeak

            ' This reverses the combo mapping. If subtractbiasoff is False, the combo shows 2
            ' whatever SubtractOffset is. If both are True it shows 1, and if only bias-off is
            ' True it shows 0.
            If frmFMRSettings.subtractbiasoff = False Then
                cmbSubractBOffOption.SelectedIndex = 2
            Else
                If frmFMRSettings.subtractbiasoff And frmFMRSettings.SubtractOffset Then
                    cmbSubractBOffOption.SelectedIndex = 1
                Else
                    cmbSubractBOffOption.SelectedIndex = 0
                End If
            End If
            CmbYUnits.Text = frmFMRSettings.AmpUnit
            ' This comes last. If the index changes, the analyzer handler runs with every other
            ' control already filled, and it sets gFMRSettings and SA.
            CmbSpectrumAnalyzerToUse.SelectedIndex = frmFMRSettings.SpectrumAnalyzer
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "form_load")
        End Try
    End Sub
    ''' <summary>
    ''' Repaints the controls from frmFMRSettings after the settings-to-show selector changes it.
    ''' Unlike Load, it sets the group caption and does not touch the analyzer-to-use combo.
    ''' </summary>
    Private Sub ReShowFormSettings()
        Try
            ' The caption follows the show index held in gFMRSettings, which the selector writes
            ' into both objects.
            If (gFMRSettings.SpectrumSettingsToShow = 0) Then 'Show Internal settings
                FrmSettings.Text = "Internal Analyzer Settings : "

            Else ' Show external Settings
                FrmSettings.Text = "External Analyzer Settings : "
            End If
            chkShowAll.Checked = frmFMRSettings.diagShowAll

            txtripple.Text = frmFMRSettings.Ripple.ToString
            txtorder.Text = frmFMRSettings.Order.ToString
            txtfc.Text = frmFMRSettings.FC.ToString
            txtfs.Text = frmFMRSettings.fs.ToString
            txtFL.Text = frmFMRSettings.Fl.ToString

            txtMedianFilter.Text = frmFMRSettings.MedianFilter
            txtDf.Text = frmFMRSettings.DerivDF
            txtMinPeakArea.Text = frmFMRSettings.minPeakArea
            cmbFilterType.SelectedIndex = frmFMRSettings.FilterType
            cmbWindType.SelectedIndex = frmFMRSettings.WindType - 1

            chkAutoCalibrate.Checked = frmFMRSettings.AutoFCalibrate


            cmbShowOption.SelectedIndex = frmFMRSettings.ShowOption
            txtGaussSigma.Text = frmFMRSettings.GaussSigma
            chkGaussFilter.Checked = frmFMRSettings.GaussEnable


            If Directory.Exists(AppDataPath & "\files") Then
                ' Only files ending in .dat or .csv are listed, in any letter case; for example,
                ' RUN1.DAT is included and notes.txt is not.
                flDiag.DataSource = Directory.EnumerateFiles(AppDataPath & "\files", "*.*", SearchOption.TopDirectoryOnly).Where(Function(f) f.EndsWith(".dat", StringComparison.OrdinalIgnoreCase) OrElse f.EndsWith(".csv", StringComparison.OrdinalIgnoreCase)).ToList()
            End If


            chkScaleResults.Checked = frmFMRSettings.ScaleResults
            txtHeadCapacitance.Text = Math.Abs(frmFMRSettings.HeadCapacitance)
            cmbScaleResults.SelectedIndex = frmFMRSettings.ScaleResultsType
            txtDefACGain.Text = frmFMRSettings.DefACGain
            txtFineScanRange.Text = frmFMRSettings.FineScanRangeMhz
            chkRescan.Checked = frmFMRSettings.FineScanPeak


            CmbYUnits.Text = frmFMRSettings.AmpUnit

            If frmFMRSettings.subtractbiasoff = False Then
                cmbSubractBOffOption.SelectedIndex = 2
            Else
                If frmFMRSettings.subtractbiasoff And frmFMRSettings.SubtractOffset Then
                    cmbSubractBOffOption.SelectedIndex = 1
                Else
                    cmbSubractBOffOption.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "ReShowFormSettings")
        End Try

    End Sub

    Private Sub txtDefACGain_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDefACGain.Leave
        Try
            ' Single.Parse uses the current culture and throws on empty or non-numeric text; the
            ' Catch reports it and the old gain is kept.
            frmFMRSettings.DefACGain = Single.Parse(txtDefACGain.Text)
            ' The new gain is written to the analyzer hardware only when one is present; otherwise
            ' it is only stored in the settings.
            If SAPresent Then
                SA.FMRHDW.ACGaindB = frmFMRSettings.DefACGain
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtDefACGain")
        End Try

    End Sub
	
	Private Sub txtDf_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDf.Leave
        ' Int16.Parse accepts only whole numbers from -32768 to 32767, so "1.5" throws; the Catch
        ' reports it and the old step is kept.
        Try
            frmFMRSettings.DerivDF = Int16.Parse(txtDf.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtDf")
        End Try
    End Sub
	
	Private Sub txtfc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfc.Leave
        Try
            ' Single.Parse follows the current culture, so the decimal separator the user types
            ' must match it. On failure the Catch reports the error and FC keeps its old value.
            frmFMRSettings.FC = Single.Parse(txtfc.Text)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFC")
        End Try
    End Sub
	
	Private Sub txtFineScanRange_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFineScanRange.Leave
        Try
            ' A parse failure is reported and the previous fine-scan range stays in the settings.
            frmFMRSettings.FineScanRangeMhz = Single.Parse(txtFineScanRange.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFineScanRange")
        End Try
    End Sub
	
	Private Sub txtFL_leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFL.Leave
        Try
            frmFMRSettings.Fl = Single.Parse(txtFL.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFL")
        End Try
    End Sub
	
	Private Sub txtfs_leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfs.Leave
        Try

            ' Val never throws on bad text. It reads leading digits with "." as the decimal point,
            ' so "12abc" gives 12 and "abc" gives 0, and that value is stored.
            frmFMRSettings.fs = Val(txtfs.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtFs")
        End Try
    End Sub
	
	Private Sub txtGaussSigma_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtGaussSigma.Leave
		Try

            ' Val is used for the range test, so non-numeric text reads as 0 and is rejected. The
            ' bounds are inclusive, so 3 and 100 are both accepted.
            If Val(txtGaussSigma.Text) < 3 Or Val(txtGaussSigma.Text) > 100 Then
                MyMesgBox("The entered value is out of range. [3..100]", MsgBoxStyle.OkOnly, "FMRApp")
                ' On rejection the old sigma is kept and the out-of-range text stays in the box.
                Exit Sub
            End If
            frmFMRSettings.GaussSigma = Single.Parse(txtGaussSigma.Text)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtGaussSigma")
        End Try

    End Sub
	
	Private Sub txtHeadCapacitance_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHeadCapacitance.Leave
        Try
            ' The parsed value is stored as typed, so the shown magnitude, not the original sign,
            ' is what gets stored.
            frmFMRSettings.HeadCapacitance = Single.Parse(txtHeadCapacitance.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtHeadCapacitance")
        End Try

    End Sub
	
	Private Sub txtMedianFilter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMedianFilter.Leave
        ' Int32.Parse accepts whole numbers only, so "3.0" throws.
        frmFMRSettings.MedianFilter = Int32.Parse(txtMedianFilter.Text)
    End Sub
	
	Private Sub txtMinPeakArea_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinPeakArea.Leave
        Try
            ' The minimum peak area is parsed as a Single using the current culture. Bad text is
            ' reported and the old value is kept.
            frmFMRSettings.minPeakArea = Single.Parse(txtMinPeakArea.Text)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtMinPeakArea")
        End Try
    End Sub
	
	Private Sub txtorder_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtorder.Leave
        Try
            ' Order must be a whole number. Text such as "4.5" throws, is reported, and leaves the
            ' old order in place.
            frmFMRSettings.Order = Int32.Parse(txtorder.Text)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtOrder")
        End Try
    End Sub
	
	Private Sub txtripple_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtripple.Leave
        Try
            ' As with fs, Val turns bad text into 0 instead of throwing, so the Catch never sees a
            ' parse failure here.
            frmFMRSettings.Ripple = Val(txtripple.Text)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "txtRipple")
        End Try
    End Sub
End Class
