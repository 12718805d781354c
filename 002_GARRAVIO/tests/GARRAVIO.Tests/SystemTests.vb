' The system dialogs of the main window: settings, log files, hash, GUID list, addresses
' (letter heads of the printouts), rights report, window arrangement and the info window.
<Collection("Programm")>
Public Class SystemTests

    ''' <summary>The open window of type F (a child window of the main window).</summary>
    Private Shared Function Fenster(Of F As Form)() As F
        ' Single throws when no window of type F is open or when more than one is, so each test
        ' must close the windows it opens before the next lookup.
        Return Auf(Function() Application.OpenForms.OfType(Of F).Single)
    End Function

    ''' <summary>Closes the window; a question (changes not saved ...) is answered as closing does.</summary>
    Private Shared Sub Schliessen(ByVal o As Form)
        ' The timer is started before Close, so a question raised while closing is handled. It is
        ' stopped right after, so it does not act on message boxes in later steps.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Auf(Sub() o.Close())
        Auf(Sub() t.Stop())
        ' Or evaluates both sides. A form shown modeless is disposed by Close, while a form shown
        ' with ShowDialog is only hidden, so either result counts as closed.
        Assert.True(o.IsDisposed Or Not o.Visible)
    End Sub

    ''' <summary>Answers the next message box with the button Knopf ("Yes", "OK" ...).</summary>
    Private Shared Sub Antworte(ByVal Knopf As String)
        ' The button is matched by its text with the & removed, so &No matches No. First throws if
        ' the message box has no such button.
        Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Knopf).PerformClick(), "MessageBoxForm")
    End Sub

    ''' <summary>Runs Schritt with the GUID applications (Hash, GUID menu) shown, as the settings do.</summary>
    Private Shared Sub MitGUIDAnwendungen(ByVal f As frmUVIS, ByVal Schritt As Action)
        ' The value is saved here and put back in Finally. A failing step then does not leave the
        ' menu changed for the other tests of the collection.
        Dim Vorher As Boolean = f._Software.ShowGUIDAnwendungen
        Auf(Sub()
                f._Software.ShowGUIDAnwendungen = True
                ' SetMenu must run after the flag changes, because the menu entries only follow
                ' the flag once the menu is rebuilt.
                f.SetMenu()
            End Sub)
        Try
            Schritt()
        Finally
            Auf(Sub()
                    f._Software.ShowGUIDAnwendungen = Vorher
                    f.SetMenu()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsSwitchTheGUIDApplicationsAndShowThemAgain()
        Dim f As frmUVIS = Main()
        Dim Vorher As Boolean = f._Software.ShowGUIDAnwendungen
        ' The first pass sets the opposite value and the second sets the starting value again. For
        ' Vorher = True the setting goes to False and then back to True.
        For Each Wert As Boolean In {Not Vorher, Vorher}
            Auf(Sub() f.mnAllgemeinEinstellungen.PerformClick())
            Dim d As frmEinstellungen = Fenster(Of frmEinstellungen)()
            Dim Texte As New List(Of String)
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
            Auf(Sub()
                    d.chkGUID_Anwendungen.Checked = Wert
                    d.cmdOK.PerformClick()
                End Sub)
            Auf(Sub() t.Stop())
            ' "Settings saved", and the menu is rebuilt from the new choice.
            Assert.NotEmpty(Texte)
            Assert.Equal(Wert, f._Software.ShowGUIDAnwendungen)
            ' And requires both entries to follow the setting. With Wert = False, a single entry
            ' left enabled still makes the result False, so the test only checks that not both are
            ' enabled.
            Assert.Equal(Wert, Auf(Function() f.mnHash.Enabled And f.mnGUID.Enabled))
            Schliessen(d)
            ' Shown again when the window opens anew.
            Auf(Sub() f.mnAllgemeinEinstellungen.PerformClick())
            ' A new window is looked up because d was closed. The checkbox shows the saved value
            ' only if it is read back when the window opens.
            d = Fenster(Of frmEinstellungen)()
            Assert.Equal(Wert, Auf(Function() d.chkGUID_Anwendungen.Checked))
            Schliessen(d)
        Next
    End Sub

    <Fact>
    Public Sub SettingsAreSavedWhileAnotherProgramHoldsTheLogFiles()
        Dim f As frmUVIS = Main()
        ' Neither the system log nor the error log can be written: the settings are saved all the same.
        Using Sys As New FileStream(f._Writer.Sys_Log_Path, FileMode.Append, FileAccess.Write, FileShare.None),
              Fehler As New FileStream(f._Writer.Error_Log_Path, FileMode.Append, FileAccess.Write, FileShare.None)
            Auf(Sub() f.mnAllgemeinEinstellungen.PerformClick())
            Dim d As frmEinstellungen = Fenster(Of frmEinstellungen)()
            Dim Texte As New List(Of String)
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
            Auf(Sub() d.cmdOK.PerformClick())
            Auf(Sub() t.Stop())
            ' The note "settings saved".
            Assert.Contains(Texte, Function(m) m.EndsWith(" " & f._lang.GetLangVal("General", "MessageBox Hinweis")))
            Schliessen(d)
        End Using
    End Sub

    <Fact>
    Public Sub LogWindowShowsTheSystemLog()
        Dim f As frmUVIS = Main()
        Auf(Sub() f.mnLOGFiles.PerformClick())
        Dim d As frmLOG = Fenster(Of frmLOG)()
        Auf(Sub() d.cmdSYS.PerformClick())
        Dim Text As String = Auf(Function() d.txtLOG.Text)
        ' The log the program writes as it runs: the start line of this run is in it.
        Assert.Matches(" V \d+(\.\d+)+ startup", Text)
        Assert.True(File.Exists(f._Writer.Sys_Log_Path))
        ' The environment log with the user's rights (clsWindowsSecurity) after it.
        Auf(Sub() d.cmdEnv.PerformClick())
        Text = Auf(Function() d.txtLOG.Text)
        Assert.Contains("App runs as Admin : ", Text)
        Schliessen(d)
    End Sub

    <Fact>
    Public Sub HashWindowShowsTheHashOfTheText()
        Dim f As frmUVIS = Main()
        MitGUIDAnwendungen(f, Sub()
                                  Auf(Sub() f.mnHash.PerformClick())
                                  Dim d As frmHash = Fenster(Of frmHash)()
                                  Auf(Sub()
                                          d.txtEingabe.Text = "abc"
                                          d.cmdOK.PerformClick()
                                      End Sub)
                                  ' The expected digest is fixed for the input abc, written as
                                  ' uppercase hex. Any change to the hash algorithm, the text
                                  ' encoding or the hex format breaks it.
                                  Assert.Equal("BA7816BF8F01CFEA414140DE5DAE2223B00361A396177A9CB410FF61F20015AD", Auf(Function() d.txtHash.Text))
                                  Schliessen(d)
                              End Sub)
    End Sub

    <Fact>
    Public Sub GUIDWindowFindsADocumentId()
        Dim f As frmUVIS = Main()
        ' The id is written before the window opens, so the search has an entry to select. Column
        ' 6 of the selected row is expected to hold the id.
        Dim Id As String = Auf(Function() f.WriteGUID("ReportWindowToClipboard", "SystemTests"))
        MitGUIDAnwendungen(f, Sub()
                                  Auf(Sub() f.mnGUID.PerformClick())
                                  Dim d As frmGUID = Fenster(Of frmGUID)()
                                  Auf(Sub()
                                          d.txtGUID.Text = Id
                                          d.cmdOK.PerformClick()
                                      End Sub)
                                  Assert.Equal(Id, Auf(Function() d.DataGrid2.SelectedRows(0).Cells(6).Value.ToString))
                                  Schliessen(d)
                              End Sub)
    End Sub

    <Fact>
    Public Sub AddressIsAddedSavedAndDeleted()
        Dim f As frmUVIS = Main()
        ' The tick count makes the name unique for each run, so an address left over from an
        ' earlier run cannot satisfy or spoil the checks.
        Dim Name As String = "Testlabor " & DateTime.Now.Ticks.ToString
        Auf(Sub() f.mnAdressen2.PerformClick())
        Dim d As frmAdressverwaltung = Fenster(Of frmAdressverwaltung)()
        Auf(Sub()
                d.cmdNewAddress.PerformClick()
                d.lstZ1L.Text = Name
                d.txtZ2.Text = "Probenweg 1"
                d.txtZ3.Text = "12345 Teststadt"
                d.chkNoLogo.Checked = True
                d.cmdSaveAddress.PerformClick()
            End Sub)
        Assert.Equal(Name, Auf(Function() d.lstZ1L.Text))
        ' The address file is read as windows-1252. The saved name must appear in it, not only in
        ' the list.
        Assert.Contains(Name, File.ReadAllText(f.Address_Path, System.Text.Encoding.GetEncoding("windows-1252")))
        ' An edit after the save is not saved: closing asks, and No keeps the window open.
        Auf(Sub()
                d.cmdBearbeiten.PerformClick()
                d.txtZ2.Text = "Probenweg 2"
                ' The answer is set up before Close, because closing with an unsaved edit asks a
                ' question. No cancels the close, so the window stays visible.
                Antworte("No")
                d.Close()
            End Sub)
        Assert.True(Auf(Function() d.Visible))
        Auf(Sub()
                ' Yes is set up before the click, because deleting asks for confirmation. The name
                ' must then be gone from both the list and the file.
                Antworte("Yes")
                d.cmdDeleteAddress.PerformClick()
            End Sub)
        Assert.DoesNotContain(Name, Auf(Function() d.lstZ1L.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray))
        Assert.DoesNotContain(Name, File.ReadAllText(f.Address_Path, System.Text.Encoding.GetEncoding("windows-1252")))
        Schliessen(d)
    End Sub

    <Fact>
    Public Sub CompanyNameIsChanged()
        Dim f As frmUVIS = Main()
        Dim Vorher As String = f._MN_User.Company_Name
        ' The first pass sets a test name and the second sets the company name back to its earlier
        ' value.
        For Each Name As String In {"Testlabor GmbH", Vorher}
            Auf(Sub() f.mnCompanyName.PerformClick())
            Dim d As frmCompany = Fenster(Of frmCompany)()
            Auf(Sub()
                    d.txtName.Text = Name
                    d.cmdGo.PerformClick()
                End Sub)
            Assert.True(d.IsDisposed)
            ' The name is expected to be stored trimmed, and the window disposed by the click on
            ' Go.
            Assert.Equal(Name.Trim, f._MN_User.Company_Name)
        Next
    End Sub

    <Fact>
    Public Sub RightsReportTestsTheFilesByWriting()
        Dim f As frmUVIS = Main()
        Auf(Sub() f.mnRightsReport.PerformClick())
        Dim d As frmAnzeige = Fenster(Of frmAnzeige)()
        Dim Text As String = Auf(Function() d.txtAnzeige.Text)
        Schliessen(d)
        ' The report must contain a line tested by actually writing, and no function may have
        ' failed.
        Assert.Contains(" : write (write test)", Text)
        Assert.DoesNotContain("(error in function)", Text)
    End Sub

    <Fact>
    Public Sub ArrangeCascadesTheScanWindowAndItsReport()
        Dim f As frmUVIS = Main()
        Auf(Sub()
                f.mnSimulateScan.PerformClick()
                f.mnBerichtOeffnen.PerformClick()
            End Sub)
        Dim b As frmBericht = Fenster(Of frmBericht)()
        Try
            ' The menu entry is expected to be enabled only while a scan window and its report are
            ' open.
            Assert.True(Auf(Function() f.mnFensterAnordnen.Enabled))
            Auf(Sub() f.mnFensterAnordnen.PerformClick())
            ' The two windows are expected at different positions after cascading.
            Assert.NotEqual(Auf(Function() f._Scan_Fenster.Location), Auf(Function() b.Location))
        Finally
            ' The cleanup runs in Finally, so the simulated scan and its windows are removed even
            ' when an assertion fails. IsSystem is set only around the call that deletes all
            ' scans.
            Auf(Sub()
                    b.Close()
                    f._Software.IsSystem = True
                    f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                    f._Software.IsSystem = False
                    If Not f._Scan_Fenster.IsDisposed Then f._Scan_Fenster.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ReportWindowPrintsAgainAfterAPrint()
        Dim f As frmUVIS = Main()
        Auf(Sub()
                f.mnSimulateScan.PerformClick()
                f.mnBerichtOeffnen.PerformClick()
            End Sub)
        Dim b As frmBericht = Fenster(Of frmBericht)()
        Try
            ' The print dialog is cancelled; the print button stays usable for the next print.
            Auf(Sub()
                    ' The handler is set up before the click, because the print dialog blocks the
                    ' click until it closes. Closing it cancels the print.
                    Beantworte(Of Form)(Sub(p) p.Close(), "DialogForm")
                    b.cmdDrucken.PerformClick()
                End Sub)
            Assert.True(Auf(Function() b.cmdDrucken.Enabled))
        Finally
            Auf(Sub()
                    b.Close()
                    f._Software.IsSystem = True
                    f.mnAlleScansLoeschen_Click(Nothing, EventArgs.Empty)
                    f._Software.IsSystem = False
                    If Not f._Scan_Fenster.IsDisposed Then f._Scan_Fenster.Close()
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub InfoWindowShowsTheVersion()
        Dim f As frmUVIS = Main()
        Dim Version As String = Nothing, Build As String = Nothing
        Auf(Sub()
                ' The handler is set up before the click, because the info window blocks the
                ' click. The labels are read before OK closes the window.
                Beantworte(Of frmInfo)(Sub(d)
                                           Version = d.Label9.Text
                                           Build = d.lbldatum.Text
                                           d.cmdOK.PerformClick()
                                       End Sub)
                f.mnInfo2.PerformClick()
            End Sub)
        ' The language text is escaped, so characters such as a dot in it are taken literally. The
        ' version must follow it after one space, for example 1.4.2.
        Assert.Matches("^" & System.Text.RegularExpressions.Regex.Escape(f._lang.GetLangVal("frmInfo", "Label9")) & " \d+(\.\d+)+$", Version)
        Assert.DoesNotContain("NV", Version)
        Assert.StartsWith("build ", Build)
        ' The click on OK must close the info window, not just leave it open.
        Assert.Empty(Auf(Function() Application.OpenForms.OfType(Of frmInfo).ToArray))
    End Sub

End Class
