' Draws parts of a printed control chart page for this form and keeps the limit values that the
' chart reads. PrintPartSix maps each measured value to a Y coordinate around the target value
' Sollwert, draws the band lines and their labels, and plots up to 25 points per call starting at
' ErsteZeile. It then advances ErsteZeile and sets LetzteZeile so that later calls go on with the
' next rows. For points outside the plot it asks GetGW for a substitute value taken from the
' remark column. PrintPartSeven writes the legend, two caption strings and the footer, and the
' TextChanged handlers store Grenzwert and Toleranz, which PrintPartSix draws as an extra limit
' band.
Imports System.Data.OleDb
Imports System.Globalization
Imports Microsoft.Office.Interop

Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form
    ' Rechner
    ' Daten
    ' XML Daten
    ' lokale Formularvariablen
    Private Structure ControlStandard
        Dim ID As Int32
        Dim REF As String
        Dim Name_DE As String
        Dim Name_EN As String
        Dim Unit As String
        Dim Formula As String
        Dim Concentration As Single
        Dim FromValue As Single
        Dim ToValue As Single
        Dim LAST_CHANGED As String
        Dim CHANGED_BY As String
        Dim Tolerance As Single
    End Structure

    ''' <summary>
    ''' Draws the chart body below vertical offset iy across a page of width Breite. The plot area
    ''' is H = 352 - iy - 60 pixels high and starts at SpaceTop, three heading-line heights below
    ''' iy. dv1 supplies the rows, column 4 holding the measured value, and IsOut is indexed by the
    ''' same row number as dv1. The method reads and changes the form fields ErsteZeile and
    ''' LetzteZeile.
    ''' </summary>
    Private Sub PrintPartSix(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef dv1 As DataView, ByRef IsOut() As Boolean, ByVal iy As Int32, ByVal Breite As Int32)
        Dim Gesamtlänge, Part, Part0, PartX, PartMin, XK, RemX, RemXMin As Single
        Dim s As String = String.Empty
        Dim Schritt As Single
        Dim R As Single = 0.0F
        Dim g As Single = 0.0F
        Dim PunktY As Single = 0.0F
        Schritt = 0.0F
        Dim Zeilen() As String
        Dim impGrenz2, impGrenz1 As Single
        Dim R1 As Single = 0.0F
        Dim R2 As Single = 0.0F
        ReDim Zeilen(4)
        Dim impX As Single
        Dim LS As Int32
        Dim ND1, ND2, Messwert, Starty, Y, Grenze, M As Single
        Dim W As Int32
        ' Left margin of the plot. The point X positions below use the literal 150 again, so the
        ' two values must change together.
        Dim SpaceRand As Int32 = 150
        Dim SpaceTop As Int32 = 0
        ' PixProZeile = W / 26 gives 26 slots, and points go in slots 1 to 25. Example: Breite
        ' 1000 gives W 800, and 800 / 26 = 30.77 rounds to 31 on the Int32 conversion, so point 1
        ' sits at x 181 and point 25 at x 925.
        W = Breite - 200
        LS = -1
        Dim textHeightHead As Single
        Dim PixProZeile As Int32 = CType(W / 26, Int32)
        ND1 = 0.0F
        ND2 = 0.0F
        ' -99 in Starty and Y means that no previous point has been drawn yet, so the first
        ' plotted point gets no connecting line.
        Starty = -99
        Y = -99
        impX = 0.0F
        Grenze = 0.0F
        Gesamtlänge = 0.0F
        Part = 0.0F
        Part0 = 0.0F
        XK = 0.0F
        M = 0.0F
        impGrenz2 = 0.0F
        impGrenz1 = 0.0F
        Messwert = -99
        PartX = -99
        PartMin = -99
        RemX = -99
        RemXMin = -99
        textHeightHead = 0.0F
        Dim Ursprung As Single
        Dim Zeile As Int32
        Dim gw As Double
        Dim Formatstring As String

        Try
            Using ImpFont As New Font("Arial", 14, FontStyle.Bold)
                textHeightHead = e.Graphics.MeasureString("TEST", ImpFont).Height
            End Using
            ' Leaves room for three lines of the 14 pt bold heading font above the plot.
            SpaceTop = CType(iy + (textHeightHead * 3), Int32)

            ' R is pixels per unit and g shifts Sollwert onto the centre line R2. Because screen Y
            ' grows downward, every mapped value is later mirrored about R2. Example for an index
            ' other than 0: with iy 52 (H 240), Delta 2 and Sollwert 10, R is 20 and Schritt 40,
            ' so the value 12 maps to R2 - 40, one Schritt above the centre.
            R = (352 - iy - 60) / (6 * Delta)
            g = CType(SpaceTop + ((352 - iy - 60) / 2) - (Sollwert * R), Single)
            PunktY = 0.0F
            Schritt = CType((352 - iy - 60) / 6, Single)
            R1 = SpaceRand
            R2 = CType(SpaceTop + ((352 - iy - 60) / 2), Single)

            ' In evaluation 0 the scale is H / (6.666 * Delta) and the step is H / 10, so Delta
            ' spans 1.5 steps. Sollwert ± 2 * Delta then falls on ±3 steps and Sollwert ± 2/3 *
            ' Delta on ±1 step, which matches the labels computed below.
            If lstAuswertung.SelectedIndex = 0 Then
                R = CType((352 - iy - 60) / (6.666 * Delta), Single)
                g = CType(SpaceTop + ((352 - iy - 60) / 2) - (Sollwert * R), Single)
                Schritt = CType((352 - iy - 60) / 10, Single)
                R2 = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
            End If

            ' Centre line at R2, where a value equal to Sollwert is drawn.
            Using penGreen As New Pen(Color.Green, 2)
                ' home gruene Linie
                e.Graphics.DrawLine(penGreen, R1, R2, R1 + W, R2)
            End Using

            Using myBrush As New SolidBrush(Color.Black)
                Using penRed As New Pen(Color.Red, 1)
                    Using penGreen As New Pen(Color.Green, 1)
                        ' home Normbereich
                        e.Graphics.DrawLine(penRed, R1, R2 - Schritt, R1 + W, R2 - Schritt)
                        e.Graphics.DrawLine(penRed, R1, R2 + Schritt, R1 + W, R2 + Schritt)
                        Using pe As New Pen(Color.Black, 1)
                            If lstAuswertung.SelectedIndex = 0 Then
                                e.Graphics.DrawLine(pe, R1, R2 - (3 * Schritt), R1 + W, R2 - (3 * Schritt))
                                e.Graphics.DrawLine(pe, R1, R2 + (3 * Schritt), R1 + W, R2 + (3 * Schritt))
                            Else
                                e.Graphics.DrawLine(pe, R1, R2 - (2 * Schritt), R1 + W, R2 - (2 * Schritt))
                                e.Graphics.DrawLine(pe, R1, R2 + (2 * Schritt), R1 + W, R2 + (2 * Schritt))
                            End If
                        End Using

                        Formatstring = GetFormatString(Stellen)
                        ' Normbereichsbeschriftung untereinander
                        If lstAuswertung.SelectedIndex = 0 Then
                            ' help is 2/3 of Delta, the value at one step in evaluation 0.
                            ' Example: Sollwert 10 and Delta 1.5 give labels 13, 11, 10, 9 and 7.
                            Dim help As Double
                            help = CDbl(((2 * Delta) / 3))
                            ND1 = CType(Math.Round(Sollwert + (2 * Delta), Stellen), Single)
                            ND2 = CType(Math.Round(Sollwert + help, Stellen), Single)
                            Zeilen(0) = Format(ND1, Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(1) = Format(ND2, Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(2) = Format(Math.Round(Sollwert, Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(3) = Format(Math.Round(Sollwert - help, Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(4) = Format(Math.Round(Sollwert - (2 * Delta), Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                        Else
                            ' For the other evaluations the labels sit at ±Delta and ±2 * Delta,
                            ' one and two steps from the centre.
                            ND1 = CType(Math.Round(Sollwert + (2 * Delta), Stellen), Single)
                            ND2 = CType(Math.Round(Sollwert + (Delta), Stellen), Single)
                            Zeilen(0) = Format(ND1, Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(1) = Format(ND2, Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(2) = Format(Math.Round(Sollwert, Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(3) = Format(Math.Round(Sollwert - (Delta), Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                            Zeilen(4) = Format(Math.Round(Sollwert - (2 * Delta), Stellen), Formatstring).Trim & " " & lbltxtEinheit.Text
                        End If
                        ' Outside IQK each label gets the suffix of the selected evaluation. In
                        ' case 2 the centre label stays without a suffix.
                        If Not IsIQK Then
                            Select Case lstAuswertung.SelectedIndex
                                Case 0 '13485
                                    Zeilen(0) += " 80%"
                                    Zeilen(1) += " 60%"
                                    Zeilen(2) += " 50%"
                                    Zeilen(3) += " 40%"
                                    Zeilen(4) += " 20%"
                                Case 1 'cle
                                    Zeilen(0) += " 100%"
                                    Zeilen(1) += " 75%"
                                    Zeilen(2) += " 50%"
                                    Zeilen(3) += " 25%"
                                    Zeilen(4) += " 0%"
                                Case 2 '8466-1
                                    Zeilen(0) += " +2s"
                                    Zeilen(1) += " +s"
                                    Zeilen(3) += " -s"
                                    Zeilen(4) += " -2s"
                            End Select
                        End If
                        ' Ende IQK/ISO

                        R1 = SpaceRand + W - 130
                        ' The five labels are drawn only when both upper values are positive. A
                        ' target range near or below zero therefore prints no scale text, while
                        ' the lines are still drawn.
                        If ND1 > 0 And ND2 > 0 Then
                            Using font As New Font("Arial", 9, FontStyle.Regular)
                                If lstAuswertung.SelectedIndex = 0 Then
                                    e.Graphics.DrawString(Zeilen(0), font, myBrush, R1, R2 - (3 * Schritt) + 3)
                                    e.Graphics.DrawString(Zeilen(1), font, myBrush, R1, R2 - Schritt + 3)
                                    e.Graphics.DrawString(Zeilen(2), font, myBrush, R1, R2 + 3)
                                    e.Graphics.DrawString(Zeilen(3), font, myBrush, R1, R2 + Schritt + 3)
                                    e.Graphics.DrawString(Zeilen(4), font, myBrush, R1, R2 + (3 * Schritt) + 3)
                                Else
                                    e.Graphics.DrawString(Zeilen(0), font, myBrush, R1, R2 - (2 * Schritt) + 3)
                                    e.Graphics.DrawString(Zeilen(1), font, myBrush, R1, R2 - Schritt + 3)
                                    e.Graphics.DrawString(Zeilen(2), font, myBrush, R1, R2 + 3)
                                    e.Graphics.DrawString(Zeilen(3), font, myBrush, R1, R2 + Schritt + 3)
                                    e.Graphics.DrawString(Zeilen(4), font, myBrush, R1, R2 + (2 * Schritt) + 3)
                                End If
                            End Using
                        End If
                        LS = -1
                        ' Limit and tolerance are read from the text boxes only outside IQK and
                        ' for evaluations 0 and 1. Otherwise earlier values set by the TextChanged
                        ' handlers stay in effect. Like the handlers, Val is used, with a comma
                        ' read as decimal point.
                        If Not IsIQK And lstAuswertung.SelectedIndex < 2 Then
                            If txtGrenzwert.Text.Length > 0 And txtToleranz.Text.Length > 0 Then
                                Grenzwert = CType(Val(txtGrenzwert.Text.Trim.Replace(",", ".")), Single)
                                Toleranz = CType(Val(txtToleranz.Text.Trim.Replace(",", ".")), Single)
                            End If
                        End If
                        ' Grenzwert is mapped like any measured value, value * R + g mirrored
                        ' about the centre, and its line and label are drawn only if the result
                        ' lies inside the plot.
                        If Grenzwert > 0 Then
                            PunktY = Grenzwert
                            PunktY = (PunktY * R) + g
                            impX = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
                            impX -= PunktY
                            PunktY += (impX * 2)
                            ' sollwert + go
                            Using GrenzwertFont As New Font("Arial", 9, FontStyle.Regular)
                                Using penDash As New Pen(Color.Red, 1)
                                    penDash.DashPattern = New Single() {4, 2}
                                    If PunktY >= SpaceTop And PunktY <= SpaceTop + (352 - iy - 60) Then
                                        Using pensoll As New Pen(Color.ForestGreen, 1)
                                            pensoll.DashPattern = New Single() {4, 2}
                                            e.Graphics.DrawLine(pensoll, SpaceRand, PunktY, SpaceRand + W, PunktY)
                                            s = Grenzwert.ToString(CI).Trim & " " & lblEinheit2.Text
                                            e.Graphics.DrawString(s, GrenzwertFont, myBrush, SpaceRand + 10, PunktY + 3)
                                        End Using
                                    End If
                                    ' impGrenz1 and impGrenz2 hold the Y coordinates of Grenzwert
                                    ' - Toleranz and Grenzwert + Toleranz, which the point
                                    ' colouring below uses. If the lower line falls off the plot,
                                    ' impGrenz1 keeps the plot bottom. If the upper line falls
                                    ' off, impGrenz2 keeps 0, above the plot top.
                                    If Toleranz > 0 Then
                                        impGrenz1 = CType(SpaceTop + (352 - iy - 60), Single)
                                        ' Grenzwert - Toleranz
                                        PunktY = Grenzwert - Toleranz
                                        PunktY = (PunktY * R) + g
                                        impX = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
                                        impX -= PunktY
                                        PunktY += (impX * 2)
                                        If PunktY >= SpaceTop And PunktY <= SpaceTop + (352 - iy - 60) Then
                                            impGrenz1 = PunktY
                                            e.Graphics.DrawLine(penDash, SpaceRand, PunktY, SpaceRand + W, PunktY)
                                            s = (Grenzwert - Toleranz).ToString(CI).Trim & " " & lblEinheit2.Text
                                            e.Graphics.DrawString(s, GrenzwertFont, myBrush, SpaceRand + 10, PunktY + 3)
                                        End If
                                        ' Grenzwert + Toleranz
                                        PunktY = Grenzwert + Toleranz
                                        PunktY = (PunktY * R) + g
                                        impX = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
                                        impX -= PunktY
                                        PunktY += (impX * 2)
                                        If PunktY >= SpaceTop And PunktY <= SpaceTop + (352 - iy - 60) Then
                                            impGrenz2 = PunktY
                                            e.Graphics.DrawLine(penDash, SpaceRand, PunktY, SpaceRand + W, PunktY)
                                            s = (Grenzwert + Toleranz).ToString(CI).Trim & " " & lblEinheit2.Text
                                            e.Graphics.DrawString(s, GrenzwertFont, myBrush, SpaceRand + 10, PunktY + 3)
                                        End If
                                    End If
                                End Using
                            End Using
                        End If
                        ' Ursprung is the half-width of the green zone in steps: 3 for evaluation
                        ' 0, 2 for the other evaluations, and 1 in IQK mode, the red lines at ±1
                        ' step.
                        Ursprung = 0.0F
                        If Not IsIQK Then
                            If lstAuswertung.SelectedIndex = 0 Then
                                Ursprung = 3
                            Else
                                Ursprung = 2
                            End If
                        Else
                            Ursprung = 1
                        End If
                        ' Points are plotted only while nothing is selected in lstTest2.
                        If lstTest2.SelectedIndex = -1 Then
                            ' Each call draws at most 25 rows, starting at ErsteZeile. LS counts
                            ' the slots used in this call, starting from -1.
                            For Zeile = ErsteZeile To dv1.Count - 1
                                LS = LS + 1
                                ' The 26th row is not drawn. ErsteZeile moves past the 25 rows
                                ' just drawn, so the next call starts at this row, and LetzteZeile
                                ' keeps the last row that was drawn.
                                If Zeile = ErsteZeile + 25 Then
                                    ' Spaltenumbruch
                                    ErsteZeile = ErsteZeile + 25
                                    Exit For
                                End If
                                ' A null value is written back into the row as 0, so the
                                ' DataView's data is changed, and the next step then looks up a
                                ' corrected value.
                                If dv1.Item(Zeile).Row.Item(4) Is DBNull.Value Then
                                    dv1.Item(Zeile).Row.Item(4) = 0
                                End If
                                Messwert = CType(dv1.Item(Zeile).Row.Item(4), Single)
                                If Messwert = 0.0F Then
                                    Messwert = GetKorrektValue(dv1(Zeile).Row)   ' nicht aendern bitte
                                End If
                                ' Same mapping as the limit lines: value * R + g, then mirrored
                                ' about the centre line so that larger values appear higher.
                                PunktY = (Messwert * R) + g
                                impX = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
                                impX -= PunktY
                                PunktY += (impX * 2)
                                If PunktY >= SpaceTop And PunktY <= SpaceTop + (352 - iy - 60) Then
                                    ' The point's X is the slot after the previous one.
                                    ' Gesamtlänge is the horizontal distance from the last drawn
                                    ' point, or from the re-entry X set while the line was outside
                                    ' the plot.
                                    M = 150 + (PixProZeile * (LS + 1))
                                    Gesamtlänge = M - Starty
                                    Dim penPunkt As Pen = Nothing
                                    ' Without a positive limit, a point is green inside Ursprung
                                    ' steps of the centre and red outside. IsOut(Zeile) forces red
                                    ' in either case. Coordinates are rounded to 4 places so that
                                    ' points lying on a band line count as inside.
                                    If Grenzwert <= 0 Then
                                        If Math.Round(PunktY, 4) >= Math.Round(R2 - (Schritt * Ursprung), 4) And Math.Round(PunktY, 4) <= Math.Round(R2 + (Schritt * Ursprung), 4) Then
                                            penPunkt = penGreen
                                        Else
                                            penPunkt = penRed
                                        End If
                                        If IsOut(Zeile) Then
                                            penPunkt = penRed
                                        End If
                                    ElseIf Math.Round(PunktY, 4) >= Math.Round(impGrenz2, 4) And Math.Round(PunktY, 4) <= Math.Round(impGrenz1, 4) Then
                                        penPunkt = penGreen
                                    Else
                                        penPunkt = penRed
                                    End If
                                    ' Each point is drawn as an X-shaped cross 8 pixels wide,
                                    ' centred on the point.
                                    e.Graphics.DrawLine(penPunkt, M - 4, PunktY - 4, M + 4, PunktY + 4)
                                    e.Graphics.DrawLine(penPunkt, M - 4, PunktY + 4, M + 4, PunktY - 4)

                                    ' Connects the point to the previous one. If the previous
                                    ' point lay outside the plot, only the part from the crossed
                                    ' border is drawn.
                                    If Starty <> -99 And Y <> -99 Then
                                        If Y >= SpaceTop And Y <= SpaceTop + (352 - iy - 60) Then    ' Punkt 0  X-->Punkt 1
                                            e.Graphics.DrawLine(penPunkt, Starty, Y, M, PunktY)
                                        End If
                                        ' The previous point was above the top, so linear
                                        ' interpolation finds where the line crosses SpaceTop.
                                        ' Example: the previous point is 20 px above the top, the
                                        ' current one 60 px below it, and Gesamtlänge is 31, so
                                        ' Part 80 and Part0 20 give a crossing 7.75 px right of
                                        ' the previous slot.
                                        If Y < SpaceTop Then
                                            Part = Math.Abs(PunktY - Y)               ' aktueller punkt zum letzten Punkt
                                            Part0 = Math.Abs(SpaceTop - Y)
                                            XK = (150 + (PixProZeile * LS)) + ((Part0 * Gesamtlänge) / Part)
                                            ' Keeps the entry point left of the current cross when
                                            ' the interpolated X would reach or pass it.
                                            If XK >= M Then
                                                XK = XK - PixProZeile
                                            End If
                                            e.Graphics.DrawLine(penPunkt, XK, SpaceTop, M, PunktY)
                                        End If
                                        ' The same interpolation for a previous point below the
                                        ' plot bottom, crossing at SpaceTop + H.
                                        If Y > SpaceTop + (352 - iy - 60) Then
                                            Part = Math.Abs(Y - PunktY)
                                            Part0 = Math.Abs(Y - SpaceTop - (352 - iy - 60))
                                            XK = (150 + (PixProZeile * LS)) + ((Part0 * Gesamtlänge) / Part)
                                            If XK >= M Then
                                                XK = XK - PixProZeile
                                            End If
                                            e.Graphics.DrawLine(penPunkt, XK, CType(SpaceTop + (352 - iy - 60), Single), M, PunktY)
                                        End If
                                    End If
                                    ' Remembers this point as the start of the next connecting
                                    ' line.
                                    Starty = M
                                    Y = PunktY
                                ElseIf Starty <> -99 And Y <> -99 Then
                                    ' PunktY is passed as the fallback, so when the remark yields
                                    ' no substitute value, GetGW returns it unchanged and the
                                    ' coordinate is kept. A substitute value is mapped to a new
                                    ' coordinate.
                                    gw = GetGW(dv1.Item(Zeile).Row, PunktY)
                                    If PunktY <> gw Then
                                        PunktY = CType((gw * R) + g, Single)
                                        impX = CType(SpaceTop + ((352 - iy - 60) / 2), Single)
                                        impX -= PunktY
                                        PunktY += (impX * 2)
                                    End If
                                    M = 150 + (PixProZeile * (LS + 1))
                                    Gesamtlänge = M - Starty
                                    Using penDash As New Pen(Color.Red, 1)
                                        penDash.DashPattern = New Single() {4, 2}
                                        ' The current point is above the top. If the previous
                                        ' point was inside, the dashed line ends where it crosses
                                        ' SpaceTop, and Starty is set to a re-entry X that the
                                        ' next in-plot point connects from.
                                        If PunktY < SpaceTop Then
                                            Grenze = SpaceTop
                                            Part = Math.Abs(Y - PunktY)                    ' Differenz letzter punkt zu aktueller
                                            If Y >= SpaceTop And Y <= SpaceTop + (352 - iy - 60) Then
                                                Part0 = Math.Abs(Y - SpaceTop)
                                                XK = (Gesamtlänge * Part0) / Part
                                                M = CType((150 + (PixProZeile * LS)) + XK, Int32)
                                                e.Graphics.DrawLine(penDash, Starty, Y, M, Grenze)
                                                Starty = CType((150 + (PixProZeile * (LS + 2))) - XK, Int32)
                                            End If
                                            ' The previous point was below the bottom and the
                                            ' current one is above the top, so the dashed segment
                                            ' spans the whole plot height between the two
                                            ' interpolated border crossings.
                                            If Y > SpaceTop + (352 - iy - 60) Then
                                                PartX = Math.Abs(Y - SpaceTop - (352 - iy - 60))
                                                PartMin = Math.Abs(SpaceTop - PunktY)
                                                RemX = (150 + (PixProZeile * LS)) + ((PartX * Gesamtlänge) / Part)    ' X bestimmen
                                                RemXMin = (150 + (PixProZeile * (LS + 1))) - ((PartMin * Gesamtlänge) / Part)
                                                e.Graphics.DrawLine(penDash, RemX, Grenze, RemXMin, CType(SpaceTop + (352 - iy - 60), Single))
                                                Starty = CType((150 + (PixProZeile * (LS + 1))) + ((PartMin * Gesamtlänge) / Part), Int32)
                                            End If
                                        End If
                                        ' Mirror case: the current point is below the bottom, with
                                        ' the crossing taken at SpaceTop + H.
                                        If PunktY > SpaceTop + (352 - iy - 60) Then
                                            Grenze = SpaceTop + (352 - iy - 60)
                                            Part = Math.Abs(PunktY - Y)                    ' Differenz letzter punkt zu aktueller
                                            If Y >= SpaceTop And Y <= SpaceTop + (352 - iy - 60) Then
                                                Part0 = Math.Abs((SpaceTop + (352 - iy - 60)) - Y)
                                                XK = (Part0 * Gesamtlänge) / Part
                                                M = CType((150 + (PixProZeile * LS)) + XK, Int32)
                                                e.Graphics.DrawLine(penDash, Starty, Y, M, Grenze)
                                                Starty = CType((150 + (PixProZeile * (LS + 2))) - XK, Int32)
                                            End If
                                            If Y < SpaceTop Then
                                                PartX = Math.Abs(SpaceTop - Y)
                                                PartMin = Math.Abs(PunktY - SpaceTop - (352 - iy - 60))
                                                RemX = (150 + (PixProZeile * LS)) + ((PartX * Gesamtlänge) / Part)    ' X bestimmen
                                                RemXMin = (150 + (PixProZeile * (LS + 1))) - ((PartMin * Gesamtlänge) / Part)
                                                e.Graphics.DrawLine(penDash, RemX, Grenze, RemXMin, CType(SpaceTop, Single))
                                                Starty = CType((150 + (PixProZeile * (LS + 1))) + ((PartMin * Gesamtlänge) / Part), Int32)
                                            End If
                                        End If
                                    End Using
                                    ' Y keeps the out-of-plot coordinate so that the next in-plot
                                    ' point can interpolate its entry crossing from it.
                                    Y = PunktY
                                End If
                                LetzteZeile = Zeile
                            Next Zeile
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure is logged and the page keeps whatever was drawn up to that point.
            WriteError("Sub PrintPartSix", ex)
        Finally
            Zeilen = Nothing
            Zeilen = Nothing
            s = String.Empty
            s = Nothing
            textHeightHead = Nothing
            R = Nothing
            g = Nothing
            PunktY = Nothing
            Schritt = Nothing
            R1 = Nothing
            R2 = Nothing
            SpaceRand = Nothing
            SpaceTop = Nothing
            W = Nothing
            LS = Nothing
            PixProZeile = Nothing
            ND1 = Nothing
            ND2 = Nothing
            Starty = Nothing
            Y = Nothing
            impX = Nothing
            Grenze = Nothing
            Gesamtlänge = Nothing
            Part = Nothing
            Part0 = Nothing
            XK = Nothing
            M = Nothing
            impGrenz2 = Nothing
            impGrenz1 = Nothing
            Messwert = Nothing
            PartX = Nothing
            PartMin = Nothing
            RemX = Nothing
            RemXMin = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes one legend line of five translated texts from X, Y, then two caption strings at Höhe
    ''' - L2(4) and a footer at Höhe - L2(3). X and Y are ByRef, so the caller sees the last
    ''' positions set here.
    ''' </summary>
    Private Sub PrintPartSeven(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef X As Single, ByRef Y As Single, ByRef L2() As Int32, ByRef Zeilen2() As String, ByVal Höhe As Int32)
        Dim SOut As String = String.Empty
        Try
            SOut = MyParent._lang.GetLangVal("frmIQK", "Orange")
            Using myBrush As New SolidBrush(Color.Black)
                Using myFont As New Font("Arial", 8, FontStyle.Regular)

                    e.Graphics.DrawString(SOut, myFont, myBrush, X, Y)
                    ' Each legend entry starts 16 px after the measured width of the previous one.
                    X = X + (e.Graphics.MeasureString(SOut, myFont).Width + 16)
                    SOut = MyParent._lang.GetLangVal("frmIQK", "Vertrauensbereich") ' Vertrauensbereich
                    e.Graphics.DrawString(SOut, myFont, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(SOut, myFont).Width + 16)
                    SOut = MyParent._lang.GetLangVal("frmIQK", "OutOfRange2")
                    e.Graphics.DrawString(SOut, myFont, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(SOut, myFont).Width + 16)
                    SOut = MyParent._lang.GetLangVal("frmIQK", "OutOfRange1")
                    e.Graphics.DrawString(SOut, myFont, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(SOut, myFont).Width + 16)
                    SOut = MyParent._lang.GetLangVal("frmIQK", "Sigma") ' Sigma
                    e.Graphics.DrawString(SOut, myFont, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(SOut, myFont).Width + 16)
                End Using
                ' Zeilen2(0) is drawn bold and Zeilen2(1) regular on the same line. The gap is the
                ' measured width of the bullet separator, which itself is not drawn.
                Y = CType(Höhe - L2(4), Single)
                X = 20
                Using f1 As New Font("Arial", 9, FontStyle.Bold)
                    Using f2 As New Font("Arial", 9, FontStyle.Regular)
                        e.Graphics.DrawString(Zeilen2(0), f1, myBrush, X, Y)
                        X = X + e.Graphics.MeasureString(Zeilen2(0) & "  •  ", f1).Width
                        e.Graphics.DrawString(Zeilen2(1), f2, myBrush, X, Y)
                    End Using
                End Using
                X = 20
                ' Footer: the computer and user names, then either a document ID or a time string,
                ' then the page number out of the page total.
                Y = CType(Höhe - L2(3), Single)
                Using f As New Font("Arial", 7, FontStyle.Regular)
                    ' Computername \ Username
                    Dim st As String = MyParent._MN_User.Computer_Name & "\" & MyParent._MN_User.User_Name
                    e.Graphics.DrawString(st, f, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(st, f).Width + 20)
                    ' datum \ month
                    If MyParent._Printer.UseGUID Then
                        st = "Document ID : " & MyParent.WriteGUID("IQK", Methodenname)
                    Else
                        st = MyParent.Get_Time_String
                    End If
                    e.Graphics.DrawString(st, f, myBrush, X, Y)
                    X = X + (e.Graphics.MeasureString(st, f).Width + 20)
                    ' Seite 0 von 0
                    st = MyParent._lang.GetLangVal("Print", "Seite") & " " & Seite.ToString(CI) & " / " & Seiten.ToString(CI)
                    e.Graphics.DrawString(st, f, myBrush, X, Y)
                End Using
            End Using
        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reads a substitute value from the remark column XMLNames(8). Otherwise it returns E
    ''' unchanged.
    ''' </summary>
    Private Function GetGW(ByRef R As DataRow, ByVal E As Double) As Double
        Try
            Dim s As String = R.Item(XMLNames(8)).ToString.Trim
            If s.Length > 0 Then
                ' Form "text~value)": the number between the first "~" and the next ")" is used,
                ' with a comma read as decimal point. Example: "x~1,5)" returns 1.5. A "~" at
                ' position 0, or one without a following ")", makes the function return E.
                If s.IndexOf("~", StringComparison.Ordinal) > -1 Then
                    Dim i As Int32 = s.IndexOf("~", StringComparison.Ordinal)
                    If i > 0 Then
                        Dim j As Int32 = s.IndexOf(")", i + 1, StringComparison.Ordinal)
                        If j > -1 Then
                            s = s.Substring(i + 1, j - i - 1)
                            s = s.Replace(",", ".")
                            Return Val(s)
                        End If
                    End If
                Else
                    ' Without "~", only the text before the first "|" counts. If that text starts
                    ' with "<" or ">", the rest is read as the number. Example: "<0,05 | note"
                    ' returns 0.05.
                    Dim i As Int32 = s.IndexOf("|", StringComparison.Ordinal)
                    If i > 0 Then
                        s = s.Substring(0, i).Trim
                    End If
                    If s.Substring(0, 1) = "<" Or s.Substring(0, 1) = ">" Then
                        s = s.Substring(1)              ' remove <>
                        s = s.Replace(",", ".")
                        Return Val(s)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Function GetGW, E = " & E.ToString(CI), ex)
        End Try
        ' Also reached for an empty remark, for text without a marker, and after a logged error.
        Return E
    End Function

    ''' <summary>
    ''' Returns the remark text before the first "|", trimmed, with commas replaced by dots. An
    ''' empty remark or an error gives an empty string.
    ''' </summary>
    Private Function GetRemark(ByRef R As DataRow) As String
        Try
            Dim st As String = R.Item(XMLNames(8)).ToString.Trim
            If st.Length > 0 Then
                Dim i As Int32 = st.IndexOf("|", StringComparison.Ordinal)
                If i > 0 Then
                    st = st.Substring(0, i).Trim
                End If
                st = st.Replace(",", ".")
                Return st
            End If
        Catch ex As Exception
            WriteError("Function GetRemark", ex)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Ignored until the form is activated, and only text longer than two characters after trimming
    ''' is passed to SetControlWindow.
    ''' </summary>
    Private Sub txtAnlage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnlage.TextChanged
        If Not IsActivated Then Exit Sub
        If txtAnlage.Text.Trim.Length > 2 Then MyParent.SetControlWindow(txtAnlage)
    End Sub
    Private Sub txtGrenzwert_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrenzwert.TextChanged
        Try
            If Not IsActivated Then Exit Sub
            If txtGrenzwert.Text.Trim <> String.Empty Then
                MyParent.SetControlWindow(txtGrenzwert)
                ' Val stops at a comma, so "2,5" is stored as 2. A value of zero or less, or an
                ' emptied box, leaves the previous Grenzwert and the tolerance box state as they
                ' were.
                If Val(txtGrenzwert.Text.Trim) > 0 Then
                    Grenzwert = CType(Val(txtGrenzwert.Text.Trim), Single)
                    txtToleranz.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub txtGrenzwert_TextChanged", ex)
        End Try
    End Sub
    Private Sub txtToleranz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtToleranz.TextChanged
        Try
            If Not IsActivated Then Exit Sub
            If txtToleranz.Text.Trim <> String.Empty Then MyParent.SetControlWindow(txtToleranz)
            ' Toleranz is updated only for positive values. Clearing the box keeps the old value,
            ' which PrintPartSix still uses for the tolerance lines.
            If Val(txtToleranz.Text.Trim) > 0 Then Toleranz = CType(Val(txtToleranz.Text.Trim), Single)
        Catch ex As Exception
            WriteError("Sub txtToleranz_TextChanged", ex)
        End Try
    End Sub

End Class
