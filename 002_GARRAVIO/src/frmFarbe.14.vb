' Derives colour measures for one sample slot Dif from the stored tristimulus values and their
' uncertainties, using Farbrechner and clsColor helpers for the formulas. CalculateCIELab turns FF
' and fFF into L*, a*, b* and propagated uncertainties for all ten cuvette slots. The other
' methods read those arrays, mostly at KuevettenIndex, and fill per-Dif arrays with LCh, CIELUV,
' whiteness, yellowness, scale numbers and metameric indices. CalculateLUV leaves raw results that
' CheckLUV cleans and rounds. The illuminant list and the 2° option pick constants and
' conversions, -99 marks values not computed, and each method logs exceptions through WriteError
' instead of propagating them.
Imports System.Math
Partial Friend Class frmFarbe
Inherits System.Windows.Forms.Form
#Region "private Members used in this partial class"

#End Region
#Region "Public Members used in a least 2 partial classes"
#End Region
#Region "Controls used in this partial class"
#End Region
#Region "had to be moved from another part of this class"
#Region "CalculateCIELab(parts 1, 3)"
#End Region
#End Region
#Region "CalculateLUV(parts, 3, 7)"
#End Region

    ''' <summary>
    ''' Gets u*, v* and their uncertainties for the KuevettenIndex slot from Get_uv_Stern, passing
    ''' the Fn values, the white point (Nxn, Nyn) and the L* and fL stored by CalculateCIELab, so
    ''' that must have run for Dif. Results stay unrounded; CheckLUV resets NaN values and rounds
    ''' them.
    ''' </summary>
    Private Sub CalculateLUV(ByVal Dif As Integer, ByVal Nxn As Double, ByVal Nyn As Double)
        Dim Term1, Term2 As Double
        Dim uvWerte() As Double
        Try
            uvWerte = Farbrechner.Get_uv_Stern(Fn(0)(Dif)(KuevettenIndex), Nxn, Fn(1)(Dif)(KuevettenIndex), Nyn, LStern(Dif)(KuevettenIndex), fL(Dif)(KuevettenIndex), fFn(0)(Dif)(KuevettenIndex), fFn(1)(Dif)(KuevettenIndex))
            ustern(Dif) = uvWerte(0)
            vstern(Dif) = uvWerte(1)
            fustern(Dif) = uvWerte(2)
            fvstern(Dif) = uvWerte(3)
            Term1 = 12 * Fn(1)(Dif)(KuevettenIndex) - 2 * Fn(0)(Dif)(KuevettenIndex)
            Term2 = 12 * Nyn - 2 * Nxn
            ' A near-white sample (L* above 99.85, |u*| and |v*| both under 0.4) is snapped to L*
            ' = 100 with zero u*, v* and terms. This writes into the shared LStern array, so later
            ' L* readers see 100. Example: L* 99.9, u* 0.2, v* −0.3 becomes 100, 0, 0.
            If LStern(Dif)(KuevettenIndex) > 99.85 AndAlso (Abs(ustern(Dif)) < 0.4 And Abs(vstern(Dif)) < 0.4) Then
                LStern(Dif)(KuevettenIndex) = 100
                vstern(Dif) = 0
                ustern(Dif) = 0
                Term1 = 0
                Term2 = 0
            End If
            Suv(Dif) = 13 * clsColor.Get_C_Stern(Term1, Term2)
            ' Both terms zero would make the quotient 0/0, so fSuv is set to 0 directly. Otherwise
            ' it adds the magnitudes of two contributions, using the ustrich and vstrich values
            ' and uncertainties already stored for Dif.
            If Term1 = 0 And Term2 = 0 Then
                fSuv(Dif) = 0
            Else
                fSuv(Dif) = Abs(fustrich(Dif) * ustrich(Dif) / Sqrt(Pow(Term1, 2) + Pow(Term2, 2)))
                fSuv(Dif) += Abs(fvstrich(Dif) * vstrich(Dif) / Sqrt(Pow(Term1, 2) + Pow(Term2, 2)))
            End If
            cuv(Dif) = clsColor.Get_C_Stern(ustern(Dif), vstern(Dif))
            ' The chroma uncertainty is |u*·fu*|/C + |v*·fv*|/C with C = √(u*²+v*²), the
            ' first-order propagation of a vector length. Example: u* 3, v* 4, fu* = fv* = 0.1
            ' gives 0.06 + 0.08 = 0.14.
            If ustern(Dif) = 0 And vstern(Dif) = 0 Then
                fcuv(Dif) = 0
            Else
                fcuv(Dif) = Abs(ustern(Dif) * fustern(Dif) / Sqrt(Pow(ustern(Dif), 2) + Pow(vstern(Dif), 2)))
                fcuv(Dif) += Abs(vstern(Dif) * fvstern(Dif) / Sqrt(Pow(ustern(Dif), 2) + Pow(vstern(Dif), 2)))
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateLUV, Dif = " & Dif.ToString(CI) & ", Nxn = " & Nxn.ToString(CI) & ", Nyn = " & Nyn.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes chroma and hue with first-order uncertainties for the KuevettenIndex slot from the
    ''' a*, b*, fa and fb stored by CalculateCIELab. The chroma uncertainty has the same form as
    ''' cuv's in CalculateLUV; with a* and b* both zero it is 0/0 = NaN, which the check below turns
    ''' into 0.
    ''' </summary>
    Private Sub CalculateCIECH(ByVal Dif As Integer)
        Try
            cStern(Dif) = clsColor.Get_C_Stern(aStern(Dif)(KuevettenIndex), bStern(Dif)(KuevettenIndex))
            fc(Dif) = Abs(aStern(Dif)(KuevettenIndex) * fa(Dif)(KuevettenIndex) / Sqrt(Pow(aStern(Dif)(KuevettenIndex), 2) + Pow(bStern(Dif)(KuevettenIndex), 2)))
            fc(Dif) += Abs(bStern(Dif)(KuevettenIndex) * fb(Dif)(KuevettenIndex) / Sqrt(Pow(aStern(Dif)(KuevettenIndex), 2) + Pow(bStern(Dif)(KuevettenIndex), 2)))
            If Double.IsNaN(fc(Dif)) Then
                fc(Dif) = 0
            End If
            If cStern(Dif) = 0 Then
                Hab(Dif) = 0
                fHab(Dif) = 0
            Else
                Hab(Dif) = Farbrechner.Get_H(aStern(Dif)(KuevettenIndex), bStern(Dif)(KuevettenIndex))
                fHab(Dif) = Abs(1 / (1 + Pow(bStern(Dif)(KuevettenIndex) / aStern(Dif)(KuevettenIndex), 2)) * fb(Dif)(KuevettenIndex) / aStern(Dif)(KuevettenIndex))
                fHab(Dif) += Abs(1 / (1 + Pow(bStern(Dif)(KuevettenIndex) / aStern(Dif)(KuevettenIndex), 2)) * fa(Dif)(KuevettenIndex) * bStern(Dif)(KuevettenIndex) / Pow(aStern(Dif)(KuevettenIndex), 2))
                fHab(Dif) = fHab(Dif) * 180 / PI
                If Double.IsNaN(fHab(Dif)) Then
                    fHab(Dif) = 0
                End If
            End If
            ' Chroma is rounded to FehlerStellen decimals and hue always to 2; fc and fHab stay
            ' unrounded.
            cStern(Dif) = Round(cStern(Dif), MyParent._Messungen.FehlerStellen)
            Hab(Dif) = Round(Hab(Dif), 2)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateLUV, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after CalculateLUV for the same Dif. It turns NaN results and uncertainties into 0,
    ''' derives the hue from u* and v*, then rounds u*, v*, Suv and cuv to FehlerStellen and the hue
    ''' to 2 decimals.
    ''' </summary>
    Private Sub CheckLUV(ByVal Dif As Integer)
        Try
            If Double.IsNaN(Suv(Dif)) Then
                Suv(Dif) = 0
            End If
            If Double.IsNaN(fSuv(Dif)) Then
                fSuv(Dif) = 0
            End If
            If Double.IsNaN(cuv(Dif)) Then
                cuv(Dif) = 0
            End If
            If Double.IsNaN(fcuv(Dif)) Then
                fcuv(Dif) = 0
            End If
            If Double.IsNaN(fustern(Dif)) Then
                fustern(Dif) = 0
            End If
            If Double.IsNaN(fvstern(Dif)) Then
                fvstern(Dif) = 0
            End If
            If cuv(Dif) = 0 Or cuv(Dif) = 0 Then
                huv(Dif) = 0
                fhuv(Dif) = 0
            Else
                huv(Dif) = Farbrechner.Get_H(ustern(Dif), vstern(Dif))
                If ustern(Dif) = 0 Then
                    fhuv(Dif) = 0
                Else
                    fhuv(Dif) = Abs(1 / (1 + Pow(vstern(Dif) / ustern(Dif), 2)) * fvstern(Dif) / ustern(Dif))
                    fhuv(Dif) += Abs(1 / (1 + Pow(vstern(Dif) / ustern(Dif), 2)) * fustern(Dif) * vstern(Dif) / Pow(ustern(Dif), 2))
                    fhuv(Dif) = fhuv(Dif) * 180 / PI
                    If Double.IsNaN(fhuv(Dif)) Then
                        fhuv(Dif) = 0
                    End If
                End If
            End If
            ustern(Dif) = Round(ustern(Dif), MyParent._Messungen.FehlerStellen)
            vstern(Dif) = Round(vstern(Dif), MyParent._Messungen.FehlerStellen)
            Suv(Dif) = Round(Suv(Dif), MyParent._Messungen.FehlerStellen)
            cuv(Dif) = Round(cuv(Dif), MyParent._Messungen.FehlerStellen)
            huv(Dif) = Round(huv(Dif), 2)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CheckLUV, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts X, Y, Z (FF(0..2)) of all ten slots of Dif into L*, a*, b* and propagates fFF to
    ''' first order. Each ratio r of a component to its white value contributes the cube-root slope
    ''' (1/3)·r^(−2/3)/white above 0.0088564516, and 7.787037/white otherwise. The sums are scaled
    ''' by 116, 500 or 200. Example: Y 50, Yn 100, fY 0.1 gives r 0.5 and 0.1/300·1.587 ≈ 0.000529,
    ''' times 116 ≈ 0.061.
    ''' </summary>
    Private Sub CalculateCIELab(ByVal Dif As Integer)
        Dim i As Integer
        Dim Verhaeltnis As Double
        Try
            For i = 0 To 9
                LStern(Dif)(i) = Farbrechner.Get_L_Stern(FF(1)(Dif)(i))
                Verhaeltnis = FF(1)(Dif)(i) / Yn
                If Verhaeltnis > 0.0088564516 Then
                    fL(Dif)(i) = Abs(fFF(1)(Dif)(i) / (3 * Yn) * Pow(Verhaeltnis, -2 / 3))
                Else
                    fL(Dif)(i) = 7.787037 * Abs(fFF(1)(Dif)(i)) / Yn
                End If
                fL(Dif)(i) = 116 * fL(Dif)(i)
                ' The a* uncertainty sums the X and Y contributions, so fY widens both fa and fb.
                aStern(Dif)(i) = Farbrechner.Get_a_Stern(FF(0)(Dif)(i), Xn, FF(1)(Dif)(i))
                Verhaeltnis = FF(0)(Dif)(i) / Xn
                If Verhaeltnis > 0.0088564516 Then
                    fa(Dif)(i) = Abs(fFF(0)(Dif)(i) / (3 * Xn) * Pow(Verhaeltnis, -2 / 3))
                Else
                    fa(Dif)(i) = 7.787037 * Abs(fFF(0)(Dif)(i)) / Xn
                End If
                ' This Y ratio, taken against 100, is reused unchanged for the Y term of fb.
                Verhaeltnis = FF(1)(Dif)(i) / 100
                If Verhaeltnis > 0.0088564516 Then
                    fa(Dif)(i) += Abs(fFF(1)(Dif)(i) / (3 * Yn) * Pow(Verhaeltnis, -2 / 3))
                Else
                    fa(Dif)(i) += 7.787037 * Abs(fFF(1)(Dif)(i)) / Yn
                End If
                fa(Dif)(i) = fa(Dif)(i) * 500
                bStern(Dif)(i) = Farbrechner.Get_b_Stern(FF(1)(Dif)(i), FF(2)(Dif)(i), Zn)
                If Verhaeltnis > 0.0088564516 Then
                    fb(Dif)(i) = Abs(fFF(1)(Dif)(i) / (3 * Yn) * Pow(Verhaeltnis, -2 / 3))
                Else
                    fb(Dif)(i) = 7.787037 * fFF(1)(Dif)(i) / Yn
                End If
                Verhaeltnis = FF(2)(Dif)(i) / Zn
                If Verhaeltnis > 0.0088564516 Then
                    fb(Dif)(i) += Abs(fFF(2)(Dif)(i) / (3 * Zn) * Pow(Verhaeltnis, -2 / 3))
                Else
                    fb(Dif)(i) += 7.787037 * fFF(2)(Dif)(i) / Zn
                End If
                fb(Dif)(i) = fb(Dif)(i) * 200
                ' A component smaller in magnitude than its own uncertainty becomes 0 before
                ' rounding; a* 0.04 with fa 0.06 gives 0.
                If Abs(aStern(Dif)(i)) < Abs(fa(Dif)(i)) Then
                    aStern(Dif)(i) = 0
                End If
                If Abs(bStern(Dif)(i)) < Abs(fb(Dif)(i)) Then
                    bStern(Dif)(i) = 0
                End If
                aStern(Dif)(i) = Round(aStern(Dif)(i), MyParent._Messungen.FehlerStellen)
                bStern(Dif)(i) = Round(bStern(Dif)(i), MyParent._Messungen.FehlerStellen)
                ' When a* and b* are both 0 after rounding, L* is rounded. Otherwise Int cuts it
                ' down at FehlerStellen decimals: with 2 decimals, 56.789 becomes 5678.9, then
                ' 5678, then 56.78 instead of 56.79.
                If aStern(Dif)(i) = 0 And bStern(Dif)(i) = 0 Then
                    LStern(Dif)(i) = Round(LStern(Dif)(i), MyParent._Messungen.FehlerStellen)
                Else
                    LStern(Dif)(i) *= Pow(10, MyParent._Messungen.FehlerStellen)
                    LStern(Dif)(i) = Int(LStern(Dif)(i))
                    LStern(Dif)(i) /= Pow(10, MyParent._Messungen.FehlerStellen)
                End If
            Next
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateCIELab, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes CIE whiteness and tint with uncertainties from Fn, fFn, Y in FF(1) and the white
    ''' point, only when illuminant index 1 is selected; otherwise both stay at -99. The first tint
    ''' coefficient is 1000 with the 2° option and 900 otherwise. Each uncertainty adds coefficient
    ''' times uncertainty.
    ''' </summary>
    Private Sub CalculateCIEWhiteness(ByVal Dif As Integer, ByVal Nxn As Double, ByVal Nyn As Double)
        Try
            CIETint(Dif) = -99
            CIEWhite(Dif) = -99
            If lstLicht.SelectedIndex = 1 Then
                If rbt2Grad.Checked Then
                    CIETint(Dif) = 1000 * (Nxn - Fn(0)(Dif)(KuevettenIndex)) - 650 * (Nyn - Fn(1)(Dif)(KuevettenIndex))
                    dCIETint(Dif) = 1000 * fFn(0)(Dif)(KuevettenIndex) + 650 * fFn(1)(Dif)(KuevettenIndex)
                Else
                    CIETint(Dif) = 900 * (Nxn - Fn(0)(Dif)(KuevettenIndex)) - 650 * (Nyn - Fn(1)(Dif)(KuevettenIndex))
                    dCIETint(Dif) = 900 * fFn(0)(Dif)(KuevettenIndex) + 650 * fFn(1)(Dif)(KuevettenIndex)
                End If
                CIETint(Dif) = Round(CIETint(Dif), MyParent._Messungen.FehlerStellen)
                dCIETint(Dif) = Round(dCIETint(Dif), MyParent._Messungen.FehlerStellen)
                CIEWhite(Dif) = FF(1)(Dif)(KuevettenIndex) + 800 * (Nxn - Fn(0)(Dif)(KuevettenIndex)) + 1700 * (Nyn - Fn(1)(Dif)(KuevettenIndex))
                dCIEWhite(Dif) = fFF(1)(Dif)(KuevettenIndex) + 800 * fFn(0)(Dif)(KuevettenIndex) + 1700 * fFn(1)(Dif)(KuevettenIndex)
                CIEWhite(Dif) = Round(CIEWhite(Dif), MyParent._Messungen.FehlerStellen)
                dCIEWhite(Dif) = Round(dCIEWhite(Dif), MyParent._Messungen.FehlerStellen)
                ' After rounding, values outside the validity window become -99: tint must be
                ' within [−4, 2] and whiteness within [40, 5·Y − 280]. With Y 90 the upper limit
                ' is 170, so 172 is dropped; the d-values remain.
                If CIETint(Dif) < -4 Or CIETint(Dif) > 2 Then
                    CIETint(Dif) = -99
                End If
                If CIEWhite(Dif) < 40 Or CIEWhite(Dif) > 5 * FF(1)(Dif)(KuevettenIndex) - 280 Then
                    CIEWhite(Dif) = -99
                End If
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateCIEWhiteness, Dif = " & Dif.ToString(CI) & ", Nxn = " & Nxn.ToString(CI) & ", Nyn = " & Nyn.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always uses slot 0 regardless of KuevettenIndex and copies the five returned values in
    ''' order; the -99 preset remains when the call throws.
    ''' </summary>
    Private Sub CalculateGardner(ByVal Dif As Integer)
        Try
            GardnerFarbzahl(Dif) = -99
            Dim GardnerWerte() As Double = Farbrechner.Calculate_Gardner(Fn(0)(Dif)(0), Fn(1)(Dif)(0), FF(1)(Dif)(0), fFn(0)(Dif)(0), fFn(1)(Dif)(0))
            GardnerFarbzahl(Dif) = GardnerWerte(0)
            Gardnerabweichung(Dif) = GardnerWerte(1)
            ErlaubteAbweichung(Dif) = GardnerWerte(2)
            GardnerFehler(Dif) = GardnerWerte(3)
            GardnerRichtung(Dif) = GardnerWerte(4)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateGardner, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses slot 4 regardless of KuevettenIndex. The L*a*b* go through Check_Lab_For_C2 with the
    ''' illuminant selection and are paired with the unconverted fL, fa, fb. A "custom calibration"
    ''' line is appended whenever Is_Original_Saybolt is False.
    ''' </summary>
    Private Sub CalculateSaybolt(ByVal Dif As Integer)
        Dim Lab() As Double
        Dim LabFehler() As Double
        Try
            Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(4), aStern(Dif)(4), bStern(Dif)(4), lstLicht.SelectedIndex)
            LabFehler = New Double(2) {}
            LabFehler(0) = fL(Dif)(4)
            LabFehler(1) = fa(Dif)(4)
            LabFehler(2) = fb(Dif)(4)
            SayboltString(Dif) = Farbrechner.Calculate_Saybolt(Lab, LabFehler)
            If Not Farbrechner.Is_Original_Saybolt Then
                SayboltString(Dif) &= vbCrLf & "custom calibration"
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateSaybolt, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Yellowness index 100·(Fx·X − Fz·Z)/Y from XYZ converted by Check_XYZ_For_C2. Fx and Fz
    ''' depend on the observer option; index 1 has its own pair, and all other indices share one.
    ''' Example (2°, index 1): X 80, Y 85, Z 70 give 100·(103.88 − 79.345)/85 ≈ 28.86. fYI sums the
    ''' X, Z and Y derivative terms from the unconverted FF and fFF. Double division does not throw,
    ''' so a zero Y yields an infinite or NaN result rather than reaching the Catch.
    ''' </summary>
    Private Sub CalculateYI(ByVal Dif As Integer)
        Try
            Dim XYZWerte() As Double
            Dim FaktorX As Double = 0
            Dim FaktorZ As Double = 0
            Dim WertX As Double = 0
            Dim WertY As Double = 0
            Dim WertZ As Double = 0
            XYZWerte = Farbrechner.Check_XYZ_For_C2(FF(0)(Dif)(KuevettenIndex), FF(1)(Dif)(KuevettenIndex), FF(2)(Dif)(KuevettenIndex), lstLicht.SelectedIndex, False)
            WertX = XYZWerte(0)
            WertY = XYZWerte(1)
            WertZ = XYZWerte(2)
            If rbt2Grad.Checked Then
                Select Case lstLicht.SelectedIndex
                    Case 2
                        FaktorX = 1.2769
                        FaktorZ = 1.0592
                    Case 1
                        FaktorX = 1.2985
                        FaktorZ = 1.1335
                    Case Else
                        FaktorX = 1.2769
                        FaktorZ = 1.0592
                End Select
            Else
                Select Case lstLicht.SelectedIndex
                    Case 2
                        FaktorX = 1.2871
                        FaktorZ = 1.0781
                    Case 1
                        FaktorX = 1.3013
                        FaktorZ = 1.1498
                    Case Else
                        FaktorX = 1.2871
                        FaktorZ = 1.0781
                End Select
            End If
            YI(Dif) = 100 * (WertX * FaktorX - WertZ * FaktorZ) / WertY
            fYI(Dif) = 100 * fFF(0)(Dif)(KuevettenIndex) * FaktorX / FF(1)(Dif)(KuevettenIndex) + 100 * fFF(2)(Dif)(KuevettenIndex) * FaktorZ / FF(1)(Dif)(KuevettenIndex) + 100 * fFF(1)(Dif)(KuevettenIndex) * (FF(0)(Dif)(KuevettenIndex) * FaktorX - FF(2)(Dif)(KuevettenIndex) * FaktorZ) / Pow(FF(1)(Dif)(KuevettenIndex), 2)
            fYI(Dif) = Round(fYI(Dif), MyParent._Messungen.FehlerStellen)
            YI(Dif) = Round(YI(Dif), MyParent._Messungen.FehlerStellen)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateYI, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' KuevettenIndex 0 to 4 select the same L*a*b* slot and 5 selects slot 9. The values go
    ''' through Check_Lab_For_C2, paired with that slot's unconverted uncertainties, and
    ''' KuevettenIndex is passed on. Any other index leaves Lab as Nothing.
    ''' </summary>
    Private Sub CalculateADMI(ByVal Dif As Integer)
        Try
            Dim LabFehler() As Double
            Dim Lab() As Double = Nothing
            LabFehler = New Double(2) {}
            Select Case KuevettenIndex
                Case 4
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(4), aStern(Dif)(4), bStern(Dif)(4), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(4)
                    LabFehler(1) = fa(Dif)(4)
                    LabFehler(2) = fb(Dif)(4)
                Case 3
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(3), aStern(Dif)(3), bStern(Dif)(3), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(3)
                    LabFehler(1) = fa(Dif)(3)
                    LabFehler(2) = fb(Dif)(3)
                Case 2
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(2), aStern(Dif)(2), bStern(Dif)(2), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(2)
                    LabFehler(1) = fa(Dif)(2)
                    LabFehler(2) = fb(Dif)(2)
                Case 1
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(1), aStern(Dif)(1), bStern(Dif)(1), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(1)
                    LabFehler(1) = fa(Dif)(1)
                    LabFehler(2) = fb(Dif)(1)
                Case 0
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(0), aStern(Dif)(0), bStern(Dif)(0), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(0)
                    LabFehler(1) = fa(Dif)(0)
                    LabFehler(2) = fb(Dif)(0)
                Case 5
                    Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(9), aStern(Dif)(9), bStern(Dif)(9), lstLicht.SelectedIndex)
                    LabFehler(0) = fL(Dif)(9)
                    LabFehler(1) = fa(Dif)(9)
                    LabFehler(2) = fb(Dif)(9)
            End Select
            Dim ADMIWerte() As Double = Farbrechner.Calculate_ADMIColor_New(Lab, LabFehler, KuevettenIndex)
            ADMIZahl(Dif) = ADMIWerte(0)
            fADMIZahl(Dif) = ADMIWerte(1)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateADMI, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies the slot-4 L*a*b*, after Check_Lab_For_C2, for the series in PhEurColor. Two
    ''' gates come first: a* &lt; −35 or b* &lt; −5, then L* &lt; 45, |a*| &gt; 74 or |b*| &gt; 86.
    ''' Either one sets the localized OutOfRange text and the flag and returns; L* 60, a* −10, b* −6
    ''' fails the first.
    ''' </summary>
    Private Sub CalculatePhEur(ByVal Dif As Integer)
        Try
            PhEurOutOfRange(Dif) = False
            Dim Lab() As Double = Farbrechner.Check_Lab_For_C2(LStern(Dif)(4), aStern(Dif)(4), bStern(Dif)(4), lstLicht.SelectedIndex)
            If Lab(1) < -35 Or Lab(2) < -5 Then
                PhEurString(Dif) = MyParent._lang.GetLangVal("frmFarbe", "OutOfRange")
                PhEurOutOfRange(Dif) = True
                Exit Sub
            End If
            If Lab(0) < 45 Or Abs(Lab(1)) > 74 Or Abs(Lab(2)) > 86 Then
                PhEurString(Dif) = MyParent._lang.GetLangVal("frmFarbe", "OutOfRange")
                PhEurOutOfRange(Dif) = True
                Exit Sub
            End If
            Dim PhEurErgebnis() As String
            Dim PhEurFarbe As Integer = MyParent._Color_Settings.PhEurColor
            ' A series setting of 0 only plays the system Hand sound, leaving the result fields as
            ' they were.
            If PhEurFarbe = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' The a* and b* uncertainties are scaled by the ratio of the converted to the
            ' unconverted value, so they follow the conversion done in Check_Lab_For_C2. A zero
            ' component keeps its unscaled uncertainty.
            PhEurErgebnis = Farbrechner.Calculate_PhEur(Lab(0), Lab(1), If(aStern(Dif)(4) = 0, fa(Dif)(4), fa(Dif)(4) * Lab(1) / aStern(Dif)(4)), Lab(2), If(bStern(Dif)(4) = 0, fb(Dif)(4), fb(Dif)(4) * Lab(2) / bStern(Dif)(4)), PhEurFarbe)
            ' Val always reads a period as the decimal separator and stops at the first unreadable
            ' character, so parsing does not depend on the locale.
            PhEurString(Dif) = PhEurErgebnis(0)
            PhEurAbstand(Dif) = Val(PhEurErgebnis(1))
            fPhEurAbstand(Dif) = Val(PhEurErgebnis(2))
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculatePhEur, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The slot-0 L*a*b*, after Check_Lab_For_C2, must have a* ≥ −25 and b* ≥ 0, otherwise -99
    ''' stays. The yellowness value uses the 1.2769/1.0592 pair also found in CalculateYI. It reads
    ''' slot 4 when FirstCuvette is "40" and KuevettenIndex otherwise, while its uncertainty always
    ''' comes from KuevettenIndex.
    ''' </summary>
    Private Sub CalculateIod(ByVal Dif As Integer)
        Dim Lab() As Double
        Dim fGelbwert, Gelbwert As Double
        Dim XYZWerte() As Double
        Try
            Lab = Farbrechner.Check_Lab_For_C2(LStern(Dif)(0), aStern(Dif)(0), bStern(Dif)(0), lstLicht.SelectedIndex)
            IodFarbZahl(Dif) = -99
            If Lab(1) < -25 Or Lab(2) < 0 Then
                Exit Sub
            End If
            XYZWerte = New Double(2) {}
            Select Case FirstCuvette
                Case "40"
                    XYZWerte(0) = FF(0)(Dif)(4)
                    XYZWerte(1) = FF(1)(Dif)(4)
                    XYZWerte(2) = FF(2)(Dif)(4)
                Case Else
                    XYZWerte(0) = FF(0)(Dif)(KuevettenIndex)
                    XYZWerte(1) = FF(1)(Dif)(KuevettenIndex)
                    XYZWerte(2) = FF(2)(Dif)(KuevettenIndex)
            End Select
            Gelbwert = 100 * (XYZWerte(0) * 1.2769 - XYZWerte(2) * 1.0592) / XYZWerte(1)
            fGelbwert = 100 * fFF(0)(Dif)(KuevettenIndex) * 1.2769 / FF(1)(Dif)(KuevettenIndex) + 100 * fFF(2)(Dif)(KuevettenIndex) * 1.0592 / FF(1)(Dif)(KuevettenIndex) + 100 * fFF(1)(Dif)(KuevettenIndex) * (FF(0)(Dif)(KuevettenIndex) * 1.2769 - FF(2)(Dif)(KuevettenIndex) * 1.0592) / Pow(FF(1)(Dif)(KuevettenIndex), 2)
            ' FirstCuvette picks the calibration polynomial; "40" and "50" share one curve. The
            ' uncertainty is fGelbwert times a polynomial one degree lower.
            Select Case FirstCuvette
                Case "10"
                    IodFarbZahl(Dif) = -0.000000006838 * Pow(Gelbwert, 5) + 0.000002500909 * Pow(Gelbwert, 4) - 0.000258829224 * Pow(Gelbwert, 3) + 0.011138050735 * Pow(Gelbwert, 2) - 0.042785677109 * Gelbwert + 0.25
                    fIodFarbZahl(Dif) = (0.00000003419 * Pow(Gelbwert, 4) + 0.000010003636 * Pow(Gelbwert, 3) + 0.000776487672 * Pow(Gelbwert, 2) + 0.02227610147 * Gelbwert + 0.05) * fGelbwert
                Case "14"
                    IodFarbZahl(Dif) = 0.00003371 * Pow(Gelbwert, 3) - 0.00220738 * Pow(Gelbwert, 2) + 0.11251854 * Gelbwert - 0.09
                    fIodFarbZahl(Dif) = (0.0001011 * Pow(Gelbwert, 2) + 0.00441476 * Gelbwert + 0.12) * fGelbwert
                Case "20"
                    IodFarbZahl(Dif) = 0.00002886 * Pow(Gelbwert, 3) - 0.002467 * Pow(Gelbwert, 2) + 0.12124027 * Gelbwert - 0.4
                    fIodFarbZahl(Dif) = (0.00008658 * Pow(Gelbwert, 2) + 0.004934 * Gelbwert + 0.13) * fGelbwert
                Case "40"
                    IodFarbZahl(Dif) = 0.00000644 * Pow(Gelbwert, 3) - 0.0001335 * Pow(Gelbwert, 2) + 0.01459109 * Gelbwert + 0.07
                    fIodFarbZahl(Dif) = (0.00001932 * Pow(Gelbwert, 2) + 0.000267 * Gelbwert + 0.02) * fGelbwert
                Case "50"
                    IodFarbZahl(Dif) = 0.00000644 * Pow(Gelbwert, 3) - 0.0001335 * Pow(Gelbwert, 2) + 0.01459109 * Gelbwert + 0.07
                    fIodFarbZahl(Dif) = (0.00001932 * Pow(Gelbwert, 2) + 0.000267 * Gelbwert + 0.02) * fGelbwert
            End Select
            ' Negative results become 0. Values of 10 or more are rounded to whole numbers with
            ' one-decimal uncertainty, smaller ones to one decimal with two-decimal uncertainty:
            ' 12.46 gives 12, 3.46 gives 3.5.
            If IodFarbZahl(Dif) < 0 Then
                IodFarbZahl(Dif) = 0
            End If
            If IodFarbZahl(Dif) >= 10 Then
                IodFarbZahl(Dif) = Round(IodFarbZahl(Dif), 0)
                fIodFarbZahl(Dif) = Round(fIodFarbZahl(Dif), 1)
                Exit Sub
            End If
            IodFarbZahl(Dif) = Round(IodFarbZahl(Dif), 1)
            fIodFarbZahl(Dif) = Round(fIodFarbZahl(Dif), 2)
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateIod, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pt-Co (APHA/Hazen) colour number after ASTM D 5386-05 for the sample at Dif. The XYZ of the
    ''' measured cuvette are taken to illuminant C first, and KuevettenIndex (0 = 10 mm to 4 = 50 mm)
    ''' picks the calibration curve in clsColor. -99 marks a value that could not be computed.
    ''' </summary>
    Private Sub CalculatePtCo(ByVal Dif As Integer)
        Try
            ' The sentinels are set first, so an exception leaves -99 and "***". Here
            ' Check_XYZ_For_C2 gets True, while the uncertainties passed on are the unconverted
            ' fFF values.
            PtCoFarbZahl(Dif) = -99
            dPtCoFarbZahl(Dif) = -99
            strPtCoFarbZahl(Dif) = "***"
            Dim XYZ() As Double = Farbrechner.Check_XYZ_For_C2(FF(0)(Dif)(KuevettenIndex), FF(1)(Dif)(KuevettenIndex), FF(2)(Dif)(KuevettenIndex), lstLicht.SelectedIndex, True)
            Dim PtCo() As Double = Farbrechner.Calculate_PtCo_New(XYZ(0), XYZ(1), XYZ(2), fFF(0)(Dif)(KuevettenIndex), fFF(1)(Dif)(KuevettenIndex), fFF(2)(Dif)(KuevettenIndex), KuevettenIndex)
            PtCoFarbZahl(Dif) = PtCo(0)
            dPtCoFarbZahl(Dif) = PtCo(1)
            ' The text follows the limits of GetPtCo_Report: below 5 approximate, above 1000 (10 to
            ' 20 mm) or 750 (40 and 50 mm) out of range.
            If PtCoFarbZahl(Dif) > -99 Then
                ' Examples: 3.2 gives "< 5 (~3.2)"; 1200 at KuevettenIndex 4 gives "> 750
                ' (~1200)"; 300 ± 4 gives "300 (", PM and "4)". A value of exactly -99 keeps
                ' "***".
                If PtCoFarbZahl(Dif) < 5 Then
                    strPtCoFarbZahl(Dif) = "< 5 (~" & PtCoFarbZahl(Dif).ToString(CI) & ")"
                ElseIf KuevettenIndex < 3 And PtCoFarbZahl(Dif) > 1000 Then
                    strPtCoFarbZahl(Dif) = "> 1000 (~" & PtCoFarbZahl(Dif).ToString(CI) & ")"
                ElseIf KuevettenIndex >= 3 And PtCoFarbZahl(Dif) > 750 Then
                    strPtCoFarbZahl(Dif) = "> 750 (~" & PtCoFarbZahl(Dif).ToString(CI) & ")"
                Else
                    strPtCoFarbZahl(Dif) = PtCoFarbZahl(Dif).ToString(CI) & " (" & PM & dPtCoFarbZahl(Dif).ToString(CI) & ")"
                End If
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculatePtCo, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills MetamerieIndexIlmA, MetamerieIndexIlmFL and MetamerieIndexObs with one index per dE
    ''' formula in the order of lstDE (CIE-76, CIE-94, CIE-2000, DIN99, CMC 1:1, CMC 2:1). The
    ''' sample at Dif is compared with sample 0 when Dif is 1, and with the selected reference
    ''' (ColorRefValues) when Dif is 0. As in DIN 6172, its L*a*b* under illuminant A, under FL11 and
    ''' for the deviate observer are first corrected by the difference of the pair under the
    ''' present illuminant and observer; the difference that remains is the metameric index.
    ''' </summary>
    Private Sub CalculateMetamericIndices(ByVal Dif As Integer)
        ' Indices holds references to the three field arrays, so writing Indices(k)(j) fills those
        ' fields directly. Each field needs at least six elements, and the results are not
        ' rounded.
        Try
            ' Row 0 is illuminant A, row 1 FL11 and row 2 the deviate observer.
            Dim Indices()() As Double = {MetamerieIndexIlmA, MetamerieIndexIlmFL, MetamerieIndexObs}
            ' Each row pairs the X and Z white values of its illuminant or observer with the
            ' sample XYZ under it. For Dif 0 the standard rows come from ColorRefValues 43–45,
            ' 34–36 and 40–42, and its present L*a*b* from 0–2.
            Dim Weiss()() As Double = {New Double() {XnA, ZnA}, New Double() {XnFL11, ZnFL11}, New Double() {XnDev, ZnDev}}
            Dim ProbeXYZ()() As Double = {New Double() {FFA(0)(Dif)(KuevettenIndex), FFA(1)(Dif)(KuevettenIndex), FFA(2)(Dif)(KuevettenIndex)}, _
                                          New Double() {FFFL(0)(Dif)(KuevettenIndex), FFFL(1)(Dif)(KuevettenIndex), FFFL(2)(Dif)(KuevettenIndex)}, _
                                          New Double() {FFDev(0)(Dif)(KuevettenIndex), FFDev(1)(Dif)(KuevettenIndex), FFDev(2)(Dif)(KuevettenIndex)}}
            Dim ProbeLab() As Double = {LStern(Dif)(KuevettenIndex), aStern(Dif)(KuevettenIndex), bStern(Dif)(KuevettenIndex)}
            Dim StandardXYZ()() As Double
            Dim StandardLab() As Double
            If Dif = 0 Then
                StandardXYZ = New Double()() {New Double() {ColorRefValues(43), ColorRefValues(44), ColorRefValues(45)}, _
                                              New Double() {ColorRefValues(34), ColorRefValues(35), ColorRefValues(36)}, _
                                              New Double() {ColorRefValues(40), ColorRefValues(41), ColorRefValues(42)}}
                StandardLab = New Double() {ColorRefValues(0), ColorRefValues(1), ColorRefValues(2)}
            Else
                StandardXYZ = New Double()() {New Double() {FFA(0)(0)(KuevettenIndex), FFA(1)(0)(KuevettenIndex), FFA(2)(0)(KuevettenIndex)}, _
                                              New Double() {FFFL(0)(0)(KuevettenIndex), FFFL(1)(0)(KuevettenIndex), FFFL(2)(0)(KuevettenIndex)}, _
                                              New Double() {FFDev(0)(0)(KuevettenIndex), FFDev(1)(0)(KuevettenIndex), FFDev(2)(0)(KuevettenIndex)}}
                StandardLab = New Double() {LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex)}
            End If

            For k As Integer = 0 To 2
                Dim S() As Double = Farbrechner.XYZ_To_Lab(StandardXYZ(k), Weiss(k)(0), Weiss(k)(1))
                Dim P() As Double = Farbrechner.XYZ_To_Lab(ProbeXYZ(k), Weiss(k)(0), Weiss(k)(1))
                ' The sample is moved by its difference to the standard under the present
                ' illuminant and observer.
                For c As Integer = 0 To 2
                    ' Example: standard L* 50 and sample 52 under present conditions, 60 and 63
                    ' under A. The sample's A value becomes 61, leaving 1 as the metameric L*
                    ' part.
                    P(c) = P(c) - (ProbeLab(c) - StandardLab(c))
                Next
                ' The DIN99 index is the CIE76 distance between the first entries of the Get_L99
                ' results. CIE94 receives lightness, Get_C_Stern and Get_H of each colour instead
                ' of a*, b*.
                Dim S99()() As Double = Farbrechner.Get_L99(S(0), S(1), S(2), 0, 0, 0)
                Dim P99()() As Double = Farbrechner.Get_L99(P(0), P(1), P(2), 0, 0, 0)
                Indices(k)(0) = Farbrechner.Delta_E_CIE1976(S(0), S(1), S(2), P(0), P(1), P(2))
                Indices(k)(1) = Farbrechner.Delta_E_CIE1994(S(0), clsColor.Get_C_Stern(S(1), S(2)), Farbrechner.Get_H(S(1), S(2)), P(0), clsColor.Get_C_Stern(P(1), P(2)), Farbrechner.Get_H(P(1), P(2)))
                Indices(k)(2) = Farbrechner.Delta_E_CIE2000(S(0), S(1), S(2), P(0), P(1), P(2))
                Indices(k)(3) = Farbrechner.Delta_E_CIE1976(S99(0)(0), S99(1)(0), S99(2)(0), P99(0)(0), P99(1)(0), P99(2)(0))
                Indices(k)(4) = Farbrechner.Delta_E_CMC(S(0), S(1), S(2), P(0), P(1), P(2), 1.0#)
                Indices(k)(5) = Farbrechner.Delta_E_CMC(S(0), S(1), S(2), P(0), P(1), P(2), 2.0#)
            Next
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub CalculateMetamericIndices, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
End Class
