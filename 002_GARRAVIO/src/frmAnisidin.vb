''' <summary>
''' Runs an anisidine-value measurement on the photometer at 350 nm and records every reading. The
''' parent form frmUVIS must be assigned through SetMyParent before the form loads, because it
''' supplies the photometer link, the language texts, the batch list and the export template. The OK
''' button checks the inputs and, for each sample, Messen walks through an optional zero, then the
''' A1, A2 and (for the DGF method) A0 readings, with GetAbsorption and CalculateResult doing the
''' work. Each reading is added as a row to ExTable, which feeds the protocol and the office export,
''' and a row is also passed to the online window. When the batch-list checkbox is on, the next OK
''' click runs RunSampleList instead, which measures the list rows one after another.
''' </summary>
Friend Class frmAnisidin

    ''' <summary>
    ''' The parent form supplies the photometer link (_Com1), the device state, the language texts
    ''' and the export paths. Almost every method dereferences it, so it has to be set through
    ''' SetMyParent before Load runs.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    Private ListDS As DataSet = Nothing
    Private ListTable As DataTable = Nothing
    ''' <summary>
    ''' Set by the batch-list checkbox and read by the next OK click, which clears it and then runs
    ''' RunSampleList.
    ''' </summary>
    Private RunList As Boolean = False

    ''' <summary>
    ''' Grows by one row per reading and lives as long as the form does. GetProtocol and the two
    ''' office buttons read it, so their output covers every reading taken since the form opened.
    ''' </summary>
    Private ExTable As DataTable = Nothing
    Private ExRow As DataRow = Nothing

    Private ExportRow As DataRow = Nothing
    Private ExportTable As DataTable = Nothing

    Private OnlineFenster As frmOnline = Nothing
    Private Protokoll As String = String.Empty

    ''' <summary>
    ''' The state of the reading in progress, which FillExRow and SaveExportDataset read. A value of
    ''' -99 from GetAbsorption means the reading was cancelled.
    ''' </summary>
    Private PresentResult As Double = -99
    Private PresentAbsorption As Double = -99
    Private PresentSample As String = String.Empty
    Private PresentMeasurement As Integer = -99
    ''' <summary>
    ''' Index 0 holds A1 (the sample), 1 holds A2 (the blank) and 2 holds A0. CalculateResult reads
    ''' them in that order.
    ''' </summary>
    Private Abs(2) As Double

    ''' <summary>
    ''' The name of the last sample measured. When the parent's IsSave flag is on, Messen refuses to
    ''' measure the same name again. Error paths clear it so that the same sample can be retried.
    ''' </summary>
    Private AlteBezeichnung As String = String.Empty
    Private FirstCuvette As String = String.Empty

    Private PresentStatus As String = String.Empty

    ''' <summary>
    ''' Counts completed measurement runs. Messen raises it only after the final reading, and
    ''' RunSampleList compares it before and after each OK click to tell whether a list row was
    ''' really measured.
    ''' </summary>
    Private Zähler As Integer = 0
    ''' <summary>
    ''' Stays False until the form is first shown. Until then the TextChanged, SelectedIndexChanged
    ''' and checkbox handlers ignore the changes made by Load and Set_Text.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Taken from the batch list. CalculateResult multiplies the result by (1 + this value), so 0
    ''' leaves the result unchanged.
    ''' </summary>
    Private Verdünnungsfaktor As Integer = 0

    Private StandardMeasurement As frmUVIS.StandardMeasurement = Nothing

