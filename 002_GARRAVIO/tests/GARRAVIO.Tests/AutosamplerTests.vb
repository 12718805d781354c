' The autosampler (Measure > Probenwechsler, frmProbenwechsler, result window mode 12) on the
' stand-in autosampler AS 53 (COM4) and photometer (COM3), and the multi-wavelength measurement
' (Measure > Multiwellenlänge, frmMultiWL, mode 4) with the message window frmMNMessage.
<Collection("Programm")>
Public Class AutosamplerTests

    ''' <summary>
    ''' Positions 2 and 3 are measured against the zero at position 1. The tray holds 0, 0.5 and
    ''' 1.0, so with the zero at 0 and F1 = 1 each result equals its absorbance. The test then
    ''' checks the autosampler commands, the result rows, the text export and the copied protocol.
    ''' </summary>
    <Fact>
    Public Sub StandardRunMeasuresEachPositionAgainstTheZeroWithProtocolAndTextExport()
        Dim f As frmUVIS = Verbunden()
        ' Each argument is one tray line, "position;absorbance": position 1 holds the zero (0),
        ' position 2 holds 0.5 and position 3 holds 1.0.
        Tray("1;0", "2;0.5", "3;1.0")
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            ' Found on the COM4 link of the working folder, which Mono's port list does not name.
            Assert.Equal("Autosampler AS 53 1.00 : COM4", Auf(Function() w.lblStatus.Text))
            Auf(Sub()
                    Einrichten(f, w, 2, 3)
                    If w.lstMethode.DropDownStyle = ComboBoxStyle.DropDown Then w.lstMethode.Text = "Test"
                    w.lstWellenlänge.Text = "546"
                End Sub)
            ' Opening the window already logged commands while it looked for the autosampler, so
            ' Skip(Vorher) leaves only the commands of the run.
            Dim Vorher As Integer = Befehle().Length
            Starten(f, w)
            ' Zero from position 1, then positions 2 and 3; the typed method's F1 = 1 gives the absorbance.
            Assert.Equal({"GP;1", "PP", "TA;480", "PE", "PA", "TA;0", "GP;2", "PP", "TA;480", "PE", "PA", "TA;0",
                          "GP;3", "PP", "TA;480", "PE", "PA", "TA;0", "SR", "TA;480"}, Befehle().Skip(Vorher).ToArray)
            ' Column 5 holds the position and column 6 the result; 1.0 from the tray appears as
            ' "1".
            Assert.Equal({"2", "3"}, Spalte(5))
            Assert.Equal({"0.5", "1"}, Spalte(6))
            Dim Name As String = Path.Combine(Application.StartupPath, "exports", "autosampler.txt")
            ' The old export is deleted first, so ReadAllLines can only read the file this click
            ' writes.
            If File.Exists(Name) Then File.Delete(Name)
            Auf(Sub()
                    ' Datei is set up before the click because the save dialog that cmdText opens
                    ' is modal and must be answered while it is shown.
                    Datei(Name)
                    w.cmdText.PerformClick()
                End Sub)
            Dim Zeilen As String() = File.ReadAllLines(Name)
            Assert.Equal("Index;Method;Pos;Name;WL;Standard;Date;Time;Dilution;Unit;Operator;SN;Abs;Result", Zeilen(0))
            ' Fields 2 to 4 of each data line are Pos, Name and WL by the header:
            ' "...;2;S2;546;..." gives "2;S2;546".
            Assert.Equal({"2;S2;546", "3;S3;546"}, Zeilen.Skip(1).Select(Function(z) String.Join(";", z.Split(";"c).Skip(2).Take(3))).ToArray)
            ' Fields from index 12 on are Abs and Result, which are equal here because F1 = 1.
            Assert.Equal({"0.5;0.5", "1;1"}, Zeilen.Skip(1).Select(Function(z) String.Join(";", z.Split(";"c).Skip(12))).ToArray)
            ' The protocol (copied): position, name, absorbance, result, standard check.
            Auf(Sub() w.cmdCopy.PerformClick())
            ' Only the tail with the sample rows is compared. The empty last field of each row is
            ' the standard check, which plain samples leave blank.
            Assert.EndsWith("2 ;  S2 ;  0.5 ;  0.5 ;  " & vbCrLf & "3 ;  S3 ;  1 ;  1 ;  " & vbCrLf, Auf(Function() Clipboard.GetText()))
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>A standard in the sample list: its check outcome is the result's remark.</summary>
    <Fact>
    Public Sub StandardPositionShowsItsCheckInTheRemark()
        Dim f As frmUVIS = Verbunden()
        Tray("1;0", "2;0.5")
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    Einrichten(f, w, 2, 2)
                    Dim r As DataRow = f.Batch_List.Tables(0).Rows(0)
                    ' Columns 4 to 6 of the only row are set to 1, 0.5 and 0.1, which makes
                    ' position 2 a standard with the value 0.5. Its vial reads exactly 0.5, so the
                    ' check passes.
                    r(4) = 1 : r(5) = 0.5 : r(6) = 0.1
                    If w.lstMethode.DropDownStyle = ComboBoxStyle.DropDown Then w.lstMethode.Text = "Test"
                    w.lstWellenlänge.Text = "546"
                End Sub)
            Starten(f, w)
            ' The remark is trimmed before comparing because the cell text may carry spaces around
            ' "Std.OK".
            Assert.Equal({"Std.OK"}, Spalte(8).Select(Function(z) z.Trim).ToArray)
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>A typed method keeps its decimals when the window is opened anew (vials 2 to 4).</summary>
    <Fact>
    Public Sub TypedMethodRoundsToTheDecimalsTheWindowShows()
        Dim f As frmUVIS = Verbunden()
        Tray("1;0", "2;0.125", "3;0.25", "4;0.5")
        Try
            ' A typed method, kept in the settings when the window closes.
            Dim w As frmProbenwechsler = Wechsler(f)
            ' With no item selected the method stays a typed one. Closing the window on the next
            ' line stores it, and the window opened again at 317 loads it back.
            Auf(Sub() w.lstMethode.SelectedIndex = -1)
            Schliessen(f)
            w = Wechsler(f)
            ' The reloaded typed method shows 2 decimals; the run below rounds to these.
            Assert.Equal("2", Auf(Function() w.txtDezimalen.Text))
            Auf(Sub()
                    Einrichten(f, w, 2, 4)
                    If w.lstMethode.DropDownStyle = ComboBoxStyle.DropDown Then w.lstMethode.Text = "Test"
                    w.lstWellenlänge.Text = "546"
                End Sub)
            Starten(f, w)
            ' At two decimals 0.125 is expected as 0.12, the half going to the even digit. 0.25
            ' and 0.5 need no rounding and lose their trailing zeros.
            Assert.Equal({"0.12", "0.25", "0.5"}, Spalte(6))
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Stop during the zero's pump step must end the run after that step, send the
    ''' autosampler its stop command, leave no results and enable OK and Beenden again.
    ''' </summary>
    <Fact>
    Public Sub StopEndsTheRunAtTheNextStepAndStopsTheAutosampler()
        Dim f As frmUVIS = Verbunden()
        Tray("1;0", "2;0.5", "3;1.0")
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    Einrichten(f, w, 2, 3)
                    If w.lstMethode.DropDownStyle = ComboBoxStyle.DropDown Then w.lstMethode.Text = "Test"
                    w.lstWellenlänge.Text = "546"
                End Sub)
            Dim Vorher As Integer = Befehle().Length
            ' Stop (and Yes) while the zero is pumped.
            Dim Stopp As New System.Windows.Forms.Timer With {.Interval = 200}
            Auf(Sub()
                    AddHandler Stopp.Tick, Sub()
                                               If Befehle().Skip(Vorher).Count(Function(b) b = "PE") < 1 Then Return
                                               ' The timer is stopped first, so a second tick
                                               ' cannot click Stop again while the confirmation is
                                               ' open.
                                               Stopp.Stop()
                                               ' Ja must wait for the confirmation before cmdStop
                                               ' opens it, because that question is modal and
                                               ' blocks the click until answered.
                                               Ja()
                                               w.cmdStop.PerformClick()
                                           End Sub
                    Stopp.Start()
                End Sub)
            Starten(f, w)
            ' The run ends after the zero's PE and PA with SP. No TA;0 and no GP;2 follow, so the
            ' zero step is the last one carried out.
            Assert.Equal({"GP;1", "PP", "TA;480", "PE", "PA", "SP"}, Befehle().Skip(Vorher).ToArray)
            Assert.Equal(f._lang.GetLangVal("frmProbenwechsler", "AbbruchMeldung"), Auf(Function() w.lblMainStatus.Text))
            Assert.Empty(Spalte(6))
            Assert.True(Auf(Function() w.cmdOK.Enabled And w.cmdBeenden.Enabled))
            ' Home lifts the needle out of the sample.
            Auf(Sub() w.cmdHome.PerformClick())
            ' Skip(Vorher + 6) passes over the six commands of the stopped run; Home then sends SR
            ' and TA;0.
            Assert.Equal({"SR", "TA;0"}, Befehle().Skip(Vorher + 6).ToArray)
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>
    ''' The zero comes from the right vessel, and position 1 holds the spectrum file, so one sample
    ''' gives two results, one per wavelength of the method.
    ''' </summary>
    <Fact>
    Public Sub AutosamplerMeasuresAMultiWavelengthMethodWithTheZeroFromTheRightVessel()
        Dim f As frmUVIS = Verbunden()
        Tray("right;0", "1;spektrum.txt")
        ' Type 1 makes a multi-wavelength method "Test 1 436/525"; n is its index among the type 1
        ' methods.
        Dim n As Integer = Methode(f, 1, "436", "525")
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    Einrichten(f, w, 1, 1)
                    ' With the zero in the right vessel the run starts with SR instead of GP at a
                    ' tray position, as the first seven commands show.
                    w.rbtNULLRechts.Checked = True
                    w.chkLoadMultiWLMethods.Checked = True
                    w.lstMethode.SelectedIndex = n
                End Sub)
            Dim Vorher As Integer = Befehle().Length
            Starten(f, w)
            Assert.Equal({"SR", "TA;480", "PE", "PA", "TA;0", "GP;1", "PP"}, Befehle().Skip(Vorher).Take(7).ToArray)
            Assert.Equal({"Test 1 436/525 436 nm/S1", "Test 1 436/525 525 nm/S1"}, Spalte(1))
            ' The spectrum runs straight from 0.2 at 400 nm to 0.6 at 600 nm. At 436 nm that gives
            ' 0.2 + 0.4 × 36/200 = 0.272, and at 525 nm it gives 0.2 + 0.4 × 125/200 = 0.45.
            Assert.Equal({"0.272", "0.45"}, Spalte(6))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub AutosamplerMeasuresAColourFavourite()
        Dim f As frmUVIS = Verbunden()
        Tray("1;0", "2;spektrum.txt")
        ' The favourite is made before the window opens, so the colour method list loaded by
        ' chkLoadColorMethods contains it.
        Dim Favorit As String = Farbfavorit()
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    Einrichten(f, w, 2, 2)
                    w.chkLoadColorMethods.Checked = True
                    w.lstMethode.SelectedIndex = w.lstMethode.Items.IndexOf(Favorit)
                End Sub)
            Dim Texte As New List(Of String)
            ' The timer from Meldungen runs during the run and is stopped right after it; Texte
            ' collects what it gathers.
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
            Starten(f, w)
            Auf(Sub() t.Stop())
            Assert.Equal({"S2"}, Spalte(2))
            ' With lab set in the favourite, the remark holds three numbers in square brackets
            ' separated by slashes. The second and third may be negative.
            Assert.Matches("^\[[0-9.]+/-?[0-9.]+/-?[0-9.]+\]$", Spalte(8)(0))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub AutosamplerScansEachPositionAgainstTheZeroScan()
        Dim f As frmUVIS = Verbunden()
        Tray("1;0", "2;spektrum.txt")
        ' Type 2 makes a scan method from 400 to 600 nm, the same range as spektrum.txt.
        Dim n As Integer = Methode(f, 2, "400", "600")
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    Einrichten(f, w, 2, 2)
                    w.chkLoadScanMethods.Checked = True
                    w.lstMethode.SelectedIndex = n
                End Sub)
            Starten(f, w)
            ' The scan shown last is the one the run made for position 2.
            Dim S As frmUVIS.Scan = Auf(Function() f._Scans(f._Scan_Values.PresentScan))
            Assert.Equal("Pos. 2", S.SampleName)
            ' Against a zero scan of 0, the sample scan keeps the file's values: 0.2 at 400 nm and
            ' 0.6 at 600 nm, to two decimals.
            Assert.Equal(0.2, S.EPoint(Array.IndexOf(S.XPoint, 400.0)), 2)
            Assert.Equal(0.6, S.EPoint(Array.IndexOf(S.XPoint, 600.0)), 2)
        Finally
            Auf(Sub()
                    ' IsSystem is set only around the delete call and reset at once. The scans of
                    ' this test are cleared so that the next test starts with none.
                    f._Software.IsSystem = True
                    f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                    f._Software.IsSystem = False
                    If f._Scan_Fenster IsNot Nothing AndAlso Not f._Scan_Fenster.IsDisposed Then f._Scan_Fenster.Close()
                End Sub)
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub FlushButtonDipsAndPumpsAndItsSecondPressStopsAndLifts()
        Dim f As frmUVIS = Verbunden()
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Auf(Sub()
                    w.rbtNULLTeller.Checked = True
                    w.rbtLinks.Checked = True
                    ' The depth of 40 mm turns up as TA;320 below. In these runs TA grows by 8 per
                    ' mm: 60 gives 480 and 40 gives 320.
                    w.txtEintauchen.Text = "40"
                End Sub)
            Dim Vorher As Integer = Befehle().Length
            Auf(Sub() w.cmdSpülen.PerformClick())
            ' The first press moves to the left vessel (SL), dips the needle and starts the pump,
            ' then stops sending.
            Assert.Equal({"SL", "TA;320", "PE"}, Befehle().Skip(Vorher).ToArray)
            Auf(Sub() w.cmdSpülen.PerformClick())
            ' The second press adds PA and TA;0 to the same three commands, stopping the pump and
            ' lifting the needle.
            Assert.Equal({"SL", "TA;320", "PE", "PA", "TA;0"}, Befehle().Skip(Vorher).ToArray)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub InitAsksThenInitialisesAndWaitsWhileTheAutosamplerIsBusy()
        Dim f As frmUVIS = Verbunden()
        Try
            Dim w As frmProbenwechsler = Wechsler(f)
            Dim Vorher As Integer = Befehle().Length
            Auf(Sub()
                    ' Ja is set up before the click because the question that cmdInit shows is
                    ' modal.
                    Ja()
                    w.cmdInit.PerformClick()
                End Sub)
            ' After IN the busy autosampler is asked with ST until it answers; here that takes
            ' three queries.
            Assert.Equal({"IN", "ST", "ST", "ST"}, Befehle().Skip(Vorher).ToArray)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub MultiWavelengthWindowMeasuresZeroAndSampleAtTheMethodsWavelengths()
        Dim f As frmUVIS = Verbunden()
        Dim n As Integer = Methode(f, 1, "436", "525")
        Try
            Auf(Sub() f.mnMulti.PerformClick())
            Dim m As frmMultiWL = Auf(Function() Application.OpenForms.OfType(Of frmMultiWL).Single)
            ' With the spectrum as its value, the sample request puts spektrum.txt into the
            ' photometer, while the zero request puts in a cell reading 0.
            Dim b As System.Windows.Forms.Timer = Auf(Function() Bediener(f, "spectrum=spektrum.txt"))
            Auf(Sub()
                    m.lstMethoden.SelectedIndex = n
                    m.txtProbe.Text = "P1"
                    m.cmdOK.PerformClick()
                End Sub)
            Auf(Sub() b.Stop())
            Assert.Equal({"Test 1 436/525 436 nm/P1", "Test 1 436/525 525 nm/P1"}, Spalte(1))
            Assert.Equal({"0.272", "0.45"}, Spalte(6))
            ' The label shows three decimals (0.450), while the result grid shows 0.45.
            Assert.Equal("436 nm : 0.272 Abs" & vbCrLf & "525 nm : 0.450 Abs", Auf(Function() m.lblResult.Text))
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>The original of a multi-wavelength measurement is among those its viewer lists.</summary>
    <Fact>
    Public Sub MultiWavelengthOriginalOpensInItsViewer()
        Dim f As frmUVIS = Verbunden()
        Dim n As Integer = Methode(f, 1, "436", "525")
        ' A name built from the time of day lets the viewer's text be matched to this measurement
        ' rather than to an earlier one.
        Dim Name As String = "M" & DateTime.Now.ToString("HHmmss")
        Try
            Auf(Sub() f.mnMulti.PerformClick())
            Dim m As frmMultiWL = Auf(Function() Application.OpenForms.OfType(Of frmMultiWL).Single)
            Dim b As System.Windows.Forms.Timer = Auf(Function() Bediener(f, "spectrum=spektrum.txt"))
            Auf(Sub()
                    m.lstMethoden.SelectedIndex = n
                    m.txtProbe.Text = Name
                    m.cmdOK.PerformClick()
                End Sub)
            Auf(Sub() b.Stop())
        Finally
            Schliessen(f)
        End Try
        ' The viewer (Open original > multi-wavelength) lists the files by this pattern.
        Dim Original As String = Directory.GetFiles(f.Original_Save_Path.Replace("\", "/"), "*multi_*.cdf").OrderBy(Function(d) File.GetLastWriteTime(d)).Last
        Auf(Sub()
                Datei(Original)
                f.mn_Omulti.PerformClick()
            End Sub)
        Dim a As frmAnzeige = Auf(Function() Application.OpenForms.OfType(Of frmAnzeige).First)
        Try
            Assert.Contains("436 nm/" & Name, Auf(Function() a.txtAnzeige.Text))
        Finally
            Auf(Sub() a.Close())
        End Try
    End Sub

    <Fact>
    Public Sub CancelInTheMessageWindowEndsTheWaitForTheZeroWithoutMeasuring()
        Dim f As frmUVIS = Verbunden()
        ' The cell is taken out, so the request for the zero stays open in the message window
        ' until Button1 answers it.
        Probe("cell=0")
        Dim n As Integer = Methode(f, 1, "436", "525")
        Try
            Auf(Sub() f.mnMulti.PerformClick())
            Dim m As frmMultiWL = Auf(Function() Application.OpenForms.OfType(Of frmMultiWL).Single)
            Auf(Sub()
                    Beantworte(Of frmMNMessage)(Sub(d) d.Button1.PerformClick())
                    m.lstMethoden.SelectedIndex = n
                    m.cmdOK.PerformClick()
                End Sub)
            ' After the cancel the message window is hidden, no result row exists and OK is usable
            ' again.
            Assert.False(Auf(Function() f._MNMessage.Visible))
            Assert.Empty(Spalte(6))
            Assert.True(Auf(Function() m.cmdOK.Enabled))
        Finally
            Schliessen(f)
        End Try
    End Sub

    ''' <summary>
    ''' The main window, connected to the photometer, with the flow cell in it; the spectrum
    ''' spektrum.txt (0.2 at 400 nm to 0.6 at 600 nm) beside the sample file.
    ''' </summary>
    Private Shared Function Verbunden() As frmUVIS
        ' Before the connection the cell is empty and reads 0; the flow cell is put in only after
        ' the spectrum file exists.
        Dim f As frmUVIS = Main()
        Probe("cell=0", "absorbance=0")
        ' A ConnectionType of -99 means the program is not connected yet; the Meldungen timer runs
        ' only during the connect click.
        If f._Geraet.ConnectionType = -99 Then
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
            Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
            Auf(Sub() t.Stop())
        End If
        ' Two points are enough for the 400 to 600 nm spectrum used by the multi-wavelength and
        ' scan tests.
        File.WriteAllLines(Path.Combine(Geraeteordner, "spektrum.txt"), {"400;0.2", "600;0.6"})
        Probe("cell=10")
        Return f
    End Function

    ''' <summary>What stands in the autosampler: "position;absorbance or spectrum file" lines.</summary>
    Private Shared Sub Tray(ByVal ParamArray Zeilen() As String)
        File.WriteAllLines(Path.Combine(Geraeteordner, "tray.txt"), Zeilen)
    End Sub

    ''' <summary>The commands the autosampler got so far (devices.log).</summary>
    Private Shared Function Befehle() As String()
        ' FileShare.ReadWrite allows reading the log while it is still open for writing.
        Using Log As New FileStream(Path.Combine(Geraeteordner, "devices.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' Lines are split at LF, and Trim drops a trailing CR. For example "... autosampler <
            ' GP;1" gives "GP;1".
            Return New StreamReader(Log).ReadToEnd.Split({vbLf}, StringSplitOptions.None).
                Where(Function(z) z.Contains(" autosampler < ")).Select(Function(z) z.Substring(z.IndexOf(" < ") + 3).Trim).ToArray
        End Using
    End Function

    ''' <summary>
    ''' A method of the type (1 multi-wavelength, 2 scan) with these wavelengths in the program's
    ''' method set (added once); its index in the lists of that type.
    ''' </summary>
    Private Shared Function Methode(ByVal f As frmUVIS, ByVal Typ As Integer, ByVal ParamArray WL() As String) As Integer
        Return Auf(Function()
                       Dim t As DataTable = f._Quariria_DB_Manager.Get_Special_Methods_Data_Set().Tables(0)
                       ' The name joins the type and the wavelengths, e.g. "Test 1 436/525", so
                       ' the same arguments find the row added before instead of adding another.
                       Dim Name As String = "Test " & Typ.ToString & " " & String.Join("/", WL)
                       If Not t.Rows.Cast(Of DataRow).Any(Function(r) r("Method_NAME").ToString = Name) Then
                           Dim r As DataRow = t.NewRow
                           ' The numbers 9901 and 9902 for types 1 and 2 are the ones Schliessen
                           ' removes again.
                           r("Method_NUMBER") = 9900 + Typ : r("Method_NAME") = Name : r("Method_TYPE") = Typ
                           For i As Integer = 0 To WL.Length - 1
                               r("WAVELENGTH_" & (i + 1).ToString) = CInt(WL(i))
                           Next
                           r("CUVETTE") = 10 : r("DECIMALS") = 3 : r("DELETED") = False
                           t.Rows.Add(r)
                       End If
                       ' The index counts only rows of this type that are not deleted; a DBNull in
                       ' DELETED counts as not deleted. This matches the order of the window's
                       ' method list.
                       Return t.Rows.Cast(Of DataRow).Where(Function(r) r("Method_TYPE").ToString = Typ.ToString AndAlso
                           Not (r("DELETED") IsNot DBNull.Value AndAlso CBool(r("DELETED")))).ToList.FindIndex(Function(r) r("Method_NAME").ToString = Name)
                   End Function)
    End Function

    ''' <summary>A colour favourite (CIE L*a*b*, 10 mm) among those of the colour window; its name.</summary>
    Private Shared Function Farbfavorit() As String
        Const Name As String = "Autosampler (CIE L*a*b*)"
        Dim Datei As String = Path.Combine(Application.StartupPath, "ini", "favorites.xml")
        Dim Fav As New DataTable("Favorites")
        If File.Exists(Datei) Then
            Fav.ReadXml(Datei)
        Else
            ' Without a file, the table gets the columns with the types that the favourite row
            ' below fills.
            For Each c As String In {"favorite_name", "cell_size", "created", "created_by", "deleted_by", "deleted_on"} : Fav.Columns.Add(c, GetType(String)) : Next
            For Each c As String In {"lst_color", "lst_light", "lst_integration", "lst_klett"} : Fav.Columns.Add(c, GetType(Integer)) : Next
            For Each c As String In {"cell_determination", "only_present_protocol", "use_sample_list", "rgb", "lab", "is_two_grad", "deleted"} : Fav.Columns.Add(c, GetType(Boolean)) : Next
        End If
        If Not Fav.Rows.Cast(Of DataRow).Any(Function(r) r("favorite_name").ToString = Name) Then
            Dim r As DataRow = Fav.NewRow
            r("favorite_name") = Name : r("cell_size") = "10"
            r("lst_color") = 0 : r("lst_light") = 0 : r("lst_integration") = 0 : r("lst_klett") = -1
            r("cell_determination") = False : r("only_present_protocol") = False : r("use_sample_list") = False
            r("rgb") = False : r("lab") = True : r("is_two_grad") = True : r("deleted") = False
            Fav.Rows.Add(r)
            ' WriteSchema stores the column types with the rows, so ReadXml on the next call gets
            ' the same table back.
            Fav.WriteXml(Datei, XmlWriteMode.WriteSchema)
        End If
        Return Name
    End Function

    ''' <summary>Opens the autosampler window from its menu item; it has looked for the autosampler.</summary>
    Private Shared Function Wechsler(ByVal f As frmUVIS) As frmProbenwechsler
        Auf(Sub() f.mnProbenwechsler.PerformClick())
        ' The menu click keeps the window in _Wechsler_Fenster, which is read back here.
        Return Auf(Function() f._Wechsler_Fenster)
    End Function

    ''' <summary>
    ''' A short run from position Von to Bis with the zero at tray position 1, 60 mm deep, pump
    ''' 1 s, no air, no rinsing, 10 mm cell, the decimals the window shows; one sample list row
    ''' per position.
    ''' </summary>
    Private Shared Sub Einrichten(ByVal f As frmUVIS, ByVal w As frmProbenwechsler, ByVal Von As Integer, ByVal Bis As Integer)
        Dim l As DataTable = f.Batch_List.Tables(0)
        ' The sample list gets exactly one row per position from Von to Bis, named S followed by
        ' the position, with 0 in column 2.
        l.Rows.Clear()
        For i As Integer = Von To Bis
            Dim r As DataRow = l.NewRow
            r(1) = "S" & i.ToString : r(2) = 0
            l.Rows.Add(r)
        Next
        w.txtPumpzeit.Text = "1"
        w.txtEintauchen.Text = "60"
        w.rbtNULLTeller.Checked = True
        w.txtNullpos.Text = "1"
        w.chkLuft.Checked = False
        w.chkLuftIndikator.Checked = False
        w.chkVor.Checked = False
        w.chkNach.Checked = False
        w.chkNadelspülen.Checked = False
        ' Index 0 is the first entry of the cell list, the 10 mm cell.
        w.lstKuevette.SelectedIndex = 0
        w.txtVonProbe.Text = Von.ToString
        w.txtBisProbe.Text = Bis.ToString
    End Sub

    ''' <summary>Starts the run with OK; the flow cell is taken out when the program asks at the end.</summary>
    Private Shared Sub Starten(ByVal f As frmUVIS, ByVal w As frmProbenwechsler)
        ' Passing Nothing makes Werte Nothing, so the helper only answers requests to take the
        ' cell out and leaves filling to the autosampler.
        Dim b As System.Windows.Forms.Timer = Auf(Function() Bediener(f, Nothing))
        Auf(Sub() w.cmdOK.PerformClick())
        ' The run is modal, so the timer is stopped only after OK has finished the whole run.
        Auf(Sub() b.Stop())
    End Sub

    ''' <summary>
    ''' Does what the message window asks, until Stop: takes the cell out, puts the zero in, or
    ''' the sample (Werte for the photometer; Nothing: the flow cell, which the autosampler fills).
    ''' </summary>
    Private Shared Function Bediener(ByVal f As frmUVIS, ByVal ParamArray Werte() As String) As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        Dim Zuletzt As String = String.Empty
        AddHandler t.Tick, Sub()
                               ' Once for each request the window shows.
                               If Not f._MNMessage.Visible Then Zuletzt = String.Empty : Return
                               Dim Text As String = f._MNMessage.txtLabel.Text
                               ' A request still shown on later ticks is skipped, so each request
                               ' is answered once.
                               If Text = Zuletzt Then Return
                               Zuletzt = Text
                               If Text = f._lang.GetLangVal("General", "ProbeEntfernen") Then
                                   Probe("cell=0")
                               ElseIf Werte IsNot Nothing AndAlso Text.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")) Then
                                   Probe("cell=10", "absorbance=0")
                               ElseIf Werte IsNot Nothing AndAlso Text.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")) Then
                                   ' The sample keeps the flow cell in and adds the values, e.g.
                                   ' "spectrum=spektrum.txt".
                                   Probe({"cell=10"}.Concat(Werte).ToArray)
                               End If
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Answers the next message box with Yes (call on the UI thread).</summary>
    Private Shared Sub Ja()
        ' The Yes button is found by its text without the & of its access key.
        Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(), "MessageBoxForm")
    End Sub

    ''' <summary>Answers the next file dialog with the file name Name (full path).</summary>
    Private Shared Sub Datei(ByVal Name As String)
        Beantworte(Of Form)(Sub(d)
                                ' The DropDown combo box of the dialog is its file name box; the
                                ' name is typed there before Save or Open is clicked.
                                d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
                                d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
                            End Sub, "DialogForm")
    End Sub

    ''' <summary>A column of the result window's rows.</summary>
    Private Shared Function Spalte(ByVal Index As Integer) As String()
        ' Single requires exactly one result window to be open; each value is turned into a
        ' string, so an empty cell gives "".
        Return Auf(Function() Application.OpenForms.OfType(Of frmOnline).Single.Grid1.Rows.Cast(Of DataGridViewRow).
                       Select(Function(r) Convert.ToString(r.Cells(Index).Value)).ToArray)
    End Function

    ''' <summary>
    ''' Closes the windows of this area and the result window (answering their questions) and
    ''' takes the test methods out of the method set again.
    ''' </summary>
    Private Shared Sub Schliessen(ByVal f As frmUVIS)
        ' The timer from Meldungen is there to answer the questions the windows ask while closing.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Auf(Sub()
                ' The measuring windows first: they unlock the result window.
                For Each o As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x Is frmProbenwechsler OrElse
                    TypeOf x Is frmMultiWL OrElse TypeOf x Is frmFarbe).ToList
                    o.Close()
                Next
                ' The open forms are copied with ToList because closing changes
                ' Application.OpenForms during the loop.
                For Each o As frmOnline In Application.OpenForms.OfType(Of frmOnline).ToList
                    o.Close()
                Next
                Dim m As DataTable = f._Quariria_DB_Manager.Get_Special_Methods_Data_Set().Tables(0)
                ' Only rows named "Test " with number 9901 or 9902 are removed, the ones Methode
                ' adds, so other methods stay.
                For Each r As DataRow In m.Rows.Cast(Of DataRow).Where(Function(x) x("Method_NAME").ToString.StartsWith("Test ") AndAlso
                    (x("Method_NUMBER").ToString = "9901" Or x("Method_NUMBER").ToString = "9902")).ToList
                    m.Rows.Remove(r)
                Next
            End Sub)
        Auf(Sub() t.Stop())
    End Sub

End Class
