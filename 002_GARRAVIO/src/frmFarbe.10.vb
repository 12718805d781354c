' Turns a pair of semicolon-separated scans into per-wavelength transmission values with error
' estimates and extinction integrals: a reference scan in Scan(0) and a sample scan in Scan(1).
' SplitResult parses both scans and divides sample by reference. It smooths the ratio with
' Glaetten and GAUSS, sums extinction into Integrale, and resamples one row per wavelength into
' the KuevettenIndex column of Trans2 and fTrans2. It then calls CalculateTrans to fill the other
' columns by path-length scaling, so FirstCuvette and KuevettenIndex must be set first. The
' remaining functions check the ICUMSA entry and look up list-driven constants and radiation table
' values.
Option Explicit On
Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the lstIntegration selection to a step of 1, 2, 5 or 10: from index 1 the steps repeat
    ''' in blocks of four, so index 6 gives 2 and index 12 gives 10. Index 0, indexes above 16 and
    ''' -1 (nothing selected) all give 1.
    ''' </summary>
    Private Function Get_Integral_Interval() As Integer
        Dim Zahl As Integer = lstIntegration.SelectedIndex
        If Zahl = 0 Or Zahl = 1 Or Zahl = 5 Or Zahl = 9 Or Zahl = 13 Then
            Return 1
        ElseIf Zahl = 2 Or Zahl = 6 Or Zahl = 10 Or Zahl = 14 Then
            Return 2
        ElseIf Zahl = 3 Or Zahl = 7 Or Zahl = 11 Or Zahl = 15 Then
            Return 5
        ElseIf Zahl = 4 Or Zahl = 8 Or Zahl = 12 Or Zahl = 16 Then
            Return 10
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the ICUMSA entry parses into the range for the current mode, bounds
    ''' included: 0.05 to 3 when BrixColor is 0, otherwise 25 to 70. An entry of 1,5 becomes 1.5 and
    ''' passes in the first mode; text Val cannot read gives 0 and fails both ranges.
    ''' </summary>
    Private Function CheckICUMSA() As Boolean
        Try
            Dim ICUMSA As Double = 0
            ' Commas become dots in the text box itself, because Val reads only a dot as the
            ' decimal separator; the user then sees the changed text.
            txtICUMSA.Text = txtICUMSA.Text.Replace(",", ".")

            If MyParent._Color_Settings.BrixColor = 0 Then    'Farbe  normal
                ICUMSA = Val(txtICUMSA.Text.Trim)
                If ICUMSA < 0.05 Or ICUMSA > 3 Then
                    Return False
                End If

            Else    'FarbeBrix
                ICUMSA = Val(txtICUMSA.Text.Trim)
                If ICUMSA < 25 Or ICUMSA > 70 Then
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Any exception is logged and counts as an invalid entry.
            WriteError("clsFarbe_Tools, Function CheckICUMSA", ex)
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Each scan line holds a wavelength field and an intensity field separated by a semicolon;
    ''' lines are split on carriage return and the leftover line feeds are removed. Any exception,
    ''' such as a line without a second field, is logged and ends the processing with the shared
    ''' arrays partly filled.
    ''' </summary>
    Friend Sub SplitResult()
        Dim i As Integer = 0
        Dim max As Integer

        Try

            Z2 = Scan(1).Split(Chr(13))
            ' The sample scan's line count sizes every per-point array, so the reference scan must
            ' not have more lines than the sample scan.
            max = Z2.GetUpperBound(0)


            ' Wellenlaenge keeps its earlier values when resized, while MessWerte and both
            ' transmission arrays are rebuilt.
            ReDim Preserve Wellenlaenge(max)
            ReDim MessWerte(max)
            MessWerte.Initialize()
            ReDim Transmission(max)
            Transmission.Initialize()
            ReDim Transmission2(max)
            Transmission2.Initialize()


            ' Only the reference array of the cuvette named by FirstCuvette is resized; with an
            ' unlisted value no reference values are stored and Transmission stays at zero.
            Select Case FirstCuvette
                Case "2"
                    ReDim Preserve Nullwerte.MM2(max)
                Case "10"
                    ReDim Preserve Nullwerte.MM10(max)
                Case "14"
                    ReDim Preserve Nullwerte.MM14(max)
                Case "20"
                    ReDim Preserve Nullwerte.MM20(max)
                Case "40"
                    ReDim Preserve Nullwerte.MM40(max)
                Case "50"
                    ReDim Preserve Nullwerte.MM50(max)
            End Select


            chkNeu1.Checked = False

            Z1 = Scan(0).Split(Chr(13))
            For i = 0 To Z1.GetUpperBound(0)
                Z1(i) = Z1(i).Replace(vbLf, String.Empty)
                X1 = Z1(i).Split(";"c)
                ' The first field is divided by 10 and rounded to an integer, so 4003 becomes 400;
                ' several raw points can share one wavelength, which the resampling loop below
                ' depends on.
                Wellenlaenge(i) = CInt(Val(X1(0)) / 10)

                Select Case FirstCuvette
                    Case "2"
                        Nullwerte.MM2(i) = CInt(Val(X1(1)))
                        ' A zero reference reading is stored as 1 so the transmission division
                        ' below never divides by zero.
                        If Nullwerte.MM2(i) = 0 Then Nullwerte.MM2(i) = 1
                    Case "10"
                        Nullwerte.MM10(i) = CInt(Val(X1(1)))
                        If Nullwerte.MM10(i) = 0 Then Nullwerte.MM10(i) = 1
                    Case "14"
                        Nullwerte.MM14(i) = CInt(Val(X1(1)))
                        If Nullwerte.MM14(i) = 0 Then Nullwerte.MM14(i) = 1
                    Case "20"
                        Nullwerte.MM20(i) = CInt(Val(X1(1)))
                        If Nullwerte.MM20(i) = 0 Then Nullwerte.MM20(i) = 1
                    Case "40"
                        Nullwerte.MM40(i) = CInt(Val(X1(1)))
                        If Nullwerte.MM40(i) = 0 Then Nullwerte.MM40(i) = 1
                    Case "50"
                        Nullwerte.MM50(i) = CInt(Val(X1(1)))
                        If Nullwerte.MM50(i) = 0 Then Nullwerte.MM50(i) = 1
                End Select
            Next
            ' TransmissionError is local; its values reach the shared fTrans2 only through the
            ' resampling loop below.
            Dim TransmissionError(max) As Double
            For i = 0 To max
                Z2(i) = Z2(i).Replace(vbLf, String.Empty)
                X2 = Z2(i).Split(";"c)
                MessWerte(i) = CInt(Val(X2(1)))

                Select Case FirstCuvette
                    Case "2"
                        ' Transmission is sample over reference at the same point, e.g. 1200 /
                        ' 2400 = 0.5, using the reference array filled above for the same cuvette.
                        Transmission(i) = MessWerte(i) / Nullwerte.MM2(i)
                    Case "10"
                        Transmission(i) = MessWerte(i) / Nullwerte.MM10(i)
                    Case "14"
                        Transmission(i) = MessWerte(i) / Nullwerte.MM14(i)
                    Case "20"
                        Transmission(i) = MessWerte(i) / Nullwerte.MM20(i)
                    Case "40"
                        Transmission(i) = MessWerte(i) / Nullwerte.MM40(i)
                    Case "50"
                        Transmission(i) = MessWerte(i) / Nullwerte.MM50(i)
                End Select
                ' The error estimate uses the raw, unsmoothed transmission and is cut to 80
                ' percent; for a transmission of 0.1 that is about 0.0019 * 0.8 ≈ 0.0015.
                TransmissionError(i) = Math.Abs(GetTransmissionError(Transmission(i))) * 0.8
            Next


            ' Smoothing must run after every Transmission value is set, since Glaetten reads up to
            ' 13 points ahead; its output Transmission2 feeds the integrals and the resampled
            ' rows.
            Glaetten()

            ' The integrals are zeroed before summing so a repeated call does not add onto the
            ' previous scan.
            Integrale.Initialize()
            Integrale(0) = 0
            Integrale(1) = 0
            Integrale(2) = 0
            Dim Extinktion_ As Double = 0
            For i = 0 To max
                ' Extinction is log10 of 1 / T: for T = 0.5 it is about 0.30103, adding 3.0103 to
                ' each integral whose condition holds. Points with extinction of 0.001 or less are
                ' left out.
                Extinktion_ = Math.Log10(1 / Transmission2(i))

                If Extinktion_ > 0.001 Then Integrale(0) += Math.Round(Extinktion_ * 10, 4)
                ' Integrale(0) covers every point, Integrale(1) only wavelengths below 550 and
                ' Integrale(2) only those below 430, so each later sum is part of the one before.
                If Wellenlaenge(i) < 550 And Extinktion_ > 0.001 Then Integrale(1) += Math.Round(Extinktion_ * 10, 4)
                If Wellenlaenge(i) < 430 And Extinktion_ > 0.001 Then Integrale(2) += Math.Round(Extinktion_ * 10, 4)
            Next
            ' Each term was rounded to four decimals while summing; the totals keep one decimal.
            Integrale(0) = Math.Round(Integrale(0), 1)
            Integrale(1) = Math.Round(Integrale(1), 1)
            Integrale(2) = Math.Round(Integrale(2), 1)


            Dim M As Integer = 0
            Dim Oldvalue As Integer = 0
            For i = 0 To max - 1
                ' Only the first raw point of each new wavelength opens a row: with wavelengths
                ' 400, 400, 401 the rows come from points 0 and 2. Oldvalue starts at 0, so the
                ' first point opens a row unless its wavelength rounds to 0.
                If Oldvalue <> Wellenlaenge(i) Then
                    ' Each row stores the mean of its point and the next one, and only in the
                    ' KuevettenIndex column; CalculateTrans derives the other columns from it.
                    Trans2(M)(KuevettenIndex) = (Transmission2(i) + Transmission2(i + 1)) / 2
                    fTrans2(M)(KuevettenIndex) = (TransmissionError(i) + TransmissionError(i + 1)) / 2
                    WaveL(M) = Wellenlaenge(i)
                    M += 1
                End If
                Oldvalue = Wellenlaenge(i)

                ' Once row MaxRowIndex is written, M exceeds it and the loop stops, so at most
                ' MaxRowIndex + 1 rows are filled and later rows keep their earlier contents.
                If M > MaxRowIndex Then Exit For

            Next

            ' CalculateTrans reads the column just filled, so it has to follow the resampling.
            CalculateTrans()

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub SplitResult", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns a fixed 0.0032 for transmissions from about 0.316 upward, otherwise a cubic in the
    ''' transmission. At 0.1 the terms are 0.0000354 - 0.0005043 + 0.0023345 + 0.0000410 ≈
    ''' 0.0019066.
    ''' </summary>
    Private Function GetTransmissionError(ByVal MyTransmission2 As Double) As Double
        Try
            If MyTransmission2 >= 0.316227766 Then
                Return 0.0032
            End If
            Dim MyError As Double = 0.0354053541 * MyTransmission2 ^ 3
            MyError += -0.0504268744 * MyTransmission2 ^ 2
            MyError += 0.023345404 * MyTransmission2
            MyError += 0.000040953

            Return MyError
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetTransmissionError, Transmission = " & Transmission.ToString, ex)
            Return 0.0032
        End Try
    End Function

    ''' <summary>
    ''' Fills the other columns of each Trans2 row from the measured KuevettenIndex column. The
    ''' measured transmission becomes extinction, is scaled by the ratio of path lengths, following
    ''' the Beer–Lambert proportionality of extinction to path, and becomes transmission again.
    ''' Error columns are scaled linearly by the same ratios. For an index outside 0 to 5 only the
    ''' lamp compensation runs.
    ''' </summary>
    Private Sub CalculateTrans()
        Dim Extinktion As Double = -99
        Try
            Select Case KuevettenIndex
                Case 5
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' The 2 mm cuvette (index 5) is measured into column 5, which keeps it;
                        ' column 9 holds the 2 mm values for the other routines.
                        Trans2(i)(9) = Trans2(i)(5)
                        fTrans2(i)(9) = fTrans2(i)(5)
                        ' In this case column 5 stays as measured, while every other case
                        ' overwrites it.
                        Extinktion = GetExtFromTrans(Trans2(i)(9))
                        ' Factors relative to column 9. Columns 0 to 4 correspond to the 10, 14,
                        ' 20, 40 and 50 cuvettes against 2, giving 5, 7, 10, 20 and 25. Column 7
                        ' gets 66.675 and column 8 gets 12.7.
                        Trans2(i)(0) = GetTransFromExt(Extinktion * 5)
                        Trans2(i)(1) = GetTransFromExt(Extinktion * 7)
                        Trans2(i)(2) = GetTransFromExt(Extinktion * 10)
                        Trans2(i)(3) = GetTransFromExt(Extinktion * 20)
                        Trans2(i)(4) = GetTransFromExt(Extinktion * 25)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 66.675)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 12.7)

                        ' Error values are multiplied by the same factors directly, without going
                        ' through extinction.
                        fTrans2(i)(0) = fTrans2(i)(9) * 5
                        fTrans2(i)(1) = fTrans2(i)(9) * 7
                        fTrans2(i)(2) = fTrans2(i)(9) * 10
                        fTrans2(i)(3) = fTrans2(i)(9) * 20
                        fTrans2(i)(4) = fTrans2(i)(9) * 25
                        fTrans2(i)(7) = fTrans2(i)(9) * 66.675
                        fTrans2(i)(8) = fTrans2(i)(9) * 12.7
                    Next
                Case 0
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' From the 10 column every factor is the other path divided by 10, e.g. 14
                        ' / 10 = 1.4, and 2 / 10 becomes division by 5. Column 5 gets 3.25, a path
                        ' of 32.5 on the same scale, and columns 7 and 8 get 133.35 and 25.4,
                        ' matching the case 5 factors 66.675 and 12.7 times 2.
                        Extinktion = GetExtFromTrans(Trans2(i)(0))
                        Trans2(i)(9) = GetTransFromExt(Extinktion / 5)
                        Trans2(i)(1) = GetTransFromExt(Extinktion * 1.4)
                        Trans2(i)(2) = GetTransFromExt(Extinktion * 2)
                        Trans2(i)(3) = GetTransFromExt(Extinktion * 4)
                        Trans2(i)(4) = GetTransFromExt(Extinktion * 5)
                        Trans2(i)(5) = GetTransFromExt(Extinktion * 3.25)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 13.335)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 2.54)

                        fTrans2(i)(9) = fTrans2(i)(0) / 5
                        fTrans2(i)(1) = fTrans2(i)(0) * 1.4
                        fTrans2(i)(2) = fTrans2(i)(0) * 2
                        fTrans2(i)(3) = fTrans2(i)(0) * 4
                        fTrans2(i)(4) = fTrans2(i)(0) * 5
                        fTrans2(i)(5) = fTrans2(i)(0) * 3.25
                        fTrans2(i)(7) = fTrans2(i)(0) * 13.335
                        fTrans2(i)(8) = fTrans2(i)(0) * 2.54

                    Next
                Case 1
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' From the 14 column the factors are path / 14, e.g. 20 / 14 ≈ 1.4285714
                        ' and 32.5 / 14 ≈ 2.3214286.
                        Extinktion = GetExtFromTrans(Trans2(i)(1))
                        Trans2(i)(9) = GetTransFromExt(Extinktion / 7)
                        Trans2(i)(0) = GetTransFromExt(Extinktion / 1.4)
                        Trans2(i)(2) = GetTransFromExt(Extinktion * 1.4285714)
                        Trans2(i)(3) = GetTransFromExt(Extinktion * 2.8571428)
                        Trans2(i)(4) = GetTransFromExt(Extinktion * 3.5714286)
                        Trans2(i)(5) = GetTransFromExt(Extinktion * 2.3214286)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 9.525)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 1.814285)

                        fTrans2(i)(9) = fTrans2(i)(1) / 7
                        fTrans2(i)(0) = fTrans2(i)(1) / 1.4
                        fTrans2(i)(2) = fTrans2(i)(1) * 1.4285714
                        fTrans2(i)(3) = fTrans2(i)(1) * 2.8571428
                        fTrans2(i)(4) = fTrans2(i)(1) * 3.5714286
                        fTrans2(i)(5) = fTrans2(i)(1) * 2.3214286
                        fTrans2(i)(7) = fTrans2(i)(1) * 9.525
                        fTrans2(i)(8) = fTrans2(i)(1) * 1.814285
                    Next
                Case 2
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' From the 20 column the factors are path / 20, e.g. 14 / 20 = 0.7 and
                        ' 133.35 / 20 = 6.6675.
                        Extinktion = GetExtFromTrans(Trans2(i)(2))
                        Trans2(i)(9) = GetTransFromExt(Extinktion / 10)
                        Trans2(i)(0) = GetTransFromExt(Extinktion / 2)
                        Trans2(i)(1) = GetTransFromExt(Extinktion * 0.7)
                        Trans2(i)(3) = GetTransFromExt(Extinktion * 2)
                        Trans2(i)(4) = GetTransFromExt(Extinktion * 2.5)
                        Trans2(i)(5) = GetTransFromExt(Extinktion * 1.625)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 6.6675)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 1.27)

                        fTrans2(i)(9) = fTrans2(i)(2) / 10
                        fTrans2(i)(0) = fTrans2(i)(2) / 2
                        fTrans2(i)(1) = fTrans2(i)(2) * 0.7
                        fTrans2(i)(3) = fTrans2(i)(2) * 2
                        fTrans2(i)(4) = fTrans2(i)(2) * 2.5
                        fTrans2(i)(5) = fTrans2(i)(2) * 1.625
                        fTrans2(i)(7) = fTrans2(i)(2) * 6.6675
                        fTrans2(i)(8) = fTrans2(i)(2) * 1.27

                    Next
                Case 3
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' From the 40 column the factors are path / 40, e.g. 50 / 40 = 1.25 and
                        ' 25.4 / 40 = 0.635.
                        Extinktion = GetExtFromTrans(Trans2(i)(3))
                        Trans2(i)(9) = GetTransFromExt(Extinktion / 20)
                        Trans2(i)(0) = GetTransFromExt(Extinktion / 4)
                        Trans2(i)(1) = GetTransFromExt(Extinktion * 0.35)
                        Trans2(i)(2) = GetTransFromExt(Extinktion / 2)
                        Trans2(i)(4) = GetTransFromExt(Extinktion * 1.25)
                        Trans2(i)(5) = GetTransFromExt(Extinktion * 0.8125)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 3.33375)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 0.635)

                        fTrans2(i)(9) = fTrans2(i)(3) / 20
                        fTrans2(i)(0) = fTrans2(i)(3) / 4
                        fTrans2(i)(1) = fTrans2(i)(3) * 0.35
                        fTrans2(i)(2) = fTrans2(i)(3) / 2
                        fTrans2(i)(4) = fTrans2(i)(3) * 1.25
                        fTrans2(i)(5) = fTrans2(i)(3) * 0.8125
                        fTrans2(i)(7) = fTrans2(i)(3) * 3.33375
                        fTrans2(i)(8) = fTrans2(i)(3) * 0.635
                    Next
                Case 4
                    For i = 0 To Trans2.GetUpperBound(0)
                        ' From the 50 column the factors are path / 50, e.g. 14 / 50 = 0.28 and
                        ' 133.35 / 50 = 2.667.
                        Extinktion = GetExtFromTrans(Trans2(i)(4))
                        Trans2(i)(9) = GetTransFromExt(Extinktion / 25)
                        Trans2(i)(0) = GetTransFromExt(Extinktion / 5)
                        Trans2(i)(1) = GetTransFromExt(Extinktion * 0.28)
                        Trans2(i)(2) = GetTransFromExt(Extinktion * 0.4)
                        Trans2(i)(3) = GetTransFromExt(Extinktion * 0.8)
                        Trans2(i)(5) = GetTransFromExt(Extinktion * 0.65)
                        Trans2(i)(7) = GetTransFromExt(Extinktion * 2.667)
                        Trans2(i)(8) = GetTransFromExt(Extinktion * 0.508)

                        fTrans2(i)(9) = fTrans2(i)(4) / 25
                        fTrans2(i)(0) = fTrans2(i)(4) / 5
                        fTrans2(i)(1) = fTrans2(i)(4) * 0.28
                        fTrans2(i)(2) = fTrans2(i)(4) * 0.4
                        fTrans2(i)(3) = fTrans2(i)(4) * 0.8
                        fTrans2(i)(5) = fTrans2(i)(4) * 0.65
                        fTrans2(i)(7) = fTrans2(i)(4) * 2.667
                        fTrans2(i)(8) = fTrans2(i)(4) * 0.508
                    Next
            End Select

            ' All ten columns of every row, the measured column included, are multiplied by that
            ' row's lamp factor and clamped to 0 to 1, so 0.98 * 1.05 = 1.029 is stored as 1.
            ' Column 6 is not derived above and only gets this scaling.
            For m As Integer = 0 To Trans2.GetUpperBound(0)
                For j As Integer = 0 To 9
                    Trans2(m)(j) = Trans2(m)(j) * LampCompensationFactor(m)

                    If Trans2(m)(j) > 1 Then Trans2(m)(j) = 1
                    If Trans2(m)(j) < 0 Then Trans2(m)(j) = 0
                Next
            Next
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateTrans", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Smooths Transmission into Transmission2 with a 27-point Gaussian window over offsets -13 to
    ''' 13. Each sum is divided by 10 to offset the factor 10 inside GAUSS and rounded to five
    ''' decimals. Three loops handle the left edge, the middle and the right edge.
    ''' </summary>
    Private Sub Glaetten()
        Dim i As Integer
        Dim zz As Integer
        Dim Lim As Integer
        Dim ErgGauss As Double

        Try
            Lim = 13
            For i = 0 To Lim - 1
                ErgGauss = 0

                For zz = -1 * Lim To Lim
                    ' Near the left edge a missing earlier point is replaced by Transmission(Lim -
                    ' zz), index 14 for zz = -1 and 26 for zz = -13, so at least 27 points are
                    ' needed.
                    If i + zz > -1 Then
                        ErgGauss = ErgGauss + (GAUSS(zz) * Transmission(i + zz))
                    Else
                        ErgGauss = ErgGauss + (GAUSS(zz) * Transmission(Lim - zz))
                    End If
                Next
                Transmission2(i) = Math.Round(ErgGauss / 10, 5)

            Next

            ' Interior points have 13 neighbours on both sides, so no bounds test is needed.
            For i = Lim To Transmission.GetUpperBound(0) - Lim
                ErgGauss = 0
                For zz = -1 * Lim To Lim
                    ErgGauss = ErgGauss + (GAUSS(zz) * Transmission(i + zz))
                Next
                Transmission2(i) = Math.Round(ErgGauss / 10, 5)
            Next
            For i = Transmission.GetUpperBound(0) - Lim + 1 To Transmission.GetUpperBound(0)
                ErgGauss = 0
                For zz = -1 * Lim To Lim
                    ' Near the right edge a point past the end is replaced by Transmission(i - Lim
                    ' + zz); with upper bound U, i = U and zz = 1 read index U - 12.
                    If i + zz <= Transmission.GetUpperBound(0) Then
                        ErgGauss = ErgGauss + (GAUSS(zz) * Transmission(i + zz))
                    Else
                        ErgGauss = ErgGauss + (GAUSS(zz) * Transmission(i - Lim + zz))
                    End If
                Next
                Transmission2(i) = Math.Round(ErgGauss / 10, 5)
            Next


        Catch ex As Exception
            ' A failure is logged, and only the points before the failing one have been written to
            ' Transmission2.
            WriteError("clsFarbe_Tools, Sub Glaetten", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gaussian weight for offset Z with Sigma 1.1, scaled by 10. It falls off fast: at Z = 3 it is
    ''' exp(-9 / 2.42) ≈ 0.024 of the centre weight.
    ''' </summary>
    Private Function GAUSS(ByVal Z As Integer) As Double
        Try
            Dim Sigma As Double = 1.1
            Return 10 * (1 / (Sigma * PI3) * Math.Exp(-(Z ^ 2 / (2 * Sigma ^ 2))))
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GAUSS, Z = " & Z.ToString(CI), ex)
            Return Z
        End Try
    End Function
    ''' <summary>
    ''' Passes the current radio button state and light list selection to the shared overload.
    ''' </summary>
    Private Function getK() As Double()
        Return getK(rbt2Grad.Checked, lstLicht.SelectedIndex)
    End Function
    ''' <summary>
    ''' Returns two constants chosen by Index, from one table when Grad2Checked is set and from
    ''' another otherwise. Indexes 7 and 8 give -99 in both slots; any other index outside 0 to 8,
    ''' such as -1 for no selection, leaves both at 0. Each call builds a new array.
    ''' </summary>
    Friend Shared Function getK(ByVal Grad2Checked As Boolean, ByVal Index As Integer) As Double()
        Dim MyArray(1) As Double

        If Grad2Checked Then
            Select Case Index
                Case 0
                    MyArray(0) = 185.2
                    MyArray(1) = 38.4
                Case 1
                    MyArray(0) = 172.3
                    MyArray(1) = 67.2
                Case 2
                    MyArray(0) = 175
                    MyArray(1) = 70
                Case 3
                    MyArray(0) = 173.51
                    MyArray(1) = 58.48
                Case 4
                    MyArray(0) = 172.99
                    MyArray(1) = 61.6
                Case 5
                    MyArray(0) = 172.22
                    MyArray(1) = 71.3
                Case 6
                    MyArray(0) = 176.68
                    MyArray(1) = 64.96
                Case 7
                    MyArray(0) = -99
                    MyArray(1) = -99
                Case 8
                    MyArray(0) = -99
                    MyArray(1) = -99

            End Select
        Else
            Select Case Index
                Case 0
                    MyArray(0) = 186.3
                    MyArray(1) = 38.2
                Case 1
                    MyArray(0) = 172.1
                    MyArray(1) = 66.7
                Case 2
                    MyArray(0) = 174.3
                    MyArray(1) = 69.4
                Case 3
                    MyArray(0) = 173.82
                    MyArray(1) = 58.13
                Case 4
                    MyArray(0) = 173.1456
                    MyArray(1) = 61.21
                Case 5
                    MyArray(0) = 171.76
                    MyArray(1) = 70.76
                Case 6
                    MyArray(0) = 176.65
                    MyArray(1) = 64.95
                Case 7
                    MyArray(0) = -99
                    MyArray(1) = -99
                Case 8
                    MyArray(0) = -99
                    MyArray(1) = -99

            End Select
        End If

        Return MyArray
    End Function
    ''' <summary>
    ''' Takes the table value at the middle of a step and multiplies it by the number of points the
    ''' step covers. The index Start + (interval + 1) / 2 is rounded by CInt, ties to even: Start 10
    ''' with interval 5 gives 13, and with interval 2 gives 11.5, stored as 12. LightType 1 reads
    ''' StrahlungFL11, 2 reads StrahlungA, anything else Strahlung.
    ''' </summary>
    Private Function GetMittelStrahlung(ByVal Start As Integer, ByVal interval As Integer, ByVal LightType As Integer) As Double
        Try
            Dim IndexStrahlung As Integer = CInt(Start + (interval + 1) / 2)
            If LightType = 1 Then
                Return StrahlungFL11(IndexStrahlung) * (interval + 1)
            ElseIf LightType = 2 Then
                Return StrahlungA(IndexStrahlung) * (interval + 1)
            Else
                Return Strahlung(IndexStrahlung) * (interval + 1)
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetMittelStrahlung, Start = " & Start.ToString(CI) & ", interval = " & interval.ToString(CI) & ", LightType = " & LightType.ToString(CI), ex)
        End Try
        ' Reached only after a logged exception, such as an index past a table's end, since every
        ' branch above returns.
        Return -99
    End Function

End Class
