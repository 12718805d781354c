Imports GARRAVIO.frmUVIS

Friend Class frmMessage


    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Must be assigned before the form is shown, because Load reads the parent's language texts
    ''' and Vista flag. Assigning Nothing throws here.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            If MyParent.Runs_On_Vista = False Then Me.Height += 12
        End Set
    End Property


    ''' <summary>
    ''' Exceptions from disposing are swallowed, and finalization is skipped afterwards.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drops the parent reference when the form is disposed.
    ''' </summary>
    Private Sub CleanUp()
        Try
            MyParent = Nothing
        Catch Ex As Exception
        End Try
    End Sub

    Friend Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.Width = 610
        Me.Height = 155
    End Sub
    ''' <summary>
    ''' Any failure while reporting, including a missing parent, is ignored, so error logging never
    ''' raises.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim msg As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(msg, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------
        ' Date      : 17.02.06 Time: 13:25
        ' Procedure : frmMessage.frmMessage_Load()
        ' Project   : UVIS.NET
        '
        ' Parameter : sender As System.Object
        '             e As System.EventArgs
        '
        ' Purpose   : set form lenght and print translations
        '
        '---------------------------------------------------------------
        '
        'resize the form
        Me.Width = 570
        Me.Height = 165
        ' Load overwrites the size set in New and in SetMyParent, so the extra 12 pixels for
        ' systems other than Vista are added again here; for example, 165 becomes 177.
        If MyParent.Runs_On_Vista = False Then Me.Height += 12

        Me.Text = MyParent._lang.GetLangVal("General", "MessageBox Frage")
        Me.chkAnzeige.Visible = True
        Me.chkAnzeige.Text = MyParent._lang.GetLangVal("frmMNMessage", "NichtMehrAnzeigen")
        Me.cmdYes.Text = MyParent._lang.GetLangVal("General", "Yes")
        Me.cmdNo.Text = MyParent._lang.GetLangVal("General", "No")
        txtMessage.Text = MyParent._lang.GetLangVal("frmMessage", "Remove")
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        '---------------------------------------------------------------
        ' Date      : 17.02.06 Time: 13:25
        ' Procedure : frmMessage.cmdYes_Click()
        ' Project   : UVIS.NET
        '
        ' Parameter : sender As System.Object
        '             e As System.EventArgs
        '
        ' Purpose   : select button Yes
        '
        '---------------------------------------------------------------
        '
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        ' Setting DialogResult already ends a modal ShowDialog with Yes, and Close also closes a
        ' modeless form.
        Me.Close()
    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        '---------------------------------------------------------------
        ' Date      : 17.02.06 Time: 13:25
        ' Procedure : frmMessage.cmdNo_Click()
        ' Project   : UVIS.NET
        '
        ' Parameter : sender As System.Object
        '             e As System.EventArgs
        '
        ' Purpose   : select button No
        '
        '---------------------------------------------------------------
        '
        Me.DialogResult = System.Windows.Forms.DialogResult.No
        ' Same as Yes, but returns No.
        Me.Close()
    End Sub
End Class
