Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Data
Imports System.Threading
Imports System.IO
Imports GARRAVIO.GlobalVars
Imports GARRAVIO.STARTER
Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form
#Region "Variables"
    Private WithEvents Timer1 As New System.Windows.Forms.Timer With {.Interval = 1000}
    Private WithEvents Timer3 As System.Windows.Forms.Timer
#End Region
#Region "Properties"
#Region "Pfadangaben"
#Region "Database"
#Region "Get Address_Matching Path"
    '********************************************************************************
    ''' <summary> If the Path where to find the MatchingTable of Soft-, Hardware an so on is needed, 
    ''' this property will give it back</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Get_Database_Matching_Table_Path() As String
        Get
            Return DatabaseMatchingTablePath
        End Get
        Set(ByVal value As String)
            DatabaseMatchingTablePath = Value
        End Set
    End Property
#End Region
#End Region
#Region "Kundenordner"
#Region "Get Kunden_Pfad"
    '********************************************************************************
    ''' <summary> Give back the path, where the Customers might live </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Kunden_Pfad() As String
        Get
            Return KundenPfad
        End Get
    End Property
#End Region
#End Region
#Region "Quarantaene"
#Region "Get Quanrantine_Path"
    '********************************************************************************
    ''' <summary> Give back the path to quanrantine folder </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Quanrantine_Path() As String
        Get
            Return QuarantaenePfad
        End Get
    End Property
#End Region
#End Region
#Region "netCDF-Logs"
#Region "Get netCDF_LOG_Path"
    '********************************************************************************
    ''' <summary> Give back the path of the netCDF logs </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property netCDF_LOG_Path() As String
        Get
            Return netCDFLOGPath
        End Get
    End Property
#End Region
#End Region
#Region "Addressordner"
#Region "Set E_Mail"
    '********************************************************************************
    ''' <summary> Set the e-mail content </summary>
    ''' <value>New e-mail content</value>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend WriteOnly Property E_Mail() As EmailContent
        Set(ByVal Value As EmailContent)
            ' The property is write-only. The stored content is read elsewhere through Email.
            Email = Value
        End Set
    End Property
#End Region
#Region "Get Alternative_Lims_Names_Path"
    '********************************************************************************
    ''' <summary> Give back the path, where to find the alternative_lims_names.txt </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Alternative_Lims_Names_Path() As String
        Get
            Return AlternativeLimsNamesPath
        End Get
    End Property
#End Region
#Region "Get Alternative_Lims_Places_Path"
    '********************************************************************************
    ''' <summary> Give back the path, where to find the alternative_lims_places.txt </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Alternative_Lims_Places_Path() As String
        Get
            Return AlternativeLimsPlacesPath
        End Get
    End Property
#End Region
#End Region
#Region "WasteWaterPlant"
#Region "Get/Set Waste_Water_Plant"
    '********************************************************************************
    ''' <summary> Give back the WasteWaterPlant, which is set at the moment </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Waste_Water_Plant() As String
        Get
            Return WasteWaterPlant
        End Get
        Set(ByVal value As String)
            WasteWaterPlant = Value
        End Set
    End Property
#End Region
#End Region
#Region "LastGUID"
    '********************************************************************************
    ''' <summary> Give back the last guid </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Last_Guid() As String
        Get
            Return LetzteGUID
        End Get
        Set(ByVal value As String)
            LetzteGUID = Value
        End Set
    End Property
#End Region
#Region "Eventhandler Delete_Labels"
    '********************************************************************************
    ''' <summary> Delete all existing labels</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************  
    Friend WriteOnly Property Delete_Labels() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                ' The click handler is called directly with a fresh Object and empty EventArgs, so
                ' it must not depend on the sender or the event arguments. Setting False does
                ' nothing.
                mnDeleteAllLabels_Click(New Object, New EventArgs)
            End If
        End Set
    End Property
#End Region
#Region "Personal_Path"
    '********************************************************************************
    ''' <summary> Give back the path to tmp folder </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Shared ReadOnly Property Data_Path() As String
        Get
            ' This is the program's startup folder, not a per-user folder. It is Shared, so it can
            ' be read without a form instance.
            Return Application.StartupPath
        End Get
    End Property
    Friend Shared ReadOnly Property Personal_Path() As String
        Get
            ' This is the user's Personal (My Documents) folder, not the system temp folder. It is
            ' Shared, like Data_Path.
            Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End Get
    End Property
#End Region
#Region "Online-Fenster"
#Region "Get Online_Window"
    '********************************************************************************
    ''' <summary> Give back the actual online window handle </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Get_Online_Window() As frmOnline
        Get
            Return OnlineFenster
        End Get
    End Property
