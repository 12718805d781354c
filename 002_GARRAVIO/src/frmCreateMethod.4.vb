' Collects a measuring method's wavelengths, factors, ranges and timings from the form's controls,
' checks them and hands the result to the parent form. The user picks the method type in lstTyp;
' its handler shows the matching group box at a fixed spot, parks the others out of view and
' renumbers the tab order. cmdCheck_Click checks the method number with the instrument, trims and
' defaults the text fields and copies them into NewMethod by type. It then calls CheckResult,
' whose verdict is shown in lblToolTip and kept in ResultOK. SaveToDatabase passes Method to
' ElternFormular as a new or an edited entry and sets the writer's log message, and every handler
' passes its exceptions to WriteError under its own name.
Partial Friend Class frmCreateMethod
    Inherits System.Windows.Forms.Form

#Region " Controls "
   
    ''' <summary>
    ''' Builds NewMethod in three stages: an optional number check through MyParent._Com1, then
    ''' normalising the text fields (length caps, defaults, comma to dot), then a per-type Select
    ''' that validates wavelengths and fills every NewMethod field, setting fields the type does not
    ''' use to "0". Each failed check plays a sound or moves focus and leaves with Exit Sub, so
    ''' CheckResult is reached only after every earlier step has passed.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click

        Try
            ' Runs only for photometer methods outside edit mode; in every other case the number
            ' is not checked here.
            If Me.IsPhotometerMethod And Not MyParent._Software.IsInEditMode Then
                ' IsMetFree answers "true" for a free number and "false" for a taken one.
                If LCase(MyParent._Com1.IsMetFree(Me.lstNummer.Text.Trim)) <> "true" Then
                    Me.lblNummer.ForeColor = Color.Red
                    Media.SystemSounds.Hand.Play()
                    Exit Sub
                Else
                    ' Black clears a red mark left on the label by an earlier failed check.
                    Me.lblNummer.ForeColor = Color.Black
                    If Me.txtTitel.Text.Trim.Length > 15 Then
                        ' The title is capped at 15 characters only on this path; a 20-character
                        ' title keeps its first 15 after trimming.
                        Me.txtTitel.Text = Me.txtTitel.Text.Trim.Substring(0, 15)
                    End If
                End If
            End If

            ' The lines below cap each field at a fixed length and fill a blank field with a
            ' default: Form and Unit keep 10 characters and F0 to F4 keep 8, blank Title and Form
            ' become "unknown", and blank factors become "0". Example: "1.23456789" in txtF1
            ' becomes "1.234567".
            If Me.txtTitel.Text.Trim.Length = 0 Then : Me.txtTitel.Text = "unknown" : End If
            If Me.txtForm.Text.Trim.Length > 10 Then : Me.txtForm.Text = Me.txtForm.Text.Substring(0, 10) : End If
            If Me.txtForm.Text.Trim.Length = 0 Then : Me.txtForm.Text = "unknown" : End If
            If Me.lstUnit.Text.Trim.Length > 10 Then : Me.lstUnit.Text = Me.lstUnit.Text.Substring(0, 10) : End If
            ' A blank unit becomes a single space; in the Normal case NewMethod.Unit receives this
            ' space, and the check after the Select turns it into "0".
            If Me.lstUnit.Text.Trim.Length = 0 Then : Me.lstUnit.Text = " " : End If
            If Me.txtF0.Text.Trim.Length > 8 Then : Me.txtF0.Text = Me.txtF0.Text.Trim.Substring(0, 8) : End If
            If Me.txtF0.Text.Trim.Length = 0 Then : Me.txtF0.Text = "0" : End If
            If Me.txtF1.Text.Trim.Length > 8 Then : Me.txtF1.Text = Me.txtF1.Text.Trim.Substring(0, 8) : End If
            If Me.txtF1.Text.Trim.Length = 0 Then : Me.txtF1.Text = "0" : End If
            If Me.txtF2.Text.Trim.Length > 8 Then : Me.txtF2.Text = Me.txtF2.Text.Trim.Substring(0, 8) : End If
            If Me.txtF2.Text.Length = 0 Then : Me.txtF2.Text = "0" : End If
            If Me.txtF3.Text.Trim.Length > 8 Then : Me.txtF3.Text = Me.txtF3.Text.Trim.Substring(0, 8) : End If
            If Me.txtF3.Text.Trim.Length = 0 Then : Me.txtF3.Text = "0" : End If
            If Me.txtF4.Text.Trim.Length > 8 Then : Me.txtF4.Text = Me.txtF4.Text.Trim.Substring(0, 8) : End If
            If Me.txtF4.Text.Trim.Length = 0 Then : Me.txtF4.Text = "0" : End If

            'Null bedeutet das nicht kalibriert ist!!!!!!
            If Me.lstCuvette.SelectedIndex <> 1 And Me.chkTurbidity.Checked = True Then
                Media.SystemSounds.Hand.Play()
                Me.lstCuvette.Focus()
                Exit Sub
            End If

            ' Decimal commas become dots because VB's Val reads only a dot as the decimal
            ' separator: Val("1,5") stops at the comma and gives 1, while Val("1.5") gives 1.5.
            ' CheckResult refuses F0 to F4, Von and Bis when they hold a comma after the first
            ' character, and this replacement keeps that test from failing on this path.
            Me.txtF0.Text = Me.txtF0.Text.Replace(",", ".")
            Me.txtF1.Text = Me.txtF1.Text.Replace(",", ".")
            Me.txtF2.Text = Me.txtF2.Text.Replace(",", ".")
            Me.txtF3.Text = Me.txtF3.Text.Replace(",", ".")
            Me.txtF4.Text = Me.txtF4.Text.Replace(",", ".")
            Me.txtVon.Text = Me.txtVon.Text.Replace(",", ".")
            Me.txtBis.Text = Me.txtBis.Text.Replace(",", ".")

            ' Cleared before NewMethod is filled, so an Exit Sub from the per-type checks below
            ' leaves the result marked as not OK.
            Me.ResultOK = False

            Me.NewMethod.MethodNumber = Me.lstNummer.Text
            Me.NewMethod.MethodName = Me.txtTitel.Text
            ' The type is stored as the list index in text, formatted with CI; the third entry
            ' (Scan) gives "2".
            Me.NewMethod.MethodType = Me.lstTyp.SelectedIndex.ToString(Me.CI)
            Me.NewMethod.Cuvette = Me.lstCuvette.Text

            ' Each case validates its own wavelength boxes and then fills all fields. Wavelengths
            ' must be no greater than 1100 and not below MyParent._Geraet.minimaleWellenLaenge.
            ' Val reads leading digits only, so "500nm" counts as 500 and text with no digits
            ' counts as 0.
            Select Case Me.lstTyp.SelectedIndex

                Case 0 'Normal

                    ' Normal takes one wavelength of at most four characters, so "12345" is
                    ' refused before its value is tested. Factors, unit, form, range and direction
                    ' come from the shared fields; the other wavelengths, the times and the
                    ' scan-kinetic fields are set to "0".
                    If Me.txtNormalWL.Text.Trim.Length = 0 Then Me.txtNormalWL.Focus() : Exit Sub
                    If Me.txtNormalWL.Text.Trim.Length > 4 Then Me.txtNormalWL.Focus() : Exit Sub
                    If Val(Me.txtNormalWL.Text.Trim) > 1100 Or Val(Me.txtNormalWL.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtNormalWL.Focus() : Exit Sub
                    Me.NewMethod.CalculationType = "0"
                    Me.NewMethod.Wavelength1 = Me.txtNormalWL.Text
                    Me.NewMethod.Wavelength2 = "0"
                    Me.NewMethod.Wavelength3 = "0"
                    Me.NewMethod.Wavelength4 = "0"
                    Me.NewMethod.Unit = Me.lstUnit.Text
                    Me.NewMethod.Form = Me.txtForm.Text
                    Me.NewMethod.F0 = Me.txtF0.Text
                    Me.NewMethod.F1 = Me.txtF1.Text
                    Me.NewMethod.F2 = Me.txtF2.Text
                    Me.NewMethod.F3 = Me.txtF3.Text
                    Me.NewMethod.F4 = Me.txtF4.Text
                    Me.NewMethod.Range1 = Me.txtVon.Text
                    Me.NewMethod.Range2 = Me.txtBis.Text
                    Me.NewMethod.Time1 = "0"
                    Me.NewMethod.Time2 = "0"
                    Me.NewMethod.Direction = Me.lstRichtung.Text
                    Me.NewMethod.ScanKineticTime = "0"
                    Me.NewMethod.ScanKineticNumber = "0"
                    Me.NewMethod.IsScanKinetic = "0"

                Case 1 'Multi

                    ' Multi needs the first two wavelengths and range-checks them; the third and
                    ' fourth are checked only when not blank, and a blank one is stored as its
                    ' empty text. Factors, range, times and direction are set to "0".
                    If Me.txtMultiWL1.Text.Trim.Length = 0 Then Me.txtMultiWL1.Focus() : Exit Sub
                    If Val(Me.txtMultiWL1.Text.Trim) > 1100 Or Val(Me.txtMultiWL1.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Exit Sub
                    If Me.txtMultiWL2.Text.Trim.Length = 0 Then Me.txtMultiWL2.Focus() : Exit Sub
                    If Val(Me.txtMultiWL2.Text.Trim) > 1100 Or Val(Me.txtMultiWL2.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Exit Sub
                    If Not Me.txtMultiWL3.Text.Trim = String.Empty Then
                        If Val(Me.txtMultiWL3.Text.Trim) > 1100 Or Val(Me.txtMultiWL3.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtMultiWL3.Focus() : Exit Sub
                    End If
                    If Not Me.txtMultiWL4.Text.Trim = String.Empty Then
                        If Val(Me.txtMultiWL4.Text.Trim) > 1100 Or Val(Me.txtMultiWL4.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtMultiWL4.Focus() : Exit Sub
                    End If
                    Me.NewMethod.Wavelength1 = Me.txtMultiWL1.Text
                    Me.NewMethod.Wavelength2 = Me.txtMultiWL2.Text
                    Me.NewMethod.Wavelength3 = Me.txtMultiWL3.Text
                    Me.NewMethod.Wavelength4 = Me.txtMultiWL4.Text
                    Me.NewMethod.Range1 = "0"
                    Me.NewMethod.Range2 = "0"
                    Me.NewMethod.Time1 = "0"
                    Me.NewMethod.Time2 = "0"
                    Me.NewMethod.F0 = "0"
                    Me.NewMethod.F1 = "0"
                    Me.NewMethod.F2 = "0"
                    Me.NewMethod.F3 = "0"
                    Me.NewMethod.F4 = "0"
                    Me.NewMethod.Decimals = Me.lstDecimals.Text
                    Me.NewMethod.Direction = "0"
                    Me.NewMethod.ScanKineticTime = "0"
                    Me.NewMethod.ScanKineticNumber = "0"
                    Me.NewMethod.IsScanKinetic = "0"

                Case 2 'Scan

                    ' Scan needs two wavelengths, each non-empty, at most four characters long and
                    ' in range; every factor, range and time is stored as "0".
                    If Me.txtScanWL1.Text.Trim.Length = 0 Then Me.txtScanWL1.Focus() : Exit Sub
                    If Me.txtScanWL1.Text.Trim.Length > 4 Then Me.txtScanWL1.Focus() : Exit Sub
                    If Val(Me.txtScanWL1.Text.Trim) > 1100 Or Val(Me.txtScanWL1.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtScanWL1.Focus() : Exit Sub
                    If Me.txtScanWL2.Text.Trim.Length = 0 Then Me.txtScanWL2.Focus() : Exit Sub
                    If Me.txtScanWL2.Text.Trim.Length > 4 Then Me.txtScanWL2.Focus() : Exit Sub
                    If Val(Me.txtScanWL2.Text.Trim) > 1100 Or Val(Me.txtScanWL2.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtScanWL2.Focus() : Exit Sub
                    Me.NewMethod.Wavelength1 = Me.txtScanWL1.Text
                    Me.NewMethod.Wavelength2 = Me.txtScanWL2.Text
                    Me.NewMethod.Wavelength3 = "0"
                    Me.NewMethod.Wavelength4 = "0"
                    Me.NewMethod.Range1 = "0"
                    Me.NewMethod.Range2 = "0"
                    Me.NewMethod.Time1 = "0"
                    Me.NewMethod.Time2 = "0"
                    Me.NewMethod.F0 = "0"
                    Me.NewMethod.F1 = "0"
                    Me.NewMethod.F2 = "0"
                    Me.NewMethod.F3 = "0"
                    Me.NewMethod.F4 = "0"
                    Me.NewMethod.Decimals = Me.lstDecimals.Text
                    Me.NewMethod.Direction = "0"
                    Me.NewMethod.ScanKineticTime = "0"
                    Me.NewMethod.ScanKineticNumber = "0"
                    Me.NewMethod.IsScanKinetic = "0"

                Case 3 'kinetik

                    ' Kinetics takes one wavelength and copies Time1 and Time2 as typed; their
                    ' limits are enforced only in CheckResult.
                    If Me.txtKinetikWL.Text.Trim.Length = 0 Then Me.txtKinetikWL.Focus() : Exit Sub
                    If Me.txtKinetikWL.Text.Trim.Length > 4 Then Me.txtKinetikWL.Focus() : Exit Sub
                    If Val(Me.txtKinetikWL.Text.Trim) > 1100 Or Val(Me.txtKinetikWL.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtKinetikWL.Focus() : Exit Sub
                    Me.NewMethod.Wavelength1 = Me.txtKinetikWL.Text
                    Me.NewMethod.Wavelength2 = "0"
                    Me.NewMethod.Wavelength3 = "0"
                    Me.NewMethod.Wavelength4 = "0"
                    Me.NewMethod.Range1 = "0"
                    Me.NewMethod.Range2 = "0"
                    Me.NewMethod.Time1 = Me.txtTime1.Text
                    Me.NewMethod.Time2 = Me.txtTime2.Text
                    Me.NewMethod.F0 = "0"
                    Me.NewMethod.F1 = "0"
                    Me.NewMethod.F2 = "0"
                    Me.NewMethod.F3 = "0"
                    Me.NewMethod.F4 = "0"
                    Me.NewMethod.Decimals = Me.lstDecimals.Text
                    Me.NewMethod.Direction = "0"
                    Me.NewMethod.ScanKineticTime = "0"
                    Me.NewMethod.ScanKineticNumber = "0"
                    Me.NewMethod.IsScanKinetic = "0"

                Case 4 'Scan-Kinetik

                    ' Scan-kinetics takes two wavelengths, stored trimmed, plus the interval from
                    ' lstScanKinInt and the count from txtScanKinNo; IsScanKinetic is "1" only in
                    ' this case.
                    If Me.txtScanCin1.Text.Trim.Length = 0 Then Me.txtScanCin1.Focus() : Exit Sub
                    If Me.txtScanCin1.Text.Trim.Length > 4 Then Me.txtScanCin1.Focus() : Exit Sub
                    If Val(Me.txtScanCin1.Text.Trim) > 1100 Or Val(Me.txtScanCin1.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtScanCin1.Focus() : Exit Sub

                    If Me.txtScanCin2.Text.Trim.Length = 0 Then Me.txtScanCin2.Focus() : Exit Sub
                    If Me.txtScanCin2.Text.Trim.Length > 4 Then Me.txtScanCin2.Focus() : Exit Sub
                    If Val(Me.txtScanCin2.Text.Trim) > 1100 Or Val(Me.txtScanCin2.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Me.txtScanCin2.Focus() : Exit Sub

                    Me.NewMethod.Wavelength1 = Me.txtScanCin1.Text.Trim
                    Me.NewMethod.Wavelength2 = Me.txtScanCin2.Text.Trim
                    Me.NewMethod.Wavelength3 = "0"
                    Me.NewMethod.Wavelength4 = "0"
                    Me.NewMethod.Range1 = "0"
                    Me.NewMethod.Range2 = "0"
                    Me.NewMethod.Time1 = "0"
                    Me.NewMethod.Time2 = "0"
                    Me.NewMethod.F0 = "0"
                    Me.NewMethod.F1 = "0"
                    Me.NewMethod.F2 = "0"
                    Me.NewMethod.F3 = "0"
                    Me.NewMethod.F4 = "0"
                    Me.NewMethod.Decimals = "0"
                    Me.NewMethod.Direction = "0"
                    Me.NewMethod.ScanKineticTime = Me.lstScanKinInt.Text.Trim
                    Me.NewMethod.ScanKineticNumber = Me.txtScanKinNo.Text.Trim
                    Me.NewMethod.IsScanKinetic = "1"

            End Select

            ' Decimals and Correction are assigned here for every type, after the Select has run.
            Me.NewMethod.Decimals = Me.lstDecimals.Text
            Me.NewMethod.Correction = "0"

            ' A blank or single-space Unit or Form is stored as "0" and a blank name as "unknown",
            ' so these three fields never stay blank in NewMethod.
            If Me.NewMethod.Unit = String.Empty Or Me.NewMethod.Unit = " " Then Me.NewMethod.Unit = "0"
            If Me.NewMethod.Form = String.Empty Or Me.NewMethod.Form = " " Then Me.NewMethod.Form = "0"
            If Me.NewMethod.MethodName = String.Empty Or Me.NewMethod.MethodName = " " Then Me.NewMethod.MethodName = "unknown"

            ' The verdict shows the localised text CheckResultPos in green or CheckResultNeg in
            ' red, and ResultOK records it for code that reads the form after the check.
            If Me.CheckResult Then

                Me.lblToolTip.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "CheckResultPos")
                Me.lblToolTip.ForeColor = Color.Green
                Me.lblToolTip.Font = Me.fFont

                Me.ResultOK = True

            Else

                Me.lblToolTip.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "CheckResultNeg")
                Me.lblToolTip.ForeColor = Color.Red
                Me.lblToolTip.Font = Me.fFont

                Me.ResultOK = False

            End If

        Catch ex As Exception
            ' An exception is logged under this handler's name, and ResultOK keeps whatever value
            ' it held at that moment.
            Me.WriteError("Sub cmdCheck_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Re-checks the controls themselves, not NewMethod, against the rules of the selected type and
    ''' returns False at the first rule that is broken. A type index outside 0 to 4 matches no case,
    ''' has no rules and reaches Return True.
    ''' </summary>
    Private Function CheckResult() As Boolean

        Try
            'Null bedeutet nicht kalibriert!!!!
            If Me.chkTurbidity.Checked = True And Me.lstCuvette.SelectedIndex <> 1 Then Return False

            'Bedienerführung!
            Select Case Me.lstTyp.SelectedIndex

                Case 0 'Normal

                    ' Normal needs the wavelength in range and non-empty unit, form, F0, F1,
                    ' seconds and minutes lists and range limits Von and Bis. It also refuses a
                    ' comma after the first character of F0 to F4, Von or Bis.
                    If Me.txtNormalWL.Text = String.Empty Then Return False
                    If Val(Me.txtNormalWL.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtNormalWL.Text) > 1100 Then Return False
                    If Me.lstUnit.Text = String.Empty Then Return False
                    If Me.txtForm.Text = String.Empty Then Return False
                    If Me.txtF0.Text = String.Empty Then Return False
                    If Me.txtF1.Text = String.Empty Then Return False
                    If Me.lstSekunden.Text = String.Empty Then Return False
                    If Me.lstMinuten.Text = String.Empty Then Return False
                    If (Me.txtF0.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0 Or Me.txtF1.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0 Or Me.txtF2.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0 Or Me.txtF3.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0 Or Me.txtF4.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0) Then Return False

                    If (Me.txtVon.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0 Or Me.txtBis.Text.IndexOf(",", 0, StringComparison.Ordinal) > 0) Then Return False
                    If Me.txtVon.Text = String.Empty Then Return False
                    If Me.txtBis.Text = String.Empty Then Return False

                Case 1 'Mulit

                    ' The third and fourth multi wavelengths are tested only when Val gives a
                    ' non-zero value, so both a blank box and "0" pass.
                    If Me.txtMultiWL1.Text.Trim = String.Empty Then Return False
                    If Val(Me.txtMultiWL1.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtMultiWL1.Text.Trim) > 1100 Then Return False
                    If Me.txtMultiWL2.Text.Trim = String.Empty Then Return False
                    If Val(Me.txtMultiWL2.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtMultiWL2.Text.Trim) > 1100 Then Return False
                    If Not Val(Me.txtMultiWL3.Text.Trim) = 0 Then
                        If Val(Me.txtMultiWL3.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                        If Val(Me.txtMultiWL3.Text.Trim) > 1100 Then Return False
                    End If
                    If Not Val(Me.txtMultiWL4.Text.Trim) = 0 Then
                        If Val(Me.txtMultiWL4.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                        If Val(Me.txtMultiWL4.Text.Trim) > 1100 Then Return False
                    End If

                Case 2 'Scan

                    ' Scan requires both wavelengths to be present and between the instrument
                    ' minimum and 1100.
                    If Me.txtScanWL1.Text = String.Empty Then Return False
                    If Val(Me.txtScanWL1.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtScanWL1.Text) > 1100 Then Return False
                    If Me.txtScanWL2.Text = String.Empty Then Return False
                    If Val(Me.txtScanWL2.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtScanWL2.Text) > 1100 Then Return False

                Case 3 'kinetik

                    ' Kinetics also limits Time1 to 5 through 999 and Time2 to 1 through 99, both
                    ' inclusive; Time1 "4" fails and "999" passes.
                    If Me.txtKinetikWL.Text = String.Empty Then Return False
                    If Val(Me.txtKinetikWL.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtKinetikWL.Text) > 1100 Then Return False
                    If Me.txtTime1.Text = String.Empty Then Return False
                    If Val(Me.txtTime1.Text) < 5 Then Return False
                    If Val(Me.txtTime1.Text) > 999 Then Return False
                    If Me.txtTime2.Text = String.Empty Then Return False
                    If Val(Me.txtTime2.Text) < 1 Then Return False
                    If Val(Me.txtTime2.Text) > 99 Then Return False

                Case 4 'Scan-Kinetik

                    ' Scan-kinetics also limits txtScanKinNo to 2 through 2880 and lstScanKinInt
                    ' to 0.1 through 60, both inclusive; a count of "1" fails.
                    If Me.txtScanCin1.Text = String.Empty Then Return False
                    If Val(Me.txtScanCin1.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtScanCin1.Text) > 1100 Then Return False
                    If Me.txtScanCin2.Text = String.Empty Then Return False
                    If Val(Me.txtScanCin2.Text) < MyParent._Geraet.minimaleWellenLaenge Then Return False
                    If Val(Me.txtScanCin2.Text) > 1100 Then Return False
                    If Me.txtScanKinNo.Text = String.Empty Then Return False
                    If Val(Me.txtScanKinNo.Text) < 2 Then Return False
                    If Val(Me.txtScanKinNo.Text) > 2880 Then Return False
                    If Me.lstScanKinInt.Text = String.Empty Then Return False
                    If Val(Me.lstScanKinInt.Text) < 0.1 Then Return False
                    If Val(Me.lstScanKinInt.Text) > 60 Then Return False

            End Select

        Catch ex As Exception
            Me.WriteError("Function CheckResult", ex)
        End Try

        Return True

    End Function

    Private Sub txtBarCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarCode.TextChanged
        ' Passes the barcode box to MyParent.SetControlWindow whenever its text changes.
        If Me.txtBarCode.Text.Length >= 0 Then MyParent.SetControlWindow(Me.txtBarCode)
    End Sub

    ''' <summary>
    ''' Shows the group box for the chosen type at (14,153) and brings it to the front, then hides
    ''' the other four, moves them to (535,330) and sends them back. The mapping is: 0 GroupBox2, 1
    ''' GroupBox5, 2 GroupBox4, 3 GroupBox3, 4 GroupBox6. Tab indexes are then set in steps of 100
    ''' so that Tab walks the visible fields in a fixed order.
    ''' </summary>
    Private Sub lstTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTyp.SelectedIndexChanged

        Dim pNormal As Point = New Point
        Dim pResult As Point = New Point

        Try

            pNormal.X = 14
            pNormal.Y = 153

            pResult.X = 535
            pResult.Y = 330

            Select Case Me.lstTyp.SelectedIndex

                Case 0 'Normal

                    ' The Normal tab order starts at 1100 with lstUnit and runs through txtForm,
                    ' direction, range, seconds, minutes and the wavelength to txtF4 at 2300.
                    Me.GroupBox2.Location = pNormal
                    Me.GroupBox2.Visible = True
                    Me.GroupBox2.BringToFront()
                    Me.GroupBox3.Visible = False
                    Me.GroupBox3.Location = pResult
                    Me.GroupBox3.SendToBack()
                    Me.GroupBox4.Visible = False
                    Me.GroupBox4.Location = pResult
                    Me.GroupBox4.SendToBack()
                    Me.GroupBox5.Visible = False
                    Me.GroupBox5.Location = pResult
                    Me.GroupBox5.SendToBack()
                    Me.GroupBox6.Visible = False
                    Me.GroupBox6.Location = pResult
                    Me.GroupBox6.SendToBack()

                    'reihenfolgen fur tabulator anstossen 
                    Me.lstUnit.TabIndex = 1100
                    Me.txtForm.TabIndex = 1200
                    Me.lstRichtung.TabIndex = 1300
                    Me.txtVon.TabIndex = 1400
                    Me.txtBis.TabIndex = 1500
                    Me.lstSekunden.TabIndex = 1600
                    Me.lstMinuten.TabIndex = 1700
                    Me.txtNormalWL.TabIndex = 1800
                    Me.txtF0.TabIndex = 1900
                    Me.txtF1.TabIndex = 2000
                    Me.txtF2.TabIndex = 2100
                    Me.txtF3.TabIndex = 2200
                    Me.txtF4.TabIndex = 2300
                    '---------------------------------------------

                Case 1 'Multi

                    ' The Multi tab order runs from the four wavelength boxes (1000 to 1300) to
                    ' the second seconds and minutes lists.
                    Me.GroupBox5.Location = pNormal
                    Me.GroupBox5.Visible = True
                    Me.GroupBox5.BringToFront()
                    Me.GroupBox3.Visible = False
                    Me.GroupBox3.Location = pResult
                    Me.GroupBox3.SendToBack()
                    Me.GroupBox4.Visible = False
                    Me.GroupBox4.Location = pResult
                    Me.GroupBox4.SendToBack()
                    Me.GroupBox2.Visible = False
                    Me.GroupBox2.Location = pResult
                    Me.GroupBox2.SendToBack()
                    Me.GroupBox6.Visible = False
                    Me.GroupBox6.Location = pResult
                    Me.GroupBox6.SendToBack()

                    'reihenfolgen fur tabulator anstossen 
                    Me.txtMultiWL1.TabIndex = 1000
                    Me.txtMultiWL2.TabIndex = 1100
                    Me.txtMultiWL3.TabIndex = 1200
                    Me.txtMultiWL4.TabIndex = 1300
                    Me.lstSekunden2.TabIndex = 1400
                    Me.lstMinuten2.TabIndex = 1500
                    '---------------------------------------------

                Case 2 'Scan

                    ' The Scan layout sets tab order only for its two wavelength boxes, 1000 and
                    ' 1100.
                    Me.GroupBox4.Location = pNormal
                    Me.GroupBox4.Visible = True
                    Me.GroupBox4.BringToFront()
                    Me.GroupBox3.Visible = False
                    Me.GroupBox3.Location = pResult
                    Me.GroupBox3.SendToBack()
                    Me.GroupBox2.Visible = False
                    Me.GroupBox2.Location = pResult
                    Me.GroupBox2.SendToBack()
                    Me.GroupBox5.Visible = False
                    Me.GroupBox5.Location = pResult
                    Me.GroupBox5.SendToBack()
                    Me.GroupBox6.Visible = False
                    Me.GroupBox6.Location = pResult
                    Me.GroupBox6.SendToBack()

                    'reihenfolgen fur tabulator anstossen 
                    Me.txtScanWL1.TabIndex = 1000
                    Me.txtScanWL2.TabIndex = 1100
                    '---------------------------------------------

                Case 3 'kinetik

                    ' In the Kinetics layout the two times come before the wavelength in tab
                    ' order.
                    Me.GroupBox3.Location = pNormal
                    Me.GroupBox3.Visible = True
                    Me.GroupBox3.BringToFront()
                    Me.GroupBox2.Visible = False
                    Me.GroupBox2.Location = pResult
                    Me.GroupBox2.SendToBack()
                    Me.GroupBox4.Visible = False
                    Me.GroupBox4.Location = pResult
                    Me.GroupBox4.SendToBack()
                    Me.GroupBox5.Visible = False
                    Me.GroupBox5.Location = pResult
                    Me.GroupBox5.SendToBack()
                    Me.GroupBox6.Visible = False
                    Me.GroupBox6.Location = pResult
                    Me.GroupBox6.SendToBack()

                    'reihenfolgen fur tabulator anstossen 
                    Me.txtTime1.TabIndex = 1000
                    Me.txtTime2.TabIndex = 1100
                    Me.txtKinetikWL.TabIndex = 1200
                    '---------------------------------------------

                Case 4  'Scan-Kinetik

                    ' The Scan-kinetics tab order runs from both wavelengths to the count and then
                    ' the interval list.
                    Me.GroupBox6.Location = pNormal
                    Me.GroupBox6.Visible = True
                    Me.GroupBox6.BringToFront()
                    Me.GroupBox2.Visible = False
                    Me.GroupBox2.Location = pResult
                    Me.GroupBox2.SendToBack()
                    Me.GroupBox3.Visible = False
                    Me.GroupBox3.Location = pResult
                    Me.GroupBox3.SendToBack()
                    Me.GroupBox4.Visible = False
                    Me.GroupBox4.Location = pResult
                    Me.GroupBox4.SendToBack()
                    Me.GroupBox5.Visible = False
                    Me.GroupBox5.Location = pResult
                    Me.GroupBox5.SendToBack()

                    'reihenfolgen fur tabulator anstossen 
                    Me.txtScanCin1.TabIndex = 1000
                    Me.txtScanCin2.TabIndex = 1100
                    Me.txtScanKinNo.TabIndex = 1200
                    Me.lstScanKinInt.TabIndex = 1300
                    '---------------------------------------------

            End Select

        Catch ex As Exception

            Me.WriteError("Sub lstTyp_SelectedIndexChanged", ex)

        Finally

            pNormal = New Point
            pResult = New Point

        End Try

    End Sub

#End Region

#Region " Save to Database "

    ''' <summary>
    ''' Hands Method to ElternFormular, through Edit_Save_Left when IsEdit is set and through
    ''' New_Save_Left otherwise. It also sets MyParent._Writer.Save_Message to a line naming the
    ''' current user and the method, such as "   - user A saved new B in database" or "... edited B
    ''' in database".
    ''' </summary>
    Private Sub SaveToDatabase()

        Try

            If Me.IsEdit Then
                Me.ElternFormular.Edit_Save_Left = Me.Method
                Me.MyParent._Writer.Save_Message = "   - user " & Me.MyParent._MN_User.User_Name & " edited " & Me.Method.MethodName & " in database"
            Else
                Me.ElternFormular.New_Save_Left = Me.Method
                Me.MyParent._Writer.Save_Message = "   - user " & Me.MyParent._MN_User.User_Name & " saved new " & Me.Method.MethodName & " in database"
            End If

        Catch ex As Exception
            Me.WriteError("Sub SaveToDatabase", ex)
        End Try

    End Sub

#End Region

End Class
