Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Globalization
Imports System.Math
Imports System.IO

''' <summary>
''' Wraps one Excel interop session: the constructor switches the calling thread to en-US, and
''' Dispose runs CleanUp, which restores the thread's culture and releases or quits Excel depending
''' on the constructor flag. MyParent must be set before any export or error logging runs.
''' </summary>
Friend Class clsCopyExcel
    Implements IDisposable

    Private MyParent As frmUVIS
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    Private MyParentForm As frmOnline
    Friend Property SetMyParentForm() As frmOnline
        Get
            Return MyParentForm
        End Get
        Set(ByVal value As frmOnline)
            MyParentForm = value
        End Set
    End Property

    'diese Variable wird für Exceptionbehandlung benötigt
    Private disposed As Boolean = False
    Private CI As CultureInfo = CultureInfo.InvariantCulture 'cultureinfo, nummberformat

    Private ExcelVersion As String = String.Empty 'EXCEL-Version
    Private ExcelVersionName As String = String.Empty 'EXCEL-Versionsname
    Private EApp As Excel.Application = Nothing 'die wichtigste Variable, um die EXCEL-App zu instanzieren
    Private wb As Excel.Workbook = Nothing 'diese Variable wird für die Instanz gebraucht zum Öffnen einer WorkBook
    Private sh As Excel.Worksheet = Nothing 'Variable für des Arbeitsblatt
    Private ProcessID As Integer = 0 'Prozeß-ID der EXCEL-App, um sie zu identifizieren und anzusteuern, wenn eine weitere EXCEL-App im Hintergrund läuft
    Private Meldung As String = String.Empty 'string, für Meldungen an den User
    Private SheetNo As Integer = 0 'Anzahl von Blätter in einem Workbook
    Private ThisThread As Thread = Nothing 'diese Variable instanziert den Current Thread, um auf die CultureInfo von EXCEL zugreifen und sie im Programm als neutral zu ändern
    Private OriginalCulture As Globalization.CultureInfo = Nothing 'diese var ist, um die ursprüngliche CI zu speichern und nach dem Schließen und Typumwandlung wieder herzustellen

    Private ExRow As DataRow = Nothing 'Datenreihe einer Tabelle, wird gebraucht für das Durchgehen der Tabellen-DAtenzeile-weise
    Private ExDataSet As DataSet = Nothing 'DatenSet, in dem die Tabellen zur 'Umwandlung etc beinhaltet sind
    Private ExTable2 As DataTable = Nothing 'Datentabelle, exemplarisch für Vorgänge in dem DatenSet

    Private Speicherort As String = String.Empty 'falls für eine neue Exceldatei verwendet
    Private HasEXCEL As Boolean = True 'gibts EXCEL auf diesem System?
    Private ExcelBeenden As Boolean = False ' soll EXCEL-App beendet werden?
    Private dgv As DataGridView = Nothing 'DatenGrid als Quelle

    Private SortierSpalte() As Integer 'Array mit den Indexen der Sortierspalten
    Private IstInverse As Boolean ' ist die Tabelle reversed?

    ''' <summary>
    ''' Used only by CopyToExcel; an empty value means the workbook is left unsaved.
    ''' </summary>
    Friend WriteOnly Property Save_To_File() As String
        Set(ByVal value As String)
            Speicherort = value
        End Set
    End Property

    ''' <summary>
    ''' A parameterized write-only property: SortColumns holds up to three grid column indexes (-1
    ''' for unused, a negative first entry for unsorted), and IsInverse makes the copy walk the grid
    ''' from its last row.
    ''' </summary>
    Friend WriteOnly Property Get_Online_Data_Grid(ByVal SortColumns() As Integer, ByVal IsInverse As Boolean) As DataGridView
        Set(ByVal theValue As DataGridView)
            IstInverse = IsInverse
            SortierSpalte = SortColumns
            dgv = theValue
        End Set
    End Property

    ''' <summary>
    ''' Sets no sort columns; SortierSpalte is Nothing afterwards, so this grid is meant for
    ''' CopyGridToRallavik only.
    ''' </summary>
    Friend WriteOnly Property Get_Rallavik_Data_Grid() As DataGridView
        Set(ByVal theValue As DataGridView)
            IstInverse = False
            SortierSpalte = Nothing
            dgv = theValue
        End Set
    End Property

    Friend ReadOnly Property Has_EXCEL() As Boolean
        Get
            Return HasEXCEL
        End Get
    End Property

    Friend ReadOnly Property Excel_Version() As String
        Get
            Return ExcelVersion
        End Get 'diese Eigenschaft liest die Version der EXCEL-App ab
    End Property

    Friend ReadOnly Property Excel_Version_Name() As String
        Get
            Return ExcelVersionName
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    Try
                        CleanUp()
                        disposed = True
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' disposed is set even when CleanUp throws, so a second Dispose does not run CleanUp
            ' again.
            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            SheetNo = 0 'Anzahl von Blätter in einem Workbook, neu instanziieren
            ExcelVersion = Nothing 'EXCEL-Version, neu instanziieren
            ProcessID = 0 'Prozeß-ID der EXCEL-App, um sie zu identifizieren und anzusteuern, wenn eine weitere EXCEL-App im Hintergrund läuft
            ExTable2 = Nothing
            ExRow = Nothing
            ExDataSet = Nothing
            dgv = Nothing
            SortierSpalte = Nothing 'var_ für Sortierung der CalIDTable
            SortierSpalte = Nothing
            ' When Excel stays open, the workbook is not closed, so the user keeps the exported
            ' data on screen.
            If ExcelBeenden Then
                sh = Nothing  '-- objSheet
                If Not wb Is Nothing Then
                    wb.Close()
                    wb = Nothing
                End If
                If Not EApp Is Nothing Then
                    EApp.Quit()
                    Call MyParent.FinalReleaseAnyComObject(EApp)
                End If
                EApp = Nothing
            Else
                sh = Nothing  'Workbooks closed when app ends, at least in apps started by server
                wb = Nothing 'Workbooks closed when app ends, at least in apps started by server
                If Not EApp Is Nothing Then
                    Call MyParent.FinalReleaseAnyComObject(EApp)
                End If
                EApp = Nothing
            End If

            System.Windows.Forms.Application.UseWaitCursor = False


            'reset the CurrentCulture to the current
            '  UI culture on the machine we're running on.
            ThisThread.CurrentCulture = OriginalCulture
            ' CleanUp can run only once, because ThisThread is cleared here and the next call
            ' would fail on it; the disposed flag guards this.
            ThisThread = Nothing 'diese var ist, um die Culture der aktuellen Thread des Programms instanziert, zwecks Nummernformatierungen in der EXCEL-Tabelle
            OriginalCulture = Nothing 'diese var ist, um die ursprüngliche CI zu speichern und nach dem Schließen und Typumwandlung wieder herzustellen
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Logging failures are swallowed, so an error during error handling never escapes to the
    ''' caller.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Error_Head As String = "Class clsCopyExcel, " & Caller & vbCrLf & e.ToString
            Call MyParent.WriteErrorM(Error_Head, e)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub New(ByVal DisposeEXCELApplication As Boolean)
        Try
            ThisThread = Thread.CurrentThread 'instanzieren des Threads, um den aktuellen Thread zu speichern
            OriginalCulture = ThisThread.CurrentCulture 'diese var ist, um die ursprüngliche CI zu speichern und nach dem Schließen und Typumwandlung wieder herzustellen

            disposed = False
            ' Excel calls run under en-US so numbers pass with a period as decimal separator;
            ' OriginalCulture is kept so CleanUp can put the user's culture back.
            ThisThread.CurrentCulture = New CultureInfo("en-US")
            ' True makes CleanUp close the workbook and quit Excel; False only drops the
            ' references and leaves Excel and its workbooks open for the user.
            ExcelBeenden = DisposeEXCELApplication 'beenden oder nicht?
        Catch ex As Exception
            WriteError("Sub New, DisposeEXCELApplication = " & DisposeEXCELApplication.ToString, ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent._Writer.Save_Message = "   --- error during EXCEL search" 'General
            HasEXCEL = False
        End Try
    End Sub

    Friend Sub FindExcel()
        Try
            HasEXCEL = False
            ThisThread.CurrentCulture = New CultureInfo("en-US") 'EXCEL mit dem US-Format starten
            EApp = New Excel.ApplicationClass 'EXCEL-App klassenweise zuweisen
            If Not (EApp Is Nothing) Then 'Könnte EXCEL außerhalb des Programms gestartet worden sein?
                EApp.Visible = False
                ExcelVersion = EApp.Version.Trim
                ' Val reads the leading number of the version string, so "14.0" gives 14; versions
                ' below 11 count as no usable Excel.
                Select Case Val(ExcelVersion.Trim)
                    Case Is < 11 : HasEXCEL = False
                    Case Else : HasEXCEL = True
                End Select
                ExcelVersionName = "MS EXCEL "
                ' Versions not listed here get an empty name, while HasEXCEL still depends only on
                ' the check above.
                Select Case Val(ExcelVersion.Trim)
                    Case 7 : ExcelVersionName &= "95"
                    Case 8 : ExcelVersionName &= "97"
                    Case 9 : ExcelVersionName &= "2000"
                    Case 10 : ExcelVersionName &= "2002"
                    Case 11 : ExcelVersionName &= "2003"
                    Case 12 : ExcelVersionName &= "2007"
                    Case 14 : ExcelVersionName &= "2010"
                    Case Else : ExcelVersionName = String.Empty
                End Select
            Else 'keine EXCEL-App gefunden
                HasEXCEL = False
            End If

        Catch ex As Exception
            MyParent._Writer.Save_Message = "   --- error during EXCEL search, no EXCEL application found" 'General
            HasEXCEL = False
            EApp = Nothing 'EXCEL wurde gar nich gestartet bisher, mission aborted
        End Try
    End Sub

    Friend Sub FileOpenEXCELApplication(ByVal LoadPath As String)
        Try
            MakeNewExcel() 'EXCEL-App, Workbook, Sheet instanzieren
            ' A blank path only starts or shows Excel without opening a file.
            If Not LoadPath.Trim = String.Empty Then
                EApp.Workbooks.Open(LoadPath)
            End If
        Catch ex As Exception
            WriteError("Sub OpenEXCELApplication, LoadPath = " & LoadPath, ex)
        End Try
    End Sub

    Private Sub MakeNewExcel()
        Try
            ' An instance set by an earlier call is reused rather than started again.
            If EApp Is Nothing Then
                EApp = New Excel.ApplicationClass() 'EXCEL-App klassenweise zuweisen
            End If
            If MyParent._Office_Applications.HasExcelOffice Then
                EApp.Visible = True
            Else
                EApp.Visible = False
            End If
        Catch ex As Exception
            WriteError("Sub MakeNewExcel", ex)
        End Try
    End Sub

    Friend Function CopyToExcel(ByRef eds As DataSet) As Integer
        Dim TotalRows As Integer = 0
        Try
            Dim ebr As String = String.Empty 'Range der Spalte
            Dim i1 As Integer = 0 'Hauptschleifenzähler
            Dim i2 As Integer 'SchleifenZähler für Spalten
            Dim Mxn As String 'MaxName für EXCEL Sheets
            Dim i4 As Integer 'Schleifenz. für rows
            Dim i5 As Integer = 0 'Schleifenz. für cells
            Dim j3 As Integer
            '
            ' THE EXCEL APP
            ExDataSet = eds
            System.Windows.Forms.Application.UseWaitCursor = True
            ' Nothing is written unless Office Excel is available; TotalRows stays 0 then.
            If MyParent._Office_Applications.HasExcelOffice Then
                Call MakeNewExcel()

                If EApp.Workbooks.Count < 1 Then
                    EApp.Workbooks.Add()
                End If
                wb = EApp.Workbooks.Item(1)


                ' Sheets are added until there is one per table; table i1 - 1 goes to sheet i1,
                ' and a table without rows leaves its sheet unnamed and empty.
                For i1 = 1 To ExDataSet.Tables.Count
                    If wb.Sheets.Count < i1 Then
                        wb.Sheets.Add()
                    End If
                Next

                For i1 = 1 To ExDataSet.Tables.Count 'DataSet-schleife Tabellenweise
                    ExTable2 = ExDataSet.Tables(i1 - 1) 'Tabelle laden
                    If ExTable2.Rows.Count > 0 Then
                        Mxn = MyParent._lang.CorrectChars(ExTable2.TableName)
                        sh = wb.Sheets.Item(i1)

                        sh.Visible = Excel.XlSheetVisibility.xlSheetVisible
                        sh.Activate()
                        sh.Name = Mxn
                        For i2 = 0 To ExTable2.Columns.Count - 1 'Spalten abarbeiten
                            ebr = (frmUVIS.GetCellString(i2) & "1").Trim 'Spaltenname finden und immer in der ersten Zeile einsetzen
                            ' Header names get the apostrophe prefix so Excel keeps them as text.
                            sh.Range(ebr).Value = "'" & ExTable2.Columns.Item(i2).ColumnName 'Spaltennamen eintragen
                        Next i2 'Hauptschleife Spalten durchgehen
                        For i4 = 0 To ExTable2.Rows.Count - 1 'Zeilen abarbeiten
                            ExRow = ExTable2.Rows(i4) 'Zeile lokalisieren
                            For i5 = 0 To ExTable2.Columns.Count - 1 'Schleife für Spaltenanzeige in der aktuellen Zeile
                                ebr = (frmUVIS.GetCellString(i5) & (i4 + 2).ToString(CI)).Trim
                                ' A DBNull cell is left empty; the conversions below would throw on it.
                                If ExRow(i5) Is System.DBNull.Value Then Continue For
                                ' Strings and Booleans are exclusive cases; the numeric types
                                ' below are tested separately, and a column of any other type is
                                ' not written.
                                If ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.String") Then 'Die erste Spalte als Text und linksgerichtet einbeziehen
                                    sh.Range(ebr).Value = "'" & ExRow(i5).ToString
                                ElseIf ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.Boolean") Then 'Boolean
                                    sh.Range(ebr).Value = CBool(ExRow(i5))
                                End If
                                If ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.Decimal") Then 'Decimal
                                    ' -999999 marks a missing value: the cell is left blank, but
                                    ' the number format is still applied.
                                    If CDbl(ExRow(i5)) <> -999999 Then sh.Range(ebr).Value = CDbl(ExRow(i5))
                                    If Not MyParent._Software.ValueColumns Is Nothing Then
                                        Dim iValue As Boolean = False
                                        ' Only columns listed in ValueColumns get the configured
                                        ' decimal format; other numeric columns keep Excel's
                                        ' default.
                                        For j3 = 0 To MyParent._Software.ValueColumns.GetUpperBound(0)
                                            If i5 = MyParent._Software.ValueColumns(j3) Then iValue = True
                                        Next
                                        If iValue Then sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(MyParent.Table_Digits)
                                    End If
                                End If
                                If ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.Double") Then 'Double
                                    If CDbl(ExRow(i5)) <> -999999 Then sh.Range(ebr).Value = CDbl(ExRow(i5))
                                    If Not MyParent._Software.ValueColumns Is Nothing Then
                                        Dim iValue As Boolean = False
                                        For j3 = 0 To MyParent._Software.ValueColumns.GetUpperBound(0)
                                            If i5 = MyParent._Software.ValueColumns(j3) Then iValue = True
                                        Next
                                        If iValue Then sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(MyParent.Table_Digits)
                                    End If
                                End If
                                If ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.Single") Then 'Single
                                    If CSng(ExRow(i5)) <> -999999 Then sh.Range(ebr).Value = CSng(ExRow(i5))
                                    If Not MyParent._Software.ValueColumns Is Nothing Then
                                        Dim iValue As Boolean = False
                                        For j3 = 0 To MyParent._Software.ValueColumns.GetUpperBound(0)
                                            If i5 = MyParent._Software.ValueColumns(j3) Then iValue = True
                                        Next
                                        If iValue Then sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(MyParent.Table_Digits)
                                    End If
                                End If
                                If ExTable2.Columns.Item(i5).DataType Is System.Type.GetType("System.Int32") Then 'Int32
                                    If CInt(ExRow(i5)) <> -999999 Then sh.Range(ebr).Value = CInt(ExRow(i5))
                                    sh.Range(ebr).NumberFormat = "0"
                                End If
                            Next i5 'Hauptschleife Spalten Durchgehen
                            ' The count covers rows of all tables together.
                            TotalRows += 1 'Hauptschleifenzähler
                        Next i4 'Hauptschleife Zeilen durchgehen
                    End If 'If ExTable2.Rows.Count > 0 then
                Next i1 'DataSet-schleife Tabellenweise
                '
                If wb.Worksheets.Count > 0 Then
                    For j3 = 1 To wb.Sheets.Count 'DataSet-schleife Tabellenweise
                        sh = wb.Worksheets.Item(j3)
                        sh.Columns.AutoFit()
                    Next
                End If
                Try
                    If Not Speicherort = String.Empty Then 'der User stellt ein File zur Verfügung, wo es gespeichert werden soll
                        ' An existing file at the target path is handed to MoveFile before SaveAs
                        ' writes to that path.
                        If File.Exists(Speicherort) Then 'Datei schon vorhanden?
                            MyParent.MoveFile(Speicherort) 'Das alte versehen mit dem Datum/Uhrzeit und weg mit dem
                        End If
                        wb.SaveAs(Speicherort)
                    End If
                Catch ex As Exception
                    WriteError("Sub CopyToEXCEL, Exception 1, eds.DataSetName = " & eds.DataSetName, ex)
                End Try
            End If
            '
            ' END OF EXCEL APP
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent.ToolStripProgressBar1.Visible = False
            Return TotalRows
        Catch ex As Exception
            WriteError("Sub CopyToEXCEL, Exception 2, eds.DataSetName = " & eds.DataSetName, ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            Return 0
        End Try
    End Function

    Private Function GetLastExcelRow(ByRef s As Excel.Worksheet) As Integer
        Dim ACellValue As String
        Dim BCellValue As String
        Dim DCellValue As String
        Dim RowPos As Integer = -99
        Dim AName As String = String.Empty
        Dim BName As String = String.Empty
        Dim DName As String = String.Empty

        ACellValue = String.Empty
        BCellValue = String.Empty
        DCellValue = String.Empty

        If s Is Nothing Then Return RowPos
        Dim FB As Integer
        Try
            ' Column A is scanned from row 2 until three cells in a row are empty, and the row
            ' after the first of them is returned. With data in A2..A10, FB = 11 finds A11..A13
            ' empty and the result is 12. A single blank row inside the data does not end the
            ' scan. The result is -99 when s is Nothing, when no such gap exists up to row 55000,
            ' or when a call throws.
            For FB = 2 To 55000
                AName = ("A" & FB.ToString(CI).Trim).Trim
                BName = ("A" & (FB + 1).ToString(CI).Trim).Trim
                DName = ("A" & (FB + 2).ToString(CI).Trim).Trim
                ACellValue = CStr(s.Range(AName).Value)
                BCellValue = CStr(s.Range(BName).Value)
                DCellValue = CStr(s.Range(DName).Value)
                ' Each cell is read through CStr, and VB string comparison treats Nothing and
                ' String.Empty as equal, so a never-filled cell counts as empty here.
                If ACellValue = String.Empty And BCellValue = String.Empty And DCellValue = String.Empty Then
                    RowPos = FB + 1
                    Exit For
                End If
            Next FB
        Catch ex As Exception
            WriteError("Function GetLastExcelRow", ex)
        End Try
        ACellValue = Nothing
        BCellValue = Nothing
        DCellValue = Nothing
        AName = Nothing
        BName = Nothing
        DName = Nothing
        Return RowPos
    End Function

    Private Sub WriteHeaderText(ByRef s As Excel.Worksheet)
        If s Is Nothing Then Exit Sub
        Dim j As Integer = 0
        Try
            Dim Spaltennamen() As String = MyParent._Quariria_DB_Manager.GetLanguage(MyParent._Software.Sprache)
            Dim ebr As String = String.Empty
            For i As Integer = 0 To dgv.Columns.Count - 1
                ' The header follows the same column rule as the data copy: the column named
                ' "deleted" and grid columns 12 and 13 are skipped, and later ones move two
                ' columns left. The header text is taken from the language array by grid index i,
                ' not by Excel index j.
                If Not dgv.Columns.Item(i).Name = "deleted" Then
                    If Not i = 12 And Not i = 13 Then
                        j = i
                        If i > 13 Then j = j - 2
                        ebr = (frmUVIS.GetCellString(j) & "1").Trim 'Spaltenname einsetzen
                        s.Range(ebr).Value = Spaltennamen(i)
                        Try
                            s.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next i
        Catch ex As Exception
            WriteError("Sub WriteHeaderText", ex)
        End Try
    End Sub

    Friend Function CopyGridToEXCEL(ByVal Pfad As String, ByVal Append As Boolean) As Integer 'von einem DataGrid in eine EXCEL-Datei kopieren und die Datei als xls/xlsx speichern
        Dim EVersion As String = String.Empty 'EXCEL-Version der verwendeten Instanz
        Dim StartName As String = String.Empty 'Name des ersten Arbeitsblatts
        Dim ExcelTabNames() As String = Nothing 'TableNamen
        Dim coll As Integer = 0 'Anzahl der übertragenen Zeilen
        Dim MaxName As String = String.Empty 'Tabellenname
        Dim drv As DataGridViewRow = Nothing
        Dim STableName As String = String.Empty 'Tabellenname
        Dim ste As Integer = 0 'Stepp-Inkrement
        Dim spte As Integer = 0 'Startposition
        Dim epte As Integer = 0 'Endposition
        Dim [Continue] As Boolean = True
        Dim Save_As_New_File As Boolean = False
        Dim kClose As Boolean = True
        Dim kVisible As Boolean = True
        Dim iWorkbook As Integer = 0
        Dim Korrektur As Integer = 1
        Dim Liste() As Process
        ' -99 from GetFirstTrue ends the export before Excel is touched.
        Dim iStart As Integer = My.Forms.frmUVIS.GetFirstTrue(IstInverse, dgv)
        If iStart = -99 Then Return 0

        ' OriginalCulture is put back before the early return below and after the copy; the Catch
        ' path does not restore it.
        ThisThread.CurrentCulture = New CultureInfo("en-US")

        Try
            Try
                Dim i As Integer
                Dim EName As String = String.Empty
                'START THE EXCEL APPLICATION 

                'IS A EXCELAPP RUNNING? check first all Excel instance
                System.Windows.Forms.Application.UseWaitCursor = True
                Liste = Process.GetProcessesByName("Excel")
                Dim Ubound As Integer = Liste.GetUpperBound(0)
                If Ubound > -1 Then
                    If Append Then
                        For i = 0 To Ubound
                            ProcessID = Liste(i).Id 'ExcelProzeß-ID fixieren
                            If Not ProcessID <= 0 Then
                                ' GetActiveObject looks up the running Excel by its ProgID, not by
                                ' ProcessID; ProcessID only decides whether the lookup is
                                ' attempted for this process entry.
                                EApp = Marshal.GetActiveObject("Excel.Application")
                                If Not EApp.Workbooks.Count <= 0 Then 'Any Workbook open 
                                    ' The array is sized Count + 1 so it can be indexed 1..Count
                                    ' like the Workbooks collection; element 0 stays unused.
                                    Dim BookCount(EApp.Workbooks.Count) As Integer
                                    BookCount.Initialize()
                                    Dim Number As Integer = 0
                                    For iWorkbook = 1 To EApp.Workbooks.Count
                                        wb = EApp.Workbooks.Item(iWorkbook)
                                        If wb.Sheets.Count > 0 Then
                                            sh = wb.Sheets.Item(1)
                                            EName = "A1"
                                            Dim HeaderName2 As String = String.Empty
                                            If sh.Range(EName).Value Is Nothing Then
                                                HeaderName2 = "x"
                                            Else
                                                HeaderName2 = sh.Range(EName).Value.ToString
                                            End If
                                            ' An open workbook counts as a target when A1 of its
                                            ' first sheet matches the first grid column's Name or
                                            ' HeaderText. That is the header WriteHeaderText puts
                                            ' on a fresh export.
                                            If HeaderName2 = dgv.Columns(0).Name Or HeaderName2 = dgv.Columns(0).HeaderText Then
                                                BookCount(iWorkbook) = 1
                                                Number = Number + BookCount(iWorkbook)
                                            End If
                                        End If
                                    Next iWorkbook
                                    ' A running Excel is reused only when exactly one open
                                    ' workbook matches; zero or several matches leave [Continue]
                                    ' True, and a new instance is started after the message.
                                    If Number < 1 Then
                                        Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen3") 'Meldung "keine gültige(n) Workbook(s) gefunden ... neue instanz werden," geöffnet
                                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        [Continue] = True
                                    ElseIf Number = 1 Then
                                        For iWorkbook = 1 To EApp.Workbooks.Count
                                            If BookCount(iWorkbook) = 1 Then [Continue] = False
                                        Next iWorkbook
                                    Else
                                        Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen4") 'Meldung "mehrere gültige Workbooks gefunden ... neue instanz wird geöffnet"
                                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        [Continue] = True
                                    End If
                                    If BookCount(1) = 1 Then 'Erstes Arbeitsblatt anwerfen, WorkBook erfolgreich.

                                    End If
                                Else
                                    [Continue] = True 'no Workbook running anymore...
                                End If
                            End If
                            If [Continue] = False Then Exit For
                        Next
                    Else
                        [Continue] = True
                    End If
                Else
                    [Continue] = True 'no excel application running anymore...
                End If

                ' When [Continue] is set, a new instance is started and a path is needed. A
                ' Nothing or one-character path opens the save dialog, and an empty result means
                ' the user cancelled, so the function returns 0. A path that does not exist yet
                ' turns Append off, so a new workbook is built instead.
                If [Continue] Then
                    EApp = New Excel.ApplicationClass
                    kClose = True 'Instanz erfolgreich erstellt
                    If Pfad Is Nothing Then 'testen, ob eine Datei ausgewählt worden ist 
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen4") 'Meldung "Keine gültige EXCEL-Datei wurde ausgewählt, bitte eine auswählen.
                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Pfad = GetPath()
                    ElseIf Pfad.Trim.Length < 2 Then
                        Pfad = GetPath()
                    End If
                    If Pfad = String.Empty Then
                        Return 0
                    Else
                        If Not File.Exists(Pfad) Then Append = False 'Schon vorhanden oder nicht
                    End If
                Else
                    ' In a reused instance the workbook already has rows, so the export always
                    ' appends to it.
                    kClose = False 'EXCEL-Instanz angezeigt (vorhanden)
                    Append = True
                End If

                EVersion = EApp.Version.Trim
                EApp.Visible = False 'das eigentliche Programm nicht sichtbar machen 
                ' A single "*" marks "no existing sheet names"; CopyGridToExcelSorted checks
                ' element 0 for it before reading the array.
                ExcelTabNames = New String(0) {}
                ExcelTabNames.Initialize()
                ExcelTabNames(0) = "*"

                If Append Then 'Write to existing File

                    If kClose Then 'EXCEL-Instanz neue
                        wb = EApp.Workbooks.Open(Pfad) 'Workbook, also die Datei öffnen
                        If wb.Sheets.Count > 0 Then
                            ' The sheet names are kept in workbook order, so CopyGridToExcelSorted
                            ' can map the name at index J to Worksheets.Item(J + 1).
                            ReDim ExcelTabNames(wb.Sheets.Count - 1)
                            ExcelTabNames.Initialize()
                            For i = 1 To wb.Sheets.Count
                                sh = wb.Sheets.Item(i)
                                ExcelTabNames(i - 1) = sh.Name
                            Next i
                        End If
                        ' This stops the .xls to .xlsx rename below, so an opened file is saved
                        ' back under its own name.
                        Save_As_New_File = True
                    Else 'EXCEL-Instanz alte verwenden
                        If EApp.Workbooks.Count < 1 Then
                            EApp.Workbooks.Add()
                            kVisible = False
                        End If
                        wb = EApp.Workbooks.Item(1)
                    End If
                    If EApp.Workbooks.Count = 0 Then
                        EApp.Workbooks.Add()
                        kVisible = False
                    End If

                    If wb.Sheets.Count = 0 Then
                        wb.Sheets.Add()
                    End If
                    sh = wb.Sheets.Item(1) 'Arbeitsblatt laden

                    ' The append position comes from the first sheet's column A; see
                    ' GetLastExcelRow for how the row is found and for the -99 result.
                    Korrektur = GetLastExcelRow(sh) 'letzte Zeile feststellen
                    If Korrektur > 55000 Then
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "Greater55000")
                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        System.Windows.Forms.Application.UseWaitCursor = False
                        MyParent.ToolStripProgressBar1.Visible = False
                        ThisThread.CurrentCulture = OriginalCulture
                        Return 0
                    End If

                Else 'The File should be new
                    If kClose Then 'EXCEL-Instanz neue
                        EApp.Workbooks.Add()
                        wb = EApp.Workbooks.Item(1)
                    Else 'EXCEL-Instanz alte verwenden
                        If EApp.Workbooks.Count < 1 Then
                            EApp.Workbooks.Add()
                        End If
                        wb = EApp.Workbooks.Item(1)
                    End If

                    SheetNo = wb.Sheets.Count
                    ' Sheets are deleted from the highest index down so the lower indexes stay
                    ' valid; DisplayAlerts is off during the loop so Excel does not ask to confirm
                    ' each deletion.
                    If SheetNo > 1 Then
                        EApp.DisplayAlerts = False
                        For i = SheetNo To 1 Step -1
                            sh = wb.Sheets.Item(i)
                            sh.Visible = Excel.XlSheetVisibility.xlSheetVisible
                            sh.Activate()
                            If i > 1 Then
                                sh.Delete()
                            End If
                        Next i
                        EApp.DisplayAlerts = True
                    End If

                    sh = wb.Sheets.Item(1) 'Arbeitsblatt laden
                    Call WriteHeaderText(sh)

                    drv = dgv.Rows(iStart)
                    'Sortierprozeß-Auswertung
                    If SortierSpalte(0) < 0 Then 'a negative SortColumn can not be
                        MaxName = MyParent.CheckTabname(My.Forms.frmUVIS.Get_Date_String)
                    Else
                        ' The first sheet is named after the sort-column values of the first
                        ' exported row, joined with "_"; for example, values A and B give "A_B".
                        For i = 0 To 2
                            If SortierSpalte(i) > -1 Then
                                STableName = MyParent.CheckTabname(drv.Cells(SortierSpalte(i)).Value.ToString)
                                If MaxName = String.Empty Then
                                    MaxName = MaxName & STableName
                                Else
                                    MaxName = MaxName & "_" & STableName
                                End If
                            End If
                        Next i
                    End If
                    If MaxName = String.Empty Then MaxName = Format(DateTime.Now, "yyyy-MM-dd")
                    MaxName = MyParent._lang.CorrectChars(MaxName)
                    ' Excel limits sheet names to 31 characters.
                    If MaxName.Length > 31 Then MaxName = MaxName.Substring(0, 31)
                    sh.Name = MaxName

                    StartName = MaxName
                    ' Row 1 holds the header, so new data starts in row 2.
                    Korrektur = 2
                End If

                If kClose Then 'EXCEL-Instanz neue:
                    ' Val("12.0") is 12, so Excel 2007 and later turn a new "name.xls" into
                    ' "name.xlsx".
                    If Val(EVersion) > 11.9 Then
                        If Not Save_As_New_File Then 'Save_As_New_File is True, if Pfad exist
                            If Pfad.Length > 4 Then
                                If Pfad.Substring(Pfad.Length - 4) = ".xls" Then
                                    Pfad = Pfad & "x"
                                End If
                            End If
                        End If
                    End If
                End If

                ' In reverse order the grid is walked from the bottom row up, so the newest-first
                ' grid is written oldest-first or the other way round.
                If IstInverse Then
                    'Reversed. Bottom row first
                    ste = -1 'rückwärts durch das Datagrid
                    spte = dgv.Rows.Count() - 1 'letzte Zeile des Datagrids
                    epte = 0 'erste Zeile des Datagrids
                Else
                    'startet mit Zeile am Anfang der Tabelle
                    ste = 1 'vorwärts durch das Datagrid
                    spte = 0 'erste Zeile des Datagrids
                    epte = dgv.Rows.Count() - 1 'letzte Zeile des Datagrids
                End If

                MyParent.ToolStripProgressBar1.Minimum = 0
                MyParent.ToolStripProgressBar1.Maximum = dgv.Rows.Count
                MyParent.ToolStripProgressBar1.Value = 0
                MyParent.ToolStripProgressBar1.Visible = True
                MyParent.StatusStrip1.Refresh()

                ' The unsorted copy writes everything to the first sheet starting at Korrektur;
                ' the sorted copy picks a sheet per row by its sort-column values.
                If SortierSpalte(0) < 0 Then
                    coll = CopyGridToExcelNoSort(Korrektur, spte, epte, ste)
                    If Not kClose Then 'EXCEL-Instanz alte verwenden
                        If kVisible Then wb.Save()
                    Else
                        If Not Pfad = String.Empty Then
                            wb.SaveAs(Pfad)
                        End If
                    End If
                Else 'Sorted By something
                    coll = CopyGridToExcelSorted(ExcelTabNames, StartName, spte, epte, ste)
                    If kClose Then 'EXCEL-Instanz neue
                        If Not Pfad = String.Empty Then
                            wb.SaveAs(Pfad)
                        End If
                    Else 'EXCEL-Instanz alte verwenden
                        If kVisible Then
                            wb.Save()
                        Else
                            If Not Pfad = String.Empty Then
                                wb.SaveAs(Pfad)
                            End If
                        End If
                    End If
                End If

                Try
                    System.Windows.Forms.Application.UseWaitCursor = False
                    MyParent.ToolStripProgressBar1.Visible = False
                    ThisThread.CurrentCulture = OriginalCulture
                    If Not EApp Is Nothing Then EApp.Visible = True
                Catch ex As Exception
                End Try
            Catch ex As Exception
                WriteError("Function CopyGridToEXCEL, part B", ex)
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent.ToolStripProgressBar1.Visible = False
                MyParent._Software.IsBusy = False
                Return 0
            End Try
            Return coll 'z-zähler
        Finally
            MyParent.StatusStrip1.Refresh()
            Liste = Nothing
            ExcelTabNames = Nothing
            Erase Liste
            Erase ExcelTabNames
            If Not drv Is Nothing Then
                drv = Nothing
            End If
        End Try
    End Function

    Private Function GetPath() As String
        Try
            Dim SaveDialogTitleEXCEL As String = MyParent._lang.GetLangVal("frmOnline", "FileDialog EXCEL") 'Save File dialog title EXCEL
            Dim SaveDialogFilterEXCEL As String = MyParent._lang.GetLangVal("frmOnline", "FileDialog EXCELFilter")  'Save File Filter für EXCEL
            Dim tString As String = My.Forms.frmUVIS.GetEXCELExtension()
            Dim mIndex As Integer = 1
            If LCase(tString).IndexOf("xlsx") > -1 Then mIndex = 2
            Dim FilePath As frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(SaveDialogTitleEXCEL, SaveDialogFilterEXCEL, tString, MyParent.Export_Data_Path, "", mIndex, True)
            If FilePath.Result = System.Windows.Forms.DialogResult.OK Then
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = FilePath.Path
                Return FilePath.Path
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            WriteError("Function GetPath", ex)
            Return String.Empty
        End Try
    End Function

    Private Function CopyGridToExcelNoSort(ByVal Start As Integer, ByVal sta As Integer, ByVal ende As Integer, ByVal ste As Integer) As Integer 'von einem DataGrid in eine EXCEL-Datei kopieren, unsortiert
        Dim ebr As String = String.Empty 'Range einer Zelle in Excel
        Dim coll As Integer = 0 'z-zähler für die Anzahl der Datenzeilen, die nicht ausgewählt waren
        Dim jj As Integer = 0 'Zielspalte
        Dim i5 As Integer = 0 'Datenzeile der Abgreifung daraus
        Try
            Dim I As Integer
            Dim J As Integer
            Dim m As Integer
            Try
                For I = sta To ende Step ste
                    ' Column 13 holds the export flag, and only flagged rows are written.
                    If CBool(dgv.Rows(I).Cells(13).Value) Then 'nur Übertragen, wenn die Flagge des markierten Elements TRUE
                        ' Unflagged rows are counted in coll and subtracted, so in forward order
                        ' the flagged rows land on consecutive sheet rows. With row 1 unflagged,
                        ' grid row 0 goes to i5 = 0 and grid row 2 to i5 = 2 - 1 = 1.
                        If IstInverse Then
                            i5 = sta - I - coll 'reversed excerpt
                        Else
                            i5 = I - coll
                        End If
                        ebr = "A" & (i5 + Start).ToString(CI) 'EXCEL-Zelle lokalisieren, die erste Spalte ist immer die A-Spalte im Datengrid , zuständigkeitshalber: Datum als Index spielt keine Rolle
                        If dgv.Rows(I).Cells(0).Value Is DBNull.Value Then
                            sh.Range(ebr).Value = "' "
                        Else
                            sh.Range(ebr).Value = "'" & dgv.Rows(I).Cells(0).Value.ToString
                        End If
                        Try 'die Werte sind in der linken Zellenhälfte standardmäßig ausgerichtet
                            sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                        Catch ex As Exception
                        End Try
                        sh.Range(ebr).NumberFormat = "@"

                        For J = 1 To dgv.Columns.Count - 1 'ab der ersten Spalte ist es gemeint
                            If dgv.Columns(J).Visible Then
                                ' Grid columns 12 and 13 are not exported: 12 carries the row's
                                ' decimal digits for column 6 and 13 is the export flag. Columns
                                ' after 13 move two Excel columns left, so column 14 becomes Excel
                                ' index 12 and no gap is left.
                                If Not J = 12 And Not J = 13 Then
                                    jj = J
                                    If J > 13 Then jj = jj - 2
                                    ebr = frmUVIS.GetCellString(jj) & (i5 + Start).ToString(CI) 'EXCEL-Zelle lokalisieren, alle Spalten ab der zweiten auswerten
                                    ebr = ebr.Trim
                                    ' These columns are stored as text with a leading apostrophe,
                                    ' which Excel hides; this keeps values such as sample numbers
                                    ' from being turned into numbers or dates.
                                    If J = 1 Or J = 2 Or J = 7 Or J = 10 Or J = 11 Then 'Falls die Spalte "Probe #" oder "Analyse Modus" ist, Format Ursprung...
                                        If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then
                                            sh.Range(ebr).Value = "' "
                                        Else
                                            sh.Range(ebr).Value = "'" & dgv.Rows(I).Cells(J).Value.ToString
                                        End If
                                    ElseIf J = 6 Or J = 20 Then
                                        If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then GoTo skip
                                        sh.Range(ebr).Value = CDbl(dgv.Rows(I).Cells(J).Value)
                                    Else 'alle anderen Tspalten sind als Text der linken Zellenhälfte ausgerichtet, s.o.
                                        If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then
                                            sh.Range(ebr).Value = "' "
                                        Else
                                            sh.Range(ebr).Value = "'" & dgv.Rows(I).Cells(J).Value.ToString
                                        End If
                                        If J = 3 And MyParent.Is_New_Date Then sh.Range(ebr).NumberFormat = "yyyy-MM-dd"
                                    End If
skip:
                                    Try 'die Werte sind in der linken Zellenhälfte standardmäßig ausgerichtet
                                        sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                                    Catch ex As Exception
                                    End Try

                                    If J = 6 Then 'hier ein Format einsetzen wie im DataGrid und nur in der Value-Spalte damit die daten nicht in Wissenschaftlichem Format
                                        ' The number format follows the row's own digit count from
                                        ' column 12, so each value shows with the precision used
                                        ' in the grid instead of in scientific notation.
                                        sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(CType(dgv.Rows(I).Cells(12).Value, Integer))
                                    End If
                                    If J = 20 Then 'hier ein Format einsetzen wie im DataGrid und nur in der Value-Spalte damit die daten nicht in Wissenschaftlichem Format
                                        sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(3)
                                    End If
                                End If
                            End If
                        Next J
                        Try  'die Werte sind in der linken Zellenhälfte standardmäßig ausgerichtet
                            sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                        Catch ex As Exception
                        End Try

                        If IstInverse Then
                            MyParent.ToolStripProgressBar1.Value = dgv.Rows.Count - I
                        Else
                            MyParent.ToolStripProgressBar1.Value = I
                        End If
                        MyParent.StatusStrip1.Refresh()
                        m = m + 1 '
                    Else
                        coll = coll + 1
                    End If
                Next I

            Catch ex As Exception
                WriteError("Function CopyGridToExcelNoSort, part A, k = " & i5.ToString(CI), ex)
            End Try

            If wb.Worksheets.Count > 0 Then
                For J = 1 To wb.Sheets.Count
                    sh = wb.Worksheets.Item(J)
                    sh.Columns.AutoFit()
                Next
            End If

            Return m

        Catch ex As Exception
            WriteError("Function CopyGridToExcelNoSort", ex)
            Return 0
        Finally
            coll = Nothing
            jj = Nothing
            i5 = Nothing
            ebr = String.Empty
            ebr = Nothing
        End Try
    End Function

    Private Function CopyGridToExcelSorted(ByRef ExcelTabNames() As String, ByVal StartName As String, ByVal sta As Integer, ByVal ende As Integer, ByVal ste As Integer) As Integer 'von einem DataGrid in eine EXCEL-Datei kopieren, sortiert nach Arbeitsblättern
        Dim ebr As String = String.Empty 'Range einer Zelle in Excel
        Dim sv As Integer = -99 'Arrayindex des Datagrids
        Dim jj As Integer = 0 'Zielspaltenzeiger
        Dim ZeilenAbzug() As Integer = Nothing
        Dim ZeilenZaehler() As Integer = Nothing
        Dim m As Integer = 0

        Try
            Dim I As Integer 'Array_Index des Datagrids
            Dim J As Integer
            Dim l As String 'Test String für die Tabellenblattnamen

            Try
                ReDim ZeilenZaehler(0)
                ReDim ZeilenAbzug(0)
                ZeilenZaehler(0) = 1 'set korrektur value, in the sheet it starts with 1 into the first Row
                ZeilenAbzug(0) = 0 'set Counter of Row kompletly
                ' The ComboBox item list serves as an ordered list of sheet names. An entry's
                ' position (one-based, as sv) indexes the parallel arrays ZeilenZaehler (last row written
                ' on that sheet) and ZeilenAbzug (count subtracted from it).
                Using ct As ComboBox = New ComboBox() 'Erstellen einer Pseudoliste
                    Dim ABox As ComboBox.ObjectCollection = New ComboBox.ObjectCollection(ct)

                    ' StartName is the first sheet, already named and given its header by
                    ' CopyGridToEXCEL, so it takes slot 0 with row counter 1; its first data row
                    ' is 2.
                    If Not StartName = String.Empty Then
                        ABox.Add(StartName)
                        ReDim Preserve ZeilenZaehler(ABox.Count - 1)
                        ZeilenZaehler(ABox.Count - 1) = 1
                        ReDim Preserve ZeilenAbzug(ABox.Count - 1)
                        ZeilenAbzug(ABox.Count - 1) = 0
                    End If

                    If Not ExcelTabNames(0) = "*" Then 'if Worksheets exist
                        For J = 0 To ExcelTabNames.GetUpperBound(0) 'add the AName To the KeyName
                            ABox.Add(ExcelTabNames(J))
                            ReDim Preserve ZeilenZaehler(ABox.Count - 1)
                            sh = wb.Worksheets.Item(J + 1)
                            ' An existing sheet's counter starts at GetLastExcelRow, so appended
                            ' data begins one row below that value; with data in A2..A10 that is
                            ' 12, and the first write goes to row 13.
                            ZeilenZaehler(ABox.Count - 1) = GetLastExcelRow(sh)
                            ReDim Preserve ZeilenAbzug(ABox.Count - 1)
                            ZeilenAbzug(ABox.Count - 1) = 0
                        Next J
                    End If


                    For I = sta To ende Step ste
                        'Beginn der Kopierprozedur. Von Spalte 0 ursprünglich angefangen mit DatumsWert zur Festlegung der Sheets
                        If CBool(dgv.Rows(I).Cells(13).Value) Then 'nur Übertragen, wenn die Flagge des markierten Elements TRUE
                            l = String.Empty 'setzen des Existenzteststrings zurück
                            ' The sheet name for this row is built like the first sheet's name in
                            ' CopyGridToEXCEL: up to three sort-column values joined with "_" and
                            ' then passed through CheckTabname and CorrectChars.
                            For J = 0 To 2
                                If SortierSpalte(J) > -1 Then
                                    If l = String.Empty Then
                                        l = dgv.Rows(I).Cells(SortierSpalte(J)).Value.ToString
                                    Else
                                        l = l & "_" & dgv.Rows(I).Cells(SortierSpalte(J)).Value.ToString
                                    End If
                                End If
                            Next J
                            l = MyParent._lang.CorrectChars(MyParent.CheckTabname(l))
                            sv = My.Forms.frmUVIS.GetBoxContent(ABox, l)
                            ' sv is used as a one-based position: after Add it is ABox.Count, and
                            ' ZeilenZaehler and ZeilenAbzug are read at sv - 1.
                            If sv < 0 Then ' d.h das Worksheet existiert nicht und muss konstruiert werden
                                ABox.Add(l) 'hinzufügen des Blattstrings, der erst jetzt laut TabNamen in der EXCELDatei sein muss 
                                sv = ABox.Count 'Länge der permanent geupdateten Liste und gleichzeitig die Zeile der DataGrid-Tabellenzeile
                                ReDim Preserve ZeilenZaehler(ABox.Count - 1)
                                ZeilenZaehler(ABox.Count - 1) = 1
                                ReDim Preserve ZeilenAbzug(ABox.Count - 1)
                                ZeilenAbzug(ABox.Count - 1) = 0
                                ' A newly added sheet gets the header row before it is renamed;
                                ' the new name is l, the same string used as its key in ABox.
                                If ABox.Count = 1 Then
                                    ' das erste zur Verfügung stehende Arbeitsblatt anwärmen
                                    sh = wb.Sheets.Item(l)
                                Else
                                    'neues Arbeitsblat erstellen
                                    sh = wb.Sheets.Add()
                                    Call WriteHeaderText(sh)
                                    sh.Name = l
                                End If
                            Else
                                sh = wb.Sheets.Item(l)
                            End If

                            'Bestimmung der Zell-/Zeilennummer für  das laufbarzu beschreibende Arbeitsblatt
                            ZeilenZaehler(sv - 1) = ZeilenZaehler(sv - 1) + 1
                            ' The counter is raised before the write, so each sheet's first data
                            ' row is one past its starting value.
                            If ZeilenZaehler(sv - 1) = 0 Then ZeilenZaehler(sv - 1) = GetLastExcelRow(sh) - 1
                            ebr = "A" & (ZeilenZaehler(sv - 1) - ZeilenAbzug(sv - 1)).ToString(CI)

                            If dgv.Rows(I).Cells(0).Value Is DBNull.Value Then
                                sh.Range(ebr).Value = "' "
                            Else
                                sh.Range(ebr).Value = "'" & dgv.Rows(I).Cells(0).Value.ToString
                            End If
                            Try 'die Werte sind in der linken Zellenhälfte standardmäßig ausgerichtet
                                sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                            Catch ex As Exception
                            End Try

                            '-----max schleife für die weitere Einsetzwerte
                            For J = 1 To dgv.Columns.Count - 1 'ab der ersten Spalte ist es gemeint
                                If dgv.Columns(J).Visible Then
                                    If Not J = 12 And Not J = 13 Then
                                        jj = J
                                        If J > 13 Then jj = jj - 2
                                        ebr = frmUVIS.GetCellString(jj) & (ZeilenZaehler(sv - 1) - ZeilenAbzug(sv - 1)).ToString(CI)
                                        ebr = ebr.Trim
                                        If J = 1 Or J = 2 Or J = 7 Or J = 10 Or J = 11 Then 'Falls die Spalte "Probe #" oder "analyse Modus" ist, Format Ursprung...
                                            If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then
                                                sh.Range(ebr).Value = "' "
                                            Else
                                                sh.Range(ebr).Value = "'" & dgv.Rows(I).Cells(J).Value.ToString
                                            End If
                                        ElseIf J = 6 Or J = 20 Then
                                            If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then GoTo skip
                                            sh.Range(ebr).Value = CDbl(dgv.Rows(I).Cells(J).Value)
                                        Else
                                            If dgv.Rows(I).Cells(J).Value Is DBNull.Value Then
                                                ' Unlike the unsorted export, these cells get no
                                                ' apostrophe, so Excel parses numbers and dates in
                                                ' them.
                                                sh.Range(ebr).Value = String.Empty
                                            Else
                                                sh.Range(ebr).Value = dgv.Rows(I).Cells(J).Value.ToString
                                            End If
                                            If J = 3 And MyParent.Is_New_Date Then sh.Range(ebr).NumberFormat = "yyyy-MM-dd"

                                        End If
skip:
                                        Try
                                            sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                                        Catch ex As Exception
                                        End Try
                                        If J = 6 Then sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(CType(dgv.Rows(I).Cells(12).Value, Integer))
                                        If J = 20 Then sh.Range(ebr).NumberFormat = frmUVIS.GetDecimalFormat(3)
                                    End If
                                End If
                            Next J
                            Try  'die Werte sind in der linken Zellenhälfte standardmäßig ausgerichtet
                                sh.Range(ebr).HorizontalAlignment = Excel.Constants.xlLeft
                            Catch ex As Exception
                                WriteError("Sub SaveEXCEL, part eee", ex)
                            End Try
                            '-----max schleife

                            m = m + 1
                        End If
                        If IstInverse Then
                            MyParent.ToolStripProgressBar1.Value = dgv.Rows.Count - I
                        Else
                            MyParent.ToolStripProgressBar1.Value = I
                        End If
                        MyParent.StatusStrip1.Refresh()
                    Next I 'max Schleife

                    EApp.Visible = True 'das eigentliche Programm sichtbar machen    
                    If wb.Worksheets.Count > 0 Then
                        For J = 1 To wb.Sheets.Count
                            sh = wb.Worksheets.Item(J)
                            sh.Columns.AutoFit()
                        Next
                    End If
                End Using
                Return m

            Catch ex As Exception
                WriteError("Function CopyGridToExcelSorted", ex)
            End Try
        Finally
            ZeilenAbzug = Nothing
            ZeilenZaehler = Nothing
            Erase ZeilenAbzug
            Erase ZeilenZaehler
            jj = Nothing
            ebr = String.Empty
            ebr = Nothing
            sv = Nothing
        End Try
        Return 0
    End Function

    Friend Function CopyGridToRallavik(ByVal SavePath As String, ByVal IsNewRallavik As Boolean) As Boolean 'von einem DataGrid in die Statistikmappe kopieren
        Try
            Dim Liste() As Process = Nothing
            Dim i_ As Integer
            'I'll let TRUE the bBefehl only if no running EXCELAPP was recognized 
            'and no file can be opened to execute the writing
            Dim bBefehl As Boolean = True 'Tells whether to choose to create a new EXCELAPP or to use an existing 
            System.Windows.Forms.Application.UseWaitCursor = True

            If Not IsNewRallavik Then
                Liste = Process.GetProcessesByName("Excel")
                Dim Upper_Liste As Integer = Liste.GetUpperBound(0)
                If Upper_Liste > -1 Then
                    For i_ = 0 To Upper_Liste
                        ProcessID = Liste(i_).Id 'ExcelProzeß-ID fixieren
                        If Not ProcessID <= 0 Then
                            EApp = Marshal.GetActiveObject("Excel.Application")
                            If Not EApp.Workbooks.Count <= 0 Then
                                Dim BookCount(EApp.Workbooks.Count) As Integer
                                BookCount.Initialize()
                                Dim Number As Integer = 0
                                Dim i As Integer
                                For i = 1 To EApp.Workbooks.Count
                                    wb = EApp.Workbooks.Item(i)
                                    If wb.Sheets.Count > 0 Then
                                        sh = wb.Sheets.Item(1)
                                        Dim ZellenName As String = "A9"
                                        Dim HeaderName2 As String = String.Empty
                                        If sh.Range(ZellenName).Value Is Nothing Then
                                            HeaderName2 = "x"
                                        Else
                                            HeaderName2 = sh.Range(ZellenName).Value.ToString
                                        End If
                                        ' The statistics workbook is recognised by a first sheet
                                        ' named "ANALYSE" with "MOYENNE" in A9. Exactly one such
                                        ' open workbook is needed to reuse the running Excel;
                                        ' otherwise SavePath is opened in a new instance.
                                        If HeaderName2 = "MOYENNE" And sh.Name = "ANALYSE" Then
                                            BookCount(i) = 1
                                            Number = Number + BookCount(i)
                                        End If
                                    End If

                                Next i
                                If Number < 1 Then
                                    Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen3") 'Meldung "keine gültige(n) Workbook(s) gefunden ... neue instanz wird geöffnet
                                    MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    bBefehl = True
                                ElseIf Number = 1 Then
                                    For i = 1 To EApp.Workbooks.Count
                                        If BookCount(i) = 1 Then bBefehl = False
                                    Next i
                                Else
                                    Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen4") 'Meldung "mehrere gültige Workbooks gefunden ... neue instanz wird geöffnet
                                    MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    bBefehl = True
                                End If
                            Else
                                bBefehl = True 'no Workbook running...
                            End If
                        End If
                        If bBefehl = False Then Exit For
                    Next
                Else
                    bBefehl = True 'no excel application running anymore...
                End If
            Else
                ' A new annual workbook is always opened from SavePath in a fresh instance,
                ' because its date column has to be written first.
                bBefehl = True 'Rallavik for all year
            End If

            If bBefehl Then
                EApp = New Excel.ApplicationClass 'EXCEL-App klassenweise zuweisen
                wb = EApp.Workbooks.Open(SavePath)
                sh = wb.Sheets.Item(1)
            End If

            EApp.Visible = False 'EXCEL-app im Hintergrund laufen gelassen wird
            Dim Start_Date_1 As DateTime
            Dim Start_String_1 As String = "A16"
            Dim j As Integer

            ' For a new workbook, A16 gets 1 January of the current year and A15 the day before.
            ' The loop then writes A17 = A16+1 through A382 = A381+1, so row 16 + n is day n after
            ' 1 January.
            If IsNewRallavik Then 'Statistikmappe existiert noch nicht
                'Insert Date
                Start_Date_1 = New DateTime(DateTime.Now.Year, 1, 1)
                Start_String_1 = "A16"
                sh.Range(Start_String_1).Value = Start_Date_1
                Start_String_1 = "A15"
                sh.Range(Start_String_1).Value = "=A16-1"

                For j = 1 To 366
                    Dim k1 As Integer = 16 + j
                    Dim k2 As Integer = k1 - 1
                    Start_String_1 = "A" & k1.ToString(CI).Trim
                    sh.Range(Start_String_1).Value = "=A" & k2.ToString(CI).Trim & "+1"
                Next j
            Else
                ' An existing workbook is only filled when the date in A16 has the current year;
                ' otherwise it returns False and nothing is written.
                Start_String_1 = "A16"
                Dim DateYear_1 As String = CDate(sh.Range(Start_String_1).Value).Year.ToString(CI)
                Dim DateYear_2 As String = Date.Now.Year.ToString(CI)
                If Not DateYear_1 = DateYear_2 Then
                    Meldung = MyParent._lang.GetLangVal("clsCopyExcel", "WrongYear")
                    System.Media.SystemSounds.Exclamation.Play()
                    MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    System.Windows.Forms.Application.UseWaitCursor = False
                    Return False
                End If
            End If

            Call FillRallavikGrid()

            System.Windows.Forms.Application.UseWaitCursor = False
            EApp.Visible = True

            Return True
        Catch ex As Exception
            WriteError("Sub SaveOpenOffice(III)", ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent._Software.IsBusy = False
            Return False
        End Try
    End Function

    Private Sub FillRallavikGrid()
        Try
            Dim i As Integer
            Dim ZellenName As String = String.Empty
            Dim RowNumber As Integer
            Dim DMaxText As String = String.Empty
            Dim NewValue As Double = Nothing
            Dim OldValue As Double = Nothing
            Dim WertText As String = String.Empty
            Dim LeerzeichenPos As Integer = Nothing
            Dim IUse As Integer = 0

            Dim drv As DataGridViewRow = Nothing
            ' Grid rows are walked from last to first. Each flagged row writes one value into the
            ' cell whose column comes from GetZellFromNumber and whose row comes from
            ' GetDayNumberFromDate.
            For i = dgv.Rows.Count - 1 To 0 Step -1
                drv = dgv.Rows(i)

                If CBool(drv.Cells(13).Value) Then 'nur Übertragen, wenn die Flagge des markierten Elements TRUE

                    ZellenName = GetZellFromNumber(drv.Cells(0).Value.ToString.Trim, drv.Cells(2).Value.ToString.Trim, drv.Cells(27).Value.ToString.Trim)
                    If ZellenName.Length > 0 Then
                        'DateTime-Entry
                        RowNumber = GetDayNumberFromDate(drv.Cells(3).Value.ToString.Trim)

                        'Phosphat
                        WertText = drv.Cells(6).Value.ToString.Trim
                        ' Values shown with "<" or ">" are treated as 0. The comma is turned into
                        ' a period because Val only reads a period as the decimal separator:
                        ' "0,25" becomes 0.25.
                        If WertText.IndexOf("<") > -1 Or WertText.IndexOf(">") > -1 Then WertText = "0"
                        WertText = WertText.Replace(",", ".")
                        NewValue = 0
                        If WertText = "0" Then
                            ' A 0 is replaced only when estimated values are switched on. The
                            ' value first comes from Get_Expected_Value; if that is also 0, the
                            ' text of column 8 is read from its second character up to the first
                            ' space, so "<0.05 mg/l" gives 0.05. A column-8 text without a space
                            ' makes Substring throw, and the outer Catch then ends the whole fill.
                            ' With the option off, 0 is written.
                            If MyParentForm.chkUseEstimatedValues.Checked Then
                                NewValue = MyParent._Quariria_DB_Manager.Get_Expected_Value(drv.Cells(0).Value.ToString, CType(drv.Cells(20).Value, Double))
                                If NewValue = 0 Then
                                    DMaxText = drv.Cells(8).Value.ToString.Trim
                                    LeerzeichenPos = DMaxText.IndexOf(" ")
                                    DMaxText = DMaxText.Substring(1, LeerzeichenPos - 1)
                                    NewValue = Val(DMaxText)
                                End If
                            End If
                        Else
                            NewValue = Val(WertText.Trim())
                        End If
                        ' An empty cell reads as 0 through CDbl and is overwritten without asking;
                        ' a non-zero cell is only replaced after the user answers Yes.
                        OldValue = CDbl(sh.Range(ZellenName & RowNumber.ToString(CI).Trim()).Value)
                        If OldValue <> 0 Then
                            System.Media.SystemSounds.Asterisk.Play()
                            Dim Fragen As String = MyParent._lang.GetLangVal("clsCopyExcel", "ValueExist")
                            Fragen = Fragen.Replace("XXXX", OldValue.ToString(CI).Trim)
                            Fragen = Fragen.Replace("YYYY", NewValue.ToString(CI).Trim)
                            IUse = MessageBox.Show(Fragen, MyParent._lang.GetLangVal("General", "MessageBox Frage"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If IUse = System.Windows.Forms.DialogResult.Yes Then
                                sh.Range(ZellenName & RowNumber.ToString(CI).Trim()).Value = NewValue
                            End If
                        Else
                            sh.Range(ZellenName & RowNumber.ToString(CI).Trim()).Value = NewValue
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            WriteError("Sub FillRallavikGrid", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the sample number (first three characters, or the whole trimmed number for some
    ''' entries) and the sampling place to a column letter. Matches are exact and case-sensitive. An
    ''' unknown combination returns String.Empty, and the caller then skips the row. A number
    ''' shorter than three characters makes Substring throw and also returns String.Empty.
    ''' </summary>
    Private Function GetZellFromNumber(ByRef TNumber As String, ByRef SPlace As String, ByRef SType As String) As String
        Try
            If TNumber.Length = 0 Then Return String.Empty
            If SPlace.Length = 0 Then Return String.Empty
            Dim TProbe As String = TNumber.Trim()
            Dim TType As String = TProbe.Substring(0, 3)

            If TType = "064" Or TType = "065" Or TType = "066" Then
                If SPlace = "EAU BRUTE" Then
                    Return "I"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "Z"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "068" Or TType = "069" Then
                If SPlace = "EAU BRUTE" Then
                    Return "J"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AA"
                Else
                    Return String.Empty
                End If
            ElseIf TProbe = "0031" Or TProbe = "0041" Or TProbe = "0051" Or TProbe = "0061" Or TProbe = "0081" Then
                If SPlace = "EAU BRUTE" Then
                    Return "L"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AC"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "007" Then
                If SPlace = "EAU BRUTE" Then
                    Return "N"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AE"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "019" Or TType = "021" Then
                ' These codes and the "M" list below ignore the sampling place.
                Return "AF"
            ElseIf TType = "054" Or TType = "053" Then 'Pseudomonas
                If SPlace = "EAU BRUTE" Then
                    Return "O"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AG"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "096" Then 'Escherichia Coli
                If SPlace = "EAU BRUTE" Then
                    Return "P"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AH"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "061" Or TType = "071" Then 'Enterococcus
                If SPlace = "EAU BRUTE" Then
                    Return "Q"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "AI"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "083" Or TType = "088" Or TType = "092" Then 'CMF
                If SPlace = "EAU BRUTE" Then
                    Return "H"
                ElseIf SPlace = "EAU EPUREE" Then
                    Return "Y"
                Else
                    Return String.Empty
                End If
            ElseIf TProbe = "0761" Or TProbe = "0811" Or TProbe = "0801" Or TProbe = "0551" Or TProbe = "0791" Then
                Return "M"
            ElseIf TType = "026" Or TType = "027" Or TType = "030" Or TType = "033" Then
                If SPlace = "EAU BRUTE" Then
                    Return "G"
                ElseIf SPlace = "EAU EPUREE" Then
                    ' For treated water the type column decides: "PAS FILTRE" goes to W, anything
                    ' else to X.
                    If SType = "PAS FILTRE" Then Return "W"
                    Return "X"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "011" Or TType = "012" Or TType = "023" Or TType = "028" Then
                If SPlace = "EAU BRUTE" Then
                    Return "G"
                ElseIf SPlace = "EAU EPUREE" Then
                    If SType = "PAS FILTRE" Then Return "W"
                    Return "X"
                Else
                    Return String.Empty
                End If
            ElseIf TType = "029" Or TType = "036" Or TType = "038" Then
                If SPlace = "EAU BRUTE" Then
                    Return "G"
                ElseIf SPlace = "EAU EPUREE" Then
                    If SType = "PAS FILTRE" Then Return "W"
                    Return "X"
                Else
                    Return String.Empty
                End If
            End If
        Catch ex As Exception
            WriteError("Sub FillRallavikGrid", ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Expects the date text as "yyyy?MM?dd" (characters 0-3, 5-6 and 8-9). It returns 16 plus the
    ''' days since 1 January of the current year, so 1 January gives 16, matching A16, and ten days
    ''' later gives 26. The year is always the current one, not the year in the text. Results below
    ''' 15 or above 382 become -99.
    ''' </summary>
    Private Function GetDayNumberFromDate(ByRef MDate As String) As Integer
        Try
            If MDate Is DBNull.Value Then Return -99
            Dim DayNr As Integer = 16
            Dim Jetzt As DateTime = DateTime.Now
            Dim Year_Nr As Integer = Jetzt.Year
            Dim sDate As String = MDate.Trim
            Dim Jahr As String = sDate.Substring(0, 4).Trim
            Dim Monat As String = sDate.Substring(5, 2).Trim
            Dim Tag As String = sDate.Substring(8, 2).Trim
            ' The date strings are assembled month first and parsed with CDate while the thread
            ' runs en-US, the culture set in the constructor.
            Dim CH1 As String = "#1/1/" & Year_Nr.ToString(CI).Trim & "#"
            Dim CH2 As String = "#" & Monat & "/" & Tag & "/" & Jahr & "#"
            DayNr = DayNr + CInt(DateDiff(DateInterval.DayOfYear, CDate(CH1), CDate(CH2)))
            If DayNr < 15 Then DayNr = -99
            If DayNr > 382 Then DayNr = -99
            Return DayNr
        Catch ex As Exception
            WriteError("Function GetDayNumberFromDate", ex)
        End Try
        Return -99
    End Function

End Class
