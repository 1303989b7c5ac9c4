<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucRPLT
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtField As System.Windows.Forms.TextBox
    Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
    Public WithEvents txtXYAngle As System.Windows.Forms.TextBox
    Public WithEvents cmdDefineResults As CheckedButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblCapFieldAngle As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucRPLT))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParams = New System.Windows.Forms.Panel()
        Me.txtAverages = New System.Windows.Forms.TextBox()
        Me.txtField = New System.Windows.Forms.TextBox()
        Me.fmeFrequency = New System.Windows.Forms.GroupBox()
        Me.txtFreqInc = New System.Windows.Forms.TextBox()
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox()
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtXYAngle = New System.Windows.Forms.TextBox()
        Me.cmdDefineResults = New FMRApp.CheckedButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblCapFieldAngle = New System.Windows.Forms.Label()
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
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(679, 456)
        Me.pnlMain.SplitterDistance = 352
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 456)
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(330, 150)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.txtField)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.txtXYAngle)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Controls.Add(Me.Label7)
        Me.pnlParams.Controls.Add(Me.lblCapFieldAngle)
        Me.pnlParams.Location = New System.Drawing.Point(541, 2)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(336, 156)
        Me.pnlParams.TabIndex = 10
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(120, 31)
        Me.txtAverages.MaxLength = 0
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 20
        Me.txtAverages.Tag = "MaxRes"
        '
        'txtField
        '
        Me.txtField.AcceptsReturn = True
        Me.txtField.Location = New System.Drawing.Point(120, 10)
        Me.txtField.MaxLength = 0
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(49, 20)
        Me.txtField.TabIndex = 19
        Me.txtField.Tag = "MaxRes"
        '
        'fmeFrequency
        '
        Me.fmeFrequency.Controls.Add(Me.txtFreqInc)
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyTo)
        Me.fmeFrequency.Controls.Add(Me.txtFrequencyFrom)
        Me.fmeFrequency.Controls.Add(Me.Label6)
        Me.fmeFrequency.Controls.Add(Me.Label5)
        Me.fmeFrequency.Controls.Add(Me.Label1)
        Me.fmeFrequency.Location = New System.Drawing.Point(22, 80)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(283, 49)
        Me.fmeFrequency.TabIndex = 12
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
        Me.txtFreqInc.TabIndex = 15
        Me.txtFreqInc.Tag = "MaxRes"
        '
        'txtFrequencyTo
        '
        Me.txtFrequencyTo.AcceptsReturn = True
        Me.txtFrequencyTo.Location = New System.Drawing.Point(98, 26)
        Me.txtFrequencyTo.MaxLength = 0
        Me.txtFrequencyTo.Name = "txtFrequencyTo"
        Me.txtFrequencyTo.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyTo.TabIndex = 14
        Me.txtFrequencyTo.Tag = "MaxRes"
        '
        'txtFrequencyFrom
        '
        Me.txtFrequencyFrom.AcceptsReturn = True
        Me.txtFrequencyFrom.Location = New System.Drawing.Point(10, 26)
        Me.txtFrequencyFrom.MaxLength = 0
        Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
        Me.txtFrequencyFrom.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyFrom.TabIndex = 13
        Me.txtFrequencyFrom.Tag = "MaxRes"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(98, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "To (GHz)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtXYAngle
        '
        Me.txtXYAngle.AcceptsReturn = True
        Me.txtXYAngle.Location = New System.Drawing.Point(120, 52)
        Me.txtXYAngle.MaxLength = 0
        Me.txtXYAngle.Name = "txtXYAngle"
        Me.txtXYAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXYAngle.TabIndex = 11
        Me.txtXYAngle.Tag = "Bias"
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(190, 10)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(117, 39)
        Me.cmdDefineResults.TabIndex = 21
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(62, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Averages"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(62, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Field (Oe)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapFieldAngle
        '
        Me.lblCapFieldAngle.AutoSize = True
        Me.lblCapFieldAngle.Location = New System.Drawing.Point(28, 55)
        Me.lblCapFieldAngle.Name = "lblCapFieldAngle"
        Me.lblCapFieldAngle.Size = New System.Drawing.Size(86, 13)
        Me.lblCapFieldAngle.TabIndex = 22
        Me.lblCapFieldAngle.Text = "Field Angle (deg)"
        Me.lblCapFieldAngle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ucRPLT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParams)
        Me.Location = New System.Drawing.Point(1303, 289)
        Me.Name = "ucRPLT"
        Me.Size = New System.Drawing.Size(876, 716)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlParams, 0)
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
