<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFMRTC
    Inherits ucGenericForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip

    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
    Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
    Public WithEvents txtFieldAngle As System.Windows.Forms.TextBox
    Public WithEvents cmbPlotOpt As System.Windows.Forms.ComboBox
    Public WithEvents txtFieldInc As System.Windows.Forms.TextBox
    Public WithEvents txtFieldTo As System.Windows.Forms.TextBox
    Public WithEvents txtFieldFrom As System.Windows.Forms.TextBox
    Public WithEvents lblCapFieldto As System.Windows.Forms.Label
    Public WithEvents lblCapFieldFrom As System.Windows.Forms.Label
    Public WithEvents lblCapFieldInc As System.Windows.Forms.Label
    Public WithEvents fmeField As System.Windows.Forms.GroupBox
    Public WithEvents btnPreConditioning As FMRApp.CheckedButton
    Public WithEvents cmdDefineResults As FMRApp.CheckedButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblCapPlotMode As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFMRTC))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParams = New System.Windows.Forms.Panel()
        Me.txtAverages = New System.Windows.Forms.TextBox()
        Me.fmeFrequency = New System.Windows.Forms.GroupBox()
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox()
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox()
        Me.txtFreqInc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtFieldAngle = New System.Windows.Forms.TextBox()
        Me.cmbPlotOpt = New System.Windows.Forms.ComboBox()
        Me.fmeField = New System.Windows.Forms.GroupBox()
        Me.txtFieldInc = New System.Windows.Forms.TextBox()
        Me.txtFieldTo = New System.Windows.Forms.TextBox()
        Me.txtFieldFrom = New System.Windows.Forms.TextBox()
        Me.lblCapFieldto = New System.Windows.Forms.Label()
        Me.lblCapFieldFrom = New System.Windows.Forms.Label()
        Me.lblCapFieldInc = New System.Windows.Forms.Label()
        Me.btnPreConditioning = New FMRApp.CheckedButton()
        Me.cmdDefineResults = New FMRApp.CheckedButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblCapPlotMode = New System.Windows.Forms.Label()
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
        Me.pnlParamResult.Panel1.Controls.Add(Me.pnlParams)
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 444)
        Me.pnlParamResult.SplitterDistance = 231
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 207)
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(503, 162)
        '
        'pnlMain
        '
        Me.pnlMain.Size = New System.Drawing.Size(832, 444)
        Me.pnlMain.SplitterDistance = 505
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(505, 444)
        '
        'grfResults
        '
        Me.grfResults.Size = New System.Drawing.Size(503, 165)
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(300, 225)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.txtFieldAngle)
        Me.pnlParams.Controls.Add(Me.cmbPlotOpt)
        Me.pnlParams.Controls.Add(Me.fmeField)
        Me.pnlParams.Controls.Add(Me.btnPreConditioning)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Controls.Add(Me.Label7)
        Me.pnlParams.Controls.Add(Me.lblCapPlotMode)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(0, 0)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(321, 229)
        Me.pnlParams.TabIndex = 13
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(97, 2)
        Me.txtAverages.MaxLength = 0
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 30
        Me.txtAverages.Tag = "MaxRes"
        '
        'fmeFrequency
        '
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyFrom)
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyTo)
        Me.fmeFrequency.Controls.Add(Me.txtFreqInc)
        Me.fmeFrequency.Controls.Add(Me.Label1)
        Me.fmeFrequency.Controls.Add(Me.Label5)
        Me.fmeFrequency.Controls.Add(Me.Label6)
        Me.fmeFrequency.Location = New System.Drawing.Point(29, 68)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(257, 49)
        Me.fmeFrequency.TabIndex = 23
        Me.fmeFrequency.TabStop = False
        Me.fmeFrequency.Text = "Frequency"
        '
        'txtFrequencyFrom
        '
        Me.txtFrequencyFrom.AcceptsReturn = True
        Me.txtFrequencyFrom.Location = New System.Drawing.Point(10, 26)
        Me.txtFrequencyFrom.MaxLength = 0
        Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
        Me.txtFrequencyFrom.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyFrom.TabIndex = 26
        Me.txtFrequencyFrom.Tag = "MaxRes"
        '
        'txtFrequencyTo
        '
        Me.txtFrequencyTo.AcceptsReturn = True
        Me.txtFrequencyTo.Location = New System.Drawing.Point(98, 26)
        Me.txtFrequencyTo.MaxLength = 0
        Me.txtFrequencyTo.Name = "txtFrequencyTo"
        Me.txtFrequencyTo.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyTo.TabIndex = 25
        Me.txtFrequencyTo.Tag = "MaxRes"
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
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
        'txtFieldAngle
        '
        Me.txtFieldAngle.AcceptsReturn = True
        Me.txtFieldAngle.Location = New System.Drawing.Point(97, 23)
        Me.txtFieldAngle.MaxLength = 0
        Me.txtFieldAngle.Name = "txtFieldAngle"
        Me.txtFieldAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldAngle.TabIndex = 22
        Me.txtFieldAngle.Tag = "MaxRes"
        '
        'cmbPlotOpt
        '
        Me.cmbPlotOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlotOpt.Items.AddRange(New Object() {"Spectrum", "Peak Amplitude", "Peak Frequency", "Peak Width"})
        Me.cmbPlotOpt.Location = New System.Drawing.Point(97, 44)
        Me.cmbPlotOpt.Name = "cmbPlotOpt"
        Me.cmbPlotOpt.Size = New System.Drawing.Size(187, 21)
        Me.cmbPlotOpt.TabIndex = 21
        '
        'fmeField
        '
        Me.fmeField.Controls.Add(Me.txtFieldInc)
        Me.fmeField.Controls.Add(Me.txtFieldTo)
        Me.fmeField.Controls.Add(Me.txtFieldFrom)
        Me.fmeField.Controls.Add(Me.lblCapFieldto)
        Me.fmeField.Controls.Add(Me.lblCapFieldFrom)
        Me.fmeField.Controls.Add(Me.lblCapFieldInc)
        Me.fmeField.Location = New System.Drawing.Point(29, 120)
        Me.fmeField.Name = "fmeField"
        Me.fmeField.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeField.Size = New System.Drawing.Size(257, 51)
        Me.fmeField.TabIndex = 14
        Me.fmeField.TabStop = False
        Me.fmeField.Text = "Field"
        '
        'txtFieldInc
        '
        Me.txtFieldInc.AcceptsReturn = True
        Me.txtFieldInc.Location = New System.Drawing.Point(180, 26)
        Me.txtFieldInc.MaxLength = 0
        Me.txtFieldInc.Name = "txtFieldInc"
        Me.txtFieldInc.Size = New System.Drawing.Size(53, 20)
        Me.txtFieldInc.TabIndex = 17
        Me.txtFieldInc.Tag = "FieldInc"
        '
        'txtFieldTo
        '
        Me.txtFieldTo.AcceptsReturn = True
        Me.txtFieldTo.Location = New System.Drawing.Point(98, 26)
        Me.txtFieldTo.MaxLength = 0
        Me.txtFieldTo.Name = "txtFieldTo"
        Me.txtFieldTo.Size = New System.Drawing.Size(53, 20)
        Me.txtFieldTo.TabIndex = 16
        Me.txtFieldTo.Tag = "FieldTo"
        '
        'txtFieldFrom
        '
        Me.txtFieldFrom.AcceptsReturn = True
        Me.txtFieldFrom.Location = New System.Drawing.Point(10, 26)
        Me.txtFieldFrom.MaxLength = 0
        Me.txtFieldFrom.Name = "txtFieldFrom"
        Me.txtFieldFrom.Size = New System.Drawing.Size(53, 20)
        Me.txtFieldFrom.TabIndex = 15
        Me.txtFieldFrom.Tag = "FieldFrom"
        '
        'lblCapFieldto
        '
        Me.lblCapFieldto.AutoSize = True
        Me.lblCapFieldto.Location = New System.Drawing.Point(105, 12)
        Me.lblCapFieldto.Name = "lblCapFieldto"
        Me.lblCapFieldto.Size = New System.Drawing.Size(43, 13)
        Me.lblCapFieldto.TabIndex = 20
        Me.lblCapFieldto.Text = "To (Oe)"
        Me.lblCapFieldto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapFieldFrom
        '
        Me.lblCapFieldFrom.AutoSize = True
        Me.lblCapFieldFrom.Location = New System.Drawing.Point(17, 12)
        Me.lblCapFieldFrom.Name = "lblCapFieldFrom"
        Me.lblCapFieldFrom.Size = New System.Drawing.Size(53, 13)
        Me.lblCapFieldFrom.TabIndex = 19
        Me.lblCapFieldFrom.Text = "From (Oe)"
        Me.lblCapFieldFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapFieldInc
        '
        Me.lblCapFieldInc.AutoSize = True
        Me.lblCapFieldInc.Location = New System.Drawing.Point(175, 12)
        Me.lblCapFieldInc.Name = "lblCapFieldInc"
        Me.lblCapFieldInc.Size = New System.Drawing.Size(77, 13)
        Me.lblCapFieldInc.TabIndex = 18
        Me.lblCapFieldInc.Text = "Increment (Oe)"
        Me.lblCapFieldInc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnPreConditioning
        '
        Me.btnPreConditioning.Checked = False
        Me.btnPreConditioning.Image = CType(resources.GetObject("btnPreConditioning.Image"), System.Drawing.Image)
        Me.btnPreConditioning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPreConditioning.Location = New System.Drawing.Point(151, 2)
        Me.btnPreConditioning.Name = "btnPreConditioning"
        Me.btnPreConditioning.Size = New System.Drawing.Size(133, 37)
        Me.btnPreConditioning.TabIndex = 33
        Me.btnPreConditioning.Text = "Preconditioning"
        Me.btnPreConditioning.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(29, 172)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(117, 39)
        Me.cmdDefineResults.TabIndex = 31
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(44, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Averages"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Field Angle (deg)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapPlotMode
        '
        Me.lblCapPlotMode.AutoSize = True
        Me.lblCapPlotMode.Location = New System.Drawing.Point(71, 48)
        Me.lblCapPlotMode.Name = "lblCapPlotMode"
        Me.lblCapPlotMode.Size = New System.Drawing.Size(25, 13)
        Me.lblCapPlotMode.TabIndex = 32
        Me.lblCapPlotMode.Text = "Plot"
        '
        'ucFMRTC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Location = New System.Drawing.Point(1321, 305)
        Me.Name = "ucFMRTC"
        Me.Size = New System.Drawing.Size(832, 444)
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
End Class