#End Region
#Region "Is_Online_Window_Nothing"
    '********************************************************************************
    ''' <summary> Check if Online window handle is set or is disposed </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Online_Window_Is_Nothing() As Boolean
        Get
            ' A form that has been closed and disposed still leaves a reference in OnlineFenster.
            ' It therefore counts as missing here, while Get_Online_Window would return the
            ' disposed instance.
            If OnlineFenster Is Nothing Then Return True
            If OnlineFenster.IsDisposed Then Return True
            Return False
        End Get
    End Property
#End Region
#End Region
#Region "Phosphatpfad"
#Region "Get Phosphat_Pfad"
    '********************************************************************************
    ''' <summary> Give back the Phosphate_Path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Phosphate_Path() As String
        Get
            Return PhosphatPfad
        End Get
    End Property
#End Region
#End Region
#Region "Method Folder"
#Region "Get_Method_Folder"
    '********************************************************************************
    ''' <summary> Give back the actual Method folder </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Get_Method_Folder() As String
        Get
            Return Methoden_Pfad
        End Get
        Set(ByVal value As String)
            Methoden_Pfad = Value
        End Set
    End Property
#End Region
#End Region
#Region "SampleList"
#Region "Get/Set Sample_List_Path"
    '********************************************************************************
    ''' <summary> Give back the last sample list path </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Sample_List_Path() As String
        Get
            Return SampleListPath
        End Get
        Set(ByVal value As String)
            SampleListPath = Value
        End Set
    End Property
#End Region
#End Region
#End Region
#Region "Digits"
#Region "Get/Set Table_Digits"
    '********************************************************************************
    ''' <summary> Give back the actual digits which will be shown in tables </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Table_Digits() As Integer
        Get
            Return TableDigits
        End Get
        Set(ByVal value As Integer)
            TableDigits = Value
        End Set
    End Property
#End Region
#End Region
#Region "Neues Datum"
#Region "Get_Is_New_Date"
    '********************************************************************************
    ''' <summary> Check if it is a new date (day) </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Is_New_Date() As Boolean
        Get
            Return IstNeuesDatum
        End Get
        Set(ByVal value As Boolean)
            IstNeuesDatum = Value
        End Set
    End Property
#End Region
#End Region
#Region "GUID Table"
#Region "Get_DT_GUID"
    '********************************************************************************
    ''' <summary> Give back the GUID datatable </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property dt_GUID() As DataTable
        Get
            Return dtGUID
        End Get
        Set(ByVal value As DataTable)
            dtGUID = Value
        End Set
    End Property
#End Region
#End Region
#Region "Adressentable"
#Region "Get_DS_Address"
    '********************************************************************************
    ''' <summary> Give back the address dataset</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property ds_Adresse() As DataSet
        Get
            Return dsAdresse
        End Get
        Set(ByVal value As DataSet)
            dsAdresse = Value
        End Set
    End Property
#End Region
#End Region
#Region "G-Error"
#Region "Get G_Error"
    '********************************************************************************
    ''' <summary> Give back the last G-Error </summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Shared ReadOnly Property G_Error() As Double
        Get
            ' This is Shared and read-only. GError is written elsewhere, and this only reports the
            ' last stored value.
            Return GError
        End Get
    End Property
#End Region
#End Region
#Region "BatchList"
#Region "Get/Set Batch_List"
    '********************************************************************************
    ''' <summary> Contains the last formed Batch list</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Batch_List() As DataSet
        Get
            Return BatchList
        End Get
        Set(ByVal value As DataSet)
            BatchList = Value
        End Set
    End Property
#End Region
#End Region
#Region "COM_List"
#Region "Get/Set COM_List"
    '********************************************************************************
    ''' <summary> Give back the last list of used serial ports</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property COM_List() As String
        Get
            Return COM_Auflistung
        End Get
        Set(ByVal value As String)
            COM_Auflistung = Value
        End Set
    End Property
#End Region
#End Region
#Region "Is Expired"
#Region "Get/Set Nanocheck_Is_Expired"
    ''' <summary> Point out if Nanocheck was expired or not</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Nanocheck_Is_Expired() As Boolean
        Get
            Return NanocheckIstAbgelaufen
        End Get
        Set(ByVal value As Boolean)
            NanocheckIstAbgelaufen = Value
        End Set
    End Property
