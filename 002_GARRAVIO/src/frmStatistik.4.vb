' Partial form logic for a calibration table that is filled with concentration steps, measured
' cell by cell on a photometer and then recalculated and redrawn. The flags LoadIsReady,
' IsActivated, TableIsFilled, IsCalculated and IsIntern are shared by all handlers and gate which
' of them may act. FillRow must run before measuring, since double-clicking requires
' TableIsFilled. A measurement writes the absorbance into the bound table dt, and NeuBerechnen
' then recomputes the result. Option and checkbox handlers only redraw through DrawNew once
' IsCalculated is set.
Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

#Region "   Functions"

    ''' <summary>
    ''' Writes an arithmetic series into column 2 for rows 1 to SelectedIndex+4 and leaves row 0
    ''' untouched; e.g. R1=0, R2=0.5 and SelectedIndex 0 give rows 1..4 the values 0.5, 1, 1.5, 2.
    ''' Values are rounded to 3 decimals. It runs only once, because TableIsFilled then blocks
    ''' further calls.
    ''' </summary>
    Private Sub FillRow(ByVal R1 As Double, ByVal R2 As Double)
        If LoadIsReady = False Then Return
        If TableIsFilled = True Then Return          ' Die Tabelle ist schon gefüllt

        Dim k As Int32

        Try
            If Grid1.Rows.Count > 0 AndAlso Grid1.Rows(0).Cells.Count > 1 Then
                For k = 1 To (lstAnzahl.SelectedIndex + 4)
                    Grid1.Rows(k).Cells(2).Value = Math.Round(R1 + R2 * k, 3)
                Next
                TableIsFilled = True
                ' Measuring is unlocked only for real runs, so a simulated table cannot be
                ' measured.
                If chkSimulation.Checked = False Then
                    cmdMessen.Enabled = True
                End If
            End If

        Catch ex As Exception
            WriteError("Sub FillRow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks column 2 from row 3 up to the last row, keeping rows 0 to 2, and does nothing once a
    ''' calculation exists.
    ''' </summary>
    Private Sub ClearRow()
        If LoadIsReady = False Then Return
        If IsCalculated = True Then Return

        Dim k As Int32

        Try
            If Grid1.Rows.Count > 0 AndAlso Grid1.Rows(0).Cells.Count > 1 Then
                For k = 3 To (lstAnzahl.SelectedIndex + 4)
                    Grid1.Rows(k).Cells(2).Value = String.Empty
                Next
                TableIsFixed = True
            End If

        Catch ex As Exception
            WriteError("Sub ClearRow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only column 2 is checked. Setting e.Cancel keeps the user in the cell until the input
    ''' passes, and the row ErrorText shows the reason.
    ''' </summary>
    Private Sub Grid1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles Grid1.CellValidating
        If LoadIsReady = False Then Return

        Dim zeichen As String
        Dim tmp As String
        Dim l As Int32

        Try
            If e.ColumnIndex = 2 Then
                tmp = e.FormattedValue.ToString
                ' An empty cell is allowed while IsIntern is set, so refilling the table from code
                ' is not blocked.
                If tmp.Length < 1 And IsIntern = False Then
                    Grid1.Rows(e.RowIndex).ErrorText = MyParent._lang.GetLangVal("frmStatistik", "CellError1")
                    e.Cancel = True
                    Exit Sub
                End If
                If tmp.Length > 7 Then
                    Grid1.Rows(e.RowIndex).ErrorText = MyParent._lang.GetLangVal("frmStatistik", "CellError2")
                    e.Cancel = True
                    Exit Sub
                End If

                l = 0
                zeichen = String.Empty
                ' Character codes: 9 to 43 (tab, space and punctuation up to '+'), '/' and
                ' everything above '9' are rejected. Digits, ',' and '.' pass, and '-' gets its
                ' own message (CellError3), so negative values are refused.
                For l = 0 To tmp.Length - 1
                    zeichen = tmp.Substring(l, 1)
                    If Asc(zeichen) > 8 And Asc(zeichen) < 44 Then
                        Grid1.Rows(e.RowIndex).ErrorText = MyParent._lang.GetLangVal("frmStatistik", "CellError2")
                        e.Cancel = True
                        Exit Sub
                    End If
                    If Asc(zeichen) = 47 Or Asc(zeichen) > 57 Then
                        Grid1.Rows(e.RowIndex).ErrorText = MyParent._lang.GetLangVal("frmStatistik", "CellError2")
                        e.Cancel = True
                        Exit Sub
                    End If
                    If Asc(zeichen) = 45 Then
                        Grid1.Rows(e.RowIndex).ErrorText = MyParent._lang.GetLangVal("frmStatistik", "CellError3")
                        e.Cancel = True
                        Exit Sub
                    End If
                Next
            End If

        Catch ex As Exception
            WriteError("Sub Grid1_CellValidating", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the row error text left by a cancelled validation once editing ends.
    ''' </summary>
    Private Sub Grid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellEndEdit
        Try
            If LoadIsReady = False Then Return
            Grid1.Rows(e.RowIndex).ErrorText = String.Empty
        Catch ex As Exception
            WriteError("Sub Grid1_CellEndEdit", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures one sample for the double-clicked row. It requires a filled table and an existing
    ''' calculation, and simulation must be off. Each failure path plays a sound and calls
    ''' HaltMeasurement(True), while success ends with HaltMeasurement(False).
    ''' </summary>
    Private Sub Grid1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellDoubleClick
        If LoadIsReady = False Then Return
        If chkSimulation.Checked = True Then Return
        If TableIsFilled = False Then Return
        If IsCalculated = False Then Return

        Dim tmp As String = String.Empty
        Dim Werte() As String = Nothing
        Dim l As Int32
        Dim z As String

        Try
            MyParent.StartMeasurement()
            If MyParent.CheckConnection(sender, e) = False Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            ' Only column 1 (the absorbance column) can be measured, so double-clicks elsewhere
            ' are rejected.
            If IsCalculated = False Or e.ColumnIndex <> 1 Then
                Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            tmp = String.Empty
            ' The zero reading is taken first, once, before any sample is accepted.
            If ZeroIsMeasured = False Then
                If MeasureZero(True) = False Then
                    Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If
            End If

            z = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            MyParent._MNMessage.txtLabel.Text = z
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            ' WaitForCuvette blocks until a cuvette is inserted and reports success as the text
            ' "OK".
            z = MyParent._Com1.WaitForCuvette(False, False)
            If z <> "OK" Then
                Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Grid1.ClearSelection()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            MyParent._MNMessage.Hide()
            z = MyParent._Com1.GetCuvette
            ' The inserted cuvette must match FirstCuvette, so all points of one table are
            ' measured in the same cuvette type.
            If z <> FirstCuvette Then
                Media.SystemSounds.Hand.Play()
                tmp = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                MessageBox.Show(tmp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.UseWaitCursor = False
                Grid1.ClearSelection()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            z = MyParent._Com1.GetExt()
            ' Status is read after GetExt, so a failed read is detected even if some text came
            ' back.
            If MyParent._Com1.Status = False Then
                z = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(z, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.UseWaitCursor = False
                Grid1.ClearSelection()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            ' The instrument reply is split on SEP and its second field holds the absorbance.
            ' Val reads only a dot, so commas become dots before the split.
            z = z.Replace(",", ".")
            Werte = z.Split(SEP)
            ' Five characters are kept, or six when the value starts with '-', so the sign does
            ' not cost a digit; e.g. "0.12345" becomes "0.123" and "-0.12345" becomes "-0.123".
            ' Any 'E' left in the cut text is then removed. The field must be at least that long.
            l = 5
            If Werte(1).Substring(0, 1) = "-" Then l = 6
            Werte(1) = Werte(1).Substring(0, l)
            Werte(1) = Werte(1).Replace("E", String.Empty)

            ' Readings above 3.5 are refused and the device is flagged OutOfRange, so nothing is
            ' written to the row.
            If Val(Werte(1)) > 3.5 Then
                z = MyParent._lang.GetLangVal("General", "OutOfRange")
                MessageBox.Show(z, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                MyParent._Geraet.OutOfRange = True
                Application.UseWaitCursor = False
                Grid1.ClearSelection()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            ' Column 1 takes the absorbance text and column 3 is set True. Grid rows are assumed
            ' to line up with dt rows by index.
            dt.Rows(e.RowIndex).Item(1) = Werte(1)
            dt.Rows(e.RowIndex).Item(3) = True

            ' AcceptChanges commits the new values first, so the following RejectChanges has
            ' nothing to undo and the row ends up Unchanged.
            dt.Rows(e.RowIndex).AcceptChanges()
            dt.Rows(e.RowIndex).RejectChanges()

            ' If the instrument does not release the cuvette itself, WaitForCuvette(True, ...)
            ' waits for it to be taken out before the table is recalculated.
            If MyParent.RemoveCuvetteFromPhotometer() = False Then
                z = MyParent._Com1.WaitForCuvette(True, False)
            End If

            Grid1.ClearSelection()
            Grid1.Refresh()

            Call NeuBerechnen()
            MyParent.HaltMeasurement(False)

        Catch ex As Exception
            WriteError("Sub Grid1_CellDoubleClick", ex)
        Finally
            Werte = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Commits edits at once for columns 3 and above, e.g. the checkbox in column 3. That makes
    ''' CellValueChanged fire on each click instead of only when the cell is left.
    ''' </summary>
    Private Sub Grid1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        Dim aCell As DataGridViewCell

        If LoadIsReady = False Then Return

        aCell = Grid1.CurrentCell

        Try
            If aCell.ColumnIndex < 3 Then Return
            If Grid1.IsCurrentCellDirty = True Then
                Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

        Catch ex As Exception
            WriteError("Sub Grid1_CurrentCellDirtyStateChanged", ex)
        Finally
            aCell = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Changes in column 3 repaint the grid and recalculate, so toggling a row updates the result
    ''' straight away.
    ''' </summary>
    Private Sub Grid1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellValueChanged
        If LoadIsReady = False Then Return

        Try
            If e.ColumnIndex = 3 Then
                Grid1.Invalidate()
                Call NeuBerechnen()
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CellValueChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the failing column and row, then resets the cell to an empty or zero default for its
    ''' value type. Cells of other types keep their value.
    ''' </summary>
    Private Sub Grid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles Grid1.DataError
        Dim tmp As String

        Try
            tmp = MyParent._lang.GetLangVal("General", "DataGridError")
            tmp = tmp & " " & MyParent._lang.GetLangVal("General", "DataGridColumn") & " " & e.ColumnIndex.ToString(CI)
            tmp = tmp & " " & MyParent._lang.GetLangVal("General", "DataGridRow") & " " & e.RowIndex.ToString(CI)
            MessageBox.Show(tmp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(String) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = String.Empty
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Single) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Double) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Int64) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Int16) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            If Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Boolean) Then Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False

        Catch ex As Exception
            WriteError("Sub Grid1_DataError", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both Leave and MouseLeave. Pending edits are committed, and if row 0 has a value in
    ''' column 1 the table is recalculated and saving is enabled.
    ''' </summary>
    Private Sub Grid1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Leave, Grid1.MouseLeave
        If LoadIsReady = False Then Return
        Try
            If Grid1.Rows.Count > 0 Then
                Grid1.EndEdit()
                If Grid1.Rows(0).Cells.Count > 0 AndAlso Grid1.Rows(0).Cells(1).Value.ToString <> String.Empty Then
                    Call NeuBerechnen()
                    cmdSpeichern.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_Leave", ex)
        End Try

    End Sub

#End Region

#Region "   In- & Decrement"

    Private Sub lstAlpha_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAlpha.SelectedIndexChanged
        If IsActivated = False Then Return
        Call NeuBerechnen()
    End Sub

    ''' <summary>
    ''' Rebuilds the table for a new number of points. IsIntern is set so validation accepts the
    ''' blank cells produced while refilling, and it is reset after the Try even if an error
    ''' occurred.
    ''' </summary>
    Private Sub lstAnzahl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAnzahl.SelectedIndexChanged
        Try
            If lstAnzahl.SelectedIndex = OldListIndex Then Exit Sub
            IsIntern = True

            ' Before activation OldListIndex is not updated, so a later selection of the same
            ' index is still processed.
            If IsActivated = False Then
                Call FillTable()
                Grid1.Rows(0).Cells(2).Value = String.Empty
            Else
                ' After activation the user is asked through Löschen whether to discard data. In
                ' both cases the table is refilled, but row 0 column 2 is blanked only when
                ' Löschen returns True.
                If Löschen(DeleteFromFileLoad) = True Then
                    Call FillTable()
                    Grid1.Rows(0).Cells(2).Value = String.Empty
                    OldListIndex = lstAnzahl.SelectedIndex
                Else
                    Call FillTable()
                    OldListIndex = lstAnzahl.SelectedIndex
                End If
            End If

        Catch ex As Exception
            WriteError("Sub lstAnzahl_SelectedIndexChanged", ex)
        End Try
        IsIntern = False
    End Sub

    Private Sub lstReg_SelectedIndexChanged(ByVal sender As Object, ByVal ev As System.EventArgs) Handles lstReg.SelectedIndexChanged
        If IsActivated = False Then Return
        If LoadIsReady = False Or TableIsFilled = False Then Return

        ' With the smallest point count (index 0), regression option 3 is not allowed and is
        ' switched to option 2. Setting SelectedIndex raises this handler again, which then passes
        ' this check and recalculates.
        If lstAnzahl.SelectedIndex = 0 And lstReg.SelectedIndex = 3 Then
            lstReg.SelectedIndex = 2
            Exit Sub
        End If

        Call NeuBerechnen()
    End Sub

    Private Sub lstKüvette_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstKüvette.SelectedIndexChanged
        If IsActivated = False Then Return
        ' NoCuvTest is True only when IstZweiNull is set and the first cuvette entry is chosen.
        If IstZweiNull = True And lstKüvette.SelectedIndex = 0 Then
            NoCuvTest = True
        Else
            NoCuvTest = False
        End If
    End Sub

#End Region

#Region "   Checkboxes"

    Private Sub optWater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWater.CheckedChanged
        If IsActivated = False Then Return
        If LoadIsReady = False Then Exit Sub

        ' IsIntern is set while chkNull is changed from code. Changing chkNull fires its own
        ' handler, which can also call DrawNew.
        IsIntern = True
        ' With water as reference, chkNull is freely selectable and starts cleared. Otherwise it
        ' is forced on and locked.
        If optWater.Checked = True Then
            chkNull.Enabled = True
            chkNull.Checked = False
        Else
            chkNull.Enabled = False
            chkNull.Checked = True
        End If

        If IsCalculated = True Then Call DrawNew()
        IsIntern = False
    End Sub

    Private Sub chkNull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNull.CheckedChanged
        If LoadIsReady = False Then Exit Sub

        ' Turning chkNull either way clears chkSchnittpunkt. Its handler then runs and may redraw.
        If chkSchnittpunkt.Checked = True Then
            chkSchnittpunkt.Checked = False
        End If

        If IsCalculated = True Then Call DrawNew()
    End Sub

    Private Sub chkSchnittpunkt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSchnittpunkt.CheckedChanged
        If IsActivated = False Then Return
        If IsCalculated = True Then Call DrawNew()
    End Sub

    Private Sub chkGitter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGitter.CheckedChanged
        If IsActivated = False Then Return
        If IsCalculated = True Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler. It adjusts the grid
    ''' width.
    ''' </summary>
    Private Sub chkMehrfach_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsActivated = False Then Return
        SetGridWidth()
    End Sub

#End Region

#Region "   Einheiten ändern"

    Private Sub lstEinheit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstEinheit.SelectedIndexChanged
        If IsActivated = False Then Return
        ' Column 2 takes the chosen unit as its header, and blank unit texts are ignored.
        If lstEinheit.Text.Trim.Length > 0 And Grid1.ColumnCount > 0 Then
            Grid1.Columns(2).HeaderText = lstEinheit.Text
        End If
    End Sub

    ''' <summary>
    ''' A non-blank method name is passed to MyParent.SetControlWindow on every change.
    ''' </summary>
    Private Sub txtMethodenName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMethodenName.TextChanged
        If txtMethodenName.Text.Trim.Length > 0 Then
            MyParent.SetControlWindow(txtMethodenName)
        End If
    End Sub

    Private Sub chkSimulation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSimulation.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub
            ' Simulation mode is shown in red bold text. If Ctrl is held while checking,
            ' Fill_DIN_Check also runs; ModifierKeys must equal Control exactly, so Ctrl+Shift
            ' does not trigger it.
            If chkSimulation.Checked = True Then
                chkSimulation.ForeColor = Drawing.Color.Red
                chkSimulation.Font = New Drawing.Font("Arial", 10, Drawing.FontStyle.Bold)
                If Control.ModifierKeys = Keys.Control Or Control.ModifierKeys = Keys.ControlKey Then Call Fill_DIN_Check()
            Else
                chkSimulation.ForeColor = Drawing.Color.Black
                chkSimulation.Font = New Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
            End If
            ' The table write mode is refreshed in both states, after the look has been switched.
            SetTableWriteMode()
        Catch ex As Exception
            WriteError("Sub chkSimulation_CheckedChanged, chkSimulation_Checked = " & chkSimulation.Checked.ToString, ex)
        End Try
    End Sub

#End Region

End Class
