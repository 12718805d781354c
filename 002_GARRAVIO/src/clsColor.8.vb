' Computes colour differences between two colours with the CIE76, CIE94 (on L, C, H inputs), CMC
' and CIE2000 formulas, turns a Lab colour and its change into two graded values per CIndex,
' inverts square matrices, and re-expresses Lab or XYZ measurements from other illuminants under
' illuminant C. The difference functions start their result at -99, while the C checks start from
' the input values. Every function wraps its work in Try, passes its arguments to WriteError on an
' exception and returns whatever its result held at that moment. CMC and CIE2000 take hue angles
' from Get_H. The two C checks use LichtIndex to pick which From_*_To_C routine runs.
Partial Friend Class clsColor : Implements IDisposable

#Region "DeltaE CIE 76 reference function"
    Friend Function Delta_E_CIE1976(ByVal L1 As Double, ByVal a1 As Double, ByVal b1 As Double, ByVal L2 As Double, ByVal a2 As Double, ByVal b2 As Double) As Double
        ' -99 is returned only if an exception is raised. Double arithmetic gives NaN or Infinity
        ' instead of throwing, so bad input usually comes back as NaN or Infinity rather than -99.
        Dim RV As Double = -99
        Try
            Dim dL, da, db As Double
            dL = L2 - L1 : da = a2 - a1 : db = b2 - b1
            ' Plain Euclidean distance in Lab, rounded to two decimals, e.g. (50,0,0) against
            ' (53,4,0) gives dL=3 and da=4, so sqrt(9+16)=5.00.
            RV = Math.Round(Math.Sqrt((dL ^ 2) + (da ^ 2) + (db ^ 2)), 2)
        Catch ex As Exception
            WriteError("Function Delta_E_CIE1976, L1 = " & L1.ToString(CI) & _
                       ", a1 = " & a1.ToString(CI) & ", b1 = " & b1.ToString(CI) & _
                       "L2 = " & L2.ToString(CI) & ", a2 = " & a2.ToString(CI) & _
                       ", b2 = " & b2.ToString(CI), ex)
        End Try
        Return RV
    End Function

    Friend Function Inv_Delta_E_CIE1976(ByVal DE As Double) As Double
        Dim RV As Double = -99
        Try
            ' If dL, da and db are all equal to x, the CIE76 value is x*sqrt(3), so sqrt(DE²/3)
            ' recovers x, which is then halved. For example, DE=6 gives sqrt(12)=3.464, then 1.73.
            RV = System.Math.Sqrt((DE ^ 2) / 3) / 2
            RV = Math.Round(RV, 2)
        Catch ex As Exception
            WriteError("Function Inv_Delta_E_CIE1976, DE = " & DE.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

#Region "Delta E CIE94 reference function"
    Friend Function Delta_E_CIE1994(ByVal L1 As Double, ByVal C1 As Double, ByVal H1 As Double, _
                                    ByVal L2 As Double, ByVal C2 As Double, ByVal H2 As Double) As Double
        Dim RV As Double = -99
        Try
            ' The geometric mean of the two chromas weights both SC and SH, and also scales the
            ' hue term below. Lightness is not weighted.
            Dim tmpC1 As Double = Math.Sqrt(C1 * C2)
            Dim SC As Double = 1 + (0.045 * tmpC1)
            Dim SH As Double = 1 + (0.015 * tmpC1)
            Dim tmpL, tmpC, tmpH As Double
            tmpL = L2 - L1
            tmpC = (C2 - C1) / SC
            tmpH = H2 - H1
            ' Wraps the hue difference into -180..180, so H2-H1=350 becomes -10 and the shorter
            ' way round the circle is used.
            If tmpH > 180 Then tmpH = tmpH - 360
            If tmpH < -180 Then tmpH = tmpH + 360
            ' Converts the angle difference into a metric hue difference, 2*Cm*sin(dh/2). For
            ' C1=C2=20 and dh=10°: Cm=20, SH=1.3, 40*sin(5°)=3.486, and 3.486/1.3 gives 2.68.
            tmpH = 2 * tmpC1 * Math.Sin(tmpH / 2 * Math.PI / 180) / SH
            RV = Math.Sqrt((tmpL ^ 2) + (tmpC ^ 2) + (tmpH ^ 2))
            RV = Math.Round(RV, 2)
        Catch ex As Exception
            WriteError("Function Delta_E_CIE1994, L1 = " & L1.ToString(CI) & _
                       ", C1 = " & C1.ToString(CI) & ", H1 = " & H1.ToString(CI) & "L2 = " & _
                       L2.ToString(CI) & ", C2 = " & C2.ToString(CI) & _
                       ", H2 = " & H2.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

#Region "Delta E CMC reference function"
    Friend Function Delta_E_CMC(ByVal L1 As Double, ByVal a1 As Double, ByVal b1 As Double, _
                                ByVal L2 As Double, ByVal a2 As Double, ByVal b2 As Double, _
                                ByVal CMCl As Double) As Double
        Dim RV As Double = -99
        Try
            Dim DeltaE, l, c, h1, h2, S As Double
            l = 1
            'S = CMC parameter
            h2 = a2 ^ 2 + b2 ^ 2
            ' h1 and h2 first hold squared chromas. After the next lines c is the chroma of colour
            ' 1 and h1 briefly the chroma of colour 2, so S is the chroma difference C2-C1.
            h1 = a1 ^ 2 + b1 ^ 2
            c = Math.Sqrt(h1)
            h1 = Math.Sqrt(h2)
            S = h1 - c
            'DeltaH = CMC difference in hue
            Dim dL, da, db, dH As Double
            dL = L2 - L1 : da = a2 - a1 : db = b2 - b1
            ' dH is the hue part left after removing the chroma change from the a/b distance. A
            ' negative radicand makes Sqrt return NaN, which then carries through to the result.
            dH = (da * da) + (db * db) - (S * S)
            dH = Math.Sqrt(dH)
            'Sl
            Dim F1, Fs, SL, SC, SH As Double
            ' SL uses only the first colour's lightness, e.g. L1=50 gives 2.04875/1.8825=1.088.
            ' Below 16 it is the constant 0.511.
            If L1 < 16 Then : SL = 0.511
            Else : SL = 0.040975 * L1 / (1 + (0.01765 * L1)) : End If
            'SC
            SC = ((0.0638 * c) / (1 + (0.0131 * c))) + 0.638
            'SH
            h1 = Get_H(a1, b1)
            ' Brings the Get_H result into 0..360 with one shift, which covers angles from -360 up
            ' to 720.
            If h1 < 0 Then h1 = h1 + 360
            If h1 >= 360 Then h1 = h1 - 360
            ' F1 approaches 1 for large chroma and 0 for neutral colours, so SH moves between
            ' SC*Fs and SC.
            F1 = c ^ 4 / (c ^ 4 + 1900)
            F1 = Math.Sqrt(F1)
            ' The hue band 164..345 includes both ends, and all other hues use the second Fs
            ' formula.
            If h1 <= 345 And h1 >= 164 Then
                Fs = 0.56 + Math.Abs(0.2 * Math.Cos((h1 + 168) * Math.PI / 180)) 'CMC F factor
            Else
                Fs = 0.36 + Math.Abs(0.4 * Math.Cos((h1 + 35) * Math.PI / 180)) 'CMC F factor
            End If
            SH = SC * (F1 * Fs + 1 - F1)
            ' CMCl is the lightness weight l of CMC(l:c); the chroma weight c is fixed at 1 (local l).
            DeltaE = Math.Sqrt(((dL / (CMCl * SL)) ^ 2) + ((S / (l * SC)) ^ 2) + ((dH / SH) ^ 2))
            RV = Math.Round(DeltaE, 2)
        Catch ex As Exception
            WriteError("Function Delta_E_CMC, L1 = " & L1.ToString(CI) & _
                       ", a1 = " & a1.ToString(CI) & ", b1 = " & b1.ToString(CI) & _
                       "L2 = " & L2.ToString(CI) & ", a2 = " & a2.ToString(CI) & _
                       ", b2 = " & b2.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

#Region "DeltaE CIE2000 Reference function"
    Friend Function Delta_E_CIE2000(ByVal L1 As Double, ByVal a1 As Double, ByVal b1 As Double, ByVal L2 As Double, ByVal a2 As Double, ByVal b2 As Double) As Double
        Dim RV As Double = -99
        Try
            Dim a1s, a2s, t, c1, c2, hs, l, h1, h2, p, T1, T2, Rt, c, dC, dH, Lm As Double
            Lm = (L1 + L2) / 2
            c1 = Math.Sqrt(a1 ^ 2 + b1 ^ 2)
            c2 = Math.Sqrt(a2 ^ 2 + b2 ^ 2)
            hs = ((c1 + c2) / 2)
            ' t is the chroma-dependent factor that stretches a*. It is computed from the mean
            ' chroma of the unmodified inputs, before c1 and c2 are recomputed from the stretched
            ' a* values.
            t = hs ^ 7 / (hs ^ 7 + H257)
            t = 0.5 * (1 - Math.Sqrt(t))
            a1s = a1 * (1 + t)
            a2s = a2 * (1 + t)
            c1 = Math.Sqrt(a1s ^ 2 + b1 ^ 2)
            c2 = Math.Sqrt(a2s ^ 2 + b2 ^ 2)
            hs = (c1 + c2) / 2
            h1 = Get_H(a1s, b1)
            h2 = Get_H(a2s, b2)
            p = 0.0!
            ' Mean hue with wrap-around, e.g. h1=350 and h2=10 differ by 340, so
            ' p=(350+10+360)/2=360 instead of 180.
            If Math.Abs(h1 - h2) <= 180 Then : p = (h1 + h2) / 2
            Else : p = (h1 + h2 + 360) / 2
            End If
            ' t is reused for the hue weighting polynomial. It depends on the mean hue p, so it
            ' must be computed before p is overwritten.
            t = 1 - (0.17 * Math.Cos((p - 30) * Math.PI / 180))
            t = t + (0.24 * Math.Cos((p * 2) * Math.PI / 180))
            t = t + (0.32 * Math.Cos(((3 * p) + 6) * Math.PI / 180))
            t = t - (0.2 * Math.Cos(((4 * p) - 63) * Math.PI / 180))
            ' Several locals are reused from here on: l is the lightness difference, c is SC, h2
            ' is SH and Rt is SL. Renaming any of them needs care.
            dH = h2 - h1
            If dH > 180 Then dH = dH - 360
            If dH < -180 Then dH = dH + 360
            l = L2 - L1
            dC = c2 - c1
            dH = 2 * Math.Sqrt(c1 * c2) * Math.Sin((dH / 2) * Math.PI / 180)
            'SL
            Rt = 1 + ((0.015 * (Lm - 50) ^ 2) / Math.Sqrt(20 + (Lm - 50) ^ 2))
            'SC
            c = 1 + (0.045 * hs)
            'SH
            h2 = 1 + 0.015 * hs * t
            ' p is replaced by the rotation angle, which peaks at 30° for a mean hue of 275. This
            ' has to come after t and SH, which need the mean hue.
            p = 30 * Math.Exp(-1 * Math.Pow((p - 275) / 25, 2))
            T1 = Math.Pow(hs, 7) / (Math.Pow(hs, 7) + H257)
            T1 = 2 * Math.Sqrt(T1)
            T2 = -1 * Math.Sin(2 * p * Math.PI / 180) * T1
            ' The last term couples chroma and hue differences through T2. It is divided by SC*SH,
            ' matching the two terms before it.
            RV = Math.Sqrt((l / Rt) ^ 2 + (dC / c) ^ 2 + (dH / h2) ^ 2 + (T2 * dC * dH / (c * h2)))
            RV = Math.Round(RV, 2)
        Catch ex As Exception
            WriteError("Function Delta_E_CIE2000, L1 = " & L1.ToString(CI) & _
                       ", a1 = " & a1.ToString(CI) & ", b1 = " & b1.ToString(CI) & _
                       "L2 = " & L2.ToString(CI) & ", a2 = " & a2.ToString(CI) & _
                       ", b2 = " & b2.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

#Region "Calculate_ADMIColor_New"
    Friend Function Calculate_ADMIColor_New(ByVal Lab() As Double, ByVal dLab() As Double, ByVal CIndex As Integer) As Double()
        'Lab: 100% L*, % a*, % b*
        'dLab: 100% dL*, dC*, dH*

        Dim Cs, ds As Double
        Dim RV(1) As Double
        ' Lab and dLab must each hold at least three entries. Cs and ds are computed before Try,
        ' so an out-of-range index or a Nothing array reaches the caller instead of WriteError. Cs
        ' is the distance from (100,0,0), e.g. (90,3,4) gives sqrt(125)=11.18.
        Cs = Math.Sqrt((((100 - Lab(0)) ^ 2) + (Lab(1) ^ 2) + (Lab(2) ^ 2)))

        ' When Cs is 0, this is 0/0 and ds becomes NaN, with no exception.
        ds = Math.Abs((((Lab(0) * dLab(0)) + (Lab(1) * dLab(1)) + (Lab(2) * dLab(2)) - (100 * dLab(0))) / (2 * Cs)))

        Try
            ' Any CIndex other than 0..4 leaves both values at 0 before rounding.
            Select Case CIndex
                Case 4
                    ' Each case is a quadratic a*Cs²+b*Cs. RV(1) is ds times its slope 2a*Cs+b
                    ' (0.06722264 is twice 0.03361132), so it scales ds by how fast the first
                    ' value changes with Cs.
                    RV(0) = 0.03361132 * (Cs ^ 2) + 5.93213882 * Cs
                    RV(1) = ds * ((0.06722264 * Cs) + 5.93213882)
                    If RV(0) < 1 Then RV(0) = 0
                    ' For CIndex 4, a first value above 300 switches to a second quadratic, and
                    ' RV(1) is recomputed with the matching slope.
                    If RV(0) > 300 Then
                        RV(0) = 0.03594054 * (Cs ^ 2) + 5.99897237 * Cs
                        RV(1) = ds * ((0.07188108 * Cs) + 5.99897237)
                    End If
                    Exit Select
                Case 3
                    RV(0) = 0.0390465 * (Cs ^ 2) + 7.47645475 * Cs
                    RV(1) = ds * ((0.078093 * Cs) + 7.47645475)
                    If RV(0) < 1 Then RV(0) = 0
                Case 2
                    RV(0) = 0.04624904 * (Cs ^ 2) + 15.54839837 * Cs
                    RV(1) = ds * ((0.09249808 * Cs) + 15.54839837)
                    If RV(0) < 2.5 Then RV(0) = 0
                Case 1
                    RV(0) = 0.17493007 * (Cs ^ 2) + 19.47488409 * Cs
                    RV(1) = ds * ((0.34986014 * Cs) + 19.47488409)
                    If RV(0) < 3 Then RV(0) = 0
                Case 0
                    RV(0) = (0.29611845 * (Cs ^ 2)) + (26.68937678 * Cs)
                    RV(1) = ds * ((0.5922369 * Cs) + 26.68937678)
                    If RV(0) < 3 Then RV(0) = 0
            End Select
            ' Values of 10 or more are rounded to whole numbers, and smaller ones to one decimal.
            ' RV(1) is shifted up by half a step first, so most fractions round up, e.g. 2.3
            ' becomes 2.8 and then 3. Math.Round rounds halves to even, so an exact 2.0 gives 2.5
            ' and then 2.
            If RV(0) >= 10 Then
                RV(0) = Math.Round(RV(0), 0)
                If RV(1) < 0.1 Then
                    RV(1) = Math.Round((RV(1) + 0.05), 1)
                Else
                    RV(1) = Math.Round((RV(1) + 0.5), 0)
                End If
            Else
                RV(0) = Math.Round(RV(0), 1)
                If RV(1) > 1 Then
                    RV(1) = Math.Round((RV(1) + 0.5), 0)
                ElseIf RV(1) < 0.01 Then
                    RV(1) = Math.Round((RV(1) + 0.005), 2)
                Else
                    RV(1) = Math.Round((RV(1) + 0.05), 1)
                End If
            End If
        Catch ex As Exception
            WriteError("Function Calculate_ADMIColor_New, Lab = " & Lab.ToString & ", CIndex = " & CIndex.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

#Region "Matrizenrechnung Teile: Invertierung"
    Friend Function InverseMatrix(ByVal Mat As Double()()) As Double()()
        Dim a, Fkt20 As Double
        Dim RV As Double()()
        Dim i, k, l, s, n As Integer
        i = 0 : k = 0 : l = 0 : s = 0
        ' Mat must be a square jagged array indexed 0..n. A Nothing matrix throws here, before
        ' Try.
        n = Mat.GetUpperBound(0)
        ReDim RV(n)
        For j As Integer = 0 To n
            RV(j) = New Double(n) {}
        Next
        Try
            ' Works on copies of the rows, so the caller's matrix is left unchanged.
            Mat = Array.ConvertAll(Mat, Function(r) CType(r.Clone, Double()))
            For i = 0 To n
                For k = 0 To n
                    RV(k)(i) = (0)
                Next
                RV(i)(i) = 1
            Next
            ' Gauss-Jordan elimination done with column operations. Each step on Mat is repeated
            ' on RV, so when Mat becomes the identity, RV holds the inverse. For example,
            ' diag(2,4) gives diag(0.5,0.25).
            For k = 0 To (n)
                ' A pivot that is near zero is repaired by adding the first later column with a
                ' usable entry in row k. If no such column exists, the pivot stays near zero and
                ' the division below produces huge, Infinity or NaN values instead of an
                ' exception.
                If Math.Abs(Mat(k)(k)) < 1.0E-10 Then
                    For l = k + 1 To n
                        If l <> k AndAlso System.Math.Abs(Mat(k)(l)) > (1.0E-10) Then
                            For s = 0 To n
                                Mat(s)(k) = (Mat(s)(k) + Mat(s)(l))
                                RV(s)(k) = (RV(s)(k) + RV(s)(l))
                            Next
                            Exit For
                        End If
                    Next
                End If
                Fkt20 = (1 / Mat(k)(k))
                For l = 0 To n
                    Mat(l)(k) = (Fkt20 * Mat(l)(k))
                    RV(l)(k) = (Fkt20 * RV(l)(k))
                Next
                ' Clears row k in every other column by subtracting column k scaled by that
                ' column's row-k entry.
                For l = 0 To n
                    If l <> k Then
                        a = Mat(k)(l)
                        For s = 0 To n
                            Mat(s)(l) = (Mat(s)(l) - a * Mat(s)(k))
                            RV(s)(l) = (RV(s)(l) - a * RV(s)(k))
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
            WriteError("Function InverseMatrix, Mat = " & Mat.ToString, ex)
        End Try
        Return RV
    End Function
#End Region

#Region "Checkfunktionen für Farbmessung oder Farbfelder (verarbeitung in ADMIColor)"
    Friend Function Check_Lab_For_C2(ByVal L1 As Double, ByVal a1 As Double, ByVal b1 As Double, ByVal Licht As Integer) As Double()
        Dim RV(2), WP(1), tmpD(2) As Double
        ' Returns the input unchanged for illuminant C (value 2), FL11 and any unknown index. It
        ' returns -99 three times for Custom.
        RV(0) = L1 : RV(1) = a1 : RV(2) = b1
        Try
            WP(0) = 98.07 : WP(1) = 118.22
            ' The white reference used for the final Lab conversion depends on the opener form's
            ' rbt10Grad radio button.
            If MyOpener.rbt10Grad.Checked = True Then
                WP(0) = 97.29 : WP(1) = 116.14
            End If
            If Licht <> 2 Then 'Sobald es nicht C2 ist, umrechnen
                If Licht = LichtIndex.Custom Then
                    RV(0) = -99 : RV(1) = -99 : RV(2) = -99
                End If
                If Licht = LichtIndex.A Then
                    ' Each illuminant uses the same three steps. Lab goes back to XYZ with a pair
                    ' of constants specific to that illuminant, is moved to C by its From_*_To_C
                    ' routine, and is converted to Lab against the chosen reference.
                    tmpD = Lab_To_XYZ(L1, a1, b1, 109.85, 35.58)
                    tmpD = From_A_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
                If Licht = LichtIndex.D50 Then
                    tmpD = Lab_To_XYZ(L1, a1, b1, 96.42, 82.51)
                    tmpD = From_D50_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
                If Licht = LichtIndex.D55 Then
                    tmpD = Lab_To_XYZ(L1, a1, b1, 95.68, 92.14)
                    tmpD = From_D55_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
                If Licht = LichtIndex.D75 Then
                    tmpD = Lab_To_XYZ(L1, a1, b1, 94.97, 122.61)
                    tmpD = From_D75_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
                If Licht = LichtIndex.E Then
                    tmpD = Lab_To_XYZ(L1, a1, b1, 100, 100)
                    tmpD = From_E_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
                If Licht = LichtIndex.D65 Then
                    tmpD = Lab_To_XYZ(L1, a1, b1, 95.04, 108.88)
                    tmpD = From_D65_To_C(tmpD(0), tmpD(1), tmpD(2))
                    RV = XYZ_To_Lab(tmpD, WP(0), WP(1))
                End If
            End If
        Catch ex As Exception
            WriteError("Function Check_Lab_For_C2, L1 = " & L1.ToString(CI) & ", a1 = " & a1.ToString(CI) & _
                       ", b1 = " & b1.ToString(CI) & ", Licht = " & Licht.ToString(CI), ex)
        End Try
        Return RV
    End Function

    Friend Function Check_XYZ_For_C2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, _
                                     ByVal Licht As Integer, ByVal CheckD65 As Boolean) As Double()
        Dim RV(2) As Double
        ' The Ifs are independent and at most one matches. C, FL11 and unknown indices return the
        ' input XYZ unchanged.
        RV(0) = X : RV(1) = Y : RV(2) = Z
        Try
            If Licht = LichtIndex.Custom Then
                RV(0) = -99 : RV(1) = -99 : RV(2) = -99
            End If
            If Licht = LichtIndex.A Then
                RV = From_A_To_C(X, Y, Z)
            End If
            If Licht = LichtIndex.D50 Then
                RV = From_D50_To_C(X, Y, Z)
            End If
            If Licht = LichtIndex.D55 Then
                RV = From_D55_To_C(X, Y, Z)
            End If
            If Licht = LichtIndex.D75 Then
                RV = From_D75_To_C(X, Y, Z)
            End If
            If Licht = LichtIndex.E Then
                RV = From_E_To_C(X, Y, Z)
            End If
            ' D65 data is converted only when CheckD65 is set, otherwise it passes through
            ' unchanged. Check_Lab_For_C2 always converts D65.
            If CheckD65 = True AndAlso Licht = LichtIndex.D65 Then
                RV = From_D65_To_C(X, Y, Z)
            End If
        Catch ex As Exception
            WriteError("Function Check_XYZ_For_C2, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI) & _
                       ", Z = " & Z.ToString(CI) & ", Licht = " & Licht.ToString(CI) & _
                       ", CheckD65 = " & CheckD65.ToString(CI), ex)
        End Try
        Return RV
    End Function
#End Region

    ''' <summary>
    ''' Values follow declaration order from 0, so A=0, D65=1 and C=2. The literal 2 in
    ''' Check_Lab_For_C2 therefore means C, and reordering the members would change it.
    ''' </summary>
    Private Enum LichtIndex
        A
        D65
        C
        D50
        D55
        D75
        E
        Custom
        FL11
    End Enum
End Class