#End Region
#End Region
#Region "Datum Zeit"
#Region "Get_Date_String"
    '********************************************************************************
    ''' <summary> Return the current systemdate corresponding to the selected dateformat in options</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Date_String() As String
        Get
            ' A DateFormat that is Nothing or only whitespace falls back to ISO "yyyy-MM-dd". Any
            ' other value is passed to Format as a .NET custom pattern, so unknown letters end up
            ' in the output as literal text.
            If _Software.DateFormat Is Nothing Then Return Format(System.DateTime.Now, "yyyy-MM-dd")
            If _Software.DateFormat.Trim = String.Empty Then Return Format(System.DateTime.Now, "yyyy-MM-dd")
            Return Format(System.DateTime.Now, _Software.DateFormat)
        End Get
    End Property
#End Region
#Region "Get_Date_String_From_Start_Time"
    '********************************************************************************
    ''' <summary> Return the start date for a measurement</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Date_String_From_Start_Time() As String
        Get
            ' This is the same fallback rule as Get_Date_String, but it uses tmpStartTime instead
            ' of the current clock. The result therefore stays fixed for the whole measurement.
            If _Software.DateFormat Is Nothing Then Return Format(tmpStartTime, "yyyy-MM-dd")
            If _Software.DateFormat.Trim = String.Empty Then Return Format(tmpStartTime, "yyyy-MM-dd")
            Return Format(tmpStartTime, _Software.DateFormat)
        End Get
    End Property
#End Region
#Region "Get_Date_String_From_Start_Time(Interval)"
    '********************************************************************************
    ''' <summary> Return the start date + interval in seconds</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Date_String_From_Start_Time(ByVal Interval As Double) As String
        Get
            ' Interval is in seconds and may be fractional or negative. For example, 90 gives the
            ' start time plus 1 min 30 s, and -3600 gives one hour earlier. TimeSpan.FromSeconds
            ' throws for NaN or out-of-range values, and Date.Add throws if the result leaves the
            ' Date range. Neither is caught here.
            Dim tmpDate As Date = tmpStartTime
            tmpDate = tmpDate.Add(TimeSpan.FromSeconds(Interval))
            If _Software.DateFormat Is Nothing Then Return Format(tmpDate, "yyyy-MM-dd")
            If _Software.DateFormat.Trim = String.Empty Then Return Format(tmpDate, "yyyy-MM-dd")
            Return Format(tmpDate, _Software.DateFormat)
        End Get
    End Property

#End Region
#Region "Get_Time_String"
    '********************************************************************************
    ''' <summary> Return the current systemtime corresponding to the selected dateformat in Options</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Time_String() As String
        Get
            If _Software.TimeFormat Is Nothing Then Return Format(System.DateTime.Now, "HH:mm:ss")
            ' The Nothing test, the blank test and the format itself all use
            ' TimeFormat. The fallback is the 24-hour clock of the default TimeFormat.
            If _Software.TimeFormat.Trim = String.Empty Then Return Format(System.DateTime.Now, "HH:mm:ss")
            Return Format(System.DateTime.Now, _Software.TimeFormat)
        End Get
    End Property
#End Region
#Region "Get_Time_String_From_Start_Time"
    '********************************************************************************
    ''' <summary> Return the start time of a measurement</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Time_String_From_Start_Time() As String
        Get
            ' The time fallback follows the same rule as Get_Time_String, but it is applied to the
            ' fixed measurement start time.
            If _Software.TimeFormat Is Nothing Then Return Format(tmpStartTime, "HH:mm:ss")
            If _Software.TimeFormat.Trim = String.Empty Then Return Format(tmpStartTime, "HH:mm:ss")
            Return Format(tmpStartTime, _Software.TimeFormat)
        End Get
    End Property
#End Region
#Region "Get_Time_String_From_Start_Time(Interval)"
    '********************************************************************************
    ''' <summary> Return the start time + interval in seconds</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Time_String_From_Start_Time(ByVal Interval As Double) As String
        Get
            ' This uses the same offset rule as the date variant. An offset that crosses midnight
            ' changes the date but still yields only the time of day.
            Dim tmpDate As Date = tmpStartTime
            tmpDate = tmpDate.Add(TimeSpan.FromSeconds(Interval))
            If _Software.TimeFormat Is Nothing Then Return Format(tmpDate, "HH:mm:ss")
            If _Software.TimeFormat.Trim = String.Empty Then Return Format(tmpDate, "HH:mm:ss")
            Return Format(tmpDate, _Software.TimeFormat)
        End Get
    End Property
