<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFMRSweep
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtFrequencyFrom As System.Windows.Forms.TextBox
	Public WithEvents txtFrequencyTo As System.Windows.Forms.TextBox
	Public WithEvents txtFreqInc As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents fmeFrequency As System.Windows.Forms.GroupBox
	Public WithEvents txtField As System.Windows.Forms.TextBox
	Public WithEvents cmbPlotOpt As System.Windows.Forms.ComboBox
	Public WithEvents grdSweep As System.Windows.Forms.DataGridView
	Public WithEvents btnPreConditioning As CheckedButton
	Public WithEvents cmdDefineResults As CheckedButton
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents lblCapPlotMode As System.Windows.Forms.Label
	Public WithEvents pnlParams As System.Windows.Forms.Panel
    Friend WithEvents SweepFieldsBindingSource As System.Windows.Forms.BindingSource
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFMRSweep))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParams = New System.Windows.Forms.Panel
        Me.txtAverages = New System.Windows.Forms.TextBox
        Me.fmeFrequency = New System.Windows.Forms.GroupBox
        Me.txtFrequencyFrom = New System.Windows.Forms.TextBox
        Me.txtFrequencyTo = New System.Windows.Forms.TextBox
        Me.txtFreqInc = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtField = New System.Windows.Forms.TextBox
        Me.cmbPlotOpt = New System.Windows.Forms.ComboBox
        Me.grdSweep = New System.Windows.Forms.DataGridView
        Me.colSwParameter = New Quasi97.clsDGVSuggestColumn
        Me.colSwOption = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.swFrom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SwToDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IncDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DiscreteStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SweepFieldsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnPreConditioning = New CheckedButton
        Me.cmdDefineResults = New CheckedButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblCapPlotMode = New System.Windows.Forms.Label
        Me.lblPlotColumn = New System.Windows.Forms.Label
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
        CType(Me.grdSweep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SweepFieldsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Panel1.Controls.Add(Me.pnlParams)
        Me.pnlParamResult.Size = New System.Drawing.Size(404, 391)
        Me.pnlParamResult.SplitterDistance = 259
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(402, 126)
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(464, 136)
        '
        'pnlMain
        '
        Me.pnlMain.Size = New System.Drawing.Size(874, 391)
        Me.pnlMain.SplitterDistance = 466
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(466, 391)
        '
        'grfResults
        '
        Me.grfResults.Size = New System.Drawing.Size(464, 138)
        '
        'pnlParams
        '
        Me.pnlParams.AutoScroll = True
        Me.pnlParams.AutoScrollMinSize = New System.Drawing.Size(400, 235)
        Me.pnlParams.Controls.Add(Me.lblPlotColumn)
        Me.pnlParams.Controls.Add(Me.txtAverages)
        Me.pnlParams.Controls.Add(Me.fmeFrequency)
        Me.pnlParams.Controls.Add(Me.txtField)
        Me.pnlParams.Controls.Add(Me.cmbPlotOpt)
        Me.pnlParams.Controls.Add(Me.grdSweep)
        Me.pnlParams.Controls.Add(Me.btnPreConditioning)
        Me.pnlParams.Controls.Add(Me.cmdDefineResults)
        Me.pnlParams.Controls.Add(Me.Label3)
        Me.pnlParams.Controls.Add(Me.Label7)
        Me.pnlParams.Controls.Add(Me.lblCapPlotMode)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(0, 0)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(402, 257)
        Me.pnlParams.TabIndex = 12
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(55, 3)
        Me.txtAverages.MaxLength = 0
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(49, 20)
        Me.txtAverages.TabIndex = 22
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
        Me.fmeFrequency.Location = New System.Drawing.Point(2, 72)
        Me.fmeFrequency.Name = "fmeFrequency"
        Me.fmeFrequency.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeFrequency.Size = New System.Drawing.Size(257, 49)
        Me.fmeFrequency.TabIndex = 15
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
        Me.txtFrequencyFrom.TabIndex = 18
        Me.txtFrequencyFrom.Tag = "MaxRes"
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
        'txtFreqInc
        '
        Me.txtFreqInc.AcceptsReturn = True
        Me.txtFreqInc.Location = New System.Drawing.Point(180, 26)
        Me.txtFreqInc.MaxLength = 0
        Me.txtFreqInc.Name = "txtFreqInc"
        Me.txtFreqInc.Size = New System.Drawing.Size(53, 20)
        Me.txtFreqInc.TabIndex = 16
        Me.txtFreqInc.Tag = "MaxRes"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Increment (MHz)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "From (GHz)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(98, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "To (GHz)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtField
        '
        Me.txtField.AcceptsReturn = True
        Me.txtField.Location = New System.Drawing.Point(55, 24)
        Me.txtField.MaxLength = 0
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(49, 20)
        Me.txtField.TabIndex = 14
        Me.txtField.Tag = "MaxRes"
        '
        'cmbPlotOpt
        '
        Me.cmbPlotOpt.Items.AddRange(New Object() {"Spectrum", "Peak Amplitude", "Peak Frequency", "Peak Width"})
        Me.cmbPlotOpt.Location = New System.Drawing.Point(55, 45)
        Me.cmbPlotOpt.Name = "cmbPlotOpt"
        Me.cmbPlotOpt.Size = New System.Drawing.Size(49, 21)
        Me.cmbPlotOpt.TabIndex = 13
        '
        'grdSweep
        '
        Me.grdSweep.AllowUserToAddRows = False
        Me.grdSweep.AllowUserToDeleteRows = False
        Me.grdSweep.AllowUserToResizeRows = False
        Me.grdSweep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdSweep.AutoGenerateColumns = False
        Me.grdSweep.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSwParameter, Me.colSwOption, Me.swFrom, Me.SwToDataGridViewTextBoxColumn, Me.IncDataGridViewTextBoxColumn, Me.DiscreteStringDataGridViewTextBoxColumn})
        Me.grdSweep.DataSource = Me.SweepFieldsBindingSource
        Me.grdSweep.Location = New System.Drawing.Point(2, 124)
        Me.grdSweep.Name = "grdSweep"
        Me.grdSweep.RowHeadersVisible = False
        Me.grdSweep.Size = New System.Drawing.Size(396, 123)
        Me.grdSweep.TabIndex = 23
        '
        'colSwParameter
        '
        Me.colSwParameter.DataPropertyName = "Parameter"
        Me.colSwParameter.HeaderText = "Parameter"
        Me.colSwParameter.Name = "colSwParameter"
        Me.colSwParameter.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSwParameter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colSwOption
        '
        Me.colSwOption.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.colSwOption.DataPropertyName = "SweepType"
        Me.colSwOption.DisplayStyleForCurrentCellOnly = True
        Me.colSwOption.HeaderText = "Enable"
        Me.colSwOption.Name = "colSwOption"
        Me.colSwOption.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSwOption.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSwOption.Width = 65
        '
        'swFrom
        '
        Me.swFrom.DataPropertyName = "swFrom"
        Me.swFrom.HeaderText = "From"
        Me.swFrom.Name = "swFrom"
        Me.swFrom.Width = 75
        '
        'SwToDataGridViewTextBoxColumn
        '
        Me.SwToDataGridViewTextBoxColumn.DataPropertyName = "SwTo"
        Me.SwToDataGridViewTextBoxColumn.HeaderText = "To"
        Me.SwToDataGridViewTextBoxColumn.Name = "SwToDataGridViewTextBoxColumn"
        Me.SwToDataGridViewTextBoxColumn.Width = 75
        '
        'IncDataGridViewTextBoxColumn
        '
        Me.IncDataGridViewTextBoxColumn.DataPropertyName = "Inc"
        Me.IncDataGridViewTextBoxColumn.HeaderText = "Inc"
        Me.IncDataGridViewTextBoxColumn.Name = "IncDataGridViewTextBoxColumn"
        Me.IncDataGridViewTextBoxColumn.Width = 75
        '
        'DiscreteStringDataGridViewTextBoxColumn
        '
        Me.DiscreteStringDataGridViewTextBoxColumn.DataPropertyName = "DiscreteString"
        Me.DiscreteStringDataGridViewTextBoxColumn.HeaderText = "DiscreteString"
        Me.DiscreteStringDataGridViewTextBoxColumn.Name = "DiscreteStringDataGridViewTextBoxColumn"
        '
        'SweepFieldsBindingSource
        '
        Me.SweepFieldsBindingSource.DataSource = GetType(FMRApp.clsFMRSweep.SweepFields)
        '
        'btnPreConditioning
        '
        Me.btnPreConditioning.Checked = False
        Me.btnPreConditioning.Image = CType(resources.GetObject("btnPreConditioning.Image"), System.Drawing.Image)
        Me.btnPreConditioning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPreConditioning.Location = New System.Drawing.Point(110, 3)
        Me.btnPreConditioning.Name = "btnPreConditioning"
        Me.btnPreConditioning.Size = New System.Drawing.Size(110, 33)
        Me.btnPreConditioning.TabIndex = 26
        Me.btnPreConditioning.Text = "Preconditioning"
        Me.btnPreConditioning.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdDefineResults
        '
        Me.cmdDefineResults.Checked = False
        Me.cmdDefineResults.Image = CType(resources.GetObject("cmdDefineResults.Image"), System.Drawing.Image)
        Me.cmdDefineResults.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDefineResults.Location = New System.Drawing.Point(226, 3)
        Me.cmdDefineResults.Name = "cmdDefineResults"
        Me.cmdDefineResults.Size = New System.Drawing.Size(116, 33)
        Me.cmdDefineResults.TabIndex = 24
        Me.cmdDefineResults.Text = "Result Definition"
        Me.cmdDefineResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Averages"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(2, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Field (Oe)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapPlotMode
        '
        Me.lblCapPlotMode.AutoSize = True
        Me.lblCapPlotMode.Location = New System.Drawing.Point(4, 48)
        Me.lblCapPlotMode.Name = "lblCapPlotMode"
        Me.lblCapPlotMode.Size = New System.Drawing.Size(50, 13)
        Me.lblCapPlotMode.TabIndex = 25
        Me.lblCapPlotMode.Text = "Plot Row"
        '
        'lblPlotColumn
        '
        Me.lblPlotColumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPlotColumn.Location = New System.Drawing.Point(110, 45)
        Me.lblPlotColumn.Name = "lblPlotColumn"
        Me.lblPlotColumn.Size = New System.Drawing.Size(232, 19)
        Me.lblPlotColumn.TabIndex = 29
        Me.lblPlotColumn.Text = "-"
        '
        'ucFMRSweep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Location = New System.Drawing.Point(1303, 301)
        Me.Name = "ucFMRSweep"
        Me.Size = New System.Drawing.Size(874, 391)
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
        CType(Me.grdSweep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SweepFieldsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FromDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSwParameter As Quasi97.clsDGVSuggestColumn
    Friend WithEvents colSwOption As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents swFrom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SwToDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IncDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DiscreteStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblPlotColumn As System.Windows.Forms.Label
#End Region
End Class
