' Holds the settings layer of the main form: read-only and validated properties over path and scan
' fields, plus a routine that resets every settings group to defaults. Path setters accept a value
' only when its directory exists. Otherwise they keep the old value or, for the database path,
' fall back to a default under Data_Path. The database setter also passes new or fallback paths on
' to _Quariria_DB_Manager. ReadStandardSettings builds most of its folders from Data_Path, so
' Data_Path must be set before it runs.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Security.Cryptography
Imports GARRAVIO.MyEnums

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region "Class Settings Backing Fields"

#End Region

#Region "Class Settings Properties"

    ''' <summary>
    ''' Returns 0 while _Scans is Nothing, otherwise the array length, so callers can read it before
    ''' any scan exists without a null check.
    ''' </summary>
    Friend ReadOnly Property Get_Scans_Length() As Integer
        Get
            Dim temp_integer As Integer = 0

            If Not _Scans Is Nothing Then
                temp_integer = _Scans.Length
            End If
            Return temp_integer
        End Get
    End Property

    Friend Property Daten_Bank_Path() As String
        Get
            Return DatenbankPfad
        End Get
        Set(ByVal value As String)
            ' The folder part ends at the last backslash. For "C:\data\db.xml", last_index is 7
            ' and path_string is "C:\data". If that folder exists the value is kept; otherwise the
            ' default file under Data_Path replaces it.
            Dim last_index As Integer
            Dim path_string As String
            With _Quariria_DB_Manager
                ' Only backslashes count as separators. "C:/data/db.xml" or a bare "db.xml" has no
                ' backslash, gives -1, and falls to the default path.
                last_index = value.LastIndexOf("\", StringComparison.Ordinal)
                If last_index > -1 Then
                    path_string = value.Substring(0, last_index)
                    If Directory.Exists(path_string) Then
                        DatenbankPfad = value
                        ' The manager is told only when the file does not exist yet. An existing
                        ' file changes DatenbankPfad but leaves the manager's path as it was.
                        If Not File.Exists(DatenbankPfad) Then
                            .Set_New_Path = DatenbankPfad
                        End If
                    Else
                        DatenbankPfad = Data_Path & "\database\quariria_db.xml"
                        .Set_New_Path = DatenbankPfad
                    End If
                Else
                    DatenbankPfad = Data_Path & "\database\quariria_db.xml"
                    .Set_New_Path = DatenbankPfad

                End If
            End With
        End Set
    End Property

    ''' <summary>
    ''' Has no setter, so DatenbankBackupPfad can only change through the field itself.
    ''' </summary>
    Friend ReadOnly Property Daten_Bank_Backup_Pfad() As String
        Get
            Return DatenbankBackupPfad
        End Get
    End Property

    Friend Property Bericht_Save_Path() As String
        Get
            Return BerichtSavePfad
        End Get
        Set(ByVal value As String)
            ' A folder that does not exist is silently ignored and the previous path stays in
            ' effect; no exception or message results.
            If Directory.Exists(value) Then
                BerichtSavePfad = value
            End If
        End Set
    End Property

    Friend Property Export_Data_Path() As String
        Get
            Return ExportDataPath
        End Get
        Set(ByVal value As String)
            ' Same rule as Bericht_Save_Path: the value is assigned only when the directory
            ' already exists.
            If Directory.Exists(value) Then
                ExportDataPath = value
            End If
        End Set
    End Property

#End Region

#Region "Class Settings Methods"

    Private Sub ReadStandardSettings()
        ' One Try covers every assignment. If one step fails, the fields set before it keep their
        ' new values, the later ones stay unchanged, and the error goes to WriteError.
        Try
            LetzterTest = "0"
            LetzteDatei = String.Empty
            LetzterPfad = String.Empty
            _Scan_Settings.Automatic_Scale_X = True
            _Scan_Settings.Automatic_Scale_Y = True
            ' The X range 400 to 650, stepped by Interval_X 50, gives six positions: 400, 450,
            ' 500, 550, 600, 650.
            _Scan_Settings.Start_Value_X = 400
            _Scan_Settings.Start_Value_Y = 0
            _Scan_Settings.End_Value_X = 650
            _Scan_Settings.End_Value_Y = 0
            _Scan_Settings.Interval_X = 50
            _Scan_Settings.Interval_Y = 0.5
            _Scan_Settings.Min_Width = 3
            _Scan_Settings.Overwrite_Scans = False
            _Scan_Settings.Show_Report = False
            _Scan_Settings.Is_Zoom_Image = False
            _Scan_Settings.Zoom_Level = 0
            _Scan_Settings.Present_Scan_Color = Color.Red
            _Scan_Settings.Export_All_Scans = False
            ToolStripStatusLabel18.Visible = False
            _Draw_Settings.Draw_Gauss = False
            _Draw_Settings.Draw_Zero_Line = False
            _Draw_Settings.UseCross = True
            _Draw_Settings.UseCursorInfo = True
            _Draw_Settings.ShowExtinction = True
            _Draw_Settings.Draw_Thick_Line = True
            _Geraet.LetzteWL = "400"
            _Geraet.GetNTUBorder = 12
            _Geraet.Einheit = "mg/l"
            _Software.Sprache = "English"
            _Software.Protokollsprache = "English"
            _Software.MailIsAllowed = True
            _Software.ShowIQKAnwendungen = True
            _Software.ShowSpezialAnwendungen = True
            _Software.ShowGUIDAnwendungen = True
            _Software.ShowBioAnwendungen = True
            _Software.StopASStandard = True
            _Software.UseAuthentication = True
            _Software.ShowStartMessage = True
            _Software.ErrorNumber = 0
            _Software.MessageNumber = 0
            _Software.IsSave = False
            _Software.ShowLISMessage = True
            _Software.HasJalviRo = False
            _Software.HatDrucker = False
            _Software.HasXFarbe = False
            _Software.IsInEditMode = False
            _Software.ShowProgressbar = False
            _Software.UseFontChecker = True
            _Software.RALLAVIK_Estimated_Values = False
            _Software.RALLAVIK_Overwrite_Values = False
            _Software.DateFormat = "yyyy-MM-dd"
            _Software.MNCultureString = "de-DE"
            _Software.MutexName = "09f88c8f-93c7-4a6f-b0c3-b762521ae4b2"
            _Software.TestVersion = String.Empty
            _Software.TimeFormat = "HH:mm:ss"
            _Printer.PrintFooter = 1
            _Printer.UseLogo = True
            _Printer.UseGUID = False
            _Printer.PrintHash = False
            ' This writes the backing field directly, so the Export_Data_Path existence check is
            ' skipped and the folder need not exist yet. If Data_Path ends in a backslash, the
            ' result holds two.
            ExportDataPath = Data_Path & "\exports"
            ' OriginalOpenPfad is not set in this routine, so the save path takes whatever value
            ' it holds at call time.
            OriginalSavePfad = OriginalOpenPfad
            ScanOpenPfad = Data_Path & "\scans"
            ' The scan save, export and import paths all start equal to the scan open path.
            ScanSavePfad = ScanOpenPfad
            ScanExportPfad = ScanOpenPfad
            ScanImportPfad = ScanOpenPfad
            GraphicSavePfad = Data_Path & "\graphics"
            ' The statistics, standard and method paths all point to the same "\methods" folder.
            StatistikSavePfad = Data_Path & "\methods"
            StatistikOpenPfad = StatistikSavePfad
            StandardSavePfad = Data_Path & "\methods"
            Methoden_Pfad = Data_Path & "\methods"
            KinetikSavePfad = Data_Path & "\kinetics"
            BioSavePfad = Data_Path & "\bio"
            AnzeigeSavePfad = Data_Path & "\protocols"
            ' BerichtSavePfad is assigned without the directory check that its property setter
            ' performs.
            BerichtSavePfad = Data_Path & "\protocols"
            EnzymesPfad = Data_Path & "\enzymes"
            WasteWaterPlant = String.Empty
            _DB_Connection.ServerName = "myServerName"
            _DB_Connection.DatabaseName = "myDatabaseName"
            _DB_Connection.TableName = "myTableName"
            ' This uses the ACE OLE DB provider on an Access file under Data_Path. Only here is
            ' Data_Path trimmed before it is concatenated.
            _DB_Connection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Data_Path.Trim & "\database\quariria_uvvis.accdb"
            _DB_Connection.ConnectionType = ConnectionType.MSAccess
            _DB_Connection.PWD = "myPassword"
            _DB_Connection.UserName = "myUserName"
            _Messungen.EnzymeDoppel = False
            _Messungen.EnzymeKontrolle = False
            _Messungen.EnzymeEinzelnMessen = False
            _Messungen.EnzymeKuevettenKennung = False
            _Messungen.EnzymeNewOrder = False
            _Messungen.BierKuevettenKennung = False
            _Messungen.FarbKuevettenKennung = False
            _Office_Applications.HasExcelOffice = False
            _Office_Applications.HasLibreOffice = False
            _Office_Applications.HasOpenOffice = False
            _Office_Applications.UseOpenOffice = False
            _Office_Applications.SaveOriginalExcelFormat = False
            _Office_Applications.SaveOriginalOOFormat = False
            _Office_Applications.StartExcelApplication = False
            _Office_Applications.StartOOApplication = False
            _MN_User.Company_Name = String.Empty
            _Writer.Save_Message = "   --- standard settings loaded"
            _Writer.Save_Message = "   --- program runs in normal security mode"
        Catch ex As Exception
            ' The label passed in identifies this routine in the error log.
            WriteError("Sub Read_Standard_settings", ex)
        End Try
    End Sub

#End Region

End Class
