''' <summary>
''' Form that lets the user pick one of two radio options and stores the choice on the parent's
''' _Messungen as EnzymTestFaktor 1 or 2, then closes. The parent must be assigned through
''' SetMyParent before loading, since loading, OK and error reporting all read it.
''' </summary>
Friend Class frmEnzymAbfrage

    Private MyParent As frmUVIS = Nothing

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Private Sub frmEnzymAbfrage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.Text = MyParent._lang.GetLangVal("frmEnzymAbfrage", "Me.Text")

            Me.Width = 425
            Me.Height = 175
            ' Adds 12 pixels of height only when the parent reports it is not running on Vista.
            If Not MyParent.Runs_On_Vista Then
                Me.Height = Me.Height + 12
            End If
            ' Equal minimum and maximum sizes stop the user from resizing the form.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

            ' Preselecting the first option means OK without a change yields factor 1.
            RadioButton1.Checked = True

        Catch ex As Exception
            WriteError("Sub frmEnzymAbfrage_Load", ex)
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim MyErrorText As String

        Try
            MyErrorText = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString

            ' Failures while reporting are swallowed, so error handling never throws.
            MyParent.WriteErrorM(MyErrorText, e)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If RadioButton1.Checked Then
                MyParent._Messungen.EnzymTestFaktor = 1
            Else
                MyParent._Messungen.EnzymTestFaktor = 2
            End If

            Me.Close()
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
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

        Catch ex As Exception

        End Try

    End Sub

End Class
