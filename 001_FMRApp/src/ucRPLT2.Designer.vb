<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucRPLT2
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
	Public WithEvents txtAverages As System.Windows.Forms.TextBox
	Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
	Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
	Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
	Public WithEvents txtFieldTo As System.Windows.Forms.TextBox
	Public WithEvents txtFieldFrom As System.Windows.Forms.TextBox
	Public WithEvents txtFieldInc As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents fmeField As System.Windows.Forms.GroupBox
	Public WithEvents cmdDefineResults As CheckedButton
	Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucRPLT2))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.pnlParams = New System.Windows.Forms.Panel()
		Me.txtAverages = New System.Windows.Forms.TextBox()
		Me.fmeFrequency = New System.Windows.Forms.GroupBox()
		Me.txtFreqInc = New System.Windows.Forms.TextBox()
		Me.txtFrequencyTo = New System.Windows.Forms.TextBox()
		Me.txtFrequencyFrom = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.fmeField = New System.Windows.Forms.GroupBox()
		Me.txtFieldTo = New System.Windows.Forms.TextBox()
		Me.txtFieldFrom = New System.Windows.Forms.TextBox()
		Me.txtFieldInc = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.cmdDefineResults = New CheckedButton()
		Me.Label3 = New System.Windows.Forms.Label()
		CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlParamResult.Panel1.SuspendLayout()
		Me.pnlParamResult.Panel2.SuspendLayout()
		Me.pnlParamResult.SuspendLayout()
		CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlMain.Panel1.SuspendLayout()
		Me.pnlMain.Panel2.SuspendLayout()
		Me.pnlMain.SuspendLayout()
		CType(Me.pnlInfoPlot, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlInfoPlot.SuspendLayout()
		Me.pnlParams.SuspendLayout()
		Me.fmeFrequency.SuspendLayout()
		Me.fmeField.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlParamResult
		'
		'
		'pnlParamResult.Panel1
		'
		Me.pnlParamResult.Panel1.Controls.Add(Me.pnlParams)
		Me.pnlParamResult.Size = New System.Drawing.Size(323, 456)
		Me.pnlParamResult.SplitterDistance = 182
		'
		'tbResults
		'
		Me.tbResults.Size = New System.Drawing.Size(321, 268)
		'
		'grfdata
		'
		Me.grfdata.Size = New System.Drawing.Size(350, 168)
		'
		'pnlMain
		'
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlMain.Size = New System.Drawing.Size(679, 456)
		Me.pnlMain.SplitterDistance = 352
		'
		'pnlInfoPlot
		'
		Me.pnlInfoPlot.Size = New System.Drawing.Size(352, 456)
		'
		'grfResults
		'
		Me.grfResults.Size = New System.Drawing.Size(350, 171)
		'
		'pnlParams
		'
		Me.pnlParams.AutoScroll = True
		Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(300, 175)
		Me.pnlParams.Controls.Add(Me.txtAverages)
		Me.pnlParams.Controls.Add(Me.fmeFrequency)
		Me.pnlParams.Controls.Add(Me.fmeField)
		Me.pnlParams.Controls.Add(Me.cmdDefineResults)
		Me.pnlParams.Controls.Add(Me.Label3)
		Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlParams.Location = New System.Drawing.Point(0, 0)
		Me.pnlParams.Name = "pnlParams"
		Me.pnlParams.Size = New System.Drawing.Size(321, 180)
		Me.pnlParams.TabIndex = 13
		'
		'txtAverages
		'
		Me.txtAverages.AcceptsReturn = True
		Me.txtAverages.Location = New System.Drawing.Point(66, 11)
		Me.txtAverages.MaxLength = 0
		Me.txtAverages.Name = "txtAverages"
		Me.txtAverages.Size = New System.Drawing.Size(49, 20)
		Me.txtAverages.TabIndex = 30
		Me.txtAverages.Tag = "MaxRes"
		'
		'fmeFrequency
		'
		Me.fmeFrequency.Controls.Add(Me.txtFreqInc)
		Me.fmeFrequency.Controls.Add(Me.txtFrequencyTo)
		Me.fmeFrequency.Controls.Add(Me.txtFrequencyFrom)
		Me.fmeFrequency.Controls.Add(Me.Label6)
		Me.fmeFrequency.Controls.Add(Me.Label5)
		Me.fmeFrequency.Controls.Add(Me.Label1)
		Me.fmeFrequency.Location = New System.Drawing.Point(12, 42)
		Me.fmeFrequency.Name = "fmeFrequency"
		Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeFrequency.Size = New System.Drawing.Size(257, 49)
		Me.fmeFrequency.TabIndex = 21
		Me.fmeFrequency.TabStop = False
		Me.fmeFrequency.Text = "Frequency"
		'
		'txtFreqInc
		'
		Me.txtFreqInc.AcceptsReturn = True
		Me.txtFreqInc.Location = New System.Drawing.Point(180, 26)
		Me.txtFreqInc.MaxLength = 0
		Me.txtFreqInc.Name = "txtFreqInc"
		Me.txtFreqInc.Size = New System.Drawing.Size(53, 20)
		Me.txtFreqInc.TabIndex = 24
		Me.txtFreqInc.Tag = "MaxRes"
		'
		'txtFrequencyTo
		'
		Me.txtFrequencyTo.AcceptsReturn = True
		Me.txtFrequencyTo.Location = New System.Drawing.Point(98, 26)
		Me.txtFrequencyTo.MaxLength = 0
		Me.txtFrequencyTo.Name = "txtFrequencyTo"
		Me.txtFrequencyTo.Size = New System.Drawing.Size(53, 20)
		Me.txtFrequencyTo.TabIndex = 23
		Me.txtFrequencyTo.Tag = "MaxRes"
		'
		'txtFrequencyFrom
		'
		Me.txtFrequencyFrom.AcceptsReturn = True
		Me.txtFrequencyFrom.Location = New System.Drawing.Point(10, 26)
		Me.txtFrequencyFrom.MaxLength = 0
		Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
		Me.txtFrequencyFrom.Size = New System.Drawing.Size(53, 20)
		Me.txtFrequencyFrom.TabIndex = 22
		Me.txtFrequencyFrom.Tag = "MaxRes"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(98, 12)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(50, 13)
		Me.Label6.TabIndex = 27
		Me.Label6.Text = "To (GHz)"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(10, 12)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(60, 13)
		Me.Label5.TabIndex = 26
		Me.Label5.Text = "From (GHz)"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(167, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(85, 13)
		Me.Label1.TabIndex = 25
		Me.Label1.Text = "Increment (MHz)"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fmeField
		'
		Me.fmeField.Controls.Add(Me.txtFieldTo)
		Me.fmeField.Controls.Add(Me.txtFieldFrom)
		Me.fmeField.Controls.Add(Me.txtFieldInc)
		Me.fmeField.Controls.Add(Me.Label7)
		Me.fmeField.Controls.Add(Me.Label8)
		Me.fmeField.Controls.Add(Me.Label9)
		Me.fmeField.Location = New System.Drawing.Point(12, 92)
		Me.fmeField.Name = "fmeField"
		Me.fmeField.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeField.Size = New System.Drawing.Size(257, 51)
		Me.fmeField.TabIndex = 14
		Me.fmeField.TabStop = False
		Me.fmeField.Text = "Longitudinal Field"
		'
		'txtFieldTo
		'
		Me.txtFieldTo.AcceptsReturn = True
		Me.txtFieldTo.Location = New System.Drawing.Point(98, 26)
		Me.txtFieldTo.MaxLength = 0
		Me.txtFieldTo.Name = "txtFieldTo"
		Me.txtFieldTo.Size = New System.Drawing.Size(49, 20)
		Me.txtFieldTo.TabIndex = 17
		Me.txtFieldTo.Tag = "MaxRes"
		'
		'txtFieldFrom
		'
		Me.txtFieldFrom.AcceptsReturn = True
		Me.txtFieldFrom.Location = New System.Drawing.Point(12, 26)
		Me.txtFieldFrom.MaxLength = 0
		Me.txtFieldFrom.Name = "txtFieldFrom"
		Me.txtFieldFrom.Size = New System.Drawing.Size(49, 20)
		Me.txtFieldFrom.TabIndex = 16
		Me.txtFieldFrom.Tag = "MaxRes"
		'
		'txtFieldInc
		'
		Me.txtFieldInc.AcceptsReturn = True
		Me.txtFieldInc.Location = New System.Drawing.Point(182, 26)
		Me.txtFieldInc.MaxLength = 0
		Me.txtFieldInc.Name = "txtFieldInc"
		Me.txtFieldInc.Size = New System.Drawing.Size(49, 20)
		Me.txtFieldInc.TabIndex = 15
		Me.txtFieldInc.Tag = "MaxRes"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(99, 12)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(43, 13)
		Me.Label7.TabIndex = 20
		Me.Label7.Text = "To (Oe)"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(16, 12)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(53, 13)
		Me.Label8.TabIndex = 19
		Me.Label8.Text = "From (Oe)"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(171, 12)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(77, 13)
		Me.Label9.TabIndex = 18
		Me.Label9.Text = "Increment (Oe)"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'cmdDefineResults
		'
		Me.cmdDefineResults.Checked = False
		Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
		Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdDefineResults.Location = New System.Drawing.Point(148, 10)
		Me.cmdDefineResults.Name = "cmdDefineResults"
		Me.cmdDefineResults.Size = New System.Drawing.Size(121, 27)
		Me.cmdDefineResults.TabIndex = 31
		Me.cmdDefineResults.Text = "Result Definition"
		Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(14, 12)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(52, 13)
		Me.Label3.TabIndex = 32
		Me.Label3.Text = "Averages"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'ucRPLT2
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Location = New System.Drawing.Point(1332, 325)
		Me.Name = "ucRPLT2"
		Me.Size = New System.Drawing.Size(876, 533)
		Me.Controls.SetChildIndex(Me.pnlMain, 0)
		Me.pnlParamResult.Panel1.ResumeLayout(False)
		Me.pnlParamResult.Panel2.ResumeLayout(False)
		CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlParamResult.ResumeLayout(False)
		Me.pnlMain.Panel1.ResumeLayout(False)
		Me.pnlMain.Panel2.ResumeLayout(False)
		CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlMain.ResumeLayout(False)
		CType(Me.pnlInfoPlot, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlInfoPlot.ResumeLayout(False)
		Me.pnlParams.ResumeLayout(False)
		Me.pnlParams.PerformLayout()
		Me.fmeFrequency.ResumeLayout(False)
		Me.fmeFrequency.PerformLayout()
		Me.fmeField.ResumeLayout(False)
		Me.fmeField.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
