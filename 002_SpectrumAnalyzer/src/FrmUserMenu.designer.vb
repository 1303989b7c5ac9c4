<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUserMenu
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
	Public WithEvents TxtVideoBW As System.Windows.Forms.TextBox
	Public WithEvents CmbYUnitTypes As System.Windows.Forms.ComboBox
	Public WithEvents ChkMatchAvgtoRBW As System.Windows.Forms.CheckBox
	Public WithEvents ChkDoNotUsePreAmp As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents LbDataType As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.TxtVideoBW = New System.Windows.Forms.TextBox
		Me.CmbYUnitTypes = New System.Windows.Forms.ComboBox
		Me.ChkMatchAvgtoRBW = New System.Windows.Forms.CheckBox
		Me.ChkDoNotUsePreAmp = New System.Windows.Forms.CheckBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.LbDataType = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.TxtResolutionBW = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		Me.TxtVideoBW.AcceptsReturn = True
		Me.TxtVideoBW.BackColor = System.Drawing.SystemColors.Window
		Me.TxtVideoBW.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtVideoBW.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtVideoBW.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtVideoBW.Location = New System.Drawing.Point(99, 119)
		Me.TxtVideoBW.MaxLength = 0
		Me.TxtVideoBW.Name = "TxtVideoBW"
		Me.TxtVideoBW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtVideoBW.Size = New System.Drawing.Size(59, 20)
		Me.TxtVideoBW.TabIndex = 5
		Me.TxtVideoBW.Text = "0"
		Me.CmbYUnitTypes.BackColor = System.Drawing.SystemColors.Window
		Me.CmbYUnitTypes.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbYUnitTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbYUnitTypes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbYUnitTypes.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbYUnitTypes.Items.AddRange(New Object() {"V", "DBM"})
		Me.CmbYUnitTypes.Location = New System.Drawing.Point(99, 94)
		Me.CmbYUnitTypes.Name = "CmbYUnitTypes"
		Me.CmbYUnitTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbYUnitTypes.Size = New System.Drawing.Size(109, 22)
		Me.CmbYUnitTypes.TabIndex = 2
		Me.CmbYUnitTypes.Visible = False
		Me.ChkMatchAvgtoRBW.BackColor = System.Drawing.SystemColors.Control
		Me.ChkMatchAvgtoRBW.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkMatchAvgtoRBW.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkMatchAvgtoRBW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkMatchAvgtoRBW.Location = New System.Drawing.Point(18, 58)
		Me.ChkMatchAvgtoRBW.Name = "ChkMatchAvgtoRBW"
		Me.ChkMatchAvgtoRBW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkMatchAvgtoRBW.Size = New System.Drawing.Size(179, 17)
		Me.ChkMatchAvgtoRBW.TabIndex = 1
		Me.ChkMatchAvgtoRBW.Text = "Match Averages to Test RBW"
		Me.ChkMatchAvgtoRBW.UseVisualStyleBackColor = False
		Me.ChkDoNotUsePreAmp.BackColor = System.Drawing.SystemColors.Control
		Me.ChkDoNotUsePreAmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkDoNotUsePreAmp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkDoNotUsePreAmp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkDoNotUsePreAmp.Location = New System.Drawing.Point(18, 8)
		Me.ChkDoNotUsePreAmp.Name = "ChkDoNotUsePreAmp"
		Me.ChkDoNotUsePreAmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkDoNotUsePreAmp.Size = New System.Drawing.Size(261, 29)
		Me.ChkDoNotUsePreAmp.TabIndex = 0
		Me.ChkDoNotUsePreAmp.Text = "Do Not Use Internal Pre-Amp"
		Me.ChkDoNotUsePreAmp.UseVisualStyleBackColor = False
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(29, 122)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(70, 15)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "VBW (Mhz):"
		Me.LbDataType.BackColor = System.Drawing.SystemColors.Control
		Me.LbDataType.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbDataType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbDataType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbDataType.Location = New System.Drawing.Point(15, 97)
		Me.LbDataType.Name = "LbDataType"
		Me.LbDataType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbDataType.Size = New System.Drawing.Size(81, 19)
		Me.LbDataType.TabIndex = 3
		Me.LbDataType.Text = "Amplitude Units"
		Me.LbDataType.Visible = False
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(29, 151)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(70, 15)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "RBW (Mhz):"
		Me.TxtResolutionBW.AcceptsReturn = True
		Me.TxtResolutionBW.BackColor = System.Drawing.SystemColors.Window
		Me.TxtResolutionBW.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtResolutionBW.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtResolutionBW.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtResolutionBW.Location = New System.Drawing.Point(99, 146)
		Me.TxtResolutionBW.MaxLength = 0
		Me.TxtResolutionBW.Name = "TxtResolutionBW"
		Me.TxtResolutionBW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtResolutionBW.Size = New System.Drawing.Size(59, 20)
		Me.TxtResolutionBW.TabIndex = 7
		Me.TxtResolutionBW.Text = "0"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(322, 189)
		Me.Controls.Add(Me.TxtResolutionBW)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.TxtVideoBW)
		Me.Controls.Add(Me.CmbYUnitTypes)
		Me.Controls.Add(Me.ChkMatchAvgtoRBW)
		Me.Controls.Add(Me.ChkDoNotUsePreAmp)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.LbDataType)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 26)
		Me.Name = "FrmUserMenu"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "SpetrumAnalyzer User Menu"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents TxtResolutionBW As System.Windows.Forms.TextBox
#End Region 
End Class
