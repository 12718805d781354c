' Shows the application's log files (error, system, environment, netCDF) in a read-only text box
' and lets the user search, copy, print and mail them. The owning frmUVIS must be assigned through
' SetMyParent before the form loads, because Load and nearly every handler read paths, language
' strings, the log writer, the encryptor and the print routine through MyParent. Set E_Mail before
' the mail button is used; the mail button is enabled only after the error log has been opened.
' Caught exceptions go through WriteError to the parent's WriteErrorM, and Timer1 drives the
' progress bar while the mail is being sent.
Imports System.Text

Friend Class frmLOG

	''' <summary>
	''' Read by Load, Set_Text, WriteError and the handlers. If it is still Nothing, the resulting
	''' exception inside WriteError is caught and discarded.
	''' </summary>
	Private MyParent As frmUVIS = Nothing
	''' <summary>
	''' Contact data and error text for the mail body. New resets it to Nothing, so E_Mail must be
	''' assigned after construction and before cmdMailToMN is clicked.
	''' </summary>
	Private Email As frmUVIS.EmailContent = Nothing

    Friend WriteOnly Property E_Mail() As frmUVIS.EmailContent
        Set(ByVal Value As frmUVIS.EmailContent)
            Email = Value
        End Set
    End Property


    ''' <summary>
    ''' Despite its name, this property both reads and writes the parent reference.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            Me.MyParent = Value
        End Set
    End Property

