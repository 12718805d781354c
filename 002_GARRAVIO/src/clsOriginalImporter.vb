' Imports a folder of semicolon-separated measurement text files into one dataset and writes that
' dataset back as "quariria_serv_db.xml" in the same folder. Setting SetMyParent runs the whole
' import at once: each file is read through the parent's writer, split into lines and fields, and
' collected in a per-file table (tmpDT). That table is then merged into the shared table
' (originalDS), skipping rows whose seven-column key already exists. Files that merge are moved to
' "imported", and unreadable ones to "quarantaine". A text protocol is built along the way and put
' on the clipboard, and the object disposes itself when the import ends.
Option Explicit On 

Imports System.IO
Imports System.Globalization
Imports System.Text
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Xml
Imports System.IO.MemoryStream
Imports System.Text.StringBuilder
Imports System.Data.OracleClient


Friend Class clsOriginalImporter
    Implements IDisposable


    Private disposed As Boolean = False
   
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' The invariant culture keeps the counts in the protocol free of locale digit formatting.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' This encoding is handed to DS_Save_XML when the merged dataset is written out.
    ''' </summary>
    Private enc As Encoding = Encoding.GetEncoding("windows-1252")
    Private InitialDirectory As String = String.Empty
    ''' <summary>
    ''' originalDS is the target that collects rows from every file and gets saved at the end. tmpDS
    ''' and tmpDT hold only the rows parsed from the current file and are replaced for each file.
    ''' </summary>
    Private originalDS As DataSet = Nothing
    Private tmpDS As DataSet = Nothing
    Private tmpDT As DataTable = Nothing
    ''' <summary>
    ''' ChrW(59) is the semicolon that separates fields within one line.
    ''' </summary>
    Private SEP As Char = Microsoft.VisualBasic.ChrW(59)
    ''' <summary>
    ''' Filled from the DB manager and read at indexes 18 to 23 to name the columns added to an
    ''' older, narrower target table.
    ''' </summary>
    Private XMLNames() As String = Nothing
    ''' <summary>
    ''' These counters are reset at the start of OpenDiretory and only end up in the protocol
    ''' summary.
    ''' </summary>
    Private CountedIQKValues As Integer = 0
    Private CountedFiles As Integer = 0
    Private CountedNoAdd As Integer = 0
    Private CountedRows As Integer = 0
    Private CountedCorruptedFiles As Integer = 0
    Private Protokoll As StringBuilder = Nothing

    ''' <summary>
    ''' Assigning the parent is what starts the import, and it runs on the calling thread. Because
    ''' OpenDiretory ends by calling Dispose, which clears MyParent, the getter returns Nothing once
    ''' the setter has returned. The constructor must therefore have set the folder before this
    ''' assignment.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Set(ByVal value As frmUVIS)
            Try
                MyParent = value
                OpenDiretory()
            Catch ex As Exception
                WriteError("Property SetMyParent", ex)
            End Try
        End Set
        Get
            Return MyParent
        End Get
    End Property

    ''' <summary>
    ''' CleanUp only runs for an explicit Dispose (disposing = True), but the flag is set in both
    ''' cases, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the datasets, counters and parent reference. Protokoll is left alone, and any error
    ''' here is swallowed.
    ''' </summary>
    Private Sub CleanUp()
        Try
            enc = Nothing
            InitialDirectory = String.Empty
            InitialDirectory = Nothing
            CountedIQKValues = 0
            CountedFiles = 0
            CountedRows = 0
            CountedCorruptedFiles = 0
            CountedNoAdd = 0
            If Not originalDS Is Nothing Then
                originalDS.Tables.Clear()
                originalDS.Dispose()
                originalDS = Nothing
            End If
            If Not tmpDT Is Nothing Then
                tmpDT.Rows.Clear()
                tmpDT.Dispose()
                tmpDT = Nothing
            End If
            If Not tmpDS Is Nothing Then
                tmpDS.Tables.Clear()
                tmpDS.Dispose()
                tmpDS = Nothing
            End If
            SEP = Nothing
            XMLNames = Nothing
            XMLNames = Nothing
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the error to the parent form. If that call fails, for example after CleanUp has set
    ''' MyParent to Nothing, the error is silently dropped.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Try
            Dim Mess As String = "Class clsOriginalImporter, " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(Mess, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only stores the folder and prepares the protocol buffer. No file work happens until
    ''' SetMyParent is assigned.
    ''' </summary>
    Friend Sub New(ByVal Initial_Directory As String)
        MyBase.New()

        Try


            InitialDirectory = Initial_Directory

            Protokoll = New StringBuilder(5000)

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Drives the import: it prepares the subfolders and target dataset, handles each file in turn,
    ''' then writes the summary and the XML. Dispose runs after the Try block, so the object is
    ''' cleaned up whether the import succeeds or fails.
    ''' </summary>
    Private Sub OpenDiretory()

        Try
            Protokoll.Append(" - start import of original files on " & Format(System.DateTime.Now, "yyyy-MM-dd") & vbCrLf)
            CountedCorruptedFiles = 0
            CountedFiles = 0
            CountedIQKValues = 0
            CountedRows = 0
            CountedNoAdd = 0
            ' GetFiles without arguments lists only files directly in this folder, so files
            ' already moved into "imported" or "quarantaine" are not read again.
            Dim MyDirInfo As New DirectoryInfo(InitialDirectory)

            If Directory.Exists(InitialDirectory & "\imported") = False Then
                Directory.CreateDirectory(InitialDirectory & "\imported")
                Protokoll.Append(" - folder imported created" & vbCrLf)

            Else
                Protokoll.Append(" - folder imported exists" & vbCrLf)
            End If

            If Directory.Exists(InitialDirectory & "\quarantaine") = False Then
                Directory.CreateDirectory(InitialDirectory & "\quarantaine")
                Protokoll.Append(" - folder quarantaine created" & vbCrLf)
            Else
                Protokoll.Append(" - folder quarantaine exists" & vbCrLf)
            End If

            ' The target starts from whatever the DB manager returns, so rows from earlier runs
            ' are kept and new files are only added to them.
            originalDS = MyParent._Quariria_DB_Manager.Get_Data_Set
            originalDS.Locale = CI
            originalDS.DataSetName = "QUARIRIA"
            Protokoll.Append(" - dataset 'QUARIRIA' created" & vbCrLf)
            Dim FileInfo() As FileInfo = MyDirInfo.GetFiles()
            XMLNames = MyParent._Quariria_DB_Manager.Get_XML_Names

            With MyParent.ToolStripProgressBar1
                .Minimum = 0
                .Value = 0
                ' Maximum is the last array index, so setting Value = i in the loop always stays
                ' in range. An empty folder gives GetUpperBound(0) = -1, which Math.Max turns into
                ' 0.
                .Maximum = Math.Max(0, FileInfo.GetUpperBound(0))
                .Visible = True
            End With

            Protokoll.Append(vbCrLf & vbCrLf)
            For i As Integer = 0 To FileInfo.GetUpperBound(0)
                MyParent.ToolStripProgressBar1.Value = i
                MyParent.ToolStrip1.Refresh()
                ' The output XML sits in the same folder and must not be imported as a data file.
                If String.Equals(FileInfo(i).Name, "quariria_serv_db.xml", StringComparison.OrdinalIgnoreCase) Then Continue For
                Try
                    If LoadFile(FileInfo(i)) Then
                        If Add_To_Quariria_Database() Then
                            ' File.Copy without overwrite throws if "imported" already holds a
                            ' file of that name. The Catch below then logs it and the source file
                            ' stays in place. The copy comes before the delete, so a failed copy
                            ' never loses the file.
                            File.Copy(FileInfo(i).FullName, InitialDirectory & "\imported\" & FileInfo(i).Name)
                            File.Delete(FileInfo(i).FullName)
                            CountedFiles += 1
                        Else
                            ' A file that is not added stays in the input folder. Rows from it
                            ' that merged before the failure remain in originalDS and are saved
                            ' too.
                            Protokoll.Append(" - file " & FileInfo(i).Name & " could not be added to database" & vbCrLf)
                            CountedNoAdd += 1
                        End If
                    Else
                        ' A file whose text could not be loaded or parsed is moved out of the
                        ' input folder so the next run does not try it again.
                        File.Copy(FileInfo(i).FullName, InitialDirectory & "\quarantaine\" & FileInfo(i).Name)


                        CountedCorruptedFiles += 1
                        File.Delete(FileInfo(i).FullName)

                        Protokoll.Append(" - file " & FileInfo(i).Name & " is corrupt, load impossible" & vbCrLf)
                    End If
                Catch ex As Exception
                    ' Any per-file failure, such as a copy or delete error, is logged, and the
                    ' loop goes on with the next file.
                    WriteError("Sub OpenDiretory, file = " & FileInfo(i).FullName, ex)
                    Protokoll.Append(" - file " & FileInfo(i).Name & " could not be moved" & vbCrLf)
                End Try
            Next

            Protokoll.Append(vbCrLf & vbCrLf)
            Protokoll.Append(" - folder contains " & FileInfo.Length.ToString(CI) & " files" & vbCrLf)
            Protokoll.Append(" - number of imported files : " & CountedFiles.ToString(CI) & vbCrLf)
            Protokoll.Append(" - number of corrupted files : " & CountedCorruptedFiles.ToString(CI) & vbCrLf)
            Protokoll.Append(" - number of files not added : " & CountedNoAdd.ToString(CI) & vbCrLf)
            Protokoll.Append(" - number of imported rows : " & CountedRows.ToString(CI) & vbCrLf)
            Protokoll.Append(" - number of imported IQK rows :" & CountedIQKValues.ToString(CI) & vbCrLf)
            Protokoll.Append(vbCrLf & vbCrLf)
            ' Writes the whole merged dataset, old rows included, even when some files failed.
            MyParent._Writer.DS_Save_XML(InitialDirectory & "\quariria_serv_db.xml", originalDS, enc)
            Protokoll.Append(" - xml database written to  : " & InitialDirectory & "\quariria_serv_db.xml" & vbCrLf)

            With MyParent.ToolStripProgressBar1
                .Visible = False
            End With
            MyParent.ToolStrip1.Refresh()
            Protokoll.Append(" - import terminated regularly" & vbCrLf)

            ' The finished protocol is handed to the user through the clipboard rather than
            ' written to a file.
            Clipboard.SetText(Protokoll.ToString)

        Catch ex As Exception
            WriteError("Sub OpenDiretory", ex)
        End Try
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Points the parent's writer at the file and parses the text it returns. Any exception counts
    ''' as a corrupt file.
    ''' </summary>
    Private Function LoadFile(ByRef FI As System.IO.FileInfo) As Boolean
        Try
            MyParent._Original_Writer.SetFilePath = FI.FullName
            Return SeperateMemory(MyParent._Original_Writer.Get_CDF_Text)

        Catch ex As Exception
            WriteError("Sub LoadFile, FI.FullName = " & FI.FullName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets tmpDT and fills it with one row per usable line. Eingang is reused as the current
    ''' line buffer.
    ''' </summary>
    Private Function SeperateMemory(ByRef Eingang As String) As Boolean
        Dim Zeilen() As String = Nothing
        Try
            ' Text shorter than 10 characters marks the file as corrupt. Nothing text raises an
            ' exception here and also returns False.
            If Eingang.Length < 10 Then
                Return False
            End If

            ' A fresh dataset for each file keeps rows from the previous file out of this file's
            ' merge.
            tmpDS = MyParent._Quariria_DB_Manager.Get_Data_Set
            tmpDT = tmpDS.Tables(0)

            If Eingang.Substring(0, 2) = vbCrLf Then
                Eingang = Eingang.Substring(2)
            End If
            ' The second Replace is needed because matches do not overlap. ";?;?;" becomes
            ' ";NN;?;" after the first pass and ";NN;NN;" after the second. A "?" in the first or
            ' last field, without a semicolon on both sides, is not replaced.
            Eingang = Eingang.Replace(";?;", ";NN;").Replace(";?;", ";NN;")
            ' Splitting on CR alone leaves the LF of each CRLF at the start of the next piece, and
            ' Trim removes it.
            Zeilen = Eingang.Split(vbCr)

            For i As Integer = 0 To Zeilen.GetUpperBound(0)
                Eingang = Zeilen(i)
                Eingang = Eingang.Trim
                If Eingang <> String.Empty Then
                    If Eingang.Substring(0, 1) = vbLf Then
                        Eingang = Eingang.Substring(1)
                    End If
                    Eingang = Eingang.Trim
                    ' A line that fails to parse is only logged and does not fail the file.
                    ' CountedRows also counts accepted lines with 10 or fewer fields, even though
                    ' they add no row.
                    If SeparateLine(Eingang) Then
                        CountedRows += 1
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            WriteError("Function SeperateMemory", ex)

            Return False
        Finally
            Zeilen = Nothing
            Zeilen = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps one line to a tmpDT row by field count: 14 fields are basic rows, 18 are XYZ values, 22
    ''' are IQK values, and more than 23 carry extra values up to column 30. Lines with 10 or fewer
    ''' fields are ignored but still return True.
    ''' </summary>
    Private Function SeparateLine(ByVal Zeile As String) As Boolean
        Dim ZEILE_() As String = Nothing
        Try

            ZEILE_ = Zeile.Split(SEP)

            For i As Integer = 0 To ZEILE_.GetUpperBound(0)
                ZEILE_(i) = ZEILE_(i).Trim
            Next

            ' The fixed part reads up to index 13, so a line with 11 to 13 fields ends in the
            ' Catch and returns False.
            If ZEILE_.Length > 10 Then
                Dim NewRow As DataRow = tmpDT.NewRow
                NewRow(0) = ZEILE_(0) ' Lot
                NewRow(1) = ZEILE_(1) ' Job
                NewRow(2) = ZEILE_(2) 'Lain No
                NewRow(3) = ZEILE_(3) 'Product
                NewRow(4) = ZEILE_(4) 'ROH
                If ZEILE_(5).Trim <> String.Empty Then
                    ' Val reads the leading number and ignores the rest, so "12abc" becomes 12 and
                    ' "abc" becomes 0.
                    NewRow(5) = CInt(Val(ZEILE_(5)))
                End If
                ' Val only accepts "." as the decimal point. "1,5" would give 1, while "1.5" gives
                ' 1.5.
                NewRow(6) = Val(ZEILE_(6).Replace(",", "."))
                NewRow(7) = ZEILE_(7) 'lot comment
                NewRow(8) = ZEILE_(8) 'Job Comment
                NewRow(9) = ZEILE_(9) 'Lain No Comment
                NewRow(10) = ZEILE_(10) 'Product Comment
                NewRow(11) = ZEILE_(11) 'Sample no
                If ZEILE_(12).Trim <> String.Empty Then
                    ' Unlike Val, CType throws on non-numeric text, which rejects the whole line.
                    NewRow(12) = CType(ZEILE_(12), Integer) 'Batch Id
                End If
                If ZEILE_(13).Trim <> String.Empty Then
                    NewRow(13) = CType(ZEILE_(13), Boolean) 'Reihenfolge
                End If

                ' Field counts not listed here (15 to 17, 19 to 21, 23) keep only columns 0 to 13.
                Select Case ZEILE_.Length
                    Case 14 'vollständige Zeile
                        NewRow(21) = False
                    Case 18 'XYZ-Werte
                        ZEILE_(14) = ZEILE_(14).Replace(",", ".")
                        ZEILE_(15) = ZEILE_(15).Replace(",", ".")
                        ' With one XYZ value set and the second zero, for example "0.8;0", only
                        ' 0.8 is stored, in column 20, and columns 14 to 17 stay empty. Otherwise
                        ' the values go into columns 14 to 17.
                        If Val(ZEILE_(14)) <> 0.0 And Val(ZEILE_(15)) = 0.0 Then
                            If ZEILE_(14).Trim <> String.Empty Then
                                NewRow(20) = Val(ZEILE_(14).Replace(",", "."))
                            End If

                        Else

                            If ZEILE_(14).Trim <> String.Empty Then
                                NewRow(14) = Val(ZEILE_(14))
                            End If
                            If ZEILE_(15).Trim <> String.Empty Then
                                NewRow(15) = Val(ZEILE_(15))
                            End If

                            If ZEILE_(16).Trim <> String.Empty Then
                                ' CountedIQKValues is only increased for 18-field lines, not for
                                ' the 22-field or longer layouts.
                                CountedIQKValues += 1
                                NewRow(16) = ZEILE_(16) 'IQK letters
                            End If
                            If ZEILE_(17).Trim <> String.Empty Then
                                NewRow(17) = ZEILE_(17) 'Name of teaching set
                            End If
                        End If

                        NewRow(21) = False


                    ' IQK letters and teaching set are copied even when empty here. Columns 22 and
                    ' 23 are set to 0 because this layout has no values for them.
                    Case 22 ' IQK 
                        If ZEILE_(14).Trim <> String.Empty Then
                            NewRow(14) = Val(ZEILE_(14).Replace(",", "."))
                        End If
                        If ZEILE_(15).Trim <> String.Empty Then
                            NewRow(15) = Val(ZEILE_(15).Replace(",", "."))
                        End If
                        NewRow(16) = ZEILE_(16) 'IQK letters
                        NewRow(17) = ZEILE_(17) ''Name of teaching set
                        If ZEILE_(18).Trim <> String.Empty Then
                            NewRow(18) = CType(ZEILE_(18), Integer) 'Value steepest gradient
                        End If

                        If ZEILE_(19).Trim <> String.Empty Then
                            NewRow(19) = CType(ZEILE_(19), Integer) 'Value highest absolute gradient
                        End If
                        If ZEILE_(20).Trim <> String.Empty Then
                            NewRow(20) = Val(ZEILE_(20).Replace(",", ".")) 'graph stepness
                        End If
                        If ZEILE_(21).Trim <> String.Empty Then
                            NewRow(21) = CType(ZEILE_(21), Boolean) 'bichromat true or false
                        End If
                        NewRow(22) = 0
                        NewRow(23) = 0


                    ' Longer lines repeat the 22-field mapping and also read columns 22 and 23
                    ' from the line instead of setting them to 0.
                    Case Is > 23 'SIG-File with Values from DIN
                        '''''''''''''''' Series 3 ''''''''''''''''''''''
                        If ZEILE_(14).Trim <> String.Empty Then
                            NewRow(14) = Val(ZEILE_(14).Replace(",", "."))
                        End If
                        If ZEILE_(15).Trim <> String.Empty Then
                            NewRow(15) = Val(ZEILE_(15).Replace(",", "."))
                        End If
                        NewRow(16) = ZEILE_(16) 'IQK letters
                        NewRow(17) = ZEILE_(17) ''Name of teaching set
                        If ZEILE_(18).Trim <> String.Empty Then
                            NewRow(18) = CType(ZEILE_(18), Integer) 'Value steepest gradient
                        End If

                        If ZEILE_(19).Trim <> String.Empty Then
                            NewRow(19) = CType(ZEILE_(19), Integer) 'Value highest absolute gradient
                        End If
                        If ZEILE_(20).Trim <> String.Empty Then
                            NewRow(20) = Val(ZEILE_(20).Replace(",", ".")) 'graph stepness
                        End If
                        If ZEILE_(21).Trim <> String.Empty Then
                            NewRow(21) = CType(ZEILE_(21), Boolean) 'bichromat true or false
                        End If
                        If ZEILE_(22).Trim <> String.Empty Then
                            NewRow(22) = CType(ZEILE_(22), Integer) '6-point-vector: Max wavelength position up
                        End If

                        If ZEILE_(23).Trim <> String.Empty Then
                            NewRow(23) = CType(ZEILE_(23), Integer) '6-point-vector: Max wavelength position down 
                        End If

                End Select
                ' Columns 24 to 27 are stored as text. A line with 28 or more fields has already
                ' passed the more-than-23 branch above.
                If ZEILE_.Length >= 28 Then 'SIG File with values from DIN (ISO-Table)

                        If ZEILE_(24).Trim <> String.Empty Then
                            NewRow(24) = ZEILE_(24)
                        End If
                        If ZEILE_(25).Trim <> String.Empty Then
                            NewRow(25) = ZEILE_(25)
                        End If
                        If ZEILE_(26).Trim <> String.Empty Then
                            NewRow(26) = ZEILE_(26)
                        End If
                        If ZEILE_(27).Trim <> String.Empty Then
                            NewRow(27) = ZEILE_(27)
                        End If
                End If
                ' Lines longer than 31 fields keep columns only up to 27, because this Select
                ' stops at 31.
                Select Case ZEILE_.Length
                    Case 29
                        If ZEILE_(28).Trim <> String.Empty Then
                            NewRow(28) = ZEILE_(28)
                        End If

                    Case 30
                        If ZEILE_(28).Trim <> String.Empty Then
                            NewRow(28) = ZEILE_(28)
                        End If
                        If ZEILE_(29).Trim <> String.Empty Then
                            NewRow(29) = ZEILE_(29)
                        End If

                    Case 31
                        If ZEILE_(28).Trim <> String.Empty Then
                            NewRow(28) = ZEILE_(28)
                        End If
                        If ZEILE_(29).Trim <> String.Empty Then
                            NewRow(29) = ZEILE_(29)
                        End If
                        If ZEILE_(30).Trim <> String.Empty Then
                            NewRow(30) = ZEILE_(30)
                        End If
                End Select
                tmpDT.Rows.Add(NewRow)
            End If
            Zeile = String.Empty
            Return True
        Catch ex As Exception
            WriteError("Function SeparateLine, Zeile = " & Zeile, ex)
            Return False
        Finally
            ZEILE_ = Nothing
            ZEILE_ = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Merges tmpDT into the first table of originalDS. It returns False if any row fails, and rows
    ''' added before that failure stay in the table.
    ''' </summary>
    Private Function Add_To_Quariria_Database() As Boolean

        Dim UK_Primary(6) As DataColumn
        Dim NewKey(6) As Object
        Dim AllAdded As Boolean = True

        Try
            Dim tmpDT_ As DataTable = Nothing
            tmpDT_ = originalDS.Tables(0)

            ' Brings an older 18-column table up to date in steps. Three columns named from
            ' XMLNames make 21, "deleted" makes 22, and the test at 489 then adds two more to
            ' reach 24.
            If tmpDT_.Columns.Count = 18 Then
                Dim Spalte_ As New DataColumn(XMLNames(18), Type.GetType("System.Int32"))
                tmpDT_.Columns.Add(Spalte_)
                Spalte_ = New DataColumn(XMLNames(19), Type.GetType("System.Int32"))
                tmpDT_.Columns.Add(Spalte_)
                Spalte_ = New DataColumn(XMLNames(20), Type.GetType("System.Double"))
                tmpDT_.Columns.Add(Spalte_)
            End If
            If Not tmpDT_.Columns.Contains("deleted") Then

                Using DeletedColumn As New DataColumn("deleted", Type.GetType("System.Boolean"))
                    DeletedColumn.DefaultValue = False
                    tmpDT_.Columns.Add(DeletedColumn)
                End Using


            End If

            If tmpDT_.Columns.Count = 22 Then
                Using Column22 As New DataColumn(XMLNames(22), Type.GetType("System.Int32"))
                    tmpDT_.Columns.Add(Column22)
                End Using
                Using Column23 As New DataColumn(XMLNames(23), Type.GetType("System.Int32"))
                    tmpDT_.Columns.Add(Column23)
                End Using
            End If

            ' The key is columns 0, 3, 4, 5, 6, 10 and 17. Setting PrimaryKey throws if existing
            ' rows repeat a key or hold nulls in these columns, and the outer Catch then returns
            ' False.
            UK_Primary(0) = tmpDT_.Columns(0) 'LOT
            UK_Primary(1) = tmpDT_.Columns(3)
            UK_Primary(2) = tmpDT_.Columns(4)
            UK_Primary(3) = tmpDT_.Columns(5)
            UK_Primary(4) = tmpDT_.Columns(6)
            UK_Primary(5) = tmpDT_.Columns(10)
            UK_Primary(6) = tmpDT_.Columns(17) 'Name of Teaching Set
            tmpDT_.PrimaryKey = UK_Primary
            For i As Integer = 0 To tmpDT.Rows.Count - 1

                ' A failing row is logged and skipped. The file then counts as not added, because
                ' the function returns False.
                Try
                    Dim tmpDR As DataRow = tmpDT.Rows(i)
                    ' Empty key fields are given the same defaults used when inserting (0, 0 and "
                    ' "), so Find matches rows stored with those defaults.
                    NewKey(0) = tmpDR(0)
                    NewKey(1) = tmpDR(3)
                    NewKey(2) = tmpDR(4)
                    If tmpDR(5) Is System.DBNull.Value Then
                        NewKey(3) = 0
                    Else
                        NewKey(3) = tmpDR(5)
                    End If
                    If tmpDR(6) Is System.DBNull.Value Then
                        NewKey(4) = 0
                    Else
                        NewKey(4) = tmpDR(6)
                    End If
                    NewKey(5) = tmpDR(10)

                    If tmpDR(17) Is System.DBNull.Value Then
                        NewKey(6) = " "
                    Else
                        NewKey(6) = tmpDR(17)
                    End If

                    ' A row whose key already exists is skipped, not updated, so importing the
                    ' same data again adds nothing.
                    Dim newRow As DataRow = tmpDT_.Rows.Find(NewKey)

                    If newRow Is Nothing Then
                        newRow = tmpDT_.NewRow
                        ' Values are copied by column position, which relies on both tables
                        ' sharing the same column order up to tmpDT's width.
                        For k As Integer = 0 To tmpDT.Columns.Count - 1
                            newRow(k) = tmpDR(k)
                        Next
                        ' Fills the key columns that ADO.NET keys cannot leave empty, using the
                        ' same defaults as the key built above.
                        If newRow(6) Is System.DBNull.Value Then newRow(6) = 0
                        If newRow(5) Is System.DBNull.Value Then newRow(5) = 0
                        If newRow(17) Is System.DBNull.Value Then newRow(17) = " "

                        tmpDT_.Rows.Add(newRow)

                    End If


                Catch ex As Exception
                    WriteError("Function AddToQuaririaDatabase, row = " & i.ToString(CI), ex)
                    ' A row failure makes the file count as not added, but the loop still tries
                    ' the remaining rows.
                    AllAdded = False
                End Try

            Next


            tmpDT_ = Nothing

            Return AllAdded

        Catch ex As Exception
            WriteError("Function AddToQuaririaDatabase", ex)


            Return False
        Finally
            Erase UK_Primary
            Erase NewKey
            UK_Primary = Nothing
            NewKey = Nothing
        End Try

    End Function


End Class
