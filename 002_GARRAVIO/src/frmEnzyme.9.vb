' Runs the enzymatic test form from input check to result. cmdOK_Click checks the description,
' sample list, connection, wavelength, device and table. It then sizes the progress bar and the
' per-row LastMeasurment slots and hands control to one of the Enzymmessung routines. During a run
' it shares the flags MessungLäuft, Beenden, StopWait, StartWatch and Abbrechen with the stop,
' continue and stopwatch buttons. Formel_7 turns a blank row and the sample row after it into
' result strings in dtMessErgebnis. Printing and copying need IsCalculated, office export goes
' through CheckFields and MakeDataSet, and simulation fills fixed readings and then calls the
' calculate handler.
#Region " Imports "

Imports System.Windows.Forms
Imports System.Data.OracleClient
Imports System.Globalization
Imports System.Drawing.Printing
Imports System.Text
Imports System.Media
#End Region

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Parent-Formular
    'Kulturinfo

    'Messergebnisse
    'Datenset für Protokollziele

    'Protokollname

#Region " Declare general "

    'Für Errormeldungen

    'Für die Messung

    'Für die Unterbrechung der Messung per Handstopuhr
    'Signal für läuft/stop

#End Region

#Region " Declare for printing "

#End Region

#Region " Declare for multiple measurements "

#End Region

#Region " Declare for Parameters "

#End Region

#Region " Declare for IsSaved "
#End Region

    'Das letzte Druckformular

#Region " Controls "

#End Region

