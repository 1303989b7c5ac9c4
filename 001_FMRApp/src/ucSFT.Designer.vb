<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSFT
    Inherits FMRApp.ucGenericForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents txtXZAngle As System.Windows.Forms.TextBox
    Public WithEvents txtXYAngle As System.Windows.Forms.TextBox
    Public WithEvents chkAutoDetectSFT As System.Windows.Forms.CheckBox
    Public WithEvents txtSaturationField As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
    Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
    Public WithEvents txtFieldInc As System.Windows.Forms.TextBox
    Public WithEvents txtFieldFrom As System.Windows.Forms.TextBox
    Public WithEvents txtFieldTo As System.Windows.Forms.TextBox
    Public WithEvents txtDiscrete As System.Windows.Forms.TextBox
    Public WithEvents chkEnabDiscrete As System.Windows.Forms.CheckBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents fmeField As System.Windows.Forms.GroupBox
    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtSFTThreshold As System.Windows.Forms.TextBox
    Public WithEvents cmdDefineResults As CheckedButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblCapThreshold As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSFT))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParams = New System.Windows.Forms.Panel()
        Me.txtXZAngle = New System.Windows.Forms.TextBox()
        Me.txtXYAngle = New System.Windows.Forms.TextBox()
        Me.chkAutoDetectSFT = New System.Windows.Forms.CheckBox()
        Me.txtSaturationField = New System.Windows.Forms.TextBox()
        Me.fmeFrequency = New System.Windows.Forms.GroupBox()
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox()
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox()
        Me.txtFreqInc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.fmeField = New System.Windows.Forms.GroupBox()
        Me.txtFieldInc = New System.Windows.Forms.TextBox()
        Me.txtFieldFrom = New System.Windows.Forms.TextBox()
        Me.txtFieldTo = New System.Windows.Forms.TextBox()
        Me.txtDiscrete = New System.Windows.Forms.TextBox()
        Me.chkEnabDiscrete = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAverages = New System.Windows.Forms.TextBox()
        Me.txtSFTThreshold = New System.Windows.Forms.TextBox()
        Me.cmdDefineResults = New FMRApp.CheckedButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCapThreshold = New System.Windows.Forms.Label()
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
        Me.pnlParamResult.Size = New System.Drawing.Size(353, 652)
        Me.pnlParamResult.SplitterDistance = 289
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(351, 357)
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(465, 267)
        '
        'pnlMain
        '
        Me.pnlMain.Size = New System.Drawing.Size(824, 652)
        Me.pnlMain.SplitterDistance = 467
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(467, 652)
        '
        'grfResults
        '
        Me.grfResults.Size = New System.Drawing.Size(465, 268)
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(350, 285)
        Me.pnlParams.Controls.Add(Me.txtXZAngle)
        Me.pnlParams.Controls.Add(Me.txtXYAngle)
        Me.pnlParams.Controls.Add(Me.chkAutoDetectSFT)
        Me.pnlParams.Controls.Add(Me.txtSaturationField)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.fmeField)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.txtSFTThreshold)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label2)
        Me.pnlParams.Controls.Add(Me.Label4)
        Me.pnlParams.Controls.Add(Me.Label10)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Controls.Add(Me.lblCapThreshold)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(0, 0)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(351, 287)
        Me.pnlParams.TabIndex = 13
        '
        'txtXZAngle
        '
        Me.txtXZAngle.AcceptsReturn = True
        Me.txtXZAngle.Location = New System.Drawing.Point(169, 239)
        Me.txtXZAngle.MaxLength = 0
        Me.txtXZAngle.Name = "txtXZAngle"
        Me.txtXZAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXZAngle.TabIndex = 37
        Me.txtXZAngle.Tag = "MaxTime"
        Me.txtXZAngle.Visible = False
        '
        'txtXYAngle
        '
        Me.txtXYAngle.AcceptsReturn = True
        Me.txtXYAngle.Location = New System.Drawing.Point(124, 28)
        Me.txtXYAngle.MaxLength = 0
        Me.txtXYAngle.Name = "txtXYAngle"
        Me.txtXYAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXYAngle.TabIndex = 36
        Me.txtXYAngle.Tag = "Bias"
        '
        'chkAutoDetectSFT
        '
        Me.chkAutoDetectSFT.Location = New System.Drawing.Point(41, 179)
        Me.chkAutoDetectSFT.Name = "chkAutoDetectSFT"
        Me.chkAutoDetectSFT.Size = New System.Drawing.Size(101, 15)
        Me.chkAutoDetectSFT.TabIndex = 33
        Me.chkAutoDetectSFT.Text = "Auto Detect SFT"
        '
        'txtSaturationField
        '
        Me.txtSaturationField.AcceptsReturn = True
        Me.txtSaturationField.Location = New System.Drawing.Point(169, 216)
        Me.txtSaturationField.MaxLength = 0
        Me.txtSaturationField.Name = "txtSaturationField"
        Me.txtSaturationField.Size = New System.Drawing.Size(49, 20)
        Me.txtSaturationField.TabIndex = 32
        Me.txtSaturationField.Tag = "MaxRes"
        '
        'fmeFrequency
        '
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyFrom)
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyTo)
        Me.fmeFrequency.Controls.Add(Me.txtFreqInc)
        Me.fmeFrequency.Controls.Add(Me.Label1)
        Me.fmeFrequency.Controls.Add(Me.Label5)
        Me.fmeFrequency.Controls.Add(Me.Label6)
        Me.fmeFrequency.Location = New System.Drawing.Point(26, 48)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(283, 49)
        Me.fmeFrequency.TabIndex = 25
        Me.fmeFrequency.TabStop = False
        Me.fmeFrequency.Text = "Frequency"
        '
        'txtFrequencyFrom
        '
        Me.txtFrequencyFrom.AcceptsReturn = True
        Me.txtFrequencyFrom.Location = New System.Drawing.Point(10, 26)
        Me.txtFrequencyFrom.MaxLength = 0
        Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
        Me.txtFrequencyFrom.Size = New System.Drawing.Size(49, 20)
        Me.txtFrequencyFrom.TabIndex = 28
        Me.txtFrequencyFrom.Tag = "MaxRes"
        '
        'txtFrequencyTo
        '
        Me.txtFrequencyTo.AcceptsReturn = True
        Me.txtFrequencyTo.Location = New System.Drawing.Point(97, 26)
        Me.txtFrequencyTo.MaxLength = 0
        Me.txtFrequencyTo.Name = "txtFrequencyTo"
        Me.txtFrequencyTo.Size = New System.Drawing.Size(49, 20)
        Me.txtFrequencyTo.TabIndex = 27
        Me.txtFrequencyTo.Tag = "MaxRes"
        '
        'txtFreqInc
        '
        Me.txtFreqInc.AcceptsReturn = True
        Me.txtFreqInc.Location = New System.Drawing.Point(184, 26)
        Me.txtFreqInc.MaxLength = 0
        Me.txtFreqInc.Name = "txtFreqInc"
        Me.txtFreqInc.Size = New System.Drawing.Size(49, 20)
        Me.txtFreqInc.TabIndex = 26
        Me.txtFreqInc.Tag = "MaxRes"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(98, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "To (GHz)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fmeField
        '
        Me.fmeField.Controls.Add(Me.txtFieldInc)
        Me.fmeField.Controls.Add(Me.txtFieldFrom)
        Me.fmeField.Controls.Add(Me.txtFieldTo)
        Me.fmeField.Controls.Add(Me.txtDiscrete)
        Me.fmeField.Controls.Add(Me.chkEnabDiscrete)
        Me.fmeField.Controls.Add(Me.Label9)
        Me.fmeField.Controls.Add(Me.Label8)
        Me.fmeField.Controls.Add(Me.Label7)
        Me.fmeField.Location = New System.Drawing.Point(26, 98)
        Me.fmeField.Name = "fmeField"
        Me.fmeField.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeField.Size = New System.Drawing.Size(283, 77)
        Me.fmeField.TabIndex = 16
        Me.fmeField.TabStop = False
        Me.fmeField.Text = "Field Magnitude"
        '
        'txtFieldInc
        '
        Me.txtFieldInc.AcceptsReturn = True
        Me.txtFieldInc.Location = New System.Drawing.Point(182, 26)
        Me.txtFieldInc.MaxLength = 0
        Me.txtFieldInc.Name = "txtFieldInc"
        Me.txtFieldInc.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldInc.TabIndex = 21
        Me.txtFieldInc.Tag = "MaxRes"
        '
        'txtFieldFrom
        '
        Me.txtFieldFrom.AcceptsReturn = True
        Me.txtFieldFrom.Location = New System.Drawing.Point(12, 26)
        Me.txtFieldFrom.MaxLength = 0
        Me.txtFieldFrom.Name = "txtFieldFrom"
        Me.txtFieldFrom.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldFrom.TabIndex = 20
        Me.txtFieldFrom.Tag = "MaxRes"
        '
        'txtFieldTo
        '
        Me.txtFieldTo.AcceptsReturn = True
        Me.txtFieldTo.Location = New System.Drawing.Point(97, 26)
        Me.txtFieldTo.MaxLength = 0
        Me.txtFieldTo.Name = "txtFieldTo"
        Me.txtFieldTo.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldTo.TabIndex = 19
        Me.txtFieldTo.Tag = "MaxRes"
        '
        'txtDiscrete
        '
        Me.txtDiscrete.AcceptsReturn = True
        Me.txtDiscrete.Location = New System.Drawing.Point(97, 47)
        Me.txtDiscrete.MaxLength = 0
        Me.txtDiscrete.Name = "txtDiscrete"
        Me.txtDiscrete.Size = New System.Drawing.Size(178, 20)
        Me.txtDiscrete.TabIndex = 18
        '
        'chkEnabDiscrete
        '
        Me.chkEnabDiscrete.AutoSize = True
        Me.chkEnabDiscrete.Location = New System.Drawing.Point(14, 50)
        Me.chkEnabDiscrete.Name = "chkEnabDiscrete"
        Me.chkEnabDiscrete.Size = New System.Drawing.Size(65, 17)
        Me.chkEnabDiscrete.TabIndex = 17
        Me.chkEnabDiscrete.Text = "Discrete"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(171, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Increment (Oe)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "From (Oe)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(99, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "To (Oe)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(124, 8)
        Me.txtAverages.MaxLength = 0
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 15
        Me.txtAverages.Tag = "MaxRes"
        '
        'txtSFTThreshold
        '
        Me.txtSFTThreshold.AcceptsReturn = True
        Me.txtSFTThreshold.Location = New System.Drawing.Point(169, 196)
        Me.txtSFTThreshold.MaxLength = 0
        Me.txtSFTThreshold.Name = "txtSFTThreshold"
        Me.txtSFTThreshold.Size = New System.Drawing.Size(49, 20)
        Me.txtSFTThreshold.TabIndex = 14
        Me.txtSFTThreshold.Tag = "MaxRes"
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(192, 6)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(117, 39)
        Me.cmdDefineResults.TabIndex = 38
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(44, 242)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Magnet XZ Angle (Deg):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label2.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Magnet Angle (deg)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(92, 219)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 13)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "Sat Field (Oe)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(74, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Averages"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapThreshold
        '
        Me.lblCapThreshold.AutoSize = True
        Me.lblCapThreshold.Location = New System.Drawing.Point(56, 199)
        Me.lblCapThreshold.Name = "lblCapThreshold"
        Me.lblCapThreshold.Size = New System.Drawing.Size(107, 13)
        Me.lblCapThreshold.TabIndex = 39
        Me.lblCapThreshold.Text = "Calc Threshold (Mhz)"
        Me.lblCapThreshold.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ucSFT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Location = New System.Drawing.Point(1306, 322)
        Me.Name = "ucSFT"
        Me.Size = New System.Drawing.Size(824, 652)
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
