''' <summary>
''' Downloads an update archive over HTTP, unpacks it and copies its contents over the application's
''' startup folder, keeping a text log of each step. GetHTTPZip saves the download as update.zip in
''' the temp folder and passes it to UnZip. UnZip extracts it through the Windows Shell into a fresh
''' uvvis_update temp folder and hands that folder to CopyNewFiles. CopyAll then copies the tree
''' into the startup folder, and on a first update CopyExe offers to start the web updater and close
''' the main form. SetMyParent must be assigned before any other call, because messages, the
''' progress bar and error reporting all go through that form; failures are caught per step, logged
''' to the text returned by GetProtocoll and signalled through Status, which is True after an error.
''' Shell32ZipOnly holds hand-declared COM interfaces for Shell folder objects behind a private
''' constructor.
''' </summary>
Friend Class clsUpdate
    Implements IDisposable

#Region " IDisposable Support "
    ' Flag: Wurde Dispose bereits aufgerufen?
    Private disposed As Boolean = False
    ' IDisposable
    Private Sub CleanUp()
        ' Drops the references held across calls, including the cached Shell object, and discards
        ' the log. Every method appends to ULog, so the instance must not be used again after
        ' Dispose.
        Try
            wRequest = Nothing
            wResponse = Nothing
            AUXDirectory = Nothing
            _shell = Nothing
            ULog.Length = 0
            ULog = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' CleanUp runs only when disposing is True and only on the first call. A call with False just
    ''' marks the instance as disposed without dropping anything.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    ' Dispose-Code für verwaltete Ressourcen
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the overload with True so that CleanUp runs. Any exception goes to WriteError, which
    ''' still needs MyParent at this point.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
#End Region

#Region " private members "

    ''' <summary>
    ''' Main form that owns the message window, progress bar, language lookup, stopwatch and update
    ''' writer. Every stage below dereferences it, so SetMyParent must run first.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Step log for the whole update run. New creates it with an initial capacity of 2000
    ''' characters, and it grows as needed.
    ''' </summary>
    Private ULog As System.Text.StringBuilder = Nothing
    ''' <summary>
    ''' Invariant culture, so the logged download size is formatted the same way on every machine.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Subfolder of the shared data path that receives package files that could not be written into
    ''' the startup folder.
    ''' </summary>
    Private AUX_Folder As String = String.Empty
    ''' <summary>
    ''' info.txt in the startup folder. It is deleted after a successful download and before
    ''' unpacking, so any copy present afterwards came from the package.
    ''' </summary>
    Private Info_File As String = String.Empty


    ''' <summary>
    ''' Kept as fields so that CleanUp can drop them and the error path in GetHTTPZip can close the
    ''' response.
    ''' </summary>
    Private wRequest As System.Net.WebRequest = Nothing
    Private wResponse As System.Net.WebResponse = Nothing
    ''' <summary>
    ''' Set by CopyNewFiles before DeleteOldAUXFiles and CopyAll read it. CopyAll uses it as the
    ''' fallback destination for files that fail to copy.
    ''' </summary>
    Private AUXDirectory As System.IO.DirectoryInfo = Nothing
    ''' <summary>
    ''' Error flag. GetHTTPZip clears it at the start, and any stage that catches an exception sets
    ''' it; Status exposes it.
    ''' </summary>
    Private Fehler As Boolean = False

    ''' <summary>
    ''' True while GetHTTPZip runs. It is reset at the end of that method, after a caught error as
    ''' well.
    ''' </summary>
    Private Beschäftigt As Boolean = False
    ''' <summary>
    ''' Returns True when the last run hit an error, not when it succeeded.
    ''' </summary>
    Friend ReadOnly Property Status() As Boolean
        Get
            Status = Fehler
        End Get

    End Property

    ''' <summary>
    ''' The update calls DoEvents repeatedly, so other UI code can run while this flag is still True
    ''' and should check it.
    ''' </summary>
    Friend ReadOnly Property Busy() As Boolean
        Get
            Busy = Beschäftigt
        End Get
    End Property

#End Region

#Region " NET shell32 structures and interfaces "

#Region "   declaration "
        ''' <summary>
        ''' Shell.Application object. ShellCopy creates it on first use and reuses it afterwards;
        ''' CleanUp drops it.
        ''' </summary>
        Private _shell As Shell32.IShellDispatch
