' Computes colour and colour-number results from measured transmission spectra and builds data
' rows from them. Transmission values sit in Trans2 (wavelength row, cuvette column) and
' tristimulus values in FF, FFFL, FFA and FFDev (component, Dif, cuvette column). Most methods
' pick the column with the shared KuevettenIndex, read the path length by applying Val to
' FirstCuvette, and write results into form-level arrays indexed by Dif. FillDeltaRow only copies
' values already in those arrays, so the Calculate methods must run first. Every method catches
' its own exceptions and reports them through WriteError; any results it did not reach keep their
' preset or earlier values.
Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region "Improved and euclidean Color values and Lab2k "
#End Region

    ''' <summary>
    ''' Appends one row to DETable holding every stored result for Dif, the matching error values,
    ''' the current list and radio-button selections, a date string and the user name.
    ''' </summary>
    Private Sub FillDeltaRow(ByVal Dif As Integer)
        Try
            ' The row is added only at the end, so an exception part-way through logs the error
            ' and leaves DETable unchanged.
            Dim dr As DataRow = DETable.NewRow
            ' The ID is the row count before adding, so rows are numbered 0, 1, 2 … as long as no
            ' rows are removed.
            dr(RefFieldNames(47)) = DETable.Rows.Count  'ID
            dr(RefFieldNames(0)) = txtProbe.Text 'Probenname
            dr(RefFieldNames(1)) = LStern(Dif)(KuevettenIndex)  'L stern
            dr(RefFieldNames(2)) = aStern(Dif)(KuevettenIndex)  'a stern
            dr(RefFieldNames(3)) = bStern(Dif)(KuevettenIndex)  'b stern
            dr(RefFieldNames(4)) = cStern(Dif)  'chroma (color saturation)
            dr(RefFieldNames(5)) = Hab(Dif)     'hue
            dr(RefFieldNames(6)) = FF(0)(Dif)(KuevettenIndex) 'X
            dr(RefFieldNames(7)) = FF(1)(Dif)(KuevettenIndex) 'Y
            dr(RefFieldNames(8)) = FF(2)(Dif)(KuevettenIndex) 'Z
            dr(RefFieldNames(9)) = ustern(Dif) 'u stern
            dr(RefFieldNames(Trubgrenze)) = vstern(Dif)     'v stern
            dr(RefFieldNames(11)) = Suv(Dif)     'saturation (Norm EN 28888:1992)
            dr(RefFieldNames(12)) = cuv(Dif)    'chroma (color saturation)
            dr(RefFieldNames(13)) = huv(Dif)     'hue
            dr(RefFieldNames(14)) = HunterL(Dif) ' Hunter L
            dr(RefFieldNames(15)) = Huntera(Dif) ' Hunter a
            dr(RefFieldNames(16)) = Hunterb(Dif) ' Hunter b
            dr(RefFieldNames(17)) = HunterC(Dif) ' Hunter C
            dr(RefFieldNames(18)) = HunterH(Dif) ' Hunter H

            dr(RefFieldNames(19)) = FFFL(0)(Dif)(KuevettenIndex) 'X FL11
            dr(RefFieldNames(20)) = FFFL(1)(Dif)(KuevettenIndex) 'Y FL11
            dr(RefFieldNames(21)) = FFFL(2)(Dif)(KuevettenIndex) 'Z FL11
            dr(RefFieldNames(22)) = L99(Dif)     'L DIN 6176
            dr(RefFieldNames(23)) = a99(Dif)    'a DIN 6176
            dr(RefFieldNames(24)) = b99(Dif)    'b DIN 6176
            dr(RefFieldNames(25)) = FFA(0)(Dif)(KuevettenIndex) 'X A
            dr(RefFieldNames(26)) = FFA(1)(Dif)(KuevettenIndex) 'Y A
            dr(RefFieldNames(27)) = FFA(2)(Dif)(KuevettenIndex) 'Z A
            dr(RefFieldNames(28)) = FFDev(0)(Dif)(KuevettenIndex) 'X Dev
            dr(RefFieldNames(29)) = FFDev(1)(Dif)(KuevettenIndex) 'Y Dev
            dr(RefFieldNames(30)) = FFDev(2)(Dif)(KuevettenIndex) 'Z Dev
            dr(RefFieldNames(31)) = fL(Dif)(KuevettenIndex)  'fehler L stern
            dr(RefFieldNames(32)) = fa(Dif)(KuevettenIndex)  'fehler a stern
            dr(RefFieldNames(33)) = fb(Dif)(KuevettenIndex)  'fehler b stern
            dr(RefFieldNames(34)) = fc(Dif)  'fehler chroma (color saturation)
            dr(RefFieldNames(35)) = fHab(Dif)     'fehler hue
            dr(RefFieldNames(36)) = fFF(0)(Dif)(KuevettenIndex) 'ID FF[i]
            dr(RefFieldNames(37)) = fFF(1)(Dif)(KuevettenIndex) 'ID FF[i]
            dr(RefFieldNames(38)) = fFF(2)(Dif)(KuevettenIndex) 'ID FF[i]
            dr(RefFieldNames(39)) = fHL(Dif) 'Hunter L
            dr(RefFieldNames(40)) = fHa(Dif) 'Hunter a
            dr(RefFieldNames(41)) = fHb(Dif) 'Hunter b
            dr(RefFieldNames(42)) = fustern(Dif) 'u stern
            dr(RefFieldNames(43)) = fvstern(Dif)     'v stern
            dr(RefFieldNames(44)) = fSuv(Dif)     'saturation (Norm EN 28888:1992)
            dr(RefFieldNames(45)) = fcuv(Dif)    'chroma (color saturation)
            dr(RefFieldNames(46)) = fhuv(Dif)     'hue
            ' Columns 48 to 53 store the selected list indexes and the cuvette index, which record
            ' the settings the values were computed with.
            dr(RefFieldNames(48)) = lstIntegration.SelectedIndex
            ' Column 49 is stored as 0 when rbt2Grad is checked and 1 otherwise.
            If rbt2Grad.Checked = True Then
                dr(RefFieldNames(49)) = 0
            Else
                dr(RefFieldNames(49)) = 1
            End If
            dr(RefFieldNames(50)) = lstLicht.SelectedIndex
            dr(RefFieldNames(51)) = KuevettenIndex
            dr(RefFieldNames(52)) = lstFarbmessung.SelectedIndex
            dr(RefFieldNames(53)) = lstDE.SelectedIndex
            dr(RefFieldNames(54)) = MyParent.Get_Date_String
            dr(RefFieldNames(55)) = MyParent._MN_User.User_Name
            dr(RefFieldNames(56)) = String.Empty
            dr(RefFieldNames(57)) = String.Empty
            dr(RefFieldNames(58)) = False
            ' Column 58 is always False and columns 56 and 57 are empty strings for a freshly
            ' added row.
            DETable.Rows.Add(dr)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub FillDeltaRow, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a row the caller supplies with fixed reference values, using the same column layout as
    ''' FillDeltaRow; the caller is responsible for adding the row to a table.
    ''' </summary>
    Private Sub FillNULLRefRow(ByRef dr As DataRow)

        Try
            ' These fixed values do not depend on any measurement or on the controls, so the
            ' reference row is the same on every call except for the date in column 54.
            dr(RefFieldNames(47)) = 0 'ID
            dr(RefFieldNames(0)) = "NULL" 'Probenname
            dr(RefFieldNames(1)) = 100 'L stern
            For i As Integer = 2 To 5
                dr(RefFieldNames(i)) = 0    'a stern, b stern, chroma, hue
            Next
            dr(RefFieldNames(6)) = 95.05 'X
            dr(RefFieldNames(7)) = 100 'Y
            dr(RefFieldNames(8)) = 108.88 'Z
            For i As Integer = 9 To 13
                dr(RefFieldNames(i)) = 0 'ustern,'vstern,'saturation,'chroma,hue
            Next
            dr(RefFieldNames(14)) = 100
            For i As Integer = 15 To 18
                dr(RefFieldNames(i)) = 0  'Hunter a,b ,Chroma,Hue 
            Next
            dr(RefFieldNames(19)) = 100.9 'X FL11
            dr(RefFieldNames(20)) = 100 'Y FL11
            dr(RefFieldNames(21)) = 64.27 'Z FL11
            dr(RefFieldNames(22)) = 100   'L DIN 6176
            dr(RefFieldNames(23)) = 0    'a DIN 6176
            dr(RefFieldNames(24)) = 0    'b DIN 6176
            dr(RefFieldNames(25)) = 109.85 'X A
            dr(RefFieldNames(26)) = 100 'Y A
            dr(RefFieldNames(27)) = 35.58 'Z A
            dr(RefFieldNames(28)) = 97.1 'X Dev
            dr(RefFieldNames(29)) = 100 'Y Dev
            dr(RefFieldNames(30)) = 107.2 'Z Dev

            ' The fixed error columns use 0.05 for the lightness-type values and 0.2 or 0.3 for
            ' the others.
            dr(RefFieldNames(31)) = 0.05  'fehler L stern
            For i As Integer = 32 To 38
                dr(RefFieldNames(i)) = 0.2   'fehler a stern,'fehler b stern,'fehler chroma, hue
            Next
            dr(RefFieldNames(39)) = 0.05 'Hunter L
            For i As Integer = 40 To 46
                dr(RefFieldNames(i)) = 0.3 'Hunter a,b , 'ustern,'vstern,'saturation,'chroma,hue
            Next
            dr(RefFieldNames(48)) = 0  'Integration Index
            dr(RefFieldNames(49)) = 0  '2grad Index
            dr(RefFieldNames(50)) = 1  'Type Index
            dr(RefFieldNames(51)) = 1  'KuevettenIndex
            dr(RefFieldNames(52)) = 0 'MessartenIndex
            dr(RefFieldNames(53)) = 0
            dr(RefFieldNames(54)) = MyParent.Get_Date_String
            ' The author column holds "SYSTEM" rather than the logged-in user name that
            ' FillDeltaRow writes.
            dr(RefFieldNames(55)) = "SYSTEM"
            dr(RefFieldNames(56)) = String.Empty
            dr(RefFieldNames(57)) = String.Empty
            dr(RefFieldNames(58)) = False
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub FillNULLRefRow, dr = " & dr.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a transmission Tr measured over the FirstCuvette path length into the transmission
    ''' expected over path length Dicke, by scaling the absorbance.
    ''' </summary>
    Private Function GetRadiation(ByVal Tr As Double, ByVal Dicke As Double) As Double
        GetRadiation = Tr
        Try
            ' cuv is the ratio of the two path lengths; at a ratio of 1, Tr is only rounded.
            Dim cuv As Double = Dicke / Val(FirstCuvette.Trim)
            If cuv <> 1 Then
                ' Example: Tr = 0.5, Dicke = 20, FirstCuvette "10" gives cuv 2, absorbance
                ' log10(2) = 0.30103, doubled to 0.60206, so the result is 10^-0.60206 = 0.25.
                GetRadiation = Math.Log10(1 / Tr)
                GetRadiation *= cuv
                GetRadiation = 1 / (10 ^ GetRadiation)
                ' Results above 0.9997 become exactly 1, which keeps near-clear samples from
                ' showing a tiny absorbance.
                If GetRadiation > 0.9997 Then GetRadiation = 1
                If GetRadiation < 0 Then GetRadiation = 0
            End If
        Catch ex As Exception
            ' On an exception the function falls back to the unscaled Tr, which is still rounded
            ' to 5 decimals afterwards.
            WriteError("clsFarbe_Tools, Function GetRadiation, Tr = " & Tr.ToString(CI) & " Dicke = " & Dicke.ToString(CI), ex)
        End Try
        'wert auf 5 Stellen runden, um "Rausschmieren der Dezimalstelle" zu entgehen
        GetRadiation = Math.Round(GetRadiation, 5)

    End Function

    ''' <summary>
    ''' Returns the absorbance log10(1/T); for example, T = 0.5 gives 0.30103.
    ''' </summary>
    Private Function GetExtFromTrans(ByVal Trans1 As Double) As Double
        Try
            GetExtFromTrans = Math.Log10(1 / Trans1)
            ' Absorbances under 0.0003 become 0, including the negative values produced by T above
            ' 1.
            If GetExtFromTrans < 0.0003 Then GetExtFromTrans = 0
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetExtFromTrans, Trans = " & Trans.ToString, ex)
            ' -99 is the failure value that callers must test for.
            GetExtFromTrans = -99
        End Try
    End Function

    ''' <summary>
    ''' Inverse of GetExtFromTrans: T = 10^-E, so E = 0.30103 gives 0.5, rounded to 5 decimals.
    ''' </summary>
    Private Function GetTransFromExt(ByVal Ext1 As Double) As Double
        Try
            Dim aTrans As Double = 1 / (10 ^ Ext1)
            ' E = 0.0001 gives 0.99977, which is above 0.9997 and so becomes exactly 1.
            If aTrans > 0.9997 Then aTrans = 1
            GetTransFromExt = Math.Round(aTrans, 5)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetTransFromExt, Ext = " & Ext.ToString, ex)
            GetTransFromExt = -99
        End Try
    End Function

