Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Tabellen speichern (Office) *** "

    ''' <summary>
    ''' Saves the tables of a DataSet as a spreadsheet file that the user chooses (start folder
    ''' Pfad): with Excel (IsExcel True) or OpenOffice/LibreOffice (False) when that program is
    ''' there, otherwise as SpreadsheetML file, which both open. MitKopfzeile writes the column
    ''' names above the first table too (the later tables always get them). Returns the number of
    ''' rows saved, 0 when nothing was saved.
    ''' </summary>
    Friend Function SaveOfficeTable(ByVal ds As DataSet, ByVal IsExcel As Boolean, ByVal Pfad As String, ByVal MitKopfzeile As Boolean) As Integer
        Dim Zeilen As Integer = 0
        Try
            If ds Is Nothing OrElse ds.Tables.Count = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Return 0
            End If

            Dim MitExcel As Boolean = IsExcel And _Office_Applications.HasExcelOffice
            Dim MitOpenOffice As Boolean = (Not IsExcel) And (_Office_Applications.HasOpenOffice Or _Office_Applications.HasLibreOffice)

            Dim Titel As String
            Dim Filter As String
            Dim Endung As String
            Dim FilterIndex As Integer = 1
            If MitExcel Then
                Titel = _lang.GetLangVal("frmOnline", "FileDialog EXCEL")
                Filter = _lang.GetLangVal("frmOnline", "FileDialog EXCELFilter")
                Endung = GetEXCELExtension()
                If LCase(Endung).IndexOf("xlsx", StringComparison.Ordinal) > -1 Then FilterIndex = 2
            ElseIf MitOpenOffice Then
                Titel = _lang.GetLangVal("frmOnline", "FileDialog OpenOffice")
                Filter = _lang.GetLangVal("frmOnline", "FileDialog OpenOfficeFilter")
                Endung = "ods"
            Else
                Titel = _lang.GetLangVal("frmOnline", "FileDialog XML")
                Filter = _lang.GetLangVal("frmOnline", "FileDialog XMLFilter")
                Endung = "xml"
            End If

            Dim Datei As OpenPathResult = _Writer.GetSavePath(Titel, Filter, Endung, Pfad, String.Empty, FilterIndex, True)
            If Datei.Result <> DialogResult.OK OrElse Datei.Path Is Nothing OrElse Datei.Path.Trim = String.Empty Then
                Return 0
            End If
            Last_File_Name = _Writer.Last_File
            Last_File_Path = _Writer.Last_Path

            If MitExcel Then
                ' Excel stays open with the table unless the settings say not to start it.
                Using Kopie As New clsCopyExcel(Not _Office_Applications.StartExcelApplication)
                    Kopie.SetMyParent = Me
                    Kopie.Save_To_File = Datei.Path
                    Zeilen = Kopie.CopyToExcel(ds)
                End Using
            ElseIf MitOpenOffice Then
                Using Kopie As New clsCopyOpenOffice
                    Kopie.SetMyParent = Me
                    Kopie.Save_To_File = Datei.Path
                    Zeilen = Kopie.CopyToOpenOffice(ds)
                End Using
            Else
                ' The writer saves under the path with its last three characters replaced by
                ' "xml", so it is given a path that already ends so.
                Dim XmlPfad As String = Datei.Path
                If LCase(XmlPfad).EndsWith(".xml", StringComparison.Ordinal) = False Then XmlPfad &= ".xml"
                Using Kopie As New clsWriteXMLSpreadSheet
                    Kopie.SetMyParent = Me
                    Kopie.Save_To_File = XmlPfad
                    Kopie.CopyToSpreadSheet(ds, MitKopfzeile)
                End Using
                If IO.File.Exists(XmlPfad) Then
                    For Each Tabelle As DataTable In ds.Tables
                        Zeilen += Tabelle.Rows.Count
                    Next
                End If
            End If

            _Writer.Save_Message = "   --- table saved to " & Datei.Path & ", rows = " & Zeilen.ToString(CI)
        Catch ex As Exception
            WriteError("Function SaveOfficeTable, IsExcel = " & IsExcel.ToString & ", Pfad = " & Pfad, ex)
        End Try
        Return Zeilen
    End Function

    ''' <summary>
    ''' DataSet of the rows of dt whose flag column (FlagName, "send to") is True, in one table
    ''' per value of the sort columns (up to three column indexes, below 0 = unused), named like
    ''' the sheets of the grid exports ("A_B"); without sort columns one table named after today.
    ''' Inverse takes the rows from the last to the first. Deleted rows are left out.
    ''' </summary>
    Friend Function MakeExportDataset(ByVal dt As DataTable, ByVal SortColumns() As Integer, ByVal Inverse As Boolean, ByVal FlagName As String) As DataSet
        Dim Ergebnis As New DataSet
        Ergebnis.Locale = CI
        Try
            If dt Is Nothing OrElse Not dt.Columns.Contains(FlagName) Then Return Ergebnis

            Dim Geloescht As Boolean = dt.Columns.Contains("deleted")
            Dim Erste As Integer = 0
            Dim Letzte As Integer = dt.Rows.Count - 1
            Dim Schritt As Integer = 1
            If Inverse Then
                Erste = dt.Rows.Count - 1
                Letzte = 0
                Schritt = -1
            End If

            For i As Integer = Erste To Letzte Step Schritt
                Dim Zeile As DataRow = dt.Rows(i)
                If Zeile.RowState = DataRowState.Deleted Then Continue For
                If Zeile(FlagName) Is DBNull.Value OrElse Not CBool(Zeile(FlagName)) Then Continue For
                If Geloescht AndAlso Zeile("deleted") IsNot DBNull.Value AndAlso CBool(Zeile("deleted")) Then Continue For

                Dim Name As String = String.Empty
                If SortColumns IsNot Nothing Then
                    For k As Integer = 0 To SortColumns.GetUpperBound(0)
                        If SortColumns(k) > -1 AndAlso SortColumns(k) < dt.Columns.Count Then
                            If Name = String.Empty Then
                                Name = Zeile(SortColumns(k)).ToString
                            Else
                                Name &= "_" & Zeile(SortColumns(k)).ToString
                            End If
                        End If
                    Next
                End If
                If Name.Trim = String.Empty Then Name = Get_Date_String
                Name = CheckTabname(Name)

                If Not Ergebnis.Tables.Contains(Name) Then
                    Dim Tabelle As DataTable = dt.Clone()
                    Tabelle.TableName = Name
                    Tabelle.Locale = CI
                    Ergebnis.Tables.Add(Tabelle)
                End If
                Ergebnis.Tables(Name).ImportRow(Zeile)
            Next
        Catch ex As Exception
            WriteError("Function MakeExportDataset, FlagName = " & FlagName, ex)
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Name that a spreadsheet accepts for a sheet or table: the characters : \ / ? * [ ] become
    ''' "_", at most 31 characters, "_" for an empty name.
    ''' </summary>
    Friend Function CheckTabname(ByVal Name As String) As String
        Try
            If Name Is Nothing Then Name = String.Empty
            Name = Name.Trim
            For Each Zeichen As Char In New Char() {":"c, "\"c, "/"c, "?"c, "*"c, "["c, "]"c}
                Name = Name.Replace(Zeichen, "_"c)
            Next
            If Name.Length > 31 Then Name = Name.Substring(0, 31)
            If Name = String.Empty Then Name = "_"
        Catch ex As Exception
            WriteError("Function CheckTabname, Name = " & Name, ex)
        End Try
        Return Name
    End Function

    ''' <summary>
    ''' 1-based position of Name in the list, -99 when it is not in it.
    ''' </summary>
    Friend Function GetBoxContent(ByVal Liste As ComboBox.ObjectCollection, ByVal Name As String) As Integer
        Try
            For i As Integer = 0 To Liste.Count - 1
                If Liste(i).ToString = Name Then Return i + 1
            Next
        Catch ex As Exception
            WriteError("Function GetBoxContent, Name = " & Name, ex)
        End Try
        Return -99
    End Function

    ''' <summary>
    ''' Column letters of a 0-based column index: 0 = "A", 25 = "Z", 26 = "AA".
    ''' </summary>
    Friend Shared Function GetCellString(ByVal Spalte As Integer) As String
        Dim Buchstaben As String = String.Empty
        Dim Rest As Integer = Spalte + 1
        Do While Rest > 0
            Dim Stelle As Integer = (Rest - 1) Mod 26
            Buchstaben = ChrW(AscW("A"c) + Stelle) & Buchstaben
            Rest = (Rest - 1) \ 26
        Loop
        Return Buchstaben
    End Function

    ''' <summary>
    ''' Index of the first grid row whose send flag (column 13) is set, searched from the end
    ''' when IstInverse; -99 when no row is flagged.
    ''' </summary>
    Friend Function GetFirstTrue(ByVal IstInverse As Boolean, ByVal dgv As DataGridView) As Integer
        Try
            Dim Anzahl As Integer = dgv.Rows.Count
            For n As Integer = 0 To Anzahl - 1
                Dim i As Integer = n
                If IstInverse Then i = Anzahl - 1 - n
                Dim Wert As Object = dgv.Rows(i).Cells(13).Value
                If Wert IsNot Nothing AndAlso Wert IsNot DBNull.Value AndAlso CBool(Wert) Then Return i
            Next
        Catch ex As Exception
            WriteError("Function GetFirstTrue, IstInverse = " & IstInverse.ToString, ex)
        End Try
        Return -99
    End Function

    ''' <summary>
    ''' Extension of Excel files, with the dot: ".xls" for the classic format (setting or Excel
    ''' before 2007), ".xlsx" otherwise.
    ''' </summary>
    Friend Function GetEXCELExtension() As String
        Try
            If _Office_Applications.SaveOriginalExcelFormat Then Return ".xls"
            If _Office_Applications.HasExcelOffice AndAlso Val(_Office_Applications.ExcelOfficeVersion) < 12 Then Return ".xls"
            Return ".xlsx"
        Catch ex As Exception
            WriteError("Function GetEXCELExtension", ex)
        End Try
        Return ".xls"
    End Function

    ''' <summary>
    ''' Decimals of the value cells of a spreadsheet: the table digits when set, otherwise 4
    ''' ("#0.0000").
    ''' </summary>
    Friend Function GetFormatDigits() As Integer
        If Table_Digits > -1 Then Return Table_Digits
        Return 4
    End Function

    ''' <summary>
    ''' Decimals of a value written as text (see GetDecimals).
    ''' </summary>
    Friend Function GetDigits(ByVal Wert As String) As Integer
        If Wert Is Nothing Then Return 0
        Return GetDecimals(Wert)
    End Function

