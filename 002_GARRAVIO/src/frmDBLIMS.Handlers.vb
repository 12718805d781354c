''' <summary>
''' LIMS settings window: start, language, closing and the control handlers. SetMyParent must be
''' assigned before the form is shown, because Load reads _LIMS and _DB_Connection through
''' MyParent. SaveSettings/SetSettings (frmDBLIMS.vb) move the values between the controls and
''' _LIMS; the database tab is moved here (SetDBSettings/SaveDBSettings).
''' </summary>
Partial Friend Class frmDBLIMS

    ''' <summary>
    ''' Set by the handlers below for user edits (not while IsSystem), cleared after a save. A
    ''' close with unsaved edits asks first, as the other settings windows do.
    ''' </summary>
    Private HasChanged As Boolean = False

#Region " Properties, Cleanup, Fehler "

    ''' <summary>
    ''' Every read and write of the settings below goes through this reference (_LIMS,
    ''' _DB_Connection, _lang, _Writer). CleanUp clears it.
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
    ''' Swallows its own failures, so an error while reporting (for example after CleanUp has
    ''' cleared MyParent) never escapes a handler.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            ' The message joins the form name, the calling member and the full exception text.
            Dim Msg As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Msg, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called from Dispose(True). MyParent is cleared last, so WriteError can still report.
    ''' </summary>
    Private Sub CleanUp()
        ' Connections are closed before the data sets, so no command still refers to them while
        ' they are released.
        Try
            CloseConnections()
            If DB_Manager IsNot Nothing Then
                DB_Manager.Dispose()
                DB_Manager = Nothing
            End If
            If dsDB IsNot Nothing Then
                dsDB.Dispose()
                dsDB = Nothing
            End If
            If dsPlaces IsNot Nothing Then
                dsPlaces.Dispose()
                dsPlaces = Nothing
            End If
            ' dtDB3 and dtPlaces are tables of dsDB and dsPlaces, so they are released with their
            ' data sets above and only cleared below.
            For Each dt As DataTable In New DataTable() {dtDB1, dtDB2, dtLIMS1, dtLIMS2, dtBackup}
                If dt IsNot Nothing Then dt.Dispose()
            Next
            dtDB1 = Nothing : dtDB2 = Nothing : dtDB3 = Nothing
            dtLIMS1 = Nothing : dtLIMS2 = Nothing : dtBackup = Nothing : dtPlaces = Nothing
            If dicEncoding IsNot Nothing Then dicEncoding.Clear()
            dicEncoding = Nothing
            ' Flags go back to their start values, so a leftover HasChanged cannot make a later
            ' close ask again.
            IsActivated = False
            IsSystem = False
            HasChanged = False
            TableHasChanged = False
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
        MyParent = Nothing
    End Sub

    ''' <summary>
    ''' Each command is disposed before its connection, and every field is set to Nothing. A second
    ''' call therefore does nothing, which lets the test buttons call it before and after each
    ''' attempt.
    ''' </summary>
    Private Sub CloseConnections()
        Try
            If sqlcommand IsNot Nothing Then sqlcommand.Dispose() : sqlcommand = Nothing
            If sqlconnection IsNot Nothing Then sqlconnection.Dispose() : sqlconnection = Nothing
            If olecommand IsNot Nothing Then olecommand.Dispose() : olecommand = Nothing
            If oleconnection IsNot Nothing Then oleconnection.Dispose() : oleconnection = Nothing
            If oraclecommand IsNot Nothing Then oraclecommand.Dispose() : oraclecommand = Nothing
            If oracleconnection IsNot Nothing Then oracleconnection.Dispose() : oracleconnection = Nothing
            If odbccommand IsNot Nothing Then odbccommand.Dispose() : odbccommand = Nothing
            If odbcconnection IsNot Nothing Then odbcconnection.Dispose() : odbcconnection = Nothing
        Catch ex As Exception
            WriteError("Sub CloseConnections", ex)
        End Try
    End Sub

#End Region

#Region " Sprache "

    ''' <summary>
    ''' Texts of the window from the language file, section "frmLIMS", key = control name (and
    ''' "Me.Text" for the title). A key the language file lacks ("NV") keeps the designer text.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            ' "Me.Text" is the key for the window title.
            SetLangText(Me, "Me.Text")
            SetControlTexts(Me.Controls)
            ' SetControlTexts only sets check boxes, radio buttons, labels, tab pages and group
            ' boxes, so toolLöschen gets its text through its own call.
            SetLangText(toolLöschen, toolLöschen.Name)

            ' The tooltips come from the "General" and "frmEinstellungen" sections, whose texts
            ' other windows use as well.
            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdOK"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Buttons and text boxes keep their designer texts. The walk still goes into every control
    ''' that has children, whatever its type, so a label inside a group box inside a tab page is
    ''' reached.
    ''' </summary>
    Private Sub SetControlTexts(ByVal Ctrls As Control.ControlCollection)
        For Each Ctrl As Control In Ctrls
            If TypeOf Ctrl Is CheckBox OrElse TypeOf Ctrl Is RadioButton OrElse TypeOf Ctrl Is Label _
                OrElse TypeOf Ctrl Is TabPage OrElse TypeOf Ctrl Is GroupBox Then
                SetLangText(Ctrl, Ctrl.Name)
            End If
            If Ctrl.HasChildren Then SetControlTexts(Ctrl.Controls)
        Next
    End Sub

    Private Sub SetLangText(ByVal Item As Object, ByVal Key As String)
        ' Item is Object and its Text is set late bound, so any object with a Text property works
        ' here.
        Dim Text As String = MyParent._lang.GetLangVal("frmLIMS", Key)
        ' "NV" is what the language file gives for a missing key; in that case the designer text
        ' stays.
        If Text <> "NV" Then Item.Text = Text
    End Sub

#End Region

#Region " Laden, Anzeigen, Schließen "

    Private Sub frmDBLIMS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' While IsSystem is True, the handlers raised by filling the controls do not set
            ' HasChanged.
            IsSystem = True
            ' The invariant culture is used for list numbers and the table locales, so numbers are
            ' formatted the same on every system.
            CI = System.Globalization.CultureInfo.InvariantCulture

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            ' FillLists must run before SetDBSettings. Checking a provider button there raises
            ' SetConnectionType, which fills lstConnection from the title arrays that FillLists
            ' creates.
            Set_Text()
            FillLists()
            CreateTables()

            SetSettings()
            SetDBSettings()

            ' The grid helpers compare edits with this copy, row by row.
            dtBackup = dtLIMS1.Copy
            SetGridColumns()
            ' Called directly because CheckedChanged is raised only on a change. A value loaded
            ' equal to the designer value would otherwise leave the timer and header controls in
            ' their designer state.
            chkSingleData_CheckedChanged(chkSingleData, EventArgs.Empty)

            ' Minimum equal to maximum keeps the window at its designed size.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub frmDBLIMS_Load", ex)
        Finally
            ' Reset in Finally, so an error during loading does not leave the handlers deaf to
            ' user edits.
            IsSystem = False
            ' The designer's initial Checked values have already raised the handlers.
            HasChanged = False
        End Try
    End Sub

    Private Sub frmDBLIMS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Set only once the window is on screen; CleanUp clears it again.
        IsActivated = True
    End Sub

    Private Sub frmDBLIMS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A disposed form raises no question and closes nothing.
            If Me.IsDisposed Then Exit Sub
            ' Only the answer No keeps the window open. Yes closes it without saving, so the edits
            ' are lost.
            If HasChanged Then
                Dim Res As DialogResult = MessageBox.Show(MyParent._lang.GetLangVal("General", "SettingsNotSaved"), _
                    MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If Res = DialogResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            ' Connections are closed only when the close goes ahead, not when it was cancelled.
            CloseConnections()
        Catch ex As Exception
            WriteError("Sub frmDBLIMS_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The lists hold indexes as stored in _LIMS (see clsSendToLIMS): start, end and line-end
    ''' index 0 = none, n = Chr(n - 1), 21/22/23 = @ ~ #, end 24 and line-end 21 = CR LF;
    ''' separator n = Chr(n + 1), 19..23 = @ ~ # , ;. COM index 0 = COM1, baud 0..5 =
    ''' 1200..19200, parity Even, Mark, None, Odd, Space; additional fields = count.
    ''' </summary>
    Private Sub FillLists()
        ' Twenty names in which the array index equals the character code: NUL is 0, CR is 13, DC3
        ' is 19.
        Dim Ctrl() As String = {"NUL", "SOH", "STX", "ETX", "EOT", "ENQ", "ACK", "BEL", "BS", "TAB", _
                                "LF", "VT", "FF", "CR", "SO", "SI", "DLE", "DC1", "DC2", "DC3"}
        Dim i As Integer

        ' Each of the three lists gets "-" at index 0 before the names, so list index n means
        ' Chr(n - 1). For example, index 14 is "CR", which is Chr(13).
        For Each lst As ComboBox In New ComboBox() {lstStartzeichen, lstEndezeichen, lstZeilenende}
            lst.Items.Clear()
            lst.Items.Add("-")
            lst.Items.AddRange(Ctrl)
        Next
        ' The start list then holds @ ~ # at indexes 21 to 23.
        lstStartzeichen.Items.AddRange(New String() {"@", "~", "#"})
        ' The end list adds CR LF after them, at index 24.
        lstEndezeichen.Items.AddRange(New String() {"@", "~", "#", "CR LF"})
        ' The line-end list has CR LF right after DC3, at index 21.
        lstZeilenende.Items.Add("CR LF")

        lstTrennzeichen.Items.Clear()
        ' The separator list starts at SOH and has no "-", so index n means Chr(n + 1). For
        ' example, index 8 is "TAB", which is Chr(9).
        For i = 1 To 19
            lstTrennzeichen.Items.Add(Ctrl(i))
        Next
        ' These five follow DC3, at indexes 19 to 23.
        lstTrennzeichen.Items.AddRange(New String() {"@", "~", "#", ",", ";"})

        lstDezimaltrenner.Items.Clear()
        lstDezimaltrenner.Items.AddRange(New String() {".", ","})

        lstCOMPort.Items.Clear()
        ' List index 0 is COM1 and index 15 is COM16.
        For i = 1 To 16
            lstCOMPort.Items.Add("COM" & i.ToString(CI))
        Next
        lstBaudrate.Items.Clear()
        ' Index 0 is 1200 baud and index 5 is 19200 baud.
        lstBaudrate.Items.AddRange(New String() {"1200", "2400", "4800", "9600", "14400", "19200"})
        lstDatenbits.Items.Clear()
        lstDatenbits.Items.AddRange(New String() {"7", "8"})
        lstStopbits.Items.Clear()
        lstStopbits.Items.AddRange(New String() {"0", "1", "1.5", "2"})
        lstParitaet.Items.Clear()
        ' Alphabetical order, so the index does not follow the numeric parity codes of the serial
        ' port.
        lstParitaet.Items.AddRange(New String() {"Even", "Mark", "None", "Odd", "Space"})
        lstHandshake.Items.Clear()
        lstHandshake.Items.AddRange(New String() {"None", "RTS", "RTS + XOn/XOff", "XOn/XOff"})

        ' List index -> code page stored in _LIMS.Encoding (0 = system default).
        dicEncoding = New Generic.Dictionary(Of Integer, Integer)
        ' Pages and Names are parallel and must stay the same length, because list index i stands
        ' for Pages(i). Index 2 "utf-8" is stored as 65001.
        Dim Pages() As Integer = {0, 1252, 65001, 28591, 20127, 1200, 850}
        Dim Names() As String = {"Default", "windows-1252", "utf-8", "iso-8859-1", "us-ascii", "utf-16", "ibm850"}
        lstEncoding.Items.Clear()
        For i = 0 To Pages.GetUpperBound(0)
            dicEncoding.Add(i, Pages(i))
            lstEncoding.Items.Add(Names(i))
        Next

        lstAnzahl.Items.Clear()
        ' List index equals the number of additional fields, from 0 to 10.
        For i = 0 To 10
            lstAnzahl.Items.Add(i.ToString(CI))
        Next

        ' Connection string templates per provider; the "!" buttons put the entered server,
        ' database, user and password into them.
        SQLServerTitle = New String() {"Standard Security", "Trusted Connection"}
        SQLServerStrings = New String() {"Server=myServerName;Database=myDatabaseName;User Id=myUserName;Password=myPassword;", _
                                         "Server=myServerName;Database=myDatabaseName;Trusted_Connection=True;"}
        OLETitle = New String() {"MS Access (ACE)", "MS Access (Jet)"}
        ' The first Access template points to a file under frmUVIS.Data_Path, taken when FillLists
        ' runs. Each Strings array must keep the order of its Title array, because
        ' lstConnection_SelectedIndexChanged uses the same index for both.
        OLEStrings = New String() {"Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & frmUVIS.Data_Path.Trim & "\database\quariria_uvvis.accdb", _
                                   "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=myDatabaseName;"}
        OracleTitle = New String() {"Standard Security"}
        OracleStrings = New String() {"Data Source=myServerName;User Id=myUserName;Password=myPassword;"}
        ODBCTitle = New String() {"DSN", "SQL Server", "MariaDB"}
        ODBCString = New String() {"DSN=myDatabaseName;Uid=myUserName;Pwd=myPassword;", _
                                   "Driver={SQL Server};Server=myServerName;Database=myDatabaseName;Uid=myUserName;Pwd=myPassword;", _
                                   "Driver={MariaDB Unicode};Server=myServerName;Database=myDatabaseName;Uid=myUserName;Pwd=myPassword;InitStmt=SET SESSION sql_mode='MSSQL';"}
    End Sub

    ''' <summary>
    ''' dtLIMS1: one row per standard field (columns as SaveSettings, ActualizeDataGrids and the
    ''' grid handlers address them: 0 Feldname, 1 SendToLIS, 2 Chars, 3 Pos, 4 rank by Pos, 5 ID).
    ''' dtLIMS2: additional fields (0 number, 1 name, 2 size, 3 position). dtDB1: internal
    ''' columns of a result row, row index = INT_INDEX. dtDB3 (in dsDB): the matching table that
    ''' clsDB reads; dtDB2: the external columns, same row order as dtDB3.
    ''' </summary>
    Private Sub CreateTables()
        Dim i As Integer
        Dim DR As DataRow

        dtLIMS1 = New DataTable("LIMS_STANDARD_FIELDS")
        dtLIMS1.Locale = CI
        dtLIMS1.Columns.Add("Feldname", GetType(String))
        dtLIMS1.Columns.Add("SendToLIS", GetType(Boolean))
        dtLIMS1.Columns.Add("Chars", GetType(Integer))
        dtLIMS1.Columns.Add("Pos", GetType(Integer))
        dtLIMS1.Columns.Add("Reihenfolge", GetType(Integer))
        dtLIMS1.Columns.Add("ID", GetType(Integer))
        ' One blank row per standard field name. Reihenfolge starts at 0 and ID at 1, so three
        ' names give IDs 1, 2 and 3.
        For i = 0 To MyParent._LIMS.StandardFieldName.GetUpperBound(0)
            DR = dtLIMS1.NewRow
            DR("Feldname") = String.Empty
            DR("SendToLIS") = False
            DR("Chars") = 0
            DR("Pos") = 0
            DR("Reihenfolge") = i
            DR("ID") = i + 1
            dtLIMS1.Rows.Add(DR)
        Next
        ' Users cannot add or delete rows: the rows stay one per standard field.
        GridLIMS1.AllowUserToAddRows = False
        GridLIMS1.AllowUserToDeleteRows = False
        GridLIMS1.DataSource = dtLIMS1

        dtLIMS2 = New DataTable("LIMS_ADDITIONAL_FIELDS")
        dtLIMS2.Locale = CI
        ' Nr is text, not a number, and is shown read-only by SetGridColumns.
        dtLIMS2.Columns.Add("Nr", GetType(String))
        dtLIMS2.Columns.Add("Feldname", GetType(String))
        dtLIMS2.Columns.Add("Chars", GetType(Integer))
        dtLIMS2.Columns.Add("Pos", GetType(Integer))
        GridLIMS2.AllowUserToAddRows = False
        GridLIMS2.AllowUserToDeleteRows = False
        GridLIMS2.DataSource = dtLIMS2

        dtDB1 = New DataTable("INT_DEFINITION")
        dtDB1.Locale = CI
        dtDB1.Columns.Add("INT_NAME", GetType(String))
        ' A copy of the array, so later writes to IntName do not reach _LIMS.
        IntName = CType(MyParent._LIMS.StandardFieldName.Clone, String())
        ' The row index equals the position in StandardFieldName, and that position is the
        ' INT_INDEX a mapping stores.
        For i = 0 To IntName.GetUpperBound(0)
            dtDB1.Rows.Add(IntName(i))
        Next

        dsDB = New DataSet("DB_MATCHING")
        dsDB.Locale = CI
        Dim Pfad As String = MyParent.Get_Database_Matching_Table_Path
        If Pfad IsNot Nothing AndAlso System.IO.File.Exists(Pfad) Then
            ' Read as windows-1252; SaveDBSettings writes with the same encoding.
            MyParent._Writer.DS_Read_XML(Pfad, dsDB, System.Text.Encoding.GetEncoding("windows-1252"))
        End If
        ' Without a file, or with a file that holds no table, an empty MATCHING table is used.
        If dsDB.Tables.Count = 0 Then dsDB.Tables.Add("MATCHING")
        ' The first table is used whatever its name.
        dtDB3 = dsDB.Tables(0)
        ' Missing columns are added, so a file lacking any of them still gives the four columns
        ' that clsDB reads. A column the file already has keeps the type the file gave it.
        For Each Col As String In New String() {"EXT_NAME", "EXT_TYPE", "INT_NAME"}
            If Not dtDB3.Columns.Contains(Col) Then dtDB3.Columns.Add(Col, GetType(String))
        Next
        If Not dtDB3.Columns.Contains("INT_INDEX") Then dtDB3.Columns.Add("INT_INDEX", GetType(Integer))

        dtDB2 = New DataTable("EXT_DEFINITION")
        dtDB2.Locale = CI
        dtDB2.Columns.Add("EXT_NAME", GetType(String))
        dtDB2.Columns.Add("EXT_TYPE", GetType(String))
        ' dtDB2 is filled in dtDB3's row order, so row i of both grids describes the same external
        ' column.
        For Each DR In dtDB3.Rows
            dtDB2.Rows.Add(DR("EXT_NAME"), DR("EXT_TYPE"))
        Next

        ' ReadOnly only blocks typing. Code such as toolLöschen_Click still sets cell values.
        For Each Grid As DataGridView In New DataGridView() {GridDB1, GridDB2, GridDB3}
            Grid.AllowUserToAddRows = False
            Grid.AllowUserToDeleteRows = False
            Grid.ReadOnly = True
        Next
        GridDB1.DataSource = dtDB1
        GridDB2.DataSource = dtDB2
        GridDB3.DataSource = dtDB3
    End Sub

    ''' <summary>
    ''' The grids on the other pages make their columns only when they are first shown.
    ''' </summary>
    Private Sub GridLIMS_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles GridLIMS1.DataBindingComplete, GridLIMS2.DataBindingComplete
        ' Raised each time a grid binds, so the column settings are applied again whenever a grid
        ' on a page shown later creates its columns.
        SetGridColumns()
    End Sub

    Private Sub SetGridColumns()
        Try
            ' Rank and ID are hidden only once all six columns exist.
            If GridLIMS1.Columns.Count > 5 Then
                GridLIMS1.Columns(4).Visible = False
                GridLIMS1.Columns(5).Visible = False
            End If
            If GridLIMS2.Columns.Count > 0 Then GridLIMS2.Columns(0).ReadOnly = True
        Catch ex As Exception
            WriteError("Sub SetGridColumns", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Database tab from _DB_Connection. The provider button is set first, because its handler
    ''' fills the template list.
    ''' </summary>
    Private Sub SetDBSettings()
        Try
            With MyParent._DB_Connection
                ' An unknown provider number checks no button, so the template list and
                ' Connection_Type stay as they were.
                Select Case .ConnectionType
                    Case ConnectionType.SQLServer
                        rbtSQLServer.Checked = True
                    Case ConnectionType.MSAccess
                        rbtOLE.Checked = True
                    Case ConnectionType.Oracle
                        rbtOracle.Checked = True
                    Case ConnectionType.ODBC
                        rbtODBC.Checked = True
                End Select
                ' Set after the provider button. Its TextChanged handler resets the test picture
                ' but leaves HasChanged alone while IsSystem is set.
                txtConnection.Text = .ConnectionString
                txtServerName.Text = .ServerName
                txtDatabase.Text = .DatabaseName
                txtTable.Text = .TableName
                txtUser.Text = .UserName
                ' The password is shown as stored, without trimming.
                txtPassword.Text = .PWD
            End With
        Catch ex As Exception
            WriteError("Sub SetDBSettings", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the database tab to _DB_Connection and the matching table to its file. Runs before
    ''' SaveSettings, whose CreateLIMSWriter makes clsDB read both.
    ''' </summary>
    Private Function SaveDBSettings() As Boolean
        Try
            ' Connection_Type is the value that the last checked provider button set.
            MyParent._DB_Connection.ConnectionType = Connection_Type
            MyParent._DB_Connection.ConnectionString = txtConnection.Text.Trim
            MyParent._DB_Connection.ServerName = txtServerName.Text.Trim
            MyParent._DB_Connection.DatabaseName = txtDatabase.Text.Trim
            MyParent._DB_Connection.TableName = txtTable.Text.Trim
            MyParent._DB_Connection.UserName = txtUser.Text.Trim
            ' Not trimmed, so leading or trailing spaces of the password are kept.
            MyParent._DB_Connection.PWD = txtPassword.Text

            ' Commits a cell edit still open in the grid, so dtDB3 holds it before it is written.
            GridDB3.EndEdit()
            Me.BindingContext(dtDB3).EndCurrentEdit()
            Dim Pfad As String = MyParent.Get_Database_Matching_Table_Path
            ' Written only with a path and at least one row; an empty matching table leaves the
            ' existing file untouched.
            If Pfad IsNot Nothing AndAlso Pfad.Trim.Length > 0 AndAlso dtDB3.Rows.Count > 0 Then
                dtDB3.AcceptChanges()
                MyParent._Writer.DS_Save_XML(Pfad, dsDB, System.Text.Encoding.GetEncoding("windows-1252"))
            End If

            ' The log entry names the user, provider number and table, but not the password.
            MyParent._Writer.Save_Message = " --- User " & MyParent._MN_User.User_Name & " changed database export settings, type = " _
                & Connection_Type.ToString(CI) & ", table = " & txtTable.Text.Trim
            Return True
        Catch ex As Exception
            WriteError("Function SaveDBSettings", ex)
            ' False stops cmdOK_Click before SaveSettings, and HasChanged stays set.
            Return False
        End Try
    End Function

#End Region

#Region " Buttons "

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Boxes the chosen export needs; an empty one is marked and nothing is saved.
            If chkUseFile.Checked Then
                ' The first empty box stops the save. CheckTextBox has already switched to its
                ' page and marked the box.
                If Not CheckTextBox(txtDateipfad, TabPage3) Then Exit Sub
                If Not CheckTextBox(txtDateiname, TabPage3) Then Exit Sub
            End If
            ' Rows sent one by one go out on a timer with this interval (frmOnline), which must
            ' be above 0.
            If chkSingleData.Checked AndAlso (chkUseFile.Checked Or chkUseCOM.Checked Or chkUseTCPIP.Checked) Then
                ' Val reads leading digits only: "250ms" gives 250, while "abc" or "" give 0 and
                ' are rejected.
                If Val(txtTimerInterval.Text.Trim) <= 0 Then
                    TabControl1.SelectedTab = TabPage3
                    MyParent.SetControlRed(txtTimerInterval, String.Empty, True)
                    Exit Sub
                End If
            End If
            If chkUseAcron.Checked Then
                If Not CheckTextBox(txtDateiPfad2, TabPage8) Then Exit Sub
            End If
            If chkUseDataBase.Checked Then
                If Not CheckTextBox(txtConnection, TabPage6) Then Exit Sub
                If Not CheckTextBox(txtDatabase, TabPage6) Then Exit Sub
                If Not CheckTextBox(txtTable, TabPage6) Then Exit Sub
            End If

            ' If either save fails, HasChanged stays set, so closing the window still asks.
            If Not SaveDBSettings() Then Exit Sub
            If Not SaveSettings() Then Exit Sub

            ' The export path of the chosen type (SaveSettings put it into FilePath) decides
            ' whether frmOnline asks for the removable disk before an export.
            MyParent._LIMS.IsRemovableDisk = (GetDriveType(MyParent._LIMS.FilePath) = DriveTypes.DRIVE_REMOVABLE)

            ' Cleared only after both saves succeeded.
            HasChanged = False
            TableHasChanged = False
            MessageBox.Show(MyParent._lang.GetLangVal("frmLIMS", "SettingsSaved"), _
                MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
    End Sub

    Private Function CheckTextBox(ByVal Box As TextBox, ByVal Page As TabPage) As Boolean
        ' Text made only of spaces counts as empty.
        If Box.Text.Trim.Length > 0 Then Return True
        ' Switching to the page first makes the red box visible.
        TabControl1.SelectedTab = Page
        MyParent.SetControlRed(Box, String.Empty, True)
        Return False
    End Function

    Private Function GetDriveType(ByVal Pfad As String) As DriveTypes
        Try
            ' No path gives DRIVE_UNKNOWN, which is not removable.
            If Pfad Is Nothing OrElse Pfad.Trim.Length = 0 Then Return DriveTypes.DRIVE_UNKNOWN
            ' For example, "D:\export" has the root "D:\". A relative path such as "export" has an
            ' empty root and gives DRIVE_NO_ROOT_DIR.
            Dim Root As String = System.IO.Path.GetPathRoot(Pfad.Trim)
            If Root Is Nothing OrElse Root.Length = 0 Then Return DriveTypes.DRIVE_NO_ROOT_DIR
            ' The cast keeps the number, so DriveTypes has to use the numbers of
            ' System.IO.DriveType, where Removable is 2.
            Return CType(CInt(New System.IO.DriveInfo(Root).DriveType), DriveTypes)
        Catch ex As Exception
            WriteError("Function GetDriveType, Pfad = " & Pfad, ex)
            ' A drive that cannot be queried counts as unknown, and is therefore not treated as
            ' removable.
            Return DriveTypes.DRIVE_UNKNOWN
        End Try
    End Function

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

    Private Sub cmdPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath.Click
        ' The dialog title is the text of the label next to the box.
        GetFolder(txtDateipfad, Label14.Text)
    End Sub

    Private Sub cmdPath2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath2.Click
        GetFolder(txtDateiPfad2, Label31.Text)
    End Sub

    Private Sub GetFolder(ByVal Box As TextBox, ByVal Title As String)
        Try
            Dim Res As frmUVIS.OpenPathResult = MyParent._Writer.GetFolder(Title, Box.Text.Trim, True)
            ' The box is only overwritten when a folder was chosen with OK.
            If Res.Result = System.Windows.Forms.DialogResult.OK AndAlso Res.Path.Length > 0 Then
                Box.Text = Res.Path
            End If
        Catch ex As Exception
            WriteError("Sub GetFolder, Box = " & Box.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the alternative test names (table MNTESTS: TESTNO, ALT_NAME) that frmOnline sends
    ''' instead of the test names when "alternative Testnamen" is on.
    ''' </summary>
    Private Sub cmdAltNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAltNames.Click
        Try
            Dim Pfad As String = MyParent.Alternative_Lims_Names_Path
            ' Without the file the button only beeps and logs; no window opens.
            If Pfad Is Nothing OrElse Not System.IO.File.Exists(Pfad) Then
                System.Media.SystemSounds.Hand.Play()
                MyParent._Writer.Save_Message = " --- alternative LIMS names file not found: " & Pfad
                Exit Sub
            End If
            Dim Inhalt As New System.Text.StringBuilder(2000)
            Using ds As New DataSet
                ds.Locale = CI
                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(Pfad, ds, System.Text.Encoding.GetEncoding("windows-1252"))
                ' A file without the MNTESTS table shows an empty list.
                If ds.Tables.Contains("MNTESTS") Then
                    For Each DR As DataRow In ds.Tables("MNTESTS").Rows
                        ' One line per test: number, tab, alternative name.
                        Inhalt.Append(DR("TESTNO").ToString.Trim & ControlChars.Tab & DR("ALT_NAME").ToString.Trim & vbCrLf)
                    Next
                End If
            End Using
            ' Shown modally and disposed by Using when it closes.
            Using Anzeige As New frmAnzeige
                Anzeige.SetMyParent = MyParent
                Anzeige.SetMyParent2 = Me
                Anzeige.Is_LIMS = True
                Anzeige.Get_Inhalt = Inhalt.ToString
                Anzeige.ShowDialog(Me)
            End Using
        Catch ex As Exception
            WriteError("Sub cmdAltNames_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Edits the alternative sample places (table CUSTOMER_PLACES: PLACE_NAME, ALTERNATIVE_NAME,
    ''' DELETED) that frmOnline sends instead of the place when "Change Place" is on. An edited
    ''' table is written by SaveSettings.
    ''' </summary>
    Private Sub cmdAltPlaces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAltPlaces.Click
        Try
            ' Loaded only on the first click. Later clicks reuse the table in memory, so edits
            ' that are not yet saved survive closing and reopening the editor.
            If dsPlaces Is Nothing Then
                dsPlaces = New DataSet("PLACES")
                dsPlaces.Locale = CI
                Dim Pfad As String = MyParent.Alternative_Lims_Places_Path
                If Pfad IsNot Nothing AndAlso System.IO.File.Exists(Pfad) Then
                    MyParent._Writer.Reset_XML_Counter()
                    MyParent._Writer.DS_Read_XML(Pfad, dsPlaces, System.Text.Encoding.GetEncoding("windows-1252"))
                End If
                If Not dsPlaces.Tables.Contains("CUSTOMER_PLACES") Then
                    dtPlaces = dsPlaces.Tables.Add("CUSTOMER_PLACES")
                    dtPlaces.Columns.Add("PLACE_NAME", GetType(String))
                    dtPlaces.Columns.Add("ALTERNATIVE_NAME", GetType(String))
                    ' New rows get DELETED = False instead of DBNull.
                    dtPlaces.Columns.Add("DELETED", GetType(Boolean)).DefaultValue = False
                Else
                    dtPlaces = dsPlaces.Tables("CUSTOMER_PLACES")
                End If
                ' Marks the loaded rows unchanged, so GetChanges below reports only the user's
                ' edits.
                dtPlaces.AcceptChanges()
            End If

            ' A plain form with a docked grid serves as the editor; Using disposes both.
            Using Editor As New Form, Grid As New DataGridView
                Editor.Text = chkAltPlace.Text
                Editor.StartPosition = FormStartPosition.CenterParent
                Editor.ShowInTaskbar = False
                Editor.Size = New Size(600, 400)
                Grid.Dock = DockStyle.Fill
                Editor.Controls.Add(Grid)
                Grid.DataSource = dtPlaces
                Editor.ShowDialog(Me)
                ' The dialog has closed, but the grid still exists until End Using, so an edit
                ' left open in it is committed to dtPlaces before the check.
                Grid.EndEdit()
                Editor.BindingContext(dtPlaces).EndCurrentEdit()
            End Using

            ' Any edit since the last AcceptChanges sets both flags, including edits from earlier
            ' openings of the editor.
            If dtPlaces.GetChanges IsNot Nothing Then
                TableHasChanged = True
                HasChanged = True
            End If
        Catch ex As Exception
            WriteError("Sub cmdAltPlaces_Click", ex)
        End Try
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        SetAllSendToLIS(True)
    End Sub

    Private Sub cmdDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeselectAll.Click
        SetAllSendToLIS(False)
    End Sub

    ''' <summary>
    ''' Lists the standard fields in the order of their positions in the record.
    ''' </summary>
    Private Sub cmdSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSort.Click
        Try
            ' Sorts the bound view by the Pos column; the rows of dtLIMS1 themselves keep their
            ' order.
            GridLIMS1.Sort(GridLIMS1.Columns("Pos"), System.ComponentModel.ListSortDirection.Ascending)
        Catch ex As Exception
            WriteError("Sub cmdSort_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the send flag of every standard field through the grid, so CellValueChanged keeps
    ''' the field count and positions in step, as for a single click.
    ''' </summary>
    Private Sub SetAllSendToLIS(ByVal Value As Boolean)
        Try
            For i As Integer = 0 To GridLIMS1.Rows.Count - 1
                ' Only cells whose value differs are written, so CellValueChanged fires only for
                ' real changes. Column 1 is SendToLIS.
                If CBool(GridLIMS1.Rows(i).Cells(1).Value) <> Value Then GridLIMS1.Rows(i).Cells(1).Value = Value
            Next
            ' Commits the last edit to dtLIMS1 before the grid is repainted.
            GridLIMS1.EndEdit()
            GridLIMS1.Refresh()
            ' Set even when every flag already had the value.
            HasChanged = True
        Catch ex As Exception
            WriteError("Sub SetAllSendToLIS, Value = " & Value.ToString, ex)
        End Try
    End Sub

#End Region

#Region " Datenbank "

    ''' <summary>
    ''' Opens and closes a connection of the chosen provider with the connection string; the
    ''' picture next to the button turns green or red.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        ' Stays False on any exception, and the Finally block then shows red.
        Dim Ok As Boolean = False
        Try
            ' UseWaitCursor applies to every open window of the program; Finally turns it off
            ' again in every case.
            Application.UseWaitCursor = True
            Dim ConStr As String = txtConnection.Text.Trim
            ' Releases connections left over from an earlier test before a new one is made.
            CloseConnections()
            Select Case Connection_Type
                Case ConnectionType.SQLServer
                    sqlconnection = New SqlClient.SqlConnection(ConStr)
                    sqlconnection.Open()
                    sqlconnection.Close()
                Case ConnectionType.MSAccess
                    ' Mono has no OLE DB; its half-made OleDbConnection ends the program (clsDB).
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException("OLE DB")
                    oleconnection = New OleDb.OleDbConnection(ConStr)
                    oleconnection.Open()
                    oleconnection.Close()
                Case ConnectionType.Oracle
                    oracleconnection = New OracleClient.OracleConnection(ConStr)
                    oracleconnection.Open()
                    oracleconnection.Close()
                Case ConnectionType.ODBC
                    odbcconnection = New Odbc.OdbcConnection(ConStr)
                    odbcconnection.Open()
                    odbcconnection.Close()
            End Select
            ' Reached only after Open and Close succeeded for the chosen provider.
            Ok = True
            MyParent._Writer.Save_Message = " --- connection test to external database succeeded, type = " & Connection_Type.ToString(CI)
        Catch ex As Exception
            WriteError("Sub cmdConnect_Click", ex)
        Finally
            ' Runs on success and on failure, so no connection stays open after the test.
            CloseConnections()
            If Ok Then
                PictureBox1.BackColor = Color.LimeGreen
            Else
                PictureBox1.BackColor = Color.Red
                System.Media.SystemSounds.Hand.Play()
            End If
            Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads the columns of the external table (name and .NET type, which clsDB reads as
    ''' EXT_TYPE: "date", "string", "bool" or a number) into the external definition, and lines the
    ''' matching table up with it; mappings of columns that stay are kept.
    ''' </summary>
    Private Sub cmdTable_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTable_Name.Click
        Try
            ' Without a table name nothing is queried; the box is marked instead.
            If Not CheckTextBox(txtTable, TabPage6) Then Exit Sub
            Application.UseWaitCursor = True
            Dim ConStr As String = txtConnection.Text.Trim
            ' The name goes in brackets with every "]" doubled: the table a]b becomes [a]]b].
            ' WHERE 1 = 0 returns no rows, only the columns with their types.
            SQL_String = "SELECT * FROM [" & txtTable.Text.Trim.Replace("]", "]]") & "] WHERE 1 = 0"
            CloseConnections()
            Using dt As New DataTable
                dt.Locale = CI
                Select Case Connection_Type
                    Case ConnectionType.SQLServer
                        sqlconnection = New SqlClient.SqlConnection(ConStr)
                        sqlcommand = New SqlClient.SqlCommand(SQL_String, sqlconnection)
                        Using da As New SqlClient.SqlDataAdapter(sqlcommand)
                            ' Fill opens the closed connection itself and closes it again
                            ' afterwards.
                            da.Fill(dt)
                        End Using
                    Case ConnectionType.MSAccess
                        If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException("OLE DB")
                        oleconnection = New OleDb.OleDbConnection(ConStr)
                        olecommand = New OleDb.OleDbCommand(SQL_String, oleconnection)
                        Using da As New OleDb.OleDbDataAdapter(olecommand)
                            da.Fill(dt)
                        End Using
                    Case ConnectionType.Oracle
                        oracleconnection = New OracleClient.OracleConnection(ConStr)
                        oraclecommand = New OracleClient.OracleCommand(SQL_String, oracleconnection)
                        Using da As New OracleClient.OracleDataAdapter(oraclecommand)
                            da.Fill(dt)
                        End Using
                    Case ConnectionType.ODBC
                        odbcconnection = New Odbc.OdbcConnection(ConStr)
                        odbccommand = New Odbc.OdbcCommand(SQL_String, odbcconnection)
                        Using da As New Odbc.OdbcDataAdapter(odbccommand)
                            da.Fill(dt)
                        End Using
                End Select
                ' Only a query that worked replaces the definitions; on an exception both tables
                ' stay as they were.
                SetExternalDefinition(dt)
            End Using
            PictureBox1.BackColor = Color.LimeGreen
            ' Set only on success.
            HasChanged = True
        Catch ex As Exception
            PictureBox1.BackColor = Color.Red
            System.Media.SystemSounds.Hand.Play()
            ' The failing statement is logged with the error.
            WriteError("Sub cmdTable_Name_Click, SQL_String = " & SQL_String, ex)
        Finally
            CloseConnections()
            Application.UseWaitCursor = False
        End Try
    End Sub

    Private Sub SetExternalDefinition(ByVal dt As DataTable)
        ' Old mappings are keyed by external name, ignoring case: an old "RESULT" matches a new
        ' column "Result".
        Dim Alt As New Generic.Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
        Dim DR As DataRow
        ' Commits an open grid edit first, so it is among the mappings that are kept.
        GridDB3.EndEdit()
        Me.BindingContext(dtDB3).EndCurrentEdit()
        For Each DR In dtDB3.Rows
            Dim Name As String = DR("EXT_NAME").ToString
            ' With duplicate names the first row wins.
            If Not Alt.ContainsKey(Name) Then Alt.Add(Name, DR)
        Next
        ' Clone copies only the columns, not the rows.
        Dim Neu As DataTable = dtDB3.Clone
        dtDB2.Rows.Clear()
        For Each Col As DataColumn In dt.Columns
            ' Type names as .NET gives them, for example "Int32", "String" or "DateTime",
            ' depending on how the provider maps the column.
            dtDB2.Rows.Add(Col.ColumnName, Col.DataType.Name)
            DR = Neu.NewRow
            DR("EXT_NAME") = Col.ColumnName
            DR("EXT_TYPE") = Col.DataType.Name
            ' A mapping is kept only when the column still exists and its INT_INDEX is set. A
            ' column that is new or renamed gets -1, and columns missing from the table drop out.
            If Alt.ContainsKey(Col.ColumnName) AndAlso Not IsDBNull(Alt(Col.ColumnName)("INT_INDEX")) Then
                DR("INT_NAME") = Alt(Col.ColumnName)("INT_NAME")
                DR("INT_INDEX") = Alt(Col.ColumnName)("INT_INDEX")
            Else
                DR("INT_NAME") = String.Empty
                DR("INT_INDEX") = -1
            End If
            Neu.Rows.Add(DR)
        Next
        ' The same dtDB3 object is emptied and refilled rather than replaced, so GridDB3 and dsDB
        ' keep referring to it.
        dtDB3.Rows.Clear()
        For Each DR In Neu.Rows
            dtDB3.ImportRow(DR)
        Next
        Neu.Dispose()
    End Sub

    ''' <summary>
    ''' "nichts eintragen": the selected external columns get no internal value (INT_INDEX -1,
    ''' which clsDB leaves out of the INSERT).
    ''' </summary>
    Private Sub toolLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolLöschen.Click
        Try
            Dim Rows As New Generic.List(Of Integer)
            ' Several selected cells in one row count once.
            For Each Cell As DataGridViewCell In GridDB3.SelectedCells
                If Not Rows.Contains(Cell.RowIndex) Then Rows.Add(Cell.RowIndex)
            Next
            ' Without a selection, the row of the current cell is used.
            If Rows.Count = 0 AndAlso GridDB3.CurrentCell IsNot Nothing Then Rows.Add(GridDB3.CurrentCell.RowIndex)
            For Each i As Integer In Rows
                ' Written through the grid cells, so the bound rows of dtDB3 change.
                GridDB3.Rows(i).Cells("INT_NAME").Value = String.Empty
                GridDB3.Rows(i).Cells("INT_INDEX").Value = -1
            Next
            If Rows.Count > 0 Then HasChanged = True
        Catch ex As Exception
            WriteError("Sub toolLöschen_Click", ex)
        End Try
    End Sub

    Private Sub cmdServer_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServer_Name.Click
        ' The first key already in the string is replaced; if none is there, "Server" is added for
        ' SQL Server and ODBC, and "Data Source" for the others.
        If Connection_Type = ConnectionType.SQLServer Or Connection_Type = ConnectionType.ODBC Then
            SetConnectionValue(New String() {"Server", "Data Source", "Address", "Addr"}, txtServerName.Text.Trim)
        Else
            SetConnectionValue(New String() {"Data Source"}, txtServerName.Text.Trim)
        End If
    End Sub

    Private Sub cmdDB_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDB_Name.Click
        ' For Oracle the database button writes "Data Source" just as the server button does, so
        ' the later click wins.
        If Connection_Type = ConnectionType.MSAccess Or Connection_Type = ConnectionType.Oracle Then
            SetConnectionValue(New String() {"Data Source"}, txtDatabase.Text.Trim)
        ElseIf Connection_Type = ConnectionType.ODBC Then
            ' For ODBC the database goes into Database, DBQ or DSN, whichever the string already
            ' has, else into Database.
            SetConnectionValue(New String() {"Database", "DBQ", "DSN"}, txtDatabase.Text.Trim)
        Else
            SetConnectionValue(New String() {"Database", "Initial Catalog"}, txtDatabase.Text.Trim)
        End If
    End Sub

    Private Sub cmdUser_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUser_Name.Click
        If Connection_Type = ConnectionType.ODBC Then
            ' Same keys for every provider, only the one added when none is present differs: Uid
            ' for ODBC, User Id for the others.
            SetConnectionValue(New String() {"Uid", "User", "User Id"}, txtUser.Text.Trim)
        Else
            SetConnectionValue(New String() {"User Id", "Uid", "User"}, txtUser.Text.Trim)
        End If
    End Sub

    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        If Connection_Type = ConnectionType.ODBC Then
            ' The password is passed untrimmed, as SaveDBSettings stores it.
            SetConnectionValue(New String() {"Pwd", "Password"}, txtPassword.Text)
        Else
            SetConnectionValue(New String() {"Password", "Pwd"}, txtPassword.Text)
        End If
    End Sub

    ''' <summary>
    ''' A database file (e.g. MS Access) chosen here becomes the database of the connection.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        Try
            Using Dialog As New OpenFileDialog
                Dialog.Title = Label21.Text
                ' Each filter is a description and pattern pair; the second pair shows all files.
                Dialog.Filter = "Database (*.accdb;*.mdb;*.db;*.sqlite)|*.accdb;*.mdb;*.db;*.sqlite|*.*|*.*"
                Dialog.CheckFileExists = True
                ' The dialog starts in the folder of the current file if it exists, otherwise in
                ' the data folder.
                If txtDatabase.Text.Trim.Length > 0 AndAlso System.IO.File.Exists(txtDatabase.Text.Trim) Then
                    Dialog.InitialDirectory = System.IO.Path.GetDirectoryName(txtDatabase.Text.Trim)
                Else
                    Dialog.InitialDirectory = frmUVIS.Data_Path
                End If
                ' Cancel leaves both the box and the connection string unchanged.
                If Dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                txtDatabase.Text = Dialog.FileName
            End Using
            ' Puts the chosen file into the connection string under the provider's database key.
            cmdDB_Name_Click(cmdDB_Name, EventArgs.Empty)
        Catch ex As Exception
            WriteError("Sub cmdOpen_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts Value into the connection string under the first of Keys it already has, else under
    ''' Keys(0).
    ''' </summary>
    Private Sub SetConnectionValue(ByVal Keys() As String, ByVal Value As String)
        Try
            ' True selects ODBC parsing rules, under which values in braces such as {SQL Server}
            ' are read as they are written.
            Dim Builder As New System.Data.Common.DbConnectionStringBuilder(Connection_Type = ConnectionType.ODBC)
            ' A malformed connection string throws here; the error is logged and the box stays
            ' unchanged.
            Builder.ConnectionString = txtConnection.Text.Trim
            Dim Key As String = Keys(0)
            For Each k As String In Keys
                ' Keys are compared ignoring case, so "server" in the text matches "Server".
                If Builder.ContainsKey(k) Then
                    Key = k
                    Exit For
                End If
            Next
            ' The indexer replaces an existing value or adds the key.
            Builder(Key) = Value
            ' The builder writes the whole string anew, so its spacing and quoting can differ from
            ' what was typed.
            txtConnection.Text = Builder.ConnectionString
        Catch ex As Exception
            WriteError("Sub SetConnectionValue, Key = " & Keys(0), ex)
        End Try
    End Sub

    Private Sub rbtSQLServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtSQLServer.CheckedChanged
        ' The button being unchecked raises CheckedChanged too and is ignored, so each switch of
        ' provider acts once.
        If rbtSQLServer.Checked Then SetConnectionType(ConnectionType.SQLServer, SQLServerTitle)
    End Sub

    Private Sub rbtOLE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtOLE.CheckedChanged
        If rbtOLE.Checked Then SetConnectionType(ConnectionType.MSAccess, OLETitle)
    End Sub

    Private Sub rbtOracle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtOracle.CheckedChanged
        If rbtOracle.Checked Then SetConnectionType(ConnectionType.Oracle, OracleTitle)
    End Sub

    Private Sub rbtODBC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtODBC.CheckedChanged
        If rbtODBC.Checked Then SetConnectionType(ConnectionType.ODBC, ODBCTitle)
    End Sub

    Private Sub SetConnectionType(ByVal Typ As ConnectionType, ByVal Titles() As String)
        Try
            Connection_Type = Typ
            ' The template list is replaced and its selection is lost; the connection string
            ' itself is kept.
            lstConnection.Items.Clear()
            If Titles IsNot Nothing Then lstConnection.Items.AddRange(Titles)
            ' A test result no longer applies to the new provider.
            PictureBox1.BackColor = Color.Transparent
            If Not IsSystem Then HasChanged = True
        Catch ex As Exception
            WriteError("Sub SetConnectionType, Typ = " & Typ.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A template chosen from the list replaces the connection string.
    ''' </summary>
    Private Sub lstConnection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstConnection.SelectedIndexChanged
        Try
            Dim i As Integer = lstConnection.SelectedIndex
            ' After Clear the index is -1, which selects nothing.
            If i < 0 Then Exit Sub
            Dim Strings() As String = Nothing
            Select Case Connection_Type
                Case ConnectionType.SQLServer
                    Strings = SQLServerStrings
                Case ConnectionType.MSAccess
                    Strings = OLEStrings
                Case ConnectionType.Oracle
                    Strings = OracleStrings
                Case ConnectionType.ODBC
                    Strings = ODBCString
            End Select
            ' Strings(i) belongs to title i of the list; an index beyond the templates changes
            ' nothing.
            If Strings IsNot Nothing AndAlso i <= Strings.GetUpperBound(0) Then txtConnection.Text = Strings(i)
        Catch ex As Exception
            WriteError("Sub lstConnection_SelectedIndexChanged", ex)
        End Try
    End Sub

