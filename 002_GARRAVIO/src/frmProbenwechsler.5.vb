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

        Try
            'INITIALISIERUNG ----------------------------------------------------

            'Typenwechsler nach unten
            MyParent._Com1.StopBarCode()
            ' StopBarCode reports its outcome only through Status, so it is checked before
            ' anything else moves.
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
                ' The wavelength is set only for standard methods; colour, multi-wavelength and
                ' scan runs leave it unchanged.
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
            ' Setting Value above Maximum throws in Windows Forms. Maximum therefore leaves two
            ' steps beyond the sample count, and EndAutosamplerSequence wraps to 0 instead of
            ' going past it.
            ProgressBar1.Maximum = myAnzahl + 2
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            ' The running flag is set only after the photometer checks have passed, so those early
            ' returns leave it untouched.
            MessungLäuft = True

            'VOR DER MESSUNG -----------------------------------------

            If chkVor.Checked Then

                'Statusmeldung auf Fenster 
                lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "KuevetteSpuelen")

                If rbtLinks.Checked Then
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "LinkerBecher")
                    ' Every hardware step returns False on failure. The sequence then stops with a
                    ' warning sound and runs no further steps.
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

                ' The abort flag is checked between every hardware step. Each check passes its own
                ' code to MessungAbbrechen, so the step where the stop happened can be told apart.
                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(64)
                    Return False
                End If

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

                If Not Pumpen(myPumpzeit) Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Return False
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(66)
                    Return False
                End If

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

            If MyParent._Software.Abbrechen Then
                MessungAbbrechen(69)
                Return False
            End If

            ' True only when pre-rinsing is off or every pre-rinse step succeeded without an
            ' abort.
            Return True

        Catch ex As Exception
            WriteError("BeginAutosamplerSequence, myAnzahl = " & myAnzahl.ToString(CI) & ", myTiefe = " & myTiefe.ToString(CI) & ", myPumpzeit = " & myPumpzeit.ToString(CI), ex)
            HaltMeasurement()
        End Try

        Return False

    End Function

    '*************************************************************************
    'Ende der Probenmessung 
    '************************************************************************
    Private Function EndAutosamplerSequence(ByVal myTiefe As Integer, ByVal myPumpzeit As Integer) As Boolean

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
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If

            'Completed Meldung
            lblMainStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Fertig")
            lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "StartPos")
            lblStatus.Refresh()

            ' After the run the needle always returns to the right vessel, whatever rbtLinks says,
            ' and dips to the default Tiefe instead of myTiefe.
            If Not Send_GeheSpülgefäß_Rechts() Then
                System.Media.SystemSounds.Exclamation.Play()
                Return False
            End If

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
                SampleList.Rows.Clear()
            End If

            'Alle im Prozess Fenster Disablen

            HaltMeasurement()
            cmdPause.Enabled = False

            Return True

        Catch ex As Exception
            WriteError("EndAutosamplerSequence, myTiefe = " & myTiefe.ToString(CI) & ", myPumpzeit = " & myPumpzeit.ToString(CI), ex)
        End Try

        ' Failures in the catch block end the same way as success: measurement halted and pause
        ' disabled.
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

        Try

            'Language setzen
            MyParent.SetProtocolLanguage()

            'Protokolldatei generieren ------------------------------------------
            If Protocol.Length > 0 Then Protocol.Remove(0, Protocol.Length)
            ' Protocol is rebuilt from scratch on each call; lines end in CR LF.
            Protocol.Append(Me.Text & Chr(13) & Chr(10))
            Protocol.Append(Chr(13) & Chr(10))
            Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Datum") & " : " & MyParent.Get_Date_String & Chr(13) & Chr(10))
            Protocol.Append(lstMethode.Text & Chr(13) & Chr(10))
            Protocol.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & Chr(13) & Chr(10))                 'Computer


            Protocol.Append(MyParent._lang.GetLangVal("XML_Photometer", "Anwender") & " : " & MyParent._MN_User.User_Name & Chr(13) & Chr(10))                                                'User
            Protocol.Append(Me.lblFormel.Text & Chr(13) & Chr(10))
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
            Protocol.Append(ExTable.Columns(2).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(3).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(12).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(13).ColumnName.ToString() & " ;  ")
            Protocol.Append(ExTable.Columns(5).ColumnName.ToString() & " ;  " & Chr(13) & Chr(10))

            For i As Integer = 0 To ExTable.Columns.Count - 1
                SemikolonFile.Append(ExTable.Columns(i).ColumnName.ToString())
                If i < ExTable.Columns.Count - 1 Then
                    SemikolonFile.Append(";")
                End If
            Next
            SemikolonFile.Append(Chr(13) & Chr(10))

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

        Try

            ' The buffer is cleared first, so each call holds exactly one header line plus one
            ' line per row. There is no separator after the last column, and values go in as their
            ' ToString text.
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
        Try

            Dim r As Integer
            ' Val returns 0 for empty or non-numeric text, so blank fields give Differenz 0 and
            ' expect one row. Samples 3 to 7 expect 5 rows.
            Dim Differenz As Integer = CInt(Val(txtBisProbe.Text.Trim)) - CInt(Val(txtVonProbe.Text.Trim))

            If Differenz + 1 = SampleList.Rows.Count Then Return True

            Dim Satz As String = String.Empty

            If SampleList.Rows.Count > Differenz + 1 Then
                Satz = MyParent._lang.GetLangVal("frmProbenwechsler", "SampleListBig")
            Else
                Satz = MyParent._lang.GetLangVal("frmProbenwechsler", "SampleListSmall")
            End If

            ' On a mismatch the user decides: Yes continues with the list as it is, No cancels. An
            ' exception also cancels.
            r = MessageBox.Show(Satz, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
            If r = DialogResult.No Then Return False
            Return True

        Catch ex As Exception
            WriteError("Function CheckSampleList", ex)
            Return False
        End Try
    End Function

    '**************************************************************************
    'Immidiates
    '**************************************************************************
    Private Function SaveResult(ByVal i As Integer, ByVal Name As String) As Boolean

        Try

            Dim Result As String
            Dim ResultDouble As Double
            Dim StandardError As Boolean

            lblProbe.Text = Name
            lblPos.Text = i.ToString(CI)
            lblExt.Text = Format(Ext, "0.000")
            lblEinheit.Text = lstEinheit.Text

            txtF4.Text = txtF4.Text.Replace(",", ".")
            txtF3.Text = txtF3.Text.Replace(",", ".")
            txtF2.Text = txtF2.Text.Replace(",", ".")
            txtF1.Text = txtF1.Text.Replace(",", ".")
            txtF0.Text = txtF0.Text.Replace(",", ".")

            ' Val reads only '.' as a decimal separator and stops at a comma, so the coefficients
            ' are normalised and written back first; "1,5" would otherwise count as 1.
            ResultDouble = Val(txtF1.Text) * Ext + Val(txtF2.Text) * Ext ^ 2 + Val(txtF3.Text) * Ext ^ 3 + Val(txtF4.Text) * Ext ^ 4
            ' The factor is applied as (1 + Verdünnungsfaktor), so 0 means undiluted and 1 means
            ' doubled.
            ResultDouble *= (1 + Verdünnungsfaktor)
            ResultDouble += Val(txtF0.Text)
            ResultDouble = Round(ResultDouble, Dezimalen)

            Result = ResultDouble.ToString(CI)

            If lstMethode.SelectedIndex > -1 Then
                ' Range limits apply only when a method is selected and Unten < Oben, and each
                ' bound only when it is above 0. Both bounds are scaled by the same dilution as
                ' the result. Example: Oben 2, Verdünnungsfaktor 1, result 5 gives "> 4 (5)".
                If Unten < Oben Then
                    If Oben > 0 Then
                        If ResultDouble > Oben * (1 + Verdünnungsfaktor) Then Result = "> " & (Oben * (1 + Verdünnungsfaktor)).ToString(CI) & " (" & ResultDouble.ToString(CI) & ")"
                    End If
                    If Unten > 0 Then
                        If ResultDouble < Unten * (1 + Verdünnungsfaktor) Then Result = "< " & (Unten * (1 + Verdünnungsfaktor)).ToString(CI) & " (" & ResultDouble.ToString(CI) & ")"
                    End If
                End If
            End If

            StandardError = False

            ' The standard check runs only when a nominal value above 0 is set. The band is
            ' inclusive: nominal 10 with tolerance 0.5 passes from 9.5 to 10.5. It uses the
            ' numeric result even when the text was turned into a "<" or ">" note.
            If (StandardMeasurement.NominalValue > 0) Then

                If (ResultDouble > StandardMeasurement.NominalValue + StandardMeasurement.Tolerance) Then StandardError = True
                If (ResultDouble < StandardMeasurement.NominalValue - StandardMeasurement.Tolerance) Then StandardError = True

            End If

            Me.FillExRow(i, Name, ResultDouble, StandardError)

            SaveExportDataset(Result, i, Name, StandardError) ' For Excel Export

            lblResult.Text = Format(ResultDouble, frmUVIS.GetDecimalFormat(CInt(txtDezimalen.Text.Trim)))

            If (StandardMeasurement.NominalValue > 0) Then
                If (StandardError) Then
                    lblMainStatus.Text = "Standard Failed!"
                    ' A failed standard only raises StopAutosampler; the current row has already
                    ' been stored and exported above.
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

        Dim WertString As String = String.Empty

        Value = Value.Replace(",", ".").Trim

        ' A value carrying "<" or ">" is stored only as text, with the numeric Wert set to 0, so
        ' an out-of-range result never appears as a number in the value column.
        If Value.IndexOf(">", StringComparison.Ordinal) > -1 Or Value.IndexOf("<", StringComparison.Ordinal) > -1 Then
            WertString = Value
            Wert = 0
        Else
            WertString = String.Empty
            Wert = Val(Value)
        End If

        Try

            ExportRow = ExportTable.NewRow

            ' This default method number stays only when standard methods are not selected.
            ExportRow(0) = "650"

            If chkLoadStandardMethods.Checked Then
                ExportRow(0) = LeftMethod.MethodNumber
            End If


            'Method
            If lstMethode.Text.Trim = String.Empty Then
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

            If (StandardMeasurement.NominalValue > 0) Then
                If (Not StandardFailed) Then
                    'Remark
                    ExportRow(8) = WertString & " Std.OK"
                Else
                    'Remark
                    ExportRow(8) = WertString & " Std.Failed"
                End If
            End If

            ExportRow(8) = WertString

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

            ExportRow(20) = Ext

            OnlineFenster.Set_Test_Table(ExportRow)

            ' The row goes to the online window before the reference is dropped here.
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
        lstWellenlänge.Enabled = False
        lstKuevette.Enabled = False
        lstEinheit.Enabled = False
        txtDezimalen.Enabled = False
        ' Locking the controls also clears chkLuft, and Enable sets it again, so the checkbox
        ' state follows the lock.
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
    'Zurücksetzen
    '************************************************************************
    Private Sub ResetMethod()

        Try

            txtVonProbe.Text = String.Empty
            txtBisProbe.Text = String.Empty
            ' F1 = 1 with the other coefficients 0 makes the result Ext times (1 +
            ' Verdünnungsfaktor).
            txtF0.Text = "0"
            txtF1.Text = "1"
            txtF2.Text = "0"
            txtF3.Text = "0"
            txtF4.Text = "0"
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
            ' The abort flag is cleared here; HaltMeasurement leaves it as it is.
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

        Dim r As Integer

        Try

            'in der Variable ist gespeichert, ob ein Child schon geöffnet ist
            r = MyParent.CheckOpenWindow("frmFarbe")

            ' An existing window is reused only if CheckOpenWindow reports above -99 and the form
            ' is not disposed. A disposed reference is cleared so that a new form is built below.
            If r > -99 Then
                If Not FarbenFenster Is Nothing Then
                    If Not FarbenFenster.IsDisposed Then

                        FarbenFenster.Parent_Form = Me
                        FarbenFenster.Show()
                        FarbenFenster.BringToFront()
                        ' The wait cursor is reset only on the reuse path.
                        System.Windows.Forms.Application.UseWaitCursor = False
                        Exit Sub
                    Else
                        FarbenFenster = Nothing
                    End If
                End If
            End If

            FarbenFenster = New frmFarbe
            FarbenFenster.SetMyParent = MyParent
            FarbenFenster.MdiParent = MyParent
            FarbenFenster.Parent_Form = Me
            FarbenFenster.StartPosition = FormStartPosition.Manual
            FarbenFenster.Location = New Point(0, 0)

            'Remote Tabelle übergeben
            FarbenFenster.Online_Fenster = OnlineFenster
            FarbenFenster.Show()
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

            MultiWLFenster = New frmMultiWL
            MultiWLFenster.SetMyParent = MyParent
            MultiWLFenster.MdiParent = MyParent
            MultiWLFenster.Parent_Form = Me
            MultiWLFenster.StartPosition = FormStartPosition.Manual
            MultiWLFenster.Location = New Point(0, 0)
            MultiWLFenster.Show()

            ' This lets the newly shown form process pending messages before its list is set.
            System.Windows.Forms.Application.DoEvents()

            'Selektierte Probe Setzen
            MultiWLFenster.lstMethoden.SelectedIndex = lstMethode.SelectedIndex

            'Kanäle neu einlesen
            MultiWLFenster.chkNeu1.Checked = True

            Me.BringToFront()

        Catch ex As Exception
            WriteError("Sub OpenFormFarbe", ex)
        End Try

    End Sub

    '*************************************************************************
    'Prüft ob beim Start überhaupt eine Option ausgewählt worden ist
    '************************************************************************
    Private Sub CheckMethodButtons()

        ' With no method type chosen, standard methods become the default.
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
        Label13.Visible = True

        'Display Methode choice box
        lstMethode.Visible = True
        lblMethode.Visible = True
    End Sub

    '*************************************************************************
    'Invisible
    '************************************************************************
    Private Sub Unvisible()

        lblWL2.Visible = False
        lstWL2.Visible = False
        txtICUMSA.Visible = False
        lblICUMSA.Visible = False

    End Sub

#End Region

#Region " HelpFunctions "

    '*************************************************************************
    ' Ext
    '************************************************************************
    Private Function GetExt() As Double

        Try

            Dim ZeroStandard As Double
            Dim StandardCorrected As Double
            Dim SampleCorrected As Double

            ' Both raw ratios are combined into one transmission and returned as absorbance,
            ' -log10 T. Example: ZeroRefRaw/SampRefRaw = 1 and SampMeasRaw/ZeroMeasRaw = 0.1 gives
            ' 1.000.
            ZeroStandard = ZeroRefRaw / SampRefRaw
            StandardCorrected = ZeroStandard * SampMeasRaw / ZeroMeasRaw
            SampleCorrected = -Log10(StandardCorrected)
            ' Three decimals match the "0.000" format used for lblExt.
            Return Round(SampleCorrected, 3)

        Catch ex As Exception
            WriteError("Function GetExt", ex)
        End Try

        Return -99

    End Function

    '*************************************************************************
    'Autosamplerfunktionen
    '************************************************************************

    'GehezuProbe
    Private Function GeheZuPosition(ByVal Pos As Integer) As Boolean

        If Not Send_GeheProbe(Pos) Then Return False
        If Not Send_Probenposition() Then Return False

        Return True

    End Function

    'NadelHoch
    Private Function NadelHochfahren() As Boolean
        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NadelHoch")
        ' Depth 0 is the raised needle position.
        Return Send_Tauchen(0)
    End Function

    'Nadel Spülen
    Private Function NadelSpülen(ByVal myTiefe As Integer) As Boolean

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

            If Not Pumpen(2) Then Return False

            If Not NadelHochfahren() Then Return False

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
        ' The pump is switched off only if switching it on succeeded, and the result of switching
        ' off becomes the result.
        If Send_SchlauchpumpeEin() Then
            Dim i As Integer
            ' The wait is split into 100 slices of Zeit*10 with DoEvents between them, so the form
            ' keeps responding and the abort flag can be set during pumping. Zeit 2 gives 100 * 20
            ' = 2000 in Sleep's unit.
            For i = 0 To 100 - 1
                frmUVIS.Sleep(Zeit * 10)
                System.Windows.Forms.Application.DoEvents()
            Next i
            Return Send_SchlauchpumpeAus()
        End If
        Return False
    End Function

    '*************************************************************************
    'Halts Measurement
    '************************************************************************
    Private Sub HaltMeasurement()
        ' Stop is disabled and OK enabled so that a new run can start. The busy and error flags
        ' are cleared, and the parent halts too.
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

#End Region

#Region " Mouse "

    '*************************************************************************
    'Nullposition links geändert
    '************************************************************************
    Private Sub rbtNULLLinks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtNULLLinks.CheckedChanged

        ' The check on IsActivated skips these handlers while the form is still setting up its
        ' controls.
        If Not IsActivated Then Exit Sub

        ' A left zero position forces rinsing on the right and locks both rinse choices; the right
        ' zero position below does the mirror image.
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

        ' The turntable zero position unlocks the rinse side again and enables the manual
        ' zero-position field.
        If rbtNULLTeller.Checked Then
            txtNullpos.Enabled = True
            rbtRechts.Enabled = True
            rbtLinks.Enabled = True
        Else
            txtNullpos.Enabled = False
        End If

    End Sub

#End Region

End Class
