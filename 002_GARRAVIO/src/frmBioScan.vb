' Builds a nucleic-acid absorbance table from the parent window's scans and turns it into a
' protocol for printing, the clipboard or office export. Load fills a DataTable bound to Grid1
' with one row per scan covering 230 to 320 nm, reading A230, A260, A280 and a blank wavelength
' through GetIndex. The sample-type and lid-factor lists then set PresentFactor and
' PresentLidFactor, and CalculateTable and CalculateTable2 derive the concentration column from
' them. Edits to Lamda, or a double-click on the blank header, re-read single points from the
' scans and recompute. Grid row and column indices are assumed equal to the table's, and the
' IsActivated and LoadIsReady flags keep handlers idle until setup has finished.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.Globalization
Imports System.ComponentModel

''' <summary>
''' Holds the table state and the factor settings shared by every handler below. SetMyParent must be
''' assigned before the form loads, because Load, ReadScans and most other members dereference
''' MyParent without a check.
''' </summary>
Friend Class frmBioScan
    ''' <summary>
    ''' Owning window that supplies the scans, language strings, user, printer and office helpers;
    ''' it stays Nothing until SetMyParent is assigned.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' ds wraps dt, which Grid1 is bound to. dr is a scratch row reused by many methods, so no
    ''' method may rely on its value after calling another.
    ''' </summary>
    Private ds As DataSet = Nothing
    Private dt As DataTable = Nothing
    Private dr As DataRow = Nothing
    ''' <summary>
    ''' Rebuilt by MakeDataSet on every export and handed to MyParent.SaveOfficeTable.
    ''' </summary>
    Private nds As DataSet = Nothing
    Private ndt As DataTable = Nothing
    ''' <summary>
    ''' Invariant culture keeps the decimal separator in generated text independent of the user's
    ''' regional settings.
    ''' </summary>
    Private CI As CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Sample-type multiplier that CalculateTable writes into column 10 of every row; the default
    ''' of 1.0 matches the "other" choice.
    ''' </summary>
    Private PresentFactor As Double = 1.0
    ''' <summary>
    ''' Default of 10 matches lstFactor index 1, which Load selects, so the initial value and the
    ''' list agree.
    ''' </summary>
    Private PresentLidFactor As Double = 10.0
    ''' <summary>
    ''' Becomes True only at the end of Load; the grid handlers ignore events until then, so data
    ''' binding and column setup trigger no recalculation.
    ''' </summary>
    Private LoadIsReady As Boolean = False
    ''' <summary>
    ''' Page counter for PrintPage; it is reset to 0 before each print and again at EndPrint.
    ''' </summary>
    Private Seite As Int32 = 0
    Private Protokoll As String = String.Empty
    ''' <summary>
    ''' Print column widths filled as a side effect of GetGridString; PrintPage reads them only
    ''' after calling it.
    ''' </summary>
    Private Cellwidth() As Integer = Nothing
    ''' <summary>
    ''' Blank-correction wavelength in nm; SetNewZERO can move it within 280 to 340.
    ''' </summary>
    Private ZeroWL As Integer = 320
    ''' <summary>
    ''' Set in Shown. The list and checkbox handlers do nothing before it, so the selection Load
    ''' makes on lstFactor does not run CalculateTable on a half-built form.
    ''' </summary>
    Private IsActivated As Boolean = False

#Region "Clean Up"
    ''' <summary>
    ''' Releases the form through Dispose(True) and skips finalization; any exception is swallowed,
    ''' so disposing never throws to the caller.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the protocol first, while the grid and MyParent are still available, and passes it to
    ''' MyParent.SaveOriginal with slot 3 only when MyParent.CountBreak returns more than 2.
    ''' Afterwards it disposes both data sets and resets every field.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Protokoll = String.Empty
            Protokoll = GetProtocolText.Trim
            If Protokoll <> String.Empty Then
                If Protokoll.EndsWith(vbCrLf, StringComparison.Ordinal) Then
                    Protokoll = Protokoll.Substring(0, Protokoll.Length - 2)
                    Protokoll = Protokoll.Trim
                End If
                If MyParent.CountBreak(Protokoll) > 2 Then
                    MyParent.SaveOriginal(Protokoll, 3)
                End If
            End If
            dr = Nothing
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            Application.UseWaitCursor = False
            If ndt IsNot Nothing Then
                ndt.Dispose()
                ndt = Nothing
            End If
            If nds IsNot Nothing Then
                nds.Dispose()
                nds = Nothing
            End If
            Cellwidth = Nothing
            Cellwidth = Nothing
            CI = Nothing
            ' From here on, WriteError's call on MyParent fails and is swallowed, so any later
            ' error in this method is not reported.
            MyParent = Nothing
            PresentFactor = 0
            PresentLidFactor = 0
            LoadIsReady = False
            Seite = 0
            Protokoll = String.Empty
            Protokoll = Nothing
            ZeroWL = 0
            IsActivated = False
        Catch ex As Exception
            WriteError("Sub Cleanup", ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shown fires after Load has finished, so the handlers gated on IsActivated start reacting
    ''' only to user actions.
    ''' </summary>
    Private Sub frmBioScan_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsActivated = True
    End Sub
    Friend Sub New()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Must be assigned before the form is shown, because Load reads the scans and settings through
    ''' MyParent.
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
    ''' Prefixes the form name and caller to the exception text. A failure while reporting is
    ''' swallowed, so error handling never raises a second exception.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim myMessage As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(myMessage, e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The lists are filled and lstFactor is set to index 1 before InitializeDataTable and
    ''' ReadScans, because CreateDataRow copies lstFactor's text into each row's LidFactor column.
    ''' LoadIsReady is set only after the rows exist.
    ''' </summary>
    Private Sub frmBioScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Width = 925
            Me.Height = 450
            ' Adds 12 pixels of height when MyParent.Runs_On_Vista is False.
            If MyParent.Runs_On_Vista = False Then
                Me.Height += 12
            End If
            If MyParent._Office_Applications.HasOpenOffice Or MyParent._Office_Applications.HasLibreOffice Then cmdOpenOffice.Enabled = True
            Grid1.Width = 880
            Grid1.Height = 270
            chkRaw.Checked = True
            chkZero320.Checked = False
            lstProbe.Items.Add("ss-DNA")
            lstProbe.Items.Add("ds-DNA")
            lstProbe.Items.Add("ss-RNA")
            lstProbe.Items.Add("other")
            ' The sample type starts unselected, so PresentFactor stays at 1 and every
            ' concentration stays 0 until the user picks a type.
            lstProbe.SelectedIndex = -1
            lstProbe.Text = String.Empty
            lstFactor.Items.Add("1")
            lstFactor.Items.Add("10")
            lstFactor.Items.Add("50")
            lstFactor.Items.Add("other")
            lstFactor.SelectedIndex = 1
            InitializeDataTable()
            ReadScans()
            LoadIsReady = True
            ' Output buttons stay disabled until lstProbe's handler enables them for sample types
            ' 0 to 2, which also overrides the OpenOffice enabling above.
            cmdExcel.Enabled = False
            cmdPrint.Enabled = False
            cmdCopy.Enabled = False
            cmdOpenOffice.Enabled = False
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Set_Text()
            ' Setting minimum and maximum to the same size fixes the window size.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub frmBioScan_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only the window title comes from the language table; the other captions are fixed English.
    ''' The checkbox caption includes ZeroWL and is rebuilt the same way by SetNewZERO.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("frmBioScan", "Me.Text")
            Label1.Text = "Sample type"
            Label2.Text = "Lid factor"
            chkRaw.Text = "use raw data"
            chkZero320.Text = "blank correction (A" & ZeroWL.ToString(CI).Trim & ")"
            ToolTip1.SetToolTip(cmdNeuLaden, "Reloads scan data from scan window")
            ToolTip1.SetToolTip(cmdExcel, "Opens MS EXCEL and writes protocol to worksheet")
            ToolTip1.SetToolTip(cmdOpenOffice, "Opens OpenOffice and writes protocol to scalc")
            ToolTip1.SetToolTip(cmdCopy, "Copies the protocol to the clipboard")
            ToolTip1.SetToolTip(cmdPrint, "Prints the protocol" & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdAbbrechen, "Closes this window")
            ToolTip1.SetToolTip(lstProbe, "Sets the sample's factor")
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Walks every scan and adds a row only for scans whose range starts at or below 230 and ends
    ''' at or above 320; other scans are skipped without notice. A row holds the readings at 230,
    ''' 260, 280 and ZeroWL.
    ''' </summary>
    Private Sub ReadScans()
        Try
            Dim Found As Boolean = False
            Dim Custom_Date_Value, Custom_Time_Value As String
            Dim Lower_X_Value, Higher_X_Value As Integer
            Dim i As Integer
            Dim ID As String
            Dim A230, A260, A280, A320 As Double
            Dim IND230, IND260, IND280, IND320 As Integer
            For i = 0 To MyParent._Scans.GetUpperBound(0)
                ID = MyParent._Scans(i).SampleName
                Custom_Date_Value = Format(MyParent._Scans(i).DateStamp, MyParent._Software.DateFormat)
                Custom_Time_Value = Format(MyParent._Scans(i).DateStamp, MyParent._Software.TimeFormat)
                Lower_X_Value = CInt(MyParent._Scans(i).Minimum_X_Value)
                Higher_X_Value = CInt(MyParent._Scans(i).Maximum_X_Value)
                ' For a scan that starts at 220 and ZeroWL = 320, the indices are 100, 400, 600
                ' and 1000.
                IND230 = GetIndex(Lower_X_Value, 230)
                IND260 = GetIndex(Lower_X_Value, 260)
                IND280 = GetIndex(Lower_X_Value, 280)
                IND320 = GetIndex(Lower_X_Value, ZeroWL)
                ' -99 marks an unread value. The values are only used inside the range test, so no
                ' row ever carries the marker.
                A230 = -99 : A260 = -99 : A280 = -99 : A320 = -99
                ' The upper bound tested is a fixed 320, independent of the current ZeroWL.
                If Lower_X_Value <= 230 And Higher_X_Value >= 320 Then
                    ' chkRaw selects the EPoint array, otherwise GPoint. Toggling it reloads the
                    ' table through NeuLaden.
                    If chkRaw.Checked Then
                        A230 = MyParent._Scans(i).EPoint(IND230)
                        A260 = MyParent._Scans(i).EPoint(IND260)
                        A280 = MyParent._Scans(i).EPoint(IND280)
                        A320 = MyParent._Scans(i).EPoint(IND320)
                    Else
                        A230 = MyParent._Scans(i).GPoint(IND230)
                        A260 = MyParent._Scans(i).GPoint(IND260)
                        A280 = MyParent._Scans(i).GPoint(IND280)
                        A320 = MyParent._Scans(i).GPoint(IND320)
                    End If
                    Found = True
                    ' Lamda is 230, so the row's AL (the reading at Lamda) gets the 230 nm value.
                    CreateDataRow(ID, Custom_Date_Value, Custom_Time_Value, A260, A280, 230, A230, A320, i)
                End If
            Next i
            ' Shown only when no scan met the range test, leaving the table empty.
            If Not Found Then
                Dim sMessage As String = MyParent._lang.GetLangVal("frmBioScan", "NotFound")
                MessageBox.Show(sMessage, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            WriteError("Sub ReadScans", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recreates ds and dt on every call (Load and NeuLaden), discarding old rows. Grid1
    ''' auto-generates its columns in the table's order, so the numeric indices used throughout (6 =
    ''' A260, 10 = Factor, 11 = Lamda, 13 = blank, 14 = LidFactor, 16 = ScanIndex) depend on this
    ''' order.
    ''' </summary>
    Private Sub InitializeDataTable()
        Try
            ' Column name for the blank reading, e.g. "A320" for the default ZeroWL.
            Dim st As String = "A" & ZeroWL.ToString(CI).Trim
            ds = New DataSet
            ds.Locale = CI
            ds.Clear()
            dt = New DataTable
            dt.Locale = CI
            dt.Clear()
            dt.Columns.Add("Index", System.Type.GetType("System.Int32"))
            dt.Columns.Add("Sample_ID", System.Type.GetType("System.String"))
            dt.Columns.Add("User_ID", System.Type.GetType("System.String"))
            dt.Columns.Add("Date", System.Type.GetType("System.String"))
            dt.Columns.Add("Time", System.Type.GetType("System.String"))
            dt.Columns.Add("conc", System.Type.GetType("System.Double"))
            dt.Columns.Add("A260", System.Type.GetType("System.Double"))
            dt.Columns.Add("A280", System.Type.GetType("System.Double"))
            dt.Columns.Add("A260_A280", System.Type.GetType("System.Double"))
            dt.Columns.Add("A260_A230", System.Type.GetType("System.Double"))
            dt.Columns.Add("Factor", System.Type.GetType("System.Double"))
            dt.Columns.Add("Lamda", System.Type.GetType("System.Int32"))
            dt.Columns.Add("ALamda", System.Type.GetType("System.Double"))
            ' The column name is fixed here; SetNewZERO later changes only the header text, not
            ' this name.
            dt.Columns.Add(st, System.Type.GetType("System.Double"))
            dt.Columns.Add("LidFactor", System.Type.GetType("System.Double"))
            dt.Columns.Add("SmoothFactor", System.Type.GetType("System.Double"))
            dt.Columns.Add("ScanIndex", System.Type.GetType("System.Int32"))
            ds.Tables.Add(dt)
            ' Binding comes after the columns are defined, so Grid1.Columns(0) to (16) exist for
            ' the width and header settings below.
            Grid1.DataSource = dt
            Grid1.AllowUserToAddRows = False
            Grid1.AllowUserToDeleteRows = False
            Grid1.MultiSelect = False
            Grid1.AllowUserToOrderColumns = False
            Grid1.AllowUserToResizeColumns = True
            Grid1.ReadOnly = False
            Grid1.ScrollBars = ScrollBars.Both
            ' These widths also drive the printed layout, since GetGridString derives Cellwidth
            ' from them.
            Grid1.Columns(0).Width = 45
            Grid1.Columns(1).Width = 170
            Grid1.Columns(2).Width = 130
            Grid1.Columns(3).Width = 90
            Grid1.Columns(4).Width = 70
            Grid1.Columns(5).Width = 70
            Grid1.Columns(6).Width = 60
            Grid1.Columns(7).Width = 60
            Grid1.Columns(8).Width = 90
            Grid1.Columns(9).Width = 90
            Grid1.Columns(10).Width = 60
            Grid1.Columns(11).Width = 60
            Grid1.Columns(12).Width = 80
            Grid1.Columns(13).Width = 80
            Grid1.Columns(14).Width = 80
            Grid1.Columns(15).Width = 80
            ' Only Sample ID (1) and Lamda (11) are editable here. Factor (10) and LidFactor (14)
            ' are unlocked by the list handlers when "other" is chosen.
            Grid1.Columns(0).ReadOnly = True
            Grid1.Columns(1).ReadOnly = False
            Grid1.Columns(2).ReadOnly = True
            Grid1.Columns(3).ReadOnly = True
            Grid1.Columns(4).ReadOnly = True
            Grid1.Columns(5).ReadOnly = True
            Grid1.Columns(6).ReadOnly = True
            Grid1.Columns(7).ReadOnly = True
            Grid1.Columns(8).ReadOnly = True
            Grid1.Columns(9).ReadOnly = True
            Grid1.Columns(10).ReadOnly = True
            Grid1.Columns(11).ReadOnly = False
            Grid1.Columns(12).ReadOnly = True
            Grid1.Columns(13).ReadOnly = True
            Grid1.Columns(14).ReadOnly = True
            Grid1.Columns(15).ReadOnly = True
            Grid1.Columns(16).ReadOnly = True
            ' ScanIndex is hidden but kept so that each row can be traced back to its scan in
            ' MyParent._Scans; MakeDataSet skips invisible columns.
            Grid1.Columns(16).Visible = False
            Grid1.Columns(0).HeaderText = "No."
            Grid1.Columns(1).HeaderText = "Sample ID"
            Grid1.Columns(2).HeaderText = "User ID"
            Grid1.Columns(3).HeaderText = "Date"
            Grid1.Columns(4).HeaderText = "Time"
            Grid1.Columns(5).HeaderText = "c [ng/µl]"
            Grid1.Columns(6).HeaderText = "A260"
            Grid1.Columns(7).HeaderText = "A280"
            Grid1.Columns(8).HeaderText = "A260/A280"
            Grid1.Columns(9).HeaderText = "A260/A230"
            Grid1.Columns(10).HeaderText = "Factor"
            Grid1.Columns(11).HeaderText = "Lamda"
            Grid1.Columns(12).HeaderText = "A(Lamda)"
            Grid1.Columns(13).HeaderText = st
            Grid1.Columns(14).HeaderText = "Lid f."
            Grid1.Columns(15).HeaderText = "Smooth f."
            ' Disabling sorting keeps the grid row order equal to dt's row order, which
            ' SetNewLambda and the value-changed handler rely on when they use one index for both.
            For i As Integer = 0 To Grid1.Columns.Count - 1
                Grid1.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
            WriteError("Sub InitializeDataTable", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one row with concentration 0 and factor 1 until CalculateTable runs. Column 8 is
    ''' A260/A280 and column 9 is A260/AL; for example, A260 = 0.8, A280 = 0.4 and AL = 0.4 give 2.0
    ''' and 2.0.
    ''' </summary>
    Private Sub CreateDataRow(ByVal ID As String, ByVal sDate As String, ByVal sTime As String, ByVal A260 As Double, ByVal A280 As Double, ByVal L As Integer, ByVal AL As Double, ByVal A320 As Double, ByVal ScanIndex As Integer)
        Try
            dr = dt.NewRow
            ' One-based numbering taken from the count before the add, so the first row gets 1.
            dr(0) = dt.Rows.Count + 1
            dr(1) = ID
            dr(2) = MyParent._MN_User.User_Name
            dr(3) = sDate
            dr(4) = sTime
            dr(5) = 0
            dr(6) = Math.Round(A260, 3)
            dr(7) = Math.Round(A280, 3)
            dr(8) = Math.Round((A260 / A280), 3)
            dr(9) = Math.Round((A260 / AL), 3)
            dr(10) = Math.Round(1, 3)
            dr(11) = L
            dr(12) = Math.Round(AL, 3)
            dr(13) = Math.Round(A320, 3)
            ' Val reads the leading number of the list text, so "10" gives 10 and "other" gives 0.
            dr(14) = Val(lstFactor.Text.Trim)
            dr(15) = MyParent._Scans(ScanIndex).Smooth_Factor
            ' Position in MyParent._Scans, used by SetNewLambda and SetNewZERO to re-read points
            ' for this row.
            dr(16) = ScanIndex
            dt.Rows.Add(dr)
        Catch ex As Exception
            WriteError("Sub CreateDataRow", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the current factors into every row, overwriting any value typed into columns 10 or
    ''' 14, and then recomputes the concentrations.
    ''' </summary>
    Private Sub CalculateTable()
        Try
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                dr(10) = Math.Round(PresentFactor, 3) 'Factor
                dr(14) = Math.Round(PresentLidFactor, 3) 'LidFaktor
            Next
            CalculateTable2()
        Catch ex As Exception
            WriteError("Sub CalculateTable", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Concentration = (A260 − blank) × Factor × LidFactor when blank correction is checked,
    ''' otherwise A260 × Factor × LidFactor. For example, 0.512, 0.012, 50 and 10 give 250.00
    ''' corrected and 256.00 uncorrected. The factors are read from each row, so per-row edits in
    ''' "other" mode count here.
    ''' </summary>
    Private Sub CalculateTable2()
        Try
            Dim i As Integer
            Dim value As Double
            For i = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                value = 0
                If chkZero320.Checked Then
                    value = (CDbl(dr(6)) - CDbl(dr(13))) * CDbl(dr(10)) * CDbl(dr(14))
                Else
                    value = CDbl(dr(6)) * CDbl(dr(10)) * CDbl(dr(14))
                End If
                ' Rounded to two decimals, matching the "0.00" print format.
                dr(5) = Math.Round(value, 2)
            Next
        Catch ex As Exception
            WriteError("Sub CalculateTable2", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a wavelength into an index into the scan's point arrays. The index grows by ten per
    ''' nanometre (the 0.1 nm grid of clsScanNormalizer) counted from the scan's first wavelength,
    ''' e.g. start 200 and wert 260 give 10 * 60 = 600. Every EPoint/GPoint lookup in this form goes
    ''' through here, so all of them share this spacing.
    ''' </summary>
    Private Shared Function GetIndex(ByVal start As Integer, ByVal wert As Integer) As Integer
        Return 10 * (wert - start)
    End Function
    ''' <summary>
    ''' Builds a semicolon-separated protocol: header lines, settings, a header row, one line per
    ''' grid row and an optional document ID. SetFormLanguage sits after the Try, so the form
    ''' language is restored even if building fails; in that case the text appended so far is
    ''' returned.
    ''' </summary>
    Private Function GetProtocolText() As String
        Dim sb As New StringBuilder(5000)
        Dim i, j As Integer
        Try
            MyParent.SetProtocolLanguage()
            ' A customer header is used when Z1L is non-empty; otherwise the lines come from the
            ' language table.
            If MyParent._Customer.Z1L <> String.Empty Then
                sb.Append(MyParent._Customer.Z1L & "   " & MyParent._Customer.Z1R & vbCrLf)
                sb.Append(MyParent._Customer.Z2 & vbCrLf)
                sb.Append(MyParent._Customer.Z3 & vbCrLf)
            Else
                sb.Append(MyParent._lang.GetLangVal("PR", "Firma1") & "   " & MyParent._lang.GetLangVal("PR", "Firma2") & vbCrLf)
                sb.Append(MyParent._lang.GetLangVal("PR", "Firma3") & vbCrLf)
                sb.Append(MyParent._lang.GetLangVal("General", "Companyemail") & vbCrLf)
            End If
            ' Title and smooth factor come from the first scan only, so MyParent._Scans(0) must
            ' exist.
            sb.Append("Bioanalysis Scan : " & MyParent._Scans(0).ExperimentTitle & vbCrLf)
            sb.Append("Method : " & lstProbe.Text & vbCrLf)
            sb.Append("Date : " & MyParent.Get_Date_String & vbCrLf)
            sb.Append("Time : " & MyParent.Get_Time_String & vbCrLf)
            sb.Append("Lid Factor : " & Math.Round(PresentLidFactor, 3).ToString(CI) & vbCrLf)
            If Not chkRaw.Checked Then
                sb.Append("Smooth Factor : " & MyParent._Scans(0).Smooth_Factor.ToString(CI) & vbCrLf)
            End If
            If chkZero320.Checked Then
                ' Appended without a line end; the two line ends below separate the settings from
                ' the table.
                sb.Append("ZERO correction A(" & ZeroWL.ToString(CI).Trim & ") : yes)")
            End If
            sb.Append(vbCrLf & vbCrLf)
            sb.Append(Grid1.Columns(0).HeaderText)
            ' With 17 columns, Count − 3 stops at index 14, leaving out "Smooth f." and the hidden
            ' ScanIndex.
            For j = 1 To Grid1.Columns.Count - 3
                sb.Append(";" & Grid1.Columns(j).HeaderText)
            Next
            sb.Append(vbCrLf)
            For i = 0 To Grid1.Rows.Count - 1
                ' Value.ToString needs a non-null cell value; CreateDataRow fills every column.
                sb.Append(Grid1.Rows(i).Cells(0).Value.ToString)
                For j = 1 To Grid1.Columns.Count - 3
                    sb.Append(";" & Grid1.Rows(i).Cells(j).Value.ToString)
                Next
                sb.Append(vbCrLf)
            Next
            If MyParent._Printer.UseGUID Then
                sb.Append(vbCrLf)
                sb.Append(vbCrLf & "Document ID : " & MyParent.WriteGUID("BioScanToClipboard", MyParent._Scans(0).ExperimentTitle))
            End If
        Catch ex As Exception
            WriteError("Function GetProtocolText", ex)
        End Try
        MyParent.SetFormLanguage()
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns one grid row as strings, or the header texts when Row is −1. As a side effect it
    ''' refills Cellwidth with 95% of each screen width. Sample ID is narrowed further: 170 → 162 →
    ''' 92. On error it returns two empty strings.
    ''' </summary>
    Private Function GetGridString(ByVal Row As Integer) As String()
        Dim data() As String
        Dim i, j As Integer
        Try
            ReDim data(Grid1.Columns.Count - 1)
            ReDim Cellwidth(Grid1.Columns.Count - 1)
            Cellwidth.Initialize()
            If Row = -1 Then
                For i = 0 To Grid1.Columns.Count - 1
                    data(i) = Grid1.Columns(i).HeaderText
                    Cellwidth(i) = CInt(Grid1.Columns(i).Width * 0.95)
                Next
            Else
                For j = 0 To Grid1.Columns.Count - 1
                    data(j) = Grid1.Rows(Row).Cells(j).Value.ToString
                    Cellwidth(j) = CInt(Grid1.Columns(j).Width * 0.95)
                    ' Concentration gets two decimals, columns 6 to 8 and A(Lamda) get three, and
                    ' every other column uses its default ToString.
                    If j = 5 Then
                        data(j) = Format(Grid1.Rows(Row).Cells(j).Value, "0.00")
                    End If
                    If j > 5 And j < 9 Then
                        data(j) = Format(Grid1.Rows(Row).Cells(j).Value, "0.000")
                    End If
                    If j = 12 Then
                        data(j) = Format(Grid1.Rows(Row).Cells(j).Value, "0.000")
                    End If
                Next
            End If
            Cellwidth(1) = CInt(Cellwidth(1) * 0.57)
            Return data
        Catch ex As Exception
            WriteError("Function GetGridString, Row = " & Row.ToString(CI), ex)
            Return New String() {String.Empty, String.Empty}
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the table from the scans, keeping both list selections. Setting lstProbe to −1 and
    ''' back makes its handler fire again after the reload (when a type was selected), reapplying
    ''' PresentFactor and the Factor column lock. The final CalculateTable applies both factors to
    ''' the new rows.
    ''' </summary>
    Private Sub NeuLaden()
        Dim ProbeIndex As Integer = lstProbe.SelectedIndex
        Dim FactorIndex As Integer = lstFactor.SelectedIndex
        lstProbe.SelectedIndex = -1
        InitializeDataTable()
        ReadScans()
        lstProbe.SelectedIndex = ProbeIndex
        lstFactor.SelectedIndex = FactorIndex
        CalculateTable()
    End Sub
    ''' <summary>
    ''' Re-reads the absorbance at the row's edited Lamda from that row's own scan (column 16) and
    ''' updates A(Lamda) and the ratio in column 9. For example, a scan starting at 200 with L = 240
    ''' gives index 400; A260 = 0.6 and A240 = 0.3 give 2.0. A Lamda outside the scan is reset to
    ''' 230, which raises CellValueChanged again.
    ''' </summary>
    Private Sub SetNewLambda(ByVal RowIndex As Integer)
        Try
            Dim a260, ALamda As Double
            Dim nr As Integer = CInt(dt.Rows(RowIndex)(16))
            Dim low As Integer = CInt(MyParent._Scans(nr).Minimum_X_Value)
            Dim L, INDL As Integer
            L = -99 : INDL = -99 : ALamda = -99!
            L = CInt(dt.Rows(RowIndex)(11)) 'Lamda
            If L < low Or L > CInt(MyParent._Scans(nr).Maximum_X_Value) Then
                Grid1.Rows(RowIndex).Cells(11).Value = 230
                Exit Sub
            End If
            a260 = CDbl(dt.Rows(RowIndex)(6)) 'A 260
            INDL = GetIndex(low, L)
            If chkRaw.Checked Then
                ALamda = MyParent._Scans(nr).EPoint(INDL)
            Else
                ALamda = MyParent._Scans(nr).GPoint(INDL)
            End If
            a260 = a260 / ALamda
            dt.Rows(RowIndex)(11) = L 'Lamda
            dt.Rows(RowIndex)(12) = Math.Round(ALamda, 3) 'A (Lamda)
            dt.Rows(RowIndex)(9) = Math.Round(a260, 3) 'A 260/A(L)
            ' The ratio header turns generic once any row uses another wavelength; CheckGridTitle
            ' puts back "A260/A230" when all rows are at 230 again.
            Grid1.Columns(9).HeaderText = "A260/A(L)"
            CheckGridTitle()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub SetNewLambda, RowIndex = " & RowIndex.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a new blank wavelength (default 320) and accepts 280 to 340 inclusive, and only if
    ''' every row's scan reaches it; otherwise it beeps and changes nothing. It then updates ZeroWL,
    ''' the checkbox caption and header 13, re-reads column 13 for each row and recomputes the
    ''' concentrations.
    ''' </summary>
    Private Sub SetNewZERO()
        Try
            Dim zwert As Double
            Dim neu As Integer
            Dim Caption As String = "ZERO Absorption(" & Grid1.Columns(13).HeaderText & ")"
            Dim eingabe As String = String.Empty
            Using myBox As New clsTopMostInputBox
                myBox.SetMyParent = MyParent
                eingabe = myBox.Show(Caption, "Bio-Scan Set new ZERO", "320").Trim
            End Using
            ' Val plus CInt rounds decimals, so "315.6" gives 316; text with no leading number
            ' gives 0, which the range check rejects.
            Dim value As Integer = CInt(Val(eingabe))
            Dim nr, low, INDL As Integer
            nr = -99 : INDL = -99 : zwert = -99! : low = -99
            If value < 280 Or value > 340 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' All rows are validated before anything changes, so a rejected value leaves every row
            ' on the old wavelength.
            For i As Integer = 0 To dt.Rows.Count - 1
                If CInt(MyParent._Scans(CInt(dt.Rows(i)(16))).Maximum_X_Value) < value Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
            Next
            ZeroWL = value
            chkZero320.Text = "blank correction (A" & ZeroWL.ToString(CI).Trim & ")"
            Grid1.Columns(13).HeaderText = "A" & value.ToString(CI).Trim
            For i As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                nr = CInt(dr(16)) 'Index ScanWerte
                low = CInt(MyParent._Scans(nr).Minimum_X_Value)
                INDL = GetIndex(low, value)
                If chkRaw.Checked Then
                    zwert = MyParent._Scans(nr).EPoint(INDL)
                Else
                    zwert = MyParent._Scans(nr).GPoint(INDL)
                End If
                dr(13) = Math.Round(zwert, 3)
            Next
            ' Uses CalculateTable2 rather than CalculateTable, so factors already in the rows,
            ' including manual edits, are kept.
            CalculateTable2()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub SetNewZERO", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the rows whose Lamda is 230 and restores the A260/A230 header only when all rows
    ''' match. An empty table also matches, because 0 equals 0.
    ''' </summary>
    Private Sub CheckGridTitle()
        Try
            Dim zaehler As Integer = 0
            For i As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                If CInt(dr(11)) = 230 Then zaehler += 1
            Next
            If zaehler = dt.Rows.Count Then
                Grid1.Columns(9).HeaderText = "A260/A230"
            End If
        Catch ex As Exception
            WriteError("Sub CheckGridTitle", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first row with an empty Sample ID, or −99 when all are filled or
    ''' when an error occurs.
    ''' </summary>
    Private Function CheckEmptyFields() As Integer
        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                If dr(1).ToString = String.Empty Then Return i
            Next
        Catch ex As Exception
            WriteError("Function CheckEmptyFields", ex)
        End Try
        Return -99
    End Function
    ''' <summary>
    ''' Selects the empty Sample ID cell so the user sees which row blocks output; callers beep and
    ''' abort on False.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Try
            Dim Check As Integer = CheckEmptyFields()
            If Check > -1 Then
                Grid1.Rows(Check).Cells(1).Selected = True
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteError("Function CheckFields", ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Maps the sample type to its multiplier and unlocks the Factor column only for "other".
    ''' CalculateTable then writes PresentFactor into every row, so switching back to a listed type
    ''' discards typed factors. NeuLaden's reset to −1 also lands in the Else branch.
    ''' </summary>
    Private Sub lstProbe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProbe.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub
            Select Case lstProbe.SelectedIndex
                Case 0 'ss-DNA
                    PresentFactor = 37.04
                    Grid1.Columns(10).ReadOnly = True
                Case 1 'ds-DNA
                    PresentFactor = 50.0
                    Grid1.Columns(10).ReadOnly = True
                Case 2 'ss-RNA
                    PresentFactor = 40.0
                    Grid1.Columns(10).ReadOnly = True
                Case Else 'other
                    PresentFactor = 1.0
                    Grid1.Columns(10).ReadOnly = False
            End Select
            CalculateTable()
            ' Output buttons are enabled only for types 0 to 2; "other" or no selection leaves
            ' them as they are.
            If lstProbe.SelectedIndex > -1 And lstProbe.SelectedIndex < 3 Then
                MyParent.CheckOfficeButton(cmdExcel, True)
                MyParent.CheckOfficeButton(cmdOpenOffice, False)
                cmdPrint.Enabled = True
                cmdCopy.Enabled = True
            End If
        Catch ex As Exception
            WriteError("Sub lstProbe_SelectedIndexChanged", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the lid factor: fixed values for indices 0 to 2, and an editable LidFactor
    ''' column with a start value of 1.0 for "other".
    ''' </summary>
    Private Sub lstFactor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFactor.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub
            Select Case lstFactor.SelectedIndex
                Case 0
                    PresentLidFactor = 1.0
                    Grid1.Columns(14).ReadOnly = True
                Case 1
                    PresentLidFactor = 10.0
                    Grid1.Columns(14).ReadOnly = True
                Case 2
                    PresentLidFactor = 50.0
                    Grid1.Columns(14).ReadOnly = True
                Case Else
                    PresentLidFactor = 1.0
                    Grid1.Columns(14).ReadOnly = False
            End Select
            CalculateTable()
        Catch ex As Exception
            WriteError("Sub lstFactor_SelectedIndexChanged", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps PresentLidFactor in step with free text typed into the list, e.g. "25" gives 25, then
    ''' rewrites every row.
    ''' </summary>
    Private Sub lstFactor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFactor.TextChanged
        Try
            If Not IsActivated Then Exit Sub
            PresentLidFactor = Val(lstFactor.Text.Trim)
            CalculateTable()
        Catch ex As Exception
            WriteError("Sub lstFactor_TextChanged", ex)
        End Try
    End Sub
    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Holding Ctrl requests a preview from clsPrintDialog. Seite is reset before Print so
    ''' PrintPage starts at page 1, and MyParent.Print_Scan runs after the document has been
    ''' printed.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            Dim mvorschau As Boolean = False
            If Control.ModifierKeys = Keys.Control Then mvorschau = True
            ' In a single-line If, the statements after the colon belong to the If, so the beep
            ' and the exit both happen only when the check fails.
            If Not CheckFields() Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            If Grid1.Rows.Count < 1 Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            Protokoll = String.Empty
            Protokoll = GetProtocolText()
            If Protokoll = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Using myDialog As New clsPrintDialog(False, MyParent._lang.GetLangVal("frmStandard", "Protokoll"), mvorschau)
                myDialog.SetMyParent = MyParent
                myDialog.Print_Document = PrintDocument1
                Select Case myDialog.Print_Result
                    Case DialogResult.Cancel, DialogResult.Abort
                        Exit Sub
                End Select
                Seite = 0
                PrintDocument1.Print()
                MyParent.Print_Scan()
            End Using
        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        End Try
    End Sub
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            If Not CheckFields() Then System.Media.SystemSounds.Hand.Play() : Exit Sub
            Protokoll = String.Empty
            Protokoll = GetProtocolText()
            ' When the protocol is empty, nothing is copied and the clipboard stays unchanged.
            If Protokoll <> String.Empty Then Clipboard.SetText(Protokoll)
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub
    Private Sub cmdNeuLaden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNeuLaden.Click
        NeuLaden()
    End Sub
    Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcel.Click
        If Not CheckFields() Then System.Media.SystemSounds.Hand.Play() : Exit Sub
        ' MakeDataSet rebuilds nds for each export; the second argument selects Excel (True) or
        ' OpenOffice (False).
        If MakeDataSet() Then MyParent.SaveOfficeTable(nds, True, MyParent.Export_Data_Path, False)
    End Sub
    Private Sub cmdOpenOffice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenOffice.Click
        If Not CheckFields() Then System.Media.SystemSounds.Hand.Play() : Exit Sub
        If MakeDataSet() Then MyParent.SaveOfficeTable(nds, False, MyParent.Export_Data_Path, False)
    End Sub
    Private Sub Grid1_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Grid1.ColumnHeaderMouseDoubleClick
        ' Double-clicking the blank column header is the only way into SetNewZERO.
        If e.ColumnIndex = 13 Then
            SetNewZERO()
        End If
    End Sub
    ''' <summary>
    ''' Commits an edit as soon as the cell becomes dirty, so CellValueChanged and the recalculation
    ''' run without waiting for the user to leave the cell.
    ''' </summary>
    Private Sub Grid1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        If Not LoadIsReady Then Exit Sub
        Try
            If Grid1.IsCurrentCellDirty Then
                Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub
    Private Sub DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellValueChanged
        If Not LoadIsReady Then Exit Sub
        Try
            Grid1.Invalidate()
            ' Any change from column 4 onward, which includes the factors and Lamda, recomputes
            ' the concentrations before any Lamda handling.
            If e.ColumnIndex > 3 Then
                CalculateTable2()
            End If
            ' Lamda must lie strictly between 200 and 340. Any other value is reset to 230, which
            ' re-enters this handler and runs SetNewLambda for 230. CInt on non-numeric text
            ' throws and is reported by WriteError.
            If e.ColumnIndex = 11 Then
                If CInt(Grid1.Rows(e.RowIndex).Cells(11).Value) > 200 And CInt(Grid1.Rows(e.RowIndex).Cells(11).Value) < 340 Then
                    SetNewLambda(e.RowIndex)
                Else
                    Grid1.Rows(e.RowIndex).Cells(11).Value = 230
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CellValueChanged", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds two tables for office export: label/value information rows and a copy of the visible
    ''' grid columns. Returns True on success, or False after logging.
    ''' </summary>
    Private Function MakeDataSet() As Boolean
        Try
            nds = New DataSet
            ds.Locale = CI
            'Tabelle 1
            Dim tabName As String = MyParent.CheckTabname("Bio_Scan_Information")
            ndt = New DataTable(tabName)
            ndt.Locale = CI
            ndt.Columns.Add("_1", System.Type.GetType("System.String"))
            ndt.Columns.Add("_2", System.Type.GetType("System.String"))
            ndt.Columns.Add("_3", System.Type.GetType("System.String"))
            ndt.Columns.Add("_4", System.Type.GetType("System.String"))
            ndt.Columns.Add("_5", System.Type.GetType("System.String"))
            dr = ndt.NewRow
            With dr
                dr.Item(0) = "BRIBEREN QUARIRIA® UV/VIS"
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Bioanalysis Scan Protocol"
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = MyParent._lang.GetLangVal("General", "Anwender")
                dr.Item(1) = MyParent._MN_User.User_Name
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = MyParent._lang.GetLangVal("General", "Computer")
                dr.Item(1) = MyParent._MN_User.Computer_Name
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2")
                dr.Item(1) = MyParent._Scans(0).DetectorName
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = MyParent._lang.GetLangVal("General", "Datum")
                dr.Item(1) = Format(MyParent._Scans(0).DateStamp, MyParent._Software.DateFormat)
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2")
                dr.Item(1) = Format(MyParent._Scans(0).DateStamp, MyParent._Software.TimeFormat)
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Experiment Title"
                dr.Item(1) = MyParent._Scans(0).ExperimentTitle
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Method"
                dr.Item(1) = lstProbe.Text
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Scan Range"
                dr.Item(1) = CStr(MyParent._Scans(0).Minimum_X_Value) & " nm to " & CStr(MyParent._Scans(0).Maximum_X_Value) & " nm"
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Lid Factor"
                dr.Item(1) = PresentLidFactor.ToString(CI)
                ndt.Rows.Add(dr)
                dr = ndt.NewRow
                dr.Item(0) = "Blanc A" & ZeroWL.ToString(CI).Trim
                If chkZero320.Checked Then
                    dr.Item(1) = "Yes"
                Else
                    dr.Item(1) = "No"
                End If
                ndt.Rows.Add(dr)
                ' The smooth factor goes into columns 3 and 4, and the GUID into columns 0 and 2,
                ' unlike the label/value pairs in 0 and 1.
                If Not chkRaw.Checked Then
                    dr = ndt.NewRow
                    dr.Item(3) = "Smooth factor"
                    dr.Item(4) = MyParent._Scans(0).Smooth_Factor.ToString(CI)
                    ndt.Rows.Add(dr)
                End If
                If MyParent._Printer.UseGUID Then
                    dr = ndt.NewRow
                    dr.Item(0) = "GUID ="
                    dr.Item(2) = MyParent.WriteGUID("BioScan", MyParent._Scans(0).SampleName)
                    ndt.Rows.Add(dr)
                End If
                nds.Tables.Add(ndt)
            End With
            'Tabelle 2
            tabName = MyParent.CheckTabname("Bio_Scan_Data")
            ndt = New DataTable(tabName)
            ndt.Locale = CI
            Dim j As Integer
            ' Only visible columns are copied, so the hidden ScanIndex is left out; column types
            ' follow each grid column's ValueType.
            For i As Integer = 0 To Grid1.Columns.Count - 1
                If Grid1.Columns(i).Visible Then
                    tabName = MyParent.CheckTabname(Grid1.Columns(i).Name)
                    ndt.Columns.Add(tabName, Grid1.Columns(i).ValueType)
                End If
            Next
            For j = 0 To Grid1.Rows.Count - 1
                dr = ndt.NewRow
                ' MN counts destination columns separately from k, because invisible grid columns
                ' are skipped.
                Dim MN As Integer = -1
                For k As Integer = 0 To Grid1.Columns.Count - 1
                    If Grid1.Columns(k).Visible Then
                        MN += 1
                        dr(MN) = Grid1.Rows(j).Cells(k).Value
                    End If
                Next
                ndt.Rows.Add(dr)
            Next
            nds.Tables.Add(ndt)
            Return True
        Catch ex As Exception
            WriteError("Function MakeDataSet", ex)
            Application.UseWaitCursor = False
            Return False
        Finally
            ' Clears the shared scratch row on every exit path.
            dr = Nothing
        End Try
    End Function
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Resetting here means a later print or preview starts again at page 1.
        Seite = 0
    End Sub
    ''' <summary>
    ''' Draws the whole protocol on one page: settings as label/value pairs at x = 60 and 60 +
    ''' ColumnWidth, then the table header and rows, then a signature line. The protocol language is
    ''' set for drawing and the form language is restored at the end, including after an error.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim h1, horig, h2, x, y, ColumnWidth As Single
        Dim myText As String = String.Empty
        Dim i As Integer = 0
        Dim data() As String = Nothing
        Try
            PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmStandard", "Protokoll")
            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            PrintDocument1.DefaultPageSettings.Margins.Right = 725
            PrintDocument1.DefaultPageSettings.Landscape = False
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False
            MyParent.SetProtocolLanguage()
            Using ScanFont As New Font("Arial", 12, FontStyle.Regular)
                ' ColumnWidth, the width of a fixed sample string in 12-point Arial, is the offset
                ' of the value column; horig is that font's line height.
                ColumnWidth = e.Graphics.MeasureString("MessprotokollMessproto", ScanFont).Width
                horig = e.Graphics.MeasureString("TEST", ScanFont).Height
            End Using
            Seite += 1
            If Seite = 1 Then
                Dim tmp() As Double
                If MyParent._Printer.UseGUID Then
                    ' The overload depends on UseGUID; only tmp(1) is kept as the start y, since x
                    ' is replaced by 60 below.
                    tmp = MyParent.PreparePrintA(PrintDocument1, e, "Bioanalysis", "Scan Protocol", Seite, 1, "Bioanalysis Scan Protocol", True)
                Else
                    tmp = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, 1, "Bioanalysis Scan Protocol", True)
                End If
                x = CSng(tmp(0))
                y = CSng(tmp(1))
                Using myBrush As New System.Drawing.SolidBrush(Color.Black)
                    x = 60
                    Using myFont As New Font("Arial", 10, FontStyle.Regular)
                        h1 = e.Graphics.MeasureString("TEST", myFont).Height
                        myText = MyParent._lang.GetLangVal("General", "Datum") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = MyParent.Get_Date_String
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        ' Setting lines are spaced at 1.5 times the 10-point line height, with 2
                        ' times after the bandwidth line.
                        y = CSng(y + 1.5 * h1)
                        x = 60
                        myText = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = TimeString
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = MyParent._lang.GetLangVal("General", "Anwender") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = MyParent._MN_User.User_Name
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = MyParent._lang.GetLangVal("General", "Computer") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = MyParent._MN_User.Computer_Name
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = MyParent._Scans(0).DetectorName
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = MyParent._lang.GetLangVal("General", "Bandbreite") & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = " 4 nm"
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(2 * h1)
                        x = 60
                        myText = "Method : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = lstProbe.Text
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = "Experiment : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = MyParent._Scans(0).ExperimentTitle
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = "Scan Range : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = CStr(MyParent._Scans(0).Minimum_X_Value) & " nm to " & CStr(MyParent._Scans(0).Maximum_X_Value) & " nm"
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = "Lid Factor : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        myText = PresentLidFactor.ToString(CI)
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        y += CSng(1.5 * h1)
                        x = 60
                        myText = "Blanc A" & ZeroWL.ToString(CI).Trim & " : "
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        x = 60 + ColumnWidth
                        If chkZero320.Checked Then
                            myText = "Yes"
                        Else
                            myText = "No"
                        End If
                        e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        If Not chkRaw.Checked Then
                            y += CSng(1.5 * h1)
                            x = 60
                            myText = "Smooth Factor : "
                            e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                            x = 60 + ColumnWidth
                            myText = MyParent._Scans(0).Smooth_Factor.ToString(CI)
                            e.Graphics.DrawString(myText, myFont, myBrush, x, y)
                        End If
                    End Using
                    y += CSng(2 * horig)
                    Erase data
                    x = 60
                    ' GetGridString(−1) must run before Cellwidth is read, because it refills
                    ' Cellwidth.
                    data = GetGridString(-1)
                    Using TitleFont As New Font("Arial", 9, FontStyle.Bold)
                        h2 = e.Graphics.MeasureString("TEST", TitleFont).Height
                        For i = 0 To Grid1.Columns.Count - 1
                            ' Columns 2 to 4 (User ID, Date, Time) are skipped and every other
                            ' column is drawn, with x advancing by each printed column's
                            ' Cellwidth.
                            If i < 2 Or i > 4 Then
                                e.Graphics.DrawString(data(i), TitleFont, myBrush, x, y)
                                x += CSng(Cellwidth(i))
                            End If
                        Next
                    End Using
                    y = CSng(y + 1.5 * h2)
                    Using TextFont As New Font("Arial", 9, FontStyle.Regular)
                        h2 = e.Graphics.MeasureString("TEST", TextFont).Height
                        For r As Integer = 0 To Grid1.Rows.Count - 1
                            x = 60
                            ' Each row's call refreshes both data and Cellwidth before drawing.
                            data = GetGridString(r)
                            For c As Integer = 0 To Grid1.Columns.Count - 1
                                If c < 2 Or c > 4 Then
                                    e.Graphics.DrawString(data(c), TextFont, myBrush, x, y)
                                    x += CSng(Cellwidth(c))
                                End If
                            Next
                            y = CSng(y + 1.5 * h2)
                        Next
                    End Using
                    Using TextFont As New Font("Arial", 10, FontStyle.Bold)
                        y += 4 * horig
                        ' The signature line sits at a fixed x, four line heights below the table.
                        x = 496.2F
                        e.Graphics.DrawString("________________", TextFont, myBrush, x, y)
                        y += horig
                        e.Graphics.DrawString(MyParent._lang.GetLangVal("PR", "Signature"), TextFont, myBrush, x, y)
                        e.HasMorePages = False
                    End Using
                End Using
            End If
            ' Any further page request only ends the job, so the protocol never spans more than
            ' one page.
            If Seite > 1 Then
                e.HasMorePages = False
                MyParent.SetFormLanguage()
                Exit Sub
            End If
        Catch ex As Exception
            WriteError("Sub PrintDocument1_PrintPage", ex)
            e.HasMorePages = False
        Finally
            horig = Nothing
            h1 = Nothing
            h2 = Nothing
            x = Nothing
            y = Nothing
            myText = String.Empty
            myText = Nothing
            ColumnWidth = Nothing
        End Try
        ' Restores the form language after a normal page or an error.
        MyParent.SetFormLanguage()
    End Sub
    Private Sub chkRaw_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRaw.CheckedChanged
        ' The raw/smoothed choice changes which point array is read, so the table is rebuilt
        ' rather than just recalculated.
        If IsActivated Then NeuLaden()
    End Sub
    Private Sub chkZero320_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkZero320.CheckedChanged
        ' Blank correction only changes the formula, so recomputing the rows is enough.
        If IsActivated Then CalculateTable()
    End Sub
End Class
