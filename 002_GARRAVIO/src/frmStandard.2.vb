' Runs the standard photometer form's turbidity measurement, then stores, reports and copies its
' result. cmdTrübung_Click drives the sequence: it checks the connection, validates the sample
' fields, waits for a cuvette, reads NTU from the turbidimeter, and then fills the Messung array
' through MessungFüllen2. GetProtocolHeader builds the report header, which GetTrübungsProtocol
' and GetAbsProtocol extend; the report text gathers in the shared Eingang builder, which
' cmdCopy_Click puts on the clipboard. Counter, FirstCuvette, Verdünnungsfaktor and the protocol
' and form language switch are shared across these methods. The order matters: FirstCuvette must
' be read before any protocol header is built.
Imports System.Text
Imports System.Media
Imports System.Globalization

Partial Friend Class frmStandard
    Inherits System.Windows.Forms.Form

#Region "Fields"

    Public WithEvents lstWellenlänge As System.Windows.Forms.ComboBox
    Public WithEvents chkLuft As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtFaktor As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lstEinheit As System.Windows.Forms.ComboBox
    Public WithEvents lblSAKRes As System.Windows.Forms.Label
    Public WithEvents lblERes As System.Windows.Forms.Label
    Public WithEvents lblTRes As System.Windows.Forms.Label
    Public WithEvents txtOrt As System.Windows.Forms.TextBox
    Public WithEvents txtNummer As System.Windows.Forms.TextBox
    Public WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtAbschnitt As System.Windows.Forms.TextBox
    Public WithEvents chkNeuNull As System.Windows.Forms.CheckBox
    Public WithEvents chkNTU As System.Windows.Forms.CheckBox
    Public WithEvents lblResult2 As System.Windows.Forms.Label
    Public WithEvents txtF2 As System.Windows.Forms.TextBox
    Public WithEvents txtF0 As System.Windows.Forms.TextBox
    Public WithEvents txtF3 As System.Windows.Forms.TextBox
    Public WithEvents txtF4 As System.Windows.Forms.TextBox
    Public WithEvents txtF1 As System.Windows.Forms.TextBox
    Public WithEvents chkUseList As System.Windows.Forms.CheckBox
    Public WithEvents chkKüvettenkennung As System.Windows.Forms.CheckBox
    Public WithEvents lblCal40 As System.Windows.Forms.Label
    Public WithEvents lblCal10 As System.Windows.Forms.Label
    Public WithEvents lblCal50 As System.Windows.Forms.Label
    Public WithEvents lblCal20 As System.Windows.Forms.Label
    Public WithEvents lblCal14 As System.Windows.Forms.Label
    Public WithEvents txtDezimalen As System.Windows.Forms.TextBox
    Public WithEvents cmdTrübung As System.Windows.Forms.Button

#End Region

