' Draws the shared head of a printed page with System.Drawing: an optional customer logo, three
' address lines, a rule, a centred title with the photometer line, the document ID, a page counter
' and a second rule. A caller sets SetMyParent, and optionally Is_UV, Page, Pages and Do_Print,
' then calls PreparePage inside a PrintPage handler and reads Last_X_Position and Last_Y_Position
' to know where the page body starts. Fonts, pens and the brush are created once in New, kept
' across calls and freed by Dispose. X, Y and Textbreite are scratch state that PrintPage and
' AlignX share.
Imports CultureInfo = System.Globalization.CultureInfo
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class clsDruckdokument
  Implements IDisposable
  ''' <summary>
  ''' Must be set before PreparePage, because PrintPage reads _Customer, _Printer and _lang from it;
  ''' WriteError also logs through it and silently swallows its own failure when it is still
  ''' Nothing.
  ''' </summary>
  Private MyParent As GARRAVIO.frmUVIS = Nothing
  ''' <summary>
  ''' Page numbers are formatted with the invariant culture, so the digits do not depend on the
  ''' user's locale.
  ''' </summary>
  Private CI As CultureInfo = CultureInfo.InvariantCulture
  Private disposed As Boolean = False
  Private Banner As Image = Nothing

  '--- wichtige Variable ---

  Private Font16 As Font = Nothing
  Private Font16IT As Font = Nothing
  Private Font12IT As Font = Nothing
  Private Font12 As Font = Nothing
  Private Font10 As Font = Nothing
  Private Font10Greek As Font = Nothing
  Private Font10BoldGreek As Font = Nothing
  Private Font12BoldGreek As Font = Nothing
  Private Font9Greek As Font = Nothing
  Private Font10Bold As Font = Nothing
  Private Font9 As Font = Nothing
  Private Font9Bold As Font = Nothing
  Private Font9BoldItalic As Font = Nothing
  Private Font12Bold As Font = Nothing
  Private Font12Normal As Font = Nothing
  Private Font8 As Font = Nothing
  Private Font7 As Font = Nothing

  Private blackPen1 As Pen = Nothing
  Private blackPen2 As Pen = Nothing
  Private blackPen3 As Pen = Nothing

  Private Pinsel As SolidBrush = Nothing
  ''' <summary>
  ''' Holds the width of the line being placed; PrintPage sets it right before calling AlignX, which
  ''' reads it.
  ''' </summary>
  Private Textbreite As Double = 0.0
  Private Rechteck As Rectangle
  Private PhotometerTyp As Int32 = CONNECTION_TYPE.UV_VIS
  ''' <summary>
  ''' Seite and AnzahlSeiten only appear in the page counter text and default to 1.
  ''' </summary>
  Private Seite As Int32 = 1
  Private AnzahlSeiten As Int32 = 1
  ''' <summary>
  ''' After PrintPage, X is back at the left margin and Y lies 15 units below the second rule, which
  ''' is where the body starts.
  ''' </summary>
  Private X As Double = 0.0
  Private Y As Double = 0.0
  ''' <summary>
  ''' When False, every Draw call is skipped but all measuring and every Y advance still run, so the
  ''' height of the head can be found without drawing anything.
  ''' </summary>
  Private DoPrint As Boolean = True

  ''' <summary>
  ''' The value is only compared with CONNECTION_TYPE.VIS; any other value prints the UV/VIS line.
  ''' </summary>
  Friend WriteOnly Property Is_UV() As Int32
    Set(ByVal Value As Int32)
      PhotometerTyp = Value
    End Set
  End Property

  Friend WriteOnly Property Page() As Int32
    Set(ByVal value As Int32)
      Seite = value
    End Set
  End Property

  Friend WriteOnly Property Pages() As Int32
    Set(ByVal value As Int32)
      AnzahlSeiten = value
    End Set
  End Property

  Friend ReadOnly Property Last_Y_Position() As Double
    Get
      Return Y
    End Get
  End Property

  Friend ReadOnly Property Last_X_Position() As Double
    Get
      Return X
    End Get
  End Property

  Friend WriteOnly Property Do_Print() As Boolean
    Set(ByVal value As Boolean)
      DoPrint = value
    End Set
  End Property


  Friend ReadOnly Property IsDisposed() As Boolean
    Get
      Return disposed
    End Get
  End Property

#Region "Disposal"

  ''' <summary>
  ''' Each GDI object is disposed once and set to Nothing, and the null checks make a repeated call
  ''' harmless; Banner is only dropped, because it refers to the image held by MyParent._Customer.
  ''' </summary>
  Private Sub CleanUp()
    Try
      Banner = Nothing
      If Not Font16 Is Nothing Then
        Font16.Dispose()
        Font16 = Nothing
      End If
      If Not Font16IT Is Nothing Then
        Font16IT.Dispose()
        Font16IT = Nothing
      End If
      If Not Font12IT Is Nothing Then
        Font12IT.Dispose()
        Font12IT = Nothing
      End If
      If Not Font12 Is Nothing Then
        Font12.Dispose()
        Font12 = Nothing
      End If
      If Not Font10 Is Nothing Then
        Font10.Dispose()
        Font10 = Nothing
      End If
      If Not Font10Greek Is Nothing Then
        Font10Greek.Dispose()
        Font10Greek = Nothing
      End If
      If Not Font10BoldGreek Is Nothing Then
        Font10BoldGreek.Dispose()
        Font10BoldGreek = Nothing
      End If
      If Not Font12BoldGreek Is Nothing Then
        Font12BoldGreek.Dispose()
        Font12BoldGreek = Nothing
      End If
      If Not Font9Greek Is Nothing Then
        Font9Greek.Dispose()
        Font9Greek = Nothing
      End If
      If Not Font10Bold Is Nothing Then
        Font10Bold.Dispose()
        Font10Bold = Nothing
      End If
      If Not Font9 Is Nothing Then
        Font9.Dispose()
        Font9 = Nothing
      End If
      If Not Font9Bold Is Nothing Then
        Font9Bold.Dispose()
        Font9Bold = Nothing
      End If
      If Not Font9BoldItalic Is Nothing Then
        Font9BoldItalic.Dispose()
        Font9BoldItalic = Nothing
      End If
      If Not Font12Bold Is Nothing Then
        Font12Bold.Dispose()
        Font12Bold = Nothing
      End If
      If Not Font12Normal Is Nothing Then
        Font12Normal.Dispose()
        Font12Normal = Nothing
      End If
      If Not Font8 Is Nothing Then
        Font8.Dispose()
        Font8 = Nothing
      End If
      If Not Font7 Is Nothing Then
        Font7.Dispose()
        Font7 = Nothing
      End If

      If Not blackPen1 Is Nothing Then
        blackPen1.Dispose()
        blackPen1 = Nothing
      End If
      If Not blackPen2 Is Nothing Then
        blackPen2.Dispose()
        blackPen2 = Nothing
      End If
      If Not blackPen3 Is Nothing Then
        blackPen3.Dispose()
        blackPen3 = Nothing
      End If

      If Not Pinsel Is Nothing Then
        Pinsel.Dispose()
        Pinsel = Nothing
      End If

      ' Rectangle is a structure, so assigning Nothing resets it to an empty rectangle.
      Rechteck = Nothing

    Catch ex As Exception
      WriteError("Sub CleanUp", ex)
    End Try
  End Sub

  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      ' A call with disposing False frees nothing, but the flag is still set at the end of the
      ' method.
      If Not disposed Then
        If disposing Then
          CleanUp()
          ' Free unmanaged resources, this part is not needed.
          disposed = True
        End If
      End If
      disposed = True
    Catch ex As Exception
      WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
    End Try
  End Sub

  Friend Overloads Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Try
      Dispose(True)
      GC.SuppressFinalize(Me)
    Catch ex As Exception
      WriteError("Overloads Sub Dispose", ex)
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' Sub WriteError (alterntives Programm), write error to logfile and show messagebox
  ''' </summary>
  ''' <param name="Caller">name of the caller sub </param>
  ''' <param name="e">Exception e</param>
  ''' <remarks></remarks>
  Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
    Try
      ' The class and caller name come first, so the log shows where the exception arose.
      Dim Text As String = "Class clsDruckdokument, " & Caller & vbCrLf & e.ToString
      MyParent.WriteErrorM(Text, e)
    Catch
    End Try
  End Sub

  Friend Sub New()
    Try
      Textbreite = 0.0
      PhotometerTyp = CONNECTION_TYPE.UV_VIS
      Seite = 1
      AnzahlSeiten = 1

      ' Sizes are given in points; the Symbol faces are used for the Greek variants.
      Font16 = New Font("Arial", 16, FontStyle.Bold)
      Font16IT = New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
      Font12IT = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic)
      Font12 = New Font("Arial", 12, FontStyle.Regular)
      Font10 = New Font("Arial", 10, FontStyle.Regular)
      Font10Greek = New Font("Symbol", 10, FontStyle.Regular)
      Font10BoldGreek = New Font("Symbol", 10, FontStyle.Bold)
      Font12BoldGreek = New Font("Symbol", 12, FontStyle.Bold)
      Font9Greek = New Font("Symbol", 9, FontStyle.Regular)
      Font10Bold = New Font("Arial", 10, FontStyle.Bold)
      Font9 = New Font("Arial", 9, FontStyle.Regular)
      Font9Bold = New Font("Arial", 9, FontStyle.Bold)
      Font9BoldItalic = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic)
      Font12Bold = New Font("Arial", 12, FontStyle.Bold)
      Font12Normal = New Font("Arial", 12, FontStyle.Regular)
      Font8 = New Font("Arial", 8)
      Font7 = New Font("Arial", 7)

      ' Pen widths are in page units; the 2-wide pen draws the rule under the address, and the
      ' 1-wide pen draws the rule under the page counter.
      blackPen1 = New Pen(Color.Black, 1)
      blackPen2 = New Pen(Color.Black, 2)
      blackPen3 = New Pen(Color.Black, 3)

      Pinsel = New SolidBrush(Color.Black)

    Catch ex As Exception
      WriteError("Sub New", ex)
    End Try
  End Sub

  Friend Property SetMyParent() As GARRAVIO.frmUVIS
    Get
      Return MyParent
    End Get
    Set(ByVal Value As GARRAVIO.frmUVIS)
      MyParent = Value
    End Set
  End Property

  ''' <summary>
  ''' This is the only entry point to drawing the head; pass the event arguments of the
  ''' PrintDocument's PrintPage event.
  ''' </summary>
  Friend Sub PreparePage(ByRef Doc As System.Drawing.Printing.PrintDocument, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal GUID As String, ByVal Titel As String)
    PrintPage(Doc, e, GUID, Titel)
  End Sub

  ''' <summary>
  ''' Draws the page head: the customer's logo and address lines as set in frmAdressverwaltung,
  ''' the title with the photometer type, the document ID (when GUID is given) and the page
  ''' counter. Last_X_Position and Last_Y_Position then give where the page body starts. With
  ''' Do_Print = False only these positions are worked out.
  ''' </summary>
  Private Sub PrintPage(ByRef Doc As System.Drawing.Printing.PrintDocument, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal GUID As String, ByVal Titel As String)
    Try
      ' Same margin on both sides; for example, a page 850 wide gives Breite = 850 - 120 = 730.
      Dim Links As Double = 60.0
      Dim Breite As Double = e.PageBounds.Width - 2 * Links
      Dim Text As String = String.Empty
      X = Links
      Y = 40.0

      '--- Logo: width in percent of the line, 0 left, 1 centre, 2 right, 3 like 0 ---
      Banner = MyParent._Customer.Image
      ' Banner.Width > 0 guards the division in the height calculation below.
      If MyParent._Printer.UseLogo AndAlso Banner IsNot Nothing AndAlso Banner.Width > 0 Then
        ' The logo is scaled to a percentage of the line width with its aspect ratio kept, e.g.
        ' Breite 730 and ImageSize 50 give BW 365, and a 1000x200 image gives BH 73; position 1
        ' gives X = 60 + (730 - 365) / 2 = 242.5, and position 2 gives X = 425.
        Dim BW As Double = Breite * MyParent._Customer.ImageSize / 100.0
        Dim BH As Double = BW * Banner.Height / Banner.Width
        X = Links
        If MyParent._Customer.ImagePosition = 1 Then X = Links + (Breite - BW) / 2.0
        If MyParent._Customer.ImagePosition = 2 Then X = Links + Breite - BW
        ' CInt rounds half to even, so 242.5 becomes 242.
        Rechteck = New Rectangle(CInt(X), CInt(Y), CInt(BW), CInt(BH))
        If DoPrint Then e.Graphics.DrawImage(Banner, Rechteck)
        Y += BH + 5.0
      End If

      '--- Address: line 1 bold left part and normal right part, line 2 normal, line 3 bold italic ---
      With MyParent._Customer
        ' MeasureTrailingSpaces makes the space appended to Z1L count towards the width; without
        ' it the space is dropped and Z1R would touch Z1L.
        Dim Leerzeichen As New StringFormat(StringFormat.GenericDefault)
        Leerzeichen.FormatFlags = Leerzeichen.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        Dim Z1LBreite As Double = e.Graphics.MeasureString(.Z1L & " ", Font9Bold, New PointF(0, 0), Leerzeichen).Width
        Leerzeichen.Dispose()
        ' The two parts are aligned as one line, so Textbreite is their combined width.
        Textbreite = Z1LBreite + e.Graphics.MeasureString(.Z1R, Font9).Width
        X = AlignX(Links, Breite)
        If DoPrint Then e.Graphics.DrawString(.Z1L, Font9Bold, Pinsel, CSng(X), CSng(Y))
        X += Z1LBreite
        If DoPrint Then e.Graphics.DrawString(.Z1R, Font9, Pinsel, CSng(X), CSng(Y))
        ' The height is measured on a fixed sample text, so an empty address line still advances Y
        ' by a full line.
        Y += e.Graphics.MeasureString("TEST", Font9Bold).Height

        Textbreite = e.Graphics.MeasureString(.Z2, Font9).Width
        X = AlignX(Links, Breite)
        If DoPrint Then e.Graphics.DrawString(.Z2, Font9, Pinsel, CSng(X), CSng(Y))
        Y += e.Graphics.MeasureString("TEST", Font9).Height

        Textbreite = e.Graphics.MeasureString(.Z3, Font9BoldItalic).Width
        X = AlignX(Links, Breite)
        If DoPrint Then e.Graphics.DrawString(.Z3, Font9BoldItalic, Pinsel, CSng(X), CSng(Y))
        Y += e.Graphics.MeasureString("TEST", Font9BoldItalic).Height + 5.0
      End With
      If DoPrint Then e.Graphics.DrawLine(blackPen2, CSng(Links), CSng(Y), CSng(Links + Breite), CSng(Y))
      Y += 10.0

      '--- Title, centred, and the photometer type (Is_UV as ConnectionType: 1 is VIS) ---
      If Titel <> String.Empty Then
        Textbreite = e.Graphics.MeasureString(Titel, Font16).Width
        If DoPrint Then e.Graphics.DrawString(Titel, Font16, Pinsel, CSng(Links + (Breite - Textbreite) / 2.0), CSng(Y))
        Y += e.Graphics.MeasureString(Titel, Font16).Height
      End If
      If PhotometerTyp = CONNECTION_TYPE.VIS Then Text = "QUARIRIA® VIS" Else Text = "QUARIRIA® UV/VIS"
      Textbreite = e.Graphics.MeasureString(Text, Font12IT).Width
      If DoPrint Then e.Graphics.DrawString(Text, Font12IT, Pinsel, CSng(Links + (Breite - Textbreite) / 2.0), CSng(Y))
      Y += e.Graphics.MeasureString(Text, Font12IT).Height + 5.0

      '--- Document ID left, page counter right ---
      If GUID <> String.Empty Then
        ' The document ID and the page counter share one baseline; Y advances only once, after the
        ' counter.
        Text = "Document ID : " & GUID
        If DoPrint Then e.Graphics.DrawString(Text, Font8, Pinsel, CSng(Links), CSng(Y))
      End If
      ' The label comes from the language table (section "Print", key "Seite"), giving e.g. "Seite
      ' 2 / 5" with the counts taken from Page and Pages.
      Text = MyParent._lang.GetLangVal("Print", "Seite") & " " & Seite.ToString(CI) & " / " & AnzahlSeiten.ToString(CI)
      Textbreite = e.Graphics.MeasureString(Text, Font8).Width
      ' The counter is right-aligned, ending at the right margin.
      If DoPrint Then e.Graphics.DrawString(Text, Font8, Pinsel, CSng(Links + Breite - Textbreite), CSng(Y))
      Y += e.Graphics.MeasureString(Text, Font8).Height + 2.0
      If DoPrint Then e.Graphics.DrawLine(blackPen1, CSng(Links), CSng(Y), CSng(Links + Breite), CSng(Y))

      ' X is reset so that Last_X_Position reports the left edge of the body.
      X = Links
      Y += 15.0

    Catch ex As Exception
      ' If an exception occurs, X and Y keep the values they had reached, so the caller gets a
      ' partial position.
      WriteError("Sub PrintPage, GUID = " & GUID & ", Titel = " & Titel, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Start of a line Textbreite wide after the address alignment: 0 left, 1 centre, 2 right.
  ''' </summary>
  Private Function AlignX(ByVal Links As Double, ByVal Breite As Double) As Double
    ' Position 1 centres, 2 aligns right and any other value aligns left; for example, Breite 730
    ' and Textbreite 200 give 325 when centred and 590 when aligned right.
    Select Case MyParent._Customer.Position
      Case 1
        Return Links + (Breite - Textbreite) / 2.0
      Case 2
        Return Links + Breite - Textbreite
      Case Else
        Return Links
    End Select
  End Function

End Class
