' Handles the user input of the enzyme measurement form. Choosing the sample count, double
' determination, manual entry or a parameter option rebuilds the table through FillGrid or
' FillGridStärke (test indices 8 and 13) and then recolours it. Weight, dilution, the unit
' buttons, table edits and changed test values call Calculate once IsCalculated is set. Shared
' flags coordinate the handlers: IsActivated blocks them until the form is ready, IsSystem marks
' changes the code makes itself so the triggered handler exits, and IsAutomatic marks cells
' written by FillField. Option handlers ask CheckIfSaved first and, when it returns False, restore
' the control from its Last... field.
Option Strict Off
Option Explicit On 

Imports System.Globalization

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Deklarationen

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Changing the sample count discards the current samples and rebuilds the table. The IsSystem
    ''' guard also swallows the event raised when the code itself sets SelectedIndex.
    ''' </summary>
    Private Sub lstAnzahl_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAnzahl.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then 'muss sein, weil sonst bei CheckIfSaved::FillSampleList dieses Event ausgelöst wird, das vorher schon gefeuert hatte
                ' When CheckIfSaved returns False the old count is restored. AnzahlProben is
                ' 1-based, so 3 samples selects index 2. IsSystem stays True meanwhile so that
                ' this assignment does not re-enter the handler.
                If Not CheckIfSaved() Then
                    'Bereich muss gesperrt sein, weil das Auswählen hier wegen CheckifSaved
                    '(dort kann die ComboBox nicht mehr "zurückspringen") wieder die alte Auswahl
                    'auslöst
                    IsSystem = True
                    lstAnzahl.SelectedIndex = AnzahlProben - 1
                    IsSystem = False
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' The list index is zero-based, so index 4 means 5 samples.
            AnzahlProben = lstAnzahl.SelectedIndex + 1
            txtVerdünnung.Text = String.Empty
            txtEinwaage.Text = String.Empty
            ' Weight, dilution and the sample collection are cleared before
            ' FillGrid/FillGridStärke so the new layout starts without old sample data.
            colSamples.Clear()
            If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                FillGridStärke()
            Else
                FillGrid()
            End If

            cmdOK.Enabled = True
            ' SetBackground is used here even for the starch layouts; mode 0 colours the reading
            ' columns for typing, mode 1 for measurement.
            If chkManuell.Enabled Then
                If chkManuell.Checked Then
                    SetBackground(0)
                Else
                    SetBackground(1)
                End If
            End If

            cmdInfo.Enabled = True
            chkDoppel.Enabled = True
            chkManuell.Enabled = True
        Catch ex As Exception
            WriteError("Sub lstAnzahl_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggling double determination keeps the sample list and rebuilds only the table layout.
    ''' LastchkDoppelStatus is updated only after a successful rebuild, so a refused change can be
    ''' undone.
    ''' </summary>
    Private Sub chkDoppel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDoppel.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then 'Dient zur Prüfung, ob schon Änderungen vorliegen, und ändert nicht die grid-Werte
                If Not CheckIfSaved() Then
                    IsSystem = True
                    chkDoppel.Checked = LastchkDoppelStatus
                    IsSystem = False
                    Exit Sub
                End If
                txtVerdünnung.Text = String.Empty
                txtEinwaage.Text = String.Empty
                ' The sample list is loaded only when it is still empty, for example after
                ' lstAnzahl cleared it.
                If colSamples.Count = 0 Then FillSampleList(True)

                If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                    FillGridStärke()
                Else
                    FillGrid()
                End If
                CheckBackground()

                ' In manual mode the rows without a sample in column 1 are locked again after the
                ' rebuild.
                If chkManuell.Checked Then DisableEmptyRows()
                LastchkDoppelStatus = chkDoppel.Checked

            End If

        Catch ex As Exception
            WriteError("Sub chkDoppel_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Manual entry replaces the measurement: timer, single, control, air and identification
    ''' options are switched off and the calculate button appears. Leaving manual entry restores
    ''' them.
    ''' </summary>
    Private Sub chkManuell_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkManuell.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then 'Dient zur Prüfung, ob schon Änderungen vorliegen, und ändert nicht die grid-Werte
                If Not CheckIfSaved() Then
                    IsSystem = True
                    chkManuell.Checked = LastchkManuellStatus
                    IsSystem = False
                    Exit Sub
                End If
                If chkManuell.Checked Then
                    ' Single mode is unchecked before being hidden, so a hidden chkEinzeln never
                    ' stays checked.
                    chkEinzeln.Checked = False
                    chkEinzeln.Visible = False
                    chkLuft.Enabled = False
                    chkUhr.Enabled = False
                    chkKontrolle.Enabled = False
                    chkKennung.Enabled = False
                    cmdRechnen.Visible = True
                    If Grid1.Rows.Count < 1 Then Exit Sub

                    CheckBackground()

                    DisableEmptyRows()

                    ' Selects the first reading cell (column 5) and focuses the grid so typing can
                    ' start at once.
                    Grid1.Rows(0).Cells(5).Selected = True
                    Grid1.Focus()

                Else
                    chkEinzeln.Visible = True
                    chkLuft.Enabled = True
                    chkUhr.Enabled = True
                    chkKontrolle.Enabled = True
                    chkKennung.Enabled = True
                    cmdRechnen.Visible = False
                    CheckBackground()

                End If
                LastchkManuellStatus = chkManuell.Checked
            End If
            ' PrepareGrid runs whenever the table has been filled, including the case where the
            ' change was made by code (IsSystem).
            If IsFilled Then PrepareGrid()

        Catch ex As Exception
            WriteError("Sub chkManuell_CheckedChanged", ex)
        End Try
    End Sub

    '--------------------------------------------------------------
    'RadioButton : einer der 4 Radiobuttons wurde manipuliert
    '--------------------------------------------------------------
    Private Sub rbtUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbtUnit1.CheckedChanged, rbtUnit2.CheckedChanged, rbtUnit3.CheckedChanged, rbtUnit4.CheckedChanged
        ' CheckedChanged fires for the button being unchecked and for the one being checked. Each
        ' call tests all four buttons, so the cells follow whichever button is checked now.
        Try
            If Not IsActivated Then Exit Sub
            If IsSystem Then Exit Sub

            ' Only the row of the first selected cell is changed. Column 10 gets the result of the
            ' chosen unit and the Unit column its number, which Grid1_CellEnter reads back.
            If Grid1.SelectedCells.Count > 0 Then
                Dim intRow As Integer = Grid1.SelectedCells(0).RowIndex
                If rbtUnit1.Checked Then
                    ' Units 1, 2 and 4 need a weight. With an empty or zero weight, unit 3 is
                    ' checked instead; that raises this event again and copies Result_3.
                    If Val(txtEinwaage.Text.Trim) = 0 Then
                        rbtUnit3.Checked = True
                        Exit Sub
                    End If
                    Grid1.Rows(intRow).Cells(10).Value = Grid1.Rows(intRow).Cells("Result_1").Value
                    Grid1.Rows(intRow).Cells("Unit").Value = 1
                End If
                If rbtUnit2.Checked Then
                    If Val(txtEinwaage.Text.Trim) = 0 Then
                        rbtUnit3.Checked = True
                        Exit Sub
                    End If
                    Grid1.Rows(intRow).Cells(10).Value = Grid1.Rows(intRow).Cells("Result_2").Value
                    Grid1.Rows(intRow).Cells("Unit").Value = 2
                End If
                If rbtUnit3.Checked Then
                    Grid1.Rows(intRow).Cells(10).Value = Grid1.Rows(intRow).Cells("Result_3").Value
                    Grid1.Rows(intRow).Cells("Unit").Value = 3
                End If
                If rbtUnit4.Checked Then
                    If Val(txtEinwaage.Text.Trim) = 0 Then
                        rbtUnit3.Checked = True
                        Exit Sub
                    End If
                    Grid1.Rows(intRow).Cells(10).Value = Grid1.Rows(intRow).Cells("Result_4").Value
                    Grid1.Rows(intRow).Cells("Unit").Value = 4
                End If
            End If
            SchalterRechnen("rbtUnit")

        Catch ex As Exception
            WriteError("Sub lstAnzahl_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Text inside TextChanged raises the event again. IsSystem is set first so the nested
    ''' call exits, and it is cleared in the Catch so an error does not leave the form blocked.
    ''' </summary>
    Private Sub txtEinwaage_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEinwaage.TextChanged
        Try
            If Not IsActivated Then Exit Sub
            If IsSystem Then Exit Sub
            IsSystem = True

            txtEinwaage.Text = txtEinwaage.Text.Trim
            ' Val reads only a dot as decimal separator, so "0,5" becomes "0.5" and is read as
            ' 0.5; without the replacement Val would stop at the comma and return 0.
            txtEinwaage.Text = txtEinwaage.Text.Replace(",", ".")
            ' Rewriting Text moves the caret, so it is put back at the end for further typing.
            txtEinwaage.SelectionStart = txtEinwaage.TextLength
            txtEinwaage.ScrollToCaret()
            ' A positive weight fills the weight field through FillField(2) and selects unit 1;
            ' otherwise unit 3, the unit that needs no weight. Because IsSystem is still True,
            ' rbtUnit_CheckedChanged exits and the cells are not rewritten here.
            If Val(txtEinwaage.Text) > 0 Then
                IsAutomatic = True
                FillField(2)
                IsAutomatic = False
                rbtUnit1.Checked = True
                If IsCalculated Then Calculate()
            Else
                rbtUnit3.Checked = True
            End If
            IsSystem = False

        Catch ex As Exception
            IsSystem = False
            WriteError("Sub txtEinwaage_TextChanged, Text =" & txtEinwaage.Text, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Same cleaning and guard as the weight field; a positive dilution is written through
    ''' FillField(4). A zero or empty dilution changes nothing in the table and triggers no
    ''' calculation.
    ''' </summary>
    Private Sub txtVerdünnung_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVerdünnung.TextChanged
        Try
            If Not IsActivated Then Exit Sub
            If IsSystem Then Exit Sub
            IsSystem = True

            txtVerdünnung.Text = txtVerdünnung.Text.Trim
            txtVerdünnung.Text = txtVerdünnung.Text.Replace(",", ".")
            txtVerdünnung.SelectionStart = txtVerdünnung.TextLength
            txtVerdünnung.ScrollToCaret()
            If Val(txtVerdünnung.Text) > 0 Then
                IsAutomatic = True
                FillField(4)
                IsAutomatic = False
                If IsCalculated Then Calculate()
            End If
            IsSystem = False

        Catch ex As Exception
            IsSystem = False
            WriteError("Sub txtVerdünnung_TextChanged, Text =" & txtVerdünnung.Text, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restricting to the first parameter forces single mode and locks its check box; unchecking
    ''' releases the lock but leaves single mode as it was.
    ''' </summary>
    Private Sub chkNurErsterParameter_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNurErsterParameter.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then 'Dient zur Prüfung, ob schon Änderungen vorliegen, und ändert nicht die grid-Werte
                If Not CheckIfSaved() Then
                    IsSystem = True
                    chkNurErsterParameter.Checked = LastchkNurErsterParameter
                    IsSystem = False
                    Exit Sub
                End If

                If chkNurErsterParameter.Checked Then
                    chkEinzeln.Checked = True
                    chkEinzeln.Enabled = False
                Else
                    chkEinzeln.Enabled = True
                End If

                If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                    FillGridStärke()
                Else
                    FillGrid()
                End If
                CheckBackground()

                LastchkNurErsterParameter = chkNurErsterParameter.Checked
            End If

        Catch ex As Exception
            WriteError("Sub chkNurErsterParameter_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first wait time comes from Min1 of the test data and is halved when the option is
    ''' checked and visible. Example: Min1 = 10 shows "5 min" and stores 5 × 60 × 1000 = 300000 ms.
    ''' </summary>
    Private Sub chkLactose15_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLactose15.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then 'Dient zur Prüfung, ob schon Änderungen vorliegen, und ändert nicht die grid-Werte
                If Not CheckIfSaved() Then
                    IsSystem = True
                    chkLactose15.Checked = LastchkLactose15
                    IsSystem = False
                    Exit Sub
                End If

                Wartezeit(0) = drTestDaten("Min1")
                If chkLactose15.Checked And chkLactose15.Visible Then Wartezeit(0) = Wartezeit(0) / 2
                lblT1.Text = Wartezeit(0).ToString(CI) & " min"
                ' Wartezeit holds milliseconds; the label keeps the minutes computed just before
                ' this conversion.
                Wartezeit(0) = Wartezeit(0) * 60 * 1000
                LastchkLactose15 = chkLactose15.Checked
            End If
        Catch ex As Exception
            WriteError("Sub chkLactose15_CheckedChanged", ex)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    'mit den Cell-Prozeduren soll erzwungen werden, dass in den Grid-Zellen keine
    'Buchstaben oder Minus-, komma, Punkt-zeichen (usw.)eingegeben werden können.
    'auf Grund einer ComboBox-kontrollierten Dezimalzeichen bekommen die Punkte/Kommas
    'die korrekte Form.
    '------------------------------------------------------------------------------
    Private Sub Grid1_EditingControlShowing(ByVal sender As System.Object, ByVal e1 As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Grid1.EditingControlShowing
        ' The row and column being edited are kept in ZellIvent for CellKeyPress.
        Try
            ZellIvent = Nothing
            ZellIvent.row = Grid1.SelectedCells(0).RowIndex
            ZellIvent.col = Grid1.SelectedCells(0).ColumnIndex
            ZellIvent.Cell = Grid1.EditingControl
            ' The grid reuses its editing control, so the handler is removed before being added to
            ' keep it from running several times per key.
            RemoveHandler ZellIvent.Cell.KeyPress, AddressOf CellKeyPress
            AddHandler ZellIvent.Cell.KeyPress, AddressOf CellKeyPress
        Catch ex As Exception
            WriteError("Sub Grid1_EditingControlShowing", ex)

        End Try
    End Sub


    ''' <summary>
    ''' The key filter uses ASCII codes: Backspace passes, digits (48 to 57) pass, comma (44) and
    ''' period (46) become Dezimalzeichen, and minus (45), slash (47) and everything below 44 or
    ''' above 57 is blanked. Columns 0 and 1 of an allowed row are not filtered; a row refused by
    ''' ZellRowOK takes no key at all.
    ''' </summary>
    Private Sub CellKeyPress(ByVal sender As Object, ByVal e1 As System.Windows.Forms.KeyPressEventArgs)
        Try
            If ZellRowOK(ZellIvent.row, ZellIvent.col) Then
                If ZellIvent.col > 1 Then
                    Dim ascii As Integer = Asc(e1.KeyChar)
                    If ascii = Keys.Back Then Exit Sub
                    If ascii = 45 Or ascii = 47 Or ascii > 57 Or ascii < 44 Then e1.KeyChar = String.Empty
                    If ascii = 44 Or ascii = 46 Then e1.KeyChar = Dezimalzeichen
                End If
            Else
                e1.KeyChar = String.Empty
            End If

        Catch ex As Exception
            WriteError("Sub CellKeyPress", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the cell may be typed in: row 0 is refused in columns 0 and 1, and with
    ''' chkDoppel row 1 is refused entirely. The loops refuse further rows computed from
    ''' AnzahlProben; any exception returns False.
    ''' </summary>
    Private Function ZellRowOK(ByVal row As Integer, ByVal col As Integer) As Boolean
        Try
            If row = 0 And col < 2 Then Return False
            If chkDoppel.Checked Then
                If row = 1 Then Return False
                For i As Integer = 0 To 100
                    Dim n As Integer = i * 2 * AnzahlProben + 3 * i - 1 'vorherige Zeile (Doppel-Groß-Zweier-Gruppenanzahl minus 1 (1. Zeile)
                    If n > row Or n < 0 Then Exit For
                    If row = n Then Return False
                    If row = n + 1 Then Return False
                    If row = n + 2 Then Return False
                Next
            Else
                For i As Integer = 0 To 100
                    Dim n As Integer = i * AnzahlProben + 2 * i - 1 'vorherige Zeile (Doppel-Groß-Zweier-Gruppenanzahl minus 1 (1. Zeile)
                    If n > row Or n < 0 Then Exit For
                    If row = n Then Return False
                    If row = n + 1 Then Return False
                Next
            End If
            Return True

        Catch ex As Exception
            WriteError("Function ZellRowOK, Row =" & row.ToString(CI), ex)
        End Try
        Return False
    End Function

    Private Sub Grid1_KeyDown(ByVal sender As Object, ByVal e1 As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        ' Outside manual entry, Enter is suppressed so it does not move the selection in the grid.
        If chkManuell.Checked = False And e1.KeyCode = Keys.Enter Then
            e1.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Grid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        ' Every released key recalculates once results exist, so edited readings show their effect
        ' at once.
        If IsCalculated Then Calculate()
    End Sub

    Private Sub txtInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInfo.TextChanged
        ' Any change to the description allows starting a measurement.
        cmdOK.Enabled = True
        If txtInfo.Text.Trim <> String.Empty Then MyParent.SetControlWindow(txtInfo)
    End Sub

    ''' <summary>
    ''' Enter in the sample description starts the measurement like cmdOK.
    ''' </summary>
    Private Sub txtInfo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInfo.KeyUp
        If e.KeyCode = Keys.Enter AndAlso cmdOK.Enabled AndAlso cmdOK.Visible Then cmdOK_Click(sender, e)
    End Sub

    ''' <summary>
    ''' A check box (ST) is committed at once, so its value reaches the table and CellValueChanged
    ''' without leaving the cell.
    ''' </summary>
    Private Sub Grid1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        Try
            If Grid1.IsCurrentCellDirty AndAlso TypeOf Grid1.CurrentCell Is DataGridViewCheckBoxCell Then
                Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' An entry of the user in the table recalculates the results once they exist. FillField
    ''' (IsAutomatic) and the calculation itself (IsSystem) write cells too and are left out.
    ''' </summary>
    Private Sub Grid1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellValueChanged
        ' The checks combine with Or and are all evaluated; any of them ends the handler, and the
        ' header row (RowIndex -1) is ignored.
        If Not IsActivated Or IsAutomatic Or IsSystem Or MessungLäuft Or e.RowIndex < 0 Then Exit Sub
        Try
            If IsCalculated Then
                IsSystem = True
                Calculate()
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CellValueChanged, e.RowIndex = " & e.RowIndex.ToString(CI) & ", e.ColumnIndex = " & e.ColumnIndex.ToString(CI), ex)
        End Try
        ' IsSystem is cleared outside the Try so an error in Calculate cannot leave it set.
        IsSystem = False
    End Sub

    ''' <summary>
    ''' A value the column cannot take is reported with its column and row; the cell gets its stored
    ''' value back.
    ''' </summary>
    Private Sub Grid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles Grid1.DataError
        Try
            Dim Meldung As String = MyParent._lang.GetLangVal("General", "DataGridError")
            Meldung &= " " & MyParent._lang.GetLangVal("General", "DataGridColumn") & " " & e.ColumnIndex.ToString(CI)
            Meldung &= " " & MyParent._lang.GetLangVal("General", "DataGridRow") & " " & e.RowIndex.ToString(CI)
            MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' CancelEdit discards the typed value so the cell can be left.
            Grid1.CancelEdit()
        Catch ex As Exception
            WriteError("Sub Grid1_DataError", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The unit buttons act on the row of the selected cell (rbtUnit_CheckedChanged), so entering
    ''' or clicking a calculated row shows the unit stored in its Unit column (1 to 4; -99 before
    ''' the first calculation leaves the buttons as they are).
    ''' </summary>
    Private Sub Grid1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellEnter, Grid1.CellClick
        If Not IsActivated Or IsSystem Or e.RowIndex < 0 Then Exit Sub
        Try
            Dim Einheit() As RadioButton = {rbtUnit1, rbtUnit2, rbtUnit3, rbtUnit4}
            Dim Unit As Object = Grid1.Rows(e.RowIndex).Cells("Unit").Value
            If Unit Is DBNull.Value OrElse CInt(Unit) < 1 OrElse CInt(Unit) > 4 Then Exit Sub
            ' IsSystem keeps rbtUnit_CheckedChanged from running while the button is set, so
            ' column 10 of the row is not rewritten. Example: Unit 2 checks Einheit(1), which is
            ' rbtUnit2.
            IsSystem = True
            Einheit(CInt(Unit) - 1).Checked = True
        Catch ex As Exception
            WriteError("Sub Grid1_CellEnter, e.RowIndex = " & e.RowIndex.ToString(CI), ex)
        End Try
        IsSystem = False
    End Sub

    ''' <summary>
    ''' In manual entry a double click opens a writable cell for typing.
    ''' </summary>
    Private Sub Grid1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellDoubleClick
        Try
            ' Double clicks on headers (index -1) and during a measurement are ignored.
            If e.RowIndex < 0 Or e.ColumnIndex < 0 Or MessungLäuft Then Exit Sub
            If chkManuell.Checked AndAlso Not Grid1.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then Grid1.BeginEdit(True)
        Catch ex As Exception
            WriteError("Sub Grid1_CellDoubleClick, e.RowIndex = " & e.RowIndex.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl and a double click on the form by an authenticated administrator show the hidden
    ''' simulation button, which fills the table with test readings and calculates them.
    ''' </summary>
    Private Sub frmEnzyme_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ' The conditions combine with And, so all three are evaluated even when Ctrl is not held.
        If Control.ModifierKeys = Keys.Control And MyParent._MN_User.Is_Administrator And MyParent._MN_User.Is_Authenticated Then
            cmdSimulation.Visible = True
            cmdSimulation.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Double clicking a value of the test lets the operator change it for this run in frmInputBox
    ''' (the test file stays as it is): the E coefficient (Label 0), factors 1 to 3 (Label 1 to 3,
    ''' computed there from V, M, dil, v and the formula factor; the labels show ten times the
    ''' factor), the wait times 1 to 3 in minutes (Label 4 to 6) and the dilution factors df1, df2
    ''' (Label 7, 8). The dialog hands its value back through Input_Box or Input_Box_2.
    ''' </summary>
    Private Sub lblWert_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEcoeff.DoubleClick, lblF1.DoubleClick, lblF2.DoubleClick, lblF3.DoubleClick, lblT1.DoubleClick, lblT2.DoubleClick, lblT3.DoubleClick, lbldf11.DoubleClick, lbldf22.DoubleClick
        Dim Werte() As Label = {lblEcoeff, lblF1, lblF2, lblF3, lblT1, lblT2, lblT3, lbldf11, lbldf22}
        Dim Titel() As Label = {Label3, Label4, Label5, Label6, Label7, Label8, Label9, lbldf1, lbldf2}
        ' The index of the clicked label in Werte selects both its title in Titel and the Case
        ' below.
        Dim Index As Integer = Array.IndexOf(Werte, sender)
        Try
            If MessungLäuft Or lstTest.SelectedIndex < 0 Or drTestDaten Is Nothing Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Both return fields are reset before the dialog opens, so a value left from an
            ' earlier dialog cannot be taken as the new one.
            InputBox = String.Empty
            InputBox2 = Nothing
            Using dlg As New frmInputBox
                dlg.SetMyParent = MyParent
                dlg.Get_Form = Me
                dlg.Get_Label = Index
                dlg.Test_No = TestID
                dlg.Get_Text = Titel(Index).Text
                Select Case Index
                    Case 0
                        dlg.TextBox1.Text = Epsilon.ToString(CI)
                    Case 1, 2, 3
                        ' F_UP1 and F_Down1 belong to factor 1 only, as in the printed formula.
                        If Index = 1 Then
                            dlg.Get_Values = New Double() {CDbl(drTestDaten("V1")), CDbl(drTestDaten("M1")), CDbl(drTestDaten("F_UP1")), ProbeVolumen(0), CDbl(drTestDaten("F_Down1"))}
                        Else
                            ' For factors 2 and 3, 0 is passed in place of the F_UP and F_Down
                            ' values of factor 1.
                            dlg.Get_Values = New Double() {CDbl(drTestDaten("V" & Index.ToString(CI))), CDbl(drTestDaten("M" & Index.ToString(CI))), 0, ProbeVolumen(Index - 1), 0}
                        End If
                    Case 4, 5, 6
                        ' Wartezeit is stored in milliseconds; 60000 converts it to minutes for
                        ' editing, for example 300000 ms shows 5.
                        dlg.TextBox1.Text = (Wartezeit(Index - 4) / 60000).ToString(CI)
                    Case 7
                        dlg.TextBox1.Text = df1.ToString(CI)
                    Case 8
                        dlg.TextBox1.Text = df2.ToString(CI)
                End Select
                dlg.ShowDialog()
            End Using

            ' Nothing was handed back when the dialog was closed without OK.
            If Index > 0 And Index < 4 Then
                If InputBox2 Is Nothing Then Exit Sub
                Select Case Index
                    Case 1
                        ' Element 5 of the returned array holds ten times the factor, so it is
                        ' divided by 10 here and multiplied back for display. Example: 12.5 gives
                        ' F1 = 1.25, shown as "12.50".
                        F1 = InputBox2(5) / 10
                        lblF1.Text = Format(10 * F1, "#0.00##")
                    Case 2
                        F2 = InputBox2(5) / 10
                        lblF2.Text = Format(10 * F2, "#0.00##")
                    Case 3
                        F3 = InputBox2(5) / 10
                        lblF3.Text = Format(10 * F3, "#0.00##")
                End Select
            Else
                If InputBox = String.Empty Then Exit Sub
                Select Case Index
                    Case 0
                        Epsilon = Val(InputBox)
                        lblEcoeff.Text = InputBox
                    Case 4, 5, 6
                        ' The entered minutes are stored as milliseconds, for example "2.5"
                        ' becomes 150000.
                        Wartezeit(Index - 4) = CInt(Val(InputBox) * 60 * 1000)
                        ' Werte(Index) is lblT1 to lblT3 for Index 4 to 6.
                        Werte(Index).Text = InputBox & " min"
                    Case 7
                        df1 = Val(InputBox)
                        lbldf11.Text = InputBox
                    Case 8
                        df2 = Val(InputBox)
                        lbldf22.Text = InputBox
                End Select
            End If
            If IsCalculated Then Calculate()
        Catch ex As Exception
            WriteError("Sub lblWert_DoubleClick, Index = " & Index.ToString(CI), ex)
        End Try
    End Sub

    Private Sub frmEnzyme_KeyDown(ByVal sender As Object, ByVal e1 As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' During a measurement with identification checked, Enter requests a break through
        ' Abbrechen and does not reach the focused control.
        If MessungLäuft Then
            If chkKennung.Checked AndAlso e1.KeyCode = Keys.Enter Then
                e1.SuppressKeyPress = True
                Abbrechen = True
            End If
        End If
        'Suppresst werden soll NUR ENTER, weil wenn sonstige Tasten geschlossen werden
        'auch Enter gedrückt sein kann ()
    End Sub

    Private Sub chkEinzeln_CheckedChanged(ByVal sender As System.Object, ByVal e1 As System.EventArgs) Handles chkEinzeln.CheckedChanged
        ' Single mode and new order are exclusive: new order can be set only while single mode is
        ' off.
        If chkEinzeln.Checked Then
            chkNewOrder.Enabled = False
        Else
            chkNewOrder.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Counts the rows whose UseControl cell is True; DBNull cells count as not set, and on error
    ''' the count reached so far is returned.
    ''' </summary>
    Private Function CountControle() As Integer
        Dim intAnzahl As Integer = 0
        Try
            For intRow As Integer = 0 To Grid1.Rows.Count - 1
                With Grid1.Rows(intRow)
                    If .Cells("UseControl").Value IsNot DBNull.Value AndAlso CBool(.Cells("UseControl").Value) = True Then
                        intAnzahl += 1
                    End If
                End With
            Next

        Catch ex As Exception
            WriteError("Function CountControle", ex)
        End Try
        Return intAnzahl
    End Function

    ''' <summary>
    ''' Sets UseControl only on rows whose column 3 holds a number greater than 0; rows with DBNull
    ''' or zero there keep their value.
    ''' </summary>
    Private Sub SetcontroleColumn(ByVal Value As Boolean)

        Try
            For introw As Integer = 0 To Grid1.Rows.Count - 1
                With Grid1.Rows(introw)
                    If .Cells(3).Value IsNot DBNull.Value Then
                        If CDbl(.Cells(3).Value) > 0 Then
                            .Cells("UseControl").Value = Value
                        End If
                    End If
                End With
            Next

        Catch ex As Exception
            WriteError("Sub SetcontroleColumn, Value =" & Value.ToString, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Returns a wait time for the listed test IDs, 2 or 5. Return Nothing in an Integer function
    ''' yields 0 for every other ID.
    ''' </summary>
    Private Function GetWaitTime() As Integer

        Select Case TestID
            Case 1  'alphaGalactosidase
                Return 2
            Case 2   'ENDF, Endoxigal test
                Return 2
            Case 3   'Urease
                Return 2
            Case 4  'Ureasealkalisch
                Return 2
            Case 5  'Arginindihydrolase
                Return 2
            Case 8  'ESBLchromogen
                Return 2
            Case 14  'Pepsininhibitor ab 01.02.07!!!
                Return 2
            Case 15  'TrypsinHemmstoff
                Return 5
            Case 17  'Glucosaminidase
                Return 2
            Case 19   'ENDF
                Return 2
            Case 21  'ChymotrypsinHemmstoff
                Return 2
            Case 23  'Peroxidase
                Return 2
            Case 24  '4MethylUmbelliferylAcetat
                Return 5
            Case 28  'THMO
                Return 5
            Case 29  'Urease alkalisch mit Puffer
                Return 2
            Case 30  'Urease alkalisch mit Puffer
                Return 2

            Case Else
                Return Nothing


        End Select

    End Function


    ''' <summary>
    ''' Locks test choice, layout options and office export while a measurement runs; Enablen is the
    ''' counterpart.
    ''' </summary>
    Private Sub Disablen()
        lstTest.Enabled = False
        lstAnzahl.Enabled = False
        txtInfo.Enabled = False
        chkDoppel.Enabled = False

        chkUhr.Enabled = False
        chkEinzeln.Enabled = False
        chkManuell.Enabled = False
        chkKontrolle.Enabled = False
        chkLuft.Enabled = False
        chkKennung.Enabled = False
        chkNewOrder.Enabled = False

        cmdRechnen.Enabled = False

        cmdExcel.Enabled = False
        cmdOpenOffice.Enabled = False
    End Sub

    ''' <summary>
    ''' IsBreak True keeps Abbrechen, Beenden and the software break flag as they are, so the caller
    ''' can still see that the run was stopped; False clears them for the next run.
    ''' </summary>
    Private Sub Enablen(ByVal IsBreak As Boolean)
        lstTest.Enabled = True
        lstAnzahl.Enabled = True
        txtInfo.Enabled = True
        chkDoppel.Enabled = True

        chkUhr.Enabled = True
        chkEinzeln.Enabled = True
        chkNewOrder.Enabled = True
        chkManuell.Enabled = True
        chkKontrolle.Enabled = True
        chkLuft.Enabled = True
        chkKennung.Enabled = True

        cmdRechnen.Enabled = True

        ' The office buttons are not simply enabled; CheckOfficeButton decides their state.
        MyParent.CheckOfficeButton(cmdExcel, True)
        MyParent.CheckOfficeButton(cmdOpenOffice, False)
        If IsBreak = False Then
            Abbrechen = False
            Beenden = False
            MyParent._Software.Abbrechen = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the shared message window without blocking. The caret is put at the end of the text,
    ''' and the window is brought to the front so it stays visible over this form.
    ''' </summary>
    Private Sub showHinweis(ByVal Hinweis As String)
        MyParent._MNMessage.txtLabel.Text = Hinweis
        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
        System.Media.SystemSounds.Asterisk.Play()
        MyParent._MNMessage.Show()
        MyParent._MNMessage.BringToFront()
    End Sub

    Private Sub hideHinweis()
        MyParent._MNMessage.Hide()
    End Sub

    ''' <summary>
    ''' A row without a sample in column 1 is locked in every column; DBNull.ToString gives an empty
    ''' string, so DBNull counts as empty.
    ''' </summary>
    Private Sub DisableEmptyRows()
        Try
            For intRow As Integer = 0 To Grid1.Rows.Count - 1
                If Grid1.Rows(intRow).Cells(1).Value.ToString.Trim = String.Empty Then
                    For intCol As Integer = 0 To Grid1.Columns.Count - 1
                        Grid1.Rows(intRow).Cells(intCol).ReadOnly = True
                    Next
                End If
            Next

        Catch ex As Exception
            WriteError("Sub DisableEmptyRows", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Locks column 7 on the sample rows 1 to AnzahlProben, or 1 to 2 × AnzahlProben with double
    ''' determination. Example: 3 samples doubled locks rows 1 to 6.
    ''' </summary>
    Private Sub SetFormel6_Readonly()

        Try
            If chkDoppel.Checked = False Then
                For intRow As Integer = 1 To AnzahlProben
                    Grid1.Rows(intRow).Cells(7).ReadOnly = True
                Next
            Else
                For intRow As Integer = 1 To 2 * AnzahlProben
                    Grid1.Rows(intRow).Cells(7).ReadOnly = True
                Next
            End If

        Catch ex As Exception
            WriteError("Sub SetFormel6_Readonly", ex)
        End Try
    End Sub

    Private Sub CheckBackground()
        Try
            If Grid1.Rows.Count < 1 Then Exit Sub
            ' Manual entry opens the reading columns 5 to 7 and disables cmdOK until results are
            ' calculated.
            If chkManuell.Checked Then
                Grid1.Columns(5).ReadOnly = False
                Grid1.Columns(6).ReadOnly = False
                Grid1.Columns(7).ReadOnly = False
                cmdOK.Enabled = False
                If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                    SetBackgroundStärke(0)
                Else
                    SetBackground(0)
                End If

                ' Runs after the column was opened so the cells locked for formula 6 stay
                ' read-only.
                If Formel = 6 Then SetFormel6_Readonly()
                Grid1.Rows(0).Cells(5).Selected = True
            Else
                Grid1.Columns(5).ReadOnly = True
                Grid1.Columns(6).ReadOnly = True
                Grid1.Columns(7).ReadOnly = True

                cmdOK.Enabled = True
                If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                    SetBackgroundStärke(1)
                Else
                    SetBackground(1)
                End If

            End If
        Catch ex As Exception
            WriteError("Sub CheckBackground", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Colours the rows of the FillGrid layouts: blank rows (one per parameter block, two with
    ''' chkDoppel) and the empty rows between the blocks in Grau, sample rows in white. Mode 0
    ''' (manual entry) shows the readings E1 to E3 white to type in, mode 1 (measurement) grey.
    ''' </summary>
    Private Sub SetBackground(ByVal Mode As Integer)
        Try
            ' A row counts as blank when it is the empty row of any parameter, or, with chkDoppel,
            ' the row right after it.
            For intRow As Integer = 0 To Grid1.Rows.Count - 1
                Dim IsBlank As Boolean = False
                For Parameter As Integer = 0 To AnzahlParameter - 1
                    If intRow = GetEmptyRowIndex(Parameter) Or (chkDoppel.Checked And intRow = GetEmptyRowIndex(Parameter) + 1) Then IsBlank = True
                Next
                SetRowBackground(intRow, IsBlank, Mode)
            Next
        Catch ex As Exception
            WriteError("Sub SetBackground, Mode = " & Mode.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same colours for the starch layouts of FillGridStärke and FillGridStärkeDouble, where every
    ''' even row is a blank and the row after it its sample.
    ''' </summary>
    Private Sub SetBackgroundStärke(ByVal Mode As Integer)
        Try
            For intRow As Integer = 0 To Grid1.Rows.Count - 1
                SetRowBackground(intRow, intRow Mod 2 = 0, Mode)
            Next
        Catch ex As Exception
            WriteError("Sub SetBackgroundStärke, Mode = " & Mode.ToString(CI), ex)
        End Try
    End Sub

    Private Sub SetRowBackground(ByVal intRow As Integer, ByVal IsBlank As Boolean, ByVal Mode As Integer)
        With Grid1.Rows(intRow)
            ' A row without a sample in column 1 is grey like a blank. Such rows keep the row
            ' colour in columns 5 to 7, because the cell styles below are set only for rows with a
            ' sample.
            If IsBlank Or .Cells(1).Value.ToString.Trim = String.Empty Then
                .DefaultCellStyle.BackColor = Grau
            Else
                .DefaultCellStyle.BackColor = Color.White
            End If
            If .Cells(1).Value.ToString.Trim = String.Empty Then Exit Sub
            For intCol As Integer = 5 To 7
                ' The cell style overrides the row colour: white marks readings to type in, Grau
                ' readings that come from the measurement.
                If Mode = 0 Then
                    .Cells(intCol).Style.BackColor = Color.White
                Else
                    .Cells(intCol).Style.BackColor = Grau
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Empties only the readings, deltas and result of each row of dtMessErgebnis; the rows
    ''' themselves and their other fields stay.
    ''' </summary>
    Private Sub ClearGrid()
        Try
            For intRow As Integer = 0 To dtMessErgebnis.Rows.Count - 1
                drMessErgebnis = dtMessErgebnis.Rows(intRow)
                drMessErgebnis("E1") = System.DBNull.Value
                drMessErgebnis("E2") = System.DBNull.Value
                drMessErgebnis("E3") = System.DBNull.Value
                drMessErgebnis("Delta_1") = System.DBNull.Value
                drMessErgebnis("Delta_2") = System.DBNull.Value
                drMessErgebnis("Result") = System.DBNull.Value
            Next

        Catch ex As Exception
            WriteError("Sub ClearGrid", ex)
        End Try
    End Sub

End Class
