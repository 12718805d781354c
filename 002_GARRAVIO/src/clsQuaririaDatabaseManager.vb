''' <summary>
''' Manages a database of result rows that is kept encrypted on disk, a table of special methods in
''' its own file, and an encrypted method file, all tied to a parent form. Assigning SetMyParent
''' runs the whole start-up: it sets paths and column types, recovers the database into a plain work
''' file, detects the language from the stored column names, builds column names in the database and
''' user languages, upgrades the loaded table and loads the method file. Callers then read or merge
''' rows through dsQuariria and dtQuariria. Close_Quariria_XML_Database writes the work file back
''' encrypted, with .old and backup copies, but only when QuaririaDatabaseHasChanged is set. Special
''' methods load lazily and are upgraded to the current column set, and Dispose saves everything
''' before releasing the datasets. Most methods catch and log their own exceptions through the
''' parent, so a failure leaves state partly updated instead of propagating.
''' </summary>
Friend Class clsQuaririaDatabaseManager
    Implements IDisposable

#Region " IDisposable Support "
    ''' <summary>
    ''' Dispose(Boolean) sets this on every call, including calls with disposing False, and checks
    ''' it so that CleanUp runs at most once; IsDisposed exposes it.
    ''' </summary>
    Private disposed As Boolean = False                                                 'to detect redundant calls

