' Pauses and resumes an autosampler measurement run, using the shared PauseType value on
' MyParent._Software to tell the two apart. The first click, once confirmed, stores a positive
' code for the chosen method kind (1 Standard, 2 Color, 3 MultiWL, 4 Scan), shows the play icon
' and locks Stop and OK. A later click, while Is_Online is 12, waits for a cuvette reading and
' checks the device connection. It then sets PauseType to -99 and calls Init(False) before handing
' PosWeiter and Ende to the matching Measure routine. The selection handlers pass any non-blank
' control to MyParent.SetControlWindow.
Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ' Status-Variable für Verbindungstest mit dem Gerät
    ' Bei true läuft zurzeit eine Messung!

#End Region

    Private Sub cmdPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPause.Click

        Dim WeiterAusPause As Integer
        Dim Atemp As Integer
        Dim Message As String

        Try
            ' A positive PauseType marks a paused run, so this branch resumes it; zero or below
            ' falls through to the pause request further down.
            If MyParent._Software.PauseType > 0 Then 'Falls Weiter gedrückt, Weitermessen

                ' Only a run started by the autosampler (state 12) is resumed; in any other state
                ' PauseType stays positive, so the form remains paused.
                If OnlineFenster.Is_Online = 12 Then ' offline 0, online 1, manuell gestartet 11, Autosampler gestartet 12

                    ' letzte Cell checken
                    LastCell = MyParent._Com1.GetCuvette 'TEST Physik
                    ' A reading of "0" or blank counts as no cuvette present, so the user is
                    ' warned and the changer is polled again until a positive value comes back.
                    If LastCell = "0" Or LastCell.Trim = String.Empty Then
                        Dim q As Integer = 0

                        ' The loop asks at most five times: q reaches 5 on the fifth pass, and if
                        ' that reading shows no cuvette the click ends without resuming. PauseType,
                        ' the play icon and the disabled buttons then stay as they were.
                        Do
                            Message = MyParent._lang.GetLangVal("frmProbenwechsler", "KeineKuevetteNachPause")
                            MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                            ' letzte Cell checken
                            LastCell = MyParent._Com1.GetCuvette 'TEST Physik
                            ' A reading of "14" is treated like "0", so it keeps the loop waiting.
                            If LastCell = "14" Then LastCell = "0"
                            q = q + 1
                            If q > 4 AndAlso Val(LastCell) <= 0 Then Exit Sub

                        Loop While Val(LastCell) <= 0
                    End If

                    ' The pause icon is shown before the connection test; if that test fails,
                    ' SetPauseButton_Start puts the play icon back.
                    SetPauseButton_Pause()

                    Atemp = 0

                    ' Atemp goes from 0 to 5 on the first failed check and the loop exits at once,
                    ' so CheckConnection runs only once; if it succeeds at once, Atemp stays 0.
                    Do While (MyParent.CheckConnection(sender, e) = False) 'Kontrolliert Verbindung zum Gerät
                        Atemp = Atemp + 5 'Verhindert mehrfaches Erscheinen der MessageBox
                        If Atemp = 5 Then 'Falls keine Verbindung kann es sein, dass ein Restaurieren erfolgen muss
                            Exit Do
                        End If
                    Loop

                    ' After a failed connection PauseType is left positive, so the next click
                    ' tries to resume again.
                    If Atemp = 5 Then

                        Message = MyParent._lang.GetLangVal("frmProbenwechsler", "AbbruchMeldung")

                        System.Media.SystemSounds.Exclamation.Play() 'Ton abspielen

                        MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        SetPauseButton_Start()
                        Exit Sub

                    End If

                    cmdStop.Enabled = True
                    cmdOK.Enabled = True
                    MyParent._Software.Abbrechen = False
                    Me.IsError = False
                    Me.IsBusy = True
                    Me.MessungLäuft = True

                    ' The method code is copied before PauseType is overwritten, because the
                    ' Select below needs it, while -99 (not above zero) sends the next click into
                    ' the pause branch.
                    WeiterAusPause = MyParent._Software.PauseType
                    MyParent._Software.PauseType = -99
                    Init(False) 'Messen wieder starten im Probenmodus

                    ' Each routine continues from PosWeiter to Ende; a code outside 1 to 4 resumes
                    ' nothing, though the flags above are already set.
                    Select Case WeiterAusPause
                        Case 1 'Standard
                            Measure2(PosWeiter, Ende, True)
                        Case 2 'Color
                            MeasureColor2(PosWeiter, Ende)
                        Case 3 'MultiWL
                            MeasureMultiWL2(PosWeiter, Ende)
                        Case 4 'Scan
                            MeasureScan2(PosWeiter, Ende)
                    End Select

                    Exit Sub

                End If

                ' In online state 1 the click only shows the StopOnline notice, and PauseType is
                ' not changed.
                If OnlineFenster.Is_Online = 1 Then
                    Message = MyParent._lang.GetLangVal("frmProbenwechsler", "StopOnline")
                    MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                Exit Sub

            End If

            ' Pausing needs a Yes answer; on No nothing changes.
            Message = MyParent._lang.GetLangVal("frmAutosampler", "InDenPausenModus")
            Dim AntwortMsgBox As Integer = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If AntwortMsgBox = vbNo Then
                Exit Sub
            End If

            SetPauseButton_Start()
            With MyParent
                ' The boxes are tested in order, so the last ticked one wins: with Standard and
                ' Scan both ticked, PauseType ends as 4. With none ticked, PauseType keeps its old
                ' value, which is not above zero here, so the next click asks again.
                If Me.chkLoadStandardMethods.Checked = True Then MyParent._Software.PauseType = 1
                If Me.chkLoadColorMethods.Checked = True Then MyParent._Software.PauseType = 2
                If Me.chkLoadMultiWLMethods.Checked = True Then MyParent._Software.PauseType = 3
                If Me.chkLoadScanMethods.Checked = True Then MyParent._Software.PauseType = 4
            End With
            cmdStop.Enabled = False 'Stop Button sperren solange Messung pausiert
            cmdOK.Enabled = False 'OK Button sperren solange Messung pausiert

        Catch ex As Exception
            WriteError("Sub cmdPause_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the paused look: play icon, a "Weiter" tooltip and the waiting status text.
    ''' </summary>
    Private Sub SetPauseButton_Start()
        Try
            Me.lblMainStatus.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "AktionWarten")
            Me.ToolTip1.SetToolTip(Me.cmdPause, MyParent._lang.GetLangVal("frmProbenwechsler", "Weiter"))
            Me.cmdPause.Image = My.Resources.play
            ' Refresh repaints the button and label at once, so the change shows even while the
            ' click handler keeps running.
            Me.cmdPause.Refresh()
            Me.lblMainStatus.Refresh()

        Catch ex As Exception
            WriteError("Sub SetPauseButton_Start", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the running look: pause icon, a "Pause" tooltip and an empty status label.
    ''' </summary>
    Private Sub SetPauseButton_Pause()
        Try
            Me.lblMainStatus.Text = ""
            Me.ToolTip1.SetToolTip(Me.cmdPause, MyParent._lang.GetLangVal("frmProbenwechsler", "Pause"))
            Me.cmdPause.Image = My.Resources.pause
            Me.cmdPause.Refresh()
            Me.lblMainStatus.Refresh()

        Catch ex As Exception
            WriteError("Sub SetPauseButton_Pause", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the button in line with PauseType: above zero means paused and shows the play icon,
    ''' while zero, -99 or any other value shows the pause icon.
    ''' </summary>
    Private Sub SetPauseButton()
        Try
            If MyParent._Software.PauseType > 0 Then
                SetPauseButton_Start()
            Else
                SetPauseButton_Pause()
            End If

        Catch ex As Exception
            WriteError("Sub SetPauseButton_Pause", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Blank selections are ignored, so only a control showing text is passed to SetControlWindow;
    ''' the next four handlers follow the same rule.
    ''' </summary>
    Private Sub lstWL2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWL2.SelectedIndexChanged
        If Me.lstWL2.Text.Trim.Length > 0 Then MyParent.SetControlWindow(Me.lstWL2)
    End Sub

    Private Sub lstWellenlänge_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWellenlänge.SelectedIndexChanged
        If Me.lstWellenlänge.Text.Trim.Length > 0 Then MyParent.SetControlWindow(Me.lstWellenlänge)
    End Sub

    Private Sub txtICUMSA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtICUMSA.TextChanged
        If Me.txtICUMSA.Text.Trim.Length > 0 Then MyParent.SetControlWindow(Me.txtICUMSA)
    End Sub

    Private Sub txtVonProbe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVonProbe.TextChanged
        If Me.txtVonProbe.Text.Trim.Length > 0 Then MyParent.SetControlWindow(Me.txtVonProbe)
    End Sub

    Private Sub lstMethode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMethode.TextChanged
        If Me.lstMethode.Text.Trim.Length > 0 Then MyParent.SetControlWindow(Me.lstMethode)
    End Sub

#Region "UNUSED"
    Private Enum Farbzahl
        Lab = 0
        Luv = 1
        XYZ = 2
        x_y_z = 3
        Hunter = 4
        Platin = 5
        Gardner = 6
        Saybold = 7
        Iod = 8
        Klett = 9
        ASTM = 10
        ADMI = 11
        EBC = 12
        ICUMSA = 13
        Yellowness = 14
        HessIves = 15
        PH_EUR = 16
        PH_US = 17
        DIN = 18
        Dichte = 19
        ISO7887_3 = 20
    End Enum
#End Region
End Class
