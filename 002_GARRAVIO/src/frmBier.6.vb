' Turns series of spectrometer readings into one analyte result per routine, each shown with an
' error value in lblErgebnis. Every Calculate_ routine first records its test number, unit and
' dilution text in the shared fields LastTest, Einheit and Verdünnung. It builds NullString from
' the reference liquid and passes it to each GetExtinktion call. A reading of -999 aborts the
' routine through SetClear with False. Results are scaled by (1 + Verdünnungsfaktor), rounded,
' passed to FillExRow and then to a report call. When chkSave is checked, standards measured on an
' earlier run (FAN(1), Kupfer, Kohle(1)) are reused instead of measured again.
Imports System.Globalization

Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

#Region "Kaltamino-Stickstoff"

    ''' <summary>
    ''' Averages three sample, three blank and optionally three standard and three correction
    ''' readings at 570, then scales the blank-corrected sample against the blank-corrected
    ''' standard.
    ''' </summary>
    Private Function Calculate_FAN() As Boolean

        Try

            ' -99 stays in Ergebnis whenever the routine leaves before the final calculation, so
            ' callers never see the previous test's value after a failed run.
            Ergebnis = -99

            Dim i As Integer
            Dim tmpExt As Double
            Dim tmpProbe As Double
            Dim tmpBlind As Double
            Dim tmpStandard As Double
            Dim tmpKorrektur As Double
            Dim Faktor As Double

            'Prüfung und Aufnahme der Standardwerte
            i = 0
            tmpExt = 0
            tmpProbe = 0
            ' The reference label built here is handed to every GetExtinktion call in this
            ' routine.
            NullString = NullWert & " = " & Wasser
            LastTest = 14
            Einheit = "mg/L N"
            Verdünnung = "0"

            'Prüfung des Standards auf seine Gültigkeit
            FAN(0) = 2

            'Messung der Probe
            i = 0
            ' The counter runs 0, 1, 2, giving exactly three readings. The prompt shows the
            ' 1-based repeat number, and DoEvents lets the form repaint between readings.
            Do
                tmpExt = GetExtinktion("570", "10", vbCrLf & Probe & " (i = " & (i + 1).ToString(CI) & ")", NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                tmpProbe = tmpProbe + tmpExt
                Application.DoEvents()
                i = i + 1
            Loop Until i > 2

            ' The mean of the three readings is rounded to three decimals before it is displayed
            ' and used in the formula, so the result is computed from the shown value.
            tmpProbe = System.Math.Round(tmpProbe / 3, 3)
            lblEx12.Text = MyParent._lang.GetLangVal("General", "Probe") & " " & tmpProbe.ToString("0.000", CI)

            'Messung des Blindwertes
            tmpBlind = 0
            tmpStandard = 0
            tmpKorrektur = 0
            i = 0
            Do
                tmpExt = GetExtinktion("570", "10", vbCrLf & BlindWert & " (i = " & (i + 1).ToString(CI) & ")", NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                tmpBlind = tmpBlind + tmpExt
                Application.DoEvents()
                i = i + 1
            Loop Until i > 2

            tmpBlind = System.Math.Round(tmpBlind / 3, 3)
            lblEx22.Text = MyParent._lang.GetLangVal("frmBier", "BlindWert") & " " & tmpBlind.ToString("0.000", CI)

            'Messung des Standards
            If Not chkSave.Checked Then
                ' Only reached when chkSave is unchecked; otherwise FAN(1) keeps the standard from
                ' an earlier run and tmpStandard stays 0, which is what FillExRow then receives.
                tmpStandard = 0
                i = 0
                Do
                    tmpExt = GetExtinktion("570", "10", vbCrLf & Standard & " 2 mg/L N (i = " & (i + 1).ToString(CI) & ")", NullString, 0)
                    If tmpExt = -999 Then
                        lblErgebnis.Text = "ERROR!"
                        SetClear()
                        Return False
                    End If
                    tmpStandard = tmpStandard + tmpExt
                    Application.DoEvents()
                    i = i + 1
                Loop Until i > 2

                tmpStandard = System.Math.Round(tmpStandard / 3, 3)
                FAN(1) = tmpStandard
                lblEx32.Text = Standard & " " & tmpStandard.ToString("0.000", CI)
            End If

            '###Korrekturwert 1
            'Messung des Korrekturwertes
            tmpKorrektur = 0
            ' Without chkKorrekturwert the correction stays 0 and drops out of both the result and
            ' the error formula.
            If chkKorrekturwert.Checked Then
                i = 0
                Do
                    tmpExt = GetExtinktion("570", "10", vbCrLf & Korrektur & " (i = " & (i + 1).ToString(CI) & ")", NullString, 0)
                    If tmpExt = -999 Then
                        lblErgebnis.Text = "ERROR!"
                        SetClear()
                        SetClear()
                        Return False
                    End If
                    tmpKorrektur = tmpKorrektur + tmpExt
                    Application.DoEvents()
                    i = i + 1
                Loop Until i > 2

                tmpKorrektur = System.Math.Round(tmpKorrektur / 3, 3)
                lblEx42.Text = MyParent._lang.GetLangVal("frmBier", "KorrekturWert") & " " & tmpKorrektur.ToString("0.000", CI)
            End If

            'Berechnung des Wertes
            Faktor = Val(txtFaktor.Text)
            ' The literal 2 matches the 2 mg/L N standard named in the prompt; FAN(0) is not read
            ' here. Example: Faktor 1, sample 0.500, blank 0.100, no correction, FAN(1) 0.900
            ' gives 2 × 0.400 / 0.800 = 1.0. If FAN(1) equals the blank, Double division gives
            ' Infinity or NaN rather than an exception.
            Ergebnis = Faktor * 2 * ((tmpProbe - tmpBlind - tmpKorrektur) / (FAN(1) - tmpBlind))

            'Berechnung des Fehlers (in %)
            dErgebnis = ((0.009 / (FAN(1) - tmpBlind)) + (0.003 * (tmpProbe - tmpBlind - tmpKorrektur) / (FAN(1) ^ 2 - tmpBlind)) + (0.003 * (tmpProbe - tmpBlind - tmpKorrektur) / (FAN(1) - tmpBlind ^ 2))) * (1 + Verdünnungsfaktor)
            '###Ende Korrekturwert 1

            Ergebnis = System.Math.Round(Ergebnis * (1 + Verdünnungsfaktor), 0)
            ' The error already includes the dilution term from its own formula, whereas Ergebnis
            ' only receives (1 + Verdünnungsfaktor) in the rounding line above, where it is
            ' rounded to whole units.
            dErgebnis = System.Math.Round(dErgebnis, 1)

            'Ergebnis ausgeben
            lblErgebnis.Text = Ergebnis.ToString(CI) & " " & "(" & dErgebnis.ToString(CI) & ") mg/L"
            ' The standard column receives 0 when the stored standard was reused.
            FillExRow(tmpProbe, tmpBlind, tmpStandard, tmpKorrektur, Ergebnis, 0)
            GetSpecialReport("40", False, "mg/L", 4)

            ' Enabling this button after a successful run lets the standard just used be stored.
            cmdSaveNewStandard.Enabled = True
            ' A set Abbrechen flag turns an otherwise complete run into a False return, after the
            ' labels and report have already been produced.
            If MyParent._Software.Abbrechen Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any exception plays the system hand sound, logs the routine name through WriteError
            ' and leaves Ergebnis at -99 or whatever partial value it held.
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_FAN", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function
#End Region

#Region "Karotine"

    ''' <summary>
    ''' Takes one reading at 450 and one at 550 and multiplies their difference by 40 and by the
    ''' number in txtFaktor.
    ''' </summary>
    Private Function Calculate_Karotine3() As Boolean

        Try

            Ergebnis = -99

            NullString = NullWert & " = " & BlindWert
            ' This first reading is requested before LastTest, Einheit and Verdünnung are set, and
            ' its -999 check follows those assignments.
            Dim tmpExt1 As Double = GetExtinktion("450", "10", "450 nm", NullString, 0)
            Dim tmpExt2 As Double = 0

            LastTest = 15
            Einheit = "mg/L"
            Verdünnung = GetVerdünnung(txtFaktor.Text)

            If (tmpExt1 = -999) Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx12.Text = tmpExt1.ToString("0.000", CI)

            ' The second reading passes 1 as the last argument, where the first passes 0.
            tmpExt2 = GetExtinktion("550", "10", "550 nm", NullString, 1)

            If (tmpExt2 = -999) Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx22.Text = tmpExt2.ToString("0.000", CI)

            ' Val reads a leading number with a dot as decimal separator and yields 0 for
            ' non-numeric text, which makes both the result and the error 0. Example: 0.350 −
            ' 0.050 = 0.300, × 40 × 1 = 12.
            Ergebnis = (tmpExt1 - tmpExt2) * 40 * Val(txtFaktor.Text)
            dErgebnis = 0.06 * Val(txtFaktor.Text)

            Ergebnis = System.Math.Round(Ergebnis * (1 + Verdünnungsfaktor), 0)
            dErgebnis = System.Math.Round(dErgebnis * (1 + Verdünnungsfaktor), 1)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ")" & " mg/L"
            FillExRow(tmpExt1, tmpExt2, 0, 0, Ergebnis, 0)
            GetReport("10", True, True)

            If MyParent._Software.Abbrechen Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Karotine3", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function
#End Region

#Region "IsoAlphaSäuren"

    ''' <summary>
    ''' Combines a 255 reading and a 360 reading with fixed weights 45.5 and 26.5; txtFaktor only
    ''' feeds the Verdünnung text here, not the formula.
    ''' </summary>
    Private Function Calculate_IsoAlphaSaeuren() As Boolean

        Try

            Ergebnis = -99

            NullString = NullWert & " = " & BlindWert
            Dim tmpExt1 As Double = GetExtinktion("255", "10", "255 nm", NullString, 0)
            Dim tmpExt2 As Double = 0

            LastTest = 16
            Einheit = "mg/L"
            Verdünnung = GetVerdünnung(txtFaktor.Text)

            If (tmpExt1 = -999) Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx12.Text = tmpExt1.ToString("0.000", CI)

            tmpExt2 = GetExtinktion("360", "10", "360 nm", NullString, 1)

            If tmpExt2 = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx22.Text = tmpExt2.ToString("0.000", CI)

            ' Example with no dilution: 0.800 × 45.5 − 0.200 × 26.5 = 36.4 − 5.3 = 31.1, rounded
            ' to 31. The error is a flat 0.3 scaled by dilution and is not rounded.
            Ergebnis = (tmpExt1 * 45.5 - tmpExt2 * 26.5) * (1 + Verdünnungsfaktor)
            dErgebnis = 0.3 * (1 + Verdünnungsfaktor)

            Ergebnis = System.Math.Round(Ergebnis, 0)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ")" & " mg/L"
            FillExRow(tmpExt1, tmpExt2, 0, 0, Ergebnis, 0)
            ' These assignments replace the Verdünnung text set from txtFaktor earlier, so
            ' GetReport sees "0".
            Einheit = "mg/L"
            Verdünnung = "0"
            GetReport("10", True, False)

            If MyParent._Software.Abbrechen Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_IsoAlphaSaeuren", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function
#End Region

#Region "Kupfer2"

    ''' <summary>
    ''' Builds or reuses a six-point calibration table at 435, fits it with clsRegression, then
    ''' reads blank, correction and sample and converts their net value through the reciprocal of
    ''' the fitted F1.
    ''' </summary>
    Private Function Calculate_Kupfer2() As Boolean

        Try

            Dim Gradient As Double
            Dim tmpExt As Double
            Dim tmpExtK As Double
            Dim tmpExtP As Double

            Ergebnis = -99

            tmpExt = 0
            NullString = NullWert & " = " & Trichlor
            LastTest = 17
            Einheit = "mg/L Cu"
            Verdünnung = "0"

            If Not chkSave.Checked Then
                'Extinktion der Standards ermitteln
                tmpExt = GetExtinktion("435", "10", vbCrLf & "0.0 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                ' Each standard's reading goes into column 1 of its row; rows 0 to 5 follow the
                ' 0.0 to 2.0 mg/L order of the prompts.
                Kupfer(0)(1) = tmpExt

                tmpExt = GetExtinktion("435", "10", vbCrLf & "0.4 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                Kupfer(1)(1) = tmpExt

                tmpExt = GetExtinktion("435", "10", vbCrLf & "0.8 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                Kupfer(2)(1) = tmpExt

                tmpExt = GetExtinktion("435", "10", vbCrLf & "1.2 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                Kupfer(3)(1) = tmpExt

                tmpExt = GetExtinktion("435", "10", vbCrLf & "1.6 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                Kupfer(4)(1) = tmpExt

                tmpExt = GetExtinktion("435", "10", vbCrLf & "2.0 mg/L Cu " & Standard, NullString, 0)
                If tmpExt = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
                Kupfer(5)(1) = tmpExt
            End If

            Gradient = 0
            ' Using disposes the regression object after the With block. All settings, including
            ' Values, are assigned before F1 and both deviations are read from it.
            Using MyRegression As New clsRegression
                With MyRegression
                    .SetMyParent = Me.MyParent
                    .Force_Zero = False
                    .Fixed_Grad = 1
                    .Values = Kupfer
                    .Regression = 1

                    Gradient = .F1
                    CalErr0 = .Standard_Abweichung_X0
                    CalErr1 = .Standard_Abweichung_X1
                End With
            End Using
            ' The flag is set even when chkSave reused the stored table.
            IsNewStandard = True

            'Extinktion des Blindwertes ermitteln
            tmpExt = GetExtinktion("435", "10", vbCrLf & BlindWert, NullString, 0)
            If tmpExt = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx12.Text = BlindWert & " " & tmpExt.ToString("0.000", CI)

            'Extinktion des Korrekturwertes ermitteln
            tmpExtK = 0
            tmpExtP = 0
            tmpExtK = GetExtinktion("435", "10", vbCrLf & Korrektur, NullString, 0)
            If tmpExtK = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx22.Text = Korrektur & " " & tmpExtK.ToString("0.000", CI)


            'Extinktion der Probe ermitteln
            tmpExtP = GetExtinktion("435", "10", String.Empty, NullString, 0)
            ' The sample prompt is an empty string, unlike the labelled blank and correction
            ' prompts above.
            If tmpExtP = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx32.Text = "Sample " & tmpExtP.ToString("0.000", CI)

            'Ergebnisberechnung und Ausgabe:
            Dim Steigung As Double
            ' F1 from the regression is inverted, and the reciprocal converts a net absorbance
            ' into mg/L Cu. Example: F1 = 0.25 gives Gradient = 4, so a net absorbance of 0.250 reads
            ' 1.00 mg/L.
            Gradient = 1.0 / Gradient
            Steigung = Gradient
            ' CalErr1 from the regression is replaced here by CalErr0 divided by the squared
            ' converted gradient.
            CalErr1 = CalErr0 / Steigung ^ 2

            ' Both blank and correction are subtracted from the sample. Example: sample 0.600,
            ' correction 0.050, blank 0.050, Gradient 2.5 gives 0.500 × 2.5 = 1.25 mg/L Cu,
            ' rounded to two decimals.
            Ergebnis = (tmpExtP - tmpExtK - tmpExt) * Gradient * (1 + Verdünnungsfaktor)
            ' The error adds a fixed 0.009 reading uncertainty scaled by Gradient to the net value
            ' times the regression deviation CalErr0.
            dErgebnis = ((0.009 * Gradient) + (tmpExtP - tmpExtK - tmpExt) * CalErr0) * (1 + Verdünnungsfaktor)

            Ergebnis = System.Math.Round(Ergebnis, 2)
            dErgebnis = System.Math.Round(dErgebnis, 3)

            lblErgebnis.Text = Ergebnis.ToString(CI) & " " & "(" & dErgebnis.ToString(CI) & ")" & " mg/L"
            ' The converted gradient is passed as the last FillExRow argument so the stored row
            ' carries the calibration slope used.
            FillExRow(tmpExt, 0, 0, 0, Ergebnis, Gradient)
            GetSpecialReport("10", False, "mg/L", 3)

            cmdSaveNewStandard.Enabled = True
            If MyParent._Software.Abbrechen Then
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Kupfer2", ex)
            lblErgebnis.Text = "ERROR!"
            Return (False)
        End Try

    End Function
#End Region

#Region "Iod"

    ''' <summary>
    ''' Reads two values and a centrifuge value at 578 and derives an index from their weighted
    ''' difference, with the cuvette choice in chk50mm setting both the path text and a scale
    ''' factor.
    ''' </summary>
    Private Function Calculate_Iodprobe() As Boolean

        Dim Faktor As Double = 1
        Dim Text As String = String.Empty
        Try

            Dim tmpRNull As Double = 0
            Dim tmpR2 As Double = 0
            Dim tmpR3 As Double = 0

            Ergebnis = -99

            ' With chk50mm checked, readings use "50" and the result is scaled by 0.8; otherwise
            ' they use "40" and Faktor stays 1.
            If chk50mm.Checked Then
                Faktor = 0.8
            End If
            LastTest = 18
            Einheit = String.Empty
            Verdünnung = "0"

            NullString = NullWert & " = " & Puffer

            ' Only the first call, while IodCounter is 0, measures IodWert1. Later calls leave
            ' tmpR2 at 0 and Text empty, so that reading then drops out of the result.
            If IodCounter = 0 Then
                Text = MyParent._lang.GetLangVal("frmBier", "IodWert1")
                If chk50mm.Checked Then
                    tmpR2 = GetExtinktion("578", "50", (vbCrLf & Text), NullString, 0)
                Else
                    tmpR2 = GetExtinktion("578", "40", (vbCrLf & Text), NullString, 0)
                End If
                If tmpR2 = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If
            End If
            ' The counter is incremented on every call that reaches this point, including the
            ' first, so no later call repeats the first reading.
            IodCounter = IodCounter + 1

            lblEx12.Text = Text & "  " & tmpR2.ToString("0.000", CI)

            Text = MyParent._lang.GetLangVal("frmBier", "Zentrifuge")
            If chk50mm.Checked Then
                tmpRNull = GetExtinktion("578", "50", (vbCrLf & Text), NullString, 0)
            Else
                tmpRNull = GetExtinktion("578", "40", (vbCrLf & Text), NullString, 0)
            End If
            If tmpRNull = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx22.Text = Text & " " & tmpRNull.ToString("0.000", CI)

            Text = MyParent._lang.GetLangVal("frmBier", "IodWert2")
            If chk50mm.Checked Then
                tmpR3 = GetExtinktion("578", "50", (vbCrLf & Text), NullString, 0)
            Else
                tmpR3 = GetExtinktion("578", "40", (vbCrLf & Text), NullString, 0)
            End If
            If tmpR3 = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx32.Text = Text & " " & tmpR3.ToString("0.000", CI)

            ' Example with Faktor 1 and no dilution: 0.900 − 0.300 − 0.100 × 0.952 = 0.5048, × 5 =
            ' 2.524, rounded to 2.52. With chk50mm the same readings give 2.02.
            Ergebnis = ((tmpR3 - tmpR2 - (tmpRNull * 0.952)) * 5 * Faktor) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.01 * (tmpR3 + tmpR2 + (tmpRNull * 0.952))) * Faktor * (1 + Verdünnungsfaktor)

            Ergebnis = System.Math.Round(Ergebnis, 2)
            dErgebnis = System.Math.Round(dErgebnis, 3)

            lblErgebnis.Text = Ergebnis.ToString(CI) & " " & "(" & dErgebnis.ToString(CI) & ")"

            FillExRow(tmpR2, tmpRNull, tmpR3, 0, Ergebnis, 0)

            ' The report's path text follows the same checkbox as the readings.
            If chk50mm.Checked Then
                GetSpecialReport("50", False, String.Empty, 5)
            Else
                GetSpecialReport("40", False, String.Empty, 5)
            End If

            If MyParent._Software.Abbrechen Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Iodprobe", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        Finally
            Faktor = Nothing
            Text = Nothing
        End Try

    End Function
#End Region

#Region "Kohlenhydrate"

    ''' <summary>
    ''' Relates a sample reading at 625 to the mean of three standard readings stored in Kohle(1),
    ''' with the error taken from the standards when they were measured in this run.
    ''' </summary>
    Private Function Calculate_Kohlenhydrate() As Boolean

        Try

            Ergebnis = -99

            Dim tmpExt1 As Double = 0
            Dim tmpExt2 As Double = 0
            Dim tmpExt3 As Double = 0

            dErgebnis = 0

            LastTest = 19
            Einheit = "g/100 ml"
            Verdünnung = "0"

            ' Kohle(0) is fixed at 40 on every run; the formula below only uses Kohle(1).
            Kohle(0) = 40
            NullString = NullWert & " = " & Wasser

            ' When chkSave is checked, Kohle(1) keeps the mean from an earlier run and dErgebnis
            ' stays 0, which later switches the error to the sample's own GetError.
            If Not chkSave.Checked Then
                tmpExt1 = GetExtinktion("625", "10", vbCrLf & "Glucose " & Standard & " 1", NullString, 0)
                If tmpExt1 = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If

                tmpExt2 = GetExtinktion("625", "10", vbCrLf & "Glucose " & Standard & " 2", NullString, 0)
                If tmpExt2 = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If

                tmpExt3 = GetExtinktion("625", "10", vbCrLf & "Glucose " & Standard & " 3", NullString, 0)
                If tmpExt3 = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Return False
                End If

                ' The mean is rounded to three decimals before use, so the division below uses the
                ' displayed value.
                Kohle(1) = System.Math.Round((tmpExt1 + tmpExt3 + tmpExt2) / 3, 3)
                lblEx12.Text = Kohle(1).ToString("0.000", CI)

                ' Averages the per-reading errors of the three standards.
                dErgebnis = (GetError(tmpExt1) / 3) + (GetError(tmpExt2) / 3) + (GetError(tmpExt3) / 3)
            End If

            ' This reuses tmpExt1 for the sample, so the first standard reading is no longer
            ' available after this line.
            tmpExt1 = GetExtinktion("625", "10", String.Empty, NullString, 0)

            If tmpExt1 = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            End If
            lblEx22.Text = "E(625, " & Probe & ") : " & tmpExt1.ToString("0.000", CI)

            ' Example: sample 0.800 against Kohle(1) 0.400 gives 2.00. A Kohle(1) of 0 gives
            ' Infinity or NaN in Double.
            Ergebnis = (tmpExt1 / Kohle(1)) * (1 + Verdünnungsfaktor)
            Ergebnis = System.Math.Round(Ergebnis, 2)

            Dim tmpFehler As Double = 0
            ' A zero value means no standard error was computed in this run, or the standard
            ' errors averaged to exactly 0.
            If dErgebnis = 0 Then
                tmpFehler = GetError(tmpExt1)
            Else
                tmpFehler = dErgebnis
            End If
            ' Example with reused standards: GetError(0.800) = 0.008, so 0.008 / 0.4 + 0.008 × 0.8
            ' / 0.16 = 0.02 + 0.04 = 0.06.
            dErgebnis = (tmpFehler / Kohle(1)) + (tmpFehler * tmpExt1 / Kohle(1) ^ 2)
            dErgebnis = System.Math.Round(dErgebnis * (1 + Verdünnungsfaktor), 3)
            lblErgebnis.Text = Ergebnis.ToString(CI) & " " & "(" & dErgebnis.ToString(CI) & ")" & " g/100 ml"

            FillExRow(Kohle(1), tmpExt1, 0, 0, Ergebnis, 0)

            GetSpecialReport("10", False, "g/100 ml", 6)

            cmdSaveNewStandard.Enabled = True
            If MyParent._Software.Abbrechen Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Kohlenhydrate", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function
#End Region

#Region "Turbidity Bier"
    ''' <summary>
    ''' Converts the value from GetTurbidity to EBC units, reports values above 180 as out of range,
    ''' and always returns True once the report is produced.
    ''' </summary>
    Private Function Calculate_Turbidity() As Boolean

        Try

            LastTest = 20
            Einheit = "EBC units"
            Verdünnung = "0"
            ' Ergebnis is not touched here; EBCvalues carries the result to FillExRow.
            EBCvalues = GetTurbidity()

            If EBCvalues = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Return False
            Else
                ' CInt rounds to the nearest integer, with halves going to the even neighbour.
                ' Example: raw 400, no dilution gives 101.44 → 101, and the error is 0.15 × 101 =
                ' 15.15 → 15.
                EBCvalues = CInt(EBCvalues * 0.2536 * (1 + Verdünnungsfaktor))
                dErgebnis = System.Math.Round(3 * EBCvalues * 0.05, 0)
                ' Above 180 the stored value becomes -999 and the error 0, while the label shows
                ' the limit text instead of a number.
                If EBCvalues > 180 Then
                    EBCvalues = -999
                    dErgebnis = 0
                    FillExRow(0, 0, 0, 0, EBCvalues, 0)
                    lblErgebnis.Text = " > 180 EBC units"
                Else
                    FillExRow(0, 0, 0, 0, EBCvalues, 0)
                    lblErgebnis.Text = EBCvalues.ToString(CI) & " " & "(" & dErgebnis.ToString(CI) & ")" & " EBC units"
                End If
            End If

            GetSpecialReport("14", False, "EBC units", 7)
            ' Unlike the other routines, Abbrechen is not checked, so a completed run returns
            ' True.
            Return True

        Catch ex As Exception
            Media.SystemSounds.Hand.Play()
            WriteError("Function Calculate_Turbidity", ex)
            lblErgebnis.Text = "ERROR!"
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Readings below 0.501 take the fixed frmUVIS.G_Error; from 0.501 upward the error is 1% of
    ''' the reading. For example, 0.800 gives 0.008 and 0.501 gives 0.00501.
    ''' </summary>
    Private Shared Function GetError(ByVal ext As Double) As Double
        If ext < 0.501 Then
            Return frmUVIS.G_Error
        Else
            Return 0.01 * ext
        End If
    End Function
#End Region

End Class
