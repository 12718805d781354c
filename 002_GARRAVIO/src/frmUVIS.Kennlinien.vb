' Prints a one-page check report: a header from the parent form's PreparePrintA, then batch,
' expiry, serial number, company, operator and an optional remark, then two seven-row tables that
' set each measured value against its target, tolerance and allowed range, then an overall verdict
' and a signature line. Reference values come from MyParent._Ref_Test_Values, measured values and
' pass flags from the form's NanoE1/NanoE2 and NanoRes1/NanoRes2 arrays, and all labels from the
' language manager. The form field Seite counts PrintPage calls, and content is drawn only on the
' call that raises it to 1. PrintDocument4's EndPrint handler sets Seite back to 0.
' MyParent.SetProtocolLanguage is called before any label lookup, and MyParent.SetFormLanguage is
' called once drawing is over.
Imports System.Environment
Imports System.Drawing.Printing
Imports System.Threading.Thread
Partial Friend Class frmKennlinien
    Inherits Form
#Region " NSC30 Printing "

    ''' <summary>
    ''' Lays out the page with a running cursor: X_Pos is set for each column and Y_Pos only moves
    ''' down, in multiples of HeightF. The one exception is the signature block, which is anchored
    ''' to the bottom margin. Any exception raised while building or drawing, such as an array that
    ''' is too short or a null string, is logged in the Catch, and the job ends with HasMorePages
    ''' False.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage

        Dim _lang As clsSprachverwaltung = MyParent._lang
        ' The four range arrays and the two tolerance arrays have indices 0 to 8, nine entries
        ' each, to match the loop below. Only indices 0 to 6 are printed.
        Dim ExtText1(8) As String
        Dim ExtText1P(8) As String
        Dim ExtText2(8) As String
        Dim ExtText2P(8) As String

        Dim Sw1_Toler(8) As String
        Dim Sw2_Toler(8) As String
        ' Receives the origin from PreparePrintA, with X at index 0 and Y at index 1. On calls
        ' after the first page it stays Nothing.
        Dim Start() As Double = Nothing

        Dim X_Pos As Single = 0
        Dim Y_Pos As Single = 0
        Dim Text As String = String.Empty
        Dim Text_W As Single = 0
        Dim LinkerRand As Single = 0
        Dim RechterRand As Single = 0
        Dim Bereich As String = String.Empty


        Try

            ' These settings are written to PrintDocument3 itself while a page is being printed.
            ' The bounds used for layout are read from e below and get their own fallbacks.
            With PrintDocument3
                .DocumentName = Überschrift2
                .DefaultPageSettings.Margins.Top = 0
                .DefaultPageSettings.Margins.Left = 0
                .DefaultPageSettings.Margins.Right = 725
                .DefaultPageSettings.Landscape = False
                .PrinterSettings.DefaultPageSettings.Landscape = False
            End With

            ' Every GetLangVal call on this page comes after this call. Its counterpart,
            ' SetFormLanguage, is called after the Try block.
            MyParent.SetProtocolLanguage()

            LinkerRand = e.MarginBounds.Left
            RechterRand = e.MarginBounds.Right
            ' Fallbacks for very small margin bounds. A left bound of 0 gives a LinkerRand of 100,
            ' which puts the header value columns at 245.4, 390.8 and 536.2.
            If LinkerRand <= 10 Then LinkerRand = 100
            If RechterRand < 250 Then RechterRand = 727

            ' Builds every formatted tolerance and range string before anything is drawn.
            ' NanoTolerance1/2 and NanoExt1/2 must each hold at least nine entries. With fewer, an
            ' exception goes to the Catch before the page receives any content.
            For i As Integer = 0 To 8

                Sw1_Toler(i) = Format$(MyParent._Ref_Test_Values.NanoTolerance1(i), "0.000")
                Sw2_Toler(i) = Format$(MyParent._Ref_Test_Values.NanoTolerance2(i), "0.000")

                ' Lower bound is target minus tolerance, rounded to three decimals by Format$. For
                ' example, a target of 0.500 with a tolerance of 0.025 gives "0.475".
                ExtText1(i) = Format$(MyParent._Ref_Test_Values.NanoExt1(i) - MyParent._Ref_Test_Values.NanoTolerance1(i), "0.000")
                ExtText2(i) = Format$(MyParent._Ref_Test_Values.NanoExt2(i) - MyParent._Ref_Test_Values.NanoTolerance2(i), "0.000")

                ' Upper bound is target plus tolerance. With the same numbers this gives "0.525",
                ' and the range cell later reads "0.475 - 0.525".
                ExtText1P(i) = Format$(MyParent._Ref_Test_Values.NanoExt1(i) + MyParent._Ref_Test_Values.NanoTolerance1(i), "0.000")
                ExtText2P(i) = Format$(MyParent._Ref_Test_Values.NanoExt2(i) + MyParent._Ref_Test_Values.NanoTolerance2(i), "0.000")

            Next

            ' The Using block disposes the black brush when drawing ends, including when an
            ' exception leaves the block.
            Using Draw_String As New SolidBrush(Color.Black)
                With e.Graphics
                    ' Both heights are measured on the sample text "TEST" and serve as line
                    ' heights. HeightF spaces the body of the page; HeightN is used only to place
                    ' the signature block.
                    Dim HeightF As Single = .MeasureString("TEST", Font12Bold).Height
                    Dim HeightN As Single = .MeasureString("TEST", Font9Bold).Height
                    ' Seite is a form field, so its value carries over between PrintPage calls.
                    ' Only the call that makes it 1 draws anything. HasMorePages is never set
                    ' True, so the job ends after this page. Seite must be 0 when a job starts for
                    ' the report to appear.
                    Seite += 1
                    If Seite = 1 Then

                        ' The two PreparePrintA overloads differ in whether a title and identifier
                        ' are passed. Both return the start position, with X in Start(0) and Y in
                        ' Start(1), and the report continues from there.
                        If MyParent._Printer.UseGUID Then
                            Start = MyParent.PreparePrintA(PrintDocument3, e, "Print Devive Test", "NANOCHECK", 1, 1, MyParent.mnWartung.Text, True)
                        Else
                            Start = MyParent.PreparePrintA(PrintDocument3, e, String.Empty, 1, 1, MyParent.mnWartung.Text, True)
                        End If

                        ' Last_Guid is read after PreparePrintA has returned, so it holds whatever
                        ' value is present once the header call has finished.
                        Me.Guid = MyParent.Last_Guid
                        X_Pos = CSng(Start(0))
                        Y_Pos = CSng(Start(1))
                        ' The title is drawn exactly at the origin returned by PreparePrintA.
                        Text = _lang.GetLangVal("PR", "Bogen")
                        'Bogen
                        .DrawString(Text, Font12Bold, Draw_String, X_Pos, Y_Pos)

                        'Charge
                        Y_Pos += (4 * HeightF) - 28
                        ' Y_Pos has moved down four Font12Bold lines less 28 units. Labels sit at
                        ' a fixed X of 60. The values in this block are offset from LinkerRand in
                        ' steps of 145.4 (145.4, 290.8, 436.2), which gives four cells in this
                        ' row: label, batch, shelf-life label and expiry.
                        X_Pos = 60
                        Text = _lang.GetLangVal("PR", "Charge")
                        .DrawString(Text, Font12Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 145.4
                        .DrawString(MyParent._Ref_Test_Values.NanoLOT, Font12Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 290.8
                        Text = _lang.GetLangVal("General", "Haltbar") & " :"
                        .DrawString(Text, Font12Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 436.2
                        .DrawString(MyParent._Ref_Test_Values.NanoExp, Font12Bold, Draw_String, X_Pos, Y_Pos)

                        'Photometer S/N
                        X_Pos = 60
                        ' Each following header row sits one and a half lines below the previous
                        ' one.
                        Y_Pos += (1.5 * HeightF)
                        Text = _lang.GetLangVal("General", "PhotometerSN")
                        .DrawString(Text, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 145.4
                        .DrawString(MyParent._Geraet.Seriennummer, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        'S1Z5
                        X_Pos = 60
                        Y_Pos += (1.5 * HeightF)
                        Text = _lang.GetLangVal("Print", "S1Z5")
                        .DrawString(Text, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 145.4
                        ' The company name is printed only when it does not contain the fixed
                        ' marker text. Otherwise an empty string is drawn, so the label appears
                        ' with a blank value. The Ordinal comparison is case-sensitive, so a name
                        ' holding the marker in different casing is still printed.
                        Dim Text_O As String = String.Empty
                        If MyParent._MN_User.Company_Name.IndexOf("SYVOLOR", StringComparison.Ordinal) = -1 Then
                            Text_O = MyParent._MN_User.Company_Name
                        End If
                        .DrawString(Text_O, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        'Operator
                        X_Pos = 60
                        Y_Pos += (1.5 * HeightF)
                        Text = _lang.GetLangVal("PR", "Operator")
                        .DrawString(Text, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = LinkerRand + 145.4
                        .DrawString(MyParent._MN_User.User_Name, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        'Kommentar des Users
                        X_Pos = 60
                        ' This two-line gap is applied whether or not a remark follows.
                        Y_Pos += (2 * HeightF)

                        ' The remark is drawn only when it is not blank after Trim. The next
                        ' two-line step happens either way, so the tables start at the same height
                        ' with or without a remark.
                        If MyParent._Ref_Test_Values.NanoRemark.Trim <> String.Empty Then
                            Text = MyParent._Ref_Test_Values.NanoRemark.Trim
                            .DrawString(Text, Font12Bold, Draw_String, X_Pos, Y_Pos)
                        End If

                        'Neuer Bereich 
                        Y_Pos += (2 * HeightF)
                        ' X_Pos is still 60 from the remark block, so this header starts in the
                        ' left label column. The second table sets 60 explicitly before its own
                        ' header.
                        Text = _lang.GetLangVal("frmCreateMethod", "WL")
                        .DrawString(Text, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        'WL				Sollwert		+/-		Soll - Bereich			Lösung			V/B

                        X_Pos = 169.05
                        ' The table columns at 169.05, 256.29, 350.8, 496.2 and 627.06 are
                        ' absolute positions, not offsets from LinkerRand. The header rows, unit
                        ' rows and data rows of both tables all use them, so moving a column means
                        ' changing every use.
                        .DrawString(_lang.GetLangVal("PR", "Sollwert"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(_lang.GetLangVal("PR", "Toleranz"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        .DrawString(_lang.GetLangVal("PR", "SollBereich"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(_lang.GetLangVal("PR", "Loesung1"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        .DrawString(_lang.GetLangVal("PR", "VB"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        Y_Pos += HeightF
                        ' The lookup goes through MyParent._lang, the same object that was copied
                        ' into the local _lang at the start.
                        Dim ShortExt As String = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

                        X_Pos = 169.05
                        .DrawString("[" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        ' The tolerance column's unit is prefixed with ± because the tolerance
                        ' applies in both directions around the target.
                        .DrawString("[" & "±" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        .DrawString("[" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        ' The result column's second header line shows a value label instead of a
                        ' bracketed unit.
                        .DrawString(_lang.GetLangVal("General", "Wert"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        ' Each data row i prints the wavelength NanoWL(i), the target NanoExt1(i),
                        ' the tolerance, the range, the measured NanoE1(i) in bold and a verdict
                        ' text. This block repeats for i = 0 to 6. The verdict is taken from
                        ' NanoRes1(i) as it stands; it is not compared with the printed range
                        ' here.
                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(0), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(0), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(0), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        ' The range cell joins the precomputed lower and upper strings, for
                        ' example "0.475 - 0.525".
                        Bereich = ExtText1(0) & " - " & ExtText1P(0)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        ' The measured value is rounded to three decimals, so 0.4987 prints as
                        ' "0.499".
                        .DrawString(Format$(NanoE1(0), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        ' True selects the passed text, and False selects the not-passed text.
                        If NanoRes1(0) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(1), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(1), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(1), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(1) & " - " & ExtText1P(1)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(1), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(1) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(2), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(2), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(2), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(2) & " - " & ExtText1P(2)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(2), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(2) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(3), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(3), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(3), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(3) & " - " & ExtText1P(3)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(3), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(3) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(4), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(4), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(4), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(4) & " - " & ExtText1P(4)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(4), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(4) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(5), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(5), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(5), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(5) & " - " & ExtText1P(5)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(5), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(5) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        ' Index 6 is the last row of the first table. Entries 7 and 8 from the
                        ' loop are not printed.
                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(6), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt1(6), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw1_Toler(6), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText1(6) & " - " & ExtText1P(6)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE1(6), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes1(6) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If


                        'WL				Sollwert		+/-		Soll - Bereich			Lösung			V/B

                        Y_Pos += (2 * HeightF)
                        ' The second table starts two lines below the last row of the first. It
                        ' uses the same columns but reads NanoExt2, Sw2_Toler, ExtText2/ExtText2P,
                        ' NanoE2 and NanoRes2, and its result header uses the "Loesung2" key.
                        X_Pos = 60
                        Text = _lang.GetLangVal("frmCreateMethod", "WL")
                        .DrawString(Text, Font12Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 169.05
                        .DrawString(_lang.GetLangVal("PR", "Sollwert"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(_lang.GetLangVal("PR", "Toleranz"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        .DrawString(_lang.GetLangVal("PR", "SollBereich"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(_lang.GetLangVal("PR", "Loesung2"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        .DrawString(_lang.GetLangVal("PR", "VB"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        ' This unit row leaves the wavelength column empty, as in the first table.
                        Y_Pos += HeightF

                        X_Pos = 169.05
                        .DrawString("[" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString("[" & "±" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        .DrawString("[" & ShortExt & "]", Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(_lang.GetLangVal("General", "Wert"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        Y_Pos += HeightF
                        X_Pos = 60
                        ' The wavelengths are the same NanoWL entries as in the first table. Only
                        ' the target, tolerance, range, result and verdict sources differ.
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(0), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(0), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(0), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(0) & " - " & ExtText2P(0)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(0), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(0) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(1), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(1), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(1), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(1) & " - " & ExtText2P(1)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(1), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(1) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(2), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(2), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(2), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(2) & " - " & ExtText2P(2)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(2), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(2) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(3), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(3), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(3), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(3) & " - " & ExtText2P(3)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(3), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(3) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(4), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(4), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(4), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(4) & " - " & ExtText2P(4)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(4), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(4) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(5), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(5), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(5), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(5) & " - " & ExtText2P(5)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(5), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(5) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        Y_Pos += HeightF
                        X_Pos = 60
                        ' Index 6 is again the last row printed.
                        .DrawString(MyParent._Ref_Test_Values.NanoWL(6), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        X_Pos = 169.05
                        .DrawString(Format$(MyParent._Ref_Test_Values.NanoExt2(6), "0.000"), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 256.29
                        .DrawString(Sw2_Toler(6), Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 350.8
                        Bereich = ExtText2(6) & " - " & ExtText2P(6)
                        .DrawString(Bereich, Font11Normal, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 496.2
                        .DrawString(Format$(NanoE2(6), "0.000"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                        X_Pos = 627.06
                        If NanoRes2(6) Then
                            .DrawString(_lang.GetLangVal("PR", "Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "Nicht Bestanden"), Font11Normal, Draw_String, X_Pos, Y_Pos)
                        End If

                        ' The overall verdict sits three lines below the last table row.
                        Y_Pos += (3 * HeightF)
                        X_Pos = 60
                        .DrawString(_lang.GetLangVal("PR", "AllOK"), Font9Bold, Draw_String, X_Pos, Y_Pos)

                        ' The width of the label plus two spaces is measured in Font9Bold, the
                        ' font used to draw it, so the answer starts just after the label for any
                        ' translation length.
                        Text_W = .MeasureString(_lang.GetLangVal("PR", "AllOK") & "  ", Font9Bold).Width

                        X_Pos = 60 + Text_W
                        ' The overall answer comes from CheckAllOK, not from the per-row flags
                        ' printed above.
                        If CheckAllOK() Then
                            .DrawString(_lang.GetLangVal("PR", "JaBestanden"), Font9Bold, Draw_String, X_Pos, Y_Pos)
                        Else
                            .DrawString(_lang.GetLangVal("PR", "NeinBestanden"), Font9Bold, Draw_String, X_Pos, Y_Pos)
                        End If

                        ' The signature block is anchored to MarginBounds.Bottom, not to Y_Pos:
                        ' the underline sits eight HeightN lines above the bottom margin and its
                        ' label one line lower. Its position is therefore independent of how long
                        ' the tables are.
                        Y_Pos = e.MarginBounds.Bottom - (8 * HeightN)
                        X_Pos = 496.2
                        .DrawString("________________", Font11Bold, Draw_String, X_Pos, Y_Pos)
                        Y_Pos = e.MarginBounds.Bottom - (7 * HeightN)
                        .DrawString(_lang.GetLangVal("PR", "Signature"), Font11Bold, Draw_String, X_Pos, Y_Pos)

                    End If

                End With
            End Using


        Catch ex As Exception
            ' After logging, setting HasMorePages False ends the job. The page keeps whatever was
            ' drawn before the exception.
            WriteError("Sub PrintDocument3_PrintPage", ex)
            e.HasMorePages = False
        Finally
            ' Runs on success and failure alike. It resets only local variables, so it has no
            ' effect on the printed output.
            _lang = Nothing
            ExtText1 = Nothing
            ExtText1P = Nothing
            ExtText2 = Nothing
            ExtText2P = Nothing
            Sw1_Toler = Nothing
            Sw2_Toler = Nothing
            Start = Nothing
            ExtText1 = Nothing
            ExtText1P = Nothing
            ExtText2 = Nothing
            ExtText2P = Nothing
            Sw1_Toler = Nothing
            Sw2_Toler = Nothing
            Start = Nothing
            X_Pos = 0
            Y_Pos = 0
            LinkerRand = 0
            RechterRand = 0
            Text_W = 0
            Text = String.Empty
            Bereich = String.Empty
            Text = Nothing
            Bereich = Nothing
        End Try
        ' This call is placed after End Try, so it runs after the Finally block both after a
        ' complete page and after a caught exception.
        MyParent.SetFormLanguage()

    End Sub

    ''' <summary>
    ''' Setting Seite to 0 when this document finishes printing means the next PrintPage call that
    ''' raises it will see 1 and draw the report.
    ''' </summary>
    Private Sub PrintDocument4_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument4.EndPrint
        Seite = 0
    End Sub

#End Region

End Class
