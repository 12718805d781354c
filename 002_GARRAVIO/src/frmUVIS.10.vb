' Partial code of the main form: it refreshes the texts of its open child windows, keeps the scan
' colour valid, derives device type and feature flags from the serial number and firmware, reads
' and writes the scan favourites, and handles menu commands. Connecting runs through
' mnVerbinden_Click, which calls _Com1.FindPhotometer and then CheckPhotometerFirmware. That
' firmware check may add a status label through DisplayUV_Border and fill the Holmium values
' through GetVisHolmValues. Disconnecting in mnTrennen_Click polls the cuvette state before
' closing the port, then removes that status label again. The shared state is _Geraet, _Com1,
' StripLabel and the child-window fields, which are also read by other parts of this partial
' class.
Imports System.Text

Partial Friend Class frmUVIS
	Inherits Form

#Region "Translation"

	''' <summary>
	''' Calls Set_Text on every child window that exists and is not disposed, so its texts are
	''' rebuilt; a window that is Nothing or closed is skipped, and a new child-window field must be
	''' added here to be refreshed too.
	''' </summary>
	Private Sub SetWindowsTexts()
		Try

			If _Scan_Fenster IsNot Nothing AndAlso _Scan_Fenster.IsDisposed = False Then _Scan_Fenster.Set_Text()
			If _Nano_Anzeige_Fenster IsNot Nothing AndAlso _Nano_Anzeige_Fenster.IsDisposed = False Then _Nano_Anzeige_Fenster.Set_Text()
			If OnlineFenster IsNot Nothing AndAlso OnlineFenster.IsDisposed = False Then OnlineFenster.Set_Text()
			If StatistikFenster IsNot Nothing AndAlso StatistikFenster.IsDisposed = False Then StatistikFenster.Set_Text()
			If BioFenster IsNot Nothing AndAlso BioFenster.IsDisposed = False Then BioFenster.Set_Text()
			If BerichtFenster IsNot Nothing AndAlso BerichtFenster.IsDisposed = False Then BerichtFenster.Set_Text()
			If ExperimentFenster IsNot Nothing AndAlso ExperimentFenster.IsDisposed = False Then ExperimentFenster.Set_Text()
			If InfoFenster IsNot Nothing AndAlso InfoFenster.IsDisposed = False Then InfoFenster.Set_Text()
			If KinetikFenster IsNot Nothing AndAlso KinetikFenster.IsDisposed = False Then KinetikFenster.Set_Text()
			If SimpleKinetikFenster IsNot Nothing AndAlso SimpleKinetikFenster.IsDisposed = False Then SimpleKinetikFenster.Set_Text()
			If _Methoden_Fenster IsNot Nothing AndAlso _Methoden_Fenster.IsDisposed = False Then _Methoden_Fenster.Set_Text()
			If Anzeigefenster IsNot Nothing AndAlso Anzeigefenster.IsDisposed = False Then Anzeigefenster.Set_Text()
			If _Standard_Fenster IsNot Nothing AndAlso _Standard_Fenster.IsDisposed = False Then _Standard_Fenster.Set_Text()
			If MultiFenster IsNot Nothing AndAlso MultiFenster.IsDisposed = False Then MultiFenster.Set_Text()
			If _Farben_Fenster IsNot Nothing AndAlso _Farben_Fenster.IsDisposed = False Then _Farben_Fenster.Set_Text()
			If BierFenster IsNot Nothing AndAlso BierFenster.IsDisposed = False Then BierFenster.Set_Text()
			If LIMSFenster IsNot Nothing AndAlso LIMSFenster.IsDisposed = False Then LIMSFenster.Set_Text()
			If EnzymFenster IsNot Nothing AndAlso EnzymFenster.IsDisposed = False Then EnzymFenster.Set_Text()
			If BioScanFenster IsNot Nothing AndAlso BioScanFenster.IsDisposed = False Then BioScanFenster.Set_Text()
			If WeinScanFenster IsNot Nothing AndAlso WeinScanFenster.IsDisposed = False Then WeinScanFenster.Set_Text()
			If FirmenFenster IsNot Nothing AndAlso FirmenFenster.IsDisposed = False Then FirmenFenster.Set_Text()
			If RGBFenster IsNot Nothing AndAlso RGBFenster.IsDisposed = False Then RGBFenster.Set_Text()
			If _LOG_Fenster IsNot Nothing AndAlso _LOG_Fenster.IsDisposed = False Then _LOG_Fenster.Set_Text()
			If AdressFenster IsNot Nothing AndAlso AdressFenster.IsDisposed = False Then AdressFenster.Set_Text()
			If GUIDFenster IsNot Nothing AndAlso GUIDFenster.IsDisposed = False Then GUIDFenster.Set_Text()
			If _Wechsler_Fenster IsNot Nothing AndAlso _Wechsler_Fenster.IsDisposed = False Then _Wechsler_Fenster.Set_Text()
			If ProbenFenster IsNot Nothing AndAlso ProbenFenster.IsDisposed = False Then ProbenFenster.Set_Text()
			If Normfarbtafelfenster IsNot Nothing AndAlso Normfarbtafelfenster.IsDisposed = False Then Normfarbtafelfenster.Set_Text()
			If _IQK_Fenster IsNot Nothing AndAlso _IQK_Fenster.IsDisposed = False Then _IQK_Fenster.Set_Text()
			If AnisidinFenster IsNot Nothing AndAlso AnisidinFenster.IsDisposed = False Then AnisidinFenster.Set_Text()
			If ColaFaktorFenster IsNot Nothing AndAlso ColaFaktorFenster.IsDisposed = False Then ColaFaktorFenster.Set_Text()
			If ColaMessenFenster IsNot Nothing AndAlso ColaMessenFenster.IsDisposed = False Then ColaMessenFenster.Set_Text()

		Catch ex As Exception
			WriteError("Sub SetWindowsTexts", ex)
		End Try
	End Sub
#End Region

#Region "Scan und Messen"

	''' <summary>
	''' Falls back to Color.Red when the current scan colour matches neither an entry of Scancolor
	''' nor red itself.
	''' </summary>
	Private Sub CheckColor()
		Try
			Dim Value_Found As Boolean = False
			' Compares the A, R, G and B components instead of using Color equality, because
			' Color.Equals also compares the known-colour name, so Color.FromArgb(255, 255, 0, 0)
			' would not equal Color.Red.
			For K As Integer = 0 To Scancolor.GetUpperBound(0)
				If (_Scan_Settings.Present_Scan_Color.A = Scancolor(K).A And _Scan_Settings.Present_Scan_Color.B = Scancolor(K).B _
				  And _Scan_Settings.Present_Scan_Color.G = Scancolor(K).G And _Scan_Settings.Present_Scan_Color.R = Scancolor(K).R) Then
					Value_Found = True
				End If
			Next
			If (_Scan_Settings.Present_Scan_Color.A = Color.Red.A And _Scan_Settings.Present_Scan_Color.B = Color.Red.B _
				And _Scan_Settings.Present_Scan_Color.G = Color.Red.G And _Scan_Settings.Present_Scan_Color.R = Color.Red.R) Then
				Value_Found = True
			End If
			If Value_Found = False Then _Scan_Settings.Present_Scan_Color = Color.Red
		Catch ex As Exception
			WriteError("Sub CheckColor", ex)
		End Try
	End Sub

#End Region

#Region "Geräte Daten"

	''' <summary>
	''' Normalises the serial number, then uses its text to set ConnectionType, the minimum
	''' wavelength, the enzymatic-test flag, the menu visibility and the status labels.
	''' </summary>
	Friend Sub SetSNLabel()
		Try
			' ConnectionType is reset first and set again only by the "UV" or "NVIS" checks below,
			' so a serial with neither mark leaves it at NONE.
			_Geraet.ConnectionType = CONNECTION_TYPE.NONE

			' A four-character serial without "NUV" gets the "*NUV" prefix, e.g. "1234" becomes
			' "*NUV1234".
			If _Geraet.Seriennummer.Length = 4 And _Geraet.Seriennummer.IndexOf("NUV", 0, StringComparison.Ordinal) = -1 Then _
			 _Geraet.Seriennummer = "*NUV" + _Geraet.Seriennummer
			' A six-character serial starting with "NV" is rewritten, e.g. "NV0412" becomes
			' "NVIS0412".
			If _Geraet.Seriennummer.Length = 6 AndAlso _Geraet.Seriennummer.Substring(0, 2) = "NV" Then _
			 _Geraet.Seriennummer = "NVIS" + _Geraet.Seriennummer.Substring(2)

			' A serial containing "-" takes the restricted path: no connection type, minimum
			' wavelength 340, label "---" and no enzymatic tests; intSeriennummer is not updated
			' there.
			If _Geraet.Seriennummer.IndexOf("-", 0, StringComparison.Ordinal) > -1 Then
				mnBio.Visible = False
				_Geraet.minimaleWellenLaenge = 340
				ToolStripStatusLabel13.Text = "---"
				ToolStripStatusLabel13.Visible = True
				_Geraet.AllowEnzymaticTests = False
			Else
				_Geraet.intSeriennummer = GetIntSN()
				If _Geraet.Seriennummer.IndexOf("UV", StringComparison.Ordinal) > -1 Then
					_Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS
					_Geraet.AllowEnzymaticTests = True
				End If
				' Checked after the "UV" test, so a serial with both marks ends up as VIS.
				If _Geraet.Seriennummer.IndexOf("NVIS", StringComparison.Ordinal) > -1 Then
					_Geraet.ConnectionType = CONNECTION_TYPE.VIS
					' Only VIS devices whose numeric serial is above 355 get enzymatic tests, e.g.
					' "NVIS0412" gives 412 and allows them, while "NVIS0300" does not.
					If _Geraet.intSeriennummer > 355 Then
						_Geraet.AllowEnzymaticTests = True
					Else
						_Geraet.AllowEnzymaticTests = False
					End If
				End If
				If _Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
					_Geraet.minimaleWellenLaenge = 190
					ToolStripStatusLabel13.Text = "UV/VIS"
					mnBio.Visible = True
					mnBioScan.Visible = True
					mnEnzyme.Visible = True
					ToolStripStatusLabel21.Text = _Com1.Com1.PortName
					ToolStripStatusLabel21.Visible = True
				End If
				If _Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
					mnBio.Visible = False
					mnBioScan.Visible = False
					If _Geraet.AllowEnzymaticTests Then
						mnEnzyme.Visible = True
					Else
						mnEnzyme.Visible = False
					End If
					_Geraet.minimaleWellenLaenge = 340
					ToolStripStatusLabel13.Text = "VIS"
					ToolStripStatusLabel21.Text = _Com1.Com1.PortName
					ToolStripStatusLabel21.Visible = True
				End If

				ToolStripStatusLabel13.Visible = True
			End If

			ToolStripStatusLabel1.Text = "S/N : " & _Geraet.Seriennummer.Trim
			' Only a serial without "-" is stored as LetzteSeriennummer, so the restricted "-"
			' case never overwrites it.
			If _Geraet.Seriennummer.IndexOf("-", 0, StringComparison.Ordinal) < 0 Then _Geraet.LetzteSeriennummer = _Geraet.Seriennummer.Trim

		Catch ex As Exception
			WriteError("Sub SetSNLabel", ex)
		End Try
	End Sub

	''' <summary>
	''' Returns the digits after the marker as an integer, or -99 when there is no marker or the
	''' rest is not numeric.
	''' </summary>
	Private Function GetIntSN() As Integer
		Try
			Dim Kennung As String = String.Empty
			If _Geraet.Seriennummer.IndexOf("UV", StringComparison.Ordinal) > -1 Then Kennung = "UV"
			' "IS" replaces "UV" when both are found; "NVIS0412" has "IS" at index 2, so
			' Substring(4) gives "0412" and the result is 412.
			If _Geraet.Seriennummer.IndexOf("VIS", StringComparison.Ordinal) > -1 Then Kennung = "IS"
			If Kennung <> String.Empty Then
				Dim Index As Integer = _Geraet.Seriennummer.IndexOf(Kennung, StringComparison.Ordinal)
				If Index > -1 Then
					' For "*NUV1234", "UV" is at index 2 and Substring(4) gives 1234; a
					' non-numeric remainder makes CInt throw, which the Catch turns into -99.
					Return CInt(_Geraet.Seriennummer.Substring(Index + 2))
				Else
					Return -99
				End If
			Else
				Return -99
			End If
		Catch ex As Exception
			WriteError("Function GetIntSN", ex)
			Return -99
		End Try
	End Function

	''' <summary>
	''' All capability flags are set to True and IsIncompatible to False before the version checks,
	''' so a result from a previously connected device does not carry over.
	''' </summary>
	Private Sub CheckPhotometerFirmware()
		Try
			_Geraet.Hat40MM = True
			_Geraet.AllowSelfCalibration = True
			_Geraet.AllowTurbidity = True
			_Geraet.VisCanSetHolmWLs = True
			IstNeuesDatum = True
			_Geraet.IsIncompatible = False
			_Software.CanDelete = True
			_Geraet.HatStreulichtKalibrierung = True
			GetStreyCalibration()

			'UV Photometer
			If _Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
				' Val reads only the leading number, so "5.9" counts as 5.9 and is marked
				' incompatible for UV.
				If Val(_Geraet.PhotometerVersion) < 6 Then _Geraet.IsIncompatible = True
				DisplayUV_Border()
			End If
			'VIS Photometer
			If _Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
				GetVisHolmValues()
				' Val("3.1.1T4") yields 3.1, which is below 4, so the exact version strings below
				' are needed to clear the flag again for those builds.
				If Val(_Geraet.PhotometerVersion) < 4 Then _Geraet.IsIncompatible = True
				If _Geraet.PhotometerVersion = "3.1.1T4" Then _Geraet.IsIncompatible = False
				If _Geraet.PhotometerVersion = "3.1.1T5" Then _Geraet.IsIncompatible = False
				If _Geraet.PhotometerVersion = "3.1.1T6" Then _Geraet.IsIncompatible = False
				If _Geraet.PhotometerVersion = "3.1.1T7" Then _Geraet.IsIncompatible = False
				If _Geraet.PhotometerVersion = "3.1.1T8" Then _Geraet.IsIncompatible = False
			End If
			If _Geraet.IsIncompatible Then ShowWarnMessage()
		Catch ex As Exception
			WriteError("Sub CheckPhotometerFirmware, value = " & _Geraet.Seriennummer, ex)
		End Try
	End Sub

	''' <summary>
	''' Resets the port and searches again, and only if that search leaves ConnectionType other than
	''' NONE does it start the barcode step and close the photometer.
	''' </summary>
	Private Sub ClosePhotometer()
		Try
			_Com1.ResetCom()
			' DoEvents lets the form process pending messages between the serial steps.
			Application.DoEvents()
			_Com1.FindPhotometer()
			Application.DoEvents()
			If _Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
				_Com1.StartBarCode()
				Application.DoEvents()
				_Com1.ClosePhotometer()
			End If
		Catch ex As Exception
			WriteError("Sub ClosePhotometer", ex)
		End Try
	End Sub

	''' <summary>
	''' Leaves _dsScan_Favorites unchanged when the file does not exist.
	''' </summary>
	Private Sub LoadScanFavorites()
		Try

			If IO.File.Exists(ScanFavoritenPfad) = True Then
				_dsScan_Favorites = New DataSet
				_dsScan_Favorites.Locale = CI

				' Windows-1252 must match the encoding used by SaveScanFavorites, or stored names
				' with non-ASCII characters would not read back the same.
				_Writer.DS_Read_XML(ScanFavoritenPfad, _dsScan_Favorites, Encoding.GetEncoding("windows-1252"))
			End If

		Catch ex As Exception
			WriteError("Sub LoadScanFavorites", ex)
		End Try
	End Sub
	''' <summary>
	''' Writes only when the DataSet has exactly one table and "ScanFavorites" has rows, so an empty
	''' table leaves any existing file untouched; a differently named single table makes Tables(...)
	''' return Nothing, and the exception goes to WriteError.
	''' </summary>
	Private Sub SaveScanFavorites()
		Try
			If _dsScan_Favorites IsNot Nothing Then
				With _dsScan_Favorites
					If .Tables.Count = 1 AndAlso .Tables("ScanFavorites").Rows.Count > 0 Then
						_Writer.DS_Save_XML(ScanFavoritenPfad, _dsScan_Favorites, Encoding.GetEncoding("windows-1252"))
					End If
				End With
			End If
		Catch ex As Exception
			WriteError("Sub SaveScanFavorites", ex)
		End Try
	End Sub

	''' <summary>
	''' Replaces _dsScan_Favorites with a new, empty DataSet whose "ScanFavorites" table has the
	''' schema that the load and save code expect.
	''' </summary>
	Friend Sub Create_Scan_Favorites()
		Try
			_dsScan_Favorites = New DataSet
			_dsScan_Favorites.Locale = CI

			Using dtbScan_Favorites As New DataTable("ScanFavorites")
				dtbScan_Favorites.Locale = CI
				dtbScan_Favorites.Columns.Add("NAME", Type.GetType("System.String"))
				dtbScan_Favorites.Columns.Add("Start_Value_X", Type.GetType("System.Double"))
				dtbScan_Favorites.Columns.Add("End_Value_X", Type.GetType("System.Double"))
				dtbScan_Favorites.Columns.Add("Interval_X", Type.GetType("System.Double"))
				dtbScan_Favorites.Columns.Add("Start_Value_Y", Type.GetType("System.Double"))
				dtbScan_Favorites.Columns.Add("End_Value_Y", Type.GetType("System.Double"))
				dtbScan_Favorites.Columns.Add("Interval_Y", Type.GetType("System.Double"))

				dtbScan_Favorites.Columns.Add("Min_Width", Type.GetType("System.Int32"))
				dtbScan_Favorites.Columns.Add("Automatic_Scale_X", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Automatic_Scale_Y", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Show_Report", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Export_All_Scans", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Use_Cursor_Info", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Draw_Thick_Line", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Show_Extinction", Type.GetType("System.Boolean"))
				dtbScan_Favorites.Columns.Add("Use_Cross", Type.GetType("System.Boolean"))
				' DELETED is a per-row flag column, so rows can be marked rather than removed from
				' the table.
				dtbScan_Favorites.Columns.Add("DELETED", Type.GetType("System.Boolean"))
				_dsScan_Favorites.Tables.Add(dtbScan_Favorites)
			End Using
		Catch ex As Exception
			WriteError("Sub CreateScanFavorites", ex)
		End Try
	End Sub

	''' <summary>
	''' Adds a new status label with the text "D2 &lt; {border} nm" and keeps it in StripLabel so
	''' that mnTrennen_Click can remove it; each call adds another label, and the field holds only
	''' the latest one.
	''' </summary>
	Private Sub DisplayUV_Border()
		Try
			Dim strValue As String = "D2 < " & _Com1.GetUVBorder() & " nm"
			StripLabel = New ToolStripStatusLabel
			With StripLabel
				.Name = "tststlUVBorder"
				.BorderSides = ToolStripStatusLabelBorderSides.All
				.BorderStyle = Border3DStyle.Flat
				.Height = 19
				.Width = 40
				.Visible = True
				.Text = strValue
			End With
			StatusStrip1.Items.Add(StripLabel)
		Catch ex As Exception
			WriteError("Sub CreateScanFavorites", ex)
		End Try
	End Sub

	''' <summary>
	''' Fills the four Holmium fields from the first four entries returned by GetHolmWavelength; if
	''' the call fails or returns fewer than four values, all four are set to -99 as a marker.
	''' </summary>
	Private Sub GetVisHolmValues()
		Try
			_Vis_Ref_Test_Values = Nothing
			Dim Werte() As Double = _Com1.GetHolmWavelength()
			_Vis_Ref_Test_Values.Holmium360 = Werte(0)
			_Vis_Ref_Test_Values.Holmium453 = Werte(1)
			_Vis_Ref_Test_Values.Holmium536 = Werte(2)
			_Vis_Ref_Test_Values.Holmium637 = Werte(3)
		Catch ex As Exception
			WriteError("Sub GetVisHolmValues", ex)
			_Vis_Ref_Test_Values.Holmium360 = -99
			_Vis_Ref_Test_Values.Holmium453 = -99
			_Vis_Ref_Test_Values.Holmium536 = -99
			_Vis_Ref_Test_Values.Holmium637 = -99
		End Try
	End Sub

