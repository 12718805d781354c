' Guides the operator through two photometer checks that share the parent form's message window,
' progress bar and serial link `_Com1`: a stray-light test at 220 nm (`Streulicht2`) and a
' multi-wavelength nanocheck test (`NanoCheck`). Both start with `IsCuvetteClear`, which makes
' sure a photometer is connected and the sample position is empty. Each stage then shows a prompt,
' blocks in `WaitForCuvette` until a cuvette is inserted or removed, checks the cuvette code and
' calls `GetZeroValue2` to take readings. The evaluation step reads form-level values such as
' `StreuWert220`, `NanoE1` and `NanoE2`. Stray light ends in the protocol lines `Zeile1` to
' `Zeile5`, while the nanocheck fills the pass/fail arrays `NanoRes1` and `NanoRes2` and hands
' over to `PrintNew`.
Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form
    'Die Klasse stellt Funktionen zum Ändern der Kalibrierwerte und Referenztestwer zur Verfügung

#Region "Streulicht"
    ''' <summary>
    ''' Runs the stray-light test in a fixed order: check the slot is clear, take an air reading at
    ''' 220 nm, wait for the iodide cuvette (code "10"), take a second 220 nm reading, wait for
    ''' removal, then compute the percentage and build the protocol lines. Returns True whenever the
    ''' measurement finishes, even when the limit is exceeded; the pass/fail outcome is only in
    ''' `Zeile5` and `StreuErgb1`. Returns False on cancel, a wrong cuvette, a failed wait or an
    ''' exception.
    ''' </summary>
    Private Function Streulicht2() As Boolean
        Try
            Dim Message As String = String.Empty
            Dim Antwort As String = String.Empty
            Dim Streu As Boolean = False
            Dim Cuv As String = String.Empty
            Dim StreuPro As Double
            Dim Korrekt As Double

            ' The wait cursor is set application-wide, so the success path and the failure returns
            ' below switch it back off.
            Application.UseWaitCursor = True

            ' The protocol lines are cleared first, so a run that aborts early leaves no result
            ' text from an earlier test behind.
            Zeile1 = String.Empty
            Zeile2 = String.Empty
            Zeile3 = String.Empty
            Zeile4 = String.Empty
            Zeile5 = String.Empty

            ' The bar runs from 0 to 11, and each stage sets a fixed value on it rather than
            ' stepping.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 11
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            ' The message window is hidden before the cuvette check, because `IsCuvetteClear`
            ' reuses the same window for its own removal prompt.
            MyParent._MNMessage.Hide()

            ProgressBar1.Value = 1

            'Küvetten Check
            If Not IsCuvetteClear() Then
                System.Media.SystemSounds.Hand.Play()

                ' Every return in this method calls `SetFormLanguage`, which switches back from
                ' the protocol language selected by `SetProtocolLanguage` before the result lines
                ' are built.
                MyParent.SetFormLanguage()
                Return False
            End If

            ProgressBar1.Value = 2

            '-----------------------Streulicht Messung------------------------------------------
            'Leerwert bei 220 nm messen
            'Leerwert messen------------------------------------------------------------------------

            Dim Lang As String = MyParent._lang.GetLangVal("frmEinstellungen", "Luftmessung") & "  (220 nm)"
            ' Each prompt sets the label text and moves the caret to the end, so the text is not
            ' shown fully selected; the window title is always the "Hinweis" text.
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            ' `Abbrechen` is checked after each prompt; `AbortStreulicht` does the shared cleanup
            ' and returns False, so the whole method returns False on cancel.
            If MyParent._Software.Abbrechen Then Return AbortStreulicht()

            ProgressBar1.Value = 3

            ' This is the first 220 nm reading, taken with the flag True while no cuvette is in
            ' place; the second call below uses False after the iodide cuvette is inserted.
            GetZeroValue2("220", True)

            ProgressBar1.Value = 4

            'Iodidmessung------------------------------------------------------------------------------
            MyParent._MNMessage.Hide()
            System.Media.SystemSounds.Asterisk.Play()

            Lang = MyParent._lang.GetLangVal("frmEinstellungen", "Iodidmessung")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen Then Return AbortStreulicht()

            ' Across this file, the first argument is False where the operator is asked to insert
            ' a cuvette and True where they are asked to remove one; "OK" means the event
            ' happened.
            Antwort = MyParent._Com1.WaitForCuvette(False, False)

            MyParent._MNMessage.Hide()

            ProgressBar1.Value = 6

            ' `Cuv` is preset here, so it holds a defined value before the code is read from the
            ' device.
            Cuv = "0"
            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                MyParent._MNMessage.Hide()
                MyParent.ToolStripProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False

                MyParent.SetFormLanguage()
                Return False
            Else
                'Farbeinsatz überprüfen!
                Cuv = MyParent._Com1.GetCuvette

                ' The cuvette code must be "10". It is read up to three times with 3 s pauses in
                ' between, which gives the device about 6 s to report the code before the run is
                ' rejected as a wrong cuvette.
                If Cuv <> "10" Then
                    frmUVIS.Sleep(3000)
                    Cuv = MyParent._Com1.GetCuvette
                    If Cuv <> "10" Then
                        frmUVIS.Sleep(3000)
                        Cuv = MyParent._Com1.GetCuvette
                        If Cuv <> "10" Then
                            Message = MyParent._lang.GetLangVal("frmEinstellungen", "WrongCuvette")

                            MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MyParent._MNMessage.Hide()

                            MyParent.ToolStripProgressBar1.Visible = False
                            System.Windows.Forms.Application.UseWaitCursor = False
                            MyParent.SetFormLanguage()
                            Return False
                        End If
                    End If
                End If
            End If

            '2nd Click to display information
            Lang = MyParent._lang.GetLangVal("frmEinstellungen", "Streumessung")
            ' The stray-light prompt is shown here; the next block only adds " (220 nm)" to the
            ' same label without showing the window again, and then measures.
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen Then Return AbortStreulicht()

            ProgressBar1.Value = 7

            'Streulicht messen-------------------------------------------------------------------------
            Lang = MyParent._lang.GetLangVal("frmEinstellungen", "Streumessung")
            MyParent._MNMessage.txtLabel.Text = Lang & "  (220 nm)"

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            ' The second 220 nm reading, with the iodide cuvette in place; it is the value later
            ' corrected and compared against the first reading.
            GetZeroValue2("220", False)

            If MyParent._Software.Abbrechen Then Return AbortStreulicht()

            ProgressBar1.Value = 8

            'RückgangsMessung----------------------------------------------------------------------------
            Lang = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen Then Return AbortStreulicht()
            ' Waits for the cuvette to be removed; the answer is not checked, so a failed wait
            ' still goes on to the evaluation.
            Antwort = MyParent._Com1.WaitForCuvette(True, False)

            MyParent._MNMessage.Hide()

            ' If the reference blank is below 1, both reference values are forced to 1. `Korrekt`
            ' then becomes 1 (no correction), and the division below cannot divide by zero or by a
            ' tiny number.
            If StreuRefNull220 < 1 Then
                StreuRefNull220 = 1
                StreuRefWert220 = 1
            End If

            ' The correction factor is the ratio of the two reference values. For example, a
            ' reference value of 110 over a reference blank of 100 gives `Korrekt` = 1.1.
            Korrekt = StreuRefWert220 / StreuRefNull220

            ' `StreuWert220` is overwritten with the corrected value, so this evaluation must run
            ' only once per reading. With `Korrekt` 1.1, a raw 0.88 becomes 0.8.
            StreuWert220 = StreuWert220 / Korrekt

            ' This is the corrected stray-light reading as a percentage of the 220 nm blank. For
            ' example, 0.8 against a blank of 100 gives 0.8 %.
            StreuPro = 100 * StreuWert220 / StreuNull220

            ' The value is rounded to two decimals before the limit check, so 1.004 becomes 1.00
            ' and passes, while 1.006 becomes 1.01 and fails; the limit of 1 % is inclusive.
            StreuPro = Math.Round(StreuPro, 2)
            If StreuPro <= 1 Then
                Streu = True
            Else
                Streu = False
            End If
            ProgressBar1.Value = 10


            ' The result lines are built in the protocol language; `SetFormLanguage` at the end
            ' switches the UI back.
            MyParent.SetProtocolLanguage()

            ' Zero and negative percentages are printed as "< 0.00" instead of a signed number.
            If StreuPro > 0 Then

                Zeile1 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile1_2") & " " & Format(StreuPro, "0.00").Trim & " [% T]"
            Else
                Zeile1 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile1_2") & " < 0.00 [% T]"
            End If

            Zeile2 = String.Empty
            Zeile3 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile3_2")
            Zeile4 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile4")

            ' `StreuErgb1` keeps the rounded percentage shown in `Zeile1` for use outside this
            ' method.
            StreuErgb1 = StreuPro

            If Streu = True Then
                ' `Zeile5` carries the pass/fail verdict taken from `Streu`.
                Zeile5 = MyParent._lang.GetLangVal("frmEinstellungen", "StreyOK")
            Else
                Zeile5 = MyParent._lang.GetLangVal("frmEinstellungen", "StreyNotOK")
            End If


            ProgressBar1.Value = 11

            ProgressBar1.Visible = False

            System.Windows.Forms.Application.UseWaitCursor = False

            MyParent.SetFormLanguage()
            Return True

        Catch ex As Exception
            ' Exceptions are logged through `WriteError` under this method's name and reported to
            ' the caller as False.
            WriteError("Function Streulicht2", ex)

            MyParent.SetFormLanguage()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shared cleanup for a cancelled stray-light run: it hides the message window and progress
    ''' bar, clears the wait cursor and restores the form language. It always returns False, so
    ''' callers can write `Return AbortStreulicht()`.
    ''' </summary>
    Private Function AbortStreulicht() As Boolean
        MyParent._MNMessage.Hide()
        ProgressBar1.Visible = False
        System.Windows.Forms.Application.UseWaitCursor = False
        MyParent.SetFormLanguage()
        Return False
    End Function
#End Region

#Region "Kennlinientest"

    ''' <summary>
    ''' Runs the nanocheck: take a reading with the zero cuvette, then with two standards in turn
    ''' (all must report cuvette code "14"), each at every wavelength in `NanoWL`. `GetZeroValue2`
    ''' is called with stage 0, 1 and 2. Both channels are then checked against the reference
    ''' extinction ± tolerance, and `PrintNew` is called. The return value is `PrintNew`'s result,
    ''' so declining the printout returns False even after a complete measurement. Every exit leaves
    ''' `IsBusy` False.
    ''' </summary>
    Private Function NanoCheck() As Boolean
        Dim Success As Boolean = True
        Dim Antwort As String

        Try
            Dim i As Integer = 0

            Antwort = String.Empty

            MyParent._Software.IsBusy = True

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            'Check ob Werte eingetragen sind
            If MyParent._Ref_Test_Values.NanoExt1(0) = 0 Then
                If MyParent.Get_Nanocheck_Window = False Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent._Software.IsBusy = False
                    Return False
                End If
            End If

            'Falls Abgebrochen
            If MyParent._Ref_Test_Values.NanoWL(0) = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                MyParent._Software.IsBusy = False
                Return False
            End If

            'Falls WL leer ist
            If MyParent._Ref_Test_Values.NanoExt1(0) = 0 Then
                System.Media.SystemSounds.Hand.Play()
                MyParent._Software.IsBusy = False
                Return False
            End If

            'Küvetten Check bei Nano-Kuevetten
            If IsCuvetteClear() = False Then
                System.Media.SystemSounds.Hand.Play()
                MyParent._Software.IsBusy = False
                Return False
            End If

            ' The early returns above happen before the wait cursor is set, so they only need to
            ' clear `IsBusy`.
            System.Windows.Forms.Application.UseWaitCursor = True
            ProgressBar1.Value = 1
            ' Writes a log line through `_Writer.Save_Message`; matching lines are written in
            ' `PrintNew` when the test ends.
            MyParent._Writer.Save_Message = "   --- nanochck test activated"
            ProgressBar1.Value = 2
            'Leerkuvette einsetzen------------------------------------------------------------------------

            MyParent._Software.IsBusy = True
            ' `NanocheckIsRunning` stays True for the whole measurement, and each return from here
            ' on clears it together with `IsBusy`.
            MyParent._Software.NanocheckIsRunning = True

            Dim Lang As String = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            Antwort = MyParent._Com1.WaitForCuvette(False, False)

            MyParent._MNMessage.Hide()

            ProgressBar1.Value = 3

            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                MyParent._Software.NanocheckIsRunning = False
                Return False
            Else
                'Farbeinsatz überprüfen!

                Antwort = MyParent._Com1.GetCuvette

                ' The nano cuvette must report code "14". Unlike the stray-light test, the code is
                ' read only once, with no retry delay.
                If Antwort <> "14" Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Lang = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")

                    MessageBox.Show(Lang, MyParent._lang.GetLangVal("General", "MessageBox Fehler"))

                    ProgressBar1.Visible = False
                    System.Windows.Forms.Application.UseWaitCursor = False
                    MyParent._Software.IsBusy = False
                    MyParent._Software.NanocheckIsRunning = False

                    Return False
                Else
                    Lang = MyParent._lang.GetLangVal("General", "Wartenfenster")
                    MyParent._MNMessage.txtLabel.Text = Lang

                    '1st click to set pos at end of selection
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                    MyParent._MNMessage.Show()
                    MyParent._MNMessage.BringToFront()

                    ' Measures each wavelength in `NanoWL` order and stops at the first empty
                    ' entry, so any wavelengths after a gap are never measured. The index `i` and
                    ' stage 0 tell `GetZeroValue2` which slot this reading belongs to.
                    For i = 0 To MyParent._Ref_Test_Values.NanoWL.GetUpperBound(0)
                        If MyParent._Ref_Test_Values.NanoWL(i) = String.Empty Then Exit For
                        'Hook to mn350
                        MyParent._MNMessage.txtLabel.Text = Lang & "  (NANOCHECK " & MyParent._Ref_Test_Values.NanoWL(i).Trim & " nm)"
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        ' The label is refreshed explicitly because the loop runs on the UI
                        ' thread, which would otherwise not repaint the wavelength text between
                        ' readings.
                        MyParent._MNMessage.txtLabel.Refresh()

                        GetZeroValue2(MyParent._Ref_Test_Values.NanoWL(i), i, True, 0)
                    Next
                End If
            End If


            ProgressBar1.Value = 4
            System.Media.SystemSounds.Asterisk.Play()
            'Iodid in Kuvette pipetieren
            Lang = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            ' Waits for the zero cuvette to be removed before the first standard is requested; a
            ' failed wait aborts the test.
            Antwort = MyParent._Com1.WaitForCuvette(True, False)

            MyParent._MNMessage.Hide()

            ProgressBar1.Value = 5

            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                MyParent._Software.NanocheckIsRunning = False
                Return False
            End If

            ' Prompts for the first standard; the same insert, code "14" check and wavelength loop
            ' follow, this time with stage 1.
            Lang = MyParent._lang.GetLangVal("frmEinstellungen", "SetNano1")
            MyParent._MNMessage.txtLabel.Text = Lang
            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            Antwort = MyParent._Com1.WaitForCuvette(False, False)

            MyParent._MNMessage.Hide()

            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                MyParent._Software.NanocheckIsRunning = False

                Return False
            ElseIf Antwort = "OK" Then
                'Farbeinsatz überprüfen!

                Antwort = MyParent._Com1.GetCuvette

                If Antwort <> "14" Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Lang = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")

                    MessageBox.Show(Lang, MyParent._lang.GetLangVal("General", "MessageBox Fehler"))

                    ProgressBar1.Visible = False
                    System.Windows.Forms.Application.UseWaitCursor = False
                    MyParent._Software.IsBusy = False
                    MyParent._Software.NanocheckIsRunning = False

                    Return False
                End If
            End If

            ProgressBar1.Value = 6
            Lang = MyParent._lang.GetLangVal("General", "Wartenfenster")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            For i = 0 To MyParent._Ref_Test_Values.NanoWL.GetUpperBound(0)
                If MyParent._Ref_Test_Values.NanoWL(i) = String.Empty Then Exit For
                'Hook to mn350
                MyParent._MNMessage.txtLabel.Text = Lang & "  (NANOCHECK " & MyParent._Ref_Test_Values.NanoWL(i).Trim & " nm)"
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.txtLabel.Refresh()
                ' Stage 1 readings for the first standard use the same wavelength order and the
                ' same stop at an empty entry as the zero cuvette.
                GetZeroValue2(MyParent._Ref_Test_Values.NanoWL(i), i, False, 1)
            Next

            ProgressBar1.Value = 7
            System.Media.SystemSounds.Asterisk.Play()

            'warten auf Entfernen der Kuvette
            Lang = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            Antwort = MyParent._Com1.WaitForCuvette(True, False)

            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False

                MyParent._Software.IsBusy = False
                MyParent._Software.NanocheckIsRunning = False
                Return False
            End If

            ' A short pause after the removal is confirmed, before the next prompt replaces the
            ' message window.
            frmUVIS.Sleep(200)
            MyParent._MNMessage.Hide()

            ProgressBar1.Value = 8

            ' Prompts for the second standard, which is measured with stage 2.
            Lang = MyParent._lang.GetLangVal("frmEinstellungen", "SetNano2")
            MyParent._MNMessage.txtLabel.Text = Lang

            '1st click to set pos at end of selection
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            Antwort = MyParent._Com1.WaitForCuvette(False, False)

            MyParent._MNMessage.Hide()

            If Antwort <> "OK" Then
                System.Media.SystemSounds.Hand.Play()
                ProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                MyParent._Software.NanocheckIsRunning = False
                Return False
            Else

                'Farbeinsatz überprüfen!
                Antwort = MyParent._Com1.GetCuvette

                If Antwort <> "14" Then
                    System.Media.SystemSounds.Exclamation.Play()

                    Lang = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")

                    MessageBox.Show(Lang, MyParent._lang.GetLangVal("General", "MessageBox Fehler"))

                    ProgressBar1.Visible = False
                    System.Windows.Forms.Application.UseWaitCursor = False
                    MyParent._Software.IsBusy = False
                    MyParent._Software.NanocheckIsRunning = False
                    Return False
                End If

                Lang = MyParent._lang.GetLangVal("General", "Wartenfenster")
                MyParent._MNMessage.txtLabel.Text = Lang

                '1st click to set pos at end of selection
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()

                ProgressBar1.Value = 9

                'messen
                For i = 0 To MyParent._Ref_Test_Values.NanoWL.GetUpperBound(0)
                    If MyParent._Ref_Test_Values.NanoWL(i) = String.Empty Then Exit For
                    'Hook to mn350
                    MyParent._MNMessage.txtLabel.Text = Lang & "  (NANOCHECK " & MyParent._Ref_Test_Values.NanoWL(i).Trim & " nm)"
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.txtLabel.Refresh()
                    ' Stage 2 readings for the second standard fill the same wavelength slots as
                    ' stages 0 and 1.
                    GetZeroValue2(MyParent._Ref_Test_Values.NanoWL(i), i, False, 2)
                Next

                ProgressBar1.Value = 10
                System.Media.SystemSounds.Asterisk.Play()
                'warten auf Entfernen der Kuvette
                Lang = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                MyParent._MNMessage.txtLabel.Text = Lang
                '1st click to set pos at end of selection
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()

                ' Blocks until the last cuvette is removed; the answer is not checked, and the
                ' evaluation follows regardless.
                Antwort = MyParent._Com1.WaitForCuvette(True, False)

                'now the PC has to wait until cuvette is removed.

                MyParent._MNMessage.Hide()

            End If

            ' A device `OutOfRange` flag raised during the readings aborts the test before any
            ' pass/fail values are computed.
            If MyParent._Geraet.OutOfRange = True Then
                Lang = MyParent._lang.GetLangVal("General", "OutOfRange")
                MessageBox.Show(Lang, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                MyParent._Software.IsBusy = False

                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent._Software.NanocheckIsRunning = False
                Return False
            End If

            ' The display window has its own progress bar, which is hidden here separately from
            ' this form's bar.
            MyParent._Nano_Anzeige_Fenster.ProgressBar1.Visible = False

            Dim Toleranz As Double
            Dim yyHigh As Double
            Dim yyLow As Double

            'Werte bewerten-----------------------------------------------------------------------------
            ' Get upper limit of arrays
            For i = 0 To NanoNull.GetUpperBound(0)
                'Kanal1
                Toleranz = MyParent._Ref_Test_Values.NanoTolerance1(i)
                ' The accepted band is centred on the reference extinction, and both ends are
                ' inclusive. For example, reference 0.500 with tolerance 0.010 gives 0.490 to
                ' 0.510, so 0.495 passes and 0.512 fails.
                yyLow = MyParent._Ref_Test_Values.NanoExt1(i) - Toleranz
                yyHigh = yyLow + (2 * Toleranz)

                'Check, if value is within range
                'first assume the worst - then check for OK
                NanoRes1(i) = True
                ' The `NanoNull` bound drives the loop, so `NanoE1`, `NanoE2`, `NanoRes1`,
                ' `NanoRes2` and the reference and tolerance arrays must be at least that long. A
                ' reading outside either end marks channel 1 as failed.
                If NanoE1(i) < yyLow Or NanoE1(i) > yyHigh Then NanoRes1(i) = False

                'Kanal2
                Toleranz = MyParent._Ref_Test_Values.NanoTolerance2(i)
                yyLow = MyParent._Ref_Test_Values.NanoExt2(i) - Toleranz
                yyHigh = yyLow + (2 * Toleranz)

                NanoRes2(i) = True
                ' Channel 2 uses its own reference and tolerance arrays, with the same inclusive
                ' band as channel 1.
                If NanoE2(i) < yyLow Or NanoE2(i) > yyHigh Then NanoRes2(i) = False
            Next

            ' The result depends on the print question: True only if the operator chooses to
            ' print.
            Success = PrintNew()

            ProgressBar1.Visible = False
            System.Windows.Forms.Application.UseWaitCursor = False
        Catch ex As Exception
            ' Exceptions are logged and turn the result into False; the flags are cleared both
            ' here and again after the `Try` block.
            WriteError("Function NanoCheck", ex)
            Success = False
            MyParent._Software.IsBusy = False
            MyParent._Software.NanocheckIsRunning = False

        End Try

        ' Reached after both a normal finish and a caught exception, so the busy and running flags
        ' never stay set after the method returns.
        MyParent._Software.IsBusy = False
        MyParent._Software.NanocheckIsRunning = False

        Return Success
    End Function

    ''' <summary>
    ''' Gets the photometer ready for a new test. It connects if there is no connection; if a known
    ''' cuvette code is detected, it asks for the cuvette to be removed and waits for that. Finally
    ''' it sends `StopBarCode` and checks the link status. Returns True only when all of these
    ''' succeed, and shows its own messages on failure.
    ''' </summary>
    Private Function IsCuvetteClear() As Boolean
        Dim Success As Boolean = True
        Try
            Dim Cuv As String
            Dim Antwort As String
            Antwort = String.Empty

            'Nur weiter, wenn Küvette ist frei
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                ' `Connect` is tried once; if the connection type is still `NONE` afterwards, the
                ' check fails with a "no photometer" warning.
                MyParent.Connect()
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoPhotometer"), MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.ToolStripProgressBar1.Visible = False
                    System.Windows.Forms.Application.UseWaitCursor = False
                    Success = False
                    Return Success
                End If
            End If

            Cuv = MyParent._Com1.GetCuvette
            ' Only the codes "10", "14", "20", "40" and "50" count as an inserted cuvette; any
            ' other reply, including an empty one, is treated as a free sample position.
            If Cuv = "10" Or Cuv = "14" Or Cuv = "20" Or Cuv = "40" Or Cuv = "50" Then
                'Warten bis Kuvette gewechselt wurde
                Antwort = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                MyParent._MNMessage.txtLabel.Text = Antwort

                '1st click to set pos at end of selection
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()

                ' Blocks until the detected cuvette is removed; any answer other than "OK" makes
                ' the check fail.
                Antwort = MyParent._Com1.WaitForCuvette(True, False)

                frmUVIS.Sleep(200)
                'User nicht informieren, dass kuvette entfernt werden muss!
                MyParent._MNMessage.Hide()

                'now the PC has to wait until cuvette is removed.
                If Antwort <> "OK" Then
                    System.Media.SystemSounds.Hand.Play()

                    MyParent._MNMessage.Hide()
                    'User nicht informieren, dass kuvette entfernt werden muss!
                    MyParent.ToolStripProgressBar1.Visible = False
                    System.Windows.Forms.Application.UseWaitCursor = False
                    Success = False
                    Return Success
                End If
            End If

            'Nur wenn Gerät frei ist-----------------------------------------------------------
            ' 2010 - 11-30
            ' Warten nur, wenn keine Nanokuevette erkannt wurde!
            If Success = True Then
                ' After `StopBarCode`, the test stops if the link reports `Status` False, and a
                ' photometer error is shown instead.
                Antwort = MyParent._Com1.StopBarCode()

                If MyParent._Com1.Status = False Then
                    Antwort = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(Antwort, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    System.Windows.Forms.Application.UseWaitCursor = False
                    ProgressBar1.Visible = False
                    Return False
                End If
            End If
        Catch ex As Exception
            ' An exception makes the check return False after logging, without resetting the
            ' cursor or the progress bar.
            WriteError("Function IsCuvetteClear", ex)
            Success = False
        End Try

        Return Success
    End Function

    ''' <summary>
    ''' Asks whether the finished test should be printed. Yes calls `PrintNanocheckResult` and logs
    ''' "printed"; No only logs "not printed". The method returns True only for Yes, and `NanoCheck`
    ''' passes that return value straight back to its caller.
    ''' </summary>
    Friend Function PrintNew() As Boolean
        Try
            Dim Message As String = String.Empty

            Message = MyParent._lang.GetLangVal("General", "LampTestReady")

            Dim Result As Integer = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)

            ' `MessageBox.Show` returns a `DialogResult`, which is converted to Integer and
            ' compared with `vbYes`; both stand for the Yes button.
            If Result = vbYes Then
                'Result printing
                PrintNanocheckResult()
                MyParent._Writer.Save_Message = "   --- NANOCHECK test performed and printed"
                Return True
            Else
                MyParent._Writer.Save_Message = "   --- NANOCHECK test performed and not printed"
                Return False
            End If
        Catch ex As Exception
            ' A failure while printing or logging is recorded through `WriteError` and reported as
            ' not printed.
            WriteError("Function PrintNew", ex)
            Return False
        End Try
    End Function

#End Region

End Class
