' Colour measurement (Measure > Farbmessung, frmFarbe, result window mode 5), its tools and the
' colour settings (Settings > Farb-Einstellungen, frmRGB).
<Collection("Programm")>
Public Class ColourTests

    ''' <summary>
    ''' Opens the colour window from its menu item, connected to the photometer and with an empty
    ''' cell holder; Texte collects the message boxes until Schliessen.
    ''' </summary>
    Private Shared Function Oeffnen(ByVal f As frmUVIS, ByVal Texte As List(Of String), ByRef Boxen As System.Windows.Forms.Timer) As frmFarbe
        ' The holder starts empty with zero absorbance, so whatever the previous test left in it
        ' cannot be read as a blank or a sample when the window starts its first measurement.
        Probe("cell=0", "absorbance=0")
        ' Connecting is done only when the main window has no serial number yet. Tests running
        ' later in the same program find it already connected and skip the menu click.
        If String.IsNullOrEmpty(f._Geraet.Seriennummer) Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        ' The message-box timer is started before the menu click, so boxes that appear while the
        ' window opens are already collected into Texte. The caller gets the timer back through
        ' Boxen and hands it to Schliessen to stop it.
        Boxen = Auf(Function() Meldungen(Texte))
        Auf(Sub() f.mnFarbe.PerformClick())
        ' The window is taken from the main form's field rather than searched for in
        ' Application.OpenForms, so the test works on the instance the menu click created.
        Return f._Farben_Fenster
    End Function

    ''' <summary>
    ''' Measures a sample as the user does: OK, the blank in when asked, out, the sample in, out
    ''' (a UI timer reads the message window and sets the stand-in's cell holder).
    ''' </summary>
    Private Shared Leerzelle As String = "cell=10"

    ''' <summary>
    ''' Probenwerte are the settings given to Probe once the sample prompt appears. The blank always
    ''' uses the shared Leerzelle and zero absorbance, and removal always empties the holder.
    ''' </summary>
    Private Shared Sub Messen(ByVal f As frmUVIS, ByVal Farbe As frmFarbe, ByVal Name As String, ByVal ParamArray Probenwerte() As String)
        ' This holds the text of the last prompt handled. A tick that sees the same text again
        ' does nothing, so a prompt that is still shown is not answered twice within its 200 ms
        ' ticks.
        Dim Zuletzt As String = String.Empty
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        ' A Windows Forms timer ticks through the message loop of the thread that created it. The
        ' prompts shown while the OK click is still running are therefore answered from within
        ' that click, not after it returns.
        AddHandler t.Tick, Sub()
                               If Not f._MNMessage.Visible OrElse f._MNMessage.txtLabel.Text = Zuletzt Then Return
                               Zuletzt = f._MNMessage.txtLabel.Text
                               ' Prompts are recognised by the start of their text in the current
                               ' language, read through GetLangVal. A prompt that matches none of
                               ' the three is left alone until its text changes.
                               If Zuletzt.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")) Then
                                   ' The blank is read in the cell named by Leerzelle. Tests that
                                   ' measure in 2 mm or 40 mm cells change that field for one
                                   ' measurement and restore "cell=10" in a Finally block, because
                                   ' every later test shares it.
                                   Probe(Leerzelle, "absorbance=0")
                               ElseIf Zuletzt.StartsWith(f._lang.GetLangVal("General", "ProbeEntfernen")) Then
                                   Probe("cell=0")
                               ElseIf Zuletzt.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")) Then
                                   Probe(Probenwerte)
                               End If
                           End Sub
        ' Starting the timer, filling the name and clicking OK all happen in one call. The timer
        ' is stopped only after PerformClick returns, that is, after the whole blank, removal and
        ' sample sequence has run.
        Auf(Sub()
                t.Start()
                Farbe.txtProbe.Text = Name
                Farbe.cmdOK.PerformClick()
                t.Stop()
            End Sub)
    End Sub

    ''' <summary>Closes the colour window and its result window (answering their questions).</summary>
    Private Shared Sub Schliessen(ByVal Farbe As frmFarbe, ByVal Boxen As System.Windows.Forms.Timer)
        ' Closing the colour window first and the result windows second matches the summary's "and
        ' its result window". Any questions they raise are answered by the Boxen timer, which is
        ' still running at this point.
        Auf(Sub()
                Farbe.Close()
                ' The open forms are copied to a list first, because closing a form removes it
                ' from Application.OpenForms while the loop is still walking it.
                For Each o As Form In Application.OpenForms.Cast(Of Form).ToList
                    If TypeOf o Is frmOnline Then o.Close()
                Next
            End Sub)
        ' The timer is stopped in a separate call, after the close call has returned, so it is
        ' still answering boxes raised during closing.
        Auf(Sub() Boxen.Stop())
    End Sub

    ''' <summary>
    ''' The first result window's grid comes back as text: rows joined by line feeds, cells joined
    ''' by ";". A null cell becomes an empty string through Convert.ToString. For example, cells
    ''' "L*a*b*" and "[100.00/0.00/0.00]" appear as "L*a*b*;[100.00/0.00/0.00]". First throws if no
    ''' result window is open.
    ''' </summary>
    Private Shared Function Zeilen() As String
        Return Auf(Function() String.Join(vbLf, Application.OpenForms.OfType(Of frmOnline).First.Grid1.Rows.Cast(Of DataGridViewRow).Select(
                   Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value))))))
    End Function

    ''' <summary>The values of a result label ("L* = 86.04, a* = -1.0, b* = 66.0" or "L*10= 86.04 ; ..." gives 86.04, -1, 66).</summary>
    Private Shared Function Zahlen(ByVal Text As String) As Double()
        ' Only numbers that follow an "=" are taken, with optional spaces in between. In "L*10=
        ' 86.04" the 10 is therefore skipped, and a minus sign is kept. Parsing uses the invariant
        ' culture, so "-1.0" gives -1 on any system locale. A text with no "=" gives an empty
        ' array.
        Return System.Text.RegularExpressions.Regex.Matches(Text, "=\s*(-?\d+(\.\d+)?)").Cast(Of System.Text.RegularExpressions.Match).Select(
            Function(m) Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)).ToArray
    End Function

    ''' <summary>
    ''' The written spectrum has absorbance 1 at 450 nm and 0 at 550 nm, so it absorbs blue and
    ''' measures yellow. The tristimulus test reproduces it as 1 up to 450 nm, 0 from 550 nm and
    ''' linear in between.
    ''' </summary>
    Private Shared Sub Gelb(ByVal f As frmUVIS, ByVal Farbe As frmFarbe, ByVal Name As String)
        ' The file is overwritten each time, so every test that calls Gelb measures the same
        ' spectrum, whatever an earlier run left in the folder.
        File.WriteAllText(Path.Combine(Geraeteordner, "gelb.txt"), "450;1" & vbLf & "550;0" & vbLf)
        Messen(f, Farbe, Name, "cell=10", "spectrum=gelb.txt")
    End Sub

    <Fact>
    Public Sub MeasuringAClearSampleGivesWhiteAndARowInTheResultWindow()
        ' Every test in this class works on the one main window that Main returns. Settings
        ' changed here are restored by the tests themselves.
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Wasser", "cell=10", "absorbance=0")
        ' Zero absorbance against a zero-absorbance blank gives full transmission, so L* must be
        ' 100 and a* and b* 0, each to two decimals.
        Assert.Equal(100, Farbe.LStern(0)(0), 2)
        Assert.Equal(0, Farbe.aStern(0)(0), 2)
        Assert.Equal(0, Farbe.bStern(0)(0), 2)
        ' White (RGB 255/255/255) has no HSL saturation.
        Assert.Equal(0.0, Farbe.HSL(1)(0))
        ' X and Z from the shipped CIE tables (D65, 2 degrees) are the white point the program names for them.
        Dim Weiss() As Double = Auf(Function() Farbe.Get_XYZnull(1))
        ' Both values must lie within 0.05 of the white point that Get_XYZnull(1) returns. A
        ' perfectly clear sample must land on that white.
        Assert.InRange(Farbe.FF(0)(0)(0), Weiss(0) - 0.05, Weiss(0) + 0.05)
        Assert.InRange(Farbe.FF(2)(0)(0), Weiss(2) - 0.05, Weiss(2) + 0.05)
        ' The label shows L* with two decimals and a* and b* with one, as in "L*= 100.00; a*= 0.0;
        ' b*= 0.0".
        Assert.Contains("L*= 100.00; a*= 0.0; b*= 0.0", Auf(Function() Farbe.lblErgebnis1.Text))
        Assert.Contains("Wasser", Zeilen())
        ' The row pairs the scale name with the bracketed values, and the regular expression
        ' allows any number of trailing zeros after each value.
        Assert.Matches("L\*a\*b\*;\[100\.0+/0\.0+/0\.0+\]", Zeilen())
        ' The brewery menu stays disabled for as long as the colour window is open.
        Assert.False(Auf(Function() f.mnBier.Enabled))
        Schliessen(Farbe, Boxen)
        ' Closing gives the brewery menu back (Cleanup on Dispose).
        Assert.True(Auf(Function() f.mnBier.Enabled))
    End Sub

    <Fact>
    Public Sub TristimulusValuesOfAYellowSampleFollowItsSpectrum()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Gelb(f, Farbe, "Gelb")
        ' By hand with the tables the window read (D65, 2 degrees, one row per nm from 360):
        ' X = 100 * Sum(x S T) / Sum(y S); T of neighbouring nm averaged (the half step) and times the
        ' lamp compensation, at most 1.
        Dim S() As Double = Auf(Function() CType(Farbe.Get_Light(1).Clone, Double()))
        ' Get_XYZ is read with k = 0, 1 and 2, giving three colour-matching rows. Each is cloned
        ' for the same reason as the light table.
        Dim Quer()() As Double = Auf(Function() {0, 1, 2}.Select(Function(k) CType(Farbe.Get_XYZ(k, True, False).Clone, Double())).ToArray)
        Dim Sx, Sy, Sz, Sw As Double
        For i As Integer = 0 To S.Length - 1
            ' Each table row i stands for 360 + i nm, and the transmission is taken half a
            ' nanometre further on. For i = 140 that is w = 500.5, and A = (550 - 500.5) / 100 =
            ' 0.495.
            Dim w As Double = 360 + i + 0.5
            Dim A As Double = If(w <= 450, 1, If(w >= 550, 0, (550 - w) / 100))
            ' For i = 140, T = 10^-0.495 × 1.00376 ≈ 0.321. At i = 0, T = 0.1 × 1.00399 ≈ 0.1004.
            ' At i = 250 the product is 1.00357, so the cap holds T at 1.
            Dim T As Double = Math.Min(1, 10 ^ -A * (1.0039893926 - 0.0000016626 * i))
            ' Sw sums y times the light with no sample in the path, so 100 × Sy / Sw is 100 for a
            ' fully clear sample.
            Sx += Quer(0)(i) * S(i) * T : Sy += Quer(1)(i) * S(i) * T : Sz += Quer(2)(i) * S(i) * T : Sw += Quer(1)(i) * S(i)
        Next
        ' The three values are compared to one decimal place, so rounding in the window's own sums
        ' has to stay below about 0.05.
        Assert.Equal(100 * Sx / Sw, Farbe.FF(0)(0)(0), 1)
        Assert.Equal(100 * Sy / Sw, Farbe.FF(1)(0)(0), 1)
        Assert.Equal(100 * Sz / Sw, Farbe.FF(2)(0)(0), 1)
        ' Strong blue absorption must push b* well into the yellow side, above 50.
        Assert.True(Farbe.bStern(0)(0) > 50)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub ASavedReferenceIsListedWhenTheWindowOpensAgain()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Referenz", "cell=10", "absorbance=0.2")
        ' The tick count makes the reference name unique. Saved references are still listed when
        ' the window is opened again, so a fixed name could match a reference left by an earlier
        ' run.
        Dim Name As String = "Ref " & DateTime.Now.Ticks.ToString
        Auf(Sub()
                Farbe.txtRefName.Text = Name
                Farbe.cmdSaveRef.PerformClick()
            End Sub)
        ' The name gets the cuvette's "ack=" appended.
        Assert.Contains(Name & " ack=1.0", Auf(Function() Farbe.lstRef.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList))
        Schliessen(Farbe, Boxen)
        ' The window is opened afresh through the menu. The name must then be listed again, so the
        ' reference has outlived the closed window.
        Farbe = Oeffnen(f, Texte, Boxen)
        Assert.Contains(Name & " ack=1.0", Auf(Function() Farbe.lstRef.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList))
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheChromaticityDiagramAndTheSpectrumOpenFromTheColourWindow()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Probe", "cell=10", "absorbance=0.3")
        ' Only the part of the error log written after this point is searched, so errors from
        ' earlier tests cannot fail this one.
        Dim Vorher As Integer = Fehlerlog.Length
        Auf(Sub()
                Farbe.cmdNormfarbtafel.PerformClick()
                Dim Tafel As frmNormfarbtafel = Application.OpenForms.OfType(Of frmNormfarbtafel).First
                Tafel.rdbCIE1976.Checked = True
                ' Refresh repaints the diagram at once, so the sample's point is drawn inside this
                ' call, before the error log is read.
                Tafel.Refresh()
                Farbe.cmdSpektrum.PerformClick()
            End Sub)
        ' Single also checks that only one diagram and one spectrum window are open.
        Assert.True(Auf(Function() Application.OpenForms.OfType(Of frmNormfarbtafel).Single.Visible))
        Assert.True(Auf(Function() Application.OpenForms.OfType(Of frmFarbspektrum).Single.Visible))
        ' The sample's point is placed without an error (CorrectPoint).
        Assert.DoesNotContain("frmNormfarbtafel", Fehlerlog.Substring(Vorher))
        Schliessen(Farbe, Boxen)
        ' Schliessen closes only the colour window and result windows. This check shows that
        ' closing the colour window also takes the diagram and spectrum windows with it.
        Assert.Empty(Auf(Function() Application.OpenForms.Cast(Of Form).Where(Function(o) TypeOf o Is frmNormfarbtafel Or TypeOf o Is frmFarbspektrum).ToList))
    End Sub

    <Fact>
    Public Sub AnotherIlluminantAfterTheMeasurementShowsTheConvertedValues()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' On the CIE L*a*b* scale, then on CIE L*u*v*.
        For Each Skala As Integer In {0, 1}
            Auf(Sub() Farbe.lstFarbmessung.SelectedIndex = Skala)
            ' Each scale is measured anew, so Gemessen holds values that were taken under D65.
            Gelb(f, Farbe, "Gelb D65")
            Dim Gemessen() As Double = Zahlen(Auf(Function() Farbe.lblErgebnis1.Text))
            ' Changing the illuminant selection converts the last measurement at once, so the
            ' label can be read right after the index is set, with no new measurement.
            Dim UnterA() As Double = Zahlen(Auf(Function()
                                                    Farbe.lstLicht.SelectedIndex = 0
                                                    Return Farbe.lblErgebnis1.Text
                                                End Function))
            Dim UnterD65() As Double = Zahlen(Auf(Function()
                                                      Farbe.lstLicht.SelectedIndex = 1
                                                      Return Farbe.lblErgebnis1.Text
                                                  End Function))
            ' Adapted to A the lightness stays within a few units (and on L*a*b* the yellow turns redder); back to D65 gives the measured values.
            Assert.InRange(UnterA(0), Gemessen(0) - 3, Gemessen(0) + 3)
            ' The redder shift is checked only on L*a*b*. The failure message lists the values
            ' read under A.
            If Skala = 0 Then Assert.True(UnterA(1) > Gemessen(1) + 1, String.Join(" ", UnterA))
            For i As Integer = 0 To 2
                ' Returning to D65 must give back each measured value within 0.5, so the
                ' conversion does not drift when it is undone.
                Assert.InRange(UnterD65(i), Gemessen(i) - 0.5, Gemessen(i) + 0.5)
            Next
        Next
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub AGreySampleMeasuredUnderD55StaysGreyUnderA()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Auf(Sub()
                Farbe.lstFarbmessung.SelectedIndex = 0
                ' Index 4 selects D55 before measuring, so the measurement itself is taken under
                ' D55 and the later switch to index 0 adapts it from that white.
                Farbe.lstLicht.SelectedIndex = 4
            End Sub)
        Messen(f, Farbe, "Grau D55", "cell=10", "absorbance=0.3")
        ' Adapting the D55 white to the A white keeps a flat spectrum neutral (From_D55_To_A).
        Dim UnterA() As Double = Zahlen(Auf(Function()
                                                Farbe.lstLicht.SelectedIndex = 0
                                                Return Farbe.lblErgebnis1.Text
                                            End Function))
        ' Both values after L must stay within ±1 of zero, that is, neutral after adaptation.
        Assert.InRange(UnterA(1), -1, 1)
        Assert.InRange(UnterA(2), -1, 1)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub AnAstmValueOnAStandardStepGetsItsGrade()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' Index 10 is the scale whose label starts "ASTM Color ISO 2049".
        Auf(Sub() Farbe.lstFarbmessung.SelectedIndex = 10)
        ' 10 mm at 0.0885 is 32.5 mm at 0.288 in X, Y and Z: 0.25 + 0.8695 * 3 * 0.288 gives 1.0.
        Messen(f, Farbe, "ASTM 1", "cell=10", "absorbance=0.0885")
        ' The label is checked from its start up to the grade, so any text the window adds after
        ' "L 1 (1)" does not matter.
        Assert.StartsWith("ASTM Color ISO 2049, 32.5 mm : L 1 (1)", Auf(Function() Farbe.lblErgebnis1.Text))
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheTwoMillimetreCellKeepsItsReadingAndGivesTheTenMillimetreValues()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' The blank must be read in the same 2 mm cell as the sample. The Finally block restores
        ' "cell=10" for later tests even if the measurement fails.
        Leerzelle = "cell=2"
        Try
            Messen(f, Farbe, "Grau 2 mm", "cell=2", "absorbance=0.02")
        Finally
            Leerzelle = "cell=10"
        End Try
        ' Y is 100 * 10^-A (about 95.5 at 2 mm, 79.4 for the same sample at 10 mm).
        Assert.InRange(Farbe.FF(1)(0)(5), 94.5, 96.5)
        Assert.InRange(Farbe.FF(1)(0)(0), 78.4, 80.4)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub HessIvesReadsTheAbsorbancesAtItsOwnWavelengths()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' Index 15 is the Hess-Ives scale, so the first number after "=" in the label is the HI
        ' value.
        Auf(Sub() Farbe.lstFarbmessung.SelectedIndex = 15)
        ' The ramp runs from 0.5 at 400 nm down to 0 at 700 nm, so each wavelength the formula
        ' uses reads a different absorbance.
        File.WriteAllText(Path.Combine(Geraeteordner, "rampe.txt"), "400;0.5" & vbLf & "700;0" & vbLf)
        Messen(f, Farbe, "Hess-Ives", "cell=10", "spectrum=rampe.txt")
        ' HI = 6 (43.45 E620 + 162.38 E540 + 22.89 (E450 + E460) / 2) / 10 mm, E at nm + 0.5 less the lamp compensation.
        Dim E As Func(Of Integer, Double) = Function(nm) 0.5 * (700 - nm - 0.5) / 300 - Math.Log10(1.0039893926 - 0.0000016626 * (nm - 360))
        ' With E(620) ≈ 0.1310, E(540) ≈ 0.2642, E(450) ≈ 0.4142 and E(460) ≈ 0.3975, HI ≈ 6 ×
        ' 57.89 / 10 ≈ 34.7.
        Dim HI As Double = 6 * (43.45 * E(620) + 162.38 * E(540) + 22.89 * (E(450) + E(460)) / 2) / 10
        ' Precision 0 rounds both values to whole numbers, so about 34.7 from either side must
        ' round to 35.
        Assert.Equal(HI, Zahlen(Auf(Function() Farbe.lblErgebnis1.Text))(0), 0)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub APickedFavouriteRestoresItsSettings()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Name As String = "Fav " & DateTime.Now.Ticks.ToString
        ' The name, then the path length if the window asks for it.
        Dim Antworten As New Queue(Of String)({Name, "10"})
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Every visible input box is answered on each tick. The list is
                               ' copied first, because clicking its button can close it and change
                               ' OpenForms.
                               For Each d As frmTopInputBox In Application.OpenForms.OfType(Of frmTopInputBox).Where(Function(o) o.Visible).ToList
                                   d.TextBox1.Text = If(Antworten.Count > 0, Antworten.Dequeue, "10")
                                   d.cmdAusführen.PerformClick()
                               Next
                           End Sub
        Auf(Sub()
                Farbe.lstLicht.SelectedIndex = 3
                Farbe.rbt10Grad.Checked = True
                ' The index the new favourite gets is taken from the count before adding, so it is
                ' the last entry.
                Dim Vorher As Integer = Farbe.lstFavoriten.Items.Count
                t.Start()
                Farbe.cmdAddToList.PerformClick()
                t.Stop()
                Assert.Equal(Vorher + 1, Farbe.lstFavoriten.Items.Count)
                ' The illuminant and observer are changed away from the saved ones before the
                ' favourite is picked. Only a real restore can then bring back D50 and 10 degrees.
                Farbe.lstLicht.SelectedIndex = 1
                Farbe.rbt2Grad.Checked = True
                Farbe.lstFavoriten.SelectedIndex = Vorher
            End Sub)
        Assert.Equal("D50", Auf(Function() Farbe.lstLicht.Text))
        Assert.True(Auf(Function() Farbe.rbt10Grad.Checked))
        ' Picking a favourite must not log an error that names lst_integration.
        Assert.DoesNotContain("lst_integration", Fehlerlog())
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheExcelExportHoldsOneRowPerMeasurement()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Export eins", "cell=10", "absorbance=0.1")
        Messen(f, Farbe, "Export zwei", "cell=10", "absorbance=0.2")
        ' The export path sits under the program folder, and the dialog is given it as typed text.
        Dim Datei As String = Path.Combine(Application.StartupPath, "exports", "colour_export_test.xls")
        ' An export left by an earlier run is deleted first. ReadAllText then reads this run's
        ' file, or throws if none was written.
        If File.Exists(Datei) Then File.Delete(Datei)
        Auf(Sub()
                ' The answer is registered before cmdExcel is clicked, because the save dialog
                ' appears while the click is still running. The file box is the editable drop-down
                ' combo box and the button is found by its "Save" text.
                Beantworte(Of Form)(Sub(d)
                                        d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Datei
                                        d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                    End Sub, "DialogForm")
                Farbe.cmdExcel.PerformClick()
            End Sub)
        Dim Inhalt As String = File.ReadAllText(Datei)
        Assert.Contains("Export eins", Inhalt)
        Assert.Contains("Export zwei", Inhalt)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub HazenIodineAndPhEurScalesWorkWithTheirDataFiles()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' The index is read back at once, so a list with fewer entries fails here instead of at
        ' the label check.
        Auf(Sub() Farbe.lstFarbmessung.SelectedIndex = 5)
        Assert.Equal(5, Auf(Function() Farbe.lstFarbmessung.SelectedIndex))
        ' This pale spectrum falls from 0.1 at 380 nm to 0 at 500 nm, weak enough for the Pt-Co
        ' scale to print a value.
        File.WriteAllText(Path.Combine(Geraeteordner, "hell.txt"), "380;0.1" & vbLf & "450;0.03" & vbLf & "500;0" & vbLf)
        Messen(f, Farbe, "Hazen", "cell=10", "spectrum=hell.txt")
        Assert.StartsWith("Pt-Co = ", Auf(Function() Farbe.lblErgebnis1.Text))
        ' The iodine number comes from the same measurement.
        Auf(Sub() Farbe.lstFarbmessung.SelectedIndex = 8)
        Assert.Matches("^I2 DIN 6162-A = \d+ mg/100ml$", Auf(Function() Farbe.lblErgebnis1.Text))
        ' Ph. Eur. asks for the reference series on the next measurement (frmSelectColor).
        Auf(Sub()
                Farbe.lstFarbmessung.SelectedIndex = 16
                ' chkNeu1 makes the next measurement ask for the reference series. The answer is
                ' registered first, so yellow is chosen and OK is clicked as soon as
                ' frmSelectColor shows.
                Farbe.chkNeu1.Checked = True
                Beantworte(Of frmSelectColor)(Sub(d)
                                                  d.rbtGelb.Checked = True
                                                  d.cmdOK.PerformClick()
                                              End Sub)
            End Sub)
        Messen(f, Farbe, "Ph. Eur.", "cell=10", "spectrum=hell.txt")
        Assert.Equal(16, Auf(Function() Farbe.lstFarbmessung.SelectedIndex))
        ' After yellow is chosen in frmSelectColor, the stored PhEurColor setting must read 5.
        Assert.Equal(5, f._Color_Settings.PhEurColor)
        Assert.Matches("^Ph\.Eur\. = .*yellow", Auf(Function() Farbe.lblErgebnis1.Text))
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheRgbReportNamesTheMunsellColourFromTheShippedTables()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Auf(Sub() Farbe.chkRGB.Checked = True)
        Gelb(f, Farbe, "Gelb RGB")
        ' The report must name a Munsell colour of the form hue, value and chroma, as in "5Y8/10".
        Assert.Matches("Munsell colour \d+(\.\d)?[A-Z]+\d/\d+", Auf(Function() Farbe.txtReport.Text))
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheColourSettingsKeepTheChosenColourMode()
        Dim f As frmUVIS = Main()
        ' The colour mode belongs to the main window's settings and is shared with other tests, so
        ' it is saved here and written back at the end.
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        Dim Texte As New List(Of String)
        Dim Boxen As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Auf(Sub()
                Beantworte(Of frmRGB)(Sub(d)
                                          ' The next mode wraps round to the first after the last,
                                          ' so the test works from any starting mode. The
                                          ' assertion below counts on three modes.
                                          d.lstFarbmodus.SelectedIndex = (Alt + 1) Mod d.lstFarbmodus.Items.Count
                                          d.cmdOK.PerformClick()
                                      End Sub)
                f.mnRGB2.PerformClick()
            End Sub)
        Auf(Sub() Boxen.Stop())
        Assert.Equal((Alt + 1) Mod 3, f._Color_Settings.Farbmodus)
        ' The old mode is written straight into the settings field, not through the dialog.
        f._Color_Settings.Farbmodus = Alt
    End Sub

    ''' <summary>The value of the last match of Muster (its first group) in a report text.</summary>
    Private Shared Function Letzter(ByVal Text As String, ByVal Muster As String) As Double
        ' The report builds up over measurements, so each pattern may match once per sample. Only
        ' the last match belongs to the newest one.
        Dim Treffer = System.Text.RegularExpressions.Regex.Matches(Text, Muster)
        ' A missing pattern fails with the pattern and the whole report in the message, instead of
        ' an index error below.
        Assert.True(Treffer.Count > 0, Muster & " not in: " & Text)
        Return Double.Parse(Treffer(Treffer.Count - 1).Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Saves the last measurement as a reference (a new name) and picks it in the reference list.</summary>
    Private Shared Sub Referenz(ByVal Farbe As frmFarbe, ByVal Name As String)
        ' The tick count keeps this reference apart from those saved by earlier runs, which the
        ' reference list still shows.
        Name &= " " & DateTime.Now.Ticks.ToString
        Auf(Sub()
                Farbe.txtRefName.Text = Name
                Farbe.cmdSaveRef.PerformClick()
            End Sub)
        ' Saving selects it already; the user picks it as any other entry of the list.
        Auf(Sub()
                ' Clearing the selection first makes the next assignment an actual change of
                ' selection, so the window reacts to the pick. Setting an already selected item
                ' would not change it.
                Farbe.lstRef.SelectedIndex = -1
                ' The saved entry carries an appended suffix, so it is found by its name followed
                ' by a space, not by equality.
                Farbe.lstRef.SelectedItem = Farbe.lstRef.Items.Cast(Of Object).First(Function(o) o.ToString.StartsWith(Name & " "))
            End Sub)
    End Sub

    ''' <summary>Sets the scale, no reference and no comparison (the window stays open between tests); gives the scale it had.</summary>
    Private Shared Function Skala(ByVal Farbe As frmFarbe, ByVal Index As Integer, Optional ByVal Delta As Boolean = False) As Integer
        Return Auf(Function()
                       ' The previous scale is returned so that a Finally block can put it back.
                       ' The colour window keeps its scale between tests.
                       Dim Vorher As Integer = Farbe.lstFarbmessung.SelectedIndex
                       ' The reference and the comparison are cleared before the scale changes, so
                       ' neither is recomputed for the new scale. The comparison flag is set only
                       ' after the scale.
                       Farbe.lstRef.SelectedIndex = -1
                       Farbe.chkDelta.Checked = False
                       Farbe.lstFarbmessung.SelectedIndex = Index
                       Farbe.chkDelta.Checked = Delta
                       Return Vorher
                   End Function)
    End Function

    Private Shared Sub Blass(ByVal f As frmUVIS, ByVal Farbe As frmFarbe, ByVal Name As String)
        ' The same blue absorption as Gelb but at 0.3, giving a paler, lighter yellow to compare
        ' against a saved reference.
        File.WriteAllText(Path.Combine(Geraeteordner, "blass.txt"), "450;0.3" & vbLf & "550;0" & vbLf)
        Messen(f, Farbe, Name, "cell=10", "spectrum=blass.txt")
    End Sub

    <Fact>
    Public Sub AUserWhoIsNoAdministratorCannotDeleteAPickedReference()
        Dim f As frmUVIS = Main()
        ' The administrator flag is saved and restored in Finally, so later tests keep the
        ' original user rights.
        Dim Admin As Boolean = f._MN_User.Is_Administrator
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' Scale 0 is set, and the scale the window had is kept to restore it at the end.
        Dim Vorher As Integer = Skala(Farbe, 0)
        Try
            Messen(f, Farbe, "Referenz Benutzer", "cell=10", "absorbance=0.2")
            Auf(Sub() f._MN_User.Is_Administrator = False)
            ' The reference is saved and picked only after the flag is cleared, so the delete
            ' button's state is computed for a user who is not an administrator.
            Referenz(Farbe, "Ref Benutzer")
            Assert.False(Auf(Function() Farbe.cmdDeleteRef.Enabled))
        Finally
            Auf(Sub() f._MN_User.Is_Administrator = Admin)
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub AFavouriteSavedForTheTwentyMillimetreCellKeepsThatCell()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' The name, then the path length: with the cell identification on and no cell marked, the window asks for it.
        Dim Antworten As New Queue(Of String)({"Fav 20 mm " & DateTime.Now.Ticks.ToString, "20"})
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each d As frmTopInputBox In Application.OpenForms.OfType(Of frmTopInputBox).Where(Function(o) o.Visible).ToList
                                   d.TextBox1.Text = If(Antworten.Count > 0, Antworten.Dequeue, "20")
                                   d.cmdAusführen.PerformClick()
                               Next
                           End Sub
        ' The cell identification setting is saved and restored in the Finally block, because
        ' later tests measure with its current state.
        Dim Kennung As Boolean = Auf(Function() Farbe.chkKuevettenkennung.Checked)
        Dim Zelle20 As System.Drawing.Color
        Try
            Auf(Sub()
                    ' Unchecking and then checking again switches the cell identification on anew,
                    ' even if it was already on.
                    Farbe.chkKuevettenkennung.Checked = False
                    Farbe.chkKuevettenkennung.Checked = True
                    Dim Vorher As Integer = Farbe.lstFavoriten.Items.Count
                    t.Start()
                    Farbe.cmdAddToList.PerformClick()
                    t.Stop()
                    ' The new favourite is the last entry, so the count from before adding is its
                    ' index.
                    Farbe.lstFavoriten.SelectedIndex = Vorher
                End Sub)
            ' The colour is read inside the try block, before the Finally block switches back to
            ' the 10 mm cell.
            Zelle20 = Auf(Function() Farbe.lblCal20.ForeColor)
        Finally
            ' Back to the 10 mm cell the other tests measure with (a double click on its label).
            Auf(Sub()
                    Farbe.lstFavoriten.SelectedIndex = -1
                    Farbe.chkKuevettenkennung.Checked = True
                    ' OnDoubleClick is protected, so it is called by reflection. That raises the
                    ' label's DoubleClick event as a real double click would.
                    GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Farbe.lblCal10, {EventArgs.Empty})
                    Farbe.chkKuevettenkennung.Checked = Kennung
                End Sub)
        End Try
        ' The comparison runs after the restore, so a failing assertion still leaves the 10 mm
        ' cell selected.
        Assert.Equal(System.Drawing.Color.FromArgb(0, 210, 0), Zelle20)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheLuvReferenceComparisonGivesTheSaturationDifference()
        Dim f As frmUVIS = Main()
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        ' Colour mode 2 is set before the window opens and restored in Finally. The report
        ' patterns below are read in that mode.
        f._Color_Settings.Farbmodus = 2
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Vorher As Integer = Skala(Farbe, 1)
        Try
            Gelb(f, Farbe, "Gelb Luv")
            ' The lookbehind skips "dSu,v", and the optional "10" also accepts the 10-degree
            ' label, so this is the sample's own saturation value.
            Dim SuvRef As Double = Letzter(Auf(Function() Farbe.txtReport.Text), "(?<!d)Su,v(?:10)? : (-?[\d.]+)")
            Referenz(Farbe, "Ref Luv")
            Blass(f, Farbe, "Blass Luv")
            Dim Bericht As String = Auf(Function() Farbe.txtReport.Text)
            ' The expected difference is the pale sample's saturation minus that of the yellow
            ' reference, both read from the same report.
            Dim Erwartet As Double = Letzter(Bericht, "(?<!d)Su,v(?:10)? : (-?[\d.]+)") - SuvRef
            ' The ±0.2 band allows for rounding in the printed values.
            Assert.InRange(Letzter(Bericht, "dSu,v : (-?[\d.]+)"), Erwartet - 0.2, Erwartet + 0.2)
        Finally
            f._Color_Settings.Farbmodus = Alt
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheHunterReferenceComparisonGivesTheHunterChromaDifference()
        Dim f As frmUVIS = Main()
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        f._Color_Settings.Farbmodus = 2
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Vorher As Integer = Skala(Farbe, 4)
        Try
            Gelb(f, Farbe, "Gelb Hunter")
            ' "(?m)^C" matches only a line that starts with "C :", so "dC :" lines are not picked
            ' up.
            Dim CRef As Double = Letzter(Auf(Function() Farbe.txtReport.Text), "(?m)^C : (-?[\d.]+)")
            ' A reference saved on Hunter Lab is picked with Hunter Lab again.
            Referenz(Farbe, "Ref Hunter")
            ' The scale must still be Hunter Lab after the pick, so picking the reference did not
            ' switch it.
            Assert.Equal(4, Auf(Function() Farbe.lstFarbmessung.SelectedIndex))
            ' Absorbance falls from 0.7 at 450 nm through 0.2 at 520 nm to 0 at 600 nm. Against
            ' the yellow reference this gives the darker, redder and less yellow sample the
            ' comment below describes.
            File.WriteAllText(Path.Combine(Geraeteordner, "orange.txt"), "450;0.7" & vbLf & "520;0.2" & vbLf & "600;0" & vbLf)
            Messen(f, Farbe, "Orange Hunter", "cell=10", "spectrum=orange.txt")
            Dim Bericht As String = Auf(Function() Farbe.txtReport.Text)
            Dim Erwartet As Double = Letzter(Bericht, "(?m)^C : (-?[\d.]+)") - CRef
            Assert.InRange(Letzter(Bericht, "dC : (-?[\d.]+)"), Erwartet - 1.1, Erwartet + 1.1)
            ' Darker, redder (da > 0) and less yellow (db < 0): the errors add as (|dL| eL + |da| ea + |db| eb) / dEab.
            Dim Feld = Function(n As String) GetType(frmFarbe).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Farbe)
            ' Reflection reads the window's private arrays. Indices 16 to 18 of ColorRefValues are
            ' paired with the three Hunter values and 24 to 26 with fHL, fHa and fHb in the sums
            ' below.
            Dim R() As Double = Feld("ColorRefValues"), W()() As Double = {Feld("HunterL"), Feld("Huntera"), Feld("Hunterb")}, Fw()() As Double = {Feld("fHL"), Feld("fHa"), Feld("fHb")}
            ' The differences are rounded to two decimals and the total is rebuilt from them, so
            ' the expected error uses the same rounded numbers as the report.
            Dim d() As Double = Enumerable.Range(0, 3).Select(Function(i) Math.Round(W(i)(0) - R(16 + i), 2)).ToArray
            Dim dE As Double = Math.Round(Math.Sqrt(d.Sum(Function(x) x * x)), 2)
            ' The expected error text comes from the program's own GetError, so formatting
            ' matches. Regex.Escape treats its characters literally.
            Dim Fehler As String = Auf(Function() f.GetError(Enumerable.Range(0, 3).Sum(Function(i) Math.Abs(d(i)) * (Fw(i)(0) + R(24 + i))) / dE))
            ' The search starts at the last "dEab  :" with its two spaces, so only the newest
            ' comparison is checked.
            Assert.Matches("dEab  : [\d.]+ " & System.Text.RegularExpressions.Regex.Escape(Fehler), Bericht.Substring(Bericht.LastIndexOf("dEab  :")))
        Finally
            f._Color_Settings.Farbmodus = Alt
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheHunterExportRowsHoldTheHunterValuesInClosedBrackets()
        Dim f As frmUVIS = Main()
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        ' Colour mode 0 is the normal mode that the check below is about. The Hunter scale is set
        ' together with the comparison.
        f._Color_Settings.Farbmodus = 0
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Vorher As Integer = Skala(Farbe, 4, True)
        Try
            Gelb(f, Farbe, "Hunter eins")
            Blass(f, Farbe, "Hunter zwei")
            Dim Bericht As String = Auf(Function() Farbe.txtReport.Text)
            ' "(?m)^L\(1\)" matches the second sample's L line in the report.
            Dim L1 As Double = Letzter(Bericht, "(?m)^L\(1\) : (-?[\d.]+)")
            ' The report of the normal colour mode holds the difference that the label shows.
            Assert.Equal(Letzter(Auf(Function() Farbe.lblErgebnis1.Text), "dEab= ([\d.]+)"), Letzter(Bericht.Substring(Bericht.LastIndexOf("L(1) :")), "dEab : ([\d.]+)"))
            ' Each sample's row holds "[L/a/b]", the second one with the Hunter L of the second sample.
            Dim Reihen() As String = Zeilen().Split(ChrW(10))
            Assert.Matches("Hunter Lab;\[[\d.]+/-?[\d.]+/-?[\d.]+\]", Reihen.Last(Function(r) r.Contains("Hunter eins")))
            ' The first bracketed value of the second sample's row must lie within 0.2 of the L(1)
            ' value from the report.
            Assert.InRange(Letzter(Reihen.Last(Function(r) r.Contains("Hunter zwei")), "Hunter Lab;\[(-?[\d.]+)/"), L1 - 0.2, L1 + 0.2)
        Finally
            f._Color_Settings.Farbmodus = Alt
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheDin99ComparisonGivesTheDifferenceOfTheTwoSamples()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' Index 18 is the DIN99 scale, set with the comparison on, so the second measurement is
        ' compared with the first.
        Dim Vorher As Integer = Skala(Farbe, 18, True)
        Try
            ' A clear sample and one with 0.3 absorbance give a clear lightness difference.
            Messen(f, Farbe, "DIN99 eins", "cell=10", "absorbance=0")
            Messen(f, Farbe, "DIN99 zwei", "cell=10", "absorbance=0.3")
            Dim Bericht As String = Auf(Function() Farbe.txtReport.Text)
            ' The optional "10" accepts the 10-degree labels, and (1) and (0) pick the second and
            ' first samples' values.
            Dim Erwartet As Double = Letzter(Bericht, "L99(?:10)?\(1\) : (-?[\d.]+)") - Letzter(Bericht, "L99(?:10)?\(0\) : (-?[\d.]+)")
            Assert.InRange(Letzter(Bericht, "dL99 : (-?[\d.]+)"), Erwartet - 0.3, Erwartet + 0.3)
        Finally
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    ''' <summary>Opens the colour calculator as the user does: F4 held in the sample name box, then a double click on it.</summary>
    Private Shared Function Farbrechner(ByVal Farbe As frmFarbe) As frmFarbrechner
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Auf(Sub()
                ' The key and mouse handlers are protected, so they are called by reflection. F4
                ' is held, the box is double-clicked, and only then is F4 released.
                GetType(Control).GetMethod("OnKeyDown", Flags).Invoke(Farbe.txtProbe, {New KeyEventArgs(Keys.F4)})
                GetType(Control).GetMethod("OnMouseDoubleClick", Flags).Invoke(Farbe.txtProbe, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
                GetType(Control).GetMethod("OnKeyUp", Flags).Invoke(Farbe.txtProbe, {New KeyEventArgs(Keys.F4)})
            End Sub)
        ' Single fails if no calculator opened or if more than one did.
        Return Auf(Function() Application.OpenForms.OfType(Of frmFarbrechner).Single)
    End Function

    <Fact>
    Public Sub TheColourCalculatorKeepsWorkingAfterYIsMovedAboveTheWhite()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Rechner As frmFarbrechner = Farbrechner(Farbe)
        ' Y = 130 is above the white's 100 (L* 110, shown as 100); Y = 50 then gives L* = 116 * 0.5^(1/3) - 16.
        Dim L() As Double = Auf(Function()
                                    ' The slider is 100 times Y, so 13000 sets Y = 130 and 5000
                                    ' sets Y = 50.
                                    Rechner.sbGY.Value = 13000
                                    ' Val reads the leading number of the text whatever the
                                    ' culture, so the box's L* is read as shown.
                                    Dim Oben As Double = Val(Rechner.txtL1.Text)
                                    Rechner.sbGY.Value = 5000
                                    Return New Double() {Oben, Val(Rechner.txtL1.Text)}
                                End Function)
        Assert.Equal(100, L(0), 1)
        ' 116 × 0.5^(1/3) - 16 = 116 × 0.7937 - 16 ≈ 76.07, expected to one decimal.
        Assert.Equal(116 * 0.5 ^ (1 / 3) - 16, L(1), 1)
        Auf(Sub() Rechner.Close())
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheColourCalculatorGivesTheWhiteOfTheRgbSpaceForWhiteEveryTime()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Rechner As frmFarbrechner = Farbrechner(Farbe)
        ' Each RGB move converts back to XYZ; after the last one RGB is 255/255/255, and the RGB
        ' space the program starts with (0, Adobe RGB) has the D65 white 95.05/100/108.88.
        Dim XYZ() As Double = Auf(Function()
                                      ' R is moved to 254 first, so setting 255 is a change even
                                      ' if R was already 255, and each move converts back to XYZ.
                                      Rechner.sbR.Value = 254
                                      Rechner.sbR.Value = 255
                                      Rechner.sbG.Value = 255
                                      Rechner.sbB.Value = 255
                                      Return New Double() {Val(Rechner.txtGX.Text), Val(Rechner.txtGY.Text), Val(Rechner.txtGZ.Text)}
                                  End Function)
        ' The expected X, Y and Z are those of the D65 white given in the comment, compared to one
        ' decimal.
        Assert.Equal(95.047, XYZ(0), 1)
        Assert.Equal(100, XYZ(1), 1)
        Assert.Equal(108.883, XYZ(2), 1)
        Auf(Sub() Rechner.Close())
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheIodineScaleOfTheFortyMillimetreCellRunsThroughItsThreePoint()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' The blank is read in the 40 mm cell like the sample, and the shared field is put back in
        ' Finally.
        Leerzelle = "cell=40"
        Try
            Messen(f, Farbe, "Iod 40 mm", "cell=40", "absorbance=0.05")
        Finally
            Leerzelle = "cell=10"
        End Try
        Dim Skala()() As Double = Auf(Function()
                                          Farbe.lstFarbmessung.SelectedIndex = 8
                                          Farbe.cmdNormfarbtafel.PerformClick()
                                          Dim Tafel As frmNormfarbtafel = Application.OpenForms.OfType(Of frmNormfarbtafel).First
                                          ' ScaleValues is private, so it is read by reflection
                                          ' after the diagram opens with the iodine scale
                                          ' selected.
                                          Return CType(GetType(frmNormfarbtafel).GetField("ScaleValues", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Tafel), Double()())
                                      End Function)
        ' Rows 4, 3 and 2 mg/100 ml (iodine value, x, y): 3 lies on the way from 4 to 2, within 0.004 of the chord.
        Dim P4() As Double = Skala.Single(Function(r) r(0) = 4), P3() As Double = Skala.Single(Function(r) r(0) = 3), P2() As Double = Skala.Single(Function(r) r(0) = 2)
        ' The cross product of P4→P2 and P4→P3, divided by the length of P4→P2, gives the distance
        ' of P3 from the line through P4 and P2.
        Dim Abstand As Double = Math.Abs((P2(1) - P4(1)) * (P3(2) - P4(2)) - (P2(2) - P4(2)) * (P3(1) - P4(1))) / Math.Sqrt((P2(1) - P4(1)) ^ 2 + (P2(2) - P4(2)) ^ 2)
        ' The failure message shows the distance that was found.
        Assert.True(Abstand < 0.004, Abstand.ToString)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub AReferenceWithAToleranceBeyondTheListFallsBackToTwo()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Vorher As Integer = Skala(Farbe, 0)
        Try
            Messen(f, Farbe, "Referenz Toleranz", "cell=10", "absorbance=0.2")
            ' The name already ends in " ack=10", a tolerance beyond the list, and the tick count
            ' keeps it unique.
            Dim Name As String = "Ref Toleranz " & DateTime.Now.Ticks.ToString & " ack=10"
            Auf(Sub()
                    Farbe.txtRefName.Text = Name
                    Farbe.cmdSaveRef.PerformClick()
                    Farbe.lstRef.SelectedIndex = -1
                    ' The entry is found by the exact name, so the window kept the given " ack=10"
                    ' and appended nothing.
                    Farbe.lstRef.SelectedItem = Farbe.lstRef.Items.Cast(Of Object).First(Function(o) o.ToString = Name)
                End Sub)
            ' The tolerance falls back to 2.0 and the reference's settings are locked as for any other reference.
            Assert.Equal("2.0 DE", Auf(Function() Farbe.lstDDE.Text))
            ' A picked reference disables the illuminant choice, as for any other reference.
            Assert.False(Auf(Function() Farbe.lstLicht.Enabled))
        Finally
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheLuvComparisonAddsTheErrorsOfDifferencesOfEitherSign()
        Dim f As frmUVIS = Main()
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        f._Color_Settings.Farbmodus = 2
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        ' Scale 1 is set with the comparison on, so the second measurement is compared with the
        ' yellow first one.
        Dim Vorher As Integer = Skala(Farbe, 1, True)
        Try
            ' Yellow, then red: darker (dL < 0), redder (du > 0) and less yellow (dv < 0).
            Gelb(f, Farbe, "Luv eins")
            ' Absorbance 1.5 at 550 nm falling to 0 at 600 nm absorbs green and lets red through.
            File.WriteAllText(Path.Combine(Geraeteordner, "rot.txt"), "550;1.5" & vbLf & "600;0" & vbLf)
            Messen(f, Farbe, "Luv zwei", "cell=10", "spectrum=rot.txt")
            Dim Bericht As String = Auf(Function() Farbe.txtReport.Text)
            ' Linear propagation through dEuv: (|dL| fL + |du| fu + |dv| fv) / dEuv, the errors of both samples added.
            Dim Feld = Function(n As String) GetType(frmFarbe).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Farbe)
            ' These private arrays are read by reflection. Index 0 belongs to the first sample and
            ' index 1 to the second.
            Dim fL()() As Double = Feld("fL"), fu() As Double = Feld("fustern"), fv() As Double = Feld("fvstern"), u() As Double = Feld("ustern"), v() As Double = Feld("vstern")
            ' The differences are rounded to two decimals, while dE below uses unrounded values,
            ' mirroring the window's calculation.
            Dim dL As Double = Math.Round(Farbe.LStern(1)(0) - Farbe.LStern(0)(0), 2), du As Double = Math.Round(u(1) - u(0), 2), dv As Double = Math.Round(v(1) - v(0), 2)
            Dim dE As Double = Math.Sqrt((Farbe.LStern(1)(0) - Farbe.LStern(0)(0)) ^ 2 + (u(1) - u(0)) ^ 2 + (v(1) - v(0)) ^ 2)
            ' Each absolute difference is weighted by the sum of both samples' values from the
            ' matching arrays and divided by dE. The text then comes from GetError.
            Dim Fehler As String = Auf(Function() f.GetError((Math.Abs(dL) * (fL(0)(0) + fL(1)(0)) + Math.Abs(du) * (fu(0) + fu(1)) + Math.Abs(dv) * (fv(0) + fv(1))) / dE))
            ' The report is read from its last "CIE 1976 dEuv" and anchored at that start, so only
            ' the newest comparison counts.
            Assert.Matches("^CIE 1976 dEuv\* : [\d.]+ " & System.Text.RegularExpressions.Regex.Escape(Fehler), Bericht.Substring(Bericht.LastIndexOf("CIE 1976 dEuv")))
        Finally
            f._Color_Settings.Farbmodus = Alt
            Skala(Farbe, Vorher)
        End Try
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheColourCalculatorConvertsTypedValuesAndTheLuvSlider()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Dim Rechner As frmFarbrechner = Farbrechner(Farbe)
        ' Y after each entry: y 0.25 of the start sum X+Y+Z, L* 50 and 70 (Y = 100 * ((L + 16) / 116)^3),
        ' the L*u*v* slider at L* 30, K 100 (black, shown as 0.01) and RGB 255/255/255 (white).
        Dim Y() As Double = Auf(Function()
                                    ' The first entry sets y = 0.25 and keeps the sum X+Y+Z, so Y
                                    ' must become a quarter of the sum read before any input.
                                    Dim Werte As New List(Of Double) From {0.25 * (Val(Rechner.txtGX.Text) + Val(Rechner.txtGY.Text) + Val(Rechner.txtGZ.Text))}
                                    ' After each input Y is read from txtGY, giving six values,
                                    ' one per input, after the starting value.
                                    For Each Eingabe As Action In New Action() {
                                        Sub() Rechner.txtky.Text = "0.25", Sub() Rechner.txtL1.Text = "50", Sub() Rechner.txtL2.Text = "70",
                                        Sub() Rechner.sbL2.Value = 300, Sub() Rechner.txtK.Text = "100",
                                        Sub()
                                            Rechner.txtR.Text = "255" : Rechner.txtG.Text = "255" : Rechner.txtB.Text = "255"
                                        End Sub}
                                        Eingabe()
                                        Werte.Add(Val(Rechner.txtGY.Text))
                                    Next
                                    Return Werte.ToArray
                                End Function)
        ' L* 50 gives 100 × (66/116)^3 ≈ 18.42, L* 70 gives 100 × (86/116)^3 ≈ 40.75, and the
        ' slider at 300 is L* 30, giving 100 × (46/116)^3 ≈ 6.24.
        Dim Erwartet() As Double = {Y(0), 18.42, 40.75, 6.24, 0.01, 100}
        For i As Integer = 0 To 5
            ' Y(0) is skipped. Each later value must lie within 0.1 of its expected value.
            Assert.InRange(Y(i + 1), Erwartet(i) - 0.1, Erwartet(i) + 0.1)
        Next
        Auf(Sub() Rechner.Close())
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub TheSpectrumOfATwoMillimetreSampleShowsTheCustomThicknessItNames()
        Dim f As frmUVIS = Main()
        ' The thickness setting is saved and written back in Finally, since other tests use the
        ' default.
        Dim Alt As Integer = f._Color_Settings.RGBThickness
        Dim Texte As New List(Of String)
        ' The message-box timer runs only while the settings dialog is used and is stopped before
        ' the colour window opens.
        Dim Boxen As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Auf(Sub()
                Beantworte(Of frmRGB)(Sub(d)
                                          d.lstDicke.SelectedIndex = 10 ' 20 mm
                                          d.cmdOK.PerformClick()
                                      End Sub)
                f.mnRGB2.PerformClick()
            End Sub)
        Auf(Sub() Boxen.Stop())
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Leerzelle = "cell=2"
        Try
            ' The sample is measured in a 2 mm cell with 0.02 absorbance. Ten times the thickness
            ' gives 0.2, and 10^-0.2 ≈ 63.1 % T.
            Messen(f, Farbe, "Grau 2 mm", "cell=2", "absorbance=0.02")
        Finally
            Leerzelle = "cell=10"
            f._Color_Settings.RGBThickness = Alt
        End Try
        ' The window opens on "Custom", here 20 mm: about 65 % T (the 2 mm reading is about 95.5 %).
        Dim T As Double = Auf(Function()
                                  Farbe.cmdSpektrum.PerformClick()
                                  Dim Spektrum As frmFarbspektrum = Application.OpenForms.OfType(Of frmFarbspektrum).Single
                                  Assert.Equal("Custom", Spektrum.lstKuevette.Text)
                                  ' Punkte is private, so it is read by reflection. Row 100 is
                                  ' taken from the spectrum window's points.
                                  Return CType(GetType(frmFarbspektrum).GetField("Punkte", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Spektrum), Double()())(100)(0)
                              End Function)
        ' The 60 to 70 % band holds the scaled 63.1 % and excludes the 2 mm reading of about 95.5
        ' %.
        Assert.InRange(T, 60, 70)
        Schliessen(Farbe, Boxen)
    End Sub

End Class
