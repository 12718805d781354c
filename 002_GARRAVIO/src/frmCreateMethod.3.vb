' Builds and validates a measuring method on the form's shared Method object, then saves it.
' cmdSave_Click drives everything: it runs cmdCheck_Click, reads ResultOK, requires a cuvette,
' validates the barcode in mode 0, and fills Method through one Set_As_ routine picked by lstTyp's
' index. It then saves Method either to the photometer or to the database. The Check routines cut
' the typed wavelengths back to their integer part inside the text boxes themselves and compare
' them with the device range. CheckBarCode asks the device, through MyParent._Com1, for its stored
' methods to find a barcode that is already in use.
Imports System.Globalization

Partial Friend Class frmCreateMethod
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every Method field is stored as a trimmed string, and fields a scan does not use are set to
    ''' "0". Method is shared form state, so each field is written on purpose and nothing from an
    ''' earlier mode is left behind.
    ''' </summary>
    Private Sub Set_As_Scan()
        Method.MethodNumber = lstNummer.Text.Trim()
        Method.MethodName = txtTitel.Text.Trim()
        ' Scan is type code "2", the same number as its lstTyp index in cmdSave_Click. Only the
        ' two scan wavelength boxes feed wavelengths here.
        Method.MethodType = "2"
        Method.CalculationType = "0"
        Method.Wavelength1 = txtScanWL1.Text.Trim()
        Method.Wavelength2 = txtScanWL2.Text.Trim()
        Method.Wavelength3 = "0"
        Method.Wavelength4 = "0"
        Method.Unit = "0"
        Method.Form = "0"
        Method.Time1 = "0"
        Method.Time2 = "0"
        Method.Cuvette = lstCuvette.Text.Trim()
        Method.F0 = "0"
        Method.F1 = "0"
        Method.F2 = "0"
        Method.F3 = "0"
        Method.F4 = "0"
        Method.Range1 = "0"
        Method.Range2 = "0"
        Method.Decimals = lstDecimals.Text.Trim()
        Method.Direction = "0"
        Method.Correction = "0"
        ' IsScanKinetic stays "0" here, while Set_As_Scan_Cinetic sets it to "1". This flag and
        ' the type code are what set the two scan modes apart in the stored record.
        Method.IsScanKinetic = "0"
        Method.ScanKineticNumber = "0"
        Method.ScanKineticTime = "0"
        ' The turbidity checkbox becomes the string "1" or "0", the same mapping used in the other
        ' Set_As_ routines.
        If chkTurbidity.Checked = True Then
            Method.MeasureTurbidity = "1"
        Else
            Method.MeasureTurbidity = "0"
        End If
    End Sub

    ''' <summary>
    ''' Works like Set_As_Scan but with type code "4" and wavelengths from the kinetic scan boxes.
    ''' It also stores the repeat count and the interval text that CheckScanCinetic checks.
    ''' </summary>
    Private Sub Set_As_Scan_Cinetic()
        Method.MethodNumber = lstNummer.Text.Trim()
        Method.MethodName = txtTitel.Text.Trim()
        Method.MethodType = "4"
        Method.CalculationType = "0"
        Method.Wavelength1 = txtScanCin1.Text.Trim()
        Method.Wavelength2 = txtScanCin2.Text.Trim()
        Method.Wavelength3 = "0"
        Method.Wavelength4 = "0"
        Method.Unit = "0"
        Method.Form = "0"
        Method.Time1 = "0"
        Method.Time2 = "0"
        Method.Cuvette = lstCuvette.Text.Trim()
        Method.F0 = "0"
        Method.F1 = "0"
        Method.F2 = "0"
        Method.F3 = "0"
        Method.F4 = "0"
        Method.Range1 = "0"
        Method.Range2 = "0"
        Method.Decimals = lstDecimals.Text.Trim()
        Method.Direction = "0"
        Method.Correction = "0"
        Method.IsScanKinetic = "1"
        ' The count and interval are copied as typed. The only changes made to them come from the
        ' Check routine, which cuts the count box back to its integer part.
        Method.ScanKineticNumber = txtScanKinNo.Text.Trim()
        Method.ScanKineticTime = lstScanKinInt.Text.Trim()
        If chkTurbidity.Checked = True Then
            Method.MeasureTurbidity = "1"
        Else
            Method.MeasureTurbidity = "0"
        End If
    End Sub

    ''' <summary>
    ''' Multi mode is type code "1" and is the only shown mode that fills all four wavelengths,
    ''' Time1/Time2 and Direction.
    ''' </summary>
    Private Sub Set_As_Multi()
        Method.MethodNumber = lstNummer.Text.Trim()
        Method.MethodName = txtTitel.Text.Trim()
        Method.MethodType = "1"
        Method.CalculationType = "0"
        Method.Wavelength1 = txtMultiWL1.Text.Trim()
        Method.Wavelength2 = txtMultiWL2.Text.Trim()
        Method.Wavelength3 = txtMultiWL3.Text.Trim()
        Method.Wavelength4 = txtMultiWL4.Text.Trim()
        Method.Unit = "0"
        Method.Form = "0"
        ' Time1 and Time2 come from the two list boxes, not from txtTime1/txtTime2, which
        ' CheckKinetik validates.
        Method.Time1 = lstSekunden2.Text.Trim()
        Method.Time2 = lstMinuten2.Text.Trim()
        Method.Cuvette = lstCuvette.Text.Trim()
        Method.F0 = "0"
        Method.F1 = "0"
        Method.F2 = "0"
        Method.F3 = "0"
        Method.F4 = "0"
        Method.Range1 = "0"
        Method.Range2 = "0"
        Method.Decimals = lstDecimals.Text.Trim()
        ' Direction is the list's SelectedIndex formatted with CI. With no selection the stored
        ' value is "-1".
        Method.Direction = lstRichtung.SelectedIndex.ToString(CI).Trim
        Method.Correction = "0"
        Method.IsScanKinetic = "0"
        Method.ScanKineticNumber = "0"
        Method.ScanKineticTime = "0"
        If chkTurbidity.Checked = True Then
            Method.MeasureTurbidity = "1"
        Else
            Method.MeasureTurbidity = "0"
        End If
    End Sub

    ''' <summary>
    ''' Cuts each Method field down to its maximum stored length. A value already short enough is
    ''' left alone, so "12345" as a wavelength becomes "1234".
    ''' </summary>
    Private Sub CheckMethod()
        Try
            If IsPhotometerMethod Then
                ' The 15-character name limit applies only when the method goes to the photometer.
                ' Names saved to the database keep their full length.
                If Method.MethodName.Length > 15 Then Method.MethodName = Method.MethodName.Substring(0, 15)
            End If
            If Method.Wavelength1.Length > 4 Then Method.Wavelength1 = Method.Wavelength1.Substring(0, 4)
            If Method.Wavelength2.Length > 4 Then Method.Wavelength2 = Method.Wavelength2.Substring(0, 4)
            If Method.Wavelength3.Length > 4 Then Method.Wavelength3 = Method.Wavelength3.Substring(0, 4)
            If Method.Wavelength4.Length > 4 Then Method.Wavelength4 = Method.Wavelength4.Substring(0, 4)
            If Method.Wavelength4.Length > 4 Then Method.Wavelength4 = Method.Wavelength4.Substring(0, 4)
            ' A field that is Nothing would throw at .Length. The catch logs it, and every check
            ' after that point is skipped.
            If Method.Unit.Length > 11 Then Method.Unit = Method.Unit.Substring(0, 11)
            If Method.Form.Length > 12 Then Method.Form = Method.Form.Substring(0, 12)
            If Method.Time1.Length > 4 Then Method.Time1 = Method.Time1.Substring(0, 4)
            If Method.Time2.Length > 4 Then Method.Time2 = Method.Time2.Substring(0, 4)
            If Method.F0.Length > 9 Then Method.F0 = Method.F0.Substring(0, 9)
            If Method.F1.Length > 9 Then Method.F1 = Method.F1.Substring(0, 9)
            If Method.F2.Length > 9 Then Method.F2 = Method.F2.Substring(0, 9)
            If Method.F3.Length > 9 Then Method.F3 = Method.F3.Substring(0, 9)
            If Method.F4.Length > 9 Then Method.F4 = Method.F4.Substring(0, 9)
            If Method.Range1.Length > 9 Then Method.Range1 = Method.Range1.Substring(0, 9)
            If Method.Range2.Length > 9 Then Method.Range2 = Method.Range2.Substring(0, 9)
            ' An out-of-range barcode number is reset to 0 rather than rejected, so 150 or -3 is
            ' stored as 0.
            If Method.BAR_Code_Number > 99 Or Method.BAR_Code_Number < 0 Then
                Method.BAR_Code_Number = 0
            End If
        Catch ex As Exception
            WriteError("Sub CheckMethod", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if either scan wavelength lies outside the device's minimum to 1100. The boxes
    ''' are rewritten first, so any later read of them, such as by Set_As_Scan, sees only the
    ''' integer part.
    ''' </summary>
    Private Function CheckScan() As Boolean
        Dim tmpResult As Boolean = True
        ' The first "." search runs before the Try block. Each later search is re-run on the
        ' already shortened text.
        Dim Punkt As Integer = txtScanWL1.Text.IndexOf(".", 0, StringComparison.Ordinal)
        Try
            If IsPhotometerMethod Then
                ' This shortens Method.MethodName, not txtTitel. Each Set_As_ routine reloads the
                ' name from txtTitel.
                If Method.MethodName.Length > 15 Then Method.MethodName = Method.MethodName.Substring(0, 15)
            End If
            ' The cut happens only when the separator is past position 0. For example "540.7"
            ' becomes "540", and "540,7" is cut by the comma pass below, while ".5" is left as it
            ' is.
            If Punkt > 0 Then txtScanWL1.Text = txtScanWL1.Text.Substring(0, Punkt)
            Punkt = txtScanWL2.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanWL2.Text = txtScanWL2.Text.Substring(0, Punkt)
            Punkt = txtScanWL1.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanWL1.Text = txtScanWL1.Text.Substring(0, Punkt)
            Punkt = txtScanWL2.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanWL2.Text = txtScanWL2.Text.Substring(0, Punkt)
            ' Val reads only the leading numeric part, so "540nm" is checked as 540. Text with no
            ' leading number counts as 0.
            If Val(txtScanWL1.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtScanWL1.Text) > 1100.0 Then tmpResult = False
            If Val(txtScanWL2.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtScanWL2.Text) > 1100.0 Then tmpResult = False
        Catch ex As Exception
            WriteError("Sub CheckScan", ex)
        End Try
        ' If something throws, the error is logged and tmpResult is returned as it stood. That
        ' value is True when the failure came before the range checks.
        Return tmpResult
    End Function

    ''' <summary>
    ''' Same wavelength handling as CheckScan for the kinetic scan boxes, plus limits on the repeat
    ''' count and interval. Unlike the other checks, it does not touch Method.MethodName.
    ''' </summary>
    Private Function CheckScanCinetic() As Boolean
        Dim tmpResult As Boolean = True
        Dim Punkt As Integer
        Try
            Punkt = txtScanCin1.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanCin1.Text = txtScanCin1.Text.Substring(0, Punkt)
            Punkt = txtScanCin2.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanCin2.Text = txtScanCin2.Text.Substring(0, Punkt)
            Punkt = txtScanCin1.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanCin1.Text = txtScanCin1.Text.Substring(0, Punkt)
            Punkt = txtScanCin2.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanCin2.Text = txtScanCin2.Text.Substring(0, Punkt)
            ' The count is also cut to its integer part, so "10,5" becomes "10" before the 2 to
            ' 2880 check.
            Punkt = txtScanKinNo.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanKinNo.Text = txtScanKinNo.Text.Substring(0, Punkt)
            Punkt = txtScanKinNo.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtScanKinNo.Text = txtScanKinNo.Text.Substring(0, Punkt)
            If Val(txtScanCin1.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtScanCin1.Text) > 1100.0 Then tmpResult = False
            If Val(txtScanCin2.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtScanCin2.Text) > 1100.0 Then tmpResult = False
            If Val(txtScanKinNo.Text) < 2 Or Val(txtScanKinNo.Text) > 2880 Then tmpResult = False
            ' The interval is not cut, and Val accepts only "." as a decimal point. So "0.5"
            ' passes the 0.1 to 60 range, while "0,5" reads as 0 and fails.
            If Val(lstScanKinInt.Text) < 0.1 Or Val(lstScanKinInt.Text) > 60 Then tmpResult = False
        Catch ex As Exception
            WriteError("Sub CheckScanCinetic", ex)
        End Try
        Return tmpResult
    End Function

    ''' <summary>
    ''' Checks the four multi-wavelength boxes the same way as CheckScan. All four must be within
    ''' range, and any one failing makes the result False.
    ''' </summary>
    Private Function CheckMulti() As Boolean
        Dim tmpResult As Boolean = True
        Dim Punkt As Integer
        Try
            If IsPhotometerMethod Then
                If Method.MethodName.Length > 15 Then Method.MethodName = Method.MethodName.Substring(0, 15)
            End If
            Punkt = txtMultiWL1.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL1.Text = txtMultiWL1.Text.Substring(0, Punkt)
            Punkt = txtMultiWL2.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL2.Text = txtMultiWL2.Text.Substring(0, Punkt)
            Punkt = txtMultiWL3.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL3.Text = txtMultiWL3.Text.Substring(0, Punkt)
            Punkt = txtMultiWL4.Text.IndexOf(".", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL4.Text = txtMultiWL4.Text.Substring(0, Punkt)
            Punkt = txtMultiWL1.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL1.Text = txtMultiWL1.Text.Substring(0, Punkt)
            Punkt = txtMultiWL2.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL2.Text = txtMultiWL2.Text.Substring(0, Punkt)
            Punkt = txtMultiWL3.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL3.Text = txtMultiWL3.Text.Substring(0, Punkt)
            Punkt = txtMultiWL4.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtMultiWL4.Text = txtMultiWL4.Text.Substring(0, Punkt)
            If Val(txtMultiWL1.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtMultiWL1.Text) > 1100.0 Then tmpResult = False
            If Val(txtMultiWL2.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtMultiWL2.Text) > 1100.0 Then tmpResult = False
            If Val(txtMultiWL3.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtMultiWL3.Text) > 1100.0 Then tmpResult = False
            If Val(txtMultiWL4.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtMultiWL4.Text) > 1100.0 Then tmpResult = False
        Catch ex As Exception
            WriteError("Sub CheckMulti", ex)
        End Try
        Return tmpResult
    End Function

    ''' <summary>
    ''' Checks the single kinetic wavelength, then the two time boxes: txtTime1 must be 5 to 1100
    ''' and txtTime2 2 to 1100.
    ''' </summary>
    Private Function CheckKinetik() As Boolean
        Dim tmpResult As Boolean = True
        Dim Punkt As Integer = txtKinetikWL.Text.IndexOf(".", 0, StringComparison.Ordinal)
        Try
            If IsPhotometerMethod Then
                If Method.MethodName.Length > 15 Then Method.MethodName = Method.MethodName.Substring(0, 15)
            End If
            If Punkt > 0 Then txtKinetikWL.Text = txtKinetikWL.Text.Substring(0, Punkt)
            Punkt = txtKinetikWL.Text.IndexOf(",", 0, StringComparison.Ordinal)
            If Punkt > 0 Then txtKinetikWL.Text = txtKinetikWL.Text.Substring(0, Punkt)
            If Val(txtKinetikWL.Text) < MyParent._Geraet.minimaleWellenLaenge Or Val(txtKinetikWL.Text) > 1100.0 Then tmpResult = False
            ' The time boxes are not cut at a separator, so Val reads "7.5" as 7.5 but "7,5" as 7.
            If Val(txtTime1.Text) < 5 Or Val(txtTime1.Text) > 1100.0 Then tmpResult = False
            If Val(txtTime2.Text) < 2 Or Val(txtTime2.Text) > 1100.0 Then tmpResult = False
        Catch ex As Exception
            WriteError("Sub CheckKinetik", ex)
        End Try
        Return tmpResult
    End Function

    ''' <summary>
    ''' Returns True when no method stored on the device uses BarCode. It returns False on a match
    ''' or on any exception, so a failed device query also blocks the save.
    ''' </summary>
    Private Function CheckBarCode(ByVal BarCode As Integer) As Boolean
        Try
            Dim MethodString As String
            Dim MethodAsString As String = String.Empty
            Dim MethodArray() As String
            Dim MetlistArray() As String = Nothing
            Dim MetList As String = MyParent._Com1.GetMetList
            Dim Counter As Integer = 0

            ' With no stored methods, any barcode is accepted.
            If MetList = String.Empty Then Return True
            ' A trailing ";" is dropped so that Split does not produce a final empty entry. For
            ' example "12;15;" becomes "12;15" and splits into "12" and "15".
            If MetList.Substring(MetList.Length - 1, 1) = ";" Then MetList = MetList.Substring(0, MetList.Length - 1)
            MetlistArray = MetList.Split(";"c)
            For Counter = 0 To MetlistArray.GetUpperBound(0)
                ' Empty entries, such as the one between ";;", are skipped without querying the
                ' device.
                If MetlistArray(Counter) <> String.Empty Then
                    MethodAsString = MyParent._Com1.GetMet(MetlistArray(Counter))
                    MethodArray = MethodAsString.Split(";"c)
                    If MethodArray.GetUpperBound(0) > 8 Then
                        ' The barcode is read from field index 23 of the semicolon-separated
                        ' method record, and Val turns it into an integer for comparison.
                        MethodString = MethodArray(23).Trim
                        Dim BarCodeOld As Integer = CInt(Val(MethodString))
                        If BarCodeOld = BarCode Then Return False
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            WriteError("Function CheckBarCode", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the form without saving. Whatever was already written into Method stays as it is.
    ''' </summary>
    Private Sub cmdBeenden_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        Try
            ' The check handler runs first, and ResultOK is then read to decide whether anything
            ' is saved. A failed check only plays a sound.
            cmdCheck_Click(eventSender, eventArgs)
            If ResultOK Then
                ' A cuvette must be both typed and selected from the list. Otherwise the save
                ' stops with focus on the list and Method untouched.
                If lstCuvette.Text.Trim() = String.Empty Or lstCuvette.SelectedIndex < 0 Then
                    Media.SystemSounds.Hand.Play()
                    lstCuvette.Focus()
                    Exit Sub
                End If
                ' A blank barcode is treated as 0, no barcode, which is not checked for duplicates
                ' (as in frmSaveMethod).
                If txtBarCode.Text.Trim() = String.Empty Then txtBarCode.Text = "0"
                Select Case lstTyp.SelectedIndex
                    Case 0
                        'BarCodeNuber only in Normal Mode
                        If txtBarCode.Enabled Then
                            Dim BarCodeNumber As Integer
                            ' Val turns non-numeric text into 0, so "abc" passes the range check
                            ' as 0 and skips the duplicate lookup.
                            Dim BarCode As Integer = CInt(Val(txtBarCode.Text.Trim()))
                            ' The 0 to 99 range is checked before the device's method list is
                            ' queried for a barcode above 0. A duplicate found there also marks
                            ' the box red and stops the save.
                            If BarCode < 0 Or BarCode > 99 Then
                                Media.SystemSounds.Exclamation.Play()
                                MyParent.SetControlRed(txtBarCode, String.Empty, False)
                                Exit Sub
                            Else
                                BarCodeNumber = CInt(Val(txtBarCode.Text.Trim()))
                                If BarCodeNumber > 0 AndAlso CheckBarCode(BarCodeNumber) = False Then
                                    Media.SystemSounds.Exclamation.Play()
                                    MyParent.SetControlRed(txtBarCode, String.Empty, False)
                                    Exit Sub
                                End If
                            End If
                        End If
                        'only in Normal Mode
                        Set_As_Normal()
                    ' Multi, scan, kinetic and kinetic scan modes skip the barcode checks. An
                    ' index outside 0 to 4 matches no case, so Method is saved with whatever it
                    ' held before.
                    Case 1
                        Set_As_Multi()
                    Case 2
                        Set_As_Scan()
                    Case 3
                        Set_As_Kinetic()
                    Case 4
                        Set_As_Scan_Cinetic()
                End Select
                If IsPhotometerMethod Then
                    ' This check runs after Method has been filled. A refused 40 mm cuvette (list
                    ' index 3 on a device without one) leaves the new values in Method but saves
                    ' nothing, and the form stays open.
                    If lstCuvette.SelectedIndex = 3 And MyParent._Geraet.Hat40MM = False Then
                        MessageBox.Show(MyParent._lang.GetLangVal("General", "No40mm"), MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Me.SaveToPhotometer()
                    MethodIsSaved = True
                Else
                    Me.SaveToDatabase()
                    MethodIsSaved = True
                End If
            Else
                Media.SystemSounds.Asterisk.Play()
            End If
            ' The form closes only once MethodIsSaved is set. Exceptions from saving are logged by
            ' the catch before the flag is set, so the form stays open after them.
            If MethodIsSaved Then Me.Close()
        Catch ex As Exception
            WriteError("Sub cmdSave_Click", ex)
        End Try
    End Sub

End Class
