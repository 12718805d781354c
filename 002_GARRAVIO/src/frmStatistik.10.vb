' Drives the statistics form's buttons: it measures a photometer absorbance for each concentration
' row, fits a regression, and passes the resulting factors to the method-save dialog. The grid's
' table dt is the shared data, with the concentration in column 2, the absorbance in column 1 and
' a measured flag in column 3. The measurement loop and the cancel button share the flag
' MyParent._Software.Abbrechen, which the loop checks after each sample. Factors are only meant to
' be saved after a calculation succeeds, because cmdSpeichern is enabled only at that point, while
' loading a file fills the table without measuring.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Math
Imports System.Convert
Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form


#Region "User Deklarations"

#End Region


#Region "Buttons/Menüs/Automatische Auslösung"

    Private Sub cmdBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Löschen is called with True here, while loading a file calls it with False.
    ''' </summary>
    Private Sub cmdLöschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLöschen.Click
        Löschen(True)
    End Sub

    ''' <summary>
    ''' Either measures every standard on the device or, if the table already holds values, only
    ''' recalculates; both paths join at the IsMeasure block, which runs the regression and enables
    ''' saving.
    ''' </summary>
    Private Sub cmdMessen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMessen.Click
        Dim Data As String, Msg As String
        ' Val reads the leading number of the list text, so "546 nm" gives 546, and text that
        ' starts with no number gives 0.
        Dim WL As Integer = CInt(Val(lstWellenlänge.Text))
        Dim IsMeasure As Boolean = False
        Dim ButtonOff As Boolean = False

        Msg = String.Empty
        Dim Werte() As String = Nothing

        Try
            If txtMethodenName.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtMethodenName, String.Empty, True)
                Exit Sub
            End If

            ' An empty first row starts a device measurement; otherwise the existing values are
            ' reused (see the Else branch).
            If IsFirstRowEmpty() Then

                If MyParent.CheckConnection(sender, e) = False Then
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If

                If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

                ' The upper limit of 1100 is fixed here, and the lower limit comes from the
                ' connected device; the same two numbers are put into the message text.
                If WL > 1100 Or WL < MyParent._Geraet.minimaleWellenLaenge Then
                    MyParent.HaltMeasurement(True)
                    Msg = MyParent._lang.GetLangVal("General", "WrongWL6")
                    Msg = Msg.Replace("maxWL", (1100).ToString(CI))
                    Msg = Msg.Replace("minWL", MyParent._Geraet.minimaleWellenLaenge.ToString(CI))
                    MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' A zero measurement must succeed before any sample is read, and a failure stops
                ' the whole run.
                If MeasureZero(False) = False Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If

                Try
                    ' The flag is cleared before the loop so that a cancel from an earlier run
                    ' does not end this one after its first sample.
                    MyParent._Software.Abbrechen = False
                    Dim I As Int32

                    For I = 0 To Messpunkte - 1
                        ' The prompt shows the sample number counted from 1, then that row's
                        ' concentration and the unit, for example "… 3 : 2.5 mg/l".
                        Data = MyParent._lang.GetLangVal("frmStatistik", "InsertSample") & " " & (I + 1).ToString(CI) & " : " & dt.Rows(I).Item(2).ToString & " " & lstEinheit.Text
                        ShowInsertCell(Data)
                        Grid1.CurrentCell = Grid1.Rows(I).Cells(1)
                        ' This waits for a cuvette to be inserted; any answer other than "OK"
                        ' aborts the run and leaves the remaining rows unmeasured.
                        Msg = MyParent._Com1.WaitForCuvette(False, False)
                        If Msg <> "OK" Then
                            ShowNotOK(True)
                            SwitchOffButton(ButtonOff)
                            Exit Sub
                        End If

                        MyParent._MNMessage.Hide()

                        '*** Erkennung der Küvette für manuelle Messung (Bequemlichkeit & Fehler vermeiden)
                        Msg = MyParent._Com1.GetCuvette()
                        ' Below 295 nm a cuvette reported as "14" only triggers a warning, while a
                        ' missing quartz cuvette lets the user choose No to abort.
                        If WL < 295 Then
                            If Msg = "14" Then
                                System.Media.SystemSounds.Hand.Play()
                                Msg = MyParent._lang.GetLangVal("General", "14mm")
                                MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ElseIf MyParent.IsQuartz() = False Then
                                System.Media.SystemSounds.Hand.Play()
                                Msg = MyParent._lang.GetLangVal("General", "NoQuartz")
                                Dim Ergebnis As Int32 = CInt(MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.YesNo, MessageBoxIcon.Error))
                                If Ergebnis = DialogResult.No Then
                                    ShowNotOK(True)
                                    SwitchOffButton(ButtonOff)
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' Status is checked after GetExt, so it reflects this reading and not the
                        ' cuvette query.
                        Data = MyParent._Com1.GetExt

                        If MyParent._Com1.Status = False Then
                            Msg = MyParent._lang.GetLangVal("General", "PhotometerError")
                            MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ShowNotOK(True)
                            SwitchOffButton(ButtonOff)
                            Exit Sub
                        End If

                        Werte = Data.Split(SEP)

                        ' The absorbance field is cut to 5 characters, or 6 with a minus sign, so
                        ' that "0.45678" becomes "0.456" and "-0.12345" becomes "-0.123". This
                        ' truncates rather than rounds, and any "E" left in the cut text is then
                        ' removed before Val.
                        Dim j As Int32 = 5
                        If Werte(1).Substring(0, 1) = "-" Then j = 6
                        Werte(1) = Werte(1).Substring(0, j)
                        Werte(1) = Werte(1).Replace("E", String.Empty)

                        Dim Absorption As Double = Val(Werte(1))
                        ' A value beyond ±3.5 only shows a message; it is still stored in the row
                        ' below.
                        If Abs(Absorption) > 3.5 Then
                            Msg = MyParent._lang.GetLangVal("General", "OutOfRange")
                            MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                        ' The absorbance is stored as invariant text with three decimals and the
                        ' row is marked measured; AcceptChanges then sets the row state to
                        ' unchanged.
                        dt.Rows(I).Item(1) = Absorption.ToString("#0.000", CI)
                        dt.Rows(I).Item(3) = True
                        dt.Rows(I).AcceptChanges()
                        dt.Rows(I).RejectChanges()

                        ShowRemoveCell()
                        ' After the removal prompt, the loop waits for the cuvette to be taken out
                        ' before it moves on to the next sample.
                        Msg = MyParent._Com1.WaitForCuvette(True, False)

                        If Msg <> "OK" Then
                            ShowNotOK(True)
                            SwitchOffButton(ButtonOff)
                            Exit Sub
                        End If

                        ' A cancel is noticed only between samples, so the current sample always
                        ' finishes first.
                        If MyParent._Software.Abbrechen = True Then Exit For
                    Next

                    chkSimulation.Enabled = False

                    Grid1.ClearSelection()
                    Grid1.Columns(2).ReadOnly = True

                    ' A cancelled run clears the form through the delete handler, so no partial
                    ' calibration can be calculated or saved.
                    If MyParent._Software.Abbrechen = True Then
                        ClearVariables()

                        cmdLöschen_Click(sender, e)
                        ShowNotOK(True)
                        SwitchOffButton(ButtonOff)
                        Exit Sub
                    End If

                    IsMeasure = True
                    MyParent.RemoveCuvetteFromPhotometer()
                Catch ex As Exception
                    WriteError("Sub cmdMessen_Click(I)", ex)
                    ShowNotOK(False)
                Finally
                    Werte = Nothing
                    Werte = Nothing
                End Try
            Else
                ' The table can already be filled by a file or by hand; it is calculated only if
                ' IsTableComplete accepts it, and no device is used.
                If IsTableComplete() Then IsMeasure = True
            End If

            If IsMeasure = True Then
                ' The regression type is reset to index 0 before NeuBerechnen, so each new
                ' calculation starts from that first entry.
                lstReg.SelectedIndex = 0
                NeuBerechnen()

                ' NeuBerechnen reports a failed solve through Det.Status; in that case
                ' IsCalculated stays unset and saving stays disabled.
                If Det.Status.IndexOf("ERROR", StringComparison.Ordinal) > -1 Then
                    Msg = MyParent._lang.GetLangVal("frmStatistik", "Determinante")
                    MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ShowNotOK(False)
                    SwitchOffButton(ButtonOff)
                    Exit Sub
                End If

                IsCalculated = True
                ' With the blank option the label shows F0 as 0 in place of the computed value.
                If optBlind.Checked Then lblF0.Text = "F0 = 0"

                ShowNotOK(False)

                For I As Int32 = 0 To Messpunkte - 1
                    Grid1.Rows(I).Cells(1).Style.BackColor = Color.White
                Next

                MyParent.HaltMeasurement(False)
                SetErsteller()

                cmdSpeichern.Enabled = True

            End If

            ' The disconnect controls are re-enabled once measuring or calculating has finished
            ' without an early exit.
            SwitchOffButton(True)

        Catch ex As Exception
            WriteError("Sub cmdMessen_Click(II)", ex)
        End Try

        Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Only a True argument changes anything; False leaves the disconnect button and menu item as
    ''' they are.
    ''' </summary>
    Private Sub SwitchOffButton(ByVal SwitchOff As Boolean)
        If SwitchOff = True Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' Setting Abbrechen makes the measurement loop leave after its current sample; IstAbbruch
        ' records the cancel on this form.
        MyParent._Software.Abbrechen = True
        IstAbbruch = True
        Application.UseWaitCursor = False

        optWater.Enabled = True
        optBlind.Enabled = True

        cmdAbbrechen.Enabled = False

        cmdLöschen_Click(sender, e)

        ' The disconnect controls are re-enabled only when a connection type is set and they are
        ' still disabled.
        If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE And MyParent.btnTrennen.Enabled = False Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    Private Sub cmdSpeichern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSpeichern.Click
        Dim FromVal As Double, ToVal As Double, KonzVon As Double, KonzBis As Double, Wert As String
        ' F holds the five factors F0 to F4 as dot-decimal text for the save dialog.
        Dim F(4) As String

        Try
            If MyParent.CheckConnection(sender, e) = False Then Exit Sub

            Using _frmSaveMethod As New frmSaveMethod
                _frmSaveMethod.SetMyParent = MyParent

