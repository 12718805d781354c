' Settings dialog for the main frmUVIS window. Load copies values from the parent's settings
' objects and paths into the controls. Change handlers mark the form dirty and log who changed
' what, and OK checks the original-data folder and writes everything back to the parent.
' SetMyParent must be assigned before the form loads, since nearly every method reads MyParent.
' Two flags gate change tracking: IsSystem stays True until Load has filled the controls, and
' IsActivated turns True only in Shown, so setup assignments are not counted as edits. The
' database path is split into folder and file name at load and joined again on OK, while a
' language choice takes effect in the parent immediately.
Imports System.Environment
Imports System.IO
Imports GARRAVIO.frmUVIS


''' <summary>
''' Apart from the database file name, every value edited here lives on MyParent. Most are written
''' back only in cmdOK_Click. The exceptions are the language, the security level forced for
''' unauthenticated users and the visibility of the parent's ToolStripStatusLabel18, which change on
''' the parent at once.
''' </summary>
Friend Class frmEinstellungen
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Main window whose settings are edited. It is assigned through SetMyParent before Load, read
    ''' by almost every member and set to Nothing in CleanUP.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture, so number strings such as the NTU list entries and the button index in
    ''' error text do not depend on the user's regional settings.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = _
        System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' True until Load finishes filling the controls. While it is True, change handlers do not set
    ''' HasChanged, so loading values never counts as an edit.
    ''' </summary>
    Private IsSystem As Boolean = True
    ''' <summary>
    ''' Set while Set_Text refills lstSprache. The SelectedIndexChanged raised by the refill then
    ''' does not apply the language again or re-enter Set_Text.
    ''' </summary>
    Private LanguageChanges As Boolean = False
    ''' <summary>
    ''' Becomes True in the Shown event, which follows Load. Handlers that log or couple controls
    ''' exit early until then.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' File name part of the parent's database path. SeperateDatabaseName splits it off, and
    ''' cmdOK_Click appends it again to the edited folder.
    ''' </summary>
    Private Datenbankname As String = String.Empty
    ''' <summary>
    ''' Dirty flag checked on closing. Change handlers set it once IsSystem is False and IsActivated
    ''' is True; the end of Load and a successful OK clear it.
    ''' </summary>
    Private HasChanged As Boolean = False

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Asks whether to close when there are unsaved edits. Answering No cancels the close;
    ''' answering Yes closes without writing the control values back to the parent. If the close
    ''' goes ahead, the parent redraws the present scan when the scan window conditions below hold.
    ''' </summary>
    Private Sub frmEinstellungen_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' On a disposed form the whole check is skipped and e.Cancel is left as it came in.
            If Not IsDisposed Then
                Dim Result As Integer

                ' Only edits made after loading set HasChanged, so opening and closing the dialog
                ' without touching anything never prompts.
                If HasChanged Then
                    Dim msg As String
                    msg = MyParent._lang.GetLangVal("General", "SettingsNotSaved")
                    Result = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    ' MessageBox.Show returns a DialogResult, and comparing its integer value with
                    ' DialogResult.No detects the refusal.
                    If Result = DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                ' Redraws only when at least one scan exists, CheckOpenWindow("frmScan") returns
                ' more than -99, a scan is selected (PresentScan not -1) and that scan is not a
                ' lamp line.
                If MyParent.Get_Scans_Length > 0 AndAlso _
                    MyParent.CheckOpenWindow("frmScan") > -99 And MyParent._Scan_Values.PresentScan > -1 _
                    AndAlso MyParent._Scans(MyParent._Scan_Values.PresentScan).IsLampLine = False Then
                    MyParent.DrawScan(1, -99)
                End If

                ' Clears any earlier cancellation so the form closes.
                e.Cancel = False

            End If

        Catch ex As Exception
            WriteError("Sub frmEinstellungen_FormClosing", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the parent's lamp-test flag first, while MyParent is still set, then drops
    ''' references. Assigning Nothing to a Boolean field stores False, so all four flags end up
    ''' False. After this call, any member that touches MyParent throws into WriteError, whose own
    ''' Try swallows the failure.
    ''' </summary>
    Private Sub CleanUP()

        Try

            MyParent._Geraet.IstLampentest = False

            IsSystem = Nothing
            LanguageChanges = Nothing
            IsActivated = Nothing
            HasChanged = Nothing
            Datenbankname = String.Empty
            Datenbankname = Nothing

            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Public parameterless overload that runs Dispose(True) and suppresses finalization. Any
    ''' exception during disposal is discarded.
    ''' </summary>
    Public Overloads Sub Dispose()

        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' MyParent is still Nothing during construction. An error from InitializeComponent therefore
    ''' reaches WriteError, whose Try swallows the failed call to the parent.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Try
            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Must be assigned before the form is shown. Load, Set_Text and the handlers dereference
    ''' MyParent without checking it for Nothing.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property


    ''' <summary>
    ''' Builds "Form &lt;Name&gt;, &lt;Caller&gt;" plus a new line and the full exception text, and
    ''' passes it with the exception to the parent's WriteErrorM. Failures while reporting are
    ''' swallowed, so the Catch blocks that call this never throw in turn.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Dim Msg As String

        Try

            ' For example, a failure in Set_Text produces "Form " followed by this form's Name,
            ' then ", Sub Set_Text" and the exception text on the next line.
            Msg = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Msg, e)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reapplies every caption and tooltip from the parent's language table and rebuilds the
    ''' language list. Product-specific texts come from shared keys with placeholders: XXXXX is
    ''' replaced by the product name and YYYYY by the file pattern. For example, "ToolTip rbtNoXML"
    ''' becomes the rbtOOods tooltip with "*.ods" in place of YYYYY. Load calls this, and
    ''' lstSprache_SelectedIndexChanged calls it again after each language pick.
    ''' </summary>
    Private Sub Set_Text()

        Try

            Dim Sprachen() As String
            Dim Anzahl As Integer
            Dim Sprache As String
            Dim TipText As String = String.Empty

            ' Blocks lstSprache_SelectedIndexChanged while the list is cleared and refilled below.
            LanguageChanges = True
            Text = MyParent._lang.GetLangVal("frmEinstellungen", "Me.Text")
            ' Brand captions are fixed strings and are not looked up in the language table.
            GroupBox1.Text = "MS EXCEL"
            GroupBox2.Text = "OpenOffice"
            rbtOOods.Text = "OpenOffice *.ods"
            rbtOOXML.Text = "OpenOffice XML-Spreadsheet"
            chkOOAuto.Text = MyParent._lang.GetLangVal("frmEinstellungen", "AutoOpen")
            chkOOAuto.Text = chkOOAuto.Text.Replace("XXXXX", "OpenOffice")
            ' When the parent reports HasLibreOffice, that name replaces the one set above in the
            ' group, radio buttons, auto-open text and tooltips. Otherwise the earlier wording
            ' stays and only its tooltips are added.
            If MyParent._Office_Applications.HasLibreOffice Then
                GroupBox2.Text = "LibreOffice"
                rbtOOods.Text = "LibreOffice *.ods"
                rbtOOXML.Text = "LibreOffice XML-Spreadsheet"
                chkOOAuto.Text = MyParent._lang.GetLangVal("frmEinstellungen", "AutoOpen")
                chkOOAuto.Text = chkOOAuto.Text.Replace("XXXXX", "LibreOffice")
                TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtXML")
                TipText = TipText.Replace("XXXXX", "LibreOffice")
                ToolTip1.SetToolTip(rbtOOXML, TipText)
                TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtNoXML")
                TipText = TipText.Replace("XXXXX", "LibreOffice")
                TipText = TipText.Replace("YYYYY", "*.ods")
                ToolTip1.SetToolTip(rbtOOods, TipText)
            Else
                TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtXML")
                TipText = TipText.Replace("XXXXX", "OpenOffice")
                ToolTip1.SetToolTip(rbtOOXML, TipText)
                TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtNoXML")
                TipText = TipText.Replace("XXXXX", "OpenOffice")
                TipText = TipText.Replace("YYYYY", "*.ods")
                ToolTip1.SetToolTip(rbtOOods, TipText)
            End If
            GroupBox1.Text = "MS EXCEL"
            GroupBox3.Text = MyParent._lang.GetLangVal("frmEinstellungen", "GroupBox3")
            GroupBox5.Text = MyParent._lang.GetLangVal("frmEinstellungen", "GroupBox5")
            GroupBox8.Text = MyParent._lang.GetLangVal("frmEinstellungen", "Pathes")
            GroupBox10.Text = MyParent._lang.GetLangVal("frmEinstellungen", "GroupBox10")
            grbSecurity.Text = MyParent._lang.GetLangVal("frmEinstellungen", "grbSecurity")
            rbtHoch.Text = MyParent._lang.GetLangVal("frmEinstellungen", "rbtHoch")
            rbtNormal.Text = MyParent._lang.GetLangVal("frmEinstellungen", "rbtNormal")
            chkUseGUID.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkUseGUID")
            chkSpezialanwendungen.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkSpezialanwendungen")
            chkBio_Anwendungen.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkBio_Anwendungen")
            chkIQK_Anwendungen.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkIQK_Anwendungen")
            chkGUID_Anwendungen.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkGUID_Anwendungen")
            chkMail.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkMail")
            chkShowLISMessage.Text = MyParent._lang.GetLangVal("frmLIMS", "chkShowLISMessage")
            chkMeldungZeigen.Text = MyParent._lang.GetLangVal("General", "NichtZeigen2")
            chkStopStandard.Text = MyParent._lang.GetLangVal("frmEinstellungen", "chkStopStandard")
            rbtExcelXLS.Text = "MS EXCEL *.xls / *.xlsx"
            rbtEXCELXML.Text = "MS EXCEL XML-Spreadsheet"
            ' Same AutoOpen key as for chkOOAuto, with this group's product name substituted for
            ' XXXXX.
            chkEXCELAuto.Text = MyParent._lang.GetLangVal("frmEinstellungen", "AutoOpen")
            chkEXCELAuto.Text = chkEXCELAuto.Text.Replace("XXXXX", "MS EXCEL")

            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "Abbrechen"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdOK"))
            ToolTip1.SetToolTip(cmdPath, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdPath"))
            ToolTip1.SetToolTip(rbtHoch, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtHoch"))
            ToolTip1.SetToolTip(rbtNormal, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtNormal"))
            TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtXML")
            TipText = TipText.Replace("XXXXX", "MS EXCEL")
            ToolTip1.SetToolTip(rbtEXCELXML, TipText)
            TipText = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip rbtNoXML")
            TipText = TipText.Replace("XXXXX", "MS EXCEL")
            TipText = TipText.Replace("YYYYY", "*.xls/*.xlsx")
            ToolTip1.SetToolTip(rbtExcelXLS, TipText)

            lblScanPath.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblScanPath")
            lblOriginalPath.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblOriginalPath")
            lblDatenbankPfad.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblDatenbankPfad")
            lblBerichtPfad.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblBerichtPfad")
            lblExportDataPfad.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblExportDataPfad")
            lblGrafikPfad.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblGrafikPfad")
            lblLogoPfad.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblLogoPfad")
            lblMethodpath.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblMethodpath")
            lblStatistikPath.Text = MyParent._lang.GetLangVal("frmEinstellungen", "lblStatistikPath")

            ' Language names offered by the parent's language object, each added as one list entry
            ' in the order returned.
            Sprachen = MyParent._lang.LangList
            ' Keeps the selected language across the refill. If Sprache is no longer in LangList,
            ' lstSprache ends up with no selection.
            Sprache = lstSprache.Text

            ' Clearing the items also removes the selection, which the saved Sprache restores
            ' below.
            lstSprache.Items.Clear()
            For Anzahl = 0 To Sprachen.Length - 1
                lstSprache.Items.Add(Sprachen(Anzahl))
            Next

            lstSprache.Text = Sprache
            ' Language handling is re-enabled only after the selection has been restored.
            LanguageChanges = False

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shown follows Load, so handlers start reacting to user changes only from here on.
    ''' </summary>
    Private Sub frmEinstellungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        IsActivated = True
    End Sub

    ''' <summary>
    ''' Copies the parent's settings into the controls, enables controls according to user rights
    ''' and fixes the window size. Order matters: Set_Text must run before lstSprache.Text is
    ''' assigned, so the list already holds the languages. IsSystem is cleared only at the end, so
    ''' no assignment here marks the form dirty. If anything in the Try throws, the remaining steps,
    ''' including clearing IsSystem, are skipped, and later edits do not set HasChanged.
    ''' </summary>
    Private Sub frmEinstellungen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Size is set before the Try, with 12 pixels added to the height when the parent's
        ' Runs_On_Vista is False.
        Me.Width = 935
        Me.Height = 605
        If MyParent.Runs_On_Vista = False Then Me.Height += 12
        MyParent._MNMessage.Hide()

        Try

            ' Tooltip timings in milliseconds: half a second before showing, 100 between controls
            ' and five seconds visible.
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            Set_Text()
            GroupBox3.Enabled = True
            ' Security level, paths, GUID option and GroupBox10 are editable only for a user who
            ' is both authenticated and an administrator.
            If Not (MyParent._MN_User.Is_Authenticated And MyParent._MN_User.Is_Administrator) Then
                grbSecurity.Enabled = False
                GroupBox8.Enabled = False
                chkUseGUID.Enabled = False
                GroupBox10.Enabled = False
            Else
                grbSecurity.Enabled = True
                GroupBox8.Enabled = True
                chkUseGUID.Enabled = True
                GroupBox10.Enabled = True
            End If
            GroupBox5.Enabled = True
            ' An unauthenticated user gets normal security forced. The parent's IsSave is cleared
            ' at once, before OK, so the value read below is False as well.
            If Not MyParent._MN_User.Is_Authenticated Then
                rbtNormal.Checked = True
                rbtHoch.Enabled = False
                rbtNormal.Enabled = False
                MyParent._Software.IsSave = False
            End If

            ' Each checkbox mirrors one flag on the parent's software object, and IsSave selects
            ' between the two security radio buttons.
            With MyParent
                chkSpezialanwendungen.Checked = ._Software.ShowSpezialAnwendungen
                chkBio_Anwendungen.Checked = ._Software.ShowBioAnwendungen
                chkGUID_Anwendungen.Checked = ._Software.ShowGUIDAnwendungen
                chkIQK_Anwendungen.Checked = ._Software.ShowIQKAnwendungen
                chkMeldungZeigen.Checked = ._Software.ShowStartMessage
                chkMail.Checked = ._Software.MailIsAllowed
                If ._Software.IsSave Then
                    rbtHoch.Checked = True
                Else
                    rbtNormal.Checked = True
                End If
                chkStopStandard.Checked = ._Software.StopASStandard
                chkUseGUID.Checked = MyParent._Printer.UseGUID
            End With

            ' The start-message box is always shown unchecked and locked, overriding the value
            ' just loaded from ShowStartMessage. cmdOK_Click does not write it back.
            chkMeldungZeigen.Checked = False
            chkMeldungZeigen.Enabled = False

            ' Path boxes show the parent's current folders and start disabled. They change through
            ' the browse buttons, or by typing after an Alt-click has enabled them.
            txtScanPfad.Text = MyParent.Scan_Save_Path
            txtOriginalPfad.Text = MyParent.Original_Save_Path
            txtOriginalPfad.Enabled = False
            txtScanPfad.Enabled = False
            txtLogoPfad.Text = MyParent.Logo_Save_Path
            txtLogoPfad.Enabled = False
            txtExportDataPfad.Text = MyParent.Export_Data_Path
            txtExportDataPfad.Enabled = False
            txtBilderPfad.Text = MyParent.Graphic_Save_Path
            txtBilderPfad.Enabled = False
            txtBerichtPfad.Text = MyParent.Bericht_Save_Path
            txtBerichtPfad.Enabled = False
            txtMethods.Text = MyParent.Get_Method_Folder
            txtMethods.Enabled = False
            txtStatistikPath.Text = MyParent.Statistik_Save_Path
            txtStatistikPath.Enabled = False

            ' Fills txtDatenbankPfad with the folder part and keeps the file name in
            ' Datenbankname.
            SeperateDatabaseName()

            chkSpezialanwendungen.Enabled = True

            Dim Num As Integer

            ' Items are the strings 2 through 100, so list index i stands for the value i + 2.
            For Num = 2 To 100
                lstNTU.Items.Add(Num.ToString(CI))
            Next

            ' Selects the parent's language if it is among the entries. IsActivated is still
            ' False, so the change handler ignores this assignment.
            lstSprache.Text = MyParent.Language
            ' GetNTUBorder must lie between 2 and 100: for example, 5 gives index 3, the item "5".
            ' A value outside that range makes SelectedIndex throw, which ends Load in the Catch.
            lstNTU.SelectedIndex = MyParent._Geraet.GetNTUBorder - 2

            ' Without HasExcelOffice, the group is disabled, rbtEXCELXML is selected and auto-open
            ' is off. These are then the values OK stores.
            With MyParent
                If ._Office_Applications.HasExcelOffice Then
                    If ._Office_Applications.SaveOriginalExcelFormat Then
                        rbtExcelXLS.Checked = True
                    Else
                        rbtEXCELXML.Checked = True
                    End If
                    chkEXCELAuto.Checked = ._Office_Applications.StartExcelApplication
                Else
                    GroupBox1.Enabled = False
                    rbtExcelXLS.Checked = False
                    rbtEXCELXML.Checked = True
                    chkEXCELAuto.Checked = False
                End If

                ' HasOpenOffice and HasLibreOffice share one group and the same two parent
                ' settings.
                If ._Office_Applications.HasOpenOffice Or ._Office_Applications.HasLibreOffice Then
                    If ._Office_Applications.SaveOriginalOOFormat Then
                        rbtOOods.Checked = True
                    Else
                        rbtOOXML.Checked = True
                    End If
                    chkOOAuto.Checked = ._Office_Applications.StartOOApplication
                Else
                    GroupBox2.Enabled = False
                    rbtOOods.Checked = False
                    rbtOOXML.Checked = True
                    chkOOAuto.Checked = False
                End If
            End With

            chkShowLISMessage.Checked = MyParent._Software.ShowLISMessage
            ' All setup assignments are done; from here on, handler-triggered changes can mark the
            ' form dirty.
            HasChanged = False
            IsSystem = False

            ' Equal minimum and maximum sizes stop the user from resizing the window.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try

    End Sub

    Private Sub frmEinstellungen_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Refresh()
    End Sub

    Private Sub cmdPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath.Click
        ' Holding Alt alone while clicking unlocks all nine path boxes for typing before the
        ' folder dialog opens. Alt combined with another modifier does not match.
        If Control.ModifierKeys = Keys.Alt Then Enable()
        ' The number selects the fallback folder, dialog title and log text in GetFolder. Each
        ' browse button passes its own index from 0 to 8 together with its text box.
        GetFolder(0, txtOriginalPfad)
    End Sub

    Private Sub cmdPath2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath2.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(1, txtScanPfad)
    End Sub

    Private Sub cmdPath3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath3.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(2, txtExportDataPfad)
    End Sub

    Private Sub cmdPath4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath4.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(3, txtLogoPfad)
    End Sub

    Private Sub cmdPath5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath5.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(4, txtBilderPfad)
    End Sub

    Private Sub cmdPath6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath6.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(5, txtBerichtPfad)
    End Sub

    Private Sub cmdPath7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath7.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        ' Index 6 edits only the folder part of the database path; the file name stays in
        ' Datenbankname.
        GetFolder(6, txtDatenbankPfad)
    End Sub

    Private Sub cmdPath8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath8.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(7, txtMethods)
    End Sub

    Private Sub cmdPath9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath9.Click
        If Control.ModifierKeys = Keys.Alt Then Enable()
        GetFolder(8, txtStatistikPath)
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' Closing goes through FormClosing, which asks for confirmation when there are unsaved
        ' edits.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the original-data folder, logs path changes, then writes every control value back to
    ''' the parent and rejoins the database path. The form stays open afterwards: HasChanged is
    ''' cleared so a later close does not prompt, and the path boxes are locked again.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            Dim FehlerTitel As String
            FehlerTitel = MyParent._lang.GetLangVal("General", "MessageBox Fehler")

            ' An empty original path stops the save with an error message before anything has been
            ' written to the parent.
            If txtOriginalPfad.Text = String.Empty Then
                MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler13"), _
                FehlerTitel, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' A folder that does not exist is replaced by the originals folder under Data_Path.
            ' Only if that folder is missing too does the save stop.
            If Not Directory.Exists(txtOriginalPfad.Text) Then
                txtOriginalPfad.Text = Data_Path & "\originals"
                If Not Directory.Exists(txtOriginalPfad.Text) Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmEinstellungen", "Fehler14"), _
                    FehlerTitel, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If

            ' Change messages compare against the values still on the parent, so they must be
            ' built before the assignments below overwrite them.
            If txtOriginalPfad.Text <> MyParent.Original_Open_Path Then
                MyParent._Writer.Save_Message = "   --- original data path" & _
                                                " was changed from " & MyParent.Original_Open_Path & _
                                                                        " to " & txtOriginalPfad.Text
            End If

            If txtScanPfad.Text <> MyParent.Scan_Save_Path Then
                MyParent._Writer.Save_Message = "   --- scan data path" & _
                                                " was changed from " & MyParent.Scan_Save_Path & _
                                                                        " to " & txtScanPfad.Text
            End If

            ' The printer, software and office objects take the checkbox and radio states
            ' directly. The language is not set here because lstSprache_SelectedIndexChanged has
            ' already applied it.
            With MyParent
                ._Printer.UseGUID = chkUseGUID.Checked
                ._Software.MailIsAllowed = chkMail.Checked
                ._Software.ShowSpezialAnwendungen = chkSpezialanwendungen.Checked
                ._Software.ShowBioAnwendungen = chkBio_Anwendungen.Checked
                ._Software.ShowGUIDAnwendungen = chkGUID_Anwendungen.Checked
                ._Software.ShowIQKAnwendungen = chkIQK_Anwendungen.Checked
                ._Software.IsSave = rbtHoch.Checked
                ._Software.StopASStandard = chkStopStandard.Checked
                ._Software.ShowLISMessage = chkShowLISMessage.Checked

                With ._Office_Applications
                    .StartExcelApplication = chkEXCELAuto.Checked
                    .StartOOApplication = chkOOAuto.Checked
                    .SaveOriginalExcelFormat = rbtExcelXLS.Checked
                    .SaveOriginalOOFormat = rbtOOods.Checked
                End With

                ' The original folder feeds both save and open paths, and the scan folder feeds
                ' the save, open, import and export paths. The report folder also becomes the
                ' display save path.
                MyParent.Original_Save_Path = txtOriginalPfad.Text
                MyParent.Original_Open_Path = txtOriginalPfad.Text
                MyParent.Scan_Save_Path = txtScanPfad.Text
                MyParent.Scan_Open_Path = txtScanPfad.Text
                MyParent.Scan_Import_Path = txtScanPfad.Text
                MyParent.Scan_Export_Path = txtScanPfad.Text
                MyParent.Logo_Save_Path = txtLogoPfad.Text
                MyParent.Export_Data_Path = txtExportDataPfad.Text
                MyParent.Graphic_Save_Path = txtBilderPfad.Text
                MyParent.Bericht_Save_Path = txtBerichtPfad.Text
                MyParent.Anzeige_Save_Path = txtBerichtPfad.Text
                MyParent.Get_Method_Folder = txtMethods.Text
                MyParent.Statistik_Save_Path = txtStatistikPath.Text
            End With

            ' Rejoins folder and file name with exactly one backslash: "C:\Daten\" and "C:\Daten",
            ' each followed by "x.mdb", both give "C:\Daten\x.mdb".
            txtDatenbankPfad.Text = txtDatenbankPfad.Text.Trim
            If txtDatenbankPfad.Text.EndsWith("\", StringComparison.Ordinal) Then
                MyParent.Daten_Bank_Path = txtDatenbankPfad.Text + Datenbankname
            Else
                MyParent.Daten_Bank_Path = txtDatenbankPfad.Text + "\" + Datenbankname
            End If

            ' Parent menus are rebuilt after the software flags above have changed.
            MyParent.SetMenu()

            ' Turns the list index back into the border value, the inverse of the mapping in Load:
            ' index 3 stores 5.
            MyParent._Geraet.GetNTUBorder = lstNTU.SelectedIndex + 2
            MyParent._Writer.Save_Message = "   --- settings saved"
            HasChanged = False

            ' Locks the path boxes again in case an Alt-click had unlocked them.
            Disable()
            Dim msg As String
            msg = MyParent._lang.GetLangVal("frmLIMS", "SettingsSaved")
            MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies a newly picked language to the parent immediately rather than on OK. It sets the
    ''' language on the language object and the parent, logs it, refreshes this form's texts and
    ''' updates the parent's culture, protocol language and protocol preview. The handler does
    ''' nothing while Set_Text refills the list or before the form is shown.
    ''' </summary>
    Private Sub lstSprache_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSprache.SelectedIndexChanged

        If LanguageChanges Or IsActivated = False Then Exit Sub

        Try

            ' Only a non-empty text that is an entry of the list is applied.
            If lstSprache.Text <> String.Empty And lstSprache.Items.Contains(lstSprache.Text) Then
                MyParent._lang.Sprache = lstSprache.SelectedItem.ToString
                MyParent.Language = lstSprache.SelectedItem.ToString
                MyParent._Writer.Save_Message = "   --- language set to " & _
                                                                        lstSprache.SelectedItem.ToString
                ' Set_Text sets LanguageChanges, so its own reselection of the list does not
                ' re-enter this handler.
                Set_Text()
                MyParent.SetCulture()
                MyParent._Software.Protokollsprache = lstSprache.SelectedItem.ToString
                MyParent.Protocol_Preview()
            End If

            If Not IsSystem And IsActivated = True Then HasChanged = True

        Catch ex As Exception
            WriteError("Sub lstSprache_SelectedIndexChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs both when the high-security button is checked and when it is unchecked, so it handles
    ''' the switch in either direction. High security requires the parent's IsNTFS; without it, a
    ''' message is logged with code 2005 and normal security is selected instead. Switching shows or
    ''' hides the parent's ToolStripStatusLabel18 at once, before OK.
    ''' </summary>
    Private Sub rbtHoch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtHoch.CheckedChanged

        ' Skips the initial selection made in Load, so the status label keeps the state the parent
        ' gave it.
        If IsActivated = False Then Exit Sub

        Try

            Dim msg As String
            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed setting SoftwareSecurity to "

            If rbtHoch.Checked Then

                If Not MyParent._Software.IsNTFS Then
                    Dim msgA As String
                    msgA = MyParent._lang.GetLangVal("frmEinstellungen", "NoNTFS")
                    MyParent._Log_Writer.WriteLog(msgA, 4, 2005)
                    ' Falls back to normal security and exits before the status label or the HIGH
                    ' message is touched.
                    rbtNormal.Checked = True
                    Exit Sub
                End If

                msg = msg & "HIGH"
                MyParent._Writer.Save_Message = msg

                MyParent.ToolStripStatusLabel18.Visible = True
            Else
                msg = msg & "LOW"
                MyParent._Writer.Save_Message = msg
                MyParent.ToolStripStatusLabel18.Visible = False
            End If

            ' Only after Load and Shown is the change also written to the log with code 1085 and
            ' the form marked dirty.
            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Log_Writer.WriteLog(msg, 4, 1085)

            End If

        Catch ex As Exception
            WriteError("Sub rbtHoch_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Logs the mail-permission change under the current user name with code 1085 and marks the
    ''' form dirty. The value itself reaches the parent only in cmdOK_Click.
    ''' </summary>
    Private Sub chkMail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMail.CheckedChanged

        Try

            If IsActivated = False Then Exit Sub

            Dim msg As String

            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed setting AllowMail to "
            If chkMail.Checked Then
                msg = msg & "TRUE"
            Else
                msg = msg & "False"
            End If

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Log_Writer.WriteLog(msg, 4, 1085)
            End If

        Catch ex As Exception
            WriteError("Sub chkMail_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as chkMail_CheckedChanged, for the printer's GUID option.
    ''' </summary>
    Private Sub chkUseGUID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseGUID.CheckedChanged

        Try

            If IsActivated = False Then Exit Sub

            Dim msg As String

            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed setting UseGUID to "
            If chkUseGUID.Checked Then
                msg = msg & "TRUE"
            Else
                msg = msg & "False"
            End If

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Log_Writer.WriteLog(msg, 4, 1085)
            End If

        Catch ex As Exception
            WriteError("Sub chkUseGUID_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Selecting rbtExcelXLS checks and locks chkEXCELAuto; choosing the XML format unlocks it
    ''' again and keeps its current check state. Because the handler exits before Shown, the state
    ''' set in Load does not lock the box.
    ''' </summary>
    Private Sub rbtExcelXLS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtExcelXLS.CheckedChanged

        Try

            If IsActivated = False Then Exit Sub

            Dim msg As String
            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed setting Save_Excel_XLS to "
            If rbtExcelXLS.Checked Then
                chkEXCELAuto.Checked = True
                chkEXCELAuto.Enabled = False
                msg = msg & "TRUE"
            Else
                msg = msg & "FALSE"
                chkEXCELAuto.Enabled = True
            End If

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Log_Writer.WriteLog(msg, 4, 1085)
            End If

        Catch ex As Exception
            WriteError("Sub rbtExcelXLS_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same coupling as rbtExcelXLS_CheckedChanged, for rbtOOods and chkOOAuto.
    ''' </summary>
    Private Sub rbtOOods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtOOods.CheckedChanged

        Try

            If IsActivated = False Then Exit Sub

            Dim msg As String
            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed setting Save_OO_ODS to "
            If rbtOOods.Checked Then
                chkOOAuto.Checked = True
                chkOOAuto.Enabled = False
                msg = msg & "TRUE"
            Else
                msg = msg & "FALSE"
                chkOOAuto.Enabled = True
            End If

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Log_Writer.WriteLog(msg, 4, 1085)
            End If

        Catch ex As Exception
            WriteError("Sub rbtOOods_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other logging handlers, this one records the change as a save message on the
    ''' parent's writer rather than in the log, and only once loading is over.
    ''' </summary>
    Private Sub chkStopStandard_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStopStandard.CheckedChanged

        Try

            If IsActivated = False Then Exit Sub

            Dim msg As String

            msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed 'Stop Autosampler Standard' to "
            If chkStopStandard.Checked Then
                msg = msg & "True"
            Else
                msg = msg & "False"
            End If

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
                MyParent._Writer.Save_Message = msg
            End If

        Catch ex As Exception
            WriteError("Sub chkStopStandard_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the folder dialog for one of the nine path boxes and writes the chosen folder into
    ''' that box. Button picks the fallback start folder, dialog title and log wording. Cases 0 and
    ''' 1 fall back to the parent's saved original and scan folders, the others to the box's own
    ''' text. The message is recorded and the form marked dirty even when the dialog is cancelled.
    ''' </summary>
    Private Sub GetFolder(ByVal Button As Integer, _
                          ByRef Box As TextBox)

        Dim Pfad As String
        Dim Titel As String = String.Empty
        Dim msg As String

        ' The trimmed current text is the start folder when it names an existing directory.
        Pfad = Box.Text.Trim
        msg = " --- user " & MyParent._MN_User.User_Name & _
                                    " changed path "

        Try


            Select Case Button

                Case 0

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = MyParent.Original_Save_Path
                    Titel = lblOriginalPath.Text
                    msg = msg & "Original_Save_Path to "

                Case 1

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = MyParent.Scan_Save_Path
                    Titel = lblScanPath.Text
                    msg = msg & "Scan_Save_Path to "

                Case 2

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtExportDataPfad.Text
                    Titel = lblExportDataPfad.Text
                    msg = msg & "ExportDataPfad to "

                Case 3

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtLogoPfad.Text
                    Titel = lblLogoPfad.Text
                    msg = msg & "LogoPfad to "

                Case 4

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtBilderPfad.Text
                    Titel = lblGrafikPfad.Text
                    msg = msg & "BilderPfad to "

                Case 5

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtBerichtPfad.Text
                    Titel = lblBerichtPfad.Text
                    msg = msg & "BerichtPfad to "

                Case 6

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtDatenbankPfad.Text
                    Titel = lblDatenbankPfad.Text
                    msg = msg & "DatenbankPfad to "

                Case 7

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtMethods.Text
                    Titel = lblMethodpath.Text
                    msg = msg & "Methodpath to "

                Case 8

                    If Pfad = String.Empty Or Not System.IO.Directory.Exists(Pfad) Then _
                        Pfad = txtStatistikPath.Text
                    Titel = lblStatistikPath.Text
                    msg = msg & "StatistikPath to "


            End Select

            ' On cancel GetFolder2 returns the start folder, so for index 0 an empty box ends up
            ' holding Original_Save_Path.
            Box.Text = GetFolder2(Pfad, Titel)
            msg = msg & Box.Text

            MyParent._Writer.Save_Message = msg

            If Not IsSystem And IsActivated = True Then
                HasChanged = True
            End If

        Catch ex As Exception
            WriteError("Function GetFolder, Button = " & Button.ToString(CI), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the parent's folder dialog, titled with the translated "SFD" text and Titel and
    ''' starting at Pfad. Cancel or Abort returns Pfad trimmed, any other result returns the chosen
    ''' path trimmed, and an exception returns an empty string, which GetFolder then puts into the
    ''' text box.
    ''' </summary>
    Private Function GetFolder2(ByVal Pfad As String, _
                                ByVal Titel As String) As String

        Try

            Dim PathResult As frmUVIS.OpenPathResult

            PathResult = MyParent._Writer.GetFolder(MyParent._lang.GetLangVal("frmEinstellungen", "SFD") & " " & Titel, Pfad, True)
            If PathResult.Result = DialogResult.Cancel Or PathResult.Result = DialogResult.Abort Then Return Pfad.Trim
            Return PathResult.Path.Trim

        Catch ex As Exception
            WriteError("Function GetFolder2", ex)
            Return System.String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Splits the parent's database path at the last backslash: "C:\Daten\x.mdb" gives the folder
    ''' "C:\Daten" in the text box and "x.mdb" in Datenbankname. For a path with no backslash, index
    ''' is -1, so the whole path becomes the file name. Substring(0, -1) then throws, and the text
    ''' box keeps its previous text.
    ''' </summary>
    Private Sub SeperateDatabaseName()

        Try

            Dim s As String = MyParent.Daten_Bank_Path
            Dim index As Integer

            index = s.LastIndexOf("\", StringComparison.Ordinal)
            Datenbankname = s.Substring(index + 1)
            s = s.Substring(0, index)
            txtDatenbankPfad.Text = s
            txtDatenbankPfad.Enabled = False

        Catch ex As Exception
            WriteError("Sub SeperateDatabaseName", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Locks all nine path boxes. Load locks them one by one, and cmdOK_Click calls this after
    ''' saving.
    ''' </summary>
    Private Sub Disable()

        Try

            txtOriginalPfad.Enabled = False
            txtScanPfad.Enabled = False
            txtExportDataPfad.Enabled = False
            txtLogoPfad.Enabled = False
            txtBilderPfad.Enabled = False
            txtBerichtPfad.Enabled = False
            txtDatenbankPfad.Enabled = False
            txtMethods.Enabled = False
            txtStatistikPath.Enabled = False

        Catch ex As Exception
            WriteError("Sub Disable", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unlocks the nine path boxes for typing. It is reached only from a browse button clicked with
    ''' Alt held.
    ''' </summary>
    Private Sub Enable()

        Try

            txtOriginalPfad.Enabled = True
            txtScanPfad.Enabled = True
            txtExportDataPfad.Enabled = True
            txtLogoPfad.Enabled = True
            txtBilderPfad.Enabled = True
            txtBerichtPfad.Enabled = True
            txtDatenbankPfad.Enabled = True
            txtMethods.Enabled = True
            txtStatistikPath.Enabled = True

        Catch ex As Exception
            WriteError("Sub Enable", ex)
        End Try

    End Sub

    ''' <summary>
    ''' The plain handlers from here on only mark the form dirty after Load and Shown. Their
    ''' controls' values are read in cmdOK_Click.
    ''' </summary>
    Private Sub chkSpezialanwendungen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpezialanwendungen.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkBio_Anwendungen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBio_Anwendungen.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkGUID_Anwendungen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGUID_Anwendungen.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkIQK_Anwendungen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIQK_Anwendungen.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub rbtEXCELXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtEXCELXML.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkEXCELAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEXCELAuto.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub rbtNormal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtNormal.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkPrintHashCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub rbtOOXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtOOXML.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkOOAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOOAuto.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    Private Sub chkMeldungZeigen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMeldungZeigen.CheckedChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub

    ''' <summary>
    ''' The NTU selection is converted to the border value only in cmdOK_Click.
    ''' </summary>
    Private Sub lstNTU_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNTU.SelectedIndexChanged

        If Not IsSystem And IsActivated = True Then HasChanged = True

    End Sub


End Class
