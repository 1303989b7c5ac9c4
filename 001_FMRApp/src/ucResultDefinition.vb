' A user control that edits an owner's native and user result definitions through two data-bound
' grids. On load it restores the owner's parameters, binds NativeResults and UserResults to the
' two binding sources and attaches a clsGridCopyPaste helper to each grid. When disposed, it
' commits pending edits and calls StoreParameters on the owner. ownerObj must be set before Load,
' or nothing is bound. Selecting rows shows the description of the result type, and validation of
' user rows checks the prefix and passes the parameter check to the owner.
Option Explicit On

Imports Quasi97

Public Class ucResultDefinition

    Private Const ErrModID As String = "ucResultsDefs: "
    Public ownerObj As clsResultsDefinition

    ''' <summary>
    ''' Two helpers, since a VB upper bound of 1 gives two elements: index 0 for the native grid and
    ''' index 1 for the user grid.
    ''' </summary>
    Private EnhanceGrid(1) As clsGridCopyPaste

    Private Sub cmdReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReset.Click

        ' On the native tab, reset only re-enables every item in place, so ResetBindings is needed
        ' to refresh the grid. On the user tab, the list is emptied only after the user confirms.
        If tabNatUsr.SelectedTab Is tbPageNative Then
            For Each rslt As clsResultsDefinition.NatResultItem In ownerObj.NativeResults
                rslt.Enable = True
            Next
            Me.NativeResultBindingSource.ResetBindings(False)

        Else
            If MyMesgBox("This will clear all user results, do you wish to continue?", _
                MsgBoxStyle.YesNo, "FMRApp") = vbYes Then
                Me.ownerObj.UserResults.Clear()
                Me.UserResultBindingSource.ResetBindings(False)

            End If
        End If

    End Sub

    Private Sub ucResultDefinition_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' EndEdit commits any cell still being edited into its bound item, so StoreParameters
            ' below saves the latest values.
            grdUserResults.EndEdit()
            grdNativeResults.EndEdit()
            EnhanceGrid(0) = Nothing
            EnhanceGrid(1) = Nothing

            ownerObj.StoreParameters()
            ownerObj = Nothing

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Disposed")

        End Try
    End Sub
    Private Sub frmResultDefinition_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            ' With no owner, the grids stay unbound and no copy-paste helpers are created.
            If Me.ownerObj Is Nothing Then Exit Sub

            ' Parameters are restored before binding, so the grids first show the restored lists.
            ownerObj.RestoreParameters()

            NativeResultBindingSource.DataSource = ownerObj.NativeResults
            UserResultBindingSource.DataSource = ownerObj.UserResults

            EnhanceGrid(0) = New clsGridCopyPaste(grdNativeResults)
            EnhanceGrid(1) = New clsGridCopyPaste(grdUserResults)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Form_Load")
        End Try
    End Sub

    ''' <summary>
    ''' An unknown or empty type key blanks the label instead of leaving the previous description.
    ''' </summary>
    Private Sub ShowResultDescription(ByRef rsltType As String)


        If Me.ownerObj Is Nothing Then Exit Sub

        If ownerObj.ResultTypes.ContainsKey(rsltType) Then
            lblResultDescription.Text = ownerObj.ResultTypes(rsltType).Descr
        Else
            lblResultDescription.Text = ""
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        grdUserResults.EndEdit()
        ' Removing the control and then disposing it raises the Disposed handler, which stores the
        ' parameters.
        Me.Parent.Controls.Remove(Me)
        Me.Dispose()
    End Sub

    Private Sub grdNativeResults_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdNativeResults.SelectionChanged

        Try
            If grdNativeResults.CurrentRow Is Nothing Then Exit Sub
            Dim row As clsResultsDefinition.NatResultItem = grdNativeResults.CurrentRow.DataBoundItem
            lblResultDescription.Text = row.Descr
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "selectionChanged")
        End Try
    End Sub

    Private Sub grdUserResults_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdUserResults.CellMouseDoubleClick
        Try
            If Me.ownerObj Is Nothing Then Exit Sub

            ' Only the column bound to ResultType reacts, matched without regard to case. The grid
            ' row index is used directly as the UserResults index, and a header double-click gives
            ' -1, whose lookup throws and is ignored by the empty Catch.
            If Me.grdUserResults.Columns(e.ColumnIndex).DataPropertyName.ToUpper = "RESULTTYPE" Then
                ' ensure that an entry in list box is selected
                Dim RsltItm As clsResultsDefinition.UsrResultItem = ownerObj.UserResults.Item(e.RowIndex)
                ShowResultDescription(RsltItm.ResultType)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grdUserResults_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUserResults.CurrentCellChanged
        Try
            If Me.ownerObj Is Nothing Then Exit Sub
            If Me.grdUserResults.CurrentRow Is Nothing Then Exit Sub

            ' On the new-row placeholder, the index equals the list's count, so the lookup throws
            ' and the label keeps its old text.
            ShowResultDescription(ownerObj.UserResults.Item(Me.grdUserResults.CurrentRow.Index).ResultType)
            ' ensure that an entry in list box is selected
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grdUserResults_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdUserResults.EditingControlShowing
        Dim typeItem As String

        Try

            ' The combo editor is refilled from the owner's ResultTypes keys each time it is
            ' shown, so it lists the current types.
            If TypeOf e.Control Is dgvEditControl Then
                Dim cmb As dgvEditControl = e.Control
                cmb.Items.Clear()

                For Each typeItem In ownerObj.ResultTypes.Keys
                    cmb.Items.Add(typeItem)
                Next
            End If

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "FillResultSelection")
        End Try
    End Sub

    Private Sub grdUserResults_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdUserResults.Validating
        If Me.grdUserResults.CurrentRow Is Nothing Then Exit Sub

        Try
            Dim row As clsResultsDefinition.UsrResultItem = grdUserResults.CurrentRow.DataBoundItem
            Dim typeValue As String
            Dim paramValue As String
            ' The new-row placeholder has no item yet, so there is nothing to validate.
            If row Is Nothing Then Exit Sub

            ' An empty prefix cancels validation, which keeps focus in the grid until a prefix is
            ' entered.
            If row.Prefix = "" Then
                e.Cancel = True
                Exit Sub
            End If

            typeValue = row.ResultType
            paramValue = row.ResultParameters
            ' A false result cancels validation. The local parameter string is then written back
            ' to the row, whatever value it holds after the call.
            e.Cancel = Not ownerObj.ValidateResultParameter(typeValue, paramValue)
            row.ResultParameters = paramValue

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "grdUserResults Validating")
        End Try
    End Sub

End Class
