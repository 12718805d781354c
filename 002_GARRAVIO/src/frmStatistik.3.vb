' Sets up, fills and tears down a data-entry form in which a series of measurement points is typed
' into a grid and copied into arrays for later calculation. The constructor gives every field a
' start value and creates the pens, fixed-size coefficient arrays and regression helper, and
' SetMyParent must then supply the parent form before Load runs, because Load, Set_Text and the
' error path all go through MyParent. Load fills the choice lists, builds the bound DataTable
' through Set_Text and sets LoadIsReady, which FillTable, FillValues and the grid handlers check
' before doing anything. FillTable sizes the table rows and the Y, UseY and Outlier arrays from
' the chosen point count, the key handlers restrict typed characters, CellEnter fills the series
' from its first two values and locks it once the last row holds a positive value, and FillValues
' reads the rows back into Y and UseY. CleanUP hands the collected text to the parent, disposes
' the drawing and table objects and resets all shared state.
Imports System.io
Imports System.Globalization
Imports System.Text
Imports GARRAVIO.frmUVIS
Imports System.Math

Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Releases everything the form holds; any exception is passed to WriteError, which swallows
    ''' its own failures, so cleanup never throws to the caller.
    ''' </summary>
    Private Sub CleanUP()
        Try
            ' Before Daten is dropped, its text is passed to the parent's SaveOriginal together
            ' with the fixed argument 11.
            If Daten.Length > 0 Then
                MyParent.SaveOriginal(Daten.ToString, 11)
                Daten = Nothing
            End If
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"

            ' The table, regression helper, bitmap, graphics object and every pen are disposed and
            ' then set to Nothing, so a later check for Nothing sees them as gone.
            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            dr = Nothing

            If Not Det Is Nothing Then
                Det.Dispose()
                Det = Nothing
            End If

            If Not bmp Is Nothing Then
                bmp.Dispose()
                bmp = Nothing
            End If

            If Not btgr Is Nothing Then
                btgr.Dispose()
                btgr = Nothing
            End If

            If Not BStift Is Nothing Then
                BStift.Dispose()
                BStift = Nothing
            End If

            If Not GStift Is Nothing Then
                GStift.Dispose()
                GStift = Nothing
            End If

            If Not SStift Is Nothing Then
                SStift.Dispose()
                SStift = Nothing
            End If

            If Not R1Stift Is Nothing Then
                R1Stift.Dispose()
                R1Stift = Nothing
            End If

            If Not R2Stift Is Nothing Then
                R2Stift.Dispose()
                R2Stift = Nothing
            End If

            If Not GreyStift Is Nothing Then
                GreyStift.Dispose()
                GreyStift = Nothing
            End If

            ' The rows are cleared before MyDt is disposed.
            If Not MyDt Is Nothing Then
                MyDt.Rows.Clear()
                MyDt.Dispose()
                MyDt = Nothing
            End If

            '----------------------------
            Correlation = Nothing
            Y = Nothing
            UseY = Nothing
            Outlier = Nothing

            Sy0 = Nothing
            SF0 = Nothing
            SF1 = Nothing

            verfSt = Nothing
            verfVarKo = Nothing

            FFaktor = Nothing

            A = Nothing
            B = Nothing
            C = Nothing
            D = Nothing
            E = Nothing
            F = Nothing
            K = Nothing
            Sx = Nothing
            Sy = Nothing
            Sxy = Nothing

            V = Nothing

            Correlation = Nothing
            Y = Nothing
            UseY = Nothing
            Outlier = Nothing

            Sy0 = Nothing
            SF0 = Nothing
            SF1 = Nothing

            verfSt = Nothing
            verfVarKo = Nothing

            FFaktor = Nothing

            A = Nothing
            B = Nothing
            C = Nothing
            D = Nothing
            E = Nothing
            F = Nothing
            K = Nothing
            Sx = Nothing
            Sy = Nothing
            Sxy = Nothing

            V = Nothing

            If Not Daten Is Nothing Then
                If Daten.Length > 0 Then Daten.Remove(0, Daten.Length)
                Daten = Nothing
            End If

            _Ersteller = Nothing

            dr = Nothing

            ' Re-enables the parent's disconnect button and menu entry only when a connection type
            ' other than NONE is set and the button is currently disabled.
            If Not MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE And Not MyParent.btnTrennen.Enabled Then
                MyParent.btnTrennen.Enabled = True
                MyParent.mnTrennen.Enabled = True
            End If



            ' Flags and scalars are reset to their type defaults; MyParent is cleared last because
            ' the steps above still read it.
            LoadIsReady = Nothing
            TableIsFilled = Nothing
            TableIsFixed = Nothing
            IsCalculated = Nothing
            OhneNullRechnen = Nothing
            IsActivated = Nothing
            SavedAsFile = Nothing
            IsFromFile = Nothing
            MethodIsSet = Nothing
            IstAbbruch = Nothing
            IstZweiNull = Nothing
            NoCuvTest = Nothing

            If Not Daten Is Nothing Then
                If Daten.Length > 0 Then Daten.Remove(0, Daten.Length)
                Daten = Nothing
            End If

            ' Each string field is first set to an empty string and then to Nothing.
            Terminator = String.Empty
            FirstCuvette = String.Empty
            ext = String.Empty

            Terminator = Nothing
            FirstCuvette = Nothing
            ext = Nothing

            SEP = Nothing

            FirstValue = Nothing
            SecondValue = Nothing


            Bestimmungsgrenze = Nothing
            Nachweisgrenze = Nothing
            Erfassungsgrenze = Nothing

            Xmax = Nothing
            Xmin = Nothing
            Ymax = Nothing
            Ymin = Nothing
            D1 = Nothing
            DifX = Nothing
            DifY = Nothing
            Breite = Nothing
            Höhe = Nothing
            FaktorX = Nothing
            FaktorY = Nothing
            bx = Nothing
            by = Nothing
            DeltaX = Nothing
            VB1 = Nothing
            VB2 = Nothing
            IsIntern = Nothing

            Messpunkte = Nothing
            Seite = Nothing
            StrichabstandX = Nothing
            StrichabstandY = Nothing
            WahrePunkte = Nothing

            RoundX = Nothing
            DeleteFromFileLoad = Nothing
            Dezimalzeichen = Nothing

            _Ersteller = Nothing
            ZeroIsMeasured = Nothing
            IsDINMode = Nothing

            StartIndex = Nothing
            OldListIndex = Nothing

            ' From here on WriteError can no longer reach the parent, so a later error is caught
            ' inside WriteError and goes unrecorded.
            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Warns about unsaved method data, but only for data not loaded from a file, once it has been
    ''' calculated and not yet saved. Mode 0 selects the "MethodDataNotSaved" text and any other
    ''' value selects "MethodDataNotSaved2".
    ''' </summary>
    Private Sub CheckSaved(ByVal Mode As Integer)
        Try
            If Not IsFromFile Then
                Dim S As String = String.Empty
                Dim Result As Integer = -99
                If Not SavedAsFile And IsCalculated Then
                    If Mode = 0 Then
                        S = MyParent._lang.GetLangVal("frmStatistik", "MethodDataNotSaved")
                    Else
                        S = MyParent._lang.GetLangVal("frmStatistik", "MethodDataNotSaved2")
                    End If
                    Result = MessageBox.Show(S, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                    ' Only the No answer leads to a call to SaveToXMLFile2; Yes leaves everything
                    ' as it is.
                    If Result = MsgBoxResult.No Then
                        SaveToXMLFile2()
                    End If
                End If
            End If

        Catch ex As Exception
            WriteError("Sub CheckSaved", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Dispose(True) and then suppresses finalization; any exception from either step is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' MyParent is still Nothing here, so everything that needs the parent is deferred until
    ''' SetMyParent or Load.
    ''' </summary>
    Friend Sub New()
        MyParent = Nothing

        ' CultureInfo
        CI = CultureInfo.InvariantCulture

        StartIndex = 0
        OldListIndex = -1

        MyDt = Nothing
        dt = Nothing
        dr = Nothing
        Det = Nothing

        bmp = Nothing
        btgr = Nothing

        BStift = Nothing
        GStift = Nothing
        SStift = Nothing
        R1Stift = Nothing
        R2Stift = Nothing
        GreyStift = Nothing

        LoadIsReady = False
        TableIsFilled = False
        TableIsFixed = False
        IsCalculated = False
        ' OhneNullRechnen starts as True while all other flags start as False.
        OhneNullRechnen = True
        IsActivated = False
        SavedAsFile = False
        IsFromFile = False
        MethodIsSet = False
        IstAbbruch = False
        IstZweiNull = False
        NoCuvTest = False

        Terminator = String.Empty
        SEP = ";"

        ' -99999 marks the first and second series values as not yet entered; CellEnter only fills
        ' the series when neither value still equals this marker.
        FirstValue = -99999
        SecondValue = -99999

        Y = Nothing
        FFaktor = Nothing

        UseY = Nothing
        Outlier = Nothing

        ' New Double(3) gives four elements, indices 0 to 3, the same count as the four regression
        ' choices Set_Text later adds to lstReg.
        Sy0 = New Double(3) {}
        SF0 = New Double(3) {}
        SF1 = New Double(3) {}
        verfSt = New Double(3) {}
        verfVarKo = New Double(3) {}

        Bestimmungsgrenze = 0
        Nachweisgrenze = 0
        Erfassungsgrenze = 0

        A = New Double(3) {}
        B = New Double(3) {}
        C = New Double(3) {}
        D = New Double(3) {}
        E = New Double(3) {}
        F = New Double(3) {}
        K = New Double(3) {}
        Sx = New Double(3) {}
        Sy = New Double(3) {}
        Sxy = New Double(3) {}

        V = New Double(3) {}

        Xmax = 0
        Xmin = 0
        Ymax = 0
        Ymin = 0
        D1 = 0
        DifX = 0
        DifY = 0
        Breite = 0
        Höhe = 0
        FaktorX = 0
        FaktorY = 0
        bx = 0
        by = 0
        DeltaX = 0
        VB1 = 0
        VB2 = 0
        IsIntern = False

        Messpunkte = 0
        Seite = 0
        StrichabstandX = 0
        StrichabstandY = 0
        WahrePunkte = 0

        FirstCuvette = String.Empty
        RoundX = 0
        DeleteFromFileLoad = True

        ext = String.Empty

        Dezimalzeichen = ""

        Daten = Nothing

        _Ersteller = Nothing
        ZeroIsMeasured = False
        IsDINMode = False
        Try
            '   This call is required by the Windows Form Designer.
            InitializeComponent()

            ' FFaktor becomes a jagged array of four rows, and each row gets five elements,
            ' indices 0 to 4.
            ReDim FFaktor(3)

            Dim ix0 As Integer
            For ix0 = 0 To 3
                ReDim FFaktor(ix0)(4)
            Next
            FFaktor.Initialize()

            ' Det receives MyParent while it is still Nothing; SetMyParent passes the real parent
            ' to Det later.
            Det = New clsRegression
            Det.SetMyParent = MyParent

            ' Pens are created once here and disposed in CleanUP.
            BStift = New Pen(Color.Blue, 1)
            GStift = New Pen(Color.Green, 1)
            SStift = New Pen(Color.Black, 2)
            R1Stift = New Pen(Color.Red, 1)
            R2Stift = New Pen(Color.Red, 2)
            GreyStift = New Pen(Color.FromArgb(165, 165, 165), 1)

            Terminator = ChrW(1) & ChrW(1) & ChrW(1)
            FirstCuvette = "0"

            ' The decimal separator of the current culture is stored as a single character, which
            ' CellKeyPress puts in place of a typed comma or period.
            Dezimalzeichen = CType(Application.CurrentCulture.NumberFormat.NumberDecimalSeparator, Char)
            ' Daten starts with room for 20000 characters; its content is what CleanUP passes to
            ' SaveOriginal.
            Daten = New StringBuilder(20000)
            _Ersteller = Nothing

            Sy0.Initialize()
            SF0.Initialize()
            SF1.Initialize()
            verfSt.Initialize()
            verfVarKo.Initialize()
            FFaktor.Initialize()
            A.Initialize()
            B.Initialize()
            C.Initialize()
            D.Initialize()
            E.Initialize()
            F.Initialize()
            K.Initialize()
            Sx.Initialize()
            Sy.Initialize()
            Sxy.Initialize()
            V.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    ''' <summary>
    ''' MyDt is private and dt is Friend; dt is the table that Set_Text binds to Grid1.
    ''' </summary>
    Dim WithEvents MyDt As DataTable
    Friend WithEvents dt As DataTable

    'Messreihe

    Friend _Ersteller As Erstellt

    ''' <summary>
    ''' Setting the parent also passes it to the regression helper and reads the column 2 caption
    ''' into ext. Det must already exist, which the constructor ensures, and this property must be
    ''' set before the form loads.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            Det.SetMyParent = value

            ext = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the form name and caller to the exception text and forwards it to the parent's
    ''' error writer; a failure here, including a missing parent, is silently caught.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim tmp As String
            tmp = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString()
            MyParent.WriteErrorM(tmp, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' IsActivated limits this to the first showing. It focuses the grid, selects the third cell of
    ''' the first row and writes a log line through the parent's writer.
    ''' </summary>
    Private Sub frmStatistik_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If Not IsActivated Then

                IsActivated = True
                Grid1.Select()
                If (Grid1.Rows.Count >= 1) Then
                    If (Grid1.Rows(0).Cells.Count >= 2) Then
                        Grid1.Rows(0).Cells(2).Selected = True
                    End If
                End If
                MyParent._Writer.Save_Message = "   --- method development shown"
            End If
        Catch ex As Exception
            WriteError("Sub frmStatistik_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new five-column table bound to Grid1: point number, two text columns, a Boolean
    ''' column and an integer column "N". FillTable and FillValues address these columns by index 0
    ''' to 4, so their order must stay.
    ''' </summary>
    Friend Sub Set_Text()
        Try

            dt = New DataTable

            dt.Locale = CI

            dt.Columns.Clear()
            dt.Columns.Add(MyParent._lang.GetLangVal("frmStatistik", "Spalte1"), Type.GetType("System.Int32"))
            dt.Columns.Add(MyParent._lang.GetLangVal("frmStatistik", "Spalte2"), Type.GetType("System.String"))
            dt.Columns.Add(MyParent._lang.GetLangVal("frmStatistik", "Spalte3"), Type.GetType("System.String"))
            dt.Columns.Add(MyParent._lang.GetLangVal("frmStatistik", "Spalte4"), Type.GetType("System.Boolean"))

            dt.Columns.Add("N", Type.GetType("System.Int32"))

            ' Columns 1 to 3 accept DBNull so rows can be added with only the number, flag and N
            ' set.
            dt.Columns.Item(1).AllowDBNull = True
            dt.Columns.Item(2).AllowDBNull = True
            dt.Columns.Item(3).AllowDBNull = True

            Grid1.DataSource = dt


            Grid1.AllowUserToAddRows = False
            Grid1.EditMode = DataGridViewEditMode.EditOnEnter
            Grid1.MultiSelect = False
            Grid1.AllowUserToOrderColumns = False
            Grid1.AllowUserToResizeColumns = False
            Grid1.AllowUserToResizeRows = False
            Grid1.AllowUserToDeleteRows = False
            Grid1.ReadOnly = False
            ' Column 1 is given the N3 display format, three decimals.
            Grid1.Columns(1).DefaultCellStyle.Format = "N3"

            Grid1.ScrollBars = ScrollBars.Vertical

            SetGridWidth()

            Grid1.Enabled = True
            Grid1.CausesValidation = False

            Dim l As Integer

            ' Sorting is switched off on every column so that row positions stay fixed; CellEnter
            ' finds the first, second, fourth and last points by row index.
            For l = 0 To Grid1.Columns.Count - 1
                Grid1.Columns(l).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            dt.Columns(0).Caption = MyParent._lang.GetLangVal("frmStatistik", "Spalte1")
            dt.Columns(1).Caption = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
            dt.Columns(2).Caption = MyParent._lang.GetLangVal("frmStatistik", "Spalte3")
            dt.Columns(3).Caption = MyParent._lang.GetLangVal("frmStatistik", "Spalte4")

            Label1.Text = MyParent._lang.GetLangVal("frmStatistik", "Label1")

            GroupBox1.Text = MyParent._lang.GetLangVal("General", "Werte")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmStatistik", "Box2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmStatistik", "Box3")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmStatistik", "Box4")

            optWater.Text = MyParent._lang.GetLangVal("frmStatistik", "Blind0")
            optBlind.Text = MyParent._lang.GetLangVal("frmStatistik", "Blind1")

            chkSchnittpunkt.Text = MyParent._lang.GetLangVal("frmStatistik", "chkSchnittpunkt")

            lblNewCuvette.Text = MyParent._lang.GetLangVal("frmStatistik", "lblNewCuvette")

            lblPos.Text = String.Empty

            lblBemerkung.Text = MyParent._lang.GetLangVal("Photometer", "Bemerkung") & " :"
            lblDecimals.Text = MyParent._lang.GetLangVal("General", "Decimals") & " :"
            chkGitter.Text = MyParent._lang.GetLangVal("frmStatistik", "Gitterlinien")
            lblMethodenName.Text = MyParent._lang.GetLangVal("Photometer", "Name") & " :"
            txtMethodenName.Text = String.Empty
            Me.Text = MyParent._lang.GetLangVal("frmStatistik", "Me.Text")

            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("frmStatistik", "Beenden"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("frmStatistik", "Abbrechen"))

            ToolTip1.SetToolTip(cmdDrucken, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdMessen, MyParent._lang.GetLangVal("frmStatistik", "Messen"))
            ToolTip1.SetToolTip(cmdLöschen, MyParent._lang.GetLangVal("frmStatistik", "Loeschen"))
            ToolTip1.SetToolTip(optWater, MyParent._lang.GetLangVal("frmStatistik", "GWasser"))
            ToolTip1.SetToolTip(optBlind, MyParent._lang.GetLangVal("frmStatistik", "GBlind"))
            ToolTip1.SetToolTip(cmdSpeichern, MyParent._lang.GetLangVal("frmStatistik", "MSpeichern"))
            ToolTip1.SetToolTip(cmdLoadFromFile, MyParent._lang.GetLangVal("frmStatistik", "LoadFromFile"))
            ToolTip1.SetToolTip(lstAlpha, MyParent._lang.GetLangVal("frmStatistik", "AlphaText"))
            ToolTip1.SetToolTip(chkNull, MyParent._lang.GetLangVal("frmStatistik", "chkNull"))

            ' The four regression entries are rebuilt each call and the first one is selected.
            If lstReg.Items.Count > 0 Then lstReg.Items.Clear()

            lstReg.Items.Add(MyParent._lang.GetLangVal("frmStatistik", "Linear"))
            lstReg.Items.Add(MyParent._lang.GetLangVal("frmStatistik", "Quadratisch"))
            lstReg.Items.Add(MyParent._lang.GetLangVal("frmStatistik", "Kubisch"))
            lstReg.Items.Add(MyParent._lang.GetLangVal("frmStatistik", "4.Grades"))

            lstReg.SelectedIndex = 0

            chkSimulation.Text = MyParent._lang.GetLangVal("frmStatistik", "Simulation")


        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
    ''' <summary>
    ''' LoadIsReady is set before Set_Text and the point-count selection, so the guarded table
    ''' methods run during this sequence and not earlier.
    ''' </summary>
    Private Sub frmStatistik_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 960
            Me.Height = 600
            ' Outside Vista the window is made 12 pixels taller.
            If Not MyParent.Runs_On_Vista Then Me.Height = Me.Height + 12

            MyParent.New_Method_Is_Saved = False
            MyParent.New_Method_Is_In_Database = False

            MyParent.mnCopyGraphic.Enabled = True
            MyParent.mnSaveGraphic.Enabled = True

            MyParent._Software.Abbrechen = False

            Dim i As Integer

            ' The point-count list holds 5 to 50, so a selected index plus 5 gives the number of
            ' points; FillTable and FillValues depend on this offset.
            For i = 5 To 50
                lstAnzahl.Items.Add(i.ToString(CI).Trim)
            Next
            lstAnzahl.Enabled = True

            lstKüvette.Items.Add("10")
            lstKüvette.Items.Add("14")
            lstKüvette.Items.Add("20")
            lstKüvette.Items.Add("40")
            lstKüvette.Items.Add("50")

            lstKüvette.Enabled = True
            lstKüvette.SelectedIndex = 0

            lstWellenlänge.Items.Add("345")
            lstWellenlänge.Items.Add("365")
            lstWellenlänge.Items.Add("412")
            lstWellenlänge.Items.Add("436")
            lstWellenlänge.Items.Add("470")
            lstWellenlänge.Items.Add("520")
            lstWellenlänge.Items.Add("540")
            lstWellenlänge.Items.Add("550")
            lstWellenlänge.Items.Add("585")
            lstWellenlänge.Items.Add("620")
            lstWellenlänge.Items.Add("690")
            lstWellenlänge.Items.Add("800")
            lstWellenlänge.Items.Add("860")

            lstWellenlänge.Enabled = True
            lstWellenlänge.Text = String.Empty

            lstAlpha.Items.Add("0.100")
            lstAlpha.Items.Add("0.050")
            lstAlpha.Items.Add("0.010")
            lstAlpha.Items.Add("0.005")
            lstAlpha.Items.Add("0.001")
            ' The alpha list ends with a "---" entry; index 1 selects 0.050.
            lstAlpha.Items.Add("---")

            lstAlpha.SelectedIndex = 1

            lstDezimalen.Items.Add("0")
            lstDezimalen.Items.Add("1")
            lstDezimalen.Items.Add("2")
            lstDezimalen.Items.Add("3")

            lstDezimalen.SelectedIndex = 1

            cmdSpeichern.Enabled = False
            cmdAbbrechen.Enabled = False

            cmdDrucken.Enabled = False
            cmdMessen.Enabled = False

            txtF0.Enabled = False
            txtFormel.Enabled = False

            optWater.Checked = True
            MethodIsSet = False
            LoadIsReady = True

            ReadUnits()

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            Set_Text()
            SetErsteller()

            SetTableWriteMode()

            ' Index 5 selects "10" points; this happens after Set_Text so the table already
            ' exists.
            lstAnzahl.SelectedIndex = 5

            ' Equal minimum and maximum sizes keep the user from resizing the form.
            MinimumSize = Size
            MaximumSize = Size

            ' When a unit is chosen, it replaces the header of the third grid column.
            If lstEinheit.Text.Trim.Length > 0 Then
                Grid1.Columns(2).HeaderText = lstEinheit.Text
            End If

            Grid1.Columns(3).ReadOnly = True

            lstEinheit.Visible = True

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each table row into the arrays: column 1 into Y(I)(1), column 2 into Y(I)(0) and the
    ''' Boolean column into UseY(I). Y and UseY must already be sized by FillTable for the same
    ''' point count.
    ''' </summary>
    Private Sub FillValues()
        If Not LoadIsReady Then Exit Sub
        Dim I As Integer
        Dim W As String
        Try


            If dt Is Nothing Then Exit Sub

            If dt.Rows.Count < 1 Then Exit Sub

            ' Selected index plus 4 is the last row index: with index 5 there are 10 points, rows
            ' 0 to 9.
            Dim tlines As Integer = lstAnzahl.SelectedIndex + 4

            W = String.Empty

            For I = 0 To tlines
                If IsNothing(dt.Rows(I).Item(1)) Then
                    Y(I)(1) = CDbl(0)
                Else
                    W = (dt.Rows(I).Item(1)).ToString
                    ' Val reads only a period as the decimal point, so "1,25" is first changed to
                    ' "1.25" and gives 1.25; text it cannot read gives 0.
                    W = W.Replace(",", ".")
                    Y(I)(1) = Val(W)
                End If

                If IsNothing(dt.Rows(I).Item(2)) Then
                    Y(I)(0) = CDbl(0)
                Else
                    W = (dt.Rows(I).Item(2)).ToString
                    W = W.Replace(",", ".")
                    Y(I)(0) = Val(W)
                End If

                If IsNothing(dt.Rows(I).Item(3)) Then
                    UseY(I) = True
                Else
                    ' A missing use flag counts as True, so that point is included.
                    UseY(I) = CBool(dt.Rows(I).Item(3))
                End If
            Next

        Catch ex As Exception
            WriteError("Sub FillValues", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the table for the currently chosen point count and reallocates the arrays to match;
    ''' any earlier values in the table and arrays are lost.
    ''' </summary>
    Friend Sub FillTable()
        If Not LoadIsReady Then Exit Sub
        Try
            ' All columns are made writable so the table can be cleared and new rows filled.
            dt.Columns(0).ReadOnly = False
            dt.Columns(1).ReadOnly = False
            dt.Columns(2).ReadOnly = False
            dt.Columns(3).ReadOnly = False
            dt.Columns(4).ReadOnly = False

            dt.Clear()
            dt.Columns(1).AllowDBNull = True
            dt.Columns(2).AllowDBNull = True
            dt.Columns(3).AllowDBNull = True

            Dim i As Integer = 0

            ' For example, index 5 gives 10 points, rows numbered 1 to 10, each marked as used
            ' with N set to 1.
            Messpunkte = lstAnzahl.SelectedIndex + 5


            For i = 0 To Messpunkte - 1
                dr = dt.NewRow

                dr(0) = i + 1
                dr(3) = True
                dr(4) = 1

                dt.Rows.Add(dr)
            Next
            Grid1.Refresh()

            Y = Nothing
            UseY = Nothing
            Outlier = Nothing

            ' Y becomes a jagged array with one two-element row per point, index 0 and 1, as
            ' FillValues expects.
            Y = New Double(Messpunkte - 1)() {}

            Dim Q As Integer
            For Q = 0 To Messpunkte - 1
                ReDim Y(Q)(1)
            Next

            Y.Initialize()

            ' UseY and Outlier get one element per point, in step with Y.
            ReDim UseY(Messpunkte - 1)
            ReDim Outlier(Messpunkte - 1)

        Catch ex As Exception
            WriteError("Sub FillTable", ex)
        End Try
    End Sub


#Region "Eingabe"

    ''' <summary>
    ''' Each time a cell editor opens, CellKeyPress is attached to its text box so characters typed
    ''' while editing are filtered.
    ''' </summary>
    Private Sub Grid1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Grid1.EditingControlShowing
        Try
            Dim tb As System.Windows.Forms.TextBox = CType(Grid1.EditingControl, System.Windows.Forms.TextBox)
            AddHandler tb.KeyPress, AddressOf Me.CellKeyPress

        Catch ex As Exception
            WriteError("Sub Grid1_EditingControlShowing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Filters characters typed into a cell editor by character code. Backspace passes unchanged.
    ''' Minus, slash, codes below the comma and codes above the digits are blanked. A comma or
    ''' period becomes the culture decimal separator, so only digits and one kind of separator reach
    ''' the cell.
    ''' </summary>
    Private Sub CellKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            Dim z As Integer = Microsoft.VisualBasic.Asc(e.KeyChar)

            If z = 8 Then Exit Sub

            If (z = 45) Or (z = 47) Or (z > 57) Or (z < 44) Then
                e.KeyChar = String.Empty
            End If
            If (z = 44) Or (z = 46) Then e.KeyChar = Dezimalzeichen

        Catch ex As Exception
            WriteError("Sub CellKeyPress", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Filters keys typed on the grid itself. Codes above the digits, codes 17 to 45 and slash are
    ''' replaced with Chr(0), and a comma becomes a period, so control codes up to 16, the period
    ''' and the digits are left.
    ''' </summary>
    Private Sub Grid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Grid1.KeyPress

        If Not LoadIsReady Then Exit Sub

        Try


            If Asc(e.KeyChar) > 57 Then
                e.KeyChar = Chr(0)
            End If

            If e.KeyChar = Chr(44) Then
                e.KeyChar = Chr(46)
            End If


            If (Asc(e.KeyChar) > 16) And (Asc(e.KeyChar) < 46) Then
                e.KeyChar = Chr(0)
            End If

            If Asc(e.KeyChar) = 47 Then
                e.KeyChar = Chr(0)
            End If

            ' If the selected cell's value reads as infinity or NaN, a warning sound plays; the
            ' key is then marked handled either way.
            Dim q As Double = Val(Grid1.SelectedCells(0).Value)

            If Double.IsInfinity(q) Or Double.IsNaN(q) Then
                System.Media.SystemSounds.Hand.Play()
            End If
            e.Handled = True

        Catch ex As Exception
            WriteError("Sub Grid1_KeyPress", ex)
            ' On an error the key is left unhandled and a warning sound plays.
            e.Handled = False
            System.Media.SystemSounds.Hand.Play()
        End Try
    End Sub

    ''' <summary>
    ''' Fills or resets the series as the user moves down the value column. Entering the second row
    ''' stores the first row's value, and entering the third row stores the second value and, unless
    ''' the table is fixed, calls FillRow with the first value and the step. For example, 2 and 4
    ''' give start 2 and step 2.
    ''' </summary>
    Private Sub Grid1_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellEnter
        If Not LoadIsReady Then Exit Sub

        Try

            If e.ColumnIndex < 2 Then Exit Sub

            Dim s As Double = 0

            ' This case checks only the row, so entering any column from index 2 on in the second
            ' row stores the first value.
            If e.RowIndex = 1 And Not TableIsFilled Then
                If (Grid1.Rows(0).Cells(2).Value.ToString = String.Empty) Then Exit Sub

                s = Grid1.Rows(0).Cells(2).Value
                FirstValue = s
            End If

            If e.ColumnIndex = 2 And e.RowIndex = 2 And Not TableIsFilled Then
                If (Grid1.Rows(1).Cells(2).Value.ToString = String.Empty) Then Exit Sub

                s = Grid1.Rows(1).Cells(2).Value
                SecondValue = s
                If FirstValue <> -99999 And SecondValue <> -99999 Then
                    Dim Delta01 As Double = SecondValue - FirstValue

                    If Not TableIsFixed Then
                        FillRow(FirstValue, Delta01)
                    End If


                End If
            End If

            ' Entering the fourth row of a filled but unfixed table clears the stored values back
            ' to the -99999 marker and calls ClearRow.
            If e.ColumnIndex = 2 And e.RowIndex = 3 And TableIsFilled And Not TableIsFixed Then
                TableIsFilled = False
                FirstValue = -99999.0#
                SecondValue = -99999.0#
                ClearRow()
            End If

            ' With 10 points this is row 9. A positive value there marks the table as filled and
            ' fixed, so later entries no longer refill or clear it, and enables measuring unless
            ' simulation is checked.
            If e.ColumnIndex = 2 And e.RowIndex = Messpunkte - 1 Then
                If (Grid1.Rows(Messpunkte - 1).Cells(2).Value.ToString = String.Empty) Then Exit Sub
                If Val(Grid1.Rows(Messpunkte - 1).Cells(2).Value.ToString.Replace(",", ".")) <= 0 Then Exit Sub
                TableIsFilled = True
                TableIsFixed = True
                If Not chkSimulation.Checked Then cmdMessen.Enabled = True
            End If

        Catch ex As Exception
            WriteError("Sub Grid1_CellEnter", ex)
        End Try
    End Sub

#End Region



End Class