#Region "Sub CalculateNormierung"
    ''' <summary>
    ''' Rescales the white-point tristimulus values of all four illuminant sets so that each Y
    ''' becomes 100, keeping the X:Y:Z proportions.
    ''' </summary>
    Private Sub CalculateNormierung()
        Try
            'Calculate CIE Faktor
            CIEFaktor = 100.0 / Yn
            ' Each factor is taken from the old Y before that Y is overwritten with 100. Example:
            ' Yn 50 gives CIEFaktor 2, so an Xn of 47.5 becomes 95.
            CIEFaktorFL11 = 100.0 / YnFL11
            CIEFaktorDev = 100.0 / YnDev
            CIEFaktorA = 100.0 / YnA
            ' After one call every Y is 100, so a repeated call uses factors of 1 and changes
            ' nothing.
            Xn = Xn * CIEFaktor
            Yn = 100.0
            Zn = Zn * CIEFaktor
            XnFL11 = XnFL11 * CIEFaktorFL11
            YnFL11 = 100.0
            ZnFL11 = ZnFL11 * CIEFaktorFL11
            XnDev = XnDev * CIEFaktorDev
            YnDev = 100.0
            ZnDev = ZnDev * CIEFaktorDev
            XnA = XnA * CIEFaktorA
            YnA = 100.0
            ZnA = ZnA * CIEFaktorA
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateNormierung", ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateHess"
    ''' <summary>
    ''' Computes the HI value and its error from the absorbances at 450, 460, 540 and 620 nm,
    ''' divided by the path length.
    ''' </summary>
    Private Sub CalculateHess(ByVal Dif As Integer)
        Try
            ' The shown index-to-wavelength pairs fit row = wavelength − 360, so row 90 is 450 nm.
            Dim E450 As Double = Math.Log10(1 / Trans2(90)(KuevettenIndex))   'log of 1/transmission at 450 nm Blue
            Dim E460 As Double = Math.Log10(1 / Trans2(100)(KuevettenIndex))   'log of 1/transmission at 460 nm Blue
            Dim E540 As Double = Math.Log10(1 / Trans2(180)(KuevettenIndex))   'log of 1/transmission at 540 nm Green
            Dim E620 As Double = Math.Log10(1 / Trans2(260)(KuevettenIndex))   'log of 1/transmission at 620 nm Red
            Dim Fehler450 As Double
            Dim Fehler460 As Double
            Dim Fehler540 As Double
            Dim Fehler620 As Double
            Const b As Double = 22.89 'betaB
            Const c As Double = 43.45 'betaR
            Const d As Double = 162.38 'deltaGB
            Const e As Double = 6.0
            ' Absorbances of 0.003 or less count as 0.
            If E450 <= 0.003 Then E450 = 0
            If E460 <= 0.003 Then E460 = 0
            If E540 <= 0.003 Then E540 = 0
            If E620 <= 0.003 Then E620 = 0
            ' Below an absorbance of 0.501 the fixed instrument error frmUVIS.G_Error is used;
            ' from 0.501 up the error is 1 % of the absorbance.
            If E450 < 0.501 Then Fehler450 = frmUVIS.G_Error Else Fehler450 = 0.01 * E450
            If E460 < 0.501 Then Fehler460 = frmUVIS.G_Error Else Fehler460 = 0.01 * E460
            If E540 < 0.501 Then Fehler540 = frmUVIS.G_Error Else Fehler540 = 0.01 * E540
            If E620 < 0.501 Then Fehler620 = frmUVIS.G_Error Else Fehler620 = 0.01 * E620

            Dim E620Fehler As Double = c * E620
            Dim E540Fehler As Double = d * E540
            Dim E460Fehler As Double = b * (E450 + E460) / 2
            Dim E620FehlerG As Double = c * Fehler620
            Dim E540FehlerG As Double = d * Fehler540
            Dim E460FehlerG As Double = b * (Fehler450 + Fehler460) / 2
            ' The sum weights the 620 nm, 540 nm and mean blue absorbances by 43.45, 162.38 and
            ' 22.89, then multiplies by 6.
            Dim DE = (E620Fehler + E540Fehler + E460Fehler) * e
            Dim DEF = (E620FehlerG + E540FehlerG + E460FehlerG) * e
            Dim a2 As Double = Val(FirstCuvette)
            Dim v2 As Double = 0.01
            ' Example: E620 0.1, E540 0.05, E450 = E460 = 0.2 gives 4.345 + 8.119 + 4.578 =
            ' 17.042, times 6 = 102.252; with path length 10 the result is 10.2.
            HI(Dif) = Math.Round(DE / a2, 1)
            ' The error adds a path-length term of 0.01·DE/a2²; in the example that is
            ' 0.01·102.252/100 ≈ 0.0102.
            fHI(Dif) = DEF / a2 + v2 * DE / (a2 ^ 2)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateHess, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateASTM"
    ''' <summary>
    ''' Derives the ASTM colour from the tristimulus values in cuvette column 5, regardless of
    ''' KuevettenIndex, after Check_XYZ_For_C2 converts them for the selected illuminant.
    ''' </summary>
    Private Sub CalculateASTM(ByVal Dif As Integer)
        Try
            Dim Trans_C2() As Double = Farbrechner.Check_XYZ_For_C2(FF(0)(Dif)(5), FF(1)(Dif)(5), FF(2)(Dif)(5), lstLicht.SelectedIndex, True)
            ' ASTMString stores the labelled text result for display and ASTMWert stores the
            ' numeric result from Calculate_ASTM2.
            ASTMString(Dif) = "ASTM Color ISO 2049, 32.5 mm : " & Farbrechner.Calculate_ASTM(Trans_C2(0), Trans_C2(1), Trans_C2(2))
            ASTMWert(Dif) = Farbrechner.Calculate_ASTM2(Trans_C2(0), Trans_C2(1), Trans_C2(2))
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateASTM, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateDIN99"
    ''' <summary>
    ''' Converts the stored L*, a*, b* and their errors with Get_L99; LStern, aStern, bStern and fL,
    ''' fa, fb must already be filled for this Dif and cuvette.
    ''' </summary>
    Private Sub CalculateDIN99(ByVal Dif As Integer)
        Try
            Dim Temp()() As Double = Farbrechner.Get_L99(LStern(Dif)(KuevettenIndex), aStern(Dif)(KuevettenIndex), bStern(Dif)(KuevettenIndex), fL(Dif)(KuevettenIndex), fa(Dif)(KuevettenIndex), fb(Dif)(KuevettenIndex))
            ' In Temp, row k is L, a, b, C or H in that order; column 0 holds the value and column
            ' 1 holds its error.
            L99(Dif) = Temp(0)(0)
            a99(Dif) = Temp(1)(0)
            b99(Dif) = Temp(2)(0)
            C99(Dif) = Temp(3)(0)
            H99(Dif) = Temp(4)(0)
            dL99(Dif) = Temp(0)(1)
            da99(Dif) = Temp(1)(1)
            db99(Dif) = Temp(2)(1)
            dC99(Dif) = Temp(3)(1)
            dH99(Dif) = Temp(4)(1)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateDIN99, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateRGBColors"
    ''' <summary>
    ''' Converts the tristimulus values in cuvette column 6 to RGB, then derives HSB, CMYK, YUV and
    ''' HSL from that same RGB triple.
    ''' </summary>
    Private Sub CalculateRGBColors(ByVal Dif As Integer)
        Try
            'RGB
            Dim tmpRGB() As Integer = Farbrechner.XYZ_To_RGB(FF(0)(Dif)(6), FF(1)(Dif)(6), FF(2)(Dif)(6))
            ' Dif 0 is stored in column 0 of every result array; any other Dif is stored in column
            ' 1.
            If Dif = 0 Then
                RGB(0)(0) = tmpRGB(0)
                RGB(1)(0) = tmpRGB(1)
                RGB(2)(0) = tmpRGB(2)
            Else
                RGB(0)(1) = tmpRGB(0)
                RGB(1)(1) = tmpRGB(1)
                RGB(2)(1) = tmpRGB(2)
            End If
            ' The computed colour is shown as the back colour of cmdShowColor.
            Dim FarbeX As Color = Color.FromArgb(RGB(0)(Dif), RGB(1)(Dif), RGB(2)(Dif))
            cmdShowColor.BackColor = FarbeX
            'HSB
            Dim tmpHSB() As Double = Farbrechner.RGB_To_HSB(tmpRGB(0), tmpRGB(1), tmpRGB(2))
            If Dif = 0 Then
                HSB(0)(0) = tmpHSB(0) 'H
                HSB(1)(0) = tmpHSB(1) 'S
                HSB(2)(0) = tmpHSB(2) 'B
            Else
                HSB(0)(1) = tmpHSB(0) 'H
                HSB(1)(1) = tmpHSB(1) 'S
                HSB(2)(1) = tmpHSB(2) 'B
            End If
            'CMYK
            Dim tmpCMYK() As Double = Farbrechner.RGB_To_CMYK(tmpRGB(0), tmpRGB(1), tmpRGB(2))
            If Dif = 0 Then
                CMYK(0)(0) = tmpCMYK(0)
                CMYK(1)(0) = tmpCMYK(1)
                CMYK(2)(0) = tmpCMYK(2)
                CMYK(3)(0) = tmpCMYK(3)
            Else
                CMYK(0)(1) = tmpCMYK(0)
                CMYK(1)(1) = tmpCMYK(1)
                CMYK(2)(1) = tmpCMYK(2)
                CMYK(3)(1) = tmpCMYK(3)
            End If

            'YUV
            Dim tmpYUV() As Double = Farbrechner.RGB_To_YUV(tmpRGB(0), tmpRGB(1), tmpRGB(2))
            If Dif = 0 Then
                YUV(0)(0) = tmpYUV(0)
                YUV(1)(0) = tmpYUV(1)
                YUV(2)(0) = tmpYUV(2)
            Else
                YUV(0)(1) = tmpYUV(0)
                YUV(1)(1) = tmpYUV(1)
                YUV(2)(1) = tmpYUV(2)
            End If

            'HSL
            Dim tmpHSL() As Double = Farbrechner.RGB_To_HSL(tmpRGB(0), tmpRGB(1), tmpRGB(2))
            If Dif = 0 Then
                HSL(0)(0) = tmpHSL(0)
                HSL(1)(0) = tmpHSL(1)
                HSL(2)(0) = tmpHSL(2)
            Else
                HSL(0)(1) = tmpHSL(0)
                HSL(1)(1) = tmpHSL(1)
                HSL(2)(1) = tmpHSL(2)
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateRGBColors, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateHunter"
    ''' <summary>
    ''' Computes Hunter L, a, b, chroma and hue with their errors from the tristimulus values and
    ''' the white point Xn, Yn, Zn.
    ''' </summary>
    Private Sub CalculateHunter(ByVal Dif As Integer)
        Try
            '-99 is the standard fallback, if failure value is already calculated, so nothing is done
            If kk(0) > -99 Then
                ' The block runs only when kk(0) is above -99; otherwise every Hunter array keeps
                ' its earlier values.
                HunterL(Dif) = clsColor.Get_Hunter_L(FF(1)(Dif)(KuevettenIndex))
                Huntera(Dif) = clsColor.Get_Hunter_a(FF(0)(Dif)(KuevettenIndex), Xn, FF(1)(Dif)(KuevettenIndex), kk(0))
                Hunterb(Dif) = clsColor.Get_Hunter_b(FF(1)(Dif)(KuevettenIndex), FF(2)(Dif)(KuevettenIndex), Zn, kk(1))

                Dim fHunterLab() As Double = Farbrechner.Get_Error_Hunter_Lab(FF(0)(Dif)(KuevettenIndex), fFF(0)(Dif)(KuevettenIndex), FF(1)(Dif)(KuevettenIndex), fFF(1)(Dif)(KuevettenIndex), FF(2)(Dif)(KuevettenIndex), fFF(2)(Dif)(KuevettenIndex), Xn, Yn, fFn(1)(Dif)(KuevettenIndex), Zn, kk(0), kk(1))
                fHL(Dif) = fHunterLab(0)
                fHa(Dif) = fHunterLab(1)
                fHb(Dif) = fHunterLab(2)
                ' When L is above 99.85 and both |a| and |b| are below 0.8, a and b are set to 0.
                ' The sample is then treated as neutral, so the chroma below becomes 0 and the hue
                ' is set to 0.
                If HunterL(Dif) > 99.85 AndAlso (Math.Abs(Huntera(Dif)) < 0.8 And Math.Abs(Hunterb(Dif)) < 0.8) Then
                    Huntera(Dif) = 0
                    Hunterb(Dif) = 0
                End If
                HunterC(Dif) = clsColor.Get_C_Stern(Huntera(Dif), Hunterb(Dif))
                fHC(Dif) = Farbrechner.Get_Error_Hunter_C(Huntera(Dif), fHa(Dif), Hunterb(Dif), fHb(Dif))
                ' The hue is set to 0 for zero chroma instead of calling Get_H with a = b = 0.
                If HunterC(Dif) = 0 Then
                    HunterH(Dif) = 0
                    fHH(Dif) = 0
                Else
                    HunterH(Dif) = Farbrechner.Get_H(Huntera(Dif), Hunterb(Dif))  '(0 polnt is in the right center of x axle, 90 is top of Y axle, 130 is bottom left on "o"-clock position)
                    fHH(Dif) = Farbrechner.Get_Error_Hunter_H(Huntera(Dif), fHa(Dif), Hunterb(Dif), fHb(Dif))
                End If
                ' NaN errors from the hue or chroma formulas are stored as 0.
                If Double.IsNaN(fHH(Dif)) Then fHH(Dif) = 0
                If Double.IsNaN(fHC(Dif)) Then fHC(Dif) = 0
                ' L, a, b and C are rounded to the configured FehlerStellen decimals, the hue
                ' always to 2.
                HunterL(Dif) = Math.Round(HunterL(Dif), MyParent._Messungen.FehlerStellen)
                Huntera(Dif) = Math.Round(Huntera(Dif), MyParent._Messungen.FehlerStellen)
                Hunterb(Dif) = Math.Round(Hunterb(Dif), MyParent._Messungen.FehlerStellen)
                HunterC(Dif) = Math.Round(HunterC(Dif), MyParent._Messungen.FehlerStellen)
                HunterH(Dif) = Math.Round(HunterH(Dif), 2)
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateHunter, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateDINFärbung"
    ''' <summary>
    ''' Computes four dye-concentration values from the absorbances at 436, 525, 620 and 410 nm,
    ''' corrected at 436 and 410 nm.
    ''' </summary>
    Private Sub CalculateDINFärbung(ByVal Dif As Integer)
        Try
            'Meaning of variables:
            'Extinktion  = absorbance

            Dim Extinktion As Double = Math.Log((1 / Trans2(76)(KuevettenIndex)), 10) * Farbrechner.Get_Trans_Correction_Factor(436)   ' At 436 nm
            ' Absorbances below 0.003 count as 0.
            If Extinktion < 0.003 Then Extinktion = 0
            ' Example: absorbance 0.2 with path length 10 gives 0.2/10·1000 = 20.0.
            Faerbung(Dif)(0) = Math.Round((Extinktion / Val(FirstCuvette)) * 1000, 1)   'MGProLiter simple
            ' Up to 0.501 the error is a fixed 0.003 absorbance, not frmUVIS.G_Error; above that
            ' it is 1 % of the absorbance.
            If Extinktion <= 0.501 Then fFaerbung(Dif)(0) = (0.003 / Val(FirstCuvette)) * 1000 Else fFaerbung(Dif)(0) = (0.01 * Extinktion / Val(FirstCuvette)) * 1000

            Extinktion = Math.Log((1 / Trans2(165)(KuevettenIndex)), 10)    ' At 525 nm
            If Extinktion < 0.003 Then Extinktion = 0
            Faerbung(Dif)(1) = Math.Round((Extinktion / Val(FirstCuvette)) * 1000, 1)
            If Extinktion <= 0.501 Then fFaerbung(Dif)(1) = (0.003 / Val(FirstCuvette)) * 1000 Else fFaerbung(Dif)(1) = (0.01 * Extinktion / Val(FirstCuvette)) * 1000

            Extinktion = Math.Log((1 / Trans2(260)(KuevettenIndex)), 10)    ' At 620 nm
            If Extinktion < 0.003 Then Extinktion = 0
            Faerbung(Dif)(2) = Math.Round((Extinktion / Val(FirstCuvette)) * 1000, 1)
            If Extinktion <= 0.501 Then fFaerbung(Dif)(2) = (0.003 / Val(FirstCuvette)) * 1000 Else fFaerbung(Dif)(2) = (0.01 * Extinktion / Val(FirstCuvette)) * 1000

            Extinktion = Math.Log((1 / Trans2(50)(KuevettenIndex)), 10) * Farbrechner.Get_Trans_Correction_Factor(410)    ' At 410 nm
            If Extinktion < 0.003 Then Extinktion = 0
            ' Example: absorbance 0.1, path length 10 gives 0.1/0.000462 ≈ 216.5.
            Faerbung(Dif)(3) = Math.Round(Extinktion / (Val(FirstCuvette) * 0.0000462), 1)
            If Extinktion <= 0.501 Then fFaerbung(Dif)(3) = (0.003 / (Val(FirstCuvette) * 0.0000462)) Else fFaerbung(Dif)(3) = (0.01 * Extinktion / (Val(FirstCuvette) * 0.0000462))
            ' Values from 2 to 250 are rounded to a whole number, so 216.5 becomes 216.
            If Faerbung(Dif)(3) >= 2.0 And Faerbung(Dif)(3) <= 250.0 Then Faerbung(Dif)(3) = Math.Round(Faerbung(Dif)(3), 0)
            ' Values above 250 are rounded to the nearest 10: 432.9 → 43.29 + 0.5 → floor 43 →
            ' 430.
            If Faerbung(Dif)(3) > 250 Then
                Faerbung(Dif)(3) = Faerbung(Dif)(3) / 10
                Faerbung(Dif)(3) = Faerbung(Dif)(3) + 0.5
                Faerbung(Dif)(3) = Math.Floor(Faerbung(Dif)(3))
                Faerbung(Dif)(3) = Faerbung(Dif)(3) * 10
            End If
            ' This runs last, so anything below 2 reports 0, including 1.96, which was never
            ' rounded up.
            If Faerbung(Dif)(3) < 2 Then Faerbung(Dif)(3) = 0
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateDINFärbung, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

