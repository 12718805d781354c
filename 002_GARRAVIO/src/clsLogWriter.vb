' Writes entries to the Windows Application event log under a fixed source name and sends its own
' failures to the parent form's error writer. Assigning SetMyParent stores the parent and opens
' the log, registering the source if it is missing, so nothing is written before a parent has been
' set. WriteLog skips blank messages and passes the rest to WriteLogEntry, which maps the type
' codes 0 to 4 onto EventLogEntryType values. Errors go first to the parent's Save_Error, then to
' the event log itself, and finally to a message box, and Counter limits how often failed entries
' are reported.
Option Strict On
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Diagnostics

Friend Class clsLogWriter : Implements IDisposable

#Region " Declaration "

    '''' <summary>Flag: Dispose has been executed</summary>
    Private disposed As Boolean = False

    '''' <summary>Counter</summary>
    Private Counter As Integer = 0

    '''' <summary>Object of Main class</summary>
    Private MyParent As frmUVIS = Nothing

    '''' <summary>EventLog object, writes to WindowsLogbook</summary>
    Private Logbuch As EventLog = Nothing

    '''' <summary>CultureInfo</summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

#End Region ' Declaration

#Region " Properties "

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

#Region " Dispose "

    '''' <summary>Implement IDisposable</summary>
    '''' <param name="disposing">Bool</param>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' CleanUp sets disposed back to False, so the assignment after this block is the one that
        ' leaves the object marked as disposed.
        Try
            If Not (Me.disposed) Then
                If (disposing) Then
                    '
                    ' Here, dispose any objects you have a reference to.
                    ' which implement IDisposable
                    '
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            ' The error text names clsMessageWriter rather than this class, so search error files
            ' for that name.
            Dim Message As String = "clsMessageWriter, Overridable Overloads Sub Dispose, disposing = " & disposing.ToString & vbNewLine
            Message += ex.ToString

            ' Save Message in error file
            WriteErrorToWriter(Message)
        End Try
    End Sub

    '''' <summary>Do the job</summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            Dim Message As String = "clsMessageWriter, Overloads Sub Dispose" & vbNewLine
            Message += ex.ToString

            ' Save Message in error file
            WriteErrorToWriter(Message)
        End Try
    End Sub

#End Region ' Dispose

#Region " CleanUp "

    '''' <summary>Clean up, release all object references</summary>
    Private Sub CleanUp()
        Try
            ' Once Logbuch is Nothing, WriteLogEntry writes nothing, so calls after disposal are
            ' ignored quietly.
            If Logbuch IsNot Nothing Then
                Logbuch.Close()
                Logbuch.Dispose()
                Logbuch = Nothing
            End If
            Me.disposed = False
            Counter = 0
            ' With MyParent cleared, WriteErrorToWriter does nothing; CI is set to Nothing, which
            ' ToString(CI) treats as the current culture.
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
            Dim Message As String = "clsMessageWriter, Sub CleanUp" & vbNewLine
            Message += ex.ToString

            ' Save Message in error file
            WriteErrorToWriter(Message)
        End Try
    End Sub

#End Region ' CleanUp

#Region " New () "

    '''' <summary>Initialize components</summary>
    Friend Sub New()
        Try
            ' Do not dispose objects passed in, their owners will dispose of these.
            Me.disposed = False

        Catch ex As Exception
            Dim Message As String = "clsMessageWriter, Sub WriteLog" & vbNewLine
            Message += ex.ToString & vbNewLine

            WriteErrorToWriter(Message)
        End Try
    End Sub

#End Region ' New ()

