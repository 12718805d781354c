''' <summary>
''' Plots a measured transmission spectrum over 471 one-nanometre steps, starting at 360 nm,
''' together with illuminant and colour-matching curves, and prints the plot with a protocol header.
''' The caller sets Opener, Spektrum, Kuevette, Light_Source, Observer, Sample_Name and SetMyParent
''' before the form loads. SetGraph drives each redraw: ClearImage first calls GetFunctions, which
''' fills Punkte and Ymax. ClearImage then derives the value-to-pixel mapping (FaktorY, bY), draws
''' the axes and leaves btGR open, and DrawGraph draws one Punkte column per checked series into
''' that open Graphics. IsSystem and IsActivated keep the control event handlers from redrawing
''' while the form is still being set up.
''' </summary>
Friend Class frmFarbspektrum
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owner form used for error logging, language texts, printing helpers and the Vista check in
    ''' Load, so it must be set before the form loads.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Graphics on the PictureBox image, created in ClearImage and kept open so that DrawGraph can
    ''' draw into it afterwards.
    ''' </summary>
    Private btGR As System.Drawing.Graphics = Nothing
    Private bmp As System.Drawing.Bitmap = Nothing
    ''' <summary>
    ''' Left and right pixel margins around the plot area; ClearImage subtracts 70, which is both
    ''' margins, from the PictureBox width.
    ''' </summary>
    Private Const MarginX As Integer = 35
    Private Const MarginY As Integer = 35
    Private Const StrichLänge As Integer = 5
    ''' <summary>
    ''' Size of the plot area in pixels, set by ClearImage from the PictureBox size.
    ''' </summary>
    Private Breite As Integer = 0
    Private Hoehe As Integer = 0
    ''' <summary>
    ''' Linear map from data value to pixel row: pixel = value * FaktorY + bY. With Hoehe 400 and
    ''' Ymax 105, FaktorY is about -3.81 and bY is 435, so 0 lands on the bottom axis and 105 on row
    ''' 35.
    ''' </summary>
    Private FaktorY As Double = 0
    Private bY As Double = 0
    ''' <summary>
    ''' Pixel distance between axis ticks: one tenth of the width on X, and 10 data units on Y.
    ''' </summary>
    Private StrichabstandX As Integer = 0
    Private StrichabstandY As Integer = 0
    ''' <summary>
    ''' GridX adds horizontal grid lines at the Y ticks; GridY adds vertical grid lines at the X
    ''' ticks.
    ''' </summary>
    Private GridX As Boolean = False
    Private GridY As Boolean = False
    ''' <summary>
    ''' Source of the illuminant curves (Get_Light) and the colour-matching functions (Get_XYZ).
    ''' </summary>
    Private Farbfenster As frmFarbe = Nothing
    ''' <summary>
    ''' Transmission as fractions, indexed (point 0..470)(cuvette column); GetFunctions multiplies
    ''' it by 100 for percent.
    ''' </summary>
    Private Trans()() As Double
    ''' <summary>
    ''' Column of Trans in use; list item 5 ("Custom") maps to column 6.
    ''' </summary>
    Private Kuevettenindex As Integer = 0
    Private FirstIndex As Integer = 0
    ''' <summary>
    ''' End point of the last segment drawn by DrawGraph.
    ''' </summary>
    Private X1 As Integer = 0
    Private Y1 As Integer = 0
    ''' <summary>
    ''' Pen colour per Punkte column 0..11; DrawGraph uses the column number as the index.
    ''' </summary>
    Private GraphFarbe(11) As Color

    ''' <summary>
    ''' 471 rows of 12 values. Column 0 holds transmission %, 1 the selected illuminant, 2-4 and 5-7
    ''' the Get_XYZ curves times 100 (third argument False, then True), 8-10 the products, and 11
    ''' the measurement illuminant.
    ''' </summary>
    Private Punkte(470)() As Double

    ''' <summary>
    ''' Page counter for PrintPage; it is reset before and after each print job.
    ''' </summary>
    Private Seite As Integer = 0
    ''' <summary>
    ''' Invariant culture, so axis labels and messages use a dot as the decimal separator.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' True until Load has finished, so that setting properties before the first draw does not
    ''' trigger SetGraph.
    ''' </summary>
    Private IsSystem As Boolean = True
    ''' <summary>
    ''' Set in Shown. Most control handlers ignore events until then.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Upper bound of the value axis; GetFunctions recalculates it on each redraw.
    ''' </summary>
    Private Ymax As Double = 130
    Private Probenname As String = String.Empty
    Private DeltaTabelle As System.Data.DataTable = Nothing

    Friend WriteOnly Property Observer() As Integer
        Set(ByVal Value As Integer)
            ' 0 selects the 2° observer; any other value selects 10°.
            If Value = 0 Then
                Me.rbt2Grad.Checked = True
            Else
                Me.rbt10Grad.Checked = True
            End If
        End Set
    End Property

    Friend WriteOnly Property Light_Source() As Integer
        Set(ByVal Value As Integer)
            ' Must be 0 to 8. The same index is passed to Farbfenster.Get_Light, so the item order in
            ' New has to match Get_Light's numbering.
            Me.lstLicht.SelectedIndex = Value
            ' FirstIndex keeps the illuminant of the measurement. GetFunctions, SetGraph and the
            ' printout use it as an index into lstLicht.
            Me.FirstIndex = Value
        End Set
    End Property

    Friend WriteOnly Property Opener() As frmFarbe
        Set(ByVal Value As frmFarbe)
            Me.Farbfenster = Value
        End Set
    End Property

    Friend WriteOnly Property Kuevette() As Integer
        Set(ByVal Value As Integer)
            Me.Kuevettenindex = Value
            ' Must be 0 to 5 for the six cuvette items. As in lstKuevette_SelectedIndexChanged,
            ' "Custom" (5) reads Trans column 6; the others use the value as the Trans column.
            Me.lstKuevette.SelectedIndex = Me.Kuevettenindex
            If Me.Kuevettenindex = 5 Then Me.Kuevettenindex = 6
        End Set
    End Property

    ''' <summary>
    ''' Stores the array reference itself, so later changes by the caller show up in the next
    ''' redraw. It needs 471 rows and a column for every cuvette index that can be used.
    ''' </summary>
    Friend WriteOnly Property Spektrum() As Double()()
        Set(ByVal Value As Double()())
            Me.Trans = Value
        End Set
    End Property

    Friend WriteOnly Property Sample_Name() As String
        Set(ByVal Value As String)
            Me.Probenname = Value
        End Set
    End Property


    ''' <summary>
    ''' Frees the GDI objects and the table, and resets all fields to empty values. Errors go
    ''' through WriteError, which reads MyParent; MyParent is cleared last.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If Not Me.btGR Is Nothing Then
                Me.btGR.Dispose()
                Me.btGR = Nothing
            End If
            If Not Me.bmp Is Nothing Then
                Me.bmp.Dispose()
                Me.bmp = Nothing
            End If

            If Not Me.DeltaTabelle Is Nothing Then
                Me.DeltaTabelle.Dispose()
                Me.DeltaTabelle = Nothing
            End If

            Me.Farbfenster = Nothing
            Me.Trans = Nothing
            Me.GraphFarbe = Nothing
            Me.Punkte = Nothing
            Me.Trans = Nothing
            Me.GraphFarbe = Nothing
            Me.Punkte = Nothing

            Me.Breite = 0
            Me.Hoehe = 0
            Me.FaktorY = 0
            Me.bY = 0
            Me.StrichabstandX = 0
            Me.StrichabstandY = 0
            Me.GridX = False
            Me.GridY = False
            Me.Kuevettenindex = 0
            Me.FirstIndex = 0
            Me.X1 = 0
            Me.Y1 = 0
            Me.Seite = 0
            Me.IsSystem = False
            Me.IsActivated = False
            Me.Ymax = 0
            Me.Probenname = String.Empty : Me.Probenname = Nothing

            Me.CI = Nothing
            Me.MyParent = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the base form's Dispose(True) and suppresses finalization; any exception raised there
    ''' is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds "Form &lt;name&gt;, &lt;caller&gt;", a CRLF and the exception text, and passes it to
    ''' the owner's logger. A failure while logging, for example when MyParent is Nothing, is
    ''' ignored.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim err As String = "Form " & Me.Name & ", " & Caller & Chr(13) & Chr(10) & e.ToString
            Me.MyParent.WriteErrorM(err, e)
        Catch ex As Exception
        End Try
        Return
    End Sub

    Private Sub frmFarbspektrum_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' IsActivated must be True before CheckBox1 is checked; otherwise the CheckedChanged
        ' handler exits without drawing the illuminant curve. If the box is already checked, no
        ' event fires at all.
        Me.IsActivated = True
        Me.CheckBox1.Checked = True
        Return

    End Sub

    ''' <summary>
    ''' Allocates the 12-column rows of Punkte and fills the list boxes and colour table. The
    ''' lstLicht item order is the index later passed to Get_Light.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Try
            Me.InitializeComponent()

            Dim i As Integer
            For i = 0 To 470
                Me.Punkte(i) = New Double(11) {}
            Next i
            Me.Punkte.Initialize()
            Me.lstLicht.Items.Add("A")
            Me.lstLicht.Items.Add("D65")
            Me.lstLicht.Items.Add("C")
            Me.lstLicht.Items.Add("D50")
            Me.lstLicht.Items.Add("D55")
            Me.lstLicht.Items.Add("D75")
            Me.lstLicht.Items.Add("E")
            Me.lstLicht.Items.Add("Custom")
            Me.lstLicht.Items.Add("FL11")

            Me.lstKuevette.Items.Add("10 mm")
            Me.lstKuevette.Items.Add("14 mm")
            Me.lstKuevette.Items.Add("20 mm")
            Me.lstKuevette.Items.Add("40 mm")
            Me.lstKuevette.Items.Add("50 mm")
            Me.lstKuevette.Items.Add("Custom")

            ' One colour per Punkte column. Index 0 is also the label colour for every curve in
            ' DrawGraph.
            Me.GraphFarbe(0) = Color.Black
            Me.GraphFarbe(1) = Color.Magenta
            Me.GraphFarbe(2) = Color.Red
            Me.GraphFarbe(3) = Color.Green
            Me.GraphFarbe(4) = Color.Blue
            Me.GraphFarbe(5) = Color.Fuchsia
            Me.GraphFarbe(6) = Color.LightGreen
            Me.GraphFarbe(7) = Color.LightBlue
            Me.GraphFarbe(8) = Color.DeepPink
            Me.GraphFarbe(9) = Color.LawnGreen
            Me.GraphFarbe(10) = Color.LightSkyBlue
            Me.GraphFarbe(11) = Color.Magenta

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Must be set before Load, which reads MyParent.Runs_On_Vista and the language object in
    ''' Set_Text.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            Me.MyParent = Value
            Me.GraphFarbe.Initialize()
            Me.Punkte.Initialize()
            Return
        End Set
    End Property

    Private Sub frmFarbspektrum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Width = 825
        Me.Height = 595
        ' Systems that are not Vista get 12 extra pixels of form height.
        If Me.MyParent.Runs_On_Vista = False Then
            Me.Height += 12
        End If
        Me.Set_Text()

        ' Clears IsSystem before the first draw, so that changes made later in the controls
        ' trigger redraws.
        Me.IsSystem = False
        Me.SetGraph()
        Return
    End Sub

    ''' <summary>
    ''' Fills captions, checkbox texts and tooltips from the owner's language table, looked up by
    ''' section and key.
    ''' </summary>
    Private Sub Set_Text()
        Try
            Me.Text = "QUARIRIA® UV/VIS : " & MyParent._lang.GetLangVal("frmFarbe", "FarbSpektrum")
            Me.GroupBox1.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Einstellungen")
            Me.lblObserver.Text = MyParent._lang.GetLangVal("frmFarbe", "Observer")
            Me.lblSource.Text = MyParent._lang.GetLangVal("frmFarbe", "LightSource")
            Me.lblKuevette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2")

            Me.CheckBox1.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " " & MyParent._lang.GetLangVal("frmFarbe", "LightSource")
            Me.CheckBox2.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " x(l)"
            Me.CheckBox3.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " y(l)"
            Me.CheckBox4.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " z(l)"
            Me.CheckBox5.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " dx(l)"
            Me.CheckBox6.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " dy(l)"
            Me.CheckBox7.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " dz(l)"
            Me.CheckBox8.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " T(l)x(l)I(l)"
            Me.CheckBox9.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " T(l)y(l)I(l)"
            Me.CheckBox10.Text = MyParent._lang.GetLangVal("frmFarbspektrum", "Anzeigen") & " T(l)z(l)I(l)"

            ToolTip1.SetToolTip(Me.cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            Me.ToolTip1.SetToolTip(Me.cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            Me.ToolTip1.SetToolTip(Me.cmdYGrid, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon6"))
            Me.ToolTip1.SetToolTip(Me.cmdXGrid, MyParent._lang.GetLangVal("frmScan", "ToolTipIcon7"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
        Return
    End Sub

    Private Sub ClearImage()

        Try
            ' Must run first: it recomputes Ymax, and the scale factors below depend on it.
            Me.GetFunctions()

            Me.Breite = Me.PictureBox1.Width - 70
            Me.Hoehe = Me.PictureBox1.Height - 70

            ' Negative because pixel rows grow downward. bY works out to 35 + Hoehe, the pixel row
            ' of value 0.
            Me.FaktorY = -1 * Me.Hoehe / Me.Ymax
            Me.bY = 35 - Me.Ymax * Me.FaktorY

            ' Ten intervals on the X axis. A width of 550 gives 55-pixel steps.
            Me.StrichabstandX = CInt(Me.Breite / 10)
            ' Pixel height of 10 data units, rounded to whole pixels. With Hoehe 400 and Ymax 105,
            ' CInt(38.1) gives 38.
            Me.StrichabstandY = CInt(10 * Me.Hoehe / Me.Ymax)

            Me.bmp = New Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)

            Me.btGR = Graphics.FromImage(Me.bmp)

            ' The white-cleared bitmap becomes the PictureBox image. The Graphics opened on that
            ' image below stays in btGR after this method returns.
            Me.btGR.Clear(Color.White)
            Me.btGR.Dispose()
            Me.btGR = Nothing
            Me.PictureBox1.Image = Me.bmp

            Using osb As New System.Drawing.SolidBrush(Color.Black)

                Dim label As String = String.Empty
                Dim Nr As Integer = 0
                Me.btGR = Graphics.FromImage(Me.PictureBox1.Image)
                Dim y As Integer, x As Integer
                Dim Wert As Double

                Using f As Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
                    Me.btGR.DrawString(Probenname, f, osb, 50, 15)
                End Using
                Using Stift As New Pen(Color.Black, 1)

                    Me.btGR.DrawLine(Stift, MarginX, Me.Hoehe + MarginY, Me.Breite + MarginX, Me.Hoehe + MarginY)
                    Me.btGR.DrawLine(Stift, MarginX, MarginY, MarginX, Me.Hoehe + MarginY)
                    Dim Maxy As Double = 0
                    Nr = 0
                    Using f2 As Font = New Font("Arial", 9, System.Drawing.FontStyle.Regular)

                        ' Walks upward from the bottom axis one step per 10 units, labelling each
                        ' tick 0, 10, 20 and so on, 14 pixels above the tick.
                        For i As Integer = MarginY + Hoehe To MarginY Step -Me.StrichabstandY
                            Me.btGR.DrawLine(Stift, MarginX, i, MarginX - StrichLänge, i)
                            If Me.GridX Then
                                Using Stift2 As New Pen(Color.Gray, 1)
                                    Me.btGR.DrawLine(Stift2, MarginX, i, MarginX + Breite, i)
                                End Using
                            End If
                            x = 4
                            y = CInt(i - 14.0)
                            label = (Nr * 10).ToString(CI)
                            Me.btGR.DrawString(label, f2, osb, x, y)
                            Nr += 1
                            If Wert > Maxy Then Maxy = Wert
                        Next
                        Me.btGR.DrawString("% T", f2, osb, 10, 10)

                    End Using
                    Nr = 0
                    ' X ticks from the left axis to the right end. When GridY is set, a grey
                    ' vertical line runs up to the top margin.
                    For j As Integer = MarginX To MarginX + Breite Step Me.StrichabstandX
                        Me.btGR.DrawLine(Stift, j, Me.Hoehe + MarginY, j, Me.Hoehe + MarginY + StrichLänge)
                        If Me.GridY Then
                            Using Stift2 As New Pen(Color.Gray, 1)
                                Me.btGR.DrawLine(Stift2, j, Me.Hoehe + MarginY, j, MarginY)
                            End Using
                        End If

                        x = CInt(j - 17.5)
                        y = CInt(45.5 + Me.Hoehe)
                        ' Wavelength at pixel column j is 360 + (j - 35) = 325 + j. The added 0.5
                        ' is then rounded half-to-even, so j = 35 gives 360.5, labelled 360, and j
                        ' = 90 gives 415.5, labelled 416.
                        Wert = CDbl(325 + j) + 0.5
                        Wert = Math.Round(Wert, 0)
                        label = Wert.ToString(Me.CI)
                        Me.btGR.DrawString(label, Me.Font, osb, x, y)
                        Nr += 1
                    Next

                End Using
                ' Fixed position for the axis unit below the X labels.
                Me.btGR.DrawString("nm", Me.Font, osb, 505, 495)

            End Using
        Catch ex As Exception
            WriteError("Sub ClearImage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Full redraw. It rebuilds data and axes, always draws the transmission curve, then draws each
    ''' checked series. Label PosX is a wavelength in nm and PosY a data value; -99 puts the label
    ''' at the curve's right end.
    ''' </summary>
    Private Sub SetGraph()
        Try
            Dim Titel As String = String.Empty
            Me.ClearImage()
            Me.DrawGraph(0, Probenname, 680, 10)
            If Me.CheckBox1.Checked Then
                Me.DrawGraph(1, Me.lstLicht.Text, 750, -99)
                ' Column 11 is filled by GetFunctions only under this same condition, so the
                ' measurement illuminant is drawn only when another illuminant is selected.
                If Me.lstLicht.SelectedIndex <> Me.FirstIndex Then Me.DrawGraph(11, Me.lstLicht.Items(Me.FirstIndex).ToString, 750, -99)
            End If

            If CheckBox2.Checked Then
                Titel = "x(l)"
                ' The curve labels change to the 10° names when that observer is selected; the
                ' data columns stay the same.
                If Me.rbt10Grad.Checked Then Titel = "x10(l)"
                Me.DrawGraph(2, Titel, 634, 90)
            End If

            If CheckBox3.Checked Then
                Titel = "y(l)"
                If Me.rbt10Grad.Checked Then Titel = "y10(l)"
                Me.DrawGraph(3, Titel, 598, 85)
            End If

            If Me.CheckBox4.Checked Then
                Titel = "z(l)"
                If Me.rbt10Grad.Checked Then Titel = "z10(l)"
                Me.DrawGraph(4, Titel, 470, 168)
            End If

            If Me.CheckBox5.Checked Then
                Titel = "dx(l)"
                If Me.rbt10Grad.Checked Then Titel = "dx10(l)"
                Me.DrawGraph(5, Titel, 634, 73)
            End If

            If Me.CheckBox6.Checked Then
                Titel = "dy(l)"
                If Me.rbt10Grad.Checked Then Titel = "dy10(l)"
                Me.DrawGraph(6, Titel, 598, 67)
            End If

            If Me.CheckBox7.Checked Then
                Titel = "dz(l)"
                If Me.rbt10Grad.Checked Then Titel = "dz10(l)"
                Me.DrawGraph(7, Titel, 470, 151)
            End If

            If Me.CheckBox8.Checked Then
                Titel = "T(l)x(l)I(l)"
                Me.DrawGraph(8, Titel, 634, 60)
            End If

            If Me.CheckBox9.Checked Then
                Titel = "T(l)y(l)I(l)"
                Me.DrawGraph(9, Titel, 589, 50)
            End If

            If Me.CheckBox10.Checked Then
                Titel = "T(l)z(l)I(l)"
                Me.DrawGraph(10, Titel, 470, 130)
            End If
        Catch ex As Exception
            WriteError("Sub SetGraph", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws column Farbe as 470 connected segments, one pixel per nanometre, from x = MarginX to
    ''' MarginX + 470. Assigning the mapped Double values to the Integer fields rounds them to the
    ''' nearest pixel.
    ''' </summary>
    Private Sub DrawGraph(ByVal Farbe As Integer, ByVal Name As String, ByVal PosX As Integer, ByVal PosY As Integer)

        Dim xold As Integer = 0
        Dim yold As Integer = 0
        Dim LabelAmEnde As Boolean = False
        Try
            xold = Me.MarginX
            yold = Me.Punkte(0)(Farbe) * Me.FaktorY + Me.bY
            ' Converts the label wavelength to a pixel column: 680 nm gives 35 + 320 = 355.
            PosX += Me.MarginX
            PosX -= 360
            ' A non-negative PosY is a data value mapped to a pixel row. A negative one places the
            ' label at the height of the last point (830 nm), after the loop.
            If Not PosY < 0 Then
                PosY = PosY * Me.FaktorY + Me.bY
            Else
                LabelAmEnde = True
            End If

            Using Stift As New Pen(GraphFarbe(Farbe), 1)

                For i As Integer = 1 To 470
                    Me.X1 = Me.MarginX + i
                    Me.Y1 = Me.Punkte(i)(Farbe) * Me.FaktorY + Me.bY
                    Me.btGR.DrawLine(Stift, xold, yold, Me.X1, Me.Y1)

                    xold = Me.X1
                    yold = Me.Y1
                Next
                If LabelAmEnde Then PosY = yold
                ' The label is always drawn in GraphFarbe(0), whatever colour the curve uses.
                Using osb As New System.Drawing.SolidBrush(Me.GraphFarbe(0))
                    Using f As Font = New System.Drawing.Font("Arial", 9, System.Drawing.FontStyle.Regular)
                        Me.btGR.DrawString(Name, f, osb, PosX, PosY)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Logs the arguments as well. By now PosX and PosY may already hold the converted
            ' pixel values.
            WriteError("Sub DrawGraph, Farbe = " & Farbe.ToString(CI) & ", Name = " & Name & ", PosX = " & PosX.ToString(CI) & ", PosY = " & PosY.ToString(CI), ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills Punkte from Trans and Farbfenster and tracks the largest value of every column for
    ''' Ymax. Each Get_Light and Get_XYZ result must hold at least 471 values.
    ''' </summary>
    Private Sub GetFunctions()
        Try

            Dim FunktionFarbe() As Double = Nothing
            ' Starts far below any real value, so the first compared value always becomes the
            ' maximum.
            Dim GroßerWert As Double = -9999
            Dim Grad2 As Boolean = False
            ' Grad2 is True when the 2° button is checked. It is passed to Get_XYZ and chooses
            ' the columns for the products.
            If Me.rbt2Grad.Checked Then Grad2 = True
            Dim i As Integer = 0

            ' Column 0 is transmission in percent from the selected cuvette column of Trans.
            For i = 0 To 470
                Me.Punkte(i)(0) = 100 * Me.Trans(i)(Me.Kuevettenindex)
                If Me.Punkte(i)(0) > GroßerWert Then GroßerWert = Me.Punkte(i)(0)
            Next i

            ' Illuminant curve for the current list selection, used as is, without scaling.
            FunktionFarbe = Me.Farbfenster.Get_Light(Me.lstLicht.SelectedIndex)
            For i = 0 To 470
                Punkte(i)(1) = FunktionFarbe(i)
                If Me.Punkte(i)(1) > GroßerWert Then
                    GroßerWert = Me.Punkte(i)(1)
                End If
            Next i

            If Me.lstLicht.SelectedIndex <> Me.FirstIndex Then
                FunktionFarbe = Me.Farbfenster.Get_Light(Me.FirstIndex)
                For i = 0 To 470
                    Me.Punkte(i)(11) = FunktionFarbe(i)
                    If Me.Punkte(i)(11) > GroßerWert Then
                        GroßerWert = Me.Punkte(i)(11)
                    End If
                Next i
            End If

            Dim k As Integer = 0
            Dim j As Integer = 0

            ' With the third argument False, the three Get_XYZ curves go to columns 2-4, scaled by
            ' 100.
            For k = 0 To 2
                FunktionFarbe = Me.Farbfenster.Get_XYZ(k, Grad2, False)
                For j = 0 To 470
                    Me.Punkte(j)(2 + k) = 100 * FunktionFarbe(j)
                    If Me.Punkte(j)(2 + k) > GroßerWert Then
                        GroßerWert = Me.Punkte(j)(2 + k)
                    End If
                Next j
            Next k

            ' With the third argument True, the three curves go to columns 5-7.
            For k = 0 To 2
                FunktionFarbe = Me.Farbfenster.Get_XYZ(k, Grad2, True)
                For j = 0 To 470
                    Me.Punkte(j)(5 + k) = 100 * FunktionFarbe(j)
                    If Me.Punkte(j)(5 + k) > GroßerWert Then
                        GroßerWert = Me.Punkte(j)(5 + k)
                    End If
                Next j
            Next k

            ' Product = curve / 100 * transmission fraction * illuminant, using columns 2-4 for 2°
            ' and 5-7 otherwise. For example, 50 / 100 * 0.8 * 100 = 40.
            For m As Integer = 0 To 470

                If Grad2 Then
                    Me.Punkte(m)(8) = Me.Punkte(m)(2) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    Me.Punkte(m)(9) = Me.Punkte(m)(3) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    Me.Punkte(m)(10) = Me.Punkte(m)(4) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    If Me.Punkte(m)(8) > GroßerWert Then GroßerWert = Me.Punkte(m)(8)
                    If Me.Punkte(m)(9) > GroßerWert Then GroßerWert = Me.Punkte(m)(9)
                    If Me.Punkte(m)(10) > GroßerWert Then GroßerWert = Me.Punkte(m)(10)
                Else
                    Me.Punkte(m)(8) = Me.Punkte(m)(5) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    Me.Punkte(m)(9) = Me.Punkte(m)(6) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    Me.Punkte(m)(10) = Me.Punkte(m)(7) / 100 * Me.Trans(m)(Me.Kuevettenindex) * Me.Punkte(m)(1)
                    If Me.Punkte(m)(8) > GroßerWert Then GroßerWert = Me.Punkte(m)(8)
                    If Me.Punkte(m)(9) > GroßerWert Then GroßerWert = Me.Punkte(m)(9)
                    If Me.Punkte(m)(10) > GroßerWert Then GroßerWert = Me.Punkte(m)(10)
                End If
            Next m

            ' Leaves 5 units of headroom above the tallest value, rounded: a maximum of 117.3
            ' gives Ymax 122. If an exception occurs first, Ymax keeps its previous value.
            GroßerWert += 5
            Me.Ymax = CInt(Math.Round(GroßerWert, 0))

        Catch ex As Exception
            WriteError("Sub GetFunctions", ex)
        End Try
        Return
    End Sub

    Private Sub cmdXGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXGrid.Click
        ' Toggles the horizontal grid lines drawn at the Y ticks and redraws.
        If Me.GridX Then
            Me.GridX = False
        Else
            Me.GridX = True
        End If
        Me.SetGraph()
    End Sub

    Private Sub cmdYGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYGrid.Click
        ' Toggles the vertical grid lines drawn at the X ticks and redraws.
        If Me.GridY Then
            Me.GridY = False
        Else
            Me.GridY = True
        End If
        Me.SetGraph()
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            Dim UseControl As Boolean = False
            ' Holding Ctrl while clicking passes a flag to the print dialog.
            If Control.ModifierKeys = Keys.Control Then UseControl = True

            Using dru As New clsPrintDialog(False, MyParent._lang.GetLangVal("frmFarbe", "FarbSpektrum"), UseControl)

                dru.SetMyParent = Me.MyParent
                dru.Print_Document = Me.PrintDocument1
                Dim re As DialogResult = dru.Print_Result

                ' Cancel or Abort ends here. Any other result resets the page counter, so
                ' PrintPage treats the next page as page 1.
                If re = System.Windows.Forms.DialogResult.Cancel Or re = System.Windows.Forms.DialogResult.Abort Then

                    Exit Sub

                Else

                    Me.Seite = 0
                    Me.PrintDocument1.Print()
                End If
            End Using

        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)

        End Try
    End Sub

    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Resets the counter once the job ends, so the next job starts at page 1 again.
        Me.Seite = 0
        Return
    End Sub

    ''' <summary>
    ''' Draws one page: a header, the sample and setting details, the scaled plot and a signature
    ''' line. It switches to the protocol language for the page and switches back afterwards.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim picturearea As New System.Drawing.Rectangle
        Dim x As Single = Nothing
        Dim y As Single = Nothing
        Dim lh As Single = 0
        Dim strContent As String = String.Empty


        Dim Lang As clsSprachverwaltung = MyParent._lang

        Try
            Using Br As New System.Drawing.SolidBrush(Color.Black)

                Me.PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmFarbe", "FarbSpektrum")

                Me.PrintDocument1.DefaultPageSettings.Margins.Top = 0
                Me.PrintDocument1.DefaultPageSettings.Margins.Left = 0
                Me.PrintDocument1.DefaultPageSettings.Margins.Right = 725

                Me.PrintDocument1.DefaultPageSettings.Landscape = False
                Me.PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False
                Me.MyParent.SetProtocolLanguage()

                ' Page content is produced only for page 1. HasMorePages is never set True, so
                ' each job prints a single page.
                Me.Seite += 1

                Dim points() As Double = Nothing

                If Seite = 1 Then
                    ' The UseGUID setting chooses the PreparePrintA overload with two extra
                    ' identifier strings. Either one returns the x and y position where page
                    ' content starts.
                    If Me.MyParent._Printer.UseGUID Then
                        points = MyParent.PreparePrintA(Me.PrintDocument1, e, "ColourMeasurement", "Normfarbtafel", Me.Seite, 1, String.Empty, True)
                    Else
                        points = MyParent.PreparePrintA(Me.PrintDocument1, e, String.Empty, Me.Seite, 1, String.Empty, True)
                    End If


                    x = points(0)
                    y = points(1)
                    Using ft As New Font("Arial", 12, System.Drawing.FontStyle.Bold)

                        lh = e.Graphics.MeasureString("TEST", ft).Height
                        e.Graphics.DrawString(MyParent._lang.GetLangVal("frmFarbe", "FarbSpektrum"), ft, Br, x, y)
                        y += 1.5 * lh
                    End Using

                    Using f As Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular)

                        strContent = Lang.GetLangVal("General", "PhotometerSN")
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        ' The following value columns sit at fixed x positions 240, 460 and 620,
                        ' and the label column at 60.
                        x = 240.0F
                        strContent = MyParent._Geraet.Seriennummer
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 60.0F
                        y += 1.5 * lh
                        strContent = Lang.GetLangVal("Print", "S1Z5")
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 240.0F
                        e.Graphics.DrawString(Me.MyParent._MN_User.Company_Name, f, Br, x, y)

                        x = 60.0F
                        y += 1.5 * lh
                        strContent = Lang.GetLangVal("PR", "Operator")
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 240.0F
                        e.Graphics.DrawString(Me.MyParent._MN_User.User_Name, f, Br, x, y)
                        y += 2 * lh

                        x = 60.0F
                        strContent = Lang.GetLangVal("General", "ProbenBez")
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 240.0F
                        e.Graphics.DrawString(Me.Probenname, f, Br, x, y)
                        y += 2 * lh

                        x = 60.0F
                        strContent = Lang.GetLangVal("frmScandaten", "Label2") & " :"
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 240.0F
                        e.Graphics.DrawString(Me.lstKuevette.Text, f, Br, x, y)

                        x = 360.0F
                        strContent = Lang.GetLangVal("frmFarbe", "LightSource") & " :"
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        x = 460.0F
                        ' Prints the measurement illuminant (FirstIndex), not the one selected for
                        ' display.
                        e.Graphics.DrawString(Me.lstLicht.Items(Me.FirstIndex).ToString, f, Br, x, y)

                        x = 520.0F
                        strContent = Lang.GetLangVal("frmFarbe", "Observer") & " :"
                        'allgemeine Überschrift
                        e.Graphics.DrawString(strContent, f, Br, x, y)

                        x = 620.0F
                        ' Names the observer standard from the radio button state.
                        If Me.rbt10Grad.Checked Then strContent = "1964 10°" Else strContent = "1931 2°"
                        e.Graphics.DrawString(strContent, f, Br, x, y)
                        y += 3 * lh

                    End Using 'Font
                    ' The plot goes into a 550 x 370 area below the details; ScaleImage fits the
                    ' PictureBox image into it.
                    picturearea = New Rectangle(90, CInt(y), 550, 370)

                    Me.MyParent.ScaleImage(e.Graphics, PictureBox1.Image, picturearea)

                    ' Fixed step below the plot area before the signature line.
                    y += 520.0F
                    y += lh

                    x = 496.2F

                    Using f As Font = New Font("Arial", 11, System.Drawing.FontStyle.Bold)

                        e.Graphics.DrawString("________________", f, Br, x, y)
                        y += lh
                        e.Graphics.DrawString(Lang.Getlangval("PR", "Signature"), f, Br, x, y)
                    End Using
                End If 'If Seite = 1 Then
            End Using
            ' The normal path and the Catch path both reach Leave_Sub, so the form language is
            ' restored after every page.
            GoTo Leave_Sub

        Catch ex As Exception
            WriteError("Sub PrintDocument1_PrintPage", ex)
            e.HasMorePages = False

        Finally

            picturearea = Nothing
            Lang = Nothing
            lh = Nothing
            x = Nothing
            y = Nothing
            strContent = String.Empty
            strContent = Nothing
        End Try

