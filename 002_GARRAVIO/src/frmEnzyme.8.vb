' Turns paired blank and sample rows of dtMessErgebnis into a corrected absorbance in column 8,
' then into a concentration written as three unit-labelled result strings. Each formula uses a
' different way of combining the readings of the two rows. Blank rows start at
' GetEmptyRowIndex(Parameter), or at row 0 in Formel_4, and sample rows for a given Probe follow
' them. Each loop runs Ende+1 times and pairs blank row startrow+r with the sample row offset by
' the same r. Grid1 rows are addressed with the same index as the data rows, so the two must stay
' aligned. The methods share drMessErgebnis and the Einwaage, Volumen and Verdünnung fields as
' scratch state, and pass any exception to WriteError instead of rethrowing.
#Region "Imports"
Imports GARRAVIO.Global_Module
Imports System.Data
Imports System.Globalization
#End Region

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

#Region "Formel_4"
    'Berechnung für Entmischung'
    Private Sub Formel_4(ByVal Probe As Integer, ByVal Parameter As Integer)
        ' Uses the blank value already stored in column 8 of blank row r, not raw readings, so
        ' that column must be filled before this runs. The blank block is fixed at row 0 instead
        ' of coming from GetEmptyRowIndex, and startrow only appears in the error message.
        Dim startrow As Integer = 0
        Dim row As Integer = 0
        Try

            Dim A1, A2 As Double                                                                                        'Absorptionen'
            A1 = 0.0
            startrow = 1 + Probe
            ' Pass r pairs blank row r with the r-th repetition of the sample, Ende+1 passes in
            ' all.
            For r = 0 To Ende                                                                                           'Ende = Anzahl der Wiederholungen'
                row = r
                drMessErgebnis = dtMessErgebnis.Rows(row)
                ' A2 has no DBNull check, so an empty column 8 cannot be converted to Double and
                ' goes straight to the Catch, which ends the remaining passes.
                A2 = drMessErgebnis(8)
                ' Sample rows follow the blank rows: with duplicates the block for Probe starts at
                ' 2*Probe+2, otherwise at Probe+1. For example, Probe 2 with r 0 gives row 6 or
                ' row 3.
                If chkDoppel.Checked = True Then
                    row = 2 * Probe + 2 + r
                Else
                    row = Probe + 1 + r
                End If
                drMessErgebnis = dtMessErgebnis.Rows(row)
                ' Empty readings are written back as 0 into the row itself, so later formulas and
                ' the grid see 0 as well.
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                A1 = drMessErgebnis(5)
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                A1 = A1 - CDbl(drMessErgebnis(6))

                ' Subtracts the size of the blank whatever its sign. With column 5 minus column 6
                ' = 0.70 and A2 = -0.05 the result is 0.70 + (-0.05) = 0.65, the same as for A2 =
                ' 0.05.
                If A2 >= 0.0 Then A1 = A1 - A2 Else A1 = A1 + A2
                drMessErgebnis(8) = Math.Round(A1, 4)
                ' Column 8 check: below 0 sets Status 3, from 0 up to 0.1 sets Status 6, both
                ' shown in red. A passing row keeps whatever Status it already had.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 3
                ElseIf A1 < 0.1 Then                                             'Negative Konzentration'
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else                                                                                    'Ergebnisse sind OK'
                    Grid1.Rows(row).Cells(8).Style.ForeColor = System.Drawing.Color.Black
                End If
                ' Missing weight, volume and dilution cells are defaulted to 0, 0.1 and 1 in the
                ' grid itself. A weight of 0 therefore skips the per-weight step further down.
                If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                Einwaage = Grid1.Rows(row).Cells(2).Value
                Volumen = Grid1.Rows(row).Cells(3).Value
                Verdünnung = Grid1.Rows(row).Cells(4).Value

                ' F2 replaces F1 when the monohydrate option is active for test 18 or
                ' SelectedFactor is 2. F is used only for Parameter 0; parameters 1 and 2 always
                ' take F2 and F3.
                Dim F As Double = F1
                If TestID = 18 And chkMonohydrat.Enabled = True And chkMonohydrat.Checked = True Then      'Bernsteinsäure Monohydrat          
                    F = F2
                End If
                If SelectedFactor = 2 Then F = F2
                ' Concentration = Verdünnung * factor * A1 / (Epsilon * 0.1 * Volumen /
                ' ProbeVolumen(Parameter)). For example, 2 * 100 * 0.5 / (5 * 0.1 * 0.1 / 1) = 100
                ' / 0.05 = 2000. A Parameter outside 0 to 2 leaves A1 as the absorbance.
                If Parameter = 0 Then A1 = Math.Round((Verdünnung * F * A1) / (Epsilon * 0.1 * Volumen / ProbeVolumen(0)), 4)                          '1. Parameter
                If Parameter = 1 Then A1 = Math.Round((Verdünnung * F2 * A1) / (Epsilon * 0.1 * Volumen / ProbeVolumen(1)), 4)                          '2. Parameter
                If Parameter = 2 Then A1 = Math.Round((Verdünnung * F3 * A1) / (Epsilon * 0.1 * Volumen / ProbeVolumen(2)), 4)                          '3. Parameter

                ' When the monohydrate option applies, the checkbox text is appended in brackets
                ' to each of the three result strings.
                Dim Monohydrat As String = String.Empty
                If TestID = 18 And chkMonohydrat.Enabled = True And chkMonohydrat.Checked = True Then      'Bernsteinsäure Monohydrat    
                    Monohydrat = " (" & chkMonohydrat.Text & ")"
                End If
                ' Result_3 holds the concentration itself; Result_1 and Result_2 are built from it
                ' after dividing by 10.
                drMessErgebnis("Result_4") = String.Empty
                drMessErgebnis("Result_3") = A1.ToString(CI) & " " & rbtUnit3.Text & Monohydrat
                A1 = A1 / 10.0

                ' Relates the value to the weight as a percentage: 2000 / 10 = 200, and with
                ' Einwaage 4 that becomes 200 / 4 * 100 = 5000. Without a weight the divided value
                ' is kept unrounded.
                If Einwaage > 0.0 Then                                                                                          'Einwaage > 0'
                    A1 = Math.Round((A1 / Einwaage) * 100.0, 4)
                End If
                ' Result_1 and Result_2 carry the same number and differ only in the unit text of
                ' their buttons.
                drMessErgebnis("Result_1") = A1.ToString(CI) & " " & rbtUnit1.Text & Monohydrat                                  '% / mg'
                drMessErgebnis("Result_2") = A1.ToString(CI) & " " & rbtUnit2.Text & Monohydrat                                  'per thousand'
                ' Column 10 and Unit follow the checked unit button. If no button is checked, both
                ' keep their previous contents.
                If rbtUnit1.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_1")
                    drMessErgebnis("Unit") = 1
                End If
                If rbtUnit2.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_2")
                    drMessErgebnis("Unit") = 2
                End If
                If rbtUnit3.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_3")
                    drMessErgebnis("Unit") = 3
                End If
                ' This check on the final value overwrites the Status from the column 8 check:
                ' negative gives 4, exactly 0 gives 6. When Einwaage > 0 the value was rounded to
                ' 4 places, so anything smaller than 0.00005 in size reads as 0 here.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 4
                ElseIf A1 = 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                End If
            Next
        Catch ex As Exception
            ' Any failure ends the loop early. Rows already handled keep their new values, and the
            ' message records the row being worked on.
            WriteError("Sub Formel_4, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub          'Formel_4 fertig'
#End Region

#Region "Formel_2"
    ''' <summary>
    ''' Blank and sample each supply three readings in columns 5, 6 and 7. Each triple a, b, c is
    ''' reduced to c - a - (b - a)^2 / (c - a), and the blank term is subtracted from the sample
    ''' term. Checks, concentration and unit handling then match Formel_4, except that F1 is always
    ''' used for Parameter 0 and no monohydrate suffix is added.
    ''' </summary>
    Private Sub Formel_2(ByVal Probe As Integer, ByVal Parameter As Integer)
        Dim startrow As Integer = GetEmptyRowIndex(Parameter)
        Dim row As Integer = 0
        Try
            Dim A1, A2, A3, A4 As Double                                                                                'Absorptionen'
            Dim Ar, Ab, As1 As Double
            A1 = 0.0 : A2 = 0.0 : A3 = 0.0 : A4 = 0.0 : Ar = 0.0 : Ab = 0.0 : As1 = 0.0
            For r = 0 To Ende
                ' row stays at startrow while blank row startrow + r is read, so an error during
                ' these reads reports startrow rather than the exact row.
                row = startrow
                drMessErgebnis = dtMessErgebnis.Rows(row + r)

                'Reagenziendblindwert
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                A2 = drMessErgebnis(5)
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                A3 = drMessErgebnis(6)
                If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                A4 = drMessErgebnis(7)

                'Reagenzienleerprobe '
                If chkDoppel.Checked = True Then
                    row = startrow + 2 + 2 * Probe + r
                Else
                    row = startrow + Probe + 1 + r
                End If
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                Ar = drMessErgebnis(5)
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                Ab = drMessErgebnis(6)
                If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                As1 = drMessErgebnis(7)
                ' Example: sample Ar 0.1, Ab 0.3, As1 0.5 gives 0.4 - 0.04 / 0.4 = 0.3; blank A2
                ' 0.1, A3 0.15, A4 0.2 gives 0.1 - 0.0025 / 0.1 = 0.075; A1 = 0.3 - 0.075 = 0.225.
                ' If the first and third readings are equal the divisor is 0, and Double division
                ' then yields Infinity or NaN instead of throwing.
                A1 = As1 - Ar - ((Ab - Ar) ^ 2) / (As1 - Ar) - ((A4 - A2) - ((A3 - A2) ^ 2) / (A4 - A2))       'Hier doppeltes Minuszeichen kein Fehler!'
                drMessErgebnis(8) = Math.Round(A1, 4)

                ' Same column 8 thresholds as Formel_4: Status 3 below 0, Status 6 below 0.1.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 3
                ElseIf A1 < 0.1 Then                                             'Negative Konzentration'
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(8).Style.ForeColor = System.Drawing.Color.Black
                End If

                If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                Einwaage = Grid1.Rows(row).Cells(2).Value
                Volumen = Grid1.Rows(row).Cells(3).Value
                Verdünnung = Grid1.Rows(row).Cells(4).Value

                ' The factor is chosen by Parameter alone; SelectedFactor plays no part here.
                If Parameter = 0 Then A1 = Math.Round(Verdünnung * F1 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(0)), 4)                          '1. Parameter
                If Parameter = 1 Then A1 = Math.Round(Verdünnung * F2 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(1)), 4)                          '2. Parameter
                If Parameter = 2 Then A1 = Math.Round(Verdünnung * F3 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(2)), 4)                          '3. Parameter
                drMessErgebnis("Result_4") = String.Empty
                drMessErgebnis("Result_3") = A1.ToString(CI) & " " & rbtUnit3.Text
                A1 = A1 / 10.0

                If Einwaage > 0.0 Then                                                                                          'Einwaage > 0'
                    A1 = Math.Round((A1 / Einwaage) * 100.0, 4)
                End If
                drMessErgebnis("Result_1") = A1.ToString(CI) & " " & rbtUnit1.Text                                       '% / mg'
                drMessErgebnis("Result_2") = A1.ToString(CI) & " " & rbtUnit2.Text                                       'per thousand'
                If rbtUnit1.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_1")
                    drMessErgebnis("Unit") = 1
                End If
                If rbtUnit2.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_2")
                    drMessErgebnis("Unit") = 2
                End If
                If rbtUnit3.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_3")
                    drMessErgebnis("Unit") = 3
                End If
                ' Status 4 or 6 from the final value overrides the column 8 status, as in
                ' Formel_4.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 4
                ElseIf A1 = 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                End If
            Next
        Catch ex As Exception
            WriteError("Sub Formel_2, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub          'Formel_2 fertig'
#End Region

#Region "Formel_3"

    ''' <summary>
    ''' Blankwertmessung
    ''' </summary>
    Private Sub Formel_3(ByVal Parameter As Integer)
        ' Works only on the blank rows. For each of the Ende+1 rows from
        ' GetEmptyRowIndex(Parameter) it stores Ar - Ab - 2*(Ab - As1) in column 8, which the
        ' two-argument overload reads back as its blank value. No concentration or result strings
        ' are produced here.
        Dim row As Integer = GetEmptyRowIndex(Parameter)
        Dim startrow As Integer = row + 1
        Try
            Dim A1 As Double                                                                                            'Absorptionen'
            Dim Ar, Ab, As1 As Double
            A1 = 0.0 : Ar = 0.0 : Ab = 0.0 : As1 = 0.0

            ' startrow marks the last row that is never flagged. Without duplicates the first two
            ' rows (r 0 and 1) always stay black; with duplicates the first three do.
            If chkDoppel.Checked = True Then startrow = startrow + 1

            Dim emptyrow As Integer = row
            For r = 0 To Ende
                row = emptyrow + r
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                Ar = drMessErgebnis(5)
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                Ab = drMessErgebnis(6)
                If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                As1 = drMessErgebnis(7)
                ' Example: Ar 0.8, Ab 0.5, As1 0.4 gives 0.3 - 2 * 0.1 = 0.1.
                A1 = Ar - Ab - 2.0 * (Ab - As1)
                drMessErgebnis(8) = Math.Round(A1, 4)

                ' A blank of 0 or below is flagged with Status 1 only past startrow. A passing row
                ' keeps its earlier Status.
                If A1 <= 0.0 And row > startrow Then
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 1
                Else
                    Grid1.Rows(row).Cells(8).Style.ForeColor = System.Drawing.Color.Black
                End If
            Next
        Catch ex As Exception
            ' Failures are logged with the row in progress; rows before it keep their new column 8
            ' values.
            WriteError("Sub Formel_3, Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub          'Formel_3 fertig'

    ''' <summary>
    ''' Applies the same three-reading correction as the blank overload to the sample row, then
    ''' subtracts the blank's column 8. Both overloads start at GetEmptyRowIndex(Parameter), so that
    ''' value comes from rows the one-argument overload writes, and it must run first. A blank
    ''' column 8 that is still empty is set to 0 here and subtracts nothing.
    ''' </summary>
    Private Sub Formel_3(ByVal Probe As Integer, ByVal Parameter As Integer)
        Dim row As Integer = 0
        Dim startrow As Integer = GetEmptyRowIndex(Parameter)
        Try
            Dim A1, A2 As Double                                                                                        'Absorptionen'
            Dim Ar, Ab, As1 As Double
            A1 = 0.0 : Ar = 0.0 : Ab = 0.0 : As1 = 0.0

            For r = 0 To Ende
                row = startrow + r
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(8) Is DBNull.Value Then drMessErgebnis(8) = 0
                A2 = drMessErgebnis(8)                                      'Daten Leerprobe'

                If chkDoppel.Checked = True Then
                    row = startrow + 2 + 2 * Probe + r
                Else
                    row = startrow + Probe + 1 + r
                End If
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                Ar = drMessErgebnis(5)
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                Ab = drMessErgebnis(6)
                If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                As1 = drMessErgebnis(7)
                ' Example: sample readings 0.9, 0.5, 0.45 give 0.4 - 2 * 0.05 = 0.3; with a blank
                ' of 0.1, A1 = 0.2.
                A1 = Ar - Ab - 2.0 * (Ab - As1) - A2
                drMessErgebnis(8) = Math.Round(A1, 4)

                ' Same column 8 thresholds as the other sample formulas: Status 3 below 0, Status
                ' 6 below 0.1.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 3
                ElseIf A1 < 0.1 Then                                             'Negative Konzentration'
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(8).Style.ForeColor = System.Drawing.Color.Black
                End If

                If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                Einwaage = Grid1.Rows(row).Cells(2).Value
                Volumen = Grid1.Rows(row).Cells(3).Value
                Verdünnung = Grid1.Rows(row).Cells(4).Value

                ' The factor is picked by Parameter alone; neither SelectedFactor nor the
                ' monohydrate option is considered.
                If Parameter = 0 Then A1 = Math.Round(Verdünnung * F1 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(0)), 4)                '1. Parameter
                If Parameter = 1 Then A1 = Math.Round(Verdünnung * F2 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(1)), 4)                '2. Parameter
                If Parameter = 2 Then A1 = Math.Round(Verdünnung * F3 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(2)), 4)                '3. Parameter
                drMessErgebnis("Result_4") = String.Empty
                drMessErgebnis("Result_3") = A1.ToString(CI) & " " & rbtUnit3.Text
                A1 = A1 / 10.0

                ' Per-weight percentage only when a weight above 0 was entered; otherwise the
                ' value divided by 10 is kept.
                If Einwaage > 0.0 Then                                                                                          'Einwaage > 0'
                    A1 = Math.Round((A1 / Einwaage) * 100.0, 4)
                End If
                drMessErgebnis("Result_1") = A1.ToString(CI) & " " & rbtUnit1.Text                                       '% / mg'
                drMessErgebnis("Result_2") = A1.ToString(CI) & " " & rbtUnit2.Text                                       'per thousand'
                If rbtUnit1.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_1")
                    drMessErgebnis("Unit") = 1
                End If
                If rbtUnit2.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_2")
                    drMessErgebnis("Unit") = 2
                End If
                If rbtUnit3.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_3")
                    drMessErgebnis("Unit") = 3
                End If
                ' Final-value status 4 or 6 overrides the status set by the column 8 check.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 4
                ElseIf A1 = 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                End If

            Next
        Catch ex As Exception
            WriteError("Sub Formel_3, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub          'Formel_3 fertig'
#End Region

#Region "Formel_5"
    ''' <summary>
    ''' Uses one reading per row: sample column 5 minus blank column 5, for example 0.62 - 0.12 =
    ''' 0.50, which passes the 0.1 check. Columns 6 and 7 play no part. Concentration, result
    ''' strings and status handling follow Formel_2.
    ''' </summary>
    Private Sub Formel_5(ByVal Probe As Integer, ByVal Parameter As Integer)
        Dim row As Integer = 0
        Dim startrow As Integer = GetEmptyRowIndex(Parameter)
        Try
            Dim A1, Ab As Double                                                                                        'Absorptionen'
            A1 = 0.0

            For r = 0 To Ende
                row = startrow + r
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                ' The blank's column 5 is defaulted to 0 before it is read, so a missing blank
                ' subtracts nothing.
                Ab = drMessErgebnis(5)

                If chkDoppel.Checked = True Then
                    row = startrow + 2 + 2 * Probe + r
                Else
                    row = startrow + Probe + 1 + r
                End If
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                A1 = CDbl(drMessErgebnis(5)) - Ab
                drMessErgebnis(8) = Math.Round(A1, 4)

                ' Same column 8 thresholds as the other sample formulas: Status 3 below 0, Status
                ' 6 below 0.1.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 3
                ElseIf A1 < 0.1 Then                                             'Negative Konzentration'
                    Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(8).Style.ForeColor = System.Drawing.Color.Black
                End If

                If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                Einwaage = Grid1.Rows(row).Cells(2).Value
                Volumen = Grid1.Rows(row).Cells(3).Value
                Verdünnung = Grid1.Rows(row).Cells(4).Value

                ' Example: dilution 1, F1 50, A1 0.5, Epsilon 10, Volumen 0.1 and ProbeVolumen 1
                ' give 25 / 0.1 = 250. That value is stored in Result_3 before dividing by 10.
                If Parameter = 0 Then A1 = Math.Round(Verdünnung * F1 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(0)), 4)                          '1. Parameter
                If Parameter = 1 Then A1 = Math.Round(Verdünnung * F2 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(1)), 4)                          '2. Parameter
                If Parameter = 2 Then A1 = Math.Round(Verdünnung * F3 * A1 / (Epsilon * 0.1 * Volumen / ProbeVolumen(2)), 4)                          '3. Parameter
                drMessErgebnis("Result_4") = String.Empty
                drMessErgebnis("Result_3") = A1.ToString(CI) & " " & rbtUnit3.Text
                A1 = A1 / 10.0

                If Einwaage > 0.0 Then                                                                                          'Einwaage > 0'
                    A1 = Math.Round((A1 / Einwaage) * 100.0, 4)
                End If
                drMessErgebnis("Result_1") = A1.ToString(CI) & " " & rbtUnit1.Text                                       '% / mg'
                drMessErgebnis("Result_2") = A1.ToString(CI) & " " & rbtUnit2.Text                                       'per thousand'
                If rbtUnit1.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_1")
                    drMessErgebnis("Unit") = 1
                End If
                If rbtUnit2.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_2")
                    drMessErgebnis("Unit") = 2
                End If
                If rbtUnit3.Checked = True Then
                    drMessErgebnis(10) = drMessErgebnis("Result_3")
                    drMessErgebnis("Unit") = 3
                End If
                ' Final-value status 4 or 6 overrides the column 8 status, as in the other
                ' formulas.
                If A1 < 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 4
                ElseIf A1 = 0.0 Then
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red
                    Status(row) = 6
                Else
                    Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                End If
            Next
        Catch ex As Exception
            ' Logs Probe, Parameter, the current row and startrow; passes already finished keep
            ' their results.
            WriteError("Sub Formel_5, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub           ' Formel_5 fertig'
#End Region

End Class
