<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucResultDefinition
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grdNativeResults = New System.Windows.Forms.DataGridView()
        Me.EnableDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OptDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.NativeResultBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblResultDescription = New System.Windows.Forms.Label()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabNatUsr = New System.Windows.Forms.TabControl()
        Me.tbPageNative = New System.Windows.Forms.TabPage()
        Me.tbPageUser = New System.Windows.Forms.TabPage()
        Me.grdUserResults = New System.Windows.Forms.DataGridView()
        Me.PrefixDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnableDataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ResultTypeDataGridViewTextBoxColumn = New Quasi97.clsDGVSuggestColumn()
        Me.ResultParametersDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserResultBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ClsDGVSuggestColumn1 = New Quasi97.clsDGVSuggestColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdNativeResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NativeResultBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tabNatUsr.SuspendLayout()
        Me.tbPageNative.SuspendLayout()
        Me.tbPageUser.SuspendLayout()
        CType(Me.grdUserResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserResultBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdNativeResults
        '
        Me.grdNativeResults.AllowUserToAddRows = False
        Me.grdNativeResults.AllowUserToDeleteRows = False
        Me.grdNativeResults.AutoGenerateColumns = False
        Me.grdNativeResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNativeResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EnableDataGridViewCheckBoxColumn, Me.NameDataGridViewTextBoxColumn, Me.OptDataGridViewCheckBoxColumn})
        Me.grdNativeResults.DataSource = Me.NativeResultBindingSource
        Me.grdNativeResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdNativeResults.Location = New System.Drawing.Point(3, 3)
        Me.grdNativeResults.Name = "grdNativeResults"
        Me.grdNativeResults.RowHeadersVisible = False
        Me.grdNativeResults.RowTemplate.Height = 18
        Me.grdNativeResults.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdNativeResults.Size = New System.Drawing.Size(439, 272)
        Me.grdNativeResults.TabIndex = 11
        '
        'EnableDataGridViewCheckBoxColumn
        '
        Me.EnableDataGridViewCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.EnableDataGridViewCheckBoxColumn.DataPropertyName = "Enable"
        Me.EnableDataGridViewCheckBoxColumn.HeaderText = "Add"
        Me.EnableDataGridViewCheckBoxColumn.Name = "EnableDataGridViewCheckBoxColumn"
        Me.EnableDataGridViewCheckBoxColumn.Width = 32
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        '
        'OptDataGridViewCheckBoxColumn
        '
        Me.OptDataGridViewCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.OptDataGridViewCheckBoxColumn.DataPropertyName = "Opt"
        Me.OptDataGridViewCheckBoxColumn.HeaderText = "Optional"
        Me.OptDataGridViewCheckBoxColumn.Name = "OptDataGridViewCheckBoxColumn"
        Me.OptDataGridViewCheckBoxColumn.ReadOnly = True
        Me.OptDataGridViewCheckBoxColumn.Width = 52
        '
        'NativeResultBindingSource
        '
        Me.NativeResultBindingSource.AllowNew = False
        Me.NativeResultBindingSource.DataSource = GetType(clsResultsDefinition.NatResultItem)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblResultDescription, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdReset, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(451, 62)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.AutoSize = True
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnClose.Location = New System.Drawing.Point(375, 1)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(1)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 60)
        Me.btnClose.TabIndex = 24
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblResultDescription
        '
        Me.lblResultDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblResultDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResultDescription.Location = New System.Drawing.Point(3, 0)
        Me.lblResultDescription.Name = "lblResultDescription"
        Me.lblResultDescription.Size = New System.Drawing.Size(291, 62)
        Me.lblResultDescription.TabIndex = 20
        Me.lblResultDescription.Text = "All items are reset at the end of the test."
        '
        'cmdReset
        '
        Me.cmdReset.AutoSize = True
        Me.cmdReset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdReset.Location = New System.Drawing.Point(298, 1)
        Me.cmdReset.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(75, 60)
        Me.cmdReset.TabIndex = 19
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabNatUsr)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(453, 372)
        Me.SplitContainer1.SplitterDistance = 304
        Me.SplitContainer1.TabIndex = 18
        '
        'tabNatUsr
        '
        Me.tabNatUsr.Controls.Add(Me.tbPageNative)
        Me.tabNatUsr.Controls.Add(Me.tbPageUser)
        Me.tabNatUsr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabNatUsr.Location = New System.Drawing.Point(0, 0)
        Me.tabNatUsr.Name = "tabNatUsr"
        Me.tabNatUsr.SelectedIndex = 0
        Me.tabNatUsr.Size = New System.Drawing.Size(451, 302)
        Me.tabNatUsr.TabIndex = 14
        '
        'tbPageNative
        '
        Me.tbPageNative.Controls.Add(Me.grdNativeResults)
        Me.tbPageNative.Location = New System.Drawing.Point(4, 22)
        Me.tbPageNative.Name = "tbPageNative"
        Me.tbPageNative.Padding = New System.Windows.Forms.Padding(3)
        Me.tbPageNative.Size = New System.Drawing.Size(445, 278)
        Me.tbPageNative.TabIndex = 0
        Me.tbPageNative.Text = "Native Results"
        Me.tbPageNative.UseVisualStyleBackColor = True
        '
        'tbPageUser
        '
        Me.tbPageUser.Controls.Add(Me.grdUserResults)
        Me.tbPageUser.Location = New System.Drawing.Point(4, 22)
        Me.tbPageUser.Name = "tbPageUser"
        Me.tbPageUser.Padding = New System.Windows.Forms.Padding(3)
        Me.tbPageUser.Size = New System.Drawing.Size(443, 276)
        Me.tbPageUser.TabIndex = 1
        Me.tbPageUser.Text = "User Results"
        Me.tbPageUser.UseVisualStyleBackColor = True
        '
        'grdUserResults
        '
        Me.grdUserResults.AllowUserToResizeRows = False
        Me.grdUserResults.AutoGenerateColumns = False
        Me.grdUserResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUserResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrefixDataGridViewTextBoxColumn, Me.EnableDataGridViewCheckBoxColumn1, Me.ResultTypeDataGridViewTextBoxColumn, Me.ResultParametersDataGridViewTextBoxColumn})
        Me.grdUserResults.DataSource = Me.UserResultBindingSource
        Me.grdUserResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdUserResults.Location = New System.Drawing.Point(3, 3)
        Me.grdUserResults.Name = "grdUserResults"
        Me.grdUserResults.RowHeadersWidth = 25
        Me.grdUserResults.RowTemplate.Height = 18
        Me.grdUserResults.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdUserResults.Size = New System.Drawing.Size(437, 270)
        Me.grdUserResults.TabIndex = 13
        '
        'PrefixDataGridViewTextBoxColumn
        '
        Me.PrefixDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrefixDataGridViewTextBoxColumn.DataPropertyName = "Prefix"
        Me.PrefixDataGridViewTextBoxColumn.FillWeight = 50.0!
        Me.PrefixDataGridViewTextBoxColumn.HeaderText = "Prefix"
        Me.PrefixDataGridViewTextBoxColumn.MinimumWidth = 50
        Me.PrefixDataGridViewTextBoxColumn.Name = "PrefixDataGridViewTextBoxColumn"
        '
        'EnableDataGridViewCheckBoxColumn1
        '
        Me.EnableDataGridViewCheckBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.EnableDataGridViewCheckBoxColumn1.DataPropertyName = "Enable"
        Me.EnableDataGridViewCheckBoxColumn1.HeaderText = "Enable"
        Me.EnableDataGridViewCheckBoxColumn1.Name = "EnableDataGridViewCheckBoxColumn1"
        Me.EnableDataGridViewCheckBoxColumn1.Width = 46
        '
        'ResultTypeDataGridViewTextBoxColumn
        '
        Me.ResultTypeDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ResultTypeDataGridViewTextBoxColumn.DataPropertyName = "ResultType"
        Me.ResultTypeDataGridViewTextBoxColumn.FillWeight = 50.0!
        Me.ResultTypeDataGridViewTextBoxColumn.HeaderText = "ResultType"
        Me.ResultTypeDataGridViewTextBoxColumn.MinimumWidth = 75
        Me.ResultTypeDataGridViewTextBoxColumn.Name = "ResultTypeDataGridViewTextBoxColumn"
        Me.ResultTypeDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultTypeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ResultParametersDataGridViewTextBoxColumn
        '
        Me.ResultParametersDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ResultParametersDataGridViewTextBoxColumn.DataPropertyName = "ResultParameters"
        Me.ResultParametersDataGridViewTextBoxColumn.HeaderText = "ResultParameters"
        Me.ResultParametersDataGridViewTextBoxColumn.MinimumWidth = 75
        Me.ResultParametersDataGridViewTextBoxColumn.Name = "ResultParametersDataGridViewTextBoxColumn"
        '
        'UserResultBindingSource
        '
        Me.UserResultBindingSource.DataSource = GetType(clsResultsDefinition.UsrResultItem)
        '
        'ClsDGVSuggestColumn1
        '
        Me.ClsDGVSuggestColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDGVSuggestColumn1.DataPropertyName = "rsType"
        Me.ClsDGVSuggestColumn1.HeaderText = "Type"
        Me.ClsDGVSuggestColumn1.Name = "ClsDGVSuggestColumn1"
        Me.ClsDGVSuggestColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClsDGVSuggestColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "rsName"
        Me.DataGridViewTextBoxColumn2.HeaderText = "UserName"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "rsName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Result"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "rsParameter"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Parameters"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'ucResultDefinition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ucResultDefinition"
        Me.Size = New System.Drawing.Size(453, 372)
        CType(Me.grdNativeResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NativeResultBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tabNatUsr.ResumeLayout(False)
        Me.tbPageNative.ResumeLayout(False)
        Me.tbPageUser.ResumeLayout(False)
        CType(Me.grdUserResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserResultBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdNativeResults As System.Windows.Forms.DataGridView
    Friend WithEvents NativeResultBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdUserResults As System.Windows.Forms.DataGridView
    Friend WithEvents UserResultBindingSource As System.Windows.Forms.BindingSource
    Public WithEvents lblResultDescription As System.Windows.Forms.Label
    Friend WithEvents ClsDGVSuggestColumn1 As Quasi97.clsDGVSuggestColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabNatUsr As System.Windows.Forms.TabControl
    Friend WithEvents tbPageNative As System.Windows.Forms.TabPage
    Friend WithEvents tbPageUser As System.Windows.Forms.TabPage
    Friend WithEvents EnableDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrefixDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EnableDataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ResultTypeDataGridViewTextBoxColumn As Quasi97.clsDGVSuggestColumn
    Friend WithEvents ResultParametersDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
