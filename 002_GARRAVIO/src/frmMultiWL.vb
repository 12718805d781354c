''' <summary>
''' Multi-wavelength measurement (Messen > Multiwellenlänge, btnMultiWL, and from the autosampler
''' frmProbenwechsler): measures the zero and then samples at the wavelengths 1 to 4 of a
''' multi-wavelength method (type 1) with the raw values of the photometer, and writes one row per
''' wavelength into the result table (frmOnline, mode 4).
''' </summary>
Partial Friend Class frmMultiWL

#Region " Declarations "

    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Set when the autosampler opened this window. It then moves the samples and calls
    ''' MultiWLMessungNull and MultiWLMessungProbe itself, and cmdOK_Click only prepares.
    ''' </summary>
    Private Opener As frmProbenwechsler = Nothing
    Private OnlineFenster As frmOnline = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    Private dtMethoden As DataTable = Nothing
    Private Methode As frmUVIS.MethodParameter
    ''' <summary>
    ''' The wavelengths 1 to 4 of the method that are set (not empty and not 0), in this order.
    ''' </summary>
    Private Wellenlaengen() As String = New String() {}
    ''' <summary>
    ''' Raw values of reference and measuring channel of the zero, one per wavelength.
    ''' </summary>
    Private NullRef() As Double = New Double() {}
    Private NullMess() As Double = New Double() {}
    Private NullIstGemessen As Boolean = False

    Private ExportTable As DataTable = Nothing
    Private ExportRow As DataRow = Nothing

    Private StandardMeasurement As frmUVIS.StandardMeasurement
    Private Verdünnungsfaktor As Integer = 0
    Private Zähler As Integer = 0
    Private IsActivated As Boolean = False
    Private MessungLaeuft As Boolean = False

#End Region

#Region " Properties "

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' Must be set before the form is shown; Load reads the method file through it.
            MyParent = Value
        End Set
    End Property

    Friend WriteOnly Property Parent_Form() As frmProbenwechsler
        Set(ByVal Value As frmProbenwechsler)
            Opener = Value
        End Set
    End Property

    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal Value As frmOnline)
            OnlineFenster = Value
        End Set
    End Property

    ''' <summary>
    ''' A key in the prompt window (frmMNMessage) starts the next sample, like OK. It is ignored
    ''' while a measurement runs and while the autosampler drives this window.
    ''' </summary>
    Friend WriteOnly Property Enter_Pressed() As Boolean
        Set(ByVal value As Boolean)
            If value And Not MessungLaeuft And Opener Is Nothing Then
                cmdOK_Click(New Object, New System.EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dilution of the next sample from the autosampler's sample list; 0 means undiluted, the
    ''' result is multiplied by (1 + factor) as in frmProbenwechsler.SaveResult.
    ''' </summary>
    Friend WriteOnly Property Autosampler_Dilution() As Integer
        Set(ByVal Value As Integer)
            Verdünnungsfaktor = Value
        End Set
    End Property

    Friend WriteOnly Property Autosampler_Standard() As frmUVIS.StandardMeasurement
        Set(ByVal Value As frmUVIS.StandardMeasurement)
            StandardMeasurement = Value
        End Set
    End Property

#End Region

#Region " New, Load, Close "

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmMultiWL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table
            Set_Text()
            GetMetList()
            lblResult.Text = String.Empty
            lblZaehler.Text = String.Empty
            ' Equal minimum and maximum sizes keep the window from being resized.
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmMultiWL_Load", ex)
        End Try
    End Sub

    Private Sub frmMultiWL_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If IsActivated Then Exit Sub
            IsActivated = True
            CheckOnlineWindow()
            txtProbe.Focus()
        Catch ex As Exception
            WriteError("Sub frmMultiWL_Shown", ex)
        End Try
    End Sub

    Friend Sub Set_Text()
        Try
            Me.Text = "MN - UV/VIS : " & MyParent._lang.GetLangVal("frmUVIS", "mnMulti")
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Parent_Title = Me.Text
            End If
            GroupBox1.Text = MyParent._lang.GetLangVal("frmMultiWL", "Methode")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmMultiWL", "Probe")
            lblMethode.Text = MyParent._lang.GetLangVal("frmMultiWL", "Methode") & " :"
            lblWellenlaengen.Text = MyParent._lang.GetLangVal("frmMultiWL", "Wellenlaengen") & " :"
            lblDezimalen.Text = MyParent._lang.GetLangVal("frmMultiWL", "Dezimalen") & " :"
            lblProbe.Text = MyParent._lang.GetLangVal("frmMultiWL", "Probe") & " :"
            rbtExt.Text = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            rbtSAK.Text = MyParent._lang.GetLangVal("frmMultiWL", "SAK") & " [1/m]"
            chkNeu1.Text = MyParent._lang.GetLangVal("frmFarbe", "chkNeu")
            ShowCounter()
            ToolTip1.SetToolTip(chkNeu1, MyParent._lang.GetLangVal("frmMultiWL", "chkNeu_ToolTip"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmStandard", "ToolTipOK"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The result table is unlocked on close, and closed as well when it holds no rows.
    ''' </summary>
    Private Sub frmMultiWL_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then
                OnlineFenster.Is_Locked = False
                If OnlineFenster.Grid1.Rows.Count < 1 Then OnlineFenster.Close()
            End If
        Catch ex As Exception
            WriteError("Sub frmMultiWL_FormClosing", ex)
        End Try
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Close()
    End Sub

    ''' <summary>
    ''' Called from the designer Dispose before the components are disposed.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If MyParent IsNot Nothing AndAlso MyParent._MNMessage IsNot Nothing Then
                MyParent._MNMessage.Caller = Nothing
            End If
            If dtMethoden IsNot Nothing Then
                dtMethoden.Dispose()
                dtMethoden = Nothing
            End If
            ExportRow = Nothing
            ExportTable = Nothing
            OnlineFenster = Nothing
            Opener = Nothing
            Wellenlaengen = Nothing
            NullRef = Nothing
            NullMess = Nothing
            MyParent = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors while logging are swallowed, so WriteError never throws to its caller.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            MyParent.WriteErrorM("Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString, e)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Multi-wavelength methods (type 1, not deleted) in file order, the same list and order as
    ''' frmProbenwechsler.GetMetList, because the autosampler hands its selected index over.
    ''' </summary>
    Private Sub GetMetList()
        Try
            lstMethoden.Items.Clear()
            Dim Quelle As DataTable = MyParent._Quariria_DB_Manager.Get_Special_Methods_Data_Set().Tables(0)
            dtMethoden = Quelle.Clone()
            For Each r As DataRow In Quelle.Rows
                If r("Method_TYPE").ToString.Trim <> "1" Then Continue For
                If Not IsDBNull(r("DELETED")) AndAlso CBool(r("DELETED")) Then Continue For
                dtMethoden.ImportRow(r)
                lstMethoden.Items.Add(r("Method_NUMBER").ToString & "  " & r("Method_NAME").ToString)
            Next
        Catch ex As Exception
            WriteError("Sub GetMetList", ex)
        End Try
    End Sub

    Private Sub lstMethoden_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMethoden.SelectedIndexChanged
        Try
            If lstMethoden.SelectedIndex < 0 Then Exit Sub
            Dim r As DataRow = dtMethoden.Rows(lstMethoden.SelectedIndex)
            Methode = New frmUVIS.MethodParameter
            Methode.MethodNumber = r("Method_NUMBER").ToString
            Methode.MethodName = r("Method_NAME").ToString
            Methode.MethodType = r("Method_TYPE").ToString
            Methode.Wavelength1 = r("WAVELENGTH_1").ToString
            Methode.Wavelength2 = r("WAVELENGTH_2").ToString
            Methode.Wavelength3 = r("WAVELENGTH_3").ToString
            Methode.Wavelength4 = r("WAVELENGTH_4").ToString
            Methode.Cuvette = r("CUVETTE").ToString
            Methode.Decimals = r("DECIMALS").ToString

            Dim Liste As New List(Of String)
            For Each WL As String In New String() {Methode.Wavelength1, Methode.Wavelength2, Methode.Wavelength3, Methode.Wavelength4}
                If Val(WL) > 0 Then Liste.Add(CInt(Val(WL)).ToString(CI))
            Next
            Wellenlaengen = Liste.ToArray
            lblWL.Text = String.Join(" / ", Wellenlaengen) & " nm"

            ' SAK keeps its fixed single decimal.
            If Not rbtSAK.Checked Then txtDezimalen.Text = Methode.Decimals

            ' Another method needs its own zero.
            NullIstGemessen = False
            chkNeu1.Checked = True
        Catch ex As Exception
            WriteError("Sub lstMethoden_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub rbtSAK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtSAK.CheckedChanged
        ' SAK is given with one decimal; the field is locked while SAK is chosen.
        If rbtSAK.Checked Then
            txtDezimalen.Text = "1"
            txtDezimalen.Enabled = False
        Else
            txtDezimalen.Enabled = True
            If Methode.Decimals <> String.Empty Then txtDezimalen.Text = Methode.Decimals
        End If
    End Sub

    Private Sub txtProbe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProbe.KeyUp
        If e.KeyCode = Keys.Enter Then cmdOK_Click(sender, New System.EventArgs)
    End Sub

    Private Sub ShowCounter()
        If Zähler > 0 Then
            lblZaehler.Text = MyParent._lang.GetLangVal("frmMultiWL", "Messung") & " : " & Zähler.ToString(CI)
        Else
            lblZaehler.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Counts the measurement; the zero shares the number of the sample that follows it.
    ''' </summary>
    Friend Sub IncrCounter()
        Zähler += 1
        ShowCounter()
    End Sub

    '*************************************************************************
    'Ergebnistabelle (Online-Fenster, Modus 4 Multi) bereitstellen
    '************************************************************************
    Private Sub CheckOnlineWindow()
        Try
            If OnlineFenster IsNot Nothing AndAlso Not OnlineFenster.IsDisposed Then Exit Sub
            If MyParent.Online_Window_Is_Nothing Then
                MyParent.MakeNewOnlineWindow(4, False, False, String.Empty, String.Empty, String.Empty)
            End If
            OnlineFenster = MyParent.Get_Online_Window
            If OnlineFenster Is Nothing Then Exit Sub
            OnlineFenster.Is_Locked = True
            OnlineFenster.Parent_Title = Me.Text
            Me.BringToFront()
        Catch ex As Exception
            WriteError("Sub CheckOnlineWindow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks method and decimals and prepares the result table. Alone it then measures one sample,
    ''' and the zero first when chkNeu1 is set or no zero exists. Opened by the autosampler it only
    ''' prepares; the autosampler fills the cuvette and calls MultiWLMessungNull and
    ''' MultiWLMessungProbe.
    ''' </summary>
    Friend Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim TrennenGesperrt As Boolean = False
        Try
            If MessungLaeuft Then Exit Sub
            If lstMethoden.SelectedIndex < 0 Or Wellenlaengen.Length = 0 Then
                MyParent.SetControlRed(lstMethoden, String.Empty)
                Exit Sub
            End If
            If Val(txtDezimalen.Text) < 0 Or Val(txtDezimalen.Text) > 4 Then txtDezimalen.Text = "3"
            If chkNeu1.Checked Then NullIstGemessen = False
            CheckOnlineWindow()

            If Opener IsNot Nothing Then Exit Sub

            If Not MyParent.CheckConnection(sender, e) Then
                MyParent.HaltMeasurement(True)
                Exit Sub
            End If
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            ' The disconnect controls are locked only if they were enabled and restored after the
            ' measurement.
            If MyParent.btnTrennen.Enabled Then
                TrennenGesperrt = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            MyParent._MNMessage.Caller = Me
            MyParent._Com1.StopBarCode()
            MyParent.StartMeasurement()
            MessungLaeuft = True
            cmdOK.Enabled = False
            Verdünnungsfaktor = 0
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0

            IncrCounter()
            If Not NullIstGemessen Then
                If MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then
                    MultiWLMessungNull()
                    If NullIstGemessen Then MyParent.RemoveCuvetteFromPhotometer()
                End If
            End If
            If NullIstGemessen And Not MyParent._Software.Abbrechen Then
                If MyParent.InsertSampleCuvetteInPhotometer(String.Empty) Then
                    MultiWLMessungProbe()
                    MyParent.RemoveCuvetteFromPhotometer()
                End If
            End If
            MyParent.HaltMeasurement(False)
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
            MyParent.HaltMeasurement(True)
        End Try
        MessungLaeuft = False
        If Me.IsDisposed Or MyParent Is Nothing Then Exit Sub
        cmdOK.Enabled = True
        If TrennenGesperrt Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If
        txtProbe.Focus()
    End Sub

    ''' <summary>
    ''' Reads the raw values of the zero at every wavelength of the method. NullIstGemessen is True
    ''' only when all of them were read; MyParent._Com1.Status tells the autosampler about a
    ''' photometer error.
    ''' </summary>
    Friend Sub MultiWLMessungNull()
        Try
            NullIstGemessen = False
            If Wellenlaengen.Length = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ReDim NullRef(Wellenlaengen.Length - 1)
            ReDim NullMess(Wellenlaengen.Length - 1)
            lblResult.Text = String.Empty

            For k As Integer = 0 To Wellenlaengen.Length - 1
                MyParent._Com1.GoToW(Wellenlaengen(k), True, False)
                If Not MyParent._Com1.Status Then Exit Sub
                NullRef(k) = MyParent._Com1.GetNewRefRawValue()
                NullMess(k) = MyParent._Com1.GetNewMeasRawValue()
                If Not MyParent._Com1.Status Then Exit Sub
                If MyParent._Software.Abbrechen Then Exit Sub
            Next

            NullIstGemessen = True
            chkNeu1.Checked = False
            lblResult.Text = MyParent._lang.GetLangVal("frmMultiWL", "NullGemessen")
        Catch ex As Exception
            WriteError("Sub MultiWLMessungNull", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the sample at every wavelength against the zero and writes one row per wavelength
    ''' into the result table. Absorbance as in frmProbenwechsler.GetExt,
    ''' -log10((ZeroRef / SampRef) * SampMeas / ZeroMeas); SAK [1/m] = absorbance * 1000 / path
    ''' length in mm. Both are multiplied by (1 + dilution).
    ''' </summary>
    Friend Sub MultiWLMessungProbe()
        Try
            If Not NullIstGemessen Or NullRef.Length <> Wellenlaengen.Length Then
                System.Media.SystemSounds.Hand.Play()
                lblResult.Text = MyParent._lang.GetLangVal("frmMultiWL", "KeineNull")
                Exit Sub
            End If

            Dim Dezimalen As Integer = CInt(Val(txtDezimalen.Text))
            Dim Schichtdicke As Double = Val(Methode.Cuvette)
            If Schichtdicke <= 0 Then Schichtdicke = 10
            Dim Einheit As String
            If rbtSAK.Checked Then
                Einheit = "1/m"
            Else
                Einheit = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            End If

            Dim Extinktion(Wellenlaengen.Length - 1) As Double
            Dim Wert(Wellenlaengen.Length - 1) As Double
            For k As Integer = 0 To Wellenlaengen.Length - 1
                MyParent._Com1.GoToW(Wellenlaengen(k), True, False)
                If Not MyParent._Com1.Status Then Exit Sub
                Dim RefRaw As Double = MyParent._Com1.GetNewRefRawValue()
                Dim MessRaw As Double = MyParent._Com1.GetNewMeasRawValue()
                If Not MyParent._Com1.Status Then Exit Sub
                Extinktion(k) = Math.Round(-Math.Log10((NullRef(k) / RefRaw) * MessRaw / NullMess(k)), 3)
                If rbtSAK.Checked Then
                    Wert(k) = Extinktion(k) * 1000 / Schichtdicke
                Else
                    Wert(k) = Extinktion(k)
                End If
                Wert(k) = Math.Round(Wert(k) * (1 + Verdünnungsfaktor), Dezimalen)
                If MyParent._Software.Abbrechen Then Exit Sub
            Next

            ' A standard from the sample list is checked at the first wavelength, the band is
            ' inclusive as in frmProbenwechsler.SaveResult.
            Dim Bemerkung As String = String.Empty
            If StandardMeasurement.NominalValue > 0 Then
                If Wert(0) > StandardMeasurement.NominalValue + StandardMeasurement.Tolerance Or _
                   Wert(0) < StandardMeasurement.NominalValue - StandardMeasurement.Tolerance Then
                    Bemerkung = "Std.Failed"
                Else
                    Bemerkung = "Std.OK"
                End If
            End If

            Dim Ergebnis As New System.Text.StringBuilder
            For k As Integer = 0 To Wellenlaengen.Length - 1
                Ergebnis.Append(Wellenlaengen(k) & " nm : " & Format(Wert(k), frmUVIS.GetDecimalFormat(Dezimalen)) & " " & Einheit)
                If k < Wellenlaengen.Length - 1 Then Ergebnis.Append(vbCrLf)
                SaveExportDataset(Wellenlaengen(k), Wert(k), Extinktion(k), Einheit, Dezimalen, Bemerkung)
            Next
            lblResult.Text = Ergebnis.ToString
        Catch ex As Exception
            WriteError("Sub MultiWLMessungProbe", ex)
        End Try
    End Sub

    Private Sub SaveExportDataset(ByVal WL As String, ByVal Wert As Double, ByVal Extinktion As Double, ByVal Einheit As String, ByVal Dezimalen As Integer, ByVal Bemerkung As String)
        Try
            ' Export columns by position, as in the other measuring forms (frmAnisidin, frmBier).
            ExportRow = ExportTable.NewRow()
            ExportRow(0) = Methode.MethodNumber
            If txtProbe.Text.Trim = String.Empty Then
                ExportRow(1) = Methode.MethodName & " " & WL & " nm"
            Else
                ExportRow(1) = Methode.MethodName & " " & WL & " nm/" & txtProbe.Text.Trim
            End If
            ExportRow(2) = MyParent._lang.GetLangVal("XML_Photometer", "Ort")
            ExportRow(3) = MyParent.Get_Date_String
            ExportRow(4) = MyParent.Get_Time_String
            ExportRow(5) = Zähler
            ExportRow(6) = Wert
            ExportRow(7) = Einheit
            ExportRow(8) = Bemerkung
            ExportRow(9) = Verdünnungsfaktor.ToString(CI)
            ExportRow(10) = MyParent._MN_User.User_Name
            ExportRow(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow(12) = Dezimalen
            ExportRow(13) = True
            ExportRow(16) = String.Empty
            ExportRow(17) = String.Empty
            ExportRow(20) = Extinktion
            ExportRow(21) = False
            ' Needs the result table, which CheckOnlineWindow provides.
            OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing
        Catch ex As Exception
            WriteError("Sub SaveExportDataset, WL = " & WL, ex)
        End Try
    End Sub

#End Region

End Class
