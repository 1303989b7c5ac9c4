<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilter
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As ToolTip
    Public WithEvents cmbSubractBOffOption As ComboBox
    Public WithEvents cmbScaleResults As ComboBox
    Public WithEvents txtHeadCapacitance As TextBox
    Public WithEvents chkScaleResults As CheckBox
    Public WithEvents _cmdAddFiltered_3 As Button
    Public WithEvents _cmdAddFiltered_2 As Button
    Public WithEvents cmbShowOption As ComboBox
    Public WithEvents Command2 As Button
    Public WithEvents Command1 As Button
    Public WithEvents chkAutoCalibrate As CheckBox
    Public WithEvents Check6 As CheckBox
    Public WithEvents txtGaussSigma As TextBox
    Public WithEvents cmbFilterType As ComboBox
    Public WithEvents txtMedianFilter As TextBox
    Public WithEvents txtDf As TextBox
    Public WithEvents chkGaussFilter As CheckBox
    Public WithEvents txtMinPeakArea As TextBox
    Public WithEvents txtDefACGain As TextBox
    Public WithEvents CmbYUnits As ComboBox
    Public WithEvents chkRescan As CheckBox
    Public WithEvents txtFineScanRange As TextBox
    Public WithEvents CmbSpectrumSettingsToShow As ComboBox
    Public WithEvents Label4 As Label
    Public WithEvents lblCapShowOption As Label
    Public WithEvents Label11 As Label
    Public WithEvents lblCapMedianFilter As Label
    Public WithEvents lblCapMinPeakArea As Label
    Public WithEvents lblCapDefACGain As Label
    Public WithEvents LblShowAmpUnit As Label
    Public WithEvents lblCapDf As Label
    Public WithEvents Label3 As Label
    Public WithEvents FrmSettings As GroupBox
    Public WithEvents txtHeadCapacitance1 As TextBox
    Public WithEvents _OptScaleResults1_1 As RadioButton
    Public WithEvents _OptScaleResults1_0 As RadioButton
    Public WithEvents chkScaleResults1 As CheckBox
    Public WithEvents FrmScaleResults1 As GroupBox
    Public WithEvents ChkSaveRawSpectrum As CheckBox
    Public WithEvents CmbSpectrumAnalyzerToUse As ComboBox
    Public WithEvents LblHardwareUsed As Label
    Public WithEvents FrmSpectrumToUse As GroupBox
    Public WithEvents chkSubtractBiasoff1 As CheckBox
    Public WithEvents txtFineScanRange1 As TextBox
    Public WithEvents chkRescan1 As CheckBox
    Public WithEvents ChkSubtractOffset1 As CheckBox
    Public WithEvents CmbYUnits1 As ComboBox
    Public WithEvents txtDefACGain1 As TextBox
    Public WithEvents txtMinPeakArea1 As TextBox
    Public WithEvents chkGaussFilter1 As CheckBox
    Public WithEvents txtDf1 As TextBox
    Public WithEvents txtMedianFilter1 As TextBox
    Public WithEvents cmbFilterType1 As ComboBox
    Public WithEvents txtFL As TextBox
    Public WithEvents cmbWindType As ComboBox
    Public WithEvents txtorder As TextBox
    Public WithEvents txtripple As TextBox
    Public WithEvents txtfc As TextBox
    Public WithEvents txtfs As TextBox
    Public WithEvents lblFreqL As Label
    Public WithEvents Label5 As Label
    Public WithEvents lblOrder As Label
    Public WithEvents lblRipple As Label
    Public WithEvents lblFreqH As Label
    Public WithEvents Label1 As Label
    Public WithEvents fmeFilterDetail As GroupBox
    Public WithEvents txtGaussSigma1 As TextBox
    Public WithEvents flDiag As ListBox
    Public WithEvents chkShowAll As CheckBox
    Public WithEvents chkAutoCalibrate1 As CheckBox
    Public WithEvents cmdSaveSettings As Button
    Public WithEvents cmdReset As Button
    Public WithEvents cmbShowOption1 As ComboBox
    Public WithEvents _cmdAddFiltered_1 As Button
    Public WithEvents _cmdAddFiltered_0 As Button
    Public WithEvents Label2 As Label
    Public WithEvents lblCapDf1 As Label
    Public WithEvents LblShowAmpUnit1 As Label
    Public WithEvents lblCapDefACGain1 As Label
    Public WithEvents lblCapMinPeakArea1 As Label
    Public WithEvents lblCapMedianFilter1 As Label
    Public WithEvents Label6 As Label
    Public WithEvents lblCapShowOption1 As Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFilter))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrmSettings = New System.Windows.Forms.GroupBox
        Me.cmbSubractBOffOption = New System.Windows.Forms.ComboBox
        Me.cmbScaleResults = New System.Windows.Forms.ComboBox
        Me.txtHeadCapacitance = New System.Windows.Forms.TextBox
        Me.chkScaleResults = New System.Windows.Forms.CheckBox
        Me._cmdAddFiltered_3 = New System.Windows.Forms.Button
        Me._cmdAddFiltered_2 = New System.Windows.Forms.Button
        Me.cmbShowOption = New System.Windows.Forms.ComboBox
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.chkAutoCalibrate = New System.Windows.Forms.CheckBox
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.txtGaussSigma = New System.Windows.Forms.TextBox
        Me.cmbFilterType = New System.Windows.Forms.ComboBox
        Me.txtMedianFilter = New System.Windows.Forms.TextBox
        Me.txtDf = New System.Windows.Forms.TextBox
        Me.chkGaussFilter = New System.Windows.Forms.CheckBox
        Me.txtMinPeakArea = New System.Windows.Forms.TextBox
        Me.txtDefACGain = New System.Windows.Forms.TextBox
        Me.CmbYUnits = New System.Windows.Forms.ComboBox
        Me.chkRescan = New System.Windows.Forms.CheckBox
        Me.txtFineScanRange = New System.Windows.Forms.TextBox
        Me.CmbSpectrumSettingsToShow = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblCapShowOption = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblCapMedianFilter = New System.Windows.Forms.Label
        Me.lblCapMinPeakArea = New System.Windows.Forms.Label
        Me.lblCapDefACGain = New System.Windows.Forms.Label
        Me.LblShowAmpUnit = New System.Windows.Forms.Label
        Me.lblCapDf = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.FrmScaleResults1 = New System.Windows.Forms.GroupBox
        Me.txtHeadCapacitance1 = New System.Windows.Forms.TextBox
        Me._OptScaleResults1_1 = New System.Windows.Forms.RadioButton
        Me._OptScaleResults1_0 = New System.Windows.Forms.RadioButton
        Me.chkScaleResults1 = New System.Windows.Forms.CheckBox
        Me.ChkSaveRawSpectrum = New System.Windows.Forms.CheckBox
        Me.FrmSpectrumToUse = New System.Windows.Forms.GroupBox
        Me.CmbSpectrumAnalyzerToUse = New System.Windows.Forms.ComboBox
        Me.LblHardwareUsed = New System.Windows.Forms.Label
        Me.chkSubtractBiasoff1 = New System.Windows.Forms.CheckBox
        Me.txtFineScanRange1 = New System.Windows.Forms.TextBox
        Me.chkRescan1 = New System.Windows.Forms.CheckBox
        Me.ChkSubtractOffset1 = New System.Windows.Forms.CheckBox
        Me.CmbYUnits1 = New System.Windows.Forms.ComboBox
        Me.txtDefACGain1 = New System.Windows.Forms.TextBox
        Me.txtMinPeakArea1 = New System.Windows.Forms.TextBox
        Me.chkGaussFilter1 = New System.Windows.Forms.CheckBox
        Me.txtDf1 = New System.Windows.Forms.TextBox
        Me.txtMedianFilter1 = New System.Windows.Forms.TextBox
        Me.cmbFilterType1 = New System.Windows.Forms.ComboBox
        Me.fmeFilterDetail = New System.Windows.Forms.GroupBox
        Me.txtFL = New System.Windows.Forms.TextBox
        Me.cmbWindType = New System.Windows.Forms.ComboBox
        Me.txtorder = New System.Windows.Forms.TextBox
        Me.txtripple = New System.Windows.Forms.TextBox
        Me.txtfc = New System.Windows.Forms.TextBox
        Me.txtfs = New System.Windows.Forms.TextBox
        Me.lblFreqL = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblOrder = New System.Windows.Forms.Label
        Me.lblRipple = New System.Windows.Forms.Label
        Me.lblFreqH = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtGaussSigma1 = New System.Windows.Forms.TextBox
        Me.flDiag = New System.Windows.Forms.ListBox
        Me.chkShowAll = New System.Windows.Forms.CheckBox
        Me.chkAutoCalibrate1 = New System.Windows.Forms.CheckBox
        Me.cmdSaveSettings = New System.Windows.Forms.Button
        Me.cmdReset = New System.Windows.Forms.Button
        Me.cmbShowOption1 = New System.Windows.Forms.ComboBox
        Me._cmdAddFiltered_1 = New System.Windows.Forms.Button
        Me._cmdAddFiltered_0 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCapDf1 = New System.Windows.Forms.Label
        Me.LblShowAmpUnit1 = New System.Windows.Forms.Label
        Me.lblCapDefACGain1 = New System.Windows.Forms.Label
        Me.lblCapMinPeakArea1 = New System.Windows.Forms.Label
        Me.lblCapMedianFilter1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblCapShowOption1 = New System.Windows.Forms.Label
        Me.HelpProviderHG = New System.Windows.Forms.HelpProvider
        Me.FrmSettings.SuspendLayout()
        Me.FrmScaleResults1.SuspendLayout()
        Me.FrmSpectrumToUse.SuspendLayout()
        Me.fmeFilterDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmSettings
        '
        Me.FrmSettings.Controls.Add(Me.cmbSubractBOffOption)
        Me.FrmSettings.Controls.Add(Me.cmbScaleResults)
        Me.FrmSettings.Controls.Add(Me.txtHeadCapacitance)
        Me.FrmSettings.Controls.Add(Me.chkScaleResults)
        Me.FrmSettings.Controls.Add(Me._cmdAddFiltered_3)
        Me.FrmSettings.Controls.Add(Me._cmdAddFiltered_2)
        Me.FrmSettings.Controls.Add(Me.cmbShowOption)
        Me.FrmSettings.Controls.Add(Me.Command2)
        Me.FrmSettings.Controls.Add(Me.Command1)
        Me.FrmSettings.Controls.Add(Me.chkAutoCalibrate)
        Me.FrmSettings.Controls.Add(Me.Check6)
        Me.FrmSettings.Controls.Add(Me.txtGaussSigma)
        Me.FrmSettings.Controls.Add(Me.cmbFilterType)
        Me.FrmSettings.Controls.Add(Me.txtMedianFilter)
        Me.FrmSettings.Controls.Add(Me.txtDf)
        Me.FrmSettings.Controls.Add(Me.chkGaussFilter)
        Me.FrmSettings.Controls.Add(Me.txtMinPeakArea)
        Me.FrmSettings.Controls.Add(Me.txtDefACGain)
        Me.FrmSettings.Controls.Add(Me.CmbYUnits)
        Me.FrmSettings.Controls.Add(Me.chkRescan)
        Me.FrmSettings.Controls.Add(Me.txtFineScanRange)
        Me.FrmSettings.Controls.Add(Me.CmbSpectrumSettingsToShow)
        Me.FrmSettings.Controls.Add(Me.Label4)
        Me.FrmSettings.Controls.Add(Me.lblCapShowOption)
        Me.FrmSettings.Controls.Add(Me.Label11)
        Me.FrmSettings.Controls.Add(Me.lblCapMedianFilter)
        Me.FrmSettings.Controls.Add(Me.lblCapMinPeakArea)
        Me.FrmSettings.Controls.Add(Me.lblCapDefACGain)
        Me.FrmSettings.Controls.Add(Me.LblShowAmpUnit)
        Me.FrmSettings.Controls.Add(Me.lblCapDf)
        Me.FrmSettings.Controls.Add(Me.Label3)
        Me.FrmSettings.Location = New System.Drawing.Point(4, 6)
        Me.FrmSettings.Name = "FrmSettings"
        Me.FrmSettings.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmSettings.Size = New System.Drawing.Size(361, 318)
        Me.FrmSettings.TabIndex = 50
        Me.FrmSettings.TabStop = False
        Me.FrmSettings.Text = "Internal Analyzer Settings : "
        '
        'cmbSubractBOffOption
        '
        Me.cmbSubractBOffOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbSubractBOffOption, "frmFilter.htm#Label4")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbSubractBOffOption, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbSubractBOffOption.Items.AddRange(New Object() {"Bias_ON - Bias_OFF + Baseline", "Bias_ON - Bias_OFF", "Bias_ON"})
        Me.cmbSubractBOffOption.Location = New System.Drawing.Point(96, 284)
        Me.cmbSubractBOffOption.Name = "cmbSubractBOffOption"
        Me.HelpProviderHG.SetShowHelp(Me.cmbSubractBOffOption, True)
        Me.cmbSubractBOffOption.Size = New System.Drawing.Size(255, 21)
        Me.cmbSubractBOffOption.TabIndex = 80
        '
        'cmbScaleResults
        '
        Me.cmbScaleResults.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbScaleResults, "frmFilter.htm#cmbScaleResults")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbScaleResults, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbScaleResults.Items.AddRange(New Object() {"Head Capacitance (pF)", "Compensate for MR Res"})
        Me.cmbScaleResults.Location = New System.Drawing.Point(18, 149)
        Me.cmbScaleResults.Name = "cmbScaleResults"
        Me.HelpProviderHG.SetShowHelp(Me.cmbScaleResults, True)
        Me.cmbScaleResults.Size = New System.Drawing.Size(147, 21)
        Me.cmbScaleResults.TabIndex = 79
        '
        'txtHeadCapacitance
        '
        Me.txtHeadCapacitance.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtHeadCapacitance, "frmFilter.htm#txtHeadCapacitance")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtHeadCapacitance, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtHeadCapacitance.Location = New System.Drawing.Point(164, 149)
        Me.txtHeadCapacitance.MaxLength = 0
        Me.txtHeadCapacitance.Name = "txtHeadCapacitance"
        Me.HelpProviderHG.SetShowHelp(Me.txtHeadCapacitance, True)
        Me.txtHeadCapacitance.Size = New System.Drawing.Size(41, 20)
        Me.txtHeadCapacitance.TabIndex = 78
        Me.txtHeadCapacitance.Text = "1"
        Me.txtHeadCapacitance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkScaleResults
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.chkScaleResults, "frmFilter.htm#chkScaleResults")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkScaleResults, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkScaleResults.Location = New System.Drawing.Point(18, 132)
        Me.chkScaleResults.Name = "chkScaleResults"
        Me.HelpProviderHG.SetShowHelp(Me.chkScaleResults, True)
        Me.chkScaleResults.Size = New System.Drawing.Size(177, 16)
        Me.chkScaleResults.TabIndex = 77
        Me.chkScaleResults.Text = "Scale Results based on"
        Me.chkScaleResults.UseVisualStyleBackColor = False
        '
        '_cmdAddFiltered_3
        '
        Me.HelpProviderHG.SetHelpKeyword(Me._cmdAddFiltered_3, "frmFilter.htm#_cmdAddFiltered_3")
        Me.HelpProviderHG.SetHelpNavigator(Me._cmdAddFiltered_3, System.Windows.Forms.HelpNavigator.Topic)
        Me._cmdAddFiltered_3.Location = New System.Drawing.Point(246, 33)
        Me._cmdAddFiltered_3.Name = "_cmdAddFiltered_3"
        Me.HelpProviderHG.SetShowHelp(Me._cmdAddFiltered_3, True)
        Me._cmdAddFiltered_3.Size = New System.Drawing.Size(107, 27)
        Me._cmdAddFiltered_3.TabIndex = 68
        Me._cmdAddFiltered_3.Text = "Add Filtered"
        Me._cmdAddFiltered_3.UseVisualStyleBackColor = True
        '
        '_cmdAddFiltered_2
        '
        Me.HelpProviderHG.SetHelpKeyword(Me._cmdAddFiltered_2, "frmFilter.htm#_cmdAddFiltered_2")
        Me.HelpProviderHG.SetHelpNavigator(Me._cmdAddFiltered_2, System.Windows.Forms.HelpNavigator.Topic)
        Me._cmdAddFiltered_2.Location = New System.Drawing.Point(246, 65)
        Me._cmdAddFiltered_2.Name = "_cmdAddFiltered_2"
        Me.HelpProviderHG.SetShowHelp(Me._cmdAddFiltered_2, True)
        Me._cmdAddFiltered_2.Size = New System.Drawing.Size(107, 27)
        Me._cmdAddFiltered_2.TabIndex = 67
        Me._cmdAddFiltered_2.Text = "Sub Filtered"
        Me._cmdAddFiltered_2.UseVisualStyleBackColor = True
        '
        'cmbShowOption
        '
        Me.cmbShowOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbShowOption, "frmFilter.htm#cmbShowOption")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbShowOption, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbShowOption.Items.AddRange(New Object() {"Raw", "Filtered", "PeakDetect", "PeakDetect2"})
        Me.cmbShowOption.Location = New System.Drawing.Point(96, 63)
        Me.cmbShowOption.Name = "cmbShowOption"
        Me.HelpProviderHG.SetShowHelp(Me.cmbShowOption, True)
        Me.cmbShowOption.Size = New System.Drawing.Size(107, 21)
        Me.cmbShowOption.TabIndex = 66
        '
        'Command2
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.Command2, "frmFilter.htm#Command2")
        Me.HelpProviderHG.SetHelpNavigator(Me.Command2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Command2.Location = New System.Drawing.Point(244, 154)
        Me.Command2.Name = "Command2"
        Me.HelpProviderHG.SetShowHelp(Me.Command2, True)
        Me.Command2.Size = New System.Drawing.Size(107, 25)
        Me.Command2.TabIndex = 65
        Me.Command2.Text = "Reset"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.Command1, "frmFilter.htm#Command1")
        Me.HelpProviderHG.SetHelpNavigator(Me.Command1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Command1.Location = New System.Drawing.Point(244, 180)
        Me.Command1.Name = "Command1"
        Me.HelpProviderHG.SetShowHelp(Me.Command1, True)
        Me.Command1.Size = New System.Drawing.Size(107, 25)
        Me.Command1.TabIndex = 64
        Me.Command1.Text = "Save Settings"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'chkAutoCalibrate
        '
        Me.chkAutoCalibrate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkAutoCalibrate, "frmFilter.htm#chkAutoCalibrate")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkAutoCalibrate, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkAutoCalibrate.Location = New System.Drawing.Point(14, 28)
        Me.chkAutoCalibrate.Name = "chkAutoCalibrate"
        Me.HelpProviderHG.SetShowHelp(Me.chkAutoCalibrate, True)
        Me.chkAutoCalibrate.Size = New System.Drawing.Size(189, 14)
        Me.chkAutoCalibrate.TabIndex = 63
        Me.chkAutoCalibrate.Text = "Frequency Auto Calibration"
        Me.chkAutoCalibrate.UseVisualStyleBackColor = False
        '
        'Check6
        '
        Me.Check6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.Check6, "frmFilter.htm#Check6")
        Me.HelpProviderHG.SetHelpNavigator(Me.Check6, System.Windows.Forms.HelpNavigator.Topic)
        Me.Check6.Location = New System.Drawing.Point(252, 95)
        Me.Check6.Name = "Check6"
        Me.HelpProviderHG.SetShowHelp(Me.Check6, True)
        Me.Check6.Size = New System.Drawing.Size(99, 18)
        Me.Check6.TabIndex = 62
        Me.Check6.Text = "Show All Curves"
        Me.Check6.UseVisualStyleBackColor = False
        '
        'txtGaussSigma
        '
        Me.txtGaussSigma.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtGaussSigma, "frmFilter.htm#txtGaussSigma")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtGaussSigma, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtGaussSigma.Location = New System.Drawing.Point(162, 44)
        Me.txtGaussSigma.MaxLength = 0
        Me.txtGaussSigma.Name = "txtGaussSigma"
        Me.HelpProviderHG.SetShowHelp(Me.txtGaussSigma, True)
        Me.txtGaussSigma.Size = New System.Drawing.Size(41, 20)
        Me.txtGaussSigma.TabIndex = 61
        Me.txtGaussSigma.Text = "100"
        Me.txtGaussSigma.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbFilterType
        '
        Me.cmbFilterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterType.Enabled = False
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbFilterType, "frmFilter.htm#cmbFilterType")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbFilterType, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbFilterType.Items.AddRange(New Object() {"Median", "Chebyshev Low Pass", "Lin Phase Low Pass", "Lin Phase Stop Band", "Inv FFT"})
        Me.cmbFilterType.Location = New System.Drawing.Point(98, 217)
        Me.cmbFilterType.Name = "cmbFilterType"
        Me.HelpProviderHG.SetShowHelp(Me.cmbFilterType, True)
        Me.cmbFilterType.Size = New System.Drawing.Size(107, 21)
        Me.cmbFilterType.TabIndex = 60
        Me.cmbFilterType.Visible = False
        '
        'txtMedianFilter
        '
        Me.txtMedianFilter.AcceptsReturn = True
        Me.txtMedianFilter.Enabled = False
        Me.HelpProviderHG.SetHelpKeyword(Me.txtMedianFilter, "frmFilter.htm#txtMedianFilter")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtMedianFilter, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMedianFilter.Location = New System.Drawing.Point(138, 199)
        Me.txtMedianFilter.MaxLength = 0
        Me.txtMedianFilter.Name = "txtMedianFilter"
        Me.HelpProviderHG.SetShowHelp(Me.txtMedianFilter, True)
        Me.txtMedianFilter.Size = New System.Drawing.Size(67, 20)
        Me.txtMedianFilter.TabIndex = 59
        Me.txtMedianFilter.Text = "1"
        Me.txtMedianFilter.Visible = False
        '
        'txtDf
        '
        Me.txtDf.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtDf, "frmFilter.htm#lblCapDf")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtDf, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtDf.Location = New System.Drawing.Point(136, 84)
        Me.txtDf.MaxLength = 0
        Me.txtDf.Name = "txtDf"
        Me.HelpProviderHG.SetShowHelp(Me.txtDf, True)
        Me.txtDf.Size = New System.Drawing.Size(67, 20)
        Me.txtDf.TabIndex = 58
        Me.txtDf.Text = "1"
        '
        'chkGaussFilter
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.chkGaussFilter, "frmFilter.htm#chkGaussFilter")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkGaussFilter, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkGaussFilter.Location = New System.Drawing.Point(16, 46)
        Me.chkGaussFilter.Name = "chkGaussFilter"
        Me.HelpProviderHG.SetShowHelp(Me.chkGaussFilter, True)
        Me.chkGaussFilter.Size = New System.Drawing.Size(135, 14)
        Me.chkGaussFilter.TabIndex = 57
        Me.chkGaussFilter.Text = "Gauss Filter (Mhz)"
        Me.chkGaussFilter.UseVisualStyleBackColor = False
        '
        'txtMinPeakArea
        '
        Me.txtMinPeakArea.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtMinPeakArea, "frmFilter.htm#lblCapMinPeakArea")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtMinPeakArea, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMinPeakArea.Location = New System.Drawing.Point(166, 238)
        Me.txtMinPeakArea.MaxLength = 0
        Me.txtMinPeakArea.Name = "txtMinPeakArea"
        Me.HelpProviderHG.SetShowHelp(Me.txtMinPeakArea, True)
        Me.txtMinPeakArea.Size = New System.Drawing.Size(41, 20)
        Me.txtMinPeakArea.TabIndex = 56
        Me.txtMinPeakArea.Text = "50"
        Me.txtMinPeakArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDefACGain
        '
        Me.txtDefACGain.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtDefACGain, "frmFilter.htm#lblCapDefACGain")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtDefACGain, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtDefACGain.Location = New System.Drawing.Point(136, 104)
        Me.txtDefACGain.MaxLength = 0
        Me.txtDefACGain.Name = "txtDefACGain"
        Me.HelpProviderHG.SetShowHelp(Me.txtDefACGain, True)
        Me.txtDefACGain.Size = New System.Drawing.Size(67, 20)
        Me.txtDefACGain.TabIndex = 55
        Me.txtDefACGain.Text = "0"
        '
        'CmbYUnits
        '
        Me.CmbYUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.CmbYUnits, "frmFilter.htm#LblShowAmpUnit")
        Me.HelpProviderHG.SetHelpNavigator(Me.CmbYUnits, System.Windows.Forms.HelpNavigator.Topic)
        Me.CmbYUnits.Items.AddRange(New Object() {"dB", "nV", "nV^2"})
        Me.CmbYUnits.Location = New System.Drawing.Point(96, 262)
        Me.CmbYUnits.Name = "CmbYUnits"
        Me.HelpProviderHG.SetShowHelp(Me.CmbYUnits, True)
        Me.CmbYUnits.Size = New System.Drawing.Size(107, 21)
        Me.CmbYUnits.TabIndex = 54
        '
        'chkRescan
        '
        Me.chkRescan.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkRescan, "frmFilter.htm#chkRescan")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkRescan, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkRescan.Location = New System.Drawing.Point(252, 228)
        Me.chkRescan.Name = "chkRescan"
        Me.HelpProviderHG.SetShowHelp(Me.chkRescan, True)
        Me.chkRescan.Size = New System.Drawing.Size(99, 18)
        Me.chkRescan.TabIndex = 53
        Me.chkRescan.Text = "Rescan Peak"
        Me.chkRescan.UseVisualStyleBackColor = False
        '
        'txtFineScanRange
        '
        Me.txtFineScanRange.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtFineScanRange, "frmFilter.htm#txtFineScanRange")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtFineScanRange, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtFineScanRange.Location = New System.Drawing.Point(312, 245)
        Me.txtFineScanRange.MaxLength = 0
        Me.txtFineScanRange.Name = "txtFineScanRange"
        Me.HelpProviderHG.SetShowHelp(Me.txtFineScanRange, True)
        Me.txtFineScanRange.Size = New System.Drawing.Size(39, 20)
        Me.txtFineScanRange.TabIndex = 52
        Me.txtFineScanRange.Text = "200"
        '
        'CmbSpectrumSettingsToShow
        '
        Me.CmbSpectrumSettingsToShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.CmbSpectrumSettingsToShow, "frmFilter.htm#CmbSpectrumSettingsToShow")
        Me.HelpProviderHG.SetHelpNavigator(Me.CmbSpectrumSettingsToShow, System.Windows.Forms.HelpNavigator.Topic)
        Me.CmbSpectrumSettingsToShow.Items.AddRange(New Object() {"Internal Analyzer", "External Analyzer"})
        Me.CmbSpectrumSettingsToShow.Location = New System.Drawing.Point(146, 0)
        Me.CmbSpectrumSettingsToShow.Name = "CmbSpectrumSettingsToShow"
        Me.HelpProviderHG.SetShowHelp(Me.CmbSpectrumSettingsToShow, True)
        Me.CmbSpectrumSettingsToShow.Size = New System.Drawing.Size(205, 21)
        Me.CmbSpectrumSettingsToShow.TabIndex = 51
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 288)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 81
        Me.Label4.Text = "Amplitude option"
        '
        'lblCapShowOption
        '
        Me.lblCapShowOption.AutoSize = True
        Me.lblCapShowOption.Location = New System.Drawing.Point(14, 67)
        Me.lblCapShowOption.Name = "lblCapShowOption"
        Me.lblCapShowOption.Size = New System.Drawing.Size(68, 13)
        Me.lblCapShowOption.TabIndex = 76
        Me.lblCapShowOption.Text = "Show Option"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 221)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 75
        Me.Label11.Text = "Filter Type"
        Me.Label11.Visible = False
        '
        'lblCapMedianFilter
        '
        Me.lblCapMedianFilter.AutoSize = True
        Me.lblCapMedianFilter.Enabled = False
        Me.lblCapMedianFilter.Location = New System.Drawing.Point(16, 201)
        Me.lblCapMedianFilter.Name = "lblCapMedianFilter"
        Me.lblCapMedianFilter.Size = New System.Drawing.Size(123, 13)
        Me.lblCapMedianFilter.TabIndex = 74
        Me.lblCapMedianFilter.Text = "Median Filter Kernel (+/-)"
        Me.lblCapMedianFilter.Visible = False
        '
        'lblCapMinPeakArea
        '
        Me.lblCapMinPeakArea.AutoSize = True
        Me.lblCapMinPeakArea.Location = New System.Drawing.Point(16, 241)
        Me.lblCapMinPeakArea.Name = "lblCapMinPeakArea"
        Me.lblCapMinPeakArea.Size = New System.Drawing.Size(137, 13)
        Me.lblCapMinPeakArea.TabIndex = 73
        Me.lblCapMinPeakArea.Text = "Min Peak Weight (nV*MHz)"
        '
        'lblCapDefACGain
        '
        Me.lblCapDefACGain.AutoSize = True
        Me.lblCapDefACGain.Location = New System.Drawing.Point(16, 106)
        Me.lblCapDefACGain.Name = "lblCapDefACGain"
        Me.lblCapDefACGain.Size = New System.Drawing.Size(105, 13)
        Me.lblCapDefACGain.TabIndex = 72
        Me.lblCapDefACGain.Text = "Default AC Gain (dB)"
        '
        'LblShowAmpUnit
        '
        Me.LblShowAmpUnit.Location = New System.Drawing.Point(16, 266)
        Me.LblShowAmpUnit.Name = "LblShowAmpUnit"
        Me.LblShowAmpUnit.Size = New System.Drawing.Size(101, 18)
        Me.LblShowAmpUnit.TabIndex = 71
        Me.LblShowAmpUnit.Text = "Show Amp-Unit:"
        '
        'lblCapDf
        '
        Me.lblCapDf.AutoSize = True
        Me.lblCapDf.Location = New System.Drawing.Point(14, 87)
        Me.lblCapDf.Name = "lblCapDf"
        Me.lblCapDf.Size = New System.Drawing.Size(122, 13)
        Me.lblCapDf.TabIndex = 70
        Me.lblCapDf.Text = "Peak Detect Freq (MHz)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(260, 247)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 69
        Me.Label3.Text = "+/- MHz"
        '
        'FrmScaleResults1
        '
        Me.FrmScaleResults1.Controls.Add(Me.txtHeadCapacitance1)
        Me.FrmScaleResults1.Controls.Add(Me._OptScaleResults1_1)
        Me.FrmScaleResults1.Controls.Add(Me._OptScaleResults1_0)
        Me.FrmScaleResults1.Controls.Add(Me.chkScaleResults1)
        Me.FrmScaleResults1.Location = New System.Drawing.Point(22, 123)
        Me.FrmScaleResults1.Name = "FrmScaleResults1"
        Me.FrmScaleResults1.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmScaleResults1.Size = New System.Drawing.Size(199, 64)
        Me.FrmScaleResults1.TabIndex = 45
        Me.FrmScaleResults1.TabStop = False
        Me.FrmScaleResults1.Text = "     Scale Results"
        '
        'txtHeadCapacitance1
        '
        Me.txtHeadCapacitance1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtHeadCapacitance1, "frmFilter.htm#txtHeadCapacitance1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtHeadCapacitance1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtHeadCapacitance1.Location = New System.Drawing.Point(144, 17)
        Me.txtHeadCapacitance1.MaxLength = 0
        Me.txtHeadCapacitance1.Name = "txtHeadCapacitance1"
        Me.HelpProviderHG.SetShowHelp(Me.txtHeadCapacitance1, True)
        Me.txtHeadCapacitance1.Size = New System.Drawing.Size(41, 20)
        Me.txtHeadCapacitance1.TabIndex = 49
        Me.txtHeadCapacitance1.Text = "1"
        Me.txtHeadCapacitance1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_OptScaleResults1_1
        '
        Me.HelpProviderHG.SetHelpKeyword(Me._OptScaleResults1_1, "frmFilter.htm#_OptScaleResults1_1")
        Me.HelpProviderHG.SetHelpNavigator(Me._OptScaleResults1_1, System.Windows.Forms.HelpNavigator.Topic)
        Me._OptScaleResults1_1.Location = New System.Drawing.Point(8, 45)
        Me._OptScaleResults1_1.Name = "_OptScaleResults1_1"
        Me.HelpProviderHG.SetShowHelp(Me._OptScaleResults1_1, True)
        Me._OptScaleResults1_1.Size = New System.Drawing.Size(175, 16)
        Me._OptScaleResults1_1.TabIndex = 48
        Me._OptScaleResults1_1.Text = "Compensate For MR Resistance"
        Me._OptScaleResults1_1.UseVisualStyleBackColor = False
        '
        '_OptScaleResults1_0
        '
        Me._OptScaleResults1_0.Checked = True
        Me.HelpProviderHG.SetHelpKeyword(Me._OptScaleResults1_0, "frmFilter.htm#_OptScaleResults1_0")
        Me.HelpProviderHG.SetHelpNavigator(Me._OptScaleResults1_0, System.Windows.Forms.HelpNavigator.Topic)
        Me._OptScaleResults1_0.Location = New System.Drawing.Point(8, 20)
        Me._OptScaleResults1_0.Name = "_OptScaleResults1_0"
        Me.HelpProviderHG.SetShowHelp(Me._OptScaleResults1_0, True)
        Me._OptScaleResults1_0.Size = New System.Drawing.Size(133, 16)
        Me._OptScaleResults1_0.TabIndex = 47
        Me._OptScaleResults1_0.TabStop = True
        Me._OptScaleResults1_0.Text = "Head Capacitance (pF)"
        Me._OptScaleResults1_0.UseVisualStyleBackColor = False
        '
        'chkScaleResults1
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.chkScaleResults1, "frmFilter.htm#chkScaleResults1")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkScaleResults1, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkScaleResults1.Location = New System.Drawing.Point(4, 2)
        Me.chkScaleResults1.Name = "chkScaleResults1"
        Me.HelpProviderHG.SetShowHelp(Me.chkScaleResults1, True)
        Me.chkScaleResults1.Size = New System.Drawing.Size(17, 10)
        Me.chkScaleResults1.TabIndex = 46
        Me.chkScaleResults1.UseVisualStyleBackColor = False
        '
        'ChkSaveRawSpectrum
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.ChkSaveRawSpectrum, "frmFilter.htm#ChkSaveRawSpectrum")
        Me.HelpProviderHG.SetHelpNavigator(Me.ChkSaveRawSpectrum, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChkSaveRawSpectrum.Location = New System.Drawing.Point(390, 290)
        Me.ChkSaveRawSpectrum.Name = "ChkSaveRawSpectrum"
        Me.HelpProviderHG.SetShowHelp(Me.ChkSaveRawSpectrum, True)
        Me.ChkSaveRawSpectrum.Size = New System.Drawing.Size(217, 12)
        Me.ChkSaveRawSpectrum.TabIndex = 44
        Me.ChkSaveRawSpectrum.Text = "Append Raw Spectrum to Data Logs"
        Me.ChkSaveRawSpectrum.UseVisualStyleBackColor = False
        Me.ChkSaveRawSpectrum.Visible = False
        '
        'FrmSpectrumToUse
        '
        Me.FrmSpectrumToUse.Controls.Add(Me.CmbSpectrumAnalyzerToUse)
        Me.FrmSpectrumToUse.Controls.Add(Me.LblHardwareUsed)
        Me.FrmSpectrumToUse.Location = New System.Drawing.Point(4, 327)
        Me.FrmSpectrumToUse.Name = "FrmSpectrumToUse"
        Me.FrmSpectrumToUse.Padding = New System.Windows.Forms.Padding(0)
        Me.FrmSpectrumToUse.Size = New System.Drawing.Size(361, 49)
        Me.FrmSpectrumToUse.TabIndex = 41
        Me.FrmSpectrumToUse.TabStop = False
        Me.FrmSpectrumToUse.Text = "Hardware To Use"
        '
        'CmbSpectrumAnalyzerToUse
        '
        Me.CmbSpectrumAnalyzerToUse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.CmbSpectrumAnalyzerToUse, "frmFilter.htm#LblHardwareUsed")
        Me.HelpProviderHG.SetHelpNavigator(Me.CmbSpectrumAnalyzerToUse, System.Windows.Forms.HelpNavigator.Topic)
        Me.CmbSpectrumAnalyzerToUse.Items.AddRange(New Object() {"Internal Analyzer", "External Analyzer"})
        Me.CmbSpectrumAnalyzerToUse.Location = New System.Drawing.Point(142, 21)
        Me.CmbSpectrumAnalyzerToUse.Name = "CmbSpectrumAnalyzerToUse"
        Me.HelpProviderHG.SetShowHelp(Me.CmbSpectrumAnalyzerToUse, True)
        Me.CmbSpectrumAnalyzerToUse.Size = New System.Drawing.Size(181, 21)
        Me.CmbSpectrumAnalyzerToUse.TabIndex = 43
        '
        'LblHardwareUsed
        '
        Me.LblHardwareUsed.Location = New System.Drawing.Point(6, 25)
        Me.LblHardwareUsed.Name = "LblHardwareUsed"
        Me.LblHardwareUsed.Size = New System.Drawing.Size(137, 19)
        Me.LblHardwareUsed.TabIndex = 42
        Me.LblHardwareUsed.Text = "Spectrum Analyzer To Use :"
        '
        'chkSubtractBiasoff1
        '
        Me.chkSubtractBiasoff1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkSubtractBiasoff1, "frmFilter.htm#chkSubtractBiasoff1")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkSubtractBiasoff1, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkSubtractBiasoff1.Location = New System.Drawing.Point(28, 293)
        Me.chkSubtractBiasoff1.Name = "chkSubtractBiasoff1"
        Me.HelpProviderHG.SetShowHelp(Me.chkSubtractBiasoff1, True)
        Me.chkSubtractBiasoff1.Size = New System.Drawing.Size(183, 12)
        Me.chkSubtractBiasoff1.TabIndex = 40
        Me.chkSubtractBiasoff1.Text = "Subtract Bias OFF (recomended)"
        Me.chkSubtractBiasoff1.UseVisualStyleBackColor = False
        '
        'txtFineScanRange1
        '
        Me.txtFineScanRange1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtFineScanRange1, "frmFilter.htm#txtFineScanRange1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtFineScanRange1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtFineScanRange1.Location = New System.Drawing.Point(320, 240)
        Me.txtFineScanRange1.MaxLength = 0
        Me.txtFineScanRange1.Name = "txtFineScanRange1"
        Me.HelpProviderHG.SetShowHelp(Me.txtFineScanRange1, True)
        Me.txtFineScanRange1.Size = New System.Drawing.Size(39, 20)
        Me.txtFineScanRange1.TabIndex = 38
        Me.txtFineScanRange1.Text = "200"
        '
        'chkRescan1
        '
        Me.chkRescan1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkRescan1, "frmFilter.htm#chkRescan1")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkRescan1, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkRescan1.Location = New System.Drawing.Point(260, 223)
        Me.chkRescan1.Name = "chkRescan1"
        Me.HelpProviderHG.SetShowHelp(Me.chkRescan1, True)
        Me.chkRescan1.Size = New System.Drawing.Size(99, 18)
        Me.chkRescan1.TabIndex = 37
        Me.chkRescan1.Text = "Rescan Peak"
        Me.chkRescan1.UseVisualStyleBackColor = False
        '
        'ChkSubtractOffset1
        '
        Me.ChkSubtractOffset1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.ChkSubtractOffset1, "frmFilter.htm#ChkSubtractOffset1")
        Me.HelpProviderHG.SetHelpNavigator(Me.ChkSubtractOffset1, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChkSubtractOffset1.Location = New System.Drawing.Point(28, 279)
        Me.ChkSubtractOffset1.Name = "ChkSubtractOffset1"
        Me.HelpProviderHG.SetShowHelp(Me.ChkSubtractOffset1, True)
        Me.ChkSubtractOffset1.Size = New System.Drawing.Size(183, 12)
        Me.ChkSubtractOffset1.TabIndex = 36
        Me.ChkSubtractOffset1.Text = "Subtract System Noise (not recom)"
        Me.ChkSubtractOffset1.UseVisualStyleBackColor = False
        '
        'CmbYUnits1
        '
        Me.CmbYUnits1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.CmbYUnits1, "frmFilter.htm#CmbYUnits1")
        Me.HelpProviderHG.SetHelpNavigator(Me.CmbYUnits1, System.Windows.Forms.HelpNavigator.Topic)
        Me.CmbYUnits1.Items.AddRange(New Object() {"dB", "nV", "nV^2"})
        Me.CmbYUnits1.Location = New System.Drawing.Point(104, 256)
        Me.CmbYUnits1.Name = "CmbYUnits1"
        Me.HelpProviderHG.SetShowHelp(Me.CmbYUnits1, True)
        Me.CmbYUnits1.Size = New System.Drawing.Size(107, 21)
        Me.CmbYUnits1.TabIndex = 34
        '
        'txtDefACGain1
        '
        Me.txtDefACGain1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtDefACGain1, "frmFilter.htm#txtDefACGain1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtDefACGain1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtDefACGain1.Location = New System.Drawing.Point(144, 98)
        Me.txtDefACGain1.MaxLength = 0
        Me.txtDefACGain1.Name = "txtDefACGain1"
        Me.HelpProviderHG.SetShowHelp(Me.txtDefACGain1, True)
        Me.txtDefACGain1.Size = New System.Drawing.Size(67, 20)
        Me.txtDefACGain1.TabIndex = 32
        Me.txtDefACGain1.Text = "0"
        '
        'txtMinPeakArea1
        '
        Me.txtMinPeakArea1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtMinPeakArea1, "frmFilter.htm#txtMinPeakArea1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtMinPeakArea1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMinPeakArea1.Location = New System.Drawing.Point(174, 232)
        Me.txtMinPeakArea1.MaxLength = 0
        Me.txtMinPeakArea1.Name = "txtMinPeakArea1"
        Me.HelpProviderHG.SetShowHelp(Me.txtMinPeakArea1, True)
        Me.txtMinPeakArea1.Size = New System.Drawing.Size(41, 20)
        Me.txtMinPeakArea1.TabIndex = 30
        Me.txtMinPeakArea1.Text = "50"
        Me.txtMinPeakArea1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkGaussFilter1
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.chkGaussFilter1, "frmFilter.htm#chkGaussFilter1")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkGaussFilter1, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkGaussFilter1.Location = New System.Drawing.Point(24, 41)
        Me.chkGaussFilter1.Name = "chkGaussFilter1"
        Me.HelpProviderHG.SetShowHelp(Me.chkGaussFilter1, True)
        Me.chkGaussFilter1.Size = New System.Drawing.Size(135, 14)
        Me.chkGaussFilter1.TabIndex = 29
        Me.chkGaussFilter1.Text = "Gauss Filter (Mhz)"
        Me.chkGaussFilter1.UseVisualStyleBackColor = False
        '
        'txtDf1
        '
        Me.txtDf1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtDf1, "frmFilter.htm#txtDf1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtDf1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtDf1.Location = New System.Drawing.Point(144, 79)
        Me.txtDf1.MaxLength = 0
        Me.txtDf1.Name = "txtDf1"
        Me.HelpProviderHG.SetShowHelp(Me.txtDf1, True)
        Me.txtDf1.Size = New System.Drawing.Size(67, 20)
        Me.txtDf1.TabIndex = 27
        Me.txtDf1.Text = "1"
        '
        'txtMedianFilter1
        '
        Me.txtMedianFilter1.AcceptsReturn = True
        Me.txtMedianFilter1.Enabled = False
        Me.HelpProviderHG.SetHelpKeyword(Me.txtMedianFilter1, "frmFilter.htm#txtMedianFilter1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtMedianFilter1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMedianFilter1.Location = New System.Drawing.Point(146, 193)
        Me.txtMedianFilter1.MaxLength = 0
        Me.txtMedianFilter1.Name = "txtMedianFilter1"
        Me.HelpProviderHG.SetShowHelp(Me.txtMedianFilter1, True)
        Me.txtMedianFilter1.Size = New System.Drawing.Size(67, 20)
        Me.txtMedianFilter1.TabIndex = 25
        Me.txtMedianFilter1.Text = "1"
        Me.txtMedianFilter1.Visible = False
        '
        'cmbFilterType1
        '
        Me.cmbFilterType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterType1.Enabled = False
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbFilterType1, "frmFilter.htm#cmbFilterType1")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbFilterType1, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbFilterType1.Items.AddRange(New Object() {"Median", "Chebyshev Low Pass", "Lin Phase Low Pass", "Lin Phase Stop Band", "Inv FFT"})
        Me.cmbFilterType1.Location = New System.Drawing.Point(106, 212)
        Me.cmbFilterType1.Name = "cmbFilterType1"
        Me.HelpProviderHG.SetShowHelp(Me.cmbFilterType1, True)
        Me.cmbFilterType1.Size = New System.Drawing.Size(107, 21)
        Me.cmbFilterType1.TabIndex = 23
        Me.cmbFilterType1.Visible = False
        '
        'fmeFilterDetail
        '
        Me.fmeFilterDetail.Controls.Add(Me.txtFL)
        Me.fmeFilterDetail.Controls.Add(Me.cmbWindType)
        Me.fmeFilterDetail.Controls.Add(Me.txtorder)
        Me.fmeFilterDetail.Controls.Add(Me.txtripple)
        Me.fmeFilterDetail.Controls.Add(Me.txtfc)
        Me.fmeFilterDetail.Controls.Add(Me.txtfs)
        Me.fmeFilterDetail.Controls.Add(Me.lblFreqL)
        Me.fmeFilterDetail.Controls.Add(Me.Label5)
        Me.fmeFilterDetail.Controls.Add(Me.lblOrder)
        Me.fmeFilterDetail.Controls.Add(Me.lblRipple)
        Me.fmeFilterDetail.Controls.Add(Me.lblFreqH)
        Me.fmeFilterDetail.Controls.Add(Me.Label1)
        Me.fmeFilterDetail.Enabled = False
        Me.fmeFilterDetail.Location = New System.Drawing.Point(10, 396)
        Me.fmeFilterDetail.Name = "fmeFilterDetail"
        Me.fmeFilterDetail.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFilterDetail.Size = New System.Drawing.Size(223, 135)
        Me.fmeFilterDetail.TabIndex = 10
        Me.fmeFilterDetail.TabStop = False
        Me.fmeFilterDetail.Text = "Filter Details"
        Me.fmeFilterDetail.Visible = False
        '
        'txtFL
        '
        Me.txtFL.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtFL, "frmFilter.htm#txtFL")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtFL, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtFL.Location = New System.Drawing.Point(86, 50)
        Me.txtFL.MaxLength = 0
        Me.txtFL.Name = "txtFL"
        Me.HelpProviderHG.SetShowHelp(Me.txtFL, True)
        Me.txtFL.Size = New System.Drawing.Size(107, 20)
        Me.txtFL.TabIndex = 16
        Me.txtFL.Text = "Text1"
        '
        'cmbWindType
        '
        Me.cmbWindType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbWindType, "frmFilter.htm#Label5")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbWindType, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbWindType.Items.AddRange(New Object() {"Rectangular", "Triangular", "Hanning", "Hamming", "Blackman"})
        Me.cmbWindType.Location = New System.Drawing.Point(86, 110)
        Me.cmbWindType.Name = "cmbWindType"
        Me.HelpProviderHG.SetShowHelp(Me.cmbWindType, True)
        Me.cmbWindType.Size = New System.Drawing.Size(107, 21)
        Me.cmbWindType.TabIndex = 15
        '
        'txtorder
        '
        Me.txtorder.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtorder, "frmFilter.htm#txtorder")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtorder, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtorder.Location = New System.Drawing.Point(86, 89)
        Me.txtorder.MaxLength = 0
        Me.txtorder.Name = "txtorder"
        Me.HelpProviderHG.SetShowHelp(Me.txtorder, True)
        Me.txtorder.Size = New System.Drawing.Size(107, 20)
        Me.txtorder.TabIndex = 14
        Me.txtorder.Text = "Text1"
        '
        'txtripple
        '
        Me.txtripple.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtripple, "frmFilter.htm#txtripple")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtripple, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtripple.Location = New System.Drawing.Point(86, 70)
        Me.txtripple.MaxLength = 0
        Me.txtripple.Name = "txtripple"
        Me.HelpProviderHG.SetShowHelp(Me.txtripple, True)
        Me.txtripple.Size = New System.Drawing.Size(107, 20)
        Me.txtripple.TabIndex = 13
        Me.txtripple.Text = "Text1"
        '
        'txtfc
        '
        Me.txtfc.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtfc, "frmFilter.htm#txtfc")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtfc, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtfc.Location = New System.Drawing.Point(86, 31)
        Me.txtfc.MaxLength = 0
        Me.txtfc.Name = "txtfc"
        Me.HelpProviderHG.SetShowHelp(Me.txtfc, True)
        Me.txtfc.Size = New System.Drawing.Size(107, 20)
        Me.txtfc.TabIndex = 12
        Me.txtfc.Text = "Text1"
        '
        'txtfs
        '
        Me.txtfs.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtfs, "frmFilter.htm#Label1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtfs, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtfs.Location = New System.Drawing.Point(86, 11)
        Me.txtfs.MaxLength = 0
        Me.txtfs.Name = "txtfs"
        Me.HelpProviderHG.SetShowHelp(Me.txtfs, True)
        Me.txtfs.Size = New System.Drawing.Size(107, 20)
        Me.txtfs.TabIndex = 11
        Me.txtfs.Text = "Text1"
        '
        'lblFreqL
        '
        Me.lblFreqL.AutoSize = True
        Me.lblFreqL.Location = New System.Drawing.Point(6, 52)
        Me.lblFreqL.Name = "lblFreqL"
        Me.lblFreqL.Size = New System.Drawing.Size(37, 13)
        Me.lblFreqL.TabIndex = 22
        Me.lblFreqL.Text = "Freq L"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Window Type"
        '
        'lblOrder
        '
        Me.lblOrder.AutoSize = True
        Me.lblOrder.Location = New System.Drawing.Point(6, 91)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(33, 13)
        Me.lblOrder.TabIndex = 20
        Me.lblOrder.Text = "Order"
        '
        'lblRipple
        '
        Me.lblRipple.AutoSize = True
        Me.lblRipple.Location = New System.Drawing.Point(6, 71)
        Me.lblRipple.Name = "lblRipple"
        Me.lblRipple.Size = New System.Drawing.Size(37, 13)
        Me.lblRipple.TabIndex = 19
        Me.lblRipple.Text = "Ripple"
        '
        'lblFreqH
        '
        Me.lblFreqH.AutoSize = True
        Me.lblFreqH.Location = New System.Drawing.Point(6, 32)
        Me.lblFreqH.Name = "lblFreqH"
        Me.lblFreqH.Size = New System.Drawing.Size(39, 13)
        Me.lblFreqH.TabIndex = 18
        Me.lblFreqH.Text = "Freq H"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Sampling Freq"
        '
        'txtGaussSigma1
        '
        Me.txtGaussSigma1.AcceptsReturn = True
        Me.HelpProviderHG.SetHelpKeyword(Me.txtGaussSigma1, "frmFilter.htm#txtGaussSigma1")
        Me.HelpProviderHG.SetHelpNavigator(Me.txtGaussSigma1, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtGaussSigma1.Location = New System.Drawing.Point(170, 38)
        Me.txtGaussSigma1.MaxLength = 0
        Me.txtGaussSigma1.Name = "txtGaussSigma1"
        Me.HelpProviderHG.SetShowHelp(Me.txtGaussSigma1, True)
        Me.txtGaussSigma1.Size = New System.Drawing.Size(41, 20)
        Me.txtGaussSigma1.TabIndex = 9
        Me.txtGaussSigma1.Text = "100"
        Me.txtGaussSigma1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'flDiag
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.flDiag, "frmFilter.htm#flDiag")
        Me.HelpProviderHG.SetHelpNavigator(Me.flDiag, System.Windows.Forms.HelpNavigator.Topic)
        Me.flDiag.Location = New System.Drawing.Point(370, 26)
        Me.flDiag.Name = "flDiag"
        Me.HelpProviderHG.SetShowHelp(Me.flDiag, True)
        Me.flDiag.Size = New System.Drawing.Size(115, 238)
        Me.flDiag.TabIndex = 8
        Me.flDiag.Visible = False
        '
        'chkShowAll
        '
        Me.chkShowAll.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkShowAll, "frmFilter.htm#chkShowAll")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkShowAll, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkShowAll.Location = New System.Drawing.Point(260, 89)
        Me.chkShowAll.Name = "chkShowAll"
        Me.HelpProviderHG.SetShowHelp(Me.chkShowAll, True)
        Me.chkShowAll.Size = New System.Drawing.Size(99, 18)
        Me.chkShowAll.TabIndex = 7
        Me.chkShowAll.Text = "Show All Curves"
        Me.chkShowAll.UseVisualStyleBackColor = False
        '
        'chkAutoCalibrate1
        '
        Me.chkAutoCalibrate1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProviderHG.SetHelpKeyword(Me.chkAutoCalibrate1, "frmFilter.htm#chkAutoCalibrate1")
        Me.HelpProviderHG.SetHelpNavigator(Me.chkAutoCalibrate1, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkAutoCalibrate1.Location = New System.Drawing.Point(22, 22)
        Me.chkAutoCalibrate1.Name = "chkAutoCalibrate1"
        Me.HelpProviderHG.SetShowHelp(Me.chkAutoCalibrate1, True)
        Me.chkAutoCalibrate1.Size = New System.Drawing.Size(189, 14)
        Me.chkAutoCalibrate1.TabIndex = 6
        Me.chkAutoCalibrate1.Text = "Frequency Auto Calibration"
        Me.chkAutoCalibrate1.UseVisualStyleBackColor = False
        '
        'cmdSaveSettings
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.cmdSaveSettings, "frmFilter.htm#cmdSaveSettings")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmdSaveSettings, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdSaveSettings.Location = New System.Drawing.Point(252, 175)
        Me.cmdSaveSettings.Name = "cmdSaveSettings"
        Me.HelpProviderHG.SetShowHelp(Me.cmdSaveSettings, True)
        Me.cmdSaveSettings.Size = New System.Drawing.Size(107, 25)
        Me.cmdSaveSettings.TabIndex = 5
        Me.cmdSaveSettings.Text = "Save Settings"
        Me.cmdSaveSettings.UseVisualStyleBackColor = False
        '
        'cmdReset
        '
        Me.HelpProviderHG.SetHelpKeyword(Me.cmdReset, "frmFilter.htm#cmdReset")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmdReset, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdReset.Location = New System.Drawing.Point(252, 149)
        Me.cmdReset.Name = "cmdReset"
        Me.HelpProviderHG.SetShowHelp(Me.cmdReset, True)
        Me.cmdReset.Size = New System.Drawing.Size(107, 25)
        Me.cmdReset.TabIndex = 4
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = False
        '
        'cmbShowOption1
        '
        Me.cmbShowOption1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelpProviderHG.SetHelpKeyword(Me.cmbShowOption1, "frmFilter.htm#cmbShowOption1")
        Me.HelpProviderHG.SetHelpNavigator(Me.cmbShowOption1, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbShowOption1.Items.AddRange(New Object() {"Raw", "Filtered", "PeakDetect", "PeakDetect2"})
        Me.cmbShowOption1.Location = New System.Drawing.Point(104, 58)
        Me.cmbShowOption1.Name = "cmbShowOption1"
        Me.HelpProviderHG.SetShowHelp(Me.cmbShowOption1, True)
        Me.cmbShowOption1.Size = New System.Drawing.Size(107, 21)
        Me.cmbShowOption1.TabIndex = 2
        '
        '_cmdAddFiltered_1
        '
        Me.HelpProviderHG.SetHelpKeyword(Me._cmdAddFiltered_1, "frmFilter.htm#_cmdAddFiltered_1")
        Me.HelpProviderHG.SetHelpNavigator(Me._cmdAddFiltered_1, System.Windows.Forms.HelpNavigator.Topic)
        Me._cmdAddFiltered_1.Location = New System.Drawing.Point(254, 59)
        Me._cmdAddFiltered_1.Name = "_cmdAddFiltered_1"
        Me.HelpProviderHG.SetShowHelp(Me._cmdAddFiltered_1, True)
        Me._cmdAddFiltered_1.Size = New System.Drawing.Size(107, 27)
        Me._cmdAddFiltered_1.TabIndex = 1
        Me._cmdAddFiltered_1.Text = "Sub Filtered"
        Me._cmdAddFiltered_1.UseVisualStyleBackColor = False
        '
        '_cmdAddFiltered_0
        '
        Me.HelpProviderHG.SetHelpKeyword(Me._cmdAddFiltered_0, "frmFilter.htm#_cmdAddFiltered_0")
        Me.HelpProviderHG.SetHelpNavigator(Me._cmdAddFiltered_0, System.Windows.Forms.HelpNavigator.Topic)
        Me._cmdAddFiltered_0.Location = New System.Drawing.Point(254, 28)
        Me._cmdAddFiltered_0.Name = "_cmdAddFiltered_0"
        Me.HelpProviderHG.SetShowHelp(Me._cmdAddFiltered_0, True)
        Me._cmdAddFiltered_0.Size = New System.Drawing.Size(107, 27)
        Me._cmdAddFiltered_0.TabIndex = 0
        Me._cmdAddFiltered_0.Text = "Add Filtered"
        Me._cmdAddFiltered_0.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(268, 241)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "+/- MHz"
        '
        'lblCapDf1
        '
        Me.lblCapDf1.AutoSize = True
        Me.lblCapDf1.Location = New System.Drawing.Point(22, 82)
        Me.lblCapDf1.Name = "lblCapDf1"
        Me.lblCapDf1.Size = New System.Drawing.Size(120, 13)
        Me.lblCapDf1.TabIndex = 28
        Me.lblCapDf1.Text = "Peak Detect Freq (Mhz)"
        '
        'LblShowAmpUnit1
        '
        Me.LblShowAmpUnit1.Location = New System.Drawing.Point(24, 260)
        Me.LblShowAmpUnit1.Name = "LblShowAmpUnit1"
        Me.LblShowAmpUnit1.Size = New System.Drawing.Size(101, 18)
        Me.LblShowAmpUnit1.TabIndex = 35
        Me.LblShowAmpUnit1.Text = "Show Amp-Unit:"
        '
        'lblCapDefACGain1
        '
        Me.lblCapDefACGain1.AutoSize = True
        Me.lblCapDefACGain1.Location = New System.Drawing.Point(22, 101)
        Me.lblCapDefACGain1.Name = "lblCapDefACGain1"
        Me.lblCapDefACGain1.Size = New System.Drawing.Size(105, 13)
        Me.lblCapDefACGain1.TabIndex = 33
        Me.lblCapDefACGain1.Text = "Default AC Gain (dB)"
        '
        'lblCapMinPeakArea1
        '
        Me.lblCapMinPeakArea1.AutoSize = True
        Me.lblCapMinPeakArea1.Location = New System.Drawing.Point(24, 236)
        Me.lblCapMinPeakArea1.Name = "lblCapMinPeakArea1"
        Me.lblCapMinPeakArea1.Size = New System.Drawing.Size(137, 13)
        Me.lblCapMinPeakArea1.TabIndex = 31
        Me.lblCapMinPeakArea1.Text = "Min Peak Weight (nV*MHz)"
        '
        'lblCapMedianFilter1
        '
        Me.lblCapMedianFilter1.AutoSize = True
        Me.lblCapMedianFilter1.Enabled = False
        Me.lblCapMedianFilter1.Location = New System.Drawing.Point(24, 195)
        Me.lblCapMedianFilter1.Name = "lblCapMedianFilter1"
        Me.lblCapMedianFilter1.Size = New System.Drawing.Size(123, 13)
        Me.lblCapMedianFilter1.TabIndex = 26
        Me.lblCapMedianFilter1.Text = "Median Filter Kernel (+/-)"
        Me.lblCapMedianFilter1.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 215)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Filter Type"
        Me.Label6.Visible = False
        '
        'lblCapShowOption1
        '
        Me.lblCapShowOption1.AutoSize = True
        Me.lblCapShowOption1.Location = New System.Drawing.Point(22, 61)
        Me.lblCapShowOption1.Name = "lblCapShowOption1"
        Me.lblCapShowOption1.Size = New System.Drawing.Size(68, 13)
        Me.lblCapShowOption1.TabIndex = 3
        Me.lblCapShowOption1.Text = "Show Option"
        '
        'HelpProviderHG
        '
        Me.HelpProviderHG.HelpNamespace = "FMRApp.chm"
        '
        'frmFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 396)
        Me.Controls.Add(Me.FrmSettings)
        Me.Controls.Add(Me.FrmScaleResults1)
        Me.Controls.Add(Me.ChkSaveRawSpectrum)
        Me.Controls.Add(Me.FrmSpectrumToUse)
        Me.Controls.Add(Me.chkSubtractBiasoff1)
        Me.Controls.Add(Me.txtFineScanRange1)
        Me.Controls.Add(Me.chkRescan1)
        Me.Controls.Add(Me.ChkSubtractOffset1)
        Me.Controls.Add(Me.CmbYUnits1)
        Me.Controls.Add(Me.txtDefACGain1)
        Me.Controls.Add(Me.txtMinPeakArea1)
        Me.Controls.Add(Me.chkGaussFilter1)
        Me.Controls.Add(Me.txtDf1)
        Me.Controls.Add(Me.txtMedianFilter1)
        Me.Controls.Add(Me.cmbFilterType1)
        Me.Controls.Add(Me.fmeFilterDetail)
        Me.Controls.Add(Me.txtGaussSigma1)
        Me.Controls.Add(Me.flDiag)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.chkAutoCalibrate1)
        Me.Controls.Add(Me.cmdSaveSettings)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.cmbShowOption1)
        Me.Controls.Add(Me._cmdAddFiltered_1)
        Me.Controls.Add(Me._cmdAddFiltered_0)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblCapDf1)
        Me.Controls.Add(Me.LblShowAmpUnit1)
        Me.Controls.Add(Me.lblCapDefACGain1)
        Me.Controls.Add(Me.lblCapMinPeakArea1)
        Me.Controls.Add(Me.lblCapMedianFilter1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblCapShowOption1)
        Me.HelpProviderHG.SetHelpKeyword(Me, "frmFilter.htm")
        Me.HelpProviderHG.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmFilter"
        Me.HelpProviderHG.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Filter Properties"
        Me.FrmSettings.ResumeLayout(False)
        Me.FrmSettings.PerformLayout()
        Me.FrmScaleResults1.ResumeLayout(False)
        Me.FrmScaleResults1.PerformLayout()
        Me.FrmSpectrumToUse.ResumeLayout(False)
        Me.fmeFilterDetail.ResumeLayout(False)
        Me.fmeFilterDetail.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProviderHG As HelpProvider
#End Region 
End Class
