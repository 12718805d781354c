' Handles the local method database behind this form and a second list of methods read from the
' connected photometer. The database file at Methodenpfad is loaded into dt1, written back from
' ds1 by SaveDatabase and then passed through MyParent.EncryptIni; backups are made by
' CopyDatabase and brought back by RecoverDatabase, which rotates up to three older copies. The
' right-hand list lives in dt2/ds2, which CreatePhotometerTable rebuilds before
' FillPhotometerTable fills it from _Com1, and which single methods are added to or removed from
' by method number. Get_Left_Method copies the selected grid row into the shared LeftMethod, and
' WriteIntoRightTable reads from it. Every routine logs its own exceptions through WriteError and
' does not rethrow.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.ServiceProcess
Imports System.Management


Partial Friend Class frmMethodCenter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Nothing when the dialog is cancelled, the file is missing or any step throws;
    ''' otherwise it returns the dataset the DB manager builds from the chosen XML file, starting
    ''' the search in MyParent.Kunden_Pfad.
    ''' </summary>
    Private Function LoadCustomerDataset() As DataSet
        Try
            Dim Result As DialogResult = DialogResult.None
            Dim Filename As String = String.Empty
            Using dlg As New OpenFileDialog
                With dlg
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .DefaultExt = "xml"
                    .InitialDirectory = MyParent.Kunden_Pfad
                    .Title = "Kunden-Methodendaten importieren"
                End With

                Result = dlg.ShowDialog

                ' Returning from inside the Using block still disposes the dialog.
                If Result = Windows.Forms.DialogResult.OK Then Filename = dlg.FileName Else Return Nothing
            End Using
            If System.IO.File.Exists(Filename) = True Then
                Return MyParent._Quariria_DB_Manager.Get_Customer_Methods_Data_Set(Filename)
            End If
            Return Nothing
        Catch W As Exception
            WriteError("Function LoadCustomerDataset", W)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears the DELETED flag on every row of dt1 and logs each restored method by the text of
    ''' column 1. The whole database is then saved once. Without rights the routine leaves silently,
    ''' and a DELETED value that CBool cannot convert ends the loop in the handler before anything
    ''' is saved.
    ''' </summary>
    Private Sub RestoreDeleted()
        If MyParent.ShowNoRights = True Then Exit Sub
        Try
            Dim Rec As Integer = 0
            For Rec = 0 To dt1.Rows.Count - 1
                If CBool(dt1.Rows(Rec)("DELETED")) = True Then
                    dt1.Rows(Rec)("DELETED") = False
                    MyParent._Writer.Save_Message = "   --- method " & dt1.Rows(Rec).Item(1).ToString & " restored from pc data base"
                End If
            Next
            DataGrid1.Refresh()
            ' Saving happens after the loop, so one write covers all restored rows.
            SaveDatabase()
            MyParent._Writer.Save_Message = "  --- deleted database entries recovered by " & MyParent._MN_User.User_Name
        Catch W As Exception
            WriteError("Sub RestoreDeleted", W)
        End Try

    End Sub

    ''' <summary>
    ''' With Decrypt False a plain byte copy is made without a rights check; with Decrypt True
    ''' rights are required and a decrypted text copy is written. Both keep the database's file name
    ''' in the chosen folder.
    ''' </summary>
    Private Sub CopyDatabase(ByVal Decrypt As Boolean)
        Try
            Dim Path As String = String.Empty
            Dim Filename As String = String.Empty
            Dim Folder As String = String.Empty
            If Decrypt = True Then
                If MyParent.ShowNoRights = True Then Exit Sub
            End If
            ' The path is split at its last backslash, e.g. C:\Data\methods.xml gives Filename
            ' methods.xml and Folder C:\Data\. If the database file does not exist, both stay
            ' empty.
            If System.IO.File.Exists(Methodenpfad) Then
                Dim i As Integer = Methodenpfad.LastIndexOf("\", StringComparison.Ordinal)
                Filename = Methodenpfad.Substring(i + 1)
                Folder = Methodenpfad.Replace(Filename, String.Empty)
            End If
            Dim FI As frmUVIS.OpenPathResult = MyParent._Writer.GetFolder(MyParent._lang.GetLangVal("frmMethodCenter", "ContextCopyDatabase"), Folder, True)
            ' Only Cancel and Abort stop here; any other dialog result goes on to the copy.
            If FI.Result = DialogResult.Cancel Or FI.Result = DialogResult.Abort Then
                Path = String.Empty
                Exit Sub
            Else
                If Decrypt = True Then
                    Path = FI.Path
                    ' The encrypted text is read as windows-1252 and run through _Encryptor by
                    ' setting Set_Data, calling Decrypt and reading Get_Data, in that order.
                    Dim TT As String = MyParent._Writer.ReadText(Methodenpfad, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
                    MyParent._Encryptor.Set_Data = TT
                    MyParent._Encryptor.Decrypt()
                    TT = MyParent._Encryptor.Get_Data
                    ' The copy keeps the database's file name and encoding.
                    MyParent._Writer.SaveText(TT, IO.Path.Combine(Path, Filename), IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                Else
                    Path = FI.Path
                    ' File.Copy without overwrite throws when the target already exists; the
                    ' handler then logs it and no backup message is written.
                    IO.File.Copy(Methodenpfad, IO.Path.Combine(Path, Filename))
                End If
            End If
            Dim T As String = String.Empty
            ' The log line is written only after the copy succeeded, because an exception jumps
            ' straight to the handler.
            If Decrypt = False Then
                T = "  - backup copy of method database created by " & MyParent._MN_User.User_Name & " at " & IO.Path.Combine(Path, Filename)
                MyParent._Writer.Save_Message = T
            Else
                T = "  - decrypted text copy of method database created by " & MyParent._MN_User.User_Name & " at " & IO.Path.Combine(Path, Filename)
                MyParent._Writer.Save_Message = T
            End If

        Catch W As Exception
            WriteError("Sub CopyDatabase, Decrypt = " & Decrypt.ToString, W)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the database with a file the user picks, keeping up to three earlier versions as
    ''' .old, .old.old and .old.old.old. It then checks the result with EncryptIni and reloads dt1
    ''' and the grid.
    ''' </summary>
    Private Sub RecoverDatabase()
        Dim Result As DialogResult = Windows.Forms.DialogResult.None
        Try
            If MyParent.ShowNoRights = True Then Exit Sub
            Dim Datenbankdatei, Filename, T As String
            Datenbankdatei = String.Empty
            Filename = String.Empty
            Using dlg As New OpenFileDialog
                Dim i As Integer = Methodenpfad.LastIndexOf("\", StringComparison.Ordinal)
                ' Datenbankdatei holds the file name here. Removing it from Methodenpfad leaves the
                ' directory used as the dialog's start.
                Datenbankdatei = Methodenpfad.Substring(i + 1)
                Dim Folder As String = Methodenpfad.Replace(Datenbankdatei, String.Empty)
                ' Falls back to frmUVIS.Data_Path when the database's folder no longer exists.
                If IO.Directory.Exists(Folder) = True Then dlg.InitialDirectory = Folder Else dlg.InitialDirectory = frmUVIS.Data_Path
                dlg.CheckFileExists = True
                dlg.CheckPathExists = True
                dlg.Multiselect = False
                dlg.DefaultExt = "*.xml"
                dlg.Title = MyParent._lang.GetLangVal("frmMethodCenter", "RecoverDatabase")

                Result = dlg.ShowDialog

                ' Only Cancel and Abort leave; OK continues with the chosen file name.
                If Result = Windows.Forms.DialogResult.Cancel Or Result = Windows.Forms.DialogResult.Abort Then
                    Exit Sub
                Else
                    Filename = dlg.FileName

                End If
            End Using

            If IO.File.Exists(Filename) = True Then
                ' The chosen file is read first, as it may be the database or one of its copies.
                ' Older copies then shift one step before it is written in: .old.old goes
                ' to .old.old.old, .old to .old.old, and the current file to .old. This order
                ' frees each target first, because the two copies that follow do not overwrite and
                ' would throw if their target still existed.
                Dim Inhalt() As Byte = IO.File.ReadAllBytes(Filename)
                If IO.File.Exists(Methodenpfad & ".old.old") = True Then
                    IO.File.Copy(Methodenpfad & ".old.old", Methodenpfad & ".old.old.old", True)
                    IO.File.Delete(Methodenpfad & ".old.old")
                End If
                If IO.File.Exists(Methodenpfad & ".old") = True Then
                    IO.File.Copy(Methodenpfad & ".old", Methodenpfad & ".old.old")
                    IO.File.Delete(Methodenpfad & ".old")
                End If
                If IO.File.Exists(Methodenpfad) = True Then
                    IO.File.Copy(Methodenpfad, Methodenpfad & ".old")
                    IO.File.Delete(Methodenpfad)
                End If
                IO.File.WriteAllBytes(Methodenpfad, Inhalt)
            Else
                ' Execution goes on after the beep, so the log line and the check below still run
                ' against whatever database file is present.
                Beep()
            End If
            T = "  --- backup copy of method database recovered by " & MyParent._MN_User.User_Name & " from " & Filename
            MyParent._Writer.Save_Message = T
            ' EncryptIni is called with False on the new file, and its Boolean result chooses the
            ' branch. On False the failure is logged and, when _Software.IsSave is set, the user
            ' is told and the file is deleted; OpenDataFile runs in both branches.
            Dim Success As Boolean = MyParent.EncryptIni(Methodenpfad, False)
            If Success = False Then
                MyParent._Writer.Save_Message = "   --- method file is corrupted / externally changed"
                If MyParent._Software.IsSave Then
                    T = MyParent._lang.GetLangVal("frmMethodCenter", "CorruptDataFile2") & vbNewLine
                    T += "'" & Methodenpfad & "'"
                    System.Windows.Forms.MessageBox.Show(T, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                    IO.File.Delete(Methodenpfad)
                    MyParent._Writer.Save_Message = "   --- method file deleted due to security settings"
                End If
                OpenDataFile()
            Else
                ' The recovered file is reread into the shared methods, which OpenDataFile shows.
                Dim Gelesen As DataTable = MyParent._Quariria_DB_Manager.Get_Customer_Methods_Data_Set(Methodenpfad).Tables(0)
                ' Clearing before Merge replaces the rows, so recovered methods do not sit next to
                ' the previous ones as duplicates.
                dt1.Rows.Clear() : dt1.Merge(Gelesen)
                OpenDataFile()
            End If
        Catch W As Exception
            WriteError("Sub RecoverDatabase", W)
        Finally
            Result = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Removes the dt2 row at index R; an index out of range throws and is only logged.
    ''' </summary>
    Private Sub RemoveRightTableRow(ByVal R As Integer)
        Dim r2 As DataRow = Nothing
        Try

            r2 = dt2.Rows(R)
            dt2.Rows.Remove(r2)
        Catch W As Exception
            WriteError("Sub RemoveRightTableRow, R = " & R.ToString(CI), W)
        Finally
            r2 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first dt2 row whose column 0, read as text, equals MethodNo. Because that column
    ''' is Int32, "7" matches and "07" does not. The loop stops after the first match, so the
    ''' shifted indices from the removal are never used.
    ''' </summary>
    Private Sub RemoveFromRightTable(ByVal MethodNo As String)
        Dim r2 As DataRow = Nothing
        ' An empty table returns before the loop and before the grid is rebound.
        If dt2.Rows.Count - 1 < 0 Then Exit Sub
        Try
            Dim i As Integer = 0
            For i = 0 To dt2.Rows.Count - 1
                r2 = dt2.Rows(i)
                If r2.Item(0).ToString = MethodNo Then
                    RemoveRightTableRow(i)
                    Exit For
                End If
            Next
            DataGrid2.DataSource = dt2
            DataGrid2.Refresh()
        Catch W As Exception
            WriteError("Sub RemoveFromRightTable, MethodNo = " & MethodNo, W)
        Finally
            r2 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends one dt2 row from LeftMethod in column order number, name, unit, form, matching
    ''' CreatePhotometerTable. The name is cut to 15 characters, e.g. "Nitrate high range" becomes
    ''' "Nitrate high ra". A method number that cannot become Int32 throws on assignment, so no row
    ''' is added.
    ''' </summary>
    Private Sub WriteIntoRightTable()

        Dim r2 As DataRow = Nothing

        Try
            r2 = dt2.NewRow
            r2.Item(0) = LeftMethod.MethodNumber
            If LeftMethod.MethodName.Length > 15 Then
                r2.Item(1) = LeftMethod.MethodName.Substring(0, 15)
            Else
                r2.Item(1) = LeftMethod.MethodName
            End If
            r2.Item(2) = LeftMethod.Unit
            r2.Item(3) = LeftMethod.Form
            dt2.Rows.Add(r2)

        Catch W As Exception
            WriteError("Sub WriteIntoRightTable", W)
        Finally
            r2 = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Removes grid rows whose second cell is blank after trimming. i advances only when a row is
    ''' kept, because a removal moves the next row into position i. The loop stops when i reaches
    ''' Count - 1, so the last row is never examined. A grid with no rows, or a cell with no value,
    ''' throws and ends the pass in the handler.
    ''' </summary>
    Private Sub RemoveEmptyLines(ByVal T As DataGridView)

        Dim i As Integer
        Dim r As DataGridViewRow = Nothing
        i = 0
        Dim MNumber As String = String.Empty

        Try
            Do
                r = T.Rows(i)
                If Not r Is Nothing Then
                    MNumber = r.Cells(1).Value.ToString.Trim
                    If MNumber = String.Empty Then T.Rows.Remove(r) Else i += 1
                End If

            Loop Until i >= T.Rows.Count - 1
        Catch W As Exception
            WriteError("Sub RemoveEmptyLines", W)
        Finally
            r = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each call discards the old ds2/dt2 and builds an empty four-column table bound to DataGrid2.
    ''' dt2 is not added to ds2 here; FillPhotometerTable does that after filling it.
    ''' </summary>
    Private Sub CreatePhotometerTable()

        Try
            ds2 = New DataSet
            ds2.Locale = CI

            dt2 = New DataTable
            dt2.Locale = CI
            dt2.Columns.Add("Nummer", Type.GetType("System.Int32"))
            dt2.Columns.Add("Name", Type.GetType("System.String"))
            dt2.Columns.Add("Unit", Type.GetType("System.String"))
            dt2.Columns.Add("Form", Type.GetType("System.String"))

            dt2.AcceptChanges()
            ds2.AcceptChanges()
            DataGrid2.DataSource = dt2
            DataGrid2.Refresh()

        Catch W As Exception
            WriteError("Sub CreatePhotometerTable", W)
        End Try
    End Sub

    ''' <summary>
    ''' GetMetList gives method numbers separated by semicolons. A trailing semicolon is dropped
    ''' first so Split yields no empty last entry, e.g. "12;15;" becomes "12;15" and then {"12",
    ''' "15"}. Each number is then queried with GetMet while PortIsActive is True, and the Finally
    ''' block resets the flag even after a failure. With an empty list dt2 stays bound but is not
    ''' added to ds2.
    ''' </summary>
    Private Sub FillPhotometerTable()
        CreatePhotometerTable()

        Dim MLines As String = MyParent._Com1.GetMetList

        Dim MetList() As String = Nothing
        Dim Mets() As String = Nothing
        Dim HL As String = String.Empty

        Dim i As Integer = 0
        Try
            If Not MLines = String.Empty Then
                If MLines.Substring(MLines.Length - 1, 1) = ";" Then
                    MLines = MLines.Substring(0, MLines.Length - 1)
                End If
                MetList = MLines.Split(";"c)
                MyParent._Software.PortIsActive = True
                For i = 0 To MetList.GetUpperBound(0)
                    If Not MetList(i) = String.Empty Then
                        HL = MyParent._Com1.GetMet(MetList(i))
                        Mets = HL.Split(";"c)
                        ' An upper bound above 8 means at least ten fields, which index 9 needs.
                        ' Fields 0, 1, 8 and 9 supply number, name, unit and form.
                        If Mets.GetUpperBound(0) > 8 Then
                            ' A reply that cannot be stored, such as a non-numeric number for the
                            ' Int32 column, is logged and skipped while the other methods still
                            ' load.
                            Try
                                dr2 = dt2.NewRow
                                dr2.Item(0) = Mets(0)
                                dr2.Item(1) = Mets(1)
                                dr2.Item(2) = Mets(8)
                                dr2.Item(3) = Mets(9)
                                dt2.Rows.Add(dr2)
                            Catch W As Exception
                                WriteError("Sub FillPhotometerTable (i)", W)
                            End Try
                        End If
                    End If
                Next
                MyParent._Software.PortIsActive = False
                ds2.Tables.Add(dt2)

            End If
            PrepareDatagrid2()
            ' In customer mode 0 the filled list is exported right away.
            If MyParent._Is_Customer_Mode = 0 Then ExportCustomerData()
        Catch W As Exception
            WriteError("Sub FillPhotometerTable (II)", W)
        Finally
            MyParent._Software.PortIsActive = False
            MetList = Nothing
            Mets = Nothing
            MetList = Nothing
            Mets = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the old file, writes ds1 as windows-1252 XML and then calls EncryptIni with True on
    ''' that file. The plain file must exist before that call, so the order cannot change. Failures
    ''' are only logged.
    ''' </summary>
    Private Sub SaveDatabase()
        Try

            If IO.File.Exists(Methodenpfad) Then IO.File.Delete(Methodenpfad)
            ds1.AcceptChanges()
            MyParent._Writer.DS_Save_XML(Methodenpfad, ds1, System.Text.Encoding.GetEncoding("windows-1252"))
            MyParent.EncryptIni(Methodenpfad, True)

        Catch W As Exception
            WriteError("Sub SaveDatabase", W)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the grid row by column name into LeftMethod and mirrors selected fields into the
    ''' Hinweisfenster labels. Cell 0 becomes LastMethodIndex. A cell that CStr or CInt cannot
    ''' convert stops the copy at that field, so later fields keep the previous method's values.
    ''' </summary>
    Private Sub Get_Left_Method(ByVal r As DataGridViewRow)
        Try
            LastMethodIndex = CInt(r.Cells(0).Value)
            Hinweisfenster.lblIndex.Text = LastMethodIndex.ToString(CI)

            LeftMethod.MethodNumber = CStr(r.Cells("Method_NUMBER").Value)
            Hinweisfenster.Text = MyParent._lang.GetLangVal("frmMethodCenter", "Hinweisfenster") & " " & LeftMethod.MethodNumber
            LeftMethod.MethodName = CStr(r.Cells("Method_NAME").Value)
            Hinweisfenster.lblName.Text = LeftMethod.MethodName

            LeftMethod.MethodType = CStr(r.Cells("Method_TYPE").Value)

            LeftMethod.CalculationType = CStr(r.Cells("CALCULATION_TYPE").Value)        ' Methodenart: Photometer, Photometer + Kinetik
            LeftMethod.Wavelength1 = CStr(r.Cells("WAVELENGTH_1").Value)
            Hinweisfenster.lblWL1.Text = LeftMethod.Wavelength1

            LeftMethod.Wavelength2 = CStr(r.Cells("WAVELENGTH_2").Value)
            Hinweisfenster.lblWL2.Text = LeftMethod.Wavelength2

            LeftMethod.Wavelength3 = CStr(r.Cells("WAVELENGTH_3").Value)
            Hinweisfenster.lblWL3.Text = LeftMethod.Wavelength3

            LeftMethod.Wavelength4 = CStr(r.Cells("WAVELENGTH_4").Value)
            Hinweisfenster.lblWL4.Text = LeftMethod.Wavelength4

            LeftMethod.Unit = CStr(r.Cells("UNIT").Value)
            Hinweisfenster.lblUnit.Text = LeftMethod.Unit

            LeftMethod.Form = CStr(r.Cells("FORM").Value)
            Hinweisfenster.lblForm.Text = LeftMethod.Form

            LeftMethod.Cuvette = CStr(r.Cells("CUVETTE").Value)
            LeftMethod.F0 = CStr(r.Cells("F0").Value)
            LeftMethod.F1 = CStr(r.Cells("F1").Value)
            LeftMethod.F2 = CStr(r.Cells("F2").Value)
            LeftMethod.F3 = CStr(r.Cells("F3").Value)
            LeftMethod.F4 = CStr(r.Cells("F4").Value)
            LeftMethod.Range1 = CStr(r.Cells("RANGE_1").Value)
            LeftMethod.Range2 = CStr(r.Cells("RANGE_2").Value)
            LeftMethod.Decimals = CStr(r.Cells("DECIMALS").Value)


            LeftMethod.Direction = CStr(r.Cells("DIRECTION").Value)
            LeftMethod.Correction = CStr(r.Cells("CORRECTION").Value)

            LeftMethod.Time1 = CStr(r.Cells("TIME_1").Value)
            LeftMethod.Time2 = CStr(r.Cells("TIME_2").Value)

            LeftMethod.IsScanKinetic = CStr(r.Cells("IS_SCAN_CINETIC").Value)
            LeftMethod.ScanKineticNumber = CStr(r.Cells("SCAN_CINETIC_NUMBER").Value)
            Hinweisfenster.lblNo.Text = LeftMethod.ScanKineticNumber
            LeftMethod.ScanKineticTime = CStr(r.Cells("SCAN_CINETIC_TIME").Value)
            Hinweisfenster.lblInt.Text = LeftMethod.ScanKineticTime

            ' Rows with more than 27 cells carry TURBIDITY and BARCODE; shorter rows get "0" and 0
            ' instead.
            If r.Cells.Count > 27 Then
                LeftMethod.MeasureTurbidity = CStr(r.Cells("TURBIDITY").Value)
                LeftMethod.BAR_Code_Number = CInt(r.Cells("BARCODE").Value)
            Else
                LeftMethod.MeasureTurbidity = "0"
                LeftMethod.BAR_Code_Number = 0
            End If


            ' A value of "" or a single space becomes "0" for unit and form and "unknown" for the
            ' name.
            If LeftMethod.Unit = String.Empty Or LeftMethod.Unit = " " Then LeftMethod.Unit = "0"
            If LeftMethod.Form = String.Empty Or LeftMethod.Form = " " Then LeftMethod.Form = "0"
            If LeftMethod.MethodName = String.Empty Or LeftMethod.MethodName = " " Then LeftMethod.MethodName = "unknown"
            ' Decimal commas become points, e.g. "1,25" becomes "1.25".
            LeftMethod.ScanKineticTime = LeftMethod.ScanKineticTime.Replace(",", ".")
            LeftMethod.F0 = LeftMethod.F0.Replace(",", ".")
            LeftMethod.F1 = LeftMethod.F1.Replace(",", ".")
            LeftMethod.F2 = LeftMethod.F2.Replace(",", ".")
            LeftMethod.F3 = LeftMethod.F3.Replace(",", ".")
            LeftMethod.F4 = LeftMethod.F4.Replace(",", ".")
            LeftMethod.Range1 = LeftMethod.Range1.Replace(",", ".")
            LeftMethod.Range2 = LeftMethod.Range2.Replace(",", ".")

            If LeftMethod.MethodType = "0" And LeftMethod.F2 = "0" And LeftMethod.F3 = "0" And LeftMethod.F4 = "0" Then LeftMethod.CalculationType = "0"
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" Then LeftMethod.CalculationType = "1"
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" And LeftMethod.F3 <> "0" Then LeftMethod.CalculationType = "2"
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" And LeftMethod.F3 <> "0" And LeftMethod.F4 <> "0" Then LeftMethod.CalculationType = "3"


            ' A non-numeric type throws here and is logged. The button is enabled only for types
            ' 2, 3 and 4; every other value keeps the False set on the next line.
            Dim Methodentyp As Integer = CInt(LeftMethod.MethodType.Trim)
            cmdAusführen.Enabled = False
            If Methodentyp = 0 Then cmdAusführen.Enabled = False
            If Methodentyp = 1 Then cmdAusführen.Enabled = False
            If Methodentyp > 4 Then cmdAusführen.Enabled = False

            If Methodentyp = 2 Then cmdAusführen.Enabled = True
            If Methodentyp = 3 Then cmdAusführen.Enabled = True
            If Methodentyp = 4 Then cmdAusführen.Enabled = True

        Catch W As Exception
            WriteError("Sub Get_Left_Method, r = " & r.ToString, W)
        End Try
    End Sub


End Class