#End Region
#Region "Get_XML_Date " 
    '********************************************************************************
    ''' <summary> Give back the date, consistent with XML-files</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Shared ReadOnly Property Get_XML_Date() As String
        Get
            ' This is always "yyyy-MM-ddTHH:mm:ss", a 24-hour clock with no fraction or time-zone
            ' offset, and it ignores the DateFormat and TimeFormat options. DateTime.Now is read
            ' once for both the date and the time.
            Return Format(System.DateTime.Now, "yyyy-MM-dd'T'HH:mm:ss")
        End Get
    End Property
#End Region
#End Region
#Region "Farbtafel"
#Region "Get_Farbtafel_Is_Open"
    '********************************************************************************
    ''' <summary> Check if the colour chart is open </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Farbtafel_Is_Open() As Boolean
        Get
            Return FarbtafelIstOpen
        End Get
        Set(ByVal value As Boolean)
            FarbtafelIstOpen = Value
        End Set
    End Property
#End Region
#Region "Get/Set_Farbtafel_Window"
    '********************************************************************************
    ''' <summary> Give back the colour chart window</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Farbtafel_Window() As frmNormfarbtafel
        Get
            Return Normfarbtafelfenster
        End Get
        Set(ByVal value As frmNormfarbtafel)
            Normfarbtafelfenster = Value
        End Set
    End Property
#End Region
#End Region
#Region "Adresspfad"
#Region "Get_Address_Path"
    '********************************************************************************
    ''' <summary> Give back the standart Addresspath </summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Address_Path() As String
        Get
            Return AdressPfad
        End Get
    End Property
#End Region
#End Region
#Region "Get_Beer_Path"
    '********************************************************************************
    ''' <summary> Give back the path, where the beer database is stored</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Beer_Path() As String
        Get
            Return Bierpfad
        End Get
    End Property
#End Region
#Region "XMLencoding"
#Region "Get/Set_XML_Encoding"
    '********************************************************************************
    ''' <summary> Used to set and give back the XML encoding 'UTF-8 or ASCII</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property XML_Encoding() As String
        Get
            Return XMLencoding
        End Get
        Set(ByVal value As String)
            XMLencoding = Value
        End Set
    End Property
#End Region
#End Region
#Region "Edition"
#Region "v_IsVista"
    '********************************************************************************
    ''' <summary> Check if the operating system is Windows NT 6 (Vista or later)</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend ReadOnly Property Runs_On_Vista() As Boolean
        Get
            ' This is an ordinal, case-sensitive substring test. Only an Os text containing
            ' exactly "Windows NT 6" returns True; any other text, including a "Windows NT 10"
            ' string, returns False. _MN_User.Os must not be Nothing, or IndexOf throws.
            If _MN_User.Os.IndexOf("Windows NT 6", StringComparison.Ordinal) > -1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region
#End Region
#Region "Originalmethode"
#Region "Set/Get_New_Method_Is_In_Database"
    '********************************************************************************
    ''' <summary> Point out, that the new method is in database and hence loaded by this name</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property New_Method_Is_In_Database() As Boolean
        Get
            Return NeueMethodeIstInDatenbank
        End Get
        Set(ByVal value As Boolean)
            NeueMethodeIstInDatenbank = Value
        End Set
    End Property
#End Region
#Region "Get/Set NeueMethodeIstGespeichert"
    '********************************************************************************
    ''' <summary> Point out, that a new method was saved</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property New_Method_Is_Saved() As Boolean
        Get
            Return NeueMethodeIstGespeichert
        End Get
        Set(ByVal value As Boolean)
            NeueMethodeIstGespeichert = Value
        End Set
    End Property
#End Region
#End Region
#Region "LineToSet"
#Region "Set Line"
    '********************************************************************************
    ''' <summary> Connect to the custom setting line string of the online form</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend WriteOnly Property Line() As String
        Set(ByVal value As String)
            ' The value is passed to the online window only when CheckOpenWindow("frmOnline")
            ' returns more than -99. Otherwise it is dropped and not stored anywhere.
            If CheckOpenWindow("frmOnline") > -99 Then OnlineFenster.Line = Value
        End Set
    End Property
