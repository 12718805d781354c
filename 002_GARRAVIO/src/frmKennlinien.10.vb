' Prints a one-page protocol listing per-wavelength signal and noise statistics for five
' wavelengths. PrintDocument4_PrintPage switches the parent to protocol language, lets
' MyParent.PreparePrintA draw the page header and return the start position, then writes the
' device, user and measurement header lines and one result block per wavelength. Each block reads
' parallel form-level arrays: WLS for the wavelength, Ergebnis1..Ergebnis5 and
' RefErgebnis1..RefErgebnis5 for raw values, SN and RefSN for percentages, and dExt for
' deviations. The page counter Seite and the chkStatistik and WithCuvette flags decide what is
' printed, and the form language is restored afterwards.
Imports System.Drawing.Printing
Imports System.Drawing
Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the call that raises Seite to 1 draws anything, so Seite must be 0 when printing
    ''' starts. HasMorePages is never set to True, so the job ends after this page.
    ''' </summary>
    Private Sub PrintDocument4_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument4.PrintPage

        ' Declared outside the Try so the Finally block can clear it.
        Dim Pos As Double()
        ' Held locally so the many GetLangVal calls below read from one reference, which is
        ' released in Finally.
        Dim _lang As clsSprachverwaltung = MyParent._lang
        ' The only brush used for all text on the page; it is created before the Try so Finally
        ' can always dispose it.
        Dim drawbrush As New SolidBrush(Color.Black)
        Try

            Dim drawString As String
            Dim xPos As Single
            Dim yPos As Single
            Dim HeightZeile, HeightZeileBold As Single

            ' The page settings are rewritten on every PrintPage call, with portrait orientation
            ' set on both the document and its printer settings.
            PrintDocument4.DocumentName = Überschrift2
            PrintDocument4.DefaultPageSettings.Margins.Top = 0
            PrintDocument4.DefaultPageSettings.Margins.Left = 0

            PrintDocument4.DefaultPageSettings.Margins.Right = 725

            PrintDocument4.DefaultPageSettings.Landscape = False
            PrintDocument4.PrinterSettings.DefaultPageSettings.Landscape = False

            ' The protocol language is switched on before any GetLangVal call below, and
            ' MyParent.SetFormLanguage after the Try switches it back, whether printing succeeded
            ' or failed.
            MyParent.SetProtocolLanguage()

            ' The height of a sample string gives the line height for each font; all vertical
            ' steps below are multiples of these two values, so changing Font12Bold or Font10
            ' rescales the spacing.
            HeightZeileBold = e.Graphics.MeasureString("TEST", Font12Bold).Height
            HeightZeile = e.Graphics.MeasureString("TEST", Font10).Height

            'Seite 1 drucken
            Seite += 1
            ' Seite is a form-level counter incremented just above on every call, so a second
            ' PrintPage call in the same job draws nothing.
            If Seite = 1 Then
                ' The two PreparePrintA overloads differ only in title arguments; either way the
                ' returned array holds the start x in Pos(0) and the start y in Pos(1).
                If MyParent._Printer.UseGUID Then
                    Pos = MyParent.PreparePrintA(PrintDocument4, e, "Print Devive Test", "Signal to Noise Ration", 1, 1, MyParent.mnWartung.Text, True)
                Else
                    Pos = MyParent.PreparePrintA(PrintDocument4, e, "", 1, 1, MyParent.mnWartung.Text, True)
                End If
                ' Read after PreparePrintA so it picks up the identifier MyParent stored during
                ' that call.
                Guid = MyParent.Last_Guid
                xPos = Pos(0)
                yPos = Pos(1)

                Dim Ext As String

                ' Ext is the unit suffix appended to every statistic and Delta value on the page,
                ' taken from the frmStatistik language section.
                Ext = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
                '-------------------------------------------------------------------------------
                'Überschrift "Abgleich des Photometer" drucken
                drawString = Überschrift2
                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)
                ' Three bold line heights separate the heading from the header lines that follow.
                yPos += 3 * HeightZeileBold
                '--------------------------------------------------------------------------------
                'Seriennr. drucken
                drawString = _lang.GetLangVal("General", "PhotometerSN")
                ' Each header line joins a translated label and a value with one space, is drawn
                ' at the header x, and then advances y by 1.5 normal line heights.
                drawString = drawString & " " & MyParent._Geraet.Seriennummer
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                yPos += 1.5 * HeightZeile
                '-------------------------------------------------------------------------------
                'Firma drucken
                drawString = _lang.GetLangVal("Print", "S1Z5")
                Dim name As String

                name = MyParent._MN_User.Company_Name
                drawString = drawString & " " & name
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                yPos += 1.5 * HeightZeile
                '--------------------------------------------------------------------------------
                'USER ID drucken
                drawString = _lang.GetLangVal("PR", "Operator")
                drawString = drawString & " " & MyParent._MN_User.User_Name
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                yPos += 1.5 * HeightZeile
                '---------------------------------------------------------------------------------
                'Luft  oder gegen Kovette
                If Not WithCuvette Then
                    ' Exactly one of the two measurement-mode texts is printed, chosen by
                    ' WithCuvette, so the header always has the same number of lines.
                    drawString = _lang.GetLangVal("frmScandaten", "chkLuft")
                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                    yPos += 1.5 * HeightZeile
                Else
                    drawString = _lang.GetLangVal("frmKennlinien", "GegenCalCuvette")
                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                    yPos += 1.5 * HeightZeile
                End If
                '---------------------------------------------------------------------------------
                'N und Alpha

                drawString = "N = 50 ,  "
                ' The N and alpha line is drawn in three pieces because the middle piece uses
                ' Font10Symbol; each piece starts where the measured width of the previous one
                ' ends.
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                xPos = xPos + e.Graphics.MeasureString(drawString, Font10).Width

                drawString = "a"
                e.Graphics.DrawString(drawString, Font10Symbol, drawbrush, xPos, yPos)
                xPos = xPos + e.Graphics.MeasureString(drawString, Font10Symbol).Width

                drawString = " = 95%"
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                ' From here on every result block starts at a fixed x of 60 instead of Pos(0), and
                ' indented lines are measured from this value.
                xPos = 60

                ' Three normal line heights separate the header from the first wavelength block.
                yPos = yPos + 3 * HeightZeile
                '----------------------------------------------------------------------------------
                If SN(0)(0) >= 0.01 Then
                    ' Percentages below 0.01 are replaced by a fixed text. For example, SN(0)(0) =
                    ' 0.005 prints "..., s = <s> , < 0.01 %" with no percent value, while 0.02
                    ' prints "... s = <s> = 0.02 %". In each Ergebnis array, index 0 supplies I0,
                    ' index 2 supplies s and index 1 supplies Max-Min.
                    drawString = WLS(0) & " nm : " & _
                    "I0 = " & Ergebnis1(0).ToString(CI) & " , s = " & Ergebnis1(2).ToString(CI) & " = " & SN(0)(0).ToString(CI) & " %"
                Else
                    drawString = WLS(0) & " nm : " & _
                    "I0 = " & Ergebnis1(0).ToString(CI) & " , s = " & Ergebnis1(2).ToString(CI) & " , < 0.01 %"
                End If
                ' Max-Min is appended after the percent part in both branches, so it always ends
                ' the bold heading line.
                drawString = drawString & " , Max-Min = " & Ergebnis1(1).ToString(CI)

                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)

                ' The reference row (measured on all but a UV/VIS photometer): for the first
                ' wavelength even if chkStatistik is off, for the other four only when it is checked.
                If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then

                    yPos += 1.2 * HeightZeileBold

                    ' Indenting by the width of the "<wavelength> nm : " prefix, measured in
                    ' Font12Normal, lines the reference row up after the wavelength label of the
                    ' bold line above.
                    xPos = xPos + e.Graphics.MeasureString(WLS(0) & " nm : ", Font12Normal).Width
                    ' The reference row uses the same layout as the heading but reads RefErgebnis1
                    ' and RefSN(0), and it has no "< 0.01 %" branch, so small reference values are
                    ' printed as numbers.
                    drawString = "I0(ref) = " & RefErgebnis1(0).ToString(CI) & " , s(ref) = " & RefErgebnis1(2).ToString(CI) & " = " & RefSN(0)(0).ToString(CI) & " %"

                    drawString = drawString & " , Max-Min = " & RefErgebnis1(1).ToString(CI)

                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                    yPos = yPos + 1.2 * HeightZeile
                    xPos = 60

                End If

                ' For the first wavelength only the statistic line depends on chkStatistik; the
                ' reference row above does not. For wavelengths 2 to 5 both depend on it.
                If chkStatistik.Checked Then
                    ' On a UV_VIS device y has not moved since the bold heading, so it steps down
                    ' one bold line height first to keep the statistic line from overlapping it.
                    If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then yPos += 1.2 * HeightZeileBold
                    'Statistische werte allgemein
                    drawString = _lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & SN(0)(1).ToString(CI) & " " & Ext
                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                End If

                ' The Delta line follows either the statistic line, the reference row or the
                ' heading, depending on the flags, and always comes 1.5 normal line heights lower.
                yPos += 1.5 * HeightZeile
                '-------------------------------------------------------------------------
                'Testabweichungen der Einzelnen Standardabweichungen
                If dExt(0)(0) = 0 Then
                    ' dExt is indexed as dExt(level)(wavelength), where level 0, 1 and 2 belong to
                    ' the 0.5, 1.0 and 2.0 labels. A value of exactly 0 prints "< 1 m" followed by
                    ' Ext instead of the number. For example, dExt values 0, 2 and 0 give "Delta <
                    ' 1 m<Ext> (0.5 <Ext>), 2 m<Ext> (1.0 <Ext>),  < 1 m<Ext> (2.0 <Ext>)".
                    drawString = "Delta < 1 m" & Ext & " (0.5 " & Ext & "), "
                Else
                    drawString = "Delta " & dExt(0)(0).ToString(CI) & " m" & Ext & " (0.5 " & Ext & "), "
                End If

                If dExt(1)(0) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (1.0 " & Ext & "), "
                Else
                    drawString = drawString & dExt(1)(0).ToString(CI) & " m" & Ext & " (1.0 " & Ext & "), "
                End If

                If dExt(2)(0) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (2.0 " & Ext & ")"
                Else
                    drawString = drawString & dExt(2)(0).ToString(CI) & " m" & Ext & " (2.0 " & Ext & ")"
                End If

                ' xPos is 60 again at this point, so the Delta line gets the same indent as the
                ' reference row.
                xPos = xPos + e.Graphics.MeasureString(WLS(0) & " nm : ", Font12Normal).Width
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                ' Each block ends by returning x to 60 and moving down two bold line heights to
                ' start the next wavelength.
                xPos = 60
                yPos = yPos + 2 * HeightZeileBold
                '----------------------------------------------------------------------------------------
                If SN(1)(0) >= 0.01 Then
                    ' The second block repeats the first with WLS(1), Ergebnis2 and SN(1), and
                    ' reads column 1 of dExt.
                    drawString = WLS(1) & " nm : " & _
                    "I0 = " & Ergebnis2(0).ToString(CI) & " , s = " & Ergebnis2(2).ToString(CI) & " = " & SN(1)(0).ToString(CI) & " %"
                Else
                    drawString = WLS(1) & " nm : " & _
                    "I0 = " & Ergebnis2(0).ToString(CI) & " , s = " & Ergebnis2(2).ToString(CI) & " , < 0.01 %"
                End If

                drawString = drawString & " , Max-Min = " & Ergebnis2(1).ToString(CI)
                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)

                ' Unlike the first block, the reference row here is printed only when chkStatistik
                ' is checked and the device is not UV_VIS.
                If chkStatistik.Checked Then
                    If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                        ' This uses the normal line height, while the first block steps 1.2 bold
                        ' line heights before its reference row, so the spacing differs slightly
                        ' between blocks.
                        yPos = yPos + 1.2 * HeightZeile
                        xPos = xPos + e.Graphics.MeasureString(WLS(1) & " nm : ", Font12Normal).Width

                        drawString = "I0(ref) = " & RefErgebnis2(0).ToString(CI) & " , s(ref) = " & RefErgebnis2(2).ToString(CI) & " = " & RefSN(1)(0).ToString(CI) & " %"

                        drawString = drawString & " , Max-Min = " & RefErgebnis2(1).ToString(CI)
                        e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                        xPos = 60
                    End If

                    ' The statistic line is always drawn at x = 60: the reference branch resets
                    ' xPos, and without that branch xPos was never moved.
                    yPos = yPos + 1.2 * HeightZeile
                    'Statistische werte allgemein
                    drawString = _lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & SN(1)(1).ToString(CI) & " " & Ext

                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                End If

                ' Blocks 2 to 5 step 1.5 bold line heights before the Delta line, while the first
                ' block steps 1.5 normal ones.
                yPos += 1.5 * HeightZeileBold
                '-------------------------------------------------------------------------
                'Testabweichungen der Einzelnen Standardabweichungen
                If dExt(0)(1) = 0 Then
                    drawString = "Delta < 1 m" & Ext & " (0.5 " & Ext & "), "
                Else
                    drawString = "Delta " & dExt(0)(1).ToString(CI) & " m" & Ext & " (0.5 " & Ext & "), "
                End If

                If dExt(1)(1) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (1.0 " & Ext & "), "
                Else
                    drawString = drawString & dExt(1)(1).ToString(CI) & " m" & Ext & " (1.0 " & Ext & "), "
                End If

                If dExt(2)(1) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (2.0 " & Ext & ")"
                Else
                    drawString = drawString & dExt(2)(1).ToString(CI) & " m" & Ext & " (2.0 " & Ext & ")"
                End If

                ' The indent is measured from the current wavelength's own label, so a longer WLS
                ' value shifts its Delta line further right.
                xPos = xPos + e.Graphics.MeasureString(WLS(1) & " nm : ", Font12Normal).Width
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                xPos = 60
                ' Same block-end spacing as after the first and second blocks.
                yPos = yPos + 2 * HeightZeileBold
                '----------------------------------------------------------------------------------------
                If SN(2)(0) >= 0.01 Then
                    ' The third block uses WLS(2), Ergebnis3, RefErgebnis3, SN(2), RefSN(2) and
                    ' column 2 of dExt. The same index pattern continues for blocks four and five.
                    drawString = WLS(2) & " nm : " & _
                    "I0 = " & Ergebnis3(0).ToString(CI) & " , s = " & Ergebnis3(2).ToString(CI) & " = " & SN(2)(0).ToString(CI) & " %"
                Else
                    drawString = WLS(2) & " nm : " & _
                    "I0 = " & Ergebnis3(0).ToString(CI) & " , s = " & Ergebnis3(2).ToString(CI) & " , < 0.01 %"
                End If
                drawString = drawString & " , Max-Min = " & Ergebnis3(1).ToString(CI)

                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)

                ' The statistic value printed below is SN(2)(1), the second column of the same SN
                ' row whose first column supplies the percentage in the heading.
                If chkStatistik.Checked Then
                    If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                        yPos = yPos + 1.2 * HeightZeile
                        xPos = xPos + e.Graphics.MeasureString(WLS(2) & " nm : ", Font12Normal).Width

                        drawString = "I0(ref) = " & RefErgebnis3(0).ToString(CI) & " , s(ref) = " & RefErgebnis3(2).ToString(CI) & " = " & RefSN(2)(0).ToString(CI) & " %"

                        drawString = drawString & " , Max-Min = " & RefErgebnis3(1).ToString(CI)

                        e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                        xPos = 60
                    End If
                    yPos = yPos + 1.2 * HeightZeile
                    'Statistische werte allgemein
                    drawString = _lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & SN(2)(1).ToString(CI) & " " & Ext

                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                End If

                yPos += 1.5 * HeightZeileBold
                '-------------------------------------------------------------------------
                'Testabweichungen der Einzelnen Standardabweichungen
                If dExt(0)(2) = 0 Then
                    drawString = "Delta < 1 m" & Ext & " (0.5 " & Ext & "), "
                Else
                    drawString = "Delta " & dExt(0)(2).ToString(CI) & " m" & Ext & " (0.5 " & Ext & "), "
                End If

                If dExt(1)(2) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (1.0 " & Ext & "), "
                Else
                    drawString = drawString & dExt(1)(2).ToString(CI) & " m" & Ext & " (1.0 " & Ext & "), "
                End If

                If dExt(2)(2) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (2.0 " & Ext & ")"
                Else
                    drawString = drawString & dExt(2)(2).ToString(CI) & " m" & Ext & " (2.0 " & Ext & ")"
                End If

                xPos = xPos + e.Graphics.MeasureString(WLS(2) & " nm : ", Font12Normal).Width
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                xPos = 60
                ' No bounds check is made before the blocks, so WLS, SN and RefSN must hold at
                ' least five entries and each dExt row five columns, or an index exception ends
                ' the page through the Catch.
                yPos = yPos + 2 * HeightZeileBold
                '----------------------------------------------------------------------------------------
                If SN(3)(0) >= 0.01 Then
                    drawString = WLS(3) & " nm : " & _
                    "I0 = " & Ergebnis4(0).ToString(CI) & " , s = " & Ergebnis4(2).ToString(CI) & " = " & SN(3)(0).ToString(CI) & " %"
                Else
                    drawString = WLS(3) & " nm : " & _
                    "I0 = " & Ergebnis4(0).ToString(CI) & " , s = " & Ergebnis4(2).ToString(CI) & " , < 0.01 %"
                End If

                drawString = drawString & " , Max-Min = " & Ergebnis4(1).ToString(CI)

                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)

                If chkStatistik.Checked Then

                    If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                        yPos = yPos + 1.2 * HeightZeile
                        ' As in the other blocks, the reference row is indented by the label width
                        ' and xPos is put back to 60 right after drawing it.
                        xPos = xPos + e.Graphics.MeasureString(WLS(3) & " nm : ", Font12Normal).Width

                        drawString = "I0(ref) = " & RefErgebnis4(0).ToString(CI) & " , s(ref) = " & RefErgebnis4(2).ToString(CI) & " = " & RefSN(3)(0).ToString(CI) & " %"

                        drawString = drawString & " , Max-Min = " & RefErgebnis4(1).ToString(CI)
                        e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                        xPos = 60
                    End If

                    yPos = yPos + 1.2 * HeightZeile
                    'Statistische werte allgemein
                    drawString = _lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & SN(3)(1).ToString(CI) & " " & Ext

                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                End If

                yPos += 1.5 * HeightZeileBold
                '-------------------------------------------------------------------------
                'Testabweichungen der Einzelnen Standardabweichungen
                If dExt(0)(3) = 0 Then
                    drawString = "Delta < 1 m" & Ext & " (0.5 " & Ext & "), "
                Else
                    drawString = "Delta " & dExt(0)(3).ToString(CI) & " m" & Ext & " (0.5 " & Ext & "), "
                End If

                If dExt(1)(3) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (1.0 " & Ext & "), "
                Else
                    drawString = drawString & dExt(1)(3).ToString(CI) & " m" & Ext & " (1.0 " & Ext & "), "
                End If

                If dExt(2)(3) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (2.0 " & Ext & ")"
                Else
                    drawString = drawString & dExt(2)(3).ToString(CI) & " m" & Ext & " (2.0 " & Ext & ")"
                End If

                xPos = xPos + e.Graphics.MeasureString(WLS(3) & " nm : ", Font12Normal).Width
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                xPos = 60
                ' This is the last block-end step; the fifth block is not followed by one, because
                ' nothing is printed after it.
                yPos = yPos + 2 * HeightZeileBold
                '----------------------------------------------------------------------------------------
                If SN(4)(0) >= 0.01 Then
                    drawString = WLS(4) & " nm : " & _
                    "I0 = " & Ergebnis5(0).ToString(CI) & " , s = " & Ergebnis5(2).ToString(CI) & " = " & SN(4)(0).ToString(CI) & " %"
                Else
                    drawString = WLS(4) & " nm : " & _
                    "I0 = " & Ergebnis5(0).ToString(CI) & " , s = " & Ergebnis5(2).ToString(CI) & " , < 0.01 %"
                End If

                drawString = drawString & " , Max-Min = " & Ergebnis5(1).ToString(CI)

                ' The fifth wavelength uses WLS(4), Ergebnis5, RefErgebnis5, SN(4), RefSN(4) and
                ' column 4 of dExt.
                e.Graphics.DrawString(drawString, Font12Bold, drawbrush, xPos, yPos)

                If chkStatistik.Checked Then

                    If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                        yPos = yPos + 1.2 * HeightZeile
                        xPos = xPos + e.Graphics.MeasureString(WLS(4) & " nm : ", Font12Normal).Width

                        drawString = "I0(ref) = " & RefErgebnis5(0).ToString(CI) & " , s(ref) = " & RefErgebnis5(2).ToString(CI) & " = " & RefSN(4)(0).ToString(CI) & " %"

                        drawString = drawString & " , Max-Min = " & RefErgebnis5(1).ToString(CI)
                        e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                        xPos = 60
                    End If

                    yPos = yPos + 1.2 * HeightZeile
                    'Statistische werte allgemein
                    drawString = _lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & SN(4)(1).ToString(CI) & " " & Ext

                    e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)
                End If

                yPos += 1.5 * HeightZeileBold
                '-------------------------------------------------------------------------
                'Testabweichungen der Einzelnen Standardabweichungen
                If dExt(0)(4) = 0 Then
                    drawString = "Delta < 1 m" & Ext & " (0.5 " & Ext & "), "
                Else
                    drawString = "Delta " & dExt(0)(4).ToString(CI) & " m" & Ext & " (0.5 " & Ext & "), "
                End If

                If dExt(1)(4) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (1.0 " & Ext & "), "
                Else
                    drawString = drawString & dExt(1)(4).ToString(CI) & " m" & Ext & " (1.0 " & Ext & "), "
                End If

                If dExt(2)(4) = 0 Then
                    drawString = drawString & " < 1 m" & Ext & " (2.0 " & Ext & ")"
                Else
                    drawString = drawString & dExt(2)(4).ToString(CI) & " m" & Ext & " (2.0 " & Ext & ")"
                End If

                ' The final Delta line is drawn wherever y ends up; no check is made against the
                ' page height.
                xPos = xPos + e.Graphics.MeasureString(WLS(4) & " nm : ", Font12Normal).Width
                e.Graphics.DrawString(drawString, Font10, drawbrush, xPos, yPos)

                ' Resetting x here has no effect on output, because nothing is drawn after this
                ' block.
                xPos = 60
                '----------------------------------------------------------------------------------------

            End If

        Catch ex As Exception
            ' Any failure while drawing is logged and ends the job after this page; text already
            ' drawn before the exception stays on the page.
            WriteError("Sub PrintDocument4_PrintPage", ex)
            e.HasMorePages = False
        Finally
            ' Cleanup runs on both the success and error paths: the language reference and the
            ' position array are released and the brush is disposed.
            _lang = Nothing
            If Not drawbrush Is Nothing Then
                drawbrush.Dispose()
                drawbrush = Nothing
            End If
            ' Pos still holds the array returned by PreparePrintA until it is cleared here.
            Pos = Nothing
            Pos = Nothing
        End Try

        'reset labels
        MyParent.SetFormLanguage()
    End Sub

End Class
