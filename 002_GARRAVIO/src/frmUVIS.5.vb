' Reads the program's settings file into this form and its shared settings objects, and falls back
' to built-in defaults when it cannot. ReadSettings first checks that the file exists, then calls
' EncryptIni with False; a False result warns the user and, in high security mode, loads standard
' settings and stops. Otherwise the file is read as XML into a DataSet with a fixed code page. The
' first row of the first table is then copied column by column into objects such as
' _Scan_Settings, _Software, _Printer, _Color_Settings and _DB_Connection, and into the form's
' path fields. Columns checked with Contains get defaults when they are absent, the rest must be
' present, and any exception logs, warns and loads standard settings.
#Region " ### GERAETETYPEN ### "

Partial Friend Class frmUVIS

    Inherits System.Windows.Forms.Form

#Region " --- FILL SETTINGS --- "

    ''' <summary>
    ''' Methode liest Einstellungen aus INI Datei
    ''' </summary>
    Private Sub ReadSettings()

        ' This reads the single settings row from the INI file into the shared settings objects.
        ' Each optional column that is absent gets a fixed default, so older files still load. A
        ' missing file, a failed check or any exception leads to standard settings.
        Dim Meldung As String = String.Empty

        ' A missing file only writes a log entry and loads standard settings. The user gets no
        ' message box.
        If Not IO.File.Exists(IniPfad) Then
            _Log_Writer.WriteLog(" --- ini file " & IniPfad & " not found, read standard settings", 4, 1065)
            'Einstellungen lesen
            Me.ReadStandardSettings()
            ' Exit Sub is needed here because the code below reads the file without checking for
            ' it again. Without it, the XML read would throw and the Catch block would show a
            ' corrupt-file warning for a file that is simply missing.
            Exit Sub
        End If

        ' Declared outside the Try so that the Finally block can clear it on both the normal and
        ' the error path.
        Dim MyDatarow As DataRow = Nothing

        ' Everything from the EncryptIni check to the last column is inside one Try. A failure at
        ' any step, including inside the corrupt-file branch, therefore reaches the same Catch
        ' fallback.
        Try

            ' EncryptIni is called with False before the XML is read and with True once the row is
            ' in memory. A False result from this first call is the only test for a corrupt file.
            ' It does not look at columns or values.
            Dim cryptoTurn As Boolean = EncryptIni(IniPfad, False)
            If Not cryptoTurn Then

                ' The same event goes both to the message writer's Save_Message and to the log.
                ' The security-mode notes further down also go through Save_Message.
                _Writer.Save_Message = "   --- corrupt ini file detected"
                Me._Log_Writer.WriteLog(" --- corrupt ini file detected", 0, 2005)

                'keine verschlüsselte Datei !!
                If _Software.IsSave Then

                    '-----------------------------------------
                    '--- Meldung ausgeben, daß die Datei fehlerhaft ist
                    '----------------------------------------
                    Me.ReadStandardSettings()
                    _Writer.Save_Message = "   --- security mode set to normal, contant system administrator"
                    ' The warning is built from four language entries, each on its own line,
                    ' followed by the quoted path. Its wording therefore depends on the loaded
                    ' language texts and not on this method.
                    Meldung = _lang.GetLangVal("frmUVIS", "CorruptIniFile") & vbNewLine
                    Meldung &= _lang.GetLangVal("frmUVIS", "NotLoad") & vbNewLine
                    Meldung &= _lang.GetLangVal("frmUVIS", "StandardSettings") & vbNewLine
                    Meldung &= _lang.GetLangVal("frmUVIS", "IsSave") & vbNewLine
                    ' The path is quoted so that an empty or space-padded path shows up in the
                    ' message.
                    Meldung &= "'" & IniPfad & "'"

                    ' The box is parented to this form so it appears over the main window.
                    Using _Top_Most_MsgBox As New clsTopMostMessageBox
                        _Top_Most_MsgBox.SetMyParent = Me
                        _Top_Most_MsgBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Warnung"), _
                                            Windows.Forms.MessageBoxButtons.OK,
                                            Windows.Forms.MessageBoxIcon.Exclamation)
                    End Using

                    ' In high security mode nothing from the file is used: standard settings are
                    ' read, the user is warned and the method ends here.
                    Exit Sub
                End If

                'Unter KEINEN UMSTÄNDEN DIE DATEI VERSCHLÜSSELN !!!
                Meldung = _lang.GetLangVal("frmUVIS", "CorruptIniFile") & vbNewLine
                ' In normal security mode the warning uses the TryCorruptFile entry instead of the
                ' NotLoad, StandardSettings and IsSave entries, because the code goes on and tries
                ' to read the file.
                Meldung &= _lang.GetLangVal("frmUVIS", "TryCorruptFile") & vbNewLine
                Meldung &= "'" & IniPfad & "'"

                ' There is no Exit Sub after this box. Control leaves the If block and the same
                ' file is read below, so a file that fails the check can still load if its XML is
                ' readable.
                Using _Top_Most_MsgBox As New clsTopMostMessageBox
                    _Top_Most_MsgBox.SetMyParent = Me
                    _Top_Most_MsgBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Warnung"), _
                                        Windows.Forms.MessageBoxButtons.OK,
                                        Windows.Forms.MessageBoxIcon.Exclamation)
                End Using

            End If

            ' The DataSet and the table are disposed by their Using blocks when reading ends,
            ' normally or through an exception. Nothing read here outlives the method except the
            ' values copied into the settings objects.
            Using SaveDS As New DataSet
                ' The DataSet uses the form's culture for its locale.
                SaveDS.Locale = CI
                ' The code page is fixed. It has to match the encoding used when this file is
                ' written.
                Me._Writer.DS_Read_XML(IniPfad, SaveDS, System.Text.Encoding.GetEncoding("windows-1252"))
                ' Tables(0) and Rows(0) throw if the file holds no table or no row. The Catch
                ' block then warns and reads standard settings.
                Using SettingsTable As DataTable = SaveDS.Tables(0)
                ' Inside this With block each bare .Columns and .Rows refers to the first table.
                ' All the Contains checks below therefore look at the same table the row came
                ' from.
                With SettingsTable
                    ' Adding a column to a table that already has rows fills it with DBNull, so
                    ' the explicit False is needed. Without it, the Boolean conversion of
                    ' Export_All_Scans further down would throw and send the whole load into the
                    ' Catch block.
                    If Not .Columns.Contains("Export_All_Scans") Then
                        .Columns.Add("Export_All_Scans", Type.GetType("System.Boolean"))
                        .Rows(0)("Export_All_Scans") = False
                    End If
                    ' Only the first row is used. Any further rows in the table are ignored.
                    MyDatarow = .Rows(0)

                ' Farbkanäle einlesen
                Dim present_A_Value As Integer = 0
                Dim present_R_Value As Integer = 0
                Dim present_G_Value As Integer = 0
                Dim present_B_Value As Integer = 0

                ' This second EncryptIni call, with True, runs before any column is parsed. A
                ' later parse failure does not skip it.
                cryptoTurn = EncryptIni(IniPfad, True)

                ' These columns, and every other one read without a Contains check, are required.
                ' A missing column, or a DBNull value under CType, throws, and the whole load
                ' falls back to standard settings in the Catch block.
                present_A_Value = CType(MyDatarow("Alpha_Value"), Integer)
                present_R_Value = CType(MyDatarow("R_Value"), Integer)
                present_G_Value = CType(MyDatarow("G_Value"), Integer)
                present_B_Value = CType(MyDatarow("B_Value"), Integer)

                ' ToString turns a DBNull value into an empty string. Text columns read this way
                ' therefore never throw on an empty cell, only on a missing column.
                _MN_User.Company_Name = MyDatarow("Company").ToString

                ' The last test number, file name and path are kept as text exactly as stored,
                ' without the trimming applied to the language columns further down.
                Me.LetzterTest = MyDatarow("LastTestNumber").ToString
                Me.LetzteDatei = MyDatarow("LastSavedFileName").ToString
                Me.LetzterPfad = MyDatarow("LastSavedFilePath").ToString
                ' The display flags are converted with CType on the raw cell value. A stored text
                ' of True or False converts, while text that is not a valid Boolean throws.
                _Draw_Settings.Draw_Gauss = CType(MyDatarow("Draw_Gauss"), Boolean)
                _Draw_Settings.Draw_Zero_Line = CType(MyDatarow("Draw_Zero"), Boolean)
                _Draw_Settings.UseCross = CType(MyDatarow("Use_Cross"), Boolean)
                _Draw_Settings.UseCursorInfo = CType(MyDatarow("Use_Cursor_Info"), Boolean)
                _Draw_Settings.ShowExtinction = CType(MyDatarow("Show_Extinction"), Boolean)
                If .Columns.Contains("Draw_Thick_Line") Then
                    _Draw_Settings.Draw_Thick_Line = CType(MyDatarow("Draw_Thick_Line"), Boolean)
                Else
                    _Draw_Settings.Draw_Thick_Line = True
                End If
                ' Color.FromArgb throws for any channel outside 0 to 255, so one bad channel value
                ' also sends the load into the Catch block.
                _Scan_Settings.Present_Scan_Color = Color.FromArgb(present_A_Value, _
                                                                              present_R_Value, _
                                                                              present_G_Value, _
                                                                              present_B_Value)
                ' The automatic-scale flags and the start, end and interval values are taken as
                ' stored. Nothing here compares them with each other.
                _Scan_Settings.Automatic_Scale_X = CType(MyDatarow("AutomaticScale_X"), Boolean)
                _Scan_Settings.Automatic_Scale_Y = CType(MyDatarow("AutomaticScale_Y"), Boolean)

                _Scan_Settings.Start_Value_X = CType(MyDatarow("StartValue_X"), Double)
                _Scan_Settings.Start_Value_Y = CType(MyDatarow("StartValue_Y"), Double)

                _Scan_Settings.End_Value_X = CType(MyDatarow("EndValue_X"), Double)
                _Scan_Settings.End_Value_Y = CType(MyDatarow("EndValue_Y"), Double)

                _Scan_Settings.Interval_X = CType(MyDatarow("Interval_X"), Double)
                _Scan_Settings.Interval_Y = CType(MyDatarow("Interval_Y"), Double)

                _Scan_Settings.Min_Width = CType(MyDatarow("Min_Width"), Double)
                _Scan_Settings.Overwrite_Scans = CType(MyDatarow("Scan_Overwrite"), Boolean)


                _Scan_Settings.Show_Report = CType(MyDatarow("Show_Report"), Boolean)

                ' Zoom state is not stored. Each load starts unzoomed.
                _Scan_Settings.Is_Zoom_Image = False
                _Scan_Settings.Zoom_Level = 0

                ' This column is always present at this point, because the table was given it, set
                ' to False, right after loading.
                _Scan_Settings.Export_All_Scans = CType(MyDatarow("Export_All_Scans"), Boolean)

                ' When their columns are absent, the printer options default to no hash code,
                ' footer setting 1, no GUID and logo shown. The footer value is an Integer, unlike
                ' the Boolean flags around it.
                If .Columns.Contains("Print_Hash_Code") Then
                    _Printer.PrintHash = CType(MyDatarow("Print_Hash_Code"), Boolean)
                Else
                    _Printer.PrintHash = False
                End If

                If .Columns.Contains("Print_Footer") Then
                    _Printer.PrintFooter = CType(MyDatarow("Print_Footer"), Integer)
                Else
                    _Printer.PrintFooter = 1
                End If

                If .Columns.Contains("Use_GUID") Then
                    _Printer.UseGUID = CType(MyDatarow("Use_GUID"), Boolean)
                Else
                    _Printer.UseGUID = False
                End If

                _Geraet.BenutzterPortName = MyDatarow("Used_Port_Name").ToString

                If .Columns.Contains("Use_Logo") Then
                    _Printer.UseLogo = CType(MyDatarow("Use_Logo"), Boolean)
                Else
                    _Printer.UseLogo = True
                End If

                _Software.ErrorNumber = CType(MyDatarow("Present_Error_Number"), Integer)
                _Software.MessageNumber = CType(MyDatarow("Present_Message_Number"), Integer)

                ' Sprache is assigned here from the required Language column and again further
                ' down after trimming. The later assignment is the one that remains.
                _Software.Sprache = MyDatarow("Language").ToString

                _Software.ShowBioAnwendungen = CType(MyDatarow("Bio_Commands"), Boolean)

                ' The Spezial, IQK, LIS message, GUID and authentication flags all default to True
                ' when their column is absent. A file written before one of these flags existed
                ' therefore leaves that flag set.
                If .Columns.Contains("Spezial_Commands") Then
                    _Software.ShowSpezialAnwendungen = CType(MyDatarow("Spezial_Commands"), Boolean)
                Else
                    _Software.ShowSpezialAnwendungen = True
                End If

                If .Columns.Contains("IQK_Commands") Then
                    _Software.ShowIQKAnwendungen = CType(MyDatarow("IQK_Commands"), Boolean)
                Else
                    _Software.ShowIQKAnwendungen = True
                End If

                If .Columns.Contains("ShowLISMessage") Then
                    _Software.ShowLISMessage = CType(MyDatarow("ShowLISMessage"), Boolean)
                Else
                    _Software.ShowLISMessage = True
                End If

                If .Columns.Contains("GUID_Commands") Then
                    _Software.ShowGUIDAnwendungen = CType(MyDatarow("GUID_Commands"), Boolean)
                Else
                    _Software.ShowGUIDAnwendungen = True
                End If

                If .Columns.Contains("UseAuthentication") Then
                    _Software.UseAuthentication = CType(MyDatarow("UseAuthentication"), Boolean)
                Else
                    _Software.UseAuthentication = True
                End If

                ' Customer_Language falls back to English when absent. A stored value is trimmed,
                ' so " German " becomes "German".
                If .Columns.Contains("Customer_Language") Then
                    _Software.Protokollsprache = MyDatarow("Customer_Language").ToString.Trim
                Else
                    _Software.Protokollsprache = "English"
                End If

                ' Language was already required above, so this Contains check always finds the
                ' column. What it adds is the Trim: a value of only spaces becomes empty here and
                ' is then replaced by English in the check below.
                If .Columns.Contains("Language") Then
                    _Software.Sprache = MyDatarow("Language").ToString.Trim
                Else
                    _Software.Sprache = "English"
                End If

                If .Columns.Contains("ShowStartMessage") Then
                    _Software.ShowStartMessage = CType(MyDatarow("ShowStartMessage"), Boolean)
                Else
                    _Software.ShowStartMessage = True
                End If

                ' The two RALLAVIK flags default to False when absent, while StopASStandard
                ' defaults to True.
                If .Columns.Contains("RALLAVIK_Estimated_Values") Then
                    _Software.RALLAVIK_Estimated_Values = CType(MyDatarow("RALLAVIK_Estimated_Values"), Boolean)
                Else
                    _Software.RALLAVIK_Estimated_Values = False
                End If

                If .Columns.Contains("RALLAVIK_Overwrite_Values") Then
                    _Software.RALLAVIK_Overwrite_Values = CType(MyDatarow("RALLAVIK_Overwrite_Values"), Boolean)
                Else
                    _Software.RALLAVIK_Overwrite_Values = False
                End If

                If .Columns.Contains("StopASStandard") Then
                    _Software.StopASStandard = CType(MyDatarow("StopASStandard"), Boolean)
                Else
                    _Software.StopASStandard = True
                End If

                ' The security flag from the file is only known from here on. The corrupt-file
                ' branch above could not use it.
                _Software.IsSave = CType(MyDatarow("Software_Security"), Boolean)

                _Software.MailIsAllowed = CType(MyDatarow("Mail_Is_Allowed"), Boolean)

                ' The old Save_To_DB flag is mapped: True sets LIMS type 4 and False leaves the
                ' type unchanged. The column is removed from the in-memory table only.
                If .Columns.Contains("Save_To_DB") Then
                    If CType(MyDatarow("Save_To_DB"), Boolean) Then _LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.database
                    .Columns.Remove("Save_To_DB")
                End If

                'Falls Sprache zufällig leer 
                If Me._Software.Sprache = String.Empty Then
                    Me._Software.Sprache = "English"
                End If
                ' The status label marks high security mode. The message text goes to the message
                ' writer.
                If Me._Software.IsSave Then
                    ToolStripStatusLabel18.Visible = True
                    _Writer.Save_Message = "   --- program runs in high security mode"
                Else
                    ToolStripStatusLabel18.Visible = False
                    _Writer.Save_Message = "   --- program runs in normal security mode"

                End If

                ' Window_State defaults to 0. A too-small stored width or height also forces it
                ' back to 0 below, which is why the state is read before the sizes.
                If .Columns.Contains("Window_State") Then
                    _Application_Window_Setting.WindowsState = CType(MyDatarow("Window_State"), Integer)
                Else
                    _Application_Window_Setting.WindowsState = 0
                End If
                If .Columns.Contains("Window_Width") Then
                    _Application_Window_Setting.Width = CType(MyDatarow("Window_Width"), Integer)
                    ' Sizes under 200 pixels are replaced and the window state is reset to 0. For
                    ' example, a stored width of 150 becomes 1024 with state 0. A too-small height
                    ' also becomes 1024, while a missing height column gives 750.
                    If _Application_Window_Setting.Width < 200 Then
                        _Application_Window_Setting.Width = 1024
                        _Application_Window_Setting.WindowsState = 0
                    End If
                Else
                    _Application_Window_Setting.Width = 1024
                End If
                If .Columns.Contains("Window_Height") Then
                    _Application_Window_Setting.Height = CType(MyDatarow("Window_Height"), Integer)
                    If _Application_Window_Setting.Height < 200 Then
                        _Application_Window_Setting.Height = 1024
                        _Application_Window_Setting.WindowsState = 0
                    End If
                Else
                    _Application_Window_Setting.Height = 750
                End If


                ' LastWavelength and Unit are kept as text. They are not converted to numbers
                ' here.
                _Geraet.LetzteWL = MyDatarow("LastWavelength").ToString

                ' NTU_Border is stored as an Integer and defaults to 12 when absent.
                If .Columns.Contains("NTU_Border") Then
                    _Geraet.GetNTUBorder = CType(MyDatarow("NTU_Border"), Integer)
                Else
                    _Geraet.GetNTUBorder = 12
                End If
                _Geraet.Einheit = MyDatarow("Unit").ToString

                If .Columns.Contains("Original_Open_Path") Then
                    Me.OriginalOpenPfad = MyDatarow("Original_Open_Path").ToString
                Else
                    ' Default folders are built by appending a subfolder name to Data_Path, such
                    ' as "\originals" here and "\scans", "\graphics" or "\kinetics" below.
                    Me.OriginalOpenPfad = Me.Data_Path & "\originals"
                End If

                If .Columns.Contains("Original_Save_Path") Then
                    Me.OriginalSavePfad = MyDatarow("Original_Save_Path").ToString
                Else
                    ' The fallback copies the open path read just above. The open path therefore
                    ' has to be assigned first, and the same order holds for the scan and
                    ' statistics pairs below.
                    Me.OriginalSavePfad = Me.OriginalOpenPfad
                End If

                If .Columns.Contains("Scan_Open_Path") Then
                    Me.ScanOpenPfad = MyDatarow("Scan_Open_Path").ToString
                Else
                    Me.ScanOpenPfad = Me.Data_Path & "\scans"
                End If

                If .Columns.Contains("Scan_Save_Path") Then
                    Me.ScanSavePfad = MyDatarow("Scan_Save_Path").ToString
                Else
                    Me.ScanSavePfad = Me.ScanOpenPfad
                End If

                If .Columns.Contains("Scan_Export_Path") Then
                    Me.ScanExportPfad = MyDatarow("Scan_Export_Path").ToString
                Else
                    Me.ScanExportPfad = Me.ScanOpenPfad
                End If

                If .Columns.Contains("Scan_Import_Path") Then
                    Me.ScanImportPfad = MyDatarow("Scan_Import_Path").ToString
                Else
                    Me.ScanImportPfad = Me.ScanOpenPfad
                End If

                If .Columns.Contains("Graphic_Save_Path") Then
                    Me.GraphicSavePfad = MyDatarow("Graphic_Save_Path").ToString
                Else
                    Me.GraphicSavePfad = Me.Data_Path & "\graphics"
                End If


                If .Columns.Contains("Statistik_Save_Path") Then
                    Me.StatistikSavePfad = MyDatarow("Statistik_Save_Path").ToString
                Else
                    Me.StatistikSavePfad = Me.Data_Path & "\methods"
                End If

                If .Columns.Contains("Statistik_Open_Path") Then
                    Me.StatistikOpenPfad = MyDatarow("Statistik_Open_Path").ToString
                Else
                    Me.StatistikOpenPfad = Me.StatistikSavePfad
                End If

                If .Columns.Contains("Standard_Save_Path") Then
                    Me.StandardSavePfad = MyDatarow("Standard_Save_Path").ToString
                Else
                    ' The standard and statistics save paths share the same default folder,
                    ' Data_Path plus "\methods", and Methoden_Pfad further down defaults to it as
                    ' well.
                    Me.StandardSavePfad = Me.Data_Path & "\methods"
                End If

                If .Columns.Contains("Kinetik_Save_Path") Then
                    Me.KinetikSavePfad = MyDatarow("Kinetik_Save_Path").ToString
                Else
                    Me.KinetikSavePfad = Me.Data_Path & "\kinetics"
                End If

                If .Columns.Contains("Bio_Save_Path") Then
                    Me.BioSavePfad = MyDatarow("Bio_Save_Path").ToString
                Else
                    Me.BioSavePfad = Me.Data_Path & "\bio"
                End If

                If .Columns.Contains("Anzeige_Save_Path") Then
                    Me.AnzeigeSavePfad = MyDatarow("Anzeige_Save_Path").ToString
                Else
                    Me.AnzeigeSavePfad = Me.Data_Path & "\protocols"
                End If

                If .Columns.Contains("Bericht_Save_Path") Then
                    Me.BerichtSavePfad = MyDatarow("Bericht_Save_Path").ToString
                Else
                    ' The report path falls back to the display path, so Anzeige_Save_Path has to
                    ' be read first.
                    Me.BerichtSavePfad = Me.AnzeigeSavePfad
                End If

                'Export Daten: 
                If .Columns.Contains("Export_Data_Path") Then
                    Me.ExportDataPath = MyDatarow("Export_Data_Path").ToString
                Else
                    Me.ExportDataPath = Me.Data_Path & "\exports"
                End If

                If .Columns.Contains("DataBase_Path") Then
                    Me.DatenbankPfad = MyDatarow("DataBase_Path").ToString
                Else
                    Me.DatenbankPfad = Me.Data_Path & "\database"
                End If
                ' The database path must end in the file name. "...\database" and "...\database\"
                ' both become "...\database\quariria_db.xml", and a path that already contains
                ' the name anywhere is kept as it is. The search is ordinal, so it is
                ' case-sensitive. An empty path makes Substring(-1) throw, which ends in the Catch
                ' block with standard settings.
                If Me.DatenbankPfad.IndexOf("quariria_db.xml", StringComparison.Ordinal) < 0 Then
                    If Me.DatenbankPfad.Substring(Me.DatenbankPfad.Length - 1) = "\" Then
                        Me.DatenbankPfad &= "quariria_db.xml"
                    Else
                        Me.DatenbankPfad &= "\quariria_db.xml"
                    End If
                End If

                ' The enzyme folder is never read from the file. It is always Data_Path plus
                ' "\enzymes".
                Me.EnzymesPfad = Me.Data_Path & "\enzymes"

                If .Columns.Contains("Brix_Color") Then
                    ' When their columns are absent, the color settings default to 0 for Brix
                    ' color, RGB type and RGB thickness, True for Bradford, False for showing all
                    ' indexes, and "Adobe RGB (1998)" as the RGB text.
                    _Color_Settings.BrixColor = CType(MyDatarow("Brix_Color"), Integer)
                Else
                    _Color_Settings.BrixColor = 0
                End If

                If .Columns.Contains("Is_Bradford") Then
                    _Color_Settings.IsBradford = CType(MyDatarow("Is_Bradford"), Boolean)
                Else
                    _Color_Settings.IsBradford = True
                End If

                If .Columns.Contains("RGB_Type") Then
                    _Color_Settings.RGBType = CType(MyDatarow("RGB_Type"), Integer)
                Else
                    _Color_Settings.RGBType = 0
                End If
                If .Columns.Contains("RGB_Thickness") Then
                    _Color_Settings.RGBThickness = CType(MyDatarow("RGB_Thickness"), Integer)
                Else
                    _Color_Settings.RGBThickness = 0.0
                End If
                If .Columns.Contains("RGB_Text") Then
                    _Color_Settings.RGBText = MyDatarow("RGB_Text").ToString
                Else
                    _Color_Settings.RGBText = "Adobe RGB (1998)"
                End If
                If .Columns.Contains("ShowAllColorIndexes") Then
                    _Color_Settings.ShowAllColorIndexes = CType(MyDatarow("ShowAllColorIndexes"), Boolean)
                Else
                    _Color_Settings.ShowAllColorIndexes = False
                End If


                If .Columns.Contains("SAYBOLT_A") Then
                    ' The values are rounded to four decimals. A stored 45.40004 becomes 45.4.
                    _Color_Settings.SayboltAlpha = Math.Round(CType(MyDatarow("SAYBOLT_A"), Double), 4)
                Else
                    ' The fixed Saybolt values are used only when a column is absent. A stored
                    ' value goes through the four-decimal rounding, so a stored 32.80774 becomes
                    ' 32.8077.
                    _Color_Settings.SayboltAlpha = 45.4
                End If

                If .Columns.Contains("SAYBOLT_B") Then
                    _Color_Settings.SayboltBeta = Math.Round(CType(MyDatarow("SAYBOLT_B"), Double), 4)
                Else
                    _Color_Settings.SayboltBeta = 32.8077
                End If

                If .Columns.Contains("SAYBOLT_T") Then
                    _Color_Settings.SayboltTheta = Math.Round(CType(MyDatarow("SAYBOLT_T"), Double), 4)
                Else
                    _Color_Settings.SayboltTheta = 2.2356
                End If

                ' Farbmodus is an Integer and defaults to 2, while the metameric index flag
                ' defaults to True and the flow cell mode to False.
                If .Columns.Contains("Farbmodus") Then
                    _Color_Settings.Farbmodus = CType(MyDatarow("Farbmodus"), Integer)
                Else
                    _Color_Settings.Farbmodus = 2
                End If

                If .Columns.Contains("ShowMetamericIndex") Then
                    _Color_Settings.ShowMetamericIndex = CType(MyDatarow("ShowMetamericIndex"), Boolean)
                Else
                    _Color_Settings.ShowMetamericIndex = True
                End If

                If .Columns.Contains("FlowCellMode") Then
                    _Color_Settings.FlowCellMode = CType(MyDatarow("FlowCellMode"), Boolean)
                Else
                    _Color_Settings.FlowCellMode = False
                End If

                ' The seven measurement flags, covering the enzyme options and the enzyme, beer
                ' and color cuvette flags, all default to False when their column is absent.
                If .Columns.Contains("Enzyme_Doppel") Then
                    _Messungen.EnzymeDoppel = CType(MyDatarow("Enzyme_Doppel"), Boolean)
                Else
                    _Messungen.EnzymeDoppel = False
                End If

                If .Columns.Contains("Enzyme_Kontrolle") Then
                    _Messungen.EnzymeKontrolle = CType(MyDatarow("Enzyme_Kontrolle"), Boolean)
                Else
                    _Messungen.EnzymeKontrolle = False
                End If

                If .Columns.Contains("Enzyme_Einzeln_Messen") Then
                    _Messungen.EnzymeEinzelnMessen = CType(MyDatarow("Enzyme_Einzeln_Messen"), Boolean)
                Else
                    _Messungen.EnzymeEinzelnMessen = False
                End If

                If .Columns.Contains("Enzyme_New_Order") Then
                    _Messungen.EnzymeNewOrder = CType(MyDatarow("Enzyme_New_Order"), Boolean)
                Else
                    _Messungen.EnzymeNewOrder = False
                End If

                If .Columns.Contains("Enzyme_Kuevetten_Kennung") Then
                    _Messungen.EnzymeKuevettenKennung = CType(MyDatarow("Enzyme_Kuevetten_Kennung"), Boolean)
                Else
                    _Messungen.EnzymeKuevettenKennung = False
                End If

                If .Columns.Contains("Bier_Kuevetten_Kennung") Then
                    _Messungen.BierKuevettenKennung = CType(MyDatarow("Bier_Kuevetten_Kennung"), Boolean)
                Else
                    _Messungen.BierKuevettenKennung = False
                End If

                If .Columns.Contains("Farb_Kuevetten_Kennung") Then
                    _Messungen.FarbKuevettenKennung = CType(MyDatarow("Farb_Kuevetten_Kennung"), Boolean)
                Else
                    _Messungen.FarbKuevettenKennung = False
                End If

                ' When their columns are absent, the connection fields default to an Access setup:
                ' database and table names, a connection string built from Data_Path, and
                ' ConnectionType.MSAccess.
                If .Columns.Contains("Database_Name") Then
                    _DB_Connection.DatabaseName = MyDatarow("Database_Name").ToString
                Else
                    _DB_Connection.DatabaseName = "quariria_uvvis"
                End If

                If .Columns.Contains("Table_Name") Then
                    _DB_Connection.TableName = MyDatarow("Table_Name").ToString
                Else
                    _DB_Connection.TableName = "measurements"
                End If

                If .Columns.Contains("ConStr") Then
                    _DB_Connection.ConnectionString = MyDatarow("ConStr").ToString.Trim
                Else
                    ' For a Data_Path of "C:\Data" the default string ends in "Data
                    ' Source=C:\Data\database\quariria_uvvis.accdb". Data_Path is trimmed first so
                    ' surrounding spaces do not end up in the source path.
                    _DB_Connection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _
                    Me.Data_Path.Trim & "\database\quariria_uvvis.accdb"
                End If

                If .Columns.Contains("ConnectionType") Then
                    _DB_Connection.ConnectionType = CType(MyDatarow("ConnectionType"), Integer)
                Else
                    _DB_Connection.ConnectionType = ConnectionType.MSAccess
                End If

                If .Columns.Contains("Server_Name") Then
                    ' Server, user and password values are taken without trimming, unlike ConStr
                    ' above.
                    _DB_Connection.ServerName = MyDatarow("Server_Name").ToString
                Else
                    _DB_Connection.ServerName = "myServerName"
                End If

                If .Columns.Contains("User_Name") Then
                    _DB_Connection.UserName = MyDatarow("User_Name").ToString
                Else
                    _DB_Connection.UserName = "myUserName"
                End If

                If .Columns.Contains("PWD") Then
                    _DB_Connection.PWD = MyDatarow("PWD").ToString
                Else
                    _DB_Connection.PWD = "myPassword"
                End If


                If .Columns.Contains("Waste_Water_Plant") Then
                    ' The plant name is trimmed and defaults to an empty string when the column is
                    ' absent.
                    Me.WasteWaterPlant = MyDatarow("Waste_Water_Plant").ToString.Trim
                Else
                    Me.WasteWaterPlant = String.Empty
                End If

                ' These run after the path columns above, so the scan open, export and import
                ' paths always equal the scan save path, and the graphics path always becomes
                ' Data_Path with a trailing backslash, whatever the file holds for them.
                Me.ScanOpenPfad = Me.ScanSavePfad
                Me.ScanExportPfad = Me.ScanSavePfad
                Me.ScanImportPfad = Me.ScanSavePfad
                Me.GraphicSavePfad = Me.Data_Path & "\"

                If .Columns.Contains("Methoden_Pfad") Then
                    ' Methoden_Pfad is read after the forced path assignments above, so its stored
                    ' value is kept. When absent it defaults to Data_Path plus "\methods".
                    Me.Methoden_Pfad = MyDatarow("Methoden_Pfad").ToString
                Else
                    Me.Methoden_Pfad = Me.Data_Path & "\methods"
                End If

                ' The older combined columns set both the Excel and OO flags together. Each of the
                ' four properties is assigned again below, with True when its own column is
                ' absent, so the values set here are replaced in every case.
                If .Columns.Contains("SaveClassicExcelFormat") Then
                    _Office_Applications.SaveOriginalExcelFormat = CType(MyDatarow("SaveClassicExcelFormat"), Boolean)
                    _Office_Applications.SaveOriginalOOFormat = CType(MyDatarow("SaveClassicExcelFormat"), Boolean)
                Else
                    _Office_Applications.SaveOriginalExcelFormat = True
                    _Office_Applications.SaveOriginalOOFormat = True
                End If

                If .Columns.Contains("OpenExcelOO") Then
                    _Office_Applications.StartExcelApplication = CType(MyDatarow("OpenExcelOO"), Boolean)
                    _Office_Applications.StartOOApplication = CType(MyDatarow("OpenExcelOO"), Boolean)
                Else
                    _Office_Applications.StartExcelApplication = True
                    _Office_Applications.StartOOApplication = True
                End If

                If .Columns.Contains("SaveOriginalExcelFormat") Then
                    _Office_Applications.SaveOriginalExcelFormat = CType(MyDatarow("SaveOriginalExcelFormat"), Boolean)
                Else
                    _Office_Applications.SaveOriginalExcelFormat = True
                End If

                If .Columns.Contains("SaveOriginalOOFormat") Then
                    _Office_Applications.SaveOriginalOOFormat = CType(MyDatarow("SaveOriginalOOFormat"), Boolean)
                Else
                    _Office_Applications.SaveOriginalOOFormat = True
                End If

                If .Columns.Contains("StartExcelApplication") Then
                    _Office_Applications.StartExcelApplication = CType(MyDatarow("StartExcelApplication"), Boolean)
                Else
                    _Office_Applications.StartExcelApplication = True
                End If

                If .Columns.Contains("StartOOApplication") Then
                    _Office_Applications.StartOOApplication = CType(MyDatarow("StartOOApplication"), Boolean)
                Else
                    _Office_Applications.StartOOApplication = True
                End If

                ' This check runs after the Original_Save_Path fallback. An empty open path is
                ' replaced here, while a save path copied from it earlier stays empty.
                If OriginalOpenPfad = String.Empty Then
                    OriginalOpenPfad = Me.Data_Path & "\originals"
                End If

                ' The row reference is cleared before the table and DataSet are disposed. Finally
                ' clears it again on the error path.
                MyDatarow = Nothing
                End With
                End Using
            End Using 'END DATA

        Catch ex As Exception
            ' Any failure while parsing gets logged, and the user is told that standard settings
            ' are used. Values already assigned before the failure are then overwritten by
            ' ReadStandardSettings.
            Me.WriteError("Sub ReadSettings", ex)
            ' The Catch message uses the CorruptFileFailed and StandardSettings entries. Unlike
            ' the corrupt-file warnings, it does not include the file path.
            Meldung = _lang.GetLangVal("frmUVIS", "CorruptFileFailed") & vbNewLine
            Meldung &= _lang.GetLangVal("frmUVIS", "StandardSettings")
            Using _Top_Most_MsgBox As New clsTopMostMessageBox
                _Top_Most_MsgBox.SetMyParent = Me
                _Top_Most_MsgBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Warnung"), _
                                    Windows.Forms.MessageBoxButtons.OK,
                                    Windows.Forms.MessageBoxIcon.Exclamation)
            End Using


            ReadStandardSettings()
        Finally
            ' Finally clears the row reference in every case: a normal end, the Catch path, or the
            ' early Exit Sub in high security mode, which also lies inside the Try.
            MyDatarow = Nothing
        End Try

    End Sub

#End Region

End Class
#End Region
