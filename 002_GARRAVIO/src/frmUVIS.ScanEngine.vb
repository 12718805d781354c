Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Nullscan *** "

    ''' <summary>
    ''' Raw values of the last zero scan (blank) on the 0.1 nm grid. Every sample scan is
    ''' referred to them until a new zero scan is measured.
    ''' </summary>
    Private NullScanX() As Double
    Private NullScanWerte() As Double

#End Region

#Region " *** Scans anlegen, zeichnen, verknüpfen *** "

    ''' <summary>
    ''' Appends a scan to _Scans and makes it the present scan. Titel becomes the experiment title,
    ''' ProbenName the sample name. Lampentest above -99 marks a lamp line (device test).
    ''' Without HatFarbe the scan gets the next colour of Scancolor. The scan window's list is
    ''' refreshed; drawing is left to the caller (DrawScan).
    ''' </summary>
    Friend Sub CreateScan(ByVal X() As Double, ByVal Y() As Double, ByVal Titel As String, ByVal ProbenName As String,
                          ByVal Hash As String, ByVal Lampentest As Integer, ByVal Detektor As String,
                          ByVal HatFarbe As Boolean, ByVal Farbe As Color)
        Try
            If X Is Nothing OrElse Y Is Nothing Then Exit Sub
            Dim Anzahl As Integer = Math.Min(X.Length, Y.Length)
            If Anzahl < 1 Then Exit Sub

            Dim Neu As New Scan
            With Neu
                .Count = Anzahl
                ReDim .XPoint(Anzahl - 1), .EPoint(Anzahl - 1), .TPoint(Anzahl - 1)
                ReDim .GPoint(Anzahl - 1), .TGPoint(Anzahl - 1), .ZPoint(Anzahl - 1)
                For i As Integer = 0 To Anzahl - 1
                    .XPoint(i) = X(i)
                    .EPoint(i) = Y(i)
                    ' Transmission in percent: A = 1 gives 10 %.
                    .TPoint(i) = Math.Round(100 / 10 ^ Y(i), 3)
                    .GPoint(i) = Y(i)
                    .TGPoint(i) = .TPoint(i)
                Next

                ' One empty label (Height 0) marks a scan that has no labels yet
                ' (WriteLabelExtern, WriteLabel); saving writes its font, and it is no peak label.
                ReDim .Labels(0)
                .Labels(0).Font = New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Point)
                .Labels(0).PeakIndex = -99
                ReDim .ZeroLinePoints.X(1), .ZeroLinePoints.Y(1)

                .ExperimentTitle = If(Titel, String.Empty)
                .SampleName = If(ProbenName, String.Empty)
                .GeneralExperimentTitle = String.Empty
                .SampleID = String.Empty
                .SampleComments = String.Empty
                .SampleAmount = String.Empty
                .Report = String.Empty
                .PresentFileName = String.Empty
                .OriginalFileName = String.Empty
                .Modified = String.Empty
                .extern_abzisse_unit = String.Empty
                .extern_ordinate_unit = String.Empty
                .GUID = "---"
                .ParentScan = "-1"
                .HashCode = If(Hash, String.Empty)
                .DetectorName = If(Detektor, String.Empty)
                .Company = If(_MN_User.Company_Name, String.Empty)
                .Owner = .Company
                .LOperator = If(_MN_User.User_Name, String.Empty)
                .Software_Version = Application.ProductVersion

                .IsLampLine = (Lampentest > -99)
                If HatFarbe Then
                    .DrawColor = Farbe
                ElseIf Scancolor IsNot Nothing AndAlso Scancolor.Length > 0 Then
                    .DrawColor = Scancolor(Get_Scans_Length Mod Scancolor.Length)
                Else
                    .DrawColor = Color.Black
                End If

                ' Milliseconds, as the scan series read them (difference / 1000 = seconds).
                .TimeStamp = Environment.TickCount
                .DateStamp = DateTime.Now

                .Smooth = -99
                .Smooth_Factor = 1.5
                .Y_Multiplicator = 1.0
                .ScalingFactor = 1.0
                .peak_min_height = 0.1
                .peak_de = 0.02
                .peak_edge = 0.001
                .Peak_marks = -99
                .Valley_marks = -99
                .Peak_Descriptions = True
                If _tData.ScanGrid_X Then .Grid_X = 100 Else .Grid_X = -99
                If _tData.ScanGrid_Y Then .Grid_Y = 100 Else .Grid_Y = -99
                .X_Resolution = 10
            End With

            If _Scans Is Nothing Then
                ReDim _Scans(0)
            Else
                ReDim Preserve _Scans(_Scans.Length)
            End If
            _Scans(_Scans.GetUpperBound(0)) = Neu
            _Scan_Values.PresentScan = _Scans.GetUpperBound(0)
            _Scan_Values.AnzahlScans = _Scans.Length

            ' The smoothing needs 2 * Mitteln + 1 points.
            If Neu.Count > 2 * Mitteln Then Glaetten()

            ' The list selection that follows must not draw; DrawScan does.
            _Scan_Settings.Is_New_Scan = True
            If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then _Scan_Fenster.SetScanList()

            CheckButtons()

            ToolStripStatusLabel8.Text = _lang.GetLangVal("General", "ZScan") & " : " & Get_Scans_Length.ToString(CI)
            ToolStripStatusLabel9.Text = _lang.GetLangVal("General", "AScan") & " : " & (_Scan_Values.PresentScan + 1).ToString(CI)

        Catch ex As Exception
            WriteError("Sub CreateScan, Titel = " & Titel & ", ProbenName = " & ProbenName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the scans into the scan window through _PDraw; the window is opened when it is
    ''' not. Modus is always 1 (the scan window). A Lampentest above -99 is kept as the last lamp
    ''' test, which decides the axis title of lamp lines. The present scan is smoothed again
    ''' first, as its smoothing factor may have changed.
    ''' </summary>
    Friend Sub DrawScan(ByVal Modus As Integer, ByVal Lampentest As Integer)
        Try
            If Lampentest > -99 Then _Messungen.LetzterLampentest = Lampentest
            If Get_Scans_Length = 0 OrElse _Scan_Values.PresentScan < 0 Then Exit Sub

            If _Scan_Fenster Is Nothing OrElse _Scan_Fenster.IsDisposed Then OpenScanWindow()

            With _Scans(_Scan_Values.PresentScan)
                If .Smooth > 0 AndAlso .Count > 2 * Mitteln Then Glaetten()
            End With

            _PDraw.GetMaxValues()
            _Scan_Fenster.PictureBox1.Refresh()

        Catch ex As Exception
            WriteError("Sub DrawScan, Modus = " & Modus.ToString(CI) & ", Lampentest = " & Lampentest.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the scan window as child window (or brings it to the front) and hands its picture
    ''' box to the drawing (_Draw_Settings.Image).
    ''' </summary>
    Private Sub OpenScanWindow()
        Try
            If _Scan_Fenster IsNot Nothing AndAlso Not _Scan_Fenster.IsDisposed Then
                _Scan_Fenster.BringToFront()
                Exit Sub
            End If
            _Scan_Fenster = New frmScan
            _Scan_Fenster.SetMyParent = Me
            _Scan_Fenster.MdiParent = Me
            _Scan_Fenster.StartPosition = FormStartPosition.Manual
            _Scan_Fenster.Location = New Point(0, 0)
            _Draw_Settings.Image = _Scan_Fenster.PictureBox1
            _Scan_Fenster.Show()
            CheckFormFonts(_Scan_Fenster.Controls, _Scan_Fenster.Text)
        Catch ex As Exception
            WriteError("Sub OpenScanWindow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' New scan from the present scan and the scan before it (or after it, when the present one
    ''' is the first): Art 1 sum, 2 ratio, -1 difference (present minus other). Only wavelengths
    ''' both scans have are used; a ratio over 0 gives 0.
    ''' </summary>
    Friend Sub AddScan(ByVal Art As Integer)
        Try
            Dim A As Integer = _Scan_Values.PresentScan
            Dim B As Integer = -1
            For i As Integer = A - 1 To 0 Step -1
                If Not _Scans(i).IsDeleted Then B = i : Exit For
            Next
            If B < 0 Then
                For i As Integer = A + 1 To _Scans.GetUpperBound(0)
                    If Not _Scans(i).IsDeleted Then B = i : Exit For
                Next
            End If
            If A < 0 Or B < 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Dim SA As Scan = _Scans(A)
            Dim SB As Scan = _Scans(B)
            ' Both scans lie on the 0.1 nm grid, so the start difference gives the index offset.
            Dim Versatz As Integer = CInt(Math.Round((SA.XPoint(0) - SB.XPoint(0)) * 10, 0))
            Dim X As New List(Of Double)
            Dim Y As New List(Of Double)
            Dim Wert As Double
            For i As Integer = 0 To SA.Count - 1
                Dim j As Integer = i + Versatz
                If j < 0 Or j > SB.Count - 1 Then Continue For
                Select Case Art
                    Case 1
                        Wert = SA.EPoint(i) + SB.EPoint(j)
                    Case 2
                        If SB.EPoint(j) = 0 Then Wert = 0 Else Wert = SA.EPoint(i) / SB.EPoint(j)
                    Case Else
                        Wert = SA.EPoint(i) - SB.EPoint(j)
                End Select
                X.Add(SA.XPoint(i))
                Y.Add(Math.Round(Wert, 3))
            Next
            If X.Count < 2 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Dim Zeichen As String = "-"
            If Art = 1 Then Zeichen = "+"
            If Art = 2 Then Zeichen = "/"
            Dim Titel As String = "Scan " & (A + 1).ToString(CI) & " " & Zeichen & " Scan " & (B + 1).ToString(CI)
            Dim XW() As Double = X.ToArray
            Dim YW() As Double = Y.ToArray

            CreateScan(XW, YW, SA.ExperimentTitle, Titel, CreateHash(XW, YW), -99, SA.DetectorName, False, Color.Black)
            _Scans(_Scan_Values.PresentScan).ParentScan = (A + 1).ToString(CI) & Zeichen & (B + 1).ToString(CI)

        Catch ex As Exception
            WriteError("Sub AddScan, Art = " & Art.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' First derivative of Quelle per point into Ergebnis (same length): central differences,
    ''' one-sided at both ends. Called twice it gives the second derivative.
    ''' </summary>
    Friend Sub CreateAbleitung(ByRef Ergebnis() As Double, ByVal Quelle() As Double)
        Try
            Dim n As Integer = Quelle.Length
            ReDim Ergebnis(n - 1)
            If n < 2 Then Exit Sub
            Ergebnis(0) = Quelle(1) - Quelle(0)
            For i As Integer = 1 To n - 2
                Ergebnis(i) = (Quelle(i + 1) - Quelle(i - 1)) / 2
            Next
            Ergebnis(n - 1) = Quelle(n - 1) - Quelle(n - 2)
        Catch ex As Exception
            WriteError("Sub CreateAbleitung", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Zero (base) line of the scans: for every scan with Null_Is_Calculated the points of
    ''' ZeroLinePoints are joined by straight lines (outside them the end lines go on) and give
    ''' ZPoint at each wavelength. _Geraet.ZeroValuesAreOK tells whether the present scan's line
    ''' could be calculated (at least two points at different wavelengths).
    ''' </summary>
    Friend Sub CalculateZeroValues()
        Try
            _Geraet.ZeroValuesAreOK = False
            If Get_Scans_Length = 0 Then Exit Sub
            For s As Integer = 0 To _Scans.GetUpperBound(0)
                With _Scans(s)
                    If .Null_Is_Calculated Then
                        .Null_Is_Calculated = BerechneNulllinie(_Scans(s))
                        If s = _Scan_Values.PresentScan Then _Geraet.ZeroValuesAreOK = .Null_Is_Calculated
                    End If
                End With
            Next
        Catch ex As Exception
            WriteError("Sub CalculateZeroValues", ex)
        End Try
    End Sub

    Private Function BerechneNulllinie(ByVal S As Scan) As Boolean
        ' Points sorted by wavelength; of points at the same wavelength the first is kept.
        Dim PX() As Double = CType(S.ZeroLinePoints.X.Clone, Double())
        Dim PY() As Double = CType(S.ZeroLinePoints.Y.Clone, Double())
        Array.Sort(PX, PY)
        Dim LX As New List(Of Double)
        Dim LY As New List(Of Double)
        For i As Integer = 0 To PX.GetUpperBound(0)
            If LX.Count = 0 OrElse PX(i) <> LX(LX.Count - 1) Then
                LX.Add(PX(i))
                LY.Add(PY(i))
            End If
        Next
        If LX.Count < 2 Then Return False

        ReDim S.ZPoint(S.Count - 1)
        Dim a As Integer = 0
        For i As Integer = 0 To S.Count - 1
            ' Segment a .. a + 1 that holds the wavelength; the first and the last segment also
            ' serve outside the points.
            Do While a < LX.Count - 2 AndAlso S.XPoint(i) > LX(a + 1)
                a += 1
            Loop
            S.ZPoint(i) = Math.Round(LY(a) + (LY(a + 1) - LY(a)) * (S.XPoint(i) - LX(a)) / (LX(a + 1) - LX(a)), 3)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Peak, valley and integral list of a scan (text of the scan report, written by the caller
    ''' in the protocol language).
    ''' </summary>
    Friend Function CreateScanReport(ByVal Index As Integer) As System.Text.StringBuilder
        Dim Bericht As New System.Text.StringBuilder(2000)
        Try
            Dim Einheit As String = _lang.GetLangVal("frmStatistik", "ShortExt")
            If Not _Draw_Settings.ShowExtinction Then Einheit = "T[%]"

            With _Scans(Index)
                Bericht.Append(_lang.GetLangVal("frmBericht", "Peaks") & " : " & .PeakCount.ToString(CI) & vbNewLine)
                For i As Integer = 0 To .PeakCount - 1
                    With .Peaks(i)
                        If .Deleted Then Continue For
                        Bericht.Append("Peak " & (i + 1).ToString(CI) & ", " & Format(.MaximumXValue, "###0.0") & " nm / " & Format(.MaximumYValue, "###0.000") & " " & Einheit & vbNewLine)
                        Bericht.Append("   " & Format(.LeftXValue, "#####0.00") & " nm - " & Format(.RightXValue, "#####0.00") & " nm, ")
                        Bericht.Append(_lang.GetLangVal("Print", "Peak4") & " " & Format(.Width, "#####0.0") & ", ")
                        Bericht.Append(_lang.GetLangVal("General", "Height") & " " & Format(.MaximumYValue, "###0.000") & ", ")
                        Bericht.Append(_lang.GetLangVal("Print", "Peak2") & " " & Format(.Integral, "#####0.0") & ", ")
                        Bericht.Append(_lang.GetLangVal("Print", "Peak3") & " " & Format(.GaussIntegral, "#####0.0") & vbNewLine)
                    End With
                Next
                Bericht.Append(vbNewLine)

                Bericht.Append(_lang.GetLangVal("frmBericht", "Valleys") & " : " & .ValleyCount.ToString(CI) & vbNewLine)
                For i As Integer = 0 To .ValleyCount - 1
                    With .Valleys(i)
                        If .Deleted Then Continue For
                        Bericht.Append("Valley " & (i + 1).ToString(CI) & ", " & Format(.MinimumXValue, "###0.0") & " nm / " & Format(.MinimumYValue, "###0.000") & " " & Einheit)
                        Bericht.Append(" (" & Format(.LeftXValue, "#####0.00") & " nm - " & Format(.RightXValue, "#####0.00") & " nm)" & vbNewLine)
                    End With
                Next

                If .IntegralCount > 0 Then
                    Bericht.Append(vbNewLine)
                    For i As Integer = 0 To Math.Min(.IntegralCount, .Integrals.Length) - 1
                        Dim Links As Integer = Math.Max(0, Math.Min(.Integrals(i).Left_Index_X, .Count - 1))
                        Dim Rechts As Integer = Math.Max(0, Math.Min(.Integrals(i).Right_Index_X, .Count - 1))
                        Bericht.Append(_lang.GetLangVal("Print", "Peak2") & " " & (i + 1).ToString(CI) & ", " & Format(.XPoint(Links), "#####0.00") & " nm - " & Format(.XPoint(Rechts), "#####0.00") & " nm")
                        If .Integrals(i).Label_Index > -1 AndAlso .Integrals(i).Label_Index < .Labels.Length Then
                            Bericht.Append(" : " & .Labels(.Integrals(i).Label_Index).Text)
                        End If
                        Bericht.Append(vbNewLine)
                    Next
                End If
            End With
        Catch ex As Exception
            WriteError("Function CreateScanReport, Index = " & Index.ToString(CI), ex)
        End Try
        Return Bericht
    End Function

#End Region

#Region " *** Scans am Photometer *** "

    ''' <summary>
    ''' Zero and sample scan with the user's help: zero cuvette in (or, measured against air, all
    ''' cuvettes out), zero scan, zero cuvette out, sample cuvette in, sample scan. The sample
    ''' cuvette stays in, so NeuScanAusloesen can scan it again. The range is _tData.W1 .. W2
    ''' when a method set it (ParametersAreSet), otherwise the X range of the scan settings.
    ''' </summary>
    Friend Sub ScanAusloesen()
        Try
            If Not CheckConnection(Me, EventArgs.Empty) Then
                HaltMeasurement(True)
                Exit Sub
            End If
            If _Geraet.IsIncompatible Then ShowWarnMessage()

            StartMeasurement()
            mnScannen.Enabled = False
            btnScan.Enabled = False
            _Com1.StopBarCode()

            Dim Ok As Boolean
            If _tData.Luft Then
                Ok = RemoveCuvetteFromPhotometer()
            Else
                Ok = InsertZeroCuvetteInPhotometer(String.Empty)
            End If
            If Ok Then Ok = AutoScanAusloesen()
            If Ok AndAlso Not _tData.Luft Then Ok = RemoveCuvetteFromPhotometer()
            If Ok Then Ok = InsertSampleCuvetteInPhotometer()
            If Ok Then Ok = Scan_Probe_Messen()

            If Ok Then
                HaltMeasurement(False)
                CheckButtons()
            Else
                ResetScannen()
                CheckButtons()
            End If
        Catch ex As Exception
            WriteError("Sub ScanAusloesen", ex)
            ResetScannen()
        Finally
            ' A method sets the range for its own scan only.
            _tData.ParametersAreSet = False
        End Try
    End Sub

    ''' <summary>
    ''' Next sample scan on the present zero, without asking for a cuvette (timed scan series;
    ''' the cuvette is changed by the caller).
    ''' </summary>
    Friend Sub NeuScanAusloesen()
        Try
            Application.UseWaitCursor = True
            Scan_Probe_Messen()
        Catch ex As Exception
            WriteError("Sub NeuScanAusloesen", ex)
        End Try
        Application.UseWaitCursor = False
        CheckButtons()
    End Sub

    ''' <summary>
    ''' Zero scan over _tData.W1 .. W2 without any question (the autosampler or the caller has put
    ''' the blank in): go to W1, zero scan, read its raw values. False when the photometer fails.
    ''' </summary>
    Friend Function AutoScanAusloesen() As Boolean
        Try
            If Not _tData.ParametersAreSet Then
                _tData.W1 = CInt(_Scan_Settings.Start_Value_X)
                _tData.W2 = CInt(_Scan_Settings.End_Value_X)
            End If
            If _tData.W1 < _Geraet.minimaleWellenLaenge Then _tData.W1 = _Geraet.minimaleWellenLaenge
            If _tData.W2 > 1100 Or _tData.W2 <= _tData.W1 Then _tData.W2 = 1100

            ZeigeMeldung(_lang.GetLangVal("General", "NullScanDurchfuehren"))
            _Com1.GoToW(_tData.W1.ToString(CI), False, False)
            If _Com1.Status Then _Com1.GetZeroScan(_tData.W1.ToString(CI), _tData.W2.ToString(CI), Chr(0))
            Dim Antwort As String = String.Empty
            If _Com1.Status Then Antwort = _Com1.GetZeroScanRawValue()
            _MNMessage.Hide()

            If Not _Com1.Status Then
                ShowPhotometerError()
                Return False
            End If

            Dim X() As Double = Nothing
            Dim R() As Double = Nothing
            If Not LeseRohdaten(Antwort, True, X, R) Then
                KeineDaten()
                Return False
            End If
            Using Normalisierung As New clsScanNormalizer(False, False)
                Normalisierung.SetMyParent = Me
                Dim Werte As NewScanValues = Normalisierung.Normalize(X, R, 10)
                NullScanX = Werte.X
                NullScanWerte = Werte.Y
            End Using
            _Writer.Save_Message = "   --- zero scan " & _tData.W1.ToString(CI) & " - " & _tData.W2.ToString(CI) & " nm performed"
            Return NullScanX IsNot Nothing
        Catch ex As Exception
            WriteError("Function AutoScanAusloesen", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sample scan on the present zero, without any question: the photometer scans the cuvette
    ''' over the range of the zero scan, the absorbance is log10(zero / sample) at each point of
    ''' the 0.1 nm grid. The scan is added with the sample data of _tData and drawn. False when
    ''' there is no zero scan or the photometer fails.
    ''' </summary>
    Friend Function Scan_Probe_Messen() As Boolean
        Try
            If NullScanX Is Nothing Then
                KeineDaten()
                Return False
            End If

            ZeigeMeldung(_lang.GetLangVal("General", "ProbenScanDurchfuehren"))
            _Com1.GetScan()
            Dim Antwort As String = String.Empty
            If _Com1.Status Then Antwort = _Com1.GetScanRawValue()
            _MNMessage.Hide()

            If Not _Com1.Status Then
                ShowPhotometerError()
                Return False
            End If

            Dim X() As Double = Nothing
            Dim R() As Double = Nothing
            If Not LeseRohdaten(Antwort, True, X, R) Then
                KeineDaten()
                Return False
            End If
            Dim Probe As NewScanValues
            Using Normalisierung As New clsScanNormalizer(False, False)
                Normalisierung.SetMyParent = Me
                Probe = Normalisierung.Normalize(X, R, 10)
            End Using

            ' Both scans lie on the 0.1 nm grid; the start difference gives the index offset.
            Dim Versatz As Integer = CInt(Math.Round((Probe.X(0) - NullScanX(0)) * 10, 0))
            Dim XW As New List(Of Double)
            Dim EW As New List(Of Double)
            For i As Integer = 0 To Probe.X.GetUpperBound(0)
                Dim j As Integer = i + Versatz
                If j < 0 Or j > NullScanX.GetUpperBound(0) Then Continue For
                XW.Add(Probe.X(i))
                EW.Add(Math.Round(Math.Log10(Math.Max(NullScanWerte(j), 1) / Math.Max(Probe.Y(i), 1)), 3))
            Next
            If XW.Count < 2 Then
                KeineDaten()
                Return False
            End If

            Dim XA() As Double = XW.ToArray
            Dim EA() As Double = EW.ToArray
            CreateScan(XA, EA, _tData.ExperimentTitle, _tData.SampleName, CreateHash(XA, EA), -99, _Geraet.Seriennummer, False, Color.Black)
            With _Scans(_Scan_Values.PresentScan)
                .GeneralExperimentTitle = If(_tData.GeneralExperimentTitle, String.Empty)
                .SampleID = If(_tData.SampleID, String.Empty)
                .SampleComments = If(_tData.SampleComments, String.Empty)
                .SampleAmount = If(_tData.SampleAmount, String.Empty)
            End With
            DrawScan(1, -99)

            _Writer.Save_Message = "   --- sample scan performed, scan " & Get_Scans_Length.ToString(CI)
            Return True
        Catch ex As Exception
            WriteError("Function Scan_Probe_Messen", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lamp energy scan of the device test. Weg: 0 UV lamp, 1 VIS lamp, 2 wavelength accuracy
    ''' (deuterium lines), 3 resolution, 4 holmium scan (VIS). Unterfahren approaches the start
    ''' wavelength from below. The raw energies are shown divided by 100 ("rE x 10000"), the
    ''' holmium scan as absorbance. The positions found (maximum, deuterium lines, holmium
    ''' peaks) go to the device test window (Hub_WL, WL_Repro). RunMulti: run of a series.
    ''' </summary>
    Friend Function LampenScanAusloesen(ByVal Weg As Integer, ByVal RunMulti As Boolean, ByVal Unterfahren As Boolean) As Boolean
        Try
            Dim W1 As Integer = 450
            Dim W2 As Integer = 700
            Dim Lampe As Char = "D"c
            Dim Titel As String = "TestAufl"
            Select Case Weg
                Case 0
                    W1 = _Geraet.minimaleWellenLaenge
                    W2 = _Geraet.UVBorder
                    If W2 <= W1 Then W2 = 400
                    Titel = "Test2"
                Case 1
                    W1 = Math.Max(340, _Geraet.minimaleWellenLaenge)
                    W2 = 1100
                    Lampe = "H"c
                    Titel = "Test1"
                Case 2
                    ' The wavelength test cuts the grid at 450 nm; the scan starts below.
                    W1 = 440
                    Titel = "Test4"
                Case 4
                    W1 = 340
                    Titel = "Test5"
            End Select

            _Com1.StopBarCode()
            If Unterfahren Then _Com1.GoToW((W1 - 10).ToString(CI), False, False)
            _Com1.GoToW(W1.ToString(CI), False, False)

            Dim Antwort As String = String.Empty
            If _Com1.Status Then
                If Weg = 4 Then
                    Antwort = _Com1.GetHolmScan()
                Else
                    _Com1.GetZeroScan(W1.ToString(CI), W2.ToString(CI), Lampe)
                    If _Com1.Status Then Antwort = _Com1.GetZeroScanRawValue()
                End If
            End If
            If Not _Com1.Status Then
                ShowPhotometerError()
                Return False
            End If
            If _Software.Abbrechen Then Return False

            Dim X() As Double = Nothing
            Dim R() As Double = Nothing
            ' GetHolmScan has already dropped the head line.
            If Not LeseRohdaten(Antwort, Weg <> 4, X, R) Then
                KeineDaten()
                Return False
            End If
            Dim Werte As NewScanValues
            Using Normalisierung As New clsScanNormalizer(Weg = 2 Or Weg = 4, Weg = 4)
                Normalisierung.SetMyParent = Me
                Werte = Normalisierung.Normalize(X, R, 10)
            End Using
            If Weg <> 4 Then
                For i As Integer = 0 To Werte.Y.GetUpperBound(0)
                    Werte.Y(i) = Math.Round(Werte.Y(i) / 100, 2)
                Next
            End If

            Dim ProbenName As String = _lang.GetLangVal("frmEinstellungen", Titel)
            If RunMulti Then ProbenName &= " #" & (Get_Scans_Length + 1).ToString(CI)
            CreateScan(Werte.X, Werte.Y, mnWartung.Text, ProbenName, CreateHash(Werte.X, Werte.Y), Weg, _Geraet.Seriennummer, False, Color.Black)
            DrawScan(1, Weg)

            If _Wartungs_Fenster IsNot Nothing AndAlso Not _Wartungs_Fenster.IsDisposed Then
                Dim S As Scan = _Scans(_Scan_Values.PresentScan)
                Select Case Weg
                    Case 1
                        _Wartungs_Fenster.Hub_WL = GetPeakWL(S, (S.XPoint(0) + S.XPoint(S.Count - 1)) / 2, 2000)
                    Case 2
                        _Wartungs_Fenster.WL_Repro = MakeRepro(S, New Double() {_Ref_Test_Values.D2Peak1Lit, _Ref_Test_Values.D2Peak2Lit, _Ref_Test_Values.D2Peak3Lit}, 3)
                    Case 4
                        _Wartungs_Fenster.WL_Repro = MakeRepro(S, New Double() {_Ref_Test_Values.Holmium360, _Ref_Test_Values.Holmium453, _Ref_Test_Values.Holmium536, _Ref_Test_Values.Holmium637}, 5)
                End Select
            End If

            _Writer.Save_Message = "   --- lamp scan " & Weg.ToString(CI) & " performed"
            Return True
        Catch ex As Exception
            WriteError("Function LampenScanAusloesen, Weg = " & Weg.ToString(CI) & ", RunMulti = " & RunMulti.ToString & ", Unterfahren = " & Unterfahren.ToString, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Wavelength of the highest point of S within WL ± Fenster nm, 0 when there is none.
    ''' </summary>
    Private Shared Function GetPeakWL(ByVal S As Scan, ByVal WL As Double, ByVal Fenster As Double) As Double
        Dim Index As Integer = -1
        For i As Integer = 0 To S.Count - 1
            If Math.Abs(S.XPoint(i) - WL) <= Fenster Then
                If Index < 0 OrElse S.EPoint(i) > S.EPoint(Index) Then Index = i
            End If
        Next
        If Index < 0 Then Return 0
        Return Math.Round(S.XPoint(Index), 1)
    End Function

    ''' <summary>
    ''' (reference, found) wavelength pairs for the device test's reproducibility.
    ''' </summary>
    Private Shared Function MakeRepro(ByVal S As Scan, ByVal Referenz() As Double, ByVal Fenster As Double) As Double()()
        Dim Ergebnis(Referenz.GetUpperBound(0))() As Double
        For k As Integer = 0 To Referenz.GetUpperBound(0)
            Ergebnis(k) = New Double() {Referenz(k), GetPeakWL(S, Referenz(k), Fenster)}
        Next
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Kinetic measurement at one wavelength: zero on the zero cuvette, then the photometer
    ''' measures the sample Anzahl times every Intervall seconds (GetKin). The time and
    ''' absorbance pairs are shown in the kinetics window.
    ''' </summary>
    Friend Sub MakeKinetic(ByVal Wellenlaenge As String, ByVal Anzahl As Integer, ByVal Intervall As Integer, ByVal Kuevette As String)
        Try
            If Anzahl < 2 Or Intervall < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            If Not CheckConnection(Me, EventArgs.Empty) Then
                HaltMeasurement(True)
                Exit Sub
            End If
            If _Geraet.IsIncompatible Then ShowWarnMessage()

            StartMeasurement()
            _Com1.StopBarCode()
            _Com1.GoToW(Wellenlaenge.Trim, True, False)
            _tData.W1 = CInt(Val(Wellenlaenge))
            _tData.CuvetteString = Kuevette

            Dim Zusatz As String = String.Empty
            If Kuevette IsNot Nothing AndAlso Kuevette.Trim <> String.Empty Then Zusatz = Kuevette.Trim & " mm"
            Dim Ok As Boolean = _Com1.Status
            If Ok Then Ok = InsertZeroCuvetteInPhotometer(Zusatz)
            If Ok Then
                _Com1.GetZero()
                Ok = _Com1.Status
                If Not Ok Then ShowPhotometerError()
            End If
            If Ok Then Ok = RemoveCuvetteFromPhotometer()
            If Ok Then Ok = InsertSampleCuvetteInPhotometer()
            If Not Ok Then
                HaltMeasurement(True)
                Exit Sub
            End If

            tmpStartTime = DateTime.Now
            Dim Minuten As Double = Math.Round((Anzahl - 1) * Intervall / 60.0, 2)
            ' The photometer measures on its own and answers at the end; meanwhile the kinetics
            ' window counts the readings that are due and the seconds left. Its cancel button
            ' drops the values.
            Dim Anzeige As New frmShowKinetic
            Anzeige.SetMyParent = Me
            Anzeige.StartPosition = FormStartPosition.CenterScreen
            Anzeige.Show()
            Anzeige.Label1.Text = Wellenlaenge.Trim & " nm"
            Anzeige.Label4.Text = Anzahl.ToString(CI)
            Anzeige.ProgressBar1.Maximum = Anzahl
            Dim Uhr As New System.Windows.Forms.Timer With {.Interval = 1000}
            AddHandler Uhr.Tick, Sub()
                                     Dim Sekunden As Integer = CInt((DateTime.Now - tmpStartTime).TotalSeconds)
                                     Anzeige.Label2.Text = Math.Min(Anzahl, Sekunden \ Intervall + 1).ToString(CI)
                                     Anzeige.ProgressBar1.Value = Math.Min(Anzahl, Sekunden \ Intervall + 1)
                                     Anzeige.Set_Time = CInt(Minuten * 60) - Sekunden
                                 End Sub
            Uhr.Start()
            Dim Antwort As String = _Com1.GetKin(Intervall.ToString(CI), Minuten.ToString(CI))
            Uhr.Dispose()
            Anzeige.CloseWindow()
            If _Software.Abbrechen Then
                HaltMeasurement(True)
                Exit Sub
            End If
            If Not _Com1.Status Then
                ShowPhotometerError()
                HaltMeasurement(True)
                Exit Sub
            End If

            Dim Werte()() As Double = LeseKinetik(Antwort)
            If Werte.Length < 1 Then
                KeineDaten()
                HaltMeasurement(True)
                Exit Sub
            End If
            OpenKineticWindow(Werte)
            _Writer.Save_Message = "   --- kinetic " & Wellenlaenge.Trim & " nm, " & Werte.Length.ToString(CI) & " values performed"
            HaltMeasurement(False)
        Catch ex As Exception
            WriteError("Sub MakeKinetic, Wellenlaenge = " & Wellenlaenge & ", Anzahl = " & Anzahl.ToString(CI) & ", Intervall = " & Intervall.ToString(CI), ex)
            HaltMeasurement(True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a scan series as kinetics at wavelength ST: M1(i) holds the time of scan i since
    ''' the first scan in milliseconds and its value; the window gets seconds.
    ''' </summary>
    Friend Sub OpenKinetics(ByVal M1()() As Double, ByVal ST As Double)
        Try
            Dim Werte(M1.GetUpperBound(0))() As Double
            For i As Integer = 0 To M1.GetUpperBound(0)
                Werte(i) = New Double() {Math.Round(M1(i)(0) / 1000, 1), M1(i)(1)}
            Next
            _tData.W1 = CInt(Math.Round(ST, 0))
            tmpStartTime = _Scans(0).DateStamp
            OpenKineticWindow(Werte)
        Catch ex As Exception
            WriteError("Sub OpenKinetics, ST = " & ST.ToString(CI), ex)
        End Try
    End Sub

    Private Sub OpenKineticWindow(ByVal Werte()() As Double)
        If KinetikFenster IsNot Nothing AndAlso Not KinetikFenster.IsDisposed Then KinetikFenster.Close()
        KinetikFenster = New frmKinetik
        KinetikFenster.SetMyParent = Me
        KinetikFenster.MdiParent = Me
        KinetikFenster.StartPosition = FormStartPosition.Manual
        KinetikFenster.Location = New Point(0, 0)
        KinetikFenster.Show()
        CheckFormFonts(KinetikFenster.Controls, KinetikFenster.Text)
        ' The table columns are made in Load, so the data come after Show.
        KinetikFenster.Set_Data = Werte
        KinetikFenster.BringToFront()
    End Sub

#End Region

#Region " *** Rohdaten *** "

    ''' <summary>
    ''' Reads a raw scan of the photometer: lines "wavelength x 10;value" separated by CR (LF is
    ''' dropped). MitKopf cuts the head as the colour scan does (up to the first space and one
    ''' character more). A value of 0 counts as 1. False with fewer than two points.
    ''' </summary>
    Private Function LeseRohdaten(ByVal Antwort As String, ByVal MitKopf As Boolean, ByRef X() As Double, ByRef Werte() As Double) As Boolean
        Try
            If Antwort Is Nothing OrElse Antwort.Trim = String.Empty OrElse Antwort = "ERROR" Then Return False
            If MitKopf Then Antwort = Antwort.Substring(Math.Min(InStr(1, Antwort, " ") + 1, Antwort.Length))
            Dim XL As New List(Of Double)
            Dim WL As New List(Of Double)
            For Each Zeile As String In Antwort.Split(Chr(13))
                Dim Felder() As String = Zeile.Replace(vbLf, String.Empty).Trim.Split(";"c)
                If Felder.Length < 2 OrElse Felder(0).Trim = String.Empty Then Continue For
                XL.Add(Val(Felder(0)) / 10)
                WL.Add(Math.Max(CInt(Val(Felder(1))), 1))
            Next
            X = XL.ToArray
            Werte = WL.ToArray
            Return X.Length > 1
        Catch ex As Exception
            WriteError("Function LeseRohdaten", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the answer of GetKin: lines "time in seconds;absorbance" separated by CR.
    ''' </summary>
    Private Function LeseKinetik(ByVal Antwort As String) As Double()()
        Dim Werte As New List(Of Double())
        Try
            If Antwort IsNot Nothing AndAlso Antwort <> "ERROR" Then
                For Each Zeile As String In Antwort.Split(Chr(13))
                    Dim Felder() As String = Zeile.Replace(vbLf, String.Empty).Trim.Replace(",", ".").Split(";"c)
                    If Felder.Length < 2 OrElse Felder(0).Trim = String.Empty Then Continue For
                    Werte.Add(New Double() {Val(Felder(0)), Val(Felder(1))})
                Next
            End If
        Catch ex As Exception
            WriteError("Function LeseKinetik", ex)
        End Try
        Return Werte.ToArray
    End Function

    Private Sub ZeigeMeldung(ByVal Meldung As String)
        _MNMessage.txtLabel.Text = Meldung
        _MNMessage.txtLabel.SelectionStart = _MNMessage.txtLabel.Text.Length
        _MNMessage.Text = _lang.GetLangVal("General", "MessageBox Hinweis")
        _MNMessage.Show()
        _MNMessage.BringToFront()
        _MNMessage.Refresh()
    End Sub

    Private Sub KeineDaten()
        MessageBox.Show(_lang.GetLangVal("frmUVIS", "MessageBox NoData"), _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

#Region " *** Export-Raster *** "

    ''' <summary>
    ''' Wavelength range of the scans that are not deleted: MinWL is lowered to the smallest start,
    ''' MaxWL raised to the largest end.
    ''' </summary>
    Friend Sub Set_Min_Max_WL(ByRef MinWL As Double, ByRef MaxWL As Double)
        Try
            For Each S As Scan In _Scans
                If S.IsDeleted Then Continue For
                If S.XPoint(0) < MinWL Then MinWL = S.XPoint(0)
                If S.XPoint(S.Count - 1) > MaxWL Then MaxWL = S.XPoint(S.Count - 1)
            Next
        Catch ex As Exception
            WriteError("Sub Set_Min_Max_WL", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Number of 0.1 nm steps of the common grid: from the whole nm below the smallest start to
    ''' the largest end of the scans that are not deleted.
    ''' </summary>
    Friend Sub Set_Count(ByRef Punkte As Integer)
        Dim MinWL As Double = 3000
        Dim MaxWL As Double = -99
        Set_Min_Max_WL(MinWL, MaxWL)
        Punkte = CInt(Math.Round((MaxWL - CInt(MinWL)) * 10, 0))
    End Sub

    ''' <summary>
    ''' Index of a wavelength on the 0.1 nm grid that starts at the whole nm of StartWert.
    ''' </summary>
    Friend Shared Function GetValue(ByVal StartWert As Double, ByVal Wellenlaenge As Double) As Integer
        Return CInt(Math.Round((Wellenlaenge - CInt(StartWert)) * 10, 0))
    End Function

    ''' <summary>
    ''' Point step of an export interval (list index 0 .. 6 = 0.1, 0.2, 0.5, 1, 2, 5, 10 nm) on the
    ''' 0.1 nm grid.
    ''' </summary>
    Friend Function Get_Export_Interval2(ByVal Index As Integer) As Integer
        Select Case Index
            Case 1 : Return 2
            Case 2 : Return 5
            Case 3 : Return 10
            Case 4 : Return 20
            Case 5 : Return 50
            Case 6 : Return 100
            Case Else : Return 1
        End Select
    End Function

#End Region

End Class
