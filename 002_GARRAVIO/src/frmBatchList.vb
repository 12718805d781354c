''' <summary>
''' Lets the user edit, load and save a batch list of samples that a DataGridView shows bound to the
''' first table of the parent form's Batch_List DataSet. Load takes that DataSet and binds it
''' through SetColumns, which hides columns 0 and 7 and fixes the widths of the rest. Shown then
''' puts the cursor in the first row. Opening an XML file replaces the DataSet, and CheckSampleList
''' converts files with fewer than eight columns into the parent's layout and hands the result back
''' to the parent. CheckFields checks every data row before OK or any close is allowed, and
''' WriteError forwards all caught exceptions to the parent's error log.
''' </summary>
Friend Class frmBatchList
#Region "Deklarations, Events & Properties"
    ''' <summary>
    ''' Invariant culture, used for number formatting and as the locale of a DataSet read from a
    ''' file.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ' Zugriff haben
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' The DataSet now shown and saved, with dt as its first table; both are replaced when a file
    ''' is opened.
    ''' </summary>
    Private ds As DataSet = Nothing
    ''' <summary>
    ''' Holds the parent's list after an old-format file has been copied into it by CheckSampleList.
    ''' </summary>
    Private ds2 As DataSet = Nothing

    Private dt As DataTable = Nothing
    Private dt2 As DataTable = Nothing

    ''' <summary>
    ''' Makes the cursor placement in the Shown handler happen only once.
    ''' </summary>
    Private IsActivated As Boolean = False
#End Region
    ''' <summary>
    ''' Cancels any close, including one from cmdBeenden, while CheckFields fails; if the check
    ''' itself throws, the error is logged and the form closes.
    ''' </summary>
    Private Sub frmBatchList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If Not CheckFields() Then
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            WriteError("Sub frmBatchList_FormClosing", ex)
        End Try
    End Sub

#Region "Cleanup & Fehlerbehandlung"
    Private Sub CleanUp()
        Try
            ds = Nothing
            ds2 = Nothing
            dt = Nothing
            dt2 = Nothing

            ' Assigning Nothing to a Boolean sets it to False.
            IsActivated = Nothing

            '------------------------------------------------------------------------------------------
            ' Simply set MyParent to Nothing 
            ' This prevents the CleanUp() with further access to MyParent.* again! 
            ' A second visit to Cleanup() can happen, if the form is displayed with .ShowDialog !!!
            ' Then the Dispose() event is called when window is closed
            ' For windows which are displayed only with .Show this is not an issue!
            '------------------------------------------------------------------------------------------

            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the form's own Dispose(True) and skips finalization; exceptions are swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the message with the form name and the caller, then hands it to the parent's
    ''' logger; any failure there, for example when MyParent is Nothing, is swallowed so logging
    ''' never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim msg As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(msg, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Init, Load, Show & Set Text"
    Friend Sub New()
        MyBase.New()

        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Must be set before the form loads, because Load, Set_Text and all logging read MyParent
    ''' without a check.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    ''' <summary>
    ''' Runs only when the table has at least one row and this has not already happened.
    ''' </summary>
    Private Sub frmBatchList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' An empty list has only the new row, which Mono's grid adds at once as an empty row
            ' (refused by the table) when the cursor is put there, so the cursor stays off it.
            If Not IsActivated And dt.Rows.Count > 0 Then
                IsActivated = True

                ' Cell 1 is the first visible column, because SetColumns hides column 0.
                DGV.CurrentCell = DGV.Rows(0).Cells(1)
                DGV.CurrentCell.Selected = True
                DGV.Focus()
                ' The Enter keystroke goes to the grid, which has just been given the focus.
                Windows.Forms.SendKeys.Send("{ENTER}")
            End If
        Catch ex As Exception
            WriteError("Sub frmBatchList_Shown", ex)
        End Try
    End Sub
    ' Init
    Private Sub frmBatchList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fixed size; on systems the parent does not report as Vista, the form is 12 pixels
        ' taller.
        Me.Width = 930
        Me.Height = 600
        If Not MyParent.Runs_On_Vista Then Me.Height += 12

        Try
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            ' The list shown here is the parent's Batch_List, taken from the parent and not built
            ' by this form.
            ds = MyParent.Batch_List
            dt = ds.Tables(0)
            ' New rows start with dilution 0, which lies inside the 0 to 999 range that
            ' CheckFields allows.
            dt.Columns(2).DefaultValue = 0

            SetColumns(dt)
            Set_Text()


            cmdSpeichern.Enabled = False
            ' Equal minimum and maximum sizes stop the user from resizing the form.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub frmBatchList_Load", ex)
        End Try

    End Sub

    ' Set Text
    Friend Sub Set_Text()
        ' All visible texts come from the parent's language table, so calling this again after a
        ' language change relabels the form.
        Me.Text = "MN UV/VIS - " & MyParent._lang.GetLangVal("frmBatchList", "Me.Text")

        ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))

        ToolTip1.SetToolTip(cmdDelete, MyParent._lang.GetLangVal("frmBatchList", "ToolTipDelete"))
        ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmBatchList", "cmdOK"))
        ToolTip1.SetToolTip(cmdÖffnen, MyParent._lang.GetLangVal("frmBatchList", "ToolTipOpen"))
        ToolTip1.SetToolTip(cmdSpeichern, MyParent._lang.GetLangVal("frmBatchList", "ToolTipSave"))
        ToolTip1.SetToolTip(cmdAll, MyParent._lang.GetLangVal("frmBatchList", "ToolTipAll"))
        txtAll.Text = String.Empty
        Label1.Text = MyParent._lang.GetLangVal("Photometer", "Verdünnung") & " 1 + X"

        'Anpassung der  Spaltenüberschriften je nach Sprace
        Try
            ' Headers are matched to table columns by position, so grid column i must come from
            ' table column i; a grid with fewer columns than the table throws, and the error is
            ' logged.
            If DGV IsNot Nothing Then
                If DGV.Columns.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To dt.Columns.Count - 1
                        DGV.Columns(i).HeaderText = dt.Columns(i).Caption
                    Next i
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try

    End Sub