#End Region

#End Region
#Region " friend members "

    ''' <summary>
    ''' Whole step log as one string, including the exception traces that the catch blocks append.
    ''' </summary>
    ReadOnly Property GetProtocoll() As String
        Get
            GetProtocoll = ULog.ToString
        End Get
    End Property

    ''' <summary>
    ''' Sets up the paths and creates the log. MyParent is still Nothing here, so an exception in
    ''' this block reaches WriteError, whose own Try swallows the failed report.
    ''' </summary>
    Friend Sub New()
        With Me
            Try
                .Fehler = False
                .Beschäftigt = False

                ' Data_Path is read from the form type itself, not from an instance, so it is
                ' available before any parent is assigned.
                .AUX_Folder = frmUVIS.Data_Path & "\auxilliary"
                .Info_File = Application.StartupPath & "\info.txt"

                .ULog = New System.Text.StringBuilder(2000)

            Catch ex As Exception
                .WriteError("Sub New", ex)

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Must be set before GetHTTPZip. The setter also writes the first log line, which relies on
    ''' the ULog created in New.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ULog.Append(" - start clsUpdate" & ControlChars.NewLine)
        End Set
    End Property


#End Region

#Region " private methods "

    ''' <summary>
    ''' Puts the class and caller names in front of the full exception text and hands the result to
    ''' the parent's error writer. Any failure there, including a missing parent, is swallowed, so
    ''' reporting never raises from inside a catch block.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Try
            Dim ErrorMessage As String = "Class clsUpdate, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(ErrorMessage, e)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " private methods "

    ''' <summary>
    ''' retrieves a zip file via http. zip file contains updated program
    ''' </summary>
    ''' <param name="sURL">URL of webserver</param>
    ''' <remarks>URL contains path to file and file name</remarks>

    Friend Sub GetHTTPZip(ByVal sURL As String, ByVal IsSecondUpdate As Boolean)

        ' Entry point of the update chain: shows a progress message, downloads sURL into
        ' update.zip in the temp folder, then calls UnZip, which continues through CopyNewFiles.
        ' Here IsSecondUpdate only changes the message text and is then passed along. Dim
        ' Buff(1024) allocates 1025 bytes, and each read fills at most 1024 of them.
        Dim Buff(1024) As Byte
        Dim intLen As Integer = 0
        Dim TmpPath As String = System.IO.Path.GetTempPath
        Dim Cpolicy As System.Net.Cache.RequestCachePolicy = Nothing

        Try
            If TmpPath.Substring(TmpPath.Length - 1) = "\" Then
                TmpPath = TmpPath & "update.zip"
            Else
                TmpPath = TmpPath & "\update.zip"
            End If

            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start Sub GetHTTPZip" & ControlChars.NewLine)

            ' Reset for each run, so Status reflects only this download and the stages it
            ' triggers.
            Fehler = False
            Beschäftigt = True

            ' A second-update run shows a step counter instead of the file message and plays no
            ' sound. UnZip and CopyNewFiles continue the count as STEP 3 and STEP 4.
            If IsSecondUpdate Then
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "SecondUpdateInfo") & ", STEP 2"
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            Else
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("clsUpdate", "UpdateFile")
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
            End If
            MyParent._MNMessage.Show()
            MyParent._MNMessage.Refresh()
            ' DoEvents lets the message window paint before the blocking download starts on the UI
            ' thread.
            Application.DoEvents()

            ' A leftover archive from an earlier run is deleted and the deletion is logged before
            ' the new file is created.
            If System.IO.File.Exists(TmpPath) Then
                ULog.Append(" - tmp path exists!" & ControlChars.NewLine)
                ULog.Append(" - delete old tmp path" & TmpPath & ControlChars.NewLine)

                System.IO.File.Delete(TmpPath)

            End If

            ' Starts the parent's stopwatch. StopUhrBeenden stops it again on both the success
            ' path and the error path.
            MyParent.StopUhrStarten(1, 2)

            ULog.Append(" - request URL " & sURL & ControlChars.NewLine)
            wRequest = System.Net.WebRequest.Create(sURL)

            ULog.Append(" - set policies" & ControlChars.NewLine)
            'MODEL: set policies
            Cpolicy = New System.Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.BypassCache)
            ' BypassCache fetches a fresh copy from the server, so a cached copy of an older
            ' archive is not reused.
            wRequest.CachePolicy = Cpolicy
            ' The request and the system proxy both use the logged-on user's default network
            ' credentials, so an authenticating proxy is passed without prompting.
            wRequest.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
            ULog.Append(" - start proxy" & ControlChars.NewLine)
            wRequest.Proxy = System.Net.WebRequest.GetSystemWebProxy
            wRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
            wRequest.UseDefaultCredentials = True

            ULog.Append(" - set ContentType to application/zip" & ControlChars.NewLine)
            wRequest.ContentType = "application/zip"

            ULog.Append(" - start download" & ControlChars.NewLine)
            ' GetResponse blocks until the server answers. For HTTP URLs, an error status raises a
            ' WebException into the catch below.
            wResponse = wRequest.GetResponse
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True
            ULog.Append(" - download size = " & wResponse.ContentLength.ToString(CI) & " byte" & ControlChars.NewLine)
            ' ContentLength is -1 when the server sends no length. In that case Maximum keeps its
            ' previous value, and the check in the loop keeps Value within it.
            If wResponse.ContentLength >= 0 Then MyParent.ToolStripProgressBar1.Maximum = CInt(wResponse.ContentLength)

            'works with System.Net 1.0
            Using fsOutFile As New System.IO.FileStream(TmpPath, IO.FileMode.Create)
                ' The reader and writer are not disposed separately: the Using closes the file,
                ' and wResponse.Close below closes the network stream.
                Dim fsInFile As New System.IO.BinaryReader(wResponse.GetResponseStream)
                Dim fsOutBinaryWriter As New System.IO.BinaryWriter(fsOutFile)

                ' Copies in chunks of up to 1024 bytes until Read returns 0 at the end of the
                ' stream. The last, zero-length write adds nothing to the file.
                Do
                    intLen = fsInFile.Read(Buff, 0, 1024)


                    fsOutBinaryWriter.Write(Buff, 0, intLen)

                    ' Advances the bar by the bytes just read, but only while it stays within
                    ' Maximum, because setting Value above Maximum throws. E.g. with Maximum 5000
                    ' and Value 4500, a 1024-byte chunk would give 5524, so the bar is left at
                    ' 4500.
                    If MyParent.ToolStripProgressBar1.Value + intLen <= MyParent.ToolStripProgressBar1.Maximum Then MyParent.ToolStripProgressBar1.Value += intLen
                Loop While Not intLen = 0
            End Using
            wResponse.Close()
            ULog.Append(" - http stream closed" & ControlChars.NewLine)
            ' Abort releases the request after the response is closed. The archive is already
            ' complete on disk at this point.
            wRequest.Abort()
            ULog.Append(" - webrequest aborted" & ControlChars.NewLine)
            MyParent.StopUhrBeenden()
            ULog.Append(" - download successfull, start decompression" & ControlChars.NewLine)

            ' Deleting info.txt before unpacking means that only the package's own copy can be
            ' present afterwards.
            If System.IO.File.Exists(Info_File) Then
                System.IO.File.Delete(Info_File)
                ULog.Append(" - old info file " & Info_File & " deleted" & ControlChars.NewLine)
            End If

            ' UnZip and the stages after it catch their own errors and only set Fehler. The
            ' message below is therefore written whenever the download itself succeeded, and
            ' Status tells whether the later stages did.
            UnZip(TmpPath, IsSecondUpdate)
            MyParent._Writer.Save_Update_Message = "   --- GetHTTPZip terminates without error"

        Catch ex As Exception
            ' The response is closed here too, so a failure while reading the stream still
            ' releases the connection.
            If Not wResponse Is Nothing Then wResponse.Close()
            WriteError("Sub GetHTTPZip, sURL = " & sURL, ex)
            MyParent.StopUhrBeenden()
            MyParent._Writer.Save_Update_Message = "   --- error during download:"
            MyParent._Writer.Save_Update_Message = ex.ToString
            If Not ex.InnerException Is Nothing Then MyParent._Writer.Save_Update_Message = ex.InnerException.ToString
            ' GetBaseException returns the exception itself when there is no inner exception, so
            ' this line always records the innermost exception text.
            If Not ex.GetBaseException Is Nothing Then MyParent._Writer.Save_Update_Message = ex.GetBaseException.ToString
            Fehler = True

        Finally
            Buff = Nothing
            Buff = Nothing
            TmpPath = String.Empty
            TmpPath = Nothing
            Cpolicy = Nothing
        End Try
        ' These lines run after the Try on every path, so the wait window, progress bar, wait
        ' cursor and busy flags are reset even after a failed download. Being outside the Try, an
        ' exception here would reach the caller.
        If Not MyParent._Warten_Fenster Is Nothing AndAlso Not MyParent._Warten_Fenster.IsDisposed Then MyParent._Warten_Fenster.Close()
        MyParent.ToolStripProgressBar1.Visible = False
        Application.UseWaitCursor = False
        MyParent._Software.IsBusy = False
        ULog.Append(" - end Sub GetHTTPZip" & ControlChars.NewLine)
        Beschäftigt = False
    End Sub

    ''' <summary>
    ''' decompress zip container
    ''' </summary>
    ''' <param name="zipFileName">full path and name to zip file</param>
    ''' <remarks>no remarks</remarks>
    ''' 

    Friend Sub UnZip(ByVal zipFileName As String, ByVal IsSecondUpdate As Boolean)

        ' Second stage: shows the decompress message (STEP 3 on a second update), recreates an
        ' empty uvvis_update folder in temp, extracts the archive into it with ShellCopy, then
        ' passes the folder to CopyNewFiles. Errors, including the one ShellCopy rethrows, are
        ' logged and reported and set Fehler = True instead of propagating.
        Try
            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start Sub UnZip" & ControlChars.NewLine)

            If IsSecondUpdate Then
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "SecondUpdateInfo") & ", STEP 3"
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            Else
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("clsUpdate", "Decompress")
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
            End If
            MyParent._MNMessage.Show()
            MyParent._MNMessage.Refresh()
            Application.DoEvents()

            Dim DecompressPath As String = System.IO.Path.GetTempPath & "uvvis_update\"
            ULog.Append(" - set DecompressPath to " & DecompressPath & ControlChars.NewLine)

            ' The recursive delete guarantees that the folder holds only files from this archive,
            ' so CopyAll cannot pick up leftovers from an earlier run.
            If System.IO.Directory.Exists(DecompressPath) Then
                System.IO.Directory.Delete(DecompressPath, True)
                ULog.Append(" - DecompressPath exists, deleted" & ControlChars.NewLine)
            End If

            System.IO.Directory.CreateDirectory(DecompressPath)
            ULog.Append(" - DecompressPath created" & ControlChars.NewLine)

            ' ShellCopy rethrows on failure, so CopyNewFiles is skipped when extraction fails.
            ShellCopy(zipFileName, DecompressPath)
            Application.DoEvents()

            ULog.Append(" - decompression suuccessfull" & ControlChars.NewLine)

            CopyNewFiles(DecompressPath, IsSecondUpdate)

        Catch ex As Exception

            ULog.Append(" - error in UnZip, zipFileName = " & zipFileName & ControlChars.NewLine)
            ULog.Append(ex.ToString & ControlChars.NewLine)
            If Not ex.InnerException Is Nothing Then ULog.Append(ex.InnerException.ToString & ControlChars.NewLine)
            If Not ex.GetBaseException Is Nothing Then ULog.Append(ex.GetBaseException.ToString & ControlChars.NewLine)

            WriteError("Sub UnZip, zipFileName = " & zipFileName, ex)
            Fehler = True
            ULog.Append(" - error in Sub UnZip" & ControlChars.NewLine)
        End Try

        ULog.Append(" - end Sub UnZip" & ControlChars.NewLine)
    End Sub

    ''' <summary>
    ''' decompress a zip container. thank you, Microsoft Technet
    ''' </summary>
    ''' <param name="source">path to zip file</param>
    ''' <param name="destination">temp path for decompressed files</param>
    ''' <remarks>no remarks</remarks>
    ''' 


    Private Sub ShellCopy(ByVal source As String, ByVal destination As String)
        ' Lets the Windows Shell treat the zip file as a folder. Namespace on the archive path
        ' returns a folder whose Items are the archive's top-level entries, and CopyHere on the
        ' destination folder extracts them there. The Shell object is cached in _shell across
        ' calls, while the three per-call COM objects are released with FinalReleaseComObject
        ' after the copy.
        Dim objShell As Shell32.Folder = Nothing
        Dim objZip As Shell32.FolderItems = Nothing
        Dim fileZip As Shell32.Folder = Nothing

        Try

            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start Sub ShellCopy" & ControlChars.NewLine)

            ' CreateObject binds late to the Shell.Application ProgID, and the result is cast to
            ' the Shell32 dispatch interface.
            If _shell Is Nothing Then _shell = CType(CreateObject("Shell.Application"), Shell32.IShellDispatch)

            objShell = _shell.Namespace(destination)
            fileZip = _shell.Namespace(source)
            objZip = fileZip.Items()
            ULog.Append(" - try to copy " & source & " to " & destination & ControlChars.NewLine)
            objShell.CopyHere(objZip, Nothing)
            ULog.Append(" - copy successfull" & ControlChars.NewLine)

            ' These releases run only on success. After an exception, the objects are left to the
            ' garbage collector.
            If Runtime.InteropServices.Marshal.IsComObject(objZip) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(objZip)
            If Runtime.InteropServices.Marshal.IsComObject(fileZip) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(fileZip)
            If Runtime.InteropServices.Marshal.IsComObject(objShell) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(objShell)
            ULog.Append(" - shell resources released" & ControlChars.NewLine)

        Catch ex As Exception
            ULog.Append(" - error in ShellCopy, source = " & source & ", destination = " & destination & ControlChars.NewLine)
            ULog.Append(ex.ToString & ControlChars.NewLine)
            If Not ex.InnerException Is Nothing Then ULog.Append(ex.InnerException.ToString & ControlChars.NewLine)
            If Not ex.GetBaseException Is Nothing Then ULog.Append(ex.GetBaseException.ToString & ControlChars.NewLine)
            WriteError("Sub ShellCopy, source = " & source & ", destination = " & destination, ex)
            ULog.Append(" - error in Sub ShellCopy!!!" & ControlChars.NewLine)
            ' Rethrows so that UnZip's catch marks the run as failed and skips CopyNewFiles.
            Throw
        End Try

        ULog.Append(" - end Sub ShellCopy" & ControlChars.NewLine)


    End Sub

    ''' <summary>
    ''' copy files to executable path and store older versions to auxilliary subfolder
    ''' </summary>
    ''' <param name="UpdatePfad">temp directory where new files are</param>
    ''' <param name="IsSecondUpdate"></param>
    ''' <remarks>no remarks</remarks>
    ''' 


    Private Sub CopyNewFiles(ByVal UpdatePfad As String, ByVal IsSecondUpdate As Boolean)

        ' Third stage: prepares the auxiliary folder, copies the unpacked tree over the startup
        ' folder with CopyAll, removes the auxiliary folder again if no file ended up in it, and
        ' on a first update hands over to CopyExe. On a second update CopyExe is skipped, so the
        ' chain ends here without asking the user.
        Try
            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start Sub CoypNewFiles, UpdatePfad = " & UpdatePfad & ControlChars.NewLine)

            If IsSecondUpdate Then
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("General", "SecondUpdateInfo") & ", STEP 4"
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            Else
                MyParent._MNMessage.txtLabel.Text = MyParent._lang.GetLangVal("clsUpdate", "FileCopy")
                MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
                MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                System.Media.SystemSounds.Asterisk.Play()
            End If
            MyParent._MNMessage.Show()
            MyParent._MNMessage.Refresh()
            Application.DoEvents()

            ' A newly created folder is already empty. An existing one is cleared of earlier
            ' files, so after CopyAll it holds only files from this update that could not be
            ' written into place.
            If Not System.IO.Directory.Exists(AUX_Folder) Then
                System.IO.Directory.CreateDirectory(AUX_Folder)
                AUXDirectory = New System.IO.DirectoryInfo(AUX_Folder)
                ULog.Append(" - auxilliary directory created" & ControlChars.NewLine)
            Else
                AUXDirectory = New System.IO.DirectoryInfo(AUX_Folder)
                DeleteOldAUXFiles()
                ULog.Append(" - old auxilliary files deleted" & ControlChars.NewLine)
            End If

            Dim NewDir As New System.IO.DirectoryInfo(UpdatePfad)
            Dim OldDir As New System.IO.DirectoryInfo(Application.StartupPath)

            CopyAll(NewDir, OldDir)

            ' The folder is re-read after CopyAll. No top-level files means every file reached its
            ' target, so the folder is removed.
            AUXDirectory = New System.IO.DirectoryInfo(AUX_Folder)
            If AUXDirectory.GetFiles.Length < 1 Then
                IO.Directory.Delete(AUX_Folder)
                ULog.Append(" - empty auxilliary directory deleted" & ControlChars.NewLine)
            End If

            ' Only a first update offers the restart through the web updater.
            If Not IsSecondUpdate Then CopyExe()

        Catch ex As Exception
            WriteError("Sub CoypNewFiles, UpdatePfad = " & UpdatePfad, ex)
            Fehler = True
            ULog.Append(" - error in Sub CoypNewFiles!!!" & ControlChars.NewLine)
        End Try

        ULog.Append(" - end Sub CoypNewFiles" & ControlChars.NewLine)

    End Sub

    ''' <summary>
    ''' copies all files recursive from source to target
    ''' </summary>
    ''' <param name="source">source folder</param>
    ''' <param name="target">target folder</param>
    ''' <remarks>no remarks</remarks>
    ''' 


    Private Sub CopyAll(ByVal source As System.IO.DirectoryInfo, ByVal target As System.IO.DirectoryInfo)
        ' Recursively mirrors source into target. Target is created if missing, each file is
        ' overwritten in place, and each subfolder is created under target and handled by a
        ' recursive call. The file whose name matches the running executable is skipped, and a
        ' file whose copy fails is written to the auxiliary folder instead.
        Dim strCheckString As String = String.Empty
        Dim strApplicationPath As String = String.Empty

        Try
            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start Sub CopyAll" & ControlChars.NewLine)

            'MODEL: check if target folder exists
            Try
                ' A failure to create the target is only logged. The file copies below then fail
                ' one by one and fall back to the auxiliary folder.
                If Not System.IO.Directory.Exists(target.FullName) Then
                    System.IO.Directory.CreateDirectory(target.FullName)
                    ULog.Append(" - " & target.FullName & " created" & ControlChars.NewLine)
                End If

            Catch ex As Exception
                ULog.Append(" - error during Directory.CreateDirectory, target.FullName = " & target.FullName & ControlChars.NewLine)
            End Try

            'MODEL: copy files
            For Each fi As System.IO.FileInfo In source.GetFiles()
                ' Both names are lower-cased so that the match ignores case, e.g. PROGRAM.EXE in
                ' the package matches a running program.exe. Only the package name is trimmed.
                strCheckString = LCase(fi.Name)
                ' Name part of the executable path, meaning everything after the last backslash.
                strApplicationPath = LCase(Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf("\", StringComparison.Ordinal) + 1))
                If strCheckString.Trim <> strApplicationPath Then
                    Try
                        ULog.Append(" - copy file" & fi.Name & ControlChars.NewLine)
                        fi.CopyTo(System.IO.Path.Combine(target.ToString, fi.Name), True)
                        ULog.Append(" - copy file" & fi.Name & " successful" & ControlChars.NewLine)

                    Catch ex As Exception
                        ' A file that cannot be overwritten is copied into AUXDirectory instead.
                        ' If that copy also fails, the exception leaves the loop for the outer
                        ' catch, and the remaining files and subfolders of this folder are not
                        ' copied.
                        fi.CopyTo(System.IO.Path.Combine(AUXDirectory.ToString, fi.Name), True)
                        ULog.Append(" - error in Sub CoypALL, fi.CopyTo = " & fi.Name & ControlChars.NewLine)
                    End Try
                End If
            Next

            'MODEL: for every subfolder call recursive sub
            For Each diSourceSubDir As System.IO.DirectoryInfo In source.GetDirectories()
                ' CreateSubdirectory also returns a folder that already exists, so an update
                ' merges into the existing subfolders.
                Dim nextTargetSubDir As System.IO.DirectoryInfo = target.CreateSubdirectory(diSourceSubDir.Name)
                ULog.Append(" - copy folder " & diSourceSubDir.Name & ControlChars.NewLine)
                CopyAll(diSourceSubDir, nextTargetSubDir)
                ULog.Append(" - copy folder " & diSourceSubDir.Name & " successfull" & ControlChars.NewLine)
            Next

            'MODEL: finish
            MyParent.WaitEvent(2000)

        Catch ex As Exception
            ' An error here marks the run as failed but does not stop the caller. A parent CopyAll
            ' continues with its next subfolder, and CopyNewFiles continues with the auxiliary
            ' check and CopyExe.
            ULog.Append(" - error in CoypNewFiles, source = " & source.ToString & ", target = " & target.ToString & ControlChars.NewLine)
            ULog.Append(ex.ToString & ControlChars.NewLine)
            If Not ex.InnerException Is Nothing Then ULog.Append(ex.InnerException.ToString & ControlChars.NewLine)
            If Not ex.GetBaseException Is Nothing Then ULog.Append(ex.GetBaseException.ToString & ControlChars.NewLine)
            WriteError("Sub CopyAll, source = " & source.ToString & ", target = " & target.ToString, ex)
            Fehler = True
        Finally
            strCheckString = String.Empty
            strApplicationPath = String.Empty
            strCheckString = Nothing
            strApplicationPath = Nothing
        End Try

        ULog.Append(" - end Sub CopyAll" & ControlChars.NewLine)
    End Sub

    ''' <summary>
    ''' delete AUX files of old versions
    ''' </summary>
    ''' <remarks>no remarks</remarks>

    Private Sub DeleteOldAUXFiles()
        ' Deletes each top-level file in AUXDirectory, which CopyNewFiles must set first. A file
        ' that cannot be deleted is logged and reported, and the loop moves on without setting
        ' Fehler.
        ULog.Append(ControlChars.NewLine)
        ULog.Append(" - start Sub DeleteOldAUXFiles" & ControlChars.NewLine)

        For Each oldfile As System.IO.FileInfo In AUXDirectory.GetFiles
            Try
                System.IO.File.Delete(oldfile.FullName)
                ULog.Append(" - file " & oldfile.FullName & " deleted" & ControlChars.NewLine)

            Catch ex As Exception
                ULog.Append(" - error in DeleteOldAUXFiles" & ControlChars.NewLine)
                ULog.Append(ex.ToString & ControlChars.NewLine)
                If Not ex.InnerException Is Nothing Then ULog.Append(ex.InnerException.ToString & ControlChars.NewLine)
                If Not ex.GetBaseException Is Nothing Then ULog.Append(ex.GetBaseException.ToString & ControlChars.NewLine)
                WriteError("Sub DeleteOldAUXFiles", ex)
            End Try
        Next
        ULog.Append(" - end Sub DeleteOldAUXFiles" & ControlChars.NewLine)
    End Sub

    ''' <summary>
    ''' asks the user, starts the web updater and closes the application
    ''' </summary>
    ''' <remarks>no remarks</remarks>

    Private Sub CopyExe()
        ' Last stage of a first update: hides the progress window, asks the user whether to close
        ' the application, and on Yes starts uvvis_webupdater.exe from the startup folder, passing
        ' that folder as its argument. On No, or when the updater file is missing, nothing further
        ' happens and the application stays open; a missing file is not logged.
        Dim strMessage As String = String.Empty
        Dim intAnswer As Integer = 0
        Dim objExePro As System.Diagnostics.Process = Nothing

        Try
            ULog.Append(ControlChars.NewLine)
            ULog.Append(" - start CopyExe" & ControlChars.NewLine)

            MyParent._MNMessage.Hide()
            strMessage = MyParent._lang.GetLangVal("clsUpdate", "CloseApplication")
            ' MessageBox.Show returns a DialogResult, which is compared below as an integer.
            intAnswer = CInt(MessageBox.Show(strMessage, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation))

            If intAnswer = DialogResult.Yes Then
                Dim Exepfad As String = System.IO.Path.Combine(Application.StartupPath, "uvvis_webupdater.exe")

                If System.IO.File.Exists(Exepfad) Then

                    objExePro = New System.Diagnostics.Process
                    objExePro.StartInfo.FileName = Exepfad
                    objExePro.StartInfo.Arguments = Application.StartupPath
                    objExePro.Start()
                    Application.DoEvents()

                    ULog.Append(" - looking for process dataexport_webupdater" & ControlChars.NewLine)
                    ' The updater counts as running if any process with that name exists or if the
                    ' started process has not exited yet. Only then is the main form closed;
                    ' otherwise the error is recorded and the application stays open.
                    If System.Diagnostics.Process.GetProcessesByName("uvvis_webupdater").Length > 0 OrElse Not objExePro.HasExited Then
                        ULog.Append(" -  process found, webupdater started, close application" & ControlChars.NewLine)
                        MyParent.Close()
                    Else
                        MyParent._Writer.Save_Update_Message = "   --- error in uvvis_webupdater.exe"
                        ULog.Append(" -  error in uvvis_webupdater.exe, process not found" & ControlChars.NewLine)
                    End If
                End If
            End If

        Catch ex As Exception
            ULog.Append(" -  error in CopyEXE" & ControlChars.NewLine)
            ULog.Append(ex.ToString & ControlChars.NewLine)
            If Not ex.InnerException Is Nothing Then ULog.Append(ex.InnerException.ToString & ControlChars.NewLine)
            If Not ex.GetBaseException Is Nothing Then ULog.Append(ex.GetBaseException.ToString & ControlChars.NewLine)
            WriteError("Sub CopyEXE", ex)
            Fehler = True
        Finally
            strMessage = String.Empty
            strMessage = Nothing
            intAnswer = 0
            objExePro = Nothing
        End Try

        ULog.Append(" - end CopyExe" & ControlChars.NewLine)

    End Sub


#End Region
End Class

''' <summary>
''' Container for hand-declared COM interfaces of the Shell folder and Shell dispatch objects.
''' </summary>
Friend Class Shell32ZipOnly
#Region " DECLARES "

    'MODE: https://support.microsoft.com/en-us/kb/q225129

#Region " .Net Stuff "

    ''' <summary>
    ''' Private, so no instance can be created outside this class.
    ''' </summary>
    Private Sub New()
        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dispatch-only view of a Shell folder. Calls go through IDispatch using the DispId on each
    ''' member, so the ids decide which member is called, not the declared names such as the Dummi
    ''' ones.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(), _
     System.Runtime.InteropServices.Guid("BBCBDE60-C3FF-11CE-8350-444553540000"), _
     System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual Or System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable), _
     System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)> _
     Friend Interface ShellFolder

        <System.Runtime.InteropServices.DispId(&H60020001)> _
        ReadOnly Property Dummi1() As Object

        <System.Runtime.InteropServices.DispId(&H60020002)> _
        ReadOnly Property Dummi2() As Object

        <System.Runtime.InteropServices.DispId(&H60020003)> _
        ReadOnly Property ParentFolder() As ShellFolder

        ''' <summary>
        ''' DispId 0 makes Title the default member of this dispatch interface.
        ''' </summary>
        <System.Runtime.InteropServices.DispId(&H0)> _
        ReadOnly Property Title() As String

        ''' <summary>
        ''' vOptions is optional, so a caller may pass only the items to copy.
        ''' </summary>
        <System.Runtime.InteropServices.DispId(&H60020008)> _
        Sub CopyHere(<System.Runtime.InteropServices.[In]()> ByVal vItem As Object, <System.Runtime.InteropServices.[In]()> Optional ByVal vOptions As Object = Nothing)

        <System.Runtime.InteropServices.DispId(&H60020009)> _
        Function Dummi3(ByVal vItem As Object, ByVal iColumn As Integer) As String

        <System.Runtime.InteropServices.DispId(&H60020007)> _
        Sub MoveHere(ByVal vItem As Object, ByVal vOptions As Object)

        <System.Runtime.InteropServices.DispId(&H60020006)> _
        Sub Dummi4(ByVal bName As String, ByVal vOptions As Object)

        ''' <summary>
        ''' Items is typed As Object, so the returned item collection is used late-bound.
        ''' </summary>
        <System.Runtime.InteropServices.DispId(&H60020004)> _
        Function Items() As Object

    End Interface

    ''' <summary>
    ''' Dual interface without DispIds, so calls bind through its vtable. The declaration order of
    ''' its members, including the Dummi properties, therefore decides which slot each member calls.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(), _
     System.Runtime.InteropServices.Guid("D8F015C0-C278-11CE-A49E-444553540000"), _
     System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual), _
     System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FOleAutomation)> _
     Friend Interface IShellDispatch

        ReadOnly Property Dummi1() As Object

        ReadOnly Property Dummi2() As Object

        ''' <summary>
        ''' The brackets allow NameSpace, a Visual Basic keyword, as a member name. It returns the
        ''' folder view declared above.
        ''' </summary>
        Function [NameSpace](ByVal vDir As Object) As ShellFolder

    End Interface


#End Region

#End Region

End Class
