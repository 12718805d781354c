' Manages a two-sided list of measurement methods: the left grid shows methods from a local
' dataset (a customer file or the parent's database manager), and the right grid shows methods
' read from the connected photometer. A caller must assign SetMyParent before the form loads,
' because that setter sets the method-file path, creates the hint window, localizes texts, applies
' user rights and binds the left grid, and Load then reads MyParent. The write-only Save
' properties take an edited or new method from outside and send it either to the XML database or
' to the photometer. ExportCustomerData briefly swaps ds1 for an empty clone to write all
' photometer methods to an encrypted file. CleanUP releases the data objects and resets all state,
' clearing MyParent last because earlier steps still write through it.
Partial Friend Class frmMethodCenter
	Inherits System.Windows.Forms.Form

	Private CI As System.Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture ' culture used for filtering and sorting
	Private UpdateRowIndex As Integer = -99 ' index for updating the table in the database
	''' <summary>
	''' dt1 always follows ds1.Tables(0); whenever ds1 is replaced (OpenDataFile,
	''' ExportCustomerData), dt1 is reassigned on the same line or right after.
	''' </summary>
	Private ds1 As DataSet = Nothing, dt1 As DataTable = Nothing, ds2 As DataSet = Nothing, dt2 As DataTable = Nothing, dr2 As DataRow = Nothing ' for Datagrid1
	''' <summary>
	''' Set by the four Save properties below and cleared to Nothing by CleanUP.
	''' </summary>
	Private LeftMethod As New frmUVIS.MethodParameter, RightMethod As New frmUVIS.MethodParameter ' Methode links, Methode rechts
	''' <summary>
	''' Built in SetMyParent from the parent's method folder plus special_methods.xml, then passed
	''' to EncryptIni once the left grid is bound.
	''' </summary>
	Private Methodenpfad As String = String.Empty
	Private AntwortSenden As String = String.Empty
	Private Protokoll As String = String.Empty ' path and filename for protocoll
	Private ErfolgreichGespeichert As Boolean = False
	Private SchonGemessen As Integer = 0, Anzahl As Integer = 0
	Private Interval As Double = 0 ' Zeitabstand zwischen den Einzelmessungen in ms
	Private Sekunden As Integer = 0 ' abzuwartende Zeit zwischen Start und erster Messung in ms
	Private NullPunkt As Integer = 0 ' abzuwartende Zeit zwischen Start und Anzeige in ms
	Private ZeitPunkt As Integer = 0 ' Bezug auf die exakte Zeit 0 ms, und Berechnung der Ausgabezeit
	Private AnzeigeZeit As Integer = 0 ' Zeit in Sekunden bis zur Ausgabe des Meßwertes
	Private IsScanKineticRunning As Boolean = False
	Private IstVonScanMenu As Boolean = False
	Private LastIndex As Integer, LastMethodIndex As Integer = 0

	''' <summary>
	''' Only CleanUP changes AntwortSenden here, resetting it to Nothing, so callers must read it
	''' before clean-up.
	''' </summary>
	Friend ReadOnly Property Get_Save_Answer() As String
		Get
			Return AntwortSenden
		End Get
	End Property

	''' <summary>
	''' Reports ErfolgreichGespeichert, which CleanUP puts back to False.
	''' </summary>
	Friend ReadOnly Property Success() As Boolean
		Get
			Return ErfolgreichGespeichert
		End Get
	End Property

	''' <summary>
	''' Differs from New_Save_Left only in the flag passed to WriteIntoXMLDataBase (True here, False
	''' there); both call SaveDatabase after the write.
	''' </summary>
	Friend WriteOnly Property Edit_Save_Left() As frmUVIS.MethodParameter
		Set(ByVal Value As frmUVIS.MethodParameter)
			LeftMethod = Value
			WriteIntoXMLDataBase(Value, True)
			SaveDatabase()
		End Set
	End Property

	''' <summary>
	''' Passes False to SaveInPhotometer and, unlike New_Save_Right, does not add a row to the
	''' right-hand table.
	''' </summary>
	Friend WriteOnly Property Edit_Save_Right() As frmUVIS.MethodParameter
		Set(ByVal Value As frmUVIS.MethodParameter)
			RightMethod = Value
			SaveInPhotometer(Value, False)
		End Set
	End Property

	Friend WriteOnly Property New_Save_Left() As frmUVIS.MethodParameter
		Set(ByVal Value As frmUVIS.MethodParameter)
			LeftMethod = Value
			WriteIntoXMLDataBase(Value, False)
			SaveDatabase()
		End Set
	End Property

	''' <summary>
	''' Passes True to SaveInPhotometer, then WriteToRightTable adds the new method to the
	''' right-hand list.
	''' </summary>
	Friend WriteOnly Property New_Save_Right() As frmUVIS.MethodParameter
		Set(ByVal Value As frmUVIS.MethodParameter)
			RightMethod = Value
			SaveInPhotometer(Value, True)
			WriteToRightTable(Value)
		End Set
	End Property

	''' <summary>
	''' If Dispose(True) throws, the exception is discarded and GC.SuppressFinalize is skipped, so
	''' callers get no sign of failure.
	''' </summary>
	Public Overloads Sub Dispose()
		Try
			Dispose(True)
			' This object will be cleaned up by the Dispose method.
			' Therefore, you should call GC.SupressFinalize to
			' take this object off the finalization queue
			' and prevent finalization code for this object
			' from executing a second time.
			GC.SuppressFinalize(Me)
		Catch ex As Exception
		End Try
	End Sub 'Dispose

	''' <summary>
	''' Resets the parent's status label, disposes the hint window, datasets, tables and view, and
	''' returns every field to its starting value.
	''' </summary>
	Private Sub CleanUP()
		Try
			MyParent.ToolStripStatusLabel4.Text = "0 Byte"
			If Not Hinweisfenster Is Nothing Then
				If Hinweisfenster.IsDisposed = False Then
					Hinweisfenster.Dispose()
				End If
				Hinweisfenster = Nothing
			End If

			If Not dt1 Is Nothing Then
				dt1.Dispose()
				dt1 = Nothing
			End If

			If Not ds1 Is Nothing Then
				ds1.Dispose()
				ds1 = Nothing
			End If

			If Not dt2 Is Nothing Then
				dt2.Dispose()
				dt2 = Nothing
			End If

			If Not ds2 Is Nothing Then
				ds2.Dispose()
				ds2 = Nothing
			End If

			dr2 = Nothing

			If Not dv1 Is Nothing Then
				dv1.Dispose()
				dv1 = Nothing
			End If

			LeftMethod = Nothing
			RightMethod = Nothing

			' OpenDataFile takes the customer-file path only when this value is 1, so -99 makes
			' the next load use the database manager.
			MyParent._Is_Customer_Mode = -99

			Methodenpfad = String.Empty
			AntwortSenden = String.Empty
			Protokoll = String.Empty
			Methodenpfad = Nothing
			AntwortSenden = Nothing
			Protokoll = Nothing

			UpdateRowIndex = 0

			ErfolgreichGespeichert = False

			SchonGemessen = 0
			Anzahl = 0
			Interval = 0
			Sekunden = 0
			NullPunkt = 0
			ZeitPunkt = 0
			AnzeigeZeit = 0
			IsScanKineticRunning = False
			IstVonScanMenu = False
			LastMethodIndex = 0

			' Cleared last because earlier steps write to MyParent; afterwards WriteError can no
			' longer report, and its own Catch swallows the resulting failure.
			MyParent = Nothing
			CI = Nothing
		Catch ex As Exception
			WriteError("Sub CleanUP", ex)
		End Try
	End Sub

	''' <summary>
	''' Builds "Form &lt;Name&gt;, &lt;Caller&gt;", a newline and the full exception text, and
	''' passes it to the parent's logger; if MyParent is Nothing (before SetMyParent or after
	''' CleanUP), the error is silently lost.
	''' </summary>
	Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
		Try
			Dim Fehler As String = "Form " & Name & ", " & Caller & ControlChars.NewLine & e.ToString
			MyParent.WriteErrorM(Fehler, e)
		Catch ex As Exception : End Try
	End Sub

	''' <summary>
	''' Looks up each text by section and key in the parent's language object. Because it writes the
	''' hint window's labels, Hinweisfenster must already exist, which SetMyParent ensures. One Try
	''' covers all steps, so a failed lookup leaves the later texts unchanged.
	''' </summary>
	Friend Sub Set_Text()
		Try
			Text = "Lumetra UV/VIS - " & MyParent._lang.GetLangVal("frmMethodCenter", "Me.Text")
			GroupBox1.Text = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox1")
			GroupBox2.Text = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2")

			Hinweisfenster.lblB1.Text = MyParent._lang.GetLangVal("frmMethodCenter", "Column2") & ": "
			Hinweisfenster.lblB2.Text = MyParent._lang.GetLangVal("Photometer", "Einheit") & " : "
			Hinweisfenster.lblB3.Text = MyParent._lang.GetLangVal("frmMethodCenter", "lblB3")
			Hinweisfenster.lblB4.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblScanKinInt") & " : "
			Hinweisfenster.Label1.Text = "Index"

			cm2CopyAndDelete.Text = MyParent._lang.GetLangVal("frmMethodcenter", "ContextInDatenbankPlusLoeschen")
			cm2CopyToClipBoard.Text = MyParent._lang.GetLangVal("frmUVIS", "MenuCopyClipboard")
			cm2CopyToDatabase.Text = MyParent._lang.GetLangVal("frmMethodcenter", "ContextInDatenbank")
			cm2Delete.Text = MyParent._lang.GetLangVal("frmMultiWL", "chkLoeschen")
			cm2Edit.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-2")
			cm2New.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-1")
			cm2Print.Text = MyParent._lang.GetLangVal("frmMethodCenter", "ContextPrint")
			cmCopyDatabaseTo.Text = MyParent._lang.GetLangVal("frmMethodCenter", "ContextCopyDatabase")
			cmCopyDatabaseToAndDecrypt.Text = MyParent._lang.GetLangVal("frmMethodCenter", "ContextCopyEncryptedDatabase")
			cmCopyToClipBoard.Text = MyParent._lang.GetLangVal("frmUVIS", "MenuCopyClipboard")
			cmCopyToPhotometer.Text = MyParent._lang.GetLangVal("frmMethodCenter", "ContextCopyToPhotometer")
			cmEdit.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-4")
			cmLoeschen.Text = MyParent._lang.GetLangVal("frmMultiWL", "chkLoeschen")
			cmNew.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-3")
			cmPrint.Text = MyParent._lang.GetLangVal("frmMethodCenter", "ContextPrint")
			cmRestoreDeleted.Text = MyParent._lang.GetLangVal("frmMethodCenter", "cmRestoreDeleted")
			cmRecover.Text = MyParent._lang.GetLangVal("frmMethodCenter", "RecoverDatabase")

			ToolTip1.SetToolTip(cmdMethodeSpeichern, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipSave"))
			ToolTip1.SetToolTip(cmdMethodeLöschen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDelete"))
			ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
			ToolTip1.SetToolTip(cmdAusführen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipGo"))
			ToolTip1.SetToolTip(cmdDatenBankLöschen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDeleteDB"))
			ToolTip1.SetToolTip(cmdDeleteDatabaseRow, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDeleteDBRow"))

			ToolTip1.SetToolTip(cmdEdit_1, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipEdit1"))
			ToolTip1.SetToolTip(cmdNew_1, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipNew1"))
			ToolTip1.SetToolTip(cmdEdit_2, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipEdit2"))
			ToolTip1.SetToolTip(cmdNew_2, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipNew2"))
			ToolTip1.SetToolTip(cmdPhotometerLöschen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDeletePhotometer"))
			ToolTip1.SetToolTip(cmdCopyToDatabase, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipCopyToDatabase"))
			ToolTip1.SetToolTip(cmdDeletePhotometerRow, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipDeleteComplete"))
			ToolTip1.SetToolTip(cmdAlle2, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipAlle2"))
			ToolTip1.SetToolTip(cmdAlle1, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipAlle1"))
			' The print tooltips join two lookups, the print text followed by the preview text.
			ToolTip1.SetToolTip(cmdPrintLeft, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipPrint") & MyParent._lang.GetLangVal("General", "Preview"))
			ToolTip1.SetToolTip(cmdCopyLeft, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipCopy"))
			ToolTip1.SetToolTip(cmdPrintRight, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipPrint") & MyParent._lang.GetLangVal("General", "Preview"))
			ToolTip1.SetToolTip(cmdCopyRight, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipCopy"))
			ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipAbbrechen"))
			ToolTip1.SetToolTip(cmdReload, MyParent._lang.GetLangVal("frmMethodCenter", "ToolTipOpenPhotometer"))
		Catch ex As Exception
			WriteError("Sub Set_Text", ex)
		End Try
	End Sub

	''' <summary>
	''' IsFromScanMenue is kept in IstVonScanMenu, which OpenDataFile uses to narrow the left list;
	''' the tooltip delays are in milliseconds.
	''' </summary>
	Friend Sub New(ByVal IsFromScanMenue As Boolean)
		Try
			' This call is required by the Windows Form Designer.
			InitializeComponent()

			IstVonScanMenu = IsFromScanMenue
			ToolTip1.InitialDelay = 500
			ToolTip1.ReshowDelay = 100
			ToolTip1.AutoPopDelay = 5000
		Catch ex As Exception
			WriteError("Sub New, IsFromScanMenue = " & IsFromScanMenue.ToString, ex)
		End Try
	End Sub

	''' <summary>
	''' The setter's order matters: the path needs MyParent, the hint window must exist before
	''' Set_Text writes its labels, and OpenDataFile binds the left grid last.
	''' </summary>
	Friend Property SetMyParent() As frmUVIS
		Get
			Return MyParent
		End Get
		Set(ByVal Value As frmUVIS)
			MyParent = Value
			Methodenpfad = MyParent.Get_Method_Folder & "\special_methods.xml"
			Hinweisfenster = New frmViewHinweis
			Hinweisfenster.SetMyParent = MyParent
			Set_Text()
			CheckRights()
			OpenDataFile()
		End Set
	End Property

	''' <summary>
	''' Fixes the window at 950 x 585 (597 high when Runs_On_Vista is False); MinimumSize and
	''' MaximumSize are set to this size at the end, so the user cannot resize it.
	''' </summary>
	Private Sub frmMethodCenter_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Width = 950
		Height = 585
		If MyParent.Runs_On_Vista = False Then Height += 12

		Try
			' With a photometer connected, the right table is filled and the photometer menu items
			' are enabled; otherwise they are disabled and cmdReload is shown so the user can
			' connect.
			If Not MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
				FillPhotometerTable()
				EnableContextMenu()
				cmdReload.Enabled = False
				cmdReload.Visible = False
			Else
				DisableContextMenu()
				cmdReload.Enabled = True
				cmdReload.Visible = True
			End If

			DataGrid1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
			DataGrid1.AllowUserToAddRows = False
			DataGrid1.ClearSelection()

			DataGrid2.SelectionMode = DataGridViewSelectionMode.FullRowSelect
			DataGrid2.AllowUserToAddRows = False
			DataGrid2.ClearSelection()

			If Not dt2 Is Nothing AndAlso dt2.Rows.Count = 0 Then
				dt2.Rows.Clear()
				DataGrid2.Refresh()
			End If

			cmdAbbrechen.Visible = False
			cmdAusführen.Enabled = False

			' In IsSave mode all eight items need an authenticated administrator. Otherwise four
			' of them (copy database, recover, delete database row, delete photometer row) are
			' always enabled, and only the other four need an administrator. If SetMyParent ran
			' first, these values replace the ones CheckRights gave the same items.
			If MyParent._Software.IsSave Then
				If MyParent._MN_User.Is_Administrator And MyParent._MN_User.Is_Authenticated Then
					cmCopyDatabaseTo.Enabled = True
					cmRecover.Enabled = True
					cmRestoreDeleted.Enabled = True
					cmCopyDatabaseToAndDecrypt.Enabled = True
					cmdDatenBankLöschen.Enabled = True
					cmdDeleteDatabaseRow.Enabled = True
					cmdDeletePhotometerRow.Enabled = True
					cmdPhotometerLöschen.Enabled = True
				Else
					cmCopyDatabaseTo.Enabled = False
					cmRecover.Enabled = False
					cmRestoreDeleted.Enabled = False
					cmCopyDatabaseToAndDecrypt.Enabled = False
					cmdDatenBankLöschen.Enabled = False
					cmdDeleteDatabaseRow.Enabled = False
					cmdDeletePhotometerRow.Enabled = False
					cmdPhotometerLöschen.Enabled = False
				End If
			Else
				cmCopyDatabaseTo.Enabled = True
				cmRecover.Enabled = True
				cmdDeleteDatabaseRow.Enabled = True
				cmdDeletePhotometerRow.Enabled = True
				If MyParent._MN_User.Is_Administrator And MyParent._MN_User.Is_Authenticated Then
					cmRestoreDeleted.Enabled = True
					cmCopyDatabaseToAndDecrypt.Enabled = True
					cmdDatenBankLöschen.Enabled = True
					cmdPhotometerLöschen.Enabled = True
				Else
					cmRestoreDeleted.Enabled = False
					cmCopyDatabaseToAndDecrypt.Enabled = False
					cmdDatenBankLöschen.Enabled = False
					cmdPhotometerLöschen.Enabled = False
				End If
			End If

			' The first row's background is set to white only when a grid has more than one row.
			If DataGrid1.Rows.Count > 1 Then
				DataGrid1.Rows(0).DefaultCellStyle.BackColor = Color.White
			End If
			If DataGrid2.Rows.Count > 1 Then
				DataGrid2.Rows(0).DefaultCellStyle.BackColor = Color.White
			End If

			' Clears the parent's abort flag and edit-mode flag each time the form loads.
			MyParent._Software.Abbrechen = False

			lblToolTip.Text = String.Empty

			CheckDataGrids()

			MyParent._Software.IsInEditMode = False
			MinimumSize = Size
			MaximumSize = Size
		Catch ex As Exception
			WriteError("Sub Form_Load", ex)
		End Try
	End Sub

	''' <summary>
	''' Hides every column, then shows only positions 1, 2, 9 and 10 of the bound table, so a change
	''' in the column order of the source table would show different data under these headers.
	''' </summary>
	Private Sub PrepareDataGrid1()
		Try
			Dim IC As Integer = 0 ' For index
			For IC = 0 To DataGrid1.Columns.Count - 1
				DataGrid1.Columns(IC).Visible = False
			Next

			DataGrid1.Columns(1).Visible = True
			DataGrid1.Columns(2).Visible = True
			DataGrid1.Columns(9).Visible = True
			DataGrid1.Columns(10).Visible = True

			DataGrid1.Columns(1).Width = 70
			DataGrid1.Columns(2).Width = 100
			DataGrid1.Columns(9).Width = 100
			DataGrid1.Columns(10).Width = 100

			DataGrid1.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

			DataGrid1.Columns(1).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column1")
			DataGrid1.Columns(2).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column2")
			DataGrid1.Columns(9).HeaderText = MyParent._lang.GetLangVal("Photometer", "Einheit")
			DataGrid1.Columns(10).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column4")

		Catch ex As Exception
			WriteError("Sub PrepareDataGrid1", ex)
		End Try
	End Sub

	''' <summary>
	''' Shows the first four columns of the right grid as a read-only, multi-select list with fixed
	''' column widths and order.
	''' </summary>
	Private Sub PrepareDatagrid2()
		Try
			DataGrid2.AllowUserToAddRows = False
			DataGrid2.AllowUserToDeleteRows = False
			DataGrid2.ReadOnly = True
			DataGrid2.MultiSelect = True
			DataGrid2.AllowUserToOrderColumns = False
			DataGrid2.AllowUserToResizeColumns = False

			DataGrid2.Columns(0).Width = 70
			DataGrid2.Columns(1).Width = 100
			DataGrid2.Columns(2).Width = 100
			DataGrid2.Columns(3).Width = 100

			DataGrid1.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

			DataGrid2.Columns(0).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column1")
			DataGrid2.Columns(1).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column2")
			DataGrid2.Columns(2).HeaderText = MyParent._lang.GetLangVal("Photometer", "Einheit")
			DataGrid2.Columns(3).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column4")
		Catch ex As Exception
			WriteError("Sub PrepareDataGrid2", ex)
		End Try
	End Sub

	''' <summary>
	''' Returns True at once, without refilling, when a connection already exists. Otherwise it
	''' connects and returns False if _Com1.Status is False; the right table is filled only if
	''' ConnectionType is no longer NONE, yet True is returned in either case.
	''' </summary>
	Private Function ConnectToPhotometer() As Boolean
		Try
			If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
				MyParent.Connect()
				If Not MyParent._Com1.Status Then
					Return False
				End If
				If Not MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
					FillPhotometerTable()
				End If
			End If
		Catch ex As Exception
			WriteError("Function ConnectToPhotometer", ex)
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' Both checks use a non-short-circuit And and must be True together; every listed item gets
	''' the same Enabled value.
	''' </summary>
	Private Sub CheckRights()
		Try
			If Not (MyParent._MN_User.Is_Authenticated And MyParent._MN_User.Is_Administrator) Then
				cmdMethodeLöschen.Enabled = False
				cmdDatenBankLöschen.Enabled = False
				cmdDeleteDatabaseRow.Enabled = False
				cmdEdit_1.Enabled = False
				cmdEdit_2.Enabled = False
				cmdPhotometerLöschen.Enabled = False
				cmdDeletePhotometerRow.Enabled = False
				cm2Edit.Enabled = False
				cmEdit.Enabled = False
				cm2Delete.Enabled = False
				cmLoeschen.Enabled = False
				cmCopyDatabaseToAndDecrypt.Enabled = False
				cmRestoreDeleted.Enabled = False
			Else
				cmdMethodeLöschen.Enabled = True
				cmdDatenBankLöschen.Enabled = True
				cmdDeleteDatabaseRow.Enabled = True
				cmdEdit_1.Enabled = True
				cmdEdit_2.Enabled = True
				cmdPhotometerLöschen.Enabled = True
				cmdDeletePhotometerRow.Enabled = True
				cmRestoreDeleted.Enabled = True
				cm2Edit.Enabled = True
				cmEdit.Enabled = True
				cm2Delete.Enabled = True
				cmLoeschen.Enabled = True
				cmCopyDatabaseToAndDecrypt.Enabled = True
			End If
		Catch ex As Exception
			WriteError("Sub CheckRights", ex)
		End Try
	End Sub

	''' <summary>
	''' Both the whole right menu and the left menu's copy-to-photometer item need a photometer, so
	''' they are switched as a pair.
	''' </summary>
	Friend Sub DisableContextMenu()
		ContextMenuStrip2.Enabled = False ' Rechte Kontext Menü
		cmCopyToPhotometer.Enabled = False ' Linkes Kontext Menü
	End Sub

	Friend Sub EnableContextMenu()
		ContextMenuStrip2.Enabled = True ' Rechte Kontext Menü
		cmCopyToPhotometer.Enabled = True ' Linkes Kontext Menü
	End Sub

	''' <summary>
	''' Customer mode (value 1) loads the method set from LoadCustomerDataset; any other value takes
	''' the parent's database manager. Table 0 is wrapped in dv1, which sorts and filters the rows
	''' before they reach the grid.
	''' </summary>
	Private Sub OpenDataFile()
		Try
			If MyParent._Is_Customer_Mode = 1 Then
				If ds1 Is Nothing Then
					ds1 = New DataSet
					ds1.Locale = CI
				End If

				ds1 = LoadCustomerDataset()
			Else
				ds1 = MyParent._Quariria_DB_Manager.Get_Special_Methods_Data_Set()
			End If

			dt1 = ds1.Tables(0)
			dv1 = New DataView(dt1)
			' Rows with the same number and name are listed newest first, because CREATED sorts
			' descending.
			dv1.Sort = "Method_NUMBER, Method_Name, CREATED DESC"

			If IstVonScanMenu Then
				' Both clauses must hold, so a deleted method of type 2 or 4 stays hidden.
				dv1.RowFilter = "([Method_TYPE] = 2 OR [Method_TYPE] = 4) AND [DELETED] = False" ' nur Kinetik - oder Multi - Or Spectra - Methoden werden angezeigt
			Else
				dv1.RowFilter = "[DELETED] = False"
			End If

			' PrepareDataGrid1 runs after this binding, since it reaches the grid's columns by
			' position.
			DataGrid1.DataSource = dv1
			MyParent.EncryptIni(Methodenpfad, True)

			DataGrid1.AllowUserToAddRows = False
			DataGrid1.AllowUserToDeleteRows = False
			DataGrid1.ReadOnly = True
			DataGrid1.MultiSelect = True
			DataGrid1.AllowUserToOrderColumns = False
			DataGrid1.AllowUserToResizeColumns = False

			Timer1.Enabled = False
			PrepareDataGrid1()
		Catch ex As Exception
			WriteError("Sub OpenDataFile", ex)
		End Try
	End Sub

	''' <summary>
	''' Does nothing when the right table is empty, and stops with a warning sound when the dialog
	''' returns OK with an empty path; Headertext is reused later as the success message.
	''' </summary>
	Private Sub ExportCustomerData()
		Try
			If dt2.Rows.Count < 1 Then Exit Sub
			Dim Headertext As String = "Kunden-Methoden exportieren", Filter As String = "XML (*.xml)|*.xml", DefaultExt As String = "xml", _
			Filename As String = MyParent.Kunden_Pfad, Ergebnis As frmUVIS.OpenPathResult
			Ergebnis = MyParent._Writer.GetSavePath(Headertext, Filter, DefaultExt, Filename, "", 1, False)
			If Ergebnis.Result = Windows.Forms.DialogResult.OK Then
				If Ergebnis.Path = String.Empty Then
					System.Media.SystemSounds.Hand.Play()
					Exit Sub
				Else
					Filename = Ergebnis.Path
				End If

				' The export is built in an empty copy of ds1, so it holds only the rows the copy
				' handler adds; the local database methods are taken back after the save.
				Dim Lokal As DataSet = ds1
				ds1 = ds1.Clone : dt1 = ds1.Tables(0)
				' The copy handler is invoked with every right-hand row selected, so the export
				' covers all methods read from the photometer. SelectAll fills SelectedRows only in
				' full-row mode, which Load sets only after this export.
				DataGrid2.SelectionMode = DataGridViewSelectionMode.FullRowSelect
				DataGrid2.SelectAll()
				' The copy handler is called directly, with placeholder sender and event
				' arguments, to fill the cloned ds1.
				cmdCopyToDatabase_Click(New Object, New EventArgs)

				MyParent._Writer.DS_Save_XML(Filename, ds1, System.Text.Encoding.GetEncoding("windows-1252")) ' save the current xml file
				' Restoring ds1 and dt1 makes later copies go to the local methods again; dv1 and
				' the left grid stay on the original table throughout.
				ds1 = Lokal : dt1 = ds1.Tables(0)

				' Encrypted, as the import (LoadCustomerMethods) decrypts it.
				Dim EncryptAsanswer As Boolean = MyParent.EncryptIni(Filename, True)
				' The success message appears only when EncryptIni returns True; otherwise nothing
				' is shown.
				If EncryptAsanswer Then
					Headertext = "Die Methoden wurden erfolgreich gespeichert!"
					MessageBox.Show(Headertext, "Kunden-Methoden speichern", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
				End If
			End If
		Catch ex As Exception
			WriteError("Sub ExportCustomerData", ex)
		End Try
	End Sub


End Class
