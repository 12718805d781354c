' Runs the main window's menu and toolbar commands. Most handlers only call OpenWindow with a
' window name, a number that differs from handler to handler, and the field that holds that
' window. The rest do their work here: they show a chosen original file, import a folder of
' originals, write a report of write rights, check the internet for a newer version and open the
' scan report. PrintDocument3_PrintPage prints the table protocol one page per call, and the page
' counter, page count and next row are kept in _Printer between calls. Every handler sends its
' exceptions to WriteError rather than letting them reach the user.
Imports System.Drawing.Printing

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Messen *** "

    ''' <summary>
    ''' One Handles clause can bind a menu item and a toolbar button, so both run the same call.
    ''' </summary>
    Private Sub mnMethode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnMethode.Click, btnStatistik.Click
        OpenWindow(True, "frmStatistik", 3, -99, StatistikFenster)
    End Sub

    Private Sub mnStandard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnStandard.Click
        ' Opens the same window, into the same field, as mnSonder_Click; only the number passed (4
        ' here, 5 there) differs between the two calls.
        OpenWindow(True, "frmStandard", 4, -99, _Standard_Fenster)
    End Sub

    ''' <summary>
    ''' Special methods are measured by hand in the standard methods window; their results go
    ''' into the result window in mode 11.
    ''' </summary>
    Private Sub mnSonder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnSonder.Click, btnSpecial.Click
        OpenWindow(True, "frmStandard", 5, -99, _Standard_Fenster)
    End Sub

    ''' <summary>
    ''' The four method-centre items all open frmMethodCenter into the shared _Methoden_Fenster and
    ''' differ only in the number passed (6 to 9).
    ''' </summary>
    Private Sub mnSondermethoden_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnSondermethoden.Click
        OpenWindow(True, "frmMethodCenter", 6, -99, _Methoden_Fenster)
    End Sub

    Private Sub mnScanmethodeoeffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnScanmethodeoeffnen.Click
        OpenWindow(True, "frmMethodCenter", 7, -99, _Methoden_Fenster)
    End Sub

    Private Sub mnExportMethods_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnExportMethods.Click
        OpenWindow(True, "frmMethodCenter", 8, -99, _Methoden_Fenster)
    End Sub

    Private Sub mnImportMethods_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnImportMethods.Click
        OpenWindow(True, "frmMethodCenter", 9, -99, _Methoden_Fenster)
    End Sub

    ''' <summary>
    ''' The dialog takes the parameters of the kinetic measurement: its OK starts the measurement
    ''' (StartMeasurement) and leaves wavelength, interval [s], time [min] and cuvette in _tData,
    ''' which its Load has set to 0. The kinetic then runs with one reading every interval,
    ''' the reading at 0 included, as frmMethodCenter runs its kinetic methods.
    ''' </summary>
    Private Sub mnKinetik2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnKinetik2.Click
        Try
            SimpleKinetikFenster = New frmSimpleKinetik
            SimpleKinetikFenster.SetMyParent = Me
            SimpleKinetikFenster.StartPosition = FormStartPosition.CenterScreen
            CheckFormFonts(SimpleKinetikFenster.Controls, SimpleKinetikFenster.Text)
            ' ShowDialog blocks until the dialog closes, so _tData holds the dialog's values when
            ' the check below runs, even though the dialog is disposed first.
            SimpleKinetikFenster.ShowDialog()
            SimpleKinetikFenster.Dispose()

            ' Cancel leaves the values at 0.
            If _tData.W1 <= 0 Or _tData.Interval <= 0 Or _tData.Time <= 0 Then Exit Sub

            ' Readings span Time minutes, one every Interval seconds, plus the one at 0. For
            ' example, 10 min at 30 s gives 600 / 30 + 1 = 21 readings. With 1 min at 7 s, 60 / 7
            ' + 1 = 9.57, which CInt rounds to 10.
            Dim Anzahl As Integer = CInt((_tData.Time * 60) / _tData.Interval + 1)
            ' The invariant culture keeps the wavelength string free of a locale's decimal comma.
            MakeKinetic(_tData.W1.ToString(CI), Anzahl, _tData.Interval, _tData.SampleAmount)
        Catch ex As Exception
            WriteError("Sub mnKinetik2_Click", ex)
        End Try
    End Sub

    Private Sub mnBio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBio.Click
        OpenWindow(True, "frmBioanalytik", 10, -99, BioFenster)
    End Sub

    Private Sub mnBioScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBioScan.Click
        OpenWindow(True, "frmBioScan", 11, -99, BioScanFenster)
    End Sub

    Private Sub mnWeinScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnWeinScan.Click
        OpenWindow(True, "frmWeinscan", 12, -99, WeinScanFenster)
    End Sub

    Private Sub mnFarbe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnFarbe.Click, btnCieLab.Click
        OpenWindow(True, "frmFarbe", 13, -99, _Farben_Fenster)
    End Sub

    Private Sub mnBier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBier.Click
        OpenWindow(True, "frmBier", 14, -99, BierFenster)
    End Sub

    Private Sub mnEnzyme_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnEnzyme.Click
        OpenWindow(True, "frmEnzyme", 15, -99, EnzymFenster)
    End Sub

    Private Sub mnAnisidinzahl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnAnisidinzahl.Click
        OpenWindow(True, "frmAnisidin", 16, -99, AnisidinFenster)
    End Sub

    Private Sub mnColaFaktor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnColaFaktor.Click
        OpenWindow(True, "frmCola_Faktor", 17, -99, ColaFaktorFenster)
    End Sub

    Private Sub mnColaMessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnColaMessen.Click
        OpenWindow(True, "frmCola_Messen", 18, -99, ColaMessenFenster)
    End Sub

    Private Sub mnMulti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnMulti.Click, btnMultiWL.Click
        OpenWindow(True, "frmMultiWL", 19, -99, MultiFenster)
    End Sub

    ''' <summary>
    ''' Also called by the autosampler when it has no sample list; sender is not used.
    ''' </summary>
    Friend Sub mnBatchList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBatchList.Click, btnSampleList.Click
        ' OpenWindow calls differ only in window name, number and target field; 21 is not used in
        ' this file.
        OpenWindow(True, "frmBatchList", 20, -99, ProbenFenster)
    End Sub

    Private Sub mnProbenwechsler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnProbenwechsler.Click, btnAutosampler.Click
        OpenWindow(True, "frmProbenwechsler", 22, -99, _Wechsler_Fenster)
    End Sub

    ''' <summary>
    ''' Quality control over the stored results, as the report of the result window opens it.
    ''' </summary>
    Private Sub mnIQK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnIQK.Click
        Try
            ' The whole stored result dataset is handed to the quality-control window.
            CreateIQK_Window(_Quariria_DB_Manager.Get_Quariria_Dataset, False)
        Catch ex As Exception
            WriteError("Sub mnIQK_Click", ex)
        End Try
    End Sub

#End Region

#Region " *** Originale *** "

    ''' <summary>
    ''' Shows an original file read-only. Each item lists the files of its kind, by the name
    ''' prefix that clsOriginal gives them.
    ''' </summary>
    Private Sub mn_OOriginal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mn_Oautosampler.Click, mn_Oonline.Click,
        mn_Ooffline.Click, mn_Ostandard.Click, mn_Okinetic.Click, mn_Omulti.Click, mn_Ocolour.Click, mn_Obrewery.Click,
        mn_Oencymatic.Click, mn_Odevicetest.Click, mn_Omethod.Click

        ' Praefix stays empty when the sender is none of the listed items, and OpenOriginalFile
        ' then gets an empty prefix.
        Dim Praefix As String = String.Empty
        Try
            If sender Is mn_Oautosampler Then
                Praefix = "autosampler_"
            ElseIf sender Is mn_Oonline Then
                Praefix = "online_"
            ElseIf sender Is mn_Ooffline Then
                Praefix = "offline_"
            ElseIf sender Is mn_Ostandard Then
                Praefix = "standard_"
            ElseIf sender Is mn_Okinetic Then
                Praefix = "kinetic_"
            ElseIf sender Is mn_Omulti Then
                Praefix = "multi_"
            ElseIf sender Is mn_Ocolour Then
                Praefix = "colour_"
            ElseIf sender Is mn_Obrewery Then
                Praefix = "brewery_test_"
            ElseIf sender Is mn_Oencymatic Then
                Praefix = "encymatic_test_"
            ElseIf sender Is mn_Odevicetest Then
                Praefix = "device_test_"
            ElseIf sender Is mn_Omethod Then
                Praefix = "method_"
            End If

            Dim Datei As String = OpenOriginalFile(0, Praefix)
            ' An empty name means no file was chosen, so nothing is shown.
            If Datei = String.Empty Then Exit Sub

            ' The error flag is checked after opening, so a file that was chosen but could not be
            ' read gives a message instead of an empty display.
            If _Original_Writer.Is_Error Then
                MessageBox.Show(_lang.GetLangVal("clsOriginal", "GeneralError"), _lang.GetLangVal("General", "MessageBox Fehler"),
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Anzeigefenster = New frmAnzeige
            Anzeigefenster.SetMyParent = Me
            Anzeigefenster.MdiParent = Me
            ' StartPosition Manual is needed for Location to be honoured, which puts the MDI child
            ' at the top left of the client area.
            Anzeigefenster.StartPosition = FormStartPosition.Manual
            Anzeigefenster.Location = New Point(0, 0)
            Anzeigefenster.Get_Inhalt = _Original_Writer.GetOriginalString
            Anzeigefenster.Show()
            ' The file name is appended after Show, so it extends the title the window has once it
            ' is shown. CheckFormFonts runs afterwards and gets that final title.
            Anzeigefenster.Text &= " - " & Datei
            CheckFormFonts(Anzeigefenster.Controls, Anzeigefenster.Text)
            Anzeigefenster.BringToFront()
            ' Each opened original is recorded in the message log.
            _Writer.Save_Message = "   --- original " & Datei & " opened"
        Catch ex As Exception
            WriteError("Sub mn_OOriginal_Click, Praefix = " & Praefix, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the results of an online or offline original into a result window.
    ''' </summary>
    Private Sub mn_O2online_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mn_O2online.Click, mn_O2offline.Click
        ' Any sender other than mn_O2offline, mn_O2online included, restores an online original.
        If sender Is mn_O2offline Then
            AusOriginal2("offline")
        Else
            AusOriginal2("online")
        End If
    End Sub

    ''' <summary>
    ''' Imports every original file of a folder into the result database (clsOriginalImporter:
    ''' imported files go to "imported", corrupt ones to "quarantaine", the report to the
    ''' clipboard).
    ''' </summary>
    Private Sub mnImportOriginals_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnImportOriginals.Click
        ' Declared outside Try so the error entry can name the folder.
        Dim Ordner As String = String.Empty
        Try
            Using Auswahl As New FolderBrowserDialog
                ' The last originals folder is offered as the start only when it still exists.
                If OriginalOpenPfad IsNot Nothing AndAlso IO.Directory.Exists(OriginalOpenPfad) Then Auswahl.SelectedPath = OriginalOpenPfad
                Auswahl.Description = mnImportOriginals.Text
                ' Cancelling leaves through Finally, which resets the wait cursor even though it
                ' was never set.
                If Auswahl.ShowDialog() <> DialogResult.OK Then Exit Sub
                Ordner = Auswahl.SelectedPath
            End Using

            Application.UseWaitCursor = True
            ' No other member of the importer is called, so its work is left to the constructor,
            ' SetMyParent and Dispose at the end of Using.
            Using Importer As New clsOriginalImporter(Ordner)
                Importer.SetMyParent = Me
            End Using
            _Writer.Save_Message = "   --- originals of " & Ordner & " imported"
        Catch ex As Exception
            WriteError("Sub mnImportOriginals_Click, Ordner = " & Ordner, ex)
        Finally
            ' Finally resets the wait cursor on every path: cancel, success or exception.
            Application.UseWaitCursor = False
        End Try
    End Sub

#End Region

#Region " *** System, Info *** "

    ''' <summary>
    ''' Report of the write rights of the user on the working folders and the files of the
    ''' program, shown in the display window.
    ''' </summary>
    Private Sub mnRightsReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnRightsReport.Click
        Try
            Dim Bericht As New System.Text.StringBuilder(4000)
            Bericht.Append(mnRightsReport.Text & vbCrLf)
            Bericht.Append(Get_Date_String & ", " & Get_Time_String & vbCrLf)
            Bericht.Append(_MN_User.Domain_Name & "\" & _MN_User.User_Name & ", " & _MN_User.Role & vbCrLf & vbCrLf)

            ' Ordnerteil turns the file paths of the language file, database and backup into their
            ' folders, so folders and files are checked apart.
            Dim Ordner() As String = New String() {Data_Path, Data_Path & "\ini", Ordnerteil(LanguagePfad), OriginalOpenPfad,
                Methoden_Pfad, ScanSavePfad, ExportDataPath, EnzymesPfad, Bierpfad, GraphicSavePfad, KinetikSavePfad,
                BioSavePfad, LogoPfad, Ordnerteil(DatenbankPfad), Ordnerteil(DatenbankBackupPfad), SampleListPath,
                BerichtSavePfad, UploadPath, QuarantaenePfad, Data_Path & "\errorlog", Data_Path & "\syslog"}
            For Each Pfad As String In Ordner
                ' Unset or blank paths are left out of the report instead of being listed as
                ' missing.
                If Pfad Is Nothing OrElse Pfad.Trim = String.Empty Then Continue For
                If Not IO.Directory.Exists(Pfad) Then
                    Bericht.Append(Pfad & " : missing" & vbCrLf)
                ElseIf KannInOrdnerSchreiben(Pfad) Then
                    Bericht.Append(Pfad & " : write" & vbCrLf)
                Else
                    Bericht.Append(Pfad & " : no write right" & vbCrLf)
                End If
            Next

            Bericht.Append(vbCrLf)
            Dim Dateien() As String = New String() {IniPfad, Data_Path & "\ini\_LIMS.xml", LanguagePfad, GUIDPfad, DatenbankPfad,
                DatenbankBackupPfad, AdressPfad, ExclusionsPath, ScanFavoritenPfad, PhosphatPfad}
            For Each Pfad As String In Dateien
                ' Unlike folders, files that do not exist are skipped silently rather than
                ' reported.
                If Pfad Is Nothing OrElse Not IO.File.Exists(Pfad) Then Continue For
                Dim Recht As MN_Schreibrechte = clsMessageWriter.CanWriteToFile(Pfad)
                Bericht.Append(Pfad & " : " & Recht.Result & " (" & Recht.Right & ")" & vbCrLf)
            Next

            Anzeigefenster = New frmAnzeige
            Anzeigefenster.SetMyParent = Me
            Anzeigefenster.MdiParent = Me
            Anzeigefenster.StartPosition = FormStartPosition.Manual
            Anzeigefenster.Location = New Point(0, 0)
            Anzeigefenster.Get_Inhalt = Bericht.ToString
            Anzeigefenster.Show()
            ' Text is set after Show, so the window carries the report's title instead of its own.
            Anzeigefenster.Text = mnRightsReport.Text
            CheckFormFonts(Anzeigefenster.Controls, Anzeigefenster.Text)
            Anzeigefenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub mnRightsReport_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The access rules of the folder first; where they cannot be read, a test file is written
    ''' and deleted (as HasWriteRight does for the data folder).
    ''' </summary>
    Private Shared Function KannInOrdnerSchreiben(ByVal Ordner As String) As Boolean
        Try
            If clsMessageWriter.CanWriteToFolder(Ordner) Then Return True
            ' A GUID in the name keeps the test file from meeting an existing file.
            Dim Testdatei As String = IO.Path.Combine(Ordner, "write_test_" & System.Guid.NewGuid.ToString("N") & ".tmp")
            IO.File.WriteAllText(Testdatei, "test")
            IO.File.Delete(Testdatei)
            Return True
        Catch ex As Exception
            ' Any exception gives False, including when the write works but the delete throws.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Folder of a file path: everything before the last backslash.
    ''' </summary>
    Private Shared Function Ordnerteil(ByVal Pfad As String) As String
        If Pfad Is Nothing Then Return String.Empty
        ' Example: "C:\data\lang.xml" gives "C:\data".
        Dim i As Integer = Pfad.LastIndexOf("\", StringComparison.Ordinal)
        ' With no backslash (-1) or only one at index 0, the path is returned unchanged;
        ' "lang.xml" stays "lang.xml".
        If i < 1 Then Return Pfad
        Return Pfad.Substring(0, i)
    End Function

    Private Sub mnGUID_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnGUID.Click
        OpenWindow(True, "frmGUID", 23, -99, GUIDFenster)
    End Sub

    Private Sub mnInfo2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnInfo2.Click, btnInfo.Click
        ' Unlike every other OpenWindow call in this file, the first argument is False here.
        OpenWindow(False, "frmInfo", 24, -99, InfoFenster)
    End Sub

    Private Sub mnInfoUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnInfoUpdate.Click
        ' Same update call as the one btnInternet_Click makes when the user accepts a newer
        ' version.
        MakeUpdate(False)
    End Sub

    ''' <summary>
    ''' Asks the internet for the version of the program there (_HTTP.HttpPfadUVVersion). A newer
    ''' one is offered as update, with the information that belongs to it
    ''' (_HTTP.HttpPfadImportantInformation).
    ''' </summary>
    Private Sub btnInternet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInternet.Click
        Try
            ' Without a connection nothing is created or downloaded.
            If Not Is_Internet_Connected Then
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "NoInternet"), _lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' A clsInternet left from an earlier call is disposed before the new one replaces it.
            If _Internet IsNot Nothing AndAlso Not _Internet.IsDisposed Then _Internet.Dispose()
            _Internet = New clsInternet
            _Internet.SetMyParent = Me

            Dim Version As String = _Internet.GetHTMLText(_HTTP.HttpPfadUVVersion, "text/plain", 1, True).Trim
            ' Both versions go to the update log whatever the comparison gives.
            _Writer.Save_Update_Message = "   --- version on the internet : " & Version & ", program version : " & Application.ProductVersion

            ' The update is offered only when IstNeuer rates the online version above the running
            ' one; otherwise the user is told there is no update.
            If IstNeuer(Version, Application.ProductVersion) Then
                Dim Meldung As String = _lang.GetLangVal("frmUVIS", "NewVersion") & " " & Version
                Dim Information As String = _Internet.GetHTMLText(_HTTP.HttpPfadImportantInformation, "text/plain", 1, True).Trim
                ' The information text is added only when the server returned some.
                If Information <> String.Empty Then Meldung &= vbNewLine & vbNewLine & Information
                If MessageBox.Show(Meldung, mnInfoUpdate.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    MakeUpdate(False)
                End If
            Else
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "NoUpdate"), _lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteError("Sub btnInternet_Click", ex)
        Finally
            ' Finally disposes the client on every path, so _Internet is Nothing after each click.
            If _Internet IsNot Nothing AndAlso Not _Internet.IsDisposed Then _Internet.Dispose()
            _Internet = Nothing
        End Try
    End Sub

#End Region

#Region " *** Fenster *** "

    ''' <summary>
    ''' Report of the present scan (peaks, valleys). Also called by the scan window after an
    ''' analysis; sender is not used. The window is made anew each time so that it shows the
    ''' present scan.
    ''' </summary>
    Friend Sub mnBerichtOeffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBerichtOeffnen.Click
        Try
            ' With no scan, or no scan selected, a sound replaces the report.
            If Get_Scans_Length < 1 OrElse _Scan_Values.PresentScan < 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' The old report is closed first, so only one report window is open at a time.
            If BerichtFenster IsNot Nothing AndAlso Not BerichtFenster.IsDisposed Then BerichtFenster.Close()

            BerichtFenster = New frmBericht
            BerichtFenster.SetMyParent = Me
            BerichtFenster.MdiParent = Me
            BerichtFenster.StartPosition = FormStartPosition.Manual
            BerichtFenster.Location = New Point(0, 0)
            BerichtFenster.Show()
            CheckFormFonts(BerichtFenster.Controls, BerichtFenster.Text)
            BerichtFenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub mnBerichtOeffnen_Click", ex)
        End Try
    End Sub

    Private Sub mnFensterAnordnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnFensterAnordnen.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    ''' <summary>
    ''' Back to the start size of the main window (Initialize_Application_Window_Setting);
    ''' Resize records it.
    ''' </summary>
    Private Sub mnStandardSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnStandardSize.Click
        Try
            ' Normal first, so a maximized or minimized window takes the 1024 × 768 size.
            Me.WindowState = FormWindowState.Normal
            Me.Width = 1024
            Me.Height = 768
        Catch ex As Exception
            WriteError("Sub mnStandardSize_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing runs frmUVIS_FormClosing, which saves the settings and releases the photometer.
    ''' </summary>
    Private Sub mnBeenden_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnBeenden.Click, btnEnde.Click
        Me.Close()
    End Sub

#End Region

#Region " *** Tabellenprotokoll *** "

    ''' <summary>
    ''' Prints the table protocol of Print_Protocol(Protocol, Header, Fields, ...): the page head,
    ''' on the first page the lines of Protocol, then on every page the column titles
    ''' (ProtokollHeader) and the rows (ProtokollFields). The last column is the state of the
    ''' row: one with "R" (outside the control limits) is printed red, one with "20" (outside the
    ''' warning limits) orange, as the legend of the protocol says.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument3.PrintPage
        Try
            PrintDocument3.DocumentName = _Printer.PrintProtocolName
            ' The protocol language is switched for printing; Finally switches back to the form
            ' language on every path, early page exits included.
            SetProtocolLanguage()

            Dim Kopfzeilen() As String = New String() {}
            If _Printer.PrintProtocol IsNot Nothing AndAlso _Printer.PrintProtocol.Trim <> String.Empty Then
                ' LF is dropped and CR splits the lines, so "a" CR LF "b" gives two lines. An
                ' empty or missing protocol gives no lines.
                Kopfzeilen = _Printer.PrintProtocol.Replace(Chr(10), String.Empty).Split(Chr(13))
            End If
            Dim Titel() As String = ProtokollHeader
            If Titel Is Nothing Then Titel = New String() {}
            Dim Zeilen()() As String = ProtokollFields
            ' Missing titles or rows become empty arrays, so the loops below run zero times.
            If Zeilen Is Nothing Then Zeilen = New String()() {}

            Dim H10 As Single = e.Graphics.MeasureString("TEST", _Printer.Font10Normal).Height
            Dim H9 As Single = e.Graphics.MeasureString("TEST", _Printer.Font9Normal).Height
            ' Rows stop six 9-point line heights above the bottom margin.
            Dim Unten As Single = e.MarginBounds.Bottom - 6 * H9

            ' Start of the text below the page head, without drawing it.
            Dim Start() As Double = PreparePrintA(PrintDocument3, e, String.Empty, 1, 1, String.Empty, False)
            Dim Links As Single = CSng(Start(0))
            ' The right edge mirrors the left margin across the page width. Example: width 850 and
            ' Links 60 give 790. If that is not right of Links, the margin's right edge is used.
            Dim Rechts As Single = e.PageBounds.Width - Links
            If Rechts <= Links Then Rechts = e.MarginBounds.Right

            ' Column widths after the widest entry of each column, fitted to the page.
            Dim Breiten(Titel.GetUpperBound(0)) As Single
            For c As Integer = 0 To Titel.GetUpperBound(0)
                ' A column is as wide as its bold title plus two spaces, or its widest normal
                ' cell. Rows with fewer cells than titles are skipped for the missing columns.
                Breiten(c) = e.Graphics.MeasureString(Titel(c) & "  ", _Printer.Font9Bold).Width
                For Each Zeile As String() In Zeilen
                    If Zeile IsNot Nothing AndAlso c <= Zeile.GetUpperBound(0) Then
                        Breiten(c) = Math.Max(Breiten(c), e.Graphics.MeasureString(Zeile(c) & "  ", _Printer.Font9Normal).Width)
                    End If
                Next
            Next
            Dim Summe As Single = 0
            For Each b As Single In Breiten
                Summe += b
            Next
            If Summe > 0 Then
                For c As Integer = 0 To Breiten.GetUpperBound(0)
                    ' Widths are scaled to the printable width. Example: 100, 200 and 100 (sum
                    ' 400) on 600 units become 150, 300 and 150.
                    Breiten(c) = Breiten(c) * (Rechts - Links) / Summe
                Next
            End If

            ' Seite counts PrintPage calls, and the page count is computed only when it becomes 1.
            ' So Seite and AktuelleZeile must be 0 when printing starts, or the count is skipped
            ' and rows are lost.
            _Printer.Seite += 1
            If _Printer.Seite = 1 Then
                ' Number of pages: the protocol lines come on the first page only.
                _Printer.AnzahlSeiten = 1
                ' The count replays the layout without drawing. Page 1 carries the protocol lines,
                ' and each page adds its titles and rule (2 × H9). Example: if 40 rows fit on page
                ' 1 and 45 on later pages, 100 rows give 3 pages.
                Dim yz As Single = CSng(Start(1)) + Kopfzeilen.Length * H10 + 2 * H9
                For k As Integer = 0 To Zeilen.GetUpperBound(0)
                    If yz + H9 > Unten Then
                        _Printer.AnzahlSeiten += 1
                        yz = CSng(Start(1)) + 2 * H9
                    End If
                    yz += H9
                Next
                ' The GUID is written once per document, on the first page; later pages reuse
                ' LetzteGUID.
                If _Printer.UseGUID Then WriteGUID("TableProtocol", _Printer.PrintProtocolName)
            End If

            Dim DokumentID As String = String.Empty
            If _Printer.UseGUID Then DokumentID = LetzteGUID
            ' This call draws the page head with the page number and page count.
            Dim Position() As Double = PreparePrintA(PrintDocument3, e, DokumentID, _Printer.Seite, _Printer.AnzahlSeiten, _Printer.PrintProtocolName, True)
            Dim x As Single = CSng(Position(0))
            Dim y As Single = CSng(Position(1))

            Using Pinsel As New SolidBrush(Color.Black), Rot As New SolidBrush(Color.Red), Orange As New SolidBrush(Color.DarkOrange),
                  Stift As New Pen(Color.Black, 1), Zelle As New StringFormat(StringFormatFlags.NoWrap)
                ' NoWrap with ellipsis trimming keeps each cell on one line and cuts overlong text
                ' with "…".
                Zelle.Trimming = StringTrimming.EllipsisCharacter

                If _Printer.Seite = 1 Then
                    For Each Kopfzeile As String In Kopfzeilen
                        e.Graphics.DrawString(Kopfzeile, _Printer.Font10Normal, Pinsel, x, y)
                        y += H10
                    Next
                End If

                ' Column titles on every page
                Dim xs As Single = x
                For c As Integer = 0 To Titel.GetUpperBound(0)
                    e.Graphics.DrawString(Titel(c), _Printer.Font9Bold, Pinsel, New RectangleF(xs, y, Breiten(c), H9), Zelle)
                    xs += Breiten(c)
                Next
                y += H9
                ' The rule under the titles runs to the same right edge as the columns.
                e.Graphics.DrawLine(Stift, x, y, Rechts, y)
                y += H9 / 2

                ' Printing goes on at AktuelleZeile, the first row not printed on an earlier page.
                For k As Integer = _Printer.AktuelleZeile To Zeilen.GetUpperBound(0)
                    ' When the next row would pass the limit, the page ends with more to come.
                    ' AktuelleZeile already points at that row, so the next call resumes there.
                    If y + H9 > Unten Then
                        e.HasMorePages = True
                        Exit Sub
                    End If
                    Dim Zeile() As String = Zeilen(k)
                    If Zeile IsNot Nothing Then
                        Dim Farbe As SolidBrush = Pinsel
                        Dim Status As String = Zeile(Zeile.GetUpperBound(0))
                        If Status IsNot Nothing Then
                            ' "R" is tested before "20", so a state holding both, such as "R20",
                            ' prints red.
                            If Status.IndexOf("R", StringComparison.Ordinal) > -1 Then
                                Farbe = Rot
                            ElseIf Status.IndexOf("20", StringComparison.Ordinal) > -1 Then
                                Farbe = Orange
                            End If
                        End If
                        xs = x
                        ' Cells beyond the number of titles have no width and are not drawn.
                        For c As Integer = 0 To Math.Min(Zeile.GetUpperBound(0), Breiten.GetUpperBound(0))
                            e.Graphics.DrawString(Zeile(c), _Printer.Font9Normal, Farbe, New RectangleF(xs, y, Breiten(c), H9), Zelle)
                            xs += Breiten(c)
                        Next
                    End If
                    y += H9
                    ' The row counter advances after Nothing rows too, and those still take one
                    ' line height.
                    _Printer.AktuelleZeile = k + 1
                Next
            End Using

            e.HasMorePages = False
        Catch ex As Exception
            WriteError("Sub PrintDocument3_PrintPage", ex)
            ' An error ends the document, so a failing page cannot request pages without end.
            e.HasMorePages = False
        Finally
            SetFormLanguage()
        End Try
    End Sub

#End Region

End Class
