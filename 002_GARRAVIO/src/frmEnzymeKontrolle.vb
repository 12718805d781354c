''' <summary>
''' Dialog that compares an old extinction value (E0) with a newly measured one (Ext) and lets the
''' user choose one of four outcomes. SetMyParent must be assigned before E0, Ext or Load run,
''' because they read its language table. E0 must be set before Ext, since Ext computes the
''' difference from the current _E0. Load colours the labels and preselects an option by comparing
''' the difference with Delta. Closing is refused until an option is checked, and then SetResult
''' writes 1 to 4 into frmEnzyme's Get_Controle_Result, so SetMyParent2 is needed too.
''' </summary>
Friend Class frmEnzymeKontrolle

    Private MyParent As frmUVIS = Nothing 'Reference to UVIS
    Private MyParent2 As frmEnzyme = Nothing

    Dim CI As Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private _Delta As Double = 0.01

    Private _E0 As Double = 0
    Friend WriteOnly Property E0() As Double
        Set(ByVal Value As Double)
            _E0 = Value
            Label3.Text = _E0.ToString(CI) & "  " & MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
        End Set
    End Property

    Private _E1 As Double = 0
    ''' <summary>
    ''' The difference is shown rounded to three decimals, for example Ext 0.530 minus E0 0.512
    ''' gives 0.018.
    ''' </summary>
    Friend WriteOnly Property Ext() As Double
        Set(ByVal Value As Double)
            _E1 = Value
            Label2.Text = _E1.ToString(CI) & "  " & MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            Dim Differenz As Double = Math.Round(_E1 - _E0, 3)
            lblDelta.Text = Differenz.ToString(CI) & "  " & MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
        End Set
    End Property

    ''' <summary>
    ''' This is the tolerance tested in Load, so it only takes effect if set before the form is
    ''' shown. The default is 0.01.
    ''' </summary>
    Friend WriteOnly Property Delta() As Double
        Set(ByVal Value As Double)
            _Delta = Value
        End Set
    End Property

    ''' <summary>
    ''' Every close path passes through here, including the title-bar button. With no option
    ''' checked, the dialog stays open; otherwise the choice is stored and DialogResult becomes OK.
    ''' </summary>
    Private Sub frmEnzymeKontrolle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not RadioButton1.Checked And Not RadioButton2.Checked And Not RadioButton3.Checked And Not RadioButton4.Checked Then
                e.Cancel = True
            Else
                SetResult()
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            WriteError("Sub frmEnzymeKontrolle_FormClosing", ex)
        End Try
    End Sub

    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
            MyParent2 = Nothing
            CI = Nothing

            _Delta = Nothing
            _E0 = Nothing
            _E1 = Nothing
        Catch
        End Try
    End Sub

    Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Friend Property SetMyParent2() As frmEnzyme
        Get
            Return MyParent2
        End Get
        Set(ByVal Value As frmEnzyme)
            MyParent2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a message from the form name and caller, appends the exception text if there is one,
    ''' and passes it to frmUVIS.WriteErrorM. Any failure while logging, such as MyParent being
    ''' Nothing, is swallowed.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Dim fName As String
        Try
            fName = "Form " & Me.Name
            If e Is Nothing Then
                fName &= ", " & Caller
                MyParent.WriteErrorM(fName, Nothing)
            Else
                fName &= ", " & Caller & vbCrLf & e.ToString()
                MyParent.WriteErrorM(fName, e)
            End If
        Catch
        End Try
    End Sub

    Private Sub frmEnzymeKontrolle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Text = "Lab UV/VIS - " & MyParent._lang.GetLangVal("frmEnzymeKontrolle", "Me.Text")
            Me.Width = 480
            Me.Height = 340


            ' The form is 12 pixels taller when the parent reports it is not running on Vista.
            If Not MyParent.Runs_On_Vista Then Me.Height = Me.Height + 12

            ' The test uses the unrounded absolute difference. With 0.512 and 0.530, 0.018 exceeds
            ' 0.01, so the labels turn red and option 1 is preselected. A difference of 0.005
            ' gives green and option 2.
            If Math.Abs(_E0 - _E1) > _Delta Then
                'label auf rot stellen (Label1 ist die Frage !!!)
                Label2.ForeColor = Color.Red
                Label3.ForeColor = Color.Red
                Label4.ForeColor = Color.Red
                Label5.ForeColor = Color.Red
                lblD.ForeColor = Color.Red
                lblDelta.ForeColor = Color.Red
                'Radio auf 1 stellen
                RadioButton1.Checked = True
            Else
                'label auf grün stellen (Label1 ist die Frage !!!)
                Label2.ForeColor = Color.Green
                Label3.ForeColor = Color.Green
                Label4.ForeColor = Color.Green
                Label5.ForeColor = Color.Green
                lblD.ForeColor = Color.Green
                lblDelta.ForeColor = Color.Green
                'Radio auf 2 stellen
                RadioButton2.Checked = True
            End If

            RadioButton1.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "RadioButton1")
            RadioButton2.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "RadioButton2")
            RadioButton3.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "RadioButton3")
            RadioButton4.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "RadioButton4")
            Label4.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "NeuerWert")
            Label5.Text = MyParent._lang.GetLangVal("frmEnzymeKontrolle", "AlterWert")
            Label1.Text = MyParent._lang.GetLangVal("frmEnzyme", "Frage")
        Catch ex As Exception
            WriteError("Sub frmEnzymeKontrolle_Load", ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Close raises FormClosing, which stores the result. This guard matches the check there.
        If Not RadioButton1.Checked And Not RadioButton2.Checked And Not RadioButton3.Checked And Not RadioButton4.Checked Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each checked button writes its own number. If more than one were checked, the last one
    ''' tested would win.
    ''' </summary>
    Private Sub SetResult()
        With MyParent2
            If RadioButton1.Checked Then .Get_Controle_Result = 1
            If RadioButton2.Checked Then .Get_Controle_Result = 2
            If RadioButton3.Checked Then .Get_Controle_Result = 3
            If RadioButton4.Checked Then .Get_Controle_Result = 4
        End With
    End Sub

End Class
