' Takes single photometer readings for the form: an extinction value at a chosen wavelength with a
' zero (reference) step, a turbidity value from a 14 mm cuvette, and a dilution number derived
' from a factor. GetExtinktion keeps form-level state between calls (NullIsMeasured,
' AlteWellenlänge, LastTest, FirstCuvette, WL2) so that one zero reading is reused until the
' wavelength or the selected test changes. The user is guided either through MyParent's automatic
' cuvette routines or through a message window and a wait loop that ends when Abbrechen turns
' True. Failures and cancellations return -999 instead of a reading.
Imports System.Math

Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region


#Region "Test Extinktion"
	''' <summary>
	''' Returns the extinction at wavelength WL, or -999 on any failure or cancel. It first drops
	''' the stored zero if needed, measures a new zero when none is valid, then prompts for the
	''' sample, reads GetExt and parses the value. Küvette is used only in the error log. Test picks
	''' which of two wavelength labels the zero prompt shows for tests 15 and 16.
	''' </summary>
	Private Function GetExtinktion(ByVal WL As String, ByVal Küvette As String, ByVal Testname As String, ByVal ZeroName As String, ByVal Test As Integer) As Double
		Dim Buffer As String = String.Empty
        Dim Werte() As String
        Dim txt As String = String.Empty
        Dim ErrorText As String = String.Empty
        Dim Extinktion As Double = 0.0
        Dim L As Integer
        Dim Text As String = String.Empty

        ' IsBusy is set before the Try. Each Return below, the Catch and the normal end set it
        ' back to False.
        MyParent._Software.IsBusy = True

		' Cleared so a flag from an earlier reading does not carry over. It is set again only when
		' the parsed value exceeds 3.5.
		MyParent._Geraet.OutOfRange = False

		Application.UseWaitCursor = True

		Try
			MyParent._MNMessage.Hide()


			' A held zero no longer fits when the instrument's last wavelength position differs
			' from WL. The user is told, and the instrument is moved to WL.
			If Not WL = MyParent._Com1.Last_Wave_Length_Position And NullIsMeasured = True Then

				NullIsMeasured = False
				txt = MyParent._lang.GetLangVal("clsRemoteControl", "WaveLengthChanged")

				Call MessageBox.Show(txt, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)

				Buffer = MyParent._Com1.GoToW(WL, True, True)
			End If

			' AlteWellenlänge is updated only at the end of a successful call. A different WL
			' therefore always forces a new zero and a move, even if the first check already moved
			' the instrument.
			If WL <> AlteWellenlänge Then
				NullIsMeasured = False

				lblWellenlänge.Text = WL + " nm"

				Buffer = MyParent._Com1.GoToW(WL, True, True)
			End If

			' The zero prompt for tests 15 and 16 names one of two wavelengths depending on Test.
			' After either test the zero is never reused.
			If LastTest = 15 Or LastTest = 16 Then
				NullIsMeasured = False
			End If

			' A change of the selected test in lstTest also invalidates the zero.
			If LastTest <> lstTest.SelectedIndex Then
				NullIsMeasured = False
			End If

			' Status reports whether the last instrument command succeeded. It is checked after
			' the wavelength moves, before anything is measured.
			If Not MyParent._Com1.Status Then

				Application.UseWaitCursor = False

				ErrorText = MyParent._lang.GetLangVal("General", "PhotometerError")
                Call MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

				MyParent._Software.IsBusy = False

				Return -999

			End If


            If NullIsMeasured = False Then

                Dim Nullküvette As String = ZeroName

                ' Example: LastTest = 15 and Test = 0 gives the prompt ZeroName, a line break,
                ' then "450 nm". Test = 1 gives "550 nm".
                If LastTest = 15 Then
                    If Test = 0 Then
                        Nullküvette = Nullküvette + ControlChars.CrLf + "450 nm"
                    Else
                        Nullküvette = Nullküvette + ControlChars.CrLf + "550 nm"
                    End If
                End If

                If LastTest = 16 Then
                    If Test = 0 Then
                        Nullküvette = Nullküvette + ControlChars.CrLf + "255 nm"
                    Else
                        Nullküvette = Nullküvette + ControlChars.CrLf + "360 nm"
                    End If
                End If

                ' With the checkbox unchecked, the zero cuvette is handled by MyParent's automatic
                ' insert and remove routines and its type is read back. With it checked, the user
                ' confirms each step in the message window instead, and no cuvette type is read.
                If chkKüvettenkennung.Checked = False Then

                    If MyParent.InsertZeroCuvetteInPhotometer(Nullküvette) = False Then

                        System.Media.SystemSounds.Hand.Play()
                        MyParent._Software.IsBusy = False
                        Application.UseWaitCursor = False

                        Return -999
                    End If


                    ' FirstCuvette records the zero cuvette's type. The sample reading is later
                    ' compared against it, so zero and sample must use the same cuvette size.
                    FirstCuvette = MyParent._Com1.GetCuvette.Trim()

                    Application.UseWaitCursor = False

                    ' Required cuvette per test index: 11 needs "20", 13 needs "40" only when the
                    ' device has a 40 mm holder, 18 needs "50" or "40" depending on chk50mm, and
                    ' all others need "10". On a mismatch, CheckForCorrectCell runs once, an error
                    ' is shown, then it runs again. Only a second failure aborts. Example: index
                    ' 11 with a "10" cuvette fails the first check, the user swaps cuvettes, and a
                    ' passing second check continues.
                    Select Case lstTest.SelectedIndex

                        Case 11
                            If FirstCuvette <> "20" Then

                                If MyParent._Com1.CheckForCorrectCell("20") = False Then
                                    Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                    MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                    'wrong cuvette tpye: 20mm cuvette placed again in photometer again):
                                    If MyParent._Com1.CheckForCorrectCell("20") = False Then
                                        MyParent._Software.IsBusy = False
                                        Return -999
                                    End If

                                End If

                            End If

                        Case 13
                            If FirstCuvette <> "40" And MyParent._Geraet.Hat40MM Then

                                If MyParent._Com1.CheckForCorrectCell("40") = False Then
                                    Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                    MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                    'wrong cuvette tpye: 40mm cuvette placed again in photometer again):
                                    If MyParent._Com1.CheckForCorrectCell("40") = False Then
                                        MyParent._Software.IsBusy = False
                                        Return -999
                                    End If

                                End If

                            End If

                        Case 18

                            If chk50mm.Checked = True Then
                                If FirstCuvette <> "50" Then

                                    If MyParent._Com1.CheckForCorrectCell("50") = False Then

                                        Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                        MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                        'wrong cuvette tpye: 50mm cuvette placed again in photometer again):
                                        If MyParent._Com1.CheckForCorrectCell("50") = False Then
                                            MyParent._Software.IsBusy = False
                                            Return -999
                                        End If

                                    End If

                                End If
                            Else

                                If FirstCuvette <> "40" Then
                                    If MyParent._Com1.CheckForCorrectCell("40") = False Then

                                        Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                        MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                        'wrong cuvette tpye: 40mm cuvette placed again in photometer again):
                                        If MyParent._Com1.CheckForCorrectCell("40") = False Then
                                            MyParent._Software.IsBusy = False
                                            Return -999
                                        End If

                                    End If

                                End If

                            End If

                        Case Else
                            If FirstCuvette <> "10" Then

                                If MyParent._Com1.CheckForCorrectCell("10") = False Then

                                    Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                    MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                    If MyParent._Com1.CheckForCorrectCell("10") = False Then
                                        MyParent._Software.IsBusy = False
                                        Return -999
                                    End If

                                End If
                            End If

                    End Select

                    ' The wait cursor was turned off for the user's cuvette handling. It is
                    ' switched back on for the zero measurement.
                    Application.UseWaitCursor = True

                Else

                    cmdWeiter.Visible = True

                    ErrorText = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
                    MyParent._MNMessage.txtLabel.Text = ErrorText
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                    System.Media.SystemSounds.Asterisk.Play()

                    MyParent._MNMessage.BringToFront()

                    Application.UseWaitCursor = False

                    MyParent._MNMessage.Show()

                    ' Busy-wait that keeps the UI responsive through DoEvents until an event
                    ' handler sets Abbrechen. It is reset afterwards so the next wait does not end
                    ' at once.
                    Do
                        Application.DoEvents()
                    Loop Until Abbrechen

                    cmdWeiter.Visible = False
                    Abbrechen = False

                    Application.UseWaitCursor = True

                    MyParent._MNMessage.Hide()

                End If

                ' WL2 is form state set only while zeroing. When the zero is reused, the sample
                ' check below relies on the value from the call that measured it. Val reads the
                ' leading number, e.g. "254" gives 254.
                WL2 = Val(WL)

                ' Below 295 nm a 14 mm cuvette only produces a warning and the measurement goes
                ' on. For other cuvettes, when IsQuartz is False the user gets a Yes/No choice,
                ' and No aborts.
                If WL2 < 295 Then
                    'If a 14mm cuvette is used the measured data can't be zeroed in the QUARIRIA VIS II photometer:
                    If FirstCuvette = "14" Then
                        Application.UseWaitCursor = False
                        System.Media.SystemSounds.Hand.Play()
                        ErrorText = MyParent._lang.GetLangVal("General", "14mm")
                        Call MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Else
                        If (MyParent.IsQuartz) = False Then
                            System.Media.SystemSounds.Hand.Play()
                            Buffer = MyParent._lang.GetLangVal("General", "NoQuartz")
                            L = MessageBox.Show(Buffer, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)

                            If L = DialogResult.No Then
                                MyParent._Software.IsBusy = False
                                Application.UseWaitCursor = False
                                Return -999
                            End If
                        End If

                    End If
                End If

                ' The text returned by GetZero is not used further. Only Status decides success.
                ErrorText = MyParent._Com1.GetZero()

                If Not MyParent._Com1.Status Then

                    ErrorText = MyParent._lang.GetLangVal("General", "PhotometerError")
                    Call MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    MyParent._Software.IsBusy = False
                    Application.UseWaitCursor = False

                    Return -999
                End If

                ' The zero cuvette has to come out before the sample is requested, either
                ' automatically or after the user confirms.
                If chkKüvettenkennung.Checked = False Then

                    If Not (MyParent.RemoveCuvetteFromPhotometer) Then

                        System.Media.SystemSounds.Hand.Play()
                        MyParent._Software.IsBusy = False
                        Application.UseWaitCursor = False

                        Return -999
                    End If

                Else

                    cmdWeiter.Visible = True
                    Abbrechen = False

                    ErrorText = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                    MyParent._MNMessage.txtLabel.Text = ErrorText
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                    System.Media.SystemSounds.Asterisk.Play()

                    MyParent._MNMessage.BringToFront()
                    Application.UseWaitCursor = False
                    MyParent._MNMessage.Show()

                    Do
                        Application.DoEvents()
                    Loop Until Abbrechen

                    Application.UseWaitCursor = True
                    cmdWeiter.Visible = False
                    Abbrechen = False

                    MyParent._MNMessage.Hide()

                End If

                ' The zero is marked valid only after every step has passed. Any earlier return
                ' leaves it False, so the next call zeros again.
                NullIsMeasured = True

            End If



            ' The sample prompt shows the sample name from txtProbe and, when given, the test name
            ' on its own line.
            ErrorText = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            ErrorText = ErrorText + ControlChars.CrLf + txtProbe.Text


            If Testname = String.Empty Then

                MyParent._MNMessage.txtLabel.Text = ErrorText
            Else

                MyParent._MNMessage.txtLabel.Text = ErrorText + ControlChars.CrLf + Testname
            End If

            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

            System.Media.SystemSounds.Asterisk.Play()
            Application.UseWaitCursor = False

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            If chkKüvettenkennung.Checked = False Then

                ' WaitForCuvette must answer exactly "OK". Any other reply aborts the measurement.
                ErrorText = MyParent._Com1.WaitForCuvette(False, False)
                Application.UseWaitCursor = True

                If ErrorText <> "OK" Then

                    System.Media.SystemSounds.Hand.Play()
                    MyParent._Software.IsBusy = False

                    Application.UseWaitCursor = False

                    Return -999

                End If

                ' The sample cuvette type is compared with the zero's. A first mismatch is read
                ' again after a 2000 ms sleep, and only a lasting mismatch shows an error.
                ' CheckForCorrectCell then gets one more chance. If that fails, the zero is
                ' dropped because the cuvette type changed.
                ErrorText = MyParent._Com1.GetCuvette.Trim()

                If Not ErrorText = FirstCuvette Then
                    frmUVIS.Sleep(2000)
                    ErrorText = MyParent._Com1.GetCuvette.Trim()
                End If

                If Not ErrorText = FirstCuvette Then

                    Text = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                    MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    If MyParent._Com1.CheckForCorrectCell(FirstCuvette) = False Then

                        ErrorText = MyParent._lang.GetLangVal("General", "CuvetteTypeChanged")
                        MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                        MyParent._Software.IsBusy = False
                        NullIsMeasured = False
                        Application.UseWaitCursor = False

                        MyParent._MNMessage.Hide()
                        Return -999
                    End If

                End If

            Else

                ' In manual mode the user only confirms that the sample is in place. No cuvette
                ' type is read.
                cmdWeiter.Visible = True
                Abbrechen = False

                Do
                    Application.DoEvents()
                Loop Until Abbrechen

                cmdWeiter.Visible = False
                Abbrechen = False

            End If

            MyParent._MNMessage.Hide()

            ' The wavelength check repeats for the sample. On the automatic path ErrorText now
            ' holds the sample cuvette type. On the manual path it still holds the prompt text, so
            ' the "14" branch is not taken and only the quartz question applies.
            If WL2 < 295 Then

                If ErrorText = "14" Then
                    Application.UseWaitCursor = False
                    System.Media.SystemSounds.Hand.Play()

                    'If a 14mm cuvette is used the measured data can't be zeroed in the QUARIRIA VIS II photometer:
                    ErrorText = MyParent._lang.GetLangVal("General", "14mm")
                    MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    If (MyParent.IsQuartz) = False Then

                        System.Media.SystemSounds.Hand.Play()
                        Buffer = MyParent._lang.GetLangVal("General", "NoQuartz")
                        Dim result As Integer = MessageBox.Show(Buffer, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)

                        If result = DialogResult.No Then
                            MyParent._Software.IsBusy = False
                            Application.UseWaitCursor = False
                            Return -999
                        End If
                    End If

                End If
            End If

            ' GetExt returns fields separated by ";". The second field, at index 1, holds the
            ' extinction.
            ErrorText = MyParent._Com1.GetExt

            If Not MyParent._Com1.Status Then

                ErrorText = MyParent._lang.GetLangVal("General", "PhotometerError")
                Call MessageBox.Show(ErrorText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                MyParent._Software.IsBusy = False
                Application.UseWaitCursor = False
                Return -999

            End If

            ' Val accepts only "." as the decimal separator whatever the culture, so commas are
            ' converted first.
            ErrorText = ErrorText.Replace(",", ".")


            Werte = ErrorText.Split(";"c)

            ' The value is cut to 5 characters, or 6 when it starts with "-", and any "E" left in
            ' it is removed. Example: "0.5234" becomes "0.523", and Val gives 0.523. A field
            ' shorter than L makes Substring throw, and the Catch returns -999.
            L = 5

            If Werte(1).Substring(0, 1) = "-" Then
                L = 6
            End If

            Werte(1) = Werte(1).Substring(0, L)

            Werte(1) = Werte(1).Replace("E", String.Empty)


            Extinktion = Val(Werte(1))

            ' Readings above 3.5 are flagged as out of range with a beep, but the value is still
            ' returned.
            If Extinktion > 3.5 Then
                MyParent._Geraet.OutOfRange = True
                System.Media.SystemSounds.Hand.Play()
            End If

            ' Same removal step as after the zero: automatic removal, or a prompt and a wait loop
            ' in manual mode.
            If chkKüvettenkennung.Checked = False Then

                If Not (MyParent.RemoveCuvetteFromPhotometer) Then

                    System.Media.SystemSounds.Hand.Play()
                    MyParent._Software.IsBusy = False
                    Application.UseWaitCursor = False
                    MyParent._Software.IsBusy = False
                    Application.UseWaitCursor = False

                    Return -999

                End If

            Else

                cmdWeiter.Visible = True
                Abbrechen = False

                ErrorText = MyParent._lang.GetLangVal("General", "ProbeEntfernen")

                MyParent._MNMessage.txtLabel.Text = ErrorText
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")

                System.Media.SystemSounds.Asterisk.Play()

                MyParent._MNMessage.BringToFront()
                MyParent._MNMessage.Show()

                Do
                    Application.DoEvents()
                Loop Until Abbrechen

                cmdWeiter.Visible = False
                Abbrechen = False

                MyParent._MNMessage.Hide()

            End If

		Catch ex As Exception
			' Logs every parameter. Test is formatted with the form's culture CI.
			WriteError("Sub GetExtinktion, WL = " + WL + ", Küvette = " + Küvette + ", Testname = " + Testname + ", ZeroName = " + ZeroName + ",  Test = " + Test.ToString(CI), ex)

			MyParent._Software.IsBusy = False
			Application.UseWaitCursor = False

			Return -999
		End Try

		' Reached only on success. Only here is AlteWellenlänge updated, which lets the next call
		' keep the zero.
		Application.UseWaitCursor = False

		MyParent._Software.IsBusy = False
        AlteWellenlänge = WL

        Return Extinktion

    End Function
#End Region

#Region "Test Trübung"
	''' <summary>
	''' Returns the turbidimeter's NTU value as an integer, or -999. It checks the connection, stops
	''' barcode mode, starts a measurement on MyParent, requires a "14" cuvette, reads the value and
	''' ends with HaltMeasurement.
	''' </summary>
	Private Function GetTurbidity() As Integer
        Dim Buffer As String = String.Empty
        Dim Turbidity As Integer
        Dim txt As String = String.Empty


        Try

            MyParent._Geraet.OutOfRange = False
            ' Forces the checkbox off, so this reading always uses the automatic cuvette routines.
            ' The checkbox stays off for later extinction calls.
            chkKüvettenkennung.Checked = False

            If MyParent.CheckConnection(New Object, New System.EventArgs) = False Then

                System.Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False

                Return -999

            End If

            ' The reply text of StopBarCode is ignored. Only Status is checked.
            Buffer = MyParent._Com1.StopBarCode()

            If Not MyParent._Com1.Status Then

                txt = MyParent._lang.GetLangVal("General", "PhotometerError")
                Call MessageBox.Show(txt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                Application.UseWaitCursor = False

                Return -999

            End If

            ' The disconnect button and menu entry are disabled while measuring. They are not
            ' re-enabled in this method.
            If MyParent.btnTrennen.Enabled = True Then

                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False

            End If

            ' MessungLäuft, IsBusy and the wait cursor are set after StartMeasurement. The failure
            ' paths below call HaltMeasurement(True), and the success path calls
            ' HaltMeasurement(False).
            MyParent.StartMeasurement()
            MessungLäuft = True
            MyParent._Software.IsBusy = True
            MyParent._Geraet.OutOfRange = False
            Application.UseWaitCursor = True


            MyParent._MNMessage.Hide()
            txt = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")

            txt = txt + ControlChars.CrLf + txtProbe.Text

            MyParent._MNMessage.txtLabel.Text = txt
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            txt = MyParent._Com1.WaitForCuvette(False, False)

            If txt <> "OK" Then

                MyParent.HaltMeasurement(True)

                Return -999

            End If

            MyParent._MNMessage.Hide()

            ' FirstCuvette is form state shared with GetExtinktion and is overwritten here.
            FirstCuvette = MyParent._Com1.GetCuvette.Trim()

            ' Only a cuvette reported as "14" is accepted for turbidity. Any other type stops the
            ' measurement.
            If FirstCuvette <> "14" Then
                Buffer = MyParent._lang.GetLangVal("frmStandard", "TruebungsKuevette")
                Call MessageBox.Show(Buffer, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                MyParent.HaltMeasurement(True)
                Return -999
            End If

            Turbidity = MyParent._Turbidimeter.Get_NTU

            ' Negative readings are clamped, e.g. -3 becomes 0. Status is checked after the read,
            ' so a communication error still returns -999.
            If Turbidity < 0 Then
                Turbidity = 0
            End If

            If Not MyParent._Com1.Status Then

                MyParent.HaltMeasurement(True)
                txt = MyParent._lang.GetLangVal("General", "PhotometerError")
                Call MessageBox.Show(txt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return -999

            End If

            ' Failing to remove the cuvette only sounds a beep. The turbidity value is still
            ' returned.
            If Not (MyParent.RemoveCuvetteFromPhotometer) Then

                System.Media.SystemSounds.Hand.Play()

            End If

            MyParent.HaltMeasurement(False)

            Return Turbidity

        Catch ex As Exception
            ' Logs the exception, clears the busy flag and the wait cursor, and returns the -999
            ' failure value.
            WriteError("Sub GetTurbidity", ex)

            MyParent._Software.IsBusy = False
            Application.UseWaitCursor = False
            Return -999

        End Try

    End Function
#End Region

#Region "Get Verdünnung"
    ''' <summary>
    ''' Returns the dilution factor minus one as invariant text. Val reads the leading number, and
    ''' CInt rounds half to even. Example: "10" gives "9", "2.5" rounds to 2 and gives "1", and
    ''' non-numeric text reads as 0 and gives "-1".
    ''' </summary>
    Private Shared Function GetVerdünnung(ByVal Faktor As String) As String

        Dim VF As Integer

        VF = CInt(Val(Faktor))

        VF -= 1

        Return VF.ToString(System.Globalization.CultureInfo.InvariantCulture)

    End Function
#End Region

End Class
