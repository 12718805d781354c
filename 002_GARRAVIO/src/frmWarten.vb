' A waiting window that shows one of two picture resources, chosen by an integer, and gets its
' caption and error reporting from a parent form. Set SetMyParent before the form loads, because
' Load reads the caption through it; SetMyBild only matters if set before Load, since the image is
' chosen then.
Option Strict On
Option Explicit On

Friend Class frmWarten
    Private MyParent As frmUVIS = Nothing
    Private Bild As Integer = 0
    Private Delegate Sub dlgCloseWartenFenster()


    Private Sub CleanUp()
        Try
            MyParent = Nothing
            Bild = 0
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
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim fehlermeldung As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            ' With no parent assigned this call throws, and the Catch discards the report.
            MyParent.WriteErrorM(fehlermeldung, e)
        Catch ex As Exception

        End Try
    End Sub
    
    Private Sub frmWarten_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 415
            Me.Height = 310
            Me.Text = MyParent._lang.GetLangVal("frmWarten", "Me.Text")
            Call LoadImage()

        Catch ex As Exception
            WriteError("Sub frmWarten_Load", ex)
        End Try

    End Sub
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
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
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    Friend Property SetMyBild() As Integer
        Get
            Return Bild
        End Get
        Set(ByVal value As Integer)
            Bild = value
        End Set
    End Property

    

    Private Sub LoadImage()
        Try
            ' Only 1 shows wwwtonotebook; 0 and any other value, such as 5, show pctonotebook.
            Select Case Me.Bild
                Case 0
                    Me.PictureBox1.Image = My.Resources.pctonotebook
                Case 1
                    Me.PictureBox1.Image = My.Resources.wwwtonotebook
                Case Else
                    Me.PictureBox1.Image = My.Resources.pctonotebook
            End Select
            ' DoEvents around Refresh lets queued window messages, including painting, be
            ' processed so the picture is drawn right away.
            System.Windows.Forms.Application.DoEvents()
            Me.PictureBox1.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            WriteError("Sub LoadImage", ex)
        End Try
    End Sub
End Class