#Region "Eigenschaften"


    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            OnlineFenster = value
        End Set
    End Property

    ''' <summary>
    ''' Runs at the end of FormClosing. It disposes the two tables this form created and drops its
    ''' references to the rows, the online window and the list.
    ''' </summary>
    Private Sub CleanUp(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Try
            If Not ExTable Is Nothing Then
                ExTable.Dispose()
                ExTable = Nothing
            End If
            ExRow = Nothing
            OnlineFenster = Nothing
            ListDS = Nothing
            ListTable = Nothing
            ExportRow = Nothing
            If Not ExportTable Is Nothing Then
                ExportTable.Dispose()
                ExportTable = Nothing
            End If
            Abs = Nothing
            Abs = Nothing
        Catch ex As Exception
            WriteError("Sub Cleanup", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlocks the online window so it can be used on its own again, and closes it when its grid
    ''' holds no rows. Closing is cancelled when this form is already disposed.
    ''' </summary>
    Private Sub frmAnisidin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not Me.IsDisposed Then
                If Not OnlineFenster Is Nothing Then
                    If Not OnlineFenster.IsDisposed Then
                        OnlineFenster.Is_Locked = False
                        If OnlineFenster.Grid1.Rows.Count < 1 Then OnlineFenster.Close()
                    End If
                End If

                OnlineFenster.Is_Locked = False
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            WriteError("Sub frmAnisidin_FormClosing", ex)
        End Try
        CleanUp(sender, e)
    End Sub

    Private Sub CleanUp()
        Try
            If Not ListTable Is Nothing Then
                ListTable.Dispose()
                ListTable = Nothing
            End If
            If Not ListDS Is Nothing Then
                ListDS.Dispose()
                ListDS = Nothing
            End If
            RunList = False
            ExTable = Nothing
            ExRow = Nothing
            ExportRow = Nothing
            ExportTable = Nothing
            OnlineFenster = Nothing
            Protokoll = Nothing
            PresentResult = Nothing
            PresentAbsorption = Nothing
            PresentSample = Nothing
            PresentMeasurement = Nothing
            Abs = Nothing
            Abs = Nothing
            AlteBezeichnung = Nothing
            FirstCuvette = Nothing
            PresentStatus = Nothing
            Zähler = Nothing
            IsActivated = Nothing
            Verdünnungsfaktor = Nothing
            StandardMeasurement = Nothing
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the form's Dispose(Boolean) and suppresses finalization. Failures are ignored.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the form name and the caller to the exception text and hands it to the parent's
    ''' error log. Failures are swallowed, so an error while logging cannot raise a second error.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim Message As String
        Try
            Message = "Form " & Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Message, e)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "New, Dispose"

    ''' <summary>
    ''' Runs its body once. Because IsActivated is already True by then, ticking the checkbox when
    ''' the batch list has rows fires the CheckedChanged handler, which arms RunList and enables the
    ''' stop button.
    ''' </summary>
    Private Sub frmAnisidin_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If Not IsActivated Then
                IsActivated = True
                If ListTable.Rows.Count > 0 Then
                    chkProbenliste.Checked = True
                    chkProbenliste.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmAnisidin_Shown", ex)
        End Try
    End Sub

    Friend Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            StandardMeasurement = Nothing
            Abs.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#End Region

#Region "Eigenschaften"

    ''' <summary>
    ''' The setter also loads the parent's batch list. Shown and the checkbox handler assume
    ''' ListTable is set, so this must be assigned before the form is shown.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ListDS = MyParent.Batch_List
            ListTable = ListDS.Tables(0)
        End Set
    End Property


#End Region

#Region "Allgemeine Methoden"

    ''' <summary>
    ''' The form's size is fixed, and the height is increased by 12 when the parent says it is not
    ''' running on Vista. Office export and stop stay disabled until there is data or a list is
    ''' running, and a new zero is forced for the first measurement.
    ''' </summary>
    Private Sub frmAnisidin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 460
            Me.Height = 485
            If MyParent.Runs_On_Vista = False Then Me.Height += 12
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Set_Text()
            cmdExcel.Enabled = False
            cmdOpenOffice.Enabled = False
            cmdStop.Enabled = False
            chkProbenliste.Checked = False
            chkNeuNull.Checked = True
            chkNeuNull.Enabled = False
            ' No standard is active for samples entered by hand. Only RunSampleList sets a nominal
            ' value.
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0

            CreateExTable()
            ' Serves as the template for rows sent to the online window. SaveExportDataset creates
            ' each export row from this table.
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table

            ' Setting both limits to the current size stops the user from resizing the form.
            MinimumSize = Size
            MaximumSize = Size

        Catch ex As Exception
            WriteError("Sub frmAnisidin_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the language texts, pushes the title to the online window and fills the method list.
    ''' Selecting index 0 in the list applies the DGF input defaults through SetDGF.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = "MN - UV/VIS : " & MyParent._lang.GetLangVal("frmUVIS", "mnAnisidinzahl")
            If Not OnlineFenster Is Nothing Then
                If Not OnlineFenster.IsDisposed Then
                    OnlineFenster.Parent_Title = Me.Text
                End If
            End If
            txtVolumen.Text = "25"
            ' The default for Q uses the decimal separator of the current culture. SetDGF, which
            ' runs next, sets it to the dot form again.
            If System.Windows.Forms.Application.CurrentCulture.Name = "de-DE" Then
                txtQ.Text = "0,01"
            Else
                txtQ.Text = "0.01"
            End If
            SetDGF()
            lblErgebnis.Text = String.Empty
            lblA0.Text = String.Empty
            lblA1.Text = String.Empty
            lblA2.Text = String.Empty
            lblBezeichnung.Text = MyParent._lang.GetLangVal("General", "Bezeichnung") & " :"
            GroupBox1.Text = MyParent._lang.GetLangVal("frmEnzyme", "ProbeKurz")
            GroupBox2.Text = MyParent._lang.GetLangVal("General", "Messung")
            chkNeuNull.Text = MyParent._lang.GetLangVal("frmFarbe", "chkNeu")
            chkProbenliste.Text = MyParent._lang.GetLangVal("General", "UseBatchList")
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            lstMethode.Items.Add(MyParent._lang.GetLangVal("General", "AuswertungNach") & " DGF C-VI 6e (05)")
            lstMethode.Items.Add(MyParent._lang.GetLangVal("General", "AuswertungNach") & " Ph. Eur. 7.0/2.05.36.00")
            lstMethode.SelectedIndex = 0
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Close()
    End Sub

    ''' <summary>
    ''' Names ExTable and exports it through the parent. The False argument here and True in the
    ''' Excel handler select the target format. A table that is not yet in a DataSet is wrapped in a
    ''' temporary one for the call.
    ''' </summary>
    Private Sub cmdOpenOffice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpenOffice.Click
        Try
            ExTable.TableName = "ANISIDINE"
            If ExTable.DataSet Is Nothing Then
                Using MyDataset As New DataSet
                    MyDataset.Locale = CI
                    MyDataset.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(MyDataset, False, MyParent.Export_Data_Path, True)
                End Using
            Else
                Dim MyDS As DataSet = ExTable.DataSet
                Try
                    MyDS.Locale = CI
                    MyParent.SaveOfficeTable(MyDS, False, MyParent.Export_Data_Path, True)
                Finally
                    If Not MyDS Is Nothing Then MyDS.Dispose()
                End Try
            End If
        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

    Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExcel.Click
        Try
            ExTable.TableName = "ANISIDINE"
            If ExTable.DataSet Is Nothing Then
                Using MyDataset As New DataSet
                    MyDataset.Locale = CI
                    MyDataset.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(MyDataset, True, MyParent.Export_Data_Path, True)
                End Using
            Else
                Dim MyDS As DataSet = ExTable.DataSet
                Try
                    MyDS.Locale = CI
                    MyParent.SaveOfficeTable(MyDS, True, MyParent.Export_Data_Path, True)
                Finally
                    If Not MyDS Is Nothing Then MyDS.Dispose()
                End Try
            End If
        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the text protocol to the clipboard. A sample name is required, and nothing is copied
    ''' when there are no readings yet, because GetProtocol then returns an empty string.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            If txtBezeichnung.Text.Trim = String.Empty Then
                txtBezeichnung.Focus()
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Protokoll = GetProtocol()
            ' When the printer settings ask for it, the parent registers a document ID for this
            ' sample name and the ID is appended to the protocol.
            If MyParent._Printer.UseGUID Then
                Protokoll &= vbNewLine
                Protokoll &= "Document ID : " & MyParent.WriteGUID("Anisidinzahl", txtBezeichnung.Text)
            End If
            If Protokoll.Trim.Length > 0 Then
                Clipboard.SetText(Protokoll)
            End If
        Catch ex As Exception
            WriteError("cmdCopy_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the protocol and hands it to the parent for printing. A sample name is required
    ''' first.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            If txtBezeichnung.Text.Trim = String.Empty Then
                txtBezeichnung.Focus()
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Using MyPrintDialog As New PrintDialog, MyPrintPreviewDialog As New PrintPreviewDialog
                Dim Time As String = String.Empty
                Protokoll = GetProtocol()
                ' Holding Ctrl while clicking passes True to Print_Protocol; a plain click passes
                ' False.
                If ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(Protokoll, Text, True)
                Else
                    MyParent.Print_Protocol(Protokoll, Text, False)
                End If
                MyParent._Writer.Save_Message = "   --- report printed on " & Time & " from frmBericht"
            End Using
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking the box clears RunList through its handler. RunSampleList checks the box after
    ''' each row, so a list that is running stops after the current sample.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        chkProbenliste.Checked = False
    End Sub

    ''' <summary>
    ''' Checks the inputs and the photometer, then either starts the batch list or measures one
    ''' sample through Messen. The parent's disconnect button and menu item are disabled while
    ''' measuring and enabled again at the end.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim ButtonEnabled As Boolean = False
        Dim StatusString As String
        Try
            ' A sample name is needed only for manual runs, because RunSampleList fills the name
            ' from each list row.
            If txtBezeichnung.Text.Trim = String.Empty And (chkProbenliste.Checked = False) Then
                MyParent.SetControlRed(txtBezeichnung, String.Empty, True)
                Exit Sub
            End If

            If txtMasse.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtMasse, String.Empty, True)
                Exit Sub
            End If
            ' Val only understands a dot as the decimal separator. "0,5" would read as 0 and fail
            ' the check below, so commas are turned into dots first.
            txtMasse.Text = txtMasse.Text.Replace(",", ".")
            If Val(txtMasse.Text.Trim) = 0 Or Val(txtMasse.Text.Trim) < 0 Then
                MyParent.SetControlRed(txtMasse, String.Empty, True)
                Exit Sub
            End If

            If txtQ.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtQ, String.Empty, True)
                Exit Sub
            End If
            txtQ.Text = txtQ.Text.Replace(",", ".")
            If Val(txtQ.Text.Trim) = 0 Or Val(txtQ.Text.Trim) < 0 Then
                MyParent.SetControlRed(txtQ, String.Empty, True)
                Exit Sub
            End If

            If txtVolumen.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtVolumen, String.Empty, True)
                Exit Sub
            End If
            txtVolumen.Text = txtVolumen.Text.Replace(",", ".")
            If Val(txtVolumen.Text.Trim) = 0 Or Val(txtVolumen.Text.Trim) < 0 Then
                MyParent.SetControlRed(txtVolumen, String.Empty, True)
                Exit Sub
            End If

            ' With a connection the barcode reading is stopped before measuring; without one the
            ' click is rejected with a beep.
            If MyParent.CheckConnection(sender, e) Then
                StatusString = MyParent._Com1.StopBarCode()
                System.Windows.Forms.Application.UseWaitCursor = True
            Else
                System.Media.SystemSounds.Hand.Play()
                System.Windows.Forms.Application.UseWaitCursor = False
                Exit Sub
            End If
            If MyParent._Com1.Status = False Then
                StatusString = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(StatusString, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                System.Windows.Forms.Application.UseWaitCursor = False
                Exit Sub
            End If
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            ' RunList is cleared before the list starts, so the OK clicks that RunSampleList
            ' issues for each row take the single-sample path below instead of starting the list
            ' again.
            If RunList Then
                RunList = False
                RunSampleList()
                Exit Sub
            End If

            If MyParent.btnTrennen.Enabled Then
                ButtonEnabled = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            ClearResult()
            Messen()
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
        ' Measuring can take a long time and close the form, so the parent's buttons are only
        ' re-enabled while the form and the parent still exist.
        If Me.IsDisposed Or MyParent Is Nothing Then Exit Sub
        If ButtonEnabled Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the name box starts a measurement when a name is present.
    ''' </summary>
    Private Sub txtBezeichnung_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtBezeichnung.KeyUp
        If e.KeyCode = Keys.Enter And Not txtBezeichnung.Text.Trim = String.Empty Then
            cmdOK_Click(sender, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Turning the box on with an empty batch list turns it back off and beeps. Otherwise RunList
    ''' and the stop button follow the box.
    ''' </summary>
    Private Sub chkProbenliste_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkProbenliste.CheckedChanged
        Try
            If Not IsActivated Then Exit Sub
            ' An empty list is reloaded from the parent, so rows added there after this form
            ' opened are picked up.
            If ListTable.Rows.Count = 0 Then
                ListDS = MyParent.Batch_List
                ListTable = ListDS.Tables(0)
            End If
            If chkProbenliste.Checked Then
                If ListTable.Rows.Count < 1 Then
                    cmdStop.Enabled = False
                    chkProbenliste.Checked = False
                    RunList = False
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
                RunList = True
                cmdStop.Enabled = True
            Else
                cmdStop.Enabled = False
                RunList = False
            End If

        Catch ex As Exception
            WriteError("Sub chkProbenliste_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' After activation, any non-empty input is passed to the parent's SetControlWindow, the same
    ''' parent helper that cmdOK_Click calls after it marks a field with SetControlRed.
    ''' </summary>
    Private Sub txtVolumen_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtVolumen.TextChanged
        If Not IsActivated Then Exit Sub
        If txtVolumen.Text.Length > 0 Then MyParent.SetControlWindow(txtVolumen)
    End Sub

    Private Sub txtMasse_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtMasse.TextChanged
        If Not IsActivated Then Exit Sub
        If txtMasse.Text.Length > 0 Then MyParent.SetControlWindow(txtMasse)
    End Sub

    Private Sub txtQ_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtQ.TextChanged
        If Not IsActivated Then Exit Sub
        If txtQ.Text.Length > 0 Then MyParent.SetControlWindow(txtQ)
    End Sub

    Private Sub txtBezeichnung_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBezeichnung.TextChanged
        If Not IsActivated Then Exit Sub
        If txtBezeichnung.Text.Length > 0 Then MyParent.SetControlWindow(txtBezeichnung)
    End Sub

    ''' <summary>
    ''' Index 0 is the DGF method and index 1 is the Ph. Eur. method. The order matches the items
    ''' added in Set_Text.
    ''' </summary>
    Private Sub lstMethode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstMethode.SelectedIndexChanged
        If Not IsActivated Then Exit Sub
        Select Case lstMethode.SelectedIndex
            Case 0
                SetDGF()
            Case 1
                SetPh()
        End Select
    End Sub

    ''' <summary>
    ''' DGF mode uses the formula 100 × Q × V, shows the A0 labels and lets the user edit m, V and
    ''' Q. The mass is cleared so it has to be entered for each method change.
    ''' </summary>
    Private Sub SetDGF()
        Label14.Text = "100 x Q x V"
        Label21.Visible = True
        Label22.Visible = True
        Label23.Visible = True
        Label4.Visible = True
        Label6.Visible = True
        Label10.Visible = True
        lblA0.Visible = True
        Label28.Visible = False
        Label24.Visible = True
        Label25.Visible = True
        Label26.Visible = True
        txtMasse.Enabled = True
        txtVolumen.Enabled = True
        txtQ.Enabled = True
        txtMasse.Text = String.Empty
        txtVolumen.Text = "25"
        txtQ.Text = "0.01"
    End Sub

    ''' <summary>
    ''' Ph. Eur. mode fixes m at 0.5 g and V at 25 ml and disables the inputs, because
    ''' CalculateResult uses a constant 25 here and divides by m. The A0 reading is not taken in
    ''' this mode.
    ''' </summary>
    Private Sub SetPh()
        Label14.Text = "25"
        Label21.Visible = False
        Label22.Visible = False
        Label23.Visible = False
        Label4.Visible = False
        Label6.Visible = False
        Label10.Visible = False
        lblA0.Visible = True
        Label28.Visible = True
        Label24.Visible = False
        Label25.Visible = False
        Label26.Visible = False
        txtMasse.Enabled = False
        txtVolumen.Enabled = False
        txtQ.Enabled = False
        txtMasse.Text = "0.5"
        txtVolumen.Text = "25"
        txtQ.Text = "0.01"
    End Sub

    ''' <summary>
    ''' The column order here is fixed. FillExRow writes by index and GetProtocol reads by index, so
    ''' any new column has to go at the end.
    ''' </summary>
    Private Sub CreateExTable()
        Try
            ExTable = New DataTable
            ExTable.Locale = CI
            ExTable.Columns.Add("Index", Type.GetType("System.Int32"))    '0
            ExTable.Columns.Add("Wavelength", Type.GetType("System.String")) '1
            ExTable.Columns.Add("Name", Type.GetType("System.String"))      '2
            ExTable.Columns.Add("Type", Type.GetType("System.String"))      '3
            ExTable.Columns.Add("Abs", Type.GetType("System.Double"))      '4
            ExTable.Columns.Add("Result", Type.GetType("System.Double"))      '5
            ExTable.Columns.Add("Date", Type.GetType("System.String"))      '6
            ExTable.Columns.Add("Time", Type.GetType("System.String"))      '7
            ExTable.Columns.Add("Operator", Type.GetType("System.String"))      '8
            ExTable.Columns.Add("Status", Type.GetType("System.String"))      '9
            ExTable.Columns.Add("Dilution", Type.GetType("System.Int32"))      '10
            ExTable.Columns.Add("Remark", Type.GetType("System.String"))      '11
        Catch ex As Exception
            WriteError("Sub CreateDataTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row to ExTable for the current reading, using the Present* fields set by Messen.
    ''' </summary>
    Private Sub FillExRow()
        Try
            ExRow = ExTable.NewRow()
            ' The index is the row count before the add, so the first row gets 0.
            ExRow(0) = ExTable.Rows.Count
            ExRow(1) = "350 nm"
            ExRow(2) = txtBezeichnung.Text
            ' A nominal value above 0 comes only from a batch-list standard. The reading is then
            ' marked "(S)" and the nominal value goes into the remark.
            If StandardMeasurement.NominalValue > 0 Then
                ExRow(3) = PresentSample & " (S)"
            Else
                ExRow(3) = PresentSample
            End If
            ExRow(4) = PresentAbsorption
            ExRow(5) = PresentResult
            ExRow(6) = MyParent.Get_Date_String
            ExRow(7) = MyParent.Get_Time_String
            ExRow(8) = MyParent._MN_User.User_Name
            ExRow(9) = PresentStatus
            ExRow(10) = Verdünnungsfaktor
            If StandardMeasurement.NominalValue > 0 Then
                ExRow(11) = MyParent._lang.GetLangVal("PR", "Sollwert") & " : " & StandardMeasurement.NominalValue.ToString(CI)
            Else
                ExRow(11) = String.Empty
            End If
            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            WriteError("Sub FillExRow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a row from the export template for the current reading and hands it to the online
    ''' window.
    ''' </summary>
    Private Sub SaveExportDataset()
        Dim Range As String = String.Empty

        Try
            ' OutOfRange is set by GetAbsorption and cleared only when Messen starts. Once one
            ' reading of a run is above 3.5, that run's later rows are also marked "> 3.5" before
            ' their status.
            If MyParent._Geraet.OutOfRange Then
                Range = "> 3.5"
            Else
                Range = String.Empty
            End If
            If Range = String.Empty Then
                Range = PresentStatus
            Else
                Range = Range & ", " & PresentStatus
            End If
            ExportRow = ExportTable.NewRow()
            ExportRow(0) = "380"
            ExportRow(1) = "Ansidine Index"
            ExportRow(2) = txtBezeichnung.Text
            ExportRow(3) = MyParent.Get_Date_String
            ExportRow(4) = MyParent.Get_Time_String
            ExportRow(5) = Zähler.ToString(CI)
            ' Column 6 holds the result only for the third (A0) reading and holds the absorbance
            ' for the others. In Ph. Eur. mode the result therefore reaches ExTable but not this
            ' column.
            If PresentMeasurement = 3 Then
                ExportRow(6) = PresentResult
            Else
                ExportRow(6) = PresentAbsorption
            End If
            ExportRow(7) = String.Empty
            ExportRow(8) = Range
            ExportRow(9) = Verdünnungsfaktor.ToString(CI)
            ExportRow(10) = MyParent._MN_User.User_Name
            ExportRow(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow(12) = 3
            ExportRow(13) = True
            ExportRow(16) = "---"
            ExportRow(17) = "---"
            ' The raw absorbance of the current step. For example, PresentMeasurement 2 reads
            ' Abs(1), the A2 value.
            ExportRow(20) = Abs(PresentMeasurement - 1)
            ExportRow(21) = False
            OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing
        Catch ex As Exception
            WriteError("Sub SaveExportDataset", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each list row's name, dilution and standard values into the form's fields, then
    ''' measures the row through cmdOK_Click.
    ''' </summary>
    Private Sub RunSampleList()
        ' A row is flagged only when its cmdOK_Click measured it (Zähler advanced). Only flagged
        ' rows are removed afterwards, so rows skipped by a stop or not measured stay in the batch
        ' list.
        Dim ReadyMemory(ListTable.Rows.Count - 1) As Boolean
        Try
            ReadyMemory.Initialize()
            Dim ZeileA As DataRow
            For i As Integer = 0 To ListTable.Rows.Count - 1
                ReadyMemory(i) = False
            Next

            For i As Integer = 0 To ListTable.Rows.Count - 1
                StandardMeasurement.NominalValue = 0
                StandardMeasurement.Tolerance = 0

                ' Lets pending clicks run between samples, so the stop button can uncheck the box
                ' before the next row starts.
                System.Windows.Forms.Application.DoEvents()
                txtBezeichnung.Text = ListTable.Rows(i).Item(1).ToString
                ' Column 2 holds the dilution and column 4 is the standard flag. When the flag is
                ' non-zero, columns 5 and 6 give the nominal value and the tolerance.
                Verdünnungsfaktor = CInt(ListTable.Rows(i).Item(2))
                If CInt(ListTable.Rows(i).Item(4)) <> 0 Then
                    StandardMeasurement.NominalValue = CDbl(ListTable.Rows(i).Item(5))
                    StandardMeasurement.Tolerance = CDbl(ListTable.Rows(i).Item(6))
                End If
                ' A non-empty column 3 is appended to the name, so for example "Oil" and "B" give
                ' "Oil / B".
                If Not ListTable.Rows(i).Item(3).ToString = String.Empty Then txtBezeichnung.Text &= " / " & ListTable.Rows(i).Item(3).ToString
                Dim ZählerVorher As Integer = Zähler
                cmdOK_Click(New Object, New System.EventArgs)
                ReadyMemory(i) = Zähler > ZählerVorher
                If Not chkProbenliste.Checked Then Exit For
            Next

            ' Rows are removed from the end so that the remaining indexes still match
            ' ReadyMemory.
            For i As Integer = ListTable.Rows.Count - 1 To 0 Step -1
                ZeileA = ListTable.Rows(i)
                If ReadyMemory(i) Then
                    ListTable.Rows.Remove(ZeileA)
                End If
            Next
            ' Turns the list mode off through the checkbox handler once the loop ends.
            chkProbenliste.Checked = False

        Catch ex As Exception
            WriteError("Sub RunSampleList", ex)
        Finally
            ReadyMemory = Nothing
            ReadyMemory = Nothing
            ' A sample measured by hand after the list is neither diluted nor a standard.
            Verdünnungsfaktor = 0
            StandardMeasurement.NominalValue = 0
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shown values and removes the red highlighting that Messen applies to out-of-range
    ''' A1 and A2.
    ''' </summary>
    Private Sub ClearResult()
        lblErgebnis.Text = String.Empty
        lblA0.Text = String.Empty
        lblA1.Text = String.Empty
        lblA2.Text = String.Empty
        lblA1.ForeColor = Color.Black
        lblA2.ForeColor = Color.Black
        lblA1.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        lblA2.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Runs one full measurement: it moves to 350 nm, takes an optional zero, then reads A1 and A2,
    ''' and A0 for DGF. Each reading is validated, added to ExTable and exported. A -99 from
    ''' GetAbsorption leaves the Try early, which skips the counter increment so RunSampleList does
    ''' not mark the row as done.
    ''' </summary>
    Private Sub Messen()
        Dim Antwort As String = String.Empty
        Dim Message As String = String.Empty
        Dim CheckError As Boolean = False

        Try
            MyParent.StartMeasurement()

            cmdOK.Enabled = False
            ' When the parent's IsSave flag is on, a sample has to have a new, non-empty name.
            If MyParent._Software.IsSave AndAlso (txtBezeichnung.Text = String.Empty Or txtBezeichnung.Text = AlteBezeichnung) Then
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                txtBezeichnung.Focus()
                cmdOK.Enabled = True
                Exit Sub
            End If

            AlteBezeichnung = txtBezeichnung.Text

            MyParent._Software.IsBusy = True
            ' Cleared here so that the "> 3.5" flag in the export covers only this run's readings.
            MyParent._Geraet.OutOfRange = False

            System.Windows.Forms.Application.UseWaitCursor = True

            ' If the photometer was left at another wavelength after a measurement here, the old
            ' zero is no longer valid, so a new zero is forced and the user is told.
            If "350" <> MyParent._Com1.Last_Wave_Length_Position And Zähler > 0 Then
                chkNeuNull.Checked = True
                chkNeuNull.Enabled = False
                Dim Meldung As String = MyParent._lang.GetLangVal("clsRemoteControl", "WaveLengthChanged")
                MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            MyParent._MNMessage.Hide()

            ' Every reading in this form is taken at 350 nm.
            Antwort = MyParent._Com1.GoToW("350", False, False)
            If Not MyParent._Com1.Status = True Then
                MyParent.HaltMeasurement(True)
                Message = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                AlteBezeichnung = String.Empty
                cmdOK.Enabled = True
                System.Windows.Forms.Application.UseWaitCursor = False
                Exit Sub
            End If

            ' The zero step asks for the blank cuvette and waits for it, checks that it is the 10
            ' mm type, zeroes the device, then asks for removal and waits again (WaitForCuvette
            ' with True).
            If chkNeuNull.Checked Then

                Message = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
                Message &= vbNewLine & "NULL = Isooctan"
                MyParent._MNMessage.txtLabel.Text = Message
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
                MyParent._MNMessage.BringToFront()
                MyParent._MNMessage.Show()
                Message = MyParent._Com1.WaitForCuvette(False, False)

                MyParent._MNMessage.Hide()

                FirstCuvette = MyParent._Com1.GetCuvette
                ' Only a 10 mm cuvette is accepted for the zero. Any other type cancels the run
                ' before zeroing.
                If Not FirstCuvette.Trim = "10" Then
                    System.Media.SystemSounds.Asterisk.Play()
                    Antwort = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette") & vbNewLine & "10 mm!"
                    MessageBox.Show(Antwort, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    cmdOK.Enabled = True
                    System.Windows.Forms.Application.UseWaitCursor = False
                    Exit Sub
                End If
                Message = MyParent._Com1.GetZero
                If Not MyParent._Com1.Status = True Then
                    MyParent.HaltMeasurement(True)
                    Message = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AlteBezeichnung = String.Empty
                    cmdOK.Enabled = True
                    System.Windows.Forms.Application.UseWaitCursor = False
                    Exit Sub
                End If

                Message = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                Message &= vbNewLine & "NULL"
                MyParent._MNMessage.txtLabel.Text = Message
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
                MyParent._MNMessage.Show()
                MyParent._MNMessage.BringToFront()
                Message = MyParent._Com1.WaitForCuvette(True, False)
                MyParent._MNMessage.Hide()
                ' After a successful zero the box is cleared but left enabled. Later runs reuse
                ' this zero unless the user ticks the box or the wavelength check above forces it.
                chkNeuNull.Checked = False
                chkNeuNull.Enabled = True
            End If

            Message = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            Message = Message & vbNewLine & txtBezeichnung.Text
            Message = Message & vbNewLine & "A1 (" & MyParent._lang.GetLangVal("frmAnsidin", "Probe1") & ")"
            ' A1 is the sample reading and must lie between 0.2 and 0.8. Outside that range it is
            ' marked in red and the status becomes an error, but the run continues.
            PresentMeasurement = 1
            PresentSample = "A1"
            PresentAbsorption = GetAbsorption(Message)
            If PresentAbsorption = -99 Then Exit Try
            PresentStatus = "OK"
            If PresentAbsorption < 0.2 Then
                PresentStatus = "ERR A1 < 0.2"
                lblA1.Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
                lblA1.ForeColor = Color.Red
                CheckError = True
            End If
            If PresentAbsorption > 0.8 Then
                PresentStatus = "ERR A1 > 0.8"
                lblA1.Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
                lblA1.ForeColor = Color.Red
                CheckError = True
            End If
            lblA1.Text = Format(PresentAbsorption, "0.000")
            ' The A1 row carries a result of 0, because the result needs the later readings.
            PresentResult = 0
            Abs(0) = PresentAbsorption
            FillExRow()
            SaveExportDataset()

            Message = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
            Message = Message & vbNewLine & txtBezeichnung.Text
            Message = Message & vbNewLine & "A2 (" & MyParent._lang.GetLangVal("frmAnsidin", "Blind") & ")"
            ' A2 is the blank reading. Anything above 0.2 is flagged the same way as a bad A1.
            PresentMeasurement = 2
            PresentSample = "A2"
            PresentStatus = "OK"
            PresentAbsorption = GetAbsorption(Message)
            If PresentAbsorption = -99 Then Exit Try
            lblA2.Text = Format(PresentAbsorption, "0.000")
            If PresentAbsorption > 0.2 Then
                PresentStatus = "ERR A2 > 0.2"
                lblA2.Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
                lblA2.ForeColor = Color.Red
                CheckError = True
            End If
            ' In DGF mode A2 is only stored. In Ph. Eur. mode A2 is the last reading, so the
            ' result is calculated and written with this row.
            If lstMethode.SelectedIndex = 0 Then
                PresentResult = 0
                Abs(1) = PresentAbsorption
                FillExRow()
                SaveExportDataset()
            Else
                Abs(1) = PresentAbsorption
                PresentResult = CalculateResult()
                PresentResult = Math.Round(PresentResult, 1)
                If PresentResult < 0 Then
                    PresentStatus = "ERR AN < 0"
                End If
                FillExRow()
                SaveExportDataset()
            End If

            ' The third reading is taken only for DGF. Its status collects the earlier range
            ' errors as "ERROR!", unless the result itself turns out negative.
            If lstMethode.SelectedIndex = 0 Then
                Message = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                Message = Message & vbNewLine & txtBezeichnung.Text
                Message = Message & vbNewLine & "A0 (" & MyParent._lang.GetLangVal("frmAnsidin", "Probe2") & ")"
                PresentMeasurement = 3
                PresentSample = "A0"
                If CheckError Then
                    PresentStatus = "ERROR!"
                Else
                    PresentStatus = "OK"
                End If
                PresentAbsorption = GetAbsorption(Message)
                If PresentAbsorption = -99 Then Exit Try
                lblA0.Text = Format(PresentAbsorption, "0.000")
                Abs(2) = PresentAbsorption

                PresentResult = CalculateResult()
                PresentResult = Math.Round(PresentResult, 1)
                If PresentResult < 0 Then
                    PresentStatus = "ERR AN < 0"
                End If
                FillExRow()
                SaveExportDataset()
            End If

            lblErgebnis.Text = " = " & PresentResult.ToString(CI)
            ' Raised only when every reading of the run succeeded.
            Zähler = Zähler + 1


            ' There is now data in ExTable, so the parent decides whether the two office buttons
            ' can be enabled.
            MyParent.CheckOfficeButton(cmdExcel, True)
            MyParent.CheckOfficeButton(cmdOpenOffice, False)
            MyParent.HaltMeasurement(False)
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent.HaltMeasurement(True)
            Exit Sub
        End Try

        cmdOK.Enabled = True
        System.Windows.Forms.Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Returns the anisidine value from the stored absorbances and the inputs. It returns -99 if
    ''' the calculation throws.
    ''' </summary>
    Private Function CalculateResult() As Double
        Dim MyResult As Double = -99
        Try
            Dim Q As Double
            Dim V As Double
            Dim M As Double

            ' Commas are normalised to dots because Val only reads a dot.
            txtVolumen.Text = txtVolumen.Text.Replace(",", ".").Trim
            txtQ.Text = txtQ.Text.Replace(",", ".").Trim
            txtMasse.Text = txtMasse.Text.Replace(",", ".").Trim

            Q = Val(txtQ.Text)
            V = Val(txtVolumen.Text)
            M = Val(txtMasse.Text)

            If lstMethode.SelectedIndex = 0 Then
                ' DGF: 1.2 × (A1 − A2 − A0) × 100 × Q × V / m. For example, A1 = 0.5, A2 = 0.1, A0
                ' = 0.05, Q = 0.01, V = 25 and m = 2 give 1.2 × 0.35 = 0.42, and 0.42 × 100 × 0.01
                ' × 25 / 2 = 5.25.
                MyResult = 1.2 * (Abs(0) - Abs(1) - Abs(2))
                MyResult = MyResult * 100 * Q * V / M
            Else
                ' Ph. Eur.: 1.2 × (A1 − A2) × 25 / m. For example, A1 = 0.5, A2 = 0.1 and m = 0.5
                ' give 0.48 × 25 / 0.5 = 24.
                MyResult = 1.2 * (Abs(0) - Abs(1))
                MyResult = (MyResult * 25) / M
            End If
            ' A dilution of 0 leaves the value unchanged; a dilution of 1 doubles it.
            MyResult = MyResult * (1 + Verdünnungsfaktor)
        Catch ex As Exception
            WriteError("Function CalculateResult", ex)
        End Try
        Return MyResult
    End Function

    ''' <summary>
    ''' Prompts for a cuvette, waits for it, reads the absorbance, then prompts for removal and
    ''' waits again. It returns the value rounded to 3 decimals, or -99 when the cuvette type is
    ''' wrong or the device reports an error. Callers treat -99 as a cancelled run.
    ''' </summary>
    Private Function GetAbsorption(ByVal Titel As String) As Double
        Dim MyResult As Double = -99
        Try
            Dim Message As String = String.Empty
            MyParent._MNMessage.txtLabel.Text = Titel
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            Message = MyParent._Com1.WaitForCuvette(False, False)

            MyParent._MNMessage.Hide()

            ' Changing to a cuvette other than 10 mm in the middle of a run cancels it.
            If Not MyParent._Com1.GetCuvette.Trim = "10" Then
                MyParent.HaltMeasurement(True)
                Message = MyParent._lang.GetLangVal("General", "CuvetteTypeChanged")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                AlteBezeichnung = String.Empty
                Return MyResult
            End If

            Message = MyParent._Com1.GetExt
            If MyParent._Com1.Status = False Then
                MyParent.HaltMeasurement(True)
                Message = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                AlteBezeichnung = String.Empty
                Return -99
            End If
            ' The value is the second field of the semicolon-separated reply. Five characters are
            ' kept, or six when it starts with a minus sign, and any "E" is removed. For example,
            ' "0.4567E+00" becomes "0.456" and "-0.1234E+00" becomes "-0.123".
            Message = Message.Replace(",", ".")
            Dim Temp() As String = Message.Split(";"c)
            Dim MyLength As Integer = 5
            If Temp(1).Substring(0, 1) = "-" Then MyLength = 6
            Temp(1) = Temp(1).Substring(0, MyLength)
            Temp(1) = Temp(1).Replace("E", String.Empty)
            MyResult = Math.Round(Val(Temp(1)), 3)
            ' Readings above 3.5 are still returned, but the flag marks them in the export.
            If MyResult > 3.5 Then
                MyParent._Geraet.OutOfRange = True
                System.Media.SystemSounds.Asterisk.Play()
            End If

            MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.BringToFront()
            MyParent._MNMessage.Show()

            Message = MyParent._Com1.WaitForCuvette(True, False)

            MyParent._MNMessage.Hide()

        Catch ex As Exception
            WriteError("Function GetAbsorption, Titel = " & Titel, ex)
        End Try
        Return MyResult
    End Function

    ''' <summary>
    ''' Builds a tab-separated text report: a header with method, user, device and inputs, then one
    ''' line per ExTable row. It returns an empty string when there are no readings.
    ''' </summary>
    Private Function GetProtocol() As String
        If ExTable.Rows.Count = 0 Then Return String.Empty
        ' Texts are read in the protocol language here, and the form language is restored by
        ' SetFormLanguage at the end.
        MyParent.SetProtocolLanguage()
        Dim Result As New System.Text.StringBuilder(50000)
        Dim z As Integer
        Dim dr As DataRow = Nothing
        Try
            Result.Append("MN - QUARIRIA® Anisidinzahl" & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " ")
            Result.Append("  " & lstMethode.SelectedItem.ToString & vbNewLine & vbNewLine)
            Result.Append("350 nmm 10 mm " & MyParent._lang.GetLangVal("frmScandaten", "Label2") & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("XML_Photometer", "Anwender") & " : " & MyParent._MN_User.Company_Name & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("Print", "S1Z5") & " : " & MyParent._MN_User.User_Name & vbNewLine)
            Result.Append(MyParent._lang.GetLangVal("XML_Photometer", "Datum") & " : " & MyParent.Get_Date_String & vbNewLine & vbNewLine)
            Result.Append("V [ml]= " & txtVolumen.Text & vbNewLine)
            Result.Append("m [g]= " & txtMasse.Text & vbNewLine)
            If lstMethode.SelectedIndex = 0 Then
                Result.Append("Q [g/ml]= " & txtQ.Text & vbNewLine)
            End If
            Result.Append(vbNewLine & vbNewLine & vbNewLine)

            ' An error while reading the table is written into the report text itself, so the
            ' header is still returned.
            Try
                Result.Append(ExTable.Columns(0).ColumnName & ChrW(9))
                Result.Append(ExTable.Columns(7).ColumnName & ChrW(9) & ChrW(9) & ChrW(9))
                Result.Append(ExTable.Columns(3).ColumnName & ChrW(9))
                Result.Append(ExTable.Columns(2).ColumnName & ChrW(9) & ChrW(9))
                Result.Append(ExTable.Columns(4).ColumnName & ChrW(9))
                Result.Append(ExTable.Columns(5).ColumnName & ChrW(9))
                Result.Append(ExTable.Columns(9).ColumnName & vbNewLine)
                dr = Nothing

                For z = 0 To ExTable.Rows.Count - 1

                    dr = ExTable.Rows(z)
                    Result.Append(dr(0).ToString & ChrW(9))
                    Result.Append(dr(7).ToString & ChrW(9) & ChrW(9))
                    Result.Append(dr(3).ToString & ChrW(9))
                    Result.Append(dr(2).ToString & ChrW(9) & ChrW(9))
                    Result.Append(dr(4).ToString & ChrW(9))
                    Result.Append(dr(5).ToString & ChrW(9))
                    Result.Append(dr(9).ToString & vbNewLine)
                Next
            Catch ex As Exception
                Result.Append("Error reading export database!" & vbNewLine)
                Result.Append(ex.ToString)
            End Try
            MyParent.SetFormLanguage()
        Catch ex As Exception
            WriteError("Function GetProtocol", ex)
        End Try
        Return Result.ToString
    End Function


#End Region

End Class
