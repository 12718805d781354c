Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Fehlerausgabe *** "

    ''' <summary>
    ''' Writes an error of the main window into the error log ("Form frmUVIS, " + caller and the
    ''' exception). Works before the writers exist: without _Writer the entry goes to the log
    ''' writer, and without that to a log writer made for this one entry.
    ''' </summary>
    Friend Sub WriteError(ByVal Caller As String, ByVal ex As Exception)
        Dim Meldung As String = "Form frmUVIS, " & Caller
        If ex IsNot Nothing Then Meldung &= vbNewLine & ex.ToString
        SaveErrorMessage(Meldung)
    End Sub

    ''' <summary>
    ''' Writes a message that already names its origin into the error log.
    ''' </summary>
    Friend Sub WriteError(ByVal Meldung As String)
        SaveErrorMessage(Meldung)
    End Sub

    ''' <summary>
    ''' Error sink of every other class: their private WriteError builds the message (class,
    ''' caller, exception text) and hands it on here. e may be Nothing.
    ''' </summary>
    Friend Sub WriteErrorM(ByVal Meldung As String, Optional ByVal e As Exception = Nothing)
        SaveErrorMessage(Meldung)
    End Sub

    ''' <summary>
    ''' Same order as MyApplication: the error file first; when that fails, the log writer. Never
    ''' throws.
    ''' </summary>
    Private Sub SaveErrorMessage(ByVal Meldung As String)
        Try
            If _Writer IsNot Nothing AndAlso Not _Writer.IsDisposed Then
                If _Writer.Save_Error(Meldung) Then Exit Sub
            End If

            If _Log_Writer IsNot Nothing AndAlso Not _Log_Writer.IsDisposed Then
                _Log_Writer.WriteLog(Meldung, 0, General.MeasurementRoutines.UVISWriteLogs.Exception)
            Else
                Using LogWriter As New clsLogWriter
                    LogWriter.SetMyParent = Nothing
                    LogWriter.WriteLog(Meldung, 0, General.MeasurementRoutines.UVISWriteLogs.Exception)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " *** Sprache *** "

    ''' <summary>
    ''' Switches the texts to the language of the printouts and reports (Protokollsprache).
    ''' SetFormLanguage switches back.
    ''' </summary>
    Friend Sub SetProtocolLanguage()
        Try
            If _lang IsNot Nothing Then _lang.Sprache = _Software.Protokollsprache
        Catch ex As Exception
            WriteError("Sub SetProtocolLanguage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the texts back to the language of the program.
    ''' </summary>
    Friend Sub SetFormLanguage()
        Try
            If _lang IsNot Nothing Then _lang.Sprache = _Software.Sprache
        Catch ex As Exception
            WriteError("Sub SetFormLanguage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' String of formatted number: the value with the decimals that GetError has just set in
    ''' _Messungen.FehlerStellen. Example: FehlerStellen 2 and 12.3456 give "12.35".
    ''' </summary>
    Friend Function SFN(ByVal Wert As Double) As String
        Try
            Dim Stellen As Integer = _Messungen.FehlerStellen
            If Stellen < 0 Then Stellen = 0
            Return Wert.ToString("F" & Stellen.ToString(Globalization.CultureInfo.InvariantCulture), CI)
        Catch ex As Exception
            WriteError("Function SFN, Wert = " & Wert.ToString(CI), ex)
            Return Wert.ToString(CI)
        End Try
    End Function

#End Region

#Region " *** Steuerelemente *** "

    ''' <summary>
    ''' Marks an invalid input red. A message text, when given, is shown to the user; SetFocus
    ''' puts the cursor into the control. SetControlWindow takes the mark back.
    ''' </summary>
    Friend Sub SetControlRed(ByVal Steuerelement As Control, ByVal Meldung As String, Optional ByVal SetFocus As Boolean = False)
        Try
            Steuerelement.BackColor = Color.Red
            If Meldung IsNot Nothing AndAlso Meldung.Trim <> String.Empty Then
                MessageBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            If SetFocus Then Steuerelement.Focus()
        Catch ex As Exception
            WriteError("Sub SetControlRed", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives a control marked by SetControlRed its normal back colour again.
    ''' </summary>
    Friend Sub SetControlWindow(ByVal Steuerelement As Control)
        Try
            Steuerelement.BackColor = SystemColors.Window
        Catch ex As Exception
            WriteError("Sub SetControlWindow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adapts the fonts of a window to a screen that is not at 96 dpi (_Software.UseFontChecker,
    ''' set in Shown). The checker is made here when Shown has not made it yet.
    ''' </summary>
    Friend Sub CheckFormFonts(ByVal Steuerelemente As Control.ControlCollection, ByVal FormText As String)
        Try
            If Not _Software.UseFontChecker Then Exit Sub
            If FontChecker Is Nothing OrElse FontChecker.IsDisposed Then
                Using myGraphics As Graphics = CreateGraphics()
                    FontChecker = New clsChangeFormFontsSize(myGraphics.DpiX)
                    FontChecker.SetMyParent = Me
                End Using
            End If
            FontChecker.ResizeFonts(Steuerelemente, FormText)
        Catch ex As Exception
            WriteError("Sub CheckFormFonts, FormText = " & FormText, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables an export button when its office program is there: Excel for IsExcel, otherwise
    ''' OpenOffice or LibreOffice.
    ''' </summary>
    Friend Sub CheckOfficeButton(ByVal Knopf As Control, ByVal IsExcel As Boolean)
        Try
            If IsExcel Then
                Knopf.Enabled = _Office_Applications.HasExcelOffice
            Else
                Knopf.Enabled = _Office_Applications.HasOpenOffice Or _Office_Applications.HasLibreOffice
            End If
        Catch ex As Exception
            WriteError("Sub CheckOfficeButton, IsExcel = " & IsExcel.ToString, ex)
        End Try
    End Sub

#End Region

#Region " *** Meldungen *** "

    ''' <summary>
    ''' Warns that the photometer's firmware does not fit this software (_Geraet.IsIncompatible)
    ''' or that its data do not have the expected form. Zusatz is added to the text.
    ''' </summary>
    Friend Sub ShowWarnMessage(Optional ByVal Zusatz As String = "")
        Try
            Dim Meldung As String = _lang.GetLangVal("frmUVIS", "IncompatibleFirmware")
            Meldung &= vbNewLine & "S/N : " & _Geraet.Seriennummer & ", Firmware : " & _Geraet.PhotometerVersion
            If Zusatz IsNot Nothing AndAlso Zusatz.Trim <> String.Empty Then Meldung &= vbNewLine & Zusatz
            _Writer.Save_Message = " --- incompatible photometer firmware " & _Geraet.PhotometerVersion & ", S/N " & _Geraet.Seriennummer
            System.Media.SystemSounds.Exclamation.Play()
            MessageBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError("Sub ShowWarnMessage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the error of the last photometer command (_Com1.Status False).
    ''' </summary>
    Friend Sub ShowPhotometerError()
        Try
            Dim Meldung As String = String.Empty
            If _Com1 IsNot Nothing Then Meldung = _Com1.Error_Message
            If Meldung Is Nothing OrElse Meldung.Trim = String.Empty Then Meldung = _lang.GetLangVal("General", "PhotometerError")
            _Writer.Save_Message = " --- photometer error : " & Meldung
            Application.UseWaitCursor = False
            MessageBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError("Sub ShowPhotometerError", ex)
        End Try
    End Sub

    ''' <summary>
    ''' True, with a message, when the user may not change or delete stored data: only an
    ''' authenticated administrator may.
    ''' </summary>
    Friend Function ShowNoRights() As Boolean
        Try
            If _MN_User.Is_Authenticated And _MN_User.Is_Administrator Then Return False
            Dim Meldung As String = _lang.GetLangVal("General", "NoRightFunction")
            MessageBox.Show(Meldung, _lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Media.SystemSounds.Hand.Play()
        Catch ex As Exception
            WriteError("Function ShowNoRights", ex)
        End Try
        Return True
    End Function

#End Region

#Region " *** Fenster *** "

    ''' <summary>
    ''' Index in MdiChildren of the open window with this name, -99 when none is open. The name
    ''' is compared without regard to case ("frmLog" finds frmLOG).
    ''' </summary>
    Friend Function CheckOpenWindow(ByVal FensterName As String) As Integer
        Try
            Dim Fenster() As Form = Me.MdiChildren
            For i As Integer = 0 To Fenster.GetUpperBound(0)
                If Not Fenster(i).IsDisposed AndAlso String.Equals(Fenster(i).Name, FensterName, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            WriteError("Function CheckOpenWindow, FensterName = " & FensterName, ex)
        End Try
        Return -99
    End Function

    Private Delegate Sub dlgCreateWartenFenster(ByVal Bild As Integer)
    Private Delegate Sub dlgCloseWartenFenster()

    ''' <summary>
    ''' Shows the wait window with picture Bild. The stopwatch calls this from a timer thread, so
    ''' the call is passed to the thread of the main window.
    ''' </summary>
    Friend Sub CreateWartenFenster(ByVal Bild As Integer)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dlgCreateWartenFenster(AddressOf CreateWartenFenster), Bild)
                Exit Sub
            End If
            If _Warten_Fenster IsNot Nothing AndAlso Not _Warten_Fenster.IsDisposed Then
                _Warten_Fenster.Close()
            End If
            _Warten_Fenster = New frmWarten
            _Warten_Fenster.SetMyParent = Me
            _Warten_Fenster.SetMyBild = Bild
            _Warten_Fenster.StartPosition = FormStartPosition.CenterScreen
            _Warten_Fenster.Show()
            _Warten_Fenster.BringToFront()
            _Warten_Fenster.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            WriteError("Sub CreateWartenFenster, Bild = " & Bild.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the wait window, from any thread.
    ''' </summary>
    Friend Sub CloseWartenFenster()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dlgCloseWartenFenster(AddressOf CloseWartenFenster))
                Exit Sub
            End If
            If _Warten_Fenster IsNot Nothing AndAlso Not _Warten_Fenster.IsDisposed Then
                _Warten_Fenster.Close()
            End If
        Catch ex As Exception
            WriteError("Sub CloseWartenFenster", ex)
        End Try
    End Sub

#End Region

#Region " *** Werkzeugleiste und Befehle *** "

    ''' <summary>
    ''' Scan buttons of the tool strip (new scan, save, open, delete, settings): shown while the
    ''' scan window is open. The commands that work on the scans follow: on while the window
    ''' shows scans, off when it is closed.
    ''' </summary>
    Friend Sub Show_Scan_ToolStrip()
        SetScanToolStrip(True)
    End Sub

    Friend Sub Hide_Scan_ToolStrip()
        SetScanToolStrip(False)
    End Sub

    Private Sub SetScanToolStrip(ByVal Sichtbar As Boolean)
        Try
            btnScan.Visible = Sichtbar
            btnSave.Visible = Sichtbar
            btnOeffnen.Visible = Sichtbar
            btnDelete.Visible = Sichtbar
            btnDeletePrScan.Visible = Sichtbar
            btnScanSettings.Visible = Sichtbar
            SetScanCommands(Sichtbar And Get_Scans_Length > 0)
        Catch ex As Exception
            WriteError("Sub SetScanToolStrip, Sichtbar = " & Sichtbar.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measuring buttons of the tool strip: hidden while the scan window is open. The special
    ''' applications come back only when SetMenu shows them (ShowSpezialAnwendungen).
    ''' </summary>
    Friend Sub Show_Other_ToolStrip()
        SetOtherToolStrip(True)
    End Sub

    Friend Sub Hide_Other_ToolStrip()
        SetOtherToolStrip(False)
    End Sub

    Private Sub SetOtherToolStrip(ByVal Sichtbar As Boolean)
        Try
            btnLesen.Visible = Sichtbar
            btnMessen.Visible = Sichtbar
            btnStatistik.Visible = Sichtbar
            btnSpecial.Visible = Sichtbar

            Dim Spezial As Boolean = Sichtbar And _Software.ShowSpezialAnwendungen
            btnCieLab.Visible = Spezial
            btnMultiWL.Visible = Spezial
            btnReadFromStick.Visible = Spezial
            btnSampleList.Visible = Spezial
            btnAutosampler.Visible = Spezial
        Catch ex As Exception
            WriteError("Sub SetOtherToolStrip, Sichtbar = " & Sichtbar.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Start state: the commands that need a scan or a zero scan are off until there is one.
    ''' </summary>
    Private Sub DisableCommands()
        Try
            SetScanCommands(False)
            mnNeuScannen.Enabled = False
            mnNeuNull.Enabled = False
        Catch ex As Exception
            WriteError("Sub DisableCommands", ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a scan (not in the lamp test) the scan commands are available again: a new scan,
    ''' a new zero scan when a photometer is connected, a sample scan on the present zero, and
    ''' everything that works on the scans once there are any.
    ''' </summary>
    Friend Sub CheckButtons()
        Try
            If _Geraet.IstLampentest Then Exit Sub
            mnScannen.Enabled = True
            btnScan.Enabled = True
            mnNeuNull.Enabled = (_Geraet.ConnectionType <> CONNECTION_TYPE.NONE)
            mnNeuScannen.Enabled = _Zero_Scan_Performed And (_Geraet.ConnectionType <> CONNECTION_TYPE.NONE)
            SetScanCommands(Get_Scans_Length > 0)
            SetScanMenu()
        Catch ex As Exception
            WriteError("Sub CheckButtons", ex)
        End Try
    End Sub

    Private Sub SetScanCommands(ByVal Aktiv As Boolean)
        mnCDFspeichern.Enabled = Aktiv
        mnCDFspeichernAls.Enabled = Aktiv
        mnScandrucken.Enabled = Aktiv
        mnScanExport.Enabled = Aktiv
        mnPrScanLoeschen.Enabled = Aktiv
        mnAlleScansLoeschen.Enabled = Aktiv
        mnDeletePresentLabels.Enabled = Aktiv
        mnDeleteAllLabels.Enabled = Aktiv
        mnDeletePresentLine.Enabled = Aktiv
        mnAbleitung.Enabled = Aktiv
        mnScanDivision.Enabled = Aktiv
        mnResolutionEnhancement.Enabled = Aktiv
        btnSave.Enabled = Aktiv
        btnDelete.Enabled = Aktiv
        btnDeletePrScan.Enabled = Aktiv
    End Sub

#End Region

#Region " *** Warten, Internet *** "

    ''' <summary>
    ''' Waits the given milliseconds; the calling thread is blocked meanwhile.
    ''' </summary>
    Friend Shared Sub Sleep(ByVal Millisekunden As Integer)
        If Millisekunden > 0 Then System.Threading.Thread.Sleep(Millisekunden)
    End Sub

    ''' <summary>
    ''' Waits the given milliseconds while the window messages go on being processed.
    ''' </summary>
    Friend Sub WaitEvent(ByVal Millisekunden As Integer)
        Try
            Dim Start As Integer = Environment.TickCount
            Do While Environment.TickCount - Start < Millisekunden
                Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            Loop
        Catch ex As Exception
            WriteError("Sub WaitEvent, Millisekunden = " & Millisekunden.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when a network connection is available; the result is kept in _HTTP.InternetStatus.
    ''' </summary>
    Friend ReadOnly Property Is_Internet_Connected() As Boolean
        Get
            Try
                Dim Verbunden As Boolean = My.Computer.Network.IsAvailable
                If Verbunden Then
                    _HTTP.InternetStatus = "connected"
                Else
                    _HTTP.InternetStatus = "not connected"
                End If
                Return Verbunden
            Catch ex As Exception
                WriteError("Property Is_Internet_Connected", ex)
                Return False
            End Try
        End Get
    End Property

#End Region

End Class
