' Prints or previews the IQC chart 4 report in landscape from the form's data table. PrintChart4
' copies GTable into tTable and adds three integer sort keys parsed from the text in column 3. It
' then works out the page count at 25 rows per page, shows a print or preview dialog, and sets the
' StartSeite, EndSeite, Seite and ErsteZeile fields that PrintDocument1_PrintPage reads. A
' PrintPage event draws one page by calling the header and part helpers in a fixed order, passing
' the running X/Y position through ByRef arguments, and then sets HasMorePages. EndPrint resets
' the page counters for the next job.
Imports System.Drawing.Printing
Imports System.Data.OracleClient
Imports System.Globalization
Imports System.Math
Imports Microsoft.Office.Interop

Partial Friend Class frmIQK
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Returns False if the set-point lookup fails, the dialog is cancelled or aborted, or any
  ''' exception is logged; otherwise returns True. With Pre True only the preview is shown; with Pre
  ''' False the chosen page range is printed and a log message is written.
  ''' </summary>
  Friend Function PrintChart4(ByVal Pre As Boolean) As Boolean
    Dim i As Integer
    Dim ObjRow As DataRow
    Dim NoOfCopies As Integer = 1
    Dim SetPrinter As String = String.Empty
    Dim erg As DialogResult
    Dim SortString As String

    Try
      ' Alle Daten laden und umkopieren
      tTable = GTable.Clone
      ' Rows are copied from last to first, so tTable holds GTable's rows in reverse order; the
      ' DataView sort applied in PrintPage sets the final printed order.
      For i = GTable.Rows.Count - 1 To 0 Step -1
        ' Neue Zeile erzeugen
        ObjRow = tTable.NewRow
        ObjRow.ItemArray = GTable.Rows(i).ItemArray
        tTable.Rows.Add(ObjRow)
      Next

      '++++++++++ einsortieren von 3 SORT-Spalten
      tTable.Columns.Add(New DataColumn("Sort_1", Type.GetType("System.Int32")))
      tTable.Columns.Add(New DataColumn("Sort_2", Type.GetType("System.Int32")))
      tTable.Columns.Add(New DataColumn("Sort_3", Type.GetType("System.Int32")))

      ' TMP Sollwerte Location  Werte holen
      If tTable.Rows.Count > 0 Then
        ' With an empty table Methodennummer keeps whatever value it already had.
        Methodennummer = tTable.Rows(0)(0).ToString
      End If
      If Not IsIQK Then
        ' Set-point values are loaded only for non-IQK charts, and a failed lookup stops before
        ' any dialog is shown.
        If Not GetSollwert(Methodennummer) Then
          Return False
        End If
      End If

      Sortsuccess = False
      Try
        ' Column 3 is read as fixed-position text and split into year (Sort_1), month (Sort_2) and
        ' day (Sort_3), so an ascending sort on the three keys is chronological. Day-month-year
        ' and month-day-year read positions 0–1 and 3–4, with the year from position 6 on;
        ' year-month-day reads 0–3 and 5–6, with the day from 8 on. Text that is too short or not
        ' numeric throws here, leaving Sortsuccess False.
        For i = 0 To tTable.Rows.Count - 1
          SortString = tTable.Rows(i)(3).ToString.Trim
          If rbtTagMonatJahr.Checked Then
            tTable.Rows(i)("Sort_3") = CInt(SortString.Substring(0, 2))
            tTable.Rows(i)("Sort_2") = CInt(SortString.Substring(3, 2))
            tTable.Rows(i)("Sort_1") = CInt(SortString.Substring(6))
          End If
          If rbtMonatTagJahr.Checked Then
            tTable.Rows(i)("Sort_2") = CInt(SortString.Substring(0, 2))
            tTable.Rows(i)("Sort_3") = CInt(SortString.Substring(3, 2))
            tTable.Rows(i)("Sort_1") = CInt(SortString.Substring(6))
          End If
          If rbtJahrMonatTag.Checked Then
            tTable.Rows(i)("Sort_1") = CInt(SortString.Substring(0, 4))
            tTable.Rows(i)("Sort_2") = CInt(SortString.Substring(5, 2))
            tTable.Rows(i)("Sort_3") = CInt(SortString.Substring(8))
          End If
        Next
        Sortsuccess = True
      Catch ex As Exception
        Sortsuccess = False
      End Try

      Seite = 0

      PrintDocument1.DefaultPageSettings.Landscape = True
      PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = True

      erg = DialogResult.None

      ' Rounds the 25-row page count up. For 60 rows, 2.4 rounds to 2 and 2.4 > 2 raises it to 3.
      ' For 50 rows the result is exactly 2. For 40 rows, Round already lifts 1.6 to 2. An empty
      ' table gives 0, which is raised to one page.
      Seiten = CInt(Round(GTable.Rows.Count / 25, 0))
      If (GTable.Rows.Count / 25) > Seiten Then
        Seiten += 1
      End If
      If Seiten < 1 Then Seiten = 1

      ' The preview always covers every page. Showing the dialog runs the PrintPage events itself,
      ' so StartSeite and EndSeite must be set before ShowDialog; Seite was already reset to 0
      ' above.
      If Pre Then
        ' Dialog PrintVorschau
        Using Prev As New PrintPreviewDialog
          With Prev
            .UseAntiAlias = True
            .Document = PrintDocument1
            .Document.DefaultPageSettings.Landscape = True
            .Document.DocumentName = Me.Text
            StartSeite = 1
            EndSeite = Seiten
            erg = .ShowDialog
          End With
        End Using
      Else
        ' Dialog Drucken
        Using Pd As New PrintDialog
          With Pd
            .Document = PrintDocument1
            .Document.DefaultPageSettings.Landscape = True
            .Document.DocumentName = Me.Text
            ' A page range can only be chosen for multi-page reports, and it defaults to all
            ' pages.
            If Seiten > 1 Then
              .AllowSomePages = True
              .PrinterSettings.MaximumPage = Seiten
              .PrinterSettings.MinimumPage = 1
              .PrinterSettings.FromPage = 1
              .PrinterSettings.ToPage = Seiten
            Else
              .AllowSomePages = False
            End If
            .AllowCurrentPage = False
            .AllowPrintToFile = True
            .AllowSelection = False
            erg = .ShowDialog
            ' The printer name and copy count are read only for the log message written after
            ' printing.
            SetPrinter = .PrinterSettings.PrinterName
            NoOfCopies = .PrinterSettings.Copies
            StartSeite = .PrinterSettings.FromPage
            EndSeite = .PrinterSettings.ToPage
            ' A FromPage below zero becomes 1, and an end page before the start page is raised to
            ' the start, so at least one page is in range.
            If StartSeite < 0 Then StartSeite = 1
            If EndSeite < StartSeite Then EndSeite = StartSeite
          End With
        End Using
      End If

      If erg = DialogResult.Cancel Or erg = DialogResult.Abort Then
        Return False
      End If

      ' Seite is set one below the first wanted page because PrintPage increments it before
      ' drawing. ErsteZeile is that page's zero-based first row; for example, StartSeite 3 gives
      ' Seite 2 and ErsteZeile 50.
      If Not Pre Then
        ' Select case von frmMain  11 Chart 4
        Seite = StartSeite - 1
        ErsteZeile = StartSeite * 25 - 25
        PrintDocument1.Print()
        MyParent._Writer.Save_Message = "   --- " & _
          NoOfCopies.ToString(CI) & " copies of IQC Chart 4 " & Me.Name & _
          " printed on " & SetPrinter
      End If
      Return True
    Catch ex As Exception
      WriteError("Sub PrintChart4, Pre = " & Pre.ToString, ex)
      Return False
    End Try


  End Function

  ''' <summary>
  ''' Maps a number of decimal places to a format string with at least one integer digit: 0 gives
  ''' "##0" and 3 gives "##0.000". Negative values or values above 4 fall back to two decimals.
  ''' </summary>
  Private Shared Function GetFormatString(ByVal Stellen As Integer) As String

    Select Case Stellen
      Case 0
        Return "##0"
      Case 1
        Return "##0.0"
      Case 2
        Return "##0.00"
      Case 3
        Return "##0.000"
      Case 4
        Return "##0.0000"
      Case Else
        Return "##0.00"
    End Select

  End Function

  ''' <summary>
  ''' Runs after every job, including a preview rendering, so the next print or preview starts from
  ''' the first page unless PrintChart4 sets the counters again.
  ''' </summary>
  Private Sub PrintDocument1_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
    Seite = 0
    ErsteZeile = 0
  End Sub

  ''' <summary>
  ''' Draws one landscape page. The header and parts one to four are placed from the top. The data
  ''' rows (part five), signature lines, IQK note, part six and part seven follow, with several of
  ''' them placed from the bottom edge using SplitArray offsets. The protocol language is switched
  ''' on for drawing, and the form language is restored after the Try block.
  ''' </summary>
  Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
    Dim rec As RectangleF
    Dim PrintHeight As Integer
    Dim PrintWidth As Integer
    Dim IsOut As Boolean()
    ' SplitArray holds distances up from the bottom of the printable area: index 1 for the
    ' signature line, 0 for the IQK note and 2 for the start of part seven. The whole array is
    ' also passed to PrintPartSeven, and picArray is passed to parts four and five.
    Dim SplitArray() As Integer = {15, 51, 412, 10, 25}
    Dim picArray() As Integer = {440, 498, 550, 605, 716}
    Dim Recta As Rectangle
    Dim StrArray(3) As String
    Dim PrintX, PrintY As Single
    Dim xadd As Integer = 0
    Dim Pr_Text As String
    Dim yadd As Integer = 0
    Dim PrintYStart As Single

    ' PrintableArea is in hundredths of an inch, not millimetres. It reports the portrait size
    ' even when Landscape is set, so the swap below makes the width the long side.
    rec = PrintDocument1.DefaultPageSettings.PrintableArea
    PrintHeight = CInt(rec.Height)
    PrintWidth = CInt(rec.Width)

    PrintX = 0
    PrintY = 0
    Pr_Text = String.Empty
    PrintYStart = 0

    Try
      ' Seite counts pages in this job; once it passes EndSeite, nothing is drawn and the job
      ' ends.
      Seite = Seite + 1
      If Seite > EndSeite Then
        e.HasMorePages = False
        Exit Sub
      End If
      Using dv As New DataView(tTable)
        Using EXTBrush As New SolidBrush(Color.Black)

          ' ---------------------------------------------------------------------------
          ' ----------- Spracheinstellung -------------------------------------------
          ' ---------------------------------------------------------------------------
          MyParent.SetProtocolLanguage()
          '######## Den Reportnamen aktuallisieren #####################################
          PrintDocument1.DocumentName = Me.Text


          '######## Die ersten Koordinaten oben links ##################################
          PrintDocument1.DefaultPageSettings.Landscape = True
          PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = True
          PrintDocument1.DefaultPageSettings.Margins.Top = 0
          PrintDocument1.DefaultPageSettings.Margins.Left = 0

          If PrintHeight > PrintWidth Then
            PrintHeight = CInt(rec.Width)
            PrintWidth = CInt(rec.Height)
          End If

          ' ---------------------------------------------------------------------------
          ' ----------- Drucken der Firmendaten -------------------------------------------
          ' ---------------------------------------------------------------------------

          ' Wenn variable Firmendaten
          If Not MyParent._Customer.Z1L = String.Empty Then
            ' The customer's own four company lines are used when the first one is set. Otherwise
            ' all four come from the language file, with the fourth being the company e-mail.
            StrArray(0) = MyParent._Customer.Z1L
            StrArray(1) = MyParent._Customer.Z1R
            StrArray(2) = MyParent._Customer.Z2
            StrArray(3) = MyParent._Customer.Z3
          Else
            StrArray(0) = MyParent._lang.GetLangVal("PR", "Firma1")
            StrArray(1) = MyParent._lang.GetLangVal("PR", "Firma2")
            StrArray(2) = MyParent._lang.GetLangVal("PR", "Firma3")
            StrArray(3) = MyParent._lang.GetLangVal("General", "Companyemail")
          End If

          ' ---------------------------------------------------------------------------
          ' ----------- Drucken der gesamten Parameter -------------------------------
          ' ---------------------------------------------------------------------------
          PrintY = 20
          ' Drawing starts 20 units from the top at X 150. yadd keeps that starting Y for parts
          ' four and six, and xadd is passed on as the left indent.
          xadd = 150
          PrintX = xadd
          yadd = CInt(PrintY)
          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES Kopfes --------------------------------
          ' ---------------------------------------------------------------------------

          PrintHeader(e, PrintX, PrintY, xadd)
          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 1.Teiles --------------------------------
          ' ---------------------------------------------------------------------------

          PrintPartOne(e, PrintX, PrintY, xadd)
          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 2.Teiles --------------------------------
          ' ---------------------------------------------------------------------------

          PrintPartTwo(e, PrintX, PrintY)

          ' PrintYStart records the Y where part three begins and is handed to part four.
          PrintYStart = PrintY

          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 3.Teiles --------------------------------
          ' ---------------------------------------------------------------------------

          PrintPartThree(e, PrintX, PrintY)
          ' ----------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 4.Teiles -------------------------------
          ' ----------------------------------------------------------------------

          PrintPartFour(e, PrintX, PrintY, Recta, PrintYStart, picArray, PrintWidth, yadd)
          ' ---------------------------------------------------------------------------
          ' ----------------------- EINSORTIEREN DER DATEN --------------------------------
          ' ---------------------------------------------------------------------------
          If Sortsuccess Then
            ' Rows are sorted chronologically by the three keys, then by the columns named like
            ' columns 14 and 15 of ds.Tables(1). tTable must have columns with those names, or the
            ' sort throws and the page ends in the Catch block. If parsing failed, rows are sorted
            ' by the text of column 3 instead.
            dv.Sort = "Sort_1, Sort_2, Sort_3, " & ds.Tables(1).Columns(14).ColumnName & ", " & ds.Tables(1).Columns(15).ColumnName
          Else
            dv.Sort = tTable.Columns(3).ColumnName
          End If

          ' IsOut gets one False entry per row of the sorted view and is shared by parts five and
          ' six. With an empty view, ReDim with -1 gives a zero-length array.
          ReDim IsOut(dv.Count - 1)
          IsOut.Initialize()

          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 5.Teiles --------------------------------
          ' ---------------------------------------------------------------------------
          PrintPartFive(e, dv, picArray, IsOut, PrintWidth)

          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES Unterschriftenteil --------------------------------
          ' ---------------------------------------------------------------------------
          Pr_Text = MyParent._lang.GetLangVal("frmIQK", "Betriebsverantwortlicher") & " : ____________________________"
          ' Bottom elements are placed relative to PrintHeight. With PrintHeight 800, the
          ' signature text sits at 754 (800 − 51 + 5), the IQK note at 785 and part seven at 388.
          PrintY = PrintHeight - SplitArray(1)
          PrintX = 700
          Using FontR9B As New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            e.Graphics.DrawString(Pr_Text, FontR9B, EXTBrush, PrintX, PrintY + 5)
            ' The user signature goes on the left at X 180 only when chkUnterschrift is checked.
            ' PrintX returns to 700 so the IQK note below lines up with the operator signature in
            ' both cases.
            If chkUnterschrift.Checked Then
              PrintX = 180
              Pr_Text = MyParent._lang.GetLangVal("frmIQK", "Anwenderunterschrift") & " : ____________________________"
              e.Graphics.DrawString(Pr_Text, FontR9B, EXTBrush, PrintX, PrintY + 5)
              PrintX = 700
            End If
          End Using
          PrintY = PrintHeight - SplitArray(0)

          ' ---------------------------------------------------------------------------
          ' ---------------------------TEXT für IQK ----------------------------------------------
          ' ---------------------------------------------------------------------------

          Using FontR7N As New System.Drawing.Font("Arial", 7, Drawing.FontStyle.Regular)
            ' The DWA note is printed only for IQK charts when the language is German.
            If (IsIQK And MyParent._lang.Sprache = "Deutsch") Then
              Pr_Text = MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " DWA - A 704"
              e.Graphics.DrawString(Pr_Text, FontR7N, EXTBrush, PrintX, PrintY)
            End If
          End Using

          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 6.Teiles --------------------------------
          ' ---------------------------------------------------------------------------
          PrintPartSix(e, dv, IsOut, yadd, PrintWidth)

          ' ---------------------------------------------------------------------------
          ' ----------------------- DRUCKEN DES 7.Teiles --------------------------------
          ' ---------------------------------------------------------------------------
          PrintY = PrintHeight - SplitArray(2)
          PrintX = 170
          PrintPartSeven(e, PrintX, PrintY, SplitArray, StrArray, PrintHeight)
        End Using
      End Using

      ' ---------------------------------------------------------------------------
      ' ----------------------- weiter Drucken ? -----------------------------
      ' ---------------------------------------------------------------------------
      PrintDocument1.DefaultPageSettings.Landscape = True
      ' Another page follows only while LetzteZeile is below GTable's last row index and the
      ' chosen end page has not been reached.
      If LetzteZeile < GTable.Rows.Count - 1 Then
        If Seite = EndSeite Then
          e.HasMorePages = False
        Else
          e.HasMorePages = True
        End If
      Else
        e.HasMorePages = False
      End If

    Catch ex As Exception
      WriteError("Sub PrintDocument1_PrintPage", ex)
      ' Any drawing error ends the job instead of requesting the failing page again.
      e.HasMorePages = False
    Finally
      Recta = Nothing
      Erase StrArray
      Erase picArray
      Erase IsOut
      Erase SplitArray
      Erase StrArray, picArray, SplitArray, IsOut
      Pr_Text = String.Empty
      Pr_Text = Nothing
      rec = Nothing
      xadd = Nothing
      yadd = Nothing
      PrintHeight = Nothing
      PrintWidth = Nothing
      PrintX = Nothing
      PrintY = Nothing
      PrintYStart = Nothing
    End Try

    ' Restores the on-screen language that SetProtocolLanguage replaced for printing; the early
    ' exit above never switched it.
    MyParent.SetFormLanguage()

  End Sub

  ''' <summary>
  ''' Draws the product line: the brand word, a raised "®  UV", a slash, a lowered "VIS" and the
  ''' form caption with "MN UV/VIS" replaced by the localized spectrometer name. X advances by each
  ''' measured width minus small offsets so the pieces sit close together, then is set to 900 for
  ''' the caller's next text. Y is left unchanged. On error X is not reset to 900.
  ''' </summary>
  Private Sub PrintHeader(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef X As Single, ByRef Y As Single, ByVal ix As Integer)
    Dim Pr_Text As String

    Try
      Using p_Brush As New System.Drawing.SolidBrush(Color.Black)
        Using FontR14BI As New System.Drawing.Font("Arial", 14, Drawing.FontStyle.Bold Or Drawing.FontStyle.Italic)
          ' QUARIRIA schreiben
          e.Graphics.DrawString("QUARIRIA", FontR14BI, p_Brush, X, Y)
          ' X restarts from ix rather than the incoming X; the caller passes the same value for
          ' both.
          X = ix + e.Graphics.MeasureString("QUARIRIA", FontR14BI).Width - 4
          ' den SpektraType aktualisieren
          Pr_Text = Text.Replace("MN UV/VIS", MyParent._lang.GetLangVal("General", "Spektrometer"))

          Using FontR12BI As New System.Drawing.Font("Arial", 12, Drawing.FontStyle.Bold Or Drawing.FontStyle.Italic)
            e.Graphics.DrawString("®  UV", FontR12BI, p_Brush, X, Y - 5) ' UV oben
            X = X + e.Graphics.MeasureString("®  UV", FontR12BI).Width - 7

            ' Einzeichnen: "/"
            e.Graphics.DrawString("/", FontR14BI, p_Brush, X, Y) ' Slash
            Using FontR14B As New System.Drawing.Font("Arial", 14, Drawing.FontStyle.Bold)
              X = X + e.Graphics.MeasureString("/", FontR14B).Width - 2
            End Using

            ' Einzeichnen: "VIS"
            e.Graphics.DrawString("VIS", FontR12BI, p_Brush, X, Y + 5)
            X = X + e.Graphics.MeasureString("VIS", FontR12BI).Width + 15

            ' SpektraType einzeichnen
            e.Graphics.DrawString(Pr_Text, FontR14BI, p_Brush, X, Y)
          End Using
        End Using
      End Using
      X = 900
    Catch ex As Exception
      WriteError("Sub PrintHeader", ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Draws the characteristic title at X 900 on the header's line. One line lower it draws the
  ''' plant line at the indent and the unit/characteristic text at X 900. It then draws the
  ''' operating-method label and text at X 20, moving the caller's Y down as it goes. Hoch1 is the
  ''' height of 14-point bold text and Hoch2 the height of 9-point regular text.
  ''' </summary>
  Private Sub PrintPartOne(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef X As Single, ByRef y As Single, ByVal ix As Integer)
    Dim progText As String = String.Empty
    Dim n As Integer
    Dim part1, part2 As String
    Dim Hoch1 As Single
    Dim Hoch2 As Single = 0

    Hoch1 = 0
    n = 0 : part1 = String.Empty : part2 = String.Empty
    Try
      Using p_brush As New System.Drawing.SolidBrush(Color.Black)
        Using p_Sfont As New System.Drawing.Font("Arial", 14, Drawing.FontStyle.Bold)
          Hoch1 = e.Graphics.MeasureString("TEST", p_Sfont).Height
        End Using

        Using FontR12B As New System.Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
          progText = MyParent._lang.GetLangVal("frmIQK", "Kenngroeße") & " :"
          e.Graphics.DrawString(progText, FontR12B, p_brush, X, y)

          y = y + Hoch1
          X = ix
          progText = MyParent._lang.GetLangVal("frmIQK", "Anlage") & " / " & MyParent._lang.GetLangVal("Print", "S1Z5")
          ' A plant value of "XXXXX" is left off the printed line.
          If Not txtAnlage.Text = "XXXXX" Then
            progText = progText & txtAnlage.Text.Trim
          End If
          e.Graphics.DrawString(progText, FontR12B, p_brush, X, y)

          X = 900
          ' The wavelength is added in parentheses only when nothing is selected in lstStandard2.
          If lstStandard2.SelectedIndex > -1 Then
            progText = lbltxtEinheit.Text & " " & Kenngröße
            e.Graphics.DrawString(progText, FontR12B, p_brush, X, y)
          Else
            progText = lbltxtEinheit.Text & " " & Kenngröße & " (" & Wellenlänge & ")"
            e.Graphics.DrawString(progText, FontR12B, p_brush, X, y)
          End If
        End Using
        X = 20
        y = y + Hoch1 * 2

        progText = MyParent._lang.GetLangVal("frmIQK", "Betriebsmethode") & " :"
        Using FontR9N As New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Regular)
          Hoch2 = e.Graphics.MeasureString("TEST", FontR9N).Height
        End Using

        Using FontR9B As New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
          ' The label is drawn 16 units above the current Y, so it sits above the method text that
          ' follows.
          e.Graphics.DrawString(progText, FontR9B, p_brush, X, y - 16)
        End Using

        y = y + (Hoch2 * 1.3)
        lbltxtMethode.Text = lbltxtMethode.Text.Trim
        lbltxtMethode.Text = lbltxtMethode.Text.Trim

        ' With a standard selected, the method text splits right after the first "®" (unless it is
        ' at index 0), keeping the mark on the first line. Otherwise, text longer than 10
        ' characters splits after the first space at or beyond index 10: "ABCDEFGHIJKL MNO" gives
        ' "ABCDEFGHIJKL " and "MNO". Without such a space, text of 14 or more characters is cut to
        ' 13, and shorter text is printed whole.
        If lstStandard2.SelectedIndex > -1 And Not lbltxtMethode.Text.Trim = String.Empty Then

          n = lbltxtMethode.Text.IndexOf("®", StringComparison.Ordinal)
          If n > 0 Then
            part1 = lbltxtMethode.Text.Substring(0, n + 1)
            part2 = lbltxtMethode.Text.Substring(n + 1)
          Else
            If lbltxtMethode.Text.Length > 10 Then
              n = lbltxtMethode.Text.IndexOf(" ", 10, StringComparison.Ordinal)
              If n > 0 Then
                part1 = lbltxtMethode.Text.Substring(0, n + 1)
                part2 = lbltxtMethode.Text.Substring(n + 1)
              Else
                If Not lbltxtMethode.Text.Length < 14 Then
                  progText = lbltxtMethode.Text.Substring(0, 13)
                Else
                  progText = lbltxtMethode.Text
                End If
              End If
            Else
              progText = lbltxtMethode.Text
            End If
          End If

          Using FontR9N As New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Regular)
            Hoch2 = e.Graphics.MeasureString("TEST", FontR9N).Height
            ' Both parts stay empty when no split happened, so the single-line text is drawn.
            ' Otherwise the two lines go 0.1 line above Y and 0.9 line below it.
            If part1 = String.Empty And part2 = String.Empty Then
              e.Graphics.DrawString(progText, FontR9N, p_brush, X, y)
            Else
              e.Graphics.DrawString(part1, FontR9N, p_brush, X, CSng(y - (0.1 * Hoch2)))
              e.Graphics.DrawString(part2, FontR9N, p_brush, X, CSng(y + (0.9 * Hoch2)))
            End If
          End Using
          ' Y advances only 0.3 of a line after the method text, whether one or two lines were
          ' drawn.
          y = y + (0.3 * Hoch2)

        Else
          ' Without a selected standard, the same space split and truncation apply, but there is
          ' no "®" rule.
          If Not lbltxtMethode.Text.Trim = String.Empty Then
            Using FontR9N As New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Regular)
              Hoch2 = e.Graphics.MeasureString("TEST", FontR9N).Height
              If lbltxtMethode.Text.Length > 10 Then
                n = lbltxtMethode.Text.IndexOf(" ", 10, StringComparison.Ordinal)
                If n > 0 Then
                  part1 = lbltxtMethode.Text.Substring(0, n + 1)
                  part2 = lbltxtMethode.Text.Substring(n + 1)
                  e.Graphics.DrawString(part1, FontR9N, p_brush, X, CSng(y - (0.1 * Hoch2)))
                  e.Graphics.DrawString(part2, FontR9N, p_brush, X, CSng(y + (0.9 * Hoch2)))
                Else
                  If Not lbltxtMethode.Text.Length < 14 Then
                    progText = lbltxtMethode.Text.Substring(0, 13)
                  Else
                    progText = lbltxtMethode.Text
                  End If
                  e.Graphics.DrawString(progText, FontR9N, p_brush, X, y)
                End If
              Else
                progText = lbltxtMethode.Text
                e.Graphics.DrawString(progText, FontR9N, p_brush, X, y)
              End If
            End Using
          End If
          ' Y advances even when the method text is empty, using the 9-point height measured
          ' earlier.
          y = CSng(y + (0.3 * Hoch2))
        End If

      End Using
    Catch ex As Exception
      WriteError("Sub PrintPartOne", ex)
    Finally
      Hoch2 = Nothing
      Hoch1 = Nothing
      n = Nothing
      part1 = String.Empty
      part2 = String.Empty
      progText = String.Empty
      part1 = Nothing
      part2 = Nothing
      progText = Nothing
    End Try

  End Sub

End Class
