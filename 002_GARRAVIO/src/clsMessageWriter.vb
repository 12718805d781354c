' Appends the application's logs as windows-1252 text and moves them between plain and encrypted
' files through the parent form's encryptor; it also handles XML DataSet files, save and folder
' dialogs and write-permission checks. The constructor builds folder paths from frmUVIS.Data_Path.
' Assigning SetMyParent must follow, since it creates the folders, turns the paths into file paths
' and supplies the parent that SaveText requires. A failure anywhere goes to SaveError, which
' appends to error.log through SaveText; if that write fails too, CheckLogWriter passes the text
' to the parent's log writer. DS_Read_XML and DT_Read_XML share one retry counter.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports System.Threading
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Management
''' <summary>
''' Implements IDisposable only to empty its path and text fields. It holds no file handles between
''' calls, because every read and write opens and closes its own stream.
''' </summary>
Friend Class clsMessageWriter
    Implements IDisposable


#Region " PRIVATE "
    ''' <summary>
    ''' Set by Dispose(Boolean) on every call, even with disposing False, and reported through
    ''' IsDisposed; no other member checks it before working.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Per-instance error count starting at 1. SaveError prints it after the parent's global error
    ''' number and raises it even when the write then fails, so a gap in the second number marks an
    ''' entry that was not written.
    ''' </summary>
    Private ErrCounter As Int32 = 1
    ''' <summary>
    ''' Per-instance message count starting at 1, printed by Meldungspeichern after the parent's
    ''' global message number.
    ''' </summary>
    Private MsgCounter As Int32 = 1
    ''' <summary>
    ''' Stays Nothing until SetMyParent is assigned. While it is Nothing, SaveText and every write
    ''' that goes through it return False.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture, so numbers in log headers are formatted the same on every machine.
    ''' </summary>
    Private CI As CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Filter index the user last picked in GetSavePath, stored even when the dialog was cancelled.
    ''' </summary>
    Private LastFilterIndex As Integer = 0
    ''' <summary>
    ''' LastPath and LastFile hold the folder and file name of the last path GetSavePath accepted,
    ''' split at the last slash or backslash. Both are left unchanged when the dialog is cancelled
    ''' or an existing file is refused.
    ''' </summary>
    Private LastPath As String = String.Empty
    Private LastFile As String = String.Empty
    ''' <summary>
    ''' Holds the errorlog folder after New and the error.log file after SetMyParent. SaveText
    ''' compares against it so that a failure to write the error log does not recurse.
    ''' </summary>
    Private FehlerPfad As String = String.Empty
    Private SystemPfad As String = String.Empty
    ''' <summary>
    ''' Same syslog folder as SystemPfad. SetMyParent turns it into environment.log, the plain file
    ''' that Save_Environment rewrites.
    ''' </summary>
    Private UmgebungPfad As String = String.Empty
    ''' <summary>
    ''' UmgebungPfad2, FehlerPfad2 and SystemPfad2 are the .crp files that EncryptLog writes and
    ''' DecryptLog reads.
    ''' </summary>
    Private UmgebungPfad2 As String = String.Empty
    Private FehlerPfad2 As String = String.Empty
    Private SystemPfad2 As String = String.Empty
    ''' <summary>
    ''' Plain-text update log in the data folder. It is never encrypted and is not created by
    ''' SetMyParent; FileMode.Append creates it on the first write.
    ''' </summary>
    Private UpdateLogFile As String = String.Empty
    Private MessageText As String = String.Empty
    Private UpdateMessageText As String = String.Empty
    ''' <summary>
    ''' Reads "OK" for the object's whole life; only CleanUp changes it, to empty.
    ''' </summary>
    Private Statustext As String = "OK"
    ''' <summary>
    ''' ResetError and ResetMessage are set to True by SetMyParent when the encrypted error or
    ''' message file is missing. This class never sets them back; that is left to callers through
    ''' the properties.
    ''' </summary>
    Private ResetError As Boolean = False
    Private ResetMessage As Boolean = False
    ''' <summary>
    ''' Counts error entries that reached the error log; SaveError raises it only after SaveText
    ''' succeeds.
    ''' </summary>
    Private FehlerZähler As Int32 = 0
    ''' <summary>
    ''' Attempt counter shared by DS_Read_XML and DT_Read_XML. At 1 after a failed first read, it
    ''' triggers one retry in windows-1252. Reset_XML_Counter sets it to 0 and must be called before
    ''' each read that should get the retry.
    ''' </summary>
    Private XML_Counter As Int32 = 0
#End Region

#Region " EVENTS "
#End Region

#Region " ENUMS & STRUCTURES "
#End Region

#Region " PROPERTIES "

    Friend ReadOnly Property Last_Path() As String
        Get
            Return LastPath
        End Get
    End Property

    Friend ReadOnly Property Last_File() As String
        Get
            Return LastFile
        End Get
    End Property

    Friend ReadOnly Property Last_Filter_Index() As Int32
        Get
            Return LastFilterIndex
        End Get
    End Property

    Friend ReadOnly Property General_Error_Counter() As Int32
        Get
            Return FehlerZähler
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Friend ReadOnly Property Update_Log_File() As String
        Get
            Return UpdateLogFile
        End Get
    End Property

    Friend Property Reset_Error() As Boolean
        Get
            Return ResetError
        End Get
        Set(ByVal Value As Boolean)
            ResetError = Value
        End Set
    End Property

    Friend Property Reset_Message() As Boolean
        Get
            Return ResetMessage
        End Get
        Set(ByVal Value As Boolean)
            ResetMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning text writes it at once as a numbered message to sys.log. An empty string is stored
    ''' but writes nothing, and nothing is written while no parent is set.
    ''' </summary>
    Friend WriteOnly Property Save_Message() As String
        Set(ByVal Value As String)
            MessageText = Value
            If MessageText = String.Empty Then Exit Property
            Meldungspeichern()
        End Set
    End Property

    ''' <summary>
    ''' Assigning text appends it, with a trailing line break, to the update log; an empty string
    ''' writes nothing.
    ''' </summary>
    Friend WriteOnly Property Save_Update_Message() As String
        Set(ByVal Value As String)
            UpdateMessageText = Value
            If UpdateMessageText = String.Empty Then Exit Property
            UpdateMeldungspeichern()
        End Set
    End Property

    Friend ReadOnly Property Status() As String
        Get
            Return Statustext
        End Get
    End Property

    Friend ReadOnly Property Error_Log_Path() As String
        Get
            Return FehlerPfad
        End Get
    End Property

    Friend ReadOnly Property Sys_Log_Path() As String
        Get
            Return SystemPfad
        End Get
    End Property

    Friend ReadOnly Property Environment_Log_Path() As String
        Get
            Return UmgebungPfad
        End Get
    End Property

#End Region

#Region " PUBLIC "
#Region " CONSTRUCTOR & DISPOSE "
    ''' <summary>
    ''' Runs CleanUp only on the first explicit dispose. The flag is set afterwards in every case,
    ''' so a later call, or one with disposing False, only sets it again.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Try
            If Not disposed Then
                If disposing Then
                    CleanUp()
                    disposed = True
                End If
            End If
            disposed = True
        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter,  Overridable Overloads Sub Dispose, disposing = " & disposing.ToString & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Suppresses finalization after cleanup. The class declares no finalizer, so the call only
    ''' completes the standard dispose pattern.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose

        Try
            Call Dispose(True)
            System.GC.SuppressFinalize(Me)
        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter,  Overloads Sub Dispose" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the paths and texts. After disposing, writes therefore get an empty path, which the
    ''' FileStream constructor rejects, and the failure ends in SaveText's error handling.
    ''' </summary>
    Private Sub CleanUp()

        Try

            FehlerPfad = String.Empty
            SystemPfad = String.Empty
            UmgebungPfad = String.Empty
            UpdateLogFile = String.Empty
            FehlerPfad2 = String.Empty
            SystemPfad2 = String.Empty
            MessageText = String.Empty
            UpdateMessageText = String.Empty

            Statustext = String.Empty

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub CleanUp" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Only builds strings from the shared frmUVIS.Data_Path and creates no folder. The three log
    ''' entries remain folder paths until SetMyParent appends the file names.
    ''' </summary>
    Friend Sub New()

        Try

            FehlerPfad = frmUVIS.Data_Path & "\errorlog"
            SystemPfad = frmUVIS.Data_Path & "\syslog"
            UmgebungPfad = frmUVIS.Data_Path & "\syslog"
            UmgebungPfad2 = frmUVIS.Data_Path & "\syslog\environment.crp"
            FehlerPfad2 = frmUVIS.Data_Path & "\errorlog\error.crp"
            SystemPfad2 = frmUVIS.Data_Path & "\syslog\sys.crp"
            UpdateLogFile = frmUVIS.Data_Path & "\update_application.log"

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub New" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

#End Region
#Region " FUNCTION AND SUBS "

    ''' <summary>
    ''' Besides storing the parent, the setter creates the errorlog and syslog folders and appends
    ''' error.log, sys.log and environment.log to the three paths. Set it only once, because a
    ''' second assignment would append the file names again. A missing .crp file raises the matching
    ''' reset flag; for example, no error.crp gives Reset_Error = True.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)

            MyParent = Value

            ' Directory.CreateDirectory also creates any missing parent folders.
            If Not Directory.Exists(FehlerPfad) Then Directory.CreateDirectory(FehlerPfad)
            FehlerPfad &= "\error.log"
            If Not Directory.Exists(SystemPfad) Then Directory.CreateDirectory(SystemPfad)
            SystemPfad &= "\sys.log"
            If Not Directory.Exists(UmgebungPfad) Then Directory.CreateDirectory(UmgebungPfad)
            UmgebungPfad &= "\environment.log"

            If Not File.Exists(FehlerPfad2) Then
                ResetError = True
            End If

            If Not File.Exists(SystemPfad2) Then
                ResetMessage = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Call before a DataSet or DataTable read so that a failed first attempt gets its windows-1252
    ''' retry.
    ''' </summary>
    Friend Sub Reset_XML_Counter()
        XML_Counter = 0
    End Sub

    ''' <summary>
    ''' Reports a failure that cannot go to the error log. The text is dropped when there is no
    ''' parent or log writer, or when the writer is disposed. A message box appears only when
    ''' WriteLog itself throws; its caption is localized when a parent exists and "ERROR!"
    ''' otherwise.
    ''' </summary>
    Private Sub CheckLogWriter(ByVal Message As String)
        Try
            If Not MyParent Is Nothing AndAlso Not MyParent._Log_Writer Is Nothing AndAlso Not MyParent._Log_Writer.IsDisposed Then
                MyParent._Log_Writer.WriteLog(Message, 0, General.MeasurementRoutines.UVISWriteLogs.Exception)
            End If
        Catch ex As Exception
            Dim Text As String = "ERROR!"
            If Not MyParent Is Nothing Then
                Text = MyParent._lang.GetLangVal("General", "MessageBox Fehler")
            End If
            MessageBox.Show(Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Public entry to SaveError; returns False instead of passing any exception on.
    ''' </summary>
    Friend Function [Save_Error](ByVal FehlerMeldung As String) As Boolean
        Try
            Return SaveError(FehlerMeldung)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds an entry header from the parent's global error number (raised here), this instance's
    ''' counter, the product version and the current time, then appends header and text to
    ''' error.log. For example, global number 12 and this instance's third error give "ERROR MESSAGE
    ''' NO. : 12/3". Without a parent the number is -99, but SaveText then returns False, so nothing
    ''' is written and the method returns False.
    ''' </summary>
    Private Function SaveError(ByVal Fehlermeldung As String) As Boolean

        Try

            Dim FehlerNummer As Int32 = -99
            If Not MyParent Is Nothing Then
                With MyParent
                    ._Software.ErrorNumber += 1
                    FehlerNummer = MyParent._Software.ErrorNumber
                End With
            End If
            Dim Meldungstext As String = ControlChars.CrLf & ControlChars.CrLf & "ERROR MESSAGE NO. : " & FehlerNummer.ToString(CI) & "/" & ErrCounter.ToString(CI) & " [V " & System.Windows.Forms.Application.ProductVersion & "]"
            ' Raised before the write, so a failed write still uses up the number.
            ErrCounter += 1
            Meldungstext &= " on " & Format(DateTime.Now, "yyyy-MM-dd , HH:mm:ss")

            Meldungstext &= ControlChars.CrLf
            Meldungstext &= Fehlermeldung

            ' Append adds to the end of error.log and creates the file when it is absent.
            If Not Me.SaveText(Meldungstext, FehlerPfad, FileMode.Append, Encoding.GetEncoding("windows-1252")) Then Return False
            FehlerZähler += 1

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes MessageText as a numbered entry to sys.log, using the parent's date and time strings
    ''' rather than DateTime formatting. The global message number is raised even if the write then
    ''' fails, because SaveText's result is ignored.
    ''' </summary>
    Private Sub Meldungspeichern()

        Try

            If MyParent Is Nothing Then
                Exit Sub
            End If

            Dim Meldungstext As String
            With MyParent
                ._Software.MessageNumber += 1
                Dim MessageNumber As Int32 = MyParent._Software.MessageNumber

                Meldungstext = ControlChars.CrLf & ControlChars.CrLf & "MESSAGE NO. : " & MessageNumber.ToString(CI) & "/" & MsgCounter.ToString(CI)
                MsgCounter += 1
                Meldungstext &= " on " & MyParent.Get_Date_String & " , " & MyParent.Get_Time_String
            End With

            Meldungstext &= ControlChars.CrLf
            Meldungstext &= MessageText

            Call Me.SaveText(Meldungstext, SystemPfad, FileMode.Append, Encoding.GetEncoding("windows-1252"))

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub Meldungspeichern" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a line break to the stored text itself before appending it, so each update entry ends a
    ''' line; no header is written. SaveText still needs a parent.
    ''' </summary>
    Private Sub UpdateMeldungspeichern()

        Try

            UpdateMessageText &= ControlChars.CrLf
            Call Me.SaveText(UpdateMessageText, UpdateLogFile, FileMode.Append, Encoding.GetEncoding("windows-1252"))
        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub UpdateMeldungspeichern" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Collects a report of the run-time environment, writes it over environment.log and then
    ''' encrypts it into environment.crp. As a side effect it sets the parent's Is64BitSystem and
    ''' Is32BitProcess flags, so code that reads those flags depends on this method having run.
    ''' Nothing happens without a parent.
    ''' </summary>
    Friend Sub Save_Environment()

        Try

            If MyParent Is Nothing Then
                Exit Sub
            End If

            ' 5000 characters is only the starting capacity; StringBuilder grows past it, and the
            ' environment variable list alone can be longer.
            Dim EnvironmentBuilder As New StringBuilder(5000)
            EnvironmentBuilder.Append("MN Software Version : " & Application.ProductVersion & ControlChars.CrLf & ControlChars.CrLf)
            EnvironmentBuilder.Append("Current Directory : " & Environment.CurrentDirectory & ControlChars.CrLf & ControlChars.CrLf)

            EnvironmentBuilder.Append("Logical Drives :" & ControlChars.CrLf)
            ' GetLogicalDrives is called again for every entry. The printed index is the position
            ' in that array, e.g. "Drive 0: C:\".
            For i As Int32 = 0 To Environment.GetLogicalDrives.GetUpperBound(0)
                EnvironmentBuilder.Append("Drive " & i.ToString(CI) & ": " & Environment.GetLogicalDrives()(i) & ControlChars.CrLf)
            Next
            EnvironmentBuilder.Append(ControlChars.CrLf & ControlChars.CrLf)

            Dim de As DictionaryEntry
            Dim environmentVariables As System.Collections.IDictionary = Environment.GetEnvironmentVariables()
            ' The IDictionary yields DictionaryEntry items, hence the DictionaryEntry loop
            ' variable. Variables appear in whatever order the dictionary gives.
            For Each de In environmentVariables
                EnvironmentBuilder.Append(de.Key.ToString & " = " & de.Value.ToString & ControlChars.CrLf)
            Next
            EnvironmentBuilder.Append(ControlChars.CrLf & ControlChars.CrLf)

            EnvironmentBuilder.Append("Computer Name : " & Environment.MachineName & ControlChars.CrLf)
            EnvironmentBuilder.Append("Current Directory : " & Environment.OSVersion.ToString & ControlChars.CrLf)
            EnvironmentBuilder.Append("Processor Count : " & Environment.ProcessorCount.ToString(CI) & ControlChars.CrLf)
            EnvironmentBuilder.Append("System Directory : " & Environment.SystemDirectory & ControlChars.CrLf)
            EnvironmentBuilder.Append("User Domain Name : " & Environment.UserDomainName & ControlChars.CrLf)
            EnvironmentBuilder.Append("Interactive : " & CStr(Environment.UserInteractive) & ControlChars.CrLf)
            EnvironmentBuilder.Append("User Name : " & Environment.UserName & ControlChars.CrLf)
            EnvironmentBuilder.Append("Common Language Runtime Version : " & Environment.Version.ToString & ControlChars.CrLf)
            EnvironmentBuilder.Append("Process Memory : " & Environment.WorkingSet.ToString(CI) & ControlChars.CrLf)
            EnvironmentBuilder.Append("Common Language Shutdown : " & CStr(Environment.HasShutdownStarted) & ControlChars.CrLf & ControlChars.CrLf)
            EnvironmentBuilder.Append(ControlChars.CrLf)
            EnvironmentBuilder.Append("WMI-Info:" & ControlChars.CrLf)

            ' Without WMI (Mono) the environment log is saved without the operating system part.
            Try
                Using s As New ManagementObjectSearcher("select * from Win32_OperatingSystem")
                    Using Managementobj As ManagementObjectCollection = s.Get
                        ' Win32_OperatingSystem normally returns one object, so these lines appear
                        ' once; the loop still handles any count.
                        For Each mObj As ManagementObject In Managementobj
                            EnvironmentBuilder.Append("osVersion = " & mObj.GetPropertyValue("Caption").ToString & ControlChars.CrLf)
                            EnvironmentBuilder.Append("osServicePack = " & mObj.GetPropertyValue("ServicePackMajorVersion").ToString & "." & mObj.GetPropertyValue("ServicePackMinorVersion").ToString & ControlChars.CrLf)
                            ' OSArchitecture is read in its own Try so that, when the property is
                            ' missing, the entry says "not found" and the report keeps its other
                            ' lines. The system then counts as not 64-bit.
                            Try
                                Dim strArc As String = mObj.GetPropertyValue("OSArchitecture").ToString
                                EnvironmentBuilder.Append("osArchitecture = " & strArc & ControlChars.CrLf)
                                ' Any architecture text containing "64", such as "64-bit", marks
                                ' the system as 64-bit.
                                If strArc.IndexOf("64", StringComparison.Ordinal) > -1 Then
                                    MyParent._Software.Is64BitSystem = True
                                Else
                                    MyParent._Software.Is64BitSystem = False
                                End If
                            Catch ex As Exception
                                EnvironmentBuilder.Append("osArchitecture = not found" & ControlChars.CrLf)
                                MyParent._Software.Is64BitSystem = False
                            End Try
                        Next
                    End Using
                End Using
            Catch ex As Exception
                EnvironmentBuilder.Append("not available : " & ex.Message & ControlChars.CrLf)
            End Try
            ' Pointer size gives the bitness of the running process, not of the system. 8 bytes
            ' means a 64-bit process, and a 4-byte size means a 32-bit process even on a 64-bit
            ' system.
            If IntPtr.Size = 8 Then
                MyParent._Software.Is32BitProcess = False
                EnvironmentBuilder.Append("Is 32-bit application : false" & ControlChars.CrLf & ControlChars.CrLf)
            Else
                MyParent._Software.Is32BitProcess = True
                EnvironmentBuilder.Append("Is 32-bit application : true" & ControlChars.CrLf & ControlChars.CrLf)
            End If

            EnvironmentBuilder.Append("Ofiice Applications:" & ControlChars.CrLf)
            ' Reads the office suite detection results held by the parent. A version name with
            ' text but without the valid flag is still listed, so unsupported installations appear
            ' in the report.
            With MyParent
                If ._Office_Applications.HasExcelOffice Then
                    EnvironmentBuilder.Append("Valid MS EXCEL version found : V" & ._Office_Applications.ExcelOfficeVersion & " = " & ._Office_Applications.ExcelOfficeVersionName & ControlChars.CrLf)
                Else
                    If ._Office_Applications.ExcelOfficeVersionName.Trim.Length > 0 Then
                        EnvironmentBuilder.Append("Unvalid MS EXCEL version found : V" & ._Office_Applications.ExcelOfficeVersion & " = " & ._Office_Applications.ExcelOfficeVersionName & ControlChars.CrLf)
                    End If
                End If
                If ._Office_Applications.HasOpenOffice Then
                    EnvironmentBuilder.Append("Found OpenOffice V " & ._Office_Applications.OpenOfficeVersion & ControlChars.CrLf)
                Else
                    EnvironmentBuilder.Append("No OpenOffice found." & ControlChars.CrLf)
                End If
                If ._Office_Applications.HasLibreOffice Then
                    EnvironmentBuilder.Append("Found LibreOffice V " & ._Office_Applications.LibreOfficeVersion & ControlChars.CrLf)
                Else
                    EnvironmentBuilder.Append("No LibreOffice found." & ControlChars.CrLf)
                End If
            End With

            ' Deleting the old report first, together with FileMode.Create, leaves only the
            ' current report in the file.
            If File.Exists(UmgebungPfad) Then File.Delete(UmgebungPfad)
            Call Me.SaveText(EnvironmentBuilder.ToString, UmgebungPfad, FileMode.Create, Encoding.GetEncoding("windows-1252"))
            ' The plain environment.log stays on disk until Clean_Logs or Encrypt_Log removes it.
            Call Me.EncryptLog(UmgebungPfad, UmgebungPfad2, False)

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub SaveEnvironment" & ControlChars.CrLf
            Temp &= ex.ToString
            Call CheckLogWriter(Temp)
        End Try

    End Sub

    ''' <summary>
    ''' Writes Output to Path in the given mode and encoding and returns True on success. While no
    ''' parent is set it writes nothing and returns False without logging. A null encoding means
    ''' windows-1252.
    ''' </summary>
    Friend Function SaveText(ByVal Output As String, ByVal Path As String, ByVal Mode As System.IO.FileMode, ByVal E As Encoding) As Boolean

        Try
            If MyParent Is Nothing Then
                Return False
            End If
            If E Is Nothing Then E = Encoding.GetEncoding("windows-1252")
            Using saveFileStream As New FileStream(Path, Mode)
                ' The writer is not disposed, so Flush is what pushes its buffered text into the
                ' stream before Using closes it; without it the file could stay empty or short.
                Dim MyStreamWriter As New StreamWriter(saveFileStream, E)
                MyStreamWriter.Write(Output)
                MyStreamWriter.Flush()
            End Using
            Return True

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function SaveText, Path = "
            Temp &= Path
            Temp &= ", Mode = "
            Temp &= Mode.ToString
            Temp &= ", Codepage = "
            Temp &= E.WebName
            Temp &= ControlChars.CrLf
            Temp &= ex.ToString

            ' A failure to write the error log itself goes to the log writer, not back into SaveError.
            If Path = FehlerPfad OrElse Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Reads the whole file into one string in the given encoding, default windows-1252. A missing
    ''' file gives an empty string, and a read failure gives the literal text "ERROR", which has
    ''' length 5.
    ''' </summary>
    Friend Function ReadText(ByVal Path As String, ByVal Mode As FileMode, ByVal E As Encoding) As String

        Try

            If E Is Nothing Then E = Encoding.GetEncoding("windows-1252")
            If Not File.Exists(Path) Then
                Return String.Empty
            End If

            Dim Output As String = String.Empty
            ' Mode is passed straight to FileStream; with FileMode.Open, which every caller in
            ' this class uses, the file must exist.
            Using readFileStream As New FileStream(Path, Mode)
                Dim myStreamreader As New StreamReader(readFileStream, E)
                Output = myStreamreader.ReadToEnd
            End Using
            Return Output

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function ReadText, Path = "
            Temp &= Path
            Temp &= ", Mode = "
            Temp &= Mode.ToString
            Temp &= ", Codepage = "
            Temp &= E.WebName
            Temp &= ControlChars.CrLf
            Temp &= ex.ToString

            If SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
        Return "ERROR"

    End Function

    ''' <summary>
    ''' Returns the file's bytes. When the file is missing or reading fails it returns a two-element
    ''' zero array (New Byte(1) has upper bound 1), so callers get the same result in both cases.
    ''' </summary>
    Friend Function ReadBinary(ByVal Path As String) As Byte()

        Try

            If Not File.Exists(Path) Then
                Dim b As Byte() = New Byte(1) {}
                b.Initialize()
                Return b
            End If
            Using readFileStream As New FileStream(Path, FileMode.Open)
                ' The encoding only matters for character reads; ReadBytes returns the raw bytes.
                Dim myStreamreader As New BinaryReader(readFileStream, System.Text.Encoding.BigEndianUnicode)
                ' CInt of the length throws for files of 2 GB or more, which sends the call down
                ' the failure path.
                Dim b As Byte() = myStreamreader.ReadBytes(CInt(readFileStream.Length))
                Call Application.DoEvents()
                Return b
            End Using

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function ReadBinary, Path = " & Path & ControlChars.CrLf
            Temp &= ex.ToString
            If SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
        Dim c As Byte() = New Byte(1) {}
        c.Initialize()
        Return c

    End Function

    ''' <summary>
    ''' Appends one entry to the parent's netCDF log path: a line with " --- " and the time, then
    ''' the file name and the error text. Each entry begins with a line break and the error text has
    ''' none after it, so the next entry's leading break ends it. Encoding.Default is used here,
    ''' unlike the windows-1252 of the other logs.
    ''' </summary>
    Friend Function SaveNetCDFLog(ByVal Filename As String, ByVal ErrorText As String) As Boolean

        If MyParent Is Nothing Then
            Return False
        End If
        Dim LogPath As String = MyParent.netCDF_LOG_Path
        Try
            Dim LogBuilder As New System.Text.StringBuilder(400)
            LogBuilder.Append(ControlChars.CrLf & " --- " & Format(DateTime.Now, "yyyy-MM-dd , HH:mm:ss") & ControlChars.CrLf)
            LogBuilder.Append("  File : " & Filename & ControlChars.CrLf)
            LogBuilder.Append("  Error : " & ErrorText)
            Using saveFileStream As New FileStream(LogPath, FileMode.Append)
                Dim MyStreamWriter As New StreamWriter(saveFileStream, Encoding.Default)
                MyStreamWriter.Write(LogBuilder.ToString)
                MyStreamWriter.Flush()
            End Using
            Return True

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function SaveNetCDFLog, Filename = " & Filename & ControlChars.CrLf
            Temp &= "ErrorText =" & ErrorText & ControlChars.CrLf
            Temp &= ex.ToString
            If SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Encrypts the three plain logs into their .crp files and then deletes the plain files.
    ''' EncryptLog replaces each .crp with the current plain file, so older entries survive only if
    ''' Decrypt_Log restored them to the plain files before new lines were appended.
    ''' </summary>
    Friend Sub Encrypt_Log()

        Call EncryptLog(FehlerPfad, FehlerPfad2, False)
        Call EncryptLog(SystemPfad, SystemPfad2, False)
        Call EncryptLog(UmgebungPfad, UmgebungPfad2, False)
        Call Clean_Logs()

    End Sub

    ''' <summary>
    ''' Deletes the three plain logs. The first delete that throws ends the method, and the
    ''' remaining files stay.
    ''' </summary>
    Friend Sub Clean_Logs()

        Try
            If File.Exists(UmgebungPfad) Then File.Delete(UmgebungPfad)
            If File.Exists(SystemPfad) Then File.Delete(SystemPfad)
            If File.Exists(FehlerPfad) Then File.Delete(FehlerPfad)
        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub CleanLogs" & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes both forms of the error log and the netCDF log. Without a parent it does nothing,
    ''' because the netCDF path comes from the parent.
    ''' </summary>
    Friend Sub CleanError()

        Try
            If MyParent Is Nothing Then
                Exit Sub
            End If
            If File.Exists(FehlerPfad) Then File.Delete(FehlerPfad)
            If File.Exists(FehlerPfad2) Then File.Delete(FehlerPfad2)
            If File.Exists(MyParent.netCDF_LOG_Path) Then File.Delete(MyParent.netCDF_LOG_Path)
        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub CleanError" & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Restores the plain logs from their .crp files and overwrites any plain file present; a
    ''' missing .crp leaves its plain file as it is.
    ''' </summary>
    Friend Sub Decrypt_Log()

        Call DecryptLog(FehlerPfad2, FehlerPfad, False)
        Call DecryptLog(SystemPfad2, SystemPfad, False)
        Call DecryptLog(UmgebungPfad2, UmgebungPfad, False)

    End Sub


    ''' <summary>
    ''' Encrypts with windows-1252, the encoding in which this class writes every log.
    ''' </summary>
    Friend Sub EncryptLog(ByVal Pfad As String, ByVal Pfad2 As String, ByVal AddHashCode As Boolean)

        Dim e As Encoding = Encoding.GetEncoding("windows-1252")
        Call EncryptLog(Pfad, Pfad2, e, AddHashCode)

    End Sub

    ''' <summary>
    ''' Reads the plain file, hands its text to the parent's encryptor, waits until the encryptor is
    ''' no longer busy and writes the result over Pfad2. A missing or empty plain file leaves Pfad2
    ''' untouched, because Pfad2 is deleted only after text was read. With AddHashCode, the parent's
    ''' hash of the encrypted text is appended.
    ''' </summary>
    Friend Sub EncryptLog(ByVal Pfad As String, ByVal Pfad2 As String, ByVal enc As Encoding, ByVal AddHashCode As Boolean)

        Try

            If MyParent Is Nothing Then
                Exit Sub
            End If
            If enc Is Nothing Then enc = Encoding.GetEncoding("windows-1252")
            If Not File.Exists(Pfad) Then Exit Sub

            Dim Data As String = Me.ReadText(Pfad, FileMode.Open, enc)
            If Data.Length > 0 Then

                MyParent._Encryptor.Set_Data = Data
                MyParent._Encryptor.Encrypt()
                ' The encryptor may finish asynchronously. DoEvents keeps the window responsive
                ' while Busy is polled, which also lets other UI events run in the middle of this
                ' method.
                Do
                    Call Application.DoEvents()
                Loop While MyParent._Encryptor.Busy

                ' Get_Data is read only once Busy is False, so the complete result is taken.
                Data = MyParent._Encryptor.Get_Data


                If File.Exists(Pfad2) Then File.Delete(Pfad2)
                If AddHashCode Then
                    Dim DataHash As String = ""
                    Dim CodeHash As String = MyParent.CreateHash(Data)
                    Data &= DataHash & CodeHash
                End If
                Me.SaveText(Data, Pfad2, FileMode.Create, enc)
            End If
            Data = Nothing

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub EncryptLog, Pfad = "
            Temp &= Pfad & ", Pfad2 = "
            Temp &= Pfad2 & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing without a parent; otherwise forwards with windows-1252.
    ''' </summary>
    Friend Sub DecryptLog(ByVal Pfad2 As String, ByVal Pfad As String, ByVal RemoveHashCode As Boolean)

        If MyParent Is Nothing Then
            Exit Sub
        End If
        Dim e As Encoding = Encoding.GetEncoding("windows-1252")
        Call DecryptLog(Pfad2, Pfad, e, RemoveHashCode)

    End Sub


    ''' <summary>
    ''' Reverses EncryptLog: reads Pfad2, optionally cuts off the appended part, decrypts through
    ''' the parent's encryptor and writes the result over Pfad. A missing or empty Pfad2 leaves Pfad
    ''' untouched.
    ''' </summary>
    Friend Sub DecryptLog(ByVal Pfad2 As String, ByVal Pfad As String, ByVal enc As Encoding, ByVal RemoveHashCode As Boolean)

        Try

            If MyParent Is Nothing Then
                Exit Sub
            End If
            If enc Is Nothing Then enc = Encoding.GetEncoding("windows-1252")
            If Not File.Exists(Pfad2) Then Exit Sub
            Dim Data As String = Me.ReadText(Pfad2, FileMode.Open, enc)
            If Data.Length > 0 Then
                If RemoveHashCode Then
                    Dim DataHash As String = ""
                    Dim PayloadIndex As Int32 = Data.IndexOf(DataHash, 0, StringComparison.CurrentCulture)
                    If PayloadIndex > -1 Then
                        ' Remove with one argument drops everything from the found position to the
                        ' end of the text.
                        Data = Data.Remove(PayloadIndex)
                    End If
                End If

                MyParent._Encryptor.Set_Data = Data
                MyParent._Encryptor.Decrypt()
                ' Same polling as in EncryptLog; the result is read only after Busy drops.
                Do
                    Call Application.DoEvents()
                Loop While MyParent._Encryptor.Busy

                Data = MyParent._Encryptor.Get_Data
                If File.Exists(Pfad) Then File.Delete(Pfad)
                Me.SaveText(Data, Pfad, FileMode.Create, enc)
            End If
            Data = Nothing

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub DecryptLog, Pfad2 = "
            Temp &= Pfad2 & ", Pfad = "
            Temp &= Pfad & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Makes the file's XML declaration name the encoding E, default windows-1252. If a declaration
    ''' is present, the name found by FindEncoding is swapped for E.WebName, so encoding="utf-8"
    ''' becomes encoding="windows-1252". If there is none, a declaration with version 1.0, that
    ''' encoding and standalone="yes" is put in front. The file is read in E, trimmed and rewritten
    ''' in E.
    ''' </summary>
    Friend Sub XML_Insert_Encoding(ByVal Path As String, ByVal E As Encoding)

        Try


            If E Is Nothing Then E = Encoding.GetEncoding("windows-1252")
            Dim Filekopf As String = "<?xml version="
            Dim Data_Read As New StringBuilder(10000)
            Dim Data_Write As New StringBuilder(10000)
            Data_Read.Append(ReadText(Path, FileMode.Open, E).Trim)

            If Data_Read.ToString.IndexOf(Filekopf, StringComparison.Ordinal) > -1 Then
                Dim Gesamtbuffer As String = Data_Read.ToString
                Dim EncodingString As String = FindEncoding(Gesamtbuffer)
                If EncodingString.Length > 0 Then
                    ' String.Replace swaps every occurrence of the found name in the whole text,
                    ' not only the one in the declaration.
                    Data_Write.Append(Gesamtbuffer.Replace(EncodingString, E.WebName))
                Else
                    Data_Write.Append(Gesamtbuffer)
                End If
            Else
                Data_Write.Append(Filekopf & """1.0"" encoding=""" & E.WebName & """ standalone=""yes""?>" & ControlChars.CrLf)
                Data_Write.Append(Data_Read.ToString)
                Data_Read.Remove(0, Data_Read.Length)
            End If
            ' The delete plus FileMode.Create start the file from empty, so the new text is never
            ' mixed with the old.
            If File.Exists(Path) Then File.Delete(Path)
            Call SaveText(Data_Write.ToString, Path, FileMode.Create, E)

            Data_Read = Nothing
            Data_Write = Nothing

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Sub XML_Insert_Encoding" & ControlChars.CrLf
            Temp &= ex.ToString
            System.Windows.Forms.MessageBox.Show(Temp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shows a save dialog and returns the chosen path with the dialog result. The path is empty
    ''' and the result Cancel when the user cancels, when an existing file may not be overwritten,
    ''' or when anything throws. ErrPos records the last step reached, so the error entry shows
    ''' where a failure happened.
    ''' </summary>
    Friend Function GetSavePath(ByVal Title As String, ByVal Filter As String, _
                            ByVal DefaultExt As String, ByVal InitialDirectory As String, _
                            ByVal FileName As String, ByVal FilterIndex As Int32, ByVal AllowOverwrite As Boolean) As frmUVIS.OpenPathResult

        Dim ErrPos As Int32 = -99
        Dim DialogResult As New frmUVIS.OpenPathResult

        Try

            DialogResult = New frmUVIS.OpenPathResult
            ' Stripping "*" and "." turns a filter-style extension such as "*.xlsx" into "xlsx",
            ' the form DefaultExt expects.
            DefaultExt = DefaultExt.Replace("*", "")
            DefaultExt = DefaultExt.Replace(".", "")
            DialogResult.Path = String.Empty
            DialogResult.Result = System.Windows.Forms.DialogResult.Cancel
            If (DefaultExt.Trim.Length > 0) AndAlso (DefaultExt.Substring(0, 1) = ".") Then
                DefaultExt = DefaultExt.Substring(1)
            End If
            Using SaveFileDialog As New SaveFileDialog

                ErrPos = 1
                SaveFileDialog.FileName = FileName
                ' The dialog's own overwrite prompt is off because AllowOverwrite is enforced
                ' after the dialog closes.
                SaveFileDialog.OverwritePrompt = False
                SaveFileDialog.CheckPathExists = False
                SaveFileDialog.AddExtension = True
                SaveFileDialog.CheckFileExists = False
                SaveFileDialog.ValidateNames = True
                ErrPos = 2
                If Not InitialDirectory = String.Empty Then
                    If Directory.Exists(InitialDirectory) Then
                        SaveFileDialog.InitialDirectory = InitialDirectory
                    Else
                        SaveFileDialog.InitialDirectory = frmUVIS.Data_Path
                    End If
                Else
                    SaveFileDialog.InitialDirectory = frmUVIS.Data_Path
                End If
                ErrPos = 3
                If Not Title = String.Empty Then
                    SaveFileDialog.Title = Title
                Else
                    SaveFileDialog.Title = "MN UV/VIS Save File Dialog"
                End If
                ErrPos = 4
                If Not Filter = String.Empty Then
                    SaveFileDialog.Filter = Filter
                    ' FilterIndex is applied only together with a filter; the dialog counts it
                    ' from 1.
                    SaveFileDialog.FilterIndex = FilterIndex
                End If
                ErrPos = 5
                If Not DefaultExt = String.Empty Then
                    SaveFileDialog.DefaultExt = DefaultExt
                End If
                ErrPos = 6
                DialogResult.Result = SaveFileDialog.ShowDialog

                ' Cancel and Abort play the system Hand sound. The path is still read below, so
                ' callers must go by Result.
                If DialogResult.Result = System.Windows.Forms.DialogResult.Cancel Or _
                    DialogResult.Result = System.Windows.Forms.DialogResult.Abort Then
                    System.Media.SystemSounds.Hand.Play()
                End If

                ErrPos = 7
                DialogResult.Path = SaveFileDialog.FileName
                LastFilterIndex = SaveFileDialog.FilterIndex
                DefaultExt = SaveFileDialog.DefaultExt
                ' Repairs names where an added extension followed an old one: "Run.xls.xlsx"
                ' becomes "run.xlsx". In that case the whole path is lowercased.
                If (LCase(DialogResult.Path)).IndexOf("xls.xlsx", StringComparison.Ordinal) > 0 Then
                    DialogResult.Path = LCase(DialogResult.Path)
                    DialogResult.Path = DialogResult.Path.Replace("xls.xlsx", ".xlsx")
                End If

            End Using

            If DialogResult.Result = System.Windows.Forms.DialogResult.OK Then
                ErrPos = 8
                ' Compares the path's ending with the extension, ignoring case, and appends the
                ' extension when they differ. For example, "D:\out\run" with "csv" compares "run"
                ' to "csv" and becomes "D:\out\run.csv", while "D:\out\run.csv" stays as it is. A
                ' path shorter than the extension makes Substring throw, which logs ErrPos 8 and
                ' returns Cancel.
                If Not DefaultExt = String.Empty Then
                    Dim DefaultExt2 As String = LCase(DialogResult.Path).Substring(DialogResult.Path.Length - DefaultExt.Length)
                    If Not DefaultExt2 = LCase(DefaultExt) Then
                        DialogResult.Path &= "." & DefaultExt
                    End If
                End If

                ErrPos = 9
                ' An existing file is refused with a warning unless AllowOverwrite is True.
                ' LastPath and LastFile are updated only when the path is accepted.
                If File.Exists(DialogResult.Path) Then
                    If Not AllowOverwrite Then
                        Dim Temp As String = "FILE EXISTS!"
                        If Not MyParent Is Nothing Then
                            Temp = MyParent._lang.GetLangVal("General", "FileExists")
                        End If
                        Windows.Forms.MessageBox.Show(Temp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        DialogResult.Path = String.Empty
                        DialogResult.Result = System.Windows.Forms.DialogResult.Cancel
                    Else
                        ' Splits at the last "\" or "/": "D:\out\run.csv" gives LastPath "D:\out"
                        ' and LastFile "run.csv".
                        LastPath = DialogResult.Path.Substring(0, DialogResult.Path.LastIndexOfAny("\/".ToCharArray))
                        LastFile = DialogResult.Path.Substring(DialogResult.Path.LastIndexOfAny("\/".ToCharArray) + 1)
                    End If
                Else
                    ErrPos = 10
                    LastPath = DialogResult.Path.Substring(0, DialogResult.Path.LastIndexOfAny("\/".ToCharArray))
                    LastFile = DialogResult.Path.Substring(DialogResult.Path.LastIndexOfAny("\/".ToCharArray) + 1)
                    ErrPos = 11
                End If
            End If
            Return DialogResult

        Catch ex As Exception

            Dim Temp As String = "clsMessageWriter, Function GetSavePath, Title = "
            Temp &= Title
            Temp &= ", Filter = "
            Temp &= Filter
            Temp &= ", DefaultExt = "
            Temp &= DefaultExt
            Temp &= ", InitialDirectory = "
            Temp &= InitialDirectory
            Temp &= ", FilterIndex = "
            Temp &= FilterIndex.ToString(CI)
            Temp &= ", ErrPos = "
            Temp &= ErrPos.ToString(CI)
            Temp &= ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            DialogResult.Path = String.Empty
            DialogResult.Result = System.Windows.Forms.DialogResult.Cancel
            Return DialogResult
        End Try

    End Function

    ''' <summary>
    ''' Shows a folder browser. When InitialDirectory is empty, it starts in the parent's last file
    ''' path, then the data folder, and falls back to the startup folder if the chosen folder does
    ''' not exist. A supplied InitialDirectory is used without checking. Path is taken from
    ''' SelectedPath whatever the result, so callers must check Result.
    ''' </summary>
    Friend Function GetFolder(ByVal Title As String, ByVal InitialDirectory As String, ByVal ShowNewFolderButton As Boolean) As frmUVIS.OpenPathResult

        Dim DialogResult As New frmUVIS.OpenPathResult
        Try

            DialogResult = New frmUVIS.OpenPathResult
            DialogResult.Path = String.Empty
            DialogResult.Result = System.Windows.Forms.DialogResult.Cancel
            If InitialDirectory = String.Empty Then
                InitialDirectory = MyParent.Last_File_Path
                If InitialDirectory = String.Empty Then
                    InitialDirectory = frmUVIS.Data_Path
                End If
                If Not Directory.Exists(InitialDirectory) Then
                    InitialDirectory = Application.StartupPath
                End If
            End If

            Using FolderBrowser As New FolderBrowserDialog
                With FolderBrowser
                    .ShowNewFolderButton = ShowNewFolderButton
                    .Description = Title
                    .SelectedPath = InitialDirectory
                    DialogResult.Result = .ShowDialog
                    DialogResult.Path = .SelectedPath
                End With
            End Using
            Return DialogResult

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function GetFolder, Title = "
            Temp &= Title
            Temp &= ", ShowNewFolderButton = "
            Temp &= ShowNewFolderButton.ToString
            Temp &= ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try
        Return DialogResult

    End Function


    ''' <summary>
    ''' Writes the DataSet with its schema as indented XML in Enc, default UTF-8, then rewrites the
    ''' file through XML_Insert_Encoding so the declaration names Enc.WebName. Returns False only
    ''' when the write or the rewrite throws through to here.
    ''' </summary>
    Friend Function DS_Save_XML(ByVal Pfad As String, ByRef ds As DataSet, ByVal Enc As Encoding) As Boolean

        Try

            If Enc Is Nothing Then Enc = Encoding.UTF8
            Using XMLText As New XmlTextWriter(Pfad, Enc)
                With XMLText
                    .Formatting = Xml.Formatting.Indented
                    ds.WriteXml(XMLText, XmlWriteMode.WriteSchema)
                End With
            End Using
            Call XML_Insert_Encoding(Pfad, Enc)
            Return True

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function DS_Save_XML, Pfad = " & Pfad & ControlChars.CrLf
            Temp &= ex.ToString & ControlChars.CrLf
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads a DataSet, schema included, in Enc (default UTF-8) with one retry in windows-1252.
    ''' After Reset_XML_Counter, the first attempt raises the counter to 1. If it fails, the catch
    ''' calls this method again, which switches Enc to windows-1252 and raises the counter to 2, so
    ''' a second failure is logged and returns False. Without a reset before the next read, the
    ''' counter stays above 1 and no retry happens.
    ''' </summary>
    Friend Function DS_Read_XML(ByVal Pfad As String, ByRef ds As DataSet, ByVal Enc As Encoding) As Boolean

        Try

            If Enc Is Nothing Then Enc = Encoding.UTF8
            If (XML_Counter = 1) AndAlso (Not Enc.Equals(Encoding.GetEncoding("windows-1252"))) Then
                Enc = Encoding.GetEncoding("windows-1252")
            End If
            XML_Counter += 1
            Using readFileStream As New FileStream(Pfad, FileMode.Open)
                ' The stream reader is not disposed separately; closing readFileStream at End
                ' Using releases the file.
                Dim myStreamreader As New StreamReader(readFileStream, Enc)
                Dim myXMLreader As New XmlTextReader(myStreamreader)
                ' With no resolver, external entities and DTDs named in the file are not fetched.
                myXMLreader.XmlResolver = Nothing
                ds.ReadXml(myXMLreader, XmlReadMode.ReadSchema)
            End Using
            Return True

        Catch ex As Exception
            If XML_Counter = 1 Then
                Return Me.DS_Read_XML(Pfad, ds, Enc)
            End If
            Dim Temp As String = "clsMessageWriter, Function DS_Read_XML, Pfad = " & Pfad & ControlChars.CrLf
            Temp &= ex.ToString & ControlChars.CrLf
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same read-and-retry sequence as DS_Read_XML, for a single DataTable without ReadSchema. It
    ''' shares XML_Counter, and every call raises the counter, so one reset covers only the next
    ''' read of either kind.
    ''' </summary>
    Friend Function DT_Read_XML(ByVal Pfad As String, ByRef dt As DataTable, ByVal Enc As Encoding) As Boolean

        Try

            If Enc Is Nothing Then Enc = Encoding.UTF8
            If (XML_Counter = 1) AndAlso (Not Enc.Equals(Encoding.GetEncoding("windows-1252"))) Then
                Enc = Encoding.GetEncoding("windows-1252")
            End If
            XML_Counter += 1
            Using readFileStream As New FileStream(Pfad, FileMode.Open)
                Dim myStreamreader As New StreamReader(readFileStream, Enc)
                Dim myXMLreader As New XmlTextReader(myStreamreader)
                myXMLreader.XmlResolver = Nothing
                dt.ReadXml(myXMLreader)
            End Using
            Return True

        Catch ex As Exception
            If XML_Counter = 1 Then
                Return Me.DT_Read_XML(Pfad, dt, Enc)
            End If
            Dim Temp As String = "clsMessageWriter, Function DT_Read_XML, Pfad = " & Pfad & ControlChars.CrLf
            Temp &= ex.ToString & ControlChars.CrLf
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Finds a file's encoding from its first 50 characters, read as windows-1252. For example,
    ''' '&lt;?xml version="1.0" encoding="ISO-8859-1"?&gt;' is lowercased, FindEncoding yields
    ''' "iso-8859-1" and GetEncodingFromString returns that encoding. A missing file, or one shorter
    ''' than 50 characters, makes Substring throw; the failure is logged and windows-1252 is
    ''' returned.
    ''' </summary>
    Friend Function Find_XML_Encoding(ByVal Path As String) As Encoding

        Dim LocalEncoding As Encoding = Encoding.GetEncoding(1252)

        Try

            Dim Text As String = ReadText(Path, FileMode.Open, LocalEncoding)
            ' The encoding name has to end within these 50 characters to be found.
            Text = Text.Substring(0, 50)
            Text = LCase(Text)
            Dim EncodingString As String = FindEncoding(Text)
            If EncodingString.Length > 0 Then
                LocalEncoding = GetEncodingFromString(EncodingString)
            End If
            Return LocalEncoding

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function Find_XML_Encoding, Path = " & Path & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            Return Encoding.GetEncoding(1252)
        End Try

    End Function

    ''' <summary>
    ''' Returns the text between the double quotes after "encoding=" in the XML declaration, or an
    ''' empty string. Traced on '&lt;?xml version="1.0" encoding="utf-8"?&gt;': the declaration
    ''' starts at 0 and the search for "encoding=" starts at 17, finding 20. The first quote from 25
    ''' on is at 29 and the next from 31 on is at 35, giving Substring(30, 5) = "utf-8".
    ''' Single-quoted values are not found.
    ''' </summary>
    Private Function FindEncoding(ByVal Eingang As String) As String

        Try

            Dim KodierungStart As Int32 = Eingang.IndexOf(("<?xml version"), StringComparison.Ordinal)
            If KodierungStart > -1 Then
                KodierungStart = Eingang.IndexOf(("encoding="), KodierungStart + 17, StringComparison.Ordinal)
                If KodierungStart > -1 Then
                    'bis zum ersten Hochkommata hintereinander
                    Dim Break As Int32 = Eingang.IndexOf(Chr(34), KodierungStart + 5)
                    If Break > 0 Then
                        ' Searching from Break + 2 skips the first character of the name, so the
                        ' name is assumed to have at least one character.
                        Dim Break2 As Int32 = Eingang.IndexOf(Chr(34), Break + 2)
                        If Break2 > 0 Then
                            Return Eingang.Substring(Break + 1, Break2 - Break - 1)
                        End If
                    End If
                End If
            End If
            Return String.Empty

        Catch ex As Exception
            If Eingang.Length > 50 Then
                Eingang = Eingang.Substring(0, 50)
            End If
            Dim Temp As String = "clsMessageWriter, Function Find_XML_Encoding, Eingang = " & Eingang & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Maps an encoding name to an Encoding, defaulting to windows-1252. Names containing "ISO" are
    ''' looked up directly. Then each listed code page number found in the name replaces the result,
    ''' and the last match in this order wins, e.g. "WINDOWS-1250" gives 1250 and "IBM437" gives
    ''' 437. Any other name, such as "UTF-8", stays windows-1252. An unknown ISO name throws; the
    ''' error is logged and the default kept.
    ''' </summary>
    Private Function GetEncodingFromString(ByVal EncodingString As String) As Encoding

        Dim LocalEncoding As Encoding = Encoding.GetEncoding(1252)

        Try

            EncodingString = UCase(EncodingString)

            If EncodingString.IndexOf("ISO", StringComparison.Ordinal) > -1 Then
                LocalEncoding = Encoding.GetEncoding(EncodingString)
            End If

            If EncodingString.IndexOf("1250", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1250)
            If EncodingString.IndexOf("1251", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1251)
            If EncodingString.IndexOf("1252", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1252)
            If EncodingString.IndexOf("1253", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1253)
            If EncodingString.IndexOf("1254", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1254)
            If EncodingString.IndexOf("1255", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1255)
            If EncodingString.IndexOf("1256", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1256)
            If EncodingString.IndexOf("1257", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1257)
            If EncodingString.IndexOf("1258", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(1258)

            If EncodingString.IndexOf("850", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(850)
            If EncodingString.IndexOf("852", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(852)
            If EncodingString.IndexOf("855", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(855)
            If EncodingString.IndexOf("857", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(857)
            If EncodingString.IndexOf("858", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(858)
            If EncodingString.IndexOf("860", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(860)
            If EncodingString.IndexOf("861", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(861)

            If EncodingString.IndexOf("437", StringComparison.Ordinal) > -1 Then LocalEncoding = Encoding.GetEncoding(437)

        Catch ex As Exception
            Dim Temp As String = "clsMessageWriter, Function GetEncodingFromString, EncodingString = " & EncodingString & ControlChars.CrLf
            Temp &= ex.ToString
            If Me.SaveError(Temp) = False Then
                Call CheckLogWriter(Temp)
            End If
        End Try

        Return LocalEncoding

    End Function

    ''' <summary>
    ''' Returns True only when some access rule for the current user's SID, or for one of the user's
    ''' groups, allows the full Write right and no such rule denies it. Inherited and explicit rules
    ''' are both read, as SIDs. Any failure, including a thread principal that is not a
    ''' WindowsPrincipal, gives False.
    ''' </summary>
    Friend Shared Function CanWriteToFolder(ByVal DirectoryPath As String) As Boolean

        Try

            Dim ContainsWriteDeny As Boolean = False
            Dim ContainsWriteAllow As Boolean = False

            Dim FolderInfo As DirectoryInfo = FileIO.FileSystem.GetDirectoryInfo(DirectoryPath)
            Dim CurrentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim CurrentPrincipal As WindowsPrincipal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
            Dim DirRules As AuthorizationRuleCollection = FolderInfo.GetAccessControl.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))
            Dim r As Int32

            For r = 0 To DirRules.Count - 1
                Dim CurrentRule As FileSystemAccessRule = CType(DirRules.Item(r), FileSystemAccessRule)
                ' Or evaluates both sides. A rule counts when it names the user directly or a
                ' group the principal belongs to.
                If CurrentUser.User.Equals(CurrentRule.IdentityReference) _
                    Or CurrentPrincipal.IsInRole(CType(CurrentRule.IdentityReference, System.Security.Principal.SecurityIdentifier)) Then
                    If CurrentRule.AccessControlType.Equals(AccessControlType.Deny) Then
                        ' The mask must contain every bit of FileSystemRights.Write; a rule
                        ' granting only some of them does not count.
                        If (CurrentRule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                            ContainsWriteDeny = True
                        End If
                    ElseIf CurrentRule.AccessControlType.Equals(AccessControlType.Allow) Then
                        If (CurrentRule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                            ContainsWriteAllow = True
                        End If
                    End If
                End If
            Next

            FolderInfo = Nothing
            If Not CurrentUser Is Nothing Then
                CurrentUser.Dispose()
            End If
            CurrentUser = Nothing
            CurrentPrincipal = Nothing
            DirRules = Nothing
            ' One matching deny outweighs any number of allows, and with no matching allow the
            ' result is False.
            If ContainsWriteAllow And Not ContainsWriteDeny Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Describes the current user's write right to a file in an MN_Schreibrechte value. Index -1
    ''' with empty texts means no rule matched; 13 or 14 mean a read-only attribute that stays set
    ''' or cannot be cleared; 12 is a deny rule; 0 to 4 are the known right masks; 10 is any other
    ''' mask. When the rules cannot be read, a write-open test decides between 2 and 10.
    ''' </summary>
    Friend Shared Function CanWriteToFile(ByVal FileName As String) As frmUVIS.MN_Schreibrechte

        Dim SchreibRecht As New frmUVIS.MN_Schreibrechte
        Try
            SchreibRecht.Index = -1
            SchreibRecht.Result = String.Empty
            SchreibRecht.Right = String.Empty
            SchreibRecht.RightValue = -1

            Dim FileInfo As IO.FileInfo = FileIO.FileSystem.GetFileInfo(FileName)
            ' Clearing the read-only attribute is a side effect, so a successful check changes the
            ' file.
            If FileInfo.IsReadOnly Then
                Try
                    FileInfo.IsReadOnly = False
                    If FileInfo.IsReadOnly Then
                        SchreibRecht.Index = 13
                        SchreibRecht.Result = "readonly"
                        SchreibRecht.Right = "attribute"
                        SchreibRecht.RightValue = -1
                        Return SchreibRecht
                    End If
                Catch ex As Exception
                    SchreibRecht.Index = 14
                    SchreibRecht.Result = "readonly"
                    SchreibRecht.Right = "attribute"
                    SchreibRecht.RightValue = -1
                    Return SchreibRecht
                End Try
            End If

            ' A rule's rights value must equal one of these five exactly; a mask with any extra or
            ' missing bit falls to Case Else.
            Dim Schreibrecht0 As Int32 = FileSystemRights.FullControl
            Dim Schreibrecht1 As Int32 = FileSystemRights.Modify
            Dim Schreibrecht2 As Int32 = 1180063
            Dim Schreibrecht3 As Int32 = 1180095
            Dim Schreibrecht4 As Int32 = 1245631

            Dim CurrentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim CurrentPrincipal As WindowsPrincipal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
            Dim DirRules As AuthorizationRuleCollection = FileInfo.GetAccessControl.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))
            Dim r As Int32

            ' Each matching rule overwrites the result, so the last matching rule in collection
            ' order decides; a deny followed by an allow reports the allow.
            For r = 0 To DirRules.Count - 1
                Dim CurrentRule As FileSystemAccessRule = CType(DirRules.Item(r), FileSystemAccessRule)
                If CurrentUser.User.Equals(CurrentRule.IdentityReference) _
                    Or CurrentPrincipal.IsInRole(CType(CurrentRule.IdentityReference, System.Security.Principal.SecurityIdentifier)) Then
                    If CurrentRule.AccessControlType.Equals(AccessControlType.Deny) Then
                        SchreibRecht.Index = 12
                        SchreibRecht.Result = "deny"
                        SchreibRecht.Right = "no rights"
                        SchreibRecht.RightValue = -1
                    Else
                        Dim Rechte As FileSystemRights = CurrentRule.FileSystemRights
                        Select Case CInt(Rechte)
                            Case Schreibrecht0
                                SchreibRecht.Index = 0
                                SchreibRecht.Result = "full"
                            Case Schreibrecht1
                                SchreibRecht.Index = 1
                                SchreibRecht.Result = "modify"
                            Case Schreibrecht2
                                SchreibRecht.Index = 2
                                SchreibRecht.Result = "write"
                            Case Schreibrecht3
                                SchreibRecht.Index = 3
                                SchreibRecht.Result = "write and execute"
                            Case Schreibrecht4
                                SchreibRecht.Index = 4
                                SchreibRecht.Result = "write and execute and delete"
                            Case Else
                                SchreibRecht.Index = 10
                                SchreibRecht.Result = "write denied"
                        End Select
                        SchreibRecht.RightValue = CInt(Rechte)
                        SchreibRecht.Right = Rechte.ToString
                    End If
                End If
            Next
            If Not CurrentUser Is Nothing Then
                CurrentUser.Dispose()
            End If
            CurrentUser = Nothing
            CurrentPrincipal = Nothing
            DirRules = Nothing

        Catch ex As Exception
            ' Where the access rules cannot be read (GetAccessControl under Mono), opening the file
            ' for writing tells, as the write test does for the folders.
            Try
                ' FileMode.Open fails for a missing file, so such a file reports "write denied".
                ' FileShare.ReadWrite lets the test succeed while others have the file open.
                IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite).Close()
                SchreibRecht.Index = 2
                SchreibRecht.Result = "write"
                SchreibRecht.Right = "write test"
            Catch
                SchreibRecht.Index = 10
                SchreibRecht.Result = "write denied"
                SchreibRecht.Right = "write test"
            End Try
            ' A write test gives no rights mask, hence -1.
            SchreibRecht.RightValue = -1
        End Try

        Return SchreibRecht

    End Function
#End Region
#End Region

#Region " PRIVATE "
#End Region

End Class
