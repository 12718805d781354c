' Exports data into a spreadsheet through a clsOpenOffice object, either from a DataSet (one sheet
' per table) or from the rows of a DataGridView, and can save the result to a file. The
' constructor switches the calling thread to the en-US culture, and CleanUp restores the original
' culture when the object is disposed. SetMyParent must be assigned before CopyToOpenOffice,
' because the setter creates the oo object that method writes to. For grid export,
' Get_Online_Data_Grid must be set first. CopyGridToOpenOffice then prepares the workbook and
' hands the rows to either the unsorted routine or the routine that groups rows into sheets by
' sort-column values.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Threading
Imports System.Globalization

Friend Class clsCopyOpenOffice
    Implements IDisposable

    Private disposed As Boolean = False
    Private MyParent As frmUVIS
    ''' <summary>
    ''' Cell addresses are built with this invariant culture, so the row-number text does not depend
    ''' on the en-US culture set on the thread.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    Private ExRow As DataRow = Nothing
    Private ExTable2 As DataTable = Nothing
    Private ExDataSet As DataSet = Nothing
    Private ThisThread As Thread = Nothing
    ''' <summary>
    ''' Captured in New together with ThisThread and restored by CleanUp, so the en-US culture stays
    ''' in force for the whole life of this object.
    ''' </summary>
    Private OriginalCulture As CultureInfo = Nothing
    Private oo As clsOpenOffice = Nothing
    ''' <summary>
    ''' An empty value makes CopyToOpenOffice skip saving; the grid routines use their Pfad argument
    ''' instead.
    ''' </summary>
    Private Speicherort As String = String.Empty
    Private dgv As DataGridView = Nothing
    ' Welche Spalten sollen für die Sortie genutzt werden
    Private SortierSpalte() As Integer
    ' Soll umgekehrt sotiert werden
    Private IstInverse As Boolean
    ' Gib den Pfad-Namen der nach dem Kopieren gespeichert werden soll
    Friend WriteOnly Property Save_To_File() As String
        Set(ByVal Value As String)
            Speicherort = Value
        End Set
    End Property
    ' Gib das DataGrid, Spaltenweise Sortierung und Sortierung-Reihenfolge
    Friend WriteOnly Property Get_Online_Data_Grid(ByVal SortColumns() As Integer, ByVal IsInverse As Boolean) As DataGridView
        Set(ByVal Value As DataGridView)
            ' All three values must be set together before CopyGridToOpenOffice. Every grid
            ' routine reads dgv, SortierSpalte and IstInverse from these fields.
            IstInverse = IsInverse
            SortierSpalte = SortColumns
            dgv = Value
        End Set
    End Property
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Me.disposed = False Then
                If disposing = True Then
                    '... free managed resources
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose(II), disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Everything runs inside one Try with an empty Catch. If a step throws, for example oo.Dispose
    ''' when SetMyParent was never assigned, the remaining resets are skipped silently. The wait
    ''' cursor and the thread culture are reset first, so they are restored even then.
    ''' </summary>
    Private Sub CleanUp()
        Try
            System.Windows.Forms.Application.UseWaitCursor = False
            ThisThread.CurrentCulture = OriginalCulture
            ExRow = Nothing
            ExTable2 = Nothing
            ExDataSet = Nothing
            oo.Dispose()
            oo = Nothing
            dgv = Nothing
            SortierSpalte = Nothing
            SortierSpalte = Nothing
            Speicherort = String.Empty
            Speicherort = Nothing
            IstInverse = False
            MyParent = Nothing
            CI = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point: runs the managed cleanup through Dispose(True), then calls
    ''' GC.SuppressFinalize.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ' Fehler weiterleiten
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        ' Prefixes the class name and the caller tag, then forwards the text to the parent form.
        ' The empty Catch keeps reporting from throwing, for example while MyParent is still
        ' Nothing.
        Try
            Dim tmp As String = "Class clsCopyOpenOffice, " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(tmp, e)
        Catch
        End Try
    End Sub

    Friend Sub New()
        Try
            ' Switching to en-US here means culture-sensitive conversions made while this object
            ' lives, such as CDbl in CopyToOpenOffice, use en-US rules until Dispose restores the
            ' original culture.
            ThisThread = Thread.CurrentThread
            OriginalCulture = ThisThread.CurrentCulture
            ThisThread.CurrentCulture = New CultureInfo("en-US")
        Catch ex As Exception
            WriteError("Sub New", ex)
            Application.UseWaitCursor = False
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' Assigning the parent also creates a new oo object tied to that parent.
            ' CopyToOpenOffice depends on it, while CopyGridToOpenOffice replaces it with its own
            ' instance.
            MyParent = Value
            oo = New clsOpenOffice
            oo.SetMyParent = MyParent
        End Set
    End Property

    ' Copy a DataSet to the with Speicherort predefined file
    Friend Function CopyToOpenOffice(ByRef eds As DataSet) As Integer
        ' Writes each non-empty table to the sheet at the table's index, with column names in row
        ' 1 and data from row 2. The return value is the total number of data rows across all
        ' tables. It returns 0 if an error escapes the copy loop.
        Dim NumberRowsCopied As Integer = 0
        Dim CellPos As String
        Dim TabIdx As Integer
        Dim TabName As String
        Dim IsValueColumn As Boolean

        Try
            ExDataSet = eds
            ' The error path below clears the wait cursor; on success it stays set until CleanUp
            ' runs at Dispose.
            System.Windows.Forms.Application.UseWaitCursor = True
            oo.Open()

            Dim I As Integer
            Dim J As Integer
            Dim K As Integer

            CellPos = String.Empty
            For TabIdx = 0 To ExDataSet.Tables.Count - 1
                ExTable2 = ExDataSet.Tables.Item(TabIdx)
                ' Tables without rows are skipped entirely. Because sheet positions follow TabIdx
                ' rather than a count of written tables, a skipped table leaves its position to
                ' whatever sheet is already there.
                If ExTable2.Rows.Count > 0 Then
                    TabName = MyParent._lang.CorrectChars(ExTable2.TableName)
                    ' This runs only for table 0, and only when that table has rows. It inserts
                    ' and then removes a sheet with the table's name, and ends with sheet 0 as the
                    ' target.
                    If TabIdx = 0 Then
                        oo.InsertSpreadsheet2(TabName, 1)
                        oo.RemoveSheet(TabName)
                        oo.Active_Sheet = 0
                    End If
                    ' A new sheet is inserted only when the workbook has too few sheets. For
                    ' example, with 3 sheets present, table 2 writes into the existing sheet 2
                    ' without renaming it.
                    If oo.Get_Sheet_Count < TabIdx + 1 Then
                        oo.InsertSpreadsheet2(TabName, CShort(TabIdx))
                    End If
                    oo.Active_Sheet = TabIdx
                    For J = 0 To ExTable2.Columns.Count - 1
                        CellPos = (frmUVIS.GetCellString(J) & "1").Trim
                        oo.SetCellText(CellPos, ExTable2.Columns(J).ColumnName)
                    Next
                    For I = 0 To ExTable2.Rows.Count - 1

                        ExRow = ExTable2.Rows(I)

                        For J = 0 To ExTable2.Columns.Count - 1

                            CellPos = (frmUVIS.GetCellString(J) & (I + 2).ToString(CI)).Trim

                            ' String and Boolean columns are written as text; Booleans appear as
                            ' their ToString form. Every other type goes through CDbl, so a type
                            ' CDbl cannot convert throws and ends the whole copy through the outer
                            ' handler.
                            If ExTable2.Columns.Item(J).DataType Is System.Type.GetType("System.String") Then

                                oo.SetCellText(CellPos, ExRow.Item(J).ToString)
                            Else

                                If ExTable2.Columns.Item(J).DataType Is System.Type.GetType("System.Boolean") Then

                                    oo.SetCellText(CellPos, ExRow.Item(J).ToString)
                                Else

                                    ' -999999 marks a missing value, and that cell is left empty.
                                    ' A DBNull cell is also left empty.
                                    If ExRow.Item(J) Is System.DBNull.Value Then
                                    ElseIf CDbl(ExRow.Item(J)) <> -999999.0# Then
                                        oo.SetCellValue(CellPos, ExRow.Item(J))
                                    End If
                                End If

                                ' Formatting applies only to columns that are neither String nor
                                ' Boolean, and it is applied even to cells left empty above.
                                ' Column J is matched by index against every entry of
                                ' ValueColumns; a duplicate entry simply sets the flag again.
                                If Not MyParent._Software.ValueColumns Is Nothing Then

                                    IsValueColumn = False

                                    For K = 0 To MyParent._Software.ValueColumns.GetUpperBound(0)

                                        If J = MyParent._Software.ValueColumns(K) Then

                                            IsValueColumn = True
                                        End If
                                    Next

                                    If IsValueColumn Then

                                        oo.SetCellFormat(CellPos, MyParent.GetFormatDigits) ' Float - #0.0000, Integer - #0
                                    End If
                                End If
                            End If
                        Next
                        ' Counts every row of the table, including rows whose numeric cells were
                        ' left empty.
                        NumberRowsCopied += 1
                    Next
                End If
            Next

            ' Save errors are caught here and logged with tag (I). The row count is still
            ' returned, because the Return follows this inner block.
            Try
                If Speicherort <> String.Empty Then
                    If IO.File.Exists(Speicherort) Then
                        ' An existing file is handed to the parent's MoveFile before SaveAs writes
                        ' to the same path.
                        MyParent.MoveFile(Speicherort)
                    End If
                    oo.SaveAs(Speicherort)
                End If
            Catch ex As Exception
                WriteError("Function CopyToOpenOffice(I), eds.Tables.Count" & eds.Tables.Count.ToString(CI), ex)
            End Try
            Return NumberRowsCopied
        Catch ex As Exception
            WriteError("Function CopyToOpenOffice(II), eds.Tables.Count" & eds.Tables.Count.ToString(CI), ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Writes the grid's column names into row 1 of the active sheet. Columns named "deleted" are
    ''' skipped, and columns 12 and 13 are never written. Columns after 13 move two places left, so
    ''' grid column 14 lands at cell index 12, the same mapping the copy routines use for data. A
    ''' "deleted" column leaves an empty header cell rather than shifting the columns after it.
    ''' </summary>
    Private Sub WriteOpenHeaderText()
        Dim cellIdx As Integer = 0
        Dim cellPos As String
        Dim I As Integer

        Try
            cellPos = String.Empty
            For I = 0 To dgv.Columns.Count - 1

                If dgv.Columns.Item(I).Name <> "deleted" Then

                    If (I <> 12) And (I <> 13) Then

                        cellIdx = I
                        If I > 13 Then
                            cellIdx -= 2
                        End If

                        cellPos = (frmUVIS.GetCellString(cellIdx) & "1").Trim
                        oo.SetCellText(cellPos, dgv.Columns.Item(I).Name.ToString)
                    End If
                End If
            Next
        Catch ex As Exception
            WriteError("Sub WriteOpenHeaderText", ex)
        End Try
    End Sub

    ' kopiere alle online Daten in OpenOffice spreadsheet


    Friend Function CopyGridToOpenOffice(ByVal Pfad As String, ByVal Append As Boolean) As Integer
        Dim CalcTabNames() As String
        Dim NumberOfRowsCopied As Integer
        Dim StartPosition As Integer
        Dim EndPosition As Integer
        Dim direction As Integer
        Dim tmp As Integer
        Dim Meldung As String
        Dim StartName As String = String.Empty
        Dim LastRow As Integer
        Dim i As Integer
        tmp = MyParent.GetFirstTrue(IstInverse, dgv)
        NumberOfRowsCopied = 0
        If tmp = -99 Then
            Return 0
        Else
            System.Windows.Forms.Application.UseWaitCursor = True
            MyParent.ToolStripProgressBar1.Minimum = 0
            ' The copy routines set Value to the grid row index of each copied row, so the maximum
            ' is the grid's row count.
            MyParent.ToolStripProgressBar1.Maximum = dgv.Rows.Count
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True
            MyParent.StatusStrip1.Refresh()

            i = 0
            StartPosition = 0
            EndPosition = 0
            direction = 0
            Meldung = String.Empty
            LastRow = 1

            ' Each call creates its own oo object, replacing the one made by SetMyParent.
            oo = New clsOpenOffice
            oo.SetMyParent = MyParent
            CalcTabNames = Nothing
            ReDim CalcTabNames(0)
            ' The single "*" entry tells CopyGridToOOSort that there are no existing sheets to
            ' preload. Append mode replaces it with the sheet names read from the file.
            CalcTabNames(0) = "*"
            'Next a complete copy routine for Open Office

            Try
                If Append = True Then

                    oo.Open(Pfad)
                    oo.Active_Sheet = 0
                    ' LastRow becomes the Start offset for the unsorted copy, which writes its
                    ' first row at 0 + Start + 1. If Get_Last_Row gives 10, appending starts at
                    ' row 13; in new-workbook mode LastRow stays 1, so the first row lands on row
                    ' 2 under the header.
                    LastRow = oo.Get_Last_Row + 2
                    i = oo.Get_Sheet_Count
                    If i > 0 Then
                        ReDim CalcTabNames(i - 1)
                        CalcTabNames = oo.Get_Sheet_Names
                    End If
                    ' Only sheet 0 is checked. Past 55000 the user is warned and nothing is
                    ' written or saved.
                    If LastRow > 55000 Then
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "Greater55000")
                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        System.Windows.Forms.Application.UseWaitCursor = False
                        MyParent.ToolStripProgressBar1.Visible = False
                        Return 0
                    End If
                Else
                    oo.Open()
                    Dim TabName As String = String.Empty
                    Dim TabName2 As String = String.Empty
                    Dim Row As DataGridViewRow
                    ' The first grid row names the first sheet regardless of IstInverse, so the
                    ' grid must contain at least one row here.
                    Row = dgv.Rows(0)
                    ' Each used sort column's value in that row is cleaned by CheckTabname and
                    ' joined with "_". For example, sort columns {3, 5, -1} with values A and B
                    ' give "A_B". Without sorting, the parent's date string is used, and if the
                    ' name is still empty, today's date in yyyy-MM-dd form.
                    If SortierSpalte(0) >= 0 Then

                        For i = 0 To 2

                            If SortierSpalte(i) > -1 Then
                                TabName2 = MyParent.CheckTabname(Row.Cells(SortierSpalte(i)).Value.ToString)
                                If TabName = String.Empty Then
                                    TabName = TabName2
                                Else

                                    TabName &= ("_" & TabName2)
                                End If
                            End If
                        Next
                    Else

                        TabName = MyParent.CheckTabname(MyParent.Get_Date_String)
                    End If
                    If TabName = String.Empty Then
                        TabName = Format(DateTime.Now, "yyyy-MM-dd")
                    End If
                    TabName = MyParent._lang.CorrectChars(TabName)
                    ' StartName is set only if both the insert and the remove succeed. Otherwise
                    ' it stays empty, and CopyGridToOOSort starts without a preset sheet name.
                    Try
                        oo.InsertSpreadsheet2(TabName, 1)
                        oo.RemoveSheet(TabName)
                        StartName = TabName
                    Catch ex As Exception
                    End Try
                    oo.Active_Sheet = 0
                    ' Spalten überschriften
                    WriteOpenHeaderText()
                End If

                'Next a fast copy routine for Open Office

                If IstInverse Then
                    ' In inverse mode the grid is walked from the last row to the first, and the
                    ' progress bar counts down.
                    direction = -1
                    StartPosition = dgv.Rows.Count - 1
                    EndPosition = 0
                Else
                    direction = 1
                    StartPosition = 0
                    EndPosition = dgv.Rows.Count - 1
                End If

                ' A negative first sort column means all rows go to the active sheet; otherwise
                ' rows are distributed over sheets by CopyGridToOOSort.
                If SortierSpalte(0) < 0 Then
                    NumberOfRowsCopied = CopyGridToOONoSort(LastRow, StartPosition, EndPosition, direction)
                    If Pfad <> String.Empty Then
                        oo.SaveAs(Pfad)
                    End If
                    System.Windows.Forms.Application.UseWaitCursor = False
                    MyParent.ToolStripProgressBar1.Visible = False
                    Return NumberOfRowsCopied
                End If

                NumberOfRowsCopied = CopyGridToOOSort(CalcTabNames, StartName, StartPosition, EndPosition, direction)
                If Pfad <> String.Empty Then
                    oo.SaveAs(Pfad)
                End If
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent.ToolStripProgressBar1.Visible = False
                MyParent.StatusStrip1.Refresh()
                Return NumberOfRowsCopied

            Catch ex As Exception

                ' The error path clears the wait cursor and the parent's IsBusy flag and returns
                ' 0.
                WriteError("Sub SaveOpenOffice(III)", ex)

                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                Return 0
            End Try
        End If
    End Function

    'copy source text for Open Office
    Private Function CopyGridToOONoSort(ByVal Start As Integer, ByVal sta As Integer, ByVal ende As Integer, ByVal ste As Integer) As Integer

        Dim CellPos As String = String.Empty
        Dim InvalidRowsNumber As Integer = 0
        Dim ColumnPos As Integer = 0
        Dim RowPos As Integer = 0
        Dim DestRowCount As Integer = 0
        Dim NumberOfRowsCopied As Integer = 0
        Dim tmp As Integer = 0
        Dim Digits As Double = 0

        Try

            For RowPos = sta To ende Step ste
                If IstInverse Then
                    ' In inverse mode the distance from sta replaces RowPos. With sta = 4, grid
                    ' row 4 gets offset 0 and grid row 3 gets offset 1.
                    DestRowCount = (sta - RowPos) - InvalidRowsNumber
                Else
                    DestRowCount = (RowPos - InvalidRowsNumber)
                End If

                If CBool(dgv.Rows.Item(RowPos).Cells.Item(13).Value) Then
                    ' Column 0 always goes to column A and is written whether or not it is
                    ' visible; the column loop below starts at 1.
                    CellPos = "A" & (DestRowCount + Start + 1).ToString(CI)
                    If dgv.Rows.Item(RowPos).Cells.Item(0).Value Is System.DBNull.Value Then
                    Else
                        oo.SetCellText(CellPos, dgv.Rows.Item(RowPos).Cells.Item(0).Value.ToString)
                    End If
                    For ColumnPos = 1 To dgv.Columns.Count - 1 'Spalte weiter'
                        ' Invisible columns are skipped without shifting later columns. Columns 12
                        ' and 13 are never written: 13 is the copy flag and 12 supplies the format
                        ' for column 6. Columns after 13 move two places left, matching
                        ' WriteOpenHeaderText.
                        If dgv.Columns.Item(ColumnPos).Visible Then
                            If (ColumnPos <> 12) And (ColumnPos <> 13) Then
                                tmp = ColumnPos
                                If ColumnPos > 13 Then
                                    tmp -= 2
                                End If

                                CellPos = (frmUVIS.GetCellString(tmp) & (DestRowCount + Start + 1).ToString(CI)).Trim()

                                ' Columns 5, 6 and 20 are written as numbers through Val, which
                                ' reads the leading numeric part with '.' as the decimal separator
                                ' and gives 0 for text without digits. All other columns are
                                ' written as text, and DBNull cells are left empty.
                                If (ColumnPos <> 5) And (ColumnPos <> 6) And (ColumnPos <> 20) Then

                                    If dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value Is System.DBNull.Value Then
                                    Else
                                        oo.SetCellText(CellPos, dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value.ToString)
                                    End If
                                Else

                                    Try
                                        Digits = 0

                                        If Not dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value Is System.DBNull.Value Then

                                            Digits = Val(dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value)
                                            oo.SetCellValue(CellPos, Digits)
                                            If ColumnPos = 6 Then
                                                ' Column 6 takes its format code from the same row's
                                                ' column 12.
                                                oo.SetCellFormat(CellPos, dgv.Rows.Item(RowPos).Cells.Item(12).Value)
                                            End If
                                            If ColumnPos = 20 Then
                                                oo.SetCellFormat(CellPos, 3) ' Integer - #0
                                            End If
                                        End If
                                    Catch ex As Exception

                                        ' A failure in one numeric cell is logged, and copying
                                        ' continues with the next column.
                                        WriteError("Sub SaveOpenOffice(I)", ex)

                                    End Try

                                End If
                                ' Runs for every written column position, including cells left
                                ' empty because their value was DBNull.
                                oo.SetCellFormatLeft(CellPos)
                            End If
                        End If
                    Next
                    ' Only copied rows update the progress bar.
                    MyParent.ToolStripProgressBar1.Value = RowPos
                    MyParent.StatusStrip1.Refresh()
                    NumberOfRowsCopied += 1
                Else
                    InvalidRowsNumber += 1
                End If
            Next

            Return NumberOfRowsCopied

        Catch ex As Exception

            ' On error the wait cursor and IsBusy are cleared, and execution falls through to
            ' Return 0 even if some rows were already written.
            WriteError("Function CopyGridToOONoSort", ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent._Software.IsBusy = False
        Finally
            InvalidRowsNumber = Nothing
            tmp = Nothing
            DestRowCount = Nothing
            Digits = Nothing
            CellPos = String.Empty
            CellPos = Nothing
        End Try

        Return 0
    End Function

    'copy source text for Open Office
    Private Function CopyGridToOOSort(ByRef CalcTabNames() As String, ByVal StartName As String, ByVal sta As Integer, _
            ByVal ende As Integer, ByVal ste As Integer) As Integer

        Dim CellPos As String = String.Empty
        Dim LastSheetPos As Integer = -99
        Dim ColumnPos As Integer = 0
        Dim tmp As Integer = 0
        Dim RowPos As Integer
        Dim DestRowCount() As Integer ' Wieviele Zeilen wurden kopiert

        Dim LastValidRowInSheet() As Integer

        Dim NumberOfRowsCopied As Integer = 0 ' Wieviele Zeilen wurden kopiert?
        Dim Digits As Double = 0.0#
        Dim NewSheetIndex As Short = 0

        Dim SortTabName As String = String.Empty

        Try

            ReDim DestRowCount(0)
            ReDim LastValidRowInSheet(0)

            ' Default for the case with neither a start name nor preloaded sheets; the first new
            ' name then resets its count to 0.
            DestRowCount(0) = 1
            LastValidRowInSheet(0) = 0

            ' The ComboBox exists only to host the ObjectCollection used as the name list and is
            ' disposed at the end of the Using block.
            Using TabNam As New ComboBox
                Dim SheetNames As New ComboBox.ObjectCollection(TabNam)

                If StartName <> String.Empty Then
                    SheetNames.Add(StartName)
                    ReDim Preserve DestRowCount(SheetNames.Count - 1)
                    DestRowCount(SheetNames.Count - 1) = 0

                    ReDim Preserve LastValidRowInSheet(SheetNames.Count - 1)
                    LastValidRowInSheet(SheetNames.Count - 1) = 0
                End If
                ' In append mode every existing sheet is registered under its position, with its
                ' count set to its last row plus 2.
                If CalcTabNames(0) <> "*" Then

                    For RowPos = 0 To CalcTabNames.GetUpperBound(0)

                        SheetNames.Add(CalcTabNames(RowPos))
                        ReDim Preserve DestRowCount(SheetNames.Count - 1)
                        oo.Active_Sheet = RowPos
                        DestRowCount(SheetNames.Count - 1) = oo.Get_Last_Row + 2
                        ReDim Preserve LastValidRowInSheet(SheetNames.Count - 1)
                        LastValidRowInSheet(SheetNames.Count - 1) = 0
                    Next
                End If

                For RowPos = sta To ende Step ste

                    If CBool(dgv.Rows.Item(RowPos).Cells.Item(13).Value) Then

                        SortTabName = String.Empty
                        For ColumnPos = 0 To 2

                            If SortierSpalte(ColumnPos) > -1 Then
                                If SortTabName = String.Empty Then
                                    ' Unlike the first-sheet name in CopyGridToOpenOffice, the
                                    ' values are joined first and CheckTabname is applied to the
                                    ' whole string.
                                    SortTabName &= dgv.Rows.Item(RowPos).Cells.Item(SortierSpalte(ColumnPos)).Value.ToString
                                Else
                                    SortTabName &= ("_" & dgv.Rows.Item(RowPos).Cells.Item(SortierSpalte(ColumnPos)).Value.ToString)
                                End If
                            End If
                        Next
                        SortTabName = MyParent._lang.CorrectChars(MyParent.CheckTabname(SortTabName))

                        ' A result below -1 is treated as not found. Any other result is used as a
                        ' 1-based position, so sheet index = position - 1.
                        LastSheetPos = MyParent.GetBoxContent(SheetNames, SortTabName)
                        If LastSheetPos < -1 Then
                            SheetNames.Add(SortTabName)
                            ' New names are appended, so their position equals the list count.
                            LastSheetPos = SheetNames.Count

                            ReDim Preserve LastValidRowInSheet(SheetNames.Count - 1)
                            LastValidRowInSheet(SheetNames.Count - 1) = 0

                            ReDim Preserve DestRowCount(SheetNames.Count - 1)
                            DestRowCount(SheetNames.Count - 1) = 0

                            ' When this is the only name, sheet 0 is reused without inserting a
                            ' sheet or writing another header. Otherwise a sheet is inserted at
                            ' the matching index and given its own header row.
                            If SheetNames.Count = 1 Then
                                oo.Active_Sheet = 0
                            Else
                                NewSheetIndex = CShort(SheetNames.Count - 1)
                                oo.InsertSpreadsheet2(SortTabName, NewSheetIndex)
                                oo.Active_Sheet = NewSheetIndex
                                WriteOpenHeaderText()
                            End If
                        Else

                            oo.Active_Sheet = CShort(LastSheetPos - 1)
                        End If

                        ' For a new sheet the count goes from 0 to 1. For a preloaded sheet whose
                        ' Get_Last_Row gives 10, it starts at 12, so its first appended row is 13
                        ' and is written at row 13 + 1 = 14.
                        DestRowCount(LastSheetPos - 1) += 1
                        ' The stored counts start at 0, 1 or Get_Last_Row + 2, so this fallback
                        ' runs only when that last value was negative.
                        If DestRowCount(LastSheetPos - 1) < 1 Then

                            DestRowCount(LastSheetPos - 1) = oo.Get_Last_Row + 1 ' Letzte Zeile plus eine Kopfzeile
                            If DestRowCount(LastSheetPos - 1) < 1 Then
                                DestRowCount(LastSheetPos - 1) = 1 ' 1. Zeile
                            End If
                        End If

                        ' On a new sheet the first row lands at 1 - 0 + 1 = row 2, under the
                        ' header. A skipped row does not change LastValidRowInSheet, so the rows
                        ' of a sheet stay contiguous.
                        CellPos = "A" & (DestRowCount(LastSheetPos - 1) - LastValidRowInSheet(LastSheetPos - 1) + 1).ToString(CI)
                        If dgv.Rows.Item(RowPos).Cells.Item(0).Value Is System.DBNull.Value Then
                        Else
                            oo.SetCellText(CellPos, dgv.Rows.Item(RowPos).Cells.Item(0).Value.ToString)
                        End If
                        For ColumnPos = 1 To dgv.Columns.Count - 1 'Spalte weiter'

                            ' Column selection, shifting and numeric handling match
                            ' CopyGridToOONoSort, so each sheet has the same layout as its header.
                            If dgv.Columns.Item(ColumnPos).Visible Then
                                If (ColumnPos <> 12) And (ColumnPos <> 13) Then
                                    tmp = ColumnPos
                                    If ColumnPos > 13 Then
                                        tmp -= 2
                                    End If

                                    CellPos = (frmUVIS.GetCellString(tmp) & (DestRowCount(LastSheetPos - 1) - LastValidRowInSheet(LastSheetPos - 1) + 1).ToString(CI)).Trim()

                                    If (ColumnPos <> 5) And (ColumnPos <> 6) And (ColumnPos <> 20) Then

                                        If dgv.Rows.Item(RowPos).Cells.Item((ColumnPos)).Value Is System.DBNull.Value Then
                                        Else
                                            oo.SetCellText(CellPos, dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value.ToString)
                                        End If
                                    Else
                                        Try
                                            Digits = 0

                                            If Not dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value Is System.DBNull.Value Then

                                                Digits = Val(dgv.Rows.Item(RowPos).Cells.Item(ColumnPos).Value)
                                                oo.SetCellValue(CellPos, Digits)
                                                If ColumnPos = 6 Then
                                                    oo.SetCellFormat(CellPos, dgv.Rows.Item(RowPos).Cells.Item(12).Value)
                                                End If
                                                If ColumnPos = 20 Then
                                                    oo.SetCellFormat(CellPos, 3) ' Integer - #0
                                                End If
                                            End If
                                        Catch ex As Exception

                                            ' A failure in one numeric cell is logged, and the
                                            ' remaining columns of the row are still written.
                                            WriteError("Sub SaveOpenOffice(II)", ex)

                                        End Try

                                    End If
                                    oo.SetCellFormatLeft(CellPos)
                                End If
                            End If
                        Next
                        MyParent.ToolStripProgressBar1.Value = RowPos
                        MyParent.StatusStrip1.Refresh()
                        NumberOfRowsCopied += 1
                    End If
                Next
            End Using

            ' Counts copied rows across all sheets; the error path returns 0 even if some rows
            ' were already written.
            Return NumberOfRowsCopied
        Catch ex As Exception

            WriteError("Function CopyGridToExcelSorted", ex)
            Return 0
        Finally
            LastValidRowInSheet = Nothing
            DestRowCount = Nothing
            LastValidRowInSheet = Nothing
            DestRowCount = Nothing
            tmp = Nothing
            NewSheetIndex = Nothing
            CellPos = String.Empty
            CellPos = Nothing
            Digits = Nothing
            LastSheetPos = Nothing
        End Try
    End Function

End Class
