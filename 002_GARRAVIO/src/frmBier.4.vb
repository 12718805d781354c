' Runs the beer-analysis form's buttons: starting a measurement, exporting, copying, printing and
' building the text report. cmdOK_Click checks the chosen test and the sample name, then the
' connection and the photometer. It then picks a Calculate_ routine by list index; each routine
' fills the result labels, appends to txtErgebnis through GetReport or GetSpecialReport and adds
' an export row, and cmdOK_Click then stores the result with SaveExportDataset. The handlers share
' form fields such as MessZähler, AlteProbe, HeaderIsSet, Ergebnis, Einheit, Verdünnung and
' ExTable. Report text is written in the protocol language, and the form language is restored at
' the end of each report routine.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports GARRAVIO.frmUVIS.PicType
Imports GARRAVIO.frmUVIS.OP_Mode

Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one measurement. It returns early on a failed check, and it also returns early when a
    ''' sample list is pending, in which case it starts the list instead. Otherwise it disables
    ''' disconnecting while the measurement runs, calls the calculation for the selected test and
    ''' stores the result.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim IsTrennen As Boolean = False
        Dim StrichPosition As Integer

        Try

            ' Label3's visibility follows the IsSave setting on every click, before any check can
            ' end the handler.
            If MyParent._Software.IsSave Then
                Label3.Visible = True
            Else
                Label3.Visible = False
            End If


            If lstTest.Text = String.Empty Then
                MyParent.SetControlRed(lstTest, String.Empty)
                Exit Sub
            End If

            ' The flag is cleared before RunSampleList so the list starts once per click, and none
            ' of the single-measurement code below runs.
            If RunList Then
                RunList = False
                RunSampleList()
                Exit Sub
            End If

            ' In save mode the user must enter a sample name that differs from the last measured
            ' one, so each stored measurement gets its own name.
            If MyParent._Software.IsSave Then
                If txtProbe.Text = String.Empty Or _
                txtProbe.Text = AlteProbe Then
                    MyParent.SetControlRed(txtProbe, String.Empty, True)
                    Exit Sub
                End If
            Else
                ' Without save mode the name is generated: an empty name or one shorter than 3
                ' characters becomes the next counter value, e.g. MessZähler 4 gives "5".
                If txtProbe.Text = String.Empty Or _
                txtProbe.Text.Length < 3 Then
                    txtProbe.Text = (MessZähler + 1).ToString(CI)
                Else 'Messreihe
                    ' A repeated name gets the next counter as prefix. "3-Lager" with MessZähler 7
                    ' has its dash at index 1 and becomes "8-Lager". "Lager" has no dash (IndexOf
                    ' gives -1) and becomes "8-Lager". "Lager-1" has its dash at index 5 and
                    ' becomes "8-Lager-1".
                    If AlteProbe = txtProbe.Text Then
                        StrichPosition = txtProbe.Text.IndexOf("-", StringComparison.Ordinal)
                        If StrichPosition = 1 Or StrichPosition = 2 Or StrichPosition = 3 Then
                            txtProbe.Text = (MessZähler + 1).ToString(CI) & txtProbe.Text.Substring(StrichPosition)
                        Else
                            txtProbe.Text = (MessZähler + 1).ToString(CI) & "-" & txtProbe.Text
                        End If
                    End If
                End If
            End If
            ' A failed connection check ends the click before the disconnect controls are touched,
            ' so no re-enable is needed here.
            If Not MyParent.CheckConnection(sender, e) Then
                Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Exit Sub
            End If
            ' An incompatible device only shows a warning; the measurement still goes ahead.
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
            If Not Check_UV_Photometer() Then Exit Sub

            ' The shared abort flag is cleared before measuring; the calculation routines read it
            ' afterwards and report failure if it was set meanwhile.
            MyParent._Software.Abbrechen = False
            cmdSaveNewStandard.Enabled = False
            PrepareMeasurement()

            'Extern Send StarMeasurement message
            MyParent._MNMessage.Caller = Me

            ' IsTrennen records whether this click disabled the disconnect controls, so
            ' SwitchButtonOff re-enables only what was turned off here. Every Exit Sub below this
            ' point must call it, because an exit skips the call after the Try.
            If MyParent.btnTrennen.Enabled Then
                IsTrennen = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            ' The counter goes up on every attempt that gets this far, including attempts later
            ' rejected by the factor checks.
            TestZähler += 1
            ' Commas become points because Val reads only a point as decimal separator; "1,5"
            ' would otherwise read as 1.
            txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
            txtVolumen.Text = txtVolumen.Text.Replace(",", ".")
            ' Preset to True; each branch overwrites it with its calculation's result.
            TestIsMeasured = True
            MessungLäuft = True

            ' The index of lstTest selects the calculation. Several tests need a factor of at
            ' least 1: an empty or "0.5" factor reads as below 1. Such input beeps, puts the focus
            ' on the field and ends the click after clearing MessungLäuft and restoring the
            ' disconnect controls.
            Select Case lstTest.SelectedIndex
                Case 0
                    'Alpha-Säuren
                    TestIsMeasured = Calculate_AlphaSaeuren()
                Case 1
                    'Anthocyane
                    TestIsMeasured = Calculate_Anthocyane()
                Case 2
                    'Farbe
                    rdbEBC.Checked = True
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Farbe()
                Case 3
                    'Bitterstoffe Bier
                    rbtBier.Checked = True
                    TestIsMeasured = Calculate_Bitter()
                Case 4
                    'Bitterstoffe Würze
                    rbtWuerze.Checked = True
                    TestIsMeasured = Calculate_Bitter()
                Case 5
                    'Karotine I
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Karotine1()
                Case 6
                    'Karotine II
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Karotine2()
                Case 7
                    'Polyphenole
                    TestIsMeasured = Calculate_Polyphenole()
                Case 8
                    'Kupfer I
                    TestIsMeasured = Calculate_Kupfer1()
                Case 9
                    'Nickel
                    TestIsMeasured = Calculate_Nickel()
                Case 10
                    'Thiobarbitur
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Thiobarbitur()
                Case 11
                    'Diketone
                    TestIsMeasured = Calculate_Diketone()
                Case 12
                    'Cyclamat
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Cyclamat()
                Case 13
                    'Eisen
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    ' Iron needs a volume of at least 1 as well as the factor.
                    If Val(txtVolumen.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtVolumen.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Eisen()
                Case 14
                    'FAN
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_FAN()
                Case 15
                    'Karotine III
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Karotine3()
                Case 16
                    'IsoAlpha
                    TestIsMeasured = Calculate_IsoAlphaSaeuren()
                Case 17
                    'Kupfer II
                    TestIsMeasured = Calculate_Kupfer2()
                Case 18
                    'Iodprobe 
                    TestIsMeasured = Calculate_Iodprobe()
                Case 19
                    'Kohlenhydrate 
                    If Val(txtFaktor.Text) < 1 Then
                        Media.SystemSounds.Hand.Play()
                        txtFaktor.Focus()
                        MessungLäuft = False
                        SwitchButtonOff(IsTrennen)
                        Exit Sub
                    End If
                    TestIsMeasured = Calculate_Kohlenhydrate()
                Case 20
                    'Turbidität
                    TestIsMeasured = Calculate_Turbidity()
            End Select

            ' MessZähler advances only on a successful calculation, so generated sample names move
            ' on only after a real result.
            If TestIsMeasured Then
                MessZähler += 1
                MyParent.CheckOfficeButton(cmdExcel, True)
                MyParent.CheckOfficeButton(cmdOpenOffice, False)
            End If

            ' Turbidity exports EBCvalues instead of Ergebnis. For colour the exported value
            ' follows whichever of the EBC or ASBC result option is checked.
            Select Case lstTest.SelectedIndex
                Case 20
                    SaveExportDataset(EBCvalues.ToString(CI), Einheit, Verdünnung)
                Case 2
                    'Farbe ASBC
                    If rdbASBC.Checked Then
                        SaveExportDataset(ErgebnisASBC.ToString(CI), Einheit, Verdünnung)
                    Else
                        SaveExportDataset(Ergebnis.ToString(CI), Einheit, Verdünnung)
                    End If
                Case Else
                    SaveExportDataset(Ergebnis.ToString(CI), Einheit, Verdünnung)
            End Select

            ' Remembered for the repeat-name checks of the next click.
            AlteProbe = txtProbe.Text

            ' The button to store a new standard is offered again only when the run was flagged as
            ' a new standard.
            If IsNewStandard Then cmdSaveNewStandard.Enabled = True

        Catch ex As Exception
            ' A caught error is logged and control falls through to the cleanup below, so the
            ' disconnect controls are still restored.
            WriteError("Sub cmdOK_Click", ex)
        End Try

        MessungLäuft = False
        SwitchButtonOff(IsTrennen)

    End Sub

    ''' <summary>
    ''' Re-enables the disconnect button and menu entry only when the caller disabled them, leaving
    ''' them off if they were already off before the click.
    ''' </summary>
    Private Sub SwitchButtonOff(ByVal SwitchOff As Boolean)
        If SwitchOff Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Exports ExTable as an office table. A table can belong to only one DataSet, so it is wrapped
    ''' in a new DataSet only while it has none; otherwise its own DataSet is saved. Either DataSet
    ''' is disposed when its Using block ends.
    ''' </summary>
    Private Sub cmdExcel_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdExcel.Click
        Try
            ExTable.TableName = "BEER_ANALYSIS"

            If ExTable.DataSet Is Nothing Then
                Using ds As New Data.DataSet
                    ds.Locale = CI
                    ds.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ds, True, MyParent.Export_Data_Path, True)
                End Using
            Else
                Using ds As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(ds, True, MyParent.Export_Data_Path, True)
                End Using
            End If
        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as cmdExcel_Click but passes False as the second argument to SaveOfficeTable,
    ''' where the Excel handler passes True.
    ''' </summary>
    Private Sub cmdOpenOffice_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdOpenOffice.Click
        Try
            ExTable.TableName = "BEER_ANALYSIS"

            If ExTable.DataSet Is Nothing Then
                Using ds As New Data.DataSet
                    ds.Locale = CI
                    ds.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ds, False, MyParent.Export_Data_Path, True)
                End Using
            Else
                Using ds As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(ds, False, MyParent.Export_Data_Path, True)
                End Using
            End If
        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the report to the clipboard: an optional version line, then the report text. When the
    ''' printer settings ask for it, a document ID from WriteGUID is appended and stored in Guid.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdCopy.Click

        Try
            ' Without a sample name there is nothing to copy; the handler beeps and stops.
            If txtProbe.Text = String.Empty Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            If Test_Version <> String.Empty Then Protokoll = Test_Version & vbCrLf

            Protokoll &= txtErgebnis.Text

            If MyParent._Printer.UseGUID Then
                Guid = MyParent.WriteGUID("ColourMeasurementToClipboard", txtProbe.Text)
                Protokoll = Protokoll & vbCrLf & "Document ID : " & Guid
            End If

            ' Clipboard.SetText throws on an empty string, so empty text is not passed to it.
            If Protokoll.Length > 0 Then Clipboard.SetText(Protokoll)

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the same version line and report text as cmdCopy_Click, but without a document ID.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdPrint.Click

        Try

            If txtProbe.Text = String.Empty Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            If Test_Version <> String.Empty Then Protokoll = Test_Version & vbCrLf

            Protokoll &= txtErgebnis.Text

            If Protokoll <> String.Empty Then
                ' The comparison is exact, so only Ctrl on its own passes True; Ctrl+Shift passes
                ' False.
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(Protokoll, Me.Text, True)
                Else
                    MyParent.Print_Protocol(Protokoll, Me.Text, False)
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try

    End Sub

    Private Sub cmdSaveNewStandard_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdSaveNewStandard.Click
        SaveStandards()
    End Sub

    ''' <summary>
    ''' Stopping works by unchecking chkUseList, which the list logic reads.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdStop.Click
        chkUseList.Checked = False
    End Sub

    ''' <summary>
    ''' Sets the form's Abbrechen, which is not the MyParent._Software.Abbrechen flag that
    ''' cmdOK_Click clears.
    ''' </summary>
    Private Sub cmdWeiter_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdWeiter.Click
        Abbrechen = True
    End Sub

    ''' <summary>
    ''' Appends the user, computer, device serial number, and date and time lines to txtErgebnis in
    ''' the protocol language, then restores the form language.
    ''' </summary>
    Private Sub GetReportHeader()

        Dim sb As New System.Text.StringBuilder(2000)
        Try
            'Write report header
            MyParent.SetProtocolLanguage()
            sb.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbCrLf)
            sb.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbCrLf)
            ' Date and time share one line, separated by a comma; the time entry ends it.
            sb.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & ",  ")
            sb.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & MyParent.Get_Time_String & vbCrLf)
            sb.Append(vbCrLf)
            txtErgebnis.Text &= sb.ToString
            ActualizeReport()
        Catch ex As Exception
            WriteError("Sub GetReportHeader", ex)
        Finally
            ' Clears the builder whether or not the append succeeded.
            sb.Remove(0, sb.Length)
            sb = Nothing
        End Try

        MyParent.SetFormLanguage()

    End Sub

    ''' <summary>
    ''' Appends one result block to txtErgebnis. The first call after HeaderIsSet is cleared also
    ''' writes the header and the test, cuvette, sample and first-cuvette lines. Later calls add
    ''' only the factor, the extinction line and the result.
    ''' </summary>
    Private Sub GetReport(ByVal Küvette As String, ByVal ShowWL2 As Boolean, ByVal ShowFactor As Boolean)

        Try

            MyParent.SetProtocolLanguage()

            If Not HeaderIsSet Then
                GetReportHeader()
                ' GetReportHeader ends by restoring the form language, so the protocol language is
                ' set again before the next labels are read.
                MyParent.SetProtocolLanguage()

                'test
                txtErgebnis.Text &= "Test : " & lstTest.Text & vbCrLf

                'cuvette
                txtErgebnis.Text &= Label2.Text & ", " & Küvette & " mm" & vbCrLf

                'Probe
                txtErgebnis.Text &= lblProbe.Text & " : " & txtProbe.Text & vbCrLf

                'first cuvette
                txtErgebnis.Text &= MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm" & vbCrLf
            End If

            If ShowFactor Then
                txtErgebnis.Text &= lblFaktor.Text & " : " & txtFaktor.Text & vbCrLf
            End If

            ' ShowWL2 adds the second wavelength label pair on the same line as the first.
            If Not ShowWL2 Then
                txtErgebnis.Text &= lblEx11.Text & " " & lblEx12.Text & vbCrLf
            Else
                txtErgebnis.Text &= lblEx11.Text & " " & lblEx12.Text & ", " & lblEx21.Text & " " & lblEx22.Text & vbCrLf
            End If

            ' No line break follows the result, so the standard's nominal value and tolerance
            ' continue on the same line.
            txtErgebnis.Text &= lblErgebnis.Text

            'Standard Report
            If StandardMeasurement.NominalValue > 0 Then
                txtErgebnis.Text &= MyParent._lang.GetLangVal("frmBier", "Standard") & " : "
                txtErgebnis.Text &= MyParent._lang.GetLangVal("PR", "Sollwert") & " : " & StandardMeasurement.NominalValue.ToString(CI) & ", "
                txtErgebnis.Text &= MyParent._lang.GetLangVal("PR", "Toleranz") & " : " & StandardMeasurement.Tolerance.ToString(CI)
            End If

            txtErgebnis.Text &= vbCrLf & vbCrLf

            HeaderIsSet = True
            ActualizeReport()
        Catch ex As Exception
            WriteError("Sub GetReport, Küvette = " & Küvette & _
            ", ShowWL2 = " & ShowWL2.ToString(CI) & ", ShowFactor = " & ShowFactor.ToString(CI), ex)
        End Try
        MyParent.SetFormLanguage()
    End Sub

    ''' <summary>
    ''' Appends a result block for tests with calibration tables. Unlike GetReport, it always writes
    ''' the test, cuvette and sample lines and never sets HeaderIsSet. Test selects the layout: 1
    ''' prints 4 Cyclamat rows, 2 prints 4 Eisen rows, 3 prints 6 Kupfer rows, and 4 to 6 print only
    ''' label lines.
    ''' </summary>
    Private Sub GetSpecialReport(ByVal Küvette As String, ByVal ShowFactor As Boolean, _
    ByVal Unit As String, ByVal Test As Integer)

        Dim Index As Integer

        Try
            ' The header is written when HeaderIsSet is False, but this method leaves the flag
            ' unchanged.
            If Not HeaderIsSet Then GetReportHeader()
            ' Set again here because GetReportHeader switches back to the form language.
            MyParent.SetProtocolLanguage()

            txtErgebnis.Text &= "Test : " & lstTest.Text & vbCrLf

            'cuvette
            txtErgebnis.Text &= Label2.Text & ", " & Küvette & " mm" & vbCrLf

            'Probe
            txtErgebnis.Text &= lblProbe.Text & " : " & txtProbe.Text & vbCrLf

            'first cuvette
            txtErgebnis.Text &= MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm" & vbCrLf

            If ShowFactor Then
                txtErgebnis.Text &= lblFaktor.Text & " : " & txtFaktor.Text & vbCrLf
            End If

            Select Case Test
                Case 1
                    'Cyclamat
                    For Index = 0 To 3
                        ' Each row prints its first element with the unit, then its second
                        ' element, e.g. "0.5 mg/L = 0.123" for a row holding 0.5 and 0.123.
                        txtErgebnis.Text &= Cyclamat(Index)(0).ToString(CI) & " " & Unit & " = " & Cyclamat(Index)(1).ToString(CI) & vbCrLf
                    Next
                    txtErgebnis.Text &= lblEx11.Text & vbCrLf
                Case 2
                    'Eisen
                    For Index = 0 To 3
                        txtErgebnis.Text &= Eisen(Index)(0).ToString(CI) & " " & Unit & " = " & Eisen(Index)(1).ToString(CI) & vbCrLf
                    Next
                    txtErgebnis.Text &= lblEx11.Text & " " & lblEx12.Text & " ,  "
                    txtErgebnis.Text &= lblEx21.Text & " " & lblEx22.Text & vbCrLf
                Case 3
                    'Kupfer
                    For Index = 0 To 5
                        txtErgebnis.Text &= Kupfer(Index)(0).ToString(CI) & " " & Unit & " = " & Kupfer(Index)(1).ToString(CI) & vbCrLf
                    Next
                    txtErgebnis.Text &= lblEx11.Text & " ,  "
                    txtErgebnis.Text &= lblEx21.Text & vbCrLf
                    txtErgebnis.Text &= lblEx31.Text & vbCrLf
                Case 4
                    'Kupfer
                    txtErgebnis.Text &= lblEx11.Text & " ,  "
                    txtErgebnis.Text &= lblEx21.Text & vbCrLf
                    txtErgebnis.Text &= lblEx31.Text & " ,  "
                    txtErgebnis.Text &= lblEx41.Text & vbCrLf
                Case 5
                    'Kupfer
                    txtErgebnis.Text &= lblEx11.Text & " ,  "
                    txtErgebnis.Text &= lblEx31.Text & vbCrLf
                    txtErgebnis.Text &= lblEx31.Text & vbCrLf
                Case 6
                    'Kupfer
                    txtErgebnis.Text &= lblEx11.Text & " ,  "
                    txtErgebnis.Text &= lblEx21.Text & vbCrLf
                    txtErgebnis.Text &= lblEx31.Text & " ,  "
                    txtErgebnis.Text &= lblEx41.Text & vbCrLf
            End Select

            txtErgebnis.Text &= lblErgebnis.Text & vbCrLf & vbCrLf

            ActualizeReport()

        Catch ex As Exception
            WriteError("Sub GetSpecialReport, Küvette = " & Küvette & _
            ", ShowFactor = " & ShowFactor.ToString & ", unid = " & Unit & ", Test = " & Test.ToString(CI), ex)
        End Try

        MyParent.SetFormLanguage()

    End Sub

    ''' <summary>
    ''' Clearing AlteProbe stops the next click from treating the current name as a repeat.
    ''' </summary>
    Private Sub SetClear()
        AlteProbe = String.Empty
        Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Computes the anthocyanin result from one extinction value read with the arguments "550" and
    ''' "10"; the second matches the 10 mm cuvette passed to GetReport. Returns False on a read
    ''' error, an exception or an abort.
    ''' </summary>
    Private Function Calculate_Anthocyane() As Boolean

        Dim Extink As Double

        Try
            ' Ergebnis starts at -99, so any path that leaves before the formula keeps that value.
            Ergebnis = -99
            Extink = GetExtinktion("550", "10", String.Empty, NullString, 0)
            LastTest = 1
            Einheit = "mg/L"
            Verdünnung = "0"

            ' NullString is rebuilt only after the extinction call, so that call receives the
            ' value left over from before.
            NullString = NullWert & " = " & BlindWert

            ' -999 is the value this code treats as a failed extinction read.
            If Extink = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If

            lblEx12.Text = Extink.ToString("0.000", CI)
            ' A cubic in the extinction, scaled by (1 + Verdünnungsfaktor). Extinction 0.5 with
            ' factor 0 gives 0.287 + 80.85 + 45.875 - 11.505 = 115.507. The spread term is 0.4851
            ' + 0.5505 + 0.2071 = 1.2427.
            Ergebnis = (0.287 + (Extink * 161.7) + (Extink ^ 2 * 183.5) - (Extink ^ 3 * 92.043)) _
            * (1 + Verdünnungsfaktor)
            dErgebnis = (0.4851 + (0.006 * Extink * 183.5) + (0.009 * Extink ^ 2 * 92.043)) _
            * (1 + Verdünnungsfaktor)
            ' Math.Round rounds halves to even by default; the example above shows "116(1.2)
            ' mg/L".
            Ergebnis = Math.Round(Ergebnis, 0)
            dErgebnis = Math.Round(dErgebnis, 1)
            lblErgebnis.Text = (Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L")

            ' Reports the 10 mm cuvette with one wavelength and no factor, then records the
            ' extinction and result as an export row.
            GetReport("10", False, False)
            FillExRow(Extink, 0, 0, 0, Ergebnis, 0)
            ' The abort flag is checked only after the labels, report and export row are filled,
            ' so a cancelled run still leaves them filled but returns False.
            If MyParent._Software.Abbrechen Then Return False
            Return True

        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Anthocyane", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function

End Class
