' Methods and standards: calibration (Methode erstellen), the method database, standard and
' special methods, the internal quality control and phosphate, against the stand-in photometer.
<Collection("Programm")>
Public Class MethodTests

    ''' <summary>
    ''' Invariant culture keeps every number written into the sample file and every number compared
    ''' as text in dot notation. This holds even while the decimal-comma test switches the UI thread
    ''' to German settings. For example, 0.25 is written as "0.25", never "0,25".
    ''' </summary>
    Private Shared ReadOnly CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Does what the user does while a measurement waits: reads the request in the message window
    ''' and puts the blank in, takes the cuvette out or puts the next sample in (cuvette Zelle, the
    ''' next of the absorbances), and clicks Weiter when one is given and shown; until the
    ''' returned flag is set.
    ''' </summary>
    Private Function Nutzer(ByVal Zelle As String, ByVal Weiter As Button, ByVal ParamArray Absorptionen() As Double) As ManualResetEvent
        ' The six request texts are read from the language table on the UI thread before the
        ' polling thread starts. This means the thread only compares strings and never touches the
        ' language object itself.
        Dim f As frmUVIS = Main()
        Dim Ende As New ManualResetEvent(False)
        ' The order of this array decides the reaction. Index 0 means insert the blank, and index
        ' 1 means take the cuvette out. Indexes 2 to 5 all mean insert a sample, so each of them
        ' uses up the next absorbance.
        Dim Texte() As String = Auf(Function() New String() {
            f._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette"),
            f._lang.GetLangVal("General", "ProbeEntfernen"),
            f._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette"),
            f._lang.GetLangVal("frmStatistik", "InsertSample"),
            f._lang.GetLangVal("frmCola_Faktor", "FactorCell"),
            f._lang.GetLangVal("frmCola_Messen", "PhosphateCell")})
        ' The polling thread runs beside the UI thread. Every 300 ms it reads the visible message
        ' and changes the photometer's sample file to match it.
        Dim Lauf As New Thread(Sub()
                                   ' The last text that was answered. A request stays on screen
                                   ' across many polls, and it has to be served only once. Without
                                   ' this, a single sample request would use up several
                                   ' absorbances.
                                   Dim Letzter As String = Nothing
                                   Dim n As Integer = 0
                                   ' WaitOne(300) returns True only once the caller sets the
                                   ' event, so the same call is both the poll delay and the exit
                                   ' condition.
                                   Do Until Ende.WaitOne(300)
                                       Dim Text As String = String.Empty
                                       ' The label is read through Invoke because controls belong
                                       ' to the UI thread. Invoke waits for the lambda to finish,
                                       ' so Text is already set when FindIndex runs. The call
                                       ' completes only while the UI thread is processing messages
                                       ' during the measuring step.
                                       f.Invoke(Sub() If f._MNMessage.Visible Then Text = f._MNMessage.txtLabel.Text)
                                       ' StartsWith is used because the shown message can carry
                                       ' more text after the request wording.
                                       Dim k As Integer = Array.FindIndex(Texte, Function(t) Text.StartsWith(t))
                                       ' Texts that match no request are ignored, and so is the
                                       ' request that was just served. The loop then simply polls
                                       ' again.
                                       If k < 0 OrElse Text = Letzter Then Continue Do
                                       Letzter = Text
                                       Select Case k
                                           ' Blank request: the cuvette is placed with zero
                                           ' absorbance, so the photometer reads a zero.
                                           Case 0 : Setze("cell=" & Zelle, "absorbance=0")
                                           ' Removal request: cell 0 tells the photometer that no
                                           ' cuvette is in place.
                                           Case 1 : Setze("cell=0")
                                           Case Else
                                               ' Each sample request takes the next absorbance.
                                               ' Once the list is used up, the last value is
                                               ' repeated. For example, with (0.576, 0.576) the
                                               ' first and second requests both get 0.576. With the
                                               ' single value 0.25, every sample request gets 0.25.
                                               Setze("cell=" & Zelle, "absorbance=" & Absorptionen(Math.Min(n, Absorptionen.Length - 1)).ToString(CI))
                                               n += 1
                                       End Select
                                       ' The Weiter button is clicked only when a button was
                                       ' passed in and it is currently visible. That is the case
                                       ' for forms that wait for the user to confirm each step.
                                       If Weiter IsNot Nothing Then f.Invoke(Sub() If Weiter.Visible Then Weiter.PerformClick())
                                   Loop
                               End Sub)
        ' As a background thread, it cannot keep the test process alive if the event is never set.
        Lauf.IsBackground = True
        Lauf.Start()
        ' The caller owns the returned event and must set it to stop the thread, as Messen does in
        ' its Finally block.
        Return Ende
    End Function

    ''' <summary>
    ''' Sets keys of the running photometer's sample file as Probe does, without starting a
    ''' process each time: written beside and moved, so the photometer never reads half a file.
    ''' </summary>
    Private Shared Sub Setze(ByVal ParamArray Werte() As String)
        ' The sample file lives in the device folder and consists of key=value lines, such as
        ' cell=10 or absorbance=0.25.
        Dim Datei As String = Path.Combine(Geraeteordner, "sample.txt")
        Dim Zeilen As List(Of String) = File.ReadAllLines(Datei).ToList
        For Each Wert As String In Werte
            ' The key is taken up to and including the equals sign. Because the sign is part of
            ' the key, "cell=" replaces only the cell line and leaves any other line that merely
            ' begins with "cell" alone.
            Dim Schluessel As String = Wert.Substring(0, Wert.IndexOf("="c) + 1)
            ' Every existing line for this key is removed, and lines with leading spaces count
            ' too. The new value is then appended, so each key ends up on exactly one line at the
            ' end of the file.
            Zeilen.RemoveAll(Function(z) z.Trim.StartsWith(Schluessel))
            Zeilen.Add(Wert)
        Next
        ' The new content is written to a separate file first, and only then put in place of the
        ' old one.
        File.WriteAllLines(Datei & ".new", Zeilen.ToArray)
        ' The old file is deleted before the move because File.Move does not replace an existing
        ' target.
        File.Delete(Datei)
        File.Move(Datei & ".new", Datei)
    End Sub

    ''' <summary>Runs a measuring step on the UI thread while Nutzer serves the photometer.</summary>
    Private Sub Messen(ByVal Schritt As Action, ByVal Zelle As String, ByVal Weiter As Button, ByVal ParamArray Absorptionen() As Double)
        ' The serving thread is started before the step is run. A measuring step can show its
        ' first request as soon as the button is clicked, so the thread must already be waiting.
        Dim Ende As ManualResetEvent = Nutzer(Zelle, Weiter, Absorptionen)
        Try
            ' This blocks until the step returns on the UI thread. The thread's Invoke calls are
            ' answered in the meantime, but only while the UI thread processes messages.
            Auf(Schritt)
        Finally
            ' The event is set in Finally, so the polling thread stops even when the step throws
            ' or an assertion inside it fails.
            Ende.Set()
        End Try
    End Sub

    ''' <summary>Types a value into a grid cell as the user does (edit, then leave the cell later).</summary>
    Private Shared Sub Tippe(ByVal g As DataGridView, ByVal Zeile As Integer, ByVal Spalte As Integer, ByVal Text As String)
        ' Moving the current cell commits the edit of the previously edited cell. That is how a
        ' value typed earlier is finally accepted.
        g.CurrentCell = g.Rows(Zeile).Cells(Spalte)
        ' BeginEdit(True) selects the cell's existing content, so the assigned text replaces it
        ' instead of being added to it.
        g.BeginEdit(True)
        g.EditingControl.Text = Text
        ' Marking the cell dirty makes the grid treat the typed text as a change. The value is
        ' then committed when the cell is left, either by the next Tippe or by a focus change.
        g.NotifyCurrentCellDirty(True)
    End Sub

    ''' <summary>Answers the next file dialog with the file name (in the folder it proposes).</summary>
    Private Shared Sub Datei(ByVal Name As String)
        ' The file dialog is recognised by its form type name. The file name goes into the
        ' editable combo box, which is the only one with the DropDown style, and the name is kept
        ' relative to the folder the dialog proposes.
        Beantworte(Of Form)(Sub(d)
                                d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
                                ' The accept button confirms the dialog just as Enter would.
                                DirectCast(d.AcceptButton, Button).PerformClick()
                            End Sub, "DialogForm")
    End Sub

    ''' <summary>Answers the next message box with Yes.</summary>
    Private Shared Sub Ja()
        ' The ampersand is removed before comparing because it marks the keyboard shortcut in a
        ' button's text.
        Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(), "MessageBoxForm")
    End Sub

    ''' <summary>
    ''' Answers the next print dialog with printing into the file Pfad; Mono asks for the file in a
    ''' file dialog, answered a second after it shows (see ScanTests.Datei).
    ''' </summary>
    Private Shared Sub InDatei(ByVal Pfad As String)
        ' Counts the timer ticks in which the save dialog was visible. It starts at 0 for every
        ' call of InDatei.
        Dim Gesehen As Integer = 0
        ' A Windows Forms timer ticks on the UI thread, so it may read and click the dialog's
        ' controls directly.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The file dialog is recognised as a visible dialog form that has a
                               ' Save button.
                               Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Visible AndAlso o.GetType.Name = "DialogForm" AndAlso o.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save"))
                               Gesehen += If(d Is Nothing, 0, 1)
                               ' The path is entered only at the fifth tick that sees the dialog,
                               ' about one second after it shows. Because the counter grows only
                               ' when the dialog was found, d is never Nothing after this point.
                               If Gesehen < 5 Then Return
                               ' The timer is stopped first so it cannot fill in a second dialog
                               ' later.
                               t.Stop()
                               d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Pfad
                               d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                           End Sub
        Beantworte(Of Form)(Sub(d)
                                ' The dialog's controls are flattened two levels deep: each direct
                                ' child plus that child's own children. This reaches a check box
                                ' that sits inside a group box.
                                Dim Alle As List(Of Control) = d.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(c.Controls.Cast(Of Control))).ToList
                                ' The check box whose text contains "fil" switches printing into a
                                ' file.
                                Alle.OfType(Of CheckBox).First(Function(c) c.Text.Contains("fil")).Checked = True
                                ' The timer is started before OK is clicked, so it is already
                                ' running when clicking OK leads into the file dialog. Its ticks
                                ' are still dispatched during that dialog's modal loop.
                                t.Start()
                                Alle.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                            End Sub, "DialogForm")
    End Sub

    ''' <summary>The text of a printed PostScript file: the strings it shows, joined.</summary>
    Private Shared Function Drucktext(ByVal Pfad As String) As String
        ' Takes every parenthesised PostScript string, where a backslash escapes the following
        ' character, and unescapes only the escaped parentheses. The strings are joined without
        ' separators. For example, "(F\(X\) = ) show (-1) show" gives "F(X) = -1".
        Return String.Concat(Text.RegularExpressions.Regex.Matches(File.ReadAllText(Pfad), "\(((?:\\.|[^\\)])*)\)").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value.Replace("\(", "(").Replace("\)", ")")))
    End Function

    Private Shared Function Offen(Of F As Form)() As F
        ' The form is looked up on the UI thread. First throws when no form of that type is open,
        ' so a window that failed to open fails the test right here.
        Return Auf(Function() Application.OpenForms.OfType(Of F).First)
    End Function

    ''' <summary>Closes the windows a test opened (result windows unlocked), closing the questions.</summary>
    Private Shared Sub Aufraeumen()
        Dim Texte As New List(Of String)
        ' The message timer collects and answers the questions that closing the windows may raise.
        ' It is stopped again once everything is closed.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Auf(Sub()
                ' ToList copies the open forms first, because closing a form changes
                ' Application.OpenForms while it is being enumerated.
                For Each o As Form In Application.OpenForms.Cast(Of Form).ToList
                    If TypeOf o Is frmStatistik OrElse TypeOf o Is frmMethodCenter OrElse TypeOf o Is frmStandard OrElse TypeOf o Is frmIQK _
                       OrElse TypeOf o Is frmCola_Faktor OrElse TypeOf o Is frmCola_Messen Then o.Close()
                Next
                For Each o As frmOnline In Application.OpenForms.OfType(Of frmOnline).ToList
                    ' The result window is unlocked first. The test closes it as the user would,
                    ' and it is then closed in the same pass.
                    o.Is_Locked = False
                    o.Close()
                Next
            End Sub)
        Auf(Sub() t.Stop())
    End Sub

    Private Shared Function Methoden() As String()
        ' Each line of the photometer's method file starts with the method number followed by a
        ' semicolon. The tests split the lines at semicolons and check the fields by position.
        Return File.ReadAllLines(Path.Combine(Geraeteordner, "methods.txt"))
    End Function

    ''' <summary>A method number the photometer has free, asked as the program asks.</summary>
    Private Shared Function FreieNummer() As String
        Dim f As frmUVIS = Main()
        ' Numbers 200 to 299 are tried from the top down, so 299 is asked first. IsMetFree returns
        ' the text "TRUE" for a free number. Called again after SetMet has stored a method, it
        ' skips that number and returns the next lower free one. First throws if all hundred
        ' numbers are taken.
        Return Auf(Function() Enumerable.Range(200, 100).Reverse.Select(Function(n) n.ToString(CI)).First(Function(n) f._Com1.IsMetFree(n) = "TRUE"))
    End Function

    ''' <summary>A normal method (546 nm, 10 mm, result = F0 + F1 A) without barcode.</summary>
    Private Shared Function Methode(ByVal Nummer As String, ByVal Name As String, ByVal F0 As String, ByVal F1 As String) As frmUVIS.MethodParameter
        ' All parameters are strings, as the photometer stores them, apart from the barcode number
        ' 0. The range is 0 to 50 and there are two decimals. The formula result is F0 + F1 · A,
        ' so Methode(n, "x", "-1", "10") gives 1.5 at A = 0.25.
        Return New frmUVIS.MethodParameter With {
            .MethodNumber = Nummer, .MethodName = Name, .MethodType = "0", .CalculationType = "0", .Unit = "mg/l", .Form = "X",
            .Decimals = "2", .Cuvette = "10", .Correction = "0", .Direction = "0", .Wavelength1 = "546", .Wavelength2 = "0",
            .Wavelength3 = "0", .Wavelength4 = "0", .F0 = F0, .F1 = F1, .F2 = "0", .F3 = "0", .F4 = "0", .Range1 = "0",
            .Range2 = "50", .Time1 = "0", .Time2 = "0", .IsScanKinetic = "0", .ScanKineticNumber = "0", .ScanKineticTime = "0",
            .MeasureTurbidity = "0", .BAR_Code_Number = 0}
    End Function

    Private Shared Function Verbinden() As frmUVIS
        ' The sample file is reset to an empty cell with zero absorbance and zero turbidity, so no
        ' value left over from another test is measured.
        Probe("cell=0", "absorbance=0", "ntu=0")
        Dim f As frmUVIS = Main()
        ' The program's own connect handler is called only when the connection type is -99. In
        ' every other case the existing connection is kept.
        If f._Geraet.ConnectionType = -99 Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Return f
    End Function

    <Fact>
    Public Sub CalibrationMeasuresTheStandardsAndStoresTheMethodInThePhotometer()
        Dim f As frmUVIS = Verbinden()
        Dim Nr As String = FreieNummer()
        Try
            Auf(Sub() f.mnMethode.PerformClick())
            Dim s As frmStatistik = Offen(Of frmStatistik)()
            ' The weight column of the table is not shown.
            Assert.False(Auf(Function() s.Grid1.Columns(4).Visible))
            Auf(Sub()
                    s.txtMethodenName.Text = "Kal"
                    s.lstWellenlänge.Text = "546"
                    ' Index 0 goes with five standards here, matching the five absorbances that
                    ' are served below.
                    s.lstAnzahl.SelectedIndex = 0
                    ' The first two concentrations fill the rest of the table.
                    Tippe(s.Grid1, 0, 2, "0")
                    Tippe(s.Grid1, 1, 2, "1")
                    ' Moving to the third row commits the second concentration, and this is what
                    ' fills the remaining rows. The table becomes 0, 1, 2, 3, 4.
                    s.Grid1.CurrentCell = s.Grid1.Rows(2).Cells(2)
                End Sub)
            ' The absorbances 0.1 to 0.5 belong to the concentrations 0 to 4. This gives c = 10·A
            ' − 1: for example, 10 · 0.1 − 1 = 0 and 10 · 0.5 − 1 = 4. Hence F1 = 10 and F0 = −1.
            Messen(Sub() s.cmdMessen.PerformClick(), "10", Nothing, 0.1, 0.2, 0.3, 0.4, 0.5)
            Assert.Equal("F0 = -1.00000", Auf(Function() s.lblF0.Text))
            Assert.Equal("F1 = 10.00000", Auf(Function() s.lblF1.Text))

            Dim Texte As New List(Of String)
            ' Collects the messages that saving shows, so that no question is left open and
            ' blocking the UI thread.
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
            Auf(Sub()
                    ' The answer is registered before the save button is clicked, because that
                    ' click opens the number dialog modally.
                    Beantworte(Of frmSaveMethod)(Sub(d)
                                                     d.lstNummer.Text = Nr
                                                     d.txtFormel.Text = "P"
                                                     d.cmdSpeichern.PerformClick()
                                                 End Sub)
                    s.cmdSpeichern.PerformClick()
                End Sub)
            Auf(Sub() t.Stop())
            ' The record for the chosen number is taken from the photometer's method file.
            Dim Satz() As String = Methoden.First(Function(l) l.StartsWith(Nr & ";")).Split(";"c)
            ' By position, the record holds the name at 1 and the wavelength at 4. Positions 10,
            ' 11 and 12 hold 10, F0 and F1 as the photometer formats them.
            Assert.Equal({"Kal", "546", "10", "-1.000", "10.00"}, {Satz(1), Satz(4), Satz(10), Satz(11), Satz(12)})
            ' The calibration is also listed among the local special methods.
            Assert.Contains(Nr & " Kal", Auf(Function() f._Quariria_DB_Manager.Get_Special_Methods_Data_Table.Rows.Cast(Of DataRow).
                            Select(Function(r) r("Method_NUMBER").ToString & " " & r("Method_NAME").ToString).ToList))
        Finally
            Aufraeumen()
            ' The method is deleted from the photometer after the windows are closed, so the
            ' number is free again for later tests.
            Auf(Sub() f._Com1.DelMet(Nr))
        End Try
    End Sub

    ''' <summary>
    ''' The example of DIN 32645:2008-11 typed in as a simulation: the limits of decision,
    ''' detection and quantification (alpha 0.01) of the standard, and the method file.
    ''' </summary>
    <Fact>
    Public Sub CalibrationGivesTheDin32645LimitsAndIsSavedAsAFile()
        Dim f As frmUVIS = Main()
        ' The absorbances of the ten standards. Their concentrations, 0.05 to 0.50 in steps of
        ' 0.05, are typed into column 2 and these values into column 1.
        Dim y() As String = {"3.06", "3.522", "3.707", "4.28", "5.058", "5.51", "5.703", "6.205", "7.156", "7.178"}
        ' The ticks make the file name unique, so the search below finds only this run's file.
        Dim Name As String = "din" & DateTime.Now.Ticks.ToString(CI) & ".xml"
        Try
            Auf(Sub() f.mnMethode.PerformClick())
            Dim s As frmStatistik = Offen(Of frmStatistik)()
            Auf(Sub()
                    s.chkSimulation.Checked = True
                    s.txtMethodenName.Text = "DIN"
                    s.lstWellenlänge.Text = "550"
                    ' Index 5 is chosen together with the ten rows typed below, and alpha index 2
                    ' together with the P = 0.990 that the protocol checks.
                    s.lstAnzahl.SelectedIndex = 5
                    s.lstAlpha.SelectedIndex = 2
                    For i As Integer = 0 To 9
                        ' With the invariant culture, i = 0 gives "0.05" and i = 9 gives "0.50".
                        Tippe(s.Grid1, i, 2, (0.05 * (i + 1)).ToString("0.00", CI))
                        Tippe(s.Grid1, i, 1, y(i))
                    Next
                    ' Leaving the table calculates the simulation.
                    s.Grid1.Focus()
                    ' Giving the grid focus and then moving focus elsewhere commits the last edit
                    ' and makes the window calculate.
                    s.txtBemerkung.Focus()
                End Sub)
            Assert.Equal("F1 = 0.10350", Auf(Function() s.lblF1.Text))
            ' The protocol is copied to the clipboard and read back in the same UI call.
            Dim Protokoll As String = Auf(Function()
                                              s.cmdCopy.PerformClick()
                                              Return Clipboard.GetText()
                                          End Function)
            Assert.Contains("(P: 0.990) = 0.0698", Protokoll)
            Assert.Contains("(P: 0.990) = 0.1396", Protokoll)
            ' These three values are the limits of decision, detection and quantification, the
            ' last one with k = 3.
            Assert.Contains("(P: 0.990, k=3) = 0.2121", Protokoll)

            Auf(Sub()
                    Datei(Name)
                    s.cmdSaveToFile.PerformClick()
                End Sub)
            ' The saved file is searched for below the program folder, because the dialog saves
            ' into the folder it proposes. Single fails if the file is missing or found twice, and
            ' the length check rejects an empty file.
            Assert.True(New FileInfo(Directory.GetFiles(Application.StartupPath, Name, SearchOption.AllDirectories).Single).Length > 0)
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>A calibration saved under a number the photometer holds leaves that method there.</summary>
    <Fact>
    Public Sub CalibrationIsNotSavedOverAMethodOfThePhotometer()
        Dim f As frmUVIS = Verbinden()
        Dim Nr As String = FreieNummer()
        ' A method named Alt is stored under the number that the calibration will try to use.
        Auf(Sub() f._Com1.SetMet(Methode(Nr, "Alt", "0", "1")))
        Dim Texte As New List(Of String)
        ' Collects the message that refuses the save, so it does not block.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            Auf(Sub() f.mnMethode.PerformClick())
            Dim s As frmStatistik = Offen(Of frmStatistik)()
            Auf(Sub()
                    s.chkSimulation.Checked = True
                    s.txtMethodenName.Text = "Neu"
                    s.lstWellenlänge.Text = "546"
                    s.lstAnzahl.SelectedIndex = 0
                    For i As Integer = 0 To 4
                        Tippe(s.Grid1, i, 2, i.ToString(CI))
                        ' Absorbances 0.1 to 0.5 for the concentrations 0 to 4. This again gives
                        ' F0 = −1 and F1 = 10.
                        Tippe(s.Grid1, i, 1, (0.1 * (i + 1)).ToString("0.0", CI))
                    Next
                    s.Grid1.Focus()
                    s.txtBemerkung.Focus()
                    Beantworte(Of frmSaveMethod)(Sub(d)
                                                     d.lstNummer.Text = Nr
                                                     d.txtFormel.Text = "P"
                                                     d.cmdSpeichern.PerformClick()
                                                     ' If the save was refused, the number dialog stays
                                                     ' open. Closing it here lets the click below return.
                                                     If d.Visible Then d.Close()
                                                 End Sub)
                    s.cmdSpeichern.PerformClick()
                End Sub)
            ' The name field of the photometer record still reads Alt.
            Assert.Equal("Alt", Methoden.First(Function(l) l.StartsWith(Nr & ";")).Split(";"c)(1))
        Finally
            Auf(Sub() t.Stop())
            Aufraeumen()
            Auf(Sub() f._Com1.DelMet(Nr))
        End Try
    End Sub

    ''' <summary>
    ''' A new method without barcode is saved in the database although the photometer holds
    ''' methods without barcode (0 counts as none), and copied into the photometer.
    ''' </summary>
    <Fact>
    Public Sub MethodDatabaseCreatesAMethodAndCopiesItIntoThePhotometer()
        Dim f As frmUVIS = Verbinden()
        Dim Alt As String = FreieNummer()
        ' A method without a barcode, whose barcode number is 0, is placed in the photometer
        ' first. The new method must still be accepted while it is there.
        Auf(Sub() f._Com1.SetMet(Methode(Alt, "Alt", "0", "1")))
        ' Called after SetMet, so this number differs from the one used for Alt.
        Dim Nr As String = FreieNummer()
        Try
            Auf(Sub() f.mnSondermethoden.PerformClick())
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            Auf(Sub()
                    Beantworte(Of frmCreateMethod)(Sub(d)
                                                       d.lstNummer.Text = Nr
                                                       d.txtTitel.Text = "Neu"
                                                       d.lstTyp.SelectedIndex = 0
                                                       d.txtNormalWL.Text = "436"
                                                       d.lstCuvette.SelectedIndex = 0
                                                       d.txtF1.Text = "2.5"
                                                       d.txtVon.Text = "0"
                                                       d.txtBis.Text = "5"
                                                       d.lstUnit.Text = "mg/l"
                                                       d.cmdSave.PerformClick()
                                                       ' If the dialog is still shown after saving, it is
                                                       ' closed so the click below can return.
                                                       If d.Visible Then d.Close()
                                                   End Sub)
                    m.cmdNew_1.PerformClick()
                End Sub)
            Auf(Sub()
                    m.DataGrid1.ClearSelection()
                    ' The database row of the new method is selected by its number in column 1.
                    ' Last picks the newest row if that number occurs more than once.
                    m.DataGrid1.Rows.Cast(Of DataGridViewRow).Last(Function(r) r.Cells(1).Value.ToString = Nr).Selected = True
                    ' Copies the selected database method into the photometer.
                    m.cmdMethodeSpeichern.PerformClick()
                End Sub)
            Dim Satz() As String = Methoden.First(Function(l) l.StartsWith(Nr & ";")).Split(";"c)
            ' The record holds the name, the wavelength 436 and F1 = 2.5 as the photometer formats
            ' it.
            Assert.Equal({"Neu", "436", "2.500"}, {Satz(1), Satz(4), Satz(12)})
            ' The photometer table of the form now lists the number as well.
            Assert.Contains(Nr, Auf(Function() m.DataGrid2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value.ToString).ToList))
        Finally
            Aufraeumen()
            Auf(Sub()
                    f._Com1.DelMet(Alt)
                    f._Com1.DelMet(Nr)
                End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' A photometer method is copied into the database and deleted from the photometer; the
    ''' photometer table then lists the others only.
    ''' </summary>
    <Fact>
    Public Sub MethodDatabaseCopiesAPhotometerMethodAndDeletesItThere()
        Dim f As frmUVIS = Verbinden()
        Dim Andere As String = FreieNummer()
        Auf(Sub() f._Com1.SetMet(Methode(Andere, "Bleibt", "0", "1")))
        Dim Nr As String = FreieNummer()
        ' F1 = 3 distinguishes this method from the one that stays.
        Auf(Sub() f._Com1.SetMet(Methode(Nr, "Kopie", "0", "3")))
        Try
            Auf(Sub() f.mnSondermethoden.PerformClick())
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            Auf(Sub()
                    m.DataGrid2.ClearSelection()
                    ' The photometer table keeps the method number in column 0.
                    m.DataGrid2.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value.ToString = Nr).Selected = True
                    m.cmdCopyToDatabase.PerformClick()
                End Sub)
            ' The database table keeps the number in column 1 and the name in column 2.
            Assert.Contains(Nr & " Kopie", Auf(Function() m.DataGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString & " " & r.Cells(2).Value.ToString).ToList))

            Auf(Sub()
                    m.DataGrid2.ClearSelection()
                    m.DataGrid2.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value.ToString = Nr).Selected = True
                    ' The deletion asks for confirmation. The Yes answer is registered before the
                    ' click that shows the question.
                    Ja()
                    m.cmdDeletePhotometerRow.PerformClick()
                End Sub)
            ' The record is gone from the photometer file, but the other method is still listed in
            ' the table.
            Assert.DoesNotContain(Methoden, Function(l) l.StartsWith(Nr & ";"))
            Dim Liste As List(Of String) = Auf(Function() m.DataGrid2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value.ToString).ToList)
            Assert.DoesNotContain(Nr, Liste)
            Assert.Contains(Andere, Liste)
        Finally
            Aufraeumen()
            Auf(Sub()
                    f._Com1.DelMet(Andere)
                    f._Com1.DelMet(Nr)
                End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Staff: the customer's photometer methods are exported into an encrypted file, with a
    ''' confirmation, and imported with their factors; the local method database stays as it was.
    ''' </summary>
    <Fact>
    Public Sub CustomerMethodsAreExportedFromThePhotometerAndImported()
        Dim f As frmUVIS = Verbinden()
        Dim Nr1 As String = FreieNummer()
        Auf(Sub() f._Com1.SetMet(Methode(Nr1, "NO3cal", "0", "4")))
        Dim Nr2 As String = FreieNummer()
        Dim Phosphat As frmUVIS.MethodParameter = Methode(Nr2, "PO4man", "0.05", "2.5")
        ' One decimal, so the export has a method whose parameters differ from the defaults in
        ' more than its factors.
        Phosphat.Decimals = "1"
        Auf(Sub() f._Com1.SetMet(Phosphat))
        ' A method only the database holds, stored as the calibration window stores its methods.
        Auf(Sub()
                ' The method center is created without being shown and is disposed after storing.
                ' It serves only to put the method into the local database.
                Using Datenbank As New frmMethodCenter(False)
                    Datenbank.SetMyParent = f
                    Datenbank.New_Save_Left = Methode("210", "VisScan", "0", "1")
                End Using
            End Sub)
        ' Numbers and names of the local special methods, read on the UI thread each time the
        ' function is called.
        Dim Lokal As Func(Of List(Of String)) = Function() Auf(Function() f._Quariria_DB_Manager.Get_Special_Methods_Data_Table.Rows.Cast(Of DataRow).
                                                                   Select(Function(r) r("Method_NUMBER").ToString & " " & r("Method_NAME").ToString).ToList)
        ' A snapshot of the local database, compared after the export and again after the import.
        Dim Vorher As List(Of String) = Lokal()
        Dim Name As String = "kunde" & DateTime.Now.Ticks.ToString(CI) & ".xml"
        Dim Texte As New List(Of String)
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            ' The staff sees both menu items.
            Auf(Sub()
                    ' The menu items are made visible so their Click handlers run as they do for
                    ' the staff.
                    f.mnExportMethods.Visible = True
                    f.mnImportMethods.Visible = True
                    Datei(Name)
                    f.mnExportMethods.PerformClick()
                End Sub)
            ' Closing with the message timer running answers the confirmation, whose text is
            ' collected into Texte.
            Aufraeumen()
            Assert.Contains(Texte, Function(x) x.Contains("Kunden-Methoden"))
            ' The exported file is found by its unique name. Its text does not contain an XML
            ' header, so the content is not written as plain XML.
            Assert.DoesNotContain("<?xml", File.ReadAllText(Directory.GetFiles(Application.StartupPath, Name, SearchOption.AllDirectories).Single))
            Assert.Equal(Vorher, Lokal())

            Auf(Sub()
                    Datei(Name)
                    f.mnImportMethods.PerformClick()
                End Sub)
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            ' Each database row becomes "number name F0 F1 calculation type", with the values
            ' formatted in the invariant culture.
            Dim Zeilen As List(Of String) = Auf(Function() m.DataGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ",
                {"Method_NUMBER", "Method_NAME", "F0", "F1", "CALCULATION_TYPE"}.Select(Function(c) Convert.ToString(r.Cells(c).Value, CI)))).ToList)
            Assert.Contains(Nr1 & " NO3cal 0 4 0", Zeilen)
            ' The imported factors match what was stored: F0 0.05 and F1 2.5, with calculation
            ' type 0.
            Assert.Contains(Nr2 & " PO4man 0.05 2.5 0", Zeilen)
            ' The import shows the methods in the window but leaves the local database unchanged.
            Assert.Equal(Vorher, Lokal())
        Finally
            Auf(Sub() t.Stop())
            Aufraeumen()
            Auf(Sub()
                    f._Com1.DelMet(Nr1)
                    f._Com1.DelMet(Nr2)
                End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Staff import a plain text file by mistake as customer methods: the file stays as it was.
    ''' </summary>
    <Fact>
    Public Sub ImportingATextFileLeavesItUnchanged()
        Dim f As frmUVIS = Main()
        ' The note is written into a separate out folder below the program folder, under a unique
        ' name.
        Dim Name As String = Path.Combine(Application.StartupPath, "out", "notiz" & DateTime.Now.Ticks.ToString(CI) & ".txt")
        Directory.CreateDirectory(Path.GetDirectoryName(Name))
        File.WriteAllText(Name, "Notiz:" & vbCrLf & "Lampe tauschen." & vbCrLf)
        ' The original bytes are kept, and the file is compared byte for byte after the attempted
        ' import.
        Dim Vorher() As Byte = File.ReadAllBytes(Name)
        Try
            Auf(Sub()
                    f.mnImportMethods.Visible = True
                    Datei(Name)
                    f.mnImportMethods.PerformClick()
                End Sub)
            Assert.Equal(Vorher, File.ReadAllBytes(Name))
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' The method database is copied into a folder; a method saved afterwards is gone again when
    ''' the copy is recovered.
    ''' </summary>
    <Fact>
    Public Sub MethodDatabaseIsCopiedAndRecovered()
        Dim f As frmUVIS = Main()
        Dim Ordner As String = Path.Combine(Application.StartupPath, "out", "dbcopy" & DateTime.Now.Ticks.ToString(CI))
        Directory.CreateDirectory(Ordner)
        ' The modulus keeps the name short: the last six digits of the ticks, after an R.
        Dim Name As String = "R" & (DateTime.Now.Ticks Mod 1000000).ToString(CI)
        Try
            Auf(Sub() f.mnSondermethoden.PerformClick())
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            Auf(Sub()
                    ' The folder dialog: its path is set on the dialog, then OK.
                    Beantworte(Of Form)(Sub(d)
                                            ' The folder dialog's form holds its
                                            ' FolderBrowserDialog in a private field named owner.
                                            ' The path is set on that dialog object through
                                            ' reflection.
                                            Dim Feld = d.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                            DirectCast(Feld.GetValue(d), FolderBrowserDialog).SelectedPath = Ordner
                                            d.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                        End Sub, "DialogForm")
                    m.cmCopyDatabaseTo.PerformClick()
                End Sub)
            ' The copy must appear in the chosen folder under the database's file name.
            Dim Kopie As String = Path.Combine(Ordner, "special_methods.xml")
            Assert.True(File.Exists(Kopie))

            ' A method is stored after the copy was made, so the recovered copy must not contain
            ' it.
            Auf(Sub() m.New_Save_Left = Methode("251", Name, "0", "1"))
            Auf(Sub()
                    Datei(Kopie)
                    m.cmRecover.PerformClick()
                End Sub)
            ' The name is gone from the window's table, in column 2, and from the local database
            ' as well.
            Assert.DoesNotContain(Name, Auf(Function() m.DataGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(2).Value.ToString).ToList))
            Assert.DoesNotContain(Name, Auf(Function() f._Quariria_DB_Manager.Get_Special_Methods_Data_Table.Rows.Cast(Of DataRow).Select(Function(r) r("Method_NAME").ToString).ToList))
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>Recovering the method database from its own file keeps it and its methods.</summary>
    <Fact>
    Public Sub MethodDatabaseRecoveredFromItselfStays()
        Dim f As frmUVIS = Main()
        ' The path of the live method database file, which is chosen as the source of the
        ' recovery.
        Dim Datenbank As String = Path.Combine(Application.StartupPath, "methods", "special_methods.xml")
        Dim Name As String = "S" & (DateTime.Now.Ticks Mod 1000000).ToString(CI)
        Try
            Auf(Sub() f.mnSondermethoden.PerformClick())
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            ' The method is stored just before the recovery. It is in the file that is read back,
            ' so it must remain.
            Auf(Sub() m.New_Save_Left = Methode("252", Name, "0", "1"))
            Auf(Sub()
                    Datei(Datenbank)
                    m.cmRecover.PerformClick()
                End Sub)
            ' Recovering from its own file must not remove the file.
            Assert.True(File.Exists(Datenbank))
            Assert.Contains(Name, Auf(Function() m.DataGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(2).Value.ToString).ToList))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub ScanMethodsListOnlyScanMethods()
        Dim f As frmUVIS = Verbinden()
        Dim Nr As String = FreieNummer()
        Try
            Auf(Sub() f.mnScanmethodeoeffnen.PerformClick())
            Dim m As frmMethodCenter = Offen(Of frmMethodCenter)()
            Auf(Sub()
                    Beantworte(Of frmCreateMethod)(Sub(d)
                                                       d.lstNummer.Text = Nr
                                                       d.txtTitel.Text = "Spektrum"
                                                       ' Type index 2 with a scan range of 400 to 600 nm.
                                                       d.lstTyp.SelectedIndex = 2
                                                       d.txtScanWL1.Text = "400"
                                                       d.txtScanWL2.Text = "600"
                                                       d.lstCuvette.SelectedIndex = 0
                                                       d.cmdSave.PerformClick()
                                                       If d.Visible Then d.Close()
                                                   End Sub)
                    m.cmdNew_1.PerformClick()
                End Sub)
            Dim Zeilen As List(Of String()) = Auf(Function() m.DataGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) {r.Cells(1).Value.ToString, r.Cells(2).Value.ToString, r.Cells(3).Value.ToString}).ToList)
            Assert.Contains(Zeilen, Function(z) z(0) = Nr AndAlso z(1) = "Spektrum")
            ' Column 3 holds the method type, and every listed row has type 2 or 4.
            Assert.All(Zeilen, Sub(z) Assert.Contains(z(2), {"2", "4"}))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub StandardMethodMeasuresZeroAndSample()
        Dim f As frmUVIS = Verbinden()
        Try
            Auf(Sub() f.mnStandard.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            ' Opening the standard window also opens the result window, which receives the
            ' measurement.
            Dim o As frmOnline = Offen(Of frmOnline)()
            Auf(Sub()
                    s.lstWellenlänge.Text = "546"
                    s.txtFaktor.Text = "10"
                    s.txtAbschnitt.Text = "0.5"
                    s.txtBezeichnung.Text = "Probe1"
                End Sub)
            ' The result is 10 · 0.25 + 0.5 = 3.
            Messen(Sub() s.cmdOK.PerformClick(), "10", Nothing, 0.25)
            ' The absorbance field shows the served absorbance of 0.25.
            Assert.StartsWith("0.25 ", Auf(Function() s.lblERes.Text))
            Assert.StartsWith("3(", Auf(Function() s.lblResult2.Text))
            Dim Zeile() As Object = Auf(Function() CType(o.Grid1.Rows(o.Grid1.Rows.Count - 1).DataBoundItem, DataRowView).Row.ItemArray)
            ' The last result row holds the number 200 at position 0, the label at 8 and the
            ' result at 6.
            Assert.Equal({"200", "Probe1", "3"}, {Zeile(0).ToString, Zeile(8).ToString, Zeile(6).ToString})
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub SpecialMethodIsCalculatedWithTheStoredFactors()
        Dim f As frmUVIS = Verbinden()
        Dim Name As String = "S" & (DateTime.Now.Ticks Mod 1000000).ToString(CI)
        ' Stored in the method database as the calibration window stores its methods.
        Auf(Sub()
                Using Datenbank As New frmMethodCenter(False)
                    Datenbank.SetMyParent = f
                    ' Number 250. The time-based name tells this run's method apart from earlier
                    ' ones stored under the same number.
                    Datenbank.New_Save_Left = Methode("250", Name, "-1", "10")
                End Using
            End Sub)
        Try
            Auf(Sub() f.mnSonder.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            Auf(Sub()
                    ' The list shows the number, two spaces and the name.
                    s.lstMethoden.SelectedIndex = s.lstMethoden.Items.IndexOf("250  " & Name)
                    s.txtBezeichnung.Text = "Probe2"
                End Sub)
            Assert.Equal({"546", "10", "-1"}, Auf(Function() {s.lstWellenlänge.Text, s.txtF1.Text, s.txtF0.Text}))
            Messen(Sub() s.cmdOK.PerformClick(), "10", Nothing, 0.25)
            ' −1 + 10 · 0.25 = 1.5.
            Assert.StartsWith("1.5(", Auf(Function() s.lblResult2.Text))
            Dim o As frmOnline = Offen(Of frmOnline)()
            Dim Zeile() As Object = Auf(Function() CType(o.Grid1.Rows(o.Grid1.Rows.Count - 1).DataBoundItem, DataRowView).Row.ItemArray)
            ' The result row carries the method number, the method name and the result.
            Assert.Equal({"250", Name, "1.5"}, {Zeile(0).ToString, Zeile(1).ToString, Zeile(6).ToString})
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' The printed protocol of a special method shows its formula: with the linear factor typed
    ''' to 0, the negative intercept alone, with its sign.
    ''' </summary>
    <Fact>
    Public Sub SpecialMethodProtocolPrintsANegativeInterceptWithItsSign()
        Dim f As frmUVIS = Verbinden()
        Dim Name As String = "S" & (DateTime.Now.Ticks Mod 1000000).ToString(CI)
        ' The PostScript file goes into the program folder, named after the method.
        Dim Pfad As String = Path.Combine(Application.StartupPath, "formel" & Name & ".ps")
        Auf(Sub()
                Using Datenbank As New frmMethodCenter(False)
                    Datenbank.SetMyParent = f
                    Datenbank.New_Save_Left = Methode("250", Name, "-1", "10")
                End Using
            End Sub)
        Try
            Auf(Sub() f.mnSonder.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            Auf(Sub()
                    s.lstMethoden.SelectedIndex = s.lstMethoden.Items.IndexOf("250  " & Name)
                    ' F1 typed as 0 leaves only the intercept of −1 in the formula.
                    s.txtF1.Text = "0"
                    s.txtBezeichnung.Text = "Probe4"
                End Sub)
            Messen(Sub() s.cmdOK.PerformClick(), "10", Nothing, 0.25)
            Auf(Sub()
                    ' The print answer is registered before the print button opens the dialog.
                    InDatei(Pfad)
                    s.cmdDrucken.PerformClick()
                End Sub)
            ' The joined strings of the printed file contain the formula with its sign.
            Assert.Contains("F(X) =  -1", Drucktext(Pfad))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub TurbidityIsMeasuredInThe14mmCuvette()
        Dim f As frmUVIS = Verbinden()
        Try
            ' The photometer's turbidity is set to 40 before measuring.
            Probe("ntu=40")
            Auf(Sub() f.mnStandard.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            Auf(Sub() s.txtBezeichnung.Text = "Trueb")
            Messen(Sub() s.cmdTrübung.PerformClick(), "14", Nothing, 0.1)
            Assert.StartsWith("40 NTU", Auf(Function() s.lblResult2.Text))
            Dim o As frmOnline = Offen(Of frmOnline)()
            Dim Zeile() As Object = Auf(Function() CType(o.Grid1.Rows(o.Grid1.Rows.Count - 1).DataBoundItem, DataRowView).Row.ItemArray)
            ' The row has number 906, the value 40 and the unit NTU.
            Assert.Equal({"906", "40", "NTU"}, {Zeile(0).ToString, Zeile(6).ToString, Zeile(7).ToString})
        Finally
            ' Turbidity is reset so later measurements read 0 again.
            Probe("ntu=0")
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' Without cuvette recognition the cuvette double-clicked among the labels gives the path
    ''' length, and Weiter confirms each step.
    ''' </summary>
    <Fact>
    Public Sub CuvetteLabelGivesThePathLength()
        Dim f As frmUVIS = Verbinden()
        Try
            Auf(Sub() f.mnStandard.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            Auf(Sub()
                    s.chkKüvettenkennung.Checked = True
                    ' OnDoubleClick is protected, so the double-click on the label is raised
                    ' through reflection.
                    GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.lblCal20, {EventArgs.Empty})
                    s.lstWellenlänge.Text = "546"
                    s.txtBezeichnung.Text = "Probe3"
                End Sub)
            ' The Weiter button is passed so the serving thread confirms each step. The sample
            ' absorbance is 0.3.
            Messen(Sub() s.cmdOK.PerformClick(), "10", s.cmdWeiter, 0.3)
            ' This field starts with the value 15 for the absorbance of 0.3.
            Assert.StartsWith("15(", Auf(Function() s.lblSAKRes.Text))
        Finally
            Aufraeumen()
        End Try
    End Sub

    <Fact>
    Public Sub StandardMeasurementsGoIntoTheProtocolAndTheExport()
        Dim f As frmUVIS = Verbinden()
        ' Makes the label and the file names unique to this run.
        Dim Marke As String = DateTime.Now.Ticks.ToString(CI)
        Try
            Auf(Sub() f.mnStandard.PerformClick())
            Dim s As frmStandard = Offen(Of frmStandard)()
            Auf(Sub()
                    s.lstWellenlänge.Text = "546"
                    s.txtBezeichnung.Text = "P" & Marke
                End Sub)
            Messen(Sub() s.cmdOK.PerformClick(), "10", Nothing, 0.4)
            Auf(Sub()
                    Datei("prot" & Marke & ".txt")
                    s.cmdSaveReport.PerformClick()
                End Sub)
            Dim Protokoll As String = File.ReadAllText(Directory.GetFiles(Application.StartupPath, "prot" & Marke & ".txt", SearchOption.AllDirectories).Single)
            Assert.Contains("P" & Marke, Protokoll)
            ' The protocol lists the absorbance of 0.4, followed by spaces and E.
            Assert.Contains("0.4   E", Protokoll)

            Auf(Sub()
                    Datei("std" & Marke & ".xls")
                    s.cmdExcel.PerformClick()
                End Sub)
            ' The wildcard after the name accepts whatever extension the saved file ends up with.
            Assert.Contains("P" & Marke, File.ReadAllText(Directory.GetFiles(Application.StartupPath, "std" & Marke & "*", SearchOption.AllDirectories).Single))
        Finally
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' A stored standard measurement is listed, and selecting it shows its value against the
    ''' standard's concentration and tolerance.
    ''' </summary>
    <Fact>
    Public Sub QualityControlShowsAStoredStandardMeasurement()
        Dim f As frmUVIS = Main()
        ' The unique place names this measurement alone, so the test finds it among older rows.
        Dim Ort As String = "IQK" & DateTime.Now.Ticks.ToString(CI)
        ' The result window stores its rows so.
        Auf(Sub()
                Dim t As DataTable = f._Quariria_DB_Manager.Get_Data_Table
                Dim r As DataRow = t.NewRow
                ' Position 6 holds the measured value of 4.8.
                r(0) = "201" : r(1) = "Test" : r(2) = Ort : r(3) = f.Get_Date_String : r(4) = f.Get_Time_String : r(5) = 0 : r(6) = 4.8
                ' Position 14 holds the standard's concentration of 5.0.
                r(7) = "mg/l" : r(8) = "" : r(9) = "0" : r(10) = "root" : r(11) = "NUV0400" : r(12) = 2 : r(13) = True : r(14) = 5.0
                ' Position 15 holds the tolerance of 0.5, and position 16 the LOT T1. Together
                ' with the concentration, this gives the limits 5 − 0.5 = 4.5 and 5 + 0.5 = 5.5.
                r(15) = 0.5 : r(16) = "T1" : r(17) = "S1" : r(20) = 0.48 : r(21) = False
                t.Rows.Add(r)
                f._Quariria_DB_Manager.Add_To_Quariria_Database(t)
            End Sub)
        Dim Texte As New List(Of String)
        Dim Timer As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            Auf(Sub() f.mnIQK.PerformClick())
            Dim q As frmIQK = Offen(Of frmIQK)()
            Auf(Sub()
                    Dim Zeile As DataGridViewRow = q.Grid1.Rows.Cast(Of DataGridViewRow).First(Function(x) x.Cells(2).Value.ToString = Ort)
                    q.Grid1.CurrentCell = Zeile.Cells(0)
                    ' OnCellClick is protected, so the click on the row is raised through
                    ' reflection after the row is made current.
                    GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(q.Grid1, {New DataGridViewCellEventArgs(0, Zeile.Index)})
                End Sub)
            ' Shown are the value 4.8, the concentration 5, the limits 4.5 and 5.5, and the LOT.
            Assert.Equal({"4.8", "5", "4.5", "5.5", "T1"}, Auf(Function() {q.lbltxtMesswert.Text, q.lbltxtSollwert.Text, q.lbltxtGrenzeVon.Text, q.lbltxtGrenzeBis.Text, q.lbltxtTestLOT.Text}))
            ' Chosen by its place, the measurement is listed as well.
            Auf(Sub()
                    q.rbtProbeort.Checked = True
                    q.lstAuswahl.SelectedItem = Ort
                End Sub)
            ' The grid now holds the rows of the chosen place, including this one.
            Assert.Contains(Ort, Auf(Function() q.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(x) x.Cells(2).Value.ToString).ToArray))
        Finally
            Auf(Sub() Timer.Stop())
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' Without the IQK applications, the chart of an operator's single measurement, evaluated
    ''' against its mean, prints a standard deviation of 0.
    ''' </summary>
    <Fact>
    Public Sub StandardEvaluationOfASingleMeasurementPrintsADeviationOf0()
        Dim f As frmUVIS = Main()
        Dim Anwender As String = "E" & DateTime.Now.Ticks.ToString(CI)
        Dim Pfad As String = Path.Combine(Application.StartupPath, "iqk" & Anwender & ".ps")
        ' The setting is saved here and restored in Finally, so other tests see it unchanged.
        Dim Vorher As Boolean = f._Software.ShowIQKAnwendungen
        Auf(Sub()
                Dim t As DataTable = f._Quariria_DB_Manager.Get_Data_Table
                Dim r As DataRow = t.NewRow
                r(0) = "201" : r(1) = "Test" : r(2) = "Ort" : r(3) = f.Get_Date_String : r(4) = f.Get_Time_String : r(5) = 0 : r(6) = 4.8
                r(7) = "mg/l" : r(8) = "" : r(9) = "0" : r(10) = Anwender : r(11) = "NUV0400" : r(12) = 2 : r(13) = True : r(14) = 5.0
                r(15) = 0.5 : r(16) = "" : r(17) = "" : r(20) = 0.48 : r(21) = False
                t.Rows.Add(r)
                f._Quariria_DB_Manager.Add_To_Quariria_Database(t)
                ' The IQK applications are switched off on the UI thread before the window opens.
                f._Software.ShowIQKAnwendungen = False
            End Sub)
        Dim Texte As New List(Of String)
        Dim Timer As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            Auf(Sub() f.mnIQK.PerformClick())
            Dim q As frmIQK = Offen(Of frmIQK)()
            Auf(Sub()
                    q.lstAuswahl.SelectedItem = Anwender
                    ' Evaluation index 2 is chosen with the operator's single measurement.
                    q.lstAuswertung.SelectedIndex = 2
                    InDatei(Pfad)
                    q.cmdPrint.PerformClick()
                End Sub)
            ' The deviation label is taken from the language table, so the check holds in any
            ' language.
            Assert.Contains(Auf(Function() f._lang.GetLangVal("frmIQK", "Stdabw")) & " = 0", Drucktext(Pfad))
        Finally
            Auf(Sub()
                    Timer.Stop()
                    f._Software.ShowIQKAnwendungen = Vorher
                End Sub)
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>The factor of a new LOT from the zero solution measured twice (57.6 / A).</summary>
    Private Function FaktorBestimmen(ByVal f As frmUVIS) As frmCola_Faktor
        Auf(Sub() f.mnColaFaktor.PerformClick())
        Dim c As frmCola_Faktor = Offen(Of frmCola_Faktor)()
        Auf(Sub()
                c.cmdNeu.PerformClick()
                c.txt2a.Text = "A1" : c.txt2b.Text = "B1" : c.txt3.Text = "C1" : c.txt4.Text = "D1"
            End Sub)
        Dim Texte As New List(Of String)
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        ' Both zero measurements read 0.576, so the factor becomes 57.6 / 0.576 = 100.
        Messen(Sub() c.cmdFaktorMessen.PerformClick(), "10", Nothing, 0.576, 0.576)
        ' The timer has collected the messages of the measurement and is stopped before saving.
        Auf(Sub() t.Stop())
        Auf(Sub() c.cmdSave.PerformClick())
        Return c
    End Function

    <Fact>
    Public Sub PhosphateFactorIsDeterminedAndStoredInThePhotometer()
        Dim f As frmUVIS = Verbinden()
        Dim Nr As String = FreieNummer()
        Try
            Dim c As frmCola_Faktor = FaktorBestimmen(f)
            Assert.StartsWith("Factor : 100 ", Auf(Function() c.lblFaktor.Text))
            ' The current length of the error log is noted, so only entries written from here on
            ' are checked.
            Dim Fehler As Integer = Fehlerlog.Length
            Dim Texte As New List(Of String)
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
            Auf(Sub()
                    Beantworte(Of frmSaveMethod)(Sub(d)
                                                     d.lstNummer.Text = Nr
                                                     d.cmdSpeichern.PerformClick()
                                                 End Sub)
                    c.cmdSpeichern.PerformClick()
                End Sub)
            Auf(Sub() t.Stop())
            Dim Satz() As String = Methoden.First(Function(l) l.StartsWith(Nr & ";")).Split(";"c)
            ' The record holds the wavelength 720 at 4, the unit at 8, the formula at 9 and the
            ' factor 100 at 12.
            Assert.Equal({"720", "mg/100ml", "H3PO4", "100.0"}, {Satz(4), Satz(8), Satz(9), Satz(12)})
            ' Saving without a calibration window as caller is no error.
            Assert.DoesNotContain("SaveProtocol", Fehlerlog.Substring(Math.Min(Fehler, Fehlerlog.Length)))
        Finally
            Aufraeumen()
            Auf(Sub() f._Com1.DelMet(Nr))
        End Try
    End Sub

    <Fact>
    Public Sub PhosphateSampleIsMeasuredWithTheLatestFactor()
        Dim f As frmUVIS = Verbinden()
        Try
            FaktorBestimmen(f)
            ' The factor window is closed before the measuring window is opened.
            Aufraeumen()
            Auf(Sub() f.mnColaMessen.PerformClick())
            Dim m As frmCola_Messen = Offen(Of frmCola_Messen)()
            Auf(Sub() m.txtBezeichnung.Text = "Cola" & DateTime.Now.Ticks.ToString(CI))
            ' With factor 100, the absorbance of 0.288 gives 100 · 0.288 = 28.8.
            Messen(Sub() m.cmdProbeMessen.PerformClick(), "10", Nothing, 0.288)
            Assert.Contains(": 28.8 (", Auf(Function() m.lblErgebnis.Text))
            Dim o As frmOnline = Offen(Of frmOnline)()
            Dim Zeile() As Object = Auf(Function() CType(o.Grid1.Rows(o.Grid1.Rows.Count - 1).DataBoundItem, DataRowView).Row.ItemArray)
            ' The result row has number 977, the value 28.8 and the unit.
            Assert.Equal({"977", "28.8", "mg/100ml"}, {Zeile(0).ToString, Zeile(6).ToString, Zeile(7).ToString})
            ' A list sample of type 1 (syrup) needs a weight typed in: it stays in the list unmeasured.
            Auf(Sub()
                    ' A list sample of type 1 with weight 0. The batch list is cleared again in
                    ' Finally.
                    f.Batch_List.Tables(0).Rows.Add(Nothing, "Sirup", 1, "", False, 0, 0, "")
                    m.chkUseList.Checked = True
                    m.cmdProbeMessen.PerformClick()
                End Sub)
            ' The syrup sample is still the only entry, so it was not measured.
            Assert.Equal({"Sirup"}, Auf(Function() f.Batch_List.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(1).ToString).ToArray))
        Finally
            Auf(Sub() f.Batch_List.Tables(0).Rows.Clear())
            Aufraeumen()
        End Try
    End Sub

    ''' <summary>
    ''' Concentrations typed from the last row up with a decimal comma (German settings), the
    ''' last one below 1: going back to the last row fixes the table and allows measuring.
    ''' </summary>
    <Fact>
    Public Sub CalibrationTypedWithADecimalCommaAllowsMeasuring()
        Dim f As frmUVIS = Main()
        ' The culture is saved here and restored in Finally, so the invariant-number tests are not
        ' affected.
        Dim Kultur As Globalization.CultureInfo = Auf(Function() Application.CurrentCulture)
        Try
            Auf(Sub()
                    ' The culture is set before the window opens, so the window parses with commas
                    ' from the start.
                    Application.CurrentCulture = New Globalization.CultureInfo("de-DE")
                    f.mnMethode.PerformClick()
                End Sub)
            Dim s As frmStatistik = Offen(Of frmStatistik)()
            Dim Werte() As String = {"0", "0,2", "0,4", "0,6", "0,8"}
            Assert.True(Auf(Function()
                                s.lstAnzahl.SelectedIndex = 0
                                ' The rows are typed from row 4 up to row 0. Each Tippe commits
                                ' the row typed before it.
                                For i As Integer = 4 To 0 Step -1
                                    Tippe(s.Grid1, i, 2, Werte(i))
                                Next
                                ' Going back to row 4 commits row 0's "0". The enabled state of
                                ' the measure button is read in the same UI call.
                                s.Grid1.CurrentCell = s.Grid1.Rows(4).Cells(2)
                                Return s.cmdMessen.Enabled
                            End Function))
        Finally
            Aufraeumen()
            Auf(Sub() Application.CurrentCulture = Kultur)
        End Try
    End Sub

End Class