#End Region

#Region " *** Dateien *** "

    ''' <summary>
    ''' Moves an existing file out of the way before it is written again: it gets date and time
    ''' in its name, e.g. "table.xls" becomes "table_20240131_142501.xls".
    ''' </summary>
    Friend Sub MoveFile(ByVal Pfad As String)
        Try
            If Not IO.File.Exists(Pfad) Then Exit Sub
            Dim Ordner As String = IO.Path.GetDirectoryName(Pfad)
            Dim Name As String = IO.Path.GetFileNameWithoutExtension(Pfad)
            Dim Endung As String = IO.Path.GetExtension(Pfad)
            Dim Ziel As String = IO.Path.Combine(Ordner, Name & "_" & Format(DateTime.Now, "yyyyMMdd_HHmmss") & Endung)
            If IO.File.Exists(Ziel) Then IO.File.Delete(Ziel)
            IO.File.Move(Pfad, Ziel)
            _Writer.Save_Message = "   --- file " & Pfad & " moved to " & Ziel
        Catch ex As Exception
            WriteError("Sub MoveFile, Pfad = " & Pfad, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Releases an office COM object completely; other objects are left alone.
    ''' </summary>
    Friend Sub FinalReleaseAnyComObject(ByVal Objekt As Object)
        Try
            If Objekt IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(Objekt) Then
                Runtime.InteropServices.Marshal.FinalReleaseComObject(Objekt)
            End If
        Catch ex As Exception
            WriteError("Sub FinalReleaseAnyComObject", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Number of line breaks in a text (LF, or CR where the text has no LF).
    ''' </summary>
    Friend Function CountBreak(ByVal Text As String) As Integer
        Try
            If Text Is Nothing Then Return 0
            Dim Anzahl As Integer = Text.Length - Text.Replace(ChrW(10), String.Empty).Length
            If Anzahl = 0 Then Anzahl = Text.Length - Text.Replace(ChrW(13), String.Empty).Length
            Return Anzahl
        Catch ex As Exception
            WriteError("Function CountBreak", ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Puts the measuring dates (column 3) of a result table into the stored form "yyyy-MM-dd",
    ''' whatever date format they were written in. The daily report filters and the tables sort on
    ''' this form.
    ''' </summary>
    Friend Sub ChangeDate(ByVal dt As DataTable)
        Try
            SetIsoDate(dt, 3)
        Catch ex As Exception
            WriteError("Sub ChangeDate", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Before the export to ACRON: the measuring date (column 3) and the sampling date
    ''' (column 24) in the form ACRON reads, "yyyy-MM-dd".
    ''' </summary>
    Friend Sub ChangeDate2(ByVal dt As DataTable)
        Try
            SetIsoDate(dt, 3)
            SetIsoDate(dt, 24)
        Catch ex As Exception
            WriteError("Sub ChangeDate2", ex)
        End Try
    End Sub

    Private Sub SetIsoDate(ByVal dt As DataTable, ByVal Spalte As Integer)
        If dt Is Nothing OrElse Spalte >= dt.Columns.Count Then Exit Sub
        If dt.Columns(Spalte).DataType IsNot GetType(String) Then Exit Sub

        ' The date format of the program comes first, so "01/02/2024" is read as it was written.
        Dim Formate As New List(Of String)
        If _Software.DateFormat IsNot Nothing AndAlso _Software.DateFormat.Trim <> String.Empty Then Formate.Add(_Software.DateFormat.Trim)
        Formate.AddRange(New String() {"yyyy-MM-dd", "dd.MM.yyyy", "d.M.yyyy", "dd/MM/yyyy", "MM/dd/yyyy", "M/d/yyyy", "yyyy/MM/dd", "yyyy.MM.dd", "dd-MM-yyyy"})

        For Each Zeile As DataRow In dt.Rows
            If Zeile.RowState = DataRowState.Deleted Then Continue For
            If Zeile(Spalte) Is DBNull.Value Then Continue For
            Dim Text As String = Zeile(Spalte).ToString.Trim
            Dim Datum As DateTime
            If DateTime.TryParseExact(Text, Formate.ToArray, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Datum) Then
                Dim Iso As String = Datum.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                If Iso <> Text Then Zeile(Spalte) = Iso
            End If
        Next
    End Sub

    ''' <summary>
    ''' Date of a file being made: (0) the date and time stamp "yyyyMMddHHmmss+hhmm" (the form of
    ''' the ANDI files), or only the date "yyyy-MM-dd" with NurDatum; (1) the culture of the
    ''' program; (2) the time "HH:mm:ss". IsUTC takes universal instead of local time.
    ''' </summary>
    Friend Function GetCreationDate(ByVal IsUTC As Boolean, ByVal NurDatum As Boolean) As String()
        Dim Ergebnis(2) As String
        Try
            Dim Jetzt As DateTime = DateTime.Now
            Dim Versatz As TimeSpan = TimeZoneInfo.Local.GetUtcOffset(Jetzt)
            If IsUTC Then
                Jetzt = Jetzt.ToUniversalTime
                Versatz = TimeSpan.Zero
            End If
            Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            If NurDatum Then
                Ergebnis(0) = Jetzt.ToString("yyyy-MM-dd", Inv)
            Else
                Dim Vorzeichen As String = "+"
                If Versatz < TimeSpan.Zero Then Vorzeichen = "-"
                Ergebnis(0) = Jetzt.ToString("yyyyMMddHHmmss", Inv) & Vorzeichen & Math.Abs(Versatz.Hours).ToString("00", Inv) & Math.Abs(Versatz.Minutes).ToString("00", Inv)
            End If
            Ergebnis(1) = _Software.MNCultureString
            Ergebnis(2) = Jetzt.ToString("HH:mm:ss", Inv)
        Catch ex As Exception
            WriteError("Function GetCreationDate, IsUTC = " & IsUTC.ToString & ", NurDatum = " & NurDatum.ToString, ex)
        End Try
        For i As Integer = 0 To 2
            If Ergebnis(i) Is Nothing Then Ergebnis(i) = String.Empty
        Next
        Return Ergebnis
    End Function

    ''' <summary>
    ''' True when the method file Data_Path\ini\methodenfile.xml is there.
    ''' </summary>
    Friend Function CheckMethodFile() As Boolean
        Try
            Dim Pfad As String = Data_Path & "\ini\methodenfile.xml"
            If IO.File.Exists(Pfad) Then Return True
            _Writer.Save_Message = " --- method file " & Pfad & " not found"
        Catch ex As Exception
            WriteError("Function CheckMethodFile", ex)
        End Try
        Return False
    End Function

#End Region

#Region " *** LIMS-Datei *** "

    ''' <summary>
    ''' Remembers the file just handed over to the LIMS, to check whether the LIMS has taken it.
    ''' </summary>
    Friend Sub CreateLimsFileChecker(ByVal Pfad As String)
        Try
            If _Lims_File_Checker IsNot Nothing AndAlso Not _Lims_File_Checker.IsDisposed Then
                _Lims_File_Checker.Dispose()
            End If
            _Lims_File_Checker = New clsLimsFileChecker(Pfad)
            _Lims_File_Checker.SetMyParent = Me
            ' The checker switches _Timer2 off again once the file is gone.
            If _Timer2 IsNot Nothing Then _Timer2.Enabled = True
        Catch ex As Exception
            WriteError("Sub CreateLimsFileChecker, Pfad = " & Pfad, ex)
        End Try
    End Sub

    ''' <summary>
    ''' True while the last file handed over to the LIMS is still there, i.e. not yet taken.
    ''' </summary>
    Friend Function CheckLimsFileChecker() As Boolean
        Try
            If _Lims_File_Checker Is Nothing OrElse _Lims_File_Checker.IsDisposed Then Return False
            Return _Lims_File_Checker.Is_File_Present
        Catch ex As Exception
            WriteError("Function CheckLimsFileChecker", ex)
        End Try
        Return False
    End Function

#End Region

#Region " *** Fenster der Ergebnisse *** "

    ''' <summary>
    ''' Opens the result window frmOnline as child window in the given mode (Is_Online):
    ''' IsFromStick for data read from the stick, IsOriginal for original data and the stored
    ''' results (no deleting of the photometer memory), Titel as caption when given, Originaldaten
    ''' (text of an original file) and SuchDatum (date of the daily report) when given.
    ''' </summary>
    Friend Sub MakeNewOnlineWindow(ByVal Modus As Integer, ByVal IsFromStick As Boolean, ByVal IsOriginal As Boolean,
                                   ByVal Titel As String, ByVal Originaldaten As String, ByVal SuchDatum As String)
        Try
            OnlineFenster = New frmOnline
            OnlineFenster.SetMyParent = Me
            OnlineFenster.MdiParent = Me
            OnlineFenster.StartPosition = FormStartPosition.Manual
            OnlineFenster.Location = New Point(0, 0)
            OnlineFenster.Is_From_Stick = IsFromStick
            If Originaldaten IsNot Nothing AndAlso Originaldaten <> String.Empty Then OnlineFenster.Set_Original_Data = Originaldaten
            OnlineFenster.Is_Original = IsOriginal
            If SuchDatum IsNot Nothing AndAlso SuchDatum <> String.Empty Then OnlineFenster.Get_Search_Date = SuchDatum
            OnlineFenster.Show()
            CheckFormFonts(OnlineFenster.Controls, OnlineFenster.Text)
            ' The mode is set after Show: its setter needs the table that Load makes.
            OnlineFenster.Is_Online = Modus
            If Titel IsNot Nothing AndAlso Titel.Trim <> String.Empty Then OnlineFenster.Text = Titel
            OnlineFenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub MakeNewOnlineWindow, Modus = " & Modus.ToString(CI) & ", Titel = " & Titel, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlocks and closes the result window.
    ''' </summary>
    Friend Sub CloseOnlineWindow()
        Try
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Is_Locked = False
                OnlineFenster.Close()
            End If
        Catch ex As Exception
            WriteError("Sub CloseOnlineWindow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the quality control window (IQK) for the results in ds, as child window, or as
    ''' dialog with Modal.
    ''' </summary>
    Friend Sub CreateIQK_Window(ByVal ds As DataSet, ByVal Modal As Boolean)
        Try
            If _IQK_Fenster IsNot Nothing AndAlso Not _IQK_Fenster.IsDisposed Then
                _IQK_Fenster.Close()
            End If
            _IQK_Fenster = New frmIQK
            _IQK_Fenster.SetMyParent = Me
            _IQK_Fenster.Set_Data_Set = ds
            If Modal Then
                _IQK_Fenster.StartPosition = FormStartPosition.CenterScreen
                CheckFormFonts(_IQK_Fenster.Controls, _IQK_Fenster.Text)
                _IQK_Fenster.ShowDialog()
            Else
                _IQK_Fenster.MdiParent = Me
                _IQK_Fenster.StartPosition = FormStartPosition.Manual
                _IQK_Fenster.Location = New Point(0, 0)
                _IQK_Fenster.Show()
                CheckFormFonts(_IQK_Fenster.Controls, _IQK_Fenster.Text)
                _IQK_Fenster.BringToFront()
            End If
        Catch ex As Exception
            WriteError("Sub CreateIQK_Window, Modal = " & Modal.ToString, ex)
        End Try
    End Sub

#End Region

End Class
