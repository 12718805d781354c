' Runs one photometric beer analysis per function. Each function reads an extinction through
' GetExtinktion against a blank reference named in NullString, and treats -999 as a failed
' reading. It scales the reading by a fixed factor and by (1 + Verdünnungsfaktor), rounds, shows
' the value with its deviation in brackets, and passes it to FillExRow and a report call. All
' functions write the form-level Ergebnis, dErgebnis, Einheit, Verdünnung and LastTest, which
' later helpers read. Calculate_Cyclamat and Calculate_Eisen first build a calibration from four
' standards with clsRegression, measuring those standards only while chkSave is unchecked.
Imports System.Data.OracleClient
Partial Friend Class frmBier
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns True when colour was measured and reported, False on a failed reading, an exception
	''' or a cancel. EBC is Round(Ext * 25 * Faktor, 1), and ASBC is that value times 0.508. For
	''' example, with Ext 0.400, Faktor 1 and no dilution, EBC is 10 and ASBC is Round(5.08, 1) =
	''' 5.1.
	''' </summary>
	Private Function Calculate_Farbe() As Boolean
		
        Dim CalVal As Double
        Dim Faktor As Double
        Dim Ext As Double

		' Val reads only a leading number and treats '.' as the decimal mark, so a comma is replaced first.
		Faktor = Val(txtFaktor.Text.Trim.Replace(",", "."))
		
		Try
			
			' Results are preset to -99 and deviations to 0, so an early exit leaves these markers
			' rather than the previous test's values.
			Ergebnis = - 99
            ErgebnisASBC = - 99
			dErgebnis = 0
            dErgebnisASBC = 0
			
            ' NullString tells GetExtinktion which blank to use. Here the blank is Wasser.
            NullString = NullWert & " = " & Wasser

			' LastTest records which analysis produced the current fields. This file uses 0 and 2
			' to 13, with one number per function and two for Calculate_Bitter.
			LastTest = 2
			Einheit = "EBC"
			Verdünnung = "0"
			
			' Faktor was already read above with the same replacement; this one serves later reads
			' of txtFaktor.
			txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
			
			Ext = GetExtinktion("430", "10", String.Empty, NullString, 0)
			' -999 is the failure value from GetExtinktion. SetClear runs before returning False,
			' and no result fields beyond the presets are written.
			If Ext = -999 Then
				lblErgebnis.Text = "ERROR!"
				SetClear()
				Calculate_Farbe = False
				Exit Function
			End If
			
			lblEx12.Text = Ext.ToString("0.000", CI)
			
            ' Rounding happens before the dilution term is applied, so a nonzero Verdünnungsfaktor
            ' can add decimals to EBC. ASBC is derived from this EBC value.
            Ergebnis = (System.Math.Round(Ext * 25 * Faktor, 1)) * (1 + Verdünnungsfaktor)
            ErgebnisASBC = System.Math.Round(Ergebnis * 0.508, 1)

            ' Below 0.501 the deviation is a fixed 0.075 * Faktor. From 0.501 up it grows with the
            ' reading. For example, Ext 0.800 with Faktor 1 gives Round(0.2, 1) = 0.2.
            If Ext < 0.501 Then
                dErgebnis = (System.Math.Round(0.075 * Faktor, 1)) * (1 + Verdünnungsfaktor)
            Else
                dErgebnis = (System.Math.Round(0.25 * Ext * Faktor, 1)) * (1 + Verdünnungsfaktor)
            End If
            dErgebnisASBC = System.Math.Round(dErgebnis * 0.508, 1)
			
            ' Both scales are always computed. The radio button only picks which one goes to the
            ' row and the label.
            If rdbASBC.Checked = True Then
                FillExRow(Ext, 0, 0, 0, ErgebnisASBC, 0)
            Else
                FillExRow(Ext, 0, 0, 0, Ergebnis, 0)
            End If

            If rdbASBC.Checked = True Then
                lblErgebnis.Text = "ASBC : " & ErgebnisASBC.ToString(CI) & " (" & dErgebnisASBC.ToString(CI) & ")"
            Else
                lblErgebnis.Text = "EBC : " & Ergebnis.ToString(CI) & " (" & dErgebnis.ToString(CI) & ")"
            End If
			
			GetReport("10", False, True)
			
			' Abbrechen is checked after the report call. If it is set, the function returns False
			' even though the result is already on screen.
			If MyParent._Software.Abbrechen Then
				Calculate_Farbe = False
				Exit Function
			End If
			
			Calculate_Farbe = True
			
		Catch ex As Exception
			System.Media.SystemSounds.Hand.Play()
			WriteError("Sub Calculate_Farbe", ex)
			lblErgebnis.Text = "ERROR!"
			Calculate_Farbe = False
		Finally
			Faktor = 0
		End Try

    End Function

    ''' <summary>
    ''' The multiplier depends on rbtBier: 50 with LastTest 4, otherwise 100 with LastTest 3. The
    ''' deviation is a fixed 0.2 or 0.3 and is not rounded. For example, Ext 0.500 for beer gives 25
    ''' BE.
    ''' </summary>
    Private Function Calculate_Bitter() As Boolean

        Dim Ext As Double

        Try
            Ergebnis = -99

            NullString = NullWert & " = " & Octan
            Ext = GetExtinktion("275", "10", String.Empty, NullString, 0)
            Einheit = "BE"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Bitter = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            dErgebnis = 0
            If rbtBier.Checked = True Then
                Ergebnis = (Ext * 50) * (1 + Verdünnungsfaktor)
                dErgebnis = (0.2) * (1 + Verdünnungsfaktor)
                LastTest = 4
            Else
                Ergebnis = (Ext * 100) * (1 + Verdünnungsfaktor)
                dErgebnis = (0.3) * (1 + Verdünnungsfaktor)
                LastTest = 3
            End If

            ' Only the result is rounded, and FillExRow below gets the rounded value.
            Ergebnis = System.Math.Round(Ergebnis, 1)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") BE"
            Einheit = "BE"
            Verdünnung = "0"

            If rbtBier.Checked = True Then
                ' The last FillExRow argument carries the multiplier used (50 or 100).
                FillExRow(Ext, 0, 0, 0, Ergebnis, 50)
            Else
                FillExRow(Ext, 0, 0, 0, Ergebnis, 100)
            End If

            GetReport("10", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_Bitter = False
                Exit Function
            End If

            Calculate_Bitter = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Bitter", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Bitter = False
        End Try

    End Function

    ''' <summary>
    ''' Computes Ext * 4 * Val(txtFaktor.Text) mg/L with deviation 0.012 * factor. For example, Ext
    ''' 0.250 with factor 2 gives 2.0, and the deviation Round(0.024, 2) gives 0.02. An empty factor
    ''' box makes Val return 0, so both values become 0.
    ''' </summary>
    Private Function Calculate_Karotine1() As Boolean

        Dim Ext As Double


        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & Petrolether
            Ext = GetExtinktion("450", "10", String.Empty, NullString, 0)
            LastTest = 5

            Einheit = "mg/L"
            ' Unlike the fixed "0" in the other tests, Verdünnung here is derived from the factor
            ' box.
            Verdünnung = GetVerdünnung(txtFaktor.Text)

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Karotine1 = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 4 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.012 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            Ergebnis = System.Math.Round(Ergebnis, 1)
            dErgebnis = System.Math.Round(dErgebnis, 2)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, True)
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            If MyParent._Software.Abbrechen Then
                Calculate_Karotine1 = False
                Exit Function
            End If

            Calculate_Karotine1 = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Karotine1", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Karotine1 = False
        End Try

    End Function

    ''' <summary>
    ''' Same arithmetic, unit and report call as Calculate_Karotine1. It differs in the blank (Hexan
    ''' instead of Petrolether), LastTest 6, and in calling FillExRow before the report rather than
    ''' after.
    ''' </summary>
    Private Function Calculate_Karotine2() As Boolean

        Dim Ext As Double


        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & Hexan
            Ext = GetExtinktion("450", "10", String.Empty, NullString, 0)
            LastTest = 6

            Einheit = "mg/L"
            Verdünnung = GetVerdünnung(txtFaktor.Text)

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Karotine2 = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 4 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.012 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            Ergebnis = System.Math.Round(Ergebnis, 1)
            dErgebnis = System.Math.Round(dErgebnis, 2)
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, True)

            If MyParent._Software.Abbrechen Then
                Calculate_Karotine2 = False
                Exit Function
            End If

            Calculate_Karotine2 = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Karotine2", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Karotine2 = False
        End Try

    End Function

    ''' <summary>
    ''' Scales by 820 with a fixed deviation of 3, and rounds the result to whole mg/L. For example,
    ''' Ext 0.250 gives 205.
    ''' </summary>
    Private Function Calculate_Polyphenole() As Boolean

        Dim Ext As Double


        Try

            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            Ext = GetExtinktion("600", "10", String.Empty, NullString, 0)
            ' Only this function in the file clears NullIsMeasured, right after its reading.
            NullIsMeasured = False
            LastTest = 7

            Einheit = "mg/L"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Polyphenole = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 820) * (1 + Verdünnungsfaktor)
            dErgebnis = (3) * (1 + Verdünnungsfaktor)
            ' The row receives the value before rounding to whole units.
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            Ergebnis = System.Math.Round(Ergebnis, 0)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_Polyphenole = False
                Exit Function
            End If

            Calculate_Polyphenole = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Polyphenole", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Polyphenole = False
        End Try

    End Function

    ''' <summary>
    ''' Scales by 8.8 with a fixed deviation of 0.026. For example, Ext 0.100 gives 0.88 mg/L.
    ''' Einheit carries "Cu", but the label shows only mg/L.
    ''' </summary>
    Private Function Calculate_Kupfer1() As Boolean

        Dim Ext As Double


        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            Ext = GetExtinktion("445", "10", String.Empty, NullString, 0)
            LastTest = 8

            Einheit = "mg/L Cu"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Kupfer1 = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            ' FillExRow receives the unrounded value, before the rounding to two decimals below.
            Ergebnis = (Ext * 8.8) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.026) * (1 + Verdünnungsfaktor)
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            Ergebnis = System.Math.Round(Ergebnis, 2)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_Kupfer1 = False
                Exit Function
            End If

            Calculate_Kupfer1 = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Kupfer1", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Kupfer1 = False
        End Try

    End Function

    ''' <summary>
    ''' Scales by 3 with a fixed deviation of 0.009, and rounds the result to two decimals. For
    ''' example, Ext 0.150 gives 0.45 mg/L Ni. The row gets the unrounded value.
    ''' </summary>
    Private Function Calculate_Nickel() As Boolean

        Dim Ext As Double

        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            Ext = GetExtinktion("530", "10", String.Empty, NullString, 0)
            LastTest = 9

            Einheit = "mg/L Ni"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Nickel = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 3) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.009) * (1 + Verdünnungsfaktor)
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            Ergebnis = System.Math.Round(Ergebnis, 2)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_Nickel = False
                Exit Function
            End If

            Calculate_Nickel = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Nickel", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Nickel = False
        End Try

    End Function

    ''' <summary>
    ''' Needs two readings. The first is a blank, taken with a language-table prompt. The code then
    ''' waits for the cuvette state, and the second is the sample. The result is their difference
    ''' times 10 times the factor. Both readings go to FillExRow, and the report is called with True
    ''' as its second argument, unlike every other GetReport call here.
    ''' </summary>
    Private Function Calculate_Thiobarbitur() As Boolean

        Dim Ext As Double
        Dim Ext2 As Double

        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & Wasser
            Ext = GetExtinktion("448", "10", MyParent._lang.GetLangVal("frmEnzyme", "Einsetzen2"), NullString, 0)
            Ext2 = 0
            LastTest = 10

            Einheit = "TBZ"
            Verdünnung = GetVerdünnung(txtFaktor.Text)

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Thiobarbitur = False
                Exit Function
            End If

            ' The "Bla." prefix marks the first reading, and "Smp." marks the second on lblEx22.
            lblEx12.Text = "Bla. " & Ext.ToString("0.000", CI)

            ' This poll keeps calling DoEvents so the form stays responsive while waiting for
            ' GetCuvette to return "0".
            Dim Exit_Loop As Boolean = False
            Dim Start As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            Do
                System.Windows.Forms.Application.DoEvents()
                If MyParent._Com1.GetCuvette = "0" Then
                    Exit_Loop = True
                End If
                ' The wait ends after 240 s (240 * 1000 ms) even without the "0" state. The sample
                ' reading then proceeds anyway.
                If Start.ElapsedMilliseconds > (240 * 1000) Then
                    Exit_Loop = True
                End If
            Loop Until Exit_Loop = True

            ' Here the reference argument is Wasser itself rather than NullString.
            Ext2 = GetExtinktion("448", "10", String.Empty, Wasser, 0)
            If Ext2 = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Thiobarbitur = False
                Exit Function
            End If
            lblEx22.Text = "Smp. " & Ext2.ToString("0.000", CI)

            ' Sample minus blank. For example, 0.600 - 0.450 with factor 1 gives 1.5, which
            ' Math.Round rounds to even, giving 2 TBZ. A blank reading above the sample gives a
            ' negative result.
            Ergebnis = ((Ext2 - Ext) * 10 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            ' The deviation depends only on the factor: 0.06 per unit, rounded to one decimal.
            dErgebnis = (0.06 * Val(txtFaktor.Text)) * (1 + Verdünnungsfaktor)
            Ergebnis = System.Math.Round(Ergebnis, 0)
            dErgebnis = System.Math.Round(dErgebnis, 1)
            FillExRow(Ext, Ext2, 0, 0, Ergebnis, 0)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") TBZ"

            GetReport("10", True, True)

            If MyParent._Software.Abbrechen Then
                Calculate_Thiobarbitur = False
                Exit Function
            End If

            Calculate_Thiobarbitur = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Thiobarbitur", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Thiobarbitur = False
        End Try

    End Function

    ''' <summary>
    ''' Scales by 1.2 with a fixed deviation of 0.004. For example, Ext 0.250 gives 0.30 mg/Kg. This
    ''' is the only GetReport call here whose first argument is "20".
    ''' </summary>
    Private Function Calculate_Diketone() As Boolean

        Dim Ext As Double

        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            Ext = GetExtinktion("335", "10", String.Empty, NullString, 0)
            LastTest = 11

            Einheit = "mg/Kg Diacetyl"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Diketone = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 1.2) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.004) * (1 + Verdünnungsfaktor)
            Ergebnis = System.Math.Round(Ergebnis, 2)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/Kg"
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            GetReport("20", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_Diketone = False
                Exit Function
            End If

            Calculate_Diketone = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Diketone", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Diketone = False
        End Try

    End Function

    ''' <summary>
    ''' Uses LastTest 0, scales by 80 with a fixed deviation of 0.3, and rounds to whole mg/L. For
    ''' example, Ext 0.500 gives 40. The row receives the unrounded value.
    ''' </summary>
    Private Function Calculate_AlphaSaeuren() As Boolean

        Dim Ext As Double

        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            Ext = GetExtinktion("360", "10", String.Empty, NullString, 0)
            LastTest = 0

            Einheit = "mg/L"
            Verdünnung = "0"

            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_AlphaSaeuren = False
                Exit Function
            End If

            lblEx12.Text = Ext.ToString("0.000", CI)

            Ergebnis = (Ext * 80) * (1 + Verdünnungsfaktor)
            dErgebnis = (0.3) * (1 + Verdünnungsfaktor)
            FillExRow(Ext, 0, 0, 0, Ergebnis, 0)

            Ergebnis = System.Math.Round(Ergebnis, 0)

            lblErgebnis.Text = Ergebnis.ToString(CI) & "(" & dErgebnis.ToString(CI) & ") mg/L"

            GetReport("10", False, False)

            If MyParent._Software.Abbrechen Then
                Calculate_AlphaSaeuren = False
                Exit Function
            End If

            Calculate_AlphaSaeuren = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_AlphaSaeuren", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_AlphaSaeuren = False
        End Try

    End Function

    ''' <summary>
    ''' Calibrates with standards of 50, 100, 200 and 300 mg/L, fits them with clsRegression, and
    ''' then measures the sample. The concentration is Ext divided by Reg.F1, times 1.123. For
    ''' example, F1 0.002 and Ext 0.200 give 100, then 112.3, shown as 112 mg/L. The deviation adds
    ''' the propagated calibration errors to 0.003 / F1.
    ''' </summary>
    Private Function Calculate_Cyclamat() As Boolean

        Dim Ext As Double
        Dim Gradient As Double
        Dim F0 As Double

        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & Hexan
            LastTest = 12

            Einheit = "mg/L Cycl."
            Verdünnung = "0"
            Ext = 0


            ' With chkSave checked, no standards are measured, and the values already in Cyclamat
            ' feed the regression.
            If chkSave.Checked = False Then
                'get standard measures
                Ext = GetExtinktion("314", "10", "50 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Cyclamat = False
                    Exit Function
                End If
                ' Only column 1 of each Cyclamat row is written. The other entries of each row
                ' keep whatever was stored before.
                Cyclamat(0)(1) = Ext
                Ext = GetExtinktion("314", "10", "100 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Cyclamat = False
                    Exit Function
                End If
                Cyclamat(1)(1) = Ext
                Ext = GetExtinktion("314", "10", "200 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Cyclamat = False
                    Exit Function
                End If
                Cyclamat(2)(1) = Ext
                Ext = GetExtinktion("314", "10", "300 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Cyclamat = False
                    Exit Function
                End If
                Cyclamat(3)(1) = Ext
            End If

            'calculate factor
            F0 = 0
            Gradient = 0

            ' Every result is read inside the Using block, after the settings are assigned and
            ' before Reg is disposed.
            Using Reg As New clsRegression
                Reg.SetMyParent = MyParent
                Reg.Force_Zero = False
                Reg.Fixed_Grad = 1
                Reg.Values = Cyclamat
                Reg.Regression = 1

                F0 = Reg.F0
                Gradient = Reg.F1
                CalErr0 = Reg.Standard_Abweichung_X0
                CalErr1 = Reg.Standard_Abweichung_X1
            End Using

            ' IsNewStandard is set whether the standards were just measured or reused.
            IsNewStandard = True

            'get the sample value
            Ext = GetExtinktion("314", "10", String.Empty, NullString, 0)
            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Cyclamat = False
                Exit Function
            End If
            lblEx22.Text = Ext.ToString("0.000", CI)

            'apply regression
            Gradient = 1.0 / Gradient

            lblEx12.Text = System.Math.Round(Gradient, 4).ToString(CI)

            ' CalErr0 must be updated first, because it still needs the old CalErr1 that the next
            ' line overwrites.
            CalErr0 = CalErr0 / Gradient + F0 * CalErr1 / Gradient ^ 2
            CalErr1 = CalErr1 / Gradient ^ 2

            F0 = (-F0) / Gradient

            Ergebnis = (Ext * Gradient) * (1 + Verdünnungsfaktor)
            ' The deviation combines 0.003 per unit of Gradient with the propagated calibration
            ' errors. Unlike the result, it is not multiplied by 1.123.
            dErgebnis = (0.003 * Gradient + Ext * CalErr1 + CalErr0) * (1 + Verdünnungsfaktor)

            Ergebnis = System.Math.Round(Ergebnis * 1.123, 0)
            dErgebnis = System.Math.Round(dErgebnis, 1)

            lblErgebnis.Text = Ergebnis.ToString(CI) & " (" & dErgebnis.ToString(CI) & ") mg/L"

            FillExRow(Ext, 0, 0, 0, Ergebnis, Gradient)

            GetSpecialReport("10", False, "mg/L", 1)

            ' Saving the new standard becomes possible only after a full calculation has reached
            ' this point.
            cmdSaveNewStandard.Enabled = True

            If MyParent._Software.Abbrechen Then
                Calculate_Cyclamat = False
                Exit Function
            End If

            Calculate_Cyclamat = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Cyclamat", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Cyclamat = False
        End Try

    End Function

    ''' <summary>
    ''' Calibrates with standards from 0.04 to 0.32 mg/L, reading each with "40" instead of "10".
    ''' Unlike Calculate_Cyclamat, it measures the sample before the regression, and it divides the
    ''' result by the volume from txtVolumen. At the end it checks chkSave, so the next run reuses
    ''' the stored Eisen standards.
    ''' </summary>
    Private Function Calculate_Eisen() As Boolean

        Dim Gradient As Double
        Dim Volumen As Double

        Dim Ext As Double


        Try
            Ergebnis = - 99

            NullString = NullWert & " = " & BlindWert
            LastTest = 13

            Einheit = "mg/L Fe"
            Verdünnung = "0"

            Ext = 0
            ' While chkSave is unchecked, all four standards are read in order. A failure at any
            ' one of them returns False, leaving the rows measured so far in Eisen.
            If chkSave.Checked = False Then
                'get standard measures
                Ext = GetExtinktion("560", "40", "0.04 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Eisen = False
                    Exit Function
                End If
                Eisen(0)(1) = Ext

                Ext = GetExtinktion("560", "40", "0.08 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Eisen = False
                    Exit Function
                End If
                Eisen(1)(1) = Ext

                Ext = GetExtinktion("560", "40", "0.16 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Eisen = False
                    Exit Function
                End If
                Eisen(2)(1) = Ext

                Ext = GetExtinktion("560", "40", "0.32 mg/L " & Standard, NullString, 0)
                If Ext = -999 Then
                    lblErgebnis.Text = "ERROR!"
                    SetClear()
                    Calculate_Eisen = False
                    Exit Function
                End If
                Eisen(3)(1) = Ext
            End If

            Ext = GetExtinktion("560", "40", String.Empty, NullString, 0)
            If Ext = -999 Then
                lblErgebnis.Text = "ERROR!"
                SetClear()
                Calculate_Eisen = False
                Exit Function
            End If

            lblEx22.Text = Ext.ToString("0.000", CI)

            'calculate factor
            Gradient = 0
            Volumen = 0

            Using Reg As New clsRegression
                Reg.SetMyParent = MyParent
                Reg.Force_Zero = False
                Reg.Fixed_Grad = 1
                Reg.Values = Eisen
                Reg.Regression = 1

                ' Only F1 and the deviations are taken from the regression; F0 is not read here.
                Gradient = Reg.F1
                ' An empty or zero entry in txtVolumen makes Val return 0 and the division below
                ' yield Infinity or NaN.
                Volumen = Val(txtVolumen.Text)

                CalErr0 = Reg.Standard_Abweichung_X0
                CalErr1 = Reg.Standard_Abweichung_X1
            End Using

            IsNewStandard = True

            'apply regression
            Gradient = 1.0 / Gradient

            CalErr1 = CalErr0 / (Gradient ^ 2)
            ' Ext * (1 / F1) / Volumen equals Ext / (F1 * Volumen). For example, F1 = 0.5,
            ' Ext = 0.400 and volume 10 give 0.08 mg/L.
            Ergebnis = ((Ext * Gradient) / Volumen) * (1 + Verdünnungsfaktor)
            ' The deviation has two parts, each divided by the volume: 0.003 * Gradient, and
            ' CalErr0 * Ext * Gradient². With F1 0.5 (Gradient 2) and volume 10, the first part is
            ' 0.0006.
            dErgebnis = ((0.003 * Gradient / Volumen) + ((CalErr0 * Ext * (Gradient ^ 2)) / Volumen)) * (1 + Verdünnungsfaktor)

            ' The result keeps three decimals and the deviation four, to suit the small mg/L range
            ' of the standards.
            Ergebnis = System.Math.Round(Ergebnis, 3)
            dErgebnis = System.Math.Round(dErgebnis, 4)

            lblEx12.Text = System.Math.Round(Gradient, 4).ToString(CI)

            lblErgebnis.Text = Ergebnis.ToString(CI) & " (" & dErgebnis.ToString(CI) & ") mg/L"

            FillExRow(Ext, 0, 0, 0, Ergebnis, Gradient)

            GetSpecialReport("40", False, "mg/L", 2)
            cmdSaveNewStandard.Enabled = True
            ' Checking chkSave here makes the next call skip the four standard readings.
            chkSave.Checked = True

            If MyParent._Software.Abbrechen Then
                Calculate_Eisen = False
                Exit Function
            End If

            Calculate_Eisen = True

        Catch ex As Exception
            System.Media.SystemSounds.Hand.Play()
            WriteError("Sub Calculate_Eisen", ex)
            lblErgebnis.Text = "ERROR!"
            Calculate_Eisen = False
        End Try

    End Function

End Class
