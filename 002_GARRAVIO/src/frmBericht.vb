' Shows a text report and a peak or valley list for the scan that the parent form marks as
' present. It lets the user mark list entries as deleted, restore them, and print, copy or save
' the report. Load builds an in-memory table with a view that hides rows flagged as deleted, then
' calls FillList, which fills the table from the scan's peaks or valleys and calls FillReport to
' put header lines and the parent's scan report into the text box. Ticking a delete box writes the
' flag back into the parent's scan data and rebuilds the report. Switching between peaks and
' valleys, or pressing undelete, first clears every flag of the checked kind and then refills. The
' parent must be assigned through SetMyParent before the form loads, because nearly every method
' reads its scans, language strings and helpers from it.
Option Explicit On

Imports System.Globalization

Friend Class frmBericht

    ''' <summary>
    ''' Owner form that supplies scans, language texts, writer, printer and logging; it stays
    ''' Nothing until SetMyParent assigns it.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' One row per non-deleted peak or valley of the present scan. FillList writes the columns by
    ''' position 0 to 3, so the column order built in Load must not change.
    ''' </summary>
    Private dt As System.Data.DataTable = Nothing
    ''' <summary>
    ''' View bound to the grid with the filter Deleted = False, so a row whose box is ticked and
    ''' committed drops out of the grid.
    ''' </summary>
    Private dv As System.Data.DataView = Nothing
    ''' <summary>
    ''' Set on activation; the grid and radio button handlers ignore events until then, so events
    ''' raised while the form is loading neither write flags nor undelete.
    ''' </summary>
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' True while FillList rebuilds the table, so the grid's dirty-state handler ignores changes
    ''' that the refill itself causes.
    ''' </summary>
    Private IsSystem As Boolean = False

    ''' <summary>
    ''' Array index of the row most recently ticked in the grid; -99 until the first tick.
    ''' </summary>
    Private LastIndex As Integer = -99
    ''' <summary>
    ''' Invariant culture keeps the table locale and the numbers in the report the same on every
    ''' user culture, e.g. a dilution factor of 2.5 prints as "2.5", never "2,5".
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

#Region "Sub, Function"

    ''' <summary>
    ''' Stores the whole text box content, header lines included, as the present scan's Report
    ''' before clearing it, then releases table and view and resets the fields. Afterwards MyParent
    ''' is Nothing, so any method that reads it would throw. Errors are swallowed without logging.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Dim ind As Integer = MyParent._Scan_Values.PresentScan
            MyParent._Scans(ind).Report = txtBericht.Text
            txtBericht.Text = String.Empty
            If Not dt Is Nothing Then dt.Dispose()
            dt = Nothing
            If Not dv Is Nothing Then dv.Dispose()
            dv = Nothing
            IsLoaded = False
            IsSystem = False
            MyParent = Nothing
            CI = Nothing
            LastIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deallokieren der Speicherresourcen
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Dispose()
        Try
            ' Calls the inherited protected Dispose(Boolean) overload and suppresses finalization;
            ' any exception is swallowed.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the form name and the caller to the full exception text and hands it to the
    ''' parent's logger. If the parent is Nothing or the logger throws, the failure is swallowed so
    ''' error reporting never raises.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Meldung As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Meldung, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Optionales Ändern von Form- & Steuerelement-Eigenschaften
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Set_Text()
        ' Takes all captions and tooltips from the parent's language table by section and key; the
        ' print tooltip joins two entries.
        Try
            Me.Text = MyParent._lang.GetLangVal("frmBericht", "Me.Text")
            rdbPeaks.Text = MyParent._lang.GetLangVal("frmBericht", "Peaks")
            rdbValleys.Text = MyParent._lang.GetLangVal("frmBericht", "Valleys")
            cmdUndelete.Text = MyParent._lang.GetLangVal("frmBericht", "Undelete")
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdDrucken, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdSaveReport, MyParent._lang.GetLangVal("frmStandard", "ToolTipSave"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

#End Region

#Region "Events, Properties"

    ''' <summary>
    ''' Activated fires on every activation, so setting the flag repeatedly is harmless.
    ''' </summary>
    Private Sub frmBericht_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        IsLoaded = True
    End Sub

    Friend Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' At this point MyParent is still Nothing, so WriteError's own call fails and the
            ' error is swallowed there.
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Load dereferences MyParent at once, so this must be set before the form is shown.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Private Sub frmBericht_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Fixed size, then locked by setting MinimumSize and MaximumSize equal to Size below,
            ' so the user cannot resize the form; off Vista the height grows by 12 pixels.
            Me.Width = 770
            Me.Height = 550
            If Not MyParent.Runs_On_Vista Then
                Me.Height = Me.Height + 12
            End If
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            Set_Text()
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

            ' Columns: Index is the element's position in the scan's array, No is the running
            ' number among non-deleted elements, WL is the x value, and Deleted is the tick box.
            dt = New DataTable("LIST")
            dt.Locale = CI
            dt.Columns.Add("Index", System.Type.GetType("System.Int32"))
            dt.Columns.Add("No", System.Type.GetType("System.Int32"))
            dt.Columns.Add("WL", System.Type.GetType("System.Double"))
            dt.Columns.Add("Deleted", System.Type.GetType("System.Boolean"))

            dv = New DataView(dt)
            dv.RowFilter = "Deleted = False"

            Me.FillList()
        Catch ex As Exception
            WriteError("Sub frmBericht_Load", ex)
        End Try
    End Sub

    Private Sub cmdDrucken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        Try
            ' Disabled against repeated clicks while printing; Finally re-enables it even after
            ' the early Return.
            cmdDrucken.Enabled = False
            ' A selection takes precedence over the whole text. The flag passed to Print_Protocol
            ' is True only when Ctrl alone is held, because Ctrl+Shift does not equal
            ' Keys.Control.
            If Not txtBericht.SelectedText = String.Empty Then
                ' Selektion aktuell
                If Control.ModifierKeys = Keys.Control Then
                    ' CTRL Taste gedrückt!
                    MyParent.Print_Protocol(txtBericht.SelectedText, Me.Text, True)
                Else
                    MyParent.Print_Protocol(txtBericht.SelectedText, Me.Text, False)
                End If
                txtBericht.DeselectAll()
                Return
            End If
            ' With neither a selection nor any text, nothing is printed.
            If Not txtBericht.Text = String.Empty Then
                If Control.ModifierKeys = Keys.Control Then
                    ' CTRL Taste gedrückt!
                    MyParent.Print_Protocol(txtBericht.Text, Me.Text, True)
                Else
                    MyParent.Print_Protocol(txtBericht.Text, Me.Text, False)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        Finally
            cmdDrucken.Enabled = True
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdSaveReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveReport.Click
        Try
            ' An empty report only beeps.
            If txtBericht.Text = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Return
            End If
            Dim Titlebar As String = MyParent._lang.GetLangVal("frmBericht", "SaveReport")
            Dim Filter As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT")
            Dim DefaultExt As String = "*.txt"
            ' The dialog starts in the parent's remembered report folder. Cancel does nothing,
            ' while OK with an empty path beeps.
            Dim OP As frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(Titlebar, Filter, DefaultExt, MyParent.Bericht_Save_Path, "", 0, False)
            If OP.Result = Windows.Forms.DialogResult.OK Then
                If OP.Path = String.Empty Then
                    System.Media.SystemSounds.Hand.Play()
                    Return
                End If
                ' Written with the Windows-1252 encoding, and FileMode.Create overwrites an
                ' existing file. The writer's last path then becomes the new default folder and
                ' the last file.
                MyParent._Writer.SaveText(txtBericht.Text, OP.Path, System.IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                MyParent.Bericht_Save_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path
            End If
        Catch ex As Exception
            WriteError("Sub cmdSaveReport_Click", ex)
        End Try
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            ' With a selection, the optional document ID is appended only to the clipboard text.
            If Not txtBericht.SelectedText = String.Empty Then
                ' Selektion aktuell
                Dim guid As String = String.Empty
                If MyParent._Printer.UseGUID Then guid = vbNewLine & "Document ID : " & MyParent.WriteGUID("ReportWindowToClipboard", String.Empty)
                If txtBericht.SelectedText.Length > 0 Then Clipboard.SetText(txtBericht.SelectedText & guid)
                txtBericht.DeselectAll()
                Return
            End If
            If Not txtBericht.Text = String.Empty Then
                ' Ganzer Inhalt
                If MyParent._Printer.UseGUID Then
                    ' For the whole text, the ID line is appended to the text box itself, so each
                    ' such copy adds another ID line to the report.
                    txtBericht.Text &= vbNewLine & "Document ID : " & MyParent.WriteGUID("ReportWindowToClipboard", String.Empty)
                End If
                If txtBericht.Text.Length > 0 Then Clipboard.SetText(txtBericht.Text)
            End If
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    Private Sub cmdUndelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUndelete.Click
        ' Undelete clears the flags; FillList then rebuilds the grid and report from the scan
        ' data.
        Undelete()
        Me.FillList()
    End Sub

    ''' <summary>
    ''' Acts only on the kind selected by the radio buttons and clears Deleted on every element of
    ''' that array in the present scan, then resets the table and redraws the scan.
    ''' </summary>
    Private Sub Undelete()
        Try
            Dim PresScan As Integer = MyParent._Scan_Values.PresentScan
            With MyParent._Scans(PresScan)
                If rdbPeaks.Checked Then
                    If Not .Peaks Is Nothing Then
                        For i As Integer = 0 To .Peaks.GetUpperBound(0)
                            .Peaks(i).Deleted = False
                        Next
                    End If
                Else
                    If Not .Valleys Is Nothing Then
                        For i As Integer = 0 To .Valleys.GetUpperBound(0)
                            .Valleys(i).Deleted = False
                        Next
                    End If
                End If
            End With
            UndeleteTable()
        Catch ex As Exception
            WriteError("Sub Undelete", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Auch in der Tabelle "Undelete" durchführen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UndeleteTable()
        ' Resets each table row's flag and repaints the grid, then redraws the scan window only if
        ' it is open.
        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i).Item("Deleted") = False
                    Next
                    DGV1.Invalidate()
                    DGV1.Refresh()
                End If
            End If
            If Not MyParent._Scan_Fenster Is Nothing Then
                MyParent.DrawScan(1, -99)
            End If
        Catch ex As Exception
            WriteError("Sub UndeleteTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the scan window first if it is open. It switches to the protocol language for all
    ''' header texts and the scan report, and restores the form language only after the text is
    ''' built.
    ''' </summary>
    Private Sub FillReport()
        Try
            With MyParent
                Dim i As Integer = ._Scan_Values.PresentScan
                ' Initial capacity only; the builder still grows if the report is longer.
                Dim S As New Text.StringBuilder(20000)

                If Not MyParent._Scan_Fenster Is Nothing Then MyParent.DrawScan(1, -99)
                .SetProtocolLanguage()
                ' The general title always comes from scan 0, and the scan number is shown
                ' 1-based: PresentScan 2 prints as 3.
                S.Append(MyParent._lang.GetLangVal("frmExperiment", "GeneralTitle") & " " & ._Scans(0).GeneralExperimentTitle & vbNewLine)
                S.Append(MyParent._lang.GetLangVal("frmExperiment", "Label12") & " " & (i + 1).ToString(CI) & vbNewLine)

                S.Append(MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : " & ._Scans(i).ExperimentTitle & vbNewLine)   ' Scan's Experiment title
                S.Append(MyParent._lang.GetLangVal("General", "Bezeichnung") & " : " & ._Scans(i).SampleName & vbNewLine)       ' Probe
                S.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & ._Scans(i).SampleAmount & vbNewLine)     ' Probenmenge
                S.Append(MyParent._lang.GetLangVal("General", "ProbenNummer") & " " & ._Scans(i).SampleID & vbNewLine)          ' Probenummer
                ' An empty company on the scan falls back to the user's company name.
                If ._Scans(i).Company = String.Empty Then
                    S.Append(MyParent._lang.GetLangVal("Print", "S1Z5") & " " & ._MN_User.Company_Name & vbNewLine)             ' Firma
                Else
                    S.Append(MyParent._lang.GetLangVal("Print", "S1Z5") & " " & ._Scans(i).Company & vbNewLine)                 ' Firma
                End If

                S.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & Format(MyParent._Scans(i).DateStamp, ._Software.DateFormat) & vbNewLine)
                S.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & Format(MyParent._Scans(i).DateStamp, ._Software.TimeFormat) & vbNewLine)

                ' Type UV_VIS or NONE prints the UV/VIS device line; any other connection type
                ' prints the VIS line.
                If ._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or ._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                    S.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : QUARIRIA® UV/VIS" & vbNewLine)    ' UV/VIS
                Else ' VIS
                    S.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : QUARIRIA® VIS" & vbNewLine)       ' VIS
                End If
                S.Append(MyParent._lang.GetLangVal("Photometer", "SN") & " : " & ._Geraet.Seriennummer & vbNewLine)             ' Seriennummer

                S.Append(MyParent._lang.GetLangVal("frmScandaten", "Label4") & " : " & ._Scans(i).SampleComments & vbNewLine)      ' Kommentar
                S.Append(MyParent._lang.GetLangVal("General", "Dateiname") & " : " & ._Scans(i).PresentFileName & vbNewLine)

                ' The dilution line appears only for a factor above zero.
                If ._tData.ScanVerduennungsfaktor > 0 Then   ' Verdünnungsfaktor
                    S.Append(MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung") & " [1 + X] : " & ._tData.ScanVerduennungsfaktor.ToString(CI) & vbNewLine)
                End If

                S.Append(vbNewLine)

                ' The scan's Report is overwritten with a freshly generated scan report without
                ' the header; the text box shows header plus report.
                ._Scans(i).Report = MyParent.CreateScanReport(i).ToString
                S.Append(MyParent._Scans(i).Report)
                .SetFormLanguage()
                Me.txtBericht.Text = S.ToString
            End With
        Catch ex As Exception
            WriteError("Sub FillReport", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and refills the table with each non-deleted element, keeping its array index and a
    ''' running number from 0. Example: peaks 0 to 3 with peak 1 deleted give the rows (0,0), (2,1)
    ''' and (3,2). The grid columns are then configured and the report is rebuilt.
    ''' </summary>
    Private Sub FillList()
        Try
            IsSystem = True
            dt.Rows.Clear()

            With MyParent
                Dim RowIndex As Integer = -1
                Dim i As Integer = ._Scan_Values.PresentScan
                Dim Z As Integer
                Dim Row As System.Data.DataRow
                If rdbPeaks.Checked Then
                    ' Peaks
                    If Not ._Scans(i).Peaks Is Nothing Then
                        RowIndex = -1
                        For j As Integer = 0 To ._Scans(i).Peaks.GetUpperBound(0)
                            If ._Scans(i).Peaks(j).Deleted = False Then
                                Row = dt.NewRow
                                RowIndex = RowIndex + 1
                                Row.Item(0) = j
                                Row.Item(1) = RowIndex
                                Row.Item(2) = ._Scans(i).Peaks(j).MaximumXValue
                                Row.Item(3) = False
                                dt.Rows.Add(Row)
                            End If
                        Next
                    End If
                Else
                    ' Valleys
                    If Not ._Scans(i).Valleys Is Nothing Then
                        Z = -1
                        For j As Integer = 0 To ._Scans(i).Valleys.GetUpperBound(0)
                            If ._Scans(i).Valleys(j).Deleted = False Then
                                Row = dt.NewRow
                                Z = Z + 1
                                Row.Item(0) = j
                                Row.Item(1) = Z
                                Row.Item(2) = ._Scans(i).Valleys(j).MinimumXValue
                                Row.Item(3) = False
                                dt.Rows.Add(Row)
                            End If
                        Next
                    End If
                End If
                ' Rebinding regenerates the grid columns from the view, so the column setup below
                ' must follow it.
                DGV1.DataSource = dv
                DGV1.Invalidate()

                ' The array index stays hidden; only the DEL column is editable.
                DGV1.Columns(0).Visible = False
                DGV1.Columns(1).Visible = True
                DGV1.Columns(2).Visible = True
                DGV1.Columns(3).Visible = True

                DGV1.Columns(1).ReadOnly = True
                DGV1.Columns(2).ReadOnly = True
                DGV1.Columns(3).ReadOnly = False
                DGV1.RowHeadersVisible = False
                DGV1.AllowUserToAddRows = False
                DGV1.AllowUserToDeleteRows = False
                DGV1.AllowDrop = False

                DGV1.Columns(1).HeaderText = "No."
                DGV1.Columns(2).HeaderText = "WL nm"
                DGV1.Columns(3).HeaderText = "DEL"

                DGV1.Columns(1).Width = 40
                DGV1.Columns(2).Width = 60
                DGV1.Columns(3).Width = 60
            End With

            Me.FillReport()

            DGV1.Refresh()
        Catch ex As Exception
            WriteError("Sub FillList", ex)
        End Try
        ' Reset outside the Try, so a failed refill does not leave the grid handler muted.
        IsSystem = False
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Acts only after activation, outside a refill, and for a real row in the DEL column. The
    ''' DataRow is taken from the view before committing because, once Deleted is True, the filter
    ''' removes the row and view positions shift. The edit is committed at once so the tick reaches
    ''' the DataRow without waiting for the cell to lose focus.
    ''' </summary>
    Private Sub DGV1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV1.CurrentCellDirtyStateChanged
        If IsLoaded = False Then Return
        If IsSystem = True Then Return
        Dim Cell As System.Windows.Forms.DataGridViewCell = Me.DGV1.CurrentCell
        Try
            If Cell.ColumnIndex = 3 And Cell.RowIndex > -1 Then
                If Me.DGV1.IsCurrentCellDirty Then
                    Dim Row As DataRow = dv.Item(Cell.RowIndex).Row
                    LastIndex = CInt(Row.Item(0))
                    DGV1.Invalidate()
                    DGV1.CommitEdit(Windows.Forms.DataGridViewDataErrorContexts.Commit)
                    DGV1.EndEdit()

                    ' Only a True flag is written back, at the array position stored in the Index
                    ' column, and the report is then rebuilt.
                    Dim IsDeleted As Boolean = CBool(Row.Item(3))
                    If IsDeleted Then
                        With MyParent
                            Dim ind As Integer = ._Scan_Values.PresentScan
                            Dim REIH As Integer = CInt(Row(0))
                            If rdbPeaks.Checked Then
                                If Not ._Scans(ind).Peaks Is Nothing Then
                                    ._Scans(ind).Peaks(REIH).Deleted = True
                                End If
                            Else
                                If Not ._Scans(ind).Valleys Is Nothing Then
                                    ._Scans(ind).Valleys(REIH).Deleted = True
                                End If
                            End If
                            Me.FillReport()
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CurrentCellDirtyStateChanged", ex)
        Finally
            ' Clears only the local reference; the grid's current cell is unaffected.
            Cell = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A switch raises CheckedChanged on both buttons, so undelete and refill may run twice; each
    ''' pass acts on whichever kind is checked then. Switching discards all deletions of that kind.
    ''' </summary>
    Private Sub rdbValleys_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbValleys.CheckedChanged
        If Not IsLoaded Then Return
        Me.Undelete()
        Me.FillList()
    End Sub

    ''' <summary>
    ''' Same handling as for valleys: before activation nothing happens; afterwards every deletion
    ''' of the checked kind is cleared and the list and report are rebuilt.
    ''' </summary>
    Private Sub rdbPeaks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbPeaks.CheckedChanged
        If Not IsLoaded Then Return
        Me.Undelete()
        Me.FillList()
    End Sub

#End Region

End Class
