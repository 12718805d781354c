' Devices.exe: stand-in devices for GARRAVIO, a console program (stubs/Devices). It plays the
' photometer, the FP 100 pump and the autosampler "AS 53", each on its own serial line: the device
' end of a pseudo-terminal pair made by socat (stubs/run-with-devices.sh does all of it).
'
'   mono Devices.exe [--dir DIR] [--photometer PTY] [--pump PTY] [--autosampler PTY]
'                    [--sample FILE] [--vis] [--serial SN] [--firmware FW]
'   mono Devices.exe set [--dir DIR | --sample FILE] key=value ...
'
' DIR (default ./devices) keeps what the devices keep: sample.txt (the sample in the photometer,
' re-read before every command), photometer.txt, methods.txt, memory.txt, keypad.txt, pump.txt and
' autosampler.txt. "set" changes keys of the sample file while the devices run, e.g.
' "set cell=10 absorbance=0.5" or "set spectrum=holmium.txt". Every frame is logged on stdout.

Module Program

    Private ReadOnly LogGate As New Object

    Friend ReadOnly CI As CultureInfo = CultureInfo.InvariantCulture

    Friend Sub Log(ByVal Device As String, ByVal Text As String)
        Dim Shown As String = Text.Replace(Chr(2), "<STX>").Replace(Chr(3), "<ETX>") _
            .Replace(vbCr, "<CR>").Replace(vbLf, "<LF>")
        If Shown.Length > 300 Then Shown = Shown.Substring(0, 300) & "... (" & Text.Length.ToString(CI) & " chars)"
        SyncLock LogGate
            Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff", CI) & " " & Device & " " & Shown)
            Console.Out.Flush()
        End SyncLock
    End Sub

    Function Main(ByVal args As String()) As Integer
        Try
            Dim Options As New Dictionary(Of String, String)
            Dim Pairs As New List(Of String)
            Dim SetMode As Boolean = args.Length > 0 AndAlso args(0) = "set"
            Dim i As Integer = If(SetMode, 1, 0)
            While i < args.Length
                Dim a As String = args(i)
                If a = "--vis" Then
                    Options("vis") = "1"
                ElseIf a.StartsWith("--", StringComparison.Ordinal) AndAlso i + 1 < args.Length Then
                    Options(a.Substring(2)) = args(i + 1)
                    i += 1
                ElseIf a.Contains("=") Then
                    Pairs.Add(a)
                Else
                    Console.Error.WriteLine("unknown argument: " & a)
                    Return 2
                End If
                i += 1
            End While

            Dim Folder As String = Path.GetFullPath(If(Options.ContainsKey("dir"), Options("dir"), "devices"))
            Directory.CreateDirectory(Folder)
            Dim SampleFile As String = If(Options.ContainsKey("sample"), Path.GetFullPath(Options("sample")), _
                Path.Combine(Folder, "sample.txt"))

            If SetMode Then
                Sample.SetValues(SampleFile, Pairs)
                Console.WriteLine(File.ReadAllText(SampleFile))
                Return 0
            End If

            If Not File.Exists(SampleFile) Then Sample.WriteDefault(SampleFile)

            Dim Threads As New List(Of Thread)
            If Options.ContainsKey("photometer") Then
                Dim Vis As Boolean = Options.ContainsKey("vis")
                Dim Serial As String = If(Options.ContainsKey("serial"), Options("serial"), If(Vis, "NVIS0400", "NUV0400"))
                Dim Firmware As String = If(Options.ContainsKey("firmware"), Options("firmware"), If(Vis, "4.10", "6.10"))
                Dim P As New Photometer(New SerialLine(Options("photometer")), Folder, SampleFile, Serial, Firmware)
                Threads.Add(New Thread(AddressOf P.Run))
                Threads.Add(New Thread(AddressOf P.WatchKeypad))
                Log("photometer", Serial & " " & Firmware & " on " & Options("photometer") & ", sample " & SampleFile)
            End If
            If Options.ContainsKey("pump") Then
                Dim F As New Pump(New SerialLine(Options("pump")), Folder)
                Threads.Add(New Thread(AddressOf F.Run))
                Log("pump", "FP 100 on " & Options("pump"))
            End If
            If Options.ContainsKey("autosampler") Then
                Dim S As New Autosampler(New SerialLine(Options("autosampler")), Folder, SampleFile)
                Threads.Add(New Thread(AddressOf S.Run))
                Log("autosampler", "AS 53 on " & Options("autosampler"))
            End If
            If Threads.Count = 0 Then
                Console.Error.WriteLine("no device: give --photometer, --pump and/or --autosampler with a pty path")
                Return 2
            End If
            For Each T As Thread In Threads
                T.IsBackground = False
                T.Start()
            Next
            For Each T As Thread In Threads
                T.Join()
            Next
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
            Return 1
        End Try
    End Function

End Module
