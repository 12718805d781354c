' Runs an instrument's self-tests from button clicks: VIS and UV lamp lines, wavelength and
' wavelength reproducibility, NANOCHECK, stray light, signal-to-noise and resolution, plus
' reprinting the last result. Most handlers follow the same order. They clear
' MyParent._Software.Abbrechen, connect if there is no connection, check registration,
' compatibility and an empty cuvette, and switch off btnTrennen and mnTrennen. They then set the
' protocol heading Überschrift2, measure, offer to print, log, and store the data. Each success
' records LastProtocol, which cmdDrucken_Click uses to choose the reprint. Holding Ctrl+Alt, or
' Ctrl or Alt for the noise test, picks a variant; the key handlers mirror this in the cmdRauschen
' tooltip.
Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form

#Region " Declaration "


    ' Variablen für Form-Level:

    ' Variablen UVNS:

#End Region

#Region " Command-Buttons "

    ''' <summary>
    ''' With Ctrl+Alt held, runs ten wavelength runs for a reproducibility result, reported through
    ''' MakeRepructivity_Data and PrintTest(3) with LastProtocol 4. Otherwise runs the single VIS
    ''' lamp line test, which stores lamp data, saves the original file and sets LastProtocol 0.
    ''' Either way it needs a UV_VIS or VIS device.
    ''' </summary>
    Private Sub cmdLampeVIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLampeVIS.Click
        ' Ermittlung VIS-Lampenlinie
        Dim button_disabled As Boolean = False


        ' There is no Finally. An Exit Sub inside the Try skips the cleanup after it, which is why
        ' every early exit in this handler comes before btnTrennen is switched off.
        Try

            ' The flag is set to False before anything is measured, so a run starts with it false
            ' whatever an earlier run left.
            MyParent._Software.Abbrechen = False

            '-- Prüfen der Schnittstelle
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()


            ' The type is tested again after the connect attempt. If it is still neither UV_VIS
            ' nor VIS, nothing is measured and only the cleanup after the Try runs.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then

                Dim DoReproducibilityTest As Boolean = False

                ' This is an equality test, not a bit test: only exactly Ctrl+Alt counts, so
                ' Ctrl+Alt+Shift runs the normal test.
                If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                    DoReproducibilityTest = True
                End If

                '-- Auf registriertes Gerät prüfen
                If Not MyParent.CheckConnection(sender, e) Then
                    ' When CheckConnection fails, the handler beeps, halts the measurement and
                    ' returns before any control was changed.
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If

                '-- Auf kompatibles Gerät prüfen
                If MyParent._Geraet.IsIncompatible Then
                    ' An incompatible device only gets a warning; the test still goes on.
                    MyParent.ShowWarnMessage()
                End If

                ' A cuvette left in the holder stops the test with a beep before anything is
                ' switched off or measured.
                If Not IsCuvetteClear() Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If

                ' The controls are switched off only if they are enabled now, and button_disabled
                ' records that.
                If MyParent.btnTrennen.Enabled Then
                    button_disabled = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                If DoReproducibilityTest Then
                    '----------------------------------------------------------
                    ' 10 Wiederholungen des Tests zur Prüfung der
                    ' Wellenlängen-Reproduzierbarkeit
                    '----------------------------------------------------------
                    Dim cntr As Integer = 0
                    ' Holds ten values, index 0 to 9, one HubReproduzierbarkeit per run.
                    Dim tmp(9) As Double

                    ' The wait cursor stays on for the whole series and is reset after the Try.
                    Application.UseWaitCursor = True
                    MyParent._Geraet.IstLampentest = True

                    ' The heading is built between SetProtocolLanguage and SetFormLanguage, so
                    ' Überschrift2 is in the protocol's language while the form switches back to
                    ' its own.
                    MyParent.SetProtocolLanguage()
                    If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                        Überschrift2 = "Contoso QUARIRIA® UV/VIS : " & MyParent._lang.GetLangVal("frmKennlinien", "Repro")
                    Else
                        Überschrift2 = "Contoso QUARIRIA® VIS : " & MyParent._lang.GetLangVal("frmKennlinien", "Repro")
                    End If
                    MyParent.SetFormLanguage()

                    SetAutomaticTrue()

                    MyParent._Perform_Scan = True

                    cntr = 0
                    ' Loops with cntr from 0 to 9. Lampenlinie gets mode 1 (the same mode as the
                    ' single VIS test), the reproducibility flag and run number cntr + 1, so the
                    ' runs are numbered 1 to 10.
                    Do

                        Dim ErfolgreichGewesen As Boolean = Lampenlinie(1, True, cntr + 1, True)

                        ' HubReproduzierbarkeit is read right after each successful run, before
                        ' the next run can replace it.
                        If ErfolgreichGewesen = True Then
                            tmp(cntr) = HubReproduzierbarkeit

                        Else
                            ' After SetClear, Exit Do leaves cntr at 9 or less, so the evaluation
                            ' below is skipped and no partial statistics are made from an aborted
                            ' series.
                            SetClear()
                            Exit Do
                        End If

                        cntr += 1
                    Loop Until cntr > 9

                    ' True only when all ten runs succeeded.
                    If cntr > 9 Then

                        Dim Mittelwert As Double = 0.0#
                        Dim n As Integer = 0
                        Dim Smin As Double
                        Dim Smax As Double
                        Dim StandAbw As Double

                        n = 0
                        Do
                            ' Sums the ten run values; dividing by 10 below gives their mean.
                            Mittelwert += tmp(n)
                            n += 1
                        Loop Until n > 9

                        Mittelwert = Mittelwert / 10

                        ' The extremes start at 0 and 9999, so Smax and Smin are found from these
                        ' seeds only for readings inside that range.
                        Smax = 0.0#
                        Smin = 9999.0#
                        n = 0
                        Do
                            If tmp(n) > Smax Then Smax = tmp(n)
                            If tmp(n) < Smin Then Smin = tmp(n)
                            n += 1
                        Loop Until n > 9


                        StandAbw = 0.0#
                        n = 0
                        Do
                            ' Sums the squared deviations of each run from the unrounded mean.
                            StandAbw += Math.Pow(Mittelwert - tmp(n), 2)
                            n += 1
                        Loop Until n > 9

                        ' The mean is rounded to one decimal only after the deviations used it, so
                        ' the spread comes from the full-precision mean.
                        Mittelwert = Math.Round(Mittelwert, 1)
                        ' Sample standard deviation with n − 1 = 9, times 3. Example: five runs at
                        ' 5.0 and five at 5.2 give a mean of 5.1 and a squared deviation of 0.01
                        ' each. The sum is 0.1, and 0.1 / 9 ≈ 0.0111, whose root ≈ 0.105, times 3
                        ' ≈ 0.316.
                        StandAbw = 3 * Math.Sqrt(StandAbw / 9)
                        ' GetError gets the three-sigma value before it is rounded to
                        ' FehlerStellen decimals.
                        MyParent.GetError(StandAbw)
                        StandAbw = Math.Round(StandAbw, MyParent._Messungen.FehlerStellen)

                        MakeRepructivity_Data(Mittelwert, StandAbw, Smax, Smin)

                        cmdDrucken.Enabled = True
                        ' LastProtocol 4 makes a later cmdDrucken click call PrintTest(3), the
                        ' same print offered here.
                        LastProtocol = 4

                        Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                        ' The DialogResult is kept as an Integer and compared with vbYes, which
                        ' has the same value as DialogResult.Yes.
                        Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        ' The log text is fixed English plus the user name, whatever the interface
                        ' language. The same text goes to Save_Message and to WriteLog.
                        meld = "   --- wavelength test and wavelength reproducibility test performed and "
                        If result = vbYes Then
                            PrintTest(3)
                            meld &= "printed "

                        Else
                            meld &= "not printed "
                        End If
                        meld &= "by user " & MyParent._MN_User.User_Name
                        MyParent._Writer.Save_Message = meld
                        MyParent._Log_Writer.WriteLog(meld, 3, 1030)
                    End If


                Else
                    '--------------------------------------------------------------
                    ' normaler VIS-Lampenlinien-Test
                    '--------------------------------------------------------------

                    MyParent.SetProtocolLanguage()
                    Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test1")
                    MyParent.SetFormLanguage()

                    ' The flag is set before measuring, as in the other lamp tests.
                    MyParent._Geraet.IstLampentest = True

                    SetAutomaticTrue()

                    MyParent._Perform_Scan = True
                    MyParent._Software.IsBusy = True
                    ' Mode 1 without the reproducibility flag, with −99 in the run-number slot
                    ' used by the series.
                    Dim messung As Boolean = Lampenlinie(1, False, -99, False)

                    If messung = True Then

                        Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                        Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        meld = "   --- VIS lamp test performed and "
                        If result = vbYes Then
                            PrintTest(0)
                            meld &= "printed "

                        Else
                            meld &= "not printed "
                        End If
                        meld &= "by user " & MyParent._MN_User.User_Name
                        MyParent._Writer.Save_Message = meld
                        MyParent._Log_Writer.WriteLog(meld, 3, 1030)

                        ' Lamp data is built and the original file saved only after the print
                        ' question, so a print chosen here runs before MakeLamp_Data.
                        MakeLamp_Data()
                        SaveOriginalFile()
                        cmdDrucken.Enabled = True
                        LastProtocol = 0

                    Else
                        ' A failed run is cleared and nothing is logged or stored.
                        SetClear()
                    End If

                End If

            End If
        Catch ex As Exception
            WriteError("Sub cmdLampeVIS_Click", ex)
        End Try

        ' This cleanup runs after success, failure and caught exceptions, but not after the Exit
        ' Sub paths above.
        MyParent.SetFormLanguage()
        Application.UseWaitCursor = False
        SwitchOffButton(button_disabled)
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Runs the UV lamp line test with Lampenlinie mode 0, only on a UV_VIS device. On success it
    ''' logs, stores lamp data and the original file, and sets LastProtocol 1 so a reprint calls
    ''' PrintTest(1). It has no reproducibility variant.
    ''' </summary>
    Private Sub cmdLampeUV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLampeUV.Click
        ' UV-Lampenlinie ermitteln

        Dim button_disabled As Boolean = False

        Try

            ' Clears the flag before measuring, as in the VIS test.
            MyParent._Software.Abbrechen = False

            '-- Prüfen der Schnittstelle
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()


            ' A VIS-only device, or a failed connect, skips the whole test and reaches only the
            ' cleanup.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then

                ' ----- Messung startet ------------------------------------------------------

                '-- Auf registriertes Gerät prüfen
                If Not MyParent.CheckConnection(sender, e) Then
                    ' When CheckConnection fails, the handler beeps, halts and returns while
                    ' nothing is switched off yet.
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If

                '-- Auf kompatibles Gerät prüfen
                If MyParent._Geraet.IsIncompatible Then
                    MyParent.ShowWarnMessage()
                End If

                ' A cuvette in place stops the test before any control is changed.
                If Not IsCuvetteClear() Then
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If


                ' Switches off btnTrennen and mnTrennen only if they are enabled, and records that
                ' for SwitchOffButton.
                If MyParent.btnTrennen.Enabled Then
                    button_disabled = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If


                MyParent.SetProtocolLanguage()
                Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test2")
                MyParent.SetFormLanguage()


                MyParent._Geraet.IstLampentest = True

                SetAutomaticTrue()

                MyParent._Perform_Scan = True
                ' Mode 0 selects the UV line; −99 fills the run-number slot because no series is
                ' run.
                Dim messung As Boolean = Lampenlinie(0, False, -99, False)

                If messung = True Then

                    Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                    Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    meld = "   --- UV lamp test performed and "
                    If result = vbYes Then
                        PrintTest(1)
                        meld &= "printed "

                    Else
                        meld &= "not printed "
                    End If
                    meld &= "by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = meld
                    MyParent._Log_Writer.WriteLog(meld, 3, 1030)

                    ' Data and the original file are written after the print question, as in the
                    ' VIS test.
                    MakeLamp_Data()
                    SaveOriginalFile()
                    cmdDrucken.Enabled = True
                    LastProtocol = 1

                Else
                    ' A failed or aborted run is cleared without a log entry.
                    SetClear()
                End If

            End If

        Catch ex As Exception
            WriteError("Sub cmdLampeUV_Click", ex)
        End Try

        MyParent.SetFormLanguage()
        SwitchOffButton(button_disabled)
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' With exactly Ctrl+Alt held, runs PhotometerTest instead. Otherwise it sizes the work arrays,
    ''' runs NanoCheck, and on success writes data and the original file with LastProtocol 2, which
    ''' reprints through PrintNanocheckResult. On an abort it closes the weighting window if it is
    ''' still open.
    ''' </summary>
    Private Sub cmdNano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNano.Click
        ' Nanocheck
        Dim button_disabled As Boolean = False

        Try

            MyParent._Software.Abbrechen = False

            ' The PhotometerTest path returns at once. Nothing has been switched off at that
            ' point, so skipping the cleanup leaves no control changed.
            If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                ' nur wenn Ctrl und Alt gleichzeitig gedrückt, dann Photometertest ermöglichen!
                PhotometerTest()
                Exit Sub
            End If

            ' U is the upper bound, so each array below gets U + 1 elements, one per entry of
            ' NanoExt1. For example, eight entries give U = 7 and arrays indexed 0 to 7.
            Dim U As Integer = MyParent._Ref_Test_Values.NanoExt1.GetUpperBound(0)

            ' ReDim without Preserve drops the previous run's values and gives zero-filled arrays
            ' of the new size.
            ReDim NanoNull(U)
            NanoNull.Initialize()
            ReDim NanoWert1(U)
            NanoWert1.Initialize()
            ReDim NanoWert2(U)
            NanoWert2.Initialize()

            ReDim NanoNullB(U)
            NanoNullB.Initialize()
            ReDim NanoWert1B(U)
            NanoWert1B.Initialize()
            ReDim NanoWert2B(U)
            NanoWert2B.Initialize()

            ReDim NanoE1(U)
            NanoE1.Initialize()
            ReDim NanoE2(U)
            NanoE2.Initialize()
            ReDim NanoRes1(U)
            NanoRes1.Initialize()
            ReDim NanoRes2(U)
            NanoRes2.Initialize()

            ' Switches off btnTrennen and mnTrennen only if they are enabled; button_disabled
            ' tells SwitchOffButton at the end.
            If MyParent.btnTrennen.Enabled Then
                button_disabled = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If


            ' The expired flag is reset before each run.
            MyParent.Nanocheck_Is_Expired = False

            ' Every run asks for the lot again. It zeroes only the first element, so U stays the
            ' same on the next click, and the lot's values stay for the original and the print.
            MyParent._Ref_Test_Values.NanoExt1(0) = 0
            MyParent.SetProtocolLanguage()
            Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdNano")
            MyParent.SetFormLanguage()

            ' True only for a completed check. On False the abort branch below tidies up.
            Dim Messung As Boolean = NanoCheck()

            If Messung = True Then

                MyParent._Writer.Save_Message = "   --- NANOCHECK test performed by user " & MyParent._MN_User.User_Name

                ' The NANOCHECK data is built before the original file is saved.
                MakeNANOCHECK_Data()
                SaveOriginalFile()

                cmdDrucken.Enabled = True
                LastProtocol = 2

            Else
                ' NANOCHECK Gewichtungs-Screen schließen, da Messung abgebrochen
                If MyParent._Nano_Anzeige_Fenster IsNot Nothing Then
                    ' Close is called only on an existing, undisposed window, because closing a
                    ' disposed form throws ObjectDisposedException.
                    If Not MyParent._Nano_Anzeige_Fenster.IsDisposed Then
                        MyParent._Nano_Anzeige_Fenster.Close()
                    End If
                End If
                MyParent._Writer.Save_Message = "   --- NANOCHECK test aborted by user " & MyParent._MN_User.User_Name
                ' The running flag is cleared here on the abort path.
                MyParent._Software.NanocheckIsRunning = False
            End If


        Catch ex As Exception
            WriteError("Sub cmdNano_Click", ex)
        End Try

        ' Runs after success, abort and caught exceptions, but not after the PhotometerTest exit.
        SwitchOffButton(button_disabled)
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Hands the stray light test, variant 0, to StreulichtMessen together with the click's sender
    ''' and e; afterwards only the progress bar is hidden here.
    ''' </summary>
    Private Sub cmdStreulicht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStreulicht.Click
        ' Streulicht-Test
        StreulichtMessen(0, sender, e)
        ProgressBar1.Visible = False

    End Sub

    ''' <summary>
    ''' Same as cmdStreulicht_Click but with variant 1.
    ''' </summary>
    Private Sub cmdStreulicht2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStreulicht2.Click
        ' Streulicht-Test
        StreulichtMessen(1, sender, e)

        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' The connection, compatibility and empty-cuvette checks run for every device type. A UV_VIS
    ''' device then runs Lampenlinie mode 2, once or, with Ctrl+Alt, ten times with statistics for
    ''' three channels and two scan points. A VIS device hands the reproducibility choice to
    ''' DoHolmiumScan.
    ''' </summary>
    Private Sub cmdWL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWL.Click
        ' Wellenlängen-Reproduzierbarkeit aller Monochromatoren

        Dim button_disabled As Boolean = False
        Dim DoReproducibilityTest As Boolean = False

        Try
            MyParent._Software.Abbrechen = False
            ' The key state is read once at the start, so releasing Ctrl+Alt during the checks
            ' does not change the chosen variant.
            If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                '-- Reproduzierbarkeitstest 10 mal durchführen 
                DoReproducibilityTest = True
            End If
            '-- Prüfen der Schnittstelle
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()

            '-- Auf registriertes Gerät prüfen
            If Not MyParent.CheckConnection(sender, e) Then
                ' When CheckConnection fails, the handler beeps, halts and returns while no
                ' control has been switched off yet.
                System.Media.SystemSounds.Hand.Play()
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            '-- Auf kompatibles Gerät prüfen
            If MyParent._Geraet.IsIncompatible Then
                MyParent.ShowWarnMessage()
            End If

            If Not IsCuvetteClear() Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Only this branch switches off btnTrennen, so a VIS device leaves button_disabled
            ' False.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                If MyParent.btnTrennen.Enabled Then
                    button_disabled = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If
                If DoReproducibilityTest Then
                    '----------------------------------------------------------
                    ' 10 Wiederholungen des Tests zur Prüfung der
                    ' Wellenlängen-Reproduzierbarkeit
                    '----------------------------------------------------------
                    Dim cntr As Integer = 0
                    ' Three reference values, one per channel, taken from Reproduzierbarkeit(i)(0)
                    ' after the series.
                    Dim tmpHub(2) As Double

                    ' tmpOD, tmpWert1 and tmpWert2 hold one value per run for channels 0, 1 and 2,
                    ' from Reproduzierbarkeit(i)(1).
                    Dim tmpWert1(9) As Double
                    Dim tmpWert2(9) As Double
                    Dim tmpOD(9) As Double

                    ' Means of the scan points at the two fixed EPoint indices over the ten runs;
                    ' they feed auflösungsfehler.
                    Dim a_tmpHub(1) As Double ' Errechneter tmpHub

                    Dim Smax(2) As Double        ' Maxwert D2, Vis und UV
                    Dim Smin(2) As Double        ' Minwert, ''  '' ''  ''

                    Dim position As Int32 = 0 ' für Positionierungszwecke

                    Application.UseWaitCursor = True
                    MyParent._Geraet.IstLampentest = True
                    MyParent.SetProtocolLanguage()
                    Überschrift2 = "Contoso QUARIRIA® UV/VIS : " & MyParent._lang.GetLangVal("frmKennlinien", "Repro")
                    MyParent.SetFormLanguage()
                    SetAutomaticTrue()
                    MyParent._Perform_Scan = True
                    cntr = 0
                    Do
                        ' Mode 2 with the reproducibility flag and run numbers 1 to 10. Each
                        ' success must refill Reproduzierbarkeit for the reads below.
                        Dim ErfolgreichGewesen As Boolean = Lampenlinie(2, True, cntr + 1, True)
                        If ErfolgreichGewesen = True Then
                            tmpOD(cntr) = Reproduzierbarkeit(0)(1)
                            tmpWert1(cntr) = Reproduzierbarkeit(1)(1)
                            tmpWert2(cntr) = Reproduzierbarkeit(2)(1)
                        Else
                            ' After an abort cntr stays at 9 or less, so the evaluation is
                            ' skipped.
                            SetClear()
                            Exit Do
                        End If
                        cntr += 1
                    Loop Until cntr > 9
                    If cntr > 9 Then
                        ' These (0) entries are read once after the loop, so they come from the
                        ' tenth run.
                        tmpHub(0) = Reproduzierbarkeit(0)(0)
                        tmpHub(1) = Reproduzierbarkeit(1)(0)
                        tmpHub(2) = Reproduzierbarkeit(2)(0)
                        ' Berechnung beginnt hier
                        'Mittelwert
                        Dim tmpHubSum(2) As Double
                        cntr = 0
                        Do
                            tmpHubSum(0) += tmpOD(cntr)
                            tmpHubSum(1) += tmpWert1(cntr)
                            tmpHubSum(2) += tmpWert2(cntr)
                            position = 749
                            ' Reads MyParent._Scans(0) to (9), so at least ten scans must exist,
                            ' each with at least 1800 points, because index 1799 is read.
                            a_tmpHub(0) += MyParent._Scans(cntr).EPoint(position)
                            position = 1799
                            a_tmpHub(1) += MyParent._Scans(cntr).EPoint(position)
                            cntr += 1
                        Loop Until cntr > 9
                        ' Divides each sum by 10 to get the means over the runs.
                        tmpHubSum(0) /= 10
                        tmpHubSum(1) /= 10
                        tmpHubSum(2) /= 10
                        a_tmpHub(0) /= 10
                        a_tmpHub(1) /= 10
                        ' Maximae und Minima:
                        Smax(0) = 0.0#
                        ' Same seeds of 0 and 9999 as in the VIS series, for each of the three
                        ' channels.
                        Smax(1) = 0.0#
                        Smax(2) = 0.0#
                        Smin(0) = 9999.0#
                        Smin(1) = 9999.0#
                        Smin(2) = 9999.0#
                        cntr = 0
                        Do
                            If tmpOD(cntr) > Smax(0) Then Smax(0) = tmpOD(cntr)
                            If tmpOD(cntr) < Smin(0) Then Smin(0) = tmpOD(cntr)
                            If tmpWert1(cntr) > Smax(1) Then Smax(1) = tmpWert1(cntr)
                            If tmpWert1(cntr) < Smin(1) Then Smin(1) = tmpWert1(cntr)
                            If tmpWert2(cntr) > Smax(2) Then Smax(2) = tmpWert2(cntr)
                            If tmpWert2(cntr) < Smin(2) Then Smin(2) = tmpWert2(cntr)
                            cntr += 1
                        Loop Until cntr > 9
                        'Abweichung
                        Dim tmpAbw(2) As Double
                        Dim auflösungsfehler(1) As Double
                        cntr = 0
                        Do
                            ' Sums the squared deviations per channel and at both scan points,
                            ' against the unrounded means.
                            tmpAbw(0) += Math.Pow(tmpHubSum(0) - tmpOD(cntr), 2)
                            tmpAbw(1) += Math.Pow(tmpHubSum(1) - tmpWert1(cntr), 2)
                            tmpAbw(2) += Math.Pow(tmpHubSum(2) - tmpWert2(cntr), 2)
                            position = 749
                            auflösungsfehler(0) += Math.Pow(a_tmpHub(0) - MyParent._Scans(cntr).EPoint(position), 2)
                            position = 1799
                            auflösungsfehler(1) += Math.Pow(a_tmpHub(1) - MyParent._Scans(cntr).EPoint(position), 2)
                            cntr += 1
                        Loop Until cntr > 9
                        'Standartabweichung
                        tmpAbw(0) = 3 * Math.Sqrt(tmpAbw(0) / 9)
                        MyParent.GetError(tmpAbw(0))
                        tmpAbw(0) = Math.Round(tmpAbw(0), MyParent._Messungen.FehlerStellen)
                        tmpAbw(1) = 3 * Math.Sqrt(tmpAbw(1) / 9)
                        MyParent.GetError(tmpAbw(1))
                        tmpAbw(1) = Math.Round(tmpAbw(1), MyParent._Messungen.FehlerStellen)
                        tmpAbw(2) = 3 * Math.Sqrt(tmpAbw(2) / 9)
                        MyParent.GetError(tmpAbw(2))
                        tmpAbw(2) = Math.Round(tmpAbw(2), MyParent._Messungen.FehlerStellen)

                        ' The two scan-point spreads use the same three-sigma formula and
                        ' rounding.
                        auflösungsfehler(0) = 3 * Math.Sqrt(auflösungsfehler(0) / 9)
                        MyParent.GetError(auflösungsfehler(0))
                        auflösungsfehler(0) = Math.Round(auflösungsfehler(0), MyParent._Messungen.FehlerStellen)
                        auflösungsfehler(1) = 3 * Math.Sqrt(auflösungsfehler(1) / 9)
                        MyParent.GetError(auflösungsfehler(1))
                        auflösungsfehler(1) = Math.Round(auflösungsfehler(1), MyParent._Messungen.FehlerStellen)

                        ' MakeRepructivity_Data receives the means before the one-decimal rounding
                        ' that follows.
                        MakeRepructivity_Data(tmpHub, tmpHubSum, tmpAbw, a_tmpHub, auflösungsfehler, Smax, Smin)
                        tmpHubSum(0) = Math.Round(tmpHubSum(0), 1)
                        tmpHubSum(1) = Math.Round(tmpHubSum(1), 1)
                        tmpHubSum(2) = Math.Round(tmpHubSum(2), 1)

                        a_tmpHub(0) = Math.Round(a_tmpHub(0), 1)
                        a_tmpHub(1) = Math.Round(a_tmpHub(1), 1)

                        cmdDrucken.Enabled = True
                        LastProtocol = 4

                        Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                        Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        meld = "   --- wavelength test including wavelength reproducibility performed and "
                        If result = vbYes Then
                            ' LastProtocol 4 and PrintTest(3) pair up again, so a reprint gives
                            ' this same protocol.
                            PrintTest(3)
                            meld &= "printed "
                        Else
                            meld &= "not printed "
                        End If
                        meld &= "by user " & MyParent._MN_User.User_Name
                        MyParent._Writer.Save_Message = meld
                        MyParent._Log_Writer.WriteLog(meld, 3, 1030)
                    End If

                Else
                    '--------------------------------------------------------------
                    ' normaler D2-Lampenlinien-Test
                    '--------------------------------------------------------------

                    MyParent._Geraet.IstLampentest = True
                    MyParent.SetProtocolLanguage()
                    Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "Test4")
                    MyParent.SetFormLanguage()
                    SetAutomaticTrue()
                    MyParent._Perform_Scan = True
                    ' Single run, mode 2, with −99 as the run number; the last argument is True
                    ' here, unlike the single VIS test.
                    Dim messung As Boolean = Lampenlinie(2, False, -99, True)
                    If messung = True Then
                        ' The lines from WLZeile are copied to Zeile1 to Zeile3 before
                        ' PrintTest(3), so both the print now and a later reprint use this run's
                        ' lines.
                        Zeile1 = WLZeile(0) : Zeile2 = WLZeile(1) : Zeile3 = WLZeile(2)
                        Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                        Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If result = vbYes Then
                            PrintTest(3)
                            meld = "   --- wavelength test performed and printed by user " & MyParent._MN_User.User_Name
                            MyParent._Writer.Save_Message = meld
                        Else
                            meld = "   --- wavelength test performed and not printed by user " & MyParent._MN_User.User_Name
                            MyParent._Writer.Save_Message = meld
                        End If
                        ' Whichever branch built it, the message is logged once here.
                        MyParent._Log_Writer.WriteLog(meld, 3, 1030)

                        ' Lamp data and the original file are written after the print question.
                        MakeLamp_Data()
                        SaveOriginalFile()
                        cmdDrucken.Enabled = True
                        LastProtocol = 4
                    Else
                        SetClear()
                    End If

                End If
            End If
            ' This is a separate If, not an ElseIf. A VIS device reaches it after the shared
            ' checks; a UV_VIS device never matches it.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
                DoHolmiumScan(DoReproducibilityTest)
            End If

        Catch ex As Exception
            WriteError("Sub cmdLampeD2_Click", ex)
        End Try
        ' This cleanup is skipped by the early Exit Sub paths only.
        MyParent.SetFormLanguage()
        Application.UseWaitCursor = False
        SwitchOffButton(button_disabled)
        ProgressBar1.Visible = False
    End Sub

