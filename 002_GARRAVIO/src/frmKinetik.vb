''' <summary>
''' Dialog that takes a series of (time, extinction) pairs, turns it into four linearising forms
''' (extinction, natural log, reciprocal and 1/(2E²)) and plots the selected form in Picture1. The
''' user picks which points take part, either with the grid's checkbox column or by dragging a
''' rectangle over the plot, and a linear regression through the checked points gives a rate
''' constant, a half-life, a correlation and a variation coefficient. The owner must set SetMyParent
''' before Load and call Set_Data after Load. Set_Data flows through SetValues, GetMax and
''' PrintScale, which fills the grid and draws the plot. A radio button change or a mouse selection
''' then runs Berechnen, which fits, calls DrawLine and publishes the results. The W arrays, the
''' grid rows and the scale factors set in PrintScale are shared by all of these steps, and grid row
''' Z always stands for point Z. The results can be printed, copied to the clipboard, saved as
''' semicolon text or handed to the parent's office table export.
''' </summary>
Friend Class frmKinetik

    ''' <summary>
    ''' Owning main form. Language strings, user, device and sample data and most helpers come from
    ''' it, so it must be assigned through SetMyParent before Load runs.
    ''' </summary>
    Private MyParent As frmUVIS
    ''' <summary>
    ''' Invariant culture used for number-to-text conversion on screen, in logs and for the grid
    ''' table, so decimals print with a point whatever the system locale is.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Backing bitmap of Picture1. ClearImage replaces it on every redraw, and btgr is the Graphics
    ''' that draws into it.
    ''' </summary>
    Private bmp As Bitmap = Nothing
    Private btgr As Graphics = Nothing

    ''' <summary>
    ''' The pens are created once in New and disposed in CleanUp; PrintScale reuses them on every
    ''' redraw and DrawLine draws the fitted line with the blue pen.
    ''' </summary>
    Private RStift As Pen = Nothing       'Stift für Kasten
    Private BStift As Pen = Nothing       'Stift für Kreuz
    Private SStift As Pen = Nothing       'Stift für Skala

    ''' <summary>
    ''' Data source of DataGrid. Load gives it three columns: time, the displayed transformed value
    ''' and an include flag. Column 2 is the flag that PrintScale, SelectPoints, Berechnen and the
    ''' exports read.
    ''' </summary>
    Private dt As DataTable = Nothing
    ''' <summary>
    ''' Row cursor shared by FillTable, RoundRow and SelectPoints; RoundRow writes into whichever
    ''' row its caller last stored here.
    ''' </summary>
    Private myReihe As DataRow = Nothing
    ''' <summary>
    ''' Holds the text report that CleanUp builds from the grid before it releases resources.
    ''' </summary>
    Private Eingang As String = String.Empty

    ''' <summary>
    ''' Raw series from Set_Data: each inner array holds (0) the time in seconds and (1) the
    ''' extinction. W1 to W6 are parallel to it, index for index.
    ''' </summary>
    Private Werte()() As Double
    Private W1() As Double         'Extinktion
    ''' <summary>
    ''' Math.Log is the natural logarithm, which matches the "ln(...)" axis title that PrintScale
    ''' draws for this mode.
    ''' </summary>
    Private W2() As Double         'log(Ext)
    Private W3() As Double         '1/Ext
    Private W4() As Double         'x-Pos
    ''' <summary>
    ''' Set to 0, like W2, for points whose extinction is zero or negative.
    ''' </summary>
    Private W5() As Double         '1/(2*Ext^2)/1/(2*Ext%^2)
    ''' <summary>
    ''' Initial include flag for each point: True only where the extinction is positive, so points
    ''' without a usable log or reciprocal square start unchecked in the grid.
    ''' </summary>
    Private W6() As Boolean

    ''' <summary>
    ''' Set in Shown. The radio button handlers ignore CheckedChanged until then, so changes made
    ''' during startup do not start a fit.
    ''' </summary>
    Private IsActivated As Boolean = False

    ''' <summary>
    ''' Scale state written by PrintScale and read by Xstr, Ystr and their inverses. Each redraw
    ''' with a new range changes how mouse positions map back to data values.
    ''' </summary>
    Private DifX As Double = 0
    Private DifY As Double = 0
    Private Breite As Double = 0
    Private Höhe As Double = 0
    Private FaktorX As Double = 0
    Private FaktorY As Double = 0
    Private bx As Double = 0
    Private by As Double = 0

    ''' <summary>
    ''' Xmax is the largest raw time; Ymax and Ymin are the rounded axis bounds of the transform
    ''' currently selected.
    ''' </summary>
    Private Xmax, Ymax, Ymin As Double
    Private Ymax1, Ymin1 As Double         'Min/Max für Extinktion
    Private Ymax2, Ymin2 As Double         'Min/Max für log(Ext)
    Private Ymax3, Ymin3 As Double         'Min/Max für 1/Ext
    Private Ymax5, Ymin5 As Double         'Min/Max für 1/(2*Ext^2)

    ''' <summary>
    ''' Slope and intercept of the straight line through (time, row index) from CalculateXPos.
    ''' SelectPoints uses it to turn a time on the x axis into a fractional row number.
    ''' </summary>
    Private IndexF1 As Double = 0
    Private IndexF0 As Double = 0

    ''' <summary>
    ''' Results of the last successful fit in Berechnen: Konstante is the absolute slope and
    ''' Abschnitt the intercept. These values feed the result text box, the printout and the
    ''' clipboard text.
    ''' </summary>
    Private Konstante, Abschnitt, Halbwertszeit, R2, VarKo As Double
    ''' <summary>
    ''' Time and value pairs of the checked rows only, rebuilt by Berechnen on each run and handed
    ''' to the regression.
    ''' </summary>
    Private V()() As Double
    ''' <summary>
    ''' Data values at the bottom and top ends of the plotted y axis, read back by DrawLine;
    ''' Berechnen uses their difference in the half-life formulas.
    ''' </summary>
    Private ANull As Double = 0
    Private AEnde As Double = 0
    ''' <summary>
    ''' Time at pixel column 290, the right end of the fitted line drawn by DrawLine.
    ''' </summary>
    Private TMax As Double = 0
    ''' <summary>
    ''' Coefficients returned by the regression; only element 0 is used, for R2.
    ''' </summary>
    Private Correlation() As Double

    ''' <summary>
    ''' PrintScale also places the axis title at the literal x 15. Changing these constants moves
    ''' only part of the drawing.
    ''' </summary>
    Private Const Margin_X As Integer = 15
    ''' <summary>
    ''' Top and bottom plot margin in pixels. DrawLine relies on it too, reading the axis ends back
    ''' at rows Margin_Y and Height - Margin_Y.
    ''' </summary>
    Private Const Margin_Y As Integer = 15

    ''' <summary>
    ''' Tick spacing in pixels, one tenth of the plot width and height, rounded to whole pixels by
    ''' CInt.
    ''' </summary>
    Private StrichabstandX As Integer = 0
    Private StrichabstandY As Integer = 0
    ''' <summary>
    ''' Offset of Picture1 inside the form, captured in Shown. MouseMove adds it to picture-relative
    ''' mouse points because PointToScreen is called on the form, not on Picture1.
    ''' </summary>
    Private KorX As Integer = 0
    Private KorY As Integer = 0
    ''' <summary>
    ''' Page counter for PrintPage. Only page 1 draws content, and the counter is reset around Print
    ''' and in EndPrint.
    ''' </summary>
    Private Seite As Integer = 0

    ''' <summary>
    ''' Localised column label, read when the parent is set and wrapped into the axis title for each
    ''' mode.
    ''' </summary>
    Private Extinktion As String = String.Empty
    ''' <summary>
    ''' Pixel corners of the drag rectangle inside Picture1, stored by MouseDown and MouseUp.
    ''' </summary>
    Private ptsStart As Point
    Private ptsEnde As Point
    ''' <summary>
    ''' Becomes True at the end of Load. The grid event handlers return early before that, so
    ''' building the grid does not trigger redraws.
    ''' </summary>
    Private LoadIsReady As Boolean = False
    ''' <summary>
    ''' Statistics of the raw extinction values from AnalyseWEKValues; they are computed and printed
    ''' only for staff users.
    ''' </summary>
    Private WEKMax, WEKMin, WEKMed, WEKDelta, WEKSigma As Double
    Private WEKCount, WEKTime As Integer

    Friend Property SetMyParent() As frmUVIS
        Get
            SetMyParent = MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            ' Read here, so the parent must be assigned before any axis title is drawn.
            Extinktion = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
        End Set
    End Property

    ''' <summary>
    ''' Entry point for a new series. It stores the array, derives every transform, fits the index
    ''' line and draws the table and the plot. It needs Load to have run, because FillTable writes
    ''' into the dt columns created there. No fit is made here; the first fit follows a radio button
    ''' change or a mouse selection.
    ''' </summary>
    Friend WriteOnly Property Set_Data() As Double()()
        Set(ByVal Value As Double()())
            Werte = Value
            SetValues()

            ' The raw-value statistics are only needed for the staff section of the printout.
            If MyParent._MN_User.Is_Staff = True Then
                AnalyseWEKValues()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Disposes the form through the Dispose(Boolean) overload and suppresses finalisation. Any
    ''' exception is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid report first and hands it to the parent's SaveOriginal when CountBreak
    ''' returns more than 2 for it. Then it disposes the bitmap, graphics, pens and table and resets
    ''' every field, so no references to the data or the parent remain.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Eingang = GetReport()

            If Not (Eingang = String.Empty) Then
                If (MyParent.CountBreak(Eingang) > 2) Then
                    MyParent.SaveOriginal(Eingang, frmUVIS.devices.MN_UVVIS)
                    Eingang = String.Empty
                End If
            End If

            If Not (bmp Is Nothing) Then
                bmp.Dispose()
                bmp = Nothing
            End If

            If Not (btgr Is Nothing) Then
                btgr.Dispose()
                btgr = Nothing
            End If

            If Not (RStift Is Nothing) Then
                RStift.Dispose()
                RStift = Nothing
            End If

            If Not (BStift Is Nothing) Then
                BStift.Dispose()
                BStift = Nothing
            End If

            If Not (SStift Is Nothing) Then
                SStift.Dispose()
                SStift = Nothing
            End If

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

            myReihe = Nothing
            Werte = Nothing
            V = Nothing
            W1 = Nothing
            W2 = Nothing
            W3 = Nothing
            W4 = Nothing
            W5 = Nothing
            Correlation = Nothing
            Werte = Nothing
            V = Nothing
            W1 = Nothing
            W2 = Nothing
            W3 = Nothing
            W4 = Nothing
            W5 = Nothing
            Correlation = Nothing
            ptsStart = New Point
            ptsEnde = New Point
            DifX = 0
            DifY = 0
            Breite = 0
            Höhe = 0
            FaktorX = 0
            FaktorY = 0
            bx = 0
            by = 0
            Xmax = 0
            Ymax = 0
            Ymin = 0
            Ymax1 = 0
            Ymin1 = 0
            Ymax2 = 0
            Ymin2 = 0
            Ymax3 = 0
            Ymin3 = 0
            Ymax5 = 0
            Ymin5 = 0
            IndexF1 = 0
            IndexF0 = 0
            Konstante = 0
            Abschnitt = 0
            Halbwertszeit = 0
            R2 = 0
            VarKo = 0
            ANull = 0
            AEnde = 0
            TMax = 0
            StrichabstandX = 0
            StrichabstandY = 0
            KorX = 0
            KorY = 0
            Seite = 0
            Eingang = String.Empty
            Extinktion = String.Empty
            Eingang = Nothing
            Extinktion = Nothing
            LoadIsReady = False
            WEKMax = 0
            WEKMin = 0
            WEKMed = 0
            WEKDelta = 0
            WEKSigma = 0
            WEKCount = 0
            WEKTime = 0

            ' The parent is released last because the report and the save above still need it.
            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards an error to the parent's WriteErrorM, prefixed with the form name and the caller,
    ''' and appends the exception text when there is one. Failures here, including an unset parent,
    ''' are swallowed so that logging from a Catch block never throws again.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim Meldung As String

        Try
            Meldung = "Form " + Me.Name

            If (e Is Nothing) Then
                Meldung += ", " & Caller
                MyParent.WriteErrorM(Meldung, Nothing)
            Else
                Meldung = String.Concat(Meldung, ", ", Caller, vbNewLine, e.ToString)
                MyParent.WriteErrorM(Meldung, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmKinetik_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Refresh()
    End Sub

    ''' <summary>
    ''' Only the empty table and the pens are created here. Columns are added in Load because their
    ''' headers come from the parent's language strings, and MyParent is not set yet at construction
    ''' time.
    ''' </summary>
    Friend Sub New()

        MyBase.New()

        Try

            InitializeComponent()
            dt = New DataTable
            dt.Locale = CI

            'Stifte für Linie und Kreis
            RStift = New Pen(Color.Red, 1)
            BStift = New Pen(Color.Blue, 1)
            SStift = New Pen(Color.Black, 1)

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a fixed window size, builds the grid columns and texts, and disables the export buttons
    ''' until a fit exists.
    ''' </summary>
    Private Sub frmKinetik_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer

        Me.Width = 640
        Me.Height = 590

        ' Adds 12 pixels of height when the parent's Runs_On_Vista is False.
        If Not MyParent.Runs_On_Vista Then Me.Height += 12

        Try

            ' Time and value are stored as Single and the flag as Boolean. The value column holds
            ' whichever transform is active, so all four modes share its type.
            dt.Columns.Add(MyParent._lang.GetLangVal("Photometer", "Zeit"), Type.GetType("System.Single"))
            dt.Columns.Add(MyParent._lang.GetLangVal("General", "Wert"), Type.GetType("System.Single"))
            dt.Columns.Add(MyParent._lang.GetLangVal("frmKinetik", "Evaluate"), Type.GetType("System.Boolean"))
            DataGrid.DataSource = dt
            DataGrid.MultiSelect = False
            DataGrid.AllowUserToOrderColumns = False
            DataGrid.AllowUserToResizeColumns = False
            DataGrid.AllowUserToAddRows = False
            DataGrid.AllowUserToDeleteRows = False

            'Breite der Spalten anpassen
            DataGrid.Columns.Item(0).Width = 80
            DataGrid.Columns.Item(1).Width = 80
            DataGrid.Columns.Item(2).Width = 40

            ' Sorting is switched off because row position is the only link to the W arrays:
            ' FillTable, PrintScale, SelectPoints and Berechnen treat grid row Z as point Z.
            For i = 0 To DataGrid.Columns.Count - 1
                DataGrid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next i

            GroupBox1.Text = MyParent._lang.GetLangVal("frmKinetik", "GroupBox1")

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            Set_Text()

            DataGrid.MultiSelect = True

            'Ab hier ist die Callback Funktion bei Checkbox Rot/Kreuz möglich
            Label2.Text = String.Empty
            ' Enables the parent's menu items for copying and saving the graphic while this window
            ' is open.
            MyParent.mnCopyGraphic.Enabled = True
            MyParent.mnSaveGraphic.Enabled = True

            ' These stay disabled until Berechnen finishes a successful fit.
            cmdTXT.Enabled = False
            cmdEXCEL.Enabled = False
            cmdOpenOffice.Enabled = False

            ' Setting the minimum and maximum size to the current size stops the user from
            ' resizing the window.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub frmKinetik_Load", ex)
        End Try

        ' Set outside the Try, so it becomes True even if a step above failed.
        LoadIsReady = True
    End Sub

    Private Sub frmKinetik_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' From here on the radio button handlers react to changes.
        IsActivated = True

        ' Saved once, since the form cannot be resized after Load.
        KorX = Picture1.Location.X
        KorY = Picture1.Location.Y
    End Sub

    ''' <summary>
    ''' The radio button texts are appended to rather than replaced, so their designer text stays as
    ''' a prefix. Grid headers and tooltips are set outright.
    ''' </summary>
    Friend Sub Set_Text()

        Try

            Me.Text = MyParent._lang.GetLangVal("frmKinetik", "Me.Text")
            RadioButton1.Text &= MyParent._lang.GetLangVal("frmKinetik", "RadioButton1")
            RadioButton2.Text &= MyParent._lang.GetLangVal("frmKinetik", "RadioButton2")
            RadioButton3.Text &= MyParent._lang.GetLangVal("frmKinetik", "RadioButton3")
            RadioButton4.Text &= MyParent._lang.GetLangVal("frmKinetik", "RadioButton4")

            DataGrid.Columns(0).HeaderText = MyParent._lang.GetLangVal("Photometer", "Zeit")
            DataGrid.Columns(1).HeaderText = MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
            DataGrid.Columns(2).HeaderText = MyParent._lang.GetLangVal("frmKinetik", "Header2")

            ToolTip1.SetToolTip(cmdDrucken, String.Concat(MyParent._lang.GetLangVal("General", "PrintProtocol"), MyParent._lang.GetLangVal("General", "Preview")))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(RadioButton1, MyParent._lang.GetLangVal("frmKinetik", "ToolTipButton1"))
            ToolTip1.SetToolTip(RadioButton2, MyParent._lang.GetLangVal("frmKinetik", "ToolTipButton2"))
            ToolTip1.SetToolTip(RadioButton3, MyParent._lang.GetLangVal("frmKinetik", "ToolTipButton3"))
            ToolTip1.SetToolTip(RadioButton4, MyParent._lang.GetLangVal("frmKinetik", "ToolTipButton4"))
            ToolTip1.SetToolTip(cmdEXCEL, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the value of point z under the checked radio button into column 1 of myReihe, rounded
    ''' to 3 decimals; for example, W2 = -1.23456 becomes -1.235. If no button is checked, the cell
    ''' is left as it is.
    ''' </summary>
    Private Sub RoundRow(ByVal z As Integer)
        If RadioButton1.Checked = True Then
            myReihe.Item(1) = Math.Round(W1(z), 3)
        End If

        If RadioButton2.Checked = True Then
            myReihe.Item(1) = Math.Round(W2(z), 3)
        End If

        If RadioButton3.Checked = True Then
            myReihe.Item(1) = Math.Round(W3(z), 3)
        End If

        If RadioButton4.Checked = True Then
            myReihe.Item(1) = Math.Round(W5(z), 3)
        End If
    End Sub

    ''' <summary>
    ''' Has two modes. When the grid is empty, it adds one row per point: the time rounded to whole
    ''' seconds, the current value and the initial flag from W6. When rows exist, it rewrites only
    ''' column 1, so the user's include choices survive a switch of transform. AcceptChanges marks
    ''' each rewritten row as unchanged.
    ''' </summary>
    Private Sub FillTable(ByVal TrueSetzen As Boolean)
        Dim Z, i As Integer

        Try
            If DataGrid.Rows.Count < 1 Then    'Tabelle spaltenweise überschreiben wenn leer
                For Z = 0 To Werte.GetUpperBound(0) 'Von allen Konzentrationen
                    myReihe = dt.NewRow()
                    myReihe.Item(0) = Math.Round(Werte(Z)(0), 0)
                    myReihe.Item(2) = W6(Z)
                    RoundRow(Z)
                    dt.Rows.Add(myReihe)
                Next Z
            Else      'Tabelle CHECKED überschreiben wenn gefüllt
                For Z = 0 To Werte.GetUpperBound(0)
                    myReihe = dt.Rows(Z)
                    RoundRow(Z)
                    myReihe.AcceptChanges()
                Next Z
            End If
        Catch ex As Exception
            WriteError("Sub FillTable, TrueSetzen =" & TrueSetzen.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a time to a pixel column using the factors from PrintScale. For example, a width of 300
    ''' plot pixels and Xmax = 600 give FaktorX = 0.5, so t = 120 maps to 120 × 0.5 + 15 = 75.
    ''' </summary>
    Private Function Xstr(ByVal X As Double) As Integer
        Xstr = CInt(X * FaktorX + bx)
    End Function

    ''' <summary>
    ''' Inverse of Xstr, turning a pixel column back into seconds. With Double arithmetic, a FaktorX
    ''' of 0 before the first PrintScale gives an infinite or NaN result instead of an exception.
    ''' </summary>
    Private Function InvXstr(ByVal X As Integer) As Double
        InvXstr = 0

        Try
            InvXstr = (X - bx) / FaktorX
        Catch ex As Exception
            WriteError("Function InvXstr, X =" & X.ToString(CI), ex)
        End Try
    End Function

    ''' <summary>
    ''' Flips the axis because pixel rows grow downward. With by = Margin_Y - Ymin × FaktorY, Ymin
    ''' lands at Height - Margin_Y and Ymax at Margin_Y. For example, Height 330, Ymin 0 and Ymax 3
    ''' give FaktorY = 100, so y = 1.5 maps to 330 - 165 = 165.
    ''' </summary>
    Private Function Ystr(ByVal Y As Double) As Integer
        Ystr = CInt(Picture1.Height - (Y * FaktorY + by))
    End Function

    ''' <summary>
    ''' Inverse of Ystr; DrawLine applies it to the two axis rows to read back the bounds of the
    ''' plotted range.
    ''' </summary>
    Private Function InvYstr(ByVal Y As Integer) As Double
        InvYstr = 0

        Try
            InvYstr = (Picture1.Height - Y - by) / FaktorY
        Catch ex As Exception
            WriteError("Function InvYstr, Y =" & Y.ToString(CI), ex)
        End Try
    End Function

    ''' <summary>
    ''' Fits row index against time so that SelectPoints can turn a time into a row number. For
    ''' example, times 0, 30 and 60 paired with indices 0, 1 and 2 give a slope of 1/30 and an
    ''' intercept of 0, so 45 s maps to 1.5, between rows 1 and 2.
    ''' </summary>
    Private Sub CalculateXPos()
        Try
            Dim tmpWerte()() As Double
            Dim i As Integer

            ReDim tmpWerte(Werte.GetUpperBound(0))

            For i = 0 To Werte.GetUpperBound(0)
                ReDim tmpWerte(i)(1)
                tmpWerte(i)(1) = i
                tmpWerte(i)(0) = Werte(i)(0)
            Next i

            Using reg As New clsRegression

                With reg
                    .SetMyParent = MyParent
                    .Values = tmpWerte
                    .Force_Zero = False
                    .Regression = 1
                End With

                IndexF0 = reg.F0
                IndexF1 = reg.F1
            End Using

        Catch ex As Exception
            WriteError("Sub CalculateXPos", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the four handlers follows the same order: set the header, let GetMax compute the
    ''' range of the new transform, let PrintScale(True) rewrite column 1 and redraw, then let
    ''' Berechnen refit the checked rows. The button being unchecked also fires but fails the
    ''' Checked test.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Try
            If (Not (IsActivated)) Then
                Exit Sub
            End If

            If RadioButton1.Checked = True Then
                DataGrid.Columns(1).HeaderText = "Ext"
                GetMax()
                PrintScale(True)
                Berechnen()
            End If
        Catch ex As Exception
            WriteError("Sub RadioButton1_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Try

            If (Not (IsActivated)) Then Exit Sub

            If RadioButton2.Checked = True Then
                DataGrid.Columns(1).HeaderText = "log(Ext)"
                GetMax()
                PrintScale(True)
                Berechnen()
            End If
        Catch ex As Exception
            WriteError("Sub RadioButton2_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        Try
            If (Not (IsActivated)) Then Exit Sub

            If RadioButton3.Checked = True Then
                DataGrid.Columns(1).HeaderText = "1/Ext"
                GetMax()
                PrintScale(True)
                Berechnen()
            End If
        Catch ex As Exception
            WriteError("Sub RadioButton3_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        Try
            If (Not (IsActivated)) Then Exit Sub

            If RadioButton4.Checked = True Then
                DataGrid.Columns(1).HeaderText = "1/(2Ext^2)"
                GetMax()
                PrintScale(True)
                Berechnen()
            End If
        Catch ex As Exception
            WriteError("Sub RadioButton4_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Derives the transforms for each point. For example, E = 0.5 gives W2 = ln 0.5 ≈ -0.693, W3 =
    ''' 2, W5 = 1/(2 × 0.25) = 2 and the flag True. E = 0 gives W2 = W5 = 0 and the flag False.
    ''' </summary>
    Private Sub SetValues()
        Dim i As Integer

        Try
            ReDim W1(Werte.GetUpperBound(0))
            ReDim W2(Werte.GetUpperBound(0))
            ReDim W3(Werte.GetUpperBound(0))
            ReDim W4(Werte.GetUpperBound(0))
            ReDim W5(Werte.GetUpperBound(0))
            ReDim W6(Werte.GetUpperBound(0))
            W1.Initialize()
            W2.Initialize()
            W3.Initialize()
            W4.Initialize()
            W5.Initialize()
            W6.Initialize()
            i = 0

            For i = 0 To W1.GetUpperBound(0)
                W1(i) = Werte(i)(1)

                If W1(i) <= 0 Then   'Log(0) nicht erlaubt!
                    W2(i) = 0
                    W5(i) = 0
                    W6(i) = False
                Else
                    ' CSng reduces these values to single precision before they are stored, the
                    ' same precision as the Single value column in the grid.
                    W2(i) = CSng(Math.Log(W1(i)))
                    W5(i) = CSng(1 / (2 * (W1(i) ^ 2)))
                    W6(i) = True
                End If

                ' W3 is computed for every point. For a zero extinction, Double division yields
                ' infinity instead of throwing.
                W3(i) = 1 / W1(i)
                W4(i) = Werte(i)(0)
            Next i

            ' The order is required: PrintScale reads Xmax, Ymax and Ymin, so GetMax must run
            ' first. The index line is fitted independently of the plot.
            CalculateXPos()
            GetMax()
            PrintScale(True)
        Catch ex As Exception
            WriteError("Sub SetValues", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the raw times for Xmax and every transform for its minimum and maximum, starting from
    ''' the ±99999 sentinels. It then rounds the range of the selected transform outward to axis
    ''' bounds through GetMax2 and GetMin2.
    ''' </summary>
    Private Sub GetMax()
        Dim i As Integer = 0

        Try
            'Reset
            Xmax = -99999
            Ymax1 = -99999
            Ymin1 = 99999

            Ymax2 = -99999
            Ymin2 = 99999

            Ymax3 = -99999
            Ymin3 = 99999

            Ymax5 = -99999
            Ymin5 = 99999

            For i = 0 To Werte.GetUpperBound(0)
                If (Werte(i)(0) > Xmax) Then
                    Xmax = Werte(i)(0)
                End If
            Next

            For i = 0 To W1.GetUpperBound(0)
                If (W1(i) > Ymax1) Then
                    Ymax1 = W1(i)
                End If

                If (W1(i) < Ymin1) Then
                    Ymin1 = W1(i)
                End If

                If (W2(i) > Ymax2) Then
                    Ymax2 = W2(i)
                End If

                If (W2(i) < Ymin2) Then
                    Ymin2 = W2(i)
                End If

                If (W3(i) > Ymax3) Then
                    Ymax3 = W3(i)
                End If

                If (W3(i) < Ymin3) Then
                    Ymin3 = W3(i)
                End If

                If (W5(i) > Ymax5) Then
                    Ymax5 = W5(i)
                End If

                If (W5(i) < Ymin5) Then
                    Ymin5 = W5(i)
                End If
            Next

            ' Ymax and Ymin are passed ByRef, so only the bounds of the checked mode are
            ' overwritten; the others keep their previous values.
            If (RadioButton1.Checked = True) Then
                GetMax2(Ymax1, Ymax)
                GetMin2(Ymin1, Ymin)
            End If

            If (RadioButton2.Checked = True) Then
                GetMax2(Ymax2, Ymax)
                GetMin2(Ymin2, Ymin)
            End If

            If (RadioButton3.Checked = True) Then
                GetMax2(Ymax3, Ymax)
                GetMin2(Ymin3, Ymin)
            End If

            If (RadioButton4.Checked = True) Then
                GetMax2(Ymax5, Ymax)
                GetMin2(Ymin5, Ymin)
            End If

        Catch ex As Exception
            WriteError("Sub GetMax", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Snaps a maximum to an axis top. The tests run in sequence and each later hit overwrites the
    ''' result, so for small values the last, tightest threshold wins. For example, Max1 = 1.2
    ''' passes &lt; 10, &lt; 3.5, &lt; 3, &lt; 2.5 and &lt; 2, then &lt; 1.5, ending at 1.5. Max1 =
    ''' 0.05 ends at 0.1.
    ''' </summary>
    Private Sub GetMax2(ByRef Max1 As Double, ByRef Max2 As Double)
        Try
            If (Max1 > 100000) Then
                Max2 = Math.Round(Max1 + 5000, 0)
            End If

            If (Max1 > 10000) Then
                Max2 = Math.Round(Max1 + 500, 0)
            End If

            If (Max1 > 1000) Then
                Max2 = Math.Round(Max1 + 50, 0)
            End If

            If (Max1 > 100) Then
                Max2 = Math.Round(Max1 + 5, 0)
            End If

            If (Max1 > 10) Then
                Max2 = Math.Round(Max1 + 0.5, 0)
            End If

            If (Max1 < 10) Then
                Max2 = 10
            End If

            If (Max1 < 3.5) Then
                Max2 = 3.5
            End If

            If (Max1 < 3) Then
                Max2 = 3
            End If

            If (Max1 < 2.5) Then
                Max2 = 2.5
            End If

            If (Max1 < 2) Then
                Max2 = 2
            End If

            If (Max1 < 1.5) Then
                Max2 = 1.5
            End If

            If (Max1 < 1) Then
                Max2 = 1
            End If

            If (Max1 < 0.8) Then
                Max2 = 0.8
            End If

            If (Max1 < 0.6) Then
                Max2 = 0.6
            End If

            If (Max1 < 0.4) Then
                Max2 = 0.4
            End If

            If (Max1 < 0.2) Then
                Max2 = 0.2
            End If

            If (Max1 < 0.1) Then
                Max2 = 0.1
            End If

            If (Max1 < 0.01) Then
                Max2 = 0.01
            End If

            If (Max1 < 0.001) Then
                Max2 = 0.001
            End If
        Catch ex As Exception
            WriteError("Sub GetMax2", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Snaps a minimum to an axis bottom at or below it, with later hits overwriting earlier ones.
    ''' For example, Min1 = 0.3 passes &gt; -1, &gt; -0.5, &gt; -0.1, &gt; 0 and &gt; 0.1 and ends
    ''' at 0.1. Min1 = -2.3 gives Round(-2.8) = -3.
    ''' </summary>
    Private Sub GetMin2(ByRef Min1 As Double, ByRef Min2 As Double)
        Try
            If (Min1 < -1) Then
                Min2 = Math.Round(Min1 - 0.5, 0)
            End If

            If (Min1 > -1) Then
                Min2 = -1
            End If

            If (Min1 > -0.5) Then
                Min2 = -0.5
            End If

            If (Min1 > -0.1) Then
                Min2 = -0.1
            End If

            If (Min1 > 0) Then
                Min2 = 0
            End If

            If (Min1 > 0.1) Then
                Min2 = 0.1
            End If

            If (Min1 > 0.5) Then
                Min2 = 0.5
            End If

            If (Min1 > 1) Then
                Min2 = 1
            End If

            If (Min1 > 2) Then
                Min2 = 2
            End If
        Catch ex As Exception
            WriteError("Sub GetMax2", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value of point z in the plotted transform, falling back to the raw extinction as
    ''' RadioButton1 does.
    ''' </summary>
    Private Function AktivWert(ByVal z As Integer) As Double
        If RadioButton2.Checked = True Then Return W2(z)
        If RadioButton3.Checked = True Then Return W3(z)
        If RadioButton4.Checked = True Then Return W5(z)
        Return W1(z)
    End Function

    ''' <summary>
    ''' Replaces every include flag with the result of the drag rectangle, then refits. The x edges
    ''' become fractional row numbers through the time-to-index line. For example, with times 0, 30,
    ''' 60, 90 and 120, a drag from 40 s to 100 s gives 1.33 to 3.33, so only rows 2 and 3 are
    ''' candidates. A candidate stays checked only if its value lies between the two y readings.
    ''' </summary>
    Private Sub SelectPoints()
        Dim Y1, Y2 As Double

        Try
            Dim SmallY, BigY As Double
            Dim Zaehler As Integer = 0
            Dim xY1, xY2 As Double

            'ptsStart und ptsEnde umrechnen in X
            Y1 = IndexF1 * InvXstr(ptsStart.X) + IndexF0 'Merken erster Balken 
            Y2 = IndexF1 * InvXstr(ptsEnde.X) + IndexF0  'Merken letzter Balken 

            ' Swapping makes the result the same whether the user drags left-to-right or
            ' right-to-left.
            If (Y1 > Y2) Then
                Dim tmpY As Double = Y1
                Y1 = Y2
                Y2 = tmpY
            End If

            For Zaehler = 0 To Werte.GetUpperBound(0) 'Index beschreiben

                Me.myReihe = Me.dt.Rows(Zaehler)

                ' Row numbers are compared with fractional bounds, so a row is inside only when
                ' its index lies fully between them.
                If Zaehler < Y1 Or Zaehler > Y2 Then
                    myReihe.Item(2) = False
                Else
                    xY1 = InvYstr(ptsStart.Y)
                    xY2 = InvYstr(ptsEnde.Y)

                    ' The y readings are ordered the same way, so dragging upward or downward
                    ' selects the same points.
                    If (xY1 > xY2) Then
                        SmallY = xY2
                        BigY = xY1

                        If AktivWert(Zaehler) < SmallY Or AktivWert(Zaehler) > BigY Then
                            myReihe.Item(2) = False
                        Else
                            myReihe.Item(2) = True
                        End If
                    Else
                        SmallY = xY1
                        BigY = xY2

                        If AktivWert(Zaehler) < SmallY Or AktivWert(Zaehler) > BigY Then
                            myReihe.Item(2) = False
                        Else
                            myReihe.Item(2) = True
                        End If
                    End If
                End If
            Next Zaehler

            Berechnen()

        Catch ex As Exception
            WriteError("Sub SelectPoints", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives Picture1 a fresh white bitmap the size of the control and a new Graphics for it.
    ''' </summary>
    Private Sub ClearImage()
        Try
            Dim altBmp As Bitmap = bmp
            If Not (btgr Is Nothing) Then btgr.Dispose()
            bmp = New System.Drawing.Bitmap(Picture1.Width, Picture1.Height)
            btgr = Graphics.FromImage(bmp)

            btgr.Clear(Color.White)

            Picture1.Image = bmp
            ' The old bitmap is disposed only after Picture1 points to the new one, so the control
            ' never shows a disposed image.
            If Not (altBmp Is Nothing) Then altBmp.Dispose()
        Catch ex As Exception
            WriteError("Sub ClearImage", ex)
        End Try
    End Sub

    Private Sub Picture1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        ' Only the left button starts a selection; other buttons leave the stored start point
        ' unchanged.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ptsStart.X = e.X
        ptsStart.Y = e.Y
    End Sub

    ''' <summary>
    ''' While the left button is held, it redraws the dashed selection frame. On every move, it
    ''' updates the coordinate readout in the current mode.
    ''' </summary>
    Private Sub Picture1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim RectangleTopLeft As Point

        Try
            If (e.Button = Windows.Forms.MouseButtons.Left) Then
                Picture1.Refresh()

                ' Moves within 5 pixels of the top or left edge draw no frame.
                If (e.X < 5 Or e.Y < 5) Then
                    Exit Sub
                End If

                If (e.X > (Picture1.Location.X + Picture1.Width - 5) Or e.Y > (Picture1.Location.Y + Picture1.Height - 5)) Then
                    Exit Sub
                End If

                RectangleTopLeft = New Point
                RectangleTopLeft.X = ptsStart.X + KorX
                RectangleTopLeft.Y = ptsStart.Y + KorY

                ' DrawReversibleFrame works in screen coordinates, hence the offset and
                ' PointToScreen. The size is negative when dragging up or left, and the Refresh
                ' above repaints the picture before the frame is drawn again.
                ControlPaint.DrawReversibleFrame(New Rectangle(Me.PointToScreen(RectangleTopLeft), New Size(e.X - ptsStart.X, e.Y - ptsStart.Y)), Color.Transparent, FrameStyle.Dashed)
            End If

            ' The readout converts the pointer back to seconds (1 decimal) and to the current unit
            ' (3 decimals).
            If RadioButton1.Checked = True Then
                Label2.Text = Math.Round(InvXstr(e.X), 1).ToString(CI) & " s / " & (Math.Round(InvYstr(e.Y), 3)).ToString(CI) & " Ext"
            End If

            If RadioButton2.Checked = True Then
                Label2.Text = Math.Round(InvXstr(e.X), 1).ToString(CI) & " s / " & (Math.Round(InvYstr(e.Y), 3)).ToString(CI) & " Log(Ext)"
            End If

            If RadioButton3.Checked = True Then
                Label2.Text = Math.Round(InvXstr(e.X), 1).ToString(CI) & " s / " & (Math.Round(InvYstr(e.Y), 3)).ToString(CI) & " 1/Ext"
            End If

            If RadioButton4.Checked = True Then
                Label2.Text = Math.Round(InvXstr(e.X), 1).ToString(CI) & " s / " & (Math.Round(InvYstr(e.Y), 3)).ToString(CI) & " 1/(2Ext^2)"
            End If

        Catch ex As Exception
            WriteError("Sub Picture1_MouseMove, e.X = " & e.X.ToString(CI) & ", e.Y = " & e.Y.ToString(CI), ex)
        End Try
    End Sub

    Private Sub Picture1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' The end point completes the rectangle that SelectPoints evaluates.
        ptsEnde.X = e.X
        ptsEnde.Y = e.Y
        SelectPoints()
    End Sub

    ''' <summary>
    ''' Redraws the whole plot: fills the table, clears the bitmap, sets the scale, draws the axes,
    ''' ticks and labels, draws one marker per grid row and adds the axis titles. FillTable runs
    ''' first because the marker loop reads its rows and flags.
    ''' </summary>
    Private Sub PrintScale(ByVal TrueSetzen As Boolean)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim Wert As Double
        Dim Zaehler As Integer
        Dim Text As String

        FillTable(TrueSetzen)

        Try
            ClearImage()
            ' The x range is Xmax itself, so the x axis always starts at time 0 rather than at the
            ' first measurement.
            DifX = Xmax
            DifY = Ymax - Ymin
            Breite = (Picture1.Width - (Margin_X * 2))
            Höhe = (Picture1.Height - (Margin_Y * 2))
            FaktorX = CSng(Breite) / DifX
            FaktorY = CSng(Höhe) / DifY
            bx = Margin_X
            ' This offset places Ymin on the bottom axis; Ystr relies on it.
            by = Margin_Y - (Ymin * FaktorY)

            StrichabstandX = CInt(Breite / 10)
            StrichabstandY = CInt(Höhe / 10)

            ' Replaces the Graphics that ClearImage created with a new one on the same bitmap.
            If Not (btgr Is Nothing) Then btgr.Dispose()
            btgr = Graphics.FromImage(Picture1.Image)

            btgr.DrawLine(SStift, Margin_X, CSng((Höhe + Margin_Y)), CSng((Breite + Margin_X)), CSng((Höhe + Margin_Y)))
            btgr.DrawLine(SStift, Margin_X, Margin_Y, Margin_X, CSng((Höhe + Margin_Y)))

            Using aFont As New Font("Arial", 7, FontStyle.Regular)

                For Zaehler = 0 To 10             'Striche Y-Achse
                    Y1 = Margin_Y + (Zaehler * StrichabstandY)
                    ' Each y tick runs 4 pixels left from the axis at x 15 to x 11.
                    btgr.DrawLine(SStift, Margin_X, Y1, 11, Y1)
                Next

                ' Only ticks 1 to 9 are labelled. For example, Ymin 0 and Ymax 3 give the labels
                ' 2.7, 2.4 … 0.3 from top to bottom.
                For Zaehler = 1 To 9              'Beschreibung Y-Achse
                    Wert = Ymax - (Zaehler * DifY / 10)
                    Wert = Math.Round(Wert, 3)
                    Text = Wert.ToString(CI)
                    Y1 = Margin_Y + (Zaehler * StrichabstandY) - 3
                    btgr.DrawString(Text, aFont, Brushes.Black, 19, Y1)
                Next

                For Zaehler = 0 To 10             'Striche X-Achse
                    X1 = Margin_X + (Zaehler * StrichabstandX)
                    btgr.DrawLine(SStift, X1, CSng(Höhe + Margin_Y), X1, CSng(Höhe + Margin_Y + 4))
                Next

                ' The x labels are whole seconds; Xmax = 600 gives 60, 120 … 540.
                For Zaehler = 1 To 9              'Beschreibung X-Achse
                    Wert = CInt(Zaehler * DifX / 10)
                    Text = Wert.ToString(CI)
                    X1 = Margin_X + (Zaehler * StrichabstandX) + 2
                    Y1 = CInt(Margin_Y + Höhe) + 1
                    btgr.DrawString(Text, aFont, Brushes.Black, X1, Y1)
                Next
            End Using

            'Beschreibung
            Dim Z As Integer

            ' Loops over grid rows, not over Werte, and takes row Z as point Z for both the
            ' position and the flag.
            For Z = 0 To DataGrid.Rows.Count - 1   'W1(0)=E(546) Y
                X1 = Xstr(Werte(Z)(0))      'X-Achse
                If RadioButton1.Checked = True Then
                    Y1 = Ystr(W1(Z))        'Y-Achse in Extinktion
                End If

                If RadioButton2.Checked = True Then
                    Y1 = Ystr(W2(Z))        'Y-Achse in log(Ext)
                End If

                If RadioButton3.Checked = True Then
                    Y1 = Ystr(W3(Z))        'Y-Achse in 1/Ext
                End If

                If RadioButton4.Checked = True Then
                    Y1 = Ystr(W5(Z))        'Y-Achse in 1/(2*Ext^2)
                End If

                ' A checked row is drawn as a blue cross and an unchecked row as a red square,
                ' each 6 pixels wide, around the point.
                If CBool(DataGrid.Rows(Z).Cells(2).Value) = True Then
                    btgr.DrawLine(BStift, X1 - 3, Y1 + 3, X1 + 3, Y1 - 3)
                    btgr.DrawLine(BStift, X1 - 3, Y1 - 3, X1 + 3, Y1 + 3)
                Else
                    btgr.DrawLine(RStift, X1 - 3, Y1 + 3, X1 + 3, Y1 + 3)
                    btgr.DrawLine(RStift, X1 - 3, Y1 + 3, X1 - 3, Y1 - 3)
                    btgr.DrawLine(RStift, X1 + 3, Y1 - 3, X1 + 3, Y1 + 3)
                    btgr.DrawLine(RStift, X1 + 3, Y1 - 3, X1 - 3, Y1 - 3)
                End If
            Next Z

            Using Schriftwerk As New Font("Arial", 8, FontStyle.Bold)
                Using Pinsel As New SolidBrush(Color.Black)
                    X1 = 15
                    Y1 = 0

                    If RadioButton1.Checked = True Then
                        btgr.DrawString("[" & Extinktion & "]", Schriftwerk, Pinsel, X1, Y1)
                    End If

                    If RadioButton2.Checked = True Then
                        btgr.DrawString("[ln(" & Extinktion & ")]", Schriftwerk, Pinsel, X1, Y1)
                    End If

                    If RadioButton3.Checked = True Then
                        btgr.DrawString("[1/" & Extinktion & "]", Schriftwerk, Pinsel, X1, Y1)
                    End If

                    If RadioButton4.Checked = True Then
                        btgr.DrawString("[1/(2" & Extinktion & "^2)]", Schriftwerk, Pinsel, X1, Y1)
                    End If

                    ' The time unit is placed 30 pixels from the bottom-right corner of the
                    ' picture.
                    X1 = Picture1.Width - 30
                    Y1 = Picture1.Height - 30

                    btgr.DrawString("[s]", Schriftwerk, Pinsel, X1, Y1)
                End Using
            End Using
        Catch ex As Exception
            WriteError("Sub PrintScale, TrueSetzen = " & TrueSetzen.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the plot without the old line, then draws the line y = F·t + A0 between pixel
    ''' columns 10 and 290. The order matters: PrintScale(False) sets the scale, and only then are
    ''' ANull, AEnde and TMax read, which Berechnen uses right after this call.
    ''' </summary>
    Private Sub DrawLine(ByVal F As Single, ByVal A0 As Single)
        Dim X1 As Single
        Dim X2 As Single
        Dim Y1 As Single
        Dim Y2 As Single

        Try
            GetMax()
            PrintScale(False)
            If Not (btgr Is Nothing) Then btgr.Dispose()
            btgr = Graphics.FromImage(Picture1.Image)
            ' The pixel ends are converted to times, the line is evaluated at those times, and the
            ' times are converted back to pixels.
            X1 = InvXstr(10)
            X2 = InvXstr(290)
            ' Reading the bottom and top axis rows back gives the rounded Ymin and Ymax of the
            ' current plot.
            ANull = CSng(Math.Round(InvYstr(Picture1.Height - Margin_Y), 3))
            AEnde = CSng(Math.Round(InvYstr(Margin_Y), 3))
            Y1 = Ystr(CSng(F * X1 + A0))
            Y2 = Ystr(CSng(F * X2 + A0))
            ' Keeps the time at the right end of the line for the half-life case in Berechnen.
            TMax = X2
            X1 = Xstr(X1)
            X2 = Xstr(X2)
            btgr.DrawLine(BStift, X1, Y1, X2, Y2)
            Picture1.Refresh()
        Catch ex As Exception
            WriteError("Sub DrawLine, F = " & F.ToString(CI) & ", A0 = " & A0.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Holding Ctrl while clicking requests a preview from clsPrintDialog. Cancel or Abort stops
    ''' before anything is printed.
    ''' </summary>
    Private Sub cmdDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        Try
            Dim Dr As DialogResult
            Dim ShowPreview As Boolean = False

            If (Control.ModifierKeys = Keys.Control) Then
                ShowPreview = True
            End If

            Using Dlg As New clsPrintDialog(False, MyParent._lang.GetLangVal("frmKinetik", "PrintLabel1"), ShowPreview)
                Dlg.SetMyParent = MyParent
                Dlg.Print_Document = PrintDocument1
                Dr = Dlg.Print_Result

                If Dr = Windows.Forms.DialogResult.Cancel Or Dr = Windows.Forms.DialogResult.Abort Then Exit Sub
                ' Resetting before and after Print makes each print job start its layout at page
                ' 1.
                Seite = 0
                PrintDocument1.Print()
                Seite = 0
            End Using

        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for a target path, ensures the .txt extension, writes the table through SaveTxt and
    ''' remembers the folder. An empty path only sounds the error beep.
    ''' </summary>
    Private Sub cmdTXT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTXT.Click
        Try
            Dim Titel As String
            Dim Filter As String
            Dim DefaultExt As String
            Dim Result As frmUVIS.OpenPathResult
            Dim Pos As Integer

            Titel = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII")
            Filter = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT")
            DefaultExt = "*.txt"

            Result = MyParent._Writer.GetSavePath(Titel, Filter, DefaultExt, MyParent.Kinetik_Save_Path, String.Empty, 0, False)

            If (Result.Result = Windows.Forms.DialogResult.OK) Then
                If (Result.Path = String.Empty) Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                Else
                    MyParent.Kinetik_Save_Path = MyParent._Writer.Last_Path
                    MyParent.Last_File_Name = MyParent._Writer.Last_File
                    MyParent.Last_File_Path = MyParent._Writer.Last_Path
                End If

                ' The test ignores case: "data" becomes "data.txt", while "DATA.TXT" is kept
                ' unchanged.
                If (LCase(Result.Path.Substring(Result.Path.Length - 4)) <> ".txt") Then
                    Result.Path = Result.Path & ".txt"
                End If

                SaveTxt(Result.Path)
                ' Keeps only the folder part before the last backslash or slash as the next
                ' default save location.
                Pos = Result.Path.LastIndexOfAny(New Char() {"\"c, "/"c})
                MyParent.Kinetik_Save_Path = Result.Path.Substring(0, Pos)
            End If

        Catch ex As Exception
            WriteError("Sub cmdTXT_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both office export buttons build the same table and differ only in the second argument to
    ''' SaveOfficeTable.
    ''' </summary>
    Private Sub cmdEXCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEXCEL.Click
        Try

            Using dt As DataTable = MakeExportTable()
                dt.Locale = CI

                Using ds As New DataSet
                    ds.Locale = CI
                    ' The fixed table name is what the parent's export receives as the name of the
                    ' table.
                    dt.TableName = "KINETIC_ANALYSIS"
                    ds.Tables.Add(dt)
                    MyParent.SaveOfficeTable(ds, True, MyParent.Kinetik_Save_Path, True)
                End Using
            End Using

        Catch ex As Exception
            WriteError("Sub cmdEXCEL_Click", ex)
        End Try
    End Sub

    Private Sub cmdOpenOffice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenOffice.Click
        Try

            Using dt As DataTable = MakeExportTable()
                dt.Locale = CI

                Using ds As New DataSet
                    ds.Locale = CI
                    dt.TableName = "KINETIC_ANALYSIS"
                    ds.Tables.Add(dt)
                    MyParent.SaveOfficeTable(ds, False, MyParent.Kinetik_Save_Path, True)
                End Using
            End Using

        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a text summary of the current fit on the clipboard: the mode, the constant, the
    ''' half-life, R, the variation coefficient, F0, F1, the computer and user, and an optional
    ''' document ID.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Dim Inhalt As New System.Text.StringBuilder(5000)

        Try
            Inhalt.Append(MyParent._lang.GetLangVal("frmKinetik", "PrintLabel1") & ControlChars.NewLine)
            Inhalt.Append(MyParent._lang.GetLangVal("General", "AuswertungNach") & " : ")

            If RadioButton1.Checked = True Then
                Inhalt.Append(" " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel3") & ControlChars.NewLine)
            End If

            If RadioButton2.Checked = True Then
                Inhalt.Append(" " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel4") & ControlChars.NewLine)
            End If

            If RadioButton3.Checked = True Then
                Inhalt.Append(" " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel5") & ControlChars.NewLine)
            End If

            If RadioButton4.Checked = True Then
                Inhalt.Append(" " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel6") & ControlChars.NewLine)
            End If

            Inhalt.Append(MyParent._lang.GetLangVal("frmKinetik", "Factor"))
            Inhalt.Append(" " & Konstante.ToString(CI) & " [1/s]" & ControlChars.NewLine)
            Inhalt.Append(MyParent._lang.GetLangVal("frmKinetik", "T12"))
            Inhalt.Append(" " & Halbwertszeit.ToString(CI) & ControlChars.NewLine)
            Inhalt.Append(MyParent._lang.GetLangVal("PrintSM", "R"))
            Inhalt.Append(" " & R2.ToString(CI) & ControlChars.NewLine)
            Inhalt.Append(MyParent._lang.GetLangVal("PrintSM", "VerfVar"))
            Inhalt.Append(" " & VarKo.ToString(CI) & ControlChars.NewLine)
            Inhalt.Append("F0 = " & CSng(Math.Round(Abschnitt, 5)) & ControlChars.NewLine)
            Inhalt.Append("F1 = " & CSng(Math.Round(Konstante, 5)) & ControlChars.NewLine)

            'Geräte- / Usernummer drucken
            Inhalt.Append(MyParent._MN_User.Computer_Name & " / " & MyParent._MN_User.User_Name & ControlChars.NewLine)

            'Probendaten in Clipboard
            If (MyParent._Printer.UseGUID = True) Then
                Dim tmpGuid As String = String.Empty
                ' A document ID is written only when the parent's printer settings ask for one.
                tmpGuid = MyParent.WriteGUID("KineticToClipboard", "1")
                Inhalt.Append(ControlChars.NewLine & "Document ID : " & tmpGuid)
            End If

            If (Not (Inhalt.ToString = String.Empty)) Then
                System.Windows.Forms.Clipboard.SetText(Inhalt.ToString)
            End If

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        Finally
            ' The builder is cleared in Finally, so this runs whether or not the clipboard call
            ' succeeded.
            Inhalt.Remove(0, Inhalt.Length)
            Inhalt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a plain-text report: a header line, user, computer, device serial number, date, time
    ''' and cuvette, then each grid row as its cell values joined by semicolons. Text collected
    ''' before an error is still returned, because the return follows the Catch.
    ''' </summary>
    Private Function GetReport() As String
        Dim GridLine As String = String.Empty
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim Report As New System.Text.StringBuilder(2000)

        Dim Zelle As DataGridViewCell
        Dim Zeile As DataGridViewRow

        Try

            ' The header line depends on whether the device connection type is UV_VIS.
            If (MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS) Then
                Report.Append("EXAMPLE-LABS QUARIRIA® UV/VIS" & ControlChars.NewLine)
            Else
                Report.Append("EXAMPLE-LABS QUARIRIA® VIS" & ControlChars.NewLine)
            End If

            Report.Append(ControlChars.NewLine & ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & ControlChars.NewLine)
            Report.Append(ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString() & ControlChars.NewLine)
            Report.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & MyParent._tData.CuvetteString & " mm" & ControlChars.NewLine)

            For X = 0 To Me.DataGrid.Rows.Count - 1
                Zeile = Me.DataGrid.Rows(X)
                GridLine = String.Empty

                For Y = 0 To Zeile.Cells.Count - 1
                    Zelle = Zeile.Cells(Y)
                    GridLine &= Zelle.Value.ToString

                    If Y < (Zeile.Cells.Count - 1) Then
                        GridLine &= ";"
                    End If
                Next Y

                Report.Append((GridLine & ControlChars.NewLine))
            Next X
        Catch ex As Exception
            WriteError("Function GetReport", ex)
        End Try

        Return Report.ToString
    End Function

    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Resets the page counter after every job, including previews, so the next run starts at
        ' page 1.
        Seite = 0
    End Sub

    ''' <summary>
    ''' Lays out the single-page protocol: header block, sample data, mode, results, the plot image,
    ''' the regression coefficients and, for staff, the raw-value statistics.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim PrintImage As System.Drawing.Image = Picture1.Image
        ' StartPos holds the start position from PreparePrintA: (0) is X and (1) is Y.
        Dim StartPos() As Double = Nothing
        Dim BildRect As New Rectangle
        Dim strLenge As Single = 0
        Dim Höhe As Single = 0
        Dim X As Single = 0
        Dim Y As Single = 0
        Dim Text As String = String.Empty

        Try
            PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmKinetik", "PrintLabel1")

            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0      'oder 5
            PrintDocument1.DefaultPageSettings.Margins.Right = 725

            PrintDocument1.DefaultPageSettings.Landscape = False
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False
            ' Switches the parent to the protocol language while the page is built;
            ' SetFormLanguage at the end switches back even after an error.
            MyParent.SetProtocolLanguage()

            Using Pinsel As New SolidBrush(Color.Black)
                Using Schriftwerk As New Font("Arial", 10, FontStyle.Regular)

                    Using font1 As New Font("Arial", 12, FontStyle.Regular)
                        ' strLenge is the line height of the 12-point font and Höhe that of the
                        ' 10-point font; every row advance below is a multiple of one of them.
                        strLenge = e.Graphics.MeasureString("TEST", font1).Height
                    End Using

                    Höhe = e.Graphics.MeasureString("TEST", Schriftwerk).Height
                    Seite = Seite + 1
                    ' Content is drawn only on the first page; any later call draws nothing.
                    If (Seite = 1) Then

                        'Drucken Kopfdaten
                        If (MyParent._Printer.UseGUID = True) Then
                            ' The UseGUID setting selects which PreparePrintA overload draws the
                            ' page header.
                            StartPos = MyParent.PreparePrintA(PrintDocument1, e, "Kinetic", String.Empty, Seite, 1, String.Empty, True)
                        Else
                            StartPos = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, 1, String.Empty, True)
                        End If

                        X = CSng(StartPos(0))
                        Y = CSng(StartPos(1))

                        Text = MyParent._lang.GetLangVal("frmKinetik", "PrintLabel1")

                        Using Schriftwerk2 As New Font("Arial", 12, FontStyle.Bold)
                            e.Graphics.DrawString(Text, Schriftwerk2, Pinsel, X, Y)
                        End Using

                        Y += 3 * strLenge

                        Text = MyParent._lang.GetLangVal("General", "Anwender")
                        Text &= " : " & MyParent._MN_User.User_Name
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        ' The header values are laid out in three columns at offsets 0, 250 and
                        ' 500 from the start position.
                        X = CSng(StartPos(0)) + 250
                        Text = MyParent._lang.GetLangVal("General", "Computer")
                        Text &= " : " & MyParent._MN_User.Computer_Name
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0)) + 500
                        Text = MyParent._lang.GetLangVal("General", "PhotometerSN")
                        Text &= " : " & MyParent._Geraet.Seriennummer
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y = Y + (2 * Höhe)
                        X = CSng(StartPos(0))
                        Text = MyParent._lang.GetLangVal("General", "Probe")
                        Text &= " : " & MyParent._tData.SampleComments
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0)) + 250
                        Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL")
                        Text &= " [nm]: " & MyParent._tData.W1.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0)) + 500
                        Text = MyParent._lang.GetLangVal("frmScandaten", "Label2")
                        Text &= " [mm]: " & MyParent._tData.CuvetteString
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0))
                        Y = Y + (2 * Höhe)
                        Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblTime2")
                        Text &= " [min]: " & MyParent._tData.Time.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0)) + 250
                        Text = MyParent._lang.GetLangVal("frmSimpleKinetik", "Interval")
                        Text &= " : " & MyParent._tData.Interval.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        X = CSng(StartPos(0))
                        Y = Y + (2 * Höhe)
                        Text = MyParent._lang.GetLangVal("General", "AuswertungNach")

                        If RadioButton1.Checked = True Then
                            Text &= " " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel3")
                        End If

                        If RadioButton2.Checked = True Then
                            Text &= " " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel4")
                        End If

                        If RadioButton3.Checked = True Then
                            Text &= " " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel5")
                        End If

                        If RadioButton4.Checked = True Then
                            Text &= " " & MyParent._lang.GetLangVal("frmKinetik", "PrintLabel6")
                        End If

                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y = Y + (2 * Höhe)
                        Text = MyParent._lang.GetLangVal("frmKinetik", "Factor")
                        Text &= " " & Konstante.ToString(CI) & " [1/s]"
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y = Y + (2 * Höhe)
                        Text = MyParent._lang.GetLangVal("frmKinetik", "T12")
                        Text &= " " & Halbwertszeit.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y = Y + (2 * Höhe)
                        Text = MyParent._lang.GetLangVal("PrintSM", "R")
                        Text &= " " & R2.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y += 2 * Höhe
                        Text = MyParent._lang.GetLangVal("PrintSM", "VerfVar")
                        Text &= " " & VarKo.ToString(CI)
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y += 2 * Höhe
                        ' The plot bitmap is scaled into a 320 × 320 box at x 150, and Y then
                        ' jumps 340 units past it.
                        BildRect = New Rectangle(150, CInt(Y), 320, 320)
                        MyParent.ScaleImage(e.Graphics, PrintImage, BildRect)
                        Y += 340
                        Text = "F0 = " & CSng(Math.Round(Abschnitt, 5))
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        Y += 2 * Höhe
                        Text = "F1 = " & CSng(Math.Round(Konstante, 5))
                        e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)

                        'WEK
                        If MyParent._MN_User.Is_Staff = True Then
                            X = CSng(StartPos(0))
                            Y += 2 * Höhe
                            Text = "E(max) = " & WEKMax.ToString(CI) & " E"
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)

                            X = CSng(StartPos(0)) + 250
                            Text = "E(min) = " & WEKMin.ToString(CI) & " E"
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                            X = CSng(StartPos(0)) + 500
                            Text = "Delta = " & WEKDelta.ToString(CI) & " E"
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)

                            Y = CSng(Y + 1.5 * Höhe)
                            X = CSng(StartPos(0))
                            Text = "N = " & WEKCount.ToString(CI)
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                            X = CSng(StartPos(0)) + 250
                            Text = "Mittelwert = " & WEKMed.ToString(CI) & " E"
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                            X = CSng(StartPos(0)) + 500
                            Text = "Sigma = " & WEKSigma.ToString(CI)
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)

                            Y = CSng(Y + 1.5 * Höhe)
                            X = CSng(StartPos(0))
                            Text = "Dauer = " & WEKTime.ToString(CI) & "sec."
                            e.Graphics.DrawString(Text, Schriftwerk, Pinsel, X, Y)
                        End If

                        ' Ending the job after one page is what keeps Seite at 1 for the content
                        ' above.
                        e.HasMorePages = False

                    End If
                End Using
            End Using

        Catch ex As Exception
            WriteError("Sub PrintDocument1_PrintPage", ex)
            e.HasMorePages = False
        Finally
            PrintImage = Nothing
            StartPos = Nothing
            StartPos = Nothing
            BildRect = New Rectangle
            strLenge = 0
            Höhe = 0
            X = 0
            Y = 0
            Text = String.Empty
            Text = Nothing
        End Try

        ' Runs after the Try, so the form's own language is always restored after printing a page.
        MyParent.SetFormLanguage()
    End Sub

    ''' <summary>
    ''' Fits a straight line through the checked rows and publishes the results. It needs at least 4
    ''' rows and at least 3 checked ones, and only beeps otherwise. The pairs come from the grid, so
    ''' times are whole seconds and values are rounded to 3 decimals.
    ''' </summary>
    Private Sub Berechnen()
        Dim k, Z As Integer
        Dim Fehler As Boolean = False
        Dim T12 As Double
        Dim Text As String

        Try

            If (DataGrid.Rows.Count < 4) Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            For Z = 0 To DataGrid.Rows.Count - 1

                If CBool(DataGrid.Rows(Z).Cells(2).Value) = True Then
                    k += 1
                End If
            Next Z

            If k < 3 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' While the fit runs, the parent's btnTrennen and mnTrennen are disabled. Fehler
            ' records that they were enabled here, so the end of the method re-enables only what
            ' it disabled.
            If (MyParent.btnTrennen.Enabled = True) Then
                Fehler = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            ' Allocates one two-element pair per checked row before the second loop fills them.
            ReDim V(k - 1)
            For Z = 0 To k - 1
                ReDim V(Z)(1)
            Next Z

            V.Initialize()
            k = 0

            For Z = 0 To DataGrid.Rows.Count - 1
                If CBool(DataGrid.Rows(Z).Cells(2).Value) = True Then
                    V(k)(0) = CDbl(DataGrid.Rows(Z).Cells(0).Value)
                    V(k)(1) = CDbl(DataGrid.Rows(Z).Cells(1).Value)
                    k += 1
                End If
            Next

            Using reg As New clsRegression

                With reg
                    .SetMyParent = MyParent
                    .Values = V
                    .Force_Zero = False
                    .Regression = 1
                End With

                ' A status other than "OK" leaves the previous results unchanged and only shows
                ' the error box.
                If (reg.Status = "OK") Then

                    ' Must come before the half-life formulas, because DrawLine sets the ANull,
                    ' AEnde and TMax they use.
                    DrawLine(CSng(reg.F1), CSng(reg.F0))

                    Konstante = Math.Abs(CSng(Math.Round(reg.F1, 5)))
                    Abschnitt = CSng(Math.Round(reg.F0, 5))

                    ' Half-life per mode, using the span of the axis AEnde - ANull. For example, a
                    ' span of 2 and Konstante 0.01 give |2/0.02| = 100 in mode 1. In log mode, ln
                    ' 2 / 0.01 ≈ 69.315.
                    If (RadioButton1.Checked = True) Then
                        T12 = Math.Abs(((AEnde - ANull) / (2 * Konstante)))
                    End If

                    If (RadioButton2.Checked = True) Then
                        T12 = CSng(Math.Abs(Math.Log(2) / Konstante))
                    End If

                    If (RadioButton3.Checked = True) Then
                        T12 = Math.Abs(1 / (Konstante * (AEnde - ANull)))
                    End If

                    If (RadioButton4.Checked = True) Then
                        T12 = CSng(Math.Abs(3 / (Konstante * 2 * ((AEnde - ANull) ^ 2))))
                    End If

                    ' When the bottom value exceeds the top value, the half-life is counted back
                    ' from TMax instead of forward from 0.
                    If (ANull > AEnde) Then
                        T12 = TMax - T12
                    End If

                    Halbwertszeit = CSng(Math.Abs(Math.Round(T12, 3)))

                    Correlation = reg.Correlation_Coefficient
                    R2 = Math.Abs(CSng(Math.Round(CSng(Correlation(0)), 3)))
                    VarKo = CSng(Math.Abs(Math.Round(reg.Verfahrens_Variations_Koeffizient, 3)))

                    ' Each result is passed to the parent's GetError and then rounded to the
                    ' parent's FehlerStellen digits.
                    MyParent.GetError(Konstante)
                    Konstante = Math.Round(Konstante, MyParent._Messungen.FehlerStellen)
                    MyParent.GetError(Halbwertszeit)
                    Halbwertszeit = Math.Round(Halbwertszeit, MyParent._Messungen.FehlerStellen)
                    MyParent.GetError(R2)
                    R2 = Math.Round(R2, MyParent._Messungen.FehlerStellen)
                    MyParent.GetError(VarKo)
                    VarKo = Math.Round(VarKo, MyParent._Messungen.FehlerStellen)
                    MyParent.GetError(reg.F0)
                    ' The intercept is kept in a local, so the time-to-index line in IndexF0 is
                    ' not overwritten.
                    Dim IndexF02 As Double = Math.Round(reg.F0, MyParent._Messungen.FehlerStellen)

                    Text = MyParent._lang.GetLangVal("frmKinetik", "Factor") & " " & Konstante.ToString(CI) & " [1/s]" & ControlChars.NewLine & ControlChars.NewLine
                    Text &= MyParent._lang.GetLangVal("frmKinetik", "T12") & " " & Halbwertszeit.ToString(CI) & " s" & ControlChars.NewLine & ControlChars.NewLine
                    Text &= MyParent._lang.GetLangVal("PrintSM", "R") & " " & R2.ToString(CI) & ControlChars.NewLine & ControlChars.NewLine
                    Text &= MyParent._lang.GetLangVal("PrintSM", "VerfVar") & " " & VarKo.ToString(CI) & " % " & ControlChars.NewLine & ControlChars.NewLine
                    Text &= "F0 = " & IndexF02.ToString(CI) & ControlChars.NewLine
                    Text &= "F1 = " & Konstante.ToString(CI)

                    txtAusgabe.Text = Text

                    ' A successful fit unlocks the text export; the parent's CheckOfficeButton
                    ' decides on the two office buttons.
                    cmdTXT.Enabled = True
                    MyParent.CheckOfficeButton(cmdEXCEL, True)
                    MyParent.CheckOfficeButton(cmdOpenOffice, False)
                Else
                    Text = MyParent._lang.GetLangVal("frmKinetik", "CalError")
                    MessageBox.Show(Text, MyParent._lang.GetLangVal("General", "Massagebox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            End Using
        Catch ex As Exception
            WriteError("Sub cmdBerechnen_Click", ex)
        End Try

        ' Runs after the Try, so the parent's controls are re-enabled even if the fit threw.
        If (Fehler = True) Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the failing column and row, then replaces the cell content with a neutral value for
    ''' its type (empty text, 0 or False) so the grid can leave the invalid state.
    ''' </summary>
    Private Sub DataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid.DataError
        Dim Meldung As String

        Meldung = MyParent._lang.GetLangVal("General", "DataGridError")

        Try

            Meldung = String.Concat(Meldung, " ", MyParent._lang.GetLangVal("General", "DataGridColumn"), " ", e.ColumnIndex.ToString(CI))
            Meldung = String.Concat(Meldung, " ", MyParent._lang.GetLangVal("General", "DataGridRow"), " ", e.RowIndex.ToString(CI))

            MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(String) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = String.Empty
            End If

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Single) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Double) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Long) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Short) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = 0
            End If

            If DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ValueType Is GetType(Boolean) Then
                DataGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = False
            End If

        Catch ex As Exception
            WriteError("Sub DataGrid_DataError", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an export table with one row per grid row: running index, sample text, wavelength,
    ''' time, value, include mark, cuvette, date, time of day and operator. The date and time of day
    ''' come from the parent's conversion of the time value.
    ''' </summary>
    Private Function MakeExportTable() As DataTable
        Dim i As Integer
        Dim MyZeit As Double

        Try

            Using dataT As New DataTable
                Dim Row As DataRow = Nothing
                Dim myReihe2 As DataRow = Nothing
                dataT.Locale = CI

                dataT.Columns.Add("Index", Type.GetType("System.Int32"))
                dataT.Columns.Add("Sample", Type.GetType("System.String"))
                dataT.Columns.Add("WL [nm]", Type.GetType("System.String"))
                dataT.Columns.Add(String.Concat(dt.Columns(0).ColumnName, " [s]"), Type.GetType("System.Double"))
                dataT.Columns.Add(dt.Columns(1).ColumnName, Type.GetType("System.Double"))
                dataT.Columns.Add(dt.Columns(2).ColumnName, Type.GetType("System.String"))
                dataT.Columns.Add("Cell", Type.GetType("System.String"))
                dataT.Columns.Add("Date", Type.GetType("System.String"))
                dataT.Columns.Add("Time", Type.GetType("System.String"))
                dataT.Columns.Add("Operator", Type.GetType("System.String"))

                For i = 0 To dt.Rows.Count - 1
                    myReihe2 = dt.Rows(i)
                    Row = dataT.NewRow
                    ' The row count is read before the row is added, so the index starts at 0.
                    Row.Item(0) = dataT.Rows.Count
                    Row.Item(1) = MyParent._tData.SampleComments
                    Row.Item(2) = MyParent._tData.W1
                    MyZeit = CDbl(myReihe2.Item(0))
                    Row.Item(3) = MyZeit
                    ' Log values keep 4 decimals; every other mode keeps 3.
                    If (RadioButton2.Checked = True) Then
                        Row.Item(4) = Math.Round(CDbl(myReihe2.Item(1)), 4)
                    Else
                        Row.Item(4) = Math.Round(CDbl(myReihe2.Item(1)), 3)
                    End If

                    ' The Boolean include flag is exported as text: "OK" for checked and "-" for
                    ' unchecked.
                    If (CBool(myReihe2.Item(2)) = True) Then
                        Row.Item(5) = "OK"
                    Else
                        Row.Item(5) = "-"
                    End If

                    Row.Item(6) = MyParent._tData.CuvetteString & " mm"
                    Row.Item(7) = MyParent.Get_Date_String_From_Start_Time(MyZeit)
                    Row.Item(8) = MyParent.Get_Time_String_From_Start_Time(MyZeit)
                    Row.Item(9) = MyParent._MN_User.User_Name

                    dataT.Rows.Add(Row)
                Next i

                Row = Nothing
                myReihe2 = Nothing
                Return dataT
            End Using

        Catch ex As Exception
            WriteError("Function MakeExportTable", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes a header block of "label;value" lines, then the grid's column names and every row
    ''' separated by semicolons. The file is created or overwritten with the windows-1252 encoding.
    ''' The local Werte builder hides the field of the same name inside this method.
    ''' </summary>
    Private Sub SaveTxt(ByVal Path As String)
        Dim Werte As New System.Text.StringBuilder(5000)
        Dim Row As DataRow
        Dim Zeile As Integer
        Try


            Werte.Append(MyParent._lang.GetLangVal("General", "Anwender") & ";" & MyParent._MN_User.User_Name & ControlChars.NewLine)
            Werte.Append(MyParent._lang.GetLangVal("General", "Computer") & ";" & MyParent._MN_User.Computer_Name & ControlChars.NewLine)
            Werte.Append(ControlChars.NewLine)
            Werte.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & ";" & MyParent._Geraet.Seriennummer & ControlChars.NewLine)
            Werte.Append(MyParent._lang.GetLangVal("General", "Datum") & ";" & MyParent.Get_Date_String & ControlChars.NewLine)
            Werte.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & ";" & TimeString() & ControlChars.NewLine)
            Werte.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & ";" & MyParent._tData.CuvetteString & " mm" & ControlChars.NewLine)
            Werte.Append(ControlChars.NewLine & ControlChars.NewLine)

            Werte.Append(dt.Columns(0).ColumnName & ";" & dt.Columns(1).ColumnName & ";" & dt.Columns(2).ColumnName & ControlChars.NewLine)

            For Zeile = 0 To dt.Rows.Count - 1
                Row = dt.Rows(Zeile)
                Werte.Append(Row.Item(0).ToString & ";")
                Werte.Append(Row.Item(1).ToString & ";")
                Werte.Append(Row.Item(2).ToString & ControlChars.NewLine)
            Next Zeile

            MyParent._Writer.SaveText(Werte.ToString, Path, System.IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

        Catch ex As Exception
            WriteError("Sub SaveTxt, Path = " & Path, ex)
        Finally
            Werte.Remove(0, Werte.Length)
            Werte = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A checkbox click marks the cell dirty but would not reach dt until the cell is left.
    ''' Committing at once lets the redraw show the new cross or square right away. Only column 2 is
    ''' handled.
    ''' </summary>
    Private Sub DataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid.CurrentCellDirtyStateChanged

        If (LoadIsReady = False) Then Exit Sub

        Dim CurrentCell As DataGridViewCell = DataGrid.CurrentCell

        Try

            If (CurrentCell.ColumnIndex <> 2) Then Exit Sub

            If (DataGrid.IsCurrentCellDirty = True) Then
                DataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                GetMax()
                PrintScale(True)
            End If

        Catch ex As Exception
            WriteError("Sub DataGrid_CurrentCellDirtyStateChanged", ex)
        Finally
            CurrentCell = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the grid when an include flag changes.
    ''' </summary>
    Private Sub DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid.CellValueChanged
        If (LoadIsReady = False) Then Exit Sub

        'CheckBox

        Try

            If (e.ColumnIndex = 2) Then
                DataGrid.Invalidate()
            End If

        Catch ex As Exception
            WriteError("Sub DataGrid_CellValueChanged, e.RowIndex = " & e.RowIndex.ToString(CI) & ", e.ColumnIndex = " & e.ColumnIndex.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes count, duration, minimum, maximum, mean, range and sample standard deviation of the
    ''' raw extinctions. For example, the values 1, 2 and 3 give mean 2, range 2 and sigma √(2/2) =
    ''' 1.
    ''' </summary>
    Private Sub AnalyseWEKValues()
        Dim Summe As Double
        Dim i As Integer
        Dim j As Integer

        Try

            WEKMax = -9999999
            WEKMin = 9999999
            WEKMed = 0
            WEKDelta = 0
            WEKSigma = 0
            WEKCount = Werte.GetUpperBound(0) + 1
            ' The duration is the last time minus the first, rounded to whole seconds by CInt; it
            ' assumes the series is in time order.
            WEKTime = CInt(Werte(Werte.GetUpperBound(0))(0) - Werte(0)(0))

            'Mittelwert und MinMax
            Summe = 0
            For i = 0 To Werte.GetUpperBound(0)
                Summe += Werte(i)(1)

                If (Werte(i)(1) > WEKMax) Then
                    WEKMax = Werte(i)(1)
                End If

                If (Werte(i)(1) < WEKMin) Then
                    WEKMin = Werte(i)(1)
                End If
            Next i

            WEKMed = Summe / WEKCount
            WEKMed = Math.Round(WEKMed, 3)

            'Sigma
            Summe = 0
            For j = 0 To Werte.GetUpperBound(0)
                Summe += (Werte(j)(1) - WEKMed) ^ 2
            Next j

            ' Divides by n - 1, using the mean already rounded to 3 decimals. With a single point
            ' this becomes 0/0, which gives NaN in Double arithmetic.
            WEKSigma = Math.Sqrt(Summe / (WEKCount - 1))
            WEKSigma = Math.Round(WEKSigma, 3)
            WEKDelta = WEKMax - WEKMin

        Catch ex As Exception
            WriteError("Sub AnalyseWEKValues", ex)
        End Try
    End Sub
End Class
