' Sets up and runs a child window of the parent that shows the present scan. On load, the window
' takes a fixed size and finds any open kinetics and method windows. It then loads the present
' scan's peak parameters into track bars, resets the display offsets, and copies the draw settings
' into the check boxes. Set_Text fills all captions and tool tips from the parent's language
' table. Activation caches the picture box origin, a Graphics object and scan 0's time stamp, and
' sets IsActivated, which the mouse handlers test before doing anything. Calc_X and Calc_Y convert
' pixels to data units and raise the shared IsBlocked flag on a NaN or infinite result; MouseEnter
' does nothing while that flag is set.
Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

    '********************************************************
    'Form und Menüs laden
    '********************************************************
    Private Sub frmScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The whole setup runs inside one Try. Any exception is logged with WriteError and skips
        ' the rest of the block, but the three steps after End Try still run.
        Try

            Width = 1020
            Height = 620
            ' Windows older than Vista get 12 extra pixels of height. The resulting size is frozen
            ' at the end through MinimumSize and MaximumSize.
            If Not MyParent.Runs_On_Vista Then Height = Height + 12

            ' IsSystem stays True while the controls are filled, so code that tests it (as the
            ' label editor below does) does not mark the scan as unsaved. It is set back to False
            ' at the end of the Try block.
            MyParent._Software.IsSystem = True

            ' lExt is the unit suffix for the Y-shift label. It is the language text for the
            ' extinction column when extinction is shown, and "T[%]" otherwise.
            If MyParent._Draw_Settings.ShowExtinction Then
                lExt = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
            Else
                lExt = "T[%]"
            End If

            '1. Scan festlegen und Parameter laden
            Dim prscan As Integer = MyParent._Scan_Values.PresentScan
            ' CheckOpenWindow gives an index into MdiChildren. Any result not above -99 means the
            ' window is not open, so the form keeps Nothing instead of a typed reference.
            Dim mindex As Integer = MyParent.CheckOpenWindow("frmKinetik")

            If mindex > -99 Then
                Kinetikfenster = CType(MyParent.MdiChildren(mindex), frmKinetik)
            Else
                Kinetikfenster = Nothing
            End If

            mindex = MyParent.CheckOpenWindow("frmMethodCenter")

            If mindex > -99 Then
                Methodenfenster = CType(MyParent.MdiChildren(mindex), frmMethodCenter)
            Else
                Methodenfenster = Nothing
            End If

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            ' The resolution factor bar and its caption stay hidden and disabled, even though they
            ' are given a range further down.
            Label7.Visible = False
            trcResolutionFactor.Visible = False

            Set_Text()

            Dim iBuff As Double = -99


            'Peakhöhe
            TrackMinPeakHeight.Maximum = 900
            TrackMinPeakHeight.Minimum = 2
            TrackMinPeakHeight.SmallChange = 1
            TrackMinPeakHeight.LargeChange = 10
            TrackMinPeakHeight.TickFrequency = 100

            ' The peak bars work in thousandths. A stored minimum peak height of 0.125 becomes
            ' Value 125, and the label divides by 10, so it shows 12.5%. Only the lower bound is
            ' clamped. A stored value above the maximum of 900 makes the Value setter throw, which
            ' ends the load in the Catch.
            iBuff = MyParent._Scans(prscan).peak_min_height * 1000.0

            If CInt(iBuff) < TrackMinPeakHeight.Minimum Then
                TrackMinPeakHeight.Value = TrackMinPeakHeight.Minimum
            Else
                TrackMinPeakHeight.Value = CInt(iBuff)
            End If

            Label1.Text = MyParent._lang.GetLangVal("frmScan", "Label1") & " : " & CStr(TrackMinPeakHeight.Value / 10) & "%"

            'Delta E
            '-------
            TracDeltaE.Maximum = 1000
            TracDeltaE.Minimum = 1
            TracDeltaE.SmallChange = 1
            TracDeltaE.LargeChange = 5
            TracDeltaE.TickFrequency = 100

            ' Delta E uses the same thousandths scale, and its label divides by 1000 to get back
            ' to the stored unit: a stored 0.05 gives Value 50 and shows 0.05.
            iBuff = MyParent._Scans(prscan).peak_de * 1000.0

            If CInt(iBuff) < TracDeltaE.Minimum Then
                TracDeltaE.Value = TracDeltaE.Minimum
            Else
                TracDeltaE.Value = CInt(iBuff)
            End If

            Label2.Text = MyParent._lang.GetLangVal("frmScan", "Label2") & " : " & CStr(TracDeltaE.Value / 1000)

            'Peak Edge
            '---------
            TrackEdge.Maximum = 12
            TrackEdge.Minimum = 0
            TrackEdge.SmallChange = 1
            TrackEdge.LargeChange = 2
            TrackEdge.TickFrequency = 2

            ' Peak edge only ranges from 0 to 12 on the bar, so only stored values from 0 up to
            ' 0.012 fit. For example, 0.004 becomes Value 4 and the label shows 0.004.
            iBuff = MyParent._Scans(prscan).peak_edge * 1000.0

            If CInt(iBuff) < TrackEdge.Minimum Then
                TrackEdge.Value = TrackEdge.Minimum
            Else
                TrackEdge.Value = CInt(iBuff)
            End If

            Label4.Text = MyParent._lang.GetLangVal("frmScan", "Label4_2") & " : " & CStr(TrackEdge.Value / 1000)

            'SmoothFactor
            '------------
            TrackSmoothFactor.Maximum = 80
            TrackSmoothFactor.Minimum = 2
            ' Unlike the three peak parameters, the smoothing factor is not read from the scan.
            ' The bar is set to 15, and the scan's Smooth_Factor is overwritten with 15 / 10 =
            ' 1.5.
            TrackSmoothFactor.Value = 15
            TrackSmoothFactor.SmallChange = 1
            TrackSmoothFactor.LargeChange = 5
            TrackSmoothFactor.TickFrequency = 10

            prscan = MyParent._Scan_Values.PresentScan

            MyParent._Scans(prscan).Smooth_Factor = Math.Round(TrackSmoothFactor.Value / 10, 3)
            lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGFaktor") & " : " & MyParent._Scans(prscan).Smooth_Factor.ToString(CI)

            'Y Multiplikator
            'Y_Multiplicator
            TrackMultiplicator.Maximum = 400
            TrackMultiplicator.Minimum = 1
            ' The Y multiplier is reset the same way: 100 / 100 = 1. The bar range of 1 to 400
            ' corresponds to factors from 0.01 to 4.
            TrackMultiplicator.Value = 100
            TrackMultiplicator.SmallChange = 1
            TrackMultiplicator.LargeChange = 10
            TrackMultiplicator.TickFrequency = 50

            MyParent._Scans(prscan).Y_Multiplicator = Math.Round(TrackMultiplicator.Value / 100, 2)
            lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5") & " : " & MyParent._Scans(prscan).Y_Multiplicator.ToString(CI)

            'X Shift
            TrackXShift.Maximum = 2400
            TrackXShift.Minimum = 0
            ' The X shift bar is centred at 1200 and counts tenths of a nanometre. It spans -120
            ' to +120 nm: Value 1200 gives 0, and Value 1215 would give 1.5 nm.
            TrackXShift.Value = 1200
            TrackXShift.SmallChange = 1
            TrackXShift.LargeChange = 10
            TrackXShift.TickFrequency = 100

            MyParent._Scans(prscan).X_Shift = Math.Round((TrackXShift.Value - 1200) / 10, 2)
            lblXShift.Text = "X-Shift: " & MyParent._Scans(prscan).X_Shift.ToString(CI) & " nm"

            'Y Shift
            TrackYShift.Maximum = 300
            TrackYShift.Minimum = 0
            ' The Y shift bar is also centred (150 of 0 to 300). The scan's Y_Shift starts at 0,
            ' matching the label text written next.
            TrackYShift.Value = 150
            TrackYShift.SmallChange = 1
            TrackYShift.LargeChange = 10
            TrackYShift.TickFrequency = 25

            MyParent._Scans(prscan).Y_Shift = 0
            lblYShift.Text = "Y-Shift: 0 " + lExt

            'Resolution Factor
            trcResolutionFactor.Maximum = 20
            trcResolutionFactor.Minimum = 1
            trcResolutionFactor.Value = 2
            trcResolutionFactor.SmallChange = 1
            trcResolutionFactor.LargeChange = 2
            trcResolutionFactor.TickFrequency = 5
            trcResolutionFactor.Enabled = False

            Label7.Enabled = False

            SetScanList()

            ptsStart.X = 0
            ptsStart.Y = 0

            Start_Controls()

            ' rbtOverLay is checked first so that one of the pair is always set. The
            ' Overwrite_Scans setting then either switches to overwrite or keeps overlay.
            rbtOverLay.Checked = True
            If MyParent._Scan_Settings.Overwrite_Scans Then
                rbtOverWrite.Checked = True
            Else
                rbtOverLay.Checked = True
            End If

            cmdFarbe.Visible = True
            lblFarbe.Visible = True

            If MyParent._Scan_Settings.Small_Symbols Then
                rbtUseSmallSymbols.Checked = True
            Else
                rbtUseBigSymbols.Checked = True
            End If

            cmdBericht.Enabled = False
            lblStatus.Text = String.Empty

            prscan = MyParent._Scan_Values.PresentScan

            ' Empty titles are replaced in the scan itself by the marker "not_set", so the choice
            ' below only has to compare against that one value.
            If MyParent._Scans(prscan).GeneralExperimentTitle = String.Empty Then MyParent._Scans(prscan).GeneralExperimentTitle = "not_set"
            If MyParent._Scans(prscan).ExperimentTitle = String.Empty Then MyParent._Scans(prscan).ExperimentTitle = "not_set"
            If MyParent._Scans(prscan).SampleName = String.Empty Then MyParent._Scans(prscan).SampleName = "not_set"


            'Probenname oder expermimenttitle übernehmen
            If MyParent._Scans(prscan).SampleName <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).SampleName
            ElseIf MyParent._Scans(prscan).ExperimentTitle <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).ExperimentTitle
            ElseIf MyParent._Scans(prscan).ExperimentTitle <> "not_set" Then
                txtSampleName.Text = MyParent._Scans(prscan).ExperimentTitle
            Else
                txtSampleName.Text = "Scan No. #" + (prscan + 1).ToString(CI)
            End If

            ' AlterTitel keeps the trimmed name as shown at load. Clearing the selection keeps the
            ' text from appearing highlighted.
            AlterTitel = txtSampleName.Text.Trim
            txtSampleName.SelectionStart = 0
            txtSampleName.SelectionLength = 0
            txtSampleName.DeselectAll()
            txtSampleName.Refresh()

            'Gaussoption
            If MyParent._Draw_Settings.Draw_Gauss Then
                chkDrawGauss.Checked = True
            Else
                chkDrawGauss.Checked = False
            End If

            'Nullinie
            If MyParent._Draw_Settings.Draw_Zero_Line Then
                chkNullLine.Checked = True
            Else
                chkNullLine.Checked = False
            End If

            'Doppellinie
            If MyParent._Draw_Settings.Draw_Thick_Line Then
                chkThickLine.Checked = True
            Else
                chkThickLine.Checked = False
            End If

            'Glätten
            If MyParent._Scans(prscan).Smooth > 0 Then
                chkGlaetten.Checked = True
            Else
                chkGlaetten.Checked = False
            End If

            'show peak marks
            If MyParent._Scans(prscan).Peak_marks > 0 Then
                chkDrawPeakMarks.Checked = True
            Else
                chkDrawPeakMarks.Checked = False
            End If

            'beschriften
            If MyParent._Scans(prscan).Peak_Descriptions Then
                chkNM.Checked = True
            Else
                chkNM.Checked = False
            End If

            'show valleys marks
            If MyParent._Scans(prscan).Valley_marks > 0 Then
                chkDrawValleyMarks.Checked = True
            Else
                chkDrawValleyMarks.Checked = False
            End If

            MyParent.mnCopyGraphic.Enabled = True
            MyParent.mnSaveGraphic.Enabled = True
            MyParent.mnFensterAnordnen.Enabled = True

            ' From here on, changes made by the user count as edits again.
            MyParent._Software.IsSystem = False

            PictureBox1.Focus()

            MyParent.Show_Scan_ToolStrip()
            MyParent.Hide_Other_ToolStrip()

            ' Setting both MinimumSize and MaximumSize to the current size stops the window from
            ' being resized. It stays at 1020 by 620, or 1020 by 632 before Vista.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try

        ' These steps run even if the Try block failed. Mouse tracking starts off, SetLampentest
        ' runs, and the rescan button stays disabled until the parent reports that a zero scan was
        ' performed.
        chkMouseTracking.Checked = False
        SetLampentest()
        If Not MyParent._Zero_Scan_Performed Then cmdNeuScannen.Enabled = False

    End Sub

    ''' <summary>
    ''' Fills every caption, menu entry and tool tip from the parent's language table, keyed by a
    ''' form name and an entry name. As a side effect, it moves the Y shift bar back to its centre
    ''' and sets the present scan's Y_Shift to 0. Any call therefore discards a Y shift the user
    ''' made.
    ''' </summary>
    Friend Sub Set_Text()
        Try

            Me.Text = MyParent._lang.GetLangVal("frmScan", "Me.Text")

            GroupBox1.Text = MyParent._lang.GetLangVal("frmScan", "GroupBox1")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmScan", "GroupBox2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmScan", "GroupBox3")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmScan", "GroupBox4")

            ' These plain captions are replaced at the end of the method by texts that also carry
            ' the current values.
            Label1.Text = MyParent._lang.GetLangVal("frmScan", "Label1")
            Label2.Text = MyParent._lang.GetLangVal("frmScan", "Label2")
            lblAktuellerScan.Text = MyParent._lang.GetLangVal("General", "AScan")
            Label4.Text = MyParent._lang.GetLangVal("frmScan", "Label4_2")
            lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5")
            lblXShift.Text = MyParent._lang.GetLangVal("frmScan", "Label6")
            lblYShift.Text = MyParent._lang.GetLangVal("frmScan", "lblYShift")
            ' The colour caption reuses an entry filed under another form's section of the
            ' language table.
            lblFarbe.Text = MyParent._lang.GetLangVal("frmFrobenwechsler", "chkLoadColorMethods")
            lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGFaktor")

            chkUseFactor.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox1")
            chkDrawPeakMarks.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox2")
            chkDrawValleyMarks.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox3")
            chkNullLine.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox4")
            chkGlaetten.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox5")
            chkDrawGauss.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox6")
            chkMouseTracking.Text = MyParent._lang.GetLangVal("frmScan", "CheckBox7")
            chkThickLine.Text = MyParent._lang.GetLangVal("frmScan", "ThickLine")
            rbtOverLay.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton1")
            rbtOverWrite.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton2")
            rbtUseSmallSymbols.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton3")
            rbtUseBigSymbols.Text = MyParent._lang.GetLangVal("frmScan", "RadioButton4")

            toolmnEinstellungen.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
            toolmnExtinktion.Text = MyParent._lang.GetLangVal("frmEinstellungen", "optExtinktion")
            toolmnTransmission.Text = MyParent._lang.GetLangVal("frmEinstellungen", "optTransmission")
            toolmnZeiger.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseInfo")
            toolmnGRFadenkreuz.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseCross")
            toolmnKLFadenkreuz.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseCursor")
            toolmnBeschriften.Text = MyParent._lang.GetLangVal("frmScan", "ToolTipIcon14")

            TrackYShift.Value = 150

            If MyParent._Draw_Settings.ShowExtinction Then
                lExt = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
            Else
                lExt = "T[%]"
            End If

            lblYShift.Text = "Y-Shift: 0 " + lExt

            MyParent._Scans(MyParent._Scan_Values.PresentScan).Y_Shift = 0

            ToolTip1.SetToolTip(cmdPeakAnalyse, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon15"))
            ToolTip1.SetToolTip(cmdLabel, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon14"))
            ToolTip1.SetToolTip(cmdBericht, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon8"))
            ToolTip1.SetToolTip(cmdDrucken, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon9"))
            ToolTip1.SetToolTip(cmdClose, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon10"))
            ' The four zero buttons share the same tool tip text.
            ToolTip1.SetToolTip(cmdZero4, MyParent._lang.GetLangVal("frmScan", "ToolTipcmdZero"))
            ToolTip1.SetToolTip(cmdZero3, MyParent._lang.GetLangVal("frmScan", "ToolTipcmdZero"))
            ToolTip1.SetToolTip(cmdZero2, MyParent._lang.GetLangVal("frmScan", "ToolTipcmdZero"))
            ToolTip1.SetToolTip(cmdZero1, MyParent._lang.GetLangVal("frmScan", "ToolTipcmdZero"))
            ToolTip1.SetToolTip(cmdAddPLus, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon11"))
            ToolTip1.SetToolTip(cmdAddMinus, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon12"))
            ToolTip1.SetToolTip(cmdVergleich, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon1"))
            ToolTip1.SetToolTip(cmdAnalyse, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon2"))
            ToolTip1.SetToolTip(cmdNullLinie, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon3"))
            ToolTip1.SetToolTip(cmdAusZoomen, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon5"))
            ToolTip1.SetToolTip(cmdYGrid, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon6"))
            ToolTip1.SetToolTip(cmdXGrid, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon7"))
            ToolTip1.SetToolTip(cmdKinetik, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon13"))
            ToolTip1.SetToolTip(cmdNeuScannen, MyParent._lang.GetLangVal("frmScan", "ToolTip NewScan"))
            ToolTip1.SetToolTip(cmdFarbe, MyParent._lang.GetLangVal("frmScan", "cmdFarbe"))

            ' The value labels are rebuilt from the current bar positions using the same scaling
            ' as the load handler: tenths with a percent sign for peak height, thousandths for
            ' delta E and edge.
            Label1.Text = MyParent._lang.GetLangVal("frmScan", "Label1") & " : " & CStr(TrackMinPeakHeight.Value / 10) & "%"
            Label2.Text = MyParent._lang.GetLangVal("frmScan", "Label2") & " : " & CStr(TracDeltaE.Value / 1000)
            Label4.Text = MyParent._lang.GetLangVal("frmScan", "Label4_2") & " : " & CStr(TrackEdge.Value / 1000)

            ' prscan here is not the local declared in the load handler. It is a member that
            ' CalcTrackFactors also assigns, so these labels read whichever scan index it last
            ' held.
            lblGFaktor.Text = MyParent._lang.GetLangVal("frmScan", "lblGFaktor") & " : " & MyParent._Scans(prscan).Smooth_Factor.ToString(CI)
            lblMultiplikator.Text = MyParent._lang.GetLangVal("frmScan", "Label5") & " : " & MyParent._Scans(prscan).Y_Multiplicator.ToString(CI)

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    Private Sub frmScan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try

            ' KorX and KorY cache the picture box origin within the form each time the form
            ' becomes active.
            KorX = PictureBox1.Location.X
            KorY = PictureBox1.Location.Y

            ' A new Graphics for the picture box is created on every activation and kept in grO.
            ' The label editor uses it to measure text.
            grO = PictureBox1.CreateGraphics()
            IsBlocked = False
            IsActivated = True

            ' NullPunkt always takes scan 0's time stamp, whichever scan is present.
            NullPunkt = CInt(MyParent._Scans(0).TimeStamp)

            If Not MyParent._Zero_Scan_Performed Then cmdNeuScannen.Enabled = False

            ' The smoothing factor bar can only be used while smoothing is switched on.
            If chkGlaetten.Checked Then
                TrackSmoothFactor.Enabled = True
            Else
                TrackSmoothFactor.Enabled = False
            End If

        Catch ex As Exception
            WriteError("Sub frmScan_Activated", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses the mapping pixel = value * Faktor_X + b_X and rounds to one decimal. With b_X 50
    ''' and Faktor_X 2, pixel 250 gives (250 - 50) / 2 = 100.0. A zero factor produces an infinite
    ''' or NaN result, which sets IsBlocked. If an exception occurs, the result stays -99.
    ''' </summary>
    Friend Function Calc_X(ByVal XPos As Integer) As Double
        Dim XWert As Double = -99
        Try

            IsBlocked = False
            XWert = Math.Round((XPos - MyParent._Scan_Settings.b_X) / MyParent._Scan_Settings.Faktor_X, 1)

            If Double.IsNaN(XWert) Then IsBlocked = True
            If Double.IsInfinity(XWert) Then IsBlocked = True

        Catch ex As Exception
            WriteError("Sub Calc_X, XPos = " + XPos.ToString(CI), ex)
        End Try
        Return XWert
    End Function

    ''' <summary>
    ''' Does the same reversal for Y, rounded to three decimals. With b_Y 400 and Faktor_Y -200,
    ''' pixel 300 gives (300 - 400) / -200 = 0.5. IsBlocked is cleared first, so the flag reflects
    ''' only the latest conversion.
    ''' </summary>
    Friend Function Calc_Y(ByVal YPos As Integer) As Double
        Dim YWert As Double = -99
        Try

            IsBlocked = False
            YWert = Math.Round((YPos - MyParent._Scan_Settings.b_Y) / MyParent._Scan_Settings.Faktor_Y, 3)

            If Double.IsNaN(YWert) Then IsBlocked = True
            If Double.IsInfinity(YWert) Then IsBlocked = True

        Catch ex As Exception
            WriteError("Sub Calc_Y, YPos = " + YPos.ToString(CI), ex)
        End Try
        Return YWert
    End Function

    ''' <summary>
    ''' Returns only the pixel offset from b_Y, without dividing by Faktor_Y. With b_Y 400, pixel
    ''' 300 gives -100.
    ''' </summary>
    Friend Function Calc_Y2(ByVal YPos As Integer) As Double
        Dim YWert As Double = -99
        Try

            IsBlocked = False
            YWert = Math.Round(YPos - MyParent._Scan_Settings.b_Y, 3)

            If Double.IsNaN(YWert) Then IsBlocked = True
            If Double.IsInfinity(YWert) Then IsBlocked = True

        Catch ex As Exception
            WriteError("Sub Calc_Y, YPos = " + YPos.ToString(CI), ex)
        End Try
        Return YWert
    End Function

    ''' <summary>
    ''' Maps a data value forward to a whole pixel, reversing the Calc_Y example: 0.5 * -200 + 400 =
    ''' 300. There is no Try here, so a NaN or out-of-range result makes CInt throw to the caller.
    ''' </summary>
    Private Function Calc_Inv_Y(ByVal YWert As Double) As Integer
        Return CInt(Math.Round(YWert * MyParent._Scan_Settings.Faktor_Y + MyParent._Scan_Settings.b_Y, 0))
    End Function

    ''' <summary>
    ''' This is the X counterpart of Calc_Inv_Y: 100 * 2 + 50 = 250 pixels, which reverses the
    ''' Calc_X example.
    ''' </summary>
    Private Function Calc_Inv_X(ByVal XWert As Double) As Integer
        Return CInt(Math.Round(XWert * MyParent._Scan_Settings.Faktor_X + MyParent._Scan_Settings.b_X, 0))
    End Function

    ''' <summary>
    ''' Builds a linear map from X value to point index for the present scan. MouseF is points per X
    ''' unit and MouseB is the offset, so index = X * MouseF + MouseB. For 401 points from 200 to
    ''' 600, MouseF = 400 / 400 = 1 and MouseB = -200, so X 350 maps to index 150. The method also
    ''' stores the present index in prscan.
    ''' </summary>
    Private Sub CalcTrackFactors()
        Try
            prscan = MyParent._Scan_Values.PresentScan
            MouseF = (MyParent._Scans(prscan).Count - 1) / (MyParent._Scans(prscan).XPoint(MyParent._Scans(prscan).Count - 1) - MyParent._Scans(prscan).XPoint(0))
            MouseB = -1 * MyParent._Scans(prscan).XPoint(0) * MouseF
        Catch ex As Exception
            WriteError("Sub CalcTrackFactors", ex)
        End Try
    End Sub

    ''' <summary>
    ''' In label mode, a double click edits the first label of the present scan that matches pred.
    ''' This form is passed to the dialog as caller. After the dialog closes, the result is read
    ''' from this form's fields such as ScanLabelDeleted and ScanLabelText.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick1(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles PictureBox1.DoubleClick
        Dim dres As DialogResult = DialogResult.None

        Try

            If IsInLabelMode Then

                ' When nothing matches, Array.Find returns the element type's default. The Text
                ' test below treats a Nothing text as no match.
                Result = Array.Find(MyParent._Scans(prscan).Labels, pred)

                If Not IsNothing(Result.Text) Then

                    Using frmLabel As New frmScanLabel
                        With frmLabel
                            .SetMyParent = MyParent
                            .Set_Caller = Me
                            .Text = MyParent._lang.GetLangVal("frmScan", "InputBox Title2")
                            .Label1.Text = MyParent._lang.GetLangVal("frmScan", "InputBox Promt2")
                            .txtBeschriftung.Text = Result.Text
                            .Set_Color = Result.Color
                            .Set_Font = Result.Font
                            .cmdDelete.Enabled = True

                            If Result.Vertical Then
                                .rbtSenkrecht.Checked = True
                            Else
                                .rbtWaagerecht.Checked = True
                            End If

                            dres = .ShowDialog()
                        End With
                    End Using

                    ' The dialog has already been disposed at this point, so its outcome comes
                    ' only from this form's fields. Abort and Cancel both leave the label
                    ' unchanged.
                    If dres = DialogResult.Abort Or dres = DialogResult.Cancel Then Return

                    If ScanLabelDeleted Then

                        ' The scan is marked as unsaved only outside system updates.
                        If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False

                        ' After the label is deleted, DrawNew redraws the plot without it.
                        DeleteLabel(Result.Index)
                        DrawNew()
                    ElseIf ScanLabelText <> String.Empty Then

                        MyParent._Scans(prscan).Labels(Result.Index).Text = ScanLabelText
                        MyParent._Scans(prscan).Labels(Result.Index).Vertical = ScanLabelIsVertical
                        MyParent._Scans(prscan).Labels(Result.Index).Color = ScanLabelColor
                        MyParent._Scans(prscan).Labels(Result.Index).Font = New Font(ScanLabelFontName, ScanLabelSize, ScanLabelStyle, GraphicsUnit.Point)

                        ' Label sizes are stored in data units. A pixel length w is converted by
                        ' mapping the pixels w and 2w and taking the difference, which cancels the
                        ' offset b. With Faktor_X 2 and a 60-pixel-wide text, Calc_X(120) -
                        ' Calc_X(60) = 30 units.
                        Dim w As Double = 0

                        ' For a vertical label the text is turned, so its measured width becomes
                        ' the label height and its measured height becomes the label width.
                        If ScanLabelIsVertical Then

                            w = grO.MeasureString(ScanLabelText, MyParent._Scans(prscan).Labels(Result.Index).Font).Width
                            ' The Y difference is taken as Calc_Y(w) - Calc_Y(2w), the reverse
                            ' order of the X difference. With the example Faktor_Y of -200, this
                            ' comes out positive.
                            w = (Calc_Y(CInt(w)) - Calc_Y(CInt(2 * w)))
                            MyParent._Scans(prscan).Labels(Result.Index).Height = w

                            w = grO.MeasureString(ScanLabelText, MyParent._Scans(prscan).Labels(Result.Index).Font).Height
                            w = (Calc_X(CInt(2 * w)) - Calc_X(CInt(w)))
                            MyParent._Scans(prscan).Labels(Result.Index).Width = w

                        Else

                            w = grO.MeasureString(ScanLabelText, MyParent._Scans(prscan).Labels(Result.Index).Font).Width
                            w = Calc_X(CInt(2 * w)) - Calc_X(CInt(w))
                            MyParent._Scans(prscan).Labels(Result.Index).Width = w

                            w = grO.MeasureString(ScanLabelText, MyParent._Scans(prscan).Labels(Result.Index).Font).Height
                            w = (Calc_Y(CInt(w)) - Calc_Y(CInt(2 * w)))
                            MyParent._Scans(prscan).Labels(Result.Index).Height = w

                        End If

                        If Not MyParent._Software.IsSystem Then MyParent._Scans(prscan).IsSaved = False

                        DrawNew()
                    End If
                End If
            End If

        Catch ex As Exception
            WriteError("Sub PictureBox1_DoubleClick1", ex)
        Finally
            dres = DialogResult.None
        End Try

    End Sub

    Private Sub ControlPictureBox()

        ' Cursor.Position is in screen coordinates, so the fixed bounds below are compared against
        ' the pointer's place on the screen, not within the picture box.
        Dim pos As Point = Cursor.Position

        Try

            ' With mouse tracking on, the pointer in the screen area left of 728 and above 140
            ' leaves the display untouched. So does any pointer below screen row 605.
            If chkMouseTracking.Checked And pos.X < 728 And pos.Y < 140 Then
                Return
            ElseIf pos.Y > 605 Then
                Return
            End If

            ' Outside label mode, SetReady runs before the early exits below.
            If Not IsInLabelMode Then SetReady()

            If Beendet = True Then Return
            If MyParent.ActiveMdiChild.Name <> Me.Name Then Return

            ' With the pointer outside the plot, the parent's status fields show only their unit
            ' captions instead of values.
            MyParent.ToolStripStatusLabel5.Text = " nm "
            MyParent.ToolStripStatusLabel6.Text = " Ext. "
            MyParent.ToolStripStatusLabel7.Text = " T [%] "

            PictureBox1.Refresh()
            Me.Refresh()

        Catch ex As Exception
            WriteError("Sub ControlPictureBox", ex)
        Finally
            pos = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Ignored until the form has been activated once. Otherwise it restores the cursor hidden on
    ''' enter and then tidies the status display.
    ''' </summary>
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave

        If Not IsActivated Then Return

        ShowCursor()

        ControlPictureBox()

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        If Not IsActivated Then Return

        Try

            ' The system cursor is hidden over the plot. Taking focus lets the picture box receive
            ' wheel events.
            HideCursor()

            PictureBox1.Focus()

            If Beendet = True Then Return
            If MyParent.ActiveMdiChild Is Nothing Then Return
            If MyParent.ActiveMdiChild.Name <> Me.Name Then Return
            If IsBlocked Then Return
            ' f1 remembers the last screen position handled, so entering again at the same point
            ' skips the recalculation.
            If f1.X = Cursor.Position.X And f1.Y = Cursor.Position.Y Then Return

            f1.X = Cursor.Position.X
            f1.Y = Cursor.Position.Y

            ' The index mapping is recalculated for the scan that is present at that moment, in
            ' case another scan was selected.
            CalcTrackFactors()

            PictureBox1.Refresh()
            Me.Refresh()

        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseEnter", ex)
        End Try

    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel

        If Not IsActivated Then Return

        Try

            If MyParent.ActiveMdiChild Is Nothing Then Return
            If MyParent.ActiveMdiChild.Name <> Me.Name Then Return

            Dim pos As Point = Cursor.Position

            ' Each wheel event moves the screen cursor by exactly one pixel, whatever the size of
            ' Delta. Moving the wheel forward moves it right; backward or zero moves it left.
            If e.Delta > 0 Then
                pos.X += 1
            Else
                pos.X -= 1
            End If

            ' MousePoint.X records the new screen X before the cursor is moved there.
            MousePoint.X = pos.X
            Cursor.Position = pos

        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseWheel, e.Button = " & e.Button.ToString & ", e.X = " & e.X.ToString(CI) & ", e.Y = " & e.Y.ToString(CI), ex)
        End Try

    End Sub

End Class
