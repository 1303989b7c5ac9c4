<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDiagnostics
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmdSRQ As System.Windows.Forms.Button
    Public WithEvents TxtBiasDelay As System.Windows.Forms.TextBox
    Public WithEvents CmdSetBiasDelay As System.Windows.Forms.Button
    Public WithEvents CmdSetResOffset As System.Windows.Forms.Button
    Public WithEvents TxtResOffset As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents LblResOffset As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Pesgo1 As Gigasoft.ProEssentials.Pesgo
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents CmdGoLocal As System.Windows.Forms.Button
    Public WithEvents _OptAnalToUse_1 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAnalToUse_0 As System.Windows.Forms.RadioButton
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents ChkReturnDataUnprocessed As System.Windows.Forms.CheckBox
    Public WithEvents ChkReturnAllData As System.Windows.Forms.CheckBox
    Public WithEvents ChkCorrectEQNBW As System.Windows.Forms.CheckBox
    Public WithEvents ChkFreqRespCorrect As System.Windows.Forms.CheckBox
    Public WithEvents CmdGetSpectrum2 As System.Windows.Forms.Button
    Public WithEvents CmdDataFormat As System.Windows.Forms.Button
    Public WithEvents CmbDataReturnFormat As System.Windows.Forms.ComboBox
    Public WithEvents CmdSetSweepPoints As System.Windows.Forms.Button
    Public WithEvents TxtSweepPoints As System.Windows.Forms.TextBox
    Public WithEvents CmdSetYAxisUnit As System.Windows.Forms.Button
    Public WithEvents CmbYUnitTypes As System.Windows.Forms.ComboBox
    Public WithEvents CmdGetModes As System.Windows.Forms.Button
    Public WithEvents CmbSpectrumModes As System.Windows.Forms.ComboBox
    Public WithEvents CmdSetMode As System.Windows.Forms.Button
    Public WithEvents CmdGetSpectrum As System.Windows.Forms.Button
    Public WithEvents TxtFreqSpan As System.Windows.Forms.TextBox
    Public WithEvents TxtCenterFreq As System.Windows.Forms.TextBox
    Public WithEvents TxtStopFreq As System.Windows.Forms.TextBox
    Public WithEvents ChkFreqSpan As System.Windows.Forms.CheckBox
    Public WithEvents ChkCenterFreq As System.Windows.Forms.CheckBox
    Public WithEvents ChkStopFreq As System.Windows.Forms.CheckBox
    Public WithEvents ChkStartFreq As System.Windows.Forms.CheckBox
    Public WithEvents CmdDebug As System.Windows.Forms.Button
    Public WithEvents CmdSetValues As System.Windows.Forms.Button
    Public WithEvents TxtStartFreq As System.Windows.Forms.TextBox
    Public WithEvents LblActualpoints As System.Windows.Forms.Label
    Public WithEvents LblSweepPoints As System.Windows.Forms.Label
    Public WithEvents LblDataReturnFormat As System.Windows.Forms.Label
    Public WithEvents LbDataType As System.Windows.Forms.Label
    Public WithEvents LblFreqSpan As System.Windows.Forms.Label
    Public WithEvents LblCenterFreq As System.Windows.Forms.Label
    Public WithEvents LblStopFreq As System.Windows.Forms.Label
    Public WithEvents LblStartFreq As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents ListResponse As System.Windows.Forms.ListBox
    Public WithEvents CmdInitialize As System.Windows.Forms.Button
    Public WithEvents _LblGPIBStatus_13 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_12 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_11 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_10 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_9 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_8 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_7 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_6 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_5 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_4 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_3 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_2 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_1 As System.Windows.Forms.Label
    Public WithEvents _LblGPIBStatus_0 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents _LblGGPIBGlobals_2 As System.Windows.Forms.Label
    Public WithEvents _LblGGPIBGlobals_1 As System.Windows.Forms.Label
    Public WithEvents _LblGGPIBGlobals_0 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdWrite As System.Windows.Forms.Button
    Public WithEvents CmdRead As System.Windows.Forms.Button
    Public WithEvents TxtCommand As System.Windows.Forms.TextBox
    Public WithEvents TxtGPIBAddress As System.Windows.Forms.TextBox
    Public WithEvents CmdRelease As System.Windows.Forms.Button
    Public WithEvents CmdConnect As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LblAddress As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtSweepPoints = New System.Windows.Forms.TextBox
        Me.CmdSRQ = New System.Windows.Forms.Button
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.TxtBiasDelay = New System.Windows.Forms.TextBox
        Me.CmdSetBiasDelay = New System.Windows.Forms.Button
        Me.CmdSetResOffset = New System.Windows.Forms.Button
        Me.TxtResOffset = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LblResOffset = New System.Windows.Forms.Label
        Me.Pesgo1 = New Gigasoft.ProEssentials.Pesgo
        Me.Command2 = New System.Windows.Forms.Button
        Me.CmdGoLocal = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me._OptAnalToUse_1 = New System.Windows.Forms.RadioButton
        Me._OptAnalToUse_0 = New System.Windows.Forms.RadioButton
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.ChkReturnDataUnprocessed = New System.Windows.Forms.CheckBox
        Me.ChkReturnAllData = New System.Windows.Forms.CheckBox
        Me.ChkCorrectEQNBW = New System.Windows.Forms.CheckBox
        Me.ChkFreqRespCorrect = New System.Windows.Forms.CheckBox
        Me.CmdGetSpectrum2 = New System.Windows.Forms.Button
        Me.CmdDataFormat = New System.Windows.Forms.Button
        Me.CmbDataReturnFormat = New System.Windows.Forms.ComboBox
        Me.CmdSetSweepPoints = New System.Windows.Forms.Button
        Me.CmdSetYAxisUnit = New System.Windows.Forms.Button
        Me.CmbYUnitTypes = New System.Windows.Forms.ComboBox
        Me.CmdGetModes = New System.Windows.Forms.Button
        Me.CmbSpectrumModes = New System.Windows.Forms.ComboBox
        Me.CmdSetMode = New System.Windows.Forms.Button
        Me.CmdGetSpectrum = New System.Windows.Forms.Button
        Me.TxtFreqSpan = New System.Windows.Forms.TextBox
        Me.TxtCenterFreq = New System.Windows.Forms.TextBox
        Me.TxtStopFreq = New System.Windows.Forms.TextBox
        Me.ChkFreqSpan = New System.Windows.Forms.CheckBox
        Me.ChkCenterFreq = New System.Windows.Forms.CheckBox
        Me.ChkStopFreq = New System.Windows.Forms.CheckBox
        Me.ChkStartFreq = New System.Windows.Forms.CheckBox
        Me.CmdDebug = New System.Windows.Forms.Button
        Me.CmdSetValues = New System.Windows.Forms.Button
        Me.TxtStartFreq = New System.Windows.Forms.TextBox
        Me.LblActualpoints = New System.Windows.Forms.Label
        Me.LblSweepPoints = New System.Windows.Forms.Label
        Me.LblDataReturnFormat = New System.Windows.Forms.Label
        Me.LbDataType = New System.Windows.Forms.Label
        Me.LblFreqSpan = New System.Windows.Forms.Label
        Me.LblCenterFreq = New System.Windows.Forms.Label
        Me.LblStopFreq = New System.Windows.Forms.Label
        Me.LblStartFreq = New System.Windows.Forms.Label
        Me.ListResponse = New System.Windows.Forms.ListBox
        Me.CmdInitialize = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._LblGPIBStatus_13 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_12 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_11 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_10 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_9 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_8 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_7 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_6 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_5 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_4 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_3 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_2 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_1 = New System.Windows.Forms.Label
        Me._LblGPIBStatus_0 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._LblGGPIBGlobals_2 = New System.Windows.Forms.Label
        Me._LblGGPIBGlobals_1 = New System.Windows.Forms.Label
        Me._LblGGPIBGlobals_0 = New System.Windows.Forms.Label
        Me.CmdWrite = New System.Windows.Forms.Button
        Me.CmdRead = New System.Windows.Forms.Button
        Me.TxtCommand = New System.Windows.Forms.TextBox
        Me.TxtGPIBAddress = New System.Windows.Forms.TextBox
        Me.CmdRelease = New System.Windows.Forms.Button
        Me.CmdConnect = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblAddress = New System.Windows.Forms.Label
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtSweepPoints
        '
        Me.TxtSweepPoints.AcceptsReturn = True
        Me.TxtSweepPoints.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSweepPoints.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtSweepPoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSweepPoints.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtSweepPoints.Location = New System.Drawing.Point(142, 126)
        Me.TxtSweepPoints.MaxLength = 0
        Me.TxtSweepPoints.Name = "TxtSweepPoints"
        Me.TxtSweepPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtSweepPoints.Size = New System.Drawing.Size(40, 20)
        Me.TxtSweepPoints.TabIndex = 40
        Me.TxtSweepPoints.Text = "101"
        Me.ToolTip1.SetToolTip(Me.TxtSweepPoints, "{2 - 8192} for Zero Span; {101 -8192} for Non-Zero Span")
        '
        'CmdSRQ
        '
        Me.CmdSRQ.Location = New System.Drawing.Point(358, 33)
        Me.CmdSRQ.Name = "CmdSRQ"
        Me.CmdSRQ.Size = New System.Drawing.Size(60, 19)
        Me.CmdSRQ.TabIndex = 77
        Me.CmdSRQ.Text = "SRQ"
        Me.CmdSRQ.UseVisualStyleBackColor = True
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.TxtBiasDelay)
        Me.Frame5.Controls.Add(Me.CmdSetBiasDelay)
        Me.Frame5.Controls.Add(Me.CmdSetResOffset)
        Me.Frame5.Controls.Add(Me.TxtResOffset)
        Me.Frame5.Controls.Add(Me.Label2)
        Me.Frame5.Controls.Add(Me.LblResOffset)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(10, 150)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(813, 40)
        Me.Frame5.TabIndex = 68
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Quasi Setup"
        '
        'TxtBiasDelay
        '
        Me.TxtBiasDelay.AcceptsReturn = True
        Me.TxtBiasDelay.BackColor = System.Drawing.SystemColors.Window
        Me.TxtBiasDelay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtBiasDelay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBiasDelay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtBiasDelay.Location = New System.Drawing.Point(432, 15)
        Me.TxtBiasDelay.MaxLength = 0
        Me.TxtBiasDelay.Name = "TxtBiasDelay"
        Me.TxtBiasDelay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtBiasDelay.Size = New System.Drawing.Size(47, 20)
        Me.TxtBiasDelay.TabIndex = 74
        Me.TxtBiasDelay.Text = "0"
        '
        'CmdSetBiasDelay
        '
        Me.CmdSetBiasDelay.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetBiasDelay.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetBiasDelay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetBiasDelay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetBiasDelay.Location = New System.Drawing.Point(490, 15)
        Me.CmdSetBiasDelay.Name = "CmdSetBiasDelay"
        Me.CmdSetBiasDelay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetBiasDelay.Size = New System.Drawing.Size(73, 20)
        Me.CmdSetBiasDelay.TabIndex = 73
        Me.CmdSetBiasDelay.Text = "Set Delay To"
        Me.CmdSetBiasDelay.UseVisualStyleBackColor = True
        '
        'CmdSetResOffset
        '
        Me.CmdSetResOffset.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetResOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetResOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetResOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetResOffset.Location = New System.Drawing.Point(186, 15)
        Me.CmdSetResOffset.Name = "CmdSetResOffset"
        Me.CmdSetResOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetResOffset.Size = New System.Drawing.Size(77, 19)
        Me.CmdSetResOffset.TabIndex = 71
        Me.CmdSetResOffset.Text = "Set Offset To"
        Me.CmdSetResOffset.UseVisualStyleBackColor = True
        '
        'TxtResOffset
        '
        Me.TxtResOffset.AcceptsReturn = True
        Me.TxtResOffset.BackColor = System.Drawing.SystemColors.Window
        Me.TxtResOffset.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtResOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtResOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtResOffset.Location = New System.Drawing.Point(272, 17)
        Me.TxtResOffset.MaxLength = 0
        Me.TxtResOffset.Name = "TxtResOffset"
        Me.TxtResOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtResOffset.Size = New System.Drawing.Size(41, 20)
        Me.TxtResOffset.TabIndex = 70
        Me.TxtResOffset.Text = "0"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(352, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(77, 14)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Bias Delay (ms)"
        '
        'LblResOffset
        '
        Me.LblResOffset.BackColor = System.Drawing.SystemColors.Control
        Me.LblResOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblResOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblResOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblResOffset.Location = New System.Drawing.Point(12, 20)
        Me.LblResOffset.Name = "LblResOffset"
        Me.LblResOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblResOffset.Size = New System.Drawing.Size(169, 14)
        Me.LblResOffset.TabIndex = 69
        Me.LblResOffset.Text = "Resistance Offset, Ch 1: = 0 Ohms"
        '
        'Pesgo1
        '
        Me.Pesgo1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pesgo1.Location = New System.Drawing.Point(432, 196)
        Me.Pesgo1.Name = "Pesgo1"
        Me.Pesgo1.Size = New System.Drawing.Size(391, 336)
        Me.Pesgo1.TabIndex = 67
        '
        'Command2
        '
        Me.Command2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Command2.Location = New System.Drawing.Point(682, 546)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(141, 45)
        Me.Command2.TabIndex = 66
        Me.Command2.Text = "Export to clipboard"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'CmdGoLocal
        '
        Me.CmdGoLocal.Location = New System.Drawing.Point(358, 9)
        Me.CmdGoLocal.Name = "CmdGoLocal"
        Me.CmdGoLocal.Size = New System.Drawing.Size(60, 19)
        Me.CmdGoLocal.TabIndex = 64
        Me.CmdGoLocal.Text = "Go Local"
        Me.CmdGoLocal.UseVisualStyleBackColor = True
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._OptAnalToUse_1)
        Me.Frame4.Controls.Add(Me._OptAnalToUse_0)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(424, 8)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(171, 64)
        Me.Frame4.TabIndex = 46
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Integrated Analyzers"
        '
        '_OptAnalToUse_1
        '
        Me._OptAnalToUse_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptAnalToUse_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptAnalToUse_1.Location = New System.Drawing.Point(16, 38)
        Me._OptAnalToUse_1.Name = "_OptAnalToUse_1"
        Me._OptAnalToUse_1.Size = New System.Drawing.Size(119, 17)
        Me._OptAnalToUse_1.TabIndex = 48
        Me._OptAnalToUse_1.TabStop = True
        Me._OptAnalToUse_1.Text = "Agilent SA N9020A"
        Me._OptAnalToUse_1.UseVisualStyleBackColor = False
        '
        '_OptAnalToUse_0
        '
        Me._OptAnalToUse_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptAnalToUse_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptAnalToUse_0.Location = New System.Drawing.Point(16, 16)
        Me._OptAnalToUse_0.Name = "_OptAnalToUse_0"
        Me._OptAnalToUse_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptAnalToUse_0.Size = New System.Drawing.Size(121, 18)
        Me._OptAnalToUse_0.TabIndex = 47
        Me._OptAnalToUse_0.TabStop = True
        Me._OptAnalToUse_0.Text = "Agilent SA E4440A"
        Me._OptAnalToUse_0.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.ChkReturnDataUnprocessed)
        Me.Frame3.Controls.Add(Me.ChkReturnAllData)
        Me.Frame3.Controls.Add(Me.ChkCorrectEQNBW)
        Me.Frame3.Controls.Add(Me.ChkFreqRespCorrect)
        Me.Frame3.Controls.Add(Me.CmdGetSpectrum2)
        Me.Frame3.Controls.Add(Me.CmdDataFormat)
        Me.Frame3.Controls.Add(Me.CmbDataReturnFormat)
        Me.Frame3.Controls.Add(Me.CmdSetSweepPoints)
        Me.Frame3.Controls.Add(Me.TxtSweepPoints)
        Me.Frame3.Controls.Add(Me.CmdSetYAxisUnit)
        Me.Frame3.Controls.Add(Me.CmbYUnitTypes)
        Me.Frame3.Controls.Add(Me.CmdGetModes)
        Me.Frame3.Controls.Add(Me.CmbSpectrumModes)
        Me.Frame3.Controls.Add(Me.CmdSetMode)
        Me.Frame3.Controls.Add(Me.CmdGetSpectrum)
        Me.Frame3.Controls.Add(Me.TxtFreqSpan)
        Me.Frame3.Controls.Add(Me.TxtCenterFreq)
        Me.Frame3.Controls.Add(Me.TxtStopFreq)
        Me.Frame3.Controls.Add(Me.ChkFreqSpan)
        Me.Frame3.Controls.Add(Me.ChkCenterFreq)
        Me.Frame3.Controls.Add(Me.ChkStopFreq)
        Me.Frame3.Controls.Add(Me.ChkStartFreq)
        Me.Frame3.Controls.Add(Me.CmdDebug)
        Me.Frame3.Controls.Add(Me.CmdSetValues)
        Me.Frame3.Controls.Add(Me.TxtStartFreq)
        Me.Frame3.Controls.Add(Me.LblActualpoints)
        Me.Frame3.Controls.Add(Me.LblSweepPoints)
        Me.Frame3.Controls.Add(Me.LblDataReturnFormat)
        Me.Frame3.Controls.Add(Me.LbDataType)
        Me.Frame3.Controls.Add(Me.LblFreqSpan)
        Me.Frame3.Controls.Add(Me.LblCenterFreq)
        Me.Frame3.Controls.Add(Me.LblStopFreq)
        Me.Frame3.Controls.Add(Me.LblStartFreq)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(11, 196)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(415, 395)
        Me.Frame3.TabIndex = 17
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Analyzer Setup"
        '
        'ChkReturnDataUnprocessed
        '
        Me.ChkReturnDataUnprocessed.BackColor = System.Drawing.SystemColors.Control
        Me.ChkReturnDataUnprocessed.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkReturnDataUnprocessed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkReturnDataUnprocessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkReturnDataUnprocessed.Location = New System.Drawing.Point(194, 354)
        Me.ChkReturnDataUnprocessed.Name = "ChkReturnDataUnprocessed"
        Me.ChkReturnDataUnprocessed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkReturnDataUnprocessed.Size = New System.Drawing.Size(147, 16)
        Me.ChkReturnDataUnprocessed.TabIndex = 76
        Me.ChkReturnDataUnprocessed.Text = "Return Data Unprocessed"
        Me.ChkReturnDataUnprocessed.UseVisualStyleBackColor = False
        '
        'ChkReturnAllData
        '
        Me.ChkReturnAllData.BackColor = System.Drawing.SystemColors.Control
        Me.ChkReturnAllData.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkReturnAllData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkReturnAllData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkReturnAllData.Location = New System.Drawing.Point(4, 351)
        Me.ChkReturnAllData.Name = "ChkReturnAllData"
        Me.ChkReturnAllData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkReturnAllData.Size = New System.Drawing.Size(129, 22)
        Me.ChkReturnAllData.TabIndex = 75
        Me.ChkReturnAllData.Text = "Return All Data Points"
        Me.ChkReturnAllData.UseVisualStyleBackColor = False
        '
        'ChkCorrectEQNBW
        '
        Me.ChkCorrectEQNBW.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCorrectEQNBW.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCorrectEQNBW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCorrectEQNBW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCorrectEQNBW.Location = New System.Drawing.Point(201, 328)
        Me.ChkCorrectEQNBW.Name = "ChkCorrectEQNBW"
        Me.ChkCorrectEQNBW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCorrectEQNBW.Size = New System.Drawing.Size(161, 25)
        Me.ChkCorrectEQNBW.TabIndex = 51
        Me.ChkCorrectEQNBW.Text = "Apply EQNBW Correction"
        Me.ChkCorrectEQNBW.UseVisualStyleBackColor = False
        '
        'ChkFreqRespCorrect
        '
        Me.ChkFreqRespCorrect.BackColor = System.Drawing.SystemColors.Control
        Me.ChkFreqRespCorrect.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkFreqRespCorrect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFreqRespCorrect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkFreqRespCorrect.Location = New System.Drawing.Point(4, 331)
        Me.ChkFreqRespCorrect.Name = "ChkFreqRespCorrect"
        Me.ChkFreqRespCorrect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkFreqRespCorrect.Size = New System.Drawing.Size(191, 18)
        Me.ChkFreqRespCorrect.TabIndex = 50
        Me.ChkFreqRespCorrect.Text = "Apply Freq Response Correction"
        Me.ChkFreqRespCorrect.UseVisualStyleBackColor = False
        '
        'CmdGetSpectrum2
        '
        Me.CmdGetSpectrum2.BackColor = System.Drawing.SystemColors.Control
        Me.CmdGetSpectrum2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdGetSpectrum2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdGetSpectrum2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdGetSpectrum2.Location = New System.Drawing.Point(102, 301)
        Me.CmdGetSpectrum2.Name = "CmdGetSpectrum2"
        Me.CmdGetSpectrum2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdGetSpectrum2.Size = New System.Drawing.Size(183, 21)
        Me.CmdGetSpectrum2.TabIndex = 49
        Me.CmdGetSpectrum2.Text = "Get Specturm with Processing"
        Me.CmdGetSpectrum2.UseVisualStyleBackColor = True
        '
        'CmdDataFormat
        '
        Me.CmdDataFormat.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDataFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDataFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDataFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDataFormat.Location = New System.Drawing.Point(236, 256)
        Me.CmdDataFormat.Name = "CmdDataFormat"
        Me.CmdDataFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDataFormat.Size = New System.Drawing.Size(97, 19)
        Me.CmdDataFormat.TabIndex = 45
        Me.CmdDataFormat.Text = "Set Data Format"
        Me.CmdDataFormat.UseVisualStyleBackColor = True
        '
        'CmbDataReturnFormat
        '
        Me.CmbDataReturnFormat.BackColor = System.Drawing.SystemColors.Window
        Me.CmbDataReturnFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbDataReturnFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDataReturnFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbDataReturnFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbDataReturnFormat.Location = New System.Drawing.Point(116, 256)
        Me.CmbDataReturnFormat.Name = "CmbDataReturnFormat"
        Me.CmbDataReturnFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbDataReturnFormat.Size = New System.Drawing.Size(101, 22)
        Me.CmbDataReturnFormat.TabIndex = 44
        '
        'CmdSetSweepPoints
        '
        Me.CmdSetSweepPoints.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetSweepPoints.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetSweepPoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetSweepPoints.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetSweepPoints.Location = New System.Drawing.Point(188, 124)
        Me.CmdSetSweepPoints.Name = "CmdSetSweepPoints"
        Me.CmdSetSweepPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetSweepPoints.Size = New System.Drawing.Size(93, 21)
        Me.CmdSetSweepPoints.TabIndex = 42
        Me.CmdSetSweepPoints.Text = "Set Sweep Points"
        Me.CmdSetSweepPoints.UseVisualStyleBackColor = True
        '
        'CmdSetYAxisUnit
        '
        Me.CmdSetYAxisUnit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetYAxisUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetYAxisUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetYAxisUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetYAxisUnit.Location = New System.Drawing.Point(238, 221)
        Me.CmdSetYAxisUnit.Name = "CmdSetYAxisUnit"
        Me.CmdSetYAxisUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetYAxisUnit.Size = New System.Drawing.Size(87, 23)
        Me.CmdSetYAxisUnit.TabIndex = 38
        Me.CmdSetYAxisUnit.Text = "Set Y-Axis Unit"
        Me.CmdSetYAxisUnit.UseVisualStyleBackColor = True
        '
        'CmbYUnitTypes
        '
        Me.CmbYUnitTypes.BackColor = System.Drawing.SystemColors.Window
        Me.CmbYUnitTypes.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbYUnitTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbYUnitTypes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbYUnitTypes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbYUnitTypes.Location = New System.Drawing.Point(96, 221)
        Me.CmbYUnitTypes.Name = "CmbYUnitTypes"
        Me.CmbYUnitTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbYUnitTypes.Size = New System.Drawing.Size(109, 22)
        Me.CmbYUnitTypes.TabIndex = 37
        '
        'CmdGetModes
        '
        Me.CmdGetModes.BackColor = System.Drawing.SystemColors.Control
        Me.CmdGetModes.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdGetModes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdGetModes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdGetModes.Location = New System.Drawing.Point(8, 182)
        Me.CmdGetModes.Name = "CmdGetModes"
        Me.CmdGetModes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdGetModes.Size = New System.Drawing.Size(65, 19)
        Me.CmdGetModes.TabIndex = 35
        Me.CmdGetModes.Text = "Get Modes"
        Me.CmdGetModes.UseVisualStyleBackColor = True
        '
        'CmbSpectrumModes
        '
        Me.CmbSpectrumModes.BackColor = System.Drawing.SystemColors.Window
        Me.CmbSpectrumModes.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbSpectrumModes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSpectrumModes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbSpectrumModes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbSpectrumModes.Location = New System.Drawing.Point(90, 184)
        Me.CmbSpectrumModes.Name = "CmbSpectrumModes"
        Me.CmbSpectrumModes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbSpectrumModes.Size = New System.Drawing.Size(135, 22)
        Me.CmbSpectrumModes.TabIndex = 34
        '
        'CmdSetMode
        '
        Me.CmdSetMode.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetMode.Location = New System.Drawing.Point(240, 186)
        Me.CmdSetMode.Name = "CmdSetMode"
        Me.CmdSetMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetMode.Size = New System.Drawing.Size(91, 19)
        Me.CmdSetMode.TabIndex = 33
        Me.CmdSetMode.Text = "Set Mode"
        Me.CmdSetMode.UseVisualStyleBackColor = True
        '
        'CmdGetSpectrum
        '
        Me.CmdGetSpectrum.BackColor = System.Drawing.SystemColors.Control
        Me.CmdGetSpectrum.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdGetSpectrum.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdGetSpectrum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdGetSpectrum.Location = New System.Drawing.Point(10, 301)
        Me.CmdGetSpectrum.Name = "CmdGetSpectrum"
        Me.CmdGetSpectrum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdGetSpectrum.Size = New System.Drawing.Size(81, 19)
        Me.CmdGetSpectrum.TabIndex = 32
        Me.CmdGetSpectrum.Text = "Get Spectrum"
        Me.CmdGetSpectrum.UseVisualStyleBackColor = True
        '
        'TxtFreqSpan
        '
        Me.TxtFreqSpan.AcceptsReturn = True
        Me.TxtFreqSpan.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFreqSpan.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFreqSpan.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFreqSpan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFreqSpan.Location = New System.Drawing.Point(134, 98)
        Me.TxtFreqSpan.MaxLength = 0
        Me.TxtFreqSpan.Name = "TxtFreqSpan"
        Me.TxtFreqSpan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFreqSpan.Size = New System.Drawing.Size(40, 20)
        Me.TxtFreqSpan.TabIndex = 31
        Me.TxtFreqSpan.Text = "0"
        '
        'TxtCenterFreq
        '
        Me.TxtCenterFreq.AcceptsReturn = True
        Me.TxtCenterFreq.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCenterFreq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCenterFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCenterFreq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCenterFreq.Location = New System.Drawing.Point(134, 74)
        Me.TxtCenterFreq.MaxLength = 0
        Me.TxtCenterFreq.Name = "TxtCenterFreq"
        Me.TxtCenterFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCenterFreq.Size = New System.Drawing.Size(40, 20)
        Me.TxtCenterFreq.TabIndex = 30
        Me.TxtCenterFreq.Text = "10"
        '
        'TxtStopFreq
        '
        Me.TxtStopFreq.AcceptsReturn = True
        Me.TxtStopFreq.BackColor = System.Drawing.SystemColors.Window
        Me.TxtStopFreq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtStopFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtStopFreq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtStopFreq.Location = New System.Drawing.Point(134, 49)
        Me.TxtStopFreq.MaxLength = 0
        Me.TxtStopFreq.Name = "TxtStopFreq"
        Me.TxtStopFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtStopFreq.Size = New System.Drawing.Size(40, 20)
        Me.TxtStopFreq.TabIndex = 29
        Me.TxtStopFreq.Text = "20"
        '
        'ChkFreqSpan
        '
        Me.ChkFreqSpan.BackColor = System.Drawing.SystemColors.Control
        Me.ChkFreqSpan.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkFreqSpan.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFreqSpan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkFreqSpan.Location = New System.Drawing.Point(10, 99)
        Me.ChkFreqSpan.Name = "ChkFreqSpan"
        Me.ChkFreqSpan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkFreqSpan.Size = New System.Drawing.Size(13, 14)
        Me.ChkFreqSpan.TabIndex = 27
        Me.ChkFreqSpan.Text = "Check3"
        Me.ChkFreqSpan.UseVisualStyleBackColor = False
        '
        'ChkCenterFreq
        '
        Me.ChkCenterFreq.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCenterFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCenterFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCenterFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCenterFreq.Location = New System.Drawing.Point(10, 74)
        Me.ChkCenterFreq.Name = "ChkCenterFreq"
        Me.ChkCenterFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCenterFreq.Size = New System.Drawing.Size(15, 16)
        Me.ChkCenterFreq.TabIndex = 26
        Me.ChkCenterFreq.Text = "Check2"
        Me.ChkCenterFreq.UseVisualStyleBackColor = False
        '
        'ChkStopFreq
        '
        Me.ChkStopFreq.BackColor = System.Drawing.SystemColors.Control
        Me.ChkStopFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkStopFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkStopFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkStopFreq.Location = New System.Drawing.Point(10, 50)
        Me.ChkStopFreq.Name = "ChkStopFreq"
        Me.ChkStopFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkStopFreq.Size = New System.Drawing.Size(17, 16)
        Me.ChkStopFreq.TabIndex = 25
        Me.ChkStopFreq.Text = "Check1"
        Me.ChkStopFreq.UseVisualStyleBackColor = False
        '
        'ChkStartFreq
        '
        Me.ChkStartFreq.BackColor = System.Drawing.SystemColors.Control
        Me.ChkStartFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkStartFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkStartFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkStartFreq.Location = New System.Drawing.Point(10, 25)
        Me.ChkStartFreq.Name = "ChkStartFreq"
        Me.ChkStartFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkStartFreq.Size = New System.Drawing.Size(17, 12)
        Me.ChkStartFreq.TabIndex = 24
        Me.ChkStartFreq.UseVisualStyleBackColor = False
        '
        'CmdDebug
        '
        Me.CmdDebug.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDebug.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDebug.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDebug.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDebug.Location = New System.Drawing.Point(280, 20)
        Me.CmdDebug.Name = "CmdDebug"
        Me.CmdDebug.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDebug.Size = New System.Drawing.Size(71, 23)
        Me.CmdDebug.TabIndex = 20
        Me.CmdDebug.Text = "debug"
        Me.CmdDebug.UseVisualStyleBackColor = True
        '
        'CmdSetValues
        '
        Me.CmdSetValues.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSetValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSetValues.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSetValues.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSetValues.Location = New System.Drawing.Point(182, 22)
        Me.CmdSetValues.Name = "CmdSetValues"
        Me.CmdSetValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSetValues.Size = New System.Drawing.Size(89, 21)
        Me.CmdSetValues.TabIndex = 19
        Me.CmdSetValues.Text = "Set Values"
        Me.CmdSetValues.UseVisualStyleBackColor = True
        '
        'TxtStartFreq
        '
        Me.TxtStartFreq.AcceptsReturn = True
        Me.TxtStartFreq.BackColor = System.Drawing.SystemColors.Window
        Me.TxtStartFreq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtStartFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtStartFreq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtStartFreq.Location = New System.Drawing.Point(134, 24)
        Me.TxtStartFreq.MaxLength = 0
        Me.TxtStartFreq.Name = "TxtStartFreq"
        Me.TxtStartFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtStartFreq.Size = New System.Drawing.Size(40, 20)
        Me.TxtStartFreq.TabIndex = 18
        Me.TxtStartFreq.Text = ".2"
        '
        'LblActualpoints
        '
        Me.LblActualpoints.BackColor = System.Drawing.SystemColors.Control
        Me.LblActualpoints.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblActualpoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualpoints.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblActualpoints.Location = New System.Drawing.Point(10, 152)
        Me.LblActualpoints.Name = "LblActualpoints"
        Me.LblActualpoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblActualpoints.Size = New System.Drawing.Size(153, 19)
        Me.LblActualpoints.TabIndex = 43
        Me.LblActualpoints.Text = "Actual Points Set = "
        '
        'LblSweepPoints
        '
        Me.LblSweepPoints.BackColor = System.Drawing.SystemColors.Control
        Me.LblSweepPoints.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSweepPoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSweepPoints.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSweepPoints.Location = New System.Drawing.Point(10, 128)
        Me.LblSweepPoints.Name = "LblSweepPoints"
        Me.LblSweepPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSweepPoints.Size = New System.Drawing.Size(127, 16)
        Me.LblSweepPoints.TabIndex = 41
        Me.LblSweepPoints.Text = "Number of Sweep Points :"
        '
        'LblDataReturnFormat
        '
        Me.LblDataReturnFormat.BackColor = System.Drawing.SystemColors.Control
        Me.LblDataReturnFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblDataReturnFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDataReturnFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblDataReturnFormat.Location = New System.Drawing.Point(6, 258)
        Me.LblDataReturnFormat.Name = "LblDataReturnFormat"
        Me.LblDataReturnFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblDataReturnFormat.Size = New System.Drawing.Size(99, 14)
        Me.LblDataReturnFormat.TabIndex = 39
        Me.LblDataReturnFormat.Text = "Data Return Format :"
        '
        'LbDataType
        '
        Me.LbDataType.BackColor = System.Drawing.SystemColors.Control
        Me.LbDataType.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbDataType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbDataType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbDataType.Location = New System.Drawing.Point(10, 223)
        Me.LbDataType.Name = "LbDataType"
        Me.LbDataType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbDataType.Size = New System.Drawing.Size(81, 18)
        Me.LbDataType.TabIndex = 36
        Me.LbDataType.Text = "Amplitude Units"
        '
        'LblFreqSpan
        '
        Me.LblFreqSpan.BackColor = System.Drawing.SystemColors.Control
        Me.LblFreqSpan.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblFreqSpan.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFreqSpan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblFreqSpan.Location = New System.Drawing.Point(30, 100)
        Me.LblFreqSpan.Name = "LblFreqSpan"
        Me.LblFreqSpan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblFreqSpan.Size = New System.Drawing.Size(89, 14)
        Me.LblFreqSpan.TabIndex = 28
        Me.LblFreqSpan.Text = "Frequency Span : "
        '
        'LblCenterFreq
        '
        Me.LblCenterFreq.BackColor = System.Drawing.SystemColors.Control
        Me.LblCenterFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCenterFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCenterFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCenterFreq.Location = New System.Drawing.Point(30, 75)
        Me.LblCenterFreq.Name = "LblCenterFreq"
        Me.LblCenterFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCenterFreq.Size = New System.Drawing.Size(95, 14)
        Me.LblCenterFreq.TabIndex = 23
        Me.LblCenterFreq.Text = "Center Frequency :"
        '
        'LblStopFreq
        '
        Me.LblStopFreq.BackColor = System.Drawing.SystemColors.Control
        Me.LblStopFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblStopFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStopFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblStopFreq.Location = New System.Drawing.Point(30, 50)
        Me.LblStopFreq.Name = "LblStopFreq"
        Me.LblStopFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblStopFreq.Size = New System.Drawing.Size(83, 14)
        Me.LblStopFreq.TabIndex = 22
        Me.LblStopFreq.Text = "Stop Frequency :"
        '
        'LblStartFreq
        '
        Me.LblStartFreq.BackColor = System.Drawing.SystemColors.Control
        Me.LblStartFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblStartFreq.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStartFreq.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblStartFreq.Location = New System.Drawing.Point(30, 26)
        Me.LblStartFreq.Name = "LblStartFreq"
        Me.LblStartFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblStartFreq.Size = New System.Drawing.Size(83, 18)
        Me.LblStartFreq.TabIndex = 21
        Me.LblStartFreq.Text = "Start Frequency :"
        '
        'ListResponse
        '
        Me.ListResponse.BackColor = System.Drawing.SystemColors.Window
        Me.ListResponse.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListResponse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListResponse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListResponse.ItemHeight = 14
        Me.ListResponse.Location = New System.Drawing.Point(12, 82)
        Me.ListResponse.Name = "ListResponse"
        Me.ListResponse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListResponse.Size = New System.Drawing.Size(583, 60)
        Me.ListResponse.TabIndex = 15
        '
        'CmdInitialize
        '
        Me.CmdInitialize.Location = New System.Drawing.Point(292, 9)
        Me.CmdInitialize.Name = "CmdInitialize"
        Me.CmdInitialize.Size = New System.Drawing.Size(60, 19)
        Me.CmdInitialize.TabIndex = 14
        Me.CmdInitialize.Text = "Initialize"
        Me.CmdInitialize.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_13)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_12)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_11)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_10)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_9)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_8)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_7)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_6)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_5)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_4)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_3)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_2)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_1)
        Me.Frame2.Controls.Add(Me._LblGPIBStatus_0)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(730, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(93, 134)
        Me.Frame2.TabIndex = 8
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Status"
        '
        '_LblGPIBStatus_13
        '
        Me._LblGPIBStatus_13.AutoSize = True
        Me._LblGPIBStatus_13.Location = New System.Drawing.Point(54, 111)
        Me._LblGPIBStatus_13.Name = "_LblGPIBStatus_13"
        Me._LblGPIBStatus_13.Size = New System.Drawing.Size(36, 14)
        Me._LblGPIBStatus_13.TabIndex = 63
        Me._LblGPIBStatus_13.Text = "DCAS"
        '
        '_LblGPIBStatus_12
        '
        Me._LblGPIBStatus_12.AutoSize = True
        Me._LblGPIBStatus_12.Location = New System.Drawing.Point(54, 97)
        Me._LblGPIBStatus_12.Name = "_LblGPIBStatus_12"
        Me._LblGPIBStatus_12.Size = New System.Drawing.Size(34, 14)
        Me._LblGPIBStatus_12.TabIndex = 62
        Me._LblGPIBStatus_12.Text = "DTAS"
        '
        '_LblGPIBStatus_11
        '
        Me._LblGPIBStatus_11.AutoSize = True
        Me._LblGPIBStatus_11.Location = New System.Drawing.Point(54, 81)
        Me._LblGPIBStatus_11.Name = "_LblGPIBStatus_11"
        Me._LblGPIBStatus_11.Size = New System.Drawing.Size(35, 14)
        Me._LblGPIBStatus_11.TabIndex = 61
        Me._LblGPIBStatus_11.Text = "LACS"
        '
        '_LblGPIBStatus_10
        '
        Me._LblGPIBStatus_10.AutoSize = True
        Me._LblGPIBStatus_10.Location = New System.Drawing.Point(54, 65)
        Me._LblGPIBStatus_10.Name = "_LblGPIBStatus_10"
        Me._LblGPIBStatus_10.Size = New System.Drawing.Size(34, 14)
        Me._LblGPIBStatus_10.TabIndex = 60
        Me._LblGPIBStatus_10.Text = "TACS"
        '
        '_LblGPIBStatus_9
        '
        Me._LblGPIBStatus_9.AutoSize = True
        Me._LblGPIBStatus_9.Location = New System.Drawing.Point(54, 50)
        Me._LblGPIBStatus_9.Name = "_LblGPIBStatus_9"
        Me._LblGPIBStatus_9.Size = New System.Drawing.Size(27, 14)
        Me._LblGPIBStatus_9.TabIndex = 59
        Me._LblGPIBStatus_9.Text = "ATN"
        '
        '_LblGPIBStatus_8
        '
        Me._LblGPIBStatus_8.AutoSize = True
        Me._LblGPIBStatus_8.Location = New System.Drawing.Point(54, 34)
        Me._LblGPIBStatus_8.Name = "_LblGPIBStatus_8"
        Me._LblGPIBStatus_8.Size = New System.Drawing.Size(23, 14)
        Me._LblGPIBStatus_8.TabIndex = 58
        Me._LblGPIBStatus_8.Text = "CIC"
        '
        '_LblGPIBStatus_7
        '
        Me._LblGPIBStatus_7.AutoSize = True
        Me._LblGPIBStatus_7.Location = New System.Drawing.Point(54, 19)
        Me._LblGPIBStatus_7.Name = "_LblGPIBStatus_7"
        Me._LblGPIBStatus_7.Size = New System.Drawing.Size(28, 14)
        Me._LblGPIBStatus_7.TabIndex = 57
        Me._LblGPIBStatus_7.Text = "REM"
        '
        '_LblGPIBStatus_6
        '
        Me._LblGPIBStatus_6.AutoSize = True
        Me._LblGPIBStatus_6.Location = New System.Drawing.Point(7, 111)
        Me._LblGPIBStatus_6.Name = "_LblGPIBStatus_6"
        Me._LblGPIBStatus_6.Size = New System.Drawing.Size(28, 14)
        Me._LblGPIBStatus_6.TabIndex = 56
        Me._LblGPIBStatus_6.Text = "LOK"
        '
        '_LblGPIBStatus_5
        '
        Me._LblGPIBStatus_5.AutoSize = True
        Me._LblGPIBStatus_5.Location = New System.Drawing.Point(7, 97)
        Me._LblGPIBStatus_5.Name = "_LblGPIBStatus_5"
        Me._LblGPIBStatus_5.Size = New System.Drawing.Size(34, 14)
        Me._LblGPIBStatus_5.TabIndex = 55
        Me._LblGPIBStatus_5.Text = "CMPL"
        '
        '_LblGPIBStatus_4
        '
        Me._LblGPIBStatus_4.AutoSize = True
        Me._LblGPIBStatus_4.Location = New System.Drawing.Point(7, 81)
        Me._LblGPIBStatus_4.Name = "_LblGPIBStatus_4"
        Me._LblGPIBStatus_4.Size = New System.Drawing.Size(29, 14)
        Me._LblGPIBStatus_4.TabIndex = 54
        Me._LblGPIBStatus_4.Text = "RQS"
        '
        '_LblGPIBStatus_3
        '
        Me._LblGPIBStatus_3.AutoSize = True
        Me._LblGPIBStatus_3.Location = New System.Drawing.Point(7, 65)
        Me._LblGPIBStatus_3.Name = "_LblGPIBStatus_3"
        Me._LblGPIBStatus_3.Size = New System.Drawing.Size(31, 14)
        Me._LblGPIBStatus_3.TabIndex = 53
        Me._LblGPIBStatus_3.Text = "SRQI"
        '
        '_LblGPIBStatus_2
        '
        Me._LblGPIBStatus_2.AutoSize = True
        Me._LblGPIBStatus_2.Location = New System.Drawing.Point(7, 50)
        Me._LblGPIBStatus_2.Name = "_LblGPIBStatus_2"
        Me._LblGPIBStatus_2.Size = New System.Drawing.Size(27, 14)
        Me._LblGPIBStatus_2.TabIndex = 52
        Me._LblGPIBStatus_2.Text = "END"
        '
        '_LblGPIBStatus_1
        '
        Me._LblGPIBStatus_1.AutoSize = True
        Me._LblGPIBStatus_1.Location = New System.Drawing.Point(7, 34)
        Me._LblGPIBStatus_1.Name = "_LblGPIBStatus_1"
        Me._LblGPIBStatus_1.Size = New System.Drawing.Size(31, 14)
        Me._LblGPIBStatus_1.TabIndex = 13
        Me._LblGPIBStatus_1.Text = "TIMO"
        '
        '_LblGPIBStatus_0
        '
        Me._LblGPIBStatus_0.AutoSize = True
        Me._LblGPIBStatus_0.Location = New System.Drawing.Point(7, 19)
        Me._LblGPIBStatus_0.Name = "_LblGPIBStatus_0"
        Me._LblGPIBStatus_0.Size = New System.Drawing.Size(27, 14)
        Me._LblGPIBStatus_0.TabIndex = 10
        Me._LblGPIBStatus_0.Text = "ERR"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me._LblGGPIBGlobals_2)
        Me.Frame1.Controls.Add(Me._LblGGPIBGlobals_1)
        Me.Frame1.Controls.Add(Me._LblGGPIBGlobals_0)
        Me.Frame1.Location = New System.Drawing.Point(601, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Size = New System.Drawing.Size(123, 134)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Globals"
        '
        '_LblGGPIBGlobals_2
        '
        Me._LblGGPIBGlobals_2.BackColor = System.Drawing.SystemColors.Control
        Me._LblGGPIBGlobals_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblGGPIBGlobals_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblGGPIBGlobals_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblGGPIBGlobals_2.Location = New System.Drawing.Point(6, 35)
        Me._LblGGPIBGlobals_2.Name = "_LblGGPIBGlobals_2"
        Me._LblGGPIBGlobals_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblGGPIBGlobals_2.Size = New System.Drawing.Size(83, 12)
        Me._LblGGPIBGlobals_2.TabIndex = 12
        Me._LblGGPIBGlobals_2.Text = "ibcntl"
        '
        '_LblGGPIBGlobals_1
        '
        Me._LblGGPIBGlobals_1.AutoSize = True
        Me._LblGGPIBGlobals_1.BackColor = System.Drawing.SystemColors.Control
        Me._LblGGPIBGlobals_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblGGPIBGlobals_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblGGPIBGlobals_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblGGPIBGlobals_1.Location = New System.Drawing.Point(6, 52)
        Me._LblGGPIBGlobals_1.Name = "_LblGGPIBGlobals_1"
        Me._LblGGPIBGlobals_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblGGPIBGlobals_1.Size = New System.Drawing.Size(32, 14)
        Me._LblGGPIBGlobals_1.TabIndex = 11
        Me._LblGGPIBGlobals_1.Text = "iberr:"
        '
        '_LblGGPIBGlobals_0
        '
        Me._LblGGPIBGlobals_0.BackColor = System.Drawing.SystemColors.Control
        Me._LblGGPIBGlobals_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblGGPIBGlobals_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblGGPIBGlobals_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblGGPIBGlobals_0.Location = New System.Drawing.Point(6, 17)
        Me._LblGGPIBGlobals_0.Name = "_LblGGPIBGlobals_0"
        Me._LblGGPIBGlobals_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblGGPIBGlobals_0.Size = New System.Drawing.Size(85, 12)
        Me._LblGGPIBGlobals_0.TabIndex = 9
        Me._LblGGPIBGlobals_0.Text = "ibsta:"
        '
        'CmdWrite
        '
        Me.CmdWrite.Location = New System.Drawing.Point(223, 34)
        Me.CmdWrite.Name = "CmdWrite"
        Me.CmdWrite.Size = New System.Drawing.Size(60, 19)
        Me.CmdWrite.TabIndex = 6
        Me.CmdWrite.Text = "Write"
        Me.CmdWrite.UseVisualStyleBackColor = True
        '
        'CmdRead
        '
        Me.CmdRead.Location = New System.Drawing.Point(290, 34)
        Me.CmdRead.Name = "CmdRead"
        Me.CmdRead.Size = New System.Drawing.Size(60, 19)
        Me.CmdRead.TabIndex = 5
        Me.CmdRead.Text = "Read"
        Me.CmdRead.UseVisualStyleBackColor = True
        '
        'TxtCommand
        '
        Me.TxtCommand.AcceptsReturn = True
        Me.TxtCommand.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCommand.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCommand.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCommand.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCommand.Location = New System.Drawing.Point(86, 34)
        Me.TxtCommand.MaxLength = 0
        Me.TxtCommand.Name = "TxtCommand"
        Me.TxtCommand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCommand.Size = New System.Drawing.Size(127, 20)
        Me.TxtCommand.TabIndex = 4
        Me.TxtCommand.Text = "Text2"
        '
        'TxtGPIBAddress
        '
        Me.TxtGPIBAddress.AcceptsReturn = True
        Me.TxtGPIBAddress.BackColor = System.Drawing.SystemColors.Window
        Me.TxtGPIBAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtGPIBAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtGPIBAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtGPIBAddress.Location = New System.Drawing.Point(86, 9)
        Me.TxtGPIBAddress.MaxLength = 0
        Me.TxtGPIBAddress.Name = "TxtGPIBAddress"
        Me.TxtGPIBAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtGPIBAddress.Size = New System.Drawing.Size(63, 20)
        Me.TxtGPIBAddress.TabIndex = 2
        '
        'CmdRelease
        '
        Me.CmdRelease.Location = New System.Drawing.Point(225, 9)
        Me.CmdRelease.Name = "CmdRelease"
        Me.CmdRelease.Size = New System.Drawing.Size(60, 19)
        Me.CmdRelease.TabIndex = 1
        Me.CmdRelease.Text = "Release"
        Me.CmdRelease.UseVisualStyleBackColor = True
        '
        'CmdConnect
        '
        Me.CmdConnect.Location = New System.Drawing.Point(158, 9)
        Me.CmdConnect.Name = "CmdConnect"
        Me.CmdConnect.Size = New System.Drawing.Size(60, 19)
        Me.CmdConnect.TabIndex = 0
        Me.CmdConnect.Text = "Connect"
        Me.CmdConnect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(25, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "GPIB CMD"
        '
        'LblAddress
        '
        Me.LblAddress.AutoSize = True
        Me.LblAddress.BackColor = System.Drawing.SystemColors.Control
        Me.LblAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblAddress.Location = New System.Drawing.Point(11, 12)
        Me.LblAddress.Name = "LblAddress"
        Me.LblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblAddress.Size = New System.Drawing.Size(73, 13)
        Me.LblAddress.TabIndex = 3
        Me.LblAddress.Text = "GPIB Address"
        '
        'FrmDiagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(835, 603)
        Me.Controls.Add(Me.CmdSRQ)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Pesgo1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.CmdGoLocal)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.ListResponse)
        Me.Controls.Add(Me.CmdInitialize)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.CmdWrite)
        Me.Controls.Add(Me.CmdRead)
        Me.Controls.Add(Me.TxtCommand)
        Me.Controls.Add(Me.TxtGPIBAddress)
        Me.Controls.Add(Me.CmdRelease)
        Me.Controls.Add(Me.CmdConnect)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblAddress)
        Me.Location = New System.Drawing.Point(4, 26)
        Me.Name = "FrmDiagnostics"
        Me.Text = "Spectrum Analyzer Diagnostics"
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
