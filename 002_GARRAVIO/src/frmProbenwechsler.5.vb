Imports System.Math
Imports System.Drawing.Printing
Imports System.Security
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Friend Class frmProbenwechsler
	Inherits System.Windows.Forms.Form

#Region " Autosampler "

    '*************************************************************************
    'Begin der Probenmessung in einer Messsequenz von n Proben
    '************************************************************************
    Private Function BeginAutosamplerSequence(ByVal myAnzahl As Integer, ByVal myTiefe As Integer, ByVal myPumpzeit As Integer) As Boolean

        ' Each step returns False at the first failure. A device command that fails only plays a
        ' sound and returns, without HaltMeasurement. A set cancel flag goes through
        ' MessungAbbrechen with checkpoint numbers 64 to 69, so the log shows where the stop was
        ' noticed. Exceptions are logged and also end in HaltMeasurement.
        Try
            'INITIALISIERUNG ----------------------------------------------------

            'Typenwechsler nach unten
            MyParent._Com1.StopBarCode()
            ' Status is read right after StopBarCode. If the photometer reports a failure, the run
            ' is refused before the autosampler moves at all.
            If MyParent._Com1.Status = False Then
                Zeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Zeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                HaltMeasurement()
                Return False
            End If

            'Progress Fenster unsichtbar
            MyParent._MNMessage.Hide()

            'Define Standard Wellenlänge gibt Resultate der Ausgangsmessung zurück
            If chkLoadStandardMethods.Checked Then
                ' The wavelength is sent only in standard mode, and Status is checked again
                ' afterwards, so a photometer that does not reach the wavelength stops the run
                ' here.
                MyParent._Com1.GoToW(lstWellenlänge.Text.Trim, True, True)
                If MyParent._Com1.Status = False Then
                    Zeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(Zeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    HaltMeasurement()
                    Return False
                End If
            End If

            'Progressbar visible
            ProgressBar1.Minimum = 0
            ' The range is the sample count plus two. For example, 10 samples give 0..12.
            ' EndAutosamplerSequence adds one more step at the end, or wraps to 0 when the bar is
            ' already full.
            ProgressBar1.Maximum = myAnzahl + 2
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            ' MessungLäuft is set only once the photometer checks have passed. HaltMeasurement and
            ' ResetMethod clear it again.
            MessungLäuft = True

            'VOR DER MESSUNG -----------------------------------------

            If chkVor.Checked Then

                'Statusmeldung auf Fenster 
                lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "KuevetteSpuelen")

                ' The rinse side comes from rbtLinks. The zero-position handlers at the end of the
                ' file lock this choice to the side opposite the zero position.
                If rbtLinks.Checked Then
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "LinkerBecher")
                    If Not Send_GeheSpülgefäß_Links() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Return False
                    End If
                Else
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "RechterBecher")
                    If Not Send_GeheSpülgefäß_Rechts() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Return False
                    End If
                End If

                lblStatus.Refresh()

                ' This is the first of the cancel checkpoints between device steps. The number
                ' passed on ends up in the stop message that Send_Stop writes to the log.
                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(64)
                    Return False
                End If

                ' The depth goes to TA unchanged as a step count. For example, myTiefe = 480 sends
                ' "TA;480", which the command table gives as 60 mm.
                If Not NadelEintauchen(myTiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(65)
                    Return False
                End If

                'Statusmeldung auf Fenster 
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "KuevetteSpuelen")

                ' Pumpen waits 100 times Zeit*10 ms, so myPumpzeit is a time in seconds. For
                ' example, 5 keeps the hose pump on for about 5 s plus the time spent in DoEvents.
                If Not Pumpen(myPumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(66)
                    Return False
                End If

                ' TA;0 raises the needle out of the rinse vessel after pumping, before the
                ' optional air pulse and before the first sample movement.
                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(67)
                    Return False
                End If

                'Mit kleinem Puls Luftindikator durchschleusen
                If chkLuftIndikator.Checked Then
                    ' Pumpen(1) is a pulse of about one second (100 × 10 ms), sent only when the
                    ' air indicator box is checked.
                    If Not Pumpen(1) Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Return False
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(68)
                        Return False
                    End If

                End If


            End If

            ' This final check is reached whether or not the pre-rinse ran, so a cancel request
            ' made before the run still stops it here, at checkpoint 69.
            If MyParent._Software.Abbrechen Then
                MessungAbbrechen(69)
                Return False
            End If

            ' On success the progress bar stays visible and MessungLäuft stays True for the sample
            ' loop that follows.
            Return True

        Catch ex As Exception
            ' The log line carries the three parameters formatted with CI. HaltMeasurement then
            ' resets the form, and control falls through to Return False.
            WriteError("BeginAutosamplerSequence, myAnzahl = " & myAnzahl.ToString(CI) & ", myTiefe = " & myTiefe.ToString(CI) & ", myPumpzeit = " & myPumpzeit.ToString(CI), ex)
            HaltMeasurement()
        End Try

        Return False

    End Function

    '*************************************************************************
    'Ende der Probenmessung 
    '************************************************************************
    Private Function EndAutosamplerSequence(ByVal myTiefe As Integer, ByVal myPumpzeit As Integer) As Boolean

        ' A cancel request noticed on entry only halts the form. It does not go through
        ' MessungAbbrechen, so no SP command is sent, unlike checkpoints 70 to 74 further down.
        Try
            'Abbruch und ins Startmenü
            If MyParent._Software.Abbrechen Then
                HaltMeasurement()
                Return False
            End If

            'NACH DER MESSUNG -----------------------------------------

            If chkNach.Checked Then

                'Statusmeldung auf Fenster 
                lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "KuevetteSpuelen")

                ' This is the same rinse as in BeginAutosamplerSequence, but without the air
                ' indicator pulse.
                If rbtLinks.Checked Then
                    'Linker Becher
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "LinkerBecher")
                    lblStatus.Refresh()
                    If Not Send_GeheSpülgefäß_Links() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Return False
                    End If
                Else
                    'Rechter Becher
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "RechterBecher")
                    lblStatus.Refresh()
                    If Not Send_GeheSpülgefäß_Rechts() Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Return False
                    End If
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(70)
                    Return False
                End If

                If Not NadelEintauchen(myTiefe) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(71)
                    Return False
                End If

                'Statusmeldung auf Fenster 
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "KuevetteSpuelen")

                If Not Pumpen(myPumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(72)
                    Return False
                End If

                If Not NadelHochfahren() Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                lblStatus.Text = String.Empty
                lblStatus.Refresh()

            End If

            'Progress
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ' The bar advances one step for the end of the run. When it is already at Maximum
                ' it is reset to 0 instead, because Value may not exceed Maximum.
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If

            'Completed Meldung
            lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Fertig")
            ' After the optional rinse, the arm always goes to the right rinse vessel, whichever
            ' side rbtLinks selects.
            lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "StartPos")
            lblStatus.Refresh()

            If Not Send_GeheSpülgefäß_Rechts() Then
                System.Media.SystemSounds.Exclamation.Play()
                Return False
            End If

            ' This is the last cancel check before the needle is lowered. That step uses the
            ' form's Tiefe field, not the run's myTiefe, so the needle rests at that depth in the
            ' right vessel after the run.
            If MyParent._Software.Abbrechen Then
                MessungAbbrechen(73)
                Return False
            End If

            'Standardtiefe und -geschwindigkeit
            If Not NadelEintauchen(Tiefe) Then
                System.Media.SystemSounds.Exclamation.Play()
                Return False
            End If

            If MyParent._Software.Abbrechen Then
                MessungAbbrechen(74)
                Return False
            End If

            'Change Cuvette
            MyParent.RemoveCuvetteFromPhotometer()

            'Clear SampleList
            If SampleList.Rows.Count > 0 Then
                ' The sample list is emptied only after every device step has succeeded. A failed
                ' end sequence keeps the list as it was.
                SampleList.Rows.Clear()
            End If

            'Alle im Prozess Fenster Disablen

            HaltMeasurement()
            ' HaltMeasurement enables cmdOK and disables cmdStop but leaves cmdPause alone, so
            ' Pause is switched off here as well.
            cmdPause.Enabled = False

            ' True only when the rinse, the return to the right vessel and the cuvette removal
            ' have all run without a cancel.
            Return True

        Catch ex As Exception
            WriteError("EndAutosamplerSequence, myTiefe = " & myTiefe.ToString(CI) & ", myPumpzeit = " & myPumpzeit.ToString(CI), ex)
        End Try

        ' Reached only after an exception, because every other path returns inside the Try. The
        ' form is still reset and Pause disabled.
        HaltMeasurement()
        cmdPause.Enabled = False

        Return False

    End Function

