' Runs an enzyme measurement on the photometer for this form: a zero reading, then blank and
' sample readings for each reaction, with timed waits between reactions and optional control
' re-measurements that can change grid values. EnzymmessungA is the entry point. It calls
' StartMessung to take the zero value and size the raw-data arrays, then loops reactions,
' parameters and samples, moving the grid selection with SetGridFocus, and waits with StoppUhr.
' KontrollMessung uses GetZeile to find rows whose UseControl cell is set, measures them again and
' passes each new extinction to CheckDifference or CheckDifference2. Those two show a dialog and
' act on its result. Operator and timer waits are busy loops around Application.DoEvents that end
' when Abbrechen, StartWatch or StopWait becomes true, so the form stays responsive while the run
' is in progress.
Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Timer Ereignis

    Private Function StartMessung() As Boolean
        Dim MeldungsText As String

        Try
            'reset button status
            MeldungsText = String.Empty
            ' Abbrechen is cleared first so that a true value left from an earlier run cannot end
            ' the first manual wait loop at once.
            Abbrechen = False

            'stop barcode reader temporary
            MeldungsText = MyParent._Com1.StopBarCode()
            ' The photometer connection is checked right after the barcode reader is stopped. If
            ' Status is false, the run aborts with an error box, and the False result makes
            ' EnzymmessungA call HaltMeasurement.
            If MyParent._Com1.Status = False Then
                MeldungsText = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(MeldungsText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return False
            End If

            'check if cuvette exists in photometer
            CheckCuvette()

            lblMessung.Text = MyParent._lang.GetLangVal("frmUVIS", "MenuNeuNull") & " !"

            ' With chkLuft checked, the zero value is taken at once and must then pass
            ' CheckCuvette4. Otherwise a zero cuvette is inserted, measured and removed, either by
            ' the photometer or by hand.
            If Not chkLuft.Checked Then
                lblMessung.Text = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen3")
                ' With chkKennung checked, cuvettes are handled by hand. cmdWeiter is shown and
                ' DoEvents is pumped until Abbrechen turns true. Without DoEvents the UI would
                ' freeze and the flag could never change.
                If Not chkKennung.Checked Then
                    If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then
                        System.Media.SystemSounds.Hand.Play()
                        Return False
                    End If
                Else
                    cmdWeiter.Visible = True
                    Abbrechen = False
                    Do Until Abbrechen = True
                        Application.DoEvents()
                    Loop
                    cmdWeiter.Visible = False
                End If

                lblMessung.Text = MyParent._lang.GetLangVal("frmEnzyme", "NullWert")
                ' The cuvette reported by the photometer is stored before CheckCuvette2 runs. That
                ' check only runs when the cuvette was inserted by the photometer.
                FirstCuvette = MyParent._Com1.GetCuvette()
                If Not chkKennung.Checked Then
                    If Not CheckCuvette2() Then
                        System.Media.SystemSounds.Hand.Play()
                        MeldungsText = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                        MessageBox.Show(MeldungsText, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        ' Every error exit here turns the wait cursor off, because no later code
                        ' on this path would reset it.
                        Application.UseWaitCursor = False
                        Return False
                    End If
                End If
                ' Abbrechen is reset right before GetZeroValue so a press of cmdWeiter during the
                ' manual wait does not carry into the reading.
                Abbrechen = False
                GetZeroValue()
                lblMessung.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                If Not chkKennung.Checked Then
                    ' If the photometer fails to remove the zero cuvette, the run stops before any
                    ' sample arrays are set up.
                    If Not MyParent.RemoveCuvetteFromPhotometer() Then
                        System.Media.SystemSounds.Hand.Play()
                        Return False
                    End If
                Else
                    cmdWeiter.Visible = True
                    Abbrechen = False
                    Do Until Abbrechen = True
                        Application.DoEvents()
                    Loop
                    cmdWeiter.Visible = False
                End If
            Else
                Abbrechen = False
                GetZeroValue()
                If Not CheckCuvette4() Then
                    Return False
                End If
            End If

            ' Double determination doubles the sample slots. For example, AnzahlProben = 3 gives
            ' ProbeRawMeas indices 0 to 5. Each slot holds AnzahlParameter arrays of
            ' AnzahlReaktionen readings, and dESacc gets two values per slot. The blank arrays are
            ' doubled to 2 * AnzahlParameter entries.
            If chkDoppel.Checked Then
                ReDim ProbeRawMeas(2 * AnzahlProben - 1)
                ReDim ProbeRawREF(2 * AnzahlProben - 1)
                ReDim dESacc(2 * AnzahlProben - 1)
                For j As Integer = 0 To 2 * AnzahlProben - 1
                    ReDim ProbeRawMeas(j)(AnzahlParameter - 1)
                    ReDim ProbeRawREF(j)(AnzahlParameter - 1)
                    For k As Integer = 0 To AnzahlParameter - 1
                        ReDim ProbeRawMeas(j)(k)(AnzahlReaktionen - 1)
                        ReDim ProbeRawREF(j)(k)(AnzahlReaktionen - 1)
                    Next k
                    ReDim dESacc(j)(1)
                Next j
                ReDim LeerRawREF(2 * AnzahlParameter - 1)
                ReDim LeerRawMeas(2 * AnzahlParameter - 1)
                For j As Integer = 0 To 2 * AnzahlParameter - 1
                    ReDim LeerRawMeas(j)(AnzahlReaktionen - 1)
                    ReDim LeerRawREF(j)(AnzahlReaktionen - 1)
                Next j
            Else
                ' Single determination uses one slot per sample and one blank slot per parameter.
                ' ReDim without Preserve replaces the old arrays, so readings from an earlier run
                ' are not carried over.
                ReDim ProbeRawMeas(AnzahlProben - 1)
                ReDim ProbeRawREF(AnzahlProben - 1)
                ReDim dESacc(AnzahlProben - 1)
                For j As Integer = 0 To AnzahlProben - 1
                    ReDim ProbeRawMeas(j)(AnzahlParameter - 1)
                    ReDim ProbeRawREF(j)(AnzahlParameter - 1)
                    ReDim dESacc(j)(1)
                    For k As Integer = 0 To AnzahlParameter - 1
                        ReDim ProbeRawMeas(j)(k)(AnzahlReaktionen - 1)
                        ReDim ProbeRawREF(j)(k)(AnzahlReaktionen - 1)
                    Next k
                Next j
                ReDim LeerRawREF(AnzahlParameter - 1)
                ReDim LeerRawMeas(AnzahlParameter - 1)
                For j As Integer = 0 To AnzahlParameter - 1
                    ReDim LeerRawMeas(j)(AnzahlReaktionen - 1)
                    ReDim LeerRawREF(j)(AnzahlReaktionen - 1)
                Next j
            End If
            LeerRawMeas.Initialize()
            ProbeRawMeas.Initialize()
            LeerRawREF.Initialize()
            ProbeRawREF.Initialize()
            dESacc.Initialize()
            lblMessung.Text = String.Empty
        Catch ex As Exception
            ' Failures are logged. The start button is disabled and the stop button hidden so the
            ' clock cannot be used after a broken setup.
            WriteError("Function StartMessung", ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
            Return False
        End Try

        lblMessung.Text = String.Empty

        Return True

    End Function

    Private Sub StoppUhr(ByVal Zeit As Integer, ByVal Pos As Integer, ByVal ForceClock As Boolean, ByVal AdString As String)
        'Hinweis: Zeit ist in Millisekunden !
        Dim Hint As String
        Dim Uhrzeit As Integer
        Dim WaitTime As Integer

        Try
            ' The method leaves quietly if the form is already closed or the timer object is
            ' missing, because both are used below.
            If Me.IsDisposed Then Exit Sub
            If Uhr Is Nothing Then Exit Sub
            cmdStartUhr.Enabled = True
            Hint = String.Empty
            ' Zeit is normalised to milliseconds. The values 2 and 5 become 120000 and 300000. Any
            ' other value from 1 to 15 is read as minutes, so 10 becomes 600000. Values of 16 and
            ' above are kept as milliseconds, and 0 or less skips the whole wait.
            If Zeit = 2 Then Zeit = 120000
            If Zeit = 5 Then Zeit = 300000
            If Zeit >= 1 And Zeit < 16 Then
                Zeit = Zeit * 60 * 1000
            End If

            'wenn Zeit > als 0
            If Zeit > 0 Then
                'und benutzer will hinweis sehen
                If chkUhr.Checked = False And ForceClock = False Then
                    StartWatch = False
                    ' With no AdString, the hint is numbered from Pos, so Pos 0 gives "1.  "
                    ' followed by the two hint texts. With an AdString, its parentheses are
                    ' removed and the text is used as the hint's prefix.
                    If AdString = String.Empty Then
                        'dann standart nachricht
                        Hint = (1 + Pos).ToString(CI) & ".  " & MyParent._lang.GetLangVal("frmEnzyme", "StopHint1") & " " & MyParent._lang.GetLangVal("frmEnzyme", "StopHint2")
                    Else
                        'ansonsten nachricht wie gesendet
                        AdString = AdString.Replace("(", String.Empty)
                        AdString = AdString.Replace(")", String.Empty)
                        Hint = AdString & ":  " & MyParent._lang.GetLangVal("frmEnzyme", "StopHint2")
                    End If
                    'nachricht anzeigen
                    showHinweis(Hint)
                    ' This prompt is shown only when chkUhr is unchecked and ForceClock is false.
                    ' The loop waits until StartWatch turns true, and it also ends if the form is
                    ' disposed, so closing the form cannot leave it spinning.
                    Do Until StartWatch = True Or Me.IsDisposed = True
                        Application.DoEvents()
                    Loop
                    StartWatch = False
                    'nachricht verstecken
                    hideHinweis()
                End If

                'uhr starten
                cmdStopUhr.Visible = True
                cmdStartUhr.Enabled = False

                ' The timer runs with the full wait as its interval. The countdown loop below ends
                ' only when StopWait becomes true, and this method never sets StopWait to true
                ' itself.
                Uhr.Interval = Zeit
                Uhr.Enabled = True
                lblMessung.Text = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & (Pos + 1).ToString(CI) & " " & MyParent._lang.GetLangVal("frmEnzyme", "gemessen")

                ' The countdown counts whole seconds. For Zeit = 120000, WaitTime starts at 120
                ' and drops by one each time at least 1000 ms of TickCount have passed, and the
                ' label shows Get_Time_String of the remaining value.
                Uhrzeit = Environment.TickCount
                WaitTime = CInt(Zeit / 1000)
                frmUVIS.Sleep(400)
                ' StopWait is cleared only after the timer has been enabled and the short sleep
                ' has passed, and just before the loop starts watching it.
                StopWait = False
                '   watch loop, 1000 ms, wenn  Uhrzeit cl Start > Wartezeit
                Do While StopWait = False

                    System.Windows.Forms.Application.DoEvents()
                    If Environment.TickCount - Uhrzeit >= 1000 Then

                        WaitTime = WaitTime - 1
                        Uhrzeit = Environment.TickCount

                        Hint = MyParent._lang.GetLangVal("frmEnzyme", "NextMeasurement") & " " & Get_Time_String(WaitTime) & " Min"
                        lblMessung.Text = Hint
                        lblMessung.Refresh()
                    End If

                Loop

                ' uhr stoppen und ton beim erreichen der wartezeit
                System.Media.SystemSounds.Exclamation.Play()

            End If

        Catch ex As Exception
            ' The log entry includes all four arguments so that a failed wait can be traced to its
            ' caller's values.
            WriteError("Sub StoppUhr, Zeit = " & Zeit.ToString(CI) & ", Pos = " & Pos.ToString(CI) & ", ForceClock = " & ForceClock.ToString(CI) & ", AdString = " & AdString, ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
        End Try

    End Sub

    ''' <summary>
    ''' Type 0 re-measures rows found by GetZeile's sample-only layout and checks them against
    ''' column 5. Any other Type uses rows below each parameter's blank row and column 6. Parameter
    ''' -99 covers several parameters, and any other value covers that one parameter only.
    ''' </summary>
    Private Sub KontrollMessung(ByVal Type As Integer, ByVal Parameter As Integer, ByVal Zeit As Integer)
        Dim Row As Integer
        Dim Parameter1 As Integer
        Dim Parameter2 As Integer
        Dim ProbenName As String
        Dim Text As String
        Dim MsgString As String
        Dim strMsg As String

        MsgString = " " & MyParent._lang.GetLangVal("frmEnzyme", "Kontrolle")
        ProbenName = String.Empty

        Parameter1 = 0
        Parameter2 = 0
        ' When the temporary protocol is enabled, every step of the control run is written to
        ' tmpProtokol for later inspection.
        If UseTempProtokoll = True Then
            tmpProtokol.Append("Kontrollmessung gestartet." & vbNewLine)
            tmpProtokol.Append("Type = " & Type.ToString(CI) & vbNewLine)
            tmpProtokol.Append("Parameter = " & Parameter.ToString(CI) & vbNewLine)
            tmpProtokol.Append("Zeit = " & Zeit.ToString(CI) & vbNewLine)
        End If
        ' For -99 the range is 0 to AnzahlParameter - 1. It narrows to parameter 0 when
        ' chkNurErsterParameter is visible and checked and list entry 27 is selected, the same
        ' rule EnzymmessungA applies to samples.
        Select Case Parameter
            Case -99
                Parameter1 = 0
                Parameter2 = AnzahlParameter - 1
                If chkNurErsterParameter.Checked = True And chkNurErsterParameter.Visible = True Then
                    If lstTest.SelectedIndex = 27 Then
                        Parameter2 = Parameter1
                    End If
                End If
            Case Else
                Parameter1 = Parameter
                Parameter2 = Parameter
        End Select

        Try
            ' The control wait goes through StoppUhr with MsgString as AdString, so the prompt
            ' shows the control text instead of a sample number. Zeit = 2 means two minutes.
            showHinweis(MsgString)
            StoppUhr(Zeit, 0, False, MsgString)
            hideHinweis()
            For iParameter As Integer = Parameter1 To Parameter2
                ' Parameters 0 to 2 take their sample name from drTestDaten columns 15 to 17. Any
                ' higher index keeps the name of the previous parameter.
                Select Case iParameter
                    Case 0
                        ProbenName = drTestDaten(15).ToString
                    Case 1
                        ProbenName = drTestDaten(16).ToString
                    Case 2
                        ProbenName = drTestDaten(17).ToString
                End Select

                For Probe As Integer = 0 To AnzahlProben - 1
                    For i As Integer = 0 To Ende
                        Row = GetZeile(Type, Probe + 1, i, iParameter)
                        ' Only rows whose UseControl cell is true are measured again.
                        ' CheckDifference and CheckDifference2 set or clear that flag after each
                        ' reading.
                        If CBool(Grid1.Rows(Row).Cells("UseControl").Value) = True Then
                            Text = MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen") & (Probe + 1).ToString(CI) & " " & ProbenName
                            ' With chkDoppel checked, i = 0 is labelled A and any other i is
                            ' labelled B, matching the two rows per sample in GetZeile.
                            If chkDoppel.Checked Then
                                If i = 0 Then
                                    Text = Text & " (A)"
                                Else
                                    Text = Text & " (B)"
                                End If
                            End If

                            Text = Text & MsgString
                            lblMessung.Text = Text

                            If chkKennung.Checked = False Then
                                ' If the photometer cannot insert a cuvette, the whole control run
                                ' ends and later rows are not measured.
                                If Not MyParent.InsertSampleCuvetteInPhotometer(False) Then
                                    System.Media.SystemSounds.Hand.Play()
                                    Exit Sub
                                End If
                            Else
                                cmdWeiter.Visible = True
                                Abbrechen = False
                                Do Until Abbrechen = True
                                    Application.DoEvents()
                                Loop
                                cmdWeiter.Visible = False
                            End If

                            If chkKennung.Checked = False Then
                                If Not CheckCuvette2() Then
                                    System.Media.SystemSounds.Hand.Play()
                                    strMsg = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                                    MessageBox.Show(strMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                    Application.UseWaitCursor = False
                                    Exit Sub
                                End If
                            End If

                            Text = MyParent._lang.GetLangVal("frmEnzyme", "ProbeNr") & " " & (Probe + 1).ToString(CI) & " " & MyParent._lang.GetLangVal("frmEnzyme", "gemessen")
                            If chkDoppel.Checked Then
                                If i = 0 Then
                                    Text = Text & " (A)"
                                Else
                                    Text = Text & " (B)"
                                End If
                            End If
                            Text = Text & MsgString
                            lblMessung.Text = Text
                            Abbrechen = False
                            GetSampleValue()
                            ' The progress bar advances once per control reading and wraps to 0
                            ' once it has reached its maximum.
                            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                                MyParent.ToolStripProgressBar1.Value += 1
                            Else
                                MyParent.ToolStripProgressBar1.Value = 0
                            End If

                            lblMessung.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                            System.Media.SystemSounds.Asterisk.Play()
                            If chkKennung.Checked = False Then
                                ' A failed removal only beeps and the loop goes on, unlike a
                                ' failed insert, which ends the control run.
                                If Not MyParent.RemoveCuvetteFromPhotometer(False) Then
                                    System.Media.SystemSounds.Hand.Play()
                                End If
                            Else
                                cmdWeiter.Visible = True
                                Abbrechen = False
                                Do Until Abbrechen = True
                                    System.Windows.Forms.Application.DoEvents()
                                Loop
                                cmdWeiter.Visible = False
                            End If

                            lblMessung.Text = String.Empty

                            ' The new extinction from CalcSampleExt2 is compared with the stored
                            ' grid value. Type 0 uses column 5 and other types use column 6.
                            If Type = 0 Then
                                Call CheckDifference(CalcSampleExt2(), Row)
                            Else
                                Call CheckDifference2(CalcSampleExt2(), Row, iParameter)
                            End If
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            WriteError("Sub KontrollMessung, Type = " & Type.ToString(CI) & ", Parameter = " & Parameter.ToString(CI) & ", Zeit = " & Zeit.ToString(CI), ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
        End Try


    End Sub

    Private Sub CheckDifference(ByVal Ext As Double, ByVal Zeile As Integer)     'zeile ist immer die zeile mit leerwert und die darauf folgende zeile
        Dim ekv As Double
        Dim ReplaceValue As Boolean


        Try
            ' Column 5 holds the earlier extinction E0. The protocol records the absolute
            ' difference, so E0 = 0.512 and Ext = 0.498 log Delta = 0.014.
            ekv = CDbl(Grid1.Rows(Zeile).Cells(5).Value)
            If UseTempProtokoll = True Then
                tmpProtokol.Append("CheckDifference gestartet." & vbNewLine)
                tmpProtokol.Append("E0 = " & ekv.ToString(CI) & vbNewLine)
                tmpProtokol.Append("Ext = " & Ext.ToString(CI) & vbNewLine)
                tmpProtokol.Append("Delta = " & Math.Abs(ekv - Ext).ToString(CI) & vbNewLine)
            End If

            ' An out-of-range reading beeps and marks the cell red, but the dialog is still shown
            ' and the value can still be taken.
            If MyParent._Geraet.OutOfRange = True Then
                System.Media.SystemSounds.Hand.Play()
                Grid1.Rows(Zeile).Cells(5).Style.ForeColor = Color.Red
                If UseTempProtokoll = True Then
                    tmpProtokol.Append("Out_Of_Range = True" & vbNewLine)
                End If
            End If

            ' The dialog is modal and is given both parent forms, E0, the new Ext, a fixed Delta
            ' of 0.01 and the sample name from column 0. Its choice is read afterwards through
            ' GetControleResult.
            Using dlg As New frmEnzymeKontrolle
                dlg.SetMyParent = MyParent
                dlg.SetMyParent2 = Me
                dlg.E0 = ekv
                dlg.Ext = Ext
                dlg.Delta = 0.01
                dlg.lblSampleName.Text = Grid1.Rows(Zeile).Cells(0).Value.ToString
                dlg.ShowDialog()
            End Using

            ReplaceValue = True

            ' Result 1 keeps the control flag and takes the new value. Result 2 clears the flag
            ' and takes the new value. Result 3 keeps the flag and the old value, and result 4
            ' clears the flag and keeps the old value. Any other result leaves the flag as it is
            ' and replaces the value.
            Select Case GetControleResult
                Case 1
                    Grid1.Rows(Zeile).Cells("UseControl").Value = True
                Case 2
                    Grid1.Rows(Zeile).Cells("UseControl").Value = False
                Case 3
                    Grid1.Rows(Zeile).Cells("UseControl").Value = True
                    ReplaceValue = False
                Case 4
                    Grid1.Rows(Zeile).Cells("UseControl").Value = False
                    ReplaceValue = False
            End Select

            If ReplaceValue = True Then Grid1.Rows(Zeile).Cells(5).Value = Ext
            Grid1.Invalidate()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub SetGridFocus, Ext = " & Ext.ToString(CI), ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
        End Try
    End Sub

    Private Sub CheckDifference2(ByVal Ext As Double, ByVal Zeile As Integer, ByVal Parameter As Integer) 'zeile ist immer die zeile mit leerwert und die darauf folgende zeile
        Dim ekv As Double
        Dim ReplaceValue As Boolean

        Try
            ' This works like CheckDifference, but it compares and replaces column 6 and logs the
            ' parameter. An out-of-range reading is marked red but is not written to the protocol
            ' here.
            ekv = CDbl(Grid1.Rows(Zeile).Cells(6).Value)
            If UseTempProtokoll = True Then
                tmpProtokol.Append("CheckDifference2 gestartet." & vbNewLine)
                tmpProtokol.Append("E0 = " & ekv.ToString(CI) & vbNewLine)
                tmpProtokol.Append("Ext = " & Ext.ToString(CI) & vbNewLine)
                tmpProtokol.Append("Delta = " & Math.Abs(ekv - Ext).ToString(CI) & vbNewLine)
            End If
            If MyParent._Geraet.OutOfRange = True Then
                System.Media.SystemSounds.Hand.Play()
                Grid1.Rows(Zeile).Cells(6).Style.ForeColor = Color.Red
            End If


            Using dlg As New frmEnzymeKontrolle
                dlg.SetMyParent = MyParent
                dlg.SetMyParent2 = Me
                dlg.E0 = ekv
                dlg.Ext = Ext
                dlg.Delta = 0.01
                dlg.lblSampleName.Text = Grid1.Rows(Zeile).Cells(0).Value.ToString
                dlg.ShowDialog()
            End Using

            ReplaceValue = True

            ' The result codes have the same meaning as in CheckDifference. The UseControl flag
            ' decides whether the next KontrollMessung pass measures this row again.
            Select Case GetControleResult
                Case 1
                    Grid1.Rows(Zeile).Cells("UseControl").Value = True
                Case 2
                    Grid1.Rows(Zeile).Cells("UseControl").Value = False
                Case 3
                    Grid1.Rows(Zeile).Cells("UseControl").Value = True
                    ReplaceValue = False
                Case 4
                    Grid1.Rows(Zeile).Cells("UseControl").Value = False
                    ReplaceValue = False
            End Select

            If ReplaceValue = True Then Grid1.Rows(Zeile).Cells(6).Value = Ext
            Grid1.Invalidate()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub CheckDifference2, Parameter = " & Parameter.ToString(CI) & ", Ext = " & Ext.ToString(CI), ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
        End Try

    End Sub

    ''' <summary>
    ''' Probe arrives 1-based from KontrollMessung. For Type 0, Ende = 0 gives the row Probe itself,
    ''' and otherwise the row is 2 * Probe + Pos, so Probe 2 with Pos 1 gives row 5.
    ''' </summary>
    Private Function GetZeile(ByVal Type As Integer, ByVal Probe As Integer, ByVal Pos As Integer, ByVal Parameter As Integer) As Integer

        Try
            Dim ReturnValue As Integer = 0
            If Type = 0 Then
                If Ende = 0 Then
                    ReturnValue = Probe
                Else
                    ReturnValue = 2 * Probe
                    If Pos = 1 Then ReturnValue += 1
                End If
            Else
                ' For other types, the offset is counted from the parameter's blank row. Because
                ' Probe is at least 1, the result lands after the blanks: a blank at 10 with
                ' double rows, Probe 1 and Pos 0 gives row 12, the same row SetGridFocus selects
                ' for the zero-based sample 0.
                ReturnValue = GetEmptyRowIndex(Parameter)
                If Ende = 0 Then
                    ReturnValue = ReturnValue + (Probe + Pos)
                Else
                    ReturnValue = ReturnValue + (2 * Probe + Pos)
                End If
            End If
            Return ReturnValue
        Catch ex As Exception
            WriteError("Function GetZeile, Type = " & Type.ToString(CI) & ", Probe = " & Probe.ToString(CI), ex)
            ' On error, row 0 is returned, so the caller works on the first grid row instead of
            ' failing.
            Return 0
        End Try

    End Function

    Private Sub SetGridFocus(ByVal Parameter As Integer, ByVal i As Integer, ByVal Probe As Integer)

        Try
            If Me.IsDisposed Then Exit Sub
            ' Probe -99 selects the blank row plus i, which is blank A or B. For samples with
            ' double rows the index is the blank row + 2 * Probe + 2 + i, so blank 10, Probe 1 and
            ' i 1 give row 15. Single rows use the blank row + Probe + 1 + i.
            Dim index As Integer = GetEmptyRowIndex(Parameter)
            If Probe = -99 Then
                index = index + i
            Else
                If chkDoppel.Checked Then
                    index = index + (2 * Probe + 2 + i)
                Else
                    index = index + (Probe + 1 + i)
                End If
            End If
            ' An index past the last grid row is ignored, so the selection and LastRowIndex simply
            ' stay as they were.
            If index < Grid1.Rows.Count Then
                If Grid1.Rows(index) IsNot Nothing Then
                    Grid1.Rows(index).Cells(0).Selected = True
                    LastRowIndex = index
                End If
            End If
        Catch ex As Exception
            WriteError("Sub SetGridFocus, Parameter = " & Parameter.ToString(CI) & ", i = " & i.ToString(CI) & ", Probe = " & Probe.ToString(CI), ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            Application.UseWaitCursor = False
        End Try

    End Sub

    Public Sub EnzymmessungA()
        Dim iReaktion As Integer
        Dim iParameter As Integer
        Dim iProbe As Integer
        Dim ImpfProben As Integer
        Dim i As Integer
        Dim j As Integer
        Dim MMWartezeit As Integer

        Try
            If Me.IsDisposed Then Exit Sub
            ' If the zero measurement fails, the measurement is halted and no reaction is started.
            If Not StartMessung() Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            iReaktion = 0
            iProbe = 0
            iParameter = 0
            ' The wait time is read once. A value above 0 is required for the repeated control
            ' measurement after reaction 1.
            MMWartezeit = GetWaitTime()
            ImpfProben = 0

            For iReaktion = 0 To AnzahlReaktionen - 1

                ' For Formel 6, reaction index 2 starts at parameter 1, so parameter 0 gets
                ' neither a blank nor a sample reading in that reaction.
                If iReaktion = 2 And Formel = 6 Then ImpfProben = 1 Else ImpfProben = 0
                Abbrechen = False

                For iParameter = ImpfProben To AnzahlParameter - 1

                    Abbrechen = False
                    ' Each parameter gets Ende + 1 blank readings. OutOfRange is cleared before
                    ' each one so the flag reflects only the current reading.
                    For j = 0 To Ende
                        Abbrechen = False
                        SetGridFocus(iParameter, j, -99)
                        MyParent._Geraet.OutOfRange = False
                        ' Any Exit Sub inside these loops returns before the result calculation
                        ' and before MessungBeenden at the end of the method.
                        If Not LeerWerteMessen(iReaktion, iParameter, j, 0) Then Exit Sub

                        If Beenden Or Abbrechen Then Exit Sub
                    Next

                    If Beenden Or Abbrechen Then Exit Sub
                Next

                Abbrechen = False

                For iProbe = 0 To AnzahlProben - 1

                    'EnzymmessungA benötigt einen Imppuffer
                    If iReaktion = 2 And Formel = 6 Then
                        ImpfProben = 1
                    Else
                        ImpfProben = 0
                    End If

                    ' j is reused as the upper parameter bound. It narrows to parameter 0 under
                    ' the same checkbox and list-entry rule that KontrollMessung uses.
                    If chkNurErsterParameter.Checked = True And chkNurErsterParameter.Visible = True Then
                        If lstTest.SelectedIndex = 27 Then
                            j = 0
                        Else
                            j = AnzahlParameter - 1
                        End If
                    Else
                        j = AnzahlParameter - 1
                    End If

                    For iParameter = ImpfProben To j

                        Abbrechen = False
                        For i = 0 To Ende
                            Abbrechen = False

                            SetGridFocus(iParameter, i, iProbe)
                            If Not ProbenWerteMessen(iProbe, iReaktion, iParameter, i, 0) Then
                                Exit Sub
                            End If

                            If Beenden Or Abbrechen Then Exit Sub
                        Next
                        If Beenden Or Abbrechen Then Exit Sub
                    Next
                    If Beenden Or Abbrechen Then Exit Sub
                Next
                If UseTempProtokoll = True Then
                    tmpProtokol.Append("Sub EnzymmessungA" & vbNewLine)
                    tmpProtokol.Append("iReaktion = " & iReaktion.ToString(CI) & vbNewLine)
                    tmpProtokol.Append("TestID = " & TestID.ToString(CI) & vbNewLine)
                End If
                ' After the first reaction, tests 23 and 24 get one Type 0 control pass for
                ' parameter 0, after a two-minute wait.
                If iReaktion = 0 AndAlso (Me.TestID = 24 Or Me.TestID = 23) Then
                    If UseTempProtokoll = True Then
                        tmpProtokol.Append("vor Kontrollmessung" & vbNewLine)
                    End If
                    KontrollMessung(0, 0, 2)
                    If UseTempProtokoll = True Then
                        tmpProtokol.Append("nach Kontrollmessung" & vbNewLine)
                    End If
                End If


                ' After the second reaction, when chkKontrolle is checked, control passes over all
                ' parameters repeat until CountControle returns less than 1 or Beenden is set.
                If iReaktion = 1 And chkKontrolle.Checked = True And MMWartezeit > 0 Then
                    Do
                        KontrollMessung(1, -99, MMWartezeit)
                        If Beenden = True Then Exit Do
                    Loop Until CountControle() < 1
                End If

                If Beenden Then Exit Sub
                ' The reaction's wait goes through StoppUhr's minute conversion, and iReaktion
                ' numbers the prompt, so reaction 0 shows "1.".
                StoppUhr(Wartezeit(iReaktion), iReaktion, False, String.Empty)
                lblMessung.Text = String.Empty
                If Beenden Then Exit Sub

            Next

            ' The saved and printed flags are reset only after every reaction has finished,
            ' because the results and the protocol are rebuilt here for all parameters.
            IsSaved = False
            IsPrinted = False
            CalculateResult(-99)
            CreateProtokoll(True)
            IsCalculated = True
        Catch ex As Exception
            WriteError("Sub EnzymmessungA", ex)
            cmdStartUhr.Enabled = False
            cmdStopUhr.Visible = False
            MyParent.HaltMeasurement(True)
        End Try

        ' This call runs both after a normal finish and after a caught exception, but not after an
        ' early Exit Sub.
        MessungBeenden()
    End Sub

End Class
