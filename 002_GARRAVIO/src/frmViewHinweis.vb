Option Strict Off
Option Explicit On
Partial Friend Class frmViewHinweis
	Inherits System.Windows.Forms.Form
	
    ' --- properties: Elternobjekt
    Private MyParent As frmUVIS = Nothing
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property


    ' --- release all object variables
    Private Sub CleanUp()
        Try
            MyParent = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ' --- This code, although redundant, provides a safe way to release object variables.
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me) ' in case the user forgot to dispose the form 
        Catch ex As Exception
        End Try
    End Sub


    ' --- write error message
    Private Sub WriteError(ByVal _
        Caller As String, ByVal e As Exception)

        Dim strErr As String
        Try
            strErr = "Form " & Me.Name & ", " & Caller _
                & vbCrLf & e.ToString

            ' If SetMyParent was never set, this call fails and the Catch drops the message.
            MyParent.WriteErrorM(strErr, e)

        Catch ex As Exception
        End Try
    End Sub


    ' --- initialize form
    Private Sub frmViewHinweis_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = String.Empty
        Me.Width = 240
        Me.Height = 240
        ' SetMyParent must be assigned before the form is shown; Load has no Try, so a missing
        ' parent throws here.
        If MyParent.Runs_On_Vista = False Then
            Me.Height += 12
        End If
        ' Runs after the height change so the extra 12 pixels are part of the locked size; equal
        ' minimum and maximum keep the form from being resized.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
    End Sub


    ' --- constructor
    Friend Sub New()
        MyBase.New()

        ' --- Trap any error.
        Try
            ' --- This call is required by the Windows Form Designer.
            InitializeComponent()

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
