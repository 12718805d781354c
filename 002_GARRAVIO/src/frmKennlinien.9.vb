' Prints one-page test reports for the device tests and records each print or abort as a message
' through MyParent._Writer.Save_Message. Each PrintPage handler switches to the protocol language,
' asks MyParent.PreparePrintA for a margin array, and draws a header, the serial, company and
' operator lines, the result lines Zeile1 to Zeile6 and a signature line. The handlers then switch
' back to the form language. The shared counter Seite goes up on every PrintPage call, and content
' is drawn only when it reaches 1, so it must be 0 before a job starts. The EndPrint handlers and
' PrintNanocheckResult reset it. PrintSelectedDocument maps a test number to a PrintDocument and
' logs the result.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports GARRAVIO.clsMN_1000aWrapper


Partial Class frmKennlinien
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

    'Declrations

#End Region

#Region "Drucken "

#Region "Kurzprotokoll drucken"

    'Kurzprotokoll drucken
    Private Sub WriteAbortMessage(ByVal TestNr As Integer)

        ' TestNr uses the same numbering as PrintSelectedDocument (0 halogen, 1 UV, 2 stray light,
        ' 3 wavelength, 4 resolution, 5 noise); any other value writes no message.
        Try
            Select Case TestNr
                Case 0
                    MyParent._Writer.Save_Message = "   --- print of halogen lamp aborted"
                Case 1
                    MyParent._Writer.Save_Message = "   --- print of UV lamp test aborted"
                Case 2
                    MyParent._Writer.Save_Message = "   --- print of stray light test aborted"
                Case 3
                    MyParent._Writer.Save_Message = "   --- print of wavelength test aborted"
                Case 4
                    MyParent._Writer.Save_Message = "   --- print of resolution test aborted"
                Case 5
                    MyParent._Writer.Save_Message = "   --- print of noise test aborted"
            End Select
        Catch ex As Exception
            ' The test number is appended so the log shows which abort message failed.
            WriteError("Sub WriteAbortMessage, TestNr = " & TestNr.ToString(CI), ex)
        End Try

    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintNanocheckResult()

        'Declaration
        Dim _DialogResult As DialogResult = DialogResult.None

        Try

            ' Stays empty on the preview path, so the log line after a previewed print ends with
            ' "printed on " and no printer name.
            Dim _Printer As String = String.Empty


            ' The check is an exact equality, so only Ctrl held alone opens the preview;
            ' Ctrl+Shift or no modifier takes the printer dialog path.
            If (ModifierKeys = Keys.Control) Then

                Using _Dialog As New PrintPreviewDialog

                    _Dialog.Document = PrintDocument3
                    _DialogResult = _Dialog.ShowDialog

                End Using

            Else

                Using _Dialog As New PrintDialog
                    ' SetPrintDialogResult prepares the dialog before PrintDocument3 is attached
                    ' and shown.
                    SetPrintDialogResult(_Dialog)

                    _Dialog.Document = PrintDocument3

                    _DialogResult = _Dialog.ShowDialog
                    ' The printer name is read from the dialog's settings after it closes, so it
                    ' reflects the user's choice and feeds the log message below.
                    _Printer = _Dialog.PrinterSettings.PrinterName
                End Using

            End If

            ' Only Cancel and Abort count as aborted; any other result, including one returned by
            ' the preview dialog, sends PrintDocument3 to the printer.
            If _DialogResult = DialogResult.Cancel Or _DialogResult = DialogResult.Abort Then
                MyParent._Writer.Save_Message = "   --- print of NANOCOTROL NANOCHECK test result aborted"
            Else
                ' Resetting Seite here guarantees the page handler sees page 1 even if an earlier
                ' job did not reach EndPrint.
                Seite = 0
                PrintDocument3.Print()
                MyParent._Writer.Save_Message = "   --- NANOCOTROL NANOCHECK test result printed on " & _Printer

            End If
        Catch ex As Exception
            WriteError("Sub PrintNanocheckResult", ex)
        Finally
            _DialogResult = Nothing
        End Try


    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Resets the counter after every job, preview renderings included, so the next job draws
        ' its content on page 1 again.
        Seite = 0
    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage


        'Declaration
        Dim _Lang As clsSprachverwaltung = MyParent._lang
        ' The report picture is whatever image the scan window's PictureBox1 currently holds; it
        ' is scaled into a fixed box further down.
        Dim _PrintImage As Image = MyParent._Scan_Fenster.PictureBox1.Image
        Dim _TB As New SolidBrush(Color.Black)
        Dim _TRec As Rectangle


        Try

            Dim _Text As String
            Dim _Left As Single
            Dim _Top As Single
            Dim _ysteps As Single

            Dim _Margins() As Double

            PrintDocument1.DocumentName = Überschrift2
            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            PrintDocument1.DefaultPageSettings.Margins.Right = 725
            PrintDocument1.DefaultPageSettings.Landscape = False
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False

            ' Labels below come from the protocol language; the call after the Try block switches
            ' back to the form language.
            MyParent.SetProtocolLanguage()

            ' The height of "TEST" in 12 pt bold is the vertical unit; most rows advance by 1.5 of
            ' it, e.g. a height of 20 gives 30 units per row.
            _ysteps = e.Graphics.MeasureString("TEST", Font12Bold).Height

            ' Seite counts calls to this handler. HasMorePages is never set to True, so a job has
            ' one page, and content appears only when Seite is 1.
            Seite = Seite + 1


            If Seite = 1 Then

                ' Both PreparePrintA overloads return the same margin array, with left at index 0
                ' and top at index 1; the UseGUID branch also passes a title and a test name.
                If MyParent._Printer.UseGUID Then

                    _Margins = MyParent.PreparePrintA(PrintDocument1, e, "Print Device Test", "Lamp_Energy", 1, 1, MyParent.mnWartung.Text, True)

                Else

                    _Margins = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, 1, 1, MyParent.mnWartung.Text, True)

                End If

                ' Copies the identifier that PreparePrintA just produced in the parent into this
                ' form's Guid.
                Guid = MyParent.Last_Guid

                _Left = _Margins(0)
                _Top = _Margins(1)

                'Header
                e.Graphics.DrawString(Überschrift2, Font12Bold, _TB, _Left, _Top)


                _Top = _Top + _ysteps * 1.5

                _Text = _lang.GetLangVal("General", "PhotometerSN")
                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)
                ' Values are aligned in a column at x = 220 and the label column is reset to 60.
                ' Only the header uses the margin returned by PreparePrintA.
                _Left = 220
                _Text = MyParent._Geraet.Seriennummer
                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)
                _Left = 60

                _Top = _Top + _ysteps * 1.5
                _Text = _lang.GetLangVal("Print", "S1Z5")
                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)
                _Left = 220
                e.Graphics.DrawString(MyParent._MN_User.Company_Name, Font12Normal, _TB, _Left, _Top)
                _Left = 60

                _Top = _Top + _ysteps * 1.5
                _Text = _lang.GetLangVal("PR", "Operator")
                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)
                _Left = 220
                e.Graphics.DrawString(MyParent._MN_User.User_Name, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + _ysteps * 2
                _Left = 60

                ' The image is fitted into a 612 × 408 box at x = 60; the next step moves down
                ' 415, leaving a 7-unit gap before the result lines.
                _TRec = New Rectangle(60, CInt(_Top), 612, 408)
                MyParent.ScaleImage(e.Graphics, _PrintImage, _TRec)


                _Top = _Top + 415


                'Zeile 1
                e.Graphics.DrawString(Zeile1, Font12Normal, _TB, _Left, _Top)

                'Zeile 2
                _Top = _Top + _ysteps * 1.5
                e.Graphics.DrawString(Zeile2, Font12Normal, _TB, _Left, _Top)

                'Zeile 3
                _Top = _Top + _ysteps * 1.5
                e.Graphics.DrawString(Zeile3, Font12Normal, _TB, _Left, _Top)

                'Zeile 4
                _Top = _Top + _ysteps * 1.5
                e.Graphics.DrawString(Zeile4, Font12Normal, _TB, _Left, _Top)

                'Zeile 5
                _Top = _Top + _ysteps * 1.5
                e.Graphics.DrawString(Zeile5, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + _ysteps * 1.5
                ' Zeile6 is optional and only takes a row when it is non-empty. A Nothing value
                ' throws here, and the Catch logs it and ends the page.
                If Zeile6.Length() > 0 Then
                    e.Graphics.DrawString(Zeile6, Font12Normal, _TB, _Left, _Top)
                    _Top = _Top + _ysteps * 1.5
                End If

                ' The signature block sits at a fixed right-hand x, three row units below the last
                ' result line: an underline, then the localized "Signature" label one unit lower.
                _Left = 532.55
                _Top = _Top + _ysteps * 3
                e.Graphics.DrawString("________________", Font11Bold, _TB, _Left, _Top)
                _Top = _Top + _ysteps
                e.Graphics.DrawString(_lang.GetLangVal("PR", "Signature"), Font11Bold, _TB, _Left, _Top)
            End If

        Catch ex As Exception

            ' HasMorePages is set False so a failed page ends the job instead of requesting
            ' another page.
            WriteError("Sub PrintDocument1_PrintPage", ex)

            e.HasMorePages = False

        Finally

            ' The brush is the only local resource this handler created; the other references are
            ' just cleared.
            _TRec = Nothing

            _lang = Nothing

            _PrintImage = Nothing

            If Not (_TB Is Nothing) Then
                _TB.Dispose()
                _TB = Nothing
            End If

        End Try

        ' Placed after the Try block so the form language is restored even when drawing failed.
        MyParent.SetFormLanguage()


    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintDocument2_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.EndPrint
        ' Same reset for the stray light report, so repeated prints or a preview followed by a
        ' print all start at page 1.
        Seite = 0
    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage


        'Declaration
        Dim _Lang As clsSprachverwaltung = MyParent._lang
        Dim _TB As New SolidBrush(Color.Black)

        Try

            Dim _Text As String
            Dim _Left As Single
            Dim _Top As Single
            Dim _ysteps As Single
            Dim _Ysteps10 As Single
            Dim _Ysteps9 As Single

            Dim _Margins() As Double
            Dim _Firma As String

            PrintDocument2.DocumentName = Überschrift2
            PrintDocument2.DefaultPageSettings.Margins.Top = 0
            PrintDocument2.DefaultPageSettings.Margins.Left = 0
            PrintDocument2.DefaultPageSettings.Margins.Right = 725
            PrintDocument2.DefaultPageSettings.Landscape = False
            PrintDocument2.PrinterSettings.DefaultPageSettings.Landscape = False

            MyParent.SetProtocolLanguage()

            ' Three line heights are measured because this layout mixes 12 pt bold, Font10 and 9
            ' pt bold rows, and each gap uses the height of the font around it.
            _ysteps = e.Graphics.MeasureString("TEST", Font12Bold).Height
            _Ysteps10 = e.Graphics.MeasureString("TEST", Font10).Height
            _Ysteps9 = e.Graphics.MeasureString("TEST", Font9Bold).Height

            Seite = Seite + 1


            If Seite = 1 Then

                If MyParent._Printer.UseGUID Then

                    _Margins = MyParent.PreparePrintA(PrintDocument2, e, "Print Devive Test", "Strey Light Test", 1, 1, MyParent.mnWartung.Text, True)

                Else

                    _Margins = MyParent.PreparePrintA(PrintDocument2, e, String.Empty, 1, 1, MyParent.mnWartung.Text, True)

                End If


                Guid = MyParent.Last_Guid

                _Left = _Margins(0)
                _Top = _Margins(1)

                'Header

                _Text = Überschrift2
                e.Graphics.DrawString(_Text, Font12Bold, _TB, _Left, _Top)

                ' The header is followed by four 12 pt units of space; the serial, company and
                ' operator lines are then joined as "label value" strings, two Font10 heights
                ' apart.
                _Top = _Top + 4 * _ysteps
                _Text = _lang.GetLangVal("General", "PhotometerSN")
                _Text = _Text & " " & MyParent._Geraet.Seriennummer
                e.Graphics.DrawString(_Text, Font10, _TB, _Left, _Top)

                _Top = _Top + 2 * _Ysteps10
                _Text = _lang.GetLangVal("Print", "S1Z5")
                _Firma = MyParent._MN_User.Company_Name
                _Text = _Text & " " & _Firma
                e.Graphics.DrawString(_Text, Font10, _TB, _Left, _Top)

                _Top = _Top + 2 * _Ysteps10
                _Text = _lang.GetLangVal("PR", "Operator")
                _Text = _Text & " " & MyParent._MN_User.User_Name
                e.Graphics.DrawString(_Text, Font10, _TB, _Left, _Top)

                _Top = _Top + 2 * _Ysteps10
                ' Draws a single space and only serves as a spacer row before the result lines.
                _Text = " "
                e.Graphics.DrawString(_Text, Font10, _TB, _Left, _Top)

                _Top = _Top + 2 * _ysteps

                ' The result lines are drawn in the order Zeile3, Zeile4, Zeile1, Zeile2, unlike
                ' the sequential order in PrintDocument1.
                _Text = Zeile3

                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + 2 * _ysteps
                _Text = Zeile4

                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + 2 * _ysteps
                _Text = Zeile1

                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + 2 * _Ysteps10
                _Text = Zeile2

                e.Graphics.DrawString(_Text, Font12Normal, _TB, _Left, _Top)

                _Top = _Top + 2 * _ysteps
                _Left = 60

                e.Graphics.DrawString(_lang.GetLangVal("Strey", "BestandenBei"), Font9Bold, _TB, _Left, _Top)

                _Top = _Top + 2 * _ysteps
                _Left = 60

                e.Graphics.DrawString(_lang.GetLangVal("PR", "AllOK"), Font12Bold, _TB, _Left, _Top)
                ' The verdict starts 70 units plus the width of the "AllOK" label and two spaces
                ' from the left edge, so it follows the label at any language length.
                _Left = 70 + e.Graphics.MeasureString(_lang.GetLangVal("PR", "AllOK") & "  ", Font12Bold).Width

                ' With StrayLightType 0, both StreuErgb1 and StreuErgb2 must be below 1; otherwise
                ' only StreuErgb1 counts. With 0.4 and 1.2, type 0 prints NeinBestanden and any
                ' other type prints JaBestanden.
                If StrayLightType = 0 Then

                    If StreuErgb1 < 1 And StreuErgb2 < 1 Then
                        e.Graphics.DrawString(_lang.GetLangVal("PR", "JaBestanden"), Font12Bold, _TB, _Left, _Top)
                    Else
                        e.Graphics.DrawString(_lang.GetLangVal("PR", "NeinBestanden"), Font12Bold, _TB, _Left, _Top)
                    End If

                Else
                    If StreuErgb1 < 1 Then
                        e.Graphics.DrawString(_lang.GetLangVal("PR", "JaBestanden"), Font12Bold, _TB, _Left, _Top)
                    Else
                        e.Graphics.DrawString(_lang.GetLangVal("PR", "NeinBestanden"), Font12Bold, _TB, _Left, _Top)
                    End If

                End If

                _Top = _Top + 4 * _Ysteps9
                ' This signature column sits further left than in PrintDocument1 (496.2 vs
                ' 532.55), and its gap is four 9 pt bold heights.
                _Left = 496.2
                e.Graphics.DrawString("________________", Font11Bold, _TB, _Left, _Top)
                _Top = _Top + _ysteps
                e.Graphics.DrawString(_lang.GetLangVal("PR", "Signature"), Font11Bold, _TB, _Left, _Top)

            End If

        Catch ex As Exception

            WriteError("Sub PrintDocument2_PrintPage", ex)

            e.HasMorePages = False

        Finally

            _lang = Nothing

            If Not (_TB Is Nothing) Then
                _TB.Dispose()
                _TB = Nothing
            End If

        End Try

        MyParent.SetFormLanguage()

    End Sub

    'Kurzprotokoll drucken
    Private Sub PrintDocument3_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument3.EndPrint
        ' PrintDocument3 also relies on Seite starting at 0; PrintNanocheckResult resets it before
        ' printing as well.
        Seite = 0
    End Sub

#End Region

    ''' <summary>
    ''' Each call prints the selected document once with its own printer settings; Kopien and
    ''' Druckername are used only to word the log message.
    ''' </summary>
    Private Sub PrintSelectedDocument(ByVal TestNr As Integer, ByVal Kopien As Integer, ByVal Druckername As String)


        Try

            'Aktuelles Dokument drucken         
            Select Case TestNr
                ' Tests 0, 1, 3 and 4 share the PrintDocument1 layout, test 2 uses the stray light
                ' layout with its pass verdict, and test 5 uses PrintDocument4. Other numbers
                ' print nothing and log nothing.
                Case 0
                    PrintDocument1.Print()
                Case 1
                    PrintDocument1.Print()
                Case 2
                    PrintDocument2.Print()
                Case 3
                    PrintDocument1.Print()
                Case 4
                    PrintDocument1.Print()
                Case 5
                    PrintDocument4.Print()
            End Select

            'Drucken dokumentieren
            If Kopien = 0 Then
                ' A copy count of 0 gives the plain "printed on" message; any other value,
                ' including 1, uses the "copies of" wording with the number.
                Select Case TestNr
                    Case 0
                        MyParent._Writer.Save_Message = "   --- halogen lamp test printed on " + Druckername
                    Case 1
                        MyParent._Writer.Save_Message = "   --- UV lamp test printed on " + Druckername
                    Case 2
                        MyParent._Writer.Save_Message = "   --- stray light test printed on " + Druckername
                    Case 3
                        MyParent._Writer.Save_Message = "   --- wavelength test printed on " + Druckername
                    Case 4
                        MyParent._Writer.Save_Message = "   --- resolution test printed on " + Druckername
                    Case 5
                        MyParent._Writer.Save_Message = "   --- noise test printed on " + Druckername
                End Select
            Else
                Select Case TestNr
                    Case 0
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of halogen lamp test printed on " & Druckername
                    Case 1
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of UV lamp test printed on " & Druckername
                    Case 2
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of stray light test printed on " & Druckername
                    Case 3
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of wavelength test printed on " & Druckername
                    Case 4
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of resolution test printed on " & Druckername
                    Case 5
                        MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of noise test printed on " & Druckername
                End Select
            End If

        Catch ex As Exception
            ' All three parameters are written to the error log so the failing combination can be
            ' reproduced.
            WriteError("Sub WriteAbortMessage, TestNr = " & TestNr.ToString(CI) & ", Kopien = " & Kopien.ToString(CI) & ", Druckername = " & Druckername, ex)
        End Try

    End Sub

#End Region


End Class
