''' <summary>
''' Measures phosphate in cola samples on a connected photometer at a fixed 720 nm and turns each
''' absorbance reading into a result with an error margin. The factor and its uncertainty come from
''' the last non-deleted row of an XML dataset at the parent's phosphate path. The parent must be
''' assigned through SetMyParent before the form loads, because Load and Shown read the dataset,
''' path and batch list that the setter prepares. A click, an Enter key or the batch list runs
''' cmdProbeMessen_Click, which validates the inputs and calls Messen; Messen takes a zero reading
''' when needed, reads one or two samples, computes the result, sends an export row to the online
''' window and appends to the shared protocol. Closing writes the factor dataset back and restarts
''' the barcode mode.
''' </summary>
Friend Class frmCola_Messen
#Region "Deklarationen"

    ''' <summary>
    ''' Owning main window; almost every method reaches the language table, device, serial port and
    ''' message window through it, so it must be set before Load runs.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Receives every export row from SaveExportDataset and gets the form title from Set_Text; it
    ''' is unlocked on closing and closed there if its grid is empty.
    ''' </summary>
    Private OnlineFenster As frmOnline = Nothing
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' When True, the next measurement click runs the whole batch list instead of one sample; only
    ''' chkUseList_CheckedChanged sets it True.
    ''' </summary>
    Private RunList As Boolean = False
    ''' <summary>
    ''' Set once on the first Shown event; the change and key handlers return early until then, so
    ''' the defaults written during Load and Set_Text do not trigger them.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' True when a double determination differs by more than 1 % relative to either reading; it
    ''' selects the detailed protocol lines.
    ''' </summary>
    Private IstAbweichung As Boolean = False

    ''' <summary>
    ''' Holds the accumulated protocol text for print and copy; the header is written only while
    ''' Zähler is 0, and each later measurement appends to it.
    ''' </summary>
    Private Messprotokoll As Text.StringBuilder = Nothing

    '-- Fonts -- 
    Private SmallFont As Font = Nothing
    Private BigFont As Font = Nothing

    ''' <summary>
    ''' Path of the factor XML file; the form reads it in Load and writes it back only if it still
    ''' exists on closing.
    ''' </summary>
    Private DatenPfad As String = String.Empty
    Private Einheit As String = String.Empty
    ''' <summary>
    ''' Name used by the last measurement that got past the photometer check; a new measurement with
    ''' the same name is refused, and every failure path clears it so the name can be retried.
    ''' </summary>
    Private AlteBezeichnung As String = String.Empty
    ''' <summary>
    ''' Wavelength sent to the photometer as text; it is compared with the port's last position to
    ''' detect a changed wavelength.
    ''' </summary>
    Private Wellenlänge As String = String.Empty
    ''' <summary>
    ''' Cuvette position code read just before the zero reading; Messen requires it to be "10".
    ''' </summary>
    Private FirstCuvette As String = String.Empty

    ''' <summary>
    ''' Factor dataset read from DatenPfad and saved back on closing.
    ''' </summary>
    Private ds As Data.DataSet = Nothing
    ''' <summary>
    ''' Factor row used for the calculation and for the LOT lines in the protocol.
    ''' </summary>
    Private dr As Data.DataRow = Nothing
    Private ExTable As Data.DataTable = Nothing

    Private ListDS As Data.DataSet = Nothing
    ''' <summary>
    ''' First table of the parent's batch list; columns 1 to 3 feed RunSampleList.
    ''' </summary>
    Private ListTable As Data.DataTable = Nothing

    Private ExportRow As Data.DataRow = Nothing
    ''' <summary>
    ''' Only its NewRow is used, as a template for the rows passed to the online window.
    ''' </summary>
    Private ExportTable As Data.DataTable = Nothing

    Private dv As Data.DataView = Nothing
    Private dt As Data.DataTable = Nothing

    ''' <summary>
    ''' Two readings, index 0 and 1; index 1 is used only in double determination and is set to 0
    ''' otherwise.
    ''' </summary>
    Private ProbeExtinktion(1) As Double

    Private Phosphat As Double = Nothing
    Private dPhosphat As Double = Nothing
    ''' <summary>
    ''' Percentage shown for every mix other than the standard, derived from Phosphat.
    ''' </summary>
    Private Prozent As Double = Nothing
    Private Faktor As Double = Nothing
    Private dFaktor As Double = Nothing
    Private Abweichung As Double = Nothing

    ''' <summary>
    ''' Counts successful measurements; it rises only after Messen returns True, so the counter
    ''' written to the export row and protocol is the value before that increment.
    ''' </summary>
    Private Zähler As Integer = 0
    ''' <summary>
    ''' Decimal count written into each export row and used to round its value.
    ''' </summary>
    Private Const TestDezimalen As Integer = 2
    ''' <summary>
    ''' Mix type of the current batch row; values above 2 are treated as 0.
    ''' </summary>
    Private MTyp As Integer = -1
#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' Fixes the wavelength at 720 nm and creates the fonts; nothing here touches MyParent, which
    ''' is not yet assigned.
    ''' </summary>
    Friend Sub New()
        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()
            Wellenlänge = "720"
            FirstCuvette = "0"

            SmallFont = New Font("Arial", 10, FontStyle.Regular)
            BigFont = New Font("Arial", 11, FontStyle.Bold)

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Must be set before a measurement, since SaveExportDataset hands each row to this window.
    ''' </summary>
    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            OnlineFenster = value
        End Set
    End Property

#End Region

