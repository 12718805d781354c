' Builds the rows of dtMessErgebnis, which Grid1 displays, for the sample count picked in
' lstAnzahl, checks the values the user typed into those rows, and reads zero and blank detector
' values. FillGrid and FillGridStärke each choose a single or a duplicate (A/B) layout from
' chkDoppel and hand the duplicate case to FillGridDouble or FillGridStärkeDouble. Grid1 rows are
' addressed by the same index as the table rows, so cells are made read-only by row position after
' the rows exist. CheckTable walks the same per-parameter blocks that FillGrid and FillGridDouble
' lay out, and reports the first bad cell through CellErr. The fill methods finish by sizing
' Status to one entry per grid row and calling InitializeStatus.
Imports System.Globalization

Partial Friend Class frmEnzyme
    Inherits Form

#Region "Declarations"

    '********************************************
    '*
    '*     Declare local variables for FORM
    ' 
    '********************************************

#End Region


#Region "Variables"

    ' Declarations

#End Region


#Region "Methods"

    ''' <summary>
    ''' Lays out one block per parameter: a blank row followed by one row per sample, with one empty
    ''' row between blocks. chkNurErsterParameter keeps only the first block. When chkDoppel is
    ''' checked, FillGridDouble builds the table instead, but Status is still sized here afterwards.
    ''' </summary>
    Private Sub FillGrid()

        If lstAnzahl.SelectedIndex < 0 Then Exit Sub

        Dim drNew As DataRow = Nothing
        Dim RowCount As Integer = -99
        Dim n As Integer = -99
        Dim txt As String = String.Empty
        Dim h, i As Integer

        Try

            ' delete existing rows and fill with empty rows
            If chkDoppel.Checked = False Then

                dtMessErgebnis.Rows.Clear()
                ' Allots one extra row per parameter for the blank and one separator row between
                ' blocks. For example, 3 samples with 2 parameters give 3*2 + 4 - 1 = 9 rows: rows
                ' 0-3, an empty row 4, then rows 5-8.
                h = (lstAnzahl.SelectedIndex + 1) * AnzahlParameter + 2 * AnzahlParameter - 1

                If chkNurErsterParameter.Checked = True Then
                    ' Keeps only the first block, which is the blank and the samples. With 3
                    ' samples that is 4 rows.
                    h = (lstAnzahl.SelectedIndex + 1) + 1
                End If

                For n = 1 To h
                    drNew = dtMessErgebnis.NewRow
                    dtMessErgebnis.Rows.Add(drNew)
                Next

                ' first line is for Blank value
                RowCount = 0
                ' The Grid1.Rows indexes used below must match the new table rows, so the grid is
                ' refreshed before its cells are touched.
                Grid1.Refresh()

                ' enter blank label for 1st parameter
                drNew = dtMessErgebnis.Rows(RowCount)
                ' Column 0 holds a running number that counts only filled rows, not the separator
                ' rows.
                drNew(0) = 1
                txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                ' If the parameter-name lookup fails, the error is logged and the blank keeps the
                ' plain label without a name.
                Try

                    ' For TestID 24 or 19, SelectedFactor decides whether the first block is
                    ' labelled with column 16 or column 15 of drTestDaten. Formel 1 never appends
                    ' a name.
                    If TestID = 24 Or TestID = 19 Then
                        ' --- if LPLMT or BGT
                        If SelectedFactor = 2 Then
                            If Formel <> 1 Then txt = txt & " " & drTestDaten(16).ToString
                        Else
                            If Formel <> 1 Then txt = txt & " " & drTestDaten(15).ToString

                        End If
                    Else
                        ' others
                        If Formel <> 1 Then txt = txt & " " & drTestDaten(15).ToString
                    End If

                Catch ex As Exception
                    WriteError("Sub FillGrid (1)", ex)
                End Try

                drNew(1) = txt

                ' Wait time, volume and column 4 are only meaningful for sample rows, so the blank
                ' row locks them. CheckTable also skips these columns on blank rows.
                Grid1.Rows(RowCount).Cells(2).ReadOnly = True
                Grid1.Rows(RowCount).Cells(3).ReadOnly = True
                Grid1.Rows(RowCount).Cells(4).ReadOnly = True
                ' x indexes colSamples starting at 1. It is shared by all three parameter blocks,
                ' so sample IDs keep running from one block into the next rather than restarting.
                Dim x As Integer = 1

                ' samples 1st parameter

                For n = 1 To AnzahlProben

                    drNew = dtMessErgebnis.Rows(RowCount + n)
                    ' use sample ids if they are available
                    If colSamples.Count > 0 Then
                        txt = colSamples(x).ToString
                        x = x + 1
                    Else

                        txt = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & n.ToString(CI)
                        ' With several parameters, the generic "sample n" text is replaced by the
                        ' parameter name plus "(n)", so the blocks can be told apart.
                        If AnzahlParameter > 1 Then

                            Try
                                If TestID = 24 Or TestID = 19 Then
                                    ' --- if LPLMT or BGT
                                    If SelectedFactor = 2 Then
                                        If Formel <> 1 Then txt = drTestDaten(16).ToString
                                    Else
                                        If Formel <> 1 Then txt = drTestDaten(15).ToString
                                    End If
                                Else
                                    ' others
                                    If Formel <> 1 Then txt = drTestDaten(15).ToString
                                End If

                            Catch ex As Exception
                                WriteError("Sub FillGrid (2), i = " & n.ToString(CI), ex)
                            End Try

                            txt = txt & " (" & n.ToString(CI) & ")"

                        End If

                    End If

                    drNew(1) = txt
                    ' Row RowCount + n gets the number RowCount + n + 1, so the first block is
                    ' numbered 1 to AnzahlProben + 1.
                    drNew(0) = RowCount + n + 1
                    drNew(2) = 0 ' Wait Time
                    drNew(3) = ProbeVolumen(0)
                    drNew(4) = 1

                    drNew(11) = False

                Next

                ' SetFormel6_Readonly runs after the first block is filled and before the later
                ' blocks are written.
                If Formel = 6 Then SetFormel6_Readonly()

                ' increment row counter
                RowCount = RowCount + (n + 1)

                ' --- if nur erster Parameter doppelte Proben
                If chkNurErsterParameter.Checked = False Then
                    ' 2nd parameter only if there are more than 1 parameter
                    If AnzahlParameter > 1 Then

                        ' After the For loop, n is AnzahlProben + 1, so RowCount became
                        ' AnzahlProben + 2. With 3 samples that is 5, which leaves row 4 empty as
                        ' the separator.
                        drNew = dtMessErgebnis.Rows(RowCount)
                        ' The number continues from the last row of block one and skips the
                        ' separator. With 3 samples, row 5 is numbered 5 and its samples 6 to 8.
                        drNew(0) = (AnzahlProben + 2)
                        txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        ' Formel 6 names the second blank with both columns 16 and 17 (for example
                        ' "name16/name17"), Formel 1 uses no name, and every other Formel uses
                        ' column 16.
                        If Formel <> 1 And Formel <> 6 Then txt = txt & " " & drTestDaten(16).ToString

                        If Formel = 6 Then
                            txt = txt & " " & drTestDaten(16).ToString & "/" & drTestDaten(17).ToString
                        End If

                        drNew(1) = txt

                        Grid1.Rows(RowCount).Cells(2).ReadOnly = True
                        Grid1.Rows(RowCount).Cells(3).ReadOnly = True
                        Grid1.Rows(RowCount).Cells(4).ReadOnly = True
                        For i = 1 To AnzahlProben
                            drNew = dtMessErgebnis.Rows(RowCount + i)
                            If colSamples.Count > 0 Then
                                txt = colSamples(x).ToString
                                x = x + 1
                            Else

                                ' Without sample IDs, the samples in this block are always named
                                ' from column 16, whatever Formel is.
                                txt = (drTestDaten(16).ToString)
                                If Formel = 6 Then
                                    txt = txt & "/" & drTestDaten(17).ToString
                                End If
                                txt = txt & " (" & i.ToString(CI) & ")"

                            End If
                            drNew(1) = txt
                            drNew(0) = (AnzahlProben + 2) + i
                            drNew(2) = 0 ' Wait Time
                            ' Each parameter block takes its volume from its own ProbeVolumen
                            ' slot: 0, 1 and 2 for the three blocks.
                            drNew(3) = ProbeVolumen(1)
                            drNew(4) = 1
                            drNew(11) = False
                        Next

                        ' increment row counter
                        RowCount = RowCount + (i + 1)

                    End If

                    ' 3rd parameter, only if there are more than 2 parameter

                    If AnzahlParameter > 2 Then

                        ' RowCount has advanced by another AnzahlProben + 2. With 3 samples, the
                        ' third blank sits at row 10 after separator row 9.
                        drNew = dtMessErgebnis.Rows(RowCount)
                        ' 2 * AnzahlProben + 3 continues the count. With 3 samples, the blank gets
                        ' 9 and its samples 10 to 12.
                        drNew(0) = 2 * AnzahlProben + 3
                        txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                        If Formel <> 1 And Formel <> 6 Then txt = txt & " " & drTestDaten(17).ToString
                        drNew(1) = txt

                        Grid1.Rows(RowCount).Cells(2).ReadOnly = True
                        Grid1.Rows(RowCount).Cells(3).ReadOnly = True
                        Grid1.Rows(RowCount).Cells(4).ReadOnly = True

                        For i = 1 To AnzahlProben
                            drNew = dtMessErgebnis.Rows(RowCount + i)
                            If colSamples.Count > 0 Then
                                txt = colSamples(x).ToString
                                x = x + 1
                            Else

                                txt = (drTestDaten(17).ToString)
                                txt = txt & " (" & i.ToString(CI) & ")"

                            End If
                            drNew(1) = txt
                            drNew(0) = (2 * AnzahlProben + 3) + i
                            drNew(2) = 0 ' Wait Time
                            drNew(3) = ProbeVolumen(2)
                            drNew(4) = 1
                            drNew(11) = False

                        Next

                    End If

                End If

                ' Formatting is applied to every grid row, including blanks and separators, so
                ' columns 5 to 9 show three decimals.
                For n = 0 To Grid1.Rows.Count - 1
                    Grid1.Rows(n).Cells(5).Style.Format = "0.000" ' R1
                    Grid1.Rows(n).Cells(6).Style.Format = "0.000" ' R2
                    Grid1.Rows(n).Cells(7).Style.Format = "0.000" ' R3
                    Grid1.Rows(n).Cells(8).Style.Format = "0.000" ' R4
                    Grid1.Rows(n).Cells(9).Style.Format = "0.000" ' Abs
                Next

            Else
                FillGridDouble()
            End If

            ' Status holds one entry per grid row. It is rebuilt after either layout, because the
            ' row count changes with chkDoppel, the sample count and the parameter count.
            ReDim Status(Grid1.Rows.Count - 1)
            '  Status initialisieren
            Status.Initialize()
            InitializeStatus()

        Catch ex As Exception
            ' An exception here skips the Status resizing, so Status can stay at its previous
            ' size.
            WriteError("Sub FillGrid", ex)

        Finally

            drNew = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds pairs of rows, each pair a blank row and a sample row for the same sample number,
    ''' with no per-parameter blocks. When chkDoppel is checked, FillGridStärkeDouble builds the
    ''' table instead.
    ''' </summary>
    Private Sub FillGridStärke()

        If lstAnzahl.SelectedIndex < 0 Then Exit Sub

        Dim drNew As DataRow = Nothing
        Dim ProbenNr As Integer = -99
        Dim n As Integer = -99
        Dim txt As String = String.Empty
        Dim x, i As Integer

        Try
            If chkDoppel.Checked = False Then
                dtMessErgebnis.Rows.Clear()

                ' Two rows per selected sample count. Picking 3 gives 6 rows.
                x = (lstAnzahl.SelectedIndex + 1) * 2
                For n = 1 To x
                    drNew = dtMessErgebnis.NewRow
                    dtMessErgebnis.Rows.Add(drNew)
                Next

                Grid1.Refresh()

                ProbenNr = 1
                ' i walks the even rows: the blank goes in row i and its sample in row i + 1, both
                ' numbered i + 1 and i + 2, so the numbers run 1 to x without gaps.
                For i = 0 To (dtMessErgebnis.Rows.Count) - 2 Step 2
                    drNew = dtMessErgebnis.Rows(i)
                    txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & " " & MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & ProbenNr.ToString(CI)
                    drNew(1) = txt
                    drNew(0) = (i + 1)
                    drNew(2) = 0 ' Wait Time
                    ' Both rows of the pair use ProbeVolumen(0), because this layout has only one
                    ' parameter slot.
                    drNew(3) = ProbeVolumen(0)
                    drNew(4) = 1
                    drNew(11) = False
                    drNew = dtMessErgebnis.Rows(i + 1)
                    txt = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & ProbenNr.ToString(CI)
                    drNew(1) = txt
                    drNew(0) = (i + 2)
                    drNew(2) = 0 ' Wait Time
                    drNew(3) = ProbeVolumen(0)
                    drNew(4) = 1
                    drNew(11) = False
                    ProbenNr = ProbenNr + 1
                Next

                For n = 0 To Grid1.Rows.Count - 1
                    Grid1.Rows(n).Cells(5).Style.Format = "0.000" ' R1
                    Grid1.Rows(n).Cells(6).Style.Format = "0.000" ' R2
                    Grid1.Rows(n).Cells(7).Style.Format = "0.000" ' R3
                    Grid1.Rows(n).Cells(8).Style.Format = "0.000" ' R4
                    Grid1.Rows(n).Cells(9).Style.Format = "0.000" ' Abs
                Next
            Else
                ' FillGridStärkeDouble already sizes Status and calls InitializeStatus, and both
                ' steps run again below once it returns.
                FillGridStärkeDouble()
            End If

            ReDim Status(Grid1.Rows.Count - 1)

            InitializeStatus()

        Catch ex As Exception
            WriteError("Sub FillGridStärke", ex)

        Finally

            drNew = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Duplicate version of FillGrid's layout. Each blank and each sample gets an A row and a B
    ''' row, and blocks are separated by one empty row. It does not check lstAnzahl itself and does
    ''' not size Status; FillGrid, its caller, does both.
    ''' </summary>
    Private Sub FillGridDouble()

        Dim drNew As DataRow = Nothing
        Dim drNew1 As DataRow = Nothing
        Dim RowCount As Integer = -99
        Dim n As Integer = -99
        Dim txt As String = String.Empty
        Dim x, i, h As Integer

        Try
            dtMessErgebnis.Rows.Clear()
            ' delete existing rows and fill with empty rows

            x = ((lstAnzahl.SelectedIndex + 1) * AnzahlParameter) + AnzahlParameter
            ' Doubles the per-block rows and adds the separators. With 3 samples and 2 parameters:
            ' x = 6 + 2 = 8, then 2*8 + 1 = 17 rows, split into rows 0-7, separator row 8 and rows
            ' 9-16.
            x = 2 * x + AnzahlParameter - 1

            If chkNurErsterParameter.Checked = True Then
                ' Blank A and B plus two rows per sample, so 3 samples give 8 rows.
                x = 2 * (lstAnzahl.SelectedIndex + 1) + 2
            End If

            For n = 1 To x
                drNew = dtMessErgebnis.NewRow
                dtMessErgebnis.Rows.Add(drNew)
            Next

            ' first 2 lines is for Blank value
            RowCount = 0

            ' Rows 0 and 1 hold the A and B blanks of the first parameter, and both get the same
            ' base label.
            drNew = dtMessErgebnis.Rows(RowCount)

            drNew(0) = 1
            drNew1 = dtMessErgebnis.Rows(RowCount + 1)
            drNew1(0) = 2

            ' enter blank label for 1st parameter
            txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
            Try

                If TestID = 24 Or TestID = 19 Then
                    ' --- if LPLMT or BGT
                    If SelectedFactor = 2 Then
                        If Formel <> 1 Then txt = txt & " " & drTestDaten(16).ToString
                    Else
                        If Formel <> 1 Then txt = txt & " " & drTestDaten(15).ToString
                    End If
                Else
                    ' others
                    If Formel <> 1 Then txt = txt & " " & drTestDaten(15).ToString
                End If

            Catch ex As Exception
                WriteError("Sub FillGridDouble (1)", ex)
            End Try

            drNew(1) = txt & " A"
            drNew1(1) = txt & " B"
            Grid1.Rows(RowCount).Cells(2).ReadOnly = True
            Grid1.Rows(RowCount).Cells(3).ReadOnly = True
            Grid1.Rows(RowCount).Cells(4).ReadOnly = True
            Grid1.Rows(RowCount + 1).Cells(2).ReadOnly = True
            Grid1.Rows(RowCount + 1).Cells(3).ReadOnly = True
            Grid1.Rows(RowCount + 1).Cells(4).ReadOnly = True

            ' samples 1st parameter

            h = 0
            Dim x1 As Integer = 1

            ' n steps 1, 3, 5 …, so h counts the samples while rows n + 1 and n + 2 receive the A
            ' and B copies. With 3 samples those are row pairs 2/3, 4/5 and 6/7.
            For n = 1 To AnzahlProben * 2 Step 2
                h = h + 1

                drNew = dtMessErgebnis.Rows(RowCount + n + 1)
                drNew1 = dtMessErgebnis.Rows(RowCount + n + 2)

                If colSamples.Count > 0 Then
                    txt = colSamples(x1).ToString
                    x1 = x1 + 1
                Else

                    txt = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & h.ToString(CI)
                    If AnzahlParameter > 1 Then
                        Try

                            If TestID = 24 Or TestID = 19 Then
                                ' --- if LPLMT or BGT
                                If SelectedFactor = 2 Then
                                    If Formel <> 1 Then txt = drTestDaten(16).ToString
                                Else
                                    If Formel <> 1 Then txt = drTestDaten(15).ToString
                                End If
                            Else
                                ' others
                                If Formel <> 1 Then txt = drTestDaten(15).ToString
                            End If

                        Catch ex As Exception
                            WriteError("Sub FillGridDouble (2), i = " & n.ToString(CI), ex)
                        End Try

                        txt = txt & " (" & h.ToString(CI) & ")"
                    End If

                End If

                drNew(1) = txt & " A"
                ' Numbers equal the row index + 1 in the first block, giving 1 to 2 * AnzahlProben
                ' + 2.
                drNew(0) = (RowCount + n + 2)
                drNew(2) = 0 ' Wait Time
                ' Duplicate rows use a fixed volume of 0.1 rather than ProbeVolumen.
                drNew(3) = 0.1 ' Volumen
                drNew(4) = 1
                drNew1(1) = txt & " B"
                drNew1(0) = (RowCount + n + 3)
                drNew1(2) = 0 ' Wait Time
                drNew1(3) = 0.1 ' Volumen
                drNew1(4) = 1

            Next

            If Formel = 6 Then SetFormel6_Readonly()

            ' increment row counter
            RowCount = RowCount + (n + 2)

            ' --- if nur erster Parameter doppelte Proben
            If chkNurErsterParameter.Checked = False Then
                ' 2nd parameter only if there are more than 1 parameter
                If AnzahlParameter > 1 Then

                    ' After the loop, n is 2 * AnzahlProben + 1, so RowCount is 2 * AnzahlProben +
                    ' 3. With 3 samples that is 9, which leaves row 8 empty.
                    drNew = dtMessErgebnis.Rows(RowCount)
                    ' In this block the number equals the row index, which keeps the count
                    ' continuous past the separator. With 3 samples, rows 9 to 16 are numbered 9
                    ' to 16.
                    drNew(0) = RowCount
                    drNew1 = dtMessErgebnis.Rows(RowCount + 1)
                    drNew1(0) = (RowCount + 1)
                    txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                    If Formel <> 1 And Formel <> 6 Then txt = txt & " " & drTestDaten(16).ToString

                    If Formel = 6 Then
                        txt = txt & " " & drTestDaten(16).ToString & "/" & drTestDaten(17).ToString
                    End If

                    drNew(1) = txt & " A"
                    drNew1(1) = txt & " B"
                    Grid1.Rows(RowCount).Cells(2).ReadOnly = True
                    Grid1.Rows(RowCount).Cells(3).ReadOnly = True
                    Grid1.Rows(RowCount).Cells(4).ReadOnly = True
                    Grid1.Rows(RowCount + 1).Cells(2).ReadOnly = True
                    Grid1.Rows(RowCount + 1).Cells(3).ReadOnly = True
                    Grid1.Rows(RowCount + 1).Cells(4).ReadOnly = True
                    h = 0
                    For i = 1 To AnzahlProben * 2 Step 2
                        h = h + 1
                        ' The same A/B pairing as the first block, offset by RowCount.
                        drNew = dtMessErgebnis.Rows(RowCount + i + 1)
                        drNew1 = dtMessErgebnis.Rows(RowCount + i + 2)
                        If colSamples.Count > 0 Then
                            txt = colSamples(x1).ToString
                            x1 = x1 + 1
                        Else
                            txt = (drTestDaten(16).ToString)
                            If Formel = 6 Then
                                txt = txt & "/" & drTestDaten(17).ToString
                            End If
                            txt = txt & " (" & h.ToString(CI) & ")"
                        End If

                        drNew(1) = txt & " A"
                        drNew(0) = (RowCount + i + 1)
                        drNew(2) = 0 ' Wait Time
                        drNew(3) = 0.1 ' Volumen
                        drNew(4) = 1
                        drNew1(1) = txt & " B"
                        drNew1(0) = (RowCount + i + 2)
                        drNew1(2) = 0 ' Wait Time
                        drNew1(3) = 0.1 ' Volumen
                        drNew1(4) = 1

                    Next
                    ' After the loop, i is 2 * AnzahlProben + 1, so RowCount moves on by 2 *
                    ' AnzahlProben + 3. With 3 samples it goes from 9 to 18, leaving row 17 as the
                    ' separator.
                    RowCount = RowCount + (i + 2)
                End If

                ' 3rd parameter, only if there are more than 2 parameter

                If AnzahlParameter > 2 Then

                    drNew = dtMessErgebnis.Rows(RowCount)
                    ' Numbers here are one less than the row index, so they continue right after
                    ' the second block. With 3 samples, rows 18 to 25 are numbered 17 to 24.
                    drNew(0) = RowCount - 1

                    drNew1 = dtMessErgebnis.Rows(RowCount + 1)
                    drNew1(0) = RowCount
                    txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2")
                    If Formel <> 1 And Formel <> 6 Then txt = txt & " " & drTestDaten(17).ToString
                    drNew(1) = txt & " A"
                    drNew1(1) = txt & " B"

                    Grid1.Rows(RowCount).Cells(2).ReadOnly = True
                    Grid1.Rows(RowCount).Cells(3).ReadOnly = True
                    Grid1.Rows(RowCount).Cells(4).ReadOnly = True

                    Grid1.Rows(RowCount + 1).Cells(2).ReadOnly = True
                    Grid1.Rows(RowCount + 1).Cells(3).ReadOnly = True
                    Grid1.Rows(RowCount + 1).Cells(4).ReadOnly = True
                    h = 0
                    For i = 1 To AnzahlProben * 2 Step 2
                        h = h + 1
                        ' Rows RowCount + i + 1 and + 2 are numbered RowCount + i and + i + 1, the
                        ' same offset of one as the blanks.
                        drNew = dtMessErgebnis.Rows(RowCount + i + 1)
                        drNew1 = dtMessErgebnis.Rows(RowCount + i + 2)
                        If colSamples.Count > 0 Then
                            txt = colSamples(x1).ToString
                            x1 = x1 + 1
                        Else
                            txt = (drTestDaten(17).ToString)
                            txt = txt & " (" & h.ToString(CI) & ")"
                        End If
                        drNew(1) = txt & " A"
                        drNew(0) = (RowCount + i)
                        drNew(2) = 0 ' Wait Time
                        drNew(3) = 0.1 ' Volumen
                        drNew(4) = 1
                        drNew1(1) = txt & " B"
                        drNew1(0) = (RowCount + i + 1)
                        drNew1(2) = 0 ' Wait Time
                        drNew1(3) = 0.1 ' Volumen
                        drNew1(4) = 1
                    Next
                End If
            End If

            ' Runs only after all blocks are filled, so every grid row, separators included, gets
            ' the three-decimal format.
            For n = 0 To Grid1.Rows.Count - 1
                Grid1.Rows(n).Cells(5).Style.Format = "0.000" ' R1
                Grid1.Rows(n).Cells(6).Style.Format = "0.000" ' R2
                Grid1.Rows(n).Cells(7).Style.Format = "0.000" ' R3
                Grid1.Rows(n).Cells(8).Style.Format = "0.000" ' R4
                Grid1.Rows(n).Cells(9).Style.Format = "0.000" ' Abs
            Next

        Catch ex As Exception
            WriteError("Sub FillGridDouble", ex)
        Finally

            drNew = Nothing
            drNew1 = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds four rows per sample, in this order: blank A, sample A, blank B, sample B. Rows are
    ''' numbered 1 to x without gaps. It sizes Status itself, and FillGridStärke repeats that
    ''' afterwards.
    ''' </summary>
    Private Sub FillGridStärkeDouble()

        If lstAnzahl.SelectedIndex < 0 Then Exit Sub

        Dim drNew As DataRow = Nothing
        Dim ProbenNr As Integer = -99
        Dim n As Integer = -99
        Dim txt As String = String.Empty
        Dim x, i As Integer

        Try

            dtMessErgebnis.Rows.Clear()
            ' With 3 samples this gives 12 rows.
            x = (lstAnzahl.SelectedIndex + 1) * 4

            For n = 1 To x
                drNew = dtMessErgebnis.NewRow
                dtMessErgebnis.Rows.Add(drNew)
            Next

            Grid1.Refresh()

            ProbenNr = 1

            ' i steps 0, 4, 8 …, so each pass fills rows i to i + 3 for sample ProbenNr.
            For i = 0 To (dtMessErgebnis.Rows.Count) - 4 Step 4

                drNew = dtMessErgebnis.Rows(i)

                txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & " " & MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr")
                drNew(1) = txt & " " & ProbenNr.ToString(CI) & " (A)"
                drNew(0) = (i + 1)
                drNew(2) = 0 ' Wait Time
                drNew(3) = ProbeVolumen(0)
                drNew(4) = 1
                drNew(11) = False

                drNew = dtMessErgebnis.Rows(i + 1)

                txt = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & ProbenNr.ToString(CI) & " (A)"
                drNew(1) = txt
                drNew(0) = (i + 2)
                drNew(2) = 0 ' Wait Time
                drNew(3) = ProbeVolumen(0)
                drNew(4) = 1
                drNew(11) = False

                drNew = dtMessErgebnis.Rows(i + 2)

                txt = MyParent._lang.GetLangVal("frmEnzyme", "LeerWert2") & " " & MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr")
                drNew(1) = txt & " " & ProbenNr.ToString(CI) & " (B)"
                drNew(0) = (i + 3)
                drNew(2) = 0 ' Wait Time
                drNew(3) = ProbeVolumen(0)
                drNew(4) = 1
                drNew(11) = False
                drNew = dtMessErgebnis.Rows(i + 3)

                txt = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & ProbenNr.ToString(CI) & " (B)"
                drNew(1) = txt
                drNew(0) = (i + 4)
                drNew(2) = 0 ' Wait Time
                drNew(3) = ProbeVolumen(0)
                drNew(4) = 1
                drNew(11) = False
                ProbenNr = ProbenNr + 1
            Next

            For n = 0 To Grid1.Rows.Count - 1
                Grid1.Rows(n).Cells(5).Style.Format = "0.000" ' R1
                Grid1.Rows(n).Cells(6).Style.Format = "0.000" ' R2
                Grid1.Rows(n).Cells(7).Style.Format = "0.000" ' R3
                Grid1.Rows(n).Cells(8).Style.Format = "0.000" ' R4
                Grid1.Rows(n).Cells(9).Style.Format = "0.000" ' Abs
            Next

            ' One Status entry per grid row.
            ReDim Status(Grid1.Rows.Count - 1)
            Status.Initialize()
            InitializeStatus()

        Catch ex As Exception
            WriteError("Sub FillGridStärkeDouble", ex)
        Finally

            drNew = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Checks the sample rows of every parameter block and returns False at the first bad cell.
    ''' CellErr(0) gets the row index and CellErr(1) a code: 1 for an empty label, 2 for a wait time
    ''' outside 0 to 100, 3 for a volume outside 0.1 to 4, and 4 for a column 4 value below 1 or
    ''' exactly 10000. Empty value cells are filled in place with 0, 0.1 and 1 before they are
    ''' checked, so the call also changes the table.
    ''' </summary>
    Private Function CheckTable() As Boolean

        Dim myReturn As Boolean = True

        Dim Dblvalue As Double = 0.0
        Dim drCurrent As DataRow = Nothing
        Dim i, j, h, i_, h1 As Integer

        Try
            ' -99 marks "no error found". If a conversion throws, CellErr(1) can stay -99 while
            ' CellErr(0) points at the failing row.
            CellErr(0) = -99
            CellErr(1) = -99

            If chkDoppel.Checked = True Then
                For i = 0 To AnzahlParameter - 1
                    ' The duplicate block stride is 2 * AnzahlProben + 3 rows: 2 blanks, 2 rows
                    ' per sample and 1 separator. With 3 samples, the blocks start at rows 0, 9
                    ' and 18, which matches FillGridDouble.
                    h = i * ((2 * AnzahlProben) + 3)
                    ' The range covers both blanks and all A/B sample rows of the block (with 3
                    ' samples, rows h to h + 7) and stops before the separator row.
                    For j = h To h + ((AnzahlProben) * 2 + 1)
                        ' Blocks that were never created, such as when chkNurErsterParameter
                        ' limits the table to one block, lie past the row count and are skipped.
                        If j < dtMessErgebnis.Rows.Count() Then
                            CellErr(0) = j
                            drCurrent = dtMessErgebnis.Rows(j)
                            If drCurrent(1).ToString() = String.Empty Then
                                CellErr(1) = 1
                                myReturn = False
                                Exit For
                            Else
                                ' The first two rows of a block are the A and B blanks. Only their
                                ' labels are checked, since their value cells are read-only.
                                If j > (h + 1) Then
                                    If drCurrent(2) Is System.DBNull.Value Then
                                        drCurrent(2) = 0
                                    End If

                                    Dblvalue = CDbl(drCurrent(2))
                                    If Dblvalue < 0 Or Dblvalue > 100 Then
                                        CellErr(1) = 2
                                        myReturn = False
                                        Exit For
                                    End If

                                    If drCurrent(3) Is System.DBNull.Value Then
                                        drCurrent(3) = 0.1
                                    End If

                                    Dblvalue = CDbl(drCurrent(3))
                                    If Dblvalue < 0.1 Or Dblvalue > 4 Then
                                        CellErr(1) = 3
                                        myReturn = False
                                        Exit For
                                    End If

                                    If drCurrent(4) Is System.DBNull.Value Then
                                        drCurrent(4) = 1
                                    End If

                                    Dblvalue = CDbl(drCurrent(4))
                                    ' Exit For leaves only the row loop, and the outer loop stops
                                    ' through the myReturn test after it.
                                    If (Dblvalue < 1) Or Dblvalue = 10000 Then
                                        CellErr(1) = 4
                                        myReturn = False
                                        Exit For
                                    End If
                                End If ' If j > (h + 1) Then
                            End If
                        End If 'If j < dtMessErgebnis.Rows.Count() Then
                    Next
                    If myReturn = False Then Exit For
                Next
            Else
                For i = 0 To AnzahlParameter - 1
                    ' The single-layout stride is AnzahlProben + 2: one blank, the samples and one
                    ' separator. With 3 samples, the blocks start at 0, 5 and 10.
                    h1 = i * (2 + AnzahlProben)
                    ' Checks the blank and the samples of the block, but never the separator row
                    ' after them.
                    For i_ = h1 To h1 + (AnzahlProben)
                        If i_ < dtMessErgebnis.Rows.Count() Then
                            CellErr(0) = i_
                            drCurrent = dtMessErgebnis.Rows(i_)
                            If drCurrent(1).ToString() = String.Empty Then
                                CellErr(1) = 1
                                myReturn = False
                                Exit For
                            Else
                                ' Only rows after the blank are checked for values. The blank at
                                ' h1 needs just a label.
                                If i_ > h1 Then

                                    If drCurrent(2) Is System.DBNull.Value Then
                                        drCurrent(2) = 0
                                    End If

                                    Dblvalue = CDbl(drCurrent(2))
                                    If Dblvalue < 0 Or Dblvalue > 100 Then
                                        CellErr(1) = 2
                                        myReturn = False
                                        Exit For
                                    End If

                                    If drCurrent(3) Is System.DBNull.Value Then
                                        drCurrent(3) = 0.1
                                    End If

                                    Dblvalue = CDbl(drCurrent(3))
                                    If Dblvalue < 0.1 Or Dblvalue > 4 Then
                                        CellErr(1) = 3
                                        myReturn = False
                                        Exit For
                                    End If

                                    If drCurrent(4) Is System.DBNull.Value Then
                                        drCurrent(4) = 1
                                    End If

                                    Dblvalue = CDbl(drCurrent(4))
                                    If (Dblvalue < 1) Or Dblvalue = 10000 Then
                                        CellErr(1) = 4
                                        myReturn = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    If myReturn = False Then Exit For
                Next
            End If

        Catch ex As Exception
            WriteError("Function CheckTable", ex)
            ' Any exception, such as CDbl failing on non-numeric text, counts as a failed check.
            myReturn = False

        Finally
            drCurrent = Nothing
        End Try
        Return myReturn

    End Function

#End Region


#Region "Mess-Methoden"

    ''' <summary>
    ''' Moves to the wavelength, waits, then takes one detector reading with the True flag.
    ''' Result(0) becomes the zero reference value and Result(1) the zero measurement value.
    ''' </summary>
    Private Sub GetZeroValue()

        Dim Result() As Integer = Nothing

        Try
            GoToWavelength()
            ' The pause through frmUVIS.Sleep(200) lies between the wavelength move and the
            ' detector read.
            frmUVIS.Sleep(200)
            Result = GetDetektorValue(True)
            ' On cancellation the method returns before storing, so ZeroRawREF and ZeroRawMeas
            ' keep their previous values. The Finally block still runs.
            If Abbrechen Then Exit Sub
            ZeroRawREF = Result(0)
            ZeroRawMeas = Result(1)
        Catch ex As Exception
            WriteError("Sub GetZeroValue", ex)
        Finally
            Result = Nothing
            Result = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Takes one detector reading with the False flag and stores it in the jagged arrays LeerRawREF
    ''' and LeerRawMeas at [Parameter][Reaktion]. Both indexes must lie inside the arrays already
    ''' allocated, or the error is only logged.
    ''' </summary>
    Private Sub GetBlankValue(ByVal Parameter As Integer, ByVal Reaktion As Integer)

        Dim result() As Integer = Nothing

        Try
            result = GetDetektorValue(False)
            ' The cuvette check runs after the reading has been taken but before it is stored, and
            ' only when chkKennung is unchecked.
            If chkKennung.Checked = False Then CheckCuvette3()
            ' Abbrechen is tested only after the read and the optional cuvette check. If it is set
            ' by then, the reading is dropped and the stored blank values stay unchanged.
            If Abbrechen = False Then
                LeerRawREF(Parameter)(Reaktion) = result(0)
                LeerRawMeas(Parameter)(Reaktion) = result(1)
            End If
        Catch ex As Exception
            WriteError("Sub GetBlankValue, Parameter = " & Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI), ex)
        Finally
            result = Nothing
            result = Nothing
        End Try

    End Sub

#End Region

End Class
