''' <summary>
''' Dialog that edits the company name stored on the parent form's user object. Load fills the box
''' from that name, and FormClosing writes the trimmed text back, refusing to close while it is
''' blank. The parent must be assigned through SetMyParent before the form loads, because Load,
''' Set_Text, FormClosing and WriteError all read it. Errors are passed to the parent's logger.
''' </summary>
Friend Class frmCompany
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Every way of closing, including the window's close button, passes this check, so a name such
    ''' as "   " cancels the close.
    ''' </summary>
    Private Sub frmCompany_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If txtName.Text.Trim = String.Empty Then
                Media.SystemSounds.Hand.Play()
                txtName.Focus()
                e.Cancel = True
                Exit Sub
            End If
            MyParent._MN_User.Company_Name = txtName.Text.Trim
        Catch ex As Exception
            WriteError("Sub frmCompany_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' After this clears the parent reference, Load, Set_Text and FormClosing would throw, and
    ''' WriteError would swallow that silently.
    ''' </summary>
    Private Sub CleanUp()
        Try
            txtName.Text = String.Empty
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

    Friend Sub New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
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
        End Set
    End Property

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim message As String
        Try
            message = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            ' A failure here, such as an unset parent, is ignored by the empty Catch.
            MyParent.WriteErrorM(message, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmCompany_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Width = 665
            Height = 130
            ' Gives 665 by 142 on non-Vista systems; setting MinimumSize and MaximumSize to Size
            ' then locks the form at that size.
            If Not MyParent.Runs_On_Vista Then Height += 12
            txtName.Text = MyParent._MN_User.Company_Name
            Call Set_Text()
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmCompany_Load", ex)
        End Try
    End Sub

    Friend Sub Set_Text()
        Text = "MN - UV/VIS - " & MyParent._lang.GetLangVal("General", "CompanyName")
    End Sub

    Private Sub cmdGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Try
            ' Only validates and closes; the name is saved by FormClosing.
            If txtName.Text.Trim = String.Empty Then
                Media.SystemSounds.Hand.Play()
                txtName.Focus()
                Exit Sub
            End If
            Me.Close()
        Catch ex As Exception
            WriteError("Sub cmdGo_Click", ex)
        End Try
    End Sub
End Class
