' Runs a repeat-reading check of the photometer with a null cuvette and writes the results to a
' protocol, plus four text-box handlers. After the operator confirms, the code checks that a
' cuvette is present and that its type is "14". It then takes 20 intervals of paired raw readings
' from the reference and measuring detectors at 354 nm and 690 nm. From these it derives max, min,
' spread, mean and sample standard deviation for each series, plus per-reading absorbance with and
' without a reference-detector correction, before asking for the cuvette to be removed and handing
' the text to MyParent.Print_Protocol. All device, message-window and language access goes through
' MyParent (_Com1, _MNMessage, _lang), and progress is shown on this form's ProgressBar1 and
' lblInfo.
Partial Friend Class frmKennlinien
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Everything is kept in local arrays, so nothing persists between runs. An Exit Sub inside the
	''' Try still runs the Finally block.
	''' </summary>
	Private Sub PhotometerTest()
		Dim TESTintervall As Integer
        ' Jagged arrays indexed as (interval 0..19)(pair element 0..1). Orig* hold the 354 nm
        ' readings and new* hold the 690 nm readings, each for the reference (Ref) and measuring
        ' (Mess) detector.
        Dim OrigMess()() As Integer
        Dim OrigRef()() As Integer
        Dim newMess()() As Integer
        Dim newRef()() As Integer

        ' Two-slot arrays, one slot per pair element. The Mess_/Ref_ arrays first collect sums and
        ' are later divided into means. D_ and DifA hold the max-minus-min spreads.
        Dim Mess_354() As Double
        Dim Mess_690() As Double
        Dim Ref_354() As Double
        Dim Ref_690() As Double
        Dim D_354() As Double
        Dim D_690() As Double
        Dim DifA() As Double
        Dim DifA690() As Double

        ' Sample standard deviations: msA/msB for the measuring detector at 354/690 nm, rfA/rfB
        ' for the reference detector at 354/690 nm.
        Dim msA, msB, rfA, rfB As [Double]()

        ' Running extremes of the raw integer readings, seeded with sentinels before the
        ' statistics pass.
        Dim RefMaxA, MessMaxA, RefMinA, MessMinA As Integer()
        Dim refMaxA690, messmaxA690, refMinA690, messMinA690 As Integer()

        ' Absorbance scalars for the 354 nm pass. Most are reset and reused for the 690 nm pass,
        ' so their names do not always match the wavelength they hold.
        Dim EEinzel, EE_354, E_Messung_354, E_Reference_354, EMedian_354, F_in_354, stE_354, stE_Einzel_354 As Double
        Dim Emax_354, Emin_354, EMedian_690, F_in_690, E_Messung_690 As Double
        Dim EMax_690, EMin_690 As Double
        Dim sMsg As String
        Dim x As Integer
        Dim id As String
        Dim i As Integer
		Dim Msg As String
        Dim sb As New System.Text.StringBuilder(5000)
        Try


            Msg = "Setzen Sie eine 14mm-NULL Küvette in das Photometer ein!"
            ' The DialogResult is stored in the Integer x. Anything other than OK, including
            ' closing the box, ends the test before any device access.
            x = MessageBox.Show(Msg, "WEK Photometer Test", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

            If x <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            lblInfo.Text = ""
            id = ""

            'Photometer auf Anwesenheit einer Küvette prüfen
            id = MyParent._Com1.WaitForCuvette(False, False)
            MyParent._MNMessage.Hide()
            ProgressBar1.Value = 6

            If id <> "OK" Then
                'Fehler: Küvette wird nicht korrekt erkannt
                System.Media.SystemSounds.Hand.Play()
                MyParent._MNMessage.Hide()
                MyParent.ToolStripProgressBar1.Visible = False
                Windows.Forms.Application.UseWaitCursor = False
                MyParent.SetFormLanguage()
                Exit Sub
            End If

            'Küvette vorhanden: Küvettentyp abfragen
            id = MyParent._Com1.GetCuvette()

            ' The cuvette type is read up to three times with two 3000 ms pauses between reads.
            ' Only a third mismatch shows the localized WrongCuvette error.
            If id <> "14" Then
                'Falsche Küvette!
                frmUVIS.Sleep(3000)
                id = MyParent._Com1.GetCuvette()

                If id <> "14" Then
                    frmUVIS.Sleep(3000)
                    id = MyParent._Com1.GetCuvette()
                    If id <> "14" Then
                        Msg = MyParent._lang.GetLangVal("frmEinstellungen", "WrongCuvette")
                        MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        MyParent._MNMessage.Hide()
                        MyParent.ToolStripProgressBar1.Visible = False
                        Windows.Forms.Application.UseWaitCursor = False
                        MyParent.SetFormLanguage()
                        Exit Sub
                    End If
                End If
            End If


            ' New Integer(19) gives 20 elements because VB array bounds are upper indices. Each
            ' inner array of 2 holds the two readings taken per interval.
            OrigRef = New Integer(19)() {}
            OrigMess = New Integer(19)() {}
            newRef = New Integer(19)() {}
            newMess = New Integer(19)() {}

            For i = 0 To 19
                OrigRef(i) = New Integer(1) {}
                OrigMess(i) = New Integer(1) {}
                newRef(i) = New Integer(1) {}
                newMess(i) = New Integer(1) {}
            Next

            ' The bar's range 0..19 matches the interval index, so the last interval sets it to
            ' its maximum.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 19
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            For TESTintervall = 0 To 19
                'Abfrage der Rohwerte 354nm
                lblInfo.Text = "Noch " & (20 - TESTintervall).ToString(CI)
                lblInfo.Refresh()
                ProgressBar1.Value = TESTintervall
                ' The wavelength is set to 354 before the two raw reads. The returned string in
                ' sMsg is not evaluated.
                sMsg = MyParent._Com1.GoToW("354", True, True)
                MyParent._MNMessage.Hide()

                ' Element 0 and element 1 are two consecutive readings. Later the ratio
                ' element1/element0 turns them into an absorbance, so their order matters.
                For x = 0 To 1
                    OrigRef(TESTintervall)(x) = MyParent._Com1.GetNewRefRawValue
                    OrigMess(TESTintervall)(x) = MyParent._Com1.GetNewMeasRawValue
                Next

                'Abfrage der Rohwerte 690nm
                ProgressBar1.Value = TESTintervall
                ' Both wavelengths are read within each interval, so the 354 and 690 nm series are
                ' interleaved in time rather than taken in two blocks.
                sMsg = MyParent._Com1.GoToW("690", True, True)
                MyParent._MNMessage.Hide()

                For x = 0 To 1
                    newRef(TESTintervall)(x) = MyParent._Com1.GetNewRefRawValue
                    newMess(TESTintervall)(x) = MyParent._Com1.GetNewMeasRawValue
                Next
            Next


            ' After all 20 intervals the operator is prompted, through the parent's message
            ' window, to remove the cuvette. The window is hidden again once WaitForCuvette(True,
            ' False) returns.
            Msg = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
            MyParent._MNMessage.txtLabel.Text = Msg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()

            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()

            Msg = MyParent._Com1.WaitForCuvette(True, False)
            MyParent._MNMessage.Hide()

            ' Slot 0 and slot 1 correspond to the first and second reading of each interval.
            RefMaxA = New Integer(1) {}
            RefMinA = New Integer(1) {}
            Ref_354 = New Double(1) {}
            rfA = New Double(1) {}
            DifA = New Double(1) {}
            MessMaxA = New Integer(1) {}
            MessMinA = New Integer(1) {}
            Mess_354 = New Double(1) {}
            msA = New Double(1) {}
            D_354 = New Double(1) {}
            refMaxA690 = New Integer(1) {}
            refMinA690 = New Integer(1) {}
            Ref_690 = New Double(1) {}
            rfB = New Double(1) {}
            DifA690 = New Double(1) {}
            messmaxA690 = New Integer(1) {}
            messMinA690 = New Integer(1) {}
            Mess_690 = New Double(1) {}
            msB = New Double(1) {}
            D_690 = New Double(1) {}

            Mess_354(0) = 0.0
            Mess_354(1) = 0.0
            Ref_354(0) = 0.0
            Ref_354(1) = 0.0
            msA(0) = 0.0
            msA(1) = 0.0
            D_354(0) = 0.0
            D_354(1) = 0.0
            ' The max seed -99999 is replaced by any raw value above it, and the min seed
            ' 999999999 by any raw value below it, so the first normal reading sets both.
            RefMaxA(0) = -99999
            RefMaxA(1) = -99999
            RefMinA(0) = 999999999
            RefMinA(1) = 999999999
            MessMaxA(0) = -99999
            MessMaxA(1) = -99999
            MessMinA(0) = 999999999
            MessMinA(1) = 999999999
            Mess_690(0) = 0.0
            Mess_690(1) = 0.0
            Ref_690(0) = 0.0
            Ref_690(1) = 0.0
            msB(0) = 0.0
            msB(1) = 0.0
            D_690(0) = 0.0
            D_690(1) = 0.0
            refMaxA690(0) = -99999
            refMaxA690(1) = -99999
            refMinA690(0) = 999999999
            refMinA690(1) = 999999999
            messmaxA690(0) = -99999
            messmaxA690(1) = -99999
            messMinA690(0) = 999999999
            messMinA690(1) = 999999999

            ' A single pass collects extremes and sums for all eight series: two detectors × two
            ' wavelengths × two pair elements.
            For i = 0 To 19
                If OrigMess(i)(0) > MessMaxA(0) Then MessMaxA(0) = OrigMess(i)(0)
                If OrigMess(i)(1) > MessMaxA(1) Then MessMaxA(1) = OrigMess(i)(1)
                If OrigMess(i)(0) < MessMinA(0) Then MessMinA(0) = OrigMess(i)(0)
                If OrigMess(i)(1) < MessMinA(1) Then MessMinA(1) = OrigMess(i)(1)
                If newMess(i)(0) > messmaxA690(0) Then messmaxA690(0) = newMess(i)(0)
                If newMess(i)(1) > messmaxA690(1) Then messmaxA690(1) = newMess(i)(1)
                If newMess(i)(0) < messMinA690(0) Then messMinA690(0) = newMess(i)(0)
                If newMess(i)(1) < messMinA690(1) Then messMinA690(1) = newMess(i)(1)

                If OrigRef(i)(0) > RefMaxA(0) Then RefMaxA(0) = OrigRef(i)(0)
                If OrigRef(i)(1) > RefMaxA(1) Then RefMaxA(1) = OrigRef(i)(1)
                If OrigRef(i)(0) < RefMinA(0) Then RefMinA(0) = OrigRef(i)(0)
                If OrigRef(i)(1) < RefMinA(1) Then RefMinA(1) = OrigRef(i)(1)
                If newRef(i)(0) > refMaxA690(0) Then refMaxA690(0) = newRef(i)(0)
                If newRef(i)(1) > refMaxA690(1) Then refMaxA690(1) = newRef(i)(1)
                If newRef(i)(0) < refMinA690(0) Then refMinA690(0) = newRef(i)(0)
                If newRef(i)(1) < refMinA690(1) Then refMinA690(1) = newRef(i)(1)

                ' The sums are Double arrays, so adding twenty Integer readings cannot overflow
                ' Integer.
                Mess_354(0) += OrigMess(i)(0)
                Mess_354(1) += OrigMess(i)(1)
                Mess_690(0) += newMess(i)(0)
                Mess_690(1) += newMess(i)(1)
                Ref_354(0) += OrigRef(i)(0)
                Ref_354(1) += OrigRef(i)(1)
                Ref_690(0) += newRef(i)(0)
                Ref_690(1) += newRef(i)(1)
            Next

            ' Spread = max - min, computed in Integer and widened to Double. Example: max 30512
            ' and min 30488 give D = 24.
            D_354(0) = MessMaxA(0) - MessMinA(0)
            D_354(1) = MessMaxA(1) - MessMinA(1)
            D_690(0) = messmaxA690(0) - messMinA690(0)
            D_690(1) = messmaxA690(1) - messMinA690(1)
            DifA(0) = RefMaxA(0) - RefMinA(0)
            DifA(1) = RefMaxA(1) - RefMinA(1)
            DifA690(0) = refMaxA690(0) - refMinA690(0)
            DifA690(1) = refMaxA690(1) - refMinA690(1)

            ' Divides the sums by the fixed count of 20 to get means. The deviation pass below
            ' needs these means.
            Mess_354(0) /= 20.0
            Mess_354(1) /= 20.0
            Mess_690(0) /= 20.0
            Mess_690(1) /= 20.0
            Ref_354(0) /= 20.0
            Ref_354(1) /= 20.0
            Ref_690(0) /= 20.0
            Ref_690(1) /= 20.0

            ' Second pass over the same readings because the squared deviations need the means
            ' computed above.
            For TESTintervall = 0 To 19
                msA(0) += (OrigMess(TESTintervall)(0) - Mess_354(0)) ^ 2
                msA(1) += (OrigMess(TESTintervall)(1) - Mess_354(1)) ^ 2
                msB(0) += (newMess(TESTintervall)(0) - Mess_690(0)) ^ 2
                msB(1) += (newMess(TESTintervall)(1) - Mess_690(1)) ^ 2
                rfA(0) += (OrigRef(TESTintervall)(0) - Ref_354(0)) ^ 2
                rfA(1) += (OrigRef(TESTintervall)(1) - Ref_354(1)) ^ 2
                rfB(0) += (newRef(TESTintervall)(0) - Ref_690(0)) ^ 2
                rfB(1) += (newRef(TESTintervall)(1) - Ref_690(1)) ^ 2
            Next

            ' Dividing by 19 (n - 1) gives the sample standard deviation. Example: ten readings of
            ' 100 and ten of 102 give mean 101, squared-deviation sum 20, 20/19 = 1.053, sqrt ≈
            ' 1.026, printed as "1.0".
            msA(0) = Math.Sqrt(msA(0) / 19.0)
            msA(1) = Math.Sqrt(msA(1) / 19.0)
            msB(0) = Math.Sqrt(msB(0) / 19.0)
            msB(1) = Math.Sqrt(msB(1) / 19.0)
            rfA(0) = Math.Sqrt(rfA(0) / 19.0)
            rfA(1) = Math.Sqrt(rfA(1) / 19.0)
            rfB(0) = Math.Sqrt(rfB(0) / 19.0)
            rfB(1) = Math.Sqrt(rfB(1) / 19.0)

            'Ergebnis in LogRtf zur Dokumentation schreiben
            sb.Append("354 nm: Messdetektor 1. Messung" & vbNewLine)

            sb.Append("Max = " & MessMaxA(0).ToString(CI) & ", ")
            sb.Append("Min = " & MessMinA(0).ToString(CI) & ", ")
            sb.Append("D = " & D_354(0).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Mess_354(0).ToString("0.0", CI) & ", ")
            sb.Append("St = " & msA(0).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("354 nm: Messdetektor 2. Messung" & vbNewLine)

            sb.Append("Max = " & MessMaxA(1).ToString(CI) & ", ")
            sb.Append("Min = " & MessMinA(1).ToString(CI) & ", ")
            sb.Append("D = " & D_354(1).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Mess_354(1).ToString("0.0", CI) & ", ")
            sb.Append("St = " & msA(1).ToString("0.0", CI) & vbNewLine & vbNewLine)


            sb.Append("354 nm: Referenzdetektor 1. Messung" & vbNewLine)

            sb.Append("Max = " & RefMaxA(0).ToString(CI) & ", ")
            sb.Append("Min = " & RefMinA(0).ToString(CI) & ", ")
            sb.Append("D = " & DifA(0).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Ref_354(0).ToString("0.0", CI) & ", ")
            sb.Append("St = " & rfA(0).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("354 nm: Referenzdetektor 2. Messung" & vbNewLine)

            sb.Append("Max = " & RefMaxA(1).ToString(CI) & ", ")
            sb.Append("Min = " & RefMinA(1).ToString(CI) & ", ")
            sb.Append("D = " & DifA(1).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Ref_354(1).ToString("0.0", CI) & ", ")
            sb.Append("St = " & rfA(1).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("690 nm: Messdetektor 1. Messung" & vbNewLine)

            sb.Append("Max = " & messmaxA690(0).ToString(CI) & ", ")
            sb.Append("Min = " & messMinA690(0).ToString(CI) & ", ")
            sb.Append("D = " & D_690(0).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Mess_690(0).ToString("0.0", CI) & ", ")
            sb.Append("St = " & msB(0).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("690 nm: Messdetektor 2. Messung" & vbNewLine)

            sb.Append("Max = " & messmaxA690(1).ToString(CI) & ", ")
            sb.Append("Min = " & messMinA690(1).ToString(CI) & ", ")
            sb.Append("D = " & D_690(1).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Mess_690(1).ToString("0.0", CI) & ", ")
            sb.Append("St = " & msB(1).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("690 nm: Referenzdetektor 1. Messung" & vbNewLine)

            sb.Append("Max = " & refMaxA690(0).ToString(CI) & ", ")
            sb.Append("Min = " & refMinA690(0).ToString(CI) & ", ")
            sb.Append("D = " & DifA690(0).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Ref_690(0).ToString("0.0", CI) & ", ")
            sb.Append("St = " & rfB(0).ToString("0.0", CI) & vbNewLine & vbNewLine)

            sb.Append("690 nm: Referenzdetektor 2. Messung" & vbNewLine)

            sb.Append("Max = " & refMaxA690(1).ToString(CI) & ", ")
            sb.Append("Min = " & refMinA690(1).ToString(CI) & ", ")
            sb.Append("D = " & DifA690(1).ToString("0.0", CI) & ", ")
            sb.Append("Med = " & Ref_690(1).ToString("0.0", CI) & ", ")
            sb.Append("St = " & rfB(1).ToString("0.0", CI) & vbNewLine & vbNewLine)

            ' The absorbance maxima are seeded with -99999999 and the minima with 99999, so any
            ' realistic first absorbance replaces both.
            EEinzel = 0.0
            F_in_354 = 0.0
            E_Messung_354 = 0.0
            EE_354 = 0.0
            E_Reference_354 = 0.0
            EMedian_354 = 0.0
            stE_354 = 0.0
            EMedian_690 = 0.0
            stE_Einzel_354 = 0.0
            Emax_354 = -99999999
            Emin_354 = 99999
            EMax_690 = -99999999
            EMin_690 = 99999

            sb.Append(vbNewLine)
            sb.Append("Messwerte 354 nm:" & vbNewLine)
            sb.Append(vbNewLine)

            For TESTintervall = 0 To 19
                ' Uncorrected absorbance E = -log10(M2/M1). Example: M1 = 40000 and M2 = 39000
                ' give ratio 0.975 and E ≈ 0.011. A zero M1 makes the Double ratio infinite, and a
                ' zero M2 makes E positive infinity.
                EEinzel = CDbl(OrigMess(TESTintervall)(1)) / CDbl(OrigMess(TESTintervall)(0))
                EEinzel = -1.0 * Math.Log10(EEinzel)
                If EEinzel > Emax_354 Then Emax_354 = EEinzel
                If EEinzel < Emin_354 Then Emin_354 = EEinzel

                ' F = R1/R2, so E(kor) = -log10((M2/R2)/(M1/R1)), which divides out any change
                ' seen by the reference detector between the two readings. Example: M1 40000, M2
                ' 39000, R1 50000, R2 48750 give F ≈ 1.0256 and E(kor) = 0.000.
                F_in_354 = CDbl(OrigRef(TESTintervall)(0)) / CDbl(OrigRef(TESTintervall)(1))
                E_Messung_354 = (CDbl(OrigMess(TESTintervall)(1)) / CDbl(OrigMess(TESTintervall)(0))) * F_in_354
                E_Messung_354 = -1.0 * Math.Log10(E_Messung_354)

                ' The extremes of the corrected 354 nm absorbance are kept in EMax_690/EMin_690
                ' and printed as Emax(kor)/Emin(kor).
                If E_Messung_354 > EMax_690 Then EMax_690 = E_Messung_354
                If E_Messung_354 < EMin_690 Then EMin_690 = E_Messung_354

                ' EE_354 sums uncorrected absorbances and E_Reference_354 sums corrected ones;
                ' both are divided by 20 below.
                EE_354 += EEinzel
                E_Reference_354 += E_Messung_354

                ' One line per interval: E and E(kor) with three decimals, F with four, then the
                ' four raw values.
                sb.Append("E = " & EEinzel.ToString("0.000", CI) & ", ")
                sb.Append("E(kor) = " & E_Messung_354.ToString("0.000", CI) & ", ")
                sb.Append("F = " & F_in_354.ToString("0.0000", CI) & ", ")
                sb.Append("M1 = " & OrigMess(TESTintervall)(0).ToString(CI) & ", ")
                sb.Append("M2 = " & OrigMess(TESTintervall)(1).ToString(CI) & ", ")
                sb.Append("R1 = " & OrigRef(TESTintervall)(0).ToString(CI) & ", ")
                sb.Append("R2 = " & OrigRef(TESTintervall)(1).ToString(CI) & ", ")
                sb.Append(vbNewLine)
            Next
            ' Means of the twenty uncorrected and corrected 354 nm absorbances.
            EMedian_354 = EE_354 / 20
            EMedian_690 = E_Reference_354 / 20

            ' Recomputes each reading's E and E(kor) instead of storing them. It needs the means
            ' from the previous loop to form the squared deviations.
            For TESTintervall = 0 To 19
                EEinzel = CDbl(OrigMess(TESTintervall)(1)) / CDbl(OrigMess(TESTintervall)(0))
                EEinzel = -1.0 * Math.Log10(EEinzel)
                F_in_354 = CDbl(OrigRef(TESTintervall)(0)) / CDbl(OrigRef(TESTintervall)(1))
                E_Messung_354 = (CDbl(OrigMess(TESTintervall)(1)) / CDbl(OrigMess(TESTintervall)(0))) * F_in_354
                E_Messung_354 = -1.0 * Math.Log10(E_Messung_354)

                stE_354 += (EMedian_354 - EEinzel) ^ 2
                stE_Einzel_354 += (EMedian_690 - E_Messung_354) ^ 2
            Next
            stE_354 = Math.Sqrt(stE_354 / 19.0)
            stE_Einzel_354 = Math.Sqrt(stE_Einzel_354 / 19.0)

            ' Summary for 354 nm: mean, extremes and sample standard deviation, first uncorrected
            ' and then corrected.
            sb.Append("ME = " & EMedian_354.ToString("0.000", CI) & ", ")
            sb.Append("Emax = " & Emax_354.ToString("0.000", CI) & ", ")
            sb.Append("Emin = " & Emin_354.ToString("0.000", CI) & ", ")
            sb.Append("ST(E) = " & stE_354.ToString("0.000", CI) & vbNewLine)
            sb.Append("ME(kor) = " & EMedian_690.ToString("0.000", CI) & ", ")
            sb.Append("Emax(kor) = " & EMax_690.ToString("0.000", CI) & ", ")
            sb.Append("Emin(kor) = " & EMin_690.ToString("0.000", CI) & ", ")
            sb.Append("ST(E, kor) = " & stE_Einzel_354.ToString("0.000", CI) & vbNewLine)

            ' Clears the extremes and the accumulators before the 690 nm pass reuses
            ' these variables.
            Emax_354 = -99999999
            Emin_354 = 99999
            EMax_690 = -99999999
            EMin_690 = 99999
            EE_354 = 0.0
            stE_354 = 0.0
            E_Reference_354 = 0.0
            stE_Einzel_354 = 0.0

            sb.Append(vbNewLine)
            sb.Append("Messwerte 690 nm:" & vbNewLine)
            sb.Append(vbNewLine)

            ' Same formulas as the 354 nm pass, applied to the 690 nm arrays. It relies on the
            ' reset above; without it, sums and extremes from 354 nm would mix in.
            For TESTintervall = 0 To 19
                EEinzel = CDbl(newMess(TESTintervall)(1)) / CDbl(newMess(TESTintervall)(0))
                EEinzel = -1.0 * Math.Log10(EEinzel)
                If EEinzel > Emax_354 Then Emax_354 = EEinzel
                If EEinzel < Emin_354 Then Emin_354 = EEinzel

                F_in_690 = CDbl(newRef(TESTintervall)(0)) / CDbl(newRef(TESTintervall)(1))
                E_Messung_690 = (CDbl(newMess(TESTintervall)(1)) / CDbl(newMess(TESTintervall)(0))) * F_in_690
                E_Messung_690 = -1.0 * Math.Log10(E_Messung_690)

                EE_354 += EEinzel
                E_Reference_354 += E_Messung_690
                If E_Messung_690 > EMax_690 Then EMax_690 = E_Messung_690
                If E_Messung_690 < EMin_690 Then EMin_690 = E_Messung_690

                sb.Append("E = " & EEinzel.ToString("0.000", CI) & ", ")
                sb.Append("E(kor) = " & E_Messung_690.ToString("0.000", CI) & ", ")
                sb.Append("F = " & F_in_690.ToString("0.0000", CI) & ", ")
                sb.Append("M1 = " & newMess(TESTintervall)(0).ToString(CI) & ", ")
                sb.Append("M2 = " & newMess(TESTintervall)(1).ToString(CI) & ", ")
                sb.Append("R1 = " & newRef(TESTintervall)(0).ToString(CI) & ", ")
                sb.Append("R2 = " & newRef(TESTintervall)(1).ToString(CI) & ", ")
                sb.Append(vbNewLine)
            Next
            ' Means of the twenty uncorrected and corrected 690 nm absorbances, stored in the same
            ' variables as for 354 nm.
            EMedian_354 = EE_354 / 20
            EMedian_690 = E_Reference_354 / 20

            ' Recomputes per-reading values against the 690 nm means, again divided by 19 for the
            ' sample standard deviation.
            For TESTintervall = 0 To 19
                EEinzel = CDbl(newMess(TESTintervall)(1)) / CDbl(newMess(TESTintervall)(0))
                EEinzel = -1.0 * Math.Log10(EEinzel)
                F_in_690 = CDbl(newRef(TESTintervall)(0)) / CDbl(newRef(TESTintervall)(1))
                E_Messung_690 = (CDbl(newMess(TESTintervall)(1)) / CDbl(newMess(TESTintervall)(0))) * F_in_690
                E_Messung_690 = -1.0 * Math.Log10(E_Messung_690)

                stE_354 += (EMedian_354 - EEinzel) ^ 2
                stE_Einzel_354 += (EMedian_690 - E_Messung_690) ^ 2
            Next
            stE_354 = Math.Sqrt(stE_354 / 19.0)
            stE_Einzel_354 = Math.Sqrt(stE_Einzel_354 / 19.0)

            sb.Append("ME = " & EMedian_354.ToString("0.000", CI) & ", ")
            sb.Append("Emax = " & Emax_354.ToString("0.000", CI) & ", ")
            sb.Append("Emin = " & Emin_354.ToString("0.000", CI) & ", ")
            sb.Append("ST(E) = " & stE_354.ToString("0.000", CI) & vbNewLine)
            sb.Append("ME(kor) = " & EMedian_690.ToString("0.000", CI) & ", ")
            sb.Append("Emax(kor) = " & EMax_690.ToString("0.000", CI) & ", ")
            sb.Append("Emin(kor) = " & EMin_690.ToString("0.000", CI) & ", ")
            sb.Append("ST(E, kor) = " & stE_Einzel_354.ToString("0.000", CI) & vbNewLine)

            ' The whole report is sent as one string with the test title to the parent's protocol
            ' output.
            MyParent.Print_Protocol(sb.ToString(), "WEK Photometer Test", True)

		Catch ex As Exception
			' Any exception from the device calls or the arithmetic ends the test here, and no
			' protocol is printed.
			WriteError("Sub PhotometerTest", ex)
        Finally
            ' Runs after normal completion, after the catch, and after each early Exit Sub.
            If sb.Length > 0 Then sb.Remove(0, sb.Length)
            sb = Nothing
            OrigRef = Nothing
            newRef = Nothing
            OrigMess = Nothing
            newMess = Nothing
            OrigRef = Nothing
            newRef = Nothing
            OrigMess = Nothing
            newMess = Nothing
        End Try

        ' Reached only when the Try block finishes or an exception was caught. The early Exit Sub
        ' paths return after Finally and leave the label and bar as they were.
        lblInfo.Visible = False
        ProgressBar1.Visible = False
	End Sub
	
	''' <summary>
	''' Fires on every edit but calls SetControlWindow only when the trimmed text has more than
	''' three characters. For example, "354" does not trigger it, but "354.5" does.
	''' </summary>
	Private Sub txtWL1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWL1.TextChanged
        If txtWL1.Text.Trim.Length > 3 Then
            MyParent.SetControlWindow(txtWL1)
        End If
	End Sub

    ''' <summary>
    ''' Same length rule as txtWL1, applied to txtWL2.
    ''' </summary>
    Private Sub txtWL2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWL2.TextChanged
        If txtWL2.Text.Trim.Length > 3 Then
            MyParent.SetControlWindow(txtWL2)
        End If
    End Sub

    ''' <summary>
    ''' Same length rule as txtWL1, applied to txtWL3.
    ''' </summary>
    Private Sub txtWL3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWL3.TextChanged
        If txtWL3.Text.Trim.Length > 3 Then
            MyParent.SetControlWindow(txtWL3)
        End If
    End Sub

    ''' <summary>
    ''' Same length rule as txtWL1, applied to txtWL4.
    ''' </summary>
    Private Sub txtWL4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWL4.TextChanged
        If txtWL4.Text.Trim.Length > 3 Then
            MyParent.SetControlWindow(txtWL4)
        End If
    End Sub

End Class
