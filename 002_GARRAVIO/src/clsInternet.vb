' Fetches the text of a web address for the parent form. It reports progress on the parent's
' ToolStripProgressBar1 and keeps a step-by-step trace in the Message builder, which Get_Message
' returns. GetHTMLText sends a WebRequest that bypasses the cache and uses the default network
' credentials and the system proxy. It reads the whole response as UTF-8, saves a copy as nano.tmp
' in the user's Personal folder and returns the text. SetMyParent must be assigned before
' GetHTMLText or any error logging, because both work through MyParent, and errors are logged and
' swallowed, so callers only see the returned string.
Option Strict On
Option Explicit On
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Net
Imports System.IO

Friend Class clsInternet : Implements IDisposable

#Region " Declaration "

    '''' <summary>Flag: Dispose has been executed</summary>
    Private disposed As Boolean = False

    '''' <summary>Object of Main class</summary>
    Private MyParent As frmUVIS = Nothing

    '''' <summary>CultureInfo</summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    '''' <summary>Web request</summary>
    Private wRequest As WebRequest = Nothing

    '''' <summary>Web response</summary>
    Private wResponse As WebResponse = Nothing


    ''' <summary>
    ''' Personal folder path; New makes it end with a backslash so that file names can be appended
    ''' directly.
    ''' </summary>
    Private UserFolder As String = String.Empty

    '''' <summary>Messages</summary>
    Private Message As System.Text.StringBuilder = Nothing


#End Region ' Declaration

#Region " Dispose "

    '''' <summary>Implement IDisposable</summary>
    '''' <param name="disposing">Bool</param>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Both branches leave disposed True, so a call with False also marks the object disposed;
        ' nothing is released here.
        Try
            If Not (Me.disposed) Then
                If (disposing) Then
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    '''' <summary>Do the job</summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
#End Region ' Dispose

#Region " Private Methods "

    '''' <summary>Method to write errors into errorlog</summary>
    '''' <param name="Caller"></param>
    '''' <param name="e"></param>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            ' If MyParent has not been set yet, the null reference is caught and the error is
            ' dropped without a trace.
            MyParent.WriteErrorM("Class clsInternet, " & Caller & vbNewLine & e.ToString, e)
        Catch ex As Exception
        End Try
    End Sub


#End Region ' Private Methods

#Region " New () "

    '''' <summary>Initialize components</summary>
    Friend Sub New()
        Try
            ' Do not dispose objects passed in, their owners will dispose of these.
            Me.disposed = False

            UserFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ' Starts with room for 50000 characters and grows past that; nothing in this class
            ' clears it, so the trace accumulates over every call.
            Message = New System.Text.StringBuilder(50000)

            ' Substring(Length - 1) reads the last character: for example C:\Users\x\Documents
            ' becomes C:\Users\x\Documents\, and a path already ending in \ stays unchanged.
            If UserFolder.Substring(UserFolder.Length - 1) <> "\" Then
                UserFolder += "\"
            End If

            Exit Sub

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#End Region ' New ()

#Region " Properties "

    '''' <summary>get and set _MyParent</summary>
    '''' <value></value>
    '''' <returns></returns>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property


    '''' <summary>get Message</summary>
    '''' <value></value>
    '''' <returns></returns>
    '''' <remarks>to read messages</remarks>
    Friend ReadOnly Property Get_Message() As String
        Get
            ' Returns everything appended since construction, covering all GetHTMLText calls so
            ' far.
            Return Message.ToString
        End Get
    End Property

    '''' <summary>get Flag: Dispose has been executed</summary>
    '''' <value></value>
    '''' <returns>Boolean</returns>
    '''' <remarks></remarks>
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.disposed
        End Get
    End Property


#End Region

