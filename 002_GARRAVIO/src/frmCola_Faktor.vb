' Manages lot-specific factors for a phosphate-in-cola method. The user enters a name and four
' solution lot numbers. The code then measures a zero cuvette and one or two sample cuvettes on
' the connected photometer, and turns the mean extinction into a factor and its uncertainty. Each
' saved factor becomes a row in a DataSet that is read from and written back to an XML file at the
' parent's Phosphate_Path; rows are deleted by flagging them, not by removing them. A filtered
' DataView feeds the lot list, and every lookup uses dv.Item(lstLOTs.SelectedIndex), so list
' indexes must stay aligned with view rows. SetMyParent has to be assigned before the form loads,
' and handlers reacting to user edits stay inert until the Shown event sets IsActivated.
Imports System.Text
Imports System.Globalization
Friend Class frmCola_Faktor
#Region "Properties"
    ''' <summary>
    ''' Main form that supplies language strings, device, user, communication, printing and logging
    ''' objects. It is dereferenced almost everywhere, so it must be assigned through SetMyParent
    ''' before Load runs.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Online result window that receives one export row per measurement; CleanUp releases its lock
    ''' before dropping the reference.
    ''' </summary>
    Private OnlineFenster As frmOnline = Nothing
    ''' <summary>
    ''' Invariant culture, so factors and extinctions are written with a dot as decimal separator
    ''' whatever the system locale is; it is also used as the locale of the DataSet and DataTable.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Holds a single table of factor rows; ds.Tables(0) is the table every handler reads and
    ''' writes.
    ''' </summary>
    Private ds As DataSet = Nothing
    ''' <summary>
    ''' View over ds.Tables(0) that normally hides rows flagged as deleted; its row order defines
    ''' the order of lstLOTs.
    ''' </summary>
    Private dv As DataView = Nothing
    Private dt As DataTable = Nothing
    ''' <summary>
    ''' Row built by SaveExportDataset from ExportTable; it is handed to the online window and then
    ''' released.
    ''' </summary>
    Private ExportRow As DataRow = Nothing
    Private ExportTable As DataTable = Nothing
    Private ExTable As DataTable = Nothing
    ''' <summary>
    ''' Factor from the last Messen, or of the list row last selected; cmdSave stores it and
    ''' cmdSpeichern rounds it in place. Initialising a Double with Nothing gives 0.
    ''' </summary>
    Private Faktor As Double = Nothing
    ''' <summary>
    ''' Uncertainty of the factor, calculated in Messen together with Faktor and stored next to it
    ''' in each row.
    ''' </summary>
    Private dFaktor As Double = Nothing
    Private Zähler As Integer = Nothing
    ''' <summary>
    ''' Extinction per sample cell: index 0 holds the first reading, index 1 the second, which is
    ''' set to 0 when no duplicate is measured.
    ''' </summary>
    Private NullExtinktion As Double() = New Double(1) {}
    ''' <summary>
    ''' Largest relative difference between the two duplicate readings in percent, rounded to one
    ''' decimal; it is only reported when IstAbweichung is True.
    ''' </summary>
    Private Abweichung As Double = Nothing

    ''' <summary>
    ''' Measurement protocol text, created in SetMyParent. Messen appends to it each time and only
    ''' CleanUp empties it, so several measurements in one session accumulate in the printed
    ''' protocol.
    ''' </summary>
    Private Messprotokoll As StringBuilder = Nothing
    ''' <summary>
    ''' Method parameters filled in by the constructor: the wavelength goes to GoToW and into the
    ''' reports, and range and formula are preset in the method save dialog.
    ''' </summary>
    Private Wellenlänge As String = String.Empty
    Private MinKonz As String = String.Empty
    Private MaxKonz As String = String.Empty
    ''' <summary>
    ''' Cuvette code read back after the zero cuvette is inserted; Messen only continues when it
    ''' equals "10".
    ''' </summary>
    Private FirstCuvette As String = String.Empty
    Private Methodenformel As String = String.Empty
    ''' <summary>
    ''' Path of the XML file holding all factor rows; it is taken from the parent in SetMyParent.
    ''' </summary>
    Private DatenPfad As String = String.Empty
    ''' <summary>
    ''' False from a successful measurement until cmdSave stores it; FormClosing warns while it is
    ''' False.
    ''' </summary>
    Private NewMethodIsSaved As Boolean = True
    Private IstAbweichung As Boolean = False
    ''' <summary>
    ''' Stays False until the Shown event, so SelectedIndexChanged, TextChanged and CheckedChanged
    ''' events raised during Load do nothing.
    ''' </summary>
    Private IsActivated As Boolean = False
#End Region
    ''' <summary>
    ''' Must be assigned before a measurement, since SaveExportDataset and CleanUp both dereference
    ''' the online window.
    ''' </summary>
    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            OnlineFenster = value
        End Set
    End Property
    ''' <summary>
    ''' Asks the user to keep the form open while an unsaved factor exists. Otherwise it persists
    ''' the dataset and restarts the barcode reader that Messen stopped.
    ''' </summary>
    Private Sub frmCola_Faktor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If (Not Me.IsDisposed) Then
                ' Statusbarbeschriftung Online-Fenster entfernen
                MyParent.ToolStripStatusLabel4.Text = "0 Byte"
                Dim S As String = String.Empty
                ' Answering Yes cancels the close and focuses cmdSave so the factor can be stored;
                ' No discards the measured factor and the close continues.
                If NewMethodIsSaved = False Then
                    System.Media.SystemSounds.Question.Play()
                    S = MyParent._lang.GetLangVal("frmCola_Faktor", "FactorSaved")
                    Dim Result As Integer = MessageBox.Show(S, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If Result = System.Windows.Forms.DialogResult.Yes Then
                        ' not closing the form
                        e.Cancel = True
                        cmdSave.Focus()
                        Exit Sub
                    End If
                End If
                ' Additions and deletion flags live only in memory until here: every close that is
                ' not cancelled rewrites the XML file from ds.
                SaveDataset()
                ' Barcodeleser wieder starten
                If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                    S = MyParent._Com1.StartBarCode
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmCola_Faktor_FormClosing", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Public Dispose that forwards to Dispose(True) and suppresses finalisation; any exception
    ''' from disposal is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Disposes the tables and the view, unlocks the online window and clears every reference and
    ''' field. Afterwards MyParent and OnlineFenster are Nothing, so no handler that uses them can
    ''' work.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If ExTable IsNot Nothing Then ExTable.Dispose()
            ExTable = Nothing
            If dv IsNot Nothing Then dv.Dispose()
            dv = Nothing
            If dt IsNot Nothing Then dt.Dispose()
            dt = Nothing
            If ds IsNot Nothing Then ds.Dispose()
            ds = Nothing
            ExportRow = Nothing
            If ExportTable IsNot Nothing Then ExportTable.Dispose()
            ExportTable = Nothing
            ' If OnlineFenster was never assigned, this throws, and the Catch logs it and skips
            ' all resets that follow.
            OnlineFenster.Is_Locked = False
            OnlineFenster = Nothing
            NullExtinktion = Nothing
            NullExtinktion = Nothing
            ' Empties the builder's content before the reference itself is dropped.
            Messprotokoll.Remove(0, Messprotokoll.Length)
            Messprotokoll = Nothing
            CI = Nothing
            MyParent = Nothing
            Faktor = Nothing
            dFaktor = Nothing
            Zähler = Nothing
            Abweichung = Nothing

            Wellenlänge = String.Empty
            MinKonz = String.Empty
            MaxKonz = String.Empty
            FirstCuvette = String.Empty
            Methodenformel = String.Empty
            DatenPfad = String.Empty

            Wellenlänge = Nothing
            MinKonz = Nothing
            MaxKonz = Nothing
            FirstCuvette = Nothing
            Methodenformel = Nothing
            DatenPfad = Nothing
            NewMethodIsSaved = Nothing
            IstAbweichung = Nothing

            IsActivated = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes any existing file and then writes ds including its schema, so a later DS_Read_XML
    ''' restores the column types; errors are logged, not rethrown.
    ''' </summary>
    Private Sub SaveDataset()
        Try
            If System.IO.File.Exists(DatenPfad) Then
                System.IO.File.Delete(DatenPfad)
            End If
            ds.WriteXml(DatenPfad, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            WriteError("Sub SaveDataset", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Load selects the last list entry before this event runs, so that selection does not fill the
    ''' text boxes; only later selections do.
    ''' </summary>
    Private Sub frmCola_Faktor_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsActivated = True
    End Sub
    ''' <summary>
    ''' Presets the fixed method parameters used in measurement, reports and the save dialog.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Try
            'Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()
            'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Wellenlänge = "720"
            MinKonz = "1"
            MaxKonz = "100"
            FirstCuvette = "0"
            Methodenformel = "H3PO4"
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Setter wires the form to its parent and creates the per-form state: the export table, the
    ''' data file path, an empty protocol builder and an empty DataSet with invariant locale. It
    ''' must run before Load.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ExTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            DatenPfad = MyParent.Phosphate_Path
            Messprotokoll = New StringBuilder(50000)
            ds = New DataSet
            ds.Locale = CI
            NullExtinktion.Initialize()
        End Set
    End Property
    ''' <summary>
    ''' Prefixes the form and caller names and forwards to the parent's error writer. Its own
    ''' failures are swallowed so that logging never throws out of the callers' Catch blocks.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrMsg As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(ErrMsg, e)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sets every button and input to its idle state. It then loads the saved factor rows, or
    ''' creates an empty table, and builds the filtered view and list. Only authenticated
    ''' administrators get the delete button and the option to browse all methods.
    ''' </summary>
    Private Sub frmCola_Faktor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Width = 580
        Me.Height = 320
        Try
            cmdLöschen.Enabled = False
            cmdFaktorMessen.Enabled = False
            cmdPrint.Enabled = False
            cmdSave.Enabled = False
            cmdNeu.Enabled = True
            cmdSpeichern.Enabled = False
            cmdCopy.Enabled = False
            lstLOTs.Enabled = False
            txtName.Enabled = False
            txt2a.Enabled = False
            txt2b.Enabled = False
            txt3.Enabled = False
            txt4.Enabled = False
            chkAlle.Enabled = False
            ProgressBar1.Visible = False
            Set_Text()
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            If System.IO.File.Exists(DatenPfad) Then
                ' The existing file is read with the Windows-1252 encoding through the parent's
                ' writer, after its XML counter is reset.
                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(DatenPfad, ds, System.Text.Encoding.GetEncoding("windows-1252"))
            Else
                CreateDataset()
            End If
            ' Default filter hides soft-deleted rows; chkAlle_CheckedChanged switches between this
            ' filter and none.
            dv = New DataView(ds.Tables(0))
            dv.RowFilter = "[deleted] = False"
            chkDoppel.Checked = True
            ' VB's And evaluates both properties; both must be True to enable the administrator
            ' controls.
            If MyParent._MN_User.Is_Administrator = True And MyParent._MN_User.Is_Authenticated = True Then
                chkAlleMethoden.Enabled = True
                cmdLöschen.Enabled = True
            Else
                chkAlleMethoden.Enabled = False
                cmdLöschen.Enabled = False
            End If
            ' Selecting the last entry raises SelectedIndexChanged, but that returns at once
            ' because IsActivated is still False here.
            If dv.Count > 0 Then
                FillList()
                lstLOTs.SelectedIndex = lstLOTs.Items.Count - 1
            End If
        Catch ex As Exception
            WriteError("Sub frmCola_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies localized captions and tooltips and passes the window title to the online window
    ''' when it is still alive.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = "MN - UV/VIS - " & MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text")
            If OnlineFenster IsNot Nothing Then
                If Not OnlineFenster.IsDisposed Then
                    OnlineFenster.Parent_Title = Me.Text
                End If
            End If
            Me.ToolTip1.SetToolTip(Me.cmdCopy, MyParent._lang.GetLangVal("frmCola_Faktor", "ToolTipCopy"))
            Me.ToolTip1.SetToolTip(Me.cmdFaktorMessen, MyParent._lang.GetLangVal("frmStatistik", "Messen"))
            Me.ToolTip1.SetToolTip(Me.cmdNeu, MyParent._lang.GetLangVal("frmCola_Faktor", "NewLOT"))
            Me.ToolTip1.SetToolTip(Me.cmdPrint, MyParent._lang.GetLangVal("frmCola_Faktor", "ToolTipPrint"))
            Me.ToolTip1.SetToolTip(Me.cmdSave, MyParent._lang.GetLangVal("frmMultiWL", "cmdSaveToDB"))
            Me.ToolTip1.SetToolTip(Me.cmdLöschen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDeleteDBRow"))
            Me.ToolTip1.SetToolTip(Me.cmdSpeichern, MyParent._lang.GetLangVal("frmStatistik", "MSpeichern"))
            Me.lblFaktor.Text = MyParent._lang.GetLangVal("General", "Faktor") & " :"
            Me.chkAlle.Text = MyParent._lang.GetLangVal("frmCola", "chkAlle")
            chkAlleMethoden.Text = MyParent._lang.GetLangVal("frmCola", "RadioButton2")
            chkDoppel.Text = MyParent._lang.GetLangVal("General", "Doppelbestimmung")
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Soft-deletes the selected row: it records the user, sets the deleted flag, logs the action
    ''' and keeps the list in step with the view.
    ''' </summary>
    Private Sub cmdLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLöschen.Click
        Try
            If lstLOTs.SelectedIndex > -1 Then
                Dim ReportMessage As String = MyParent._lang.GetLangVal("frmMethodCenter", "DeleteDatabaseRow")
                Dim Result As Integer = MessageBox.Show(ReportMessage, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If Result = System.Windows.Forms.DialogResult.Yes Then
                    ' The name is read before the flag is set, because once flagged the row may
                    ' leave the filtered view and the index would then point elsewhere.
                    ReportMessage = "frmCola : User " & MyParent._MN_User.User_Name & " deleted method " & dv.Item(lstLOTs.SelectedIndex).Row("Name").ToString
                    MyParent._Writer.Save_Message = ReportMessage
                    dv.Item(lstLOTs.SelectedIndex).Row("deletedBy") = MyParent._MN_User.User_Name
                    dv.Item(lstLOTs.SelectedIndex).Row("deleted") = True
                    ' With the default filter the flagged row drops out of dv immediately, so
                    ' dv.Count falls below the item count and the entry is removed from the list.
                    ' With chkAlle checked the filter is empty, the counts stay equal and the
                    ' entry remains.
                    If dv.Count < lstLOTs.Items.Count Then
                        lstLOTs.Items.RemoveAt(lstLOTs.SelectedIndex)
                    End If
                    MyParent._Log_Writer.WriteLog(ReportMessage, EventLogEntryType.Warning, 1095)
                    ' After a deletion the last remaining entry is selected, or the name box is
                    ' cleared when the list is empty.
                    If lstLOTs.Items.Count = 0 Then
                        txtName.Text = String.Empty
                    Else
                        txtName.Text = lstLOTs.Items.Item(lstLOTs.Items.Count - 1).ToString
                        lstLOTs.SelectedIndex = lstLOTs.Items.Count - 1
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdLöschen_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prints the report of the selected row; holding Ctrl while clicking passes True to
    ''' Print_Protocol. Nothing is printed when no row is selected.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrint.Click
        Try
            Dim ReportMessage As String = GetMethodText()
            If ReportMessage <> String.Empty Then
                If Control.ModifierKeys = Keys.Control Then
                    ' alle Elemente
                    MyParent.Print_Protocol(ReportMessage, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), True)
                Else
                    ' nur letztes Element
                    MyParent.Print_Protocol(ReportMessage, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), False)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the same report as cmdPrint to the clipboard; it does nothing when no row is
    ''' selected.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCopy.Click
        Try
            Dim ReportMessage As String = GetMethodText()
            If ReportMessage <> String.Empty Then
                Clipboard.SetText(ReportMessage)
            End If
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new lot entry: it proposes the current date string as name, clears and unlocks the
    ''' four lot fields and allows one measurement.
    ''' </summary>
    Private Sub cmdNeu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNeu.Click
        txtName.Text = MyParent.Get_Date_String()
        txt2b.Enabled = True
        txt2a.Enabled = True
        txt4.Enabled = True
        txt3.Enabled = True
        txt2b.Text = String.Empty
        txt2a.Text = String.Empty
        txt4.Text = String.Empty
        txt3.Text = String.Empty
        txtName.Enabled = True
        cmdFaktorMessen.Enabled = True
        cmdNeu.Enabled = False
    End Sub
    ''' <summary>
    ''' Appends the last measured factor as a new row, logs its creation, refreshes the list and
    ''' selects the new entry. It then allows the method to be saved through cmdSpeichern.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Try
            txt2b.Enabled = False
            txt2a.Enabled = False
            txt4.Enabled = False
            txt3.Enabled = False
            Dim MyRow As DataRow = ds.Tables(0).NewRow
            ' Index is the count of all rows, flagged ones included; a table holding three rows,
            ' one of them deleted, gives the new row Index 3.
            MyRow.Item("Index") = ds.Tables(0).Rows.Count
            MyRow.Item("Name") = txtName.Text.Trim()
            MyRow.Item("LOT_2a") = txt2a.Text.Trim()
            MyRow.Item("LOT_2b") = txt2b.Text.Trim()
            MyRow.Item("LOT_3") = txt3.Text.Trim()
            MyRow.Item("LOT_4") = txt4.Text.Trim()
            ' Faktor and dFaktor are the values Messen left in the fields, so this handler depends
            ' on a preceding successful measurement.
            MyRow.Item("Faktor") = Faktor
            MyRow.Item("dFaktor") = dFaktor
            MyRow.Item("Photometer") = MyParent._Geraet.Seriennummer
            MyRow.Item("CreatedBy") = MyParent._MN_User.User_Name
            MyRow.Item("Created") = MyParent.Get_Date_String() & " " & MyParent.Get_Time_String()
            MyRow.Item("deleted") = False
            Dim ReportMessage As String = "frmCola : User " & MyParent._MN_User.User_Name & " created method " & txtName.Text.Trim()
            MyParent._Writer.Save_Message = ReportMessage
            MyParent._Log_Writer.WriteLog(ReportMessage, EventLogEntryType.Warning, 1090)
            ' The row exists only in memory until FormClosing calls SaveDataset.
            ds.Tables(0).Rows.Add(MyRow)
            FillList()
            ' Since the row is appended and is not flagged, FillList puts it last, so the last
            ' index selects it.
            lstLOTs.SelectedIndex = lstLOTs.Items.Count - 1
            cmdNeu.Enabled = True
            cmdSave.Enabled = False
            cmdSpeichern.Enabled = True
            NewMethodIsSaved = True
        Catch ex As Exception
            WriteError("Sub cmdSave_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Validates the inputs, blocks the parent's disconnect controls during the measurement and
    ''' runs Messen. It enables saving only if Messen succeeds.
    ''' </summary>
    Private Sub cmdFaktorMessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFaktorMessen.Click
        Dim StartPause As Boolean = False
        Dim Gemessen As Boolean = False
        Try
            ' alle Felder eingegeben ?
            If CheckTextBox(txtName) = False Then Exit Sub
            If CheckTextBox(txt2a) = False Then Exit Sub
            If CheckTextBox(txt2b) = False Then Exit Sub
            If CheckTextBox(txt3) = False Then Exit Sub
            If CheckTextBox(txt4) = False Then Exit Sub
            ' Pause bei automatischem Shakeeinschalten
            If MyParent.btnTrennen.Enabled = True Then
                ' StartPause remembers that the parent's controls were disabled here, so only this
                ' handler re-enables them.
                StartPause = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If
            ' Deviation state is reset so that the values from a previous duplicate measurement
            ' cannot leak into this one.
            IstAbweichung = False
            Abweichung = 0.0
            If Messen() = True Then
                cmdSave.Enabled = True
                cmdCopy.Enabled = True
                Gemessen = True
                NewMethodIsSaved = False
            Else
                cmdSave.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub cmdFaktorMessen_Click", ex)
        End Try
        ' This block runs after success, failure and caught exceptions alike. After a success the
        ' measure button stays disabled until cmdNeu re-enables it.
        cmdFaktorMessen.Enabled = Not Gemessen
        ProgressBar1.Visible = False
        Application.UseWaitCursor = False
        ' Pause aufheben bei automatischem Shakeausschalten
        If StartPause = True Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Rounds the factor by magnitude and opens the method save dialog, prefilled and mostly locked
    ''' with this method's fixed parameters.
    ''' </summary>
    Private Sub cmdSpeichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSpeichern.Click
        Try
            Using SaveForm As New frmSaveMethod
                SaveForm.SetMyParent = MyParent
                ' Decimals shrink as magnitude grows: 7.12345 becomes 7.123, 72.3456 becomes
                ' 72.35, 123.456 becomes 123.5 and 1234.56 becomes 1235.
                If Math.Abs(Faktor) < 10 Then
                    Faktor = Math.Round(Faktor, 3)
                End If
                If Math.Abs(Faktor) >= 10 And Math.Abs(Faktor) < 100 Then
                    Faktor = Math.Round(Faktor, 2)
                End If
                If Math.Abs(Faktor) >= 100 And Math.Abs(Faktor) < 1000 Then
                    Faktor = Math.Round(Faktor, 1)
                End If
                If Math.Abs(Faktor) >= 1000 Then
                    Faktor = Math.Round(Faktor, 0)
                End If
                ' This check runs after rounding; factors of 99999 or more, negative ones by
                ' magnitude, are refused and the dialog is not shown.
                If Math.Abs(Faktor) >= 99999 Then
                    Dim ReportMessage As String = MyParent._lang.GetLangVal("frmStatistik", "TooLargeFactor")
                    MessageBox.Show(ReportMessage, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim FactorString As String = Faktor.ToString(CI).Trim
                FactorString = FactorString.Replace(",", ".")
                ' Only F1 carries the factor; F0 and F2 to F4 are shown as 0, and the wavelength,
                ' cuvette, unit, formula, range and direction are locked.
                SaveForm.SetFactor = Faktor.ToString(CI)
                SaveForm.SetCuvette = "10"
                SaveForm.SetWavelength = Wellenlänge
                SaveForm.SetUnit = "mg/100ml"
                SaveForm.lblWL.Text = Wellenlänge
                SaveForm.lblWL.Enabled = False
                SaveForm.lblKV.Text = "10"
                SaveForm.lblKV.Enabled = False
                SaveForm.lstEinheit.Text = "mg/100ml"
                SaveForm.lstEinheit.Enabled = False
                SaveForm.lblF0.Text = "F0 = 0"
                SaveForm.lblF1.Text = "F1 = " & Faktor.ToString(CI)
                SaveForm.lblF2.Text = "F2 = 0"
                SaveForm.lblF3.Text = "F3 = 0"
                SaveForm.lblF4.Text = "F4 = 0"
                SaveForm.txtTitel.Text = txtName.Text
                SaveForm.txtFormel.Text = Methodenformel
                SaveForm.txtFormel.Enabled = False
                SaveForm.txtVon.Text = MinKonz
                SaveForm.txtVon.Enabled = False
                SaveForm.txtBis.Text = MaxKonz
                SaveForm.txtBis.Enabled = False
                SaveForm.lstRichtung.SelectedIndex = 0
                SaveForm.lstRichtung.Enabled = False
                SaveForm.lstMinuten.SelectedIndex = 0
                SaveForm.lstSekunden.SelectedIndex = 0
                SaveForm.StartPosition = FormStartPosition.CenterScreen
                SaveForm.ShowDialog()
                ' Disabled once the dialog closes, whatever the user chose there; only the next
                ' cmdSave enables it again.
                cmdSpeichern.Enabled = False
            End Using
        Catch ex As Exception
            WriteError("Sub cmdSpeichern_Click", ex)
            cmdSpeichern.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Returns False and marks the box red through the parent when its text is empty or whitespace;
    ''' it also returns False if the check itself fails.
    ''' </summary>
    Private Function CheckTextBox(ByRef C As TextBox) As Boolean
        Try
            If C.Text.Trim() = String.Empty Then
                MyParent.SetControlRed(C, String.Empty, True)
                Return False
            End If
        Catch ex As Exception
            WriteError("Sub CheckTextBox, TextBox = " & C.Name, ex)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Builds a report from the selected row and GetMeasurementData. The measurement block uses the
    ''' current date, time, device and text box contents, not values stored in the row. It returns
    ''' an empty string when nothing is selected or on error, and callers then skip the output.
    ''' </summary>
    Private Function GetMethodText() As String
        Dim MyRow As DataRow = Nothing
        Try
            If lstLOTs.SelectedIndex > -1 Then
                Dim R As New StringBuilder(5000)
                MyRow = dv.Item(lstLOTs.SelectedIndex).Row
                R.Append("MN - QUARIRIA® UV/VIS " & MyParent._lang.GetLangVal("frmCola_Faktor", "FaktorBestimmen") & vbNewLine)
                R.Append(GetMeasurementData())
                R.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "ErstelltAm") & " : " & MyRow("Created").ToString & vbNewLine)
                R.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "ErstelltVon") & " : " & MyRow("CreatedBy").ToString & vbNewLine)
                ' Deletion status and, for flagged rows, the deleting user are appended; the flag
                ' is only visible on a selected row when chkAlle lifts the filter.
                If CBool(MyRow("deleted")) = True Then
                    R.Append(MyParent._lang.GetLangVal("frmExperiment", "lstEScan DeleteScan") & " : " & MyParent._lang.GetLangVal("General", "Yes") & vbNewLine)
                    R.Append(MyParent._lang.GetLangVal("frmExperiment", "lstEScan DeleteScan") & " " & MyParent._lang.GetLangVal("frmCola_Faktor", "Von") & " : " & MyRow("deletedBy").ToString & vbNewLine)
                Else
                    R.Append(MyParent._lang.GetLangVal("frmExperiment", "lstEScan DeleteScan") & " : " & MyParent._lang.GetLangVal("General", "No") & vbNewLine)
                End If
                Return R.ToString
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            WriteError("Function GetMethodText", ex)
            Return String.Empty
        Finally
            MyRow = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the shared header block of device, user, computer, lot numbers and wavelength, used
    ''' by Messen's protocol and by GetMethodText. On an exception the text built so far is
    ''' returned.
    ''' </summary>
    Private Function GetMeasurementData() As String
        Dim R As New StringBuilder(5000)
        Try
            R.Append(vbNewLine)
            R.Append(MyParent._lang.GetLangVal("XML_Photometer", "Datum") & " : " & MyParent.Get_Date_String & vbNewLine)
            R.Append(MyParent._lang.GetLangVal("XML_Photometer", "Zeit") & " : " & MyParent.Get_Time_String & vbNewLine)
            R.Append(MyParent._lang.GetLangVal("XML_Photometer", "SN") & " : " & MyParent._Geraet.Seriennummer & vbNewLine)
            R.Append(MyParent._lang.GetLangVal("XML_Photometer", "Anwender") & " : " & MyParent._MN_User.User_Name & vbNewLine)
            R.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbNewLine)
            R.Append(vbNewLine)
            R.Append(MyParent._lang.GetLangVal("Photometer", "Name") & " : " & txtName.Text & vbNewLine)
            R.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 2a : " & txt2a.Text & vbNewLine)
            R.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 2b : " & txt2b.Text & vbNewLine)
            R.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 3 : " & txt3.Text & vbNewLine)
            R.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 4 : " & txt4.Text & vbNewLine)
            R.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & Wellenlänge & " nm" & vbNewLine)
            R.Append(vbNewLine)
        Catch ex As Exception
            WriteError("Function GetMeasurementData", ex)
        End Try
        Return R.ToString
    End Function
    ''' <summary>
    ''' Rebuilds lstLOTs from dv in view order, so list index i always refers to dv.Item(i).
    ''' </summary>
    Private Sub FillList()
        Try
            lstLOTs.Items.Clear()
            For Counter As Integer = 0 To dv.Count - 1
                lstLOTs.Items.Add(dv.Item(Counter).Row("Name"))
            Next
        Catch ex As Exception
            WriteError("Sub FillList", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one row for the online window from a measurement; Messen passes the extinction array,
    ''' the factor as Value and the mean extinction as E2.
    ''' </summary>
    Private Sub SaveExportDataset(ByVal Ext As Double(), ByVal Value As Double, ByVal E2 As Double)
        Dim S As String = String.Empty
        Dim Nachkommastellen As Integer = 0
        Try
            ExportRow = ExportTable.NewRow
            ' OutOfRange is set by Messen when an extinction exceeds 3.5; the note then carries
            ' the factor and the exported value becomes 0.
            If MyParent._Geraet.OutOfRange Then
                S = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & " > 3.5 : " & Value.ToString(CI)
                Value = 0
            Else
                ' Otherwise both extinctions go into the note with three decimals, such as
                ' "0.812/0.798"; after a single determination the second one reads 0.000.
                S = Format(Ext(0), "0.000") & "/" & Format(Ext(1), "0.000")
            End If
            ' Columns are written by position, so ExportTable must have at least 22 columns in the
            ' layout this code expects.
            ExportRow(0) = "977"
            ExportRow(1) = "Phosphat-F (Cola)"
            ExportRow(7) = String.Empty
            Nachkommastellen = 4
            ExportRow(2) = txtName.Text
            ExportRow(3) = MyParent.Get_Date_String()
            ExportRow(4) = MyParent.Get_Time_String()
            ExportRow(5) = Zähler.ToString(CI)
            ' The value is rounded to the four decimals also stored in column 12; 72.34567 becomes
            ' 72.3457.
            ExportRow(6) = Math.Round(Value, Nachkommastellen)
            ExportRow(8) = S
            ExportRow(9) = "0"
            ExportRow(10) = MyParent._MN_User.User_Name
            ExportRow(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow(12) = Nachkommastellen
            ExportRow(13) = True
            ExportRow(16) = String.Empty
            ExportRow(17) = String.Empty
            ExportRow(20) = E2
            ExportRow(21) = False
            OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing
        Catch ex As Exception
            WriteError("Sub SaveExportDataset, Ext = " & Ext.ToString & ", Value = " & Value.ToString(CI) & ", E2 = " & E2.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks the photometer for its cuvette code. It returns True only when the code is "10" and the
    ''' user answers Yes; every other path returns False, including no connection. Messen treats
    ''' False as a request to insert the zero cuvette.
    ''' </summary>
    Private Function CheckForCuvette() As Boolean
        Dim Message As String = String.Empty
        Dim Result As Integer = 0
        Try
            ' Kuvette einsetzen !
            If MyParent._Com1 IsNot Nothing And MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE And Me.IsDisposed = False Then
                Message = MyParent._Com1.GetCuvette
                ' Code "0" returns at once, without restarting the barcode reader.
                If Message = "0" Then
                    Return False
                End If
                If Message = "10" Then
                    Message = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden")
                    Result = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' No: the user is told to remove the sample, and
                    ' WaitForCuvette is called before returning False.
                    If Result = System.Windows.Forms.DialogResult.No Then
                        Message = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.Text = Message
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()
                        Message = MyParent._Com1.WaitForCuvette(True, False)
                        frmUVIS.Sleep(1000)
                        MyParent._MNMessage.Hide()
                        Return False
                    Else
                        Return True
                    End If
                End If
                ' For these codes a Yes answer falls through to StartBarCode and the final False,
                ' so Messen still asks for the zero cuvette.
                If Message = "14" Or Message = "20" Or Message = "50" Or Message = "40" Then
                    Message = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden")
                    Result = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If Result = System.Windows.Forms.DialogResult.No Then
                        Message = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.Text = Message
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()
                        Message = MyParent._Com1.WaitForCuvette(True, False)
                        frmUVIS.Sleep(1000)
                        MyParent._MNMessage.Hide()
                        Return False
                    End If
                End If
                ' The barcode reader is restarted for every code that reaches this point; Messen
                ' stops it again right after this function returns.
                Message = MyParent._Com1.StartBarCode
            End If
        Catch ex As Exception
            ' The nested Try keeps a failure inside WriteError from escaping this function.
            Try
                WriteError("Sub CheckForCuvette", ex)
            Catch
                Return False
            End Try
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Defines the empty factor table. Its column names must match those used by cmdSave, the
    ''' SelectedIndexChanged handler, GetMethodText and the "[deleted]" row filter.
    ''' </summary>
    Private Sub CreateDataset()
        Try
            ' Existing tables are removed first, so the new table is the one every handler reaches
            ' as ds.Tables(0).
            ds.Tables.Clear()
            dt = New DataTable
            dt.Locale = CI
            dt.Columns.Add(New DataColumn("Index", Type.GetType("System.Int32")))
            dt.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("LOT_2a", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("LOT_2b", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("LOT_3", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("LOT_4", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Faktor", Type.GetType("System.Double")))
            dt.Columns.Add(New DataColumn("dFaktor", Type.GetType("System.Double")))
            dt.Columns.Add(New DataColumn("Photometer", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("CreatedBy", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Created", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("deleted", Type.GetType("System.Boolean")))
            dt.Columns.Add(New DataColumn("deletedBy", Type.GetType("System.String")))
            ds.Tables.Add(dt)
        Catch ex As Exception
            WriteError("Sub CreateDataset", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one factor measurement: wavelength, zero cuvette, then one or two sample cells, then
    ''' the factor and uncertainty from the mean extinction. Any failure halts the parent's
    ''' measurement and returns False; on success the export row is sent and printing is offered.
    ''' </summary>
    Private Function Messen() As Boolean
        Dim Ergebnis As String = String.Empty
        Dim ReportMessage As String = String.Empty
        Try
            Const MaxKv As Double = 3.5
            ' Photometer verbunden ?
            If MyParent.CheckConnection(New Object, New EventArgs) = False Then
                System.Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Return False
            End If
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
            lblFaktor.Text = String.Empty
            ' The protocol header is appended before any hardware step, so even an aborted run
            ' leaves it in Messprotokoll.
            Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "PPB") & " (Cola)" & vbNewLine)
            Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "Doppel") & vbNewLine)
            Messprotokoll.Append(vbNewLine & GetMeasurementData())
            ' Progress counts two steps per cell up to 4; a single determination stops at 2.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 4
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' The cuvette check must come before StopBarCode, because CheckForCuvette may restart
            ' the barcode reader at its end.
            Dim IsCuvette As Boolean = CheckForCuvette()
            Ergebnis = MyParent._Com1.StopBarCode
            If MyParent._Com1.Status = False Then
                Ergebnis = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Ergebnis, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.UseWaitCursor = False
                Return False
            End If
            MyParent._Software.IsBusy = True
            ' The out-of-range flag is cleared so that it reflects only the readings of this run.
            MyParent._Geraet.OutOfRange = False
            Application.UseWaitCursor = True
            Ergebnis = MyParent._Com1.GoToW(Wellenlänge, True, True)
            If MyParent._Com1.Status = False Then
                MyParent.HaltMeasurement(True)
                Ergebnis = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Ergebnis, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' Without a confirmed cuvette the parent asks for the zero cuvette; refusal or failure
            ' aborts the measurement.
            If IsCuvette = False Then
                If MyParent.InsertZeroCuvetteInPhotometer(String.Empty) = False Then
                    MyParent.HaltMeasurement(True)
                    Return False
                End If
            End If
            FirstCuvette = MyParent._Com1.GetCuvette.Trim
            ' Only code "10" is accepted for the zero measurement; any other code halts with a
            ' wrong-cuvette message.
            If FirstCuvette <> "10" Then
                MyParent.HaltMeasurement(True)
                ReportMessage = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                MessageBox.Show(ReportMessage, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            Ergebnis = MyParent._Com1.GetZero()
            If MyParent._Com1.Status = False Then
                MyParent.HaltMeasurement(True)
                Ergebnis = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Ergebnis, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            If MyParent.RemoveCuvetteFromPhotometer() = False Then
                MyParent.HaltMeasurement(True)
                Return False
            End If
            ' MaxCell 0 measures one cell; 1 adds a second cell for a duplicate determination.
            Dim MaxCell As Integer = 0
            If chkDoppel.Checked = True Then MaxCell = 1
            For CellCounter As Integer = 0 To MaxCell
                ' The bar steps through 1 and 2 for the first cell and through 3 and 4 for the
                ' second.
                ProgressBar1.Value = 2 * CellCounter + 1
                Ergebnis = MyParent._lang.GetLangVal("frmCola_Faktor", "FactorCell") & vbNewLine & txtName.Text & "  - " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " " & (CellCounter + 1).ToString(CI)
                MyParent._MNMessage.txtLabel.Text = Ergebnis
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()
                ' Anything but "OK" from the wait aborts the measurement without an error box.
                Ergebnis = MyParent._Com1.WaitForCuvette(False, False)
                If Ergebnis <> "OK" Then
                    MyParent.HaltMeasurement(True)
                    Return False
                End If
                MyParent._MNMessage.Hide()
                Ergebnis = MyParent._Com1.GetExt()
                If MyParent._Com1.Status = False Then
                    MyParent.HaltMeasurement(True)
                    Ergebnis = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(Ergebnis, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                If MyParent.RemoveCuvetteFromPhotometer() = False Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Return False
                End If
                ProgressBar1.Value = 2 * CellCounter + 2
                ' The reply is split at ";" and the second field is cut to five characters, or six
                ' when it starts with "-". A field "0.52341" becomes "0.523". A field shorter than
                ' that makes Substring throw, and the Catch then halts the measurement.
                Ergebnis = Ergebnis.Replace(",", ".")
                Dim Ar As String() = Ergebnis.Split(";"c)
                Dim LengthOfString As Integer = 5
                If Ar(1).Substring(0, 1) = "-" Then LengthOfString = 6
                Ar(1) = Ar(1).Substring(0, LengthOfString)
                ' Any "E" left by the cut is removed before Val reads the leading number.
                Ar(1) = Ar(1).Replace("E", String.Empty)
                NullExtinktion(CellCounter) = Val(Ar(1))
                ' One reading above 3.5 is enough to mark the whole measurement out of range for
                ' SaveExportDataset.
                If NullExtinktion(CellCounter) > MaxKv Then
                    MyParent._Geraet.OutOfRange = True
                End If
            Next
            Faktor = 1.0#
            dFaktor = 1.0#
            Dim Mittelwert As Double = 0.0
            If chkDoppel.Checked = True Then
                ' Relative difference against each reading; the larger one wins. Readings 1.00 and
                ' 1.02 give d = 0.02, 2.0 % against the first and 1.96 % against the second, so
                ' Abweichung is 2.0.
                Dim d As Double = Math.Abs(NullExtinktion(1) - NullExtinktion(0))
                If d / NullExtinktion(0) > 0.01 Then
                    Abweichung = (d / NullExtinktion(0)) * 100
                    Abweichung = Math.Round(Abweichung, 1)
                    IstAbweichung = True
                End If
                If d / NullExtinktion(1) > 0.01 Then
                    IstAbweichung = True
                    If (d / NullExtinktion(1)) * 100 > Abweichung Then
                        Abweichung = (d / NullExtinktion(1)) * 100
                        Abweichung = Math.Round(Abweichung, 1)
                    End If
                End If
                ' Mean of both readings: 1.00 and 1.02 give 1.01.
                For i As Integer = 0 To 1
                    Mittelwert = Mittelwert + NullExtinktion(i)
                Next
                Mittelwert = Mittelwert / 2
            Else
                ' A single determination uses the first reading directly and zeroes the second so
                ' reports and export show 0.
                Abweichung = 0
                NullExtinktion(1) = 0.0
                Mittelwert = NullExtinktion(0)
            End If
            ' A mean extinction of 0.8 gives Faktor = 57.6 / 0.8 = 72 and dFaktor = 0.1728 / 0.64
            ' = 0.27.
            Faktor = 57.6 / (Mittelwert)
            dFaktor = 0.1728 / (Math.Pow(Mittelwert, 2))
            ' The error text is taken from the unrounded uncertainty, before either value is
            ' rounded.
            Dim Fehler As String = MyParent.GetError(dFaktor)
            ' FehlerStellen above 1 sets the factor's decimals; otherwise the factor keeps 2. The
            ' uncertainty always uses FehlerStellen.
            If MyParent._Messungen.FehlerStellen > 1 Then
                Faktor = Math.Round(Faktor, MyParent._Messungen.FehlerStellen)
            Else
                Faktor = Math.Round(Faktor, 2)
            End If
            dFaktor = Math.Round(dFaktor, MyParent._Messungen.FehlerStellen)
            lblFaktor.Text = MyParent._lang.GetLangVal("General", "Faktor") & " : " & Faktor.ToString(CI) & " " & Fehler
            Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " " & MyParent._lang.GetLangVal("General", "Probe") & " 1 : " & NullExtinktion(0).ToString(CI) & vbNewLine)
            If chkDoppel.Checked = True Then
                Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " " & MyParent._lang.GetLangVal("General", "Probe") & " 2 : " & NullExtinktion(1).ToString(CI) & vbNewLine)
            End If
            If IstAbweichung = True Then
                Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "Abweichung") & " : " & Abweichung.ToString(CI) & " %" & vbNewLine)
            End If
            Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Faktor") & " : " & Faktor.ToString(CI) & " (" & dFaktor.ToString(CI) & ")" & vbNewLine)
            ' Sends the extinctions, the rounded factor and the mean extinction to the online
            ' window.
            SaveExportDataset(NullExtinktion, Faktor, Mittelwert)
            ReportMessage = MyParent._lang.GetLangVal("frmCola_Faktor", "Messprotokoll")
            Dim Result As Integer = MessageBox.Show(ReportMessage, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Yes prints the accumulated protocol; holding Ctrl at that moment passes True to
            ' Print_Protocol.
            If Result = System.Windows.Forms.DialogResult.Yes Then
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(Messprotokoll.ToString, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), True)
                Else
                    MyParent.Print_Protocol(Messprotokoll.ToString, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), False)
                End If
            End If
            ProgressBar1.Visible = False
            Return True
        Catch ex As Exception
            WriteError("Function Messen", ex)
            Application.UseWaitCursor = False
            MyParent.HaltMeasurement(True)
            Return False
        Finally
            Ergebnis = String.Empty
            ReportMessage = String.Empty
            Ergebnis = Nothing
            ReportMessage = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Switches between showing all rows and hiding flagged ones, then rebuilds the list so indexes
    ''' match the new view.
    ''' </summary>
    Private Sub chkAlle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlle.CheckedChanged
        If IsActivated = False Then Exit Sub
        If chkAlle.Checked = True Then
            dv.RowFilter = String.Empty
        Else
            dv.RowFilter = "[deleted] = False"
        End If
        FillList()
    End Sub
    ''' <summary>
    ''' Loads the selected row into the form, so Faktor and lblFaktor show the stored values and
    ''' cmdSpeichern works on this row's factor. It locks the lot fields and enables print and copy,
    ''' plus delete for administrators.
    ''' </summary>
    Private Sub lstLOTs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLOTs.SelectedIndexChanged
        Dim MyRow As DataRow
        Try
            If IsActivated = False Then Exit Sub
            If lstLOTs.SelectedIndex > -1 Then
                MyRow = dv.Item(lstLOTs.SelectedIndex).Row
                txtName.Text = MyRow("Name").ToString
                ' Faktor is overwritten with the stored value, which replaces any measured factor
                ' that was not saved yet.
                Faktor = CDbl(MyRow("Faktor"))
                Dim S As String = "(" & CDbl(MyRow("dFaktor")).ToString(CI) & ")"
                lblFaktor.Text = MyParent._lang.GetLangVal("General", "Faktor") & " : " & Faktor.ToString(CI) & " " & S
                txt2a.Text = MyRow("LOT_2a").ToString
                txt2b.Text = MyRow("LOT_2b").ToString
                txt3.Text = MyRow("LOT_3").ToString
                txt4.Text = MyRow("LOT_4").ToString
                txt2b.Enabled = False
                txt2a.Enabled = False
                txt4.Enabled = False
                txt3.Enabled = False
                cmdPrint.Enabled = True
                cmdCopy.Enabled = True
                If MyParent._MN_User.Is_Administrator = True And MyParent._MN_User.Is_Authenticated = True Then
                    cmdLöschen.Enabled = True
                    chkAlle.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub lstLOTs_SelectedIndexChanged", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter with a non-empty name runs the same path as the measure button, including
    ''' CheckTextBox on all five fields.
    ''' </summary>
    Private Sub txtName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyUp
        If IsActivated = False Then Exit Sub
        If e.KeyCode = Keys.Enter And txtName.Text.Trim <> String.Empty Then
            cmdFaktorMessen_Click(sender, New EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' Browsing older methods needs this box, which Load enables only for administrators.
    ''' Unchecking it also restores the deleted-row filter through chkAlle's handler.
    ''' </summary>
    Private Sub chkAlleMethoden_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlleMethoden.CheckedChanged
        If IsActivated = False Then Exit Sub
        If chkAlleMethoden.Checked = True Then
            chkAlle.Enabled = True
            lstLOTs.Enabled = True
        Else
            chkAlle.Checked = False
            chkAlle.Enabled = False
            lstLOTs.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Each lot and name box forwards its change to Text_Changed once the form is shown.
    ''' </summary>
    Private Sub txt2a_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt2a.TextChanged
        If IsActivated Then Text_Changed(txt2a)
    End Sub
    Private Sub txt2b_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt2b.TextChanged
        If IsActivated Then Text_Changed(txt2b)
    End Sub
    Private Sub txt3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt3.TextChanged
        If IsActivated Then Text_Changed(txt3)
    End Sub
    Private Sub txt4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt4.TextChanged
        If IsActivated Then Text_Changed(txt4)
    End Sub
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        If IsActivated Then Text_Changed(txtName)
    End Sub
    ''' <summary>
    ''' When a box is no longer empty, the parent's SetControlWindow is applied to it, after
    ''' CheckTextBox may have marked it red.
    ''' </summary>
    Private Sub Text_Changed(ByRef c As TextBox)
        Try
            If IsActivated = False Then Exit Sub
            If c.Text.Trim() <> String.Empty Then
                MyParent.SetControlWindow(c)
            End If
        Catch ex As Exception
            WriteError("Sub Text_Changed, TextBox = " & c.Name, ex)
        End Try
    End Sub
End Class