#End Region

#Region " Ausdruck "

    '*************************************************************************
    'Make Protokoll vorbereiten
    '************************************************************************
    Private Sub MakeProtocol()

        ' The protocol texts are fetched in the protocol language. SetFormLanguage runs after the
        ' Try, so the form language is restored even when building fails.
        Try

            'Language setzen
            MyParent.SetProtocolLanguage()

            'Protokolldatei generieren ------------------------------------------
            If Protocol.Length > 0 Then Protocol.Remove(0, Protocol.Length)
            ' Every header line ends with CR LF. Protocol is emptied first, so each call builds
            ' the text afresh from the current form state.
            Protocol.Append(Me.Text & Chr(13) & Chr(10))
            Protocol.Append(Chr(13) & Chr(10))
            Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Datum") & " : " & MyParent.Get_Date_String & Chr(13) & Chr(10))
            Protocol.Append(lstMethode.Text & Chr(13) & Chr(10))
            Protocol.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & Chr(13) & Chr(10))                 'Computer


            Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Anwender") & " : " & MyParent._MN_User.User_Name & Chr(13) & Chr(10))                                                'User
            Protocol.Append(Me.lblFormel.Text & Chr(13) & Chr(10))
            ' The calibration factors appear only in standard mode. Colour and multi-wavelength
            ' runs list their method name instead.
            If chkLoadStandardMethods.Checked Then
                Protocol.Append("F0 = " & txtF0.Text & " ;  ")
                Protocol.Append("F1 = " & txtF1.Text & " ;  ")
                Protocol.Append("F2 = " & txtF2.Text & " ;  ")
                Protocol.Append("F3 = " & txtF3.Text & " ;  ")
                Protocol.Append("F4 = " & txtF4.Text & Chr(13) & Chr(10))
            End If
            If chkLoadColorMethods.Checked Then
                Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe") & ", ")

                Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Name") & " : " & lstMethode.Text & Chr(13) & Chr(10))
            End If
            If chkLoadMultiWLMethods.Checked Then

                Protocol.Append(MyParent._lang.GetLangVal("frmUVIS", "mnMulti") & ", ")

                'Methodenname
                Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Name") & " : " & lstMethode.Text & Chr(13) & Chr(10))

            End If
            Protocol.Append(Chr(13) & Chr(10) & Chr(13) & Chr(10))
            ' The header row lists only five columns, in the order Pos, Name, Abs, Result,
            ' Standard, each followed by " ;  ".
            Protocol.Append(ExTable.Columns(2).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(3).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(12).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(13).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(5).ColumnName.ToString() & " ;  " & Chr(13) & Chr(10))

            ' The same full header line also goes onto SemikolonFile, which this method does not
            ' clear. MakeSemikolonFile empties that builder before it writes its own header.
            For i As Integer = 0 To ExTable.Columns.Count - 1
                SemikolonFile.Append(ExTable.Columns(i).ColumnName.ToString())
                If i < ExTable.Columns.Count - 1 Then
                    SemikolonFile.Append(";")
                End If
            Next
            SemikolonFile.Append(Chr(13) & Chr(10))

            ' One protocol line per result row. The Standard field comes last and is followed by
            ' CR LF instead of a separator.
            For j As Integer = 0 To ExTable.Rows.Count - 1
                ExRow = ExTable.Rows(j)
                Protocol.Append(ExRow(2).ToString() & " ;  ")
                Protocol.Append(ExRow(3).ToString() & " ;  ")
                Protocol.Append(ExRow(12).ToString() & " ;  ")
                Protocol.Append(ExRow(13).ToString() & " ;  ")
                Protocol.Append(ExRow(5).ToString() & Chr(13) & Chr(10))
            Next j

        Catch ex As Exception
            WriteError("Sub MakeProtocol", ex)
        End Try

        'Language setzen
        MyParent.SetFormLanguage()

    End Sub

    '*************************************************************************
    'Make Semikolonfile vorbereiten
    '************************************************************************
    Private Sub MakeSemikolonFile()

        ' Builds the semicolon text from all ExTable columns: one header line of column names,
        ' then one line per row. There is a ";" between fields, none after the last field, and CR
        ' LF ends each line. With 14 columns, each line has 13 semicolons.
        Try

            If SemikolonFile.Length > 0 Then SemikolonFile.Remove(0, SemikolonFile.Length)

            For i As Integer = 0 To ExTable.Columns.Count - 1
                SemikolonFile.Append(ExTable.Columns(i).ColumnName.ToString())
                If i < ExTable.Columns.Count - 1 Then
                    SemikolonFile.Append(";")
                End If
            Next
            SemikolonFile.Append(Chr(13) & Chr(10))

            For j As Integer = 0 To ExTable.Rows.Count - 1
                ExRow = ExTable.Rows(j)
                For i As Integer = 0 To ExTable.Columns.Count - 1
                    ' Values are converted with ToString and no culture argument, so the Double
                    ' columns Abs and Result follow the current thread culture.
                    SemikolonFile.Append(ExRow(i).ToString())
                    If i < ExTable.Columns.Count - 1 Then
                        SemikolonFile.Append(";")
                    End If
                Next
                SemikolonFile.Append(Chr(13) & Chr(10))
            Next j

        Catch ex As Exception
            WriteError("Sub MakeSemikolonFile", ex)
        End Try

    End Sub

#End Region