#Region " SetMyParent "

    '''' <summary>Set _MyParent</summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            ' The log is opened whenever the parent is assigned, so this assignment must happen
            ' before the first WriteLog call.
            InitializeEventLog()
        End Set
    End Property

#End Region ' Set _MyParent

#Region " WriteLog "

    '''' <summary>Sub to write entries into Windows Logbook</summary>
    '''' <param name="Message">Message to write</param>
    '''' <param name="type">0 = Error, 1 = Failure Audit, 2 = Information, 3 = Success Audit, 4 = Warning. Default = 2 = Information</param>
    '''' <param name="id">Identifier number</param>
    Friend Sub WriteLog(ByVal Message As String, ByVal type As Integer, ByVal id As Integer)
        Try
            ' Message.Trim throws if Message is Nothing, which leads to the Catch, the message box
            ' and the error report.
            If Message.Trim <> String.Empty Then
                WriteLogEntry(Message, type, id)
            End If

        Catch ex As Exception
            Dim Message2 As String = "clsMessageWriter, Sub WriteLog, Message = " & Message & vbNewLine
            Message2 += ex.ToString & vbNewLine

            Dim Caption As String = "ERROR!"
            If MyParent IsNot Nothing Then
                Caption = MyParent._lang.GetLangVal("General", "Messagebox Fehler")
            End If
            ' A modal box is shown on every WriteLog failure, which stops the calling code until
            ' the user closes it.
            MessageBox.Show(Message2, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)

            WriteErrorToWriter(Message2)
        End Try
    End Sub

    '''' <summary>Creates EventLog</summary>
    Private Sub InitializeEventLog()
        Try
            ' Creating an event source normally needs administrative rights; if it fails, the
            ' Catch leaves Logbuch unchanged, which is Nothing on the first call.
            If EventLog.Exists("Application") Then
                If Not EventLog.SourceExists("MN UV_VIS") Then
                    EventLog.CreateEventSource("MN UV_VIS", "Application")
                End If
            Else
                ' CreateEventSource also creates the named log if it does not exist yet.
                EventLog.CreateEventSource("MN UV_VIS", "Application")
            End If
            Logbuch = New EventLog
            Logbuch.Source = "MN UV_VIS"
            Logbuch.Log = "Application"

            ' A freshly opened log starts with a zero failure count.
            Counter = 0

        Catch ex As Exception
            Dim Message As String = "clsMessageWriter, Sub InitializeEventLog" & vbNewLine
            Message += ex.ToString & vbNewLine

            Dim Caption As String = "ERROR!"
            If MyParent IsNot Nothing Then
                Caption = MyParent._lang.GetLangVal("General", "Messagebox Fehler")
            End If
            MessageBox.Show(Message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)

            WriteErrorToWriter(Message)
        End Try
    End Sub

    '''' <summary> Sub to write entries into Windows Logbook</summary>
    '''' <param name="Entry">Entry to write</param>
    '''' <param name="Symbol">0 = Error, 1 = Failure Audit, 2 = Information, 3 = Success Audit, 4 = Warning</param>
    '''' <param name="ID">Identifier number</param>
    Private Sub WriteLogEntry(ByVal Entry As String, ByVal Symbol As Integer, ByVal ID As Integer)
        Try
            If Logbuch IsNot Nothing Then
                ' (4) is the upper bound, giving five elements indexed 0 to 4, which match the
                ' type codes in the summary.
                Dim [Type](4) As EventLogEntryType
                [Type](0) = EventLogEntryType.Error
                [Type](1) = EventLogEntryType.FailureAudit
                [Type](2) = EventLogEntryType.Information
                [Type](3) = EventLogEntryType.SuccessAudit
                [Type](4) = EventLogEntryType.Warning

                ' Out-of-range codes fall back to Information; for example, Symbol = 7 is written
                ' as 2, and that changed value is what the Catch would report.
                If Symbol < 0 Or Symbol > 4 Then
                    Symbol = 2
                End If
                ' WriteEntry throws for IDs outside 0 to 65535 or for an overly long entry; the
                ' Catch handles both cases.
                Logbuch.WriteEntry(Entry, [Type](Symbol), ID)
                ' A successful write resets the count of consecutive failures.
                Counter = 0
            End If
        Catch ex As Exception
            Dim Message2 As String = "clsMessageWriter, Sub WriteLogEntry" & vbNewLine
            Message2 += ex.ToString & vbNewLine
            Message2 += "Entry = " & Entry & vbNewLine
            Message2 += "Symbol = " & Symbol.ToString(CI) & ", ID = " & ID.ToString(CI)

            ' Only the first two consecutive failures are passed on; the third and later ones are
            ' dropped until a write succeeds or the log is reopened.
            Counter += 1
            If Counter < 3 Then
                ' Save Message2 in error file
                WriteErrorToWriter(Message2)
            End If
        End Try
    End Sub

#End Region ' WriteLog


#Region " Write error "

    '''' <summary>Saves error message to file</summary>
    '''' <param name="Message">Error message</param>
    Private Sub WriteErrorToWriter(ByVal Message As String)
        Try
            ' Does nothing if the parent or its writer is missing or disposed, so errors raised
            ' before SetMyParent or after CleanUp are lost.
            If MyParent IsNot Nothing Then
                If MyParent._Writer IsNot Nothing AndAlso Not MyParent._Writer.IsDisposed Then
                    ' The event log is used only when Save_Error returns False; if Logbuch is
                    ' Nothing, this throws and the Catch takes over.
                    If Not MyParent._Writer.Save_Error(Message) Then
                        Logbuch.WriteEntry(Message, EventLogEntryType.Error, General.MeasurementRoutines.UVISWriteLogs.Exception)
                    End If

                End If
            End If
        Catch ex As Exception
            Dim Message2 As String = "clsMessageWriter, Sub WriteErrorToWriter, Message = " & Message & vbNewLine
            Message2 += ex.ToString & vbNewLine

            Dim Caption As String = "ERROR!"
            If MyParent IsNot Nothing Then
                Caption = MyParent._lang.GetLangVal("General", "Messagebox Fehler")
            End If
            ' As a last resort the error is shown, then written to the event log, and any
            ' exception from that write is ignored so this handler cannot throw.
            MessageBox.Show(Message2, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                If Logbuch IsNot Nothing Then
                    Logbuch.WriteEntry(Message, EventLogEntryType.Error, General.MeasurementRoutines.UVISWriteLogs.Exception)
                End If
            Catch exc As Exception

            End Try

        End Try
    End Sub

#End Region ' Write error

End Class
