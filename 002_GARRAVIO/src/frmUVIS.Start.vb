Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Pfade *** "

    ''' <summary>
    ''' Sets the working folders and files below Data_Path, before CheckPathes creates the
    ''' folders. CheckPathes then appends the file names to the first ones (IniPfad + "\ini.xml",
    ''' LanguagePfad + "\mn_uvvis_language.xml", ...). The folders that ReadSettings or
    ''' ReadStandardSettings set again afterwards get their standard folders here too, so that
    ''' they exist from the first start on.
    ''' </summary>
    Private Sub Initialize_Pathes()
        Try
            IniPfad = Data_Path & "\ini"
            ' The build puts the language file into this folder beside the program.
            LanguagePfad = Data_Path & "\language"
            InternetPfad = Data_Path & "\ini"
            ScanMethodPfad = Data_Path & "\ini"
            GUIDPfad = Data_Path & "\database"
            DatenbankPfad = Data_Path & "\database"
            DatenbankBackupPfad = Data_Path & "\backup"
            ' CheckPathes appends "po4.xml" without a backslash.
            PhosphatPfad = Data_Path & "\phosphate\"
            NanocheckPfad = Data_Path & "\nanocheck"
            Bierpfad = Data_Path & "\brewery"
            LogoPfad = Data_Path & "\logos"
            SampleListPath = Data_Path & "\samplelists"
            UploadPath = Data_Path & "\upload"
            QuarantaenePfad = Data_Path & "\quarantine"
            KundenPfad = Data_Path & "\customers"

            OriginalOpenPfad = Data_Path & "\originals"
            OriginalSavePfad = OriginalOpenPfad
            Methoden_Pfad = Data_Path & "\methods"
            ScanSavePfad = Data_Path & "\scans"
            ExportDataPath = Data_Path & "\exports"
            EnzymesPfad = Data_Path & "\enzymes"
            GraphicSavePfad = Data_Path & "\graphics"
            KinetikSavePfad = Data_Path & "\kinetics"
            BioSavePfad = Data_Path & "\bio"
            BerichtSavePfad = Data_Path & "\protocols"

            KeyPath = Data_Path & "\ini\key.txt"
            ExclusionsPath = Data_Path & "\ini\exclusions.txt"
            InitialerCOMPfad = Data_Path & "\ini\com.ini"
            AdressPfad = Data_Path & "\ini\addresses.xml"
            ScanFavoritenPfad = Data_Path & "\ini\scan_favorites.xml"
            DatabaseMatchingTablePath = Data_Path & "\ini\database_matching_table.xml"
            AlternativeLimsNamesPath = Data_Path & "\ini\alternative_lims_names.txt"
            AlternativeLimsPlacesPath = Data_Path & "\ini\alternative_lims_places.txt"
            netCDFLOGPath = Data_Path & "\errorlog\netcdf.log"
            EncryptorOpenPath = Data_Path & "\ini"
            ' The information file that an update leaves beside the program (clsUpdate).
            InfoFile = Application.StartupPath & "\info.txt"
        Catch ex As Exception
            WriteError("Sub Initialize_Pathes", ex)
        End Try
    End Sub

    ''' <summary>
    ''' ReadSettings writes the database path of the settings into DatenbankPfad only, while the
    ''' database manager was started before it with the standard database that CheckPathes
    ''' made of Initialize_Pathes. Daten_Bank_Path takes the path (a folder that does not exist
    ''' gives the standard database); when it names another database, the manager is closed,
    ''' which saves the standard database, and started again with it.
    ''' </summary>
    Private Sub SetDatabasePath()
        Try
            Dim Standard As String = Data_Path & "\database\quariria_db.xml"
            Daten_Bank_Path = DatenbankPfad
            If String.Equals(DatenbankPfad, Standard, StringComparison.OrdinalIgnoreCase) Then Exit Sub

            _Writer.Save_Message = " --- database of the settings : " & DatenbankPfad
            If _Quariria_DB_Manager IsNot Nothing AndAlso Not _Quariria_DB_Manager.IsDisposed Then _Quariria_DB_Manager.Dispose()
            _Quariria_DB_Manager = New clsQuaririaDatabaseManager
            _Quariria_DB_Manager.SetMyParent = Me
        Catch ex As Exception
            WriteError("Sub SetDatabasePath, DatenbankPfad = " & DatenbankPfad, ex)
        End Try
    End Sub

#End Region

#Region " *** Statusleiste *** "

    ''' <summary>
    ''' Clock of the status bar: time and date in the formats of the settings. Shown switches
    ''' the timer on.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Try
            ToolStripStatusLabel2.Text = Get_Time_String
            ToolStripStatusLabel3.Text = Get_Date_String
        Catch ex As Exception
            Timer1.Enabled = False
            WriteError("Sub Timer1_Tick", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Watches the file last handed over to the LIMS: the "E" of the status bar shows while it
    ''' waits to be taken. The file checker switches the timer off once the file is gone; a
    ''' hand-over without file has nothing to watch.
    ''' </summary>
    Private Sub _Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer2.Tick
        Try
            If _Lims_File_Checker Is Nothing OrElse _Lims_File_Checker.IsDisposed Then
                _Timer2.Enabled = False
                ToolStripStatusLabel19.Visible = False
                Exit Sub
            End If
            ToolStripStatusLabel19.Visible = CheckLimsFileChecker()
        Catch ex As Exception
            _Timer2.Enabled = False
            WriteError("Sub _Timer2_Tick", ex)
        End Try
    End Sub

#End Region

#Region " *** Programmende *** "

    ''' <summary>
    ''' End of the program: saves the settings with the LIMS settings and the scan favourites,
    ''' releases the photometer, closes the result database and encrypts the logs. A child
    ''' window that refused to close (unsaved scans, a locked result window) has cancelled the
    ''' closing already, and the program stays open.
    ''' </summary>
    Private Sub frmUVIS_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel Then Exit Sub
        Try
            _Software.FormIstGeschlossen = True
            Timer1.Enabled = False
            _Timer2.Enabled = False

            SaveSettings()
            SaveScanFavorites()

            ' Photometer: back to barcode mode and closed, as mnTrennen does it.
            If _Com1 IsNot Nothing AndAlso Not _Com1.IsDisposed Then
                If _Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                    _Com1.StartBarCode()
                    _Com1.ClosePhotometer()
                End If
                ' Stops the waits of the port that may still run.
                _Software.FormDisposing = True
                _Com1.Dispose()
            End If
            _Software.FormDisposing = True

            If _Quariria_DB_Manager IsNot Nothing AndAlso Not _Quariria_DB_Manager.IsDisposed Then _Quariria_DB_Manager.Dispose()
            If _COM_Checker IsNot Nothing Then _COM_Checker.Dispose()

            If _Writer IsNot Nothing AndAlso Not _Writer.IsDisposed Then
                _Writer.Save_Message = "QUARIRIA® UV/VIS Software V " & Application.ProductVersion & " shutdown" & vbCrLf
                _Writer.Encrypt_Log()
            End If
        Catch ex As Exception
            WriteError("Sub frmUVIS_FormClosing", ex)
        End Try
    End Sub

#End Region

End Class
