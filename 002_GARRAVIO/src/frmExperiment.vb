' Lets the user edit the descriptive fields of the parent frmUVIS's scans, then checks them, fills
' "not_set" defaults and exports by Save_Type: a text file with a semicolon header, office tables
' of the present scan or of all scans on a shared wavelength grid, a netCDF file of all
' non-deleted scans with their settings, a peak netCDF of the present scan, or a printout.
' SetMyParent must come first, as Load and the handlers use MyParent unchecked. After Load, the
' handlers write edits straight into the scan whose array index is lstEScan's selected index.
' FormClosing blocks closing until IsSaved, which cmdOK_Click sets before closing.
Imports System.Text
Imports Microsoft.Win32
Imports System.Globalization
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.OracleClient

Imports System.Runtime.InteropServices

Friend Class frmExperiment
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Main form that owns the scan array, language table, settings, writer and progress bar used
    ''' throughout. It is set through SetMyParent and read without a Nothing check, so it must be
    ''' assigned before Load or any handler runs.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture for the number-to-text conversions and for the DataSet and DataTable
    ''' locales, so exported numbers use a period as decimal separator whatever the user's regional
    ''' settings are.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Text set through Output and appended unchanged after the header block in SaveASCII; no other
    ''' export reads it.
    ''' </summary>
    Private Out As String = String.Empty
    ''' <summary>
    ''' Target path for the ascii, andi and netcdf exports, set through Save_Path; the office
    ''' exports write to MyParent.Scan_Export_Path instead. Shown also puts it in the file-name box,
    ''' and Load takes a file name from it when the scan has none.
    ''' </summary>
    Private Path As String = String.Empty
    ''' <summary>
    ''' Builder for the ascii export text, created anew in SaveASCII with a starting capacity of
    ''' 2000 characters.
    ''' </summary>
    Private Ausgabe As StringBuilder = Nothing
    ''' <summary>
    ''' Export type set through Save_Type. cmdOK_Click dispatches on "ascii", "excel", "netcdf",
    ''' "andi", "print", "openoffice" and "checkscan"; Load also uses it to choose the scan shown
    ''' and whether txtDatei is enabled.
    ''' </summary>
    Private Typus As String = String.Empty
    ''' <summary>
    ''' Common wavelength grid built by MakeDataSetAll and read by FillTab, which sizes its rows
    ''' from it; FillTab therefore depends on MakeDataSetAll having filled the grid first.
    ''' </summary>
    Private XWerte() As Double = Nothing
    ''' <summary>
    ''' Stays False while Load fills the controls, so the change handlers do not write half-loaded
    ''' values back into the scans; it is set True at the end of Load and again in Shown.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' True while Set_Text clears and refills lstKüvette, so the selection handlers ignore the
    ''' index changes this causes.
    ''' </summary>
    Private LanguageChanges As Boolean = False
    ''' <summary>
    ''' Row of lstEScan to select at the end of Load; -99 means none, and only values of 0 or more
    ''' are applied.
    ''' </summary>
    Private CriticalRow As Integer = -99
    ''' <summary>
    ''' Filled by CheckScans: entry 0 holds the index of the scan that failed, entry 1 a code for
    ''' the empty field (0 or 1 title, 2 sample name, 3 sample ID, 4 company). cmdOK_Click uses both
    ''' to select the row and focus the box.
    ''' </summary>
    Private ErrorField(1) As Integer
    ''' <summary>
    ''' Index passed to MyParent.Get_Export_Interval2, which returns the point stride used by the
    ''' table exports.
    ''' </summary>
    Private SetExportIntervalIndex As Integer = 0
    ''' <summary>
    ''' Closing is cancelled while this is False. The edit handlers reset it to False; a successful
    ''' ascii or table export and cmdOK_Click set it to True.
    ''' </summary>
    Private IsSaved As Boolean = False
    ''' <summary>
    ''' DataSet built by MakeDataSet or MakeDataSetAll and passed to MyParent.SaveOfficeTable; each
    ''' build replaces it with a new one.
    ''' </summary>
    Private nds As DataSet = Nothing

    Friend WriteOnly Property Set_Export_Interval_Index() As Integer
        Set(ByVal value As Integer)
            SetExportIntervalIndex = value
        End Set
    End Property

    Friend WriteOnly Property Save_Path() As String
        Set(ByVal value As String)
            Path = value
        End Set
    End Property

    Friend WriteOnly Property Output() As String
        Set(ByVal value As String)
            Out = value
        End Set
    End Property

    ''' <summary>
    ''' For the print type the setter builds the OK button's tooltip from two language strings, so
    ''' it needs MyParent and its language table; the setter has no Try, so calling it before
    ''' SetMyParent throws to the caller.
    ''' </summary>
    Friend WriteOnly Property Save_Type() As String
        Set(ByVal value As String)
            Typus = value
            If Typus = "print" Then ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))

        End Set
    End Property

    Friend WriteOnly Property Critical_Row() As Integer
        Set(ByVal value As Integer)
            CriticalRow = value
        End Set
    End Property

    ''' <summary>
    ''' Runs when the OK button is disposed along with the form. A non-empty company box is copied
    ''' into the user profile, which Load later offers as the default company; an empty box leaves
    ''' the stored name unchanged.
    ''' </summary>
    Private Sub cmdOK_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Disposed
        If txtFirma.Text <> String.Empty Then MyParent._MN_User.Company_Name = txtFirma.Text
    End Sub

    ''' <summary>
    ''' Any close, such as from the title bar, is cancelled while the form is not yet disposed and
    ''' IsSaved is False. cmdOK_Click sets IsSaved before it calls Close, so the close it requests
    ''' goes through.
    ''' </summary>
    Private Sub frmExperiment_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            If IsDisposed = False AndAlso IsSaved = False Then e.Cancel = True
        Catch ex As Exception
            WriteError("Sub frmExperiment_FormClosing", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Called by cmdOK_Click right after Close. It runs the form's Dispose(True) and suppresses
    ''' finalization; any exception is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()

        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Empties and drops the builder, disposes the DataSet and resets the fields. Afterwards
    ''' ErrorField is Nothing, so CheckScans would end in its Catch and return False on this
    ''' instance.
    ''' </summary>
    Private Overloads Sub CleanUp()

        Try
            If Not Ausgabe Is Nothing Then
                Ausgabe.Remove(0, Ausgabe.Length)
                Ausgabe = Nothing

            End If
            If Not nds Is Nothing Then
                nds.Dispose()
                nds = Nothing
            End If


            ErrorField = Nothing
            XWerte = Nothing
            ErrorField = Nothing
            XWerte = Nothing
            Out = String.Empty
            Path = String.Empty
            Typus = String.Empty
            Out = Nothing
            Path = Nothing
            Typus = Nothing
            ' Assigning Nothing to a value-type field gives its default, so the flags and IsSaved
            ' become False, and CriticalRow becomes 0 rather than its initial -99.
            IsActivated = Nothing
            LanguageChanges = Nothing
            CriticalRow = Nothing
            SetExportIntervalIndex = Nothing
            IsSaved = Nothing
            ' MyParent stays: cmdOK_Disposed, which runs after CleanUp, keeps the company name.
            CI = Nothing
            ' UseWaitCursor applies to the whole application, so it is reset here as well as after
            ' each export.
            Windows.Forms.Application.UseWaitCursor = False
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Errors go to the parent's log. If that fails, the error is dropped rather than thrown
    ''' from a Catch block.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Try
            ' The log text has the form "Form <Name>, <Caller>", a line break, then the full
            ' exception text with its stack trace.
            Dim Text As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(Text, e)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Shown runs after Load, so the file-name box that Load set is replaced here: with the whole
    ''' Save_Path when one was given, otherwise with the stored file name of scan 0, even when Load
    ''' showed another scan. A path "C:\data\run1.txt" appears whole here, while Load's fallback
    ''' kept only "run1.txt".
    ''' </summary>
    Private Sub frmExperiment_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' If Load's Try failed before it set the flag, the edit handlers are switched on here
        ' anyway.
        IsActivated = True

        If Path <> String.Empty Then
            txtDatei.Text = Path
        Else
            txtDatei.Text = MyParent._Scans(0).PresentFileName
        End If

    End Sub
    ''' <summary>
    ''' Fills captions and labels from the language table, several with " : " appended, and rebuilds
    ''' the five lstKüvette entries. Clearing the list drops its selection, so Load sets
    ''' SelectedIndex 0 again afterwards.
    ''' </summary>
    Friend Sub Set_Text()

        LanguageChanges = True

        Try

            Me.Text = MyParent._lang.GetLangVal("frmExperiment", "Me.Text")
            GroupBox1.Text = MyParent._lang.GetLangVal("General", "Probe")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmExperiment", "GroupBox2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmExperiment", "GroupBox3")
            GroupBox4.Text = MyParent._lang.GetLangVal("General", "AScan")
            GroupBox5.Text = MyParent._lang.GetLangVal("frmExperiment", "GeneralTitle")
            Label1.Text = MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : "
            Label2.Text = MyParent._lang.GetLangVal("General", "Bezeichnung") & " : "
            Label3.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : "
            Label4.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
            Label5.Text = MyParent._lang.GetLangVal("General", "Datum") & " : "
            Label7.Text = MyParent._lang.GetLangVal("Photometer", "SN") & " : "
            Label8.Text = MyParent._lang.GetLangVal("General", "ProbenNummer")
            Label9.Text = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
            Label10.Text = MyParent._lang.GetLangVal("frmScandaten", "Label4") & " : "
            Label11.Text = MyParent._lang.GetLangVal("Print", "S1Z5")
            Label12.Text = MyParent._lang.GetLangVal("frmExperiment", "Label12")
            Label14.Text = MyParent._lang.GetLangVal("General", "Dateiname") & " : "
            lstKüvette.Items.Clear()
            lstKüvette.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item1"))
            lstKüvette.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item2"))
            lstKüvette.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item3"))
            lstKüvette.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item4"))
            lstKüvette.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item5"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try

        ' Reset after the Try, so an error inside still lets the selection handlers work again.
        LanguageChanges = False

    End Sub
    Public Sub New()

        MyBase.New()

        ' If InitializeComponent throws, WriteError meets a MyParent that is still Nothing and
        ' drops the error in its own Catch, so the failure is not logged.
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Set by the caller before anything else; SaveCDF and SaveUVVIS hand the same parent to
    ''' clsNetCDF.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            SetMyParent = MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    Private Sub frmExperiment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The size is fixed at 670 by 600, 12 higher when Runs_On_Vista is False, and locked at
        ' the end of Load by setting minimum and maximum size to it.
        Me.Width = 670
        Me.Height = 600
        If MyParent.Runs_On_Vista = False Then Me.Height += 12

        Try
            Set_Text()
            lstEScan.Items.Clear()
            Dim ScanIndex As Int32 = 0
            ' One entry per array element, deleted scans included and marked with the extra text,
            ' so lstEScan.SelectedIndex is also the index into MyParent._Scans; the edit handlers
            ' rely on this. A deleted third scan, for example, reads as the add text, "3" and the
            ' delete text.
            For ScanIndex = 0 To MyParent._Scans.GetUpperBound(0)

                If MyParent._Scans(ScanIndex).IsDeleted = False Then
                    lstEScan.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstEScan AddScan") & (ScanIndex + 1).ToString(CI))
                Else
                    lstEScan.Items.Add(MyParent._lang.GetLangVal("frmExperiment", "lstEScan AddScan") & (ScanIndex + 1).ToString(CI) & MyParent._lang.GetLangVal("frmExperiment", "lstEScan DeleteScan"))
                End If

            Next

            ' The three labels are shown only when IsSave is on; the same flag makes CheckScans
            ' insist on sample ID and company.
            If MyParent._Software.IsSave Then
                Label17.Visible = True
                Label15.Visible = True
                Label6.Visible = True
            Else
                Label17.Visible = False
                Label15.Visible = False
                Label6.Visible = False
            End If
            ' IsActivated is still False here, so selecting entries does not write back to any
            ' scan. The fields below are filled by hand from the scan shown: the present scan for
            ' the one-scan exports (ASCII, ANDI), which write these fields with its data, else the
            ' first scan.
            Dim Aktiv As Integer = 0
            If Typus = "ascii" Or Typus = "andi" Then Aktiv = MyParent._Scan_Values.PresentScan
            lstEScan.SelectedIndex = Aktiv
            lstKüvette.SelectedIndex = 0

            txtExperimentTitle.Text = MyParent._Scans(Aktiv).GeneralExperimentTitle
            ' Time and date both come from the scan's DateStamp, formatted with TimeFormat and
            ' DateFormat from the software settings.
            txtUhr.Text = Format(MyParent._Scans(Aktiv).DateStamp, MyParent._Software.TimeFormat)
            txtDatum.Text = Format(MyParent._Scans(Aktiv).DateStamp, MyParent._Software.DateFormat)
            ' The photometer box shows one of two fixed device names, chosen by whether the
            ' connection type is UV_VIS; the ascii and table exports write this text.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then txtPhotometer.Text = "QUARIRIA® UV/VIS" Else txtPhotometer.Text = "QUARIRIA® VIS"

            txtSN.Text = MyParent._Scans(Aktiv).DetectorName
            txtFirma.Text = MyParent._Scans(Aktiv).Company
            ' The scan's own company comes first, then the user profile's company name; "not_set"
            ' follows further down if both are empty.
            If txtFirma.Text = String.Empty Then txtFirma.Text = MyParent._MN_User.Company_Name

            txtTitle.Text = MyParent._Scans(Aktiv).ExperimentTitle
            txtSampleName.Text = MyParent._Scans(Aktiv).SampleName
            lstKüvette.Text = MyParent._Scans(Aktiv).SampleAmount
            txtSampleComments.Text = MyParent._Scans(Aktiv).SampleComments
            txtSampleID.Text = MyParent._Scans(Aktiv).SampleID
            ' Shown overwrites this box; what lasts is the write-back below, which stores a name
            ' in the scan when it had none.
            txtDatei.Text = MyParent._Scans(Aktiv).PresentFileName

            ' Empty fields get "not_set", both in the box and in the scan shown. Other scans are
            ' handled in cmdOK_Click.
            If txtTitle.Text = String.Empty Then
                txtTitle.Text = "not_set"
                MyParent._Scans(Aktiv).ExperimentTitle = txtTitle.Text
            End If
            If txtSampleID.Text = String.Empty Then
                txtSampleID.Text = "not_set"
                MyParent._Scans(Aktiv).SampleID = txtSampleID.Text
            End If
            If txtSampleComments.Text = String.Empty Then
                txtSampleComments.Text = "not_set"
                MyParent._Scans(Aktiv).SampleComments = txtSampleComments.Text
            End If
            If txtSampleName.Text = String.Empty Then
                txtSampleName.Text = "not_set"
                MyParent._Scans(Aktiv).SampleName = txtSampleName.Text
            End If
            ' With no stored file name, the part of Path after the last backslash is used. For
            ' example, "C:\data\run1.txt" gives "run1.txt"; a Path without a (back)slash is used
            ' whole.
            If txtDatei.Text = String.Empty Then
                Dim LastIndex As Integer = Path.LastIndexOfAny(New Char() {"\"c, "/"c})

                If LastIndex > -1 Then
                    txtDatei.Text = Path.Substring(LastIndex + 1)
                Else
                    txtDatei.Text = Path
                End If
                MyParent._Scans(Aktiv).PresentFileName = txtDatei.Text
            End If

            If txtFirma.Text = String.Empty Then
                txtFirma.Text = "not_set"
                MyParent._Scans(Aktiv).Company = txtFirma.Text
            End If

            ' Only the excel type enables txtDatei here; the other types keep the Enabled state it
            ' has from the designer.
            If Typus = "excel" Then
                txtDatei.Enabled = True
            End If

            ' Critical_Row lets a caller pick the row; the value is applied only when it is 0 or
            ' more.
            If CriticalRow > -1 Then lstEScan.SelectedIndex = CriticalRow
            IsActivated = True
            ' Setting minimum and maximum to the current size keeps the form from being resized.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the box contents, which for this type Load took from the present scan, but reads
    ''' Derivation and ParentScan straight from the present scan. Each header line is label;value,
    ''' for example "&lt;sample name label&gt;;buffer A". The date line also carries the time label
    ''' and time, and a blank line separates the header from Out.
    ''' </summary>
    Private Sub SaveASCII()

        Dim ActiveScan As Integer = MyParent._Scan_Values.PresentScan

        Try

            Ausgabe = New System.Text.StringBuilder(2000)
            Ausgabe.Append(MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : " & ";" & txtTitle.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("General", "Bezeichnung") & ";" & txtSampleName.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & ";" & lstKüvette.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("General", "ProbenNummer") & ";" & txtSampleID.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("frmExperiment", "Label6") & ";" & MyParent._MN_User.User_Name & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("General", "Datum") & ";" & txtDatum.Text & ";" & MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : ;" & txtUhr.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & ";" & txtPhotometer.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("Photometer", "SN") & ";" & txtSN.Text & vbNewLine)
            Ausgabe.Append(MyParent._lang.GetLangVal("General", "Dateiname") & ";" & txtDatei.Text & vbNewLine)
            ' The two derivation lines appear only for derived scans, with Derivation above 0: the
            ' first gives the order, the second "Scan(<ParentScan>)".
            If MyParent._Scans(ActiveScan).Derivation > 0 Then
                Ausgabe.Append(MyParent._lang.GetLangVal("frmScans", "Ableitung") & ";" & MyParent._Scans(ActiveScan).Derivation.ToString(CI) & vbNewLine)
                Ausgabe.Append(MyParent._lang.GetLangVal("frmScans", "Ableitung") & "; Scan(" & MyParent._Scans(ActiveScan).ParentScan & ")" & vbNewLine)
            End If
            Ausgabe.Append(vbNewLine)
            Ausgabe.Append(Out)

            ' FileMode.Create replaces any existing file, and the text is encoded as windows-1252.
            ' IsSaved follows the writer's result; after an exception it keeps its previous value.
            If MyParent._Writer.SaveText(Ausgabe.ToString, Path, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252")) Then
                IsSaved = True
            Else
                IsSaved = False
            End If

        Catch ex As Exception
            WriteError("Sub SaveASCIIS", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Export_All_Scans selects the all-scan or the present-scan DataSet. The builder adds row
    ''' counts into Rows, and the export counts as saved only when SaveOfficeTable reports the same
    ''' number of rows; a failed build leaves SavedRows at 0. SaveEXCEL differs only in passing True
    ''' as the second argument.
    ''' </summary>
    Private Sub SaveOpenOffice()

        Try

            Dim Rows As Integer = 0
            Dim SavedRows As Integer = 0

            If MyParent._Scan_Settings.Export_All_Scans Then
                If MakeDataSetAll(Rows) Then SavedRows = MyParent.SaveOfficeTable(nds, False, MyParent.Scan_Export_Path, False)
            Else
                If MakeDataSet(Rows) Then SavedRows = MyParent.SaveOfficeTable(nds, False, MyParent.Scan_Export_Path, False)
            End If
            If SavedRows = Rows Then
                IsSaved = True
            Else
                IsSaved = False
            End If
        Catch ex As Exception
            WriteError("Sub SaveOpenOffice", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Same as SaveOpenOffice, with True as SaveOfficeTable's second argument.
    ''' </summary>
    Private Sub SaveEXCEL()

        Try


            Dim Rows As Integer = 0
            Dim SavedRows As Integer = 0

            If MyParent._Scan_Settings.Export_All_Scans Then
                If MakeDataSetAll(Rows) Then SavedRows = MyParent.SaveOfficeTable(nds, True, MyParent.Scan_Export_Path, False)
            Else
                If MakeDataSet(Rows) Then SavedRows = MyParent.SaveOfficeTable(nds, True, MyParent.Scan_Export_Path, False)
            End If
            If SavedRows = Rows Then
                IsSaved = True
            Else
                IsSaved = False
            End If
        Catch ex As Exception
            WriteError("Sub SaveEXCEL", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Builds two tables for the present scan: "Scan_Information" with label and value pairs taken
    ''' from the boxes, and "Scan_Data" with one row per exported point. Zeilen is ByRef and grows
    ''' by both row counts. True means both tables are in nds; False means an exception was logged
    ''' and nds may hold fewer tables.
    ''' </summary>
    Private Function MakeDataSet(ByRef Zeilen As Integer) As Boolean
        Dim dr As DataRow = Nothing

        Try


            Dim ActiveScan As Integer = MyParent._Scan_Values.PresentScan

            Dim PresentScan As frmUVIS.Scan = MyParent._Scans(ActiveScan)

            nds = New DataSet
            nds.Locale = CI

            Using dt As DataTable = New DataTable(MyParent.CheckTabname("Scan_Information"))

                dt.Locale = CI


                ' The progress bar runs from 0 to the scan's last point index and is advanced with
                ' the loop index below.
                MyParent.ToolStripProgressBar1.Minimum = 0
                MyParent.ToolStripProgressBar1.Maximum = PresentScan.XPoint.GetUpperBound(0)
                MyParent.ToolStripProgressBar1.Value = 0
                MyParent.ToolStripProgressBar1.Visible = True

                With dt

                    ' Four text columns; the rows below fill only the first two, label and value.
                    .Columns.Add("_1", Type.GetType("System.String"))
                    .Columns.Add("_2", Type.GetType("System.String"))
                    .Columns.Add("_3", Type.GetType("System.String"))
                    .Columns.Add("_4", Type.GetType("System.String"))
                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : "
                    dr.Item(1) = txtTitle.Text
                    .Rows.Add(dr)


                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "Bezeichnung") & " : "
                    dr.Item(1) = txtSampleName.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : "
                    dr.Item(1) = lstKüvette.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "ProbenNummer")
                    dr.Item(1) = txtSampleID.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmExperiment", "Label6")
                    dr.Item(1) = MyParent._MN_User.User_Name
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "Datum") & " : "
                    dr.Item(1) = txtDatum.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
                    dr.Item(1) = txtUhr.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                    dr.Item(1) = txtPhotometer.Text
                    .Rows.Add(dr)


                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("Photometer", "SN") & " : "
                    dr.Item(1) = txtSN.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "Dateiname") & " : "
                    dr.Item(1) = txtDatei.Text
                    .Rows.Add(dr)

                    ' TimeStamp is written in invariant form, the GUID row only when the printer
                    ' settings ask for it, and the derivation row only for derived scans.
                    dr = .NewRow
                    dr.Item(0) = "TimeStamp = "
                    dr.Item(1) = MyParent._Scans(ActiveScan).TimeStamp.ToString(CI)
                    .Rows.Add(dr)

                    If MyParent._Printer.UseGUID Then
                        dr = .NewRow
                        dr.Item(0) = "GUID : "
                        dr.Item(1) = MyParent._Scans(ActiveScan).GUID
                        .Rows.Add(dr)
                    End If

                    If MyParent._Scans(ActiveScan).Derivation > 0 Then
                        dr = .NewRow
                        dr.Item(0) = MyParent._lang.GetLangVal("frmScans", "Ableitung") & " = "
                        dr.Item(1) = "Scan(" & MyParent._Scans(ActiveScan).ParentScan & ")"
                        .Rows.Add(dr)
                    End If
                End With

                nds.Tables.Add(dt)
                ' Zeilen accumulates the rows of both tables so the caller can compare it with the
                ' rows SaveOfficeTable reports.
                Zeilen += dt.Rows.Count

            End Using

            ' Seven column headings from the language table, each passed through CheckTabname,
            ' used in this order for point number, wavelength in nm, the E, G, T and TG series,
            ' and at index 6 the zero line. MakeDataSetAll builds the same array.
            Dim SK() As String = {MyParent.CheckTabname(MyParent._lang.GetLangVal("frmStatistik", "Spalte1")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " [nm]"), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte2")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte3")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte5")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte7")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte6"))}

            Using dtscan As DataTable = New DataTable(MyParent.CheckTabname("Scan_Data"))
                Dim Steps As Int32 = 0

                dtscan.Locale = CI

                With dtscan

                    .Columns.Add(SK(0), Type.GetType("System.Double"))
                    .Columns.Add(SK(1), Type.GetType("System.Double"))
                    .Columns.Add(SK(2), Type.GetType("System.Double"))
                    .Columns.Add(SK(3), Type.GetType("System.Double"))
                    .Columns.Add(SK(4), Type.GetType("System.Double"))
                    .Columns.Add(SK(5), Type.GetType("System.Double"))
                    ' The zero-line column exists only when the scan has Null_Is_Calculated, and
                    ' item 6 is filled under the same condition, so column count and item index
                    ' stay in step.
                    If MyParent._Scans(ActiveScan).Null_Is_Calculated Then .Columns.Add(SK(6), Type.GetType("System.Double"))

                    ' Steps is the stride through the points and must be at least 1, since a VB
                    ' For loop with Step 0 never ends. With 11 points and Steps 5 the rows take
                    ' point indexes 0, 5 and 10 and are numbered 1, 6 and 11.
                    Steps = MyParent.Get_Export_Interval2(SetExportIntervalIndex)

                    For i2 As Int32 = 0 To PresentScan.XPoint.GetUpperBound(0) Step Steps

                        dr = .NewRow
                        dr.Item(0) = i2 + 1
                        ' Wavelength is rounded to 2 decimals, E and G to 3, T and TG to 2.
                        dr.Item(1) = Math.Round(PresentScan.XPoint(i2), 2)
                        dr.Item(2) = Math.Round(PresentScan.EPoint(i2), 3)
                        dr.Item(3) = Math.Round(PresentScan.GPoint(i2), 3)
                        dr.Item(4) = Math.Round(PresentScan.TPoint(i2), 2)
                        dr.Item(5) = Math.Round(PresentScan.TGPoint(i2), 2)

                        If MyParent._Scans(ActiveScan).Null_Is_Calculated Then dr.Item(6) = Math.Round(PresentScan.ZPoint(i2), 3)
                        MyParent.ToolStripProgressBar1.Value = i2
                        .Rows.Add(dr)
                    Next

                End With
                nds.Tables.Add(dtscan)
                Zeilen += dtscan.Rows.Count
                MyParent.ToolStripProgressBar1.Visible = False

                Return True

            End Using

        Catch ex As Exception
            WriteError("Function MakeDataSet", ex)
            ' On failure the progress bar is hidden and the function falls through to Return
            ' False.
            MyParent.ToolStripProgressBar1.Visible = False
        Finally
            dr = Nothing
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Puts all non-deleted scans side by side: an information table with a column per scan, then
    ''' tables from E, G, T and TG values, and a zero-line table if any scan has one. The data
    ''' tables share the grid XWerte, so scans covering different wavelength ranges line up by
    ''' wavelength, and cells a scan does not reach become 0 in CheckTab. Progress runs from 0 to 6
    ''' across the stages, and the wait cursor stays on throughout.
    ''' </summary>
    Private Function MakeDataSetAll(ByRef Zeilen As Integer) As Boolean

        nds = New DataSet
        nds.Locale = CI


        Windows.Forms.Application.UseWaitCursor = True

        Dim dr As DataRow = Nothing

        Try

            Dim SK() As String = {MyParent.CheckTabname(MyParent._lang.GetLangVal("frmStatistik", "Spalte1")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " [nm]"), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte2")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte3")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte5")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte7")), MyParent.CheckTabname(MyParent._lang.GetLangVal("frmExperiment", "Spalte6"))}

            Dim Steps As Integer = MyParent.Get_Export_Interval2(SetExportIntervalIndex)
            Dim ActiveScan As Integer = MyParent._Scan_Values.PresentScan

            Dim i As Int32 = 0
            Dim AktScan As frmUVIS.Scan = Nothing
            Dim LastScanNo As Integer = 0
            ' startWert begins at 3000 and MaxXWert at -99 before both are handed to
            ' Set_Min_Max_WL; the grid below starts from startWert as it stands after that call.
            Dim MaxXWert As Double = -99
            Dim startWert As Double = 3000

            'Header_Data
            Using dtall As DataTable = New DataTable(MyParent.CheckTabname("Scan_Information"))

                dtall.Locale = CI


                MyParent.Set_Min_Max_WL(startWert, MaxXWert)
                ' Points begins at -99 and is handed to Set_Count; the grid gets Points + 1
                ' entries.
                Dim Points As Integer = -99
                MyParent.Set_Count(Points)

                MyParent.ToolStripProgressBar1.Minimum = 0
                MyParent.ToolStripProgressBar1.Maximum = 6
                MyParent.ToolStripProgressBar1.Value = 0
                MyParent.ToolStripProgressBar1.Visible = True

                ' ReDim replaces any earlier grid with one indexed 0 to Points.
                ReDim XWerte(Points)
                XWerte.Initialize()

                For i = 0 To Points
                    ' The grid starts at startWert rounded to a whole number by CInt and steps 0.1
                    ' nm: startWert 400.04 gives 400.0, 400.1, 400.2 and so on. CInt rounds halves
                    ' to even, so 400.5 gives 400 and 401.5 gives 402.
                    XWerte(i) = CInt(startWert) + i * 0.1
                Next


                With dtall

                    .Columns.Add("_0", Type.GetType("System.String"))

                    ' Information columns "_1", "_2" and so on are numbered consecutively over
                    ' non-deleted scans; with the second of three scans deleted there are columns
                    ' _1 and _2, for scans 1 and 3.
                    For i = 0 To MyParent._Scans.Length - 1
                        AktScan = MyParent._Scans(i)
                        If AktScan.IsDeleted = False Then
                            LastScanNo += 1
                            .Columns.Add("_" & LastScanNo.ToString(CI), Type.GetType("System.String"))
                        End If
                    Next

                    dr = .NewRow
                    dr.Item(0) = MyParent._Scans(0).GeneralExperimentTitle
                    .Rows.Add(dr)

                    ' With Item "Scan " the helper writes "Scan " plus the array index + 1, so the
                    ' example above gives "Scan 1" and "Scan 3".
                    MakeDatasetAll_2(dtall, String.Empty, "Scan ")
                    ' Each of these rows gives every scan column the value of its own scan.
                    MakeDatasetAll_2(dtall, MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : ", String.Empty, Function(s) s.ExperimentTitle)
                    MyParent.ToolStripProgressBar1.Value = 1

                    MakeDatasetAll_2(dtall, MyParent._lang.GetLangVal("General", "Bezeichnung") & " : ", String.Empty, Function(s) s.SampleName)
                    MakeDatasetAll_2(dtall, MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : ", String.Empty, Function(s) s.SampleAmount)
                    MakeDatasetAll_2(dtall, MyParent._lang.GetLangVal("General", "ProbenNummer"), String.Empty, Function(s) s.SampleID)

                    ' These rows fill only the first scan column, since user, date, time, device,
                    ' serial and file name come from the boxes and not from the scans.
                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmExperiment", "Label6")
                    dr.Item(1) = MyParent._MN_User.User_Name
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "Datum") & " : "
                    dr.Item(1) = txtDatum.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
                    dr.Item(1) = txtUhr.Text
                    .Rows.Add(dr)


                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                    dr.Item(1) = txtPhotometer.Text
                    .Rows.Add(dr)


                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("Photometer", "SN") & " : "
                    dr.Item(1) = txtSN.Text
                    .Rows.Add(dr)

                    dr = .NewRow
                    dr.Item(0) = MyParent._lang.GetLangVal("General", "Dateiname") & " : "
                    dr.Item(1) = txtDatei.Text
                    .Rows.Add(dr)

                    MakeDatasetAll_2(dtall, "TimeStamp : ", String.Empty, Function(s) s.TimeStamp.ToString(CI))
                    If MyParent._Printer.UseGUID Then MakeDatasetAll_2(dtall, "GUID : ", String.Empty, Function(s) s.GUID)

                    ' The derivation row is added when the present scan is derived, and lists
                    ' ParentScan for each non-deleted scan.
                    If MyParent._Scans(ActiveScan).Derivation > 0 Then
                        MakeDatasetAll_2(dtall, MyParent._lang.GetLangVal("frmScans", "Ableitung") & " : ", String.Empty, Function(s) s.ParentScan)
                    End If
                End With

                nds.Tables.Add(dtall)
                Zeilen += dtall.Rows.Count
                MyParent.ToolStripProgressBar1.Value = 2
            End Using

            Using dtabs As DataTable = New DataTable(MyParent.CheckTabname("Scan_Data_Abs"))

                dtabs.Locale = CI

                ' FillTab adds the number and wavelength columns, one column per non-deleted scan
                ' and one row per Steps-th grid point. Scan data then goes into column LastScanNo,
                ' which reaches 2 for the first scan because columns 0 and 1 hold number and
                ' wavelength.
                FillTab(dtabs, SK(0), SK(1), SK(2), Steps, False)
                LastScanNo = 1
                i = 0

                Dim MxIndex As Integer

                For Each AktScan In MyParent._Scans
                    If AktScan.IsDeleted = False Then
                        LastScanNo += 1
                        ' GetValue is used as the offset, in grid points, of the scan's first
                        ' wavelength from startWert; the inner loop's upper bound uses the same
                        ' call on the scan's last wavelength.
                        MxIndex = frmUVIS.GetValue(startWert, AktScan.XPoint(0))
                        ' Ceiling division: with Steps 5 and MxIndex 12, i = 16 \ 5 = 3, and row 3
                        ' holds grid point 15, so j starts at 15 - 12 = 3 and then moves by 5
                        ' while i moves by 1.
                        i = (MxIndex + Steps - 1) \ Steps


                        ' A scan starting later than startWert has its first point at grid index
                        ' MxIndex: i is the first row at or after it, j the scan's own point on it.
                        ' Rows(i) must already exist. If a scan yields more points than FillTab
                        ' created rows, Rows(i) throws and the Catch below abandons the whole
                        ' export.
                        For j As Integer = i * Steps - MxIndex To (frmUVIS.GetValue(startWert, AktScan.XPoint(AktScan.XPoint.GetUpperBound(0))) - MxIndex) Step Steps

                            With dtabs.Rows(i)
                                .Item(LastScanNo) = Math.Round(AktScan.EPoint(j), 3)
                            End With

                            i += 1
                        Next
                    End If
                Next

                ' CheckTab turns the cells no scan reached into 0 before the table is stored.
                CheckTab(dtabs)
                nds.Tables.Add(dtabs)
                Zeilen += dtabs.Rows.Count
            End Using

            MyParent.ToolStripProgressBar1.Value = 3

            Using dtabssmooth As DataTable = New DataTable(MyParent.CheckTabname("Scan_Data_Abs_Smooth"))

                dtabssmooth.Locale = CI

                ' Same mapping as the table above, filled from GPoint rounded to 3 decimals.
                FillTab(dtabssmooth, SK(0), SK(1), SK(3), Steps, False)
                LastScanNo = 1
                i = 0

                Dim MxIndex As Integer

                For Each AktScan In MyParent._Scans
                    If AktScan.IsDeleted = False Then
                        LastScanNo += 1
                        MxIndex = frmUVIS.GetValue(startWert, AktScan.XPoint(0))

                        i = (MxIndex + Steps - 1) \ Steps
                        For j As Integer = i * Steps - MxIndex To (frmUVIS.GetValue(startWert, AktScan.XPoint(AktScan.XPoint.GetUpperBound(0))) - MxIndex) Step Steps

                            With dtabssmooth.Rows(i)
                                .Item(LastScanNo) = Math.Round(AktScan.GPoint(j), 3)
                            End With

                            i += 1
                        Next
                    End If
                Next

                CheckTab(dtabssmooth)
                nds.Tables.Add(dtabssmooth)
                Zeilen += dtabssmooth.Rows.Count

            End Using

            MyParent.ToolStripProgressBar1.Value = 4

            Using dttrans As DataTable = New DataTable(MyParent.CheckTabname("Scan_Data_Trans"))

                dttrans.Locale = CI

                ' Same mapping, filled from TPoint rounded to 2 decimals.
                FillTab(dttrans, SK(0), SK(1), SK(4), Steps, False)
                LastScanNo = 1
                i = 0

                Dim MxIndex As Integer

                For Each AktScan In MyParent._Scans
                    If AktScan.IsDeleted = False Then
                        LastScanNo += 1
                        MxIndex = frmUVIS.GetValue(startWert, AktScan.XPoint(0))

                        i = (MxIndex + Steps - 1) \ Steps
                        For j As Integer = i * Steps - MxIndex To (frmUVIS.GetValue(startWert, AktScan.XPoint(AktScan.XPoint.GetUpperBound(0))) - MxIndex) Step Steps

                            With dttrans.Rows(i)
                                .Item(LastScanNo) = Math.Round(AktScan.TPoint(j), 2)
                            End With

                            i += 1
                        Next
                    End If
                Next

                CheckTab(dttrans)
                nds.Tables.Add(dttrans)
                Zeilen += dttrans.Rows.Count

            End Using

            MyParent.ToolStripProgressBar1.Value = 5

            Using dttranssmooth As DataTable = New DataTable(MyParent.CheckTabname("Scan_Data_Trans_Smooth"))

                dttranssmooth.Locale = CI

                ' Same mapping, filled from TGPoint rounded to 2 decimals.
                FillTab(dttranssmooth, SK(0), SK(1), SK(5), Steps, False)
                LastScanNo = 1
                i = 0

                Dim MxIndex As Integer

                For Each AktScan In MyParent._Scans
                    If AktScan.IsDeleted = False Then
                        LastScanNo += 1
                        MxIndex = frmUVIS.GetValue(startWert, AktScan.XPoint(0))

                        i = (MxIndex + Steps - 1) \ Steps
                        For j As Integer = i * Steps - MxIndex To (frmUVIS.GetValue(startWert, AktScan.XPoint(AktScan.XPoint.GetUpperBound(0))) - MxIndex) Step Steps

                            With dttranssmooth.Rows(i)
                                .Item(LastScanNo) = Math.Round(AktScan.TGPoint(j), 2)
                            End With

                            i += 1
                        Next
                    End If
                Next

                CheckTab(dttranssmooth)
                nds.Tables.Add(dttranssmooth)
                Zeilen += dttranssmooth.Rows.Count

            End Using

            LastScanNo = 0

            ' Counts the scans that are not deleted and have a zero line; the zero table is built
            ' only if there is at least one.
            For Each AktScan In MyParent._Scans
                If AktScan.IsDeleted = False AndAlso AktScan.Null_Is_Calculated Then LastScanNo += 1
            Next

            MyParent.ToolStripProgressBar1.Value = 6

            If LastScanNo > 0 Then

                Using dtzero As DataTable = New DataTable(MyParent.CheckTabname("Scan_Zero"))

                    dtzero.Locale = CI

                    ' IsZero True limits the columns to zero-line scans, and the loop below uses
                    ' the same condition, so LastScanNo stays aligned with those columns.
                    FillTab(dtzero, SK(0), SK(1), SK(6), Steps, True)

                    LastScanNo = 1
                    i = 0
                    Dim MxIndex As Integer

                    For Each AktScan In MyParent._Scans
                        If AktScan.IsDeleted = False AndAlso AktScan.Null_Is_Calculated Then
                            LastScanNo += 1
                            MxIndex = frmUVIS.GetValue(startWert, AktScan.XPoint(0))

                            i = (MxIndex + Steps - 1) \ Steps
                            For j As Integer = i * Steps - MxIndex To (frmUVIS.GetValue(startWert, AktScan.XPoint(AktScan.XPoint.GetUpperBound(0))) - MxIndex) Step Steps

                                With dtzero.Rows(i)
                                    .Item(LastScanNo) = Math.Round(AktScan.ZPoint(j), 3)
                                End With

                                i += 1
                            Next
                        End If
                    Next

                    CheckTab(dtzero)
                    nds.Tables.Add(dtzero)
                End Using

            End If

            ' On success the bar and cursor are reset here, because the Return skips the lines
            ' after the Try.
            MyParent.ToolStripProgressBar1.Visible = False
            Windows.Forms.Application.UseWaitCursor = False
            Return True


        Catch ex As Exception
            WriteError("Function MakeDataSetAll", ex)
            MyParent.ToolStripProgressBar1.Visible = False
        Finally
            dr = Nothing
        End Try

        ' Reached only after an exception, so the wait cursor is reset on that path too.
        Windows.Forms.Application.UseWaitCursor = False
        Return False

    End Function
    ''' <summary>
    ''' Adds one row: the first cell gets ItemName, and each non-deleted scan fills the next column.
    ''' Item "Scan " gives "Scan &lt;index + 1&gt;", a Wert function gives that scan's value, and
    ''' otherwise the constant Item goes into each scan column. ItemName "GUID : " with Function(s)
    ''' s.GUID, for example, puts each scan's GUID under its own column. Returns False after logging
    ''' if a cell cannot be set.
    ''' </summary>
    Private Function MakeDatasetAll_2(ByRef ndt As DataTable, ByVal ItemName As String, ByVal Item As String, Optional ByVal Wert As Func(Of frmUVIS.Scan, String) = Nothing) As Boolean

        Dim dr As DataRow = Nothing
        Dim i1 As Integer = 0

        Try
            With ndt
                dr = .NewRow
                dr.Item(0) = ItemName
                For i As Integer = 0 To MyParent._Scans.Length - 1
                    If MyParent._Scans(i).IsDeleted = False Then
                        i1 += 1
                        If Item = "Scan " Then
                            dr.Item(i1) = Item & (i + 1).ToString(CI)
                        ElseIf Wert IsNot Nothing Then
                            dr.Item(i1) = Wert(MyParent._Scans(i))
                        Else
                            dr.Item(i1) = Item
                        End If
                    End If
                Next
                .Rows.Add(dr)
            End With

            Return True

        Catch ex As Exception
            WriteError("Function MakeDataSetAll_2, ItemName = " & ItemName & ", Item = " & Item, ex)
        Finally
            dr = Nothing
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Creates an Int32 number column, a wavelength column and one Double column per non-deleted
    ''' scan named Name3 &amp; "_Scan_" &amp; (index + 1); with IsZero only scans with a zero line
    ''' get one. Rows are added for every Steps-th entry of XWerte and numbered with the grid index
    ''' + 1, so row r stands for grid point r * Steps: with Steps 5 the rows are numbered 1, 6, 11.
    ''' </summary>
    Private Sub FillTab(ByRef dt As DataTable, ByVal Name1 As String, ByVal Name2 As String, ByVal Name3 As String, ByVal Steps As Integer, ByVal IsZero As Boolean)

        Try

            With dt

                Dim i As Int32

                .Columns.Add(Name1, Type.GetType("System.Int32"))
                .Columns.Add(Name2, Type.GetType("System.Double"))

                If IsZero = True Then
                    For i = 0 To MyParent._Scans.Length - 1
                        If MyParent._Scans(i).IsDeleted = False AndAlso MyParent._Scans(i).Null_Is_Calculated Then .Columns.Add(Name3 & "_Scan_" & (i + 1).ToString(CI), Type.GetType("System.Double"))
                    Next
                Else
                    For i = 0 To MyParent._Scans.Length - 1
                        If MyParent._Scans(i).IsDeleted = False Then .Columns.Add(Name3 & "_Scan_" & (i + 1).ToString(CI), Type.GetType("System.Double"))
                    Next
                End If


                For i = 0 To XWerte.GetUpperBound(0) Step Steps
                    Dim dr As DataRow = .NewRow
                    dr.Item(0) = i + 1
                    dr.Item(1) = XWerte(i)
                    .Rows.Add(dr)
                Next
            End With

        Catch ex As Exception
            WriteError("Sub FillTab, dt.TableName = " & dt.TableName, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes 0 into every DBNull cell except in column 0, which FillTab sets for each row.
    ''' </summary>
    Private Shared Sub CheckTab(ByRef dt As DataTable)


        For i As Int32 = 0 To dt.Rows.Count - 1

            For j As Int32 = 1 To dt.Columns.Count - 1

                Dim dr2 As DataRow = dt.Rows(i)

                If dr2.Item(j) Is DBNull.Value Then
                    dr2.Item(j) = 0
                End If

            Next

        Next

    End Sub
    ''' <summary>
    ''' Writes the present scan and its peaks through clsNetCDF: create the file at Path, define
    ''' dimensions, global attributes and variables, call CDF_EndDef, then put the values and close.
    ''' netCDF takes definitions only before CDF_EndDef and data only after it. VAR_ID -1 selects
    ''' global attributes; while VAR_ID holds a variable's ID, attributes attach to that variable,
    ''' as with uniform_sampling_flag. Text attributes come from the boxes, which Load filled from
    ''' the present scan for this type; numbers and peaks come from the scan.
    ''' </summary>
    Private Sub SaveCDF()

        Dim DimID() As Int32 = New Int32(9) {}
        Dim dbl() As Double = Nothing
        Dim VariablenID(34) As Int32
        Dim Serial As String = String.Empty
        Dim Company As String = String.Empty
        Dim XDim As Int32
        Dim NetVer As String = String.Empty
        Dim PresentScan As Integer
        Dim AdminComments As String = String.Empty
        Dim ZoneOffset As String = String.Empty
        Dim TimeString As String = String.Empty


        Try

            Using cdf As New clsNetCDF

                cdf.SetMyParent = MyParent
                Serial = String.Empty
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    Serial = "QUARIRIA® UV/VIS " & MyParent.ToolStripStatusLabel1.Text
                Else
                    Serial = "QUARIRIA® VIS " & MyParent.ToolStripStatusLabel1.Text
                End If

                ' The owner text joins computer name, domain and user name with backslashes and
                ' ends with "\ Company = " and the company box.
                Company = SystemInformation.ComputerName & "\" & SystemInformation.UserDomainName & "\" & SystemInformation.UserName & "\ Company = " & txtFirma.Text
                PresentScan = MyParent._Scan_Values.PresentScan
                ZoneOffset = String.Empty

                ' The offset text is chosen only by whether today falls in daylight saving time on
                ' this machine, giving "+0200" or "+0100".
                If Date.Today.IsDaylightSavingTime Then
                    ZoneOffset = "+0200"
                Else
                    ZoneOffset = "+0100"
                End If

                NetVer = cdf.DLL_Version
                cdf.CDF_Create(Path, 0)

                ' DimID(0) to DimID(7) are fixed string lengths from 2 to 255; DimID(9) is the
                ' point count and DimID(8) the peak count.
                cdf.CDF_DefDim("_2_byte_string", 2)
                DimID(0) = cdf.DIM_ID
                cdf.CDF_DefDim("_4_byte_string", 4)
                DimID(1) = cdf.DIM_ID
                cdf.CDF_DefDim("_8_byte_string", 8)
                DimID(2) = cdf.DIM_ID
                cdf.CDF_DefDim("_16_byte_string", 16)
                DimID(3) = cdf.DIM_ID
                cdf.CDF_DefDim("_32_byte_string", 32)
                DimID(4) = cdf.DIM_ID
                cdf.CDF_DefDim("_64_byte_string", 64)
                DimID(5) = cdf.DIM_ID
                cdf.CDF_DefDim("_128_byte_string", 128)
                DimID(6) = cdf.DIM_ID
                cdf.CDF_DefDim("_255_byte_string", 255)
                DimID(7) = cdf.DIM_ID

                cdf.CDF_DefDim("point_number", MyParent._Scans(PresentScan).Count)
                DimID(9) = cdf.DIM_ID

                cdf.CDF_DefDim("peak_number", MyParent._Scans(PresentScan).PeakCount)
                DimID(8) = cdf.DIM_ID

                AdminComments = "scan_scaling_factor = " & MyParent._Scans(PresentScan).ScalingFactor.ToString(CI)
                AdminComments &= " , wavelength_start = " & MyParent._Scans(PresentScan).Minimum_X_Value.ToString(CI)
                AdminComments &= " , evaluation_software_version = " & Windows.Forms.Application.ProductVersion
                AdminComments &= " , data_hash_code = " & MyParent._Scans(PresentScan).HashCode
                AdminComments &= " , evaluation_software_copyright = Dr. Jane Example, Example Instruments GmbH & Co. KG, 2006-2007"
                If MyParent._Printer.UseGUID Then AdminComments &= ", GUID : " & MyParent._Scans(PresentScan).GUID

                ' Built as yyyyMMddHHmmss followed by the zone offset, from separate Date.Now
                ' reads; it is computed again for the peak processing stamp.
                TimeString = Format(Date.Now, "yyyy") & Format(Date.Now, "MM") & Format(Date.Now, "dd") & _
                Format(Date.Now, "HH") & Format(Date.Now, "mm") & Format(Date.Now, "ss") & ZoneOffset

                cdf.VAR_ID = -1
                cdf.CDF_PutTextATT(AdminComments, "administrative_comments")
                cdf.CDF_PutTextATT("UVVIS", "company_method_id")
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    cdf.CDF_PutTextATT("QUARIRIA® UV/VIS", "company_method_name")
                Else
                    cdf.CDF_PutTextATT("QUARIRIA® VIS", "company_method_name")
                End If
                cdf.CDF_PutTextATT("QUARIRIA UV/VIS", "company_method_name")
                cdf.CDF_PutTextATT("C1+C2+C3+C4+C5", "dataset_completeness")
                cdf.CDF_PutTextATT(TimeString, "dataset_date_time_stamp")
                cdf.CDF_PutTextATT(Serial, "dataset_origin")
                cdf.CDF_PutTextATT(Company, "dataset_owner")
                cdf.CDF_PutTextATT("not applicable", "error_log")
                cdf.CDF_PutTextATT(txtTitle.Text, "experiment_title")
                cdf.CDF_PutTextATT(TimeString, "injection_date_time_stamp")
                cdf.CDF_PutTextATT("english", "languages")
                cdf.CDF_PutTextATT("en-EN", "iso_639_language")
                cdf.CDF_PutTextATT("1.0", "aia_template_revision")
                cdf.CDF_PutTextATT(NetVer, "netcdf_revision")
                cdf.CDF_PutTextATT(MyParent._MN_User.User_Name, "operator_name")
                cdf.CDF_PutTextATT("not applicable", "pre_experiment_program_name")

                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    cdf.CDF_PutTextATT("MN QUARIRIA® UV/VIS V" & Windows.Forms.Application.ProductVersion, "post_experiment_program_name")
                Else
                    cdf.CDF_PutTextATT("MN QUARIRIA® VIS V" & Windows.Forms.Application.ProductVersion, "post_experiment_program_name")
                End If


                cdf.CDF_PutTextATT("ASTM E 1947 - 98 (2004)", "protocol_template_revision")

                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    cdf.CDF_PutTextATT("QUARIRIA® UV/VIS Scan", "separation_experiment_type")
                Else
                    cdf.CDF_PutTextATT("QUARIRIA® VIS Scan", "separation_experiment_type")
                End If

                cdf.CDF_PutTextATT(Path, "source_file_reference")

                ' Empty sample boxes get "not set" here; with IsActivated True, their TextChanged
                ' handlers also write that text into the scan selected in lstEScan.
                If txtSampleComments.Text = String.Empty Then txtSampleComments.Text = "not set"
                If txtSampleID.Text = String.Empty Then txtSampleID.Text = "not set"
                If txtSampleName.Text = String.Empty Then txtSampleName.Text = "not set"

                cdf.CDF_PutTextATT(lstKüvette.Text, "sample_amount")
                cdf.CDF_PutTextATT(txtSampleID.Text, "sample_id")
                cdf.CDF_PutTextATT(txtSampleComments.Text, "sample_id_comments")
                cdf.CDF_PutTextATT("not applicable", "sample_injection_volume")
                cdf.CDF_PutTextATT(txtSampleName.Text, "sample_name")
                cdf.CDF_PutTextATT("sample", "sample_type")
                cdf.CDF_PutTextATT("not applicable", "detection_method_comments")

                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    cdf.CDF_PutTextATT("uv/vis spectroscopy", "detection_method_name")
                Else
                    cdf.CDF_PutTextATT("vis spectroscopy", "detection_method_name")
                End If

                cdf.CDF_PutTextATT("DETECTION-METHOD Information Class", "detection_method_table_name")
                cdf.CDF_PutTextATT(MyParent._Geraet.Seriennummer, "detector_name")

                ' X_Type, DIM_ID and Dimensions are set before each CDF_DefVar. Scalars use DIM_ID
                ' 0 and Dimensions 0, arrays over points or peaks use Dimensions 1 with the
                ' matching DimID, and string arrays use CDF_DefVar2 with two dimensions.
                cdf.X_Type = 5
                cdf.DIM_ID = 0
                cdf.Dimensions = 0
                cdf.CDF_DefVar("detector_maximum_value")
                VariablenID(0) = cdf.VAR_ID
                cdf.CDF_DefVar("detector_minimum_value")
                VariablenID(1) = cdf.VAR_ID

                cdf.VAR_ID = -1

                ' The unit is absorbance when ShowExtinction is on and transmission in percent
                ' otherwise; the same flag picks the ordinate series and the detector limits
                ' written below.
                If MyParent._Draw_Settings.ShowExtinction Then
                    cdf.CDF_PutTextATT("absorbance [A]", "detector_unit")
                Else
                    cdf.CDF_PutTextATT("transmission [%]", "detector_unit")
                End If

                cdf.CDF_PutTextATT("RAW-DATA Information Class", "raw_data_table_name")
                cdf.CDF_PutTextATT("nm", "retention_unit")

                cdf.X_Type = 5
                cdf.DIM_ID = 0
                cdf.Dimensions = 0

                cdf.CDF_DefVar("actual_run_time_length")
                VariablenID(2) = cdf.VAR_ID
                cdf.CDF_DefVar("actual_sampling_interval")
                VariablenID(3) = cdf.VAR_ID
                cdf.CDF_DefVar("actual_delay_time")
                VariablenID(4) = cdf.VAR_ID


                cdf.DIM_ID = DimID(9)
                cdf.Dimensions = 1

                ' ordinate_values runs over point_number, and uniform_sampling_flag and
                ' autosampler_position attach to it while VAR_ID holds its ID.
                cdf.CDF_DefVar("ordinate_values")

                VariablenID(5) = cdf.VAR_ID
                cdf.VAR_ID = VariablenID(5)
                cdf.CDF_PutTextATT("Y", "uniform_sampling_flag")
                cdf.CDF_PutTextATT("not applicable", "autosampler_position")
                cdf.VAR_ID = -1

                cdf.CDF_PutTextATT("PEAK-PROCESSING-RESULTS Information Class", "peak_processing_results_table_name")
                cdf.CDF_PutTextATT("not applicable", "peak_processing_results_comments")
                cdf.CDF_PutTextATT("automatic integration", "peak_processing_method_name")

                TimeString = Format(Date.Now, "yyyy") & Format(Date.Now, "MM") & Format(Date.Now, "dd") & Format(Date.Now, "HH") & Format(Date.Now, "mm") & Format(Date.Now, "ss") & ZoneOffset

                cdf.CDF_PutTextATT(TimeString, "peak_processing_date_time_stamp")
                cdf.DIM_ID = DimID(8)
                cdf.Dimensions = 1
                cdf.CDF_DefVar("peak_retention_time")
                VariablenID(6) = cdf.VAR_ID
                cdf.X_Type = 2
                cdf.Dimensions = 2
                cdf.CDF_DefVar2("peak_name", DimID(8), DimID(4))
                VariablenID(7) = cdf.VAR_ID
                cdf.Dimensions = 1
                cdf.DIM_ID = DimID(8)
                cdf.X_Type = 5
                cdf.CDF_DefVar("peak_amount")
                VariablenID(8) = cdf.VAR_ID
                cdf.VAR_ID = -1

                If MyParent._Draw_Settings.ShowExtinction Then
                    cdf.CDF_PutTextATT("absorbance [A]", "peak_amount_unit")
                Else
                    cdf.CDF_PutTextATT("transmission [%]", "peak_amount_unit")
                End If

                cdf.CDF_DefVar("peak_start_time")
                VariablenID(9) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_end_time")
                VariablenID(10) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_width")
                VariablenID(11) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_area")
                VariablenID(12) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_area_percent")
                VariablenID(13) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_height")
                VariablenID(14) = cdf.VAR_ID
                cdf.CDF_DefVar("peak_height_percent")
                VariablenID(15) = cdf.VAR_ID
                cdf.CDF_DefVar("baseline_start_time")
                VariablenID(16) = cdf.VAR_ID
                cdf.CDF_DefVar("baseline_start_value")
                VariablenID(17) = cdf.VAR_ID
                cdf.CDF_DefVar("baseline_stop_time")
                VariablenID(18) = cdf.VAR_ID
                cdf.CDF_DefVar("baseline_stop_value")
                VariablenID(19) = cdf.VAR_ID
                cdf.X_Type = 2
                cdf.Dimensions = 2
                cdf.CDF_DefVar2("peak_start_detection_code", DimID(8), DimID(0))
                VariablenID(20) = cdf.VAR_ID
                cdf.CDF_DefVar2("peak_stop_detection_code", DimID(8), DimID(0))
                VariablenID(21) = cdf.VAR_ID
                cdf.X_Type = 5
                cdf.Dimensions = 1
                cdf.DIM_ID = DimID(8)
                cdf.CDF_DefVar("peak_asymetry")
                VariablenID(22) = cdf.VAR_ID
                cdf.X_Type = 3
                cdf.CDF_DefVar("manually_reintegrated_peaks")
                VariablenID(24) = cdf.VAR_ID
                cdf.CDF_EndDef()

                ' SummeIntegral adds only positive peak integrals, while Top adds every peak
                ' height; both serve as the 100 % bases below.
                Dim SummeIntegral As Double = 0
                Dim Top As Double = 0

                For i As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1

                    If MyParent._Scans(PresentScan).Peaks(i).Integral > 0 Then SummeIntegral += MyParent._Scans(PresentScan).Peaks(i).Integral
                    Top += (MyParent._Scans(PresentScan).Peaks(i).MaximumYValue)

                Next

                ' The detector limits are constants: 4 and -1 in absorbance mode, 200 and -100 in
                ' transmission mode.
                If MyParent._Draw_Settings.ShowExtinction Then
                    cdf.VAR_ID = VariablenID(0)
                    cdf.CDF_PutSingle(4)
                    cdf.VAR_ID = VariablenID(1)
                    cdf.CDF_PutSingle(-1)
                Else
                    cdf.VAR_ID = VariablenID(0)
                    cdf.CDF_PutSingle(200)
                    cdf.VAR_ID = VariablenID(1)
                    cdf.CDF_PutSingle(-100)
                End If

                ' actual_run_time_length gets the scan's largest wavelength, actual_delay_time its
                ' smallest, and the sampling interval is the fixed value 0.25.
                cdf.VAR_ID = VariablenID(2)
                cdf.CDF_PutSingle(MyParent._Scans(PresentScan).Maximum_X_Value)
                cdf.VAR_ID = VariablenID(3)
                cdf.CDF_PutSingle(0.25)
                cdf.VAR_ID = VariablenID(4)
                cdf.CDF_PutSingle(MyParent._Scans(PresentScan).Minimum_X_Value)

                ' The first Count entries are filled with E or T values, matching the point_number
                ' dimension.
                ReDim dbl(MyParent._Scans(PresentScan).Count)
                dbl.Initialize()
                If MyParent._Draw_Settings.ShowExtinction Then
                    For lI As Integer = 0 To MyParent._Scans(PresentScan).Count - 1
                        dbl(lI) = MyParent._Scans(PresentScan).EPoint(lI)
                    Next
                Else
                    For lI As Integer = 0 To MyParent._Scans(PresentScan).Count - 1
                        dbl(lI) = MyParent._Scans(PresentScan).TPoint(lI)
                    Next
                End If

                cdf.VAR_ID = VariablenID(5)
                cdf.CDF_PutSingle2(dbl)

                ' dbl is sized to PeakCount and reused for each peak variable, being refilled
                ' before every put.
                ReDim dbl(MyParent._Scans(PresentScan).PeakCount - 1)
                dbl.Initialize()

                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).MaximumXValue
                Next

                cdf.VAR_ID = VariablenID(6)
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(7)
                ' The peak names are produced by clsNetCDF from the peak count alone.
                cdf.CDF_PutString32(MyParent._Scans(PresentScan).PeakCount)

                ' Every peak_amount is 1.
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = 1
                Next

                cdf.VAR_ID = VariablenID(8)
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(9)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    ' LeftXValue and RightXValue serve as point indexes here, so start and end
                    ' times are the wavelengths at those points; the baseline time variables
                    ' further down store the indexes themselves, with LeftYValue and RightYValue
                    ' as their values.
                    XDim = MyParent._Scans(PresentScan).Peaks(lI).LeftXValue
                    dbl(lI) = MyParent._Scans(PresentScan).XPoint(XDim)
                Next

                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(10)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    XDim = MyParent._Scans(PresentScan).Peaks(lI).RightXValue
                    dbl(lI) = MyParent._Scans(PresentScan).XPoint(XDim)
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(11)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).Width
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(12)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).Integral
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(13)
                ' Area percent: integrals 2, 6 and -1 give SummeIntegral 8 and shares 25, 75 and
                ' -12.5; with no positive integral all shares are 0.
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    If SummeIntegral > 0 Then
                        dbl(lI) = Math.Round(MyParent._Scans(PresentScan).Peaks(lI).Integral / SummeIntegral * 100, 2)
                    Else
                        dbl(lI) = 0
                    End If
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(14)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).MaximumYValue
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(15)
                ' Height percent works the same way with Top: heights 0.5 and 1.5 give 25 and 75,
                ' and a Top of 0 or less gives 0 for each peak.
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    If Top > 0 Then
                        dbl(lI) = Math.Round(MyParent._Scans(PresentScan).Peaks(lI).MaximumYValue / Top * 100, 2)
                    Else
                        dbl(lI) = 0
                    End If
                Next
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(16)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).LeftXValue
                Next
                cdf.CDF_PutSingle2(dbl)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).LeftYValue
                Next
                cdf.VAR_ID = VariablenID(17)
                cdf.CDF_PutSingle2(dbl)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).RightXValue
                Next
                cdf.VAR_ID = VariablenID(18)
                cdf.CDF_PutSingle2(dbl)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).RightYValue
                Next
                cdf.VAR_ID = VariablenID(19)
                cdf.CDF_PutSingle2(dbl)
                cdf.VAR_ID = VariablenID(20)
                Dim par As String = String.Empty
                ' One two-letter code plus a null character per peak, "FR" when the scan has a
                ' zero line and "MN" otherwise; the same string goes to the start and the stop
                ' code variables. Three peaks give "FR", NUL, "FR", NUL, "FR", NUL.
                If MyParent._Scans(PresentScan).Null_Is_Calculated Then
                    For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                        par = par & "FR" & vbNullChar
                    Next
                Else
                    For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                        par = par & "MN" & vbNullChar
                    Next
                End If

                cdf.CDF_PutPeakCode(par)
                cdf.VAR_ID = VariablenID(21)
                cdf.CDF_PutPeakCode(par)
                cdf.VAR_ID = VariablenID(22)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    dbl(lI) = MyParent._Scans(PresentScan).Peaks(lI).Asymetry
                Next
                cdf.CDF_PutSingle2(dbl)
                ' manually_reintegrated_peaks gets one zero per peak.
                Dim lngint() As Int32 = New Int32(MyParent._Scans(PresentScan).PeakCount - 1) {}
                cdf.VAR_ID = VariablenID(24)
                For lI As Integer = 0 To MyParent._Scans(PresentScan).PeakCount - 1
                    lngint(lI) = 0
                Next
                cdf.CDF_PutShort(lngint)
                cdf.CDF_Close()
                ' After closing, the present scan is marked saved, and the parent's last file name
                ' and folder come from Path split at its last slash or backslash:
                ' "C:\data\run1.cdf" gives "run1.cdf" and "C:\data".
                MyParent._Scans(PresentScan).IsSaved = True
                Dim LastIndex As Int32 = 0

                LastIndex = Path.LastIndexOfAny(New Char() {"\"c, "/"c})
                MyParent.Last_File_Name = Path.Substring(LastIndex + 1)
                MyParent.Last_File_Path = Path.Substring(0, LastIndex)

            End Using

        Catch ex As Exception

            ' An exception before CDF_Close completes ends here, and the present scan is not
            ' marked saved.
            WriteError("Sub SaveCDF", ex)

        Finally
            DimID = Nothing
            VariablenID = Nothing
            dbl = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Saves each non-deleted scan into one netCDF file at Path. A first pass finds the largest
    ''' label and integral counts, which size the per-label and per-integral ID tables; a second
    ''' defines the dimensions of each scan. SaveUVIS_2 and SaveUVVIS_3 to _5 then define global and
    ''' per-scan attributes and variables, CDF_EndDef closes the definitions, and SaveUVVIS_6 to _9
    ''' write the values through the collected IDs. Names carry the suffix "_&lt;array index&gt;",
    ''' so a deleted scan leaves a gap in the numbering.
    ''' </summary>
    Private Sub SaveUVVIS()

        Dim VariablenID() As Int32 = Nothing
        Dim DimID() As Int32 = Nothing
        Dim ZeroDimID() As Int32 = Nothing
        Dim VariablenID_Label_Dimension() As Int32 = Nothing
        Dim VariablenID_Int_Dimension() As Int32 = Nothing
        Dim VariablenID_Hash() As Int32 = Nothing
        Dim VariablenID_ResolutionX() As Int32 = Nothing
        Dim VariablenID_Scan()() As Int32 = Nothing
        Dim VariablenID_Zero()() As Int32 = Nothing
        Dim VariablenID_Settings()() As Int32 = Nothing
        Dim VariablenID_Settings_2()() As Int32 = Nothing
        Dim VariablenID_Integral()() As Int32 = Nothing
        Dim VariablenID_Reintegration()() As Int32 = Nothing
        Dim VariablenID_Color()() As Int32 = Nothing
        Dim tmp As String = String.Empty
        Dim PresentScan As frmUVIS.Scan = New frmUVIS.Scan
        Dim VariablenID_lblIDx()() As Int32 = Nothing
        Dim VariablenID_lblIDy()() As Int32 = Nothing
        Dim VariablenID_lblIDwidth()() As Int32 = Nothing
        Dim VariablenID_lblIDheight()() As Int32 = Nothing
        Dim VariablenID_lblIDfontsize()() As Int32 = Nothing
        Dim VariablenID_lblIDfontstyle()() As Int32 = Nothing
        Dim VariablenID_lblIDfontorientation()() As Int32 = Nothing
        Dim VariablenID_lblIDispeak()() As Int32 = Nothing
        Dim VariablenID_lblIDisabsorption()() As Int32 = Nothing
        Dim VariablenID_lblIDfx()() As Int32 = Nothing
        Dim VariablenID_lblIDfy()() As Int32 = Nothing
        Dim AdminComments As String = String.Empty
        Dim NetVersion As String = String.Empty
        Dim LastIndex As Int32 = -99

        Try

            Dim iJ As Integer = 0
            Dim DataOrigin As String = String.Empty
            Dim TransID As Int32 = 0

            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                DataOrigin = "QUARIRIA® UV/VIS " & MyParent.ToolStripStatusLabel1.Text
            Else
                DataOrigin = "QUARIRIA® VIS " & MyParent.ToolStripStatusLabel1.Text
            End If

            ' Owner text built as in SaveCDF: computer, domain and user names, then the company
            ' box.
            Dim DataOwner As String = SystemInformation.ComputerName & "\" & SystemInformation.UserDomainName & "\" & SystemInformation.UserName & "\ Company = " & txtFirma.Text
            ' The ID tables are indexed by each scan's array index, and the loops below fill and
            ' read them at that position.
            Dim Number_Of_Scans As Integer = MyParent.Get_Scans_Length
            ReDim DimID(Number_Of_Scans - 1)
            ReDim ZeroDimID(Number_Of_Scans - 1)
            ReDim VariablenID_Label_Dimension(Number_Of_Scans - 1)
            ReDim VariablenID_Int_Dimension(Number_Of_Scans - 1)
            ReDim VariablenID(8)
            ReDim VariablenID_Hash(Number_Of_Scans - 1)
            ReDim VariablenID_ResolutionX(Number_Of_Scans - 1)
            DimID.Initialize()
            ZeroDimID.Initialize()
            VariablenID_Label_Dimension.Initialize()
            VariablenID_Int_Dimension.Initialize()
            VariablenID.Initialize()
            VariablenID_Hash.Initialize()
            VariablenID_ResolutionX.Initialize()

            ' VariablenID_Scan rows 0 to 5 hold the per-scan IDs defined in SaveUVVIS_3: scaling
            ' factor, start wavelength, run length, X values, E values and time stamp.
            ' VariablenID_Zero holds the zero-line X and Y, VariablenID_Settings the three peak
            ' settings, VariablenID_Settings_2 the thirteen display settings.
            ReDim VariablenID_Scan(5)
            For i As Integer = 0 To 5
                VariablenID_Scan(i) = New Int32(Number_Of_Scans - 1) {}
            Next

            VariablenID_Scan.Initialize()

            ReDim VariablenID_Zero(1)
            For i As Integer = 0 To 1
                VariablenID_Zero(i) = New Int32(Number_Of_Scans - 1) {}
            Next

            VariablenID_Zero.Initialize()

            ReDim VariablenID_Settings(2)
            For i As Integer = 0 To 2
                VariablenID_Settings(i) = New Int32(Number_Of_Scans - 1) {}
            Next

            VariablenID_Settings.Initialize()

            ReDim VariablenID_Settings_2(12)
            For i As Integer = 0 To 12
                VariablenID_Settings_2(i) = New Int32(Number_Of_Scans - 1) {}
            Next

            VariablenID_Settings_2.Initialize()


            Using cdf As New clsNetCDF

                cdf.SetMyParent = MyParent
                ' Both maxima start at -99, so when no scan has labels or integrals, no label or
                ' integral dimensions are defined. This pass includes deleted scans.
                Dim LabelCount As Int32 = -99
                Dim IntegralCount As Int32 = -99

                For i As Integer = 0 To Number_Of_Scans - 1

                    PresentScan = MyParent._Scans(i)

                    If PresentScan.Labels.Length > LabelCount Then LabelCount = PresentScan.Labels.Length
                    If PresentScan.IntegralCount > IntegralCount Then IntegralCount = PresentScan.IntegralCount

                Next

                ' If a file already exists at Path, it is copied to Path & ".old" and then
                ' deleted, so a save that fails partway still leaves the old data in the backup.
                ' A ".old" file left behind by an earlier failed save is overwritten.
                If File.Exists(Path) Then
                    File.Copy(Path, Path & ".old", True)
                    File.Delete(Path)
                End If

                AdminComments = "evaluation_software_version = " & Windows.Forms.Application.ProductVersion
                AdminComments &= " , evaluation_software_copyright = Dr. Jane Example, Example Instruments GmbH & Co. KG, 2006-2011"

                NetVersion = cdf.DLL_Version

                ' Created only after the backup step, so an existing file at Path has already been
                ' copied and removed.
                cdf.CDF_Create(Path, 0)

                For i As Int32 = 0 To Number_Of_Scans - 1
                    If MyParent._Scans(i).IsDeleted = False Then

                        tmp = "_" & i.ToString(CI)
                        cdf.CDF_DefDim("point_number" & tmp, MyParent._Scans(i).Count)
                        DimID(i) = cdf.DIM_ID

                        If MyParent._Scans(i).Null_Is_Calculated Then
                            cdf.CDF_DefDim("zero_point_number" & tmp, MyParent._Scans(i).ZeroLinePoints.X.Length)
                            ZeroDimID(i) = cdf.DIM_ID
                        End If

                        ' Label IDs are indexed by label number and then scan index; the table is
                        ' created on each scan that passes, and the one left after the loop is
                        ' used by SaveUVVIS_4 and _8.
                        If LabelCount > 0 Then
                            cdf.CDF_DefDim("label_number" & tmp, LabelCount)
                            VariablenID_Label_Dimension(i) = cdf.DIM_ID
                            ReDim VariablenID_lblIDx(LabelCount - 1)
                            ReDim VariablenID_lblIDy(LabelCount - 1)
                            ReDim VariablenID_lblIDfx(LabelCount - 1)
                            ReDim VariablenID_lblIDfy(LabelCount - 1)
                            ReDim VariablenID_lblIDwidth(LabelCount - 1)
                            ReDim VariablenID_lblIDheight(LabelCount - 1)
                            ReDim VariablenID_lblIDfontsize(LabelCount - 1)
                            ReDim VariablenID_lblIDfontstyle(LabelCount - 1)
                            ReDim VariablenID_lblIDfontorientation(LabelCount - 1)
                            ReDim VariablenID_lblIDispeak(LabelCount - 1)
                            ReDim VariablenID_lblIDisabsorption(LabelCount - 1)

                            For iL As Integer = 0 To LabelCount - 1

                                VariablenID_lblIDx(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDy(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDfx(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDfy(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDwidth(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDheight(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDfontsize(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDfontstyle(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDfontorientation(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDispeak(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_lblIDisabsorption(iL) = New Int32(Number_Of_Scans - 1) {}

                            Next


                            VariablenID_lblIDx.Initialize()
                            VariablenID_lblIDy.Initialize()
                            VariablenID_lblIDfx.Initialize()
                            VariablenID_lblIDfy.Initialize()
                            VariablenID_lblIDwidth.Initialize()
                            VariablenID_lblIDheight.Initialize()
                            VariablenID_lblIDfontsize.Initialize()
                            VariablenID_lblIDfontstyle.Initialize()
                            VariablenID_lblIDfontorientation.Initialize()
                            VariablenID_lblIDispeak.Initialize()
                            VariablenID_lblIDisabsorption.Initialize()

                        End If


                        If IntegralCount > 0 Then

                            cdf.CDF_DefDim("integral_number" & tmp, IntegralCount)
                            VariablenID_Int_Dimension(i) = cdf.DIM_ID
                            ReDim VariablenID_Integral(IntegralCount - 1)
                            ReDim VariablenID_Reintegration(IntegralCount - 1)
                            ReDim VariablenID_Color(IntegralCount - 1)

                            For iL As Integer = 0 To IntegralCount - 1
                                VariablenID_Integral(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_Reintegration(iL) = New Int32(Number_Of_Scans - 1) {}
                                VariablenID_Color(iL) = New Int32(Number_Of_Scans - 1) {}
                            Next

                            VariablenID_Integral.Initialize()
                            VariablenID_Reintegration.Initialize()
                            VariablenID_Color.Initialize()
                        End If

                    End If
                Next

                ' Writes the global attributes and defines the global scalar variables; their IDs
                ' come back in VariablenID and TransID for SaveUVVIS_6.
                SaveUVIS_2(cdf, VariablenID, PresentScan, TransID, tmp, NetVersion, AdminComments, DataOwner, DataOrigin)

                For i As Integer = 0 To MyParent._Scans.GetUpperBound(0)
                    PresentScan = MyParent._Scans(i)

                    If PresentScan.IsDeleted = False Then

                        SaveUVVIS_3(cdf, PresentScan, VariablenID_Scan, VariablenID_Zero, VariablenID_Settings, VariablenID_Settings_2, VariablenID_Hash, VariablenID_ResolutionX, DimID, ZeroDimID, i)

                        ' Label variables are defined only for scans that have labels; SaveUVVIS_4
                        ' puts -99 into the slots beyond this scan's label count so SaveUVVIS_8
                        ' skips them.
                        If PresentScan.Labels.Length > 0 Then
                            cdf.DIM_ID = 0
                            cdf.Dimensions = 0

                            For iJ = 0 To LabelCount - 1
                                SaveUVVIS_4(cdf, PresentScan, VariablenID_lblIDx, VariablenID_lblIDy, VariablenID_lblIDwidth, VariablenID_lblIDheight, VariablenID_lblIDfontsize, VariablenID_lblIDfontstyle, VariablenID_lblIDfontorientation, VariablenID_lblIDispeak, VariablenID_lblIDisabsorption, VariablenID_lblIDfx, VariablenID_lblIDfy, i, iJ)
                            Next
                        End If

                        ' SaveUVVIS_5 overwrites its Z parameter in its own loop, so the value of
                        ' iJ is not used.
                        SaveUVVIS_5(cdf, PresentScan, VariablenID_Integral, VariablenID_Reintegration, VariablenID_Color, IntegralCount, i, iJ)

                    End If
                Next

                ' Everything above is definition; netCDF takes data only after this call, so
                ' SaveUVVIS_6 to _9 must stay below it.
                cdf.CDF_EndDef()
                SaveUVVIS_6(cdf, VariablenID, TransID, Number_Of_Scans)

                For i As Integer = 0 To Number_Of_Scans - 1
                    PresentScan = MyParent._Scans(i)
                    If PresentScan.IsDeleted = False Then
                        SaveUVVIS_7(cdf, PresentScan, VariablenID_Scan, VariablenID_Zero, VariablenID_Hash, i)
                        SaveUVVIS_8(cdf, PresentScan, VariablenID_lblIDx, VariablenID_lblIDy, VariablenID_lblIDwidth, VariablenID_lblIDheight, VariablenID_lblIDfontsize, VariablenID_lblIDfontstyle, VariablenID_lblIDfontorientation, VariablenID_lblIDispeak, VariablenID_lblIDisabsorption, VariablenID_lblIDfx, VariablenID_lblIDfy, LabelCount, i, iJ)
                        SaveUVVIS_9(cdf, PresentScan, VariablenID_Settings, VariablenID_Settings_2, VariablenID_Integral, VariablenID_Reintegration, VariablenID_Color, VariablenID_ResolutionX, IntegralCount, i)

                    End If
                Next

                cdf.CDF_Close()

                LastIndex = Path.LastIndexOfAny(New Char() {"\"c, "/"c})
                MyParent.Last_File_Name = Path.Substring(LastIndex + 1)
                MyParent.Last_File_Path = Path.Substring(0, LastIndex)

                ' Every scan, deleted ones included, is marked saved once the file is closed.
                For i As Integer = 0 To MyParent._Scans.GetUpperBound(0)
                    PresentScan = MyParent._Scans(i)
                    PresentScan.IsSaved = True
                Next

            End Using

            ' The backup is removed only after the whole save succeeded; an exception skips this
            ' line and keeps Path & ".old".
            If File.Exists(Path & ".old") Then File.Delete(Path & ".old")

        Catch ex As Exception
            WriteError("Sub SaveUVVIS", ex)
        Finally

            VariablenID_lblIDx = Nothing
            VariablenID_lblIDy = Nothing
            VariablenID_Integral = Nothing
            VariablenID_Reintegration = Nothing
            VariablenID_Color = Nothing
            VariablenID_lblIDwidth = Nothing
            VariablenID_lblIDheight = Nothing
            VariablenID_lblIDfontsize = Nothing
            VariablenID_lblIDfontstyle = Nothing
            VariablenID_lblIDfontorientation = Nothing
            VariablenID_lblIDispeak = Nothing
            VariablenID_lblIDisabsorption = Nothing
            VariablenID_Scan = Nothing
            VariablenID_Zero = Nothing
            VariablenID_Settings = Nothing
            VariablenID_Settings_2 = Nothing
            DimID = Nothing
            ZeroDimID = Nothing
            VariablenID_Label_Dimension = Nothing
            VariablenID_Int_Dimension = Nothing
            VariablenID_Hash = Nothing
            VariablenID = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Writes the dataset-wide attributes and defines the global scalar variables whose values
    ''' SaveUVVIS_6 writes after CDF_EndDef. VariablenID slots: 8 the number of scans, 0 and 1 the X
    ''' and Y intervals, 2 to 5 the X and Y start and end, 6 and 7 the auto-scale flags; TransID
    ''' receives the transmission flag. GetCreationDate gives the date in tD(0), also stored as scan
    ''' 0's Modified value, and the culture text in tD(1).
    ''' </summary>
    Private Sub SaveUVIS_2(ByRef cdf As clsNetCDF, ByRef VariablenID() As Int32, ByRef PScan As frmUVIS.Scan, ByRef TransID As Int32, ByVal Endung As String, ByVal netVersion As String, ByVal AdminComments As String, ByVal Dataowner As String, ByVal DataOrigin As String)

        Dim tD() As String = MyParent.GetCreationDate(False, False)

        Try

            cdf.VAR_ID = -1
            cdf.CDF_PutTextATT(netVersion, "netcdf_revision")
            cdf.CDF_PutTextATT(AdminComments, "administrative_comments")
            cdf.CDF_PutTextATT(Dataowner, "dataset_owner")
            cdf.CDF_PutTextATT(DataOrigin, "dataset_origin")
            cdf.CDF_PutTextATT(tD(0), "dataset_date_time_stamp")
            cdf.CDF_PutTextATT(MyParent._MN_User.User_Name, "operator_name")
            cdf.CDF_PutTextATT(MyParent._Geraet.Seriennummer, "detector_name")
            cdf.CDF_PutTextATT(txtFirma.Text, "company_name")
            cdf.CDF_PutTextATT(txtDatei.Text, "file_name")
            cdf.CDF_PutTextATT(tD(0), "last_modified")
            MyParent._Scans(0).Modified = tD(0)
            cdf.X_Type = 5
            cdf.DIM_ID = 0
            cdf.Dimensions = 0
            cdf.CDF_DefVar("number_of_scans")
            VariablenID(8) = cdf.VAR_ID
            cdf.CDF_DefVar("interval_x")
            VariablenID(0) = cdf.VAR_ID
            cdf.CDF_DefVar("interval_y")
            VariablenID(1) = cdf.VAR_ID
            cdf.CDF_DefVar("start_value_x")
            VariablenID(2) = cdf.VAR_ID
            cdf.CDF_DefVar("end_value_x")
            VariablenID(3) = cdf.VAR_ID
            cdf.CDF_DefVar("start_value_y")
            VariablenID(4) = cdf.VAR_ID
            cdf.CDF_DefVar("end_value_y")
            VariablenID(5) = cdf.VAR_ID
            cdf.CDF_DefVar("auto_scale_x")
            VariablenID(6) = cdf.VAR_ID
            cdf.CDF_DefVar("auto_scale_y")
            VariablenID(7) = cdf.VAR_ID
            cdf.CDF_DefVar("show_as_transmission")
            TransID = cdf.VAR_ID
            cdf.VAR_ID = -1
            cdf.CDF_PutTextATT(tD(1), "culture_info")
            cdf.CDF_PutTextATT(tD(0), "creation_date")
            PScan = MyParent._Scans(0)
            cdf.CDF_PutTextATT(PScan.ExperimentTitle, "general_experiment_title")
            ' Endung is the tmp suffix left over from the caller's dimension loop, meaning the index
            ' of the last non-deleted scan. The GUID is taken from scan 0. Because PScan is ByRef,
            ' the caller's PresentScan also now points to scan 0.
            cdf.CDF_PutTextATT(PScan.GUID, "guid" & Endung)

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_2", ex)
        Finally
            tD = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Defines one scan's attributes and variables with the suffix "_&lt;scan&gt;", storing each
    ''' variable ID at position scan in the tables passed in, so SaveUVVIS_7 and _9 can write the
    ''' values later. Scalars use DIM_ID 0; X and E values use the scan's point dimension, and the
    ''' zero-line X and Y use its zero dimension when Null_Is_Calculated.
    ''' </summary>
    Private Sub SaveUVVIS_3(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef VariablenID_Scan()() As Int32, ByRef VariablenID_Zero()() As Int32, ByRef SettingID()() As Int32, ByRef SettingID2()() As Int32, ByRef HashID() As Int32, ByRef ResolutionID() As Int32, ByRef DimID() As Int32, ByRef ZeroDimID() As Int32, ByVal scan As Integer)

        Dim Endung As String = String.Empty
        Endung = "_" & scan.ToString(CI)

        Try

            cdf.VAR_ID = -1
            cdf.CDF_PutTextATT(PScan.ExperimentTitle, "experiment_title" & Endung)
            cdf.CDF_PutTextATT(PScan.SampleComments, "sample_id_comments" & Endung)
            cdf.CDF_PutTextATT(PScan.SampleID, "sample_id" & Endung)
            cdf.CDF_PutTextATT(PScan.SampleName, "sample_name" & Endung)
            cdf.CDF_PutTextATT(PScan.SampleAmount, "sample_amount" & Endung)
            cdf.CDF_PutTextATT(PScan.Software_Version, "software_version" & Endung)
            cdf.CDF_PutTextATT(PScan.ParentScan, "parent_scan" & Endung)
            cdf.CDF_PutTextATT(PScan.Derivation.ToString(CI), "derivation" & Endung)
            cdf.X_Type = 5
            cdf.DIM_ID = 0
            cdf.Dimensions = 0
            cdf.CDF_DefVar("data_hash_code" & Endung)
            HashID(scan) = cdf.VAR_ID

            ' Both branches write the hash computed from the X and E values, since the stored code
            ' is used only when it equals that result. VAR_ID still holds data_hash_code, so
            ' hash_string attaches to that variable rather than to the dataset.
            If MyParent.CreateHash(PScan.XPoint, PScan.EPoint) = PScan.HashCode Then
                cdf.CDF_PutTextATT(PScan.HashCode, "hash_string")
            Else
                cdf.CDF_PutTextATT(MyParent.CreateHash(PScan.XPoint, PScan.EPoint), "hash_string")
            End If

            cdf.CDF_DefVar("scan_scaling_factor" & Endung)
            VariablenID_Scan(0)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("wavelength_start" & Endung)
            VariablenID_Scan(1)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("actual_run_time_length" & Endung)
            VariablenID_Scan(2)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("time_stamp" & Endung)
            VariablenID_Scan(5)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("peak_min_height" & Endung)
            SettingID(0)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("peak_de" & Endung)
            SettingID(1)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("peak_edge" & Endung)
            SettingID(2)(scan) = cdf.VAR_ID

            cdf.CDF_DefVar("x_shift" & Endung)
            SettingID2(0)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("y_shift" & Endung)
            SettingID2(1)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("y_multiplicator" & Endung)
            SettingID2(2)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("peak_marks" & Endung)
            SettingID2(3)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("valley_marks" & Endung)
            SettingID2(4)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("smooth" & Endung)
            SettingID2(5)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("smooth_factor" & Endung)
            SettingID2(6)(scan) = cdf.VAR_ID

            cdf.CDF_DefVar("grid_x" & Endung)
            SettingID2(7)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("grid_y" & Endung)
            SettingID2(8)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("x_resolution" & Endung)
            ResolutionID(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("peak_descriptions" & Endung)
            SettingID2(9)(scan) = cdf.VAR_ID

            cdf.CDF_DefVar("draw_color_red" & Endung)
            SettingID2(10)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("draw_color_green" & Endung)
            SettingID2(11)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("draw_color_blue" & Endung)
            SettingID2(12)(scan) = cdf.VAR_ID

            cdf.DIM_ID = DimID(scan)
            cdf.Dimensions = 1
            cdf.CDF_DefVar("abs_values" & Endung)
            VariablenID_Scan(3)(scan) = cdf.VAR_ID
            cdf.CDF_DefVar("ordinate_values" & Endung)
            VariablenID_Scan(4)(scan) = cdf.VAR_ID

            If MyParent._Scans(scan).Null_Is_Calculated Then
                cdf.DIM_ID = ZeroDimID(scan)
                cdf.Dimensions = 1
                cdf.CDF_DefVar("zero_point_x" & Endung)
                VariablenID_Zero(0)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("zero_point_y" & Endung)
                VariablenID_Zero(1)(scan) = cdf.VAR_ID
            End If

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_3", ex)
        Finally
            Endung = String.Empty
        End Try

    End Sub
    ''' <summary>
    ''' Defines label Z of one scan: font name and colour name go out as dataset attributes, with
    ''' VAR_ID set to -1 and then restored, and eleven scalar variables hold position, fixed
    ''' position, size, font, orientation, peak index and absorption flag. For Z at or beyond the
    ''' scan's label count the eleven IDs are set to -99, which SaveUVVIS_8 reads as skip. PScan is
    ''' ByRef and reassigned from MyParent._Scans(scan), so the caller's variable follows.
    ''' </summary>
    Private Sub SaveUVVIS_4(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef lblvarIDx()() As Int32, ByRef lblvarIDy()() As Int32, ByRef lblvarIDwidth()() As Int32, ByRef lblvarIDheight()() As Int32, ByRef lblvarIDfontsize()() As Int32, ByRef lblvarIDfontstyle()() As Int32, ByRef lblvarIDfontorientation()() As Int32, ByRef lblvarIDispeak()() As Int32, ByRef lblvarIDisabsorption()() As Int32, ByRef lblvarIDfx()() As Int32, ByRef lblvarIDfy()() As Int32, ByVal scan As Integer, ByVal Z As Integer)

        Dim VarID As Int32 = 0
        Dim index As String = String.Empty
        index = "_" & scan.ToString(CI)

        Try

            If Z < PScan.Labels.Length Then

                VarID = cdf.VAR_ID
                cdf.VAR_ID = -1
                PScan = MyParent._Scans(scan)

                cdf.CDF_PutTextATT(PScan.Labels(Z).Font.Name, "label_" & Z.ToString(CI) & "_font_name" & index)
                cdf.CDF_PutTextATT(PScan.Labels(Z).Color.Name, "label_" & Z.ToString(CI) & "_font_color" & index)
                cdf.VAR_ID = VarID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_point_x" & index)

                lblvarIDx(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_point_y" & index)
                lblvarIDy(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_fixed_point_x" & index)
                lblvarIDfx(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_fixed_point_y" & index)
                lblvarIDfy(Z)(scan) = cdf.VAR_ID

                ' label_text is put while VAR_ID holds the fixed_point_y variable, so it attaches
                ' to that variable; its name carries no label or scan number.
                cdf.CDF_PutTextATT(PScan.Labels(Z).Text, "label_text")
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_width" & index)
                lblvarIDwidth(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_hight" & index)
                lblvarIDheight(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_font_size" & index)
                lblvarIDfontsize(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_font_style" & index)
                lblvarIDfontstyle(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_font_orientation" & index)
                lblvarIDfontorientation(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_peak_index" & index)
                lblvarIDispeak(Z)(scan) = cdf.VAR_ID
                cdf.CDF_DefVar("label_" & Z.ToString(CI) & "_is_absorption" & index)
                lblvarIDisabsorption(Z)(scan) = cdf.VAR_ID
            Else
                lblvarIDx(Z)(scan) = -99
                lblvarIDy(Z)(scan) = -99
                lblvarIDwidth(Z)(scan) = -99
                lblvarIDheight(Z)(scan) = -99
                lblvarIDfontsize(Z)(scan) = -99
                lblvarIDfontstyle(Z)(scan) = -99
                lblvarIDfontorientation(Z)(scan) = -99
                lblvarIDispeak(Z)(scan) = -99
                lblvarIDisabsorption(Z)(scan) = -99
                lblvarIDfx(Z)(scan) = -99
                lblvarIDfy(Z)(scan) = -99
            End If


        Catch ex As Exception
            WriteError("Sub SaveUVVIS_4", ex)
        Finally
            VarID = 0
            index = String.Empty

        End Try

    End Sub
    ''' <summary>
    ''' Defines the left, right and label-index variables of each integral slot up to
    ''' MaxIntegralCount; slots past the scan's own IntegralCount get -99 so SaveUVVIS_9 skips them.
    ''' A scan without integrals defines nothing, and SaveUVVIS_9 checks IntegralCount before it
    ''' reads the slots.
    ''' </summary>
    Private Sub SaveUVVIS_5(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef intvarIDl()() As Int32, ByRef intvarIDr()() As Int32, ByRef intvarIDlbl()() As Int32, ByVal MaxIntegralCount As Int32, ByVal scan As Int32, ByVal Z As Integer)

        Dim index As String = String.Empty
        index = "_" & scan.ToString(CI)

        Try


            If PScan.IntegralCount > 0 Then
                cdf.DIM_ID = 0
                cdf.Dimensions = 0
                For Z = 0 To MaxIntegralCount - 1
                    If Z < PScan.IntegralCount Then
                        cdf.CDF_DefVar("integral_" & Z.ToString(CI) & "_left" & index)
                        intvarIDl(Z)(scan) = cdf.VAR_ID
                        cdf.CDF_DefVar("integral_" & Z.ToString(CI) & "_right" & index)
                        intvarIDr(Z)(scan) = cdf.VAR_ID
                        cdf.CDF_DefVar("integral_" & Z.ToString(CI) & "_label_index" & index)
                        intvarIDlbl(Z)(scan) = cdf.VAR_ID
                    Else
                        intvarIDl(Z)(scan) = -99
                        intvarIDr(Z)(scan) = -99
                        intvarIDlbl(Z)(scan) = -99
                    End If
                Next
            End If

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_5", ex)
        Finally
            index = String.Empty

        End Try

    End Sub
    ''' <summary>
    ''' Writes the global scalars defined in SaveUVIS_2, each passing through a Single. Auto-scale
    ''' flags are stored as -1 for automatic and 99 for manual, and the transmission variable as 99
    ''' when ShowExtinction is on and 0 otherwise.
    ''' </summary>
    Private Sub SaveUVVIS_6(ByRef cdf As clsNetCDF, ByRef VariablenID() As Int32, ByVal TransID As Int32, ByVal Number_Of_Scans As Int32)

        Dim dValue As Single = -99

        Try

            dValue = Number_Of_Scans
            cdf.VAR_ID = VariablenID(8)
            cdf.CDF_PutSingle(dValue)

            dValue = MyParent._Scan_Settings.Interval_X
            cdf.VAR_ID = VariablenID(0)
            cdf.CDF_PutSingle(dValue)
            dValue = MyParent._Scan_Settings.Interval_Y
            cdf.VAR_ID = VariablenID(1)
            cdf.CDF_PutSingle(dValue)
            dValue = MyParent._Scan_Settings.Start_Value_X
            cdf.VAR_ID = VariablenID(2)
            cdf.CDF_PutSingle(dValue)
            dValue = MyParent._Scan_Settings.End_Value_X
            cdf.VAR_ID = VariablenID(3)
            cdf.CDF_PutSingle(dValue)
            dValue = MyParent._Scan_Settings.Start_Value_Y
            cdf.VAR_ID = VariablenID(4)
            cdf.CDF_PutSingle(dValue)
            dValue = MyParent._Scan_Settings.End_Value_Y
            cdf.VAR_ID = VariablenID(5)
            cdf.CDF_PutSingle(dValue)

            If MyParent._Scan_Settings.Automatic_Scale_X Then
                dValue = -1
            Else
                dValue = 99
            End If

            cdf.VAR_ID = VariablenID(6)
            cdf.CDF_PutSingle(dValue)

            If MyParent._Scan_Settings.Automatic_Scale_Y Then
                dValue = -1
            Else
                dValue = 99
            End If

            cdf.VAR_ID = VariablenID(7)
            cdf.CDF_PutSingle(dValue)
            cdf.VAR_ID = TransID

            If MyParent._Draw_Settings.ShowExtinction Then
                cdf.CDF_PutSingle(99)
            Else
                cdf.CDF_PutSingle(0)
            End If

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_6", ex)
        Finally
            dValue = 0
        End Try


    End Sub
    ''' <summary>
    ''' Writes one scan's values into the variables from SaveUVVIS_3: data_hash_code gets the
    ''' constant 1, actual_run_time_length the point count, time_stamp the scan's TimeStamp as a
    ''' Single, abs_values the X values and ordinate_values the E values. Zero-line X and Y are
    ''' rounded to 3 decimals and to Single precision before being written.
    ''' </summary>
    Private Sub SaveUVVIS_7(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef VariablenID_Scan()() As Int32, ByRef VariablenID_Zero()() As Int32, ByRef HashID() As Int32, ByVal scan As Integer)

        Dim dblValue As Single = -99
        Dim AnzahlD As Integer = 0
        Dim dbl() As Double = Nothing

        Try
            cdf.VAR_ID = HashID(scan)
            cdf.CDF_PutSingle(1)
            dblValue = PScan.ScalingFactor
            cdf.VAR_ID = VariablenID_Scan(0)(scan)
            cdf.CDF_PutSingle(dblValue)
            dblValue = PScan.Minimum_X_Value
            cdf.VAR_ID = VariablenID_Scan(1)(scan)
            cdf.CDF_PutSingle(dblValue)
            dblValue = PScan.Count
            cdf.VAR_ID = VariablenID_Scan(2)(scan)
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = VariablenID_Scan(5)(scan)
            dblValue = PScan.TimeStamp
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = VariablenID_Scan(3)(scan)
            cdf.CDF_PutSingle2(PScan.XPoint)
            cdf.VAR_ID = VariablenID_Scan(4)(scan)
            cdf.CDF_PutSingle2(PScan.EPoint)

            If PScan.Null_Is_Calculated Then
                AnzahlD = MyParent._Scans(scan).ZeroLinePoints.X.GetUpperBound(0)
                ReDim dbl(AnzahlD)
                dbl.Initialize()
                For IJ As Integer = 0 To AnzahlD
                    dbl(IJ) = CSng(Math.Round(MyParent._Scans(scan).ZeroLinePoints.X(IJ), 3))
                Next
                cdf.VAR_ID = VariablenID_Zero(0)(scan)
                cdf.CDF_PutSingle2(dbl)

                For IJ As Integer = 0 To AnzahlD
                    dbl(IJ) = CSng(Math.Round(MyParent._Scans(scan).ZeroLinePoints.Y(IJ), 3))
                Next

                cdf.VAR_ID = VariablenID_Zero(1)(scan)
                cdf.CDF_PutSingle2(dbl)
            End If

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_7", ex)
        Finally
            dblValue = 0
            AnzahlD = 0
            dbl = Nothing
            dbl = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Writes the label values defined by SaveUVVIS_4, skipping slots marked -99. The Labels.Length
    ''' guard matters because a scan without labels never had its slots set, and they hold 0 rather
    ''' than -99. Positions and sizes are rounded to 3 decimals, orientation is 1 for vertical, and
    ''' is_absorption follows the current display mode, not anything stored with the label.
    ''' </summary>
    Private Sub SaveUVVIS_8(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef lblvarIDx()() As Int32, ByRef lblvarIDy()() As Int32, ByRef lblvarIDwidth()() As Int32, ByRef lblvarIDheight()() As Int32, ByRef lblvarIDfontsize()() As Int32, ByRef lblvarIDfontstyle()() As Int32, ByRef lblvarIDfontorientation()() As Int32, ByRef lblvarIDispeak()() As Int32, ByRef lblvarIDisabsorption()() As Int32, ByRef lblvarIDfx()() As Int32, ByRef lblvarIDfy()() As Int32, ByVal MaxLabelCount As Integer, ByVal scan As Integer, ByVal Z As Integer)

        Dim dblValue As Single = -99

        Try
            If PScan.Labels.Length > 0 Then
                For Z = 0 To MaxLabelCount - 1

                    If lblvarIDx(Z)(scan) > -99 Then

                        dblValue = Math.Round(PScan.Labels(Z).posX, 3)
                        cdf.VAR_ID = lblvarIDx(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = Math.Round(PScan.Labels(Z).posY, 3)
                        cdf.VAR_ID = lblvarIDy(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = Math.Round(PScan.Labels(Z).FixedXPosition, 3)
                        cdf.VAR_ID = lblvarIDfx(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = Math.Round(PScan.Labels(Z).FixedYPosition, 3)
                        cdf.VAR_ID = lblvarIDfy(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        dblValue = Math.Round(PScan.Labels(Z).Width, 3)
                        cdf.VAR_ID = lblvarIDwidth(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = Math.Round(PScan.Labels(Z).Height, 3)
                        cdf.VAR_ID = lblvarIDheight(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        dblValue = PScan.Labels(Z).Font.Size
                        cdf.VAR_ID = lblvarIDfontsize(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        dblValue = PScan.Labels(Z).Font.Style
                        cdf.VAR_ID = lblvarIDfontstyle(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        If MyParent._Scans(scan).Labels(Z).Vertical Then
                            dblValue = 1
                        Else
                            dblValue = 0
                        End If

                        cdf.VAR_ID = lblvarIDfontorientation(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        dblValue = PScan.Labels(Z).PeakIndex
                        cdf.VAR_ID = lblvarIDispeak(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                        If MyParent._Draw_Settings.ShowExtinction Then
                            dblValue = 1
                        Else
                            dblValue = 0
                        End If

                        cdf.VAR_ID = lblvarIDisabsorption(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                    End If

                Next
            End If

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_8", ex)
        Finally
            dblValue = 0

        End Try

    End Sub
    ''' <summary>
    ''' Writes one scan's peak and display settings and its integrals. Peak_Descriptions becomes 100
    ''' or -99, colour components are passed as whole numbers, and integral slots are written only
    ''' where SaveUVVIS_5 left an ID other than -99. PScan is marked saved at the end.
    ''' </summary>
    Private Sub SaveUVVIS_9(ByRef cdf As clsNetCDF, ByRef PScan As frmUVIS.Scan, ByRef SettingID()() As Int32, ByRef SettingID2()() As Int32, ByRef intvarIDl()() As Int32, ByRef intvarIDr()() As Int32, ByRef intvarIDlbl()() As Int32, ByRef ResolutionID() As Int32, ByVal MaxIntegralCount As Integer, ByVal scan As Integer)

        Dim dblValue As Single = -99
        Dim iClr() As Int32 = New Int32(2) {}

        Try

            cdf.VAR_ID = SettingID(0)(scan)
            dblValue = PScan.peak_min_height
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID(1)(scan)
            dblValue = PScan.peak_de
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID(2)(scan)
            dblValue = PScan.peak_edge
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(0)(scan)
            dblValue = PScan.X_Shift
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(1)(scan)
            dblValue = PScan.Y_Shift
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(2)(scan)
            dblValue = PScan.Y_Multiplicator
            cdf.CDF_PutSingle(dblValue)

            cdf.VAR_ID = SettingID2(3)(scan)
            dblValue = PScan.Peak_marks
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(4)(scan)
            dblValue = PScan.Valley_marks
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(5)(scan)
            dblValue = PScan.Smooth
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(6)(scan)
            dblValue = PScan.Smooth_Factor
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(7)(scan)
            dblValue = PScan.Grid_X
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(8)(scan)
            dblValue = PScan.Grid_Y
            cdf.CDF_PutSingle(dblValue)
            dblValue = PScan.X_Resolution
            cdf.VAR_ID = ResolutionID(scan)
            cdf.CDF_PutSingle(dblValue)
            cdf.VAR_ID = SettingID2(9)(scan)

            If PScan.Peak_Descriptions Then
                dblValue = 100
            Else
                dblValue = -99
            End If

            cdf.CDF_PutSingle(dblValue)

            iClr(0) = PScan.DrawColor.R
            iClr(1) = PScan.DrawColor.G
            iClr(2) = PScan.DrawColor.B

            If iClr(0) > 255 Then iClr(0) = 30
            If iClr(1) > 255 Then iClr(1) = 30
            If iClr(2) > 255 Then iClr(2) = 30

            cdf.VAR_ID = SettingID2(10)(scan)
            cdf.CDF_PutSingle(iClr(0))
            cdf.VAR_ID = SettingID2(11)(scan)
            cdf.CDF_PutSingle(iClr(1))
            cdf.VAR_ID = SettingID2(12)(scan)
            cdf.CDF_PutSingle(iClr(2))

            If PScan.IntegralCount > 0 Then

                For Z As Integer = 0 To MaxIntegralCount - 1

                    If intvarIDl(Z)(scan) > -99 Then

                        dblValue = PScan.Integrals(Z).Left_Index_X
                        cdf.VAR_ID = intvarIDl(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = PScan.Integrals(Z).Right_Index_X
                        cdf.VAR_ID = intvarIDr(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)
                        dblValue = PScan.Integrals(Z).Label_Index
                        cdf.VAR_ID = intvarIDlbl(Z)(scan)
                        cdf.CDF_PutSingle(dblValue)

                    End If

                Next

            End If

            PScan.IsSaved = True

        Catch ex As Exception
            WriteError("Sub SaveUVVIS_8", ex)
        Finally
            dblValue = 0
            iClr = Nothing
            iClr = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Walks the scans in array order, deleted ones included, and stops at the first with an empty
    ''' title (code 0) or sample name (code 2). With IsSave on, an empty sample ID (3) or company
    ''' (4) also fails; otherwise empty title, ID and company are set to "not_set". ErrorField(0)
    ''' keeps the index reached, and an exception returns False with ErrorField(1) still -99.
    ''' </summary>
    Private Function CheckScans() As Boolean

        Try
            ErrorField(0) = -99
            ErrorField(1) = -99
            Dim CheckAll As Boolean = MyParent._Software.IsSave

            For i As Integer = 0 To MyParent._Scans.GetUpperBound(0)

                ErrorField(0) = i

                If MyParent._Scans(i).ExperimentTitle = String.Empty Then

                    ErrorField(1) = 0
                    Return False

                End If

                If MyParent._Scans(i).SampleName = String.Empty Then

                    ErrorField(1) = 2
                    Return False

                End If

                If CheckAll Then

                    If MyParent._Scans(i).ExperimentTitle = String.Empty Then
                        ErrorField(1) = 1
                        Return False
                    End If

                    If MyParent._Scans(i).SampleID = String.Empty Then
                        ErrorField(1) = 3
                        Return False
                    End If
                    If MyParent._Scans(i).Company = String.Empty Then
                        ErrorField(1) = 4
                        Return False
                    End If
                Else

                    If MyParent._Scans(i).ExperimentTitle = String.Empty Then
                        MyParent._Scans(i).ExperimentTitle = "not_set"
                    End If

                    If MyParent._Scans(i).SampleID = String.Empty Then
                        MyParent._Scans(i).SampleID = "not_set"
                    End If

                    If MyParent._Scans(i).Company = String.Empty Then
                        MyParent._Scans(i).Company = "not_set"
                    End If

                End If
            Next

            Return True

        Catch ex As Exception
            WriteError("Function CheckScans", ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Marks every scan as saved, deleted ones included.
    ''' </summary>
    Friend Sub Set_Is_Saved()
        Dim i As Integer = 0

        Try


            For i = 0 To MyParent._Scans.Length - 1
                MyParent._Scans(i).IsSaved = True
            Next

        Catch ex As Exception
            WriteError("Sub Set_Is_Saved", ex)
        End Try

    End Sub
    ''' <summary>
    ''' On a failed check the failing scan is selected, which reloads the boxes through
    ''' lstEScan_SelectedIndexChanged, its box gets focus, the error sound plays and nothing is
    ''' saved. With IsSave off only codes 0 and 2 stop here; the code -99 left by an exception in
    ''' CheckScans stops the click only when IsSave is on. Then every scan gets defaults for its
    ''' empty fields and the export for Typus runs.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Close As Boolean = False

        Try


            If Not CheckScans() Then

                lstEScan.SelectedIndex = ErrorField(0)

                If MyParent._Software.IsSave Then
                    If ErrorField(1) = 0 Then
                        txtTitle.Focus()
                    End If
                    If ErrorField(1) = 1 Then
                        txtTitle.Focus()
                    End If
                    If ErrorField(1) = 2 Then
                        txtSampleName.Focus()
                    End If
                    If ErrorField(1) = 3 Then
                        txtSampleID.Focus()
                    End If
                    If ErrorField(1) = 4 Then
                        txtFirma.Focus()
                    End If
                    System.Media.SystemSounds.Hand.Play()
                    Return
                Else

                    If ErrorField(1) = 0 Then
                        txtTitle.Focus()
                        System.Media.SystemSounds.Hand.Play()
                        Return
                    End If
                    If ErrorField(1) = 2 Then
                        txtSampleName.Focus()
                        System.Media.SystemSounds.Hand.Play()
                        Return
                    End If

                End If

            End If


            For i As Integer = 0 To MyParent._Scans.GetUpperBound(0)

                ' The detector name falls back to the device serial number and then to "not_set",
                ' the company to the user profile and then to "not_set"; the second test of each
                ' pair catches an empty fallback.
                If MyParent._Scans(i).DetectorName = String.Empty Then
                    MyParent._Scans(i).DetectorName = MyParent._Geraet.Seriennummer
                End If
                If MyParent._Scans(i).DetectorName = String.Empty Then
                    MyParent._Scans(i).DetectorName = "not_set"
                End If

                If MyParent._Scans(i).Company = String.Empty Then
                    MyParent._Scans(i).Company = MyParent._MN_User.Company_Name
                End If
                If MyParent._Scans(i).Company = String.Empty Then
                    MyParent._Scans(i).Company = "not_set"
                End If

                If MyParent._Scans(i).ExperimentTitle = String.Empty Then
                    MyParent._Scans(i).ExperimentTitle = "not_set"
                End If
                If MyParent._Scans(i).GeneralExperimentTitle = String.Empty Then
                    MyParent._Scans(i).GeneralExperimentTitle = "not_set"
                End If

                If MyParent._Scans(i).SampleName = String.Empty Then
                    MyParent._Scans(i).SampleName = "not_set"
                End If
                If MyParent._Scans(i).SampleAmount = String.Empty Then
                    MyParent._Scans(i).SampleAmount = "not_set"
                End If
                If MyParent._Scans(i).SampleComments = String.Empty Then
                    MyParent._Scans(i).SampleComments = "not_set"
                End If
                If MyParent._Scans(i).SampleID = String.Empty Then
                    MyParent._Scans(i).SampleID = "not_set"
                End If
                ' An empty Software_Version is filled with the running application's version.
                If MyParent._Scans(i).Software_Version = String.Empty Then
                    MyParent._Scans(i).Software_Version = Windows.Forms.Application.ProductVersion
                End If

            Next

            Windows.Forms.Application.UseWaitCursor = True
            Close = True

            ' "checkscan", like any Typus not listed, runs only the check and the default filling
            ' above and then closes like the others.
            Select Case Typus
                Case "ascii"
                    SaveASCII()
                Case "excel"
                    SaveEXCEL()
                Case "netcdf"
                    SaveUVVIS()
                Case "andi"
                    SaveCDF()
                Case "print"
                    MyParent.Print_Scan()
                Case "openoffice"
                    SaveOpenOffice()
                Case "checkscan"

            End Select

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try

        Windows.Forms.Application.UseWaitCursor = False
        ' The dialog ends after OK, saved or not. FormClosing refuses a normal close until
        ' IsSaved is set; it is set here, as Mono leaves the windows behind a modal dialog
        ' disabled when the dialog disposes itself without closing.
        If Close Then
            IsSaved = True
            Me.Close()
            Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Writes the title into the scan selected in lstEScan and marks that scan and the form
    ''' unsaved. An empty box is ignored, so clearing it leaves the old title in the scan. The three
    ''' handlers below work the same way for sample name, sample ID and comments.
    ''' </summary>
    Private Sub txtTitel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged
        If IsActivated = False Then Exit Sub

        If txtTitle.Text <> String.Empty Then MyParent._Scans(lstEScan.SelectedIndex).ExperimentTitle = txtTitle.Text : MyParent._Scans(lstEScan.SelectedIndex).IsSaved = False : IsSaved = False

    End Sub
    Private Sub txtSampleName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSampleName.TextChanged
        If IsActivated = False Then Exit Sub

        If txtSampleName.Text <> String.Empty Then MyParent._Scans(lstEScan.SelectedIndex).SampleName = txtSampleName.Text : MyParent._Scans(lstEScan.SelectedIndex).IsSaved = False : IsSaved = False

    End Sub
    Private Sub txtNummer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSampleID.TextChanged
        If IsActivated = False Then Exit Sub

        If txtSampleID.Text <> String.Empty Then MyParent._Scans(lstEScan.SelectedIndex).SampleID = txtSampleID.Text : MyParent._Scans(lstEScan.SelectedIndex).IsSaved = False : IsSaved = False

    End Sub
    Private Sub txtSampleComments_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSampleComments.TextChanged
        If IsActivated = False Then Return

        If txtSampleComments.Text <> String.Empty Then MyParent._Scans(lstEScan.SelectedIndex).SampleComments = txtSampleComments.Text : MyParent._Scans(lstEScan.SelectedIndex).IsSaved = False : IsSaved = False

    End Sub
    Private Sub txtAllgemeinerTitel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExperimentTitle.TextChanged

        Try

            If IsActivated = False Then Exit Sub

            ' Writes the trimmed general title into GeneralExperimentTitle of every scan; txtTitle
            ' edits each scan's own ExperimentTitle.
            If txtExperimentTitle.Text <> String.Empty Then

                For i As Integer = 0 To MyParent._Scans.GetUpperBound(0)
                    MyParent._Scans(i).GeneralExperimentTitle = txtExperimentTitle.Text.Trim
                    MyParent._Scans(i).IsSaved = False
                    IsSaved = False
                Next

            End If

        Catch ex As Exception
            WriteError("Sub txtAllgemeinerTitel_TextChanged", ex)

        End Try

    End Sub
    ''' <summary>
    ''' IsActivated is tested first, then empty text, then LanguageChanges, so changes before Load
    ''' ends or while Set_Text refills the list are ignored. The selected entry's text becomes the
    ''' scan's SampleAmount.
    ''' </summary>
    Private Sub lstKüvette_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstKüvette.SelectedIndexChanged

        Try

            If IsActivated = False Then Return
            If lstKüvette.Text = String.Empty Then Return
            If IsActivated = False Or LanguageChanges = True Then Return
            MyParent._Scans(lstEScan.SelectedIndex).SampleAmount = lstKüvette.SelectedItem.ToString
            MyParent._Scans(lstEScan.SelectedIndex).IsSaved = False
            IsSaved = False

        Catch ex As Exception
            WriteError("Sub lstKüvette_SelectedIndexChanged", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the boxes from the scan at the selected index, which equals its array index; ignored
    ''' before Load finishes and while Set_Text runs.
    ''' </summary>
    Private Sub lstEScan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstEScan.SelectedIndexChanged

        Dim PScan As frmUVIS.Scan = New frmUVIS.Scan

        Try

            If IsActivated = False Or LanguageChanges = True Then Return

            PScan = MyParent._Scans(lstEScan.SelectedIndex)
            txtSN.Text = PScan.DetectorName
            txtFirma.Text = PScan.Company
            txtTitle.Text = PScan.ExperimentTitle
            txtSampleName.Text = PScan.SampleName
            lstKüvette.Text = PScan.SampleAmount
            txtSampleComments.Text = PScan.SampleComments
            txtSampleID.Text = PScan.SampleID

            ' Setting these boxes fires their TextChanged handlers. Those write the same values
            ' back and mark the scan unsaved. This assignment also makes txtExperimentTitle copy
            ' this scan's general title to every scan.
            txtExperimentTitle.Text = PScan.GeneralExperimentTitle

            ' The profile company goes into the box only; the scan's Company stays empty until
            ' cmdOK_Click fills it, and with IsSave on CheckScans reports it before that.
            If txtFirma.Text = String.Empty Then txtFirma.Text = MyParent._MN_User.Company_Name

        Catch ex As Exception

            WriteError("Sub lstEScan_SelectedIndexChanged", ex)

        Finally

            PScan = New frmUVIS.Scan

        End Try

    End Sub
    ''' <summary>
    ''' Repaints the whole form, children included, when the mouse enters one of the four group
    ''' boxes or the form.
    ''' </summary>
    Private Sub GroupBox3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox2.MouseEnter, GroupBox1.MouseEnter, GroupBox3.MouseEnter, GroupBox4.MouseEnter

        Me.Refresh()

    End Sub
    Private Sub frmExperiment_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Refresh()
    End Sub

End Class