#Region " Exceltabelle "

    '*************************************************************************
    'Überprüft ob die Liste der Samples mit dem Probenplan konform ist.
    '************************************************************************
    Private Function CheckSampleList() As Boolean
        ' The expected row count is Bis − Von + 1. For example, Von 3 and Bis 7 expect 5 rows. Val
        ' reads an empty field as 0.
        Try

            Dim r As Integer
            Dim Differenz As Integer = CInt(Val(txtBisProbe.Text.Trim)) - CInt(Val(txtVonProbe.Text.Trim))

            ' A matching count returns at once without asking. Any other count leads to a Yes/No
            ' question.
            If Differenz + 1 = SampleList.Rows.Count Then Return True

            Dim Satz As String = String.Empty

            ' More rows than positions shows the SampleListBig text, and fewer rows shows
            ' SampleListSmall. In both cases Yes continues and No cancels.
            If SampleList.Rows.Count > Differenz + 1 Then
                Satz = MyParent._lang.GetLangVal("frmProbenwechsler", "SampleListBig")
            Else
                Satz = MyParent._lang.GetLangVal("frmProbenwechsler", "SampleListSmall")
            End If

            r = MessageBox.Show(Satz, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
            If r = DialogResult.No Then Return False
            Return True

        Catch ex As Exception
            ' An exception counts as a refusal, so the caller gets False.
            WriteError("Function CheckSampleList", ex)
            Return False
        End Try
    End Function

    '*************************************************************************
    'Tabelle der Ergebnisse für Protokoll, Zwischenablage und Export
    '************************************************************************
    Private Sub CreateExTable()
        ' Every call creates a new table, so results from an earlier run are dropped. FillExRow
        ' and the output methods address the columns only by position.
        Try
            ' MakeProtocol prints the columns 2, 3, 12, 13 and 5 (position, name, absorbance,
            ' result, standard check), so the order is fixed.
            ExTable = New DataTable
            ' The table's Locale is set to CI, which affects DataTable operations such as sorting
            ' and filtering. It does not affect how row values are written out by ToString.
            ExTable.Locale = CI
            ExTable.Columns.Add("Index", System.Type.GetType("System.Int32"))       '0
            ExTable.Columns.Add("Method", System.Type.GetType("System.String"))     '1
            ExTable.Columns.Add("Pos", System.Type.GetType("System.Int32"))         '2
            ExTable.Columns.Add("Name", System.Type.GetType("System.String"))       '3
            ExTable.Columns.Add("WL", System.Type.GetType("System.String"))         '4
            ExTable.Columns.Add("Standard", System.Type.GetType("System.String"))   '5
            ExTable.Columns.Add("Date", System.Type.GetType("System.String"))       '6
            ExTable.Columns.Add("Time", System.Type.GetType("System.String"))       '7
            ExTable.Columns.Add("Dilution", System.Type.GetType("System.Int32"))    '8
            ExTable.Columns.Add("Unit", System.Type.GetType("System.String"))       '9
            ExTable.Columns.Add("Operator", System.Type.GetType("System.String"))   '10
            ExTable.Columns.Add("SN", System.Type.GetType("System.String"))         '11
            ExTable.Columns.Add("Abs", System.Type.GetType("System.Double"))        '12
            ExTable.Columns.Add("Result", System.Type.GetType("System.Double"))     '13
        Catch ex As Exception
            WriteError("Sub CreateExTable", ex)
        End Try
    End Sub

    '*************************************************************************
    'Eine Messung (Position i) in die Ergebnistabelle schreiben
    '************************************************************************
    Private Sub FillExRow(ByVal i As Integer, ByVal Name As String, ByVal Ergebnis As Double, ByVal StandardFehler As Boolean)
        Try
            ' NewRow builds a row with the table's schema but does not add it, so Rows.Count still
            ' gives the index of this new row. The first row gets 0, the next 1.
            ExRow = ExTable.NewRow()
            ExRow(0) = ExTable.Rows.Count
            ExRow(1) = lstMethode.Text.Trim
            ExRow(2) = i
            ExRow(3) = Name
            ExRow(4) = lstWellenlänge.Text.Trim
            ' The same remarks as SaveExportDataset; rows without a standard stay empty.
            If StandardMeasurement.NominalValue > 0 Then
                ' With a nominal value set, the Standard column says whether SaveResult found the
                ' result outside the tolerance. Without one it stays empty.
                If StandardFehler Then
                    ExRow(5) = "Std.Failed"
                Else
                    ExRow(5) = "Std.OK"
                End If
            Else
                ExRow(5) = String.Empty
            End If
            ' Date and time are taken when the row is made, not when the sample was measured.
            ExRow(6) = MyParent.Get_Date_String
            ExRow(7) = MyParent.Get_Time_String
            ExRow(8) = Verdünnungsfaktor
            ExRow(9) = lstEinheit.Text
            ExRow(10) = MyParent._MN_User.User_Name
            ExRow(11) = MyParent._Geraet.LetzteSeriennummer
            ' Abs takes the form field Ext as it stands at the call. SaveResult displays and
            ' computes from the same field just before.
            ExRow(12) = Ext
            ExRow(13) = Ergebnis
            ' Only here does the row enter the table. An exception before this line leaves the
            ' table without a row for this sample.
            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            WriteError("Sub FillExRow, i = " & i.ToString(CI) & ", Name = " & Name, ex)
        End Try
    End Sub

    '**************************************************************************
    'Immidiates
    '**************************************************************************
    Private Function SaveResult(ByVal i As Integer, ByVal Name As String) As Boolean

        ' This is the per-sample path: show the values, compute the result from Ext, mark
        ' out-of-range results, check the standard, then write the result row and the export row
        ' and update the labels. It returns False only after an exception.
        Try

            Dim Result As String
            Dim ResultDouble As Double
            Dim StandardError As Boolean

            lblProbe.Text = Name
            lblPos.Text = i.ToString(CI)
            lblExt.Text = Format(Ext, "0.000")
            lblEinheit.Text = lstEinheit.Text

            ' Commas become points in the factor boxes themselves, because Val reads only "." as a
            ' decimal point. Otherwise "1,5" would be read as 1 instead of 1.5.
            txtF4.Text = txtF4.Text.Replace(",", ".")
            txtF3.Text = txtF3.Text.Replace(",", ".")
            txtF2.Text = txtF2.Text.Replace(",", ".")
            txtF1.Text = txtF1.Text.Replace(",", ".")
            txtF0.Text = txtF0.Text.Replace(",", ".")

            ' The polynomial has no constant term here. For example, F1 = 2, other factors 0 and
            ' Ext = 0.5 give 1.0.
            ResultDouble = Val(txtF1.Text) * Ext + Val(txtF2.Text) * Ext ^ 2 + Val(txtF3.Text) * Ext ^ 3 + Val(txtF4.Text) * Ext ^ 4
            ' The dilution multiplies the polynomial by 1 + Verdünnungsfaktor. Continuing the
            ' example, a factor of 1 doubles 1.0 to 2.0.
            ResultDouble *= (1 + Verdünnungsfaktor)
            ' F0 is added after the dilution, so it is not scaled. With F0 = 0.1 the example ends
            ' at 2.1.
            ResultDouble += Val(txtF0.Text)
            ' Math.Round with a digit count rounds a midpoint to the even digit.
            ResultDouble = Round(ResultDouble, Dezimalen)

            Result = ResultDouble.ToString(CI)

            ' The range check runs only when a method is selected and Unten < Oben. Since
            ' GetMetList sets both to 0, it is off until a method sets them.
            If lstMethode.SelectedIndex > -1 Then
                If Unten < Oben Then
                    If Oben > 0 Then
                        ' The limits are scaled by the same dilution. For example, Oben 10 with
                        ' factor 1 gives the limit 20, and a result of 25 becomes the text "> 20
                        ' (25)". The numeric result itself stays unchanged.
                        If ResultDouble > Oben * (1 + Verdünnungsfaktor) Then Result = "> " & (Oben * (1 + Verdünnungsfaktor)).ToString(CI) & " (" & ResultDouble.ToString(CI) & ")"
                    End If
                    If Unten > 0 Then
                        If ResultDouble < Unten * (1 + Verdünnungsfaktor) Then Result = "< " & (Unten * (1 + Verdünnungsfaktor)).ToString(CI) & " (" & ResultDouble.ToString(CI) & ")"
                    End If
                End If
            End If

            ' The standard check is inclusive. For example, nominal 5 with tolerance 0.2 accepts
            ' 4.8 to 5.2, and anything beyond fails.
            StandardError = False

            If (StandardMeasurement.NominalValue > 0) Then

                If (ResultDouble > StandardMeasurement.NominalValue + StandardMeasurement.Tolerance) Then StandardError = True
                If (ResultDouble < StandardMeasurement.NominalValue - StandardMeasurement.Tolerance) Then StandardError = True

            End If

            ' The result table receives the numeric value. The export receives the text, which may
            ' carry the "> " or "< " marking.
            Me.FillExRow(i, Name, ResultDouble, StandardError)

            SaveExportDataset(Result, i, Name, StandardError) ' For Excel Export

            ' CInt on an empty or non-numeric decimals box throws. The exception is logged and
            ' SaveResult returns False, even though both rows were already written.
            lblResult.Text = Format(ResultDouble, frmUVIS.GetDecimalFormat(CInt(txtDezimalen.Text.Trim)))

            If (StandardMeasurement.NominalValue > 0) Then
                If (StandardError) Then
                    lblMainStatus.Text = "Standard Failed!"
                    ' A failed standard sets StopAutosampler and shows the status text. This
                    ' method does not stop any movement itself.
                    StopAutosampler = True
                Else
                    lblMainStatus.Text = "Standard OK"
                End If
            End If

            Return True

        Catch ex As Exception
            WriteError("Function SaveExportDataset, i = " & i.ToString(CI) & ", Name = " & Name, ex)
        End Try

        Return False

    End Function

    '*************************************************************************
    'Export To Excel
    '************************************************************************
    Private Sub SaveExportDataset(ByVal Value As String, ByVal Zähler As Integer, ByVal SampleName As String, ByVal StandardFailed As Boolean)

        ' The value text decides between two cases. A text with ">" or "<" is an out-of-range
        ' result: it goes into the remark and Wert becomes 0. Any other text is read by Val into
        ' Wert and leaves the remark empty.
        Dim WertString As String = String.Empty

        ' Commas are replaced and the text trimmed, so Val reads the number in full whatever
        ' separator it carries.
        Value = Value.Replace(",", ".").Trim

        If Value.IndexOf(">", StringComparison.Ordinal) > -1 Or Value.IndexOf("<", StringComparison.Ordinal) > -1 Then
            WertString = Value
            Wert = 0
        Else
            WertString = String.Empty
            Wert = Val(Value)
        End If

        Try

            ExportRow = ExportTable.NewRow

            ' The method number column holds the fixed text "650" unless standard mode supplies
            ' LeftMethod's number.
            ExportRow(0) = "650"

            If chkLoadStandardMethods.Checked Then
                ExportRow(0) = LeftMethod.MethodNumber
            End If


            'Method
            If lstMethode.Text.Trim = String.Empty Then
                ' Without a method name the column holds only the field Probenname. Otherwise it
                ' holds method and sample name joined by "/", for example "M/P".
                ExportRow(1) = Probenname
            Else
                ExportRow(1) = lstMethode.Text.Trim & "/" & Probenname
            End If

            'Source
            ExportRow(2) = (MyParent._lang.GetLangVal("XML_Photometer", "Ort"))

            'Date
            ExportRow(3) = MyParent.Get_Date_String

            'Time
            ExportRow(4) = MyParent.Get_Time_String

            'Sample No.
            ExportRow(5) = Zähler

            'Value
            ExportRow(6) = Wert

            'Unit
            ExportRow(7) = lstEinheit.Text

            'Scale
            If chkLoadStandardMethods.Checked Then
                ExportRow(7) = lstEinheit.Text & " " & LeftMethod.Form
            End If

            ' The remark is the out-of-range text plus the standard verdict. For a plain number
            ' WertString is empty, so the remark reads " Std.OK" or " Std.Failed" with a leading
            ' space.
            If (StandardMeasurement.NominalValue > 0) Then
                If (Not StandardFailed) Then
                    'Remark
                    ExportRow(8) = WertString & " Std.OK"
                Else
                    'Remark
                    ExportRow(8) = WertString & " Std.Failed"
                End If
            Else
                ExportRow(8) = WertString
            End If

            'Probenverdünnung
            ExportRow(9) = Verdünnungsfaktor.ToString(CI)

            'Anwender
            ExportRow(10) = MyParent._MN_User.User_Name

            'Serialnumber
            ExportRow(11) = MyParent._Geraet.LetzteSeriennummer

            'Decimals
            ExportRow(12) = Dezimalen

            'Standardprüfung
            ExportRow(13) = True

            'SampleName
            ExportRow(16) = String.Empty

            'ExtField
            ExportRow(17) = String.Empty

            ' Columns 14, 15, 18 and 19 are not set here and keep whatever the export table's
            ' defaults give them.
            ExportRow(20) = Ext

            ' The finished row goes to the online window's table.
            OnlineFenster.Set_Test_Table(ExportRow)

            ' The field is cleared so the next call cannot reach this row through ExportRow.
            ExportRow = Nothing

        Catch ex As Exception
            WriteError("Sub SaveExportDataset, Value = " & Value & ", Zähler = " & Zähler.ToString(CI) & ", SampleName = " & SampleName, ex)
        End Try

    End Sub

#End Region

#Region " Enable / Disable "

    '*************************************************************************
    'Disablen
    '************************************************************************
    Private Sub Disable()
        ' Locks the parameter fields and clears the air check box. Enable sets that box again, so
        ' Disable followed by Enable leaves it checked whatever it was before.
        lstWellenlänge.Enabled = False
        lstKuevette.Enabled = False
        lstEinheit.Enabled = False
        txtDezimalen.Enabled = False
        chkLuft.Checked = False
        chkLuft.Enabled = False
        txtF0.Enabled = False
        txtF1.Enabled = False
        txtF2.Enabled = False
        txtF3.Enabled = False
        txtF4.Enabled = False
    End Sub

    '*************************************************************************
    'Enablen
    '************************************************************************
    Private Sub Enable()
        lstWellenlänge.Enabled = True
        lstKuevette.Enabled = True
        lstEinheit.Enabled = True
        txtDezimalen.Enabled = True
        chkLuft.Checked = True
        chkLuft.Enabled = True
        txtF0.Enabled = True
        txtF1.Enabled = True
        txtF2.Enabled = True
        txtF3.Enabled = True
        txtF4.Enabled = True
    End Sub

    '*************************************************************************
    'Bedienelemente während der Sequenz sperren; nur Stop und Pause bleiben
    '************************************************************************
    Private Sub DisableButtons()
        ' Locks the setup controls for a running sequence. SetButtons(False) leaves only the Stop
        ' pair enabled.
        SetButtons(False)
    End Sub

    '*************************************************************************
    'Bedienelemente nach der Sequenz wieder freigeben
    '************************************************************************
    Private Sub EnableButtons()
        SetButtons(True)
    End Sub

    ''' <summary>
    ''' The buttons of GroupBox10 repeat those of GroupBox5 and follow them. Spreadsheet and text
    ''' export come back only in standard mode; the other modes switch them off.
    ''' </summary>
    Private Sub SetButtons(ByVal Frei As Boolean)
        ' Frei = True enables every setup control and disables the Stop pair, and False does the
        ' reverse. cmdPause is not touched here; HaltMeasurement and MessungAbbrechen handle it.
        Try
            cmdOK.Enabled = Frei
            Button23.Enabled = Frei
            cmdStop.Enabled = Not Frei
            Button24.Enabled = Not Frei
            cmdInit.Enabled = Frei
            cmdSuchen.Enabled = Frei
            Button17.Enabled = Frei
            cmdSpülen.Enabled = Frei
            Button16.Enabled = Frei
            cmdHome.Enabled = Frei
            Button15.Enabled = Frei
            cmdBeenden.Enabled = Frei
            Button14.Enabled = Frei
            cmdStandard.Enabled = Frei
            cmdCopy.Enabled = Frei
            Button22.Enabled = Frei
            cmdPrint.Enabled = Frei
            Button19.Enabled = Frei
            lstCOM.Enabled = Frei
            chkLoadStandardMethods.Enabled = Frei
            chkLoadMultiWLMethods.Enabled = Frei
            chkLoadColorMethods.Enabled = Frei
            chkLoadScanMethods.Enabled = Frei
            lstMethode.Enabled = Frei
            txtVonProbe.Enabled = Frei
            txtBisProbe.Enabled = Frei
            txtPumpzeit.Enabled = Frei
            txtEintauchen.Enabled = Frei
            BoxNull.Enabled = Frei
            GroupBox3.Enabled = Frei

            ' Text and spreadsheet export can be used only when the buttons are freed in standard
            ' mode. In every other case all six export buttons are disabled.
            If Frei And chkLoadStandardMethods.Checked Then
                cmdText.Enabled = True
                Button18.Enabled = True
                ' CheckOfficeButton sets the Office buttons' state. The copies in the second group
                ' read that state, so they must come after these calls.
                MyParent.CheckOfficeButton(cmdExcel, True)
                MyParent.CheckOfficeButton(cmdOpenOffice, False)
                Button21.Enabled = cmdExcel.Enabled
                Button20.Enabled = cmdOpenOffice.Enabled
            Else
                cmdText.Enabled = False
                Button18.Enabled = False
                cmdExcel.Enabled = False
                Button21.Enabled = False
                cmdOpenOffice.Enabled = False
                Button20.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub SetButtons, Frei = " & Frei.ToString, ex)
        End Try
    End Sub

    '*************************************************************************
    'Zurücksetzen
    '************************************************************************
    Private Sub ResetMethod()

        ' Resets the form to a neutral method. F1 = 1 with the other factors 0 makes the result
        ' Ext × (1 + dilution); for example, Ext 0.42 with no dilution gives 0.42.
        Try

            txtVonProbe.Text = String.Empty
            txtBisProbe.Text = String.Empty
            txtF0.Text = "0"
            txtF1.Text = "1"
            txtF2.Text = "0"
            txtF3.Text = "0"
            txtF4.Text = "0"
            ' The decimals OK falls back to (an empty field would round to 0 decimals).
            txtDezimalen.Text = "2"
            lstEinheit.SelectedIndex = -1
            lstKuevette.SelectedIndex = -1
            lstMethode.SelectedIndex = -1
            lstWellenlänge.SelectedIndex = -1
            lstWellenlänge.Text = String.Empty
            lstMethode.Text = String.Empty
            lstKuevette.Text = String.Empty
            lstEinheit.Text = String.Empty
            chkLuft.Enabled = True
            chkLuft.Checked = False
            ' Clearing the cancel flag lets the next run pass its first checkpoint. A flag still
            ' set would stop it at checkpoint 64 or 69.
            MyParent._Software.Abbrechen = False
            MessungLäuft = False

        Catch ex As Exception
            WriteError("Sub ResetMethod", ex)
        End Try

    End Sub

    '*************************************************************************
    'Öffnet oder aktualisiert das Fenster für die Farbtabellenransicht
    '************************************************************************
    Private Sub OpenFormFarbe()

        ' An existing colour window is reused only when CheckOpenWindow returns more than −99 and
        ' the field still refers to an undisposed form. Otherwise a new one is built.
        Dim r As Integer

        Try

            'in der Variable ist gespeichert, ob ein Child schon geöffnet ist
            r = MyParent.CheckOpenWindow("frmFarbe")

            If r > -99 Then
                If Not FarbenFenster Is Nothing Then
                    If Not FarbenFenster.IsDisposed Then

                        FarbenFenster.Parent_Form = Me
                        FarbenFenster.Show()
                        FarbenFenster.BringToFront()
                        ' The reuse path switches the wait cursor off before leaving. The
                        ' new-window path does not change it.
                        System.Windows.Forms.Application.UseWaitCursor = False
                        Exit Sub
                    Else
                        FarbenFenster = Nothing
                    End If
                End If
            End If

            ' The new window becomes an MDI child of MyParent at the top left and gets this form
            ' as Parent_Form and the online window as its result table.
            FarbenFenster = New frmFarbe
            FarbenFenster.SetMyParent = MyParent
            FarbenFenster.MdiParent = MyParent
            FarbenFenster.Parent_Form = Me
            FarbenFenster.StartPosition = FormStartPosition.Manual
            FarbenFenster.Location = New Point(0, 0)

            'Remote Tabelle übergeben
            FarbenFenster.Online_Fenster = OnlineFenster
            FarbenFenster.Show()
            ' This form is brought back in front of the newly shown colour window.
            Me.BringToFront()

        Catch ex As Exception
            WriteError("Sub OpenFormFarbe", ex)
        End Try


    End Sub

    '*************************************************************************
    'Öffnet oder aktualisiert das Fenster für die MultiWL Tabellenransicht
    '************************************************************************
    Private Sub OpenFormMultiWL()

        Dim r As Integer

        Try

            'in der Variable ist gespeichert, ob ein Child schon geöffnet ist
            r = MyParent.CheckOpenWindow("frmMultiWL")

            If r > -99 Then
                If Not MultiWLFenster Is Nothing Then
                    If Not MultiWLFenster.IsDisposed Then

                        MultiWLFenster.Parent_Form = Me
                        MultiWLFenster.Show()
                        MultiWLFenster.BringToFront()
                        System.Windows.Forms.Application.UseWaitCursor = False
                        Exit Sub
                    Else
                        MultiWLFenster = Nothing
                    End If
                End If
            End If

            ' Built the same way as the colour window, but without the online window. The selected
            ' method and the channel reload are passed on after Show.
            MultiWLFenster = New frmMultiWL
            MultiWLFenster.SetMyParent = MyParent
            MultiWLFenster.MdiParent = MyParent
            MultiWLFenster.Parent_Form = Me
            MultiWLFenster.StartPosition = FormStartPosition.Manual
            MultiWLFenster.Location = New Point(0, 0)
            MultiWLFenster.Show()

            ' DoEvents lets the new window process its pending messages before its method list and
            ' check box are set.
            System.Windows.Forms.Application.DoEvents()

            'Selektierte Probe Setzen
            MultiWLFenster.lstMethoden.SelectedIndex = lstMethode.SelectedIndex

            'Kanäle neu einlesen
            MultiWLFenster.chkNeu1.Checked = True

            ' This form is brought back in front once the child window has its method selected.
            Me.BringToFront()

        Catch ex As Exception
            WriteError("Sub OpenFormFarbe", ex)
        End Try

    End Sub

    '*************************************************************************
    'Prüft ob beim Start überhaupt eine Option ausgewählt worden ist
    '************************************************************************
    Private Sub CheckMethodButtons()

        ' When none of the four modes is checked, standard mode is checked, so the form always
        ' starts with a mode.
        If chkLoadColorMethods.Checked = False And chkLoadMultiWLMethods.Checked = False And chkLoadStandardMethods.Checked = False And chkLoadScanMethods.Checked = False Then
            chkLoadStandardMethods.Checked = True
        End If

    End Sub

    '*************************************************************************
    'Visible
    '************************************************************************
    Private Sub _Visible()
        'Display Wellenlänge Box
        lstWellenlänge.Visible = True
        ' The wavelength box and the method box are shown together with their labels.
        Label13.Visible = True

        'Display Methode choice box
        lstMethode.Visible = True
        lblMethode.Visible = True
    End Sub

    '*************************************************************************
    'Invisible
    '************************************************************************
    Private Sub Unvisible()

        ' Hides the second wavelength and the ICUMSA fields.
        lblWL2.Visible = False
        lstWL2.Visible = False
        txtICUMSA.Visible = False
        lblICUMSA.Visible = False

    End Sub

    '*************************************************************************
    'Methodenliste für die gewählte Art (Standard, Multi-WL, Farbe, Scan) füllen
    '************************************************************************
    Private Sub GetMetList()
        ' Refills the method list for the checked mode. Resetting Unten and Oben to 0 turns off
        ' SaveResult's range check until a method supplies limits.
        Try
            lstMethode.Items.Clear()
            lstMethode.Text = String.Empty
            Unten = 0
            Oben = 0

            If chkLoadColorMethods.Checked Then
                ' The colour favourites, in the order of frmFarbe.lstFavoriten, because cmdOK_Click
                ' hands the selected index over to that list.
                dtColor = New DataTable
                dtColor.Locale = CI
                ' Without the favourites file the table stays empty, so the list is empty and the
                ' box becomes a free-text field with the star shown.
                If IO.File.Exists(ColorFavoritePath) Then
                    MyParent._Writer.Reset_XML_Counter()
                    MyParent._Writer.DT_Read_XML(ColorFavoritePath, dtColor, System.Text.Encoding.GetEncoding("windows-1252"))
                End If
                dvColor = New DataView(dtColor)
                ' Deleted favourites are filtered out only when the file has a "deleted" column.
                ' Otherwise every row is listed.
                If dtColor.Columns.Contains("deleted") Then dvColor.RowFilter = "[deleted] = False"
                ' Entries are added in view order, so list index i is view row i.
                For i As Integer = 0 To dvColor.Count - 1
                    lstMethode.Items.Add(dvColor.Item(i).Row("favorite_name").ToString())
                Next

            ElseIf chkLoadMultiWLMethods.Checked Then
                ' Multi-wavelength methods (type 1) in the order of frmMultiWL.lstMethoden, because
                ' OpenFormMultiWL hands the selected index over to that list.
                dsMultiWL = MyParent._Quariria_DB_Manager.Get_Special_Methods_Data_Set()
                ' Multi-wavelength methods are type "1". Each entry reads "number  name" with two
                ' spaces.
                dtMultiWL = GetMethodTable(dsMultiWL, "1")
                For Each r As DataRow In dtMultiWL.Rows
                    lstMethode.Items.Add(r("Method_NUMBER").ToString & "  " & r("Method_NAME").ToString)
                Next

            Else
                ' Standard methods are type 0, scan methods type 2.
                dsStandards = MyParent._Quariria_DB_Manager.Get_Special_Methods_Data_Set()
                If chkLoadScanMethods.Checked Then
                    ' Scan mode takes type "2", and otherwise type "0", from the same data set.
                    dtStandards = GetMethodTable(dsStandards, "2")
                Else
                    dtStandards = GetMethodTable(dsStandards, "0")
                End If
                For Each r As DataRow In dtStandards.Rows
                    lstMethode.Items.Add(r("Method_NUMBER").ToString & "  " & r("Method_NAME").ToString)
                Next
            End If

            ' With at most one method the box takes a free name, marked by the star; the mode
            ' handlers switch to a fixed list when there are more.
            If lstMethode.Items.Count > 1 Then
                ' With more than one entry only list choices are allowed. With one entry or none,
                ' free text is allowed and the star is shown.
                lblStern.Visible = False
                lstMethode.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                lblStern.Visible = True
                lstMethode.DropDownStyle = ComboBoxStyle.DropDown
            End If

        Catch ex As Exception
            WriteError("Sub GetMetList", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copy of the methods of one type that are not deleted, in file order, so that a list index
    ''' is also the row index.
    ''' </summary>
    Private Function GetMethodTable(ByVal ds As DataSet, ByVal Typ As String) As DataTable
        ' Only the first table of the data set is read. Clone copies its columns but no rows.
        Dim Quelle As DataTable = ds.Tables(0)
        Dim Ziel As DataTable = Quelle.Clone()
        For Each r As DataRow In Quelle.Rows
            ' The type is compared as trimmed text, so " 1" matches "1".
            If r("Method_TYPE").ToString.Trim <> Typ Then Continue For
            ' A DBNull DELETED counts as not deleted, and such a row is kept.
            If Not IsDBNull(r("DELETED")) AndAlso CBool(r("DELETED")) Then Continue For
            Ziel.ImportRow(r)
        Next
        Return Ziel
    End Function

    ''' <summary>
    ''' Takes a standard method from the method file into LeftMethod. Factors and ranges get "."
    ''' as decimal separator, so Val reads them in full.
    ''' </summary>
    Private Sub SetLeftMethod(ByVal r As DataRow)
        ' A new parameter object is made on each call, so no value of an earlier method carries
        ' over.
        LeftMethod = New frmUVIS.MethodParameter
        LeftMethod.MethodNumber = r("Method_NUMBER").ToString
        LeftMethod.MethodName = r("Method_NAME").ToString
        LeftMethod.MethodType = r("Method_TYPE").ToString
        LeftMethod.Wavelength1 = r("WAVELENGTH_1").ToString
        LeftMethod.Unit = r("UNIT").ToString
        LeftMethod.Form = r("FORM").ToString
        LeftMethod.Cuvette = r("CUVETTE").ToString
        ' A factor "0,25" is stored as "0.25", which Val reads as 0.25 instead of 0.
        LeftMethod.F0 = r("F0").ToString.Replace(",", ".")
        LeftMethod.F1 = r("F1").ToString.Replace(",", ".")
        LeftMethod.F2 = r("F2").ToString.Replace(",", ".")
        LeftMethod.F3 = r("F3").ToString.Replace(",", ".")
        LeftMethod.F4 = r("F4").ToString.Replace(",", ".")
        LeftMethod.Range1 = r("RANGE_1").ToString.Replace(",", ".")
        LeftMethod.Range2 = r("RANGE_2").ToString.Replace(",", ".")
        LeftMethod.Decimals = r("DECIMALS").ToString
        ' The method file stores "0" for no unit and no form.
        If LeftMethod.Unit = "0" Then LeftMethod.Unit = String.Empty
        If LeftMethod.Form = "0" Then LeftMethod.Form = String.Empty
    End Sub

    ''' <summary>
    ''' Selects the cuvette in lstKuevette by its path length in mm; an unknown value leaves the
    ''' selection as it is.
    ''' </summary>
    Private Sub SetKuevette(ByVal Kuevette As String)
        ' The list order must be 10, 14, 20, 40, 50 mm. For example, " 20 " is trimmed and selects
        ' index 2.
        Select Case Kuevette.Trim
            Case "10" : lstKuevette.SelectedIndex = 0
            Case "14" : lstKuevette.SelectedIndex = 1
            Case "20" : lstKuevette.SelectedIndex = 2
            Case "40" : lstKuevette.SelectedIndex = 3
            Case "50" : lstKuevette.SelectedIndex = 4
        End Select
    End Sub

    '*************************************************************************
    'Prüft die Eingaben vor dem Start; -99 = alles in Ordnung, sonst Nummer des Feldes
    '************************************************************************
    Private Function CheckFields() As Integer
        ' The first failed check decides the code, so the order is part of the result. For
        ' example, Von 5 with Bis 3 returns 6 only when the depth, pump time, connection, zero
        ' position and Von checks have passed.
        Try
            If Val(txtEintauchen.Text.Trim) <= 0 Then Return 1
            If Val(txtPumpzeit.Text.Trim) <= 0 Then Return 2
            If Not IsConnected Then Return 3
            ' The zero position field is checked only for zero on the tray, and must then be at
            ' least 1.
            If rbtNULLTeller.Checked And Val(txtNullpos.Text.Trim) < 1 Then Return 4
            If Val(txtVonProbe.Text.Trim) < 1 Then Return 5
            If Val(txtBisProbe.Text.Trim) < Val(txtVonProbe.Text.Trim) Then Return 6
            If chkLoadStandardMethods.Checked And Val(lstWellenlänge.Text.Trim) <= 0 Then Return 7
            If lstKuevette.SelectedIndex = -1 Then Return 8
            ' Colour and multi-wavelength runs take their settings from the selected entry.
            If (chkLoadColorMethods.Checked Or chkLoadMultiWLMethods.Checked) And lstMethode.SelectedIndex = -1 Then Return 9
            ' −99 means every check passed. Callers compare against −99, and 1 to 9 name the first
            ' bad field.
            Return -99
        Catch ex As Exception
            WriteError("Function CheckFields", ex)
        End Try
        ' Reached only after an exception. 0 is neither −99 nor a field number.
        Return 0
    End Function

    '*************************************************************************
    'Stellt sicher, dass die Ergebnistabelle (Online-Fenster, Autosampler) offen ist
    '************************************************************************
    Private Sub CheckOnlineWindow()
        ' An existing undisposed online window is kept. Otherwise one is created through MyParent
        ' if none exists, then locked and titled after this form.
        Try
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then Exit Sub

            ' Multi-wavelength and scan modes close the table; standard and colour need it again.
            If MyParent.Online_Window_Is_Nothing Then
                MyParent.MakeNewOnlineWindow(12, False, False, String.Empty, String.Empty, String.Empty)
            End If
            OnlineFenster = MyParent.Get_Online_Window
            ' If MyParent still has no online window, the method leaves without locking or titling
            ' anything.
            If OnlineFenster Is Nothing Then Exit Sub
            OnlineFenster.Is_Locked = True
            OnlineFenster.Parent_Title = Me.Text
            Me.BringToFront()
        Catch ex As Exception
            WriteError("Sub CheckOnlineWindow", ex)
        End Try
    End Sub

#End Region

#Region " HelpFunctions "

    '*************************************************************************
    ' Ext
    '************************************************************************
    Private Function GetExt() As Double

        ' The sample signal is set against the zero signal, each divided by its reference reading.
        ' The ratio is (ZeroRef × SampMeas) / (SampRef × ZeroMeas), and Ext is −log10 of it.
        Try

            Dim ZeroStandard As Double
            Dim StandardCorrected As Double
            Dim SampleCorrected As Double

            ' VB's "/" always gives a Double, so a zero reference yields Infinity or NaN here
            ' instead of an exception.
            ZeroStandard = ZeroRefRaw / SampRefRaw
            StandardCorrected = ZeroStandard * SampMeasRaw / ZeroMeasRaw
            ' For example, equal references with SampMeas 100 and ZeroMeas 1000 give the ratio
            ' 0.1, so Ext is 1.000. A ratio of 1 gives 0.
            SampleCorrected = -Log10(StandardCorrected)
            ' Rounded to three decimals, matching the "0.000" format SaveResult shows.
            Return Round(SampleCorrected, 3)

        Catch ex As Exception
            WriteError("Function GetExt", ex)
        End Try

        ' −99 is returned only after an exception.
        Return -99

    End Function

    '*************************************************************************
    'Autosamplerfunktionen
    '************************************************************************

    'GehezuProbe
    Private Function GeheZuPosition(ByVal Pos As Integer) As Boolean

        ' The tray turns first, and the arm moves over the sample only after the tray has
        ' confirmed.
        If Not Send_GeheProbe(Pos) Then Return False
        If Not Send_Probenposition() Then Return False

        Return True

    End Function

    'NadelHoch
    Private Function NadelHochfahren() As Boolean
        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NadelHoch")
        ' Depth 0 raises the needle, so going up is the same TA command as diving.
        Return Send_Tauchen(0)
    End Function

    'Nadel Spülen
    Private Function NadelSpülen(ByVal myTiefe As Integer) As Boolean

        ' Rinses the needle with a fixed 2 s pump time and an optional 1 s air pulse. No cancel
        ' checks are made in between.
        Try

            lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NadelSpuelen")
            lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NadelSpuelen")

            Dim b As Boolean

            b = False

            If rbtLinks.Checked Then
                b = Send_GeheSpülgefäß_Links()
            Else
                b = Send_GeheSpülgefäß_Rechts()
            End If

            If Not b Then Return False

            If Not NadelEintauchen(myTiefe) Then Return False

            lblStatus.Text = String.Empty
            lblStatus.Refresh()

            ' Pumpen(2) is 100 × 20 ms, about two seconds.
            If Not Pumpen(2) Then Return False

            If Not NadelHochfahren() Then Return False

            ' With the air indicator on, the result is that of the air pulse. Otherwise True.
            If chkLuftIndikator.Checked Then
                Return Pumpen(1)
            End If

            Return True

        Catch ex As Exception
            WriteError("Function NadelSpülen, myTiefe = " & myTiefe.ToString(CI), ex)
        End Try

        Return False

    End Function

    'Nadel aus Spülgefäß einfahren
    Private Function NadelEintauchen(ByVal MM As Integer) As Boolean
        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NadelEintauchen")
        Return Send_Tauchen(MM)
    End Function

    'Pumpen
    Private Function Pumpen(ByVal Zeit As Integer) As Boolean
        ' If pump-on is not confirmed, False is returned without sending pump-off.
        If Send_SchlauchpumpeEin() Then
            Dim i As Integer
            ' Total wait is Zeit seconds in 100 slices of Zeit × 10 ms. DoEvents between slices
            ' keeps the window responding. Zeit = 0 switches the pump off at once.
            For i = 0 To 100 - 1
                frmUVIS.Sleep(Zeit * 10)
                System.Windows.Forms.Application.DoEvents()
            Next i
            ' The result is that of pump-off, so a failed PA also counts as a failed pump step.
            Return Send_SchlauchpumpeAus()
        End If
        Return False
    End Function

    '*************************************************************************
    'Halts Measurement
    '************************************************************************
    Private Sub HaltMeasurement()
        ' Resets this form's run state: the Stop/OK pair, progress bar and busy and error flags.
        ' The parent's measurement state is then reset too.
        cmdStop.Enabled = False
        cmdOK.Enabled = True
        ProgressBar1.Visible = False
        IsError = False
        IsBusy = False
        MessungLäuft = False
        MyParent.HaltMeasurement(True)
        lblStatus.Text = String.Empty
        lblStatus.Refresh()
    End Sub

    '*************************************************************************
    'Bricht die laufende Sequenz an Prüfstelle Nummer ab
    '************************************************************************
    Private Sub MessungAbbrechen(ByVal Nummer As Integer)
        ' Send_Stop's result is not checked. The form is reset even when the device does not
        ' answer SP within its wait time.
        Try
            ' The autosampler is stopped first (movement and pump), then the run is reset. The
            ' number tells in the log at which checkpoint the stop was noticed.
            Send_Stop(Nummer)
            HaltMeasurement()
            cmdPause.Enabled = False
            lblMainStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "AbbruchMeldung")
            lblMainStatus.Refresh()
        Catch ex As Exception
            WriteError("Sub MessungAbbrechen, Nummer = " & Nummer.ToString(CI), ex)
        End Try
    End Sub

#End Region

#Region " Autosampler-Befehle "

    '*************************************************************************
    ' Autosampler AS 53, serial protocol. All command texts the program sends are in this region.
    '
    ' Line:    9600 baud, 8 data bits, no parity, 1 stop bit, no handshake, windows-1252.
    ' Framing: each command is plain ASCII text ended by CR (Chr(13)). The device answers each
    '          command with exactly one line ended by CR (a LF around it is ignored), no echo.
    '          Fields are separated by ";".
    '
    '  command   meaning                                                 reply
    '  ID        identify                                                AS53;<version>  e.g. AS53;1.00
    '  IN        initialise: reference run of tray, arm and needle,     OK at once; the run goes on,
    '            ends with the needle up over the right rinse vessel    ST reports busy until done
    '  ST        status                                                  ST;<busy>;<error>  each 1 or 0
    '  SP        stop every movement and the hose pump                   OK
    '  GP;<n>    turn the tray to sample position n (1, 2, ...)          OK when reached
    '  PP        move the needle arm over the sample position            OK when reached
    '  SL        move the needle arm over the left rinse vessel          OK when reached
    '  SR        move the needle arm over the right rinse vessel         OK when reached
    '  TA;<s>    needle to depth s steps of 0.125 mm, 0 = needle up      OK when reached
    '            (depth 60 mm = TA;480)
    '  PE        hose pump on                                            OK
    '  PA        hose pump off                                           OK
    '
    ' Any command may be answered with ER;<number> instead: the routine then returns False and
    ' sets IsError. No complete reply within the wait time also returns False. Wait times: ID and
    ' ST 1.5 s; IN, SP, PE and PA 5 s; GP, PP, SL, SR and TA 60 s, because those replies come only
    ' when the movement is done.
    '*************************************************************************
    Private Const AS_Kennung As String = "AS53"
    ''' <summary>
    ''' The wait times are in milliseconds. SendeAnfrage uses them as the deadline for one reply
    ''' line.
    ''' </summary>
    Private Const AS_Baudrate As Integer = 9600
    Private Const AS_WarteKurz As Integer = 1500
    Private Const AS_WarteBefehl As Integer = 5000
    Private Const AS_WarteFahrt As Integer = 60000

    ''' <summary>
    ''' OK comes at once while the reference run continues, so only Send_Status shows when it has
    ''' finished.
    ''' </summary>
    Private Function Send_Initialize() As Boolean
        Return SendeBefehl("IN", AS_WarteBefehl)
    End Function

    ''' <summary>
    ''' Status is reported as two flag fields after "ST".
    ''' </summary>
    Private Function Send_Status() As Boolean
        ' Only a complete status line updates IsBusy and IsError.
        If Not SendeAnfrage("ST", AS_WarteKurz) Then Return False
        If Commands.Length < 3 OrElse Commands(0) <> "ST" Then Return False
        ' For example, "ST;1;0" sets IsBusy True and IsError False. Only an exact "1" counts as
        ' set.
        IsBusy = (Commands(1).Trim = "1")
        IsError = (Commands(2).Trim = "1")
        Return True
    End Function

    Private Function Send_Stop(ByVal Stelle As Integer) As Boolean
        ' Stelle is the checkpoint of MessungAbbrechen, 9999 when the window is closed.
        MyParent._Writer.Save_Message = "   --- autosampler stop, checkpoint " & Stelle.ToString(CI)
        ' The checkpoint is written to the log before SP is sent, so it is recorded even when the
        ' device does not answer.
        Return SendeBefehl("SP", AS_WarteBefehl)
    End Function

    Private Function Send_GeheProbe(ByVal Pos As Integer) As Boolean
        ' For example, Pos 12 sends "GP;12". The number is formatted with CI, so it has no group
        ' separators.
        Return SendeBefehl("GP;" & Pos.ToString(CI), AS_WarteFahrt)
    End Function

    Private Function Send_Probenposition() As Boolean
        Return SendeBefehl("PP", AS_WarteFahrt)
    End Function

    Private Function Send_GeheSpülgefäß_Links() As Boolean
        Return SendeBefehl("SL", AS_WarteFahrt)
    End Function

    Private Function Send_GeheSpülgefäß_Rechts() As Boolean
        Return SendeBefehl("SR", AS_WarteFahrt)
    End Function

    Private Function Send_Tauchen(ByVal Schritte As Integer) As Boolean
        ' The step count goes unchanged into the command. For example, 480 sends "TA;480".
        Return SendeBefehl("TA;" & Schritte.ToString(CI), AS_WarteFahrt)
    End Function

    Private Function Send_SchlauchpumpeEin() As Boolean
        Return SendeBefehl("PE", AS_WarteBefehl)
    End Function

    Private Function Send_SchlauchpumpeAus() As Boolean
        Return SendeBefehl("PA", AS_WarteBefehl)
    End Function

    ''' <summary>
    ''' Sends a command that the device confirms with OK. Any other reply is a device error.
    ''' </summary>
    Private Function SendeBefehl(ByVal Befehl As String, ByVal Wartezeit As Integer) As Boolean
        If Not SendeAnfrage(Befehl, Wartezeit) Then Return False
        ' Only the exact trimmed reply "OK" counts as success. "ER;3" and any other text fail.
        If InBuffer = "OK" Then Return True
        ' A reply other than OK sets IsError and logs the command with its reply, for example
        ' "GP;12 answered ER;3".
        IsError = True
        MyParent._Writer.Save_Message = "   --- autosampler, " & Befehl & " answered " & InBuffer
        Return False
    End Function

    ''' <summary>
    ''' Writes Befehl and CR and waits up to Wartezeit ms for the reply line. InBuffer then holds the
    ''' reply without CR and LF, Commands its fields. False when the port is closed or no complete
    ''' line came in time.
    ''' </summary>
    Private Function SendeAnfrage(ByVal Befehl As String, ByVal Wartezeit As Integer) As Boolean
        ' Reply fields are cleared first, so after a failure no caller sees the previous command's
        ' reply.
        InBuffer = String.Empty
        Commands = New String() {}
        Try
            ' A missing or closed port returns False at once, without a log entry.
            If COM1 Is Nothing OrElse Not COM1.IsOpen Then Return False

            ' The command is kept in the shared Command field with the terminating cr appended.
            Command = Befehl & cr
            ' Stale bytes are dropped, so the first CR found belongs to the reply to this command.
            COM1.DiscardInBuffer()
            COM1.Write(Command)

            Dim Antwort As New Text.StringBuilder
            ' The loop runs at least once and polls about every 20 ms. A 1500 ms wait gives
            ' roughly 75 polls.
            Dim Ende As Date = Date.Now.AddMilliseconds(Wartezeit)
            Dim p As Integer = -1
            ' DoEvents keeps the window responding during long movements, so Stop and Pause can
            ' be clicked; their flags are read at the next checkpoint.
            Do
                ' ReadExisting returns only what has arrived, so a slow reply builds up over
                ' several passes.
                If COM1.BytesToRead > 0 Then Antwort.Append(COM1.ReadExisting())
                ' The whole buffer is searched again on each pass. Only the text before the first
                ' CR is used.
                p = Antwort.ToString.IndexOf(cr, StringComparison.Ordinal)
                If p > -1 Then Exit Do
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(20)
            Loop While Date.Now < Ende

            ' No CR before the deadline counts as no answer. The command and the timeout are
            ' logged.
            If p = -1 Then
                MyParent._Writer.Save_Message = "   --- autosampler, no answer to " & Befehl
                Return False
            End If

            ' LF is removed anywhere in the line and blanks are trimmed. For example, LF + "OK"
            ' becomes "OK".
            InBuffer = Antwort.ToString.Substring(0, p).Replace(Chr(10), String.Empty).Trim
            ' Split always yields at least one field. For example, "AS53;1.00" gives {"AS53",
            ' "1.00"}.
            Commands = InBuffer.Split(";"c)
            Return True
        Catch ex As Exception
            WriteError("Function SendeAnfrage, Befehl = " & Befehl, ex)
        End Try
        ' Reached after an exception. InBuffer is cleared again so no partial reply is left.
        InBuffer = String.Empty
        Return False
    End Function

    '*************************************************************************
    'Liste der seriellen Schnittstellen füllen
    '************************************************************************
    Private Sub FillPortList()
        Try
            ' The list is rebuilt from scratch on each call.
            lstCOM.Items.Clear()
            ' With the COMn links of the working folder, which Mono opens under these names.
            Dim Ports() As String = IO.Ports.SerialPort.GetPortNames().Union(From f In IO.Directory.GetFiles(".", "COM*") Select IO.Path.GetFileName(f)).ToArray()
            ' Union drops names that appear both as a system port and as a file. Array.Sort
            ' compares by culture, so "COM10" sorts before "COM2".
            Array.Sort(Ports)
            For Each Port As String In Ports
                ' The photometer's port and ports held by another program instance are left out.
                If Port = MyParent._Geraet.BenutzterPortName Then Continue For
                ' Ports that another user has registered with the COM checker are left out.
                If Not MyParent._COM_Checker.Is_COM_Free(Port) Then Continue For
                If Not lstCOM.Items.Contains(Port) Then lstCOM.Items.Add(Port)
            Next
            ' The port the autosampler was found at last is tried first.
            Dim Alt As String = MyParent._Geraet.UsedAutosamplerPort
            ' The last port is moved to the top, and it is inserted even when the scan did not
            ' find it. ConnectAutosampler then simply fails on that port.
            If Alt <> String.Empty Then
                If lstCOM.Items.Contains(Alt) Then lstCOM.Items.Remove(Alt)
                lstCOM.Items.Insert(0, Alt)
            End If
        Catch ex As Exception
            WriteError("Sub FillPortList", ex)
        End Try
    End Sub

    '*************************************************************************
    'Autosampler an den Schnittstellen der Liste suchen
    '************************************************************************
    Private Sub FindAutosampler()
        Try
            ' AutoFind keeps lstCOM_SelectedIndexChanged from connecting while the search sets the
            ' list.
            AutoFind = True
            ' The search message is painted at once, before the first port is probed.
            lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "SucheAutosampler")
            lblStatus.Refresh()
            ' The connection flag is cleared before the search, so failing on every port leaves it
            ' False.
            IsConnected = False
            For i As Integer = 0 To lstCOM.Items.Count - 1
                ' Ports are tried in list order, so the previously used port comes first. The
                ' search stops at the first AS 53 that answers, with COM1 left open on that port.
                If ConnectAutosampler(lstCOM.Items(i).ToString) Then
                    lstCOM.SelectedIndex = i
                    Exit For
                End If
            Next
            ShowConnection()
        Catch ex As Exception
            WriteError("Sub FindAutosampler", ex)
        End Try
        ' AutoFind is cleared after the Try, so it is reset even when the search throws.
        AutoFind = False
    End Sub

    ''' <summary>
    ''' Opens PortName and asks for the identification. True and the port stays open when an AS 53
    ''' answers; the port is then kept in _Geraet.UsedAutosamplerPort and reserved.
    ''' </summary>
    Private Function ConnectAutosampler(ByVal PortName As String) As Boolean
        Try
            ' The photometer's port is never probed, the identification would go to the photometer.
            If PortName = String.Empty Or PortName = MyParent._Geraet.BenutzterPortName Then Return False
            If Not MyParent._COM_Checker.Is_COM_Free(PortName) Then Return False

            ' Any previously open port is closed first, so only one COM1 exists at a time.
            ClearCom()
            COM1 = New IO.Ports.SerialPort(PortName, AS_Baudrate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
            COM1.Handshake = IO.Ports.Handshake.None
            COM1.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' These timeouts apply to blocking reads and writes. A write that cannot finish
            ' throws, and the catch below handles it.
            COM1.ReadTimeout = 500
            COM1.WriteTimeout = 500
            COM1.Open()
            Com1Stream = COM1.BaseStream

            ' The first reply field must be exactly "AS53". The version field is optional and is
            ' left empty when missing.
            If SendeAnfrage("ID", AS_WarteKurz) AndAlso Commands(0) = AS_Kennung Then
                ' The version is kept for the connection label and the log entry.
                If Commands.Length > 1 Then UsedVersion = Commands(1) Else UsedVersion = String.Empty
                IsConnected = True
                IsError = False
                MyParent._Geraet.UsedAutosamplerPort = PortName
                MyParent._COM_Checker.Register_COM(PortName, "frmProbenwechsler, ConnectAutosampler", "Autosampler")
                MyParent._Writer.Save_Message = "   --- autosampler AS 53 " & UsedVersion & " connected to " & PortName
                Return True
            End If
        Catch ex As Exception
            ' A port that cannot be opened is normal during the search and only noted.
            MyParent._Writer.Save_Message = "   --- no autosampler at " & PortName & " : " & ex.Message
        End Try
        ' Every failed attempt, whether a wrong reply, no reply or an exception, closes and
        ' disposes the port again.
        ClearCom()
        Return False
    End Function

    Private Sub ClearCom()
        Try
            ' The connection flag is cleared before anything else, so it is False even if closing
            ' fails.
            IsConnected = False
            If COM1 Is Nothing Then Exit Sub
            If COM1.IsOpen Then
                Try
                    ' Errors closing the base stream are ignored, so the port itself still gets
                    ' closed.
                    If Com1Stream IsNot Nothing Then Com1Stream.Close()
                Catch ex As Exception
                End Try
                COM1.Close()
            End If
            COM1.Dispose()
        Catch ex As Exception
            WriteError("Sub ClearCom", ex)
        End Try
        ' Both fields are cleared after the Try, so they are released even when closing or
        ' disposing threw.
        COM1 = Nothing
        Com1Stream = Nothing
    End Sub

    Private Sub ShowConnection()
        ' COM1 is read only while IsConnected is True, which is set only by a successful
        ' ConnectAutosampler and cleared by ClearCom and FindAutosampler.
        If IsConnected Then
            lblStatus.Text = "Autosampler AS 53 " & UsedVersion & " : " & COM1.PortName
        Else
            lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "KeinAutosampler")
        End If
        lblStatus.Refresh()
    End Sub

#End Region

#Region " Mouse "

    '*************************************************************************
    'Nullposition links geändert
    '************************************************************************
    Private Sub rbtNULLLinks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtNULLLinks.CheckedChanged

        ' Changes made before IsActivated is set are ignored, so these handlers do not change the
        ' rinse buttons during form setup.
        If Not IsActivated Then Exit Sub

        ' Zero on the left forces rinsing on the right and locks both rinse buttons. Unchecking
        ' frees them again.
        If rbtNULLLinks.Checked Then
            rbtRechts.Checked = True
            rbtRechts.Enabled = False
            rbtLinks.Enabled = False
        Else
            rbtRechts.Enabled = True
            rbtLinks.Enabled = True
        End If

    End Sub

    '*************************************************************************
    'Nullposition rechts geändert
    '************************************************************************
    Private Sub rbtNULLRechts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtNULLRechts.CheckedChanged

        If Not IsActivated Then Exit Sub

        ' Mirrors the left handler: zero on the right forces rinsing on the left and locks both
        ' rinse buttons.
        If rbtNULLRechts.Checked Then
            rbtLinks.Checked = True
            rbtRechts.Enabled = False
            rbtLinks.Enabled = False
        Else
            rbtRechts.Enabled = True
            rbtLinks.Enabled = True
        End If

    End Sub

    '*************************************************************************
    'Nullposition Teller geändert
    '************************************************************************
    Private Sub rbtNULLTeller_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtNULLTeller.CheckedChanged

        If Not IsActivated Then Exit Sub

        ' Zero on the tray needs a position number and leaves both rinse sides free.
        If rbtNULLTeller.Checked Then
            txtNullpos.Enabled = True
            rbtRechts.Enabled = True
            rbtLinks.Enabled = True
        Else
            ' Unchecking only disables the position field. The rinse buttons stay as the other two
            ' handlers leave them.
            txtNullpos.Enabled = False
        End If

    End Sub

#End Region

End Class
