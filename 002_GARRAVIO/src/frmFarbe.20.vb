' Runs the button actions of a colour-measurement form. It starts a measurement after a chain of
' checks, copies or prints the text report, creates, saves and soft-deletes colour reference rows,
' opens spectrum and delta-analysis child windows, and saves or reloads scan spectra from files.
' The handlers share form-level state: IsCalculated, TestIsMeasured, the Messung array with its
' Counter, the two Reports buffers, rowRef with the reference table and view, and the spectrum
' arrays Trans2 and fTrans2. A measurement or a loaded scan grows Messung to Counter, fills that
' slot and only then increments Counter. Most handlers catch exceptions and pass them to
' WriteError with their own name.
Imports GARRAVIO.frmUVIS

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one measurement after a series of checks. Each failed check returns early, before the
    ''' disconnect controls are touched. UnlockMeasure records whether this call disabled those
    ''' controls, so the code after the Try block re-enables only what it disabled, even when an
    ''' exception was logged.
    ''' </summary>
    Friend Sub cmdOK_Click(sender As Object, e As System.EventArgs) Handles cmdOK.Click
        Dim UnlockMeasure As Boolean = False
        Try
            ' Colour method index 6 needs a cell material. Without one, the list and its label are
            ' marked red and bold, and no measurement starts.
            If lstFarbmessung.SelectedIndex = 6 And lstCellMaterial.SelectedIndex = -1 Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent.SetControlRed(lstCellMaterial, String.Empty)
                lblKüvettenmaterial.ForeColor = System.Drawing.Color.Red
                lblKüvettenmaterial.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                Exit Sub
            End If
            ' A sample list with rows that is neither ticked nor active triggers a question. Yes
            ' only ticks chkUseList, and either answer lets the measurement continue.
            If ListTable.Rows.Count > 0 And chkUseList.Checked = False And ListIsActive = False Then
                System.Media.SystemSounds.Question.Play()
                Dim Warning_04 As String = MyParent._lang.GetLangVal("frmFarbe", "ProbenListeVorhanden")
                Dim result = MessageBox.Show(Warning_04, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.Yes Then
                    chkUseList.Checked = True
                End If
            End If
            ' With cuvette identification ticked, FirstCuvette must already hold a value. An empty
            ' value stops here with a hint box.
            If chkKuevettenkennung.Checked = True And FirstCuvette = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Dim Warning_06 As String = MyParent._lang.GetLangVal("frmFarbe", "KuevetteWaehlen")
                MessageBox.Show(Warning_06, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Label2 visibility simply follows the software's IsSave flag.
            If MyParent._Software.IsSave = True Then
                Label2.Visible = True
            Else
                Label2.Visible = False
            End If
            ' CheckConnection is called like an event handler, with dummy arguments. A False
            ' result calls HaltMeasurement(True) and aborts.
            If MyParent.CheckConnection(New Object, New System.EventArgs) = False Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            ' An incompatible device only shows a warning; the measurement still proceeds.
            If MyParent._Geraet.IsIncompatible = True Then
                MyParent.ShowWarnMessage()
            End If
            ' Val reads the leading number of the returned text, so "380 nm" gives 380. Text with
            ' no leading number gives 0, which never triggers the check below.
            Dim UVGrenze As Integer = CInt(Val(MyParent._Com1.GetUVBorder()))
            Dim indx As Integer = lstIntegration.SelectedIndex
            ' Integration index 0, or 5 through 12, combined with a UV border above 360 asks the
            ' user first, and No aborts. For example, index 7 with border 380 prompts, while index
            ' 3 with the same border does not.
            If (indx = 0 Or (indx > 4 And indx < 13)) And UVGrenze > 360 Then
                Dim Warning_07 As String = MyParent._lang.GetLangVal("frmFarbe", "UVLampe")
                Dim result = MessageBox.Show(Warning_07, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If result = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            ' A pending list run with no Opener is handed to RunSampleList instead of a single
            ' measurement. RunList is cleared before that call.
            If RunList = True And Opener Is Nothing Then
                RunList = False
                RunSampleList()
                Exit Sub
            End If
            ' Method index 20 requires ICUMSA text of at least 6 characters containing ";" or "/".
            ' "420;1.0" passes, while "420 1.0" is marked red and stops the measurement.
            If lstFarbmessung.SelectedIndex = 20 Then
                If txtICUMSA.Text.Length < 6 Then
                    MyParent.SetControlRed(txtICUMSA, String.Empty, True)
                    Exit Sub
                Else
                    If txtICUMSA.Text.IndexOf(";", StringComparison.Ordinal) = -1 And txtICUMSA.Text.IndexOf("/", StringComparison.Ordinal) = -1 Then
                        MyParent.SetControlRed(txtICUMSA, String.Empty, True)
                        Exit Sub
                    End If
                End If
            End If
            ' The disconnect button and its menu item are locked for the duration of the scan.
            If MyParent.btnTrennen.Enabled = True Then
                UnlockMeasure = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If
            ' Per-measurement state is reset before StartMeasurement. MessungLaeuft is True only
            ' while MeasureScan runs, and HaltMeasurement(False) ends measurement mode afterwards.
            lblErgebnis2.Text = String.Empty
            Abbrechen = False
            Truebung = 0
            MyParent.StartMeasurement()
            TestIsMeasured = False
            MessungLaeuft = True
            ExportRowIsSet = False
            MeasureScan()
            MessungLaeuft = False
            IsSaved = False
            MyParent.HaltMeasurement(False)
            ' ReDim Preserve makes Counter the new upper bound and keeps earlier entries.
            ' FillMeasurement fills that last slot before Counter moves on: with Counter 0,
            ' Messung gets one element at index 0 and Counter becomes 1.
            ReDim Preserve Messung(Counter)
            FillMeasurement()
            Counter = Counter + 1
            ' Export buttons and scan saving are enabled only if MeasureScan set TestIsMeasured.
            If TestIsMeasured = True Then
                MyParent.CheckOfficeButton(cmdExcel, True)
                MyParent.CheckOfficeButton(cmdOpenOffice, False)
                cmdSaveScan.Enabled = True
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
        ' This sits outside the Try block, so the controls come back even after an exception.
        If UnlockMeasure = True Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies one of two report buffers: Reports(0) when chkPresentReport is ticked, Reports(1)
    ''' otherwise. A missing sample name or an uncalculated result only beeps, and an empty buffer
    ''' copies nothing.
    ''' </summary>
    Private Sub cmdCopy_Click(sender As Object, e As System.EventArgs) Handles cmdCopy.Click
        Try
            If txtProbe.Text = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            If IsCalculated = False Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Dim GUID As String = String.Empty
            ' When the printer settings use GUIDs, a document-ID line from WriteGUID, keyed by a
            ' context tag and the sample name, is appended to the copied text.
            If MyParent._Printer.UseGUID Then
                GUID = vbNewLine + "Document ID : " + MyParent.WriteGUID("ColourMeasurementToClipboard", txtProbe.Text)
            End If
            If chkPresentReport.Checked = True Then
                If Reports(0).Length > 0 Then
                    Clipboard.SetText(Reports(0).ToString + GUID)
                End If
            Else
                If Reports(1).Length > 0 Then
                    Clipboard.SetText(Reports(1).ToString + GUID)
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the same buffer choice as cmdCopy_Click. Holding Ctrl passes True as Print_Protocol's
    ''' third argument. The two emptiness checks run outside the Try block.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As System.EventArgs) Handles cmdPrint.Click
        If txtProbe.Text = String.Empty Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        If txtReport.Text.Trim = String.Empty Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Try
            If chkPresentReport.Checked = True Then
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(Reports(0).ToString, Me.Text, True)
                Else
                    MyParent.Print_Protocol(Reports(0).ToString, Me.Text, False)
                End If
            Else
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(Reports(1).ToString, Me.Text, True)
                Else
                    MyParent.Print_Protocol(Reports(1).ToString, Me.Text, False)
                End If
            End If

            ' Reached only if Print_Protocol returned without an exception. A later cmdOK_Click
            ' sets IsSaved back to False.
            IsSaved = True
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub
    Private Sub cmdAbbrechen_Click(sender As Object, e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the visible report text is cleared. cmdPrint_Click then refuses, because it checks
    ''' txtReport, while cmdCopy_Click still copies from the Reports buffers.
    ''' </summary>
    Private Sub cmdLöschen_Click(sender As Object, e As System.EventArgs) Handles cmdLöschen.Click

        txtReport.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Opens frmFarbstandard to create a new reference. The window gets both parents, the existing
    ''' names and a fresh row from dsRef's first table; NewRow does not add that row to the table.
    ''' </summary>
    Private Sub cmdCreateRef_Click(sender As Object, e As System.EventArgs) Handles cmdCreateRef.Click
        Try
            StandardFenster = New frmFarbstandard
            StandardFenster.SetMyParent = MyParent
            StandardFenster.SetMyParent2 = Me
            StandardFenster.MdiParent = MyParent
            StandardFenster.StartPosition = FormStartPosition.Manual
            StandardFenster.Ref_Names = RefNames
            ' The current reference selection is cleared before the editor opens.
            RefIsSelected = False
            lstRef.SelectedIndex = -1
            lstRef.Text = String.Empty
            StandardFenster.Is_New_Ref = True
            StandardFenster.Ref_Data_Row = dsRef.Tables(0).NewRow
            StandardFenster.Show()
            StandardFenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub cmdCreateRef_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl-click opens the reference editor instead of saving. The selected row is passed only
    ''' when a reference is selected; otherwise Is_New_Ref and Ref_Data_Row keep their defaults.
    ''' </summary>
    Private Sub cmdSaveRef_Click(sender As Object, e As System.EventArgs) Handles cmdSaveRef.Click
        Try
            If Control.ModifierKeys = Keys.Control Then
                StandardFenster = New frmFarbstandard
                StandardFenster.MdiParent = MyParent
                StandardFenster.StartPosition = FormStartPosition.Manual
                StandardFenster.Ref_Names = RefNames
                If RefIsSelected = True AndAlso lstRef.SelectedIndex > -1 Then
                    StandardFenster.Is_New_Ref = False
                    StandardFenster.Ref_Data_Row = rowRef
                End If
                StandardFenster.Show()
                StandardFenster.BringToFront()
                Exit Sub
            End If
            ' boolSaveRefEnabled gates saving. A successful save clears it again at the end of
            ' this method.
            If boolSaveRefEnabled = False Then
                System.Media.SystemSounds.Exclamation.Play()
                Exit Sub
            End If
            ' Fillack runs whenever the name does not already contain "ack=".
            If txtRefName.Text.IndexOf("ack=", StringComparison.Ordinal) < 0 Then Fillack()
            ' Names over 100 trimmed characters are cut to their first 100 and the save stops, so
            ' a second click is needed. For example, a 120-character name keeps 100.
            If txtRefName.Text.Trim.Length > 100 Then
                txtRefName.Text = txtRefName.Text.Trim.Substring(0, 100)
                System.Media.SystemSounds.Hand.Play()
                txtRefName.Focus()
                Exit Sub
            End If
            ' An empty name, or an LStern value of -999 at KuevettenIndex, blocks the save.
            If txtRefName.Text.Trim = String.Empty Or LStern(0)(KuevettenIndex) = -999 Then
                System.Media.SystemSounds.Hand.Play()
                txtRefName.Focus()
                Exit Sub
            End If
            ' The placeholder text written on a duplicate is itself refused, so the user must type
            ' a new name.
            If txtRefName.Text.Trim = "Name exists!!!" Then
                System.Media.SystemSounds.Hand.Play()
                txtRefName.Focus()
                Exit Sub
            End If
            ' A duplicate name is replaced by the placeholder that the previous check rejects.
            If IsRefNameDouble(txtRefName.Text) Then
                System.Media.SystemSounds.Hand.Play()
                txtRefName.Text = "Name exists!!!"
                txtRefName.Focus()
                Exit Sub
            End If
            ' The row takes slot 0 of each result array. Per-cuvette arrays are further indexed by
            ' KuevettenIndex, and the three-component arrays contribute components 0, 1 and 2.
            ' Column names come from RefFieldNames by position, so that array's order must match
            ' these assignments.
            rowRef = dtRef.NewRow
            rowRef(RefFieldNames(0)) = txtRefName.Text
            rowRef(RefFieldNames(1)) = LStern(0)(KuevettenIndex)
            rowRef(RefFieldNames(2)) = aStern(0)(KuevettenIndex)
            rowRef(RefFieldNames(3)) = bStern(0)(KuevettenIndex)
            rowRef(RefFieldNames(4)) = cStern(0)
            rowRef(RefFieldNames(5)) = Hab(0)
            rowRef(RefFieldNames(6)) = FF(0)(0)(KuevettenIndex)
            rowRef(RefFieldNames(7)) = FF(1)(0)(KuevettenIndex)
            rowRef(RefFieldNames(8)) = FF(2)(0)(KuevettenIndex)
            rowRef(RefFieldNames(9)) = ustern(0)
            rowRef(RefFieldNames(Trubgrenze)) = vstern(0)
            rowRef(RefFieldNames(11)) = Suv(0)
            rowRef(RefFieldNames(12)) = cuv(0)
            rowRef(RefFieldNames(13)) = huv(0)
            rowRef(RefFieldNames(14)) = HunterL(0)
            rowRef(RefFieldNames(15)) = Huntera(0)
            rowRef(RefFieldNames(16)) = Hunterb(0)
            rowRef(RefFieldNames(17)) = HunterC(0)
            rowRef(RefFieldNames(18)) = HunterH(0)
            rowRef(RefFieldNames(19)) = FFFL(0)(0)(KuevettenIndex)
            rowRef(RefFieldNames(20)) = FFFL(1)(0)(KuevettenIndex)
            rowRef(RefFieldNames(21)) = FFFL(2)(0)(KuevettenIndex)
            rowRef(RefFieldNames(22)) = L99(0)
            rowRef(RefFieldNames(23)) = a99(0)
            rowRef(RefFieldNames(24)) = b99(0)
            rowRef(RefFieldNames(25)) = FFA(0)(0)(KuevettenIndex)
            rowRef(RefFieldNames(26)) = FFA(1)(0)(KuevettenIndex)
            rowRef(RefFieldNames(27)) = FFA(2)(0)(KuevettenIndex)
            rowRef(RefFieldNames(28)) = FFDev(0)(0)(KuevettenIndex)
            rowRef(RefFieldNames(29)) = FFDev(1)(0)(KuevettenIndex)
            rowRef(RefFieldNames(30)) = FFDev(2)(0)(KuevettenIndex)
            rowRef(RefFieldNames(31)) = fL(0)(KuevettenIndex)
            rowRef(RefFieldNames(32)) = fa(0)(KuevettenIndex)
            rowRef(RefFieldNames(33)) = fb(0)(KuevettenIndex)
            rowRef(RefFieldNames(34)) = fc(0)
            rowRef(RefFieldNames(35)) = fHab(0)
            rowRef(RefFieldNames(36)) = fFF(0)(0)(KuevettenIndex)
            rowRef(RefFieldNames(37)) = fFF(1)(0)(KuevettenIndex)
            rowRef(RefFieldNames(38)) = fFF(2)(0)(KuevettenIndex)
            rowRef(RefFieldNames(39)) = fHL(0)
            rowRef(RefFieldNames(40)) = fHa(0)
            rowRef(RefFieldNames(41)) = fHb(0)
            rowRef(RefFieldNames(42)) = fustern(0)
            rowRef(RefFieldNames(43)) = fvstern(0)
            rowRef(RefFieldNames(44)) = fSuv(0)
            rowRef(RefFieldNames(45)) = fcuv(0)
            rowRef(RefFieldNames(46)) = fhuv(0)
            ' Stores the table's row count before this row is added: with 5 existing rows it
            ' stores 5.
            rowRef(RefFieldNames(47)) = dtRef.Rows.Count
            rowRef(RefFieldNames(48)) = lstIntegration.SelectedIndex
            Dim Geraete_Index As Integer = 0
            ' Stores 1 when the 10-degree observer radio is checked, otherwise 0.
            If rbt10Grad.Checked = True Then Geraete_Index = 1
            rowRef(RefFieldNames(49)) = Geraete_Index
            rowRef(RefFieldNames(50)) = lstLicht.SelectedIndex
            ' CInt throws if FirstCuvette is not numeric. The Catch block then logs it and nothing
            ' is saved.
            rowRef(RefFieldNames(51)) = CInt(FirstCuvette)
            ' Field 52 maps method index 1 to 1, index 4 to 2 and every other index to 0.
            Geraete_Index = 0
            If lstFarbmessung.SelectedIndex = 1 Then Geraete_Index = 1
            If lstFarbmessung.SelectedIndex = 4 Then Geraete_Index = 2
            rowRef(RefFieldNames(52)) = Geraete_Index
            rowRef(RefFieldNames(53)) = lstDE.SelectedIndex
            rowRef(RefFieldNames(54)) = MyParent.Get_Date_String
            rowRef(RefFieldNames(55)) = MyParent._MN_User.User_Name
            rowRef(RefFieldNames(56)) = " "
            rowRef(RefFieldNames(57)) = " "
            rowRef(RefFieldNames(58)) = False
            ' After SaveRefRow, the name is cleared and both saving and the name box are disabled
            ' until re-enabled elsewhere.
            SaveRefRow(rowRef, txtRefName.Text, True)
            txtRefName.Text = String.Empty
            boolSaveRefEnabled = False
            txtRefName.Enabled = False

        Catch ex As Exception
            WriteError("Sub cmdSaveRef_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl-click by an authenticated administrator runs UndeleteRefs instead. Otherwise deletion
    ''' is soft: the row is flagged DELETED with user and date, and the list is rebuilt.
    ''' </summary>
    Private Sub cmdDeleteRef_Click(sender As Object, e As System.EventArgs) Handles cmdDeleteRef.Click
        Try
            If Control.ModifierKeys = Keys.Control And MyParent._MN_User.Is_Administrator = True And MyParent._MN_User.Is_Authenticated = True Then
                UndeleteRefs()
                Exit Sub
            End If
            Dim DeleteName As String = lstRef.Items(lstRef.SelectedIndex).ToString
            ' The "NULL" entry cannot be deleted; the handler only beeps and refocuses the list.
            If Not DeleteName = "NULL" Then
                Dim Warning_02 As String = MyParent._lang.GetLangVal("frmStatistik", "Daten Loeschen")
                Dim result = MessageBox.Show(Warning_02, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand)
                If result = System.Windows.Forms.DialogResult.No Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
                ' The list text is read before FillRefList rebuilds the list, so the log line can
                ' still name it.
                Dim RefText As String = lstRef.Text
                ' GetRowIndex turns the name into a position within dvRef, and the row is taken
                ' through that view.
                rowRef = dvRef(GetRowIndex(DeleteName)).Row
                rowRef("DELETED") = True
                rowRef("DELETED_BY") = MyParent._MN_User.User_Name
                rowRef("DELETED_ON") = MyParent.Get_Date_String
                FillRefList()
                RefIsSelected = False
                lstRef.Text = String.Empty
                lblSelRef.Text = String.Empty
                ' Assigning Save_Message hands the deletion text to the writer.
                MyParent._Writer.Save_Message = "   --- color reference " & RefText & " deleted by user " & MyParent._MN_User.User_Name
                Exit Sub
            Else
                System.Media.SystemSounds.Hand.Play()
                lstRef.Focus()
            End If
        Catch ex As Exception
            WriteError("Sub cmdDeleteRef_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Calls PrepareCieLab first if nothing is calculated, and its result is not checked. Ctrl
    ''' opens the delta-analysis window, otherwise the spectrum window. Each reuses an undisposed
    ''' instance when CheckOpenWindow returns above -99, and drops a disposed one before creating a
    ''' new window.
    ''' </summary>
    Private Sub cmdSpektrum_Click(sender As Object, e As System.EventArgs) Handles cmdSpektrum.Click
        Try
            If IsCalculated = False Then
                PrepareCieLab()
            End If
            If Control.ModifierKeys = Keys.Control Then
                If MyParent.CheckOpenWindow("frmDeltaanalyse") > -99 Then
                    If MyParent._Delta_Fenster IsNot Nothing Then
                        If MyParent._Delta_Fenster.IsDisposed = False Then
                            MyParent._Delta_Fenster.Show()
                            MyParent._Delta_Fenster.BringToFront()
                            Application.UseWaitCursor = False
                            Exit Sub
                        Else
                            MyParent._Delta_Fenster = Nothing
                        End If
                    End If
                End If
                MyParent._Delta_Fenster = New frmDeltaanalyse
                MyParent._Delta_Fenster.SetMyParent = MyParent
                MyParent._Delta_Fenster.MdiParent = MyParent
                MyParent._Delta_Fenster.Opener = Me
                MyParent._Delta_Fenster.Measured_Data_Table = DETable
                ' The two-element array carries only Xn and Zn, at indexes 0 and 1.
                Dim XYZ(1) As Double
                XYZ(0) = Xn
                XYZ(1) = Zn
                MyParent._Delta_Fenster.Get_XYZn = XYZ
                ' Reference values are passed only when a reference is selected.
                If RefIsSelected Then
                    Dim aktIndex As Integer = GetRowIndex(lstRef.Items(lstRef.SelectedIndex).ToString)
                    Dim lRow As DataRow = dvRef(aktIndex).Row
                    MyParent._Delta_Fenster.Ref_Values = lRow
                End If
                MyParent._Delta_Fenster.StartPosition = FormStartPosition.Manual
                MyParent._Delta_Fenster.Location = New Drawing.Point(0, 0)
                MyParent._Delta_Fenster.Show()
                Exit Sub
            End If
            If MyParent.CheckOpenWindow("frmFarbspektrum") > -99 Then
                If SpektrumFenster IsNot Nothing Then
                    If SpektrumFenster.IsDisposed = False Then
                        SpektrumFenster.Show()
                        SpektrumFenster.BringToFront()
                        Application.UseWaitCursor = False
                        Exit Sub
                    Else
                        SpektrumFenster = Nothing
                    End If
                End If
            End If
            SpektrumFenster = New frmFarbspektrum
            SpektrumFenster.SetMyParent = MyParent
            SpektrumFenster.MdiParent = MyParent
            SpektrumFenster.Opener = Me
            SpektrumFenster.Light_Source = lstLicht.SelectedIndex
            SpektrumFenster.Sample_Name = txtProbe.Text
            ' Uses the same observer encoding as field 49 of a saved reference: 1 for 10 degrees,
            ' 0 otherwise.
            If rbt10Grad.Checked Then SpektrumFenster.Observer = 1 Else SpektrumFenster.Observer = 0
            ' When KuevettenIndex is -1, Kuevette keeps the window's default.
            If KuevettenIndex > -1 Then SpektrumFenster.Kuevette = KuevettenIndex
            SpektrumFenster.Spektrum = Trans2
            SpektrumFenster.StartPosition = FormStartPosition.Manual
            SpektrumFenster.Location = New Drawing.Point(0, 0)
            SpektrumFenster.Show()
        Catch ex As Exception
            WriteError("Sub cmdSpektrum_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Forwards to the online window's handler only when results are calculated and that window
    ''' exists, is not disposed and has its button enabled. Any failed check returns silently.
    ''' </summary>
    Private Sub cmdLIS_Click(sender As Object, e As System.EventArgs) Handles cmdLIS.Click
        Try
            If IsCalculated = False Then Exit Sub
            If OnlineFenster Is Nothing Then Exit Sub
            If OnlineFenster.IsDisposed = True Then Exit Sub
            If OnlineFenster.cmdLIS.Enabled = False Then Exit Sub
            OnlineFenster.cmdLIS_Click(sender, e)
        Catch ex As Exception
            WriteError("Sub cmdLIS_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the color_measurements folder under the startup path if needed. It proposes "color_"
    ''' plus the trimmed sample name with spaces turned to underscores, so "Batch 7" becomes
    ''' "color_Batch_7". Trans2 and fTrans2 are then written by a clsColorMeasurement that the Using
    ''' block disposes.
    ''' </summary>
    Private Sub cmdSaveScan_Click(sender As Object, e As System.EventArgs) Handles cmdSaveScan.Click
        Try
            Dim IniPath As String = Application.StartupPath + "\color_measurements"
            If Not System.IO.Directory.Exists(IniPath) Then
                Dim DirInfo As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(IniPath)
            End If
            Dim caption As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Save")
            Dim filt As String = "Contoso UV/VIS (*.nc)|*.nc|(*.cdf)|*.cdf"
            Dim ext As String = "*.nc"
            Dim FilterIdx As Integer = 1
            Dim aName As String = "color_" + txtProbe.Text.Trim
            aName = aName.Replace(" ", "_")
            Dim Res_Path As OpenPathResult = MyParent._Writer.GetSavePath(caption, filt, ext, IniPath, aName, FilterIdx, False)
            If Res_Path.Result = System.Windows.Forms.DialogResult.OK Then
                Using ColourMeasurement As New clsColorMeasurement
                    With ColourMeasurement
                        .SetMyParent = MyParent
                        .SetMyParentWindow = Me
                        .SaveColorMeasurement(Trans2, fTrans2, Res_Path.Path)
                    End With
                End Using
            End If

        Catch ex As Exception
            WriteError("Sub cmdSaveScan_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads Trans2 and fTrans2 from a chosen file, then runs the same calculation chain as a
    ''' measurement and appends the result to Messung. If the chosen file does not exist, loading is
    ''' skipped but the calculations still run on the current arrays.
    ''' </summary>
    Private Sub cmdOpenScan_Click(sender As Object, e As System.EventArgs) Handles cmdOpenScan.Click
        Try
            Dim FDResult As Windows.Forms.DialogResult
            Dim caption As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Open")
            Dim filt As String = "Contoso UV/VIS (*.nc)|*.nc|(*.cdf)|*.cdf"
            Dim ext As String = "*.nc"
            Dim FullName As String = String.Empty
            Dim InitialDirectory As String = System.Windows.Forms.Application.StartupPath + "\color_measurements"
            Using ofdColorMeasurement As New OpenFileDialog
                ofdColorMeasurement.FileName = String.Empty
                ofdColorMeasurement.CheckPathExists = True
                ofdColorMeasurement.InitialDirectory = InitialDirectory
                ofdColorMeasurement.Title = caption
                ofdColorMeasurement.Filter = filt
                ofdColorMeasurement.FilterIndex = 0
                ofdColorMeasurement.Multiselect = False
                ofdColorMeasurement.DefaultExt = ext
                FDResult = ofdColorMeasurement.ShowDialog
                ' Cancel or Abort ends the handler with a beep.
                If FDResult = Windows.Forms.DialogResult.Abort Or FDResult = Windows.Forms.DialogResult.Cancel Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
                FullName = ofdColorMeasurement.FileName
            End Using
            If System.IO.File.Exists(FullName) Then
                Using ColourMeasurement As New clsColorMeasurement
                    With ColourMeasurement
                        .SetMyParent = MyParent
                        .SetMyParentWindow = Me
                        .OpenColorMeasurement(Trans2, fTrans2, FullName)
                    End With
                End Using
            End If
            ' A failed PrepareIntegral or PrepareCieLab stops measurement mode, unticks the sample
            ' list, logs a message and aborts.
            If PrepareIntegral() = False Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                chkUseList.Checked = False
                MyParent._Writer.Save_Message = " - clsFarbe_Tools, MeasureScan : method PrepareIntegrail FAILED!"
                Exit Sub
            Else
                Label1.Text = String.Empty
            End If
            If PrepareCieLab() = False Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                chkUseList.Checked = False
                MyParent._Writer.Save_Message = " - clsFarbe_Tools, MeasureScan : method PrepareCieLab FAILED!"
                Exit Sub
            End If
            ' List indexes 1 and 2 are swapped before reaching Farbrechner: 1 becomes 2, 2 becomes
            ' 1, and 0 or 3 stay unchanged.
            AktuellesLicht = lstLicht.SelectedIndex
            If AktuellesLicht = 1 Then
                AktuellesLicht = 2
            ElseIf AktuellesLicht = 2 Then
                AktuellesLicht = 1
            End If
            Farbrechner.Color_Type = AktuellesLicht
            Scanauswertung(0)
            ' Appends the evaluated scan exactly as cmdOK_Click does, then marks the test as
            ' measured.
            ReDim Preserve Messung(Counter)
            FillMeasurement()
            Counter = Counter + 1
            TestIsMeasured = True
        Catch ex As Exception
            WriteError("Sub cmdSaveScan_Click", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Doc 0 selects PrintDocument2, and any other value selects PrintDocument3. Ctrl shows a
    ''' preview, otherwise a print dialog; Cancel in either returns without printing. Both force
    ''' portrait and set the document name from the language table.
    ''' </summary>
    Private Sub Print_Document(ByVal Doc As Integer)
        Try
            Dim PrintDoc As Drawing.Printing.PrintDocument
            If Doc = 0 Then
                PrintDoc = PrintDocument2
            Else
                PrintDoc = PrintDocument3
            End If
            Dim aResult As System.Windows.Forms.DialogResult
            If Control.ModifierKeys = Keys.Control Then
                Using PrintPreviewDialog1 As New PrintPreviewDialog
                    With PrintPreviewDialog1
                        .Document = PrintDoc
                        .Document.DefaultPageSettings.Landscape = False
                        .Document.DocumentName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
                        aResult = PrintPreviewDialog1.ShowDialog
                        If aResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    End With
                End Using
            Else
                Using PrintDlg As New PrintDialog
                    With PrintDlg
                        .Document = PrintDoc
                        .Document.DefaultPageSettings.Landscape = False
                        .Document.DocumentName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
                        aResult = PrintDlg.ShowDialog
                        If aResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    End With
                End Using
            End If

            ' Seite is the shared page counter. It is zeroed just before Print so counting starts
            ' from the first page.
            Seite = 0
            PrintDoc.Print()
        Catch ex As Exception
            WriteError("Sub Print_Document, Doc = " + Doc.ToString(CI), ex)
        End Try
    End Sub
    Private Sub PrintDocument2_EndPrint(sender As Object, e As Drawing.Printing.PrintEventArgs) Handles PrintDocument2.EndPrint
        ' Zeroes the page counter again once PrintDocument2 finishes.
        Seite = 0
    End Sub
End Class
