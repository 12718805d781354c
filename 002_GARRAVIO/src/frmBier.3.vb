' Drives a beer-analysis measurement window and keeps its calibration standards for copper, iron,
' cyclamate, FAN and Kohle. Setting the parent wires up the batch list, the localized strings, the
' cal.xml path and a new dataset with five empty tables. On load, fixed nominal X values go into
' jagged arrays and are mirrored into the tables. The dataset may then be replaced by the
' encrypted cal.xml file. FillStandards copies the arrays into the tables, and the Load…Standards
' methods copy tables back into the arrays; both rely on the table order set in
' Initialize_Dataset, and SaveStandards writes the tables back to the encrypted file.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports system.data
Imports System.Math
Imports Microsoft.Win32
Imports System.String
Imports System.Text
Imports System.Globalization

Partial Class frmBier
    Inherits System.Windows.Forms.Form

#Region " Declarations "
    ''' <summary>
    ''' Invariant culture given as Locale to the dataset and all five tables in SetMyParent, so
    ''' their locale-dependent behaviour does not follow the user's regional settings.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    Private Test_Version As String = String.Empty
    Private Einheit As String = String.Empty
    Private Verdünnung As String = String.Empty
    ''' <summary>
    ''' FAN and Kohle each hold a single standard: index 0 is the X value and index 1 the Y value,
    ''' matching the X and Y columns of their one-row tables.
    ''' </summary>
    Private FAN(1) As Double
    Private Kohle(1) As Double

    Private AlteWellenlänge As String = String.Empty
    Private AlteProbe As String = String.Empty
    Private FirstCuvette As String = String.Empty
    Private Protokoll As String = String.Empty
    Private Guid As String = String.Empty

    Private CalErr0 As Double = 0
    Private CalErr1 As Double = 0

    Private TestZähler As Integer = 0
    Private MessZähler As Integer = 0

    ''' <summary>
    ''' Full path of cal.xml under the parent's beer folder; built in SetMyParent and used by
    ''' LoadSettingsFile and SaveStandards, so it stays empty until the parent has been assigned.
    ''' </summary>
    Private Path As String = String.Empty
    Private Estr As String = String.Empty
    Private Wasser As String = String.Empty
    Private Trichlor As String = String.Empty
    Private Octan As String = String.Empty
    Private Hexan As String = String.Empty
    Private Puffer As String = String.Empty
    Private NullWert As String = String.Empty
    Private BlindWert As String = String.Empty
    Private Petrolether As String = String.Empty
    Private Standard As String = String.Empty
    Private Korrektur As String = String.Empty
    Private Probe As String = String.Empty
    Private NullString As String = String.Empty

    Private TestIsMeasured As Boolean = False
    Private LastTest As Integer = -99
    Private Decimals As Integer = 0
    Private WL2 As Double = 0
    Private EBCvalues As Integer = 0
    Private Ergebnis As Double = 0
    Private ErgebnisASBC As Double = 0
    Private dErgebnis As Double = 0
    Private dErgebnisASBC As Double = 0

#End Region

    ''' <summary>
    ''' Must be assigned before the form loads. The setter supplies ListTable, ds, dt1 to dt5, Path
    ''' and the localized strings, and frmBier_Load, Initialize_Standards and LoadSettingsFile all
    ''' use them. ListTable is the first table of the parent's batch list.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ListDS = MyParent.Batch_List
            ListTable = ListDS.Tables(0)
            Test_Version = MyParent._Software.TestVersion
            ' A new dataset and new tables are made on each assignment. Initialize_Dataset adds
            ' columns to dt1 to dt5, and adding a column name a table already has throws, so these
            ' fresh tables are what let that method run again.
            ds = New DataSet
            ds.Locale = CI
            dt1 = New DataTable
            dt1.Locale = CI
            dt2 = New DataTable
            dt2.Locale = CI
            dt3 = New DataTable
            dt3.Locale = CI
            dt4 = New DataTable
            dt4.Locale = CI
            dt5 = New DataTable
            dt5.Locale = CI
            StandardMeasurement = Nothing
            Kupfer.Initialize()
            Cyclamat.Initialize()
            Eisen.Initialize()
            FAN.Initialize()
            Kohle.Initialize()
            Path = MyParent.Get_Beer_Path & "\" & "cal.xml"
            Estr = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            Wasser = MyParent._lang.GetLangVal("frmBier", "Wasser")
            Trichlor = MyParent._lang.GetLangVal("frmBier", "Trichlorethan")
            Octan = MyParent._lang.GetLangVal("frmBier", "iso-Octan")
            Hexan = MyParent._lang.GetLangVal("frmBier", "n-Hexan")
            Puffer = MyParent._lang.GetLangVal("frmBier", "Phosphat-Puffer")
            NullWert = MyParent._lang.GetLangVal("frmBier", "NullWert")
            BlindWert = MyParent._lang.GetLangVal("frmBier", "BlindWert")
            Petrolether = MyParent._lang.GetLangVal("frmBier", "Petrolether")
            Standard = MyParent._lang.GetLangVal("frmBier", "Standard")
            Korrektur = MyParent._lang.GetLangVal("frmBier", "KorrekturWert")
            Probe = MyParent._lang.GetLangVal("General", "Probe")
        End Set
    End Property

#Region " Form Methods "
    ''' <summary>
    ''' Allocates the jagged standard arrays: Kupfer holds six pairs, Cyclamat and Eisen four each.
    ''' Every pair has X at index 0 and Y at index 1, and the fixed loop bounds 0 To 5 and 0 To 3 in
    ''' the load and fill methods depend on these sizes.
    ''' </summary>
    Friend Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try
            InitializeComponent()

            ' Fügen Sie nach dem InitializeComponent()-Aufruf die Initialisierungen hinzu.
            AlteWellenlänge = "-999"
            FirstCuvette = "0"
            fontgreek = New Font("Symbol", 13, FontStyle.Regular)
            font8 = New Font("Arial", 8, FontStyle.Regular)
            font10 = New Font("Arial", 11, FontStyle.Regular)
            Grau = Color.FromArgb(213, 223, 229)
            Graustift = New Pen(Grau, 1)
            Weisstift = New Pen(Color.White, 1)
            Kupfer = New Double(5)() {}
            Cyclamat = New Double(3)() {}
            Eisen = New Double(3)() {}
            Dim i As Integer
            For i = 0 To 3
                Kupfer(i) = New Double(1) {}
                Cyclamat(i) = New Double(1) {}
                Eisen(i) = New Double(1) {}
            Next i
            ' Kupfer has two more rows than the shared loop covers, so rows 4 and 5 are allocated
            ' here.
            Kupfer(4) = New Double(1) {}
            Kupfer(5) = New Double(1) {}
            Kupfer.Initialize()
            Cyclamat.Initialize()
            Eisen.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the nominal X values; Y values are left as the arrays hold them. It ends with
    ''' Initialize_Dataset, so the tables get their columns and are filled from these arrays.
    ''' frmBier_Load calls it before LoadSettingsFile, so these defaults remain in ds when no file
    ''' exists or reading fails.
    ''' </summary>
    Private Sub Initialize_Standards()
        'nur einmal die Standards eintragen
        Kupfer.Initialize()
        Cyclamat.Initialize()
        Eisen.Initialize()
        FAN.Initialize()
        Kohle.Initialize()
        ' Copper standards run from 0 to 2 in steps of 0.4, giving six points.
        Kupfer(0)(0) = 0
        Kupfer(1)(0) = 0.4
        Kupfer(2)(0) = 0.8
        Kupfer(3)(0) = 1.2
        Kupfer(4)(0) = 1.6
        Kupfer(5)(0) = 2
        Cyclamat(0)(0) = 50
        Cyclamat(1)(0) = 100
        Cyclamat(2)(0) = 200
        Cyclamat(3)(0) = 300
        ' Each iron standard doubles the previous one: 0.04, 0.08, 0.16, 0.32.
        Eisen(0)(0) = 0.04
        Eisen(1)(0) = 0.08
        Eisen(2)(0) = 0.16
        Eisen(3)(0) = 0.32
        FAN(0) = 2
        Kohle(0) = 40
        Initialize_Dataset()
    End Sub