#End Region

    ''' <summary>
    ''' Owning form that supplies paths, language lookup, writer, encryptor and error log. Nearly
    ''' every method dereferences it, so SetMyParent must be assigned before anything else, and
    ''' WriteError drops errors silently while it is Nothing.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture given to every DataSet and DataTable Locale and used for numbers in log
    ''' texts, so stored values do not depend on the user's regional settings.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Highest column index, not the column count: the name and type arrays hold FieldCount + 1 =
    ''' 30 entries, indices 0 to 29, and index 29 is the last column.
    ''' </summary>
    Private Const FieldCount As Integer = 29
    ''' <summary>
    ''' Three parallel arrays indexed by column position: XMLNames holds column names in the
    ''' database language, LocalXMLNames holds captions in the user language, and QuaririaDataTypes
    ''' holds the column types. GetQuaririaDatabaseTable pairs them by index, so all three must keep
    ''' the same order.
    ''' </summary>
    Private XMLNames(FieldCount) As String, QuaririaDataTypes(FieldCount) As Type, LocalXMLNames(FieldCount) As String
    ''' <summary>
    ''' Former name of column 5 in the database language. CheckDatabaseStructure renames a column
    ''' that still carries this name to XMLNames(5) instead of adding a new column.
    ''' </summary>
    Private XMLNames5 As String = String.Empty
    Private LocalXMLNames5 As String = String.Empty
    ''' <summary>
    ''' Set by every upgrade and merge step. Close_Quariria_XML_Database writes the files only
    ''' while this is True.
    ''' </summary>
    Private QuaririaDatabaseHasChanged As Boolean = False
    ''' <summary>
    ''' Marks unsaved edits of mds and mdt. The two method-file setters set it, and SaveMethodFile
    ''' runs while it is True, through Method_File_Has_Changed or CleanUp.
    ''' </summary>
    Private MethodFileHasChanged As Boolean = False

    ''' <summary>
    ''' An empty table with defaults for callers to fill. CreateTable replaces both fields on every
    ''' read of Get_Data_Table or Get_Data_Set.
    ''' </summary>
    Private ds0 As DataSet = Nothing
    Private dt0 As DataTable = Nothing
    ''' <summary>
    ''' The loaded database: the dataset read from the work file and its table.
    ''' CheckDatabaseStructure finally points dtQuariria at the table named QUARIRIA.
    ''' </summary>
    Private dsQuariria As DataSet = Nothing
    Private dtQuariria As DataTable = Nothing
    ''' <summary>
    ''' Method file dataset and its MN_Teste table. LoadMethodFile fills them and SaveMethodFile
    ''' writes mds back.
    ''' </summary>
    Private mds As DataSet = Nothing
    Private mdt As DataTable = Nothing
    ''' <summary>
    ''' Special methods table, loaded lazily by LoadSpecialMethods or created empty by
    ''' CreateLeftDataset. OpenDataFile and Get_Customer_Methods_Data_Set both replace these fields
    ''' for a while.
    ''' </summary>
    Private ds_SpecialMethods As DataSet = Nothing
    Private dt_SpecialMethods As DataTable = Nothing

    ''' <summary>
    ''' The encrypted method file and its plain temporary copy. The copy exists only while
    ''' LoadMethodFile or SaveMethodFile runs, and both methods delete it at the start and at the
    ''' end.
    ''' </summary>
    Private MethodenFilePath As String = String.Empty
    Private MethodenFilePath2 As String = String.Empty
    ''' <summary>
    ''' Set in SetMyParent from the parent's method folder. OpenDataFile points it at a temp file
    ''' for a moment so that CreateLeftDataset does not overwrite the standard file.
    ''' </summary>
    Private SpezialMethodenPfad As String = String.Empty
    ''' <summary>
    ''' Language in which the stored columns are named, as detected by SetCorrectLanguage. It stays
    ''' empty until detection runs and becomes English when nothing matches.
    ''' </summary>
    Private Database_Language As String = String.Empty
    Private IniCodepage As System.Text.Encoding

    ''' <summary>
    ''' Folder, file name and full path for the database and for its backup, plus the plain work
    ''' file. SetPathes splits the full paths at the last backslash.
    ''' </summary>
    Private Structure DB_Path
        Dim DB_Pfad As String
        Dim DB_Pfad_Und_Name As String
        Dim Backup_Pfad As String
        Dim Backup_Pfad_Und_Name As String
        Dim DB_File_Name As String
        Dim Backup_File_Name As String
        Dim WorkPath As String
    End Structure

    Private DB As DB_Path
    ''' <summary>
    ''' Counts LoadMethodFile calls over the object's lifetime. The retry after a failure happens
    ''' only while this is 1, so only the first load is retried, and only once.
    ''' </summary>
    Private XML_Counter As Integer = 0
    ''' <summary>
    ''' Encoding for the method file in LoadMethodFile and SaveMethodFile. OpenDataFile and
    ''' Open_Quariria_XML_Database declare local encodings of the same code page.
    ''' </summary>
    Private enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")

    ''' <summary>
    ''' Assigning the parent runs start-up in a fixed order. SetPathes needs MyParent, CheckDatabase
    ''' leaves the plain work file that SetCorrectLanguage opens, Database_Language selects the
    ''' XMLNames texts, and CheckDatabaseStructure needs those names. An exception that escapes a
    ''' step skips all remaining steps, though most steps catch their own.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            Try
                MyParent = value
                SetPathes(MyParent.Daten_Bank_Path)
                InitializeTypes()
                ' XMLNames has no names yet at this point. A new database written here has no
                ' rows, and CheckDatabaseStructure replaces any table without rows with a fresh
                ' one built from the names initialized below.
                CheckDatabase()
                ' Must run before the first Initialize_XML_Names call, which reads
                ' Database_Language.
                SetCorrectLanguage()
                SpezialMethodenPfad = MyParent.Get_Method_Folder & "\special_methods.xml"
                Initialize_XML_Names(XMLNames, XMLNames5, Database_Language)
                ' Captions use the software language, which can differ from the language the
                ' stored columns are named in.
                Initialize_XML_Names(LocalXMLNames, LocalXMLNames5, MyParent._Software.Sprache)
                CheckDatabaseStructure()
                LoadMethodFile()
            Catch ex As Exception
                WriteError("Property SetMyParent", ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns the array itself, not a copy. Initialize_XML_Names replaces the array rather than
    ''' refilling it, so a reference taken earlier keeps the names it had at that time.
    ''' </summary>
    Friend ReadOnly Property Get_XML_Names() As String()
        Get
            Return XMLNames
        End Get
    End Property

    Friend ReadOnly Property Get_XML_Types() As Type()
        Get
            Return QuaririaDataTypes
        End Get
    End Property

    Default Friend ReadOnly Property GetLanguage(ByVal Sprache As String) As String()
        Get
            ' The column names in Sprache, read as GetLanguage(Sprache) or as the default
            ' property. Rebuilds the shared LocalXMLNames for Sprache, so captions of tables built
            ' afterwards follow this language too.
            Initialize_XML_Names(LocalXMLNames, LocalXMLNames5, Sprache)
            Return LocalXMLNames
        End Get
    End Property

    Friend ReadOnly Property Get_Local_XML_Names5() As String
        Get
            Return LocalXMLNames5
        End Get
    End Property

    Friend ReadOnly Property Get_XML_Names5() As String
        Get
            Return XMLNames5
        End Get
    End Property

    ''' <summary>
    ''' Callers can set this to force or suppress the next write in Close_Quariria_XML_Database.
    ''' </summary>
    Friend Property Quariria_Database_Has_Changed() As Boolean
        Get
            Return QuaririaDatabaseHasChanged
        End Get
        Set(ByVal value As Boolean)
            QuaririaDatabaseHasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Either value saves the method file when edits are pending and then clears the flag. The
    ''' assigned value itself is never stored, so setting True without pending edits does nothing.
    ''' </summary>
    Friend Property Method_File_Has_Changed() As Boolean
        Get
            Return MethodFileHasChanged
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If MethodFileHasChanged Then
                    SaveMethodFile()
                    MethodFileHasChanged = False
                End If
            Else
                If MethodFileHasChanged Then
                    SaveMethodFile()
                    MethodFileHasChanged = False
                End If
            End If
        End Set
    End Property

    Friend ReadOnly Property Get_Data_Table() As DataTable
        Get
            ' Each read builds a new empty dataset and table and replaces dt0, so Get_Data_Table
            ' and Get_Data_Set give separate objects.
            CreateTable()
            Return dt0
        End Get
    End Property

    Friend ReadOnly Property Get_Data_Set() As DataSet
        Get
            CreateTable()
            Return ds0
        End Get
    End Property

    ''' <summary>
    ''' Replaces the database path and rereads the backup path from the parent. Nothing is reopened;
    ''' the new path is used the next time Close_Quariria_XML_Database writes.
    ''' </summary>
    Friend WriteOnly Property Set_New_Path() As String
        Set(ByVal value As String)
            SetPathes(value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning a table or a dataset marks the method file as changed but saves nothing.
    ''' SaveMethodFile writes mds, so a table assigned here that is not part of mds is not what gets
    ''' saved.
    ''' </summary>
    Friend Property Get_Method_File_Table() As DataTable
        Get
            Return mdt
        End Get
        Set(ByVal value As DataTable)
            mdt = value
            MethodFileHasChanged = True
        End Set
    End Property

    Friend Property Get_Method_File_DataSet() As DataSet
        Get
            Return mds
        End Get
        Set(ByVal value As DataSet)
            mds = value
            MethodFileHasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Opens the work file on first use. Later calls return the same dataset that
    ''' CheckDatabaseStructure and the merge methods modify.
    ''' </summary>
    Friend ReadOnly Property Get_Quariria_Dataset() As DataSet
        Get
            If dsQuariria Is Nothing Then Open_Quariria_XML_Database()
            Return dsQuariria
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>
    ''' Detects the language lazily when SetMyParent has not run or when detection left the value
    ''' empty.
    ''' </summary>
    Friend ReadOnly Property Get_Database_Language() As String
        Get
            If Database_Language = String.Empty Then SetCorrectLanguage()
            Return Database_Language
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        'Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
        '
        'If disposing equals true, the method has been called directly or indirectly by a
        'user's code. Managed and unmanaged resources can be disposed.
        '
        'If disposing equals false, the method has been called by the 
        'runtime from inside the finalizer and you should not reference other objects.
        'Only unmanaged resources can be disposed.
        Try
            'Check to see if Dispose has already been called.
            If Not Me.disposed Then
                'If disposing equals true, dispose all managed and unmanaged resources.
                If disposing Then
                    'Dispose managed resources.
                    CleanUp()
                    Me.disposed = True
                End If
                'Release unmanaged resources.
            End If
            ' Also marks the object disposed on a call with disposing False, after which CleanUp
            ' can no longer run.
            disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves before it releases anything. The database is written and its work file deleted, the
    ''' special methods file is backed up, and pending method edits are saved while mds still
    ''' exists; only then are the datasets disposed and the paths cleared. Errors are swallowed
    ''' without logging, and the first failure skips everything after it.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Close_Quariria_XML_Database(True)
            CopySpecialMethods()
            If MethodFileHasChanged Then SaveMethodFile()

            XMLNames = Nothing
            XMLNames = Nothing
            If Not dt0 Is Nothing Then
                dt0.Dispose()
                dt0 = Nothing
            End If
            If Not ds0 Is Nothing Then
                ds0.Dispose()
                ds0 = Nothing
            End If
            If Not dtQuariria Is Nothing Then
                dtQuariria.Dispose()
                dtQuariria = Nothing
            End If
            If Not dt_SpecialMethods Is Nothing Then
                dt_SpecialMethods.Dispose()
                dt_SpecialMethods = Nothing
            End If
            If Not ds_SpecialMethods Is Nothing Then
                ds_SpecialMethods.Dispose()
                ds_SpecialMethods = Nothing
            End If
            If Not dsQuariria Is Nothing Then
                dsQuariria.Dispose()
                dsQuariria = Nothing
            End If
            If Not mdt Is Nothing Then
                mdt.Dispose()
                mdt = Nothing
            End If
            If Not mds Is Nothing Then
                mds.Dispose()
                mds = Nothing
            End If

            DB.Backup_Pfad = String.Empty
            DB.Backup_Pfad_Und_Name = String.Empty
            DB.DB_Pfad = String.Empty
            DB.DB_Pfad_Und_Name = String.Empty
            DB.DB_File_Name = String.Empty
            DB.Backup_File_Name = String.Empty
            DB.WorkPath = String.Empty
            ' Resets the structure to its default, which leaves every path field Nothing.
            DB = Nothing

        Catch ex As Exception
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        'This code added by Visual Basic to correctly implement the disposable pattern.
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prefixes the class and caller name to the exception text and passes it to the parent's log.
    ''' Any error while logging, including a missing parent, is ignored, so this method never
    ''' throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim errMsg As String = "Class clsQuaririaDatabaseManager, " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(errMsg, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only sets the work file and method file paths under the shared data folder. Everything that
    ''' needs the parent waits for SetMyParent.
    ''' </summary>
    Friend Sub New()
        Try
            XMLNames.Initialize()
            QuaririaDataTypes.Initialize()
            LocalXMLNames.Initialize()
            DB = New DB_Path
            DB.Backup_Pfad = String.Empty
            DB.Backup_Pfad_Und_Name = String.Empty
            DB.DB_Pfad = String.Empty
            DB.DB_Pfad_Und_Name = String.Empty
            DB.DB_File_Name = String.Empty
            DB.Backup_File_Name = String.Empty
            ' Plain working copy of the encrypted database. CheckDatabase fills it and
            ' Close_Quariria_XML_Database encrypts it back.
            DB.WorkPath = frmUVIS.Data_Path & "\ini\quariria_tmp_db.xml"
            IniCodepage = System.Text.Encoding.GetEncoding("windows-1252")
            MethodenFilePath = frmUVIS.Data_Path & "\ini\methodenfile.xml"
            MethodenFilePath2 = frmUVIS.Data_Path & "\ini\methodenfile_tmp.xml"
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the database path from the argument and the backup path from the parent. For example,
    ''' "C:\data\db.xml" gives the folder "C:\data" and the file name "db.xml".
    ''' </summary>
    Private Sub SetPathes(ByVal DB_Path As String)

        Try
            DB.DB_Pfad_Und_Name = DB_Path
            DB.DB_Pfad = GetFolderName(DB.DB_Pfad_Und_Name)
            DB.DB_File_Name = GetFileName(DB.DB_Pfad_Und_Name)

            DB.Backup_Pfad_Und_Name = MyParent.Daten_Bank_Backup_Pfad
            DB.Backup_Pfad = GetFolderName(DB.Backup_Pfad_Und_Name)
            DB.Backup_File_Name = GetFileName(DB.Backup_Pfad_Und_Name)
        Catch ex As Exception
            WriteError("Sub SetPathes, DB_Path = " & DB_Path, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the part after the last backslash. It returns empty when there is no backslash or
    ''' the backslash sits at index 0 or 1, so "\x.xml" gives empty, and also after a logged error
    ''' such as Nothing input.
    ''' </summary>
    Private Function GetFileName(ByVal Pfad As String) As String
        Try
            Dim t As Integer = Pfad.LastIndexOf("\", StringComparison.Ordinal)
            If t > 1 Then
                Return Pfad.Substring(t + 1)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            WriteError("Function GetFileName, Pfad = " & Pfad, ex)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Counterpart of GetFileName: returns the part before the last backslash, so "C:\data\db.xml"
    ''' gives "C:\data", while "db.xml" with no backslash gives empty.
    ''' </summary>
    Private Function GetFolderName(ByVal Pfad As String) As String
        Try
            Dim t As Integer = Pfad.LastIndexOf("\", StringComparison.Ordinal)
            If t > 1 Then
                Return Pfad.Substring(0, t)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            WriteError("Function GetFolderName, Pfad = " & Pfad, ex)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Fills a new array with the 30 column names for Sprache from the parent's language table, so
    ''' each position carries the same column in every language. Entries 18, 19, 21 and 29 are fixed
    ''' texts, and entry 20 comes from a different section. Name5 receives the former name of column
    ''' 5. An error leaves Names partly filled, because the new array is already assigned.
    ''' </summary>
    Private Sub Initialize_XML_Names(ByRef Names As String(), ByRef Name5 As String, ByVal Sprache As String)
        Try
            Names = New String(FieldCount) {}

            Names(0) = MyParent._lang.GetLangVal("XML_Photometer", "Nummer", Sprache)
            Names(1) = MyParent._lang.GetLangVal("XML_Photometer", "Name", Sprache)
            Names(2) = MyParent._lang.GetLangVal("XML_Photometer", "Ort", Sprache)
            Names(3) = MyParent._lang.GetLangVal("XML_Photometer", "Datum", Sprache)
            Names(4) = MyParent._lang.GetLangVal("XML_Photometer", "Zeit", Sprache)
            Names(5) = MyParent._lang.GetLangVal("XML_Photometer", "Zähler ", Sprache)
            Names(6) = MyParent._lang.GetLangVal("XML_Photometer", "Wert", Sprache)
            Names(7) = MyParent._lang.GetLangVal("XML_Photometer", "Einheit", Sprache)
            Names(8) = MyParent._lang.GetLangVal("XML_Photometer", "Bemerkung", Sprache)
            Names(9) = MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung", Sprache)
            Names(10) = MyParent._lang.GetLangVal("XML_Photometer", "Anwender", Sprache)
            Names(11) = MyParent._lang.GetLangVal("XML_Photometer", "SN", Sprache)
            Names(12) = MyParent._lang.GetLangVal("XML_Photometer", "Digits", Sprache)
            Names(13) = MyParent._lang.GetLangVal("XML_Photometer", "SendTo", Sprache)
            Names(14) = MyParent._lang.GetLangVal("XML_Photometer", "ST_CONC", Sprache)
            Names(15) = MyParent._lang.GetLangVal("XML_Photometer", "ST_CONC_D", Sprache)
            Names(16) = MyParent._lang.GetLangVal("XML_Photometer", "LOT_TEST", Sprache)
            Names(17) = MyParent._lang.GetLangVal("XML_Photometer", "LOT_ST", Sprache)
            Names(18) = "IQC_M_Counter"
            Names(19) = "IQC_D_Counter"
            Names(20) = MyParent._lang.GetLangVal("frmStatistik", "ShortExt", Sprache)
            Names(21) = "deleted"
            Names(22) = MyParent._lang.GetLangVal("XML_Photometer", "MeasuredTurb", Sprache)
            Names(23) = MyParent._lang.GetLangVal("XML_Photometer", "SetTurb", Sprache)

            Names(24) = MyParent._lang.GetLangVal("XML_Photometer", "SampleDate", Sprache)
            Names(25) = MyParent._lang.GetLangVal("XML_Photometer", "SampleTime", Sprache)
            Names(26) = MyParent._lang.GetLangVal("XML_Photometer", "SampleAuthor", Sprache)
            Names(27) = MyParent._lang.GetLangVal("XML_Photometer", "SampleType", Sprache)
            Names(28) = MyParent._lang.GetLangVal("XML_Photometer", "ESTIMATED", Sprache)

            Names(FieldCount) = "FLAG_1"

            Name5 = MyParent._lang.GetLangVal("XML_Photometer", "Zähler_OLD", Sprache)

        Catch ex As Exception
            WriteError("Sub Initialize_XML_Names", ex)
        End Try
    End Sub

    Friend Function Get_Special_Methods_Data_Table() As DataTable
        Try
            ' Loads only while the table is missing. Get_Customer_Methods_Data_Set restores both
            ' fields after its own load, so a customer load does not replace this table.
            If dt_SpecialMethods Is Nothing Then LoadSpecialMethods()

            ' Tables(0) is read on each call. If loading left ds_SpecialMethods as Nothing, the
            ' access throws and Nothing is returned.
            dt_SpecialMethods = ds_SpecialMethods.Tables(0)
            Return dt_SpecialMethods
        Catch ex As Exception
            WriteError("Function Get_Special_Methods_Data_Table", ex)
        End Try
        Return Nothing
    End Function

    Friend Function Get_Special_Methods_Data_Set() As DataSet
        Try
            If ds_SpecialMethods Is Nothing Then LoadSpecialMethods()
            Return ds_SpecialMethods
        Catch ex As Exception
            WriteError("Function Get_Special_Methods_Data_Set", ex)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Saves the current special methods fields, lets LoadCustomerMethods fill them from Pfad,
    ''' takes the result and restores the fields. The customer file goes through the same upgrade as
    ''' the standard file, so a file at Pfad with several tables is rewritten in the single-table
    ''' layout.
    ''' </summary>
    Friend Function Get_Customer_Methods_Data_Set(ByVal Pfad As String) As DataSet
        Try
            ' The file is read into a dataset of its own; the shared special methods are kept.
            Dim Lokal As DataSet = ds_SpecialMethods, LokalTabelle As DataTable = dt_SpecialMethods
            LoadCustomerMethods(Pfad)
            Dim Kunde As DataSet = ds_SpecialMethods
            ds_SpecialMethods = Lokal : dt_SpecialMethods = LokalTabelle
            Return Kunde
        Catch ex As Exception
            WriteError("Function Get_Special_Methods_Data_Set, Pfad = " & Pfad, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Handles three cases. If no file exists at the method-folder path, an older copy in the ini
    ''' folder is moved there, or else an empty table is created. A file whose EncryptIni check
    ''' fails is handled as corrupt, and a normal file is read. Each case ends with
    ''' ds_SpecialMethods set by OpenDataFile or CreateLeftDataset.
    ''' </summary>
    Private Sub LoadSpecialMethods()
        Try
            Dim Message As String = String.Empty
            If Not IO.File.Exists(SpezialMethodenPfad) Then
                'copy old file from IniPath to DataPath
                Dim old As String = frmUVIS.Data_Path & "\ini\special_methods.xml"
                If IO.File.Exists(old) Then
                    ' The file is copied first, then the copy is logged, then the old file is
                    ' deleted, so a failed copy leaves the old file in place for the next start.
                    IO.File.Copy(old, SpezialMethodenPfad)
                    Message = "  - standard method database copied from " & old & " to " & SpezialMethodenPfad
                    MyParent._Writer.Save_Message = Message
                    IO.File.Delete(old)
                    ' The moved file is passed to EncryptIni with False before OpenDataFile reads
                    ' it, the same as a file that is already in place.
                    MyParent.EncryptIni(SpezialMethodenPfad, False)
                    OpenDataFile(SpezialMethodenPfad)
                Else
                    CreateLeftDataset(True)
                End If
            Else
                ' A False result is treated as a corrupt or externally changed file, which is
                ' copied to ".cor" before deletion. With IsSave the user is only informed and the
                ' file is replaced by an empty one. Otherwise Yes loads it anyway and No replaces
                ' it.
                Dim Result As Boolean = MyParent.EncryptIni(SpezialMethodenPfad, False)
                If Not Result Then
                    Dim Dialog_result As Integer
                    Dim Dateiname As String = SpezialMethodenPfad & ".cor"
                    Dialog_result = -99
                    MyParent._Writer.Save_Message = "   --- method file is corrupted / externally changed"
                    If MyParent._Software.IsSave Then
                        Message = MyParent._lang.GetLangVal("frmMethodCenter", "CorruptDataFile2") & vbCrLf
                        Message = Message & "'" & SpezialMethodenPfad & "'"
                        MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        IO.File.Copy(SpezialMethodenPfad, Dateiname, True)
                        IO.File.Delete(SpezialMethodenPfad)
                        MyParent._Writer.Save_Message = "   --- method file deleted due to security settings"
                        CreateLeftDataset(True)
                    Else
                        Message = MyParent._lang.GetLangVal("frmMethodCenter", "CorruptDataFile") & vbCrLf
                        Message = Message & "'" & SpezialMethodenPfad & "'"
                        Dialog_result = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        If Dialog_result = Windows.Forms.DialogResult.No Then
                            IO.File.Copy(SpezialMethodenPfad, Dateiname, True)
                            IO.File.Delete(SpezialMethodenPfad)
                            MyParent._Writer.Save_Message = "   --- user decided to delete corrupt file"
                            CreateLeftDataset(True)
                        Else
                            MyParent._Writer.Save_Message = "   --- user decided to load corrupt file"
                            OpenDataFile(SpezialMethodenPfad)
                        End If
                    End If
                Else
                    OpenDataFile(SpezialMethodenPfad)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub LoadSpecialMethods", ex)
        End Try
    End Sub

    Private Sub LoadCustomerMethods(ByVal Pfad As String)
        Try
            MyParent.EncryptIni(Pfad, False)
            OpenDataFile(Pfad)
        Catch ex As Exception
            WriteError("Sub LoadCustomerMethods", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a special methods file and brings it to the current layout. A file with one table gets
    ''' any missing TURBIDITY, BARCODE, DELETED and CREATED columns added in memory only. A file
    ''' with more tables has its second table copied into a fresh template, and the result replaces
    ''' the file at Pfad. If no error occurs, the file at Pfad is finally passed to EncryptIni with
    ''' True.
    ''' </summary>
    Private Sub OpenDataFile(ByVal Pfad As String)
        Dim MethodColumn As DataColumn = Nothing

        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
        Try
            Try
                ds_SpecialMethods = New DataSet
                ds_SpecialMethods.Locale = CI
                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(Pfad, ds_SpecialMethods, enc)
                If ds_SpecialMethods.Tables.Count = 1 Then
                    dt_SpecialMethods = ds_SpecialMethods.Tables(0)
                    If Not dt_SpecialMethods.Columns.Contains("TURBIDITY") Then
                        ' TURBIDITY is added without values, so existing rows keep DBNull in it.
                        dt_SpecialMethods.Columns.Add("TURBIDITY", Type.GetType("System.Int32"))
                    End If
                    If Not dt_SpecialMethods.Columns.Contains("BARCODE") Then
                        dt_SpecialMethods.Columns.Add("BARCODE", Type.GetType("System.Int32"))
                        For i As Integer = 0 To dt_SpecialMethods.Rows.Count - 1
                            dt_SpecialMethods.Rows(i)("BARCODE") = 0
                        Next
                    End If
                    If Not dt_SpecialMethods.Columns.Contains("DELETED") Then
                        dt_SpecialMethods.Columns.Add("DELETED", Type.GetType("System.Boolean"))
                        ' Adding DELETED or CREATED also renumbers column 0 by row position, so
                        ' three rows get 0, 1 and 2.
                        For i As Integer = 0 To dt_SpecialMethods.Rows.Count - 1
                            dt_SpecialMethods.Rows(i)(0) = i
                            dt_SpecialMethods.Rows(i)("DELETED") = False
                        Next
                    End If
                    If Not dt_SpecialMethods.Columns.Contains("CREATED") Then
                        dt_SpecialMethods.Columns.Add("CREATED", Type.GetType("System.String"))
                        For i As Integer = 0 To dt_SpecialMethods.Rows.Count - 1
                            dt_SpecialMethods.Rows(i)(0) = i
                            dt_SpecialMethods.Rows(i)("CREATED") = MyParent.Get_Date_String
                        Next
                    End If
                Else
                    ' Reads the file a second time into a dataset of its own and uses Tables(1) as
                    ' the source. A file with no tables throws here, and the final EncryptIni call
                    ' is then skipped.
                    Using ds As New DataSet
                        ds.Locale = CI
                        MyParent._Writer.Reset_XML_Counter()
                        MyParent._Writer.DS_Read_XML(Pfad, ds, enc)
                        Using dt As DataTable = ds.Tables(1)
                            If Not dt.Columns.Contains("TURBIDITY") Then dt.Columns.Add("TURBIDITY", Type.GetType("System.Int32"))
                            If Not dt.Columns.Contains("BARCODE") Then
                                dt.Columns.Add("BARCODE", Type.GetType("System.Int32"))
                                For i As Integer = 0 To dt.Rows.Count - 1
                                    dt.Rows(i)("BARCODE") = 0
                                Next
                            End If
                            If Not dt.Columns.Contains("DELETED") Then
                                dt.Columns.Add("DELETED", Type.GetType("System.Boolean"))
                                For i As Integer = 0 To dt.Rows.Count - 1
                                    dt.Rows(i)(0) = i
                                    dt.Rows(i)("DELETED") = False
                                Next
                            End If
                            If Not dt.Columns.Contains("CREATED") Then
                                dt.Columns.Add("CREATED", Type.GetType("System.String"))
                                For i As Integer = 0 To dt.Rows.Count - 1
                                    dt.Rows(i)(0) = i
                                    dt.Rows(i)("CREATED") = MyParent.Get_Date_String
                                Next
                            End If
                            ' CreateLeftDataset also writes an empty method file to
                            ' SpezialMethodenPfad, so it is pointed at a temporary file here and
                            ' the standard file stays untouched.
                            Dim StandardPfad As String = SpezialMethodenPfad
                            Dim TempPfad As String = IO.Path.GetTempFileName()
                            SpezialMethodenPfad = TempPfad
                            CreateLeftDataset(False)
                            SpezialMethodenPfad = StandardPfad
                            If IO.File.Exists(TempPfad) Then IO.File.Delete(TempPfad)
                            dt_SpecialMethods = ds_SpecialMethods.Tables(0)

                            Dim dr As DataRow = Nothing
                            ' Copies by position. The template has 31 columns, so Count - 3 = 28
                            ' and source columns 1 to 28 fill Method_NUMBER through BARCODE.
                            ' Column 0 gets the row index, index 29 (equal to FieldCount) is
                            ' CREATED and 30 is DELETED, so the source's first 29 columns must
                            ' follow the template order.
                            For i As Integer = 0 To ds.Tables(1).Rows.Count - 1
                                dr = dt_SpecialMethods.NewRow
                                dr(0) = i
                                For n As Integer = 1 To dt_SpecialMethods.Columns.Count - 3
                                    dr(n) = ds.Tables(1).Rows(i)(n)
                                Next
                                dr(FieldCount) = MyParent.Get_Date_String
                                dr(30) = False
                                dt_SpecialMethods.Rows.Add(dr)
                            Next

                            ' The multi-table original is deleted here and rewritten below from
                            ' ds_SpecialMethods in the single-table layout.
                            IO.File.Delete(Pfad)
                        End Using
                    End Using

                    ' The lookup finds the template's Method_NAME column because
                    ' DataColumnCollection falls back to a case-insensitive match when no exact
                    ' name exists.
                    MethodColumn = dt_SpecialMethods.Columns("METHOD_NAME")
                    If Not MethodColumn.MaxLength = 100 Then MethodColumn.MaxLength = 100
                    MyParent._Writer.DS_Save_XML(Pfad, ds_SpecialMethods, enc)
                End If
                ' Runs for both layouts. In the one-table case, the columns added above are not
                ' written to the file here.
                MyParent.EncryptIni(Pfad, True)
            Catch ex As Exception
                WriteError("Sub OpenDataFile", ex)
            End Try
        Finally
            MethodColumn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds the empty special methods table with 31 columns, indices 0 to 30, and writes it to
    ''' SpezialMethodenPfad. OpenDataFile copies rows by position into this layout, so inserting or
    ''' reordering columns here shifts its index arithmetic. EncryptResult False skips the
    ''' EncryptIni call; this is used when the file is only temporary.
    ''' </summary>
    Private Sub CreateLeftDataset(ByVal EncryptResult As Boolean)
        Try
            ds_SpecialMethods = New DataSet
            ds_SpecialMethods.Locale = CI
            dt_SpecialMethods = New DataTable("Method")
            dt_SpecialMethods.Locale = CI
            With dt_SpecialMethods
                .Columns.Add("Method_ID", Type.GetType("System.Int32"))
                .Columns.Add("Method_NUMBER", Type.GetType("System.Int32"))
                .Columns.Add("Method_NAME", Type.GetType("System.String"))
                .Columns.Add("Method_TYPE", Type.GetType("System.Int32"))
                .Columns.Add("CALCULATION_TYPE", Type.GetType("System.Int32"))
                .Columns.Add("WAVELENGTH_1", Type.GetType("System.Int32"))
                .Columns.Add("WAVELENGTH_2", Type.GetType("System.Int32"))
                .Columns.Add("WAVELENGTH_3", Type.GetType("System.Int32"))
                .Columns.Add("WAVELENGTH_4", Type.GetType("System.Int32"))
                .Columns.Add("UNIT", Type.GetType("System.String"))
                .Columns.Add("FORM", Type.GetType("System.String"))
                .Columns.Add("CUVETTE", Type.GetType("System.Int32"))
                .Columns.Add("F0", Type.GetType("System.Double"))
                .Columns.Add("F1", Type.GetType("System.Double"))
                .Columns.Add("F2", Type.GetType("System.Double"))
                .Columns.Add("F3", Type.GetType("System.Double"))
                .Columns.Add("F4", Type.GetType("System.Double"))
                .Columns.Add("RANGE_1", Type.GetType("System.Double"))
                .Columns.Add("RANGE_2", Type.GetType("System.Double"))
                .Columns.Add("DECIMALS", Type.GetType("System.Int32"))
                .Columns.Add("DIRECTION", Type.GetType("System.Int32"))
                .Columns.Add("CORRECTION", Type.GetType("System.Int32"))
                .Columns.Add("TIME_1", Type.GetType("System.Int32"))
                .Columns.Add("TIME_2", Type.GetType("System.Int32"))
                .Columns.Add("IS_SCAN_CINETIC", Type.GetType("System.Int32"))
                .Columns.Add("SCAN_CINETIC_NUMBER", Type.GetType("System.Int32"))
                .Columns.Add("SCAN_CINETIC_TIME", Type.GetType("System.Double"))
                .Columns.Add("TURBIDITY", Type.GetType("System.Int32"))
                .Columns.Add("BARCODE", Type.GetType("System.Int32"))
                .Columns.Add("CREATED", Type.GetType("System.String"))
                .Columns.Add("DELETED", Type.GetType("System.Boolean"))
            End With
            ds_SpecialMethods.Tables.Add(dt_SpecialMethods)
            MyParent._Writer.DS_Save_XML(SpezialMethodenPfad, ds_SpecialMethods, System.Text.Encoding.GetEncoding("windows-1252"))
            If EncryptResult Then MyParent.EncryptIni(SpezialMethodenPfad, True)
        Catch ex As Exception
            WriteError("Sub CreateLeftDataset, EncryptResult = " & EncryptResult.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Overwrites special_methods_backup.xml in the backup folder with the current special methods
    ''' file. Nothing happens when the path is unset or the file does not exist.
    ''' </summary>
    Private Sub CopySpecialMethods()
        Try
            Dim BackupPath As String = DB.Backup_Pfad & "\special_methods_backup.xml"
            If SpezialMethodenPfad.Trim.Length > 0 Then
                If IO.File.Exists(SpezialMethodenPfad) Then
                    If IO.File.Exists(BackupPath) Then IO.File.Delete(BackupPath)
                    IO.File.Copy(SpezialMethodenPfad, BackupPath)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub CopySpecialMethods", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column types by position, parallel to Initialize_XML_Names: for example, index 5 is
    ''' Int32, index 6 is Double, and indices 13 and 21 are Boolean. The defaults in CreateTable and
    ''' the null fill in CheckDatabaseStructure assign values that must match these types.
    ''' </summary>
    Private Sub InitializeTypes()
        Try
            QuaririaDataTypes(0) = Type.GetType("System.String")
            QuaririaDataTypes(1) = Type.GetType("System.String")
            QuaririaDataTypes(2) = Type.GetType("System.String")
            QuaririaDataTypes(3) = Type.GetType("System.String")
            QuaririaDataTypes(4) = Type.GetType("System.String")
            QuaririaDataTypes(5) = Type.GetType("System.Int32")
            QuaririaDataTypes(6) = Type.GetType("System.Double")
            QuaririaDataTypes(7) = Type.GetType("System.String")
            QuaririaDataTypes(8) = Type.GetType("System.String")
            QuaririaDataTypes(9) = Type.GetType("System.String")
            QuaririaDataTypes(10) = Type.GetType("System.String")
            QuaririaDataTypes(11) = Type.GetType("System.String")
            QuaririaDataTypes(12) = Type.GetType("System.Int32")
            QuaririaDataTypes(13) = Type.GetType("System.Boolean")
            QuaririaDataTypes(14) = Type.GetType("System.Double")
            QuaririaDataTypes(15) = Type.GetType("System.Double")
            QuaririaDataTypes(16) = Type.GetType("System.String")
            QuaririaDataTypes(17) = Type.GetType("System.String")
            QuaririaDataTypes(18) = Type.GetType("System.Int32")
            QuaririaDataTypes(19) = Type.GetType("System.Int32")
            QuaririaDataTypes(20) = Type.GetType("System.Double")
            QuaririaDataTypes(21) = Type.GetType("System.Boolean")
            QuaririaDataTypes(22) = Type.GetType("System.Int32")
            QuaririaDataTypes(23) = Type.GetType("System.Int32")
            QuaririaDataTypes(24) = Type.GetType("System.String")
            QuaririaDataTypes(25) = Type.GetType("System.String")
            QuaririaDataTypes(26) = Type.GetType("System.String")
            QuaririaDataTypes(27) = Type.GetType("System.String")
            QuaririaDataTypes(28) = Type.GetType("System.Double")
            QuaririaDataTypes(FieldCount) = Type.GetType("System.String")
        Catch ex As Exception
            WriteError("Sub InitializeTypes", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new empty table named QUARIRIA with one column for each index from 0 to FieldCount.
    ''' After a logged error it returns Nothing, which makes the callers' Tables.Add throw in turn.
    ''' </summary>
    Private Function GetQuaririaDatabaseTable() As DataTable
        Try
            Using dt As New DataTable("QUARIRIA")
                dt.Locale = CI
                dt.Clear()
                For i As Integer = 0 To XMLNames.GetUpperBound(0)
                    Using dc As New DataColumn(XMLNames(i), QuaririaDataTypes(i))
                        ' Column names use the database language (XMLNames) and captions the user
                        ' language (LocalXMLNames). Both arrays and QuaririaDataTypes must share
                        ' length and order.
                        dc.Caption = LocalXMLNames(i)
                        dt.Columns.Add(dc)
                    End Using
                Next
                dt.Rows.Clear()
                Return dt
            End Using
        Catch ex As Exception
            WriteError("Function GetQuaririaDatabaseTable", ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes an empty database in plain XML to the work file, not to the database path. The
    ''' encrypted file is produced only when Close_Quariria_XML_Database finds
    ''' QuaririaDatabaseHasChanged set.
    ''' </summary>
    Private Sub SaveNewQuaririaDatabaseXML()
        Try
            Using ds As New DataSet("QUARIRIA")
                ds.Locale = CI
                ds.Tables.Add(GetQuaririaDatabaseTable())
                MyParent._Writer.DS_Save_XML(DB.WorkPath, ds, System.Text.Encoding.GetEncoding("windows-1252"))
            End Using
        Catch ex As Exception
            WriteError("Sub SaveNewQuaririaDatabaseXML", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets defaults by position, so rows that callers add start with empty texts, zero numbers,
    ''' True in column 13 and False in the deleted column 21; columns not listed keep DBNull. dt0
    ''' already belongs to the new ds0, so a caller cannot add it to another DataSet without
    ''' removing it first.
    ''' </summary>
    Private Sub CreateTable()
        Try
            ds0 = New DataSet
            ds0.Locale = CI
            ds0.Clear()
            dt0 = GetQuaririaDatabaseTable()
            dt0.Columns(8).DefaultValue = String.Empty
            dt0.Columns(13).DefaultValue = True
            dt0.Columns(14).DefaultValue = 0
            dt0.Columns(15).DefaultValue = 0
            dt0.Columns(16).DefaultValue = String.Empty
            dt0.Columns(17).DefaultValue = String.Empty
            dt0.Columns(21).DefaultValue = False
            For i As Integer = 24 To 27
                dt0.Columns(i).DefaultValue = String.Empty
            Next
            dt0.Columns(28).DefaultValue = 0
            dt0.Columns(FieldCount).DefaultValue = String.Empty
            ds0.Tables.Add(dt0)
        Catch ex As Exception
            WriteError("Sub CreateTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the rows of ResultTable, the result window's table, into the stored table. Rows whose key
    ''' is already present are skipped.
    ''' </summary>
    Friend Sub Add_To_Quariria_Database(ByVal ResultTable As DataTable)
        Dim PrimaryKeys(6) As DataColumn
        Dim objArray(6) As Object
        Try
            Try
                Dim dc As DataColumn
                If dsQuariria Is Nothing Then Open_Quariria_XML_Database()
                With dsQuariria

                    ' The three upgrades run in sequence. An 18-column table gets columns 18, 19
                    ' and 20 (21 columns), then deleted (22 columns), then 22 and 23 (24 columns).
                    ' Tables already brought up to date by CheckDatabaseStructure skip all three.
                    If .Tables(0).Columns.Count = 18 Then
                        'file missing IQC_M_Counter, IQC_D_Counter and SHORT_EXT
                        dc = New DataColumn(XMLNames(18), Type.GetType("System.Int32"))
                        .Tables(0).Columns.Add(dc)
                        dc = New DataColumn(XMLNames(19), Type.GetType("System.Int32"))
                        .Tables(0).Columns.Add(dc)
                        dc = New DataColumn(XMLNames(20), Type.GetType("System.Double"))
                        .Tables(0).Columns.Add(dc)
                        QuaririaDatabaseHasChanged = True
                    End If

                    If Not .Tables(0).Columns.Contains("deleted") Then
                        Using dcDeleted As New DataColumn("deleted", Type.GetType("System.Boolean"))
                            dcDeleted.DefaultValue = False
                            .Tables(0).Columns.Add(dcDeleted)
                            QuaririaDatabaseHasChanged = True
                        End Using
                    End If

                    If .Tables(0).Columns.Count = 22 Then
                        'new in V 3.0.3.0
                        Using dcMeasuredTurb As New DataColumn(XMLNames(22), Type.GetType("System.Int32"))
                            .Tables(0).Columns.Add(dcMeasuredTurb)
                        End Using

                        Using dcSetTurb As New DataColumn(XMLNames(23), Type.GetType("System.Int32"))
                            .Tables(0).Columns.Add(dcSetTurb)
                            QuaririaDatabaseHasChanged = True
                        End Using
                    End If


                    ' The key spans columns 0, 3, 4, 5, 6, 10 and 17, and objArray holds the
                    ' values of the same columns in the same order for Rows.Find. Setting the key
                    ' throws if stored rows already share a key, and in that case no row is
                    ' merged.
                    PrimaryKeys(0) = .Tables(0).Columns(0)
                    PrimaryKeys(1) = .Tables(0).Columns(3)
                    PrimaryKeys(2) = .Tables(0).Columns(4)
                    PrimaryKeys(3) = .Tables(0).Columns(5)
                    PrimaryKeys(4) = .Tables(0).Columns(6)
                    PrimaryKeys(5) = .Tables(0).Columns(10)
                    PrimaryKeys(6) = .Tables(0).Columns(17)

                    .Tables(0).PrimaryKey = PrimaryKeys

                    Dim dr, tmpRow As DataRow
                    For i As Integer = 0 To ResultTable.Rows.Count - 1
                        ' A row that fails to copy or add, including a key clash, is skipped
                        ' and logged.
                        Try
                            tmpRow = ResultTable.Rows(i)

                            objArray(0) = tmpRow(0)
                            objArray(1) = tmpRow(3)
                            objArray(2) = tmpRow(4)
                            objArray(3) = tmpRow(5)
                            ' Find needs a value in every key column, so a missing value becomes 0
                            ' and a missing column 17 becomes a single space.
                            If tmpRow(6) Is DBNull.Value Then
                                objArray(4) = 0
                            Else
                                objArray(4) = tmpRow(6)
                            End If
                            objArray(5) = tmpRow(10)
                            If tmpRow(17) Is DBNull.Value Then
                                objArray(6) = " "
                            Else
                                objArray(6) = tmpRow(17)
                            End If

                            dr = .Tables(0).Rows.Find(objArray)
                            If dr Is Nothing Then

                                dr = .Tables(0).NewRow

                                ' Values are copied by position, so the stored table must have
                                ' ResultTable's column order in its first ResultTable.Columns.Count columns.
                                For t As Integer = 0 To ResultTable.Columns.Count - 1
                                    dr(t) = tmpRow(t)
                                Next


                                ' Nulls left in the new row are replaced by position. Indices 20,
                                ' 21 and 28 require the stored table to have at least 29 columns,
                                ' which CheckDatabaseStructure provides by adding missing ones.
                                If dr(6) Is DBNull.Value Then dr(6) = 0
                                If dr(28) Is DBNull.Value Then dr(28) = 0
                                If dr(20) Is DBNull.Value Then dr(20) = 0
                                If dr(21) Is DBNull.Value Then dr(21) = False
                                If dr(16) Is DBNull.Value Then dr(16) = 0
                                If dr(17) Is DBNull.Value Then dr(17) = 0

                                .Tables(0).Rows.Add(dr)
                                ' Only an added row sets the flag. A call in which every row is
                                ' already present leaves the flag as it was.
                                QuaririaDatabaseHasChanged = True
                            End If
                        Catch ex As Exception
                            WriteError("Sub Add_To_Quariria_Database, row = " & i.ToString(CI), ex)
                        End Try

                    Next
                End With
            Catch ex As Exception
                WriteError("Sub Add_To_Quariria_Database", ex)
            End Try
        Finally
            PrimaryKeys = Nothing
            objArray = Nothing
            PrimaryKeys = Nothing
            objArray = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' GetFileCount returns the file count plus one, so cleanup starts at 50 files (51 &gt; 50) and
    ''' then deletes every file in the folder, not only the excess. A file that cannot be deleted is
    ''' logged and the loop continues.
    ''' </summary>
    Friend Sub Check_Quanrantine_Path()
        Try
            Dim Count As Integer = GetFileCount(MyParent.Quanrantine_Path, "*.*")
            If Count > 50 Then
                MyParent._Writer.Save_Message = " - found " & Count.ToString(CI) & " files in " & MyParent.Quanrantine_Path
                MyParent._Writer.Save_Message = " - start delete files"
                Dim di As New IO.DirectoryInfo(MyParent.Quanrantine_Path)

                Dim diArr As IO.FileInfo() = di.GetFiles
                For i As Integer = 0 To diArr.GetUpperBound(0)
                    Try
                        IO.File.Delete(diArr(i).FullName)
                        MyParent._Writer.Save_Message = " - " & diArr(i).FullName & " deleted"
                    Catch ex As Exception
                        MyParent._Writer.Save_Message = " - deletion of " & diArr(i).FullName & " failed"
                    End Try
                Next
            End If
        Catch ex As Exception
            WriteError("Sub Check_Quanrantine_Path", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Produces the plain work file that Open_Quariria_XML_Database reads. An encrypted database or
    ''' backup leaves QuaririaDatabaseHasChanged False, while a plain file or a new empty database
    ''' sets it so that closing writes an encrypted database.
    ''' </summary>
    Private Sub CheckDatabase()
        Try
            Dim ii, i As Integer
            Dim helpFile As String

            QuaririaDatabaseHasChanged = False

            ' A leftover work file is first moved to quarantine. Its name gets a number suffix
            ' starting at GetFileCount; with 3 files there it becomes quariria_tmp_db.xml_4, and
            ' the number is raised by one until no file of that name exists.
            If IO.File.Exists(DB.WorkPath) Then
                'a work file left in the ini path must be removed
                MyParent._Writer.Save_Message = " --- old work file found " & DB.WorkPath
                ii = GetFileCount(MyParent.Quanrantine_Path, "*.*")
                i = DB.WorkPath.LastIndexOf("\", StringComparison.Ordinal)
                helpFile = DB.WorkPath.Substring(i + 1) & "_" & ii.ToString(CI)
                While IO.File.Exists(MyParent.Quanrantine_Path & "\" & helpFile)
                    ii += 1
                    helpFile = DB.WorkPath.Substring(i + 1) & "_" & ii.ToString(CI)
                End While
                IO.File.Copy(DB.WorkPath, MyParent.Quanrantine_Path & "\" & helpFile)
                MyParent._Writer.Save_Message = " --- copied old work file " & DB.WorkPath & " to " & MyParent.Quanrantine_Path & "\" & helpFile
                IO.File.Delete(DB.WorkPath)
                MyParent._Writer.Save_Message = " --- " & DB.WorkPath & " deleted"
            End If

            ' Priority is: the database (encrypted or plain), then the backup, then a new empty
            ' database. Each path leaves plain XML in the work file for
            ' Open_Quariria_XML_Database.
            If IO.File.Exists(DB.DB_Pfad_Und_Name) Then

                If MyParent._Encryptor.Is_File_Encrypted(DB.DB_Pfad_Und_Name, IniCodepage) = clsEncryptor.Encryption.ENCRYPTED Then
                    MyParent._Writer.Save_Message = " --- encrypted file " & DB.DB_Pfad_Und_Name & " found, all OK"
                    ' The encrypted file stays where it is and the flag stays False, so closing
                    ' without changes writes nothing back.
                    MyParent._Writer.DecryptLog(DB.DB_Pfad_Und_Name, DB.WorkPath, False)
                Else
                    MyParent._Writer.Save_Message = " --- file " & DB.DB_Pfad_Und_Name & " is not encrypted (old version)"
                    ' A plain file is taken over, moved to quarantine and the flag set, so
                    ' Close_Quariria_XML_Database writes it back encrypted. The quarantine name
                    ' is not checked here; if the copy throws, the inner catch leaves the plain
                    ' file in place.
                    IO.File.Copy(DB.DB_Pfad_Und_Name, DB.WorkPath)
                    MyParent._Writer.Save_Message = " --- file " & DB.DB_Pfad_Und_Name & " copied to " & DB.WorkPath
                    Try
                        Dim ifile As Integer = GetFileCount(MyParent.Quanrantine_Path, "*.*")
                        Dim t As Integer = DB.DB_Pfad_Und_Name.LastIndexOf("\", StringComparison.Ordinal)
                        Dim iFilename As String = DB.DB_Pfad_Und_Name.Substring(t + 1) & "_" & ifile.ToString(CI)
                        IO.File.Copy(DB.DB_Pfad_Und_Name, MyParent.Quanrantine_Path & "\" & iFilename)
                        MyParent._Writer.Save_Message = " --- copied old work file " & DB.DB_Pfad_Und_Name & " to " & MyParent.Quanrantine_Path & "\" & iFilename
                        IO.File.Delete(DB.DB_Pfad_Und_Name)
                        MyParent._Writer.Save_Message = " --- unencrypted file " & DB.DB_Pfad_Und_Name & " deleted"
                    Catch ex As Exception
                        'error copying file
                    End Try
                    QuaririaDatabaseHasChanged = True
                End If
            Else
                MyParent._Writer.Save_Message = " --- found no file in " & DB.DB_Pfad
                ' Same handling as above, with the backup as the source. The main database is
                ' recreated only when a later Close_Quariria_XML_Database finds the flag set.
                If IO.File.Exists(DB.Backup_Pfad_Und_Name) Then
                    If MyParent._Encryptor.Is_File_Encrypted(DB.Backup_Pfad_Und_Name, IniCodepage) = clsEncryptor.Encryption.ENCRYPTED Then
                        MyParent._Writer.Save_Message = " --- encrypted file " & DB.Backup_Pfad_Und_Name & " found"
                        MyParent._Writer.DecryptLog(DB.Backup_Pfad_Und_Name, DB.WorkPath, False)
                    Else
                        MyParent._Writer.Save_Message = " --- file " & DB.DB_Pfad_Und_Name & " is not encrypted (old version)"
                        IO.File.Copy(DB.Backup_Pfad_Und_Name, DB.WorkPath)
                        MyParent._Writer.Save_Message = " --- file " & DB.DB_Pfad_Und_Name & " copied to " & DB.WorkPath
                        Try
                            Dim ifile As Integer = GetFileCount(MyParent.Quanrantine_Path, "*.*")
                            Dim t As Integer = DB.Backup_Pfad_Und_Name.LastIndexOf("\", StringComparison.Ordinal)
                            Dim iFilename As String = DB.Backup_Pfad_Und_Name.Substring(t + 1) & "_" & ifile.ToString(CI)
                            IO.File.Copy(DB.Backup_Pfad_Und_Name, MyParent.Quanrantine_Path & "\" & iFilename)
                            MyParent._Writer.Save_Message = " --- copied old work file " & DB.Backup_Pfad_Und_Name & " to " & MyParent.Quanrantine_Path & "\" & iFilename
                            IO.File.Delete(DB.Backup_Pfad_Und_Name)
                            MyParent._Writer.Save_Message = " --- unencrypted file " & DB.Backup_Pfad_Und_Name & " deleted"
                        Catch ex As Exception
                            'error copy file
                        End Try
                        QuaririaDatabaseHasChanged = True
                    End If
                Else
                    MyParent._Writer.Save_Message = " --- no quariria database found"
                    ' The empty database goes only to the work file. The flag makes
                    ' Close_Quariria_XML_Database create the encrypted database at
                    ' DB_Pfad_Und_Name.
                    SaveNewQuaririaDatabaseXML()
                    MyParent._Writer.Save_Message = " --- new empty database created at " & DB.DB_Pfad_Und_Name
                    QuaririaDatabaseHasChanged = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub CheckDatabase", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns GetUpperBound + 2, which is the number of matching files plus one: 0 files give 1
    ''' and 3 files give 4. After an error, such as a missing folder, it returns 99.
    ''' </summary>
    Private Function GetFileCount(ByVal Path As String, ByVal Muster As String) As Integer
        Try
            Dim di As New System.IO.DirectoryInfo(Path)
            Dim diArr As System.IO.FileInfo() = di.GetFiles(Muster)
            Return diArr.GetUpperBound(0) + 2
        Catch ex As Exception
            WriteError("Function GetFileCount, Path = " & Path, ex)
        End Try
        Return 99
    End Function

    Friend Sub Open_Quariria_XML_Database()
        Try
            ' Replaces dsQuariria on every call. A file without tables makes Tables(0) throw; the
            ' error is logged and dtQuariria keeps its previous value.
            dsQuariria = New DataSet
            dsQuariria.Locale = CI
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(DB.WorkPath, dsQuariria, enc)
            dtQuariria = dsQuariria.Tables(0)
            enc = Nothing
        Catch ex As Exception
            WriteError("Sub Open_Quariria_XML_Database", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the loaded table to the current layout in steps whose order matters. Missing or empty
    ''' tables are replaced. For tables with rows, an unknown wider layout is set aside, default
    ''' column names are renamed, old FLAG columns are dropped, missing columns are appended,
    ''' estimates are moved out of remarks, and column defaults and row nulls are set. Finally the
    ''' table is named QUARIRIA, dtQuariria points at it, and leftover tables are removed.
    ''' </summary>
    Private Sub CheckDatabaseStructure()
        Try
            If dtQuariria Is Nothing Then Open_Quariria_XML_Database()
            Dim Value As Integer
            Dim tmpBool As Boolean
            With dsQuariria
                If .Tables.Count = 0 Then
                    .Tables.Add(GetQuaririaDatabaseTable())
                    MyParent._Writer.Save_Message = " --- NANOCOLR database does not contain any tables, new quariria database table created"
                    QuaririaDatabaseHasChanged = True
                End If

                ' A table without rows, including one just added above, is swapped for a fresh
                ' table with the current names. The whole Else branch is then skipped; only the
                ' renaming and the table cleanup at the end still run.
                If .Tables(0).Rows.Count = 0 Then
                    .Tables.Remove(.Tables(0))
                    .Tables.Add(GetQuaririaDatabaseTable())
                    MyParent._Writer.Save_Message = " --- NANOCOLR database table does not contain any rows, new quariria database table created"
                    QuaririaDatabaseHasChanged = True
                Else


                    If .Tables(0).Columns.Contains("NV") Then
                        .Tables(0).Columns.Remove("NV")
                    End If

                    'New V 3.1.0: If the column count is greater than than the XMLNames are initialized, then the table is more recently created
                    If (.Tables(0).Columns.Count - 1) > XMLNames.GetUpperBound(0) Then
                        Try
                            Dim backup As String = Me.DB.WorkPath & ".problem"
                            If IO.File.Exists(backup) Then
                                MyParent._Writer.Save_Message = " --- found old file " & backup
                                If IO.File.Exists(backup & ".old") Then
                                    MyParent._Writer.Save_Message = " --- found old file " & backup & ".old"
                                    IO.File.Delete(backup & ".old")
                                    MyParent._Writer.Save_Message = " --- file " & backup & ".old deleted"
                                End If
                                IO.File.Copy(backup, backup & ".old")
                                MyParent._Writer.Save_Message = " --- file " & backup & " copied to " & backup & ".old"
                            End If
                            If IO.File.Exists(backup) Then
                                IO.File.Delete(backup)
                            End If
                            ' The work file is copied before it is deleted, so its content
                            ' survives as .problem while the database is replaced.
                            IO.File.Copy(DB.WorkPath, backup)
                            IO.File.Delete(DB.WorkPath)
                            MyParent._Writer.Save_Message = " --- NANOCOLR database is corrupt, copied to " & DB.WorkPath & ".problem"

                            SaveNewQuaririaDatabaseXML()
                            .Tables.Clear()
                            .Tables.Add(GetQuaririaDatabaseTable())
                        Catch ex As Exception
                            WriteError("Sub CheckDatabaseStructure(I)", ex)
                        End Try

                    End If

                    ' Column1 and similar names are DataTable's defaults for columns added without
                    ' a name. Only indices 0 to 21 are renamed by position; later columns are
                    ' added by the loop below.
                    If .Tables(0).Columns.Contains("Column1") Then
                        For i As Integer = 0 To .Tables(0).Columns.Count - 1
                            If i <= 21 Then
                                MyParent._Writer.Save_Message = " --- changed column(" & i.ToString(CI) & ").columname from " & .Tables(0).Columns(i).ColumnName & " to " & XMLNames(i)
                                .Tables(0).Columns(i).ColumnName = XMLNames(i)
                                QuaririaDatabaseHasChanged = True
                            End If
                        Next
                    End If

                    ' When XMLNames(28) is missing, any FLAG_1 to FLAG_3 columns are dropped and
                    ' the flag is set even if none was present. The loop below then adds
                    ' XMLNames(28) and FLAG_1 (index 29) as new empty columns.
                    Dim Schaetzwerte As Boolean = Not .Tables(0).Columns.Contains(XMLNames(28))
                    If Schaetzwerte Then
                        If .Tables(0).Columns.Contains("FLAG_1") Then
                            .Tables(0).Columns.Remove("FLAG_1")
                            QuaririaDatabaseHasChanged = True
                        End If

                        If .Tables(0).Columns.Contains("FLAG_2") Then
                            .Tables(0).Columns.Remove("FLAG_2")
                            QuaririaDatabaseHasChanged = True
                        End If

                        If .Tables(0).Columns.Contains("FLAG_3") Then
                            .Tables(0).Columns.Remove("FLAG_3")
                            QuaririaDatabaseHasChanged = True
                        End If

                        QuaririaDatabaseHasChanged = True
                    End If

                    ' Missing columns are appended at the end of the table, so their positions
                    ' match XMLNames only if every earlier column is already present in order. For
                    ' index 5, a column still named XMLNames5 is renamed instead of added; the
                    ' rename is by position, so that column is expected at index 5.
                    For i As Integer = 0 To XMLNames.GetUpperBound(0)

                        If Not .Tables(0).Columns.Contains(XMLNames(i)) Then
                            If i = 5 Then
                                If Not .Tables(0).Columns.Contains(XMLNames5) Then
                                    AddColumn(.Tables(0), 5)
                                    MyParent._Writer.Save_Message = " --- database column " & XMLNames5 & " created"
                                Else
                                    .Tables(0).Columns(5).ColumnName = XMLNames(5)
                                    MyParent._Writer.Save_Message = " --- changed column(5).columname from " & .Tables(0).Columns(5).ColumnName & " to " & XMLNames(5)
                                End If
                            Else
                                AddColumn(.Tables(0), i)
                                MyParent._Writer.Save_Message = " --- database column " & XMLNames(i) & " created"
                            End If
                        End If

                    Next
                    ' The estimates are cut out of the remarks once the loop has added column
                    ' XMLNames(28) in its place.
                    If Schaetzwerte Then CorrectEstimatedValues(.Tables(0))

                    ' Each of these columns gets a fixed default: False for deleted (21), True for
                    ' 13, and 0 for 18, 19, 22 and 23. A missing or different default sets the
                    ' flag.
                    If .Tables(0).Columns(XMLNames(21)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(21)).DefaultValue = False
                        QuaririaDatabaseHasChanged = True
                    End If
                    tmpBool = CBool(.Tables(0).Columns(XMLNames(21)).DefaultValue)
                    If tmpBool Then
                        .Tables(0).Columns(XMLNames(21)).DefaultValue = False
                        QuaririaDatabaseHasChanged = True
                    End If

                    If .Tables(0).Columns(XMLNames(13)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(13)).DefaultValue = True
                        QuaririaDatabaseHasChanged = True
                    End If
                    tmpBool = CBool(.Tables(0).Columns(XMLNames(13)).DefaultValue)
                    If Not tmpBool Then
                        .Tables(0).Columns(XMLNames(13)).DefaultValue = True
                        QuaririaDatabaseHasChanged = True
                    End If

                    If .Tables(0).Columns(XMLNames(18)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(18)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If
                    Value = CInt(.Tables(0).Columns(XMLNames(18)).DefaultValue)
                    If Value <> 0 Then
                        .Tables(0).Columns(XMLNames(18)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If

                    If .Tables(0).Columns(XMLNames(19)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(19)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If
                    Value = CInt(.Tables(0).Columns(XMLNames(19)).DefaultValue)
                    If Value <> 0 Then
                        .Tables(0).Columns(XMLNames(19)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If

                    If .Tables(0).Columns(XMLNames(22)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(22)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If
                    Value = CInt(.Tables(0).Columns(XMLNames(22)).DefaultValue)
                    If Value <> 0 Then
                        .Tables(0).Columns(XMLNames(22)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If

                    If .Tables(0).Columns(XMLNames(23)).DefaultValue Is DBNull.Value Then
                        .Tables(0).Columns(XMLNames(23)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If
                    Value = CInt(.Tables(0).Columns(XMLNames(23)).DefaultValue)
                    If Value <> 0 Then
                        .Tables(0).Columns(XMLNames(23)).DefaultValue = 0
                        QuaririaDatabaseHasChanged = True
                    End If

                    Dim dr As DataRow
                    ' Existing rows get the same values in place of nulls, plus empty texts for 24
                    ' to 27 and 29 and 0 for 28. A row that fails is logged, and the remaining
                    ' rows are still processed.
                    For i As Integer = 0 To .Tables(0).Rows.Count - 1
                        Try
                            dr = .Tables(0).Rows(i)

                            If dr(XMLNames(13)) Is DBNull.Value Then dr(XMLNames(13)) = True
                            If dr(XMLNames(21)) Is DBNull.Value Then dr(XMLNames(21)) = False

                            If dr(XMLNames(18)) Is DBNull.Value Then dr(XMLNames(18)) = 0
                            If dr(XMLNames(19)) Is DBNull.Value Then dr(XMLNames(19)) = 0
                            If dr(XMLNames(22)) Is DBNull.Value Then dr(XMLNames(22)) = 0
                            If dr(XMLNames(23)) Is DBNull.Value Then dr(XMLNames(23)) = 0

                            If dr(XMLNames(24)) Is DBNull.Value Then dr(XMLNames(24)) = String.Empty
                            If dr(XMLNames(25)) Is DBNull.Value Then dr(XMLNames(25)) = String.Empty
                            If dr(XMLNames(26)) Is DBNull.Value Then dr(XMLNames(26)) = String.Empty
                            If dr(XMLNames(27)) Is DBNull.Value Then dr(XMLNames(27)) = String.Empty

                            If dr(XMLNames(28)) Is DBNull.Value Then dr(XMLNames(28)) = 0
                            If dr(XMLNames(FieldCount)) Is DBNull.Value Then dr(XMLNames(FieldCount)) = String.Empty
                        Catch ex As Exception
                            WriteError("Sub CheckDatabaseStructure(II)", ex)
                        End Try

                    Next
                End If

                ' A table with another name is renamed rather than replaced, so its data is kept.
                If Not .Tables.Contains("QUARIRIA") Then
                    MyParent._Writer.Save_Message = " --- old QUARIRIA database does not contain table 'QUARIRIA', table(0).tablename " & .Tables(0).TableName & " changed to 'QUARIRIA'"
                    .Tables(0).TableName = "QUARIRIA"
                    QuaririaDatabaseHasChanged = True
                End If

                ' dtQuariria is reassigned here even if it already pointed at a table, so after a
                ' reset it refers to the new empty table.
                dtQuariria = .Tables("QUARIRIA")

                ' Extra tables are dropped one by one, and a failure on one does not stop the
                ' others.
                Dim s(2) As String
                s(0) = "Table2"
                s(1) = "Table3"
                s(2) = "Table4"
                For i As Integer = 0 To s.GetUpperBound(0)
                    Try
                        If .Tables.Contains(s(i)) Then
                            MyParent._Writer.Save_Message = " --- old QUARIRIA database contains Table '" & s(i) & "', table deleted"
                            .Tables.Remove(s(i))
                            QuaririaDatabaseHasChanged = True
                        End If
                    Catch ex As Exception
                        WriteError("Sub CheckDatabaseStructure(III)", ex)
                    End Try

                Next
            End With
        Catch ex As Exception
            WriteError("Sub CheckDatabaseStructure(IV)", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves estimates out of the remark column 8 into XMLNames(28) for each row whose remark
    ''' contains "~". Returns True when all rows were processed, and False after a logged error,
    ''' which stops processing at that row; CheckDatabaseStructure ignores the result.
    ''' </summary>
    Private Function CorrectEstimatedValues(ByRef myDT As DataTable) As Boolean
        Try

            With myDT
                Dim str As String
                Dim v As Double
                For i As Integer = 0 To .Rows.Count - 1
                    If Not .Rows(i)(8) Is DBNull.Value Then
                        str = .Rows(i)(8).ToString.Trim
                        ' A remark containing "~" gets its value cut out into column XMLNames(28),
                        ' and the shortened remark is written back. That column must exist, or the
                        ' first such row throws and the function returns False.
                        If str.IndexOf("~", StringComparison.CurrentCulture) > -1 Then
                            v = GetEstimeatedValue(str)
                            ' The trimmed remark is written back even when GetEstimeatedValue
                            ' found no pattern, and in that case 0 is stored as the estimate.
                            .Rows(i)(8) = str
                            .Rows(i)(XMLNames(28)) = v
                        End If
                    End If
                Next
            End With
            Return True

        Catch ex As Exception
            WriteError("Function CorrectEstimatedValues", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Cuts the text from one character before the first "|" through the first ")" out of myString
    ''' and parses it. For "OK (|~= 12.5)", "|" is at 4 and ")" at 12, so t = 3, tt = 11 and str =
    ''' "(|~= 12.5)" with length 10. myString becomes "OK ", and dropping 5 leading characters and 1
    ''' trailing character leaves "12.5", so 12.5 is returned.
    ''' </summary>
    Private Function GetEstimeatedValue(ByRef myString As String) As Double
        Try
            Dim t As Integer = myString.IndexOf("|", StringComparison.CurrentCulture) - 1
            ' t > 0 requires "|" at index 2 or later, and tt > 0 requires ")" at index 2 or later.
            ' Otherwise 0 is returned and myString is unchanged.
            If t > 0 Then
                Dim tt As Integer = myString.IndexOf(")", StringComparison.CurrentCulture) - 1
                If tt > 0 Then
                    Dim str As String = myString.Substring(t, tt - t + 2)
                    myString = myString.Replace(str, String.Empty)
                    str = str.Substring(5, str.Length - 6)
                    ' Val reads digits with a period as the decimal separator, whatever the
                    ' culture, and stops at the first character it cannot use.
                    Return Val(str)
                End If
            End If
        Catch ex As Exception
            WriteError("Function GetEstimeatedValue, myString = " & myString.Trim, ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Appends column i with the name and type at index i and sets the flag. Every existing row has
    ''' DBNull in the new column until CheckDatabaseStructure fills it.
    ''' </summary>
    Private Sub AddColumn(ByRef dt As DataTable, ByVal i As Integer)
        Try
            MyParent._Writer.Save_Message = " --- NANOCOLR database does not contain column " & XMLNames(i)
            Dim dc As New DataColumn(XMLNames(i), QuaririaDataTypes(i))
            dt.Columns.Add(dc)
            MyParent._Writer.Save_Message = " --- database column " & XMLNames(i) & " created"
            QuaririaDatabaseHasChanged = True
        Catch ex As Exception
            WriteError("Sub AddColumn, dt.Name = " & dt.Namespace & ", i = " & i.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the flag is set, this writes dsQuariria in plain XML to the work file, keeps the
    ''' previous database as .old, encrypts the work file to the database path and deletes the work
    ''' file. It then keeps the previous backup as .old and copies the new database as the backup.
    ''' </summary>
    Friend Sub Close_Quariria_XML_Database(ByVal DeleteWorkPath As Boolean)
        Try
            If QuaririaDatabaseHasChanged Then
                If IO.File.Exists(DB.WorkPath) Then IO.File.Delete(DB.WorkPath)
                If dsQuariria.Tables.Contains("Table2") Then dsQuariria.Tables.Remove("Table2")
                If dsQuariria.Tables.Contains("Table3") Then dsQuariria.Tables.Remove("Table3")
                MyParent._Writer.DS_Save_XML(DB.WorkPath, dsQuariria, System.Text.Encoding.GetEncoding("windows-1252"))
                If IO.File.Exists(DB.DB_Pfad_Und_Name & ".old") Then IO.File.Delete(DB.DB_Pfad_Und_Name & ".old")

                ' The .old copy is made before the current database is removed for EncryptLog.
                If IO.File.Exists(DB.DB_Pfad_Und_Name) Then IO.File.Copy(DB.DB_Pfad_Und_Name, DB.DB_Pfad_Und_Name & ".old")

                If IO.File.Exists(DB.DB_Pfad_Und_Name) Then IO.File.Delete(DB.DB_Pfad_Und_Name)
                MyParent._Writer.EncryptLog(DB.WorkPath, DB.DB_Pfad_Und_Name, False)
                If IO.File.Exists(DB.WorkPath) Then IO.File.Delete(DB.WorkPath)


                If IO.File.Exists(DB.Backup_Pfad_Und_Name & ".old") Then IO.File.Delete(DB.Backup_Pfad_Und_Name & ".old")

                If IO.File.Exists(DB.Backup_Pfad_Und_Name) Then IO.File.Copy(DB.Backup_Pfad_Und_Name, DB.Backup_Pfad_Und_Name & ".old")
                If IO.File.Exists(DB.Backup_Pfad_Und_Name) Then IO.File.Delete(DB.Backup_Pfad_Und_Name)
                If IO.File.Exists(DB.DB_Pfad_Und_Name) Then IO.File.Copy(DB.DB_Pfad_Und_Name, DB.Backup_Pfad_Und_Name)

            End If
            ' Without changes, the work file is removed only on request; CleanUp passes True. A
            ' work file left behind is moved to quarantine by CheckDatabase at the next start.
            If DeleteWorkPath AndAlso IO.File.Exists(DB.WorkPath) Then
                IO.File.Delete(DB.WorkPath)
            End If
            ' Cleared even when nothing was written. An exception above skips this line and leaves
            ' the flag set for a later call.
            QuaririaDatabaseHasChanged = False
        Catch ex As Exception
            WriteError("Sub Close_Quariria_XML_Database", ex)
        End Try
    End Sub

    Friend Sub Delete_Quariria_XML_Database_Row(ByVal Index As Integer)
        Try
            If Index < 0 Then Exit Sub
            If Index > dtQuariria.Rows.Count - 1 Then Exit Sub

            ' Soft delete: the row stays and only its "deleted" flag is set. Index is the position
            ' in dtQuariria.Rows, not in a sorted or filtered view, and out-of-range values are
            ' ignored above.
            Dim dr As DataRow = dtQuariria.Rows(Index)
            ' QuaririaDatabaseHasChanged is not set here, so the mark is written only if something
            ' else sets the flag before Close_Quariria_XML_Database.
            dr("deleted") = True
            MyParent._Writer.Save_Message = " --- user " & MyParent._MN_User.User_Name & " deleted row number " & Index.ToString(CI) & " from QUARIRIA XML database"
        Catch ex As Exception
            WriteError("Sub Delete_Quariria_XML_Database_Row, Index = " & Index.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Detects the language from a characteristic column name. The checks run in order and a later
    ''' match wins, so a table with both Probenort and Sample_place counts as English, and no match
    ''' gives English. Opening here loads dtQuariria before CheckDatabaseStructure, which then works
    ''' on the same dataset.
    ''' </summary>
    Private Sub SetCorrectLanguage()
        Try
            If dtQuariria Is Nothing Then Open_Quariria_XML_Database()
            If dtQuariria Is Nothing Then
                MyParent._Writer.Save_Message = " --- clsQuaririaDatabaseManager, Sub SetCorrectLanguage, table dtQuariria is nothing! Set Database_Language to 'English'"
                Database_Language = "English"
                Exit Sub
            End If

            Database_Language = String.Empty
            With dtQuariria
                If .Columns.Contains("Probenort") Then Database_Language = "Deutsch"

                If .Columns.Contains("Sample_place") Then Database_Language = "English"

                If .Columns.Contains("Lieu") Then Database_Language = "Francais"

                If .Columns.Contains("Punkt_poboru") Then Database_Language = "Polski"

                If .Columns.Contains("Lugar_de_muestreo") Then Database_Language = "Espanol"

                If .Columns.Contains("Local_Amostra") Then Database_Language = "Portugues_BR"
            End With
            If Database_Language = String.Empty Then Database_Language = "English"
        Catch ex As Exception
            WriteError("Sub SetCorrectLanguage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the parent's CheckMethodFile returns True. It decrypts the method file into
    ''' the temporary copy, reads the copy with enc, takes the MN_Teste table and deletes the copy.
    ''' mdt is Nothing if the file has no table of that name.
    ''' </summary>
    Private Function LoadMethodFile() As Boolean
        Try
            XML_Counter += 1

            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)

            If MyParent.CheckMethodFile() Then
                MyParent._Writer.DecryptLog(MethodenFilePath, MethodenFilePath2, enc, False)
                mds = New DataSet
                mds.Locale = CI

                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(MethodenFilePath2, mds, enc)

                mdt = mds.Tables("MN_Teste")
            End If

            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)
            Return True
        Catch ex As Exception
            WriteError("Sub LoadMethodFile", ex)
            ' Retries once with enc set to windows-1252 again, but only on the first call ever,
            ' because the retry raises XML_Counter to 2.
            If XML_Counter = 1 Then
                enc = System.Text.Encoding.GetEncoding("windows-1252")
                LoadMethodFile()
            End If
        End Try
        If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)
        Return False
    End Function

    ''' <summary>
    ''' Writes mds in plain XML to the temporary copy, encrypts it into MethodenFilePath with enc
    ''' and deletes the copy. MethodFileHasChanged is not changed here.
    ''' </summary>
    Private Sub SaveMethodFile()
        Try
            If IO.File.Exists(MethodenFilePath) Then IO.File.Delete(MethodenFilePath)
            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)

            MyParent._Writer.DS_Save_XML(MethodenFilePath2, mds, enc)
            MyParent._Writer.EncryptLog(MethodenFilePath2, MethodenFilePath, enc, False)

            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)

        Catch ex As Exception
            WriteError("Sub SaveMethodFile", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Filters mdt on its Test column and returns the first match in view order, or Nothing. Single
    ''' quotes are doubled so that the value stays a single string literal inside the filter.
    ''' </summary>
    Private Function GetTestRow(ByVal Test As String) As DataRow
        Try
            Using dv As New DataView(mdt)
                dv.RowFilter = "[Test] LIKE '" & Test.Replace("'", "''") & "'"
                If dv.Count > 0 Then Return dv(0).Row
                Return Nothing
            End Using
        Catch ex As Exception
            WriteError("Function GetTestRow, Test = " & Test, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Evaluates the test's fourth-degree polynomial with factors F4 to F0 at Ext and rounds the
    ''' result to Dezimale decimals. It returns 0 for names shorter than 4 characters, the two
    ''' excluded prefixes, unknown tests, a WL value that is not 3 characters long, and any error
    ''' such as DBNull in a factor.
    ''' </summary>
    Friend Function Get_Expected_Value(ByVal Test As String, ByVal Ext As Double) As Double
        Try

            If Test.Length < 4 Then Return 0.0

            Dim s As String = Test.Substring(0, 3)
            If s = "015" Or s = "072" Then Return 0.0

            Dim dr As DataRow = GetTestRow(Test)
            If dr Is Nothing Then Return 0.0
            If dr("WL").ToString.Trim.Length <> 3 Then Return 0.0

            Dim val, f0, f1, f2, f3, f4 As Double
            Dim dec As Integer

            f4 = CDbl(dr("F4"))
            f3 = CDbl(dr("F3"))
            f2 = CDbl(dr("F2"))
            f1 = CDbl(dr("F1"))
            f0 = CDbl(dr("F0"))
            dec = CInt(dr("Dezimale"))

            ' For example, Ext 0.5 with F2 = 2, F1 = 10, F0 = 1 and F3 = F4 = 0 gives 0.5 + 5 + 1
            ' = 6.5. With Dezimale 0, Math.Round rounds half to even and returns 6. A Dezimale
            ' outside 0 to 15 makes Math.Round throw, and the method then returns 0.
            val = Ext ^ 4 * f4 + Ext ^ 3 * f3 + Ext ^ 2 * f2 + Ext * f1 + f0

            Return Math.Round(val, dec)
        Catch ex As Exception
            WriteError("Function Get_Expected_Value, Test = " & Test & ", Ext = " & Ext.ToString(CI), ex)
        End Try
        Return 0
    End Function

End Class