#Region "Sub CalculateICUMSA"
    ''' <summary>
    ''' Computes the ICUMSA colour at 420 nm from the absorbance, the path length and either a Brix
    ''' value or a mass taken from txtICUMSA.
    ''' </summary>
    Private Sub CalculateICUMSA(ByVal Dif As Integer)
        Try

            Dim dicke As Double     'thickness cuvette (cm)
            Dim E As Double         'extinction
            Dim C As Double         'concentration in g/ml * 100
            Dim CFehler As Double   'random error

            Dim T_str As String = String.Empty
            Dim Brix As Double = 0  'Brix
            ' Commas become points because Val parses only a point as the decimal separator.
            T_str = txtICUMSA.Text.Replace(",", ".")
            ' ICUMSA stays -99 when the Brix or mass input is zero or cannot be parsed.
            ICUMSA(Dif) = -99
            ' The path length is divided by 10 to give the cm thickness noted above.
            dicke = Val(FirstCuvette) / 10
            Dim bias As Double = 0.001
            E = Math.Log(1 / Trans2(60)(KuevettenIndex), 10) * Farbrechner.Get_Trans_Correction_Factor(420)    'At 420 nm
            If E < 0.003 Then E = 0
            ' Example: absorbance 0.1, FirstCuvette "10" gives dicke 1 and C = 100.
            C = 1000 * E / dicke
            CFehler = 0
            'random error and bias error of absorption
            If E < 0.501 Then
                ' Below 0.501 the error is the fixed absorbance error plus a bias term of 0.001
                ' divided by dicke squared.
                CFehler = 1000 * frmUVIS.G_Error / dicke
                CFehler += ((1000 * frmUVIS.G_Error * bias) / (dicke ^ 2))
            Else
                ' From 0.501 up the error is 1 % of C, 10·E/dicke, plus the same kind of bias
                ' term.
                CFehler = (10 * E / dicke)
                CFehler += ((10 * E * bias) / (dicke ^ 2))
            End If
            ' BrixColor 0 treats the input as Brix and divides directly; with C = 100 and Brix 50
            ' the result is 2.0.
            If MyParent._Color_Settings.BrixColor = 0 Then
                Brix = Val(T_str)
                If Brix > 0 Then
                    ICUMSA(Dif) = C / Brix
                    fICUMSA(Dif) = CFehler / Brix
                End If
            Else
                Dim Masse As Double = Val(T_str)
                If Masse <> 0 Then
                    ' Any non-zero mass is used, including a negative one; the error is then
                    ' scaled by Get_ICUMSA_Factor for that mass.
                    ICUMSA(Dif) = (C * 100) / (Masse * 1.22961)
                    fICUMSA(Dif) = (CFehler * 100) / (Masse * 1.22961)
                    Dim ICUMSAFac As Double = Get_ICUMSA_Factor(Masse)
                    fICUMSA(Dif) *= ICUMSAFac
                End If
            End If
            ' Only the value is rounded to 2 decimals; fICUMSA keeps full precision.
            ICUMSA(Dif) = Math.Round(ICUMSA(Dif), 2)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateICUMSA, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Computes EBC from the corrected absorbance at 430 nm in Trans2 column 0 and converts EBC to
    ''' ASBC.
    ''' </summary>
    Private Sub CalculateBierFarbe(ByVal Dif As Integer)
        Try
            Dim T_str As String = String.Empty
            Dim E As Double
            Dim Corr As Double = 0.0
            EBC(Dif) = -99
            ASBC(Dif) = -99
            T_str = txtICUMSA.Text.Replace(",", ".")
            Corr = Val(T_str)
            ' txtICUMSA is reused as a multiplier; an empty, zero or unparseable entry gives 1.
            If Corr = 0.0 Then Corr = 1
            E = Math.Log10(1 / Trans2(70)(0)) * Farbrechner.Get_Trans_Correction_Factor(430)    'At 430 nm
            If E < 0.003 Then E = 0
            ' Example: absorbance 0.4, multiplier 1 gives EBC 10.0.
            EBC(Dif) = E * 25 * Corr
            ' Below 0.501 the error comes from the fixed absorbance error; otherwise it is 1 % of
            ' the EBC value (0.25·E = 25·E/100).
            If E < 0.501 Then dEBC(Dif) = 25 * frmUVIS.G_Error * Corr Else dEBC(Dif) = 0.25 * E * Corr
            ' The ASBC value is the rounded EBC times 0.508, so 10.0 becomes 5.08 and is rounded
            ' to 5.1.
            EBC(Dif) = Math.Round(EBC(Dif), 1)
            dEBC(Dif) = Math.Round(dEBC(Dif), 1)
            'Conversion EBC to ASBC
            ASBC(Dif) = Math.Round(EBC(Dif) * 0.508, 1)
            dASBC(Dif) = Math.Round(dEBC(Dif) * 0.508, 1)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateBierFarbe, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

