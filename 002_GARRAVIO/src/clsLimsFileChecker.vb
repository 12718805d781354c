' Checks whether a LIMS import file still exists and records each result through the parent form's
' writer and event log. Every read of Is_File_Present runs CheckFile again. A file that is present
' increments the try counter and logs a warning. An absent file logs readiness, disables the
' parent's _Timer2 and may show a top-most warning box. The path comes from the constructor or
' File_Path, and SetMyParent must be assigned before the first check because CheckFile and
' WriteError use the parent's members.
Option Strict On
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Friend Class clsLimsFileChecker : Implements IDisposable

#Region " Declaration "

    '''' <summary>Flag: Dispose has been executed</summary>
    Private disposed As Boolean = False

    '''' <summary>Counter</summary>
    Private Counter As Integer = 0

    '''' <summary>CultureInfo</summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    '''' <summary>Object of Main class</summary>
    Private MyParent As frmUVIS = Nothing

    '''' <summary>Private variable to store defined LIMS import file</summary>
    Private FilePath As String = String.Empty

#End Region ' Declaration

#Region " Properties "

    '''' <summary>Get and set _File_Path</summary>
    Friend Property File_Path() As String
        Get
            Return FilePath
        End Get
        Set(ByVal Value As String)
            FilePath = Value
        End Set
    End Property

    '''' <summary>Flag: Get whether the file is presently available</summary>
    Friend ReadOnly Property Is_File_Present() As Boolean
        Get
            ' Nothing is cached here: each Get calls CheckFile again, with all of its logging and
            ' timer side effects.
            Return CheckFile()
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

#Region " CleanUp "

    '''' <summary>Clean up, release all object references</summary>
    Private Sub CleanUp()
        Try
            ' Dispose calls this and leaves FilePath as Nothing; File.Exists returns False for
            ' Nothing, so any later check reports the file as absent.
            FilePath = String.Empty
            FilePath = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

#End Region ' CleanUp

#Region " Dispose "

    '''' <summary>Implement IDisposable</summary>
    '''' <param name="disposing">Bool</param>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            ' CleanUp runs only when disposing is True, but disposed ends up True in either case.
            If Not (Me.disposed) Then
                If (disposing) Then
                    Me.CleanUp()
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
            Dim Msg As String = "Class clsLimsFileChecker, " & Caller & vbNewLine & e.ToString
            ' Any exception here, for example from an unset MyParent, is swallowed so that error
            ' logging cannot throw.
            MyParent.WriteErrorM(Msg, e)
        Catch ex As Exception

        End Try

    End Sub

#End Region ' Private Methods

#Region " New (ByVal Path As String) "

    '''' <summary>Initialize components</summary>
    '''' <param name="Path">Path to the LIMS import file to be checked for</param>
    '''' <remarks></remarks>
    Friend Sub New(ByVal Path As String)
        ' Only stores the path; the parent must still be assigned through SetMyParent before a
        ' check.
        FilePath = Path
    End Sub

#End Region

#Region " SetMyParent "

    '''' <summary>get and set _MyParent</summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

#End Region ' SetMyParent


    '''' <summary>Gets whether the file is presently available</summary>
    Private Function CheckFile() As Boolean

        Try
            ' File.Exists also returns False for an empty or invalid path or a denied access, so
            ' those cases take the "not found" branch.
            If IO.File.Exists(FilePath) Then
                ' Nothing in this class resets Counter, so it counts every positive check since
                ' construction; for example, the third check that finds the file reports Tries =
                ' 3.
                Counter = Counter + 1

                MyParent._Writer.Save_Message = " --- LIMS import file " & FilePath & " still exists! Tries = " & Counter.ToString(CI)

                ' Type 4 is written as a Warning entry by clsLogWriter, with event id 1060.
                MyParent._Log_Writer.WriteLog("LIMS import file " & FilePath & " found. Not ready for next data import.", 4, 1060)

                Return True
            End If

            MyParent._Writer.Save_Message = " --- No LIMS import file " & FilePath & " found."
            MyParent._Log_Writer.WriteLog("No LIMS import file " & FilePath & " found. Ready for next data import.", 2, 1065)
            ' _Timer2 is disabled only on this branch; while the file still exists, the timer is
            ' left as it is.
            MyParent._Timer2.Enabled = False
            ' The box appears only when ShowLISMessage is True and SendSingleDataRows is False;
            ' And evaluates both operands, unlike AndAlso.
            If MyParent._Software.ShowLISMessage And Not MyParent._LIMS.SendSingleDataRows Then
                Dim KeineLIMSDateiMessage As String = MyParent._lang.GetLangVal("clsLimsFileChecker", "FileIsNotPresent")
                ' Using disposes the message box wrapper once Show returns.
                Using fehler As New clsTopMostMessageBox
                    fehler.SetMyParent = MyParent
                    fehler.Show(KeineLIMSDateiMessage, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Using
            End If

            Return False
        Catch ex As Exception
            ' Any failure is reported as False, the same result as an absent file.
            WriteError("Sub CheckFile, FilePath = " & FilePath, ex)
            Return False
        End Try
    End Function

End Class
