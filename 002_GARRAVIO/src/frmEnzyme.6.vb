' Turns measured readings in the rows of dtMessErgebnis into blank-corrected values and
' concentration results, and measures printed row heights for the print fonts. The one-argument
' Formel_0 writes each row's corrected reading into column 8. The two-argument Formel_0 subtracts
' a reference row's column 8 from a later row, converts the difference into up to four unit
' strings, and fills the display column 10 and "Unit". Formel_1 does a chained two-step correction
' for the first rows. All of them share drMessErgebnis, Einwaage, Volumen, Verdünnung and dESacc,
' and they mark failed rows in Grid1 (red text) and Status.
Imports System.Globalization

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Create Schrift
    'Create Zeilenhöhen

#Region "Print-Sub/Function"
    ''' <summary>
    ''' Measures the height of Teststring in each of the six print fonts on the page's own Graphics
    ''' and stores it in the matching Zeile field, so row spacing fits the current printer. If
    ''' measuring fails, the error is logged and not rethrown, and any Zeile fields not yet assigned
    ''' keep their previous values.
    ''' </summary>
    Private Sub InitializePrintRows(ByVal e As Printing.PrintPageEventArgs, ByVal Teststring As String)
        Try
            'Zeilenhöhen berechnen
            Zeile12Bold = e.Graphics.MeasureString(Teststring, Font12Bold).Height
            Zeile12 = e.Graphics.MeasureString(Teststring, Font12).Height
            Zeile10Bold = e.Graphics.MeasureString(Teststring, Font10Bold).Height
            Zeile10 = e.Graphics.MeasureString(Teststring, Font10).Height
            Zeile9Bold = e.Graphics.MeasureString(Teststring, Font9Bold).Height
            Zeile9 = e.Graphics.MeasureString(Teststring, Font9).Height
        Catch ex As Exception
            WriteError("Sub InitializePrintRows, Teststring = " & Teststring & ", e = " & e.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Mess-Formeln"
    ''' <summary>
    ''' Processes Ende + 1 consecutive rows, starting at the row GetEmptyRowIndex returns for this
    ''' Parameter. Each row gets column 8 = column 6 − column 5 × df, where df is df1 for Parameter
    ''' 0 and df2 otherwise. Example: column 6 = 0.85, column 5 = 0.12 and df1 = 1.05 give 0.85 −
    ''' 0.126 = 0.724.
    ''' </summary>
    Private Sub Formel_0(ByVal Parameter As Integer)        'Formel mit Blindrohrabzug ohne Doppelbestimmung
        Dim row As Integer = GetEmptyRowIndex(Parameter)
        ' Only rows after startrow are checked against the low-value limit, so the first two
        ' processed rows are exempt, or the first three when chkDoppel is checked.
        Dim startrow As Integer = row + 1
        Dim dE As Double
        Try
            ' A zero factor would drop the blank subtraction entirely. Setting it to 1 subtracts
            ' column 5 unscaled, and this change persists in the shared fields.
            If df1 = 0.0R Then df1 = 1.0R
            If df2 = 0.0R Then df2 = 1.0R
            dE = 0.0R
            If chkDoppel.Checked = True Then
                startrow = startrow + 1
            End If
            For cnt As Integer = 0 To Ende 'Zeilen für die einzelnen Paramter
                ' For cnt = 0 the start row itself is used, and each later pass moves one row
                ' down.
                If cnt > 0 Then row = row + 1
                ' Rows beyond the end of the table are skipped, and the loop continues without
                ' error.
                If row <= dtMessErgebnis.Rows.Count - 1 Then
                    drMessErgebnis = dtMessErgebnis.Rows(row)

                    ' DBNull is replaced with 0 in the row itself, so the table changes as well as
                    ' the local value.
                    If drMessErgebnis(6) Is System.DBNull.Value Then drMessErgebnis(6) = 0
                    dE = drMessErgebnis(6)

                    If drMessErgebnis(5) Is System.DBNull.Value Then drMessErgebnis(5) = 0
                    If Parameter = 0 Then                                       'Blindrohrabzug Kap 1
                        dE = dE - (CDbl(drMessErgebnis(5)) * df1)
                    Else                                                        'Blindrohrabzug Kap 2+X
                        dE = dE - (CDbl(drMessErgebnis(5)) * df2)
                    End If

                    drMessErgebnis(8) = Math.Round(dE, 4)

                    ' A corrected value under 0.05 in a checked row is shown in red and gets
                    ' Status code 1. Every other row is reset to black, which clears any red left
                    ' over from an earlier run.
                    If dE < 0.05 And row > startrow Then
                        Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                        Status(row) = 1
                    Else
                        Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Black
                    End If
                End If
            Next
        Catch ex As Exception
            Me.WriteError("Sub Formel_0, Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' For each cnt, takes the column 8 value at startrow + cnt as vB. It then finds a target row
    ''' further down: startrow + Probe + 1 + cnt, or startrow + 2 × Probe + 2 + cnt with chkDoppel
    ''' checked. Example: startrow 10, Probe 3 and cnt 0 give row 14, or row 18 with chkDoppel. The
    ''' target row gets its own blank correction minus vB, and that difference is converted into
    ''' concentration strings.
    ''' </summary>
    Private Sub Formel_0(ByVal Probe As Integer, ByVal Parameter As Integer)            'OES ohne Blindrohrabzug mit Doppelbestimmung
        Dim row As Integer = 0
        Dim startrow As Integer = GetEmptyRowIndex(Parameter)
        Dim vB, dE, dE1 As Double
        Dim Faktor As Double
        Dim Hinweis, ErgebnisText As String
        Dim dEProbe As Double
        Dim drBlind As DataRow
        Dim pos As Integer
        Dim CEMw As Double
        Dim pos_AG As Integer
        Dim drTotCal, drExtCal As DataRow
        Dim posTotCal, posExtCal As Integer
        Try
            dE = 0.0R
            dE1 = 0.0R
            vB = 0.0R
            For cnt As Integer = 0 To Ende
                'MW Probe
                row = startrow + cnt
                If row <= dtMessErgebnis.Rows.Count - 1 Then
                    drMessErgebnis = dtMessErgebnis.Rows(row)

                    If drMessErgebnis(8) Is System.DBNull.Value Then drMessErgebnis(8) = 0
                    vB = drMessErgebnis(8)

                    'MW Blind
                    If chkDoppel.Checked = True Then
                        ' The offset doubles with chkDoppel checked, because each sample then
                        ' takes two rows plus one extra row before the target block.
                        row = startrow + (2 * Probe) + 2 + cnt
                    Else
                        row = startrow + Probe + 1 + cnt
                    End If
                    ' If the target row lies past the table's end, this cnt is skipped completely.
                    If row <= dtMessErgebnis.Rows.Count - 1 Then
                        drMessErgebnis = dtMessErgebnis.Rows(row)

                        If drMessErgebnis(6) Is System.DBNull.Value Then drMessErgebnis(6) = 0
                        dE = drMessErgebnis(6)

                        If drMessErgebnis(5) Is System.DBNull.Value Then drMessErgebnis(5) = 0
                        If Parameter = 0 Then                               'Blindrohrabzug Kap 1
                            dE = dE - (CDbl(drMessErgebnis(5)) * df1)
                        Else
                            dE = dE - (CDbl(drMessErgebnis(5)) * df2)       'Blindrohrabzug Kap 2+X
                        End If

                        ' Subtracting vB after the scaled column 5 means column 8 of the target
                        ' row holds a double difference, rounded to four places.
                        dE = dE - vB

                        drMessErgebnis(8) = Math.Round(dE, 4)

                        ' Differences below 0.1 are marked red with Status 3. Unlike the
                        ' one-argument overload, no rows are exempt here.
                        If dE < 0.1 Then
                            Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                            Status(row) = 3
                        Else
                            Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Black
                        End If
                        ' For TestID 1, the Parameter 0 pass stores its difference in
                        ' dESacc(Probe)(cnt). The Parameter 1 pass then subtracts its own
                        ' difference from it, unless column 11 of its target row is True. The
                        ' final value therefore depends on the Parameter 0 pass for the same Probe
                        ' running first.
                        If Parameter = 0 And TestID = 1 Then                'dESacc Kap.1 D-Glc
                            dESacc(Probe)(cnt) = dE
                        End If
                        If Parameter = 1 And TestID = 1 Then                'Blindrohrabzug D-Fru Kap.1
                            If drMessErgebnis(11) Is System.DBNull.Value Then drMessErgebnis(11) = False
                            If Not CBool(drMessErgebnis(11)) Then dESacc(Probe)(cnt) = dESacc(Probe)(cnt) - dE
                        End If

                        'Einlesen Konzentrationsfaktoren für Berechnung
                        If Grid1.Rows(row).Cells(2).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0               'Einwaage laden
                        ' Empty grid cells get defaults that are written back into Grid1: weight
                        ' 0, volume 0.1, dilution 1. A weight of 0 later skips the per-weight
                        ' conversion.
                        If Grid1.Rows(row).Cells(3).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1           'Volumen laden
                        If Grid1.Rows(row).Cells(4).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1             'Verdünnung laden
                        Einwaage = Grid1.Rows(row).Cells(2).Value
                        Volumen = Grid1.Rows(row).Cells(3).Value
                        Verdünnung = Grid1.Rows(row).Cells(4).Value

                        ' Factor choice: F1 by default; F3 for TestID 28, Parameter 0 with
                        ' chkMonohydrat enabled and checked; F2 for Parameter 1; F3 for Parameter
                        ' 2. SelectedFactor = 2 overrides all of these with F2.
                        Faktor = F1
                        If Parameter = 0 And TestID = 28 And chkMonohydrat.Checked = True And chkMonohydrat.Enabled = True Then    'D-Mann (Monohydrat)
                            Faktor = F3
                        End If
                        If Parameter = 1 Then                               '2+X
                            Faktor = F2
                        End If
                        If Parameter = 2 Then
                            Faktor = F3
                        End If
                        If SelectedFactor = 2 Then Faktor = F2              'Temp. 2 Faktoren

                        ' The raw difference is kept in dE1, because TestID 23 converts it a
                        ' second time with F2.
                        dE1 = dE                                            'gemessener Wert
                        'Konzentration im Test
                        dE = Math.Round(Verdünnung * Faktor * dE / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)
                        Hinweis = String.Empty
                        ' The note naming chkMonohydrat is appended only for TestID 28 or 30 on
                        ' Parameter 0 with the box enabled and checked. The other result strings
                        ' reuse it.
                        If (TestID = 28 Or TestID = 30) AndAlso (Parameter = 0 And chkMonohydrat.Enabled = True And chkMonohydrat.Checked = True) Then Hinweis = " (" & chkMonohydrat.Text & ")"

                        If TestID = 16 Or TestID = 39 Then
                            ' For TestID 16 and 39, Result_4 holds the concentration divided by a
                            ' fixed constant and carries no note.
                            drMessErgebnis("Result_4") = Math.Round((dE / 7.8924), 4).ToString(CI) & " " & rbtUnit4.Text
                        Else
                            drMessErgebnis("Result_4") = dE.ToString(CI) & " " & rbtUnit4.Text & Hinweis
                        End If

                        ErgebnisText = String.Empty
                        ' TestID 23 shows two values as "a / b": the first uses the chosen factor,
                        ' the second reconverts the raw difference with F2. Both go through the
                        ' same scaling to Result_3, then Result_1 and Result_2.
                        If TestID = 23 Then
                            Faktor = F2
                            dE1 = Math.Round(Verdünnung * Faktor * dE1 / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)
                            ErgebnisText = dE.ToString(CI)
                            ErgebnisText = ErgebnisText & " / " & dE1.ToString(CI)
                            ErgebnisText = ErgebnisText & " " & rbtUnit3.Text
                            drMessErgebnis("Result_3") = ErgebnisText
                            ' Dividing by 10 and then by Einwaage × 100 gives the per-weight
                            ' value. Example: 16 becomes 1.6, and with Einwaage 2 that becomes 80.
                            ' With Einwaage 0, the value stays at 1.6 and is not rounded again.
                            dE = dE / 10.0R
                            dE1 = dE1 / 10.0R
                            If Einwaage > 0.0R Then
                                dE = Math.Round(dE / Einwaage * 100.0R, 4)
                                dE1 = Math.Round(dE1 / Einwaage * 100.0R, 4)
                            End If
                            ErgebnisText = dE.ToString(CI)
                            ErgebnisText = ErgebnisText & " / " & dE1.ToString(CI)
                            ErgebnisText = ErgebnisText & " "
                            drMessErgebnis("Result_1") = ErgebnisText & " " & rbtUnit1.Text
                            drMessErgebnis("Result_2") = ErgebnisText & " " & rbtUnit2.Text
                        Else
                            ErgebnisText = dE.ToString(CI) & " " & rbtUnit3.Text & Hinweis
                            drMessErgebnis("Result_3") = ErgebnisText
                            dE = dE / 10.0R
                            If Einwaage > 0.0R Then
                                dE = Math.Round(dE / Einwaage * 100.0R, 4)
                            End If
                            ErgebnisText = dE.ToString(CI) & " " & rbtUnit3.Text & Hinweis
                            drMessErgebnis("Result_1") = dE.ToString(CI) & " " & rbtUnit1.Text & Hinweis
                            drMessErgebnis("Result_2") = dE.ToString(CI) & " " & rbtUnit2.Text & Hinweis
                        End If

                        'Einheit auswählen
                        If rbtUnit1.Checked Then
                            drMessErgebnis(10) = drMessErgebnis("Result_1")
                            drMessErgebnis("Unit") = 1
                        End If
                        If rbtUnit2.Checked Then
                            drMessErgebnis(10) = drMessErgebnis("Result_2")
                            drMessErgebnis("Unit") = 2
                        End If
                        If rbtUnit3.Checked Then
                            drMessErgebnis(10) = drMessErgebnis("Result_3")
                            drMessErgebnis("Unit") = 3
                        End If
                        If rbtUnit4.Checked Then
                            drMessErgebnis(10) = drMessErgebnis("Result_4")
                            drMessErgebnis("Unit") = 4
                        End If
                        ' For TestID 1, Parameter 1, the result goes back to the matching row one
                        ' block earlier. That row is row − (AnzahlProben + 2), or row − (2 ×
                        ' AnzahlProben + 3) with chkDoppel. Example: row 20 and AnzahlProben 4
                        ' give row 14. From here on, drMessErgebnis points at that earlier row.
                        If Parameter = 1 And TestID = 1 Then                'Blindrohrabzug D-Fru Kap.1
                            If chkDoppel.Checked Then
                                row = row - ((2 * AnzahlProben) + 3)
                            Else
                                row = row - (AnzahlProben + 2)
                            End If
                            drMessErgebnis = dtMessErgebnis.Rows(row)
                            If Grid1.Rows(row).Cells(2).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0                'Einwaage laden
                            If Grid1.Rows(row).Cells(3).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1            'Volumen laden
                            If Grid1.Rows(row).Cells(4).Value Is System.DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1              'Verdünnung laden

                            Einwaage = Grid1.Rows(row).Cells(2).Value
                            Volumen = Grid1.Rows(row).Cells(3).Value
                            Verdünnung = Grid1.Rows(row).Cells(4).Value

                            ' The accumulated dESacc difference is converted with F1, using the
                            ' earlier row's weight, volume and dilution but this Parameter's
                            ' ProbeVolumen.
                            dE = Math.Round(Verdünnung * F1 * dESacc(Probe)(cnt) / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)

                            ' A concentration of zero or below gets Status 4 here. The per-weight
                            ' test below is strict, so a value of exactly 0 keeps Status 4 but
                            ' ends with black text.
                            If dE <= 0.0R Then
                                Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                                Status(row) = 4
                            Else
                                Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                            End If
                            ' Result_4 is cleared for this row, and column 10 is set only for
                            ' units 1 to 3. With unit 4 checked, column 10 keeps its previous
                            ' content.
                            drMessErgebnis("Result_4") = String.Empty
                            drMessErgebnis("Result_3") = dE.ToString(CI) & " " & rbtUnit3.Text
                            dE = dE / 10.0R
                            If Einwaage > 0.0R Then
                                dE = Math.Round(dE / Einwaage * 100.0R, 4)
                            End If
                            drMessErgebnis("Result_1") = dE.ToString(CI) & " " & rbtUnit1.Text
                            drMessErgebnis("Result_2") = dE.ToString(CI) & " " & rbtUnit2.Text
                            If rbtUnit1.Checked Then
                                drMessErgebnis(10) = drMessErgebnis("Result_1")
                                drMessErgebnis("Unit") = 1
                            End If
                            If rbtUnit2.Checked Then
                                drMessErgebnis(10) = drMessErgebnis("Result_2")
                                drMessErgebnis("Unit") = 2
                            End If
                            If rbtUnit3.Checked Then
                                drMessErgebnis(10) = drMessErgebnis("Result_3")
                                drMessErgebnis("Unit") = 3
                            End If

                            If dE < 0.0R Then
                                Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                                Status(row) = 5
                            Else
                                Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                            End If
                        End If
                        'Glukonat / FA
                        If Parameter = 1 And (TestID = 28 Or TestID = 30) Then
                            Hinweis = ""
                            Faktor = F1
                            If chkMonohydrat.Enabled = True And chkMonohydrat.Checked = True Then              'Glukonat Monohydrat
                                Hinweis = " (" & chkMonohydrat.Text & ")"
                                Faktor = F3
                            End If

                            ' This is the rounded value stored at column 8 above, not the
                            ' unrounded dE.
                            dEProbe = drMessErgebnis(8)

                            'Blindrohr
                            pos = 0
                            If chkDoppel.Checked Then
                                pos = row - (2 * AnzahlProben) - 3      'Mittelwerte
                            Else
                                pos = row - AnzahlProben - 2            'Blindrohr
                            End If

                            ' A row count too small for the offset makes pos negative. The Rows
                            ' lookup then throws, and the Catch logs it, which ends all remaining
                            ' iterations.
                            drBlind = dtMessErgebnis.Rows(pos)
                            If drBlind(8) Is System.DBNull.Value Then drBlind(8) = 0
                            dE = CDbl(drBlind(8)) - dEProbe

                            If Grid1.Rows(pos).Cells(2).Value Is System.DBNull.Value Then Grid1.Rows(pos).Cells(2).Value = 0                'Einwaage laden
                            If Grid1.Rows(pos).Cells(3).Value Is System.DBNull.Value Then Grid1.Rows(pos).Cells(3).Value = 0.1            'Volumen laden
                            If Grid1.Rows(pos).Cells(4).Value Is System.DBNull.Value Then Grid1.Rows(pos).Cells(4).Value = 1              'Verdünnung laden
                            Einwaage = Grid1.Rows(pos).Cells(2).Value
                            Volumen = Grid1.Rows(pos).Cells(3).Value
                            Verdünnung = Grid1.Rows(pos).Cells(4).Value
                            dE = Math.Round(Verdünnung * Faktor * dE / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)

                            drBlind("Result_3") = dE.ToString(CI) & " " & rbtUnit3.Text & Hinweis
                            dE = dE / 10.0R
                            If Einwaage > 0.0R Then
                                dE = Math.Round(dE / Einwaage * 100.0R, 4)
                            End If
                            drBlind("Result_1") = dE.ToString(CI) & " " & rbtUnit1.Text & Hinweis
                            drBlind("Result_2") = dE.ToString(CI) & " " & rbtUnit2.Text & Hinweis

                            'Einheit auswählen
                            If rbtUnit1.Checked Then
                                drBlind(10) = drBlind("Result_1")
                                drBlind("Unit") = 1
                            End If
                            If rbtUnit2.Checked Then
                                drBlind(10) = drBlind("Result_2")
                                drBlind("Unit") = 2
                            End If
                            If rbtUnit3.Checked Then
                                drBlind(10) = drBlind("Result_3")
                                drBlind("Unit") = 3
                            End If
                            ' drBlind's Result_4 is not recalculated in this block, so unit 4
                            ' copies whatever that row already holds.
                            If rbtUnit4.Checked Then
                                drBlind(10) = drBlind("Result_4")
                                drBlind("Unit") = 4
                            End If
                            ' Only a negative per-weight value is flagged, with Status 5 on the
                            ' earlier row.
                            If dE < 0.0R Then
                                Grid1.Rows(pos).Cells(10).Style.ForeColor = Color.Red
                                Status(pos) = 5
                            Else
                                Grid1.Rows(pos).Cells(10).Style.ForeColor = Color.Black
                            End If
                        End If

                        ' For TestID 5, Parameter 2, the current row's column 8 acts as the blank.
                        ' posTotCal is one block back and posExtCal two blocks back, each block
                        ' being AnzahlProben + 2 rows, or 2 × AnzahlProben + 3 with chkDoppel.
                        ' Example: row 30 and AnzahlProben 4 give 24 and 18.
                        If Parameter = 2 And TestID = 5 Then                'UTP/GTP Berechnung
                            CEMw = drMessErgebnis(8)                        'Mw Blind

                            pos_AG = -99
                            If chkDoppel.Checked Then                       'OES 0 Average von 2 Messungen
                                pos_AG = 2 * AnzahlProben + 3
                            Else
                                pos_AG = AnzahlProben + 2
                            End If
                            posTotCal = row - pos_AG
                            posExtCal = row - (2 * pos_AG)

                            drTotCal = dtMessErgebnis.Rows(posTotCal)
                            drExtCal = dtMessErgebnis.Rows(posExtCal)

                            If drTotCal(8) Is System.DBNull.Value Then drTotCal(8) = 0
                            If drExtCal(8) Is System.DBNull.Value Then drExtCal(8) = 0

                            dE1 = drExtCal(8)                       'GTP + UTP
                            dE = drTotCal(8)                        'UTP
                            ' The first value (dE1) is the far row minus the near row. The second
                            ' (dE) is the near row minus the current row's value.
                            dE1 = dE1 - dE                          'GTP
                            dE = dE - CEMw                          'UTP - Blindrohr

                            If Grid1.Rows(posTotCal).Cells(2).Value Is System.DBNull.Value Then Grid1.Rows(posTotCal).Cells(2).Value = 0                'Einwaage laden
                            If Grid1.Rows(posTotCal).Cells(3).Value Is System.DBNull.Value Then Grid1.Rows(posTotCal).Cells(3).Value = 0.1            'Volumen laden
                            If Grid1.Rows(posTotCal).Cells(4).Value Is System.DBNull.Value Then Grid1.Rows(posTotCal).Cells(4).Value = 1              'Verdünnung laden

                            If Grid1.Rows(posExtCal).Cells(2).Value Is System.DBNull.Value Then Grid1.Rows(posExtCal).Cells(2).Value = 0                'Einwaage laden
                            If Grid1.Rows(posExtCal).Cells(3).Value Is System.DBNull.Value Then Grid1.Rows(posExtCal).Cells(3).Value = 0.1            'Volumen laden
                            If Grid1.Rows(posExtCal).Cells(4).Value Is System.DBNull.Value Then Grid1.Rows(posExtCal).Cells(4).Value = 1              'Verdünnung laden

                            ' The first value uses the far row's weight, volume and dilution with
                            ' F1. The second uses the near row's values with F2. Hinweis is empty
                            ' at this point, because it is set only for TestID 28 or 30.
                            Einwaage = Grid1.Rows(posExtCal).Cells(2).Value
                            Volumen = Grid1.Rows(posExtCal).Cells(3).Value
                            Verdünnung = Grid1.Rows(posExtCal).Cells(4).Value

                            'GTP
                            dE1 = Math.Round(Verdünnung * F1 * dE1 / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)
                            drExtCal("Result_3") = dE1.ToString(CI) & " " & rbtUnit3.Text & Hinweis

                            dE1 = dE1 / 10.0R
                            If Einwaage > 0.0R Then dE1 = Math.Round(dE1 / Einwaage * 100.0R, 4)
                            drExtCal("Result_1") = dE1.ToString(CI) & " " & rbtUnit1.Text & Hinweis
                            drExtCal("Result_2") = dE1.ToString(CI) & " " & rbtUnit2.Text & Hinweis

                            'UTP
                            Einwaage = Grid1.Rows(posTotCal).Cells(2).Value
                            Volumen = Grid1.Rows(posTotCal).Cells(3).Value
                            Verdünnung = Grid1.Rows(posTotCal).Cells(4).Value
                            dE = Math.Round(Verdünnung * F2 * dE / ((Epsilon * 0.1 * Volumen) / ProbeVolumen(Parameter)), 4)
                            drTotCal("Result_3") = dE.ToString(CI) & " " & rbtUnit3.Text & Hinweis

                            dE = dE / 10.0R
                            If Einwaage > 0.0R Then dE = Math.Round(dE / Einwaage * 100.0R, 4)

                            drTotCal("Result_1") = dE.ToString(CI) & " " & rbtUnit1.Text & Hinweis
                            drTotCal("Result_2") = dE.ToString(CI) & " " & rbtUnit2.Text & Hinweis

                            ' Both rows get the same unit selection as the current row.
                            If rbtUnit1.Checked Then
                                drTotCal(10) = drTotCal("Result_1")
                                drTotCal("Unit") = 1
                                drExtCal(10) = drExtCal("Result_1")
                                drExtCal("Unit") = 1
                            End If
                            If rbtUnit2.Checked Then
                                drTotCal(10) = drTotCal("Result_2")
                                drTotCal("Unit") = 2
                                drExtCal(10) = drExtCal("Result_2")
                                drExtCal("Unit") = 2
                            End If
                            If rbtUnit3.Checked Then
                                drTotCal(10) = drTotCal("Result_3")
                                drTotCal("Unit") = 3
                                drExtCal(10) = drExtCal("Result_3")
                                drExtCal("Unit") = 3
                            End If
                            If rbtUnit4.Checked Then
                                drTotCal(10) = drTotCal("Result_4")
                                drTotCal("Unit") = 4
                                drExtCal(10) = drExtCal("Result_4")
                                drExtCal("Unit") = 4
                            End If
                            ' Each of the two rows is flagged separately when its own per-weight
                            ' value is negative.
                            If dE < 0.0R Then                   'Negativwerte auffangen
                                Grid1.Rows(posTotCal).Cells(10).Style.ForeColor = Color.Red
                                Status(posTotCal) = 5
                            Else
                                Grid1.Rows(posTotCal).Cells(10).Style.ForeColor = Color.Black
                            End If
                            If dE1 < 0.0R Then                   'Negativwerte auffangen
                                Grid1.Rows(posExtCal).Cells(10).Style.ForeColor = Color.Red
                                Status(posExtCal) = 5
                            Else
                                Grid1.Rows(posExtCal).Cells(10).Style.ForeColor = Color.Black
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception ends the whole loop, so rows after the failing cnt keep their old
            ' results.
            Me.WriteError("Sub Formel_0, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", StartRow = " & startrow.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works on the table rows 0 to Ende directly, without a bounds check. Column 8 = column 6 −
    ''' column 5 × df1. Column 9 = column 7 − column 6 × df2, which uses raw column 6 rather than
    ''' the corrected column 8. Example: 0.1, 0.6 and 1.0 with df1 = 1 and df2 = 1.2 give 0.5 and
    ''' 0.28.
    ''' </summary>
    Private Sub Formel_1()     'Formel Interferenzen
        Dim dE, dE1, dE2 As Double
        Dim dE3 As Double

        Try
            dE = 0.0R
            dE1 = 0.0R
            dE2 = 0.0R
            dE3 = 0.0R
            ' Zero factors are replaced with 1 in the shared fields, as in Formel_0.
            If df1 = 0.0R Then df1 = 1.0R
            If df2 = 0.0R Then df2 = 1.0R
            For cnt As Integer = 0 To Ende 'Zeilen für die einzelnen Paramter
                drMessErgebnis = dtMessErgebnis.Rows(cnt)

                If drMessErgebnis(5) Is System.DBNull.Value Then drMessErgebnis(5) = 0             'Blindrohrabzug Kap 1
                dE1 = drMessErgebnis(5)

                If drMessErgebnis(6) Is System.DBNull.Value Then drMessErgebnis(6) = 0
                dE2 = drMessErgebnis(6)

                If drMessErgebnis(7) Is System.DBNull.Value Then drMessErgebnis(7) = 0
                dE3 = drMessErgebnis(7)

                dE = dE2 - (dE1 * df1)

                drMessErgebnis(8) = Math.Round(dE, 4)
                ' Values of zero or below fail, a stricter limit than the 0.05 used in Formel_0.
                If dE <= 0.0R Then
                    Grid1.Rows(cnt).Cells(8).Style.ForeColor = Color.Red
                    Status(cnt) = 1     'Fehler 1 für Interferenz Kap 1 Blindwert 
                Else
                    Grid1.Rows(cnt).Cells(8).Style.ForeColor = Color.Black
                End If

                dE = dE3 - (dE2 * df2)                                       '2+x - (Kap1*2+x/Kap1)

                drMessErgebnis(9) = Math.Round(dE, 4)
                ' Status 2 is assigned after Status 1, so a row failing both checks ends with code
                ' 2.
                If dE <= 0.0R Then
                    Grid1.Rows(cnt).Cells(9).Style.ForeColor = Color.Red
                    Status(cnt) = 2     'Fehler 2 für Interferenz 2+X Blindwert 
                Else
                    Grid1.Rows(cnt).Cells(9).Style.ForeColor = Color.Black
                End If

            Next
        Catch ex As Exception
            Me.WriteError("Sub Formel_1", ex)
        End Try

    End Sub
#End Region
End Class
