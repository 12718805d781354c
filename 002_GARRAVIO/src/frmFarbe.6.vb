' Builds the protocol text for five colour measurement results (USP, Ph.Eur., Yellowness Index,
' iodine colour number and Klett) and, while doing so, updates the result labels and saves export
' values. Each function switches to the protocol language at the start and restores the form
' language after the Try block, so the restore also runs when an error is logged. Dif = 0 produces
' a single-reading report; any other value reports readings (0) and (1). The first four functions
' write their header once per ColorMode through a HeaderIsWritten slot. Export values are saved
' only while ExportRowIsSet is False.
Imports System.Data.OracleClient
Imports System.Text
Imports GARRAVIO.Globals

Partial Class frmFarbe

	Inherits System.Windows.Forms.Form

#Region "Private Constants,Variables and Properties"



	'Stringvariable for the indicical representation on the result label (p/m)

#End Region

#Region "Report"

	''' <summary>
	''' The function-name variable only holds the GetError text that is appended after the delta;
	''' the value returned is always the StringBuilder content, which is partial if an exception was
	''' logged.
	''' </summary>
	Private Function GetUSP_Report(Dif As Integer, ColorMode As Integer) As String
		Dim M As New StringBuilder(500)
		GetUSP_Report = String.Empty

		Try

			'Writes headder 
			If HeaderIsWritten(13)(ColorMode) = False Then
				MyParent.SetProtocolLanguage()
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "Farbzahl") & " ")
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " USP 26 <631>" & vbNewLine)
				HeaderIsWritten(13)(ColorMode) = True
			End If
			' Called again outside the header block so the body text is in the protocol language
			' even when the header is skipped.
			MyParent.SetProtocolLanguage()

			If Dif = 0 Then
				' A negative value here is reported as out of range with the "b* < 0" marker, and
				' the export receives "[---]" instead of a bracketed USP value.
				If bStern(0)(4) >= 0 Then
					GetUSP_Report = MyParent.GetError(fUSPAbstand(0))
					M.Append("USP : " & USPString(0) & " ; delta : " & USPAbstand(0).ToString(CI) & " " & GetUSP_Report & vbNewLine)
					' The label is only changed when entry 17 is selected, so another selected
					' measurement keeps its own label text.
					If lstFarbmessung.SelectedIndex = 17 Then lblErgebnis1.Text = "USP= " & USPString(0) & " ; " & " delta : " & USPAbstand(0).ToString(CI)
					If ExportRowIsSet = False Then SaveExportDataset("[" & USPString(0) & "]", "USP")
				Else
					M.Append("USP : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					If lstFarbmessung.SelectedIndex = 17 Then lblErgebnis1.Text = "USP= " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)"
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "USP")
				End If
			Else
				' In difference mode the label is not touched, reading (0) is only printed, and
				' only reading (1) is exported.
				If bStern(0)(4) >= 0 Then
					GetUSP_Report = MyParent.GetError(fUSPAbstand(0))
					M.Append("USP(0) : " & USPString(0) & " ; " & " delta : " & USPAbstand(0).ToString(CI) & " " & GetUSP_Report & vbNewLine)
					M.Append(vbNewLine)
				Else
					M.Append("USP(0) : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					M.Append(vbNewLine)
				End If
				If bStern(1)(4) >= 0 Then
					GetUSP_Report = MyParent.GetError(fUSPAbstand(1))
					M.Append("USP(1) : " & USPString(1) & " ; " & " delta : " & USPAbstand(1).ToString(CI) & " " & GetUSP_Report & vbNewLine)
					If ExportRowIsSet = False Then SaveExportDataset("[" & USPString(1) & "]", "USP")
				Else
					M.Append("USP(1) : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "USP")
				End If

			End If
			' In a single-line If every statement after Then is conditional, so both the blank
			' line and the cuvette note are appended only when FirstCuvette is not "50".
			If Not FirstCuvette = "50" Then M.Append(vbNewLine) : M.Append(MyParent._lang.GetLangVal("frmFarbe", "USPCuvette"))
			M.Append(vbNewLine)

		Catch ex As Exception
			' The error is logged with the Dif value, and execution continues to the language
			' restore and returns whatever text was built.
			WriteError("clsFarbe_Tools, Function GetUSP_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		MyParent.SetFormLanguage()
		Return M.ToString
	End Function

	Private Function GetPhEur_Report(Dif As Integer, ColorMode As Integer) As String
		Dim M As New StringBuilder(500)
		GetPhEur_Report = String.Empty

		Try
			'Writes headder 
			If HeaderIsWritten(12)(ColorMode) = False Then
				MyParent.SetProtocolLanguage()
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "Farbzahl") & " ")
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " Ph. Eur 2.02.02" & vbNewLine)
				HeaderIsWritten(12)(ColorMode) = True
			End If
			MyParent.SetProtocolLanguage()

			If Dif = 0 Then
				If bStern(0)(4) >= 0 Then
					GetPhEur_Report = MyParent.GetError(fPhEurAbstand(0))
					' PhEurOutOfRange(0) decides whether the delta and GetError suffix are shown;
					' when it is set, only PhEurString(0) is printed.
					If PhEurOutOfRange(0) Then
						M.Append("Ph.Eur. : " & PhEurString(0) & vbNewLine)
					Else
						M.Append("Ph.Eur. : " & PhEurString(0) & " ; " & " delta : " & PhEurAbstand(0).ToString(CI) & " " & GetPhEur_Report & vbNewLine)
					End If
					' Label and export happen only when entry 16 is selected. An out-of-range
					' reading exports "[---]", otherwise the value is exported in brackets.
					If lstFarbmessung.SelectedIndex = 16 Then
						If PhEurOutOfRange(0) Then
							lblErgebnis1.Text = "Ph.Eur. = " & PhEurString(0)
							If ExportRowIsSet = False Then SaveExportDataset("[---]", "Ph.Eur.")
						Else
							lblErgebnis1.Text = "Ph.Eur. = " & PhEurString(0) & ", delta : " & PhEurAbstand(0).ToString(CI)
							If ExportRowIsSet = False Then SaveExportDataset("[" & PhEurString(0) & "]", "Ph.Eur.")
						End If
					End If
				Else
					' Marks reading (0) as out of range in the shared flag array when the b* check
					' fails, so later code reading PhEurOutOfRange sees the same state.
					PhEurOutOfRange(0) = True
					M.Append("Ph.Eur. : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					If lstFarbmessung.SelectedIndex = 16 Then lblErgebnis1.Text = "Ph.Eur. = " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)"
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "Ph.Eur.")
				End If
			Else
				If bStern(0)(4) >= 0 Then
					GetPhEur_Report = MyParent.GetError(fPhEurAbstand(0))
					If PhEurOutOfRange(0) Then
						M.Append("Ph.Eur.(0) : " & PhEurString(0) & " ; " & " delta : " & PhEurAbstand(0).ToString(CI) & " " & GetPhEur_Report & vbNewLine)
					Else
						M.Append("Ph.Eur.(0) : " & PhEurString(0) & " ; " & " delta : " & PhEurAbstand(0).ToString(CI) & " " & GetPhEur_Report & vbNewLine)
					End If
				Else
					M.Append("Ph.Eur.(0) : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					PhEurOutOfRange(0) = True
				End If
				If bStern(1)(4) >= 0 Then
					GetPhEur_Report = MyParent.GetError(fPhEurAbstand(1))
					' An out-of-range reading (1) prints only its string without delta and exports
					' "[---]".
					If PhEurOutOfRange(1) Then
						M.Append("Ph.Eur.(1) : " & PhEurString(1) & vbNewLine)
						If ExportRowIsSet = False Then SaveExportDataset("[---]", "Ph.Eur.")
					Else
						M.Append("Ph.Eur.(1) : " & PhEurString(1) & " ; " & " delta : " & PhEurAbstand(1).ToString(CI) & " " & GetPhEur_Report & vbNewLine)
						If ExportRowIsSet = False Then SaveExportDataset("[" & PhEurString(1) & "]", "Ph.Eur.")
					End If
				Else
					M.Append("Ph.Eur.(1) : " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (b* < 0!)" & vbNewLine)
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "Ph.Eur.")
					' Reading (1) gets the same out-of-range flag as reading (0) when its b* value
					' is negative.
					PhEurOutOfRange(1) = True
				End If
			End If
			' The Ph.Eur. cuvette note follows the same rule as USP: it is omitted only for
			' FirstCuvette "50".
			If Not FirstCuvette = "50" Then M.Append(vbNewLine) : M.Append(MyParent._lang.GetLangVal("frmFarbe", "PhEurCuvette"))
			M.Append(vbNewLine)

		Catch ex As Exception
			WriteError("clsFarbe_Tools, Function GetPhEur_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		MyParent.SetFormLanguage()
		Return M.ToString
	End Function

	Private Function GetYI_Report(Dif As Integer, ColorMode As Integer) As String
		Dim M As New StringBuilder(500)
		GetYI_Report = String.Empty

		Try
			'Writes headder 
			If HeaderIsWritten(Trubgrenze)(ColorMode) = False Then
				MyParent.SetProtocolLanguage()
				M.Append("Yellowness Index ")
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " YI ASTM E313-05" & vbNewLine)
				HeaderIsWritten(Trubgrenze)(ColorMode) = True
			End If
			MyParent.SetProtocolLanguage()

			If Dif = 0 Then
				GetYI_Report = MyParent.GetError(fYI(0))
				' The sign test uses the value rounded to one decimal. For example, -0.04 rounds
				' to -0 and passes, so it is printed as a value, while -0.06 rounds to -0.1 and is
				' reported as out of range.
				If Math.Round(YI(0), 1) >= 0 Then
					M.Append("YI : " & MyParent.SFN(YI(0)) & " " & GetYI_Report & vbNewLine)
					If lstFarbmessung.SelectedIndex = 14 Then lblErgebnis1.Text = "YI= " & MyParent.SFN(YI(0))
					If ExportRowIsSet = False Then SaveExportDataset(MyParent.SFN(YI(0)), "YI ASTM E313-05")
				Else
					M.Append("YI : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & "   (YI < 0!)" & vbNewLine)
					If lstFarbmessung.SelectedIndex = 14 Then lblErgebnis1.Text = "YI= " & MyParent._lang.GetLangVal("General", "OutOfRange") & "   (YI < 0!)"
					' Out-of-range YI is exported as the text "< 0" rather than "[---]".
					If ExportRowIsSet = False Then SaveExportDataset("< 0", "YI ASTM E313-05")
				End If
			Else
				GetYI_Report = MyParent.GetError(fYI(0))
				If Math.Round(YI(0), 1) >= 0 Then
					M.Append("YI(0) : " & MyParent.SFN(YI(0)) & " " & GetYI_Report & vbNewLine)
					M.Append(vbNewLine)
				Else
					M.Append("YI(0) : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & "   (YI < 0!)" & vbNewLine)
					M.Append(vbNewLine)
				End If

				GetYI_Report = MyParent.GetError(fYI(1))
				If Math.Round(YI(1), 1) >= 0 Then
					M.Append("YI(1) : " & MyParent.SFN(YI(1)) & " " & GetYI_Report & vbNewLine)
					If ExportRowIsSet = False Then SaveExportDataset(MyParent.SFN(YI(1)), "YI ASTM E313-05")
				Else
					M.Append("YI(1) : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange") & "   (YI < 0!)" & vbNewLine)
					If ExportRowIsSet = False Then SaveExportDataset("< 0", "YI ASTM E313-05")
				End If

				' The difference is printed only when both rounded readings pass the sign test,
				' and it is computed from the unrounded values. For example, 3.24 and 5.10 give
				' 1.86 before SFN formatting.
				If Math.Round(YI(0), 1) >= 0 And Math.Round(YI(1), 1) >= 0 Then M.Append("dYI : " & MyParent.SFN(YI(1) - YI(0)) & vbNewLine)
			End If
			' YI appends no cuvette note, only a closing blank line.
			M.Append(vbNewLine)

		Catch ex As Exception
			WriteError("clsFarbe_Tools, Function GetYI_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		MyParent.SetFormLanguage()
		Return M.ToString
	End Function

	Private Function GetIod_Report(Dif As Integer, ColorMode As Integer) As String
		Dim M As New StringBuilder(500)

		Try
			'Writes headder 
			If HeaderIsWritten(6)(ColorMode) = False Then
				MyParent.SetProtocolLanguage()
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "IodFarbZahl"))
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " DIN 6162-A" & vbNewLine)
				HeaderIsWritten(6)(ColorMode) = True
			End If
			MyParent.SetProtocolLanguage()

			' Index Dif is set to -99 when the reading must be diluted. Only IodFarbZahl(Dif) is
			' tested, so with Dif = 1 the dilution check covers reading (1) and NoLabel(0) stays
			' 0.
			Dim NoLabel() As Integer = {0, 0, 0}
			'0(1) =Position der "Zu verdünnen in der Einzelmessung" Korekturlabels
			'0(2) =Korrekturlabels "Zu verdünnen in der Differenzmessung" (Wenn beide Zu verdünnen sind, oder eine Zu Verdünnen und zweite überschritten)

			'Half Correction for first nanoDrop measured Cuvette
			If (IodFarbZahl(Dif) > 60) And FirstCuvette = "20" Then 'Half
				NoLabel(Dif) = -99 'To dilute
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "IFZ10MM") & vbNewLine)
			End If
			If (IodFarbZahl(Dif) > 25) And FirstCuvette = "50" Then 'Quater
				NoLabel(Dif) = -99 'To dilute
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "IFZ10MM") & vbNewLine)
			End If
			If (IodFarbZahl(Dif) > 25) And FirstCuvette = "40" Then 'EP 2010
				NoLabel(Dif) = -99 'To dilute
				M.Append(MyParent._lang.GetLangVal("frmFarbe", "IFZ10MM") & vbNewLine)
			End If

			' Above 120 the reading is marked for dilution without appending the dilution message.
			If IodFarbZahl(Dif) > 120 Then 'Third and de rest
				NoLabel(Dif) = -99 'To dilute
			End If

			If Dif = 0 Then
				If NoLabel(0) > -99 Then 'If not to dilute
					' Unlike the other reports, the iodine labels are written regardless of which
					' list entry is selected.
					lblErgebnis1.Text = IodFarbZahl(0).ToString(CI) & " mg/100ml I2"
					' PM is placed before the uncertainty fIodFarbZahl on the second label and in
					' the protocol line.
					lblErgebnis2.Text = PM & fIodFarbZahl(Dif).ToString(CI) & " mg/100ml I2"
					M.Append("mg/100ml I2 = " & IodFarbZahl(0).ToString(CI) & " (" & PM & fIodFarbZahl(0).ToString(CI) & ")")
					If ExportRowIsSet = False Then SaveExportDataset(IodFarbZahl(0).ToString(CI), "mg/100ml I2")
				Else
					lblErgebnis1.Text = "--- mg/100ml I2"
					lblErgebnis2.Text = "(~" & IodFarbZahl(0).ToString(CI) & ")"
					M.Append("mg/100ml I2 = ---     (~" & IodFarbZahl(0).ToString(CI) & ")")
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "mg/100ml I2")
				End If
			Else '(0) incl. "Zu verdünnen
				' In difference mode the labels are reassigned several times. What stays visible
				' is the last assignment reached: the difference when both readings are usable,
				' otherwise the reading (1) text.
				If NoLabel(0) > -99 Then 'If not to dilute
					lblErgebnis1.Text = IodFarbZahl(0).ToString(CI) & " mg/100ml I2(0)"
					lblErgebnis1.Text = PM & fIodFarbZahl(0).ToString(CI) & " mg/100ml I2(0)"
					M.Append("mg/100ml I2(0) = " & IodFarbZahl(0).ToString(CI) & " (" & fIodFarbZahl(0).ToString(CI) & ")")
				Else
					lblErgebnis1.Text = "--- mg/100ml I2(0)"
					lblErgebnis2.Text = "(~" & IodFarbZahl(0).ToString(CI) & ")"
					M.Append("mg/100ml I2(0) = ---     (~" & IodFarbZahl(0).ToString(CI) & ")")
				End If

				If NoLabel(1) > -99 Then 'If not to dilute
					lblErgebnis1.Text = "mg/100ml I2(1) = " & IodFarbZahl(1).ToString(CI) & " (" & fIodFarbZahl(1).ToString(CI) & ")"
					lblErgebnis2.Text = PM & fIodFarbZahl(1).ToString(CI) & " mg/100ml I2(1)"
					M.Append("mg/100ml I2(1) = " & IodFarbZahl(1).ToString(CI) & " (" & fIodFarbZahl(1).ToString(CI) & ")")
					If ExportRowIsSet = False Then SaveExportDataset(IodFarbZahl(1).ToString(CI), "mg/100ml I2")
				Else
					lblErgebnis1.Text = "--- mg/100ml I2(1)"
					lblErgebnis2.Text = "(~" & IodFarbZahl(1).ToString(CI) & ")"
					M.Append("mg/100ml I2(1) = ---     (~" & IodFarbZahl(1).ToString(CI) & ")")
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "mg/100ml I2")
				End If

				If NoLabel(0) > -99 And NoLabel(1) > -99 Then
					lblErgebnis1.Text = (IodFarbZahl(1) - IodFarbZahl(0)).ToString(CI) & " mg/100ml I2(2-1)"
					' The uncertainty of the difference is the sum of both uncertainties. For
					' example, ±0.5 and ±0.3 give ±0.8 for reading (1) minus reading (0).
					lblErgebnis2.Text = PM & (fIodFarbZahl(1) + fIodFarbZahl(0)).ToString(CI) & " mg/100ml I2(2-1)"
					M.Append("d mg/100ml I2 =  " & (IodFarbZahl(1) - IodFarbZahl(0)).ToString(CI) & " (" & (fIodFarbZahl(1) + fIodFarbZahl(0)).ToString(CI) & ")")
				End If
			End If
			' The iodine cuvette note is omitted only for FirstCuvette "10".
			If Not FirstCuvette = "10" Then M.Append(vbNewLine) : M.Append(MyParent._lang.GetLangVal("frmFarbe", "IodCuvette"))

		Catch ex As Exception
			WriteError("clsFarbe_Tools, Function GetIod_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		MyParent.SetFormLanguage()
		Return M.ToString
	End Function

	''' <summary>
	''' Klett has no HeaderIsWritten slot and no ColorMode, so "Klett Color :" starts every call.
	''' </summary>
	Private Function GetKlett_Report(Dif As Integer) As String
		Dim M As New StringBuilder(500)

		M.Append("Klett Color : " & vbNewLine)
		Try
			MyParent.SetProtocolLanguage()

			If Dif = 0 Then 'Single
				' A negative KlettZahl1 means no result. It is shown as "-" and exported as
				' "[---]".
				If KlettZahl1(0) >= 0 Then 'No "answer"
					' The wavelength shown is KlettMax plus 360; for example, KlettMax 60 prints
					' "420 nm". The filter value comes from KlettZahl1 and the wavelength value
					' from KlettZahl2.
					lblErgebnis1.Text = "Klett " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(0).ToString(CI) & " ,  " & lstKlettFilter.Text & " = " & KlettZahl1(0).ToString(CI)
					M.Append("Klett " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(0).ToString(CI) & " ,  ")
					M.Append("Klett Filter " & lstKlettFilter.Text & " = " & KlettZahl1(0).ToString(CI))
					If ExportRowIsSet = False Then SaveExportDataset(KlettZahl1(0).ToString(CI), "Klett " & lstKlettFilter.Text)
				Else
					lblErgebnis1.Text = "Klett = - "
					M.Append("Klett = - ")
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "Klett " & lstKlettFilter.Text)
				End If
			Else
				If KlettZahl1(0) >= 0 Then 'No "answer"
					lblErgebnis1.Text = "Klett(0) " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(0).ToString(CI) & " ,  " & lstKlettFilter.Text & " = " & KlettZahl1(0).ToString(CI)
					M.Append("Klett(0) " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(0).ToString(CI) & " ,  ")
					M.Append("Klett(0) Filter " & lstKlettFilter.Text & " = " & KlettZahl1(0).ToString(CI))
				Else
					lblErgebnis1.Text = "Klett(0) = - "
					M.Append("Klett(0) = - ")
				End If
				' Reading (1) is rejected both when negative and when equal to 9999, and both
				' cases export "[---]".
				If KlettZahl1(1) >= 0 And KlettZahl1(1) <> 9999 Then 'No "answer"
					lblErgebnis1.Text = "Klett(1) " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(1).ToString(CI) & " ,  " & lstKlettFilter.Text & " ,  " & KlettZahl1(1).ToString(CI)
					M.Append("Klett(1) " & (KlettMax + 360).ToString(CI) & " nm = " & KlettZahl2(1).ToString(CI) & " ,  ")
					M.Append("Klett(1) Filter " & lstKlettFilter.Text & " = " & KlettZahl1(1).ToString(CI))
					If ExportRowIsSet = False Then SaveExportDataset(KlettZahl1(1).ToString(CI), "Klett " & lstKlettFilter.Text)
				Else
					lblErgebnis1.Text = "Klett(1) = - "
					M.Append("Klett(1) = - ")
					If ExportRowIsSet = False Then SaveExportDataset("[---]", "Klett " & lstKlettFilter.Text)
				End If
				' The difference line uses both readings and is shown only when neither is
				' negative and reading (1) is not 9999.
				If KlettZahl1(0) >= 0 And KlettZahl1(1) >= 0 And KlettZahl1(1) <> 9999 Then 'No "answer"
					' Both differences are reading (1) minus reading (0). For example, filter
					' values 12 and 15 print 3.
					M.Append("dKlett " & (KlettMax + 360).ToString(CI) & " nm  =  " & (KlettZahl2(1) - KlettZahl2(0)).ToString(CI) & " ,  ")
					M.Append("dKlett Filter " & lstKlettFilter.Text & " = " & (KlettZahl1(1) - KlettZahl1(0)).ToString(CI))
				Else
					M.Append("dKlett =  - ")
				End If
			End If

		Catch ex As Exception
			WriteError("clsFarbe_Tools, Function GetKlett_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		' The form language is restored after the Try block even though SetProtocolLanguage was
		' called inside it.
		MyParent.SetFormLanguage()
		Return M.ToString
	End Function

#End Region

End Class
