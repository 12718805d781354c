' Event handlers for the scan display form. Each button, checkbox, radio button and trackbar
' writes its value into the current scan record in MyParent._Scans (indexed by prscan, usually
' refreshed from MyParent._Scan_Values.PresentScan) or into shared settings objects, then calls
' DrawNew. MyParent._Software.IsSystem is a shared flag: handlers skip redraws and unsaved marking
' while it is set, and the peak-analysis trackbars set it around cmdAnalyse_Click. The zero-line,
' kinetics and label tools each toggle a form flag, switch other controls off with Disablen and
' back on with Enablen, and leave their own button usable. IsActivated gates most handlers, so
' control changes made while it is False do nothing.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Math
Imports System.Windows.Forms
#End Region

Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles zero-line point entry. The first click clears the zero-line point arrays and locks
    ''' the form. The second click leaves the mode and either discards the points or computes zero
    ''' values from them. It then runs cmdAnalyse_Click.
    ''' </summary>
    Private Sub cmdNullLinie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNullLinie.Click

        Try
            ' prscan is re-read from PresentScan so the handler acts on the scan that is selected
            ' now, not on a stale index.
            prscan = MyParent._Scan_Values.PresentScan

            With MyParent._Scans(prscan)

                ' The multiplier is reset on both entry and exit, so the zero-line mode always
                ' works with a Y multiplier of 1.0.
                .Y_Multiplicator = 1.0

                ' IsSystem is set before any other step so that code checking it skips redraws and
                ' unsaved marking while the baseline state changes. Only the leaving branch, or an
                ' error outside the mode, resets it.
                MyParent._Software.IsSystem = True
                chkNullLine.Checked = True

                If Not IsNullLinie Then
                    IsNullLinie = True
                    ' -1 means no point has been placed yet; the leaving branch treats any value
                    ' below 1 as too few points.
                    Stützpunkt = -1
                    ' ReDim with upper bound 1 makes fresh two-element arrays (indices 0 and 1),
                    ' dropping any points from an earlier session.
                    ReDim .ZeroLinePoints.X(1)
                    .ZeroLinePoints.X.Initialize()
                    ReDim .ZeroLinePoints.Y(1)
                    .ZeroLinePoints.Y.Initialize()
                    lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus ZeroLine")
                    Call Disablen(True)

                    ' Disablen(True) also locks this button, so it is re-enabled here to let the
                    ' user leave the mode; during a lamp test it stays disabled.
                    If MyParent._Geraet.IstLampentest = False Then cmdNullLinie.Enabled = True
                Else
                    IsNullLinie = False
                    Call Enablen()

                    ' Stützpunkt of -1 or 0 counts as no usable baseline: the points are discarded
                    ' and the scan is marked as having no calculated zero line.
                    If Stützpunkt < 1 Then
                        ReDim .ZeroLinePoints.X(1)
                        .ZeroLinePoints.X.Initialize()
                        ReDim .ZeroLinePoints.Y(1)
                        .ZeroLinePoints.Y.Initialize()
                        lblStatus.Text = String.Empty
                        .Null_Is_Calculated = False
                    Else
                        lblStatus.Text = String.Empty
                        .Null_Is_Calculated = True
                        ' Null_Is_Calculated is set before CalculateZeroValues runs; whether the
                        ' result is kept depends on MyParent._Geraet.ZeroValuesAreOK afterwards.
                        Call MyParent.CalculateZeroValues()

                        If MyParent._Geraet.ZeroValuesAreOK Then
                            Call RecalculatePeakIntegral()
                            If Not MyParent._Software.IsSystem Then Call DrawNew()
                        Else
                            ' Rejected zero values lead to the point arrays being reset to two
                            ' empty elements, the same state as on entry.
                            ReDim .ZeroLinePoints.X(1)
                            .ZeroLinePoints.X.Initialize()
                            ReDim .ZeroLinePoints.Y(1)
                            .ZeroLinePoints.Y.Initialize()
                        End If
                    End If

                    ' The flag is cleared before analysis so that cmdAnalyse_Click runs with
                    ' normal redraw and unsaved-marking behaviour.
                    MyParent._Software.IsSystem = False
                    Call Me.cmdAnalyse_Click(sender, e)
                End If

                ' On entry IsSystem is still True, so the scan is not marked unsaved just for
                ' opening the mode; on exit it is marked unsaved.
                If Not MyParent._Software.IsSystem Then .IsSaved = False
            End With

        Catch ex As Exception
            ' If the error happens after IsNullLinie became True on entry, IsSystem stays set, the
            ' same state as a successful entry.
            If Not IsNullLinie Then MyParent._Software.IsSystem = False
            Call WriteError("Sub cmdNullLinie_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick the scan colour, starting from the button's current colour. The button's
    ''' BackColor holds the choice, and SetScanColor applies it. Cancel or Abort leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub cmdFarbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFarbe.Click
        ' Uses the stored prscan rather than PresentScan; an index outside the scan array ends the
        ' handler before any dialog is shown.
        If prscan < 0 Or prscan > MyParent._Scans.GetUpperBound(0) Then Exit Sub
        Dim dlgresult As DialogResult = DialogResult.None
        Try
            Using cd As New ColorDialog()
                With cd
                    .SolidColorOnly = True
                    .ShowHelp = True
                    .Color = cmdFarbe.BackColor

                    dlgresult = .ShowDialog()
                    ' Exit Sub inside the Using block still disposes the dialog, and the Finally
                    ' block still runs.
                    If dlgresult = DialogResult.Cancel Or dlgresult = DialogResult.Abort Then Exit Sub

                    cmdFarbe.BackColor = .Color
                    Call SetScanColor()
                End With
            End Using
        Catch ex As Exception
            Call WriteError("Sub cmdFarbe_Click", ex)
            Exit Sub
        Finally
            dlgresult = DialogResult.None
        End Try


    End Sub

    ''' <summary>
    ''' Resets smoothing to neutral. TrackSmoothFactor_Scroll divides by 10, so trackbar value 10
    ''' maps to factor 1.0. Setting Value in code does not raise Scroll, so the scan field and label
    ''' are written directly here.
    ''' </summary>
    Private Sub cmdZero1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero1.Click
        prscan = MyParent._Scan_Values.PresentScan
        TrackSmoothFactor.Value = 10
        lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGfaktor") & " : 1.0"
        MyParent._Scans(prscan).Smooth_Factor = 1.0
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' TrackMultiplicator_Scroll divides by 100, so trackbar value 100 maps to multiplier 1.
    ''' </summary>
    Private Sub cmdZero2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero2.Click
        prscan = MyParent._Scan_Values.PresentScan
        TrackMultiplicator.Value = 100
        lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5") & " : 1"
        MyParent._Scans(prscan).Y_Multiplicator = 1.0
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' TrackXShift_Scroll computes (Value - 1200) / 10, so 1200 is the zero position: (1200 - 1200)
    ''' / 10 = 0 nm.
    ''' </summary>
    Private Sub cmdZero3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero3.Click
        prscan = MyParent._Scan_Values.PresentScan
        TrackXShift.Value = 1200
        lblXShift.Text = "X-Shift: 0 nm"
        MyParent._Scans(prscan).X_Shift = 0.0
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' The sign of Grid_X is the on/off state: values of 0 or more mean shown, and the toggle
    ''' writes -99 (off) or 100 (on). The choice is mirrored into _tData.ScanGrid_X.
    ''' </summary>
    Private Sub cmdXGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXGrid.Click
        If MyParent._Scans(prscan).Grid_X >= 0 Then
            MyParent._Scans(prscan).Grid_X = -99
            MyParent._tData.ScanGrid_X = False
        Else
            MyParent._Scans(prscan).Grid_X = 100
            MyParent._tData.ScanGrid_X = True
        End If
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' Same sign convention as the X grid, for Grid_Y and _tData.ScanGrid_Y.
    ''' </summary>
    Private Sub cmdYGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYGrid.Click
        If MyParent._Scans(prscan).Grid_Y >= 0 Then
            MyParent._Scans(prscan).Grid_Y = -99
            MyParent._tData.ScanGrid_Y = False
        Else
            MyParent._Scans(prscan).Grid_Y = 100
            MyParent._tData.ScanGrid_Y = True
        End If
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    ''' <summary>
    ''' 150 is the zero position for both Y-shift formulas in TrackYShift_Scroll, so the shift is 0
    ''' whether or not extinction is shown.
    ''' </summary>
    Private Sub cmdZero4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZero4.Click
        prscan = MyParent._Scan_Values.PresentScan
        TrackYShift.Value = 150
        lblYShift.Text = "Y-Shift: 0 Ext"
        MyParent._Scans(prscan).Y_Shift = 0.0
        If Not MyParent._Software.IsSystem Then Call DrawNew()
    End Sub

    Private Sub cmdCopyText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyText.Click
        ' Only non-blank text is copied; Clipboard.SetText throws on an empty string.
        If txtWL.Text.Trim.Length > 0 Then Clipboard.SetText(txtWL.Text.Trim)
    End Sub

    Private Sub cmdDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        ' The window returned for "print" is disposed when the Using block ends.
        Using fr As frmExperiment = MyParent.Get_Experiment_Window("print")
            fr.UseWaitCursor = False
        End Using
    End Sub

    ''' <summary>
    ''' Runs the analysis first if the current scan has no peaks or no valleys, so the report opened
    ''' next has peak data.
    ''' </summary>
    Private Sub cmdBericht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBericht.Click
        If MyParent._Scans(prscan).Valleys Is Nothing Or MyParent._Scans(prscan).Peaks Is Nothing Then

            Call cmdAnalyse_Click(sender, e)

        End If

        MyParent.mnBerichtOeffnen_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Needs at least two scans; otherwise an error box is shown and nothing is added. The same
    ''' guard is used with AddScan(2) in cmdRation_Click and AddScan(-1) in cmdAddMinus_Click.
    ''' </summary>
    Private Sub cmdAddPLus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddPLus.Click
        If MyParent.Get_Scans_Length < 2 Then

            Dim boxmsg As String = MyParent._lang.GetLangVal("frmScan", "MessageBox TwoScans")

            MessageBox.Show(boxmsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MyParent.AddScan(1)
            Call DrawNew()
        End If
    End Sub

    ''' <summary>
    ''' Takes no event arguments, so it can be called directly as well as from a handler.
    ''' </summary>
    Friend Sub cmdRation_Click()
        If MyParent.Get_Scans_Length < 2 Then

            Dim boxmsg As String = MyParent._lang.GetLangVal("frmScan", "MessageBox TwoScans")

            MessageBox.Show(boxmsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MyParent.AddScan(2)
            Call DrawNew()
        End If
    End Sub

    Private Sub cmdAddMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddMinus.Click


        If MyParent.Get_Scans_Length < 2 Then

            Dim boxmsg As String = MyParent._lang.GetLangVal("frmScan", "MessageBox TwoScans")

            MessageBox.Show(boxmsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MyParent.AddScan(-1)
            Call DrawNew()
        End If


    End Sub

    ''' <summary>
    ''' Toggles kinetics mode. It is refused with a system sound during a lamp test or when fewer
    ''' than four scans exist.
    ''' </summary>
    Private Sub cmdKinetik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKinetik.Click

        Try
            If MyParent._Geraet.IstLampentest Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            If MyParent.Get_Scans_Length < 4 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If


            If _ScanKinetic Then
                lblStatus.Text = String.Empty
                _ScanKinetic = False
                Call Enablen()
            Else
                lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus ScanKinetic")
                _ScanKinetic = True
                Call Disablen(True)
                ' Disablen(True) locks this button too, so it is re-enabled to let the user switch
                ' the mode off again.
                If MyParent._Geraet.IstLampentest = False Then cmdKinetik.Enabled = True
            End If


        Catch ex As Exception
            Call WriteError("Sub cmdKinetik_Click", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Restores the unzoomed view from the scale settings held in AutoX, AutoY, IntervalX and
    ''' IntervalY. The settings are written before DrawNew so that the redraw uses them. Afterwards
    ''' zero-line entry and mouse tracking are allowed again and this button is disabled until the
    ''' next zoom.
    ''' </summary>
    Private Sub cmdAusZoomen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAusZoomen.Click

        With MyParent

            ._Scan_Settings.Automatic_Scale_X = AutoX
            ._Scan_Settings.Automatic_Scale_Y = AutoY
            ._Scan_Settings.Interval_X = IntervalX
            ._Scan_Settings.Interval_Y = IntervalY
            ._Scan_Settings.Is_New_Scan = True
            ._Scan_Settings.Is_Zoom_Image = False
            ._Scan_Settings.Zoom_Level = 0

            lblStatus.Text = String.Empty
            Call DrawNew()

            If MyParent._Geraet.IstLampentest = False Then cmdNullLinie.Enabled = True
            cmdAusZoomen.Enabled = False
            chkMouseTracking.Enabled = True
        End With

    End Sub


    Private Sub cmdLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLabel.Click

        Try

            ' Label mode cannot start or stop while zoomed in; the handler only plays a warning
            ' sound.
            If MyParent._Scan_Settings.Zoom_Level > 0 Then
                System.Media.SystemSounds.Exclamation.Play()
                Exit Sub
            End If

            If IsInLabelMode Then
                IsInLabelMode = False
                lblStatus.Text = String.Empty
                Call Enablen()
                Call EnableGroupBox4()
            Else
                IsInLabelMode = True
                lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus LabelMode")
                ' Unlike the zero-line and kinetics modes, label mode passes False to Disablen and
                ' locks GroupBox4 separately; leaving the mode reverses both.
                Call Disablen(False)
                Call DisableGroupBox4()
                If MyParent._Geraet.IstLampentest = False Then cmdLabel.Enabled = True
            End If

            ' Both entering and leaving label mode mark the current scan unsaved unless IsSystem
            ' is set.
            If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
        Catch ex As Exception
            Call WriteError("Sub cmdLabel_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a new scan under the sample name in txtSampleName. It checks the name and adds a
    ''' number if the name was not changed since the last scan. It passes titles into _tData and
    ''' runs the parent's new-scan command. The Trennen controls are restored after the Try block,
    ''' so they come back even if the scan start throws.
    ''' </summary>
    Private Sub cmdNeuScannen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNeuScannen.Click
        Dim IsTrennen As Boolean = False
        Dim Index As Integer
        Dim NewTitel As String
        Try
            If MyParent._Geraet.IstLampentest Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' With saving on, a real sample name is required; empty or "not_set" is refused and
            ' focus returns to the box. With saving off, an empty name becomes "not_set".
            If MyParent._Software.IsSave Then
                If txtSampleName.Text.Trim = String.Empty Or txtSampleName.Text.Trim = "not_set" Then
                    System.Media.SystemSounds.Hand.Play()
                    txtSampleName.Focus()
                    Exit Sub
                End If
            Else
                If txtSampleName.Text.Trim = String.Empty Then txtSampleName.Text = "not_set"
            End If


            ' If the name was not changed since the last scan, a " #n" suffix is set, where n is
            ' the scan count plus one. For example, "Probe" with 2 scans becomes "Probe #3", and
            ' "Probe #3" with 3 scans becomes "Probe #4". Any old suffix is cut off first.
            If AlterTitel = txtSampleName.Text.Trim Then
                Index = txtSampleName.Text.IndexOf(" #", StringComparison.Ordinal)
                If Index = -1 Then
                    txtSampleName.Text &= " #" & (MyParent.Get_Scans_Length + 1).ToString(CI)
                Else
                    NewTitel = txtSampleName.Text.Substring(0, Index).Trim
                    NewTitel &= " #" & (MyParent.Get_Scans_Length + 1).ToString(CI)
                    txtSampleName.Text = NewTitel
                End If
            End If

            ' IsTrennen records whether the Trennen controls were enabled, so only controls that
            ' were enabled are re-enabled after the scan start.
            If MyParent.btnTrennen.Enabled Then
                IsTrennen = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            ' The experiment titles are taken from scan 0, so at least one scan must exist in
            ' _Scans.
            MyParent._tData.ExperimentTitle = MyParent._Scans(0).ExperimentTitle
            MyParent._tData.GeneralExperimentTitle = MyParent._Scans(0).GeneralExperimentTitle
            MyParent._tData.SampleName = txtSampleName.Text.Trim

            If MyParent.mnNeuScannen.Enabled Then MyParent.mnNeuScannen_Click(sender, e)

            ' AlterTitel is updated even when the new-scan menu item was disabled and no scan was
            ' started.
            AlterTitel = txtSampleName.Text.Trim


        Catch ex As Exception
            Call WriteError("Sub cmdNeuScannen_Click", ex)
        End Try

        If IsTrennen Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter starts a new scan only when the button is enabled and the name is non-empty and
    ''' differs from the last scan's title. Pressing Enter again on the same name does nothing.
    ''' </summary>
    Private Sub txtSampleName_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSampleName.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cmdNeuScannen.Enabled Then
                If txtSampleName.Text <> String.Empty And txtSampleName.Text <> AlterTitel Then
                    Call cmdNeuScannen_Click(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The trackbar value is in tenths of a percent. Value / 1000 gives the stored fraction and
    ''' Value / 10 gives the label percentage; for example 250 gives 0.25 and "25%".
    ''' </summary>
    Private Sub TrackMinPeakHeight_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackMinPeakHeight.Scroll

        If Not IsActivated Then Exit Sub

        Dim ymh As Double = Math.Round(TrackMinPeakHeight.Value / 1000, 3)

        Try

            Label1.Text = MyParent._lang.GetLangVal("frmScan", "Label1") & " : " & CType(TrackMinPeakHeight.Value / 10, String) & "%"
            MyParent._Scans(prscan).peak_min_height = ymh

            ' When analysis is available it is re-run at once with IsSystem set around the call,
            ' so the re-analysis skips redraws and unsaved marking. Otherwise the scan is only
            ' marked unsaved.
            If cmdAnalyse.Enabled Then
                MyParent._Software.IsSystem = True
                Me.cmdAnalyse_Click(sender, e)
                MyParent._Software.IsSystem = False
            Else
                If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
            End If

        Catch ex As Exception
            Call WriteError("Sub TrackMinPeakHeight_Scroll", ex)
        End Try
    End Sub

    Private Sub TracDeltaE_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TracDeltaE.Scroll

        If Not IsActivated Then Exit Sub

        ' For example, trackbar value 35 gives peak_de = 0.035; the value is also shown with three
        ' decimals at most.
        Dim dE As Double = Math.Round(TracDeltaE.Value / 1000, 3)

        Try
            Label2.Text = MyParent._lang.GetLangVal("frmScan", "Label2") & " : " & dE.ToString(CI).Trim
            MyParent._Scans(prscan).peak_de = dE

            If cmdAnalyse.Enabled Then
                MyParent._Software.IsSystem = True
                Me.cmdAnalyse_Click(sender, e)
                MyParent._Software.IsSystem = False
            Else
                If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
            End If
        Catch ex As Exception
            Call WriteError("Sub TracDeltaE_Scroll", ex)
        End Try
    End Sub

    Private Sub TrackEdge_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackEdge.Scroll
        If Not IsActivated Then Exit Sub

        ' Same scaling as the other peak trackbars: Value / 1000, so 120 gives peak_edge = 0.12.
        ' The scan is re-analysed in the same way.
        Dim pe As Double = Math.Round(TrackEdge.Value / 1000, 3)

        Try
            Label4.Text = MyParent._lang.GetLangVal("frmScan", "Label4_2") & " : " & pe.ToString(CI).Trim
            MyParent._Scans(prscan).peak_edge = pe

            If cmdAnalyse.Enabled Then
                MyParent._Software.IsSystem = True
                Me.cmdAnalyse_Click(sender, e)
                MyParent._Software.IsSystem = False
            Else
                If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
            End If
        Catch ex As Exception
            Call WriteError("Sub TrackEdge_Scroll", ex)
        End Try
    End Sub

    ''' <summary>
    ''' IsScroll is shared by the smooth, multiplier, X-shift and Y-shift trackbars as a re-entry
    ''' guard. It is cleared in Catch as well, so one failure does not block all four.
    ''' </summary>
    Private Sub TrackSmoothFactor_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackSmoothFactor.Scroll
        If Not IsActivated Then Exit Sub

        Try
            If IsScroll Then Exit Sub
            IsScroll = True


            prscan = MyParent._Scan_Values.PresentScan


            ' Value / 10 rounded to one decimal; for example 25 gives a smoothing factor of 2.5.
            MyParent._Scans(prscan).Smooth_Factor = Math.Round(TrackSmoothFactor.Value / 10, 1)
            lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGFaktor") & " : " & MyParent._Scans(prscan).Smooth_Factor.ToString(CI)
            If Not MyParent._Software.IsSystem Then
                MyParent._Scans(prscan).IsSaved = False
                Call DrawNew()
            End If
            IsScroll = False
        Catch ex As Exception
            IsScroll = False
            Call WriteError("Sub TrackSmoothFactor_Scroll", ex)
        End Try

    End Sub

    Private Sub TrackMultiplicator_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackMultiplicator.Scroll
        If Not IsActivated Then Exit Sub

        Try
            If IsScroll Then Exit Sub
            IsScroll = True

            prscan = MyParent._Scan_Values.PresentScan

            ' Value / 100 rounded to two decimals; for example 150 gives 1.5 and 100 gives 1.
            Dim mult As Double = Math.Round(TrackMultiplicator.Value / 100, 2)
            MyParent._Scans(prscan).Y_Multiplicator = mult
            lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5") & " : " & mult.ToString(CI)
            If Not MyParent._Software.IsSystem Then
                MyParent._Scans(prscan).IsSaved = False
                Call DrawNew()
            End If
            IsScroll = False
        Catch ex As Exception
            IsScroll = False
            Call WriteError("Sub TrackMultiplicator_Scroll", ex)
        End Try

    End Sub

    Private Sub TrackXShift_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackXShift.Scroll
        If Not IsActivated Then Exit Sub

        Try
            If IsScroll Then Exit Sub
            IsScroll = True

            prscan = MyParent._Scan_Values.PresentScan
            ' Centred on 1200 in tenths of a nanometre: 1250 gives +5 nm and 1100 gives -10 nm.
            Dim x_ As Double = Math.Round((TrackXShift.Value - 1200) / 10, 2)
            MyParent._Scans(prscan).X_Shift = x_
            lblXShift.Text = MyParent._lang.GetLangVal("frmScan", "Label6") & ": " & x_.ToString(CI) & " nm"
            If Not MyParent._Software.IsSystem Then
                MyParent._Scans(prscan).IsSaved = False
                Call DrawNew()
            End If
            IsScroll = False
        Catch ex As Exception
            IsScroll = False
            Call WriteError("Sub TrackXShift_Scroll", ex)
        End Try
    End Sub

    Private Sub TrackYShift_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackYShift.Scroll

        If Not IsActivated Then Exit Sub

        Try
            If IsScroll Then Exit Sub
            IsScroll = True

            prscan = MyParent._Scan_Values.PresentScan

            Dim y_ As Double = 0.0
            ' In extinction display the offset is in hundredths: 175 gives 0.25. Otherwise the raw
            ' offset is used: 175 gives 25. lExt supplies the unit shown in the label.
            If MyParent._Draw_Settings.ShowExtinction Then
                y_ = Math.Round((TrackYShift.Value - 150) / 100, 3)
            Else
                y_ = TrackYShift.Value - 150
            End If
            If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
            MyParent._Scans(prscan).Y_Shift = y_
            lblYShift.Text = MyParent._lang.GetLangVal("frmScan", "lblYShift") & ": " & y_.ToString(CI) & " " & lExt
            If Not MyParent._Software.IsSystem Then Call DrawNew()
            IsScroll = False
        Catch ex As Exception
            IsScroll = False
            Call WriteError("Sub TrackYShift_Scroll", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This handler is gated by neither IsActivated nor IsScroll. RedrawEnhanceResolution receives
    ''' the last returned position when it is positive and 0 otherwise. Its result is kept for the
    ''' next scroll.
    ''' </summary>
    Private Sub trcResolutionFactor_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trcResolutionFactor.Scroll
        Try
            Label7.Text = "Resolution factor : " & trcResolutionFactor.Value.ToString(CI).Trim
            If EnhancedPosition > 0 Then
                EnhancedPosition = MyParent.RedrawEnhanceResolution(trcResolutionFactor.Value, EnhancedPosition)
            Else
                EnhancedPosition = MyParent.RedrawEnhanceResolution(trcResolutionFactor.Value, 0)
            End If

        Catch ex As Exception
            Call WriteError("Sub trcResolutionFactor_Scroll", ex)
        End Try

    End Sub
    ''' <summary>
    ''' CheckedChanged also fires when Checked is set in code, so IsActivated keeps setup from
    ''' touching the scan. Smooth uses the sign convention 100 for on and -99 for off, and the
    ''' smoothing trackbar is enabled only while it is on.
    ''' </summary>
    Private Sub chkGlaetten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGlaetten.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False
            If chkGlaetten.Checked = True Then
                TrackSmoothFactor.Enabled = True
                MyParent._Scans(prscan).Smooth = 100
            Else
                TrackSmoothFactor.Enabled = False
                MyParent._Scans(prscan).Smooth = -99
            End If


        Catch ex As Exception
            Call WriteError("Sub CheckBox5_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both the radio that becomes checked and the one that is cleared.
    ''' Only the checked one changes settings, but both reach DrawNew, and this call does not test
    ''' IsSystem.
    ''' </summary>
    Private Sub rbtOverLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtOverLay.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If rbtOverLay.Checked = True Then
                MyParent.ToolStripStatusLabel11.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton1")
                MyParent._Scan_Settings.Overwrite_Scans = False
                Call EnableElements()
            End If
            Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub rbtOverLay_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub rbtOverWrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtOverWrite.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            If rbtOverWrite.Checked = True Then
                MyParent.ToolStripStatusLabel11.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton2")
                MyParent._Scan_Settings.Overwrite_Scans = True
                Call DisableElements()
            End If
            Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub rbtOverWrite_CheckedChanged", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the mode from the current Checked state, whichever way it changed. Unlike the
    ''' CheckedChanged handler, the redraw here is skipped while IsSystem is set.
    ''' </summary>
    Private Sub rbtOverWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtOverWrite.Click
        Try
            If Not IsActivated Then Exit Sub
            If rbtOverWrite.Checked Then
                MyParent._Scan_Settings.Overwrite_Scans = True
                MyParent.ToolStripStatusLabel11.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton2")
                Call DisableElements()
            Else
                MyParent._Scan_Settings.Overwrite_Scans = False
                MyParent.ToolStripStatusLabel11.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton1")
                Call EnableElements()
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub RadioButton2_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the checkbox state into Use_Factor of the scan selected now.
    ''' </summary>
    Private Sub chkUseFactor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFactor.Click
        Try
            If Not IsActivated Then Exit Sub
            prscan = MyParent._Scan_Values.PresentScan

            If chkUseFactor.Checked = True Then
                MyParent._Scans(prscan).Use_Factor = True
            Else
                MyParent._Scans(prscan).Use_Factor = False
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub chkUseFactor_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three checkboxes. Nothing is stored here; it only redraws.
    ''' </summary>
    Private Sub chkDrawPeakMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawPeakMarks.Click, chkDrawValleyMarks.Click, chkNM.Click
        If Not IsActivated Then Exit Sub
        If Not MyParent._Software.IsSystem Then Call DrawNew()

    End Sub

    ''' <summary>
    ''' Draw_Zero_Line is a shared draw setting, not a per-scan field, so it affects whichever scan
    ''' is drawn.
    ''' </summary>
    Private Sub chkNullLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNullLine.Click
        Try
            If Not IsActivated Then Exit Sub
            prscan = MyParent._Scan_Values.PresentScan
            If chkNullLine.Checked Then
                MyParent._Draw_Settings.Draw_Zero_Line = True
            Else
                MyParent._Draw_Settings.Draw_Zero_Line = False
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub chkNullLine_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Smooth for the scan from PresentScan, while chkGlaetten_CheckedChanged writes to the
    ''' stored prscan; a user click raises both.
    ''' </summary>
    Private Sub chkGlaetten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGlaetten.Click
        Try
            If Not IsActivated Then Exit Sub
            If chkGlaetten.Checked Then
                MyParent._Scans(MyParent._Scan_Values.PresentScan).Smooth = 100
            Else
                MyParent._Scans(MyParent._Scan_Values.PresentScan).Smooth = -99
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub chkGlaetten_Click_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Small_Symbols is shared by this radio button and rbtUseBigSymbols; each handler sets it from
    ''' its own Checked state.
    ''' </summary>
    Private Sub rbtUseSmallSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtUseSmallSymbols.Click
        Try
            If Not IsActivated Then Exit Sub
            If rbtUseSmallSymbols.Checked Then
                MyParent._Scan_Settings.Small_Symbols = True
            Else
                MyParent._Scan_Settings.Small_Symbols = False
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub rbtUseSmallSymbols_Click", ex)
        End Try
    End Sub

    Private Sub rbtUseBigSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtUseBigSymbols.Click
        Try
            If Not IsActivated Then Exit Sub
            If rbtUseBigSymbols.Checked Then
                MyParent._Scan_Settings.Small_Symbols = False
            Else
                MyParent._Scan_Settings.Small_Symbols = True
            End If
            If Not MyParent._Software.IsSystem Then Call DrawNew()
        Catch ex As Exception
            Call WriteError("Sub rbtUseBigSymbols_Click", ex)
        End Try
    End Sub


End Class
