Imports System.Runtime.InteropServices.Marshal

Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Standard setup. It fills the blank from the rack, or from the left or right rinse vessel,
    ''' reads the raw zero values of the photometer at the method wavelength (set in
    ''' BeginAutosamplerSequence) and then starts the sample loop over Start to Ende.
    ''' </summary>
    Private Sub Measure()

        Try

            '=====  küvetten vorhanden? Informationen eingeben
            If Not PrepareStart() Then
                Exit Sub
            End If

            '=====  Zu Leerbecher fahren oder Leerwert bei bestimmten Rack-Position einlesen
            If rbtNULLTeller.Checked = True Then

                NullPos = CInt(Val(Me.txtNullpos.Text))
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullPos") & " (Pos. " & NullPos.ToString(CI) & ")"

                '=====  in Gefäß Null gehen
                If Not GeheZuPosition(NullPos) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(1) : Exit Sub

                '=====  Unterkante der Nadel 5 mm unter OK eintauchen
                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(2) : Exit Sub

                '=====  Nullprobe pumpen
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(3) : Exit Sub

                '=====  Nadel wieder hochfahren
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(4) : Exit Sub

            Else

                If rbtNULLLinks.Checked = True Then
                    '=====  Zum Spülgefäß fahren
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullLinks")
                    If Not Send_GeheSpülgefäß_Links() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                Else
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullRechts")
                    If Not Send_GeheSpülgefäß_Rechts() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(5) : Exit Sub

                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(6) : Exit Sub

                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(7) : Exit Sub

                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(8) : Exit Sub

            End If 'if_rbtNULLTeller

            '=====  ggf. Luftpolster pumpen
            If chkLuftIndikator.Checked Then
                lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                If Not Pumpen(1) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(9) : Exit Sub
            End If

            lblStatus.Text = String.Empty
            lblStatus.Refresh()

            '=====  Leerreferenzküvette einsetzen
            If Not chkLuft.Checked Then
                If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then HaltMeasurement() : Exit Sub
            End If

            'LastCell holen
            LastCell = MyParent._Com1.GetCuvette

            '=====  Leerwert messen: Rohwerte von Referenz- und Messkanal, GetExt rechnet damit
            lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Messen")
            lblStatus.Refresh()
            ZeroRefRaw = MyParent._Com1.GetNewRefRawValue()
            ZeroMeasRaw = MyParent._Com1.GetNewMeasRawValue()

            'Massives Lese-Problem => Abbruch
            If Not MyParent._Com1.Status Then
                Zeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Zeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                HaltMeasurement()
                Exit Sub
            End If
            If MyParent._Software.Abbrechen Then MessungAbbrechen(10) : Exit Sub

            lblStatus.Text = String.Empty
            lblStatus.Refresh()

            ' The blank takes one step of the progress bar, ahead of the sample positions.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else : ProgressBar1.Value = 0
            End If

            ' BeginAutosamplerSequence has already set the wavelength.
            Measure2(Start, Ende, False)

        Catch ex As Exception
            WriteError("Sub Measure", ex)
            HaltMeasurement()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the single-wavelength sequence over rack positions myStart to myEnde, skipping NullPos.
    ''' Each position is approached, filled, measured, saved and optionally rinsed. The device
    ''' wavelength is set first only when SetWL is True.
    ''' </summary>
    Private Sub Measure2(ByVal myStart As Integer, ByVal myEnde As Integer, ByVal SetWL As Boolean)

        Try

            'PauseButton aktivieren
            cmdPause.Enabled = True

            'Messwellenlänge einstellen
            If SetWL Then MyParent._Com1.GoToW(lstWellenlänge.Text.Trim, True, True)

            Dim i As Integer

            For i = myStart To myEnde

                ' Reset for every position, so a row without a standard, a blank position or a
                ' position past the list never inherits the previous row's nominal value and
                ' tolerance.
                StandardMeasurement.NominalValue = 0
                StandardMeasurement.Tolerance = 0

                'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                SetPauseButton()

                'erst wird geschaut, ob überhaupt eine Probenliste vorhanden ist (nicht nur, kein neuer Leerbecher ist erreicht)
                If Me.SampleList.Rows.Count > 0 Then
                    '------------------------------------------------------------------------------------------
                    'DIESES Array wird nicht immer erfolgreich ausgelesen: Bei großen Messungen, meist aber gegen Ende!
                    'dann (Try) Probenname mit String.Empty, Dilution auf 0 setzen
                    If PresentRowPos <= (Me.SampleList.Rows.Count - 1) Then
                        ' Row layout used here: column 1 is the sample name, 2 the dilution, 4 the
                        ' standard flag, 5 the nominal value and 6 the tolerance. A DBNull or
                        ' non-numeric cell makes CInt or CDbl throw, and the Catch then stops the
                        ' whole sequence, not just this position.
                        Probenname = Me.SampleList.Rows(PresentRowPos).Item(1).ToString

                        Verdünnungsfaktor = CInt(Me.SampleList.Rows(PresentRowPos).Item(2))

                        'Standard eingestellt?
                        If CInt(Me.SampleList.Rows(PresentRowPos).Item(4)) <> 0 Then
                            'Wert für Standardmessung aus Array
                            StandardMeasurement.NominalValue = CDbl(Me.SampleList.Rows(PresentRowPos).Item(5))
                            StandardMeasurement.Tolerance = CDbl(Me.SampleList.Rows(PresentRowPos).Item(6))
                        End If

                    Else
                        ' Past the last row of the list there is no name and the dilution is 0.
                        ' PresentRowPos still advances every iteration, including the blank
                        ' position, so rows and rack positions keep moving in step.
                        Probenname = String.Empty
                        Verdünnungsfaktor = 0
                    End If
                    '------------------------------------------------------------------------------------------
                Else
                    Probenname = String.Empty
                End If

                '======  Leerbecher überspringen
                If i <> NullPos Then

                    'Status
                    If Probenname <> String.Empty Then
                        'Probename wurde aus Datei ausgelesen
                        Me.lblMainStatus.Text = "Pos. " & i.ToString(CI) & " / " & Probenname
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    Else
                        Me.lblMainStatus.Text = "Pos. " & i.ToString(CI)
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI)
                        ' From here on Probenname is never empty, so a position without a name
                        ' from the list is saved under its "Pos. n" label.
                        Probenname = lblMainStatus.Text
                    End If

                    ' The loop runs on the UI thread, and DoEvents lets Pause and Stop clicks be
                    ' handled. Their flags are read by SetPauseButton and by the Abbrechen checks
                    ' that follow.
                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  in Gefäß i gehen
                    If Not GeheZuPosition(i) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    ' Each checkpoint passes its own number to MessungAbbrechen. The numbers are
                    ' unique across this file, so the step where the stop was noticed can be told
                    ' apart.
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(11) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Unterkante der Nadel 5 mm in Probe eintauchen
                    If Not NadelEintauchen(Tiefe) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(12) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Probe pumpen
                    If Probenname = String.Empty Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI)
                    Else
                        Me.lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    End If

                    If Probenname = String.Empty Then Probenname = i.ToString(CI)
                    If Not Pumpen(Pumpzeit) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(13) : Exit Sub

                    '=====  Nadel wieder hochfahren
                    If Not NadelHochfahren() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(14) : Exit Sub

                    Application.DoEvents()
                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  ggf. Luftpolster pumpen
                    If chkLuftIndikator.Checked Then
                        ' This runs after the needle has been raised, so this short pump pulse is
                        ' made with the needle out of the sample.
                        If Not Pumpen(1) Then
                            System.Media.SystemSounds.Exclamation.Play()
                            Exit Sub
                        End If
                        If MyParent._Software.Abbrechen Then MessungAbbrechen(15) : Exit Sub
                    End If

                    '====  Status
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Messen")
                    lblStatus.Refresh()

                    'Nullküvette bereitstellen, wenn 1. Messung
                    If i = myStart Then
                        ' The sample cuvette is requested only once, at the first position of the
                        ' range. This block sits inside the NullPos check, so if myStart is the
                        ' blank position the request is never made.
                        Dim sMessage As String = String.Empty
                        If chkLuft.Checked Then sMessage = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                        If Not MyParent.InsertSampleCuvetteInPhotometer(sMessage) Then HaltMeasurement() : Return
                    End If

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '====  Messung durchführen
                    SampRefRaw = MyParent._Com1.GetNewRefRawValue()
                    SampMeasRaw = MyParent._Com1.GetNewMeasRawValue()

                    '===   berechnet lblExt und gibt Messwert in lblResult aus
                    Ext = GetExt()

                    '=====   Speichern und Anzeigen 
                    SaveResult(i, Probenname)

                    '=====  Ende Messung in Probe?
                    If i < myEnde Then
                        'Nadelspülung bei Intervall?
                        If chkNadelspülen.Checked Then
                            If Not NadelSpülen(Tiefe) Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                            If MyParent._Software.Abbrechen Then MessungAbbrechen(16) : Exit Sub
                        End If
                    Else
                        'Letzte Messung: Probe immer spülen?
                        If Not chkNach.Checked And chkNadelspülen.Checked = True Then
                            If Not NadelSpülen(Tiefe) Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                            If MyParent._Software.Abbrechen Then MessungAbbrechen(17) : Exit Sub
                        End If
                    End If

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(18) : Exit Sub

                    lblStatus.Text = String.Empty
                    lblStatus.Refresh()

                End If 'If i <> NullPos

                '********************* ENDE-Messung in Probe i ************************

                'mache weiter mit nächster Probe (bei Datenbank)
                PresentRowPos += 1

                'ProgressBar aktualisieren
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ' Setting Value above Maximum throws in Windows Forms, so the bar wraps to 0
                    ' once it is full.
                    ProgressBar1.Value += 1
                Else : ProgressBar1.Value = 0
                End If

                ' PresentRowPos has already moved on, so the row index points at the next position
                ' when the run pauses here. This method pauses on PauseType 1, while
                ' MeasureMultiWL2 pauses on PauseType 3.
                If MyParent._Software.PauseType = 1 Then SetPauseMode(i) : Exit Sub

                'Wenn Autosampler gestoppt wurde => Stop Button drücken
                If StopAutosampler Then
                    'Bei Absturzerkennung
                    Me.StandardFailedPos = i
                    'OK-Button drücken
                    cmdStop_Click(New Object(), New EventArgs())
                    Exit Sub
                End If

                '=====  nächste Probe messen...
            Next

            ' Reached only after every position has been handled. Pauses, stops, aborts and device
            ' failures all leave the method before this point.
            EndAutosamplerSequence(Tiefe, Pumpzeit)


        Catch ex As Exception
            ' The range and the row index are logged so the failing position and list row can be
            ' traced.
            WriteError("Sub Measure2, myStart = " & myStart.ToString(CI) & _
                           ", myEnde = " & myEnde.ToString(CI) & ", PresentRowPos = " & PresentRowPos.ToString(CI), ex)
            HaltMeasurement()
        End Try

        ' Only reached when the loop runs through or an exception is caught. Every Exit Sub and
        ' Return above leaves the method first, so on those paths the progress bar stays visible
        ' and MessungLäuft keeps its value.
        ProgressBar1.Visible = False
        MessungLäuft = False

    End Sub

    ''' <summary>
    ''' Handles multi-wavelength setup. It fills the blank from the rack, or from the left or right
    ''' rinse vessel, then measures the blank at all wavelengths and starts the sample loop over
    ''' Start to Ende.
    ''' </summary>
    Private Sub MeasureMultiWL()

        Try

            'Multiformat
            If Me.MultiWLFenster.rbtSAK.Checked Then
                ' In SAK format the decimal count is fixed at 1 in both windows, and the field is
                ' locked so it cannot be changed for this run.
                MultiWLFenster.txtDezimalen.Text = "1"
                MultiWLFenster.txtDezimalen.Enabled = False
                Me.txtDezimalen.Text = "1"
            End If

            '=====  küvetten vorhanden? Informationen eingeben
            If Not PrepareStart() Then
                Exit Sub
            End If

            '=====  Zu Leerbecher fahren oder Leerwert bei bestimmten Rack-Position einlesen
            If rbtNULLTeller.Checked = True Then

                '=======   Nullküvette auf Teller

                NullPos = CInt(Val(Me.txtNullpos.Text))
                ' Val reads the leading number and CInt rounds it. "12" gives 12, "3.7" gives 4,
                ' and text with no leading digits gives 0.
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullPos") & " (Pos. " & NullPos.ToString(CI) & ")"

                '=====  in Gefäß Null gehen
                If Not GeheZuPosition(NullPos) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(19) : Exit Sub

                '=====  Unterkante der Nadel 5 mm unter OK eintauchen
                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(20) : Exit Sub

                '=====  Nullprobe pumpen
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(21) : Exit Sub

                '=====  Nadel wieder hochfahren
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(22) : Exit Sub

            Else

                '=======    Messung Null bei Up und Down Probe

                If rbtNULLLinks.Checked = True Then
                    '=====  Zum Spülgefäß fahren
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullLinks")
                    ' The blank is taken from the rinse vessel, and NullPos is not set on this
                    ' path.
                    If Not Send_GeheSpülgefäß_Links() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                Else
                    '=====  Zum Spülgefäß fahren
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullRechts")
                    If Not Send_GeheSpülgefäß_Rechts() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                End If

                If MyParent._Software.Abbrechen Then MessungAbbrechen(23) : Exit Sub

                '=====  Unterkante der Nadel 5 mm unter OK eintauchen
                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(24) : Exit Sub

                '=====  Nullprobe pumpen
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(25) : Exit Sub

                '=====  Nadel wieder hochfahren
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(26) : Exit Sub

            End If 'if_rbtNULLTeller

            '=====  ggf. Luftpolster pumpen
            If chkLuftIndikator.Checked Then
                lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                If Not Pumpen(1) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(27) : Exit Sub
            End If

            lblStatus.Text = String.Empty
            lblStatus.Refresh()

            '=====  Leerreferenzküvette einsetzen
            If Not chkLuft.Checked Then
                ' With chkLuft checked no zero cuvette is requested before the blank.
                If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then HaltMeasurement() : Exit Sub
            End If

            'LastCell holen
            LastCell = MyParent._Com1.GetCuvette

            'Leerwert bei allen Wellenlängen messen
            MultiWLFenster.IncrCounter()
            MultiWLFenster.MultiWLMessungNull()

            Application.DoEvents()

            'Massives Lese-Problem => wenn KEINE Wellenlänge messbar war => Abbruch
            If Not MyParent._Com1.Status Then
                Zeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Zeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                HaltMeasurement()
                Exit Sub
            End If

            ' The blank takes one step of the progress bar, ahead of the sample positions.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else : ProgressBar1.Value = 0
            End If

            MeasureMultiWL2(Start, Ende)

        Catch ex As Exception
            WriteError("Sub MeasureMultiWL", ex)
            HaltMeasurement()
        End Try

    End Sub

    ''' <summary>
    ''' Sample loop for the multi-wavelength mode. Dilution, standard and sample name go to
    ''' MultiWLFenster, which does the measuring and shows the results.
    ''' </summary>
    Private Sub MeasureMultiWL2(ByVal myStart As Integer, ByVal myEnde As Integer)

        Try

            'PauseButton aktivieren
            cmdPause.Enabled = True

            Dim i As Integer
            For i = myStart To myEnde

                StandardMeasurement.NominalValue = 0
                StandardMeasurement.Tolerance = 0

                'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                SetPauseButton()

                'erst wird geschaut, ob überhaupt eine Probenliste vorhanden ist (nicht nur, kein neuer Leerbecher ist erreicht)
                If Me.SampleList.Rows.Count > 0 Then
                    '------------------------------------------------------------------------------------------
                    'DIESES Array wird nicht immer erfolgreich ausgelesen: Bei großen Messungen, meist aber gegen Ende!
                    'dann (Try) Probenname mit String.Empty, Dilution auf 0 setzen
                    If PresentRowPos <= (Me.SampleList.Rows.Count - 1) Then
                        Probenname = Me.SampleList.Rows(PresentRowPos).Item(1).ToString

                        Verdünnungsfaktor = CInt(Me.SampleList.Rows(PresentRowPos).Item(2))

                        'Standard eingestellt?
                        If CInt(Me.SampleList.Rows(PresentRowPos).Item(4)) <> 0 Then
                            'Wert für Standardmessung aus Array
                            StandardMeasurement.NominalValue = CDbl(Me.SampleList.Rows(PresentRowPos).Item(5))
                            StandardMeasurement.Tolerance = CDbl(Me.SampleList.Rows(PresentRowPos).Item(6))
                        End If

                    Else
                        Probenname = String.Empty
                        Verdünnungsfaktor = 0
                    End If
                    '------------------------------------------------------------------------------------------
                Else
                    ' Unlike in Measure2, the dilution is also reset here when the list is empty,
                    ' so MultiWLFenster gets 0 rather than an older factor.
                    Probenname = String.Empty
                    Verdünnungsfaktor = 0
                End If

                'Dilution an MultiWLMessungProbe weitergeben und Informationen in Messwerteformular anzeigen
                MultiWLFenster.Autosampler_Dilution = Verdünnungsfaktor
                'über Standard kann nachgedacht werden....
                'das Formular MultiWLFenster kennt aber keine dynamische Anzahl von Standards in der DB
                'aktuell ist der Autosampler als dritter Standard geführt...

                MultiWLFenster.Autosampler_Standard = StandardMeasurement

                'Leerbecher überspringen
                If i <> NullPos Then

                    'Status
                    If Probenname <> String.Empty Then
                        'Probename wurde aus Datei ausgelesen
                        Me.lblMainStatus.Text = "Pos. " & i.ToString(CI) & " / " & Probenname
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    Else
                        Me.lblMainStatus.Text = "Pos. " & i.ToString(CI)
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI)
                        Probenname = lblMainStatus.Text
                    End If

                    '=====  in Gefäß i gehen
                    If Not GeheZuPosition(i) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(28) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Unterkante der Nadel 5 mm in Probe eintauchen
                    If Not NadelEintauchen(Tiefe) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(29) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Probe pumpen
                    If Probenname = String.Empty Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI)
                    Else
                        Me.lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    End If

                    If Probenname = String.Empty Then Probenname = i.ToString(CI)
                    If Not Pumpen(Pumpzeit) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(30) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Nadel wieder hochfahren
                    If Not NadelHochfahren() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                    If MyParent._Software.Abbrechen Then MessungAbbrechen(31) : Exit Sub

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  ggf. Luftpolster pumpen
                    If chkLuftIndikator.Checked Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                        If Not Pumpen(1) Then
                            System.Media.SystemSounds.Exclamation.Play()
                            Exit Sub
                        End If
                        If MyParent._Software.Abbrechen Then MessungAbbrechen(32) : Exit Sub

                        Application.DoEvents()
                        'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                        SetPauseButton()

                    End If

                    '====  Status
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Messen")
                    lblStatus.Refresh()

                    'Nullküvette bereitstellen, wenn 1. Messung
                    If i = myStart Then
                        Dim sMessage As String = String.Empty
                        If chkLuft.Checked Then sMessage = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                        If Not MyParent.InsertSampleCuvetteInPhotometer(sMessage) Then HaltMeasurement() : Exit Sub
                    End If

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    '=====  Measure Multi WL
                    '=====  Counter hochzählen

                    If i > myStart Then
                        ' The first position uses the counter step made before the blank
                        ' measurement in MeasureMultiWL, so only later positions advance it.
                        MultiWLFenster.IncrCounter()
                    End If
                    'Probenname übergeben
                    MultiWLFenster.txtProbe.Text = Probenname
                    MultiWLFenster.MultiWLMessungProbe()

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    'blende die Meß- und Statuswerte (Probe, Result...) beim Messen aus
                    lblExt.Text = String.Empty
                    lblResult.Text = String.Empty
                    lblEinheit.Text = String.Empty

                    Label8.Text = MultiWLFenster.lblResult.Text

                    '=====  Ende Messung in Probe?
                    If i < myEnde Then
                        'Nadelspülung bei Intervall?
                        If chkNadelspülen.Checked Then
                            ' There is no stop check right after this rinse. A stop requested
                            ' during the rinse is noticed at the check after the next
                            ' SetPauseButton.
                            If Not NadelSpülen(Tiefe) Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    Else
                        'Letzte Messung: Probe immer spülen?
                        If chkNach.Checked = False And chkNadelspülen.Checked = True Then
                            If Not NadelSpülen(Tiefe) Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    End If

                    Application.DoEvents()

                    'kann MessungPause aktiv sein ? Dann Button=>Start anzeigen und warten, bis Button-Funktion Na_Pause=0 setzt
                    SetPauseButton()

                    If MyParent._Software.Abbrechen Then MessungAbbrechen(33) : Exit Sub

                    lblStatus.Text = String.Empty
                    lblStatus.Refresh()

                End If 'i <> NullPos

                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else : ProgressBar1.Value = 0
                End If

                'mache weiter mit nächster Probe (bei Datenbank)
                PresentRowPos += 1

                'Messungenpause, wenn nach jeder Messung auseinandersetzen 
                If MyParent._Software.PauseType = 3 Then SetPauseMode(i) : Exit Sub

                'Wenn Autosampler gestoppt wurde => Stop Button drücken
                If StopAutosampler Then
                    'Bei Absturzerkennung
                    Me.StandardFailedPos = i
                    'OK-Button drücken
                    cmdStop_Click(New Object(), New EventArgs())
                    Exit Sub
                End If

                '=====  nächste Probe messen...
            Next

            EndAutosamplerSequence(Tiefe, Pumpzeit)
            ' Once the run ends, the multi-wavelength results window is brought to the front.
            MultiWLFenster.BringToFront()

        Catch ex As Exception
            WriteError("Sub MeasureMultiWL2, myStart = " & myStart.ToString(CI) & _
                            ", myEnde = " & myEnde.ToString(CI) & ", PresentRowPos = " & PresentRowPos.ToString(CI), ex)
            HaltMeasurement()
        End Try

        ProgressBar1.Visible = False
        MessungLäuft = False

    End Sub

    ''' <summary>
    ''' Colour mode setup. It fills and measures the blank as a zero scan, marks the zero for the
    ''' current cell in FarbenFenster, then starts MeasureColor2. When PRESENTER_VERSION is defined
    ''' the body is compiled out and the method does nothing.
    ''' </summary>
    Private Sub MeasureColor()

