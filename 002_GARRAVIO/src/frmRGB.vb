''' <summary>
''' Lets the user edit the colour settings held in the parent form's _Color_Settings: RGB working
''' space, layer thickness, colour mode, Bradford or von Kries adaptation, Brix unit, the Saybolt
''' alpha, beta and theta values, and three display flags. SetMyParent must be assigned before the
''' form loads, because Load reads MyParent outside its Try block. Load copies the stored values
''' into the controls and then clears IsSystem, and Shown sets IsActivated. The change handlers set
''' HasChanged only after these steps, so filling the controls during setup never counts as an edit.
''' cmdOK checks the Saybolt values, writes every setting back and closes the form, and FormClosing
''' asks for confirmation while HasChanged is still set.
''' </summary>
Friend Class frmRGB

    ''' <summary>
    ''' Parent form that supplies language texts, the current user, the message writer, error
    ''' logging and the settings object; nearly every method dereferences it.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture, so numbers written into the text boxes use a period as decimal separator,
    ''' which is the only separator Val accepts when cmdOK reads them back.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' True while Load fills the controls from stored settings; the Saybolt TextChanged handlers
    ''' test only this flag, so the text set in Load does not mark the form as changed.
    ''' </summary>
    Private IsSystem As Boolean = True
    ''' <summary>
    ''' Dirty flag set by the change handlers and the standard button, and cleared only by a
    ''' completed save in cmdOK.
    ''' </summary>
    Private HasChanged As Boolean = False
    ''' <summary>
    ''' Set in Shown; the list, radio and check box handlers exit early until then, because Load
    ''' selects their items before the form is visible.
    ''' </summary>
    Private IsActivated As Boolean = False



    '***************
    'EREIGNISPROZEDUREN
    '**************
    Private Sub frmRGB_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Answering No cancels the close and keeps the unsaved edits on screen; answering Yes
            ' lets the form close and discards them, since nothing is stored outside cmdOK.
            If Not Me.IsDisposed AndAlso HasChanged Then
                Dim Res As Integer
                Dim Str As String = MyParent._lang.GetLangVal("General", "SettingsNotSaved")
                Res = MessageBox.Show(Str, _
                    MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Exclamation)
                ' The DialogResult returned by MessageBox.Show is compared with MsgBoxResult.No;
                ' both enumerations use the same value for No.
                If (Res = MsgBoxResult.No) Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' If an exception is logged here, e.Cancel stays False and the form closes.
            WriteError("Sub frmRGB_FormClosing", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Releases the form and suppresses finalization; any exception during disposal is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets all flags and drops the parent and culture references; after this, any handler that
    ''' reaches MyParent or CI fails.
    ''' </summary>
    Private Sub CleanUp()
        Try
            IsSystem = False
            HasChanged = False
            IsActivated = False
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Prefixes the message with the form name and the calling routine and passes it to the
    ''' parent's error log; a failure while logging, for example with no parent assigned, is
    ''' swallowed.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim str As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(str, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In dieser Prozedur werden die Texte entsprechend der gewählten Sprache gesetzt.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Set_Text()
        ' Friend so the parent can refresh the captions after a language switch; the Saybolt,
        ' ICUMSA, adaptation and Brix unit labels are fixed and not translated.
        Try
            Me.Text = MyParent._lang.GetLangVal("frmRGB", "Me.Text")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmRGB", "RGB")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmRGB", "Dicke")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmRGB", "Umrechnen")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmRGB", "Farbmodus")
            GroupBox5.Text = "Saybolt Index"
            GroupBox6.Text = "ICUMSA Color"
            GroupBox8.Text = MyParent._lang.GetLangVal("frmStandard", "Protokoll")
            chkAllIndices.Text = MyParent._lang.GetLangVal("frmRGB", "chkAllIndices")
            chkMeta.Text = MyParent._lang.GetLangVal("frmRGB", "MetamericIndex")
            chkFlowCellMode.Text = MyParent._lang.GetLangVal("frmRGB", "chkFlowCellMode")
            RadioButton1.Text = "Bradford"
            RadioButton2.Text = "von Kries"
            rbtBrixC.Text = "c [g/ml]"
            rbtBrixD.Text = "m [%]"

            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdOK"))
            ToolTip1.SetToolTip(cmdSayboltStandard, MyParent._lang.GetLangVal("frmProbenwechsler", "Standard"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parent setter; it must run before the form is shown, since Load and every handler
    ''' dereference MyParent.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Private Sub frmRGB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fixed client size; 12 extra pixels of height are added when the parent reports that it
        ' is not running on Vista, and the result is locked as both minimum and maximum size
        ' below.
        Me.Width = 655
        Me.Height = 410
        If Not MyParent.Runs_On_Vista Then
            Me.Height = Me.Height + 12
        End If

        Dim i As Integer
        Dim RGB_Dicke As Double

        Try
            Set_Text()

            'ListBox mit Werten RGB füllen
            lstRGB.Items.Add("Adobe RGB (1998) (D65)")
            lstRGB.Items.Add("Apple RGB (D65)")
            lstRGB.Items.Add("BestRGB (D50)")
            lstRGB.Items.Add("Beta RGB (D50)")
            lstRGB.Items.Add("BruceRGB (D65)")
            lstRGB.Items.Add("ColorMatch RGB (D50)")
            lstRGB.Items.Add("DonRGB4 (D50)")
            lstRGB.Items.Add("ECI RGB (D50)")
            lstRGB.Items.Add("Ekta Space PS5 (D50)")
            lstRGB.Items.Add("NTSC RGB (C)")
            lstRGB.Items.Add("PAL / SECAM RGB (D65)")
            lstRGB.Items.Add("ProPhoto RGB (D50)")
            lstRGB.Items.Add("SMPTE-C RGB (D65)")
            lstRGB.Items.Add("sRGB (D65)")
            lstRGB.Items.Add("WideGamut RGB (D50)")
            lstRGB.Items.Add("CIE RGB (E)")

            With MyParent
                'Farbmodus 15.04.2008
                lstFarbmodus.Items.Add(MyParent._lang.GetLangVal("Farbmodus", "Normal"))
                lstFarbmodus.Items.Add(MyParent._lang.GetLangVal("Farbmodus", "Hoch"))
                lstFarbmodus.Items.Add(MyParent._lang.GetLangVal("Farbmodus", "Experte"))
                ' These selections fire SelectedIndexChanged, but IsActivated is still False, so
                ' the handlers ignore them.
                lstFarbmodus.SelectedIndex = ._Color_Settings.Farbmodus
                lstRGB.SelectedIndex = ._Color_Settings.RGBType

                'Auto-Dicke als erste Zeile der ComboBox einfügen
                lstDicke.Items.Add("Auto")

                ' Index 0 is Auto and index i holds (i + 10) mm, for 150 thickness entries at
                ' indices 1 to 150; for example, "45 mm" sits at index 35, and 35 is the value
                ' stored.
                For i = 11 To 160
                    lstDicke.Items.Add(i.ToString(CI) & " mm")
                Next

                'Gespeicherte Einstellung der Farbdicke auslesen
                'ListBox-Häkchen automatisch setzen
                RGB_Dicke = ._Color_Settings.RGBThickness
                ' A stored index outside 0 to 150 makes the SelectedIndex assignment throw; the
                ' inner Try keeps that from aborting the rest of Load and leaves no thickness
                ' selected.
                Try
                    If RGB_Dicke = 0 Then
                        lstDicke.SelectedIndex = 0
                    Else
                        lstDicke.SelectedIndex = CInt(RGB_Dicke)
                    End If
                Catch e1 As Exception
                End Try


                ' BrixColor 0 selects concentration in g/ml, and any other stored value selects
                ' mass percent.
                If ._Color_Settings.BrixColor = 0 Then
                    rbtBrixC.Checked = True
                Else
                    rbtBrixD.Checked = True
                End If


                If ._Color_Settings.IsBradford Then
                    RadioButton1.Checked = True
                Else
                    RadioButton2.Checked = True
                End If

                txtAlpha.Text = ._Color_Settings.SayboltAlpha.ToString(CI)
                txtBeta.Text = ._Color_Settings.SayboltBeta.ToString(CI)
                txtTheta.Text = ._Color_Settings.SayboltTheta.ToString(CI)


                chkAllIndices.Checked = ._Color_Settings.ShowAllColorIndexes
                chkMeta.Checked = ._Color_Settings.ShowMetamericIndex
                chkFlowCellMode.Checked = ._Color_Settings.FlowCellMode

            End With

            ' Cleared only after every control has been filled; from here on, edits to the Saybolt
            ' boxes count as changes.
            IsSystem = False

            'Formulargröße fixieren
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub frmRGB_Load", ex)
        End Try
    End Sub

    Private Sub frmRGB_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' From this point the list, radio and check box handlers start setting HasChanged.
        IsActivated = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' RGBType and RGBText are written to the settings before any check below, so they stay
        ' stored even if a Saybolt check later aborts the save.
        Try

            With MyParent
                'Farbtyp speichern
                ._Color_Settings.RGBType = lstRGB.SelectedIndex
                ._Color_Settings.RGBText = lstRGB.Text

                'Settings für die Sayboltzahlen alpha, beta und theta prüfen 04.01.2013
                txtAlpha.Text = txtAlpha.Text.Replace(",", ".")
                txtBeta.Text = txtBeta.Text.Replace(",", ".")
                txtTheta.Text = txtTheta.Text.Replace(",", ".")

                'Nur Administratoren dürfen die Sayboltwerte ändern.
                If Val(txtAlpha.Text.Trim) <> Val(._Color_Settings.SayboltAlpha.ToString(CI)) Then
                    If Not MyParent._MN_User.Is_Administrator AndAlso Val(txtAlpha.Text.Trim) <> 45.4 Then
                        txtAlpha.Text = ._Color_Settings.SayboltAlpha.ToString(CI)
                        MyParent.SetControlRed(txtAlpha, String.Empty, True)
                        Exit Sub
                    Else
                        MyParent._Writer.Save_Message = "   --- Saybolt alpha changed to " & txtAlpha.Text
                    End If
                End If


                If Val(txtBeta.Text.Trim) <> Val(._Color_Settings.SayboltBeta.ToString(CI)) Then
                    ' Same rule for beta: without administrator rights the only accepted new value
                    ' is 32.8077.
                    If Not MyParent._MN_User.Is_Administrator AndAlso Val(txtBeta.Text.Trim) <> 32.8077 Then
                        txtBeta.Text = ._Color_Settings.SayboltBeta.ToString(CI)
                        MyParent.SetControlRed(txtBeta, String.Empty, True)
                        Exit Sub
                    Else
                        MyParent._Writer.Save_Message = "   --- Saybolt beta changed to " & txtBeta.Text
                    End If
                End If

                If Val(txtTheta.Text.Trim) <> Val(._Color_Settings.SayboltTheta.ToString(CI)) Then
                    ' Same rule for theta: without administrator rights the only accepted new
                    ' value is 2.2356.
                    If Not MyParent._MN_User.Is_Administrator AndAlso Val(txtTheta.Text.Trim) <> 2.2356 Then
                        txtTheta.Text = ._Color_Settings.SayboltTheta.ToString(CI)
                        MyParent.SetControlRed(txtTheta, String.Empty, True)
                        Exit Sub
                    Else
                        MyParent._Writer.Save_Message = "   --- Saybolt theta changed to " & txtTheta.Text
                    End If
                End If

                ' The range checks run after the permission checks; an empty box reads as 0
                ' through Val and fails here, and Exit Sub also skips the Me.Close at the end, so
                ' the user can correct the value.
                If _
                    Val(txtAlpha.Text.Trim) < 10 Or Val(txtAlpha.Text.Trim) > 100 Then
                    'Hinweiston ausgeben
                    System.Media.SystemSounds.Hand.Play()
                    txtAlpha.Focus()
                    Exit Sub
                End If

                If _
                    Val(txtBeta.Text.Trim) < 10 Or Val(txtBeta.Text.Trim) > 100 Then
                    'Hinweiston ausgeben
                    System.Media.SystemSounds.Hand.Play()
                    txtBeta.Focus()
                    Exit Sub
                End If

                ' Theta has its own range of -2 to 4, unlike the 10 to 100 allowed for alpha and
                ' beta.
                If _
                    Val(txtTheta.Text.Trim) < -2 Or Val(txtTheta.Text.Trim) > 4 Then
                    'Hinweiston ausgeben
                    System.Media.SystemSounds.Hand.Play()
                    txtTheta.Focus()
                    Exit Sub
                End If


                'Farbdicke speichern
                ._Color_Settings.RGBThickness = lstDicke.SelectedIndex
                'Farbmodus
                ._Color_Settings.Farbmodus = lstFarbmodus.SelectedIndex

                'Bradford
                If RadioButton1.Checked = True Then
                    ._Color_Settings.IsBradford = True
                Else
                    ._Color_Settings.IsBradford = False
                End If

                'Brix
                If rbtBrixC.Checked = True Then
                    ._Color_Settings.BrixColor = 0
                Else
                    ._Color_Settings.BrixColor = 1
                End If

                ._Color_Settings.ShowAllColorIndexes = chkAllIndices.Checked
                ._Color_Settings.ShowMetamericIndex = chkMeta.Checked
                ._Color_Settings.FlowCellMode = chkFlowCellMode.Checked

                'Saybolt Indexes
                ._Color_Settings.SayboltAlpha = Val(txtAlpha.Text.Trim)
                ._Color_Settings.SayboltBeta = Val(txtBeta.Text.Trim)
                ._Color_Settings.SayboltTheta = Val(txtTheta.Text.Trim)

                ' Cleared before the Close below so FormClosing does not ask about unsaved
                ' settings.
                HasChanged = False

                Dim Str As String = ._lang.GetLangVal("frmLIMS", "SettingsSaved")
                MessageBox.Show(Str, ._lang.GetLangVal("General", "MessageBox Hinweis"), _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Information)

            End With

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
        ' Reached after a full save and also after a caught exception, in which case HasChanged
        ' may still be True and the close prompt appears.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills in exactly the three values that the non-administrator checks in cmdOK accept, and
    ''' logs which user did it; nothing is stored until OK is pressed.
    ''' </summary>
    Private Sub cmdSayboltStandard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSayboltStandard.Click
        txtAlpha.Text = "45.4"
        txtBeta.Text = "32.8077"
        txtTheta.Text = "2.2356"

        Dim str As String = "frmRGB : User " & MyParent._MN_User.User_Name & " sets standard Sayboldt settings"
        MyParent._Writer.Save_Message = str


        ' IsSystem is False once Load has finished, so pressing the button always marks the form
        ' as changed.
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Non-empty text calls the parent's SetControlWindow on the box; unlike the list handlers,
    ''' these TextChanged handlers check only IsSystem and not IsActivated.
    ''' </summary>
    Private Sub txtAlpha_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtAlpha.TextChanged
        If txtAlpha.Text.Trim.Length > 0 Then
            MyParent.SetControlWindow(txtAlpha)
        End If

        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub
    Private Sub txtBeta_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBeta.TextChanged
        If txtBeta.Text.Trim.Length > 0 Then
            MyParent.SetControlWindow(txtBeta)
        End If

        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub
    Private Sub txtTheta_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTheta.TextChanged
        If txtTheta.Text.Trim.Length > 0 Then
            MyParent.SetControlWindow(txtTheta)
        End If

        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Like the handlers below, this one only marks the form dirty; the selected value itself is
    ''' read only in cmdOK.
    ''' </summary>
    Private Sub lstRGB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRGB.SelectedIndexChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub lstDicke_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDicke.SelectedIndexChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub rbtBrixC_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtBrixC.CheckedChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub rbtBrixD_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtBrixD.CheckedChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three display check boxes, since each of them only needs to set the dirty
    ''' flag.
    ''' </summary>
    Private Sub chkAllIndices_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllIndices.CheckedChanged, chkMeta.CheckedChanged, chkFlowCellMode.CheckedChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub lstFarbmodus_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFarbmodus.SelectedIndexChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Both adaptation radio buttons mark a change, because checking one also unchecks the other.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If Not IsActivated Then Exit Sub
        If Not IsSystem Then
            HasChanged = True
        End If
    End Sub


    End Class
