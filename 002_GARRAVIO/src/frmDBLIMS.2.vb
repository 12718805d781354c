' Handles grid events on the form. GridLIMS1 and GridLIMS2 report bad cell input in the user's
' language and reset the cell to a default. SetNewValue keeps a value unique within a column of
' dtLIMS1 and dtBackup by handing the old value to whichever other row held the new one. The
' GridDB1 and GridDB2 double-clicks pair a row of one grid with the single selected row of the
' other and write the pair into the GridDB3 row at the matching index. A click on header 1 of
' GridLIMS1 flips that checkbox column for all rows.
Option Strict On

Imports System.Globalization.CultureInfo
Imports System.Globalization
Imports System.Data.SqlClient


Partial Friend Class frmDBLIMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The values match the Windows GetDriveType result codes, from 0 for an unknown drive up to 6
    ''' for a RAM disk.
    ''' </summary>
    Private Enum DriveTypes As Integer
        DRIVE_UNKNOWN = 0
        DRIVE_NO_ROOT_DIR = 1
        DRIVE_REMOVABLE = 2
        DRIVE_FIXED = 3
        DRIVE_REMOTE = 4
        DRIVE_CDROM = 5
        DRIVE_RAMDISK = 6
    End Enum

#Region "Variables"

#End Region


#Region "Grid1 Sobject"

    ''' <summary>
    ''' A DataGridView only raises CellValueChanged for a checkbox after the edit is committed, so
    ''' committing on every dirty change makes each click count at once rather than when the cell
    ''' loses focus.
    ''' </summary>
    Private Sub GridLIMS1_CurrentCellDirtyStateChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) _
        Handles GridLIMS1.CurrentCellDirtyStateChanged

        Try
            If GridLIMS1.IsCurrentCellDirty Then

                ' If the edited text cannot be converted to the cell's type, the commit raises
                ' DataError, which is handled below.
                GridLIMS1.CommitEdit(DataGridViewDataErrorContexts.Commit)

            End If

        Catch ex As Exception
            WriteError("Sub DataGrid_CurrentCellDirtyStateChanged", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Shows the row and column of the failed cell, then resets the value by its ValueType: String
    ''' to empty, the numeric types to 0 and Boolean to False. For example, typing "abc" into a
    ''' Double cell leaves 0. Cells of other types, such as Int32 or Decimal, keep their value. If
    ''' the indices do not address a cell, the lookup throws and the Catch logs both indices.
    ''' </summary>
    Private Sub GridLIMS1_DataError(ByVal sender As Object, _
            ByVal e As DataGridViewDataErrorEventArgs) _
        Handles GridLIMS1.DataError


        Try
            Dim str As String
            str = Me.MyParent._lang.GetLangVal("General", "DataGridError")
            str &= " " & Me.MyParent._lang.GetLangVal("General", "DataGridColumn")
            str &= " " & e.ColumnIndex.ToString(CI)
            str &= " " & Me.MyParent._lang.GetLangVal("General", "DataGridRow")
            str &= " " & e.RowIndex.ToString(CI)

            System.Windows.Forms.MessageBox.Show(str, _
                Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.String) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = String.Empty
            End If
            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Single) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Double) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Int64) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Int16) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Boolean) Then
                Me.GridLIMS1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
            End If

        Catch ex As Exception
            WriteError("Sub DataGrid_DataError, e.ColumnIndex" _
                       & e.ColumnIndex.ToString(CI) & ", e.RowIndex = " & e.RowIndex.ToString(CI), ex)

        End Try

    End Sub

#End Region


#Region "Grid2 Graphic"

    ''' <summary>
    ''' Same handling as GridLIMS1_DataError, but for GridLIMS2, so changes to one should be
    ''' mirrored in the other.
    ''' </summary>
    Private Sub GridLIMS2_DataError(ByVal sender As Object, _
            ByVal e As DataGridViewDataErrorEventArgs) _
        Handles GridLIMS2.DataError

        Try
            Dim str As String
            str = Me.MyParent._lang.GetLangVal("General", "DataGridError")
            str &= " " & Me.MyParent._lang.GetLangVal("General", "DataGridColumn")
            str &= " " & e.ColumnIndex.ToString(CI)
            str &= " " & Me.MyParent._lang.GetLangVal("General", "DataGridRow")
            str &= " " & e.RowIndex.ToString(CI)

            System.Windows.Forms.MessageBox.Show(str, _
                Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.String) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = String.Empty
            End If
            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Single) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Double) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Int64) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Int16) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If
            If Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(System.Boolean) Then
                Me.GridLIMS2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
            End If

        Catch ex As Exception
            WriteError("Sub DataGrid2_DataError, e.ColumnIndex" _
                       & e.ColumnIndex.ToString(CI) & ", e.RowIndex = " & e.RowIndex.ToString(CI), ex)

        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Any failure, such as a row out of range, DBNull or a non-numeric item, is logged and yields
    ''' 0. A caller therefore cannot tell a failure apart from a stored 0.
    ''' </summary>
    Private Function GetOldValue(ByVal Row As Integer, ByVal Col As Integer, ByRef dtr As DataTable) As Integer

        Try
            Return CInt(dtr.Rows(Row).Item(Col))

        Catch ex As Exception
            WriteError("Function GetOldValue, Row = " _
                            & Row.ToString(CI) & ", Col = " _
                            & Col.ToString(CI) & ", dtr = " _
                            & dtr.TableName, ex)

            Return 0

        End Try

    End Function

    'rotate, inserts values and sets old values new
    Private Sub SetNewValue(ByVal Row As Integer, ByVal Col As Integer, _
            ByVal OldSource As Integer, ByVal NewSource As Integer)

        Dim i As Integer, iOld As Integer
        Dim dtr1 As DataRow = Nothing

        Try
            ' Rows are matched by position, so dtBackup must have at least as many rows as
            ' dtLIMS1, in the same order. Example: column values 1, 2, 3 and Row 0 changing from 1
            ' to 3. Row 2 holds 3, so it gets 1 in both tables and the loop stops. dtBackup row 0
            ' then gets 3, leaving 3, 2, 1.
            For i = 0 To dtLIMS1.Rows.Count - 1
                dtr1 = dtLIMS1.Rows.Item(i)
                iOld = CInt(dtr1.Item(Col))

                ' The edited row itself is excluded. Because of Exit For, only the first other row
                ' holding NewSource is rotated.
                If iOld = NewSource And i <> Row Then

                    dtr1.Item(Col) = OldSource

                    dtr1 = dtBackup.Rows.Item(i)
                    dtr1.Item(Col) = OldSource

                    Exit For
                End If
            Next i

            ' In this method only dtBackup receives NewSource for the edited row. A DBNull item
            ' makes CInt throw, and the Catch then skips this step, leaving the tables partly
            ' changed.
            dtr1 = dtBackup.Rows.Item(Row)
            dtr1.Item(Col) = NewSource
            ' Marks all rows as unchanged, so these edits no longer show up as pending through
            ' RowState.
            dtLIMS1.AcceptChanges()
            dtBackup.AcceptChanges()
            GridLIMS1.Refresh()

        Catch ex As Exception
            WriteError("Sub SetNewValue, Row = " _
                            & Row.ToString(CI) & ", Col = " _
                            & Col.ToString(CI) & ", OldSource = " _
                            & OldSource.ToString(CI) & ", NewSource = " _
                            & NewSource.ToString(CI), ex)

        Finally
            dtr1 = Nothing

        End Try

    End Sub

#Region "Grid1 -> Grid2 "

    ''' <summary>
    ''' Needs exactly one selected row, or one selected cell, in GridDB2. With no selection or
    ''' several, nothing is written. Example: double-clicking GridDB1 row 4 while GridDB2 row 2 is
    ''' selected gives GridDB3 row 2 the INT_NAME of GridDB1 row 4, the EXT_TYPE of GridDB2 row 2,
    ''' and INT_INDEX 4.
    ''' </summary>
    Private Sub GridDB1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDB1.CellDoubleClick

        Try
            ' Header clicks report index -1; these checks keep the handler to real cells.
            If e.RowIndex < 0 Then Exit Sub
            If e.ColumnIndex < 0 Then Exit Sub


            Dim dgvr As DataGridViewRow = Nothing
            Dim dgvc As DataGridViewCell

            If Me.GridDB2.SelectedRows.Count = 1 Then
                dgvr = Me.GridDB2.SelectedRows(0)

            ElseIf Me.GridDB2.SelectedCells.Count = 1 Then
                dgvr = Me.GridDB2.Rows(Me.GridDB2.SelectedCells(0).RowIndex)

            End If

            If dgvr IsNot Nothing Then
                dgvc = Me.GridDB1.Rows(e.RowIndex).Cells("INT_NAME")
                Me.GridDB3.Rows(dgvr.Index).Cells("INT_NAME").Value = dgvc.Value

                'currentcell only !
                dgvc = dgvr.Cells("EXT_TYPE")
                Me.GridDB3.Rows(dgvr.Index).Cells("EXT_TYPE").Value = dgvc.Value

                Me.GridDB3.Rows(dgvr.Index).Cells("INT_INDEX").Value = e.RowIndex

            End If

        Catch ex As Exception
            WriteError("Sub GridDB1_CellDoubleClick", ex)

        End Try

    End Sub

#End Region


#Region "Grid2 -> Grid1"

    ''' <summary>
    ''' The reverse pairing. GridDB3 row e.RowIndex gets EXT_TYPE and EXT_NAME from the
    ''' double-clicked GridDB2 row, and INT_NAME from the single selected GridDB1 row. Example:
    ''' double-clicking GridDB2 row 1 with GridDB1 row 5 selected fills GridDB3 row 1 and sets
    ''' INT_INDEX 5.
    ''' </summary>
    Private Sub GridDB2_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDB2.CellDoubleClick

        Try
            If e.RowIndex < 0 Then Exit Sub
            If e.ColumnIndex < 0 Then Exit Sub

            'user expects reling to first selected row

            Dim dgvr As DataGridViewRow = Nothing
            Dim dgvc As DataGridViewCell

            If Me.GridDB1.SelectedRows.Count = 1 Then
                dgvr = Me.GridDB1.SelectedRows(0)

            ElseIf Me.GridDB1.SelectedCells.Count = 1 Then
                dgvr = Me.GridDB1.Rows(Me.GridDB1.SelectedCells(0).RowIndex)

            End If


            If dgvr IsNot Nothing Then

                dgvc = Me.GridDB2.Rows(e.RowIndex).Cells("EXT_TYPE")
                Me.GridDB3.Rows(e.RowIndex).Cells("EXT_TYPE").Value = dgvc.Value

                dgvc = Me.GridDB2.Rows(e.RowIndex).Cells("EXT_NAME")
                Me.GridDB3.Rows(e.RowIndex).Cells("EXT_NAME").Value = dgvc.Value

                dgvc = dgvr.Cells("INT_NAME")
                Me.GridDB3.Rows(e.RowIndex).Cells("INT_NAME").Value = dgvc.Value

                ' dgvc is the GridDB1 cell at this point, so RowIndex is the selected GridDB1 row.
                ' This matches what INT_INDEX holds after a GridDB1 double-click.
                Me.GridDB3.Rows(e.RowIndex).Cells("INT_INDEX").Value = dgvc.RowIndex

            End If

        Catch ex As Exception
            WriteError("Sub GridDB2_CellDoubleClick", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Row 0 decides the new state for the whole column: if it is checked, all rows are cleared,
    ''' otherwise all are checked. With no rows, or with DBNull in column 1, CBool or Rows(0) throws
    ''' and the error is only logged.
    ''' </summary>
    Private Sub GridLIMS1_ColumnHeaderMouseClick(ByVal sender As Object, _
            ByVal e As DataGridViewCellMouseEventArgs) _
        Handles GridLIMS1.ColumnHeaderMouseClick

        Try
            Dim bChecked As Boolean
            Dim i As Integer

            If e.ColumnIndex = 1 Then
                bChecked = CBool(Me.GridLIMS1.Rows(0).Cells(1).Value)

                If bChecked Then
                    bChecked = False
                Else
                    bChecked = True
                End If

                ' Only cells that change are set: each set counts once in CellValueChanged.
                For i = 0 To Me.GridLIMS1.Rows.Count - 1
                    If CBool(Me.GridLIMS1.Rows(i).Cells(1).Value) <> bChecked Then Me.GridLIMS1.Rows(i).Cells(1).Value = bChecked
                Next i

                Me.GridLIMS1.Invalidate()
                Me.GridLIMS1.EndEdit()
                Me.GridLIMS1.Refresh()
                ' Accepting the changes marks the toggled rows as unchanged in dtLIMS1.
                Me.dtLIMS1.AcceptChanges()

            End If

        Catch ex As Exception
            WriteError("Sub GridLIMS1_ColumnHeaderMouseClick", ex)

        End Try

    End Sub

#End Region

End Class