#If Not PRESENTER_VERSION Then
        Try

            '=====  küvetten vorhanden? Informationen eingeben
            If Not PrepareStart() Then
                Exit Sub
            End If

            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then Exit Sub

            Dim Mnr As String
            Dim WinStr As String = String.Empty
            Mnr = String.Empty

            '=====  02.09.2013 Bei der Messung von Blindwerten, die als Initialisierung der Sequenz (aktuell) starten
            ' wird Turbidity(?) nicht gemesssen, auch ein Nenner wird nicht initialisiert (nicht Null)
            ' also: Tur ausschalten und Nenner vorher berechnen
            Dim offn As Integer = 0
            '=====  02.09.2013


            MyParent.mnScannen.Enabled = False
            MyParent.mnNeuScannen.Enabled = False

            'LastCell holen
            Mnr = MyParent._Com1.GetCuvette.Trim

            '=====  Zu Leerbecher fahren oder Leerwert bei bestimmten Rack-Position einlesen
            If rbtNULLTeller.Checked = True Then

                '=========  in Gefäß Null gehen

                NullPos = CInt(Val(Me.txtNullpos.Text))

                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullPos") & " (Pos. " & NullPos.ToString(CI) & ")"

                '=====  in Gefäß Null gehen
                If Not GeheZuPosition(NullPos) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(34) : Exit Sub

                '=====  Unterkante der Nadel 5 mm unter OK eintauchen
                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(35) : Exit Sub

                '=====  Nullprobe pumpen
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(36) : Exit Sub

                '=====  Nadel wieder hochfahren
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(37) : Exit Sub

            Else

                '=====  Messung Null bei Up und Down Probe

                If rbtNULLLinks.Checked = True Then

                    '=====  Zum Spülgefäß fahren
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullLinks")
                    If Not Send_GeheSpülgefäß_Links() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                Else
                    '=====  Zum Spülgefäß fahren
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullRechts")
                    If Not Send_GeheSpülgefäß_Rechts() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(38) : Exit Sub


                '=====  Unterkante der Nadel 5 mm unter OK eintauchen
                If Not NadelEintauchen(Tiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(39) : Exit Sub

                '=====  Nullprobe pumpen
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")
                If Not Pumpen(Pumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(40) : Exit Sub

                '=====  Nadel wieder hochfahren
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(41) : Exit Sub

            End If 'if_rbtNULLTeller

            '=====  ggf. Luftpolster pumpen
            If chkLuftIndikator.Checked Then
                lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                If Not Pumpen(1) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If
                If MyParent._Software.Abbrechen Then MessungAbbrechen(42) : Exit Sub
            End If

            '======  Nullreferenz einsetzen
            Mnr = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
            ' Mnr is reused for several texts in turn: the cuvette, the prompt, the wait text and
            ' the scan replies.
            MyParent._MNMessage.txtLabel.Text = Mnr
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()
            ' The flag is cleared just before the prompt, so the check after WaitForCuvette only
            ' sees a cancel made while waiting for the cuvette.
            MyParent._Software.Abbrechen = False

            MyParent._MNMessage.Show()

            MyParent._MNMessage.BringToFront()
            ' This blocks until the cuvette is inserted or the wait ends. The returned text
            ' decides below whether the run continues.
            WinStr = MyParent._Com1.WaitForCuvette(False, False)


            ' This reads as (WinStr = "OK") = False, so it is true whenever WaitForCuvette
            ' returned anything other than "OK". For example, WinStr "OK" gives True = False,
            ' which is False, and the run goes on.
            If WinStr = "OK" = False Or MyParent._Software.Abbrechen Then
                MyParent.HaltMeasurement(True)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            MyParent._MNMessage.Hide()

            'LastCell holen
            LastCell = MyParent._Com1.GetCuvette

            MyParent._MNMessage.Hide()

            If MyParent._Software.Abbrechen Then MyParent.HaltMeasurement(True) : ProgressBar1.Visible = False : Exit Sub

            Mnr = MyParent._lang.GetLangVal("General", "Wartenfenster")
            MyParent._MNMessage.txtLabel.Text = Mnr
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length

            'Text für Warte-/Meßfenster
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            lblStatus.Text = MyParent._lang.GetLangVal("General", "NullScanDurchfuehren")


            ' The turbidity zero is taken before the zero scan. The comment further down says the
            ' denominators are computed in GetZeroValue.
            MyParent._Turbidimeter.GetZeroValue()

            ' The device is moved to the start of the scan range before the zero scan from 360 to
            ' 830.
            MyParent._Com1.GoToW("360", True, True)
            Mnr = MyParent._Com1.GetZeroScan("360", "830", String.Empty)

            'Massives Lese-Problem => wenn KEINE Wellenlänge messbar war => Abbruch
            If Not MyParent._Com1.Status Then
                MyParent.HaltMeasurement(True)
                Mnr = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Mnr, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                MyParent.mnScannen.Enabled = True
                Exit Sub
            End If

            Mnr = MyParent._Com1.GetZeroScanRawValue
            ' InStr counts from 1 but Substring counts from 0, so the kept text starts two
            ' characters after the first space. For "X 9abc", InStr gives 2, offn is 3 and Scan(0)
            ' becomes "abc". With no space, InStr gives 0, offn is 1, and only the first character
            ' is dropped. A reply shorter than offn makes Substring throw, and the Catch below
            ' then halts the run.
            offn = InStr(1, Mnr, " ") + 1
            Mnr = Mnr.Substring(offn)

            ' Scan(0) keeps the zero scan text after the prefix has been cut off.
            Scan(0) = Mnr

            ' Only one of these blocks can match. A LastCell that matches none of the compared
            ' values leaves every zero flag and label unchanged.
            If LastCell = "10" Then
                FarbenFenster.lblCal10.Font = New Font("Arial", 10, FontStyle.Bold)
                FarbenFenster.lblCal10.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)

                FarbenFenster.NullIsMeasured.NN10 = True
            End If

            If LastCell = "14" Then
                FarbenFenster.lblCal14.Font = New Font("Arial", 10, FontStyle.Bold)
                FarbenFenster.lblCal14.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)

                FarbenFenster.NullIsMeasured.NN14 = True
            End If


            If LastCell = "20" Then
                FarbenFenster.lblCal20.Font = New Font("Arial", 10, FontStyle.Bold)
                FarbenFenster.lblCal20.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)

                FarbenFenster.NullIsMeasured.NN20 = True
            End If


            If LastCell = "40" Then
                FarbenFenster.lblCal40.Font = New Font("Arial", 10, FontStyle.Bold)
                FarbenFenster.lblCal40.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)

                FarbenFenster.NullIsMeasured.NN40 = True
            End If

            If LastCell = "50" Then
                FarbenFenster.lblCal50.Font = New Font("Arial", 10, FontStyle.Bold)
                FarbenFenster.lblCal50.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)

                FarbenFenster.NullIsMeasured.NN50 = True
            End If

            If MyParent._Software.Abbrechen Then MyParent.HaltMeasurement(True) : ProgressBar1.Visible = False : Exit Sub

            'Massives Lese-Problem => wenn KEINE Wellenlänge messbar war => Abbruch
            If Not MyParent._Com1.Status Then
                Zeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Zeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                HaltMeasurement()
                Exit Sub
            End If

            'Berechnung Nenner und Nenner Control wird in der Sub GetZeroValue() durchgeführt

            'Measure Color
            ProgressBar1.Value = 0
            MeasureColor2(Start, Ende)

        Catch ex As Exception
            WriteError("Sub MeasureColor", ex)
            HaltMeasurement()
        End Try

#End If

    End Sub

End Class
