' Handles the user actions on a quality-control form: choosing a test and one of its standards,
' filtering and sorting the stored measurement grid, deleting or flagging rows in it, and starting
' a print or preview. Choosing a test in lstTest2 loads its record from dv_MN_Teste into NCTest
' and fills lstStandard2. Choosing a standard then shows its target value and limits in the
' labels. A grid click fills the form from that row through FillWindow instead. FillTable and
' FillComboBox build their views from ds.Tables(1), and the header double-click handler re-sorts
' the same DataView dv that FillTable created.
Imports System.Globalization
Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form

    'Sortierung

    Private Sub chkDatum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDatum.CheckedChanged
        Try
            ' Most handlers begin with these two guards, so events raised while the form is still
            ' loading or not yet activated are ignored.
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub

            ' The two pickers bound the date range and can only be edited while the date filter
            ' box is ticked.
            If chkDatum.Checked = True Then
                DateTimePicker1.Enabled = True
                DateTimePicker2.Enabled = True
            Else
                DateTimePicker1.Enabled = False
                DateTimePicker2.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub chkDatum_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub lstTest2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTest2.SelectedIndexChanged
        Dim MyRow As DataRow = Nothing
        Try
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            ' Selecting -1 happens when Grid1_CellClick clears the lists, and it skips all of the
            ' reload below.
            If lstTest2.SelectedIndex > -1 Then
                ' The filter is set before the row is read, because the list index is used as a
                ' position in this filtered view; the list order must match the view order for the
                ' right test to be loaded.
                dv_MN_Teste.RowFilter = "[DELETED] = False"
                lstStandard2.Enabled = True
                lstStandard2.Items.Clear()
                ' Picking a test clears any grid selection and the cached Kenngröße, Wellenlänge
                ' and Seriennummer values, so the form starts a fresh choice rather than one taken
                ' from a grid row.
                Grid1.ClearSelection()
                Kenngröße = String.Empty
                Wellenlänge = String.Empty
                Seriennummer = String.Empty
                MyRow = dv_MN_Teste.Item(lstTest2.SelectedIndex).Row

                ' Each CInt, CSng and CDbl throws on a DBNull or non-numeric cell; the Catch below
                ' then logs the error, and NCTest is left partly filled.
                NCTest.INDEX = CInt(MyRow("INDEX"))
                NCTest.REF = MyRow("REF").ToString.Trim
                NCTest.Name_DE = MyRow("NAME_DE").ToString.Trim
                NCTest.Name_EN = MyRow("NAME_EN").ToString.Trim
                NCTest.Name_FR = MyRow("NAME_FR").ToString.Trim
                NCTest.Name_PL = MyRow("NAME_PL").ToString.Trim
                NCTest.Name_ES = MyRow("NAME_ES").ToString.Trim
                NCTest.Zusatz = MyRow("Zusatz").ToString.Trim

                NCTest.Von = CSng(MyRow("von"))
                NCTest.Bis = CSng(MyRow("bis"))
                NCTest.Unit = MyRow("Einheit").ToString.Trim
                NCTest.Formula = MyRow("Zitierform").ToString.Trim
                NCTest.Küvette = CInt(MyRow("Kuevette"))
                NCTest.WL = CInt(MyRow("WL"))
                NCTest.Offset = CDbl(MyRow("Null-Offset"))
                NCTest.F4 = CSng(MyRow("F4"))
                NCTest.F3 = CSng(MyRow("F3"))
                NCTest.F2 = CSng(MyRow("F2"))
                NCTest.F1 = CSng(MyRow("F1"))
                NCTest.F0 = CSng(MyRow("F0"))
                NCTest.Dezimalen = CInt(MyRow("Dezimale"))
                NCTest.Photometer = CInt(MyRow("Photometer"))
                NCTest.LAST_CHANGED = MyRow("LAST_CHANGED").ToString.Trim
                NCTest.CHANGED_BY = MyRow("CHANGED_BY").ToString.Trim
                NCTest.strST_Index = MyRow("ST_INDEX").ToString.Trim

                Dim strIdentify As String = String.Empty
                ' Standard names are shown in German only when NamenSpalte is Name_DE; any value
                ' other than Name_DE or Name_EN falls back to Name_EN.
                If NamenSpalte <> "Name_DE" And NamenSpalte <> "Name_EN" Then
                    strIdentify = "Name_EN"
                Else
                    strIdentify = NamenSpalte
                End If

                ' With an empty ST_INDEX the test has no standards, and lstStandard2 stays empty
                ' after the Clear above.
                If NCTest.strST_Index.Length > 0 Then
                    NCTest.ST_Index = Get_Seperated_Standard_IDs(NCTest.strST_Index)
                    ' Standards is sized to match ST_Index, so the list item at position i, the
                    ' standard at i and the ID at i all refer to the same standard;
                    ' lstStandard2_SelectedIndexChanged depends on this when it indexes Standards
                    ' by the list position.
                    ReDim NCTest.Standards(NCTest.ST_Index.GetUpperBound(0))
                    NCTest.Standards.Initialize()
                    Dim i As Integer
                    For i = 0 To NCTest.ST_Index.GetUpperBound(0)
                        FillStandard(NCTest.ST_Index(i), NCTest.Standards(i))
                        'Standards listbox befüllen
                        Dim _val As String = NCTest.Standards(i).REF + " "
                        If strIdentify = "Name_DE" Then
                            _val += NCTest.Standards(i).Name_DE
                        Else
                            _val += NCTest.Standards(i).Name_EN
                        End If
                        ' The concentration is written with the culture CI, so the decimal
                        ' separator does not depend on the machine's locale; a list item reads
                        ' REF, name, concentration, unit and formula, separated by single spaces.
                        _val += " " + NCTest.Standards(i).Concentration.ToString(CI) + " " + NCTest.Standards(i).Unit + " " + NCTest.Standards(i).Formula
                        lstStandard2.Items.Add(_val)
                    Next i
                End If
            End If
        Catch ex As Exception
            WriteError("Sub lstTest2_SelectedIndexChanged", ex)
        Finally
            MyRow = Nothing
        End Try
    End Sub

    Private Sub lstStandard2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStandard2.SelectedIndexChanged

        Dim value As Double
        Dim Language As String
        Dim von As Double
        Dim bis As Double

        Try
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            If lstStandard2.SelectedIndex > -1 Then
                ' A chosen standard is enough for a preview, so the preview button is enabled here
                ' once.
                If cmdPreview.Enabled = False Then cmdPreview.Enabled = True
                Grid1.ClearSelection()
                ' An empty German test name clears the standard, method and unit texts, but the
                ' value and limit labels below are still filled from the chosen standard.
                If NCTest.Name_DE.Trim = String.Empty Then
                    txtStandard.Text = String.Empty
                    lbltxtMethode.Text = String.Empty
                    lbltxtEinheit.Text = String.Empty
                Else
                    txtStandard.Text = "NANOCONTROL " + lstStandard2.Text
                    Language = MyParent._lang.Get_ISO_Code
                    ' An ISO code other than the five listed leaves the method label with its
                    ' previous text.
                    Select Case Language
                        Case "DE"
                            lbltxtMethode.Text = NCTest.Name_DE
                        Case "EN"
                            lbltxtMethode.Text = NCTest.Name_EN
                        Case "FR"
                            lbltxtMethode.Text = NCTest.Name_FR
                        Case "PL"
                            lbltxtMethode.Text = NCTest.Name_PL
                        Case "ES"
                            lbltxtMethode.Text = NCTest.Name_ES
                    End Select
                    lbltxtEinheit.Text = NCTest.Standards(lstStandard2.SelectedIndex).Unit + " " + NCTest.Standards(lstStandard2.SelectedIndex).Formula
                End If
                lbltxtMesswert.Text = String.Empty
                value = NCTest.Standards(lstStandard2.SelectedIndex).Concentration
                ' Example: concentration 10 with tolerance 0.5 gives von 9.5 and bis 10.5, shown
                ' as "10.0", "9.50" and "10.50". A concentration of zero or less clears all five
                ' value and range labels.
                If value > 0 Then
                    von = value - NCTest.Standards(lstStandard2.SelectedIndex).Tolerance
                    bis = value + NCTest.Standards(lstStandard2.SelectedIndex).Tolerance

                    lbltxtSollwert.Text = Format$(value, "###0.0")
                    lbltxtGrenzeVon.Text = Format$(von, "###0.00")
                    lbltxtGrenzeBis.Text = Format$(bis, "###0.00")

                    lbltxtBereichVon.Text = NCTest.Standards(lstStandard2.SelectedIndex).FromValue.ToString(CI)
                    lbltxtBereichBis.Text = NCTest.Standards(lstStandard2.SelectedIndex).ToValue.ToString(CI)
                Else
                    lbltxtSollwert.Text = String.Empty
                    lbltxtGrenzeVon.Text = String.Empty
                    lbltxtGrenzeBis.Text = String.Empty
                    lbltxtBereichVon.Text = String.Empty
                    lbltxtBereichBis.Text = String.Empty
                End If
                ' Both LOT labels are cleared each time, so lot numbers shown for a previous
                ' standard do not carry over.
                lbltxtTestLOT.Text = String.Empty
                lbltxtStandardLOT.Text = String.Empty
                ' The company name entered at the first start; PrintButton asks for at least two
                ' characters.
                txtAnlage.Text = MyParent._MN_User.Company_Name
            End If
        Catch ex As Exception
            WriteError("Sub lstStandard2_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub rbtAnwender_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAnwender.CheckedChanged
        Try
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            ' Column 5 of ds.Tables(1) is the column that FillTable labels "Anwender", so the
            ' choice list is filled with user names.
            rbtSelectedUser.Text = MyParent._lang.GetLangVal("frmIQK", "rbtSelectedUser")
            FillComboBox(5)
        Catch ex As Exception
            WriteError("Sub rbtAnwender_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub rbtProbeort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtProbeort.CheckedChanged
        Try
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            ' Column 2 is the column labelled "Ort", so this handler fills the same choice list
            ' with locations instead of users.
            rbtSelectedUser.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton2")
            FillComboBox(2)
        Catch ex As Exception
            WriteError("Sub rbtProbeort_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub lstAuswertung_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAuswertung.SelectedIndexChanged
        Try
            ' Unlike the other handlers, this one checks only IsActivated, not IsLoaded.
            If IsActivated = False Then Exit Sub
            txtGrenzwert.Enabled = True
            txtToleranz.Enabled = True
            ' For evaluation choices 0 and 2, both fields are cleared and disabled, and the stored
            ' Toleranz and Grenzwert are set to -99; for any other choice, both fields stay
            ' enabled with their current text.
            If lstAuswertung.SelectedIndex = 2 Or lstAuswertung.SelectedIndex = 0 Then
                MyParent.SetControlWindow(txtGrenzwert)
                MyParent.SetControlWindow(txtToleranz)
                txtGrenzwert.Text = String.Empty
                txtToleranz.Text = String.Empty
                txtGrenzwert.Enabled = False
                txtToleranz.Enabled = False
                Toleranz = -99
                Grenzwert = -99
            End If
        Catch ex As Exception
            WriteError("Sub lstAuswertung_SelectedIndexChanged", ex)
        End Try

    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        PrintButton(True)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        PrintButton(False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub PrintButton(ByVal Preview As Boolean)
        Try
            ' The company-name check applies only when IsIQK is set.
            If IsIQK And txtAnlage.Text.Trim.Length < 2 Then
                MyParent.SetControlRed(txtAnlage, String.Empty, True)
                Exit Sub
            End If
            ' A chosen test prints directly; without one, SelectLines must return True before
            ' PrintChart4 runs.
            If lstTest2.SelectedIndex <> -1 Then
                PrintChart4(Preview)
            Else
                If SelectLines() Then PrintChart4(Preview)
            End If
        Catch ex As Exception
            WriteError("Sub PrintButton, Preview = " & Preview, ex)
        End Try
    End Sub

    Private Sub Grid1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellClick
        Dim Cell As DataGridViewCell

        Try
            If e.RowIndex > -1 Then
                ' CurrentCell is read instead of e.ColumnIndex; a cell click is taken to make the
                ' clicked cell the current cell.
                Cell = Grid1.CurrentCell

                ' Column 17 holds the deletion flag. Only an administrator can set it, and only
                ' from False to True after confirming; a row that is already flagged is left
                ' alone.
                If Cell.ColumnIndex = 17 Then
                    If MyParent._MN_User.Is_Administrator Then
                        If CBool(Cell.Value) = False Then
                            'Datensatz löschen
                            Dim MyMsg As String = MyParent._lang.GetLangVal("frmStatistik", "Daten Loeschen")
                            Dim result As Integer = MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.Yes Then
                                Cell.Value = True
                                ' The grid's sort order differs from the stored order, so the
                                ' row's original_row_index value is passed to the database manager
                                ' to find the record to delete.
                                Dim Index As Integer = CInt(Grid1.Rows.Item(e.RowIndex).Cells("original_row_index").Value)
                                MyParent._Quariria_DB_Manager.Delete_Quariria_XML_Database_Row(Index)
                                Grid1.EndEdit()
                            Else
                                Cell.Value = False
                                Grid1.EndEdit()
                            End If
                        End If
                    Else
                        ' A non-administrator's click on the flag is reset to False and committed
                        ' at once, so no deletion is recorded.
                        Cell.Value = False
                        Grid1.EndEdit()
                    End If
                End If

                Dim row As DataGridViewRow = Grid1.Rows(e.RowIndex)
                If lstStandard2.Visible Then
                    ' Clearing both lists raises their SelectedIndexChanged handlers, which do
                    ' nothing at index -1; this keeps a test choice from mixing with the data of
                    ' the grid row.
                    lstStandard2.SelectedIndex = -1
                    lstTest2.SelectedIndex = -1
                End If
                FillWindow(row)
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CellClick, e.RowIndex = " + e.RowIndex.ToString(CI) + ", e.ColumnIndex = " + e.ColumnIndex.ToString(CI), ex)
        End Try
    End Sub

    Private Sub FillTable()
        Try
            Dim dt As DataTable = ds.Tables(1)

            ' Choosing the year-month-day option is done before the view is built.
            rbtJahrMonatTag.Checked = True

            dv = New DataView(dt)
            dv.RowFilter = GetRowFilter()
            ' The initial order is by column 1, then column 3, then column 14.
            dv.Sort = dt.Columns(1).ColumnName + ", " + dt.Columns(3).ColumnName + ", " + dt.Columns(14).ColumnName

            ' This filter replaces the one from GetRowFilter. The grid shows only rows that are
            ' not deleted and whose flag column XMLNames(13) is True.
            Dim strFilter As String = "[deleted]=False AND [" + XMLNames(13) + "]=True"
            dv.RowFilter = strFilter

            Grid1.DataSource = dv

            MyParent.ChangeDate(dt)

            Dim i As Integer
            ' Every column is hidden, read-only and unsortable first, so only the columns set up
            ' below are shown. Sorting comes only from the header double-click handler.
            For i = 0 To Grid1.Columns.Count - 1
                Grid1.Columns.Item(i).Visible = False
                Grid1.Columns.Item(i).SortMode = DataGridViewColumnSortMode.NotSortable
                Grid1.Columns.Item(i).ReadOnly = True
            Next i

            Grid1.Columns.Item(0).Width = 80
            Grid1.Columns.Item(0).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Nummer")
            Grid1.Columns.Item(0).Visible = True

            Grid1.Columns.Item(1).Width = 180
            Grid1.Columns.Item(1).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Name")
            Grid1.Columns.Item(1).Visible = True

            Grid1.Columns.Item(2).Width = 120
            Grid1.Columns.Item(2).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Ort")
            Grid1.Columns.Item(2).Visible = True

            Grid1.Columns.Item(3).Width = 80
            Grid1.Columns.Item(3).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Datum")
            Grid1.Columns.Item(3).Visible = True

            Grid1.Columns.Item(4).Width = 80
            Grid1.Columns.Item(4).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Wert")
            Grid1.Columns.Item(4).Visible = True

            Grid1.Columns.Item(5).Width = 120
            Grid1.Columns.Item(5).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Anwender")
            Grid1.Columns.Item(5).Visible = True

            ' Column 7 is shown only in IQK mode.
            If IsIQK = True Then
                Grid1.Columns.Item(7).Width = 80
                Grid1.Columns.Item(7).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "ST_CONC")
                Grid1.Columns.Item(7).Visible = True
            End If

            Grid1.Columns.Item(22).Width = 80
            Grid1.Columns.Item(22).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "SendTo")
            Grid1.Columns.Item(22).Visible = True
            ' Column 22 is the only editable column; its check box drives the send question in
            ' Grid1_CurrentCellDirtyStateChanged.
            Grid1.Columns.Item(22).ReadOnly = False

            Grid1.AllowUserToAddRows = False
            Grid1.AllowUserToDeleteRows = False

            Grid1.AllowUserToOrderColumns = False

            Grid1.MultiSelect = False

            SetGridDigits()

        Catch ex As Exception
            WriteError("Sub FillTable", ex)
        End Try
    End Sub

    Private Function FillComboBox(ByVal Index As Integer) As Boolean
        Try
            Dim Eintrag As String
            ' An empty table returns False and leaves the list unchanged.
            If ds.Tables(1).Rows.Count > 0 Then
                ' The list is rebuilt, with the localized "all users" entry first, only when it
                ' holds more than one item; otherwise new entries are added to what is already
                ' there.
                If lstAuswahl.Items.Count > 1 Then
                    lstAuswahl.Items.Clear()
                    Eintrag = MyParent._lang.GetLangVal("frmIQK", "AlleUser")
                    lstAuswahl.Items.Add(Eintrag)
                End If
                Dim i As Integer
                For i = 0 To ds.Tables(1).Rows.Count - 1

                    ' A missing deleted flag is written back into the table as False, so the CBool
                    ' below never sees DBNull.
                    If ds.Tables(1).Rows(i)("deleted") Is DBNull.Value Then
                        ds.Tables(1).Rows(i)("deleted") = False
                    End If
                    If CBool(ds.Tables(1).Rows(i)("deleted")) = False Then
                        ' Index chooses the source column, and Contains skips duplicates. Example:
                        ' three rows with users A, B, A add only A and B, in that order.
                        Eintrag = ds.Tables(1).Rows(i)(Index).ToString.Trim
                        If lstAuswahl.Items.Contains(Eintrag) = False Then
                            lstAuswahl.Items.Add(Eintrag)
                        End If
                    End If
                Next i
                Return True
            End If
            Return False

        Catch ex As Exception
            WriteError("Function FillComboBox, Index = " + Index.ToString(CI), ex)
            Return False
        End Try
    End Function

    Private Sub Grid1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellLeave
        SetRowCountText()
    End Sub

    Private Sub Grid1_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        ' LoadIsReady keeps changes made while the grid is being filled from raising the send
        ' question.
        If LoadIsReady = False Then Exit Sub
        Dim Cell As DataGridViewCell = Grid1.CurrentCell
        Dim Result As DialogResult = DialogResult.None
        Try
            If Cell.ColumnIndex <> 22 Then Exit Sub
            If Grid1.IsCurrentCellDirty Then
                ' Once the user ticks chkAnzeige, the dialog is no longer shown; Result then stays
                ' None, and every later toggle is kept.
                If NichtAnzeigen = False Then
                    Media.SystemSounds.Question.Play()
                    'Fragen, ob wirklich gesendet werden soll
                    Using MyMsg As New frmMessage
                        With MyMsg
                            .SetMyParent = MyParent
                            .chkAnzeige.Visible = True
                            .ShowDialog()
                            NichtAnzeigen = .chkAnzeige.Checked
                            Result = .DialogResult
                        End With
                    End Using
                End If
                'Cancel Toggling if "No"  Or "Cancel"
                Dim PreviousValue As Boolean = Not CBool(Cell.EditedFormattedValue)
                If Result = DialogResult.No Or Result = DialogResult.Cancel Then
                    Cell.Value = PreviousValue
                End If
                Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
                ' On No or Cancel the previous value is set both before and after the commit, so
                ' the value that ends up committed is the old one.
                If Result = DialogResult.No Or Result = DialogResult.Cancel Then
                    Cell.Value = PreviousValue
                    Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
                ' AcceptChanges marks every row in the table as unchanged, so the toggle is
                ' treated as the stored state and not as a pending edit.
                ds.Tables(1).AcceptChanges()
                Grid1.Invalidate()
                Grid1.Refresh()
            End If
        Catch ex As Exception
            WriteError("Sub DataGrid_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    Private Sub Grid1_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Grid1.ColumnHeaderMouseDoubleClick
        Try
            If e.ColumnIndex = 0 Then
                ' Each column has its own counter, so the first double-click on any column sorts
                ' ascending and the next one descending. The later keys, mostly columns 3 and 14,
                ' break ties.
                If HeaderCounter0 = 0 Then
                    dv.Sort = ds.Tables(1).Columns(0).ColumnName + ", " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter0 = 1
                Else
                    dv.Sort = ds.Tables(1).Columns(0).ColumnName + " DESC, " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter0 = 0
                End If
            End If
            If e.ColumnIndex = 1 Then
                If HeaderCounter1 = 0 Then
                    dv.Sort = ds.Tables(1).Columns(1).ColumnName + ", " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter1 = 1
                Else
                    dv.Sort = ds.Tables(1).Columns(1).ColumnName + " DESC, " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter1 = 0
                End If
            End If
            If e.ColumnIndex = 2 Then
                If HeaderCounter2 = 0 Then
                    dv.Sort = ds.Tables(1).Columns(2).ColumnName + ", " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter2 = 1
                Else
                    dv.Sort = ds.Tables(1).Columns(2).ColumnName + " DESC, " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName
                    HeaderCounter2 = 0
                End If
            End If
            If e.ColumnIndex = 3 Then
                If HeaderCounter3 = 0 Then
                    ' For the date column the tie-breakers are column 14 and then column 0,
                    ' instead of 3 and 14.
                    dv.Sort = ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName + ", " + ds.Tables(1).Columns(0).ColumnName
                    HeaderCounter3 = 1
                Else
                    dv.Sort = ds.Tables(1).Columns(3).ColumnName + " DESC, " + ds.Tables(1).Columns(14).ColumnName + ", " + ds.Tables(1).Columns(0).ColumnName
                    HeaderCounter3 = 0
                End If
            End If

            ' Column 5 adds column 15 as a fourth key. A double-click on any other column, such as
            ' column 4, leaves the sort unchanged.
            If e.ColumnIndex = 5 Then
                If HeaderCounter5 = 0 Then
                    dv.Sort = ds.Tables(1).Columns(5).ColumnName + ", " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName + ", " + ds.Tables(1).Columns(15).ColumnName
                    HeaderCounter5 = 1
                Else
                    dv.Sort = ds.Tables(1).Columns(5).ColumnName + " DESC, " + ds.Tables(1).Columns(3).ColumnName + ", " + ds.Tables(1).Columns(14).ColumnName + ", " + ds.Tables(1).Columns(15).ColumnName
                    HeaderCounter5 = 0
                End If
            End If

        Catch ex As Exception
            WriteError("Sub Grid1_ColumnHeaderMouseDoubleClick", ex)
        End Try
    End Sub

End Class
