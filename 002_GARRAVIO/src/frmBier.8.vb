' Switches the photometer form between its test methods and runs measurements for a queued sample
' list. Choosing a list entry first resets the shared counters and every optional control. It then
' sets the method reference, wavelength, cuvette length and visible inputs for that entry, loads
' stored standards for some methods, and calls a matching Draw routine. RunSampleList copies each
' row of ListTable into txtProbe, Verdünnungsfaktor and StandardMeasurement and fires cmdOK_Click
' for it. SaveExportDataset turns a result into an export row for OnlineFenster. Most handlers do
' nothing until IsActivated, and some also LoadIsReady, is True.
Imports System.Media
Partial Friend Class frmBier
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Resets first and then lets each case switch on only what its method needs, so no control
	''' from the previous test stays visible.
	''' </summary>
	Private Sub lstTest_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
		Dim CIE As String = MyParent._lang.GetLangVal("frmFarbe", "CIE According")
		Try
			' Restarting both counters means repetition numbering begins again for every newly
			' chosen test; SaveExportDataset writes TestZähler into the export row.
			TestZähler = 0
			IodCounter = 0
			chk50mm.Visible = False
			lbl40mm.Visible = False
			' chk50mm is set before the Select, and each case then assigns txtKüvette, so the
			' case's cuvette text wins over any text written by chk50mm_CheckedChanged.
			chk50mm.Checked = True
			lblEx11.Text = String.Empty
			lblEx12.Text = String.Empty
			lblEx21.Text = String.Empty
			lblEx22.Text = String.Empty
			lblEx31.Text = String.Empty
			lblEx32.Text = String.Empty
			lblEx41.Text = String.Empty
			lblEx42.Text = String.Empty
			lblEx11.Visible = True
			lblEx12.Visible = True
			lblEx21.Visible = False
			lblEx22.Visible = False
			lblEx31.Visible = False
			lblEx32.Visible = False
			lblEx41.Visible = False
			lblEx42.Visible = False
			lblFaktor.Visible = False
			txtFaktor.Visible = False
			rbtBier.Visible = False
			chkKorrekturwert.Visible = False
			rbtWuerze.Visible = False
			txtVolumen.Visible = False
			rdbASBC.Visible = False
			rdbEBC.Visible = False
			lblVolumen.Visible = False
			chkSave.Visible = False
			' Case numbers are tied to the item order of lstTest; reordering items also affects
			' the index list in Check_UV_Photometer. A SelectedIndex of -1 matches no case,
			' leaving only the reset.
			Select Case lstTest.SelectedIndex
				Case 0
					Label2.Text = CIE & " MEBAK 2002, 2.18.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(360nm) :"

					txtKüvette.Text = "10 mm"
					lblWellenlänge.Text = "360 nm"
					DrawAlpha()
				Case 1
					Label2.Text = CIE & " MEBAK 2002, 2.17.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(550nm) :"
					lblWellenlänge.Text = "550 nm"

					txtKüvette.Text = "10 mm"
					DrawAnthocyanogene()
				Case 2
					Label2.Text = CIE & " MEBAK 2002, 2.13.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(430nm) :"
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					lblWellenlänge.Text = "430 nm"

					txtKüvette.Text = "10 mm"
					rdbASBC.Visible = True
					rdbEBC.Visible = True
					' Checking rdbEBC can run rdbEBC_CheckedChanged, but lblErgebnis is cleared
					' again after the Select.
					rdbEBC.Checked = True
					DrawFarbe()
				Case 3
					Label2.Text = CIE & " MEBAK 2002, 2.18.1"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(275nm) :"
					rbtBier.Visible = True
					' The rbtWuerze handler only changes SelectedIndex when it differs from 3, so
					' setting it here does not re-enter this method.
					rbtWuerze.Checked = True
					rbtWuerze.Visible = True
					lblWellenlänge.Text = "275 nm"
					txtKüvette.Text = "10 mm"
					DrawBitter()
				Case 4
					Label2.Text = CIE & " MEBAK 2002, 2.18.1"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(275nm) :"
					' rbtBier_CheckedChanged skips its index change because the index is already
					' 4.
					rbtBier.Checked = True
					rbtBier.Visible = True
					rbtWuerze.Visible = True
					lblWellenlänge.Text = "275 nm"
					txtKüvette.Text = "10 mm"
					DrawBitter()
				Case 5
					Label2.Text = CIE & " MEBAK 2002, 3.7.2.1"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(450nm) :"
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					lblWellenlänge.Text = "450 nm"
					txtKüvette.Text = "10 mm"
					DrawKarotine()
				Case 6
					Label2.Text = CIE & " MEBAK 2002, 3.7.2.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(450nm) :"
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					lblWellenlänge.Text = "450 nm"
					txtKüvette.Text = "10 mm"
					DrawKarotine()
				Case 7
					Label2.Text = CIE & " MEBAK 2002, 2.17.1"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(600nm) :"
					lblWellenlänge.Text = "600 nm"
					txtKüvette.Text = "10 mm"
					DrawPolyphenole()
				Case 8
					Label2.Text = CIE & " MEBAK 2002, 2.29.4"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(445nm) :"
					lblWellenlänge.Text = "445 nm"
					txtKüvette.Text = "10 mm"
					DrawKupfer()
				Case 9
					Label2.Text = CIE & " MEBAK 2002, 2.29.6"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(530nm) :"
					lblWellenlänge.Text = "530 nm"
					txtKüvette.Text = "10 mm"
					DrawNickel()
				Case 10
					Label2.Text = CIE & " MEBAK 2002, 2.4"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(448nm) :"
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(448nm) :"
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblEx31.Visible = False
					lblEx32.Visible = True
					lblEx41.Visible = False
					lblEx42.Visible = True
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					lblWellenlänge.Text = "448 nm"
					txtKüvette.Text = "10 mm"
					DrawThio()
				Case 11
					Label2.Text = CIE & " MEBAK 2002, 2.23"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(335nm) :"
					lblWellenlänge.Text = "335 nm"
					txtKüvette.Text = "20 mm"
					DrawDiketone()
				Case 12
					Label2.Text = CIE & " MEBAK 2002, 3.11.4"
					lblEx11.Text = "delta " & Estr & "(314nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(314nm) :"
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					chkSave.Visible = True
					' The standards must be loaded before Cyclamat is read below; chkSave stays
					' disabled unless the loaded entry Cyclamat(3)(1) is non-zero.
					LoadCyclamatStandards()
					chkSave.Enabled = False
					txtKüvette.Text = "10 mm"
					lblWellenlänge.Text = "314 nm"
					If Cyclamat(3)(1) <> 0 Then
						chkSave.Enabled = True
					End If
					DrawCyclamat()
				Case 13
					Label2.Text = CIE & " MEBAK 2002, 2.29.3"
					lblEx11.Text = "delta " & Estr & "(560nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(560nm) :"
					lblEx22.Text = String.Empty
					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					txtVolumen.Visible = True
					lblVolumen.Visible = True
					chkSave.Visible = True
					chkSave.Enabled = False
					LoadEisenStandards()
					txtKüvette.Text = "40 mm"
					lblWellenlänge.Text = "560 nm"
					' Same rule as the other standard-based tests: saving is only offered once
					' Eisen(1)(1) holds a non-zero value.
					If Eisen(1)(1) <> 0 Then
						chkSave.Enabled = True
					End If
					DrawEisen()
				Case 14
					Label2.Text = CIE & " MEBAK 2002, 2.8.4.1"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(570nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(570nm) :"
					lblEx22.Text = String.Empty
					lblEx31.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(570nm) :"
					lblEx32.Text = String.Empty
					lblEx41.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(570nm) :"
					lblEx42.Text = String.Empty

					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblEx31.Visible = True
					lblEx32.Visible = True
					lblEx41.Visible = True
					lblEx42.Visible = True
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					chkSave.Visible = True
					chkSave.Enabled = False
					chkKorrekturwert.Visible = True
					LoadFANStandards()

					txtKüvette.Text = "10 mm"
					lblWellenlänge.Text = "570 nm"
					' FAN(1) is read only after LoadFANStandards has filled it.
					If FAN(1) <> 0 Then
						chkSave.Enabled = True
					End If
					DrawFAN()
				Case 15
					Label2.Text = CIE & " MEBAK 2002, 3.7.2.3"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(450nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(550nm) :"
					lblEx22.Text = String.Empty
					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblWellenlänge.Text = "450 nm"
					txtKüvette.Text = "10 mm"
					DrawWeser()
				Case 16
					Label2.Text = CIE & " MEBAK 2002, 2.18.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(255nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(360nm) :"
					lblEx22.Text = String.Empty
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblWellenlänge.Text = "255 nm"
					txtKüvette.Text = "10 mm"
					DrawIsoAlpha()
				Case 17
					Label2.Text = CIE & " MEBAK 2002, 2.29.5"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(435nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(435nm) :"
					lblEx22.Text = String.Empty
					lblEx31.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(435nm) :"
					lblEx32.Text = String.Empty
					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblEx31.Visible = True
					lblEx32.Visible = True
					chkSave.Visible = True
					chkSave.Enabled = False
					LoadKupferStandards()
					txtKüvette.Text = "10 mm"
					lblWellenlänge.Text = "435 nm"
					' Kupfer(3)(1) decides whether chkSave is enabled for this test.
					If Kupfer(3)(1) <> 0 Then
						chkSave.Enabled = True
					End If
					DrawKupfer2()
				Case 18
					Label2.Text = CIE & " MEBAK 2002, 2.3.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(578nm) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(578nm) :"
					lblEx22.Text = String.Empty
					lblEx31.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(578nm) :"
					lblEx32.Text = String.Empty
					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblEx31.Visible = True
					lblEx32.Visible = True
					' chk50mm is shown only for this test. It is already True from the reset, so
					' no CheckedChanged event fires, and txtKüvette is set directly on the next
					' lines.
					chk50mm.Visible = True
					lbl40mm.Visible = True
					chk50mm.Checked = True
					txtKüvette.Text = "50 mm"
					lblWellenlänge.Text = "578 nm"
					DrawIodprobe()
				Case 19
					Label2.Text = CIE & " MEBAK 2002, 2.11"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(Std.) :"
					lblEx12.Text = String.Empty
					lblEx21.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(Smp.) :"
					lblEx22.Text = String.Empty
					lblEx11.Visible = True
					lblEx12.Visible = True
					lblEx21.Visible = True
					lblEx22.Visible = True
					lblFaktor.Visible = True
					txtFaktor.Visible = True
					chkSave.Visible = True
					chkSave.Enabled = False
					LoadKohleStandards()
					txtKüvette.Text = "10 mm"
					lblWellenlänge.Text = "625 nm"
					' Kohle(1) must be non-zero for chkSave to be enabled.
					If Kohle(1) <> 0 Then
						chkSave.Enabled = True
					End If
					DrawKohlenhydrate()
				Case 20
					Label2.Text = CIE & " MEBAK 2002, 2.18.2"
					lblEx11.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & "(360nm) :"

					txtKüvette.Text = "14 mm"
					lblWellenlänge.Text = "860 nm / <90°"
					DrawTurbidity()
			End Select
			' Cleared on every selection change, including a change to no selection.
			NullIsMeasured = False
			If lstTest.SelectedIndex > -1 Then
				' Drops the first six characters of the item text, the same split
				' SaveExportDataset uses. An item shorter than six characters throws and is logged
				' by the Catch.
				lblTestname.Text = lstTest.Text.Substring(6)
			Else
				lblTestname.Text = String.Empty
			End If
			lblErgebnis.Text = String.Empty
			' SetControlWindow is only called when the selected text is not blank.
			If lstTest.Text.Trim <> String.Empty Then
				MyParent.SetControlWindow(lstTest)
			End If
		Catch ex As Exception
			WriteError("Sub lstTest_SelectedIndexChanged", ex)
		End Try
	End Sub

	''' <summary>
	''' Stops the barcode function and then checks _Com1.Status. The method returns nothing, so a
	''' False status is only reported to the user through the error box.
	''' </summary>
	Private Sub PrepareMeasurement()
		Dim ValueOutput As String

		Try
			ValueOutput = MyParent._Com1.StopBarCode()
			If MyParent._Com1.Status = False Then
				ValueOutput = MyParent._lang.GetLangVal("General", "PhotometerError")
				MessageBox.Show(ValueOutput, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		Catch ex As Exception
			WriteError("Sub PrepareMeasurement", ex)
		End Try
	End Sub

	''' <summary>
	''' Putting the caret at the end, scrolling to it and then deselecting keeps the newest report
	''' text in view without highlighting anything.
	''' </summary>
	Private Sub ActualizeReport()
		Try
			txtErgebnis.Focus()
			txtErgebnis.SelectionStart = txtErgebnis.TextLength
			txtErgebnis.ScrollToCaret()
			txtErgebnis.DeselectAll()
		Catch ex As Exception
			WriteError("Sub ActualizeReport", ex)
		End Try
	End Sub

	''' <summary>
	''' Enter in the sample field takes the same path as the OK button; the KeyEventArgs is passed
	''' on as plain EventArgs.
	''' </summary>
	Private Sub txtProbe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProbe.KeyUp
		If e.KeyCode = Keys.Enter Then
			cmdOK_Click(sender, e)
		End If
	End Sub

	''' <summary>
	''' If the device reports a cuvette length, a cuvette is still inserted, so the user is told to
	''' remove it and the device is then made to wait. Any other reply, including an empty one, does
	''' nothing.
	''' </summary>
	Private Sub CheckCuvette()
		Dim Message As String
		Try
			If MyParent._Com1 IsNot Nothing Then
				Message = MyParent._Com1.GetCuvette
				' These strings are the cuvette lengths that lstTest_SelectedIndexChanged writes
				' into txtKüvette.
				If Message = "10" Or Message = "14" Or Message = "20" Or Message = "40" Or Message = "50" Then
					SystemSounds.Hand.Play()
					Message = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
					MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
					Message = MyParent._Com1.WaitForCuvette(True, False)
				End If
			End If
		Catch ex As Exception
			WriteError("Sub CheckCuvette", ex)
		End Try
	End Sub

	Private Sub SaveExportDataset(ByVal Value As String, ByVal Unit As String, ByVal MyVerdünnung As String)
		' Nothing is exported without a selected test or before the current test has been
		' measured.
		If lstTest.Text = String.Empty Then Exit Sub
		If Not TestIsMeasured Then Exit Sub

		Dim ValueOutput As String
		Dim ValueNumber As Double = 0

		ValueOutput = String.Empty
		' Val only accepts a period as the decimal separator, so "1,25" becomes "1.25" and parses
		' to 1.25.
		Value = Value.Replace(",", ".")
		Try
			'Trennung nach Wert und Kennzeichen
			If Value.IndexOf("<", StringComparison.Ordinal) > -1 Or Value.IndexOf(">", StringComparison.Ordinal) > -1 Or Val(Value) < 0 Then
				ValueOutput = Value
				ValueNumber = 0
				Decimals = 1
			Else
				ValueOutput = String.Empty
				ValueNumber = Val(Value)
				' Plain numbers keep their value, and their decimal count comes from GetDecimals.
				Decimals = MyParent.GetDecimals(Value)
			End If

			' The sample text follows any flag text, separated by a comma: "<0.5" and sample "A1"
			' give "<0.5, A1".
			If txtProbe.Text <> String.Empty Then
				If ValueOutput <> String.Empty Then
					ValueOutput &= ", "
				End If
				ValueOutput &= txtProbe.Text
			End If

			ExportRow = ExportTable.NewRow 'neue Zeile initialisieren

			' The first three characters of the item text are the method ID and everything from
			' the seventh on is the name, so items must be at least six characters long.
			ExportRow(0) = lstTest.Text.Substring(0, 3) '3-stellige Methoden-ID
			ExportRow(1) = lstTest.Text.Substring(6).Trim 'Methodenname
			ExportRow(2) = MyParent._lang.GetLangVal("XML_Photometer", "Ort")     'Standort
			Dim CreationDate() As String = MyParent.GetCreationDate(False, True)
			' Any "#" characters are removed from the first element returned by GetCreationDate
			' before it is stored as the analysis date.
			CreationDate(0) = CreationDate(0).Replace("#", String.Empty)
			ExportRow(3) = CreationDate(0) 'Analysendatum
			ExportRow(4) = MyParent.Get_Time_String 'Analysenzeit
			ExportRow(5) = TestZähler 'Messwiederholung
			ExportRow(6) = ValueNumber 'Messwert
			ExportRow(7) = Unit 'Masseinheit
			ExportRow(8) = ValueOutput 'Probenkennung
			' A positive Verdünnungsfaktor, set per row by RunSampleList, takes precedence over
			' the dilution passed in by the caller.
			If Verdünnungsfaktor > 0 Then
				ExportRow(9) = Verdünnungsfaktor.ToString(CI)
			Else
				ExportRow(9) = MyVerdünnung 'Verdünnung
			End If
			ExportRow(10) = MyParent._MN_User.User_Name 'Benutzername
			ExportRow(11) = MyParent._Geraet.LetzteSeriennummer
			ExportRow(12) = Decimals 'Kommastellen
			ExportRow(13) = True

			' Columns 14, 15 and 18 to 20 are not assigned here and keep the DataTable's defaults.
			ExportRow(16) = String.Empty

			ExportRow(17) = String.Empty

			ExportRow(21) = False  'Flag XML-Export

			' The finished row is handed to OnlineFenster, and the field is then cleared so that
			' no later call reuses it.
			OnlineFenster.Set_Test_Table(ExportRow)
			ExportRow = Nothing 'Speicher freigeben

		Catch ex As Exception
			WriteError("Sub SaveExportDataset, Value = " & Value & ", Unit = " & Unit & ", MyVerdünnung = " & MyVerdünnung, ex)
		End Try
	End Sub

	''' <summary>
	''' Measures the queued samples in row order and afterwards deletes only the rows that were
	''' measured, so any unmeasured rows remain queued.
	''' </summary>
	Private Sub RunSampleList()
		Dim row As DataRow
		Dim ReadyMemory() As Boolean
		Dim i As Integer
		Dim j As Integer
		Try
			ReDim ReadyMemory(ListTable.Rows.Count - 1)
			For i = 0 To ListTable.Rows.Count - 1
				ReadyMemory(i) = False
			Next
			' DoEvents keeps the form responsive between samples, so that abort and the list
			' checkbox can change during the run.
			For i = 0 To ListTable.Rows.Count - 1 'die Anzahl an Proben ermitteln
				System.Windows.Forms.Application.DoEvents()
				' Cleared for every row so that the nominal value and tolerance of an earlier
				' standard row never carry over to a normal sample.
				StandardMeasurement.NominalValue = 0
				StandardMeasurement.Tolerance = 0

				txtProbe.Text = ListTable.Rows(i).Item(1).ToString
				Verdünnungsfaktor = CInt(ListTable.Rows(i).Item(2))
				' Column 4 marks a standard row; only then are columns 5 and 6 read as nominal
				' value and tolerance.
				If CInt(ListTable.Rows(i).Item(4)) <> 0 Then
					StandardMeasurement.NominalValue = CDbl(ListTable.Rows(i).Item(5))
					StandardMeasurement.Tolerance = CDbl(ListTable.Rows(i).Item(6))
				End If

				If ListTable.Rows(i).Item(3).ToString <> String.Empty Then
					' Column 3 is appended to the sample name, so "S1" and "B" give "S1 / B".
					txtProbe.Text &= " / " & ListTable.Rows(i).Item(3).ToString
				End If
				'Aktuelle Messung starten
				cmdOK_Click(New Object, New System.EventArgs)
				System.Windows.Forms.Application.DoEvents()
				' An abort, or a sample that ends unmeasured, stops the loop; a row is only marked
				' done when TestIsMeasured is True.
				If MyParent._Software.Abbrechen = True Then Exit For
				If TestIsMeasured Then
					ReadyMemory(i) = True
				Else
					Exit For
				End If
				' Unchecking the list box during a run stops the loop after the current sample.
				If Not chkUseList.Checked Then Exit For
			Next
			row = Nothing
			' Removes rows from the end so that earlier indices still line up with ReadyMemory. If
			' rows 0 and 1 are done and row 2 is not, j = 2 keeps its row, and j = 1 and j = 0
			' remove theirs.
			For j = ListTable.Rows.Count - 1 To 0 Step -1
				row = ListTable.Rows(j)
				If ReadyMemory(j) Then
					ListTable.Rows.Remove(row)
				End If
			Next
			' Unchecking can raise chkUseList_CheckedChanged, which disables cmdStop and clears
			' RunList.
			chkUseList.Checked = False
			row = Nothing
		Catch ex As Exception
			WriteError("Sub RunSampleList", ex)
		End Try
	End Sub

	''' <summary>
	''' List indices 3, 4, 11, 12 and 16 are flagged as UV tests. They are refused with an error
	''' only on a VIS connection. Every other index or connection type returns True, and an
	''' exception returns False.
	''' </summary>
	Private Function Check_UV_Photometer() As Boolean
		Dim ok As Boolean
		Dim Msg As String
		Try
			ok = True
			Select Case lstTest.SelectedIndex
				Case 3
					ok = False
				Case 4
					ok = False
				Case 11
					ok = False
				Case 12
					ok = False
				Case 16
					ok = False
			End Select
			If Not ok And MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
				Msg = MyParent._lang.GetLangVal("General", "NoUVMeasurement")
				MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			Else
				Return True
			End If
		Catch ex As Exception
			WriteError("Function Check_UV_Photometer", ex)
			Return False
		End Try
	End Function

	''' <summary>
	''' Choosing beer switches the list to index 4 first, which reruns the whole test setup. The
	''' formula is then redrawn: "BU = E", a subscript "275" drawn 5 pixels lower, and the factor.
	''' Each piece starts at the previous piece's measured width, minus 3 or 5 pixels to close the
	''' gap.
	''' </summary>
	Private Sub rbtBier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtBier.CheckedChanged
		Dim stxt As String
		Dim x, y As Single
		Try
			If IsActivated = False Then Exit Sub
			If LoadIsReady = False Then Exit Sub
			If (rbtBier.Checked = True) And (lstTest.SelectedIndex <> 4) Then
				lstTest.SelectedIndex = 4
			End If
			btgr.Clear(Control.DefaultBackColor)
			DrawFrame()
			x = 10
			y = 30
			stxt = "BU = E"
			btgr.DrawString(stxt, font10, Brushes.Blue, x, y)
			x += btgr.MeasureString(stxt, font10).Width - 3
			stxt = "275"
			btgr.DrawString(stxt, font8, Brushes.Blue, x, y + 5)
			x += btgr.MeasureString(stxt, font8).Width - 5
			' The handler also runs when the button is unchecked, and then it draws the x 100
			' factor instead of x 50.
			If rbtBier.Checked Then
				stxt = " x 50"
			Else
				stxt = " x 100"
			End If
			btgr.DrawString(stxt, font10, Brushes.Blue, x, y)
		Catch ex As Exception
			WriteError("Sub rbtBier_CheckedChanged", ex)
		End Try
	End Sub

	Private Sub rbtWuerze_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtWuerze.CheckedChanged
		If LoadIsReady = False Then Exit Sub
		If IsActivated = False Then Exit Sub
		' Only changes the list selection; the resulting test setup does the rest.
		If (rbtWuerze.Checked = True) And (lstTest.SelectedIndex <> 3) Then
			lstTest.SelectedIndex = 3
		End If
	End Sub

	Private Sub rdbASBC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbASBC.CheckedChanged
		If LoadIsReady = False Then Exit Sub
		If IsActivated = False Then Exit Sub
		If rdbASBC.Checked = True Then
			' Shows the stored ASBC result with its second value in brackets, formatted with CI.
			lblErgebnis.Text = "ASBC : " & ErgebnisASBC.ToString(CI) & " (" & dErgebnisASBC.ToString(CI) & ")"
		End If
	End Sub

	Private Sub rdbEBC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbEBC.CheckedChanged
		If LoadIsReady = False Then Exit Sub
		If IsActivated = False Then Exit Sub
		If rdbEBC.Checked = True Then
			' Shows the stored EBC result with its second value in brackets, formatted with CI.
			lblErgebnis.Text = "EBC : " & Ergebnis.ToString(CI) & " (" & dErgebnis.ToString(CI) & ")"
		End If
	End Sub

	Private Sub chkUseList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseList.CheckedChanged
		Try
			If IsActivated = False Then Exit Sub
			If chkUseList.Checked Then
				' An empty list cannot be run: the box unchecks itself, which re-enters this
				' handler through the Else branch, and a beep is played.
				If ListTable.Rows.Count < 1 Then
					cmdStop.Enabled = False
					chkUseList.Checked = False
					RunList = False
					SystemSounds.Hand.Play()
					Exit Sub
				Else
					RunList = True
					cmdStop.Enabled = True
				End If
			Else
				cmdStop.Enabled = False
				RunList = False
			End If
		Catch ex As Exception
			WriteError("Sub chkUseList_CheckedChanged", ex)
		End Try
	End Sub

	Private Sub chkKüvettenkennung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKüvettenkennung.CheckedChanged
		Try
			If IsActivated = False Then Exit Sub
			If chkKüvettenkennung.Checked Then
				' When checked, the label is drawn in red bold; a new Font object is created on
				' every change.
				chkKüvettenkennung.ForeColor = Color.Red
				chkKüvettenkennung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
			Else
				chkKüvettenkennung.ForeColor = Color.Black
				chkKüvettenkennung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular)
			End If
		Catch ex As Exception
			WriteError("Sub chkKüvettenkennung_CheckedChanged", ex)
		End Try
	End Sub

	Private Sub chk50mm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk50mm.CheckedChanged
		Try
			If IsActivated = False Then Exit Sub
			' Checked means a 50 mm cuvette and unchecked means 40 mm, and the label colours show
			' which length is active.
			If chk50mm.Checked Then
				lbl40mm.ForeColor = Color.Black
				chk50mm.ForeColor = Color.FromArgb(30, 255, 30)
				txtKüvette.Text = "50 mm"
			Else
				lbl40mm.ForeColor = Color.Red
				chk50mm.ForeColor = Color.Navy
				txtKüvette.Text = "40 mm"
			End If
		Catch ex As Exception
			WriteError("Sub chk50mm_CheckedChanged", ex)
		End Try
	End Sub

	Private Sub txtProbe_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProbe.TextChanged
		If IsActivated = False Then Exit Sub

		' SetControlWindow is only called when the sample text is not blank.
		If txtProbe.Text.Trim <> String.Empty Then
			MyParent.SetControlWindow(txtProbe)
		End If
	End Sub

End Class