#End Region
#End Region
#Region "Sprache"
#Region "Get/Set Sprache"
    '********************************************************************************
    ''' <summary> Set the langauge if changed in the menu</summary>
    ''' <remarks></remarks>
    '''******************************************************************************* 
    Friend Property Language() As String
        Get
            Return _Software.Sprache
        End Get
        Set(ByVal value As String)
            ' In VB, comparing a String to String.Empty with "=" is also True for Nothing, so both
            ' empty and Nothing become "English". A whitespace-only value is kept as it is.
            _Software.Sprache = Value
            ' Only the value stored in _Software is replaced. The caller's string is not modified.
            If _Software.Sprache = String.Empty Then
                _Software.Sprache = "English"
            End If
            ' The order matters: _lang must hold the new language before the batch list captions
            ' and form texts are rebuilt. Otherwise those texts would still be produced in the old
            ' language.
            _lang.Sprache = _Software.Sprache
            SetBatchListCaptions()
            Set_Text()
        End Set
    End Property
#End Region
#End Region
#Region "LetzteDatei"
#Region "Get/Set Last_File_Name"
    '********************************************************************************
    ''' <summary> Give back the last file name </summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Last_File_Name() As String
        Get
            Return LetzteDatei
        End Get
        Set(ByVal value As String)
            LetzteDatei = Value
        End Set
    End Property
#End Region
#End Region
#Region "LetzterPfad"
#Region "Get/Set Last_File_Path"
    '********************************************************************************
    ''' <summary> Give back the last file path </summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Last_File_Path() As String
        Get
            Return LetzterPfad
        End Get
        Set(ByVal value As String)
            LetzterPfad = Value
        End Set
    End Property
#End Region
#End Region
#Region "NanocheckPfad"
#Region "Get NanoCheck_Path"
    '********************************************************************************
    ''' <summary> Give back the NanoCheck path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property NanoCheck_Path() As String
        Get
            Return NanocheckPfad
        End Get
    End Property
#End Region
#End Region
#Region "Get_Nanocheck_Window"
    '********************************************************************************
    ''' <summary> Make New NanoCheck window and return if it is NC required</summary>
    ''' <remarks>Create an instance of NanocheckWindow, christen Me as Parent, 
    ''' set member NanocheckIsSet to FALSE, center window and let it come in front, 
    ''' show window as dialog, if users OKs ALL dialogs return TRUE and show the display window, if users don't OK one 
    ''' dialog he decides NOT to check, return FALSE and dispose the display window</remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Nanocheck_Window() As Boolean
        Get
            ' The flag is cleared before the dialog opens, so a True left over from an earlier
            ' check cannot count as a confirmation. frmNanocheck is expected to set it to True
            ' only when the user confirms every step.
            Dim Ergebnis As Boolean = True
            Try
                _Nano_Fenster = New frmNanocheck
                _Nano_Fenster.SetMyParent = Me
                ' This reset belongs to the confirmation protocol described at the start of this
                ' property.
                _Software.NanocheckIsSet = False
                _Nano_Fenster.StartPosition = FormStartPosition.CenterScreen
                _Nano_Fenster.BringToFront()
                ' The font check runs on the dialog's controls before it is shown, so any
                ' adjustments are visible when it opens.
                If _Software.UseFontChecker Then CheckFormFonts(_Nano_Fenster.Controls, _Nano_Fenster.Text)
                ' The display window is built before the modal dialog but is shown only after the
                ' check is confirmed. It is an MDI child of this form, placed manually at the
                ' top-left corner of the client area.
                _Nano_Anzeige_Fenster = New frmNanocheck_2
                _Nano_Anzeige_Fenster.SetMyParent = Me
                _Nano_Anzeige_Fenster.MdiParent = Me
                _Nano_Anzeige_Fenster.StartPosition = FormStartPosition.Manual
                _Nano_Anzeige_Fenster.Location = New Point(0, 0)
                ' ShowDialog blocks until the check dialog closes, so the flag is read only after
                ' the user has finished or cancelled.
                _Nano_Fenster.ShowDialog()
                ' An unconfirmed check returns False and disposes the display window without ever
                ' showing it. A confirmed one shows it and then applies the font check to the
                ' visible controls.
                If _Software.NanocheckIsSet = False Then
                    Ergebnis = False
                    ' The display window is disposed without having been shown, so an unconfirmed
                    ' check leaves no MDI child behind.
                    _Nano_Anzeige_Fenster.Dispose()
                Else
                    _Nano_Anzeige_Fenster.Show()
                    If _Software.UseFontChecker Then CheckFormFonts(_Nano_Anzeige_Fenster.Controls, _Nano_Anzeige_Fenster.Text)
                End If
                ' The flag is cleared again after it has been read, so the next caller of this
                ' property or other code starts from False.
                _Software.NanocheckIsSet = False
            Catch ex As Exception

                ' Errors are logged and not rethrown. The caller only receives the Boolean result.
                WriteError("Property GetNanocheckWindow", ex)
            End Try
            Return Ergebnis
        End Get
    End Property
#End Region
#Region "Get_Experiment_Window(Type)"
    ''' <summary> Make New Experiment window and return it</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend ReadOnly Property Get_Experiment_Window(ByVal Type As String) As frmExperiment
        Get
            Try
                ' Save_Type must be set before ShowDialog, which blocks until the experiment
                ' dialog is closed.
                Dim tmpExpFenster As New frmExperiment
                tmpExpFenster.SetMyParent = Me
                tmpExpFenster.StartPosition = FormStartPosition.CenterScreen
                tmpExpFenster.Save_Type = Type
                tmpExpFenster.ShowDialog()
                Return tmpExpFenster
            Catch ex As Exception
                WriteError("Property GetExperimentWindow", ex)
                ' After an error the caller receives Nothing and has to check for it.
                Return Nothing
            End Try

        End Get
    End Property
