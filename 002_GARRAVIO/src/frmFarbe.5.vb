' Builds the text protocol sections and the result label for three colour measurement modes:
' Hunter Lab, beer colour (EBC and ASBC) and the Gardner colour number. Each function switches to
' the protocol language, optionally writes a header, and appends values with error strings from
' MyParent.GetError formatted through MyParent.SFN. Each also updates lblErgebnis1 and saves an
' export row unless ExportRowIsSet, then switches back to the form language and returns the text.
' Dif chooses between one measurement (index 0) and a difference of measurement 1 against
' measurement 0, and Hunter can also compare measurement 0 against a reference from
' ColorRefValues. Exceptions are logged through WriteError, and whatever was appended before the
' failure is still returned.
Imports System.Globalization
Imports System.Text

Partial Friend Class frmFarbe
	Inherits System.Windows.Forms.Form
	
	'{{ CIELAB - Deklarationen
	'}}
	
	'{{ Cuvetten - Deklarationen
	'}}
	
	'{{ EBC - Deklarationen
	'}}
	
	'{{ Gardner - Deklarationen
	'}}
	
	Private Function GetHunter_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String
		' Reports Hunter L, a, b (and C, h) of measurement 0, then either the second measurement
		' with its deltas (Dif = 1, no reference) or the deltas against the selected reference
		' (RefIsSelected); the delta variables start at 0 and are filled only inside those blocks.
		Dim Protocol As New System.Text.StringBuilder(1000)
		Dim ErrorString As String = String.Empty
		Dim DifText As String = String.Empty
		Dim deltaC As Double = 0
		Dim deltaH As Double = 0
		Dim deltaA As Double = 0
		Dim deltaB As Double = 0
		Dim deltaL As Double = 0
		Dim dE As Double = 0

		Try
			'{{ Vorbereitungen ****************************************************************************
			If (Not HeaderIsWritten(3)(ColorMode)) Then
				' The header goes out only once per ColorMode, because the HeaderIsWritten(3) flag
				' set below makes later calls skip it.
				MyParent.SetProtocolLanguage()
				Protocol.Append("Hunter Lab System (1966)" & vbCrLf)
				HeaderIsWritten(3)(ColorMode) = True
			End If
			' Called again unconditionally so the later GetLangVal lookups come out in the
			' protocol language even when the header was skipped; SetFormLanguage at the end
			' switches back.
			MyParent.SetProtocolLanguage()

			' In delta mode without a reference, the first values get the suffix "(0)" to set them
			' apart from the "(1)" values written further down.
			If (chkDelta.Checked = True And RefIsSelected = False) Then
				DifText = "(0)"
			End If

			'{{ L, a, b - Koordinaten
			ErrorString = MyParent.GetError(fHL(0)) 'Fehlerberechnung L
			' Each entry is the coordinate name, the suffix, the SFN-formatted value and the
			' GetError string of the matching error array (fHL for L, fHa for a, fHb for b).
			Protocol.Append("L" & DifText & " : " & (MyParent.SFN(HunterL(0))) & " " & ErrorString & " ;  ")

			ErrorString = MyParent.GetError(fHa(0)) 'Fehlerberechnung a
			Protocol.Append("a" & DifText & " : " & (MyParent.SFN(Huntera(0))) & " " & ErrorString & " ;  ")

			ErrorString = MyParent.GetError(fHb(0)) 'Fehlerberechnung b
			Protocol.Append("b" & DifText & " : " & (MyParent.SFN(Hunterb(0))) & " " & ErrorString & vbCrLf)

			' C and h are written for any ColorMode above 0, while the dC, dh and dH deltas
			' further down need ColorMode above 1.
			If (ColorMode > 0) Then
				ErrorString = MyParent.GetError(fHC(0)) 'Fehlerberechnung C
				Protocol.Append("C" & DifText & " : " & (MyParent.SFN(HunterC(0))) & " " & ErrorString & " ;  ")

				ErrorString = MyParent.GetError(fHH(0)) 'Fehlerberechnung h
				Protocol.Append("h" & DifText & " : " & (MyParent.SFN(HunterH(0))) & "° " & ErrorString & vbCrLf)

				Protocol.Append(vbCrLf)
			End If

			MyParent._Messungen.FehlerStellen = 1

			' The label starts with L, a, b plus the Kuerzel suffix and is replaced by the dEab
			' text when a colour difference is computed below.
			Me.lblErgebnis1.Text = "L" & Kuerzel & "= " & (MyParent.SFN(HunterL(0))) & " ;  "
			Me.lblErgebnis1.Text = Me.lblErgebnis1.Text & "a" & Kuerzel & "= " & (MyParent.SFN(Huntera(0))) & " ;  "
			Me.lblErgebnis1.Text = Me.lblErgebnis1.Text & "b" & Kuerzel & "= " & (MyParent.SFN(Hunterb(0)))

			' Dif below 1 exports the bracketed triple of measurement 0, e.g. L 52.1, a 3.4, b 12
			' becomes "[52.1;3.4;12]"; nothing is exported when ExportRowIsSet is already true.
			If (Dif < 1) Then
				Dim szExport1 As String = "[" & MyParent.SFN(HunterL(0))
				szExport1 &= ";" & MyParent.SFN(Huntera(0))
				szExport1 &= ";" & MyParent.SFN(Hunterb(0)) & "]"
				If Not ExportRowIsSet Then
					SaveExportDataset(szExport1, "Hunter Lab")
				End If
			End If

			' The suffix becomes "(1)" whatever it was before, since only the second-measurement
			' block uses it from here on.
			DifText = "(1)"
			' Runs only for Dif exactly 1 and no reference; with a reference selected, the
			' reference block below runs instead.
			If (Dif = 1 And RefIsSelected = False) Then
				ErrorString = MyParent.GetError(fHL(1)) 'Fehlerberechnung L
				Protocol.Append("L" & DifText & " : " & (MyParent.SFN(HunterL(1))) & " " & ErrorString & " ;  ")

				ErrorString = MyParent.GetError(fHa(1)) 'Fehlerberechnung a
				Protocol.Append("a" & DifText & " : " & (MyParent.SFN(Huntera(1))) & " " & ErrorString & " ;  ")

				ErrorString = MyParent.GetError(fHb(1)) 'Fehlerberechnung b
				Protocol.Append("b" & DifText & " : " & (MyParent.SFN(Hunterb(1))) & " " & ErrorString & vbCrLf)

				If (ColorMode > 0) Then
					ErrorString = MyParent.GetError(fHC(1)) 'Fehlerberechnung C
					Protocol.Append("C" & DifText & " : " & (MyParent.SFN(HunterC(1))) & " " & ErrorString & " ;  ")

					ErrorString = MyParent.GetError(fHH(1)) 'Fehlerberechnung h
					Protocol.Append("h" & DifText & " : " & (MyParent.SFN(HunterH(1))) & " " & ErrorString & vbCrLf)
				End If

				' In difference mode the exported triple is that of measurement 1, not the deltas.
				Dim szExport99 As String = "[" & MyParent.SFN(HunterL(1))
				szExport99 &= ";" & MyParent.SFN(Huntera(1))
				szExport99 &= ";" & MyParent.SFN(Hunterb(1)) & "]"
				If Not ExportRowIsSet Then
					SaveExportDataset(szExport99, "Hunter Lab")
				End If

				MyParent._Messungen.FehlerStellen = 1
				Protocol.Append(vbCrLf)

				'Deltaberechnungen
				deltaL = Math.Round(HunterL(1) - HunterL(0), 2)
				deltaA = Math.Round(Huntera(1) - Huntera(0), 2)
				deltaB = Math.Round(Hunterb(1) - Hunterb(0), 2)
				deltaC = Math.Round(HunterC(1) - HunterC(0), 2)
				' The hue difference is rounded first and then wrapped into the range -180 to 180,
				' e.g. h0 = 350 and h1 = 10 give -340, which becomes +20.
				deltaH = Math.Round(HunterH(1) - HunterH(0), 2)
				If deltaH > 180 Then deltaH = deltaH - 360
				If deltaH < -180 Then deltaH = deltaH + 360
				'dHH berechnen
				dHH = Farbrechner.Get_Delta_H(HunterC(0), HunterC(1), deltaH)

				Protocol.Append("dL : " & MyParent.SFN(deltaL) & " ;  da : " & MyParent.SFN(deltaA) & " ;  db : " & MyParent.SFN(deltaB) & vbCrLf)

				' dEab needs a and b of both measurements to be non-zero; if any is exactly 0 only
				' "dEab : -" is written and the label keeps the L, a, b text.
				If (Not Huntera(0) = 0 And Not Hunterb(0) = 0 And Not Huntera(1) = 0 And Not Hunterb(1) = 0) Then
					' Euclidean distance of the rounded deltas, e.g. dL = 1, da = 2, db = 2 give
					' sqrt(9) = 3.
					dE = (((deltaL ^ 2) + (deltaA ^ 2) + (deltaB ^ 2)))
					dE = System.Math.Sqrt(dE)

					' Only the colour mode adds dC, dh and the dH value that
					' Farbrechner.Get_Delta_H returned above from both chroma values and the
					' wrapped hue difference.
					If (ColorMode > 1) Then 'Farbe
						Protocol.Append("dC : " & MyParent.SFN(deltaC) & " ; dh : " & MyParent.SFN(deltaH) & "°" & vbCrLf)
						Protocol.Append("dH : " & MyParent.SFN(dHH) & " ;  ")
					End If
					Protocol.Append("dEab : " & MyParent.SFN(dE) & vbCrLf)

					lblErgebnis1.Text = "dEab= " & (MyParent.SFN(dE))
				Else
					Protocol.Append("dEab : - " & vbCrLf)
				End If
			End If

			' Compares measurement 0 with the reference: ColorRefValues items 16, 17, 18 pair with
			' L, a, b, items 32 and 33 with C and h, and items 24, 25, 26 with the L, a, b errors.
			If (RefIsSelected = True) Then
				deltaL = Math.Round(HunterL(0) - ColorRefValues(16), 2)
				deltaA = Math.Round(Huntera(0) - ColorRefValues(17), 2)
				deltaB = Math.Round(Hunterb(0) - ColorRefValues(18), 2)
				deltaC = Math.Round(HunterC(0) - ColorRefValues(32), 2)
				deltaH = Math.Round(HunterH(0) - ColorRefValues(33), 2)
				If deltaH > 180 Then deltaH = deltaH - 360
				If deltaH < -180 Then deltaH = deltaH + 360
				' Unlike the two-measurement branch, dE is rounded to two decimals here before it
				' is formatted and used in the error division.
				dE = Math.Round(Math.Sqrt((deltaL ^ 2) + (deltaA ^ 2) + (deltaB ^ 2)), 2)

				'Fehlerberechnung
				Dim dlsq As Double = fHL(0) + ColorRefValues(24)
				' The error of each difference is the plain sum of the measurement error and the
				' reference error, e.g. 0.1 + 0.1 gives 0.2.
				Dim dasq As Double = fHa(0) + ColorRefValues(25)
				Dim dbsq As Double = fHb(0) + ColorRefValues(26)

				' Propagates these errors through dE = sqrt(dL² + da² + db²): fE = (|dL|·eL + |da|·ea
				' + |db|·eb) / dE. The factor 2 cancels. For example, dL=3, da=4, db=0 give dE=5,
				' and errors 0.2, 0.1, 0 give fE = (0.6 + 0.4) / 5 = 0.2.
				Dim fE As Double = 2 * ((System.Math.Abs(deltaL) * dlsq) + (System.Math.Abs(deltaA) * dasq) + (System.Math.Abs(deltaB) * dbsq))
				dHH = Farbrechner.Get_Delta_H(ColorRefValues(32), HunterC(0), deltaH)
				fE = fE / (2 * (dE))

				dlsq = Math.Round(dlsq, 2)
				dasq = Math.Round(dasq, 2)
				dbsq = Math.Round(dbsq, 2)

				Protocol.Append(vbCrLf)
				' The reference is named in the protocol by the text currently shown in lstRef.
				Protocol.Append("REF : " & lstRef.Text & vbCrLf)

				Protocol.Append("dL : " & MyParent.SFN(deltaL) & " ; da : " & MyParent.SFN(deltaA) & " ; db : " & MyParent.SFN(deltaB) & vbCrLf)

				' A verbal hint is added only when a difference exceeds 1 in magnitude, and its
				' sign picks the text: dL = 1.5 gives ToLight, dL = -1.5 gives ToDark, dL = 0.8
				' gives nothing; a and b work the same way with the red and yellow texts.
				If (deltaL > 0) And (System.Math.Abs(deltaL) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLight") & vbCrLf)
				End If

				If (deltaL < 0) And (System.Math.Abs(deltaL) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToDark") & vbCrLf)
				End If

				If (deltaA > 0) And (System.Math.Abs(deltaA) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToMuchRed") & vbCrLf)
				End If

				If (deltaA < 0) And (System.Math.Abs(deltaA) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLessRed") & vbCrLf)
				End If

				If (deltaB > 0) And (System.Math.Abs(deltaB) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToMuchYellow") & vbCrLf)
				End If

				If (deltaB < 0) And (System.Math.Abs(deltaB) > 1) Then
					Protocol.Append(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLessYellow") & vbCrLf)
				End If
				'------

				If (Not HunterC(0) = 0 And Not ColorRefValues(32) = 0) Then
					' dEab with its propagated error fE is written only when neither the sample
					' chroma nor the reference chroma is 0; otherwise dashes are written and the
					' label shows "dEab= -".
					If (ColorMode > 1) Then
						Protocol.Append("dC : " & MyParent.SFN(deltaC) & " ; dh : " & MyParent.SFN(deltaH) & "° ;  ")
						Protocol.Append("dH  : " & dHH.ToString(CI) & " ;")
					End If
					ErrorString = MyParent.GetError(fE)
					Protocol.Append("  dEab  : " & MyParent.SFN(dE) & " " & ErrorString & vbCrLf)

					lblErgebnis1.Text = "dEab= " & (MyParent.SFN(dE))

				Else
					Protocol.Append("dC :  -  ; dh : - " & dH.ToString(CI) & " ;   ")
					Protocol.Append("dH :  -  ; dEab :  - " & vbCrLf)

					lblErgebnis1.Text = "dEab= -"
				End If
			End If

			Protocol.Append(vbCrLf)

			'}} *******************************************************************************************
		Catch ex As Exception
			' The message carries Dif for context; the protocol text built so far is still
			' returned below.
			WriteError("clsFarbe_Tools, Function GetHunter_Report, Dif = " & Dif.ToString(CI), ex)
		End Try

		' Runs after the Try block as well as after a caught exception, so the form goes back to
		' its own language in both cases.
		MyParent.SetFormLanguage()
		Return Protocol.ToString
	End Function
	
	''' <summary>
	''' Reports beer colour as EBC and ASBC; Dif = 0 writes one measurement, and any other value is
	''' treated as a difference of measurement 1 against measurement 0.
	''' </summary>
	Private Function GetBier_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String
		Dim Protocol As New System.Text.StringBuilder(500)
		Dim ErrorString As String = String.Empty
		
		Try
			'{{ Vorbereitungen **************************************************************
			If (Not HeaderIsWritten(8)(ColorMode)) Then
				MyParent.SetProtocolLanguage()
				' The header follows the same once-per-ColorMode rule as Hunter, using the
				' HeaderIsWritten(8) flags.
				Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "Bierfarbe") & " ")
				Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " EBC MEBAK 2.13.2" & vbCrLf)
				HeaderIsWritten(8)(ColorMode) = True
			End If
			MyParent.SetProtocolLanguage()
			
			If (Dif = 0) Then
				ErrorString = MyParent.GetError(dEBC(0))
				Protocol.Append("EBC : " & EBC(0).ToString(CI) & " (" & ErrorString & ") ;  ")

				ErrorString = MyParent.GetError(dASBC(0))
				Protocol.Append("ASBC : " & MyParent.SFN(ASBC(0)) & " (" & ErrorString & ")" & vbCrLf)
				
				'{{ Export:
				If Not ExportRowIsSet Then
					' The single-measurement export holds the EBC value alone, without ASBC.
					SaveExportDataset(EBC(0).ToString(CI), "EBC")
				End If
				'}}
				
				If (lstFarbmessung.SelectedIndex = 12) Then
					' The label is touched only while lstFarbmessung has index 12 selected, so
					' with any other selection it keeps its current text.
					Me.lblErgebnis1.Text = "EBC=" & EBC(0).ToString(CI) & " ;  "
					Me.lblErgebnis1.Text &= "ASBC=" & ASBC(0).ToString(CI)
				End If
			Else 'alte Messung abziehen (Delta)
				ErrorString = MyParent.GetError(dEBC(0))
				Protocol.Append("EBC(0): " & MyParent.SFN(EBC(0)) & " (" & ErrorString & ") ;  ")
				
				ErrorString = MyParent.GetError(dASBC(0))
				Protocol.Append("ASBC(0) : " & MyParent.SFN(ASBC(0)) & " (" & ErrorString & ")" & vbCrLf)
				
				'{{ Export:
				If Not ExportRowIsSet Then
					' In difference mode the exported value is the EBC of measurement 1, not the
					' difference.
					SaveExportDataset(EBC(1).ToString(CI), "EBC")
				End If
				'}}
				
				'Delta-Messung Bier:
				ErrorString = MyParent.GetError(dEBC(1))
				Protocol.Append("EBC(1): " & MyParent.SFN(EBC(1)) & " (" & ErrorString & ") ;  ")
				
				ErrorString = MyParent.GetError(dASBC(1))
				Protocol.Append("ASBC(1) : " & MyParent.SFN(ASBC(1)) & " (" & ErrorString & vbCrLf)
				
				' FehlerStellen is set to 2 just before the difference lines get their error
				' strings.
				MyParent._Messungen.FehlerStellen = 2
				
				ErrorString = MyParent.GetError(dEBC(1))
				' The difference is EBC(1) minus EBC(0), e.g. 8 and 10.5 give 2.5, and it is shown
				' with the error of measurement 1 alone.
				Protocol.Append("dEBC : " & MyParent.SFN(EBC(1) - EBC(0)) & " " & ErrorString & " ;  ")
				
				ErrorString = MyParent.GetError(dASBC(1))
				Protocol.Append("dASBC : " & MyParent.SFN(ASBC(1) - ASBC(0)) & " " & ErrorString & vbCrLf)
				
				If (lstFarbmessung.SelectedIndex = 12) Then
					Me.lblErgebnis1.Text = "dEBC=" & MyParent.SFN(EBC(1) - EBC(0)) & " ;  "
					Me.lblErgebnis1.Text &= "dASBC=" & MyParent.SFN(ASBC(1) - ASBC(0))
				End If
			End If
			
			'{{ Cuvettenbezeichnung
			If (FirstCuvette <> "10") Then
				' The cuvette note is added whenever FirstCuvette holds any string other than
				' "10".
				Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "BierCuvette"))
			End If
			'}}
			
			Protocol.Append(vbCrLf)
			
			'}} ***************************************************************************
		Catch ex As Exception
			WriteError("clsFarbe_Tools, Function GetBier_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		
		MyParent.SetFormLanguage()
		Return Protocol.ToString
	End Function 'GetBier_Report
	
	''' <summary>
	''' Reports the Gardner colour number for one measurement or, with Dif other than 0, for two
	''' measurements and their difference dG; unlike the other reports, the header is written on
	''' every call.
	''' </summary>
	Private Function GetGardner_Report(ByVal Dif As Integer) As String
		Dim Protocol As New System.Text.StringBuilder(1000)
		Dim GardnerFehlerInfo As New System.Text.StringBuilder(200)
		Dim GardnerRichtungsInfo As String
		
		Try
			'{{ Vorbereitungen ****************************************************************************
			MyParent.SetProtocolLanguage()
			MyParent.SetProtocolLanguage()
			Protocol.Append("Gardner " & MyParent._lang.GetLangVal("frmFarbe", "Farbzahl") & " ")
			Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " EN ISO 4630-2, ASTM D1544/D6166" & vbCrLf)
			
			GardnerRichtungsInfo = String.Empty
			' A non-zero Gardnerabweichung for this Dif adds a deviation note with the allowed
			' value; GardnerRichtung 1 adds ZuHell and -1 adds ZuDunkel, and the direction text is
			' also kept in GardnerRichtungsInfo for the label.
			If (Gardnerabweichung(Dif) <> 0) Then
				GardnerFehlerInfo.Append("; Y - Y(EN ISO) : " & Gardnerabweichung(Dif).ToString(CI) & ", " & MyParent._lang.GetLangVal("frmFarbe", "erlaubt") & " " & ErlaubteAbweichung(Dif))
				
				If (GardnerRichtung(Dif) = 1) Then
					GardnerFehlerInfo.Append(" (" & MyParent._lang.GetLangVal("frmFarbe", "ZuHell") & ")")
					GardnerRichtungsInfo = " (" & MyParent._lang.GetLangVal("frmFarbe", "ZuHell") & ")"
				End If
				
				If (GardnerRichtung(Dif) = -1) Then
					GardnerFehlerInfo.Append(" (" & MyParent._lang.GetLangVal("frmFarbe", "ZuDunkel") & ")")
					GardnerRichtungsInfo = " (" & MyParent._lang.GetLangVal("frmFarbe", "ZuDunkel") & ")"
				End If
				GardnerFehlerInfo.Append(vbCrLf & MyParent._lang.GetLangVal("frmFarbe", "NoGardner"))
			End If
			
			If (Dif = 0) Then 'Farbe, nicht Differenz
				' The valid range is 1 to 18 inclusive, e.g. 0.6 is written as "G < 1, (~0.6)" and
				' 19.2 as "G > 18"; out-of-range values are exported whatever the list selection,
				' in-range ones only while index 6 is selected.
				If ((GardnerFarbzahl(0) < 1) Or (GardnerFarbzahl(0) > 18)) Then
					' A line break goes in first only when a deviation note already fills the info
					' buffer.
					If (GardnerFehlerInfo.Length > 0) Then GardnerFehlerInfo.Append(vbCrLf)
					If (GardnerFarbzahl(0) < 1) Then
						GardnerFehlerInfo.Append("G < 1, (~" & GardnerFarbzahl(0).ToString(CI) & ")")
						If Not ExportRowIsSet Then
							SaveExportDataset("G < 1, (~" & GardnerFarbzahl(0).ToString(CI) & ")", "Gardner")
						End If
					Else
						GardnerFehlerInfo.Append("G > 18")
						If Not ExportRowIsSet Then
							SaveExportDataset("G > 18", "Gardner")
						End If
					End If
					
					Protocol.Append(vbCrLf & "G : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange"))
					If (lstFarbmessung.SelectedIndex = 6) Then
						If (GardnerFarbzahl(0) < 1) Then
							Me.lblErgebnis1.Text = "G < 1, (~" & GardnerFarbzahl(0).ToString(CI) & ") " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange")
						Else
							Me.lblErgebnis1.Text = "G > 18" & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange")
						End If
						If (GardnerRichtungsInfo <> String.Empty) Then lblErgebnis1.Text = lblErgebnis1.Text & GardnerRichtungsInfo
					End If
				Else
					Protocol.Append("G = " & GardnerFarbzahl(0).ToString(CI))
					' The ± error is shown only when GardnerFehler is positive; zero or negative
					' values leave it out.
					If (GardnerFehler(0) > 0) Then
						Protocol.Append(" (±" & GardnerFehler(0).ToString(CI) & ")")
					End If
					
					If (lstFarbmessung.SelectedIndex = 6) Then
						Me.lblErgebnis1.Text = "G = " & GardnerFarbzahl(0).ToString(CI)
						If (GardnerFehler(0) > 0) Then
							Me.lblErgebnis1.Text = Me.lblErgebnis1.Text & " (±" & GardnerFehler(0).ToString(CI) & ")"
						End If
						If Not ExportRowIsSet Then
							SaveExportDataset(GardnerFarbzahl(0).ToString(CI), "Gardner")
						End If
						If (GardnerRichtungsInfo <> String.Empty) Then lblErgebnis1.Text = lblErgebnis1.Text & GardnerRichtungsInfo
					End If
				End If
			Else
				' Both measurements are range-checked separately, but only measurement 1 is
				' exported, whether in range or not.
				If ((GardnerFarbzahl(0) < 1) Or (GardnerFarbzahl(0) > 18)) Then
					If (GardnerFehlerInfo.Length > 0) Then GardnerFehlerInfo.Append("; ")
					If (GardnerFarbzahl(0) < 1) Then
						GardnerFehlerInfo.Append("G(0) < 1, (~" & GardnerFarbzahl(0).ToString(CI) & ")")
					Else
						GardnerFehlerInfo.Append("G(0) > 18")
					End If
					Protocol.Append(vbCrLf & "G(0) : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange"))
				Else
					Protocol.Append(vbCrLf & "G(0) : " & GardnerFarbzahl(0).ToString(CI) & vbCrLf)
					If (GardnerFehler(0) > 0) Then
						Protocol.Append(" (±" & GardnerFehler(0).ToString(CI) & ")")
					End If
					Protocol.Append(vbCrLf)
				End If
				If ((GardnerFarbzahl(1) < 1) Or (GardnerFarbzahl(1) > 18)) Then
					If (GardnerFarbzahl(1) < 1) Then
						GardnerFehlerInfo.Append(vbCrLf & "G(1) < 1, (~" & GardnerFarbzahl(1).ToString(CI) & ")")
						If Not ExportRowIsSet Then
							SaveExportDataset("G < 1, (~" & GardnerFarbzahl(1).ToString(CI) & ")", "Gardner")
						End If
					Else
						GardnerFehlerInfo.Append(vbCrLf & "G(1) > 18")
						If Not ExportRowIsSet Then
							SaveExportDataset("G > 18", "Gardner")
						End If
					End If
					Protocol.Append(vbCrLf & "G(1) : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange"))
				Else
					Protocol.Append("G(1) : " & GardnerFarbzahl(1).ToString(CI) & vbCrLf)
					If (GardnerFehler(1) > 0) Then
						Protocol.Append(" (±" & GardnerFehler(1).ToString(CI) & ")")
					End If
					If Not ExportRowIsSet Then
						SaveExportDataset(GardnerFarbzahl(1).ToString(CI), "Gardner")
					End If
				End If
				' dG is written only when both numbers lie in 1 to 18, e.g. 5 and 7.5 give 2.5;
				' the bracketed error is the sum of both errors and appears only when both are
				' positive.
				If ((GardnerFarbzahl(1) >= 1) And (GardnerFarbzahl(1) <= 18)) And ((GardnerFarbzahl(0) >= 1) And (GardnerFarbzahl(0) <= 18)) Then
					Protocol.Append("dG : " & (GardnerFarbzahl(1) - GardnerFarbzahl(0)).ToString(CI) & vbCrLf)
					If (GardnerFehler(0) > 0) And (GardnerFehler(1) > 0) Then
						Protocol.Append(" (" & (GardnerFehler(1) + GardnerFehler(0)).ToString(CI) & ")")
					End If
					If (lstFarbmessung.SelectedIndex = 6) Then
						Me.lblErgebnis1.Text = "dG = " & (GardnerFarbzahl(1) - GardnerFarbzahl(0)).ToString(CI)
						If (GardnerFehler(0) > 0) And (GardnerFehler(1) > 0) Then
							Me.lblErgebnis1.Text = Me.lblErgebnis1.Text & " (" & (GardnerFehler(1) + GardnerFehler(0)).ToString(CI) & ")"
						End If
					End If
				Else
					' When a value is out of range, the dG line is added to the protocol only
					' while index 6 is selected.
					If (lstFarbmessung.SelectedIndex = 6) Then
						Protocol.Append(vbCrLf & "dG : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange"))
						Me.lblErgebnis1.Text = "dG : " & MyParent._lang.GetLangVal("frmFarbe", "OutOfRange")
					End If
				End If
			End If
			
			'{{ Zusatz
			If (GardnerFehlerInfo.Length > 0) Then
				' The collected deviation and range notes follow the values, so the protocol lists
				' the numbers first and the remarks after them.
				Protocol.Append(GardnerFehlerInfo.ToString)
			End If
			'}}
			
			'{{ Cuvettenbezeichnung
			If (FirstCuvette <> "10") Then
				' Unlike the beer report, the Gardner cuvette note starts on its own line.
				Protocol.Append(vbCrLf)
				Protocol.Append(MyParent._lang.GetLangVal("frmFarbe", "GardnerCuvette"))
			End If
			'}}
			
			Protocol.Append(vbCrLf)
			
			'}} *******************************************************************************************
		Catch ex As Exception
			' Logged with Dif like the other reports, and the partial protocol is still returned.
			WriteError("clsFarbe_Tools, Function GetGardner_Report, Dif = " & Dif.ToString(CI), ex)
		End Try
		
		MyParent.SetFormLanguage()
		Return Protocol.ToString
	End Function 'GetGardner_Report
End Class
