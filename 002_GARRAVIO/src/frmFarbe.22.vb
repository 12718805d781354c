' Event handlers that restore saved settings, load a chosen reference, color the result labels and
' load cell-material data from XML when the form's lists change. Picking a favourite copies its
' stored list positions, check states and cell size into the controls. Picking a reference reads
' its values into ColorRefValues and takes the tolerance DeltaGrenze from an "ack=" part of its
' name. It then sets lstDE and lstDDE, whose own handlers run from those assignments, and locks
' the measurement settings. Every handler exits while IsActivated is False, so assignments made
' before that do nothing here.
Imports System.Xml
Imports System.Data.OleDb
Imports System.Globalization

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form


    Private Sub lstFavoriten_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFavoriten.SelectedIndexChanged
        Try
            ' Changes made while IsActivated is False, for example while the form is being filled,
            ' are ignored by every handler in this file.
            If Not IsActivated Then Exit Sub

            Dim CellSize As Integer
            Dim rowFav As DataRow

            ' An empty list does nothing. Losing the selection calls Enablen instead of restoring
            ' a favourite.
            If lstFavoriten.Items.Count < 1 Then Exit Sub
            If lstFavoriten.SelectedIndex < 0 Then
                Call Enablen()
                Exit Sub
            End If

            cmdDisableFavorite.Enabled = True

            ' The list position is used directly as the row index into dvFavoriten, so the list
            ' and the view must stay in the same order.
            rowFav = dvFavoriten(lstFavoriten.SelectedIndex).Row

            lstIntegration.SelectedIndex = CInt(rowFav.Item("lst_integration"))
            lstKlettFilter.SelectedIndex = CInt(rowFav.Item("lst_klett"))
            lstFarbmessung.SelectedIndex = CInt(rowFav.Item("lst_color"))

            chkPresentReport.Checked = CBool(rowFav.Item("only_present_protocol"))
            chkUseList.Checked = CBool(rowFav.Item("use_sample_list"))
            chkRGB.Checked = CBool(rowFav.Item("rgb"))
            chkLAB.Checked = CBool(rowFav.Item("lab"))

            ' Light source and observer angle are restored only when the restored measurement type
            ' is at list position 0 to 4. For other types the current values stay.
            If lstFarbmessung.SelectedIndex > -1 And lstFarbmessung.SelectedIndex < 5 Then
                lstLicht.SelectedIndex = CInt(rowFav.Item("lst_light"))
                If CBool(rowFav.Item("is_two_grad")) Then
                    rbt2Grad.Checked = True
                Else
                    rbt10Grad.Checked = True
                End If
            End If


            chkKuevettenkennung.Checked = CBool(rowFav.Item("cell_determination"))


            ' Val reads the leading number of the stored value, so "10" gives 10. A non-numeric
            ' value gives 0, which matches none of the sizes below.
            CellSize = CInt(Val(rowFav.Item("cell_size")))

            ' SetGrey runs before the size checks. At most one of the six labels below is then
            ' shown bold green, and FirstCuvette is set to the same size as text.
            Call SetGrey()

            If CellSize = 2 Then
                FirstCuvette = "2"
                lblCal2.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal2.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            If CellSize = 10 Then
                FirstCuvette = "10"
                lblCal10.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal10.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            If CellSize = 14 Then
                FirstCuvette = "14"
                lblCal14.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal14.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            If CellSize = 20 Then
                FirstCuvette = "20"
                lblCal20.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal20.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            If CellSize = 40 Then
                FirstCuvette = "40"
                lblCal40.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal40.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            If CellSize = 50 Then
                FirstCuvette = "50"
                lblCal50.Font = New Font("Arial", 10, FontStyle.Bold)
                lblCal50.ForeColor = Color.FromArgb(0, 210, 0)
            End If

            ' Disablen runs last, after the favourite's values are in the controls.
            Call Disablen()

        Catch ex As Exception
            Call WriteError("Sub lstFavoriten_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub txtRefName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRefName.TextChanged
        ' While the name box is enabled, any edit to it makes lstDDE selectable. lstRef disables
        ' lstDDE again when a reference is chosen.
        If Not IsActivated Then Exit Sub
        If txtRefName.Enabled Then
            lstDDE.Enabled = True
        End If
    End Sub


    Private Sub lstDDE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDDE.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub

            ' Removes an earlier tolerance suffix before Fillack adds the new one. The character
            ' before "ack=" is also cut, so "Ref A ack=2" gives PosAck 6 and "Ref A". A name that
            ' starts with "ack=" is left unchanged, because PosAck must be above 0.
            Dim PosAck As Integer = txtRefName.Text.IndexOf("ack=", System.StringComparison.Ordinal)
            If PosAck > 0 Then txtRefName.Text = txtRefName.Text.Substring(0, PosAck - 1).Trim()

            Call Fillack()

        Catch ex As Exception
            WriteError("Sub lstDDE_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub lstDE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDE.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub

            ' -99 means nothing is shown. The text is written only when the delta box is checked
            ' and either more than one measurement exists or a reference is selected. The And
            ' operator evaluates both sides.
            Dim State As Integer = -99

            If (chkDelta.Checked And Messzaehler > 1) Then State = 0
            If (chkDelta.Checked And lstRef.SelectedIndex > -1) Then State = 0

            If State = 0 Then
                ' Shows the dE entry at the chosen list position, formatted with the culture CI.
                lblErgebnis1.Text = lstDE.Text & " dEab*= " & dE(lstDE.SelectedIndex).ToString(CI)
                lblErgebnis2.Text = String.Empty
            End If

            'Test ob dE kleiner als die maximale delta Abweichung des Messwertes wurde
            If DeltaGrenze = -99 Then
                'keine Refwert wurde ausgewählt
                lblErgebnis1.ForeColor = Color.Navy
                lblErgebnis2.ForeColor = Color.Navy

            Else
                'Referenzwert wurde ausgewählt
                If Math.Abs(dE(SavedRefDEIndex)) < Math.Abs(DeltaGrenze) Then
                    'Innerhalb der Delta Grenze
                    lblErgebnis1.ForeColor = Color.Green
                    lblErgebnis2.ForeColor = Color.Green
                Else
                    'Außerhalb der Delta Grenze
                    lblErgebnis1.ForeColor = Color.Red
                    lblErgebnis2.ForeColor = Color.Red
                End If
            End If

        Catch ex As Exception
            WriteError("Sub lstDE_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub lstRef_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRef.SelectedIndexChanged

        Try
            If Not IsActivated Then Exit Sub

            Dim PosAck As Integer
            Dim RowID As Integer
            Dim RowAck As String


            If lstRef.SelectedIndex > -1 Then

                ' The delete button is enabled only for administrators. Non-administrators keep
                ' its earlier state.
                If MyParent._MN_User.Is_Administrator Then
                    cmdDeleteRef.Enabled = True
                End If

                lstDDE.Enabled = False

                ' RefIsSelected is set before the row lookup, so it stays True and lstDDE stays
                ' disabled if the lookup fails below.
                RefIsSelected = True
                ' The row is found from the list item's text, not its position. A negative result
                ' plays a warning sound and leaves every reference value unchanged.
                RowID = GetRowIndex(lstRef.Items.Item(lstRef.SelectedIndex).ToString)

                If RowID < 0 Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                rowRef = dvRef.Item(RowID).Row

                ' The label shows the list position and columns 2, 3 and 4 of the row as L*, a*
                ' and b*.
                lblSelRef.Text = lstRef.SelectedIndex.ToString(CI) & ": L*="
                lblSelRef.Text &= rowRef.Item(2).ToString
                lblSelRef.Text &= " , a*="
                lblSelRef.Text &= rowRef.Item(3).ToString
                lblSelRef.Text &= " , b*="
                lblSelRef.Text &= rowRef.Item(4).ToString

                ' Column 1 holds the reference name. The "ack=" tolerance is parsed from it
                ' further down.
                RefName = rowRef.Item(1).ToString
                ' The array slots do not follow the field order; each slot reads a fixed field
                ' from RefFieldNames. Only fields 13 and 46 may be DBNull, which becomes 0. A
                ' DBNull in any other field makes CDbl throw, and the Catch logs it with the rest
                ' of the settings not applied.
                ColorRefValues(0) = CDbl(rowRef.Item(RefFieldNames(1)))
                ColorRefValues(1) = CDbl(rowRef.Item(RefFieldNames(2)))
                ColorRefValues(2) = CDbl(rowRef.Item(RefFieldNames(3)))
                ColorRefValues(3) = CDbl(rowRef.Item(RefFieldNames(4)))
                ColorRefValues(4) = CDbl(rowRef.Item(RefFieldNames(5)))
                ColorRefValues(5) = CDbl(rowRef.Item(RefFieldNames(6)))
                ColorRefValues(6) = CDbl(rowRef.Item(RefFieldNames(7)))
                ColorRefValues(7) = CDbl(rowRef.Item(RefFieldNames(8)))
                ColorRefValues(8) = CDbl(rowRef.Item(RefFieldNames(31)))
                ColorRefValues(9) = CDbl(rowRef.Item(RefFieldNames(32)))
                ColorRefValues(Trubgrenze) = CDbl(rowRef.Item(RefFieldNames(33)))
                ColorRefValues(11) = CDbl(rowRef.Item(RefFieldNames(34)))
                ColorRefValues(12) = CDbl(rowRef.Item(RefFieldNames(35)))
                ColorRefValues(13) = CDbl(rowRef.Item(RefFieldNames(36)))
                ColorRefValues(14) = CDbl(rowRef.Item(RefFieldNames(37)))
                ColorRefValues(15) = CDbl(rowRef.Item(RefFieldNames(38)))
                ColorRefValues(16) = CDbl(rowRef.Item(RefFieldNames(14)))
                ColorRefValues(17) = CDbl(rowRef.Item(RefFieldNames(15)))
                ColorRefValues(18) = CDbl(rowRef.Item(RefFieldNames(16)))
                ColorRefValues(19) = CDbl(rowRef.Item(RefFieldNames(9)))
                ColorRefValues(20) = CDbl(rowRef.Item(RefFieldNames(Trubgrenze)))
                ColorRefValues(21) = CDbl(rowRef.Item(RefFieldNames(11)))
                ColorRefValues(22) = CDbl(rowRef.Item(RefFieldNames(12)))

                If rowRef.Item(RefFieldNames(13)) Is DBNull.Value Then
                    ColorRefValues(23) = 0
                Else
                    ColorRefValues(23) = CDbl(rowRef.Item(RefFieldNames(13)))
                End If

                ColorRefValues(24) = CDbl(rowRef.Item(RefFieldNames(39)))
                ColorRefValues(25) = CDbl(rowRef.Item(RefFieldNames(40)))
                ColorRefValues(26) = CDbl(rowRef.Item(RefFieldNames(41)))
                ColorRefValues(27) = CDbl(rowRef.Item(RefFieldNames(42)))
                ColorRefValues(28) = CDbl(rowRef.Item(RefFieldNames(43)))
                ColorRefValues(29) = CDbl(rowRef.Item(RefFieldNames(44)))
                ColorRefValues(30) = CDbl(rowRef.Item(RefFieldNames(45)))

                If rowRef.Item(RefFieldNames(46)) Is DBNull.Value Then
                    ColorRefValues(31) = 0
                Else
                    ColorRefValues(31) = CDbl(rowRef.Item(RefFieldNames(46)))
                End If

                ColorRefValues(32) = CDbl(rowRef.Item(RefFieldNames(17)))
                ColorRefValues(33) = CDbl(rowRef.Item(RefFieldNames(18)))
                ColorRefValues(34) = CDbl(rowRef.Item(RefFieldNames(19)))
                ColorRefValues(35) = CDbl(rowRef.Item(RefFieldNames(20)))
                ColorRefValues(36) = CDbl(rowRef.Item(RefFieldNames(21)))
                ColorRefValues(37) = CDbl(rowRef.Item(RefFieldNames(22)))
                ColorRefValues(38) = CDbl(rowRef.Item(RefFieldNames(23)))
                ColorRefValues(39) = CDbl(rowRef.Item(RefFieldNames(24)))

                ColorRefValues(40) = CDbl(rowRef.Item(RefFieldNames(28)))
                ColorRefValues(41) = CDbl(rowRef.Item(RefFieldNames(29)))
                ColorRefValues(42) = CDbl(rowRef.Item(RefFieldNames(30)))

                ColorRefValues(43) = CDbl(rowRef.Item(RefFieldNames(25)))
                ColorRefValues(44) = CDbl(rowRef.Item(RefFieldNames(26)))
                ColorRefValues(45) = CDbl(rowRef.Item(RefFieldNames(27)))

                ' Assigning the index raises lstDE_SelectedIndexChanged, which runs before
                ' SavedRefDEIndex is updated on the next line.
                lstDE.SelectedIndex = CInt(rowRef.Item(RefFieldNames(53)))
                SavedRefDEIndex = lstDE.SelectedIndex
                chkDelta.Enabled = True
                ' The delta box is checked only when Intern was False on entry. Intern then stays
                ' True while the lists below are set and is reset to False at the end of this
                ' branch.
                If Not Intern Then chkDelta.Checked = True
                Intern = True
                lstIntegration.SelectedIndex = CInt(rowRef.Item(RefFieldNames(48)))

                ' A stored 0 gives 2 degrees and 1 gives 10 degrees. Any other value falls back to
                ' 2 degrees.
                Select Case CInt(rowRef.Item(RefFieldNames(49)))
                    Case 0 : rbt2Grad.Checked = True
                    Case 1 : rbt10Grad.Checked = True
                    Case Else : rbt2Grad.Checked = True
                End Select

                ' UncheckChkDelta is False only while the light list is set, and True again before
                ' the measurement-type list is set.
                UncheckChkDelta = False
                ' Stored values 0 to 7 are used as the list position. Any other value, such as 9,
                ' selects position 2.
                Select Case CInt(rowRef.Item(RefFieldNames(50)))
                    Case 0 : lstLicht.SelectedIndex = 0
                    Case 1 : lstLicht.SelectedIndex = 1
                    Case 2 : lstLicht.SelectedIndex = 2
                    Case 3 : lstLicht.SelectedIndex = 3
                    Case 4 : lstLicht.SelectedIndex = 4
                    Case 5 : lstLicht.SelectedIndex = 5
                    Case 6 : lstLicht.SelectedIndex = 6
                    Case 7 : lstLicht.SelectedIndex = 7
                    Case Else : lstLicht.SelectedIndex = 2
                End Select

                UncheckChkDelta = True
                ' A stored 2 selects list position 4, not 2. Values other than 0, 1 and 2 select
                ' position 0.
                Select Case CInt(rowRef.Item(RefFieldNames(52)))
                    Case 0 : lstFarbmessung.SelectedIndex = 0
                    Case 1 : lstFarbmessung.SelectedIndex = 1
                    Case 2 : lstFarbmessung.SelectedIndex = 4
                    Case Else : lstFarbmessung.SelectedIndex = 0

                End Select

                PosAck = RefName.IndexOf("ack=", System.StringComparison.Ordinal)

                If PosAck > -1 Then

                    ' The text after "ack=" is trimmed, and a decimal comma becomes a point,
                    ' because Val reads only a point. Example: "ack= 1,5" gives 1.5, and Val stops
                    ' at the first character that is not part of the number.
                    RowAck = RefName.Substring(PosAck + 4).Trim()
                    RowAck = RowAck.Replace(",", ".")

                    DeltaGrenze = Val(RowAck)
                    ' Maps the tolerance to a list position by index = 2 × limit − 1. For example,
                    ' 0.5 gives 0, 2 gives 3 and 7 gives 13, the last of the list. CInt rounds halves
                    ' to even, so a limit of 1.25 gives 1.5, which becomes 2.
                    ' A limit of zero or below, or above 7, falls back to 2 with list position 3.
                    ' This check runs before the list index is set.
                    If DeltaGrenze <= 0.0R Or DeltaGrenze > 7.0R Then
                        DeltaGrenze = 2
                        lstDDE.SelectedIndex = 3
                    Else
                        lstDDE.SelectedIndex = CInt(2.0R * DeltaGrenze - 1.0R)
                    End If

                Else
                    ' With no "ack=" in the name, the default limit of 2 is used. It selects
                    ' position 3, the same position 2 × 2 − 1 gives.
                    DeltaGrenze = 2
                    lstDDE.SelectedIndex = 3
                End If

                ' chkNeu1 is ticked only while IsCalculated is False.
                If Not IsCalculated Then chkNeu1.Checked = True
                If MyParent._MN_User.Is_Administrator Then
                    cmdDeleteRef.Enabled = True
                End If
                ' While a reference is selected, its measurement type, light, angle and
                ' integration cannot be changed. The Else branch unlocks them when the selection
                ' is cleared.
                lstFarbmessung.Enabled = False
                lstLicht.Enabled = False
                rbt10Grad.Enabled = False
                rbt2Grad.Enabled = False
                lstIntegration.Enabled = False
                Intern = False

            Else
                ' With no reference selected, delete is disabled and the settings are editable
                ' again. DeltaGrenze and ColorRefValues keep their last values.
                cmdDeleteRef.Enabled = False
                lstFarbmessung.Enabled = True
                lstLicht.Enabled = True
                rbt10Grad.Enabled = True
                rbt2Grad.Enabled = True
                lstIntegration.Enabled = True
                Intern = False
                RefIsSelected = False
            End If
        Catch ex As Exception
            Call WriteError("Sub lstRef_SelectedIndexChanged", ex)
        End Try
    End Sub


    Private Sub lstCellMaterial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCellMaterial.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub

            Dim pfadliste As String
            Dim strTableName As String
            Dim RowNr As Integer
            Dim rowGardner As DataRow

            If lstCellMaterial.SelectedIndex > -1 Then

                ' A red label marks this list as still to be chosen. The first valid choice calls
                ' SetControlWindow and returns the label to black regular text.
                If lblKüvettenmaterial.ForeColor = Color.Red Then
                    Call MyParent.SetControlWindow(lstCellMaterial)
                    lblKüvettenmaterial.ForeColor = Color.Black
                    lblKüvettenmaterial.Font = New Font("Arial", 10, FontStyle.Regular)
                End If


                pfadliste = frmUVIS.Data_Path & "\Gardner"
                strTableName = String.Empty


                ' Position 0 sets an empty path, so nothing is loaded and GardnerTrans keeps its
                ' earlier contents. Positions 1 to 4 each pick a file in the Gardner folder and a
                ' table with the same name.
                Select Case lstCellMaterial.SelectedIndex
                    Case 0
                        pfadliste = String.Empty
                        strTableName = String.Empty
                    Case 1
                        pfadliste = pfadliste & "\quartz_glass.xml"
                        strTableName = "quartz_glass"
                    Case 2
                        pfadliste = pfadliste & "\optical_glass.xml"
                        strTableName = "optical_glass"
                    Case 3
                        pfadliste = pfadliste & "\simple_glass.xml"
                        strTableName = "simple_glass"
                    Case 4
                        pfadliste = pfadliste & "\plastic.xml"
                        strTableName = "plastic"
                End Select

                If pfadliste.Length > 0 Then
                    ' The file is handled with False before it is read and with True right after.
                    ' If reading throws, control jumps to the Catch and the second call does not
                    ' run.
                    Call MyParent.EncryptIni(pfadliste, False)

                    Using ds As New DataSet()
                        ds.Locale = CI
                        MyParent._Writer.Reset_XML_Counter()
                        MyParent._Writer.DS_Read_XML(pfadliste, ds, System.Text.Encoding.GetEncoding("windows-1252"))

                        Call MyParent.EncryptIni(pfadliste, True)

                        ' If the named table is not in the file, the lookup returns Nothing, and
                        ' the Rows access that follows throws into the Catch.
                        Using tabGardner As DataTable = ds.Tables.Item(strTableName)

                            ' The array is sized to the row count, so 3 rows give slots 0 to 2. An
                            ' empty table gives an empty array.
                            ReDim GardnerTrans(tabGardner.Rows.Count - 1)
                            GardnerTrans.Initialize()

                            For RowNr = 0 To tabGardner.Rows.Count - 1
                                rowGardner = tabGardner.Rows.Item(RowNr)
                                ' Only column 1 of each row is kept, converted to Double, in row
                                ' order.
                                GardnerTrans(RowNr) = CDbl(rowGardner.Item(1))
                            Next

                        End Using

                    End Using

                End If

            End If

        Catch ex As Exception
            Call WriteError("Sub lstCellMaterial_SelectedIndexChanged", ex)
        End Try
    End Sub
End Class