#Region "UVIS Messung"

    ''' <summary>
    ''' Each early exit re-enables cmdTrübung itself, and normal completion or an exception falls
    ''' through to the re-enable after the Try. An abort after StartMeasurement also calls
    ''' HaltMeasurement(True), directly or inside CheckTextBox, and restores the disconnect controls
    ''' through SwitchOffButton.
    ''' </summary>
    Private Sub cmdTrübung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrübung.Click
        Try
            Dim XY As String = String.Empty
            Dim PError As String = String.Empty
            Dim SwitchOff As Boolean = False
            ' The button stays disabled for the whole run, so a second click cannot start an
            ' overlapping measurement while the dialogs and cuvette waits are pending.
            cmdTrübung.Enabled = False
            MyParent._Geraet.OutOfRange = False

            ' The four option boxes are reset on every turbidity run, and none of them is read
            ' again in this handler.
            chkKüvettenkennung.Checked = False
            chkLuft.Checked = False
            chkNTU.Checked = False
            chkNeuNull.Checked = False

            ' The flag is cleared before RunSampleList(True) is called, so the next click takes
            ' the single-measurement path unless something sets RunList again.
            If RunList = True Then
                RunList = False
                RunSampleList(True)
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            If MyParent.CheckConnection(sender, e) = False Then
                SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            If MyParent._Geraet.IsIncompatible = True Then MyParent.ShowWarnMessage()

            ' StopBarCode is sent before anything else on the port, and Status is checked right
            ' after it. A False Status is treated as a photometer communication error, and the run
            ' ends before StartMeasurement.
            XY = MyParent._Com1.StopBarCode()
            If MyParent._Com1.Status = False Then
                PError = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(PError, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.UseWaitCursor = False
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            ' SwitchOff remembers whether the disconnect button was enabled, so SwitchOffButton
            ' later re-enables it only in that case. Controls that were already disabled stay
            ' disabled.
            If MyParent.btnTrennen.Enabled = True Then
                SwitchOff = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            MyParent.StartMeasurement()

            ClearResult()

            lstEinheit.Text = "NTU"
            txtDezimalen.Text = "0"

            MessungLäuft = True

            ' In save mode, four checks must pass: txtBezeichnung must not be empty and must not
            ' equal the previous sample's name, and txtOrt and txtNummer must not be empty. A
            ' failed check is marked red by CheckTextBox.
            If MyParent._Software.IsSave = True Then
                If CheckTextBox(txtBezeichnung, String.Empty, SwitchOff) = False Then
                    cmdTrübung.Enabled = True
                    Exit Sub
                End If
                ' This rejects re-measuring under the last name. For example, if the previous run
                ' was "A1" and the box still reads "A1", the run stops.
                If CheckTextBox(txtBezeichnung, AlteBezeichnung, SwitchOff) = False Then
                    cmdTrübung.Enabled = True
                    Exit Sub
                End If
                If CheckTextBox(txtOrt, String.Empty, SwitchOff) = False Then
                    cmdTrübung.Enabled = True
                    Exit Sub
                End If
                If CheckTextBox(txtNummer, String.Empty, SwitchOff) = False Then
                    cmdTrübung.Enabled = True
                    Exit Sub
                End If
            Else
                ' Outside save mode, an empty or unchanged name is replaced by the next sequence
                ' number. For example, Counter = 4 gives "5".
                If txtBezeichnung.Text = String.Empty Or txtBezeichnung.Text = AlteBezeichnung Then txtBezeichnung.Text = (Counter + 1).ToString(CI)
            End If

            ' The accepted name is stored here, and every abort path after this point clears it
            ' again, so a failed run never blocks reusing the name.
            AlteBezeichnung = txtBezeichnung.Text
            MyParent._Software.IsBusy = True
            MyParent._Geraet.OutOfRange = False

            Application.UseWaitCursor = True

            MyParent._MNMessage.Hide()

            NullIstGemessen = True

            PError = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            PError = PError & vbNewLine & txtBezeichnung.Text
            MyParent._MNMessage.txtLabel.Text = PError
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            ' The message window stays up while WaitForCuvette blocks. Any reply other than "OK"
            ' halts the measurement.
            PError = MyParent._Com1.WaitForCuvette(False, False)
            If PError <> "OK" Then
                MyParent.HaltMeasurement(True)
                AlteBezeichnung = String.Empty
                SwitchOffButton(SwitchOff)
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            MyParent._MNMessage.Hide()
            FirstCuvette = MyParent._Com1.GetCuvette().Trim

            ' Only cuvette code "14" is accepted for turbidity. Any other code, including "10",
            ' "20", "40" and "50", is rejected with an error.
            If FirstCuvette <> "14" Then
                XY = MyParent._lang.GetLangVal("frmStandard", "TruebungsKuevette")
                MessageBox.Show(XY, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                MyParent.HaltMeasurement(True)
                AlteBezeichnung = String.Empty
                SwitchOffButton(SwitchOff)
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            SetCuvetteLabel()

            ' Passing 860 nm keeps the quartz-cuvette warning for wavelengths below 300 nm from
            ' firing, so only Schichtdicke is set here.
            GetCuvetteText(FirstCuvette, 860)

            ' The turbidimeter value is read first and the port Status is checked afterwards, so a
            ' communication failure discards the reading.
            NTU = MyParent._Turbidimeter.Get_NTU
            If MyParent._Com1.Status = False Then
                MyParent.HaltMeasurement(True)
                PError = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(PError, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                AlteBezeichnung = String.Empty
                SwitchOffButton(SwitchOff)
                cmdTrübung.Enabled = True
                Exit Sub
            End If

            ' If the cuvette removal step returns False, only a warning sound plays, and the run
            ' continues.
            If MyParent.RemoveCuvetteFromPhotometer = False Then SystemSounds.Hand.Play()

            ' A negative reading is clamped to 0, and the dilution is applied as the factor (1 +
            ' Verdünnungsfaktor). For example, a reading of 30 with Verdünnungsfaktor = 2 gives
            ' 90.
            If NTU < 0 Then NTU = 0
            If Verdünnungsfaktor > 0 Then NTU = NTU * (1 + Verdünnungsfaktor)
            ' The protocol is appended before the range check, so the report holds the computed
            ' NTU even when the stored and displayed result becomes -999.
            Eingang.Append(GetTrübungsProtocol(NTU) & vbNewLine)
            MyParent.HaltMeasurement(False)
            SwitchOffButton(SwitchOff)

            ' EBC is derived as CInt(0.2536 × NTU). For example, NTU = 100 gives 25.36, which
            ' becomes 25.
            EBC = CInt(0.2536 * NTU)

            ' The limit scales with dilution. Undiluted, 710 NTU is out of range. With
            ' Verdünnungsfaktor = 1 the limit becomes 1418, so a raw reading of 500 (1000 after
            ' dilution) is still accepted.
            If NTU > 709 * (1 + Verdünnungsfaktor) Then
                MyParent._Geraet.OutOfRange = True
                NTU = -999
                EBC = -999
            End If

            ' The selected unit decides which value is exported and written into Messung(Counter),
            ' while NTU is always used for the standard check below.
            If rdbEBC.Checked = True Then
                SaveExportDataset(EBC)
                MessungFüllen2(EBC)
            Else
                SaveExportDataset(NTU)
                MessungFüllen2(NTU)
            End If

            ' The record was written at the old Counter index, so the next sample fills the next
            ' slot.
            Counter += 1

            ' With a nominal value, the result passes inclusively within NominalValue ± Tolerance.
            ' For example, with 100 ± 5, an NTU of 94 shows "Std. ( 100 failed (94)" and 95 shows
            ' " Std. OK (95)". An out-of-range -999 always fails.
            If StandardMeasurement.NominalValue > 0.0# Then
                If NTU < StandardMeasurement.NominalValue - StandardMeasurement.Tolerance Or _
                    NTU > StandardMeasurement.NominalValue + StandardMeasurement.Tolerance Then
                    lblResult2.Text = "Std. ( " & StandardMeasurement.NominalValue.ToString(CI) & " failed "
                Else
                    lblResult2.Text &= " Std. OK "
                End If
                lblResult2.Text &= "(" & NTU.ToString(CI) & ")"
            ElseIf rdbEBC.Checked = True Then
                If EBC = -999 Then
                    lblResult2.Text = "> 180 EBC (860 nm/<90°)"
                Else
                    lblResult2.Text = EBC.ToString(CI) & " EBC (860 nm/<90°)"
                End If
            Else
                If NTU = -999 Then
                    lblResult2.Text = "> 700 NTU (860 nm/<90°)"
                Else
                    lblResult2.Text = NTU.ToString(CI) & " NTU (860 nm/<90°)"
                End If
            End If

            ' The NTU/EBC selectors become visible only after a completed turbidity result.
            rdbNTU.Visible = True
            rdbEBC.Visible = True

        Catch ex As Exception
            ' Any exception is logged and the measurement is halted. The button is then re-enabled
            ' below the Try.
            WriteError("Sub cmdTrübung_Click", ex)
            MyParent.HaltMeasurement(True)
        End Try

        cmdTrübung.Enabled = True

    End Sub

    ''' <summary>
    ''' This restores the disconnect button and menu item only when the caller disabled them itself,
    ''' which is recorded in the SwitchOff flag.
    ''' </summary>
    Private Sub SwitchOffButton(ByVal SwitchOff As Boolean)
        If SwitchOff = True Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    Private Sub cmdLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLöschen.Click
        TextLöschen()
    End Sub

    ''' <summary>
    ''' Each click with UseGUID set appends another document ID line to Eingang, so repeated copies
    ''' carry all earlier IDs as well.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            If MyParent._Printer.UseGUID = True Then
                Dim GUID As String = String.Empty
                GUID = MyParent.WriteGUID("StandardMethodToClipboard", txtBezeichnung.Text)
                Eingang.Append(vbNewLine & "Document ID : " & GUID)
            End If

            ' Clipboard.SetText throws on an empty string, so an empty protocol leaves the
            ' clipboard unchanged.
            If Eingang.Length > 0 Then Clipboard.SetText(Eingang.ToString)

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub
#End Region

#Region "Private Methoden"

    ''' <summary>
    ''' Stopping only clears chkUseList. No device command is sent from here.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        chkUseList.Checked = False
    End Sub

#End Region

#Region "Funktionsmodule"

    ''' <summary>
    ''' This returns False when the box text equals Vergleich. In that case it halts the
    ''' measurement, marks the box red, restores the disconnect controls and enables cmdOK. If the
    ''' check itself throws, the error is logged and True is returned, so the run continues.
    ''' </summary>
    Private Function CheckTextBox(ByRef C As TextBox, ByVal Vergleich As String, ByVal SwitchOff As Boolean) As Boolean
        Try
            If C.Text = Vergleich Then
                MyParent.HaltMeasurement(True)
                MyParent.SetControlRed(C, String.Empty, True)
                SwitchOffButton(SwitchOff)
                cmdOK.Enabled = True
                Return False
            End If
        Catch ex As Exception
            WriteError("Function CheckTextBox, TextBox = " & C.Name, ex)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' A visible txtF4 marks the polynomial layout. Otherwise the form uses the single factor and
    ''' offset fields.
    ''' </summary>
    Private Function IsStandardWindow() As Boolean

        If txtF4.Visible = True Then Return False
        Return True

    End Function

    ''' <summary>
    ''' This copies the current inputs and result labels into Messung(Counter). In the standard
    ''' layout, F4 to F2 are stored as "0", txtFaktor goes into F1 and txtAbschnitt into F0.
    ''' </summary>
    Private Sub MessungFüllen()
        Try
            ' The array grows by Preserve just enough to hold index Counter. For example, an upper
            ' bound of 3 with Counter = 5 becomes 5, and the existing entries are kept. An
            ' exception here, including a Nothing array, is only logged.
            If Messung.GetUpperBound(0) < Counter Then
                ReDim Preserve Messung(Counter)
            End If

            With Messung(Counter)
                If IsStandardWindow() Then
                    .F4 = "0"
                    .F3 = "0"
                    .F2 = "0"
                    ' Decimal commas become dots, so "1,25" is stored as "1.25" whatever the UI
                    ' culture.
                    .F1 = txtFaktor.Text.Replace(",", ".")
                    .F0 = txtAbschnitt.Text.Replace(",", ".")
                Else
                    .F4 = txtF4.Text.Replace(",", ".")
                    .F3 = txtF3.Text.Replace(",", ".")
                    .F2 = txtF2.Text.Replace(",", ".")
                    .F1 = txtF1.Text.Replace(",", ".")
                    .F0 = txtF0.Text.Replace(",", ".")
                End If

                .Result = lblResult2.Text
                .SAKRes = lblSAKRes.Text
                .TRes = lblTRes.Text
                .ERes = lblERes.Text

                If chkLuft.Checked = True Then
                    .Luft = True
                Else
                    .Luft = False
                End If

                .Wellenlänge = lstWellenlänge.Text
                .Nummer = txtNummer.Text
                .Ort = txtOrt.Text
                .Bezeichnung = txtBezeichnung.Text

                .Verdünnung = Verdünnungsfaktor

                .Soll = StandardMeasurement.NominalValue
                .Toleranz = StandardMeasurement.Tolerance

                ' A TrübungsCheck of -1 or lower leaves the record's Trübung untouched.
                If TrübungsCheck > -1 Then
                    .Trübung = TrübungsCheck
                End If
            End With

        Catch ex As Exception
            WriteError("Sub MessungFüllen", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the turbidity version of MessungFüllen. All coefficients and absorbance fields are
    ''' stored as "0", the wavelength is fixed at "860" and Result holds the passed integer, which
    ''' can be -999 when out of range.
    ''' </summary>
    Private Sub MessungFüllen2(ByVal myNTU As Integer)
        Try
            If Messung.GetUpperBound(0) < Counter Then
                ReDim Preserve Messung(Counter)
            End If

            With Messung(Counter)
                .F4 = "0"
                .F3 = "0"
                .F2 = "0"
                .F1 = "0"
                .F0 = "0"
                .Result = myNTU.ToString(CI)
                .SAKRes = "0"
                .TRes = "0"
                .ERes = "0"
                .Luft = False
                .Wellenlänge = "860"
                .Nummer = txtNummer.Text
                .Ort = txtOrt.Text
                .Bezeichnung = txtBezeichnung.Text
                .Verdünnung = Verdünnungsfaktor
                .Soll = StandardMeasurement.NominalValue
                .Toleranz = StandardMeasurement.Tolerance
            End With

        Catch ex As Exception
            WriteError("Sub MessungFüllen2, myNTU = " & myNTU.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' After SetGrey, this highlights in bold green only the label matching FirstCuvette. An
    ''' unlisted code leaves every label as SetGrey set it.
    ''' </summary>
    Private Sub SetCuvetteLabel()
        SetGrey()

        If FirstCuvette = "10" Then
            lblCal10.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal10.ForeColor = Color.FromArgb(0, 210, 0)
        End If

        If FirstCuvette = "14" Then
            lblCal14.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal14.ForeColor = Color.FromArgb(0, 210, 0)
        End If

        If FirstCuvette = "20" Then
            lblCal20.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal20.ForeColor = Color.FromArgb(0, 210, 0)
        End If

        If FirstCuvette = "40" Then
            lblCal40.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal40.ForeColor = Color.FromArgb(0, 210, 0)
        End If

        If FirstCuvette = "50" Then
            lblCal50.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal50.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    ''' <summary>
    ''' This sets Schichtdicke to the path length in metres, so for example 14 mm gives 0.014. Any
    ''' unlisted cuvette code leaves Schichtdicke unchanged.
    ''' </summary>
    Private Sub GetCuvetteText(ByVal Cuvette As String, ByVal wl As Integer)

        Dim PError As String = String.Empty

        Select Case Cuvette
            Case "10"
                Schichtdicke = 0.01
            Case "14"
                Schichtdicke = 0.014
                ' Schichtdicke is already set to 0.014 before this check, so the warning does not
                ' undo it. Leaving the Sub does not stop the caller either.
                If wl < 300 Then
                    PError = MyParent._lang.GetLangVal("General", "QuartzCuvette")
                    MessageBox.Show(PError, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Application.UseWaitCursor = False
                    Exit Sub
                End If
            Case "20"
                Schichtdicke = 0.02
            Case "40"
                Schichtdicke = 0.04
            Case "50"
                Schichtdicke = 0.05
        End Select

    End Sub

    ''' <summary>
    ''' This returns an empty string when Extinktion is 0. Otherwise it returns the header plus the
    ''' absorbance lines, the factor lines when IsFactor is True, and the standard pass/fail lines.
    ''' </summary>
    Private Function GetAbsProtocol() As String

        Dim RechenträgerEingang As New StringBuilder
        ' This local string shadows the class-level Eingang builder, so nothing here is added to
        ' the copied protocol directly.
        Dim Eingang As String

        Try
            If Extinktion = 0 Then Return String.Empty

            MyParent.SetProtocolLanguage()
            RechenträgerEingang.Append(GetProtocolHeader(lstWellenlänge.Text))
            ' GetProtocolHeader switches back to the form language when it finishes, so the
            ' protocol language must be set again before the remaining lines are translated.
            MyParent.SetProtocolLanguage()

            If chkLuft.Checked = True Then
                RechenträgerEingang.Append(MyParent._lang.GetLangVal("frmScandaten", "chkLuft") & " : " & MyParent._lang.GetLangVal("General", "Yes"))
            Else
                RechenträgerEingang.Append(MyParent._lang.GetLangVal("frmScandaten", "chkLuft") & " : " & MyParent._lang.GetLangVal("General", "No"))
            End If

            RechenträgerEingang.Append(vbNewLine)
            RechenträgerEingang.Append(MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung") & " : [1 + " & Verdünnungsfaktor.ToString(CI) & "]" & vbNewLine)
            RechenträgerEingang.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " : " & lblERes.Text & vbNewLine)
            RechenträgerEingang.Append(MyParent._lang.GetLangVal("frmStandard", "Transmission") & lblTRes.Text & vbNewLine)
            RechenträgerEingang.Append(MyParent._lang.GetLangVal("frmStandard", "SAK") & " : " & lblSAKRes.Text & vbNewLine)
            RechenträgerEingang.Append(MyParent._lang.GetLangVal("General", "Bandbreite") & " : 4 nm" & vbNewLine)

            If IsFactor() = True Then
                Eingang = MyParent._lang.GetLangVal("General", "Faktor") & " : " & txtFaktor.Text & vbNewLine
                Eingang &= "F0 : " & txtAbschnitt.Text & vbNewLine
                Eingang &= GroupBox2.Text & " : " & lblResult2.Text
                RechenträgerEingang.Append(Eingang & vbNewLine)
            End If

            If StandardMeasurement.NominalValue > 0.0# Then
                RechenträgerEingang.Append(MyParent._lang.GetLangVal("frmBier", "Standard") & " " & _
                                           MyParent._lang.GetLangVal("PR", "Sollwert") & " : " & _
                                           StandardMeasurement.NominalValue.ToString(CI) & ", " & MyParent._lang.GetLangVal("PR", "Toleranz") & " : " & _
                                           StandardMeasurement.Tolerance.ToString(CI) & ", " & vbNewLine)

                ' The failure line appears only outside NominalValue ± Tolerance. A Result exactly
                ' on either bound passes without a line.
                If Result < StandardMeasurement.NominalValue - StandardMeasurement.Tolerance Or _
                    Result > StandardMeasurement.NominalValue + StandardMeasurement.Tolerance Then
                    RechenträgerEingang.Append(MyParent._lang.GetLangVal("PR", "Nicht Bestanden") & vbNewLine)
                End If
            End If

            RechenträgerEingang.Append(vbNewLine)

        Catch ex As Exception
            WriteError("Function GetAbsProtocol", ex)
        End Try

        ' The form language is restored after the Try, so it is switched back even when building
        ' the text throws.
        MyParent.SetFormLanguage()
        Return RechenträgerEingang.ToString
    End Function

    ''' <summary>
    ''' This builds the shared report header in the protocol language. It reads the sample fields
    ''' and FirstCuvette at call time, so these must be set before the call.
    ''' </summary>
    Private Function GetProtocolHeader(ByVal WL As String) As String
        Dim Eingang As New StringBuilder
        Try
            MyParent.SetProtocolLanguage()
            Eingang.Append("BRIBEREN QUARIRIA® UV/VIS" & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmStandard", "Protokoll") & vbNewLine)
            Eingang.Append(vbNewLine & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbNewLine)
            Eingang.Append(vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("General", "Probe") & " : " & txtBezeichnung.Text & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("Photometer", "Ort") & " : " & txtOrt.Text & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmBioanalytik", "lblID") & " " & txtNummer.Text & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & WL & " nm" & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm" & vbNewLine)
            Eingang.Append(vbNewLine)

        Catch ex As Exception
            WriteError("Function GetProtocolHeader, WL = " & WL, ex)
        End Try
        ' The form language is restored here. Callers that add translated lines afterwards must
        ' therefore switch to the protocol language again.
        MyParent.SetFormLanguage()
        Return Eingang.ToString
    End Function

    ''' <summary>
    ''' This appends the dilution line only when Verdünnungsfaktor &gt; 0, and then gives the result
    ''' both in NTU and as EBC.
    ''' </summary>
    Private Function GetTrübungsProtocol(ByVal myNTU As Integer) As String
        Dim Eingang As New StringBuilder
        Try
            MyParent.SetProtocolLanguage()
            Eingang.Append(GetProtocolHeader("860"))
            MyParent.SetProtocolLanguage()

            If Verdünnungsfaktor > 0 Then Eingang.Append(MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung") & " : [1 + " & Verdünnungsfaktor.ToString(CI) & "]" & vbNewLine)

            ' EBC is computed from the class-level NTU rather than myNTU. The caller passes NTU
            ' itself, so both match, and 100 NTU gives 25 EBC.
            Dim myEBC As Integer = CInt(0.2536 * NTU)

            Eingang.Append(MyParent._lang.GetLangVal("frmStandard", "Truebung") & " : " & myNTU.ToString(CI) & " NTU" & vbNewLine)
            Eingang.Append(MyParent._lang.GetLangVal("frmStandard", "Truebung") & " : " & myEBC.ToString(CI) & " EBC" & vbNewLine)
            Eingang.Append(vbNewLine)

        Catch ex As Exception
            WriteError("Function GetTrübungsProtocol, myNTU = " & myNTU.ToString(CI), ex)
        End Try
        MyParent.SetFormLanguage()
        Return Eingang.ToString
    End Function

    ''' <summary>
    ''' This clears the text inputs and the numeric results. Messung, Counter and the Eingang
    ''' protocol are left as they are.
    ''' </summary>
    Private Sub TextLöschen()

        txtFaktor.Text = String.Empty
        txtOrt.Text = String.Empty
        txtBezeichnung.Text = String.Empty
        txtNummer.Text = String.Empty
        txtAbschnitt.Text = String.Empty


        Extinktion = 0.0#
        Transmission = 0.0#
        SAK = 0.0#
        Result = 0.0#

        ClearResult()

    End Sub

    ''' <summary>
    ''' Only the result labels are emptied. The underlying numeric fields keep their values.
    ''' </summary>
    Private Sub ClearResult()
        lblERes.Text = String.Empty
        lblTRes.Text = String.Empty
        lblSAKRes.Text = String.Empty
        lblResult2.Text = String.Empty
    End Sub

    ''' <summary>
    ''' The return codes are: -99 for no cuvette, no connection or an unlisted code; 10 when the
    ''' cuvette differs from LeftMethod.Cuvette; 0 when the user keeps the present sample; -55 when
    ''' the cuvette was removed after prompting; 20 when it is still inserted; and 100 on an
    ''' exception.
    ''' </summary>
    Private Function CheckForCuvette(ByVal Probe As Integer) As Integer
        Dim XY As String = String.Empty
        Try
            ' "And" evaluates every operand, so _Geraet and IsDisposed are read even when _Com1 is
            ' Nothing.
            If (MyParent._Com1 IsNot Nothing) And (MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE) And (IsDisposed = False) Then
                XY = MyParent._Com1.GetCuvette()
                ' A reported code of "0" means the holder is empty.
                If XY = "0" Then Return -99

                If (XY = "10") Or (XY = "14") Or (XY = "20") Or (XY = "50") Or (XY = "40") Then
                    ' A method-specific cuvette takes priority. A mismatch returns 10 before the
                    ' user is asked anything.
                    If (LeftMethod.Cuvette <> String.Empty) AndAlso (LeftMethod.Cuvette <> XY) Then Return 10
                    If Probe = 0 Then
                        XY = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden")
                    Else
                        XY = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden2")
                    End If
                    Dim answer As Integer = MessageBox.Show(XY, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' MessageBox.Show returns a DialogResult, which is compared here as an
                    ' Integer. Answering No starts the removal wait.
                    If answer = DialogResult.No Then

                        XY = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.Text = XY

                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()
                        XY = MyParent._Com1.WaitForCuvette(True, False)
                        frmUVIS.Sleep(1000)
                        MyParent._MNMessage.Hide()
                        XY = MyParent._Com1.GetCuvette()
                        ' The holder is read again after waiting one second. "0" confirms the
                        ' removal, and any other code returns 20.
                        If XY = "0" Then Return -55
                        Return 20
                    Else
                        Return 0
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Function CheckForCuvette, Probe = " & Probe.ToString(CI), ex)
            Return 100
        End Try
        ' This is reached when the connection test fails or the code is not one of the five known
        ' cuvettes.
        Return -99
    End Function
#End Region

End Class