Leave_Sub:
        Me.MyParent.SetFormLanguage()
        Return
    End Sub

    Private Sub lstKuevette_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstKuevette.SelectedIndexChanged
        ' Same mapping as the Kuevette property: list item 5 reads Trans column 6.
        If Not Me.IsActivated Then Exit Sub

        Me.Kuevettenindex = Me.lstKuevette.SelectedIndex
        If Me.Kuevettenindex = 5 Then Me.Kuevettenindex = 6
        If Not Me.IsSystem Then Me.SetGraph()
    End Sub

    ''' <summary>
    ''' Shared by the first seven checkboxes; each one only redraws once the form is shown and
    ''' loaded.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.SetGraph()
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged, CheckBox9.CheckedChanged, CheckBox10.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.SetGraph()
    End Sub

    ''' <summary>
    ''' Only rbt2Grad's change event triggers a redraw; SetGraph and GetFunctions read both buttons'
    ''' states.
    ''' </summary>
    Private Sub rbt2Grad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbt2Grad.CheckedChanged
        If Not Me.IsActivated Then Exit Sub
        If Not Me.IsSystem Then Me.SetGraph()
    End Sub

    Private Sub lstLicht_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLicht.SelectedIndexChanged
        ' Not gated by IsActivated. It fires during the Light_Source setter but is blocked there
        ' by IsSystem, and after Load any change redraws.
        If Not Me.IsSystem Then Me.SetGraph()
    End Sub

    ''' <summary>
    ''' Inverts the plot mapping for the clicked pixel. Wavelength = 360 + (x - 35), so x = 135
    ''' gives 460 nm. Value = (y - bY) / FaktorY, so with bY 435 and FaktorY -3.81, y = 245 gives
    ''' about 49.9 %.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        Dim label As String = String.Empty
        Dim y As Double = 0
        Dim x As String = String.Empty
        Try

            x = (360 + e.X - Me.MarginX).ToString(CI)
            label = " nm / "
            y = (CDbl(e.Y) - Me.bY) / Me.FaktorY
            label = x & label & y.ToString(CI) & " %"
            Me.GroupBox2.Text = label
            Me.GroupBox2.Refresh()

        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseClick", ex)
        End Try
        Return
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ' Clears the readout when the mouse leaves the plot.
        Me.GroupBox2.Text = String.Empty
        Return
    End Sub
End Class