#Region "Wellenlänge muss angegeben werden"
                If lstWellenlänge.Text.Trim = String.Empty Then
                    System.Media.SystemSounds.Hand.Play()
                    lstWellenlänge.Focus()
                    Exit Sub
                End If
#End Region

#Region "Faktoren F0-F5"
                Dim I As Int32
                Dim Faktor As String
                Dim Val1 As Double

                ' The factors come from the row of FFaktor chosen by the regression list, so the
                ' saved method matches the selected fit.
                For I = 0 To 4
                    Val1 = FFaktor(lstReg.SelectedIndex)(I)

                    ' The rounding depends on magnitude: 0.123456 gives 0.123, 45.678 gives 45.68,
                    ' 456.78 gives 456.8 and 4567.8 gives 4568.
                    If Abs(Val1) < 10.0 Then Val1 = Round(Val1, 3)
                    If Abs(Val1) >= 10.0 And Abs(Val1) < 100.0 Then Val1 = Round(Val1, 2)
                    If Abs(Val1) >= 100.0 And Abs(Val1) < 1000.0 Then Val1 = Round(Val1, 1)
                    If Abs(Val1) >= 1000.0 Then Val1 = Round(Val1, 0)

                    ' The check runs after rounding, so 99998.6 rounds to 99999 and is refused,
                    ' and the whole save stops without opening the dialog.
                    If Abs(Val1) >= 99999.0 Then
                        Dim Msg As String = MyParent._lang.GetLangVal("frmStatistik", "TooLargeFactor")
                        MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    ' Any comma is replaced by a dot so the factor text always uses a dot decimal
                    ' separator.
                    Faktor = Val1.ToString(CI).Trim
                    Faktor = Faktor.Replace(",", ".")
                    F(I) = Faktor
                Next
