' Prints a one-page sheet of parameters for the enzymatic test selected on the form. A header
' comes from MyParent.PreparePrintA. Below it go the test settings, read from the data row
' drTestDaten and from the form fields df1, df2 and TestID. Then come drawn formulas, with
' fraction bars and subscripts, whose layout depends on TestID, followed by legends listing
' volumes, molar masses, path length and the extinction coefficient. The handler shares page state
' with the form through Seite and AnzahlSeiten, and uses the form's fonts, Pinsel, blackPen2 and
' the line heights Zeile10 and Zeile12. Page content is drawn between MyParent.SetProtocolLanguage
' and MyParent.SetFormLanguage.
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles each PrintPage event of PrintDocument2. It draws content only on the call that
    ''' brings Seite to 1, so Seite must be 0 when a print run starts. Every other call draws
    ''' nothing and leaves HasMorePages at its default of False.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' xTextposition and yTextposition act as the drawing cursor. Each DrawString below uses
        ' them, and they are moved before or after each piece of text.
        Dim xTextposition As Double
        Dim yTextposition As Double
        ' YDown stores the top of a formula block, so a second formula can start at the same
        ' height as the first.
        Dim YDown As Double
        Dim Zeile As String

        'Kopfdaten inc. Logo
        Dim startleft(4) As Integer
        ' These hold the three pipetting volumes from columns V1 to V3 and the three molar masses
        ' from columns M1 to M3. A zero in index 1 or 2 means that entry is left off the printed
        ' lists.
        Dim Vpipette(2) As Double
        Dim MG(2) As Double

        ' Any exception raised while drawing, including a failed conversion of a column value, is
        ' logged by the Catch block, which also ends the print job.
        Try

            ' These settings are written to the document's own page settings while the page is
            ' being printed.
            PrintDocument2.DocumentName = "Encymatic Test Parameter"
            PrintDocument2.DefaultPageSettings.Margins.Top = 0
            PrintDocument2.DefaultPageSettings.Margins.Left = 0
            PrintDocument2.DefaultPageSettings.Margins.Right = 725

            PrintDocument2.DefaultPageSettings.Landscape = False
            PrintDocument2.PrinterSettings.DefaultPageSettings.Landscape = False

            ' Called before anything is drawn and before the cursor is reset to zero.
            InitializePrintRows(e, "Test")
            YDown = 0
            xTextposition = 0
            yTextposition = 0

            ' The localized texts fetched with GetLangVal below are read after this call. The
            ' matching SetFormLanguage call sits after the Try block, so it runs on both the
            ' normal path and the error path.
            MyParent.SetProtocolLanguage()

            ' These are the x positions of the columns in the settings block. A row starts with a
            ' label at x 60 and its value at startleft(0). A second label and value can follow at
            ' startleft(1) and startleft(2), and a third at startleft(3) and startleft(4).
            startleft(0) = 200
            startleft(1) = 330
            startleft(2) = 460
            startleft(3) = 560
            startleft(4) = 660


            ' The row values are converted to Double implicitly. A DBNull or non-numeric value
            ' throws here, which ends the page in the Catch block.
            Vpipette(0) = drTestDaten("V1")
            Vpipette(1) = drTestDaten("V2")
            Vpipette(2) = drTestDaten("V3")

            MG(0) = drTestDaten("M1")
            MG(1) = drTestDaten("M2")
            MG(2) = drTestDaten("M3")

            ' Seite counts the calls of this handler. Only the first call after a reset gets past
            ' the check below.
            Seite += 1
            If Seite = 1 Then

                ' PreparePrintA draws the page header and returns the starting cursor, with x in
                ' element 0 and y in element 1. When UseGUID is set, the first cell of the first
                ' row of Grid1 is passed as well, so that grid must have at least one row with a
                ' value there.
                Dim ArrayRes As Double()
                If MyParent._Printer.UseGUID Then
                    ArrayRes = MyParent.PreparePrintA(PrintDocument2, e, "Print Enzymatic Measurment", Grid1.Rows(0).Cells(0).Value.ToString(), Seite, AnzahlSeiten, "Test Information", True)
                Else
                    ArrayRes = MyParent.PreparePrintA(PrintDocument2, e, "", Seite, AnzahlSeiten, "Test Information", True)
                End If

                xTextposition = ArrayRes(0)
                yTextposition = ArrayRes(1)

                ' The test name comes from the current text of lstTest, not from the data row.
                e.Graphics.DrawString(MyParent._lang.GetLangVal("frmEnzyme", "Testname") + " : " + lstTest.Text, Font16Bold, Pinsel, xTextposition, yTextposition)

                ' The date is drawn at the fixed x 610 on the same line as the test name.
                xTextposition = 610
                e.Graphics.DrawString(MyParent.Get_Date_String, Font12, Pinsel, xTextposition, yTextposition)

                ' Leaves a gap of two 12-point lines below the title row. From here on, rows of
                ' the settings block are 1.5 ten-point lines apart.
                yTextposition = yTextposition + Zeile12 * 2
                xTextposition = 60

                Zeile = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") + " :"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                xTextposition = startleft(0)

                ' The value is prefixed with a space so it does not touch the column edge.
                Zeile = " " + MyParent._Geraet.Seriennummer : e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                yTextposition = yTextposition + Zeile10 * 1.5
                xTextposition = 60

                Zeile = MyParent._lang.GetLangVal("General", "Operator") + " : "
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                xTextposition = startleft(0)

                Zeile = " " + MyParent._MN_User.User_Name : e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                ' The order number shares the operator's row and uses columns 1 and 2.
                xTextposition = startleft(1)
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Bestellnummer") + " :"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                xTextposition = startleft(2)
                ' This reads the row by column position, so the column order of drTestDaten must
                ' not change.
                Zeile = drTestDaten(3).ToString : e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                xTextposition = startleft(3)
                ' Test 34 prints two dilution factors. Its first factor is labelled "df 1:", and
                ' "df 2:" follows on the next row.
                If TestID = 34 Then Zeile = "df 1:" Else Zeile = "df :"

                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                xTextposition = startleft(4)

                ' df1 is formatted with the culture CI, so the decimal separator follows that
                ' culture and not the thread culture.
                Zeile = df1.ToString(CI) : e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + Zeile10 * 1.5
                xTextposition = 60

                Zeile = MyParent._lang.GetLangVal("frmCreateMethod", "WL") + " : "
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                xTextposition = startleft(0)

                ' Column 7 is printed with the unit nm, and column 6 further down with the unit
                ' mm.
                Zeile = drTestDaten(7).ToString + " [nm]"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                xTextposition = startleft(1)
                Zeile = MyParent._lang.GetLangVal("frmScandaten", "Label2") + " : "
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                xTextposition = startleft(2)
                Zeile = drTestDaten(6).ToString + " [mm]"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)


                ' Only test 34 fills the third column pair of this row, with df2 formatted in
                ' culture CI.
                If TestID = 34 Then

                    xTextposition = startleft(3)
                    Zeile = "df 2:"
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                    xTextposition = startleft(4)
                    Zeile = df2.ToString(CI)
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                End If

                yTextposition = yTextposition + Zeile10 * 1.5
                xTextposition = 60

                ' The digit "1" is appended to the localized label. For example, a label text
                ' "Zeit" prints as "Zeit1 :".
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Zeit") + "1 :"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                xTextposition = startleft(0)

                Zeile = drTestDaten(11).ToString + " [min]"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)


                ' The second time is printed only when column 12 is nonzero. CDbl throws on
                ' DBNull, which is caught by the Catch block.
                If CDbl(drTestDaten(12)) <> 0 Then
                    xTextposition = startleft(1)
                    Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Zeit") + "2 :"
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                    xTextposition = startleft(2)
                    Zeile = drTestDaten(12).ToString + " [min]"
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                End If

                yTextposition = yTextposition + Zeile10 * 1.5
                Dim Faktor As Double = 0

                xTextposition = 60


                ' The F1 value from column 8 is always printed. F2 from column 9 is printed beside
                ' it only when column 9 is nonzero.
                Zeile = "F1 :"
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                xTextposition = startleft(0)

                ' Faktor is reused for F1 and F2. The stored value is printed multiplied by 10 with
                ' two to four decimals. For example, 0.1234 prints as "1.234" and 0.2 prints
                ' as "2.00".
                Faktor = drTestDaten(8)

                Zeile = Format((10 * Faktor), "#0.00##")
                e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                If CDbl(drTestDaten(9)) <> 0 Then

                    xTextposition = startleft(1)
                    Zeile = "F2 :"
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)

                    xTextposition = startleft(2)

                    Faktor = drTestDaten(9)

                    Zeile = Format((10 * Faktor), "#0.00##")
                    e.Graphics.DrawString(Zeile, Font10, Pinsel, xTextposition, yTextposition)
                End If

                ' Leaves four 12-point lines of space before the first formula.
                yTextposition = yTextposition + Zeile12 * 4

                ' breiteSummenformel is the length of a fraction bar. Before each bar is drawn, it
                ' is set from the measured width of the denominator text plus 10.
                Dim breiteSummenformel As Integer = 0

                breiteSummenformel = 140
                If TestID = 42 Or TestID = 43 Then breiteSummenformel = 180

                'Rechenformel
                YDown = yTextposition
                ' Each fraction below uses the same moves. Start with the label drawn at y0. Go
                ' down 10 to draw the bar at y0+10. Go up 20 to draw the numerator at y0-10. Go
                ' down 25 to draw the denominator at y0+15.
                xTextposition = 60
                Zeile = "F ="

                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                yTextposition = yTextposition + 10
                ' The bar starts 10 units right of the measured width of "F =".
                xTextposition += e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10

                If TestID = 42 Or TestID = 43 Then
                    ' Tests 42 and 43 have an extra factor of 2 in the denominator, so their bar
                    ' is measured on the longer text.
                    breiteSummenformel = CInt(e.Graphics.MeasureString("d  x  2  x  v  x  1000", Font12Bold).Width + 10)
                Else
                    breiteSummenformel = CInt(e.Graphics.MeasureString("d  x  v  x  1000", Font12Bold).Width + 10)
                End If

                e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                yTextposition = yTextposition - 20
                Zeile = "   V  x  M"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + 25
                ' The denominator is moved 10 right of the bar start, matching its leading space,
                ' so that it sits centred under the numerator.
                xTextposition = xTextposition + 10

                If TestID = 42 Or TestID = 43 Then
                    Zeile = " d  x  2  x  v  x  1000"
                Else
                    Zeile = " d  x  v  x  1000"
                End If
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                ' The df fraction starts at x 280. Moving up 15 from the F denominator at y0+15
                ' brings it back to y0, the top of "F =".
                xTextposition = 280
                yTextposition = yTextposition - 15
                Zeile = "df = "
                ' Each test in this list gets a df fraction with numerator v + R1 and denominator
                ' v + R1 + R2. Test 33 labels it "df1" and adds a second fraction, "df2", at x
                ' 480.
                If TestID = 33 Or TestID = 36 Or TestID = 37 Or TestID = 38 Or TestID = 40 Or TestID = 41 Or TestID = 34 Then
                    If TestID = 33 Then Zeile = "df1 = "
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 10
                    xTextposition = xTextposition + (e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)

                    ' The bar width comes from the denominator text without padding spaces, plus
                    ' 10.
                    breiteSummenformel = CInt(e.Graphics.MeasureString("v + R1 + R2", Font12Bold).Width + 10)

                    e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                    yTextposition = yTextposition - 20

                    Zeile = "   v  +  R1"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 25
                    xTextposition = xTextposition + 10
                    Zeile = " v + R1 + R2"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                    If TestID = 33 Then
                        xTextposition = 480

                        ' Moving up 15 from the df1 denominator brings the cursor back to the
                        ' shared top y0, so df2 lines up with df1.
                        yTextposition = yTextposition - 15

                        Zeile = "df2 = "

                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                        yTextposition = yTextposition + 10
                        xTextposition = xTextposition + (e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)

                        breiteSummenformel = CInt(e.Graphics.MeasureString("v + R1 + R2 + R3", Font12Bold).Width + 10)

                        e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                        yTextposition = yTextposition - 20

                        Zeile = "   v  +  R1 + R2"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        yTextposition = yTextposition + 25
                        xTextposition = xTextposition + 10
                        Zeile = " v + R1 + R2 + R3"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    End If

                End If

                ' This block draws whatever Zeile holds at this point, at the current cursor. When
                ' the block at 229 did not run, Zeile still holds "df = " from 228 and the cursor
                ' is at x 280 and y0. The result is a df fraction with numerator v + R1 and
                ' denominator v + R1 + R2 + R3.
                If TestID = 43 Or TestID = 34 Then
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 10
                    xTextposition = xTextposition + (e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)

                    breiteSummenformel = CInt(e.Graphics.MeasureString("v + R1 + R2 + R3", Font12Bold).Width + 10)

                    e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                    yTextposition = yTextposition - 20

                    Zeile = "   v  +  R1"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 25
                    xTextposition = xTextposition + 10
                    Zeile = " v + R1 + R2 + R3"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                End If

                ' This has the same structure as the block above, with numerator v + R1 + R2. For
                ' tests not in the list at 229, it again starts with "df = " at x 280.
                If TestID = 41 Or TestID = 42 Or TestID = 38 Or TestID = 31 Then
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 10
                    xTextposition = xTextposition + (e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)

                    breiteSummenformel = CInt(e.Graphics.MeasureString("v + R1 + R2 + R3", Font12Bold).Width + 10)

                    e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                    yTextposition = yTextposition - 20

                    Zeile = "   v  +  R1 + R2"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 25
                    xTextposition = xTextposition + 10
                    Zeile = " v + R1 + R2 + R3"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                End If

                'Legende
                xTextposition = 280
                ' The legend row sits 25 below the cursor left by the formulas. The symbol, the
                ' "=" and the text each start 18 units apart.
                yTextposition = yTextposition + 25
                Zeile = "v"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = xTextposition + 18
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Probevolumen") + " [ml]"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                ' The reagent volume legend starts at x 480, on the same row as the sample volume
                ' legend.
                xTextposition = 480
                Zeile = "R"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = xTextposition + 18
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Reagenzvolumen") + " [ml]"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + 60

                xTextposition = 60
                ' ShortExt is the localized short symbol used as the extinction term in the
                ' difference formulas and in their legend.
                Dim ShortExt As String = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

                ' Test 32 prints two difference formulas, one for each entry of substanz, using
                ' df1 and df2. Every other test prints one formula using df.
                Select Case TestID

                    Case 32
                        ' The two entries are used as subscripts of the two difference formulas.
                        Dim substanz As String() = New String(1) {}
                        substanz(0) = "D-Glu"
                        substanz(1) = "D-FRu"

                        xTextposition = 60
                        ' The first formula of test 32 is pushed down by two 10-point lines.
                        yTextposition = yTextposition + Zeile10 * 2
                        Zeile = "D"
                        ' The leading symbol is drawn in the Greek font, and the cursor is then
                        ' advanced by its width measured in Font12Bold.
                        e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        Zeile = ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        ' A subscript is drawn 10 units lower in Font8. The cursor then moves
                        ' right by the subscript's width and goes back up 10, so the next main
                        ' text stays on the formula baseline.
                        yTextposition = yTextposition + 10

                        Zeile = substanz(0)
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        ' The bracket holds ShortExt with subscript 2, minus df1 times ShortExt
                        ' with subscript 1. The same bracket is repeated for the localized "Probe"
                        ' subscript and for the "LeerWert2" subscript.
                        Zeile = "  =  (" & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df1 x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "1"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  (" & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df1 x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "1"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width

                        ' Going up by 10 + 2 x Zeile12 puts the second formula two 12-point lines
                        ' above the first one. For example, if the first formula sits at 500 with
                        ' Zeile12 = 20, the second is drawn at 460.
                        yTextposition = yTextposition - (10 + Zeile12 * 2)

                        xTextposition = 60
                        Zeile = "D"
                        e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        Zeile = ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10

                        Zeile = substanz(1)
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  =  (" & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        ' The second formula uses subscripts 3 and 2 with df2, in place of 2 and 1
                        ' with df1.
                        Zeile = "3"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df2 x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  (" & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "3"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df2 x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10


                        ' Moving down four 10-point lines from the second formula's baseline
                        ' leaves the cursor below the first formula. With Zeile10 = Zeile12 = 20,
                        ' the sequence is 500, then 460, then 540.
                        yTextposition = yTextposition + Zeile10 * 4
                    Case Else

                        ' Single formula for all tests other than 32, drawn at the current cursor
                        ' without the extra shift used for test 32.
                        xTextposition = 60
                        Zeile = "D"
                        e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        ' The symbol, the "=" and the opening bracket with ShortExt are drawn as
                        ' one string, followed by subscript 2.
                        Zeile = ShortExt + "  =  (" + ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "1"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("General", "Probe")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  (" & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "2"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = "  -  df x " & ShortExt
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                        yTextposition = yTextposition + 10
                        Zeile = "1"
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10
                        Zeile = ")"
                        e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width

                        yTextposition = yTextposition + 10
                        Zeile = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        e.Graphics.DrawString(Zeile, Font8, Pinsel, xTextposition, yTextposition)
                        xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font8).Width
                        yTextposition = yTextposition - 10

                End Select

                ' This legend explains the ShortExt symbol used in the formulas above, with the
                ' same 18-unit spacing as the earlier legends.
                yTextposition = yTextposition + Zeile10 * 2
                xTextposition = 60
                e.Graphics.DrawString(ShortExt, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = MyParent._lang.GetLangVal("General", "Extinktion")
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                ' YDown is saved on the next lines so the concentration formula of test 33 can
                ' start at the same top as the first one.
                yTextposition = yTextposition + 60
                breiteSummenformel = 160

                'Rechenformel
                YDown = yTextposition
                ' Abstand widens the gaps around "=" when the label has two characters. With it,
                ' "c1" and "c2" move the "=" by 24 instead of 18.
                Dim Abstand As Double = 0

                xTextposition = 60
                Zeile = "c"
                If TestID = 33 Then
                    Abstand = 6
                    Zeile = "c1"
                End If
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                xTextposition = xTextposition + 18 + Abstand
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18 + Abstand

                ' The bar is drawn 10 below the "c" label. The fraction uses the same moves as the
                ' F fraction: numerator at y-10, denominator at y+15.
                yTextposition = yTextposition + 10

                ' In this formula the factor 2 applies to tests 42 and 43. This is the same
                ' set as the one used for F above.
                If TestID = 42 Or TestID = 43 Then
                    ' The measured text includes a letter "e" to hold the space of the Greek
                    ' symbol drawn separately below.
                    breiteSummenformel = CInt(e.Graphics.MeasureString("e  x  d  x  2  x  v  x  1000", Font12Bold).Width + 10)
                Else
                    breiteSummenformel = CInt(e.Graphics.MeasureString("e  x  d  x  v  x  1000", Font12Bold).Width + 10)
                End If

                e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                yTextposition = yTextposition - 20

                Zeile = "   V  x  M"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                yTextposition = yTextposition + 25
                ' The Greek symbol is drawn 5 right of the bar start and 1 unit higher than the
                ' denominator text. The cursor then moves only 5 more, and the two leading spaces
                ' of the following string leave room for the symbol.
                xTextposition = xTextposition + 5
                Zeile = "e"
                e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition - 1)
                xTextposition = xTextposition + 5

                If TestID = 42 Or TestID = 43 Then
                    Zeile = "  x  d  x  2  x  v  x  1000"
                Else
                    Zeile = "  x  d  x  v  x  1000"
                End If
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                ' Going up 15 returns the cursor to the formula's top line, so the multiplier
                ' after the fraction lines up with "c =".
                yTextposition = yTextposition - 15

                ' At this point the cursor is 10 right of the bar start. Adding the bar width
                ' places " x " 10 past the end of the bar.
                xTextposition = xTextposition + breiteSummenformel
                Zeile = " x "
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                Zeile = "D"
                ' The symbol is measured in the Greek font here, so "E [g/L]" follows directly
                ' after the glyph actually drawn.
                e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12BoldGreek).Width
                Zeile = "E [g/L]"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                ' Test 33 gets a second concentration formula. It is placed 70 units right of
                ' the first and starts at the same saved top, YDown.
                If TestID = 33 Then

                    xTextposition = xTextposition + 70

                    yTextposition = YDown

                    Abstand = 6
                    Zeile = "c2"

                    breiteSummenformel = 160

                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                    xTextposition = xTextposition + 18 + Abstand
                    Zeile = "="
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    xTextposition = xTextposition + 18 + Abstand

                    yTextposition = yTextposition + 10

                    ' The second formula of test 33 measures its bar without the factor 2 and
                    ' always prints the denominator without it.
                    breiteSummenformel = CInt(e.Graphics.MeasureString("d  x  v  x  1000", Font12Bold).Width + 10)
                    e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteSummenformel), CSng(yTextposition))
                    yTextposition = yTextposition - 20

                    Zeile = "   V  x  M"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    yTextposition = yTextposition + 25
                    xTextposition = xTextposition + 5
                    Zeile = "e"
                    e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition - 1)
                    xTextposition = xTextposition + 5

                    Zeile = "  x  d  x  v  x  1000"


                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                    yTextposition = yTextposition - 15

                    xTextposition = xTextposition + breiteSummenformel
                    Zeile = " x "
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)
                    xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                    Zeile = "D"
                    e.Graphics.DrawString(Zeile, Font12BoldGreek, Pinsel, xTextposition, yTextposition)
                    xTextposition = xTextposition + e.Graphics.MeasureString(Zeile, Font12Bold).Width
                    Zeile = "E [g/L]"
                    e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                End If


                ' The variable list starts 50 below the line the cursor holds after the
                ' concentration formula. For most tests that line is the saved top YDown.
                yTextposition = yTextposition + 50
                xTextposition = 60
                ' Name1Gesetzt records whether the second name is already in the line. When it is,
                ' the third value does not repeat the first name.
                Dim Name1Gesetzt As Boolean = False

                Zeile = "V"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Testvolumen") + " [ml]"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = 350
                ' "#0.0##" prints one to three decimals. For example, 2 prints as "2.0" and 0.125
                ' prints as "0.125". The values appear in column x 350, with names from the
                ' Name_1_EN to Name_3_EN columns.
                Zeile = Format(Vpipette(0), "#0.0##")
                ' Worked case: with V1 = 2, V2 = 0.1 and V3 = 0.5, the line reads "2.0 (N1) , 0.1
                ' (N2) , 0.5 (N3)". With V2 = 0, it reads "2.0 (N1) , 0.5 (N3)". With V2 and V3
                ' both 0, only "2.0" is printed, without a name.
                If Vpipette(1) <> 0 Then
                    Zeile = Zeile & " (" & drTestDaten("Name_1_EN").ToString & ") , " + Format(Vpipette(1), "#0.0##") + " (" & drTestDaten("Name_2_EN").ToString & ")"
                    Name1Gesetzt = True
                End If

                If Vpipette(2) <> 0 Then
                    If Name1Gesetzt Then
                        Zeile = Zeile + " , " + Format(Vpipette(2), "#0.0##") & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    Else
                        Zeile = Zeile & " (" & drTestDaten("Name_1_EN").ToString & ") , " + Format(Vpipette(2), "#0.0##") + " (" & drTestDaten("Name_3_EN").ToString & ")"
                    End If
                End If


                ' Reset here so the molar mass line below decides on its own whether the first
                ' name is already placed.
                Name1Gesetzt = False
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + Zeile10 * 1.1
                xTextposition = 60

                ' Only the single sample volume from column SV1 is printed. There is no list of
                ' volumes here.
                Dim VProbe As Double = drTestDaten("SV1")

                Zeile = "v"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Probevolumen") + " [ml]"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = 350
                Zeile = Format(VProbe, "#0.0##")
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)


                yTextposition = yTextposition + Zeile10 * 1.1
                xTextposition = 60
                Zeile = "M"

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18

                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Molgewicht") + " [g/mol]"

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = 350

                Zeile = Format(MG(0), "#0.0##")

                ' The same composition rules as the test volume line apply. For example, M1 = 180
                ' and M2 = 0 with M3 = 342 print as "180.0 (N1) , 342.0 (N3)".
                If MG(1) <> 0 Then
                    Zeile = Zeile & " (" & drTestDaten("Name_1_EN").ToString & ") , " + Format(MG(1), "#0.0##") + " (" & drTestDaten("Name_2_EN").ToString & ")"
                    Name1Gesetzt = True
                End If

                If MG(2) <> 0 Then
                    If Name1Gesetzt Then
                        Zeile = Zeile + " , " + Format(MG(2), "#0.0##") & " (" & drTestDaten("Name_3_EN").ToString & ")"
                    Else
                        Zeile = Zeile & " (" & drTestDaten("Name_1_EN").ToString & ") , " + Format(MG(2), "#0.0##") + " (" & drTestDaten("Name_3_EN").ToString & ")"
                    End If
                End If

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + Zeile10 * 1.1
                xTextposition = 60
                Zeile = "d"
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18

                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Schichtdicke") + " [cm]"

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = 350
                ' The path length is printed as the constant 1, shown as "1.0", and is not read
                ' from the data row.
                Zeile = Format(1, "#0.0##")

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)


                yTextposition = yTextposition + Zeile10 * 1.1
                Dim Eps As Double = drTestDaten("eps")
                xTextposition = 60
                Zeile = "e"
                e.Graphics.DrawString(Zeile, Font9Greek, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18
                Zeile = "="
                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)
                xTextposition = xTextposition + 18

                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Extkoeff") + " [L / (mmol x cm)]"

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                xTextposition = 350
                ' "#0.0###" allows up to four decimals for the coefficient. The text of column E
                ' follows in parentheses.
                Zeile = Format(Eps, "#0.0###")
                Zeile = Zeile & " (" & drTestDaten("E").ToString & ")"

                e.Graphics.DrawString(Zeile, Font9, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + 60

                Dim breiteBS As Integer
                Dim OffLeft As Integer

                breiteBS = CInt(e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") + " [g/L]", Font12Bold).Width)

                ' OffLeft is the width of the "Menge = " label. It is used to line the denominator
                ' and the trailing multiplier up with the fraction bar.
                OffLeft = CInt(e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmEnzyme", "Menge") + " = ", Font12Bold).Width)

                xTextposition = 60
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Menge") + " = "
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition + 10
                xTextposition = xTextposition + (e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") + " [g/L]"

                ' The bar length is the measured width of the denominator text plus 10.
                breiteBS = CInt(e.Graphics.MeasureString(Zeile, Font12Bold).Width + 10)

                e.Graphics.DrawLine(blackPen2, CSng(xTextposition), CSng(yTextposition), CSng(xTextposition + breiteBS), CSng(yTextposition))

                yTextposition = yTextposition - 20
                ' The numerator "c [g/L]" starts 30 right of the bar start and is raised 5 units
                ' more than in the other fractions.
                xTextposition = xTextposition + 30
                Zeile = "c [g/L]"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition - 5)

                yTextposition = yTextposition + 25
                ' 60 + OffLeft + 10 is the x position where the bar starts, so the denominator
                ' begins flush with the bar.
                xTextposition = 60 + OffLeft + 10
                Zeile = MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") + " [g/L]"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                yTextposition = yTextposition - 15
                ' The bar ends at 60 + OffLeft + 10 + breiteBS. Starting the text at 60 + breiteBS
                ' + 15 + OffLeft places it 5 units past the bar end, on the line of the "Menge ="
                ' label.
                xTextposition = 60 + breiteBS + 15 + OffLeft
                Zeile = " x 100 [g/100 g]"
                e.Graphics.DrawString(Zeile, Font12Bold, Pinsel, xTextposition, yTextposition)

                ' The sheet always fits on one page, so no further PrintPage call is requested.
                e.HasMorePages = False
            End If
        Catch Ex As System.Exception
            ' The error is logged with the handler's name, and the page ends without further
            ' drawing.
            WriteError("Sub PrintDocument2_PrintPage", Ex)

            e.HasMorePages = False
        Finally
            ' The local arrays are erased in Finally, so this runs on both the success path and
            ' the error path.
            Erase startleft
            Erase Vpipette
            Erase MG
            startleft = Nothing
            Vpipette = Nothing
            MG = Nothing
        End Try

        ' Restores the language that was switched at the start. This runs after the error path as
        ' well, because the Catch block does not rethrow.
        MyParent.SetFormLanguage()


    End Sub

End Class
