' Pump: part of the stand-in devices (stubs/Devices). A simulated FP 100 pump on a serial line,
' answering GARRAVIO's clsFP100. Settings are kept in pump.txt.
'
'   STX Y;a ETX          -> STX y;a ETX                      (identification)
'   STX H;a ETX          -> STX h;<pump 5 digits>;<rinse 5 digits> ETX
'   STX H;<p>;<r> ETX    -> STX h;<p>;<r> ETX                 (pump and rinse time set)
'   binfo CR             -> 16 lines ended by CR LF, laid out for the fixed offsets that
'                           clsFP100.SeperatePumpInfo cuts the values at
'                           (the settings' first values lie in the ranges frmFP100 saves)
'   sri|srl|pwm <n> CR   -> REQ_INTERVAL|REQ_LIMIT|PUMP_SPEED;<n> CR LF
' Any other frame gets STX ? ETX, any other line "?" CR LF, so a program probing the line for
' another device is answered at once.

Friend Class Pump

    Private Const STX As Char = SerialLine.STX
    Private Const ETX As Char = SerialLine.ETX

    Private ReadOnly Line As SerialLine
    Private ReadOnly Settings As KeyFile
    Private ReadOnly Started As DateTime = DateTime.Now

    Friend Sub New(ByVal Line As SerialLine, ByVal Folder As String)
        Me.Line = Line
        Me.Settings = New KeyFile(Path.Combine(Folder, "pump.txt"))
    End Sub

    Private Function Value(ByVal Key As String, ByVal DefaultValue As Integer) As Integer
        Return CInt(Me.Settings.Number(Key, DefaultValue))
    End Function

    Friend Sub Run()
        Do
            Dim Command As String = Me.Line.NextCommand(True)
            Log("pump        <", Command)
            Dim Reply As String
            Try
                Reply = Me.Answer(Command)
            Catch ex As Exception
                Reply = If(Command.StartsWith(STX, StringComparison.Ordinal), STX & "?" & ETX, "?" & vbCrLf)
                Log("pump        !", ex.Message)
            End Try
            Me.Line.Send(Reply)
            Log("pump        >", Reply)
        Loop
    End Sub

    Private Function Answer(ByVal Command As String) As String
        If Command.StartsWith(STX, StringComparison.Ordinal) Then
            Dim F As String() = Command.Substring(1, Command.Length - 2).Split(";"c)
            If F(0) = "Y" And F.Length = 2 AndAlso F(1) = "a" Then Return STX & "y;a" & ETX
            If F(0) = "H" And F.Length = 2 AndAlso F(1) = "a" Then
                Return STX & "h;" & Me.Value("pump_time", 50).ToString("00000", CI) & ";" & _
                    Me.Value("rinse_time", 10).ToString("00000", CI) & ETX
            End If
            If F(0) = "H" And F.Length = 3 Then
                Me.Settings.Store("pump_time", CInt(F(1)).ToString(CI))
                Me.Settings.Store("rinse_time", CInt(F(2)).ToString(CI))
                Return STX & "h;" & F(1) & ";" & F(2) & ETX
            End If
            Return STX & "?" & ETX
        End If

        Dim W As String() = Command.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If W(0) = "binfo" Then Return Me.BootInfo()
        If W.Length = 2 Then
            Dim Key As String = Nothing, Name As String = Nothing
            Select Case W(0)
                Case "sri" : Key = "req_interval" : Name = "REQ_INTERVAL"
                Case "srl" : Key = "req_limit" : Name = "REQ_LIMIT"
                Case "pwm" : Key = "speed" : Name = "PUMP_SPEED"
            End Select
            If Key IsNot Nothing Then
                Me.Settings.Store(Key, CInt(W(1)).ToString(CI))
                Return Name & ";" & CInt(W(1)).ToString(CI) & vbCrLf
            End If
        End If
        Return "?" & vbCrLf
    End Function

    ''' <summary>
    ''' Line n of the reply is T(n) of SeperatePumpInfo, which splits on CR only, so T(1) on
    ''' starts with the LF of the line before: the labels are one shorter than its offsets.
    ''' </summary>
    Private Function BootInfo() As String
        Dim RunSeconds As Long = CLng(Me.Settings.Number("device_run", 1198340672)) + _
            CLng((DateTime.Now - Me.Started).TotalSeconds)
        Dim Lines As String() = { _
            "bootinfo", _
            "V: " & Me.Settings.Text("software_version", "1.0"), _
            Me.Settings.Text("board_sn", "99329-192"), _
            Me.Settings.Text("board_app", "SCC-010620-1"), _
            Me.Settings.Text("board_rev", "1-06"), _
            "Request interval: " & Me.Value("req_interval", 5).ToString(CI) & " s", _
            "Request limit: " & Me.Value("req_limit", 10).ToString(CI), _
            "Supply extern:" & Me.Value("ps_extern_mv", 9000).ToString(CI).PadLeft(5) & " mV", _
            "Supply intern:" & Me.Value("ps_intern_mv", 5000).ToString(CI).PadLeft(5) & " mV", _
            "Pump voltage:" & Me.Value("pump_voltage_mv", 12000).ToString(CI).PadLeft(5) & " mV", _
            "Pump state: 0", _
            "Dev. run: " & RunSeconds.ToString(CI), _
            "Pump runtime:" & Me.Settings.Text("pump_run", "7681470202"), _
            "Speed:".PadRight(9) & Me.Value("speed", 114).ToString(CI), _
            "CH run: 0", _
            "MPD run: 0"}
        Return String.Join(vbCrLf, Lines) & vbCrLf
    End Function

End Class