#Region " HTML Text "

    ''' <summary>
    ''' Pfad is the address, Mime is sent as ContentType, WaitTime goes to the parent's
    ''' StopUhrStarten, and Delete removes nano.tmp afterwards. It returns the full text, the part
    ''' read before a failure, or an empty string if the failure came before reading.
    ''' </summary>
    Friend Function GetHTMLText(ByVal Pfad As String, ByVal Mime As String, ByVal WaitTime As Integer, ByVal Delete As Boolean) As String
        ' Holds 257 characters, but each Read fills at most 256 of them.
        Dim Zeichen As Char() = New Char(256) {}
        Dim iZeichen As Integer = 0
        Dim sLine As String = String.Empty

        ' The busy state is set before the Try and cleared after it, so it is reset after both
        ' success and a handled failure.
        Application.UseWaitCursor = True
        MyParent._Software.IsBusy = True
        Try
            Message.Append(" - start GetHTMLText" & vbNewLine)

            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Maximum = 100
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True

            ' Create chooses the handler from the address scheme; a malformed address or an
            ' unsupported scheme throws into the Catch.
            wRequest = WebRequest.Create(Pfad)
            MyParent.ToolStripProgressBar1.Value = 10
            Message.Append(" - webrequest " & Pfad & " opened" & vbNewLine)
            MyParent.StopUhrStarten(1, WaitTime)

            ' BypassCache forces a fresh fetch from the server on every call.
            Dim cachePolicy As Net.Cache.RequestCachePolicy = New Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.BypassCache)
            wRequest.CachePolicy = cachePolicy
            Message.Append(" - set policy" & vbNewLine)
            wRequest.Credentials = CredentialCache.DefaultNetworkCredentials

            Message.Append(" - set credentials" & vbNewLine)
            MyParent.ToolStripProgressBar1.Value = 20
            wRequest.Proxy = WebRequest.GetSystemWebProxy()
            Message.Append(" - set proxy" & vbNewLine)
            MyParent.ToolStripProgressBar1.Value = 30

            wRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials

            MyParent.ToolStripProgressBar1.Value = 40
            wRequest.UseDefaultCredentials = True

            wRequest.ContentType = Mime
            Message.Append(" - set mime" & vbNewLine)

            MyParent.ToolStripProgressBar1.Value = 50

            ' Blocks until the server answers; an HTTP error status raises a WebException, which
            ' is handled below.
            wResponse = wRequest.GetResponse
            MyParent.ToolStripProgressBar1.Value = 60

            ' The body is decoded as UTF-8 whatever charset the server declares.
            Using sr As IO.StreamReader = New IO.StreamReader(wResponse.GetResponseStream, System.Text.Encoding.UTF8)

                Message.Append(" - read response" & vbNewLine)
                MyParent.ToolStripProgressBar1.Value = 70

                ' Reads chunks of up to 256 characters until Read returns 0 at the end of the
                ' stream; for example, a 600-character body arrives as 256, 256, 88, then 0.
                iZeichen = sr.Read(Zeichen, 0, 256)
                MyParent.ToolStripProgressBar1.Value = 80
                sLine = String.Empty
                While iZeichen > 0
                    sLine += New String(Zeichen, 0, iZeichen)
                    iZeichen = sr.Read(Zeichen, 0, 256)
                End While
                MyParent.ToolStripProgressBar1.Value = 90
                ' FileMode.Create overwrites any earlier nano.tmp, and the copy is re-encoded as
                ' windows-1252.
                MyParent._Writer.SaveText(sLine, UserFolder & "nano.tmp", IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

                Message.Append(" - save text" & vbNewLine)
                MyParent.StopUhrBeenden()
                If MyParent._Warten_Fenster IsNot Nothing AndAlso Not MyParent._Warten_Fenster.IsDisposed Then
                    MyParent._Warten_Fenster.Close()
                End If

                cachePolicy = Nothing
            End Using


        Catch ex As Exception
            Dim Err As String = "Function GetHTMLText, Pfad = " & Pfad & ", Mime = " & Mime & ", WaitTime = " & WaitTime.ToString(CI) & ", Delete = " & Delete.ToString
            WriteError(Err, ex)
            ' An error response carried by the WebException is closed so that its connection is
            ' released.
            Dim wex As WebException = TryCast(ex, WebException)
            If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then
                wex.Response.Close()
            End If
            Message.Append(" - ends with error : " & vbNewLine & Err & vbNewLine)
            MyParent.StopUhrBeenden()
            If MyParent._Warten_Fenster IsNot Nothing AndAlso Not MyParent._Warten_Fenster.IsDisposed Then
                MyParent._Warten_Fenster.Close()
            End If
        Finally
            Zeichen = Nothing
            Zeichen = Nothing
            ' wResponse is a field, so it is closed and cleared here rather than carried into the
            ' next call.
            If wResponse IsNot Nothing Then
                wResponse.Close()
                wResponse = Nothing
            End If
        End Try
        MyParent.ToolStripProgressBar1.Visible = False
        Application.UseWaitCursor = False
        MyParent._Software.IsBusy = False
        ' Runs even after a failure; File.Delete ignores a missing file, but any other I/O error
        ' here reaches the caller because this line is outside the Try.
        If Delete Then
            File.Delete(UserFolder & "nano.tmp")
        End If
        Return sLine
    End Function

#End Region


End Class
