''' <summary>
''' Dialog for editing the parent window's scan display settings. These cover the X and Y axis
''' ranges and intervals, automatic scaling, extinction versus transmission, cross or cursor, thick
''' lines, the peak report, exporting all scans, minimum width and scan colour, plus a list of named
''' favourite setting sets. Load copies values from MyParent's _Scan_Settings and _Draw_Settings
''' into the controls, and cmdOK_Click runs CheckValues before writing them back. Favourites are
''' rows in MyParent._dsScan_Favorites: cmdSave_Click adds them, selecting one in the list loads it,
''' and a DELETED flag hides it. IsSystem and IsActivated keep their start values until Shown, so
''' control events raised while Load fills the form do not count as user edits. HasChanged drives
''' the unsaved-changes prompt on closing, E_Has_Changed makes closing redraw the parent's scan, and
''' SetMyParent must be assigned before the form loads.
''' </summary>
Friend Class frmScanEinstellungen

    ''' <summary>
    ''' Owning window that supplies settings, language texts, the favourites dataset and error
    ''' logging; assigned through SetMyParent.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Invariant culture, so numbers written into the text boxes use a period as decimal separator,
    ''' the only separator Val understands when the values are read back.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Set when the user switches between extinction and transmission; on closing it makes the
    ''' parent redraw scan 1, and cmdOK_Click does not reset it.
    ''' </summary>
    Private E_Has_Changed As Boolean = False
    ''' <summary>
    ''' True while the form fills its own controls; Shown clears it, after which change handlers
    ''' mark HasChanged.
    ''' </summary>
    Private IsSystem As Boolean = True
    ''' <summary>
    ''' False until Shown; most CheckedChanged handlers and the list and trackbar handlers return
    ''' early while it is False, so Load's assignments do not trigger their side effects.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Marks edits not yet applied by cmdOK_Click; FormClosing asks before discarding them.
    ''' </summary>
    Private HasChanged As Boolean = False
    ''' <summary>
    ''' Filtered view of non-deleted favourite rows built by FillList; list box index i corresponds
    ''' to view row i, which cmdDelete_Click and lstFavoriten_SelectedIndexChanged rely on.
    ''' </summary>
    Private dvFavoriten As DataView = Nothing

    Private Sub frmScanEinstellungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If Me.IsDisposed Then Exit Try

            ' Answering No cancels the close so the user can still press OK; Yes goes on closing
            ' and drops the edits, except values already pushed to the parent, such as the minimum
            ' width from the trackbar.
            If Me.HasChanged = True Then
                Dim Text As String = ""
                Dim Result As Integer
                Text = MyParent._lang.GetLangVal("General", "SettingsNotSaved")
                Result = MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If Result = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                    Exit Try
                End If
            End If

            ' A switch between extinction and transmission, whether applied or not, makes the
            ' parent redraw scan 1 with MyParent._Messungen.LetzterLampentest as second argument.
            If Me.E_Has_Changed = True Then
                MyParent.DrawScan(1, MyParent._Messungen.LetzterLampentest)
            End If

            ' When scans exist, CheckOpenWindow("frmScan") returns more than -99, and the present
            ' scan index is valid and not a lamp line, scan 1 is redrawn again with -99 as second
            ' argument.
            If MyParent.Get_Scans_Length > 0 Then
                If MyParent.CheckOpenWindow("frmScan") > -99 AndAlso MyParent._Scan_Values.PresentScan > -1 AndAlso Not MyParent._Scans(MyParent._Scan_Values.PresentScan).IsLampLine Then
                    MyParent.DrawScan(1, -99)
                End If
            End If

            e.Cancel = False

        Catch ex As Exception
            WriteError("Sub frmScanEinstellungen_FormClosing", ex)
        End Try
    End Sub

