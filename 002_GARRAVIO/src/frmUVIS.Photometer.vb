Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Verbindung *** "

    ''' <summary>
    ''' Connects to the photometer as mnVerbinden does, but without a message when none is found:
    ''' the callers show their own.
    ''' </summary>
    Friend Sub Connect()
        Try
            If _Software.FormIstGeschlossen Then Exit Sub
            _Com1.FindPhotometer()
            If _Software.FormIstGeschlossen Then Exit Sub
            Dim Verbunden As Boolean = (_Geraet.ConnectionType <> CONNECTION_TYPE.NONE)
            If Verbunden Then CheckPhotometerFirmware()
            mnVerbinden.Enabled = Not Verbunden
            btnConnect.Enabled = Not Verbunden
            btnTrennen.Enabled = Verbunden
            mnTrennen.Enabled = Verbunden
            If Verbunden Then
                ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "StatusLabel1") & " " & _Geraet.Seriennummer
            Else
                ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "NotConnected")
            End If
            If _Wartungs_Fenster IsNot Nothing AndAlso Not _Wartungs_Fenster.IsDisposed Then _Wartungs_Fenster.SetButtons()
        Catch ex As Exception
            WriteError("Sub Connect", ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when the photometer answers. Without a connection, or when the connected photometer
    ''' no longer answers, it connects again as mnVerbinden does (with its message on failure).
    ''' </summary>
    Friend Function CheckConnection(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Try
            If _Geraet.ConnectionType <> CONNECTION_TYPE.NONE AndAlso _Com1.QuickFind() Then Return True
            mnVerbinden_Click(sender, e)
            Return _Geraet.ConnectionType <> CONNECTION_TYPE.NONE
        Catch ex As Exception
            WriteError("Function CheckConnection", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the stray light calibration of the photometer into _Geraet.StreyCal (pairs of
    ''' reading and NTU at 2/3, 4/5, 6/7, 8/9). Without a usable calibration (no answer, or the
    ''' first two points missing) the turbidity is calculated without it
    ''' (HatStreulichtKalibrierung False).
    ''' </summary>
    Friend Sub GetStreyCalibration()
        Try
            Dim Antwort As String = _Com1.GetStreyCal()
            Dim Felder() As String = Antwort.Split(";"c)
            If Not _Com1.Status OrElse Antwort = "ERROR" OrElse Felder.Length < 6 Then
                _Geraet.HatStreulichtKalibrierung = False
                Exit Sub
            End If
            Dim Werte(9) As Integer
            For i As Integer = 0 To Math.Min(Felder.GetUpperBound(0), 9)
                Werte(i) = CInt(Val(Felder(i).Trim))
            Next
            _Geraet.StreyCal = Werte
            _Geraet.HatStreulichtKalibrierung = (Werte(2) > 0 And Werte(4) > 0)
        Catch ex As Exception
            WriteError("Sub GetStreyCalibration", ex)
            _Geraet.HatStreulichtKalibrierung = False
        End Try
    End Sub

#End Region

#Region " *** Küvetten *** "

    ''' <summary>
    ''' Asks for the zero cuvette (Zusatz is added to the request, e.g. the zero sample and the
    ''' wavelength) and waits until the photometer reports one. False on cancel, time-out or error.
    ''' </summary>
    Friend Function InsertZeroCuvetteInPhotometer(ByVal Zusatz As String) As Boolean
        Return InsertCuvetteInPhotometer(0, True, Zusatz, False)
    End Function

    ''' <summary>
    ''' Asks for the sample cuvette and waits until the photometer reports one.
    ''' </summary>
    Friend Function InsertSampleCuvetteInPhotometer() As Boolean
        Return InsertCuvetteInPhotometer(1, True, String.Empty, False)
    End Function

    ''' <summary>
    ''' As above; without ShowMessage the caller shows its own request and only the wait is done.
    ''' </summary>
    Friend Function InsertSampleCuvetteInPhotometer(ByVal ShowMessage As Boolean) As Boolean
        Return InsertCuvetteInPhotometer(1, ShowMessage, String.Empty, False)
    End Function

    ''' <summary>
    ''' As above with the caller's request text; an empty text gives the standard request.
    ''' </summary>
    Friend Function InsertSampleCuvetteInPhotometer(ByVal Meldung As String) As Boolean
        If Meldung Is Nothing OrElse Meldung.Trim = String.Empty Then Return InsertCuvetteInPhotometer(1, True, String.Empty, False)
        System.Media.SystemSounds.Asterisk.Play()
        ZeigeMeldung(Meldung)
        Dim Ok As Boolean = InsertCuvetteInPhotometer(1, False, String.Empty, False)
        _MNMessage.Hide()
        Return Ok
    End Function

    ''' <summary>
    ''' Asks for a cuvette (Art 0 zero cuvette, 1 sample cuvette) in the message window, unless
    ''' ShowMessage is False, and waits until the photometer reports a cuvette; WaitLong waits
    ''' 20 instead of 10 minutes (time to pipette). The message window's cancel button stops the
    ''' wait. False on cancel, time-out or a photometer error.
    ''' </summary>
    Friend Function InsertCuvetteInPhotometer(ByVal Art As Integer, ByVal ShowMessage As Boolean, ByVal Zusatz As String, ByVal WaitLong As Boolean) As Boolean
        Try
            If ShowMessage Then
                Dim Meldung As String
                If Art = 0 Then
                    Meldung = _lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")
                Else
                    Meldung = _lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                End If
                If Zusatz IsNot Nothing AndAlso Zusatz.Trim <> String.Empty Then Meldung &= vbNewLine & Zusatz
                System.Media.SystemSounds.Asterisk.Play()
                ZeigeMeldung(Meldung)
            End If

            Dim Antwort As String = _Com1.WaitForCuvette(False, WaitLong)
            If ShowMessage Then _MNMessage.Hide()

            If Antwort = "OK" Then Return True
            If Not _Com1.Status Then ShowPhotometerError()
        Catch ex As Exception
            WriteError("Function InsertCuvetteInPhotometer, Art = " & Art.ToString(CI), ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks to take the cuvette out (unless ShowMessage is False) and waits until the photometer
    ''' reports an empty holder. False on cancel, time-out or a photometer error.
    ''' </summary>
    Friend Function RemoveCuvetteFromPhotometer(Optional ByVal ShowMessage As Boolean = True) As Boolean
        Try
            If ShowMessage Then
                System.Media.SystemSounds.Asterisk.Play()
                ZeigeMeldung(_lang.GetLangVal("General", "ProbeEntfernen"))
            End If

            Dim Antwort As String = _Com1.WaitForCuvette(True, False)
            If ShowMessage Then _MNMessage.Hide()

            If Antwort = "OK" Then Return True
            If Not _Com1.Status Then ShowPhotometerError()
        Catch ex As Exception
            WriteError("Function RemoveCuvetteFromPhotometer", ex)
        End Try
        Return False
    End Function

#End Region

End Class
