' Runs one colour measurement on the photometer and turns it into results. MeasureScan checks the
' sample name and the method-specific input, decides whether a zero (blank) reading has to be
' taken, and prepares the calculation helpers before it calls IntegralMessung. IntegralMessung can
' take a zero scan with the blank cuvette, then always takes a sample scan, stores the two raw
' scan strings in Scan(0) and Scan(1), and passes them to SplitResult and Scanauswertung. The two
' methods share form-level state: FirstCuvette, CuvetteIsSet, NullIstSchonDa, Messzaehler, the
' NullIsMeasured flags and the form's Abbrechen flag, which ends the DoEvents wait loops.
' GetCuvetteFromLabel reads back the cuvette size from the label colour that IntegralMessung sets
' after a zero scan.
Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    Private Sub MeasureScan()

        Application.UseWaitCursor = True

        Dim MyColor As System.Drawing.Color
        MyColor = System.Drawing.Color.Navy
        lblErgebnis1.ForeColor = MyColor


        Dim ComWait As String
        Dim KuevettenProblem As Boolean

        ' Every Return inside this Try also skips Enablen and the final focus call below, so each
        ' early exit must leave the form usable on its own, usually through HaltMeasurement and
        ' clearing chkUseList.
        Try

            CuvetteIsSet = False


            ' For list index 13, CheckICUMSA must pass before anything else runs. If it fails,
            ' txtICUMSA is cleared and focused, and the list run is switched off so the next list
            ' entry is not started.
            If lstFarbmessung.SelectedIndex = 13 Then

                If CheckICUMSA() = False Then
                    MyParent.HaltMeasurement(True)
                    txtICUMSA.Text = String.Empty
                    txtICUMSA.Focus()
                    chkUseList.Checked = False
                    Return
                End If

            End If

            lblErgebnis1.Text = String.Empty


            ' When the sample box still holds the prompt text (the language value plus " !"), no
            ' name was entered. The prompt is written back and fully selected so the user can type
            ' over it.
            If txtProbe.Text = MyParent._lang.GetLangVal("General", "ProbenBez") & " !" Then
                MyParent.HaltMeasurement(True)
                AlterName = String.Empty
                txtProbe.Text = MyParent._lang.GetLangVal("General", "ProbenBez") & " !"
                txtProbe.SelectionStart = 0
                txtProbe.SelectionLength = txtProbe.Text.Length
                txtProbe.Focus()
                chkUseList.Checked = False
                Return
            End If

            ' An empty name is refused when _Software.IsSave is set. Otherwise the sample is
            ' auto-named from TestZaehler, which starts at 1 if it is still 0.
            If txtProbe.Text = String.Empty Then
                If MyParent._Software.IsSave Then
                    MyParent.HaltMeasurement(True)
                    AlterName = String.Empty
                    txtProbe.Text = MyParent._lang.GetLangVal("General", "ProbenBez") & " !"
                    txtProbe.SelectionStart = 0
                    txtProbe.SelectionLength = txtProbe.Text.Length
                    txtProbe.Focus()
                    chkUseList.Checked = False
                    Return
                Else
                    If TestZaehler = 0 Then
                        TestZaehler = 1
                    End If
                    txtProbe.Text = TestZaehler.ToString(CI)
                End If
            Else

                ' TestZaehler counts each named run. If the name equals AlterName, a suffix is
                ' added: AlterName "A" with TestZaehler going from 2 to 3 gives "A-3".
                TestZaehler = TestZaehler + 1

                If AlterName = txtProbe.Text Then
                    txtProbe.Text &= "-" & TestZaehler.ToString(CI)
                End If

            End If


            'ICUMSA ?
            If lstFarbmessung.SelectedIndex = 12 Then
                ' Or evaluates both sides. Val returns 0 for text that does not start with a
                ' number, so "abc" is rejected here just like an empty box or "0".
                If txtICUMSA.Text = String.Empty Or Val(txtICUMSA.Text) <= 0 Then
                    MyParent.HaltMeasurement(True)
                    AlterName = String.Empty
                    txtICUMSA.Focus()
                    chkUseList.Checked = False
                    Return
                End If
            End If
            'ICUMSA Method PhEur ?
            If lstFarbmessung.SelectedIndex = 11 Then
                ' Only 0 to 14 inclusive is accepted, for example "7.5" passes and "15" or "-1" is
                ' rejected. Unlike the check above, the box is also cleared.
                If txtICUMSA.Text = String.Empty Or Val(txtICUMSA.Text) < 0 Or Val(txtICUMSA.Text) > 14 Then
                    MyParent.HaltMeasurement(True)
                    txtICUMSA.Text = String.Empty
                    txtICUMSA.Focus()
                    chkUseList.Checked = False
                    Return
                End If
            End If

            ' The RGB display controls are hidden while measuring and shown again near the end of
            ' the Try, but only after a run that gets that far.
            If chkRGB.Checked = False Then
                cmdShowColor.Visible = False
                chkLAB.Visible = False
            End If

            ' NullIstSchonDa is set below only when the user confirms a cuvette that is already in
            ' place. IntegralMessung then skips its blank-cuvette prompt.
            NullIstSchonDa = False

            ' Only with cuvette identification switched off is the instrument asked which cuvette
            ' is mounted. A reply whose first character has code 8 is handled as "40".
            If chkKuevettenkennung.Checked = False Then
                'Nullwerte aufnehmen vorhanden ?
                KuevettenProblem = True
                ComWait = MyParent._Com1.GetCuvette()
                If Asc(ComWait) = 8 Then
                    ComWait = "40"
                End If
                ' For a known size, a stored zero array with upper bound 1 forces chkNeu1 on and
                ' clears KuevettenProblem. Any other reply, or a size without such an array,
                ' leaves the flag set and the question below is skipped.
                Select Case ComWait
                    Case "2"
                        If Nullwerte.MM2.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                    Case "10"
                        If Nullwerte.MM10.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                    Case "14"
                        If Nullwerte.MM14.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                    Case "20"
                        If Nullwerte.MM20.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                    Case "40"
                        If Nullwerte.MM40.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                    Case "50"
                        If Nullwerte.MM50.GetUpperBound(0) = 1 Then
                            chkNeu1.Checked = True
                            KuevettenProblem = False
                        End If
                End Select


                ' The user is asked whether to go on with the mounted cuvette. The message key is
                ' built from "MessageBox ProbeVorhanden", with "2" appended while chkNeu1 is
                ' unchecked.
                If KuevettenProblem = False Then
                    Dim Antwort As Integer = 0
                    Dim CuvetteCode As String = ComWait
                    'Null-Kuevette gesetzt, Wertaufnahme runterfahren 13.05.2016
                    ComWait = "MessageBox ProbeVorhanden"
                    If chkNeu1.Checked = False Then
                        ComWait &= "2"
                    End If

                    ComWait = MyParent._lang.GetLangVal("General", ComWait)
                    Antwort = MessageBox.Show(ComWait, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' Answering No cancels the whole run and puts the form back into its start
                    ' state with the scan menu enabled.
                    If Antwort = DialogResult.No Then
                        MyParent.HaltMeasurement(True)
                        MyParent.mnScannen.Enabled = True
                        SetStartCondition(0)
                        chkUseList.Checked = False
                        Return
                    Else

                        ' Answering Yes records the mounted cuvette as FirstCuvette and sets
                        ' CuvetteIsSet. IntegralMessung then skips the blank prompt and wait, as
                        ' long as the cuvette read there still matches FirstCuvette.
                        CuvetteIsSet = True
                        FirstCuvette = CuvetteCode
                        KuevettenProblem = True

                        NullIstSchonDa = True

                    End If
                End If

            End If

            ' The frmSelectColor dialog is shown only while PhEurColor still holds -99. Because it
            ' is set to 1 before the dialog opens, the dialog appears once even if the user
            ' cancels.
            If lstFarbmessung.SelectedIndex = 16 And MyParent._Color_Settings.PhEurColor = -99 Then

                Application.UseWaitCursor = False

                MyParent._Color_Settings.PhEurColor = 1
                Dim PhEurResult As DialogResult = DialogResult.None

                Using PhEurMethod As New frmSelectColor
                    PhEurMethod.SetMyParent = MyParent
                    PhEurResult = PhEurMethod.ShowDialog()

                    Application.UseWaitCursor = True

                End Using

                ' These results end the run without calling HaltMeasurement. Nothing has been sent
                ' to the instrument at this point.
                If PhEurResult = DialogResult.Abort Or PhEurResult = DialogResult.Cancel Or PhEurResult = DialogResult.Ignore _
                  Or PhEurResult = DialogResult.No Then
                    Return
                End If

            End If

            ' A new zero reading restarts the count at 1 and puts sentinels into both slots of
            ' EBC, ASBC and ICUMSA. A plain run only increments Messzaehler, which later decides
            ' between slot 0 and slot 1 (VarPos).
            If chkNeu1.Checked = True Then
                'ich messe NN bzw. ersetze vorhandene, also Messzaehler = 1, kein Delta
                'Work-Around, falls Messzaehler eine höhere Zahl hat und -99-Werte darüber liegen. 13.05.2016
                Messzaehler = 1
                EBC(0) = -9999
                EBC(1) = -9999
                ASBC(0) = -9999
                ASBC(1) = -9999
                ICUMSA(0) = -99
                ICUMSA(1) = -99

            ElseIf chkNeu1.Checked = False Then
                'es wird gemessen, also Schleifenzähler erhöhen.
                Messzaehler = Messzaehler + 1
            End If

            ' Controls stay disabled for the long hardware sequence. Enablen below is reached
            ' after a normal run or after a caught exception.
            Disablen()


            ' Both preparation steps must succeed before scanning. A failure beeps, halts the run
            ' and writes the reason through _Writer.Save_Message.
            If Not PrepareIntegral() Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                chkUseList.Checked = False
                MyParent._Writer.Save_Message = " - clsFarbe_Tools, MeasureScan : method PrepareIntegrail FAILED!"
                Return
            End If

            ' IsCalculated is cleared so the results of the previous sample are not taken as
            ' current.
            IsCalculated = False
            Label1.Text = String.Empty

            If Not PrepareCieLab() Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                chkUseList.Checked = False
                MyParent._Writer.Save_Message = " - clsFarbe_Tools, MeasureScan : method PrepareCieLab FAILED!"
                Return
            End If

            ' The light type must be set on Farbrechner before the scan is evaluated.
            Farbrechner.Color_Type = AktuellesLicht

            ' The hardware sequence runs only when Opener is Nothing. Otherwise the validation
            ' above runs but no scan is taken.
            If Opener Is Nothing Then IntegralMessung()

            If chkRGB.Checked = True Then
                cmdShowColor.Visible = True
                chkLAB.Visible = True
            End If

        Catch ex As Exception
            ' Exceptions are logged and the measurement is halted. Execution then continues to
            ' Enablen, unlike the early Returns above.
            WriteError("clsFarbe_Tools, Sub MeasureScan", ex)
            MyParent.HaltMeasurement(True)
        End Try

        Enablen()

        txtProbe.Focus()

    End Sub


    ''' <summary>
    ''' Takes the optional zero scan and then the sample scan in one blocking sequence. Between
    ''' steps it waits for the user in modal-like loops that pump messages with
    ''' Application.DoEvents.
    ''' </summary>
    Private Sub IntegralMessung()

        ' Without an instrument connection the method returns before touching the progress bar or
        ' the menus.
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
            Exit Sub
        End If

        Dim Wavelength, Antwort As String

        Wavelength = String.Empty
        Antwort = String.Empty
        Dim Korrektur As Integer = 0
        ' In flow-cell mode no cuvette is inserted or removed. The user pumps the liquid and
        ' confirms with cmdWeiter, and the cuvette size is read straight from the instrument.
        Dim Isflow As Boolean = MyParent._Color_Settings.FlowCellMode
        Dim KuevettenProblem As Boolean = False

        Truebung = 0
        'Nullwerte bei NullKontrolle aufnehmen !
        '#### Start ProgressBar Werte aufnehmen #####
        ProgressBar1.Minimum = 0
        ' The maximum matches the number of progress steps: 13 with a zero scan, 9 without. Each
        ' step wraps to 0 at the maximum instead of going past it, because a Value above Maximum
        ' throws ArgumentOutOfRangeException.
        If chkNeu1.Checked = True Then
            ProgressBar1.Maximum = 13
        Else
            ProgressBar1.Maximum = 9
        End If
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True

        Dim Temp_Ph() As String
        Dim NextValue As Integer

        Try

            'falls ein Lesegerät angeschlossen ist, dieses abschalten, damit fortfliegende Messung vermieden wird.

            Antwort = MyParent._Com1.StopBarCode
            ' StopBarCode is called first so a barcode reader cannot start another measurement. A
            ' failed Status then aborts with the PhotometerError text.
            If Not MyParent._Com1.Status Then
                MyParent.HaltMeasurement(True)
                Antwort = MyParent._lang.GetLangVal("General", "PhotometerError") ' 02.06.2016
                MessageBox.Show(Antwort, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProgressBar1.Visible = False
                MyParent.ToolStripProgressBar1.Visible = False
                SetStartCondition(0)
                Exit Sub
            End If
            '### Value + 1 ###
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If
            '### Value + 1 ENDE ###

            MyParent.mnScannen.Enabled = False
            MyParent.mnNeuScannen.Enabled = False

            ' If the previous scan did not end at position "830", a new zero reading is forced and
            ' chkNeu1 is locked on.
            If "830" <> MyParent._Com1.Last_Wave_Length_Position And Counter > 0 Then ' Counter > 0 disables ErrorMessage at first ever call of IntegralMessung - 09.08.2011

                chkNeu1.Checked = True
                chkNeu1.Enabled = False
                Wavelength = MyParent._lang.GetLangVal("clsRemoteControl", "WaveLengthChanged")

                MessageBox.Show(Wavelength, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

            If chkNeu1.Checked = True Then

                ' A different cuvette size than the one confirmed in MeasureScan clears
                ' CuvetteIsSet, so the blank step below is carried out again.
                Wavelength = MyParent._Com1.GetCuvette()
                If Asc(Wavelength) = 8 Then Wavelength = "40"

                If FirstCuvette <> String.Empty Then
                    If Wavelength <> FirstCuvette Then
                        CuvetteIsSet = False
                    End If
                End If

                If CuvetteIsSet = False Then

                    ' The blank-cuvette prompt is shown only if the user did not already confirm a
                    ' cuvette in MeasureScan. _Software.Abbrechen is cleared first, so only a
                    ' cancel made during this prompt stops the run.
                    If NullIstSchonDa = False Then
                        Wavelength = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
                        MyParent._MNMessage.txtLabel.Text = Wavelength
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._Software.Abbrechen = False
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()
                    End If

                    If chkKuevettenkennung.Checked = False Then

                        ' WaitForCuvette must reply "OK". FirstCuvette is then read again from the
                        ' instrument, trimmed, and a code-8 reply is mapped to "40".
                        Antwort = MyParent._Com1.WaitForCuvette(False, False)
                        '### Value + 1 ###
                        If ProgressBar1.Value < ProgressBar1.Maximum Then
                            ProgressBar1.Value += 1
                        Else
                            ProgressBar1.Value = 0
                        End If
                        '### Value + 1 ENDE ###

                        If Antwort <> "OK" Or MyParent._Software.Abbrechen = True Then
                            MyParent.HaltMeasurement(True)
                            ProgressBar1.Visible = False
                            Exit Sub
                        Else
                            FirstCuvette = MyParent._Com1.GetCuvette().Trim
                            If Asc(FirstCuvette) = 8 Then
                                FirstCuvette = "40"
                            End If

                        End If
                    Else
                        ' With cuvette identification on, the loop keeps the UI responsive until
                        ' the form's Abbrechen flag becomes True. cmdWeiter is shown for this, and
                        ' the flag is reset afterwards so the next wait loop starts fresh.
                        cmdWeiter.Visible = True

                        Do
                            Application.DoEvents()
                        Loop Until Abbrechen = True
                        '### Value + 1 ###
                        If ProgressBar1.Value < ProgressBar1.Maximum Then
                            ProgressBar1.Value += 1
                        Else
                            ProgressBar1.Value = 0
                        End If
                        '### Value + 1 ENDE ###
                        cmdWeiter.Visible = False
                        Abbrechen = False
                    End If

                End If
                MyParent._MNMessage.Hide()

                ' KuevettenIndex is taken from FirstCuvette. In identification mode FirstCuvette
                ' still holds the value from MeasureScan or from an earlier run.
                KuevettenIndex = GetKuevettenIndex(FirstCuvette)

                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If

                If MyParent._Software.Abbrechen = True Then
                    MyParent.HaltMeasurement(True)

                    ProgressBar1.Visible = False
                    Exit Sub
                End If

                Wavelength = MyParent._lang.GetLangVal("General", "Wartenfenster")
                'progressbar


                MyParent._MNMessage.txtLabel.Text = Wavelength
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()



                '### Value + 1 ###
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
                '### Value + 1 ENDE ###
                MyParent._Turbidimeter.GetZeroValue()

                MyParent._Com1.GoToW("360", StartWL, True, True)

                Wavelength = MyParent._Com1.GetZeroScan("360", "830", Chr(0)) 'nullscan 

                '### Value + 1 ###

                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
                '### Value + 1 ENDE ###

                If MyParent._Com1.Status = False Then
                    MyParent.HaltMeasurement(True)
                    Wavelength = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(Wavelength, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.mnScannen.Enabled = True
                    SetStartCondition(0)
                    Exit Sub
                End If
                '### Value + 1 ###
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
                '### Value + 1 ENDE ###

                Wavelength = MyParent._Com1.GetZeroScanRawValue()
                ' InStr is 1-based and Substring is 0-based, so the kept text starts at the second
                ' character after the first space. With no space, InStr returns 0 and only the
                ' first character is dropped.
                Korrektur = InStr(1, Wavelength, " ") + 1

                Wavelength = Wavelength.Substring(Korrektur)
                ' Scan(0) holds the zero scan and Scan(1) below holds the sample scan. SplitResult
                ' works on both.
                Scan(0) = Wavelength

                ' After the zero scan the blank must be taken out. For a manual cuvette, a failed
                ' RemoveCuvetteFromPhotometer cancels the run. In identification mode and in flow
                ' mode the user confirms through cmdWeiter instead.
                If Isflow = False Then
                    If chkKuevettenkennung.Checked = False Then ' Empty manual cuvette and mount cal-cuvette, then press command key to start calibration. 17.06.2016

                        If Not MyParent.RemoveCuvetteFromPhotometer Then
                            MyParent.HaltMeasurement(True)
                            MyParent.mnScannen.Enabled = True
                            SetStartCondition(0)
                            Exit Sub
                        End If

                    Else

                        cmdWeiter.Visible = True

                        Abbrechen = False
                        MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.BringToFront()
                        MyParent._MNMessage.Show()
                        Do
                            Application.DoEvents()
                        Loop Until Abbrechen = True
                        cmdWeiter.Visible = False
                        Abbrechen = False
                        'end of delarations manual cuvette 
                        MyParent._MNMessage.Hide()


                    End If

                Else

                    cmdWeiter.Visible = True
                    Abbrechen = False
                    MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "ProbePumpen")
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Media.SystemSounds.Asterisk.Play()
                    MyParent._MNMessage.BringToFront()
                    MyParent._MNMessage.Show()

                    Do
                        Application.DoEvents()
                    Loop Until Abbrechen = True
                    cmdWeiter.Visible = False
                    Abbrechen = False
                    MyParent._MNMessage.Hide()
                End If

                ' The calibration label for the measured size is drawn bold in RGB (0,210,0), and
                ' its NullIsMeasured flag is set. GetCuvetteFromLabel relies on exactly this
                ' colour, so both places must change together. A FirstCuvette outside the six
                ' sizes marks nothing.
                If FirstCuvette = "2" Then
                    lblCal2.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal2.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN2 = True
                End If
                If FirstCuvette = "10" Then
                    lblCal10.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal10.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN10 = True
                End If
                If FirstCuvette = "14" Then
                    lblCal14.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal14.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN14 = True
                End If
                If FirstCuvette = "20" Then
                    lblCal20.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal20.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN20 = True
                End If
                If FirstCuvette = "40" Then
                    lblCal40.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal40.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN40 = True
                End If
                If FirstCuvette = "50" Then
                    lblCal50.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                    lblCal50.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0)
                    NullIsMeasured.NN50 = True
                End If


                '### Value + 1 ###
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
                '### Value + 1 ENDE ###
            End If

            'Emergency cleanup - 29.04.2011
            If MyParent._Software.Abbrechen = True Then
                MyParent.HaltMeasurement(True)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            ' The sample prompt adds the sample name on a second line so the user inserts the
            ' right sample.
            Wavelength = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            Wavelength = Wavelength & vbCrLf & txtProbe.Text
            MyParent._MNMessage.txtLabel.Text = Wavelength
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()


            ' The sample cuvette size comes from WaitForCuvette plus GetCuvette for manual
            ' cuvettes, from the green labels in identification mode, and from GetCuvette in flow
            ' mode.
            If Isflow = False Then
                If chkKuevettenkennung.Checked = False Then 'cuvette detection is deactivated

                    Wavelength = MyParent._Com1.WaitForCuvette(False, False)
                    '### Value + 1 ###
                    If ProgressBar1.Value < ProgressBar1.Maximum Then
                        ProgressBar1.Value += 1
                    Else
                        ProgressBar1.Value = 0
                    End If
                    '### Value + 1 ENDE ###
                    If Wavelength <> "OK" Or MyParent._Software.Abbrechen = True Then
                        MyParent.HaltMeasurement(True)
                        MyParent.mnScannen.Enabled = True
                        SetStartCondition(0)
                        Exit Sub
                    Else
                        Wavelength = MyParent._Com1.GetCuvette()
                        If Asc(Wavelength) = 8 Then
                            Wavelength = "40"
                        End If
                    End If
                Else 'cuvette detection is activated

                    cmdWeiter.Visible = True

                    Abbrechen = False
                    Do
                        Application.DoEvents()
                    Loop Until Abbrechen = True
                    '### Value + 1 ###
                    If ProgressBar1.Value < ProgressBar1.Maximum Then
                        ProgressBar1.Value += 1
                    Else
                        ProgressBar1.Value = 0
                    End If
                    '### Value + 1 ENDE ###
                    cmdWeiter.Visible = False
                    Abbrechen = False
                    ' GetCuvetteFromLabel returns the first green label in the order 2, 10, 14,
                    ' 20, 40, 50. With several sizes zeroed in one session, the smallest of them
                    ' is returned.
                    Wavelength = GetCuvetteFromLabel()
                End If
                MyParent._MNMessage.Hide()
                '### Value + 1 ###
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
                '### Value + 1 ENDE ###
            Else
                Wavelength = MyParent._Com1.GetCuvette()
                If Asc(Wavelength) = 8 Then
                    Wavelength = "40"
                End If
            End If

            '######## added 06.03.2013

            If Wavelength = "2" And Not NullIsMeasured.NN2 Then
                KuevettenProblem = True
            End If
            If Wavelength = "10" And Not NullIsMeasured.NN10 Then
                KuevettenProblem = True
            End If
            If Wavelength = "14" And Not NullIsMeasured.NN14 Then
                KuevettenProblem = True
            End If
            If Wavelength = "20" And Not NullIsMeasured.NN20 Then
                KuevettenProblem = True

            End If
            If Wavelength = "40" And Not NullIsMeasured.NN40 Then
                KuevettenProblem = True
            End If
            If Wavelength = "50" And Not NullIsMeasured.NN50 Then
                KuevettenProblem = True
            End If
            If Wavelength = "0" Then
                KuevettenProblem = True
            End If


            'Fehlerkontrolle, ob KuevettenTyp geaendert -> neue Nullwerte, nur wenn Cal./Dil-Modus nicht ausgewählt
            If KuevettenProblem = True Then

                MyParent.HaltMeasurement(True)

                Wavelength = MyParent._lang.GetLangVal("General", "CuvetteTypeChanged")

                MessageBox.Show(Wavelength, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                MyParent.mnScannen.Enabled = True
                SetStartCondition(1)
                chkNeu1.Checked = False
                Exit Sub
            End If

            ' FirstCuvette now follows the sample cuvette, so the next run's comparison in the
            ' zero part uses this size.
            FirstCuvette = Wavelength
            'Kuevette wurde wieder geaendert 17.06.2016
            KuevettenIndex = GetKuevettenIndex(FirstCuvette)


            'end of added 06.03.2013

            If FirstCuvette = "0" Or FirstCuvette = String.Empty Then

                FirstCuvette = Wavelength
                KuevettenIndex = GetKuevettenIndex(FirstCuvette)

            End If

            '### Value + 1 ###
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If
            '### Value + 1 ENDE ###

            'Emergency cleanup - 29.04.2011
            If MyParent._Software.Abbrechen = True Then
                MyParent.HaltMeasurement(True)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            Wavelength = MyParent._lang.GetLangVal("General", "Wartenfenster")
            'progressbar


            MyParent._MNMessage.txtLabel.Text = Wavelength
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()



            ' This GoToW overload is called without StartWL. The sample scan then covers the same
            ' 360 to 830 range as the zero scan.
            MyParent._Com1.GoToW("360", True, True)
            '### Value + 1 ###
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If
            '### Value + 1 ENDE ###

            Wavelength = MyParent._Com1.GetZeroScan("360", "830", Chr(0)) ' - 24.05.2011

            If MyParent._Com1.Status = False Then
                MyParent.HaltMeasurement(True)
                Wavelength = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Wavelength, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                MyParent.mnScannen.Enabled = True
                SetStartCondition(0)
                Exit Sub
            End If
            '### Value + 1 ###
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If
            '#### Value + 1 ENDE
            Wavelength = MyParent._Com1.GetZeroScanRawValue()
            ' Turbidity is read only for the "14" cuvette. For all other sizes Truebung keeps the
            ' 0 set at the start of the method.
            If FirstCuvette = "14" Then
                Truebung = MyParent._Turbidimeter.Get_NTU
            End If


            Korrektur = InStr(1, Wavelength, " ") + 1

            Wavelength = Wavelength.Substring(Korrektur)

            Scan(1) = Wavelength
            '### Value + 1 ###
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If
            '### Value + 1 ENDE ###

            If Isflow = False Then

                ' A failed removal here only beeps. The sample scan has already been taken, so
                ' evaluation goes on.
                If chkKuevettenkennung.Checked = False Then

                    If Not MyParent.RemoveCuvetteFromPhotometer Then
                        System.Media.SystemSounds.Hand.Play()
                    End If

                Else

                    cmdWeiter.Visible = True
                    Abbrechen = False
                    MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Media.SystemSounds.Asterisk.Play()
                    MyParent._MNMessage.BringToFront()
                    MyParent._MNMessage.Show()
                    Do
                        Application.DoEvents()
                    Loop Until Abbrechen = True
                    cmdWeiter.Visible = False
                    Abbrechen = False

                    'end of declartions
                    MyParent._MNMessage.Hide()

                End If
            End If

            ' CuvetteIsSet is cleared so the next run asks again about the mounted cuvette.
            CuvetteIsSet = False
            SplitResult()
            VarPos = 0

            ' VarPos picks the result slot. It is 0 for a reference, and 1 only with chkDelta on
            ' and a repeat run: the second plain run has Messzaehler 2, which gives VarPos 1.
            If RefIsSelected = True Then
                VarPos = 0
            Else
                If chkDelta.Checked = True And Messzaehler > 1 Then
                    VarPos = 1
                Else
                    VarPos = 0
                End If
            End If

            ' pH and temperature keep the sentinel -99 unless list index 20 supplies them below.
            pHWert(VarPos) = -99

            wTemperatur(VarPos) = -99


            '########################## Check is ICUMSA measurement, then get temperature and set pH
            If lstFarbmessung.SelectedIndex = 20 Then

                'for backward compatibility
                If txtICUMSA.Text.IndexOf(";", StringComparison.CurrentCulture) > -1 Then

                    Temp_Ph = txtICUMSA.Text.Split(";"c)

                Else

                    Temp_Ph = txtICUMSA.Text.Split("/"c)

                End If

                Temp_Ph(0) = Temp_Ph(0).Replace(",", ".")
                wTemperatur(VarPos) = Math.Round(Val(Temp_Ph(0)), 1)
                Temp_Ph(1) = Temp_Ph(1).Replace(",", ".")
                pHWert(VarPos) = Math.Round(Val(Temp_Ph(1)), 1)

            End If

            ' All four Faerbung entries of the chosen slot (indexes 0 to 3) are reset to -99
            ' before Scanauswertung fills them.
            NextValue = 0

            Do
                Faerbung(VarPos)(NextValue) = -99
                NextValue += 1
            Loop Until NextValue > 3

            Scanauswertung(VarPos)


        Catch ex As Exception

            WriteError("clsFarbe_Tools, Sub Integralmessung", ex)
            MyParent.HaltMeasurement(True)
        End Try

        ' This cleanup runs after normal completion or a caught exception. The early Exit Sub
        ' paths skip it, which is why they hide ProgressBar1 or call SetStartCondition themselves.
        ProgressBar1.Visible = False
        MyParent._MNMessage.Hide()
        MyParent._Perform_Scan = False


        MyParent.mnScannen.Enabled = True
        MyParent.mnNeuScannen.Enabled = True

        ' A finished run ends with HaltMeasurement(False), while the failure paths call it with
        ' True.
        MyParent.HaltMeasurement(False)

    End Sub

    ''' <summary>
    ''' Works out the cuvette size from the calibration labels rather than from the instrument. Each
    ''' size is checked for the exact green that IntegralMessung sets, and an empty string is
    ''' returned when no label is green.
    ''' </summary>
    Private Function GetCuvetteFromLabel() As String

        If lblCal2.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "2"
        End If

        If lblCal10.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "10"
        End If

        If lblCal14.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "14"
        End If

        If lblCal20.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "20"
        End If

        If lblCal40.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "40"
        End If

        If lblCal50.ForeColor = System.Drawing.Color.FromArgb(0, 210, 0) Then
            Return "50"
        End If

        Return String.Empty

    End Function

End Class
