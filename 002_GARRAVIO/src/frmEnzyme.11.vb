' Runs the operator-guided enzyme measurement on this form and turns the readings into results.
' The three sequencers EnzymmessungB, Enzymmessung2 and EnzymmessungStaerke nest reactions,
' parameters, samples and positions in different orders. All three pass blanks to LeerWerteMessen
' and samples to ProbenWerteMessen, which prompt the operator, wait for the cuvette, take the raw
' reading and let CalcBlancExt or CalcSampleExt write an extinction into a row of dtMessErgebnis.
' The steps coordinate through form flags: Beenden stops the whole run, and Abbrechen ends one
' wait loop and is cleared again before the next step; the wait loops pump Application.DoEvents so
' event handlers can set either flag. After the reactions, CalculateResult picks a Calculate_n
' routine by Formel and CheckOutOfRange marks the rows flagged during measurement, and
' MessungBeenden restores the buttons.
Imports System.IO.Ports
Imports System.Data.OleDb
Partial Friend Class frmEnzyme
    Inherits Form

    ''' <summary>
    ''' Reaction-major sequence: for each reaction, each parameter gets its blanks at every position
    ''' and then every sample at every position; results are calculated once, for all parameters,
    ''' after the last reaction.
    ''' </summary>
    Public Sub EnzymmessungB()
        Try
            Dim Reaktion As Integer
            Dim Parameter As Integer
            Dim Probe As Integer
            Dim Pos As Integer
            Dim MMWartezeit As Integer
            Dim LeerWertOffset As Integer
            If Me.IsDisposed Then Exit Sub
            'Zurücksetzen
            If StartMessung() = False Then
                ' When StartMessung fails, the parent halts the measurement and the sub leaves
                ' before any reading is taken.
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            Reaktion = 0
            Probe = 0
            Parameter = 0
            ' Read once for the whole run; a value of 0 or less switches off the repeated control
            ' measurement after reaction 1.
            MMWartezeit = GetWaitTime()
            LeerWertOffset = 0
            For Reaktion = 0 To AnzahlReaktionen - 1
                ' With formula 6, reaction 2 starts its parameter loop at 1, so parameter 0 gets
                ' no blank or sample reading in that reaction.
                If Reaktion = 2 And Formel = 6 Then
                    LeerWertOffset = 1
                End If
                ' Abbrechen is cleared before each step so that a value left over from the
                ' previous wait loop does not trip the exit checks after the next step.
                Abbrechen = False
                'Leerwert
                For Parameter = LeerWertOffset To AnzahlParameter - 1
                    Abbrechen = False
                    For Pos = 0 To Ende
                        Abbrechen = False
                        ' -99 in the sample slot is the blank marker, the same value
                        ' LeerWerteMessen stores in LastMeasurment.Sample.
                        SetGridFocus(Parameter, Pos, -99)
                        ' A False return means the step was stopped or failed. This Exit Sub and
                        ' the others inside the Try leave without MessungBeenden, which runs only
                        ' after the Try completes or its Catch runs.
                        If LeerWerteMessen(Reaktion, Parameter, Pos, 0) = False Then Exit Sub
                        If Beenden = True Or Abbrechen = True Then Exit Sub
                    Next
                    If Beenden = True Or Abbrechen = True Then Exit Sub
                    Abbrechen = False
                    'Probenwert
                    For Probe = 0 To AnzahlProben - 1
                        ' The offset is set again per sample and is 1 only in reaction 2 under
                        ' formula 6, which is the same value the parameter loop of that reaction
                        ' started from.
                        If Reaktion = 2 And Formel = 6 Then
                            LeerWertOffset = 1
                        Else
                            LeerWertOffset = 0
                        End If
                        Abbrechen = False
                        For Pos = 0 To Ende
                            Abbrechen = False
                            SetGridFocus(Parameter, Pos, Probe)
                            If ProbenWerteMessen(Probe, Reaktion, Parameter, Pos, 0) = False Then
                                Exit Sub
                            End If
                            If Beenden = True Or Abbrechen = True Then Exit Sub
                        Next
                        If Beenden = True Or Abbrechen = True Then Exit Sub
                    Next
                Next
                ' When UseTempProtokoll is set, tmpProtokol gets a trace of which reaction and
                ' TestID reached this point.
                If UseTempProtokoll Then


                    tmpProtokol.Append("Sub EnzymmessungB" & vbNewLine)
                    tmpProtokol.Append("iReaktion = " & Reaktion.ToString(CI) & vbNewLine)
                    tmpProtokol.Append("TestID = " & TestID.ToString(CI) & vbNewLine)
                End If
                ' For TestID 23 or 24, a single control measurement follows the readings of
                ' reaction 0.
                If Reaktion = 0 AndAlso (TestID = 24 Or TestID = 23) Then


                    If UseTempProtokoll Then


                        tmpProtokol.Append("vor Kontrollmessung" & vbNewLine)
                    End If
                    KontrollMessung(0, 0, 2)


                    If UseTempProtokoll Then


                        tmpProtokol.Append("nach Kontrollmessung" & vbNewLine)
                    End If
                End If
                ' After reaction 1, with chkKontrolle checked and a positive wait time, control
                ' measurements repeat until CountControle returns less than 1 or Beenden is set.
                If Reaktion = 1 And chkKontrolle.Checked = True And MMWartezeit > 0 Then
                    Do
                        KontrollMessung(1, -99, MMWartezeit)
                        '10.3.10
                        If Beenden Then Exit Do
                    Loop While CountControle() >= 1
                End If
                If Beenden = True Then
                    Exit Sub
                End If
                ' Runs the timer with this reaction's Wartezeit before the next reaction starts;
                ' it also runs after the last reaction.
                StoppUhr(Wartezeit(Reaktion), Reaktion, False, String.Empty)

                lblMessung.Text = String.Empty
                If Beenden = True Then Exit Sub
            Next
            IsSaved = False
            IsPrinted = False
            ' -99 asks CalculateResult for all parameters, because every parameter now has all its
            ' reactions.
            CalculateResult(-99)
            CreateProtokoll(True)
            IsCalculated = True
        Catch ex As Exception
            WriteError("Sub EnzymmessungB", ex)
            Me.cmdStartUhr.Enabled = False
            Me.cmdStopUhr.Visible = False
            MyParent.HaltMeasurement(True)
        End Try
        MessungBeenden()
    End Sub
    ''' <summary>
    ''' Parameter-major sequence: each parameter runs through all its reactions, blanks and samples,
    ''' and is calculated with CalculateResult(Parameter) before the next parameter starts.
    ''' </summary>
    Public Sub Enzymmessung2()
        Try
            Dim Reaktion As Integer
            Dim Parameter As Integer
            Dim Probe As Integer
            Dim Pos As Integer
            Dim MMWartezeit As Integer
            Dim ParameterEnde As Integer
            Dim LeerWertOffset As Integer

            If Me.IsDisposed Then Exit Sub
            'Zurücksetzen
            If StartMessung() = False Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            Reaktion = 0
            Probe = 0
            Parameter = 0
            MMWartezeit = GetWaitTime()
            LeerWertOffset = 0
            ' By default all parameters are measured; the check below can cut the run to parameter
            ' 0.
            ParameterEnde = AnzahlParameter - 1
            ' Only parameter 0 is measured when chkNurErsterParameter is both checked and visible
            ' and lstTest has index 27 selected.
            If chkNurErsterParameter.Checked = True And chkNurErsterParameter.Visible = True And lstTest.SelectedIndex = 27 Then
                ParameterEnde = 0
            End If
            For Parameter = 0 To ParameterEnde
                ' With formula 6, parameter 0 runs one reaction fewer. For example, with three
                ' reactions, parameter 0 measures reactions 0 and 1, and parameter 1 measures
                ' reactions 0, 1 and 2.
                If Parameter = 0 And Formel = 6 Then
                    LeerWertOffset = 1
                Else
                    LeerWertOffset = 0
                End If
                'Leerwert
                For Reaktion = 0 To AnzahlReaktionen - 1 - LeerWertOffset
                    For Pos = 0 To Ende
                        SetGridFocus(Parameter, Pos, -99)
                        If LeerWerteMessen(Reaktion, Parameter, Pos, 0) = False Then Exit Sub
                        If Beenden = True Then Exit Sub
                    Next
                    'Probenwert
                    For Probe = 0 To AnzahlProben - 1
                        For Pos = 0 To Ende
                            SetGridFocus(Parameter, Pos, Probe)
                            If ProbenWerteMessen(Probe, Reaktion, Parameter, Pos, 0) = False Then Exit Sub
                            If Beenden = True Then Exit Sub
                        Next
                        If Beenden = True Then Exit Sub
                    Next
                    If UseTempProtokoll Then


                        tmpProtokol.Append("Sub EnzymmessungB" & vbNewLine)
                        tmpProtokol.Append("iReaktion = " & Reaktion.ToString(CI) & vbNewLine)
                        tmpProtokol.Append("TestID = " & TestID.ToString(CI) & vbNewLine)
                    End If
                    If Reaktion = 0 AndAlso (TestID = 24 Or TestID = 23) Then
                        If UseTempProtokoll Then


                            tmpProtokol.Append("vor Kontrollmessung" & vbNewLine)
                        End If


                        KontrollMessung(0, 0, 2)

                        If UseTempProtokoll Then


                            tmpProtokol.Append("nach Kontrollmessung" & vbNewLine)

                        End If
                    End If
                    If Reaktion = 1 And chkKontrolle.Checked = True And MMWartezeit > 0 Then
                        Do
                            KontrollMessung(1, -99, MMWartezeit)
                            '10.3.10
                            If Beenden Then Exit Do
                        Loop While CountControle() >= 1
                    End If
                    ' With formula 6, parameter 0 skips the timer after reaction 1. With three
                    ' reactions, that is its last reaction, so the next parameter starts without
                    ' that wait.
                    If Not (LeerWertOffset = 1 And Reaktion = 1) Then
                        StoppUhr(Wartezeit(Reaktion), Reaktion, False, String.Empty)
                    End If
                    lblMessung.Text = String.Empty
                    If Beenden = True Then Exit Sub
                Next
                If Beenden = True Then Exit Sub
                ' The calculation runs per parameter here, so the Calculate_n routines receive
                ' this parameter instead of -99 where they accept one.
                CalculateResult(Parameter)
            Next
            ' The protocol is built once, after every selected parameter has been calculated.
            CreateProtokoll(True)
            IsSaved = False
            IsPrinted = False
            IsCalculated = True
        Catch ex As Exception
            WriteError("Sub Enzymmessung2", ex)
            Me.cmdStartUhr.Enabled = False
            Me.cmdStopUhr.Visible = False
            MyParent.HaltMeasurement(True)
        End Try
        MessungBeenden()
    End Sub
    ''' <summary>
    ''' Starch sequence on parameter 0 only: the grid rows are taken in pairs, the even row measured
    ''' as a blank and then its sample, with a running ProbenIndex shown in the prompts.
    ''' </summary>
    Public Sub EnzymmessungStaerke()
        Try
            Dim Reaktion As Integer
            Dim Probe As Integer
            Dim Pos As Integer
            Dim ProbenIndex As Integer
            Dim MMWartezeit As Integer
            If Me.IsDisposed Then Exit Sub
            'Zurücksetzen
            If StartMessung() = False Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            Reaktion = 0
            Probe = 0
            MMWartezeit = GetWaitTime()
            For Reaktion = 0 To AnzahlReaktionen - 1
                Abbrechen = False
                ' ProbenIndex starts again at 1 in each reaction, so the operator sees the same
                ' sample numbers in every reaction.
                ProbenIndex = 1
                'Probenwert
                For Pos = 0 To Grid1.Rows.Count - 1 Step 2
                    Abbrechen = False
                    SetGridFocus(0, Pos, -99)
                    If LeerWerteMessen(Reaktion, 0, Pos, ProbenIndex) = False Then Exit Sub
                    If Beenden = True Or Abbrechen Then Exit Sub
                    ' Probe stays 0. With chkDoppel unchecked, CalcSampleExt adds Probe + 1 = 1 to
                    ' the blank's row, so each sample lands directly after its blank.
                    SetGridFocus(0, Pos, Probe)
                    If ProbenWerteMessen(Probe, Reaktion, 0, Pos, ProbenIndex) = False Then Exit Sub
                    If Beenden = True Or Abbrechen Then Exit Sub
                    ProbenIndex += 1
                Next
                If Beenden = True Or Abbrechen Then Exit Sub
                ' Unlike the other sequencers, this one has no TestID-dependent control
                ' measurement after reaction 0.
                If Reaktion = 1 And chkKontrolle.Checked = True And MMWartezeit > 0 Then
                    Do
                        KontrollMessung(1, -99, MMWartezeit)
                        '10.3.10
                        If Beenden Then Exit Do
                    Loop While CountControle() >= 1
                End If
                If Beenden = True Then
                    Exit Sub
                End If
                StoppUhr(Wartezeit(Reaktion), Reaktion, False, String.Empty)

                lblMessung.Text = String.Empty
                If Beenden = True Then Exit Sub
            Next
            IsSaved = False
            IsPrinted = False
            CalculateResult(-99)
            CreateProtokoll(True)
            IsCalculated = True
        Catch ex As Exception
            WriteError("Sub Enzymmessung", ex)
            Me.cmdStartUhr.Enabled = False
            Me.cmdStopUhr.Visible = False
            MyParent.HaltMeasurement(True)
        End Try
        MessungBeenden()
    End Sub
    ''' <summary>
    ''' Measures one blank. It prompts, waits until the cuvette is in place (or until the operator
    ''' confirms when chkKennung is checked), reads the raw values, writes the extinction and then
    ''' waits for the operator to remove the sample. Returns True only when the whole cycle ends
    ''' through Abbrechen, not Beenden.
    ''' </summary>
    Private Function LeerWerteMessen(ByVal Reaktion As Integer, ByVal Parameter As Integer, ByVal i As Integer, ByVal ProbenIndex As Integer) As Boolean
        Try
            Dim strMessung As String = String.Empty
            Dim CuvetteFound As Boolean = False
            Dim Versuche As Integer
            Abbrechen = False
            cmdNeuMessen.Enabled = False
            ' drTestDaten column 15 + Parameter holds the text shown for the parameter; the grid
            ' text of LastRowIndex is added only when it differs from it.
            If drTestDaten(15 + Parameter).ToString <> Grid1.Rows(LastRowIndex).Cells(1).Value.ToString Then
                If ProbenIndex = 0 Then
                    strMessung = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen2") & " " & drTestDaten(15 + Parameter).ToString & " " & Grid1.Rows(LastRowIndex).Cells(1).Value.ToString
                Else
                    strMessung = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen4") & " " & ProbenIndex.ToString(CI) & " " & drTestDaten(15 + Parameter).ToString & " " & Grid1.Rows(LastRowIndex).Cells(1).Value.ToString
                End If
            Else
                If ProbenIndex = 0 Then
                    strMessung = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen2") & " " & drTestDaten(15 + Parameter).ToString
                Else
                    strMessung = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen4") & " " & ProbenIndex.ToString(CI) & " " & drTestDaten(15 + Parameter).ToString
                End If
            End If
            ' With duplicate measurement, position 0 is labelled (A) and any other position (B).
            If chkDoppel.Checked = True Then
                If i = 0 Then
                    strMessung &= " (A)"
                Else
                    strMessung &= " (B)"
                End If
            End If
            lblMessung.Text = strMessung
            System.Media.SystemSounds.Asterisk.Play()
            ' The wait cursor is turned off while the operator has to act, and turned on again
            ' once the reading can start.
            Application.UseWaitCursor = False

            'Hinweis wenn die Kuevette nicht im Einsatz ist, um die Probe zu pipettieren bzw. auszutauschen
            If chkKennung.Checked = False Then
                'Kuevette einsetzen
                If MyParent.InsertCuvetteInPhotometer(1, False, String.Empty, True) = False Then
                    System.Media.SystemSounds.Hand.Play()
                    Abbrechen = True
                    Return False
                End If
                'Pruefen der Kuevette
                CuvetteFound = CheckCuvette2()
            Else
                ' With chkKennung checked, there is no cuvette detection: the Weiter button is
                ' shown and the loop spins until a handler run by DoEvents sets Abbrechen or
                ' Beenden.
                cmdWeiter.Visible = True
                Abbrechen = False
                Do
                    Application.DoEvents()
                Loop While Abbrechen = False And Beenden = False
                ' Beenden is turned into Abbrechen = True as well, so the sequencer's exit check
                ' after this call sees the stop.
                If Beenden = True Then
                    Abbrechen = True
                    Return False
                End If
                cmdWeiter.Visible = False
                Abbrechen = False
            End If
            Application.UseWaitCursor = True
            strMessung = String.Empty
            If chkDoppel.Checked = True Then
                If i = 0 Then
                    strMessung = "(A) "
                Else
                    strMessung = "(B) "
                End If
            End If
            strMessung &= MyParent._lang.GetLangVal("frmEnzyme", "LeerWert")
            lblMessung.Text = strMessung
            ' With chkKennung unchecked, the cuvette check is retried with the wrong-cuvette
            ' message shown until CheckCuvette2 succeeds or either flag is set; the first failed
            ' check also plays a sound.
            If chkKennung.Checked = False Then
                Application.UseWaitCursor = False
                Versuche = 0
                Do
                    'Verlassen wenn Beenden gedrückt wurde
                    If Beenden = True Then
                        Return False
                    End If

                    If CuvetteFound = False Then
                        If Versuche = 0 Then System.Media.SystemSounds.Asterisk.Play()
                        Dim strMsg As String = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                        lblMessung.Text = strMsg
                        Application.DoEvents()
                        CuvetteFound = CheckCuvette2()
                        Versuche += 1
                        ' Versuche exists only so the sound plays on the first failed check. Wrapping
                        ' to 10 rather than 0 keeps the counter from growing without bound and
                        ' keeps the sound silent on later rounds.
                        If Versuche > 1000 Then
                            Versuche = 10
                        End If
                    End If
                Loop While CuvetteFound = False And Abbrechen = False And Beenden = False

                ' A stop during the retry loop is reported as Abbrechen = True and False, which
                ' ends the sequencer.
                If Abbrechen = True Or Beenden = True Then
                    Abbrechen = True
                    Return False
                End If
                Application.UseWaitCursor = True
            End If
            ' The label is rebuilt because the retry loop may have replaced it with the
            ' wrong-cuvette message.
            strMessung = String.Empty
            If chkDoppel.Checked = True Then
                If i = 0 Then
                    strMessung = "(A) "
                Else
                    strMessung = "(B) "
                End If
            End If
            strMessung &= MyParent._lang.GetLangVal("frmEnzyme", "LeerWert")
            lblMessung.Text = strMessung
            Abbrechen = False
            'Wert ermitteln
            tmpParameter = Parameter
            ' These fields hold the current step for other members of the form. tmpj is 0 here and
            ' 99 in ProbenWerteMessen, which tells a blank step from a sample step.
            tmpReaktion = Reaktion
            tmpi = i
            tmpj = 0
            ' CalcBlancExt reads LeerRawREF and LeerRawMeas for this parameter and reaction, so
            ' GetBlankValue has to run first.
            GetBlankValue(Parameter, Reaktion)

            ' A row other than -99 means CalcBlancExt found its row, and that row records which
            ' parameter, position and sample index produced the reading.
            Dim iRow As Integer = CalcBlancExt(Parameter, Reaktion, i)
            If iRow > -99 Then
                LastMeasurment(iRow)(Reaktion).Sample = -99
                LastMeasurment(iRow)(Reaktion).Parameter = Parameter
                LastMeasurment(iRow)(Reaktion).Pos = i
                LastMeasurment(iRow)(Reaktion).SampleIndex = ProbenIndex
            Else
                ' When CalcBlancExt returns -99, the same row is computed here and marked with -99
                ' in every field.
                iRow = GetEmptyRowIndex(Parameter) + i
                LastMeasurment(iRow)(Reaktion).Sample = -99
                LastMeasurment(iRow)(Reaktion).Parameter = -99
                LastMeasurment(iRow)(Reaktion).Pos = -99
                LastMeasurment(iRow)(Reaktion).SampleIndex = -99
            End If
            ' The bar wraps to 0 at its maximum instead of going past it, since a Value above
            ' Maximum would throw.
            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If
            ' The reading is done; from here the operator removes the sample, and re-measuring is
            ' allowed while the loop below waits.
            lblMessung.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")

            MyParent._Software.ShowProgressbar = False
            cmdNeuMessen.Enabled = True
            If chkKennung.Checked = True Then
                cmdWeiter.Visible = True
                cmdWeiter.Enabled = True
            End If
            System.Media.SystemSounds.Asterisk.Play()
            ' The loop ends on Abbrechen or Beenden. Beenden returns False, and Abbrechen is the
            ' normal way on, cleared again before True is returned. CheckCuvette3 is polled
            ' meanwhile when the cuvette is detected.
            Do
                If Beenden Then
                    Return False
                End If
                Application.DoEvents()
                If chkKennung.Checked = False Then
                    CheckCuvette3()
                End If
            Loop While Abbrechen = False And Beenden = False

            lblMessung.Text = String.Empty
            Application.UseWaitCursor = False
            MyParent._Software.ShowProgressbar = True
            Abbrechen = False
            Return True
        Catch ex As Exception
            ' The failure is logged and False returned; the calling sequencer then leaves without
            ' halting the parent.
            WriteError("Sub CalcSampleExt, Parameter = " & Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI) & ", i = " & i.ToString(CI) & ", ProbenIndex = " & ProbenIndex.ToString(CI), ex)
            Me.cmdStartUhr.Enabled = False
            Me.cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Measures one sample in the same cycle as LeerWerteMessen, with sample prompts,
    ''' GetSampleValue and CalcSampleExt, and the same rule for its True and False results.
    ''' </summary>
    Private Function ProbenWerteMessen(ByVal Probe As Integer, ByVal Reaktion As Integer, ByVal Parameter As Integer, ByVal i As Integer, ByVal ProbenIndex As Integer) As Boolean
        Try
            Dim strMessung As String = String.Empty
            Dim CuvetteFound As Boolean = False
            Dim Versuche As Integer
            Abbrechen = False
            cmdNeuMessen.Enabled = False
            ' The prompt names the grid text of LastRowIndex and the parameter text from
            ' drTestDaten column 15 + Parameter.
            strMessung = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen") & Grid1.Rows(LastRowIndex).Cells(1).Value.ToString & " " & drTestDaten(15 + Parameter).ToString

            If chkDoppel.Checked = True Then
                If i = 0 Then
                    strMessung &= " (A)"
                Else
                    strMessung &= " (B)"
                End If
            End If
            lblMessung.Text = strMessung
            System.Media.SystemSounds.Asterisk.Play()
            Application.UseWaitCursor = False

            'Hinweis wenn die Kuevette nicht im Einsatz ist, um die Probe zu pipettieren bzw. auszutauschen
            If chkKennung.Checked = False Then
                'Kuevette einsetzen
                If MyParent.InsertCuvetteInPhotometer(1, False, String.Empty, True) = False Then
                    System.Media.SystemSounds.Hand.Play()
                    Abbrechen = True
                    Return False
                End If
                'Pruefen der Kuevette
                CuvetteFound = CheckCuvette2()
            Else
                cmdWeiter.Visible = True
                Abbrechen = False
                Do
                    Application.DoEvents()
                Loop While Abbrechen = False And Beenden = False
                If Beenden = True Then
                    Abbrechen = True
                    Return False
                End If
                cmdWeiter.Visible = False
                Abbrechen = False
            End If
            Application.UseWaitCursor = True
            ' This text is kept in strMessung through the cuvette retry loop, so the "gemessen"
            ' word can be appended to it afterwards.
            strMessung = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & Grid1.Rows(LastRowIndex).Cells(1).Value.ToString & " " & drTestDaten(15 + Parameter).ToString
            If chkDoppel.Checked = True Then
                If i = 0 Then
                    strMessung &= " (A) "
                Else
                    strMessung &= " (B) "
                End If
            Else
                strMessung &= " "
            End If
            lblMessung.Text = strMessung
            ' Cuvette retry as for the blank: the first failure plays a sound, and the loop ends
            ' on success, Abbrechen or Beenden.
            If chkKennung.Checked = False Then
                Application.UseWaitCursor = False
                Versuche = 0
                Do
                    If Beenden = True Then
                        Return False
                    End If
                    If CuvetteFound = False Then
                        If Versuche = 0 Then System.Media.SystemSounds.Asterisk.Play()
                        Dim strMsg As String = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                        lblMessung.Text = strMsg
                        Application.DoEvents()
                        CuvetteFound = CheckCuvette2()
                        Versuche += 1
                        If Versuche > 1000 Then
                            Versuche = 10
                        End If
                    End If
                Loop While CuvetteFound = False And Abbrechen = False And Beenden = False
                ' Beenden is tested here as well, because it can be set during the last round of the loop.
                If Abbrechen = True Or Beenden = True Then Return False
                Application.UseWaitCursor = True
            End If
            ' strMessung still holds the ProbeNr text, so this also replaces any wrong-cuvette
            ' message left on the label.
            strMessung &= MyParent._lang.GetLangVal("frmEnzyme", "gemessen")
            lblMessung.Text = strMessung
            tmpParameter = Parameter
            tmpReaktion = Reaktion
            tmpProbe = Probe
            tmpi = i
            ' 99 marks a sample step, against 0 for a blank.
            tmpj = 99
            ' CalcSampleExt reads ProbeRawREF and ProbeRawMeas for this sample, parameter and
            ' reaction, so GetSampleValue runs first.
            GetSampleValue(Probe, Parameter, Reaktion)
            Dim iRow As Integer = CalcSampleExt(Probe, Parameter, Reaktion, i)
            If iRow > -99 Then
                LastMeasurment(iRow)(Reaktion).Sample = Probe
                LastMeasurment(iRow)(Reaktion).Parameter = Parameter
                LastMeasurment(iRow)(Reaktion).Pos = i
                LastMeasurment(iRow)(Reaktion).SampleIndex = ProbenIndex
            Else
                ' Same row arithmetic as in CalcSampleExt. For example, with duplicates, sample 1
                ' at position B gives base + 2 + 2 + 1 = base + 5; without duplicates, sample 1
                ' gives base + 2.
                iRow = GetEmptyRowIndex(Parameter) + If(chkDoppel.Checked, (2 * Probe) + 2, Probe + 1) + i
                LastMeasurment(iRow)(Reaktion).Sample = -99
                LastMeasurment(iRow)(Reaktion).Parameter = -99
                LastMeasurment(iRow)(Reaktion).Pos = -99
                LastMeasurment(iRow)(Reaktion).SampleIndex = -99
            End If

            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If
            lblMessung.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            Abbrechen = False
            MyParent._Software.ShowProgressbar = False
            cmdNeuMessen.Enabled = True
            If chkKennung.Checked = True Then
                cmdWeiter.Visible = True
                cmdWeiter.Enabled = True
            End If
            System.Media.SystemSounds.Asterisk.Play()
            ' Waits for removal as in LeerWerteMessen; Beenden returns False, and Abbrechen
            ' continues.
            Do
                If Beenden Then
                    Return False
                End If
                Application.DoEvents()
                If chkKennung.Checked = False Then
                    CheckCuvette3()
                End If
            Loop While Abbrechen = False And Beenden = False

            lblMessung.Text = String.Empty

            MyParent._Software.ShowProgressbar = True
            Abbrechen = False
            Application.UseWaitCursor = False
            Return True
        Catch ex As Exception
            WriteError("Sub CalcSampleExt, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI) & ", i = " & i.ToString(CI) & ", ProbenIndex = " & ProbenIndex.ToString(CI), ex)
            Me.cmdStartUhr.Enabled = False
            Me.cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Brings the form back to its idle state once a sequence ends: copy, print and OK become
    ''' usable, and the clock controls are disabled and hidden.
    ''' </summary>
    Private Sub MessungBeenden()
        MyParent.ToolStripProgressBar1.Visible = False
        Me.cmdCopy.Enabled = True
        Me.cmdPrint.Enabled = True
        Me.cmdOK.Enabled = True
        Me.cmdStartUhr.Enabled = False
        Me.cmdStopUhr.Visible = False
    End Sub
    ''' <summary>
    ''' Runs the result formula chosen by Formel. ParameterWahl is used only by formulas 0 and 6,
    ''' where -99 means all parameters; other Formel values calculate nothing but still reset the
    ''' flags and run CheckOutOfRange.
    ''' </summary>
    Private Sub CalculateResult(ByVal ParameterWahl As Integer)
        Try
            Select Case Formel
                Case 0
                    Calculate_0(ParameterWahl)
                Case 1
                    Calculate_1()
                Case 2
                    Calculate_2()
                Case 3
                    Calculate_3()
                Case 4
                    Calculate_4()
                Case 5
                    Calculate_5()
                Case 6
                    Calculate_6(ParameterWahl)
                Case 7
                    Calculate_7()
            End Select
            IsSaved = False
            IsPrinted = False
            ' This runs after every calculation, so the red marking reflects the OutOfRange column
            ' as it stands after that calculation.
            Me.CheckOutOfRange()
        Catch ex As Exception
            WriteError("Sub CalculateResultn Pararameter = " & ParameterWahl.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Marks rows whose OutOfRange cell holds a reaction column index, that is any value above -1.
    ''' The extinction, delta and result cells are coloured red and the row's Status is set to 7.
    ''' </summary>
    Private Sub CheckOutOfRange()
        Try
            Dim row As Integer
            Dim value As Integer

            Grid1.Refresh()
            value = -1
            For row = 0 To Grid1.Rows.Count - 1
                ' A cell value that cannot be converted to Integer throws, and the Catch then ends
                ' the scan at that row.
                value = CType(Grid1.Rows(row).Cells("OutOfRange").Value, Integer)
                If value > -1 Then
                    Grid1.Rows(row).Cells("E1").Style.ForeColor = Color.Red
                    Grid1.Rows(row).Cells("E2").Style.ForeColor = Color.Red
                    Grid1.Rows(row).Cells("E3").Style.ForeColor = Color.Red
                    Grid1.Rows(row).Cells("Delta_1").Style.ForeColor = Color.Red
                    Grid1.Rows(row).Cells("Delta_2").Style.ForeColor = Color.Red
                    Grid1.Rows(row).Cells("Result").Style.ForeColor = Color.Red

                    Status(row) = 7

                End If
            Next
        Catch ex As Exception
            WriteError("Sub CheckOutOfRange", ex)
        End Try
    End Sub
    'berechnet mit der Reaktionsmatrix+Probenmatrix
    Private Function CalcSampleExt(ByVal Probe As Integer, ByVal Parameter As Integer, ByVal Reaktion As Integer, ByVal Pos As Integer) As Integer
        ' Computes one sample's extinction and stores it in its result row. Returns that row, or
        ' -99 if an exception came before the row was known.
        Dim tmpRow As Integer = -99
        Try
            ' GetFactor is fed the reference reading before CalcExt converts the sample's raw
            ' reading against ZeroRawMeas.
            GetFactor(ProbeRawREF(Probe)(Parameter)(Reaktion))

            ' Cleared after GetFactor, so only CalcExt and CheckCuvette3 below can leave the flag
            ' True for this row.
            MyParent._Geraet.OutOfRange = False


            Dim Result As Double = CalcExt(ZeroRawMeas, ProbeRawMeas(Probe)(Parameter)(Reaktion))

            ' Rows per parameter start at GetEmptyRowIndex(Parameter), with the blank positions
            ' first. With duplicates, sample 0 takes offsets 2 and 3 and sample 1 takes offsets 4
            ' and 5; without duplicates, sample p takes offset p + 1.
            tmpRow = GetEmptyRowIndex(Parameter)
            If chkDoppel.Checked Then
                tmpRow += (2 * Probe) + 2 + Pos
            Else
                tmpRow += Probe + 1 + Pos
            End If

            ' drMessErgebnis is a form field, so the chosen row stays current after this call
            ' returns.
            drMessErgebnis = dtMessErgebnis.Rows(tmpRow)

            If chkKennung.Checked = False Then
                'Pruefen der Kuevette
                CheckCuvette3()
            End If

            ' Column 5 + Reaktion holds this reaction's extinction. It is left unchanged when a
            ' stop was set during CheckCuvette3.
            If Not Abbrechen Then drMessErgebnis(5 + Reaktion) = Result
            If MyParent._Geraet.OutOfRange = True Then
                ' The column index is stored, for example 6 for reaction 1, and -1 means in range;
                ' CheckOutOfRange tests against -1.
                drMessErgebnis("OutOfRange") = 5 + Reaktion
            Else
                drMessErgebnis("OutOfRange") = -1
            End If
            Return tmpRow
        Catch ex As Exception
            WriteError("Sub CalcSampleExt, Probe = " & Probe.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI) & ", Pos = " & Pos.ToString(CI), ex)
        End Try
        Return tmpRow
    End Function
    ''' <summary>
    ''' Converts the pair in tmpVal (reference in slot 0, raw reading in slot 1) to an extinction
    ''' without writing any row. Returns -99 on an exception.
    ''' </summary>
    Private Function CalcSampleExt2() As Double
        Try
            ' Abbrechen is cleared for the calculation and restored afterwards, so a caller's stop
            ' request survives this call.
            Dim AbrechenOld As Boolean = Abbrechen
            Dim tmp As Double
            Abbrechen = False
            MyParent._Geraet.OutOfRange = False
            GetFactor(tmpVal(0))


            tmp = CalcExt(ZeroRawMeas, tmpVal(1))
            Abbrechen = AbrechenOld
            Return tmp
        Catch ex As Exception
            WriteError("Sub CalcSampleExt", ex)
            Return -99
        End Try
    End Function
    ''' <summary>
    ''' Computes one blank's extinction and stores it at row GetEmptyRowIndex(Parameter) + Pos, with
    ''' the same write and OutOfRange rules as CalcSampleExt. Returns -99 if an exception came
    ''' before the row was known.
    ''' </summary>
    Private Function CalcBlancExt(ByVal Parameter As Integer, ByVal Reaktion As Integer, ByVal Pos As Integer) As Integer
        Dim tmpRow As Integer = -99
        Try
            ' Cleared before GetFactor here, so unlike the sample path, GetFactor can also leave
            ' the flag set.
            MyParent._Geraet.OutOfRange = False
            GetFactor(LeerRawREF(Parameter)(Reaktion))
            Dim Result As Double = CalcExt(ZeroRawMeas, LeerRawMeas(Parameter)(Reaktion))
            tmpRow = GetEmptyRowIndex(Parameter) + Pos
            drMessErgebnis = dtMessErgebnis.Rows(tmpRow)

            If chkKennung.Checked = False Then
                'Pruefen der Kuevette
                CheckCuvette3()
            End If
            If Not Abbrechen Then drMessErgebnis(5 + Reaktion) = Result
            If MyParent._Geraet.OutOfRange = True Then
                drMessErgebnis("OutOfRange") = 5 + Reaktion
            Else
                drMessErgebnis("OutOfRange") = -1
            End If

            Return tmpRow
        Catch ex As Exception
            WriteError("Sub CalcBlancExt, Parameter = " & Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI) & ", Pos = " & Pos.ToString(CI), ex)
        End Try
        Return tmpRow
    End Function
    ''' <summary>
    ''' Formula 0 calls the one-argument Formel_0 per parameter and then the two-argument one per
    ''' sample. -99 covers every parameter in ascending order, and any other value covers only that
    ''' parameter.
    ''' </summary>
    Private Sub Calculate_0(ByVal ParameterWahl As Integer)
        Dim Probe As Integer = 0, Parameter As Integer = 0

        If ParameterWahl = -99 Then
            For Parameter = 0 To AnzahlParameter - 1
                Formel_0(Parameter)
                For Probe = 0 To AnzahlProben - 1
                    Formel_0(Probe, Parameter)
                Next
            Next
        Else
            Formel_0(ParameterWahl)
            For Probe = 0 To AnzahlProben - 1
                Formel_0(Probe, ParameterWahl)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Formula 1 takes no parameter: Formel_1() runs once, and then once for each sample.
    ''' </summary>
    Private Sub Calculate_1()
        Dim Probe As Integer = 0
        Formel_1()
        For Probe = 0 To AnzahlProben - 1
            Formel_1(Probe)
        Next

    End Sub
    ''' <summary>
    ''' Formula 2 works on parameter 0 only and has no separate blank call.
    ''' </summary>
    Private Sub Calculate_2()
        Dim Probe As Integer = 0, Parameter As Integer = 0

        For Probe = 0 To AnzahlProben - 1
            Formel_2(Probe, Parameter)
        Next
    End Sub
    ''' <summary>
    ''' Formula 3 works on parameter 0 only: first the parameter-level call, then one call per
    ''' sample.
    ''' </summary>
    Private Sub Calculate_3()
        Dim Probe As Integer = 0, Parameter As Integer = 0

        Formel_3(Parameter)
        For Probe = 0 To AnzahlProben - 1
            Formel_3(Probe, Parameter)
        Next
    End Sub
    ''' <summary>
    ''' Formula 4 follows the same pattern as formula 3 on parameter 0.
    ''' </summary>
    Private Sub Calculate_4()
        Dim Probe As Integer = 0, Parameter As Integer = 0

        Formel_4(Parameter)
        For Probe = 0 To AnzahlProben - 1
            Formel_4(Probe, Parameter)
        Next
    End Sub
    Private Sub Calculate_5()
        Dim Probe As Integer = 0, Parameter As Integer = 0

        ' Formula 5 takes each parameter with its own factor F1 to F3.
        For Parameter = 0 To AnzahlParameter - 1
            For Probe = 0 To AnzahlProben - 1
                Formel_5(Probe, Parameter)
            Next
        Next
    End Sub
    Private Sub Calculate_6(ByVal ParameterWahl As Integer)
        Dim Probe As Integer = 0, Parameter As Integer = 0

        ' Formel_6(ParameterWahl) sets the blank differences (-99 or 0) and those of the first
        ' sample block (-99 or 1). Parameter 0 then stores dESacc per sample, which parameter 1
        ' needs, so -99 runs the parameters in ascending order.
        Formel_6(ParameterWahl)
        If ParameterWahl = -99 Then
            For Parameter = 0 To AnzahlParameter - 1
                For Probe = 0 To AnzahlProben - 1
                    Formel_6(Probe, Parameter)
                Next
            Next
        Else
            For Probe = 0 To AnzahlProben - 1
                Formel_6(Probe, ParameterWahl)
            Next
        End If
    End Sub
    Private Sub Calculate_7()
        ' Formula 7 works on the pairs of the starch layouts: every even row is a blank and the
        ' row after it its sample.
        For Row As Integer = 0 To dtMessErgebnis.Rows.Count - 2 Step 2
            Formel_7(Row)
        Next
    End Sub
End Class