#Region "New, Dispose, CleanUp"

    Friend Sub New()

        MyBase.New()

        ' Add any initialization after the InitializeComponent() call.
        Try

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            Email = Nothing

        Catch ex As Exception
            ' During construction MyParent is not yet set, so a failure in InitializeComponent
            ' ends in WriteError's own empty Catch.
            WriteError("Sub New", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Overloads hides the inherited parameterless Dispose. It calls Dispose(True) and suppresses
    ''' finalization, and it discards any exception.
    ''' </summary>
    Public Overloads Sub Dispose()
        'Muss "New" überschreiben.

        Try

            Dispose(True)
            GC.SuppressFinalize(Me)

        Catch expD As Exception

        End Try

    End Sub

    Private Sub CleanUp()
        Try
            'Muss von "Sub New" überschrieben werden, in "Sub Dispose" aufrufen.
            MyParent = Nothing
            Email = Nothing

        Catch expF As Exception

        End Try

    End Sub

#End Region

#Region "Error"

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Dim message As String

        Try

            ' Example: a failure in Set_Text produces "Form frmLOG, Sub Set_Text", a line break,
            ' then the full exception text including the stack trace.
            message = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(message, e)

        Catch expError As Exception

        End Try
    End Sub

#End Region

#Region "Set_Text"

    ''' <summary>
    ''' Each text is looked up by section and key. The copy tooltip comes from the shared
    ''' "frmStandard" section, not from "frmLOG". It is Friend, so code outside the form can call it
    ''' too.
    ''' </summary>
    Friend Sub Set_Text()

        Try

            Me.Text = MyParent._lang.GetLangVal("frmLOG", "Me.Text")

            'ToolTip1
            ToolTip1.SetToolTip(Me.cmdOK, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(Me.cmdError, MyParent._lang.GetLangVal("frmLOG", "ToolTipcmdError"))
            ToolTip1.SetToolTip(Me.cmdSYS, MyParent._lang.GetLangVal("frmLOG", "ToolTipcmdSys"))
            ToolTip1.SetToolTip(Me.cmdEnv, MyParent._lang.GetLangVal("frmLOG", "ToolTipcmdEnv"))
            ToolTip1.SetToolTip(Me.cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try

    End Sub

#End Region

#Region "Form"

#Region "Form_Load"

    Private Sub frmLOG_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The size must be final before MinimumSize and MaximumSize copy it below; setting
            ' both to the same value locks the window against resizing.
            Me.Width = 630
            Me.Height = 630

            If MyParent.Runs_On_Vista = False Then
                ' When the parent reports that it is not running on Vista, the window gets 12
                ' extra pixels of height.
                Me.Height += 12
            End If

            'ToolTip1
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            ' Stays disabled until cmdError_Click shows the error log.
            cmdMailToMN.Enabled = False

            Set_Text()
            txtLOG.ReadOnly = True
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
            ProgressBar1.Visible = False
            ProgressBar1.Minimum = 0
            ' The range 0 to 10 matches the wrap-around value tested in SetProgressbar.
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 0
            Timer1.Enabled = False
            ' One step every 1.5 s. Counting 0 through 10 and back to 0 takes 11 ticks, about 16.5
            ' s per cycle.
            Timer1.Interval = 1500

        Catch ex As Exception
            WriteError("Sub frmLOG_Load", ex)
        End Try

    End Sub

#End Region

#End Region

#Region "Button Click"

#Region "Suche"

    ''' <summary>
    ''' Searches the log for the trimmed search text with an ordinal, case-insensitive comparison,
    ''' starting from the caret, and selects the first match at or after the start position. If
    ''' there is no match, nothing changes.
    ''' </summary>
    Private Sub cmdSuche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuche.Click
        Try

            If txtSuche.Text.Trim().Length <= 0 Then
                Exit Try
            End If

            If txtLOG.Text.Trim().Length <= 0 Then
                Exit Try
            End If

            Dim intStart As Integer = 0
            Dim intFound As Integer = 0

            intStart = txtLOG.SelectionStart

            ' Starting one past the current selection makes repeated clicks move on. Example: in
            ' "abc abc", the first search for "abc" selects position 0; the next click starts at 1
            ' and finds 4.
            If intStart > 0 OrElse txtLOG.SelectionLength > 0 Then
                intStart += 1
            End If

            If intStart < 0 Then
                intStart = 0
            End If

            ' Within the last 10 characters the search restarts at 0. If the text is shorter than
            ' 10 characters the limit is negative, so every search starts at 0.
            If intStart >= txtLOG.Text.Length - 10 Then
                intStart = 0
            End If

            intFound = txtLOG.Text.IndexOf(txtSuche.Text.Trim, intStart, StringComparison.OrdinalIgnoreCase)
            If intFound > -1 Then
                txtLOG.Focus()
                txtLOG.SelectionStart = intFound
                txtLOG.SelectionLength = txtSuche.Text.Trim.Length
                txtLOG.ScrollToCaret()
                txtLOG.Select(intFound, txtSuche.Text.Trim.Length)
            End If

        Catch ex As Exception
            WriteError("Sub cmdSuche_Click", ex)
        End Try
    End Sub

#End Region

#Region "LOG - Error, System, Env"

    ''' <summary>
    ''' This is the only place that enables the mail button.
    ''' </summary>
    Private Sub cmdError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdError.Click
        Try

            Dim path As String = MyParent._Writer.Error_Log_Path

            OpenText(path)
            cmdMailToMN.Enabled = True

        Catch ex As Exception
            WriteError("Sub cmdError_Click", ex)
        End Try
    End Sub

    Private Sub cmdSYS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSYS.Click
        Try

            Dim path As String = MyParent._Writer.Sys_Log_Path

            OpenText(path)

        Catch ex As Exception
            WriteError("Sub cmdSYS_Click", ex)
        End Try
    End Sub

    Private Sub cmdnetCDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetCDF.Click
        Try

            ' This path comes from the parent itself, not from its _Writer.
            Dim path As String = MyParent.netCDF_LOG_Path

            OpenText(path)

            ' The two line breaks are appended whether or not OpenText replaced the text box
            ' contents.
            txtLOG.Text &= vbCrLf & vbCrLf
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdEnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnv.Click
        Try

            Dim path As String = MyParent._Writer.Environment_Log_Path

            OpenText(path)

            ' The COM list and security facts are appended to whatever the text box holds after
            ' OpenText, even when the file was not found.
            txtLOG.Text &= vbCrLf & "COM's : " & MyParent.COM_List
            txtLOG.Text &= vbCrLf & vbCrLf


            ' The Using block disposes the security helper after its four queries. It gets the
            ' parent reference before any query runs.
            Using winScr As New clsWindowsSecurity

                winScr.SetMyParent = Me.MyParent
                txtLOG.Text &= "User is in Admin Group : " & winScr.Is_User_In_Admin_Group.ToString() & vbCrLf
                txtLOG.Text &= "App runs as Admin : " & winScr.Is_Run_As_Admin.ToString() & vbCrLf
                txtLOG.Text &= "App is elevated : " & winScr.Is_Process_Elevated.ToString() & vbCrLf
                txtLOG.Text &= "Process Integrity Level : " & " " & winScr.Get_Process_Integrity_Level

            End Using

        Catch ex As Exception
            WriteError("Sub cmdEnv_Click", ex)
        End Try
    End Sub

#End Region

#Region "OK"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

#End Region

#End Region

#Region "Copy"

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try

            ' An empty log copies nothing, so the clipboard keeps its old contents.
            If txtLOG.Text = String.Empty Then
                Exit Try
            End If

            ' With no selection the whole log is copied; otherwise only the selection is copied
            ' and then deselected.
            If txtLOG.SelectedText = String.Empty Then
                Clipboard.SetText(txtLOG.Text)
            Else
                Clipboard.SetText(txtLOG.SelectedText)
                txtLOG.DeselectAll()
            End If

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

#End Region

#Region "Email"


    Private Sub cmdMailToMN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMailToMN.Click

        Dim Message As String
        Dim result As Integer

        Message = MyParent._lang.GetLangVal("frmEinstellungen", "MessageBox Mail")
        ' The Yes/No question is asked before the Try block, so a failure while building it is not
        ' routed to WriteError.
        result = CInt(MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information))

        Try

            If result = CInt(DialogResult.No) Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            If Not MyParent.Is_Internet_Connected Then
                Message = MyParent._lang.GetLangVal("frmUVIS", "NoInternet")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Four entries, indices 0 to 3. Files that do not exist are left out of the
            ' attachments below.
            Dim paths(3) As String

            paths(0) = MyParent._Writer.Sys_Log_Path
            paths(1) = MyParent._Writer.Error_Log_Path
            paths(2) = MyParent._Writer.Environment_Log_Path
            paths(3) = MyParent.netCDF_LOG_Path

            ' The log files go to the manufacturer's address (app.config, appSettings
            ' MailToManufacturer) through the SMTP server of app.config (system.net/mailSettings).
            Application.UseWaitCursor = True
            ProgressBar1.Visible = True
            Timer1.Enabled = True
            ' DoEvents lets the wait cursor and progress bar paint before the synchronous Send
            ' blocks the UI thread.
            Application.DoEvents()

            Using Mail As New System.Net.Mail.MailMessage()
                Mail.To.Add(System.Configuration.ConfigurationManager.AppSettings("MailToManufacturer"))
                ' The subject consists of product name, product version, " LOG, " and the machine
                ' name.
                Mail.Subject = Application.ProductName & " " & Application.ProductVersion & " LOG, " & Environment.MachineName
                Mail.Body = "Name : " & Email.Name & vbCrLf & "Telefon : " & Email.Telefon & vbCrLf & "E-Mail : " & Email.MailAdress & vbCrLf & vbCrLf & Email.ErrorMessage
                ' The reply-to address is added only when the user gave an address, so answers go
                ' to the user rather than to the sender.
                If Email.MailAdress <> String.Empty Then Mail.ReplyToList.Add(Email.MailAdress)
                For Each path As String In paths
                    If IO.File.Exists(path) Then Mail.Attachments.Add(New System.Net.Mail.Attachment(path))
                Next

                Try
                    Using Smtp As New System.Net.Mail.SmtpClient()
                        Smtp.Send(Mail)
                    End Using
                Finally
                    ' Mono's MailMessage.Dispose leaves the log files of the attachments open, and
                    ' the logs are written to next.
                    For Each Anhang As System.Net.Mail.Attachment In Mail.Attachments
                        Anhang.Dispose()
                    Next
                End Try
                ' This is reached only if Send returned. When Send throws, the Finally block
                ' disposes the attachments and the outer Catch reports the error, so the message
                ' is not recorded.
                MyParent._Writer.Save_Message = " --- log files sent by mail to " & Mail.To.ToString
            End Using

            Timer1.Enabled = False

        Catch ex As Exception
            WriteError("Sub cmdMailToMN_Click(II)", ex)
        Finally
            Message = String.Empty
            Message = Nothing
        End Try

        ' Runs after both success and error. The early Exit Sub paths leave before the cursor,
        ' timer or bar were changed.
        Application.UseWaitCursor = False
        Timer1.Enabled = False
        ProgressBar1.Visible = False

    End Sub

#End Region

#Region "Print"

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try

            ' In VB, comparing a string with Nothing is the same as comparing it with the empty
            ' string, so a log that is blank or only whitespace just plays the Hand sound.
            If txtLOG.Text.Trim() = Nothing Then
                System.Media.SystemSounds.Hand.Play()
                Exit Try
            End If

            ' A selection is printed in preference to the whole log and then deselected. Holding
            ' Ctrl while clicking passes True as the third argument to Print_Protocol.
            If txtLOG.SelectedText <> Nothing Then
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(txtLOG.SelectedText, "LOG File", True)
                Else
                    MyParent.Print_Protocol(txtLOG.SelectedText, "LOG File", False)
                End If
                txtLOG.DeselectAll()
                Exit Try
            End If

            If Control.ModifierKeys = Keys.Control Then
                MyParent.Print_Protocol(txtLOG.Text, "LOG File", True)
            Else
                MyParent.Print_Protocol(txtLOG.Text, "LOG File", False)
            End If

        Catch ex As Exception
            WriteError("Sub cmdPrint", ex)
        End Try

    End Sub

#End Region

#Region "Text - Event - KeyUp"

    ''' <summary>
    ''' Enter in the search box runs the same search as the button. The KeyEventArgs is passed on as
    ''' the handler's EventArgs.
    ''' </summary>
    Private Sub txtSuche_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuche.KeyUp
        If e.KeyCode = Keys.Enter Then

            If txtSuche.Text.Trim.Length <= 0 Then
                Exit Sub
            End If

            Call cmdSuche_Click(sender, e)
        End If
    End Sub

#End Region

#Region "OpenText"

    'Path : Vollstänidger Pfad + Dateiname + .ext
    Private Sub OpenText(ByVal Path As String)

        Dim datas As String = String.Empty
        Dim message As String = String.Empty

        Try

            ' The "No File" text is loaded first because both the missing-file branch and the
            ' empty-content branch show it.
            message = MyParent._lang.GetLangVal("frmLOG", "No File")

            If (Not IO.File.Exists(Path)) Then

                ' If the plain log is missing, the same name ending in "crp" is tried instead. Its
                ' content is read as windows-1252 and passed through the parent's _Encryptor
                ' before display.
                Dim sCRPath As String = GetCRPath(Path)

                If IO.File.Exists(sCRPath) Then
                    datas = MyParent._Writer.ReadText(sCRPath, IO.FileMode.Open, Encoding.GetEncoding("windows-1252"))
                    MyParent._Encryptor.Set_Data = datas
                    MyParent._Encryptor.Decrypt()
                    datas = MyParent._Encryptor.Get_Data
                Else
                    MessageBox.Show(message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

            End If

            ' When the plain file exists, it is read directly, and it takes precedence over the
            ' crp file.
            If (IO.File.Exists(Path)) Then
                datas = MyParent._Writer.ReadText(Path, IO.FileMode.Open, Encoding.GetEncoding("windows-1252"))
            End If

            If datas <> String.Empty Then
                txtLOG.Text = datas
                txtLOG.Focus()
                ' Moving the caret to the end and scrolling shows the end of the file first.
                txtLOG.SelectionStart = txtLOG.TextLength
                txtLOG.ScrollToCaret()
            Else
                MessageBox.Show(message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            WriteError("Sub OpenText, path = " & Path, ex)
        End Try

    End Sub

    Private Function GetCRPath(ByVal path As String) As String
        ' Replaces the last three characters of the path. Example: "C:\logs\error.log" becomes
        ' "C:\logs\error.crp". This runs outside the Try block, so a path shorter than three
        ' characters throws to OpenText, which reports it.
        Dim sCRPath As String = path.Substring(0, path.Length - 3)
        Try
            sCRPath &= "crp"
        Catch ex As Exception
            WriteError("Function GetCRPath, path = " & path, ex)
        End Try

        Return sCRPath.Trim
    End Function

#End Region

#Region "Progressbar"

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        SetProgressbar()
    End Sub

    Friend Sub SetProgressbar()

        ' Wraps from 10 back to 0 and otherwise steps up by one. Refresh forces an immediate
        ' repaint of the bar.
        If ProgressBar1.Value = 10 Then
            ProgressBar1.Value = 0
        ElseIf ProgressBar1.Value < ProgressBar1.Maximum Then
            ProgressBar1.Value += 1
        Else
            ProgressBar1.Value = 0
        End If

        ProgressBar1.Refresh()

    End Sub

#End Region

End Class