#End Region

#Region " Auswahl "

    ''' <summary>
    ''' The export types exclude each other: checking one clears the others (SaveSettings takes
    ''' the last checked one).
    ''' </summary>
    Private Sub chkUse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseNothing.CheckedChanged, _
        chkUseFile.CheckedChanged, chkUseCOM.CheckedChanged, chkUseTCPIP.CheckedChanged, chkUseDataBase.CheckedChanged, chkUseAcron.CheckedChanged
        Try
            Dim Box As CheckBox = CType(sender, CheckBox)
            ' Only a box that becomes checked clears the others. Each box cleared this way raises
            ' this handler again with Checked False, which only sets HasChanged. Unchecking a box
            ' by hand can leave none checked.
            If Box.Checked Then
                For Each chk As CheckBox In New CheckBox() {chkUseNothing, chkUseFile, chkUseCOM, chkUseTCPIP, chkUseDataBase, chkUseAcron}
                    If chk IsNot Box Then chk.Checked = False
                Next
            End If
            If Not IsSystem Then HasChanged = True
        Catch ex As Exception
            WriteError("Sub chkUse_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkAltNames_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAltNames.CheckedChanged
        ' The button is usable only while the option is on.
        cmdAltNames.Enabled = chkAltNames.Checked
        If Not IsSystem Then HasChanged = True
    End Sub

    Private Sub chkAltPlace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAltPlace.CheckedChanged
        cmdAltPlaces.Enabled = chkAltPlace.Checked
        If Not IsSystem Then HasChanged = True
    End Sub

    ''' <summary>
    ''' The timer interval applies only to rows sent one by one, the header row only to rows sent
    ''' together (clsSendToLIMS.SendAllRecords).
    ''' </summary>
    Private Sub chkSingleData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSingleData.CheckedChanged
        ' The timer interval applies only to single rows and the header only to rows sent
        ' together, so exactly one of the two is enabled at a time.
        txtTimerInterval.Enabled = chkSingleData.Checked
        lblTimerInterval.Enabled = chkSingleData.Checked
        chkIncludeHeader.Enabled = Not chkSingleData.Checked
        If Not IsSystem Then HasChanged = True
    End Sub

    ''' <summary>
    ''' The estimate boxes on the ACRON page mirror those on the record page; SaveSettings reads
    ''' the first pair.
    ''' </summary>
    Private Sub chkKleineSchätzwerte_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKleineSchätzwerte.CheckedChanged
        ' Setting Checked to the value it already has raises no event, so the pair of handlers
        ' stops after one round.
        chkKleineSchätzwerte2.Checked = chkKleineSchätzwerte.Checked
        If Not IsSystem Then HasChanged = True
    End Sub

    Private Sub chkKleineSchätzwerte2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKleineSchätzwerte2.CheckedChanged
        ' No HasChanged here: the first box changes as a result, and its own handler sets the
        ' flag.
        chkKleineSchätzwerte.Checked = chkKleineSchätzwerte2.Checked
    End Sub

    Private Sub chkGrosseSchätzwerte_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGrosseSchätzwerte.CheckedChanged
        chkGrosseSchätzwerte2.Checked = chkGrosseSchätzwerte.Checked
        If Not IsSystem Then HasChanged = True
    End Sub

    Private Sub chkGrosseSchätzwerte2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGrosseSchätzwerte2.CheckedChanged
        chkGrosseSchätzwerte.Checked = chkGrosseSchätzwerte2.Checked
    End Sub

    ''' <summary>
    ''' An ACRON variable prefixed with the sample type needs the type in every row, so it
    ''' switches on the check for the sample type (frmOnline CheckAcronDataset); without that
    ''' check the prefix goes off.
    ''' </summary>
    Private Sub chkACRON_Type_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkACRON_Type.CheckedChanged
        ' During loading the two boxes keep their stored values, without one forcing the other.
        If IsSystem Then Exit Sub
        If chkACRON_Type.Checked Then chkProbeTyp.Checked = True
        HasChanged = True
    End Sub

    Private Sub chkProbeTyp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProbeTyp.CheckedChanged
        If IsSystem Then Exit Sub
        ' Unchecking the sample type check also turns off the prefix that needs it.
        If Not chkProbeTyp.Checked Then chkACRON_Type.Checked = False
        HasChanged = True
    End Sub

    ''' <summary>
    ''' The count of additional fields builds that many blank rows, numbered after the standard
    ''' fields.
    ''' </summary>
    Private Sub lstAnzahl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAnzahl.SelectedIndexChanged
        Try
            If IsSystem Then Exit Sub
            ' The list index is the field count, so index 3 builds three rows and index 0 removes
            ' them all.
            If lstAnzahl.SelectedIndex > 0 Then
                SetGridLims2(lstAnzahl.SelectedIndex)
            Else
                ClearGridLims2()
            End If
            HasChanged = True
        Catch ex As Exception
            WriteError("Sub lstAnzahl_SelectedIndexChanged", ex)
        End Try
    End Sub

#End Region

#Region " Textfelder "

    Private Sub txtDateipfad_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateipfad.TextChanged
        TextHasChanged(txtDateipfad)
    End Sub

    Private Sub txtDateiname_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateiname.TextChanged
        TextHasChanged(txtDateiname)
    End Sub

    Private Sub txtDateiPfad2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateiPfad2.TextChanged
        TextHasChanged(txtDateiPfad2)
    End Sub

    Private Sub txtTimerInterval_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTimerInterval.TextChanged
        TextHasChanged(txtTimerInterval)
    End Sub

    Private Sub txtConnection_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConnection.TextChanged
        TextHasChanged(txtConnection)
        ' An edited connection string makes the last test result stale, so the picture goes back
        ' to no colour.
        PictureBox1.BackColor = Color.Transparent
    End Sub

    Private Sub txtDatabase_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabase.TextChanged
        TextHasChanged(txtDatabase)
    End Sub

    Private Sub txtTable_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTable.TextChanged
        TextHasChanged(txtTable)
    End Sub

    ''' <summary>
    ''' A box that cmdOK marked as missing loses its mark once it has text again.
    ''' </summary>
    Private Sub TextHasChanged(ByVal Box As TextBox)
        ' Edits made by Load do not count as user edits.
        If IsSystem Then Exit Sub
        If Box.Text.Length > 0 Then MyParent.SetControlWindow(Box)
        HasChanged = True
    End Sub

#End Region

End Class
