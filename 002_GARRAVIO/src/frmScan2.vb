' Holds the scan window's event handlers and helpers that move values between its controls and the
' parent's per-scan records and shared draw settings. Selecting an entry in lstScan makes that
' scan current in both PresentScan and prscan, then loads its color, peak thresholds, shifts,
' factors and title into the trackbars, checkboxes and labels. While it does so, IsSystem is
' raised, so the peak and valley checkbox handlers it fires skip marking the scan unsaved. The
' checkbox handlers write back to the scan at prscan or to the draw settings and call DrawNew,
' which redraws through the parent. Enable/disable helpers switch control groups, with lamp-test
' mode keeping the analysis controls off. The remaining routines compare scans at a clicked X
' position, build kinetic series and place labels that appear on the next redraw.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

    Private Sub chkDrawGauss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawGauss.Click
        Try
            ' Every handler here returns at once while IsActivated is False, so control changes
            ' made then leave the draw settings and scans untouched.
            If IsActivated = False Then Exit Sub
            ' prscan is refreshed from the parent's PresentScan here, while the other checkbox
            ' handlers use whatever prscan last held.
            prscan = MyParent._Scan_Values.PresentScan
            If chkDrawGauss.Checked = True Then
                MyParent._Draw_Settings.Draw_Gauss = True
            Else
                MyParent._Draw_Settings.Draw_Gauss = False
            End If
            ' Draw_Gauss is a shared draw setting rather than a per-scan value, so the whole plot
            ' is redrawn, except while IsSystem is True.
            If MyParent._Software.IsSystem = False Then DrawNew()
        Catch exc As Exception
            WriteError("Sub chkDrawGauss_Click", exc)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to both Click and CheckedChanged, so one user click can run this twice; the body only
    ''' sets texts and Enabled, so a second run gives the same result.
    ''' </summary>
    Private Sub chkMouseTracking_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMouseTracking.Click, chkMouseTracking.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub
            ' Turning tracking on only shows the localized tracking hint in lblStatus; turning it
            ' off clears the label and disables txtWL.
            If chkMouseTracking.Checked Then
                lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus Tracking")
                Exit Sub
            End If
            lblStatus.Text = String.Empty
            txtWL.Enabled = False
        Catch exc As Exception
            WriteError("Sub chkMouseTracking_CheckedChanged", exc)
        End Try
    End Sub
    Private Sub chkDrawPeakMarks_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDrawPeakMarks.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub
            If chkDrawPeakMarks.Checked Then
                ' Peak_marks uses 100 for on and -99 for off, and lstScan_SelectedIndexChange
                ' tests it with > 0 when restoring the checkbox, so any positive value counts as
                ' on.
                MyParent._Scans(prscan).Peak_marks = 100
            Else
                MyParent._Scans(prscan).Peak_marks = -99
            End If
            ' When the change is fired from lstScan_SelectedIndexChange, IsSystem is True and the
            ' scan is not flagged unsaved, so only a user change marks it.
            If MyParent._Software.IsSystem = False Then MyParent._Scans(prscan).IsSaved = False
        Catch exc As Exception
            WriteError("Sub chkDrawPeakMarks_CheckedChanged", exc)
        End Try
    End Sub
    Private Sub chkNM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNM.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub
            If chkNM.Checked Then
                ' Stored per scan at prscan, so the setting follows whichever scan was last
                ' selected.
                MyParent._Scans(prscan).Peak_Descriptions = True
            Else
                MyParent._Scans(prscan).Peak_Descriptions = False
            End If
            If MyParent._Software.IsSystem = False Then MyParent._Scans(prscan).IsSaved = False
        Catch exc As Exception
            WriteError("Sub chkNM_CheckedChanged", exc)
        End Try

    End Sub
    Private Sub chkDrawValleyMarks_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDrawValleyMarks.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub
            If chkDrawValleyMarks.Checked Then
                ' Same 100 / -99 encoding as Peak_marks, read back with > 0 when a scan is
                ' selected.
                MyParent._Scans(prscan).Valley_marks = 100
            Else
                MyParent._Scans(prscan).Valley_marks = -99
            End If
            If MyParent._Software.IsSystem = False Then MyParent._Scans(prscan).IsSaved = False
        Catch exc As Exception
            WriteError("Sub chkDrawValleyMarks_CheckedChanged", exc)
        End Try
    End Sub
    Private Sub chkThickLine_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkThickLine.CheckedChanged

        Try
            If IsActivated = False Then Exit Sub
            If chkThickLine.Checked Then
                ' Line thickness is a shared draw setting, so a redraw follows unless IsSystem is
                ' raised.
                MyParent._Draw_Settings.Draw_Thick_Line = True
            Else
                MyParent._Draw_Settings.Draw_Thick_Line = False
            End If
            If MyParent._Software.IsSystem = False Then DrawNew()
        Catch exc As Exception
            WriteError("Sub chkThickLine_CheckedChanged", exc)
        End Try
    End Sub
    ''' <summary>
    ''' Clamps W into the trackbar's Minimum..Maximum range before it is assigned to Value, since
    ''' TrackBar.Value throws ArgumentOutOfRangeException outside that range; with Maximum 500, a W
    ''' of 730 returns 500.
    ''' </summary>
    Private Shared Function Check_W(ByVal W As Integer, ByVal T As TrackBar) As Integer
        If W > T.Maximum Then W = T.Maximum
        If W < T.Minimum Then W = T.Minimum
        Return W
    End Function
    Private Sub lstScan_SelectedIndexChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstScan.SelectedIndexChanged
        Try
            If IsActivated = False Then Exit Sub
            ' A negative SelectedIndex means no entry is selected, and nothing is loaded.
            If lstScan.SelectedIndex < 0 Then Exit Sub
            Dim S As String = lstScan.SelectedItem.ToString
            Dim ScanIndex As Integer
            Dim t As Integer
            ' Only a selection made while IsSystem is still False resets the parent's
            ' ParentScanName and Ableitung; selections made while it is True keep them.
            If MyParent._Software.IsSystem = False Then
                MyParent._tData.ParentScanName = String.Empty
                MyParent._tData.Ableitung = 0
            End If
            ' IsSystem stays True until all controls below are loaded, so the checkbox handlers
            ' fired by the assignments do not mark the scan unsaved or redraw.
            MyParent._Software.IsSystem = True
            ' List items carry the 1-based scan number after the first space, e.g. "Scan 3" gives
            ' index 2. If there is no space, IndexOf returns -1 and the whole text is parsed. A
            ' non-numeric value gives 0, so ScanIndex becomes -1 and is clamped to 0.
            t = S.IndexOf(" ", StringComparison.Ordinal)
            ScanIndex = CInt(Val(Trim(S.Substring(t + 1))) - 1)
            If ScanIndex < 0 Then ScanIndex = 0
            ' PresentScan and prscan are both set, so the parent and this form agree on the
            ' current scan for every later handler.
            MyParent._Scan_Values.PresentScan = ScanIndex
            prscan = ScanIndex
            cmdFarbe.BackColor = MyParent._Scans(prscan).DrawColor
            ' Peak thresholds are stored as fractions and shown on the trackbars in thousandths. A
            ' peak_min_height of 0.05 gives 50, and Label1 then shows 50 / 10 = 5 %. peak_de and
            ' peak_edge use the same ×1000 scale, and their labels divide by 1000.
            t = Check_W(CInt(MyParent._Scans(prscan).peak_min_height * 1000), TrackMinPeakHeight)
            TrackMinPeakHeight.Value = t
            t = Check_W(CInt(MyParent._Scans(prscan).peak_de * 1000), TracDeltaE)
            TracDeltaE.Value = t
            t = Check_W(CInt(MyParent._Scans(prscan).peak_edge * 1000), TrackEdge)
            TrackEdge.Value = t
            Label1.Text = MyParent._lang.GetLangVal("frmScan", "Label1") & " : " & CStr(TrackMinPeakHeight.Value / 10) & " %"
            Label2.Text = MyParent._lang.GetLangVal("frmScan", "Label2") & " : " & CStr(TracDeltaE.Value / 1000)
            Label4.Text = MyParent._lang.GetLangVal("frmScan", "Label4_2") & " : " & CStr(TrackEdge.Value / 1000)

            ' The title falls back from SampleName to ExperimentTitle to a generated "Scan No. #n"
            ' with the 1-based number; "not_set" marks an unset field. AlterTitel keeps the
            ' trimmed result.
            txtSampleName.Text = String.Empty
            If MyParent._Scans(prscan).SampleName <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).SampleName
            ElseIf MyParent._Scans(prscan).ExperimentTitle <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).ExperimentTitle
            ElseIf MyParent._Scans(prscan).ExperimentTitle <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).ExperimentTitle
            Else
                txtSampleName.Text = "Scan No. #" & (prscan + 1).ToString(CI)
            End If
            AlterTitel = txtSampleName.Text.Trim
            ' A scaling factor other than 1, as PeakVergleich computes, enables chkUseFactor,
            ' reruns its handler and locks TrackMultiplicator; the status bar shows the factor to
            ' four decimals, e.g. F = 1.2500.
            If MyParent._Scans(prscan).ScalingFactor <> 1 Then
                chkUseFactor.Enabled = True
                Call chkUseFactor_CheckedChanged(eventSender, eventArgs)
                MyParent.ToolStripStatusLabel12.Text = "F = " & Format(MyParent._Scans(prscan).ScalingFactor, "0.0000")
                TrackMultiplicator.Enabled = False
            Else
                chkUseFactor.Enabled = False
                MyParent.ToolStripStatusLabel12.Text = "F = 1"
                TrackMultiplicator.Enabled = True
            End If
            ' Reloads the three threshold trackbars after the scaling-factor branch, which can run
            ' chkUseFactor_CheckedChanged, so they show the scan's values as they stand at this
            ' point.
            t = Check_W(CInt(MyParent._Scans(prscan).peak_min_height * 1000), TrackMinPeakHeight)
            TrackMinPeakHeight.Value = t
            t = Check_W(CInt(MyParent._Scans(prscan).peak_de * 1000), TracDeltaE)
            TracDeltaE.Value = t
            t = Check_W(CInt(MyParent._Scans(prscan).peak_edge * 1000), TrackEdge)
            TrackEdge.Value = t
            ' Setting Checked fires the CheckedChanged handlers, which rewrite Peak_marks or
            ' Valley_marks as 100 or -99; with IsSystem True they leave IsSaved alone.
            If MyParent._Scans(prscan).Peak_marks > 0 Then
                chkDrawPeakMarks.Checked = True
            Else
                chkDrawPeakMarks.Checked = False
            End If
            If MyParent._Scans(prscan).Valley_marks > 0 Then
                chkDrawValleyMarks.Checked = True
            Else
                chkDrawValleyMarks.Checked = False
            End If

            If MyParent._Scans(prscan).Smooth > 0 Then
                chkGlaetten.Checked = True
            Else
                chkGlaetten.Checked = False
            End If
            MyParent.ToolStripStatusLabel9.Text = MyParent._lang.GetLangVal("General", "AScan") & " : " & (ScanIndex + 1).ToString(CI)

            ' The redraw happens before the multiplicator, shift and smoothing trackbars below are
            ' loaded, and it is skipped while Is_New_Scan is True.
            If MyParent._Scan_Settings.Is_New_Scan = False Then DrawNew()

            ' Trackbar encodings, each inverted for its label: Y_Multiplicator ×100 (1.25 gives
            ' 125); X_Shift ×10 + 1200, so -3.5 nm gives 1165, shown as (1165 - 1200) / 10 = -3.5
            ' nm; Y_Shift ×100 + 150, so 0.2 gives 170, shown as 0.2; Smooth_Factor ×10. The
            ' offsets let the trackbars hold negative shifts.
            t = Check_W(CInt(100 * MyParent._Scans(prscan).Y_Multiplicator), TrackMultiplicator)
            TrackMultiplicator.Value = t
            lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5") & " : " & (TrackMultiplicator.Value / 100).ToString(CI)
            t = Check_W(CInt(10 * MyParent._Scans(prscan).X_Shift + 1200), TrackXShift)
            TrackXShift.Value = t
            lblXShift.Text = "X-Shift: " & System.Math.Round((TrackXShift.Value - 1200) / 10, 2).ToString(CI) & " nm"
            t = Check_W(CInt(100 * MyParent._Scans(prscan).Y_Shift + 150), TrackYShift)
            TrackYShift.Value = t
            t = Check_W(CInt(10 * MyParent._Scans(prscan).Smooth_Factor), TrackSmoothFactor)
            TrackSmoothFactor.Value = t
            lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGFaktor") & " : " & (TrackSmoothFactor.Value / 10).ToString(CI)
            lblYShift.Text = "Y-Shift: " & System.Math.Round((TrackYShift.Value - 150) / 100, 3).ToString(CI) & " " & lExt

            ' Lowered only after all controls are loaded, so later user edits mark the scan
            ' unsaved again.
            MyParent._Software.IsSystem = False
            Zeitpunkt = CInt(MyParent._Scans(prscan).TimeStamp)
            ' AnzeigeZeit is the scan's TimeStamp minus NullPunkt, divided by 1000 and rounded by
            ' CInt, so 65000 and 5000 give 60. It is appended to the title only when
            ' CheckOpenWindow for frmMethodCenter returns more than -99.
            AnzeigeZeit = CInt((Zeitpunkt - NullPunkt) / 1000)
            If MyParent.CheckOpenWindow("frmMethodCenter") > -99 Then txtSampleName.Text = txtSampleName.Text & " " & MyParent._lang.GetLangVal("frmMethods", "Zeit") & " " & AnzeigeZeit.ToString(CI)
        Catch exc As Exception
            WriteError("Sub lstScan_SelectedIndexChange", exc)
        End Try
        ' Outside the Try, so focus returns to the plot even after an error.
        PictureBox1.Focus()
    End Sub


    ''' <summary>
    ''' Does nothing in lamp-test mode, leaving the peak controls in whatever state they had.
    ''' </summary>
    Private Sub Enable_Peak_Functions()


        If MyParent._Geraet.IstLampentest = False Then
            chkDrawPeakMarks.Enabled = True
            chkDrawValleyMarks.Enabled = True
            rbtUseSmallSymbols.Enabled = True
            rbtUseBigSymbols.Enabled = True
            chkDrawGauss.Enabled = True
            chkThickLine.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The close, print and report buttons and the context menu are re-enabled in every mode; the
    ''' kinetics button, the four group boxes and the parent's CheckButtons only outside lamp-test
    ''' mode.
    ''' </summary>
    Private Sub Enablen()
        cmdClose.Enabled = True
        cmdDrucken.Enabled = True
        cmdBericht.Enabled = True
        If MyParent._Geraet.IstLampentest = False Then
            cmdKinetik.Enabled = True
            GroupBox4.Enabled = True
            GroupBox3.Enabled = True
            GroupBox2.Enabled = True
            GroupBox1.Enabled = True
            Call MyParent.CheckButtons()
        End If
        ScanContextMenu.Enabled = True
    End Sub

    ''' <summary>
    ''' B4 decides whether GroupBox4 is disabled along with the other three group boxes; the buttons
    ''' and the context menu are always turned off.
    ''' </summary>
    Private Sub Disablen(ByVal B4 As Boolean)
        cmdAddPLus.Enabled = False
        cmdAddMinus.Enabled = False
        cmdNullLinie.Enabled = False
        cmdClose.Enabled = False
        cmdAusZoomen.Enabled = False
        cmdYGrid.Enabled = False
        cmdXGrid.Enabled = False
        cmdDrucken.Enabled = False
        cmdVergleich.Enabled = False
        cmdAnalyse.Enabled = False
        cmdBericht.Enabled = False
        cmdKinetik.Enabled = False
        cmdLabel.Enabled = False
        cmdPeakAnalyse.Enabled = False
        If B4 Then GroupBox4.Enabled = False
        GroupBox3.Enabled = False
        GroupBox2.Enabled = False
        GroupBox1.Enabled = False
        ScanContextMenu.Enabled = False
    End Sub

    ''' <summary>
    ''' Locks the overlay, factor and shift controls but sets lstScan enabled, so a scan can still
    ''' be chosen.
    ''' </summary>
    Private Sub DisableGroupBox4()
        rbtOverLay.Enabled = False
        rbtOverWrite.Enabled = False
        TrackMultiplicator.Enabled = False
        TrackSmoothFactor.Enabled = False
        TrackXShift.Enabled = False
        TrackYShift.Enabled = False
        cmdZero1.Enabled = False
        cmdZero2.Enabled = False
        cmdZero3.Enabled = False
        cmdZero4.Enabled = False
        lstScan.Enabled = True
    End Sub
    Private Sub EnableGroupBox4()
        rbtOverLay.Enabled = True
        rbtOverWrite.Enabled = True
        TrackMultiplicator.Enabled = True
        TrackSmoothFactor.Enabled = True
        TrackXShift.Enabled = True
        TrackYShift.Enabled = True
        cmdZero1.Enabled = True
        cmdZero2.Enabled = True
        cmdZero3.Enabled = True
        cmdZero4.Enabled = True
    End Sub

    ''' <summary>
    ''' Resets the display controls to their start state: overwrite mode, no scaling factor and
    ''' tracking off. Unchecking chkMouseTracking fires its handler, which clears lblStatus once
    ''' IsActivated is True.
    ''' </summary>
    Private Sub Start_Controls()
        Try
            TrackSmoothFactor.Enabled = True
            TrackMultiplicator.Enabled = True
            TrackXShift.Enabled = True
            TrackYShift.Enabled = True
            rbtOverLay.Enabled = True
            rbtOverWrite.Enabled = True
            TrackEdge.Enabled = True
            TracDeltaE.Enabled = True
            TrackMinPeakHeight.Enabled = True

            chkGlaetten.Enabled = True
            chkMouseTracking.Enabled = True

            rbtOverWrite.Checked = True
            chkThickLine.Enabled = True

            chkUseFactor.Checked = False
            chkMouseTracking.Checked = False
            rbtOverWrite.Checked = True
        Catch exc As Exception
            WriteError("Sub Start_Controls", exc)
        End Try
    End Sub
    ''' <summary>
    ''' EnableElements and DisableElements work as a pair; enabling is skipped in lamp-test mode,
    ''' while disabling always applies.
    ''' </summary>
    Friend Sub EnableElements()
        If MyParent._Geraet.IstLampentest = False Then
            chkDrawPeakMarks.Enabled = True
            chkDrawValleyMarks.Enabled = True
            chkNullLine.Enabled = True
            chkUseFactor.Enabled = True
        End If
    End Sub

    Friend Sub DisableElements()
        chkDrawPeakMarks.Enabled = False
        chkDrawValleyMarks.Enabled = False
        chkNullLine.Enabled = False
        chkUseFactor.Enabled = False
    End Sub


    ''' <summary>
    ''' The button's back color serves as the color store: it is copied into the current scan here,
    ''' while lstScan_SelectedIndexChange copies it the other way.
    ''' </summary>
    Private Sub SetScanColor()
        Try
            MyParent._Scans(prscan).DrawColor = cmdFarbe.BackColor
            Call DrawNew()
        Catch exc As Exception
            WriteError("Sub SetScanColor", exc)
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty InitialText opens the dialog for a fixed label, preset to vertical text and the
    ''' second size entry; otherwise a free label is entered.
    ''' </summary>
    Private Sub OpenLabelDialog(ByVal InitialText As String)
        Dim r As DialogResult = DialogResult.None
        Dim H1 As String = String.Empty
        Dim T1 As String = String.Empty
        Try
            prscan = MyParent._Scan_Values.PresentScan
            H1 = MyParent._lang.GetLangVal("frmScan", "InputBox Title")
            T1 = " "
            ' With mouse tracking on, the dialog header shows the parent's status label 5 plus
            ' label 6 when ShowExtinction is True or label 7 otherwise; with tracking off it is
            ' empty.
            If chkMouseTracking.Checked Then
                T1 = MyParent.ToolStripStatusLabel5.Text + " "
                If MyParent._Draw_Settings.ShowExtinction Then
                    T1 = T1 + MyParent.ToolStripStatusLabel6.Text
                Else
                    T1 = T1 + MyParent.ToolStripStatusLabel7.Text
                End If
            Else
                T1 = String.Empty
            End If
            Using frm As New frmScanLabel
                With frm
                    .SetMyParent = MyParent
                    .Text = H1
                    .Label1.Text = T1
                    .cmdDelete.Enabled = False
                    .Set_Color = MyParent._Scans(prscan).DrawColor
                    If InitialText.Length > 0 Then
                        .Is_Fixed_Label = True
                        .Set_Fixed_String = InitialText
                        .rbtSenkrecht.Checked = True
                        .lstSize.SelectedIndex = 1
                    Else
                        .Is_Fixed_Label = False
                        .Set_Fixed_String = String.Empty
                    End If


                End With
                ' The dialog receives this form through Set_Caller. After it closes, this form's
                ' ScanLabel fields (text, font name, size, style, color, orientation) are read to
                ' place the label.
                frm.Set_Caller = Me
                r = frm.ShowDialog()
                ' Cancel or Abort returns without drawing, and the Using block still disposes the
                ' dialog.
                If r = DialogResult.Cancel Or r = DialogResult.Abort Then
                    Exit Sub
                End If

                If ScanLabelText.Length > 0 Then
                    Using FONT As New Font(ScanLabelFontName, ScanLabelSize, ScanLabelStyle)
                        ' A fixed label is placed 5 % beyond the mouse coordinates (MouseA1 = 400
                        ' gives 420), with the unscaled coordinates passed as the last two
                        ' arguments; a free label goes exactly at the mouse position.
                        If frm.Is_Fixed_Label Then
                            WriteLabel(ScanLabelText, MouseA1 * 1.05, MouseA2 * 1.05, prscan, FONT, ScanLabelColor, ScanLabelIsVertical, -99, MouseA1, MouseA2)
                        Else
                            WriteLabel(ScanLabelText, MouseA1, MouseA2, prscan, FONT, ScanLabelColor, ScanLabelIsVertical, -99)
                        End If
                    End Using
                End If
            End Using
            ' ScanLabelText is cleared after the redraw, so the next call starts with no pending
            ' text and this Length check only reacts to newly entered text.
            If ScanLabelText.Length > 0 Then
                If MyParent._Software.IsSystem = False Then MyParent._Scans(prscan).IsSaved = False
                DrawNew()
                ScanLabelText = String.Empty
            End If
        Catch ex As Exception
            WriteError("Sub OpenLabelDialog", ex)
        Finally
            r = DialogResult.None
            r = Nothing
            H1 = String.Empty
            T1 = String.Empty
            H1 = Nothing
            T1 = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Shows the settings dialog modally, placed at the top-left corner of the screen.
    ''' </summary>
    Private Sub OpenSettings()
        Using frm As New frmScanEinstellungen
            frm.SetMyParent = MyParent
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = New Point(0, 0)
            frm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Every redraw in this form goes through the parent's DrawScan with the arguments 1 and -99.
    ''' </summary>
    Private Sub DrawNew()
        MyParent.DrawScan(1, -99)
    End Sub


    ''' <summary>
    ''' Lamp-test mode turns off the group boxes, smoothing and the analysis buttons. Leaving it
    ''' turns them back on, and also enables close, print, analysis and grid buttons that the
    ''' lamp-test branch leaves untouched.
    ''' </summary>
    Private Sub SetLampentest()
        If MyParent._Geraet.IstLampentest Then
            GroupBox1.Enabled = False
            GroupBox2.Enabled = False
            GroupBox3.Enabled = False
            GroupBox4.Enabled = False
            chkGlaetten.Checked = False
            TrackSmoothFactor.Enabled = False
            TrackMultiplicator.Enabled = False
            TrackXShift.Enabled = False
            TrackYShift.Enabled = False
            cmdNeuScannen.Enabled = False
            cmdAddPLus.Enabled = False
            cmdAddMinus.Enabled = False
            cmdNullLinie.Enabled = False
            cmdAusZoomen.Enabled = False
            cmdVergleich.Enabled = False
            cmdBericht.Enabled = False
            cmdKinetik.Enabled = False
            cmdLabel.Enabled = False
            cmdPeakAnalyse.Enabled = False

        Else
            GroupBox1.Enabled = True
            GroupBox2.Enabled = True
            GroupBox3.Enabled = True
            GroupBox4.Enabled = True
            TrackSmoothFactor.Enabled = True
            TrackMultiplicator.Enabled = True
            TrackXShift.Enabled = True
            TrackYShift.Enabled = True
            cmdAddPLus.Enabled = True
            cmdAddMinus.Enabled = True
            cmdNullLinie.Enabled = True
            cmdClose.Enabled = True
            cmdAusZoomen.Enabled = True
            cmdYGrid.Enabled = True
            cmdXGrid.Enabled = True
            cmdDrucken.Enabled = True
            cmdVergleich.Enabled = True
            cmdAnalyse.Enabled = True
            cmdBericht.Enabled = True
            cmdKinetik.Enabled = True
            cmdLabel.Enabled = True
            cmdPeakAnalyse.Enabled = True
            cmdNeuScannen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Computes a scaling factor for every scan so that each one matches the current scan's value
    ''' at the clicked X position; y is used only in the error text.
    ''' </summary>
    Private Sub PeakVergleich(ByVal X As Integer, ByVal y As Integer)
        Dim M1() As Double = Nothing
        Dim SS As Integer = 0
        Dim SI() As Integer = Nothing
        Try
            ReDim M1(MyParent._Scans.GetUpperBound(0))
            ReDim SI(MyParent._Scans.GetUpperBound(0))
            M1.Initialize()
            prscan = MyParent._Scan_Values.PresentScan
            Dim t As Double
            ' For each scan, SS becomes the index just before the first point whose XPoint exceeds
            ' the clicked X, e.g. points at 400, 401 and 402 with t = 401.5 give index 1. If no
            ' point exceeds t, SS keeps its previous value.
            For s = 0 To MyParent._Scans.GetUpperBound(0)
                t = Calc_X(X)
                For i1 = 0 To MyParent._Scans(s).Count - 1
                    If MyParent._Scans(s).XPoint(i1) > t Then
                        SS = i1 - 1
                        Exit For
                    End If
                Next
                SI(s) = SS
            Next
            ' The current scan's Smooth chooses the smoothed arrays (GPoint, TGPoint) or the raw
            ' ones (EPoint, TPoint), and ShowExtinction chooses between the G/E and the TG/T
            ' arrays; the choice is made once for all scans.
            If MyParent._Scans(prscan).Smooth > 0 Then
                If MyParent._Draw_Settings.ShowExtinction Then
                    For t1 = 0 To MyParent._Scans.GetUpperBound(0)
                        M1(t1) = MyParent._Scans(t1).GPoint(SI(t1))
                    Next
                Else
                    For t1 = 0 To MyParent._Scans.GetUpperBound(0)
                        M1(t1) = MyParent._Scans(t1).TGPoint(SI(t1))
                    Next
                End If
            Else
                If MyParent._Draw_Settings.ShowExtinction Then
                    For t1 = 0 To MyParent._Scans.GetUpperBound(0)
                        M1(t1) = MyParent._Scans(t1).EPoint(SI(t1))
                    Next
                Else
                    For t1 = 0 To MyParent._Scans.GetUpperBound(0)
                        M1(t1) = MyParent._Scans(t1).TPoint(SI(t1))
                    Next
                End If
            End If
            ' ScalingFactor is the current value divided by the scan's value, so the current scan
            ' gets exactly 1; a current value of 0.8 against 0.4 gives 2.
            For t1 = 0 To MyParent._Scans.GetUpperBound(0)
                MyParent._Scans(t1).ScalingFactor = M1(prscan) / M1(t1)
            Next

            chkUseFactor.Checked = True
            ' Changing the list selection to another scan runs lstScan_SelectedIndexChange, which
            ' loads that scan and its new ScalingFactor into the controls.
            If prscan = 0 Then
                lstScan.SelectedIndex = 1
            Else
                lstScan.SelectedIndex = 0
            End If

            Call Enablen()
            lblStatus.Text = String.Empty
        Catch exc As Exception
            WriteError("Sub PeakVergleich, Y = " & X.ToString(CI) & ", Y = " & y.ToString(CI), exc)
        Finally
            M1 = Nothing
            M1 = Nothing
            SS = 0
        End Try
    End Sub

    ''' <summary>
    ''' Builds one [time, value] pair per scan at the clicked X and passes them, together with that
    ''' X, to the parent's OpenKinetics.
    ''' </summary>
    Private Sub AnalyseKinetic(ByVal X As Integer)
        Dim M1(MyParent._Scans.GetUpperBound(0))() As Double
        Dim N1 As Integer
        Dim t1 As Double
        Dim z As Double
        Dim ST As Double
        Try
            CalcTrackFactors()
            ST = Calc_X(X)
            ' CalcTrackFactors must run first, because MouseF and MouseB turn the X value into a
            ' point index: N1 = round(ST × MouseF + MouseB), e.g. 450 × 2 - 600 = 300.
            N1 = CInt(System.Math.Round((((ST * MouseF) + MouseB)), 0))

            t1 = MyParent._Scans(0).TimeStamp
            For d = 0 To MyParent._Scans.GetUpperBound(0)
                M1(d) = New Double(1) {}
                M1(d).Initialize()
                z = MyParent._Scans(d).TimeStamp
                ' Times are relative to scan 0 and rounded to one decimal, so scan 0 always has
                ' time 0.
                M1(d)(0) = System.Math.Round(z - t1, 1)
                ' Unlike PeakVergleich, the smoothed or raw array is chosen for each scan from
                ' that scan's own Smooth setting.
                If MyParent._Scans(d).Smooth > 0 Then
                    If MyParent._Draw_Settings.ShowExtinction Then
                        M1(d)(1) = MyParent._Scans(d).GPoint(N1)
                    Else
                        M1(d)(1) = MyParent._Scans(d).TGPoint(N1)
                    End If
                Else
                    If MyParent._Draw_Settings.ShowExtinction Then
                        M1(d)(1) = MyParent._Scans(d).EPoint(N1)
                    Else
                        M1(d)(1) = MyParent._Scans(d).TPoint(N1)
                    End If
                End If
            Next
            Call MyParent.OpenKinetics(M1, ST)
        Catch exc As Exception
            WriteError("Sub AnalyseKinetic, e = " & X.ToString(CI), exc)
        Finally
            M1 = Nothing
            M1 = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds default title labels to scans 0 through the current one, but only to those whose Labels
    ''' holds a single entry of height 0; other scans are skipped.
    ''' </summary>
    Friend Sub WriteLabelExtern()
        Dim LabelText As String
        Dim IsLabelled As Boolean = False
        LabelText = ""
        Try
            Using FontB As New System.Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
                Using FontS As New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                    prscan = MyParent._Scan_Values.PresentScan
                    ' IsSystem is raised while labels are written and lowered before the single
                    ' redraw at the end.
                    MyParent._Software.IsSystem = True
                    For i = 0 To prscan
                        With MyParent._Scans(i)
                            If .Labels.Length = 1 And .Labels(0).Height = 0 Then
                                ' Only scan 0 also gets the general experiment title, in bold
                                ' Navy, at the Y that Get_Maximum_Y_Value returns with False; each
                                ' matching scan then gets its name with True, all at the X from
                                ' Calc_X(210).
                                If i = 0 Then
                                    LabelText = .GeneralExperimentTitle
                                    If LabelText.Length > 0 Then
                                        WriteLabel(LabelText, Calc_X(210), Get_Maximum_Y_Value(i, False), i, FontB, System.Drawing.Color.Navy, False, -99)
                                    End If
                                End If
                                ' Name fallback: scan 0 uses SampleName and later scans the
                                ' trimmed text box; an empty result falls back to SampleID, then
                                ' ExperimentTitle, and if all are empty no name label is written.
                                If i = 0 Then
                                    LabelText = .SampleName
                                Else
                                    LabelText = Me.txtSampleName.Text.Trim
                                End If
                                If LabelText.Length = 0 Then
                                    LabelText = .SampleID
                                End If
                                If LabelText.Length = 0 Then
                                    LabelText = .ExperimentTitle
                                End If
                                If LabelText.Length > 0 Then
                                    WriteLabel(LabelText, Calc_X(210), Get_Maximum_Y_Value(i, True), i, FontS, .DrawColor, False, -99)
                                End If
                                ' Set even when no text was written, so one matching scan is
                                ' enough to trigger the final redraw.
                                IsLabelled = True

                            End If
                        End With
                    Next
                    MyParent._Software.IsSystem = False
                    If IsLabelled Then DrawNew()

                End Using
            End Using
        Catch exc As Exception
            WriteError("Sub WriteLabelExtern", exc)
        Finally
            IsLabelled = False
            LabelText = String.Empty
            LabelText = Nothing
        End Try
    End Sub
End Class