#End Region
#Region "Get/Set OriginalOpenPfad"
    ''' <summary> Give the string corresponding to the last original open path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Original_Open_Path() As String
        Get
            Return OriginalOpenPfad
        End Get
        Set(ByVal value As String)
            ' A path is stored only if the directory exists at the moment it is set. Nothing,
            ' empty or missing paths are ignored without an error, and the previous value is kept.
            ' All the following path setters follow the same rule.
            If Directory.Exists(Value) Then OriginalOpenPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set OriginalSavePfad"
    ''' <summary> Give the string corresponding to the last original save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Original_Save_Path() As String
        Get
            Return OriginalSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then OriginalSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set ScanOpenPfad"
    ''' <summary> Give the string corresponding to the last scan open path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Scan_Open_Path() As String
        Get
            Return ScanOpenPfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then ScanOpenPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set ScanSavePfad"
    ''' <summary> Give the string corresponding to the last scan save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Scan_Save_Path() As String
        Get
            Return ScanSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then ScanSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set LogoPfad"
    ''' <summary> Give the string corresponding to the last logo path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Logo_Save_Path() As String
        Get
            Return LogoPfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then LogoPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set Scan_Export_Pfad"
    ''' <summary> Give the string corresponding to the last scan export path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Scan_Export_Path() As String
        Get
            Return ScanExportPfad
        End Get
        Set(ByVal value As String)
            ' The export and import scan paths are kept separate, so a folder chosen for one does
            ' not change the other.
            If Directory.Exists(Value) Then ScanExportPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set Scan_Import_Pfad"
    ''' <summary> Give the string corresponding to the last scan import path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Scan_Import_Path() As String
        Get
            Return ScanImportPfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then ScanImportPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set GraphicSavePfad"
    ''' <summary> Give the string corresponding to the last graphic save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Graphic_Save_Path() As String
        Get
            Return GraphicSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then GraphicSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set StatistikSavePfad"
    ''' <summary> Give the string corresponding to the last statistics save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Statistik_Save_Path() As String
        Get
            Return StatistikSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then StatistikSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set StatistikOpenPfad"
    ''' <summary> Give the string corresponding to the last Statistik open path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Statistik_Open_Path() As String
        Get
            Return StatistikOpenPfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then StatistikOpenPfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set StandardSavePfad"
    ''' <summary> Give the string corresponding to the last standard save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Standard_Save_Path() As String
        Get
            Return StandardSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then StandardSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set KinetikSavePfad"
    ''' <summary> Give the string corresponding to the last kinetics save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Kinetik_Save_Path() As String
        Get
            Return KinetikSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then KinetikSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set BioSavePfad"
    ''' <summary> Give the string corresponding to the last bio method expission save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Bio_Save_Path() As String
        Get
            Return BioSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then BioSavePfad = Value
        End Set
    End Property
#End Region
#Region "Get/Set AnzeigeSavePfad"
    ''' <summary> Give the string corresponding to the last display save path</summary>
    ''' <remarks></remarks>
    '''*******************************************************************************
    Friend Property Anzeige_Save_Path() As String
        Get
            Return AnzeigeSavePfad
        End Get
        Set(ByVal value As String)
            If Directory.Exists(Value) Then AnzeigeSavePfad = Value
        End Set
    End Property
#End Region
#End Region
End Class