#Region "Methoden"
    ''' <summary>
    ''' The setter does all data setup: it builds a new protocol buffer and an empty dataset in
    ''' invariant culture, and takes the export table, batch list and phosphate path from the
    ''' parent, so it must run before Load.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            Messprotokoll = New Text.StringBuilder(50000)
            ds = New Data.DataSet
            ds.Locale = CI
            ProbeExtinktion.Initialize()

            ExTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            ListDS = MyParent.Batch_List
            ListTable = ListDS.Tables(0)

            DatenPfad = MyParent.Phosphate_Path
        End Set
    End Property

#End Region

#Region "Button - Methoden"
    ''' <summary>
    ''' Reports through the parent with the form and caller names prepended; its own exceptions are
    ''' swallowed, so reporting cannot throw, even when MyParent is Nothing.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrMsg As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString

            MyParent.WriteErrorM(ErrMsg, e)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs its body only on the first Shown. Because IsActivated is set first, checking chkUseList
    ''' here does reach chkUseList_CheckedChanged, which then arms RunList and enables cmdStop when
    ''' the list has rows.
    ''' </summary>
    Private Sub frmCola_Messen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            If Not IsActivated Then
                IsActivated = True
                If ListTable.Rows.Count > 0 Then
                    chkUseList.Checked = True
                    chkUseList.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' The caller name passed here is the one the error report shows for this handler.
            WriteError("Sub SaveDataset", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets default control states, then loads the factor file; without the file, or with no
    ''' non-deleted rows in it, the measuring controls are disabled and only closing remains
    ''' possible.
    ''' </summary>
    Private Sub frmCola_Messen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Width = 570
        Me.Height = 380
        Try
            cmdPrint2.Enabled = False
            cmdCopy2.Enabled = False
            cmdStop.Enabled = False
            txtEinwaage.Visible = False
            chkNeuNull.Checked = True
            chkNeuNull.Enabled = False
            ProgressBar1.Visible = False
            Set_Text()

            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table

            If System.IO.File.Exists(DatenPfad) Then
                ' The file is read as windows-1252 text through the parent's writer after its XML
                ' counter is reset.
                MyParent._Writer.Reset_XML_Counter()
                Call MyParent._Writer.DS_Read_XML(DatenPfad, ds, System.Text.Encoding.GetEncoding("windows-1252"))

                lstLOTs.Enabled = True
                dv = New Data.DataView(ds.Tables(0))
                ' Rows flagged as deleted are hidden, so both the list and the chosen factor come
                ' only from active rows.
                dv.RowFilter = "[deleted] = False"


                If dv.Count > 0 Then
                    Call FillList()
                    ' Selecting the last list entry matches the row taken below, because FillList
                    ' fills the list in view order.
                    lstLOTs.SelectedIndex = lstLOTs.Items.Count - 1

                    ' The last row in view order supplies Faktor and dFaktor for every measurement
                    ' in this session.
                    dr = dv(dv.Count - 1).Row

                    Faktor = dr.Item("Faktor")
                    dFaktor = dr.Item("dFaktor")
                    
                    Einheit = "mg/100ml"
                Else
                    Call Disablen()
                End If

            Else
                Dim FehlerMsg As String = MyParent._lang.GetLangVal("frmCola_Messen", "NoFactor")
                MessageBox.Show(FehlerMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Call Disablen()
            End If
        Catch ex As Exception
            WriteError("Sub frmCola_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the localized texts and fills the mix list. The order of the seven entries must
    ''' match the Select Case indices in Messen and the type mapping in RunSampleList. Running
    ''' before IsActivated, setting SelectedIndex to 0 does not reach the mix handler's body, so the
    ''' weight box stays hidden.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = "Lab - UV/VIS - Cola " & MyParent._lang.GetLangVal("frmCola_Messen", "PB")
            If OnlineFenster IsNot Nothing Then
                If Not OnlineFenster.IsDisposed Then OnlineFenster.Parent_Title = Me.Text
            End If

            ToolTip1.SetToolTip(cmdPrint2, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip LastPrint"))
            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("frmEnzyme", "cmdStop"))
            ToolTip1.SetToolTip(cmdProbeMessen, MyParent._lang.GetLangVal("frmBioanalytik", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdCopy2, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))

            chkNeuNull.Text = MyParent._lang.GetLangVal("frmFarbe", "chkNeu")
            chkUseList.Text = MyParent._lang.GetLangVal("General", "UseBatchList")

            GroupBox3.Text = MyParent._lang.GetLangVal("frmStandard", "Ergebnis")

            lblErgebnis.Text = String.Empty
            ' Default weight of 20 passes the 1 to 200 check, so mixes without a visible weight
            ' box are not blocked.
            txtEinwaage.Text = "20"

            lstMischung.Items.Add(MyParent._lang.GetLangVal("frmCola_Messen", "Standard"))
            lstMischung.Items.Add("Sirup Lanlator allg.")
            lstMischung.Items.Add("Sirup Lanlator light lemon + C")

            lstMischung.Items.Add("GT Lanlator Zero")
            lstMischung.Items.Add("GT Lanlator light")
            lstMischung.Items.Add("GT Lanlator light lemon + C")
            lstMischung.Items.Add("GT Lanlator Light koffeinfrei")
            lstMischung.SelectedIndex = 0

            chkDoppel.Text = MyParent._lang.GetLangVal("General", "Doppelbestimmung")
            chkDoppel.Checked = False

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the Name of each visible row in view order, so list index i matches dv(i).
    ''' </summary>
    Private Sub FillList()
        Try
            lstLOTs.Items.Clear()
            For Cnt As Integer = 0 To dv.Count - 1
                lstLOTs.Items.Add(dv(Cnt).Row.Item("Name"))
            Next
        Catch ex As Exception
            WriteError("Sub FillList", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Cancel stays enabled, so the form can still be closed.
    ''' </summary>
    Private Sub Disablen()
        Me.lstMischung.Enabled = False
        Me.cmdCopy2.Enabled = False
        Me.cmdPrint2.Enabled = False
        Me.cmdProbeMessen.Enabled = False
        Me.lstLOTs.Enabled = False
        Me.txtBezeichnung.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds one export row from the readings and the rounded result and passes it to the online
    ''' window. Ext holds both readings, Value is the result and E2 the averaged extinction. Columns
    ''' 0 and 1 hold a fixed test code and name, 7 the unit and 8 the readings with the mix name
    ''' appended.
    ''' </summary>
    Private Sub SaveExportDataset(ByVal Ext() As Double, ByVal Value As Double, ByVal E2 As Double)
        Dim ExtinktionsString As String = String.Empty
        Dim Nachkommastellen As Integer = 0
        Try
            ExportRow = ExportTable.NewRow
            ' When a reading exceeded 3.5 the stored value becomes 0 and the text keeps the
            ' unrounded result instead of the readings.
            If MyParent._Geraet.OutOfRange Then
                ExtinktionsString = "Ext. > 3.5 : " & Value.ToString(CI)
                Value = 0
            Else
                ' In single mode Messen sets Ext(1) to 0.
                ExtinktionsString = Format(Ext(0), "0.000") & "/" & Format(Ext(1), "0.000")

            End If

            ExportRow.Item(0) = "977"
            ExportRow.Item(1) = "Phosphat (Cola)"
            ExtinktionsString &= " " & lstMischung.Text
            ' The unit follows the mix: only the standard entry (index 0) reports mg/100ml, all
            ' others %.
            If lstMischung.SelectedIndex <> 0 Then
                ExportRow.Item(7) = "%"
            Else
                ExportRow.Item(7) = "mg/100ml"
            End If

            Nachkommastellen = TestDezimalen

            ExportRow.Item(2) = txtBezeichnung.Text
            ExportRow.Item(3) = MyParent.Get_Date_String
            ExportRow.Item(4) = MyParent.Get_Time_String
            ' Zähler has not yet been incremented for this measurement, so the first export row
            ' carries "0".
            ExportRow.Item(5) = Zähler.ToString(CI)

            ' Rounds to TestDezimalen (2) places, so 12.3456 is stored as 12.35.
            ExportRow.Item(6) = Math.Round(Value, Nachkommastellen)
            ExportRow.Item(8) = ExtinktionsString

            ExportRow.Item(9) = "0"
            ExportRow.Item(10) = MyParent._MN_User.User_Name
            ExportRow.Item(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow.Item(12) = Nachkommastellen
            ExportRow.Item(13) = True

            ExportRow.Item(16) = String.Empty ' TOC Ratio
            ExportRow.Item(17) = String.Empty 'F/C Datum
            ExportRow.Item(20) = E2
            ExportRow.Item(21) = False
            OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing
        Catch ex As Exception
            WriteError("Sub SaveExportDataset", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the block of date, time, device, user, computer, factor-row LOTs, factor and
    ''' wavelength that Messen appends before every result. It needs dr from Load; on an exception
    ''' the text gathered so far is still returned.
    ''' </summary>
    Private Function GetMeasurementData() As String
        Dim Buffer As New Text.StringBuilder(5000)
        Try

            Buffer.Append(vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("XML_Photometer", "Datum") & " : " & MyParent.Get_Date_String & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("XML_Photometer", "Zeit") & " : " & MyParent.Get_Time_String & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("XML_Photometer", "SN") & " : " & MyParent._Geraet.Seriennummer & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("XML_Photometer", "Anwender") & " : " & MyParent._MN_User.User_Name & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbNewLine)
            Buffer.Append(vbNewLine)


            Buffer.Append(MyParent._lang.GetLangVal("Photometer", "Name") & " : " & dr.Item("Name").ToString & vbNewLine)
            Buffer.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 2a : " & dr.Item("LOT_2a").ToString & vbNewLine)
            Buffer.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 2b : " & dr.Item("LOT_2b").ToString & vbNewLine)
            Buffer.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 3 : " & dr.Item("LOT_3").ToString & vbNewLine)
            Buffer.Append("LOT " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " 4 : " & dr.Item("LOT_4").ToString & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("General", "Faktor") & " : " & Faktor.ToString(CI) & vbNewLine)
            Buffer.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & Wellenlänge & " nm" & vbNewLine)
            Buffer.Append(vbNewLine)


        Catch ex As Exception
            WriteError("Function GetMeasurementData", ex)
        End Try

        Return Buffer.ToString
    End Function

    ''' <summary>
    ''' Decides whether a cuvette already in the holder can serve as the zero. It returns True only
    ''' for code "10" answered with Yes; every other path, including no connection, returns False,
    ''' so Messen then asks for a zero cuvette.
    ''' </summary>
    Private Function CheckForCuvette() As Boolean
        Dim ErrMsg As String = String.Empty
        Dim Antwort As Integer = 0


        Try
            If MyParent._Com1 IsNot Nothing And MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE And Not Me.IsDisposed Then

                ' The port reply is a position code; "0" means no cuvette is reported.
                ErrMsg = MyParent._Com1.GetCuvette
                ' Kein Hinweis -> Küvette wurde soeben aus dem Schacht genommen
                ' 1. Schritt -> Nullmessung ----------------
                If ErrMsg = "0" Then
                    Return False
                End If

                ' Küvette liegt im Kammerschacht / Position 1 und soll für Nullmessung verwendet werden -> Meldung 10
                If ErrMsg = "10" Then
                    ErrMsg = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden")
                    Antwort = MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' Answering No shows the removal prompt, waits until the cuvette is taken out,
                    ' pauses one second and returns False.
                    If Antwort = DialogResult.No Then
                        ErrMsg = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.Text = ErrMsg
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length

                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()

                        ErrMsg = MyParent._Com1.WaitForCuvette(True, False)
                        frmUVIS.Sleep(1000)
                        MyParent._MNMessage.Hide()
                        Return False
                    Else
                        Return True
                    End If
                End If

                ' neu 5.8.11
                If ErrMsg = "14" Or ErrMsg = "20" Or ErrMsg = "50" Or ErrMsg = "40" Then
                    ErrMsg = MyParent._lang.GetLangVal("General", "MessageBox ProbeVorhanden")
                    Antwort = MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If Antwort = DialogResult.No Then
                        ErrMsg = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                        MyParent._MNMessage.txtLabel.Text = ErrMsg
                        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length

                        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                        System.Media.SystemSounds.Asterisk.Play()
                        MyParent._MNMessage.Show()
                        MyParent._MNMessage.BringToFront()

                        ErrMsg = MyParent._Com1.WaitForCuvette(True, False)
                        frmUVIS.Sleep(1000)
                        MyParent._MNMessage.Hide()
                        Return False
                    End If
                End If

                ' Reached only when no branch above returned; Messen calls StopBarCode right after
                ' this function.
                ErrMsg = MyParent._Com1.StartBarCode
            End If
        Catch ex As Exception
            WriteError("Sub CheckForCuvette", ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns False and marks the box red when its trimmed text equals Vergleich; it is used for
    ''' the empty check and for repeating the previous name. An exception also returns False.
    ''' </summary>
    Private Function CheckTextBox(ByRef c As TextBox, ByVal Vergleich As String) As Boolean
        Try


            If c.Text.Trim = Vergleich Then
                MyParent.SetControlRed(c, String.Empty, True)
                Return False
            End If

        Catch ex As Exception
            WriteError("Function CheckTextBox, TextBox = " & c.Name, ex)
            Return False
        End Try
        Return True
    End Function
    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holding Ctrl while clicking passes True as the third argument to Print_Protocol; with an
    ''' empty protocol nothing happens.
    ''' </summary>
    Private Sub cmdPrint2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint2.Click
        If Messprotokoll.ToString <> String.Empty Then
            If Control.ModifierKeys = Keys.Control Then
                MyParent.Print_Protocol(Messprotokoll.ToString, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), True)
            Else
                MyParent.Print_Protocol(Messprotokoll.ToString, MyParent._lang.GetLangVal("frmCola_Faktor", "Me.Text"), False)
            End If

        End If
    End Sub

    Private Sub cmdCopy2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy2.Click

        If Messprotokoll.ToString <> String.Empty Then
            Clipboard.SetText(Messprotokoll.ToString)
        End If


    End Sub

    ''' <summary>
    ''' Unchecking the list runs chkUseList_CheckedChanged, which clears RunList; RunSampleList
    ''' checks the box after each row and stops there.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        chkUseList.Checked = False
    End Sub

    ''' <summary>
    ''' Entry point for a single sample, and for the whole batch list when RunList is set. The
    ''' tidy-up after the Try always runs: it hides the progress bar, restores the parent's
    ''' disconnect controls if this call disabled them, and clears the wait cursor.
    ''' </summary>
    Private Sub cmdProbeMessen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProbeMessen.Click


        Dim IsTrennen As Boolean = False


        Try


            If RunList Then
                ' Cleared before RunSampleList starts, so the calls it makes back into this
                ' handler take the single-sample branch instead of recursing into the list.
                RunList = False
                RunSampleList()
                Return
            Else

                IstAbweichung = False
                Abweichung = 0


                ' The name must be non-empty and differ from the previous measurement, so a sample
                ' is not recorded twice under one name.
                If Not CheckTextBox(txtBezeichnung, String.Empty) Then Return
                If Not CheckTextBox(txtBezeichnung, AlteBezeichnung) Then Return


                If Not CheckTextBox(txtEinwaage, String.Empty) Then Return

                ' Val reads the leading number, so text such as "abc" gives 0 and is rejected;
                ' "20" passes, "250" fails.
                If Val(txtEinwaage.Text.Trim) < 1 Or Val(txtEinwaage.Text.Trim) > 200 Then
                    MyParent.SetControlRed(txtEinwaage, String.Empty, True)
                    Exit Sub
                End If

                lblErgebnis.Text = String.Empty

                ' The parent's disconnect button and menu are disabled during the measurement, but
                ' only re-enabled later if they were enabled here.
                If MyParent.btnTrennen.Enabled Then
                    IsTrennen = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                If Messen() Then
                    ' 5.2.2014
                    cmdPrint2.Enabled = True
                    cmdCopy2.Enabled = True
                    ' Only a successful measurement advances the counter; RunSampleList uses this
                    ' to see which rows succeeded.
                    Zähler += 1
                Else
                    cmdPrint2.Enabled = False
                    cmdCopy2.Enabled = False
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdProbeMessen_Click", ex)
        End Try

        ProgressBar1.Visible = False

        If IsTrennen Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If

        Application.UseWaitCursor = False
    End Sub
    ''' <summary>
    ''' Runs one complete measurement and returns True on success. It checks the connection, writes
    ''' the protocol header, takes a new zero reading if chkNeuNull is checked, reads one or two
    ''' samples, averages them, applies the factor and mix multiplier, rounds the result and exports
    ''' and logs it. Every failure after the port check halts the device, clears AlteBezeichnung and
    ''' returns False.
    ''' </summary>
    Private Function Messen() As Boolean
        ' The local Differenz holds the absolute difference between the two readings.
        ' Me.Abweichung holds the percentage shown in the protocol.
        Dim Differenz As Double = Nothing
        Dim Extinktion As Double = Nothing

        Dim ErrMsg As String = String.Empty
        Dim LetzteProbe As Integer = Nothing

        Try
            If Not MyParent.CheckConnection(New Object, New EventArgs) Then
                System.Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Return False
            End If

            ' The header with the mix name is written only before the first successful
            ' measurement, so the first mix selected labels the whole protocol.
            If Zähler = 0 Then
                Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "PPB") & " (Cola)" & vbNewLine)
                Select Case lstMischung.SelectedIndex
                    Case 0
                        Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Messen", "Standard") & vbNewLine)
                    Case 1
                        Messprotokoll.Append("Sirup Lanlator allg." & vbNewLine)
                    Case 2
                        Messprotokoll.Append("Sirup Lanlator light lemon + C" & vbNewLine)
                    Case 3
                        Messprotokoll.Append("GT Lanlator Zero" & vbNewLine)
                    Case 4
                        Messprotokoll.Append("GT Lanlator light" & vbNewLine)
                    Case 5
                        Messprotokoll.Append("GT Lanlator light lemon + C" & vbNewLine)
                    Case 6
                        Messprotokoll.Append("GT Lanlator light koffeinfrei" & vbNewLine)
                End Select
            End If
            Messprotokoll.Append(vbNewLine & GetMeasurementData)

            If MyParent._Geraet.IsIncompatible Then
                MyParent.ShowWarnMessage()
            End If


            ' The bar runs from 0 to 4, and the sample loop sets it to 1, 2, 3 and 2.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 4
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            Dim IstKueveteVorhanden As Boolean = False
            ' The holder is checked only when a new zero is due, to offer the cuvette already
            ' inside as the zero.
            If chkNeuNull.Checked Then
                IstKueveteVorhanden = CheckForCuvette()
            End If

            ErrMsg = MyParent._Com1.StopBarCode

            If MyParent._Com1.Status = False Then
                ErrMsg = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.UseWaitCursor = False
                Return False
            End If
            AlteBezeichnung = txtBezeichnung.Text.Trim
            MyParent._Software.IsBusy = True

            MyParent._Geraet.OutOfRange = False
            Application.UseWaitCursor = True

            ' After the first measurement a moved wavelength position forces a new zero and locks
            ' the checkbox until the next success.
            If Wellenlänge <> MyParent._Com1.Last_Wave_Length_Position And Zähler > 0 Then
                chkNeuNull.Checked = True
                chkNeuNull.Enabled = False  ' 6.11.2012
                ErrMsg = MyParent._lang.GetLangVal("clsRemoteControl", "WaveLengthChanged")
                MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


            ' Faktoren ---------------
            If chkNeuNull.Checked Then
                ' Wellenlänge einstellen 

                ErrMsg = MyParent._Com1.GoToW(Wellenlänge, True, True)
                If Not MyParent._Com1.Status Then
                    MyParent.HaltMeasurement(True)
                    ErrMsg = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    Return False

                End If

                ' The user is asked to insert a zero cuvette unless CheckForCuvette accepted the
                ' one already inside.
                If IstKueveteVorhanden = False Then
                    ' 2. Schritt -> Nullmessung ----------------
                    If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then
                        MyParent.HaltMeasurement(True)
                        AlteBezeichnung = String.Empty
                        Return False
                    End If
                End If
                FirstCuvette = MyParent._Com1.GetCuvette.Trim
                ' The zero reading requires position code "10"; any other code aborts before
                ' GetZero.
                If FirstCuvette <> "10" Then   ' 5.8.11
                    MyParent.HaltMeasurement(True)
                    Dim PosFehler As String = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                    MessageBox.Show(PosFehler, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    Return False
                End If
                ErrMsg = MyParent._Com1.GetZero
                If Not MyParent._Com1.Status Then
                    MyParent.HaltMeasurement(True)
                    ErrMsg = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    Return False
                End If

                If Not MyParent.RemoveCuvetteFromPhotometer Then
                    MyParent.HaltMeasurement(True)
                    AlteBezeichnung = String.Empty
                    Return False
                End If
            End If

            LetzteProbe = 0
            Differenz = 0

            If chkDoppel.Checked Then LetzteProbe = 1
            ' One pass for a single reading, two for double determination; each pass prompts for
            ' the cuvette, reads, and requires removal.
            For Cnt As Integer = 0 To LetzteProbe
                ProgressBar1.Value = 2 * Cnt + 1
                ErrMsg = MyParent._lang.GetLangVal("frmCola_Messen", "PhosphateCell")

                ErrMsg = ErrMsg & vbNewLine & txtBezeichnung.Text & "  - " & MyParent._lang.GetLangVal("frmCola_Faktor", "Solution") & " " & (Cnt + 1).ToString(CI)

                MyParent._MNMessage.txtLabel.Text = ErrMsg
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()
                ErrMsg = MyParent._Com1.WaitForCuvette(False, False)
                ' Any reply other than "OK" aborts; the prompt window stays open on this path.
                If ErrMsg <> "OK" Then
                    MyParent.HaltMeasurement(True)
                    AlteBezeichnung = String.Empty
                    Return False
                End If


                MyParent._MNMessage.Hide()
                ErrMsg = MyParent._Com1.GetExt
                If Not MyParent._Com1.Status Then
                    MyParent.HaltMeasurement(True)
                    ErrMsg = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(ErrMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    Return False
                End If

                If Not MyParent.RemoveCuvetteFromPhotometer Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    AlteBezeichnung = String.Empty
                    Return False
                End If

                ProgressBar1.Value = 2

                ' The GetExt reply is split on ';' and its second field holds the reading. Commas
                ' become dots first, so Val, which reads only a dot as the decimal point, parses
                ' it.
                ErrMsg = ErrMsg.Replace(",", ".")
                Dim ExtArray() As String = ErrMsg.Split(";"c)

                Dim Cut As Integer = 5
                ' The reading keeps 5 characters, or 6 with a leading minus, so "0.45678" becomes
                ' "0.456" and "-0.0123" becomes "-0.012"; any 'E' inside that cut is then removed.
                If ExtArray(1).Substring(0, 1) = "-" Then
                    Cut += 1
                End If

                ExtArray(1) = ExtArray(1).Substring(0, Cut)
                ExtArray(1) = ExtArray(1).Replace("E", String.Empty)

                ProbeExtinktion(Cnt) = Val(ExtArray(1))

                ' Readings above 3.5 set the device's out-of-range flag, which makes
                ' SaveExportDataset store 0.
                If ProbeExtinktion(Cnt) > 3.5 Then
                    MyParent._Geraet.OutOfRange = True
                End If


            Next

            Phosphat = 1
            dPhosphat = 0
            Extinktion = 0

            ' Example: readings 0.500 and 0.510 give mean 0.505 and difference 0.010; relative to
            ' 0.500 that is 2 %, so Abweichung becomes 2.0, and the 1.96 % relative to 0.510 does
            ' not replace it because only a larger value does.
            If chkDoppel.Checked Then
                For Cnt As Integer = 0 To 1
                    Extinktion += ProbeExtinktion(Cnt)
                Next
                Extinktion = Extinktion / 2
                Differenz = Math.Abs(ProbeExtinktion(1) - ProbeExtinktion(0))


                If (Differenz / ProbeExtinktion(0)) > 0.01 Then
                    Me.Abweichung = ((Differenz / ProbeExtinktion(0)) * 100)
                    Me.Abweichung = Math.Round(Me.Abweichung, 1)
                    IstAbweichung = True
                End If

                If (Differenz / ProbeExtinktion(1)) > 0.01 Then
                    IstAbweichung = True
                    If (Differenz / ProbeExtinktion(1)) * 100 > Me.Abweichung Then
                        Me.Abweichung = ((Differenz / ProbeExtinktion(1)) * 100)
                        Me.Abweichung = Math.Round(Me.Abweichung, 1)
                    End If
                End If
            Else
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 0
                End If

                ' The second slot is zeroed in single mode, so the export text shows 0.000 for it.
                ProbeExtinktion(1) = 0.0
                Extinktion = ProbeExtinktion(0)
                Me.Abweichung = 0
                IstAbweichung = False
            End If


            ' Every mix uses extinction times Faktor with its own fixed multiplier, and the error
            ' is (extinction * dFaktor + 0.003 * Faktor) times the same multiplier. For the
            ' standard, extinction 0.5, Faktor 20 and dFaktor 0.4 give 10 with error 0.2 + 0.06 =
            ' 0.26 mg/100ml. Cases 5 and 6 use the same multiplier.
            Select Case lstMischung.SelectedIndex
                Case 0 ' Standard
                    Phosphat = Extinktion * Faktor
                    dPhosphat = Extinktion * dFaktor + 0.003 * Faktor
                    Einheit = "mg/100ml"
                Case 1 ' Lanlator classic
                    ' Index 1 also scales with the weight in g, read with Val like the range
                    ' check.
                    Phosphat = Extinktion * Faktor * Val(txtEinwaage.Text.Trim) * 35.84229391
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * Val(txtEinwaage.Text.Trim) * 35.84229391
                    Einheit = "%"
                Case 2 ' Lanlator Light
                    Phosphat = Extinktion * Faktor * 1.926153846
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * 1.926153846
                    Einheit = "%"

                Case 3 ' GT Lanlator Zero 17.06.2013
                    Phosphat = Extinktion * Faktor * 2.096436059
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * 2.096436059
                    Einheit = "%"

                Case 4 ' GT Lanlator light 17.06.2013
                    Phosphat = Extinktion * Faktor * 1.960784314
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * 1.960784314
                    Einheit = "%"
                Case 5 ' GT Lanlator light lemon
                    Phosphat = Extinktion * Faktor * 1.972386588
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * 1.972386588
                    Einheit = "%"

                Case 6 ' GT Lanlator light koffeinfrei koff. 20.02.2015
                    Phosphat = Extinktion * Faktor * 1.972386588
                    dPhosphat = (Extinktion * dFaktor + 0.003 * Faktor) * 1.972386588
                    Einheit = "%"

            End Select

            ' The parent's decimal setting is used only when it exceeds 1; otherwise both values
            ' round to 2 places.
            If MyParent._Messungen.FehlerStellen > 1 Then

                Phosphat = Math.Round(Phosphat, MyParent._Messungen.FehlerStellen)
                dPhosphat = Math.Round(dPhosphat, MyParent._Messungen.FehlerStellen)
            Else
                Phosphat = Math.Round(Phosphat, 2)
                dPhosphat = Math.Round(dPhosphat, 2)
            End If

            ' Export happens before the protocol lines, with the mean extinction as the last
            ' argument.
            SaveExportDataset(ProbeExtinktion, Phosphat, Extinktion)

            If lstMischung.SelectedIndex <> 0 Then
                ' The percentage is twice the result, so a result of 10 shows as 20.
                Me.Prozent = 100 * Phosphat / 50
                Prozent = Math.Round(Prozent, 2)
            End If

            Messprotokoll.Append(MyParent._lang.GetLangVal("Photometer", "Zähler") & " : " & Zähler.ToString(CI) & vbNewLine)
            Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Bezeichnung") & " : " & txtBezeichnung.Text & vbNewLine)

            ' Both readings and the deviation are logged only when they differ by more than 1 %;
            ' otherwise only the rounded mean appears.
            If IstAbweichung Then
                Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " 1 : " & ProbeExtinktion(0).ToString(CI) & vbNewLine)
                Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " 2 : " & ProbeExtinktion(1).ToString(CI) & vbNewLine)
                Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Faktor", "Abweichung") & " : " & Me.Abweichung.ToString(CI) & vbNewLine)

            Else
                Messprotokoll.Append(MyParent._lang.GetLangVal("General", "Extinktion") & " : " & Math.Round(Extinktion, 3).ToString(CI) & vbNewLine)
            End If

            Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Messen", "Ist-Wert") & " : " & Phosphat.ToString(CI) & " (" & dPhosphat.ToString(CI) & ") " & Einheit & vbNewLine)
            lblErgebnis.Text = MyParent._lang.GetLangVal("frmCola_Messen", "Ist-Wert") & " : " & Phosphat.ToString(CI) & " (" & dPhosphat.ToString(CI) & ") " & Einheit


            If lstMischung.SelectedIndex <> 0 Then
                Messprotokoll.Append(MyParent._lang.GetLangVal("frmCola_Messen", "Prozent") & " : " & Prozent.ToString(CI) & vbNewLine)
                lblErgebnis.Text = lblErgebnis.Text & ", --> " & Prozent.ToString(CI) & " " & MyParent._lang.GetLangVal("frmCola_Messen", "Prozent")
            End If

            ' After a success the zero is kept for the next sample unless the user checks the box
            ' again.
            chkNeuNull.Checked = False
            chkNeuNull.Enabled = True  ' 6.11.2012
            ProgressBar1.Visible = False
            Return True


        Catch ex As Exception
            ' Any exception also halts the device and clears the wait cursor so the form is usable
            ' again.
            WriteError("Sub cmdOK_Click", ex)
            Application.UseWaitCursor = False
            MyParent.HaltMeasurement(True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Measures each batch row in order, then removes the rows that were measured. Column 1 holds
    ''' the name, column 2 the type and column 3 an optional suffix.
    ''' </summary>
    Private Sub RunSampleList()

        ' One flag per batch row, sized before the loop starts.
        Dim Used() As Boolean = New Boolean(ListTable.Rows.Count - 1) {}

        Try
            Dim Row As Data.DataRow
            For Cnt As Integer = 0 To ListTable.Rows.Count - 1
                Used(Cnt) = False
            Next

            For Cnt As Integer = 0 To ListTable.Rows.Count - 1
                ' Processes pending events so a Stop click is seen between rows.
                Application.DoEvents()
                Me.txtBezeichnung.Text = ListTable.Rows.Item(Cnt).Item(1).ToString
                MTyp = ListTable.Rows.Item(Cnt).Item(2)
                If MTyp > 2 Then
                    MTyp = 0
                End If

                ' Type 0, 1 or 2 selects the mix entry with the same index; changing the selection
                ' runs its handler, which resets the weight box.
                If lstMischung.SelectedIndex <> 0 And MTyp = 0 Then
                    lstMischung.SelectedIndex = 0
                End If

                If lstMischung.SelectedIndex <> 1 And MTyp = 1 Then
                    lstMischung.SelectedIndex = 1
                End If
                If lstMischung.SelectedIndex <> 2 And MTyp = 2 Then
                    lstMischung.SelectedIndex = 2
                End If


                If ListTable.Rows.Item(Cnt).Item(3).ToString <> String.Empty Then
                    Me.txtBezeichnung.Text &= " / " & ListTable.Rows.Item(Cnt).Item(3).ToString
                End If

                Dim ZählerVorher As Integer = Zähler
                ' Each row goes through the normal click path with its full validation; RunList is
                ' already False, so this measures one sample.
                cmdProbeMessen_Click(New Object, New EventArgs)
                ' A row counts as used only when its measurement succeeded (the counter advanced),
                ' so a rejected or failed row stays in the list.
                Used(Cnt) = Zähler > ZählerVorher
                If Not chkUseList.Checked Then Exit For

            Next

            ' Rows are removed from the end backward so the indices of rows still to be checked do
            ' not shift.
            For Cnt As Integer = ListTable.Rows.Count - 1 To 0 Step -1
                Row = ListTable.Rows.Item(Cnt)
                If Used(Cnt) Then
                    ListTable.Rows.Remove(Row)
                End If
            Next
            ' Unchecking runs chkUseList_CheckedChanged, which disables Stop and keeps RunList
            ' False.
            chkUseList.Checked = False

        Catch ex As Exception
            WriteError("Sub RunSampleList", ex)
        Finally
            Used = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Checking the box arms list mode only when the batch list has rows; with an empty list it
    ''' beeps and unchecks the box, which re-enters this handler through the Else branch.
    ''' </summary>
    Private Sub chkUseList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseList.CheckedChanged
        Try
            If Not IsActivated Then Return

            If chkUseList.Checked Then
                If ListTable.Rows.Count < 1 Then
                    cmdStop.Enabled = False
                    chkUseList.Checked = False
                    RunList = False
                    System.Media.SystemSounds.Hand.Play()
                Else
                    RunList = True
                    cmdStop.Enabled = True
                End If
            Else
                cmdStop.Enabled = False
                RunList = False
            End If
        Catch ex As Exception
            WriteError("Sub chkUseList", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only entry 1 shows the weight box and clears it, so the user must type a weight; every other
    ''' entry resets it to 20, which passes the range check.
    ''' </summary>
    Private Sub lstMischung_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMischung.SelectedIndexChanged
        Try
            If Not IsActivated Then Return

            Select Case lstMischung.SelectedIndex
                Case 1
                    txtEinwaage.Text = String.Empty
                    Label8.Text = "Einwaage :"
                    Label11.Text = "[g]"
                    Label8.Visible = True
                    Label11.Visible = True
                    txtEinwaage.Visible = True

                Case Else
                    txtEinwaage.Text = "20"
                    Label8.Visible = False
                    Label11.Visible = False
                    txtEinwaage.Visible = False

            End Select
        Catch ex As Exception
            WriteError("Sub lstMischung_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enter with a non-blank name starts a measurement, or the whole list when RunList is set.
    ''' </summary>
    Private Sub txtBezeichnung_KeyUp(ByVal sender As Object, ByVal e As Windows.Forms.KeyEventArgs) Handles txtBezeichnung.KeyUp
        If Not IsActivated Then Return
        If e.KeyCode = Keys.Return And txtBezeichnung.Text.Trim <> String.Empty Then cmdProbeMessen_Click(sender, New EventArgs)

    End Sub
    Private Sub txtBezeichnung_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBezeichnung.TextChanged
        If IsActivated Then Text_Changed(txtBezeichnung)
    End Sub

    Private Sub txtEinwaage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEinwaage.TextChanged
        If IsActivated Then Text_Changed(txtEinwaage)
    End Sub

    ''' <summary>
    ''' Passes the box to the parent's SetControlWindow once it holds non-blank text.
    ''' </summary>
    Private Sub Text_Changed(ByRef C As TextBox)
        Try
            If Not IsActivated Then Return
            If C.Text.Trim <> String.Empty Then
                MyParent.SetControlWindow(C)
            End If
        Catch ex As Exception
            WriteError("Sub Text_Changed, TextBox = " & C.Name, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Saves the factor dataset, restarts barcode mode if a connection type is set, unlocks the
    ''' online window, and closes that window if its grid holds no rows.
    ''' </summary>
    Private Sub frmCola_Messen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not Me.IsDisposed Then
                MyParent.ToolStripStatusLabel4.Text = "0 Byte"
                Call SaveDataset()


                If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then

                    MyParent._Com1.StartBarCode()
                End If

                If OnlineFenster IsNot Nothing Then
                    If Not OnlineFenster.IsDisposed Then
                        OnlineFenster.Is_Locked = False
                        If OnlineFenster.Grid1.Rows.Count < 1 Then
                            OnlineFenster.Close()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("frmCola_Messen_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the file with ds and its schema, but only when the file still exists; if it is
    ''' missing, nothing is written.
    ''' </summary>
    Private Sub SaveDataset()
        Try
            If System.IO.File.Exists(DatenPfad) Then
                System.IO.File.Delete(DatenPfad)
                ds.WriteXml(DatenPfad, Data.XmlWriteMode.WriteSchema)
            End If
        Catch ex As Exception
            WriteError("Sub SaveDataset", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the data objects and fonts and resets every field; after it MyParent is Nothing, so
    ''' WriteError can no longer report, but it swallows that failure.
    ''' </summary>
    Private Sub CleanUp()
        Try

            If ExTable IsNot Nothing Then
                ExTable.Dispose()
                ExTable = Nothing
            End If
            dr = Nothing
            If dv IsNot Nothing Then
                dv.Dispose()
                dv = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            OnlineFenster = Nothing
            ' The buffer is emptied before the reference is dropped.
            Messprotokoll.Remove(0, Messprotokoll.Length)
            Messprotokoll = Nothing


            ' -------- Fonts ----------
            If SmallFont IsNot Nothing Then
                SmallFont.Dispose()
                SmallFont = Nothing
            End If

            If BigFont IsNot Nothing Then
                BigFont.Dispose()
                BigFont = Nothing
            End If

            ListDS = Nothing
            ListTable = Nothing
            ExportRow = Nothing
            If ExportTable IsNot Nothing Then
                ExportTable.Dispose()
                ExportTable = Nothing
            End If

            ProbeExtinktion = Nothing
            ProbeExtinktion = Nothing
            CI = Nothing

            MyParent = Nothing
            RunList = False
            IsActivated = False
            IstAbweichung = False

            DatenPfad = String.Empty
            Einheit = String.Empty
            AlteBezeichnung = String.Empty
            Wellenlänge = String.Empty
            FirstCuvette = String.Empty
            DatenPfad = Nothing
            Einheit = Nothing
            AlteBezeichnung = Nothing
            Wellenlänge = Nothing
            FirstCuvette = Nothing
            Phosphat = Nothing
            dPhosphat = Nothing
            Prozent = Nothing
            Faktor = Nothing
            dFaktor = Nothing
            Abweichung = Nothing
            Zähler = Nothing

            MTyp = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the form's Dispose(True) and suppresses finalization; any exception is ignored.
    ''' </summary>
    Public Overloads Sub Dispose()

        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
End Class
