' Prints the enzymatic measurement report through PrintDocument3, one page per PrintPage event.
' The first page draws a header block with user, device, date, cuvette and test settings. It then
' draws a results table (sample, measured values, status, standard flag) and a second table of
' column 1 plus the visible columns 5 to 10. When a table reaches the bottom limit, LastPrintedRow
' records where to resume and HasMorePages asks for another page, which reruns the same handler
' with Seite raised. EndPrint resets Seite so the next job starts at page 1, and every return from
' PrintPage switches back from the protocol language to the form language.
Imports System.Globalization
Imports System.Text
Imports System.Data.OleDb

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Printvariables

#Region " Print_errors "
    ''' <summary>
    ''' Zeroing the page counter here lets PrintPage treat the first event of the next print job as
    ''' page 1; without it a reprint would skip the header branch entirely.
    ''' </summary>
    Private Sub PrintDocument3_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument3.EndPrint 'PD1
        Seite = 0
    End Sub

    ''' <summary>
    ''' Draws one page per call and decides through e.HasMorePages whether another call follows.
    ''' State between calls is kept in Seite, AnzahlSeiten and LastPrintedRow. LastPrintedRow(0) is
    ''' the last results-table row printed. LastPrintedRow(1) marks the second table as deferred to
    ''' its start (99) or as in progress (1). LastPrintedRow(2) is the last second-table row
    ''' printed.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage  'PD1
        Dim Test As String          'Druckstring
        Dim Spalte As Double        'X Position
        Dim Zeile As Double         'Y Position
        ' Despite the comment, each entry ends up as an absolute x position where a column starts,
        ' built from the previous entry plus a measured text width and a gap of 6.
        Dim SB1() As Double         'Spaltenbreiten   Standard
        Dim SB As Double            'Hilfsvariable
        Dim SF As SizeF             'Hilfsvariable
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ii As Integer           'desgl.
        Dim jj As Integer
        Dim kk As Integer

        Try
            ' Document name, zero top and left margins and portrait orientation are applied again
            ' on every page event.
            PrintDocument3.DocumentName = "Enzymatic Measurements"
            PrintDocument3.DefaultPageSettings.Margins.Top = 0
            PrintDocument3.DefaultPageSettings.Margins.Left = 0
            PrintDocument3.DefaultPageSettings.Margins.Right = 725
            PrintDocument3.DefaultPageSettings.Landscape = False
            PrintDocument3.PrinterSettings.DefaultPageSettings.Landscape = False

            ' Switches texts to the protocol language for the printout. Every exit below calls
            ' SetFormLanguage to switch back, and the early Exit Sub returns do it themselves
            ' because they skip the call after the Try block.
            MyParent.SetProtocolLanguage()

            Spalte = 0
            Zeile = 0

            Test = String.Empty

            ' Must run before any drawing, since Font9, Font12Bold and Pinsel used below are set
            ' up there.
            InitializePrintRows(e, "Test") 'setzt u.a. die Font und die Pinselfarbe (Font9 usw.)

            'Kopfdaten drucken
            Seite += 1
            ' Seite is raised just before this test, so the first event of a job (Seite 0 after
            ' EndPrint) takes this branch, and every later event takes the branch for pages above
            ' 1.
            If Seite = 1 Then

                Dim Result As Double()
                ' With UseGUID, the value in column 0 of the first grid row is passed to the
                ' header routine; otherwise an empty string goes in that place. This first call
                ' supplies the start position, Result(0) as x and Result(1) as y.
                If MyParent._Printer.UseGUID Then
                    Result = MyParent.PreparePrintA(PrintDocument3, e, "Print Enzymatic Measurment", Grid1.Rows(0).Cells(0).Value.ToString, Seite, AnzahlSeiten, String.Empty, False)
                Else
                    Result = MyParent.PreparePrintA(PrintDocument3, e, String.Empty, Seite, AnzahlSeiten, String.Empty, False)
                End If
                Spalte = Result(0)
                Zeile = Result(1)

                ' The page total is cleared and recounted from the header's start row. The count
                ' uses the same limit the row loops use, 6 * Zeile9 above the bottom margin, and
                ' is taken before the header routine is called again with AnzahlSeiten.
                AnzahlSeiten = 0
                'deckt nur die Messwerte ab
                CountPages(0, Zeile, (e.MarginBounds.Bottom - (6 * Zeile9)))

                'Kopfdaten drucken
                If MyParent._Printer.UseGUID Then
                    ' Second header call, made after the count and with True as the last argument;
                    ' Spalte and Zeile keep the values taken from the first call, since this
                    ' Result is not read afterwards.
                    Result = MyParent.PreparePrintA(PrintDocument3, e, "Print Enzymatic Measurment", Grid1.Rows(0).Cells(0).Value.ToString, Seite, AnzahlSeiten, String.Empty, True)
                Else
                    Result = MyParent.PreparePrintA(PrintDocument3, e, String.Empty, Seite, AnzahlSeiten, String.Empty, True)
                End If

                'Druckstring : Titel
                Test = MyParent._lang.GetLangVal("General", "Enzyme")
                e.Graphics.DrawString(Test, Font12Bold, Pinsel, CSng(Spalte), CSng(Zeile))
                ' The title advances by two Zeile12 steps; each following header line advances by
                ' 1.2 * Zeile9.
                Zeile += (2 * Zeile12)

                Test = MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile9)

                Test = MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile9)

                Test = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile9)

                Test = MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & ",  "
                Test &= MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile9)

                ' An empty FirstCuvette or the value "0" prints a dash instead of a length in mm.
                If FirstCuvette = String.Empty Or FirstCuvette = "0" Then
                    Test = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : - ,  "
                Else
                    Test = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm,  "
                End If
                ' The number shown is lstAnzahl's zero-based SelectedIndex plus one, so index 2
                ' prints 3.
                Test = Test & MyParent._lang.GetLangVal("frmMethodCenter", "lblB3") & " " & (lstAnzahl.SelectedIndex + 1).ToString(CI)
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile9)

                '****** special *****
                Test = txtInfo.Text
                ' Two settings share one line: air versus blank reference first, then manual
                ' versus automatic, joined by a comma, e.g. the chkLuft text followed by the
                ' manual text.
                If chkLuft.Checked Then
                    Test = MyParent._lang.GetLangVal("frmScandaten", "chkLuft")
                Else
                    Test = MyParent._lang.GetLangVal("PrintSM", "Blind1")
                End If
                If chkManuell.Checked Then
                    Test = Test & ", " & MyParent._lang.GetLangVal("frmEnzyme", "manuell")
                Else
                    Test = Test & ", " & MyParent._lang.GetLangVal("frmEnzyme", "auto")
                End If
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (2 * Zeile9)

                Test = "Test : " & lstTest.Text
                e.Graphics.DrawString(Test, Font10Bold, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (1.2 * Zeile10)

                Test = MyParent._lang.GetLangVal("frmEnzyme", "Bestellnummer") & " : " & Bestellnummer & ", "
                Test &= MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & Label10.Text & ", "
                ' Factor 1 prints whenever its label is not empty. Factors 2 and 3 also need Val
                ' above zero, so a label reading "0" or non-numeric text is left out.
                If lblF1.Text <> String.Empty Then Test = Test & MyParent._lang.GetLangVal("General", "Faktor") & " 1 : " & lblF1.Text
                If lblF2.Text <> String.Empty And Val(lblF2.Text) > 0 Then Test = Test & ", " & MyParent._lang.GetLangVal("General", "Faktor") & " 2 : " & lblF2.Text
                If lblF3.Text <> String.Empty And Val(lblF3.Text) > 0 Then Test = Test & ", " & MyParent._lang.GetLangVal("General", "Faktor") & " 3 : " & lblF3.Text
                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))
                ' A gap of three Zeile9 steps separates the header block from the results table.
                Zeile += (3 * Zeile9)

                'Spalten einrichten 
                'Datagrid1
                ReDim SB1(5)
                SB1.Initialize()
                SB1(0) = 60    'Spalte 1 , Einrücken
                ' ReDim leaves SB1 zeroed, so this loop finds the widest column-1 text over all
                ' rows by plain comparison against SB1(1).
                For i = 0 To Grid1.Rows.Count - 1    '        'alle erzeugten Zeilen
                    SF = e.Graphics.MeasureString(Grid1.Rows(i).Cells(1).Value.ToString, Font9Bold)
                    SB = SF.Width
                    If SB > SB1(1) Then SB1(1) = SB
                Next
                ' Worked example: if the widest sample text measures 40, SB1(1) becomes 40 + 60 +
                ' 6 = 106, so column 2 starts 6 past the widest entry of column 1.
                SB1(1) += (SB1(0) + 6)
                SF = e.Graphics.MeasureString("0.000", Font9Bold)
                ' Columns 2 and 3 are sized to the text "0.000" rather than their contents. Column
                ' 4 is sized to its header text and the status column to its translated caption.
                SB1(2) = SB1(1) + SF.Width + 6
                SF = e.Graphics.MeasureString("0.000", Font9Bold)
                SB1(3) = SB1(2) + SF.Width + 6
                SF = e.Graphics.MeasureString(Grid1.Columns(4).HeaderText.Trim, Font9Bold)
                SB1(4) = SB1(3) + SF.Width + 6
                SF = e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmProbenwechsler", "Status"), Font9Bold)
                SB1(5) = SB1(4) + SF.Width + 6

                'Datagrid 1 : Probennummer; Test; Messwerte
                Spalte = 60
                Test = Grid1.Columns(1).HeaderText.Trim
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(Spalte), CSng(Zeile))

                Test = Grid1.Columns(2).HeaderText.Trim
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(1)), CSng(Zeile))

                Test = Grid1.Columns(3).HeaderText.Trim
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(2)), CSng(Zeile))

                Test = Grid1.Columns(4).HeaderText.Trim
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(3)), CSng(Zeile))

                Test = MyParent._lang.GetLangVal("frmProbenwechsler", "Status")
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(4)), CSng(Zeile))

                Test = MyParent._lang.GetLangVal("frmBier", "Standard")
                e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(5)), CSng(Zeile))

                Zeile += (1.2 * Zeile9)
                ' Rows are drawn at a 1.2 * Zeile9 step, with the same bottom check repeated
                ' before each one.
                For j = 0 To Grid1.Rows.Count - 1
                    ' The check comes before drawing, so a row is drawn only while Zeile is above
                    ' the limit; e.g. with a bottom margin at 1000 and Zeile9 of 15 the limit is
                    ' 910. On a break, j - 1 is stored so the next page resumes at row j.
                    If Zeile >= e.MarginBounds.Bottom - (6 * Zeile9) Then
                        LastPrintedRow(0) = j - 1
                        e.HasMorePages = True
                        MyParent.SetFormLanguage()
                        Exit Sub
                    End If
                    ' Rows whose column-1 text is blank are not drawn but still advance Zeile,
                    ' leaving an empty line.
                    If Grid1.Rows(j).Cells(1).Value.ToString.Trim <> String.Empty Then
                        'Druckstring
                        Test = Grid1.Rows(j).Cells(1).Value.ToString.Trim
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))

                        Test = Grid1.Rows(j).Cells(2).Value.ToString.Trim
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(1)), CSng(Zeile))

                        Test = Grid1.Rows(j).Cells(3).Value.ToString.Trim
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(2)), CSng(Zeile))

                        Test = Grid1.Rows(j).Cells(4).Value.ToString.Trim
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(3)), CSng(Zeile))

                        Test = "OK"
                        ' Status codes map to a short mark: 1 to 6 print "<", 8 prints ">", 7 and
                        ' 9 print "ERR", and any other code, 0 included, keeps "OK".
                        Select Case Me.Status(j)
                            Case 6              'Unterschreitung
                                Test = "<"
                            Case 8              'Überschreitung
                                Test = ">"
                            Case 7              'Test Fehler
                                Test = "ERR"
                            Case 9
                                Test = "ERR"
                            Case 3
                                Test = "<"
                            Case 4
                                Test = "<"
                            Case 5
                                Test = "<"
                            Case 1
                                Test = "<"
                            Case 2
                                Test = "<"
                        End Select
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(4)), CSng(Zeile))

                        ' The IsStandard cell value serves directly as the condition, so it has to
                        ' convert to Boolean.
                        If Grid1.Rows(j).Cells("IsStandard").Value Then
                            Test = "True"
                        Else
                            Test = "False"
                        End If
                        e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(5)), CSng(Zeile))

                    End If
                    Zeile += (1.2 * Zeile9)
                Next j
                Zeile += (3 * Zeile9)

                'check ob genug Platz für Option : Probentemperatur
                If Zeile >= e.MarginBounds.Bottom - (7.2 * Zeile9) Then
                    ' If less than 7.2 * Zeile9 remains above the margin, the whole second table
                    ' is deferred; 99 makes the continuation block start it at row 0 on the next
                    ' page.
                    LastPrintedRow(1) = 99
                    e.HasMorePages = True
                    MyParent.SetFormLanguage()
                    Exit Sub
                End If

                'Spalten einrichten 
                'Datagrid2 bis 4
                ReDim Preserve SB1(6)

                ' ReDim Preserve keeps SB1(0) to SB1(4) from the results table and adds one slot.
                ' SB1(5) and SB1(6) are then recomputed as "0.000"-wide steps, replacing the
                ' status-based SB1(5).
                SF = e.Graphics.MeasureString("0.000", Font9Bold)
                SB1(5) = SB1(4) + SF.Width + 6
                SF = e.Graphics.MeasureString("0.000", Font9Bold)
                SB1(6) = SB1(5) + SF.Width + 6

                'Datagrid 2 bis 4 : Metadaten und Zwihctpodukte
                k = 0
                ' And binds tighter than Or, so this reads ii < 2 Or (ii > 4 And Visible): column
                ' 1 always prints, columns 5 to 10 print only when visible, and 2 to 4 never do.
                ' That is at most 7 columns, placed in order through k at SB1(0) to SB1(6).
                For ii = 1 To 10    'Testspalten
                    If ii < 2 Or ii > 4 And Grid1.Columns(ii).Visible = True Then
                        Test = Grid1.Columns(ii).HeaderText.Trim
                        e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(k)), CSng(Zeile))
                        k += 1
                    End If
                Next ii

                Zeile += (1.2 * Zeile9)
                ' Same bottom limit as the results table. A break here records the row in
                ' LastPrintedRow(2) and sets LastPrintedRow(1) to 1 so the next page continues
                ' this table.
                For jj = 0 To Grid1.Rows.Count - 1                  'einzelne Zeile (Test)
                    If Zeile >= e.MarginBounds.Bottom - (6 * Zeile9) Then
                        LastPrintedRow(2) = jj - 1
                        LastPrintedRow(1) = 1
                        e.HasMorePages = True
                        MyParent.SetFormLanguage()
                        Exit Sub
                    End If
                    ' Blank rows are skipped as in the results table but still take a line.
                    If Grid1.Rows(jj).Cells(1).Value.ToString.Trim <> String.Empty Then
                        k = 0
                        For kk = 1 To 10    'Testspalten
                            If kk < 2 Or kk > 4 And Grid1.Columns(kk).Visible = True Then
                                ' Columns 5 to 9 are numeric: DBNull prints "---", and other
                                ' values go through CDbl and "#0.000", so 12.3456 prints 12.346
                                ' and 0.5 prints 0.500. Columns 1 and 10 print as text.
                                If (kk > 4 And kk < 10) Then 'MesswertSpalten
                                    If Grid1.Rows(jj).Cells(kk).Value Is DBNull.Value Then
                                        Test = "---"
                                    Else
                                        Test = Format(CDbl(Grid1.Rows(jj).Cells(kk).Value), "#0.000")
                                    End If
                                Else
                                    Test = Grid1.Rows(jj).Cells(kk).Value.ToString    'Text
                                    ' When UseTempProtokoll is set, each text cell is also logged
                                    ' to tmpProtokol with TestID, the column index and the printed
                                    ' string.
                                    If UseTempProtokoll Then
                                        tmpProtokol.Append("PrintDocument3.PrintPage" & vbCrLf)
                                        tmpProtokol.Append("TestID = " & TestID.ToString(CI) & vbCrLf)
                                        tmpProtokol.Append("j = " & kk.ToString(CI) & vbCrLf)
                                        tmpProtokol.Append("DString = " & Test & vbCrLf)
                                    End If
                                    ' For TestID 23, an empty column 10 is replaced by tmpName.
                                    If TestID = 23 And kk = 10 And Test = String.Empty Then Test = tmpName
                                End If
                                e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(k)), CSng(Zeile))
                                k += 1
                            End If
                        Next kk
                    End If
                    Zeile += (1.2 * Zeile9)
                Next jj
                ' Both tables fit on the first page, so the job ends here.
                e.HasMorePages = False
            End If

            ' Later pages get the header from MyParent.Last_Guid and show only the title and test
            ' name. They then resume whichever table LastPrintedRow marks.
            If 1 < Seite Then
                Dim Result As Double()
                Result = MyParent.PreparePrintA(PrintDocument3, e, MyParent.Last_Guid, Seite, AnzahlSeiten, String.Empty, True)
                Spalte = Result(0)
                Zeile = Result(1)

                'Druckstring : Titel
                Test = MyParent._lang.GetLangVal("General", "Enzyme")
                e.Graphics.DrawString(Test, Font12Bold, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (2 * Zeile12)

                'Druckstring : Kopfdaten
                Test = "Test : " & lstTest.Text
                e.Graphics.DrawString(Test, Font10Bold, Pinsel, CSng(Spalte), CSng(Zeile))
                Zeile += (3 * Zeile9)

                ' The results table resumes only when LastPrintedRow(0) lies between 1 and the
                ' last row index. SB1 is local to each call, so its layout is measured again the
                ' same way as on page 1.
                If LastPrintedRow(0) > 0 And LastPrintedRow(0) < Grid1.Rows.Count Then
                    'Spalten einrichten 
                    'Datagrid1
                    ReDim SB1(5)
                    SB1.Initialize()
                    SB1(0) = 60    'Spalte 1 , Einrücken
                    For i = 0 To Grid1.Rows.Count - 1    'alle erzeugten Zeilen
                        SF = e.Graphics.MeasureString(Grid1.Rows(i).Cells(1).Value.ToString, Font9Bold)
                        SB = SF.Width
                        If SB > SB1(1) Then SB1(1) = SB
                    Next
                    SB1(1) += (SB1(0) + 6)
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(2) = SB1(1) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(3) = SB1(2) + SF.Width + 6
                    SF = e.Graphics.MeasureString(Grid1.Columns(4).HeaderText.Trim, Font9Bold)
                    SB1(4) = SB1(3) + SF.Width + 6
                    SF = e.Graphics.MeasureString(MyParent._lang.GetLangVal("frmProbenwechsler", "Status"), Font9Bold)
                    SB1(5) = SB1(4) + SF.Width + 6

                    'Datagrid 1 : Probennummer; Test; Messwerte
                    Spalte = 60
                    Test = Grid1.Columns(1).HeaderText.Trim
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(Spalte), CSng(Zeile))

                    Test = Grid1.Columns(2).HeaderText.Trim
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(1)), CSng(Zeile))

                    Test = Grid1.Columns(3).HeaderText.Trim
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(2)), CSng(Zeile))

                    Test = Grid1.Columns(4).HeaderText.Trim
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(3)), CSng(Zeile))

                    Test = MyParent._lang.GetLangVal("frmProbenwechsler", "Status")
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(4)), CSng(Zeile))

                    Test = MyParent._lang.GetLangVal("frmBier", "Standard")
                    e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(5)), CSng(Zeile))

                    Zeile += (1.2 * Zeile9)
                    ' Starts at the row after the last one printed, e.g. LastPrintedRow(0) = 20
                    ' resumes at row 21.
                    For j = LastPrintedRow(0) + 1 To Grid1.Rows.Count - 1
                        If Zeile >= e.MarginBounds.Bottom - (6 * Zeile9) Then
                            LastPrintedRow(0) = j - 1
                            e.HasMorePages = True
                            MyParent.SetFormLanguage()
                            Exit Sub
                        End If
                        If Grid1.Rows(j).Cells(1).Value.ToString.Trim <> String.Empty Then
                            'Druckstring
                            Test = Grid1.Rows(j).Cells(1).Value.ToString.Trim
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(Spalte), CSng(Zeile))

                            Test = Grid1.Rows(j).Cells(2).Value.ToString.Trim
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(1)), CSng(Zeile))

                            Test = Grid1.Rows(j).Cells(3).Value.ToString.Trim
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(2)), CSng(Zeile))

                            Test = Grid1.Rows(j).Cells(4).Value.ToString.Trim
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(3)), CSng(Zeile))

                            Test = "OK"
                            Select Case Me.Status(j)
                                Case 6              'Unterschreitung
                                    Test = "<"
                                Case 8              'Überschreitung
                                    Test = ">"
                                Case 7              'Test Fehler
                                    Test = "ERR"
                                Case 9
                                    Test = "ERR"
                                Case 3
                                    Test = "<"
                                Case 4
                                    Test = "<"
                                Case 5
                                    Test = "<"
                                Case 1
                                    Test = "<"
                                Case 2
                                    Test = "<"
                            End Select
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(4)), CSng(Zeile))

                            If Grid1.Rows(j).Cells("IsStandard").Value Then
                                Test = "True"
                            Else
                                Test = "False"
                            End If
                            e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(5)), CSng(Zeile))

                        End If
                        Zeile += (1.2 * Zeile9)
                    Next j
                    ' Cleared once the results table is finished, so later pages do not enter this
                    ' block again.
                    LastPrintedRow(0) = 0
                    Zeile += (3 * Zeile10)

                    'check ob genug Platz für Probentemperatur
                    If Zeile >= e.MarginBounds.Bottom - (7.2 * Zeile9) Then
                        LastPrintedRow(1) = 99
                        e.HasMorePages = True
                        MyParent.SetFormLanguage()
                        Exit Sub
                    End If
                    ' Zero tells the block further down that the second table needs no
                    ' continuation, because it is printed in full just below.
                    LastPrintedRow(1) = 0

                    'Spalten einrichten 
                    'Datagrid2 bis 4
                    ReDim Preserve SB1(6)

                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(5) = SB1(4) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(6) = SB1(5) + SF.Width + 6

                    'Datagrid 2 bis 4 : Metadaten und Zwihctpodukte
                    kk = 0
                    For k = 1 To 10    'Testspalten
                        ' Same column rule as on page 1: column 1 always, columns 5 to 10 when
                        ' visible, placed in order through kk.
                        If k < 2 Or k > 4 And Grid1.Columns(k).Visible = True Then
                            Test = Grid1.Columns(k).HeaderText.Trim
                            e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(kk)), CSng(Zeile))
                            kk += 1
                        End If
                    Next k

                    Zeile += (1.2 * Zeile9)
                    ' The second table starts at row 0 here because no earlier page has printed
                    ' any of it.
                    For j = 0 To Grid1.Rows.Count - 1
                        If Zeile >= e.MarginBounds.Bottom - (6 * Zeile9) Then
                            LastPrintedRow(2) = j - 1
                            LastPrintedRow(1) = 1
                            e.HasMorePages = True
                            MyParent.SetFormLanguage()
                            Exit Sub
                        End If
                        If Grid1.Rows(j).Cells(1).Value.ToString.Trim <> String.Empty Then
                            kk = 0
                            For k = 1 To 10    'Testspalten
                                If k < 2 Or k > 4 And Grid1.Columns(k).Visible = True Then
                                    If (k > 4 And k < 10) Then 'MesswertSpalten
                                        If Grid1.Rows(j).Cells(k).Value Is DBNull.Value Then
                                            Test = "---"
                                        Else
                                            Test = Format(CDbl(Grid1.Rows(j).Cells(k).Value), "#0.000")
                                        End If
                                    Else
                                        Test = Grid1.Rows(j).Cells(k).Value.ToString    'Text
                                    End If
                                    e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(kk)), CSng(Zeile))
                                    kk += 1
                                End If
                            Next k
                        End If
                        Zeile += (1.2 * Zeile9)
                    Next j
                    e.HasMorePages = False

                End If

                ' Resumes the second table when it was deferred (99), broke partway (1), or
                ' LastPrintedRow(2) points inside the grid.
                If LastPrintedRow(1) <> 0 Or (LastPrintedRow(2) > 0 And LastPrintedRow(2) < Grid1.Rows.Count) Then
                    'Spalten einrichten 
                    'Datagrid2 bis 4
                    ReDim SB1(6)
                    SB1.Initialize()
                    SB1(0) = 60    'Spalte 1 , Einrücken
                    For i = 0 To Grid1.Rows.Count - 1    'alle erzeugten Zeilen
                        SF = e.Graphics.MeasureString(Grid1.Rows(i).Cells(1).Value.ToString, Font9Bold)
                        SB = SF.Width
                        If SB > SB1(1) Then SB1(1) = SB
                    Next
                    SB1(1) += (SB1(0) + 6)
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(2) = SB1(1) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(3) = SB1(2) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(4) = SB1(3) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(5) = SB1(4) + SF.Width + 6
                    SF = e.Graphics.MeasureString("0.000", Font9Bold)
                    SB1(6) = SB1(5) + SF.Width + 6

                    'Datagrid 2 bis 4 : Metadaten und Zwihctpodukte
                    kk = 0
                    For k = 1 To 10    'Testspalten
                        If k < 2 Or k > 4 And Grid1.Columns(k).Visible = True Then
                            Test = Grid1.Columns(k).HeaderText.Trim
                            e.Graphics.DrawString(Test, Font9Bold, Pinsel, CSng(SB1(kk)), CSng(Zeile))
                            kk += 1
                        End If
                    Next k

                    Zeile += (1.2 * Zeile9)
                    ' 99 restarts at row 0; otherwise printing starts at the row after the last
                    ' one printed, e.g. LastPrintedRow(2) = 14 resumes at row 15.
                    For j = If(LastPrintedRow(1) = 99, 0, LastPrintedRow(2) + 1) To Grid1.Rows.Count - 1
                        If Zeile >= e.MarginBounds.Bottom - (6 * Zeile9) Then
                            LastPrintedRow(2) = j - 1
                            LastPrintedRow(1) = 1
                            e.HasMorePages = True
                            MyParent.SetFormLanguage()
                            Exit Sub
                        End If
                        If Grid1.Rows(j).Cells(1).Value.ToString.Trim <> String.Empty Then
                            kk = 0
                            For k = 1 To 10    'Testspalten
                                If k < 2 Or k > 4 And Grid1.Columns(k).Visible = True Then
                                    If (k > 4 And k < 10) Then 'MesswertSpalten
                                        If Grid1.Rows(j).Cells(k).Value Is DBNull.Value Then
                                            Test = "---"
                                        Else
                                            Test = Format(CDbl(Grid1.Rows(j).Cells(k).Value), "#0.000")
                                        End If
                                    Else
                                        Test = Grid1.Rows(j).Cells(k).Value.ToString    'Text
                                    End If
                                    e.Graphics.DrawString(Test, Font9, Pinsel, CSng(SB1(kk)), CSng(Zeile))
                                    kk += 1
                                End If
                            Next k
                        End If
                        Zeile += (1.2 * Zeile9)
                    Next j
                    e.HasMorePages = False
                    ' Both markers are cleared once the second table is complete, ending the
                    ' continuation state for the job.
                    LastPrintedRow(1) = 0
                    LastPrintedRow(2) = 0
                End If

            End If

        Catch ex As Exception
            ' Any exception is passed to WriteError and ends the job by clearing HasMorePages, so
            ' a failing page asks for no further pages.
            WriteError("Sub PrintDocument3_PrintPage", ex)
            e.HasMorePages = False
        Finally
            ' Finally also runs on the early Exit Sub returns, so SB1 is released on every path.
            SB1 = Nothing
            SB1 = Nothing
        End Try
        ' Reached only on normal completion or after the Catch; each early return has already
        ' called SetFormLanguage itself.
        MyParent.SetFormLanguage()
    End Sub
#End Region

End Class
