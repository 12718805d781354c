''' <summary>
''' Computes wine colour and phenolic indices from the absorbances at 280, 320, 420, 520 and 620 nm
''' of every scan held by the parent form, and shows one grid row per scan that covers that whole
''' range. On load, InitializeDataTable builds and binds a fresh table, then ReadScans reads the
''' five readings from each scan (raw or smoothed points, chosen by chkRaw) and hands them to
''' CreateDataRow, which fills the grid row and per-scan value and error arrays indexed by scan
''' position. Editing the dilution factor, toggling chkRaw or pressing reload runs NeuLaden, which
''' repeats that pair of calls from scratch. The grid contents then leave the form as
''' semicolon-separated clipboard text, a paged printout of up to four pages of ten rows, or a
''' two-table DataSet passed to the parent's office export. The flags IsSytem, LoadIsReady and
''' IsActivated keep the form's own text changes and early events from starting a reload, and
''' CleanUp saves the protocol through the parent before releasing every table and array.
''' </summary>
Friend Class frmWeinscan

    ''' <summary>
    ''' Must be set through SetMyParent before the form loads, because nearly every method reads
    ''' language texts, scans, user and printer settings from it.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Invariant culture, used as the locale of every table built here and for number formatting in
    ''' error messages, the protocol and the printout.
    ''' </summary>
    Private CI As Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' True while the form itself writes to txtFaktor, so that txtFaktor_TextChanged ignores those
    ''' edits; it starts True, and Load clears it only at its very end.
    ''' </summary>
    Private IsSytem As Boolean = True
    ''' <summary>
    ''' ds and dt back the grid and are replaced by InitializeDataTable on every reload; dr is a
    ''' scratch row shared by CreateDataRow and CheckEmptyFields.
    ''' </summary>
    Private ds As DataSet = Nothing
    Private dt As DataTable = Nothing
    Private dr As DataRow = Nothing
    ''' <summary>
    ''' Export set and table, rebuilt by each MakeDataSet call and kept afterwards so the parent's
    ''' SaveOfficeTable can read them.
    ''' </summary>
    Private nds As DataSet = Nothing
    Private ndt As DataTable = Nothing
    ''' <summary>
    ''' Set at the end of Load; NeuLaden, txtFaktor_TextChanged and the grid's dirty-state handler
    ''' do nothing before then.
    ''' </summary>
    Private LoadIsReady As Boolean = False
    ''' <summary>
    ''' Seite is the page counter, raised by one per PrintPage call; AnzahlSeiten is the page total
    ''' set by cmdPrint_Click from the row count.
    ''' </summary>
    Private Seite As Integer = 0
    Private AnzahlSeiten As Integer
    Private Protokoll As String = String.Empty
    ''' <summary>
    ''' Print column widths in page units, filled anew on every printed page.
    ''' </summary>
    Private Cellwidth() As Integer = Nothing
    ''' <summary>
    ''' Zero-based grid rows drawn on the current page, ten per page.
    ''' </summary>
    Private StartRow As Integer = 0
    Private LastRow As Integer = 0

    ''' <summary>
    ''' Full-precision results per scan, indexed like the parent's _Scans array; ReadScans sizes
    ''' them, and slots of scans outside the 280–620 nm range stay zero.
    ''' </summary>
    Private dblIC() As Double
    Private dblT() As Double
    Private dblGelb() As Double
    Private dblRot() As Double
    Private dblViolett() As Double
    Private dbldA() As Double
    Private dblPhenols() As Double
    Private dblTanin1() As Double
    Private dblTanin2() As Double
    Private dblIPT() As Double
    Private dblAntho() As Double

    ''' <summary>
    ''' Propagated absorbance errors for the values above, filled by CreateDataRow in the same
    ''' slots; the grid shows only the values, not these.
    ''' </summary>
    Private dblICd() As Double
    Private dblTd() As Double
    Private dblGelbd() As Double
    Private dblRotd() As Double
    Private dblViolettd() As Double
    Private dbldAd() As Double
    Private dblPhenolsd() As Double
    Private dblTanin1d() As Double
    Private dblTanin2d() As Double
    Private dblIPTd() As Double
    Private dblAnthod() As Double

    ''' <summary>
    ''' Absolute absorbance error assumed for readings up to 0.5; above 0.5 CreateDataRow uses 1 %
    ''' of the reading instead.
    ''' </summary>
    Private Const GeneralError As Double = 0.005

    ''' <summary>
    ''' Builds the protocol text one last time and, when the parent's CountBreak on it exceeds 2,
    ''' passes it to SaveOriginal with 3; then disposes the tables and drops every array and
    ''' reference. It needs MyParent and the grid still intact at its start, because GetProtocolText
    ''' reads both.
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
                If MyParent.CountBreak(Protokoll) > 2 Then MyParent.SaveOriginal(Protokoll, 3)
            End If
            ' Tables are disposed before their data sets; each step checks for Nothing, so this
            ' also holds when a table was never built.
            dr = Nothing
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            If ndt IsNot Nothing Then
                ndt.Dispose()
                ndt = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            If nds IsNot Nothing Then
                nds.Dispose()
                nds = Nothing
            End If
            Cellwidth = Nothing
            dblIC = Nothing
            dblT = Nothing
            dblGelb = Nothing
            dblRot = Nothing
            dblViolett = Nothing
            dbldA = Nothing
            dblPhenols = Nothing
            dblTanin1 = Nothing
            dblTanin2 = Nothing
            dblIPT = Nothing
            dblAntho = Nothing

            dblICd = Nothing
            dblTd = Nothing
            dblGelbd = Nothing
            dblRotd = Nothing
            dblViolettd = Nothing
            dbldAd = Nothing
            dblPhenolsd = Nothing
            dblTanin1d = Nothing
            dblTanin2d = Nothing
            dblIPTd = Nothing
            dblAnthod = Nothing

            Cellwidth = Nothing
            dblIC = Nothing
            dblT = Nothing
            dblGelb = Nothing
            dblRot = Nothing
            dblViolett = Nothing
            dbldA = Nothing
            dblPhenols = Nothing
            dblTanin1 = Nothing
            dblTanin2 = Nothing
            dblIPT = Nothing
            dblAntho = Nothing

            dblICd = Nothing
            dblTd = Nothing
            dblGelbd = Nothing
            dblRotd = Nothing
            dblViolettd = Nothing
            dbldAd = Nothing
            dblPhenolsd = Nothing
            dblTanin1d = Nothing
            dblTanin2d = Nothing
            dblIPTd = Nothing
            dblAnthod = Nothing

            ' Flags and paging counters return to their start values, except IsSytem, which ends
            ' False rather than True.
            Application.UseWaitCursor = False
            IsSytem = False
            LoadIsReady = False
            Seite = 0
            AnzahlSeiten = 0
            StartRow = 0
            LastRow = 0
            IsActivated = False

            Protokoll = String.Empty
            Protokoll = Nothing
            ' From here on any method that reaches MyParent fails inside its Try, and WriteError
            ' swallows its own failure, so such errors are no longer reported.
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls Dispose(True) and suppresses finalization; any exception from either call is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Gives the form its parent; it has to be assigned before Show, since the Load handler already
    ''' dereferences MyParent.
    ''' </summary>
    Friend Property SetMyParent As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the exception text with the form name and caller and hands it to the parent's
    ''' WriteErrorM; a failure inside is swallowed, so logging never throws back into the caller's
    ''' Catch block.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrorMessage As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(ErrorMessage, e)
        Catch e1 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fixes the window size (12 units taller when the parent reports it is not running on Vista),
    ''' keeps the output buttons disabled until ReadScans enables them, then builds and fills the
    ''' table. IsSytem is cleared last, so text changes made during loading never trigger a reload.
    ''' </summary>
    Private Sub frmWeinScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Width = 920
            Height = 445
            If MyParent.Runs_On_Vista = False Then
                Height += 12
            End If

            cmdExcel.Enabled = False
            cmdPrint.Enabled = False
            cmdCopy.Enabled = False
            cmdOpenOffice.Enabled = False

            cmdOpenOffice.Enabled = False
            ' OpenOffice export is offered when either office suite is present; ReadScans later
            ' passes both buttons to the parent's CheckOfficeButton, which has the last word.
            If MyParent._Office_Applications.HasOpenOffice Or MyParent._Office_Applications.HasLibreOffice Then cmdOpenOffice.Enabled = True

            Grid1.Width = 880
            Grid1.Height = 270

            ' InitializeDataTable must run first: ReadScans adds rows to dt, and the grid columns
            ' it formats exist only once dt is bound.
            InitializeDataTable()
            ReadScans()

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Set_Text()

            ' Setting minimum and maximum to the current size stops the user from resizing the
            ' window.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

            LoadIsReady = True
            IsSytem = False
        Catch ex As Exception
            WriteError("Sub frmWeinScan_Load", ex)
        End Try
    End Sub

    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Until the form is shown, the reload button and chkRaw changes are ignored by
    ''' cmdNeuLaden_Click.
    ''' </summary>
    Private Sub frmWeinscan_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        IsActivated = True
    End Sub

    ''' <summary>
    ''' Fills the window title and tooltips from the parent's language table; only the reload
    ''' tooltip is fixed English text.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("frmWeinScan", "Me.Text")
            ToolTip1.SetToolTip(cmdNeuLaden, "Reloads scan data from scan window")
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "Ende"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new DataSet and DataTable on each call and rebinds the grid, which drops all
    ''' earlier rows; NeuLaden relies on this to recompute from scratch. Every other method
    ''' addresses columns by position, so the order 0–23 here must match CreateDataRow, the
    ''' printout's columns 1–17 and the protocol loop.
    ''' </summary>
    Private Sub InitializeDataTable()
        Try
            ds = New DataSet
            ds.Locale = CI
            ds.Clear()

            dt = New DataTable
            dt.Locale = CI
            dt.Clear()
            dt.Columns.Add("Index", System.Type.GetType("System.Int32"))                '0
            dt.Columns.Add("Sample_ID", System.Type.GetType("System.String"))           '1
            dt.Columns.Add("A280", System.Type.GetType("System.Double"))                '2
            dt.Columns.Add("A320", System.Type.GetType("System.Double"))                '3
            dt.Columns.Add("A420", System.Type.GetType("System.Double"))                '4
            dt.Columns.Add("A520", System.Type.GetType("System.Double"))                '5
            dt.Columns.Add("A620", System.Type.GetType("System.Double"))                '6
            dt.Columns.Add("IC", System.Type.GetType("System.Double"))                  '7
            dt.Columns.Add("T", System.Type.GetType("System.Double"))                   '8
            dt.Columns.Add("G", System.Type.GetType("System.Double"))                   '9
            dt.Columns.Add("R", System.Type.GetType("System.Double"))                   '10
            dt.Columns.Add("V", System.Type.GetType("System.Double"))                   '11
            dt.Columns.Add("dA", System.Type.GetType("System.Double"))                  '12
            dt.Columns.Add("Phenols", System.Type.GetType("System.Double"))             '13
            dt.Columns.Add("Tannin_1", System.Type.GetType("System.Double"))            '14
            dt.Columns.Add("Tannin_2", System.Type.GetType("System.Double"))            '15
            dt.Columns.Add("IPT", System.Type.GetType("System.Double"))                 '16
            dt.Columns.Add("Anthocyane", System.Type.GetType("System.Double"))          '17
            dt.Columns.Add("User_ID", System.Type.GetType("System.String"))             '18
            dt.Columns.Add("Date", System.Type.GetType("System.String"))                '19
            dt.Columns.Add("Time", System.Type.GetType("System.String"))                '20
            dt.Columns.Add("conc", System.Type.GetType("System.Double"))                '21
            dt.Columns.Add("SmoothFactor", System.Type.GetType("System.Double"))        '22
            dt.Columns.Add("ScanIndex", System.Type.GetType("System.Int32"))            '23
            ds.Tables.Add(dt)

            ' Binding generates the grid columns in table order, so Columns(0) to Columns(23)
            ' below exist only after this line.
            Grid1.DataSource = dt

            Grid1.AllowUserToAddRows = False
            Grid1.AllowUserToDeleteRows = False
            Grid1.MultiSelect = False
            Grid1.AllowUserToOrderColumns = False
            Grid1.AllowUserToResizeColumns = True
            ' The grid is editable as a whole, but every column except 1 (the sample name) is
            ' read-only below; CheckFields later requires that name to be non-empty.
            Grid1.ReadOnly = False
            Grid1.ScrollBars = ScrollBars.Both

            Grid1.Columns(0).Width = 40
            Grid1.Columns(1).Width = 180
            Grid1.Columns(2).Width = 60
            Grid1.Columns(3).Width = 60
            Grid1.Columns(4).Width = 60
            Grid1.Columns(5).Width = 60
            Grid1.Columns(6).Width = 60
            Grid1.Columns(7).Width = 60
            Grid1.Columns(8).Width = 60
            Grid1.Columns(9).Width = 60
            Grid1.Columns(10).Width = 60
            Grid1.Columns(11).Width = 60
            Grid1.Columns(12).Width = 60
            Grid1.Columns(13).Width = 90
            Grid1.Columns(14).Width = 90
            Grid1.Columns(15).Width = 90
            Grid1.Columns(16).Width = 60
            Grid1.Columns(17).Width = 90
            Grid1.Columns(18).Width = 110
            Grid1.Columns(19).Width = 80
            Grid1.Columns(20).Width = 80
            Grid1.Columns(21).Width = 60
            Grid1.Columns(22).Width = 80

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
            Grid1.Columns(11).ReadOnly = True
            Grid1.Columns(12).ReadOnly = True
            Grid1.Columns(13).ReadOnly = True
            Grid1.Columns(14).ReadOnly = True
            Grid1.Columns(15).ReadOnly = True
            Grid1.Columns(16).ReadOnly = True
            Grid1.Columns(17).ReadOnly = True
            Grid1.Columns(18).ReadOnly = True
            Grid1.Columns(19).ReadOnly = True
            Grid1.Columns(20).ReadOnly = True
            Grid1.Columns(21).ReadOnly = True
            Grid1.Columns(22).ReadOnly = True
            Grid1.Columns(23).ReadOnly = True
            ' ScanIndex stays in the table to tie each row to its scan but is hidden, and
            ' MakeDataSet leaves hidden columns out of the export.
            Grid1.Columns(23).Visible = False

            ' The absorbance headers join the language's short prefix with the wavelength, for
            ' example prefix plus "280".
            Dim Absorption As String = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            Grid1.Columns(0).HeaderText = MyParent._lang.GetLangVal("frmStatistik", "Spalte1")
            Grid1.Columns(1).HeaderText = MyParent._lang.GetLangVal("frmEnzyme", "ProbeKurz")
            Grid1.Columns(2).HeaderText = Absorption & "280"
            Grid1.Columns(3).HeaderText = Absorption & "320"
            Grid1.Columns(4).HeaderText = Absorption & "420"
            Grid1.Columns(5).HeaderText = Absorption & "520"
            Grid1.Columns(6).HeaderText = Absorption & "620"
            Grid1.Columns(7).HeaderText = "IC"
            Grid1.Columns(8).HeaderText = "T"
            Grid1.Columns(9).HeaderText = MyParent._lang.GetLangVal("frmSelectColor", "gelb") & " [%]"
            Grid1.Columns(10).HeaderText = MyParent._lang.GetLangVal("frmSelectColor", "rot") & " [%]"
            Grid1.Columns(11).HeaderText = MyParent._lang.GetLangVal("frmSelectColor", "violett") & " [%]"
            Grid1.Columns(12).HeaderText = "dA [%]"
            Grid1.Columns(13).HeaderText = "Phen. [mg/l]"
            Grid1.Columns(14).HeaderText = "Tan. 1 [mg/l]"
            Grid1.Columns(15).HeaderText = "Tan. 2 [mg/l]"
            Grid1.Columns(16).HeaderText = "IPT"
            Grid1.Columns(17).HeaderText = "Anth. [mg/l]"
            Grid1.Columns(18).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Anwender")
            Grid1.Columns(19).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Datum")
            Grid1.Columns(20).HeaderText = MyParent._lang.GetLangVal("XML_Photometer", "Zeit")
            Grid1.Columns(21).HeaderText = MyParent._lang.GetLangVal("Photometer", "Verdünnung")
            Grid1.Columns(22).HeaderText = MyParent._lang.GetLangVal("frmScan", "lblGFaktor")
            ' Sorting is switched off so grid row i stays table row i; CheckFields selects grid
            ' rows by table index, and printing pages by row position.
            For i As Integer = 0 To Grid1.Columns.Count - 1
                Grid1.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next i

        Catch ex As Exception
            WriteError("Sub InitializeDataTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one scan's five absorbances and the dilution factor into one grid row, storing
    ''' unrounded results and their errors in the arrays at ScanIndex while the grid gets rounded
    ''' copies. ReadScans must have sized the arrays to cover ScanIndex and InitializeDataTable must
    ''' have created dt.
    ''' </summary>
    Private Sub CreateDataRow(ByVal ID As String, ByVal sDate As String, ByVal sTime As String, ByVal A280 As Double, ByVal A320 As Double,
                              ByVal A420 As Double, ByVal A520 As Double, ByVal A620 As Double, ByVal ScanIndex As Integer)
        Dim A280E As Double
        Dim A320E As Double
        Dim A420E As Double
        Dim A520E As Double
        Dim A620E As Double
        Dim Faktor As Double
        Try
            ' Raised for the whole method because writing txtFaktor.Text further down raises
            ' TextChanged, which would otherwise start a reload in the middle of this row.
            IsSytem = True

            ' Val reads only a leading number with a dot as decimal sign, whatever the culture, so
            ' "2.5" gives 2.5 but "2,5" gives 2; NeuLaden turns commas into dots before it
            ' rebuilds the table.
            Faktor = Val(txtFaktor.Text)

            ' Floors every reading at 0.002 so that A520 and IC, both used as divisors, can never
            ' be zero or negative; for example −0.01 becomes 0.002.
            If A280 < 0.002 Then A280 = 0.002
            If A320 < 0.002 Then A320 = 0.002
            If A420 < 0.002 Then A420 = 0.002
            If A520 < 0.002 Then A520 = 0.002
            If A620 < 0.002 Then A620 = 0.002

            ' Error model: 0.005 absolute up to and including 0.5, otherwise 1 % of the reading,
            ' so 0.5 gives 0.005 and 0.8 gives 0.008.
            A280E = GeneralError
            A320E = GeneralError
            A420E = GeneralError
            A520E = GeneralError
            A620E = GeneralError

            If A280 > 0.5 Then A280E = 0.01 * A280
            If A320 > 0.5 Then A320E = 0.01 * A320
            If A420 > 0.5 Then A420E = 0.01 * A420
            If A520 > 0.5 Then A520E = 0.01 * A520
            If A620 > 0.5 Then A620E = 0.01 * A620

            dr = dt.NewRow()
            ' Index is a running 1-based row number, not the scan position; when scans 0 and 2
            ' qualify but 1 does not, the rows get Index 1 and 2 and ScanIndex 0 and 2.
            dr(0) = dt.Rows.Count + 1
            dr(1) = ID
            dr(2) = Math.Round(A280, 3)
            dr(3) = Math.Round(A320, 3)
            dr(4) = Math.Round(A420, 3)

            dr(5) = Math.Round(A520, 3)
            dr(6) = Math.Round(A620, 3)

            ' IC is the sum of the three visible absorbances times the factor, and its error is
            ' the summed absolute errors times the factor; for 0.2, 0.5 and 0.1 with factor 2, IC
            ' is 1.6.
            dblIC(ScanIndex) = (A420 + A520 + A620) * Faktor
            dblICd(ScanIndex) = Faktor * (A420E + A520E + A620E)
            dr(7) = Math.Round(dblIC(ScanIndex), 3)

            ' The hue ratio is not scaled by the factor because it would cancel. Its error is
            ' first-order propagation: for A420 0.3, A520 0.5 and both errors 0.005, the error is
            ' 0.005 / 0.5 + 0.005 × 0.3 / 0.25 = 0.016.
            dblT(ScanIndex) = A420 / A520
            dblTd(ScanIndex) = A420E / A520 + A520E * A420 / A520 ^ 2
            dr(8) = Math.Round(dblT(ScanIndex), 3)

            ' Shares scale the absorbances by Faktor like IC, so they add up to 100 for any
            ' factor, for example yellow 0.3 / 0.8 = 37.5 %.
            dblGelb(ScanIndex) = 100 * A420 * Faktor / dblIC(ScanIndex)
            dblRot(ScanIndex) = 100 * A520 * Faktor / dblIC(ScanIndex)
            dblViolett(ScanIndex) = 100 * A620 * Faktor / dblIC(ScanIndex)

            ' Each share's error carries only the term from its own wavelength's error, weighted
            ' by the other two absorbances over IC squared.
            dblGelbd(ScanIndex) = A420E * (A520 + A620) * 100 * Faktor / (dblIC(ScanIndex) ^ 2)
            dblRotd(ScanIndex) = A520E * (A420 + A620) * 100 * Faktor / (dblIC(ScanIndex) ^ 2)
            dblViolettd(ScanIndex) = A620E * (A420 + A520) * 100 * Faktor / (dblIC(ScanIndex) ^ 2)

            ' Shares and dA are rounded to one decimal, absorbances, IC and T to three.
            dr(9) = Math.Round(dblGelb(ScanIndex), 1)
            dr(10) = Math.Round(dblRot(ScanIndex), 1)
            dr(11) = Math.Round(dblViolett(ScanIndex), 1)

            ' The three steps must stay in this order. Example: (0.3 + 0.1) / 2 = 0.2, divided by
            ' A520 0.4 gives 0.5, and the result is 100 × (1 − 0.5) = 50.
            dbldA(ScanIndex) = (A420 + A620) / 2
            dbldA(ScanIndex) /= A520
            dbldA(ScanIndex) = 100 * (1 - dbldA(ScanIndex))

            dbldAd(ScanIndex) = A420E * 50 * A520 + A620E * 50 * A520 + A520E * 50 * (A420 + A620)

            dr(12) = Math.Round(dbldA(ScanIndex), 1)

            ' Phenols are nine times A320 times the factor, for example A320 2.0 and factor 1 give
            ' 18 mg/l with an error of 9 × 0.02 = 0.18.
            dblPhenols(ScanIndex) = A320 * 9 * Faktor
            dblPhenolsd(ScanIndex) = 9 * Faktor * A320E
            dr(13) = Math.Round(dblPhenols(ScanIndex), 2)

            ' The error weights 60 and 24 are the absolute values of the two terms, 24 being 60 ×
            ' 0.4; for A280 1.0 and A320 0.5 the value is 60 × 0.8 = 48.
            dblTanin1(ScanIndex) = 60 * (A280 - 0.4 * A320) * Faktor
            dblTanin1d(ScanIndex) = Faktor * (60 * A280E + 24 * A320E)
            dr(14) = Math.Round(dblTanin1(ScanIndex), 1)

            ' The same A280 − 0.4 × A320 form scaled by 76, with an extra A520 term of 76 × 0.68;
            ' for A280 1.0, A320 0.5 and A520 0.5 this gives 76 − 15.2 − 25.84 = 34.96, shown as
            ' 35.
            dblTanin2(ScanIndex) = (76 * A280 - 30.4 * A320 - 51.68 * A520) * Faktor
            dblTanin2d(ScanIndex) = (76 * A280E + 30.4 * A320E + 51.68 * A520E) * Faktor
            dr(15) = Math.Round(dblTanin2(ScanIndex), 0)

            ' A280 1.0 with factor 1 gives an IPT of 100.
            dblIPT(ScanIndex) = 100 * A280 * Faktor
            dblIPTd(ScanIndex) = 100 * Faktor * A280E
            dr(16) = Math.Round(dblIPT(ScanIndex), 1)

            ' Anthocyanins are A520 × 2276 × factor, rounded to whole mg/l; A520 0.5 gives 1138.
            dblAntho(ScanIndex) = 2276 * A520 * Faktor
            dblAnthod(ScanIndex) = 2276 * Faktor * A520E
            dr(17) = Math.Round(dblAntho(ScanIndex), 0)

            dr(18) = MyParent._MN_User.User_Name
            dr(19) = sDate
            dr(20) = sTime
            ' Normalises the text to a dot decimal sign and stores the parsed factor in the conc
            ' column; the TextChanged this raises is ignored because IsSytem is True.
            txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
            dr(21) = Val(txtFaktor.Text)

            ' The smoothing factor is taken from the scan whether or not chkRaw is checked.
            dr(22) = MyParent._Scans(ScanIndex).Smooth_Factor
            dr(23) = ScanIndex

            dt.Rows.Add(dr)
        Catch ex As Exception
            WriteError("Sub CreateDataRow, ID = " & ID & ", sDate = " & sDate & ", sTime = " & sTime & ", A280 = " & A280 & ", A320 = " & A320.ToString(CI) &
                       ", A420 = " & A420.ToString(CI) & ", A520 = " & A520.ToString(CI) & ", A620 = " & A620.ToString(CI) &
                       ", ScanIndex = " & ScanIndex.ToString(CI), ex)
        End Try
        ' Reset outside the Try so the flag is cleared even after an exception.
        IsSytem = False
    End Sub

    ''' <summary>
    ''' Resizes every result array to the parent's scan count, then reads the five wavelengths from
    ''' each scan whose range spans 280–620 nm and builds a row for it. Scans that fall short are
    ''' skipped without a row, and a warning appears when no scan qualified. The print, copy and
    ''' office buttons are enabled afterwards even when the table is empty.
    ''' </summary>
    Private Sub ReadScans()
        Try
            Dim N As Integer
            Dim Found As Boolean = False
            ' N is the last valid index, and ReDim x(N) creates N + 1 slots, so ScanIndex 0 to N
            ' fits; an empty scan array gives an upper bound of −1, zero-length arrays, no loop
            ' passes and the warning.
            N = MyParent._Scans.GetUpperBound(0)

            ReDim dblIC(N)
            dblIC.Initialize()
            ReDim dblT(N)
            dblT.Initialize()
            ReDim dblGelb(N)
            dblGelb.Initialize()
            ReDim dblRot(N)
            dblRot.Initialize()
            ReDim dblViolett(N)
            dblViolett.Initialize()
            ReDim dbldA(N)
            dbldA.Initialize()
            ReDim dblPhenols(N)
            dblPhenols.Initialize()
            ReDim dblTanin1(N)
            dblTanin1.Initialize()
            ReDim dblTanin2(N)
            dblTanin2.Initialize()
            ReDim dblIPT(N)
            dblIPT.Initialize()
            ReDim dblAntho(N)
            dblAntho.Initialize()

            ReDim dblICd(N)
            dblICd.Initialize()
            ReDim dblTd(N)
            dblTd.Initialize()
            ReDim dblGelbd(N)
            dblIC.Initialize()
            ReDim dblRotd(N)
            dblRotd.Initialize()
            ReDim dblViolettd(N)
            dblViolettd.Initialize()
            ReDim dbldAd(N)
            dbldAd.Initialize()
            ReDim dblPhenolsd(N)
            dblPhenolsd.Initialize()
            ReDim dblTanin1d(N)
            dblTanin1d.Initialize()
            ReDim dblTanin2d(N)
            dblTanin2d.Initialize()
            ReDim dblIPTd(N)
            dblIPTd.Initialize()
            ReDim dblAnthod(N)
            dblAnthod.Initialize()

            For index As Integer = 0 To N
                Dim ID As String = MyParent._Scans(index).SampleName
                Dim sDate As String = Format(MyParent._Scans(index).DateStamp, MyParent._Software.DateFormat)
                Dim sTime As String = Format(MyParent._Scans(index).DateStamp, MyParent._Software.TimeFormat)
                ' CInt rounds the range limits to the nearest integer, and the rounded start is
                ' the origin that GetIndex counts from.
                Dim Von As Integer = CInt(MyParent._Scans(index).Minimum_X_Value)
                Dim Bis As Integer = CInt(MyParent._Scans(index).Maximum_X_Value)

                ' Indices are computed for every scan, but used only inside the range check below;
                ' for a start of 200, 620 nm maps to index 4200.
                Dim index280 As Integer = GetIndex(Von, 280)
                Dim index320 As Integer = GetIndex(Von, 320)
                Dim index420 As Integer = GetIndex(Von, 420)
                Dim index520 As Integer = GetIndex(Von, 520)
                Dim index620 As Integer = GetIndex(Von, 620)

                ' The −99 placeholders never reach CreateDataRow, because the call sits inside the
                ' range check.
                Dim A280 As Double = -99
                Dim A320 As Double = -99
                Dim A420 As Double = -99
                Dim A520 As Double = -99
                Dim A620 As Double = -99

                ' Both ends must be covered: a scan from 300 to 700 nm or from 200 to 600 nm is
                ' skipped.
                If Von <= 280 And Bis >= 620 Then
                    ' EPoint values are read when chkRaw is checked and GPoint values otherwise;
                    ' the protocol, export and printout show the scan's smoothing factor only in
                    ' the unchecked case.
                    If chkRaw.Checked = True Then
                        A280 = MyParent._Scans(index).EPoint(index280)
                        A320 = MyParent._Scans(index).EPoint(index320)
                        A420 = MyParent._Scans(index).EPoint(index420)
                        A520 = MyParent._Scans(index).EPoint(index520)
                        A620 = MyParent._Scans(index).EPoint(index620)
                    Else
                        A280 = MyParent._Scans(index).GPoint(index280)
                        A320 = MyParent._Scans(index).GPoint(index320)
                        A420 = MyParent._Scans(index).GPoint(index420)
                        A520 = MyParent._Scans(index).GPoint(index520)
                        A620 = MyParent._Scans(index).GPoint(index620)
                    End If

                    Found = True
                    CreateDataRow(ID, sDate, sTime, A280, A320, A420, A520, A620, index)
                End If
            Next index

            If Found = False Then
                Dim sMeldung As String = MyParent._lang.GetLangVal("frmBioScan", "NotFound")
                MessageBox.Show(sMeldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' The parent decides whether each office button is enabled; the second argument
            ' distinguishes Excel (True) from OpenOffice (False).
            MyParent.CheckOfficeButton(cmdExcel, True)
            MyParent.CheckOfficeButton(cmdOpenOffice, False)
            cmdPrint.Enabled = True
            cmdCopy.Enabled = True
        Catch ex As Exception
            WriteError("Sub ReadScans", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a wavelength to a point index at ten points per nanometre (the 0.1 nm grid of
    ''' clsScanNormalizer), counted from the scan start. For example, start 200 and wavelength 280
    ''' give index 800.
    ''' </summary>
    Private Shared Function GetIndex(ByVal start As Integer, ByVal wert As Integer) As Integer
        Dim Multi As Integer = 10
        ' No range check here; ReadScans only uses the result once the scan is known to span 280
        ' to 620 nm from its start.
        Return Multi * (wert - start)
    End Function

    ''' <summary>
    ''' Builds the semicolon-separated protocol: a three-line address block (customer lines when Z1L
    ''' is set, otherwise the language's company lines), title, date and time, the smoothing factor
    ''' unless raw data is shown, a header row of all column titles and one line per grid row. It
    ''' switches the parent to protocol language and restores form language afterwards, outside the
    ''' Try, so the restore happens even after an error, in which case the text built so far is
    ''' returned.
    ''' </summary>
    Private Function GetProtocolText() As String
        Dim sStr As New System.Text.StringBuilder(5000)

        Try
            MyParent.SetProtocolLanguage()

            If MyParent._Customer.Z1L <> String.Empty Then
                sStr.Append(MyParent._Customer.Z1L & "   " & MyParent._Customer.Z1R & vbCrLf)
                sStr.Append(MyParent._Customer.Z2 & vbCrLf)
                sStr.Append(MyParent._Customer.Z3 & vbCrLf)
            Else
                sStr.Append(MyParent._lang.GetLangVal("PR", "Firma1") & "   " & MyParent._lang.GetLangVal("PR", "Firma2") & vbCrLf)
                sStr.Append(MyParent._lang.GetLangVal("PR", "Firma3") & vbCrLf)
                sStr.Append(MyParent._lang.GetLangVal("General", "Companyemail") & vbCrLf)
            End If

            ' Title and smoothing factor come from the first scan, so at least one scan must
            ' exist; otherwise the exception leaves only the address block in the returned text.
            sStr.Append("Wine Analysis Scan : " & MyParent._Scans(0).ExperimentTitle & vbCrLf)
            sStr.Append("Date : " & MyParent.Get_Date_String & vbCrLf)
            sStr.Append("Time : " & MyParent.Get_Time_String & vbCrLf)
            If chkRaw.Checked = False Then sStr.Append("Smooth Factor : " & MyParent._Scans(0).Smooth_Factor.ToString(CI) & vbCrLf)
            sStr.Append(vbCrLf & vbCrLf)

            ' The header loop covers every grid column, the hidden ScanIndex included.
            sStr.Append(Grid1.Columns(0).HeaderText)
            For i As Integer = 1 To Grid1.Columns.Count - 1
                sStr.Append(";" & Grid1.Columns(i).HeaderText)
            Next i
            sStr.Append(vbCrLf)
            For i As Integer = 0 To Grid1.Rows.Count - 1
                sStr.Append(Grid1.Rows(i).Cells(0).Value.ToString)
                ' Data lines stop at Columns.Count − 3; with 24 columns k runs from 1 to 21, so
                ' the last value written is the conc column.
                For k As Integer = 1 To Grid1.Columns.Count - 3
                    sStr.Append(";" & Grid1.Rows(i).Cells(k).Value.ToString)
                Next k
                sStr.Append(vbCrLf)
            Next i

            'GUID
            If MyParent._Printer.UseGUID Then
                Dim Dokument_ID As String = String.Empty
                Dokument_ID = MyParent.WriteGUID("WeinScanToClipboard", MyParent._Scans(0).ExperimentTitle)
                sStr.Append(vbCrLf)
                sStr.Append(vbCrLf & "Document ID : " & Dokument_ID)
            End If

        Catch ex As Exception
            WriteError("Function GetProtocolText", ex)
        End Try

        MyParent.SetFormLanguage()

        Return sStr.ToString
    End Function

    ''' <summary>
    ''' Returns one string per grid column, hidden columns included: the header texts for Row −1,
    ''' otherwise that row's cell values. On error it returns a two-element array of empty strings,
    ''' so callers indexing past 1, as PrintPage does, fail into their own Catch.
    ''' </summary>
    Private Function GetGridString(ByVal Row As Integer) As String()

        Dim GridString() As String
        Try
            ReDim GridString(Grid1.Columns.Count - 1)

            If Row = -1 Then
                For k As Integer = 0 To Grid1.Columns.Count - 1
                    GridString(k) = Grid1.Columns(k).HeaderText
                Next k
            Else
                For k As Integer = 0 To Grid1.Columns.Count - 1
                    GridString(k) = Grid1.Rows(Row).Cells(k).Value.ToString
                Next k
            End If
            Return GridString

        Catch ex As Exception
            WriteError("Function GetGridString, Row = " & Row.ToString(CI), ex)
            Return {String.Empty, String.Empty}
        End Try
    End Function

    ''' <summary>
    ''' Reloads the table after the factor or the data source changed: it cleans up the factor text
    ''' while IsSytem blocks recursive TextChanged events, then rebuilds dt and reads the scans
    ''' again.
    ''' </summary>
    Private Sub NeuLaden()
        Try
            If LoadIsReady = False Then Return
            IsSytem = True

            'Faktor
            txtFaktor.Text = txtFaktor.Text.Trim
            txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
            ' Moving the caret to the end keeps typing going at the end of the box after the text
            ' was rewritten in code.
            txtFaktor.SelectionStart = txtFaktor.Text.Length
            txtFaktor.ScrollToCaret()

            ' Values below 0.1 reset the factor to 1; "0.05" becomes "1", and so does non-numeric
            ' text, which Val reads as 0.
            If Val(txtFaktor.Text) < 0.1 Then txtFaktor.Text = "1"

            IsSytem = False

            InitializeDataTable()
            ReadScans()
        Catch ex As Exception
            WriteError("Sub NeuLaden", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first row whose sample name is empty, or −99 when every row has one
    ''' or the scan failed.
    ''' </summary>
    Private Function CheckEmptyFields() As Integer
        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)
                If dr.Item(1).ToString = String.Empty Then
                    Return i
                End If
            Next i
        Catch ex As Exception
            WriteError("Function CheckEmptyFields", ex)
        End Try
        Return -99
    End Function

    ''' <summary>
    ''' Selects the first empty sample-name cell so the user sees what to fill in, and returns False
    ''' then or on error.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Try
            Dim EmptyRow As Integer = CheckEmptyFields()
            If EmptyRow > -1 Then
                Grid1.Rows(EmptyRow).Cells(1).Selected = True
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteError("Function CheckFields", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps the scan's SampleAmount text to a number by substring search; longer tokens are tried
    ''' before "2" because "2" also occurs in "20" or "12", so " 12 mm" yields 2. A token counts
    ''' only when it starts after the first character, and −99 means no token matched.
    ''' </summary>
    Private Function GetCellSize(ByVal ScanIndex As Integer) As Integer
        If MyParent._Scans(ScanIndex).SampleAmount.IndexOf("10", StringComparison.Ordinal) > 0 Then
            Return 10
        ElseIf MyParent._Scans(ScanIndex).SampleAmount.IndexOf("14", StringComparison.Ordinal) > 0 Then
            Return 14
        ElseIf MyParent._Scans(ScanIndex).SampleAmount.IndexOf("20", StringComparison.Ordinal) > 0 Then
            Return 20
        ElseIf MyParent._Scans(ScanIndex).SampleAmount.IndexOf("40", StringComparison.Ordinal) > 0 Then
            Return 40
        ElseIf MyParent._Scans(ScanIndex).SampleAmount.IndexOf("50", StringComparison.Ordinal) > 0 Then
            Return 50
        ElseIf MyParent._Scans(ScanIndex).SampleAmount.IndexOf("2", StringComparison.Ordinal) > 0 Then
            Return 2
        Else
            Return -99
        End If
    End Function


    ''' <summary>
    ''' Rescales an absorbance from one length to another, for example 0.4 from 10 to 20 gives 0.8;
    ''' with _From 0 the division is floating-point and yields infinity or NaN instead of an
    ''' exception.
    ''' </summary>
    Private Function CorrectAbsorption(ByVal _From As Integer, ByVal _To As Integer, ByVal _Abs As Double) As Double
        Try
            Return _Abs * _To / _From
        Catch ex As Exception
            WriteError("Sub CreateDataRow, _From = " & _From.ToString(CI) & ", _To = " & _To.ToString(CI) & ", _Abs = " & _Abs.ToString(CI), ex)
        End Try
        Return -99
    End Function


    Private Sub cmdAbbrechen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holding Ctrl while clicking asks for a preview. The protocol text is built here only to
    ''' check that something can be produced; the pages themselves are drawn by
    ''' PrintDocument1_PrintPage.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Try
            Dim Vorschau As Boolean = False
            If Control.ModifierKeys = Keys.Control Then Vorschau = True

            If CheckFields() = False Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            If Grid1.Rows.Count < 1 Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            Protokoll = GetProtocolText()
            If Protokoll = String.Empty Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' Ten rows per page and at most four pages: 9 rows give one page, 25 give three, and
            ' rows after the fortieth are not printed.
            Seite = 0
            AnzahlSeiten = 4
            If Grid1.Rows.Count < 31 Then AnzahlSeiten = 3
            If Grid1.Rows.Count < 21 Then AnzahlSeiten = 2
            If Grid1.Rows.Count < 11 Then AnzahlSeiten = 1

            ' Abort or Cancel in the print dialog ends the click without printing.
            Using PrintDialog1 As New clsPrintDialog(True, "wine analysis", Vorschau)
                PrintDialog1.SetMyParent = MyParent
                PrintDialog1.Print_Document = PrintDocument1
                Select Case PrintDialog1.Print_Result
                    Case DialogResult.Abort, DialogResult.Cancel
                        Exit Sub
                    Case Else
                End Select
                ' Seite is zeroed before and after printing because PrintPage raises it once per
                ' page and maps its value to the row range.
                Seite = 0
                PrintDocument1.Print()
                Seite = 0
            End Using
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the protocol text to the clipboard; unlike printing there is no row-count check, so
    ''' an empty grid copies only the header.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        Try
            If CheckFields() = False Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Protokoll = String.Empty
            Protokoll = GetProtocolText()
            If Protokoll <> String.Empty Then
                Clipboard.SetText(Protokoll)
            End If
        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the reload button and chkRaw; before the form is shown both are ignored, which
    ''' keeps designer and load-time checkbox changes from reloading.
    ''' </summary>
    Private Sub cmdNeuLaden_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNeuLaden.Click, chkRaw.CheckedChanged
        If IsActivated = False Then Return
        NeuLaden()
    End Sub

    ''' <summary>
    ''' Builds the export set and hands it to the parent's office export with True;
    ''' cmdOpenOffice_Click does the same with False.
    ''' </summary>
    Private Sub cmdExcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExcel.Click
        If CheckFields() = False Then
            Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        If MakeDataSet() Then MyParent.SaveOfficeTable(nds, True, MyParent.Export_Data_Path, False)
    End Sub

    Private Sub cmdOpenOffice_Click(sender As Object, e As EventArgs) Handles cmdOpenOffice.Click
        If CheckFields() = False Then
            Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        If MakeDataSet() Then MyParent.SaveOfficeTable(nds, False, MyParent.Export_Data_Path, False)
    End Sub

    ''' <summary>
    ''' Ignores changes during loading and changes made by the form itself; only a positive value
    ''' triggers a reload, so clearing the box or typing "0" leaves the table as it is.
    ''' </summary>
    Private Sub txtFaktor_TextChanged(sender As Object, e As EventArgs) Handles txtFaktor.TextChanged
        If LoadIsReady = False Then Exit Sub
        If IsSytem = True Then Exit Sub
        If Val(txtFaktor.Text.Trim) > 0 Then NeuLaden()
    End Sub

    ''' <summary>
    ''' Commits each cell edit right away, so a changed sample name is already in dt when
    ''' CheckFields or an export reads it without the user leaving the cell.
    ''' </summary>
    Private Sub Grid1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        If LoadIsReady = False Then Exit Sub
        Try
            If Grid1.IsCurrentCellDirty Then
                Grid1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            WriteError("Sub Grid1_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds nds with two tables: an information table of five string columns holding label and
    ''' value pairs, and a data table with one column per visible grid column. Returns True on
    ''' success; after an exception the result stays False and the caller skips the export.
    ''' </summary>
    Private Function MakeDataSet() As Boolean
        Dim nRow As DataRow = Nothing
        Try
            nds = New DataSet
            ds.Locale = CI

            Dim TabName As String = MyParent.CheckTabname("Bio_Wein_Information")
            ndt = New DataTable(TabName)
            ndt.Locale = CI
            ' Generic column names, because the information rows are label and value pairs rather
            ' than records; the smoothing-factor row uses columns 3 and 4, the GUID row columns 0
            ' and 2.
            ndt.Columns.Add("_1", System.Type.GetType("System.String"))   '0 
            ndt.Columns.Add("_2", System.Type.GetType("System.String"))   '1
            ndt.Columns.Add("_3", System.Type.GetType("System.String"))
            ndt.Columns.Add("_4", System.Type.GetType("System.String"))
            ndt.Columns.Add("_5", System.Type.GetType("System.String"))
            nRow = ndt.NewRow
            With nRow
                .Item(0) = "BRIBEREN QUARIRIA® UV/VIS"
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = "Wine Analysis Scan Protocol"
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = MyParent._lang.GetLangVal("General", "Anwender")
                nRow.Item(1) = MyParent._MN_User.User_Name
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = MyParent._lang.GetLangVal("General", "Computer")
                nRow.Item(1) = MyParent._MN_User.Computer_Name
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2")
                nRow.Item(1) = MyParent._Scans(0).DetectorName
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = MyParent._lang.GetLangVal("General", "Datum")
                nRow.Item(1) = Format(MyParent._Scans(0).DateStamp, MyParent._Software.DateFormat)
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2")
                nRow.Item(1) = Format(MyParent._Scans(0).DateStamp, MyParent._Software.TimeFormat)
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = "Experiment Title"
                nRow.Item(1) = MyParent._Scans(0).ExperimentTitle
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                nRow.Item(0) = "Scan Range"
                ' The scan range, like the date, detector and title, is taken from the first scan
                ' only.
                nRow.Item(1) = MyParent._Scans(0).Minimum_X_Value & " nm to " & MyParent._Scans(0).Maximum_X_Value & " nm"
                ndt.Rows.Add(nRow)

                nRow = ndt.NewRow
                If chkRaw.Checked = False Then
                    nRow = ndt.NewRow
                    nRow.Item(3) = "Smooth factor"
                    nRow.Item(4) = MyParent._Scans(0).Smooth_Factor.ToString(CI)
                    ndt.Rows.Add(nRow)
                End If

                ' The GUID is recorded by the parent under the first scan's sample name.
                If MyParent._Printer.UseGUID Then
                    nRow = ndt.NewRow
                    Dim GUID As String = String.Empty
                    GUID = MyParent.WriteGUID("BioScan", MyParent._Scans(0).SampleName)
                    nRow.Item(0) = "GUID ="
                    nRow.Item(2) = GUID
                    ndt.Rows.Add(nRow)
                End If
                nds.Tables.Add(ndt)

                TabName = MyParent.CheckTabname("Wein_Scan_Data")
                ndt = New DataTable(TabName)
                ndt.Locale = CI
                Dim kSpalte As Integer
                ' Only visible columns become data columns, so the hidden ScanIndex is left out;
                ' names pass through the parent's CheckTabname and types follow each grid column's
                ' value type.
                For i As Integer = 0 To Grid1.Columns.Count - 1
                    If Grid1.Columns(i).Visible = True Then
                        TabName = MyParent.CheckTabname(Grid1.Columns(i).Name)
                        ndt.Columns.Add(TabName, Grid1.Columns(i).ValueType)
                    End If
                Next i

                For i As Integer = 0 To Grid1.Rows.Count - 1
                    nRow = ndt.NewRow
                    ' kSpalte counts only visible columns, so grid column k lands in the next free
                    ' export column and the hidden one leaves no gap.
                    kSpalte = -1
                    For k As Integer = 0 To Grid1.Columns.Count - 1
                        If Grid1.Columns(k).Visible = True Then
                            kSpalte += 1
                            nRow(kSpalte) = Grid1.Rows(i).Cells(k).Value
                        End If
                    Next k
                    ndt.Rows.Add(nRow)
                Next i
            End With
            nds.Tables.Add(ndt)

            ' Assigning the function name sets the return value; without reaching this line the
            ' function returns False.
            MakeDataSet = True
        Catch ex As Exception
            WriteError("Function MakeDataSet", ex)
            Application.UseWaitCursor = False
        Finally
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resets the page counter after every print job, so the next job starts on page 1 even if one
    ''' was cancelled.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        Seite = 0
    End Sub

    ''' <summary>
    ''' Draws one landscape page per call: an info block, the header row of grid columns 1 to 17 and
    ''' up to ten data rows chosen by Seite, then a signature line. HasMorePages stays True until
    ''' Seite reaches AnzahlSeiten; cmdPrint_Click must set both before printing.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object,
    ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim MaxPaintArea As RectangleF = New RectangleF
        Dim nHeight As Integer = 0
        Dim nWidth As Integer = 0
        Dim fTextheight As Single = 0.0F
        Dim fTextheight1 As Single = 0.0F
        Dim fTextheight2 As Single = 0.0F
        Dim DisplayX As Single = 0.0F
        Dim DisplayY As Single = 0.0F
        Dim sText As String = String.Empty
        Dim Text() As String = Nothing
        Dim Start() As Double

        Try
            PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmStandard", "Protokoll")
            PrintDocument1.DefaultPageSettings.Landscape = True
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = True
            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            MaxPaintArea = PrintDocument1.DefaultPageSettings.PrintableArea

            nHeight = MaxPaintArea.Height
            nWidth = MaxPaintArea.Width

            ' Swaps the sides when needed so that nWidth is always the longer side, matching the
            ' landscape setting.
            If nHeight > nWidth Then
                nHeight = MaxPaintArea.Width
                nWidth = MaxPaintArea.Height
            End If

            MyParent.SetProtocolLanguage()
            ' Measured line heights: fTextheight1 for 12-point regular, fTextheight2 for the
            ' 9-point bold table rows, and later fTextheight for the 10-point info lines.
            Using BodyFont1 As New System.Drawing.Font("Arial", 12, FontStyle.Regular)
                fTextheight2 = e.Graphics.MeasureString("TEST", BodyFont1).Height
                fTextheight1 = fTextheight2
            End Using
            Dim TextFont As Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
            Try
                fTextheight2 = e.Graphics.MeasureString("TEST", TextFont).Height
            Finally
                If TextFont IsNot Nothing Then
                    TextFont.Dispose()
                End If
            End Try

            ' Sixteen widths for the gaps between the 17 printed columns; Cellwidth(i − 1) is
            ' added after column i, so the sample name gets 170 units and A280 starts at 40 + 170
            ' = 210.
            ReDim Cellwidth(16)
            Cellwidth(0) = 170
            Cellwidth(4) = 50
            Cellwidth(8) = 48
            Cellwidth(12) = 80

            Cellwidth(1) = 50
            Cellwidth(5) = 50
            Cellwidth(9) = 48
            Cellwidth(13) = 80

            Cellwidth(2) = 50
            Cellwidth(6) = 50
            Cellwidth(10) = 48
            Cellwidth(14) = 80

            Cellwidth(3) = 50
            Cellwidth(7) = 50
            Cellwidth(11) = 50
            Cellwidth(15) = 55

            ' Page 1 prints rows 0–9, page 2 rows 10–19 and so on; with 25 rows, page 3 draws rows
            ' 20–24 and stops at the row count.
            Seite += 1
            If Seite = 1 Then
                StartRow = 0
                LastRow = 9
            End If

            If Seite = 2 Then
                StartRow = 10
                LastRow = 19
            End If

            If Seite = 3 Then
                StartRow = 20
                LastRow = 29
            End If

            If Seite = 4 Then
                StartRow = 30
                LastRow = 39
            End If

            ' PreparePrintA draws the page header and returns an array whose second element is the
            ' y position where the body may begin.
            If MyParent._Printer.UseGUID Then
                Start = MyParent.PreparePrintA(PrintDocument1, e, "Wine Analysis", "Scan Protocol", Seite, AnzahlSeiten, MyParent._lang.GetLangVal("frmWeinscan", "Ueberschrift"), True)
            Else
                Start = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, AnzahlSeiten, MyParent._lang.GetLangVal("frmWeinscan", "Ueberschrift"), True)
            End If

            ' Body text starts 20 units below the y value returned in Start(1).
            DisplayY = CSng(Start(1)) + 20

            Dim br As New SolidBrush(Color.Black)
            Try
                Using BodyFont1 As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
                    fTextheight = e.Graphics.MeasureString("TEST", BodyFont1).Height
                    DisplayX = 40
                    sText = MyParent._lang.GetLangVal("General", "Datum") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 200
                    sText = MyParent.Get_Date_String
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 400
                    sText = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 560
                    ' The time shown is the current system time, while the date comes from the
                    ' parent's Get_Date_String.
                    sText = TimeString
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 700
                    sText = MyParent._lang.GetLangVal("General", "Anwender") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 900
                    sText = MyParent._MN_User.User_Name
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayY += CSng(1.5 * fTextheight)

                    DisplayX = 40
                    sText = MyParent._lang.GetLangVal("General", "Computer") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 200
                    sText = MyParent._MN_User.Computer_Name
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 400
                    sText = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 560
                    sText = MyParent._Scans(0).DetectorName
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 700
                    sText = MyParent._lang.GetLangVal("General", "Bandbreite") & " : "
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 900
                    sText = " 4 nm"
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayY += 2 * fTextheight

                    DisplayX = 40
                    sText = MyParent._lang.GetLangVal("frmExperiment", "GroupBox2") & " :"
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 200
                    sText = MyParent._Scans(0).ExperimentTitle
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 400
                    sText = MyParent._lang.GetLangVal("frmScandaten", "GroupBox3") & " :"
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 560
                    sText = MyParent._Scans(0).Minimum_X_Value & " nm " & MyParent._lang.GetLangVal("frmIQK", "bis") & " " & MyParent._Scans(0).Maximum_X_Value & " nm"
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 700
                    sText = MyParent._lang.GetLangVal("frmScan", "lblGFaktor") & " :"
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 900
                    If chkRaw.Checked = False Then
                        sText = MyParent._Scans(0).Smooth_Factor.ToString(CI)
                    Else
                        sText = "1"
                    End If
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    DisplayX = 1000
                    sText = MyParent._lang.GetLangVal("frmFarbe", "lblICUMSA Bier")
                    ' The label text contains ":X", which is replaced by the current factor text,
                    ' for example ":2.5".
                    sText = sText.Replace(":X", ":" & txtFaktor.Text.Trim)
                    e.Graphics.DrawString(sText, BodyFont1, br, DisplayX, DisplayY)

                    Dim i As Integer

                    DisplayY += 2 * fTextheight1
                    DisplayX = 40
                    Text = GetGridString(-1)
                    Using BodyFont2 As New System.Drawing.Font("Arial", 9, FontStyle.Bold)
                        ' Columns 1 to 17 run from the sample name to anthocyanins; user, date,
                        ' time, factor, smoothing and the hidden ScanIndex are not printed.
                        For i = 1 To 17
                            e.Graphics.DrawString(Text(i), BodyFont2, br, DisplayX, DisplayY)
                            If i < 17 Then DisplayX += Cellwidth(i - 1)
                        Next
                    End Using
                    DisplayY += 1.5 * fTextheight2

                    For Z As Integer = StartRow To LastRow
                        DisplayX = 40
                        ' Stops at the end of the grid, so the last page may hold fewer than ten
                        ' rows.
                        If Z >= Grid1.Rows.Count Then Exit For
                        Text = GetGridString(Z)
                        Using BodyFont2 As New System.Drawing.Font("Arial", 9, FontStyle.Regular)
                            For i = 1 To 17
                                e.Graphics.DrawString(Text(i), BodyFont2, br, DisplayX, DisplayY)
                                If i < 17 Then DisplayX += Cellwidth(i - 1)
                            Next
                        End Using
                        DisplayY += 1.5 * fTextheight2
                    Next Z

                    'Signatur
                    DisplayY += 4 * fTextheight1    'Zwischenraum
                    ' The signature block starts at 80 % of the page's long side plus the 40-unit
                    ' margin.
                    DisplayX = 40 + nWidth * 0.8
                    Using BodyFont3 As New System.Drawing.Font("Arial", 10, FontStyle.Bold)
                        e.Graphics.DrawString("________________", BodyFont3, br, DisplayX, DisplayY)
                        DisplayY += fTextheight1
                        e.Graphics.DrawString(MyParent._lang.GetLangVal("PR", "Signature"), BodyFont3, br, DisplayX, DisplayY)
                    End Using

                    'Seite
                    If Seite = AnzahlSeiten Then
                        ' On the last page the language is restored here before leaving early; the
                        ' Finally blocks still run on this exit.
                        e.HasMorePages = False
                        MyParent.SetFormLanguage()
                        Exit Sub
                    Else
                        e.HasMorePages = True
                    End If
                End Using
            Finally
                If br IsNot Nothing Then
                    br.Dispose()
                End If
            End Try
        Catch ex As Exception
            WriteError("Sub PrintDocument1_PrintPage", ex)
            ' Any drawing error ends the job instead of requesting further pages.
            e.HasMorePages = False
        Finally
            Start = Nothing
            Text = Nothing
            Start = Nothing
            Text = Nothing
            MaxPaintArea = Nothing
            nHeight = 0
            nWidth = 0
            fTextheight = 0.0F
            fTextheight1 = 0.0F
            fTextheight2 = 0.0F
            DisplayX = 0.0F
            DisplayY = 0.0F
            sText = String.Empty
            sText = Nothing
        End Try
        ' Restores the form language after every page that did not already exit above.
        MyParent.SetFormLanguage()
    End Sub
End Class
