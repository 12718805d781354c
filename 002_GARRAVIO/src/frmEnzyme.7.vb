' Turns the readings held in dtMessErgebnis into absorbance differences and concentration results,
' writes them back into the same rows and colours the matching Grid1 cells, which are addressed
' with the same row index as the table. The one-argument Formel_6 fills column 8 of the reference
' rows, and Formel_1 and the two-argument Formel_6 then read columns 8 and 9 of those rows as
' reference values, so the reference rows must be filled first. The two-argument Formel_6 carries
' a value between parameter blocks through dESacc: the Parameter 0 call stores it and a later
' Parameter 1 call subtracts from it. Status, Einwaage, Volumen and Verdünnung are class fields
' that each routine overwrites row by row.
Imports System.Drawing.Printing
Imports System.Data.OracleClient
Imports System.Globalization
Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

#Region "Formeln"
    ''' <summary>
    ''' For sample Probe, computes per row column 6 minus df1 times column 5 and column 7 minus df2
    ''' times column 6, each less the reference row's value, converts both to concentrations and
    ''' stores the pair as text in three unit variants. Rows 0 to Ende are the reference rows. An
    ''' exception ends the whole loop and is logged with the last row index tried.
    ''' </summary>
    Private Sub Formel_1(ByVal Probe As Integer)
        Dim row As Integer = 0                  'Array for the sample-values, Probe is the indexnumber on this array
        Try
            Dim Delta_ESs As Double = 0
            Dim Delta_ESe As Double = 0
            Dim ESs As Double = 0
            Dim ESe As Double = 0
            Dim ESa As Double = 0
            Dim Std1 As Double = 0
            Dim Std2 As Double = 0
            For ref As Integer = 0 To Ende
                'Step 1 Determine the absorption of the sample, aktuell nach de Verdünnung berechnen
                'Leerprobe dient als Referenz, Leerprobe = behandelte Probe ohne Probe, Reagens dient als Referenz
                '-99 ist als Probeneröffnungscode
                drMessErgebnis = dtMessErgebnis.Rows(ref)
                ' Columns 8 and 9 of reference row ref must already hold numbers; unlike columns 5
                ' to 7 they are not defaulted, so a DBNull here throws and lands in the Catch.
                Std1 = drMessErgebnis(8)                    ' according to value Reference Value
                Std2 = drMessErgebnis(9)

                ' With chkDoppel checked each sample index advances two rows, otherwise one; e.g.
                ' Probe = 1 and ref = 1 give row 5 or row 3.
                If chkDoppel.Checked Then
                    row = (2 * Probe) + 2 + ref
                Else
                    row = Probe + 1 + ref
                End If
                drMessErgebnis = dtMessErgebnis.Rows(row)
                ' Missing readings are replaced by 0 in the row itself, so afterwards the table
                ' holds 0 instead of DBNull.
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                ESs = drMessErgebnis(5) ' y1 nach startsignal
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                ESe = drMessErgebnis(6) ' y2 nach endesignal
                ' Example: ESs = 0.2, ESe = 0.9, df1 = 1 and Std1 = 0.1 give 0.9 - 0.2 - 0.1 =
                ' 0.6, which overwrites the sample row's column 8 rounded to four places.
                Delta_ESs = ESe - (ESs * df1) - Std1 'RefG1  'Berechnung der normalen Absorptionsdifferenz
                drMessErgebnis(8) = Math.Round(Delta_ESs, 4)

                ' A difference under 0.1 is flagged red with Status 3; later checks in the same
                ' pass may overwrite Status with 4 or 5, and a passing value only resets the
                ' colour, never Status.
                If Delta_ESs < 0.1 Then Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red : Status(row) = 3 Else Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Black
                ' Empty inputs get defaults (Einwaage 0, Volumen 0.1, Verdünnung 1) so the
                ' conversion never reads DBNull; an Einwaage of 0 later skips the percent step.
                If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                Einwaage = Grid1.Rows(row).Cells(2).Value                     'Einwaage auslesen
                Volumen = Grid1.Rows(row).Cells(3).Value
                Verdünnung = Grid1.Rows(row).Cells(4).Value
                'Berechnung der Konzentrationswerte
                'Result = (Verdünnung * F) * (Delta_ES * 1000) / (Epsilon * d * (Volumen/10)) ' d= Volumen / Schichtdicke (normal d=1);  Waisswerte  'Berechnung der Konzentrationswerte
                Delta_ESs = (Verdünnung * F1 * Delta_ESs) / (Epsilon * 0.1 * Volumen / ProbeVolumen(0))    'Einheitenumrechnung
                ' The conversion above multiplies by Verdünnung and F1 and divides by Epsilon *
                ' 0.1 * Volumen / ProbeVolumen(0); e.g. all factors 1, Volumen = 0.1 and
                ' ProbeVolumen(0) = 0.02 turn 0.6 into 0.6 / 0.5 = 1.2. A zero Epsilon or Volumen
                ' gives Infinity or NaN, since Double division does not throw.
                Delta_ESs = Math.Round(Delta_ESs, 4)
                If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                ESa = drMessErgebnis(7) ' y2 nach endesignal   '10^6 verdünnung bereits berücksichtigen
                ' The second difference takes ESe scaled by df2 as its baseline and the reference
                ' row's column 9, and is converted below with F2 and the same ProbeVolumen(0).
                Delta_ESe = ESa - (ESe * df2) - Std2 'RefG2
                drMessErgebnis(9) = Math.Round(Delta_ESe, 4)
                If Delta_ESe < 0.1 Then Grid1.Rows(row).Cells(9).Style.ForeColor = Color.Red : Status(row) = 4 Else Grid1.Rows(row).Cells(9).Style.ForeColor = Color.Black
                Delta_ESe = (Verdünnung * F2 * Delta_ESe) / (Epsilon * 0.1 * Volumen / ProbeVolumen(0))   'Einheitenumrechnung


                Delta_ESs = Math.Round(Delta_ESs, 4)
                Delta_ESe = Math.Round(Delta_ESe, 4)


                ' Result_3 joins both concentrations with " / ", formatted through CI rather than
                ' the current culture.
                drMessErgebnis("Result_4") = String.Empty
                drMessErgebnis("Result_3") = Delta_ESs.ToString(CI) & " " & rbtUnit3.Text & " / " & Delta_ESe.ToString(CI) & " " & rbtUnit3.Text
                ' Result_1 and Result_2 carry the same numbers with different unit captions:
                ' divided by 10, then taken as a percentage of a positive Einwaage, e.g. 12.5
                ' becomes 1.25 and with Einwaage = 0.5 gives 250. With Einwaage 0 the divided
                ' value is not rounded again.
                Delta_ESs = Delta_ESs / 10            ' in mg/ml umrechnen
                Delta_ESe = Delta_ESe / 10
                If Einwaage > 0 Then Delta_ESs = Math.Round(Delta_ESs / Einwaage * 100, 4)      'in % umrechnen
                If Einwaage > 0 Then Delta_ESe = Math.Round(Delta_ESe / Einwaage * 100, 4)
                drMessErgebnis("Result_1") = Delta_ESs.ToString(CI) & " " & rbtUnit1.Text & " / " & Delta_ESe.ToString(CI) & " " & rbtUnit1.Text
                drMessErgebnis("Result_2") = Delta_ESs.ToString(CI) & " " & rbtUnit2.Text & " / " & Delta_ESe.ToString(CI) & " " & rbtUnit2.Text
                ' Column 10 receives the variant chosen by the checked radio button and Unit
                ' records 1, 2 or 3; if none is checked both keep their previous contents.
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
                ' Only a negative second result sets Status 5; the first result is not checked
                ' here.
                If Delta_ESe < 0 Then Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red : Status(row) = 5 Else Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
            Next

        Catch ex As Exception
            WriteError("Sub Formel_1, Probe = " & Probe.ToString(CI) & ", row = " & row.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Computes raw differences without references or unit conversion. A Parameter below 1 writes
    ''' column 6 minus column 5 into column 8 of reference rows 0 to Ende; a Parameter of 1 or -99
    ''' does the same for the block at GetEmptyRowIndex(1) and adds column 7 minus column 6 in
    ''' column 9. Since -99 is below 1, it runs both loops.
    ''' </summary>
    Private Sub Formel_6(ByVal Parameter As Integer)
        Dim row As Integer = 0                  'Array for the sample-values, Probe is the indexnumber on this array
        Try
            Dim Delta_ESb As Double = 0
            Dim ESs As Double = 0
            Dim ESe As Double = 0
            Dim ESa As Double = 0
            If Parameter < 1 Then                       'Leerprobe = 0
                For ref As Integer = 0 To Ende
                    drMessErgebnis = dtMessErgebnis.Rows(ref)
                    If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                    ESs = drMessErgebnis(5) ' y1 nach startsignal 
                    If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                    ESe = drMessErgebnis(6) ' y2 nach startsignal 
                    Delta_ESb = ESe - ESs
                    drMessErgebnis(8) = Math.Round(Delta_ESb, 4)
                    ' A zero or negative difference sets Status 1; a positive one only turns the
                    ' cell black and leaves any earlier Status.
                    If Delta_ESb <= 0 Then Grid1.Rows(ref).Cells(8).Style.ForeColor = Color.Red : Status(ref) = 1 Else Grid1.Rows(ref).Cells(8).Style.ForeColor = Color.Black 'Wird auch später nicht zurückgesetzt, Nachrechnen würde unlogische Werte ergeben, da dESb = 0
                Next
            End If
            If Parameter = -99 Or Parameter = 1 Then  'lastrow entspricht Erstprobe
                ' The block start comes from GetEmptyRowIndex(1) for both 1 and -99, so -99 writes
                ' the same rows as 1.
                row = GetEmptyRowIndex(1)
                For ref As Integer = 0 To Ende
                    drMessErgebnis = dtMessErgebnis.Rows(row + ref)        ' Format seit ODBC ==> fest en Zahlen eingewiesen
                    If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                    ESs = drMessErgebnis(5) ' y1 nach startsignal 
                    If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                    ESe = drMessErgebnis(6) ' y2 nach startsignal 
                    If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                    ESa = drMessErgebnis(7) ' y2 nach startsignal 
                    Delta_ESb = ESe - ESs
                    drMessErgebnis(8) = Math.Round(Delta_ESb, 4)
                    ' Status 2 marks a non-positive first difference; the column 9 check below
                    ' runs after it and on failure sets Status to 0, replacing the 2.
                    If Delta_ESb <= 0 Then Grid1.Rows(row + ref).Cells(8).Style.ForeColor = Color.Red : Status(row + ref) = 2 Else Grid1.Rows(row + ref).Cells(8).Style.ForeColor = Color.Black
                    Delta_ESb = ESa - ESe
                    drMessErgebnis(9) = Math.Round(Delta_ESb, 4)
                    If Delta_ESb <= 0 Then Grid1.Rows(row + ref).Cells(9).Style.ForeColor = Color.Red : Status(row + ref) = 0 Else Grid1.Rows(row + ref).Cells(9).Style.ForeColor = Color.Black 'Wird auch später nicht zurückgesetzt, Nachrechnen würde unlogische Werte ergeben, da dESb = 0
                Next
            End If
        Catch ex As Exception
            WriteError("Sub Formel_6, Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' With Parameter 0 stores each sample's reference-corrected difference in dESacc(Probe)(i) and
    ''' column 8, using the same row spacing as Formel_1. With any other Parameter evaluates that
    ''' parameter's block, where only Parameter 1 subtracts its first difference from dESacc, and
    ''' then writes the converted dESacc value as the result of the matching row in the preceding
    ''' block.
    ''' </summary>
    Private Sub Formel_6(ByVal Probe As Integer, ByVal Parameter As Integer)
        Dim row As Integer = 0                  'Array for the sample-values, Probe is the indexnumber on this array
        Try
            Dim Delta_ESb As Double = 0
            Dim Delta_ESs As Double = 0
            Dim ESs As Double = 0
            Dim ESe As Double = 0
            Dim ESa As Double = 0
            Dim Std1 As Double = 0
            Dim Std2 As Double = 0
            If Parameter = 0 Then                       'Leerprobe = 0
                For i As Integer = 0 To Ende    'Reagens Leerprobe ermittlung
                    drMessErgebnis = dtMessErgebnis.Rows(i)
                    ' Unlike Formel_1, a DBNull reference value is replaced by 0 and written back.
                    If drMessErgebnis(8) Is DBNull.Value Then drMessErgebnis(8) = 0
                    Std1 = drMessErgebnis(8)                    ' according to value Reference Value
                    If chkDoppel.Checked Then
                        row = (2 * Probe) + 2 + i
                    Else
                        row = Probe + 1 + i
                    End If
                    drMessErgebnis = dtMessErgebnis.Rows(row)
                    If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                    ESs = drMessErgebnis(5) ' y1 nach startsignal
                    If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                    ESe = drMessErgebnis(6) ' y2 nach endesignal
                    Delta_ESb = ESe - ESs - Std1 'RefG1  'Berechnung der normalen Absorptionsdifferenz
                    ' dESacc(Probe) must already be an array with at least Ende + 1 elements; this
                    ' value is the start that the Parameter 1 call reduces.
                    dESacc(Probe)(i) = Delta_ESb                'Übergabe für anderen parameter, da Werte zwei rows übergreifen
                    drMessErgebnis(8) = Math.Round(Delta_ESb, 4)
                    ' The single-line If nests a second If in its Else: negative gives Status 3, 0
                    ' up to below 0.1 gives Status 6, anything else only turns the cell black.
                    If Delta_ESb < 0 Then Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red : Status(row) = 3 _
                    Else : If Delta_ESb < 0.1 Then Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red : Status(row) = 6 Else Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Black
                Next
            Else                                        'Erstprobe oder Parameter: -99 & Zweitprobe
                For i As Integer = 0 To Ende
                    ' GetEmptyRowIndex(Parameter) plus i gives the reference row of this block;
                    ' the sample row then uses the same spacing offset by the block start, e.g.
                    ' start 5, Probe 0 and i 0 give row 6 without double determination.
                    row = GetEmptyRowIndex(Parameter) + i
                    drMessErgebnis = dtMessErgebnis.Rows(row)

                    If drMessErgebnis(8) Is DBNull.Value Then drMessErgebnis(8) = 0
                    ' Both reference columns are defaulted to 0 and written back before use.
                    If drMessErgebnis(9) Is DBNull.Value Then drMessErgebnis(9) = 0
                    Std1 = drMessErgebnis(8)                    ' according to value Reference Value

                    Std2 = drMessErgebnis(9)
                    If chkDoppel.Checked Then
                        row = GetEmptyRowIndex(Parameter) + (2 * Probe) + 2 + i
                    Else
                        row = GetEmptyRowIndex(Parameter) + Probe + 1 + i
                    End If
                    drMessErgebnis = dtMessErgebnis.Rows(row)
                    If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                    ESs = drMessErgebnis(5) ' y1 nach startsignal 
                    If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                    ESe = drMessErgebnis(6) ' y2 nach startsignal 
                    Delta_ESb = ESe - ESs - Std1     'Berechnung der Absorptionsdifferenz
                    'Berechnung von dESacc im Prameter 0
                    '___________________dES reagensabhängig berechnen____________________________

                    If Parameter = 1 Then
                        If drMessErgebnis(11) Is DBNull.Value Then drMessErgebnis(11) = False
                        ' Column 11 guards the subtraction: while it is False or DBNull (stored
                        ' back as False) this row's difference is taken off the Parameter 0 value;
                        ' when True, dESacc keeps its value.
                        If Not CBool(drMessErgebnis(11)) Then dESacc(Probe)(i) -= Delta_ESb 'Only one time calculation!
                    End If
                    drMessErgebnis(8) = Math.Round(Delta_ESb, 4)
                    If Delta_ESb < 0 Then Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red : Status(row) = 3 _
                    Else : If Delta_ESb < 0.1 Then Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Red : Status(row) = 6 Else Grid1.Rows(row).Cells(8).Style.ForeColor = Color.Black


                    If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                    If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                    If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                    Einwaage = Grid1.Rows(row).Cells(2).Value                     'Einwaage auslesen
                    Volumen = Grid1.Rows(row).Cells(3).Value
                    Verdünnung = Grid1.Rows(row).Cells(4).Value
                    'Berechnung der Konzentrationswerte
                    'Result = (Verdünnung * F) * (Delta_ES * 1000) / (Epsilon * d * (Volumen/10)) ' d= Volumen / Schichtdicke (normal d=1);  Waisswerte  'Berechnung der Konzentrationswerte
                    Delta_ESs = (Verdünnung * F2 * Delta_ESb) / (Epsilon * Volumen)    'Einheitenumrechnung d= 1 davon ging Formel aus!!!

                    ' This first result is converted with F2 and divided by Epsilon times Volumen
                    ' only, without the 0.1 factor and ProbeVolumen used elsewhere; e.g. all
                    ' factors 1 and Volumen = 0.1 turn 0.6 into 6.
                    Delta_ESs = Math.Round(Delta_ESs, 4)
                    If drMessErgebnis(7) Is DBNull.Value Then drMessErgebnis(7) = 0
                    ESa = drMessErgebnis(7) ' y2 nach endesignal   '10^6 verdünnung bereits berücksichtigen
                    Delta_ESb = ESa - ESe - Std2 'RefG2
                    drMessErgebnis(9) = Math.Round(Delta_ESb, 4)
                    ' Same three-way flagging as column 8, with Status 4 for a negative second
                    ' difference.
                    If Delta_ESb < 0 Then Grid1.Rows(row).Cells(9).Style.ForeColor = Color.Red : Status(row) = 4 _
                    Else : If Delta_ESb < 0.1 Then Grid1.Rows(row).Cells(9).Style.ForeColor = Color.Red : Status(row) = 6 Else Grid1.Rows(row).Cells(9).Style.ForeColor = Color.Black
                    ' The second difference is converted with F3 and ProbeVolumen(Parameter), so
                    ' ProbeVolumen must hold a value at that index.
                    Delta_ESb = (Verdünnung * F3 * Delta_ESb) / (Epsilon * 0.1 * Volumen / ProbeVolumen(Parameter))   'Einheitenumrechnung

                    Delta_ESs = Math.Round(Delta_ESs, 4)
                    Delta_ESb = Math.Round(Delta_ESb, 4)

                    'Resultausgabe in unterschiedlichen Einheiten => Umrechnung mit rbtUnit1 >> mg/ml / % Schnittstellen
                    drMessErgebnis("Result_4") = String.Empty
                    ' Result_3 pairs the first and second converted results; the percent step
                    ' below applies the same Einwaage to both.
                    drMessErgebnis("Result_3") = Delta_ESs.ToString(CI) & " " & rbtUnit3.Text & " / " & Delta_ESb.ToString(CI) & " " & rbtUnit3.Text       'alte Version: Delta_ESe
                    Delta_ESs = Delta_ESs / 10            ' in mg/ml umrechnen
                    Delta_ESb = Delta_ESb / 10
                    If Einwaage > 0 Then Delta_ESs = Math.Round(Delta_ESs / Einwaage * 100, 4)      'in % umrechnen
                    If Einwaage > 0 Then Delta_ESb = Math.Round(Delta_ESb / Einwaage * 100, 4)          'Alte Version, andere Umsetzung: Delta_ESe
                    drMessErgebnis("Result_1") = Delta_ESs.ToString(CI) & " " & rbtUnit1.Text & " / " & Delta_ESb.ToString(CI) & " " & rbtUnit1.Text
                    drMessErgebnis("Result_2") = Delta_ESs.ToString(CI) & " " & rbtUnit2.Text & " / " & Delta_ESb.ToString(CI) & " " & rbtUnit2.Text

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
                    ' A zero or negative value in either result turns column 10 red with Status 5;
                    ' otherwise the cell is set black.
                    If Delta_ESs <= 0 Or Delta_ESb <= 0 Then Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red : Status(row) = 5 _
                    Else : If Delta_ESs <= 0 Or Delta_ESb <= 0 Then Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red : Status(row) = 6 Else Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black

                    '----------- dESacc auf zweite Probe übertragen
                    If chkDoppel.Checked Then row -= (2 * AnzahlProben) + 3 Else row -= AnzahlProben + 2 'Doppelbest=>row - Anzahl rows * AnzahlProben + Reagensreihe + Leerprobe +1
                    ' The line above moves row back to the matching row of the preceding block, by
                    ' 2 * AnzahlProben + 3 with double determination and AnzahlProben + 2
                    ' otherwise; e.g. row 6 with AnzahlProben = 3 becomes row 1, the Parameter 0
                    ' row of Probe 0.
                    drMessErgebnis = dtMessErgebnis.Rows(row)
                    If Grid1.Rows(row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(row).Cells(2).Value = 0
                    If Grid1.Rows(row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(row).Cells(3).Value = 0.1
                    If Grid1.Rows(row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(row).Cells(4).Value = 1
                    ' Einwaage, Volumen and Verdünnung are reread from that earlier row, replacing
                    ' the values taken from the current block.
                    Einwaage = Grid1.Rows(row).Cells(2).Value                     'Einwaage auslesen
                    Volumen = Grid1.Rows(row).Cells(3).Value
                    Verdünnung = Grid1.Rows(row).Cells(4).Value
                    ' The accumulated dESacc difference is converted with F1 but with
                    ' ProbeVolumen(Parameter) of the current block, and its single value replaces
                    ' that row's result columns and column 10.
                    Delta_ESs = (Verdünnung * F1 * dESacc(Probe)(i)) / (Epsilon * 0.1 * Volumen / ProbeVolumen(Parameter))    'Einheitenumrechnung
                    Delta_ESs = Math.Round(Delta_ESs, 4)
                    drMessErgebnis("Result_4") = String.Empty
                    drMessErgebnis("Result_3") = Delta_ESs.ToString(CI) & " " & rbtUnit3.Text
                    Delta_ESs = Delta_ESs / 10            ' in mg/ml umrechnen
                    If Einwaage > 0 Then Delta_ESs = Math.Round(Delta_ESs / Einwaage * 100, 4)      'in % umrechnen
                    drMessErgebnis("Result_1") = Delta_ESs.ToString(CI) & " " & rbtUnit1.Text
                    drMessErgebnis("Result_2") = Delta_ESs.ToString(CI) & " " & rbtUnit2.Text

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
                    ' Negative gives Status 5 and exactly zero Status 6; small positive values are
                    ' not flagged here.
                    If Delta_ESs < 0 Then Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red : Status(row) = 5 _
                    Else : If Delta_ESs = 0 Then Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Red : Status(row) = 6 Else Grid1.Rows(row).Cells(10).Style.ForeColor = Color.Black
                Next
            End If
        Catch ex As Exception
            WriteError("Sub Formel_6, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes column 5 minus column 6, the reverse sign of Formel_6, into column 8 for Ende + 1
    ''' consecutive rows from GetEmptyRowIndex(Parameter), with no flags, references or conversion.
    ''' </summary>
    Private Sub Formel_4(ByVal Parameter As Integer)
        Dim row As Integer = GetEmptyRowIndex(Parameter)
        Dim startrow As Integer = row + 1
        Try
            Dim d As Double = 0
            ' startrow only appears in the error message; double determination shifts it one row
            ' further.
            If chkDoppel.Checked Then startrow += 1
            For i As Integer = 0 To Ende
                ' Incrementing only after the first pass keeps the first row at the block start,
                ' so rows run from row to row + Ende.
                If i > 0 Then row += 1
                drMessErgebnis = dtMessErgebnis.Rows(row)
                If drMessErgebnis(5) Is DBNull.Value Then drMessErgebnis(5) = 0
                d = drMessErgebnis(5) ' y1 nach startsignal 
                If drMessErgebnis(6) Is DBNull.Value Then drMessErgebnis(6) = 0
                d -= drMessErgebnis(6) ' y2 nach startsignal 
                drMessErgebnis(8) = Math.Round(d, 4)
            Next
        Catch ex As Exception
            WriteError("Sub Formel_4, Parameter = " & Parameter.ToString(CI) & ", row = " & row.ToString(CI) & ", startrow = " & startrow.ToString(CI), ex)
        End Try
    End Sub
#End Region
End Class
