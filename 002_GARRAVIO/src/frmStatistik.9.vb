' Prints a spectrophotometer calibration protocol as a PrintDocument page handler. The form-level
' page counter Seite chooses what each call draws. Page 1 holds the method header, the settings,
' the calibration graph and the regression statistics. Page 2 holds the detection limits, the
' first 25 calibration points, and a right column with the equation, factors and remarks. Page 3
' and later continue the point table from the form-level StartIndex. Every printed text is looked
' up through the protocol language, and the form language is restored afterwards.
Option Strict Off
Option Explicit On
Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once for each page the PrintDocument asks for. It reads Seite and StartIndex, and only
    ''' ever increases them, so a new job must begin with Seite at 0 for the first call to produce
    ''' page 1. Layout is a running cursor: sStart is the x position and sBottom the y position,
    ''' which moves down by multiples of the measured line height sTime. Page 1 always sets
    ''' HasMorePages; later pages set it only when the table was cut off. Any exception is logged
    ''' and ends the job.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim PosA() As Double
        Dim temp_extinktion As String
        Dim temp_konzentration As String
        Dim Punkte As Integer
        Dim Markierung As String
        Dim MehrSeiten As Boolean

        Dim img_graf As System.Drawing.Image

        ' The image currently shown in Picture1 is the graph that is scaled onto page 1. It is
        ' only read here, never changed.
        img_graf = Me.Picture1.Image
        Dim myrect As New System.Drawing.Rectangle

        Dim ShortExt As String
        ' Fetched once and reused as the extinction column header and as the unit suffix on
        ' extinction-based statistics, for example "Sy,x = 0.0123 " followed by this label.
        ShortExt = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

        MehrSeiten = False
        Punkte = 0
        temp_extinktion = String.Empty
        temp_konzentration = String.Empty
        Markierung = String.Empty

        ' sHeader, sTop and sTime hold the measured heights of 16 pt bold, 12 pt and 10 pt Arial
        ' and serve as line-spacing units. sStart and sBottom are the x and y cursor. sRightColumn
        ' is a second y cursor, used only for the right-hand column on page 2.
        Dim [sTop], sTime, sBottom, sStart, sHeader, sRightColumn As Single
        sHeader = 0 : [sTop] = 0 : sTime = 0
        sStart = 0 : sBottom = 0 : sRightColumn = 0
        Dim DruckZeile As String = String.Empty

        Try
            ' The document name and default page settings are set on every page call. All
            ' positions below are absolute coordinates on the page.
            PrintDocument1.DocumentName = MyParent._lang.GetLangVal("PrintSM", "Title")
            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            PrintDocument1.DefaultPageSettings.Margins.Right = 725
            PrintDocument1.DefaultPageSettings.Landscape = False
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False

            ' Switches the lookups to the protocol language before any printed label is read.
            ' SetFormLanguage at the end switches back once the Try block finishes, whether the
            ' page printed or an exception was caught.
            MyParent.SetProtocolLanguage()

            Dim Spalten As Integer = 2
            ' The column count passed to PreparePrintA follows the same limit as the point table.
            ' For example, 30 points give Spalten = 3, and the table then spills onto page 3
            ' because a page holds points 1 to 25 only.
            If Messpunkte > 24 Then Spalten = 3

            ' Each height comes from measuring a sample string in the given font on this page's
            ' Graphics, so spacing follows the printer's units and resolution instead of fixed
            ' numbers.
            Using TextFontsHead As Font = New Font("Arial", 16, FontStyle.Bold)
                sHeader = e.Graphics.MeasureString("TEST", TextFontsHead).Height
            End Using

            Dim TextFonts12 As Font = New Font("Arial", 12, FontStyle.Regular)
            Try
                [sTop] = e.Graphics.MeasureString("TEST", TextFonts12).Height
            Finally
                If Not TextFonts12 Is Nothing Then TextFonts12.Dispose()
            End Try

            Using TextFontBrush As SolidBrush = New SolidBrush(Color.Black)
                Using TextFonts As Font = New Font("Arial", 10, FontStyle.Regular)
                    sTime = e.Graphics.MeasureString("TEST", TextFonts).Height

                    Using TextFonts10 As Font = New Font("Arial", 10, FontStyle.Bold)
                        Using TextFonts12B As Font = New Font("Arial", 12, FontStyle.Bold)
                            ' Seite is a form-level field, so the count survives between PrintPage
                            ' calls. After this line, 1 means the summary page, 2 the first table
                            ' page, and 3 or more a continuation page.
                            Seite += 1

                            If Seite = 1 Then

                                ' The two PreparePrintA overloads differ only by the extra
                                ' "Standard Test" argument passed when the printer setting UseGUID
                                ' is on. Both return the content origin in PosA.
                                If MyParent._Printer.UseGUID Then
                                    PosA = MyParent.PreparePrintA(PrintDocument1, e, "Standard Test", String.Empty, Seite, Spalten, MyParent._lang.GetLangVal("PrintSM", "Title"), True)
                                Else
                                    PosA = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, Spalten, MyParent._lang.GetLangVal("PrintSM", "Title"), True)
                                End If

                                ' PosA(0) and PosA(1) are the x and y where the header
                                ' preparation leaves room for content. Here only the y is kept;
                                ' the creation date line is placed at x 560.
                                sStart = CSng(PosA(0))
                                sBottom = CSng(PosA(1))
                                sStart = 560

                                Using TheFont As New Font("Arial", 9, FontStyle.Regular)
                                    ' The creation date and time come from _Ersteller and are
                                    ' drawn in 9 pt at the x 560 set just above, level with
                                    ' PosA(1).
                                    DruckZeile = MyParent._lang.GetLangVal("frmCola_Faktor", "ErstelltAm") & " : " & _Ersteller.CreationDate & "   " & _Ersteller.CreationTime
                                    e.Graphics.DrawString(DruckZeile, TheFont, TextFontBrush, sStart, sBottom)
                                    sStart = 60
                                    ' After the date line the cursor returns to the left margin x
                                    ' 60 and moves down by one header height plus one 12 pt
                                    ' height, leaving a gap before the bold method-name line.
                                    sBottom = sBottom + sHeader + [sTop]
                                End Using

                                DruckZeile = MyParent._lang.GetLangVal("Photometer", "Name") & " : "
                                DruckZeile = DruckZeile & " " & Me.txtMethodenName.Text
                                e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sBottom)
                                ' The method name is followed by two 10 pt line heights. The
                                ' paired rows below step 1.3 line heights each, with the left item
                                ' at x 60 and the right item at x 350.
                                sBottom = sBottom + 2 * sTime

                                DruckZeile = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                                DruckZeile = DruckZeile & " " & MyParent._Geraet.Seriennummer
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sStart = 350
                                DruckZeile = MyParent._lang.GetLangVal("General", "Operator") & " : "
                                DruckZeile = DruckZeile & " " & MyParent._MN_User.User_Name
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                ' sBottom is Single but the expression is Double, and Option
                                ' Strict Off lets the narrowing happen implicitly. Adding Option
                                ' Strict On would require CSng around each such step.
                                sBottom = sBottom + 1.3 * sTime
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                sStart = 60
                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Anzahl")
                                ' GetAllPoints is printed with the CI culture, while the
                                ' statistics below use Format, which follows the thread's current
                                ' culture.
                                DruckZeile = DruckZeile & " " & GetAllPoints.ToString(CI)
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sStart = 350
                                DruckZeile = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : "
                                DruckZeile = DruckZeile & " " & Me.lstWellenlänge.Text & " nm"
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.3 * sTime
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                sStart = 60
                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Unit")
                                DruckZeile = DruckZeile & " " & Me.lstEinheit.Text
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sStart = 350
                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Reg")
                                DruckZeile = DruckZeile & " " & Me.lstReg.Text
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.3 * sTime
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                sStart = 60
                                ' The simulation-mode line is printed only when chkSimulation is
                                ' ticked. Because it is in the 12 pt bold font, it pushes every
                                ' following line down by 1.3 of the 12 pt height.
                                If chkSimulation.Checked = True Then
                                    DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "SimulationMode")
                                    e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.3 * [sTop]
                                End If
                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Typ") & " "
                                If Me.optWater.Checked = True Then
                                    DruckZeile = DruckZeile & MyParent._lang.GetLangVal("PrintSM", "Blind1")
                                Else
                                    DruckZeile = DruckZeile & MyParent._lang.GetLangVal("PrintSM", "Blind2")
                                End If
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sStart = 350
                                DruckZeile = MyParent._lang.GetLangVal("frmScandaten", "Label2")
                                ' If no cuvette is selected, SelectedItem is Nothing and ToString
                                ' throws. The Catch then logs the error and stops printing after a
                                ' partial page.
                                DruckZeile = DruckZeile & " : " & Me.lstKüvette.SelectedItem.ToString() & " mm"
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sStart = 60
                                ' With chkNull ticked, one extra line is drawn 1.3 line heights
                                ' down and then 4.7 more are added. Without it, 5 are added. The
                                ' title line below therefore sits 6 line heights under the
                                ' blank-type row instead of 5.
                                If Me.chkNull.Checked = True Then
                                    sBottom = sBottom + 1.3 * sTime
                                    DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "chkNull2")
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 4.7 * sTime
                                Else
                                    sBottom = sBottom + 5 * sTime
                                End If

                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Title2")
                                e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 2 * sTime

                                ' The graph goes in a fixed 295 by 295 box at x 412, starting two
                                ' line heights under the title. The statistics that follow run
                                ' down the left side at x 60, next to the graph.
                                myrect = New System.Drawing.Rectangle(412, CInt(sBottom), 295, 295)
                                MyParent.ScaleImage(e.Graphics, img_graf, myrect)
                                DruckZeile = " "
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 2 * sTime

                                ' Each statistic array is indexed by the regression chosen in
                                ' lstReg (0 linear up to 3 quartic, as the equation cases show).
                                ' Values below 0.0001 get "<" instead of "=", because "0.0000"
                                ' formatting would otherwise show them as an exact zero. For
                                ' example, a variance of 0.00003 prints "Va < 0.0000".
                                If V(lstReg.SelectedIndex) < 0.0001 Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Varianz") & " Va < "
                                Else
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Varianz") & " Va = "
                                End If
                                DruckZeile = DruckZeile & Format(V(lstReg.SelectedIndex), "0.0000")
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "R") & " R^2 = "
                                ' R^2 is always printed with "=", with no small-value check, and
                                ' carries no unit.
                                DruckZeile = DruckZeile & " " & Format(K(lstReg.SelectedIndex), "0.0000")
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                If Sy0(lstReg.SelectedIndex) < 0.0001 Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Restst") & " Sy,x < "
                                Else
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Restst") & " Sy,x = "
                                End If
                                DruckZeile = DruckZeile & " " & Format(Sy0(lstReg.SelectedIndex), "0.0000") & " " & ShortExt
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                ' In DIN mode a line with a fixed, hard-coded DIN residual
                                ' deviation is printed under the computed one. The other DIN-mode
                                ' lines further down follow the same pattern and never use the
                                ' measured data.
                                If IsDINMode Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Restst") & " S(DIN) = 0.192"
                                    DruckZeile = DruckZeile & " " & ShortExt
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime
                                End If

                                ' Standard deviations of the intercept and slope exist only for
                                ' the linear model, so they always read the index-0 entries of SF0
                                ' and SF1 whatever else is selected.
                                If lstReg.SelectedIndex = 0 Then
                                    If SF0(0) < 0.0001 Then
                                        DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Stv") & " a S(F0) < "
                                    Else
                                        DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Stv") & " a S(F0) = "
                                    End If
                                    DruckZeile = DruckZeile & " " & Format(SF0(0), "0.0000") & ShortExt
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime

                                    If SF1(0) < 0.0001 Then
                                        DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Stv") & " b S(F1) < "
                                    Else
                                        DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Stv") & " b S(F1) = "
                                    End If
                                    ' The slope deviation's unit is built as extinction label per
                                    ' concentration unit, for example "0.0021 E/mg/l" when
                                    ' ShortExt is "E" and the unit is "mg/l".
                                    DruckZeile = DruckZeile & " " & Format(SF1(0), "0.0000") & " " & ShortExt & "/" & lstEinheit.Text.Trim
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime
                                End If

                                If verfSt(lstReg.SelectedIndex) < 0.0001 Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfSt") & " s(x0) < "
                                Else
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfSt") & " s(x0) = "
                                End If
                                ' Method standard deviation s(x0) is in concentration units, so
                                ' lstEinheit is appended. Its coefficient of variation V(x0) below
                                ' is appended with "%".
                                DruckZeile = DruckZeile & " " & Format(verfSt(lstReg.SelectedIndex), "0.0000") & " " & lstEinheit.Text.Trim
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                If IsDINMode Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfSt") & " s(DIN) = 0.0199"
                                    DruckZeile = DruckZeile & " " & lstEinheit.Text.Trim
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime
                                End If

                                If verfVarKo(lstReg.SelectedIndex) < 0.0001 Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfVar") & " V(x0) < "
                                Else
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfVar") & " V(x0) = "
                                End If
                                DruckZeile = DruckZeile & " " & Format(verfVarKo(lstReg.SelectedIndex), "0.0000") & " %"
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                If IsDINMode Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "VerfVar") & " V(DIN) = 7.2364 %"
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime
                                End If

                                ' Sx, Sy and Sxy are printed without the "<" check, so very small
                                ' values show as 0.0000.
                                DruckZeile = "Sx = "
                                DruckZeile = DruckZeile & Format(Sx(lstReg.SelectedIndex), "0.0000") & " " & lstEinheit.Text.Trim
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                DruckZeile = "Sy = "
                                DruckZeile = DruckZeile & Format(Sy(lstReg.SelectedIndex), "0.0000") & " " & ShortExt
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                DruckZeile = "Sxy = "
                                DruckZeile = DruckZeile & Format(Sxy(lstReg.SelectedIndex), "0.0000")
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                DruckZeile = MyParent._lang.GetLangVal("PrintSM", "KritischerWert") & " = "
                                ' The critical value is read from Det, not from the per-regression
                                ' arrays, so it is the same whichever regression is selected.
                                DruckZeile = DruckZeile & Format(Det.Critical_Y_Value, "0.0000") & " " & ShortExt
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.4 * sTime

                                If IsDINMode Then
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "KritischerWert") & " = 3.154"
                                    DruckZeile = DruckZeile & " " & ShortExt
                                    e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.4 * sTime
                                End If

                                ' Page 1 always requests another page, so the table page always
                                ' follows. The Seite > 1 block below is skipped on this call
                                ' because Seite is still 1.
                                e.HasMorePages = True

                            End If

                            If Seite > 1 Then
                                MehrSeiten = False

                                If MyParent._Printer.UseGUID Then
                                    ' Later pages pass the literal "@@@@@" as the title argument
                                    ' where page 1 passed the translated title. Otherwise the
                                    ' UseGUID choice is the same as on page 1.
                                    PosA = MyParent.PreparePrintA(PrintDocument1, e, "Standard Test", String.Empty, Seite, Spalten, "@@@@@", True)
                                Else
                                    PosA = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, Spalten, "@@@@@", True)
                                End If

                                ' Only the x position from PreparePrintA is used here. The y
                                ' cursor starts at a fixed 150 on every continuation page.
                                sStart = CSng(PosA(0))

                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                sBottom = 150
                                Dim PerText As String = String.Empty
                                ' Maps the lstAlpha index to the probability label used in the
                                ' limit lines and in the legend. Indexes 1 and 5 both give "95%".
                                ' Any other index, including -1 with nothing selected, leaves the
                                ' text empty and prints "P: )".
                                Select Case Me.lstAlpha.SelectedIndex
                                    Case 0 : PerText = "90%"
                                    Case 1 : PerText = "95%"
                                    Case 2 : PerText = "99%"
                                    Case 3 : PerText = "99.5%"
                                    Case 4 : PerText = "99.9%"
                                    Case 5 : PerText = "95%"
                                End Select

                                DruckZeile = MyParent._lang.GetLangVal("Photometer", "Name") & " : "
                                DruckZeile = DruckZeile & " " & Me.txtMethodenName.Text
                                e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.3 * sTime

                                ' The limit block appears only on page 2. Continuation pages go
                                ' straight from the method name to the value table.
                                If Seite = 2 Then
                                    ' The detection, decision and determination limits and VB1 are
                                    ' printed only for the linear regression. Their values come
                                    ' from the form-level results, not from the per-regression
                                    ' arrays.
                                    If Me.lstReg.SelectedIndex = 0 Then
                                        DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "Nachweisgrenze") & " (DIN 32645, "
                                        DruckZeile = DruckZeile & "P: " & PerText & ") = "
                                        DruckZeile = DruckZeile & " " & Format(Nachweisgrenze, "0.0000") & " " & lstEinheit.Text.Trim
                                        If IsDINMode Then DruckZeile = DruckZeile & "   (DIN = 0.070 " & lstEinheit.Text.Trim & ")"
                                        e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                        sBottom = sBottom + 1.3 * sTime

                                        DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "Erfassungsgrenze") & " (DIN 32645, "
                                        DruckZeile = DruckZeile & "P: " & PerText & ") = "
                                        DruckZeile = DruckZeile & " " & Format(Erfassungsgrenze, "0.0000") & " " & lstEinheit.Text.Trim
                                        If IsDINMode Then DruckZeile = DruckZeile & "   (DIN = 0.13 " & lstEinheit.Text.Trim & ")"
                                        e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                        sBottom = sBottom + 1.3 * sTime

                                        DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "Bestimmungsgrenze") & " (DIN 32645, "
                                        DruckZeile = DruckZeile & "P: " & PerText & ", k=3) = "
                                        DruckZeile = DruckZeile & " " & Format(Bestimmungsgrenze, "0.0000") & " " & lstEinheit.Text.Trim
                                        If IsDINMode Then DruckZeile = DruckZeile & "   (DIN = 0.21 " & lstEinheit.Text.Trim & ")"
                                        e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                        sBottom = sBottom + 1.3 * sTime

                                        DruckZeile = "VB(1/2) ="
                                        DruckZeile = DruckZeile & " ±" & Format(VB1, "0.000") & " " & lstEinheit.Text
                                        e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                        sBottom = sBottom + 4 * sTime
                                    End If

                                    ' For index 2 (cubic) only VB2 is printed. Indexes 1 and 3
                                    ' print no limit block, so the table starts right under the
                                    ' method name.
                                    If Me.lstReg.SelectedIndex = 2 Then
                                        DruckZeile = "VB(1/2) ="
                                        DruckZeile = DruckZeile & " ±" & Format(VB2, "0.000") & " " & lstEinheit.Text
                                        e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom)
                                        sBottom = sBottom + 4 * sTime
                                    End If

                                End If
                                DruckZeile = MyParent._lang.GetLangVal("General", "Werte")
                                ' The right column on page 2 starts level with the "Werte"
                                ' heading, so the equation block lines up with the top of the
                                ' table.
                                sRightColumn = sBottom
                                e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 2.3 * sTime

                                ' The table header columns sit at x 90, 210 and 280, matching the
                                ' number, extinction and concentration cells of each row. The
                                ' status mark goes at x 350.
                                sStart = 90
                                e.Graphics.DrawString(MyParent._lang.GetLangVal("PrintSM", "Standard"), TextFonts10, TextFontBrush, sStart, sBottom)
                                sStart = 210
                                e.Graphics.DrawString(ShortExt, TextFonts10, TextFontBrush, sStart, sBottom)
                                sStart = 280
                                e.Graphics.DrawString(Me.lstEinheit.Text, TextFonts10, TextFontBrush, sStart, sBottom)
                                sBottom = sBottom + 1.2 * sTime

                                Punkte = 0
                                temp_extinktion = String.Empty
                                temp_konzentration = String.Empty
                                MehrSeiten = False
                                ' Resumes at StartIndex, the row index saved by the previous page,
                                ' and shows numbers 1-based (row index 24 is printed as 25).
                                ' Column 1 of dt is printed as the extinction and column 2 as the
                                ' concentration, both as stored text.
                                For Punkte = StartIndex To (Me.Messpunkte - 1)
                                    temp_extinktion = dt.Rows(Punkte).Item(1).ToString
                                    temp_konzentration = dt.Rows(Punkte).Item(2).ToString
                                    ' Column 3 is the flag for whether a point is used. A used
                                    ' point is marked "x" when Outlier flags it and "*" otherwise.
                                    ' An unused point is marked "-", and the legend drawn after
                                    ' the table explains the three marks.
                                    If CBool(dt.Rows(Punkte).Item(3)) = True Then
                                        If Outlier(Punkte) = True Then
                                            Markierung = "x"
                                        Else
                                            Markierung = "*"
                                        End If
                                    Else
                                        Markierung = "-"
                                    End If
                                    sStart = 90
                                    e.Graphics.DrawString((Punkte + 1).ToString(CI), TextFonts, TextFontBrush, sStart, sBottom)
                                    sStart = 210
                                    e.Graphics.DrawString(temp_extinktion, TextFonts, TextFontBrush, sStart, sBottom)
                                    sStart = 280
                                    e.Graphics.DrawString(temp_konzentration, TextFonts, TextFontBrush, sStart, sBottom)
                                    sStart = 350
                                    e.Graphics.DrawString(Markierung, TextFonts, TextFontBrush, sStart, sBottom)
                                    sBottom = sBottom + 1.1 * sTime
                                    ' The page breaks only after row index 24 and only if more
                                    ' rows remain. For example, with 30 points page 2 prints 1 to
                                    ' 25, saves StartIndex 25 and asks for page 3, which prints 26
                                    ' to 30. The loop there starts at 25, so index 24 is never
                                    ' reached again and there is no further break. With exactly 25
                                    ' points the check fails because 24 is not less than 24.
                                    If Punkte = 24 AndAlso Punkte < Me.Messpunkte - 1 Then
                                        StartIndex = 25
                                        MehrSeiten = True
                                        Exit For
                                    End If
                                Next
                                sStart = 60
                                DruckZeile = "* : OK, - : " & MyParent._lang.GetLangVal("frmStatistik", "Entfernt")
                                DruckZeile = DruckZeile & ", x : " & MyParent._lang.GetLangVal("frmStatistik", "InvalidValue")
                                DruckZeile = DruckZeile & " (" & PerText & ")"
                                ' The legend sits 0.4 line heights under the last row and repeats
                                ' the probability label from PerText.
                                e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sBottom + 0.4 * sTime)

                                ' The equation, factors and remarks are drawn only on page 2, in
                                ' the right column at x 400, advancing sRightColumn rather than
                                ' sBottom.
                                If Seite = 2 Then
                                    sStart = 400
                                    DruckZeile = MyParent._lang.GetLangVal("frmStatistik", "Gleichung")
                                    e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sRightColumn)
                                    sRightColumn = sRightColumn + 2 * sTime

                                    ' The printed equation and the number of coefficients follow
                                    ' the selected degree. Only the linear case appends units to A
                                    ' and B and, in DIN mode, fixed DIN values.
                                    Select Case lstReg.SelectedIndex
                                        Case 0
                                            DruckZeile = "Y = B * x + A"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "A = " & Math.Round(Me.A(0), 4).ToString(CI) & "        " & ShortExt
                                            If IsDINMode Then DruckZeile = DruckZeile & "   (DIN = 2.481 " & ShortExt & ")"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "B = " & Math.Round(Me.B(0), 4).ToString(CI) & "        " & ShortExt & "/" & lstEinheit.Text
                                            If IsDINMode Then DruckZeile = DruckZeile & "   (DIN = 9.662 " & ShortExt & "/" & lstEinheit.Text & ")"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 2 * sTime

                                            ' The intercept as a percentage of Ymax is skipped
                                            ' when A is exactly 0. For example, A = 0.05 and Ymax
                                            ' = 2.5 give 100 × 0.05 / 2.5 = 2 %. The result is
                                            ' assigned to sBottom, so it does not move
                                            ' sRightColumn.
                                            If A(0) <> 0 Then
                                                DruckZeile = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(0)) / Ymax, 3).ToString(CI) & " %"
                                                e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                                sBottom = sRightColumn + 1.2 * sTime
                                            End If

                                        Case 1
                                            DruckZeile = "Y = C *x^2 + B1 * x + A"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "A = " & Math.Round(Me.A(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "B = " & Math.Round(Me.B(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "C = " & Math.Round(Me.C(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 2 * sTime

                                            If A(1) <> 0 Then
                                                DruckZeile = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(1)) / Ymax, 3).ToString(CI) & " %"
                                                e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                                sBottom = sRightColumn + 1.2 * sTime
                                            End If

                                        Case 2
                                            DruckZeile = "Y = D * x^3 + C *x^2 + B * x + A"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "A = " & Math.Round(Me.A(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "B = " & Math.Round(Me.B(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "C = " & Math.Round(Me.C(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "D = " & Math.Round(Me.D(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 2 * sTime

                                            If A(2) <> 0 Then
                                                ' In the cubic and quartic cases the absolute value
                                                ' is taken of the quotient rather than of A alone.
                                                ' For a positive Ymax this gives the same figure as
                                                ' in the linear and quadratic cases.
                                                DruckZeile = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(2) / Ymax), 3).ToString(CI) & " %"
                                                e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                                sBottom = sRightColumn + 1.2 * sTime
                                            End If

                                        Case 3
                                            DruckZeile = "Y = E * x^4 + D * x^3 + C *x^2 + B * x + A"
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "A = " & Math.Round(Me.A(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "B = " & Math.Round(Me.B(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "C = " & Math.Round(Me.C(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "D = " & Math.Round(Me.D(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime

                                            DruckZeile = "E = " & Math.Round(Me.E(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 2 * sTime

                                            If A(3) <> 0 Then
                                                DruckZeile = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(3) / Ymax), 3).ToString(CI) & " %"
                                                e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                                sBottom = sRightColumn + 1.2 * sTime
                                            End If

                                    End Select
                                    ' A gap of four line heights separates the equation block from
                                    ' the factors heading, whether or not the percentage line was
                                    ' drawn.
                                    sRightColumn = sRightColumn + 4 * sTime
                                    sStart = 400
                                    DruckZeile = MyParent._lang.GetLangVal("PrintSM", "Faktoren")
                                    e.Graphics.DrawString(DruckZeile, TextFonts12B, TextFontBrush, sStart, sRightColumn)
                                    sRightColumn = sRightColumn + 2 * sTime

                                    ' FFaktor is indexed first by regression and then by factor.
                                    ' The cases print 2, 3, 4 and 5 factors for degrees 1 to 4.
                                    ' Only the linear case labels the units, with F0 in
                                    ' concentration units and F1 in concentration per extinction
                                    ' label.
                                    Select Case lstReg.SelectedIndex
                                        Case 0
                                            DruckZeile = "F0 = " & Math.Round(Me.FFaktor(0)(0), 4).ToString(CI) & "        " & lstEinheit.Text
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F1 = " & Math.Round(Me.FFaktor(0)(1), 4).ToString(CI) & "        " & lstEinheit.Text & "/" & ShortExt
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)

                                        Case 1
                                            DruckZeile = "F0 = " & Math.Round(Me.FFaktor(1)(0), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F1 = " & Math.Round(Me.FFaktor(1)(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F2 = " & Math.Round(Me.FFaktor(1)(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)

                                        Case 2
                                            DruckZeile = "F0 = " & Math.Round(Me.FFaktor(2)(0), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F1 = " & Math.Round(Me.FFaktor(2)(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F2 = " & Math.Round(Me.FFaktor(2)(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F3 = " & Math.Round(Me.FFaktor(2)(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)

                                        Case 3
                                            DruckZeile = "F0 = " & Math.Round(Me.FFaktor(3)(0), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F1 = " & Math.Round(Me.FFaktor(3)(1), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F2 = " & Math.Round(Me.FFaktor(3)(2), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F3 = " & Math.Round(Me.FFaktor(3)(3), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + 1.2 * sTime
                                            DruckZeile = "F4 = " & Math.Round(Me.FFaktor(3)(4), 4).ToString(CI)
                                            e.Graphics.DrawString(DruckZeile, TextFonts10, TextFontBrush, sStart, sRightColumn)

                                    End Select

                                    sRightColumn = sRightColumn + 3 * sTime
                                    sStart = 400
                                    ' The remarks block is drawn only when the text has content
                                    ' after trimming. It starts three line heights under the last
                                    ' factor.
                                    If txtBemerkung.Text.Trim <> String.Empty Then
                                        e.Graphics.DrawString(MyParent._lang.GetLangVal("Photometer", "Bemerkung"), TextFonts10, TextFontBrush, sStart, sRightColumn)
                                        sRightColumn = sRightColumn + 1.5 * sTime
                                        Dim s() As String
                                        ' Splitting on CR and then removing LF handles Windows
                                        ' CRLF line breaks. For example, "a" CR LF "b" splits into
                                        ' "a" and LF "b", which print as "a" and "b". Long lines
                                        ' are not wrapped and run past the page edge.
                                        s = txtBemerkung.Text.Trim.Split(ControlChars.Cr)
                                        Dim i As Integer
                                        For i = 0 To s.GetUpperBound(0)
                                            DruckZeile = s(i).Replace(ControlChars.Lf, String.Empty)
                                            e.Graphics.DrawString(DruckZeile, TextFonts, TextFontBrush, sStart, sRightColumn)
                                            sRightColumn = sRightColumn + sTime
                                        Next
                                    End If

                                End If

                                ' Another page is requested only when the table loop stopped at
                                ' row index 24. Otherwise this is the last page.
                                If MehrSeiten = True Then
                                    e.HasMorePages = True
                                Else
                                    e.HasMorePages = False
                                End If
                            End If

                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Any failure in layout, lookups or data access is logged with WriteError. Setting
            ' HasMorePages to False ends the job after the partly drawn page.
            WriteError("Sub PrintDocument1_PrintPage", ex)
            e.HasMorePages = False
        Finally
            ' Only locals are reset here. The fields Seite and StartIndex keep their values, and
            ' the next page call depends on them.
            img_graf = Nothing
            myrect = New System.Drawing.Rectangle

            ShortExt = String.Empty
            temp_extinktion = String.Empty
            temp_konzentration = String.Empty
            Markierung = String.Empty
            DruckZeile = String.Empty

            ShortExt = Nothing
            temp_extinktion = Nothing
            temp_konzentration = Nothing
            Markierung = Nothing
            DruckZeile = Nothing
            PosA = Nothing
            PosA = Nothing
            MehrSeiten = False
            Punkte = 0
            sHeader = 0 : [sTop] = 0
            sTime = 0 : sStart = 0
            sBottom = 0 : sRightColumn = 0
        End Try

        ' Restores the form's own language after the protocol-language lookups. It runs after
        ' every page, including one that ended in a caught exception.
        MyParent.SetFormLanguage()

    End Sub

End Class
