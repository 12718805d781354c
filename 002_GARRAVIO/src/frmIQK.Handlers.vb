Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form

#Region "Eigenschaften"

    ''' <summary>
    ''' The stored results (frmUVIS.CreateIQK_Window); Load adds the table the window reads.
    ''' </summary>
    Friend WriteOnly Property Set_Data_Set() As DataSet
        Set(ByVal value As DataSet)
            ds = value
        End Set
    End Property

#End Region

#Region "Load, Shown, Closing"

    ''' <summary>
    ''' With the IQK applications switched on (settings) the window is the internal quality control
    ''' with the control standards of the method file; otherwise it evaluates the standard
    ''' measurements against a limit value chosen in lstAuswertung.
    ''' </summary>
    Private Sub frmIQK_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CI = System.Globalization.CultureInfo.InvariantCulture
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            XMLNames = MyParent._Quariria_DB_Manager.Get_XML_Names
            XMLTypes = MyParent._Quariria_DB_Manager.Get_XML_Types
            NamenSpalte = "Name_" & MyParent._lang.Get_ISO_Code
            IsIQK = MyParent._Software.ShowIQKAnwendungen

            LoadMethodFile()
            CreateIQKTable()
            Set_Text()
            FillTable()

            ' Entry 0 of lstAuswahl stands for all users or places.
            lstAuswahl.Items.Add(MyParent._lang.GetLangVal("frmIQK", "AlleUser"))
            FillComboBox(5)
            rbtAllUsers.Checked = True

            For Each C As Control In New Control() {lstTest2, lstStandard2, lblTest2, lblStandard2, lblStern}
                C.Visible = IsIQK
            Next
            For Each C As Control In New Control() {lstAuswertung, lblGrenzwert, txtGrenzwert, lblEinheit2, lblToleranz, txtToleranz, lblEinheit3}
                C.Visible = Not IsIQK
            Next
            If IsIQK Then FillTestLists()

            For Each L As Label In New Label() {lbltxtMethode, lbltxtBereichVon, lbltxtBereichBis, lbltxtGrenzeVon, lbltxtGrenzeBis, _
                                                lbltxtStandardLOT, lbltxtTestLOT, lbltxtMesswert, lbltxtEinheit, lbltxtSollwert, lblEinheit2, lblEinheit3}
                L.Text = String.Empty
            Next
            SelectedAnwender = String.Empty
            Methodennummer = String.Empty
            txtAnlage.Text = MyParent._MN_User.Company_Name

            ' Equal minimum and maximum sizes keep the window from being resized.
            MinimumSize = Size
            MaximumSize = Size
            IsLoaded = True
        Catch ex As Exception
            WriteError("Sub frmIQK_Load", ex)
        End Try
        LoadIsReady = True
    End Sub

    Private Sub frmIQK_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If IsActivated Then Exit Sub
            IsActivated = True
            ' Chosen now, with the window active, so the limit fields follow the evaluation.
            If Not IsIQK Then lstAuswertung.SelectedIndex = 0
            SetRowCountText()
        Catch ex As Exception
            WriteError("Sub frmIQK_Shown", ex)
        End Try
    End Sub

    Private Sub frmIQK_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Grid1.DataSource = Nothing
            ' The stored results are handed back as they came.
            If ds IsNot Nothing AndAlso ds.Tables.Contains("Table2") Then ds.Tables.Remove("Table2")
        Catch ex As Exception
            WriteError("Sub frmIQK_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the designer Dispose before the components are disposed.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If dv IsNot Nothing Then dv.Dispose()
            If GTable IsNot Nothing Then GTable.Dispose()
            If tTable IsNot Nothing Then tTable.Dispose()
            If ds_MethodenFile IsNot Nothing Then ds_MethodenFile.Dispose()
            dv = Nothing
            GTable = Nothing
            tTable = Nothing
            ds_MethodenFile = Nothing
            dt_MN_Teste = Nothing
            dt_MN_Standards = Nothing
            dv_MN_Teste = Nothing
            dv_MN_Standards = Nothing
            dt_Special_Methods = Nothing
            dv_Special_Methods = Nothing
            ds = Nothing
            XMLNames = Nothing
            XMLTypes = Nothing
            MyParent = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors while logging are swallowed, so WriteError never throws to its caller. FillWindow
    ''' reports an incomplete row without an exception.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Message As String = "Form " & Name & ", " & Caller
            If e IsNot Nothing Then Message &= vbNewLine & e.ToString
            MyParent.WriteErrorM(Message, e)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("General", "IQK")
            SetRowCountText()
            GroupBox2.Text = MyParent._lang.GetLangVal("frmStatistik", "Box2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmIQK", "GroupBox3")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmIQK", "GroupBox4")
            GroupBox6.Text = MyParent._lang.GetLangVal("frmIQK", "GroupBox6")
            GroupBox7.Text = MyParent._lang.GetLangVal("frmIQK", "GroupBox7")
            lblAnlage.Text = MyParent._lang.GetLangVal("frmIQK", "Anlage") & " / " & MyParent._lang.GetLangVal("Print", "S1Z5") & " :"
            lblMethode.Text = MyParent._lang.GetLangVal("frmIQK", "Betriebsmethode")
            lblBereich.Text = MyParent._lang.GetLangVal("frmIQK", "Bereich")
            lblStandard.Text = MyParent._lang.GetLangVal("frmBier", "Standard")
            lblSollwert.Text = MyParent._lang.GetLangVal("PR", "Sollwert")
            lblGrenzen.Text = MyParent._lang.GetLangVal("frmIQK", "Kontrollgrenzen")
            lblMesswert.Text = MyParent._lang.GetLangVal("XML_Photometer", "Wert")
            lblLOTTest.Text = MyParent._lang.GetLangVal("frmIQK", "TestLOT")
            lblLOTStandard.Text = MyParent._lang.GetLangVal("frmIQK", "StandardLOT")
            lblEinheit.Text = MyParent._lang.GetLangVal("Photometer", "Einheit")
            chkDatum.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton5")
            lblAb.Text = MyParent._lang.GetLangVal("frmIQK", "Ab")
            lblBis.Text = MyParent._lang.GetLangVal("frmIQK", "bis")
            rbtAllUsers.Text = MyParent._lang.GetLangVal("frmIQK", "AlleUser")
            If rbtProbeort.Checked Then
                rbtSelectedUser.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton2")
            Else
                rbtSelectedUser.Text = MyParent._lang.GetLangVal("frmIQK", "rbtSelectedUser")
            End If
            rbtAnwender.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton4")
            rbtProbeort.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton2")
            lblGrenzwert.Text = MyParent._lang.GetLangVal("frmIQK", "Grenzwert")
            lblToleranz.Text = MyParent._lang.GetLangVal("PR", "Toleranz")
            chkUnterschrift.Text = MyParent._lang.GetLangVal("frmIQK", "Anwenderunterschrift")

            ' The order is the evaluation index read by GetSollwert and the print: 0 and 1 take
            ' the target from the measuring range, 2 the mean and standard deviation.
            Dim Auswahl As Integer = lstAuswertung.SelectedIndex
            lstAuswertung.Items.Clear()
            lstAuswertung.Items.Add(MyParent._lang.GetLangVal("frmIQK", "Auswertung0"))
            lstAuswertung.Items.Add(MyParent._lang.GetLangVal("frmIQK", "Auswertung1"))
            lstAuswertung.Items.Add(MyParent._lang.GetLangVal("frmIQK", "Auswertung2"))
            lstAuswertung.SelectedIndex = Auswahl

            ToolTip1.SetToolTip(cmdPreview, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol"))
            ToolTip1.SetToolTip(cmdClose, MyParent._lang.GetLangVal("General", "CloseWindow"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the number of rows the grid lists in its caption.
    ''' </summary>
    Private Sub SetRowCountText()
        Try
            GroupBox1.Text = MyParent._lang.GetLangVal("frmIQK", "GroupBox1") & "  (" & Grid1.Rows.Count.ToString(CI) & " " & MyParent._lang.GetLangVal("frmOnline", "Zeile") & ")"
        Catch ex As Exception
            WriteError("Sub SetRowCountText", ex)
        End Try
    End Sub

#End Region

#Region "Daten"

    ''' <summary>
    ''' Reads the tests (MN_Teste) and control standards (MN_Standards) of the encrypted method
    ''' file through a temporary plain copy, as frmOnline does for its daily report.
    ''' </summary>
    Private Sub LoadMethodFile()
        Try
            MethodenFilePath = frmUVIS.Data_Path & "\ini\methodenfile.xml"
            MethodenFilePath2 = frmUVIS.Data_Path & "\ini\methodenfile_tmp.xml"
            ds_MethodenFile = New DataSet
            ds_MethodenFile.Locale = CI
            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)
            MyParent._Writer.DecryptLog(MethodenFilePath, MethodenFilePath2, False)
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(MethodenFilePath2, ds_MethodenFile, System.Text.Encoding.GetEncoding("windows-1252"))
            If IO.File.Exists(MethodenFilePath2) Then IO.File.Delete(MethodenFilePath2)

            dt_MN_Teste = ds_MethodenFile.Tables("MN_Teste")
            dv_MN_Teste = New DataView(dt_MN_Teste)
            dt_MN_Standards = ds_MethodenFile.Tables("MN_Standards")
            dv_MN_Standards = New DataView(dt_MN_Standards)
        Catch ex As Exception
            WriteError("Sub LoadMethodFile", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the stored results of ds.Tables(0) to ds as Tables(1) ("Table2", which the database
    ''' manager drops before it saves) in the column order this window reads by position: 0 number,
    ''' 1 name, 2 place, 3 date, 4 value, 5 user, 6 serial number, 7 standard concentration, 8 its
    ''' tolerance, 9 test LOT, 10 standard LOT, 11 remark, 14 time, 15 counter, 16 digits,
    ''' 17 deleted, 22 SendTo; the remaining columns follow, then original_row_index, the row's
    ''' position in the stored table that deleting a record needs. GTable gets the same columns for
    ''' the rows of the chart.
    ''' </summary>
    Private Sub CreateIQKTable()
        Dim Reihenfolge() As Integer = {0, 1, 2, 3, 6, 10, 11, 14, 15, 16, 17, 8, 7, 9, 4, 5, 12, 21, 18, 19, 20, 22, 13, 23}
        Try
            Dim Quelle As DataTable = ds.Tables(0)
            If ds.Tables.Contains("Table2") Then ds.Tables.Remove("Table2")

            Dim Spalten As New List(Of DataColumn)
            For Each i As Integer In Reihenfolge
                If i <= XMLNames.GetUpperBound(0) AndAlso Quelle.Columns.Contains(XMLNames(i)) Then Spalten.Add(Quelle.Columns(XMLNames(i)))
            Next
            For Each Spalte As DataColumn In Quelle.Columns
                If Not Spalten.Contains(Spalte) Then Spalten.Add(Spalte)
            Next

            Dim Ziel As New DataTable("Table2")
            Ziel.Locale = CI
            For Each Spalte As DataColumn In Spalten
                Ziel.Columns.Add(Spalte.ColumnName, Spalte.DataType)
            Next
            Ziel.Columns.Add("original_row_index", GetType(Integer))

            For r As Integer = 0 To Quelle.Rows.Count - 1
                Dim Zeile As DataRow = Ziel.NewRow
                For k As Integer = 0 To Spalten.Count - 1
                    Zeile(k) = Quelle.Rows(r)(Spalten(k))
                Next
                Zeile("original_row_index") = r
                Ziel.Rows.Add(Zeile)
            Next
            Ziel.AcceptChanges()
            ds.Tables.Add(Ziel)
            GTable = Ziel.Clone
        Catch ex As Exception
            WriteError("Sub CreateIQKTable", ex)
        End Try
    End Sub

#End Region

End Class
