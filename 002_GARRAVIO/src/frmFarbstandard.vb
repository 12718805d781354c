' Edits one colour reference standard held in a DataRow, either a new one or an existing one, in a
' dialog that depends on two parent forms. The caller sets SetMyParent (error logging, language
' texts, user and date), SetMyParent2 (lists, colour calculator, saving), Ref_Names and
' Is_New_Ref, and then assigns Ref_Data_Row. That assignment copies the parent's list entries and
' fills the controls from defaults or from the row. While the dialog is open, text and key events
' recompute the DIN99 values, the DE tolerance and the XYZ values shown. On OK the inputs are
' normalized and range-checked, the derived CIE, Hunter and uv values are computed into the
' fields, and everything is written back to the row and handed to the parent for saving.
Imports System.Globalization

Friend Class frmFarbstandard

#Region " Friend Member Variables "

    ''' <summary>
    ''' MyParent is used by WriteError, Load, Set_Text and the red marking of invalid boxes, so it
    ''' must be set before the form loads for errors to be reported.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Private MyParent2 As frmFarbe = Nothing
    ''' <summary>
    ''' Invariant culture makes every number written to a text box use a period, which matches what
    ''' Val parses regardless of the machine's regional settings.
    ''' </summary>
    Private CI As CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    Private LabStern(4) As Double     'Werte der Referenz[0..4]= L*;a*;b*;C*;H*
    ''' <summary>
    ''' Only entries 0 to 2 are filled, from the dL, da and db boxes; entries 3 and 4 stay 0, but
    ''' the whole array is still passed to Lab_To_XYZ.
    ''' </summary>
    Private dLabStern(4) As Double    'Toleranzbereiche
    Private XYZ(2) As Double          'X=0, Y=1, Z=2
    Private dXYZ(2) As Double
    Private HLab(2) As Double         'Hunter L,a,b
    Private dHLab(2) As Double        'Hunter dL,da,db
    Private HunterC As Double
    Private HunterH As Double
    ''' <summary>
    ''' Replaced by the array returned from Get_uv_Stern in WerteBerechnen.
    ''' </summary>
    Private uvstern(1) As Double      'u*=0; v*=1
    Private Cuv As Double             'C-uv
    Private Huv As Double             'H-uv
    Private ReferenzNamen() As String = Nothing
    ''' <summary>
    ''' Selects between new-standard mode (defaults, all boxes editable, duplicate-name check, extra
    ''' zeroed columns on save) and edit mode.
    ''' </summary>
    Private IstNeu As Boolean = False
    Private dr As DataRow = Nothing
    ''' <summary>
    ''' Raised while code writes txtDE, so that txtDE_TextChanged does not call Fillack and rewrite
    ''' the name.
    ''' </summary>
    Private IsSystem As Boolean = False
    ''' <summary>
    ''' Stays False until the Shown event, so the TextChanged handlers ignore the programmatic
    ''' filling done by Ref_Data_Row and Load.
    ''' </summary>
    Private IsActivated As Boolean = False

#End Region

#Region " Friend Member Procedures "

    ''' <summary>
    ''' Names of the existing standards; CheckValues loops over this array, so it has to be set
    ''' before OK is pressed.
    ''' </summary>
    Friend WriteOnly Property Ref_Names() As String()
        Set(ByVal value As String())
            ReferenzNamen = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before Ref_Data_Row, because that setter and the Load handler branch on IstNeu.
    ''' </summary>
    Friend WriteOnly Property Is_New_Ref() As Boolean
        Set(ByVal value As Boolean)
            IstNeu = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning the row triggers all loading. The parent's list entries are copied first, so the
    ''' selected indices set afterwards are valid; then defaults or the row's values fill the
    ''' controls. MyParent2 must already be set, and each assignment appends the list entries again.
    ''' </summary>
    Friend WriteOnly Property Ref_Data_Row() As DataRow
        Set(ByVal value As DataRow)
            dr = value
            LoadParentValues() 'Farbtabellen laden
            If IstNeu = True Then
                LoadNewValues()
            Else
                LoadDataValues()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Releases the arrays, the row and both parent references and resets the scalar fields;
    ''' assigning Nothing to Double and Boolean fields sets them to 0 and False.
    ''' </summary>
    Private Sub CleanUp()
        Try
            LabStern = Nothing
            dLabStern = Nothing
            XYZ = Nothing
            dXYZ = Nothing
            HLab = Nothing
            dHLab = Nothing
            uvstern = Nothing
            ReferenzNamen = Nothing
            LabStern = Nothing
            dLabStern = Nothing
            XYZ = Nothing
            dXYZ = Nothing
            HLab = Nothing
            dHLab = Nothing
            uvstern = Nothing
            ReferenzNamen = Nothing
            dr = Nothing
            HunterC = Nothing
            HunterH = Nothing
            Cuv = Nothing
            Huv = Nothing
            IstNeu = Nothing
            IsSystem = Nothing
            IsActivated = Nothing
            CI = Nothing
            MyParent = Nothing
            MyParent2 = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the base form's Dispose(True) and suppresses finalization; any exception during
    ''' disposal is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the message with the form name and the calling routine, then passes it to
    ''' MyParent.WriteErrorM. A failure there, including an unset MyParent, is swallowed, so error
    ''' reporting never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrMsg As String = "Form " & Me.Name & ", " & Caller & ControlChars.CrLf & e.ToString
            MyParent.WriteErrorM(ErrMsg, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The cuvette list is filled in the order 10, 14, 20, 40, 50 mm; GetFirstCuvette and
    ''' GetCuvetteIndex rely on exactly these positions.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            lstKüvette.Items.Add("10 mm")
            lstKüvette.Items.Add("14 mm")
            lstKüvette.Items.Add("20 mm")
            lstKüvette.Items.Add("40 mm")
            lstKüvette.Items.Add("50 mm")
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            LabStern.Initialize()   'Wert[0..4]= L*;a*;b*;C*;H*
            dLabStern.Initialize()  'Wert[0..4]= L*;a*;b*;C*;H*
            XYZ.Initialize()        'X=0, Y=1, Z=2
            dXYZ.Initialize()
            HLab.Initialize()       'L=0, a=1, b=2
            dHLab.Initialize()      'L=0, a=1, b=2
            uvstern.Initialize()    'u*=0; v*=1
        End Set
    End Property

    Friend Property SetMyParent2() As frmFarbe
        Get
            Return MyParent2
        End Get
        Set(ByVal value As frmFarbe)
            MyParent2 = value
        End Set
    End Property

    ''' <summary>
    ''' Marks the form as live; from this point the TextChanged handlers react to edits.
    ''' </summary>
    Private Sub frmFarbstandard_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsActivated = True
    End Sub

    ''' <summary>
    ''' Prepares a blank standard. The observer and list selections are taken from MyParent2's
    ''' current settings, the reference values are cleared, and the tolerances get starting values
    ''' DE 2.0, dL 0.05, da 0.2 and db 0.1.
    ''' </summary>
    Private Sub LoadNewValues()
        Try
            If MyParent2.rbt10Grad.Checked = True Then
                rbt10Grad.Checked = True
            End If
            If MyParent2.rbt2Grad.Checked = True Then
                rbt2Grad.Checked = True
            End If

            ' IsSystem is raised around the txtDE assignment so that it is not treated as a user
            ' edit.
            IsSystem = True
            txtDE.Text = "2.0" : txtL.Text = String.Empty : txtA.Text = String.Empty : txtB.Text = String.Empty : txtdL.Text = "0.05"
            txtdA.Text = "0.2" : txtdB.Text = "0.1" : txtXFL11.Text = String.Empty : txtYFL11.Text = String.Empty : txtZFL11.Text = String.Empty
            txtL99.Text = String.Empty : txta99.Text = String.Empty : txtb99.Text = String.Empty : txtXObs.Text = String.Empty
            txtYObs.Text = String.Empty : txtZObs.Text = String.Empty : txtXA.Text = String.Empty : txtYA.Text = String.Empty : txtZA.Text = String.Empty
            IsSystem = False

            ' A negative result from Get_First_Cuvette falls back to index 0, the 10 mm entry.
            Dim j As Integer = MyParent2.Get_First_Cuvette 'Benötigt die kleinste Messungsküvette
            If j < 0 Then j = 0
            lstKüvette.SelectedIndex = j
            ' Indices are copied directly; this works because LoadParentValues has just filled
            ' these lists with the same entries in the same order.
            lstQuelle.SelectedIndex = MyParent2.lstLicht.SelectedIndex
            lstDE.SelectedIndex = MyParent2.lstDE.SelectedIndex
            lstIntegration.SelectedIndex = MyParent2.lstIntegration.SelectedIndex
        Catch ex As Exception
            WriteError("Sub LoadNewValues", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the item texts of the parent's illuminant, DE-formula and integration lists, so an
    ''' index stored in the row means the same entry in both forms.
    ''' </summary>
    Private Sub LoadParentValues()
        Try
            For ip As Integer = 0 To MyParent2.lstLicht.Items.Count - 1
                lstQuelle.Items.Add(MyParent2.lstLicht.Items.Item(ip).ToString)
            Next
            For i As Integer = 0 To MyParent2.lstDE.Items.Count - 1
                lstDE.Items.Add(MyParent2.lstDE.Items.Item(i).ToString)
            Next
            For k As Integer = 0 To MyParent2.lstIntegration.Items.Count - 1
                lstIntegration.Items.Add(MyParent2.lstIntegration.Items.Item(k).ToString)
            Next
        Catch ex As Exception
            WriteError("Sub LoadParentValues", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the controls from an existing row. Columns 36, 37, 38, 39 and 41 give the integration,
    ''' observer, illuminant, cuvette and DE-formula settings, and named columns give the reference
    ''' and extra values, rounded to one or two decimals. A null or non-numeric value stops loading
    ''' at that column through the Catch, leaving the later controls unfilled.
    ''' </summary>
    Private Sub LoadDataValues()
        Dim Pos As Integer
        Try
            lstKüvette.SelectedIndex = GetCuvetteIndex(dr.Item(39).ToString.Trim)
            ' Column 37 holds 1 for the 10° observer; any other value selects 2°.
            If CInt(dr.Item(37)) = 1 Then
                rbt10Grad.Checked = True
            Else
                rbt2Grad.Checked = True
            End If
            lstQuelle.SelectedIndex = CInt(dr.Item(38))
            lstDE.SelectedIndex = CInt(dr.Item(41))
            lstIntegration.SelectedIndex = CInt(dr.Item(36))

            txtName.Text = dr.Item(1).ToString
            txtL.Text = Math.Round(CDbl(dr.Item("REF_L")), 2).ToString(CI)
            txtA.Text = Math.Round(CDbl(dr.Item("REF_A")), 1).ToString(CI)
            txtB.Text = Math.Round(CDbl(dr.Item("REF_B")), 1).ToString(CI)
            txtdL.Text = Math.Round(CDbl(dr.Item("REF_fL")), 2).ToString(CI)
            txtdA.Text = Math.Round(CDbl(dr.Item("REF_fA")), 1).ToString(CI)
            txtdB.Text = Math.Round(CDbl(dr.Item("REF_fB")), 1).ToString(CI)

            'Neue Werte
            txtXFL11.Text = Math.Round(CDbl(dr.Item("X_FL11")), 2).ToString(CI)
            txtYFL11.Text = Math.Round(CDbl(dr.Item("Y_FL11")), 2).ToString(CI)
            txtZFL11.Text = Math.Round(CDbl(dr.Item("Z_FL11")), 2).ToString(CI)
            txtL99.Text = Math.Round(CDbl(dr.Item("REF_L99")), 2).ToString(CI)
            txta99.Text = Math.Round(CDbl(dr.Item("REF_A99")), 2).ToString(CI)
            txtb99.Text = Math.Round(CDbl(dr.Item("REF_B99")), 2).ToString(CI)
            txtXObs.Text = Math.Round(CDbl(dr.Item("REF_XDEV")), 2).ToString(CI)
            txtYObs.Text = Math.Round(CDbl(dr.Item("REF_YDEV")), 2).ToString(CI)
            txtZObs.Text = Math.Round(CDbl(dr.Item("REF_ZDEV")), 2).ToString(CI)
            txtXA.Text = Math.Round(CDbl(dr.Item("REF_XA")), 2).ToString(CI)
            txtYA.Text = Math.Round(CDbl(dr.Item("REF_YA")), 2).ToString(CI)
            txtZA.Text = Math.Round(CDbl(dr.Item("REF_ZA")), 2).ToString(CI)

            ' SaveDataRow writes no DE column, so the tolerance is read back from the text after
            ' the last '=' in the name; for example, "Blue ack=2.0" gives txtDE "2.0". Pos > 0
            ' skips names without '=' and names that start with it.
            Pos = txtName.Text.LastIndexOf("=", StringComparison.Ordinal)
            If Pos > 0 Then
                IsSystem = True
                txtDE.Text = txtName.Text.Substring(Pos + 1)
                IsSystem = False

            End If
        Catch ex As Exception
            WriteError("Sub LoadDataValues", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the size (12 pixels taller when MyParent.Runs_On_Vista is False) and the language
    ''' texts, then decides which boxes may be edited.
    ''' </summary>
    Private Sub frmFarbstandard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 870
            Me.Height = 335
            If MyParent.Runs_On_Vista = False Then Me.Height += 12
            Set_Text()
            ' A new standard unlocks every field. When editing, the name, reference Lab,
            ' tolerances and settings group are locked, and each extra value is locked unless it
            ' holds -99, which LoadDataValues renders as "-99"; such a box is cleared and unlocked
            ' so the value can be entered.
            If IstNeu = True Then
                GroupBox1.Enabled = True
                txtName.Enabled = True
                txtL.Enabled = True
                txtA.Enabled = True
                txtB.Enabled = True
                txtdL.Enabled = True
                txtdA.Enabled = True
                txtdB.Enabled = True
                txtXFL11.Enabled = True
                txtYFL11.Enabled = True
                txtZFL11.Enabled = True
                txtXA.Enabled = True
                txtYA.Enabled = True
                txtZA.Enabled = True
                txtL99.Enabled = True
                txta99.Enabled = True
                txtb99.Enabled = True
                txtXObs.Enabled = True
                txtYObs.Enabled = True
                txtZObs.Enabled = True
            Else
                'Neue Werte
                If txtXFL11.Text = "-99" Then
                    txtXFL11.Enabled = True
                    txtXFL11.Text = String.Empty
                Else
                    txtXFL11.Enabled = False
                End If
                If txtYFL11.Text = "-99" Then
                    txtYFL11.Enabled = True
                    txtYFL11.Text = String.Empty
                Else
                    txtYFL11.Enabled = False
                End If
                If txtZFL11.Text = "-99" Then
                    txtZFL11.Enabled = True
                    txtZFL11.Text = String.Empty
                Else
                    txtZFL11.Enabled = False
                End If
                If txtXA.Text = "-99" Then
                    txtXA.Enabled = True
                    txtXA.Text = String.Empty
                Else
                    txtXA.Enabled = False
                End If
                If txtYA.Text = "-99" Then
                    txtYA.Enabled = True
                    txtYA.Text = String.Empty
                Else
                    txtYA.Enabled = False
                End If
                If txtZA.Text = "-99" Then
                    txtZA.Enabled = True
                    txtZA.Text = String.Empty
                Else
                    txtZA.Enabled = False
                End If
                If txtL99.Text = "-99" Then
                    txtL99.Enabled = True
                    txtL99.Text = String.Empty
                Else
                    txtL99.Enabled = False
                End If
                If txta99.Text = "-99" Then
                    txta99.Enabled = True
                    txta99.Text = String.Empty
                Else
                    txta99.Enabled = False
                End If
                If txtb99.Text = "-99" Then
                    txtb99.Enabled = True
                    txtb99.Text = String.Empty
                Else
                    txtb99.Enabled = False
                End If
                If txtXObs.Text = "-99" Then
                    txtXObs.Enabled = True
                    txtXObs.Text = String.Empty
                Else
                    txtXObs.Enabled = False
                End If
                If txtYObs.Text = "-99" Then
                    txtYObs.Enabled = True
                    txtYObs.Text = String.Empty
                Else
                    txtYObs.Enabled = False
                End If
                If txtZObs.Text = "-99" Then
                    txtZObs.Enabled = True
                    txtZObs.Text = String.Empty
                Else
                    txtZObs.Enabled = False
                End If

                GroupBox1.Enabled = False
                txtName.Enabled = False
                txtL.Enabled = False
                txtA.Enabled = False
                txtB.Enabled = False
                txtdL.Enabled = False
                txtdA.Enabled = False
                txtdB.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub frmFarbstandard_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Window title and group captions come from MyParent._lang by section and key; the six Lab
    ''' labels are fixed symbols.
    ''' </summary>
    Private Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("frmFarbstandards", "Me.Text")

            Label1.Text = "L*" : Label2.Text = "a*" : Label3.Text = "b*" : Label4.Text = "L*" : Label5.Text = "a*" : Label6.Text = "b*"
            Label11.Text = MyParent._lang.GetLangVal("frmDeltaanalyse", "RefName")

            GroupBox2.Text = MyParent._lang.GetLangVal("frmFarbstandards", "RefWerte")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmFarbstandard", "MetamericIndexRef")
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Validates and normalizes the inputs in place, returning False at the first failure after
    ''' marking the box red through MyParent.SetControlRed. Commas become periods because Val only
    ''' accepts a period as decimal separator, and text Val cannot read counts as 0. On success
    ''' Fillack merges the DE value into the name.
    ''' </summary>
    Private Function CheckValues() As Boolean
        Dim istGleich As Boolean
        Dim i As Integer
        Try
            istGleich = False
            ' A name longer than 100 characters is cut to 100 but still rejected, so the user sees
            ' the shortened text and has to press OK again.
            If txtName.Text.Trim.Length > 100 Then
                txtName.Text = txtName.Text.Trim.Substring(0, 100)
                MyParent.SetControlRed(txtName, String.Empty, True)
                Return False
            End If
            If txtName.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtName, String.Empty, True)
                Return False
            End If
            'Name des Standards ohne Komma
            txtName.Text = txtName.Text.Replace(",", ".")
            ' Duplicate names are only rejected for new standards, and the comparison uses the
            ' name after its commas became periods; an edited standard may keep its own name.
            For i = 0 To ReferenzNamen.GetUpperBound(0)
                If ReferenzNamen(i) = txtName.Text And IstNeu = True Then
                    istGleich = True
                End If
            Next
            If istGleich = True Then
                ' The name box is overwritten with a message, so the user has to type the name
                ' again.
                txtName.Text = "Name exists!!!"
                MyParent.SetControlRed(txtName, String.Empty, True)
                Return False
            End If
            'Absolute Werte ohne Komma
            txtL.Text = txtL.Text.Replace(",", ".")
            If CheckTextBox(txtL, 100, 0) = False Then Return False
            txtA.Text = txtA.Text.Replace(",", ".")
            If CheckTextBox(txtA, 130, -130) = False Then Return False
            txtB.Text = txtB.Text.Replace(",", ".")
            If CheckTextBox(txtB, 130, -130) = False Then Return False
            'Toleranzbereiche ohne Komma
            txtDE.Text = txtDE.Text.Replace(",", ".") : txtDE.Text = txtDE.Text.Replace("-", String.Empty)
            If CheckTextBox(txtDE, 30, 0.2) = False Then Return False
            txtdL.Text = txtdL.Text.Replace(",", ".") : txtdL.Text = txtdL.Text.Replace("-", String.Empty)
            ' A zero or unreadable tolerance is replaced by the lower limit before the range
            ' check; for example, an empty dL becomes 0.01 and passes.
            If Val(txtdL.Text) = 0 Then txtdL.Text = "0.01"
            If CheckTextBox(txtdL, 5, 0.01) = False Then Return False
            txtdA.Text = txtdA.Text.Replace(",", ".") : txtdA.Text = txtdA.Text.Replace("-", String.Empty)
            If Val(txtdA.Text) = 0 Then txtdA.Text = "0.05"
            If CheckTextBox(txtdA, 5, 0.05) = False Then Return False
            txtdB.Text = txtdB.Text.Replace(",", ".") : txtdB.Text = txtdB.Text.Replace("-", String.Empty)
            If Val(txtdB.Text) = 0 Then txtdB.Text = "0.05"
            If CheckTextBox(txtdB, 5, 0.05) = False Then Return False

            If txtName.Text.Trim = String.Empty Then
                MyParent.SetControlRed(txtName, String.Empty, True)
                Return False
            End If

            'Neue Werte
            txtXFL11.Text = txtXFL11.Text.Replace(",", ".") : If txtXFL11.Text.Trim = String.Empty Then txtXFL11.Text = "0"
            txtYFL11.Text = txtYFL11.Text.Replace(",", ".") : If txtYFL11.Text.Trim = String.Empty Then txtYFL11.Text = "0"
            txtZFL11.Text = txtZFL11.Text.Replace(",", ".") : If txtZFL11.Text.Trim = String.Empty Then txtZFL11.Text = "0"
            txtL99.Text = txtL99.Text.Replace(",", ".") : If txtL99.Text.Trim = String.Empty Then txtL99.Text = "0"
            txta99.Text = txta99.Text.Replace(",", ".") : If txta99.Text.Trim = String.Empty Then txta99.Text = "0"
            txtb99.Text = txtb99.Text.Replace(",", ".") : If txtb99.Text.Trim = String.Empty Then txtb99.Text = "0"
            txtXObs.Text = txtXObs.Text.Replace(",", ".") : If txtXObs.Text.Trim = String.Empty Then txtXObs.Text = "0"
            txtYObs.Text = txtYObs.Text.Replace(",", ".") : If txtYObs.Text.Trim = String.Empty Then txtYObs.Text = "0"
            txtZObs.Text = txtZObs.Text.Replace(",", ".") : If txtZObs.Text.Trim = String.Empty Then txtZObs.Text = "0"
            txtXA.Text = txtXA.Text.Replace(",", ".") : If txtXA.Text.Trim = String.Empty Then txtXA.Text = "0"
            txtYA.Text = txtYA.Text.Replace(",", ".") : If txtYA.Text.Trim = String.Empty Then txtYA.Text = "0"
            txtZA.Text = txtZA.Text.Replace(",", ".") : If txtZA.Text.Trim = String.Empty Then txtZA.Text = "0"

            ' Runs after txtDE has passed its check, so the value put into the name lies between
            ' 0.2 and 30.
            Fillack()

            Return True
        Catch ex As Exception
            WriteError("Function CheckValues", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Range check on Val of the trimmed text, with both limits inclusive; for example, txtL
    ''' "100.5" against Max 100 fails. If an exception occurs, it is logged and the box counts as
    ''' valid.
    ''' </summary>
    Private Function CheckTextBox(ByRef C As TextBox, ByVal Max As Double, ByVal Min As Double) As Boolean
        Try
            If Val(C.Text.Trim) > Max Or Val(C.Text.Trim) < Min Then
                MyParent.SetControlRed(C, String.Empty, True)
                Return False
            End If
        Catch ex As Exception
            WriteError("Sub CheckTextBox, TextBox = " & C.Name, ex)
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Writes the current DE, rounded to one decimal, into the name after "ack=". Without that
    ''' marker it is appended, so "Blue" with DE 2 gives "Blue ack=2". With the marker, everything
    ''' after the last '=' is replaced using format ##0.0, so a later DE of 1.47 gives "Blue
    ''' ack=1.5" and 2 gives "ack=2.0". Empty names are left alone.
    ''' </summary>
    Private Sub Fillack()
        Dim Pos As Integer

        Try
            If txtName.Text.Trim.Length > 0 Then
                If txtName.Text.IndexOf("ack=", StringComparison.Ordinal) < 0 Then
                    txtName.Text &= " ack=" & Math.Round(Val(txtDE.Text), 1).ToString(CI)
                Else
                    Pos = txtName.Text.LastIndexOf("=", StringComparison.Ordinal)
                    If Pos > 0 Then
                        txtName.Text = txtName.Text.Substring(0, Pos + 1) & Math.Round(Val(txtDE.Text), 1).ToString("##0.0", CI)
                        txtName.Text = txtName.Text.Replace(",", ".")
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Sub Fillack", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Xn, Yn, Zn triple for illuminant index 0 to 5, taken from one table for the 2°
    ''' observer and another for the other choice; Yn is always 100. Any other index keeps 100, 100,
    ''' 100.
    ''' </summary>
    Private Function GetNXYZ() As Double()
        Dim NXYZ(2) As Double
        NXYZ(0) = 100 : NXYZ(1) = 100 : NXYZ(2) = 100
        Try
            If rbt2Grad.Checked = True Then
                If lstQuelle.SelectedIndex = 0 Then NXYZ(0) = 109.85 : NXYZ(1) = 100.0 : NXYZ(2) = 35.58
                If lstQuelle.SelectedIndex = 2 Then NXYZ(0) = 98.07 : NXYZ(1) = 100.0 : NXYZ(2) = 118.22
                If lstQuelle.SelectedIndex = 1 Then NXYZ(0) = 95.04 : NXYZ(1) = 100.0 : NXYZ(2) = 108.88
                If lstQuelle.SelectedIndex = 3 Then NXYZ(0) = 96.42 : NXYZ(1) = 100.0 : NXYZ(2) = 82.51
                If lstQuelle.SelectedIndex = 4 Then NXYZ(0) = 95.68 : NXYZ(1) = 100.0 : NXYZ(2) = 92.14
                If lstQuelle.SelectedIndex = 5 Then NXYZ(0) = 94.97 : NXYZ(1) = 100.0 : NXYZ(2) = 122.61
            Else
                If lstQuelle.SelectedIndex = 0 Then NXYZ(0) = 111.14 : NXYZ(1) = 100.0 : NXYZ(2) = 35.2
                If lstQuelle.SelectedIndex = 2 Then NXYZ(0) = 97.29 : NXYZ(1) = 100.0 : NXYZ(2) = 116.14
                If lstQuelle.SelectedIndex = 1 Then NXYZ(0) = 94.81 : NXYZ(1) = 100.0 : NXYZ(2) = 107.32
                If lstQuelle.SelectedIndex = 3 Then NXYZ(0) = 96.72 : NXYZ(1) = 100.0 : NXYZ(2) = 81.43
                If lstQuelle.SelectedIndex = 4 Then NXYZ(0) = 95.8 : NXYZ(1) = 100.0 : NXYZ(2) = 90.93
                If lstQuelle.SelectedIndex = 5 Then NXYZ(0) = 94.42 : NXYZ(1) = 100.0 : NXYZ(2) = 120.64
            End If
        Catch ex As Exception
            WriteError("Function GetNXYZ", ex)
        End Try

        Return NXYZ

    End Function

    ''' <summary>
    ''' Turns the validated text into every stored derived quantity: Lab with C* and H*, XYZ and
    ''' tolerance XYZ via Lab_To_XYZ, uv with its chroma and hue, and Hunter Lab with its tolerance,
    ''' chroma and hue. The K factors come from frmFarbe.getK for the observer and illuminant, and
    ''' the triple comes from GetNXYZ. Must run after CheckValues and before SaveDataRow, which
    ''' reads these fields.
    ''' </summary>
    Private Sub WerteBerechnen()
        Dim Cie As Double() = frmFarbe.getK(rbt2Grad.Checked, lstQuelle.SelectedIndex) 'K-Faktorabhängig von Beleuchtung und Neigungswinkel
        Dim NXYZ() As Double = GetNXYZ()

        Try
            LabStern(0) = Val(txtL.Text)                                     'L
            LabStern(1) = Val(txtA.Text)                                     'a*
            LabStern(2) = Val(txtB.Text)                                     'b*
            LabStern(3) = clsColor.Get_C_Stern(LabStern(1), LabStern(2))    'C*
            ' Hue is set to 0 for zero chroma (a* = b* = 0), where no hue angle is defined.
            If LabStern(3) = 0.0 Then
                LabStern(4) = 0.0                                           'H*
            Else
                LabStern(4) = MyParent2.Farbrechner.Get_H(LabStern(1), LabStern(2))
            End If

            dLabStern(0) = Val(txtdL.Text)                                   'delta L
            dLabStern(1) = Val(txtdA.Text)                                   'delta a*
            dLabStern(2) = Val(txtdB.Text)                                   'delta b*

            XYZ = MyParent2.Farbrechner.Lab_To_XYZ(LabStern, NXYZ(0), NXYZ(2))
            ' The tolerances go through the same conversion as if they were Lab values.
            dXYZ = MyParent2.Farbrechner.Lab_To_XYZ(dLabStern, NXYZ(0), NXYZ(2))
            Dim XYZValue(2) As Double
            ' Each component is divided by X+Y+Z; for example, XYZ 40, 50, 10 gives 0.4, 0.5, 0.1.
            XYZValue(0) = XYZ(0) / (XYZ(0) + XYZ(1) + XYZ(2))
            XYZValue(1) = XYZ(1) / (XYZ(0) + XYZ(1) + XYZ(2))
            XYZValue(2) = XYZ(2) / (XYZ(0) + XYZ(1) + XYZ(2))

            Dim Weisspunkt(2) As Double
            ' The same normalization applied to the Xn, Yn, Zn triple gives the second coordinate
            ' pair passed to Get_uv_Stern beside the sample's.
            Weisspunkt(0) = NXYZ(0) / (NXYZ(0) + NXYZ(1) + NXYZ(2))
            Weisspunkt(1) = NXYZ(1) / (NXYZ(0) + NXYZ(1) + NXYZ(2))
            Weisspunkt(2) = NXYZ(2) / (NXYZ(0) + NXYZ(1) + NXYZ(2))

            uvstern = MyParent2.Farbrechner.Get_uv_Stern(XYZValue(0), Weisspunkt(0), XYZValue(1), Weisspunkt(1), LabStern(0), 0, 0, 0)
            Cuv = clsColor.Get_C_Stern(uvstern(0), uvstern(1))
            If Cuv = 0 Then
                Huv = 0.0
            Else
                Huv = MyParent2.Farbrechner.Get_H(uvstern(0), uvstern(1))
            End If

            'Hunter L,a,b, delta L,a,b
            HLab(0) = clsColor.Get_Hunter_L(XYZ(1))
            ' Hunter a uses the first K factor and Hunter b the second.
            HLab(1) = clsColor.Get_Hunter_a(XYZ(0), NXYZ(0), XYZ(1), Cie(0))
            HLab(2) = clsColor.Get_Hunter_b(XYZ(1), XYZ(2), NXYZ(2), Cie(1))

            ' The Hunter tolerances are computed in one call from the sample XYZ, its tolerance
            ' XYZ, the triple and both K factors.
            dHLab = MyParent2.Farbrechner.Get_Error_Hunter_Lab(XYZ(0), dXYZ(0), XYZ(1), dXYZ(1), XYZ(2), dXYZ(2), NXYZ(0), NXYZ(1), 0, NXYZ(2), Cie(0), Cie(1))

            'Hunters C und H
            HunterC = clsColor.Get_C_Stern(HLab(1), HLab(2))
            If HunterC = 0.0 Then
                HunterH = 0.0
            Else
                HunterH = MyParent2.Farbrechner.Get_H(HLab(1), HLab(2))
            End If
        Catch ex As Exception
            WriteError("Sub WerteBerechnen", ex)
        Finally
            Cie = Nothing
            NXYZ = Nothing

            Cie = Nothing
            NXYZ = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Writes the settings, computed values and extra values into the row by position and by name,
    ''' then hands the row to MyParent2.SaveRefRow with the new/edit flag. Columns 0, 13, 14, 23, 29
    ''' to 33 and 40, plus CREATED and CREATED_BY, are written only for a new row, so an edit keeps
    ''' their stored values. Each save resets the deletion fields.
    ''' </summary>
    Private Sub SaveDataRow()
        Try
            ' The index for a new row comes from MyParent2.Get_CIELABREVS_ROWS.
            If IstNeu = True Then dr.Item(0) = MyParent2.Get_CIELABREVS_ROWS() 'Index of new row

            dr.Item(1) = txtName.Text
            '--- Standard values --------------------------------------------------
            dr.Item(2) = LabStern(0)    'L*-Wert Ref 
            dr.Item(3) = LabStern(1)    'a*-Wert Ref
            dr.Item(4) = LabStern(2)    'b*-Wert Ref 
            dr.Item(5) = LabStern(3)    'C*-Wert Ref
            dr.Item(6) = LabStern(4)    'H*-Wert Ref

            dr.Item(7) = XYZ(0)         'X-Ref
            dr.Item(8) = XYZ(1)         'Y-Ref
            dr.Item(9) = XYZ(2)         'Z-Ref
            dr.Item(10) = dLabStern(0)  'deltaL*
            dr.Item(11) = dLabStern(1)  'deltaa*
            dr.Item(12) = dLabStern(2)  'deltab*
            If IstNeu = True Then dr.Item(13) = 0     'deltaC*
            If IstNeu = True Then dr.Item(14) = 0     'deltaH*
            dr.Item(15) = dXYZ(0)       'deltaX  (Standard)
            dr.Item(16) = dXYZ(1)       'deltaY
            dr.Item(17) = dXYZ(2)       'deltaZ

            dr.Item(18) = HLab(0)       'L-Hunter
            dr.Item(19) = HLab(1)       'a-Hunter
            dr.Item(20) = HLab(2)       'b-Hunter
            dr.Item(21) = uvstern(0)    'u*
            dr.Item(22) = uvstern(1)    'v*
            If IstNeu = True Then dr.Item(23) = 0   'delta u*
            dr.Item(24) = Cuv           'C-uv
            dr.Item(25) = Huv           'H-uv

            'error of Standard
            dr.Item(26) = dHLab(0)      'delta L-Hunter
            dr.Item(27) = dHLab(1)      'delta a-Hunter
            dr.Item(28) = dHLab(2)      'delta b-Hunter
            If IstNeu = True Then dr.Item(29) = 0                      'Fehler u*
            If IstNeu = True Then dr.Item(30) = 0                      'Fehler v*
            If IstNeu = True Then dr.Item(31) = 0                      'Fehler 1.Grades
            If IstNeu = True Then dr.Item(32) = 0                      'Fehler 2.Grades
            If IstNeu = True Then dr.Item(33) = 0                      'phi
            dr.Item(34) = HunterC
            dr.Item(35) = HunterH

            dr.Item(36) = lstIntegration.SelectedIndex  'Integration
            Dim IsTenDegree As Integer = 0              'Messungs typ
            If rbt10Grad.Checked = True Then IsTenDegree = 1
            dr.Item(37) = IsTenDegree

            dr.Item(38) = lstQuelle.SelectedIndex   'Beleuchtung
            ' The cuvette is saved as its millimetre text, for example "40", which LoadDataValues
            ' turns back into index 3 through GetCuvetteIndex.
            dr.Item(39) = GetFirstCuvette()         'Erste Küvette
            If IstNeu = True Then dr.Item(40) = 0                      'Probenvorbereitung
            dr.Item(41) = lstDE.SelectedIndex      'deltaE-Formel

            'New Values for saving
            If IstNeu = True Then dr.Item("CREATED") = MyParent.Get_Date_String
            If IstNeu = True Then dr.Item("CREATED_BY") = MyParent._MN_User.User_Name
            ' Boxes left blank were set to "0" by CheckValues, so they are stored as 0.
            dr.Item("X_FL11") = Val(txtXFL11.Text)   'X FL11 ohne Blaufilter
            dr.Item("Y_FL11") = Val(txtYFL11.Text)   'Y FL11 ohne Blaufilter
            dr.Item("Z_FL11") = Val(txtZFL11.Text)   'Z FL11 ohne Blaufilter
            dr.Item("REF_L99") = Val(txtL99.Text)   'L99
            dr.Item("REF_A99") = Val(txta99.Text)   'a99
            dr.Item("REF_B99") = Val(txtb99.Text)   'b99
            dr.Item("REF_XDEV") = Val(txtXObs.Text)   'X obs. Abweichung
            dr.Item("REF_YDEV") = Val(txtYObs.Text)   'Y obs. Abweichung
            dr.Item("REF_ZDEV") = Val(txtZObs.Text)   'Z obs. Abweichung
            dr.Item("REF_XA") = Val(txtXA.Text)   'X_A
            dr.Item("REF_YA") = Val(txtYA.Text)   'Y_A
            dr.Item("REF_ZA") = Val(txtZA.Text)   'Z_A
            dr.Item("DELETED_BY") = " "
            dr.Item("DELETED_ON") = " "
            dr.Item("DELETED") = False

            If IstNeu = True Then
                MyParent2.SaveRefRow(dr, txtName.Text, True)
            Else
                MyParent2.SaveRefRow(dr, txtName.Text, False)
            End If
        Catch ex As Exception
            WriteError("Sub SaveDataRow", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the list position to its millimetre text; with no selection it falls back to "10".
    ''' </summary>
    Private Function GetFirstCuvette() As String
        'Referenz-Küvette
        Select Case lstKüvette.SelectedIndex
            Case 0 : Return "10"
            Case 1 : Return "14"
            Case 2 : Return "20"
            Case 3 : Return "40"
            Case 4 : Return "50"
        End Select
        Return "10"
    End Function

    ''' <summary>
    ''' Inverse of GetFirstCuvette; text that matches no entry maps to index 0, the 10 mm entry.
    ''' </summary>
    Private Shared Function GetCuvetteIndex(ByVal Küvette As String) As Integer
        Select Case Küvette
            Case "10" : Return 0
            Case "14" : Return 1
            Case "20" : Return 2
            Case "40" : Return 3
            Case "50" : Return 4
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Derives the DE tolerance from dL, da and db. Two Lab points are built around L 90, a 40, b
    ''' 40, one lowered and one raised by the tolerances, and the difference the selected formula
    ''' gives between them goes to txtDE. With dL 0.05, da 0.2 and db 0.1 the points are 89.95,
    ''' 39.8, 39.9 and 90.05, 40.2, 40.1, which differ by 0.1, 0.4 and 0.2.
    ''' </summary>
    Private Sub SetDE()
        Dim Werte()() As Double

        Try
            ReDim Werte(2)
            ReDim Werte(0)(1)
            ReDim Werte(1)(1)
            ReDim Werte(2)(1)
            Werte.Initialize()
            Werte(0)(0) = 90 - Val(txtdL.Text.Trim)
            Werte(1)(0) = 40 - Val(txtdA.Text.Trim)
            Werte(2)(0) = 40 - Val(txtdB.Text.Trim)
            Werte(0)(1) = 90 + Val(txtdL.Text.Trim)
            Werte(1)(1) = 40 + Val(txtdA.Text.Trim)
            Werte(2)(1) = 40 + Val(txtdB.Text.Trim)

            Select Case lstDE.SelectedIndex
                Case 0 : txtDE.Text = MyParent2.Farbrechner.Delta_E_CIE1976(Werte(0)(0), Werte(1)(0), Werte(2)(0), Werte(0)(1), Werte(1)(1), Werte(2)(1)).ToString(CI)
                ' The 1994 formula receives the lightness, chroma and hue of each point instead of
                ' a and b.
                Case 1 : txtDE.Text = MyParent2.Farbrechner.Delta_E_CIE1994(Werte(0)(0), clsColor.Get_C_Stern(Werte(1)(0), Werte(2)(0)), MyParent2.Farbrechner.Get_H(Werte(1)(0), Werte(2)(0)), Werte(0)(1), clsColor.Get_C_Stern(Werte(1)(1), Werte(2)(1)), MyParent2.Farbrechner.Get_H(Werte(1)(1), Werte(2)(1))).ToString(CI)
                Case 2 : txtDE.Text = MyParent2.Farbrechner.Delta_E_CIE2000(Werte(0)(0), Werte(1)(0), Werte(2)(0), Werte(0)(1), Werte(1)(1), Werte(2)(1)).ToString(CI)
                Case 3
                Case 4 : txtDE.Text = MyParent2.Farbrechner.Delta_E_CMC(Werte(0)(0), Werte(1)(0), Werte(2)(0), Werte(0)(1), Werte(1)(1), Werte(2)(1), 1).ToString(CI)
                Case 5 : txtDE.Text = MyParent2.Farbrechner.Delta_E_CMC(Werte(0)(0), Werte(1)(0), Werte(2)(0), Werte(0)(1), Werte(1)(1), Werte(2)(1), 2).ToString(CI)
            End Select
        Catch ex As Exception
            WriteError("Sub SetDE", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reached by pressing Enter in txtDE; it works in the opposite direction to SetDE, going from
    ''' DE to the three tolerances.
    ''' </summary>
    Private Sub SetDeltaLab()
        Dim E As Double
        Try
            E = Val(txtDE.Text.Trim)
            ' At 0.5 or below the tolerances are left as they are. Otherwise, when the selected
            ' formula gives a value, the same value is written to dL, da and db.
            If E > 0.5 Then
                Dim L As Double
                Select Case lstDE.SelectedIndex
                    Case 0 : L = MyParent2.Farbrechner.Inv_Delta_E_CIE1976(E)
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                End Select

                If L > 0 Then
                    txtdL.Text = L.ToString(CI)
                    txtdA.Text = L.ToString(CI)
                    txtdB.Text = L.ToString(CI)
                End If
            End If
        Catch ex As Exception
            WriteError("Sub SetDeltaLab", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes L*, a*, b* and the three tolerances to Get_L99 and shows the first entry of each of
    ''' its first three rows as L99, a99 and b99. Triggered by cmdCalculate and by non-empty edits
    ''' of the reference Lab boxes.
    ''' </summary>
    Private Sub SetDIN99()
        Try
            Dim Werte(5) As Double
            Dim L99()() As Double
            'L*; a*; b*; dL*; da*; db*
            Werte(0) = Val(txtL.Text.Trim)
            Werte(1) = Val(txtA.Text.Trim)
            Werte(2) = Val(txtB.Text.Trim)
            Werte(3) = Val(txtdL.Text.Trim)
            Werte(4) = Val(txtdA.Text.Trim)
            Werte(5) = Val(txtdB.Text.Trim)

            L99 = MyParent2.Farbrechner.Get_L99(Werte)
            txtL99.Text = L99(0)(0).ToString(CI)
            txta99.Text = L99(1)(0).ToString(CI)
            txtb99.Text = L99(2)(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub SetDIN99", ex)
        End Try

    End Sub

    Private Sub SetXYZa()
        Dim Lab(), XYZnull(), XYZ() As Double
        Dim i As Integer
        Try
            If lstQuelle.SelectedIndex > 6 Then Exit Sub 'Only D65, A, C, D50, D55, D75 and E
            'Value for a*
            ReDim Lab(2)
            Lab(0) = Val(txtL.Text.Trim)
            Lab(1) = Val(txtA.Text.Trim)
            Lab(2) = Val(txtB.Text.Trim)
            ' Lab is converted to XYZ using the triple from MyParent2.Get_XYZnull for the selected
            ' index. The result is then adapted by the matching From_..._To_A routine, while index
            ' 0 keeps the XYZ unchanged.
            XYZnull = MyParent2.Get_XYZnull(lstQuelle.SelectedIndex)
            XYZ = MyParent2.Farbrechner.Lab_To_XYZ(Lab, XYZnull(0), XYZnull(2))
            ' XYZnull is reused to hold the output; ReDim discards the triple already used above.
            ReDim XYZnull(2)    'Beleuchtung Xn, Yn, Zn
            XYZnull.Initialize()
            Select Case lstQuelle.SelectedIndex
                Case 0
                    XYZnull(0) = XYZ(0)
                    XYZnull(1) = XYZ(1)
                    XYZnull(2) = XYZ(2)
                Case 1 : XYZnull = MyParent2.Farbrechner.From_D65_To_A(XYZ(0), XYZ(1), XYZ(2))
                Case 2 : XYZnull = MyParent2.Farbrechner.From_C_To_A(XYZ(0), XYZ(1), XYZ(2))
                Case 3 : XYZnull = MyParent2.Farbrechner.From_D50_To_A(XYZ(0), XYZ(1), XYZ(2))
                Case 4 : XYZnull = MyParent2.Farbrechner.From_D55_To_A(XYZ(0), XYZ(1), XYZ(2))
                Case 5 : XYZnull = MyParent2.Farbrechner.From_D75_To_A(XYZ(0), XYZ(1), XYZ(2))
                Case 6 : XYZnull = MyParent2.Farbrechner.From_E_To_A(XYZ(0), XYZ(1), XYZ(2))
            End Select
            'Runden auf 2 Nachkommastellen
            For i = 0 To 2
                XYZnull(i) = Math.Round(XYZnull(i), 2)
            Next
            txtXA.Text = XYZnull(0).ToString(CI).Replace(",", ".")
            txtYA.Text = XYZnull(1).ToString(CI).Replace(",", ".")
            txtZA.Text = XYZnull(2).ToString(CI).Replace(",", ".")
        Catch ex As Exception
            WriteError("Sub SetXYZa", ex)
        End Try
    End Sub

    ''' <summary>
    ''' For a non-empty box, passes it to MyParent.SetControlWindow and returns True; callers use
    ''' the result to decide whether to recompute.
    ''' </summary>
    Private Function Text_Changed(ByRef C As TextBox) As Boolean
        Dim Value As String
        Try
            Value = C.Text.Trim
            If Value <> String.Empty Then
                MyParent.SetControlWindow(C)
                Return True
            End If
        Catch ex As Exception
            WriteError("Sub Text_Changed, TextBox = " & C.Name, ex)
        End Try
        Return False
    End Function

#End Region

#Region " Control Actions "

    ''' <summary>
    ''' Recomputes DIN99, then DE from the tolerances, then the XYZ values; nothing is written to
    ''' the row.
    ''' </summary>
    Private Sub cmdCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculate.Click
        SetDIN99()
        SetDE()
        SetXYZa()
    End Sub


    ''' <summary>
    ''' A validation failure plays a sound and keeps the dialog open. Otherwise the order
    ''' CheckValues, WerteBerechnen, SaveDataRow is required, because each step reads what the
    ''' previous one wrote. The save message for the main form's writer is then set, and the dialog
    ''' closes even if a step threw.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If CheckValues() = False Then
                System.Media.SystemSounds.Exclamation.Play()
                Exit Sub
            End If
            WerteBerechnen()
            SaveDataRow()

            If IstNeu = True Then
                MyParent._Writer.Save_Message = "   --- new color standard '" & txtName.Text & "' created"
            Else
                MyParent._Writer.Save_Message = "   --- color standard '" & txtName.Text & "' changed to DE=" & txtDE.Text
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
        Me.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' Closes without writing anything to the row.
        Me.Close()
    End Sub

    Private Sub txtDE_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDE.KeyUp
        ' Enter in txtDE derives the three tolerances from it.
        If e.KeyCode = Keys.Enter Then SetDeltaLab()
    End Sub

    Private Sub txtdL_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdL.KeyUp, txtdA.KeyUp, txtdB.KeyUp
        ' Enter in any of the three tolerance boxes recalculates DE.
        If e.KeyCode = Keys.Enter Then SetDE()
    End Sub

    Private Sub txtdL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdL.TextChanged
        If IsActivated = False Then Exit Sub
        Text_Changed(txtdL)
    End Sub

    Private Sub txtdA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdA.TextChanged
        If IsActivated = False Then Exit Sub
        Text_Changed(txtdA)
    End Sub

    Private Sub txtdB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdB.TextChanged
        If IsActivated = False Then Exit Sub
        Text_Changed(txtdB)
    End Sub


    Private Sub txtL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtL.TextChanged
        If IsActivated = False Then Exit Sub
        ' Only non-empty input triggers SetDIN99, so clearing a box does not recompute.
        If Text_Changed(txtL) = True Then SetDIN99()
    End Sub

    Private Sub txtA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtA.TextChanged
        If IsActivated = False Then Exit Sub
        If Text_Changed(txtA) = True Then SetDIN99()
    End Sub

    Private Sub txtB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtB.TextChanged
        If IsActivated = False Then Exit Sub
        If Text_Changed(txtB) = True Then SetDIN99()
    End Sub


    Private Sub txtDE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDE.TextChanged
        Try
            If IsActivated = False Then Exit Sub
            Text_Changed(txtDE)
            ' Code-driven changes still reach Text_Changed but leave the name alone; typed values
            ' outside 0.2 to 30 stay out of the name until CheckValues runs Fillack.
            If IsSystem = True Then Exit Sub
            If txtDE.Text.Trim.Length > 0 Then
                If Val(txtDE.Text) <= 30.0 And Val(txtDE.Text) >= 0.2 Then
                    Fillack()
                End If
            End If
        Catch ex As Exception
            WriteError("Sub txtDE_TextChanged", ex)
        End Try
    End Sub


    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        If IsActivated = False Then Exit Sub
        Text_Changed(txtName)
    End Sub

#End Region


End Class
