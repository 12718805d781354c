' Builds the per-method result text of a colour-measurement protocol: colour-space values,
' Hess-Ives, ASTM, Saybolt, ADMI, ICUMSA, Pt-Co and true colouration. Each method reads result
' arrays already filled on the form and selects one measurement slot with Dif. Each method also
' writes a short result to lblErgebnis1 or passes a value to SaveExportDataset while
' ExportRowIsSet is False. Methods with a header use HeaderIsWritten flags, kept per method and
' ColorMode, so the header appears only once. Text lookups run between SetProtocolLanguage and
' SetFormLanguage, so report strings use the protocol language and the form then switches back.
Imports System.Text

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Builds the RGB line, plus HSB, HSL, YUV, CMYK, colour-system and Munsell text, for slot Dif.
    ''' The colour arrays are indexed by channel first and slot second. A value of -99 in the first
    ''' channel means the value is not available, and that block is left out. A ColorMode above 1
    ''' adds the HSB, HSL and YUV blocks, while CMYK and Munsell are checked in every mode.
    ''' </summary>
    Private Function GetRGB_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim RGB_Text As String
        Dim R_Text As String
        Dim Report As New Text.StringBuilder(500)
        Try
            MyParent.SetProtocolLanguage()

            ' RGB

            If MyParent._Color_Settings.RGBThickness > 0 Then

                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "Dicke") & " " & MyParent._Color_Settings.RGBThickness.ToString(CI) & " mm" & vbNewLine)

            End If

            ' The report form uses " ; " separators, while the export form below uses commas with
            ' no spaces, e.g. "[12 ; 34 ; 56]" versus "[12,34,56]".
            RGB_Text = "RGB(" & MyParent._Color_Settings.RGBText & ") = [" & RGB(0)(Dif).ToString(CI) & " ; "
            RGB_Text = RGB_Text & RGB(1)(Dif).ToString(CI) & " ; "

            RGB_Text = RGB_Text & RGB(2)(Dif).ToString(CI) & "]"
            Report.Append(RGB_Text)

            R_Text = "[" & RGB(0)(Dif).ToString(CI) & ","
            R_Text = R_Text & RGB(1)(Dif).ToString(CI) & ","
            R_Text = R_Text & RGB(2)(Dif).ToString(CI) & "]"


            ' Every report method here uses this guard, so nothing is exported once ExportRowIsSet
            ' is True.
            If ExportRowIsSet = False Then
                SaveExportDataset(R_Text, "RGB")
            End If


            If ColorMode > 1 Then

                If HSB(0)(Dif) <> -99 Then
                    Report.Append(" ; HSB = [" & HSB(0)(Dif).ToString(CI) & " ;  ")
                    Report.Append(HSB(1)(Dif).ToString(CI) & " ;  ")
                    Report.Append(HSB(2)(Dif).ToString(CI) & "]" & vbNewLine)
                End If

                If HSL(0)(Dif) <> -99 Then
                    Report.Append("HSL = [" & HSL(0)(Dif).ToString(CI) & " ;  ")
                    Report.Append(HSL(1)(Dif).ToString(CI) & " ;  ")
                    Report.Append(HSL(2)(Dif).ToString(CI) & "]")
                End If

                If YUV(0)(Dif) <> -99 Then
                    Report.Append(" ; YUV = [" & YUV(0)(Dif).ToString(CI) & " ;  ")
                    Report.Append(YUV(1)(Dif).ToString(CI) & " ;  ")
                    Report.Append(YUV(2)(Dif).ToString(CI) & "]")
                End If

            End If

            If CMYK(0)(Dif) <> -99 Then
                Report.Append(" ; " & "CMYK = [" & CMYK(0)(Dif).ToString(CI) & " ;  ")
                Report.Append(CMYK(1)(Dif).ToString(CI) & " ;  ")
                Report.Append(CMYK(2)(Dif).ToString(CI) & " ;  ")
                Report.Append(CMYK(3)(Dif).ToString(CI) & "]" & vbNewLine)

                pFarbe = Farbrechner.GetXFarbe(CMYK(0)(Dif), CMYK(1)(Dif), CMYK(2)(Dif), CMYK(3)(Dif))

                ' The name needs both the software flag and a match. The language text's "XXX"
                ' placeholder is replaced with the fixed system name.
                If MyParent._Software.HasXFarbe = True Then
                    If pFarbe <> "---" Then
                        Dim txt1 As String = MyParent._lang.GetLangVal("frmFarbe", "XFarbe")
                        Dim ColourMethod As String = "PANTONE"
                        txt1 = txt1.Replace("XXX", ColourMethod)
                        Report.Append(txt1 & " " & pFarbe)
                    End If
                End If
            End If

            ' The Munsell lookup uses the FF triplet for slot Dif at the current KuevettenIndex,
            ' so the result depends on the cuvette selected.
            mFarbe = GetMunsellColor(FF(0)(Dif)(KuevettenIndex), FF(1)(Dif)(KuevettenIndex), FF(2)(Dif)(KuevettenIndex))

            If pFarbe <> "---" Then
                Report.Append(vbNewLine & MyParent._lang.GetLangVal("frmFarbe", "Munsell") & " " & mFarbe)
            End If

            ' Ends the line when the tested blocks all hold -99, because in that case none of them
            ' added its trailing newline.
            If CMYK(0)(Dif) = -99 And HSB(0)(Dif) = -99 And CMYK(0)(Dif) = -99 And YUV(0)(Dif) = -99 Then

                Report.Append(vbNewLine)
            End If

        Catch ex As Exception
            ' The exception is logged with Dif and then swallowed, and whatever text was built so
            ' far is still returned.
            WriteError("clsFarbe_Tools, Function GetRGB_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        MyParent.SetFormLanguage()

        Return Report.ToString

    End Function

    ''' <summary>
    ''' Reports the Hess-Ives number. With Dif = 0 only HI(0) is written. Any other Dif writes
    ''' HI(0), HI(1) and their difference, e.g. HI(0) = 3.2 and HI(1) = 4.0 give dH-I 0.8. HI is
    ''' indexed by sample, not by Dif.
    ''' </summary>
    Private Function GetHI_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim FehlerText As String
        Dim Report As New Text.StringBuilder(500)
        FehlerText = String.Empty
        Try

            ' HeaderIsWritten is indexed by method slot (11 here) and then by ColorMode. Setting
            ' it True keeps the header out of later calls with the same mode.
            If HeaderIsWritten(11)(ColorMode) = False Then
                MyParent.SetProtocolLanguage()

                Report.Append("Hess-Ives " & MyParent._lang.GetLangVal("frmFarbe", "Farbzahl") & " ")
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " DGK F 050.2" & vbNewLine)
                HeaderIsWritten(11)(ColorMode) = True
            End If

            ' Called again because the header branch above may have been skipped.
            MyParent.SetProtocolLanguage()

            If Dif = 0 Then

                ' GetError turns the uncertainty in fHI into the text placed after the value, and
                ' SFN formats the number.
                FehlerText = MyParent.GetError(fHI(0))
                Report.Append("H-I : " & MyParent.SFN(HI(0)) & " " & FehlerText & vbNewLine)

                ' The result label changes only while entry 15 of lstFarbmessung is selected.
                If lstFarbmessung.SelectedIndex = 15 Then
                    lblErgebnis1.Text = "H-I= " & MyParent.SFN(HI(0))
                End If

                If ExportRowIsSet = False Then
                    SaveExportDataset(MyParent.SFN(HI(0)), "HI")
                End If

            Else

                FehlerText = MyParent.GetError(fHI(0))
                Report.Append("H-I(0) : " & MyParent.SFN(HI(0)) & " " & FehlerText & vbNewLine)
                Report.Append(vbNewLine)

                FehlerText = MyParent.GetError(fHI(1))
                Report.Append("H-I(1) : " & MyParent.SFN(HI(1)) & " " & FehlerText & vbNewLine)
                Report.Append("dH-I : " & MyParent.SFN(HI(1) - HI(0)) & vbNewLine)

                ' In difference mode the export holds HI(1) itself, not the difference shown in
                ' the label.
                If ExportRowIsSet = False Then
                    SaveExportDataset(MyParent.SFN(HI(1)), "HI")
                End If

                If lstFarbmessung.SelectedIndex = 15 Then
                    lblErgebnis1.Text = "dH-I= " & MyParent.SFN(HI(1) - HI(0))
                End If

            End If

            Report.Append(vbNewLine)

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetHI_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        MyParent.SetFormLanguage()

        Return Report.ToString

    End Function

    ''' <summary>
    ''' Builds the ASTM line from the text ASTMString(Dif) and the number ASTMWert(Dif). No language
    ''' switch happens here, and the label always gets the whole line.
    ''' </summary>
    Private Function GetASTM_Report(ByVal Dif As Integer) As String

        Dim Report As String

        Report = ASTMString(Dif) & " (" & ASTMWert(Dif).ToString(CI) & ")" & vbNewLine

        Try
            lblErgebnis1.Text = Report   ' ASTMString

            ' Values above -99 count as valid. The export then keeps ASTMString from character 31
            ' onward under a column named with Dif, e.g. "ASTM1". Otherwise "[---]" goes under
            ' plain "ASTM".
            If ASTMWert(Dif) > -99 Then
                If ExportRowIsSet = False Then
                    SaveExportDataset(ASTMString(Dif).Substring(31), "ASTM" & Dif.ToString(CI))
                End If
            Else

                If ExportRowIsSet = False Then
                    SaveExportDataset("[---]", "ASTM")
                End If

            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetASTM_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        Return Report

    End Function
    ''' <summary>
    ''' Validity is judged by text length, not by a -99 value. Text longer than 32 characters is
    ''' exported from character 31 onward, and shorter text exports "[---]".
    ''' </summary>
    Private Function GetSaybolt_Report(ByVal Dif As Integer) As String

        Dim Report As String

        Report = SayboltString(Dif) & vbNewLine

        Try
            lblErgebnis1.Text = Report   ' SayboltString

            If SayboltString(Dif).Length > 32 Then
                If ExportRowIsSet = False Then
                    SaveExportDataset(SayboltString(Dif).Substring(31), "Saybolt")
                End If
            Else

                If ExportRowIsSet = False Then
                    SaveExportDataset("[---]", "Saybolt")
                End If

            End If
            ' FirstCuvette is compared as text, so only exactly "50" suppresses the cuvette note.
            If FirstCuvette <> "50" Then
                Report &= vbNewLine
                Report &= MyParent._lang.GetLangVal("frmFarbe", "WrongSizeCuvette") ' "Wrong Size of Cuvette for Measurement"
            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetSaybolt_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        Return Report

    End Function
    ''' <summary>
    ''' Reports the ADMI value with its uncertainty fADMIZahl and the pH taken from txtICUMSA.Text.
    ''' The three-line header is written once per ColorMode through slot 7. Values above 600 are
    ''' reported as out of range with an approximate value, and a cuvette note may follow.
    ''' </summary>
    Private Function GetADMI_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim Report As New Text.StringBuilder(500)

        MyParent.SetProtocolLanguage()

        Try
            If HeaderIsWritten(7)(ColorMode) = False Then
                Report.Append("ADMI Color AWWA 2120 F (2001)" & vbNewLine)
                Report.Append("Calculation according Allen, Prescott, Derby, Garland, Peret, Saltzman (1973)" & vbNewLine)
                Report.Append("Munsell Values according Bridgeman (1963) (4)" & vbNewLine)
                HeaderIsWritten(7)(ColorMode) = True
            End If

            MyParent.SetProtocolLanguage()

            ' For example, ADMIZahl 720 gives the label "ADMI > 600 color units, (~720)" and the
            ' export "ADMI > 600, (~720)". A value of 450 exports the plain number "450".
            If ADMIZahl(Dif) > 600 Then

                Report.Append("ADMI > 600 color units, (~" & ADMIZahl(Dif).ToString(CI) & "), pH: " & txtICUMSA.Text & "), " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange"))
                If ExportRowIsSet = False Then
                    SaveExportDataset("ADMI > 600, (~" & ADMIZahl(Dif).ToString(CI) & ")", "ADMI")
                End If
                lblErgebnis1.Text = "ADMI > 600 color units, (~" & ADMIZahl(Dif).ToString(CI) & ")"
            Else
                Report.Append("ADMI = " & ADMIZahl(Dif).ToString(CI) & " (±" & fADMIZahl(Dif).ToString(CI) & ") color units, pH: " & txtICUMSA.Text)
                If ExportRowIsSet = False Then
                    SaveExportDataset(ADMIZahl(Dif).ToString(CI), "ADMI")
                End If
                lblErgebnis1.Text = "ADMI = " & ADMIZahl(Dif).ToString(CI) & " (±" & fADMIZahl(Dif).ToString(CI) & ") color units"
            End If

            ' Cuvette note rules: "50" gives no note, "10" gives a note only below 250, and any
            ' other text always gives the note.
            If FirstCuvette <> "50" Then
                If FirstCuvette = "10" Then
                    If ADMIZahl(Dif) < 250 Then
                        Report.Append(vbNewLine)
                        Report.Append(MyParent._lang.GetLangVal("frmFarbe", "WrongSizeCuvette") & " " & "(< 250 mg = 50 mm!) ")
                    End If
                Else

                    Report.Append(vbNewLine)
                    Report.Append(MyParent._lang.GetLangVal("frmFarbe", "WrongSizeCuvette"))
                End If
            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetADMI_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        MyParent.SetFormLanguage()

        Return Report.ToString


    End Function

    ''' <summary>
    ''' Reports the ICUMSA 420 score in RBU together with the concentration typed in txtICUMSA.Text.
    ''' The header is written once per ColorMode through slot 9. Negative scores are reported as out
    ''' of range. GetICUMSACuvette supplies the layer-thickness text for each sample.
    ''' </summary>
    Private Function GetICUMSA_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim Report As New Text.StringBuilder(500)
        Dim FehlerText As String
        Dim KuevettenText As String

        FehlerText = String.Empty
        KuevettenText = String.Empty

        Try

            If HeaderIsWritten(9)(ColorMode) = False Then     ' , wenn noch nicht geschehen

                MyParent.SetProtocolLanguage()

                ' Header für die Farbmessung ICUMSA G.S.1/3  GS1/3
                Report.Append("ICUMSA 420 Sugar Score ")
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " GS1/3-7" & vbNewLine)
                HeaderIsWritten(9)(ColorMode) = True
            End If

            MyParent.SetProtocolLanguage()

            If Dif = 0 Then

                If ICUMSA(0) >= 0 Then
                    ' Wert
                    FehlerText = MyParent.GetError(fICUMSA(0))
                    Report.Append("Score : " & ICUMSA(0).ToString(CI) & " " & FehlerText & " RBU ;  " & txtICUMSA.Text & " g/mL" & vbNewLine)

                    ' Die Schichtstärke
                    KuevettenText = GetICUMSACuvette(0)

                    ' In single mode the label and the export both depend on non-empty cuvette
                    ' text. With an empty text the score still appears in the report, but nothing
                    ' is shown or exported.
                    If KuevettenText <> String.Empty Then

                        Report.Append(KuevettenText & vbNewLine)
                        If lstFarbmessung.SelectedIndex = 13 Then
                            lblErgebnis1.Text = "Score= " & ICUMSA(0).ToString(CI) & " RBU"
                        End If

                        If ExportRowIsSet = False Then
                            SaveExportDataset(ICUMSA(0).ToString(CI), "ICUMSA 420")
                        End If

                    End If
                Else

                    Report.Append("Score : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (Score < 0!)" & vbNewLine)
                    ' The "[---]" export sits inside the entry-13 check, so a negative score is
                    ' exported only while that entry is selected.
                    If lstFarbmessung.SelectedIndex = 13 Then
                        lblErgebnis1.Text = "Score= " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (Score < 0!)"
                        If ExportRowIsSet = False Then
                            SaveExportDataset("[---]", "ICUMSA 420")
                        End If
                    End If
                End If
            Else

                ' Difference mode reports both scores, but only Score(1) is exported, with or
                ' without cuvette text.
                If ICUMSA(0) >= 0 Then

                    ' Wert
                    FehlerText = MyParent.GetError(fICUMSA(0))
                    Report.Append("Score(0) : " & ICUMSA(0).ToString(CI) & " " & FehlerText & " RBU ;  " & txtICUMSA.Text & " g/mL" & vbNewLine)

                    ' Die Schichtstärke
                    KuevettenText = GetICUMSACuvette(0)

                    If KuevettenText <> String.Empty Then

                        Report.Append(KuevettenText & vbNewLine)

                    Else

                        ' With no cuvette text, a blank line still follows Score(0), the same as
                        ' in the out-of-range branch.
                        Report.Append(vbNewLine)

                    End If
                Else

                    Report.Append("Score(0) : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (Score < 0!)" & vbNewLine)
                    Report.Append(vbNewLine)

                End If


                If ICUMSA(1) >= 0 Then

                    FehlerText = MyParent.GetError(fICUMSA(1))
                    Report.Append("Score(1): " & ICUMSA(1).ToString(CI) & " " & FehlerText & " RBU ;  " & txtICUMSA.Text & " g/mL" & vbNewLine)

                    ' Die Schichtstärke
                    KuevettenText = GetICUMSACuvette(1)

                    If KuevettenText <> String.Empty Then

                        Report.Append(KuevettenText & vbNewLine)

                    End If

                    If ExportRowIsSet = False Then
                        SaveExportDataset(ICUMSA(1).ToString(CI), "ICUMSA 420")
                    End If
                Else

                    Report.Append("Score(1): " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (Score < 0!)" & vbNewLine)
                    If ExportRowIsSet = False Then
                        SaveExportDataset("[---]", "ICUMSA 420")
                    End If
                End If
            End If

            Report.Append(vbNewLine)

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetICUMSA_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        MyParent.SetFormLanguage()

        Return Report.ToString

    End Function
    ''' <summary>
    ''' Reports the Pt-Co colour number. The header is written once per ColorMode through slot 4. A
    ''' value above -99 is valid. Values below 5 are flagged as approximate. The upper limit depends
    ''' on KuevettenIndex: 1000 below index 3 and 750 from index 3 on.
    ''' </summary>
    Private Function GetPtCo_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim Report As New Text.StringBuilder(500)


        Try
            If HeaderIsWritten(4)(ColorMode) = False Then
                MyParent.SetProtocolLanguage()

                ' Header für die PtCo-Farbzahl
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "PtCoFarbZahl") & " ")
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " ASTM D 5386-05" & vbNewLine)
                HeaderIsWritten(4)(ColorMode) = True
            End If

            MyParent.SetProtocolLanguage()

            If PtCoFarbZahl(Dif) > -99 Then

                If PtCoFarbZahl(Dif) < 5 Then

                    lblErgebnis1.Text = "! Pt-Co < 5, (~" & PtCoFarbZahl(Dif).ToString(CI) & ") mg/l Pt"
                    If ExportRowIsSet = False Then
                        SaveExportDataset("< 5, (~" & PtCoFarbZahl(Dif).ToString(CI) & ")", "mg/l Pt")
                    End If
                Else

                    ' For example, a value of 800 at index 2 shows "Pt-Co = 800 (±...)". At index
                    ' 3 it shows "Pt-Co > 750 mg/l Pt !!!  (~800)". In both cases the export gets
                    ' the plain number.
                    If KuevettenIndex < 3 Then
                        If PtCoFarbZahl(Dif) > 1000 Then
                            lblErgebnis1.Text = "Pt-Co > 1000  mg/l Pt !!!  (~" & PtCoFarbZahl(Dif).ToString(CI) & ")"
                        Else
                            lblErgebnis1.Text = "Pt-Co = " & PtCoFarbZahl(Dif).ToString(CI) & " (±" & dPtCoFarbZahl(Dif).ToString(CI) & ") mg/l Pt"
                        End If
                    Else
                        If PtCoFarbZahl(Dif) > 750 Then

                            lblErgebnis1.Text = "Pt-Co > 750 mg/l Pt !!!  (~" & PtCoFarbZahl(Dif).ToString(CI) & ")"
                        Else

                            lblErgebnis1.Text = "Pt-Co = " & PtCoFarbZahl(Dif).ToString(CI) & " (±" & dPtCoFarbZahl(Dif).ToString(CI) & ")  mg/l Pt"
                        End If
                    End If

                    If ExportRowIsSet = False Then
                        SaveExportDataset(PtCoFarbZahl(Dif).ToString(CI), "mg/l Pt")
                    End If
                End If
            Else

                ' The label and the export show "***" when the value is -99 or lower.
                lblErgebnis1.Text = "Pt-Co = *** "
                If ExportRowIsSet = False Then
                    SaveExportDataset("[***]", "mg/l Pt")
                End If
            End If

            ' The report body is the prepared text strPtCoFarbZahl(Dif), not the label text built
            ' above, so the two can differ.
            Report.Append(vbNewLine & strPtCoFarbZahl(Dif) & vbNewLine)

            If FirstCuvette <> "50" Then
                Report.Append(vbNewLine)
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "PtCoCuvette"))
            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetPtCo_Report, Dif = " & Dif.ToString(CI), ex)

        End Try

        MyParent.SetFormLanguage()

        Return Report.ToString

    End Function
    ''' <summary>
    ''' Reports three absorption coefficients in 1/m, held in Faerbung(Dif)(0..2) for 436, 525 and
    ''' 620 nm, and a Pt value in mg/L, held in index 3 for 410 nm. Here the slot index comes first,
    ''' unlike the colour arrays. Each value above -99 counts as valid. The report, the label and
    ''' the export string mesVal are built side by side.
    ''' </summary>
    Private Function GetColouration_Report(ByVal Dif As Integer) As String

        Dim Report As New Text.StringBuilder(500)
        Dim Fehlertext As String
        Fehlertext = String.Empty
        ' This lookup runs before SetProtocolLanguage, so MethodeText comes in the language active
        ' when the method is called.
        Dim MethodeText As String = MyParent._lang.GetLangVal("frmMultiWL", "Methode")

        Try
            MyParent.SetProtocolLanguage()

            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung") & " ")
            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " EN ISO 7887:2012-04 (5) " & MethodeText & " B" & vbNewLine)

            lblErgebnis1.Text = String.Empty
            ' mesVal collects the same values as the label, e.g. "[5.2  3.1  1.0  12 mg/L Pt]",
            ' with two spaces between entries and "---" for each missing value.
            Dim mesVal As String = "["

            If Faerbung(Dif)(0) > -99 Then
                lblErgebnis1.Text = MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung2") & " : "
                lblErgebnis1.Text &= Faerbung(Dif)(0).ToString(CI) & " 1/m"
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "AbsKoeff") & " 436 nm = " & Faerbung(Dif)(0).ToString(CI))
                Fehlertext = MyParent.GetError(fFaerbung(Dif)(0))
                Report.Append(" " & Fehlertext & " 1/m" & vbNewLine)
                mesVal &= Faerbung(Dif)(0).ToString(CI)
            Else

                lblErgebnis1.Text = MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung2") & " = ---"
                Report.Append("436 nm : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & vbNewLine)

                mesVal &= "---"

            End If

            If Faerbung(Dif)(1) > -99 Then

                lblErgebnis1.Text &= "     " & Faerbung(Dif)(1).ToString(CI) & " 1/m"
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "AbsKoeff") & " 525 nm = " & Faerbung(Dif)(1).ToString(CI))
                Fehlertext = MyParent.GetError(fFaerbung(Dif)(1))
                Report.Append(" " & Fehlertext & " 1/m" & vbNewLine)
                mesVal &= "  " & Faerbung(Dif)(1).ToString(CI)
            Else
                lblErgebnis1.Text &= "     ---"
                Report.Append("525 nm : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & vbNewLine)
                mesVal &= "  ---"

            End If

            If Faerbung(Dif)(2) > -99 Then

                lblErgebnis1.Text &= "     " & Faerbung(Dif)(2).ToString(CI) & " 1/m"
                Report.Append(MyParent._lang.GetLangVal("frmFarbe", "AbsKoeff") & " 620 nm = " & Faerbung(Dif)(2).ToString(CI))
                Fehlertext = MyParent.GetError(fFaerbung(Dif)(2))
                Report.Append(" " & Fehlertext & " 1/m" & vbNewLine)
                mesVal &= "  " & Faerbung(Dif)(2).ToString(CI)
            Else
                lblErgebnis1.Text &= "     ---"
                Report.Append("620 nm : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & vbNewLine)
                mesVal &= "  ---"

            End If

            Report.Append(vbNewLine)
            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung") & " ")
            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " EN ISO 7887:2012-04 (6) " & MethodeText & " C" & vbNewLine)

            If Faerbung(Dif)(3) > -99 Then

                ' A Pt value of zero or less becomes "< 2 mg/L Pt" in the report and the export,
                ' while the label still shows the raw number.
                If Faerbung(Dif)(3) > 0 Then

                    lblErgebnis1.Text &= "     " & Faerbung(Dif)(3).ToString(CI) & " mg/L Pt"
                    Report.Append("410 nm = " & Faerbung(Dif)(3).ToString(CI))
                    Fehlertext = MyParent.GetError(fFaerbung(Dif)(3))
                    Report.Append(" " & Fehlertext & " mg/L Pt" & vbNewLine)
                    mesVal &= "  " & Faerbung(Dif)(3).ToString(CI) & " mg/L Pt"
                Else
                    lblErgebnis1.Text &= "     " & Faerbung(Dif)(3).ToString(CI) & " mg/L Pt"
                    Report.Append(" < 2 mg/L Pt" & vbNewLine)
                    mesVal &= "  < 2 mg/L Pt"
                End If
            Else
                lblErgebnis1.Text &= "     ---"
                Report.Append("410 nm = mg/L Pt : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & vbNewLine)
                mesVal &= "  ---"

            End If

            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "Bandbreite") & " < 4 nm" & vbNewLine)
            mesVal &= "]"


            ' Keeps a copy of the finished label text for slot Dif.
            strFaerbung(Dif) = lblErgebnis1.Text
            Report.Append(MyParent._lang.GetLangVal("frmFarbe", "WTemp") & " = " & wTemperatur(Dif).ToString(CI) & " °C" & vbNewLine)
            Report.Append("pH = " & pHWert(Dif).ToString(CI) & vbNewLine)

            If ExportRowIsSet = False Then
                SaveExportDataset(mesVal, "1/m, mg/L Pt")
            End If

            ' The hint appears when any of the first three coefficients is below 10, which
            ' includes missing -99 values, and FirstCuvette converts through Val to less than 20.
            ' Val returns 0 for non-numeric text, so such text also triggers the hint.
            If Faerbung(Dif)(0) < 10 Or Faerbung(Dif)(1) < 10 Or Faerbung(Dif)(2) < 10 Then
                If Val(FirstCuvette.Trim) < 20 Then
                    Report.Append(vbNewLine)
                    Report.Append(MyParent._lang.GetLangVal("frmFarbe", "7887Cuvette") & vbNewLine)
                End If
            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetColouration_Report, Dif = " & Dif.ToString(CI), ex)
        End Try

        MyParent.SetFormLanguage()
        Return Report.ToString
    End Function

End Class
