' Colour measurement (Measure > Farbmessung, frmFarbe, result window mode 5), its tools and the
' colour settings (Settings > Farb-Einstellungen, frmRGB).
<Collection("Programm")>
Public Class ColourTests

    ''' <summary>
    ''' Opens the colour window from its menu item, connected to the photometer and with an empty
    ''' cell holder; Texte collects the message boxes until Schliessen.
    ''' </summary>
    Private Shared Function Oeffnen(ByVal f As frmUVIS, ByVal Texte As List(Of String), ByRef Boxen As System.Windows.Forms.Timer) As frmFarbe
        Probe("cell=0", "absorbance=0")
        If String.IsNullOrEmpty(f._Geraet.Seriennummer) Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Boxen = Auf(Function() Meldungen(Texte))
        Auf(Sub() f.mnFarbe.PerformClick())
        Return f._Farben_Fenster
    End Function

    ''' <summary>
    ''' Measures a sample as the user does: OK, the blank in when asked, out, the sample in, out
    ''' (a UI timer reads the message window and sets the stand-in's cell holder).
    ''' </summary>
    Private Shared Sub Messen(ByVal f As frmUVIS, ByVal Farbe As frmFarbe, ByVal Name As String, ByVal ParamArray Probenwerte() As String)
        Dim Zuletzt As String = String.Empty
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               If Not f._MNMessage.Visible OrElse f._MNMessage.txtLabel.Text = Zuletzt Then Return
                               Zuletzt = f._MNMessage.txtLabel.Text
                               If Zuletzt.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")) Then
                                   Probe("cell=10", "absorbance=0")
                               ElseIf Zuletzt.StartsWith(f._lang.GetLangVal("General", "ProbeEntfernen")) Then
                                   Probe("cell=0")
                               ElseIf Zuletzt.StartsWith(f._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")) Then
                                   Probe(Probenwerte)
                               End If
                           End Sub
        Auf(Sub()
                t.Start()
                Farbe.txtProbe.Text = Name
                Farbe.cmdOK.PerformClick()
                t.Stop()
            End Sub)
    End Sub

    ''' <summary>Closes the colour window and its result window (answering their questions).</summary>
    Private Shared Sub Schliessen(ByVal Farbe As frmFarbe, ByVal Boxen As System.Windows.Forms.Timer)
        Auf(Sub()
                Farbe.Close()
                For Each o As Form In Application.OpenForms.Cast(Of Form).ToList
                    If TypeOf o Is frmOnline Then o.Close()
                Next
            End Sub)
        Auf(Sub() Boxen.Stop())
    End Sub

    Private Shared Function Zeilen() As String
        Return Auf(Function() String.Join(vbLf, Application.OpenForms.OfType(Of frmOnline).First.Grid1.Rows.Cast(Of DataGridViewRow).Select(
                   Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value))))))
    End Function

    Private Shared Function Fehlerlog() As String
        Dim Log As String = Path.Combine(Application.StartupPath, "errorlog", "error.log")
        Return If(File.Exists(Log), File.ReadAllText(Log), String.Empty)
    End Function

    <Fact>
    Public Sub MeasuringAClearSampleGivesWhiteAndARowInTheResultWindow()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Wasser", "cell=10", "absorbance=0")
        Assert.Equal(100, Farbe.LStern(0)(0), 2)
        Assert.Equal(0, Farbe.aStern(0)(0), 2)
        Assert.Equal(0, Farbe.bStern(0)(0), 2)
        ' X and Z from the shipped CIE tables (D65, 2 degrees) are the white point the program names for them.
        Dim Weiss() As Double = Auf(Function() Farbe.Get_XYZnull(1))
        Assert.InRange(Farbe.FF(0)(0)(0), Weiss(0) - 0.05, Weiss(0) + 0.05)
        Assert.InRange(Farbe.FF(2)(0)(0), Weiss(2) - 0.05, Weiss(2) + 0.05)
        Assert.Contains("L*= 100.00; a*= 0.0; b*= 0.0", Auf(Function() Farbe.lblErgebnis1.Text))
        Assert.Contains("Wasser", Zeilen())
        Assert.Matches("L\*a\*b\*;\[100\.0+/0\.0+/0\.0+\]", Zeilen())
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
        File.WriteAllText(Path.Combine(Geraeteordner, "gelb.txt"), "450;1" & vbLf & "550;0" & vbLf)
        Messen(f, Farbe, "Gelb", "cell=10", "spectrum=gelb.txt")
        ' By hand with the tables the window read (D65, 2 degrees, one row per nm from 360):
        ' X = 100 * Sum(x S T) / Sum(y S); T of neighbouring nm averaged (the half step) and times the
        ' lamp compensation, at most 1.
        Dim S() As Double = Auf(Function() CType(Farbe.Get_Light(1).Clone, Double()))
        Dim Quer()() As Double = Auf(Function() {0, 1, 2}.Select(Function(k) CType(Farbe.Get_XYZ(k, True, False).Clone, Double())).ToArray)
        Dim Sx, Sy, Sz, Sw As Double
        For i As Integer = 0 To S.Length - 1
            Dim w As Double = 360 + i + 0.5
            Dim A As Double = If(w <= 450, 1, If(w >= 550, 0, (550 - w) / 100))
            Dim T As Double = Math.Min(1, 10 ^ -A * (1.0039893926 - 0.0000016626 * i))
            Sx += Quer(0)(i) * S(i) * T : Sy += Quer(1)(i) * S(i) * T : Sz += Quer(2)(i) * S(i) * T : Sw += Quer(1)(i) * S(i)
        Next
        Assert.Equal(100 * Sx / Sw, Farbe.FF(0)(0)(0), 1)
        Assert.Equal(100 * Sy / Sw, Farbe.FF(1)(0)(0), 1)
        Assert.Equal(100 * Sz / Sw, Farbe.FF(2)(0)(0), 1)
        Assert.True(Farbe.bStern(0)(0) > 50)
        Schliessen(Farbe, Boxen)
    End Sub

    <Fact>
    Public Sub ASavedReferenceIsListedWhenTheWindowOpensAgain()
        Dim f As frmUVIS = Main()
        Dim Texte As New List(Of String), Boxen As System.Windows.Forms.Timer = Nothing
        Dim Farbe As frmFarbe = Oeffnen(f, Texte, Boxen)
        Messen(f, Farbe, "Referenz", "cell=10", "absorbance=0.2")
        Dim Name As String = "Ref " & DateTime.Now.Ticks.ToString
        Auf(Sub()
                Farbe.txtRefName.Text = Name
                Farbe.cmdSaveRef.PerformClick()
            End Sub)
        ' The name gets the cuvette's "ack=" appended.
        Assert.Contains(Name & " ack=1.0", Auf(Function() Farbe.lstRef.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList))
        Schliessen(Farbe, Boxen)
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
        Dim Vorher As Integer = Fehlerlog.Length
        Auf(Sub()
                Farbe.cmdNormfarbtafel.PerformClick()
                Dim Tafel As frmNormfarbtafel = Application.OpenForms.OfType(Of frmNormfarbtafel).First
                Tafel.rdbCIE1976.Checked = True
                Tafel.Refresh()
                Farbe.cmdSpektrum.PerformClick()
            End Sub)
        Assert.True(Auf(Function() Application.OpenForms.OfType(Of frmNormfarbtafel).Single.Visible))
        Assert.True(Auf(Function() Application.OpenForms.OfType(Of frmFarbspektrum).Single.Visible))
        ' The sample's point is placed without an error (CorrectPoint).
        Assert.DoesNotContain("frmNormfarbtafel", Fehlerlog.Substring(Vorher))
        Schliessen(Farbe, Boxen)
        Assert.Empty(Auf(Function() Application.OpenForms.Cast(Of Form).Where(Function(o) TypeOf o Is frmNormfarbtafel Or TypeOf o Is frmFarbspektrum).ToList))
    End Sub

    <Fact>
    Public Sub TheColourSettingsKeepTheChosenColourMode()
        Dim f As frmUVIS = Main()
        Dim Alt As Integer = f._Color_Settings.Farbmodus
        Dim Texte As New List(Of String)
        Dim Boxen As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Auf(Sub()
                Beantworte(Of frmRGB)(Sub(d)
                                          d.lstFarbmodus.SelectedIndex = (Alt + 1) Mod d.lstFarbmodus.Items.Count
                                          d.cmdOK.PerformClick()
                                      End Sub)
                f.mnRGB2.PerformClick()
            End Sub)
        Auf(Sub() Boxen.Stop())
        Assert.Equal((Alt + 1) Mod 3, f._Color_Settings.Farbmodus)
        f._Color_Settings.Farbmodus = Alt
    End Sub

End Class
