<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFMRS
    Inherits Quasi97.ucGenericTestForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents txtXZAngle As System.Windows.Forms.TextBox
    Public WithEvents txtXYAngle As System.Windows.Forms.TextBox
    Public WithEvents txtField As System.Windows.Forms.TextBox
    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
    Public WithEvents cmdOverlayPeakDet As System.Windows.Forms.Button
    Public WithEvents btnPreConditioning As FMRApp.CheckedButton
    Public WithEvents cmdDefineResults As FMRApp.CheckedButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents pnlParams As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFMRS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOverlayPeakDet = New System.Windows.Forms.Button()
        Me.pnlParams = New System.Windows.Forms.Panel()
        Me.txtXZAngle = New System.Windows.Forms.TextBox()
        Me.txtXYAngle = New System.Windows.Forms.TextBox()
        Me.txtField = New System.Windows.Forms.TextBox()
        Me.txtAverages = New System.Windows.Forms.TextBox()
        Me.fmeFrequency = New System.Windows.Forms.GroupBox()
        Me.txtFreqInc = New System.Windows.Forms.TextBox()
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox()
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnPreConditioning = New FMRApp.CheckedButton()
        Me.cmdDefineResults = New FMRApp.CheckedButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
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
        'cmdOverlayPeakDet
        '
        Me.cmdOverlayPeakDet.Location = New System.Drawing.Point(182, 35)
        Me.cmdOverlayPeakDet.Name = "cmdOverlayPeakDet"
        Me.cmdOverlayPeakDet.Size = New System.Drawing.Size(118, 27)
        Me.cmdOverlayPeakDet.TabIndex = 14
        Me.cmdOverlayPeakDet.Text = "Overlay Peak Detect"
        Me.ToolTip1.SetToolTip(Me.cmdOverlayPeakDet, "User for determination of bets peak width and Peak weight parameters")
        Me.cmdOverlayPeakDet.UseVisualStyleBackColor = True
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(300, 200)
        Me.pnlParams.Controls.Add(Me.txtXZAngle)
        Me.pnlParams.Controls.Add(Me.txtXYAngle)
        Me.pnlParams.Controls.Add(Me.txtField)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.cmdOverlayPeakDet)
        Me.pnlParams.Controls.Add(Me.btnPreConditioning)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label2)
        Me.pnlParams.Controls.Add(Me.Label4)
        Me.pnlParams.Controls.Add(Me.Label7)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Location = New System.Drawing.Point(514, 2)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(303, 200)
        Me.pnlParams.TabIndex = 13
        '
        'txtXZAngle
        '
        Me.txtXZAngle.AcceptsReturn = True
        Me.txtXZAngle.Location = New System.Drawing.Point(251, 164)
        Me.txtXZAngle.MaxLength = 0
        Me.txtXZAngle.Name = "txtXZAngle"
        Me.txtXZAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXZAngle.TabIndex = 25
        Me.txtXZAngle.Tag = "MaxTime"
        Me.txtXZAngle.Visible = False
        '
        'txtXYAngle
        '
        Me.txtXYAngle.AcceptsReturn = True
        Me.txtXYAngle.Location = New System.Drawing.Point(128, 4)
        Me.txtXYAngle.MaxLength = 0
        Me.txtXYAngle.Name = "txtXYAngle"
        Me.txtXYAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtXYAngle.TabIndex = 24
        Me.txtXYAngle.Tag = "Bias"
        '
        'txtField
        '
        Me.txtField.AcceptsReturn = True
        Me.txtField.Location = New System.Drawing.Point(128, 24)
        Me.txtField.MaxLength = 0
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(49, 20)
        Me.txtField.TabIndex = 23
        Me.txtField.Tag = "MaxRes"
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(128, 44)
        Me.txtAverages.MaxLength = 0
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 22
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
        Me.fmeFrequency.Location = New System.Drawing.Point(8, 68)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(292, 53)
        Me.fmeFrequency.TabIndex = 15
        Me.fmeFrequency.TabStop = False
        Me.fmeFrequency.Text = "Frequency"
        '
        'txtFreqInc
        '
        Me.txtFreqInc.AcceptsReturn = True
        Me.txtFreqInc.Location = New System.Drawing.Point(181, 26)
        Me.txtFreqInc.MaxLength = 0
        Me.txtFreqInc.Name = "txtFreqInc"
        Me.txtFreqInc.Size = New System.Drawing.Size(53, 20)
        Me.txtFreqInc.TabIndex = 18
        Me.txtFreqInc.Tag = "MaxRes"
        '
        'txtFrequencyTo
        '
        Me.txtFrequencyTo.AcceptsReturn = True
        Me.txtFrequencyTo.Location = New System.Drawing.Point(98, 26)
        Me.txtFrequencyTo.MaxLength = 0
        Me.txtFrequencyTo.Name = "txtFrequencyTo"
        Me.txtFrequencyTo.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyTo.TabIndex = 17
        Me.txtFrequencyTo.Tag = "MaxRes"
        '
        'txtFrequencyFrom
        '
        Me.txtFrequencyFrom.AcceptsReturn = True
        Me.txtFrequencyFrom.Location = New System.Drawing.Point(14, 26)
        Me.txtFrequencyFrom.MaxLength = 0
        Me.txtFrequencyFrom.Name = "txtFrequencyFrom"
        Me.txtFrequencyFrom.Size = New System.Drawing.Size(53, 20)
        Me.txtFrequencyFrom.TabIndex = 16
        Me.txtFrequencyFrom.Tag = "MaxRes"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(98, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "To (GHz)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(171, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnPreConditioning
        '
        Me.btnPreConditioning.Checked = False
        Me.btnPreConditioning.Image = CType(resources.GetObject("btnPreConditioning.Image"), System.Drawing.Image)
        Me.btnPreConditioning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPreConditioning.Location = New System.Drawing.Point(90, 127)
        Me.btnPreConditioning.Name = "btnPreConditioning"
        Me.btnPreConditioning.Size = New System.Drawing.Size(210, 31)
        Me.btnPreConditioning.TabIndex = 27
        Me.btnPreConditioning.Text = "Preconditioning"
        Me.btnPreConditioning.UseVisualStyleBackColor = True
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(182, 4)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(118, 29)
        Me.cmdDefineResults.TabIndex = 26
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDefineResults.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(125, 167)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Magnet XZ Angle (deg)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label2.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Magnet Angle (deg)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(70, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Field (Oe)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(70, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Averages"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ucFMRS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParams)
        Me.Location = New System.Drawing.Point(1322, 294)
        Me.Name = "ucFMRS"
        Me.Size = New System.Drawing.Size(819, 594)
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
