' Event handlers for the nanocheck form, which runs a check against a reference lot, loads lot
' definitions from the internet and deletes stored lot files. cmdOK_Click checks the input and
' writes a check file for a new check. It then turns each reference sample into a tolerance range,
' fills the parent's nanocheck display window and starts the run with GoNanocheck.
' cmdBeipackzettel_Click readies the fields for typing in a lot by hand. cmdInternet_Click fills
' the shared ds/dt and lstLots2 with the lots offered online, and cmdAll_Click relies on that: it
' reads dt.Rows(i) by the same index as lstLots2, so it must run after cmdInternet_Click.
' IsNewCheck and IstBeipackzettel carry the chosen mode from the setup handlers into cmdOK_Click.
Partial Friend Class frmNanocheck
    Inherits System.Windows.Forms.Form


#Region "Events"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim sMsg As String = String.Empty
        ' Clears the out-of-range flag and marks a nanocheck as running before any validation, so
        ' these two flags are set even when a check below ends the method early.
        MyParent._Geraet.OutOfRange = False
        MyParent._Software.NanocheckIsRunning = True
        'Setzt für das Nano_Anzeige_Fenster das LOT
        MyParent._Nano_Anzeige_Fenster.Get_LOT = txtLOT2.Text.Trim()
        ' Set to True only when this method disables the parent's disconnect controls, so the code
        ' after the Try re-enables them, whether the run finished or an exception was caught.
        Dim Need_Reconnect As Boolean = False
        Dim myValues()() As String = Nothing
        Try
            ' Connects first if no connection exists yet, so the connection-type test below sees
            ' the current device.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                MyParent.Connect()
            End If

            ' The full check runs only when the connection type equals GarraVio or QuaririaVIS.
            ' Any other type only re-checks the connection and halts the measurement if that check
            ' fails.
            If MyParent._Geraet.ConnectionType = _
            MyParent._Geraet.Devices.GarraVio Or _
            MyParent._Geraet.ConnectionType = MyParent._Geraet.Devices.QuaririaVIS Then

                Dim IsError As String = String.Empty
                ' Which fields are required depends on how the lot was set up. A downloaded lot
                ' must be selected in lstLots, while a lot entered by hand (IstBeipackzettel)
                ' needs both a date and a lot number.
                If Not IstBeipackzettel Then
                    If lstLots.SelectedIndex < 0 Or lstLots.Text = String.Empty Then
                        System.Media.SystemSounds.Hand.Play()
                        lstLots.Focus()
                        Exit Sub
                    End If
                Else
                    If Me.txtDate.Text = String.Empty Or Me.txtLOT2.Text = String.Empty Then
                        System.Media.SystemSounds.Hand.Play()
                        txtDate.Focus()
                        Exit Sub
                    End If
                End If

                ' A failed connection check also turns off the application-wide wait cursor before
                ' leaving, so the form isn't left showing busy.
                If MyParent.CheckConnection(sender, e) = False Then
                    System.Media.SystemSounds.Hand.Play()
                    Windows.Forms.Application.UseWaitCursor = False
                    Exit Sub
                End If

                If MyParent._Geraet.IsIncompatible = True Then
                    MyParent.ShowWarnMessage()
                End If

                'Überprüfung ob der LOT schon mal eingelesen wurde oder schon in der Datenbank vorhanden ist
                If lstLots.Items.Contains(txtLOT2.Text.Trim) And IsNewCheck Then
                    System.Media.SystemSounds.Hand.Play()
                    IsError = MyParent._lang.GetLangVal("frmNanocheck", "CheckExists")
                    MessageBox.Show(IsError, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

                ' The date must have a slash as its third character and exactly four characters
                ' after it: two characters, a slash, four characters, seven in all. A date shorter
                ' than three characters makes Substring throw, and the Catch below logs that
                ' through WriteError and ends the method.
                If txtDate.Text.Substring(2, 1) <> "/" Then
                    System.Media.SystemSounds.Hand.Play()
                    txtDate.Focus()
                    Exit Sub
                End If

                If txtDate.Text.Substring(3).Length <> 4 Then
                    System.Media.SystemSounds.Hand.Play()
                    txtDate.Focus()
                    Exit Sub
                End If

                ' Runs before CheckValues so the values are validated in the form RemoveKomma
                ' leaves them.
                RemoveKomma()

                If Not CheckValues() Then Exit Sub

                ' Only a new check writes its definition file. If writing fails, the method stops
                ' before IsNewCheck is cleared, so the next click tries the write again.
                If IsNewCheck Then
                    If Not WriteCheckFile() Then
                        System.Media.SystemSounds.Hand.Play()
                        sMsg = MyParent._lang.GetLangVal("frmNanocheck", "Not Written")
                        MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
                ' The disconnect button and menu entry are disabled only if they were enabled,
                ' which keeps the restore at the end from enabling controls that started out
                ' disabled.
                If MyParent.btnTrennen.Enabled Then
                    Need_Reconnect = True
                    MyParent.btnTrennen.Enabled = False
                    MyParent.mnTrennen.Enabled = False
                End If

                ' Cleared once the file exists, so clicking OK again for the same lot neither
                ' rewrites the file nor trips the duplicate-lot check above.
                IsNewCheck = False

                ' An expired lot does not stop the check. It is warned about, logged, and reported
                ' to the parent through Nanocheck_Is_Expired, which otherwise gets reset to False.
                IstAbgelaufen = CheckDate()
                'Auswertefenster anzeigen
                If IstAbgelaufen Then
                    sMsg = MyParent._lang.GetLangVal("frmNanocheck", "NichtHaltbar")
                    MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    MyParent._Log_Writer.WriteLog(sMsg, 1, 1010)
                    MyParent.Nanocheck_Is_Expired = True
                Else
                    MyParent.Nanocheck_Is_Expired = False
                End If

                'Wellenlängen anzeigen lassen
                MyParent._Nano_Anzeige_Fenster.lblWL1.Text = txtWL1.Text
                MyParent._Nano_Anzeige_Fenster.lblWL2.Text = txtWL2.Text
                MyParent._Nano_Anzeige_Fenster.lblWL3.Text = txtWL3.Text
                MyParent._Nano_Anzeige_Fenster.lblWL4.Text = txtWL4.Text
                MyParent._Nano_Anzeige_Fenster.lblWL5.Text = txtWL5.Text
                MyParent._Nano_Anzeige_Fenster.lblWL6.Text = txtWL6.Text
                MyParent._Nano_Anzeige_Fenster.lblWL7.Text = txtWL7.Text
                MyParent._Nano_Anzeige_Fenster.lblWL8.Text = txtWL8.Text

                Dim delta As Double = 0
                Dim d_min As Double = 0
                Dim d_max As Double = 0
                ' Jagged array of eight rows, one per wavelength, each with two columns: column 0
                ' holds the range for sample row 1 (L1) and column 1 the range for sample row 2
                ' (L2).
                ReDim myValues(7)
                For i As Integer = 0 To 7
                    ReDim myValues(i)(1)
                Next

                myValues.Initialize()

                ' Must run before the NanoTolerance1 and NanoTolerance2 arrays are read, since the
                ' display window gets those arrays and each range below uses their per-wavelength
                ' delta.
                SetTolerances()

                MyParent._Nano_Anzeige_Fenster.Tolerance_1 = MyParent._Ref_Test_Values.NanoTolerance1
                MyParent._Nano_Anzeige_Fenster.Tolerance_2 = MyParent._Ref_Test_Values.NanoTolerance2

                'Werte für L1
                delta = MyParent._Ref_Test_Values.NanoTolerance1(0)
                ' Each range is the sample value plus or minus its delta: d_min = sample − delta
                ' and d_max = d_min + 2·delta. For sample "1.250" and delta 0.05 this gives "1.200
                ' - 1.300". Val reads only a leading number and uses only "." as the decimal
                ' point, and an empty box reads as 0, so delta 0.03 gives "-0.030 - 0.030".
                d_min = Val(txtSample1_1.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(0)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(1)
                d_min = Val(txtSample1_2.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(1)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(2)
                d_min = Val(txtSample1_3.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(2)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(3)
                d_min = Val(txtSample1_4.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(3)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(4)
                d_min = Val(txtSample1_5.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(4)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(5)
                d_min = Val(txtSample1_6.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(5)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(6)
                d_min = Val(txtSample1_7.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(6)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance1(7)
                d_min = Val(txtSample1_8.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(7)(0) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                'Werte für L2
                delta = MyParent._Ref_Test_Values.NanoTolerance2(0)
                ' Same calculation for the second sample row, using NanoTolerance2 and storing
                ' into column 1 of each row.
                d_min = Val(txtSample2_1.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(0)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(1)
                d_min = Val(txtSample2_2.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(1)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(2)
                d_min = Val(txtSample2_3.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(2)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(3)
                d_min = Val(txtSample2_4.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(3)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(4)
                d_min = Val(txtSample2_5.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(4)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(5)
                d_min = Val(txtSample2_6.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(5)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(6)
                d_min = Val(txtSample2_7.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(6)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                delta = MyParent._Ref_Test_Values.NanoTolerance2(7)
                d_min = Val(txtSample2_8.Text.Trim) - delta
                d_max = d_min + 2 * delta
                myValues(7)(1) = Format(d_min, "0.000") & " - " & Format(d_max, "0.000")

                MyParent._Nano_Anzeige_Fenster.lblL11.Text = myValues(0)(0)
                MyParent._Nano_Anzeige_Fenster.lblL12.Text = myValues(1)(0)
                MyParent._Nano_Anzeige_Fenster.lblL13.Text = myValues(2)(0)
                MyParent._Nano_Anzeige_Fenster.lblL14.Text = myValues(3)(0)
                MyParent._Nano_Anzeige_Fenster.lblL15.Text = myValues(4)(0)
                MyParent._Nano_Anzeige_Fenster.lblL16.Text = myValues(5)(0)
                MyParent._Nano_Anzeige_Fenster.lblL17.Text = myValues(6)(0)
                MyParent._Nano_Anzeige_Fenster.lblL18.Text = myValues(7)(0)

                MyParent._Nano_Anzeige_Fenster.lblL21.Text = myValues(0)(1)
                MyParent._Nano_Anzeige_Fenster.lblL22.Text = myValues(1)(1)
                MyParent._Nano_Anzeige_Fenster.lblL23.Text = myValues(2)(1)
                MyParent._Nano_Anzeige_Fenster.lblL24.Text = myValues(3)(1)
                MyParent._Nano_Anzeige_Fenster.lblL25.Text = myValues(4)(1)
                MyParent._Nano_Anzeige_Fenster.lblL26.Text = myValues(5)(1)
                MyParent._Nano_Anzeige_Fenster.lblL27.Text = myValues(6)(1)
                MyParent._Nano_Anzeige_Fenster.lblL28.Text = myValues(7)(1)
                ' With no eighth wavelength, the eighth row's ranges are blanked, since they would
                ' otherwise show a range built around 0 from the empty sample box.
                If txtWL8.Text = String.Empty Then
                    MyParent._Nano_Anzeige_Fenster.lblL18.Text = String.Empty
                    MyParent._Nano_Anzeige_Fenster.lblL28.Text = String.Empty
                End If
                'Alle Messwerte bauen
                MyParent._Nano_Anzeige_Fenster.lblM11.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM12.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM13.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM14.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM15.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM16.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM17.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM18.Text = String.Empty

                MyParent._Nano_Anzeige_Fenster.lblM21.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM22.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM23.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM24.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM25.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM26.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM27.Text = String.Empty
                MyParent._Nano_Anzeige_Fenster.lblM28.Text = String.Empty
                '---------
                'Messung Starten
                GoNanocheck()

            Else

                If MyParent.CheckConnection(sender, e) = False Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.HaltMeasurement(True)
                    Exit Sub
                End If


            End If
        Catch ex As Exception
            ' Any exception in the steps above is only logged, and control still reaches the
            ' reconnect restore below.
            WriteError("Sub cmdOK_Click", ex)
        End Try

        If Need_Reconnect Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Readies the form for a lot typed in from the package insert. It empties all sample values,
    ''' fills default deltas and wavelengths, and sets the flags that make cmdOK_Click treat the
    ''' entry as a new, manually entered check.
    ''' </summary>
    Private Sub cmdBeipackzettel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeipackzettel.Click
        '----------------------------------------------
        ' Nanocheck aus Beipackzettel manuell erstellen
        '----------------------------------------------
        Try

            GroupBox2.Enabled = True
            txtSample1_1.Text = String.Empty
            txtSample1_2.Text = String.Empty
            txtSample1_3.Text = String.Empty
            txtSample1_4.Text = String.Empty
            txtSample1_5.Text = String.Empty
            txtSample1_6.Text = String.Empty
            txtSample1_7.Text = String.Empty
            txtSample1_8.Text = String.Empty
            txtSample2_1.Text = String.Empty
            txtSample2_2.Text = String.Empty
            txtSample2_3.Text = String.Empty
            txtSample2_4.Text = String.Empty
            txtSample2_5.Text = String.Empty
            txtSample2_6.Text = String.Empty
            txtSample2_7.Text = String.Empty
            txtSample2_8.Text = String.Empty
            txtDelta1_1.Text = "0.05"
            txtDelta1_2.Text = "0.04"
            txtDelta1_3.Text = "0.03"
            txtDelta1_4.Text = "0.03"
            txtDelta1_5.Text = "0.03"
            txtDelta1_6.Text = "0.04"
            txtDelta1_7.Text = "0.03"
            ' The eighth deltas are filled based on whatever txtWL8 held before this reset,
            ' because txtWL8 is only cleared further down.
            If txtWL8.Text.Trim.Length > 0 Then
                txtDelta1_8.Text = "0.03"
            Else
                txtDelta1_8.Text = String.Empty
            End If
            txtDelta2_1.Text = "0.05"
            txtDelta2_2.Text = "0.04"
            txtDelta2_3.Text = "0.03"
            txtDelta2_4.Text = "0.03"
            txtDelta2_5.Text = "0.03"
            txtDelta2_6.Text = "0.04"
            txtDelta2_7.Text = "0.03"
            If txtWL8.Text.Trim.Length > 0 Then
                txtDelta2_8.Text = "0.03"
            Else
                txtDelta2_8.Text = String.Empty
            End If
            txtLOT2.Text = String.Empty
            txtDate.Text = String.Empty
            txtWL1.Text = "365"
            txtWL2.Text = "436"
            txtWL3.Text = "470"
            txtWL4.Text = "520"
            txtWL5.Text = "540"
            txtWL6.Text = "585"
            txtWL7.Text = "620"
            ' Leaves the eighth wavelength empty, so the block below disables the whole eighth
            ' column of sample, delta and wavelength boxes.
            txtWL8.Text = String.Empty

            If txtWL7.Text = String.Empty Then
                txtSample1_7.Enabled = False
                txtSample2_7.Enabled = False
                txtDelta1_7.Enabled = False
                txtDelta2_7.Enabled = False
                txtWL7.Enabled = False
            End If
            If txtWL8.Text = String.Empty Then
                txtSample1_8.Enabled = False
                txtSample2_8.Enabled = False
                txtDelta1_8.Enabled = False
                txtDelta2_8.Enabled = False
                txtWL8.Enabled = False
            End If

            ' IsNewCheck makes cmdOK_Click write the check file and reject a duplicate lot, and
            ' IstBeipackzettel switches its validation to the date and lot text boxes.
            IsNewCheck = True
            IstBeipackzettel = True

        Catch ex As Exception
            WriteError("Sub Button2_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the list of available lots as XML and shows the lot names in lstLots2. On success
    ''' with at least one row, it enables lstLots2 and cmdAll, which then downloads the selected
    ''' definitions from the same dt.
    ''' </summary>
    Private Sub cmdInternet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInternet.Click

        Dim sMsg As String = String.Empty
        ' The wait cursor and busy flag are set here and reset after the Try, so they clear
        ' whether the download succeeds or fails.
        Windows.Forms.Application.UseWaitCursor = True
        MyParent._Software.IsBusy = True

        Try
            sMsg = MyParent._lang.GetLangVal("General", "Wartenfenster")
            MyParent._MNMessage.txtLabel.Text = sMsg
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            sMsg = String.Empty

            lstLots2.Items.Clear()

            MyParent._Internet = New clsInternet
            MyParent._Internet.SetMyParent = MyParent
            ' The response text is saved to a temporary file in windows-1252 and read back from
            ' there into the DataSet, with the same encoding used on both sides.
            sMsg = MyParent._Internet.GetHTMLText(MyParent._HTTP.HttpPfadNanoCheck, "text/xml", 1, False)
            MyParent.ToolStripProgressBar1.Value = 90
            MyParent._Writer.SaveText(sMsg, frmUVIS.Data_Path & "\nano.tmp", System.IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

            ' Any earlier dataset is cleared and disposed before a new one replaces it, so lots
            ' from an earlier download don't stay in ds.
            If ds.Tables.Count > 0 Then ds.Tables.Clear()
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            ds = New DataSet

            ' Sets the dataset's culture to CI before reading the XML into it.
            ds.Locale = CI

            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")

            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(frmUVIS.Data_Path & "\nano.tmp", ds, enc)

            ' The temporary file is deleted once it has been read into ds.
            System.IO.File.Delete(frmUVIS.Data_Path & "\nano.tmp")

            MyParent.ToolStripProgressBar1.Value = 100

            ' Only the first table is used, and column 0 of each row is taken as the lot name. The
            ' order of lstLots2 therefore matches dt.Rows, which cmdAll_Click relies on.
            dt = ds.Tables(0)

            For i As Integer = 0 To dt.Rows.Count - 1
                row = dt.Rows(i)
                lstLots2.Items.Add(row(0).ToString.Trim)
            Next

            MyParent.StopUhrBeenden()

            If Not MyParent._Warten_Fenster Is Nothing Then
                If MyParent._Warten_Fenster.IsDisposed = False Then
                    MyParent._Warten_Fenster.Close()
                End If
            End If

            ' An empty list is reported to the user and logged, and it leaves lstLots2 and cmdAll
            ' in whatever enabled state they already had.
            If dt.Rows.Count > 0 Then
                sMsg = MyParent._lang.GetLangVal("frmNanocheck", "NewNanocheck")
                MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                sMsg = " - found " & dt.Rows.Count & " nanocheck lots on internet"
                MyParent._Log_Writer.WriteLog(sMsg, 3, 1050)
                lstLots2.Enabled = True
                cmdAll.Enabled = True
            Else
                sMsg = MyParent._lang.GetLangVal("frmUVIS", "NoUpdate")
                MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                sMsg = " - no nanochecks lots found on internet"
                MyParent._Log_Writer.WriteLog(sMsg, 1, 1055)
            End If

        Catch ex As Exception
            ' On error the exception is logged, a separate internet-access entry is written, and
            ' the wait window is closed. The cleanup after the Try then runs as on success.
            WriteError("Sub Button1_Click", ex)

            MyParent._Log_Writer.WriteLog(" - error during internet access to nanochecks lots", 0, 2005)

            MyParent.StopUhrBeenden()

            If Not MyParent._Warten_Fenster Is Nothing Then
                If MyParent._Warten_Fenster.IsDisposed = False Then
                    MyParent._Warten_Fenster.Close()
                End If
            End If


        End Try


        ' Runs on both the success and the error path. It hides the progress bar and the message
        ' window, clears the busy state and disposes the internet helper made above.
        MyParent.ToolStripProgressBar1.Visible = False

        Windows.Forms.Application.UseWaitCursor = False
        MyParent._Software.IsBusy = False
        MyParent._MNMessage.Hide()

        MyParent._Internet.Dispose()


    End Sub

    ''' <summary>
    ''' Deletes stored lot definition files. With a lot selected it deletes only that lot's file.
    ''' With nothing selected, an administrator can delete every file in the nanocheck folder after
    ''' confirming.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Dim itemp As String
        Dim aFiles() As String = Nothing

        Dim iAntwort As Integer = -99

        Dim sMsg As String = String.Empty
        Dim AllLots As Boolean = False

        Try

            ' An empty list leaves nothing to delete, so the method only beeps.
            If lstLots.Items.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' No selection means "delete all", which is refused for users who are not
            ' administrators.
            If lstLots.SelectedIndex = -1 Then
                If MyParent._MN_User.Is_Administrator = False Then
                    sMsg = MyParent._lang.GetLangVal("General", "NoRightFunction")
                    MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                Else
                    sMsg = MyParent._lang.GetLangVal("frmNanocheck", "AlleDatenLoeschen")
                    AllLots = True
                End If
            Else
                sMsg = MyParent._lang.GetLangVal("frmNanocheck", "SelectedDatenLoeschen")
            End If

            iAntwort = MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
            ' Anything other than Yes cancels without touching a file.
            If iAntwort <> DialogResult.Yes Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            Else

                ' Deletion is refused while no network is available, even though the files removed
                ' are local.
                If My.Computer.Network.IsAvailable = False Then
                    sMsg = MyParent._lang.GetLangVal("frmNanocheck", "NoNet")
                    MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If

                Windows.Forms.Application.UseWaitCursor = True
                MyParent._Software.IsBusy = True


                If AllLots Then
                    ' The whole list is cleared first, then every file in NanoCheck_Path is
                    ' deleted, whatever its name.
                    lstLots.Items.Clear()

                    aFiles = System.IO.Directory.GetFiles(MyParent.NanoCheck_Path)
                    If Not aFiles Is Nothing Then
                        If aFiles.GetUpperBound(0) > -1 Then
                            For i1 As Integer = 0 To aFiles.GetUpperBound(0)
                                If System.IO.File.Exists(aFiles(i1)) Then
                                    '----Alle Files löschen
                                    System.IO.File.Delete(aFiles(i1))
                                End If
                                ' A message is handed to the writer for each file in the listing,
                                ' whether or not it still existed at delete time.
                                MyParent._Writer.Save_Message = " --- nanocheck file " & aFiles(i1) & " deleted"
                            Next
                        End If
                    End If
                Else
                    'Nur den ausgewählten Lot löschen!
                    itemp = MyParent.NanoCheck_Path & "\nanocheck_" & lstLots.Text & ".def"

                    aFiles = System.IO.Directory.GetFiles(MyParent.NanoCheck_Path)

                    If Not aFiles Is Nothing Then
                        If aFiles.GetUpperBound(0) > -1 Then
                            For i As Integer = 0 To aFiles.GetUpperBound(0)
                                If aFiles(i) = itemp Then
                                    If System.IO.File.Exists(aFiles(i)) Then
                                        System.IO.File.Delete(aFiles(i))
                                    End If
                                    MyParent._Writer.Save_Message = " --- nanocheck file " & itemp & " deleted"

                                    lstLots.Items.Remove(lstLots.Text)
                                    Exit For
                                End If

                            Next


                        End If
                    End If
                End If
            End If

            ' Clears the list's text so that no lot stays shown as current after the delete.
            lstLots.Text = String.Empty

        Catch ex As Exception
            WriteError("Sub cmdDelete_Click", ex)
        Finally
            ' The file array is released in Finally, on both the normal and the error path.
            Erase aFiles
            aFiles = Nothing
        End Try


        ' The wait cursor and busy flag are reset after the Try, including after a caught
        ' exception. The early Exit Sub paths leave before either was set.
        Windows.Forms.Application.UseWaitCursor = False
        MyParent._Software.IsBusy = False

    End Sub

    ''' <summary>
    ''' Downloads, for each lot in lstLots2 not yet in lstLots, its definition text. It encrypts the
    ''' text and saves it as nanocheck_&lt;lot&gt;.def in NanoCheck_Path, then lists the lot in
    ''' lstLots.
    ''' </summary>
    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        '--------------------
        ' Kompletten Update
        '--------------------

        Try

            Windows.Forms.Application.UseWaitCursor = True
            MyParent._Software.IsBusy = True

            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True

            MyParent._Internet = New clsInternet
            MyParent._Internet.SetMyParent = MyParent

            Dim itemp As String = String.Empty
            Dim tmpSQL As String
            Dim tmpFileContents As String

            For i As Integer = 0 To lstLots2.Items.Count - 1
                If Not lstLots.Items.Contains(lstLots2.Items(i)) Then

                    ' Takes row i of dt for item i of lstLots2. This is valid only while lstLots2
                    ' still holds exactly the rows cmdInternet_Click loaded, in the same order.
                    row = dt.Rows(i)
                    itemp = row(0).ToString.Trim
                    ' The lot name becomes part of a file name, so any lot containing characters
                    ' not allowed in file names is skipped, with nothing downloaded or listed for
                    ' it.
                    If itemp.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
                        Continue For
                    End If
                    ' Column 2 holds the download address for the lot. Its placeholder "UPDATE" is
                    ' replaced by the lot name, so for lot "A1" the text "x?lot=UPDATE" becomes
                    ' "x?lot=A1".
                    tmpSQL = row(2).ToString.Trim

                    tmpSQL = tmpSQL.Replace("UPDATE", itemp)

                    tmpFileContents = MyParent._Internet.GetHTMLText(tmpSQL, "text/plain", 1, False)

                    MyParent.ToolStripProgressBar1.Value = 40

                    lstLots.Items.Add(itemp)

                    MyParent.ToolStripProgressBar1.Value = 60
                    ' The encryptor is used in sequence: the data is set, Encrypt is called, and
                    ' the result is read back into tmpFileContents before saving.
                    MyParent._Encryptor.Set_Data = tmpFileContents
                    MyParent._Encryptor.Encrypt()
                    tmpFileContents = MyParent._Encryptor.Get_Data

                    ' FileMode.Create overwrites any existing file for the same lot.
                    MyParent._Writer.SaveText(tmpFileContents, MyParent.NanoCheck_Path & "\nanocheck_" & itemp & ".def", System.IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

                    MyParent.ToolStripProgressBar1.Value = 70
                End If
            Next

            ' The stored-lot list is enabled only when at least one lot is now present.
            If lstLots.Items.Count > 0 Then
                lstLots.Enabled = True
            End If

            Windows.Forms.Application.UseWaitCursor = False
            MyParent.ToolStripProgressBar1.Visible = False
            ' Downloaded lots are not manual entries, so cmdOK_Click goes back to requiring a lot
            ' selected in lstLots.
            IstBeipackzettel = False

        Catch ex As Exception
            WriteError("Sub cmdAll_Click", ex)

            If Not MyParent._Internet Is Nothing Then
                MyParent._Internet.Dispose()
            End If
        End Try
        ' This cleanup runs after both the success and the error path. It closes the wait window,
        ' restores the cursor, hides the progress bar and clears the busy flag.
        MyParent.StopUhrBeenden()

        If Not MyParent._Warten_Fenster Is Nothing Then
            If MyParent._Warten_Fenster.IsDisposed = False Then
                MyParent._Warten_Fenster.Close()
            End If
        End If


        Windows.Forms.Application.UseWaitCursor = False

        MyParent.ToolStripProgressBar1.Visible = False
        MyParent._Software.IsBusy = False

        If Not MyParent._Internet Is Nothing Then
            MyParent._Internet.Dispose()
        End If

    End Sub

#End Region

End Class
