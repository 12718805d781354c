' Scans and kinetics: the scan menu and the scan window against the stand-in photometer.
<Collection("Programm")>
Public Class ScanTests

    ''' <summary>
    ''' Does what the user does while a measurement waits for a cuvette: reads the request in the
    ''' message window and puts the blank in, takes the cuvette out or puts the sample in (the
    ''' photometer's sample file), until the returned flag is set.
    ''' </summary>
    Private Function Nutzer(ByVal ParamArray Probenwerte() As String) As ManualResetEvent
        ' Nutzer looks up the three request texts on the calling thread, before its own thread
        ' starts, and then matches the message label against them by prefix.
        Dim f As frmUVIS = Main()
        Dim Ende As New ManualResetEvent(False)
        Dim Texte() As String = Auf(Function() New String() {
            f._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette"),
            f._lang.GetLangVal("General", "ProbeEntfernen"),
            f._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")})
        ' The loop checks every 300 ms and ends as soon as Ende is set, because WaitOne returns
        ' True once the event is signalled.
        Dim Lauf As New Thread(Sub()
                                   Dim Letzte As Integer = -1
                                   Do Until Ende.WaitOne(300)
                                       Dim Text As String = String.Empty
                                       ' The message window belongs to the UI thread, so its
                                       ' Visible flag and label are read through f.Invoke; while
                                       ' it is hidden Text stays empty and matches none of the
                                       ' requests.
                                       f.Invoke(Sub() If f._MNMessage.Visible Then Text = f._MNMessage.txtLabel.Text)
                                       Dim k As Integer = Array.FindIndex(Texte, Function(t) Text.StartsWith(t))
                                       ' Letzte makes a request that stays on screen over several
                                       ' polls count only once; the next request has to be of
                                       ' another kind (blank, remove, sample) before the same kind
                                       ' is answered again.
                                       If k < 0 OrElse k = Letzte Then Continue Do
                                       Letzte = k
                                       Select Case k
                                           ' The blank puts a cell with absorbance 0 in, the
                                           ' removal empties the cell, and the sample puts a cell
                                           ' in with the values passed to Nutzer, such as
                                           ' spectrum=... or absorbance=0.3 and rate=0.6.
                                           Case 0 : Probe("cell=10", "absorbance=0")
                                           Case 1 : Probe("cell=0")
                                           Case 2 : Probe({"cell=10"}.Concat(Probenwerte).ToArray)
                                       End Select
                                   Loop
                               End Sub)
        ' A background thread cannot keep the test process alive should Ende never be set.
        Lauf.IsBackground = True
        Lauf.Start()
        Return Ende
    End Function

    Private Shared Function Spektrum() As String
        ' Three points, 400/0.2, 500/0.8 and 600/0.4; the scan test expects 0.5 at 450 nm and 0.8
        ' - 0.4 x 50.5 / 100 = 0.598, about 0.6, at 550.5 nm, the values of straight lines between
        ' these points.
        File.WriteAllText(Path.Combine(Geraeteordner, "spectrum.txt"), "400;0.2" & vbLf & "500;0.8" & vbLf & "600;0.4" & vbLf)
        Return "spectrum=spectrum.txt"
    End Function

    <Fact>
    Public Sub ScanGivesTheSampleAbsorbances()
        ' The scan starts from an empty cell reading 0, so Nutzer's first answer, the blank, is a
        ' change the photometer sees.
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        Dim Ende As ManualResetEvent = Nutzer(Spektrum())
        Try
            ' The whole scan runs inside the click, while Nutzer's thread answers its requests;
            ' the scan is stored once the click returns.
            Auf(Sub()
                    f._Scan_Settings.Start_Value_X = 400
                    f._Scan_Settings.End_Value_X = 600
                    f.mnScannen.PerformClick()
                End Sub)
        Finally
            ' Ende is set in Finally, so the polling thread ends even if the scan throws.
            Ende.Set()
        End Try
        Dim S As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
        ' Array.IndexOf compares wavelengths exactly, so the scan has to contain a point at each
        ' of these five wavelengths; the absorbances are checked to 2 decimals.
        For Each P As Double() In {New Double() {400, 0.2}, New Double() {450, 0.5}, New Double() {500, 0.8}, New Double() {550.5, 0.6}, New Double() {600, 0.4}}
            Dim i As Integer = Array.IndexOf(S.XPoint, P(0))
            Assert.True(i >= 0, "no point at " & P(0))
            Assert.Equal(P(1), S.EPoint(i), 2)
        Next
        Auf(Sub()
                ' IsSystem is set only around the handler, so all scans are deleted without the
                ' question the menu asks, then the scan window is closed.
                f._Software.IsSystem = True
                f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                f._Software.IsSystem = False
                f._Scan_Fenster.Close()
            End Sub)
    End Sub

    ''' <summary>A kinetic at 546 nm, every 3 s for 2 min, of a sample at 0.3 rising 0.6 A/min: its window.</summary>
    Private Function Kinetik() As frmKinetik
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        ' The sample starts at absorbance 0.3 and rises by 0.6 per minute.
        Dim Ende As ManualResetEvent = Nutzer("absorbance=0.3", "rate=0.6")
        Try
            Auf(Sub()
                    ' The kinetics dialog is answered with 546 nm, the first interval and time
                    ' entries, the cuvette at index 1 and the sample name; OK starts the run
                    ' inside the menu click.
                    Beantworte(Of frmSimpleKinetik)(Sub(d)
                                                        d.lstWellenlaenge.Text = "546"
                                                        d.lstInterval.SelectedIndex = 0
                                                        d.lstZeit.SelectedIndex = 0
                                                        d.lstKuevette.SelectedIndex = 1
                                                        d.txtProbe.Text = "Kinetik"
                                                        d.cmdOK.PerformClick()
                                                    End Sub)
                    f.mnKinetik2.PerformClick()
                End Sub)
        Finally
            Ende.Set()
            ' The rise is reset to 0 in Finally, so later samples of this test class do not drift.
            Probe("rate=0")
        End Try
        ' Single fails unless exactly one kinetics window is open.
        Return Auf(Function() Application.OpenForms.OfType(Of frmKinetik).Single)
    End Function

    <Fact>
    Public Sub KineticsShowsTheAbsorbanceOverTime()
        Dim k As frmKinetik = Kinetik()
        Auf(Sub()
                Dim t As DataTable = CType(k.DataGrid.DataSource, DataTable)
                ' A reading every 3 s over 120 s gives 120 / 3 + 1 = 41 rows, time 0 included.
                Assert.Equal(41, t.Rows.Count)
                Assert.Equal(0, CDbl(t.Rows(0)(0)), 1)
                Assert.Equal(0.3, CDbl(t.Rows(0)(1)), 3)
                Assert.Equal(120, CDbl(t.Rows(40)(0)), 1)
                ' At 120 s the absorbance is 0.3 + 0.6 x 2 = 1.5.
                Assert.Equal(1.5, CDbl(t.Rows(40)(1)), 3)
                k.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub KineticsRefusesAnIntervalLongerThanTheMeasuringTime()
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String)
        Dim Offen As Boolean
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            ' 180 s in 2 min: no second reading within the measuring time.
            Auf(Sub()
                    Beantworte(Of frmSimpleKinetik)(Sub(d)
                                                        d.lstWellenlaenge.Text = "546"
                                                        ' An interval of 180 s within 2 minutes leaves no
                                                        ' second reading, which the dialog refuses.
                                                        d.lstInterval.SelectedItem = "180"
                                                        d.lstZeit.SelectedItem = "2"
                                                        d.lstKuevette.SelectedIndex = 1
                                                        d.txtProbe.Text = "Kinetik"
                                                        d.cmdOK.PerformClick()
                                                        ' Offen is read right after OK, while the dialog
                                                        ' would still be showing; the dialog is closed here
                                                        ' so the menu click can return.
                                                        Offen = d.Visible
                                                        If Offen Then d.Close()
                                                    End Sub)
                    f.mnKinetik2.PerformClick()
                End Sub)
        Finally
            Auf(Sub() t.Stop())
        End Try
        ' The warning is shown and the window stays open.
        Assert.Equal({"OK Warning"}, Texte)
        Assert.True(Offen)
        ' The refused settings open no kinetics window.
        Assert.Empty(Auf(Function() Application.OpenForms.OfType(Of frmKinetik).ToArray))
    End Sub

    <Fact>
    Public Sub KineticsOpenOfficeExportWritesTheRowsWithTheirDate()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("kinetik.ods")
        Dim k As frmKinetik = Kinetik()
        Try
            Auf(Sub()
                    ' RadioButton2 is checked before the export.
                    k.RadioButton2.Checked = True
                    ' This class's Datei returns its timer, which is stopped after the click so it
                    ' cannot answer a file dialog that opens later.
                    Dim Antwort As System.Windows.Forms.Timer = Datei(Pfad)
                    k.cmdOpenOffice.PerformClick()
                    Antwort.Stop()
                End Sub)
            ' The exported file must contain the date string of the main window, the date of the
            ' rows.
            Assert.Contains(Auf(Function() f.Get_Date_String), File.ReadAllText(Pfad))
        Finally
            Auf(Sub() k.Close())
        End Try
    End Sub


    ''' <summary>
    ''' Scan files get their own folder under the start-up path, apart from the result tests'
    ''' folder.
    ''' </summary>
    Private Shared ReadOnly Ordner As String = Path.Combine(Application.StartupPath, "scantests")

    ''' <summary>
    ''' Answers the next file dialog (Save/Open) with the file name Name (full path), a second after
    ''' it shows: Mono's dialog makes the thumbnails of the folder's pictures on a thread of its own,
    ''' and closing it meanwhile deadlocks. The timer is returned, to be stopped when no dialog came.
    ''' </summary>
    Private Shared Function Datei(ByVal Name As String) As System.Windows.Forms.Timer
        ' Every 200 ms the timer looks for a visible DialogForm with a Save or Open button.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        Dim Gesehen As Integer = 0
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If Not d.Visible OrElse d.GetType.Name <> "DialogForm" Then Continue For
                                   Dim Knopf As Button = d.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save" Or b.Text = "Open")
                                   If Knopf Is Nothing Then Continue For
                                   ' Gesehen counts the ticks that found such a dialog; only the
                                   ' fifth answers it, about 4 x 200 ms after the first sighting
                                   ' plus up to one interval before it, roughly the second named
                                   ' in the summary.
                                   Gesehen += 1
                                   If Gesehen < 5 Then Exit For
                                   ' The timer stops before the click, so it answers only this one
                                   ' dialog even if the click opens another.
                                   t.Stop()
                                   d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
                                   Knopf.PerformClick()
                                   Exit For
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Answers the next frmExperiment (sample data before saving, exporting, printing) with OK.</summary>
    Private Shared Sub Experiment()
        ' Registered before the menu click, like Datei, because frmExperiment opens inside that
        ' click.
        Beantworte(Of frmExperiment)(Sub(d) d.cmdOK.PerformClick())
    End Sub

    ''' <summary>A simulated scan (Scan menu, staff), the present scan afterwards.</summary>
    Private Shared Function Simuliert() As frmUVIS.Scan
        Dim f As frmUVIS = Main()
        ' The present scan after the click is the scan just simulated.
        Return Auf(Function()
                       f.mnSimulateScan.PerformClick()
                       Return f._Scans(f._Scan_Values.PresentScan)
                   End Function)
    End Function

    ''' <summary>Deletes all scans without a question and closes the scan window.</summary>
    Private Shared Sub Aufraeumen()
        Dim f As frmUVIS = Main()
        Auf(Sub()
                ' The same quiet delete as in the scan test; the scan window is closed only when
                ' it exists and is not disposed yet, so Aufraeumen also runs after a test that
                ' closed it already.
                f._Software.IsSystem = True
                f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                f._Software.IsSystem = False
                If f._Scan_Fenster IsNot Nothing AndAlso Not f._Scan_Fenster.IsDisposed Then f._Scan_Fenster.Close()
            End Sub)
    End Sub

    Private Shared Function NcDump(ByVal Name As String) As String
        ' ncdump -h prints only the header of a netCDF file, enough to find the variable names
        ' checked; the path is quoted so names with spaces stay one argument.
        Dim Start As New ProcessStartInfo("ncdump", "-h """ & Name & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Lauf As Process = Process.Start(Start)
            ' Output is read to its end before WaitForExit, so a full output pipe cannot block
            ' ncdump; exit code 0 shows the file opened as netCDF.
            Dim Text As String = Lauf.StandardOutput.ReadToEnd()
            Lauf.WaitForExit()
            Assert.Equal(0, Lauf.ExitCode)
            Return Text
        End Using
    End Function

    Private Shared Function NeueDatei(ByVal Name As String) As String
        Directory.CreateDirectory(Ordner)
        Dim Pfad As String = Path.Combine(Ordner, Name)
        ' Deleting any older file makes each check see only this test's output.
        If File.Exists(Pfad) Then File.Delete(Pfad)
        Return Pfad
    End Function

    <Fact>
    Public Sub SimulateMakesAStraightLineThrough380nm()
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            ' 401 points start at 360 nm and point 200 lies at 380 nm, so the points are 0.1 nm
            ' apart: 360 + 200 x 0.1 = 380, and point 400 lies at 400 nm.
            Assert.Equal(401, S.Count)
            Assert.Equal(360, S.XPoint(0), 3)
            Assert.Equal(0, S.EPoint(200), 3)
            ' Positive at 360 nm and negative at 400 nm, the line falls through 0 at 380 nm.
            Assert.True(S.EPoint(0) > 0 And S.EPoint(400) < 0)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesNetCdfThatOpenGivesBack()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.nc")
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            Auf(Sub()
                    Datei(Pfad)
                    Experiment()
                    f.mnCDFspeichernAls.PerformClick()
                End Sub)
            ' number_of_scans in the header shows the save wrote netCDF with the program's scan
            ' variables.
            Dim Kopf As String = NcDump(Pfad)
            Assert.Contains("number_of_scans", Kopf)
            ' Removing all scans before opening the file makes the present scan the one read back,
            ' not the one still in memory.
            Aufraeumen()
            Auf(Sub()
                    Datei(Pfad)
                    f.mnScanoeffnen.PerformClick()
                End Sub)
            Dim G As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
            Assert.Equal(S.Count, G.Count)
            ' Points 10 and 390, near both ends, must come back to 3 decimals.
            Assert.Equal(S.XPoint(10), G.XPoint(10), 3)
            Assert.Equal(S.EPoint(10), G.EPoint(10), 3)
            Assert.Equal(S.EPoint(390), G.EPoint(390), 3)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub AndiSaveWritesCdfThatImportGivesBack()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.cdf")
        Dim S As frmUVIS.Scan = Simuliert()
        ' The comment repeats 40 times a 34-character sentence, 1359 characters after Trim, long
        ' enough to test that ANDI keeps a long comment whole.
        Dim Kommentar As String = String.Concat(Enumerable.Repeat("Sample from lot 12, diluted 1:10; ", 40)).Trim
        Try
            Auf(Sub()
                    Datei(Pfad)
                    Beantworte(Of frmExperiment)(Sub(d)
                                                     d.txtSampleComments.Text = Kommentar
                                                     d.cmdOK.PerformClick()
                                                 End Sub)
                    f.mnSaveANDI.PerformClick()
                End Sub)
            Dim Kopf As String = NcDump(Pfad)
            ' ordinate_values in the header marks the ANDI layout of the file.
            Assert.Contains("ordinate_values", Kopf)
            Aufraeumen()
            Auf(Sub()
                    Datei(Pfad)
                    f.mnImportANDI.PerformClick()
                End Sub)
            Dim G As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
            Assert.Equal(S.Count, G.Count)
            ' The wavelength comes back to 2 decimals and the absorbance to 3, and the comment
            ' must return unchanged.
            Assert.Equal(S.XPoint(10), G.XPoint(10), 2)
            Assert.Equal(S.EPoint(10), G.EPoint(10), 3)
            Assert.Equal(Kommentar, G.SampleComments)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub AsciiExportWritesEveryNthPoint()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.txt")
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            Auf(Sub()
                    Datei(Pfad)
                    Experiment()
                    ' Choosing entry 3 of the export list starts the export itself, so the answers
                    ' for the file dialog and frmExperiment are registered before it.
                    f.tstlstScanExport1.SelectedIndex = 3
                End Sub)
            Dim Zeilen As String() = File.ReadAllLines(Pfad, System.Text.Encoding.GetEncoding("windows-1252"))
            ' Data lines have at least six fields and a numeric first field; header lines are
            ' skipped.
            Dim Daten As String() = Zeilen.Where(Function(z) z.Split(";"c).Length >= 6 AndAlso IsNumeric(z.Split(";"c)(0))).ToArray
            ' 41 lines from 401 points means every tenth point: points 0, 10, ..., 400.
            Assert.Equal(41, Daten.Length)
            ' The second data line is point 10: number 11, wavelength 360 + 10 x 0.1 = 361, and
            ' that point's absorbance in invariant format.
            Assert.Equal("11;361;" & S.EPoint(10).ToString(Globalization.CultureInfo.InvariantCulture), String.Join(";", Daten(1).Split(";"c).Take(3)))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportWritesTheScanTable()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.xls")
        Simuliert()
        Try
            Auf(Sub()
                    Datei(Pfad)
                    Experiment()
                    f.tstlstScanExport2.SelectedIndex = 3
                End Sub)
            ' The test fixes no extension for the Excel export; it takes the first scan.* file in
            ' the folder that is not .nc, .cdf or .txt.
            Dim Erzeugt As String() = Directory.GetFiles(Ordner, "scan.*").Where(Function(d) Not d.EndsWith(".nc") And Not d.EndsWith(".cdf") And Not d.EndsWith(".txt")).ToArray
            Assert.NotEmpty(Erzeugt)
            ' 361 nm, the wavelength of point 10, has to appear in the written table.
            Assert.Contains("361", File.ReadAllText(Erzeugt(0)))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub PrintPrintsTheScanPagesToAFile()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.ps")
        Simuliert()
        Try
            Auf(Sub()
                    Experiment()
                    Beantworte(Of Form)(Sub(d)
                                            ' The print dialog's controls are flattened one level,
                                            ' so a check box or button inside a group box is found
                                            ' as well.
                                            Dim Alle As List(Of Control) = d.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(c.Controls.Cast(Of Control))).ToList
                                            ' The check box whose text contains "fil" is ticked,
                                            ' then Datei answers the file dialog that follows OK.
                                            Alle.OfType(Of CheckBox).First(Function(c) c.Text.Contains("fil")).Checked = True
                                            Datei(Pfad)
                                            Alle.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                        End Sub, "DialogForm")
                    f.mnScandrucken.PerformClick()
                End Sub)
            Assert.True(File.Exists(Pfad))
            ' More than 1000 bytes shows that pages were written, not just an empty file.
            Assert.True(New FileInfo(Pfad).Length > 1000)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub SecomamImportReadsTheScnFile()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("probe.SCN")
        ' A byte array of 13701 zeros; only the first byte, the 101 pairs and the name below are
        ' filled in.
        Dim Daten(13700) As Byte
        Daten(0) = 1
        For i As Integer = 0 To 100
            ' Pair i holds 8-byte doubles 16 bytes apart: wavelength 400 + i at offset 2 + 16i and
            ' absorbance 0.5 + i / 1000 at 10 + 16i; at 450 nm, i = 50, that is 0.55.
            BitConverter.GetBytes(400.0 + i).CopyTo(Daten, 2 + 16 * i)
            BitConverter.GetBytes(0.5 + i / 1000).CopyTo(Daten, 10 + 16 * i)
        Next
        ' The sample name is padded to 20 characters, which is why the test trims it before
        ' comparing.
        System.Text.Encoding.ASCII.GetBytes("SECOMAM Probe       ").CopyTo(Daten, 13603)
        File.WriteAllBytes(Pfad, Daten)
        Try
            Auf(Sub()
                    Datei(Pfad)
                    f.SECOMAMSCNFileToolStripMenuItem.PerformClick()
                End Sub)
            Dim G As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
            Assert.Equal("SECOMAM Probe", G.SampleName.Trim)
            Assert.Equal(400, G.XPoint(0), 2)
            Assert.Equal(0.55, G.EPoint(Array.IndexOf(G.XPoint, 450.0)), 3)
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>Presses, moves and releases a mouse button on a control, as the user does.</summary>
    Private Shared Sub Maus(ByVal c As Control, ByVal Knopf As MouseButtons, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        ' OnMouseDown, OnMouseMove and OnMouseUp are protected, so they are called through
        ' reflection; the events reach the control's handlers as if the user had used the mouse.
        Dim Ereignis As Func(Of String, Reflection.MethodInfo) = Function(n) GetType(Control).GetMethod(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Down and up carry one click, the move none; with equal start and end points Maus is a
        ' click at one spot.
        Ereignis("OnMouseDown").Invoke(c, {New MouseEventArgs(Knopf, 1, X1, Y1, 0)})
        Ereignis("OnMouseMove").Invoke(c, {New MouseEventArgs(Knopf, 0, X2, Y2, 0)})
        Ereignis("OnMouseUp").Invoke(c, {New MouseEventArgs(Knopf, 1, X2, Y2, 0)})
    End Sub

    ''' <summary>
    ''' Whether Text stands in the band of the axis labels under the plot (its lowest 45 px), drawn as
    ''' the scan window draws its labels (Arial 9 bold in the grid colour on white).
    ''' </summary>
    Private Shared Function Beschriftet(ByVal Bild As Drawing.Bitmap, ByVal Text As String, ByVal Farbe As Drawing.Color) As Boolean
        Using Muster As New Drawing.Bitmap(100, 30), g As Drawing.Graphics = Drawing.Graphics.FromImage(Muster),
              Schrift As New Drawing.Font("Arial", 9, Drawing.FontStyle.Bold), Pinsel As New Drawing.SolidBrush(Farbe)
            ' The text is drawn on white in a 100 x 30 sample, then every non-white pixel is
            ' collected as ink.
            g.Clear(Drawing.Color.White)
            g.DrawString(Text, Schrift, Pinsel, 0, 0)
            Dim Tinte As New List(Of Drawing.Point)
            For x As Integer = 0 To Muster.Width - 1
                For y As Integer = 0 To Muster.Height - 1
                    If Muster.GetPixel(x, y).ToArgb <> Drawing.Color.White.ToArgb Then Tinte.Add(New Drawing.Point(x, y))
                Next
            Next
            ' The ink's bounding box gives the exact size and offset of the drawn text inside the
            ' sample.
            Dim x0 As Integer = Tinte.Min(Function(p) p.X), y0 As Integer = Tinte.Min(Function(p) p.Y)
            Dim w As Integer = Tinte.Max(Function(p) p.X) - x0 + 1, h As Integer = Tinte.Max(Function(p) p.Y) - y0 + 1
            ' The box is slid over the picture only within its lowest 45 pixel rows and never past
            ' its edges; each pixel must match the sample's ARGB exactly, so the text must be
            ' drawn with the same font, colour and background.
            For Y As Integer = Bild.Height - 45 To Bild.Height - h
                For X As Integer = 0 To Bild.Width - w
                    Dim Gleich As Boolean = True
                    For dx As Integer = 0 To w - 1
                        For dy As Integer = 0 To h - 1
                            If Bild.GetPixel(X + dx, Y + dy).ToArgb <> Muster.GetPixel(x0 + dx, y0 + dy).ToArgb Then Gleich = False : Exit For
                        Next
                        If Not Gleich Then Exit For
                    Next
                    ' The first place where every pixel matches is enough.
                    If Gleich Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    ''' <summary>A photometer scan from Von (400) to 600 nm of a sample with peaks at 450 and 540 nm.</summary>
    Private Function ScanMitPeaks(Optional ByVal Von As Double = 400) As frmUVIS.Scan
        Dim f As frmUVIS = Main()
        ' 101 points from 400 to 600 nm, 2 nm apart; the absorbance is 0.1 plus Gaussian peaks of
        ' height 0.8 at 450 nm and 0.5 at 540 nm, written to 4 decimals in invariant format.
        File.WriteAllLines(Path.Combine(Geraeteordner, "peaks.txt"), Enumerable.Range(0, 101).Select(Function(i)
                                                                                                        Dim nm As Double = 400 + 2 * i
                                                                                                        ' At 450 nm: 0.1 + 0.8 + 0.5 x exp(-81), about 0.9,
                                                                                                        ' the higher of the two peaks.
                                                                                                        Dim A As Double = 0.1 + 0.8 * Math.Exp(-((nm - 450) / 8) ^ 2) + 0.5 * Math.Exp(-((nm - 540) / 10) ^ 2)
                                                                                                        Return nm.ToString(Globalization.CultureInfo.InvariantCulture) & ";" & A.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)
                                                                                                    End Function).ToArray)
        Probe("cell=0", "absorbance=0")
        Dim Ende As ManualResetEvent = Nutzer("spectrum=peaks.txt")
        Try
            Auf(Sub()
                    ' Von moves only the start of the scan; the end stays at 600 nm.
                    f._Scan_Settings.Start_Value_X = Von
                    f._Scan_Settings.End_Value_X = 600
                    f.mnScannen.PerformClick()
                End Sub)
        Finally
            Ende.Set()
        End Try
        Return Auf(Function() f._Scans(f._Scan_Values.PresentScan))
    End Function

    <Fact>
    Public Sub NewZeroAndNewScanMeasureTheNextSample()
        Dim f As frmUVIS = Main()
        Probe("cell=0", "absorbance=0")
        Dim Ende As ManualResetEvent = Nutzer("absorbance=0.7")
        Dim Log As String = Path.Combine(Geraeteordner, "devices.log")
        ' Only the log lines written after this count are looked at, so commands of earlier tests
        ' are ignored.
        Dim Vorher As Integer = File.ReadAllLines(Log).Length
        Try
            Auf(Sub()
                    f._Scan_Settings.Start_Value_X = 500
                    f._Scan_Settings.End_Value_X = 520
                    ' Scan, new zero and new scan run one after the other in a single block,
                    ' answered in turn by Nutzer.
                    f.mnScannen.PerformClick()
                    f.mnNeuNull.PerformClick()
                    f.mnNeuScannen.PerformClick()
                End Sub)
        Finally
            Ende.Set()
        End Try
        Try
            Assert.Equal(2, Auf(Function() f.Get_Scans_Length))
            Dim S As frmUVIS.Scan = Auf(Function() f._Scans(1))
            ' The second scan reads the sample Nutzer put in, 0.7 at 510 nm.
            Assert.Equal(0.7, S.EPoint(Array.IndexOf(S.XPoint, 510.0)), 2)
            ' The first scan and the new zero each scan the blank, the two sample scans the sample.
            Dim Befehle As String() = File.ReadAllLines(Log).Skip(Vorher).Where(Function(z) z.Contains("photometer < ")).ToArray
            Assert.Equal(2, Befehle.Count(Function(z) z.Contains("z;500;520")))
            Assert.Equal(2, Befehle.Count(Function(z) z.Contains("s;a")))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub AnalysisFindsThePeaksAndTheReportShowsThem()
        Dim f As frmUVIS = Main()
        ScanMitPeaks()
        Try
            Dim S As frmUVIS.Scan = Auf(Function()
                                            ' The analysis runs first so that the report opened
                                            ' next has peaks to list.
                                            f._Scan_Fenster.cmdAnalyse.PerformClick()
                                            f.mnBerichtOeffnen.PerformClick()
                                            Return f._Scans(f._Scan_Values.PresentScan)
                                        End Function)
            Assert.Equal(2, S.PeakCount)
            ' The Gaussian peaks lie at 450 and 540 nm, so the analysis must find exactly those
            ' two maxima.
            Assert.Equal(450, S.Peaks(0).MaximumXValue, 0)
            Assert.Equal(540, S.Peaks(1).MaximumXValue, 0)
            Dim Bericht As String = Auf(Function() Application.OpenForms.OfType(Of frmBericht).Single.txtBericht.Text)
            Assert.Contains("Peak 1, 450.0 nm", Bericht)
            Auf(Sub() Application.OpenForms.OfType(Of frmBericht).Single.Close())
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub DraggingZoomsAndZoomOutRestores()
        Dim f As frmUVIS = Main()
        Simuliert()
        Try
            Auf(Sub()
                    Dim Vorher As Drawing.Image = f._Scan_Fenster.PictureBox1.Image
                    ' Dragging from (100, 100) to (300, 250) on the picture zooms into that
                    ' region.
                    Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 100, 100, 300, 250)
                    ' The redraw releases the picture shown before (a released bitmap has no size).
                    Assert.ThrowsAny(Of ArgumentException)(Function() Vorher.Width)
                    Assert.Equal(1, f._Scan_Settings.Zoom_Level)
                    ' The zoomed end lies below 400 nm, the last point of the simulated scan.
                    Assert.True(f._Scan_Settings.End_Zoom_Value_X < 400)
                    ' The first X label (zoom level 1: one decimal) is the zoom start.
                    Dim Start As String = Math.Round(f._Scan_Settings.Start_Zoom_Value_X, 1).ToString(Globalization.CultureInfo.InvariantCulture)
                    ' A copy of the current picture is searched, drawn in the grid colour.
                    Assert.True(Beschriftet(New Drawing.Bitmap(f._Scan_Fenster.PictureBox1.Image), Start, f._Draw_Settings.Grid_Color), "no X label " & Start)
                    f._Scan_Fenster.cmdAusZoomen.PerformClick()
                    Assert.Equal(0, f._Scan_Settings.Zoom_Level)
                End Sub)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub LabelModePutsTheTextOfTheLabelDialogOnTheScan()
        Dim f As frmUVIS = Main()
        Simuliert()
        Try
            Dim S As frmUVIS.Scan = Auf(Function()
                                            ' Label mode is switched on before the click, and the
                                            ' answer to frmScanLabel is registered before the left
                                            ' click that opens it.
                                            f._Scan_Fenster.cmdLabel.PerformClick()
                                            Beantworte(Of frmScanLabel)(Sub(d)
                                                                            d.txtBeschriftung.Text = "Marke"
                                                                            d.cmdOK.PerformClick()
                                                                        End Sub)
                                            Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 200, 150, 200, 150)
                                            Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Right, 200, 150, 200, 150)
                                            ' The second click on cmdLabel ends label mode; the
                                            ' label is read from scan 0, the only scan.
                                            f._Scan_Fenster.cmdLabel.PerformClick()
                                            Return f._Scans(0)
                                        End Function)
            Assert.Contains("Marke", S.Labels.Select(Function(l) l.Text))
            Auf(Sub() f.mnDeleteAllLabels.PerformClick())
            Assert.DoesNotContain("Marke", Auf(Function() f._Scans(0).Labels.Select(Function(l) l.Text).ToArray))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub DerivativeOfTheSimulatedLineIsItsSlope()
        Dim f As frmUVIS = Main()
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            Dim A As frmUVIS.Scan = Auf(Function()
                                            f.mnAbleitung.PerformClick()
                                            Return f._Scans(f._Scan_Values.PresentScan)
                                        End Function)
            ' Slope of the whole line between its first and last point, over the 40 nm from 360 to
            ' 400.
            Dim Steigung As Double = (S.EPoint(400) - S.EPoint(0)) / (S.XPoint(400) - S.XPoint(0))
            Assert.Equal(2, Auf(Function() f.Get_Scans_Length))
            Assert.Equal(1, A.Derivation)
            ' A straight line has the same derivative everywhere, so the mean of the derivative
            ' equals its slope; the derivative is added as a second scan.
            Assert.Equal(Steigung, A.EPoint.Average, 3)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub RatioDividesThePresentScanByThePreviousOne()
        Dim f As frmUVIS = Main()
        Dim S As frmUVIS.Scan = ScanMitPeaks()
        Try
            Dim V As frmUVIS.Scan = Auf(Function()
                                            f.mnAbleitung.PerformClick()
                                            ' The derivative becomes the present scan, and
                                            ' division divides it by the scan before it, the peaks
                                            ' scan.
                                            f.mnScanDivision.PerformClick()
                                            Return f._Scans(f._Scan_Values.PresentScan)
                                        End Function)
            Dim D As frmUVIS.Scan = Auf(Function() f._Scans(1))
            Dim i As Integer = Array.IndexOf(V.XPoint, 430.0)
            Assert.Equal(3, Auf(Function() f.Get_Scans_Length))
            ' At 430 nm, a point of both scans, the quotient of derivative and peaks scan rounded
            ' to 3 decimals must be the ratio's value; a third scan holds it.
            Assert.Equal(Math.Round(D.EPoint(i) / S.EPoint(i), 3), V.EPoint(i), 3)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub PeakComparisonScalesEachScanAtThePickedWavelength()
        Dim f As frmUVIS = Main()
        ScanMitPeaks()
        ' The same sample from 420 nm: at the picked wavelength (about 445 nm) both scans agree.
        ScanMitPeaks(420)
        Try
            Auf(Sub()
                    f._Scan_Fenster.cmdVergleich.PerformClick()
                    ' In comparison mode the click at (200, 150) picks the wavelength at which the
                    ' scans are scaled.
                    Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 200, 150, 200, 150)
                End Sub)
            ' Both scans are the same sample, so scaling scan 0 to match takes a factor of 1.
            Assert.Equal(1, Auf(Function() f._Scans(0).ScalingFactor), 2)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub DeletePresentScanLeavesTheOtherOne()
        Dim f As frmUVIS = Main()
        Simuliert()
        Simuliert()
        Try
            ' Deleting the present scan, the second one, only flags it as deleted, and the first
            ' becomes present.
            Auf(Sub() f.mnPrScanLoeschen.PerformClick())
            Assert.True(Auf(Function() f._Scans(1).IsDeleted))
            Assert.Equal(0, Auf(Function() f._Scan_Values.PresentScan))
            Auf(Sub() f.mnDeletePresentLine.PerformClick())
            ' Deleting the present line clears the zero line of scan 0 as well.
            Assert.False(Auf(Function() f._Scans(0).Null_Is_Calculated))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAllScansAsksAndClosesTheScanWindow()
        Dim f As frmUVIS = Main()
        Simuliert()
        Dim Texte As New List(Of String)
        Dim m As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            ' Through the menu a question is asked, which the Meldungen timer answers and records.
            Auf(Sub() f.mnAlleScansLoeschen.PerformClick())
        Finally
            Auf(Sub() m.Stop())
            Aufraeumen()
        End Try
        Assert.NotEmpty(Texte)
        Assert.Equal(0, Auf(Function() f.Get_Scans_Length))
        Assert.True(Auf(Function() f._Scan_Fenster Is Nothing OrElse f._Scan_Fenster.IsDisposed))
    End Sub

    <Fact>
    Public Sub SaveGraphicWritesThePictureOfTheScanWindow()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("scan.png")
        Simuliert()
        Try
            Auf(Sub()
                    f._Scan_Fenster.Activate()
                    Datei(Pfad)
                    f.mnSaveGraphic.PerformClick()
                End Sub)
            ' The image is opened in a Using block so the file is released before the folder is
            ' used again.
            Using Bild As Drawing.Image = Drawing.Image.FromFile(Pfad)
                ' The saved picture has the width of the scan window's picture box.
                Assert.Equal(Auf(Function() f._Scan_Fenster.PictureBox1.Width), Bild.Width)
            End Using
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ScanSettingsSetTheScanRange()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String)
        Auf(Sub() f.mnScanEinstellungen2.PerformClick())
        Auf(Sub()
                Dim d As frmScanEinstellungen = Application.OpenForms.OfType(Of frmScanEinstellungen).Single
                d.txtStartX.Text = "420"
                d.txtEndX.Text = "580"
                ' The timer answers the one message shown on OK and is stopped right after.
                Dim m As System.Windows.Forms.Timer = Meldungen(Texte)
                d.cmdOK.PerformClick()
                m.Stop()
                ' The dialog stays open after OK and is closed by hand, so no settings window may
                ' remain.
                d.Close()
            End Sub)
        Assert.Single(Texte)
        Assert.Equal(420.0, Auf(Function() f._Scan_Settings.Start_Value_X))
        Assert.Equal(580.0, Auf(Function() f._Scan_Settings.End_Value_X))
        Assert.Empty(Auf(Function() Application.OpenForms.OfType(Of frmScanEinstellungen).ToArray))
    End Sub

    <Fact>
    Public Sub BioScanReadsEachAbsorbanceAtItsWavelength()
        Dim f As frmUVIS = Main()
        ' Five points: A260 = 1, A280 = 0.55, A230 = 0.4 and A320 = 0.05, which the bio scan has
        ' to read at exactly these wavelengths.
        File.WriteAllLines(Path.Combine(Geraeteordner, "bio.txt"), {"220;0.3", "230;0.4", "260;1", "280;0.55", "320;0.05"})
        Probe("cell=0", "absorbance=0")
        Dim Ende As ManualResetEvent = Nutzer("spectrum=bio.txt")
        Try
            Auf(Sub()
                    f._Scan_Settings.Start_Value_X = 220
                    f._Scan_Settings.End_Value_X = 330
                    f.mnScannen.PerformClick()
                End Sub)
        Finally
            Ende.Set()
        End Try
        Try
            ' A260, A280, A(230), A320 of the scan's row
            Dim Werte As Double() = Auf(Function()
                                            f.mnBioScan.PerformClick()
                                            Dim Zeile As DataGridViewRow = Application.OpenForms.OfType(Of frmBioScan).Single.Grid1.Rows(0)
                                            ' Cells 6, 7, 12 and 13 of the first row hold A260,
                                            ' A280, A230 and A320 in that order.
                                            Return {6, 7, 12, 13}.Select(Function(i) CDbl(Zeile.Cells(i).Value)).ToArray
                                        End Function)
            Assert.Equal({1, 0.55, 0.4, 0.05}, Werte.Select(Function(w) Math.Round(w, 2)).ToArray)
        Finally
            Auf(Sub() Application.OpenForms.OfType(Of frmBioScan).ToList.ForEach(Sub(o) o.Close()))
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub AndiSaveOfTheSecondScanGivesBackItsOwnNameAndValues()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("zweiter.cdf")
        Simuliert()
        Try
            Dim A As frmUVIS.Scan = Auf(Function()
                                            ' The derivative becomes the present scan, so the ANDI
                                            ' save writes it and not the simulated scan.
                                            f.mnAbleitung.PerformClick()
                                            Datei(Pfad)
                                            Experiment()
                                            f.mnSaveANDI.PerformClick()
                                            Return f._Scans(1)
                                        End Function)
            Assert.True(File.Exists(Pfad))
            Aufraeumen()
            Auf(Sub()
                    Datei(Pfad)
                    f.mnImportANDI.PerformClick()
                End Sub)
            Dim G As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
            ' The imported name and values match the derivative, scan 1, not those of the first
            ' scan.
            Assert.Equal(A.SampleName, G.SampleName.Trim)
            Assert.Equal(A.EPoint(10), G.EPoint(10), 3)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub OpenWindowRestoresTheMinimisedScanWindowToItsSizeAndPlace()
        Dim f As frmUVIS = Main()
        Simuliert()
        Try
            Dim Groesse As Drawing.Size = Auf(Function() f._Scan_Fenster.Size)
            ' The window is only minimised, not closed, before mnFensterÖffnen.
            Auf(Sub() f._Scan_Fenster.WindowState = FormWindowState.Minimized)
            Auf(Sub() f.mnFensterÖffnen.PerformClick())
            Assert.Equal(FormWindowState.Normal, Auf(Function() f._Scan_Fenster.WindowState))
            Assert.Equal(Groesse, Auf(Function() f._Scan_Fenster.Size))
            ' Opening restores the window to its former size, placed at (0, 0).
            Assert.Equal(New Drawing.Point(0, 0), Auf(Function() f._Scan_Fenster.Location))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ResolutionEnhancementIsNamedAfterItsSourceScan()
        Dim f As frmUVIS = Main()
        Simuliert()
        Try
            ' The derivative of scan 1 is scan 2, whose enhancement is scan 3.
            Dim S As frmUVIS.Scan = Auf(Function()
                                            f.mnAbleitung.PerformClick()
                                            f.mnResolutionEnhancement.PerformClick()
                                            Return f._Scans(f._Scan_Values.PresentScan)
                                        End Function)
            Assert.Equal(3, Auf(Function() f.Get_Scans_Length))
            ' Scan numbers in names start at 1: the derivative is Scan(2), the source of the
            ' enhancement.
            Assert.Equal("Resolution Enhancement Scan(2)", S.SampleName)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ResolutionFactorRecomputesTheEnhancementFromItsSourceScan()
        Dim f As frmUVIS = Main()
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            ' Scan 1 is enhanced (factor 2) while its derivative is the scan just before the enhancement.
            Dim Vorher As Double() = Auf(Function()
                                             f.mnAbleitung.PerformClick()
                                             ' Selecting list entry 0 makes the simulated scan the
                                             ' source of the enhancement, which becomes scan 2.
                                             f._Scan_Fenster.lstScan.SelectedIndex = 0
                                             f.mnResolutionEnhancement.PerformClick()
                                             ' The values are cloned, so a recompute that writes
                                             ' into the same array cannot change the copy kept
                                             ' here.
                                             Return CType(f._Scans(2).EPoint.Clone, Double())
                                         End Function)
            Dim Nachher As Double() = Auf(Function()
                                              f._Scan_Fenster.trcResolutionFactor.Value = 3
                                              ' Setting Value raises no Scroll event, so the
                                              ' protected OnScroll is called through reflection to
                                              ' make the window recompute.
                                              GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f._Scan_Fenster.trcResolutionFactor, {EventArgs.Empty})
                                              Return f._Scans(2).EPoint
                                          End Function)
            ' Source minus 3 times the data that factor 2 took off.
            For Each i As Integer In {0, 100, 300}
                ' The change grows with the factor: if factor 2 moved a point by -0.02 from the
                ' source, factor 3 moves it by 3 / 2 x -0.02 = -0.03.
                Assert.Equal(S.EPoint(i) + 1.5 * (Vorher(i) - S.EPoint(i)), Nachher(i), 2)
            Next
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ReopenedScanWindowSelectsThePresentScanAfterAnEarlierOneIsDeleted()
        Dim f As frmUVIS = Main()
        Simuliert()
        Simuliert()
        Simuliert()
        Try
            ' Scan 1 is deleted, scan 2 picked; the window is closed (keeping the scans) and opened again.
            Dim Gewaehlt As String = Auf(Function()
                                             ' Scan 1 is deleted, and entry 0 of the list, which
                                             ' now shows another scan, is picked.
                                             f._Scan_Fenster.lstScan.SelectedIndex = 0
                                             f.mnPrScanLoeschen.PerformClick()
                                             f._Scan_Fenster.lstScan.SelectedIndex = 0
                                             ' The question on closing the window is answered No,
                                             ' which keeps the scans.
                                             Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick(), "MessageBoxForm")
                                             f._Scan_Fenster.Close()
                                             f.mnFensterÖffnen.PerformClick()
                                             ' After reopening, the list must select the present
                                             ' scan, Scan 2.
                                             Return f._Scan_Fenster.lstScan.SelectedItem.ToString
                                         End Function)
            Assert.Equal("Scan 2", Gewaehlt)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub CancelledScanSampleListIsNoLongerRunning()
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        Dim Ende As ManualResetEvent = Nutzer(Spektrum())
        Try
            Auf(Sub()
                    ' Two list rows with dilution 1 and no comment; the question whether to use
                    ' the list is answered Yes.
                    f.Batch_List.Tables(0).Rows.Add(Nothing, "Erste", 1, "", False, 0, 0, "")
                    f.Batch_List.Tables(0).Rows.Add(Nothing, "Zweite", 1, "", False, 0, 0, "")
                    f._Scan_Settings.Start_Value_X = 400
                    f._Scan_Settings.End_Value_X = 600
                    ' The list is used; at the request for the second sample the user cancels.
                    Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(), "MessageBoxForm")
                    Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
                    AddHandler t.Tick, Sub()
                                           ' The timer waits until the message window asks for the
                                           ' sample named Zweite, then clicks its Button1.
                                           If Not f._MNMessage.Visible OrElse Not f._MNMessage.txtLabel.Text.Contains("Zweite") Then Return
                                           t.Stop()
                                           f._MNMessage.Button1.PerformClick()
                                       End Sub
                    t.Start()
                    f.mnScannen.PerformClick()
                End Sub)
            ' After cancelling, the program must no longer report a running scan sample list.
            Assert.False(Auf(Function() f._Software.ScanSampleListIsRunning))
        Finally
            Ende.Set()
            Auf(Sub()
                    ' The list is cleared and UseList reset in Finally, so later scans do not run
                    ' through the list.
                    f.Batch_List.Tables(0).Rows.Clear()
                    f._tData.UseList = False
                End Sub)
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub SaveOverAFileWithABackupLeftFromAnEarlierSaveWritesTheScans()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("wieder.nc")
        File.WriteAllText(Pfad, "old")
        ' A leftover backup with the .old suffix already exists beside the file that is saved
        ' over.
        File.WriteAllText(Pfad & ".old", "older")
        Simuliert()
        Try
            Auf(Sub()
                    Datei(Pfad)
                    Experiment()
                    f.mnCDFspeichernAls.PerformClick()
                End Sub)
            ' The saved file is valid netCDF with the scan variables, despite the old file and its
            ' backup.
            Assert.Contains("number_of_scans", NcDump(Pfad))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub AnalysisWithABaselineGivesTheUnsmoothedPeakItsOwnHalfWidths()
        Dim f As frmUVIS = Main()
        Probe("cell=0", "absorbance=0")
        ' A peak at 500 nm whose sides fall to 0.52 at 498 and 502 nm and then drop to 0.1 at once.
        File.WriteAllLines(Path.Combine(Geraeteordner, "schmal.txt"), {"400;0.1", "497.95;0.1", "498;0.52", "500;0.9", "502;0.52", "502.05;0.1", "600;0.1"})
        Dim Ende As ManualResetEvent = Nutzer("spectrum=schmal.txt")
        Try
            Auf(Sub()
                    f._Scan_Settings.Start_Value_X = 400
                    f._Scan_Settings.End_Value_X = 600
                    f.mnScannen.PerformClick()
                End Sub)
        Finally
            Ende.Set()
        End Try
        Try
            ' A flat baseline at 0.1 under the unsmoothed scan: half height 0.5, first crossed at 497.9 and 502.1 nm.
            Dim S As frmUVIS.Scan = Auf(Function()
                                            ' The zero line is set by hand to a flat 0.1 between
                                            ' 400 and 600 nm, and CalculateZeroValues works it
                                            ' into the scan before the analysis.
                                            With f._Scans(f._Scan_Values.PresentScan)
                                                .ZeroLinePoints.X = {400.0, 600.0}
                                                .ZeroLinePoints.Y = {0.1, 0.1}
                                                .Null_Is_Calculated = True
                                            End With
                                            f.CalculateZeroValues()
                                            f._Scan_Fenster.cmdAnalyse.PerformClick()
                                            Return f._Scans(f._Scan_Values.PresentScan)
                                        End Function)
            Assert.Equal(500, S.Peaks(0).MaximumXValue, 0)
            ' The half-width is 502.1 - 497.9 = 4.2 nm.
            Assert.Equal(4.2, S.Peaks(0).Width, 1)
            ' Both sides cross at the same distance from 500 nm, 2.1 nm, so the asymmetry is 1.
            Assert.Equal(1, S.Peaks(0).Asymetry, 2)
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub SaveOfAScanWithAnIntegralButNoLabelsDefinesTheIntegral()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("integral.nc")
        Simuliert()
        Try
            Auf(Sub()
                    f._Scan_Fenster.cmdPeakAnalyse.PerformClick()
                    ' In peak-analysis mode the drag from x 150 to 300 defines one integral on
                    ' scan 0.
                    Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 150, 150, 300, 150)
                    Assert.Equal(1, f._Scans(0).IntegralCount)
                    ' Deleting the present labels leaves the integral itself; the saved header
                    ' must still define integral_0_left_0.
                    f.mnDeletePresentLabels.PerformClick()
                    Datei(Pfad)
                    Experiment()
                    f.mnCDFspeichernAls.PerformClick()
                End Sub)
            Assert.Contains("integral_0_left_0", NcDump(Pfad))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ScanSampleListSavesEachSampleWithItsOwnComment()
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        Dim Ende As ManualResetEvent = Nutzer(Spektrum())
        Try
            Auf(Sub()
                    ' The comments rot and blau go into column 3 of the two list rows.
                    f.Batch_List.Tables(0).Rows.Add(Nothing, "Erste", 1, "rot", False, 0, 0, "")
                    f.Batch_List.Tables(0).Rows.Add(Nothing, "Zweite", 1, "blau", False, 0, 0, "")
                    f._Scan_Settings.Start_Value_X = 400
                    f._Scan_Settings.End_Value_X = 600
                    Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(), "MessageBoxForm")
                    f.mnScannen.PerformClick()
                End Sub)
            Dim n As Integer = Auf(Function() f.Get_Scans_Length)
            ' The last two scans are the two list samples, each with its row's comment, in list
            ' order.
            Assert.Equal("rot", Auf(Function() f._Scans(n - 2).SampleComments))
            Assert.Equal("blau", Auf(Function() f._Scans(n - 1).SampleComments))
        Finally
            Ende.Set()
            Auf(Sub()
                    f.Batch_List.Tables(0).Rows.Clear()
                    f._tData.UseList = False
                End Sub)
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub BaselineAfterDeletingALabelLeavesTheOtherLabelsAsTheyAre()
        Dim f As frmUVIS = Main()
        Simuliert()
        ' A mode of the scan window leaves its other buttons off until the window is opened again.
        Dim Wieder As Action = Sub()
                                   ' Closing is answered No to keep the scans, and reopening the
                                   ' window enables its buttons again.
                                   Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick(), "MessageBoxForm")
                                   f._Scan_Fenster.Close()
                                   f.mnFensterÖffnen.PerformClick()
                               End Sub
        ' In label mode: a new label Text at (X, Y), or with no Text the label there deleted.
        Dim Beschriften As Action(Of String, Integer, Integer) = Sub(Text, X, Y)
                                                                     f._Scan_Fenster.cmdLabel.PerformClick()
                                                                     Beantworte(Of frmScanLabel)(Sub(d)
                                                                                                     d.txtBeschriftung.Text = Text
                                                                                                     ' An empty Text answers frmScanLabel with cmdDelete,
                                                                                                     ' and the dialog is reached by a double click at the
                                                                                                     ' label's place instead of a right click.
                                                                                                     If Text = String.Empty Then d.cmdDelete.PerformClick() Else d.cmdOK.PerformClick()
                                                                                                 End Sub)
                                                                     Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, X, Y, X, Y)
                                                                     If Text = String.Empty Then
                                                                         GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f._Scan_Fenster.PictureBox1, {EventArgs.Empty})
                                                                     Else
                                                                         Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Right, X, Y, X, Y)
                                                                     End If
                                                                     f._Scan_Fenster.cmdLabel.PerformClick()
                                                                     Wieder()
                                                                 End Sub
        ' A baseline drawn under the scan recalculates the integrals into their labels.
        Dim Grundlinie As Func(Of String()) = Function()
                                                  ' Two clicks at (60, 250) and (350, 250) in
                                                  ' zero-line mode draw the baseline, then its labels
                                                  ' are read.
                                                  f._Scan_Fenster.cmdNullLinie.PerformClick()
                                                  Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 60, 250, 60, 250)
                                                  Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 350, 250, 350, 250)
                                                  f._Scan_Fenster.cmdNullLinie.PerformClick()
                                                  Wieder()
                                                  Return f._Scans(0).Labels.Select(Function(l) l.Text).ToArray
                                              End Function
        Try
            ' A label, an integral with its label at (150, 150) and a second label; the first is deleted.
            Dim Texte() As String = Auf(Function()
                                            ' The first label, then an integral with its label at
                                            ' (150, 150), then a second label; the first label is
                                            ' deleted before the baseline is drawn.
                                            Beschriften("Erste", 100, 60)
                                            f._Scan_Fenster.cmdPeakAnalyse.PerformClick()
                                            Maus(f._Scan_Fenster.PictureBox1, MouseButtons.Left, 150, 150, 300, 150)
                                            Wieder()
                                            Beschriften("Zweite", 100, 110)
                                            Beschriften(String.Empty, 100, 60)
                                            Return Grundlinie()
                                        End Function)
            ' Two labels remain after the baseline: Zweite and the integral's label.
            Assert.Equal(2, Texte.Length)
            Assert.Contains("Zweite", Texte)
            ' Then the integral's own label is deleted.
            Texte = Auf(Function()
                            ' Deleting the integral's label as well leaves only Zweite.
                            Beschriften(String.Empty, 150, 150)
                            Return Grundlinie()
                        End Function)
            Assert.Equal({"Zweite"}, Texte)
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>The texts of the cells of each row of the sheet Blatt of the spreadsheet file Pfad.</summary>
    Private Shared Function Tabelle(ByVal Pfad As String, ByVal Blatt As String) As List(Of String())
        Dim Mappe As New Xml.XmlDocument
        Mappe.Load(Pfad)
        Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
        ' Single fails unless the sheet exists exactly once; each row becomes the texts of its
        ' Data elements, so a cell without Data does not appear and indices count filled cells
        ' only.
        Return Mappe.GetElementsByTagName("Worksheet", SS).Cast(Of Xml.XmlElement).Single(Function(w) w.GetAttribute("Name", SS) = Blatt) _
            .GetElementsByTagName("Row", SS).Cast(Of Xml.XmlElement).Select(Function(z) z.GetElementsByTagName("Data", SS).Cast(Of Xml.XmlElement).Select(Function(c) c.InnerText).ToArray).ToList
    End Function

    <Fact>
    Public Sub ExcelExportOfAllScansGivesEachScanItsOwnDataUpToItsLastPoint()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("alle.xls")
        Simuliert()
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            Auf(Sub()
                    ' SelectedIndex goes to -1 first, so that choosing 3 afterwards is a change of
                    ' the selection and starts the export.
                    f._Scan_Settings.Export_All_Scans = True
                    f.tstlstScanExport2.SelectedIndex = -1
                    Datei(Pfad)
                    Beantworte(Of frmExperiment)(Sub(d)
                                                     d.txtTitle.Text = "Title A"
                                                     ' Title A belongs to the first scan; after entry 1
                                                     ' is chosen, the title, sample name and experiment
                                                     ' title are given for the second scan.
                                                     d.lstEScan.SelectedIndex = 1
                                                     d.txtTitle.Text = "Title B"
                                                     d.txtSampleName.Text = "Sample B"
                                                     d.txtExperimentTitle.Text = "Series"
                                                     d.cmdOK.PerformClick()
                                                 End Sub)
                    f.tstlstScanExport2.SelectedIndex = 3
                End Sub)
            Dim Kopf As List(Of String()) = Tabelle(Pfad, "Scan_Information")
            Assert.Equal("Series", Kopf(1)(0))
            Assert.Equal({"Title : ", "Title A", "Title B"}, Kopf.Single(Function(z) z(0) = "Title : "))
            ' The first scan keeps its own sample name, Simulation, and the second gets Sample B.
            Assert.Equal({"Sample name : ", "Simulation", "Sample B"}, Kopf.Single(Function(z) z(0) = "Sample name : "))
            ' The last row of the absorbance table is 400 nm, the last point of both scans.
            Dim Letzte As String() = Tabelle(Pfad, "Scan_Data_Abs").Last
            ' The last row of the absorbance sheet is 400 nm, where its fourth cell holds the
            ' second scan's value rounded to 3 decimals.
            Assert.Equal(Math.Round(S.EPoint(400), 3), Double.Parse(Letzte(3), Globalization.CultureInfo.InvariantCulture), 3)
        Finally
            Auf(Sub() f._Scan_Settings.Export_All_Scans = False)
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportOfAllScansPutsALaterStartingScanAtItsOwnWavelengths()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = NeueDatei("bereiche.xls")
        Probe("cell=0", "absorbance=0")
        Dim Ende As ManualResetEvent = Nutzer(Spektrum())
        Try
            Auf(Sub()
                    ' The measured scan runs from 400 to 420 nm, the simulated one from 360 to
                    ' 400, so together they cover 360 to 420 nm.
                    f._Scan_Settings.Start_Value_X = 400
                    f._Scan_Settings.End_Value_X = 420
                    f.mnScannen.PerformClick()
                End Sub)
        Finally
            Ende.Set()
        End Try
        Dim S As frmUVIS.Scan = Simuliert()
        Try
            Auf(Sub()
                    f._Scan_Settings.Export_All_Scans = True
                    f.tstlstScanExport2.SelectedIndex = -1
                    Datei(Pfad)
                    Experiment()
                    f.tstlstScanExport2.SelectedIndex = 3
                End Sub)
            ' The table runs from 360 nm (simulated scan) to 420 nm (measured scan) in 1 nm rows.
            Dim Zeilen As List(Of String()) = Tabelle(Pfad, "Scan_Data_Abs")
            ' At 400 nm: row 401, the measured 0.2 of the spectrum file and the simulated scan's
            ' last value.
            Assert.Equal({"401", "400", "0.2", Math.Round(S.EPoint(400), 3).ToString(Globalization.CultureInfo.InvariantCulture)}, Zeilen.Single(Function(z) z(1) = "400"))
            ' At 420 nm the row number is (420 - 360) / 0.1 + 1 = 601, the measured value is 0.2 +
            ' 0.6 x 20 / 100 = 0.32, and the simulated scan, which ends at 400 nm, gives 0.
            Assert.Equal({"601", "420", "0.32", "0"}, Zeilen.Single(Function(z) z(1) = "420"))
        Finally
            Auf(Sub() f._Scan_Settings.Export_All_Scans = False)
            Aufraeumen()
        End Try
    End Sub

End Class
