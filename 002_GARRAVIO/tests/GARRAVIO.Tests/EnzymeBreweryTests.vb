' Measure > Enzymatic tests (frmEnzyme with frmEnzymeKontrolle and frmInputBox), Brewery analytics
' (frmBier) and Anisidine value (frmAnisidin), against the stand-in photometer. The enzymatic test
' kits come from enzymes/uvtest.xml beside the program: 0 D-Glucose (factor 5.4408, 15 min),
' 1 Ethanol (factor 0.7256, 10 min), both 340 nm, 10 mm, two readings, formula 0.
<Collection("Programm")>
Public Class EnzymeBreweryTests

    <Fact>
    Public Sub EnzymeKitMeasuredWithTimerGivesTheResult()
        ' Kit 0 (D-Glucose), one sample, with cuvette detection, the stop watch and the other
        ' options off, so every reading is fed by hand below.
        Dim e As frmEnzyme = Enzyme(0)
        Try
            Assert.Equal({"D-Glucose", "Ethanol"}, Auf(Function() e.lstTest.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray))
            ' Wavelength, path length, factor and time joined in this order, so a change to any
            ' one kit field fails this line.
            Assert.Equal("340 nm 10 mm 5.4408 15 min", Auf(Function() e.Label10.Text & " " & e.Label11.Text & " " & e.lblF1.Text & " " & e.lblT1.Text))
            ' Queued on the UI thread rather than run through Auf, so this thread returns at once
            ' and can answer the cuvette requests that the measurement raises.
            e.BeginInvoke(Sub() e.cmdOK.PerformClick())
            ' Row 0 is the blank and row 1 the sample; column 5 receives the first reading of each
            ' row.
            Lesen(e, 0, 5, "0.1")
            Lesen(e, 1, 5, "0.2")
            ' The stop watch has to run between the first and second readings, or the second
            ' request never comes.
            Uhr(e)
            ' Column 6 receives the second readings, after the wait.
            Lesen(e, 0, 6, "0.15")
            Lesen(e, 1, 6, "0.8")
            ' cmdOK is enabled again only once the run has finished and the result is written.
            Warte(Function() e.cmdOK.Enabled)
            ' (0.8 - 0.2) - (0.15 - 0.1) = 0.55; 5.4408 / 10 x 0.55 / (6.3 x 0.1) = 0.475 g/l
            Assert.Equal("0.475 g/l", Zelle(e, 1, 10))
            ' Column 8 of the blank row holds its difference: 0.15 - 0.1 = 0.05, compared to 3
            ' decimals.
            Assert.Equal(0.05, CDbl(Auf(Function() e.Grid1.Rows(0).Cells(8).Value)), 3)
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub ControlMeasurementAcceptedReplacesTheSecondReading()
        ' Same kit and readings as above, but with the control measurement on, so a comparison
        ' window follows the second sample reading.
        Dim e As frmEnzyme = Enzyme(0, Kontrolle:=True)
        Dim Dialog As String = Nothing
        Try
            e.BeginInvoke(Sub() e.cmdOK.PerformClick())
            Lesen(e, 0, 5, "0.1")
            Lesen(e, 1, 5, "0.2")
            Uhr(e)
            Lesen(e, 0, 6, "0.15")
            Lesen(e, 1, 6, "0.8")
            ' The answer is handed over before the comparison window exists. It records the three
            ' labels, picks RadioButton2 to accept the control value, and confirms.
            Auf(Sub() Beantworte(Of frmEnzymeKontrolle)(Sub(d)
                                                            Dialog = d.Label3.Text & " / " & d.Label2.Text & " / " & d.lblDelta.Text
                                                            d.RadioButton2.Checked = True
                                                            d.cmdOK.PerformClick()
                                                        End Sub))
            ' the wait of the control measurement (2 min for this kit), then the sample again
            Uhr(e)
            ' The control reading is asked for only after the second wait, so the 0.85 cuvette is
            ' inserted only once this text shows.
            Warte(Function() e.lblMessung.Text.Contains("control measurement"))
            Probe("absorbance=0.85", "cell=10")
            Warte(Function() e.lblMessung.Text.Contains("remove"))
            Probe("cell=0")
            Warte(Function() e.cmdOK.Enabled)
            ' Second reading 0.8, control 0.85, and their difference 0.05 as shown in the dialog.
            Assert.Equal("0.8  Abs / 0.85  Abs / 0.05  Abs", Dialog)
            ' The accepted control value has replaced the sample's second reading in column 6.
            Assert.Equal(0.85, CDbl(Auf(Function() e.Grid1.Rows(1).Cells(6).Value)), 3)
            ' (0.85 - 0.2) - (0.15 - 0.1) = 0.60; 5.4408 / 10 x 0.60 / 0.63 = 0.51817, shown as
            ' 0.5182 g/l.
            Assert.Equal("0.5182 g/l", Zelle(e, 1, 10))
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub ManualDoubleDeterminationCalculatesEachReplicateAgainstItsBlank()
        ' Kit 1 (Ethanol) with double determination, so the blank and the sample each get an A and
        ' a B row.
        Dim e As frmEnzyme = Enzyme(1, Doppel:=True)
        Try
            ' One pair per grid row in order: blank A, blank B, sample A, sample B.
            Manuell(e, {0.1, 0.15}, {0.12, 0.16}, {0.2, 0.8}, {0.2, 0.7})
            Assert.Equal({"Blank value Ethanol A", "Blank value Ethanol B", "Sample no. 1 A", "Sample no. 1 B"},
                         Auf(Function() e.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString).ToArray))
            ' A: 0.6 - 0.05 = 0.55, B: 0.5 - 0.04 = 0.46; x 0.7256 / 10 / 0.63
            Assert.Equal("0.0633 g/l", Zelle(e, 2, 10))
            ' 0.46 x 0.07256 / 0.63 = 0.05298 rounds to 0.0530 and is shown without the trailing
            ' zero.
            Assert.Equal("0.053 g/l", Zelle(e, 3, 10))
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub FactorDialogChangesTheFactorAndRecalculates()
        Dim e As frmEnzyme = Enzyme(0)
        Dim Vorgabe As String = Nothing
        Try
            ' Two rows typed in, the blank then the sample, giving the same 0.475 g/l as the timed
            ' run.
            Manuell(e, {0.1, 0.15}, {0.2, 0.8})
            Assert.Equal("0.475 g/l", Zelle(e, 1, 10))
            ' The answer is registered before the double-click, because the double-click opens the
            ' input box and waits on it.
            Auf(Sub()
                    Beantworte(Of frmInputBox)(Sub(d)
                                                   Vorgabe = String.Join(" ", d.TextBox1.Text, d.TextBox2.Text, d.TextBox4.Text, d.Label6.Text)
                                                   d.TextBox1.Text = "3.12"
                                                   d.cmdOK.PerformClick()
                                               End Sub)
                    ' OnDoubleClick is protected on Control, so it is reached by reflection to
                    ' raise the label's double-click.
                    GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(e.lblF1, {EventArgs.Empty})
                End Sub)
            ' V, M and v of the kit; 3.12 x 180.16 / (1000 x 0.1) = 5.621
            Assert.Equal("3.02 180.16 0.1 Factor 1 :5.4408", Vorgabe)
            ' The new factor replaces the label text, and the grid is recalculated from it.
            Assert.Equal("5.621", Auf(Function() e.lblF1.Text))
            ' 0.5621 x 0.55 / 0.63 = 0.49073, shown as 0.4907 g/l.
            Assert.Equal("0.4907 g/l", Zelle(e, 1, 10))
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportWritesTheResultsWithEmptyCellsForMissingNumbers()
        Dim Datei As String = Path.Combine(Application.StartupPath, "exports", "enzyme_export.xls")
        ' A file left by an earlier run is removed, so the checks below only see what this export
        ' writes.
        If File.Exists(Datei) Then File.Delete(Datei)
        Dim e As frmEnzyme = Enzyme(0)
        Try
            Manuell(e, {0.1, 0.15}, {0.2, 0.8})
            ' The save dialog is answered with the full path; the export then writes that file.
            Speichern(e.cmdExcel, Datei)
            ' the blank row has no weight, volume or dilution: written empty, not an error
            Dim Inhalt As String = File.ReadAllText(Datei)
            Assert.Contains("Blank value D-Glucose", Inhalt)
            Assert.Contains("0.475 g/l", Inhalt)
            Assert.DoesNotContain("-999999", Inhalt)
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub CopyPutsTheProtocolOnTheClipboard()
        Dim e As frmEnzyme = Enzyme(0)
        Try
            Manuell(e, {0.1, 0.15}, {0.2, 0.8})
            ' The protocol goes to the clipboard; the clipboard is read through Auf like the
            ' controls.
            Auf(Sub() e.cmdCopy.PerformClick())
            Dim Text As String = Auf(Function() Clipboard.GetText())
            Assert.Contains("Test : D-Glucose", Text)
            Assert.Contains("Wavelength : 340 nm, Factor 1 : 5.4408", Text)
            Assert.Contains("0.475 g/l", Text)
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub BreweryColourGivesEbcInTheResultWindow()
        Dim f As frmUVIS = Verbunden()
        ' One menu item opens both the brewery window and the online result window, which are
        ' looked up separately.
        Auf(Sub() f.mnBier.PerformClick())
        Dim b As frmBier = Auf(Function() Application.OpenForms.OfType(Of frmBier).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        Try
            Auf(Sub()
                    ' No sample list and no cuvette detection, so only the zero and the sample are
                    ' asked for, by name.
                    b.chkUseList.Checked = False
                    b.chkKüvettenkennung.Checked = False
                    b.lstTest.SelectedIndex = 2
                    b.txtProbe.Text = "Pils"
                End Sub)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            ' Each step waits for its request text, inserts the cuvette, and removes it when
            ' asked.
            Kuevette(f, "zero", "0")
            Kuevette(f, "sample", "0.4")
            ' The online grid gets its row only once the result is calculated, so it is a safe
            ' point to read both windows.
            Warte(Function() o.Grid1.Rows.Count = 1)
            ' 0.400 x 25 = 10 EBC at 430 nm
            Assert.Equal("EBC : 10 (0.1)", Auf(Function() b.lblErgebnis.Text))
            ' Columns 0, 1, 6, 7 and 8 of the single result row joined with spaces.
            Assert.Equal("342 Colour 10 EBC Pils", Auf(Function() String.Join(" ", {0, 1, 6, 7, 8}.Select(Function(i) o.Grid1.Rows(0).Cells(i).Value.ToString))))
        Finally
            Auf(Sub()
                    b.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub BreweryStandardsSavedAreUsedAgainWithoutMeasuring()
        Dim f As frmUVIS = Verbunden()
        ' The cyclamate test: zero, four standards and the sample, in the order requested below.
        Dim b As frmBier = Bier(f)
        Try
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            ' The standards rise by 0.004 Abs per mg/L (0.2 / 50), which sets the slope used in
            ' the result.
            Kuevette(f, "50 mg/L", "0.2")
            Kuevette(f, "100 mg/L", "0.4")
            Kuevette(f, "200 mg/L", "0.8")
            Kuevette(f, "300 mg/L", "1.2")
            Kuevette(f, "sample", "0.3")
            ' Saving the calibration becomes possible only after the standards and the sample have
            ' been measured.
            Warte(Function() b.cmdSaveNewStandard.Enabled)
            ' 0.004 Abs per mg/L: 0.3 / 0.004 x 1.123 = 84 mg/L
            Assert.Equal("84 (0.8) mg/L", Auf(Function() b.lblErgebnis.Text))
            ' Writes brewery/cal.xml, checked after the window is closed.
            Auf(Sub() b.cmdSaveNewStandard.PerformClick())
        Finally
            Schliessen(b)
        End Try
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "brewery", "cal.xml")))

        ' A fresh brewery window, now with the saved standards on disk.
        b = Bier(f)
        Try
            ' chkSave has to be enabled now, and checking it skips the standards: only the zero
            ' and the sample follow.
            Assert.True(Auf(Function() b.chkSave.Enabled))
            Auf(Sub() b.chkSave.Checked = True)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Kuevette(f, "sample", "0.6")
            Warte(Function() b.lblErgebnis.Text <> String.Empty)
            ' 0.6 / 0.004 x 1.123 = 168.45, shown as 168 mg/L.
            Assert.Equal("168 (0.8) mg/L", Auf(Function() b.lblErgebnis.Text))
        Finally
            Schliessen(b)
        End Try
    End Sub

    <Fact>
    Public Sub BreweryThiobarbituricAcidIsSampleMinusBlank()
        Dim f As frmUVIS = Verbunden()
        Dim b As frmBier = Bier(f)
        Try
            Auf(Sub()
                    ' Test 10 with factor 1; it takes two readings after the zero, a blank and
                    ' then the sample.
                    b.lstTest.SelectedIndex = 10
                    b.txtFaktor.Text = "1"
                End Sub)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            ' The first sample request gets the blank at 0.2 and the second gets the sample at
            ' 0.6.
            Kuevette(f, "sample", "0.2")
            Kuevette(f, "sample", "0.6")
            Warte(Function() b.lblErgebnis.Text <> String.Empty)
            ' (0.6 - 0.2) x 10 = 4 TBZ
            Assert.Equal("4(0.1) TBZ", Auf(Function() b.lblErgebnis.Text))
        Finally
            Schliessen(b)
        End Try
    End Sub

    <Fact>
    Public Sub BreweryIronIsAbsorbanceOverTheSlope()
        Dim f As frmUVIS = Verbunden()
        Dim b As frmBier = Bier(f)
        Try
            Auf(Sub()
                    ' Test 13 with factor 1 and volume 10, measured in 40 mm cells.
                    b.lstTest.SelectedIndex = 13
                    b.txtFaktor.Text = "1"
                    b.txtVolumen.Text = "10"
                End Sub)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            ' The fourth argument puts every cuvette into the 40 mm holder (cell=40).
            Kuevette(f, "zero", "0", "40")
            ' The standards rise by 2.5 Abs per mg/L (0.1 / 0.04).
            Kuevette(f, "0.04 mg/L", "0.1", "40")
            Kuevette(f, "0.08 mg/L", "0.2", "40")
            Kuevette(f, "0.16 mg/L", "0.4", "40")
            Kuevette(f, "0.32 mg/L", "0.8", "40")
            Kuevette(f, "sample", "0.5", "40")
            Warte(Function() b.lblErgebnis.Text <> String.Empty)
            ' 2.5 Abs per mg/L: 0.5 / 2.5 / 10 = 0.02
            Assert.StartsWith("0.02 (", Auf(Function() b.lblErgebnis.Text))
        Finally
            Schliessen(b)
        End Try
    End Sub

    <Fact>
    Public Sub BreweryCopperKeepsTwoDecimals()
        Dim f As frmUVIS = Verbunden()
        Dim b As frmBier = Bier(f)
        Try
            ' Test 8, copper, with its default factor.
            Auf(Sub() b.lstTest.SelectedIndex = 8)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Kuevette(f, "sample", "0.05")
            Warte(Function() b.lblErgebnis.Text <> String.Empty)
            ' 0.05 x 8.8 = 0.44 mg/L
            Assert.Equal("0.44(0.026) mg/L", Auf(Function() b.lblErgebnis.Text))
        Finally
            Schliessen(b)
        End Try
    End Sub

    <Fact>
    Public Sub AnisidineValueByDgfFromThreeReadings()
        Dim f As frmUVIS = Verbunden()
        ' Anisidine also opens the online window alongside its own.
        Auf(Sub() f.mnAnisidinzahl.PerformClick())
        Dim a As frmAnisidin = Auf(Function() Application.OpenForms.OfType(Of frmAnisidin).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        Try
            Auf(Sub()
                    ' Without a sample list the name and the mass (1 g) come from the text boxes.
                    a.chkProbenliste.Checked = False
                    a.txtBezeichnung.Text = "Oil 1"
                    a.txtMasse.Text = "1"
                End Sub)
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            ' The DGF method asks in this order: zero, A1, A2, then A0.
            Kuevette(f, "zero", "0")
            Kuevette(f, "A1", "0.5")
            Kuevette(f, "A2", "0.1")
            Kuevette(f, "A0", "0.05")
            ' The grid gets three rows: A1, A2 and the result.
            Warte(Function() a.cmdOK.Enabled AndAlso o.Grid1.Rows.Count = 3)
            ' 100 x 0.01 x 25 / 1 x 1.2 x (0.5 - 0.1 - 0.05) = 10.5
            Assert.Equal(" = 10.5", Auf(Function() a.lblErgebnis.Text))
            ' Column 6 of each row: the A1 and A2 readings, then the value 10.5.
            Assert.Equal("0.5 0.1 10.5", Auf(Function() String.Join(" ", o.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(6).Value.ToString))))
        Finally
            Auf(Sub()
                    a.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnisidineSampleListByPhEurUsesTheBlankReading()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub()
                ' The batch list is filled on the UI thread before the menu item opens the window,
                ' so the window starts in sample-list mode.
                Dim Liste As DataTable = f.Batch_List.Tables(0)
                Liste.Rows.Clear()
                Dim r As DataRow = Liste.NewRow
                r(1) = "Oil 2"
                r(2) = 0
                r(4) = False
                Liste.Rows.Add(r)
                f.mnAnisidinzahl.PerformClick()
            End Sub)
        Dim a As frmAnisidin = Auf(Function() Application.OpenForms.OfType(Of frmAnisidin).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        Try
            ' A non-empty batch list switches the sample list on when the window opens.
            Assert.True(Auf(Function() a.chkProbenliste.Checked))
            ' Method 1 is Ph. Eur., which takes no A0 reading.
            Auf(Sub() a.lstMethode.SelectedIndex = 1)
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Kuevette(f, "A1", "0.5")
            Kuevette(f, "A2", "0.1")
            ' The list mode is switched off once its only sample is done, which marks the end of
            ' the run.
            Warte(Function() a.cmdOK.Enabled AndAlso Not a.chkProbenliste.Checked)
            ' Ph. Eur.: 1.2 x (A1 - A2) x 25 / 0.5 g = 24
            Assert.Equal(" = 24", Auf(Function() a.lblErgebnis.Text))
            ' The name shown is taken from the list row.
            Assert.Equal("Oil 2", Auf(Function() a.txtBezeichnung.Text))
            ' The measured sample has left the batch list.
            Assert.Equal(0, Auf(Function() f.Batch_List.Tables(0).Rows.Count))
        Finally
            Auf(Sub()
                    a.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnisidineListSampleInAWrongCuvetteGivesNoResult()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub()
                f.Batch_List.Tables(0).Rows.Clear()
                ' The whole list row is given as a value array in column order.
                f.Batch_List.Tables(0).Rows.Add(Nothing, "Oil 3", 0, "", False, 0, 0, "")
                f.mnAnisidinzahl.PerformClick()
            End Sub)
        Dim a As frmAnisidin = Auf(Function() Application.OpenForms.OfType(Of frmAnisidin).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        ' Meldungen's timer runs through this test and is stopped in Finally.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Try
            Auf(Sub()
                    a.lstMethode.SelectedIndex = 0
                    a.txtMasse.Text = "1"
                End Sub)
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            ' A1 in a 20 mm cuvette is refused: the sample ends there, nothing is calculated
            Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains("A1"))
            ' A 20 mm cell where the request expects another cell, so the reading is refused.
            Probe("absorbance=0.5", "cell=20")
            Warte(Function() a.cmdOK.Enabled AndAlso Not a.chkProbenliste.Checked)
            Assert.Equal("", Auf(Function() a.lblErgebnis.Text))
            Assert.Equal(0, Auf(Function() o.Grid1.Rows.Count))
            ' and the sample stays in the list to be measured again
            Assert.Equal({"Oil 3"}, Auf(Function() f.Batch_List.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(1).ToString).ToArray))
        Finally
            ' The holder is emptied, because the refused cuvette was never asked out.
            Probe("cell=0")
            Auf(Sub()
                    t.Stop()
                    f.Batch_List.Tables(0).Rows.Clear()
                    a.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnisidineManualSampleAfterADilutedListStandardIsNotScaled()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub()
                f.Batch_List.Tables(0).Rows.Clear()
                ' A list row marked True and holding 48 and 1, which the first result below is
                ' scaled by.
                f.Batch_List.Tables(0).Rows.Add(Nothing, "Oil 5", 1, "", True, 48, 1, "")
                f.mnAnisidinzahl.PerformClick()
            End Sub)
        Dim a As frmAnisidin = Auf(Function() Application.OpenForms.OfType(Of frmAnisidin).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        Try
            Auf(Sub() a.lstMethode.SelectedIndex = 1)
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Kuevette(f, "A1", "0.5")
            Kuevette(f, "A2", "0.1")
            Warte(Function() a.cmdOK.Enabled AndAlso Not a.chkProbenliste.Checked)
            ' one added part doubles the list standard: 2 x 24 = 48
            Assert.Equal(" = 48", Auf(Function() a.lblErgebnis.Text))
            ' the next sample, measured by hand, is neither diluted nor a standard
            Auf(Sub() a.txtBezeichnung.Text = "Oil 6")
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            ' The second sample is asked only for A1 and A2; the zero from the list run still
            ' holds.
            Kuevette(f, "A1", "0.5")
            Kuevette(f, "A2", "0.1")
            ' Two rows per sample, so four rows mean the manual sample has been recorded.
            Warte(Function() a.cmdOK.Enabled AndAlso o.Grid1.Rows.Count = 4)
            Assert.Equal(" = 24", Auf(Function() a.lblErgebnis.Text))
            Auf(Sub() a.cmdCopy.PerformClick())
            ' Only the clipboard lines that name Oil 6 are checked for the (S) mark.
            Assert.DoesNotContain("(S)", String.Concat(Auf(Function() Clipboard.GetText()).Split(CChar(vbLf)).Where(Function(z) z.Contains("Oil 6"))))
        Finally
            Auf(Sub()
                    a.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnisidineSafeModeSampleIsRepeatedAfterAZeroInAWrongCuvette()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub()
                f.Batch_List.Tables(0).Rows.Clear()
                ' Safe mode set on the shared main window is switched off again in Finally, so
                ' later tests run without it.
                f._Software.IsSave = True
                f.mnAnisidinzahl.PerformClick()
            End Sub)
        Dim a As frmAnisidin = Auf(Function() Application.OpenForms.OfType(Of frmAnisidin).First)
        Dim o As frmOnline = Auf(Function() Application.OpenForms.OfType(Of frmOnline).First)
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Try
            Auf(Sub()
                    a.lstMethode.SelectedIndex = 1
                    a.txtBezeichnung.Text = "Oil 4"
                End Sub)
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            ' a zero in a 20 mm cuvette is refused
            Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains("zero"))
            ' The zero request gets a 20 mm cell and is refused; the run ends with cmdOK enabled
            ' again.
            Probe("absorbance=0", "cell=20")
            Warte(Function() a.cmdOK.Enabled)
            Probe("cell=0")
            ' and the same sample may be measured again under its name
            a.BeginInvoke(Sub() a.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Kuevette(f, "A1", "0.5")
            Kuevette(f, "A2", "0.1")
            Warte(Function() a.cmdOK.Enabled AndAlso o.Grid1.Rows.Count = 2)
            Assert.Equal(" = 24", Auf(Function() a.lblErgebnis.Text))
            ' once measured, it is refused under that name, and the OK button stays usable
            Auf(Sub() a.cmdOK.PerformClick())
            Assert.True(Auf(Function() a.cmdOK.Enabled))
            ' Still two rows, so the refused repeat recorded nothing.
            Assert.Equal(2, Auf(Function() o.Grid1.Rows.Count))
        Finally
            Probe("cell=0")
            Auf(Sub()
                    t.Stop()
                    f._Software.IsSave = False
                    a.Close()
                    o.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub BioanalyticsProteinA280A260UsesTheShownFormula()
        Dim f As frmUVIS = Verbunden()
        ' A two-line spectrum, one wavelength;absorbance pair per line, placed in the device
        ' folder for spectrum=protein.txt to use.
        File.WriteAllLines(Path.Combine(Geraeteordner, "protein.txt"), {"260;1", "280;0.55"})
        Auf(Sub() f.mnBio.PerformClick())
        Dim b As frmBioanalytik = Auf(Function() Application.OpenForms.OfType(Of frmBioanalytik).First)
        ' Answers Yes to the prompt about an earlier bio method until it is stopped in Finally.
        Dim Ja As System.Windows.Forms.Timer = JaAntworten()
        Try
            Auf(Sub()
                    ' Entry 3 is the A280/A260 protein method.
                    b.lstProbe.SelectedIndex = 3
                    b.txtID.Text = "BSA"
                End Sub)
            b.BeginInvoke(Sub() b.cmdOK.PerformClick())
            Kuevette(f, "zero", "0")
            Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains("sample"))
            ' The sample cuvette carries the spectrum instead of a single absorbance, so 260 and
            ' 280 nm read differently.
            Probe("spectrum=protein.txt", "cell=10")
            Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains("remove"))
            Probe("cell=0")
            ' The formula label ends in mg/ml only once the result is in.
            Warte(Function() b.lblFormel.Text.EndsWith("mg/ml"))
            ' 1.55 x A(280) - 0.76 x A(260) = 1.55 x 0.55 - 0.76 x 1.00 = 0.09 mg/ml
            Assert.Contains("0.76 * A(260) = 0.09", Auf(Function() b.lblFormel.Text))
        Finally
            Auf(Sub()
                    Ja.Stop()
                    b.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub BioanalyticsWarnsOfTooHighAnAbsorbanceOnlyInItsOwnProtocol()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub() f.mnBio.PerformClick())
        Dim b As frmBioanalytik = Auf(Function() Application.OpenForms.OfType(Of frmBioanalytik).First)
        Dim Ja As System.Windows.Forms.Timer = JaAntworten()
        Dim Protokolle As New List(Of String)
        Try
            Auf(Sub()
                    b.txtID.Text = "DNA"
                    b.txtBezeichnung.Text = "S"
                End Sub)
            ' 3.4 lies above the warning limit 3.3 and below the out-of-range limit 3.5.
            For Each Wert As String In {"3.4", "0.5"}
                ' Each pass restarts the measurement and copies its own protocol, so the warning
                ' can be checked per run.
                b.BeginInvoke(Sub() b.cmdOK.PerformClick())
                Kuevette(f, "zero", "0")
                Kuevette(f, "sample", Wert)
                Warte(Function() b.lblFormel.Text.EndsWith("ml"))
                Auf(Sub() b.cmdCopy.PerformClick())
                Protokolle.Add(Auf(Function() Clipboard.GetText()))
            Next
            ' The warning is in the first protocol only; it does not carry over into the 0.5 run.
            Assert.Contains("Absorbance too high", Protokolle(0))
            Assert.DoesNotContain("Absorbance too high", Protokolle(1))
        Finally
            Auf(Sub()
                    Ja.Stop()
                    b.Close()
                End Sub)
        End Try
    End Sub

    ''' <summary>Answers Yes when the photometer still holds the bio method (299) of an earlier run (until Stop).</summary>
    Private Shared Function JaAntworten() As System.Windows.Forms.Timer
        Return Auf(Function()
                       ' Created inside Auf, so it ticks on the UI thread where it can click the
                       ' buttons.
                       Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
                       AddHandler t.Tick, Sub()
                                              ' The buttons are gathered into a list before
                                              ' clicking, because a click closes its window and
                                              ' changes Application.OpenForms.
                                              For Each k As Button In Application.OpenForms.Cast(Of Form).Where(Function(d) d.GetType.Name = "MessageBoxForm" AndAlso d.Visible).SelectMany(Function(d) d.Controls.OfType(Of Button)).ToList
                                                  If k.Text.Replace("&", "") = "Yes" Then k.PerformClick()
                                              Next
                                          End Sub
                       t.Start()
                       Return t
                   End Function)
    End Function

    ''' <summary>Connected main window, with an empty cell holder.</summary>
    Private Shared Function Verbunden() As frmUVIS
        Dim f As frmUVIS = Main()
        ' Empty holder first, so no cuvette from an earlier test is read on connecting.
        Probe("cell=0", "absorbance=0")
        ' An enabled disconnect button means a connection already exists, so connecting again is
        ' skipped.
        If Not Auf(Function() f.btnTrennen.Enabled) Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Return f
    End Function

    ''' <summary>The enzyme window from its menu item, the kit Test chosen for one sample, photometer cuvette detection on.</summary>
    Private Shared Function Enzyme(ByVal Test As Integer, Optional ByVal Kontrolle As Boolean = False, Optional ByVal Doppel As Boolean = False) As frmEnzyme
        Dim f As frmUVIS = Verbunden()
        ' The window is looked up after its menu item opens it, and each option is then set on the
        ' UI thread.
        Auf(Sub() f.mnEnzyme.PerformClick())
        Dim e As frmEnzyme = Auf(Function() Application.OpenForms.OfType(Of frmEnzyme).First)
        Auf(Sub()
                e.lstTest.SelectedIndex = Test
                ' Index 0 means one sample, so the grid has a blank row and a sample row.
                e.lstAnzahl.SelectedIndex = 0
                e.chkKennung.Checked = False
                e.chkUhr.Checked = False
                e.chkKontrolle.Checked = Kontrolle
                e.chkDoppel.Checked = Doppel
            End Sub)
        Return e
    End Function

    ''' <summary>Measure manually: the readings E1, E2 typed into the rows in turn, then Calculate.</summary>
    Private Shared Sub Manuell(ByVal e As frmEnzyme, ByVal ParamArray Zeilen()() As Double)
        Auf(Sub()
                e.chkManuell.Checked = True
                ' Row i of the grid takes pair i, first reading in column 5 and second in column
                ' 6.
                For i As Integer = 0 To Zeilen.Length - 1
                    e.Grid1.Rows(i).Cells(5).Value = Zeilen(i)(0)
                    e.Grid1.Rows(i).Cells(6).Value = Zeilen(i)(1)
                Next
                ' Calculation runs in the same UI call, right after the cells are filled.
                e.cmdRechnen.PerformClick()
            End Sub)
    End Sub

    ''' <summary>Waits for the request for the row's cuvette, puts it in with this absorbance, waits for its reading in the column, takes it out.</summary>
    Private Shared Sub Lesen(ByVal e As frmEnzyme, ByVal Zeile As Integer, ByVal Spalte As Integer, ByVal Wert As String)
        ' The request text names the row, from column 1, so the cuvette goes in only for the row
        ' asked for.
        Warte(Function() e.lblMessung.Text.Contains(e.Grid1.Rows(Zeile).Cells(1).Value.ToString))
        Probe("absorbance=" & Wert, "cell=10")
        ' A reading cell holds DBNull until its value arrives, and only then is the cuvette taken
        ' out.
        Warte(Function() e.Grid1.Rows(Zeile).Cells(Spalte).Value IsNot DBNull.Value)
        Probe("cell=0")
    End Sub

    ''' <summary>Starts the stop watch when it asks for it and stops it once it counts down.</summary>
    Private Shared Sub Uhr(ByVal e As frmEnzyme)
        ' The start button is enabled only once the stop watch is asked for.
        Warte(Function() e.cmdStartUhr.Enabled)
        Auf(Sub() e.cmdStartUhr.PerformClick())
        ' The countdown is cut short with Stop, so the test does not sit out the kit's full
        ' minutes.
        Warte(Function() e.lblMessung.Text.StartsWith("Next measurement"))
        Auf(Sub() e.cmdStopUhr.PerformClick())
        ' The run goes on only after the countdown text has gone.
        Warte(Function() Not e.lblMessung.Text.StartsWith("Next measurement"))
    End Sub

    ''' <summary>The brewery window with the cyclamate test (standards 50 to 300 mg/L at 314 nm).</summary>
    Private Shared Function Bier(ByVal f As frmUVIS) As frmBier
        Auf(Sub() f.mnBier.PerformClick())
        Dim b As frmBier = Auf(Function() Application.OpenForms.OfType(Of frmBier).First)
        Auf(Sub()
                b.chkUseList.Checked = False
                b.chkKüvettenkennung.Checked = False
                ' Entry 12 is the cyclamate test.
                b.lstTest.SelectedIndex = 12
                b.txtProbe.Text = "Cola"
            End Sub)
        Return b
    End Function

    ''' <summary>Waits for the request that contains Aufforderung, puts a cuvette of this absorbance in, takes it out when asked.</summary>
    Private Shared Sub Kuevette(ByVal f As frmUVIS, ByVal Aufforderung As String, ByVal Wert As String, Optional ByVal Zelle As String = "10")
        ' Both waits need the note window to be visible, so stale text in a hidden window cannot
        ' match.
        Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains(Aufforderung))
        Probe("absorbance=" & Wert, "cell=" & Zelle)
        ' Every request is followed by a request to remove the cuvette; the holder is emptied only
        ' then.
        Warte(Function() f._MNMessage.Visible AndAlso f._MNMessage.txtLabel.Text.Contains("remove"))
        Probe("cell=0")
    End Sub

    ''' <summary>Runs Schritt on the UI thread and answers every window of type name Fenster that it opens.</summary>
    Private Shared Sub Beantwortet(ByVal Fenster As String, ByVal Antwort As Action(Of Form), ByVal Schritt As Action)
        Auf(Sub()
                ' The timer is made inside the UI call, so its ticks can run while Schritt waits
                ' on a modal window.
                Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler t.Tick, Sub()
                                       For Each d As Form In Application.OpenForms.Cast(Of Form).ToList
                                           If d.GetType.Name = Fenster AndAlso d.Visible Then Antwort(d)
                                       Next
                                   End Sub
                t.Start()
                Try
                    Schritt()
                Finally
                    ' Stopped and disposed even when Schritt throws, so no answering timer
                    ' outlives the step.
                    t.Stop()
                    t.Dispose()
                End Try
            End Sub)
    End Sub

    ''' <summary>Exports with the button, answering the file dialog with the file name Name (full path).</summary>
    Private Shared Sub Speichern(ByVal Knopf As Button, ByVal Name As String)
        Beantwortet("DialogForm", Sub(d)
                                      ' In the save dialog the file name is the combo box with
                                      ' DropDownStyle.DropDown.
                                      d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
                                      d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                  End Sub, Sub() Knopf.PerformClick())
    End Sub

    ''' <summary>Closes the enzyme window, answering Yes to "not saved or printed, close anyway?".</summary>
    Private Shared Sub Schliessen(ByVal e As frmEnzyme)
        ' Close raises the unsaved-result question, which is answered Yes so the window really
        ' closes.
        Beantwortet("MessageBoxForm", Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(),
                    Sub() e.Close())
    End Sub

    ''' <summary>Closes the brewery window and its result window.</summary>
    Private Shared Sub Schliessen(ByVal b As frmBier)
        Auf(Sub()
                b.Close()
                ' Copied to a list first, because each Close removes a form from
                ' Application.OpenForms.
                For Each o As frmOnline In Application.OpenForms.OfType(Of frmOnline).ToList
                    o.Close()
                Next
            End Sub)
    End Sub

    Private Shared Function Zelle(ByVal e As frmEnzyme, ByVal Zeile As Integer, ByVal Spalte As Integer) As String
        ' Value.ToString fails on a Nothing cell; a result cell that was never written shows up as
        ' an exception.
        Return Auf(Function() e.Grid1.Rows(Zeile).Cells(Spalte).Value.ToString)
    End Function

    Private Shared Sub Warte(ByVal Bedingung As Func(Of Boolean))
        ' 300 tries at 100 ms give about 30 seconds per condition.
        For i As Integer = 1 To 300
            If Auf(Bedingung) Then Return
            Thread.Sleep(100)
        Next
        ' The timeout names the note window text and each enzyme window's status, so it shows
        ' where the run stopped.
        Throw New TimeoutException("note: " & Auf(Function() Main()._MNMessage.txtLabel.Text) & ", enzyme: " &
            Auf(Function() String.Join(" | ", Application.OpenForms.OfType(Of frmEnzyme).Select(Function(x) x.lblMessung.Text))))
    End Sub

    <Fact>
    Public Sub RecalculationAfterTheDilutionKeepsTheStatusOfEverySample()
        Dim e As frmEnzyme = Enzyme(0)
        Try
            ' Index 1 gives two samples, so three rows are typed below.
            Auf(Sub() e.lstAnzahl.SelectedIndex = 1)
            ' Sample 2: 0.6 - 0.2 = 0.4, less the blank's 0.05 = 0.35.
            Manuell(e, {0.1, 0.15}, {0.2, 0.8}, {0.2, 0.6})
            ' typing the dilution calculates again; sample 2 (0.4 - 0.05 = 0.35) stays OK
            Auf(Sub() e.txtVerdünnung.Text = "1")
            Auf(Sub() e.cmdCopy.PerformClick())
            ' Split on both CR and LF, so the empty pieces between them are kept but skipped by
            ' the StartsWith match.
            Dim Zeile As String = Auf(Function() Clipboard.GetText()).Split({vbCr, vbLf}, StringSplitOptions.None).First(Function(z) z.StartsWith("Sample no. 2"))
            Assert.Contains(vbTab & "OK" & vbTab, Zeile)
        Finally
            Schliessen(e)
        End Try
    End Sub

    <Fact>
    Public Sub SampleCountGoesBackWhenTheUnsavedResultIsKept()
        Dim e As frmEnzyme = Enzyme(0)
        Try
            Manuell(e, {0.1, 0.15}, {0.2, 0.8})
            ' "not saved or printed" answered No: the count goes back and the result stays
            Beantwortet("MessageBoxForm", Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick(),
                        Sub() e.lstAnzahl.SelectedIndex = 1)
            ' Answering No puts the count back to one sample.
            Assert.Equal(0, Auf(Function() e.lstAnzahl.SelectedIndex))
            ' The earlier result is still in the grid after the refused change.
            Assert.Equal("0.475 g/l", Zelle(e, 1, 10))
        Finally
            Schliessen(e)
        End Try
    End Sub

End Class
