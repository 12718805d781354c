' Measures and computes nucleic-acid and protein purity ratios and concentrations on a UV/VIS
' photometer reached through the parent frmUVIS, which owns the device link, language strings,
' logging, printing and file output. cmdOK_Click validates the input, stores method 299 on the
' instrument and calls BioTest. BioTest reads raw counts either from a blank and then the sample,
' or from the sample alone at an extra reference wavelength. It ends in cmdNeuberechnen_Click,
' which turns the stored counts into absorbances, a ratio, a concentration and error estimates,
' and which can rerun without measuring. Reports, clipboard text and export rows are built only
' after IsCalculated is set.
Imports GARRAVIO.frmUVIS
Imports GARRAVIO.clsOO_Calc

Imports System
Imports System.Data
Imports System.Text
Imports System.Globalization
Imports System.IO
Imports System.IO.Ports

''' <summary>
''' Holds one measurement at a time: results are always recomputed from the raw-count fields below,
''' so those fields must stay filled between BioTest and any later recalculation.
''' </summary>
Friend Class frmBioanalytik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parent form supplying device access, language lookup, error logging and output. It must be
    ''' assigned through SetMyParent before the form loads, because Load and Set_Text use it at
    ''' once.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Parameter set sent to the instrument as method 299. Set_Method fills its fixed fields, and
    ''' cmdOK_Click overwrites the wavelengths and sample form before sending it.
    ''' </summary>
    Private BioMethod As MethodParameter = Nothing
    ''' <summary>
    ''' Invariant culture for number-to-text conversion, so results always use a dot as decimal
    ''' separator whatever the system locale.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Last reply of the wavelength move command; GoToWavelength compares it with "EMPTY".
    ''' </summary>
    Private BioInput As String = String.Empty
    ''' <summary>
    ''' Ratio text A(WL1)/A(WL2) as shown in lblFormelErgebnis; it stays "?" until the first
    ''' calculation.
    ''' </summary>
    Private Verhältnis As String = String.Empty

    ''' <summary>
    ''' Reference raw counts taken with the blank cuvette, one per wavelength index. Arrays declared
    ''' with upper bound 2 hold three values, indices 0 to 2.
    ''' </summary>
    Private RawNullNull(2) As Integer
    ''' <summary>
    ''' Reference raw counts taken with the sample cuvette; RawNullNull divided by these gives the
    ''' blank-mode drift correction.
    ''' </summary>
    Private RawExtNull(2) As Integer
    ''' <summary>
    ''' Measurement raw counts of the blank cuvette; they are the numerator of the blank-mode
    ''' absorbance.
    ''' </summary>
    Private RawNull(2) As Integer
    ''' <summary>
    ''' Measurement raw counts of the sample cuvette; in reference mode index 2 holds the reading at
    ''' the reference wavelength.
    ''' </summary>
    Private RawExt(2) As Integer
    ''' <summary>
    ''' Computed absorbances, index 0 at WL1 and index 1 at WL2, rounded to three decimals; index 2
    ''' is never computed.
    ''' </summary>
    Private Ext(2) As Double
    ''' <summary>
    ''' Wavelengths as text, copied from the input boxes at the start of a measurement so the read
    ''' loops and the clipboard summary use the same values.
    ''' </summary>
    Private WL(2) As String
    ''' <summary>
    ''' Per-wavelength warning text, set when an absorbance exceeds maxext and printed in the
    ''' protocol under the matching wavelength line.
    ''' </summary>
    Private Warnung(2) As String

    ''' <summary>
    ''' Cuvette reported by the instrument while the blank is inserted. In blank mode the sample
    ''' cuvette must report the same value, and the protocol prints it as the path length in mm.
    ''' </summary>
    Private FirstCuvette As String = String.Empty

    ''' <summary>
    ''' An absorbance above 1.8 at either wavelength yields a critical warning in CheckResult; above
    ''' 2.0 the border warning overwrites it.
    ''' </summary>
    Private Const ExtinktionGrenze1 As Double = 1.8
    Private Const ExtinktionGrenze2 As Double = 2.0

    ''' <summary>
    ''' Export table that collects one row per calculation for the spreadsheet buttons;
    ''' CreateDataTable builds it during Load.
    ''' </summary>
    Private ExTable As DataTable = Nothing
    Private ExRow As DataRow = Nothing
    ''' <summary>
    ''' A blank measurement count at 260 nm below this value triggers the NCSBorder warning.
    ''' </summary>
    Private Const NCSGrenze As Integer = 19000

    ''' <summary>
    ''' True once cmdNeuberechnen_Click has produced a result. It gates GetProtocol, the result part
    ''' of SetFormelText, and recalculation after a sample-type change.
    ''' </summary>
    Private IsCalculated As Boolean = False
    ''' <summary>
    ''' Set in the Shown event. The change handlers return early until then, so the values Load
    ''' writes into the controls do not trigger their side effects.
    ''' </summary>
    Private IsActivated As Boolean = False

    ''' <summary>
    ''' Results of the last calculation. Messfehler0 and Messfehler1 are the absorbance errors at
    ''' WL1 and WL2; MessfehlerK and MessfehlerR are the propagated errors of concentration and
    ''' ratio.
    ''' </summary>
    Private Konzentration As Double = 0
    Private Faktor As Double = 0
    Private Ratio As Double = 0
    Private Messfehler0 As Double = 0
    Private Messfehler1 As Double = 0
    Private MessfehlerK As Double = 0
    Private MessfehlerR As Double = 0

    ''' <summary>
    ''' Concentration unit shown in the formula; the sample type switches it between µg/ml and
    ''' mg/ml.
    ''' </summary>
    Private Einheit As String = String.Empty
    ''' <summary>
    ''' Blank-mode drift correction per wavelength: reference count with the blank divided by
    ''' reference count with the sample. It is 1.0 in reference mode.
    ''' </summary>
    Private Korrekturfaktor(1) As Double

    Private Protokoll As String = String.Empty

    ''' <summary>
    ''' Absorbance above which a maxExt warning is stored for that wavelength. New sets it to 3.3,
    ''' below the 3.5 limit that flags the device as out of range.
    ''' </summary>
    Private maxext As Double = 0.0
    ''' <summary>
    ''' Protocol texts of each calculation in this session. cmdNeuberechnen_Click appends to it, and
    ''' Cleanup hands it to the parent's SaveOriginal.
    ''' </summary>
    Private Eingang As String = String.Empty

    ''' <summary>
    ''' Public parameterless Dispose that runs the Dispose(True) path and suppresses finalization.
    ''' Any exception is swallowed, so the call itself never throws.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            ' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Releases the arrays and the export table and resets all result state. Before MyParent is
    ''' cleared, it passes the collected protocol history to SaveOriginal with mode 3 when the
    ''' parent's CountBreak returns more than 2 for it. That call has to come before MyParent is set
    ''' to Nothing.
    ''' </summary>
    Private Sub Cleanup()
        Try
            RawNullNull = Nothing
            RawExtNull = Nothing
            RawNull = Nothing
            RawExt = Nothing
            Ext = Nothing
            WL = Nothing
            Korrekturfaktor = Nothing
            Warnung = Nothing

            RawNullNull = Nothing
            RawExtNull = Nothing
            RawNull = Nothing
            RawExt = Nothing
            Ext = Nothing
            WL = Nothing
            Korrekturfaktor = Nothing
            Warnung = Nothing

            CI = Nothing

            ' Once the table is disposed here, the export buttons have nothing left to write.
            If (ExTable IsNot Nothing) Then
                ExTable.Dispose()
                ExTable = Nothing
            End If
            ExRow = Nothing

            If (Eingang <> String.Empty) Then
                If (MyParent.CountBreak(Eingang) > 2) Then
                    MyParent.SaveOriginal(Eingang, 3)
                    Eingang = String.Empty
                End If
            End If

            BioMethod = Nothing
            MyParent = Nothing

            BioInput = String.Empty
            Verhältnis = String.Empty
            FirstCuvette = String.Empty
            Einheit = String.Empty
            Protokoll = String.Empty

            BioInput = Nothing
            Verhältnis = Nothing
            FirstCuvette = Nothing
            Einheit = Nothing
            Protokoll = Nothing

            IsCalculated = False
            IsActivated = False
            Konzentration = 0
            Faktor = 0
            Ratio = 0
            Messfehler0 = 0
            Messfehler1 = 0
            MessfehlerK = 0
            MessfehlerR = 0
            maxext = 0.0
        Catch ex As Exception
            WriteError("Sub Cleanup", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the form name and caller to the exception text and forwards it to the parent's
    ''' error log. Failures while logging, including a missing parent, are ignored.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim myErr As String = String.Empty
        Try
            myErr = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(myErr, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets display defaults before the form is shown: maxext 3.3, ratio placeholder "?", unit
    ''' µg/ml and cuvette "0".
    ''' </summary>
    Friend Sub New()
        Try
            InitializeComponent()

            maxext = 3.3
            Verhältnis = "?"
            Einheit = "µg/ml"

            FirstCuvette = "0"

            Korrekturfaktor.Initialize()
            RawNullNull.Initialize()
            RawExtNull.Initialize()
            RawNull.Initialize()
            RawExt.Initialize()
            Ext.Initialize()
            WL.Initialize()
            Warnung.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accessor for the parent form. It must be set before Show, because Load, Set_Text and most
    ''' handlers dereference MyParent.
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
    ''' Reads each caption and tooltip from the parent's language table by section and key; the
    ''' print tooltip joins two entries.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("frmBioanalytik", "Me.Text")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmBioanalytik", "GroupBox1")
            GroupBox2.Text = MyParent._lang.GetLangVal("General", "Faktoren")
            lblFaktor.Text = MyParent._lang.GetLangVal("General", "Faktor")
            lblID.Text = MyParent._lang.GetLangVal("frmBioanalytik", "lblID")
            lblProbe.Text = MyParent._lang.GetLangVal("General", "Probe")
            lblBezeichnung.Text = MyParent._lang.GetLangVal("General", "Bezeichnung")
            RadioButton3.Text = MyParent._lang.GetLangVal("frmBioanalytik", "RadioButton3")
            RadioButton4.Text = MyParent._lang.GetLangVal("frmBioanalytik", "RadioButton4")

            ToolTip1.SetToolTip(cmdNeuberechnen, MyParent._lang.GetLangVal("frmBioanalytik", "ToolTipNeu"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdSaveReport, MyParent._lang.GetLangVal("frmStandard", "ToolTipSave"))
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fixed parameters of method 299, all stored as text: wavelengths 260, 280 and 320, cuvette
    ''' 10, three decimals and range 0 to 100. cmdOK_Click later replaces the three wavelengths and
    ''' Form with the user's choices before the set is sent.
    ''' </summary>
    Private Sub Set_Method()
        BioMethod.MethodNumber = "299"
        BioMethod.MethodName = "Bio-Purity"
        BioMethod.MethodType = "1"
        BioMethod.CalculationType = "1"
        BioMethod.Wavelength1 = "260"
        BioMethod.Wavelength2 = "280"
        BioMethod.Wavelength3 = "320"
        BioMethod.Wavelength4 = "0"
        BioMethod.Unit = Einheit
        BioMethod.Form = String.Empty
        BioMethod.Cuvette = "10"
        BioMethod.F0 = "1"
        BioMethod.F1 = "1"
        BioMethod.F2 = "0"
        BioMethod.F3 = "0"
        BioMethod.F4 = "0"
        BioMethod.Range1 = "0"
        BioMethod.Range2 = "100"
        BioMethod.Decimals = "3"
        BioMethod.Direction = "0"
        BioMethod.Correction = "0"
        BioMethod.Time1 = "0"
        BioMethod.Time2 = "0"
        BioMethod.IsScanKinetic = "0"
        BioMethod.ScanKineticNumber = "0"
        BioMethod.ScanKineticTime = "0"
    End Sub

    ''' <summary>
    ''' From here on the change handlers may act; see IsActivated.
    ''' </summary>
    Private Sub frmBioanalytik_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsActivated = True
    End Sub

    ''' <summary>
    ''' Sizes the window, adding 12 px when the parent's Runs_On_Vista is False, then fills the
    ''' wavelength and sample lists and selects ds-DNA and blank mode. Because IsActivated is still
    ''' False, these selections do not load the sample defaults.
    ''' </summary>
    Private Sub frmBioanalytik_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 400
            Me.Height = 610

            If (MyParent.Runs_On_Vista = False) Then
                Me.Height += 12
            End If

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Set_Text()
            Set_Method()

            txtWL1.Text = "260"
            txtWL3.Text = "320"
            lstWL2.Items.Add("280")
            lstWL2.Items.Add("228")
            lstWL2.SelectedIndex = 0

            ' Only the first two warning slots are used.
            Warnung(0) = String.Empty
            Warnung(1) = String.Empty

            lstProbe.Items.Add("ss-DNA")
            lstProbe.Items.Add("ds-DNA")
            lstProbe.Items.Add("ss-RNA")
            lstProbe.Items.Add("PRO (A280-A260)")
            lstProbe.Items.Add("PRO (A215-A225)")
            lstProbe.Items.Add("PRO (A235-A280)")
            lstProbe.SelectedIndex = 1

            txtWarnung.Text = String.Empty
            ProgressBar1.Visible = False

            ' Neutral correction until a blank measurement supplies real counts.
            Korrekturfaktor(0) = 1.0
            Korrekturfaktor(1) = 1.0

            RadioButton4.Checked = True
            txtWL3.Enabled = True

            SetFormelText()
            IsCalculated = False
            CreateDataTable()

            cmdExcel.Enabled = False
            cmdOpenOffice.Enabled = False

            ' Setting the minimum and maximum to the same size keeps the window from being
            ' resized.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the formula label from the sample type. Indices 0 to 2 give a difference times the
    ''' factor, with either the reference or the blank term; index 3 gives the fixed 1.55/0.76
    ''' protein formula; indices 4 and 5 give the two-wavelength difference times the factor. After
    ''' a calculation it appends the result with its error and copies a plain-text summary to the
    ''' clipboard. The busy flag and wait cursor are cleared at the end even after an error, which
    ''' ends the busy state BioTest started.
    ''' </summary>
    Private Sub SetFormelText()
        Dim msg As String
        Try
            Select Case lstProbe.SelectedIndex
                Case Is < 3
                    lblFormel.Text = "C" & Einheit & " = [A(" & txtWL1.Text.Trim & ")"
                    If (RadioButton3.Checked = True) Then
                        lblFormel.Text &= " - A(" & txtWL3.Text.Trim & ")]"
                    Else
                        lblFormel.Text &= " - A0(" & txtWL1.Text.Trim & ")]"
                    End If
                    lblFormel.Text &= " * " & txtFaktor.Text.Trim
                Case 3
                    lblFormel.Text = "C" & Einheit & " = 1.55 * A(" & lstWL2.Text.Trim & ")"
                    lblFormel.Text &= " - 0.76 * A(" & txtWL1.Text.Trim & ")"
                Case Is > 3
                    lblFormel.Text = "C" & Einheit & " = [A(" & txtWL1.Text.Trim & ")"
                    lblFormel.Text &= " - A(" & lstWL2.Text.Trim & ")]"
                    lblFormel.Text &= " * " & txtFaktor.Text.Trim
            End Select

            lblFormel1.Text = txtWL1.Text.Trim & "nm"
            lblFormel2.Text = lstWL2.Text.Trim & "nm"

            ' The ratio error is appended only when positive, so before any calculation the label
            ' shows the bare "?".
            If (MessfehlerR > 0.0) Then
                lblFormelErgebnis.Text = Verhältnis & MyParent.GetError(MessfehlerR)
            Else
                lblFormelErgebnis.Text = Verhältnis
            End If

            If (IsCalculated = True) Then
                lblFormel.Text &= " = " & Konzentration.ToString(CI).Trim & MyParent.GetError(MessfehlerK) & " " & Einheit
                msg = lblFormel.Text & vbCrLf & vbCrLf

                ' In reference mode the summary names the reference method and later lists the
                ' reading at WL3; otherwise it names the blank method.
                If (RadioButton3.Checked = True) Then
                    msg = "Reference method (" & txtWL1.Text & " / " & txtWL3.Text & ") nm" & vbCrLf
                Else
                    msg = "Method with blank sample (" & txtWL1.Text & ") nm" & vbCrLf & vbCrLf
                End If

                msg &= "Sample :  " & lstProbe.Text & vbCrLf
                msg &= "Used factor : " & txtFaktor.Text & vbCrLf
                msg &= "Date : " & MyParent.Get_Date_String & vbCrLf
                msg &= "Time : " & MyParent.Get_Time_String & vbCrLf
                msg &= lblFormel.Text & vbCrLf & vbCrLf
                msg &= "Ratio " & txtWL1.Text & " / " & lstWL2.Text & " = " & lblFormelErgebnis.Text & vbCrLf & vbCrLf
                msg &= "Ext.(" & txtWL1.Text & ") = " & WL(0) & vbCrLf & vbCrLf
                msg &= "Ext.(" & lstWL2.Text & ") = " & WL(1) & vbCrLf & vbCrLf
                If (RadioButton3.Checked = True) Then
                    msg &= "Ext.(" & txtWL3.Text & ") = " & WL(2) & vbCrLf & vbCrLf
                End If
                If (txtID.Text <> String.Empty) Then
                    msg &= "Sample-ID : " & txtID.Text
                End If
                If (txtWarnung.Text <> String.Empty) Then
                    msg &= "Warning : " & txtWarnung.Text
                End If
                Clipboard.SetText(msg)
            End If
        Catch ex As Exception
            WriteError("Sub SetFormelText", ex)
        End Try
        MyParent._Software.IsBusy = False
        Application.UseWaitCursor = False
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks connection, device type and inputs before measuring. The sample ID must not be empty,
    ''' each wavelength must lie between the instrument's minimum and 600 nm, and WL3 is required in
    ''' reference mode. Any failure marks the control red and halts. The handler then stores method
    ''' 299 on the instrument, asking before replacing an existing one, and runs BioTest with the
    ''' parent's disconnect controls disabled.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim daten As String
        Dim box As Integer
        Dim ReEnable As Boolean = False
        Dim msg As String = String.Empty

        ' Clearing IsCalculated first means a run that stops early leaves no old result for
        ' GetProtocol.
        FirstCuvette = "0"
        box = -9
        IsCalculated = False

        If MyParent.CheckConnection(sender, e) = False Then
            Media.SystemSounds.Hand.Play()
            Application.UseWaitCursor = False
            Exit Sub
        End If

        If (MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.UV_VIS) Then
            Media.SystemSounds.Exclamation.Play()
            msg = MyParent._lang.GetLangVal("General", "NoUVMeasurement")
            MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If (MyParent._Geraet.IsIncompatible = True) Then
            MyParent.ShowWarnMessage()
        End If

        ' The instrument must be empty before the run starts; otherwise it stops with a sound.
        If MyParent.RemoveCuvetteFromPhotometer = False Then Media.SystemSounds.Hand.Play() : Exit Sub
        If (txtID.Text.Trim = String.Empty) Then
            MyParent.SetControlRed(txtID, String.Empty, True)
            MyParent.HaltMeasurement(True)
            Exit Sub
        End If

        ' Val reads only a leading number, so text such as "abc" gives 0 and fails the minimum
        ' check.
        If (CInt(Val(txtWL1.Text.Trim)) < MyParent._Geraet.minimaleWellenLaenge Or CInt(Val(txtWL1.Text.Trim)) > 600) Then
            MyParent.SetControlRed(txtWL1, String.Empty, True)
            MyParent.HaltMeasurement(True)
            Exit Sub
        End If

        If ((txtWL3.Text.Trim <> String.Empty) And CInt(Val(txtWL3.Text.Trim)) < MyParent._Geraet.minimaleWellenLaenge Or CInt(Val(txtWL3.Text.Trim)) > 600) Then
            MyParent.SetControlRed(txtWL3, String.Empty, True)
            MyParent.HaltMeasurement(True)
            Exit Sub
        End If

        If ((txtWL3.Text.Trim = String.Empty) And (RadioButton3.Checked = True)) Then
            MyParent.SetControlRed(txtWL3, String.Empty, True)
            MyParent.HaltMeasurement(True)
            Exit Sub
        End If

        If (CInt(Val(lstWL2.Text.Trim)) < MyParent._Geraet.minimaleWellenLaenge Or CInt(Val(lstWL2.Text.Trim)) > 600) Then
            MyParent.SetControlRed(lstWL2, String.Empty)
            MyParent.HaltMeasurement(True)
            Exit Sub
        End If

        txtWarnung.Text = String.Empty
        lblFormelErgebnis.ForeColor = Color.Black
        lblFormel.ForeColor = Color.Black

        Try
            MyParent.StartMeasurement()
            MyParent.ToolStripProgressBar1.Minimum = 0
            ' The status bar counts one step per wavelength read: two blank reads plus two sample
            ' reads in blank mode, three sample reads in reference mode.
            If (RadioButton4.Checked = True) Then
                MyParent.ToolStripProgressBar1.Maximum = 4
            Else
                MyParent.ToolStripProgressBar1.Maximum = 3
            End If
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True

            lblFormelErgebnis.Text = "?"
            lblFormel.Text = "C(µg/ml) = [A(" & txtWL1.Text.Trim & ")"
            If (RadioButton3.Checked = True) Then
                lblFormel.Text &= " - A(" & txtWL3.Text.Trim & ")]"
            Else
                lblFormel.Text &= " - A0(" & txtWL1.Text.Trim & ")]"
            End If
            lblFormel.Text &= " * " & txtFaktor.Text.Trim

            If (MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE) Then MessageBox.Show(MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoPhotometer"), MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ' Stored once here so BioMethod, the read loops and the summary text share the same
            ' wavelength strings.
            BioMethod.Wavelength1 = txtWL1.Text.Trim
            BioMethod.Wavelength2 = lstWL2.Text.Trim
            BioMethod.Wavelength3 = txtWL3.Text.Trim
            BioMethod.Form = lstProbe.Text.Trim

            WL(0) = txtWL1.Text.Trim
            WL(1) = lstWL2.Text.Trim
            WL(2) = txtWL3.Text.Trim

            ' The instrument answers "true", in any case, when slot 299 is free. Otherwise the
            ' user chooses between deleting and rewriting it or aborting the measurement.
            daten = MyParent._Com1.IsMetFree("299")
            If (LCase(daten) = "true") Then
                daten = MyParent._Com1.SetMet(BioMethod)
            Else
                msg = MyParent._lang.GetLangVal("frmBioanalytik", "MethodExists")
                box = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

                If (box = Windows.Forms.DialogResult.Yes) Then
                    daten = MyParent._Com1.DelMet("299")
                    daten = MyParent._Com1.SetMet(BioMethod)
                Else
                    MyParent.HaltMeasurement(True)
                    msg = MyParent._lang.GetLangVal("frmBioanalytik", "StopMethod")
                    MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            ' Records whether the disconnect controls were enabled, so only then are they
            ' re-enabled afterwards, including after an exception.
            If (MyParent.btnTrennen.Enabled = True) Then
                ReEnable = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            BioTest()
            MyParent.HaltMeasurement(False)
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
            MyParent.HaltMeasurement(True)
        End Try

        Application.UseWaitCursor = False

        If (ReEnable = True) Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Turns the stored raw counts into results without touching the instrument, so it also
    ''' recomputes after a sample-type change. The order matters: correction factors, absorbances,
    ''' absorbance errors, the out-of-range stop, ratio and concentration, then warnings, display,
    ''' protocol history and export row. Example for ds-DNA, factor 50, Ext(0)=1.0 and Ext(1)=0.6:
    ''' ratio 1.667, concentration 50.00 µg/ml, concentration error 0.01*50 = 0.50.
    ''' </summary>
    Private Sub cmdNeuberechnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNeuberechnen.Click
        Dim msg As String
        Try
            msg = String.Empty
            If (RadioButton3.Checked = True) Then
                Korrekturfaktor(0) = 1.0
                Korrekturfaktor(1) = 1.0
            Else
                ' Drift correction from the reference counts: 20000 during the blank and 19800
                ' during the sample give a factor of 1.0101.
                Korrekturfaktor(0) = RawNullNull(0) / RawExtNull(0)
                Korrekturfaktor(1) = RawNullNull(1) / RawExtNull(1)
            End If

            Warnung(0) = String.Empty
            Warnung(1) = String.Empty
            If (RadioButton4.Checked = True) Then
                CalcZeroResult()
            Else
                CalcRefResult()
            End If

            ' Below 0.501 absorbance the error is the fixed G_Error of frmUVIS; from 0.501 up it
            ' is 1 % of the reading, so 1.2 gives 0.012.
            If (Ext(0) < 0.501) Then
                Messfehler0 = frmUVIS.G_Error
            Else
                Messfehler0 = Ext(0) * 0.01
            End If

            If (Ext(1) < 0.501) Then
                Messfehler1 = frmUVIS.G_Error
            Else
                Messfehler1 = Ext(1) * 0.01
            End If

            ' OutOfRange may have been set during the reads or by the absorbance calculation just
            ' above; in either case no result is produced.
            If MyParent._Geraet.OutOfRange = True Then '3.5 Abs.
                msg = MyParent._lang.GetLangVal("General", "OutOfRange")
                MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProgressBar1.Visible = False
                Application.UseWaitCursor = False
                MyParent._Software.IsBusy = False
                Exit Sub
            End If

            ' Commas are turned into dots because Val only accepts a dot as decimal separator:
            ' "37,04" would otherwise read as 37.
            txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
            Faktor = Val(txtFaktor.Text.Trim)

            ' Ratio error by first-order propagation, |d0/E1| + |d1*E0/E1²|. With E0=1.0, E1=0.6,
            ' d0=0.01 and d1=0.006 this is 0.0167 + 0.0167 = 0.033.
            Ratio = Math.Round(Ext(0) / Ext(1), 3)
            MessfehlerR = Math.Round(Math.Abs(Messfehler0 / Ext(1)) + Math.Abs((Messfehler1 * Ext(0)) / System.Math.Pow(Ext(1), 2)), 3)
            Verhältnis = Ratio.ToString(CI).Trim

            ' Index 3 uses fixed coefficients and ignores the factor: Ext(1)=1.0 and Ext(0)=0.5
            ' give 1.55 - 0.38 = 1.17. Indices 4 and 5 use the factor times the difference, so
            ' 144*(0.6-0.4) = 28.80.
            Select Case lstProbe.SelectedIndex
                Case Is < 3
                    Konzentration = Math.Round(Ext(0) * Faktor, 2)
                    MessfehlerK = Math.Abs(Math.Round(Messfehler0 * Faktor, 2))
                Case 3
                    Konzentration = Math.Round(1.55 * Ext(1) - (0.76 * Ext(0)), 2)
                    MessfehlerK = Math.Round(Math.Abs(Messfehler1 * 1.55) + Math.Abs(Messfehler0 * 0.76), 2)
                Case Is > 3
                    Konzentration = Math.Round(Faktor * (Ext(0) - Ext(1)), 2)
                    MessfehlerK = Math.Round(Math.Abs(Messfehler0 * Faktor) + Math.Abs(Messfehler1 * Faktor), 2)
            End Select

            ' IsCalculated is set only after CheckResult and before SetFormelText and GetProtocol,
            ' which both require it.
            CheckResult()
            IsCalculated = True

            SetFormelText()
            Eingang &= GetProtocol()
            MyParent.CheckOfficeButton(cmdExcel, True)
            MyParent.CheckOfficeButton(cmdOpenOffice, False)

            FillExRow()
        Catch ex As Exception
            WriteError("Sub cmdNeuberechnen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the full protocol to the clipboard and refuses with a sound when no sample name is
    ''' entered. It adds a document ID from the parent when the parent's printer setting UseGUID is
    ''' on. GetProtocol returns empty before a calculation, so nothing is copied then.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCopy.Click
        Try
            If (txtBezeichnung.Text = String.Empty) Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            Protokoll = GetProtocol()

            If (MyParent._Printer.UseGUID = True) Then
                Protokoll &= vbCrLf & "Document ID : " & MyParent.WriteGUID("BioanalysisToClipboard", String.Empty)
            End If

            If (Protokoll <> String.Empty) Then
                Clipboard.SetText(Protokoll)
            End If
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the protocol through the parent. Holding Ctrl alone while clicking passes True as the
    ''' third argument instead of False.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            If (txtBezeichnung.Text = String.Empty) Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            Protokoll = GetProtocol()

            If (Protokoll <> String.Empty) Then
                If (Control.ModifierKeys = Keys.Control) Then
                    MyParent.Print_Protocol(Protokoll, Text, True)
                Else
                    MyParent.Print_Protocol(Protokoll, Text, False)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the protocol as a Windows-1252 text file chosen in a dialog that starts at
    ''' Bio_Save_Path. Afterwards it stores the folder and file name in the parent for the next
    ''' save.
    ''' </summary>
    Private Sub cmdSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveReport.Click
        If (txtBezeichnung.Text = String.Empty) Then
            Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Protokoll = String.Empty
        Protokoll = GetProtocol()
        Try
            If (Protokoll = String.Empty) Then
                Media.SystemSounds.Hand.Play() : Exit Sub
            End If

            Dim ffilter, fsuff As String
            Dim p As frmUVIS.OpenPathResult
            Dim msg As String = MyParent._lang.GetLangVal("frmBericht", "SaveReport")
            ffilter = "TEXT (*.txt)|*.txt"
            fsuff = "*.txt"
            p = MyParent._Writer.GetSavePath(msg, ffilter, fsuff, MyParent.Bio_Save_Path, "", 0, False)
            If (p.Result = Windows.Forms.DialogResult.OK) Then
                If (p.Path = String.Empty) Then Media.SystemSounds.Hand.Play() : Exit Sub
                MyParent._Writer.SaveText(Protokoll, p.Path, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                MyParent.Bio_Save_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path
            End If
        Catch ex As Exception
            WriteError("Sub cmdSaveReport_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the collected result rows through the parent's SaveOfficeTable with True as the
    ''' second argument. If the table does not belong to a DataSet yet, it is first wrapped in a new
    ''' one with invariant culture.
    ''' </summary>
    Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExcel.Click
        Try
            ExTable.TableName = MyParent._lang.GetLangVal("frmUVIS", "MenuBio")

            If (ExTable.DataSet Is Nothing) Then
                Using ds As New DataSet
                    ds.Locale = CI
                    ds.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ds, True, MyParent.Bio_Save_Path, True)
                End Using
            Else
                ' VS Bug => wird mit einem Fehler "Index ausserhalb des Bereichs" nach UseReflection beendet :-(
                ' Deshalb wird er erst getrennt geholt
                Using ds As DataSet = ExTable.DataSet
                    ds.Locale = CI
                    MyParent.SaveOfficeTable(ds, True, MyParent.Bio_Save_Path, True)
                End Using
            End If
        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same export as cmdExcel_Click, but with False as the second argument to SaveOfficeTable.
    ''' </summary>
    Private Sub cmdOpenOffice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpenOffice.Click
        Try
            ExTable.TableName = MyParent._lang.GetLangVal("frmUVIS", "MenuBio")

            If (ExTable.DataSet Is Nothing) Then
                Using ds As New DataSet
                    ds.Locale = CI
                    ds.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ds, False, MyParent.Bio_Save_Path, True)
                End Using
            Else
                ' VS Bug => wird mit einem Fehler "Index ausserhalb des Bereichs" nach UseReflection beendet :-(
                ' Deshalb wird er erst getrennt geholt
                Using ds As DataSet = ExTable.DataSet
                    ds.Locale = CI
                    MyParent.SaveOfficeTable(ds, False, MyParent.Bio_Save_Path, True)
                End Using
            End If
        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blank-mode absorbance per wavelength is log10(blank count / (correction * sample count)).
    ''' Blank 20000, sample 2000 and correction 1.0101 give 20000/2020.2 = 9.9, an absorbance of
    ''' 0.996. Values above maxext add a warning; above 3.5 the device is flagged out of range,
    ''' which stops cmdNeuberechnen_Click.
    ''' </summary>
    Private Sub CalcZeroResult()
        Dim KorrRAW(1) As Double
        Try
            KorrRAW(0) = Korrekturfaktor(0) * RawExt(0)
            KorrRAW(1) = Korrekturfaktor(1) * RawExt(1)

            Ext(0) = Math.Round(Math.Log10(RawNull(0) / KorrRAW(0)), 3)
            Ext(1) = Math.Round(Math.Log10(RawNull(1) / KorrRAW(1)), 3)

            If (Ext(0) > maxext) Then Warnung(0) = MyParent._lang.GetLangVal("General", "maxExt")
            If (Ext(1) > maxext) Then Warnung(1) = MyParent._lang.GetLangVal("General", "maxExt")

            If (Ext(0) > 3.5 Or Ext(1) > 3.5) Then MyParent._Geraet.OutOfRange = True
        Catch ex As Exception
            WriteError("Sub CalcZeroResult", ex)
        Finally
            KorrRAW = Nothing
            KorrRAW = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reference-mode absorbance from the sample cuvette alone: log10(count at the reference
    ''' wavelength / count at the analysis wavelength), times the correction, which is 1.0 in this
    ''' mode. Counts of 15000 and 1500 give 1.000.
    ''' </summary>
    Private Sub CalcRefResult()
        Try
            Ext(0) = Math.Round(Math.Log10(RawExt(2) / RawExt(0)) * Korrekturfaktor(0), 3)
            Ext(1) = Math.Round(Math.Log10(RawExt(2) / RawExt(1)) * Korrekturfaktor(1), 3)

            If (Ext(0) > maxext) Then Warnung(0) = MyParent._lang.GetLangVal("General", "maxExt")
            If (Ext(1) > maxext) Then Warnung(1) = MyParent._lang.GetLangVal("General", "maxExt")

            If (Ext(0) > 3.5 Or Ext(1) > 3.5) Then MyParent._Geraet.OutOfRange = True
        Catch ex As Exception
            WriteError("Sub CalcRefResult", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each failing check overwrites txtWarnung, so only the last one in this order stays visible,
    ''' while the red colour stays once set. With Ext(0)=1.9 and Ext(1)=2.1 the WL1 critical, WL2
    ''' critical and WL2 border checks fire, leaving the WL2 border text. Blank mode also checks the
    ''' blank counts; reference mode checks only the count at the reference wavelength.
    ''' </summary>
    Private Sub CheckResult()
        Dim msg As String = String.Empty
        Try
            If (Ext(0) > ExtinktionGrenze1) Then
                msg = MyParent._lang.GetLangVal("frmBioanalytik", "ExtWL1Critical")
                txtWarnung.Text = msg
                GiveRedColor()
            End If
            If (Ext(1) > ExtinktionGrenze1) Then
                msg = MyParent._lang.GetLangVal("frmBioanalytik", "ExtWL2Critical")
                txtWarnung.Text = msg
                GiveRedColor()
            End If

            If (Ext(0) > ExtinktionGrenze2) Then
                msg = MyParent._lang.GetLangVal("frmBioanalytik", "ExtWL1Border")
                txtWarnung.Text = msg
                GiveRedColor()
            End If
            If (Ext(1) > ExtinktionGrenze2) Then
                msg = MyParent._lang.GetLangVal("frmBioanalytik", "ExtWL2Border")
                txtWarnung.Text = msg
                GiveRedColor()
            End If

            If (RadioButton4.Checked = True) Then
                If (txtWL1.Text = "260") And (RawNull(0) < NCSGrenze) Then
                    msg = MyParent._lang.GetLangVal("frmBioanalytik", "NCSBorder")
                    txtWarnung.Text = msg
                    GiveRedColor()
                End If
                ' Fewer than 350 blank counts at either wavelength raises GlasBorder1.
                If (RawNull(0) < 350) Or (RawNull(1) < 350) Then
                    msg = MyParent._lang.GetLangVal("frmBioanalytik", "GlasBorder1")
                    txtWarnung.Text = msg
                    GiveRedColor()
                End If
            Else
                If (RawExt(2) < 350) Then
                    msg = MyParent._lang.GetLangVal("frmBioanalytik", "GlasBorder2")
                    txtWarnung.Text = msg
                    GiveRedColor()
                End If
            End If
        Catch ex As Exception
            WriteError("Sub CheckResult", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables WL3 only in reference mode and resets the sample type to ss-DNA. When that changes
    ''' the index, lstProbe_SelectedIndexChanged reloads the defaults and recalculates any existing
    ''' result.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton3.CheckedChanged
        Try
            If (Not IsActivated) Then Exit Sub
            If (RadioButton3.Checked = True) Then
                txtWL3.Enabled = True
            Else
                txtWL3.Enabled = False
            End If
            If (IsActivated = True) Then lstProbe.SelectedIndex = 0
        Catch ex As Exception
            WriteError("Sub RadioButton3_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads factor, unit and wavelengths for the chosen type. ss-DNA, ds-DNA and ss-RNA get 37.04,
    ''' 50 and 40 in µg/ml at 260/280; protein 280/260 gets 1 in mg/ml; 215/225 gets 144 in µg/ml;
    ''' 235/280 gets 0.398 in mg/ml. An existing result is recomputed from the stored counts, not
    ''' re-measured.
    ''' </summary>
    Private Sub lstProbe_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstProbe.SelectedIndexChanged
        Try
            If (Not IsActivated) Then Exit Sub
            Select Case lstProbe.SelectedIndex
                Case 0
                    txtFaktor.Text = "37.04"
                    Einheit = "µg/ml"
                    txtWL1.Text = "260"
                    lstWL2.Text = "280"
                Case 1
                    txtFaktor.Text = "50"
                    Einheit = "µg/ml"
                    txtWL1.Text = "260"
                    lstWL2.Text = "280"
                Case 2
                    txtFaktor.Text = "40"
                    Einheit = "µg/ml"
                    txtWL1.Text = "260"
                    lstWL2.Text = "280"
                Case 3
                    txtFaktor.Text = "1"
                    Einheit = "mg/ml"
                    txtWL1.Text = "260"
                    lstWL2.Text = "280"
                Case 4
                    txtFaktor.Text = "144"
                    Einheit = "µg/ml"
                    txtWL1.Text = "215"
                    lstWL2.Text = "225"
                Case 5
                    txtFaktor.Text = "0.398"
                    Einheit = "mg/ml"
                    txtWL1.Text = "235"
                    lstWL2.Text = "280"
            End Select

            If (IsCalculated) Then
                cmdNeuberechnen_Click(sender, e)
            End If
            SetFormelText()
        Catch ex As Exception
            WriteError("Sub lstProbe_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' After the form is shown, non-empty text goes to the parent's SetControlWindow; lstWL2,
    ''' txtWL3 and txtID follow the same pattern.
    ''' </summary>
    Private Sub txtWL1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWL1.TextChanged
        If (Not IsActivated) Then Exit Sub
        If (txtWL1.Text.Trim <> String.Empty) Then
            MyParent.SetControlWindow(txtWL1)
        End If
    End Sub

    Private Sub lstWL2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstWL2.SelectedIndexChanged
        If (Not IsActivated) Then Exit Sub
        If (lstWL2.Text.Trim <> String.Empty) Then
            MyParent.SetControlWindow(lstWL2)
        End If
    End Sub

    Private Sub txtWL3_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWL3.TextChanged
        If (Not IsActivated) Then Exit Sub
        If (txtWL3.Text.Trim <> String.Empty) Then
            MyParent.SetControlWindow(txtWL3)
        End If
    End Sub

    Private Sub txtID_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtID.TextChanged
        If (Not IsActivated) Then Exit Sub
        If (txtID.Text.Trim <> String.Empty) Then
            MyParent.SetControlWindow(txtID)
        End If
    End Sub

    ''' <summary>
    ''' Sends the wavelength move command and waits 3 s before checking the reply. It returns False
    ''' and shows an error when the reply is "EMPTY" or the link status is False. An exception is
    ''' only logged, and the function still returns True.
    ''' </summary>
    Private Function GoToWavelength(ByVal Wellenlänge As String) As Boolean
        Dim msg As String = String.Empty
        Dim returnvalue As Boolean = True
        Try
            BioInput = MyParent._Com1.GoToW(Wellenlänge, True, True)
            Sleep(3000)
            If (BioInput = "EMPTY") Then
                msg = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoData")
                MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                returnvalue = False
                Return returnvalue
            End If
            If (MyParent._Com1.Status = False) Then
                msg = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                returnvalue = False
                Return returnvalue
            End If
        Catch ex As Exception
            WriteError("Sub GoToWavelength, Wellenlänge = " & Wellenlänge, ex)
        End Try
        Return returnvalue
    End Function

    ''' <summary>
    ''' Reads the blank cuvette at one wavelength into slot Pos: the reference raw value into
    ''' RawNullNull and the measurement raw value into RawNull. A count below 1 is read once more
    ''' after 500 ms; if it is still below 1, the device is flagged out of range, which BioTest
    ''' checks after the loop. It also advances the parent's status bar, wrapping to 0 at its
    ''' maximum.
    ''' </summary>
    Private Sub GetZeroValue(ByVal WaveLength As String, ByVal Pos As Integer)
        Try
            GoToWavelength(WaveLength.Trim)
            Sleep(1000)
            If (MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum) Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If
            RawNullNull(Pos) = MyParent._Com1.GetNewRefRawValue()
            If (RawNullNull(Pos) < 1) Then Sleep(500) : RawNullNull(Pos) = MyParent._Com1.GetNewRefRawValue()
            If (RawNullNull(Pos) < 1) Then MyParent._Geraet.OutOfRange = True

            RawNull(Pos) = MyParent._Com1.GetNewMeasRawValue()
            If (RawNull(Pos) < 1) Then Sleep(500) : RawNull(Pos) = MyParent._Com1.GetNewMeasRawValue()
            If (RawNull(Pos) < 1) Then MyParent._Geraet.OutOfRange = True
        Catch ex As Exception
            WriteError("Sub GetZeroValue, WaveLength = " & WaveLength & ", Pos = " & Pos.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sample counterpart of GetZeroValue that fills RawExtNull and RawExt; it has no extra 1 s
    ''' wait after the move.
    ''' </summary>
    Private Sub GetExtValue(ByVal WaveLength As String, ByVal Pos As Integer)
        Try
            GoToWavelength(WaveLength.Trim)
            If (MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum) Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If
            RawExtNull(Pos) = MyParent._Com1.GetNewRefRawValue()
            If (RawExtNull(Pos) < 1) Then Sleep(500) : RawExtNull(Pos) = MyParent._Com1.GetNewRefRawValue()
            If (RawExtNull(Pos) < 1) Then MyParent._Geraet.OutOfRange = True

            RawExt(Pos) = MyParent._Com1.GetNewMeasRawValue()
            If (RawExt(Pos) < 1) Then Sleep(500) : RawExt(Pos) = MyParent._Com1.GetNewMeasRawValue()
            If (RawExt(Pos) < 1) Then MyParent._Geraet.OutOfRange = True
        Catch ex As Exception
            WriteError("Sub GetExtValue, WaveLength = " & WaveLength & ", Pos = " & Pos.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the formula and ratio labels red; cmdOK_Click resets them to black before the next
    ''' run.
    ''' </summary>
    Private Sub GiveRedColor()
        lblFormel.ForeColor = Color.Red
        lblFormelErgebnis.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Runs the measurement sequence. It calls StopBarCode, then in blank mode reads the blank at
    ''' WL1 and WL2 and has it removed. It then inserts the sample, requires the same cuvette in
    ''' blank mode, reads the sample at each wavelength, removes it and calculates. A failed step
    ''' halts the measurement and hides the progress bar, and out-of-range readings are checked
    ''' after each cuvette. The local bar runs to 13, with fixed marks 1, 2, 5, 7 and 12 and one
    ''' step per sample wavelength.
    ''' </summary>
    Private Sub BioTest()
        Dim Value As String
        Dim LetzterWLIndex As Integer
        Dim i As Integer

        Try
            MyParent._Software.IsBusy = True
            ' Without a connected device, nothing is measured.
            If (MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE) Then
                MyParent.HaltMeasurement(True)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            Value = String.Empty
            i = 0
            ' Upper index 2 covers WL1, WL2 and the reference WL3.
            LetzterWLIndex = 2
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 13
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' Log message for the parent's writer, naming the wavelength pair.
            MyParent._Writer.Save_Message = "   --- purity test " & txtWL1.Text.Trim & "/" & lstWL2.Text.Trim & " activated"
            Value = MyParent._Com1.StopBarCode
            If (MyParent._Com1.Status = False) Then
                MyParent.HaltMeasurement(True)
                Value = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Value, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ProgressBar1.Value = 1

            ' Bioanalytik
            If (RadioButton4.Checked = True) Then
                ' mit Nullwert
                If MyParent.InsertZeroCuvetteInPhotometer(String.Empty) = False Then
                    MyParent.HaltMeasurement(True)
                    ProgressBar1.Visible = False
                    Exit Sub
                End If

                Sleep(200)
                ProgressBar1.Value = 2
                ' Cuvette reported while the blank is inserted, compared with the sample's below.
                FirstCuvette = MyParent._Com1.GetCuvette
                ' Blank mode reads WL(0) and WL(1) only. Reference mode keeps LetzterWLIndex at 2, so
                ' the sample loop also reads WL(2), the reference wavelength.
                LetzterWLIndex = 1
                For i = 0 To LetzterWLIndex
                    GetZeroValue(WL(i), i)
                Next

                If MyParent.RemoveCuvetteFromPhotometer = False Then
                    MyParent.HaltMeasurement(True)
                    ProgressBar1.Visible = False
                    Exit Sub
                End If

                If (MyParent._Geraet.OutOfRange = True) Then '3.5 Abs.
                    MyParent.HaltMeasurement(True)
                    Value = MyParent._lang.GetLangVal("General", "OutOfRange")
                    MessageBox.Show(Value, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgressBar1.Visible = False
                    Exit Sub
                End If
            End If

            ProgressBar1.Value = 5

            If (RadioButton3.Checked = True) Then
                ' mit Referenz
                LetzterWLIndex = 2
            End If

            If MyParent.InsertSampleCuvetteInPhotometer() = False Then
                MyParent.HaltMeasurement(True)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            Value = MyParent._Com1.GetCuvette
            ' A different cuvette between blank and sample makes the blank counts unusable, so the
            ' run stops. Reference mode has no blank to compare with.
            If (Value <> FirstCuvette) And (RadioButton4.Checked = True) Then
                ' Wechsel der Cuvettenart
                MyParent.HaltMeasurement(True)
                Value = MyParent._lang.GetLangVal("General", "CuvetteTypeChanged")
                MessageBox.Show(Value, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ProgressBar1.Value = 7
            For i = 0 To LetzterWLIndex
                GetExtValue(WL(i), i)
                If (ProgressBar1.Value < ProgressBar1.Maximum) Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If
            Next
            MyParent.RemoveCuvetteFromPhotometer()

            If (MyParent._Geraet.OutOfRange = True) Then '3.5 Abs.
                MyParent.HaltMeasurement(True)
                Value = MyParent._lang.GetLangVal("General", "OutOfRange")
                MessageBox.Show(Value, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProgressBar1.Visible = False
                Exit Sub
            End If

            ProgressBar1.Value = 12
            ' The calculation reuses the recalculate handler, which also clears the busy state
            ' through SetFormelText.
            cmdNeuberechnen_Click(New Object, New EventArgs)
            MyParent.ToolStripProgressBar1.Visible = False
            ProgressBar1.Visible = False
        Catch ex As Exception
            WriteError("Sub BioTest", ex)
            MyParent.HaltMeasurement(True)
        End Try
        Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Builds the printable protocol from the form fields and the last results, and returns empty
    ''' before any calculation. It switches the parent to the protocol language and restores the
    ''' form language afterwards, even after an error, so GetLangVal lookups in between return
    ''' protocol-language text.
    ''' </summary>
    Private Function GetProtocol() As String
        Dim sb As New StringBuilder(5000)
        Dim ExtinktionText As String

        Try
            If (IsCalculated = False) Then
                Return String.Empty
            End If

            ' Language-Setting für das Protokoll
            MyParent.SetProtocolLanguage()

            sb.Append("BRIBEREN QUARIRIA® UV/VIS" & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("frmStandard", "Protokoll") & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & vbCrLf)
            ' TimeString is the current local time.
            sb.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString & vbCrLf)
            sb.Append(lblProbe.Text & " : " & lstProbe.Text & vbCrLf)
            sb.Append(lblID.Text & " : " & txtID.Text & vbCrLf)
            sb.Append(lblBezeichnung.Text & " : " & txtBezeichnung.Text & vbCrLf)
            sb.Append(lblFaktor.Text & " : " & txtFaktor.Text & vbCrLf)
            ExtinktionText = MyParent._lang.GetLangVal("General", "Extinktion")
            sb.Append("WL 1 : " & txtWL1.Text & " nm, " & ExtinktionText & " = " & Math.Round(Ext(0), 3).ToString(CI) & vbCrLf)
            If (Warnung(0) <> String.Empty) Then
                sb.Append(Warnung(0) & vbCrLf)
            End If
            sb.Append("WL 2 : " & lstWL2.Text & " nm, " & ExtinktionText & " = " & Math.Round(Ext(1), 3).ToString(CI) & vbCrLf)
            If (Warnung(1) <> String.Empty) Then
                sb.Append(Warnung(1) & vbCrLf)
            End If
            If (RadioButton3.Checked = True) Then
                sb.Append("ref. WL 3 : " & txtWL3.Text & " nm" & vbCrLf)
            End If
            sb.Append(lblFormel.Text & vbCrLf & vbCrLf)
            sb.Append(lblFormel1.Text & " / " & lblFormel2.Text & " = " & lblFormelErgebnis.Text)
            sb.Append(vbCrLf)
            ' The cuvette reported by the instrument is printed as the path length in mm; the
            ' bandwidth is a fixed 4 nm.
            sb.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm" & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "Bandbreite") & " : 4 nm" & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "PageOneOfOne") & " : " & MyParent._MN_User.User_Name & vbCrLf)
        Catch ex As Exception
            WriteError("Function GetProtocol", ex)
        End Try
        MyParent.SetFormLanguage()
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Thirteen columns. FillExRow writes them by position, so the column order here and there must
    ''' match.
    ''' </summary>
    Private Sub CreateDataTable()
        Try
            ExTable = New DataTable
            ExTable.Locale = CI
            ExTable.Columns.Add("Index", Type.GetType("System.Int32"))
            ExTable.Columns.Add("Sample_Type", Type.GetType("System.String"))
            ExTable.Columns.Add("Sample_Name", Type.GetType("System.String"))
            ExTable.Columns.Add("Sample_ID", Type.GetType("System.String"))
            ExTable.Columns.Add("WL1", Type.GetType("System.String"))
            ExTable.Columns.Add("WL2", Type.GetType("System.String"))
            ExTable.Columns.Add("WL3", Type.GetType("System.String"))
            ExTable.Columns.Add("Ref_Type", Type.GetType("System.String"))
            ExTable.Columns.Add("Factor", Type.GetType("System.Double"))
            ExTable.Columns.Add("Result", Type.GetType("System.Double"))
            ExTable.Columns.Add("Date", Type.GetType("System.String"))
            ExTable.Columns.Add("Time", Type.GetType("System.String"))
            ExTable.Columns.Add("Operator", Type.GetType("System.String"))
        Catch ex As Exception
            WriteError("Sub CreateDataTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one export row per calculation. Index is the row count before adding, so rows are
    ''' numbered 0, 1, 2 and so on. Ref_Type is "Blanc" in blank mode and "Ref" otherwise, and
    ''' Factor is read with Val, which takes "37.04" but stops at a comma.
    ''' </summary>
    Private Sub FillExRow()
        Try
            ExRow = ExTable.NewRow
            ExRow(0) = ExTable.Rows.Count
            ExRow(1) = lstProbe.Text
            ExRow(2) = txtBezeichnung.Text
            ExRow(3) = txtID.Text
            ExRow(4) = txtWL1.Text
            ExRow(5) = lstWL2.Text
            ExRow(6) = txtWL3.Text
            If (RadioButton4.Checked = True) Then
                ExRow(7) = "Blanc"
            Else
                ExRow(7) = "Ref"
            End If
            ExRow(8) = Val(txtFaktor.Text)
            ExRow(9) = Konzentration
            ExRow(10) = MyParent.Get_Date_String
            ExRow(11) = MyParent.Get_Time_String
            ExRow(12) = MyParent._MN_User.User_Name
            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            WriteError("Sub FillExRow", ex)
        End Try
    End Sub


End Class
