' The instrument self-test (System > Prüfmittelkontrolle, frmKennlinien) with its stray-light
' test, wavelength check (deuterium lines; holmium filter on a VIS photometer) and NANOCHECK
' (frmNanocheck lot data, frmNanocheck_2 results) on the stand-in photometer (COM3), and the FP 100
' pump settings (Settings > FP 100, frmFP100) on the stand-in pump (COM5).
<Collection("Programm")>
Public Class DeviceTests

    <Fact>
    Public Sub StrayLightTestWithTheNitriteCellPasses()
        Dim f As frmUVIS = Verbunden()
        Dim k As frmKennlinien = Nothing
        Try
            k = Selbsttest(f)
            Dim Vorher As Integer = Befehle("photometer").Length
            ' The nitrite cell (absorbance 3, 0.1 %T) goes in when asked for and out when asked.
            Fuehren(f, Sub() k.cmdStreulicht.PerformClick(), Nothing,
                    {"frmEinstellungen", "Nitritmessung", "cell=10", "absorbance=3"},
                    {"General", "ProbeEntfernen", "cell=0", "absorbance=0"})
            ' Air, then the cell, at 340 and 370 nm: light on the reference and measuring detector.
            Dim Messung As String() = {"g;340", "c;r", "c;m", "g;370", "c;r", "c;m"}
            Assert.Equal(Messung.Concat(Messung).Select(Function(b) "<STX>" & b & "<ETX>").ToArray,
                         Befehle("photometer").Skip(Vorher).Where(Function(b) b.StartsWith("<STX>g;") Or b.StartsWith("<STX>c;")).ToArray)
            ' The protocol the window keeps (saved as original file, printed): both stray-light
            ' values below 1 %T, passed.
            Dim Protokoll As String = Original(k)
            Assert.Contains(f._lang.GetLangVal("frmEinstellungen", "Streulicht Zeile1") & " 0.10 [% T]", Protokoll)
            Assert.Contains(f._lang.GetLangVal("PR", "AllOK") & " " & f._lang.GetLangVal("PR", "JaBestanden"), Protokoll)
            Assert.True(Auf(Function() k.cmdDrucken.Enabled))
        Finally
            Probe("cell=0", "absorbance=0")
            If k IsNot Nothing Then Auf(Sub() k.Close())
        End Try
    End Sub

    <Fact>
    Public Sub WavelengthCheckWritesTheReferenceAndFoundWavelengths()
        Dim f As frmUVIS = Verbunden()
        Dim k As frmKennlinien = Nothing
        Try
            Auf(Sub() f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty))
            k = Selbsttest(f)
            Fuehren(f, Sub() k.cmdWL.PerformClick(), Nothing)
            Gefunden(k, {486.0, 581.8, 656.1})
        Finally
            If k IsNot Nothing Then Auf(Sub() k.Close())
            Auf(Sub() f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty))
        End Try
    End Sub

    ''' <summary>
    ''' The same check on a VIS photometer is the holmium scan: a second stand-in (--vis, the
    ''' holmium filter in the holder) takes the place of the UV photometer on COM3 meanwhile.
    ''' </summary>
    <Fact>
    Public Sub HolmiumCheckOnAVisPhotometerFindsTheFourPeaks()
        Dim f As frmUVIS = Verbunden()
        Dim Vis As String = Path.Combine(Application.StartupPath, "devices-vis")
        Dim Com3 As String = Path.Combine(Application.StartupPath, "COM3")
        Dim Geraet As Process = Nothing
        Dim k As frmKennlinien = Nothing
        Try
            Auf(Sub()
                    f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                    f.mnTrennen.PerformClick()
                End Sub)
            If Directory.Exists(Vis) Then Directory.Delete(Vis, True)
            Directory.CreateDirectory(Vis)
            File.WriteAllText(Path.Combine(Vis, "sample.txt"), "cell=0" & vbLf & "filter=holmium" & vbLf)
            Dim Start As New ProcessStartInfo("bash", "stubs/run-with-devices.sh --vis --devices-only") With {
                .WorkingDirectory = Path.GetFullPath(Path.Combine(Application.StartupPath, "../../../../../..")), .UseShellExecute = False}
            Start.EnvironmentVariables("GARRAVIO_DIR") = Vis
            Start.EnvironmentVariables("DEVICES_DIR") = Vis
            Geraet = Process.Start(Start)
            For i As Integer = 1 To 100
                If File.Exists(Path.Combine(Vis, "COM3")) Then Exit For
                Thread.Sleep(100)
            Next
            Process.Start("ln", "-sfn " & Path.Combine(Vis, "photometer.pc") & " " & Com3).WaitForExit()
            Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
            k = Selbsttest(f)
            Fuehren(f, Sub() k.cmdWL.PerformClick(), Nothing)
            Gefunden(k, {360.9, 453.5, 536.3, 637.4})
        Finally
            If k IsNot Nothing Then Auf(Sub() k.Close())
            Auf(Sub()
                    f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                    f.mnTrennen.PerformClick()
                End Sub)
            If Geraet IsNot Nothing Then
                Process.Start("kill", "-TERM " & Geraet.Id).WaitForExit()
                Geraet.WaitForExit(10000)
            End If
            Process.Start("ln", "-sfn " & Path.Combine(Geraeteordner, "photometer.pc") & " " & Com3).WaitForExit()
            Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        End Try
    End Sub

    <Fact>
    Public Sub NanocheckFromThePackageInsertShowsTheMeasuredAbsorbancesAgainstTheLot()
        Dim f As frmUVIS = Verbunden()
        Dim Lot As String = "T" & DateTime.Now.Ticks.ToString
        Dim k As frmKennlinien = Nothing
        Dim Anzeige As New List(Of String)
        Try
            k = Selbsttest(f)
            ' The lot as typed from the package insert: reference 1 at 0.5, reference 2 at 1.0.
            Auf(Sub() Beantworte(Of frmNanocheck)(Sub(d)
                                                     d.cmdBeipackzettel.PerformClick()
                                                     d.txtLOT2.Text = Lot
                                                     d.txtDate.Text = "12/2030"
                                                     For Each t As TextBox In {d.txtSample1_1, d.txtSample1_2, d.txtSample1_3, d.txtSample1_4, d.txtSample1_5, d.txtSample1_6, d.txtSample1_7}
                                                         t.Text = "0.5"
                                                     Next
                                                     For Each t As TextBox In {d.txtSample2_1, d.txtSample2_2, d.txtSample2_3, d.txtSample2_4, d.txtSample2_5, d.txtSample2_6, d.txtSample2_7}
                                                         t.Text = "1.0"
                                                     Next
                                                     d.cmdOK.PerformClick()
                                                 End Sub))
            ' The empty NANOCHECK cell, then reference 1 (0.5) and reference 2 (1.2, out of its
            ' tolerance); at the print question the result window shows the measured values.
            Fuehren(f, Sub() k.cmdNano.PerformClick(),
                    Sub(d)
                        Dim w As frmNanocheck_2 = f._Nano_Anzeige_Fenster
                        For Each l As Label In {w.lblM11, w.lblM17, w.lblM21, w.lblM27}
                            Anzeige.Add(l.Text & If(l.ForeColor = Drawing.Color.Red, " red", ""))
                        Next
                        ' Printed (the original is kept only then), the print dialog cancelled.
                        Beantworte(Of Form)(Sub(p) p.Close(), "DialogForm")
                        d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                    End Sub,
                    {"frmUVIS", "MessageBox NullKuvette", "cell=14", "absorbance=0"},
                    {"frmEinstellungen", "SetNano1", "cell=14", "absorbance=0.5"},
                    {"frmEinstellungen", "SetNano2", "cell=14", "absorbance=1.2"},
                    {"General", "ProbeEntfernen", "cell=0", "absorbance=0"})
            Assert.Equal({"0.500", "0.500", "1.200 red", "1.200 red"}, Anzeige.ToArray)
            ' The original: the NANOCHECK heading, and the first wavelength against its lot value.
            Dim Protokoll As String() = Original(k).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal(f._lang.GetLangVal("frmEinstellungen", "ToolTip cmdNano"), Protokoll(0))
            Assert.Contains(Protokoll, Function(z) z.StartsWith(f._Ref_Test_Values.NanoWL(0) & ";0.5;"))
        Finally
            Probe("cell=0", "absorbance=0")
            Auf(Sub()
                    If f._Nano_Anzeige_Fenster IsNot Nothing AndAlso Not f._Nano_Anzeige_Fenster.IsDisposed Then f._Nano_Anzeige_Fenster.Close()
                    If k IsNot Nothing Then k.Close()
                End Sub)
            For Each d As String In Directory.GetFiles(f.NanoCheck_Path, "*" & Lot & "*")
                File.Delete(d)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The noise test against air, printed on the printer the print dialog offers: a UV/VIS
    ''' photometer measures no reference noise, and its page is drawn whole, without reference rows.
    ''' </summary>
    <Fact>
    Public Sub NoiseTestOnAUvVisPhotometerPrintsItsPageWithoutError()
        Dim f As frmUVIS = Verbunden()
        Dim Vorher As Integer = Fehlerlog().Length
        Dim k As frmKennlinien = Nothing
        Try
            k = Selbsttest(f)
            Fuehren(f, Sub()
                           Beantworte(Of Form)(Sub(d) d.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(c.Controls.Cast(Of Control))).
                                                   OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick(), "DialogForm")
                           k.cmdRauschen.PerformClick()
                       End Sub,
                    Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
            Assert.True(Auf(Function() k.cmdDrucken.Enabled))
            Assert.DoesNotContain("PrintDocument4_PrintPage", Fehlerlog().Substring(Vorher))
        Finally
            If k IsNot Nothing Then Auf(Sub() k.Close())
        End Try
    End Sub

    ''' <summary>
    ''' The noise test not printed at once: its original (saved, printed later) still starts with
    ''' the test's heading.
    ''' </summary>
    <Fact>
    Public Sub NoiseTestNotPrintedKeepsItsHeading()
        Dim f As frmUVIS = Verbunden()
        Dim k As frmKennlinien = Nothing
        Try
            k = Selbsttest(f)
            Fuehren(f, Sub() k.cmdRauschen.PerformClick(), Nothing)
            Assert.Equal(f._lang.GetLangVal("frmEinstellungen", "StatExt2"), Original(k).Split({vbCrLf}, StringSplitOptions.None)(0))
        Finally
            If k IsNot Nothing Then Auf(Sub() k.Close())
        End Try
    End Sub

    ''' <summary>The VIS lamp test hands the disconnect button back when it has run.</summary>
    <Fact>
    Public Sub VisLampTestEnablesDisconnectAgain()
        Dim f As frmUVIS = Verbunden()
        Dim k As frmKennlinien = Nothing
        Try
            Auf(Sub() f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty))
            k = Selbsttest(f)
            Fuehren(f, Sub() k.cmdLampeVIS.PerformClick(), Nothing)
            Assert.True(Auf(Function() k.cmdDrucken.Enabled))
            Assert.True(Auf(Function() f.btnTrennen.Enabled And f.mnTrennen.Enabled))
        Finally
            If k IsNot Nothing Then Auf(Sub() k.Close())
            Auf(Sub() f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty))
        End Try
    End Sub

    <Fact>
    Public Sub PumpWindowShowsThePumpInfoAndSavesTheSettingsToThePump()
        Dim f As frmUVIS = Main()
        Probe("cell=0")
        Dim Texte As New List(Of String)
        Dim p As frmFP100 = Nothing
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Try
            Auf(Sub() f.mnFP100.PerformClick())
            p = Auf(Function() Application.OpenForms.OfType(Of frmFP100).First)
            ' The pump's boot info: software version, board serial number, application, revision.
            Assert.Equal("1.0, 99329-192, SCC-010620-1, 1-06", Auf(Function() p.GroupBox1.Text))
            Assert.Equal("PS (9v) extern : 9000 mV", Auf(Function() p.lblExtern.Text))
            Assert.True(Auf(Function() p.cmdSave.Enabled))
            Dim Vorher As Integer = Befehle("pump").Length
            Auf(Sub()
                    p.txtPumpSpeed.Text = "200"
                    p.txtPumpTime.Text = "100"
                    p.txtRinseTime.Text = "10"
                    p.txtRequestInterval.Text = "2"
                    p.txtRequestLimit.Text = "3"
                    p.cmdSave.PerformClick()
                End Sub)
            Assert.Equal({"pwm 200", "<STX>H;100;010<ETX>", "sri 2", "srl 3"}, Befehle("pump").Skip(Vorher).ToArray)
        Finally
            Auf(Sub()
                    t.Stop()
                    If p IsNot Nothing Then p.Close()
                End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Another copy of the program reserves a port in the shared reservation file; a port this copy
    ''' registers a moment later (before its timer reloads the file) is written next to it.
    ''' </summary>
    <Fact>
    Public Sub RegisteringAPortKeepsThePortAnotherCopyReservedJustBefore()
        Dim f As frmUVIS = Main()
        Dim c As clsCOM_Checker = f._COM_Checker
        Dim Datei As String = c.GetType.GetField("ReservationPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(c).ToString
        Try
            Auf(Sub() c.Register_COM("COM21", "DeviceTests", "Test"))
            ' The other copy reads the file, adds its port and writes the file back.
            Dim Andere As New DataSet
            Using s As New FileStream(Datei, FileMode.Open)
                Andere.ReadXml(s)
            End Using
            Andere.Tables("COMS").Rows.Add("COM22", "DeviceTests", "Test", c.Get_My_Process_ID + 1, 2)
            Using s As New FileStream(Datei, FileMode.Create)
                Andere.WriteXml(s, XmlWriteMode.WriteSchema)
            End Using
            Auf(Sub() c.Register_COM("COM23", "DeviceTests", "Test"))
            Dim Text As String = File.ReadAllText(Datei)
            Assert.Contains("COM22", Text)
            Assert.Contains("COM23", Text)
        Finally
            ' The test ports leave the file (the copy drops them at its next reload).
            Dim Rest As New DataSet
            Using s As New FileStream(Datei, FileMode.Open)
                Rest.ReadXml(s)
            End Using
            For Each r As DataRow In Rest.Tables("COMS").Select("[USER] = 'DeviceTests'")
                r.Delete()
            Next
            Using s As New FileStream(Datei, FileMode.Create)
                Rest.WriteXml(s, XmlWriteMode.WriteSchema)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' The photometer's poll timer switched off (Cancel in the online window) while a tick lets the
    ''' pending messages run stays off after the tick.
    ''' </summary>
    <Fact>
    Public Sub PollTimerSwitchedOffDuringATickStaysOff()
        Dim f As frmUVIS = Verbunden()
        Try
            Auf(Sub()
                    f._Com1.Timer_On = True
                    f.BeginInvoke(Sub() f._Com1.Timer_On = False)
                    f._Com1.GetType.GetMethod("Uhr_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f._Com1, {Nothing, EventArgs.Empty})
                End Sub)
            Assert.False(Auf(Function() f._Com1.Timer_On))
        Finally
            Auf(Sub() f._Com1.Timer_On = False)
        End Try
    End Sub

    Private Shared Function Verbunden() As frmUVIS
        Dim f As frmUVIS = Main()
        Probe("cell=0", "absorbance=0")
        If Not Auf(Function() f.btnTrennen.Enabled) Then Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Return f
    End Function

    ''' <summary>The self-test window from its menu item.</summary>
    Private Shared Function Selbsttest(ByVal f As frmUVIS) As frmKennlinien
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Auf(Sub() f.mnWartung.PerformClick())
        Auf(Sub() t.Stop())
        Return Auf(Function() Application.OpenForms.OfType(Of frmKennlinien).First)
    End Function

    ''' <summary>
    ''' Runs a self-test step as the operator does: each time the message window asks with the
    ''' language text (section, key) of a Zellen entry, the sample is set to its values; a message
    ''' box (the print question) is answered by Frage, or No without one.
    ''' </summary>
    Private Shared Sub Fuehren(ByVal f As frmUVIS, ByVal Schritt As Action, ByVal Frage As Action(Of Form), ByVal ParamArray Zellen()() As String)
        Auf(Sub()
                Dim Zuletzt As String = String.Empty
                Dim Zelle As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler Zelle.Tick, Sub()
                                           For Each d As Form In Application.OpenForms.Cast(Of Form).ToList
                                               If d.GetType.Name = "MessageBoxForm" AndAlso d.Visible Then
                                                   If Frage IsNot Nothing Then Frage(d) Else d.Close()
                                               End If
                                           Next
                                           If Not f._MNMessage.Visible OrElse f._MNMessage.txtLabel.Text = Zuletzt Then Return
                                           Zuletzt = f._MNMessage.txtLabel.Text
                                           For Each z As String() In Zellen
                                               If Zuletzt = f._lang.GetLangVal(z(0), z(1)) Then Probe(z.Skip(2).ToArray)
                                           Next
                                       End Sub
                Zelle.Start()
                Try
                    Schritt()
                Finally
                    Zelle.Stop()
                End Try
            End Sub)
    End Sub

    ''' <summary>The protocol the self-test window keeps (saved as original file, printed).</summary>
    Private Shared Function Original(ByVal k As frmKennlinien) As String
        Return Auf(Function() k.GetType.GetField("OriginalData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(k).ToString)
    End Function

    ''' <summary>
    ''' The original of a wavelength check holds a line "Ref. WL n (reference nm) : found nm" for
    ''' each reference, the wavelength found within 1 nm of it (not at the search window's edge).
    ''' </summary>
    Private Shared Sub Gefunden(ByVal k As frmKennlinien, ByVal Referenzen As Double())
        Dim Zeilen As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(Original(k), "Ref\. WL (\d) \(([\d.,]+) nm\) : ([\d.,]+) nm")
        Assert.Equal(Referenzen.Length, Zeilen.Count)
        For Each z As Text.RegularExpressions.Match In Zeilen
            Dim Referenz As Double = Referenzen(CInt(z.Groups(1).Value) - 1)
            Assert.Equal(Referenz, Double.Parse(z.Groups(2).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture), 1)
            Assert.InRange(Double.Parse(z.Groups(3).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture), Referenz - 1, Referenz + 1)
        Next
    End Sub

    ''' <summary>The frames a stand-in device got so far (devices.log).</summary>
    Private Shared Function Befehle(ByVal Geraet As String) As String()
        Using Log As New FileStream(Path.Combine(Geraeteordner, "devices.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Return New StreamReader(Log).ReadToEnd.Split({vbLf}, StringSplitOptions.None).
                Where(Function(z) z.IndexOf(" " & Geraet & " ") = 12 And z.Contains(" < ")).Select(Function(z) z.Substring(z.IndexOf(" < ") + 3).Trim).ToArray
        End Using
    End Function

End Class
