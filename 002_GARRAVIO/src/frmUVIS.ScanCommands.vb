' Runs the main form's commands for measuring, scans and graphics. Memory read, online mode and
' stick import each open one result window, and only after OnlineFensterFrei passes; the
' photometer commands also need CheckConnection to pass. Scan commands move cuvettes through
' RemoveCuvetteFromPhotometer and the Insert functions, then close the run with HaltMeasurement,
' whose argument is True when a step failed. All scans sit in the shared _Scans array, and
' _Scan_Values.PresentScan indexes the present one; file, edit and export commands read or change
' that entry and redraw with DrawScan. Saving, export and ASCII output all go through
' ZeigeExperiment, which hands type, path and text to a modal frmExperiment.
Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Messen *** "

    ''' <summary>
    ''' Reads the photometer's memory into the result window (offline mode).
    ''' </summary>
    Private Sub mnOffline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnOffline.Click, btnLesen.Click
        ' Abbrechen is reset before any check, so a cancel flag set earlier does not stop this
        ' read.
        _Software.Abbrechen = False
        Try
            If _Software.FormIstGeschlossen Then Exit Sub
            ' Only one result window may exist at a time; OnlineFensterFrei already shows the
            ' message when one is open.
            If Not OnlineFensterFrei() Then Exit Sub
            ' CheckConnection tries mnVerbinden_Click when the photometer does not answer, and
            ' returns False only when that fails too.
            If Not CheckConnection(sender, e) Then Exit Sub
            ' The first argument picks the window's mode: 0 for reading memory here, 1 for online
            ' and 10 for the stick import.
            MakeNewOnlineWindow(0, False, False, String.Empty, String.Empty, String.Empty)
        Catch ex As Exception
            WriteError("Sub mnOffline_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the photometer into online mode; the result window takes each measurement it sends.
    ''' </summary>
    Private Sub mnOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnOnline.Click, btnMessen.Click
        _Software.Abbrechen = False
        Try
            If _Software.FormIstGeschlossen Then Exit Sub
            If Not OnlineFensterFrei() Then Exit Sub
            If Not CheckConnection(sender, e) Then Exit Sub
            ' An incompatible photometer only gets a warning; online mode still starts.
            If _Geraet.IsIncompatible Then ShowWarnMessage()
            _Com1.StartOnlineMode()
            ' StartOnlineMode reports failure through _Com1.Status, so the result window opens
            ' only after the photometer has accepted online mode.
            If Not _Com1.Status Then
                ShowPhotometerError()
                Exit Sub
            End If
            MakeNewOnlineWindow(1, False, False, String.Empty, String.Empty, String.Empty)
        Catch ex As Exception
            WriteError("Sub mnOnline_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Imports the measurements that the stick program has written to a file on the USB stick
    ''' into the result window ("IMPORT STICK").
    ''' </summary>
    Private Sub mnImportStick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnImportStick.Click, btnReadFromStick.Click
        _Software.Abbrechen = False
        Try
            If _Software.FormIstGeschlossen Then Exit Sub
            If Not OnlineFensterFrei() Then Exit Sub
            ' The filter is the translated text-file pair followed by an all-files pair; the
            ' dialog starts in the folder of the last stick import.
            Dim Datei As String = WaehleDatei(_lang.GetLangVal("frmUVIS", "mnImportStick"),
                                              _lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT") & "|*.*|*.*", tmpStickPath)
            ' WaehleDatei gives String.Empty both on cancel and for a file that no longer exists.
            If Datei = String.Empty Then Exit Sub
            ' The folder is remembered before reading, so it is kept even when the file turns out
            ' empty.
            tmpStickPath = IO.Path.GetDirectoryName(Datei)

            ' The stick file is read with the Windows-1252 code page.
            Dim Inhalt As String = _Writer.ReadText(Datei, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            ' An empty file, or one with only white space, opens no window.
            If Inhalt Is Nothing OrElse Inhalt.Trim = String.Empty Then
                KeineDaten()
                Exit Sub
            End If
            ' No connection check here, since the data come from the file and not from the
            ' photometer.
            MakeNewOnlineWindow(10, True, False, String.Empty, String.Empty, String.Empty)
            ' Creating the window can fail; OnlineFenster is only used when it exists.
            If Online_Window_Is_Nothing Then Exit Sub
            ' The whole file text goes to the window unparsed.
            OnlineFenster.Seperate_Memory = Inhalt
            _Writer.Save_Message = "   --- stick data imported from " & Datei
        Catch ex As Exception
            WriteError("Sub mnImportStick_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when no result window is open; otherwise a message.
    ''' </summary>
    Private Function OnlineFensterFrei() As Boolean
        ' A return of -99 from CheckOpenWindow is taken to mean that no frmOnline is open.
        If CheckOpenWindow("frmOnline") = -99 Then Return True
        System.Media.SystemSounds.Hand.Play()
        MessageBox.Show(_lang.GetLangVal("frmUVIS", "OnlineIsOpen"), _lang.GetLangVal("General", "MessageBox Hinweis"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

#End Region

#Region " *** Scannen *** "

    ''' <summary>
    ''' Runs a scan (zero and sample). With a sample list loaded the user may scan its samples
    ''' one after the other instead.
    ''' </summary>
    Private Sub mnScannen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnScannen.Click, btnScan.Click
        Try
            ' The question only comes when the first table of the list has at least one row; no
            ' list, no table or no rows go straight to a single scan.
            If Batch_List IsNot Nothing AndAlso Batch_List.Tables.Count > 0 AndAlso Batch_List.Tables(0).Rows.Count > 0 Then
                System.Media.SystemSounds.Question.Play()
                If MessageBox.Show(_lang.GetLangVal("frmFarbe", "ProbenListeVorhanden"), _lang.GetLangVal("General", "MessageBox Warnung"),
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' On the list path the connection is checked here, before UseList is set and
                    ' the list runs.
                    If Not CheckConnection(sender, e) Then Exit Sub
                    _tData.UseList = True
                    RunScanSampleList()
                    CheckButtons()
                    Exit Sub
                End If
            End If
            ' Reached on No, or without a usable list.
            ScanAusloesen()
        Catch ex As Exception
            WriteError("Sub mnScannen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' New zero scan: cuvette out, zero cuvette in (not when measured against air), zero scan.
    ''' </summary>
    Private Sub mnNeuNull_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnNeuNull.Click
        Try
            If Not CheckConnection(sender, e) Then Exit Sub
            ' StartMeasurement opens the run that HaltMeasurement closes on every path below.
            StartMeasurement()
            ' Each step runs only when the one before returned True. For example, a cancel at the
            ' zero cuvette leaves Ok False, skips AutoScanAusloesen and gives
            ' HaltMeasurement(True).
            Dim Ok As Boolean = RemoveCuvetteFromPhotometer()
            ' When measuring against air (Luft) no zero cuvette is asked for.
            If Ok AndAlso Not _tData.Luft Then Ok = InsertZeroCuvetteInPhotometer(String.Empty)
            If Ok Then Ok = AutoScanAusloesen()
            HaltMeasurement(Not Ok)
            CheckButtons()
        Catch ex As Exception
            WriteError("Sub mnNeuNull_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' New sample scan on the present zero: the last sample out, the next one in, scan.
    ''' </summary>
    Friend Sub mnNeuScannen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnNeuScannen.Click
        Try
            If Not CheckConnection(sender, e) Then Exit Sub
            StartMeasurement()
            ' AndAlso asks for the sample only after the old cuvette is out; a cancel or time-out
            ' in either step ends the run as failed.
            If RemoveCuvetteFromPhotometer() AndAlso InsertSampleCuvetteInPhotometer() Then
                NeuScanAusloesen()
                HaltMeasurement(False)
            Else
                HaltMeasurement(True)
            End If
        Catch ex As Exception
            WriteError("Sub mnNeuScannen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Simulated derivative scan (staff): a straight line through 380 nm.
    ''' </summary>
    Private Sub mnSimulateScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnSimulateScan.Click
        Try
            Dim X() As Double = Nothing
            Dim Y() As Double = Nothing
            ' SimulateScanAbl fills X and Y through its ByRef arguments.
            SimulateScanAbl(X, Y)
            ' The simulated scan is added like a measured one, with a hash over its points, and
            ' then drawn.
            CreateScan(X, Y, "Simulation", "Simulation", CreateHash(X, Y), -99, "---", False, Color.Black)
            DrawScan(1, -99)
        Catch ex As Exception
            WriteError("Sub mnSimulateScan_Click", ex)
        End Try
    End Sub

#End Region

#Region " *** Scan-Dateien *** "

    ''' <summary>
    ''' Opens a scan file of the program (netCDF) into the scan window.
    ''' </summary>
    Private Sub mnScanoeffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnScanoeffnen.Click, btnOeffnen.Click
        Try
            Dim Datei As String = WaehleDatei(_lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Open"), "netCDF (*.nc)|*.nc", Scan_Open_Path)
            If Datei = String.Empty Then Exit Sub
            Scan_Open_Path = IO.Path.GetDirectoryName(Datei)
            ' The folder is stored before OpenScan, so it is kept even if opening fails.
            OpenScan(Datei)
        Catch ex As Exception
            WriteError("Sub mnScanoeffnen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the scans into the file they came from or were saved to last; without one as
    ''' "save as".
    ''' </summary>
    Private Sub mnCDFspeichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnCDFspeichern.Click, btnSave.Click
        Try
            If Get_Scans_Length = 0 Then Exit Sub
            Dim Datei As String = String.Empty
            ' Both path and name must be set to give a file to save into.
            If Not String.IsNullOrEmpty(Last_File_Path) AndAlso Not String.IsNullOrEmpty(Last_File_Name) Then
                Datei = IO.Path.Combine(Last_File_Path, Last_File_Name)
            End If
            ' The file is only saved in place when it ends in .nc (compared in lower case, so
            ' ".NC" counts) and still exists. A last file ending in .cdf, or one deleted since,
            ' goes to save as.
            If Datei <> String.Empty AndAlso LCase(Datei).EndsWith(".nc", StringComparison.Ordinal) AndAlso IO.File.Exists(Datei) Then
                ZeigeExperiment("netcdf", Datei, String.Empty, 0)
            Else
                mnCDFspeichernAls_Click(sender, e)
            End If
        Catch ex As Exception
            WriteError("Sub mnCDFspeichern_Click", ex)
        End Try
    End Sub

    Private Sub mnCDFspeichernAls_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnCDFspeichernAls.Click
        Try
            If Get_Scans_Length = 0 Then Exit Sub
            ' GetSavePath returns the dialog result with the chosen path; afterwards
            ' _Writer.Last_Path holds the folder that is remembered below.
            Dim Datei As OpenPathResult = _Writer.GetSavePath(_lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Save"), "netCDF (*.nc)|*.nc", "nc", Scan_Save_Path, String.Empty, 1, True)
            ' A cancelled dialog or an empty path saves nothing.
            If Datei.Result <> DialogResult.OK OrElse String.IsNullOrEmpty(Datei.Path) Then Exit Sub
            Scan_Save_Path = _Writer.Last_Path
            ZeigeExperiment("netcdf", Datei.Path, String.Empty, 0)
        Catch ex As Exception
            WriteError("Sub mnCDFspeichernAls_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the present scan as ANDI (AIA) netCDF file (*.cdf).
    ''' </summary>
    Private Sub mnSaveANDI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnSaveANDI.Click
        Try
            If Get_Scans_Length = 0 Then Exit Sub
            ' ANDI files use the export folder, which the ASCII export below shares.
            Dim Datei As OpenPathResult = _Writer.GetSavePath(_lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Save"), "ANDI / netCDF (*.cdf)|*.cdf", "cdf", Scan_Export_Path, String.Empty, 1, True)
            If Datei.Result <> DialogResult.OK OrElse String.IsNullOrEmpty(Datei.Path) Then Exit Sub
            Scan_Export_Path = _Writer.Last_Path
            ZeigeExperiment("andi", Datei.Path, String.Empty, 0)
        Catch ex As Exception
            WriteError("Sub mnSaveANDI_Click", ex)
        End Try
    End Sub

    Private Sub mnScandrucken_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnScandrucken.Click
        Try
            If Get_Scans_Length = 0 Then Exit Sub
            Using Fenster As frmExperiment = Get_Experiment_Window("print")
            End Using
        Catch ex As Exception
            WriteError("Sub mnScandrucken_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Export of the present scan with the point interval chosen in the list: ASCII (;),
    ''' MS Excel, OpenOffice. The lists get their first selection while the program starts;
    ''' that one exports nothing.
    ''' </summary>
    Private Sub tstlstScanExport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tstlstScanExport1.SelectedIndexChanged, tstlstScanExport2.SelectedIndexChanged, tstlstScanExport3.SelectedIndexChanged
        Try
            ' Selections are ignored until the program is loaded, and there must be a scan to
            ' export.
            If Not _Software.IsLoaded OrElse Get_Scans_Length = 0 Then Exit Sub
            Dim Liste As ToolStripComboBox = CType(sender, ToolStripComboBox)
            ' SelectedIndex is -1 when the selection is cleared, which exports nothing.
            If Liste.SelectedIndex < 0 Then Exit Sub

            ' The list is identified by reference, and that decides the format.
            If Liste Is tstlstScanExport1 Then
                Dim Datei As OpenPathResult = _Writer.GetSavePath(_lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII"), _lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT"), "txt", Scan_Export_Path, String.Empty, 1, True)
                If Datei.Result <> DialogResult.OK OrElse String.IsNullOrEmpty(Datei.Path) Then Exit Sub
                Scan_Export_Path = _Writer.Last_Path
                ' Only the ASCII export builds its text here, with every n-th point given by
                ' Get_Export_Interval2; the index also goes to frmExperiment.
                ZeigeExperiment("ascii", Datei.Path, MakeScanAscii(_Scan_Values.PresentScan, Get_Export_Interval2(Liste.SelectedIndex)), Liste.SelectedIndex)
            ElseIf Liste Is tstlstScanExport2 Then
                ' Excel and OpenOffice pass no path and no text; frmExperiment gets only the
                ' interval index.
                ZeigeExperiment("excel", String.Empty, String.Empty, Liste.SelectedIndex)
            Else
                ZeigeExperiment("openoffice", String.Empty, String.Empty, Liste.SelectedIndex)
            End If
        Catch ex As Exception
            WriteError("Sub tstlstScanExport_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the sample data in frmExperiment, which then saves, exports or prints the scans
    ''' as Typ says (ascii, excel, openoffice, netcdf, andi).
    ''' </summary>
    Private Sub ZeigeExperiment(ByVal Typ As String, ByVal Pfad As String, ByVal Ausgabe As String, ByVal IntervallIndex As Integer)
        ' All values are set before ShowDialog so the window has them when it loads. The Using
        ' block disposes the window once the modal dialog closes.
        Using Fenster As New frmExperiment
            Fenster.SetMyParent = Me
            Fenster.StartPosition = FormStartPosition.CenterScreen
            Fenster.Save_Type = Typ
            Fenster.Save_Path = Pfad
            Fenster.Output = Ausgabe
            Fenster.Set_Export_Interval_Index = IntervallIndex
            CheckFormFonts(Fenster.Controls, Fenster.Text)
            Fenster.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Data lines of the ASCII export, every Schritte-th point: number; wavelength; absorbance;
    ''' smoothed absorbance; transmission; smoothed transmission[; zero line].
    ''' </summary>
    Private Function MakeScanAscii(ByVal Index As Integer, ByVal Schritte As Integer) As String
        ' The capacity is only a starting size; the builder grows past it for long scans.
        Dim Ausgabe As New System.Text.StringBuilder(100000)
        With _Scans(Index)
            ' The header row is separated by ";". It adds the zero-line column under the same
            ' condition as the data rows, so every row has the same count of fields.
            Ausgabe.Append(_lang.GetLangVal("frmStatistik", "Spalte1") & ";" & _lang.GetLangVal("frmCreateMethod", "WL") & " [nm];")
            Ausgabe.Append(_lang.GetLangVal("frmExperiment", "Spalte2") & ";" & _lang.GetLangVal("frmExperiment", "Spalte3") & ";")
            Ausgabe.Append(_lang.GetLangVal("frmExperiment", "Spalte5") & ";" & _lang.GetLangVal("frmExperiment", "Spalte7"))
            If .Null_Is_Calculated Then Ausgabe.Append(";" & _lang.GetLangVal("frmExperiment", "Spalte6"))
            Ausgabe.Append(vbNewLine)
            ' The step is at least 1, so a Schritte of 0 or less exports every point. For example,
            ' with Count 5 and Schritte 2, the points 0, 2 and 4 are written, numbered 1, 3 and 5:
            ' the number is the position in the scan, not the row count.
            For i As Integer = 0 To .Count - 1 Step Math.Max(Schritte, 1)
                ' Wavelength and transmission are rounded to 2 decimals, absorbance and the zero
                ' line to 3.
                Ausgabe.Append((i + 1).ToString(CI) & ";" & Math.Round(.XPoint(i), 2).ToString(CI) & ";")
                Ausgabe.Append(Math.Round(.EPoint(i), 3).ToString(CI) & ";" & Math.Round(.GPoint(i), 3).ToString(CI) & ";")
                Ausgabe.Append(Math.Round(.TPoint(i), 2).ToString(CI) & ";" & Math.Round(.TGPoint(i), 2).ToString(CI))
                If .Null_Is_Calculated Then Ausgabe.Append(";" & Math.Round(.ZPoint(i), 3).ToString(CI))
                Ausgabe.Append(vbNewLine)
            Next
        End With
        Return Ausgabe.ToString
    End Function

    ''' <summary>
    ''' Imports an ANDI (AIA) netCDF file as the program's ANDI export writes it: the values of
    ''' ordinate_values from actual_delay_time (first wavelength) to actual_run_time_length (last
    ''' wavelength), in absorbance or, by detector_unit, transmission.
    ''' </summary>
    Private Sub mnImportANDI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnImportANDI.Click
        Try
            Dim Datei As String = WaehleDatei(_lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Open"), "ANDI / netCDF (*.cdf)|*.cdf", Scan_Import_Path)
            If Datei = String.Empty Then Exit Sub
            Scan_Import_Path = IO.Path.GetDirectoryName(Datei)

            Dim X() As Double = Nothing
            Dim Y() As Double = Nothing
            Dim Titel As String = String.Empty
            Dim ProbenName As String = String.Empty
            Dim ProbenID As String = String.Empty
            Dim Kommentar As String = String.Empty
            Dim Menge As String = String.Empty
            Dim Detektor As String = String.Empty
            ' The Using block disposes the reader. CDF_Close is called both on the rejected path
            ' and after reading.
            Using cdf As New clsNetCDF
                cdf.SetMyParent = Me
                cdf.CDF_Open(Datei, Nothing)
                ' A negative variable id is treated as a missing ordinate_values.
                Dim VarID As Integer = CInt(cdf.CDF_GetVarID("ordinate_values"))
                Dim Punkte As Integer = 0
                ' Without a point_number dimension, Punkte stays 0 and the file is rejected below.
                If cdf.CDF_HasDim("point_number") Then Punkte = CInt(cdf.CDF_GetDimLen(CInt(cdf.CDF_GetDimID("point_number"))))
                ' Fewer than two points give no wavelength step, so such files are rejected as
                ' wrong.
                If VarID < 0 Or Punkte < 2 Then
                    cdf.CDF_Close()
                    MessageBox.Show(_lang.GetLangVal("frmUVIS", "MessageBox WrongFile"), _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Y = cdf.CDF_GetFloat2(VarID, Punkte)
                ' ReDim Preserve sets Y to exactly Punkte entries, whatever length CDF_GetFloat2
                ' returned.
                ReDim Preserve Y(Punkte - 1)
                ' The first and last wavelength are read from the time variables of the ANDI
                ' layout.
                Dim Anfang As Double = cdf.CDF_GetFloat(CInt(cdf.CDF_GetVarID("actual_delay_time")))
                Dim Ende As Double = cdf.CDF_GetFloat(CInt(cdf.CDF_GetVarID("actual_run_time_length")))
                ' The unit is compared in lower case by its start, so "Transmission %" also
                ' counts.
                Dim Transmission As Boolean = LCase(cdf.CDF_GetAttText(-1, "detector_unit")).StartsWith("transmission", StringComparison.Ordinal)
                Titel = cdf.CDF_GetAttText(-1, "experiment_title")
                ProbenName = cdf.CDF_GetAttText(-1, "sample_name")
                ProbenID = cdf.CDF_GetAttText(-1, "sample_id")
                Kommentar = cdf.CDF_GetAttText(-1, "sample_id_comments")
                Menge = cdf.CDF_GetAttText(-1, "sample_amount")
                Detektor = cdf.CDF_GetAttText(-1, "detector_name")
                cdf.CDF_Close()

                ' The wavelengths are spread evenly between Anfang and Ende. For example, 200 to
                ' 300 nm in 1001 points gives a step of 0.1 and X(10) = 201.0.
                ReDim X(Punkte - 1)
                For i As Integer = 0 To Punkte - 1
                    X(i) = Math.Round(Anfang + i * (Ende - Anfang) / (Punkte - 1), 2)
                    ' Transmission in percent becomes absorbance log10(100 / T): T = 10 gives 1.0.
                    ' Values of 0 or less are clamped to 0.0001, which gives 6.0 instead of an
                    ' undefined logarithm.
                    If Transmission Then Y(i) = Math.Round(Math.Log10(100 / Math.Max(Y(i), 0.0001)), 3)
                Next
            End Using

            ' Points not 0.1 nm apart are put on the 0.1 nm grid of the other scans.
            If Math.Abs((X(1) - X(0)) - 0.1) > 0.001 Then
                ' Only the first step is checked. For example, 200 to 300 nm in 101 points gives a
                ' step of 1 nm, more than 0.001 off 0.1, so the scan is normalised.
                Using Normalisierung As New clsScanNormalizer(False, False)
                    Normalisierung.SetMyParent = Me
                    Dim Werte As NewScanValues = Normalisierung.Normalize(X, Y, 10)
                    X = Werte.X
                    Y = Werte.Y
                End Using
            End If

            ' The fields below are set on _Scans(PresentScan), so the code relies on CreateScan
            ' leaving the new scan as the present one.
            CreateScan(X, Y, Titel, ProbenName, CreateHash(X, Y), -99, Detektor, False, Color.Black)
            With _Scans(_Scan_Values.PresentScan)
                .SampleID = ProbenID
                .SampleComments = Kommentar
                .SampleAmount = Menge
                .PresentFileName = Datei
                .OriginalFileName = Datei
            End With
            DrawScan(1, -99)
            ' The window title shows the imported file.
            _Scan_Fenster.Text = _lang.GetLangVal("frmScan", "Me.Text") & " - " & Datei
        Catch ex As Exception
            WriteError("Sub mnImportANDI_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Imports a SECOMAM scan file (*.SCN).
    ''' </summary>
    Private Sub SECOMAMSCNFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SECOMAMSCNFileToolStripMenuItem.Click
        Try
            ' Both cases of the extension are listed for file systems that tell them apart.
            Dim Datei As String = WaehleDatei(SECOMAMSCNFileToolStripMenuItem.Text, "SECOMAM (*.SCN)|*.scn;*.SCN", Scan_Import_Path)
            If Datei = String.Empty Then Exit Sub
            Scan_Import_Path = IO.Path.GetDirectoryName(Datei)
            Using Import As New clsSECOMAM
                Import.SetMyParent = Me
                Import.SetMyPath = Datei
            End Using
        Catch ex As Exception
            WriteError("Sub SECOMAMSCNFileToolStripMenuItem_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' File chosen in an open dialog, String.Empty when cancelled or missing.
    ''' </summary>
    Private Function WaehleDatei(ByVal Titel As String, ByVal Filter As String, ByVal Ordner As String) As String
        Using Dialog As New OpenFileDialog
            Dialog.Title = Titel
            Dialog.Filter = Filter
            Dialog.CheckFileExists = True
            ' The start folder is only set when it still exists; otherwise the dialog chooses its
            ' own.
            If Not String.IsNullOrEmpty(Ordner) AndAlso IO.Directory.Exists(Ordner) Then Dialog.InitialDirectory = Ordner
            If Dialog.ShowDialog() <> DialogResult.OK Then Return String.Empty
            ' The file is checked again after the dialog, so one removed in the meantime also
            ' gives String.Empty.
            If Not IO.File.Exists(Dialog.FileName) Then Return String.Empty
            Return Dialog.FileName
        End Using
    End Function

#End Region

#Region " *** Scans bearbeiten *** "

    ''' <summary>
    ''' Deletes the present scan (it stays in the list of scans as deleted); the last scan that
    ''' is left becomes the present one. Without scans left, as deleting all.
    ''' </summary>
    Private Sub mnPrScanLoeschen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnPrScanLoeschen.Click, btnDeletePrScan.Click
        Try
            If Get_Scans_Length = 0 OrElse _Scan_Values.PresentScan < 0 Then Exit Sub
            ' The scan is marked and not removed, so the indices of the other scans, and names
            ' such as a derivative's parent number, stay valid.
            _Scans(_Scan_Values.PresentScan).IsDeleted = True
            _Scan_Values.GeloeschteScans += 1
            Dim Neu As Integer = -1
            ' The search runs from the end, so the last scan still left becomes present. For
            ' example, with scans 0 to 3, where 3 is deleted now and 2 was deleted before, Neu
            ' becomes 1.
            For i As Integer = _Scans.GetUpperBound(0) To 0 Step -1
                If Not _Scans(i).IsDeleted Then Neu = i : Exit For
            Next
            If Neu < 0 Then
                ' IsSystem makes the delete-all run without the unsaved question and without
                ' closing the window; it is reset afterwards and the window is closed here
                ' instead.
                _Software.IsSystem = True
                mnAlleScansLoeschen_Click(sender, e)
                _Software.IsSystem = False
                If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then _Scan_Fenster.Close()
                Exit Sub
            End If
            _Scan_Values.PresentScan = Neu
            _Scan_Settings.Is_New_Scan = True
            If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then _Scan_Fenster.SetScanList()
            ' The status bar shows the scan number counted from 1.
            ToolStripStatusLabel9.Text = _lang.GetLangVal("General", "AScan") & " : " & (Neu + 1).ToString(CI)
            DrawScan(1, -99)
        Catch ex As Exception
            WriteError("Sub mnPrScanLoeschen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes all scans and closes the scan window, after a warning when scans are not saved.
    ''' With _Software.IsSystem (the scan window closing) it only deletes, without a question.
    ''' </summary>
    Friend Sub mnAlleScansLoeschen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnAlleScansLoeschen.Click, btnDelete.Click
        Try
            ' The flag is read once, so the question and the closing below agree even if the flag
            ' changes during the dialog.
            Dim IstSystem As Boolean = _Software.IsSystem
            If Not IstSystem AndAlso Get_Scans_Length > 0 Then
                Dim Warnung As String = String.Empty
                For i As Integer = 0 To _Scans.GetUpperBound(0)
                    ' Each unsaved scan that is neither a lamp line nor deleted gets its own
                    ' warning line, numbered from 1.
                    If Not _Scans(i).IsSaved AndAlso Not _Scans(i).IsLampLine AndAlso Not _Scans(i).IsDeleted Then
                        Warnung &= _lang.GetLangVal("frmUVIS", "Finalize Warnung 1") & " " & (i + 1).ToString(CI) & " " & _lang.GetLangVal("frmUVIS", "Finalize Warnung 2") & vbNewLine
                    End If
                Next
                If Warnung <> String.Empty Then
                    Warnung &= vbNewLine & _lang.GetLangVal("frmUVIS", "MessageBox Close2")
                    ' No keeps every scan; Yes, or no unsaved scan at all, goes on to delete.
                    If MessageBox.Show(Warnung, _lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then Exit Sub
                End If
            End If

            ' The array and every index into it are reset together, so no handler keeps a
            ' PresentScan that points into the dropped array.
            _Scans = Nothing
            _Scan_Values.PresentScan = -1
            _Scan_Values.AnzahlScans = 0
            _Scan_Values.GeloeschteScans = -1
            _tData.ParentScanName = String.Empty
            _tData.Ableitung = 0
            ToolStripStatusLabel8.Text = _lang.GetLangVal("General", "ZScan") & " : - "
            ToolStripStatusLabel9.Text = _lang.GetLangVal("General", "AScan") & " : - "
            ToolStripStatusLabel12.Text = "F = 1"
            CheckButtons()

            ' The scan window has nothing left to show; closing it asks nothing more now.
            If Not IstSystem AndAlso _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then _Scan_Fenster.Close()
        Catch ex As Exception
            WriteError("Sub mnAlleScansLoeschen_Click", ex)
        End Try
    End Sub

    Private Sub mnDeletePresentLabels_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnDeletePresentLabels.Click
        Try
            If Get_Scans_Length = 0 OrElse _Scan_Values.PresentScan < 0 Then Exit Sub
            ' The labels become an empty array, not Nothing, so code that loops over them still
            ' works.
            _Scans(_Scan_Values.PresentScan).Labels = New ScanLabel() {}
            ' The scan is marked unsaved so that deleting or closing warns about it.
            _Scans(_Scan_Values.PresentScan).IsSaved = False
            DrawScan(1, -99)
        Catch ex As Exception
            WriteError("Sub mnDeletePresentLabels_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the labels of all scans; also called through Delete_Labels.
    ''' </summary>
    Friend Sub mnDeleteAllLabels_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnDeleteAllLabels.Click
        Try
            If Get_Scans_Length = 0 Then Exit Sub
            For Each S As Scan In _Scans
                S.Labels = New ScanLabel() {}
                ' In a system call the labels go without marking the scans unsaved, so no warning
                ' follows for them.
                If Not _Software.IsSystem Then S.IsSaved = False
            Next
            ' This redraw passes the last lamp test instead of the -99 that the other handlers
            ' pass.
            DrawScan(1, _Messungen.LetzterLampentest)
        Catch ex As Exception
            WriteError("Sub mnDeleteAllLabels_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the zero (base) line of the present scan.
    ''' </summary>
    Private Sub mnDeletePresentLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnDeletePresentLine.Click
        Try
            If Get_Scans_Length = 0 OrElse _Scan_Values.PresentScan < 0 Then Exit Sub
            With _Scans(_Scan_Values.PresentScan)
                ' The zero-line points are replaced by two zeroed entries, and Null_Is_Calculated
                ' turns False, so the ASCII export drops its zero-line column.
                ReDim .ZeroLinePoints.X(1), .ZeroLinePoints.Y(1)
                .Null_Is_Calculated = False
                .IsSaved = False
            End With
            DrawScan(1, -99)
        Catch ex As Exception
            WriteError("Sub mnDeletePresentLine_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Derivative of the present scan (smoothed when smoothing is on) per nm as a new scan; a
    ''' derivative of a derivative counts one order higher.
    ''' </summary>
    Private Sub mnAbleitung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnAbleitung.Click
        Try
            If Get_Scans_Length = 0 OrElse _Scan_Values.PresentScan < 0 Then Exit Sub
            Dim Eltern As Integer = _Scan_Values.PresentScan
            Dim S As Scan = _Scans(Eltern)
            ' At least two points are needed, for both the derivative and the wavelength step.
            If S.Count < 2 Then Exit Sub
            Dim Y() As Double = Nothing
            ' The smoothed values (GPoint) are used whenever smoothing is on, the raw absorbance
            ' otherwise.
            If S.Smooth > 0 Then CreateAbleitung(Y, S.GPoint) Else CreateAbleitung(Y, S.EPoint)
            ' The step comes from the first two points only. For example, a difference of 0.002
            ' over 0.1 nm becomes 0.02 per nm after rounding to 5 decimals.
            Dim Schritt As Double = S.XPoint(1) - S.XPoint(0)
            For i As Integer = 0 To Y.GetUpperBound(0)
                Y(i) = Math.Round(Y(i) / Schritt, 5)
            Next

            ' The parent is stored by its number counted from 1, as the status bar shows it.
            _tData.ParentScanName = (Eltern + 1).ToString(CI)
            ' The order is one above the parent's: a derivative of a first derivative has order 2.
            _tData.Ableitung = S.Derivation + 1
            CreateScan(S.XPoint, Y, S.ExperimentTitle, _lang.GetLangVal("frmScans", "Ableitung") & " " & _tData.Ableitung.ToString(CI) & " Scan(" & _tData.ParentScanName & ")",
                       CreateHash(S.XPoint, Y), -99, S.DetectorName, False, Color.Black)
            ' By now the new scan is present, so parent and order are set on the derivative, not
            ' on its source.
            _Scans(_Scan_Values.PresentScan).ParentScan = _tData.ParentScanName
            _Scans(_Scan_Values.PresentScan).Derivation = _tData.Ableitung
            DrawScan(1, -99)
        Catch ex As Exception
            WriteError("Sub mnAbleitung_Click", ex)
        End Try
    End Sub

    Private Sub mnScanDivision_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnScanDivision.Click
        Try
            ' Division is left to the scan window and only runs while it is open.
            If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then _Scan_Fenster.cmdRation_Click()
        Catch ex As Exception
            WriteError("Sub mnScanDivision_Click", ex)
        End Try
    End Sub

    Private Sub mnResolutionEnhancement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnResolutionEnhancement.Click
        Try
            If Get_Scans_Length = 0 OrElse _Scan_Fenster Is Nothing OrElse _Scan_Fenster.IsDisposed Then Exit Sub
            ' The factor slider and its label are shown before the enhancement, so the factor can
            ' be changed afterwards.
            _Scan_Fenster.trcResolutionFactor.Visible = True
            _Scan_Fenster.Label7.Visible = True
            EnhanceResolution(_Scan_Values.PresentScan)
        Catch ex As Exception
            WriteError("Sub mnResolutionEnhancement_Click", ex)
        End Try
    End Sub

#End Region

#Region " *** Fenster, Grafik, Druck, Statusleiste *** "

    ''' <summary>
    ''' Shows the scan window with the scans; it cannot show anything without scans.
    ''' </summary>
    Private Sub mnFensterOeffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnFensterÖffnen.Click
        Try
            ' Without scans there is only the error sound, no message.
            If Get_Scans_Length = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            DrawScan(1, -99)
            ' A minimised window is restored at its minimum size in the top left corner.
            If _Scan_Fenster.WindowState = FormWindowState.Minimized Then _Scan_Fenster.WindowState = FormWindowState.Normal : _Scan_Fenster.Size = _Scan_Fenster.MinimumSize : _Scan_Fenster.Location = New Point(0, 0)
            _Scan_Fenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub mnFensterOeffnen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the graphic of the active window (scan, kinetics, colour chart, statistics) to
    ''' the clipboard.
    ''' </summary>
    Private Sub mnCopyGraphic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnCopyGraphic.Click
        Try
            ' GetActiveGraphic returns a copy, so the clipboard gets an image that does not depend
            ' on the window.
            Dim Bild As Image = GetActiveGraphic()
            If Bild Is Nothing Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Clipboard.SetImage(Bild)
        Catch ex As Exception
            WriteError("Sub mnCopyGraphic_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the graphic of the active window as PNG image.
    ''' </summary>
    Private Sub mnSaveGraphic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnSaveGraphic.Click
        Try
            ' Using disposes the copy on every way out, the early exits inside the block included.
            Using Bild As Image = GetActiveGraphic()
                If Bild Is Nothing Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
                Dim Datei As OpenPathResult = _Writer.GetSavePath(_lang.GetLangVal("frmUVIS", "mnSaveAsImage"), "PNG (*.png)|*.png", "png", Graphic_Save_Path, String.Empty, 1, True)
                If Datei.Result <> DialogResult.OK OrElse String.IsNullOrEmpty(Datei.Path) Then Exit Sub
                Bild.Save(Datei.Path, System.Drawing.Imaging.ImageFormat.Png)
                ' The folder is only remembered after the image has been saved.
                Graphic_Save_Path = _Writer.Last_Path
                _Writer.Save_Message = "   --- graphic saved to " & Datei.Path
            End Using
        Catch ex As Exception
            WriteError("Sub mnSaveGraphic_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copy of the picture of the active child window (PictureBox1 or Picture1), Nothing when
    ''' it has none.
    ''' </summary>
    Private Function GetActiveGraphic() As Image
        ' Without an active child window there is no graphic.
        If ActiveMdiChild Is Nothing Then Return Nothing
        ' PictureBox1 is tried before Picture1, and the first name found as a PictureBox decides
        ' the result.
        For Each BildName As String In New String() {"PictureBox1", "Picture1"}
            Dim Treffer() As Control = ActiveMdiChild.Controls.Find(BildName, True)
            If Treffer.Length > 0 AndAlso TypeOf Treffer(0) Is PictureBox Then
                Dim Box As PictureBox = CType(Treffer(0), PictureBox)
                ' A clone is returned, so the caller can dispose it without touching the box's own
                ' image.
                If Box.Image IsNot Nothing Then Return CType(Box.Image.Clone, Image)
                ' A box without an image is rendered into a bitmap of its own size, which catches
                ' what its drawing shows.
                Dim Bild As New Bitmap(Box.Width, Box.Height)
                Box.DrawToBitmap(Bild, Box.ClientRectangle)
                Return Bild
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' After every scan print (and preview) the page counters start again.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Resetting after every run also covers previews, so the next print starts at page 1.
        ResetScanDruck()
    End Sub

    ''' <summary>
    ''' Switches between overwriting (present scan only) and overlaying the scans.
    ''' </summary>
    Private Sub ToolStripStatusLabel11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripStatusLabel11.Click
        Try
            ' The setting is flipped first; the label shows the caption of the matching radio
            ' button, RadioButton2 for overwrite.
            _Scan_Settings.Overwrite_Scans = Not _Scan_Settings.Overwrite_Scans
            If _Scan_Settings.Overwrite_Scans Then
                ToolStripStatusLabel11.Text = _lang.GetLangVal("frmScan", "RadioButton2")
            Else
                ToolStripStatusLabel11.Text = _lang.GetLangVal("frmScan", "RadioButton1")
            End If
            ' The radio buttons of the scan window redraw and switch their elements.
            If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then
                ' Only the radio button for the new state is set; in a group, checking one button
                ' clears the other.
                If _Scan_Settings.Overwrite_Scans Then
                    _Scan_Fenster.rbtOverWrite.Checked = True
                Else
                    _Scan_Fenster.rbtOverLay.Checked = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub ToolStripStatusLabel11_Click", ex)
        End Try
    End Sub

#End Region

End Class
