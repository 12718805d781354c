' Event handlers for a form that manages measurement methods in two grids: DataGrid1 shows the PC
' database held in dt1, and DataGrid2 shows the methods stored on the connected photometer. A
' click on a grid row goes through DataGrid1Selected or DataGrid2Selected, which load LeftMethod
' or RightMethod; the edit, delete, copy and run handlers then read those fields, so a row must be
' selected before they act. Database deletions are soft: rows get a DELETED flag, the grid shows a
' filtered view, and SaveDatabase persists the result. Context-menu entries forward to the
' matching button handlers, so both paths run the same checks. Running a method resets the shared
' Abbrechen flag, and the cancel button sets it.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Partial Friend Class frmMethodCenter
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the whole PC database, unless the selection is a real subset of the rows. Example:
    ''' with 10 rows, 3 selected goes to the single-row delete handler. With 0, 1 or all 10
    ''' selected, every row is flagged as deleted after the user confirms.
    ''' </summary>
    Private Sub cmdDatenBankLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDatenBankLöschen.Click
        Dim Button As Integer
        Dim Message As String = String.Empty
        Dim I, K As Integer
        Dim DataV As DataView
        ' Holds -99 until the message box returns a real DialogResult.
        Button = -99
        If MyParent.ShowNoRights Then Exit Sub
        Try
            If DataGrid1.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Only a selection of more than one row, but fewer than all rows, goes to the row-wise
            ' delete. Selecting all rows therefore means deleting the whole database.
            If DataGrid1.SelectedRows.Count > 1 And DataGrid1.SelectedRows.Count < DataGrid1.Rows.Count Then
                cmdDeleteDatabaseRow_Click(sender, e)
                Exit Sub
            End If
            ' Clears the selection before asking, so the grid no longer highlights a subset while
            ' the user confirms a full delete.
            DataGrid1.ClearSelection()
            Message = MyParent._lang.GetLangVal("frmMethodCenter", "DeleteDatabase")
            Button = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
            ' The box offers only Yes and No, so anything other than No continues with the delete.
            If Button = System.Windows.Forms.DialogResult.No Then Exit Sub
            ' Rows whose first column is DBNull get increasing numbers starting at 1000000, so
            ' every row carries a value in that column. Example: two such rows receive 1000000 and
            ' 1000001.
            I = 1000000
            For K = 0 To dt1.Rows.Count - 1
                If dt1.Rows(K)(0) Is System.DBNull.Value Then dt1.Rows(K)(0) = I : I = I + 1S
                ' Rows stay in dt1 and are only marked; the DELETED flag is what hides them from
                ' the view and what SaveDatabase writes out.
                dt1.Rows(K).Item("DELETED") = True
            Next K
            ' Commits the ID and flag changes in dt1, so the rows no longer count as modified.
            dt1.AcceptChanges()

            DataV = New DataView(dt1)
            ' The grid is rebound to a view that shows only rows whose DELETED flag is False.
            ' After this loop the view is empty.
            DataV.RowFilter = "[DELETED] = False"
            DataGrid1.DataSource = DataV
            Message = "   --- all rows in quariria database deleted by user " & MyParent._MN_User.User_Name
            MyParent._Writer.Save_Message = Message
            MyParent._Log_Writer.WriteLog(Message, 4, 1095)
            ' Persists the flagged table; without this call the delete exists only in memory.
            SaveDatabase()
            DataGrid1.Refresh()
            DataGrid1.ClearSelection()
        Catch Ex As Exception
            WriteError("Sub cmdDatenBankLöschen_Click", Ex)
        Finally
            If Not DataV Is Nothing Then DataV.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts the selected database method on the instrument. It connects first if no connection
    ''' exists, and refuses to start while scans from an earlier run are still held.
    ''' </summary>
    Private Sub cmdAusführen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAusführen.Click
        Try
            ' Connect is attempted only when ConnectionType is NONE; an existing connection is
            ' reused.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()
            If MyParent.Get_Scans_Length > 0 Then
                Dim Message As String
                Message = MyParent._lang.GetLangVal("frmMethodCenter", "ScansPresent")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' These three checks are separate Ifs, so more than one routine can run for one click.
            ' Example: IsScanKinetic = 1 with MethodType = 2 runs ScanKineticAusführen and then
            ' ScanAusführen. CInt on a non-numeric string throws and ends up in WriteError.
            If CInt(LeftMethod.IsScanKinetic.Trim) > 0 Or CInt(LeftMethod.MethodType.Trim) = 4 Then
                ' The cancel flag is reset before each run and the cancel button is shown, because
                ' cmdAbbrechen_Click only sets the flag to True.
                MyParent._Software.Abbrechen = False
                Me.cmdAbbrechen.Visible = True
                ScanKineticAusführen()
            End If
            If CInt(LeftMethod.MethodType.Trim) = 2 Then
                MyParent._Software.Abbrechen = False
                Me.cmdAbbrechen.Visible = True
                ScanAusführen()
            End If
            If CInt(LeftMethod.MethodType.Trim) = 3 Then
                MyParent._Software.Abbrechen = False
                Me.cmdAbbrechen.Visible = True
                KineticAusführen()
            End If
        Catch Ex As Exception
            WriteError("Sub cmdAusführen_Click", Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every selected photometer method into the PC database. Each selected row is loaded
    ''' into RightMethod in turn, and that method is then written out.
    ''' </summary>
    Private Sub cmdCopyToDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyToDatabase.Click
        Dim Counter As Integer
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Try
            ' An incompatible device only produces a warning; the copy still proceeds.
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
            If DataGrid2.Rows.Count < 1 Or DataGrid2.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Counter = 0
            Application.UseWaitCursor = True
            For Counter = 0 To DataGrid2.SelectedRows.Count - 1
                ' DataGrid2Selected(Counter) loads RightMethod from the Counter-th selected row
                ' and returns False for IDs outside 200..299. Such rows are skipped.
                If DataGrid2Selected(Counter) Then
                    Me.WriteIntoXMLDataBase(RightMethod, False)
                End If
            Next Counter
            DataGrid2.ClearSelection()
            ' Saves to disk only when _Is_Customer_Mode is negative; otherwise the copied rows are
            ' not saved here.
            If MyParent._Is_Customer_Mode < 0 Then SaveDatabase()
            ' Refreshes both grids after the copy.
            CheckDataGrids()
            Application.UseWaitCursor = False
        Catch Ex As Exception
            WriteError("Sub cmdCopyToDatabase_Click", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected methods from the photometer after the user confirms. Each row is
    ''' removed from the device and then from the right-hand table, and each deletion is logged.
    ''' </summary>
    Private Sub cmdDeletePhotometerRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeletePhotometerRow.Click
        Dim Button As Integer
        Dim Message As String = String.Empty
        Dim I As Integer
        Button = -99
        Dim WorkRow As DataGridViewRow = Nothing
        If MyParent.ShowNoRights Then Exit Sub
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Try
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
            ' A RightMethod without a MethodNumber means no photometer row has been loaded yet.
            If RightMethod.MethodNumber = Nothing Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            If DataGrid2.Rows.Count < 1 Or DataGrid2.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Picks the plural or singular confirmation text from the number of selected rows.
            If DataGrid2.SelectedRows.Count > 1 Then
                Message = MyParent._lang.GetLangVal("frmMethodCenter", "DeletePhotometerRows2")
            Else
                Message = MyParent._lang.GetLangVal("frmMethodCenter", "DeletePhotometerRow2")
            End If
            Button = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
            If Button = System.Windows.Forms.DialogResult.No Then Exit Sub
            For I = 0 To DataGrid2.SelectedRows.Count - 1
                WorkRow = DataGrid2.SelectedRows(I)
                If Not WorkRow Is Nothing Then
                    ' Deletes on the device first, then removes the row from the local right-hand
                    ' table using the ID in its first cell.
                    DeleteFromPhotometer(WorkRow)
                    RemoveFromRightTable(WorkRow.Cells(0).Value.ToString)
                    DataGrid2.Refresh()
                    Message = "   --- method " & RightMethod.MethodNumber & " deleted from photometer by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = Message
                    MyParent._Log_Writer.WriteLog(Message, 4, 1095)
                End If
            Next I
            DataGrid2.ClearSelection()
        Catch Ex As Exception
            WriteError("Sub cmdDeletePhotometerRow_Click", Ex)
        Finally
            WorkRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Soft-deletes the selected database rows. Their IDs are collected first; each ID is then
    ''' looked up in dt1 through a filtered DataView, and the matching row gets DELETED = True
    ''' before the table is saved.
    ''' </summary>
    Private Sub cmdDeleteDatabaseRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteDatabaseRow.Click
        If MyParent.ShowNoRights Then Exit Sub
        Dim Button As Integer
        Dim Message As String = String.Empty
        Dim I, J As Integer
        Dim ArrID() As Integer
        Dim DataView As DataView
        Dim WorkRow As DataGridViewRow = Nothing
        Button = -99
        ArrID = Nothing
        If MyParent.ShowNoRights Then Exit Sub
        Try
            If LeftMethod.MethodNumber = Nothing Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            If DataGrid1.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            If DataGrid1.SelectedRows.Count > 1 Then
                Message = MyParent._lang.GetLangVal("frmMethodCenter", "DeleteDatabaseRows")
            Else
                Message = MyParent._lang.GetLangVal("frmMethodCenter", "DeleteDatabaseRow")
            End If
            Button = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
            If Button = System.Windows.Forms.DialogResult.No Then Exit Sub

            ' One slot per selected row. Example: 3 selected rows give ArrID(0) to ArrID(2).
            ReDim ArrID(DataGrid1.SelectedRows.Count - 1)
            ArrID.Initialize()
            I = 1000000
            For J = 0 To DataGrid1.SelectedRows.Count - 1
                WorkRow = DataGrid1.SelectedRows(J)
                ' A row without an ID in its first cell receives a number counting up from
                ' 1000000. That number is written into both the array and the grid cell, so the
                ' later Method_ID filter can find the row.
                If WorkRow.Cells(0).Value Is System.DBNull.Value Then
                    ArrID(J) = I
                    WorkRow.Cells(0).Value = I
                    I = I + 1S
                Else
                    ArrID(J) = WorkRow.Cells(0).Value
                End If
            Next J

            DataGrid1.Refresh()
            ' Commits the IDs written through the grid into dt1 before the table is searched.
            dt1.AcceptChanges()
            DataView = New DataView(dt1)
            For I = 0 To ArrID.GetUpperBound(0)
                ' Filters on the Method_ID column with culture-fixed formatting via CI. Example:
                ' ArrID(I) = 205 gives the filter [Method_ID] = 205.
                DataView.RowFilter = "[Method_ID] = " & ArrID(I).ToString(CI)
                ' Only the first matching row is flagged. An ID with no match is skipped and is
                ' not logged.
                If DataView.Count > 0 Then
                    DataView.Item(0).Row.Item("DELETED") = True
                    Message = "   --- method " & ArrID(I).ToString(CI) & " deleted from pc data base by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = Message
                    MyParent._Log_Writer.WriteLog(Message, 4, 1095)
                End If
            Next I
            ' Writes the flagged rows to storage.
            SaveDatabase()
            DataGrid1.ClearSelection()
        Catch Ex As Exception
            WriteError("Sub cmdDeleteDatabaseRow_Click", Ex)
        Finally
            ArrID = Nothing : ArrID = Nothing
            WorkRow = Nothing
            If Not DataView Is Nothing Then DataView.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the method editor on the loaded database method. After the dialog closes, it saves the
    ''' database and records a log message.
    ''' </summary>
    Private Sub cmdEdit_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit_1.Click
        If MyParent.ShowNoRights Then Exit Sub
        Dim WorkRow As DataGridViewRow = Nothing
        Try
            ' Edit mode is set before the checks below, so it stays True even when the handler
            ' exits early.
            MyParent._Software.IsInEditMode = True
            If LeftMethod.MethodNumber = Nothing Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            If DataGrid1.Rows.Count < 1 Or DataGrid1.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Only the first selected row is edited. LeftMethod was loaded from that row by the
            ' grid's click handler.
            WorkRow = DataGrid1.SelectedRows(0)
            If Not WorkRow Is Nothing Then
                Using Form As New frmCreateMethod
                    Form.SetMyParent = MyParent
                    Form.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-4")
                    Form.Edit = True
                    Form.Parent_Formular = Me
                    Form.Is_Photometer = False
                    Form.Set_Method = LeftMethod
                    Form.StartPosition = FormStartPosition.CenterScreen
                    Form.cmdSave.Image = My.Resources.save
                    If MyParent._Software.UseFontChecker Then MyParent.CheckFormFonts(Form.Controls, Form.Text)
                    Form.ShowDialog()
                    ' Runs whenever the dialog closes, whatever the dialog returned.
                    SaveDatabase()
                    MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " edited in database by " & MyParent._MN_User.User_Name
                End Using
            End If
            DataGrid1.ClearSelection()
        Catch Ex As Exception
            WriteError("Sub cmdEdit_1_Click", Ex)
        Finally
            WorkRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the method editor on the loaded photometer method. A working connection is required,
    ''' and the database is not saved afterwards.
    ''' </summary>
    Private Sub cmdEdit_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit_2.Click
        If MyParent.ShowNoRights Then Exit Sub
        Dim WorkRow As DataGridViewRow = Nothing
        ' The selected row is captured before connecting, and its index is later handed to the
        ' editor through UpdateRowIndex.
        If DataGrid2.SelectedRows.Count > 0 Then WorkRow = DataGrid2.SelectedRows(0)
        If Not ConnectToPhotometer() Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Try
            MyParent._Software.IsInEditMode = True
            If RightMethod.MethodNumber = Nothing Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            If DataGrid2.Rows.Count < 1 Or DataGrid2.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Stores the grid index of the edited row for use outside this handler.
            UpdateRowIndex = WorkRow.Index
            If Not WorkRow Is Nothing Then
                Using Form As New frmCreateMethod
                    Form.SetMyParent = MyParent
                    Form.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-2")
                    Form.Edit = True
                    Form.Parent_Formular = Me
                    Form.Is_Photometer = True
                    Form.Set_Method = RightMethod
                    Form.StartPosition = FormStartPosition.CenterScreen
                    Form.cmdSave.Image = My.Resources.saveinphotometer
                    If MyParent._Software.UseFontChecker Then MyParent.CheckFormFonts(Form.Controls, Form.Text)
                    Form.ShowDialog()
                    MyParent._Writer.Save_Message = "   --- method " & RightMethod.MethodNumber & " edited in database by " & MyParent._MN_User.User_Name
                End Using
            End If
            DataGrid2.ClearSelection()
        Catch Ex As Exception
            WriteError("Sub cmdEdit_2_Click", Ex)
        Finally
            WorkRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor to create a new database method. It then saves the database and logs the
    ''' new LeftMethod's number.
    ''' </summary>
    Private Sub cmdNew_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew_1.Click
        Try
            MyParent._Software.IsInEditMode = False
            ' Reset to -99 before a new method is created.
            LastMethodIndex = -99
            Using Form As New frmCreateMethod
                Form.SetMyParent = MyParent
                Form.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-3")
                Form.Edit = False
                Form.Parent_Formular = Me
                Form.Is_Photometer = False
                Form.StartPosition = FormStartPosition.CenterScreen
                Form.cmdSave.Image = My.Resources.save
                If MyParent._Software.UseFontChecker Then MyParent.CheckFormFonts(Form.Controls, Form.Text)
                Form.ShowDialog()
                SaveDatabase()
                MyParent._Writer.Save_Message = "   - new method " & LeftMethod.MethodNumber & " saved in database by " & MyParent._MN_User.User_Name
            End Using
        Catch Ex As Exception
            WriteError("Sub cmdNew_1_Click", Ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor to create a new method on the photometer. Nothing opens unless
    ''' ConnectToPhotometer succeeds.
    ''' </summary>
    Private Sub cmdNew_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew_2.Click
        If Not ConnectToPhotometer() Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        Try
            MyParent._Software.IsInEditMode = False
            Using Form As New frmCreateMethod
                Form.SetMyParent = MyParent
                Form.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Me-1")
                Form.Edit = False
                Form.Parent_Formular = Me
                Form.Is_Photometer = True
                Form.StartPosition = FormStartPosition.CenterScreen
                Form.cmdSave.Image = My.Resources.saveinphotometer
                If MyParent._Software.UseFontChecker Then MyParent.CheckFormFonts(Form.Controls, Form.Text)
                Form.ShowDialog()
                MyParent._Writer.Save_Message = "   --- new method " & RightMethod.MethodNumber & " saved in photometer by " & MyParent._MN_User.User_Name
            End Using
        Catch Ex As Exception
            WriteError("Sub cmdNew_2_Click", Ex)
        Finally
        End Try
    End Sub

    Private Sub cmdAlle1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlle1.Click
        Try
            ' Full-row selection is required so that SelectAll fills SelectedRows, which the
            ' delete and copy handlers loop over.
            DataGrid1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            DataGrid1.SelectAll()
        Catch Ex As Exception
            WriteError("Sub cmdAlle1_Click", Ex)
        End Try
    End Sub

    Private Sub cmdAlle2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlle2.Click
        Try
            ' Selecting all photometer rows is refused without a connection.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            DataGrid2.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            DataGrid2.SelectAll()
        Catch Ex As Exception
            WriteError("Sub cmdAlle2_Click", Ex)
        End Try
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' Only raises the flag; the running routines read it to stop, and cmdAusführen_Click
        ' clears it before the next run.
        MyParent._Software.Abbrechen = True
    End Sub

    Private Sub cmdCopyRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyRight.Click
        Try
            If DataGrid2.Rows.Count < 1 Or DataGrid2.SelectedRows.Count < 1 Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            ' Copy_Method and Print_Method take 1 for the photometer grid and 0 for the database
            ' grid.
            Copy_Method(1)
        Catch Ex As Exception
            WriteError("Sub cmdCopyRight_Click", Ex)
        End Try
    End Sub

    Private Sub cmdCopyLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyLeft.Click
        Try
            If DataGrid1.Rows.Count < 1 Or DataGrid1.SelectedRows.Count < 1 Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            Copy_Method(0)
        Catch Ex As Exception
            WriteError("Sub cmdCopyLeft_Click", Ex)
        End Try
    End Sub

    Private Sub cmdPrintLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintLeft.Click
        Try
            If DataGrid1.Rows.Count < 1 Or DataGrid1.SelectedRows.Count < 1 Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            Print_Method(0)
        Catch Ex As Exception
            WriteError("Sub cmdPrintLeft_Click", Ex)
        End Try
    End Sub

    Private Sub cmdPrintRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintRight.Click
        Try
            If DataGrid2.Rows.Count < 1 Or DataGrid2.SelectedRows.Count < 1 Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            Print_Method(1)
        Catch Ex As Exception
            WriteError("Sub cmdPrintRight_Click", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Single and double clicks both load the first selected row into LeftMethod.
    ''' </summary>
    Private Sub DataGrid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseClick, DataGrid1.MouseDoubleClick
        DataGrid1Selected(0)
    End Sub

    ''' <summary>
    ''' Hides the hint window whenever the selection, row focus or scroll position changes, so it
    ''' does not point at a row that has moved.
    ''' </summary>
    Private Sub DataGrid1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.SelectionChanged, DataGrid1.RowLeave, DataGrid1.Scroll
        If Not Hinweisfenster Is Nothing Then Hinweisfenster.Hide()
    End Sub

    Private Sub DataGrid1_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.RowHeaderMouseDoubleClick
        Me.DataGrid1Selected(0)
    End Sub

    ''' <summary>
    ''' Loads the method and shows the hint window offset by 50 and 20 pixels from the click
    ''' location. e.Location is relative to the clicked cell, not to the form. If Hinweisfenster is
    ''' Nothing, the exception is caught and logged.
    ''' </summary>
    Private Sub DataGrid1_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.RowHeaderMouseClick
        Try
            DataGrid1Selected(0)
            Hinweisfenster.Left = e.Location.X + 50
            Hinweisfenster.Top = e.Location.Y + 20
            Hinweisfenster.BringToFront()
            Hinweisfenster.Show()
        Catch Ex As Exception
            WriteError("Sub DataGrid1_RowHeaderMouseClick", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and loads LeftMethod only when the selected row at index Line carries an ID
    ''' from 200 to 299 in its second cell. Example: 250 gives True; 199 and 300 give False. An
    ''' out-of-range Line beeps and returns False.
    ''' </summary>
    Private Function DataGrid1Selected(ByVal Line As Integer) As Boolean
        Dim RetValue As Boolean = False
        Dim Methode_ID As Integer = 0
        Try
            ' wenn Line negativ: Fehler darstellen und Return = False setzen
            If Line < 0 Or Line >= DataGrid1.SelectedRows.Count Then System.Media.SystemSounds.Hand.Play() : Return RetValue
            Dim Row As DataGridViewRow = DataGrid1.SelectedRows(Line)
                ' The ID here comes from cell 1, whereas the delete handler reads and writes cell
                ' 0 of the same grid.
                Methode_ID = CInt(Row.Cells(1).Value)
                If Methode_ID > 199 And Methode_ID < 300 Then
                    Get_Left_Method(Row)
                    RetValue = True
                Else
                    RetValue = False
                End If
            Return RetValue
        Catch Ex As Exception
            WriteError("Function DataGrid1Selected, Line = " & Line.ToString(CI), Ex)
            Return RetValue
        End Try
    End Function

    ''' <summary>
    ''' Clicks on the photometer grid are ignored while no connection exists.
    ''' </summary>
    Private Sub DataGrid2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid2.MouseClick, DataGrid2.MouseDoubleClick
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then Exit Sub
        DataGrid2Selected(0)
    End Sub

    Private Sub DataGrid2_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid2.RowHeaderMouseDoubleClick
        DataGrid2Selected(0)
    End Sub

    Private Sub DataGrid2_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid2.RowHeaderMouseClick
        DataGrid2Selected(0)
    End Sub

    ''' <summary>
    ''' Same range test as DataGrid1Selected, but the ID comes from the first cell and RightMethod
    ''' is loaded by ID rather than by row. Example: ID 210 loads method 210 and returns True.
    ''' </summary>
    Private Function DataGrid2Selected(ByVal Line As Integer) As Boolean
        Dim RetValue As Boolean = False
        Dim MethodID As Integer
        Try
            If Line < 0 Or Line >= DataGrid2.SelectedRows.Count Then System.Media.SystemSounds.Hand.Play() : Return RetValue
            Dim Row As DataGridViewRow = DataGrid2.SelectedRows(Line)
                MethodID = CInt(Row.Cells(0).Value)
                If MethodID > 199 And MethodID < 300 Then
                    Get_Right_Method(MethodID)
                    RetValue = True
                Else
                    RetValue = False
                End If
            Return RetValue
        Catch Ex As Exception
            WriteError("Function DataGrid2Selected, Line = " & Line.ToString(CI), Ex)
            Return RetValue
        End Try
    End Function

    ''' <summary>
    ''' The context-menu entries below forward to the matching button handlers, so the rights,
    ''' connection and selection checks are the same on both paths.
    ''' </summary>
    Private Sub cmCopyToPhotomete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCopyToPhotometer.Click
        cmdMethodeSpeichern_Click(sender, e)
    End Sub

    Private Sub cmEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmEdit.Click
        cmdEdit_1_Click(sender, e)
    End Sub

    Private Sub cmLoeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmLoeschen.Click
        cmdDeleteDatabaseRow_Click(sender, e)
    End Sub

    Private Sub cmNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmNew.Click
        cmdNew_1_Click(sender, e)
    End Sub

    Private Sub cmCopyDatabaseTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCopyDatabaseTo.Click
        ' CopyDatabase receives True only from the decrypting menu entry.
        CopyDatabase(False)
    End Sub

    Private Sub cmCopyDatabaseToAndDecrypt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCopyDatabaseToAndDecrypt.Click
        CopyDatabase(True)
    End Sub

    Private Sub cmPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmPrint.Click
        Me.cmdPrintLeft_Click(sender, e)
    End Sub

    Private Sub cmCopyToClipBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCopyToClipBoard.Click
        cmdCopyLeft_Click(sender, e)
    End Sub

    Private Sub cm2CopyToDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2CopyToDatabase.Click
        cmdCopyToDatabase_Click(sender, e)
    End Sub

    Private Sub cm2CopyAndDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2CopyAndDelete.Click
        ' The copy-and-delete entry is routed to cmdMethodeLöschen_Click.
        cmdMethodeLöschen_Click(sender, e)
    End Sub

    Private Sub cm2Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2Edit.Click
        cmdEdit_2_Click(sender, e)
    End Sub

    Private Sub cm2New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2New.Click
        cmdNew_2_Click(sender, e)
    End Sub

    Private Sub cm2CopyToClipBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2CopyToClipBoard.Click
        cmdCopyRight_Click(sender, e)
    End Sub

    Private Sub cm2Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2Delete.Click
        cmdDeletePhotometerRow_Click(sender, e)
    End Sub

    Private Sub cm2Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm2Print.Click
        Me.cmdPrintRight_Click(sender, e)
    End Sub

    Private Sub cmRestoreDeleted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmRestoreDeleted.Click
        ' Restoring deleted rows and recovering the database are delegated whole to RestoreDeleted
        ' and RecoverDatabase.
        RestoreDeleted()
    End Sub

    Private Sub cmRecover_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmRecover.Click
        RecoverDatabase()
    End Sub

End Class
