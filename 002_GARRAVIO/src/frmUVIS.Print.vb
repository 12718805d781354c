Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Druckkopf *** "

    ''' <summary>
    ''' Page head of a printout with a new document id: the id is made with WriteGUID(Art, Name)
    ''' (and so kept in Last_Guid for the following pages). Otherwise as the overload below.
    ''' </summary>
    Friend Function PreparePrintA(ByVal Dokument As System.Drawing.Printing.PrintDocument, ByVal e As System.Drawing.Printing.PrintPageEventArgs,
                                  ByVal Art As String, ByVal Name As String, ByVal Seite As Integer, ByVal AnzahlSeiten As Integer,
                                  ByVal Titel As String, ByVal Zeichnen As Boolean) As Double()
        Dim DokumentID As String = String.Empty
        Try
            ' Only a drawn head gets an id, so a head that is only measured first (Zeichnen
            ' False) and drawn afterwards makes one id, not two.
            If Zeichnen Then DokumentID = WriteGUID(Art, Name)
        Catch ex As Exception
            WriteError("Function PreparePrintA, Art = " & Art & ", Name = " & Name, ex)
        End Try
        Return PreparePrintA(Dokument, e, DokumentID, Seite, AnzahlSeiten, Titel, Zeichnen)
    End Function

    ''' <summary>
    ''' Draws the head of a printed page: the letterhead of the customer (logo and address
    ''' lines, as in the preview of Protocol_Preview), the title, the document id when one is
    ''' given, date and page "Seite / AnzahlSeiten", and the footer when _Printer.PrintFooter is
    ''' not 0. With Zeichnen False nothing is drawn and only the start position is computed.
    ''' Returns the start position of the text below the head: x in (0), y in (1).
    ''' The head always takes the same height, 190 + 2 lines of 16 pt + 3 lines of 12 pt, the
    ''' height that PrintDocument2_PrintPage counts its pages with.
    ''' </summary>
    Friend Function PreparePrintA(ByVal Dokument As System.Drawing.Printing.PrintDocument, ByVal e As System.Drawing.Printing.PrintPageEventArgs,
                                  ByVal DokumentID As String, ByVal Seite As Integer, ByVal AnzahlSeiten As Integer,
                                  ByVal Titel As String, ByVal Zeichnen As Boolean) As Double()
        Const Links As Single = 60
        Const Oben As Single = 20
        Const KopfHoehe As Single = 190
        Dim Position() As Double = New Double() {Links, KopfHoehe}

        Try
            ' Mono's printer (not its preview) places text in points whatever the page unit, but
            ' lines, images and the clip of text in a rectangle in 1/100 in: all in points, scaled
            ' to the 1/100 in the pages are laid out in (fonts print at 72 %). Set once, it stays
            ' for the page and the following pages.
            If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not Dokument.PrintController.IsPreview AndAlso e.Graphics.PageUnit <> GraphicsUnit.Point Then
                e.Graphics.PageUnit = GraphicsUnit.Point
                e.Graphics.ScaleTransform(0.72F, 0.72F)
            End If
            Dim H16 As Single = e.Graphics.MeasureString("TEST", _Printer.Font16Bold).Height
            Dim H12 As Single = e.Graphics.MeasureString("TEST", _Printer.Font12BoldIT).Height
            Dim H9 As Single = e.Graphics.MeasureString("TEST", _Printer.Font9Normal).Height
            Dim Rechts As Single = e.PageBounds.Width - Links
            If Rechts <= Links Then Rechts = e.MarginBounds.Right
            Dim Breite As Single = Rechts - Links

            Position(0) = Links
            Position(1) = KopfHoehe + 2 * H16 + 3 * H12

            If Not Zeichnen Then Return Position

            Using Pinsel As New SolidBrush(Color.Black), Stift As New Pen(Color.Black, 1)

                '--- Briefkopf: drei Adresszeilen am unteren Rand des Kopfes, darüber das Logo
                Dim Y1 As Single = KopfHoehe - 4 * H9
                Dim Y2 As Single = KopfHoehe - 2.5F * H9
                Dim Y3 As Single = KopfHoehe - H9

                If _Printer.UseLogo AndAlso _Customer.Image IsNot Nothing AndAlso _Customer.Image.Width > 0 Then
                    Dim LogoBreite As Single = Breite * _Customer.ImageSize / 100.0F
                    Dim LogoHoehe As Single = LogoBreite * _Customer.Image.Height / _Customer.Image.Width
                    Dim MaxHoehe As Single = Y1 - Oben - 5
                    If LogoHoehe > MaxHoehe And MaxHoehe > 0 Then
                        LogoBreite = LogoBreite * MaxHoehe / LogoHoehe
                        LogoHoehe = MaxHoehe
                    End If
                    Dim LogoX As Single = Links
                    If _Customer.ImagePosition = 1 Then LogoX = Links + (Breite - LogoBreite) / 2
                    If _Customer.ImagePosition = 2 Then LogoX = Rechts - LogoBreite
                    e.Graphics.DrawImage(_Customer.Image, LogoX, Oben, LogoBreite, LogoHoehe)
                End If

                Dim Zeile1Links As String = _Customer.Z1L & " "
                Dim Zeile1Breite As Single = e.Graphics.MeasureString(Zeile1Links, _Printer.Font9Bold).Width + e.Graphics.MeasureString(_Customer.Z1R, _Printer.Font9Normal).Width
                Dim X As Single = AdressX(_Customer.Position, Zeile1Breite, Links, Rechts)
                e.Graphics.DrawString(_Customer.Z1L, _Printer.Font9Bold, Pinsel, X, Y1)
                e.Graphics.DrawString(_Customer.Z1R, _Printer.Font9Normal, Pinsel, X + e.Graphics.MeasureString(Zeile1Links, _Printer.Font9Bold).Width, Y1)
                X = AdressX(_Customer.Position, e.Graphics.MeasureString(_Customer.Z2, _Printer.Font9Normal).Width, Links, Rechts)
                e.Graphics.DrawString(_Customer.Z2, _Printer.Font9Normal, Pinsel, X, Y2)
                X = AdressX(_Customer.Position, e.Graphics.MeasureString(_Customer.Z3, _Printer.Font9Bold).Width, Links, Rechts)
                e.Graphics.DrawString(_Customer.Z3, _Printer.Font9Bold, Pinsel, X, Y3)

                e.Graphics.DrawLine(Stift, Links, KopfHoehe + 2, Rechts, KopfHoehe + 2)

                '--- Titel, Dokument-ID, Datum und Seite
                Dim Y As Single = KopfHoehe + 4
                If Titel IsNot Nothing AndAlso Titel.Trim <> String.Empty Then
                    e.Graphics.DrawString(Titel, _Printer.Font16Bold, Pinsel, Links, Y)
                End If
                Y += 2 * H16

                If DokumentID IsNot Nothing AndAlso DokumentID.Trim <> String.Empty Then
                    e.Graphics.DrawString("Document ID : " & DokumentID, _Printer.Font12BoldIT, Pinsel, Links, Y)
                End If
                Y += H12

                Dim Datum As String = _lang.GetLangVal("General", "Datum") & " : " & Get_Date_String & ", " & Get_Time_String
                e.Graphics.DrawString(Datum, _Printer.Font12BoldIT, Pinsel, Links, Y)
                Dim SeitenText As String = Seite.ToString(CI) & " / " & AnzahlSeiten.ToString(CI)
                e.Graphics.DrawString(SeitenText, _Printer.Font12BoldIT, Pinsel, Rechts - e.Graphics.MeasureString(SeitenText, _Printer.Font12BoldIT).Width, Y)

                '--- Fußzeile
                If _Printer.PrintFooter <> 0 Then
                    Dim H8 As Single = e.Graphics.MeasureString("TEST", _Printer.Font8Normal).Height
                    Dim YFuss As Single = e.PageBounds.Height - 40 - H8
                    e.Graphics.DrawLine(Stift, Links, YFuss - 2, Rechts, YFuss - 2)
                    Dim Fuss As String = Application.ProductName & " V " & Application.ProductVersion & "  -  " & _MN_User.Company_Name & "  -  " & _MN_User.User_Name
                    e.Graphics.DrawString(Fuss, _Printer.Font8Normal, Pinsel, Links, YFuss)
                    e.Graphics.DrawString(SeitenText, _Printer.Font8Normal, Pinsel, Rechts - e.Graphics.MeasureString(SeitenText, _Printer.Font8Normal).Width, YFuss)
                End If
            End Using

        Catch ex As Exception
            WriteError("Function PreparePrintA, DokumentID = " & DokumentID & ", Seite = " & Seite.ToString(CI), ex)
        End Try

        Return Position
    End Function

    ''' <summary>
    ''' x of an address line of width Breite: left (0), centred (1) or right (2) between the
    ''' margins, as in Protocol_Preview.
    ''' </summary>
    Private Shared Function AdressX(ByVal Ausrichtung As Integer, ByVal Breite As Single, ByVal Links As Single, ByVal Rechts As Single) As Single
        Select Case Ausrichtung
            Case 1
                Return Links + (Rechts - Links - Breite) / 2
            Case 2
                Return Rechts - Breite
            Case Else
                Return Links
        End Select
    End Function

#End Region

#Region " *** Scans drucken *** "

    ''' <summary>
    ''' Prints the scans with PrintDocument1: an overview page with the picture of the scan
    ''' window and one page for each scan with peaks (PrintDocument1_PrintPage).
    ''' </summary>
    Friend Sub Print_Scan()
        Try
            ' The pages draw the scan window's picture, so a scan window must be open.
            If Get_Scans_Length < 1 OrElse _Scan_Fenster Is Nothing OrElse _Scan_Fenster.IsDisposed Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ReDim ScansToPrint(_Scans.GetUpperBound(0))

            ' One page for the overview and one for each scan with peaks, as the first page
            ' decides it.
            Dim Seiten As Integer = 1
            If _Scan_Fenster.rbtOverWrite.Checked Then
                If _Scan_Values.PresentScan > -1 AndAlso _Scans(_Scan_Values.PresentScan).PeakCount > 0 Then Seiten += 1
            Else
                For i As Integer = 0 To _Scans.GetUpperBound(0)
                    If _Scans(i).PeakCount > 0 Then Seiten += 1
                Next
            End If
            _Printer.AnzahlSeiten = Seiten

            ResetScanDruck()

            Using dlg As New clsPrintDialog(False, _lang.GetLangVal("frmUVIS", "MenuScanPrint"), False)
                dlg.SetMyParent = Me
                dlg.Print_Document = PrintDocument1

                Select Case dlg.Print_Result
                    Case DialogResult.Cancel, DialogResult.Abort
                        Exit Sub
                End Select

                ' The dialog's preview may have run the pages; the job starts again at page 1.
                ResetScanDruck()
                PrintDocument1.Print()
            End Using
        Catch ex As Exception
            WriteError("Sub Print_Scan", ex)
        Finally
            ResetScanDruck()
        End Try
    End Sub

    Private Sub ResetScanDruck()
        _Printer.Seite = 0
        _Printer.AktuelleZeile = 0
        _Scan_Values.ScanPageCount = 1
        Startwert = 0
    End Sub

#End Region

End Class