#End Region

#Region "My Data"

    ''' <summary>
    ''' Binding the table sets up the grid columns, so this must run again after each rebind or
    ''' clear to restore visibility and widths; a table with fewer than eight columns fails at
    ''' column 7, and the error is logged.
    ''' </summary>
    Private Sub SetColumns(ByRef tab As DataTable)
        Dim i As Integer
        Try
            DGV.DataSource = tab

            ' hide columns
            DGV.Columns(0).Visible = False
            ' Columns 0 and 7 stay hidden; column 7 is the one that receives the extra field of
            ' old-format files in CheckSampleList.
            DGV.Columns(7).Visible = False

            ' set the others visible
            DGV.Columns(1).Visible = True
            DGV.Columns(2).Visible = True
            DGV.Columns(3).Visible = True
            DGV.Columns(4).Visible = True
            DGV.Columns(5).Visible = True
            DGV.Columns(6).Visible = True

            ' set column widths
            DGV.Columns(1).Width = 140
            DGV.Columns(2).Width = 140
            DGV.Columns(3).Width = 150
            DGV.Columns(4).Width = 90
            DGV.Columns(5).Width = 90
            DGV.Columns(6).Width = 90


            ' Sorting is turned off so grid row order stays the table's order, which the index
            ' loops in CheckFields and cmdAll_Click walk through.
            For i = 0 To DGV.Columns.Count - 1
                DGV.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            DGV.Refresh()

        Catch ex As Exception
            WriteError("Sub SetColumns", ex)
        End Try
    End Sub
#End Region

#Region "Events & Methods"
    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        ' Drops all rows of the bound table; the close that follows still goes through the
        ' CheckFields test in FormClosing.
        If dt.Rows.Count > 0 Then
            dt.Rows.Clear()
        End If
        Me.Close()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim i As Integer

        Dim msg As String = String.Empty

        i = 0

        ' This is whatever table the grid is bound to now.
        Dim dt3 As DataTable = CType(DGV.DataSource, DataTable)

        Try

            ' With a selection, only the selected rows are deleted; with none, the whole table can
            ' be cleared; with an empty table, only a beep sounds.
            If DGV.SelectedRows.Count > 0 Then
                ' Zeileneinträge löschen

                If DGV.SelectedRows.Count = 1 Then ' only one line selected
                    msg = MyParent._lang.GetLangVal("frmBatchList", "DeleteRow")
                Else ' more lines selected
                    msg = MyParent._lang.GetLangVal("frmBatchList", "DeleteRows")
                End If

                ' The DialogResult is stored in the Integer i and compared against
                ' DialogResult.Yes.
                i = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)

                If i = Windows.Forms.DialogResult.Yes Then
                    ' Delete selected rows
                    ' Do loop with next does not work!

                    Dim row As DataGridViewRow = Nothing

                    ' Runs backwards because removing a row also drops it from SelectedRows, which
                    ' would shift the indexes still ahead in a forward loop.
                    For i = DGV.SelectedRows.Count - 1 To 0 Step -1
                        row = DGV.SelectedRows(i)

                        If row IsNot Nothing Then
                            Me.DGV.Rows.Remove(row)
                            ' Removing a bound row only marks its DataRow as Deleted;
                            ' AcceptChanges commits this so the row is gone from the table before
                            ' saving.
                            dt3.AcceptChanges()
                        End If

                    Next

                    DGV.ClearSelection()
                    DGV.Refresh()

                    msg = "frmBatchlist : User " & MyParent._MN_User.User_Name & " deleted " & _
                        DGV.SelectedRows.Count.ToString(CI) & " rows from batch list"

                    Exit Sub
                End If

            ElseIf dt3.Rows.Count > 0 Then
                ' alle Einträge löschen

                msg = MyParent._lang.GetLangVal("frmBatchList", "DeleteAll")

                ' Deleting everything asks for confirmation again, with a warning icon instead of
                ' the error icon used for selected rows.
                i = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                If i = Windows.Forms.DialogResult.Yes Then
                    dt3.Rows.Clear()
                    ' Rebinding after the clear reapplies the hidden columns and widths.
                    SetColumns(dt3)

                    msg = "frmBatchlist : User " & MyParent._MN_User.User_Name & " deleted batch list"
                    MyParent._Writer.Save_Message = msg
                End If

            Else
                ' Nothing selected and nothing to delete.
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

        Catch ex As Exception
            WriteError("Sub cmdDelete_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False and selects the offending cell at the first bad row; a grid with no rows at
    ''' all also fails.
    ''' </summary>
    Private Function CheckFields() As Boolean

        Dim row As DataGridViewRow = Nothing

        Try
            If DGV.Rows.Count < 1 Then
                Return False
            End If

            Dim Probenname As String
            Dim Verd As Double

            Dim i As Integer

            Dim IsStandard As Boolean
            Dim Sollwert, Toleranz As Double

            ' Stops at Rows.Count - 2 so the trailing new-entry row is skipped; with rows A, B and
            ' the new row, Count is 3 and only indexes 0 and 1 are checked.
            For i = 0 To DGV.Rows.Count - 2
                row = DGV.Rows(i)
                ' An empty sample name fails; the name is trimmed first, so a name of only spaces
                ' fails too.
                Probenname = row.Cells(1).Value.ToString.Trim ' Probenname 
                If Probenname = String.Empty Then ' Probenname 
                    row.Cells(1).Selected = True
                    System.Media.SystemSounds.Hand.Play()
                    Return False
                End If

                ' Dilution factor, the X in 1 + X, must lie between 0 and 999 inclusive: 0 and 999
                ' pass, -1 and 1000 fail.
                Verd = CDbl(row.Cells(2).Value) ' faktor diluation

                If Verd < 0 Or Verd > 999 Then
                    row.Cells(2).Selected = True
                    System.Media.SystemSounds.Hand.Play()
                    Return False
                End If


                ' Check thickness & concentration
                IsStandard = CBool(row.Cells(4).Value)

                ' Only rows flagged as standards in column 4 need non-zero values in columns 5 and
                ' 6; for other rows those columns are not checked.
                If IsStandard Then
                    Sollwert = CDbl(row.Cells(5).Value)
                    Toleranz = CDbl(row.Cells(6).Value)
                    If Sollwert = 0 Then
                        row.Cells(5).Selected = True
                        System.Media.SystemSounds.Hand.Play()
                        Return False
                    End If
                    If Toleranz = 0 Then
                        row.Cells(6).Selected = True
                        System.Media.SystemSounds.Hand.Play()
                        Return False
                    End If
                End If
            Next i

        Catch ex As Exception
            WriteError("Function CheckFields", ex)
            Return False
        Finally
            If row IsNot Nothing Then
                row.Dispose()
                row = Nothing
            End If
        End Try

        Return True

    End Function

    Private Sub cmdSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpeichern.Click
        Dim msg As String = String.Empty

        Try
            Dim path, title, filter, defaultExt As String

            title = MyParent._lang.GetLangVal("frmBatchList", "SaveFileDialog Save List")
            filter = MyParent._lang.GetLangVal("frmBatchList", "SaveFileDialog Filter List")

            defaultExt = "*.xml"

            ' Asks the parent's writer for a target file, starting in the parent's sample list
            ' folder.
            Dim result As GARRAVIO.frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(title, filter, defaultExt, MyParent.Sample_List_Path, "", 0, False)

            If result.Result = Windows.Forms.DialogResult.OK Then
                If result.Path = String.Empty Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub

                Else
                    path = result.Path

                    ' The whole DataSet is written as XML in windows-1252, the same encoding the
                    ' open handler reads with.
                    MyParent._Writer.DS_Save_XML(path, ds, System.Text.Encoding.GetEncoding("windows-1252"))
                    ' Stores the folder and file name the writer used in the parent, so the next
                    ' open or save dialog starts there.
                    MyParent.Sample_List_Path = MyParent._Writer.Last_Path
                    MyParent.Last_File_Name = MyParent._Writer.Last_File
                    MyParent.Last_File_Path = MyParent._Writer.Last_Path

                    msg = "frmBatchlist : User " & MyParent._MN_User.User_Name & " saved new batch list"
                    MyParent._Writer.Save_Message = msg
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdSpeichern_Click", ex)
        End Try

    End Sub

    Private Sub cmdÖffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdÖffnen.Click
        Try
            Dim path As String = String.Empty
            Dim enc As System.Text.Encoding

            Using t As New OpenFileDialog()
                t.FileName = String.Empty
                t.CheckPathExists = True
                t.Multiselect = False
                t.InitialDirectory = MyParent.Sample_List_Path

                t.Title = MyParent._lang.GetLangVal("frmBatchList", "SaveFileDialog Load List")
                t.Filter = MyParent._lang.GetLangVal("frmBatchList", "SaveFileDialog Filter List")

                t.FilterIndex = 0

                Dim r As Windows.Forms.DialogResult = t.ShowDialog()

                ' Cancel or Abort ends the load with a beep and leaves the current list unchanged.
                If r = Windows.Forms.DialogResult.Abort Or r = Windows.Forms.DialogResult.Cancel Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If

                path = t.FileName
                ' A path that does not exist also leaves the current list in place.
                If Not IO.File.Exists(path) Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
            End Using


            ' The old list is released only after a valid path is chosen, and a fresh DataSet with
            ' invariant locale is filled from the file.
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If

            ds = New DataSet
            ds.Locale = CI

            enc = System.Text.Encoding.GetEncoding("windows-1252")

            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(path, ds, enc)
            dt = ds.Tables(0)
            ' Loaded rows get the same dilution default as the list loaded at startup.
            dt.Columns(2).DefaultValue = 0
            ' Binds the loaded list to the grid and converts it first when it is an old-format
            ' file.
            CheckSampleList()

        Catch ex As Exception
            WriteError("Sub cmdÖffnen_Click", ex)
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click

        Try
            ' The value is only corrected and the user sent back to the box; the rows are changed
            ' on a later click once the value is valid.
            If txtAll.Text.Trim = String.Empty Then
                txtAll.Text = "1"
                System.Media.SystemSounds.Hand.Play()
                txtAll.Focus()
                Exit Sub
            End If
            ' Val reads the leading number, so "1500" becomes "999" and nothing is applied on this
            ' click.
            If Val(txtAll.Text) > 999 Then
                txtAll.Text = "999"
                System.Media.SystemSounds.Hand.Play()
                txtAll.Focus()
                Exit Sub
            End If
            If Val(txtAll.Text) < 0 Then
                txtAll.Text = "0"
                System.Media.SystemSounds.Hand.Play()
                txtAll.Focus()
                Exit Sub
            End If
            txtAll.Text = txtAll.Text.Trim
            Dim i As Integer

            ' Writes the value into the dilution column of every data row, skipping the trailing
            ' new-entry row the same way CheckFields does.
            For i = 0 To DGV.Rows.Count - 2
                DGV.Rows(i).Cells(2).Value = CInt(txtAll.Text)
            Next i
        Catch ex As Exception
            WriteError("Sub cmdAll_Click", ex)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If CheckFields() Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Commits the cell being edited so its value reaches the bound table before the row is left.
    ''' </summary>
    Private Sub DGV_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DGV.RowValidating
        DGV.EndEdit()
    End Sub

    ''' <summary>
    ''' Saving becomes possible only while the table has rows; the same test runs after a user
    ''' deletes a row.
    ''' </summary>
    Private Sub DGV_UserAddedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGV.UserAddedRow
        If dt.Rows.Count > 0 Then cmdSpeichern.Enabled = True Else cmdSpeichern.Enabled = False
    End Sub

    Private Sub DGV_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGV.UserDeletedRow
        If dt.Rows.Count > 0 Then cmdSpeichern.Enabled = True Else cmdSpeichern.Enabled = False
    End Sub

    Private Sub txtAll_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAll.KeyUp
        Try
            If e.KeyCode = Windows.Forms.Keys.Enter Then
                ' Enter in the box works like clicking cmdAll; DoEvents lets pending updates
                ' finish before the grid is redrawn.
                cmdAll_Click(sender, New System.EventArgs)
                Windows.Forms.Application.DoEvents()
                DGV.Refresh()
            End If

        Catch ex As Exception
            WriteError("Sub txtAll_KeyUp", ex)
        End Try

    End Sub

    ''' <summary>
    ''' A table with fewer than eight columns counts as an old file and is copied into the parent's
    ''' current layout; otherwise the loaded list is bound as it is and handed to the parent.
    ''' </summary>
    Private Sub CheckSampleList()
        Try
            If ds IsNot Nothing Then

                ' Check file version, may be an old *.xml file
                If ds.Tables(0).Columns.Count < 8 Then
                    ' The parent's list is the template for the layout; its rows are cleared and
                    ' then filled from the old file.
                    ds2 = MyParent.Batch_List
                    dt2 = ds2.Tables(0)
                    dt2.Columns(2).DefaultValue = 0
                    dt2.Rows.Clear()

                    Dim dr As DataRow
                    Dim i As Integer
                    ' Old columns 0 to 3 are copied to the same positions and old column 4 goes to
                    ' column 7; columns 4 to 6 keep their defaults. An old row (a, b, c, d, e)
                    ' becomes a, b, c, d in columns 0 to 3 and e in column 7.
                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        dr = dt2.NewRow
                        dr(0) = ds.Tables(0).Rows(i)(0)
                        dr(1) = ds.Tables(0).Rows(i)(1)
                        dr(2) = ds.Tables(0).Rows(i)(2)
                        dr(3) = ds.Tables(0).Rows(i)(3)
                        dr(7) = ds.Tables(0).Rows(i)(4)
                        dt2.Rows.Add(dr)
                    Next i
                    SetColumns(dt2)
                    MyParent.Batch_List = ds2
                    ' The converted list is the one shown, saved and cleared from here on.
                    ds = ds2
                    dt = dt2
                Else
                    ' A file already in the current layout becomes the parent's Batch_List as it
                    ' is.
                    SetColumns(dt)
                    MyParent.Batch_List = ds
                End If

                DGV.Refresh()

            End If

        Catch ex As Exception
            WriteError("Sub CheckSampleList", ex)
        End Try
    End Sub
#End Region

End Class
