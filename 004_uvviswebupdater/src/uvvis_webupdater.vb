' Replaces a program's executable with a pending update file and then restarts it. Loading the
' form opens an append-mode log, then runs UpdateExe, which does every step. UpdateExe waits for
' the running program to exit, keeps the current executable as a ".old" backup and copies the
' ".update" file over it. It then copies files from one auxiliary folder and starts the program
' again. UpdateExe shares the log writer opened in Load and closes it at the end, so it must run
' after the writer exists.
Imports System.Diagnostics

Public Class uvvis_webupdater
    ''' <summary>
    ''' The log stream and writer are opened in Load, written by every method, and closed and set to
    ''' Nothing at the end of UpdateExe.
    ''' </summary>
    Private FiStr As IO.FileStream = Nothing
    Private StrWr As IO.StreamWriter = Nothing
    ''' <summary>
    ''' This folder sits beside the updater's own executable and is used only when AUX_Path2 does
    ''' not exist.
    ''' </summary>
    Private AUX_Path As String = String.Empty
    Private AUX_Path2 As String = String.Empty

    Private Sub uvvis_webupdater_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = "MN- QUARIRIA® UV/VIS - Webupdater"

            ' Wait keeps pumping window messages during the pause, so the form can paint before
            ' any file work starts.
            Call Wait(3)
            ' The relative name resolves against the current working directory, and Append creates
            ' the file if it is missing.
            FiStr = New IO.FileStream("updater.log", IO.FileMode.Append)
            StrWr = New IO.StreamWriter(FiStr, System.Text.Encoding.Default)

            Me.Label1.Text = ""
            StrWr.Write(Me.Text & " Version " & Application.ProductVersion & vbNewLine)
            StrWr.Write("- start update on " & Format(Date.Now, "yyyy-MM-dd, HH:mm:ss") & vbNewLine)
            UpdateExe()
        Catch ex As Exception
            Dim s As String = "- ERROR!!!" & vbNewLine
            s &= "- Form_Load" & vbNewLine
            s &= ex.ToString
            ' If opening the log failed, StrWr is still Nothing, so the error only reaches the
            ' label.
            If StrWr IsNot Nothing Then StrWr.Write(s)
            Label1.Text = "- ERROR!!!"
            Label1.Refresh()
            s = ex.ToString
        End Try
    End Sub
    Private Sub UpdateExe()
        Dim txt As String = ""
        Try
            Dim found As Boolean = True

            Dim t0 As Long = Environment.TickCount
            ' The loop polls every 0.1 s, by native process name or by Mono command line. It stops
            ' after 60000 ms even if the program is still found, and the swap then goes ahead.
            Do
                found = (Process.GetProcessesByName("GARRAVIO").Length > 0) OrElse RunsUnderMono("GARRAVIO.exe")
                txt = "- found GARRAVIO.exe.EXE" & vbNewLine
                StrWr.Write(txt)
                Label1.Text = txt
                Label1.Refresh()
                Call Wait(0.1)
            Loop While (found And Environment.TickCount <= t0 + 60000)

            Call Wait(3)
            Dim f1 As String = "GARRAVIO.exe.update"
            Dim f2 As String = "GARRAVIO.exe"

            txt = "- GARRAVIO.exe terminated" & vbNewLine
            StrWr.Write(txt)
            Label1.Text = txt
            Label1.Refresh()

            ' A backup is made only when both files exist; any earlier ".old" file is removed
            ' first.
            If IO.File.Exists(f2) AndAlso IO.File.Exists(f1) Then
                txt = "- copy MGARRAVIO.exe to GARRAVIO.exe.OLD" & vbNewLine
                StrWr.Write(txt)
                Label1.Text = txt
                Label1.Refresh()
                If (IO.File.Exists(f2 & ".old")) Then
                    IO.File.Delete(f2 & ".old")
                End If
                FileCopy(f2, f2 & ".old")

                txt = "- delete GARRAVIO.exe" & vbNewLine
                StrWr.Write(txt)
                Label1.Text = txt
                Label1.Refresh()
                IO.File.Delete(f2)
            End If

            txt = "- copy GARRAVIO.exe.UPDATE to GARRAVIO.exe.EXE" & vbNewLine
            StrWr.Write(txt)
            Label1.Text = txt
            Label1.Refresh()
            ' Without an ".update" file the existing executable is left untouched and is simply
            ' restarted below.
            If IO.File.Exists(f1) Then FileCopy(f1, f2)

            If IO.File.Exists(f1) Then
                txt = "- delete GARRAVIO.exe.UPDATE" & vbNewLine
                StrWr.Write(txt)
                Label1.Text = txt
                Label1.Refresh()
                IO.File.Delete(f1)
            End If

            ' Only one auxiliary folder is copied; the command-line or common-data folder takes
            ' precedence over the startup folder.
            If IO.Directory.Exists(AUX_Path2) Then
                Call CopyAUXPath(AUX_Path2)
            ElseIf IO.Directory.Exists(AUX_Path) Then
                Call CopyAUXPath(AUX_Path)
            Else
                txt = "- no auxilliary path found" & vbNewLine
                StrWr.Write(txt)
            End If

            Dim p As Process = New Process
            txt = "- starting GARRAVIO.exe.EXE" & vbNewLine
            StrWr.Write(txt)
            Label1.Text = txt
            Label1.Refresh()

            ' The executable is started by its relative name, so it resolves against the working
            ' directory.
            p.StartInfo.FileName = f2
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.Start()

            txt = "- update OK" & vbNewLine
            StrWr.Write(txt)
            Label1.Text = txt
            Label1.Refresh()
            Call Wait(2)

        Catch ex As Exception
            txt = "- ERROR!!!" & vbNewLine
            txt &= "- Sub UpdateExe" & vbNewLine
            txt &= ex.ToString & vbNewLine
            StrWr.Write(txt)
            Label1.Text = "- ERROR!!!"
            Label1.Refresh()
        End Try
        ' This runs after success or after a caught error, so the log is always closed before the
        ' form closes.
        txt = "- terminating MN- QUARIRIA® UV/VIS - Webupdater" & vbNewLine
        StrWr.Write(txt)
        StrWr.Close()
        FiStr.Close()
        StrWr.Dispose()
        FiStr.Dispose()
        StrWr = Nothing
        FiStr = Nothing

        Label1.Text = txt
        Label1.Refresh()
        Me.Close()
    End Sub
    Private Sub CopyAUXPath(ByVal Path As String)
        Dim txt As String = ""
        Try
            If IO.Directory.Exists(Path) Then
                txt = "- found auxilliary path" & vbNewLine
                StrWr.Write(txt)
                Dim din As New IO.DirectoryInfo(Path)
                ' Only the top-level files are copied, each by name into the working directory,
                ' and an existing file is backed up as ".old" first. A failure on one file is
                ' logged and the loop moves on, while errors outside the loop are swallowed.
                For Each dinf As IO.FileInfo In din.GetFiles
                    Try
                        If IO.File.Exists(dinf.Name) Then
                            If (IO.File.Exists(dinf.Name & ".old")) Then
                                IO.File.Delete(dinf.Name & ".old")
                            End If
                            FileCopy(dinf.Name, dinf.Name & ".old")
                        End If
                        FileCopy(dinf.FullName, dinf.Name)

                        txt = "- auxilliary file " & dinf.Name & " copied" & vbNewLine

                        StrWr.Write(txt)
                    Catch ex As Exception
                        txt = "- error during copy of auxilliary file " & dinf.Name & vbNewLine
                        StrWr.Write(txt)
                    End Try

                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' Under Mono a program shows as process "mono-sgen" or "mono"; one whose command line names Exe is it.
    Private Function RunsUnderMono(ByVal Exe As String) As Boolean
        For Each p As Process In Process.GetProcessesByName("mono-sgen").Concat(Process.GetProcessesByName("mono"))
            Try
                ' The arguments in /proc/<pid>/cmdline are NUL-separated, so this matches an
                ' argument ending in Exe, e.g. "/opt/app/X.exe" then NUL. Without /proc the read
                ' throws, which is ignored.
                If IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(Exe & ChrW(0)) Then Return True
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function
    Private Sub Wait(ByVal sekunden As Double)
        Try
            ' TickCount is in milliseconds, so sekunden = 0.1 keeps the loop busy for about 100
            ' ms.
            Dim time As Double = Environment.TickCount
            Do
                Application.DoEvents()
            Loop While Environment.TickCount <= time + 1000 * sekunden
        Catch ex As Exception
            Dim s As String = "- ERROR!!!" & vbNewLine
            s &= "- Sub Wait" & vbNewLine
            s &= ex.ToString
            StrWr.Write(s)
            Label1.Text = "- ERROR!!!"
            Label1.Refresh()
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            AUX_Path = Application.StartupPath & "\auxilliary"
            AUX_Path2 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\BRIBEREN\QUARIRIA®_Data_Export\auxilliary"

            Dim args() As String = System.Environment.GetCommandLineArgs
            If Not args Is Nothing Then
                If args.Length > 1 Then
                    Dim s As String = args(1)

                    ' A non-blank first argument becomes the base folder, joined with exactly one
                    ' backslash, so "C:\Data\" and "C:\Data" both give "C:\Data\auxilliary". Any
                    ' exception leaves the defaults set above.
                    If s.Trim.Length <> 0 Then
                        If s.Substring(s.Length - 1, 1) = "\" Then
                            AUX_Path2 = s & "auxilliary"
                        Else
                            AUX_Path2 = s & "\auxilliary"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
