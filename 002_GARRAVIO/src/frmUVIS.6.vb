' Saves the form's settings to disk as XML so that they can be restored at the next start.
' SaveSettings takes values from the form's own fields and from its settings objects (scan,
' drawing, software, colour, printer, device, measurement, database connection and office
' applications). It puts them into a single-row Settings table, writes that table to IniPfad
' through _Writer.DS_Save_XML with IniCodepage, and then passes the file to EncryptIni. Only after
' that succeeds does it call SaveLIMSSettings, which builds a second DataSet of up to three tables
' and writes and encrypts it as _LIMS.xml under Data_Path. SaveSettings catches every exception,
' logs it through WriteError and does not rethrow, so its caller never learns that a save failed.
#Region "Imports"

Imports System
Imports System.IO
Imports System.IO.StringReader
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Data.DataRow
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.ComponentModel.Component
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.XPath.XPathDocument
Imports System.Xml.XPath.XPathExpression
Imports System.Xml.XPath.XPathNavigator
Imports System.Globalization
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32


#End Region

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region "Definitionen"

#Region "Dateinamen, Pfade"




#End Region

#Region "Speichern von Dateinamen und Pfaden"

#End Region

#Region "Writer Class"
#End Region


#End Region

#Region "Klassen"

#End Region

#Region "Speichern der Einstellungen"

    ''' <summary>
    ''' The steps run in a fixed order: build the schema, fill the one row, delete the old file,
    ''' write, encrypt, and then save the LIMS file. An exception at any step jumps straight to the
    ''' Catch, so none of the later steps run, and that includes SaveLIMSSettings.
    ''' </summary>
    Private Sub SaveSettings()
        '
        'Dieser Sub speichert alle benötigten Einstellungen und Informationen,
        'welche beim Start des Programms wieder abgerufen werden.
        'Alle Einstellungen werden in der Ini-Datei (IniPfad) abgespeichert.
        '
        'Folgende Variablen müssen beim Programmstart für den User zur Verfügung stehen:
        'Firmenname, Username, letzte Testnummer, letzte Wellenlänge,
        'Pfad der letzten gespeicherten Datei, Skalenwerte und Intervalle der X und Y Achse,
        'Automatische Skalierung der X und Y Achse, ob Gausskurve gezeichnet werden soll oder nicht.

        Dim Row As DataRow = Nothing

        Try
            ' The DataSet and the table both stay alive until the write and the encryption are
            ' done, because their End Using blocks close only after those calls.
            Using DS As New System.Data.DataSet
                ' The DataSet and every table in it get the same culture CI, so string comparisons
                ' and conversions inside the DataSet do not depend on the machine's current
                ' culture.
                DS.Locale = CI
                Using SettingsTable As New System.Data.DataTable("Settings")
                    With SettingsTable
                        .Locale = CI
                        'Firmen- und Anwenderdaten sowie letzte Daten speichern
                        .Columns.Add("Company", GetType(System.String))
                        ' The column names defined here are the keys used by the Row("...")
                        ' assignments below. A name that is misspelled there throws an
                        ' ArgumentException and sends the whole save to the Catch, so a new
                        ' setting needs a matching column here and an assignment below.
                        .Columns.Add("Operator", GetType(System.String))
                        .Columns.Add("LastTestNumber", GetType(System.String))
                        .Columns.Add("LastWavelength", GetType(System.String))
                        .Columns.Add("Language", GetType(System.String))
                        .Columns.Add("Unit", GetType(System.String))
                        .Columns.Add("LastSavedFileName", GetType(System.String))
                        .Columns.Add("LastSavedFilePath", GetType(System.String))
                        '------------------------------------------------
                        'Scan bezogene Daten
                        .Columns.Add("AutomaticScale_X", GetType(System.Boolean))
                        .Columns.Add("AutomaticScale_Y", GetType(System.Boolean))
                        ' The X and Y bounds are Double columns. Their values are rounded before
                        ' they are stored, while the intervals are stored unrounded.
                        .Columns.Add("StartValue_X", GetType(System.Double))
                        .Columns.Add("StartValue_Y", GetType(System.Double))
                        .Columns.Add("EndValue_X", GetType(System.Double))
                        .Columns.Add("EndValue_Y", GetType(System.Double))
                        .Columns.Add("Interval_X", GetType(System.Double))
                        .Columns.Add("Interval_Y", GetType(System.Double))
                        ' The error and message numbers are Int32 columns, so the values assigned
                        ' from _Software must convert to an integer, or the assignment throws.
                        .Columns.Add("Present_Error_Number", GetType(System.Int32))
                        .Columns.Add("Present_Message_Number", GetType(System.Int32))
                        .Columns.Add("Alpha_Value", GetType(System.Int32))
                        .Columns.Add("R_Value", GetType(System.Int32))
                        .Columns.Add("G_Value", GetType(System.Int32))
                        .Columns.Add("B_Value", GetType(System.Int32))
                        .Columns.Add("Min_Width", GetType(System.Double))
                        .Columns.Add("Draw_Gauss", GetType(System.Boolean))
                        .Columns.Add("Draw_Zero", GetType(System.Boolean))
                        .Columns.Add("Scan_Overwrite", GetType(System.Boolean))
                        .Columns.Add("Bio_Commands", GetType(System.Boolean))
                        .Columns.Add("Spezial_Commands", GetType(System.Boolean))
                        .Columns.Add("IQK_Commands", GetType(System.Boolean))
                        .Columns.Add("GUID_Commands", GetType(System.Boolean))
                        .Columns.Add("Use_Cross", GetType(System.Boolean))
                        .Columns.Add("Use_Cursor_Info", GetType(System.Boolean))
                        .Columns.Add("Show_Extinction", GetType(System.Boolean))
                        ' No value is assigned to Transmission_Mode below, so this column stays
                        ' DBNull in the saved row.
                        .Columns.Add("Transmission_Mode", GetType(System.Boolean))
                        .Columns.Add("Show_Report", GetType(System.Boolean))
                        '------------------------------------------------
                        .Columns.Add("Original_Open_Path", GetType(System.String))
                        .Columns.Add("Original_Save_Path", GetType(System.String))
                        .Columns.Add("Scan_Open_Path", GetType(System.String))
                        .Columns.Add("Scan_Save_Path", GetType(System.String))
                        .Columns.Add("Scan_Export_Path", GetType(System.String))
                        .Columns.Add("Scan_Import_Path", GetType(System.String))
                        .Columns.Add("Graphic_Save_Path", GetType(System.String))
                        .Columns.Add("Statistik_Save_Path", GetType(System.String))
                        .Columns.Add("Statistik_Open_Path", GetType(System.String))
                        .Columns.Add("Standard_Save_Path", GetType(System.String))
                        .Columns.Add("Kinetik_Save_Path", GetType(System.String))
                        .Columns.Add("Bio_Save_Path", GetType(System.String))
                        .Columns.Add("Anzeige_Save_Path", GetType(System.String))
                        .Columns.Add("Bericht_Save_Path", GetType(System.String))
                        .Columns.Add("Export_Data_Path", GetType(System.String))
                        .Columns.Add("DataBase_Path", GetType(System.String))
                        .Columns.Add("Methoden_Pfad", GetType(System.String))
                        '-------------------------------------------------
                        'Software betreffende Daten
                        .Columns.Add("Software_Security", GetType(System.Boolean))
                        .Columns.Add("Mail_Is_Allowed", GetType(System.Boolean))
                        '-------------------------------------------------
                        .Columns.Add("Use_GUID", GetType(System.Boolean))
                        .Columns.Add("Used_Port_Name", GetType(System.String))
                        '-------------------------------------------------
                        'Farbeinstellungen
                        .Columns.Add("Print_Hash_Code", GetType(System.Boolean))
                        .Columns.Add("RGB_Type", GetType(System.Int32))
                        .Columns.Add("RGB_Text", GetType(System.String))
                        .Columns.Add("RGB_Thickness", GetType(System.Int32))
                        .Columns.Add("Is_Bradford", GetType(System.Boolean))
                        .Columns.Add("DELTA_E", GetType(System.Int32))
                        .Columns.Add("SAYBOLT_A", GetType(System.Double))
                        .Columns.Add("SAYBOLT_B", GetType(System.Double))
                        .Columns.Add("SAYBOLT_T", GetType(System.Double))
                        .Columns.Add("Brix_Color", GetType(System.Int32))
                        ' No value is assigned to ICC_Profile_Path below, so it also stays DBNull
                        ' in the saved row.
                        .Columns.Add("ICC_Profile_Path", GetType(System.String))

                        .Columns.Add("Print_Footer", GetType(System.Int32))
                        .Columns.Add("NTU_Border", GetType(System.Int32))

                        .Columns.Add("Enzyme_Doppel", GetType(System.Boolean))
                        .Columns.Add("Enzyme_Kontrolle", GetType(System.Boolean))
                        .Columns.Add("Enzyme_Einzeln_Messen", GetType(System.Boolean))
                        .Columns.Add("Enzyme_Kuevetten_Kennung", GetType(System.Boolean))
                        .Columns.Add("Enzyme_New_Order", GetType(System.Boolean))
                        .Columns.Add("Farb_Kuevetten_Kennung", GetType(System.Boolean))
                        .Columns.Add("Bier_Kuevetten_Kennung", GetType(System.Boolean))

                        .Columns.Add("Database_Name", GetType(System.String))
                        .Columns.Add("Table_Name", GetType(System.String))
                        .Columns.Add("ConStr", GetType(System.String))
                        ' ConnectionType is stored as an integer, while the other connection
                        ' details, including ConStr and PWD, are stored as strings in the same
                        ' row.
                        .Columns.Add("ConnectionType", GetType(System.Int32))
                        .Columns.Add("Server_Name", GetType(System.String))
                        .Columns.Add("User_Name", GetType(System.String))
                        .Columns.Add("PWD", GetType(System.String))
                        .Columns.Add("UseAuthentication", GetType(System.Boolean))

                        .Columns.Add("ShowAllColorIndexes", GetType(System.Boolean))

                        .Columns.Add("Use_Logo", GetType(System.Boolean))
                        .Columns.Add("Customer_Language", GetType(System.String))

                        ' The window geometry is stored as plain integers. The values come from
                        ' the Select Case and the size checks near the end of the row filling.
                        .Columns.Add("Window_Width", GetType(System.Int32))
                        .Columns.Add("Window_Height", GetType(System.Int32))
                        .Columns.Add("Window_State", GetType(System.Int32))

                        .Columns.Add("ShowStartMessage", GetType(System.Boolean))
                        .Columns.Add("Draw_Thick_Line", GetType(System.Boolean))
                        .Columns.Add("Waste_Water_Plant", GetType(System.String))
                        .Columns.Add("SaveOriginalExcelFormat", GetType(System.Boolean))
                        .Columns.Add("SaveOriginalOOFormat", GetType(System.Boolean))
                        .Columns.Add("StartExcelApplication", GetType(System.Boolean))
                        .Columns.Add("StartOOApplication", GetType(System.Boolean))
                        .Columns.Add("StopASStandard", GetType(System.Boolean))
                        .Columns.Add("Farbmodus", GetType(System.Int32))

                        .Columns.Add("ShowMetamericIndex", GetType(System.Boolean))
                        .Columns.Add("FlowCellMode", GetType(System.Boolean))

                        .Columns.Add("ShowLISMessage", GetType(System.Boolean))
                        .Columns.Add("Export_All_Scans", GetType(System.Boolean))

                        .Columns.Add("RALLAVIK_Estimated_Values", GetType(System.Boolean))
                        .Columns.Add("RALLAVIK_Overwrite_Values", GetType(System.Boolean))

                        ' NewRow gives an empty row with this table's schema. Every column is
                        ' DBNull until it is assigned, and the row is not part of the table until
                        ' Rows.Add is called after all values are set.
                        Row = .NewRow
                        Row("Company") = _MN_User.Company_Name
                        Row("Operator") = _MN_User.User_Name
                        ' LetzterTest, LetzteDatei and LetzterPfad are fields of the form and are
                        ' copied as they are. A Nothing string here is stored as DBNull instead of
                        ' throwing.
                        Row("LastTestNumber") = LetzterTest
                        Row("LastSavedFileName") = LetzteDatei
                        Row("LastSavedFilePath") = LetzterPfad

                        ' Each of the remembered open, save, import and export folders gets its
                        ' own column, so each dialog can start in the last folder the user chose
                        ' for that kind of file.
                        Row("Original_Open_Path") = OriginalOpenPfad
                        Row("Original_Save_Path") = OriginalSavePfad
                        Row("Scan_Open_Path") = ScanOpenPfad
                        Row("Scan_Save_Path") = ScanSavePfad
                        Row("Scan_Export_Path") = ScanExportPfad
                        Row("Scan_Import_Path") = ScanImportPfad
                        Row("Graphic_Save_Path") = GraphicSavePfad
                        Row("Statistik_Save_Path") = StatistikSavePfad
                        Row("Statistik_Open_Path") = StatistikOpenPfad
                        Row("Standard_Save_Path") = StandardSavePfad
                        Row("Kinetik_Save_Path") = KinetikSavePfad
                        Row("Bio_Save_Path") = BioSavePfad
                        Row("Anzeige_Save_Path") = AnzeigeSavePfad
                        Row("Bericht_Save_Path") = BerichtSavePfad

                        Row("Export_Data_Path") = ExportDataPath
                        Row("DataBase_Path") = DatenbankPfad
                        Row("Methoden_Pfad") = Methoden_Pfad

                        ' The scan colour is split into four integer columns (alpha, red, green,
                        ' blue) so that it can be rebuilt from those four numbers. Each component
                        ' lies in 0 to 255.
                        Row("Alpha_Value") = _Scan_Settings.Present_Scan_Color.A

                        Row("R_Value") = _Scan_Settings.Present_Scan_Color.R
                        Row("G_Value") = _Scan_Settings.Present_Scan_Color.G
                        Row("B_Value") = _Scan_Settings.Present_Scan_Color.B

                        Row("Scan_Overwrite") = _Scan_Settings.Overwrite_Scans
                        Row("Show_Report") = _Scan_Settings.Show_Report

                        Row("AutomaticScale_X") = _Scan_Settings.Automatic_Scale_X
                        Row("AutomaticScale_Y") = _Scan_Settings.Automatic_Scale_Y
                        ' X bounds keep one decimal and Y bounds keep three. For example, a start
                        ' value of 350.04 is stored as 350.0, and a Y end value of 0.12345 is
                        ' stored as 0.123.
                        Row("StartValue_X") = System.Math.Round(_Scan_Settings.Start_Value_X, 1)
                        Row("StartValue_Y") = System.Math.Round(_Scan_Settings.Start_Value_Y, 3)
                        Row("EndValue_X") = System.Math.Round(_Scan_Settings.End_Value_X, 1)
                        Row("EndValue_Y") = System.Math.Round(_Scan_Settings.End_Value_Y, 3)
                        Row("Interval_X") = _Scan_Settings.Interval_X
                        Row("Interval_Y") = _Scan_Settings.Interval_Y
                        ' The minimum width keeps two decimals, so 1.2549 is stored as 1.25.
                        Row("Min_Width") = System.Math.Round(_Scan_Settings.Min_Width, 2)

                        Row("Export_All_Scans") = _Scan_Settings.Export_All_Scans

                        ' The drawing flags come from _Draw_Settings and are stored as Booleans
                        ' exactly as they are.
                        Row("Use_Cross") = _Draw_Settings.UseCross
                        Row("Use_Cursor_Info") = _Draw_Settings.UseCursorInfo
                        Row("Show_Extinction") = _Draw_Settings.ShowExtinction

                        Row("Draw_Gauss") = _Draw_Settings.Draw_Gauss
                        Row("Draw_Zero") = _Draw_Settings.Draw_Zero_Line

                        Row("Draw_Thick_Line") = _Draw_Settings.Draw_Thick_Line

                        ' The software flags, the language and the error and message counters all
                        ' come from the single _Software object.
                        Row("Software_Security") = _Software.IsSave
                        Row("Mail_Is_Allowed") = _Software.MailIsAllowed
                        Row("Bio_Commands") = _Software.ShowBioAnwendungen
                        Row("Spezial_Commands") = _Software.ShowSpezialAnwendungen
                        Row("IQK_Commands") = _Software.ShowIQKAnwendungen
                        Row("ShowLISMessage") = _Software.ShowLISMessage
                        Row("GUID_Commands") = _Software.ShowGUIDAnwendungen
                        Row("Present_Error_Number") = _Software.ErrorNumber
                        Row("Present_Message_Number") = _Software.MessageNumber
                        Row("Language") = _Software.Sprache
                        Row("UseAuthentication") = _Software.UseAuthentication

                        Row("Customer_Language") = _Software.Protokollsprache
                        Row("ShowStartMessage") = _Software.ShowStartMessage
                        Row("StopASStandard") = _Software.StopASStandard

                        Row("RALLAVIK_Estimated_Values") = _Software.RALLAVIK_Estimated_Values
                        Row("RALLAVIK_Overwrite_Values") = _Software.RALLAVIK_Overwrite_Values

                        Row("RGB_Type") = _Color_Settings.RGBType
                        Row("RGB_Text") = _Color_Settings.RGBText
                        Row("RGB_Thickness") = _Color_Settings.RGBThickness
                        Row("Is_Bradford") = _Color_Settings.IsBradford
                        ' DELTA_E is always written as 0 and does not depend on _Color_Settings.
                        Row("DELTA_E") = 0
                        Row("SAYBOLT_A") = _Color_Settings.SayboltAlpha
                        Row("SAYBOLT_B") = _Color_Settings.SayboltBeta
                        Row("SAYBOLT_T") = _Color_Settings.SayboltTheta
                        Row("Brix_Color") = _Color_Settings.BrixColor
                        Row("ShowAllColorIndexes") = _Color_Settings.ShowAllColorIndexes
                        Row("Farbmodus") = _Color_Settings.Farbmodus
                        Row("ShowMetamericIndex") = _Color_Settings.ShowMetamericIndex
                        Row("FlowCellMode") = _Color_Settings.FlowCellMode

                        ' The printer options come from _Printer, including the Print_Footer
                        ' integer and the Print_Hash_Code flag.
                        Row("Print_Footer") = _Printer.PrintFooter
                        Row("Print_Hash_Code") = _Printer.PrintHash
                        Row("Use_GUID") = _Printer.UseGUID
                        Row("Use_Logo") = _Printer.UseLogo

                        'Allgemeine Gerätedaten
                        Row("NTU_Border") = _Geraet.GetNTUBorder
                        ' The device values come from _Geraet: the port name, the last wavelength
                        ' and the unit.
                        Row("Used_Port_Name") = _Geraet.BenutzterPortName
                        Row("LastWavelength") = _Geraet.LetzteWL
                        Row("Unit") = _Geraet.Einheit

                        'Meßeinstellungen retten
                        Row("Enzyme_Doppel") = _Messungen.EnzymeDoppel
                        ' The measurement flags for enzyme, colour and beer cuvettes are copied
                        ' from _Messungen one by one.
                        Row("Enzyme_Kontrolle") = _Messungen.EnzymeKontrolle
                        Row("Enzyme_Einzeln_Messen") = _Messungen.EnzymeEinzelnMessen
                        Row("Enzyme_Kuevetten_Kennung") = _Messungen.EnzymeKuevettenKennung
                        Row("Enzyme_New_Order") = _Messungen.EnzymeNewOrder
                        Row("Farb_Kuevetten_Kennung") = _Messungen.FarbKuevettenKennung
                        Row("Bier_Kuevetten_Kennung") = _Messungen.BierKuevettenKennung
                        ' The database connection details from _DB_Connection are stored in this
                        ' same row, so they are written and encrypted together with every other
                        ' setting.
                        Row("Database_Name") = _DB_Connection.DatabaseName
                        Row("Table_Name") = _DB_Connection.TableName
                        Row("ConStr") = _DB_Connection.ConnectionString
                        Row("ConnectionType") = _DB_Connection.ConnectionType
                        Row("Server_Name") = _DB_Connection.ServerName
                        Row("User_Name") = _DB_Connection.UserName
                        Row("PWD") = _DB_Connection.PWD

                        'Window's status (state, height and width)
                        Select Case WindowState
                            ' The window state is mapped to numbers: Normal is 0, Minimized is 1
                            ' and Maximized is 2. This mapping runs before the size checks, which
                            ' can still replace the state with 0.
                            Case FormWindowState.Normal
                                Row("Window_State") = 0
                            Case FormWindowState.Minimized
                                Row("Window_State") = 1
                            Case FormWindowState.Maximized
                                Row("Window_State") = 2
                        End Select

                        ' A width of 200 or less is treated as unusable. For example, a width of
                        ' 1280 is stored unchanged, but a width of 160 is stored as 1024 and the
                        ' state is forced to 0, even if the Select Case wrote 2 for Maximized.
                        If Me.Width > 200 Then
                            Row("Window_Width") = Me.Width
                        Else
                            Row("Window_Width") = 1024
                            Row("Window_State") = 0
                        End If
                        ' Height follows the same rule as width, with 750 as the fallback. If
                        ' either dimension is too small, the saved state becomes Normal.
                        If Me.Height > 200 Then
                            Row("Window_Height") = Me.Height
                        Else
                            Row("Window_Height") = 750
                            Row("Window_State") = 0
                        End If

                        ' Waste_Water_Plant comes from the form's own property, and the four
                        ' office options come from _Office_Applications.
                        Row("Waste_Water_Plant") = Me.WasteWaterPlant
                        Row("SaveOriginalExcelFormat") = _Office_Applications.SaveOriginalExcelFormat
                        Row("SaveOriginalOOFormat") = _Office_Applications.SaveOriginalOOFormat
                        Row("StartExcelApplication") = _Office_Applications.StartExcelApplication
                        Row("StartOOApplication") = _Office_Applications.StartOOApplication

                        ' The row is added only after all of its columns are filled, and the table
                        ' is then added to the DataSet that gets written.
                        .Rows.Add(Row)
                        DS.Tables.Add(SettingsTable)
                        ' The existing ini file is deleted first, so the write starts from a
                        ' missing file. If the file is locked, Delete throws, nothing is written,
                        ' and the Catch logs the error.
                        If IO.File.Exists(Me.IniPfad) Then
                            IO.File.Delete(Me.IniPfad)
                        End If
                        ' The main ini file is written with IniCodepage, while the LIMS file
                        ' always uses windows-1252.
                        _Writer.DS_Save_XML(Me.IniPfad, DS, IniCodepage)
                        ' Encryption runs on the file that was just written, so it must come after
                        ' the write. The True argument is passed exactly as it appears here.
                        EncryptIni(Me.IniPfad, True)
                        Row = Nothing
                    End With
                End Using
            End Using
            ' SaveLIMSSettings builds its own DataSet and has its own Catch, so its failures are
            ' logged there. They reach this Catch only if its own WriteError call throws.
            SaveLIMSSettings()
        Catch ex As Exception
            ' Logging is wrapped in its own Try so that a failure inside WriteError cannot escape
            ' SaveSettings.
            Try
                WriteError("Sub SaveSettings", ex)
            Catch ex1 As Exception
            End Try
        Finally
            ' Row is cleared on every exit path, whether the save succeeded or failed.
            Row = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds one DataSet with three kinds of table. LIMS_SETTINGS always has one row.
    ''' SEND_STANDARD_FIELD has one row per element of StandardFieldsSendTo. ADD_FIELD_NAMES exists
    ''' only when AdditionalFieldsCount is above zero. The DataSet is written to the ini folder
    ''' under Data_Path in windows-1252 and then encrypted. Unlike SaveSettings, this method does
    ''' not delete an existing file before writing.
    ''' </summary>
    Private Sub SaveLIMSSettings()
        '
        'Diese Sub speichert alle benötigten LIMS-Einstellungen,
        'welche beim Start des Programms wieder abgerufen werden.
        'Alle Einstellungen werden in einer Datei abgespeichert, welche "_LIMS.xml" heißt.

        Dim Row As DataRow = Nothing
        ' Inside this method the name Path refers to this local string, so any IO.Path member used
        ' here must be fully qualified.
        Dim Path As String

        Try
            Using DS As New System.Data.DataSet
                DS.Locale = CI
                'Table Lims Settings
                Using LimsTable As New System.Data.DataTable("LIMS_SETTINGS")
                    With LimsTable
                        .Locale = CI
                        .Columns.Add("Type", GetType(System.Int32))
                        .Columns.Add("StartChar", GetType(System.Int32))
                        .Columns.Add("SepChar", GetType(System.Int32))
                        .Columns.Add("EndChar", GetType(System.Int32))
                        .Columns.Add("LineEnd", GetType(System.Int32))
                        .Columns.Add("CheckSum", GetType(System.Boolean))
                        .Columns.Add("CheckSumPos", GetType(System.Int32))
                        .Columns.Add("WebMethod", GetType(System.Int32))
                        .Columns.Add("Server", GetType(System.String))
                        .Columns.Add("Application", GetType(System.String))
                        .Columns.Add("AcronFilePath", GetType(System.String))
                        .Columns.Add("FilePath", GetType(System.String))
                        .Columns.Add("FileName", GetType(System.String))
                        .Columns.Add("COMPort", GetType(System.Int32))
                        .Columns.Add("Baud", GetType(System.Int32))
                        .Columns.Add("DBits", GetType(System.Int32))
                        .Columns.Add("SBits", GetType(System.Int32))
                        .Columns.Add("Parity", GetType(System.Int32))
                        .Columns.Add("Handshake", GetType(System.Int32))
                        .Columns.Add("DTR", GetType(System.Boolean))
                        .Columns.Add("TRS", GetType(System.Boolean))
                        .Columns.Add("AdditionalFields", GetType(System.Int32))
                        .Columns.Add("HTTP_Port", GetType(System.Int32))
                        .Columns.Add("AddCounter", GetType(System.Boolean))
                        .Columns.Add("FieldCount", GetType(System.Int32))
                        .Columns.Add("AllowZeroFields", GetType(System.Boolean))
                        .Columns.Add("UseAlternativeNames", GetType(System.Boolean))
                        .Columns.Add("IncludeColumnName", GetType(System.Boolean))
                        .Columns.Add("SendSingleDataRows", GetType(System.Boolean))
                        .Columns.Add("Dezimaltrennzeichen", GetType(System.String))
                        .Columns.Add("TimerInterval", GetType(System.Int32))
                        .Columns.Add("UseEstimetedMaxValue", GetType(System.Boolean))
                        .Columns.Add("UseEstimetedMinValue", GetType(System.Boolean))
                        .Columns.Add("UseAcronValriablePlace", GetType(System.Boolean))
                        .Columns.Add("UseAcronValriableType", GetType(System.Boolean))
                        .Columns.Add("MaximumWaitTime", GetType(System.Int32))
                        .Columns.Add("DatumIstEinFeld", GetType(System.Boolean))
                        .Columns.Add("Probenahmedatum", GetType(System.Boolean))
                        .Columns.Add("ProbenahmeZeit", GetType(System.Boolean))
                        .Columns.Add("Probenehmer", GetType(System.Boolean))
                        .Columns.Add("ProbeTyp", GetType(System.Boolean))
                        .Columns.Add("IsRemovableDisk", GetType(System.Boolean))
                        .Columns.Add("ChangeSamplePlace", GetType(System.Boolean))
                        .Columns.Add("Encoding", GetType(System.Int32))


                        Row = .NewRow

                        ' Every value comes from _LIMS and must convert to the type of its column.
                        ' A value that cannot be converted throws, and the Catch means no LIMS
                        ' file is written.
                        Row("Type") = Me._LIMS.Type
                        Row("StartChar") = Me._LIMS.StartChar
                        Row("SepChar") = Me._LIMS.SepChar
                        Row("EndChar") = Me._LIMS.EndChar
                        Row("LineEnd") = Me._LIMS.LineEnd
                        Row("CheckSum") = Me._LIMS.CheckSum
                        Row("CheckSumPos") = Me._LIMS.CheckSumPos
                        ' WebMethod is always written as 0 and Application always as "old",
                        ' whatever _LIMS holds.
                        Row("WebMethod") = 0
                        Row("Server") = Me._LIMS.Server
                        Row("Application") = "old"
                        Row("AcronFilePath") = Me._LIMS.AcronFilePath
                        Row("FilePath") = Me._LIMS.FilePath
                        Row("FileName") = Me._LIMS.FileName
                        Row("COMPort") = Me._LIMS.COMPort
                        Row("Baud") = Me._LIMS.Baud
                        Row("DBits") = Me._LIMS.DBits
                        Row("SBits") = Me._LIMS.SBits
                        Row("Parity") = Me._LIMS.Parity
                        Row("Handshake") = Me._LIMS.HandShake
                        Row("DTR") = Me._LIMS.EnableDTR
                        ' The TRS column receives EnableRTS, and HTTP_Port below receives
                        ' TCP_Port. Column and property names differ here, so match them by these
                        ' lines and not by name.
                        Row("TRS") = Me._LIMS.EnableRTS
                        Row("AdditionalFields") = Me._LIMS.AdditionalFieldsCount
                        Row("HTTP_Port") = Me._LIMS.TCP_Port
                        Row("AddCounter") = Me._LIMS.AddCounter
                        Row("FieldCount") = Me._LIMS.FieldCount
                        Row("AllowZeroFields") = Me._LIMS.AllowZeroFields
                        Row("UseAlternativeNames") = Me._LIMS.UseAlternativeNames
                        Row("IncludeColumnName") = Me._LIMS.IncludeColumnName
                        Row("SendSingleDataRows") = Me._LIMS.SendSingleDataRows
                        Row("Dezimaltrennzeichen") = Me._LIMS.Dezimaltrennzeichen
                        Row("TimerInterval") = Me._LIMS.TimerInterval
                        Row("UseEstimetedMaxValue") = Me._LIMS.UseEstimetedMaxValue
                        Row("UseEstimetedMinValue") = Me._LIMS.UseEstimetedMinValue
                        Row("UseAcronValriablePlace") = Me._LIMS.UseAcronValriablePlace
                        Row("UseAcronValriableType") = Me._LIMS.UseAcronValriableType
                        Row("MaximumWaitTime") = Me._LIMS.MaximumWaitTime
                        Row("DatumIstEinFeld") = Me._LIMS.DatumIstEinFeld
                        Row("Probenahmedatum") = Me._LIMS.ProbenahmeDatum
                        Row("ProbenahmeZeit") = Me._LIMS.ProbenahmeZeit
                        Row("Probenehmer") = Me._LIMS.Probenehmer
                        Row("ProbeTyp") = Me._LIMS.Probetyp
                        Row("IsRemovableDisk") = Me._LIMS.IsRemovableDisk
                        Row("ChangeSamplePlace") = Me._LIMS.ChangeSamplePlace
                        Row("Encoding") = Me._LIMS.Encoding

                        ' The single LIMS row is added only after all of its columns are set.
                        .Rows.Add(Row)
                        DS.Tables.Add(LimsTable)
                    End With
                End Using

                'Send Standard Fields
                Using StandardFieldTable As New System.Data.DataTable("SEND_STANDARD_FIELD")
                    With StandardFieldTable
                        .Locale = CI

                        .Columns.Add("StandardField", GetType(System.Boolean))
                        .Columns.Add("StandardFieldSize", GetType(System.Int32))
                        .Columns.Add("StandardFieldPosition", GetType(System.Int32))
                        .Columns.Add("StandardFieldName", GetType(System.String))

                        ' One row is written per element of StandardFieldsSendTo. For example, an
                        ' array of length 5 has an upper bound of 4 and gives rows 0 to 4, while
                        ' an empty array has an upper bound of -1 and gives no rows, though the
                        ' empty table is still added. StandardFieldSize, StandardFieldPosition and
                        ' StandardFieldName are read with the same index, so each must have at
                        ' least as many elements. Otherwise an IndexOutOfRangeException aborts the
                        ' whole LIMS save.
                        For i As Integer = 0 To Me._LIMS.StandardFieldsSendTo.GetUpperBound(0)

                            ' Row is reused as a variable, but each NewRow call creates a separate
                            ' row, so rows that were already added are not overwritten.
                            Row = .NewRow

                            Row("StandardField") = Me._LIMS.StandardFieldsSendTo(i)
                            Row("StandardFieldSize") = Me._LIMS.StandardFieldSize(i)
                            Row("StandardFieldPosition") = Me._LIMS.StandardFieldPosition(i)
                            Row("StandardFieldName") = Me._LIMS.StandardFieldName(i)

                            .Rows.Add(Row)
                        Next
                        ' The table is added even when it has no rows, so SEND_STANDARD_FIELD is
                        ' always present in the file.
                        DS.Tables.Add(StandardFieldTable)
                    End With
                End Using

                'Add Field Names
                If Me._LIMS.AdditionalFieldsCount > 0 Then
                    ' The additional-field table is created only for a positive count, so with
                    ' zero fields the file has no ADD_FIELD_NAMES table at all. With a count of 3,
                    ' rows 0, 1 and 2 are written, so the four additional-field arrays need at
                    ' least three elements each.
                    Using AddFieldTable As New System.Data.DataTable("ADD_FIELD_NAMES")
                        With AddFieldTable
                            .Locale = CI
                            .Columns.Add("FieldName", GetType(System.String))
                            .Columns.Add("AdditionalFieldSize", GetType(System.Int32))
                            .Columns.Add("AdditionalFieldPosition", GetType(System.Int32))
                            .Columns.Add("AdditionalFieldValue", GetType(System.String))

                            For i As Integer = 0 To Me._LIMS.AdditionalFieldsCount - 1
                                Row = .NewRow

                                Row("FieldName") = Me._LIMS.AdditionalFieldName(i)
                                Row("AdditionalFieldSize") = Me._LIMS.AdditionalFieldSize(i)
                                Row("AdditionalFieldPosition") = Me._LIMS.AdditionalFieldPosition(i)
                                Row("AdditionalFieldValue") = Me._LIMS.AdditionalFieldValue(i)
                                .Rows.Add(Row)
                            Next

                            ' This table is added last, after the LIMS and standard-field tables,
                            ' so when it exists it comes third in the DataSet.
                            DS.Tables.Add(AddFieldTable)
                        End With
                    End Using
                End If
                ' The path is built by plain concatenation, so Data_Path is expected to have no
                ' trailing backslash. If it has one, the result contains a doubled separator.
                Path = Data_Path & "\ini\_LIMS.xml"
                ' The encoding is fixed to windows-1252 and does not follow IniCodepage.
                _Writer.DS_Save_XML(Path, DS, System.Text.Encoding.GetEncoding("windows-1252"))
                ' As with the main ini file, encryption runs only after the write has finished, on
                ' the same path.
                EncryptIni(Path, True)
            End Using
        Catch ex As Exception
            ' WriteError is not guarded here. If it throws, the exception leaves this method and,
            ' when SaveSettings is the caller, is logged by its Catch.
            WriteError("Sub SaveLIMSSettings", ex)
        Finally
            ' Row is cleared on every exit path, matching SaveSettings.
            Row = Nothing
        End Try

    End Sub
#End Region


End Class
