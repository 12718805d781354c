' Handles start-up and window-lifecycle work for the main form. The Load handler builds the helper
' objects and detects optional data files. It then works out the user's role, resets the shared
' state structures, reads settings and language, and sets up the menus before raising the IsLoaded
' flag. Shown runs once after that flag is up: it clamps the saved window size to the screen,
' warns about a non-default DPI, asks for a missing company name and opens a scan given on the
' command line. Resize writes the current size and state back into the same window setting that
' Shown reads.
#Region "Imports... "
Imports System.Text
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Mail
Imports System.Management
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Data.Odbc
#End Region

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region "Programm-Startup... "
    ''' <summary>
    ''' Runs in three guarded Try blocks, so a failure in one stage is logged and the later stages
    ''' still run. The Finally at the end always raises IsLoaded, which is what lets Shown proceed.
    ''' </summary>
    Private Sub frmUVIS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim COCAColaPath As String = String.Empty
        Dim CanWrite As Boolean = False
        Dim message As String = String.Empty

        ' Hides the staff-only menu items first. The staff check further down makes all of them
        ' visible again except mnResolutionEnhancement, which nothing here shows again.
        mnEncryptor.Visible = False
        mnEncrypt.Visible = False
        mnDecrypt.Visible = False
        mnImportOriginals.Visible = False
        mnExportMethods.Visible = False
        mnImportMethods.Visible = False
        mnSimulateScan.Visible = False
        mnResolutionEnhancement.Visible = False

        Try
            ' The helper objects are created in their own Try. An error in it is reported only
            ' when the message writer was created; otherwise start-up goes straight on to the file
            ' checks.
            Try
                _COM_Checker = New clsCOM_Checker
                _COM_Checker.SetMyParent = Me
                _Log_Writer = New clsLogWriter
                _Log_Writer.SetMyParent = Me
                _Writer = New clsMessageWriter
                _Writer.SetMyParent = Me
                _Writer.Save_Message = "QUARIRIA® UV/VIS Software V " & Application.ProductVersion & " startup" & vbCrLf

                _Encryptor = New clsEncryptor
                _Encryptor.SetMyParent = Me
                _Original_Writer = New clsOriginal
                _Original_Writer.SetMyParent = Me
            Catch ex As Exception
                If Not _Writer Is Nothing Then
                    WriteError("Sub Form_Load(0)", ex)
                End If
            End Try

            ' An optional cola reference file under the data path decides whether the cola menu
            ' entry is enabled and shown.
            COCAColaPath = Data_Path & "\cielab\cocacola.txt"

            If File.Exists(COCAColaPath) Then
                _Writer.Save_Message = " --- found file for cola measurement : " & COCAColaPath
                _Software.HasCocaCola = True
                mnCocaCola.Enabled = True
                mnCocaCola.Visible = True
            Else
                _Software.HasCocaCola = False
                mnCocaCola.Enabled = False
                mnCocaCola.Visible = False
            End If

            ' Get_MN_User resets Is_Staff to False and then sets it, so it must run before the
            ' staff menu check below.
            Get_MN_User()

            If _MN_User.Is_Staff Then
                mnEncryptor.Visible = True
                mnEncrypt.Visible = True
                mnDecrypt.Visible = True
                mnImportOriginals.Visible = True
                mnExportMethods.Visible = True
                mnImportMethods.Visible = True
                mnSimulateScan.Visible = True
            End If

            ' Builds an ACE OLE DB connection string to the Access database file under the trimmed
            ' data path.
            _DB_Connection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Data_Path.Trim & "\database\quariria_uvvis.accdb"
        Catch ex As Exception
            WriteError("Sub Form_Load(1)", ex)
        End Try

        Try

            ' The write-right result is only stored here. The warning for it is shown later, after
            ' the language manager exists, because the warning text comes from the language file.
            CanWrite = HasWriteRight()
            Initialize_Pathes()
            CheckPathes()

            If File.Exists(KeyPath) Then
                ExternalKey = _Writer.ReadText(KeyPath, FileMode.Open, Encoding.GetEncoding("windows-1252"))

                ' An external key replaces the encryptor key only when the file text is longer
                ' than 10 characters. For example, an 8-character file is ignored and the
                ' encryptor keeps its own key.
                If Not ExternalKey = String.Empty And ExternalKey.Length > 10 Then
                    _Encryptor.Set_Key = ExternalKey
                    _Log_Writer.WriteLog(" --- found external key file " & KeyPath, 2, 1060)
                End If
            End If

            ' A missing exclusion file is created and the creation is logged; an existing one is
            ' loaded instead.
            If Not File.Exists(ExclusionsPath) Then
                CreateExclusionPath(ExclusionsPath)
                _Log_Writer.WriteLog(" --- file " & ExclusionsPath & " not found, new exclusionpath created", 4, 1065)
            Else
                LoadExclusionPath(ExclusionsPath)
            End If

            CreateNewCom()

            ' The reset flags act once: when the writer reports a reset, the counter is zeroed and
            ' the flag is cleared again, so the next start does not repeat it.
            If _Writer.Reset_Message Then
                _Software.MessageNumber = 0
                _Writer.Reset_Message = False
                _Log_Writer.WriteLog(" --- message number resetted", 2, 2000)
            End If

            If _Writer.Reset_Error Then
                _Software.ErrorNumber = 0
                _Writer.Reset_Error = False
                _Log_Writer.WriteLog(" --- error number resetted", 2, 2000)
            End If

        Catch ex As Exception
            WriteError("Sub Form_Load(2)", ex)
        End Try

        Try
            ' The log is decrypted and both log files are length-checked before any structure is
            ' initialized.
            _Writer.Decrypt_Log()
            CheckLogFileLength(_Writer.Sys_Log_Path)
            CheckLogFileLength(_Writer.Error_Log_Path)

            ' Sets the module structures to their defaults before ReadLIMSSettings and
            ' ReadSettings run, so whatever those readers assign is not overwritten afterwards.
            Initialize_Structures()

            ' The language manager must exist before any GetLangVal call. Its language is chosen
            ' only after ReadSettings, from _Software.Sprache, which defaults to English.
            _lang = New clsSprachverwaltung(LanguagePfad)
            _lang.SetMyParent = Me
            _Quariria_DB_Manager = New clsQuaririaDatabaseManager
            _Quariria_DB_Manager.SetMyParent = Me
            FNames = _Quariria_DB_Manager.Get_XML_Names

            Initialize_LIMS()
            ReadLIMSSettings()
            ReadSettings()
            SetDatabasePath()
            _lang.Sprache = _Software.Sprache
            Set_Text()

            _Writer.Save_Message = "software language = " & _Software.Sprache & vbCrLf

            _Draw_Settings.Unit = _lang.GetLangVal("frmUVIS", "Start_Unit")
            _PDraw = New clsDrawScan
            _PDraw.SetMyParent = Me

            _Turbidimeter = New clsTruebung
            _Turbidimeter.SetMyParent = Me

            Start_CheckRegistry()

            message = "QUARIRIA® UV/VIS Software V " & Application.ProductVersion & " startup" & vbCrLf

            _Log_Writer.WriteLog(message, 2, 1000)

            If Not CanWrite Then
                message = _lang.GetLangVal("frmUVIS", "NoVistaRights")

                Using mb As New clsTopMostMessageBox
                    mb.SetMyParent = Me
                    mb.Show(message, _lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Using
            End If

            SetCulture()
            SetBatchList()
            CheckPrinter()
            GetInternetPath()
            CheckSecurity()
            Start_SetMenue()
            DisableCommands()
            Start_SetScanColor()
            CheckColor()
            OpenGUIDDB()
            ' Leaves the device state as unconnected with a placeholder serial until a photometer
            ' is found. An initial COM port name is taken, trimmed, from its file if one exists.
            _Geraet.Seriennummer = "-------"
            _Geraet.ConnectionType = CONNECTION_TYPE.NONE

            If File.Exists(InitialerCOMPfad) Then
                _Geraet.InitialerCOMName = _Writer.ReadText(InitialerCOMPfad, FileMode.Open, Encoding.GetEncoding("windows-1252")).Trim
            End If

            ' The message form is created once here as an MDI child of this form and centred on
            ' the screen.
            _MNMessage = New frmMNMessage
            _MNMessage.SetMyParent = Me
            _MNMessage.MdiParent = Me
            _MNMessage.StartPosition = FormStartPosition.CenterScreen

            mnFarbe.Enabled = True
            mnFarbe.Visible = True
            mnRGB2.Enabled = True
            mnRGB2.Visible = True
            mnEnzyme.Enabled = True
            mnEnzyme.Visible = True
            ToolStripStatusLabel20.Visible = False
            ToolStripStatusLabel21.Visible = False

            ' The OpenOffice menu is enabled when either office suite was detected.
            If _Office_Applications.HasLibreOffice Or _Office_Applications.HasOpenOffice Then
                mnOpenOffice.Enabled = True
            Else
                mnOpenOffice.Enabled = False
            End If

            Dim xfarbepfad = Data_Path & "\cielab\xfarbe.txt"

            If File.Exists(xfarbepfad) Then
                _Software.HasXFarbe = True
                _Writer.Save_Message = " --- found xcolor file " & Data_Path & "\cielab\xfarbe.txt"
            Else
                _Software.HasXFarbe = False
            End If

            ' A user who is not authenticated gets IsSave cleared.
            If Not _MN_User.Is_Authenticated Then
                _Software.IsSave = False
            End If

            If _MN_User.Is_Administrator Then
                mnQUARIRIADaten2.Visible = True
            Else
                mnQUARIRIADaten2.Visible = False
            End If

            SetMenu()

            ' Loads the address dataset, disposing of any earlier one first. If its first table
            ' has no UseLogo column, the column is added, every row is set to True and the file is
            ' saved back. For example, a file with 3 rows gains the column with 3 True values, and
            ' on the next start nothing is rewritten.
            If File.Exists(AdressPfad) Then
                If Not dsAdresse Is Nothing Then
                    dsAdresse.Dispose()
                    dsAdresse = Nothing
                End If

                dsAdresse = New DataSet
                dsAdresse.Locale = CI
                _Writer.DS_Read_XML(AdressPfad, dsAdresse, Encoding.GetEncoding("windows-1252"))

                If Not dsAdresse.Tables(0).Columns.Contains("UseLogo") Then
                    dsAdresse.Tables(0).Columns.Add("UseLogo", Type.GetType("System.Boolean"))

                    For i = 0 To dsAdresse.Tables(0).Rows.Count - 1
                        dsAdresse.Tables(0).Rows(i)("UseLogo") = True
                    Next

                    _Writer.DS_Save_XML(AdressPfad, dsAdresse, Encoding.GetEncoding("windows-1252"))
                End If

                InitializeCustomer()
            Else
                InitializeAddress()
                _Log_Writer.WriteLog(" --- file " & AdressPfad & " not found, new address database created", 4, 1065)
            End If

            ' On systems that are not Vista the form is made 12 pixels taller.
            If Not Runs_On_Vista Then
                Me.Height += 12
            End If

            SetMenuLists()
            CheckExcel()

            _Writer.Save_Environment()
            Hide_Scan_ToolStrip()

            ' The LIMS status label is shown for every export type except nothing.
            If _LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                ToolStripStatusLabel16.Visible = False
            Else
                ToolStripStatusLabel16.Visible = True
            End If

            ' A short-lived FTDI helper writes its USB driver and serial port information into the
            ' message log and is disposed by the Using block.
            Using test As New clsFTDI
                test.SetMyParent = Me
                _Writer.Save_Message = test.USB_Driver_Info
                _Writer.Save_Message = test.Serial_Port_Info
            End Using

            LoadScanFavorites()

            Test_Web_Updater()
            _Quariria_DB_Manager.Check_Quanrantine_Path()

        Catch ex As Exception
            WriteError("Sub Form_Load(3)", ex)

        Finally
            ' Set even after an error, so the Shown handler is not blocked; the form also stops
            ' being top-most here.
            _Software.IsLoaded = True
            Me.TopMost = False

        End Try
    End Sub

    ''' <summary>
    ''' Runs its body once: it needs IsLoaded from Load, and IsActivated is set at once so later
    ''' Shown events leave straight away.
    ''' </summary>
    Private Sub frmUVIS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim sUpdaterFile As String
        Dim scalepercent As Single
        Dim dpisum As Single
        Dim message As String = String.Empty
        Dim Args() As String = Nothing
        Dim Company As String = String.Empty

        If _Software.IsLoaded = False Then Exit Sub
        If _Software.IsActivated Then Exit Sub

        Try
            _Software.IsActivated = True

            ' Clamps the saved size to the primary screen's working area. For example, a saved
            ' height of 1100 on a working area 1040 high becomes 1040.
            Dim rectScreen As Rectangle = Screen.PrimaryScreen.WorkingArea

            If _Application_Window_Setting.Height > rectScreen.Height Then
                _Application_Window_Setting.Height = rectScreen.Height
            End If

            If _Application_Window_Setting.Width > rectScreen.Width Then
                _Application_Window_Setting.Width = rectScreen.Width
            End If

            Me.Height = _Application_Window_Setting.Height
            Me.Width = _Application_Window_Setting.Width

            ' Compares with the full screen bounds rather than the working area. Because the width
            ' was already clamped, this matches only when the working area is as wide as the
            ' screen. Otherwise the stored code is mapped: 0 normal, 1 minimized, 2 maximized, and
            ' any other value maximized.
            If _Application_Window_Setting.Width >= Screen.PrimaryScreen.Bounds.Width Then
                _Application_Window_Setting.WindowsState = FormWindowState.Maximized
            Else
                Select Case _Application_Window_Setting.WindowsState
                    Case 0 : _Application_Window_Setting.WindowsState = FormWindowState.Normal
                    Case 1 : _Application_Window_Setting.WindowsState = FormWindowState.Minimized
                    Case 2 : _Application_Window_Setting.WindowsState = FormWindowState.Maximized
                    Case Else : _Application_Window_Setting.WindowsState = FormWindowState.Maximized
                End Select
            End If

            Timer1.Enabled = True

            Using graphic As Graphics = Me.CreateGraphics()

                dpisum = graphic.DpiX + graphic.DpiY

                ' Standard 96 x 96 DPI sums to 192; any other pair triggers the warning. The
                ' percentage is 1.0417 times DpiX, rounded. For example, 120 DPI gives 125.004,
                ' which becomes 125, and that value replaces XXXXX in the message.
                If dpisum <> 192 Then
                    scalepercent = 1.0417 * graphic.DpiX
                    scalepercent = System.Math.Round(scalepercent, 0)

                    message = _lang.GetLangVal("General", "LargeFont0")
                    message = message.Replace("XXXXX", scalepercent.ToString(CI)) & vbCrLf
                    message += _lang.GetLangVal("General", "LargeFont")

                    Using mb As New clsTopMostMessageBox
                        mb.SetMyParent = Me
                        mb.Show(message, _lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Using

                    message = " --- no standard screen resolutin detected: " & graphic.DpiX.ToString(CI) & " x " & graphic.DpiY.ToString(CI)
                    _Writer.Save_Message = message

                    ' The font checker is created with the horizontal DPI, and the flag makes the
                    ' form fonts be adjusted further down.
                    FontChecker = New clsChangeFormFontsSize(graphic.DpiX)
                    FontChecker.SetMyParent = Me
                    _Software.UseFontChecker = True
                End If
            End Using

            ' A blank company name makes the dialog repeat until a non-blank answer is given. The
            ' answer is then saved with the settings.
            If _MN_User.Company_Name.Trim = String.Empty Then
                message = _lang.GetLangVal("frmUVIS", "NoCompany")

                Using mb As New clsTopMostInputBox
                    mb.SetMyParent = Me

                    Do
                        Company = mb.Show(message, _lang.GetLangVal("General", "MessageBox Warnung"), "Example Labs GmbH & Co. KG")
                    Loop Until Not (Company.Trim = String.Empty)
                End Using

                _MN_User.Company_Name = Company
                SaveSettings()
            End If

            Args = Environment.GetCommandLineArgs()

            ' Args(0) is the program path. A first real argument whose last two characters are
            ' "nc" in any case is opened as a scan.
            If Args.GetUpperBound(0) > 0 Then
                If LCase(Args(1).Substring(Args(1).Length - 2)) = "nc" Then OpenScan(Args(1))
            End If

            If _Software.UseFontChecker Then
                Me.CheckFormFonts(Me.Controls, Me.Text)
            End If

            Protocol_Preview()

            ' A marker file in the start-up folder triggers a second update pass. The file is
            ' deleted afterwards, so the pass runs only once.
            sUpdaterFile = System.Windows.Forms.Application.StartupPath & "\makesecondupdate.txt"

            If System.IO.File.Exists(sUpdaterFile) Then
                MakeUpdate(True)
                System.IO.File.Delete(sUpdaterFile)
            End If

            If System.IO.File.Exists(InfoFile) Then
                ShowInfoFile()
            End If

        Catch ex As Exception
            WriteError("Sub frmUVIS_Shown", ex)

        Finally
            Company = String.Empty
            message = String.Empty
            Args = Nothing
            Args = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' If the form is not minimized and either dimension falls below 200, it is reset to a normal
    ''' 1024 x 750 window. The state is stored with the same 0/1/2 codes that Shown maps back, along
    ''' with the current size.
    ''' </summary>
    Private Sub frmUVIS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Not WindowState = FormWindowState.Minimized Then
                If Me.Width < 200 Or Me.Height < 200 Then
                    Me.WindowState = FormWindowState.Normal
                    Me.Width = 1024
                    Me.Height = 750
                End If
            End If

            Select Case WindowState
                Case FormWindowState.Normal : _Application_Window_Setting.WindowsState = 0
                Case FormWindowState.Minimized : _Application_Window_Setting.WindowsState = 1
                Case FormWindowState.Maximized : _Application_Window_Setting.WindowsState = 2
            End Select

            _Application_Window_Setting.Height = Me.Height
            _Application_Window_Setting.Width = Me.Width

            Me.Refresh()
        Catch ex As Exception
            WriteError("Sub frmUVIS_Resize", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Excel detection results into the office settings. When Excel is absent, saving in
    ''' the original Excel format is switched off.
    ''' </summary>
    Private Sub CheckExcel()
        Try
            Using Kopie As New clsCopyExcel(True)
                Kopie.SetMyParent = Me
                Kopie.FindExcel()
                _Office_Applications.HasExcelOffice = Kopie.Has_EXCEL
                _Office_Applications.ExcelOfficeVersion = Kopie.Excel_Version
                _Office_Applications.ExcelOfficeVersionName = Kopie.Excel_Version_Name

                If _Office_Applications.HasExcelOffice = False Then
                    _Office_Applications.SaveOriginalExcelFormat = False
                End If
            End Using
        Catch ex As Exception
            WriteError("Sub CheckExcel", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the user record from the Environment class and a hash of the user name. The company
    ''' name is cleared, so Shown asks for it unless a later settings read fills it. Is_Staff starts
    ''' as False.
    ''' </summary>
    Private Sub Get_MN_User()
        _MN_User.Os = System.Environment.OSVersion.ToString
        _MN_User.Domain_Name = System.Environment.UserDomainName
        _MN_User.User_Name = System.Environment.UserName
        _MN_User.Photometer_User = String.Empty
        _MN_User.Computer_Name = System.Environment.MachineName
        _MN_User.Current_Directory = System.Environment.CurrentDirectory
        _MN_User.Processor_Count = System.Environment.ProcessorCount
        _MN_User.System_Directory = System.Environment.SystemDirectory
        _MN_User.User_Interactive = System.Environment.UserInteractive
        _MN_User.Working_Set = System.Environment.WorkingSet
        _MN_User.HashCode = CreateHash(_MN_User.User_Name)
        _MN_User.Company_Name = String.Empty
        _MN_User.Is_Staff = False

        ' Staff status is possible only in the fixed domain, and only when the domain name differs
        ' from the machine name, compared without case; a local login has a domain equal to the
        ' machine name.
        If _MN_User.Domain_Name = "INTRANET" AndAlso Not String.Equals(_MN_User.Domain_Name, _MN_User.Computer_Name, StringComparison.OrdinalIgnoreCase) Then

            ' The lower-cased user name is matched by substring, so any name that contains a
            ' listed entry counts. Any single match is enough.
            Dim username As String = LCase(_MN_User.User_Name)

            '#############################
            ' reserve liste
            '#############################

            If username.IndexOf("staffusera", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserb", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserc", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserd", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffusere", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserf", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserg", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True
            If username.IndexOf("staffuserh", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True

            If username.IndexOf("staffuseri", StringComparison.Ordinal) > -1 Then _MN_User.Is_Staff = True

        End If
    End Sub

    ''' <summary>
    ''' Calls each initializer in turn. Every one catches its own errors, so a failure in one does
    ''' not stop the rest.
    ''' </summary>
    Private Sub Initialize_Structures()
        Initialize_HTTP()
        Initialize_DB_Connection()
        Initialize_Scan_Values()
        Initialize_Messungen()
        Initialize_Software()
        Initialize_Printer()
        Initialize_Application_Window_Setting()
        Initialize_Geraet()
        Initialize_Chars()
        Initialize_Ref_Test_Values()
        Initialize_Draw_Settings()
        Initialize_Scan_Settings()
        Initialize_tData()
        Initialize_Office_Applications()
        Initialize_Color_Settings()
        Initialize_Email()
    End Sub

    ''' <summary>
    ''' Sets the fixed update, version and information addresses. InternetStatus says "not checked"
    ''' until an online check changes it.
    ''' </summary>
    Private Sub Initialize_HTTP()
        Try
            _HTTP.HttpPfadUpdate = "http://www.vendor.example/Portals/7/software/uvvis7_update.zip"
            _HTTP.HttpPfadNanoCheck = "http://www.vendor.example/Portals/0/nanocheck/nanocheck.xml"
            _HTTP.HttpPfadUVVersion = "http://www.vendor.example/Portals/7/software/uvsoft7_version.txt"
            _HTTP.HttpPfadImportantInformation = "http://www.vendor.example/Portals/7/software/important_update_information_7.txt"
            _HTTP.InternetStatus = "not checked"
        Catch ex As Exception
            WriteError("Sub Initialize_HTTP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to SQL Server with an empty connection string and fixed database and table names.
    ''' </summary>
    Private Sub Initialize_DB_Connection()
        Try
            _DB_Connection.ConnectionType = ConnectionType.SQLServer
            _DB_Connection.ConnectionString = String.Empty
            _DB_Connection.TableName = "measurements"
            _DB_Connection.DatabaseName = "quariria_uvvis"
        Catch ex As Exception
            WriteError("Sub Initialize_DB_Connection", ex)
        End Try
    End Sub

    ''' <summary>
    ''' -1 marks that no scan, peak or valley is selected and no scans are deleted yet; there is one
    ''' scan page.
    ''' </summary>
    Private Sub Initialize_Scan_Values()
        Try
            _Scan_Values.ScanPageCount = 1
            _Scan_Values.GeloeschteScans = -1
            _Scan_Values.PresentScan = -1
            _Scan_Values.PresentPeak = -1
            _Scan_Values.PresentValley = -1
        Catch ex As Exception
            WriteError("Sub Initialize_Scan_Values", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The last lamp test starts at the sentinel -99, and every enzyme and cuvette option starts
    ''' off.
    ''' </summary>
    Private Sub Initialize_Messungen()
        Try
            _Messungen.FehlerStellen = 0
            _Messungen.EnzymTestFaktor = 0
            _Messungen.LetzterLampentest = -99
            _Messungen.EnzymeDoppel = False
            _Messungen.EnzymeKontrolle = False
            _Messungen.EnzymeEinzelnMessen = False
            _Messungen.EnzymeNewOrder = False
            _Messungen.EnzymeKuevettenKennung = False
            _Messungen.BierKuevettenKennung = False
            _Messungen.FarbKuevettenKennung = False
        Catch ex As Exception
            WriteError("Sub Initialize_Messungen", ex)
        End Try
    End Sub

    ''' <summary>
    ''' IsLoaded and IsActivated start as False; these are the two guards that the Shown handler
    ''' checks. The protocol and interface language default to English, and the culture string
    ''' defaults to de-DE.
    ''' </summary>
    Private Sub Initialize_Software()
        Try
            _Software.OpenGUIDCounter = 0
            _Software.UnhandledExceptions = 0
            _Software.ErrorNumber = 0
            _Software.MessageNumber = 0
            _Software.PauseType = -99
            _Software.IsLoaded = False
            _Software.NanocheckIsRunning = False
            _Software.ScanSampleListIsRunning = False
            _Software.IsBusy = False
            _Software.ShowBioAnwendungen = True
            _Software.ShowGUIDAnwendungen = True
            _Software.ShowSpezialAnwendungen = True
            _Software.ShowIQKAnwendungen = True
            _Software.ShowLISMessage = True
            _Software.Abbrechen = False
            _Software.NanocheckIsSet = False
            _Software.StopASStandard = True
            _Software.IsSave = False
            _Software.IsNTFS = False
            _Software.HatDrucker = False
            _Software.MailIsAllowed = True
            _Software.IsSystem = False
            _Software.IsInEditMode = False
            _Software.IsActivated = False
            _Software.FormIstGeschlossen = False
            _Software.Protokollsprache = "English"
            _Software.Sprache = "English"
            ' A fixed identifier is stored as the mutex name.
            _Software.MutexName = "09f88c8f-93c7-4a6f-b0c3-b762521ae4b2"
            _Software.CanDelete = False
            _Software.HasCocaCola = False
            _Software.EnergieSparModus = False
            _Software.ShowStartMessage = True
            _Software.HasXFarbe = False
            _Software.GrantedOwnership = False
            _Software.ShowProgressbar = True
            _Software.MNCultureString = "de-DE"
            _Software.RALLAVIK_Estimated_Values = False
            _Software.RALLAVIK_Overwrite_Values = False
            _Software.TimeFormat = String.Empty
            _Software.DateFormat = String.Empty
            _Software.TestVersion = String.Empty
            _Software.UseAuthentication = True
            _Software.PortIsActive = False
            _Software.UseFontChecker = False
            _Software.FormDisposing = False
            _Software.MausIstDa = True
            _Software.Is64BitSystem = False
            _Software.Is32BitProcess = False
        Catch ex As Exception
            WriteError("Sub Initialize_Software", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The page and line counters start at zero, with one page and the footer flag at 1. The Arial
    ''' report fonts are created here in 8 to 16 point.
    ''' </summary>
    Private Sub Initialize_Printer()
        Try
            _Printer.PrintProtocol = String.Empty
            _Printer.FileGuid = String.Empty
            _Printer.PrintProtocolName = String.Empty
            _Printer.Seite = 0
            _Printer.AktuelleZeile = 0
            _Printer.LetzterGedruckterScan = 0
            _Printer.PrintFooter = 1
            _Printer.Anzahl = 0
            _Printer.AnzahlSeiten = 1
            _Printer.PrintHash = False
            _Printer.UseGUID = False
            _Printer.UseLogo = True
            _Printer.Font16Bold = New Font("Arial", 16, FontStyle.Bold)
            _Printer.Font12BoldIT = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic)
            _Printer.Font10Normal = New Font("Arial", 10, FontStyle.Regular)
            _Printer.Font10Bold = New Font("Arial", 10, FontStyle.Bold)
            _Printer.Font9Normal = New Font("Arial", 9, FontStyle.Regular)
            _Printer.Font9Bold = New Font("Arial", 9, FontStyle.Bold)
            _Printer.Font8Normal = New Font("Arial", 8, FontStyle.Regular)
        Catch ex As Exception
            WriteError("Initialize_Printer", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The default window is 1024 x 768 in state 0 (normal). Shown uses these values unless the
    ''' settings replace them.
    ''' </summary>
    Private Sub Initialize_Application_Window_Setting()
        Try
            _Application_Window_Setting.Height = 768
            _Application_Window_Setting.Width = 1024
            _Application_Window_Setting.WindowsState = 0
        Catch ex As Exception
            WriteError("Sub Initialize_Monitor", ex)
        End Try
    End Sub

    Private Sub Initialize_Geraet()
        Try
            ' StreyCal gets ten elements, indices 0 to 9.
            _Geraet.StreyCal = New Integer(9) {}
            _Geraet.ConnectionType = CONNECTION_TYPE.NONE
            ' The default lower wavelength is 190 and the UV border is 340. The numeric serial
            ' starts at -99 and the text serial at the same placeholder used in Load.
            _Geraet.GetNTUBorder = 12
            _Geraet.minimaleWellenLaenge = 190
            _Geraet.UVBorder = 340
            _Geraet.AllowTurbidity = False
            _Geraet.IstLampentest = False
            _Geraet.NoCuvetteDetection = False
            _Geraet.LostConnection = False
            _Geraet.ZeroValuesAreOK = False
            _Geraet.HatStreulichtKalibrierung = False
            _Geraet.Hat40MM = False
            _Geraet.OutOfRange = False
            _Geraet.Seriennummer = "-------"
            _Geraet.LetzteSeriennummer = String.Empty
            _Geraet.InitialerCOMName = String.Empty
            _Geraet.LetzteWL = String.Empty
            _Geraet.PhotometerVersion = String.Empty
            _Geraet.NeuNullCuvette = String.Empty
            _Geraet.BenutzterPortName = String.Empty
            _Geraet.Einheit = "mg/l"
            _Geraet.UsedAutosamplerPort = String.Empty
            _Geraet.AllowEnzymaticTests = False
            _Geraet.intSeriennummer = -99
            _Geraet.VisCanSetHolmWLs = False
            _Geraet.IsIncompatible = False
        Catch ex As Exception
            WriteError("Sub Initialize_Gerät", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the control characters by code point, from NUL (0) through DC3 (19), and sets a
    ''' semicolon as the field separator.
    ''' </summary>
    Private Sub Initialize_Chars()
        Try
            _Chars.NUL = ChrW(0)
            _Chars.SOH = ChrW(1)
            _Chars.STX = ChrW(2)
            _Chars.ETX = ChrW(3)
            _Chars.EOT = ChrW(4)
            _Chars.ENQ = ChrW(5)
            _Chars.ACK = ChrW(6)
            _Chars.BEL = ChrW(7)
            _Chars.BS = ChrW(8)
            _Chars.TAB = ChrW(9)
            _Chars.LF = ChrW(10)
            _Chars.VT = ChrW(11)
            _Chars.FF = ChrW(12)
            _Chars.CR = ChrW(13)
            _Chars.SO = ChrW(14)
            _Chars.SI = ChrW(15)
            _Chars.DLE = ChrW(16)
            _Chars.DC1 = ChrW(17)
            _Chars.DC2 = ChrW(18)
            _Chars.DC3 = ChrW(19)
            _Chars.SEP = ";"c
            _Chars.SEP = ";"c
        Catch ex As Exception
            WriteError("Sub Initialize_Chars", ex)
        End Try
    End Sub
#End Region

End Class
