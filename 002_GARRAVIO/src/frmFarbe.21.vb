' Prints colour measurement results from the form's result arrays as single-page reports. Each
' PrintPage handler first asks MyParent.PreparePrintA to set up the page frame and return a start
' position. It then writes localized label lines with values read at VarPos (and KuevettenIndex
' where the arrays have that extra level). Last, it draws a framed box holding a swatch filled
' with the measured RGB colour. PrintDocument2 gives a detailed report covering illuminant,
' observer, integration method and many colour spaces, while PrintDocument3 gives a certificate
' with sample, company, operator and the one measurement picked in lstFarbmessung. Both handlers
' share the page counter Seite, and both switch MyParent to the protocol language for drawing and
' back to the form language afterwards.
Imports System
Imports System.Math
Imports System.Globalization
Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole report on one page and then ends the job by setting HasMorePages to False.
    ''' Any exception is logged along with the current Seite, and the job stops. The form language
    ''' is set back after End Try, so it is restored even when drawing fails part way.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        Try

            PrintDocument2.DocumentName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            PrintDocument2.DefaultPageSettings.Margins.Top = 0
            PrintDocument2.DefaultPageSettings.Margins.Left = 0
            PrintDocument2.DefaultPageSettings.Margins.Right = 725
            PrintDocument2.DefaultPageSettings.Landscape = False
            PrintDocument2.PrinterSettings.DefaultPageSettings.Landscape = False
            ' From here on, text lookups run while MyParent is in protocol language. The matching
            ' SetFormLanguage call comes after End Try.
            MyParent.SetProtocolLanguage()

            Using PrintBrush As New SolidBrush(Color.Black)
                ' Line spacing comes from the measured height of a sample string in two fonts. H0
                ' (Font16) plus H1 (Font12IT) is the gap below the title, and each later line
                ' advances by H1 * 1.2.
                Dim QSize As SizeF = e.Graphics.MeasureString("TEST", Font16)
                Dim H0 As Double = QSize.Height
                QSize = e.Graphics.MeasureString("TEST", Font12IT)
                Dim H1 As Double = QSize.Height
                Dim X As Double = 0
                Dim Y As Double = 0
                ' The total page count given to PreparePrintA is fixed at 1, which matches the
                ' single page this handler draws.
                AnzahlSeiten = 1
                Dim Header As String = String.Empty


                Dim start() As Double

                ' Seite counts pages across calls. PrintDocument3_EndPrint resets it to 0, so
                ' after a reset the first page gets number 1.
                Seite += 1
                ' Both branches return the start position. When UseGUID is set, the longer
                ' overload is called with the extra "ColourMeasurement" argument.
                If MyParent._Printer.UseGUID = True Then
                    start = MyParent.PreparePrintA(PrintDocument2, e, "ColourMeasurement", String.Empty, Seite, AnzahlSeiten, String.Empty, True)

                Else
                    start = MyParent.PreparePrintA(PrintDocument2, e, String.Empty, Seite, AnzahlSeiten, String.Empty, True)

                End If

                ' CSng narrows each start coordinate to Single before it is stored back into the
                ' Double X and Y.
                X = CSng(start(0))
                Y = CSng(start(1))

                'Überschrift
                Header = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe") + " 2"
                e.Graphics.DrawString(Header, Font12Bold, PrintBrush, X, Y)
                Y += H0 + H1
                'wir brauchen noch das licht
                X = 60

                Header = MyParent._lang.GetLangVal("frmFarbe", "LightSource") + " :"
                ' The list order must match this mapping: index 0 is A and index 1 is D65, not the
                ' other way round. With SelectedIndex of -1 (nothing selected) no illuminant name
                ' is added.
                If lstLicht.SelectedIndex = 1 Then Header = Header + " D65"
                If lstLicht.SelectedIndex = 0 Then Header = Header + " A"
                If lstLicht.SelectedIndex = 2 Then Header = Header + " C"
                If lstLicht.SelectedIndex = 3 Then Header = Header + " D50"
                If lstLicht.SelectedIndex = 4 Then Header = Header + " D55"
                If lstLicht.SelectedIndex = 5 Then Header = Header + " D75"
                If lstLicht.SelectedIndex = 6 Then Header = Header + " E"
                If lstLicht.SelectedIndex = 7 Then Header = Header + " custom"
                Header = Header + " ;  "
                ' Kuerzel holds the suffix for the XYZ and L*a*b* labels below. With the 10°
                ' observer, "Color XYZ" prints as "Color XYZ10", and with 2° it gets no suffix.
                If rbt2Grad.Checked = True Then
                    Header = Header + "CIE 1931 standard colorimetric observer (2°)" & vbCrLf
                    Kuerzel = String.Empty
                Else
                    Header = Header + "CIE 1964 standard colorimetric observer (10°)" & vbCrLf
                    Kuerzel = "10"
                End If
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                ' Each list index from 0 to 16 picks its own localized method text through a
                ' separate If.
                If lstIntegration.SelectedIndex = 0 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method1")
                If lstIntegration.SelectedIndex = 1 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method2")
                If lstIntegration.SelectedIndex = 2 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method3")
                If lstIntegration.SelectedIndex = 3 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method4")
                If lstIntegration.SelectedIndex = 4 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method5")
                If lstIntegration.SelectedIndex = 5 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method6")
                If lstIntegration.SelectedIndex = 6 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method7")
                If lstIntegration.SelectedIndex = 7 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method8")
                If lstIntegration.SelectedIndex = 8 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method9")
                If lstIntegration.SelectedIndex = 9 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method10")
                If lstIntegration.SelectedIndex = 10 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method11")
                If lstIntegration.SelectedIndex = 11 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method12")
                If lstIntegration.SelectedIndex = 12 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method13")
                If lstIntegration.SelectedIndex = 13 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method14")
                If lstIntegration.SelectedIndex = 14 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method15")
                If lstIntegration.SelectedIndex = 15 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method16")
                If lstIntegration.SelectedIndex = 16 Then Header = MyParent._lang.GetLangVal("frmfarbe", "CIE Method17")
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                Header = MyParent._lang.GetLangVal("General", "Probe") + " : " + txtProbe.Text
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                ' The printed name comes from the document's own PrinterSettings, so it shows the
                ' printer this job goes to.
                Header = MyParent._lang.GetLangVal("General", "Printer") + " : " + PrintDocument2.PrinterSettings.PrinterName
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                ' The second thickness is printed only when RGBThickness is positive. At zero or
                ' below, only FirstCuvette is shown.
                If MyParent._Color_Settings.RGBThickness > 0 Then
                    Header = MyParent._lang.GetLangVal("frmFarbe", "Schichtdicke") + " " + FirstCuvette + " mm, " + MyParent._lang.GetLangVal("frmFarbe", "Dicke") + " " + MyParent._Color_Settings.RGBThickness.ToString(CI) + " mm"
                    e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)

                Else
                    Header = MyParent._lang.GetLangVal("frmFarbe", "Schichtdicke") + " " + FirstCuvette + " mm"
                    e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                End If
                Y = Y + H1 * 1.2
                ' "0" darf nicht auf die Kommastelle runtergerundet werden ----22.06.2009

                ' The 2-decimal rounding applies to the printed text only; the X, Y, Z values in
                ' FF keep their full precision for later reads.
                Header = "Color XYZ" + Kuerzel + " : " + Math.Round(FF(0)(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(FF(1)(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(FF(2)(VarPos)(KuevettenIndex), 2).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                ' Unlike XYZ above, the L*a*b* values are printed without rounding and show all
                ' the digits ToString gives.
                Header = "Color L*a*b*" + Kuerzel + " : " + LStern(VarPos)(KuevettenIndex).ToString(CI) + "; " + aStern(VarPos)(KuevettenIndex).ToString(CI) + "; " + bStern(VarPos)(KuevettenIndex).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                ' These RGB values also fill the swatch below, so the printed numbers and the
                ' colour shown come from the same entries.
                Header = "Color RGB(" + MyParent._Color_Settings.RGBText + ") : " + RGB(0)(VarPos).ToString(CI) + "; " + RGB(1)(VarPos).ToString(CI) + "; " + RGB(2)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                Header = "Color HSB : " + HSB(0)(VarPos).ToString(CI) + "; " + HSB(1)(VarPos).ToString(CI) + "; " + HSB(2)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                Header = "Color HSL : " + HSL(0)(VarPos).ToString(CI) + "; " + HSL(1)(VarPos).ToString(CI) + "; " + HSL(2)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                Header = "Color YUV  : " + YUV(0)(VarPos).ToString(CI) + "; " + YUV(1)(VarPos).ToString(CI) + "; " + YUV(2)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                ' The label says CYMK, but the four values are printed in CMYK array order 0 to 3.
                Header = "Color CYMK : " + CMYK(0)(VarPos).ToString(CI) + "; " + CMYK(1)(VarPos).ToString(CI) + "; " + CMYK(2)(VarPos).ToString(CI) + "; " + CMYK(3)(VarPos).ToString(CI)

                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                Header = MyParent._lang.GetLangVal("frmfarbe", "Munsell") + " : " + mFarbe
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)

                'Farbvergleich:
                X = 354
                ' The box starts 90 above the current Y and is 300 wide and 400 high, so it spans
                ' Y - 90 to Y + 310. With X = 354 it runs from 354 to 654.
                Dim rect As New Rectangle(CInt(X), CInt(Y) - 90, 300, 400)
                ' The pen is disposed when the Using block ends. The divider at X + 100 = 454
                ' covers the box's full height (Y - 90 to Y + 310) and leaves a left column 100
                ' wide.
                Using myPen As New System.Drawing.Pen(Drawing.Color.Black, 2)
                    e.Graphics.DrawRectangle(myPen, rect)
                    'und in der Mitte aufteilen
                    e.Graphics.DrawLine(myPen, CSng(X + 100), CSng(Y - 90), CSng(X + 100), CSng(Y + 310))
                End Using
                X = X + 100
                ' Color.FromArgb throws ArgumentException if any component is outside 0 to 255.
                ' The Catch below then logs the error and ends the page.
                Using myBrush As New System.Drawing.SolidBrush(Drawing.Color.FromArgb(RGB(0)(VarPos), RGB(1)(VarPos), RGB(2)(VarPos)))
                    ' X is already 454 here, so the swatch starts at 464 and ends at 644, 10
                    ' inside the box's right edge at 654. Vertically it runs from Y - 80 to Y +
                    ' 300, 10 inside the box top and bottom.
                    Dim rect2 As New Rectangle(X + 10, Y - 80, 180, 380)
                    e.Graphics.FillRectangle(myBrush, rect2)
                End Using

                ' Only one page is ever printed. Clearing this flag tells the print system the job
                ' is done.
                e.HasMorePages = False
            End Using

        Catch exc As Exception
            ' HasMorePages is cleared here as well, so a failing page ends the job instead of
            ' calling this handler again.
            WriteError("Sub PrintDocument2_PrintPage, Seite = " + Seite.ToString(CI), exc)
            e.HasMorePages = False
        End Try
        MyParent.SetFormLanguage()

    End Sub

    ''' <summary>
    ''' Putting Seite back to 0 when a PrintDocument3 job ends makes the next page from this handler
    ''' start numbering at 1.
    ''' </summary>
    Private Sub PrintDocument3_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument3.EndPrint
        Seite = 0
    End Sub
    ''' <summary>
    ''' Lays out a certificate on a single page, in the same way as PrintDocument2_PrintPage. It
    ''' shows sample, printer, company, operator and layer thickness, and then one measurement
    ''' picked by lstFarbmessung in bold. Below that come RGB and CMYK lines in the smaller Font10
    ''' and a framed swatch of the RGB colour.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage

        Try

            PrintDocument3.DocumentName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            PrintDocument3.DefaultPageSettings.Margins.Top = 0
            PrintDocument3.DefaultPageSettings.Margins.Left = 0
            PrintDocument3.DefaultPageSettings.Margins.Right = 725
            PrintDocument3.DefaultPageSettings.Landscape = False
            PrintDocument3.PrinterSettings.DefaultPageSettings.Landscape = False
            MyParent.SetProtocolLanguage()

            Using PrintBrush As New SolidBrush(Color.Black)
                Dim QSize As SizeF = e.Graphics.MeasureString("TEST", Font16)
                Dim H0 As Double = QSize.Height
                QSize = e.Graphics.MeasureString("TEST", Font12IT)
                Dim H1 As Double = QSize.Height
                ' H2 is the Font10 line height. It sets the spacing of the smaller RGB and CMYK
                ' lines near the end.
                QSize = e.Graphics.MeasureString("TEST", Font10)
                Dim H2 As Double = QSize.Height
                Dim X As Double = 0
                Dim Y As Double = 0
                Dim Header As String = String.Empty

                AnzahlSeiten = 1
                Dim start() As Double

                Seite += 1
                If MyParent._Printer.UseGUID = True Then
                    ' In the UseGUID branch, "Farb-Zertifikat" is passed as the extra text
                    ' argument in place of String.Empty, which the PrintDocument2 report passes
                    ' there.
                    start = MyParent.PreparePrintA(PrintDocument3, e, "ColourMeasurement", "Farb-Zertifikat", Seite, AnzahlSeiten, String.Empty, True)

                Else
                    start = MyParent.PreparePrintA(PrintDocument3, e, String.Empty, Seite, AnzahlSeiten, String.Empty, True)

                End If

                X = CSng(start(0))
                Y = CSng(start(1))


                'Überschrift
                Header = MyParent._lang.GetLangVal("frmFarbe", "Farb-Zertifikat")
                e.Graphics.DrawString(Header, Font16, PrintBrush, X, Y)
                Y += H0 + H1


                'wir brauchen Mindesteinstellungen:
                X = 60
                Header = MyParent._lang.GetLangVal("General", "Probe") + " : " + txtProbe.Text
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2
                Header = MyParent._lang.GetLangVal("General", "Printer") + " : " + PrintDocument3.PrinterSettings.PrinterName
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                ' Company_Name is added after the localized lead-in text, separated by a single
                ' space.
                Header = MyParent._lang.GetLangVal("Print", "S1Z5") 'Quariria Messgeräte von 
                Header += " " + MyParent._MN_User.Company_Name
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                Header = MyParent._lang.GetLangVal("PR", "Operator")
                Header += " " + MyParent._MN_User.User_Name
                e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                Y = Y + H1 * 1.2

                If MyParent._Color_Settings.RGBThickness > 0 Then
                    Header = MyParent._lang.GetLangVal("frmFarbe", "Schichtdicke") + " " + FirstCuvette + " mm, " + MyParent._lang.GetLangVal("frmFarbe", "Dicke") + " " + MyParent._Color_Settings.RGBThickness.ToString(CI) + " mm"
                    e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)

                    ' Both thickness branches leave a gap of three H1 lines before the bold
                    ' measurement line.
                    Y = Y + 3 * H1

                Else
                    Header = MyParent._lang.GetLangVal("frmFarbe", "Schichtdicke") + " " + FirstCuvette + " mm"
                    e.Graphics.DrawString(Header, Font12Normal, PrintBrush, X, Y)
                    Y = Y + 3 * H1
                End If
                ' Each selection is a separate If and none stop the others, so the last one that
                ' matches sets Header. The Trubgrenze test comes after most of the numbered
                ' checks. If Trubgrenze equals one of them, the ASTM text replaces it, and only
                ' indices 11, 18 and 19 are checked later.
                If lstFarbmessung.SelectedIndex = 0 Then
                    Header = "CIE L*a*b* (DIN 5033, CIE S 002): " + Math.Round(LStern(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(aStern(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(bStern(VarPos)(KuevettenIndex), 2).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 1 Then
                    ' L* is indexed by KuevettenIndex, but u* and v* are indexed only by VarPos.
                    Header = "CIE L*u*v* (DIN 5033, CIE S 002): " + Math.Round(LStern(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(ustern(VarPos), 2).ToString(CI) + "; " + Math.Round(vstern(VarPos), 2).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 4 Then
                    Header = "Hunter Lab (Hunter Lab 1966): " + Math.Round(HunterL(VarPos), 2).ToString(CI) + "; " + Math.Round(Huntera(VarPos), 2).ToString(CI) + "; " + Math.Round(Hunterb(VarPos), 2).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 5 Then
                    ' The Pt-Co value is printed as the ready-made string in strPtCoFarbZahl, with
                    ' its unit added after it.
                    Header = "Pt-Co Color Index (ASTM D 5386-05): " & strPtCoFarbZahl(VarPos) & " mg/l Pt"
                End If
                If lstFarbmessung.SelectedIndex = 6 Then
                    Header = "Gardner Color (EN ISO 4630-2, ASTM D6166): " & GardnerFarbzahl(VarPos).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 15 Then Header = "Hess-Ives Color (DGK F 050.2): " + HI(VarPos).ToString(CI)
                If lstFarbmessung.SelectedIndex = 2 Then
                    Header = "Color XYZ (DIN 5033, CIE S 002): " + Math.Round(FF(0)(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(FF(1)(VarPos)(KuevettenIndex), 2).ToString(CI) + "; " + Math.Round(FF(2)(VarPos)(KuevettenIndex), 2).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 7 Then
                    ' For Saybolt the whole line, label included, comes from SayboltString.
                    Header = SayboltString(VarPos)
                End If
                If lstFarbmessung.SelectedIndex = 12 Then Header = "Beer Color (EBC MEBAK 2.13.2): " + EBC(VarPos).ToString(CI)
                If lstFarbmessung.SelectedIndex = 13 Then Header = "ICUMSA 420 Sugar Score (GS 1/3-79: " + ICUMSA(VarPos).ToString(CI)
                If lstFarbmessung.SelectedIndex = 14 Then Header = "Yellowness-Index (ASTM E313-05): " + YI(VarPos).ToString(CI)
                If lstFarbmessung.SelectedIndex = 8 Then Header = "Iodine Color Index (DIN 6162-A): " + IodFarbZahl(VarPos).ToString(CI) + " mg/100 ml I2"
                If lstFarbmessung.SelectedIndex = 16 Then
                    Header = "Ph. Eur. Color (2.02.02): " & PhEurString(VarPos)
                End If
                If lstFarbmessung.SelectedIndex = 17 Then
                    Header = "USP Color Index (USP 26 <631>: " & USPString(VarPos)
                End If
                If lstFarbmessung.SelectedIndex = 3 Then
                    ' These three values are rounded to 4 decimals instead of the 2 used
                    ' elsewhere, because they are fractions.
                    Header = "CIE yxz (DIN 5033, CIE S 002): " + Math.Round(Fn(0)(VarPos)(KuevettenIndex), 4).ToString(CI) + "; " + Math.Round(Fn(1)(VarPos)(KuevettenIndex), 4).ToString(CI) + "; " + Math.Round(Fn(2)(VarPos)(KuevettenIndex), 4).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = Trubgrenze Then
                    ' ASTMString supplies the label, and the numeric ASTMWert follows in
                    ' parentheses.
                    Header = ASTMString(VarPos).ToString + " (" + ASTMWert(VarPos).ToString(CI) + ")"
                End If
                If lstFarbmessung.SelectedIndex = 11 Then
                    Header = "ADMI Color (APHA/AWWA 2120E) : " + ADMIZahl(VarPos).ToString(CI) + " mg/l Pt"
                End If
                If lstFarbmessung.SelectedIndex = 18 Then
                    Header = "DIN99 L = " + Math.Round(L99(VarPos), 2).ToString(CI) + ",a = " + Math.Round(a99(VarPos), 2).ToString(CI) + ", b = " + Math.Round(b99(VarPos), 2).ToString(CI)
                End If
                If lstFarbmessung.SelectedIndex = 19 Then
                    ' The label text is localized, while the X, Y and Z parts are fixed text, each
                    ' rounded to 2 decimals.
                    Header = MyParent._lang.GetLangVal("frmFarbe", "KolorimetrischeDichte") + " X = " + Math.Round(DXYZ(0)(VarPos), 2).ToString(CI) + ",Y = " + Math.Round(DXYZ(1)(VarPos), 2).ToString(CI) + ", Z = " + Math.Round(DXYZ(2)(VarPos), 2).ToString(CI)
                End If
                ' Only the chosen measurement is drawn in Font12Bold. It is followed by a gap of
                ' two H1 lines.
                e.Graphics.DrawString(Header, Font12Bold, PrintBrush, X, Y)
                Y = Y + 2 * H1

                Header = "Color RGB(" + MyParent._Color_Settings.RGBText + ") : " + RGB(0)(VarPos).ToString(CI) + "; " + RGB(1)(VarPos).ToString(CI) + "; " + RGB(2)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font10, PrintBrush, X, Y)
                Y = Y + H2 * 1.2

                Header = "Color CYMK : " + CMYK(0)(VarPos).ToString(CI) + "; " + CMYK(1)(VarPos).ToString(CI) + "; " + CMYK(2)(VarPos).ToString(CI) + "; " + CMYK(3)(VarPos).ToString(CI)
                e.Graphics.DrawString(Header, Font10, PrintBrush, X, Y)
                ' The large gap of nine Font10 lines moves Y down so that the box drawn 118 above
                ' it still sits below the text.
                Y = Y + 9 * H2

                'Farbvergleich:
                X = 354
                ' The box spans Y - 118 to Y + 282, which is 400 high, and runs from 354 to 654.
                ' The divider below uses the same top and bottom.
                Dim rect As New Rectangle(CInt(X), CInt(Y) - 118, 300, 400)
                Using myPen As New System.Drawing.Pen(Drawing.Color.Black, 2)

                    e.Graphics.DrawRectangle(myPen, rect)
                    'und in der Mitte aufteilen
                    e.Graphics.DrawLine(myPen, CSng(X + 100), CSng(Y - 118), CSng(X + 100), CSng(Y + 282))
                End Using

                ' From X = 454 the swatch starts at 464 and ends at 644, 10 inside the right edge.
                ' Its bottom at Y + 272 sits 10 above the box bottom at Y + 282.
                X = X + 100
                ' An RGB component outside 0 to 255 makes FromArgb throw. The error is then logged
                ' with Seite and the job stops.
                Using myBrush As New System.Drawing.SolidBrush(Drawing.Color.FromArgb(RGB(0)(VarPos), RGB(1)(VarPos), RGB(2)(VarPos)))

                    ' The top edge is Y + 10 - 118, that is Y - 108. With a height of 380 the swatch
                    ' reaches Y + 272.
                    Dim rect2 As New Rectangle(X + 10, CInt(Y + 10) - 118, 180, 380)
                    e.Graphics.FillRectangle(myBrush, rect2)

                    e.HasMorePages = False

                End Using
            End Using

        Catch exc As Exception
            ' The job also ends on an error. SetFormLanguage below still runs because it is
            ' outside the Try.
            WriteError("Sub PrintDocument3_PrintPage, Seite = " + Seite.ToString(CI), exc)
            e.HasMorePages = False
        End Try
        MyParent.SetFormLanguage()
    End Sub

End Class
