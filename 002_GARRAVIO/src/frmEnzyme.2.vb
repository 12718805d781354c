' Part of a Windows form for enzymatic UV/VIS tests. It reads the test kits from an XML file into
' a list, builds the result table behind the grid, and fills in localized captions and tooltips.
' When a test is chosen, it copies that kit's values into form fields that other code uses, such
' as factors, wait times, sample volumes, reaction count and parameter count. It also reshapes the
' grid and the checkboxes to match that kit. Load must run LoadDataSet and CreateDataSet before
' any test is selected, because the selection handler reads dtTestDaten and writes to
' dtMessErgebnis and Grid1. FillField later copies one typed weight or dilution into every sample
' row of that table.
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OracleClient

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

#Region " Sub Set_Text "

    ''' <summary>
    ''' Sets the captions only. Values that belong to a test, such as wavelength, cuvette,
    ''' coefficient, factors and wait times, are emptied here and filled again by
    ''' lstTest_SelectedIndexChanged for the chosen kit.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = "Lab UV/VIS - " & MyParent._lang.GetLangVal("General", "Enzyme")
            If TestVersion <> String.Empty Then
                Me.Text &= "    " & TestVersion
            End If

            Me.GroupBox1.Text = MyParent._lang.GetLangVal("frmEnzyme", "Testname")
            Me.GroupBox2.Text = MyParent._lang.GetLangVal("General", "Messung")
            Me.GroupBox3.Text = MyParent._lang.GetLangVal("frmStatistik", "Box2")
            Me.GroupBox4.Text = MyParent._lang.GetLangVal("frmEnzyme", "ResultTitle")
            Me.GroupBox5.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")

            ' The unit captions are fixed strings and are not looked up in the language file.
            ' rbtUnit4 stays hidden unless the selection handler shows it.
            rbtUnit1.Text = "g/100 g"
            rbtUnit2.Text = "g/100 ml"
            rbtUnit3.Text = "g/l"
            rbtUnit4.Text = "% [v/v]"

            Me.Label10.Text = String.Empty
            Me.Label11.Text = String.Empty
            Me.lblEcoeff.Text = String.Empty
            Me.lblF1.Text = String.Empty
            Me.lblF2.Text = String.Empty
            Me.lblF3.Text = String.Empty
            Me.lblT1.Text = String.Empty
            Me.lblT2.Text = String.Empty
            Me.lblT3.Text = String.Empty
            Me.txtInfo.Text = String.Empty

            Me.lblEinwaage.Text = MyParent._lang.GetLangVal("frmEnzyme", "Einwaage") & " [g] :"
            Me.lblVerdünnung.Text = MyParent._lang.GetLangVal("frmEnzyme", "Dilution")
            Me.chkLuft.Text = MyParent._lang.GetLangVal("frmScandaten", "chkLuft")
            Me.chkManuell.Text = MyParent._lang.GetLangVal("frmEnzyme", "manuell")
            Me.lblAnzahl.Text = MyParent._lang.GetLangVal("frmEnzyme", "AnzahlProben") & " :"
            Me.Label1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " :"
            Me.Label2.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " :"
            Me.Label3.Text = MyParent._lang.GetLangVal("frmEnzyme", "E-Koeffizient") & " :"
            Me.Label4.Text = MyParent._lang.GetLangVal("General", "Faktor") & " 1 :"
            Me.Label5.Text = MyParent._lang.GetLangVal("General", "Faktor") & " 2 :"
            Me.Label6.Text = MyParent._lang.GetLangVal("General", "Faktor") & " 3 :"
            Me.Label7.Text = MyParent._lang.GetLangVal("frmEnzyme", "Wartezeit") & " 1 :"
            Me.Label8.Text = MyParent._lang.GetLangVal("frmEnzyme", "Wartezeit") & " 2 :"
            Me.Label9.Text = MyParent._lang.GetLangVal("frmEnzyme", "Wartezeit") & " 3 :"

            Me.chkUhr.Text = MyParent._lang.GetLangVal("frmEnzyme", "Stoppuhr")
            Me.chkKennung.Text = MyParent._lang.GetLangVal("frmScandaten", "chkKuevette")
            Me.chkKontrolle.Text = MyParent._lang.GetLangVal("frmSimpleKinetik", "Kontrolle")
            Me.chkEinzeln.Text = MyParent._lang.GetLangVal("frmEnzyme", "chkEinzeln")
            Me.lblMessung.Text = String.Empty
            Me.lblTableInfo.Text = String.Empty
            Me.chkNurErsterParameter.Text = MyParent._lang.GetLangVal("frmEnzyme", "NoGalaktose")
            Me.chkDoppel.Text = MyParent._lang.GetLangVal("General", "Doppelbestimmung")
            chkLactose15.Text = "Lactose 15 min.!"

            ' Hidden and unchecked by default. The selection handler shows and checks it only for
            ' the two Lactose entries, and that halves the first wait time.
            chkLactose15.Checked = False
            chkLactose15.Visible = False
            chkNewOrder.Text = MyParent._lang.GetLangVal("frmEnzyme", "chkNewOrder")

            '... ToolTips ...
            Me.ToolTip1.SetToolTip(Me.cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            Me.ToolTip1.SetToolTip(Me.cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            Me.ToolTip1.SetToolTip(Me.lstTest, MyParent._lang.GetLangVal("frmEnzyme", "lstTest"))
            Me.ToolTip1.SetToolTip(Me.lstAnzahl, MyParent._lang.GetLangVal("frmEnzyme", "lstAnzahl"))
            Me.ToolTip1.SetToolTip(Me.txtInfo, MyParent._lang.GetLangVal("frmEnzyme", "txtInfo"))
            Me.ToolTip1.SetToolTip(Me.chkLuft, MyParent._lang.GetLangVal("frmEnzyme", "chkLuft"))
            Me.ToolTip1.SetToolTip(Me.chkUhr, MyParent._lang.GetLangVal("frmEnzyme", "chkUhr"))
            Me.ToolTip1.SetToolTip(Me.chkManuell, MyParent._lang.GetLangVal("frmEnzyme", "chkManuell"))
            Me.ToolTip1.SetToolTip(Me.cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ' Some tooltips join two language values with no separator in between, such as the
            ' protocol text followed by the preview text.
            Me.ToolTip1.SetToolTip(Me.cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            Me.ToolTip1.SetToolTip(Me.cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            Me.ToolTip1.SetToolTip(Me.cmdOK, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            Me.ToolTip1.SetToolTip(Me.cmdStartUhr, MyParent._lang.GetLangVal("frmEnzyme", "cmdStartUhr"))
            Me.ToolTip1.SetToolTip(Me.cmdStopUhr, MyParent._lang.GetLangVal("frmEnzyme", "cmdStopUhr"))
            Me.ToolTip1.SetToolTip(Me.cmdRechnen, MyParent._lang.GetLangVal("frmEnzyme", "cmdRechnen"))
            Me.ToolTip1.SetToolTip(Me.cmdStop, MyParent._lang.GetLangVal("frmEnzyme", "cmdstop"))
            Me.ToolTip1.SetToolTip(Me.cmdNeuMessen, MyParent._lang.GetLangVal("frmEnzyme", "cmdNeuMessen"))
            Me.ToolTip1.SetToolTip(Me.cmdInfo, MyParent._lang.GetLangVal("frmEnzyme", "cmdInfo") & MyParent._lang.GetLangVal("General", "Preview"))

            Me.ToolTip1.SetToolTip(Me.lblEinwaage, "! g / 100 ml !")
            Me.ToolTip1.SetToolTip(Me.txtEinwaage, "! g / 100 ml !")

        Catch ex As Exception
            ' Any exception stops the remaining captions from being set. Captions set before the
            ' failure keep their new text, and the rest keep their designer text.
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

#End Region

#Region " Sub frmEnzyme_Load "

    ''' <summary>
    ''' Runs the form setup in a fixed order. The kit list is read first, the empty result table is
    ''' created and bound next, then captions and saved preferences are applied, and last the size
    ''' is locked.
    ''' </summary>
    Private Sub frmEnzyme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.Width = 995
            Me.Height = 615
            ' The form is made 12 pixels taller when not on Vista. This must happen before
            ' MinimumSize and MaximumSize copy the size at the end of Load.
            If MyParent.Runs_On_Vista = False Then
                Me.Height += 12
            End If

            ' Lets the form see key presses before the focused control does.
            Me.KeyPreview = True

            '... pfad abhängig der auswahl "Division by 100" ...
            EnzymPfad(0) = MyParent.Data_Path & "\" & "enzymes\uvtest.xml"
            ' Only EnzymPfad(0) is read by LoadDataSet. EnzymPfad(1) is just stored here.
            EnzymPfad(1) = MyParent.Data_Path & "\" & "enzymes\uvtest_c.xml"

            '... einlesen der datei `uvtest.xml`
            LoadDataSet()

            '... open office ist erreichbar -> button enablen ...
            If MyParent._Office_Applications.HasOpenOffice = True Or MyParent._Office_Applications.HasLibreOffice = True Then
                cmdOpenOffice.Enabled = True
            End If

            '... Frage nach der Anzahl der Proben ...
            For i As Integer = 1 To 25
                ' The sample count can be chosen from 1 to 25. The list stays disabled until a
                ' test has been selected.
                lstAnzahl.Items.Add(i.ToString(CI))
            Next

            ' g/l is the default unit. The % [v/v] button appears only for the tests that the
            ' selection handler enables it for.
            rbtUnit3.Checked = True
            rbtUnit4.Visible = False

            '... Deaktiviert; um Button "Info" und "Stoppuhr" wiengt "Enzym-Test"
            Me.cmdInfo.Enabled = False
            Me.Uhr.Enabled = False

            '... initolisiere Datentabelle ...
            CreateDataSet()

            Me.Grid1.MultiSelect = False
            Me.lstAnzahl.Enabled = False
            Me.cmdCopy.Enabled = False
            Me.cmdOK.Enabled = False
            Me.cmdPrint.Enabled = False
            ' Both flags start False, so chkMonohydrat does not trigger Calculate, and the
            ' selection handler does not clear rows, until a calculation has happened.
            IsCalculated = False
            IsFilled = False

            Me.cmdStopUhr.Visible = False
            Me.cmdStartUhr.Visible = True
            Me.cmdStartUhr.Enabled = False
            Me.chkLuft.Checked = True
            Me.chkManuell.Checked = False
            Me.cmdRechnen.Visible = False
            Me.cmdWeiter.Visible = False
            Me.cmdStop.Visible = False
            Me.chkEinzeln.Visible = False
            Me.chkNewOrder.Visible = False
            Me.cmdExcel.Enabled = False
            Me.cmdOpenOffice.Enabled = False

            Me.ToolTip1.InitialDelay = 500
            Me.ToolTip1.ReshowDelay = 100
            Me.ToolTip1.AutoPopDelay = 5000

            ' Set_Text runs after the controls are configured but before the saved preferences are
            ' applied.
            Me.Set_Text()

            ' Restores the last used measurement options from MyParent._Messungen. The
            ' CheckedChanged handlers return at once while IsActivated is False.
            Me.chkDoppel.Checked = MyParent._Messungen.EnzymeDoppel
            Me.chkKontrolle.Checked = MyParent._Messungen.EnzymeKontrolle
            Me.chkEinzeln.Checked = MyParent._Messungen.EnzymeEinzelnMessen
            Me.chkKennung.Checked = MyParent._Messungen.EnzymeKuevettenKennung
            Me.chkNewOrder.Checked = MyParent._Messungen.EnzymeNewOrder

            Me.lbldf1.Visible = False
            Me.lbldf11.Visible = False
            Me.lbldf2.Visible = False
            Me.lbldf22.Visible = False

            'defaultwert der proben volumina setzen
            ProbeVolumen(0) = 0.1
            ProbeVolumen(1) = 0.1
            ProbeVolumen(2) = 0.1

            Me.chkNurErsterParameter.Enabled = False
            Me.chkNurErsterParameter.Checked = False
            Me.chkMonohydrat.Enabled = False
            Me.chkMonohydrat.Checked = False
            Me.chkMonohydrat.Visible = False

            Me.chkDoppel.Enabled = False
            Me.chkManuell.Enabled = False

            Me.cmdNeuMessen.Visible = False

            Me.LastPrintedRow.Initialize()
            Me.cmdSimulation.Visible = False
            Me.cmdSimulation.Enabled = False

            Me.txtInfo.Text = MyParent.Get_Date_String

            ' Setting both limits to the current size makes the window fixed in size. It must come
            ' after the height adjustment above.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub frmEnzyme_Load", ex)
        End Try
    End Sub

#End Region

#Region " Sub FillField "

    ''' <summary>
    ''' Field is a column index of dtMessErgebnis. 4 is Verduennung and reads txtVerdünnung; any
    ''' other value reads txtEinwaage. The value is written into every sample row of the current
    ''' layout. Which rows those are depends on the test, on double measurement and on the parameter
    ''' count, and rows between the blocks are left alone.
    ''' </summary>
    Private Sub FillField(ByVal Field As Integer)

        Dim dr As DataRow = Nothing

        Try
            Dim Wert As Double
            If Field = 4 Then
                'Verdünnung
                txtVerdünnung.Text = txtVerdünnung.Text.Replace(",", ".")
                ' Replacing Text moves the caret to the start, so it is put back at the end to let
                ' typing continue where the user left off.
                txtVerdünnung.Focus()
                txtVerdünnung.SelectionStart = txtVerdünnung.TextLength
                txtVerdünnung.ScrollToCaret()
                Wert = Val(txtVerdünnung.Text)
            Else
                txtEinwaage.Text = txtEinwaage.Text.Replace(",", ".")
                txtEinwaage.Focus()
                txtEinwaage.SelectionStart = txtEinwaage.TextLength
                txtEinwaage.ScrollToCaret()
                Wert = Val(txtEinwaage.Text)
            End If


            ' This matches the Stärke layout from FillGridStärke, where samples are every other
            ' row. Rows 1, 3, 5 and so on up to the last grid row get the value.
            If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then

                For intZei As Integer = 1 To Me.Grid1.Rows.Count - 1 Step 2
                    dr = dtMessErgebnis.Rows(intZei)
                    dr.Item(Field) = Wert
                Next

            ElseIf chkDoppel.Checked = True Then

                ' With double measurement each sample takes two rows, and blocks of parameters 2
                ' and 3 are offset by extra rows. For example, with AnzahlProben = 3, parameter 1
                ' covers rows 2 to 7, parameter 2 covers rows 11 to 16, and parameter 3 covers
                ' rows 20 to the end.
                For intZei As Integer = 2 To AnzahlProben * 2 + 1
                    dr = dtMessErgebnis.Rows(intZei)
                    dr.Item(Field) = Wert
                Next

                If AnzahlParameter > 1 Then
                    For intZei As Integer = AnzahlProben * 2 + 5 To 4 * AnzahlProben + 4
                        ' The row count is checked so that a block that extends past the table's
                        ' end is cut short instead of raising an error.
                        If intZei < dtMessErgebnis.Rows.Count Then
                            dr = dtMessErgebnis.Rows(intZei)
                            dr.Item(Field) = Wert
                        End If
                    Next
                End If

                If AnzahlParameter > 2 Then
                    For intZei As Integer = AnzahlProben * 4 + 8 To dtMessErgebnis.Rows.Count - 1
                        If intZei < dtMessErgebnis.Rows.Count Then
                            dr = dtMessErgebnis.Rows(intZei)
                            dr.Item(Field) = Wert
                        End If
                    Next
                End If

            Else

                ' With single measurement and AnzahlProben = 3, parameter 1 covers rows 1 to 3,
                ' parameter 2 covers rows 6 to 8, and parameter 3 covers rows 11 to the last row.
                For intZei As Integer = 1 To AnzahlProben
                    If intZei < dtMessErgebnis.Rows.Count Then
                        dr = dtMessErgebnis.Rows(intZei)
                        dr.Item(Field) = Wert
                    End If
                Next

                If AnzahlParameter > 1 Then
                    For intZei As Integer = AnzahlProben + 3 To 2 * AnzahlProben + 2
                        If intZei < dtMessErgebnis.Rows.Count Then
                            dr = dtMessErgebnis.Rows(intZei)
                            dr.Item(Field) = Wert
                        End If
                    Next
                End If

                If AnzahlParameter > 2 Then
                    For intZei As Integer = AnzahlProben * 2 + 5 To dtMessErgebnis.Rows.Count - 1
                        If intZei < dtMessErgebnis.Rows.Count Then
                            dr = dtMessErgebnis.Rows(intZei)
                            dr.Item(Field) = Wert
                        End If
                    Next
                End If

            End If


        Catch ex As Exception
            ' The field index is written into the log so it shows whether the weight or the
            ' dilution failed.
            WriteError("Sub FillField, Field = " & Field.ToString(CI), ex)
        Finally
            dr = Nothing
        End Try
    End Sub

#End Region

#Region " Sub CreateDataSet "

    ''' <summary>
    ''' The grid columns are addressed by index further down, and Grid1 creates its columns in the
    ''' table's column order. Inserting or reordering columns therefore shifts every index used here
    ''' and in FillField. Load calls this once; a second call would try to add another table named
    ''' ENZYME to dsMessErgebnis.
    ''' </summary>
    Private Sub CreateDataSet()
        Try
            dtMessErgebnis = New DataTable("ENZYME")
            dtMessErgebnis.Locale = CI

            With dtMessErgebnis
                .Columns.Add("Nr", GetType(System.Int32))
                .Columns.Add("Probe", GetType(System.String))
                .Columns.Add("Einwaage", GetType(System.Double))
                .Columns.Add("Volumen", GetType(System.Double))
                .Columns.Add("Verduennung", GetType(System.Double))

                .Columns.Add("E1", GetType(System.Double))
                .Columns.Add("E2", GetType(System.Double))
                .Columns.Add("E3", GetType(System.Double))
                .Columns.Add("Delta_1", GetType(System.Double))
                .Columns.Add("Delta_2", GetType(System.Double))
                .Columns.Add("Result", GetType(System.String))
                .Columns.Add("IsStandard", GetType(System.Boolean))
                .Columns.Add("Result_1", GetType(System.String))
                .Columns.Add("Result_2", GetType(System.String))
                .Columns.Add("Result_3", GetType(System.String))
                .Columns.Add("Result_4", GetType(System.String))

                ' Unit, OutOfRange and UseControl are kept in the table but hidden in the grid.
                ' Their defaults mark rows that have not been set or calculated yet.
                .Columns.Add("Unit", GetType(System.Int32))
                .Columns.Add("OutOfRange", GetType(System.Int32))
                .Columns.Add("UseControl", GetType(System.Boolean))

                '... defaultwert von `OutOfRange`: `-1` -> nicht berechnet ...
                .Columns("OutOfRange").DefaultValue = -1

                '... defaultwert von `Result`: `String.Empty` -> als defaultvalue mit String.Empty angeben ...
                .Columns("Result").DefaultValue = String.Empty

                '... defaultwert von `IsStandard`: `False` -> Standard wird nicht geprüft ...
                .Columns("IsStandard").DefaultValue = False

                '... defaultwert von `Unit`: `-99` -> default meaning not inizialised ...
                .Columns("Unit").DefaultValue = -99

                '... defaultwert von `USeCOntrol`: `False` -> Standard wird nicht geprüft ...
                .Columns("UseControl").DefaultValue = False
            End With

            '... füge Tabelle dem Dataset hinzu ...
            dsMessErgebnis.Tables.Add(dtMessErgebnis)

            '... Datagrid FillDataTable ...
            Grid1.DataSource = dtMessErgebnis

            ' The user cannot add, delete, reorder, resize or sort rows or columns. This keeps the
            ' row positions that FillField and the fill routines depend on.
            Grid1.AllowUserToAddRows = False
            Grid1.AllowUserToDeleteRows = False
            Grid1.AllowUserToOrderColumns = False
            Grid1.AllowUserToResizeColumns = False
            Grid1.AllowUserToResizeRows = False
            Grid1.AllowDrop = False
            Grid1.RowHeadersVisible = False
            Grid1.ColumnHeadersVisible = True

            Grid1.Columns(0).HeaderText = MyParent._lang.GetLangVal("frmStatistik", "Spalte1")
            Grid1.Columns(1).HeaderText = MyParent._lang.GetLangVal("General", "Probe")
            Grid1.Columns(2).HeaderText = "[g]"
            Grid1.Columns(3).HeaderText = "[ml]"
            Grid1.Columns(4).HeaderText = MyParent._lang.GetLangVal("frmEnzyme", "Dilution")
            Grid1.Columns(5).HeaderText = "E 1  "
            Grid1.Columns(6).HeaderText = "E 2  "
            Grid1.Columns(7).HeaderText = "E 3  "
            Grid1.Columns(8).HeaderText = "D 1  "
            Grid1.Columns(9).HeaderText = "D 2  "
            Grid1.Columns(10).HeaderText = MyParent._lang.GetLangVal("frmStandard", "Ergebnis")
            Grid1.Columns(11).HeaderText = "ST"

            ' Only number, sample name, weight, volume, dilution and the ST column can be edited.
            ' The extinctions, differences and result are read-only because code fills them in.
            Grid1.Columns(0).ReadOnly = True
            Grid1.Columns(5).ReadOnly = True
            Grid1.Columns(6).ReadOnly = True
            Grid1.Columns(7).ReadOnly = True
            Grid1.Columns(8).ReadOnly = True
            Grid1.Columns(9).ReadOnly = True
            Grid1.Columns(10).ReadOnly = True

            Grid1.Columns("Result_1").Visible = False
            Grid1.Columns("Result_2").Visible = False
            Grid1.Columns("Result_3").Visible = False
            Grid1.Columns("Result_4").Visible = False
            Grid1.Columns("Unit").Visible = False
            Grid1.Columns("OutOfRange").Visible = False
            Grid1.Columns("UseControl").Visible = False

            Grid1.ColumnHeadersHeight = 20

            ' Widths are set only for the twelve visible columns, 0 to 11.
            Grid1.Columns(0).Width = 40
            Grid1.Columns(1).Width = 240
            Grid1.Columns(2).Width = 45
            Grid1.Columns(3).Width = 55
            Grid1.Columns(4).Width = 85
            Grid1.Columns(5).Width = 60
            Grid1.Columns(6).Width = 60
            Grid1.Columns(7).Width = 60
            Grid1.Columns(8).Width = 60
            Grid1.Columns(9).Width = 70
            Grid1.Columns(10).Width = 140
            Grid1.Columns(11).Width = 40

            For i As Integer = 0 To Grid1.Columns.Count - 1
                Grid1.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ' The grid stays hidden until a test is chosen, and the selection handler then shows
            ' it.
            Grid1.Visible = False

        Catch ex As Exception
            WriteError("Sub CreateDataSet", ex)
        End Try
    End Sub

#End Region

#Region " Sub LoadDataSet "

    ''' <summary>
    ''' Reads the test kits of uvtest.xml (EnzymPfad(0)) into dsTestDaten. Each row is one test, in
    ''' the order of lstTest, so lstTest.SelectedIndex picks its row in lstTest_SelectedIndexChanged.
    ''' The list shows the test's first name, Name_1_DE or Name_1_EN by the program language, the
    ''' columns the test's names are read from everywhere else. The rest of the form reads the row
    ''' by name and by position (3 BestNr, 6 cuv, 7 WL, 8 to 10 F1 to F3, 11 to 13 Min1 to Min3,
    ''' 15 to 17 the names of parameters 1 to 3), so the file keeps its column order.
    ''' </summary>
    Private Sub LoadDataSet()
        Try
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(EnzymPfad(0), dsTestDaten, MyParent._Writer.Find_XML_Encoding(EnzymPfad(0)))
            dtTestDaten = dsTestDaten.Tables(0)

            lstTest.Items.Clear()
            For Each drTest As DataRow In dtTestDaten.Rows
                If MyParent.Language = "Deutsch" Then
                    lstTest.Items.Add(drTest("Name_1_DE").ToString)
                Else
                    lstTest.Items.Add(drTest("Name_1_EN").ToString)
                End If
            Next

        Catch ex As Exception
            WriteError("Sub LoadDataSet, Pfad = " & EnzymPfad(0), ex)
        End Try
    End Sub

#End Region

#Region " Sub chkKennung_CheckedChanged "

    ''' <summary>
    ''' Does nothing while IsActivated is False. Once active, a checked box is drawn red and bold as
    ''' a visible reminder, and an unchecked box goes back to black and regular.
    ''' </summary>
    Private Sub chkKennung_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKennung.CheckedChanged
        Try
            If IsActivated = False Then Exit Sub

            If chkKennung.Checked = True Then
                chkKennung.ForeColor = Drawing.Color.Red
                chkKennung.Font = New Font("Arial", 9.75F, FontStyle.Bold)
            Else
                chkKennung.ForeColor = Drawing.Color.Black
                chkKennung.Font = New Font("Arial", 9.75F, FontStyle.Regular)
            End If

        Catch ex As Exception
            WriteError("Sub chkKennung_CheckedChanged", ex)
        End Try
    End Sub

#End Region

#Region " Sub chkMonohydrat_CheckedChanged "

    ''' <summary>
    ''' A change only takes effect right away if results already exist, in which case Calculate runs
    ''' again with the new setting. Before that, the box state is just stored for the next
    ''' calculation.
    ''' </summary>
    Private Sub chkMonohydrat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonohydrat.CheckedChanged
        If IsActivated = False Then Exit Sub

        If IsCalculated = True Then Calculate()

    End Sub

#End Region

#Region " Sub chkKontrole_CheckedChanged "

    ''' <summary>
    ''' The checkbox state is passed straight to SetcontroleColumn.
    ''' </summary>
    Private Sub chkKontrolle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKontrolle.CheckedChanged
        If IsActivated = False Then Exit Sub

        SetcontroleColumn(Me.chkKontrolle.Checked)


    End Sub

#End Region

#Region " Sub lstTest_SelectedIndexChanged "

    ''' <summary>
    ''' Loads the parameters of the chosen kit into the form fields and reshapes the controls to
    ''' match. Setting lstTest.SelectedIndex in code raises this handler again, and the flags below
    ''' control how that nested call behaves.
    ''' </summary>
    Private Sub lstTest_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
        Try
            If IsActivated = False Then Exit Sub

            ' This is set just before the selection is reset in code below. The nested event
            ' clears the flag and exits, so the old test is not reloaded.
            If NotChangeTable = True Then
                NotChangeTable = False
                Exit Sub
            End If

            '... wenn daten gerechnet worden sind, bist nochmals nachfragen ob
            '... neu geladen werden soll ...
            If IsSystem = False AndAlso CheckIfSaved() = False Then
                IsSystem = True
                NotChangeTable = True
                lstTest.SelectedIndex = LastTestIndex
                IsSystem = False
                Exit Sub
            End If

            colSamples.Clear()

            ' Old rows are removed only after a calculation. Uncalculated rows stay in the table
            ' until FillGrid or FillGridStärke runs.
            If IsCalculated = True Then dtMessErgebnis.Rows.Clear()

            'Default für Luftnullung einstellen
            IsSystem = True
            If lstTest.SelectedIndex = 19 Then 'Saccharose
                Me.chkLuft.Checked = True
                Me.chkLuft.Enabled = False
            Else
                Me.chkLuft.Checked = True
                Me.chkLuft.Enabled = True
            End If
            IsSystem = False

            ' The row is picked by list position, which relies on lstTest having been filled in
            ' the same order as dtTestDaten.
            drTestDaten = dtTestDaten.Rows(lstTest.SelectedIndex)

            '... prüfen, ob wir einen Monohydrattest haben ...
            If lstTest.SelectedIndex = 29 Or lstTest.SelectedIndex = 27 Or lstTest.SelectedIndex = 17 Or lstTest.SelectedIndex = 8 Then
                chkMonohydrat.Text = Me.GetMonohydratText(lstTest.SelectedIndex)
                chkMonohydrat.Enabled = True
                chkMonohydrat.Visible = True
                chkMonohydrat.Checked = False
            Else
                chkMonohydrat.Enabled = False
                chkMonohydrat.Checked = False
                chkMonohydrat.Visible = False
            End If

            chkNurErsterParameter.Checked = False
            chkNurErsterParameter.Enabled = False


            ' This runs before the With block reads Min1. For 27 and 29, chkLactose15 is then
            ' checked and visible, so the first wait time is halved below.
            If lstTest.SelectedIndex = 27 Or lstTest.SelectedIndex = 29 Then

                'Lactose
                If lstTest.SelectedIndex = 27 Then
                    chkNurErsterParameter.Enabled = True
                    chkNurErsterParameter.Visible = True
                End If

                'Lactose 15 min wurde zwischenzeitlich in Lactose und GOD integriert ...
                chkLactose15.Visible = True
                chkLactose15.Checked = True
            Else
                chkNurErsterParameter.Enabled = False
                chkNurErsterParameter.Visible = False
                chkLactose15.Visible = False
                chkLactose15.Checked = False
            End If

            '... Inhalt der Einwaage und Verdünnung löschen ...
            Me.txtVerdünnung.Text = String.Empty
            Me.txtEinwaage.Text = String.Empty

            ' Only indices 15 and 38 show and select % [v/v]. All other tests hide that option.
            If lstTest.SelectedIndex = 15 Or lstTest.SelectedIndex = 38 Then
                Me.rbtUnit4.Visible = True
                Me.rbtUnit4.Checked = True
            Else
                Me.rbtUnit4.Visible = False
                If Val(Me.txtEinwaage.Text.Trim) > 0 Then
                    Me.rbtUnit1.Checked = True
                Else
                    Me.rbtUnit3.Checked = True
                End If
            End If

            With drTestDaten

                TestID = CInt(drTestDaten.Item("ID"))

                '... angepasste testnamen holen -> lstTest verkürzt im frontend ...
                If TestID = 23 Then
                    If MyParent.Language = "Deutsch" Then
                        tmpName = .Item("Name_1_DE").ToString & " / " & .Item("Name_2_DE").ToString
                    Else
                        tmpName = .Item("Name_1_EN").ToString & " / " & .Item("Name_2_EN").ToString
                    End If
                End If

                Bestellnummer = .Item("BestNr").ToString.Trim
                ' Pos is the number of readings per sample. It decides which extinction and
                ' difference columns are shown below.
                AnzahlReaktionen = CInt(.Item("Pos"))
                Epsilon = CDbl(.Item("eps"))
                Wellenlänge = .Item("WL").ToString.Trim
                F1 = CDbl(.Item("F1"))
                F2 = CDbl(.Item("F2"))
                F3 = CDbl(.Item("F3"))
                Formel = CInt(.Item("Formula"))
                AnzahlParameter = CInt(.Item("Parameter"))

                ProbeVolumen(0) = CDbl(.Item("SV1"))
                ProbeVolumen(1) = CDbl(.Item("SV2"))
                ProbeVolumen(2) = CDbl(.Item("SV3"))

                If AnzahlParameter > 1 Then
                    Me.chkEinzeln.Visible = True
                    Me.chkNewOrder.Visible = True
                Else
                    Me.chkEinzeln.Visible = False
                    Me.chkNewOrder.Visible = False
                End If
                ' With Pos = 2, E1, E2 and D1 are shown while E3 and D2 are hidden. With Pos = 1,
                ' E2 is hidden as well.
                If AnzahlReaktionen < 3 Then
                    Me.Grid1.Columns(7).Visible = False
                    Me.Grid1.Columns(9).Visible = False
                Else
                    Me.Grid1.Columns(7).Visible = True
                    Me.Grid1.Columns(9).Visible = True
                End If
                If AnzahlReaktionen < 2 Then
                    Me.Grid1.Columns(6).Visible = False
                Else
                    Me.Grid1.Columns(6).Visible = True
                End If

                Me.Label10.Text = Wellenlänge & " nm"
                Me.Label11.Text = .Item("cuv").ToString & " mm"
                Me.lblEcoeff.Text = .Item("eps").ToString
                ' The factors are shown ten times larger. F1 = 0.1234 is shown as "1.234", and F1
                ' = 0.5 as "5.00".
                Me.lblF1.Text = Format(10 * F1, "#0.00##")
                Me.lblF2.Text = Format(10 * F2, "#0.00##")
                Me.lblF3.Text = Format(10 * F3, "#0.00##")
                Wartezeit(0) = CInt(.Item("Min1"))
                Wartezeit(1) = CInt(.Item("Min2"))
                Wartezeit(2) = CInt(.Item("Min3"))

                If chkLactose15.Checked = True And chkLactose15.Visible = True Then
                    ' CInt rounds halves to the even number, so 10 min becomes 5, 5 min becomes 2,
                    ' and 15 min becomes 8.
                    Wartezeit(0) = CInt(Wartezeit(0) / 2)
                End If

                ' The labels show minutes, so they must be set before the conversion below.
                Me.lblT1.Text = Wartezeit(0).ToString(CI) & " min"
                Me.lblT2.Text = Wartezeit(1).ToString(CI) & " min"
                Me.lblT3.Text = Wartezeit(2).ToString(CI) & " min"

                '... sekunden berechnen ...
                Wartezeit(0) *= 60 * 1000
                Wartezeit(1) *= 60 * 1000
                Wartezeit(2) *= 60 * 1000

                df1 = CDbl(.Item("df1"))
                df2 = CDbl(.Item("df2"))

            End With

            Grid1.Visible = True
            lstAnzahl.Enabled = True

            ' -99 means no factor has been chosen. Both values are reset here so a factor from the
            ' previous test is not carried over.
            SelectedFactor = -99 'muss initialisiert werden wenn anderer test selektiert wird
            'wir übergebne keine werte fürs defaultweert setzen, die variable muss vorbelegt sein
            'damit tendenziell alles klappt
            MyParent._Messungen.EnzymTestFaktor = -99

            ' For these test IDs the user must choose between the test's two names in a dialog.
            ' The dialog is expected to write the choice into MyParent._Messungen.EnzymTestFaktor.
            If TestID = 24 Or TestID = 19 Or TestID = 17 Then

                Using fAbfrage As New frmEnzymAbfrage()
                    fAbfrage.SetMyParent = MyParent
                    If LCase(MyParent.Language) = "deutsch" Then
                        fAbfrage.RadioButton1.Text = drTestDaten.Item("Name_1_DE").ToString 'm/v
                        fAbfrage.RadioButton2.Text = drTestDaten.Item("Name_2_DE").ToString 'v/v
                    Else
                        fAbfrage.RadioButton1.Text = drTestDaten.Item("Name_1_EN").ToString 'w/v
                        fAbfrage.RadioButton2.Text = drTestDaten.Item("Name_2_EN").ToString 'v/v
                    End If
                    fAbfrage.ShowDialog()

                    '... wenn variable nicht gesetzt, wird auch defaultwert abgefangen
                    '... hand sound ausgeben
                    If MyParent._Messungen.EnzymTestFaktor = -99 Then

                        Media.SystemSounds.Hand.Play()
                        lstTest.SelectedIndex = 0
                    End If
                    SelectedFactor = MyParent._Messungen.EnzymTestFaktor

                End Using


            End If

            ' The grid is rebuilt only if a sample count has already been set. Otherwise it waits
            ' until the count is chosen. Entries 13 and 8 use the every-other-row Stärke layout
            ' that FillField expects.
            If AnzahlProben > 0 Then

                If lstTest.SelectedIndex = 13 Or lstTest.SelectedIndex = 8 Then
                    'Stärke
                    FillGridStärke()
                Else
                    FillGrid()
                End If

                ' Manual entry uses background style 0, and automatic measurement uses style 1.
                If chkManuell.Checked = True Then
                    SetBackground(0)
                Else
                    SetBackground(1)
                End If

            End If

            ' df1 and df2 are shown only for entries after index 29. For every other test these
            ' labels are hidden.
            If lstTest.SelectedIndex > 29 Then

                Me.lbldf11.Text = df1.ToString(CI)
                Me.lbldf22.Text = df2.ToString(CI)
                Me.lbldf1.Visible = True
                Me.lbldf11.Visible = True
                Me.lbldf2.Visible = True
                Me.lbldf22.Visible = True

            Else

                Me.lbldf1.Visible = False
                Me.lbldf11.Visible = False
                Me.lbldf2.Visible = False
                Me.lbldf22.Visible = False

            End If

            'Selected Collection of Samples löschen
            colSamples.Clear()

            ' The index is stored only when the handler reaches this point, so that the save check
            ' can return to this test the next time. If an exception occurs earlier, the older
            ' index is kept.
            LastTestIndex = lstTest.SelectedIndex

        Catch ex As Exception
            WriteError("Sub lstTest_SelectedIndexChanged", ex)
        End Try
    End Sub

#End Region

End Class
