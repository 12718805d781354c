''' <summary>
''' Hashes the text typed into txtEingabe using the parent's CreateHash and shows the result in
''' txtHash, which is disabled. SetMyParent must be assigned before loading, because Load reads the
''' parent's Vista flag and language text. The copy button places the trimmed hash on the clipboard.
''' Ctrl+A, Ctrl+C and Ctrl+V in the input box are handled on key-up.
''' </summary>
Friend Class frmHash
    ''' <summary>
    ''' Owning form that provides CreateHash, language texts and error output. It is Nothing until
    ''' SetMyParent is assigned.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    ''' <summary>
    ''' Builds "Form &lt;name&gt;, &lt;caller&gt;" followed by the exception text and passes it to
    ''' the parent. Any failure while doing so is ignored.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim strError As String = "Form " & Me.Name & ", " & _
            Caller & vbNewLine & e.ToString

            Call MyParent.WriteErrorM(strError, e)

        Catch ex As Exception
        End Try
    End Sub
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
            txtEingabe.Text = String.Empty
            txtHash.Text = String.Empty
            Application.UseWaitCursor = False
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    Private Sub frmHash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' On non-Vista systems 575x225 becomes 575x237, and that size is then locked through
            ' MinimumSize and MaximumSize.
            Width = 575
            Height = 225
            'Manipulate the heigth of form
            If MyParent.Runs_On_Vista = False Then
                Height = Height + 12 'Windows XP
            End If
            Text = MyParent._lang.GetLangVal("frmHash", "Me.Text")

            MinimumSize = Size
            MaximumSize = Size

            ' Disabled so the hash cannot be edited. Copying it goes through cmdCopy instead.
            txtHash.Enabled = False
        Catch ex As Exception
            WriteError("Sub frmHash_Load", ex)
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Empty input leaves any earlier hash on display. If hashing fails, the logged message
            ' includes the input text.
            If txtEingabe.Text <> String.Empty Then
                txtHash.Text = MyParent.CreateHash(txtEingabe.Text)
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click, txtEingabe.Text = " & txtEingabe.Text, ex)
        End Try
    End Sub
    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Call Me.Close()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' A blank or whitespace-only hash puts nothing on the clipboard.
        If txtHash.Text.Trim.Length > 0 Then
            Call Clipboard.SetText(txtHash.Text.Trim)
        End If
    End Sub

    Private Sub txtEingabe_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEingabe.KeyUp
        Try
            'Select all
            If Control.ModifierKeys = Keys.Control And e.KeyCode = Keys.A Then
                txtEingabe.Text = txtEingabe.Text.Trim
                If txtEingabe.Text.Length > 0 Then
                    txtEingabe.SelectionStart = 0
                    txtEingabe.SelectionLength = txtEingabe.Text.Length
                End If
            End If

            'Copy
            If Control.ModifierKeys = Keys.Control And e.KeyCode = Keys.C Then
                ' Ctrl+C copies the trimmed input, not just the selected part.
                If txtEingabe.Text.Trim.Length > 0 Then
                    Call Clipboard.SetText(txtEingabe.Text.Trim)
                End If
            End If

            'Paste
            If Control.ModifierKeys = Keys.Control And e.KeyCode = Keys.V Then
                ' Ctrl+V replaces the whole content with the clipboard text rather than inserting
                ' it at the caret.
                txtEingabe.Text = Clipboard.GetText
            End If
        Catch ex As Exception
            Call WriteError(" Sub txtEingabe_KeyUp", ex)
        End Try
    End Sub
End Class