#Region "Sub CalculateKlett"
    ''' <summary>
    ''' Computes two Klett numbers: one from GetKlettIntegral for the selected filter text and one
    ''' from a single absorbance.
    ''' </summary>
    Private Sub CalculateKlett(ByVal Dif As Integer)
        Try
            ' Both values are preset to -99, so an exception in GetKlettIntegral leaves both at
            ' -99.
            KlettZahl1(Dif) = -99
            KlettZahl2(Dif) = -99
            KlettZahl1(Dif) = GetKlettIntegral(lstKlettFilter.Text)

            ' This value reads Trans2 row KlettMax in column 4, not KuevettenIndex, and applies
            ' the correction for 417 nm.
            Dim KlettExt As Double = Math.Log10(1 / Trans2(KlettMax)(4)) * Farbrechner.Get_Trans_Correction_Factor(417)
            ' Example: a corrected absorbance of 0.1 gives 48.423, which rounds to 48.
            KlettZahl2(Dif) = Math.Round(KlettExt * 484.23, 0) 'mg/L
            ' Negative results from transmissions above 1 are set to 0.
            If KlettZahl2(Dif) < 0 Then KlettZahl2(Dif) = 0
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateKlett, Dif = " & Dif.ToString(CI), ex)
        End Try

    End Sub
#End Region

End Class
