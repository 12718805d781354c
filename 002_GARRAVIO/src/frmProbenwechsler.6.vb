' Event handlers for the sample-changer form: picking a measurement mode, validating and starting
' a run, stopping it, exporting results, and driving the autosampler over a serial port. Four mode
' checkboxes act as one exclusive choice, and each one resets the input controls and reloads the
' method list. cmdOK_Click validates the inputs, the fields and the sample list, then locks the
' parent's disconnect controls and calls the measure routine for the checked mode. IsActivated
' stops handlers from reacting while the form is not active, and MessungLäuft and PauseType block
' closing. StandardFailedPos holds -99 when no standard has failed.
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.Globalization

Partial Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    'Für Auswertung

    'Zustände

    Private Sub chkLoadStandardMethods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadStandardMethods.CheckedChanged
        Try
            ' Returning while IsActivated is False keeps checkbox changes made in code from
            ' reconfiguring the form.
            If Not IsActivated Then Exit Sub

            If chkLoadStandardMethods.Checked Then

                ' Standard and colour modes call CheckOnlineWindow. Multi-wavelength and scan
                ' modes close the parent's online window instead.
                CheckOnlineWindow()

                ' Unchecking the other boxes re-enters their handlers, and each takes its Else
                ' branch to CheckMethodButtons. This keeps at most one mode checked; unchecking
                ' the current box leaves no mode.
                chkLoadMultiWLMethods.Checked = False
                chkLoadColorMethods.Checked = False
                chkLoadScanMethods.Checked = False

                Me.Unvisible()
                Me._Visible()
                chkLuft.Enabled = True

                ' The wavelength is cleared so that choosing a method refills it; cmdOK_Click
                ' refuses an empty wavelength in standard mode.
                lstWellenlänge.Text = String.Empty
                Label13.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") + " :"
                GetMetList()

                ' Setting -1 raises lstMethode_SelectedIndexChanged, which returns at once for a
                ' negative index, so no method values are loaded until the user picks one.
                lstMethode.SelectedIndex = -1
                Enable()
                ' With more than one method the list becomes DropDownList, so only listed entries
                ' can be chosen. cmdOK_Click checks for empty typed text only while the style is
                ' DropDown.
                If lstMethode.Items.Count > 1 Then
                    lblStern.Visible = False
                    lstMethode.DropDownStyle = ComboBoxStyle.DropDownList
                End If
            Else
                CheckMethodButtons()
            End If

        Catch ex As Exception
            WriteError("Sub chkLoadStandardMethods_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkLoadMultiWLMethods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadMultiWLMethods.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub

            If chkLoadMultiWLMethods.Checked Then
                ' Same exclusive-choice pattern as standard mode. The Excel, text and OpenOffice
                ' export buttons are also disabled here.
                chkLoadStandardMethods.Checked = False
                chkLoadColorMethods.Checked = False
                chkLoadScanMethods.Checked = False
                cmdExcel.Enabled = False
                cmdText.Enabled = False
                cmdOpenOffice.Enabled = False

                Me.Unvisible()
                ' Unchecking chkLuft runs chkLuft_CheckedChanged, which re-enables the
                ' null-position radio buttons before chkLuft itself is greyed out.
                chkLuft.Checked = False
                chkLuft.Enabled = False

                ' Preselecting the first cuvette means the missing-cuvette check in cmdOK_Click
                ' passes unless the user clears the selection.
                lstKuevette.SelectedIndex = 0
                lstMethode.Visible = True
                lblMethode.Visible = True

                Label13.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") + " :"
                GetMetList()
                Disable()


                If lstMethode.Items.Count > 1 Then
                    lblStern.Visible = False
                    lstMethode.DropDownStyle = ComboBoxStyle.DropDownList
                End If

                If Not MyParent.Online_Window_Is_Nothing Then MyParent.CloseOnlineWindow()

            Else
                CheckMethodButtons()
            End If

        Catch ex As Exception
            WriteError("Sub chkLoadMultiWLMethods_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkLoadColorMethods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadColorMethods.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub

            If chkLoadColorMethods.Checked Then

                ' Colour mode also disables the exports and chkLuft, but it fills in a wavelength
                ' where the other modes clear it.
                CheckOnlineWindow()

                chkLoadMultiWLMethods.Checked = False
                chkLoadStandardMethods.Checked = False
                chkLoadScanMethods.Checked = False
                cmdExcel.Enabled = False
                cmdText.Enabled = False
                cmdOpenOffice.Enabled = False

                chkLuft.Checked = False
                chkLuft.Enabled = False
                lstWellenlänge.Text = "360"
                Me.Unvisible()
                lstMethode.Visible = True
                lblMethode.Visible = True

                Label13.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") + " :"
                GetMetList()
                Disable()


                If lstMethode.Items.Count > 1 Then
                    lblStern.Visible = False
                    lstMethode.DropDownStyle = ComboBoxStyle.DropDownList
                End If
            Else
                CheckMethodButtons()
            End If
        Catch ex As Exception
            WriteError("Sub chkLoadColorMethods_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkLoadScanMethods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadScanMethods.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub

            If chkLoadScanMethods.Checked Then
                ' Scan mode clears both wavelength fields, so the user must pick a method or type
                ' a start and an end.
                chkLoadMultiWLMethods.Checked = False
                chkLoadStandardMethods.Checked = False
                chkLoadColorMethods.Checked = False
                cmdExcel.Enabled = False
                cmdText.Enabled = False
                cmdOpenOffice.Enabled = False

                lstWellenlänge.Text = String.Empty
                Me.Unvisible()
                Me._Visible()
                chkLuft.Enabled = True

                lstWellenlänge.Text = String.Empty
                lstWL2.Text = String.Empty


                GetMetList()
                Me.Disable()
                ' Only scan mode shows the second wavelength field; cmdOK_Click reads it as the
                ' end of the range.
                lblWL2.Visible = True
                lstWL2.Enabled = True
                lstWL2.Visible = True

                lstWellenlänge.Visible = True
                lstWellenlänge.Enabled = True

                ' In scan mode Label13 takes its caption from the frmBericht "End" entry instead
                ' of the "WL" text the other modes use.
                Label13.Text = MyParent._lang.GetLangVal("frmBericht", "End") + " :"
                Label13.Visible = True

                If lstMethode.Items.Count > 1 Then
                    lblStern.Visible = False
                    lstMethode.DropDownStyle = ComboBoxStyle.DropDownList
                End If

                If Not MyParent.Online_Window_Is_Nothing Then MyParent.CloseOnlineWindow()

            Else
                CheckMethodButtons()
            End If

        Catch ex As Exception
            WriteError("Sub chkLoadScanMethods_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkLuft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLuft.CheckedChanged
        If Not IsActivated Then Exit Sub

        ' While chkLuft is checked, all null-position inputs are locked. When it is unchecked, the
        ' radio buttons come back, but txtNullpos is enabled only if rbtNULLTeller is the selected
        ' option.
        If chkLuft.Checked Then
            rbtNULLLinks.Enabled = False
            rbtNULLRechts.Enabled = False
            rbtNULLTeller.Enabled = False
            txtNullpos.Enabled = False
        Else
            rbtNULLLinks.Enabled = True
            rbtNULLRechts.Enabled = True
            rbtNULLTeller.Enabled = True
            If rbtNULLTeller.Checked Then
                txtNullpos.Enabled = True
            Else
                txtNullpos.Enabled = False
            End If
        End If


    End Sub

    Private Sub cmdInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInit.Click
        ' Nothing is sent unless a port is connected. Passing True makes Init ask the user for
        ' confirmation first.
        If Not IsConnected Then Exit Sub
        Init(True)
    End Sub

    ''' <summary>
    ''' ShowHind selects whether the user must confirm with a Yes/No box; with False the initialize
    ''' command is sent without asking.
    ''' </summary>
    Private Sub Init(ByVal ShowHind As Boolean)
        Try
            Dim msg As String
            Dim result As Integer

            If ShowHind Then
                msg = MyParent._lang.GetLangVal("frmProbenwechsler", "cmdInitFrage")
                result = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If result = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If

            ' IsBusy is reset before polling, so the loop keeps going only if a Send_Status call
            ' sets it again. If nothing sets IsBusy, the loop ends after one 2-second wait.
            IsBusy = False
            If Send_Initialize() Then
                Do
                    frmUVIS.Sleep(2000)
                    ' Each pass waits 2000 ms and then asks for status. A failed status request
                    ' ends the loop, and so do IsError or a cleared IsBusy.
                    If Not Send_Status() Then Exit Do
                Loop Until Not IsBusy Or IsError
            End If

            ' This final status request runs even when Send_Initialize returned False.
            Send_Status()
        Catch ex As Exception
            WriteError("Sub Init", ex)
        End Try
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click, Button24.Click
        Dim Msg As String = String.Empty
        Try
            ' -99 means no standard has failed, so the user is asked before the run is stopped.
            ' Any other value stops the run without asking and reports the failed position.
            If StandardFailedPos = -99 Then
                Msg = MyParent._lang.GetLangVal("frmProbenwechseler", "Wirklich_Software.Abbrechen")
                Dim result As Integer = MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBoxButtons Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If result = DialogResult.Yes Then
                    StopMeasurement()
                    cmdStop.Enabled = False
                    cmdOK.Enabled = True
                Else
                    ' On No, the Abbrechen flag is cleared and the method returns before the reset
                    ' below, so the status labels and MessungLäuft are left untouched.
                    MyParent._Software.Abbrechen = False
                    Exit Sub
                End If
            Else
                Msg = MyParent._lang.GetLangVal("frmProbenwechsler", "FailedStandard") & ". Pos = " & StandardFailedPos.ToString(CI)
                MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cmdPause.Enabled = False
                StopMeasurement()
                cmdStop.Enabled = False
                cmdOK.Enabled = True
            End If
            ProgressBar1.Visible = False
            Application.UseWaitCursor = False
            ' Both paths end here: the sentinel is restored to -99 and the run-state flags and
            ' labels are cleared.
            StandardFailedPos = -99
            MessungLäuft = False
            lblStatus.Text = ""
            lblMainStatus.Text = ""


        Catch ex As Exception
            WriteError("Sub cmdStop_Click", ex)
        End Try
    End Sub


    Private Sub StopMeasurement()
        Try

            ' Setting Abbrechen is the only stop signal given here; the label is refreshed at once
            ' so the message paints without waiting for the message loop.
            MyParent._Software.Abbrechen = True

            lblMainStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "AbbruchMeldung")
            lblMainStatus.Refresh()

            ProgressBar1.Visible = False
            Application.UseWaitCursor = False

            EnableButtons()

        Catch ex As Exception
            WriteError("Sub StopMeasurement", ex)
        End Try
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click, Button23.Click

        Dim TrennenWarAktiv As Boolean = False
        Try
            ' Starting is ignored while a pause is active (PauseType above zero).
            If MyParent._Software.PauseType > 0 Then Exit Sub

            'Programm für AutoSampler
            If Not MyParent.CheckConnection(sender, e) Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            Else
                ' Decimals are then forced into 0..3: "5" becomes "2", and text Val reads as 0,
                ' such as "abc", is left as it is.
                If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

                'Prüfen Dezimalen
                If Val(txtDezimalen.Text) < 0 Or Val(txtDezimalen.Text) > 3 Then txtDezimalen.Text = "2"

                'Check
                If chkLoadMultiWLMethods.Checked And lstKuevette.SelectedIndex = -1 Then
                    ' Multi-wavelength mode needs a cuvette; the control is marked red and nothing
                    ' is halted.
                    MyParent.SetControlRed(lstKuevette, String.Empty)
                    Exit Sub

                ElseIf lstWellenlänge.Text = "" And chkLoadStandardMethods.Checked Then
                    ' An empty wavelength is rejected here only in standard mode. In scan mode an
                    ' empty field reaches the Else branch as Val("") = 0, which fails the
                    ' lower-limit check.
                    MyParent.HaltMeasurement(True)
                    Dim msg As String = MyParent._lang.GetLangVal("General", "WrongWL1")
                    MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(lstWellenlänge, String.Empty)
                    Exit Sub
                Else
                    ' Standard and scan wavelengths must lie between the device minimum and 1100.
                    ' If the minimum were 200, "150" and "1200" would both be rejected. Colour and
                    ' multi-wavelength modes skip this check.
                    StartWL = Val(lstWellenlänge.Text)
                    If ((chkLoadStandardMethods.Checked Or chkLoadScanMethods.Checked) AndAlso ((StartWL > 1100) Or (StartWL < MyParent._Geraet.minimaleWellenLaenge))) Then
                        MyParent.HaltMeasurement(True)
                        Dim msg As String = MyParent._lang.GetLangVal("General", "WrongWL6")
                        ' The localized text holds the placeholders maxWL and minWL, which are
                        ' replaced with the actual limits.
                        msg = msg.Replace("maxWL", (1100).ToString(CI))
                        msg = msg.Replace("minWL", (MyParent._Geraet.minimaleWellenLaenge).ToString(CI))
                        MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        MyParent.SetControlRed(lstWellenlänge, String.Empty)
                        Exit Sub
                    End If

                    If chkLoadScanMethods.Checked Then
                        ' The end wavelength gets the same range check; Val returns a Double that
                        ' is narrowed to Integer here.
                        Dim EndWL As Integer = Val(lstWL2.Text)
                        If (EndWL > 1100) Or (EndWL < MyParent._Geraet.minimaleWellenLaenge) Then
                            MyParent.HaltMeasurement(True)
                            Dim msg As String = MyParent._lang.GetLangVal("General", "WrongWL6")
                            msg = msg.Replace("maxWL", (1100).ToString(CI))
                            msg = msg.Replace("minWL", (MyParent._Geraet.minimaleWellenLaenge).ToString(CI))
                            MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MyParent.SetControlRed(lstWL2, String.Empty)
                            Exit Sub
                        End If

                        ' A scan runs from the upper value in lstWellenlänge down to lstWL2, so
                        ' the end may not exceed the start. For example, start 800 and end 300
                        ' pass, equal values pass, and start 300 with end 800 is refused.
                        If (EndWL > StartWL) Then
                            MyParent.HaltMeasurement(True)
                            Dim msg As String = MyParent._lang.GetLangVal("General", "WrongWL6")
                            msg = MyParent._lang.GetLangVal("General", "WrongWL3")
                            MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MyParent.SetControlRed(lstWL2, String.Empty)
                            Exit Sub
                        End If
                    End If

                End If

                ' The ICUMSA value is required only while its field is shown. Blank input or
                ' anything Val reads as 0 (including "abc") is refused.
                If txtICUMSA.Visible Then
                    If txtICUMSA.Text.Trim = String.Empty Or Val(txtICUMSA.Text.Trim) = 0 Then
                        MyParent.SetControlRed(txtICUMSA, "", True)
                        Exit Sub
                    End If
                End If


                ' An empty typed method name blocks the start only in DropDown style; a
                ' DropDownList has no typed text to check.
                If lstMethode.DropDownStyle = ComboBoxStyle.DropDown And lstMethode.Text = String.Empty Then
                    MyParent.SetControlRed(lstMethode, String.Empty)
                    Exit Sub
                End If

                ' CheckFields returns -99 when every field is valid, or otherwise a code from 1 to
                ' 9 that focuses the faulty control. Any other value also halts, just without
                ' moving the focus.
                Dim FieldResult As Integer = CheckFields()
                Select Case FieldResult
                    Case 1 'eintauchen
                        txtEintauchen.Focus()
                    Case 2 'pumpzeit
                        txtPumpzeit.Focus()
                    Case 3 'COM-Port
                        lstCOM.Focus()

                    Case 4 'Nullpos
                        txtNullpos.Focus()

                    Case 5 'von Probe
                        txtVonProbe.Focus()
                    Case 6 'bis Probe
                        txtBisProbe.Focus()
                    Case 7 'Wellenlänge
                        lstWellenlänge.Focus()
                    Case 8 'Küvette
                        lstKuevette.Focus()
                    Case 9 'Methode
                        lstMethode.Focus()
                End Select

                If FieldResult <> -99 Then
                    MyParent.HaltMeasurement(True)
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If

                ' An empty sample list is first refilled from the parent's batch list.
                If SampleList.Rows.Count < 1 Then
                    SampleDataset = MyParent.Batch_List
                    SampleList = SampleDataset.Tables(0)
                End If

                ' If the list is still empty, Yes opens the batch-list editor and returns, so OK
                ' must be pressed again, and Cancel returns. No continues without samples, but
                ' only when IsSave is False.
                If SampleList.Rows.Count < 1 Then
                    Dim Frage As String = MyParent._lang.GetLangVal("frmProbenwechsler", "NoSampleList")
                    Dim FrageAuswertung As Integer = MessageBox.Show(Frage, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    If FrageAuswertung = DialogResult.Yes Then
                        MyParent.mnBatchList_Click(sender, e)
                        Exit Sub
                    ElseIf FrageAuswertung = DialogResult.Cancel Then
                        System.Media.SystemSounds.Hand.Play()
                        Exit Sub
                    ElseIf FrageAuswertung = DialogResult.No Then
                        If MyParent._Software.IsSave Then
                            System.Media.SystemSounds.Hand.Play()
                            Exit Sub
                        End If
                    Else
                        System.Media.SystemSounds.Hand.Play()
                        Exit Sub
                    End If
                End If


                ' CheckSampleList runs only when there are rows, so the "No" path above reaches
                ' the measurement with an empty list.
                If SampleList.Rows.Count > 0 Then
                    If Not CheckSampleList() Then
                        System.Media.SystemSounds.Hand.Play()
                        Exit Sub
                    End If
                End If

                ' Disconnect is blocked while measuring. TrennenWarAktiv records that it was enabled so
                ' it can be restored afterwards.
                If MyParent.btnTrennen.Enabled Then
                    TrennenWarAktiv = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                ' txtDezimalen was already forced into 0..3 at the start, so Dezimalen stays in
                ' that range.
                Dezimalen = Val(txtDezimalen.Text.Trim)

                lblResult.Text = String.Empty
                lblExt.Text = String.Empty
                lblEinheit.Text = String.Empty
                Me.DisableButtons()

                ' If the block above already disabled btnTrennen, this check is False and
                ' TrennenWarAktiv keeps its earlier value.
                If MyParent.btnTrennen.Enabled Then
                    TrennenWarAktiv = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                ' Every Exit Sub above happens before the disconnect controls and buttons are
                ' disabled, so the restore code after the Try block never misses a lock it needs
                ' to undo.
                cmdOK.Enabled = False

                'Standard-Methode:
                If chkLoadStandardMethods.Checked Then
                    ' Each mode is tested separately, but the checkbox handlers keep only one
                    ' checked, so normally a single measure routine runs.
                    Measure()
                End If

                'Farbe
                If chkLoadColorMethods.Checked Then
                    ' The colour form is driven in code. Its favourite list is indexed with
                    ' lstMethode's index, so the two lists must be in the same order, and DoEvents
                    ' lets that form process its messages before and after its OK handler runs.
                    OpenFormFarbe()
                    FarbenFenster.lstFavoriten.SelectedIndex = lstMethode.SelectedIndex
                    FarbenFenster.chkNeu1.Checked = True
                    Application.DoEvents()
                    FarbenFenster.cmdOK_Click(sender, e)
                    Application.DoEvents()
                    MeasureColor()
                End If

                If chkLoadMultiWLMethods.Checked Then
                    ' Multi-wavelength mode drives frmMultiWL the same way, though no favourite is
                    ' selected.
                    OpenFormMultiWL()
                    Application.DoEvents()
                    MultiWLFenster.cmdOK_Click(sender, e)
                    Application.DoEvents()
                    MeasureMultiWL()
                End If

                If chkLoadScanMethods.Checked Then
                    MeasureScan()
                End If

            End If

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try

        ' This runs after a normal finish or a caught exception. The disconnect controls are
        ' re-enabled only if this handler disabled them.
        If TrennenWarAktiv Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
        EnableButtons()
    End Sub

    Private Sub cmdExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExcel.Click, Button21.Click
        Try
            ' A DataTable can belong to only one DataSet, so a table without one gets a new
            ' DataSet using the CI locale, and a table that has one is saved through its existing
            ' DataSet. The Using block disposes that DataSet after saving.
            ExTable.TableName = "AS_53"
            If ExTable.DataSet Is Nothing Then
                Using NewDataset As New DataSet
                    NewDataset.Locale = CI
                    NewDataset.Tables.Add(ExTable)
                    ' The second argument, True here and False in the OpenOffice handler, is the
                    ' only difference between the two export paths.
                    MyParent.SaveOfficeTable(NewDataset, True, MyParent.Export_Data_Path, True)
                End Using
            Else
                Using NewDataset As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(NewDataset, True, MyParent.Export_Data_Path, True)
                End Using
            End If

        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try
    End Sub

    Private Sub cmdOpenOffice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenOffice.Click, Button20.Click
        Try
            ExTable.TableName = "AS_53"
            If ExTable.DataSet Is Nothing Then
                Using NewDataset As New DataSet
                    NewDataset.Locale = CI
                    NewDataset.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(NewDataset, False, MyParent.Export_Data_Path, True)
                End Using
            Else
                Using NewDataset As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(NewDataset, False, MyParent.Export_Data_Path, True)
                End Using
            End If

        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

    Private Sub cmdText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdText.Click, Button18.Click
        Try
            ' The semicolon text is rebuilt on every click; if it is empty or ExTable has no rows,
            ' the handler beeps and does nothing.
            MakeSemikolonFile()
            If SemikolonFile.Length = 0 Or ExTable.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Dim strTitle As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII")
            Dim strFilter As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT")
            Dim strExt As String = "*.txt"
            Dim PathResult As GARRAVIO.frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(strTitle, strFilter, strExt, MyParent.Export_Data_Path, "", 0, False)
            If PathResult.Result = DialogResult.OK Then
                If PathResult.Path = String.Empty Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
                ' The file is written in the windows-1252 code page with FileMode.Create, which
                ' overwrites an existing file. The writer's last path and file name then become
                ' the next default export location.
                MyParent._Writer.SaveText(SemikolonFile.ToString, PathResult.Path, FileMode.Create, Encoding.GetEncoding("windows-1252"))
                MyParent.Export_Data_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path
            End If

        Catch ex As Exception
            WriteError("Sub cmdText_Click", ex)
        End Try
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click, Button22.Click
        Try
            ' Clipboard.SetText throws on an empty string, and the length check above it prevents
            ' that case.
            MakeProtocol()
            If Protocol.Length = 0 Or ExTable.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Clipboard.SetText(Protocol.ToString)
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click, Button19.Click
        Try
            MakeProtocol()
            If Protocol.Length = 0 Or ExTable.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Only Ctrl on its own counts: Ctrl plus Shift gives exactly Keys.Control no longer,
            ' so the False variant is printed.
            If Control.ModifierKeys = Keys.Control Then
                MyParent.Print_Protocol(Protocol.ToString, Me.Text, True)
            Else
                MyParent.Print_Protocol(Protocol.ToString, Me.Text, False)
            End If
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub

    Private Sub cmdSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuchen.Click, Button17.Click
        Try
            ' The form is repainted so the hidden button and the wait cursor show before the port
            ' list is filled and the search blocks.
            cmdSuchen.Visible = False
            Application.UseWaitCursor = True
            Me.Refresh()

            lblStatus.Text = String.Empty
            FillPortList()

            FindAutosampler()
        Catch ex As Exception
            WriteError("Sub cmdSuchen_Click", ex)
        End Try
        ' The wait cursor is cleared after the Try block, so it also comes back after a caught
        ' exception.
        Application.UseWaitCursor = False
    End Sub

    Private Sub cmdStandard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStandard.Click
        ' Fills in default pump and immersion times.
        txtPumpzeit.Text = "35"
        txtEintauchen.Text = "60"
    End Sub

    ''' <summary>
    ''' IsFlushButton True means the next click starts flushing. Starting moves to the left or right
    ''' vessel and lowers to the immersion value divided by 0.125, so 60 sends 480; then the pump is
    ''' switched on. Stopping turns the pump off first and then sends 0.
    ''' </summary>
    Private Sub cmdSpülen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpülen.Click, Button16.Click
        Try

            If IsFlushButton Then
                IsFlushButton = False
                If rbtLinks.Checked Then
                    Send_GeheSpülgefäß_Links()
                Else
                    Send_GeheSpülgefäß_Rechts()
                End If
                Send_Tauchen(Val(txtEintauchen.Text.Trim) / 0.125)
                Send_SchlauchpumpeEin()
                cmdSpülen.Image = My.Resources.stopflush
            Else
                IsFlushButton = True
                Send_SchlauchpumpeAus()
                Send_Tauchen(0)
                cmdSpülen.Image = My.Resources.flush
            End If

        Catch ex As Exception
            WriteError("Sub cmdSpülen_Click", ex)
        End Try
    End Sub

    Private Sub cmdHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHome.Click, Button15.Click
        ' Moves to the right vessel and sends an immersion value of 0, the same value the
        ' flush-stop path uses.
        Send_GeheSpülgefäß_Rechts()
        Send_Tauchen(0)
    End Sub

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click, Button14.Click
        Try
            ' Closing is refused with a beep while a pause is active or a measurement is running.
            If MyParent._Software.PauseType > 0 Then
                System.Media.SystemSounds.Exclamation.Play()
            Else
                If MessungLäuft Then
                    System.Media.SystemSounds.Exclamation.Play()
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdBeenden_Click", ex)
        End Try
    End Sub

    Private Sub lstCOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCOM.SelectedIndexChanged
        Try
            ' Selections made by the search itself (AutoFind) or while the form is set up are
            ' not connections the user asked for.
            If Not IsActivated Or AutoFind Then Exit Sub
            ' Reselecting the port that is already connected does nothing, so no needless
            ' reconnect happens.
            If lstCOM.SelectedIndex < 0 Then Exit Sub
            If IsConnected AndAlso COM1 IsNot Nothing AndAlso COM1.PortName = lstCOM.Text Then Exit Sub

            Application.UseWaitCursor = True
            lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "SucheAutosampler")
            lblStatus.Refresh()
            ConnectAutosampler(lstCOM.Text)
            ShowConnection()
        Catch ex As Exception
            WriteError("Sub lstCOM_SelectedIndexChanged", ex)
        End Try
        ' Like cmdSuchen_Click, this clears the wait cursor after the Try block so it also resets
        ' after a caught exception.
        Application.UseWaitCursor = False
    End Sub

    Private Sub lstMethode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMethode.SelectedIndexChanged
        Try
            ' Also runs while LoadSettings restores the saved method, so LeftMethod and the factors
            ' match the shown method before any run.
            Dim i As Integer = lstMethode.SelectedIndex
            ' The list index is used directly as a row index into dtStandards or dtMultiWL, so the
            ' list must be filled in the same row order.
            If i < 0 Then Exit Sub

            If chkLoadStandardMethods.Checked Then
                drStandards = dtStandards.Rows(i)
                ' SetLeftMethod fills LeftMethod from the row; every field below is then copied
                ' from it into the controls.
                SetLeftMethod(drStandards)
                lstWellenlänge.Text = LeftMethod.Wavelength1
                lstEinheit.Text = LeftMethod.Unit
                SetKuevette(LeftMethod.Cuvette)
                txtF0.Text = LeftMethod.F0
                txtF1.Text = LeftMethod.F1
                txtF2.Text = LeftMethod.F2
                txtF3.Text = LeftMethod.F3
                txtF4.Text = LeftMethod.F4
                txtDezimalen.Text = LeftMethod.Decimals
                ' SaveResult marks results outside Unten..Oben with "<" or ">".
                Unten = Val(LeftMethod.Range1)
                Oben = Val(LeftMethod.Range2)

            ElseIf chkLoadMultiWLMethods.Checked Then
                ' The wavelengths are measured by frmMultiWL; cuvette and decimals are shown here.
                drMultiWL = dtMultiWL.Rows(i)
                SetKuevette(drMultiWL("CUVETTE").ToString)
                txtDezimalen.Text = drMultiWL("DECIMALS").ToString

            ElseIf chkLoadScanMethods.Checked Then
                drStandards = dtStandards.Rows(i)
                ' Example: WAVELENGTH_1 = 300 and WAVELENGTH_2 = 700 give 300 in lstWL2 and 700 in
                ' lstWellenlänge, whatever order the row stores them in.
                Dim WL1 As Integer = CInt(Val(drStandards("WAVELENGTH_1").ToString))
                Dim WL2 As Integer = CInt(Val(drStandards("WAVELENGTH_2").ToString))
                ' lstWL2 takes the lower and lstWellenlänge the upper end, as cmdOK_Click checks.
                lstWL2.Text = Math.Min(WL1, WL2).ToString(CI)
                lstWellenlänge.Text = Math.Max(WL1, WL2).ToString(CI)
                SetKuevette(drStandards("CUVETTE").ToString)
            End If
            ' A colour favourite brings its own settings into frmFarbe; nothing is taken over here.

        Catch ex As Exception
            WriteError("Sub lstMethode_SelectedIndexChanged", ex)
        End Try
    End Sub
End Class