#Region " Declare for methods "

    ''' <summary>
    ''' Formel_7 reads a blank at Row and its sample at Row + 1 in dtMessErgebnis. Columns 5 and 6
    ''' hold the two readings, and column 8 gets their difference. Row must point at the blank and
    ''' Row + 1 must exist; otherwise Rows(Row) throws and the Catch logs the row number.
    ''' </summary>
    Private Sub Formel_7(ByVal Row As Integer)

        Try

            'LACTATBESTIMMUNG
            Dim DiffProbe As Double = 0
            Dim DiffBlank As Double = 0

            'Absorptionsdifferenz Blank
            drMessErgebnis = dtMessErgebnis.Rows(Row)
            ' Missing readings are stored back into the row as 0 before the subtraction. For
            ' example, readings 0.111 and 0.177 give DiffBlank = 0.066.
            If drMessErgebnis(5) Is DBNull.Value Then
                drMessErgebnis(5) = 0
            End If
            If drMessErgebnis(6) Is DBNull.Value Then
                drMessErgebnis(6) = 0
            End If
            DiffBlank = CDbl(drMessErgebnis(6)) - CDbl(drMessErgebnis(5))
            drMessErgebnis(8) = Math.Round(DiffBlank, 4)

            'Absorptionsdifferenz Probe
            Row += 1
            ' From here on Row names the sample row, so the cell colouring, Status(Row) and the
            ' Catch message all use the incremented value.
            drMessErgebnis = dtMessErgebnis.Rows(Row)
            If drMessErgebnis(5) Is DBNull.Value Then
                drMessErgebnis(5) = 0
            End If
            If drMessErgebnis(6) Is DBNull.Value Then
                drMessErgebnis(6) = 0
            End If
            DiffProbe = CDbl(drMessErgebnis(6)) - CDbl(drMessErgebnis(5))

            ' Worked example: sample readings 0.141 and 0.675 give 0.534. Against the blank
            ' difference of 0.066 that leaves 0.468, the value stored in column 8.
            DiffProbe -= DiffBlank
            drMessErgebnis(8) = Math.Round(DiffProbe, 4)

            ' A negative net difference sets Status 3 and one below 0.1 sets Status 6, both with a
            ' red cell. A value of 0.1 or more turns the cell black and leaves Status(Row)
            ' unchanged.
            If DiffProbe < 0 Then
                Grid1.Rows(Row).Cells(8).Style.ForeColor = Color.Red
                Status(Row) = 3
            ElseIf DiffProbe < 0.1 Then
                Grid1.Rows(Row).Cells(8).Style.ForeColor = Color.Red
                Status(Row) = 6
            Else
                Grid1.Rows(Row).Cells(8).Style.ForeColor = Color.Black
            End If

            'Einwaage
            If Grid1.Rows(Row).Cells(2).Value Is DBNull.Value Then Grid1.Rows(Row).Cells(2).Value = 0
            'Probenmengen
            If Grid1.Rows(Row).Cells(3).Value Is DBNull.Value Then Grid1.Rows(Row).Cells(3).Value = 0.1

            'Verdünnung
            If Grid1.Rows(Row).Cells(4).Value Is DBNull.Value Then Grid1.Rows(Row).Cells(4).Value = 1

            ' The defaults written just above (weight 0, volume 0.1, dilution 1) mean these three
            ' reads never meet DBNull. The defaults also stay visible in the grid.
            Einwaage = Grid1.Rows(Row).Cells(2).Value
            Volumen = Grid1.Rows(Row).Cells(3).Value
            Verdünnung = Grid1.Rows(Row).Cells(4).Value

            ' fF1 switches to F2 only for TestID 9 when chkMonohydrat is both enabled and checked.
            ' It feeds the next step: Verdünnung × fF1 × difference / (Epsilon × 0.1 × Volumen /
            ' ProbeVolumen(0)), rounded to 4 places, which becomes Result_3. That value is then
            ' divided by 10. When Einwaage > 0 it becomes value / Einwaage × 100; for example, 2.5
            ' becomes 0.25, and with Einwaage 5 gives 5.
            Dim fF1 As Double = F1
            If TestID = 9 And chkMonohydrat.Enabled And chkMonohydrat.Checked Then
                fF1 = F2
            End If

            'Absorptionsdifferenz Probe

            DiffProbe = Math.Round((Verdünnung * fF1 * DiffProbe) / (Epsilon * 0.1 * Volumen / ProbeVolumen(0)), 4)

            'g/L
            drMessErgebnis("Result_3") = DiffProbe.ToString(CI) & " " & rbtUnit3.Text

            'Einheit auf mg/10ml
            DiffProbe /= 10

            'Einwaage
            If Einwaage > 0 Then DiffProbe = Math.Round(DiffProbe / Einwaage * 100, 4)

            'mg/100g
            drMessErgebnis("Result_1") = DiffProbe.ToString(CI) & " " & rbtUnit1.Text
            'mg/10ml
            drMessErgebnis("Result_2") = DiffProbe.ToString(CI) & " " & rbtUnit2.Text

            ' The checked unit button decides which result string goes into column 10 and which
            ' Unit code (1, 2 or 3) is stored. If none is checked, both keep their earlier values.
            If rbtUnit1.Checked Then
                drMessErgebnis(10) = Me.drMessErgebnis("Result_1")
                drMessErgebnis("Unit") = 1
            End If

            If rbtUnit2.Checked Then
                drMessErgebnis(10) = Me.drMessErgebnis("Result_2")
                drMessErgebnis("Unit") = 2
            End If

            If rbtUnit3.Checked Then
                drMessErgebnis(10) = Me.drMessErgebnis("Result_3")
                drMessErgebnis("Unit") = 3
            End If

        Catch ex As Exception
            ' The error is logged and swallowed, so writes made to the rows before the failure
            ' remain.
            WriteError("Sub Formel_7, Row = " & Row.ToString(CI), ex)
        End Try

    End Sub

#End Region

#Region " cmd "

    Private Sub cmdRechnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRechnen.Click

        ' All calculation goes through SchalterRechnen; cmdSimulation_Click reaches it by calling
        ' this handler directly.
        SchalterRechnen("Sub cmdRechnen_Click")

    End Sub


    Private Sub cmdWeiter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdWeiter.Click

        If UseTempProtokoll Then
            tmpProtokol.Append("cmdWeiter geklickt." & vbNewLine)
        End If

        ' Only the Abbrechen flag is set here. During a run the button is shown only when
        ' chkKennung was checked when cmdOK_Click ran.
        Abbrechen = True
        Me.Grid1.Focus()

    End Sub

    Private Sub cmdStartUhr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStartUhr.Click

        ' Disabling the start button prevents a second start while the stopwatch is running;
        ' cmdStopUhr is shown so the user can end it.
        StartWatch = True
        cmdStartUhr.Enabled = False
        cmdStopUhr.Visible = True

        If UseTempProtokoll Then
            tmpProtokol.Append("Stopuhr gestartet." & vbNewLine)
        End If

        Me.Grid1.Focus()

    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAbbrechen.Click

        Me.Close()

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrint.Click

        Try

            ' Printing needs a finished calculation and a non-empty LastProtokoll; otherwise only
            ' the warning sound plays.
            If Not IsCalculated Or LastProtokoll = String.Empty Then
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' The page counter and LastPrintedRow are reset before each print job.
            LastPrintedRow.Initialize()

            Seite = 0

            Dim Vorschau As Boolean = False
            ' Holding Ctrl shows the print preview first.
            If Control.ModifierKeys = Keys.Control Then Vorschau = True

            ' IsPrinted takes the result of PrintDocumentSub. PrintDocument3 is printed with
            ' Querformat set to False.
            IsPrinted = PrintDocumentSub(PrintDocument3, Vorschau, False)

        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try

    End Sub

    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCopy.Click

        Try

            If Not IsCalculated Then
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' CreateProtokoll(False) rebuilds LastProtokoll from the current results before
            ' copying. With the printer's UseGUID option, a document ID line from WriteGUID is
            ' appended.
            CreateProtokoll(False)

            If LastProtokoll <> String.Empty Then

                If MyParent._Printer.UseGUID Then
                    LastProtokoll = LastProtokoll & vbNewLine & "Document ID : " & MyParent.WriteGUID("MultiEncymaticTestToClipboard", Me.txtInfo.Text)
                End If

                ' Clipboard.SetText throws on an empty string, and the trimmed check also skips
                ' text that is only whitespace.
                If LastProtokoll.Trim.Length > 0 Then Clipboard.SetText(LastProtokoll)

            End If

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try

    End Sub

    Private Sub cmdStopUhr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStopUhr.Click

        ' cmdStop_Click sets StopWait as well, so stopping the whole run also ends a stopwatch
        ' wait.
        StopWait = True

        If UseTempProtokoll Then
            tmpProtokol.Append("Stopuhr angehalten." & vbNewLine)
        End If

        cmdStopUhr.Visible = False
        Me.Grid1.Focus()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        ' Holding Ctrl on OK turns on the temporary protocol. Settings and button events collect
        ' in tmpProtokol, which is copied to the clipboard at the end.
        UseTempProtokoll = False
        If Control.ModifierKeys = Keys.Control Then
            UseTempProtokoll = True
        End If

        ' TrennenWarAktiv records whether the parent's disconnect controls were enabled, so they
        ' are re-enabled after the run on both the normal and the error path.
        Dim TrennenWarAktiv As Boolean = False
        Dim Msg As String = String.Empty
        Try

#Region " Prüfen auf IsSaved "

            ' The start stops here when CheckIfSaved returns False.
            If Not CheckIfSaved() Then Exit Sub

#End Region

#Region " Prüfe, ob irgendwas vergessen wurde "

            SetcontroleColumn(chkKontrolle.Checked)

            txtInfo.Text = txtInfo.Text.Trim

            ' A blank description is marked red and stops the start, as does one equal to
            ' AlterTitel (the description of the last started run). cmdStop_Click clears
            ' AlterTitel, which allows the same text again.
            If txtInfo.Text = String.Empty Or txtInfo.Text = AlterTitel Then
                MyParent.SetControlRed(txtInfo, String.Empty, True)
                Exit Sub
            End If

            ' colSamples is cleared before FillSampleList refills it, so old samples never carry
            ' over.
            colSamples.Clear()

            'Sample Liste initialisieren und füllen
            FillSampleList(False)

            ' With chkManuell checked the automatic run does not start: the wait cursor and run
            ' buttons are reset and focus moves to the checkbox.
            If chkManuell.Checked Then
                Application.UseWaitCursor = False
                cmdWeiter.Visible = False
                cmdStop.Visible = False
                chkManuell.Focus()
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            If Not MyParent.CheckConnection(sender, e) Then
                Application.UseWaitCursor = False
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            'Warnung ausgeben, wenn inkompatibles Gerät angeschlossen ist
            If MyParent._Geraet.IsIncompatible Then
                MyParent.ShowWarnMessage()
            End If

            ' On photometers other than UV/VIS, wavelengths below 340 are refused. A
            ' non-numeric Wellenlänge makes CInt throw, which ends in the Catch below.
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                If CInt(Wellenlänge) < 340 Then

                    Msg = MyParent._lang.GetLangVal("frmEnzyme", "NoUVVIS")

                    MessageBox.Show(Msg, _
                    MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Exit Sub

                End If
            End If

            ' Devices without AllowEnzymaticTests are refused after the wavelength check, with a
            ' localized message.
            If Not MyParent._Geraet.AllowEnzymaticTests Then

                Msg = MyParent._lang.GetLangVal("frmEnzyme", "WrongVIS")

                MessageBox.Show(Msg, _
                MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Exit Sub

            End If


            ' CheckTable reports the bad cell through CellErr (row, column). That cell is selected
            ' so the user can see which input is missing.
            If Not CheckTable() Then
                Grid1.Rows.Item(CellErr(0)).Cells(CellErr(1)).Selected = True
                SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Exit Sub
            End If


#End Region


            ' After StartMeasurement, HaltMeasurement is called on both paths: False after a
            ' normal run and True in the Catch.
            MyParent.StartMeasurement()

            'für die Prüfung auf alle Daten eingegeben
            AlterTitel = txtInfo.Text

            cmdOK.Enabled = False
            Me.Grid1.Focus()

            ' IsFilled is set once a run ends, so the next start clears the grid and resets its
            ' background through PrepareGrid.
            If IsFilled Then PrepareGrid()

            ' Example: 3 parameters and 5 samples give 3 + 15 = 18 measurements, or 36 with
            ' chkDoppel. For list index 27 with chkNurErsterParameter, 36 is halved to 18. This
            ' count becomes the progress bar maximum.
            AnzahlMessungen = AnzahlParameter + AnzahlParameter * AnzahlProben
            If chkDoppel.Checked Then AnzahlMessungen = AnzahlMessungen * 2

            If lstTest.SelectedIndex = 27 AndAlso chkNurErsterParameter.Checked Then
                AnzahlMessungen = AnzahlMessungen / 2
            End If

            Grid1.ClearSelection()

            FirstCuvette = "0"

            MyParent._Geraet.OutOfRange = False

            Application.UseWaitCursor = True
            MyParent._Software.IsBusy = True

            IsCalculated = False

            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Maximum = AnzahlMessungen

            ' Each grid row gets three slots (indices 0 to 2), and every field of each slot starts
            ' at -99.
            ReDim LastMeasurment(Grid1.Rows.Count - 1)

            For i As Integer = 0 To Grid1.Rows.Count - 1
                ReDim LastMeasurment(i)(2)
                LastMeasurment(i).Initialize()
                LastMeasurment(i)(0).Sample = -99
                LastMeasurment(i)(0).Parameter = -99
                LastMeasurment(i)(0).Pos = -99
                LastMeasurment(i)(0).SampleIndex = -99
                LastMeasurment(i)(1).Sample = -99
                LastMeasurment(i)(1).Parameter = -99
                LastMeasurment(i)(1).Pos = -99
                LastMeasurment(i)(1).SampleIndex = -99
                LastMeasurment(i)(2).Sample = -99
                LastMeasurment(i)(2).Parameter = -99
                LastMeasurment(i)(2).Pos = -99
                LastMeasurment(i)(2).SampleIndex = -99
            Next

            ' Ende is 1 for double measurement and 0 otherwise.
            If chkDoppel.Checked Then
                Ende = 1
            Else
                Ende = 0
            End If

            ' MessungLäuft stays True while the chosen measurement routine runs and is cleared on
            ' both exit paths.
            MessungLäuft = True

            Disablen()

            cmdNeuMessen.Visible = True
            cmdNeuMessen.Enabled = False

            ' Beenden and the parent's Abbrechen are cleared before the run; cmdStop_Click sets
            ' both.
            Beenden = False
            MyParent._Software.Abbrechen = False

            If MyParent.btnTrennen.Enabled Then
                TrennenWarAktiv = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            cmdStop.Visible = True

            If chkKennung.Checked Then
                cmdWeiter.Visible = True
            Else
                cmdWeiter.Visible = False
            End If

            If UseTempProtokoll Then
                GetTmpProtokolHeader()
            End If

            ' List indices 13 and 8 use EnzymmessungStaerke. Otherwise fewer than two parameters
            ' use EnzymmessungA. With several parameters, chkEinzeln selects Enzymmessung2; if it
            ' is unchecked, chkNewOrder chooses between EnzymmessungB and EnzymmessungA.
            If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                EnzymmessungStaerke()
            Else
                If AnzahlParameter < 2 Then
                    EnzymmessungA()
                Else
                    If Not chkEinzeln.Checked Then
                        If chkNewOrder.Checked Then
                            EnzymmessungB()
                        Else
                            EnzymmessungA()
                        End If
                    Else
                        Enzymmessung2()
                    End If
                End If
            End If

            IsFilled = True
            MessungLäuft = False

            ' cmdRechnen is offered only when Beenden is still False after the run.
            If Not Beenden Then
                cmdRechnen.Visible = True
            End If

            MyParent.HaltMeasurement(False)

            ' When the stop button is still visible, calling cmdStop_Click here reuses its reset
            ' of flags, buttons and wait cursor.
            If cmdStop.Visible Then cmdStop_Click(sender, e)

            cmdNeuMessen.Visible = False
            cmdWeiter.Visible = False
            cmdStop.Visible = False

        Catch ex As Exception
            ' On error, the run flag is cleared, OK is re-enabled and the controls are enabled
            ' again before the common cleanup below.
            WriteError("Sub cmdOK_Click", ex)
            MessungLäuft = False
            cmdOK.Enabled = True
            MyParent.HaltMeasurement(True)
            Enablen(False)
        End Try

        ' On either path, the disconnect button and menu are restored only if they were enabled
        ' before the run.
        If TrennenWarAktiv Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If

        cmdOK.Enabled = True

        Enablen(False)
        System.Windows.Forms.Application.UseWaitCursor = False

        ' The temporary protocol goes to the clipboard only if it holds text, since SetText
        ' rejects an empty string.
        If UseTempProtokoll Then
            If Me.tmpProtokol.ToString.Trim.Length > 0 Then
                Clipboard.SetText(Me.tmpProtokol.ToString)
            End If
        End If

    End Sub

    Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExcel.Click

        Try

            ' Export needs CheckFields to pass and at least one grid row. IsSaved is set only when
            ' MakeDataSet succeeds; the second SaveOfficeTable argument is True here.
            If Not CheckFields() Or Grid1.Rows.Count < 1 Then
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            If MakeDataSet() Then
                MyParent.SaveOfficeTable(dsInfo, True, MyParent.Export_Data_Path, False)
                IsSaved = True
            End If

        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try

    End Sub

    Private Sub cmdOpenOffice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpenOffice.Click

        Try

            If Not CheckFields() Or Grid1.Rows.Count < 1 Then
                SystemSounds.Hand.Play()
                Exit Sub
            End If

            If MakeDataSet() Then
                ' This matches cmdExcel_Click except that the second SaveOfficeTable argument is
                ' False.
                MyParent.SaveOfficeTable(dsInfo, False, MyParent.Export_Data_Path, False)
                IsSaved = True
            End If

        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try

    End Sub

    Private Sub cmdNeuMessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNeuMessen.Click

        Try

            ' A red back colour marks a repeat reading in progress, and clicks are ignored while
            ' it shows. The colour is restored both after success and in the Catch.
            If cmdNeuMessen.BackColor = Color.Red Then Exit Sub

            System.Windows.Forms.Application.UseWaitCursor = True
            cmdNeuMessen.BackColor = Color.Red

            If UseTempProtokoll Then
                tmpProtokol.Append(" cmdNeuMessen geklickt." & vbNewLine)
            End If

            ' A tmpj below 10 repeats a blank reading through GetBlankValue and CalcBlancExt;
            ' otherwise a sample reading is repeated. The tmp* fields are used as they stand when
            ' the button is clicked.
            If tmpj < 10 Then
                GetBlankValue(tmpParameter, tmpReaktion)
                CalcBlancExt(tmpParameter, tmpReaktion, tmpi)
            Else
                GetSampleValue(tmpProbe, tmpParameter, tmpReaktion)
                CalcSampleExt(tmpProbe, tmpParameter, tmpReaktion, tmpi)
            End If

            cmdNeuMessen.BackColor = Me.BackColor

            System.Windows.Forms.Application.UseWaitCursor = False

        Catch ex As Exception
            WriteError("Sub cmdNeuMessen_Click", ex)
            cmdNeuMessen.BackColor = Me.BackColor
            System.Windows.Forms.Application.UseWaitCursor = False
        End Try

    End Sub

    Private Sub cmdStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStop.Click

        ' StopWait ends a stopwatch wait, and Beenden with the parent's Abbrechen ends the run.
        ' AlterTitel is cleared so the same description can start again.
        StopWait = True
        cmdStopUhr.Visible = False
        Beenden = True
        MyParent._Software.Abbrechen = True
        cmdStop.Visible = False
        cmdWeiter.Visible = False
        cmdNeuMessen.Visible = False
        cmdRechnen.Visible = False
        cmdOK.Visible = True
        cmdOK.Enabled = True
        AlterTitel = String.Empty
        System.Windows.Forms.Application.UseWaitCursor = False
        Enablen(True)

        lblMessung.Text = String.Empty

        If UseTempProtokoll Then
            tmpProtokol.Append("cmdStop geklickt." & vbNewLine)
        End If

    End Sub

    Private Sub cmdInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInfo.Click

        ' Without grid rows, focus moves to lstAnzahl; with no test selected, only the warning
        ' sound plays.
        If Grid1.Rows.Count > 0 Then

            Dim Vorschau As Boolean = False
            If Control.ModifierKeys = Keys.Control Then Vorschau = True

            If lstTest.SelectedIndex < 0 Then
                SystemSounds.Hand.Play()
            Else
                ' TestID above 30 prints PrintDocument2, others PrintDocument1; the return value
                ' is not used here.
                If TestID > 30 Then
                    PrintDocumentSub(PrintDocument2, Vorschau, False)
                Else
                    PrintDocumentSub(PrintDocument1, Vorschau, False)
                End If
            End If

        Else
            lstAnzahl.Focus()
        End If

    End Sub

    Private Sub cmdSimulation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSimulation.Click

        Try

            ' Anfang is the first sample row: rows 0 and 1 are blanks with chkDoppel, and only row
            ' 0 otherwise. With Ctrl held, columns 5 and 7 swap compared with the normal case. For
            ' example, a sample gets 1.135/0.675/0.141 instead of 0.141/0.675/1.135.
            Dim Anfang As Integer = 1

            If Control.ModifierKeys = Keys.Control Then
                If chkDoppel.Checked Then
                    Anfang = 2
                    Grid1.Rows.Item(0).Cells(1).Value = "Leerwert 0 (01234567890123456789)"
                    Grid1.Rows.Item(0).Cells(5).Value = 0.222
                    Grid1.Rows.Item(0).Cells(6).Value = 0.177
                    Grid1.Rows.Item(0).Cells(7).Value = 0.111

                    Grid1.Rows.Item(1).Cells(1).Value = "Leerwert 1 (01234567890123456789)"
                    Grid1.Rows.Item(1).Cells(5).Value = 0.201
                    Grid1.Rows.Item(1).Cells(6).Value = 0.145
                    Grid1.Rows.Item(1).Cells(7).Value = 0.105
                Else
                    Grid1.Rows.Item(0).Cells(1).Value = "Leerwert 1 (01234567890123456789)"
                    Grid1.Rows.Item(0).Cells(5).Value = 0.222
                    Grid1.Rows.Item(0).Cells(6).Value = 0.177
                    Grid1.Rows.Item(0).Cells(7).Value = 0.111
                End If

                For i As Integer = Anfang To Grid1.Rows.Count - 1
                    ' Only rows with text in column 1 receive simulated sample readings.
                    If Grid1.Rows.Item(i).Cells(1).Value.ToString <> String.Empty Then
                        Grid1.Rows.Item(i).Cells(1).Value = "Probe " & i.ToString(CI) & " (01234567890123456789)"
                        Grid1.Rows.Item(i).Cells(5).Value = 1.135
                        Grid1.Rows.Item(i).Cells(6).Value = 0.675
                        Grid1.Rows.Item(i).Cells(7).Value = 0.141
                    End If
                Next
            Else
                If chkDoppel.Checked Then
                    Anfang = 2
                    Grid1.Rows.Item(0).Cells(1).Value = "Leerwert 0 (01234567890123456789)"
                    Grid1.Rows.Item(0).Cells(5).Value = 0.111
                    Grid1.Rows.Item(0).Cells(6).Value = 0.177
                    Grid1.Rows.Item(0).Cells(7).Value = 0.222

                    Grid1.Rows.Item(1).Cells(1).Value = "Leerwert 1 (01234567890123456789)"
                    Grid1.Rows.Item(1).Cells(5).Value = 0.105
                    Grid1.Rows.Item(1).Cells(6).Value = 0.145
                    Grid1.Rows.Item(1).Cells(7).Value = 0.201
                Else
                    Grid1.Rows.Item(0).Cells(1).Value = "Leerwert 0 (01234567890123456789)"
                    Grid1.Rows.Item(0).Cells(5).Value = 0.111
                    Grid1.Rows.Item(0).Cells(6).Value = 0.177
                    Grid1.Rows.Item(0).Cells(7).Value = 0.222
                End If

                For i As Integer = Anfang To Grid1.Rows.Count - 1
                    If Grid1.Rows.Item(i).Cells(1).Value.ToString <> String.Empty Then
                        Grid1.Rows.Item(i).Cells(1).Value = "Probe " & i.ToString(CI) & " (01234567890123456789)"
                        Grid1.Rows.Item(i).Cells(5).Value = 0.141
                        Grid1.Rows.Item(i).Cells(6).Value = 0.675
                        Grid1.Rows.Item(i).Cells(7).Value = 1.135
                    End If
                Next
            End If

            ' IsSimulation is True only during the calculation call. It is reset after the Try,
            ' also when an error was logged.
            IsSimulation = True

            cmdRechnen_Click(sender, e)

        Catch ex As Exception
            WriteError("cmdSimulation_Click", ex)
        End Try

        IsSimulation = False

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Shows the printer dialog for one of the three print documents, or the preview when the
    ''' caller passes True (Ctrl held), and prints it. Returns True when the document went to the
    ''' printer, False when the dialog was cancelled or printing failed.
    ''' </summary>
    Private Function PrintDocumentSub(ByVal Doc As PrintDocument, ByVal Vorschau As Boolean, ByVal Querformat As Boolean) As Boolean
        Try
            ' The dialog gets the orientation, the localized title and the preview flag, and is
            ' disposed by the Using block.
            Using dlg As New clsPrintDialog(Querformat, MyParent._lang.GetLangVal("General", "Enzyme"), Vorschau)
                dlg.SetMyParent = MyParent
                dlg.Print_Document = Doc
                ' A result of Cancel or Abort returns False before the document prints.
                Select Case dlg.Print_Result
                    Case DialogResult.Cancel, DialogResult.Abort
                        Return False
                End Select
                ' The page handlers draw only while Seite counts from 1.
                Seite = 0
                Doc.Print()
            End Using
            Return True
        Catch ex As Exception
            ' The exception is logged with the preview flag and reported to the caller as False.
            WriteError("Function PrintDocumentSub, Vorschau = " & Vorschau.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds dsInfo for the office export: a table with the report head (operator, computer,
    ''' photometer, date, test, order number, wavelength, factors, sample description) and a copy
    ''' of the visible grid columns. Returns False on any error, so nothing is exported.
    ''' </summary>
    Private Function MakeDataSet() As Boolean
        Dim dr As DataRow = Nothing
        Try
            ' The previous dsInfo is disposed before it is replaced. The info table has two string
            ' columns: label and value.
            If dsInfo IsNot Nothing Then dsInfo.Dispose()
            dsInfo = New DataSet
            dsInfo.Locale = CI

            dtInfo = New DataTable(MyParent.CheckTabname("Enzyme_Information"))
            dtInfo.Locale = CI
            dtInfo.Columns.Add("_1", GetType(System.String))
            dtInfo.Columns.Add("_2", GetType(System.String))
            ' Each Kopf row is a pair of label and value; the first row carries an empty value.
            Dim Kopf(,) As String = {{MyParent._lang.GetLangVal("General", "Enzyme"), String.Empty}, _
                {MyParent._lang.GetLangVal("General", "Anwender"), MyParent._MN_User.User_Name}, _
                {MyParent._lang.GetLangVal("General", "Computer"), MyParent._MN_User.Computer_Name}, _
                {MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2"), MyParent._Geraet.Seriennummer}, _
                {MyParent._lang.GetLangVal("General", "Datum"), MyParent.Get_Date_String & ", " & TimeString}, _
                {"Test", lstTest.Text}, _
                {MyParent._lang.GetLangVal("frmEnzyme", "Bestellnummer"), Bestellnummer}, _
                {MyParent._lang.GetLangVal("frmCreateMethod", "WL"), Label10.Text}, _
                {MyParent._lang.GetLangVal("General", "Faktor") & " 1", lblF1.Text}, _
                {MyParent._lang.GetLangVal("General", "Faktor") & " 2", lblF2.Text}, _
                {MyParent._lang.GetLangVal("General", "Faktor") & " 3", lblF3.Text}, _
                {MyParent._lang.GetLangVal("General", "ProbenBez"), txtInfo.Text}}
            For i As Integer = 0 To Kopf.GetUpperBound(0)
                dr = dtInfo.NewRow
                dr(0) = Kopf(i, 0)
                dr(1) = Kopf(i, 1)
                dtInfo.Rows.Add(dr)
            Next
            ' The document ID is added only with UseGUID, as in cmdCopy_Click but with a different
            ' WriteGUID key.
            If MyParent._Printer.UseGUID Then
                dr = dtInfo.NewRow
                dr(0) = "Document ID"
                dr(1) = MyParent.WriteGUID("MultiEncymaticTestToOffice", txtInfo.Text)
                dtInfo.Rows.Add(dr)
            End If
            dsInfo.Tables.Add(dtInfo)

            ' Only visible columns are exported.
            Dim dtDaten As New DataTable(MyParent.CheckTabname("Enzyme_Data"))
            dtDaten.Locale = CI
            For Each Spalte As DataGridViewColumn In Grid1.Columns
                ' Column names pass through CheckTabname. The k-th column of dtDaten matches the
                ' k-th visible grid column, so both loops must skip the same hidden columns.
                If Spalte.Visible Then dtDaten.Columns.Add(MyParent.CheckTabname(Spalte.Name), Spalte.ValueType)
            Next
            For Each Zeile As DataGridViewRow In Grid1.Rows
                dr = dtDaten.NewRow
                Dim k As Integer = 0
                For Each Spalte As DataGridViewColumn In Grid1.Columns
                    If Spalte.Visible Then
                        ' An empty number goes out as -999999, the mark of a missing value that
                        ' the office exports leave as an empty cell.
                        If Zeile.Cells(Spalte.Index).Value Is DBNull.Value AndAlso Spalte.ValueType Is GetType(System.Double) Then
                            dr(k) = -999999
                        Else
                            dr(k) = Zeile.Cells(Spalte.Index).Value
                        End If
                        k += 1
                    End If
                Next
                dtDaten.Rows.Add(dr)
            Next
            dsInfo.Tables.Add(dtDaten)
            Return True
        Catch ex As Exception
            WriteError("Function MakeDataSet", ex)
            Return False
        Finally
            dr = Nothing
        End Try
    End Function

    Private Sub PrepareGrid()

        ' The grid is cleared first, then SetBackground gets 0 for manual mode and 1 otherwise.
        ClearGrid()

        If chkManuell.Checked Then
            SetBackground(0)
        Else
            SetBackground(1)
        End If

    End Sub

    Private Sub GetTmpProtokolHeader()

        Try

            ' One "name = value" line is written per setting, followed by a blank line.
            ' cmdOK_Click calls this once per run, before the measurement routine.
            tmpProtokol.Append("lstTest.SelectedIndex = " & lstTest.SelectedIndex.ToString(CI) & vbNewLine)
            tmpProtokol.Append("chkNewOrder.Checked = " & chkNewOrder.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkEinzeln.Checked = " & chkEinzeln.Checked.ToString & vbNewLine)
            tmpProtokol.Append("lstAnzahl.SelectedIndex = " & lstAnzahl.SelectedIndex.ToString(CI) & vbNewLine)
            tmpProtokol.Append("chkMonohydrat.Checked = " & chkMonohydrat.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkManuell.Checked = " & chkManuell.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkLactose15.Checked = " & chkLactose15.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkUhr.Checked = " & chkUhr.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkKontrolle.Checked = " & chkKontrolle.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkLuft.Checked = " & chkLuft.Checked.ToString & vbNewLine)
            tmpProtokol.Append("chkKennung.Checked = " & chkKennung.Checked.ToString & vbNewLine)
            tmpProtokol.Append("TestID = " & TestID.ToString(CI) & vbNewLine)
            tmpProtokol.Append("tmpName = " & tmpName & vbNewLine)

            tmpProtokol.Append(vbNewLine)

        Catch ex As Exception
            WriteError("Sub GetTmpProtokolHeader", ex)
        End Try

    End Sub

#End Region

End Class
