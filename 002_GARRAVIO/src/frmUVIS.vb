' Holds the state of the main form frmUVIS as fields only: menu and status controls wired for
' events, file and folder path strings, Boolean flags, references to the other forms it can open,
' datasets, helper class instances, numeric constants and settings objects. The Imports let the
' rest of the class use module, OpenOffice, Excel interop, file I/O, cryptography, printing and
' threading members without qualifying them. The only fields given a value here are the timer, the
' colour array, the code page, the culture and the constants, so every other reference field is
' Nothing until code elsewhere in the class assigns it. Friend fields can be read and set by other
' code in the same assembly, while Private ones are reachable only from frmUVIS itself, across all
' its partial parts.
Imports GARRAVIO.basMain
Imports GARRAVIO.Methods
Imports GARRAVIO.OpenOffice
Imports GARRAVIO.clsOnline

Imports GARRAVIO.clsDirectory
Imports GARRAVIO.InOut.ArrayInOut
Imports GARRAVIO.InOut.DirectoryFileInOut
Imports GARRAVIO.InOut.ProcessUVISParameters
Imports GARRAVIO.OpenOfficeAutoCatch

Imports Microsoft.Office.Interop
Imports System.IO.Directory
Imports System.IO.File
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography

Imports System.Drawing.Printing
Imports System.Threading
Imports SoftCircuits

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmUVIS
	Inherits System.Windows.Forms.Form

    '=== Controls

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods of this class bind to these items' events with a Handles clause;
    ''' assigning a new instance to the field moves those handlers to it, and setting it to Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents mnJalviRo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstlstScanExport3 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mn_Oautosampler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnEncryptor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnEncrypt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnDecrypt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnFP100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnDailyReport As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Printing with this document raises its PrintPage event once per page until the handler sets
    ''' HasMorePages to False, so any page handler bound to it decides how many pages come out.
    ''' </summary>
    Friend WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnExportMethods As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnImportMethods As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel20 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnQUARIRIADaten2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnScanEinstellungen2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel21 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnScanDivision As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnSimulateScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnResolutionEnhancement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnRightsReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnImportOriginals As System.Windows.Forms.ToolStripMenuItem

	'==============================

    Private tmpStartTime As DateTime
    ''' <summary>
    ''' These strings start as Nothing, so calling a member such as Length on one before it is
    ''' assigned throws NullReferenceException.
    ''' </summary>
    Private COM_Auflistung As String
    Private ExternalKey As String
    Private XMLencoding As String
    Private LetzteGUID As String
    Private WasteWaterPlant As String

    ' Applicationpaths

    Private SampleListPath As String
    ''' <summary>
    ''' Each path field is a plain String with no check of its own; whether it names an existing
    ''' file or folder depends on the code that assigns and uses it.
    ''' </summary>
    Private PhosphatPfad As String
    Private ScanOpenPfad As String
    Private ScanSavePfad As String
    Private ScanExportPfad As String
    Private ScanImportPfad As String
    Private UploadPath As String
    Private DatabaseMatchingTablePath As String
    Private IniPfad As String
    Private ScanMethodPfad As String
    Private InternetPfad As String
    Private ExclusionsPath As String
    Private KeyPath As String
    Private InitialerCOMPfad As String
    Private AdressPfad As String
    Private ScanFavoritenPfad As String
    Private InfoFile As String
    Private Methoden_Pfad As String
    Private netCDFLOGPath As String
    Private StatistikSavePfad As String
    Private StatistikOpenPfad As String
    Private StandardSavePfad As String
    Private OriginalOpenPfad As String
    Private OriginalSavePfad As String
    Private AnzeigeSavePfad As String
    Private BerichtSavePfad As String
    Private QuarantaenePfad As String
    Private KundenPfad As String
    Private EncryptorOpenPath As String
    Private LanguagePfad As String
    Private GraphicSavePfad As String
    Private KinetikSavePfad As String
    Private BioSavePfad As String
    Private EnzymesPfad As String
    Private DatenbankPfad As String
    Private DatenbankBackupPfad As String
    Private NanocheckPfad As String
    Private GUIDPfad As String
    Private Bierpfad As String
    Private LogoPfad As String
    Private ExportDataPath As String
    Private AlternativeLimsNamesPath As String
    Private AlternativeLimsPlacesPath As String
    ''' <summary>
    ''' Like FNames and ProtokollHeader below, this array is Nothing until assigned, so For Each or
    ''' indexing on it before then throws NullReferenceException.
    ''' </summary>
    Private Exclusions As String()
    Private LetzterTest As String
    Private LetzteDatei As String
    Private LetzterPfad As String
    Private tmpStickPath As String
    Private FNames As String()
    Private ProtokollHeader As String()

    ''' <summary>
    ''' These flags are shared with other code in the assembly and each is False until set, so a
    ''' reader cannot tell a flag that was never set from one that was cleared.
    ''' </summary>
    Friend _LIS_Export_Runs As Boolean
    Friend _Intermedia_OnlineMode As Boolean
    Friend _Perform_Scan As Boolean
    Friend _Zero_Scan_Performed As Boolean
    Friend _Make_New_Com As Boolean
    Friend _Is_2_mm As Boolean
    Friend _Is_Original As Boolean

    ''' <summary>
    ''' These flags are visible only inside frmUVIS and, like the Friend ones, start as False.
    ''' </summary>
    Private NanocheckIstAbgelaufen As Boolean
    Private NeueMethodeIstGespeichert As Boolean
    Private NeueMethodeIstInDatenbank As Boolean
    Private ForceDelete As Boolean
    Private FarbtafelIstOpen As Boolean
    Private IstNeuesDatum As Boolean
    ''' <summary>
    ''' Nothing until allocated; once allocated, every element starts as False.
    ''' </summary>
    Private ScansToPrint As Boolean()


    '============================== Formulari

    Friend _LIMS_Fenster As frmDBLIMS
    Friend _Einstellungen_Fenster As frmEinstellungen
    Friend _Wartungs_Fenster As frmKennlinien
    Friend _LOG_Fenster As frmLOG
    Friend _Delta_Fenster As frmDeltaanalyse
    Friend _Methoden_Fenster As frmMethodCenter

    Friend _Scan_Fenster As frmScan

    Friend _MNMessage As frmMNMessage
    Friend _Nano_Anzeige_Fenster As frmNanocheck_2
    Friend _Warten_Fenster As frmWarten
    Friend _Nano_Fenster As frmNanocheck
    Friend _Wechsler_Fenster As frmProbenwechsler
    Friend _IQK_Fenster As frmIQK
    Friend _Standard_Fenster As frmStandard
    Friend _Farben_Fenster As frmFarbe

    ''' <summary>
    ''' Private counterparts of the form references above, reachable only from frmUVIS.
    ''' </summary>
    Private OnlineFenster As frmOnline
    Private StatistikFenster As frmStatistik
    Private BioFenster As frmBioanalytik
    Private BerichtFenster As frmBericht
    Private ExperimentFenster As frmExperiment
    Private InfoFenster As frmInfo
    Private KinetikFenster As frmKinetik
    Private SimpleKinetikFenster As frmSimpleKinetik
    Private ScanEinstellungenFenster As frmScanEinstellungen
    Private Anzeigefenster As frmAnzeige
    Private MultiFenster As frmMultiWL
    Private BierFenster As frmBier
    ''' <summary>
    ''' This has the same type as _LIMS_Fenster but is a separate field, so assigning one leaves the
    ''' other unchanged.
    ''' </summary>
    Private LIMSFenster As frmDBLIMS
    Private EnzymFenster As frmEnzyme
    Private BioScanFenster As frmBioScan
    Private WeinScanFenster As frmWeinscan
    Private FirmenFenster As frmCompany
    Private RGBFenster As frmRGB
    Private HashFenster As frmHash
    Private AdressFenster As frmAdressverwaltung
    Private GUIDFenster As frmGUID
    Private ProbenFenster As frmBatchList
    Private Normfarbtafelfenster As frmNormfarbtafel
    Private AnisidinFenster As frmAnisidin
    Private ColaFaktorFenster As frmCola_Faktor
    Private ColaMessenFenster As frmCola_Messen
    Private PumpenFenster As frmFP100


    '=== Scanwerte =


    Friend _dsScan_Favorites As DataSet

    ' NanoONLINE - Data
    Private dtGUID As System.Data.DataTable
    ''' <summary>
    ''' A DataTable belongs to a DataSet only once it is added to that DataSet's Tables collection,
    ''' so assigning dtGUID alone does not place it in dsGUID.
    ''' </summary>
    Private dsGUID As DataSet

    ' Addresses - Data
    Private dsAdresse As DataSet
    ''' <summary>
    ''' The same holds here: BatchListTable is part of BatchList only after it has been added to
    ''' BatchList.Tables.
    ''' </summary>
    Private BatchList As DataSet
    Private BatchListTable As System.Data.DataTable


    '=== Classes


    Friend _MN_Date_Culture As System.Globalization.CultureInfo

    ' Office Writer

    Friend _LIMS_Writer As clsSendToLIMS
    ''' <summary>
    ''' Helper objects shared with the rest of the assembly; each stays Nothing until it is created.
    ''' </summary>
    Friend _Encryptor As clsEncryptor
    Friend _Writer As clsMessageWriter
    Friend _Log_Writer As clsLogWriter
    Friend _Original_Writer As clsOriginal

    ' QuariRia Communicator

    Friend _Com1 As clsRemoteControl

    ' Sprach - Data

    Friend _lang As clsSprachverwaltung

    ' Draw Class & Struc

    Friend _PDraw As clsDrawScan


    ' Turbidimeter Class

    Friend _Turbidimeter As clsTruebung

    Friend _Internet As clsInternet
    Friend _Lims_File_Checker As clsLimsFileChecker
    Friend _Quariria_DB_Manager As clsQuaririaDatabaseManager
    Friend _COM_Checker As clsCOM_Checker

    ' Statusbar-(E)

    Friend WithEvents _Timer2 As New System.Windows.Forms.Timer With {.Interval = 1000}
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to its events; handlers for it
    ''' would need AddHandler.
    ''' </summary>
    Private StripLabel As ToolStripStatusLabel


    '=== Arrays ===

    '==============================
    Private MyBackgroundImage As Bitmap    ' Banner
    ''' <summary>
    ''' The 21 scan colours (0 to 20) that Start_SetScanColor fills. An index past its upper bound
    ''' throws IndexOutOfRangeException, so every index used to pick a colour must stay within the
    ''' array's length.
    ''' </summary>
    Private Scancolor(20) As System.Drawing.Color

    ''' <summary>
    ''' A Microsoft.VisualBasic.Collection numbers its items from 1, so the first file name is
    ''' AllFileNames(1) and AllFileNames(0) throws.
    ''' </summary>
    Private AllFileNames As Collection

    Private StopUhr As clsStopwatch2
    ''' <summary>
    ''' Code page of the ini file: SaveSettings writes it with this one and ReadSettings reads it
    ''' as windows-1252.
    ''' </summary>
    Private IniCodepage As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
    Private FontChecker As clsChangeFormFontsSize

    ''' <summary>
    ''' The invariant culture formats and parses numbers with a period as the decimal separator, so
    ''' 0.5 is written as "0.5" and not "0,5", whatever the machine's regional settings are.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    Friend _Is_Customer_Mode As Integer ' 1 = Quariria Mode, 0 = customer mode
    ''' <summary>
    ''' This counter starts at 0; an Integer holds values up to 2,147,483,647, and adding past that
    ''' raises OverflowException under Visual Basic's default overflow checking.
    ''' </summary>
    Friend _Verbinden_Counter As Integer

    Private MonthPos As Integer
    Private Startwert As Integer 'Unterer Parameter für die Abbruchprüfung

    Private TableDigits As Integer ' Tabellenkopfzeile für Nanoheader



    '=== Konstanten (Global)

    Private Const GError As Double = 0.005
    ''' <summary>
    ''' PI3 and ST are compile-time Double constants that cannot be reassigned, so code that needs a
    ''' different value must use its own variable.
    ''' </summary>
    Private Const PI3 As Double = 2.5066282746
    Private Const ST As Double = 0.5
    '=== Konstanten (Local)

    Private Const Mitteln As Integer = 13
    Private TimeStamp As Double
    ''' <summary>
    ''' Nothing until allocated, so reading its Length or an element before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private EnhancementData As Double()

    '=== Classes

    ' Programm-Data
    Friend _Scans As Scan()


    '=== Structure


    ' Defines all general Data for Scanning (for experts only)
    Friend _Scan_Settings As ScanEinstellungen

    ' Defines all colors, fonts etc. for Graphic-Display
    Friend _Draw_Settings As GraphSettings

    '=== Structure

    Friend _MN_User As Anwender
    Friend _Ref_Test_Values As RefTest
    Friend _Vis_Ref_Test_Values As VisRefTest

    '=== Classes

    Friend _LIMS As LIMS_Set

    Friend _Customer As Kunde
    Friend _tData As tmpData
    Friend _Office_Applications As AllOfficeAppliactions
    Friend _Color_Settings As FarbEinstellungen

    Friend _Chars As Characters

    Friend _Geraet As Device

    Friend _Application_Window_Setting As AnwendungsFenster

    Friend _Software As SoftwareSettings

    Friend _Printer As DruckerSettings


    Friend _Scan_Values As ScanIndices

    Friend _Messungen As Measurements
    Friend _DB_Connection As DataBaseServerSettings
    Friend _HTTP As HTTPData
    ''' <summary>
    ''' Private, unlike the Friend settings above, so only frmUVIS can reach the email content.
    ''' </summary>
    Private Email As EmailContent

End Class
