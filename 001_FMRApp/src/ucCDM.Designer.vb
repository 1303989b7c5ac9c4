<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCDM
    Inherits Quasi97.ucGenericTestForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents txtXZAngle As System.Windows.Forms.TextBox
    Public WithEvents txtXYAngle As System.Windows.Forms.TextBox
    Public WithEvents txtField As System.Windows.Forms.TextBox
    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtPreTestXYAngle As System.Windows.Forms.TextBox
    Public WithEvents txtPreTestXZAngle As System.Windows.Forms.TextBox
    Public WithEvents txtPreTestField As System.Windows.Forms.TextBox
    Public WithEvents txtWaveVelocity As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
    Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
    Public WithEvents cmdDefineResults As CheckedButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucCDM))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParams = New System.Windows.Forms.Panel
        Me.txtXZAngle = New System.Windows.Forms.TextBox
        Me.txtXYAngle = New System.Windows.Forms.TextBox
        Me.txtField = New System.Windows.Forms.TextBox
        Me.txtAverages = New System.Windows.Forms.TextBox
        Me.txtPreTestXYAngle = New System.Windows.Forms.TextBox
        Me.txtPreTestXZAngle = New System.Windows.Forms.TextBox
        Me.txtPreTestField = New System.Windows.Forms.TextBox
        Me.txtWaveVelocity = New System.Windows.Forms.TextBox
        Me.fmeFrequency = New System.Windows.Forms.GroupBox
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox
        Me.txtFreqInc = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdDefineResults = New CheckedButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.Panel1.SuspendLayout()
        Me.pnlMain.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResult.Panel2.SuspendLayout()
        Me.pnlParamResult.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        Me.fmeFrequency.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 178)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(437, 330)
        Me.pnlMain.SplitterDistance = 110
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 330)
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(300, 230)
        Me.pnlParams.Controls.Add(Me.txtXZAngle)
        Me.pnlParams.Controls.Add(Me.txtXYAngle)
        Me.pnlParams.Controls.Add(Me.txtField)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.txtPreTestXYAngle)
        Me.pnlParams.Controls.Add(Me.txtPreTestXZAngle)
        Me.pnlParams.Controls.Add(Me.txtPreTestField)
        Me.pnlParams.Controls.Add(Me.txtWaveVelocity)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label2)
        Me.pnlParams.Controls.Add(Me.Label4)
        Me.pnlParams.Controls.Add(Me.Label7)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Controls.Add(Me.Label8)
        Me.pnlParams.Controls.Add(Me.Label9)
        Me.pnlParams.Controls.Add(Me.Label10)
        Me.pnlParams.Controls.Add(Me.Label11)
        Me.pnlParams.Location = New System.Drawing.Point(456, 2)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(301, 232)
        Me.pnlParams.TabIndex = 12
        '
        'txtXZAngle
        '
        Me.txtXZAngle.AcceptsReturn = True
        Me.txtXZAngle.Location = New System.Drawing.Point(187, 200)
        Me.txtXZAngle.MaxLength = 0
        Me.txtXZAngle.Name = "txtXZAngle"
        Me.txtXZAngle.Size = New System.Drawing.Size(48, 20)
        Me.txtXZAngle.TabIndex = 27
        Me.txtXZAngle.Tag = "MaxTime"
        Me.txtXZAngle.Visible = False
        '
        'txtXYAngle
        '
        Me.txtXYAngle.AcceptsReturn = True
        Me.txtXYAngle.Location = New System.Drawing.Point(148, 61)
        Me.txtXYAngle.Name = "txtXYAngle"
        Me.txtXYAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXYAngle.TabIndex = 26
        Me.txtXYAngle.Tag = "Bias"
        '
        'txtField
        '
        Me.txtField.AcceptsReturn = True
        Me.txtField.Location = New System.Drawing.Point(148, 80)
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(49, 20)
        Me.txtField.TabIndex = 25
        Me.txtField.Tag = "MaxRes"
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(148, 42)
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 24
        Me.txtAverages.Tag = "MaxRes"
        '
        'txtPreTestXYAngle
        '
        Me.txtPreTestXYAngle.AcceptsReturn = True
        Me.txtPreTestXYAngle.Location = New System.Drawing.Point(148, 4)
        Me.txtPreTestXYAngle.Name = "txtPreTestXYAngle"
        Me.txtPreTestXYAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtPreTestXYAngle.TabIndex = 23
        Me.txtPreTestXYAngle.Tag = "Bias"
        '
        'txtPreTestXZAngle
        '
        Me.txtPreTestXZAngle.AcceptsReturn = True
        Me.txtPreTestXZAngle.Location = New System.Drawing.Point(187, 179)
        Me.txtPreTestXZAngle.MaxLength = 0
        Me.txtPreTestXZAngle.Name = "txtPreTestXZAngle"
        Me.txtPreTestXZAngle.Size = New System.Drawing.Size(48, 20)
        Me.txtPreTestXZAngle.TabIndex = 22
        Me.txtPreTestXZAngle.Tag = "Bias"
        Me.txtPreTestXZAngle.Visible = False
        '
        'txtPreTestField
        '
        Me.txtPreTestField.AcceptsReturn = True
        Me.txtPreTestField.Location = New System.Drawing.Point(148, 23)
        Me.txtPreTestField.Name = "txtPreTestField"
        Me.txtPreTestField.Size = New System.Drawing.Size(49, 20)
        Me.txtPreTestField.TabIndex = 21
        Me.txtPreTestField.Tag = "MaxRes"
        '
        'txtWaveVelocity
        '
        Me.txtWaveVelocity.AcceptsReturn = True
        Me.txtWaveVelocity.Location = New System.Drawing.Point(148, 99)
        Me.txtWaveVelocity.Name = "txtWaveVelocity"
        Me.txtWaveVelocity.Size = New System.Drawing.Size(49, 20)
        Me.txtWaveVelocity.TabIndex = 20
        Me.txtWaveVelocity.Tag = "MaxRes"
        '
        'fmeFrequency
        '
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyFrom)
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyTo)
        Me.fmeFrequency.Controls.Add(Me.txtFreqInc)
        Me.fmeFrequency.Controls.Add(Me.Label1)
        Me.fmeFrequency.Controls.Add(Me.Label5)
        Me.fmeFrequency.Controls.Add(Me.Label6)
        Me.fmeFrequency.Location = New System.Drawing.Point(7, 124)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(283, 49)
        Me.fmeFrequency.TabIndex = 13
        Me.fmeFrequency.TabStop = False
        Me.fmeFrequency.Text = "Frequency"
        '
        'txtFrequencyFrom
        '
        Me.txtFrequencyFrom.AcceptsReturn = True
        Me.txtFrequencyFrom.Location = New System.Drawing.Point(10, 28)
        Me.txtFrequencyFrom.MaxLength = 0
        Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
        Me.txtFrequencyFrom.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyFrom.TabIndex = 16
        Me.txtFrequencyFrom.Tag = "MaxRes"
        '
        'txtFrequencyTo
        '
        Me.txtFrequencyTo.AcceptsReturn = True
        Me.txtFrequencyTo.Location = New System.Drawing.Point(98, 28)
        Me.txtFrequencyTo.MaxLength = 0
        Me.txtFrequencyTo.Name = "txtFrequencyTo"
        Me.txtFrequencyTo.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyTo.TabIndex = 15
        Me.txtFrequencyTo.Tag = "MaxRes"
        '
        'txtFreqInc
        '
        Me.txtFreqInc.AcceptsReturn = True
        Me.txtFreqInc.Location = New System.Drawing.Point(180, 28)
        Me.txtFreqInc.MaxLength = 0
        Me.txtFreqInc.Name = "txtFreqInc"
        Me.txtFreqInc.Size = New System.Drawing.Size(48, 20)
        Me.txtFreqInc.TabIndex = 14
        Me.txtFreqInc.Tag = "MaxRes"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(98, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "To (GHz)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(202, 4)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(88, 38)
        Me.cmdDefineResults.TabIndex = 28
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(58, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Magnet XZ Angle (Deg):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label2.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(46, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Magnet Angle (deg)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(94, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Field (Oe)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(94, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Averages"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(143, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Pre-Test Magnet Angle (deg)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 182)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(165, 13)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Pre-Test Magnet XZ Angle (Deg):"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label9.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(51, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(95, 13)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Pre-Test Field (Oe)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(70, 102)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 13)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Wave Velocity"
        '
        'ucCDM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.pnlParams)
        Me.Name = "ucCDM"
        Me.Size = New System.Drawing.Size(813, 454)
        Me.Controls.SetChildIndex(Me.pnlParams, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlMain.Panel1.ResumeLayout(False)
        Me.pnlMain.Panel2.ResumeLayout(False)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlParamResult.Panel2.ResumeLayout(False)
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlParamResult.ResumeLayout(False)
        Me.pnlParams.ResumeLayout(False)
        Me.pnlParams.PerformLayout()
        Me.fmeFrequency.ResumeLayout(False)
        Me.fmeFrequency.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