#End Region

                _frmSaveMethod.SetFactors = F

                ' When NoCuvTest is set, the cuvette code "00" is sent instead of the list
                ' selection.
                If NoCuvTest = True Then
                    _frmSaveMethod.SetCuvette = "00"
                Else
                    _frmSaveMethod.SetCuvette = lstKüvette.Text
                End If

                _frmSaveMethod.txtTitel.Text = txtMethodenName.Text
                _frmSaveMethod.SetWavelength = lstWellenlänge.Text
                _frmSaveMethod.SetUnit = lstEinheit.Text

                _frmSaveMethod.lblWL.Text = lstWellenlänge.Text
                _frmSaveMethod.lblKV.Text = lstKüvette.Text
                _frmSaveMethod.lstEinheit.Text = lstEinheit.Text

                _frmSaveMethod.lblF0.Text = "F0 = " & F(0)
                _frmSaveMethod.lblF1.Text = "F1 = " & F(1)
                _frmSaveMethod.lblF2.Text = "F2 = " & F(2)
                _frmSaveMethod.lblF3.Text = "F3 = " & F(3)
                _frmSaveMethod.lblF4.Text = "F4 = " & F(4)

                _frmSaveMethod.txtBarCode.Text = String.Empty
                _frmSaveMethod.lstDezimalen.SelectedIndex = lstDezimalen.SelectedIndex

                ' The concentration range is taken from the first and last grid rows, so it
                ' assumes the rows are ordered from start to end of the range.
                Wert = Grid1.Rows(0).Cells(2).Value.ToString
                Wert = Wert.Replace(",", ".")
                KonzVon = Val(Wert)

                Wert = Grid1.Rows(Grid1.Rows.Count - 1).Cells(2).Value.ToString
                Wert = Wert.Replace(",", ".")
                KonzBis = Val(Wert)

                _frmSaveMethod.txtVon.Text = KonzVon.ToString(CI).Trim
                _frmSaveMethod.txtBis.Text = KonzBis.ToString(CI).Trim
                _frmSaveMethod.lstRichtung.SelectedIndex = 2

                Wert = Grid1.Rows(0).Cells(1).Value.ToString
                Wert = Wert.Replace(",", ".")
                FromVal = Val(Wert)

                Wert = Grid1.Rows(Grid1.Rows.Count - 1).Cells(1).Value.ToString
                Wert = Wert.Replace(",", ".")
                ToVal = Val(Wert)

                ' The direction is index 0 only when concentration and absorbance both rise from
                ' the first row to the last; any other combination, including equal values, gives
                ' index 1.
                If KonzBis > KonzVon And ToVal > FromVal Then
                    _frmSaveMethod.lstRichtung.SelectedIndex = 0
                Else
                    _frmSaveMethod.lstRichtung.SelectedIndex = 1
                End If

                _frmSaveMethod.lstMinuten.SelectedIndex = 0
                _frmSaveMethod.lstSekunden.SelectedIndex = 0

                ' The calculation type is the regression index: 0 linear, 1 quadratic, 2 cubic,
                ' 3 fourth degree, as the method database derives it from F2 to F4.
                _frmSaveMethod.SetCalculationType = lstReg.SelectedIndex.ToString(CI)

                _frmSaveMethod.Caller = Me
                _frmSaveMethod.StartPosition = FormStartPosition.CenterScreen

                If MyParent._Software.UseFontChecker Then MyParent.CheckFormFonts(_frmSaveMethod.Controls, _frmSaveMethod.Text)
                _frmSaveMethod.ShowDialog()
            End Using

        Catch ex As Exception
            WriteError("Sub cmdSpeichern_Click", ex)
        End Try
    End Sub

    Private Sub cmdDrucken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        Try
            Dim UseSimu As Boolean = False
            ' Holding Ctrl while clicking passes the simulation flag to the print dialog.
            If Control.ModifierKeys = Keys.Control Then UseSimu = True

            Using clsPrint As New clsPrintDialog(False, MyParent._lang.GetLangVal("PrintSM", "Title"), UseSimu)
                clsPrint.SetMyParent = MyParent
                clsPrint.Print_Document = PrintDocument1

                Select Case clsPrint.Print_Result
                    Case DialogResult.Abort, DialogResult.Cancel
                        Exit Sub
                    Case Else
                End Select

                ' The page counter Seite is set to zero before and after printing, so every print
                ' job starts from the same value.
                Seite = 0
                PrintDocument1.Print()
                Seite = 0
            End Using

        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        End Try
    End Sub

    Private Sub cmdLoadFromFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLoadFromFile.Click
        Try
            ' Unsaved work is checked before the file dialog opens.
            CheckSaved(eCommand.BreakClick)

            Dim FileName As String = String.Empty

            Using _Dialog As New OpenFileDialog
                With _Dialog
                    .FileName = String.Empty
                    .CheckPathExists = True
                    .InitialDirectory = MyParent.Statistik_Open_Path
                    .Title = MyParent._lang.GetLangVal("frmStatistik", "SaveFileDialog Load Method")
                    .Filter = MyParent._lang.GetLangVal("frmStatistik", "SaveFileDialog Filter Method")
                    .FilterIndex = 0
                    .Multiselect = False
                    Dim dr As DialogResult = .ShowDialog
                    Select Case dr
                        Case DialogResult.Abort, DialogResult.Cancel
                            System.Media.SystemSounds.Hand.Play()
                            Exit Sub
                        Case Else
                    End Select
                    FileName = .FileName
                End With
            End Using

            ClearVariables()

            ' Confirmation is asked only when the grid has more than two rows and row 1 already
            ' holds an absorbance; answering No keeps the current data.
            If Grid1.Rows.Count > 2 And Convert.ToString(Grid1.Rows(1).Cells(1).Value, CultureInfo.InvariantCulture) <> String.Empty Then
                Dim Msg As String = MyParent._lang.GetLangVal("frmStatistik", "Daten Loeschen")
                Dim Ergebnis As Int32 = CInt(MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
                If Ergebnis = DialogResult.No Then Exit Sub
            End If

            ' DeleteFromFileLoad is False only while Löschen runs for a file load.
            DeleteFromFileLoad = False
            Löschen(False)

            ' The count, cuvette and wavelength lists are locked because the loaded file supplies
            ' these settings.
            lstAnzahl.Enabled = False
            lstKüvette.Enabled = False
            lstWellenlänge.Enabled = False

            lstReg.SelectedIndex = 0

            ' A chosen file that no longer exists is skipped without a message, but the folder is
            ' still remembered below.
            If File.Exists(FileName) Then OpenXMLMethod(FileName)

            ' The folder is the text before the last backslash (slash under Mono), so
            ' "C:\Data\cal.xml" gives "C:\Data". A name without either makes Substring throw, and
            ' the Catch handles it.
            Dim I As Int32 = FileName.LastIndexOfAny("\/".ToCharArray)

            MyParent.Statistik_Open_Path = FileName.Substring(0, I)

            ' Measuring stays disabled for loaded data; IsFromFile marks the table as coming from
            ' a file.
            cmdMessen.Enabled = False
            IsFromFile = True

        Catch ex As Exception
            WriteError("Sub cmdLoadFromFile", ex)
        End Try

        ' This line is outside the Try, so the flag returns to True even when loading throws; the
        ' earlier exits happen before the flag was cleared.
        DeleteFromFileLoad = True
    End Sub

    Private Sub cmdSaveToFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveToFile.Click
        ' The actual writing is done by SaveToXMLFile2.
        SaveToXMLFile2()
    End Sub

#End Region

End Class
