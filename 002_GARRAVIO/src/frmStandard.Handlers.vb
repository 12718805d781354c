Partial Friend Class frmStandard
    Inherits System.Windows.Forms.Form

#Region "New, Eigenschaften"

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        CI = System.Globalization.CultureInfo.InvariantCulture
        Eingang = New System.Text.StringBuilder
        ' F holds the coefficients F0 to F4 and Messung one record per measurement; both are
        ' indexed before anything else would allocate them.
        ReDim F(4)
        ReDim Messung(0)
        AlteWellenlänge = String.Empty
        AlteBezeichnung = String.Empty
        FirstCuvette = String.Empty
        TrübungsCheck = -1
    End Sub

    ''' <summary>
    ''' Must be set before the form loads: Load, Shown and the sample list read MyParent and the
    ''' sample list of the main window.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ListDS = MyParent.Batch_List
            ListTable = ListDS.Tables(0)
        End Set
    End Property

#End Region

#Region "Load, Shown, Closing"

    ''' <summary>
    ''' The main window opens the result window before this one, in mode 2 for the standard
    ''' methods and in mode 11 for the special methods; the mode decides which of the two this
    ''' window measures.
    ''' </summary>
    Private Sub frmStandard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            OnlineFenster = MyParent.Get_Online_Window
            IsStandard = OnlineFenster Is Nothing OrElse OnlineFenster.IsDisposed OrElse OnlineFenster.Is_Online <> 11
            DataDir = MyParent.Get_Method_Folder & "\special_methods.xml"
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            CreateExTable()

            For Each WL As String In New String() {"345", "365", "412", "436", "470", "520", "540", "550", "585", "620", "690", "800", "860"}
                lstWellenlänge.Items.Add(WL)
            Next
            Using Unit As New clsUnits
                Unit.SetMyParent = MyParent
                Unit.Get_List = lstEinheit
            End Using

            Set_Text()

            ' Standard methods are a factor and an intercept; special methods are chosen from the
            ' method file and calculated with the polynomial F4 to F0.
            lstMethoden.Visible = Not IsStandard
            txtFaktor.Visible = IsStandard
            txtAbschnitt.Visible = IsStandard
            Label2.Visible = IsStandard
            Label3.Visible = IsStandard
            For Each C As Control In New Control() {txtF4, txtF3, txtF2, txtF1, txtF0, lblHoch2, lblHoch3, lblHoch4, Label4, Label5, Label6, Label7, Label9, Label10, Label11, Label12}
                C.Visible = Not IsStandard
            Next

            InitializeLeftMethod()
            If Not IsStandard Then GetMetList()

            txtDezimalen.Text = "3"
            chkUseList.Checked = False
            chkNeuNull.Checked = True
            chkNeuNull.Enabled = False
            NullIstGemessen = False
            cmdWeiter.Visible = False
            rdbNTU.Checked = True
            rdbNTU.Visible = False
            rdbEBC.Visible = False
            ' The turbidity is measured by the UV photometer; clsRemoteControl shows the button
            ' when one is connected later.
            cmdTrübung.Visible = (MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS)
            cmdExcel.Enabled = False
            cmdOpenOffice.Enabled = False
            ' The stars mark the fields that must be filled in when measurements are saved.
            lblStern1.Visible = MyParent._Software.IsSave
            lblStern2.Visible = MyParent._Software.IsSave
            lblStern3.Visible = MyParent._Software.IsSave
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0
            SetGrey()
            ClearResult()

            ' Equal minimum and maximum sizes keep the window from being resized.
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmStandard_Load", ex)
        End Try
    End Sub

    Private Sub frmStandard_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If IsActivated Then Exit Sub
            IsActivated = True
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                cmdLIS.Enabled = OnlineFenster.cmdLIS.Enabled
            End If
            ' Ticking the box now, with IsActivated set, arms the sample list for the next OK.
            If ListTable.Rows.Count > 0 Then
                chkUseList.Checked = True
                chkUseList.Enabled = True
            End If
            txtBezeichnung.Focus()
        Catch ex As Exception
            WriteError("Sub frmStandard_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a wait for cmdWeiter, unlocks the result window and closes it when it holds no rows.
    ''' </summary>
    Private Sub frmStandard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Abbrechen = True
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Is_Locked = False
                If OnlineFenster.Grid1.Rows.Count < 1 Then OnlineFenster.Close()
            End If
        Catch ex As Exception
            WriteError("Sub frmStandard_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the designer Dispose before the components are disposed.
    ''' </summary>
    Private Sub CleanUp()
        Try
            RunList = False
            If ExTable IsNot Nothing Then ExTable.Dispose()
            If dt2 IsNot Nothing Then dt2.Dispose()
            If ds1 IsNot Nothing Then ds1.Dispose()
            ExTable = Nothing
            ExRow = Nothing
            ExportRow = Nothing
            ExportTable = Nothing
            ds1 = Nothing
            dt1 = Nothing
            dt2 = Nothing
            dr1 = Nothing
            dr2 = Nothing
            ListDS = Nothing
            ListTable = Nothing
            OnlineFenster = Nothing
            Eingang = Nothing
            F = Nothing
            Messung = Nothing
            MyParent = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors while logging are swallowed, so WriteError never throws to its caller.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            MyParent.WriteErrorM("Form " & Name & ", " & Caller & vbNewLine & e.ToString, e)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Set_Text()
        Try
            If IsStandard Then
                Me.Text = "MN - UV/VIS : " & MyParent._lang.GetLangVal("frmUVIS", "mnStandard")
            Else
                Me.Text = "MN - UV/VIS : " & MyParent._lang.GetLangVal("frmUVIS", "mnSonder")
            End If
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Parent_Title = Me.Text
            End If
            GroupBox1.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
            GroupBox2.Text = MyParent._lang.GetLangVal("General", "Probe")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmStandard", "GroupBox3")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmStandard", "Ergebnis")
            lblEinheit.Text = MyParent._lang.GetLangVal("Photometer", "Einheit")
            chkLuft.Text = MyParent._lang.GetLangVal("frmScandaten", "chkLuft")
            chkNeuNull.Text = MyParent._lang.GetLangVal("frmFarbe", "chkNeu")
            chkNTU.Text = MyParent._lang.GetLangVal("frmStandard", "chkNTU")
            chkUseList.Text = MyParent._lang.GetLangVal("General", "UseBatchList")
            chkKüvettenkennung.Text = MyParent._lang.GetLangVal("frmScandaten", "chkKuevette")
            lblExtinktion.Text = MyParent._lang.GetLangVal("General", "Extinktion")
            lblTransmission.Text = MyParent._lang.GetLangVal("frmStandard", "Transmission")
            lblSAK.Text = MyParent._lang.GetLangVal("frmStandard", "SAK")
            lblBezeichnung.Text = MyParent._lang.GetLangVal("General", "Bezeichnung") & " :"
            lblOrt.Text = MyParent._lang.GetLangVal("Photometer", "Ort") & " :"
            lblNummer.Text = MyParent._lang.GetLangVal("frmBioanalytik", "lblID") & " :"
            lblDezimalen.Text = MyParent._lang.GetLangVal("General", "Decimals")
            lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2")

            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdTrübung, MyParent._lang.GetLangVal("frmStandard", "Truebung"))
            ToolTip1.SetToolTip(cmdWeiter, MyParent._lang.GetLangVal("frmFarbe", "cmdWeiter"))
            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            ToolTip1.SetToolTip(chkUseList, MyParent._lang.GetLangVal("General", "ToolTipUseBatchList"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdDrucken, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdSaveReport, MyParent._lang.GetLangVal("frmStandard", "ToolTipSave"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(cmdLIS, MyParent._lang.GetLangVal("frmOnline", "ToolTipcmdLIS"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' No method chosen: every field empty, so the checks against the method's cuvette and
    ''' range do nothing.
    ''' </summary>
    Private Sub InitializeLeftMethod()
        LeftMethod = New frmUVIS.MethodParameter
        With LeftMethod
            .MethodNumber = String.Empty : .MethodName = String.Empty : .MethodType = String.Empty
            .CalculationType = String.Empty : .Unit = String.Empty : .Form = String.Empty
            .Decimals = String.Empty : .Cuvette = String.Empty : .Correction = String.Empty
            .Direction = String.Empty : .Wavelength1 = String.Empty : .Wavelength2 = String.Empty
            .Wavelength3 = String.Empty : .Wavelength4 = String.Empty
            .F0 = String.Empty : .F1 = String.Empty : .F2 = String.Empty : .F3 = String.Empty : .F4 = String.Empty
            .Range1 = String.Empty : .Range2 = String.Empty : .Time1 = String.Empty : .Time2 = String.Empty
            .IsScanKinetic = String.Empty : .ScanKineticNumber = String.Empty : .ScanKineticTime = String.Empty
            .MeasureTurbidity = String.Empty
        End With
    End Sub

#End Region

#Region "Messen"

    ''' <summary>
    ''' Measures one sample at the wavelength of lstWellenlänge and shows, exports and reports the
    ''' result. With the sample list armed it runs the list instead, and RunSampleList calls this
    ''' again for each row.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim SwitchOff As Boolean = False
        Dim WL As String = lstWellenlänge.Text.Trim
        Try
            ' The list flag is one-shot, as for the turbidity button.
            If RunList = True Then
                RunList = False
                RunSampleList(False)
                Exit Sub
            End If

            If Val(WL) <= 0 Then
                MyParent.SetControlRed(lstWellenlänge, MyParent._lang.GetLangVal("General", "WrongWL1"), True)
                Exit Sub
            End If

            If MyParent.CheckConnection(sender, e) = False Then
                System.Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                Exit Sub
            End If

            If MyParent._Geraet.IsIncompatible = True Then MyParent.ShowWarnMessage()

            MyParent._Com1.StopBarCode()
            If MyParent._Com1.Status = False Then
                MessageBox.Show(MyParent._lang.GetLangVal("General", "PhotometerError"), MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If MyParent.btnTrennen.Enabled = True Then
                SwitchOff = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            cmdOK.Enabled = False
            MyParent.StartMeasurement()
            ClearResult()

            If MyParent._Software.IsSave = True Then
                If CheckTextBox(txtBezeichnung, String.Empty, SwitchOff) = False Then Exit Sub
                If CheckTextBox(txtBezeichnung, AlteBezeichnung, SwitchOff) = False Then Exit Sub
                If CheckTextBox(txtOrt, String.Empty, SwitchOff) = False Then Exit Sub
                If CheckTextBox(txtNummer, String.Empty, SwitchOff) = False Then Exit Sub
            Else
                If txtBezeichnung.Text = String.Empty Or txtBezeichnung.Text = AlteBezeichnung Then txtBezeichnung.Text = (Counter + 1).ToString(CI)
            End If

            AlteBezeichnung = txtBezeichnung.Text
            MessungLäuft = True
            MyParent._MNMessage.Hide()

            If ProbeMessen(WL) Then
                ' The result is calculated and exported before HaltMeasurement clears OutOfRange.
                Berechnen()
                SaveExportDataset(-1)
                MessungFüllen()
                Counter += 1
                Eingang.Append(GetAbsProtocol())
                MyParent.HaltMeasurement(False)
            Else
                ' A failed sample may be measured again under the same name.
                AlteBezeichnung = String.Empty
                MyParent.HaltMeasurement(True)
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
            MyParent.HaltMeasurement(True)
        End Try

        MessungLäuft = False
        ' The form or its parent may be gone after the prompts and the message pumping.
        If Me.IsDisposed Or MyParent Is Nothing Then Exit Sub
        MyParent._MNMessage.Hide()
        SwitchOffButton(SwitchOff)
        cmdOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Takes the zero when none is valid for this wavelength (against air with an empty holder, or
    ''' with the zero cuvette), then the sample's absorbance into Extinktion, and the path length
    ''' into Schichtdicke. With cuvette recognition switched off the cuvette is the one
    ''' double-clicked among the calibration labels, and cmdWeiter confirms each step. False when
    ''' the measurement stopped.
    ''' </summary>
    Private Function ProbeMessen(ByVal WL As String) As Boolean
        Dim Antwort As String
        Dim Werte() As String
        Try
            Application.UseWaitCursor = True

            ' The zero is valid only at the wavelength it was taken at.
            If NullIstGemessen And WL <> MyParent._Com1.Last_Wave_Length_Position Then
                NullIstGemessen = False
                MessageBox.Show(MyParent._lang.GetLangVal("clsRemoteControl", "WaveLengthChanged"), MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If WL <> AlteWellenlänge Then NullIstGemessen = False

            If chkKüvettenkennung.Checked = True Then
                FirstCuvette = GetCuvetteFromLabel()
                If FirstCuvette = String.Empty Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmFarbe", "KuevetteWaehlen"), MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

            If Not NullIstGemessen Then
                MyParent._Com1.GoToW(WL, True, True)
                If Not MyParent._Com1.Status Then Return PhotometerFehler()

                If chkLuft.Checked Then
                    If chkKüvettenkennung.Checked = False AndAlso MyParent._Com1.GetCuvette.Trim <> "0" Then
                        If Not MyParent.RemoveCuvetteFromPhotometer Then Return False
                    End If
                ElseIf chkKüvettenkennung.Checked = False Then
                    ' A cuvette already in the holder counts as the zero cuvette when the user says
                    ' so; otherwise it is taken out and the zero cuvette asked for.
                    Select Case CheckForCuvette(1)
                        Case 0
                        Case -99, -55
                            If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then Return False
                        Case 10
                            Return FalscheKüvette()
                        Case Else
                            Return False
                    End Select
                    FirstCuvette = MyParent._Com1.GetCuvette.Trim
                    If Val(LeftMethod.Cuvette) > 0 And LeftMethod.Cuvette <> FirstCuvette Then Return FalscheKüvette()
                Else
                    If Not AufWeiterWarten(MyParent._lang.GetLangVal("frmUVIS", "MessageBox NullKuvette")) Then Return False
                End If

                MyParent._Com1.GetZero()
                If Not MyParent._Com1.Status Then Return PhotometerFehler()

                If Not chkLuft.Checked Then
                    If chkKüvettenkennung.Checked = False Then
                        If Not MyParent.RemoveCuvetteFromPhotometer Then Return False
                    Else
                        If Not AufWeiterWarten(MyParent._lang.GetLangVal("General", "ProbeEntfernen")) Then Return False
                    End If
                End If
                NullIstGemessen = True
                AlteWellenlänge = WL
            End If

            Antwort = MyParent._lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette") & vbNewLine & txtBezeichnung.Text
            If chkKüvettenkennung.Checked = False Then
                Select Case CheckForCuvette(0)
                    Case 0
                    Case -99, -55
                        If Not MyParent.InsertSampleCuvetteInPhotometer(Antwort) Then Return False
                    Case 10
                        Return FalscheKüvette()
                    Case Else
                        Return False
                End Select
                Antwort = MyParent._Com1.GetCuvette.Trim
                ' Against air any cuvette of the method may be used; otherwise the sample needs
                ' the type of the zero cuvette.
                If chkLuft.Checked Then FirstCuvette = Antwort
                If Antwort <> FirstCuvette Or (Val(LeftMethod.Cuvette) > 0 And LeftMethod.Cuvette <> Antwort) Then
                    NullIstGemessen = False
                    Return FalscheKüvette()
                End If
            Else
                If Not AufWeiterWarten(Antwort) Then Return False
            End If

            SetCuvetteLabel()
            GetCuvetteText(FirstCuvette, CInt(Val(WL)))

            If chkNTU.Checked Then
                SampleIsTurbid = Not CheckForTurbidity()
            Else
                TrübungsCheck = -1
                SampleIsTurbid = False
            End If

            Antwort = MyParent._Com1.GetExt
            If Not MyParent._Com1.Status Then Return PhotometerFehler()

            ' The absorbance is the second field of the reply, cut to three decimals as in the
            ' other measuring windows.
            Werte = Antwort.Replace(",", ".").Split(";"c)
            If Werte(1).StartsWith("-", StringComparison.Ordinal) Then
                Werte(1) = Werte(1).Substring(0, Math.Min(6, Werte(1).Length))
            Else
                Werte(1) = Werte(1).Substring(0, Math.Min(5, Werte(1).Length))
            End If
            Extinktion = Val(Werte(1).Replace("E", String.Empty))
            If Extinktion > 3.5 Then
                MyParent._Geraet.OutOfRange = True
                System.Media.SystemSounds.Hand.Play()
            End If

            ' A cuvette that was not removed only triggers a warning sound; the result stands.
            If chkKüvettenkennung.Checked = False Then
                If MyParent.RemoveCuvetteFromPhotometer = False Then System.Media.SystemSounds.Hand.Play()
            End If
            Return True
        Catch ex As Exception
            WriteError("Function ProbeMessen, WL = " & WL, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Shows the request in the message window and waits until cmdWeiter is clicked. False when
    ''' the window was closed meanwhile.
    ''' </summary>
    Private Function AufWeiterWarten(ByVal Meldung As String) As Boolean
        MyParent._MNMessage.txtLabel.Text = Meldung
        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
        System.Media.SystemSounds.Asterisk.Play()
        MyParent._MNMessage.Show()
        MyParent._MNMessage.BringToFront()
        Application.UseWaitCursor = False
        cmdWeiter.Visible = True
        Abbrechen = False
        Do
            Application.DoEvents()
        Loop Until Abbrechen
        If Me.IsDisposed Then Return False
        cmdWeiter.Visible = False
        Abbrechen = False
        MyParent._MNMessage.Hide()
        Application.UseWaitCursor = True
        Return True
    End Function

    Private Function FalscheKüvette() As Boolean
        Dim Meldung As String = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
        If Val(LeftMethod.Cuvette) > 0 Then Meldung &= vbNewLine & LeftMethod.Cuvette & " mm"
        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    Private Function PhotometerFehler() As Boolean
        MessageBox.Show(MyParent._lang.GetLangVal("General", "PhotometerError"), MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    Private Sub cmdWeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeiter.Click
        Abbrechen = True
    End Sub

#End Region

#Region "Ausgabe"

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Close()
    End Sub

    ''' <summary>
    ''' Prints one page per measurement; Ctrl shows the preview instead of the printer dialog.
    ''' </summary>
    Private Sub cmdDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDrucken.Click
        Try
            If Counter < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Using Dlg As New clsPrintDialog(False, MyParent._lang.GetLangVal("frmStandard", "Protokoll"), Control.ModifierKeys = Keys.Control)
                Seite = 0
                Dlg.SetMyParent = MyParent
                Dlg.Print_Document = PrintDocument1
                If Dlg.Print_Result = DialogResult.Cancel Or Dlg.Print_Result = DialogResult.Abort Then Exit Sub
                Seite = 0
                PrintDocument1.Print()
            End Using
        Catch ex As Exception
            WriteError("Sub cmdDrucken_Click", ex)
        End Try
    End Sub

    Private Sub cmdSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveReport.Click
        Try
            If Eingang.Length = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Dim Pfad As frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(MyParent._lang.GetLangVal("frmBericht", "SaveReport"), _
                MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT"), "*.txt", MyParent.Standard_Save_Path, String.Empty, 0, False)
            If Pfad.Result = DialogResult.OK Then
                If Pfad.Path = String.Empty Then System.Media.SystemSounds.Hand.Play() : Exit Sub
                MyParent._Writer.SaveText(Eingang.ToString, Pfad.Path, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                MyParent.Standard_Save_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path
            End If
        Catch ex As Exception
            WriteError("Sub cmdSaveReport_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the result window's rows to the LIMS, as its own LIS button does.
    ''' </summary>
    Private Sub cmdLIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLIS.Click
        Try
            If Counter < 1 Then Exit Sub
            If OnlineFenster Is Nothing OrElse OnlineFenster.IsDisposed Then Exit Sub
            If OnlineFenster.cmdLIS.Enabled = False Then Exit Sub
            OnlineFenster.cmdLIS_Click(sender, e)
        Catch ex As Exception
            WriteError("Sub cmdLIS_Click", ex)
        End Try
    End Sub

    Private Sub cmdExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExcel.Click
        SaveExTable(True)
    End Sub

    Private Sub cmdOpenOffice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenOffice.Click
        SaveExTable(False)
    End Sub

    ''' <summary>
    ''' Exports the measurements to Excel (True) or OpenOffice (False). A DataTable can belong to
    ''' only one DataSet, so after the first export the one it belongs to is used.
    ''' </summary>
    Private Sub SaveExTable(ByVal IsExcel As Boolean)
        Try
            ExTable.TableName = "STANDARD"
            If ExTable.DataSet Is Nothing Then
                Using MyDataset As New DataSet
                    MyDataset.Locale = CI
                    MyDataset.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(MyDataset, IsExcel, MyParent.Export_Data_Path, True)
                End Using
            Else
                MyParent.SaveOfficeTable(ExTable.DataSet, IsExcel, MyParent.Export_Data_Path, True)
            End If
        Catch ex As Exception
            WriteError("Sub SaveExTable, IsExcel = " & IsExcel.ToString, ex)
        End Try
    End Sub

#End Region

End Class