#End Region

#Region " Toolbar Rauschen "
    ''' <summary>
    ''' Releasing any key resets the cmdRauschen tooltip to the default VIS variant without a cell.
    ''' </summary>
    Private Sub frmKennlinien_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        '-- Tooltip im express test erstellen
        Dim tp As ToolTip = ToolTip1
            Dim txt As String = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen")
            txt &= " (VIS, no Cell)"
            tp.SetToolTip(cmdRauschen, txt)


    End Sub
    ''' <summary>
    ''' Sets the cmdRauschen tooltip to the variant the held keys select in cmdRauschen_Click:
    ''' Ctrl+Alt for UV with a cell, Ctrl for UV without, Alt for VIS with a cell. The UV texts
    ''' appear whatever the device type, but the click honours Ctrl only on UV_VIS. With no matching
    ''' keys the tooltip is left as it is.
    ''' </summary>
    Private Sub frmKennlinien_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            '-- Tooltip im express test erstellen
            Dim tp As ToolTip = ToolTip1
                Dim txt As String = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen")
                txt &= " (VIS, no Cell)"
                If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                    txt = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen")
                    txt &= " (UV, with Cell)"
                    tp.SetToolTip(cmdRauschen, txt)
                ElseIf Control.ModifierKeys = (Keys.Control) Then
                    txt = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen")
                    txt &= " (UV, no Cell)"
                    tp.SetToolTip(cmdRauschen, txt)
                ElseIf Control.ModifierKeys = (Keys.Alt) Then
                    txt = MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen")
                    txt &= " (VIS, with Cell)"
                    tp.SetToolTip(cmdRauschen, txt)
                End If
        Catch ex As Exception
            WriteError("Sub frmKennlinien_KeyDown", ex)
        End Try
    End Sub

#End Region

#Region " Rauschen / Auflösung "

    ''' <summary>
    ''' Runs the signal-to-noise test on a UV_VIS or VIS device after a confirmation that names the
    ''' wavelengths and the cuvette state. On success it logs, writes the signal data and the
    ''' original file, and sets LastProtocol 5. The form-level IsUVNS and WithCuvette carry the
    ''' chosen variant to the rest of the form.
    ''' </summary>
    Private Sub cmdRauschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRauschen.Click
        ' Rauschen messen, optional mit Kuvette
        '  Das Rauschen nur mit UV-Minus-Pin wird nicht mehr gemessen, da die UV/VIS kein CarlZeiss--Gerät mehr ist

        Dim button_disabled As Boolean = False
        ' Both flags are reset on every click, so a variant chosen earlier does not carry over.
        IsUVNS = False
        WithCuvette = False

        Try

            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()

            Dim meld As String = String.Empty
            Dim result As Integer = 0

            MyParent._Software.Abbrechen = False


            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then

                ' In VB = binds tighter than And, so this reads as "exactly Ctrl held" and "device
                ' is UV_VIS".
                If Control.ModifierKeys = Keys.Control And MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    IsUVNS = True
                End If

                ' Ctrl+Alt on UV_VIS sets both flags. On a VIS device Ctrl or Ctrl+Alt sets
                ' neither, which gives the plain VIS test without a cell.
                If Control.ModifierKeys = (Keys.Control Or Keys.Alt) And MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                    WithCuvette = True
                    IsUVNS = True
                End If

                ' Alt alone sets WithCuvette on either device type.
                If Control.ModifierKeys = Keys.Alt Then
                    WithCuvette = True
                End If

                ' Here the controls are switched off before the checks, so every early exit below
                ' calls SwitchOffButton itself.
                If MyParent.btnTrennen.Enabled Then
                    button_disabled = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                ' Prüfen der Kommunikation und ggf. Verbindung herstellen
                If Not MyParent.CheckConnection(sender, e) Then

                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)

                    SwitchOffButton(button_disabled)
                    Exit Sub
                End If

                ' Auf kompatibles Gerät prüfen
                If MyParent._Geraet.IsIncompatible Then
                    MyParent.ShowWarnMessage()
                End If


                ' The empty Then branch skips the empty-cuvette check when a cuvette is expected.
                If WithCuvette Then
                Else
                    '-- Küvette leer?
                    If Not IsCuvetteClear() Then
                        System.Media.SystemSounds.Hand.Play()
                        SwitchOffButton(button_disabled)
                        Exit Sub
                    End If
                End If

                meld = MyParent._lang.GetLangVal("frmEinstellungen", "SN-Test") & vbCrLf & vbCrLf
                If IsUVNS Then
                    ' The listed wavelengths only label the prompt; which range is measured
                    ' depends on IsUVNS as read elsewhere.
                    meld &= "220 - 260 - 280 - 334 - 366 nm"
                Else
                    meld &= "345 - 436 - 540 - 585 - 700 nm"
                End If
                meld &= vbCrLf & vbCrLf
                If WithCuvette Then
                    meld &= MyParent._lang.GetLangVal("frmKennlinien", "CalCuvette")
                Else
                    meld &= MyParent._lang.GetLangVal("frmScandaten", "chkLuft") & vbCrLf
                    meld &= MyParent._lang.GetLangVal("frmKennlinien", "NoCuvette")
                End If

                result = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                ' Declining returns after restoring the controls, without measuring or logging.
                If result = vbNo Then
                    SwitchOffButton(button_disabled)
                    Exit Sub
                Else
                    ' SignalNoise gets the cuvette choice directly; IsUVNS is not passed and stays
                    ' in the form-level field.
                    Dim Messung As Boolean = SignalNoise(WithCuvette)

                    If Messung = True Then
                        meld = MyParent._lang.GetLangVal("General", "LampTestReady")
                        result = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                        meld = "   --- signal-to-noise test performed and "
                        ' The heading is set whether printed now or not, so a later reprint
                        ' uses it as well.
                        MyParent.SetProtocolLanguage()
                        Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "StatExt2")
                        MyParent.SetFormLanguage()
                        If result = vbYes Then
                            PrintTest(5)
                            meld &= "printed "
                        Else
                            meld &= "not printed "
                        End If
                        meld &= "by user " & MyParent._MN_User.User_Name
                        MyParent._Writer.Save_Message = meld
                        MyParent._Log_Writer.WriteLog(meld, 3, 1030)

                        ' Hands the chkStatistik state to MakeSignal_Data.
                        If chkStatistik.Checked Then
                            MakeSignal_Data(True)
                        Else
                            MakeSignal_Data(False)
                        End If

                        SaveOriginalFile()

                        cmdDrucken.Enabled = True

                        ' LastProtocol 5 lets cmdDrucken reprint with PrintTest(5).
                        LastProtocol = 5

                    End If
                End If

            End If

        Catch ex As Exception
            WriteError("Sub cmdRauschen_Click", ex)
        End Try

        MyParent.SetFormLanguage()

        SwitchOffButton(button_disabled)

        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Runs Lampenlinie mode 3 on a UV_VIS device only, under the TestAufl heading. On success it
    ''' offers PrintTest(4), logs, and sets LastProtocol 6.
    ''' </summary>
    Private Sub cmdAuflösung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAuflösung.Click
        ' Auflösung prüfen
        Dim button_disabled As Boolean = False


        Try

            MyParent._Software.Abbrechen = False


            '-- Prüfen der Schnittstelle
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()


            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then

                MyParent.SetProtocolLanguage()
                Überschrift2 = MyParent._lang.GetLangVal("frmEinstellungen", "TestAufl")
                MyParent.SetFormLanguage()


                ' Switches off btnTrennen and mnTrennen only if they are enabled and records that
                ' for SwitchOffButton.
                If MyParent.btnTrennen.Enabled Then
                    button_disabled = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If


                If MyParent._Geraet.IsIncompatible Then
                    MyParent.ShowWarnMessage()
                End If

                SetAutomaticTrue()
                ' Mode 3 with −99 as the run number.
                Dim Messung As Boolean = Lampenlinie(3, False, -99, False)

                If Messung = True Then
                    Dim meld As String = MyParent._lang.GetLangVal("General", "LampTestReady")
                    Dim result As Integer = MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    meld = "   --- toluole test performed and "

                    If result = vbYes Then
                        PrintTest(4)
                        meld &= "printed "

                    Else
                        meld &= "not printed "
                    End If

                    meld &= "by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = meld
                    MyParent._Log_Writer.WriteLog(meld, 3, 1030)

                    LastProtocol = 6

                    ' Here IstLampentest is set only after a successful run, while the lamp tests
                    ' set it before measuring.
                    MyParent._Geraet.IstLampentest = True
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdAuflösung_Click", ex)
        End Try

        MyParent.SetFormLanguage()

        SwitchOffButton(button_disabled)

        ProgressBar1.Visible = False
    End Sub
#End Region

#Region " Cancel "

    ''' <summary>
    ''' Only closes the form; it does not touch MyParent._Software.Abbrechen.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' Abbruch

        Me.Close()

    End Sub


#End Region

#Region " cmdDrucken_Click "
    ''' <summary>
    ''' Reprints according to LastProtocol, which the test handlers set on success. Value 2 uses the
    ''' NANOCHECK printout; the others map to PrintTest codes.
    ''' </summary>
    Private Sub cmdDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        'Drucken

        Try

            'Drucken
            Select Case LastProtocol

                Case 0 ' nach VIS-Lampenlinie
                    PrintTest(0)

                Case 1 ' UV-Lampenlinie
                    PrintTest(1)

                Case 2 ' Nanocheck
                    PrintNanocheckResult()

                Case 3 ' D2-Lampenlinie
                    PrintTest(2)

                Case 4 ' Reproduzierbarkeit
                    ' Value 4 is shared by the VIS reproducibility series and both wavelength
                    ' tests, which all print with PrintTest(3).
                    PrintTest(3)

                Case 5 ' Signal-Rausch-Test
                    PrintTest(5)
                Case Else
                    ' Any value without a case only beeps.
                    System.Media.SystemSounds.Hand.Play()
            End Select

        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        End Try

    End Sub
#End Region

End Class
