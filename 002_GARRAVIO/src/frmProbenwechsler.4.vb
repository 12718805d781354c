' Runs autosampler sequences over a range of tray positions. For each position the form moves the
' sampler, dips the needle, pumps sample into the photometer cuvette and raises the needle. It
' then either has FarbenFenster evaluate a colour scan (MeasureColor2) or writes settings into the
' parent's _tData and lets the parent measure a scan (MeasureScan2). PrepareStart reads range, dip
' depth and pump time and resets NullPos and PresentRowPos, and MeasureScan then fills the zero
' cuvette before calling MeasureScan2. Both loops advance PresentRowPos once per position as the
' SampleList row index, poll the parent's Abbrechen flag after most hardware steps, and hand over
' to SetPauseMode when a pause is requested.
Imports System.Globalization

Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

#Region "Standard Measurement from Sample List"

    ''' <summary>
    ''' Loops over tray positions myStart to myEnde inclusive. z is the tray position, while
    ''' PresentRowPos picks the SampleList row and advances once per pass, so consecutive positions
    ''' take consecutive rows. Any Exit Sub inside the Try leaves without running the two lines
    ''' after End Try; those run only after the loop finishes or an exception is caught.
    ''' </summary>
    Private Sub MeasureColor2(ByVal myStart As Integer, ByVal myEnde As Integer)

        Try

            cmdPause.Enabled = True
            Dim i As Integer
            Dim x As Integer = 0
            Dim z As Integer
            Dim sZeile As String = String.Empty
            Dim ersteKuevette As String = String.Empty

            For z = myStart To myEnde

                ' Nominal value and tolerance are cleared on every pass, so a row whose column 4
                ' is zero does not carry over the previous row's standard values.
                StandardMeasurement.NominalValue = 0.0#
                StandardMeasurement.Tolerance = 0.0#

                SetPauseButton()

                ' Columns used are 1 sample name, 2 dilution factor, 4 standard flag, 5 nominal
                ' value and 6 tolerance. Past the last row the name becomes empty and the dilution
                ' factor 0. With an empty list only the name is cleared, and the dilution factor
                ' keeps its earlier value.
                If SampleList.Rows.Count > 0 Then
                    If PresentRowPos <= SampleList.Rows.Count - 1 Then
                        Probenname = SampleList.Rows(PresentRowPos).Item(1).ToString
                        ' CType to Integer throws on a value that cannot be converted, which ends
                        ' the run in the Catch block below.
                        Verdünnungsfaktor = CType(SampleList.Rows(PresentRowPos).Item(2), Integer)

                        If CType(SampleList.Rows(PresentRowPos).Item(4), Integer) <> 0 Then
                            StandardMeasurement.NominalValue = CType(SampleList.Rows(PresentRowPos).Item(5), Double)
                            StandardMeasurement.Tolerance = CType(SampleList.Rows(PresentRowPos).Item(6), Double)
                        End If
                    Else
                        Probenname = String.Empty
                        Verdünnungsfaktor = 0
                    End If
                Else
                    Probenname = String.Empty
                End If

                ' The zero position is skipped, but the progress bar and PresentRowPos still
                ' advance further down, so that position uses up one sample-list row.
                If z <> NullPos Then

                    If Probenname <> String.Empty Then
                        lblMainStatus.Text = "Pos. " & z.ToString(CI) & " / " & Probenname
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & z.ToString(CI) & " / " & Probenname
                    Else
                        lblMainStatus.Text = "Pos. " & z.ToString(CI)
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & z.ToString(CI)
                        ' With no name from the list, the status text, for example "Pos. 5",
                        ' becomes the sample name and is shown in the colour window.
                        Probenname = lblMainStatus.Text
                        FarbenFenster.txtProbe.Text = Probenname
                    End If

                    ' Each hardware helper returns False on failure; the loop then beeps and
                    ' leaves the sub at once.
                    If GeheZuPosition(z) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    ' Each call site passes its own number to MessungAbbrechen: 43 to 48 in this
                    ' loop, 49 to 57 in MeasureScan and 58 to 63 in MeasureScan2.
                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(43)
                        Exit Sub
                    End If

                    ' DoEvents lets pending window messages run between device steps, so clicks on
                    ' the form's controls can be handled before the next step starts.
                    Application.DoEvents()
                    SetPauseButton()

                    If NadelEintauchen(Tiefe) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(44)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If Probenname = String.Empty Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & z.ToString(CI)
                    Else
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & z.ToString(CI) & " / " & Probenname
                    End If

                    If Probenname = String.Empty Then Probenname = z.ToString(CI)
                    FarbenFenster.txtProbe.Text = Probenname

                    If Pumpen(Pumpzeit) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(45)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If NadelHochfahren() = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(46)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    ' When the air-indicator box is checked, the pump runs an extra Pumpen(1)
                    ' after the sample fill, instead of the full Pumpzeit.
                    If chkLuftIndikator.Checked Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                        If Pumpen(1) = False Then
                            System.Media.SystemSounds.Exclamation.Play()
                            Exit Sub
                        End If

                        If MyParent._Software.Abbrechen Then
                            MessungAbbrechen(47)
                            Exit Sub
                        End If

                        Application.DoEvents()
                        SetPauseButton()
                    End If

                    ' Only on the first position is the user asked to insert the sample cuvette.
                    ' The prompt text is passed only when chkLuft is checked; otherwise an empty
                    ' string goes in. A False result stops the run through the form's own
                    ' HaltMeasurement.
                    If z = myStart Then

                        Dim sTest As String = String.Empty
                        If chkLuft.Checked Then
                            sTest = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                        End If
                        If Not MyParent.InsertSampleCuvetteInPhotometer(sTest) Then
                            HaltMeasurement()
                            Exit Sub
                        End If

                    End If

                    Dim bCuvetteError As Boolean = False
                    ' The photometer reports the fitted cuvette as text. The replies 10, 14, 20,
                    ' 40 and 50 pass only if FarbenFenster has the matching NullIsMeasured flag
                    ' set, "0" always fails, and any other reply is not checked. Example: a reply
                    ' of "20" with NN20 False stops the run.
                    sZeile = MyParent._Com1.GetCuvette()
                    sZeile = sZeile.Trim

                    If sZeile = "10" And FarbenFenster.NullIsMeasured.NN10 = False Then bCuvetteError = True
                    If sZeile = "14" And FarbenFenster.NullIsMeasured.NN14 = False Then bCuvetteError = True
                    If sZeile = "20" And FarbenFenster.NullIsMeasured.NN20 = False Then bCuvetteError = True
                    If sZeile = "40" And FarbenFenster.NullIsMeasured.NN40 = False Then bCuvetteError = True
                    If sZeile = "50" And FarbenFenster.NullIsMeasured.NN50 = False Then bCuvetteError = True

                    If sZeile = "0" Then bCuvetteError = True

                    If bCuvetteError = True Then

                        ' On a cuvette error the parent's HaltMeasurement(True) stops the run. The
                        ' message is shown, the parent's scan menu is enabled again, and the
                        ' colour window is reset with SetStartCondition(1) before leaving.
                        MyParent.HaltMeasurement(True)

                        sZeile = MyParent._lang.GetLangVal("General", "CuvetteTypeChanged")

                        MessageBox.Show(sZeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MyParent.mnScannen.Enabled = True
                        FarbenFenster.SetStartCondition(1)
                        FarbenFenster.chkNeu1.Checked = False
                        Exit Sub

                    End If

                    ' The checked cuvette reply is later handed to FarbenFenster as
                    ' Set_First_Cuvette for this sample.
                    ersteKuevette = sZeile

                    If ersteKuevette = "0" Or ersteKuevette = String.Empty Then ersteKuevette = sZeile

                    If MyParent._Software.Abbrechen Then
                        MyParent.HaltMeasurement(True)
                        ProgressBar1.Visible = False
                        Exit Sub
                    End If
                    Application.DoEvents()
                    SetPauseButton()

                    ' The parent's message window is shown during the scan, with the caret placed
                    ' at the end of its text.
                    sZeile = MyParent._lang.GetLangVal("General", "Wartenfenster")
                    MyParent._MNMessage.txtLabel.Text = sZeile
                    MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                    MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                    MyParent._MNMessage.Show()
                    MyParent._MNMessage.BringToFront()

                    lblStatus.Text = MyParent._lang.GetLangVal("General", "ProbenScanDurchfuehren")

                    ' GoToW is called with 360, then GetZeroScan is asked for the range 360 to
                    ' 830. This form is brought back to the front afterwards.
                    MyParent._Com1.GoToW("360", True, True)
                    sZeile = MyParent._Com1.GetZeroScan("360", "830", CChar(String.Empty))
                    Me.BringToFront()

                    ' A False Status after the scan stops the run with a photometer error message.
                    ' The colour window is reset with SetStartCondition(0), where the cuvette
                    ' error above uses 1.
                    If MyParent._Com1.Status = False Then
                        MyParent.HaltMeasurement(True)
                        sZeile = MyParent._lang.GetLangVal("General", "PhotometerError")
                        MessageBox.Show(sZeile, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        MyParent.mnScannen.Enabled = True
                        FarbenFenster.SetStartCondition(0)
                        Exit Sub
                    End If

                    ' The scan data are taken from GetZeroScanRawValue; the text returned by
                    ' GetZeroScan above is overwritten here.
                    sZeile = MyParent._Com1.GetZeroScanRawValue()

                    Application.DoEvents()

                    SetPauseButton()

                    ' Scan(1) gets the tail of the raw reply. The cut point is computed from the
                    ' one-based InStr position of the first space and then used as a zero-based
                    ' Substring start.
                    x = InStr(1, sZeile, " ") + 1
                    sZeile = sZeile.Substring(x)
                    Scan(1) = sZeile

                    ' Dilution factor, first cuvette, standard values and the Scan array are all
                    ' set on FarbenFenster before SplitResult and Scanauswertung(0) run, and both
                    ' run after them.
                    FarbenFenster.Verduennungsfaktor = Verdünnungsfaktor
                    FarbenFenster.Set_First_Cuvette = ersteKuevette

                    FarbenFenster.Autosampler_Standard = StandardMeasurement

                    FarbenFenster.Set_Scan = Scan
                    FarbenFenster.SplitResult()

                    ' The three entries of Faerbung(0) are overwritten with -99 before each
                    ' evaluation, so nothing the previous sample left there is still present when
                    ' Scanauswertung(0) runs.
                    For i = 0 To 2
                        FarbenFenster.Faerbung(0)(i) = -99.0#
                    Next

                    Application.DoEvents()
                    SetPauseButton()

                    ' Farbenfenster Scanauswertung

                    lblStatus.Text = "Color Analysis"
                    ' ExportRowIsSet is cleared before every evaluation. Afterwards Label8 copies
                    ' the first result label of the colour window, while the other result labels
                    ' on this form are cleared.
                    FarbenFenster.ExportRowIsSet = False
                    FarbenFenster.Scanauswertung(0)
                    Me.BringToFront()

                    lblExt.Text = String.Empty
                    lblResult.Text = String.Empty
                    lblEinheit.Text = String.Empty
                    Label8.Text = FarbenFenster.lblErgebnis1.Text

                    ' The needle is rinsed after every position except the last. After the last
                    ' one it is rinsed here only when chkNach is unchecked.
                    If z < myEnde Then
                        If chkNadelspülen.Checked Then
                            If NadelSpülen(Tiefe) = False Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    Else
                        If chkNach.Checked = False And chkNadelspülen.Checked Then
                            If NadelSpülen(Tiefe) = False Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    End If

                    Application.DoEvents()

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(48)
                        Exit Sub
                    End If

                    lblStatus.Text = String.Empty
                    lblStatus.Refresh()

                End If

                ' Setting a ProgressBar Value above Maximum throws, so the bar wraps back to 0
                ' once it is full.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If

                ' Advanced for the skipped zero position too, which keeps the row index one step
                ' per tray position.
                PresentRowPos = PresentRowPos + 1

                ' PauseType 2 is the pause request checked by this colour loop. The finished
                ' position goes to SetPauseMode and the loop ends without EndAutosamplerSequence.
                If MyParent._Software.PauseType = 2 Then
                    SetPauseMode(z)
                    Exit Sub
                End If
            Next

            ' Reached only when every position has run. It receives the same dip depth and pump
            ' time as the loop.
            EndAutosamplerSequence(Tiefe, Pumpzeit)

            FarbenFenster.BringToFront()

        Catch ex As Exception
            ' The log entry records the range and the row index reached. The form's own
            ' HaltMeasurement then stops the run.
            WriteError("Sub MeasureColor2, myStart = " & myStart.ToString(CI) & ", myEnde = " & myEnde.ToString(CI) & _
                   ", PresentRowPos = " & PresentRowPos.ToString(CI), ex)
            HaltMeasurement()
        End Try

        ' Runs after normal completion or a caught exception. The Exit Sub paths above leave the
        ' progress bar and MessungLäuft as they were.
        ProgressBar1.Visible = False
        MessungLäuft = False

    End Sub

#End Region

#Region "Scan Samples"

    ''' <summary>
    ''' Fills the zero cuvette first and then hands over to MeasureScan2 for the sample positions.
    ''' If PrepareStart returns False, nothing is moved.
    ''' </summary>
    Private Sub MeasureScan()

        Try

            If PrepareStart() = False Then Exit Sub

            ' Position zum Null-Messen anfahren

            If rbtNULLTeller.Checked Then
                ' For a zero from the tray, the position number is kept in NullPos, so
                ' MeasureScan2 skips that position later. Val returns 0 for text without a leading
                ' number.
                NullPos = CInt(Val(txtNullpos.Text))
                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullPos") & " (Pos. " & NullPos.ToString(CI) & ")"
                If GeheZuPosition(NullPos) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(49)
                    Exit Sub
                End If

                If NadelEintauchen(Tiefe) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(50)
                    Exit Sub
                End If

                'zum Null-Messen füllen

                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")

                If Pumpen(Pumpzeit) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(51)
                    Exit Sub
                End If

                'Nadel raus

                If NadelHochfahren() = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(52)
                    Exit Sub
                End If
            Else
                'Position zum Null-Messen anfahren

                If rbtNULLLinks.Checked Then
                    ' For a zero from the left or right rinse vessel, NullPos stays -1 from
                    ' PrepareStart, so no tray position is skipped in the sample loop.
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullLinks")
                    If Send_GeheSpülgefäß_Links() = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                Else
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullRechts")
                    If Send_GeheSpülgefäß_Rechts() = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If
                End If

                'Nadel rein

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(53)
                    Exit Sub
                End If

                If NadelEintauchen(Tiefe) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If


                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(54)
                    Exit Sub
                End If

                'zum Null-Messen füllen

                lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "NullFuellen")

                If Pumpen(Pumpzeit) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(55)
                    Exit Sub
                End If

                'Nadel raus

                If NadelHochfahren() = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(56)
                    Exit Sub
                End If
            End If

            ' This air indicator after the zero fill uses the same Pumpen(1) call that follows
            ' each sample fill in the loops.
            If chkLuftIndikator.Checked Then
                lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                If Pumpen(1) = False Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Exit Sub
                End If

                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(57)
                    Exit Sub
                End If
            End If

            ' The cuvette list index maps to a size: 0 gives 10, 1 gives 14, 2 gives 20, 3 gives
            ' 40 only when _Geraet.Hat40MM is True, and 4 gives 50. Any other index, including -1
            ' for no selection, gives -1.
            MyParent._tData.CuvetteIndex = lstKuevette.SelectedIndex
            MyParent._tData.SampleAmount = lstKuevette.Text

            Select Case lstKuevette.SelectedIndex
                Case 0 : MyParent._tData.CuvetteType = 10
                Case 1 : MyParent._tData.CuvetteType = 14
                Case 2 : MyParent._tData.CuvetteType = 20
                Case 3 : If MyParent._Geraet.Hat40MM Then
                        MyParent._tData.CuvetteType = 40
                    Else
                        MyParent._tData.CuvetteType = -1
                    End If
                Case 4 : MyParent._tData.CuvetteType = 50
                Case Else : MyParent._tData.CuvetteType = -1
            End Select
            ' Comments and title come from row 0, while name and ID use Start. Rows(0) on an empty
            ' SampleList throws, and the run then ends in the Catch block.
            MyParent._tData.SampleComments = SampleList.Rows(0).Item(3).ToString
            MyParent._tData.SampleName = "Pos. " & Start.ToString(CI)
            MyParent._tData.ExperimentTitle = SampleList.Rows(0).Item(1).ToString
            MyParent._tData.SampleID = Start.ToString(CI)
            ' CInt throws on wavelength list text that is not numeric, which is also caught below.
            MyParent._tData.W1 = CInt(lstWL2.Text.Trim)
            MyParent._tData.W2 = CInt(lstWellenlänge.Text.Trim)
            MyParent._tData.UseList = False
            MyParent._tData.Luft = False
            ' _Perform_Scan and ParametersAreSet are set before AutoScanAusloesen. That call takes
            ' no arguments, so it gets these settings only through the parent's fields.
            MyParent._Perform_Scan = True

            MyParent._tData.ParametersAreSet = True
            MyParent._tData.ScanVerduennungsfaktor = Verdünnungsfaktor

            ' LastCell keeps the cuvette reply read just before AutoScanAusloesen is called.
            LastCell = MyParent._Com1.GetCuvette

            MyParent.AutoScanAusloesen()
            lblStatus.Text = String.Empty

            ' The zero fill counts as one progress-bar step before the sample loop begins.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            Else
                ProgressBar1.Value = 0
            End If

            ' PresentRowPos is still 0 from PrepareStart here, so SampleList row 0 goes with
            ' position Start.
            MeasureScan2(Start, Ende)

        Catch ex As Exception
            WriteError("Sub MeasureScan", ex)
            HaltMeasurement()
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same per-position steps as MeasureColor2 up to the air indicator. Each sample is
    ''' then measured by the parent's Scan_Probe_Messen from values written into _tData, and no
    ''' evaluation is done in FarbenFenster.
    ''' </summary>
    Private Sub MeasureScan2(ByVal myStart As Integer, ByVal myEnde As Integer)

        Dim i As Integer

        Try

            cmdPause.Enabled = True

            For i = myStart To myEnde

                StandardMeasurement.NominalValue = 0.0#
                StandardMeasurement.Tolerance = 0.0#

                SetPauseButton()

                If SampleList.Rows.Count > 0 Then
                    If PresentRowPos <= SampleList.Rows.Count - 1 Then
                        Probenname = SampleList.Rows(PresentRowPos).Item(1).ToString
                        Verdünnungsfaktor = CType(SampleList.Rows(PresentRowPos).Item(2), Integer)

                        If CType(SampleList.Rows(PresentRowPos).Item(4), Integer) <> 0 Then
                            StandardMeasurement.NominalValue = CType(SampleList.Rows(PresentRowPos).Item(5), Double)
                            StandardMeasurement.Tolerance = CType(SampleList.Rows(PresentRowPos).Item(6), Double)
                        End If
                    Else
                        Probenname = String.Empty
                        Verdünnungsfaktor = 0
                    End If
                Else
                    Probenname = String.Empty
                End If

                ' Dilution factor and standard values are written to _tData on every pass,
                ' including the skipped zero position.
                MyParent._tData.ScanVerduennungsfaktor = Verdünnungsfaktor
                MyParent._tData.StdM = StandardMeasurement

                ' NullPos is the tray zero position, or -1 when the zero came from a rinse vessel.
                If i <> NullPos Then

                    If Probenname <> String.Empty Then
                        lblMainStatus.Text = "Pos. " & i.ToString(CI) & " / " & Probenname
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    Else
                        lblMainStatus.Text = "Pos. " & i.ToString(CI)
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbePos") & " Pos. " & i.ToString(CI)
                        Probenname = lblMainStatus.Text
                    End If

                    If GeheZuPosition(i) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(58)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If NadelEintauchen(Tiefe) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(59)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If Probenname = String.Empty Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI)
                    Else
                        lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "ProbeFuellen") & " Pos. " & i.ToString(CI) & " / " & Probenname
                    End If

                    If Probenname = String.Empty Then Probenname = i.ToString(CI)
                    If Pumpen(Pumpzeit) = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(60)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If NadelHochfahren() = False Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Exit Sub
                    End If

                    If MyParent._Software.Abbrechen Then
                        MessungAbbrechen(61)
                        Exit Sub
                    End If

                    Application.DoEvents()
                    SetPauseButton()

                    If chkLuftIndikator.Checked Then
                        lblStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "ErzeugeLuftIndikator")
                        If Pumpen(1) = False Then
                            System.Media.SystemSounds.Exclamation.Play()
                            Exit Sub
                        End If

                        If MyParent._Software.Abbrechen Then
                            MessungAbbrechen(62)
                            Exit Sub
                        End If

                        Application.DoEvents()
                        SetPauseButton()
                    End If
                    ' The cuvette settings are read from lstKuevette again for every position, so
                    ' a change made during the run applies to the next sample.
                    lblStatus.Text = MyParent._lang.GetLangVal("frmAutoSampler", "Messen")
                    lblStatus.Refresh()

                    MyParent._tData.CuvetteIndex = lstKuevette.SelectedIndex
                    MyParent._tData.SampleAmount = lstKuevette.Text
                    Select Case lstKuevette.SelectedIndex
                        Case 0 : MyParent._tData.CuvetteType = 10
                        Case 1 : MyParent._tData.CuvetteType = 14
                        Case 2 : MyParent._tData.CuvetteType = 20
                        Case 3 : If MyParent._Geraet.Hat40MM Then
                                MyParent._tData.CuvetteType = 40
                            Else
                                MyParent._tData.CuvetteType = -1
                            End If
                        Case 4 : MyParent._tData.CuvetteType = 50
                        Case Else : MyParent._tData.CuvetteType = -1
                    End Select

                    ' PresentRowPos selects the row for this position. Past the last row the
                    ' position is recorded as "Pos. n" with no comment.
                    If PresentRowPos <= SampleList.Rows.Count - 1 Then
                        MyParent._tData.SampleComments = SampleList.Rows(PresentRowPos).Item(3).ToString
                    Else
                        MyParent._tData.SampleComments = String.Empty
                    End If
                    MyParent._tData.SampleName = "Pos. " & i.ToString(CI)
                    If PresentRowPos <= SampleList.Rows.Count - 1 Then
                        MyParent._tData.ExperimentTitle = SampleList.Rows(PresentRowPos).Item(1).ToString
                    Else
                        MyParent._tData.ExperimentTitle = "Pos. " & i.ToString(CI)
                    End If
                    ' SampleID is the bare position number, while SampleName carries the "Pos. "
                    ' prefix.
                    MyParent._tData.SampleID = i.ToString(CI)
                    MyParent._tData.W1 = CInt(lstWL2.Text.Trim)
                    MyParent._tData.W2 = CInt(lstWellenlänge.Text.Trim)
                    MyParent._tData.UseList = False
                    MyParent._tData.Luft = False
                    MyParent._Perform_Scan = True

                    MyParent._tData.ParametersAreSet = True
                    MyParent._tData.ScanVerduennungsfaktor = Verdünnungsfaktor

                    ' Called only after every _tData field for this position is set. The result
                    ' labels on this form are cleared afterwards, and Label8 is cleared as well,
                    ' unlike in the colour loop.
                    MyParent.Scan_Probe_Messen()

                    lblExt.Text = String.Empty
                    lblResult.Text = String.Empty
                    lblEinheit.Text = String.Empty
                    Label8.Text = String.Empty
                    ' Rinsing follows the same rule as the colour loop: after every position
                    ' except the last, and after the last only when chkNach is unchecked.
                    If i < myEnde Then
                        If chkNadelspülen.Checked Then
                            If NadelSpülen(Tiefe) = False Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    Else
                        If chkNach.Checked = False And chkNadelspülen.Checked Then
                            If NadelSpülen(Tiefe) = False Then
                                System.Media.SystemSounds.Exclamation.Play()
                                Exit Sub
                            End If
                        End If
                    End If
                    lblStatus.Text = String.Empty
                    lblStatus.Refresh()
                    Application.DoEvents()
                    SetPauseButton()
                End If

                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If

                PresentRowPos = PresentRowPos + 1

                ' In this loop the abort check also runs after the row counter moves. An abort
                ' requested during the final rinse therefore still ends the run before
                ' EndAutosamplerSequence.
                If MyParent._Software.Abbrechen Then
                    MessungAbbrechen(63)
                    Exit Sub
                End If

                ' PauseType 4 is the pause request checked by the scan loop; it is handled like
                ' PauseType 2 in MeasureColor2.
                If MyParent._Software.PauseType = 4 Then
                    SetPauseMode(i)
                    Exit Sub
                End If

            Next

            EndAutosamplerSequence(Tiefe, Pumpzeit)

        Catch ex As Exception
            WriteError("Sub MeasureScan2, myStart = " & myStart.ToString(CI) & ", myEnde = " & myEnde.ToString(CI) & _
                   ", PresentRowPos = " & PresentRowPos.ToString(CI), ex)
            HaltMeasurement()
        End Try

        ProgressBar1.Visible = False
        MessungLäuft = False

    End Sub

    ''' <summary>
    ''' Reads the run parameters from the text boxes and opens the autosampler sequence. Returns
    ''' False if BeginAutosamplerSequence fails or anything throws.
    ''' </summary>
    Private Function PrepareStart() As Boolean

        Try
            ' Tiefe is the dip entry divided by 0.125 and rounded by CInt; for example, 1.5 gives
            ' 12. Val yields 0 for any entry without a leading number.
            Start = CInt(Val(txtVonProbe.Text.Trim))
            Ende = CInt(Val(txtBisProbe.Text.Trim))

            'Anzahl Sekunden zum Eintauchen

            Tiefe = CInt(Val(txtEintauchen.Text.Trim) / 0.125)

            'Anzahl Sekunden zum Pumpen

            Pumpzeit = CInt(Val(txtPumpzeit.Text.Trim))

            ' NullPos -1 means no position is skipped until MeasureScan picks a tray zero.
            ' PresentRowPos 0 ties the first position to the first SampleList row.
            NullPos = -1
            PresentRowPos = 0

            Dim lNumber As Integer
            ' Example: positions 3 to 7 give 7 - 3 + 1 = 5. If the end is below the start, the
            ' count is zero or negative, and the measuring loops then run no passes.
            lNumber = Ende - Start + 1

            If BeginAutosamplerSequence(lNumber, Tiefe, Pumpzeit) = False Then
                Return False
            End If

            lblMainStatus.Text = MyParent._lang.GetLangVal("frmUVIS", "MenuNeuNull")

            Return True
        Catch ex As Exception
            WriteError("Function PrepareStart", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Receives the position just finished. The next one, i + 1, is written into txtVonProbe, so a
    ''' new start takes it as its first position.
    ''' </summary>
    Private Sub SetPauseMode(ByVal i As Integer)

        Try
            PosWeiter = i + 1
            lblMainStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Pause")
            txtVonProbe.Text = PosWeiter.ToString(CI)
            cmdPause.Enabled = True
            Dim sMsg As String = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The message box blocks until acknowledged. The reply of WaitForCuvette(True, False)
            ' is then stored in Zeile.
            Zeile = MyParent._Com1.WaitForCuvette(True, False)

        Catch ex As Exception
            ' Errors here are only logged. The calling loop exits after SetPauseMode either way.
            WriteError("Sub SetPauseMode, i = " & i.ToString(CI), ex)
        End Try

    End Sub

#End Region

End Class
