' Test helper: starts GARRAVIO's main window once, the way the program starts it (the default form
' instance of My.Forms that My.MyApplication shows), on its own UI thread with a message loop, in the
' test's output folder (Application.StartupPath, where the build puts the language file), and runs
' the tests' steps on that thread (My.Forms keeps one default instance per thread). The stand-in devices (stubs/run-with-devices.sh) are started on
' demand with their COMn links in the same folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Programm

    Private Fenster As frmUVIS
    Private Ui As Thread
    Private Geraete As Process
    Friend ReadOnly Geraeteordner As String = Path.Combine(Application.StartupPath, "devices")

    ''' <summary>The main window, loaded and shown (started on first use).</summary>
    Friend Function Main() As frmUVIS
        If Fenster Is Nothing Then
            Dim Bereit As New ManualResetEvent(False)
            Ui = New Thread(Sub()
                                     Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                                     Dim f As frmUVIS = GARRAVIO.My.MyProject.Forms.frmUVIS
                                     Fenster = f
                                     AddHandler f.Shown, Sub() Bereit.Set()
                                     ' The first start asks for the company name: the proposed one is taken.
                                     Beantworte(Of frmTopInputBox)(Sub(d) d.cmdAusführen.PerformClick())
                                     Application.Run(f)
                                 End Sub)
            Ui.SetApartmentState(ApartmentState.STA)
            Ui.IsBackground = True
            Ui.Start()
            Assert.True(Bereit.WaitOne(180000), "main window not shown")
            Auf(Sub() Application.DoEvents())
        End If
        Return Fenster
    End Function

    ''' <summary>Runs a step on the main window's thread and waits for it.</summary>
    Friend Sub Auf(ByVal Schritt As Action)
        Dim Fehler As Exception = Nothing
        Dim Lauf As IAsyncResult = Main.BeginInvoke(Sub()
                                                        Try
                                                            Schritt()
                                                        Catch ex As Exception
                                                            Fehler = ex
                                                        End Try
                                                    End Sub)
        If Not Lauf.AsyncWaitHandle.WaitOne(180000) Then
            Throw New TimeoutException("step still running; open windows: " &
                String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(o) o.GetType.Name & " '" & o.Text & "'")))
        End If
        If Fehler IsNot Nothing Then Throw New Exception("step failed", Fehler)
    End Sub

    Friend Function Auf(Of T)(ByVal Schritt As Func(Of T)) As T
        Dim Wert As T
        Auf(Sub() Wert = Schritt())
        Return Wert
    End Function

    ''' <summary>
    ''' Answers the next window of type F that opens (a modal dialog, a message box form ...): a timer
    ''' on the UI thread finds it among the open forms and runs Antwort on it. Call it on the UI thread,
    ''' before the step that opens the window.
    ''' </summary>
    Friend Sub Beantworte(Of F As Form)(ByVal Antwort As Action(Of F), Optional ByVal Name As String = Nothing)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(
                                   Function(o) TypeOf o Is F AndAlso o.Visible AndAlso (Name Is Nothing OrElse o.GetType.Name = Name))
                               If d Is Nothing Then Return
                               t.Stop()
                               Antwort(DirectCast(d, F))
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Closes every message box that opens during the steps that follow, until Stop.</summary>
    Friend Function Meldungen(ByVal Texte As List(Of String)) As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If d.GetType.Name = "MessageBoxForm" AndAlso d.Visible Then
                                       Texte.Add(String.Join(" ", d.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & d.Text)
                                       d.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Starts the stand-in photometer, autosampler and pump (once), with their COMn links in the
    ''' program folder, and sets the sample in the photometer (e.g. "cell=10", "absorbance=0.5").
    ''' </summary>
    Friend Sub Probe(ByVal ParamArray Werte() As String)
        Dim Wurzel As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "../../../../../.."))
        If Geraete Is Nothing Then
            Directory.CreateDirectory(Geraeteordner)
            Dim Start As New ProcessStartInfo("bash", "stubs/run-with-devices.sh --devices-only") With {
                .WorkingDirectory = Wurzel, .UseShellExecute = False}
            Start.EnvironmentVariables("GARRAVIO_DIR") = Application.StartupPath
            Start.EnvironmentVariables("DEVICES_DIR") = Geraeteordner
            Geraete = Process.Start(Start)
            For i As Integer = 1 To 100
                If File.Exists(Path.Combine(Application.StartupPath, "COM3")) AndAlso
                   File.Exists(Path.Combine(Geraeteordner, "devices.log")) Then Exit For
                Thread.Sleep(100)
            Next
        End If
        Dim Setzen As New ProcessStartInfo("mono", "stubs/Devices/bin/Release/net48/Devices.exe set --dir " & Geraeteordner & " " & String.Join(" ", Werte)) With {
            .WorkingDirectory = Wurzel, .UseShellExecute = False, .RedirectStandardOutput = True}
        Using Lauf As Process = Process.Start(Setzen)
            Lauf.StandardOutput.ReadToEnd()
            Lauf.WaitForExit()
        End Using
    End Sub

    ''' <summary>The program's error log (empty before its first entry).</summary>
    Friend Function Fehlerlog() As String
        For Each p As String In {Path.Combine(Application.StartupPath, "errorlog", "error.log"), Path.Combine(Application.StartupPath, "errorlog\error.log")}
            If File.Exists(p) Then Return File.ReadAllText(p)
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Closes the main window as Beenden does (its FormClosing saves the settings and closes the
    ''' photometer), ends its thread, and stops the stand-in devices (SIGTERM lets the start script
    ''' remove the links and end the devices).
    ''' </summary>
    Friend Sub Beenden()
        If Fenster IsNot Nothing Then
            Fenster.BeginInvoke(Sub() Fenster.Close())
            Ui.Join(60000)
            Fenster = Nothing
        End If
        If Geraete IsNot Nothing Then
            Process.Start("kill", "-TERM " & Geraete.Id).WaitForExit()
            Geraete.WaitForExit(10000)
            Geraete = Nothing
        End If
    End Sub

End Module

''' <summary>All test classes share the one main window; it closes after the last of them.</summary>
<CollectionDefinition("Programm")>
Public Class ProgrammSammlung
    Implements ICollectionFixture(Of ProgrammEnde)
End Class

Public Class ProgrammEnde
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Beenden()
    End Sub
End Class
