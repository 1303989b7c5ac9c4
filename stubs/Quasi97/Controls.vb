' Stand-in, not the real host: the host's small WinForms helpers the plug-ins use: a DataGridView
' column whose editor is a combo box with suggestions (clsDGVSuggestColumn, dgvEditControl) and
' paste support for grids (clsGridCopyPaste).
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>A text column edited with a dgvEditControl (free text, suggestions from its Items).</summary>
Public Class clsDGVSuggestColumn
    Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New SuggestCell)
    End Sub
End Class

Friend Class SuggestCell
    Inherits DataGridViewTextBoxCell
    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(dgvEditControl)
        End Get
    End Property
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        ' Mono's text box cell would put its own text box in place of the editor.
        If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim c = CType(DataGridView.EditingControl, dgvEditControl)
        c.EditingControlDataGridView = DataGridView
        c.EditingControlRowIndex = rowIndex
        c.ApplyCellStyleToEditingControl(dataGridViewCellStyle)
        c.Initial = Convert.ToString(initialFormattedValue)
        c.Text = c.Initial
    End Sub
End Class

''' <summary>The editing control of clsDGVSuggestColumn: a combo box whose Items are the suggestions.</summary>
Public Class dgvEditControl
    Inherits ComboBox
    Implements IDataGridViewEditingControl

    Friend Initial As String = ""

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDown
        AutoCompleteMode = AutoCompleteMode.SuggestAppend
        AutoCompleteSource = AutoCompleteSource.ListItems
    End Sub

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Text
        End Get
        Set(value As Object)
            Text = Convert.ToString(value)
        End Set
    End Property
    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.Default
        End Get
    End Property
    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Sub ApplyCellStyleToEditingControl(ByVal style As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = style.Font
        ForeColor = style.ForeColor
        BackColor = style.BackColor
    End Sub
    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Select Case keyData And Keys.KeyCode
            Case Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.Up, Keys.Down
                Return True
        End Select
        Return Not dataGridViewWantsInputKey
    End Function
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Text
    End Function
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then Me.SelectAll()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Focused AndAlso EditingControlDataGridView IsNot Nothing Then
            EditingControlValueChanged = True
            EditingControlDataGridView.NotifyCurrentCellDirty(True)
        End If
    End Sub

    ' The grid's EditingControlShowing handlers refill Items, which can empty the text: put the
    ' cell's value back when the editor appears.
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible AndAlso Text = "" Then Text = Initial
    End Sub
End Class

''' <summary>Ctrl+V pastes tab-separated clipboard text into the grid from the current cell (Ctrl+C is the grid's own).</summary>
Public Class clsGridCopyPaste
    Private ReadOnly Grid As DataGridView
    Public Sub New(ByVal Grid As DataGridView)
        Me.Grid = Grid
        AddHandler Grid.KeyDown, AddressOf GridKeyDown
    End Sub
    Private Sub GridKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Not (e.Control AndAlso e.KeyCode = Keys.V) OrElse Grid.CurrentCell Is Nothing OrElse Not Clipboard.ContainsText() Then Return
        Dim lines = Clipboard.GetText().Replace(vbCr, "").TrimEnd(CChar(vbLf)).Split(CChar(vbLf))
        For i = 0 To lines.Length - 1
            Dim r = Grid.CurrentCell.RowIndex + i
            If r >= Grid.RowCount OrElse Grid.Rows(r).IsNewRow Then Exit For
            Dim cells = lines(i).Split(CChar(vbTab))
            For j = 0 To cells.Length - 1
                Dim c = Grid.CurrentCell.ColumnIndex + j
                If c < Grid.ColumnCount AndAlso Not Grid(c, r).ReadOnly Then Grid(c, r).Value = cells(j)
            Next
        Next
        e.Handled = True
    End Sub
End Class
