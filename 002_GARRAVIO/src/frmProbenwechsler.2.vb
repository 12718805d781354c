Imports System.IO
Imports System.ServiceProcess
Imports System.Media

Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    Public WithEvents Button17 As System.Windows.Forms.Button
    Public WithEvents Button18 As System.Windows.Forms.Button
    Public WithEvents Button19 As System.Windows.Forms.Button
    Public WithEvents Button20 As System.Windows.Forms.Button
    Public WithEvents Button21 As System.Windows.Forms.Button
    Public WithEvents Button22 As System.Windows.Forms.Button
    Public WithEvents Button23 As System.Windows.Forms.Button
    Public WithEvents Button24 As System.Windows.Forms.Button
    Public WithEvents txtF3 As System.Windows.Forms.TextBox
    Public WithEvents txtF2 As System.Windows.Forms.TextBox
    Public WithEvents txtF1 As System.Windows.Forms.TextBox
    Public WithEvents txtF0 As System.Windows.Forms.TextBox
    Public WithEvents lblFormel As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lstKuevette As System.Windows.Forms.ComboBox
    Public WithEvents lstWellenlänge As System.Windows.Forms.ComboBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents lstMethode As System.Windows.Forms.ComboBox
    Public WithEvents txtBisProbe As System.Windows.Forms.TextBox
    Public WithEvents txtVonProbe As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents chkLoadScanMethods As System.Windows.Forms.CheckBox
    Public WithEvents lstWL2 As System.Windows.Forms.ComboBox
    Public WithEvents lblWL2 As System.Windows.Forms.Label
    Public WithEvents lblStern As System.Windows.Forms.Label
    Public WithEvents cmdPause As System.Windows.Forms.Button

    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            '************************************************************************************************
            'Beschreibung:      Online_Fenster-Eigenschaft
            'Parameter:         value   - Fensterreferenz
            'Rückgabewert:      -
            'Extras:            -
            '------------------------------------------------------------------------------------------------
            'Historie
            '   27.08.2012          Function created
            '************************************************************************************************
            OnlineFenster = value
        End Set
    End Property

    Friend WriteOnly Property Stop_Autosampler() As Boolean
        Set(ByVal value As Boolean)
            '************************************************************************************************
            'Beschreibung:      Stop_Autosampler-Eigenschaft
            'Parameter:         value   - Merker ob Autosampler angehalten werden soll
            'Rückgabewert:      -
            'Extras:            -
            '------------------------------------------------------------------------------------------------
            'Historie
            '   27.08.2012          Function created
            '************************************************************************************************
            StopAutosampler = value
            ' A True value only takes effect when StopASStandard is set; otherwise the flag is
            ' forced back to False.
            If MyParent._Software.StopASStandard = False Then StopAutosampler = False
        End Set
    End Property

    Private Sub CreateSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zur Erstellung einer Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            dtSettings = New DataTable()
            dtSettings.Locale = CI

            ' LoadSettings reads this row by column position, so the order of these columns is
            ' part of the file format and new columns belong at the end.
            dtSettings.Columns.Add("Time", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Depth", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Null", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("Air", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Indicator", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Before", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("After", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("Needle", System.Type.GetType("System.Boolean"))
            dtSettings.Columns.Add("RinseSolution", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("From", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("To", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Unit", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Cell", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("WL", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("WL2", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("ICUMSA", System.Type.GetType("System.String"))
            dtSettings.Columns.Add("Method", System.Type.GetType("System.Int32"))
            dtSettings.Columns.Add("NullPos", System.Type.GetType("System.String"))

            dsSettings = New DataSet
            dsSettings.Locale = CI

            drSettings = dtSettings.NewRow()

            ' These are the defaults written to a new file. LoadStandardSettings sets the form
            ' directly and uses other values for pump time (40) and zero position ("1").
            drSettings.Item("Time") = "35"
            drSettings.Item("Depth") = "60"
            ' Zero position code: 0 = rbtNULLLinks, 1 = rbtNULLRechts, 2 = rbtNULLTeller, the same
            ' mapping SaveSettings and LoadSettings use.
            drSettings.Item("Null") = 2
            drSettings.Item("Air") = False
            drSettings.Item("Indicator") = True
            drSettings.Item("Before") = True
            drSettings.Item("After") = True
            drSettings.Item("Needle") = True
            ' When loaded, 0 selects rbtLinks and any other value selects rbtRechts.
            drSettings.Item("RinseSolution") = 0
            drSettings.Item("From") = String.Empty
            drSettings.Item("To") = String.Empty
            drSettings.Item("Unit") = String.Empty
            drSettings.Item("Cell") = 0
            drSettings.Item("WL") = String.Empty
            drSettings.Item("WL2") = String.Empty
            drSettings.Item("ICUMSA") = String.Empty
            ' -1 means no method is selected.
            drSettings.Item("Method") = -1
            drSettings.Item("NullPos") = String.Empty

            dtSettings.Rows.Add(drSettings)
            dsSettings.Tables.Add(dtSettings)

            ' The XML is written in plain form first; CryptIniFile then reads it back and replaces
            ' it with the encrypted text.
            MyParent._Writer.DS_Save_XML(IniPath, dsSettings, System.Text.Encoding.GetEncoding("windows-1252"))

            CryptIniFile()
        Catch ex As Exception
            WriteError("Sub CreateSettings", ex)
        End Try
    End Sub

    Private Sub LoadStandardSettings()
        '************************************************************************************************
        'Beschreibung:      Standardwerte laden
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   25.04.2017          Function created
        '************************************************************************************************
        Try
            txtPumpzeit.Text = "40"
            txtEintauchen.Text = "60"
            rbtNULLTeller.Checked = True
            chkLuft.Checked = False
            chkLuftIndikator.Checked = True
            chkVor.Checked = True
            chkNach.Checked = True
            chkNadelspülen.Checked = True
            rbtLinks.Checked = True
            Me.txtVonProbe.Text = String.Empty
            Me.txtBisProbe.Text = String.Empty
            Me.lstEinheit.Text = String.Empty
            ' Requires at least one entry in lstKuevette. Otherwise setting index 0 throws, and
            ' the catch skips the remaining defaults.
            Me.lstKuevette.SelectedIndex = 0
            Me.lstWellenlänge.Text = String.Empty
            Me.lstWL2.Text = String.Empty
            Me.txtICUMSA.Text = String.Empty
            Me.txtNullpos.Text = "1"
        Catch ex As Exception
            WriteError("Sub LoadStandardSettings", ex)
        End Try
    End Sub

    Private Sub SaveSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zum speichern der Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' Requires dtSettings to hold at least one row, as created by CreateSettings or read
            ' by LoadSettings. Otherwise the exception is logged and nothing is written.
            drSettings = dtSettings.Rows(0)

            drSettings.Item("Time") = txtPumpzeit.Text
            drSettings.Item("Depth") = txtEintauchen.Text

            ' Falls back to 2 (rbtNULLTeller) when neither side button is checked.
            drSettings.Item("Null") = 2
            If rbtNULLLinks.Checked = True Then drSettings.Item("Null") = 0
            If rbtNULLRechts.Checked = True Then drSettings.Item("Null") = 1

            If chkLuft.Checked = True Then
                drSettings.Item("Air") = True
            Else
                drSettings.Item("Air") = False
            End If
            If chkLuftIndikator.Checked = True Then
                drSettings.Item("Indicator") = True
            Else
                drSettings.Item("Indicator") = False
            End If
            If chkVor.Checked = True Then
                drSettings.Item("Before") = True
            Else
                drSettings.Item("Before") = False
            End If
            If chkNach.Checked = True Then
                drSettings.Item("After") = True
            Else
                drSettings.Item("After") = False
            End If
            If chkNadelspülen.Checked = True Then
                drSettings.Item("Needle") = True
            Else
                drSettings.Item("Needle") = False
            End If
            If rbtLinks.Checked = True Then
                drSettings.Item("RinseSolution") = 0
            Else
                drSettings.Item("RinseSolution") = 1
            End If
            drSettings.Item("From") = txtVonProbe.Text
            drSettings.Item("To") = txtBisProbe.Text
            drSettings.Item("Unit") = lstEinheit.Text
            drSettings.Item("Cell") = lstKuevette.SelectedIndex
            drSettings.Item("WL") = lstWellenlänge.Text
            drSettings.Item("WL2") = lstWL2.Text
            drSettings.Item("ICUMSA") = txtICUMSA.Text
            drSettings.Item("Method") = lstMethode.SelectedIndex
            drSettings.Item("NullPos") = txtNullpos.Text

            ' The previous file is removed first, so only the newly written XML remains at
            ' IniPath.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            MyParent._Writer.DS_Save_XML(IniPath, dsSettings, System.Text.Encoding.GetEncoding("windows-1252"))

            CryptIniFile()
        Catch ex As Exception
            WriteError("Sub SaveSettings", ex)
        End Try
    End Sub

    Private Sub CryptIniFile()
        '************************************************************************************************
        'Beschreibung:      INI-Datei verschlüsseln
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' The plain XML is read before it is deleted. If reading fails, the exception comes
            ' before the delete and the plain file stays in place.
            Dim strDaten As String = MyParent._Writer.ReadText(IniPath, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If

            ' Set_Data, Encrypt and Get_Data must run in this order, because the encryptor holds
            ' the text between the calls.
            MyParent._Encryptor.Set_Data = strDaten
            MyParent._Encryptor.Encrypt()
            strDaten = MyParent._Encryptor.Get_Data

            ' The same windows-1252 encoding is used here and in LoadSettings, so the text read
            ' back matches the text that was encrypted.
            MyParent._Writer.SaveText(strDaten, IniPath, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
        Catch ex As Exception
            WriteError("Sub CryptIniFile", ex)
        End Try
    End Sub

    Private Sub LoadSettings()
        '************************************************************************************************
        'Beschreibung:      Methode zum Laden der Konfigurationsdatei
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   14.12.2011          Function created
        '   25.04.2017          GMP-Änderungen
        '************************************************************************************************
        Try
            ' Without a file, the form keeps the values it already shows.
            If Not File.Exists(IniPath) Then Exit Sub

            Dim strDaten As String = MyParent._Writer.ReadText(IniPath, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            MyParent._Encryptor.Set_Data = strDaten
            MyParent._Encryptor.Decrypt()
            strDaten = MyParent._Encryptor.Get_Data

            ' DS_Read_XML reads from a path, so the decrypted text is written to IniPath as plain
            ' XML for the read and removed again below.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            MyParent._Writer.SaveText(strDaten, IniPath, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

            ' The previous DataSet is disposed before a new one is read, so its table is not kept
            ' alongside the new one.
            If dsSettings IsNot Nothing Then
                dsSettings.Dispose()
                dsSettings = Nothing
            End If
            dsSettings = New DataSet
            dsSettings.Locale = CI

            Dim Coding As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")

            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(IniPath, dsSettings, Coding)

            ' After a successful load the file at IniPath is gone; SaveSettings writes it again.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            dtSettings = dsSettings.Tables(0)

            ' Files written before these columns existed get them added with empty values, so the
            ' reads by position below find a value. Columns.Add appends at the end, so the
            ' positions only match when the missing columns are the last ones in the file.
            If Not dtSettings.Columns.Contains("WL2") Then
                Dim dc As DataColumn = New DataColumn("WL2", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("WL2") = String.Empty
            End If

            If Not dtSettings.Columns.Contains("ICUMSA") Then
                Dim dc As DataColumn = New DataColumn("ICUMSA", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("ICUMSA") = String.Empty
            End If

            If Not dtSettings.Columns.Contains("NullPos") Then
                Dim dc As DataColumn = New DataColumn("NullPos", System.Type.GetType("System.String"))
                dtSettings.Columns.Add(dc)
                dtSettings.Rows(0).Item("NullPos") = String.Empty
            End If

            drSettings = dtSettings.Rows(0)

            ' Reading by index assumes the column order defined in CreateSettings.
            txtPumpzeit.Text = drSettings.Item(0).ToString
            txtEintauchen.Text = drSettings.Item(1).ToString

            ' Values other than 0, 1 or 2 leave the zero-position buttons as they are.
            Dim inti As Integer = CInt(drSettings.Item(2))
            Select Case inti
                Case 0
                    rbtNULLLinks.Checked = True
                Case 1
                    rbtNULLRechts.Checked = True
                Case 2
                    rbtNULLTeller.Checked = True
            End Select

            If CBool(drSettings.Item(3)) Then
                chkLuft.Checked = True
            Else
                chkLuft.Checked = False
            End If
            If CBool(drSettings.Item(4)) Then
                chkLuftIndikator.Checked = True
            Else
                chkLuftIndikator.Checked = False
            End If
            If CBool(drSettings.Item(5)) Then
                chkVor.Checked = True
            Else
                chkVor.Checked = False
            End If
            If CBool(drSettings.Item(6)) Then
                chkNach.Checked = True
            Else
                chkNach.Checked = False
            End If
            If CBool(drSettings.Item(7)) Then
                chkNadelspülen.Checked = True
            Else
                chkNadelspülen.Checked = False
            End If
            If CInt(drSettings.Item(8)) = 0 Then
                rbtLinks.Checked = True
            Else
                rbtRechts.Checked = True
            End If
            txtVonProbe.Text = drSettings.Item(9).ToString
            txtBisProbe.Text = drSettings.Item(10).ToString
            lstEinheit.Text = drSettings.Item(11).ToString
            ' An index outside the list throws. The catch then leaves the wavelengths, ICUMSA,
            ' zero position and method unloaded.
            lstKuevette.SelectedIndex = CInt(drSettings.Item(12))
            lstWellenlänge.Text = drSettings.Item(13).ToString
            lstWL2.Text = drSettings.Item(14).ToString
            txtICUMSA.Text = drSettings.Item(15).ToString

            ' The method index is read here but applied last, after the zero position text.
            inti = CInt(drSettings.Item(16))

            txtNullpos.Text = drSettings.Item(17).ToString

            ' Only the upper bound is checked: an index past the end of the list clears the
            ' selection, and -1 stays as no method selected.
            If inti <= lstMethode.Items.Count - 1 Then
                lstMethode.SelectedIndex = inti
            Else
                lstMethode.SelectedIndex = -1
            End If
        Catch ex As Exception
            WriteError("Sub LoadSettings", ex)
        End Try
    End Sub

    Private Sub frmProbenwechsler_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        '************************************************************************************************
        'Beschreibung:      Sub Event zum Beenden des Fensters
        'Parameter:         -
        'Rückgabewert:      -
        'Extras:            -
        '------------------------------------------------------------------------------------------------
        'Historie
        '   09.08.2017          Function created
        '   05.12.2017          Verhindern des Schliessens bei PauseType > -1
        '************************************************************************************************
        Dim strMeldung As String = String.Empty
        Dim rc As Integer
        Try
            ' An active pause always blocks closing, and the measurement question below is not
            ' asked.
            If MyParent._Software.PauseType > -1 Then
                strMeldung = MyParent._lang.GetLangVal("frmAutosampler", "PausenModus")
                MessageBox.Show(strMeldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If

            ' While a measurement runs, closing needs confirmation; answering No cancels the
            ' close.
            If MessungLäuft Then
                SystemSounds.Hand.Play()
                strMeldung = MyParent._lang.GetLangVal("frmProbenwechsler", "MessungLaeuft")
                strMeldung = strMeldung & " " & MyParent._lang.GetLangVal("General", "Abbrechen") & "?"
                rc = MessageBox.Show(strMeldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If rc = vbYes Then
                    ' Yes stops the running measurement before the window is allowed to close.
                    Send_Stop(9999)
                    e.Cancel = False
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Form_Closing", ex)
        End Try
    End Sub

    Public Sub Dispose()
        Try
            ' SuppressFinalize after Dispose(True) keeps the finalizer from cleaning up a second
            ' time.
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch : End Try
    End Sub

End Class
