' Prints the parameter sheet for the enzymatic test selected on this form. The sheet is drawn as a
' single page by the PrintPage handler of PrintDocument1. The handler switches texts to the
' protocol language, lets MyParent draw the page header, and then lays out the sheet from the
' shared test row drTestDaten and the form's TestID and Formel values. The sheet holds the device
' and test details, the factor formula F, an absorbance-difference formula chosen by Formel, a
' concentration formula with its symbol legend, and a final amount formula. Every element is
' placed by hand with two running coordinates and fixed offsets, using fonts, brushes, pens and
' line heights (Zeile10, Zeile12) shared with the rest of the form. The page counter Seite must
' start at 0 so that the first call draws. After the Try block, the form language is restored
' whether drawing succeeded or failed.
Imports System.Math
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

#Region " Print Funktionen "
    ''' <summary>
    ''' Layout works on two running coordinates, xPos and yPos, in page units. Nearly every step
    ''' draws at the current point and then either advances xPos by the measured width of what it
    ''' drew or moves yPos by a fixed offset. Inserting, removing or resizing any drawn element
    ''' therefore shifts everything after it on the same line. Subscripts and fraction parts depend
    ''' on offset pairs that must stay balanced.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Testname is scratch text for every string drawn on the page: labels, values, formula
        ' pieces and subscripts. It is not limited to test names. Its value before each DrawString
        ' is whatever the previous assignment left.
        Dim Testname As String
        Dim ShortExt As String
        ' xPos and yPos are Double, but DrawString and DrawLine take Single coordinates. Text
        ' positions are therefore narrowed implicitly, and line ends are narrowed explicitly with
        ' CSng.
        Dim xPos As Double
        Dim yPos As Double
        ' Receives the header result from PreparePrintA. Only index 1, the vertical position below
        ' the header, actually drives the layout.
        Dim returnPos() As Double
        ' Five entries, indices 0 to 4, because VB array bounds are inclusive. They hold the
        ' alternating label and value columns of the three-column header rows.
        Dim Spalten(4) As Integer
        ' Three entries each, indices 0 to 2, holding V1 to V3 and M1 to M3. These feed the volume
        ' and molar-mass lines of the legend near the bottom.
        Dim ProbV(2) As Double
        Dim ProbM(2) As Double
        ' TestWert is reused for F_UP1, F_Down1, SV1 and eps in turn. Each use reads the column
        ' into it immediately before formatting, so its value depends on the most recent read.
        Dim TestWert As Double
        ' Anz holds the current fraction-bar width. It is an Integer, so every measured Single
        ' assigned to it is rounded, and bars can differ from the text width by up to half a unit.
        Dim Anz As Integer
        ' WFormel holds the rounded width of the localized "Menge = " label. It is used to
        ' position the last formula's denominator and trailing factor.
        Dim WFormel As Integer
        ' Name1Gesetzt tracks whether Name_1_EN has already been appended to the current legend
        ' value. It is used first for the volumes and then, after a reset, for the molar masses.
        Dim Name1Gesetzt As Boolean
        Dim Testnamen() As String
        ' Substanz is dimensioned only inside formula case 1. It holds the two subscript labels of
        ' that case's two lines.
        Dim Substanz() As String
        ' SV keeps the baseline at which a square bracket in formula case 2 was opened. The
        ' matching closing bracket is drawn with the same top and bottom.
        Dim SV As Double

        Try
            ' The document name and the page settings are assigned on every call of this handler,
            ' before anything is drawn.
            PrintDocument1.DocumentName = "Encymatic Test Parameter"


            ' All element positions below are absolute page coordinates, starting from the left
            ' edge at 60 and growing to the right. The layout therefore does not take its
            ' positions from these margin values.
            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            PrintDocument1.DefaultPageSettings.Margins.Right = 725
            PrintDocument1.DefaultPageSettings.Landscape = False
            ' Portrait orientation is set both on the document's default page settings and on the
            ' printer settings' default page settings.
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False
            ' Runs before any GetLangVal call below, so every localized label on the sheet comes
            ' out in the protocol language. The form language is restored after the Try block.
            MyParent.SetProtocolLanguage()

            ' myDown is the x start of a nested fraction in formula case 2. Its bar and
            ' denominator both start there.
            Dim myDown As Double = 0 'unterstreichung x-Pos.
            ' YDown holds a saved vertical start. It is used for the second F fraction, the nested
            ' fractions in formula case 2, and the second concentration fraction.
            Dim YDown As Double = 0

            ' Called with the page's event arguments once per call, before the column grid is set
            ' and before anything is drawn.
            InitializePrintRows(e, "Test")
            ' Both coordinates start at 0 on each call. On the drawing path they are replaced by
            ' the header's returned position.
            xPos = 0
            yPos = 0

            ' Fixed column grid in page units. Labels go at 60, Spalten(1) and Spalten(3), and
            ' their values at Spalten(0), Spalten(2) and Spalten(4). A label wider than its gap
            ' (for example 200 - 60 = 140 for the first column) runs into its value.
            Spalten(0) = 200
            Spalten(1) = 330
            Spalten(2) = 460
            Spalten(3) = 560
            Spalten(4) = 660

            ' Each value is converted implicitly to Double. A DBNull in V1 to V3 or M1 to M3
            ' throws before the header is drawn, and the Catch then leaves the page empty.
            ProbV(0) = drTestDaten("V1")
            ProbV(1) = drTestDaten("V2")
            ProbV(2) = drTestDaten("V3")
            ' The molar masses are printed only in the M line of the legend. The volumes read just
            ' above are printed only in the V line.
            ProbM(0) = drTestDaten("M1")
            ProbM(1) = drTestDaten("M2")
            ProbM(2) = drTestDaten("M3")

            ' Seite counts calls across the job and everything below draws only when it reaches 1
            ' on this call. It must therefore be 0 before printing starts; otherwise the page
            ' comes out blank apart from the settings above.
            Seite = Seite + 1

            If Seite = 1 Then

                ' Header
                If MyParent._Printer.UseGUID = True Then
                    ' Grid1 must hold at least one row whose first cell has a value. Otherwise
                    ' ToString on Nothing throws and the Catch ends the page.
                    returnPos = MyParent.PreparePrintA(PrintDocument1, e, "Print Enzymatic Measurment", Grid1.Rows(0).Cells(0).Value.ToString, 1, 1, "Test Information", True)
                Else
                    ' Without the GUID option, PreparePrintA is called with an empty string and
                    ' without the title and grid value. The returned position is then used in the
                    ' same way.
                    returnPos = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, 1, 1, "Test Information", True)
                End If


                ' Only the vertical start is used from the header. xPos is overwritten with the
                ' fixed left margin of 60 a few lines further on.
                xPos = returnPos(0)
                ' yPos now marks where the header ends, and every following row is stacked below
                ' it by fixed multiples of Zeile10 and Zeile12.
                yPos = returnPos(1)

                ' The localized test-name label is drawn before the colon. The test name itself
                ' comes from the test list's current text, not from drTestDaten.
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Testname")
                xPos = 60
                'Überschrift
                If TestID = 20 Or TestID = 25 Then
                    ' For TestIDs 20 and 25 the list text holds two names separated by '/'.
                    ' EnzymTestFaktor = 1 prints the first and any other value prints the second.
                    ' A text without '/' makes Testnamen(1) out of range, and the Catch stops the page.
                    Testnamen = lstTest.Text.Split("/")
                    If MyParent._Messungen.EnzymTestFaktor = 1 Then
                        e.Graphics.DrawString(Testname & " : " & Testnamen(0), Font16Bold, Pinsel, xPos, yPos)
                    Else
                        e.Graphics.DrawString(Testname & " : " & Testnamen(1), Font16Bold, Pinsel, xPos, yPos)
                    End If
                Else
                    ' For all TestIDs other than 20 and 25, the list text is printed exactly as
                    ' shown in the list, including any '/' it contains.
                    e.Graphics.DrawString(Testname & " : " & lstTest.Text, Font16Bold, Pinsel, xPos, yPos)
                End If

                ' The title uses the 16-point bold font. The gap below it is two 12-point line
                ' heights, which is larger than the 1.5 × Zeile10 steps between the detail rows.
                yPos = yPos + Zeile12 * 2



                'Geräteparameter
                Testname = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " :"
                ' The device-parameter caption uses a text from another form's language entries.
                ' The device serial number is printed in the value column of the same row.
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                xPos = Spalten(0)
                ' Values in the first row and the operator row start with a space, so they sit
                ' slightly right of the column edge compared with the later values.
                Testname = " " & MyParent._Geraet.Seriennummer
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                yPos = yPos + Zeile10 * 1.5
                xPos = 60
                Testname = MyParent._lang.GetLangVal("General", "Operator") & " : "
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(0)
                ' The operator is the user name held by MyParent at print time. If that name is
                ' empty, the row shows only its label.
                Testname = " " & MyParent._MN_User.User_Name
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                ' The order-number label goes to the second label column of the operator row. Its
                ' value is the raw text of column 3.
                xPos = Spalten(1)
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Bestellnummer") & " :"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(2)
                ' drTestDaten is read here by column position (3, 6, 7, 8 to 13), not by name.
                ' Reordering the table's columns silently changes which values appear in the
                ' header.
                Testname = drTestDaten(3).ToString
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                yPos = yPos + Zeile10 * 1.5
                xPos = 60
                Testname = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : "
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(0)
                ' The wavelength is printed as the column's plain text with " [nm]" appended. It
                ' gets no numeric formatting, so any stored decimals appear as stored.
                Testname = drTestDaten(7).ToString & " [nm]"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                xPos = Spalten(1)
                Testname = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : "
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(2)
                ' Column 6 is printed with " [mm]" in the header. The path length in the legend
                ' further down does not use it.
                Testname = drTestDaten(6).ToString & " [mm]"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)


                yPos = yPos + Zeile10 * 1.5
                xPos = 60
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Zeit") & "1 :"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(0)
                ' Time 1 is always printed, even when it is zero or empty, because only times 2
                ' and 3 are checked before drawing.
                Testname = drTestDaten(11).ToString & " [min]"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                ' Time 2 and time 3 appear only when nonzero, and time 3 keeps its own columns 3/4
                ' either way. A zero time 2 leaves a gap instead of shifting time 3 left. A DBNull
                ' here throws in CDbl.
                If CDbl(drTestDaten(12)) <> 0 Then
                    xPos = Spalten(1)
                    Testname = MyParent._lang.GetLangVal("frmEnzyme", "Zeit") & "2 :"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                    xPos = Spalten(2)
                    Testname = drTestDaten(12).ToString & " [min]"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                End If

                If CDbl(drTestDaten(13)) <> 0 Then
                    xPos = Spalten(3)
                    Testname = MyParent._lang.GetLangVal("frmEnzyme", "Zeit") & "3 :"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                    xPos = Spalten(4)
                    Testname = drTestDaten(13).ToString & " [min]"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                End If

                ' Draws the text assigned last at the current position a second time, on top of
                ' itself. This is time 3's value when time 3 is nonzero, otherwise time 2's,
                ' otherwise time 1's.
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                ' This starts the factor row. It uses the same three label and value column pairs
                ' as the time row.
                yPos = yPos + Zeile10 * 1.5

                Dim Faktor As Double = 0
                xPos = 60
                Testname = "F1 :"
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                xPos = Spalten(0)
                ' Column 8 is converted implicitly to Double, so a DBNull here throws and ends the
                ' page through the Catch block.
                Faktor = drTestDaten(8)
                ' The stored factor is printed multiplied by 10, with one to any number of integer
                ' digits and two to four decimals. For example 0.1234 prints as "1.234" and 0.05
                ' prints as "0.50". F1 is always printed, even when zero; F2 and F3 only when
                ' nonzero.
                Testname = Format(10 * Faktor, "#0.00##")
                e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)

                ' F2 and F3 use the same test and formatting as F1, but only when the stored
                ' factor is nonzero. A zero F2 leaves its columns empty while F3 keeps columns 3
                ' and 4.
                If CDbl(drTestDaten(9)) <> 0 Then
                    xPos = Spalten(1)
                    Testname = "F2 :"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                    xPos = Spalten(2)
                    Faktor = drTestDaten(9)
                    Testname = Format(10 * Faktor, "#0.00##")
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                End If

                If CDbl(drTestDaten(10)) <> 0 Then
                    xPos = Spalten(3)
                    Testname = "F3 :"
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                    xPos = Spalten(4)
                    Faktor = drTestDaten(10)
                    Testname = Format(10 * Faktor, "#0.00##")
                    e.Graphics.DrawString(Testname, Font10, Pinsel, xPos, yPos)
                End If

                ' The four-line gap leaves room for the numerator, which is drawn 20 units above
                ' the F label's baseline.
                yPos = yPos + Zeile12 * 4


                Anz = 0

                TestWert = drTestDaten("F_Down1")
                ' YDown keeps the top of the F formula so the second fraction for TestIDs 18 and 5
                ' starts at the same height.
                YDown = yPos
                ' TestWert now holds F_UP1. It is appended to the numerator only when nonzero.
                TestWert = drTestDaten("F_UP1")

                xPos = 60
                Testname = "F ="
                ' TestIDs 18 and 5 label the first fraction "F1", because a second fraction, "F2"
                ' or "F2,3", follows on the same row.
                If TestID = 18 Or TestID = 5 Then
                    Testname = "F1 ="
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                ' Fraction layout relative to the label baseline Y: the bar sits at Y + 10, the
                ' numerator at Y - 10 (bar - 20) and the denominator at Y + 15 (numerator + 25).
                ' Keep the +10/-20/+25 steps together or the parts drift apart.
                yPos = yPos + 10

                ' The fraction starts 10 units to the right of the measured label, so a longer
                ' localized or renamed label pushes the whole fraction right.
                xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)

                ' Bar width is the plain denominator text plus 10. Anz is Integer, so the measured
                ' Single width is rounded on assignment.
                Anz = e.Graphics.MeasureString("d  x  v  x  1000", Font12Bold).Width + 10

                If CDbl(drTestDaten("F_Down1")) <> 0 Then
                    ' Only the digits of F_Down1 are added to the bar width, rounded with format
                    ' "0". For example 12.6 adds the width of "13". The "  x " prefix appended at
                    ' 235 is not counted.
                    Anz = Anz + CInt(e.Graphics.MeasureString((Format(CDbl(drTestDaten("F_Down1")), "0")), Font12Bold).Width)
                End If

                ' The bar runs from the fraction start to start + Anz, 10 units below the label
                ' baseline, drawn with blackPen2.
                e.Graphics.DrawLine(blackPen2, CSng(xPos), CSng(yPos), CSng(xPos + Anz), CSng(yPos))

                ' The numerator baseline is 20 units above the bar, so it sits 10 units above the
                ' label's baseline.
                yPos = yPos - 20

                ' The numerator always shows "V x M". A nonzero F_UP1 adds a third factor
                ' formatted with three decimals.
                Testname = "   V  x  M"
                If TestWert <> 0 Then
                    ' F_UP1 is shown with exactly three decimals in this formula (2.5 prints as
                    ' "2.500"). The concentration formula below uses "#0.0##" for the same value
                    ' (2.5 prints as "2.5").
                    Testname = Testname & "  x  " & Format(TestWert, "#0.000")
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                ' The denominator baseline is 25 below the numerator, which puts it 5 units below
                ' the bar.
                yPos = yPos + 25

                Testname = " d  x  v  x  1000"
                ' F_Down1 is read again at this point, separately from the read that sized the
                ' bar.
                TestWert = drTestDaten("F_Down1")
                If TestWert <> 0 Then
                    ' Any nonzero value is appended, including negative ones. For example, -2 adds
                    ' "  x -2", while the bar above is widened only by the width of the digits
                    ' "-2".
                    Testname = Testname & "  x " & Format(TestWert, "0")
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                'für Triglyceride und Cholesterol GOD-Pap
                If TestID = 18 Or TestID = 5 Then

                    ' The second fraction starts 250 units right of the first fraction's start and
                    ' uses a fixed 140-unit bar. It never shows the F_UP1 or F_Down1 terms.
                    xPos = xPos + 250
                    ' The second fraction starts at the same saved top as the first, so both
                    ' labels share a baseline.
                    yPos = YDown
                    Anz = 140
                    Testname = "F2 ="

                    ' TestID 5 gets the label "F2,3"; TestID 18 keeps "F2".
                    If TestID = 5 Then
                        Testname = "F2,3 ="
                    End If
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    yPos = yPos + 10

                    xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)

                    e.Graphics.DrawLine(blackPen2, CSng(xPos), CSng(yPos), CSng(xPos + Anz), CSng(yPos))
                    yPos = yPos - 20

                    Testname = "   V  x  M"
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                    yPos = yPos + 25
                    ' Unlike the first fraction, the second fraction's denominator is indented 10
                    ' units more than its numerator.
                    xPos = xPos + 10
                    Testname = " d  x  v  x  1000"

                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                End If

                ' The formula block for Formel starts 60 units below the denominator baseline.
                yPos = yPos + 60

                xPos = 60
                ' ShortExt is the localized extinction abbreviation. It serves as the reading
                ' symbol in every formula line and as the first legend entry.
                ShortExt = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

                ' Formel selects the absorbance-difference line(s). A value outside 0 to 6 draws
                ' nothing here, and the legend below follows directly.
                Select Case Formel

                    ' Sample difference of readings 2 and 1, minus the same difference for the
                    ' blank.
                    Case 0 'D-Glucose
                        ' Formula 0 is one line: the sample bracket minus the blank bracket, each
                        ' bracket being reading 2 minus reading 1.
                        xPos = 60
                        Testname = "D"
                        ' The leading "D" is drawn in the Greek bold font, while the advance after
                        ' it is measured in the normal bold font, so the gap follows that font's
                        ' width for "D".
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        ' Every subscript below uses the same pattern. Move down 10, draw in
                        ' Font8, advance by its width, then move back up 10. Each +10 needs its
                        ' -10, or every later part of the line sits 10 units too low. The Greek
                        ' letter is measured with Font12Bold, not with the Greek font it is drawn
                        ' in.
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt & "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The localized sample abbreviation is a subscript after the first closing
                        ' bracket. It marks that bracket as the sample difference.
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The blank subscript closes the line. After the following step the y
                        ' position is back on the line's baseline.
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10

                    Case 1 'D-FRucose/L-Lactat
                        ' TestID 3 labels the two results "D-Glu"/"D-FRu"; every other TestID
                        ' under this formula gets "D-Lac"/"L-Lac".
                        ReDim Substanz(1)
                        ' Only TestID 3 gets the glucose/fructose labels; any other TestID using
                        ' formula 1 gets the lactate labels.
                        If TestID = 3 Then
                            Substanz(0) = "D-Glu"
                            Substanz(1) = "D-FRu"
                        Else
                            Substanz(0) = "D-Lac"
                            Substanz(1) = "L-Lac"
                        End If


                        xPos = 60
                        ' The first line is pushed down by Zeile10 * 2 before drawing.
                        yPos = yPos + Zeile10 * 2
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' Substanz(0) is a subscript to the symbol on the left-hand side. It names
                        ' which result the first line yields.
                        Testname = Substanz(0)
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        ' The blank bracket on the first line uses readings 2 minus 1, the same as
                        ' the sample bracket.
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        ' This leaves the subscript offset and places the second line Zeile12 * 2
                        ' above the first line's baseline. The first line's baseline was itself
                        ' lowered by Zeile10 * 2 at 341.
                        yPos = yPos - (10 + Zeile12 * 2)
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The second line's left-hand subscript is Substanz(1). Its brackets use
                        ' readings 3 minus 2 instead of 2 minus 1.
                        Testname = Substanz(1)
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "3"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        ' The blank bracket on the second line also uses readings 3 minus 2,
                        ' matching its sample bracket.
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "3"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        ' Moves below both lines: Zeile10 * 4 from the second line's baseline.
                        yPos = yPos + Zeile10 * 4

                    ' Each bracket holds reading 2 minus reading 0, less the square of (reading 1
                    ' minus reading 0) divided by (reading 2 minus reading 0). The first bracket
                    ' is for the sample (ProbeKurz) and the second for the blank (LeerKurz); the
                    ' blank bracket is subtracted.
                    Case 2 'NADPH
                        ' Formula 2 draws two large square brackets, one for the sample and one
                        ' for the blank, joined by a minus. Each holds a difference followed by a
                        ' fraction whose numerator is a squared difference.
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt & " =  "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        ' A 5-unit gap separates the "=" text from the opening bracket line, and
                        ' another 5 units separate the bracket line from the first character
                        ' inside it.
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 5)

                        ' The opening bracket is drawn as three lines: a vertical from 30 above to
                        ' 50 below the baseline, with 15-unit serifs. SV keeps the baseline so the
                        ' closing bracket spans the same height.
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos), CSng(yPos + 50))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos + 15), CSng(yPos - 30))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos + 50), CSng(xPos + 15), CSng(yPos + 50))

                        ' Saved before any subscript moves yPos, so SV is the exact baseline of
                        ' this bracket's row.
                        SV = yPos

                        xPos = xPos + 5
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = " - " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The sample subscript after the first closing parenthesis uses the short
                        ' localized form, not the "Probe" text of the other formulas.
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "ProbeKurz")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = " - "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        ' The extra 10 units after " - " leave room before the nested fraction,
                        ' whose start is recorded next.
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)
                        ' myDown and YDown mark where the fraction starts. The numerator is drawn
                        ' 20 above, the bar at YDown + 10 and the denominator at YDown + 20, all
                        ' starting at myDown.
                        myDown = xPos
                        YDown = yPos
                        yPos = yPos - 20
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        ' The -4 here and the +4 after the next string cancel out. Only the " - "
                        ' text moves 4 units closer to the subscript, and the following ")" lands
                        ' where it would without them.
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font8).Width - 4)
                        yPos = yPos - 10
                        Testname = " - " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 4)
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "ProbeKurz")
                        ' xPos is not advanced past this subscript, so the "2" drawn 20 above
                        ' lands over it as the square mark. The bar at 537 ends after the mark's
                        ' width, not after the subscript's.
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        yPos = yPos - 20
                        Testname = "2"
                        ' The superscript "2" is drawn 10 units above the baseline, using the same
                        ' Font8 as the subscripts. Only its width advances xPos, so the bar ends
                        ' just after it.
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width

                        yPos = YDown
                        ' The nested bar is drawn 10 units below the saved baseline, from the
                        ' recorded start to the end of the squared numerator. A wider numerator
                        ' therefore gives a longer bar.
                        e.Graphics.DrawLine(blackPen3, CSng(myDown), CSng(yPos + 10), CSng(xPos), CSng(yPos + 10))

                        ' The denominator baseline is 20 units below the saved baseline, 10 below
                        ' the bar. This is a tighter layout than the 25-unit step used by the F
                        ' and c fractions.
                        yPos = yPos + 20
                        xPos = myDown
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = " - " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "ProbeKurz")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        ' After the denominator the x position moves 10 more units. The closing
                        ' bracket is placed there, so the bracket sits right of whichever part of
                        ' the fraction was drawn last, which is the denominator.
                        xPos = xPos + 10
                        ' Returns to the saved baseline so the closing bracket matches the opening
                        ' one in height.
                        yPos = SV
                        ' The closing bracket mirrors the opening one: the same vertical span from
                        ' 30 above to 50 below SV, with serifs pointing left.
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos), CSng(yPos + 50))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos - 15), CSng(yPos - 30))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos + 50), CSng(xPos - 15), CSng(yPos + 50))
                        xPos = xPos + 10
                        Testname = " - "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        xPos = xPos + 10
                        ' The blank bracket opens 10 units after the minus between the brackets,
                        ' with the same height and right-pointing serifs as the sample bracket.
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos), CSng(yPos + 50))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos + 15), CSng(yPos - 30))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos + 50), CSng(xPos + 15), CSng(yPos + 50))
                        ' SV is reassigned to the same baseline, because yPos was already reset to
                        ' the first SV before this bracket.
                        SV = yPos
                        xPos = xPos + 5
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font8).Width - 4)
                        yPos = yPos - 10
                        Testname = " - " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 4)
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' From here on, every subscript inside the second bracket uses the short
                        ' localized blank label.
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerKurz")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = " - "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)
                        myDown = xPos
                        YDown = yPos
                        yPos = yPos - 20
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = " - " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        ' In the blank numerator the step after " - " adds 10 units with no
                        ' matching reduction before it. Its "0" subscript and closing parenthesis
                        ' therefore sit farther right than in the sample numerator.
                        xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerKurz")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        ' As in the sample fraction, xPos stays at the start of the blank
                        ' subscript, so the square mark is drawn directly above it.
                        yPos = yPos - 20
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = YDown
                        e.Graphics.DrawLine(blackPen3, CSng(myDown), CSng(yPos + 10), CSng(xPos), CSng(yPos + 10))
                        yPos = yPos + 20
                        xPos = myDown
                        Testname = "(" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        ' The blank denominator uses two-space padding around the minus. It is
                        ' drawn slightly wider than the sample denominator.
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "0"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerKurz")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        xPos = xPos + 10
                        yPos = SV
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos), CSng(yPos + 50))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos - 30), CSng(xPos - 15), CSng(yPos - 30))
                        e.Graphics.DrawLine(blackPen3, CSng(xPos), CSng(yPos + 50), CSng(xPos - 15), CSng(yPos + 50))

                        ' Clears the brackets, which reach 50 units below the baseline.
                        yPos = yPos + Zeile10 * 2

                    ' Sample difference of readings 1 and 2, minus twice the blank difference of
                    ' readings 2 and 3.
                    Case 3 'Sucrose/D-Xylose
                        ' Formula 3 has the same bracket-and-subscript shape as formulas 0 and 4.
                        ' It differs in the reading numbers and in the factor 2 before the blank
                        ' bracket.
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt & " =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        ' The factor 2 is part of the same text as the opening bracket. Changing
                        ' it only changes this printed text; nothing else on the sheet depends on
                        ' it.
                        Testname = "  -  2  x  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "3"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10

                    ' Same shape as formula 0 but with readings 1 minus 2 for both sample and
                    ' blank.
                    Case 4 'L-Carnitine
                        ' Formula 4 reverses the order used by formula 0: reading 1 minus reading
                        ' 2, in both the sample and the blank bracket.
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt & " =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10

                    ' Single readings only: sample minus blank, no differences.
                    Case 5 'Oxalate
                        ' Formula 5 has no brackets. The sample reading carries the "Probe"
                        ' subscript, the blank reading carries the blank subscript, and they are
                        ' joined by a single minus.
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt & "  =  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10

                    ' Four lines, each Zeile12 * 2 below the previous. The total uses readings 2
                    ' minus 1 labelled "Sac". D-Glu uses readings 2 minus 1 and D-Fru uses
                    ' readings 3 minus 2, both labelled "Glu". The last line is the total minus
                    ' D-Glu.
                    Case 6 'Tot.Tri
                        ' The first line of formula 6 defines the total. Its left-hand subscript
                        ' is the literal "Tot" and is not localized.
                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "Tot"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' Each subscript on this line combines the localized sample or blank text
                        ' with the fixed suffix ", Sac".
                        Testname = MyParent._lang.GetLangVal("General", "Probe") & ", Sac"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & ", Sac"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width

                        ' Undoes the subscript offset and moves to the next line in one step.
                        yPos = yPos - 10 + Zeile12 * 2

                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The D-Glu line repeats the readings of the total line (2 minus 1). It
                        ' differs only in its left-hand subscript and the ", Glu" suffixes.
                        Testname = "D-Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe") & ", Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "1"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & ", Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width


                        ' Same step as after the first line: remove the subscript offset, then
                        ' move down by two 12-point line heights.
                        yPos = yPos - 10 + Zeile12 * 2

                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The D-Fru line uses readings 3 minus 2. Its subscripts keep the ", Glu"
                        ' suffix rather than a fructose label.
                        Testname = "D-Fru"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "3"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = MyParent._lang.GetLangVal("General", "Probe") & ", Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  (" & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "3"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  " & ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "2"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = ")"
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10

                        Testname = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & ", Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        ' This moves down to the fourth line, which is built only from the symbols
                        ' of the lines above and has no readings.
                        yPos = yPos - 10 + Zeile12 * 2

                        xPos = 60
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        ' The left-hand subscript "Sac" names the result as the total minus D-Glu.
                        Testname = "Sac"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  =  "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        ' Inside this line the Greek "D" is measured with the Greek font itself,
                        ' unlike the leading "D" of each line, which is measured with Font12Bold.
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12BoldGreek).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "Tot"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font8).Width
                        yPos = yPos - 10
                        Testname = "  -  "
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        Testname = "D"
                        e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12BoldGreek).Width
                        Testname = ShortExt
                        e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                        xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                        yPos = yPos + 10
                        Testname = "D-Glu"
                        e.Graphics.DrawString(Testname, Font8, Pinsel, xPos, yPos)
                        ' Ends on the baseline, so the legend spacing below is the same as after
                        ' the other formulas.
                        yPos = yPos - 10


                End Select

                ' The legend starts two 10-point line heights below the formula's last baseline.
                ' The formula cases end on their baseline except formulas 1 and 2, which add their
                ' own extra spacing first.
                yPos = yPos + Zeile10 * 2

                xPos = 60
                ' The legend uses the smaller Font9, with the symbol, the "=" and the description
                ' placed at fixed 18-unit steps from the left margin.
                e.Graphics.DrawString(ShortExt, Font9, Pinsel, xPos, yPos)
                ' Symbol, "=" and text sit in fixed 18-unit steps. A localized extinction label
                ' wider than 18 units overlaps the "=".
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("General", "Extinktion")
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                ' A 60-unit gap leaves room for the concentration numerator, which is drawn 10
                ' units above the label baseline.
                yPos = yPos + 60

                TestWert = drTestDaten("F_Down1")
                ' Saved so that the second concentration fraction for TestIDs 18 and 5 starts at
                ' the same height as the first.
                YDown = yPos

                ' f2 is extra spacing that is added after both the "c" label and the "=". It
                ' starts at 0, so plain "c" uses the basic 18-unit steps.
                Dim f2 As Double = 0

                ' TestWert now holds F_UP1 for the numerator. It is formatted with up to three
                ' decimals, without the trailing zeros that the F formula prints.
                TestWert = drTestDaten("F_UP1")

                xPos = 60
                Testname = "c"
                ' The labels "c1", and "c2"/"c2,3" further down, are wider than "c". f2 widens
                ' both gaps after them: 6 units, or 15 for "c2,3".
                If TestID = 18 Or TestID = 5 Then
                    Testname = "c1"
                    f2 = 6
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                xPos = xPos + 18 + f2
                Testname = "="
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                xPos = xPos + 18 + f2

                ' The bar sits 10 units below the label baseline, in the same way as in the F
                ' formula.
                yPos = yPos + 10

                ' The bar's base width is the measured denominator text without any F_Down1 term,
                ' plus 10 units.
                Anz = e.Graphics.MeasureString("e  x  d  x  v  x  1000", Font12Bold).Width + 10
                ' Only a positive F_Down1 widens this bar, whereas the denominator text at 1087
                ' appends any nonzero value. Its rounded digits plus 10 units are added.
                If CDbl(drTestDaten("F_Down1")) > 0 Then
                    Anz = Anz + CInt(e.Graphics.MeasureString((Format(CDbl(drTestDaten("F_Down1")), "0")), Font12Bold).Width + 10)
                End If

                ' The bar uses blackPen2, like the F fraction. Formula 2 uses blackPen3 for its
                ' brackets and nested bars.
                e.Graphics.DrawLine(blackPen2, CSng(xPos), CSng(yPos), CSng(xPos + Anz), CSng(yPos))

                yPos = yPos - 20

                Testname = "   V  x  M"
                If TestWert <> 0 Then
                    Testname = Testname & "  x  " & Format(TestWert, "#0.0##")
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                yPos = yPos + 25
                ' The denominator starts 5 units to the right of the bar's left end. The next
                ' 5-unit step leaves room for the Greek letter before the rest of the text.
                xPos = xPos + 5

                Testname = "e"
                ' The Greek letter is drawn one unit above the rest of the denominator. The text
                ' after it starts only 5 units further right.
                e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos - 1)
                xPos = xPos + 5
                Testname = "  x  d  x  v  x  1000"
                TestWert = drTestDaten("F_Down1")
                If TestWert <> 0 Then
                    ' Any nonzero F_Down1 is appended here, rounded to an integer, including
                    ' negative values, which do not widen the bar.
                    Testname = Testname & "  x " & Format(TestWert, "0")
                End If
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                ' Back to the label baseline, so " x ΔE" lines up with "c =".
                yPos = yPos - 15

                ' xPos is 10 past the bar start here (the +5 and +5 above), so " x " begins 10
                ' units after the bar's end.
                xPos = xPos + Anz
                Testname = " x "
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                Testname = "D"
                e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                ' The advance past the Greek "D" uses the Greek font's own width before "E [g/L]"
                ' is drawn.
                xPos = xPos + e.Graphics.MeasureString(Testname, Font12BoldGreek).Width
                Testname = "E [g/L]"
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                If TestID = 18 Or TestID = 5 Then 'für Triglyceride und Cholesterol GOD-Pap

                    ' xPos still points at the start of "E [g/L]", so this 70-unit step must also
                    ' cover that text's width.
                    xPos = xPos + 70
                    yPos = YDown
                    ' The second label defaults to "c2" with 6 units of extra spacing. Only TestID
                    ' 5 changes it.
                    Testname = "c2"
                    f2 = 6
                    If TestID = 5 Then
                        ' TestID 5 gets "c2,3" with wider spacing; TestID 18 keeps "c2".
                        Testname = "c2,3"
                        f2 = 15
                    End If

                    Anz = 160
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    xPos = xPos + 18 + f2
                    Testname = "="
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    xPos = xPos + 18 + f2

                    yPos = yPos + 10

                    ' The second bar is always the plain measured denominator width plus 10,
                    ' because this fraction never shows F_UP1 or F_Down1 terms.
                    Anz = e.Graphics.MeasureString("e  x  d  x  v  x  1000", Font12Bold).Width + 10
                    e.Graphics.DrawLine(blackPen2, CSng(xPos), CSng(yPos), CSng(xPos + Anz), CSng(yPos))
                    yPos = yPos - 20

                    Testname = "   V  x  M"

                    ' The second numerator is always exactly "V x M", regardless of F_UP1.
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    yPos = yPos + 25
                    xPos = xPos + 5
                    Testname = "e"

                    e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos - 1)
                    xPos = xPos + 5
                    Testname = "  x  d  x  v  x  1000"
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    yPos = yPos - 15
                    ' As in the first formula, xPos is 10 past the bar start at this point, so " x
                    ' " starts 10 units after the bar's end.
                    xPos = xPos + Anz
                    Testname = " x "
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                    xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                    Testname = "D"
                    e.Graphics.DrawString(Testname, Font12BoldGreek, Pinsel, xPos, yPos)
                    ' Here the Greek "D" is advanced by its Font12Bold width, not by the Greek
                    ' font width used in the first concentration formula.
                    xPos = xPos + e.Graphics.MeasureString(Testname, Font12Bold).Width
                    Testname = "E [g/L]"
                    e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                End If

                ' The symbol legend starts 50 units below the concentration row's baseline.
                yPos = yPos + 50

                xPos = 60
                ' Cleared before the volume line. It is set only if V2 is nonzero.
                Name1Gesetzt = False
                Testname = "V"
                ' Each legend row shows a symbol, "=", a localized description with its unit, and
                ' a value at the fixed column 350.
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Testvolumen") & " [ml]"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)

                ' All legend values share a fixed column at 350, regardless of the localized
                ' description widths to their left.
                xPos = 350
                ' The first volume is always printed, bare if no second or third volume is set.
                ' When a later volume is nonzero, the first gets Name_1_EN, and V2/V3 get
                ' Name_2_EN/Name_3_EN. For example V1 = 2.5, V2 = 0, V3 = 3 prints "2.5 (Name_1) ,
                ' 3.0 (Name_3)".
                Testname = Format(ProbV(0), "#0.0##")

                ' With V2 nonzero, the first two volumes are each followed by their bracketed
                ' name. For example, V1 = 2.5 and V2 = 0.1 give "2.5 (Name_1) , 0.1 (Name_2)".
                If ProbV(1) <> 0 Then
                    Testname = Testname & " (" & drTestDaten("Name_1_EN").ToString & ") , "
                    Testname = Testname & Format(ProbV(1), "#0.0##") & " (" & drTestDaten("Name_2_EN").ToString & ")"
                    ' Name1Gesetzt records that Name_1_EN is already attached, so a nonzero V3 does not add
                    ' it a second time.
                    Name1Gesetzt = True
                End If

                ' A nonzero V3 is appended with Name_3_EN. If V2 was zero, Name_1_EN is first
                ' attached to V1 so that every listed value has its name.
                If ProbV(2) <> 0 Then
                    If Name1Gesetzt = True Then
                        Testname = Testname & " , " & Format(ProbV(2), "#0.0##")
                        Testname = Testname & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    Else
                        Testname = Testname & " (" & drTestDaten("Name_1_EN").ToString & ") , "
                        Testname = Testname & Format(ProbV(2), "#0.0##") & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    End If
                End If

                ' Must be reset before the molar-mass list. Otherwise a set Name1Gesetzt from the volumes
                ' would leave M1 without its name when only M3 is nonzero.
                Name1Gesetzt = False
                ' The whole volume list is drawn as one string from column 350. A long list of
                ' values and names can therefore run past the right edge of the page.
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                ' Legend rows are 1.1 × Zeile10 apart, tighter than the 1.5 × Zeile10 spacing of
                ' the header rows.
                yPos = yPos + Zeile10 * 1.1

                xPos = 60
                ' A DBNull in SV1 throws on this implicit conversion and ends the page.
                TestWert = drTestDaten("SV1")
                Testname = "v"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Probevolumen") & " [ml]"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)

                xPos = 350
                ' The sample volume uses the same format as the test volume, one to three
                ' decimals. For example, 0.1 prints as "0.1" and 0.02 as "0.02".
                Testname = Format(TestWert, "#0.0##")
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                yPos = yPos + Zeile10 * 1.1

                xPos = 60
                Testname = "M"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Molgewicht") & " [g/mol]"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = 350
                ' M1 prints with one to three decimals, for example 180.16 as "180.16". It is
                ' followed by names and further masses under the volume rule.
                Testname = Format(ProbM(0), "#0.0##")
                ' Same naming rule as for the volumes: names appear only when M2 or M3 is nonzero.
                If ProbM(1) <> 0 Then
                    Testname = Testname & " (" & drTestDaten("Name_1_EN").ToString & ") , "
                    Testname = Testname & Format(ProbM(1), "#0.0##") & " (" & drTestDaten("Name_2_EN").ToString & ")"
                    Name1Gesetzt = True
                End If

                If ProbM(2) <> 0 Then
                    If Name1Gesetzt = True Then
                        Testname = Testname & " , " & Format(ProbM(2), "#0.0##")
                        Testname = Testname & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    Else
                        Testname = Testname & " (" & drTestDaten("Name_1_EN").ToString & ") , "
                        Testname = Testname & Format(ProbM(2), "#0.0##") & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    End If
                End If
                ' Like the volume list, the molar-mass list is a single string starting at column
                ' 350.
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                yPos = yPos + Zeile10 * 1.1

                xPos = 60
                Testname = "d"
                ' The path-length row uses the same symbol, "=" and description layout as the rows
                ' above it.
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Schichtdicke") & " [cm]"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = 350
                ' d always prints as 1.0 [cm] here. The path length read from column 6 appears
                ' only in the header, in mm.
                Testname = Format(1, "#0.0##")
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                yPos = yPos + Zeile10 * 1.1

                ' eps is converted implicitly to Double, so a DBNull here throws and ends the page
                ' with the last rows missing.
                TestWert = drTestDaten("eps")
                xPos = 60
                Testname = "e"
                e.Graphics.DrawString(Testname, Font9Greek, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = "="
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = xPos + 18
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Extkoeff") & " [L / (mmol x cm)]"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)
                xPos = 350
                ' eps is shown with one to four decimals (6.3 prints as "6.3", 18 as "18.0").
                ' Column E follows unformatted in brackets.
                Testname = Format(TestWert, "#0.0###")
                ' Column E is appended as text. A DBNull there yields an empty string, so the
                ' value is followed by " ()".
                Testname = Testname & " (" & drTestDaten("E").ToString & ")"
                e.Graphics.DrawString(Testname, Font9, Pinsel, xPos, yPos)

                ' The amount formula starts 60 units below the extinction coefficient row.
                yPos = yPos + 60

                Anz = CInt(e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") & " [g/L]", Font12Bold).Width)
                ' WFormel is the width of the "Menge = " label. It lets the denominator and the
                ' trailing factor below be placed without re-measuring.
                WFormel = CInt(e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmEnzyme", "Menge") & " = ", Font12Bold).Width)

                xPos = 60
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Menge") & " = "
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                ' This gives the same label, bar, numerator and denominator geometry as the c
                ' fraction: the bar is 10 below the label baseline.
                yPos = yPos + 10

                ' The bar starts 10 units after the measured label. This is the same point that is
                ' recomputed later from WFormel, up to the rounding of that Integer.
                xPos = xPos + (e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") & " [g/L]"

                ' Bar width is the weighed-amount text plus 10.
                Anz = CInt(e.Graphics.MeasureString(Testname, Font12Bold).Width + 10)
                e.Graphics.DrawLine(blackPen2, CSng(xPos), CSng(yPos), CSng(xPos + Anz), CSng(yPos))
                ' The numerator row is 20 above the bar, and the text is then drawn a further 5
                ' units higher.
                yPos = yPos - 20
                ' The numerator is indented 30 units from the bar start and drawn 5 units higher
                ' than the other numerators.
                xPos = xPos + 30
                Testname = "c [g/L]"
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos - 5)

                ' The denominator baseline ends up 5 units below the bar, as in the other
                ' fractions.
                yPos = yPos + 25

                ' Recomputes the bar start (60 + label width + 10) so the denominator begins under
                ' the bar's left end.
                xPos = 60 + WFormel + 10
                Testname = MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") & " [g/L]"

                ' The weighed-amount text is both the denominator and the measure of the bar
                ' width, so the bar always spans exactly its width plus 10.
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)
                ' This returns to the label baseline, so the trailing factor lines up with "Menge
                ' =".
                yPos = yPos - 15

                ' Places the factor 5 units past the bar's right end. The bar ends at 60 + WFormel
                ' + 10 + Anz, and this is 60 + WFormel + Anz + 15.
                xPos = 60 + Anz + 15 + WFormel
                Testname = " x 100 [g/100 g]"
                ' The trailing factor is a fixed text. No value from drTestDaten enters the amount
                ' formula.
                e.Graphics.DrawString(Testname, Font12Bold, Pinsel, xPos, yPos)

                ' The sheet is always a single page.
                e.HasMorePages = False

            End If

        Catch ex As Exception
            ' Exceptions are logged and not rethrown. The page keeps whatever was drawn before the
            ' failure, and no further page is requested.
            WriteError("Sub PrintDocument1_PrintPage", ex)
        Finally
            ' The local arrays are released in Finally, so this runs both after a completed page
            ' and after a logged exception. The same three assignments are made twice in a row.
            Spalten = Nothing
            ProbV = Nothing
            ProbM = Nothing
            Spalten = Nothing
            ProbV = Nothing
            ProbM = Nothing
        End Try

        ' This sits after the Try block, so the form language set back here also runs after a
        ' caught exception. It pairs with SetProtocolLanguage at the top, which switches the texts
        ' to the protocol language for printing.
        MyParent.SetFormLanguage()

    End Sub

#End Region

End Class
