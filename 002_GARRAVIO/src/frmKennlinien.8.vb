' Builds report text for the Strey (Stray) test, takes noise and raw reference readings from the
' instrument, runs the wavelength (Holmium) test with an optional ten-run reproducibility series,
' and prints the results. The measuring routines move the device through MyParent._Com1.GoToW and
' read it with GetNewMeasRawValue and GetNewRefRawValue. Their results go into form-level fields
' such as the Streu…, Nano… and Zeile… values. The report builders and PrintTest later read those
' fields, so each measurement must finish before its protocol is built or printed. Errors are
' caught in each routine and passed to WriteError instead of being raised to the caller.
Option Strict Off
Option Explicit On
Imports System.io
Imports System.Text
Imports System.Drawing.Printing
Partial Friend Class frmKennlinien
	Inherits System.Windows.Forms.Form
	
#Region "Noise und RefNoise"
    ''' <summary>
    ''' Rebuilds OriginalData from scratch as the Stray protocol text: heading, optional document
    ''' ID, Zeile3, Zeile4, Zeile1 and Zeile2 in that order, then the pass criterion and the overall
    ''' verdict. Zeile1 to Zeile4 and StreuErgb1/StreuErgb2 must already hold the current results.
    ''' </summary>
    Private Sub MakeStray_Data(ByVal Weg As Integer)
        Try
            ' Clears the builder so repeated calls do not append a second protocol to an earlier
            ' one.
            If OriginalData.Length > 0 Then OriginalData.Remove(0, OriginalData.Length)
            OriginalData.Append(Überschrift2 & vbNewLine)
            ' The Document ID line appears only when the printer settings request it, so the line
            ' count of the protocol varies.
            If MyParent._Printer.UseGUID Then OriginalData.Append("Document ID : " & Me.Guid & vbNewLine)
            OriginalData.Append(Zeile3 & vbNewLine)
            OriginalData.Append(Zeile4 & vbNewLine)
            OriginalData.Append(Zeile1 & vbNewLine)
            OriginalData.Append(Zeile2 & vbNewLine)
            OriginalData.Append(MyParent._lang.GetLangVal("Strey", "BestandenBei") & vbNewLine)
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "AllOK") & " ")
            ' With Weg = 0 both results must be below 1.0 to pass, for example 0.4 and 0.9 pass
            ' but 0.4 and 1.0 fail. Any other Weg judges StreuErgb1 alone and ignores StreuErgb2.
            If Weg = 0 Then
                If StreuErgb1 < 1.0# And StreuErgb2 < 1.0# Then
                    OriginalData.Append(MyParent._lang.GetLangVal("PR", "JaBestanden") & vbNewLine)
                Else
                    OriginalData.Append(MyParent._lang.GetLangVal("PR", "NeinBestanden") & vbNewLine)
                End If
            Else
                If StreuErgb1 < 1.0# Then
                    OriginalData.Append(MyParent._lang.GetLangVal("PR", "JaBestanden") & vbNewLine)
                Else
                    OriginalData.Append(MyParent._lang.GetLangVal("PR", "NeinBestanden") & vbNewLine)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub MakeStray_Data, Weg = " & Weg.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns on automatic X and Y scaling in the scan settings so the following scan display fits
    ''' itself to the measured data.
    ''' </summary>
    Private Sub SetAutomaticTrue()
        MyParent._Scan_Settings.Automatic_Scale_X = True
        MyParent._Scan_Settings.Automatic_Scale_Y = True
    End Sub

    ''' <summary>
    ''' Moves to the given wavelength, shows a notice window and takes 50 raw measurement readings.
    ''' It removes a fitted 4th-degree drift curve and returns {mean, peak-to-peak span, standard
    ''' deviation}. If an exception occurs, the entries not yet computed stay 0.
    ''' </summary>
    Private Function GetNoise(ByVal Wellenlänge As String) As Double()
        Dim Ergebnis(2) As Double
        Dim EW(49) As Double
        Dim TheSum As Double = 0
        Dim Überschrift As String = String.Empty
        Dim i As Integer = 0
        Try
            MyParent._Com1.GoToW(Wellenlänge, True, True)
            Überschrift = MyParent._lang.GetLangVal("frmEinstellungen", "Noisemessung") & "  (" & Wellenlänge & " nm)"
            ' Sets the caret to the end of the notice text so the window shows the end of the
            ' heading.
            MyParent._MNMessage.txtLabel.Text = Überschrift
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            ' The progress bar runs 0..49, matching one step per reading.
            ProgressBar1.Maximum = 49
            For i = 0 To 49
                EW(i) = MyParent._Com1.GetNewMeasRawValue
                ProgressBar1.Value = i
            Next i
            ' Pairs each reading with its index 0..49 as (x, y) points for the polynomial fit.
            Dim XY(49)() As Double
            For i = 0 To 49
                ReDim XY(i)(1)
                XY(i)(0) = i
                XY(i)(1) = EW(i)
            Next
            Dim A As Double = 0
            Dim b As Double = 0
            Dim C As Double = 0
            Dim D As Double = 0
            Dim E As Double = 0
            ' Asks clsRegression for a degree-4 fit without forcing the curve through zero. F0..F4
            ' are then used as the constant through the x^4 coefficients in the loop below.
            Using R As New clsRegression
                R.SetMyParent = MyParent
                R.Force_Zero = False
                R.Fixed_Grad = 4
                R.Values = XY
                R.Regression = 4
                A = R.F0
                b = R.F1
                C = R.F2
                D = R.F3
                E = R.F4
            End Using
            Dim Untergrund As Double = 0
            TheSum = 0
            For i = 0 To 49
                ' Evaluates the fitted drift at index i, rounded to whole counts.
                Untergrund = (A + b * i + C * (i ^ 2) + D * (i ^ 3) + E * (i ^ 4))
                Untergrund = Math.Round(Untergrund, 0)
                ' Subtracts the drift and adds back the first reading, so the corrected series
                ' keeps the level of the first sample while the slow trend is removed. For
                ' example, with EW(0) = 1000, a reading of 1013 and a drift value of 1010 becomes
                ' 1003.
                EW(i) = EW(i) - Untergrund + EW(0)
                TheSum += EW(i)
            Next i
            ' Mean of the corrected readings, rounded to whole counts. The standard deviation
            ' below uses this rounded mean.
            Ergebnis(0) = (Math.Round(TheSum / 50, 0))
            Dim Maxi As Double = 0
            Dim Mini As Double = 999999999
            For i = 0 To 49
                ' Maxi ends as the largest value and Mini as the smallest, so Ergebnis(1) is the
                ' peak-to-peak span.
                If EW(i) > Maxi Then Maxi = EW(i)
                If EW(i) < Mini Then Mini = EW(i)
            Next
            ' Peak-to-peak noise is the span between the largest and smallest corrected reading.
            Ergebnis(1) = (Math.Round(Maxi - Mini, 0))
            TheSum = 0
            For i = 0 To 49
                TheSum += ((Ergebnis(0) - EW(i)) ^ 2)
            Next i
            ' Sample standard deviation with n - 1 = 49, rounded to one decimal. For example, 50
            ' corrected values alternating 1000 and 1002 give a mean of 1001, a sum of squares of
            ' 50, and sqrt(50 / 49) ≈ 1.01, shown as 1.0.
            Ergebnis(2) = (Math.Round(Math.Sqrt(TheSum / 49), 1))
        Catch ex As Exception
            WriteError("Function GetNoise, Wellenlänge = " & Wellenlänge, ex)
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Same 50-reading detrend and statistics as GetNoise. It neither calls GoToW nor shows the
    ''' notice window, so it measures at whatever position the device is already in.
    ''' </summary>
    Private Function GetRefNoise() As Double()
        Dim Ergebnis(2) As Double
        Dim EW(49) As Double
        Dim TheSum As Double = 0
        Dim i As Integer = 0
        Try
            ProgressBar1.Maximum = 49
            For i = 0 To 49
                EW(i) = MyParent._Com1.GetNewMeasRawValue
                ProgressBar1.Value = i
            Next i
            Dim XY(49)() As Double
            For i = 0 To 49
                ReDim XY(i)(1)
                XY(i)(0) = i
                XY(i)(1) = EW(i)
            Next
            Dim A As Double = 0
            Dim b As Double = 0
            Dim C As Double = 0
            Dim D As Double = 0
            Dim E As Double = 0
            Using R As New clsRegression
                R.SetMyParent = MyParent
                R.Force_Zero = False
                R.Fixed_Grad = 4
                R.Values = XY
                R.Regression = 4
                A = R.F0
                b = R.F1
                C = R.F2
                D = R.F3
                E = R.F4
            End Using
            Dim Untergrund As Double = 0
            TheSum = 0
            For i = 0 To 49
                Untergrund = (A + b * i + C * (i ^ 2) + D * (i ^ 3) + E * (i ^ 4))
                Untergrund = Math.Round(Untergrund, 0)
                EW(i) = EW(i) - Untergrund + EW(0)
                TheSum += EW(i)
            Next i
            Ergebnis(0) = (Math.Round(TheSum / 50, 0))
            Dim Maxi As Double = 0
            Dim Mini As Double = 999999999
            For i = 0 To 49
                If EW(i) > Maxi Then Maxi = EW(i)
                If EW(i) < Mini Then Mini = EW(i)
            Next
            Ergebnis(1) = (Math.Round(Maxi - Mini, 0))
            TheSum = 0
            For i = 0 To 49
                TheSum += ((Ergebnis(0) - EW(i)) ^ 2)
            Next i
            Ergebnis(2) = (Math.Round(Math.Sqrt(TheSum / 49), 1))
        Catch ex As Exception
            WriteError("Function GetRefNoise", ex)
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Reads one reference and one measurement raw value at the given wavelength into the Streu…340
    ''' or Streu…370 fields. IsNull selects the zero (Null) fields or the sample (Wert) fields.
    ''' OutOfRange is cleared first, so after the call it reflects only these two readings.
    ''' </summary>
    Private Sub GetZeroValue(ByVal Wellenlänge As String, ByVal IsNull As Boolean)
        Try
            MyParent._Geraet.OutOfRange = False
            MyParent._Com1.GoToW(Wellenlänge, True, True)
            With MyParent
                ' Only the exact string "340" selects the 340 fields. Any other wavelength string
                ' is stored in the 370 fields.
                If Wellenlänge = "340" Then
                    If IsNull Then
                        StreuRefNull340 = ._Com1.GetNewRefRawValue
                        StreuNull340 = ._Com1.GetNewMeasRawValue
                        ' A reading of zero or below in either channel marks the device as out of
                        ' range. The values are still kept in the fields.
                        If StreuRefNull340 <= 0 Or StreuNull340 <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    Else
                        StreuRefWert340 = ._Com1.GetNewRefRawValue
                        StreuWert340 = ._Com1.GetNewMeasRawValue
                        If StreuRefWert340 <= 0 Or StreuWert340 <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    End If
                Else
                    If IsNull Then
                        StreuRefNull370 = ._Com1.GetNewRefRawValue
                        StreuNull370 = ._Com1.GetNewMeasRawValue
                        If StreuRefNull370 <= 0 Or StreuNull370 <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    Else
                        StreuRefWert370 = ._Com1.GetNewRefRawValue
                        StreuWert370 = ._Com1.GetNewMeasRawValue
                        If StreuRefWert370 <= 0 Or StreuWert370 <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            WriteError("Sub GetZeroValue, Wellenlänge = " & Wellenlänge & ", IsNull = " & IsNull.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Variant of GetZeroValue that always stores into the Streu…220 fields, whatever wavelength
    ''' string is passed. The zero or sample choice and the OutOfRange rule are the same.
    ''' </summary>
    Private Sub GetZeroValue2(ByVal Wellenlänge As String, ByVal IsNull As Boolean)
        Try
            MyParent._Geraet.OutOfRange = False
            MyParent._Com1.GoToW(Wellenlänge, True, True)
            With MyParent
                If IsNull Then
                    StreuRefNull220 = ._Com1.GetNewRefRawValue
                    StreuNull220 = ._Com1.GetNewMeasRawValue
                    If StreuRefNull220 <= 0 Or StreuNull220 <= 0 Then
                        MyParent._Geraet.OutOfRange = True
                    End If
                Else
                    StreuRefWert220 = ._Com1.GetNewRefRawValue
                    StreuWert220 = ._Com1.GetNewMeasRawValue
                    If StreuRefWert220 <= 0 Or StreuWert220 <= 0 Then
                        MyParent._Geraet.OutOfRange = True
                    End If
                End If
            End With
        Catch ex As Exception
            WriteError("Sub GetZeroValue, Wellenlänge = " & Wellenlänge & ", IsNull = " & IsNull.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Per-position reading for the Nano series. With IsNull it stores the zero readings for index
    ''' pos. Otherwise it stores run 1 (Counter = 1) or run 2 (any other Counter), converts the
    ''' reading to an extinction against the zero reading, and shows it in the matching label. The
    ''' zero call for a pos must run before its run-1 or run-2 call, because those divide by
    ''' NanoNullB(pos) and NanoNull(pos).
    ''' </summary>
    Private Sub GetZeroValue2(ByVal Wellenlänge As String, ByVal pos As Integer, ByVal IsNull As Boolean, ByVal Counter As Integer)
        Dim F As Double
        Try
            F = 0
            MyParent._Com1.GoToW(Wellenlänge, True, True)
            With MyParent
                If IsNull Then
                    ' Measurement is read before reference here, unlike GetZeroValue. OutOfRange
                    ' is not cleared in this overload, so a flag set at an earlier position stays
                    ' set.
                    NanoNull(pos) = ._Com1.GetNewMeasRawValue
                    NanoNullB(pos) = ._Com1.GetNewRefRawValue
                    ' The progress bar is advanced only for positions 0..7.
                    If pos < 8 Then MyParent._Nano_Anzeige_Fenster.ProgressBar1.Value = pos + 1
                    If NanoNull(pos) <= 0 Or NanoNullB(pos) <= 0 Then
                        MyParent._Geraet.OutOfRange = True
                    End If
                Else
                    If Counter = 1 Then
                        NanoWert1(pos) = ._Com1.GetNewMeasRawValue
                        NanoWert1B(pos) = ._Com1.GetNewRefRawValue
                        ' F rescales the sample reading by how far the reference channel moved
                        ' since the zero reading. Dividing by NanoWert1B requires that reading to
                        ' be nonzero.
                        F = NanoNullB(pos) / NanoWert1B(pos)
                        NanoWert1(pos) = CInt(NanoWert1(pos) * F)
                        ' Extinction = -log10(corrected sample / zero), rounded to 3 decimals. For
                        ' example, NanoNull = 10000, NanoNullB = 5000, NanoWert1B = 4000 gives F =
                        ' 1.25; a raw reading of 800 becomes 1000, and -log10(1000 / 10000) =
                        ' 1.000.
                        NanoE1(pos) = Math.Round(-1 * (Math.Log10(CDbl(NanoWert1(pos)) / CDbl(NanoNull(pos)))), 3)
                        ' Only positions 0..7 have a display label; other positions are stored but
                        ' not shown.
                        Select Case pos
                            Case 0
                                MyParent._Nano_Anzeige_Fenster.lblM11.Text = Format(NanoE1(pos), "0.000")
                            Case 1
                                MyParent._Nano_Anzeige_Fenster.lblM12.Text = Format(NanoE1(pos), "0.000")
                            Case 2
                                MyParent._Nano_Anzeige_Fenster.lblM13.Text = Format(NanoE1(pos), "0.000")
                            Case 3
                                MyParent._Nano_Anzeige_Fenster.lblM14.Text = Format(NanoE1(pos), "0.000")
                            Case 4
                                MyParent._Nano_Anzeige_Fenster.lblM15.Text = Format(NanoE1(pos), "0.000")
                            Case 5
                                MyParent._Nano_Anzeige_Fenster.lblM16.Text = Format(NanoE1(pos), "0.000")
                            Case 6
                                MyParent._Nano_Anzeige_Fenster.lblM17.Text = Format(NanoE1(pos), "0.000")
                            Case 7
                                MyParent._Nano_Anzeige_Fenster.lblM18.Text = Format(NanoE1(pos), "0.000")
                        End Select
                        If pos < 8 Then MyParent._Nano_Anzeige_Fenster.ProgressBar1.Value = pos + 1
                        If NanoWert1(pos) <= 0 Or NanoWert1B(pos) <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    Else
                        ' Second run: same correction and extinction as run 1, written to the
                        ' NanoWert2/NanoE2 arrays and the lblM2x labels.
                        NanoWert2(pos) = ._Com1.GetNewMeasRawValue
                        NanoWert2B(pos) = ._Com1.GetNewRefRawValue
                        F = NanoNullB(pos) / NanoWert2B(pos)
                        NanoWert2(pos) = CInt(NanoWert2(pos) * F)
                        NanoE2(pos) = Math.Round(-1 * (Math.Log10(CDbl(NanoWert2(pos)) / CDbl(NanoNull(pos)))), 3)
                        Select Case pos
                            Case 0
                                MyParent._Nano_Anzeige_Fenster.lblM21.Text = Format(NanoE2(pos), "0.000")
                            Case 1
                                MyParent._Nano_Anzeige_Fenster.lblM22.Text = Format(NanoE2(pos), "0.000")
                            Case 2
                                MyParent._Nano_Anzeige_Fenster.lblM23.Text = Format(NanoE2(pos), "0.000")
                            Case 3
                                MyParent._Nano_Anzeige_Fenster.lblM24.Text = Format(NanoE2(pos), "0.000")
                            Case 4
                                MyParent._Nano_Anzeige_Fenster.lblM25.Text = Format(NanoE2(pos), "0.000")
                            Case 5
                                MyParent._Nano_Anzeige_Fenster.lblM26.Text = Format(NanoE2(pos), "0.000")
                            Case 6
                                MyParent._Nano_Anzeige_Fenster.lblM27.Text = Format(NanoE2(pos), "0.000")
                            Case 7
                                MyParent._Nano_Anzeige_Fenster.lblM28.Text = Format(NanoE2(pos), "0.000")
                        End Select
                        If pos < 8 Then MyParent._Nano_Anzeige_Fenster.ProgressBar1.Value = pos + 1
                        If NanoWert2(pos) <= 0 Or NanoWert2B(pos) <= 0 Then
                            MyParent._Geraet.OutOfRange = True
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            WriteError("Sub GetZeroValue2, Wellenlänge = " & Wellenlänge & ", IsNull = " & IsNull.ToString(CI) & ", Counter = " & Counter.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if both NanoRes1 and NanoRes2 are True for every configured Nano
    ''' wavelength. The list of wavelengths ends at the first blank NanoWL entry, and at most nine
    ''' are checked. If an exception occurs, the result gathered up to that point is returned.
    ''' </summary>
    Private Function CheckAllOK() As Boolean
        Dim Ergebnis As Boolean = True
        Try
            Dim WL As Integer = 0
            For WL = 0 To 8
                ' A blank entry ends the list, so later slots are ignored even if they hold
                ' values.
                If ((MyParent._Ref_Test_Values.NanoWL(WL).Trim) = String.Empty) Then Exit For
                If Not (NanoRes1(WL)) Then Ergebnis = False
                If Not (NanoRes2(WL)) Then Ergebnis = False
            Next
        Catch ex As Exception
            WriteError("Function CheckAllOK", ex)
        End Try
        Return Ergebnis
    End Function

#End Region

#Region "Lambda Kennlinie messen"

    ''' <summary>
    ''' Runs the wavelength test through Lampenlinie. With RunRepro it performs ten scans and builds
    ''' a reproducibility protocol from averages, spreads and 3-sigma values. Without it, one scan
    ''' feeds the normal lamp protocol. In both cases it offers to print and enables the print
    ''' button.
    ''' </summary>
    Private Sub DoHolmiumScan(ByVal RunRepro As Boolean)
        Try
            System.Windows.Forms.Application.UseWaitCursor = True
            MyParent._Geraet.IstLampentest = True
            MyParent.SetProtocolLanguage()
            If RunRepro Then
                Dim i As Integer = 0
                Dim Extinktion(1) As Double
                Dim RefWL(3) As Double
                Dim WL291(9) As Double
                Dim WL360(9) As Double
                Dim WL487(9) As Double
                Dim WL536(9) As Double
                Dim Maxima(3) As Double
                Dim Minima(3) As Double
                Überschrift2 = "LabCo QUARIRIA® VIS : " & MyParent._lang.GetLangVal("frmKennlinien", "Repro")
                MyParent.SetFormLanguage()
                SetAutomaticTrue()
                MyParent._Perform_Scan = True
                For i = 0 To 9
                    ' Each run i+1 calls Lampenlinie, which must leave its per-line results in
                    ' Reproduzierbarkeit. Element (k)(1) is collected per run here; element (k)(0)
                    ' is taken from the last run below.
                    Dim ErfolgreichGewesen As Boolean = Lampenlinie(4, True, i + 1, True)
                    If ErfolgreichGewesen Then
                        WL291(i) = Reproduzierbarkeit(0)(1)
                        WL360(i) = Reproduzierbarkeit(1)(1)
                        WL487(i) = Reproduzierbarkeit(2)(1)
                        WL536(i) = Reproduzierbarkeit(3)(1)
                    Else
                        SetClear()
                        ' A failed run clears the display and leaves the loop early, so i stays
                        ' below 10 and none of the evaluation below runs.
                        Exit For
                    End If
                Next
                Dim ZWL As Integer = 0
                ' After a complete For loop i equals 10, so this block runs only when all ten runs
                ' succeeded.
                If i > 9 Then
                    RefWL(0) = (Reproduzierbarkeit(0)(0))
                    RefWL(1) = (Reproduzierbarkeit(1)(0))
                    RefWL(2) = (Reproduzierbarkeit(2)(0))
                    RefWL(3) = (Reproduzierbarkeit(3)(0))
                    Dim AllAverage(3) As Double
                    AllAverage(0) = 0 : AllAverage(1) = 0 : AllAverage(2) = 0 : AllAverage(3) = 0
                    Dim i2 As Integer = 0
                    For i2 = 0 To 9
                        AllAverage(0) += WL291(i2)
                        AllAverage(1) += WL360(i2)
                        AllAverage(2) += WL487(i2)
                        AllAverage(3) += WL536(i2)
                        ' Extinktion accumulates the extinction of each of the ten scans at fixed
                        ' point indices 749 and 1799. The sums are divided by 10 below.
                        ZWL = 749
                        Extinktion(0) = Extinktion(0) + MyParent._Scans(i2).EPoint(ZWL)
                        ZWL = 1799
                        Extinktion(1) = Extinktion(1) + MyParent._Scans(i2).EPoint(ZWL)
                    Next
                    AllAverage(0) = AllAverage(0) / 10
                    AllAverage(1) = AllAverage(1) / 10
                    AllAverage(2) = AllAverage(2) / 10
                    AllAverage(3) = AllAverage(3) / 10
                    Extinktion(0) = Extinktion(0) / 10
                    Extinktion(1) = Extinktion(1) / 10
                    Maxima(0) = 0 : Maxima(1) = 0 : Maxima(2) = 0 : Maxima(3) = 0
                    ' Minima start at 9999 and Maxima at 0. Each loop pass raises or lowers them
                    ' to the extremes of the ten results, which go to the protocol as max and min.
                    Minima(0) = 9999 : Minima(1) = 9999 : Minima(2) = 9999 : Minima(3) = 9999
                    For i2 = 0 To 9 'find max/min difference
                        If WL291(i2) > Maxima(0) Then Maxima(0) = WL291(i2)
                        If WL291(i2) < Minima(0) Then Minima(0) = WL291(i2)

                        If WL360(i2) > Maxima(1) Then Maxima(1) = WL360(i2)
                        If WL360(i2) < Minima(1) Then Minima(1) = WL360(i2)

                        If WL487(i2) > Maxima(2) Then Maxima(2) = WL487(i2)
                        If WL487(i2) < Minima(2) Then Minima(2) = WL487(i2)

                        If WL536(i2) > Maxima(3) Then Maxima(3) = WL536(i2)
                        If WL536(i2) < Minima(3) Then Minima(3) = WL536(i2)
                    Next
                    ' The standardS arrays start at zero, so the loop below yields sums of squared
                    ' deviations from the averages.
                    Dim standardS(3), standardS2(1) As Double
                    For i2 = 0 To 9 'find sd
                        standardS(0) += (AllAverage(0) - WL291(i2)) ^ 2
                        standardS(1) += (AllAverage(1) - WL360(i2)) ^ 2
                        standardS(2) += (AllAverage(2) - WL487(i2)) ^ 2
                        standardS(3) += (AllAverage(3) - WL536(i2)) ^ 2
                        ZWL = 749
                        standardS2(0) += (Extinktion(0) - MyParent._Scans(i2).EPoint(ZWL)) ^ 2
                        ZWL = 1799
                        standardS2(1) += (Extinktion(1) - MyParent._Scans(i2).EPoint(ZWL)) ^ 2
                    Next
                    ' Three times the sample standard deviation (n - 1 = 9). MyParent.GetError is
                    ' applied before rounding to the configured number of error digits. For
                    ' example, a sum of squares of 0.09 gives 3 * sqrt(0.01) = 0.3.
                    standardS(0) = 3 * Math.Sqrt(standardS(0) / 9)
                    MyParent.GetError(standardS(0))
                    standardS(0) = Math.Round(standardS(0), MyParent._Messungen.FehlerStellen)
                    standardS(1) = 3 * Math.Sqrt(standardS(1) / 9)
                    MyParent.GetError(standardS(1))
                    standardS(1) = Math.Round(standardS(1), MyParent._Messungen.FehlerStellen)
                    standardS(2) = 3 * Math.Sqrt(standardS(2) / 9)
                    MyParent.GetError(standardS(2))
                    standardS(2) = Math.Round(standardS(2), MyParent._Messungen.FehlerStellen)
                    standardS(3) = 3 * Math.Sqrt(standardS(3) / 9)
                    MyParent.GetError(standardS(3))
                    standardS(3) = Math.Round(standardS(3), MyParent._Messungen.FehlerStellen)

                    standardS2(0) = 3 * Math.Sqrt((standardS2(0) / 9)) : MyParent.GetError(standardS2(0)) : standardS2(0) = Math.Round(standardS2(0), MyParent._Messungen.FehlerStellen)
                    standardS2(1) = 3 * Math.Sqrt((standardS2(1) / 9)) : MyParent.GetError(standardS2(1)) : standardS2(1) = Math.Round(standardS2(1), MyParent._Messungen.FehlerStellen)

                    ' Averages are rounded only after the deviations were computed, so rounding
                    ' does not affect the spread.
                    AllAverage(0) = Math.Round(AllAverage(0), 1)
                    AllAverage(1) = Math.Round(AllAverage(1), 1)
                    AllAverage(2) = Math.Round(AllAverage(2), 1)
                    AllAverage(3) = Math.Round(AllAverage(3), 1)

                    Extinktion(0) = Math.Round(Extinktion(0), 3)
                    Extinktion(1) = Math.Round(Extinktion(1), 3)

                    ' Hands all aggregated values to MakeRepructivity_Data, which builds the
                    ' reproducibility protocol text that printing uses.
                    MakeRepructivity_Data(RefWL, AllAverage, standardS, Extinktion, standardS2, Maxima, Minima)

                    Me.cmdDrucken.Enabled = True
                    ' LastProtocol = 4 records which protocol the print button will reproduce.
                    LastProtocol = 4

                    Dim TheMsg As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                    Dim TheAns As Integer = MessageBox.Show(TheMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' The log text records whether the user chose to print. It is stored as the
                    ' writer's save message and also written to the log.
                    TheMsg = "   --- wavelength test including wavelength reproducibility performed and "
                    If TheAns = DialogResult.Yes Then
                        PrintTest(3)
                        TheMsg = TheMsg & "printed "
                    Else
                        TheMsg = TheMsg & "not printed "
                    End If
                    TheMsg = TheMsg & "by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = TheMsg
                    MyParent._Log_Writer.WriteLog(TheMsg, 3, 1030)
                    ' Returning here skips the single-scan branch. When the series was incomplete,
                    ' control instead falls through to the end without any prompt.
                    Exit Sub
                End If
            Else
                Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test5")
                MyParent.SetFormLanguage()
                SetAutomaticTrue()
                MyParent._Perform_Scan = True
                Dim ErfolgreichGewesen As Boolean = Lampenlinie(4, False, -99, False)
                If ErfolgreichGewesen Then
                    ' Copies the four result lines produced by Lampenlinie into Zeile1..Zeile4,
                    ' which the protocol builders read.
                    Zeile1 = WLZeile(0) : Zeile2 = WLZeile(1) : Zeile3 = WLZeile(2) : Zeile4 = WLZeile(3)
                    Dim TheMsg As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                    Dim TheAns As Integer = MessageBox.Show(TheMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If TheAns = DialogResult.Yes Then
                        PrintTest(3)
                        MyParent._Writer.Save_Message = "   --- wavelength test performed and printed by user " & MyParent._MN_User.User_Name
                    Else
                        MyParent._Writer.Save_Message = "   --- wavelength test performed and not printed"
                    End If
                    ' MakeLamp_Data and SaveOriginalFile run after the print prompt, whatever the
                    ' user answered.
                    MakeLamp_Data()
                    SaveOriginalFile()
                    Me.cmdDrucken.Enabled = True
                    LastProtocol = 4
                Else
                    SetClear()
                End If
                Exit Sub
            End If
        Catch ex As Exception
            WriteError("Sub DoHolmiumScan", ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Prints the protocol selected by TestNr: test 2 uses PrintDocument2, test 5 uses
    ''' PrintDocument4, and all other numbers use PrintDocument1. Holding Ctrl when it is called
    ''' opens a print preview instead of the printer dialog. Cancelling either dialog logs an abort
    ''' through WriteAbortMessage and prints nothing.
    ''' </summary>
    Private Sub PrintTest(ByVal TestNr As Integer)
        Dim Ergebnis As DialogResult = DialogResult.None
        Dim Anzahl As Integer = 1
        Try
            Using PD As New PrintDialog
                ' Preselects the printer used last time, if it is still installed.
                SetPrintDialogResult(PD)
                Using PV As New PrintPreviewDialog
                    ' Resets the page counter before a document is shown.
                    Seite = 0
                    If Control.ModifierKeys = Keys.Control Then
                        Select Case TestNr
                            Case 2
                                PV.Document = PrintDocument2
                            Case 5
                                PV.Document = PrintDocument4
                            Case 3, 4
                                PV.Document = PrintDocument1
                            Case Else
                                PV.Document = PrintDocument1
                        End Select
                        PV.Document.DefaultPageSettings.Landscape = False
                        PV.Document.DocumentName = Überschrift2
                        Ergebnis = PV.ShowDialog
                        If Ergebnis = DialogResult.Cancel Or Ergebnis = DialogResult.Abort Then
                            WriteAbortMessage(TestNr)
                            ' Exit Try leaves both Using blocks, so the dialogs are disposed and
                            ' the Finally block still runs.
                            Exit Try
                        Else
                            ' Preview output is passed with 0 copies and "PrintPreview" in place
                            ' of a printer name.
                            PrintSelectedDocument(TestNr, 0, "PrintPreview")
                        End If
                    Else
                        Select Case TestNr
                            Case 2
                                PD.Document = PrintDocument2
                            Case 5
                                PD.Document = PrintDocument4
                            Case 3, 4
                                PD.Document = PrintDocument1
                            Case Else
                                PD.Document = PrintDocument1
                        End Select
                        PD.Document.DefaultPageSettings.Landscape = False
                        PD.Document.DocumentName = Überschrift2
                        PD.AllowPrintToFile = True
                        Ergebnis = PD.ShowDialog
                        If Ergebnis = DialogResult.Cancel Or Ergebnis = DialogResult.Abort Then
                            WriteAbortMessage(TestNr)
                            Exit Try
                        Else
                            ' Remembers the chosen printer in DruckerName so the next call
                            ' preselects it, and prints the number of copies chosen in the dialog.
                            DruckerName = PD.PrinterSettings.PrinterName
                            Anzahl = PD.PrinterSettings.Copies
                            PrintSelectedDocument(TestNr, Anzahl, DruckerName)
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            WriteError("Sub PrintTest", ex)
        Finally
            Ergebnis = DialogResult.None
        End Try
    End Sub

    ''' <summary>
    ''' Sets the dialog's printer to DruckerName only when that name exactly matches an installed
    ''' printer. With an empty name or no match, the dialog keeps its default printer.
    ''' </summary>
    Private Sub SetPrintDialogResult(ByRef PD As PrintDialog)
        Try
            If DruckerName.Length > 0 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim PrinterNr As Integer
                    For PrinterNr = 0 To (PrinterSettings.InstalledPrinters.Count - 1)
                        If DruckerName = PrinterSettings.InstalledPrinters(PrinterNr) Then
                            PD.PrinterSettings.PrinterName = DruckerName
                            Exit Sub
                        End If
                    Next PrinterNr
                End If
            End If
        Catch ex As Exception
            WriteError("Sub SetPrintDialogResult", ex)
        End Try
    End Sub

End Class
