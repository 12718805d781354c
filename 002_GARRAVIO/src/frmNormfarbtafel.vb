''' <summary>
''' Draws a CIE 1931 x, y or CIE 1976 u', v' chromaticity chart and lets the user edit one colour as
''' Lab or as Y, x, y, with the matching point redrawn as the values change. A parent form supplies
''' the locus rows, white point, illuminant, observer, scale tables and measurements through
''' write-only properties, then clears Is_Loading to turn on redrawing. Draw builds the whole chart
''' into bmp and copies it into bmp2 before the measurement points are added; DrawNew later restores
''' that copy and draws only the measurement layer. Text boxes, up/down controls and list or
''' check-box changes all lead into Lab_To_Yxy, Yxy_To_Lab or DrawNew, and the shared IsSystem flag
''' stops code-driven text and selection changes from starting those handlers again. Xstr and Ystr
''' map chromaticities to pixels, and the conversion helpers turn pixels back into XYZ and RGB for
''' the colour fill and the mouse readout.
''' </summary>
Friend Class frmNormfarbtafel

#Region "Variables"
    '   --> Parameter
    Private MyParent As frmUVIS = Nothing
    Private MyParentForm As frmFarbe = Nothing
    ''' <summary>
    ''' Set around programmatic changes to text boxes, the sample list and chkAll; the text,
    ''' key-press, list and chkAll handlers return at once while it is True, so code-driven updates
    ''' do not start another conversion or redraw.
    ''' </summary>
    Private IsSystem As Boolean = False
    ''' <summary>
    ''' Starts True and is changed only through Is_Loading; until it is False, DrawNew, Text_Changed
    ''' and the key-press handlers do nothing, so the owner must clear it after supplying the data.
    ''' </summary>
    Private IsLoad As Boolean = True
    ''' <summary>
    ''' Switched on by the first Yxy_To_Lab call with IsParent True; after that, each edit writes
    ''' its difference from LabNull or YxyNull into the delta labels, and blanks a label when the
    ''' difference is exactly zero.
    ''' </summary>
    Private ShowDelta As Boolean = False

    '   --> für die Grafik    
    Private Font8 As Font = Nothing
    Private Font6 As Font = Nothing
    Private Font12 As Font = Nothing
    Private Font12Bold As Font = Nothing
    Private Font16Bold As Font = Nothing
    Private Font12BoldIT As Font = Nothing
    Private Font9 As Font = Nothing
    ''' <summary>
    ''' Invariant culture, so every number written to labels, text boxes and the chart uses a period
    ''' as decimal separator, matching the comma-to-period replacement done on input.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Selects the marker layer that Draw_Points draws.
    ''' </summary>
    Private Enum Punkte As Integer
        LichtPunkt = 0
        MessPunkt = 1
        ReferenzPunkt = 2
        RGBPunkt = 3
    End Enum
    ''' <summary>
    ''' Full chart image built by Draw; FillColor edits its pixels directly through LockBits.
    ''' </summary>
    Private bmp As System.Drawing.Bitmap = Nothing
    ''' <summary>
    ''' Snapshot of bmp taken in Draw after every layer except the measurement points; DrawNew
    ''' clones it back into PictureBox1, so moving the measured point does not rebuild the filled
    ''' chart.
    ''' </summary>
    Private bmp2 As System.Drawing.Bitmap = Nothing
    ''' <summary>
    ''' Graphics for the image that PictureBox1 currently shows; ClearImage, DrawGrid and DrawNew
    ''' each replace it, so drawing code must use this field and not keep an older Graphics.
    ''' </summary>
    Private btgr As Graphics = Nothing
    Private BStift As Pen = Nothing
    Private GreyStift As Pen = Nothing
    Private SStift As Pen = Nothing
    Private FStift As Pen = Nothing
    Private RStift As Pen = Nothing
    Private GrStift As Pen = Nothing
    Private BlackStift As Pen = Nothing
    ''' <summary>
    ''' Grid spacing in pixels, set by DrawGrid so that each step is 0.1 on the axis.
    ''' </summary>
    Private StrichabstandX As Integer = 0
    Private StrichabstandY As Integer = 0
    ''' <summary>
    ''' Drawable width and height, the picture size minus 10; Xstr, Ystr and the mouse-position
    ''' converters all scale by these, so ClearImage must set them before anything is drawn.
    ''' </summary>
    Private Breite As Integer = 0
    Private Höhe As Integer = 0
    ''' <summary>
    ''' Offset of the axis origin from the left and bottom edges of the picture; Xstr and Ystr add
    ''' it and the mouse-position converters subtract it.
    ''' </summary>
    Private Const Margin_X As Integer = 5
    Private Const Margin_Y As Integer = 5
    ''' <summary>
    ''' Name of the measurement illuminant set by Light_Source; it labels the light zero point and
    ''' is compared with RGBLicht.
    ''' </summary>
    Private MessLicht As String = String.Empty
    ''' <summary>
    ''' Name of the white of the RGB working space, refreshed from GetRGBLightSource in DrawGrid.
    ''' </summary>
    Private RGBLicht As String = String.Empty
    ''' <summary>
    ''' Rows of X, Y, Z given to Spectrum; Norm and NormUCS hold the x, y and u', v' chromaticity of
    ''' the same rows.
    ''' </summary>
    Private SWerte()() As Double = Nothing
    Private Norm()() As Double = Nothing
    Private NormUCS()() As Double = Nothing
    ''' <summary>
    ''' Scale table rows as label, x, y; ScaleValuesUCS holds the same rows with u', v'.
    ''' </summary>
    Private ScaleValues()() As Double = Nothing
    Private ScaleValuesUCS()() As Double = Nothing
    Private Beobachter As String = String.Empty
    ''' <summary>
    ''' x, y, z chromaticity of the white, set by WhitePoint and drawn as the light zero point.
    ''' </summary>
    Private WeißPunkt(2) As Double
    ''' <summary>
    ''' x, y of the reference colour, or -99, -99 when there is none; Draw_Points draws it only when
    ''' both are positive.
    ''' </summary>
    Private RefPunkt(1) As Double
    ''' <summary>
    ''' Luminance that From_xyz_To_XYZ gives every chromaticity turned back into XYZ, so it sets the
    ''' brightness of the fill colours and the Y fed into the chromatic adaptation; Results sets it
    ''' to the smallest measured Y and Max_Y sets it directly.
    ''' </summary>
    Private MaxValY As Double = 100
    ''' <summary>
    ''' Current edited colour; Lab(0) also serves as the lightness for the u', v' fill and mouse
    ''' readout in the 1976 view.
    ''' </summary>
    Private Lab(2) As Double
    ''' <summary>
    ''' Current colour as Y, x, y in that order, with Y first; the two conversion routines keep it
    ''' in step with Lab.
    ''' </summary>
    Private Yxy(2) As Double
    Private XYZ(2) As Double
    ''' <summary>
    ''' Tristimulus values of the white from WhitePoint; they are the reference white in the Lab and
    ''' Luv formulas.
    ''' </summary>
    Private XYZn(2) As Double
    ''' <summary>
    ''' Baselines stored when Yxy_To_Lab runs with IsParent; the delta labels show the current value
    ''' minus these.
    ''' </summary>
    Private LabNull(2) As Double
    Private YxyNull(2) As Double
    ''' <summary>
    ''' Colour type of the calculator saved by Light_Source before it switches to Licht, and written
    ''' back by CleanUp.
    ''' </summary>
    Private AltesLicht As Integer
    ''' <summary>
    ''' Pixel corners of the RGB triangle, computed by Get_RGB_Type_Points.
    ''' </summary>
    Private RGBP1 As Point
    Private RGBP2 As Point
    Private RGBP3 As Point
    Private Probe As String = String.Empty
    ''' <summary>
    ''' True while a property setter or drawing step runs, read through Busy; each of those routines
    ''' resets it at its end even after a caught error.
    ''' </summary>
    Private IsBusy As Boolean = True
    ''' <summary>
    ''' Illuminant index from Light_Source; CorrectPointValues chooses its adaptation by it.
    ''' </summary>
    Private Licht As Integer = 0
    ''' <summary>
    ''' x / y / Y text of the last measurement under the measurement illuminant; Ergebnis2 holds the
    ''' same point after CorrectPoint; DrawGrid prints both.
    ''' </summary>
    Private Ergebnis1 As String = String.Empty
    Private Ergebnis2 As String = String.Empty
    Private ScaleName As String = String.Empty
    ''' <summary>
    ''' -99 until Norm_Color_Table is set. It selects the marking in DrawWavelength.
    ''' </summary>
    Private ScaleIndex As Integer = -99
    ''' <summary>
    ''' Picture size for the current view, reset by ClearImage.
    ''' </summary>
    Private ImgWidth As Integer = 600
    Private ImgHeight As Integer = 580
    ''' <summary>
    ''' X and Z of the white for the chosen illuminant and observer, set by Light_Source; Lab_To_Yxy
    ''' uses them in the linear branch of the inverse Lab formula.
    ''' </summary>
    Private NormXZ(1) As Double
    ''' <summary>
    ''' True when the observer text contains 1964; Light_Source and GetLightSourceValues pick their
    ''' tables by it, so Observer must be set before Light_Source.
    ''' </summary>
    Private Is1964 As Boolean = True
    ''' <summary>
    ''' Page counter for PrintPage, reset before and after each print job.
    ''' </summary>
    Private Seite As Integer = 0
    ''' <summary>
    ''' Measurements from Results; DrawNew overwrites slot 0 with the edited colour.
    ''' </summary>
    Private Messungen() As frmUVIS.ColorMeasurement
#End Region

#Region "Properties"

    ''' <summary>
    ''' Parent that receives errors, open-window flags, language texts and colour settings; almost
    ''' every method dereferences it, so it must be set before the form loads.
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
    ''' Form that owns the colour calculator Farbrechner and the light and scale lists;
    ''' Light_Source, CorrectPoint, Get_RGB_Type_Points and the conversions dereference it.
    ''' </summary>
    Friend WriteOnly Property SetMyParentForm() As frmFarbe
        Set(ByVal value As frmFarbe)
            MyParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' Set to False once all data is supplied so that edits and redraws take effect.
    ''' </summary>
    Friend WriteOnly Property Is_Loading() As Boolean
        Set(ByVal value As Boolean)
            IsLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Adds each measurement name to lstSamples and sets MaxValY to the smallest Y, starting from
    ''' 1000 so any Y below that wins; for example, Y values 35.2 and 12.8 leave 12.8. The last
    ''' measurement then becomes the shown result and the list selection.
    ''' </summary>
    Friend WriteOnly Property Results() As frmUVIS.ColorMeasurement()
        Set(ByVal value As frmUVIS.ColorMeasurement())
            Try
                If Not value Is Nothing Then
                    Messungen = value
                    MaxValY = 1000
                    For I As Integer = 0 To Messungen.GetUpperBound(0)
                        lstSamples.Items.Add(Messungen(I).Name)
                        If Messungen(I).Y < MaxValY Then
                            MaxValY = Messungen(I).Y
                        End If
                    Next

                    ' The last entry supplies both result strings, raw and corrected.
                    Dim LastIndex As Integer = Messungen.GetUpperBound(0)
                    Dim xy(1) As Double
                    xy(0) = Messungen(LastIndex).xx
                    xy(1) = Messungen(LastIndex).yy
                    Ergebnis1 = xy(0).ToString("0.0000", CI) & " / " & xy(1).ToString("0.0000", CI) & " / " & Messungen(LastIndex).Y.ToString("0.0", CI)

                    ' CorrectPoint with False adapts the chromaticity from the measurement
                    ' illuminant to the RGB white, and in the 1976 view converts it to u', v', so
                    ' Light_Source and the diagram choice must already be set.
                    Dim tmpKoord() As Double = CorrectPoint(xy, False)
                    Ergebnis2 = tmpKoord(0).ToString("0.0000", CI) & " / " & tmpKoord(1).ToString("0.0000", CI) & " / " & tmpKoord(2).ToString("0.0", CI)

                    ' Selecting under IsSystem keeps the list handler from clearing chkAll and
                    ' redrawing while data is still being supplied.
                    IsSystem = True
                    lstSamples.SelectedIndex = Messungen.GetUpperBound(0)
                    IsSystem = False
                End If
            Catch ex As Exception
                WriteError("Property Results", ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Takes X, Y, Z of the white; each chromaticity is its component over the sum, so 95.04, 100,
    ''' 108.88 gives x 0.3127 and y 0.3290. The raw values become XYZn for the Lab and Luv formulas.
    ''' </summary>
    Friend WriteOnly Property WhitePoint() As Double()
        Set(ByVal value As Double())
            IsBusy = True
            Try
                WeißPunkt(0) = value(0) / (value(0) + value(1) + value(2))
                WeißPunkt(1) = value(1) / (value(0) + value(1) + value(2))
                WeißPunkt(2) = value(2) / (value(0) + value(1) + value(2))
                XYZn(0) = value(0)
                XYZn(1) = value(1)
                XYZn(2) = value(2)
            Catch ex As Exception
                WriteError("Property WP", ex)
                ' Reached only on an exception such as a missing or short array, which leaves
                ' equal chromaticities; a zero sum gives NaN without an exception.
                WeißPunkt(0) = 0.33333
                WeißPunkt(1) = 0.33333
                WeißPunkt(2) = 0.33333
            End Try
            IsBusy = False
        End Set
    End Property

    ''' <summary>
    ''' A first element of -99 clears the reference; otherwise x and y are taken as component over
    ''' sum, like WhitePoint.
    ''' </summary>
    Friend WriteOnly Property ReferencePoint() As Double()
        Set(ByVal value As Double())
            IsBusy = True
            Try
                If value(0) <> -99 Then
                    RefPunkt(0) = value(0) / (value(0) + value(1) + value(2))
                    RefPunkt(1) = value(1) / (value(0) + value(1) + value(2))
                Else
                    RefPunkt(0) = -99
                    RefPunkt(1) = -99
                End If
            Catch ex As Exception
                WriteError("Property RP", ex)
            End Try
            IsBusy = False
        End Set
    End Property

    ''' <summary>
    ''' Lets the owner see whether a setter or drawing step is running.
    ''' </summary>
    Friend ReadOnly Property Busy() As Boolean
        Get
            Return IsBusy
        End Get
    End Property

    ''' <summary>
    ''' Overrides MaxValY; setting Results later replaces it with the smallest measured Y.
    ''' </summary>
    Friend WriteOnly Property Max_Y() As Double
        Set(ByVal value As Double)
            MaxValY = value
        End Set
    End Property

    ''' <summary>
    ''' Each row holds X, Y, Z for one locus row. x and y are component over sum, then u' =
    ''' 4x/(-2x+12y+3) and v' = 9y/(-2x+12y+3); for x 0.3127, y 0.3290 the denominator is 6.3226,
    ''' giving u' 0.1978 and v' 0.4683.
    ''' </summary>
    Friend WriteOnly Property Spectrum() As Double()()
        Set(ByVal value As Double()())
            IsBusy = True
            Try
                SWerte = value
                ' Both result arrays are sized to the input rows before filling; a row whose X, Y,
                ' Z sum to zero yields NaN rather than an exception.
                Norm = New Double(SWerte.GetUpperBound(0))() {}
                For I As Integer = 0 To SWerte.GetUpperBound(0)
                    Norm(I) = New Double(1) {}
                Next
                Norm.Initialize()

                NormUCS = New Double(SWerte.GetUpperBound(0))() {}
                For I As Integer = 0 To SWerte.GetUpperBound(0)
                    NormUCS(I) = New Double(1) {}
                Next
                NormUCS.Initialize()

                For I As Integer = 0 To SWerte.GetUpperBound(0)
                    Norm(I)(0) = SWerte(I)(0) / (SWerte(I)(0) + SWerte(I)(1) + SWerte(I)(2))
                    Norm(I)(1) = SWerte(I)(1) / (SWerte(I)(0) + SWerte(I)(1) + SWerte(I)(2))
                    NormUCS(I)(0) = 4 * Norm(I)(0) / (-2 * Norm(I)(0) + 12 * Norm(I)(1) + 3)
                    NormUCS(I)(1) = 9 * Norm(I)(1) / (-2 * Norm(I)(0) + 12 * Norm(I)(1) + 3)
                Next
            Catch ex As Exception
                WriteError("Property Spectrum", ex)
            End Try
            IsBusy = False
        End Set
    End Property

    ''' <summary>
    ''' Any text containing 1964 selects the 1964 tables; every other text selects the other set.
    ''' </summary>
    Friend WriteOnly Property Observer() As String
        Set(ByVal value As String)
            Beobachter = value
            If Beobachter.IndexOf("1964", StringComparison.Ordinal) > -1 Then
                Is1964 = True
            Else
                Is1964 = False
            End If
        End Set
    End Property

    Friend WriteOnly Property Sample() As String
        Set(ByVal value As String)
            Probe = value
        End Set
    End Property

    ''' <summary>
    ''' Needs MyParentForm. It saves the calculator's current colour type in AltesLicht before
    ''' switching it to this index, so CleanUp can restore it, then picks the illuminant name and
    ''' the white X, Z for the current observer. Index 7 and values outside 0 to 8 leave MessLicht
    ''' and NormXZ as they were.
    ''' </summary>
    Friend WriteOnly Property Light_Source() As Integer
        Set(ByVal value As Integer)
            Licht = value
            AltesLicht = MyParentForm.Farbrechner.Color_Type
            MyParentForm.Farbrechner.Color_Type = Licht
            Select Case Licht
                Case 0
                    MessLicht = "A"
                    If Is1964 Then
                        NormXZ(0) = 111.14
                        NormXZ(1) = 35.2
                    Else
                        NormXZ(0) = 109.85
                        NormXZ(1) = 35.58
                    End If
                Case 1
                    MessLicht = "C"
                    If Is1964 Then
                        NormXZ(0) = 97.29
                        NormXZ(1) = 116.14
                    Else
                        NormXZ(0) = 98.07
                        NormXZ(1) = 118.22
                    End If
                Case 2
                    MessLicht = "D65"
                    If Is1964 Then
                        NormXZ(0) = 94.81
                        NormXZ(1) = 107.32
                    Else
                        NormXZ(0) = 95.04
                        NormXZ(1) = 108.88
                    End If
                Case 3
                    MessLicht = "D50"
                    If Is1964 Then
                        NormXZ(0) = 96.72
                        NormXZ(1) = 81.43
                    Else
                        NormXZ(0) = 96.42
                        NormXZ(1) = 82.51
                    End If
                Case 4
                    MessLicht = "D55"
                    If Is1964 Then
                        NormXZ(0) = 95.8
                        NormXZ(1) = 90.93
                    Else
                        NormXZ(0) = 95.68
                        NormXZ(1) = 92.14
                    End If
                Case 5
                    MessLicht = "D75"
                    If Is1964 Then
                        NormXZ(0) = 94.42
                        NormXZ(1) = 120.64
                    Else
                        NormXZ(0) = 94.97
                        NormXZ(1) = 122.61
                    End If
                Case 6
                    MessLicht = "E"
                    NormXZ(0) = 100
                    NormXZ(1) = 100
                Case 8
                    MessLicht = "FL11"
                    If Is1964 Then
                        NormXZ(0) = 100.9
                        NormXZ(1) = 64.27
                    Else
                        NormXZ(0) = 103.82
                        NormXZ(1) = 65.56
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Caption drawn by DrawWavelength at a fixed position in the chart.
    ''' </summary>
    Friend WriteOnly Property Scale_Name() As String
        Set(ByVal value As String)
            ScaleName = value
        End Set
    End Property

    ''' <summary>
    ''' Rows hold a label in column 0 and x, y in columns 1 and 2. The Scale index is stored in
    ''' ScaleIndex and selects how DrawWavelength marks the rows. The UCS copy keeps the label and
    ''' converts x, y as in Spectrum.
    ''' </summary>
    Default Friend WriteOnly Property Norm_Color_Table(ByVal Scale As Integer) As Double()()
        Set(ByVal value As Double()())
            ScaleValues = value
            ' Stored before the Try, so ScaleIndex changes even if building the UCS copy fails.
            ScaleIndex = Scale
            Try
                ScaleValuesUCS = New Double(ScaleValues.GetUpperBound(0))() {}
                For I As Integer = 0 To ScaleValues.GetUpperBound(0)
                    ScaleValuesUCS(I) = New Double(2) {}
                Next
                ScaleValuesUCS.Initialize()

                For I As Integer = 0 To ScaleValues.GetUpperBound(0)
                    ScaleValuesUCS(I)(0) = ScaleValues(I)(0)
                    ' Only columns 1 and 2 are coordinates; column 0 is copied unchanged because
                    ' it holds the label.
                    ScaleValuesUCS(I)(1) = 4 * ScaleValues(I)(1) / (-2 * ScaleValues(I)(1) + 12 * ScaleValues(I)(2) + 3)
                    ScaleValuesUCS(I)(2) = 9 * ScaleValues(I)(2) / (-2 * ScaleValues(I)(1) + 12 * ScaleValues(I)(2) + 3)
                Next
            Catch ex As Exception
                WriteError("Property Norm_Color_Table", ex)
            End Try
        End Set
    End Property

#End Region

#Region "Message procedures"
    ''' <summary>
    ''' Calls the Dispose(Boolean) overload and suppresses finalization; any exception is swallowed,
    ''' so closing raises nothing here.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tells the owners the window is going away before freeing resources: restores the
    ''' calculator's colour type from AltesLicht and clears the parent's open flag and window
    ''' reference. Each font, pen, bitmap and Graphics is disposed only when present and then set to
    ''' Nothing; the arrays and scalar fields are cleared afterwards.
    ''' </summary>
    Private Sub CleanUp()
        Try
            'Mitteilen, dass Fenster geschlossen wird.
            MyParentForm.Farbrechner.Color_Type = AltesLicht
            MyParent.Farbtafel_Is_Open = False
            MyParent.Farbtafel_Window = Nothing

            'Speicherbereinigung
            If Not (Font9 Is Nothing) Then
                Font9.Dispose()
                Font9 = Nothing
            End If
            If Not (Font8 Is Nothing) Then
                Font8.Dispose()
                Font8 = Nothing
            End If
            If Not (Font6 Is Nothing) Then
                Font6.Dispose()
                Font6 = Nothing
            End If
            If Not (Font12 Is Nothing) Then
                Font12.Dispose()
                Font12 = Nothing
            End If
            If Not (bmp Is Nothing) Then
                bmp.Dispose()
                bmp = Nothing
            End If
            If Not (bmp2 Is Nothing) Then
                bmp2.Dispose()
                bmp2 = Nothing
            End If
            If Not btgr Is Nothing Then
                btgr.Dispose()
                btgr = Nothing
            End If
            If Not BStift Is Nothing Then
                BStift.Dispose()
                BStift = Nothing
            End If
            If Not GreyStift Is Nothing Then
                GreyStift.Dispose()
                GreyStift = Nothing
            End If
            If Not SStift Is Nothing Then
                SStift.Dispose()
                SStift = Nothing
            End If
            If Not BlackStift Is Nothing Then
                BlackStift.Dispose()
                BlackStift = Nothing
            End If
            If Not (FStift Is Nothing) Then
                FStift.Dispose()
                FStift = Nothing
            End If
            If Not (GrStift Is Nothing) Then
                GrStift.Dispose()
                GrStift = Nothing
            End If
            If Not (RStift Is Nothing) Then
                RStift.Dispose()
                RStift = Nothing
            End If
            If Not Font16Bold Is Nothing Then
                Font16Bold.Dispose()
                Font16Bold = Nothing
            End If
            If Not Font12BoldIT Is Nothing Then
                Font12BoldIT.Dispose()
                Font12BoldIT = Nothing
            End If
            If Not Font9 Is Nothing Then
                Font9.Dispose()
                Font9 = Nothing
            End If
            If Not Font12Bold Is Nothing Then
                Font12Bold.Dispose()
                Font12Bold = Nothing
            End If
            SWerte = Nothing
            Norm = Nothing
            WeißPunkt = Nothing
            Messungen = Nothing
            RefPunkt = Nothing
            Lab = Nothing
            Yxy = Nothing
            XYZ = Nothing
            XYZn = Nothing
            LabNull = Nothing
            YxyNull = Nothing
            ScaleValues = Nothing
            NormXZ = Nothing
            NormUCS = Nothing
            ScaleValuesUCS = Nothing
            SWerte = Nothing
            Norm = Nothing
            WeißPunkt = Nothing
            Messungen = Nothing
            RefPunkt = Nothing
            Lab = Nothing
            Yxy = Nothing
            XYZ = Nothing
            XYZn = Nothing
            LabNull = Nothing
            YxyNull = Nothing
            ScaleValues = Nothing
            NormXZ = Nothing
            NormUCS = Nothing
            ScaleValuesUCS = Nothing
            RGBP1 = Nothing
            RGBP2 = Nothing
            RGBP3 = Nothing
            Beobachter = String.Empty
            Ergebnis1 = String.Empty
            Ergebnis2 = String.Empty
            ScaleName = String.Empty
            MessLicht = String.Empty
            RGBLicht = String.Empty
            Probe = String.Empty
            Beobachter = Nothing
            Ergebnis1 = Nothing
            Ergebnis2 = Nothing
            ScaleName = Nothing
            MessLicht = Nothing
            RGBLicht = Nothing
            Probe = Nothing
            MaxValY = Nothing
            AltesLicht = Nothing
            IsBusy = Nothing
            Licht = Nothing
            ScaleIndex = Nothing
            Is1964 = Nothing
            StrichabstandX = Nothing
            StrichabstandY = Nothing
            Breite = Nothing
            Höhe = Nothing
            Seite = Nothing
            IsSystem = Nothing
            IsLoad = Nothing
            ShowDelta = Nothing
            ImgWidth = Nothing
            ImgHeight = Nothing
            CI = Nothing
            MyParent = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prefixes the form name and caller, then hands the text and exception to the parent's
    ''' WriteErrorM; its own failure, for example when MyParent is Nothing, is swallowed so that
    ''' error reporting never throws back into the caller.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Try
            Dim myErrorMessage As String
            myErrorMessage = "Form " & Me.Name & ", " & Caller & ControlChars.NewLine & e.ToString()
            MyParent.WriteErrorM(myErrorMessage, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Mainroutine"

#Region "Form initialization"

    ''' <summary>
    ''' After the designer setup, zero-fills the value arrays and creates the fonts and pens that
    ''' the drawing routines use; CleanUp disposes them.
    ''' </summary>
    Friend Sub New()
        Try
            InitializeComponent()
            WeißPunkt.Initialize()
            NormXZ.Initialize()
            Lab.Initialize()
            Yxy.Initialize()
            XYZ.Initialize()
            XYZn.Initialize()
            LabNull.Initialize()
            YxyNull.Initialize()

            Font8 = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            Font6 = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular)
            Font12 = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
            Font16Bold = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
            Font12Bold = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
            Font12BoldIT = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
            Font9 = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)

            BStift = New Pen(Color.Blue, 1)
            GreyStift = New Pen(Color.FromArgb(200, 200, 200), 1)
            SStift = New Pen(Color.Black, 1)
            FStift = New Pen(Color.Fuchsia, 1)
            RStift = New Pen(Color.Red, 1)
            GrStift = New Pen(Color.DarkGreen, 1)
            BlackStift = New Pen(Color.Black, 1)

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fixes the window size by setting minimum and maximum to the same size, and adds 12 pixels of
    ''' height when the parent reports Runs_On_Vista as False. It registers with the parent as the
    ''' open chart window and enables the copy and save graphic menus. RefPunkt is reset to -99
    ''' here, so a reference point must be given after Load.
    ''' </summary>
    Private Sub frmNormfarbtafel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 770
        Me.Height = 645
        Try
            If Not (MyParent.Runs_On_Vista) Then
                Me.Height += 12
            End If
            MyParent.Farbtafel_Is_Open = True
            MyParent.Farbtafel_Window = Me
            Set_Text()
            Me.BackColor = System.Drawing.Color.White
            MyParent.mnCopyGraphic.Enabled = True
            MyParent.mnSaveGraphic.Enabled = True
            RefPunkt(0) = -99
            RefPunkt(1) = -99
            IsBusy = False
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub frmNormfarbtafel_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Texts and tooltips come from the parent's language table; the title is cleared because
    ''' PictureBox1_MouseMove writes the coordinate readout there.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = String.Empty
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdClose, MyParent._lang.GetLangVal("General", "CloseWindow"))
            chkAll.Text = MyParent._lang.GetLangVal("frmNormfarbtafel", "chkAll1")
            chkPlanck.Text = MyParent._lang.GetLangVal("frmNormfarbtafel", "chkPlanck1")
            ToolTip1.SetToolTip(chkPlanck, MyParent._lang.GetLangVal("frmNormfarbtafel", "chkPlanck2"))
            ToolTip1.SetToolTip(chkAll, MyParent._lang.GetLangVal("frmNormfarbtafel", "chkAll2"))
            ToolTip1.SetToolTip(lstSamples, MyParent._lang.GetLangVal("frmNormfarbtafel", "lstSamples"))
            lblaNull.Text = String.Empty
            lblbNull.Text = String.Empty
            lblLNull.Text = String.Empty
            lblYNull.Text = String.Empty
            lblxNull.Text = String.Empty
            lblkyNull.Text = String.Empty
            lblMeasurePoint.Text = String.Empty
            lblRGBZero.Text = String.Empty
            lblLightZero.Text = String.Empty
            lblReferencePoint.Text = String.Empty
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
#End Region
#End Region

#Region "Draw CIE Graph"
    ''' <summary>
    ''' Repaints only the measurement layer. It returns at once during loading or programmatic
    ''' updates, makes sure there is a measurement slot, writes the edited colour into slot 0, then
    ''' restores the bmp2 snapshot and draws the measurement points and the RGB triangle on it.
    ''' </summary>
    Private Sub DrawNew()
        Try
            If IsSystem Or IsLoad Then Exit Sub

            If Messungen Is Nothing Then
                IsSystem = True
                ' With no measurements, one placeholder entry named NULL is created and selected
                ' under IsSystem, so the selection handler does not call back into DrawNew.
                ReDim Messungen(0)
                lstSamples.Items.Add("NULL")
                lstSamples.SelectedIndex = 0
                IsSystem = False
            End If

            'letzte Messung austauschen
            Dim myXYZ() As Double = clsColor.Yxy_To_XYZ(Yxy)
            ' Slot 0 is overwritten on each call, so when real measurements were supplied the
            ' first one is replaced by the edited colour; Y comes from Yxy(0), and X and Z from
            ' the converted array.
            With Messungen(0)
                .Index = 0
                .L = Lab(0)
                .a = Lab(1)
                .b = Lab(2)
                .X = myXYZ(0)
                .Y = Yxy(0)
                .Z = myXYZ(2)
                .xx = Yxy(1)
                .yy = Yxy(2)
                .Source = MyParentForm.lstLicht.SelectedIndex
                .Scale = MyParentForm.lstFarbmessung.SelectedIndex
                .Observer = 0
                ' Observer becomes 1 when the parent form's 10-degree option is checked, otherwise
                ' it stays 0.
                If MyParentForm.rbt10Grad.Checked Then .Observer = 1
                .Name = "NULL"
                .KüvettenIndex = 4
            End With

            'Punkte neu einzeichnen 
            PictureBox1.Image = DirectCast(bmp2.Clone, System.Drawing.Bitmap)
            ' A new Graphics is needed because the previous one drew into the image that the clone
            ' just replaced.
            btgr = System.Drawing.Graphics.FromImage(PictureBox1.Image)
            Draw_Points(Punkte.MessPunkt)
            PictureBox1.Refresh()
        Catch ex As Exception
            WriteError("Sub DrawNew", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Full rebuild, and the order matters: ClearImage creates the bitmap and btgr, DrawCurve draws
    ''' the red outline that FillColor searches for, and FillColor runs before the black grid and
    ''' labels so that their dark pixels are not taken for the outline. bmp2 is copied before the
    ''' measurement points, so DrawNew can redraw them on a clean background.
    ''' </summary>
    Private Sub Draw()
        Application.UseWaitCursor = True
        ClearImage()
        DrawCurve()
        FillColor()
        DrawGrid()
        DrawWavelength()
        Draw_Points(Punkte.LichtPunkt)
        Draw_Points(Punkte.RGBPunkt)
        Draw_Points(Punkte.ReferenzPunkt)
        bmp2 = DirectCast(bmp.Clone, System.Drawing.Bitmap)
        Draw_Points(Punkte.MessPunkt)
        PictureBox1.Refresh()
        Application.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Picks the picture size for the current view and clears it to white. Breite and Höhe then
    ''' become the picture size minus 10: 584 by 567 for 1931, and 588 by 570 for 1976.
    ''' </summary>
    Private Sub ClearImage()
        IsBusy = True
        Try
            If rdbCIE1976.Checked Then
                ImgWidth = 598
                ImgHeight = 580
            Else
                ImgWidth = 594
                ImgHeight = 577
            End If
            bmp = New System.Drawing.Bitmap(ImgWidth, ImgHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            PictureBox1.Width = ImgWidth
            PictureBox1.Height = ImgHeight
            ' The white fill uses a temporary Graphics that is disposed; the lasting btgr is
            ' created afterwards on the image that PictureBox1 shows, which is bmp.
            btgr = System.Drawing.Graphics.FromImage(bmp)
            btgr.Clear(Color.White)
            btgr.Dispose()
            btgr = Nothing

            PictureBox1.Image = bmp
            btgr = System.Drawing.Graphics.FromImage(PictureBox1.Image)

            Breite = PictureBox1.Width - 10
            Höhe = PictureBox1.Height - 10
        Catch ex As Exception
            WriteError("Sub ClearImage", ex)
        End Try
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Joins the locus chromaticities row by row from row 0 to the row with the largest x, then
    ''' closes the shape with a straight line back to row 0. The red pen matters because FillColor
    ''' finds the outline by its pixel bytes.
    ''' </summary>
    Private Sub DrawCurve()
        IsBusy = True
        Try
            Dim myNorm()() As Double
            If rdbCIE1976.Checked Then
                myNorm = NormUCS
            Else
                myNorm = Norm
            End If

            Dim x1 As Integer = Xstr(myNorm(0)(0))
            Dim y1 As Integer = Ystr(myNorm(0)(1))
            Dim x2 As Integer
            Dim y2 As Integer
            Dim MaxXIndex As Integer = -99
            Dim MaxX As Double = -99

            ' With 300 rows or fewer, MaxXIndex stays -99. Reading row -99 below then throws, and the
            ' outline is left unclosed.
            For I As Integer = 300 To myNorm.GetUpperBound(0)
                If myNorm(I)(0) > MaxX Then
                    MaxX = myNorm(I)(0)
                    MaxXIndex = I
                End If
            Next

            ' The first pass draws a zero-length segment at row 0, since x1, y1 already hold that
            ' row.
            For a As Integer = 0 To MaxXIndex

                x2 = Xstr(myNorm(a)(0))
                y2 = Ystr(myNorm(a)(1))
                btgr.DrawLine(RStift, x1, y1, x2, y2)
                x1 = x2
                y1 = y2
            Next

            x1 = Xstr(myNorm(0)(0))
            y1 = Ystr(myNorm(0)(1))
            x2 = Xstr(myNorm(MaxXIndex)(0))
            y2 = Ystr(myNorm(MaxXIndex)(1))
            btgr.DrawLine(RStift, x1, y1, x2, y2)
            Me.Refresh()
        Catch ex As Exception
            WriteError("Sub DrawCurve", ex)
        End Try
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Colours the inside of the red outline row by row through a locked 24-bit buffer stored in B,
    ''' G, R byte order. For each scan line it looks from the left for a pixel whose green byte is
    ''' zero, which the red pen gives and the white background does not. It then looks back from the
    ''' right end for the next zero and fills the pixels between with the colour that
    ''' Get_RGB_From_Pixel computes for that column and row.
    ''' </summary>
    Private Sub FillColor()
        Dim tmpByte() As Byte = Nothing
        Dim myData As System.Drawing.Imaging.BitmapData = Nothing
        Dim I, J As Integer
        Dim tmpInt(2) As Integer
        Dim LinePos As Integer = 0
        Dim PixelPos As Integer = 0
        Dim RGBPos As Integer = 0
        Dim LineCounter As Integer = 0
        Dim Found As Boolean = False
        Dim IsRunning As Integer = 10

        Try
            myData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            ' The buffer is one byte longer than Stride times Height, and both copies pass
            ' GetUpperBound as the length, so exactly the bitmap's Stride times Height bytes move
            ' in each direction.
            ReDim tmpByte(myData.Stride * bmp.Height)
            tmpByte.Initialize()
            System.Runtime.InteropServices.Marshal.Copy(myData.Scan0, tmpByte, 0, tmpByte.GetUpperBound(0))

            ' LinePos is the first byte of each scan line, and Stride includes any row padding;
            ' LineCounter counts the lines and is the y passed to Get_RGB_From_Pixel.
            For LinePos = 0 To tmpByte.GetUpperBound(0) - 1 Step myData.Stride
                Found = False
                ' PixelPos points at the red byte, offset 2 within each pixel, so PixelPos - 1 is
                ' the green byte tested.
                For PixelPos = LinePos + 2 To LinePos + myData.Stride - 2 Step 3
                    If tmpByte(PixelPos - 1) = 0 Then
                        For RGBPos = LinePos + myData.Stride - 4 To PixelPos Step -3

                            If tmpByte(RGBPos - 1) = 0 Then
                                For I = PixelPos To RGBPos + 3 Step 3
                                    ' Turns the byte offset into a column: I = LinePos + 2 + 3k
                                    ' gives J = k, so I = LinePos + 32 gives 30 / 3 = 10.
                                    J = I - LinePos - 2
                                    J = CInt(J / 3)
                                    tmpInt = Get_RGB_From_Pixel(J, LineCounter)
                                    ' Red goes to I, green to I - 1 and blue to I - 2, matching
                                    ' the B, G, R order in memory.
                                    tmpByte(I) = CByte(tmpInt(0))
                                    tmpByte(I - 1) = CByte(tmpInt(1))
                                    tmpByte(I - 2) = CByte(tmpInt(2))
                                Next I
                                Found = True
                                Exit For
                            End If
                        Next RGBPos
                    End If
                    ' Only the first span found in a row is filled; rows with no outline pixels
                    ' are left untouched.
                    If Found Then Exit For
                Next PixelPos
                LineCounter += 1
            Next LinePos
            System.Runtime.InteropServices.Marshal.Copy(tmpByte, 0, myData.Scan0, tmpByte.GetUpperBound(0))
            bmp.UnlockBits(myData)
            ' Marks that the bits are unlocked, so the catch block unlocks only when the lock
            ' succeeded and the normal unlock was not reached, leaving the bitmap usable after an
            ' error.
            IsRunning = -99
            PictureBox1.Image = bmp
        Catch ex As Exception
            WriteError("Sub FillColor", ex)
            If IsRunning > 0 Then
                If Not (myData Is Nothing) Then
                    bmp.UnlockBits(myData)
                    IsRunning = -99
                    PictureBox1.Image = bmp
                End If
            End If
        Finally
            Erase tmpByte
            Erase tmpInt
            tmpByte = Nothing
            tmpInt = Nothing
            myData = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns a chart pixel into the RGB shown there. In the 1931 view the pixel becomes x, y and
    ''' then XYZ at luminance MaxValY; in the 1976 view it becomes u', v', then Luv using the
    ''' current Lab(0) as lightness, then XYZ. An exception before the RGB step leaves the zeros the
    ''' array was created with.
    ''' </summary>
    Private Function Get_RGB_From_Pixel(ByVal x As Integer, ByVal y As Integer) As Int32()
        Dim tmp(2) As Integer
        tmp.Initialize()
        Try
            Dim myXYZ() As Double = Nothing
            If rdbCIE1976.Checked Then
                Dim myuv() As Double = From_Mouse_Position_To_uvw(x, y)
                Dim myuvs() As Double = From_uvstrich_To_Luv(myuv(0), myuv(1))
                myXYZ = From_LUV_To_XYZ(myuvs(1), myuvs(2))
            Else
                Dim myxy() As Double = From_Mouse_Position_To_xyz(x, y)
                myXYZ = From_xyz_To_XYZ(myxy)
            End If
            tmp = From_XYZ_To_RGB(myXYZ)
        Catch ex As Exception
            WriteError("Function Get_RGB_From_Mouse_Position", ex)
            tmp.Initialize()
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Draws axes and grid, then the information block and axis labels. The spacing makes each grid
    ''' step 0.1: 1931 splits x 0 to 0.8 into 8 columns and y 0 to 0.9 into 9 rows, giving 584 / 8 =
    ''' 73 and 567 / 9 = 63 pixels; 1976 uses 7 by 6 over 0 to 0.7 and 0 to 0.6, giving 84 and 95.
    ''' </summary>
    Private Sub DrawGrid()
        IsBusy = True
        Try
            If rdbCIE1976.Checked Then
                StrichabstandX = CInt(Breite / 7)
                StrichabstandY = CInt(Höhe / 6)
            Else
                StrichabstandX = CInt(Breite / 8)
                StrichabstandY = CInt(Höhe / 9)
            End If

            ' A fresh Graphics is taken on the current image after FillColor's direct pixel
            ' writes.
            btgr.Dispose()
            btgr = Nothing
            btgr = System.Drawing.Graphics.FromImage(PictureBox1.Image)
            btgr.DrawLine(SStift, Margin_X, Höhe + Margin_Y, Breite + Margin_X, Höhe + Margin_Y)
            btgr.DrawLine(SStift, Margin_X, Margin_Y, Margin_X, Höhe + Margin_Y)

            ' Horizontal lines run from the bottom axis upward until past the top edge; vertical
            ' lines run from the left axis to just beyond the right edge.
            For J As Integer = Höhe + Margin_Y To -5 Step -StrichabstandY
                btgr.DrawLine(GreyStift, Margin_X, J, Breite + Margin_X, J)
            Next

            For I As Integer = Margin_X To Breite + Margin_X + 10 Step StrichabstandX
                btgr.DrawLine(GreyStift, I, Höhe + Margin_Y, I, Margin_Y)
            Next

            ' Text block position per view; in 1976 it moves lower and further right.
            Dim PosY As Integer = 20
            Dim PosX As Integer = 260
            If rdbCIE1976.Checked Then
                PosY = 400
                PosX = 330
            End If

            btgr.DrawString(MyParent.Get_Date_String, Font12, Brushes.Black, PosX, PosY)
            PosY += 18
            btgr.DrawString(MessLicht & " / " & Beobachter, Font12, Brushes.Black, PosX, PosY)
            PosY += 18

            If Probe <> String.Empty Then
                btgr.DrawString(Probe, Font12, Brushes.Black, PosX, PosY)
                PosY += 18
            End If

            ' RGBLicht is refreshed here, and Draw_Points with RGBPunkt later compares it with
            ' MessLicht, so DrawGrid must run before those points.
            RGBLicht = GetRGBLightSource()
            Dim tmpText As String = MyParent._Color_Settings.RGBText
            Dim tmpTextL As String = "(" & RGBLicht & ")"
            ' Removes the bracketed white name, such as (D65), from the parent's RGB text because
            ' the next line prints the reference white separately.
            tmpText = tmpText.Replace(tmpTextL, String.Empty)
            btgr.DrawString(tmpText, Font12, Brushes.Black, PosX, PosY)
            PosY += 18

            btgr.DrawString("(Reference white " & RGBLicht & ")", Font12, Brushes.Black, PosX, PosY)
            PosY += 18
            btgr.DrawString("Ymax = " & MaxValY.ToString(CI), Font12, Brushes.Black, PosX, PosY)
            PosY += 18

            If Not (Messungen Is Nothing) Then
                If lstSamples.SelectedIndex > -1 Then
                    ' Results appear only when the selected measurement has positive x and y; the
                    ' second line, under the measurement illuminant, appears only when that
                    ' illuminant's name differs from the RGB white.
                    If Messungen(lstSamples.SelectedIndex).xx > 0 And Messungen(lstSamples.SelectedIndex).yy > 0 Then

                        If rdbCIE1976.Checked Then

                            '   --> Messungen
                            btgr.DrawString("u' / v' / Y (" & RGBLicht & ") : " & Ergebnis2, Font12, Brushes.Black, PosX, PosY)
                            PosY += 18
                            If MessLicht.Trim <> RGBLicht.Trim Then
                                btgr.DrawString("u' / v' / Y (" & MessLicht & ") : " & Ergebnis1, Font12, Brushes.Black, PosX, PosY)
                            End If
                            '   --> bei CIE1931
                        Else

                            '   --> Messungen
                            btgr.DrawString("x / y / Y (" & RGBLicht & ") : " & Ergebnis2, Font12, Brushes.Black, PosX, PosY)
                            PosY += 18
                            If MessLicht.Trim <> RGBLicht.Trim Then
                                btgr.DrawString("x / y / Y (" & MessLicht & ") : " & Ergebnis1, Font12, Brushes.Black, PosX, PosY)
                            End If
                        End If
                    End If
                End If
            End If

            '   --> bei CIE 1976 
            If rdbCIE1976.Checked Then

                ' Axis labels sit at fixed pixel positions that fit the picture sizes set in
                ' ClearImage and the grid spacing; they must be moved if those sizes change.
                btgr.DrawString("u'", Font12Bold, Brushes.Black, 570, 556)
                btgr.DrawString("v'", Font12Bold, Brushes.Black, 570, 10)
                btgr.DrawString("0.1", Font12Bold, Brushes.Black, 94, 556)
                btgr.DrawString("0.2", Font12Bold, Brushes.Black, 179, 556)
                btgr.DrawString("0.3", Font12Bold, Brushes.Black, 260, 556)
                btgr.DrawString("0.4", Font12Bold, Brushes.Black, 345, 556)
                btgr.DrawString("0.5", Font12Bold, Brushes.Black, 430, 556)
                btgr.DrawString("0.6", Font12Bold, Brushes.Black, 511, 556)
                btgr.DrawString("0.5", Font12Bold, Brushes.Black, 565, 80)
                btgr.DrawString("0.4", Font12Bold, Brushes.Black, 565, 174)
                btgr.DrawString("0.3", Font12Bold, Brushes.Black, 565, 270)
                btgr.DrawString("0.2", Font12Bold, Brushes.Black, 565, 366)
                btgr.DrawString("0.1", Font12Bold, Brushes.Black, 565, 460)

                '   --> bei CIE1931
            Else
                btgr.DrawString("x", Font12Bold, Brushes.Black, 570, 553)
                btgr.DrawString("y", Font12Bold, Brushes.Black, 6, 10)

                btgr.DrawString("0.1", Font12Bold, Brushes.Black, 79, 553)
                btgr.DrawString("0.2", Font12Bold, Brushes.Black, 153, 553)
                btgr.DrawString("0.3", Font12Bold, Brushes.Black, 221, 553)
                btgr.DrawString("0.4", Font12Bold, Brushes.Black, 308, 553)
                btgr.DrawString("0.5", Font12Bold, Brushes.Black, 375, 553)
                btgr.DrawString("0.6", Font12Bold, Brushes.Black, 449, 553)
                btgr.DrawString("0.7", Font12Bold, Brushes.Black, 522, 553)

                btgr.DrawString("0.8", Font12Bold, Brushes.Black, 6, 50)
                btgr.DrawString("0.4", Font12Bold, Brushes.Black, 6, 302)
                btgr.DrawString("0.3", Font12Bold, Brushes.Black, 6, 364)
                btgr.DrawString("0.2", Font12Bold, Brushes.Black, 6, 428)
                btgr.DrawString("0.1", Font12Bold, Brushes.Black, 6, 490)
            End If
        Catch ex As Exception
            WriteError("Sub DrawGrid", ex)
        End Try
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Marks every tenth locus row from row 100 with a small cross and a number that starts at 460
    ''' and rises by 10, so row 100 reads 460 and row 110 reads 470. Labels go left below 500, above
    ''' at 520 and right otherwise, keeping the text beside the curve. It then marks the scale rows
    ''' chosen by ScaleIndex, with column 0 as label and columns 1 and 2 as position, and prints
    ''' ScaleName.
    ''' </summary>
    Private Sub DrawWavelength()
        Dim x As Integer
        Dim y As Integer
        Dim WaveLength As Integer = 460
        Dim myNorm()() As Double = Nothing
        Dim myScale()() As Double = Nothing

        Try
            If rdbCIE1976.Checked Then
                myNorm = NormUCS
                myScale = ScaleValuesUCS
            Else
                myNorm = Norm
                myScale = ScaleValues
            End If
            ' The bound comes from Norm in both views and stops 200 rows before the last row.
            For J As Integer = 100 To Norm.GetUpperBound(0) - 200 Step 10
                x = Xstr(myNorm(J)(0))
                y = Ystr(myNorm(J)(1))
                btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                If WaveLength = 520 Then
                    btgr.DrawString(WaveLength.ToString(CI), Font8, Brushes.Black, x - 8, y - 16)
                End If
                If WaveLength = 510 Then
                    btgr.DrawString(WaveLength.ToString(CI), Font8, Brushes.Black, x + 4, y - 6)
                End If
                If WaveLength = 500 Then
                    btgr.DrawString(WaveLength.ToString(CI), Font8, Brushes.Black, x + 4, y - 6)
                End If
                If WaveLength < 500 Then
                    btgr.DrawString(WaveLength.ToString(CI), Font8, Brushes.Black, x - 25, y - 6)
                End If
                If WaveLength > 520 Then
                    btgr.DrawString(WaveLength.ToString(CI), Font8, Brushes.Black, x + 4, y - 6)
                End If
                WaveLength += 10
            Next

            '   --> Interner Farbwert (Optional)
            If ScaleIndex = 6 Or ScaleIndex = 8 Or ScaleIndex = 10 Or ScaleIndex = 7 Then

                For I As Integer = 0 To myScale.GetUpperBound(0)
                    x = Xstr(myScale(I)(1))
                    y = Ystr(myScale(I)(2))
                    btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                    btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                    btgr.DrawString(myScale(I)(0).ToString(CI), Font6, Brushes.Black, x - 13, y - 12)
                Next I

            End If

            '   --> Strahldosen 
            If ScaleIndex = 5 Then
                For I As Integer = 0 To 5
                    x = Xstr(myScale(I)(1))
                    y = Ystr(myScale(I)(2))
                    btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                    btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                    btgr.DrawString(myScale(I)(0).ToString(CI), Font6, Brushes.Black, x - 13, y - 12)
                Next
            End If

            '   --> Chlorokobalt 
            If ScaleIndex = 11 Then
                For I As Integer = 0 To 5
                    x = Xstr(myScale(I)(1))
                    y = Ystr(myScale(I)(2))
                    btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                    btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                    btgr.DrawString(myScale(I)(0).ToString(CI), Font6, Brushes.Black, x - 13, y - 12)
                Next

                For I As Integer = 12 To 17
                    x = Xstr(myScale(I)(1))
                    y = Ystr(myScale(I)(2))
                    btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                    btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                    btgr.DrawString(myScale(I)(0).ToString(CI), Font6, Brushes.Black, x - 13, y - 12)
                Next

            End If

            '   --> Farben aus APC
            If ScaleIndex = 16 Then
                Dim J As Integer = 1
                Dim TextName As String = String.Empty
                With MyParent
                    ' PhEurColor -99 or 1 draws all five groups, while 2 to 6 each draw one group.
                    ' A group's first row always gets the group name with 1; later rows are
                    ' numbered only when PhEurColor is above 1 and J is below the limit, so the
                    ' seventh row of rows 0 to 6 gets a cross but no number.
                    If ._Color_Settings.PhEurColor = -99 Or ._Color_Settings.PhEurColor = 1 Or ._Color_Settings.PhEurColor = 2 Then
                        J = 1
                        TextName = MyParent._lang.GetLangVal("frmSelectColor", "rot")
                        For I As Integer = 0 To 6
                            x = Xstr(myScale(I)(1))
                            y = Ystr(myScale(I)(2))
                            btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                            btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                            If J = 1 Then
                                btgr.DrawString(TextName & "1", Font6, Brushes.Black, x + 6, y - 5)
                            ElseIf ._Color_Settings.PhEurColor > 1 And J < 7 Then
                                btgr.DrawString(TextName & J.ToString(CI), Font6, Brushes.Black, x + 6, y - 5)
                            End If
                            J += 1
                        Next
                    End If
                    If ._Color_Settings.PhEurColor = -99 Or ._Color_Settings.PhEurColor = 1 Or ._Color_Settings.PhEurColor = 3 Then
                        J = 1
                        TextName = MyParent._lang.GetLangVal("frmSelectColor", "braun")
                        ' This group spans nine rows, 7 to 15, and numbers up to 8.
                        For I As Integer = 7 To 15
                            x = Xstr(myScale(I)(1))
                            y = Ystr(myScale(I)(2))
                            btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                            btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                            If J = 1 Then
                                btgr.DrawString(TextName & "1", Font6, Brushes.Black, x + 5, y - 10)
                            ElseIf ._Color_Settings.PhEurColor > 1 And J < 9 Then
                                btgr.DrawString(TextName & J.ToString(CI), Font6, Brushes.Black, x + 6, y - 5)
                            End If
                            J += 1
                        Next
                    End If
                    If ._Color_Settings.PhEurColor = -99 Or ._Color_Settings.PhEurColor = 1 Or ._Color_Settings.PhEurColor = 4 Then
                        J = 1
                        TextName = MyParent._lang.GetLangVal("frmSelectColor", "braungelb")
                        For I As Integer = 16 To 22
                            x = Xstr(myScale(I)(1))
                            y = Ystr(myScale(I)(2))
                            ' This group uses the fuchsia pen, and its first label is fuchsia too.
                            btgr.DrawLine(FStift, x - 2, y - 2, x + 2, y + 2)
                            btgr.DrawLine(FStift, x - 2, y + 2, x + 2, y - 2)
                            If J = 1 Then
                                btgr.DrawString(TextName & "1", Font6, Brushes.Fuchsia, x + 4, y - 12)
                            ElseIf ._Color_Settings.PhEurColor > 1 And J < 7 Then
                                btgr.DrawString(TextName & J.ToString(CI), Font6, Brushes.Black, x + 6, y - 5)
                            End If
                            J += 1
                        Next
                    End If
                    If ._Color_Settings.PhEurColor = -99 Or ._Color_Settings.PhEurColor = 1 Or ._Color_Settings.PhEurColor = 5 Then
                        J = 1
                        TextName = MyParent._lang.GetLangVal("frmSelectColor", "gelb")
                        For I As Integer = 23 To 29
                            x = Xstr(myScale(I)(1))
                            y = Ystr(myScale(I)(2))
                            btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                            btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                            If J = 1 Then
                                btgr.DrawString(TextName & "1", Font6, Brushes.Black, x + 3, y - 15)
                            ElseIf ._Color_Settings.PhEurColor > 1 And J < 7 Then
                                btgr.DrawString(TextName & J.ToString(CI), Font6, Brushes.Black, x + 6, y - 5)
                            End If
                            J += 1
                        Next
                    End If
                    If ._Color_Settings.PhEurColor = -99 Or ._Color_Settings.PhEurColor = 1 Or ._Color_Settings.PhEurColor = 6 Then
                        J = 1
                        TextName = MyParent._lang.GetLangVal("frmSelectColor", "gelbgruen")
                        For I As Integer = 30 To 35
                            x = Xstr(myScale(I)(1))
                            y = Ystr(myScale(I)(2))
                            btgr.DrawLine(SStift, x - 2, y - 2, x + 2, y + 2)
                            btgr.DrawLine(SStift, x - 2, y + 2, x + 2, y - 2)
                            If J = 1 Then
                                ' The first label of this group is the fixed text GY1 instead of
                                ' the language text.
                                btgr.DrawString("GY1", Font6, Brushes.Black, x + 3, y - 15)
                            ElseIf ._Color_Settings.PhEurColor > 1 And J < 7 Then
                                btgr.DrawString(TextName & J.ToString(CI), Font6, Brushes.Black, x + 6, y - 5)
                            End If
                            J += 1
                        Next
                    End If
                End With
            End If

            btgr.DrawString(ScaleName, Font12, Brushes.Black, 280, 200)
        Catch ex As Exception
            WriteError("Sub DrawWavelength", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws one marker layer, chosen by Way, onto btgr. Each case turns a chromaticity into chart
    ''' coordinates through CorrectPoint or the illuminant table, maps it to pixels with Xstr and
    ''' Ystr, draws a five-pixel cross with a short label, and fills the matching legend label.
    ''' </summary>
    Private Sub Draw_Points(ByVal Way As Integer)
        IsBusy = True
        Try
            Dim tmpKoord(2) As Double
            Dim x1 As Integer = 0
            Dim y1 As Integer = 0
            Dim x2 As Integer = 0
            Dim y2 As Integer = 0

            Select Case Way
                    '   --> Lichtquelle Null Punkt
                Case Punkte.LichtPunkt
                    ' With True, CorrectPoint skips the chromatic adaptation and only converts to
                    ' u', v' in the 1976 view.
                    tmpKoord = CorrectPoint(WeißPunkt, True)
                    x1 = Xstr(tmpKoord(0))
                    y1 = Ystr(tmpKoord(1))
                    btgr.DrawLine(GrStift, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
                    btgr.DrawLine(GrStift, x1 - 2, y1 + 2, x1 + 2, y1 - 2)

                    btgr.DrawString(MessLicht, Font9, Brushes.DarkGreen, x1 + 2, y1 + 4)
                    lblLightZero.Text = MessLicht & " : Light Zero Point"
                    lblLightZero.ForeColor = Color.DarkGreen

                    '   --> Alle oder nur eine Messung
                Case Punkte.MessPunkt
                    Dim xy(1) As Double

                    '   --> Alle Messungen
                    If chkAll.Checked Then

                        If Not (Messungen Is Nothing) Then

                            ' With chkAll, every measurement with positive x and y whose Source
                            ' equals the parent's selected light is drawn and numbered Index + 1.
                            For I As Integer = 0 To Messungen.GetUpperBound(0)
                                If Messungen(I).xx > 0 And Messungen(I).yy > 0 Then
                                    If Messungen(I).Source = MyParentForm.lstLicht.SelectedIndex Then
                                        xy(0) = Messungen(I).xx
                                        xy(1) = Messungen(I).yy
                                        tmpKoord = CorrectPoint(xy, False)
                                        'Punkt zeichnen
                                        x2 = Xstr(tmpKoord(0))
                                        y2 = Ystr(tmpKoord(1))
                                        btgr.DrawLine(BStift, x2 - 2, y2 - 2, x2 + 2, y2 + 2)
                                        btgr.DrawLine(BStift, x2 - 2, y2 + 2, x2 + 2, y2 - 2)

                                        btgr.DrawString((1 + Messungen(I).Index).ToString(CI), Font9, Brushes.Blue, x2 + 2, y2 + 4)
                                        lblMeasurePoint.Text = "S : Measure Point"
                                        lblMeasurePoint.ForeColor = Color.Blue
                                    End If
                                End If
                            Next

                        End If

                        '   --> nur eine Messung
                    Else

                        If Not (Messungen Is Nothing) Then
                            If lstSamples.SelectedIndex > -1 Then
                                If Messungen(lstSamples.SelectedIndex).xx > 0 And Messungen(lstSamples.SelectedIndex).yy > 0 Then
                                    If Messungen(lstSamples.SelectedIndex).Source = MyParentForm.lstLicht.SelectedIndex Then
                                        xy(0) = Messungen(lstSamples.SelectedIndex).xx
                                        xy(1) = Messungen(lstSamples.SelectedIndex).yy
                                        Dim myVal As Double = 0.0
                                        ' A delta label with text means x or y has moved away from
                                        ' the baseline, so the value in txtX or txtY replaces the
                                        ' measured coordinate; zero or unreadable text, which Val
                                        ' turns into 0, keeps the measured one.
                                        If lblxNull.Text.Length > 0 Then
                                            myVal = Val(txtX.Text.Replace(",", ".").Trim)
                                            If myVal > 0 Then
                                                xy(0) = myVal
                                            End If
                                        End If

                                        If lblkyNull.Text.Length > 0 Then
                                            myVal = Val(txtY.Text.Replace(",", ".").Trim)
                                            If myVal > 0 Then
                                                xy(1) = myVal
                                            End If
                                        End If

                                        tmpKoord = CorrectPoint(xy, False)

                                        'Punkt zeichnen
                                        x2 = Xstr(tmpKoord(0))
                                        y2 = Ystr(tmpKoord(1))
                                        btgr.DrawLine(BStift, x2 - 2, y2 - 2, x2 + 2, y2 + 2)
                                        btgr.DrawLine(BStift, x2 - 2, y2 + 2, x2 + 2, y2 - 2)

                                        btgr.DrawString("S", Font9, Brushes.Blue, x2 + 2, y2 + 4)
                                        lblMeasurePoint.Text = "S : Measure Point"
                                        lblMeasurePoint.ForeColor = Color.Blue
                                    End If
                                End If
                            End If
                        End If

                    End If

                    ' The triangle belongs to the measurement layer and is not in bmp2, so each
                    ' DrawNew draws it again.
                    Draw_RGB_Triangle()

                    '   --> Referenzfarbe
                Case Punkte.ReferenzPunkt

                    ' The -99 pair set when there is no reference fails this test, so nothing is
                    ' drawn.
                    If RefPunkt(0) > 0 And RefPunkt(1) > 0 Then
                        tmpKoord = CorrectPoint(RefPunkt, False)
                        x1 = Xstr(tmpKoord(0))
                        y1 = Ystr(tmpKoord(1))
                        btgr.DrawLine(BlackStift, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
                        btgr.DrawLine(BlackStift, x1 - 2, y1 + 2, x1 + 2, y1 - 2)

                        btgr.DrawString("R", Font9, Brushes.Black, x1 + 2, y1 + 4)
                        lblReferencePoint.Text = "R : Color Reference"
                        lblReferencePoint.ForeColor = Color.Black
                    End If

                    '   --> RGB Null Punkt
                Case Punkte.RGBPunkt
                    ' The RGB white is marked only when its name differs from the measurement
                    ' illuminant; its x, y come from the fixed table for the current observer.
                    If RGBLicht <> MessLicht Then

                        Dim myVal() As Double = GetLightSourceValues(RGBLicht)
                        If rdbCIE1976.Checked Then
                            myVal = MyParentForm.Farbrechner.xy_To_usvs(myVal)
                        End If
                        x1 = Xstr(myVal(0))
                        y1 = Ystr(myVal(1))
                        btgr.DrawLine(FStift, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
                        btgr.DrawLine(FStift, x1 - 2, y1 + 2, x1 + 2, y1 - 2)
                        btgr.DrawString(RGBLicht, Font9, Brushes.Fuchsia, x1 + 2, y1 + 4)
                        lblRGBZero.Text = RGBLicht & " : RGB Zero Point"
                        lblRGBZero.ForeColor = Color.Fuchsia
                    End If
            End Select
        Catch ex As Exception
            WriteError("Sub DrawWP, Way = " & Way.ToString(CI), ex)
        End Try
        ' The form refreshes after each layer, even after an error.
        Me.Refresh()
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Computes the primaries' pixel positions first, then draws the edges red to green, blue to
    ''' green and blue to red.
    ''' </summary>
    Private Sub Draw_RGB_Triangle()
        Get_RGB_Type_Points()
        Try
            Dim x1 As Integer = RGBP1.X
            Dim y1 As Integer = RGBP1.Y
            Dim x2 As Integer = RGBP2.X
            Dim y2 As Integer = RGBP2.Y

            btgr.DrawLine(SStift, x1, y1, x2, y2)
            x1 = RGBP3.X
            y1 = RGBP3.Y
            btgr.DrawLine(SStift, x1, y1, x2, y2)
            x2 = RGBP1.X
            y2 = RGBP1.Y
            btgr.DrawLine(SStift, x1, y1, x2, y2)
        Catch ex As Exception
            WriteError("Sub DrawRGB", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps RGBType groups to the name of their white; the same grouping decides the target white
    ''' in CorrectPointValues, and unlisted types give D65.
    ''' </summary>
    Private Function GetRGBLightSource() As String
        Dim myType As Integer = MyParent._Color_Settings.RGBType
        If myType = 0 Or myType = 1 Or myType = 4 Or myType = 10 Or myType = 12 Or myType = 13 Then
            Return "D65"
        End If
        If myType = 2 Or myType = 3 Or myType = 5 Or myType = 6 Or myType = 7 Or myType = 8 Or myType = 11 Or myType = 14 Then
            Return "D50"
        End If
        If myType = 9 Then
            Return "C"
        End If
        Return "D65"
    End Function

    ''' <summary>
    ''' Returns the x, y of the named white for the current observer; an unknown name leaves 0, 0.
    ''' </summary>
    Private Function GetLightSourceValues(ByVal myLicht As String) As Double()
        Dim val(1) As Double
        Try
            val.Initialize()
            If myLicht = "A" Then
                If Is1964 Then
                    val(0) = 0.45117
                    val(1) = 0.40594
                Else
                    val(0) = 0.44758
                    val(1) = 0.40745
                End If
            End If
            If myLicht = "D65" Then
                If Is1964 Then
                    val(0) = 0.31381
                    val(1) = 0.33098
                Else
                    val(0) = 0.31272
                    val(1) = 0.32903
                End If
            End If
            If myLicht = "C" Then
                If Is1964 Then
                    val(0) = 0.31039
                    val(1) = 0.31905
                Else
                    val(0) = 0.31006
                    val(1) = 0.31616
                End If
            End If
            If myLicht = "D50" Then
                If Is1964 Then
                    val(0) = 0.34773
                    val(1) = 0.35952
                Else
                    val(0) = 0.34567
                    val(1) = 0.35851
                End If
            End If
            If myLicht = "D55" Then
                If Is1964 Then
                    val(0) = 0.33412
                    val(1) = 0.34877
                Else
                    val(0) = 0.33243
                    val(1) = 0.34744
                End If
            End If
            If myLicht = "D75" Then
                If Is1964 Then
                    val(0) = 0.29968
                    val(1) = 0.3174
                Else
                    val(0) = 0.29903
                    val(1) = 0.31488
                End If
            End If
            If myLicht = "E" Then
                val(0) = 0.33333
                val(1) = 0.33333
            End If
            If myLicht = "FL11" Then
                If Is1964 Then
                    val(0) = 0.3854
                    val(1) = 0.2434
                Else
                    val(0) = 0.3799
                    val(1) = 0.2419
                End If
            End If
        Catch ex As Exception
            WriteError("Function GetMessLicht, myLicht = " & myLicht, ex)
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Maps x, or u' in the 1976 view, to a pixel column: divide by the axis length 0.8, or 0.7,
    ''' scale by Breite and add the margin. With Breite 584, x 0.4 gives 0.5 × 584 + 5 = 297.
    ''' </summary>
    Private Function Xstr(ByVal X As Double) As Integer
        If rdbCIE1976.Checked Then
            X /= 0.7
        Else
            X /= 0.8
        End If

        Xstr = CInt((Breite * X + Margin_X))
    End Function
    ''' <summary>
    ''' Maps y or v' to a row counted down from the top. With Höhe 567, y 0.45 gives 0.5; CInt
    ''' rounds 283.5 to the even 284, so the row is 567 − 284 + 5 = 288.
    ''' </summary>
    Private Function Ystr(ByVal Y As Double) As Integer
        If rdbCIE1976.Checked Then
            Y /= 0.6
        Else
            Y /= 0.9
        End If
        Ystr = Höhe - CInt(Höhe * Y) + Margin_Y
    End Function

    ''' <summary>
    ''' Takes x, y or x, y, z; with two values z becomes 1 − x − y. Unless IsCorrected is set, the
    ''' point goes to XYZ at luminance MaxValY, through CorrectPointValues to the RGB white, and
    ''' back to chromaticity; the 1976 view then converts it to u', v'. On success the third value
    ''' is recomputed as 1 minus the first two; on error the input chromaticity comes back
    ''' unchanged.
    ''' </summary>
    Private Function CorrectPoint(ByVal kxyz() As Double, ByVal IsCorrected As Boolean) As Double()
        Dim xyz() As Double = New Double(2) {}
        Dim tmpKoord() As Double = New Double(2) {}
        xyz(0) = kxyz(0)
        xyz(1) = kxyz(1)
        If kxyz.GetUpperBound(0) = 1 Then
            xyz(2) = 1 - xyz(1) - xyz(0)
        Else
            xyz(2) = kxyz(2)
        End If
        Try
            'Koordinaten umrechnen
            If Not IsCorrected Then
                ' From_xyz_To_XYZ may replace a zero y in xyz with 1e-7 before dividing.
                tmpKoord = From_xyz_To_XYZ(xyz)
                tmpKoord = CorrectPointValues(tmpKoord)
                xyz = From_gXYZ_To_xyz(tmpKoord)
            End If
            If rdbCIE1976.Checked Then
                tmpKoord = MyParentForm.Farbrechner.xy_To_usvs(xyz(0), xyz(1))
                xyz(0) = tmpKoord(0)
                xyz(1) = tmpKoord(1)
            End If
            xyz(2) = 1 - xyz(0) - xyz(1)

        Catch ex As Exception
            WriteError("Function CorrectPoint, IsCorrected = " & IsCorrected.ToString(), ex)
            xyz(0) = kxyz(0)
            xyz(1) = kxyz(1)
            If kxyz.GetUpperBound(0) = 1 Then
                xyz(2) = 1 - xyz(1) - xyz(0)
            Else
                xyz(2) = kxyz(2)
            End If
        End Try
        Return xyz
    End Function

    ''' <summary>
    ''' Adapts X, Y, Z from the measurement illuminant Licht to the white of the RGB type through
    ''' the calculator's converters; when both are the same, the input array itself is returned.
    ''' Combinations without a branch, such as Licht 8 or an RGB type outside the lists, return the
    ''' -99 triple, which From_gXYZ_To_xyz turns into 0.3333 for each coordinate.
    ''' </summary>
    Private Function CorrectPointValues(ByVal V() As Double) As Double()
        Dim myTmpXYZ() As Double = New Double(2) {}
        myTmpXYZ(0) = -99
        myTmpXYZ(1) = -99
        myTmpXYZ(2) = -99

        Try
            'zu D65 umrechnen
            Dim myType As Integer = MyParent._Color_Settings.RGBType

            If myType = 0 Or myType = 1 Or myType = 4 Or myType = 10 Or myType = 12 Or myType = 13 Then '   --> D65
                If Licht = 0 Then myTmpXYZ = MyParentForm.Farbrechner.From_A_To_D65(V(0), V(1), V(2))
                If Licht = 1 Then myTmpXYZ = MyParentForm.Farbrechner.From_C_To_D65(V(0), V(1), V(2))
                If Licht = 2 Then myTmpXYZ = V
                If Licht = 3 Then myTmpXYZ = MyParentForm.Farbrechner.From_D50_To_D65(V(0), V(1), V(2))
                If Licht = 4 Then myTmpXYZ = MyParentForm.Farbrechner.From_D55_To_D65(V(0), V(1), V(2))
                If Licht = 5 Then myTmpXYZ = MyParentForm.Farbrechner.From_D75_To_D65(V(0), V(1), V(2))
                If Licht = 6 Then myTmpXYZ = MyParentForm.Farbrechner.From_E_To_D65(V(0), V(1), V(2))
            End If
            If myType = 2 Or myType = 3 Or myType = 5 Or myType = 6 Or myType = 7 Or myType = 8 Or myType = 11 Or myType = 14 Then '   --> D50
                If Licht = 0 Then myTmpXYZ = MyParentForm.Farbrechner.From_A_To_D50(V(0), V(1), V(2))
                If Licht = 3 Then myTmpXYZ = V
                If Licht = 2 Then myTmpXYZ = MyParentForm.Farbrechner.From_D65_To_D50(V(0), V(1), V(2))
                If Licht = 1 Then myTmpXYZ = MyParentForm.Farbrechner.From_C_To_D50(V(0), V(1), V(2))
                If Licht = 4 Then myTmpXYZ = MyParentForm.Farbrechner.From_D55_To_D50(V(0), V(1), V(2))
                If Licht = 5 Then myTmpXYZ = MyParentForm.Farbrechner.From_D75_To_D50(V(0), V(1), V(2))
                If Licht = 6 Then myTmpXYZ = MyParentForm.Farbrechner.From_E_To_D50(V(0), V(1), V(2))
            End If
            If myType = 9 Then '   --> C
                If Licht = 0 Then myTmpXYZ = MyParentForm.Farbrechner.From_A_To_C(V(0), V(1), V(2))
                If Licht = 1 Then myTmpXYZ = V
                If Licht = 2 Then myTmpXYZ = MyParentForm.Farbrechner.From_D65_To_C(V(0), V(1), V(2))
                If Licht = 3 Then myTmpXYZ = MyParentForm.Farbrechner.From_D50_To_C(V(0), V(1), V(2))
                If Licht = 4 Then myTmpXYZ = MyParentForm.Farbrechner.From_D55_To_C(V(0), V(1), V(2))
                If Licht = 5 Then myTmpXYZ = MyParentForm.Farbrechner.From_D75_To_C(V(0), V(1), V(2))
                If Licht = 6 Then myTmpXYZ = MyParentForm.Farbrechner.From_E_To_C(V(0), V(1), V(2))
            End If
            If myType = 15 Then '   --> E
                If Licht = 0 Then myTmpXYZ = MyParentForm.Farbrechner.From_A_To_E(V(0), V(1), V(2))
                If Licht = 1 Then myTmpXYZ = MyParentForm.Farbrechner.From_C_To_E(V(0), V(1), V(2))
                If Licht = 2 Then myTmpXYZ = MyParentForm.Farbrechner.From_D65_To_E(V(0), V(1), V(2))
                If Licht = 3 Then myTmpXYZ = MyParentForm.Farbrechner.From_D50_To_E(V(0), V(1), V(2))
                If Licht = 4 Then myTmpXYZ = MyParentForm.Farbrechner.From_D55_To_E(V(0), V(1), V(2))
                If Licht = 5 Then myTmpXYZ = MyParentForm.Farbrechner.From_D75_To_E(V(0), V(1), V(2))
                If Licht = 6 Then myTmpXYZ = V
            End If
        Catch ex As Exception
            WriteError("Function CorrectPointValues", ex)
            myTmpXYZ(0) = -99
            myTmpXYZ(1) = -99
            myTmpXYZ(2) = -99
        End Try

        Return myTmpXYZ
    End Function

    ''' <summary>
    ''' Sets the x, y of the red, green and blue primaries for the RGB type; an unlisted type leaves
    ''' all six at 0, so the triangle collapses to the origin. In the 1976 view each corner is
    ''' converted to u', v' before Xstr and Ystr map it to pixels.
    ''' </summary>
    Private Sub Get_RGB_Type_Points()
        Dim Rx As Double = 0.0
        Dim Gx As Double = 0.0
        Dim Bx As Double = 0.0
        Dim Ry As Double = 0.0
        Dim Gy As Double = 0.0
        Dim By As Double = 0.0

        Select Case MyParent._Color_Settings.RGBType
            Case 0
                Rx = 0.64 : Ry = 0.33
                Gx = 0.21 : Gy = 0.71
                Bx = 0.15 : By = 0.06
            Case 1
                Rx = 0.625 : Ry = 0.34
                Gx = 0.28 : Gy = 0.595
                Bx = 0.155 : By = 0.07
            Case 2
                Rx = 0.7347 : Ry = 0.2653
                Gx = 0.215 : Gy = 0.775
                Bx = 0.13 : By = 0.035
            Case 3
                Rx = 0.6888 : Ry = 0.3112
                Gx = 0.1986 : Gy = 0.7551
                Bx = 0.1265 : By = 0.0352
            Case 4
                Rx = 0.64 : Ry = 0.33
                Gx = 0.28 : Gy = 0.65
                Bx = 0.15 : By = 0.06
            Case 5
                Rx = 0.63 : Ry = 0.34
                Gx = 0.295 : Gy = 0.605
                Bx = 0.15 : By = 0.075
            Case 6
                Rx = 0.696 : Ry = 0.3
                Gx = 0.215 : Gy = 0.765
                Bx = 0.13 : By = 0.035
            Case 7
                Rx = 0.67 : Ry = 0.33
                Gx = 0.21 : Gy = 0.71
                Bx = 0.14 : By = 0.08
            Case 8
                Rx = 0.695 : Ry = 0.305
                Gx = 0.26 : Gy = 0.7
                Bx = 0.11 : By = 0.005
            Case 9
                Rx = 0.67 : Ry = 0.33
                Gx = 0.21 : Gy = 0.71
                Bx = 0.14 : By = 0.08
            Case 10
                Rx = 0.64 : Ry = 0.33
                Gx = 0.29 : Gy = 0.6
                Bx = 0.15 : By = 0.06
            Case 11
                Rx = 0.7347 : Ry = 0.2653
                Gx = 0.1596 : Gy = 0.8404
                Bx = 0.0366 : By = 0.0001
            Case 12
                Rx = 0.63 : Ry = 0.34
                Gx = 0.31 : Gy = 0.595
                Bx = 0.155 : By = 0.07
            Case 13
                Rx = 0.64 : Ry = 0.33
                Gx = 0.3 : Gy = 0.6
                Bx = 0.15 : By = 0.06
            Case 14
                Rx = 0.735 : Ry = 0.265
                Gx = 0.115 : Gy = 0.826
                Bx = 0.157 : By = 0.018
            Case 15
                Rx = 0.735 : Ry = 0.265
                Gx = 0.274 : Gy = 0.717
                Bx = 0.167 : By = 0.009
        End Select

        If rdbCIE1976.Checked Then
            Dim tmpCorr() As Double = MyParentForm.Farbrechner.xy_To_usvs(Rx, Ry)
            Rx = tmpCorr(0)
            Ry = tmpCorr(1)

            tmpCorr = MyParentForm.Farbrechner.xy_To_usvs(Gx, Gy)
            Gx = tmpCorr(0)
            Gy = tmpCorr(1)

            tmpCorr = MyParentForm.Farbrechner.xy_To_usvs(Bx, By)
            Bx = tmpCorr(0)
            By = tmpCorr(1)
        End If

        RGBP1.X = Xstr(Rx)
        RGBP1.Y = Ystr(Ry)
        RGBP2.X = Xstr(Gx)
        RGBP2.Y = Ystr(Gy)
        RGBP3.X = Xstr(Bx)
        RGBP3.Y = Ystr(By)
    End Sub


#End Region

#Region "Convert"

#Region "XYZ <--> Lab"

    ''' <summary>
    ''' Reads L, a, b from the text boxes, inverts the Lab formula to X, Y, Z on a 0 to 100 scale,
    ''' and derives Y, x, y. For L 50, a 0, b 0 and a white of 95.04, 100, 108.88, the value b is 66
    ''' / 116 = 0.5690, its cube 0.1842 gives Y 18.42, X 17.51 and Z 20.06, so x is 0.3127 and y is
    ''' 0.3290.
    ''' </summary>
    Friend Sub Lab_To_Yxy()
        Try
            Dim a, b, c As Double

            '   --> Lab Einstellen 
            Dim myTxt As String = txtL.Text.Trim.Replace(",", ".")
            Lab(0) = Val(myTxt)
            myTxt = txtA.Text.Trim.Replace(",", ".")
            Lab(1) = Val(myTxt)
            myTxt = txtB.Text.Trim.Replace(",", ".")
            Lab(2) = Val(myTxt)

            '   --> XYZ
            b = (Lab(0) + 16) / 116
            a = b + (Lab(1) / 500)
            c = b - (Lab(2) / 200)

            ' Above the threshold the cube branch applies; below it a linear branch is used. Y's
            ' white is fixed at 100, while X and Z use XYZn in the cube branch and NormXZ in the
            ' linear one.
            If b > 0.20689655172413793 Then
                XYZ(1) = 100 * b ^ 3
            Else
                XYZ(1) = (b - 0.13793103448275862) * 3 * 0.04280618311533888 * 100
            End If

            If a > 0.20689655172413793 Then
                XYZ(0) = XYZn(0) * a ^ 3
            Else
                XYZ(0) = (a - 0.13793103448275862) * 3 * 0.04280618311533888 * NormXZ(0)
            End If

            If c > 0.20689655172413793 Then
                XYZ(2) = XYZn(2) * c ^ 3
            Else
                XYZ(2) = (c - 0.13793103448275862) * 3 * 0.04280618311533888 * NormXZ(1)
            End If

            ' Negative results are clamped to zero. L 0 with a and b 0 gives X, Y and Z all zero,
            ' and the divisions that follow give NaN for x and y.
            If XYZ(0) < 0 Then XYZ(0) = 0
            If XYZ(1) < 0 Then XYZ(1) = 0
            If XYZ(2) < 0 Then XYZ(2) = 0

            '   -->Yxy
            Yxy(0) = XYZ(1)
            Yxy(1) = XYZ(0) / (XYZ(0) + XYZ(1) + XYZ(2))
            Yxy(2) = XYZ(1) / (XYZ(0) + XYZ(1) + XYZ(2))

            '   --> Einstellen
            IsSystem = True
            txtGY.Text = Yxy(0).ToString("##0.00", CI)
            txtX.Text = Yxy(1).ToString("0.0000", CI)
            txtY.Text = Yxy(2).ToString("0.0000", CI)

            If ShowDelta Then

                Dim tmpVal As Double = Yxy(0) - YxyNull(0)
                If tmpVal <> 0 Then
                    lblYNull.Text = tmpVal.ToString("##0.00", CI)
                Else
                    lblYNull.Text = String.Empty
                End If

                tmpVal = Yxy(1) - YxyNull(1)
                If tmpVal <> 0 Then
                    lblxNull.Text = tmpVal.ToString("0.0000", CI)
                Else
                    lblxNull.Text = String.Empty
                End If

                tmpVal = Yxy(2) - YxyNull(2)
                If tmpVal <> 0 Then
                    lblkyNull.Text = tmpVal.ToString("0.0000", CI)
                Else
                    lblkyNull.Text = String.Empty
                End If
            End If

            IsSystem = False

            '   --> FArbtafel
            DrawNew()

        Catch ex As Exception
            WriteError("Sub Lab_To_Yxy", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads Y, x, y from the text boxes and computes X = Y·x/y and Z = Y·(1 − x − y)/y, then Lab
    ''' against XYZn. With IsParent these values become the baseline for the delta labels, and delta
    ''' display is switched on. Y 18.42, x 0.3127, y 0.3290 gives X 17.51 and Z 20.06; y = 0 yields
    ''' infinite or NaN values rather than an exception.
    ''' </summary>
    Friend Sub Yxy_To_Lab(ByVal IsParent As Boolean)
        Try

            '   --> Yxy einstellen
            Dim myTxt As String = txtGY.Text.Trim.Replace(",", ".")
            Yxy(0) = Val(myTxt)
            myTxt = txtX.Text.Trim.Replace(",", ".")
            Yxy(1) = Val(myTxt)
            myTxt = txtY.Text.Trim.Replace(",", ".")
            Yxy(2) = Val(myTxt)

            If IsParent Then
                YxyNull(0) = Yxy(0)
                YxyNull(1) = Yxy(1)
                YxyNull(2) = Yxy(2)
                ShowDelta = True
            End If

            '   --> XYZ
            XYZ(1) = Yxy(0)
            XYZ(0) = XYZ(1) * Yxy(1) / Yxy(2)
            XYZ(2) = XYZ(1) * (1 - Yxy(1) - Yxy(2)) / Yxy(2)

            '   -->Lab
            Lab = From_XYZ_To_Lab(XYZ)
            If IsParent Then
                LabNull(0) = Lab(0)
                LabNull(1) = Lab(1)
                LabNull(2) = Lab(2)
            End If

            '   --> Einstellen
            IsSystem = True
            txtL.Text = Lab(0).ToString("##0.00", CI)
            txtA.Text = Lab(1).ToString("##0.00", CI)
            txtB.Text = Lab(2).ToString("##0.00", CI)

            If ShowDelta Then

                Dim tmpVal As Double = Lab(0) - LabNull(0)
                If tmpVal <> 0 Then
                    lblLNull.Text = tmpVal.ToString("##0.00", CI)
                Else
                    lblLNull.Text = String.Empty
                End If

                tmpVal = Lab(1) - LabNull(1)
                If tmpVal <> 0 Then
                    lblaNull.Text = tmpVal.ToString("##0.00", CI)
                Else
                    lblaNull.Text = String.Empty
                End If

                tmpVal = Lab(2) - LabNull(2)
                If tmpVal <> 0 Then
                    lblbNull.Text = tmpVal.ToString("##0.00", CI)
                Else
                    lblbNull.Text = String.Empty
                End If
            End If

            IsSystem = False

            '   --> Farbtafel
            DrawNew()

        Catch ex As Exception
            WriteError("Sub Yxy_To_Lab, IsParent = " & IsParent.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forward Lab function: the cube root above the threshold, a straight line below it. For
    ''' 0.1842 it gives 0.5690, undoing the inverse example in Lab_To_Yxy.
    ''' </summary>
    Private Function FormelLAB(ByVal A As Double) As Double
        Dim returnWert As Double = -9999
        Try
            If A > 0.0088564516 Then
                returnWert = A ^ (1 / 3)
            Else
                returnWert = 7.787 * A + 0.13793103448275862
            End If
        Catch ex As Exception
            WriteError("Function FormelLAB, A = " & A.ToString(CI), ex)
        End Try
        Return returnWert
    End Function

#End Region

#Region "Mouse --> XYZ --> RGB"

    ''' <summary>
    ''' Inverse of Xstr and Ystr, rounded to four places: with Breite 584, pixel 297 gives 0.8 ×
    ''' (297 − 5) / 584 = 0.4; z is 1 − x − y.
    ''' </summary>
    Private Function From_Mouse_Position_To_xyz(ByVal i As Integer, ByVal j As Integer) As Double()
        Dim tmpKoord(2) As Double
        tmpKoord.Initialize()
        Try
            tmpKoord(0) = Math.Round(0.8 * (CDbl(i) / CDbl(Breite) - Margin_X / Breite), 4)
            tmpKoord(1) = Math.Round(0.9 * (1 - CDbl(j) / CDbl(Höhe) + Margin_Y / Höhe), 4)
            tmpKoord(2) = 1 - tmpKoord(0) - tmpKoord(1)
        Catch ex As Exception
            WriteError("Function GetImagePosition, I = " & i.ToString(CI) & ", J = " & j.ToString(CI), ex)
            tmpKoord.Initialize()
        End Try
        Return tmpKoord
    End Function

    ''' <summary>
    ''' Same inverse for the 1976 axes, 0.7 wide and 0.6 high; the third value is 1 minus the other
    ''' two.
    ''' </summary>
    Private Function From_Mouse_Position_To_uvw(ByVal i As Integer, ByVal j As Integer) As Double()
        Dim tmpKoord(2) As Double
        tmpKoord.Initialize()
        Try
            tmpKoord(0) = Math.Round(0.7 * (CDbl(i) / CDbl(Breite) - Margin_X / Breite), 4)
            tmpKoord(1) = Math.Round(0.6 * (1 - CDbl(j) / CDbl(Höhe) + Margin_Y / Höhe), 4)
            tmpKoord(2) = 1 - tmpKoord(0) - tmpKoord(1)
        Catch ex As Exception
            WriteError("Function From_Mouse_Position_To_uvw, I = " & i.ToString(CI) & ", J = " & j.ToString(CI), ex)
            tmpKoord.Initialize()
        End Try
        Return tmpKoord
    End Function

    ''' <summary>
    ''' Point overloads that pass the coordinates through to the integer versions.
    ''' </summary>
    Private Function From_Mouse_Position_To_xyz(ByRef myPoint As Point) As Double()
        Return From_Mouse_Position_To_xyz(myPoint.X, myPoint.Y)
    End Function

    Private Function From_Mouse_Position_To_uvw(ByRef myPoint As Point) As Double()
        Return From_Mouse_Position_To_uvw(myPoint.X, myPoint.Y)
    End Function

    ''' <summary>
    ''' Delegates to the calculator; on an exception the result stays 0, 0, 0.
    ''' </summary>
    Private Function From_XYZ_To_RGB(ByRef myXYZ() As Double) As Int32()
        Dim myRGB(2) As Integer
        myRGB.Initialize()
        Try
            myRGB = MyParentForm.Farbrechner.XYZ_To_RGB(myXYZ)
        Catch ex As Exception
            WriteError("Function From_XYZ_To_RGB, myXYZ() = " & myXYZ.ToString, ex)
            myRGB.Initialize()
        End Try
        Return myRGB
    End Function

    ''' <summary>
    ''' Like Get_RGB_From_Pixel's 1976 path, but returns -99 in each channel on failure.
    ''' </summary>
    Private Function From_uvstrich_To_RGB(ByRef myUV() As Double) As Int32()
        Dim myRGB(2) As Integer
        myRGB.Initialize()
        Try
            Dim myUVS() As Double = From_uvstrich_To_Luv(myUV(0), myUV(1))
            Dim myXYZ() As Double = From_LUV_To_XYZ(myUVS(1), myUVS(2))
            myRGB = MyParentForm.Farbrechner.XYZ_To_RGB(myXYZ)
        Catch ex As Exception
            WriteError("Function From_uvstrich_To_RGB, myUV = " & myUV.ToString, ex)
            myRGB(0) = -99
            myRGB(1) = -99
            myRGB(2) = -99
        End Try
        Return myRGB
    End Function

    ''' <summary>
    ''' Lab from X, Y, Z relative to XYZn using FormelLAB: a from the X and Y ratios times 500, b
    ''' from the Y and Z ratios times 200, and L as 116 times the Y term minus 16. Each is rounded
    ''' to two places and L is kept within 0 to 100.
    ''' </summary>
    Private Function From_XYZ_To_Lab(ByRef myXYZ() As Double) As Double()

        Dim myLab(2) As Double
        myLab.Initialize()
        Try
            myLab(1) = FormelLAB(myXYZ(0) / XYZn(0))
            myLab(1) = 500 * (myLab(1) - FormelLAB(myXYZ(1) / XYZn(1)))

            '   --> Nachkommastellen abschneiden
            myLab(1) = Math.Round(myLab(1), 2)

            myLab(2) = FormelLAB(myXYZ(1) / XYZn(1))
            myLab(2) = 200 * (myLab(2) - FormelLAB(XYZ(2) / XYZn(2)))

            myLab(2) = Math.Round(myLab(2), 2)

            myLab(0) = 116 * FormelLAB(myXYZ(1) / XYZn(1)) - 16
            myLab(0) = Math.Round(myLab(0), 2)

            If myLab(0) > 100 Then myLab(0) = 100
            If myLab(0) < 0 Then myLab(0) = 0
        Catch ex As Exception
            WriteError("Function From_XYZ_To_Lab", ex)
        End Try
        Return myLab
    End Function

    ''' <summary>
    ''' Inverts Luv with the current Lab(0) as L: Y comes from L, the white's u', v' from XYZn, and
    ''' X and Z solve the two linear relations given by U and V. Results are scaled to 0 to 100 and
    ''' rounded to two places.
    ''' </summary>
    Private Function From_LUV_To_XYZ(ByVal U As Double, ByVal V As Double) As Double()
        '   --> [X,Y,Z]
        Dim myXYZ(2) As Double
        Try
            myXYZ.Initialize()

            If Lab(0) > 0.0088564516 Then
                myXYZ(1) = ((Lab(0) + 16) / 116) ^ 3
            Else
                myXYZ(1) = Lab(0) / 903.3
            End If

            Dim uss As Double = 4 * XYZn(0) / (XYZn(0) + 15 * XYZn(1) + 3 * XYZn(2))
            Dim vss As Double = 9 * XYZn(1) / (XYZn(0) + 15 * XYZn(1) + 3 * XYZn(2))


            Dim a As Double = ((52 * Lab(0) / (U + 13 * Lab(0) * uss) - 1) / 3)
            Dim b As Double = -5 * myXYZ(1)
            Dim c As Double = -(1) / 3
            Dim d As Double = myXYZ(1) * (39 * Lab(0) / (V + 13 * Lab(0) * vss) - 5)

            myXYZ(0) = (d - b) / (a - c)
            myXYZ(2) = myXYZ(0) * a + b

            myXYZ(0) *= 100
            myXYZ(1) *= 100
            myXYZ(2) *= 100

            myXYZ(0) = Math.Round(myXYZ(0), 2)
            myXYZ(1) = Math.Round(myXYZ(1), 2)
            myXYZ(2) = Math.Round(myXYZ(2), 2)

        Catch ex As Exception
            WriteError("Function From_LUV_To_XYZ, U = " & U.ToString(CI) & ", V = " & V.ToString(CI), ex)
        End Try

        Return myXYZ
    End Function

    ''' <summary>
    ''' Computes u* = 13·L·(u' − u'n) and v* = 13·L·(v' − v'n) with L from Lab(0), so the 1976 fill
    ''' and readout change with the current lightness. For a white of 95.04, 100, 108.88 the
    ''' denominator is 1921.68, giving u'n 0.1978 and v'n 0.4683.
    ''' </summary>
    Private Function From_uvstrich_To_Luv(ByVal us As Double, ByVal vs As Double) As Double()
        Dim myLuv(2) As Double
        Try
            myLuv.Initialize()
            Dim uss As Double = 4 * XYZn(0) / (XYZn(0) + 15 * XYZn(1) + 3 * XYZn(2))
            Dim vss As Double = 9 * XYZn(1) / (XYZn(0) + 15 * XYZn(1) + 3 * XYZn(2))

            myLuv(0) = Lab(0)
            myLuv(1) = 13 * myLuv(0) * (us - uss)
            myLuv(2) = 13 * myLuv(0) * (vs - vss)

            myLuv(1) = Math.Round(myLuv(1), 2)
            myLuv(2) = Math.Round(myLuv(2), 2)
        Catch ex As Exception
            WriteError("Function From_uvstrich_To_Luv, us = " & us.ToString(CI) & ", vs = " & vs.ToString(CI), ex)
        End Try

        Return myLuv
    End Function

    ''' <summary>
    ''' Scales chromaticity to tristimulus values with Y fixed at MaxValY: X = x·Y/y and Z = z·Y/y,
    ''' rounded. MaxValY 100 with x 0.3127, y 0.3290, z 0.3583 gives X 95.05 and Z 108.91. A zero y
    ''' is replaced with 1e-7 in the caller's own array, because array elements are shared with the
    ''' caller.
    ''' </summary>
    Private Function From_xyz_To_XYZ(ByVal mxyz() As Double) As Double()
        Dim myXYZ() As Double = New Double(2) {}
        myXYZ.Initialize()
        Try
            If mxyz(1) = 0 Then mxyz(1) = 0.0000001
            myXYZ(0) = Math.Round(mxyz(0) * MaxValY / mxyz(1), 2)
            myXYZ(2) = Math.Round(mxyz(2) * MaxValY / mxyz(1), 2)
            myXYZ(1) = MaxValY
        Catch ex As Exception
            WriteError("Function From_xyz_To_XYZ, mxyz = " & mxyz.ToString, ex)
        End Try
        Return myXYZ
    End Function

    ''' <summary>
    ''' Divides each component by the sum and rounds to four places.
    ''' </summary>
    Private Function From_gXYZ_To_xyz(ByVal mxyz() As Double) As Double()
        Dim myXYZ() As Double = New Double(2) {}
        myXYZ.Initialize()
        Try
            myXYZ(0) = Math.Round(mxyz(0) / (mxyz(0) + mxyz(1) + mxyz(2)), 4)
            myXYZ(1) = Math.Round(mxyz(1) / (mxyz(0) + mxyz(1) + mxyz(2)), 4)
            myXYZ(2) = Math.Round(mxyz(2) / (mxyz(0) + mxyz(1) + mxyz(2)), 4)
        Catch ex As Exception
            WriteError("Function From_gXYZ_To_xyz, mxyz = " & mxyz.ToString, ex)
        End Try
        Return myXYZ
    End Function

#End Region

#End Region

#Region "Close and print"

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


#Region "Printing"

    ''' <summary>
    ''' Resets the page counter before printing.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Seite = 0
        Print_Document()
    End Sub

    ''' <summary>
    ''' Holding Ctrl while clicking asks the print dialog for a preview; a Cancel or Abort result
    ''' ends without printing.
    ''' </summary>
    Private Sub Print_Document()
        Try
            Dim ShowPreview As Boolean = False
            If Control.ModifierKeys = Keys.Control Then
                ShowPreview = True
            End If

            Using PrintDialog1 As New clsPrintDialog(False, "CIE Standard Color Chart", ShowPreview)

                PrintDialog1.SetMyParent = MyParent

                PrintDialog1.Print_Document = PrintDocument1
                Dim result As DialogResult = PrintDialog1.Print_Result
                If result = Windows.Forms.DialogResult.Cancel Or result = Windows.Forms.DialogResult.Abort Then
                    Exit Sub

                Else
                    Seite = 0
                    PrintDocument1.Print()
                End If
            End Using
        Catch ex As Exception
            WriteError("Sub Print_Document", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page counter so the next job starts at page 1.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        Seite = 0
    End Sub

    ''' <summary>
    ''' Draws page 1 only. The parent prepares the header and returns the top-left position, the
    ''' chart goes 40 pixels right and 60 down from it at the picture's own pixel size, and
    ''' HasMorePages is cleared. The protocol language is set for the page and the form language is
    ''' restored afterwards, also after a caught error.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim ImageRect As Rectangle = Nothing
        Try

            Try
                PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmAnzeige", "Me.Text")
                PrintDocument1.DefaultPageSettings.Margins.Top = 0
                PrintDocument1.DefaultPageSettings.Margins.Left = 0
                PrintDocument1.DefaultPageSettings.Margins.Right = 725
                PrintDocument1.DefaultPageSettings.Landscape = False
                PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False
                MyParent.SetProtocolLanguage()

                Using myBrush1 As New SolidBrush(Color.Black)
                    Dim tmpLeftMargin As Double = 0.0
                    Dim tmpTopMargin As Double = 0.0
                    Dim Img_Width As Integer = CInt(787 * MyParent._Customer.ImageSize / 100.0#)
                    Dim Img_Height As Integer = CInt(MyParent._Customer.Image.Height / MyParent._Customer.Image.Width * 787 * MyParent._Customer.ImageSize / 100.0#)

                    Seite += 1
                    If Seite = 1 Then
                        Dim myCoord() As Double
                        ' UseGUID selects the PreparePrintA overload with the extra name argument.
                        If MyParent._Printer.UseGUID Then
                            myCoord = MyParent.PreparePrintA(PrintDocument1, e, "Color Measurement", "Normfarbtafel", Seite, 1, MyParent._lang.GetLangVal("frmNormfarbtafel", "Title"), True)
                        Else
                            myCoord = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, Seite, 1, MyParent._lang.GetLangVal("frmNormfarbtafel", "Title"), True)
                        End If


                        tmpLeftMargin = CSng(myCoord(0))
                        tmpTopMargin = CSng(myCoord(1))

                        'Software Infos oberer Bildrand 
                        tmpLeftMargin += 40
                        tmpTopMargin += 60
                        Img_Width = PictureBox1.Image.Width
                        Img_Height = PictureBox1.Image.Height

                        ImageRect = New Rectangle(CInt(tmpLeftMargin), CInt(tmpTopMargin), Img_Width, Img_Height)

                        MyParent.ScaleImage(e.Graphics, PictureBox1.Image, ImageRect)

                        e.HasMorePages = False
                    End If
                End Using

            Catch ex As Exception
                WriteError("Sub PrintDocument1_PrintPage", ex)
                e.HasMorePages = False
            End Try
        Finally
            ImageRect = Nothing
        End Try
        MyParent.SetFormLanguage()
    End Sub

#End Region

#End Region

#Region "Formevents"

    ''' <summary>
    ''' L, a and b boxes convert Lab to Yxy; each passes its own baseline and number format for the
    ''' delta label.
    ''' </summary>
    Private Sub txtL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL.TextChanged
        Text_Changed(txtL, lblLNull, LabNull(0), "##0.00", True)
    End Sub

    Private Sub txtA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtA.TextChanged
        Text_Changed(txtA, lblaNull, LabNull(1), "##0.00", True)
    End Sub

    Private Sub txtB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtB.TextChanged
        Text_Changed(txtB, lblbNull, LabNull(2), "##0.00", True)
    End Sub

    ''' <summary>
    ''' Y, x and y boxes convert Yxy to Lab, using the YxyNull baselines.
    ''' </summary>
    Private Sub txtGY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGY.TextChanged
        Text_Changed(txtGY, lblYNull, YxyNull(0), "##0.00", False)
    End Sub

    Private Sub txtX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtX.TextChanged
        Text_Changed(txtX, lblxNull, YxyNull(1), "0.0000", False)
    End Sub

    Private Sub txtY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtY.TextChanged
        Text_Changed(txtY, lblkyNull, YxyNull(2), "0.0000", False)
    End Sub

    ''' <summary>
    ''' Clamps the typed value for the box, writing the limit back under IsSystem, updates the delta
    ''' label from NewVal minus the baseline passed in, then runs the conversion. The conversion
    ''' rereads all three text boxes, so the clamped text, not NewVal, is what gets converted.
    ''' </summary>
    Private Sub Text_Changed(ByRef txtBox As TextBox, ByRef lblLabel As Label, ByVal value As Double, ByVal strFormat As String, ByVal LabToYxy As Boolean)
        Try
            If IsSystem Or IsLoad Then Exit Sub

            Dim NewValue As String = txtBox.Text.Replace(",", ".")
            Dim NewVal As Double = Val(NewValue)

            ' Set before any text is written back so this handler is not re-entered; it is cleared
            ' at the end, outside the Try, so an error does not leave it set.
            IsSystem = True
            Select Case txtBox.Name
                Case "txtGY"
                    If NewVal > 100 Then
                        NewVal = 100
                        txtGY.Text = "100"
                    End If

                    If NewVal < 0 Then
                        NewVal = 0
                        txtGY.Text = "0"
                    End If

                Case "txtX"
                    If NewVal < 0 Then
                        NewVal = 0
                        txtX.Text = "0"
                    End If

                Case "txtY"
                    If NewVal < 0 Then
                        NewVal = 0
                        txtY.Text = "0"
                    End If

                Case "txtL"
                    If NewVal > 100 Then
                        NewVal = 100
                        txtL.Text = "100"
                    End If
                    If NewVal < 0 Then
                        NewVal = 0
                        txtL.Text = "0"
                    End If

                Case "txtA"
                    If NewVal > 145 Then
                        NewVal = 140
                        txtA.Text = "130"
                    End If
                    If NewVal < -145 Then
                        NewVal = -140
                        txtA.Text = "-130"
                    End If

                Case "txtB"
                    If NewVal > 145 Then
                        NewVal = 140
                        txtB.Text = "130"
                    End If
                    If NewVal < -145 Then
                        NewVal = -140
                        txtB.Text = "-130"
                    End If
            End Select

            If ShowDelta Then

                Dim tmpVal As Double = NewVal - value
                If tmpVal <> 0 Then
                    lblLabel.Text = tmpVal.ToString(strFormat, CI)
                Else
                    lblLabel.Text = String.Empty
                End If
            End If

            If LabToYxy Then
                Lab_To_Yxy()
            Else
                Yxy_To_Lab(False)
            End If
        Catch ex As Exception
            WriteError("Sub Text_Changed, Text = " & txtBox.Text & ", Label = " & lblLabel.Text & ", Value = " & value.ToString(CI), ex)
        End Try
        IsSystem = False
    End Sub

#Region "Checkstate change "


    ''' <summary>
    ''' Plots the chromaticity for every kelvin from 1000 to 25000 as single pixels in the shown
    ''' image, with crosses every 500 K from 2000 to 8000 and labels alternating right and left. x
    ''' is a cubic in 1/T split at 4000 K, and y is a cubic in x split at 2222 K and 4000 K. The
    ''' curve is not in bmp2, so unchecking, or any later DrawNew, repaints the chart without it.
    ''' </summary>
    Private Sub chkPlanck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPlanck.CheckedChanged
        Dim Img As Bitmap = Nothing
        Try
            If chkPlanck.Checked Then

                Dim x, y, u, v As Double
                Dim IntX, Inty As Integer
                u = 0
                v = 0
                IntX = 0
                Inty = 0

                Img = DirectCast(PictureBox1.Image, System.Drawing.Bitmap)
                For T As Integer = 1000 To 25000
                    'X-Werte berechnen
                    If T < 4000 Then
                        x = -(2.6612390000000003E+8) / (T ^ 3) - (234358 / T ^ 2) + (877.6956 / T) + 0.17991
                    Else
                        x = -(3.0258469E+9) / (T ^ 3) + (2.1070379E+6) / (T ^ 2) + (222.63469999999998 / T) + 0.24039
                    End If

                    'Y-Werte berechnen
                    If T < 2222 Then y = (-1.1063814 * x ^ 3) - (1.3481102 * x ^ 2) + (2.18555832 * x) - 0.20219683
                    If T >= 2222 And T < 4000 Then y = (-0.9549476 * x ^ 3) - (1.37418593 * x ^ 2) + (2.09137015 * x) - 0.16748867
                    If T >= 4000 Then y = (3.081758 * x ^ 3) - (5.8733867 * x ^ 2) + (3.75112997 * x) - 0.37001483

                    If rdbCIE1976.Checked Then
                        Dim tmpKoord() As Double = MyParentForm.Farbrechner.xy_To_usvs(x, y)
                        u = tmpKoord(0)
                        v = tmpKoord(1)
                    Else
                        u = x
                        v = y
                    End If

                    IntX = Xstr(u)
                    Inty = Ystr(v)

                    ' A point outside the bitmap makes SetPixel throw, which ends the loop through
                    ' the catch.
                    Img.SetPixel(IntX, Inty, Color.Black)
                    If T = 2000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("2000 K", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 2500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("2500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 3000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("3000 K", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 3500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("3500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 4000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("4000", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 4500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("4500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 5000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("5000 K", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 5500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("5500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 6000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("6000 K", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 6500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("6500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 7000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("7000 K", Font8, Brushes.Black, IntX + 2, Inty + 1)
                    End If

                    If T = 7500 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                        btgr.DrawString("7500 K", Font8, Brushes.Black, IntX - 40, Inty - 15)
                    End If

                    If T = 8000 Then
                        btgr.DrawLine(SStift, IntX - 3, Inty - 3, IntX + 3, Inty + 3)
                        btgr.DrawLine(SStift, IntX - 3, Inty + 3, IntX + 3, Inty - 3)
                    End If

                Next T

                PictureBox1.Refresh()
            Else
                DrawNew()
            End If
        Catch ex As Exception
            WriteError("Sub chkPlanck_CheckedChanged", ex)
        Finally
            Img = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the measurement layer for all or one measurement unless the change came from code.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        If Not IsSystem Then
            DrawNew()
        End If
    End Sub

    ''' <summary>
    ''' chkAll is cleared under IsSystem so its own handler does not redraw, and then a single
    ''' DrawNew follows.
    ''' </summary>
    Private Sub lstSamples_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSamples.SelectedIndexChanged
        If IsSystem Then Exit Sub
        If lstSamples.SelectedIndex > -1 Then
            IsSystem = True
            chkAll.Checked = False
            IsSystem = False
            DrawNew()
        End If
    End Sub

    ''' <summary>
    ''' Both radio handlers fire on a switch, and only the newly checked one rebuilds. The Planck
    ''' curve is unchecked first because Draw does not include it.
    ''' </summary>
    Private Sub rdbCIE1976_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbCIE1976.CheckedChanged
        If rdbCIE1976.Checked Then
            chkPlanck.Checked = False
            Draw()
        End If

    End Sub

    Private Sub rdbCIE1931_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbCIE1931.CheckedChanged
        If rdbCIE1931.Checked Then
            chkPlanck.Checked = False
            Draw()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Replaces a typed comma, character 44, with a period, 46, so that Val reads the decimals.
    ''' </summary>
    Private Sub txtY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtY.KeyPress, txtX.KeyPress, txtGY.KeyPress
        If IsSystem Or IsLoad Then Exit Sub
        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)
        End If
    End Sub

    Private Sub txtl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtL.KeyPress, txtB.KeyPress, txtA.KeyPress
        If IsSystem Or IsLoad Then Exit Sub
        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)
        End If
    End Sub

    Private Sub CtrUpandDown1_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown1.evDown
        CtrUpandDown1Events(-1)
    End Sub

    Private Sub CtrUpandDown1_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown1.evUp
        CtrUpandDown1Events(1)
    End Sub

    ''' <summary>
    ''' Steps Y by 1 and keeps it within 0 to 100, so 99.5 stepped up becomes 100. The text is
    ''' written under IsSystem, and Yxy_To_Lab then rereads all three boxes.
    ''' </summary>
    Private Sub CtrUpandDown1Events(ByVal Increment As Integer)
        Try
            Yxy(0) += Increment
            If Yxy(0) < 0 Then Yxy(0) = 0
            If Yxy(0) > 100 Then Yxy(0) = 100

            If ShowDelta Then
                Dim Deltawert As Double = (Yxy(0) - YxyNull(0))
                If Deltawert <> 0 Then
                    lblYNull.Text = Deltawert.ToString("##0.00", CI)
                Else
                    lblYNull.Text = String.Empty
                End If
            End If

            IsSystem = True
            Me.txtGY.Text = Yxy(0).ToString("##0.00", CI)
            IsSystem = False
            Yxy_To_Lab(False)
        Catch ex As Exception
            WriteError("Sub CtrUpandDown1Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    Private Sub CtrUpandDown2_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown2.evDown
        CtrUpandDown2Events(-0.01)
    End Sub

    Private Sub CtrUpandDown2_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown2.evUp
        CtrUpandDown2Events(0.01)
    End Sub

    ''' <summary>
    ''' Steps x by 0.01 within 0 to 1; 0.3127 stepped up shows as 0.3227 in the four-place format
    ''' before Yxy_To_Lab rereads it.
    ''' </summary>
    Private Sub CtrUpandDown2Events(ByVal Increment As Double)
        Try
            Yxy(1) += Increment
            If Yxy(1) < 0 Then Yxy(1) = 0
            If Yxy(1) > 1 Then Yxy(1) = 1

            If ShowDelta Then
                Dim Deltawert As Double = (Yxy(1) - YxyNull(1))
                If Deltawert <> 0 Then
                    lblxNull.Text = Deltawert.ToString("0.0000", CI)
                Else
                    lblxNull.Text = String.Empty
                End If
            End If

            IsSystem = True
            Me.txtX.Text = Yxy(1).ToString("0.0000", CI)
            IsSystem = False
            Yxy_To_Lab(False)
        Catch ex As Exception
            WriteError("Sub CtrUpandDown2Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    Private Sub CtrUpandDown3_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown3.evDown
        CtrUpandDown3Events(-0.01)
    End Sub

    Private Sub CtrUpandDown3_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown3.evUp
        CtrUpandDown3Events(0.01)
    End Sub

    ''' <summary>
    ''' Steps y by 0.01 within 0 to 1, then converts as the x control does.
    ''' </summary>
    Private Sub CtrUpandDown3Events(ByVal Increment As Double)
        Try
            Yxy(2) += Increment

            If Yxy(2) < 0 Then Yxy(2) = 0
            If Yxy(2) > 1 Then Yxy(2) = 1

            If ShowDelta Then
                Dim Deltawert As Double = (Yxy(2) - YxyNull(2))
                If Deltawert <> 0 Then
                    lblkyNull.Text = Deltawert.ToString("0.0000", CI)
                Else
                    lblkyNull.Text = String.Empty
                End If
            End If


            IsSystem = True
            Me.txtY.Text = Yxy(2).ToString("0.0000", CI)
            IsSystem = False
            Yxy_To_Lab(False)
        Catch ex As Exception
            WriteError("Sub CtrUpandDown3Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    Private Sub CtrUpandDown4_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown4.evDown
        CtrUpandDown4Events(-1)
    End Sub

    Private Sub CtrUpandDown4_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown4.evUp
        CtrUpandDown4Events(1)
    End Sub

    ''' <summary>
    ''' Steps L by 1 within 0 to 100, then Lab_To_Yxy rereads the L, a and b boxes.
    ''' </summary>
    Private Sub CtrUpandDown4Events(ByVal Increment As Integer)
        Try
            Lab(0) += Increment
            If Lab(0) < 0 Then Lab(0) = 0
            If Lab(0) > 100 Then Lab(0) = 100

            If ShowDelta Then

                Dim Deltawert As Double = (Lab(0) - LabNull(0))
                If Deltawert <> 0 Then
                    lblLNull.Text = Deltawert.ToString("##0.00", CI)
                Else
                    lblLNull.Text = String.Empty
                End If
            End If

            IsSystem = True
            Me.txtL.Text = Lab(0).ToString("##0.00", CI)
            IsSystem = False
            Lab_To_Yxy()
        Catch ex As Exception
            WriteError("Sub CtrUpandDown4Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    Private Sub CtrUpandDown5_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown5.evDown
        CtrUpandDown5Events(-1)
    End Sub

    Private Sub CtrUpandDown5_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown5.evUp
        CtrUpandDown5Events(1)
    End Sub

    ''' <summary>
    ''' Steps a by 1 within −130 to 130 before converting.
    ''' </summary>
    Private Sub CtrUpandDown5Events(ByVal Increment As Integer)
        Try
            Lab(1) += Increment
            If Lab(1) < -130 Then Lab(1) = -130
            If Lab(1) > 130 Then Lab(1) = 130

            If ShowDelta Then
                Dim Deltawert As Double = (Lab(1) - LabNull(1))
                If Deltawert <> 0 Then
                    lblaNull.Text = Deltawert.ToString("##0.00", CI)
                Else
                    lblaNull.Text = String.Empty
                End If
            End If

            IsSystem = True
            Me.txtA.Text = Lab(1).ToString("##0.00", CI)
            IsSystem = False
            Lab_To_Yxy()
        Catch ex As Exception
            WriteError("Sub CtrUpandDown5Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    Private Sub CtrUpandDown6_evDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown6.evDown
        CtrUpandDown6Events(-1)
    End Sub

    Private Sub CtrUpandDown6_evUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntrUpDown6.evUp
        CtrUpandDown6Events(1)
    End Sub

    ''' <summary>
    ''' Steps b by 1 within −130 to 130 before converting.
    ''' </summary>
    Private Sub CtrUpandDown6Events(ByVal Increment As Integer)
        Try
            Lab(2) += Increment
            If Lab(2) < -130 Then Lab(2) = -130
            If Lab(2) > 130 Then Lab(2) = 130

            If ShowDelta Then
                Dim deltaWert As Double = Lab(2) - LabNull(2)
                If deltaWert <> 0.0 Then
                    lblbNull.Text = deltaWert.ToString("##0.00", CI)
                Else
                    lblbNull.Text = String.Empty
                End If
            End If

            IsSystem = True
            Me.txtB.Text = Lab(2).ToString("##0.00", CI)
            IsSystem = False
            Lab_To_Yxy()
        Catch ex As Exception
            WriteError("Sub CtrUpandDown6Events, Increment = " & Increment.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chart coordinate under the mouse and its RGB in the title bar, using the same
    ''' pixel-to-colour path as FillColor; in the 1976 view the colour also depends on the current
    ''' Lab(0).
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            Dim tmpRGB() As Integer = Nothing
            Dim tmpXYZ() As Double = Nothing
            Dim tmpText As String = String.Empty
            If rdbCIE1976.Checked Then
                Dim uv() As Double = From_Mouse_Position_To_uvw(e.X, e.Y)
                Dim uvs() As Double = From_uvstrich_To_Luv(uv(0), uv(1))
                tmpXYZ = From_LUV_To_XYZ(uvs(1), uvs(2))
                tmpText = " u': " & uv(0).ToString("0.0000", CI) & "  v': " & uv(1).ToString("0.0000", CI) & "  w': " & uv(2).ToString("0.0000", CI)
            Else
                Dim tmpxy() As Double = From_Mouse_Position_To_xyz(e.X, e.Y)
                tmpXYZ = From_xyz_To_XYZ(tmpxy)
                tmpText = " x: " & tmpxy(0).ToString("0.0000", CI) & "  y: " & tmpxy(1).ToString("0.0000", CI) & "  z: " & tmpxy(2).ToString("0.0000", CI)
            End If
            tmpRGB = From_XYZ_To_RGB(tmpXYZ)

            tmpText &= " ,  RGB: " & tmpRGB(0).ToString(CI) & " / " & tmpRGB(1).ToString(CI) & " / " & tmpRGB(2).ToString(CI)

            Me.Text = tmpText
            PictureBox1.Refresh()
        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseMove", ex)
        End Try
    End Sub

#End Region

End Class
