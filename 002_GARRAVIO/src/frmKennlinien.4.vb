' Runs device test and calibration routines for the spectrometer form: storing four holmium
' wavelengths in the VIS device, a stray-light test and a signal-to-noise evaluation. Each
' measurement routine drives the shared ProgressBar1, the parent's _MNMessage prompt window and
' the parent's Abbrechen flag. Results are left in form fields (Zeile1 to Zeile5, SN, RefSN, dExt,
' StreuErgb1/2) for later protocol output. StreulichtMessen is the entry point for the stray-light
' test: it connects and checks the device, runs Streulicht or Streulicht2, offers printing, then
' builds and saves the stray data. Wavelength saving validates the entries with CheckWavelengths
' before GetHolmWls converts them for the device.
Imports GARRAVIO.frmUVIS

Partial Class frmKennlinien
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ' -----------------------------------------------------------
    ' general variables

    ' Result arrays for SignalNoise

    ' -----------------------------------------------------------
    ' variables for stray light (G3, G11, V3, V11)

    ' -----------------------------------------------------------

#End Region

#Region "Variant 2: HolmiumWavelengths"
    ''' <summary>
    ''' Saves the four holmium wavelengths typed in txtWL1 to txtWL4 to the device. Nothing is sent
    ''' unless all four pass the range check. Exceptions are only passed to WriteError, so the user
    ''' sees no message when one happens.
    ''' </summary>
    Private Sub cmdSaveWavelengths_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveWavelengths.Click

        Try

            Dim LastResult As String
            Dim Wavelengths() As Integer
            Dim Caption As String

            Dim Msg As String
            ' CheckWavelengths marks the first out-of-range box red itself, so this handler just
            ' stops without a message of its own.
            If Not Me.CheckWavelengths Then
                Exit Sub
            End If

            ' The entries are converted a second time here. CheckWavelengths already rewrote the
            ' text boxes with '.' separators, so this call reads the same normalized text and gets
            ' the same integers.
            Wavelengths = Me.GetHolmWls

            LastResult = MyParent._Com1.SaveHolmWavelength(Wavelengths)
            ' The reply is lower-cased so the test below matches "true" in any letter case.
            LastResult = LCase(LastResult)


            ' The incompatibility warning comes after the save attempt and is shown whether the
            ' save worked or not.
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            ' Any reply that contains "true" anywhere counts as success. Every other reply,
            ' including an empty one, falls through to the error branch.
            If LastResult.IndexOf("true", StringComparison.Ordinal) > -1 Then
                Msg = "Die neuen Holmium-Wellenläängen wurden erfolgreich im VIS gespeichert!"
                ' meldung ausgeben
                MessageBox.Show(Msg, "Contoso Spektrometersoftware - Info", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' erfolg protokollieren
                Msg = " - user " & MyParent._MN_User.User_Name & " changed VIS wavelength to " & txtWL1.Text & ", " & _
                                                                    txtWL2.Text & ", " & _
                                                                    txtWL3.Text & ", " & _
                                                                    txtWL4.Text & _
                                                                    " for device " & MyParent._Geraet.Seriennummer

                ' The log line quotes the text boxes, not the converted integers, so it shows the
                ' values as entered (with '.' separators), not the stored tenths.
                MyParent._Writer.Save_Message = Msg
                ' Leaving here keeps the error message and error log below from running after a
                ' success.
                Exit Sub
            End If

            ' Fehlerfall
            ' meldung ausgeben
            Msg = "Es ist ein Fehler im VIS aufgetreten, die neuen Holmium-Wellenlängen konntten nicht gespeichert werden!"
            ' The failure path also uses the information icon and the same caption as the success
            ' path.
            MessageBox.Show(Msg, "Contoso Spektrometersoftware - Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' fehler protokollieren
            Msg = " - user " & MyParent._MN_User.User_Name & " could not change VIS wavelength due to device error"
            ' A failed save is logged too, with the user name but without the attempted values.
            MyParent._Writer.Save_Message = Msg

        Catch ex As Exception
            ' Failures in conversion, communication or logging all end up here. The outcome stays
            ' unknown to the user, and no further log entry is written.
            WriteError("Sub cmdSaveWavelengths_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when all four converted values lie in their windows: 3500 to 3700, 4400 to
    ''' 4600, 5250 to 5550 and 6200 to 6500. Because GetHolmWls multiplies by ten, this means
    ''' entries of 350 to 370, 440 to 460, 525 to 555 and 620 to 650. Checking stops at the first
    ''' failure, so only that box is marked and later boxes are not examined.
    ''' </summary>
    Private Function CheckWavelengths() As Boolean
        Try
            Dim Wavelengths() As Integer
            ' This call also normalizes the text boxes as a side effect. Empty or non-numeric text
            ' converts to 0 and therefore fails the range test.
            Wavelengths = Me.GetHolmWls

            ' Or does not short-circuit here, but both operands are plain comparisons, so nothing
            ' changes. Example: "361,5" becomes 3615 and passes; "380" becomes 3800 and fails, and
            ' txtWL1 turns red.
            If Wavelengths(0) < 3500 Or Wavelengths(0) > 3700 Then
                MyParent.SetControlRed(Me.txtWL1, String.Empty, False)
                Return False
            End If

            If Wavelengths(1) < 4400 Or Wavelengths(1) > 4600 Then
                MyParent.SetControlRed(Me.txtWL2, String.Empty, False)
                Return False
            End If

            If Wavelengths(2) < 5250 Or Wavelengths(2) > 5550 Then
                MyParent.SetControlRed(Me.txtWL3, String.Empty, False)
                Return False
            End If

            If Wavelengths(3) < 6200 Or Wavelengths(3) > 6500 Then
                MyParent.SetControlRed(Me.txtWL4, String.Empty, False)
                Return False
            End If

            ' Reaching this line means every box is inside its window.
            Return True
        Catch ex As Exception
            WriteError("Function CheckWavelengths", ex)
            ' An exception counts as invalid, so the save handler stops without sending anything.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts the four text boxes into integers ten times the entered value. Example: "436,2"
    ''' becomes "436.2", then 4362.0, then 4362. The array has four slots (indices 0 to 3). A slot
    ''' that is not reached before an exception keeps 0.
    ''' </summary>
    Private Function GetHolmWls() As Integer()
        Dim Wavelengths(3) As Integer
        Wavelengths.Initialize()

        Try
            ' Val only accepts '.' as the decimal separator, whatever the culture, so commas are
            ' replaced first. Writing the result back means the user sees the normalized text.
            txtWL1.Text = txtWL1.Text.Replace(",", ".")
            txtWL2.Text = txtWL2.Text.Replace(",", ".")
            txtWL3.Text = txtWL3.Text.Replace(",", ".")
            txtWL4.Text = txtWL4.Text.Replace(",", ".")

            Dim tmpWL(3) As Double
            ' Val reads up to the first character it cannot parse and returns 0 for empty text, so
            ' "436.2nm" still gives 4362.
            tmpWL(0) = Val(txtWL1.Text) * 10
            tmpWL(1) = Val(txtWL2.Text) * 10
            tmpWL(2) = Val(txtWL3.Text) * 10
            tmpWL(3) = Val(txtWL4.Text) * 10

            ' The implicit Double-to-Integer conversion rounds to the nearest integer (ties to
            ' even) rather than truncating: 361.57 becomes 3615.7, then 3616. A value too large
            ' for Integer throws, and the later slots stay 0.
            Wavelengths(0) = tmpWL(0)
            Wavelengths(1) = tmpWL(1)
            Wavelengths(2) = tmpWL(2)
            Wavelengths(3) = tmpWL(3)
        Catch ex As Exception
            ' Only logged. The caller still receives the partially filled array and treats the
            ' zeros as out-of-range entries.
            WriteError("Function GetHolmWls", ex)
        End Try

        Return Wavelengths
    End Function
#End Region

    ''' <summary>
    ''' Entry point for the stray-light test. Type 0 runs Streulicht and is logged as KNO2; any
    ''' other value runs Streulicht2 and is logged as KI. After a successful run the user may print,
    ''' and then the stray data is built and saved. The disconnect controls are disabled during the
    ''' run and restored by SwitchOffButton at the end.
    ''' </summary>
    Private Sub StreulichtMessen(ByVal Type As Integer, ByVal sender As Object, ByVal e As System.EventArgs)
        ' Records whether the disconnect controls were disabled here, so that SwitchOffButton at
        ' the end only acts on what this call changed.
        Dim DisableDisconnect As Boolean = False

        Try

            ' Only connects when no connection type is set. CheckConnection below still decides
            ' whether the test may run.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()

            ' Clears any earlier cancel request, because the measurement steps poll Abbrechen to
            ' abort.
            Me.MyParent._Software.Abbrechen = False

            ' This exit and the cuvette exit below both come before the disconnect controls are
            ' touched, so nothing needs restoring on these paths.
            If Not MyParent.CheckConnection(sender, e) Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            If Not Me.IsCuvetteClear() Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' Disabling is only done and remembered if the button was enabled, so a button that
            ' was already disabled stays disabled afterwards.
            If MyParent.btnTrennen.Enabled Then
                DisableDisconnect = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            ' The heading for the protocol is fetched after SetProtocolLanguage. SetFormLanguage
            ' is called afterwards, before the measurement shows any messages.
            MyParent.SetProtocolLanguage()
            If Type = 0 Then ' G3, V3
                Me.Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test3") ' "Streulichtbestimmung"
            Else ' G11, V11
                Me.Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test3_2")
            End If


            MyParent.SetFormLanguage()

            ' -------------------------------------------------------------------------
            ' Do the stray measurement
            Dim Result As Boolean = False
            ' Both measurement functions return False on cancel, wrong cuvette or error. They
            ' already give the user their own feedback.
            If Type = 0 Then
                Result = Me.Streulicht
            Else
                Result = Me.Streulicht2
            End If

            If Result Then
                ' -------------------------------------------------------------------------
                Dim Msg As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                Dim Cap As String = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                ' MessageBox.Show returns a DialogResult, and it is stored as its integer value
                ' for the comparison below.
                Dim Antwort As Integer = MessageBox.Show(Msg, Cap, MessageBoxButtons.YesNo, MessageBoxIcon.Information)


                ' entsprechende LOG Message sichern

                Dim StrayType As String = String.Empty
                If Type = 0 Then
                    StrayType = "(KNO2)"
                Else
                    StrayType = "(KI)"
                End If

                Dim SaveMsg As String = "   --- stray ligh test " & StrayType & " performed and "

                If Antwort = DialogResult.Yes Then
                    ' StrayLightType is set before PrintTest(2) runs, and again below, so it holds
                    ' the current Type whether or not the user prints.
                    Me.StrayLightType = Type

                    Me.PrintTest(2)
                    SaveMsg &= "printed "
                Else
                    SaveMsg &= "not printed "
                End If

                SaveMsg &= "by user " & MyParent._MN_User.User_Name

                MyParent._Writer.Save_Message = SaveMsg
                ' The same text goes to the parent's message writer and to the log writer.
                MyParent._Log_Writer.WriteLog(SaveMsg, 3, 1030)

                ' The stray data is built and the file saved even when the user declined printing.
                ' Only the printing step depends on the answer.
                Me.MakeStray_Data(Type)
                Me.SaveOriginalFile()
                Me.StrayLightType = Type

                ' Enables manual printing and records 3 in LastProtocol, so later protocol actions
                ' refer to this stray-light run.
                cmdDrucken.Enabled = True
                Me.LastProtocol = 3

            Else
                ' On a failed run only the wait cursor and progress bar are reset here. Message
                ' handling is left to the measurement function.
                System.Windows.Forms.Application.UseWaitCursor = False
                ProgressBar1.Visible = False
            End If


        Catch ex As Exception
            ' Type is formatted with the form's CI culture so the log text does not depend on the
            ' user's locale.
            WriteError("Sub Streulicht, Type = " & Type.ToString(Me.CI), ex)
        End Try

        ' Runs after the Try, so the form language and the disconnect controls are restored on
        ' success, on failure and after an exception. The early Exit Sub paths above skip this.
        MyParent.SetFormLanguage()
        SwitchOffButton(DisableDisconnect)
    End Sub

    ''' <summary>
    ''' Returns the shared UI and run flags to idle: prompt hidden, scan flag, cancel flag and busy
    ''' flag off, wait cursor off.
    ''' </summary>
    Private Sub SetClear()
        MyParent._MNMessage.Hide()
        MyParent._Perform_Scan = False
        MyParent._Software.Abbrechen = False
        MyParent._Software.IsBusy = False
        System.Windows.Forms.Application.UseWaitCursor = False
    End Sub

#Region "Form functions, Signalpruefung"
    ''' <summary>
    ''' Measures noise at five wavelengths and derives, for each one, a percentage ratio, a log
    ''' ratio and photometric deviations at three absorbance levels. When UseCuvette is False the
    ''' sample position must be clear first. Returns True when all calculations finish. Results stay
    ''' in SN, RefSN and dExt for the caller.
    ''' </summary>
    Private Function SignalNoise(ByVal UseCuvette As Boolean) As Boolean
        Dim Messagetext As String
        Messagetext = String.Empty

        ' Five entries, indices 0 to 4. One wavelength is measured per entry, and each entry fills
        ' one column of dExt and one row of SN.
        WLS = New String(4) {}
        WLS.Initialize()

        Try

            ' IsUVNS selects the UV set (220 to 366) instead of the visible set (345 to 700). The
            ' values are passed to GetNoise as text.
            If IsUVNS Then
                WLS(0) = "220"
                WLS(1) = "260"
                WLS(2) = "280"
                WLS(3) = "334"
                WLS(4) = "366"
            Else
                WLS(0) = "345"
                WLS(1) = "436"
                WLS(2) = "540"
                WLS(3) = "585"
                WLS(4) = "700"
            End If

            Application.UseWaitCursor = True

            ' The protocol lines are cleared so no text from an earlier test is left in them if
            ' this run stops early.
            Zeile1 = String.Empty
            Zeile2 = String.Empty
            Zeile3 = String.Empty
            Zeile4 = String.Empty
            Zeile5 = String.Empty

            ' -------------------------------------------
            ' Luftmessung durchführen
            Messagetext = MyParent._lang.GetLangVal("frmEinstellungen", "Luftmessung") ' "Luftmessung"

            MyParent._MNMessage.txtLabel.Text = Messagetext
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") '"Hinweis"
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            ' Keeps the air-measurement notice on screen for three seconds before measuring. This
            ' blocks the calling thread for that time.
            frmUVIS.Sleep(3000)
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            MyParent._MNMessage.Hide()
            ProgressBar1.Value = 1

            ' When the caller already uses a cuvette, the clear-position check is skipped.
            If UseCuvette = False Then
                If Not Me.IsCuvetteClear Then
                    System.Media.SystemSounds.Hand.Play()
                    Return False
                End If
            End If

            ProgressBar1.Value = 2

            ' Messen
            Ergebnis1 = GetNoise(WLS(0))
            ' Reference noise is only read when the connection is not UV_VIS. On UV_VIS devices
            ' the RefErgebnis and RefSN values keep whatever they held before.
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefErgebnis1 = GetRefNoise()
            End If

            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 3
            Ergebnis2 = GetNoise(WLS(1))
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefErgebnis2 = GetRefNoise()
            End If

            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 4
            Ergebnis3 = GetNoise(WLS(2))
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefErgebnis3 = GetRefNoise()
            End If

            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 5
            Ergebnis4 = GetNoise(WLS(3))
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefErgebnis4 = GetRefNoise()
            End If

            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 6
            Ergebnis5 = GetNoise(WLS(4))
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefErgebnis5 = GetRefNoise()
            End If

            ProgressBar1.Maximum = 8
            ProgressBar1.Value = 7

            ' Auswerten Ergebnis1
            ' SNR
            SN(0)(0) = Math.Round(Ergebnis1(2) / Ergebnis1(0) * 100, 2)
            SN(1)(0) = Math.Round(Ergebnis2(2) / Ergebnis2(0) * 100, 2)
            SN(2)(0) = Math.Round(Ergebnis3(2) / Ergebnis3(0) * 100, 2)
            SN(3)(0) = Math.Round(Ergebnis4(2) / Ergebnis4(0) * 100, 2)
            SN(4)(0) = Math.Round(Ergebnis5(2) / Ergebnis5(0) * 100, 2)
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefSN(0)(0) = Math.Round(RefErgebnis1(2) / RefErgebnis1(0) * 100, 2)
                RefSN(1)(0) = Math.Round(RefErgebnis2(2) / RefErgebnis2(0) * 100, 2)
                RefSN(2)(0) = Math.Round(RefErgebnis3(2) / RefErgebnis3(0) * 100, 2)
                RefSN(3)(0) = Math.Round(RefErgebnis4(2) / RefErgebnis4(0) * 100, 2)
                RefSN(4)(0) = Math.Round(RefErgebnis5(2) / RefErgebnis5(0) * 100, 2)
            End If

            ' SN
            Dim Faktor1 As Double = Math.Sqrt(10)
            Dim Faktor2 As Double = 3
            Dim tmp As Double = 0.0R
            ' SN(i)(1) = log10(element 0 / (3 * element 2)), rounded to three places. Example:
            ' 10000 and 10 give log10(333.3) = 2.523.
            SN(0)(1) = Math.Round(Math.Log10(Ergebnis1(0) / (Faktor2 * Ergebnis1(2))), 3)
            SN(1)(1) = Math.Round(Math.Log10(Ergebnis2(0) / (Faktor2 * Ergebnis2(2))), 3)
            SN(2)(1) = Math.Round(Math.Log10(Ergebnis3(0) / (Faktor2 * Ergebnis3(2))), 3)
            SN(3)(1) = Math.Round(Math.Log10(Ergebnis4(0) / (Faktor2 * Ergebnis4(2))), 3)
            SN(4)(1) = Math.Round(Math.Log10(Ergebnis5(0) / (Faktor2 * Ergebnis5(2))), 3)
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS Then
                RefSN(0)(1) = Math.Round(Math.Log10(RefErgebnis1(0) / (Faktor2 * RefErgebnis1(2))), 3)
                RefSN(1)(1) = Math.Round(Math.Log10(RefErgebnis2(0) / (Faktor2 * RefErgebnis2(2))), 3)
                RefSN(2)(1) = Math.Round(Math.Log10(RefErgebnis3(0) / (Faktor2 * RefErgebnis3(2))), 3)
                RefSN(3)(1) = Math.Round(Math.Log10(RefErgebnis4(0) / (Faktor2 * RefErgebnis4(2))), 3)
                RefSN(4)(1) = Math.Round(Math.Log10(RefErgebnis5(0) / (Faktor2 * RefErgebnis5(2))), 3)
            End If

            ' dExt (IUPAC)
            tmp = Faktor2 * Ergebnis1(2)
            ' If tmp is at least the reduced value, the denominator is zero or negative and Log10
            ' gives Infinity or NaN instead of throwing. This happens first at absorbance 2, where
            ' the reduced value is only element 0 / 100.
            dExt(0)(0) = Math.Round(Math.Log10(Ergebnis1(0) / (Ergebnis1(0) / Faktor1 - tmp)), 3)
            dExt(1)(0) = Math.Round(Math.Log10(Ergebnis1(0) / (Ergebnis1(0) / 10 - tmp)), 3)
            dExt(2)(0) = Math.Round(Math.Log10(Ergebnis1(0) / (Ergebnis1(0) / 100 - tmp)), 3)
            tmp = Faktor2 * Ergebnis2(2)
            dExt(0)(1) = Math.Round(Math.Log10(Ergebnis2(0) / (Ergebnis2(0) / Faktor1 - tmp)), 3)
            dExt(1)(1) = Math.Round(Math.Log10(Ergebnis2(0) / (Ergebnis2(0) / 10 - tmp)), 3)
            dExt(2)(1) = Math.Round(Math.Log10(Ergebnis2(0) / (Ergebnis2(0) / 100 - tmp)), 3)
            tmp = Faktor2 * Ergebnis3(2)
            dExt(0)(2) = Math.Round(Math.Log10(Ergebnis3(0) / (Ergebnis3(0) / Faktor1 - tmp)), 3)
            dExt(1)(2) = Math.Round(Math.Log10(Ergebnis3(0) / (Ergebnis3(0) / 10 - tmp)), 3)
            dExt(2)(2) = Math.Round(Math.Log10(Ergebnis3(0) / (Ergebnis3(0) / 100 - tmp)), 3)
            tmp = Faktor2 * Ergebnis4(2)
            dExt(0)(3) = Math.Round(Math.Log10(Ergebnis4(0) / (Ergebnis4(0) / Faktor1 - tmp)), 3)
            dExt(1)(3) = Math.Round(Math.Log10(Ergebnis4(0) / (Ergebnis4(0) / 10 - tmp)), 3)
            dExt(2)(3) = Math.Round(Math.Log10(Ergebnis4(0) / (Ergebnis4(0) / 100 - tmp)), 3)
            tmp = Faktor2 * Ergebnis5(2)
            dExt(0)(4) = Math.Round(Math.Log10(Ergebnis5(0) / (Ergebnis5(0) / Faktor1 - tmp)), 3)
            dExt(1)(4) = Math.Round(Math.Log10(Ergebnis5(0) / (Ergebnis5(0) / 10 - tmp)), 3)
            dExt(2)(4) = Math.Round(Math.Log10(Ergebnis5(0) / (Ergebnis5(0) / 100 - tmp)), 3)

            ' This pass overwrites each apparent absorbance with its absolute deviation from the
            ' nominal level, in thousandths, rounded to a whole number. Continuing the example:
            ' 1.013 becomes 13 at level 1, 2.155 becomes 155 at level 2, and 0.504 becomes 4 at
            ' level 0.5. The first pass must finish before this one, because it reads the values
            ' the first pass stored.
            dExt(0)(0) = Math.Round(Math.Abs(1000 * (0.5 - dExt(0)(0))), 0)
            dExt(1)(0) = Math.Round(Math.Abs(1000 * (1.0 - dExt(1)(0))), 0)
            dExt(2)(0) = Math.Round(Math.Abs(1000 * (2.0 - dExt(2)(0))), 0)
            dExt(0)(1) = Math.Round(Math.Abs(1000 * (0.5 - dExt(0)(1))), 0)
            dExt(1)(1) = Math.Round(Math.Abs(1000 * (1.0 - dExt(1)(1))), 0)
            dExt(2)(1) = Math.Round(Math.Abs(1000 * (2.0 - dExt(2)(1))), 0)
            dExt(0)(2) = Math.Round(Math.Abs(1000 * (0.5 - dExt(0)(2))), 0)
            dExt(1)(2) = Math.Round(Math.Abs(1000 * (1.0 - dExt(1)(2))), 0)
            dExt(2)(2) = Math.Round(Math.Abs(1000 * (2.0 - dExt(2)(2))), 0)
            dExt(0)(3) = Math.Round(Math.Abs(1000 * (0.5 - dExt(0)(3))), 0)
            dExt(1)(3) = Math.Round(Math.Abs(1000 * (1.0 - dExt(1)(3))), 0)
            dExt(2)(3) = Math.Round(Math.Abs(1000 * (2.0 - dExt(2)(3))), 0)
            dExt(0)(4) = Math.Round(Math.Abs(1000 * (0.5 - dExt(0)(4))), 0)
            dExt(1)(4) = Math.Round(Math.Abs(1000 * (1.0 - dExt(1)(4))), 0)
            dExt(2)(4) = Math.Round(Math.Abs(1000 * (2.0 - dExt(2)(4))), 0)

            ProgressBar1.Value = 8

        Catch ex As Exception
            ' Any exception during measurement or calculation hides the prompt, resets the cursor
            ' and the progress bar, and returns False.
            WriteError("Function SignalNoise, WithCuvette = " & WithCuvette.ToString, ex)
            MyParent._MNMessage.Hide()
            System.Windows.Forms.Application.UseWaitCursor = False
            ProgressBar1.Visible = False
            Return False
        End Try

        ' Alles ok
        MyParent._MNMessage.Hide()
        ProgressBar1.Visible = False
        System.Windows.Forms.Application.UseWaitCursor = False
        Return True
    End Function
#End Region

#Region "Form functions, Streulicht"
    ''' <summary>
    ''' Performs the stray-light measurement at 340 and 370 nm. Two readings are taken with a clear
    ''' position, then two with cuvette container "10" in place. The readings are corrected by a
    ''' reference factor, converted to percent, and written into Zeile1 to Zeile5 and StreuErgb1/2.
    ''' The result passes only if both percentages are at most 1.00. It returns False on a cancel
    ''' request, a cuvette failure or an exception.
    ''' </summary>
    Private Function Streulicht() As Boolean
        Dim UVGrenze%    'UV-Grenze des Geräts in nm
        Dim IsCuvetteOK As Boolean
        Dim Cap, Msg As String
        Dim StreuProzent340_As_REAL As Double
        Dim StreuProzent370_As_REAL As Double
        Dim Lampe As String

        Try
            Msg = String.Empty
            Cap = String.Empty
            IsCuvetteOK = False
            Lampe = String.Empty

            Application.UseWaitCursor = True

            ' Zeilen neu initialisieren
            Zeile1 = String.Empty
            Zeile2 = String.Empty
            Zeile3 = String.Empty
            Zeile4 = String.Empty
            Zeile5 = String.Empty


            ' immer nur bis 340 testen
            UVGrenze = 340
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                UVGrenze = CInt(MyParent._Com1.GetUVBorder().Trim())
            End If

            ' Zyklusprogress
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 11
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            MyParent._MNMessage.Hide()
            ProgressBar1.Value = 1

            ''''''''''''''''''''''''''''
            ' Cuvette must be clear!!  '
            ''''''''''''''''''''''''''''
            If Not Me.IsCuvetteClear Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.SetFormLanguage()
                Return False
            End If

            ProgressBar1.Value = 2

            ''''''''''''''''''''''''''''''''''
            ' Grundrauschen Meßwert 340 nm aufnehmen  '
            ''''''''''''''''''''''''''''''''''
            Msg = MyParent._lang.GetLangVal("frmEinstellungen", "Luftmessung") & "  (340 nm)"
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            ' A cancel request is checked between steps and at each check handed to
            ' AbortStreulicht, whose result is returned.
            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            ProgressBar1.Value = 3
            ' The True argument is used for both clear-position readings (340 and 370 nm). False
            ' is used later for the two readings with the test cuvette inserted.
            GetZeroValue("340", True)


            ''''''''''''''''''''''''''''''''''''''''''''''
            ' Grundrauschen Meßwert 370 nm aufnehmen  '
            ''''''''''''''''''''''''''''''''''''''''''''''
            ProgressBar1.Value = 4
            MyParent._MNMessage.Hide()
            Msg = MyParent._lang.GetLangVal("frmEinstellungen", "Luftmessung") & "  (370 nm)"
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            GetZeroValue("370", True)

            ''''''''''''''''
            ' Als nächstes  '
            ''''''''''''''''
            ProgressBar1.Value = 5
            MyParent._MNMessage.Hide()
            System.Media.SystemSounds.Asterisk.Play()

            Msg = MyParent._lang.GetLangVal("frmEinstellungen", "Nitritmessung")  ' "Messung erfolgt nun mit Nitritprüflösung!!!"
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If


            ' Warten auf die Küvette
            Dim Result As String
            ' Blocks until the device reports the cuvette. Any reply other than "OK" ends the
            ' test.
            Result = MyParent._Com1.WaitForCuvette(False, False)


            MyParent._MNMessage.Hide()
            ProgressBar1.Value = 6


            Dim KüvettenContainer As String
            KüvettenContainer = "0"
            If Result <> "OK" Then ' Fatal Error!!
                System.Media.SystemSounds.Hand.Play()
                MyParent._MNMessage.Hide()
                MyParent.ToolStripProgressBar1.Visible = False
                System.Windows.Forms.Application.UseWaitCursor = False
                MyParent.SetFormLanguage()
                Return False
            End If


            ' Kontrollieren, ob die richtige Küvette eingesetzt wurde
            KüvettenContainer = MyParent._Com1.GetCuvette()
            ' Reads the container number up to three times, waiting three seconds before each
            ' retry. Only after the third mismatch does the user see the wrong-cuvette error and
            ' the test end.
            If KüvettenContainer <> "10" Then 'Küvettencontainer Nr. 10
                frmUVIS.Sleep(3000)
                KüvettenContainer = MyParent._Com1.GetCuvette()
                If KüvettenContainer <> "10" Then
                    frmUVIS.Sleep(3000)

                    ' Ein dritter Versuch ....
                    KüvettenContainer = MyParent._Com1.GetCuvette()
                    If KüvettenContainer <> "10" Then
                        Msg = MyParent._lang.GetLangVal("frmEinstellungen", "WrongCuvette") ' "Falsche Küvette"
                        MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        MyParent._MNMessage.Hide()
                        MyParent.ToolStripProgressBar1.Visible = False
                        System.Windows.Forms.Application.UseWaitCursor = False
                        MyParent.SetFormLanguage()
                        Return False
                    End If

                End If
            End If

            ''''''''''''''''''''''''''''
            ' Streulichtmessung 340 nm   '
            ''''''''''''''''''''''''''''
            Msg = MyParent._lang.GetLangVal("frmEinstellungen", "Streumessung") ' "Streumessung  (340 nm)" 'Nachricht in MNMessage-Form
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            ProgressBar1.Value = 7
            Msg = MyParent._lang.GetLangVal("frmEinstellungen", "Streumessung") ' "Streumessung  (340 nm)" 'Nachricht in MNMessage-Form
            ' Reuses the prompt window that was already shown above and only changes its text,
            ' adding the wavelength suffix for each step.
            MyParent._MNMessage.txtLabel.Text = Msg & "  (340 nm)"
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"

            GetZeroValue("340", False)

            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            ProgressBar1.Value = 8

            ''''''''''''''''''''''''''''
            ' Streulichtmessung 370 nm   '
            ''''''''''''''''''''''''''''
            MyParent._MNMessage.txtLabel.Text = Msg & "  (370 nm)"
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"

            GetZeroValue("370", False)

            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            ProgressBar1.Value = 9

            Msg = MyParent._lang.GetLangVal("General", "ProbeEntfernen")  ' "Bitte Küvette entfernen ..."
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis") ' "Hinweis"
            System.Media.SystemSounds.Asterisk.Play()

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If MyParent._Software.Abbrechen = True Then
                Return AbortStreulicht()
            End If

            ' Warten bis Küvettenentnahme
            Result = MyParent._Com1.WaitForCuvette(True, False)
            MyParent._MNMessage.Hide()

            ' physikalisch abschätzen und versuch abbrechen ..
            If Me.StreuRefNull340 < 1 Then
                Me.StreuRefWert340 = 1
                Me.StreuRefNull340 = 1
            End If

            If Me.StreuRefNull370 < 1 Then
                Me.StreuRefWert370 = 1
                Me.StreuRefNull370 = 1
            End If

            ' A zero value below 1 is raised to 1 so the percentage division cannot divide by
            ' zero, and the device is flagged OutOfRange. The calculation still continues.
            If Me.StreuNull340 < 1 Then
                Me.StreuNull340 = 1 : MyParent._Geraet.OutOfRange = True ' Hier kann ich nicht weiter
            End If

            If Me.StreuNull370 < 1 Then
                Me.StreuNull370 = 1 : MyParent._Geraet.OutOfRange = True ' Hier kann ich nicht weiter
            End If

            ' korrekturen 340
            Dim RefFaktor340 As Double = CDbl(Me.StreuRefWert340) / CDbl(Me.StreuRefNull340)
            Dim RefFaktor370 As Double = CDbl(Me.StreuRefWert370) / CDbl(Me.StreuRefNull370)
            Me.StreuWert340 = Me.StreuWert340 / RefFaktor340

            ' korrekturen 370
            Me.StreuWert370 = Me.StreuWert370 / RefFaktor370

            ' ProzentWerte berechnen
            StreuProzent340_As_REAL = CDbl(100 * Me.StreuWert340) / CDbl(Me.StreuNull340)
            StreuProzent370_As_REAL = CDbl(100 * Me.StreuWert370) / CDbl(Me.StreuNull370)
            StreuProzent340_As_REAL = Math.Round(StreuProzent340_As_REAL, 2)
            StreuProzent370_As_REAL = Math.Round(StreuProzent370_As_REAL, 2)

            ' Prüferfunktion
            If (StreuProzent340_As_REAL <= 1.0) And (StreuProzent370_As_REAL <= 1.0) Then
                IsCuvetteOK = True
            Else
                IsCuvetteOK = False
            End If

            ProgressBar1.Value = 10

            Lampe = String.Empty
            ' Lamp labels are only added for UV_VIS devices. A wavelength above the UV border is
            ' labelled Halogen, otherwise H2. Example: with border 350, the 340 nm line gets "
            ' (H2)" and the 370 nm line gets " (Halogen)".
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                If UVGrenze < 340 Then
                    Lampe = " (Halogen)"
                Else
                    Lampe = " (H2)"
                End If
            End If

            ' The result lines below are built after SetProtocolLanguage is called.
            ' SetFormLanguage is called again before the function returns.
            MyParent.SetProtocolLanguage()

            ' Werte an Variablen übergeben
            If StreuProzent340_As_REAL > 0 Then
                Me.Zeile1 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile1") & " " & _
                            Format(StreuProzent340_As_REAL, "0.00").Trim & " [% T]" & _
                            Lampe
            Else
                Me.Zeile1 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile1") & " < 0.00 [% T]" & _
                            Lampe
            End If



            Lampe = String.Empty
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                If UVGrenze < 370 Then
                    Lampe = " (Halogen)"
                Else
                    Lampe = " (H2)"
                End If
            End If

            ' Werte an Variablen übergeben
            If StreuProzent370_As_REAL > 0 Then
                Me.Zeile2 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile2") & " " & _
                            Format(StreuProzent370_As_REAL, "0.00").Trim & " [% T]" & _
                            Lampe
            Else
                Me.Zeile2 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile2") & " < 0.00 [% T]" & _
                            Lampe
            End If


            ' Werte an Variablen übergeben
            Me.Zeile3 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile3")
            Me.Zeile4 = MyParent._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile4")
            ' The unformatted rounded percentages are kept alongside the text lines, so later use
            ' of the data does not have to parse the text.
            Me.StreuErgb1 = StreuProzent340_As_REAL
            Me.StreuErgb2 = StreuProzent370_As_REAL
            ' Zeile5 holds the pass or fail text chosen from the 1.00 threshold above.
            If IsCuvetteOK Then
                Me.Zeile5 = MyParent._lang.GetLangVal("frmEinstellungen", "StreyOK")
            Else
                Me.Zeile5 = MyParent._lang.GetLangVal("frmEinstellungen", "StreyNotOK")
            End If

            ProgressBar1.Value = 11
            ProgressBar1.Visible = False
            System.Windows.Forms.Application.UseWaitCursor = False

            MyParent.SetFormLanguage()

            Return True
        Catch ex As Exception
            ' Any exception, including a bad UV border reply, is logged and reported as a failed
            ' run. Unlike the other exits, this path does not hide the progress bar or reset the
            ' wait cursor itself.
            WriteError("Function Streulicht", ex)
            MyParent.SetFormLanguage()
            Return False
        End Try

    End Function

#End Region

End Class
