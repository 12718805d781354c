''' <summary>
''' Colour-difference analysis of the colour window: every measured sample (one row of the
''' colour window's delta table each) against the reference, with dL*, da*, db*, dCab*, dHab* and
''' dE by each formula of the colour window's lstDE, in a grid. The reference is the selected
''' colour reference; without one it is the first sample, as in the two-sample comparison of the
''' colour window. Before Show the caller sets SetMyParent, Opener, Measured_Data_Table, Get_XYZn
''' and, when a reference is selected, Ref_Values.
''' </summary>
Friend Class frmDeltaanalyse
    Inherits System.Windows.Forms.Form

    Private MyParent As frmUVIS = Nothing
    Private Farbfenster As frmFarbe = Nothing
    ''' <summary>
    ''' The colour window adds a row for each measurement, and the grid is filled again then.
    ''' </summary>
    Private WithEvents DeltaTabelle As System.Data.DataTable = Nothing
    Private Referenz As System.Data.DataRow = Nothing
    ''' <summary>
    ''' Xn and Zn of the present white point (Yn = 100), for the true colour of each row.
    ''' </summary>
    Private XYZn() As Double = New Double(1) {}
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' The formulas in the order of the colour window's lstDE.
    ''' </summary>
    Private ReadOnly DE_Namen() As String = {"CIE-76", "CIE-94", "CIE-2000", "DIN99", "CMC 1:1", "CMC 2:1"}

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Friend WriteOnly Property Opener() As frmFarbe
        Set(ByVal value As frmFarbe)
            Farbfenster = value
        End Set
    End Property

    Friend WriteOnly Property Measured_Data_Table() As System.Data.DataTable
        Set(ByVal value As System.Data.DataTable)
            DeltaTabelle = value
        End Set
    End Property

    Friend WriteOnly Property Get_XYZn() As Double()
        Set(ByVal value As Double())
            XYZn = value
        End Set
    End Property

    Friend WriteOnly Property Ref_Values() As System.Data.DataRow
        Set(ByVal value As System.Data.DataRow)
            Referenz = value
        End Set
    End Property

    ''' <summary>
    ''' Called from Dispose(True). The delta table belongs to the colour window and is only let go.
    ''' </summary>
    Private Sub CleanUp()
        Try
            DeltaTabelle = Nothing
            Referenz = Nothing
            Farbfenster = Nothing
            XYZn = Nothing
            CI = Nothing
            MyParent = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim err As String = "Form " & Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(err, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            Dim Spalten() As String = {"colName", "colL", "colA", "colB", "colFarbe", "colDL", "colDA", "colDB", "colDC", "colDH", _
                                       "colDE0", "colDE1", "colDE2", "colDE3", "colDE4", "colDE5", "colHinweis"}
            For Each Spalte As String In Spalten
                dgvDelta.Columns.Add(Spalte, Spalte)
                dgvDelta.Columns(Spalte).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Private Sub frmDeltaanalyse_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Set_Text()
            FillGrid()
        Catch ex As Exception
            WriteError("Sub frmDeltaanalyse_Load", ex)
        End Try
    End Sub

    Private Sub Set_Text()
        Try
            Text = "QUARIRIA® UV/VIS : " & MyParent._lang.GetLangVal("frmFarbe", "DeltaanAlyse")
            dgvDelta.Columns("colName").HeaderText = MyParent._lang.GetLangVal("General", "Bezeichnung")
            dgvDelta.Columns("colL").HeaderText = "L*"
            dgvDelta.Columns("colA").HeaderText = "a*"
            dgvDelta.Columns("colB").HeaderText = "b*"
            dgvDelta.Columns("colFarbe").HeaderText = MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung")
            dgvDelta.Columns("colDL").HeaderText = "dL*"
            dgvDelta.Columns("colDA").HeaderText = "da*"
            dgvDelta.Columns("colDB").HeaderText = "db*"
            dgvDelta.Columns("colDC").HeaderText = "dCab*"
            dgvDelta.Columns("colDH").HeaderText = "dHab*"
            For i As Integer = 0 To 5
                dgvDelta.Columns("colDE" & i.ToString(CI)).HeaderText = DE_Namen(i) & " dEab*"
            Next
            dgvDelta.Columns("colHinweis").HeaderText = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' L*, a*, b*, C*ab and hab of a row of the colour window's tables (fields REF_L to REF_H).
    ''' </summary>
    Private Function Get_Lab(ByVal Zeile As System.Data.DataRow) As Double()
        Return New Double() {CDbl(Zeile.Item("REF_L")), CDbl(Zeile.Item("REF_A")), CDbl(Zeile.Item("REF_B")), _
                             CDbl(Zeile.Item("REF_C")), CDbl(Zeile.Item("REF_H"))}
    End Function

    ''' <summary>
    ''' The reference comes first, then every other sample with its differences to it.
    ''' </summary>
    Private Sub FillGrid()
        Try
            dgvDelta.Rows.Clear()
            lblRefName.Text = MyParent._lang.GetLangVal("frmDeltaanalyse", "RefName") & " : "
            If DeltaTabelle Is Nothing Then Exit Sub
            Dim Standard As System.Data.DataRow = Referenz
            If Standard Is Nothing Then
                If DeltaTabelle.Rows.Count = 0 Then Exit Sub
                Standard = DeltaTabelle.Rows(0)
            End If
            lblRefName.Text &= Standard.Item("REF_NAME").ToString
            Dim R() As Double = Get_Lab(Standard)
            AddRow(Standard.Item("REF_NAME").ToString, R, Nothing)
            dgvDelta.Rows(0).DefaultCellStyle.ForeColor = Color.Navy
            For Each Probe As System.Data.DataRow In DeltaTabelle.Rows
                If Probe IsNot Standard Then AddRow(Probe.Item("REF_NAME").ToString, Get_Lab(Probe), R)
            Next
        Catch ex As Exception
            WriteError("Sub FillGrid", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one grid row for the sample P (L*, a*, b*, C*, h). With the reference R the
    ''' differences are sample minus reference as in the colour window: dL*, da*, db* and dCab*
    ''' rounded to 2 decimals, the hue difference wrapped into -180..180 before dHab*, and each dE
    ''' from the colour calculator of the colour window.
    ''' </summary>
    Private Sub AddRow(ByVal Probenname As String, ByVal P() As Double, ByVal R() As Double)
        Try
            Dim Rechner As clsColor = Farbfenster.Farbrechner
            Dim Zeile As Integer = dgvDelta.Rows.Add()
            With dgvDelta.Rows(Zeile)
                .Cells("colName").Value = Probenname
                .Cells("colL").Value = MyParent.SFN(P(0))
                .Cells("colA").Value = MyParent.SFN(P(1))
                .Cells("colB").Value = MyParent.SFN(P(2))
                Dim RGB() As Integer = Rechner.XYZ_To_RGB(Rechner.Lab_To_XYZ(P(0), P(1), P(2), XYZn(0), XYZn(1)))
                .Cells("colFarbe").Style.BackColor = Color.FromArgb(RGB(0), RGB(1), RGB(2))
                .Cells("colFarbe").Style.SelectionBackColor = .Cells("colFarbe").Style.BackColor
                If R Is Nothing Then Exit Sub

                Dim dL As Double = Math.Round(P(0) - R(0), 2)
                Dim da As Double = Math.Round(P(1) - R(1), 2)
                Dim db As Double = Math.Round(P(2) - R(2), 2)
                Dim dC As Double = Math.Round(P(3) - R(3), 2)
                Dim dH As Double = Math.Round(P(4) - R(4), 2)
                If dH > 180 Then dH = dH - 360
                If dH < -180 Then dH = dH + 360
                .Cells("colDL").Value = MyParent.SFN(dL)
                .Cells("colDA").Value = MyParent.SFN(da)
                .Cells("colDB").Value = MyParent.SFN(db)
                .Cells("colDC").Value = MyParent.SFN(dC)
                .Cells("colDH").Value = MyParent.SFN(Rechner.Get_Delta_H(R(3), P(3), dH))

                Dim R99()() As Double = Rechner.Get_L99(R(0), R(1), R(2), 0, 0, 0)
                Dim P99()() As Double = Rechner.Get_L99(P(0), P(1), P(2), 0, 0, 0)
                Dim dE() As Double = {Rechner.Delta_E_CIE1976(R(0), R(1), R(2), P(0), P(1), P(2)), _
                                      Rechner.Delta_E_CIE1994(R(0), R(3), R(4), P(0), P(3), P(4)), _
                                      Rechner.Delta_E_CIE2000(R(0), R(1), R(2), P(0), P(1), P(2)), _
                                      Rechner.Delta_E_CIE1976(R99(0)(0), R99(1)(0), R99(2)(0), P99(0)(0), P99(1)(0), P99(2)(0)), _
                                      Rechner.Delta_E_CMC(R(0), R(1), R(2), P(0), P(1), P(2), 1.0#), _
                                      Rechner.Delta_E_CMC(R(0), R(1), R(2), P(0), P(1), P(2), 2.0#)}
                For i As Integer = 0 To 5
                    .Cells("colDE" & i.ToString(CI)).Value = MyParent.SFN(dE(i))
                Next

                ' The direction hints of the colour window, for each component beyond 1.5.
                Dim Hinweis As New System.Collections.Generic.List(Of String)
                If dL > 0 And Math.Abs(dL) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLight"))
                If dL < 0 And Math.Abs(dL) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToDark"))
                If da > 0 And Math.Abs(da) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToMuchRed"))
                If da < 0 And Math.Abs(da) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLessRed"))
                If db > 0 And Math.Abs(db) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToMuchYellow"))
                If db < 0 And Math.Abs(db) > 1.5 Then Hinweis.Add(MyParent._lang.GetLangVal("frmDeltaanalyse", "ToLessYellow"))
                .Cells("colHinweis").Value = String.Join(", ", Hinweis.ToArray)
            End With
        Catch ex As Exception
            WriteError("Sub AddRow, Probenname = " & Probenname, ex)
        End Try
    End Sub

    Private Sub DeltaTabelle_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles DeltaTabelle.RowChanged
        If e.Action = System.Data.DataRowAction.Add Then FillGrid()
    End Sub

    Private Sub cmdBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Close()
    End Sub
End Class
