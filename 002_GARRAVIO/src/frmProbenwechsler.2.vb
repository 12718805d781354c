' Keeps this form's settings in an XML file that is stored encrypted, and runs the form's
' lifecycle around them. Load builds buffers, paths and lists from the parent set through
' SetMyParent. Shown puts defaults in the controls, then either loads the file into them or
' creates it, and searches the ports. Every write follows the same path: the DataSet is saved as
' plain XML, then CryptIniFile reads that text back, encrypts it and overwrites the file;
' LoadSettings does the reverse and removes the plain file after reading. Closing can be refused
' during a pause or a measurement, and CleanUP saves the settings and releases references.
Imports System.IO
Imports System.ServiceProcess
Imports System.Media

Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button17 to Button24 get the same tooltips in Set_Text as cmdSuchen, cmdText, cmdPrint,
    ''' cmdOpenOffice, cmdExcel, cmdCopy, cmdOK and cmdStop, in that order. Button24 is disabled in
    ''' Load together with cmdStop.
    ''' </summary>
    Public WithEvents Button17 As System.Windows.Forms.Button
    Public WithEvents Button18 As System.Windows.Forms.Button
    Public WithEvents Button19 As System.Windows.Forms.Button
    Public WithEvents Button20 As System.Windows.Forms.Button
    Public WithEvents Button21 As System.Windows.Forms.Button
    Public WithEvents Button22 As System.Windows.Forms.Button
    Public WithEvents Button23 As System.Windows.Forms.Button
    Public WithEvents Button24 As System.Windows.Forms.Button
    Public WithEvents txtF3 As System.Windows.Forms.TextBox
    Public WithEvents txtF2 As System.Windows.Forms.TextBox
    Public WithEvents txtF1 As System.Windows.Forms.TextBox
    Public WithEvents txtF0 As System.Windows.Forms.TextBox
    Public WithEvents lblFormel As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lstKuevette As System.Windows.Forms.ComboBox
    Public WithEvents lstWellenlänge As System.Windows.Forms.ComboBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents lstMethode As System.Windows.Forms.ComboBox
    Public WithEvents txtBisProbe As System.Windows.Forms.TextBox
    Public WithEvents txtVonProbe As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Set_Text reads this box to choose Label13's caption. When it is checked, the caption names
    ''' an end value instead of a wavelength.
    ''' </summary>
    Public WithEvents chkLoadScanMethods As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Its text is saved under the "WL2" column and restored from it, next to lstWellenlänge, which
    ''' is saved under "WL".
    ''' </summary>
    Public WithEvents lstWL2 As System.Windows.Forms.ComboBox
    Public WithEvents lblWL2 As System.Windows.Forms.Label
    Public WithEvents lblStern As System.Windows.Forms.Label
    Public WithEvents cmdPause As System.Windows.Forms.Button

    ''' <summary>
    ''' The window is only stored here. Set_Text passes this form's title to it, and CleanUP clears
    ''' its Is_Locked flag before dropping the reference.
    ''' </summary>
    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            '************************************************************************************************
            'Beschreibung:      Online_Fenster-Eigenschaft
            'Parameter:         value   - Fensterreferenz
            'Rückgabewert:      -
            'Extras:            -
            '------------------------------------------------------------------------------------------------
            'Historie
            '   27.08.2012          Function created
            '************************************************************************************************
            OnlineFenster = value
        End Set
    End Property

    ''' <summary>
    ''' The value passed in is kept only when the parent's StopASStandard is set. Otherwise
    ''' StopAutosampler ends up False, whatever the caller asked for.
    ''' </summary>
    Friend WriteOnly Property Stop_Autosampler() As Boolean
        Set(ByVal value As Boolean)
            '************************************************************************************************
            'Beschreibung:      Stop_Autosampler-Eigenschaft
            'Parameter:         value   - Merker ob Autosampler angehalten werden soll
            'Rückgabewert:      -
            'Extras:            -
            '------------------------------------------------------------------------------------------------
            'Historie
            '   27.08.2012          Function created
            '************************************************************************************************
            StopAutosampler = value
            ' Overrides the assignment above. For example, Stop_Autosampler = True with
            ' StopASStandard False leaves StopAutosampler False.
            If MyParent._Software.StopASStandard = False Then StopAutosampler = False
        End Set
    End Property

    Private Sub CreateSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zur Erstellung einer Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' Builds a one-row table of defaults, writes it as XML and encrypts it. LoadSettings
            ' reads columns by position, so this column order (Time = 0 through NullPos = 17) is
            ' the order it expects.
            dtSettings = New DataTable()
            ' The invariant culture keeps the booleans and integers in the XML independent of the
            ' user's regional settings.
            dtSettings.Locale = CI

            ' Time and Depth are stored as strings because SaveSettings copies them straight from
            ' text boxes.
            dtSettings.Columns.Add("Time", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Depth", System.Type.GetType("System.String"))
            ' Null holds the zero-position choice: 0 left, 1 right, 2 the third option. The
            ' default of 2 matches rbtNULLTeller in LoadStandardSettings.
            dtSettings.Columns.Add("Null", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("Air", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Indicator", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Before", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("After", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Needle", System.Type.GetType("System.Boolean"))
            ' RinseSolution is 0 for rbtLinks and 1 for the other side, as SaveSettings writes it.
            dtSettings.Columns.Add("RinseSolution", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("From", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("To", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Unit", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Cell", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("WL", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("WL2", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("ICUMSA", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Method", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("NullPos", System.Type.GetType("System.String"))

            ' The table is put into a DataSet because DS_Save_XML and DS_Read_XML work on the
            ' DataSet. SaveSettings later writes this same DataSet again.
            dsSettings = New DataSet
            dsSettings.Locale = CI

            ' Exactly one row is created. SaveSettings and LoadSettings always work on Rows(0).
            drSettings = dtSettings.NewRow()

            drSettings.Item("Time") = "35"
            drSettings.Item("Depth") = "60"
            drSettings.Item("Null") = 2
            drSettings.Item("Air") = False
            drSettings.Item("Indicator") = True
            drSettings.Item("Before") = True
            drSettings.Item("After") = True
            drSettings.Item("Needle") = True
            drSettings.Item("RinseSolution") = 0
            drSettings.Item("From") = String.Empty
            drSettings.Item("To") = String.Empty
            drSettings.Item("Unit") = String.Empty
            drSettings.Item("Cell") = 0
            drSettings.Item("WL") = String.Empty
            drSettings.Item("WL2") = String.Empty
            drSettings.Item("ICUMSA") = String.Empty
            ' -1 stands for no method selected. LoadSettings turns it into
            ' lstMethode.SelectedIndex = -1.
            drSettings.Item("Method") = -1
            drSettings.Item("NullPos") = String.Empty

            dtSettings.Rows.Add(drSettings)
            dsSettings.Tables.Add(dtSettings)

            ' The plain XML goes to disk first. CryptIniFile then reads it back by path, so this
            ' call must come before the encryption.
            MyParent._Writer.DS_Save_XML(IniPath, dsSettings, System.Text.Encoding.GetEncoding("windows-1252"))

            CryptIniFile()
        Catch ex As Exception
            WriteError("Sub CreateSettings", ex)
        End Try
    End Sub

    Private Sub LoadStandardSettings()
        '************************************************************************************************
        'Beschreibung:      Standardwerte laden
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   25.04.2017          Function created
        '************************************************************************************************
        Try
            ' Fills the controls only and writes nothing to disk. Shown calls this before
            ' LoadSettings, so any value the file lacks, or a load that stops on an error, leaves
            ' these defaults in place.
            txtPumpzeit.Text = "40"
            txtEintauchen.Text = "60"
            rbtNULLTeller.Checked = True
            chkLuft.Checked = False
            chkLuftIndikator.Checked = True
            chkVor.Checked = True
            chkNach.Checked = True
            chkNadelspülen.Checked = True
            rbtLinks.Checked = True
            Me.txtVonProbe.Text = String.Empty
            Me.txtBisProbe.Text = String.Empty
            Me.lstEinheit.Text = String.Empty
            ' Index 0 is the first entry Load puts into lstKuevette. Load runs before Shown, so
            ' the list already has its items here.
            Me.lstKuevette.SelectedIndex = 0
            Me.lstWellenlänge.Text = String.Empty
            Me.lstWL2.Text = String.Empty
            Me.txtICUMSA.Text = String.Empty
            ' The zero position text starts at "1" here, although a newly created file stores an
            ' empty NullPos.
            Me.txtNullpos.Text = "1"
        Catch ex As Exception
            WriteError("Sub LoadStandardSettings", ex)
        End Try
    End Sub

    Private Sub SaveSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zum speichern der Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' Writes into the existing row, so CreateSettings or LoadSettings must have run
            ' before. CleanUP checks that dtSettings exists before calling this.
            drSettings = dtSettings.Rows(0)

            drSettings.Item("Time") = txtPumpzeit.Text
            drSettings.Item("Depth") = txtEintauchen.Text

            ' The value starts at 2 and is then overwritten by whichever side button is checked.
            ' For example, rbtNULLRechts checked gives 1, and neither side checked keeps 2.
            drSettings.Item("Null") = 2
            If rbtNULLLinks.Checked = True Then drSettings.Item("Null") = 0
            If rbtNULLRechts.Checked = True Then drSettings.Item("Null") = 1

            If chkLuft.Checked = True Then
                drSettings.Item("Air") = True
            Else
                drSettings.Item("Air") = False
            End If
            If chkLuftIndikator.Checked = True Then
                drSettings.Item("Indicator") = True
            Else
                drSettings.Item("Indicator") = False
            End If
            If chkVor.Checked = True Then
                drSettings.Item("Before") = True
            Else
                drSettings.Item("Before") = False
            End If
            If chkNach.Checked = True Then
                drSettings.Item("After") = True
            Else
                drSettings.Item("After") = False
            End If
            If chkNadelspülen.Checked = True Then
                drSettings.Item("Needle") = True
            Else
                drSettings.Item("Needle") = False
            End If
            ' Any state other than rbtLinks checked is saved as 1.
            If rbtLinks.Checked = True Then
                drSettings.Item("RinseSolution") = 0
            Else
                drSettings.Item("RinseSolution") = 1
            End If
            drSettings.Item("From") = txtVonProbe.Text
            drSettings.Item("To") = txtBisProbe.Text
            drSettings.Item("Unit") = lstEinheit.Text
            ' The selected index is stored rather than the text. -1, meaning no selection, is
            ' saved as it is.
            drSettings.Item("Cell") = lstKuevette.SelectedIndex
            drSettings.Item("WL") = lstWellenlänge.Text
            drSettings.Item("WL2") = lstWL2.Text
            drSettings.Item("ICUMSA") = txtICUMSA.Text
            drSettings.Item("Method") = lstMethode.SelectedIndex
            drSettings.Item("NullPos") = txtNullpos.Text

            ' LoadSettings deletes the file after reading it, so the file may be missing here. The
            ' check keeps the delete from failing in that case.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            ' dsSettings still contains dtSettings, so the row changed above is what gets written
            ' out.
            MyParent._Writer.DS_Save_XML(IniPath, dsSettings, System.Text.Encoding.GetEncoding("windows-1252"))

            CryptIniFile()
        Catch ex As Exception
            WriteError("Sub SaveSettings", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the plain XML at IniPath into encrypted text under the same path. It is called only
    ''' right after a plain save.
    ''' </summary>
    Private Sub CryptIniFile()
        '************************************************************************************************
        'Beschreibung:      INI-Datei verschlüsseln
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' The whole file is read into memory first, because the same path is deleted and
            ' rewritten below.
            Dim strDaten As String = MyParent._Writer.ReadText(IniPath, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If

            ' The encryptor works through its Set_Data and Get_Data properties: the text goes in,
            ' Encrypt runs, and the result is read back.
            MyParent._Encryptor.Set_Data = strDaten
            MyParent._Encryptor.Encrypt()
            strDaten = MyParent._Encryptor.Get_Data

            ' FileMode.Create writes the encrypted text as the whole new content of IniPath.
            MyParent._Writer.SaveText(strDaten, IniPath, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
        Catch ex As Exception
            WriteError("Sub CryptIniFile", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses CryptIniFile. It decrypts the file, writes the plain text back under the same path
    ''' so the path-based XML reader can parse it, reads it into a new DataSet, and then deletes the
    ''' file. An exception at any step ends the load there; controls not yet reached keep the values
    ''' from LoadStandardSettings.
    ''' </summary>
    Private Sub LoadSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zum Laden der Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' Without a file, nothing changes and the defaults stay in the controls.
            If Not File.Exists(IniPath) Then Exit Sub

            Dim strDaten As String = MyParent._Writer.ReadText(IniPath, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            MyParent._Encryptor.Set_Data = strDaten
            MyParent._Encryptor.Decrypt()
            strDaten = MyParent._Encryptor.Get_Data

            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            ' The decrypted XML replaces the encrypted file for a short time, only so DS_Read_XML
            ' can read it from IniPath.
            MyParent._Writer.SaveText(strDaten, IniPath, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

            ' Any earlier DataSet is disposed before a new one takes its place, so repeated loads
            ' do not keep old tables.
            If dsSettings IsNot Nothing Then
                dsSettings.Dispose()
                dsSettings = Nothing
            End If
            dsSettings = New DataSet
            dsSettings.Locale = CI

            Dim Coding As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")

            ' Called right before each read through the parent's writer.
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(IniPath, dsSettings, Coding)

            ' After this delete there is no settings file on disk until SaveSettings writes a new
            ' encrypted one, for example from CleanUP.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            dtSettings = dsSettings.Tables(0)

            ' Files written without the WL2, ICUMSA or NullPos column gain that column here with
            ' an empty value, so the reads below find it.
            If Not dtSettings.Columns.Contains("WL2") Then
                Dim dc As DataColumn = New DataColumn("WL2", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("WL2") = String.Empty
            End If

            If Not dtSettings.Columns.Contains("ICUMSA") Then
                Dim dc As DataColumn = New DataColumn("ICUMSA", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("ICUMSA") = String.Empty
            End If

            If Not dtSettings.Columns.Contains("NullPos") Then
                Dim dc As DataColumn = New DataColumn("NullPos", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("NullPos") = String.Empty
            End If

            ' The item reads that follow go by position. Their numbers follow the column order
            ' CreateSettings writes.
            drSettings = dtSettings.Rows(0)

            txtPumpzeit.Text = drSettings.Item(0).ToString
            txtEintauchen.Text = drSettings.Item(1).ToString

            ' 0 checks the left option, 1 the right and 2 the third. Any other number matches no
            ' case and leaves the radio buttons as the defaults set them.
            Dim inti As Integer = CInt(drSettings.Item(2))
            Select Case inti
                Case 0
                    rbtNULLLinks.Checked = True
                Case 1
                    rbtNULLRechts.Checked = True
                Case 2
                    rbtNULLTeller.Checked = True
            End Select

            If CBool(drSettings.Item(3)) Then
                chkLuft.Checked = True
            Else
                chkLuft.Checked = False
            End If
            If CBool(drSettings.Item(4)) Then
                chkLuftIndikator.Checked = True
            Else
                chkLuftIndikator.Checked = False
            End If
            If CBool(drSettings.Item(5)) Then
                chkVor.Checked = True
            Else
                chkVor.Checked = False
            End If
            If CBool(drSettings.Item(6)) Then
                chkNach.Checked = True
            Else
                chkNach.Checked = False
            End If
            If CBool(drSettings.Item(7)) Then
                chkNadelspülen.Checked = True
            Else
                chkNadelspülen.Checked = False
            End If
            ' 0 selects rbtLinks. Any other stored number selects rbtRechts.
            If CInt(drSettings.Item(8)) = 0 Then
                rbtLinks.Checked = True
            Else
                rbtRechts.Checked = True
            End If
            txtVonProbe.Text = drSettings.Item(9).ToString
            txtBisProbe.Text = drSettings.Item(10).ToString
            lstEinheit.Text = drSettings.Item(11).ToString
            ' An index outside the five cuvette entries throws. The Catch then stops the load
            ' here, and the controls after this line keep their defaults.
            lstKuevette.SelectedIndex = CInt(drSettings.Item(12))
            lstWellenlänge.Text = drSettings.Item(13).ToString
            lstWL2.Text = drSettings.Item(14).ToString
            txtICUMSA.Text = drSettings.Item(15).ToString

            ' The method index is read here but applied only after NullPos, once it has been
            ' checked against the current list.
            inti = CInt(drSettings.Item(16))

            txtNullpos.Text = drSettings.Item(17).ToString

            ' An index past the end of the list becomes -1. For example, a stored 7 with five
            ' methods gives -1, and any stored index with an empty list also gives -1. A stored -1
            ' passes the check unchanged.
            If inti <= lstMethode.Items.Count - 1 Then
                lstMethode.SelectedIndex = inti
            Else
                lstMethode.SelectedIndex = -1
            End If
        Catch ex As Exception
            WriteError("Sub LoadSettings", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the window may close. A pause always blocks closing; a running measurement
    ''' closes only after the user confirms, and the stop command is sent first.
    ''' </summary>
    Private Sub frmProbenwechsler_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '************************************************************************************************
        'Beschreibung:      Sub Event zum Beenden des Fensters
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   09.08.2017          Function created
        '   05.12.2017          Verhindern des Schliessens bei PauseType > -1
        '************************************************************************************************
        Dim strMeldung As String = String.Empty
        Dim rc As Integer
        Try
            ' A PauseType above -1 marks an active pause. The close is cancelled after the
            ' warning, and no question is asked.
            If MyParent._Software.PauseType > -1 Then
                strMeldung = MyParent._lang.GetLangVal("frmAutosampler", "PausenModus")
                MessageBox.Show(strMeldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If

            If MessungLäuft Then
                SystemSounds.Hand.Play()
                strMeldung = MyParent._lang.GetLangVal("frmProbenwechsler", "MessungLaeuft")
                strMeldung = strMeldung & " " & MyParent._lang.GetLangVal("General", "Abbrechen") & "?"
                rc = MessageBox.Show(strMeldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                ' Yes sends the stop and lets the close go ahead. Any other answer cancels the
                ' close and leaves the measurement running.
                If rc = vbYes Then
                    Send_Stop(9999)
                    e.Cancel = False
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Form_Closing", ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' Must be set before the form is shown, because Load reads the parent's batch list,
            ' result table and settings.
            MyParent = Value
        End Set
    End Property

    Private Sub frmProbenwechsler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '************************************************************************************************
        'Beschreibung:      Fenster vorbereiten: Puffer, Tabellen, Pfade, Listen und Texte
        'Parameter:         -
        'Rückgabewert:      -
        '************************************************************************************************
        Try
            ' Every DataSet and DataTable this form creates takes CI as its locale.
            CI = System.Globalization.CultureInfo.InvariantCulture
            ' cr holds a carriage return.
            cr = Chr(13)
            Protocol = New Text.StringBuilder
            SemikolonFile = New Text.StringBuilder
            ' Scan(0) takes the zero scan and Scan(1) the sample scan of the colour run.
            ReDim Scan(1)
            StandardMeasurement = New frmUVIS.StandardMeasurement
            ' Without a method from the list, the export keeps the default number 650.
            LeftMethod = New frmUVIS.MethodParameter
            LeftMethod.MethodNumber = "650"
            LeftMethod.Form = String.Empty
            ' -99 means no standard failed, so a stop asks for confirmation first.
            StandardFailedPos = -99
            ' The flush button shows the flush image, so its first press starts flushing.
            IsFlushButton = True
            NullPos = -1

            ' Both files sit in the ini folder under the parent's data path. IniPath is the file
            ' that all the settings methods read, write and delete.
            IniPath = frmUVIS.Data_Path & "\ini\autosampler.ini"
            ColorFavoritePath = frmUVIS.Data_Path & "\ini\favorites.xml"

            ' The parent's batch list is used directly, and its first table becomes SampleList.
            ' This needs MyParent to be set already.
            SampleDataset = MyParent.Batch_List
            SampleList = SampleDataset.Tables(0)

            ' The form's own export table is built first, and the parent's data table is then kept
            ' as ExportTable.
            CreateExTable()
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table

            ' The index order is read back as 10, 14, 20, 40 and 50 mm (MeasureScan).
            lstKuevette.Items.Clear()
            lstKuevette.Items.Add("10 mm")
            lstKuevette.Items.Add("14 mm")
            lstKuevette.Items.Add("20 mm")
            lstKuevette.Items.Add("40 mm")
            lstKuevette.Items.Add("50 mm")

            ' clsUnits fills lstEinheit and is disposed at the end of the Using block. The unit
            ' list has to be filled before LoadSettings sets lstEinheit.Text in Shown.
            Using Units As New clsUnits
                Units.SetMyParent = MyParent
                Units.Get_List = lstEinheit
            End Using

            Set_Text()

            ' The stop and pause controls start disabled, the progress bar is hidden and the
            ' status labels are empty.
            cmdStop.Enabled = False
            Button24.Enabled = False
            cmdPause.Enabled = False
            ProgressBar1.Visible = False
            lblResult.Text = String.Empty
            lblExt.Text = String.Empty
            lblEinheit.Text = String.Empty
            lblPos.Text = String.Empty
            lblProbe.Text = String.Empty
            lblStatus.Text = String.Empty
            lblMainStatus.Text = String.Empty
        Catch ex As Exception
            WriteError("Sub frmProbenwechsler_Load", ex)
        End Try
    End Sub

    Private Sub frmProbenwechsler_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '************************************************************************************************
        'Beschreibung:      Standardmodus, Einstellungen laden und Autosampler suchen
        'Parameter:         -
        'Rückgabewert:      -
        '************************************************************************************************
        Try
            ' Makes the setup below run only once, even if Shown is raised again.
            If IsActivated Then Exit Sub
            ' From here on the control handlers act, so the settings loaded below also set the
            ' dependent controls (zero position, rinse side, air reference).
            IsActivated = True

            ' Standard methods are the default mode; the handler loads the method list and the
            ' result table.
            chkLoadStandardMethods.Checked = True
            ' Factors and decimals of a typed method (F1 = 1: the result is the absorbance), no
            ' method chosen.
            ResetMethod()

            ' The defaults are shown first; a settings file then overrides them. Without a file
            ' one is created, so SaveSettings has a row to write to.
            LoadStandardSettings()
            If File.Exists(IniPath) Then
                LoadSettings()
            Else
                CreateSettings()
            End If

            ' The wait cursor covers the port listing and the search. It is reset after the Try
            ' block, so an error in the search cannot leave it on.
            Application.UseWaitCursor = True
            Me.Refresh()
            FillPortList()
            FindAutosampler()
        Catch ex As Exception
            WriteError("Sub frmProbenwechsler_Shown", ex)
        End Try
        Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Sets every caption from the parent's language table. As a Friend method it can run again
    ''' after a language change; it rereads chkLoadScanMethods each time so Label13 stays right.
    ''' </summary>
    Friend Sub Set_Text()
        '************************************************************************************************
        'Beschreibung:      Texte und ToolTips in der eingestellten Sprache setzen
        'Parameter:         -
        'Rückgabewert:      -
        '************************************************************************************************
        Try
            Me.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Me.Text")
            ' The result window shows this form's title. It gets the title only while it exists
            ' and is not disposed.
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Parent_Title = Me.Text
            End If

            GroupBox1.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "System")
            Label9.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "COMPort")
            Label3.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Pumpzeit")
            Label4.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Tauchtiefe")
            cmdInit.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "cmdInit")

            BoxNull.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "BoxNull")
            rbtNULLTeller.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "rbtNULLTeller")
            rbtNULLLinks.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "rbtNULLLinks")
            rbtNULLRechts.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "rbtNULLRechts")
            chkLuft.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "chkLuft")
            chkLuftIndikator.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "chkLuftIndikator")

            GroupBox3.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Spuelen")
            rbtLinks.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "rbtLinks")
            rbtRechts.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "rbtRechts")
            chkVor.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "chkVor")
            chkNach.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "chkNach")
            chkNadelspülen.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "chkNadelspuelen")

            GroupBox4.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Methode")
            chkLoadStandardMethods.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Standard")
            chkLoadColorMethods.Text = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            chkLoadMultiWLMethods.Text = MyParent._lang.GetLangVal("frmUVIS", "mnMulti")
            ' Labels end in " :", so a language entry of "Methode" shows as "Methode :".
            lblMethode.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Methode") & " :"
            Label1.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "PosVon") & " :"
            Label2.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "PosBis") & " :"
            ' In scan mode Label13 names the upper end, as chkLoadScanMethods_CheckedChanged sets it.
            If chkLoadScanMethods.Checked Then
                Label13.Text = MyParent._lang.GetLangVal("frmBericht", "End") & " :"
            Else
                Label13.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " :"
            End If
            lblWL2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " :"
            Label14.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Dezimalen") & " :"
            Label15.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Einheit") & " :"
            Label16.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Kuevette") & " :"

            GroupBox6.Text = MyParent._lang.GetLangVal("frmProbenwechsler", "Status")
            lblProbe2.Text = MyParent._lang.GetLangVal("General", "Probe") & " :"

            ' The buttons of GroupBox10 repeat those of GroupBox5 and get the same tooltips.
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            ToolTip1.SetToolTip(Button23, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            ToolTip1.SetToolTip(Button24, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            ToolTip1.SetToolTip(cmdPause, MyParent._lang.GetLangVal("frmProbenwechsler", "Pause"))
            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(Button14, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdHome, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdHome"))
            ToolTip1.SetToolTip(Button15, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdHome"))
            ToolTip1.SetToolTip(cmdSpülen, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdSpuelen"))
            ToolTip1.SetToolTip(Button16, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdSpuelen"))
            ToolTip1.SetToolTip(cmdSuchen, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdSuchen"))
            ToolTip1.SetToolTip(Button17, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdSuchen"))
            ToolTip1.SetToolTip(cmdText, MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII"))
            ToolTip1.SetToolTip(Button18, MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII"))
            ' The print tooltip joins two language entries with no separator between them.
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(Button19, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(Button20, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(Button21, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(Button22, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdStandard, MyParent._lang.GetLangVal("frmProbenwechsler", "Standard"))
            ToolTip1.SetToolTip(cmdInit, MyParent._lang.GetLangVal("frmProbenwechsler", "cmdInit"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current controls to the encrypted file, closes the port through ClearCom, detaches
    ''' linked windows and drops the form's data references.
    ''' </summary>
    Private Sub CleanUP()
        '************************************************************************************************
        'Beschreibung:      Einstellungen sichern, Schnittstelle schließen, Speicher freigeben
        'Parameter:         -
        'Rückgabewert:      -
        '************************************************************************************************
        Try
            ' dtSettings exists only after Shown, so a form that was never shown saves nothing.
            If dtSettings IsNot Nothing Then SaveSettings()

            ' Runs after the settings are saved, so a failure in ClearCom does not stop the save.
            ClearCom()

            ' The result table stays open with its rows; only the lock of this window is lifted.
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Is_Locked = False
            End If
            ' The reference is cleared even when the window is already disposed, so no code here
            ' touches it later.
            OnlineFenster = Nothing

            ' Colour and multi-wavelength windows opened from here go back to working alone.
            If FarbenFenster IsNot Nothing AndAlso Not FarbenFenster.IsDisposed Then
                FarbenFenster.Parent_Form = Nothing
            End If
            FarbenFenster = Nothing
            If MultiWLFenster IsNot Nothing AndAlso Not MultiWLFenster.IsDisposed Then
                MultiWLFenster.Parent_Form = Nothing
            End If
            MultiWLFenster = Nothing

            ' Only ExTable, dsSettings and dtColor are disposed. The other tables and DataSets,
            ' including ExportTable from the parent's manager, are only set to Nothing.
            ExRow = Nothing
            If ExTable IsNot Nothing Then
                ExTable.Dispose()
                ExTable = Nothing
            End If
            ExportRow = Nothing
            ExportTable = Nothing
            drSettings = Nothing
            ' Once dtSettings is Nothing, a second CleanUP call skips SaveSettings.
            dtSettings = Nothing
            If dsSettings IsNot Nothing Then
                dsSettings.Dispose()
                dsSettings = Nothing
            End If
            drStandards = Nothing
            dtStandards = Nothing
            dsStandards = Nothing
            drMultiWL = Nothing
            dtMultiWL = Nothing
            dsMultiWL = Nothing
            dvColor = Nothing
            If dtColor IsNot Nothing Then
                dtColor.Dispose()
                dtColor = Nothing
            End If
            SampleList = Nothing
            SampleDataset = Nothing
            Protocol = Nothing
            SemikolonFile = Nothing
            ' Scan is dropped along with the text buffers. Load creates all of them again the next
            ' time the form loads.
            Scan = Nothing
            Commands = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        ' Failures while logging are swallowed, so WriteError never throws into the Catch that
        ' called it.
        Try
            ' The logged text is "Form ", the form's Name, ", ", the caller, a line break and then
            ' the full exception text. The exception object is passed along as well.
            MyParent.WriteErrorM("Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs Dispose(True) and then stops finalization of this object. Any exception from either
    ''' call is swallowed by the empty Catch.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch : End Try
    End Sub

End Class
