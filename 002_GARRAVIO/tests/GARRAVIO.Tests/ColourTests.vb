' Colour measurement (Measure > Farbmessung, frmFarbe, result window mode 5), its tools and the
' colour settings (Settings > Farb-Einstellungen, frmRGB).
<Collection("Programm")>
Public Class ColourTests

    Private Const Von As Integer = 360
    Private Const Bis As Integer = 830

    ' Colour matching functions of the test tables: smooth curves, so a hand computation can check
    ' the program's integration.
    Private Shared Function G(ByVal nm As Double, ByVal Mitte As Double, ByVal Breite As Double) As Double
        Return Math.Exp(-((nm - Mitte) / Breite) ^ 2)
    End Function
    Private Shared Function XQuer(ByVal nm As Double) As Double
        Return 1.06 * G(nm, 600, 38) + 0.36 * G(nm, 446, 19)
    End Function
    Private Shared Function YQuer(ByVal nm As Double) As Double
        Return G(nm, 556, 46)
    End Function
    Private Shared Function ZQuer(ByVal nm As Double) As Double
        Return 1.78 * G(nm, 449, 22)
    End Function

    ''' <summary>
    ''' Writes the colour tables that the colour window reads when it opens (Data_Path\cielab:
    ''' cielab.xml with Grad and SF2, fl11_ext.xml, devobs_ext.xml; 360-830 nm) the way the
    ''' program keeps its colour files: XML with schema, encrypted, marker, hash. D65 is 100.
    ''' </summary>
    Private Shared Sub Farbtabellen(ByVal f As frmUVIS)
        Dim Ordner As String = Path.Combine(Application.StartupPath, "cielab")
        Directory.CreateDirectory(Ordner)
        Dim Grad As New DataTable("Grad"), SF2 As New DataTable("SF2"), FL11 As New DataTable("FL11"), Dev As New DataTable("devobs")
        For Each c As String In {"X2", "Y2", "Z2", "X10", "Y10", "Z10"} : Grad.Columns.Add(c, GetType(Double)) : Next
        For Each c As String In {"SA", "SD65", "SC", "SD50", "SD55", "SD75"} : SF2.Columns.Add(c, GetType(Double)) : Next
        FL11.Columns.Add("Int", GetType(Double))
        For Each c As String In {"dx", "dy", "dz"} : Dev.Columns.Add(c, GetType(Double)) : Next
        For nm As Integer = Von To Bis
            Grad.Rows.Add(XQuer(nm), YQuer(nm), ZQuer(nm), XQuer(nm), YQuer(nm), ZQuer(nm))
            SF2.Rows.Add(nm / 5.6, 100, 100, 100, 100, 100)
            FL11.Rows.Add(100)
            Dev.Rows.Add(0, 0, 0)
        Next
        Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
        For Each Datei In {({"cielab.xml"}, {Grad, SF2}), ({"fl11_ext.xml"}, {FL11}), ({"devobs_ext.xml"}, {Dev})}
            Using ds As New DataSet
                For Each t As DataTable In Datei.Item2 : ds.Tables.Add(t) : Next
                Dim Tmp As String = Path.Combine(Ordner, "tab.tmp")
                f._Writer.DS_Save_XML(Tmp, ds, Enc)
                f._Encryptor.Set_Data = f._Writer.ReadText(Tmp, FileMode.Open, Enc)
                File.Delete(Tmp)
                f._Encryptor.Encrypt()
                Dim Text As String = f._Encryptor.Get_Data
                f._Writer.SaveText(Text & ChrW(1) & ChrW(1) & ChrW(1) & f.CreateHash(Text), Path.Combine(Ordner, Datei.Item1(0)), FileMode.Create, Enc)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Opens the colour window from its menu item, connected to the photometer and with an empty
    ''' cell holder; Texte collects the message boxes until Schliessen.
    ''' </summary>
    Private Shared Function Oeffnen(ByVal f As frmUVIS, ByVal Texte As List(Of String), ByRef Boxen As System.Windows.Forms.Timer) As frmFarbe
        Probe("cell=0", "absorbance=0")
        If String.IsNullOrEmpty(f._Geraet.Seriennummer) Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Auf(Sub() Farbtabellen(f))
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
        ' By hand: X = 100 * Sum(x S T) / Sum(y S) with S = 100 (D65 of the test tables); T of
        ' neighbouring nm averaged (the half step) and times the lamp compensation, at most 1.
        Dim Sx, Sy, Sz, Sw As Double
        For nm As Integer = Von To Bis
            Dim w As Double = nm + 0.5
            Dim A As Double = If(w <= 450, 1, If(w >= 550, 0, (550 - w) / 100))
            Dim T As Double = Math.Min(1, 10 ^ -A * (1.0039893926 - 0.0000016626 * (nm - Von)))
            Sx += XQuer(nm) * T : Sy += YQuer(nm) * T : Sz += ZQuer(nm) * T : Sw += YQuer(nm)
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
