' Prints two kinds of output from the form. One is a scan report: a header page with the chart
' image, then pages of per-scan sample details and peak lists. The other is a plain-text protocol
' that is broken into lines and spread over as many pages as it needs. Print_Protocol resets the
' shared _Printer counters, stores the text or table data, shows clsPrintDialog and then starts
' printing. The print framework then raises a PrintPage handler once per page. The handlers share
' state across pages through _Printer.Seite, _Printer.AktuelleZeile, ScansToPrint, Startwert and
' _Scan_Values.ScanPageCount, so each page depends on what the page before it left there.
Imports System.IO
Imports System.Globalization
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing


Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    'Variablen und Funktionen zum schreiben von GUID-Werten in eine selbst definierte Infodatei des Programmes
    Private ProtokollFields()() As String
    'Statusvariablen für die Instrument-Steuerung
    'Variablen für die Datenverwaltung
#End Region

#Region "Printing"
    '----- Print Documents

    '----- Print Pages
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'Drucken der Spektrendaten
        'Vorbereitungen
        PrintDocument1.DefaultPageSettings.Landscape = False
        PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False

        ' _Scans must hold at least one element here, because this line runs before the Try block
        ' and any exception it raises bypasses the error handler below.
        PrintDocument1.DocumentName = _Scans(0).ExperimentTitle


        Dim Start() As Double
        Dim Logo As Image = My.Resources.MNSYMBOL
        Dim TextBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim r As RectangleF = New RectangleF(0, 0, 0, 0)
        Dim myImage As Image = Nothing
        Try
            ' The chart image is taken only while the scan window exists and is not disposed;
            ' otherwise page 1 prints text without a picture.
            If Not _Scan_Fenster Is Nothing AndAlso Not _Scan_Fenster.IsDisposed Then myImage = _Scan_Fenster.PictureBox1.Image
            ' Every page calls SetProtocolLanguage before its first text lookup, and
            ' SetFormLanguage after the Try block, so the pair runs even when a page fails and the
            ' Catch handles it.
            SetProtocolLanguage()
            ' The page counter rises once per PrintPage call, and its value decides which page
            ' layout is drawn.
            _Printer.Seite += 1
            Dim i As Integer
            Dim m As Integer
            ' Page 1 plans the scan pages: ScansToPrint flags each scan that has peaks, and
            ' ScanPageCount grows by one per flagged scan. For example, peak counts 2, 0, 5 with
            ' overwrite off give flags True, False, True and add 2 to the count.
            If _Printer.Seite = 1 Then
                If Not _Scan_Fenster Is Nothing Then
                    If Not _Scan_Fenster.IsDisposed Then
                        ' In overwrite mode only the present scan is checked, and its flag is
                        ' always stored at index 0, not at the scan's own index.
                        If _Scan_Fenster.rbtOverWrite.Checked = True Then
                            If _Scans(_Scan_Values.PresentScan).PeakCount > 0 Then
                                ScansToPrint(0) = True
                                _Scan_Values.ScanPageCount += 1
                            Else
                                ScansToPrint(0) = False
                            End If
                        Else
                            For m = 0 To _Scans.GetUpperBound(0)
                                If _Scans(m).PeakCount > 0 Then
                                    ScansToPrint(m) = True
                                    _Scan_Values.ScanPageCount += 1
                                Else
                                    ScansToPrint(m) = False
                                End If
                            Next m
                        End If
                    Else
                        ' Without a live scan window, every scan is checked, exactly as in the
                        ' non-overwrite case.
                        For i = 0 To _Scans.GetUpperBound(0)
                            If _Scans(i).PeakCount > 0 Then
                                ScansToPrint(i) = True
                                _Scan_Values.ScanPageCount += 1
                            Else
                                ScansToPrint(i) = False
                            End If
                        Next i
                    End If
                Else
                    For i = 0 To _Scans.GetUpperBound(0)
                        If _Scans(i).PeakCount > 0 Then
                            ScansToPrint(i) = True
                            _Scan_Values.ScanPageCount += 1
                        Else
                            ScansToPrint(i) = False
                        End If
                    Next i
                End If
            End If

            ' Line heights are measured once per page on the printer's Graphics. All vertical
            ' steps are multiples of them, for example 1.2 heights per header row, so a 16-unit
            ' height gives a step of 19.2.
            Dim PrintFontHeightNormal10 As Double = e.Graphics.MeasureString("TEST", _Printer.Font10Normal).Height
            Dim PrintFontHeightNormal9 As Double = e.Graphics.MeasureString("TEST", _Printer.Font9Normal).Height
            ' This height is the overflow limit that y is compared against on page 1 and on the
            ' scan pages.
            Dim MarginHeight As Integer = e.MarginBounds.Height
            Dim x As Double = 0
            Dim y As Double = 0
            Dim j As Integer = 0
            Dim z As String = String.Empty
            Dim B As Double = 0
            If _Printer.Seite = 1 Then
                'PrintGrundInfos
                If _Printer.UseGUID Then
                    ' With GUID printing the header gets the report name and experiment title.
                    ' Start(0) and Start(1) are the x and y where the text starts.
                    Start = PreparePrintA(PrintDocument1, e, "PrintScan", _Scans(0).ExperimentTitle, _Printer.Seite, _Printer.AnzahlSeiten, String.Empty, True)
                Else
                    Start = PreparePrintA(PrintDocument1, e, String.Empty, _Printer.Seite, _Printer.AnzahlSeiten, String.Empty, True)
                End If
                ' PreparePrintA returns the x and y where body text may begin below the common
                ' header.
                x = Start(0)
                y = Start(1)
                z = _lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                z = z & " " & _Scans(0).DetectorName
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("frmExperiment", "GeneralTitle") & " : "
                z = z & " " & _Scans(0).ExperimentTitle
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "ZScan") & " : "
                z = z & " " & Get_Scans_Length.ToString(CI)
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "AScan") & " " & _lang.GetLangVal("frmStatistik", "Spalte1") & ": "
                ' The present scan index is zero-based internally and is printed one-based.
                z = z & " " & (_Scan_Values.PresentScan + 1).ToString(CI)
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("Print", "S1Z5")
                z = z & " " & _MN_User.Company_Name
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "Anwender") & " : "
                z = z & " " & _MN_User.User_Name
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "Dateiname") & " : "
                z = z & " " & _Scans(_Scan_Values.PresentScan).PresentFileName
                ' A file-name row wider than the margins is split after 80 characters onto two
                ' rows. For example, a 120-character row prints as 80 and then 40 characters.
                ' Math.Min keeps Substring valid when the text is shorter than 80, in which case
                ' the second row is empty.
                B = e.Graphics.MeasureString(z, _Printer.Font10Normal).Width
                If B > e.MarginBounds.Width Then
                    e.Graphics.DrawString(z.Substring(0, Math.Min(80, z.Length)), _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                    y = y + 1.2 * PrintFontHeightNormal10
                    e.Graphics.DrawString(z.Substring(Math.Min(80, z.Length)), _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                Else
                    e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                End If
                y = y + 1.2 * PrintFontHeightNormal10


                Dim Hash As String = String.Empty
                ' The hash row is drawn only when PrintHash is set, but the two-line step that
                ' follows is taken in either case.
                If _Printer.PrintHash Then
                    Hash = " " & _Scans(_Scan_Values.PresentScan).HashCode
                    z = _lang.GetLangVal("Print", "S1Z8")
                    z = z & Hash
                    e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                End If

                y = y + 2 * PrintFontHeightNormal10
                'Ausgabe des Bildes
                If Not myImage Is Nothing Then
                    ' The image is drawn at its own Width and Height without scaling to the
                    ' margins, and y is not moved past it.
                    r = New RectangleF(CSng(x), CSng(y), myImage.Width, myImage.Height)
                    e.Graphics.DrawImage(myImage, r)
                End If

                ' If the header rows alone reached the limit, another page is requested.
                If y >= MarginHeight Then
                    'Äußeren Grafikrand überhaupt berücksichtigen e.MarginBounds.Height - e.MarginBounds.Top
                    e.HasMorePages = True
                End If

                ' Startwert is reset so that the first scan page begins with the first peak.
                Startwert = 0

                ' After page 1, more pages are requested only when more than one scan page is
                ' counted; later pages decide using the page counter instead.
                If _Scan_Values.ScanPageCount > 1 Then
                    e.HasMorePages = True
                End If
            End If
            Dim ScanToPrint As Integer = -1

            ' From page 2 on, each page shows one scan. In overwrite mode that is the present
            ' scan; otherwise it is the first index whose flag is True. For example, flags False,
            ' True, True select index 1, printed as scan 2. If no flag is set, the loop ends on
            ' the last index.
            If _Printer.Seite > 1 Then

                If Not _Scan_Fenster Is Nothing Then
                    If Not _Scan_Fenster.IsDisposed Then
                        If _Scan_Fenster.rbtOverWrite.Checked = True Then
                            ScanToPrint = _Scan_Values.PresentScan
                        Else
                            For m = 0 To ScansToPrint.GetUpperBound(0)
                                ScanToPrint = m
                                If ScansToPrint(m) = True Then
                                    Exit For
                                End If
                            Next m
                        End If
                    Else
                        For i = 0 To ScansToPrint.GetUpperBound(0)
                            ScanToPrint = i
                            If ScansToPrint(i) = True Then
                                Exit For
                            End If
                        Next i
                    End If
                Else
                    For i = 0 To ScansToPrint.GetUpperBound(0)
                        ScanToPrint = i
                        If ScansToPrint(i) = True Then
                            Exit For
                        End If
                    Next i
                End If
                x = 60
                y = e.MarginBounds.Top
                ' The x and y set just above are replaced by the start point that PreparePrintA
                ' returns.
                Start = PreparePrintA(PrintDocument1, e, LetzteGUID, _Printer.Seite, _Printer.AnzahlSeiten, String.Empty, True)
                x = Start(0)
                y = Start(1)
                z = _lang.GetLangVal("Print", "S2Z1")
                z = z & " " & (ScanToPrint + 1).ToString(CI)
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("Print", "S2Z2")
                z = z & " " & _Scans(ScanToPrint).ExperimentTitle
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "ProbenBez")
                z = z & " " & _Scans(ScanToPrint).SampleName
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("General", "ProbenNummer")
                z = z & " " & _Scans(ScanToPrint).SampleID
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("frmScandaten", "Label2") & " : "
                z = z & " " & _Scans(ScanToPrint).SampleAmount
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 1.2 * PrintFontHeightNormal10
                z = _lang.GetLangVal("frmScandaten", "Label4") & " : "
                z = z & " " & _Scans(ScanToPrint).SampleComments
                e.Graphics.DrawString(z, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))

                y = y + 3 * PrintFontHeightNormal10

                'Peaks eintragen
                Dim Text As String = _lang.GetLangVal("frmStatistik", "ShortExt")
                If _Scans(ScanToPrint).PeakCount > 0 Then
                    Dim PeakText As String = String.Empty
                    ' Peaks start at Startwert, so a scan whose list overflowed the previous page
                    ' resumes at the first peak not yet printed.
                    For j = Startwert To _Scans(ScanToPrint).PeakCount - 1
                        x = 60

                        PeakText = "Peak " & (j + 1).ToString(CI) & ", "
                        ' Each peak takes two rows: first its number, the x of its maximum in nm
                        ' and the maximum y to three decimals with the localized unit text.
                        PeakText = PeakText & _Scans(ScanToPrint).Peaks(j).MaximumXValue.ToString(CI) & " nm / " & Format(_Scans(ScanToPrint).Peaks(j).MaximumYValue, "###0.000") & " " & Text & " :"
                        e.Graphics.DrawString(PeakText, _Printer.Font9Normal, TextBrush, CSng(x), CSng(y))

                        y = y + 1.2 * PrintFontHeightNormal9
                        x = 60
                        ' The second row holds the left and right x bounds, then width, height,
                        ' integral and Gauss integral. Format "#####0.00" always keeps at least
                        ' one integer digit, so 254.5 prints as 254.50.
                        PeakText = Format(_Scans(ScanToPrint).Peaks(j).LeftXValue, "#####0.00") & " nm - " & Format(_Scans(ScanToPrint).Peaks(j).RightXValue, "#####0.00") & " nm ,  "
                        ' A width of zero prints as "---" instead of a number; the Gauss integral
                        ' below is handled the same way.
                        If _Scans(ScanToPrint).Peaks(j).Width = 0 Then
                            PeakText = PeakText & _lang.GetLangVal("Print", "Peak4") & " --- ,  "
                        Else
                            PeakText = PeakText & _lang.GetLangVal("Print", "Peak4") & " " & Format(_Scans(ScanToPrint).Peaks(j).Width, "#####0.0") & " ,  "
                        End If
                        PeakText = PeakText & _lang.GetLangVal("General", "Height") & " " & Format(_Scans(ScanToPrint).Peaks(j).MaximumYValue, "###0.000") & " ,  "
                        PeakText = PeakText & _lang.GetLangVal("Print", "Peak2") & " " & Format(_Scans(ScanToPrint).Peaks(j).Integral, "#####0.0") & " ,  "
                        If _Scans(ScanToPrint).Peaks(j).GaussIntegral = 0 Then
                            PeakText = PeakText & _lang.GetLangVal("Print", "Peak3") & " ---"
                        Else
                            PeakText = PeakText & _lang.GetLangVal("Print", "Peak3") & " " & Format(_Scans(ScanToPrint).Peaks(j).GaussIntegral, "#####0.0")
                        End If

                        e.Graphics.DrawString(PeakText, _Printer.Font9Normal, TextBrush, CSng(x), CSng(y))
                        ' The two peak rows advance y by 2.8 line heights in total. The loop
                        ' leaves as soon as y reaches the limit, and j then still indexes the last
                        ' peak drawn.
                        y = y + 1.6 * PrintFontHeightNormal9
                        If y >= MarginHeight Then
                            Exit For
                        End If
                    Next j

                    ' In overwrite mode the flag is written back at index 0, which matches where
                    ' page 1 stored the present scan's flag.
                    If Not _Scan_Fenster Is Nothing Then
                        If Not _Scan_Fenster.IsDisposed Then
                            If _Scan_Fenster.rbtOverWrite.Checked = True Then
                                ScanToPrint = 0
                            End If
                        End If
                    End If

                    ' On overflow the scan stays flagged and Startwert points past the last drawn
                    ' peak. For example, with 10 peaks and a stop after index 6, the next page
                    ' starts at index 7 and one page is added to the count. Otherwise the flag is
                    ' cleared, so the next page moves on to the next flagged scan.
                    If y >= MarginHeight Then
                        ScansToPrint(ScanToPrint) = True
                        Startwert = j + 1
                        _Scan_Values.ScanPageCount += 1
                    Else
                        ScansToPrint(ScanToPrint) = False
                        Startwert = 0
                    End If

                End If
                ' From page 2 on, another page is requested only while the page counter is below
                ' ScanPageCount.
                If _Printer.Seite < _Scan_Values.ScanPageCount And e.HasMorePages = False Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If
            End If
        Catch ex As Exception
            ' Any error is logged and ends the job. The Finally block still disposes the brush and
            ' logo created for this page.
            WriteError("Sub PrintDocument1_PrintPage", ex)
            e.HasMorePages = False
        Finally
            If Not Logo Is Nothing Then
                Logo.Dispose()
                Logo = Nothing
            End If
            myImage = Nothing
            Start = Nothing
            If Not TextBrush Is Nothing Then
                TextBrush.Dispose()
                TextBrush = Nothing
            End If
            r = New RectangleF(0, 0, 0, 0)
            myImage = Nothing
            Start = Nothing
        End Try
        ' This call is reached after normal completion and after a caught exception alike.
        SetFormLanguage()
    End Sub

    ''' <summary>
    ''' Resets the line and page counters and stores the text and name for PrintDocument2_PrintPage
    ''' to read. If the dialog's Print_Result is Cancel or Abort, it returns without printing.
    ''' Otherwise PrintDocument2.Print raises one PrintPage event per page, and the Using block
    ''' disposes the dialog afterwards.
    ''' </summary>
    Friend Sub Print_Protocol(ByVal Protocol As String, ByVal Name As String, ByVal ShowPreview As Boolean)
        Try
            '-----Initialisieren des Format-Objektes
            _Printer.AktuelleZeile = 0
            _Printer.Seite = 0
            _Printer.PrintProtocol = Protocol
            _Printer.PrintProtocolName = Name


            Using dlg As New clsPrintDialog(False, Name, ShowPreview)
                dlg.SetMyParent = Me
                dlg.Print_Document = PrintDocument2


                Select Case dlg.Print_Result
                    Case DialogResult.Cancel, DialogResult.Abort
                        Exit Sub
                End Select

                PrintDocument2.Print()
            End Using
        Catch ex As Exception
            WriteError("Sub Print_Protocol, Name = " & Name & ", ShowPreview = " & ShowPreview.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the other overload, but also stores Header and Fields in ProtokollHeader and
    ''' ProtokollFields and prints through PrintDocument3.
    ''' </summary>
    Friend Sub Print_Protocol(ByVal Protocol As String, ByVal Header() As String, ByVal Fields()() As String, ByVal Name As String, ByVal ShowPreview As Boolean)
        Try
            '-----Initialisieren des Format-Objektes
            _Printer.AktuelleZeile = 0
            _Printer.Seite = 0
            _Printer.PrintProtocol = Protocol
            _Printer.PrintProtocolName = Name
            ProtokollHeader = Header
            ProtokollFields = Fields


            Using dlg As New clsPrintDialog(False, Name, ShowPreview)
                dlg.SetMyParent = Me
                dlg.Print_Document = PrintDocument3


                Select Case dlg.Print_Result
                    Case DialogResult.Cancel, DialogResult.Abort
                        Exit Sub
                End Select

                PrintDocument3.Print()
            End Using
        Catch ex As Exception
            WriteError("Sub Print_Protocol, Name = " & Name & ", ShowPreview = " & ShowPreview.ToString, ex)
        End Try
    End Sub

    Private Sub PrintDocument_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.EndPrint, PrintDocument3.EndPrint
        _Printer.AktuelleZeile = 0
        _Printer.Seite = 0
    End Sub

    ''' <summary>
    ''' Splits the protocol into lines and, on page 1, estimates the page count. It then draws lines
    ''' from _Printer.AktuelleZeile until the page is nearly full, saving the index of the next line
    ''' so the following page resumes there.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        Dim Start() As Double = Nothing
        Dim TextBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim TxtLines() As String = Nothing
        Try
            PrintDocument2.DocumentName = _Printer.PrintProtocolName

            PrintDocument2.DefaultPageSettings.Margins.Top = 0
            PrintDocument2.DefaultPageSettings.Margins.Left = 0
            PrintDocument2.DefaultPageSettings.Margins.Right = 725

            PrintDocument2.DefaultPageSettings.Landscape = False
            PrintDocument2.PrinterSettings.DefaultPageSettings.Landscape = False

            SetProtocolLanguage()
            ' Splitting on CR and then removing LF from each piece gives one entry per line for
            ' both CRLF and CR endings. For example, "A" CRLF "B" becomes "A" and "B". Text that
            ' uses LF alone stays one entry with its breaks removed.
            TxtLines = _Printer.PrintProtocol.Split(Chr(13))

            Dim Text1 As String = String.Empty
            Dim Text2 As String = String.Empty


            Dim k As Integer
            For k = 0 To TxtLines.GetUpperBound(0)
                'Zeilenumbruch-Zeichen raus filtern
                TxtLines(k) = TxtLines(k).Replace(Chr(10), String.Empty)
            Next k

            Dim PrintFontHeightBold16 As Double = e.Graphics.MeasureString("TEST", _Printer.Font16Bold).Height
            Dim PrintFontHeightBold12 As Double = e.Graphics.MeasureString("TEST", _Printer.Font12BoldIT).Height
            Dim PrintFontHeightNormal9 As Double = e.Graphics.MeasureString("TEST", _Printer.Font9Normal).Height
            Dim PrintFontHeightNormal10 As Double = e.Graphics.MeasureString("TEST", _Printer.Font10Normal).Height
            Dim j As Integer = 0

            Dim x As Double = 0
            Dim y As Double = 0

            _Printer.Seite += 1
            ' Only page 1 estimates the page total. It starts y at a fixed offset plus three
            ' bold-12 and two bold-16 heights, adds one 10-point height per line, and each time y
            ' reaches the bottom margin less six 9-point heights it counts a new page and resets
            ' y. A line that triggers a reset adds no height.
            If _Printer.Seite = 1 Then
                'Berechnung der Zeilenzahl
                j = 0
                _Printer.AnzahlSeiten = 1
                'First we have to calculate the start of the first line, so that the lines will not jump to wildly


                If _Printer.FileGuid = String.Empty Then _Printer.FileGuid = WriteGUID("OpenOriginalFile", "NoGuidInFile")

                y = 190 + (3 * PrintFontHeightBold12) + (2 * PrintFontHeightBold16)

                For k = 1 To TxtLines.GetUpperBound(0)
                    If y >= e.MarginBounds.Bottom - 6 * PrintFontHeightNormal9 Then
                        'Neue Seite läuft voll
                        _Printer.AnzahlSeiten += 1
                        y = 190 + (3 * PrintFontHeightBold12) + (2 * PrintFontHeightBold16)
                    Else

                        Text1 = String.Empty
                        Text2 = String.Empty
                        If Text1 = String.Empty Then
                            y = y + PrintFontHeightNormal10
                        Else
                            y = y + 2 * PrintFontHeightNormal10
                        End If

                    End If
                Next k
            End If
            j += 1
            If j > _Printer.AnzahlSeiten Then
                SetFormLanguage()
                Exit Sub
            End If
            Dim FileTitle As String = String.Empty
            ' Only the protocol named "LOG File" passes its name as a title to the page header;
            ' all others pass an empty title.
            If _Printer.PrintProtocolName = "LOG File" Then

                FileTitle = _Printer.PrintProtocolName
            End If
            'Print the common headlines
            If _Printer.UseGUID Then
                ' FileGuid goes into the header only when UseGUID is set; otherwise an empty
                ' string is passed.
                Start = PreparePrintA(PrintDocument2, e, _Printer.FileGuid, _Printer.Seite, _Printer.AnzahlSeiten, FileTitle, True)
            Else
                Start = PreparePrintA(PrintDocument2, e, String.Empty, _Printer.Seite, _Printer.AnzahlSeiten, FileTitle, True)
            End If

            x = Start(0)
            y = Start(1)

            ' Drawing resumes at AktuelleZeile, which Print_Protocol sets to 0 for the first page.
            For k = _Printer.AktuelleZeile To TxtLines.GetUpperBound(0)
                ' When y reaches the bottom margin less six 9-point heights, the page ends with
                ' HasMorePages set. SetFormLanguage is called here because Exit Sub skips the call
                ' at the end of the method.
                If y >= e.MarginBounds.Bottom - 6 * PrintFontHeightNormal9 Then
                    'Neue Seite
                    x = 60
                    y = e.MarginBounds.Bottom - PrintFontHeightNormal10
                    e.HasMorePages = True
                    SetFormLanguage()

                    Exit Sub
                End If
                Text1 = String.Empty
                Text2 = String.Empty
                If Text1 = String.Empty Then
                    e.Graphics.DrawString(TxtLines(k), _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                    y = y + PrintFontHeightNormal10
                Else
                    e.Graphics.DrawString(Text1, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                    y = y + PrintFontHeightNormal10
                    e.Graphics.DrawString(Text2, _Printer.Font10Normal, TextBrush, CSng(x), CSng(y))
                    y = y + PrintFontHeightNormal10
                End If
                ' The next-line index is stored after each line, so a page that stops early leaves
                ' it pointing at the first undrawn line.
                _Printer.AktuelleZeile = k + 1
            Next k
            ' Every remaining line fitted, so this is the last page.
            e.HasMorePages = False
        Catch ex As Exception
            WriteError("Sub PrintDocument2_PrintPage", ex)
            e.HasMorePages = False
        Finally
            TxtLines = Nothing
            Start = Nothing
            TxtLines = Nothing
            Start = Nothing
            If Not TextBrush Is Nothing Then
                TextBrush.Dispose()
                TextBrush = Nothing
            End If
        End Try
        ' This is reached when all lines fit or after a caught error, but not by the early exits
        ' above, which restore the form language themselves.
        SetFormLanguage()
    End Sub

#End Region

End Class