#Region " Dispose "
    ''' <summary>
    ''' Disposes through the Dispose(True) overload and suppresses finalization; any exception is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Me.Dispose(True)
            System.GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resets every flag and drops the references to the favourites view, parent and culture. Run
    ''' it only once the form no longer needs them, since nearly every handler dereferences
    ''' MyParent.
    ''' </summary>
    Private Sub CleanUP()
        Try
            Me.E_Has_Changed = False
            Me.IsSystem = False
            Me.IsActivated = False
            Me.HasChanged = False
            Me.dvFavoriten = Nothing
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub
#End Region


    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' At this point MyParent is not yet set, so WriteError's forwarding throws inside its
            ' own Try and the failure is swallowed.
            WriteError("Sub New", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Assign before showing the form; Load, Set_Text and every handler read settings and texts
    ''' through this reference.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the form name and caller to the full exception text and hands it to the parent's
    ''' WriteErrorM; errors while reporting are swallowed, so logging never throws back into the
    ''' calling handler.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim text As String
        Try
            text = "Form " & Me.Name & ", " & Caller & vbNewLine + e.ToString
            MyParent.WriteErrorM(text, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' From here on control changes count as user edits: handlers guarded by IsActivated run, and
    ''' IsSystem no longer blocks HasChanged.
    ''' </summary>
    Private Sub frmScanEinstellungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.IsSystem = False
        Me.IsActivated = True
    End Sub

    Private Sub frmScanEinstellungen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Fixed size; MinimumSize and MaximumSize are later set to it, so the dialog cannot be
        ' resized.
        Me.Width = 595
        Me.Height = 460

        Try
            '== Setzen der Werte ==

            '== Optionfeldeinstellungen ==
            If MyParent._Draw_Settings.ShowExtinction Then
                Me.optExtinktion.Checked = True
            Else
                Me.optTransmission.Checked = True
            End If

            '== Tooltip Einstellungen ==
            Me.ToolTip1.InitialDelay = 500
            Me.ToolTip1.ReshowDelay = 100
            Me.ToolTip1.AutoPopDelay = 5000


            Me.Set_Text()


            Me.GroupBox1.Enabled = True
            Me.GroupBox2.Enabled = True
            Me.GroupBox3.Enabled = True

            Me.cmdDelete.Enabled = False


            ' Auto scaling disables the manual X boxes. chkAutoX_CheckedChanged would do the same,
            ' but it returns early before Shown, so Load sets the Enabled states itself.
            If MyParent._Scan_Settings.Automatic_Scale_X = True Then
                Me.chkAutoX.Checked = True
                Me.txtStartX.Enabled = False
                Me.txtEndX.Enabled = False
                Me.txtIntX.Enabled = False
            Else
                Me.chkAutoX.Checked = False
                Me.txtStartX.Enabled = True
                Me.txtEndX.Enabled = True
                Me.txtIntX.Enabled = True
            End If


            If MyParent._Scan_Settings.Automatic_Scale_Y = True Then
                Me.chkAutoY.Checked = True
                Me.txtStartY.Enabled = False
                Me.txtEndY.Enabled = False
                Me.txtIntY.Enabled = False
            Else
                Me.chkAutoY.Checked = False
                Me.txtStartY.Enabled = True
                Me.txtEndY.Enabled = True
                Me.txtIntY.Enabled = True
            End If


            If MyParent._Draw_Settings.UseCross Then
                Me.optUseCross.Checked = True
            Else
                Me.optUseCursor.Checked = True
            End If


            If MyParent._Draw_Settings.Draw_Thick_Line Then
                Me.chkDickerZeichnen.Checked = True
            Else
                Me.chkDickerZeichnen.Checked = False
            End If

            Me.chkInfo.Checked = MyParent._Draw_Settings.UseCursorInfo


            Me.chkPeakReport.Checked = MyParent._Scan_Settings.Show_Report


            If MyParent._Draw_Settings.ShowExtinction = True Then
                Me.optExtinktion.Checked = True
            Else
                Me.optTransmission.Checked = True
            End If


            '== Setzen der Anzeigeeinstellungen ==

            Me.txtStartX.Text = Math.Round(MyParent._Scan_Settings.Start_Value_X, 1).ToString(CI)
            ' Like the start value, end X is rounded to one decimal and the X interval to whole
            ' numbers, always with a period through CI; 412.46 shows as "412.5".
            Me.txtEndX.Text = Math.Round(MyParent._Scan_Settings.End_Value_X, 1).ToString(CI)
            Me.txtIntX.Text = Math.Round(MyParent._Scan_Settings.Interval_X, 0).ToString(CI)

            ' Y values keep three decimals and the Y interval two, so extinction steps such as
            ' 0.05 survive.
            Me.txtStartY.Text = Math.Round(MyParent._Scan_Settings.Start_Value_Y, 3).ToString(CI)
            Me.txtEndY.Text = Math.Round(MyParent._Scan_Settings.End_Value_Y, 3).ToString(CI)
            Me.txtIntY.Text = Math.Round(MyParent._Scan_Settings.Interval_Y, 2).ToString(CI)


            ' These fallbacks compare the rounded text, so a stored 0.04 also shows as "0" and is
            ' replaced; an end beyond 1100, for example 1200, is reset to 850.
            If Me.txtStartX.Text = "0" Then Me.txtStartX.Text = "400"
            If Me.txtEndX.Text = "0" Or Val(Me.txtEndX.Text) > 1100 Then Me.txtEndX.Text = "850"
            If Me.txtIntX.Text = "0" Then Me.txtIntX.Text = "50"

            ' Y fallbacks depend on the chosen mode: extinction caps the end at 3.5 with a 0.5
            ' step, transmission caps it at 100 with a 10 step, and a negative start becomes 0 in
            ' both.
            If Me.optExtinktion.Checked = True Then
                If Val(Me.txtStartY.Text) < 0 Then Me.txtStartY.Text = "0"
                If Me.txtEndY.Text = "0" Or Val(Me.txtEndY.Text) > 3.5 Then Me.txtEndY.Text = "3.5"
                If Val(Me.txtIntY.Text) <= 0 Then Me.txtIntY.Text = "0.5"
            Else
                If Val(Me.txtStartY.Text) < 0 Then Me.txtStartY.Text = "0"
                If Me.txtEndY.Text = "0" Or Val(Me.txtEndY.Text) > 100 Then Me.txtEndY.Text = "100"
                If Val(Me.txtIntY.Text) <= 0 Then Me.txtIntY.Text = "10"
            End If

            ' The colour is only previewed in this box; CheckValues copies it into the settings.
            Me.txtScanfarbe.BackColor = MyParent._Scan_Settings.Present_Scan_Color


            '== Trackbars ==

            Me.TrackMinWidth.Maximum = 100  '= 10 nm
            Me.TrackMinWidth.Minimum = 5    '= 0.5 nm
            Me.TrackMinWidth.SmallChange = 1    '= 0.1 nm
            Me.TrackMinWidth.LargeChange = 10   '= 1 nm
            Me.TrackMinWidth.TickFrequency = 10     '= 1 nm

            ' A zero minimum width is replaced with 0.5 directly in the parent's settings, so this
            ' default persists even if the dialog is cancelled.
            If MyParent._Scan_Settings.Min_Width = 0 Then MyParent._Scan_Settings.Min_Width = 0.5

            ' The trackbar works in tenths: Min_Width 1.5 gives value 15. A width outside 0.5 to
            ' 10 lies outside the trackbar range, so the assignment throws and the rest of Load is
            ' skipped through the catch.
            Me.TrackMinWidth.Value = CInt(MyParent._Scan_Settings.Min_Width * 10)
            Me.Label7.Text = MyParent._lang.GetLangVal("frmScan", "Label4") & " : " & (Me.TrackMinWidth.Value / 10).ToString(CI)

            Me.chkExportAll.Checked = MyParent._Scan_Settings.Export_All_Scans

            '------------------------------------------
            '== fill combobox mit den Favoritenfarben ==

            If MyParent._dsScan_Favorites Is Nothing = False Then
                ' FillList assumes the dataset exists, hence the check; without it the list stays
                ' empty until the first favourite is saved.
                Me.FillList()
            End If

            ' Locking both limits to the current size prevents resizing.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Applies localized texts from the parent's language table; some controls share keys, such as
    ''' Label1 and Label6. Any exception is logged and the remaining texts stay unset.
    ''' </summary>
    Private Sub Set_Text()
        Try
            Me.Text = "Acme UV/VIS - " & MyParent._lang.GetLangVal("frmScanEinstellungen", "Me.Text")

            '== hier werden die Falschen Überschriften richtig angezeigt ==
            Me.Label1.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label1/6")
            Me.Label2.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label2/5")
            Me.Label3.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label3/4")
            Me.Label4.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label3/4")
            Me.Label5.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label2/5")
            Me.Label6.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Label1/6")
            Me.Label7.Text = MyParent._lang.GetLangVal("frmScan", "Label4")
            Me.lblFavoriten.Text = MyParent._lang.GetLangVal("frmFarbe", "GroupBox5")

            '== Checkboxen ==
            Me.chkAutoX.Text = "auto"
            Me.chkAutoY.Text = "auto"

            Me.chkInfo.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseInfo")
            Me.chkDickerZeichnen.Text = MyParent._lang.GetLangVal("frmScanEinstellungen", "chkDickerZeichnen")

            '== GroupBox Texte ==
            Me.GroupBox2.Text = MyParent._lang.GetLangVal("frmScanEinstellungen", "AbsSkala")

            ' This replaces the GroupBox2 text assigned just above, so the combined Groupbox1/2
            ' and Checkbox2 text is what shows.
            Me.GroupBox1.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Groupbox1/2") & " " & MyParent._lang.GetLangVal("frmEinstellungen", "Checkbox1")
            Me.GroupBox2.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Groupbox1/2") & " " & MyParent._lang.GetLangVal("frmEinstellungen", "Checkbox2")
            Me.GroupBox3.Text = MyParent._lang.GetLangVal("frmScabEinstellungen", "AbsSkala")
            Me.GroupBox5.Text = MyParent._lang.GetLangVal("frmEinstellungen", "GroupBox5")

            '== Optionbuttons Texte ==
            Me.optTransmission.Text = MyParent._lang.GetLangVal("frmEinstellungen", "optTransmission")
            Me.optExtinktion.Text = MyParent._lang.GetLangVal("frmEinstellungen", "optExtinktion")

            Me.optUseCross.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseCross")
            Me.optUseCursor.Text = MyParent._lang.GetLangVal("frmEinstellungen", "UseCursor")

            Me.chkExportAll.Text = MyParent._lang.GetLangVal("frmScanEinstellungen", "chkExportAll")

            '== Tooltips für Buttons verfassen ==

            Me.ToolTip1.SetToolTip(Me.cmdColor, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdColor"))
            Me.ToolTip1.SetToolTip(Me.cmdAbbrechen, MyParent._lang.GetLangVal("General", "Abbrechen"))
            Me.ToolTip1.SetToolTip(Me.cmdOK, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdOK"))
            Me.ToolTip1.SetToolTip(Me.cmdSave, MyParent._lang.GetLangVal("frmFarbe", "cmdAddToList"))
            Me.ToolTip1.SetToolTip(Me.cmdDelete, MyParent._lang.GetLangVal("frmFarbe", "cmdDeleteFromList"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a colour picker seeded with the saved scan colour. Cancel or Abort leaves the preview
    ''' and HasChanged untouched, and Exit Try inside Using still disposes the dialog. The colour
    ''' reaches the settings only when CheckValues runs.
    ''' </summary>
    Private Sub cmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColor.Click

        Dim DR As Windows.Forms.DialogResult = Windows.Forms.DialogResult.None

        Try

            Using ColorWindow As New Windows.Forms.ColorDialog

                ColorWindow.Color = MyParent._Scan_Settings.Present_Scan_Color

                DR = ColorWindow.ShowDialog

                If DR = Windows.Forms.DialogResult.Cancel Or DR = Windows.Forms.DialogResult.Abort Then Exit Try

                Me.txtScanfarbe.BackColor = ColorWindow.Color

            End Using

            If Not Me.IsSystem Then Me.HasChanged = True

        Catch ex As Exception
            WriteError("Sub cmdColor_Click", ex)
        Finally
            DR = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closing runs FormClosing, which asks about unsaved edits.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates first; CheckValues may switch auto scaling on and writes the colour to the
    ''' settings even when it returns False. Only then are the boxes parsed with Val, which reads up
    ''' to the first character it cannot use, so "450nm" becomes 450.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            If Not CheckValues() Then Exit Try

            MyParent._Scan_Settings.Start_Value_X = Val(Me.txtStartX.Text)
            MyParent._Scan_Settings.End_Value_X = Val(Me.txtEndX.Text)
            MyParent._Scan_Settings.Interval_X = Val(Me.txtIntX.Text)

            MyParent._Scan_Settings.Start_Value_Y = Val(Me.txtStartY.Text)
            MyParent._Scan_Settings.End_Value_Y = Val(Me.txtEndY.Text)
            MyParent._Scan_Settings.Interval_Y = Val(Me.txtIntY.Text)

            ' Trackbar value in tenths, so 15 becomes 1.5.
            MyParent._Scan_Settings.Min_Width = Me.TrackMinWidth.Value / 10

            MyParent._Scan_Settings.Automatic_Scale_X = Me.chkAutoX.Checked
            MyParent._Scan_Settings.Automatic_Scale_Y = Me.chkAutoY.Checked

            MyParent._Scan_Settings.Show_Report = chkPeakReport.Checked

            MyParent._Draw_Settings.UseCross = Me.optUseCross.Checked
            MyParent._Draw_Settings.UseCursorInfo = Me.chkInfo.Checked

            MyParent._Draw_Settings.ShowExtinction = Me.optExtinktion.Checked


            MyParent._Draw_Settings.Draw_Thick_Line = Me.chkDickerZeichnen.Checked

            MyParent._Scan_Settings.Export_All_Scans = Me.chkExportAll.Checked

            MyParent._Writer.Save_Message = "   --- scan settings saved"

            Dim Text As String = MyParent._lang.GetLangVal("frmLIMS", "SettingsSaved")
            MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Applied values no longer count as unsaved, so closing will not prompt; E_Has_Changed
            ' stays set, so closing still triggers the redraw.
            Me.HasChanged = False

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Soft delete: after confirmation the selected favourite row gets DELETED = True and stays in
    ''' the table, and FillList rebuilds the view whose filter hides it. The list index maps to
    ''' dvFavoriten because FillList filled both in the same order.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try

            Dim Msg As String = MyParent._lang.GetLangVal("frmFarbe", "Favoriten loeschen")
            Dim Result As Integer = MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Frage"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Result = System.Windows.Forms.DialogResult.No Then Return

            Dim zR As DataRow = Me.dvFavoriten(Me.lstFavoriten.SelectedIndex).Row
            zR("DELETED") = True

            Me.FillList()

        Catch ex As Exception
            WriteError("Sub cmdDelete_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current control values as a named favourite. CheckValues runs first, so invalid
    ''' values block saving and may switch auto scaling on before they are stored. A blank name,
    ''' which InputBox also returns on Cancel, aborts.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim zR As DataRow
        Try

            '== Aktuelle Farbe der Favoritenliste hinzufügen ==

            If Not CheckValues() Then Exit Try

            Dim Msg As String = MyParent._lang.GetLangVal("frmScanEinstellungen", "FavoritenName")

            Dim Name As String = InputBox(Msg, MyParent._lang.GetLangVal("frmFarbe", "GroupBox5"))
            If Name.Trim = String.Empty Then Exit Try

            ' Creates the favourites dataset on first use; the row below needs table 0 with these
            ' columns.
            If MyParent._dsScan_Favorites Is Nothing Then MyParent.Create_Scan_Favorites()


            zR = MyParent._dsScan_Favorites.Tables(0).NewRow

            ' The scan colour is not part of a favourite.
            With zR
                .Item("NAME") = Name
                .Item("Start_Value_X") = Val(Me.txtStartX.Text)
                .Item("End_Value_X") = Val(Me.txtEndX.Text)
                .Item("Interval_X") = Val(Me.txtIntX.Text)
                .Item("Start_Value_Y") = Val(Me.txtStartY.Text)
                .Item("End_Value_Y") = Val(Me.txtEndY.Text)
                .Item("Interval_Y") = Val(Me.txtIntY.Text)
                .Item("Min_Width") = Me.TrackMinWidth.Value / 10
                .Item("Automatic_Scale_X") = Me.chkAutoX.Checked
                .Item("Automatic_Scale_Y") = Me.chkAutoY.Checked
                .Item("Show_Report") = Me.chkPeakReport.Checked
                .Item("Export_All_Scans") = chkExportAll.Checked
            End With

            zR("Use_Cursor_Info") = Me.chkInfo.Checked
            zR("Draw_Thick_Line") = Me.chkDickerZeichnen.Checked
            zR("Show_Extinction") = Me.optExtinktion.Checked
            zR("Use_Cross") = Me.optUseCross.Checked

            ' FillList's filter shows only rows with DELETED = False, so the new row appears in
            ' the list.
            zR("DELETED") = False

            MyParent._dsScan_Favorites.Tables(0).Rows.Add(zR)

            ' Rebuilding the list clears the selection and disables cmdDelete.
            Me.FillList()

        Catch ex As Exception
            WriteError("Sub cmdSave_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Also fires when CheckValues forces auto X on, which then disables the boxes and counts as an
    ''' edit.
    ''' </summary>
    Private Sub chkAutoX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoX.CheckedChanged
        If Not Me.IsActivated Then Exit Sub

        If Me.chkAutoX.Checked = True Then
            Me.txtStartX.Enabled = False
            Me.txtEndX.Enabled = False
            Me.txtIntX.Enabled = False
        Else
            Me.txtStartX.Enabled = True
            Me.txtEndX.Enabled = True
            Me.txtIntX.Enabled = True
        End If

        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Same behaviour as chkAutoX_CheckedChanged, for the Y boxes.
    ''' </summary>
    Private Sub chkAutoY_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoY.CheckedChanged
        If Not Me.IsActivated Then Exit Sub

        If Me.chkAutoY.Checked = True Then
            Me.txtStartY.Enabled = False
            Me.txtEndY.Enabled = False
            Me.txtIntY.Enabled = False
        Else
            Me.txtStartY.Enabled = True
            Me.txtEndY.Enabled = True
            Me.txtIntY.Enabled = True
        End If

        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Toggling the radio pair raises this handler and optTransmission_CheckedChanged; both set
    ''' E_Has_Changed, so closing redraws the scan even if the user switches back.
    ''' </summary>
    Private Sub optExtinktion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optExtinktion.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then
            Me.E_Has_Changed = True
            Me.HasChanged = True
        End If
    End Sub

    Private Sub optTransmission_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTransmission.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then
            Me.E_Has_Changed = True
            Me.HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The remaining option and check boxes only mark the dialog as edited; cmdOK_Click reads their
    ''' values.
    ''' </summary>
    Private Sub optUseCross_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseCross.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub optUseCursor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseCursor.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub chkInfo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInfo.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub chkPeakReport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPeakReport.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub chkDickerZeichnen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDickerZeichnen.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Loads a favourite into the controls without applying it; the user must still press OK. Only
    ''' administrators get cmdDelete enabled. Each assignment fires the control's change handler, so
    ''' HasChanged becomes True.
    ''' </summary>
    Private Sub lstFavoriten_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFavoriten.SelectedIndexChanged
        Try
            If Not Me.IsActivated Then Exit Sub

            If Me.lstFavoriten.SelectedIndex <= -1 Then Exit Try
            If MyParent._MN_User.Is_Administrator Then
                Me.cmdDelete.Enabled = True
            End If
            Dim dRow As DataRow = Me.dvFavoriten(Me.lstFavoriten.SelectedIndex).Row
            With dRow
                ' These conversions use the current culture and may produce a comma, such as
                ' "0,5"; CheckValues turns commas into periods before Val parses them, since Val
                ' would stop at the comma and read 0.
                Me.txtStartX.Text = .Item("Start_Value_X").ToString
                Me.txtEndX.Text = .Item("End_Value_X").ToString
                Me.txtIntX.Text = .Item("Interval_X").ToString

                Me.txtStartY.Text = .Item("Start_Value_Y").ToString
                Me.txtEndY.Text = .Item("End_Value_Y").ToString
                Me.txtIntY.Text = .Item("Interval_Y").ToString

                ' Min_Width 2.5 gives value 25; a width outside 0.5 to 10 throws, and the rest of
                ' the favourite is not loaded. Setting Value in code does not raise Scroll, so
                ' Label7 keeps its old text.
                Me.TrackMinWidth.Value = CInt(10 * CDbl(.Item("Min_Width")))

                Me.chkAutoX.Checked = CBool(.Item("Automatic_Scale_X"))
                Me.chkAutoY.Checked = CBool(.Item("Automatic_Scale_Y"))

                Me.chkPeakReport.Checked = CBool(.Item("Show_Report"))
                Me.chkExportAll.Checked = CBool(.Item("Export_All_Scans"))
            End With
            Me.chkInfo.Checked = CBool(dRow.Item("Use_Cursor_Info"))
            Me.chkDickerZeichnen.Checked = CBool(dRow.Item("Draw_Thick_Line"))
            If CBool(dRow.Item("Show_Extinction")) = True Then
                Me.optExtinktion.Checked = True
            Else
                Me.optTransmission.Checked = True
            End If

            If CBool(dRow.Item("Use_Cross")) = True Then
                Me.optUseCross.Checked = True
            Else
                Me.optUseCursor.Checked = True
            End If

        Catch ex As Exception
            WriteError("Sub lstFavoriten_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other controls, the minimum width goes straight into the parent's settings while
    ''' dragging, before OK; Label7 shows the value in tenths, so 15 reads "1.5".
    ''' </summary>
    Private Sub TrackMinWidth_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackMinWidth.Scroll
        If Not Me.IsActivated Then Exit Sub
        Me.Label7.Text = MyParent._lang.GetLangVal("frmScan", "Label4") & " : " & (Me.TrackMinWidth.Value / 10).ToString(CI)
        MyParent._Scan_Settings.Min_Width = Me.TrackMinWidth.Value / 10
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Runs on every text change, including those made by Load, a favourite or CheckValues, and
    ''' passes the box to the parent's SetControlWindow; only after Shown does a change count as an
    ''' edit.
    ''' </summary>
    Private Sub txtStartX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartX.TextChanged
        If Me.txtStartX.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtStartX)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Same pattern as txtStartX_TextChanged for the other range boxes.
    ''' </summary>
    Private Sub txtEndX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEndX.TextChanged
        If Me.txtEndX.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtEndX)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub txtIntX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIntX.TextChanged
        If Me.txtIntX.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtIntX)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub txtStartY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartY.TextChanged
        If Me.txtStartY.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtStartY)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub txtEndY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEndY.TextChanged
        If Me.txtEndY.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtEndY)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    Private Sub txtIntY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIntY.TextChanged
        If Me.txtIntY.Text.Trim.Length >= 0 Then MyParent.SetControlWindow(Me.txtIntY)
        If Not Me.IsSystem Then Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' Rebuilds the favourites list from table 0 through a view that hides rows marked DELETED.
    ''' With no table or no rows it returns without touching the list. Clearing the items drops the
    ''' selection, so cmdDelete stays disabled until the next selection.
    ''' </summary>
    Private Sub FillList()

        If MyParent._dsScan_Favorites.Tables.Count <= 0 Then Exit Sub
        If MyParent._dsScan_Favorites.Tables(0).Rows.Count <= 0 Then Exit Sub

        Me.dvFavoriten = New DataView(MyParent._dsScan_Favorites.Tables(0))
        Me.dvFavoriten.RowFilter = "DELETED = False"


        Me.lstFavoriten.Items.Clear()
        Me.cmdDelete.Enabled = False
        ' Items are added in view order so that list index i is view row i.
        For i As Integer = 0 To Me.dvFavoriten.Count - 1
            Dim Name As String = Me.dvFavoriten(i).Row.Item("NAME").ToString
            Me.lstFavoriten.Items.Add(Name)
        Next

    End Sub

    ''' <summary>
    ''' Validates the six range boxes before OK or saving a favourite. It normalises commas to
    ''' periods, copies the preview colour to the parent, switches auto scaling on for unusable
    ''' inputs, then checks hard limits. On the first failure it flags the box via SetControlRed,
    ''' often with a message, and returns False. Any exception also yields False.
    ''' </summary>
    Private Function CheckValues() As Boolean

        Try
            Dim Min As Double = 0
            Dim Max As Double = 0
            Dim Intervall As Double = 0

            ' Val accepts only a period as decimal separator, so "0,5" would read as 0; after this
            ' it reads 0.5. The corrected text stays in the boxes.
            Me.txtStartX.Text = Me.txtStartX.Text.Replace(",", ".")
            Me.txtEndX.Text = Me.txtEndX.Text.Replace(",", ".")
            Me.txtIntX.Text = Me.txtIntX.Text.Replace(",", ".")
            Me.txtStartY.Text = Me.txtStartY.Text.Replace(",", ".")
            Me.txtEndY.Text = Me.txtEndY.Text.Replace(",", ".")
            Me.txtIntY.Text = Me.txtIntY.Text.Replace(",", ".")

            'message text Kopiervariable
            Dim Txt As String = ""

            '== Farbe auch ins frmmain schreiben ==
            MyParent._Scan_Settings.Present_Scan_Color = Me.txtScanfarbe.BackColor
            ' The colour reaches the settings here, before validation, so it is kept even if a
            ' later check fails.
            MyParent.ToolStripStatusLabel9.ForeColor = Me.txtScanfarbe.BackColor

            ' An empty or zero start X, or one below the device's minimaleWellenLaenge, does not
            ' fail validation; it switches automatic X scaling on instead, as do the next two
            ' checks for end and interval.
            If Me.txtStartX.Text.Trim = String.Empty Or Val(Me.txtStartX.Text.Trim) = 0 Or Val(Me.txtStartX.Text.Trim) < MyParent._Geraet.minimaleWellenLaenge Then
                Me.chkAutoX.Checked = True
            End If

            If Me.txtEndX.Text.Trim = String.Empty Or Val(Me.txtEndX.Text.Trim) = 0 Then
                Me.chkAutoX.Checked = True
            End If

            If Me.txtIntX.Text.Trim = String.Empty Or Val(Me.txtIntX.Text.Trim) = 0 Or Val(Me.txtIntX.Text.Trim) > Val(Me.txtEndX.Text.Trim) Then
                Me.chkAutoX.Checked = True
            End If

            ' The lowest start Y accepted before falling back to auto scaling is -0.5 for
            ' extinction and -5 for transmission.
            If Me.optExtinktion.Checked = True Then
                If Me.txtStartY.Text.Trim = String.Empty Or Val(Me.txtStartY.Text.Trim) < -0.5 Then
                    Me.chkAutoY.Checked = True
                End If
            Else
                If Me.txtStartY.Text.Trim = String.Empty Or Val(Me.txtStartY.Text.Trim) < -5 Then
                    Me.chkAutoY.Checked = True
                End If
            End If

            ' An end below the start, or a Y interval of zero or larger than the end, also falls
            ' back to auto Y.
            If Me.txtEndY.Text.Trim = String.Empty Or Val(Me.txtEndY.Text.Trim) < Val(Me.txtStartY.Text.Trim) Then
                Me.chkAutoY.Checked = True
            End If

            If Me.txtIntY.Text.Trim = String.Empty Or Val(Me.txtIntY.Text.Trim) = 0 Or Val(Me.txtIntY.Text.Trim) > Val(Me.txtEndY.Text.Trim) Then
                Me.chkAutoY.Checked = True
            End If

            Dim MBVonWerten As String = MyParent._lang.GetLangVal("General", "MessageBox Fehler")

            '== (1) [X-Skala] Überprüfung Min./Max.Wert bei X ==

            Min = Val(Me.txtStartX.Text)
            Max = Val(Me.txtEndX.Text)
            Intervall = Val(Me.txtIntX.Text)

            ' These two X checks run even with auto X on: an end below the start, or an interval
            ' larger than the end, fails without a message. Start 900 with end 400 is one such
            ' case.
            If Max < Min Then
                MyParent.SetControlRed(Me.txtEndX, String.Empty, True)
                Return False
            End If

            If Intervall > Max Then
                MyParent.SetControlRed(Me.txtIntX, String.Empty, True)
                Return False
            End If

            ' Manual X limits: start from minimaleWellenLaenge to 1090, end from 200 to 1100, a
            ' span of at least 10, and an interval between 5% and 50% of the span.
            If Me.chkAutoX.Checked = False Then

                If Min < MyParent._Geraet.minimaleWellenLaenge Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler1") & " " & MyParent._Geraet.minimaleWellenLaenge.ToString(CI).Trim & " nm!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartX, String.Empty, False)
                    Return False
                End If

                If Min > 1090 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler2") & " " & 1090.ToString(CI) & " nm!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartX, String.Empty, False)
                    Return False
                End If

                If Max > 1100 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler4") & " " & 1100.ToString(CI) & " nm!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndX, String.Empty, False)
                    Return False
                End If

                If Max < 200 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler3") & " 200 nm!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndX, String.Empty, False)
                    Return False
                End If

                If Max - Min < 10 Then
                    MyParent.SetControlRed(Me.txtStartX, String.Empty, True)
                    Return False
                End If

                ' For start 400 and end 850 the span is 450, so the interval must lie between 22.5
                ' and 225; 20 is rejected and the message quotes 22.5.
                If Intervall < 0.05 * (Max - Min) Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler5") & " " & Math.Round(0.05 * (Max - Min), 1).ToString(CI) & " nm.", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntX, String.Empty, False)
                    Return False
                End If

                If Intervall > 0.5 * (Max - Min) Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler6") & " " & Math.Round(0.5 * (Max - Min), 1).ToString(CI) & " nm.", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntX, String.Empty, False)
                    Me.txtIntX.Focus()
                    Return False
                End If
            End If

            '== (2) [Y-Skala] Überprüfung Min./Max.Wert bei Y ==

            Min = Val(Me.txtStartY.Text)
            Max = Val(Me.txtEndY.Text)
            Intervall = Val(Me.txtIntY.Text)

            ' Y checks apply only when auto Y is off.
            If Me.chkAutoY.Checked = False Then
                If Max < Min Then
                    MyParent.SetControlRed(Me.txtEndY, String.Empty, True)
                    Return False
                End If

                If Intervall > Max Then
                    MyParent.SetControlRed(Me.txtIntY, String.Empty, True)
                    Return False
                End If
            End If

            ' Extinction limits: start -3.5 to 3, end -2 to 3.5, interval 0.05 to 1; start 0, end
            ' 3.5 and interval 0.5 pass.
            If Me.chkAutoY.Checked = False And Me.optExtinktion.Checked = True Then
                Txt = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

                If Min < -3.5 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler7") & " -3.5 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartY, String.Empty, False)
                    Return False
                End If
                If Min > 3 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler8") & " 3 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartY, String.Empty, False)
                    Return False
                End If

                If Max < -2 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler9") & " -2 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndY, String.Empty, False)
                    Return False
                End If
                If Max > 3.5 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler10") & " 3.5 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndY, String.Empty, False)
                    Return False
                End If

                If Intervall > 1 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler12") & " 1 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntY, String.Empty, False)
                    Return False
                End If
                If Intervall < 0.05 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler11") & "0.05 " & Txt & "!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntY, String.Empty, False)
                    Return False
                End If
            End If

            ' Transmission limits: start -800 to 800, end -700 to 10000, interval 4 to 100; start
            ' 0, end 100 and interval 10 pass.
            If Me.chkAutoY.Checked = False And Me.optTransmission.Checked = True Then

                If Min < -800 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler7") & " -800%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartY, String.Empty, False)
                    Return False
                End If
                If Min > 800 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler8") & " 800%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtStartY, String.Empty, False)
                    Return False
                End If

                If Max < -700 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler9") & " -700%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndY, String.Empty, False)
                    Return False
                End If
                If Max > 10000 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler10") & " 10000%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtEndY, String.Empty, False)
                    Return False
                End If

                If Intervall > 100 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler12") & " 100%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntY, String.Empty, False)
                    Return False
                End If
                If Intervall < 4 Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler11") & " 4%!", MBVonWerten, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent.SetControlRed(Me.txtIntY, String.Empty, False)
                    Return False
                End If
            End If


            ' Reached only when every applicable check passed; auto scaling may have been switched
            ' on along the way.
            Return True

        Catch ex As Exception
            ' An exception counts as invalid, so callers neither apply nor save the values.
            WriteError("Function CheckValues", ex)
            Return False
        End Try

    End Function

End Class