#End Region

#Region "Menuleiste"

	''' <summary>
	''' Resets Abbrechen, then opens a new online window only when the form is open, no
	''' _Wechsler_Fenster is alive, and CheckOpenWindow reports no frmOnline (a result above -99
	''' counts as open).
	''' </summary>
	Private Sub mnReport_Click(sender As Object, e As EventArgs) Handles mnReport.Click
		_Software.Abbrechen = False
		Try
			If _Software.FormIstGeschlossen Then Return
			If _Wechsler_Fenster IsNot Nothing AndAlso _Wechsler_Fenster.IsDisposed = False Then Return
			If CheckOpenWindow("frmOnline") > -99 Then Return
			MakeNewOnlineWindow(15, False, True, String.Empty, String.Empty, String.Empty)
		Catch ex As Exception
			WriteError("Sub mnOffline_Click", ex)
		End Try
	End Sub

	Private Sub mnDailyReport_Click(sender As Object, e As EventArgs) Handles mnDailyReport.Click
		_Software.Abbrechen = False
		Try
			If _Software.FormIstGeschlossen Then Return
			If _Wechsler_Fenster IsNot Nothing AndAlso _Wechsler_Fenster.IsDisposed = False Then Return
			' The date defaults to today in yyyy-MM-dd format; holding Ctrl while clicking opens
			' frmDatum so another day can be picked.
			Dim Datum As String = Format(DateTime.Now, "yyyy-MM-dd")
			If Control.ModifierKeys = Keys.Control Then
				Using Datumsfenster As New frmDatum()
					Datumsfenster.SetMyParent = Me
					Datumsfenster.ShowDialog()
					Datum = Format(Datumsfenster.DateTimePicker1.Value, "yyyy-MM-dd")
				End Using
			End If
			' This check runs after the date dialog, so with Ctrl held the dialog appears even
			' when an online window is already open.
			If CheckOpenWindow("frmOnline") > -99 Then Return
			MakeNewOnlineWindow(16, False, True, String.Empty, String.Empty, Datum)
		Catch ex As Exception
			WriteError("Sub mnDailyReport_Click", ex)
		End Try
	End Sub

	Private Sub mnFP100_Click(sender As Object, e As EventArgs) Handles mnFP100.Click
		' Refresh makes the wait cursor show before the possibly slow OpenWindow call.
		Application.UseWaitCursor = True
		Me.Refresh()
		OpenWindow(True, "frmFP100", 42, -99, PumpenFenster)
		Application.UseWaitCursor = False
	End Sub

	Private Sub mnEncrypt_Click(sender As Object, e As EventArgs) Handles mnEncrypt.Click
		' StaffEncrypt gets 0 here and 1 from mnDecrypt_Click, which selects the direction.
		StaffEncrypt(0)
	End Sub

	Private Sub mnDecrypt_Click(sender As Object, e As EventArgs) Handles mnDecrypt.Click
		StaffEncrypt(1)
	End Sub

	''' <summary>
	''' Handles both the menu item and the toolbar button.
	''' </summary>
	Friend Sub mnVerbinden_Click(sender As Object, e As EventArgs) Handles mnVerbinden.Click, btnConnect.Click
		Try
			Dim StrValue As String = String.Empty
			If _Software.FormIstGeschlossen Then Return
			_Com1.FindPhotometer()
			' Checked again after FindPhotometer because the search can take time, and the form
			' may be closed in the meantime.
			If _Software.FormIstGeschlossen Then Return
			If _Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
				'Erfolgreich Verbunden
				CheckPhotometerFirmware()
				mnVerbinden.Enabled = False
				btnConnect.Enabled = False
				btnTrennen.Enabled = True
				mnTrennen.Enabled = True
				ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "StatusLabel1") & " " & _Geraet.Seriennummer

			Else
				'Nicht Verbunden
				mnVerbinden.Enabled = True
				btnConnect.Enabled = True
				btnTrennen.Enabled = False
				mnTrennen.Enabled = False
				ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "NotConnected")
				' When Current_App_Nos is 2 or more, a different no-photometer text is shown.
				If _COM_Checker.Current_App_Nos < 2 Then
					StrValue = _lang.GetLangVal("frmUVIS", "MessageBox NoPhotometer")
				Else
					StrValue = _lang.GetLangVal("frmUVIS", "MessageBox NoPhotometer2")
				End If
				MessageBox.Show(StrValue, _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
			' An open frmKennlinien window gets its buttons updated to the new connection state.
			If CheckOpenWindow("frmKennlinien") > -99 Then
				If _Wartungs_Fenster IsNot Nothing AndAlso _Wartungs_Fenster.IsDisposed = False Then _Wartungs_Fenster.SetButtons()
			End If
		Catch ex As Exception
			WriteError("Sub mnVerbinden_Click", ex)
		End Try
	End Sub

	Private Sub mnTrennen_Click(sender As Object, e As EventArgs) Handles mnTrennen.Click, btnTrennen.Click
		Try
			' Disconnecting is refused with a beep while an frmOnline window is open and PauseType
			' is -99.
			If CheckOpenWindow("frmOnline") > -99 And _Software.PauseType = -99 Then
				System.Media.SystemSounds.Hand.Play()
				Application.UseWaitCursor = False
				Return
			End If
			If CheckOpenWindow("frmKennlinien") > -99 Then
				If _Wartungs_Fenster IsNot Nothing Then
					If _Wartungs_Fenster.IsDisposed = False Then _Wartungs_Fenster.Close()
					_Wartungs_Fenster = Nothing
				End If
			End If

			Dim Value As String = String.Empty
			Dim HasError As Boolean = False

			If _Com1 IsNot Nothing Then
				' Polls the cuvette state until the photometer reports empty ("0" or "OK") or an
				' error; any other reply repeats the query without a message.
				Do
					Value = _Com1.GetCuvette()
					' A backspace reply is treated as "0", meaning no cuvette.
					If Value = ControlChars.Back Then Value = "0"

					' For these replies the user is asked to remove the sample, and the loop
					' queries again after the message box closes.
					If (Value = "10" Or Value = "14" Or Value = "20" Or Value = "40" Or Value = "50") Then
						Dim strmsg As String = _lang.GetLangVal("General", "ProbeEntfernen")
						MessageBox.Show(strmsg, _lang.GetLangVal("General", "Messagebox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If
					' On an error or an empty reply, ClosePhotometer resets the port and searches
					' again instead of sending the normal close sequence.
					If (Value = "ERROR" Or Value = String.Empty Or Value = "NOT AVAILABLE") Then
						ClosePhotometer()
						HasError = True
						Exit Do
					End If

				Loop Until (Value = "0" Or Value = String.Empty Or Value = "ERROR" Or Value = "NOT AVAILABLE" Or Value = "OK")
				If HasError = False Then
					If (Value <> "ERROR") And (Value <> "NOT AVAILABLE") And (Value <> String.Empty) Then
						' On a normal end the barcode step runs before the port is closed, in the
						' same order as in ClosePhotometer.
						Value = _Com1.StartBarCode()
						_Com1.ClosePhotometer()
					End If
				End If
			Else
				ClosePhotometer()
			End If
			' The disconnected UI state is set in every case once the steps above have run, even
			' if the close sequence was skipped.
			_Geraet.ConnectionType = CONNECTION_TYPE.NONE
			mnVerbinden.Enabled = True
			btnConnect.Enabled = True
			btnTrennen.Enabled = False
			mnTrennen.Enabled = False
			If _lang IsNot Nothing Then ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "NotConnected")
			If StripLabel IsNot Nothing AndAlso StatusStrip1.Items.Contains(StripLabel) Then StatusStrip1.Items.Remove(StripLabel)
		Catch ex As Exception
			WriteError("Sub mnTrennen_Click", ex)
		End Try
	End Sub

	Private Sub mnAllgemeinEinstellungen_Click(sender As Object, e As EventArgs) Handles btnSettings.Click, mnAllgemeinEinstellungen.Click
		OpenWindow(True, "frmEinstellungen", 0, -99, _Einstellungen_Fenster)
	End Sub

	Private Sub mnWartung_Click(sender As Object, e As EventArgs) Handles mnWartung.Click
		OpenWindow(True, "frmKennlinien", 1, -99, _Wartungs_Fenster)
	End Sub

	Private Sub mnScanEinstellungen_Click(sender As Object, e As EventArgs) Handles mnScanEinstellungen.Click, btnScanSettings.Click, mnScanEinstellungen2.Click
		OpenWindow(True, "frmScanEinstellungen", 21, -99, ScanEinstellungenFenster)
	End Sub

	''' <summary>
	''' Brings an existing live RGBFenster to the front when CheckOpenWindow finds frmFarbe;
	''' otherwise creates a new frmRGB, shows it modally and disposes it when it closes.
	''' </summary>
	Private Sub mnRGB2_Click(sender As Object, e As EventArgs) Handles mnRGB2.Click
		Try
			If CheckOpenWindow("frmFarbe") > -99 Then
				If RGBFenster IsNot Nothing Then
					If RGBFenster.IsDisposed = False Then
						RGBFenster.Show()
						RGBFenster.BringToFront()
						Application.UseWaitCursor = False
						Exit Sub
					Else
						RGBFenster = Nothing
					End If
				End If
			End If
			RGBFenster = New frmRGB
			RGBFenster.SetMyParent = Me
			If _Software.UseFontChecker Then CheckFormFonts(RGBFenster.Controls, RGBFenster.Text)
			RGBFenster.ShowDialog()
			RGBFenster.Dispose()
		Catch ex As Exception
			WriteError("Sub mnRGB2_Click", ex)
		End Try
	End Sub

	Private Sub mnCompanyName_Click(sender As Object, e As EventArgs) Handles mnCompanyName.Click
		OpenWindow(True, "frmCompany", 31, -99, FirmenFenster)
		' Runs after OpenWindow, so the name field is filled with the trimmed stored company name
		' each time the window is opened.
		FirmenFenster.txtName.Text = _MN_User.Company_Name.Trim
	End Sub

	Private Sub mnLIMS2_Click(sender As Object, e As EventArgs) Handles mnLIMS2.Click
		OpenWindow(True, "frmDBLIMS", 27, -99, LIMSFenster)
	End Sub

	Private Sub mnAdressen2_Click(sender As Object, e As EventArgs) Handles mnAdressen2.Click
		OpenWindow(True, "frmAdressverwaltung", 34, -99, AdressFenster)
	End Sub

	Private Sub mnLOGFiles_Click(sender As Object, e As EventArgs) Handles mnLOGFiles.Click
		OpenWindow(True, "frmLOG", 2, -99, _LOG_Fenster)
	End Sub

	Private Sub mnHash_Click(sender As Object, e As EventArgs) Handles mnHash.Click
		OpenWindow(True, "frmHash", 33, -99, HashFenster)
	End Sub
#End Region

End Class
