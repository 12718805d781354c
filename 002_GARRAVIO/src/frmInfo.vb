' An About dialog that fills its labels with localized text taken from the parent form's language
' object and shows a build stamp read from the executable's file time. Its size is then locked. A
' button opens a web page when the parent reports an internet connection. The parent must be
' assigned through SetMyParent before the form loads, because loading, text setup and error
' reporting all go through it.
Imports System.IO
Friend Class frmInfo

    Private Copyright As String = String.Empty
    Private MyParent As frmUVIS = Nothing

    Public Overloads Sub Dispose()

        Try

            ' Den Garbage Collector anweisen, den Destruktor nicht aufzurufen.
            Dispose(True)
            GC.SuppressFinalize(Me)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub CleanUp()

        Try
            If Copyright = String.Empty Then Beep()
            Copyright = String.Empty
            Copyright = Nothing
            MyParent = Nothing

            Application.UseWaitCursor = False

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Failures are sent to the parent's error writer with the form name and caller prepended. If
    ''' MyParent is still Nothing, the call fails and the error is silently dropped.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Dim Header As String

        Try

            Header = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(Header, e)

        Catch ex As Exception
        End Try

    End Sub


    Public Sub New()

        Try

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Copyright = "Dr. John Sample"
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Assign this before showing the form, since frmInfo_Load and Set_Text dereference MyParent
    ''' without checking it.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property


    Private Sub frmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.Width = 470
            Me.Height = 520
            ' When the parent reports a system other than Vista, the height grows by 12, giving
            ' 532 instead of 520.
            If Not MyParent.Runs_On_Vista Then Me.Height += 12
            Set_Text()

            ' The build stamp is the last write time of GARRAVIO.exe in the startup folder. The
            ' date uses the parent's format and the time is shown as 24-hour HH:mm.
            Me.lbldatum.Text = "build " & Format(File.GetLastWriteTime(Application.StartupPath & "\GARRAVIO.exe"), MyParent._Software.DateFormat) & _
                " " & Format(File.GetLastWriteTime(Application.StartupPath & "\GARRAVIO.exe"), "HH:mm")

            ' Equal minimum and maximum sizes stop the user from resizing the dialog.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As Exception
            WriteError("Sub frmInfo_Load", ex)
        End Try

    End Sub

    Friend Sub Set_Text()


            Try
                Label1.Text = MyParent._lang.GetLangVal("PR", "Firma1")

                Label2.Text = MyParent._lang.GetLangVal("frmInfo", "Label2")
                Label3.Text = MyParent._lang.GetLangVal("frmInfo", "Label3")
                Label4.Text = MyParent._lang.GetLangVal("frmInfo", "Label4")
                Label5.Text = MyParent._lang.GetLangVal("frmInfo", "Label5")
                Label6.Text = MyParent._lang.GetLangVal("frmInfo", "Label6")
                ' The end year comes from the current clock, not the build date.
                Label8.Text = "© 2006-" & Format(System.DateTime.Now, "yyyy")
                cmdInternet.Text = MyParent._lang.GetLangVal("General", "Companyemail")
                Label9.Text = MyParent._lang.GetLangVal("frmInfo", "Label9") & " " & Application.ProductVersion
                Me.Text = MyParent._lang.GetLangVal("frmInfo", "Me.Text")

            Catch ex As Exception
                WriteError("Sub SetText", ex)
            End Try

    End Sub

    Private Sub cmdInternet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInternet.Click

        ' Without a reported connection, the click does nothing.
        If MyParent.Is_Internet_Connected Then
            System.Diagnostics.Process.Start("http://www.sample-instruments.example")
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmInfo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Refresh()
    End Sub
End Class