#End Region

#Region " Form Eventhandler"
    ''' <summary>
    ''' Shown fires after Load, which unchecks chkUseList. IsActivated limits this to the first
    ''' showing, where the box is checked and enabled if the batch list has at least one row; with
    ''' an empty list the box keeps the state Load gave it.
    ''' </summary>
    Private Sub frmBier_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not IsActivated Then
            IsActivated = True
            If ListTable.Rows.Count > 0 Then
                chkUseList.Checked = True
                chkUseList.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies X (column 1) and Y (column 2) of the first six rows of table 0 into Kupfer.
    ''' Reassigning dt1 binds it to the table now in ds, which matters after LoadSettingsFile swaps
    ''' in a new dataset, because FillStandards writes through dt1. With fewer than six rows the
    ''' exception is logged and rows already read stay copied.
    ''' </summary>
    Private Sub LoadKupferStandards()
        Try
            dt1 = ds.Tables(0)
            Dim i As Integer
            For i = 0 To 5
                dr = dt1.Rows(i)
                Kupfer(i)(0) = CType(dr(1), Double)
                Kupfer(i)(1) = CType(dr(2), Double)
            Next i
        Catch ex As Exception
            WriteError("Sub LoadKupferStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for table 1, which Initialize_Dataset makes the Eisen table; four rows are
    ''' read.
    ''' </summary>
    Private Sub LoadEisenStandards()
        Try
            dt2 = ds.Tables(1)
            Dim i As Integer
            For i = 0 To 3
                dr = dt2.Rows(i)
                Eisen(i)(0) = CType(dr(1), Double)
                Eisen(i)(1) = CType(dr(2), Double)
            Next i
        Catch ex As Exception
            WriteError("Sub LoadEisenStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Table 2 holds the four Cyclamat standards; the index follows the table order from
    ''' Initialize_Dataset.
    ''' </summary>
    Private Sub LoadCyclamatStandards()
        Try
            dt3 = ds.Tables(2)
            Dim i As Integer
            For i = 0 To 3
                dr = dt3.Rows(i)
                Cyclamat(i)(0) = CType(dr(1), Double)
                Cyclamat(i)(1) = CType(dr(2), Double)
            Next i
        Catch ex As Exception
            WriteError("Sub LoadCyclamatStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The FAN table has one row, so only row 0 is read into both array slots.
    ''' </summary>
    Private Sub LoadFANStandards()
        Try
            dt4 = ds.Tables(3)
            dr = dt4.Rows(0)
            FAN(0) = CType(dr(1), Double)
            FAN(1) = CType(dr(2), Double)
        Catch ex As Exception
            WriteError("Sub LoadFANStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Table 4 is the one-row Kohle table, read like LoadFANStandards.
    ''' </summary>
    Private Sub LoadKohleStandards()
        Try
            dt5 = ds.Tables(4)
            dr = dt5.Rows(0)
            Kohle(0) = CType(dr(1), Double)
            Kohle(1) = CType(dr(2), Double)
        Catch ex As Exception
            WriteError("Sub LoadKohleStandards", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads cal.xml into a separate dataset, so a failed read leaves ds untouched. EncryptIni is
    ''' called with False before the read and with True in the Finally block, so the file is
    ''' re-encrypted even if the read throws. On success, ds is cleared, disposed and replaced, and
    ''' dt1 to dt5 still reference the old, detached tables until the Load…Standards methods rebind
    ''' them.
    ''' </summary>
    Private Sub LoadSettingsFile()
        Try
            If System.IO.File.Exists(Path) Then
                MyParent.EncryptIni(Path, False)
                Dim loaded As New DataSet
                loaded.Locale = CI
                ' Windows-1252 is the same encoding SaveStandards writes with.
                Dim UsedEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
                Dim Gelesen As Boolean = False
                Try
                    MyParent._Writer.Reset_XML_Counter()
                    Gelesen = MyParent._Writer.DS_Read_XML(Path, loaded, UsedEncoding)
                Finally
                    MyParent.EncryptIni(Path, True)
                End Try
                ' A failed read keeps the tables built by Initialize_Standards.
                If Not Gelesen Then Exit Sub
                ds.Tables.Clear()
                If ds IsNot Nothing Then
                    ds.Dispose()
                    ds = Nothing
                End If
                ds = loaded
            End If
        Catch ex As Exception
            WriteError("Sub LoadSettingsFile", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every table from the arrays. Rows are cleared and re-added with a 1-based Index, X
    ''' from element 0 and Y from element 1, so Kupfer(2) = {0.8, y} becomes the row Index 3, X 0.8,
    ''' Y y. It needs the columns created by Initialize_Dataset.
    ''' </summary>
    Private Sub FillStandards()
        Try
            dt1.Rows.Clear()
            Dim i As Integer
            For i = 0 To 5
                dr = dt1.NewRow
                dr(0) = i + 1
                dr(1) = Kupfer(i)(0)
                dr(2) = Kupfer(i)(1)
                dt1.Rows.Add(dr)
            Next i
            dt2.Rows.Clear()
            For i = 0 To 3
                dr = dt2.NewRow
                dr(0) = i + 1
                dr(1) = Eisen(i)(0)
                dr(2) = Eisen(i)(1)
                dt2.Rows.Add(dr)
            Next i
            dt3.Rows.Clear()
            For i = 0 To 3
                dr = dt3.NewRow
                dr(0) = i + 1
                dr(1) = Cyclamat(i)(0)
                dr(2) = Cyclamat(i)(1)
                dt3.Rows.Add(dr)
            Next i
            dt4.Rows.Clear()
            dr = dt4.NewRow
            dr(0) = 1
            dr(1) = FAN(0)
            dr(2) = FAN(1)
            dt4.Rows.Add(dr)
            dt5.Rows.Clear()
            dr = dt5.NewRow
            dr(0) = 1
            dr(1) = Kohle(0)
            dr(2) = Kohle(1)
            dt5.Rows.Add(dr)
        Catch ex As Exception
            WriteError("Sub FillStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tables from the arrays, writes them to cal.xml in Windows-1252 and then encrypts
    ''' the file. The save is logged only when EncryptIni returns True; chkSave is shown and enabled
    ''' whenever no exception occurred.
    ''' </summary>
    Private Sub SaveStandards()
        Try
            FillStandards()
            MyParent._Writer.DS_Save_XML(Path, ds, System.Text.Encoding.GetEncoding("windows-1252"))
            'encryption
            Dim ret As Boolean = MyParent.EncryptIni(Path, True)
            If ret Then
                Dim Message As String = "frmBier : User " & MyParent._MN_User.User_Name & " saved beer test standard : " & Path
                MyParent._Writer.Save_Message = Message
                MyParent._Log_Writer.WriteLog(Message, 2, 1090)
            End If
            chkSave.Enabled = True
            chkSave.Visible = True
        Catch ex As Exception
            WriteError("Sub SaveStandards", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order Kupfer, Eisen, Cyclamat, FAN, Kohle fixes the indexes 0 to 4 used by the
    ''' Load…Standards methods. Each table gets Index (Int32), X and Y (Double). A second call on
    ''' the same tables throws on the duplicate column names, and the catch only logs it, so this
    ''' runs once per set of tables from SetMyParent.
    ''' </summary>
    Private Sub Initialize_Dataset()
        Try
            ds.Tables.Clear()
            dt1.TableName = "Kupfer"
            dt1.Columns.Add("Index", Type.GetType("System.Int32"))
            dt1.Columns.Add("X", Type.GetType("System.Double"))
            dt1.Columns.Add("Y", Type.GetType("System.Double"))
            ds.Tables.Add(dt1)
            dt2.TableName = "Eisen"
            dt2.Columns.Add("Index", Type.GetType("System.Int32"))
            dt2.Columns.Add("X", Type.GetType("System.Double"))
            dt2.Columns.Add("Y", Type.GetType("System.Double"))
            ds.Tables.Add(dt2)
            dt3.TableName = "Cyclamat"
            dt3.Columns.Add("Index", Type.GetType("System.Int32"))
            dt3.Columns.Add("X", Type.GetType("System.Double"))
            dt3.Columns.Add("Y", Type.GetType("System.Double"))
            ds.Tables.Add(dt3)
            dt4.TableName = "FAN"
            dt4.Columns.Add("Index", Type.GetType("System.Int32"))
            dt4.Columns.Add("X", Type.GetType("System.Double"))
            dt4.Columns.Add("Y", Type.GetType("System.Double"))
            ds.Tables.Add(dt4)
            dt5.TableName = "Kohle"
            dt5.Columns.Add("Index", Type.GetType("System.Int32"))
            dt5.Columns.Add("X", Type.GetType("System.Double"))
            dt5.Columns.Add("Y", Type.GetType("System.Double"))
            ds.Tables.Add(dt5)
            FillStandards()
        Catch ex As Exception
            WriteError("Sub Initialize_Dataset", ex)
        End Try
    End Sub

    ''' <summary>
    ''' While a measurement runs with cuvette recognition on, Enter sets Abbrechen and is suppressed
    ''' so it goes no further; all other keys pass unchanged.
    ''' </summary>
    Private Sub frmBier_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If MessungLäuft Then
            If chkKüvettenkennung.Checked Then
                If e.KeyCode = Keys.Enter Then
                    e.SuppressKeyPress = True
                    Abbrechen = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: Initialize_Standards builds the default tables before LoadSettingsFile
    ''' may replace them with the saved file. LoadIsReady is set outside the Try, so it becomes True
    ''' even when a step fails.
    ''' </summary>
    Private Sub frmBier_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 995
        Me.Height = 550
        ' Adds 12 pixels of height when the parent reports it is not running on Vista.
        If Not MyParent.Runs_On_Vista Then
            Me.Height += 12
        End If
        Try
            If MyParent._Messungen.BierKuevettenKennung Then
                chkKüvettenkennung.Checked = True
            Else
                chkKüvettenkennung.Checked = False
            End If
            NullIsMeasured = False
            Initialize_Standards()
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Call Set_Text()
            rbtBier.Checked = True
            rbtBier.Visible = False
            rbtWuerze.Visible = False
            rdbASBC.Visible = False
            rdbEBC.Visible = False
            txtVolumen.Visible = False
            txtFaktor.Visible = False
            lblFaktor.Visible = False
            lblVolumen.Visible = False
            chkSave.Checked = False
            chkSave.Enabled = False
            chkSave.Visible = False
            Application.UseWaitCursor = False
            cmdStop.Enabled = False
            chkUseList.Checked = False
            chkKorrekturwert.Checked = False
            chkKorrekturwert.Visible = False
            cmdExcel.Enabled = False
            cmdOpenOffice.Enabled = False
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            LoadSettingsFile()
            cmdSaveNewStandard.Enabled = False
            If MyParent._Software.IsSave Then
                Label3.Visible = True
            Else
                Label3.Visible = False
            End If
            cmdWeiter.Visible = False
            btgr = GroupBox2.CreateGraphics()
            CreateDataTable()
            chk50mm.Visible = False
            lbl40mm.Visible = False
            ' Set to True and then False, so the box changes state twice and ends unchecked
            ' whatever the designer gave it.
            chk50mm.Checked = True
            chk50mm.Checked = False
            txtKüvette.Text = String.Empty
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0
            ' With minimum and maximum both equal to the current size, the window cannot be
            ' resized.
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmBier_Load", ex)
        End Try
        LoadIsReady = True
    End Sub

    ''' <summary>
    ''' Adds codes 340 to 359 to lstTest, each followed by three spaces and a localized test name.
    ''' Item 360 (turbidity EBC) is added only when the device has scattered-light calibration,
    ''' giving 20 or 21 items. The list is never cleared first, so a second call would add every
    ''' item again.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            lstTest.Items.Add("340" & "   " & MyParent._lang.GetLangVal("frmBier", "Alpha"))
            lstTest.Items.Add("341" & "   " & MyParent._lang.GetLangVal("frmBier", "Anthocyane"))
            lstTest.Items.Add("342" & "   " & MyParent._lang.GetLangVal("frmBier", "Farbe"))
            lstTest.Items.Add("343" & "   " & MyParent._lang.GetLangVal("frmBier", "Bitter") & " " & MyParent._lang.GetLangVal("frmBier", "rbtWuerze"))
            lstTest.Items.Add("344" & "   " & MyParent._lang.GetLangVal("frmBier", "Bitter") & " " & MyParent._lang.GetLangVal("frmBier", "rbtBier"))
            lstTest.Items.Add("345" & "   " & MyParent._lang.GetLangVal("frmBier", "Karotin1"))
            lstTest.Items.Add("346" & "   " & MyParent._lang.GetLangVal("frmBier", "Karotin2"))
            lstTest.Items.Add("347" & "   " & MyParent._lang.GetLangVal("frmBier", "Polyphenol"))
            lstTest.Items.Add("348" & "   " & MyParent._lang.GetLangVal("frmBier", "Kupfer1"))
            lstTest.Items.Add("349" & "   " & MyParent._lang.GetLangVal("frmBier", "Nickel"))
            lstTest.Items.Add("350" & "   " & MyParent._lang.GetLangVal("frmBier", "Thio"))
            lstTest.Items.Add("351" & "   " & MyParent._lang.GetLangVal("frmBier", "Vici"))
            lstTest.Items.Add("352" & "   " & MyParent._lang.GetLangVal("frmBier", "Cyclamat"))
            lstTest.Items.Add("353" & "   " & MyParent._lang.GetLangVal("frmBier", "Eisen"))
            lstTest.Items.Add("354" & "   " & MyParent._lang.GetLangVal("frmBier", "FAN"))
            lstTest.Items.Add("355" & "   " & MyParent._lang.GetLangVal("frmBier", "Weser"))
            lstTest.Items.Add("356" & "   " & MyParent._lang.GetLangVal("frmBier", "Isoalpha"))
            lstTest.Items.Add("357" & "   " & MyParent._lang.GetLangVal("frmBier", "Kupfer2"))
            lstTest.Items.Add("358" & "   " & MyParent._lang.GetLangVal("frmBier", "Iod"))
            lstTest.Items.Add("359" & "   " & MyParent._lang.GetLangVal("frmBier", "Kohle"))
            If MyParent._Geraet.HatStreulichtKalibrierung Then
                lstTest.Items.Add("360   " & MyParent._lang.GetLangVal("frmStandard", "Truebung") & " EBC")
            End If

            GroupBox1.Text = MyParent._lang.GetLangVal("frmStandard", "Ergebnis")
            chkSave.Text = MyParent._lang.GetLangVal("frmBier", "chkSave")
            chkKüvettenkennung.Text = MyParent._lang.GetLangVal("frmScandaten", "chkKuevette")
            chkKorrekturwert.Text = MyParent._lang.GetLangVal("frmBier", "KorrekturWert")

            Me.Text = MyParent._lang.GetLangVal("frmBier", "Me.Text")
            ' The online window receives the title before the test version is appended.
            If Not OnlineFenster Is Nothing Then
                If Not OnlineFenster.IsDisposed Then
                    OnlineFenster.Parent_Title = Me.Text
                End If
            End If
            If Test_Version <> String.Empty Then
                Me.Text &= "    " & Test_Version
            End If
            GroupBox4.Text = MyParent._lang.GetLangVal("frmEnzyme", "Testname")
            rbtBier.Text = MyParent._lang.GetLangVal("frmBier", "rbtBier")
            rbtWuerze.Text = MyParent._lang.GetLangVal("frmBier", "rbtWuerze")

            lblProbe.Text = MyParent._lang.GetLangVal("General", "Bezeichnung")
            lblFaktor.Text = MyParent._lang.GetLangVal("General", "Faktor")
            ' Default factor 1 and volume 40 are set for fields that frmBier_Load hides.
            txtFaktor.Text = "1"
            txtVolumen.Text = "40"
            lblErgebnis.Text = String.Empty
            lblEx11.Text = String.Empty
            lblEx21.Text = String.Empty
            lblEx31.Text = String.Empty
            lblEx41.Text = String.Empty
            lblEx12.Text = String.Empty
            lblEx22.Text = String.Empty
            lblEx32.Text = String.Empty
            lblEx42.Text = String.Empty
            lblTestname.Text = String.Empty
            lblWellenlänge.Text = String.Empty


            txtErgebnis.Text = Me.Text & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            txtErgebnis.Text = MyParent._lang.GetLangVal("frmBier", "Me.Text")
            ' The report header starts with the localized title. A test version adds the version
            ' on its own line plus a blank line; without one, only two line breaks are added.
            If Test_Version <> String.Empty Then
                txtErgebnis.Text &= vbCrLf & Test_Version & vbCrLf & vbCrLf
            Else
                txtErgebnis.Text &= vbCrLf & vbCrLf
            End If

            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmBioanalytik", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdSaveNewStandard, MyParent._lang.GetLangVal("frmBier", "ToolTipSaveStandard"))
            ToolTip1.SetToolTip(chkUseList, MyParent._lang.GetLangVal("General", "ToolTipUseBatchList"))
            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            chkUseList.Text = MyParent._lang.GetLangVal("General", "UseBatchList")
            ' ActualizeReport runs last, after every label and the report header have been set.
            Call ActualizeReport()
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Closes the window; no standards are saved on this path.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Call Close()
    End Sub

End Class
