Partial Friend Class frmFarbe
	Inherits System.Windows.Forms.Form
	'Quariria UV/VIS
#Region "Definitionen"
#Region "Farbmessung"

    ''' <summary>
    ''' Returns the report for CIE L*a*b* color measurement
    ''' </summary>
    ''' <param name="Dif">Dif = 1 : Compare two samples</param>
    ''' <param name="ColorMode">0 : L*a*b* - 1 : + XYZ - 2 : + xyz, Cab*/hab, Whiteness/Tint</param>
    ''' <param name="WriteResult">Write the result to the export dataset</param>
    Private Function GetCIELab_Report(ByVal Dif As Integer, ByVal ColorMode As Integer, ByVal WriteResult As Boolean) As String
        ' s collects the L*a*b* export text for the single-sample case.
        Dim s As String = ""
        ' Everything reported is appended here and returned, so after a caught exception the text
        ' appended before the failure is still returned.
        Dim addonText As New Text.StringBuilder(1000)
        Dim sLab As String, sXYZ As String, sxyzKoord As String
        Dim FehlerText As String = String.Empty
        Dim tmp As String = String.Empty
        MyParent.SetProtocolLanguage()
        ' The fixed standards list is followed by a localized publication text, and the whole
        ' string is used once in the heading.
        Dim CIEPublication As String = "DIN 5033, CIE S 002, "
        CIEPublication &= MyParent._Lang.GetLangVal("frmFarbe", "CIE Publication")
        Try
            ' HeaderIsWritten(1)(ColorMode) is set True here, so while it stays set the
            ' colour-space heading appears once per ColorMode. For example, two calls with
            ' ColorMode 2 give one heading, and a later call with ColorMode 0 adds another.
            If Not (HeaderIsWritten(1)(ColorMode)) Then
                addonText.Append("CIE 1976 (L*a*b*) Color Space ")
                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "CIE According") & " " + CIEPublication & vbNewLine)
                HeaderIsWritten(1)(ColorMode) = True
            End If
            MyParent.SetProtocolLanguage()
            ' The selected favourite's trimmed text heads the block; a blank selection adds
            ' nothing.
            If lstFavoriten.Text.Trim.Length > 0 Then addonText.Append(vbNewLine & lstFavoriten.Text.Trim & vbNewLine)
            If chkDelta.Checked And Not RefIsSelected Then
                tmp = "(0)"
            End If
            ' The XYZ line is written when the list is on index 2 or ColorMode is at least 1, so
            ' the report can show XYZ even when the label shows something else.
            If lstFarbmessung.SelectedIndex = 2 Or ColorMode > 0 Then
                ' Each value is followed by the error text GetError returns for the matching fFF
                ' entry, in the order X, Y, Z.
                FehlerText = MyParent.GetError(fFF(0)(0)(KuevettenIndex))
                addonText.Append(TristimulusPrefix & "  X" & Kuerzel & tmp & ": " & MyParent.SFN(FF(0)(0)(KuevettenIndex)) & " " & FehlerText)
                FehlerText = MyParent.GetError(fFF(1)(0)(KuevettenIndex))
                addonText.Append(" ; Y" & Kuerzel & tmp & ": " & MyParent.SFN(FF(1)(0)(KuevettenIndex)) & " " & FehlerText)
                FehlerText = MyParent.GetError(fFF(2)(0)(KuevettenIndex))
                addonText.Append(" ; Z" & Kuerzel & tmp & ": " & MyParent.SFN(FF(2)(0)(KuevettenIndex)) & " " & FehlerText & "    ")
                ' Index 6 in lstFarbmessung takes the "chkLuft" caption instead of "Blind1"; the
                ' caption is bracketed after Z.
                If lstFarbmessung.SelectedIndex = 6 Then
                    addonText.Append("(" & MyParent._Lang.GetLangVal("frmScandaten", "chkLuft") & ")")
                Else
                    addonText.Append("(" & MyParent._Lang.GetLangVal("PrintSM", "Blind1") & ")")
                End If
                addonText.Append(vbNewLine)
            End If
            If lstFarbmessung.SelectedIndex = 2 Then
                lblErgebnis1.Text = "X" & Kuerzel & "= " & Format$(FF(0)(0)(KuevettenIndex), "###0.00") & "; "
                lblErgebnis1.Text = lblErgebnis1.Text & "Y" & Kuerzel & "= " & Format(FF(1)(0)(KuevettenIndex), "###0.00") & "; "
                lblErgebnis1.Text = lblErgebnis1.Text & "Z" & Kuerzel & "= " & Format(FF(2)(0)(KuevettenIndex), "###0.00")
                ' The single-sample export runs only when Dif is below 1 and WriteResult is set,
                ' and only while ExportRowIsSet is False. Values are joined as [X/Y/Z].
                If (Dif < 1) And WriteResult Then
                    sXYZ = "[" & MyParent.SFN(FF(0)(0)(KuevettenIndex))
                    sXYZ = sXYZ & "/" & MyParent.SFN(FF(1)(0)(KuevettenIndex))
                    sXYZ = sXYZ & "/" & MyParent.SFN(FF(2)(0)(KuevettenIndex)) & "]"
                    If Not ExportRowIsSet Then SaveExportDataset(sXYZ, "XYZ")
                End If
            End If
            ' The chromaticity line appears at index 3 or when ColorMode is 2 or more, with fFn
            ' supplying the error texts as fFF does for XYZ.
            If lstFarbmessung.SelectedIndex = 3 Or ColorMode > 1 Then
                FehlerText = MyParent.GetError(fFn(0)(0)(KuevettenIndex))
                addonText.Append(ChromaticityPrefix & "  x" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(0)(0)(KuevettenIndex)) & " " & FehlerText)
                FehlerText = MyParent.GetError(fFn(1)(0)(KuevettenIndex))
                addonText.Append(" ; y" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(1)(0)(KuevettenIndex)) & " " & FehlerText)
                FehlerText = MyParent.GetError(fFn(2)(0)(KuevettenIndex))
                addonText.Append(" ; z" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(2)(0)(KuevettenIndex)) & " " & FehlerText & vbNewLine)
            End If

            If lstFarbmessung.SelectedIndex = 3 Then
                ' Chromaticity coordinates get four decimals in the label, e.g. 0.31271 shows as
                ' 0.3127.
                lblErgebnis1.Text = "x" & Kuerzel & "= " & Format$(Fn(0)(0)(KuevettenIndex), "###0.0000") & "; "
                lblErgebnis1.Text = lblErgebnis1.Text & "y" & Kuerzel & "= " & Format$(Fn(1)(0)(KuevettenIndex), "###0.0000") & "; "
                lblErgebnis1.Text = lblErgebnis1.Text & "z" & Kuerzel & "= " & Format$(Fn(2)(0)(KuevettenIndex), "###0.0000")
                If (Dif < 1) And WriteResult Then
                    sxyzKoord = "[" & MyParent.SFN(Fn(0)(0)(KuevettenIndex))
                    sxyzKoord = sxyzKoord & "/" & MyParent.SFN(Fn(1)(0)(KuevettenIndex))
                    sxyzKoord = sxyzKoord & "/" & MyParent.SFN(Fn(2)(0)(KuevettenIndex)) & "]"
                    If Not ExportRowIsSet Then SaveExportDataset(sxyzKoord, "xyz")
                End If
            End If

            ' L*, a* and b* of sample 0 are appended in every mode, on one line separated by " ;
            ' ".
            FehlerText = MyParent.GetError(fL(0)(KuevettenIndex))
            addonText.Append("L*" & Kuerzel & tmp & " : " & MyParent.SFN(LStern(0)(KuevettenIndex)) & " " & FehlerText & " ;  ")

            FehlerText = MyParent.GetError(fa(0)(KuevettenIndex))
            addonText.Append("a*" & Kuerzel & tmp & " : " & MyParent.SFN(aStern(0)(KuevettenIndex)) & " " & FehlerText & " ;  ")

            FehlerText = MyParent.GetError(fb(0)(KuevettenIndex))
            addonText.Append("b*" & Kuerzel & tmp & " : " & MyParent.SFN(bStern(0)(KuevettenIndex)) & " " & FehlerText & vbNewLine)

            ' Cab* and hab are stored per sample only (cStern(0), Hab(0)), not per cuvette like
            ' L*, a* and b*.
            If ColorMode > 1 Then
                FehlerText = MyParent.GetError(fc(0))
                addonText.Append("Cab*" & Kuerzel & tmp & " : " & MyParent.SFN(cStern(0)) & " " & FehlerText & " ;  ")
                ' At zero chroma the hue angle is undefined, so a dash is printed instead of
                ' Hab(0) and its error.
                If cStern(0) = 0 Then
                    addonText.Append("hab" & Kuerzel & tmp & " :  - " & vbNewLine)
                Else
                    FehlerText = MyParent.GetError(fHab(0))
                    addonText.Append("hab" & Kuerzel & tmp & " : " & MyParent.SFN(Hab(0)) & "° " & FehlerText & " °" & vbNewLine)
                End If
            End If

            If lstFarbmessung.SelectedIndex = 0 Then
                FehlerText = MyParent.GetError(fL(0)(KuevettenIndex))
                lblErgebnis1.Text = "L*" & Kuerzel & "= " & MyParent.SFN(LStern(0)(KuevettenIndex)) & "; "
                FehlerText = MyParent.GetError(fa(0)(KuevettenIndex))
                lblErgebnis1.Text = lblErgebnis1.Text & "a*" & Kuerzel & "= " & MyParent.SFN(aStern(0)(KuevettenIndex)) & "; "
                FehlerText = MyParent.GetError(fb(0)(KuevettenIndex))
                lblErgebnis1.Text = lblErgebnis1.Text & "b*" & Kuerzel & "= " & MyParent.SFN(bStern(0)(KuevettenIndex))
                If (Dif < 1) And WriteResult Then
                    FehlerText = MyParent.GetError(fL(0)(KuevettenIndex))
                    s = "[" & MyParent.SFN(LStern(0)(KuevettenIndex))
                    FehlerText = MyParent.GetError(fa(0)(KuevettenIndex))
                    s = s & "/" & MyParent.SFN(aStern(0)(KuevettenIndex))
                    FehlerText = MyParent.GetError(fb(0)(KuevettenIndex))
                    s = s & "/" & MyParent.SFN(bStern(0)(KuevettenIndex)) & "]"
                    If Not ExportRowIsSet Then SaveExportDataset(s, "L*a*b*")
                End If
            End If

            ' A value of -99 or below in CIEWhite or CIETint is treated as not available, so no
            ' line is written for it. The bracketed figure is the matching dCIEWhite or dCIETint.
            If ColorMode > 1 Then
                If CIEWhite(0) > -99 Then
                    addonText.Append(vbNewLine)
                    addonText.Append("CIE Whiteness" & Kuerzel & tmp & " : " & CIEWhite(0).ToString(CI) & " (" & dCIEWhite(0).ToString(CI) & ")" & vbNewLine)
                End If
                If CIETint(0) > -99 Then
                    addonText.Append(vbNewLine)
                    addonText.Append("CIE Tint" & Kuerzel & tmp & " : " & CIETint(0).ToString(CI) & " (" & dCIETint(0).ToString(CI) & ")" & vbNewLine)
                End If
            End If

            ' From here on, labels of the second sample carry "(1)"; the reference branch does not
            ' print tmp.
            tmp = "(1)"

            ' Both labels are reset to navy on each call; only a DeltaGrenze verdict below turns
            ' them green or red.
            lblErgebnis1.ForeColor = Color.Navy
            lblErgebnis2.ForeColor = Color.Navy

            If (Dif = 1) And Not RefIsSelected Then
                If lstFarbmessung.SelectedIndex = 2 Or ColorMode > 0 Then
                    FehlerText = MyParent.GetError(fFF(0)(1)(KuevettenIndex))
                    addonText.Append(TristimulusPrefix & "  X" & Kuerzel & tmp & ": " & MyParent.SFN(FF(0)(1)(KuevettenIndex)) & " " & FehlerText)
                    FehlerText = MyParent.GetError(fFF(1)(1)(KuevettenIndex))
                    addonText.Append(" ; Y" & Kuerzel & tmp & ": " & MyParent.SFN(FF(1)(1)(KuevettenIndex)) & " " & FehlerText)
                    FehlerText = MyParent.GetError(fFF(2)(1)(KuevettenIndex))
                    addonText.Append(" ; Z" & Kuerzel & tmp & ": " & MyParent.SFN(FF(2)(1)(KuevettenIndex)) & " " & FehlerText)
                    If lstFarbmessung.SelectedIndex = 6 Then
                        addonText.Append("(" & MyParent._Lang.GetLangVal("frmScandaten", "chkLuft") & ")")
                    Else
                        addonText.Append("(" & MyParent._Lang.GetLangVal("PrintSM", "Blind1") & ")")
                    End If
                    addonText.Append(vbNewLine)
                End If
                If lstFarbmessung.SelectedIndex = 3 Or ColorMode > 1 Then
                    FehlerText = MyParent.GetError(fFn(0)(1)(KuevettenIndex))
                    addonText.Append(ChromaticityPrefix & "  x" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(0)(1)(KuevettenIndex)) & " " & FehlerText)
                    FehlerText = MyParent.GetError(fFn(1)(1)(KuevettenIndex))
                    addonText.Append(" ; y" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(1)(1)(KuevettenIndex)) & " " & FehlerText)
                    FehlerText = MyParent.GetError(fFn(2)(1)(KuevettenIndex))
                    addonText.Append(" ; z" & Kuerzel & tmp & ": " & MyParent.SFN(Fn(2)(1)(KuevettenIndex)) & " " & FehlerText & vbNewLine)
                End If

                FehlerText = MyParent.GetError(fL(1)(KuevettenIndex))
                addonText.Append("L*" & Kuerzel & tmp & " : " & MyParent.SFN(LStern(1)(KuevettenIndex)) & " " & FehlerText & " ;  ")

                FehlerText = MyParent.GetError(fa(1)(KuevettenIndex))
                addonText.Append("a*" & Kuerzel & tmp & " : " & MyParent.SFN(aStern(1)(KuevettenIndex)) & " " & FehlerText & " ;  ")

                FehlerText = MyParent.GetError(fb(1)(KuevettenIndex))
                addonText.Append("b*" & Kuerzel & tmp & " : " & MyParent.SFN(bStern(1)(KuevettenIndex)) & " " & FehlerText & vbNewLine)

                If ColorMode > 1 Then
                    FehlerText = MyParent.GetError(fc(1))
                    addonText.Append("Cab*" & Kuerzel & tmp & " : " & MyParent.SFN(cStern(1)) & " " & FehlerText & " ;  ")
                    If cStern(1) = 0 Then
                        addonText.Append("hab" & Kuerzel & tmp & " : - " & vbNewLine)
                    Else
                        FehlerText = MyParent.GetError(fHab(1))
                        addonText.Append("hab" & Kuerzel & tmp & " : " & MyParent.SFN(Hab(1)) & "° " & FehlerText & " °" & vbNewLine)
                    End If
                End If

                ' Differences are sample 1 minus sample 0, rounded to two decimals, e.g. L* 52.30
                ' against 50.10 gives dL = 2.2.
                dL = Math.Round(LStern(1)(KuevettenIndex) - LStern(0)(KuevettenIndex), 2)
                da = Math.Round(aStern(1)(KuevettenIndex) - aStern(0)(KuevettenIndex), 2)
                db = Math.Round(bStern(1)(KuevettenIndex) - bStern(0)(KuevettenIndex), 2)

                ' dC and dH use the per-sample cStern and Hab values, so they do not depend on
                ' KuevettenIndex.
                dC = Math.Round(cStern(1) - cStern(0), 2)
                dH = Math.Round(Hab(1) - Hab(0), 2)
                ' The hue difference is wrapped into -180..180. Hab(1) = 350 and Hab(0) = 10 give
                ' 340, corrected to -20, so a small shift across 0° is not reported as a large
                ' one.
                If dH > 180 Then dH = dH - 360
                If dH < -180 Then dH = dH + 360
                ' Farbrechner.Get_Delta_H derives dHH from both chroma values and the wrapped dH;
                ' it is printed as dHab* when ColorMode > 1.
                dHH = Farbrechner.Get_Delta_H(cStern(0), cStern(1), dH)

                'L*a*b* Delta
                dE(0) = Farbrechner.Delta_E_CIE1976(LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), LStern(1)(KuevettenIndex), aStern(1)(KuevettenIndex), bStern(1)(KuevettenIndex))

                'L*c%dH delta
                dE(1) = Farbrechner.Delta_E_CIE1994(LStern(0)(KuevettenIndex), cStern(0), Hab(0), LStern(1)(KuevettenIndex), cStern(1), Hab(1))
                'CIEDE2000 Delta
                dE(2) = Farbrechner.Delta_E_CIE2000(LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), LStern(1)(KuevettenIndex), aStern(1)(KuevettenIndex), bStern(1)(KuevettenIndex))
                'L99a99b99

                dE(3) = Farbrechner.Delta_E_CIE1976(L99(0), a99(0), b99(0), L99(1), a99(1), b99(1))
                'CMC Delta
                dE(4) = Farbrechner.Delta_E_CMC(LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), LStern(1)(KuevettenIndex), aStern(1)(KuevettenIndex), bStern(1)(KuevettenIndex), 1.0#)
                ' dE slots 0 to 5 hold CIE 1976, CIE 1994, CIEDE2000, CIE 1976 on the L99 values,
                ' and CMC with last argument 1.0 and 2.0. lstDE.SelectedIndex indexes this array
                ' directly, so the list entries must stay in this order.
                dE(5) = Farbrechner.Delta_E_CMC(LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), LStern(1)(KuevettenIndex), aStern(1)(KuevettenIndex), bStern(1)(KuevettenIndex), 2.0#)

                ' With a comparison, the export carries sample 1's values plus the chosen dE,
                ' formatted with CI. The L*a*b* values are joined with ";" here, while XYZ and xyz
                ' use "/".
                If lstFarbmessung.SelectedIndex = 0 And WriteResult Then
                    sLab = "[" & MyParent.SFN(LStern(1)(KuevettenIndex))
                    sLab = sLab & ";" & MyParent.SFN(aStern(1)(KuevettenIndex))
                    sLab = sLab & ";" & MyParent.SFN(bStern(1)(KuevettenIndex)) & "]" & " " & lstDE.Text & " DE = " & dE(lstDE.SelectedIndex).ToString(CI)
                    If Not ExportRowIsSet Then SaveExportDataset(sLab, "L*a*b*")
                End If

                If lstFarbmessung.SelectedIndex = 2 And WriteResult Then
                    sXYZ = "[" & MyParent.SFN(FF(0)(1)(KuevettenIndex))
                    sXYZ = sXYZ & "/" & MyParent.SFN(FF(1)(1)(KuevettenIndex))
                    sXYZ = sXYZ & "/" & MyParent.SFN(FF(2)(1)(KuevettenIndex)) & "]" & " " & lstDE.Text & " DE = " & dE(lstDE.SelectedIndex).ToString(CI)
                    If Not ExportRowIsSet Then SaveExportDataset(sXYZ, "XYZ")
                End If
                If lstFarbmessung.SelectedIndex = 3 And WriteResult Then
                    sxyzKoord = "[" & MyParent.SFN(Fn(0)(1)(KuevettenIndex))
                    sxyzKoord = sxyzKoord & "/" & MyParent.SFN(Fn(1)(1)(KuevettenIndex))
                    sxyzKoord = sxyzKoord & "/" & MyParent.SFN(Fn(2)(1)(KuevettenIndex)) & "]" & " " & lstDE.Text & " DE = " & dE(lstDE.SelectedIndex).ToString(CI)
                    If Not ExportRowIsSet Then SaveExportDataset(sxyzKoord, "xyz")
                End If

                ' This runs before the metameric lines below, which read MetamerieIndexIlmA,
                ' MetamerieIndexIlmFL and MetamerieIndexObs.
                CalculateMetamericIndices(1)
                MyParent._Messungen.FehlerStellen = 1
                addonText.Append(vbNewLine)

                ' The delta lines follow the sample blocks after one empty line.
                addonText.Append("dL* : " & MyParent.SFN(dL) & " ; da* : " & MyParent.SFN(da) & " ; db* : " & MyParent.SFN(db) & vbNewLine)
                If ColorMode > 1 Then addonText.Append("dCab* : " & MyParent.SFN(dC) & " ; dhab : " & MyParent.SFN(dH) & "° ;  dHab* : " & MyParent.SFN(dHH) & vbNewLine)

                ' All six dE values are computed, but only the one chosen in lstDE is printed.
                addonText.Append(lstDE.Text & " " & "dEab* : " & MyParent.SFN(dE(lstDE.SelectedIndex)) & vbNewLine)

                ' -99 in DeltaGrenze means no tolerance. Otherwise the verdict compares the
                ' absolute value of dE(SavedRefDEIndex) with the limit, and that slot can differ
                ' from the printed one. A limit of 1.0 with dE 0.8 gives OK in green; dE exactly
                ' 1.0 fails, because the test is strict.
                If Not (DeltaGrenze = -99) Then 'further evaluation:
                    If Math.Abs(dE(SavedRefDEIndex)) < Math.Abs(DeltaGrenze) Then
                        lblErgebnis1.ForeColor = Color.Green
                        lblErgebnis2.ForeColor = Color.Green
                        addonText.Append(MyParent._Lang.GetLangVal("frmProbenwechsler", "Status") & " : OK" & vbNewLine)
                    Else
                        lblErgebnis1.ForeColor = Color.Red
                        lblErgebnis2.ForeColor = Color.Red
                        addonText.Append(MyParent._Lang.GetLangVal("frmProbenwechsler", "Status") & " : " & MyParent._Lang.GetLangVal("frmFarbe", "Failed") & vbNewLine)
                        ' On failure, each axis shifted by more than 1.5 adds a hint chosen by its
                        ' sign. For example, dL = -2.1 adds "ToDark", and da = 1.5 adds nothing.
                        If dL > 0 And Math.Abs(dL) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLight") & vbNewLine)
                        If dL < 0 And Math.Abs(dL) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToDark") & vbNewLine)
                        If da > 0 And Math.Abs(da) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToMuchRed") & vbNewLine)
                        If da < 0 And Math.Abs(da) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLessRed") & vbNewLine)
                        If db > 0 And Math.Abs(db) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToMuchYellow") & vbNewLine)
                        If db < 0 And Math.Abs(db) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLessYellow") & vbNewLine)
                    End If
                End If
                If ColorMode > 1 Then
                    addonText.Append(vbNewLine)
                    ' With ShowMetamericIndex set, every applicable metameric line is written;
                    ' otherwise a line appears only when dE(0) is below slot 0 of that index.
                    If MyParent._Color_Settings.ShowMetamericIndex Then
                        ' The comparison against A is left out when lstLicht index 0 is selected,
                        ' and the one against FL11 when index 8 is selected.
                        If Not (lstLicht.SelectedIndex = 0) Then addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / A (" & lstDE.Text & ")  M(ilm) : " & MetamerieIndexIlmA(lstDE.SelectedIndex) & vbNewLine)
                        If Not (lstLicht.SelectedIndex = 8) Then addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / FL11 (" & lstDE.Text & ")  M(ilm) : " & MetamerieIndexIlmFL(lstDE.SelectedIndex) & vbNewLine)
                        ' The observer text follows rbt2Grad: 2° when it is checked, 10°
                        ' otherwise.
                        If rbt2Grad.Checked Then
                            addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 2° / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                        Else
                            addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 10°   / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                        End If
                    Else
                        If Not (lstLicht.SelectedIndex = 0) AndAlso dE(0) < MetamerieIndexIlmA(0) Then addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / A (" & lstDE.Text & ")  M(ilm) : " & MetamerieIndexIlmA(lstDE.SelectedIndex) & vbNewLine)
                        If Not (lstLicht.SelectedIndex = 8) AndAlso dE(0) < MetamerieIndexIlmFL(0) Then addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / FL11 (" & lstDE.Text & ")  M(ilm) : " & MetamerieIndexIlmFL(lstDE.SelectedIndex) & vbNewLine)
                        If dE(0) < MetamerieIndexObs(0) Then
                            If rbt2Grad.Checked Then
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 2° / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                            Else
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 10°   / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                            End If
                        End If
                    End If
                End If

                ' The label is replaced by the chosen dE, dropping the component values written
                ' earlier.
                lblErgebnis1.Text = lstDE.Text & " " & "dEab*" & "= " & MyParent.SFN(dE(lstDE.SelectedIndex))


                ' This exports the chosen dE under lstDE's caption and, like the other exports
                ' here, writes only while ExportRowIsSet is False.
                If lstFarbmessung.SelectedIndex = 0 And WriteResult Then
                    If Not ExportRowIsSet Then SaveExportDataset(MyParent.SFN(dE(lstDE.SelectedIndex)), lstDE.Text)
                End If

            End If

            ' The reference comparison checks sample 0 against ColorRefValues, whose slots 0 to 4
            ' are paired with L*, a*, b*, Cab* and hab. Differences are sample minus reference,
            ' rounded to two decimals.
            If RefIsSelected Then

                dL = Math.Round(LStern(0)(KuevettenIndex) - ColorRefValues(0), 2)
                da = Math.Round(aStern(0)(KuevettenIndex) - ColorRefValues(1), 2)
                db = Math.Round(bStern(0)(KuevettenIndex) - ColorRefValues(2), 2)

                dC = Math.Round(cStern(0) - ColorRefValues(3), 2)
                dH = Math.Round(Hab(0) - ColorRefValues(4), 2)
                ' The same hue wrap applies: a sample at 5° and a reference at 355° give -350,
                ' corrected to 10.
                If dH > 180 Then dH = dH - 360
                If dH < -180 Then dH = dH + 360
                ' The reference chroma comes first here, just as sample 0 comes first in the
                ' two-sample case.
                dHH = Farbrechner.Get_Delta_H(ColorRefValues(3), cStern(0), dH)

                'L*a*b* Delta
                dE(0) = Farbrechner.Delta_E_CIE1976(ColorRefValues(0), ColorRefValues(1), ColorRefValues(2), LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex))

                'L*c%dH delta
                dE(1) = Farbrechner.Delta_E_CIE1994(ColorRefValues(0), ColorRefValues(3), ColorRefValues(4), LStern(0)(KuevettenIndex), cStern(0), Hab(0))
                'CIEDE2000 Delta
                dE(2) = Farbrechner.Delta_E_CIE2000(ColorRefValues(0), ColorRefValues(1), ColorRefValues(2), LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex))
                'L99a99b99
                Dim Referenz99()() As Double = Farbrechner.Get_L99(ColorRefValues(0), ColorRefValues(1), ColorRefValues(2), 0, 0, 0)
                ' Get_L99 derives the reference's L99 values from its L*, a* and b* with three
                ' zero arguments, and element (n)(0) of each returned row is used.
                dE(3) = Farbrechner.Delta_E_CIE1976(Referenz99(0)(0), Referenz99(1)(0), Referenz99(2)(0), L99(0), a99(0), b99(0))
                'CMC Delta
                dE(4) = Farbrechner.Delta_E_CMC(ColorRefValues(0), ColorRefValues(1), ColorRefValues(2), LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), 1.0#)
                dE(5) = Farbrechner.Delta_E_CMC(ColorRefValues(0), ColorRefValues(1), ColorRefValues(2), LStern(0)(KuevettenIndex), aStern(0)(KuevettenIndex), bStern(0)(KuevettenIndex), 2.0#)

                ' The "REF" line names the chosen reference before its deltas.
                addonText.Append(vbNewLine)
                addonText.Append("REF : " & lstRef.Text & vbNewLine)
                addonText.Append("dL* : " & MyParent.SFN(dL) & " ; da* : " & MyParent.SFN(da) & " ; db* : " & MyParent.SFN(db) & vbNewLine)
                If ColorMode > 1 Then addonText.Append("dCab* : " & MyParent.SFN(dC) & "; dhab : " & MyParent.SFN(dH) & "° ;  dHab* : " & MyParent.SFN(dHH) & vbNewLine)
                addonText.Append(lstDE.Text & " " & "dEab* : " & MyParent.SFN(dE(lstDE.SelectedIndex)) & vbNewLine)

                ' The label shows only the chosen dE against the reference.
                lblErgebnis1.Text = lstDE.Text & " " & "dEab*= " & MyParent.SFN(dE(lstDE.SelectedIndex))

                ' The verdict matches the two-sample case, but only lblErgebnis1 changes colour;
                ' lblErgebnis2 stays navy.
                If DeltaGrenze <> -99 Then 'further evaluation:
                    If Math.Abs(dE(SavedRefDEIndex)) < Math.Abs(DeltaGrenze) Then
                        lblErgebnis1.ForeColor = Color.Green
                        addonText.Append(MyParent._Lang.GetLangVal("frmProbenwechsler", "Status") & " : OK" & vbNewLine)
                    Else
                        lblErgebnis1.ForeColor = Color.Red
                        addonText.Append(MyParent._Lang.GetLangVal("frmProbenwechsler", "Status") & " : " & MyParent._Lang.GetLangVal("frmFarbe", "Failed") & vbNewLine)
                        If dL > 0 And Math.Abs(dL) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLight") & vbNewLine)
                        If dL < 0 And Math.Abs(dL) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToDark") & vbNewLine)
                        If da > 0 And Math.Abs(da) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToMuchRed") & vbNewLine)
                        If da < 0 And Math.Abs(da) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLessRed") & vbNewLine)
                        If db > 0 And Math.Abs(db) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToMuchYellow") & vbNewLine)
                        If db < 0 And Math.Abs(db) > 1.5 Then addonText.Append(MyParent._Lang.GetLangVal("frmDeltaanalyse", "ToLessYellow") & vbNewLine)
                    End If
                End If
                ' Metameric indices for the reference are shown only when ColorRefValues(34) is
                ' not -99, dE(0) is below 8 and ColorMode > 1. Here CalculateMetamericIndices is
                ' passed 0 instead of 1.
                If Not (ColorRefValues(34) = -99) Then
                    If dE(0) < 8 Then
                        If ColorMode > 1 Then
                            CalculateMetamericIndices(0)
                            addonText.Append(vbNewLine)
                            ' Here the index name and its M(ilm) value take two lines, unlike the
                            ' single line in the two-sample branch.
                            If Not (lstLicht.SelectedIndex = 0) Then
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / A (" & lstDE.Text & ")" & vbNewLine)
                                addonText.Append("M(ilm) : " & MetamerieIndexIlmA(lstDE.SelectedIndex) & vbNewLine)
                            End If
                            If Not (lstLicht.SelectedIndex = 8) Then
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " " & lstLicht.Text & " / FL11 (" & lstDE.Text & ")" & vbNewLine)
                                addonText.Append("M(ilm) : " & MetamerieIndexIlmFL(lstDE.SelectedIndex) & vbNewLine)
                            End If
                            If rbt2Grad.Checked Then
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 2° / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                            Else
                                addonText.Append(MyParent._Lang.GetLangVal("frmFarbe", "MetamericIndex") & " 10°   / St. dev. obs. (" & lstDE.Text & ")  M(obs) : " & MetamerieIndexObs(lstDE.SelectedIndex) & vbNewLine)
                            End If

                        End If
                    End If
                End If
                If lstFarbmessung.SelectedIndex = 0 And WriteResult Then
                    If Not ExportRowIsSet Then SaveExportDataset(MyParent.SFN(dE(lstDE.SelectedIndex)), lstDE.Text)
                End If
            End If
            ' A trailing empty line separates consecutive report blocks.
            addonText.Append(vbNewLine)
        Catch ex As Exception
            ' Errors are logged together with Dif and not rethrown, so the caller still gets the
            ' text built so far.
            WriteError("clsFarbe_Tools, Function GetCIELab_Report, Dif = " & Dif.ToString(CI), ex)
        End Try
        ' This runs after Try/Catch, so the form language is restored even when an exception was
        ' caught.
        MyParent.SetFormLanguage()
        Return addonText.ToString
    End Function

#End Region

#End Region

End Class
