' Autosampler: part of the stand-in devices (stubs/Devices). A simulated autosampler "AS 53" on a
' serial line, answering the commands of GARRAVIO's frmProbenwechsler (region
' "Autosampler-Befehle" of frmProbenwechsler.5.vb): text lines ended by CR, one reply line each.
'
'   ID -> AS53;<version>      IN -> OK, busy ~3 s (reference run, ends needle up over the right
'   ST -> ST;<busy>;<error>         rinse vessel; the device also makes it when switched on, the
'                                   program sends IN only from its Init button and after a pause)
'   SP -> OK (stops movement and hose pump)
'   GP;<n> tray to position n, PP arm over the sample, SL / SR arm over the left / right rinse
'   vessel, TA;<steps> needle depth in 0.125 mm steps (0 = up), PE / PA hose pump on / off:
'   OK once the movement is done (the arm lifts a dipped needle first: the program parks it in
'   the right rinse vessel), or ER;<n>: 1 not initialised, 2 needle down in a sample while the
'   tray should turn, 3 value out of range, 4 busy, 9 unknown command; ST then reports the
'   error until SP or IN.
' A frame of the photometer protocol (STX ... ETX) is refused with STX ? ETX.
'
' Liquid: tray.txt (in the devices folder) tells what stands where, lines "<position>;<absorbance
' or spectrum file>" and "left;..." / "right;..." for the rinse vessels (water if not given).
' Pumping with the needle dipped into a liquid fills the photometer's flow cell with it: when the
' pump stops, absorbance= or spectrum= of the photometer's sample file is set to that liquid.

Friend Class Autosampler

    Private ReadOnly Line As SerialLine
    Private ReadOnly Folder As String
    Private ReadOnly SampleFile As String
    Private ReadOnly Settings As KeyFile

    Private Initialised As Boolean = True
    Private BusyUntil As DateTime = DateTime.MinValue
    Private ErrorState As Boolean = False
    Private Position As Integer = 1
    ''' <summary>Where the needle arm stands: "sample", "left" or "right".</summary>
    Private Arm As String = "right"
    Private Depth As Integer = 0
    Private PumpOn As Boolean = False

    Friend Sub New(ByVal Line As SerialLine, ByVal Folder As String, ByVal SampleFile As String)
        Me.Line = Line
        Me.Folder = Folder
        Me.SampleFile = SampleFile
        Me.Settings = New KeyFile(Path.Combine(Folder, "autosampler.txt"))
    End Sub

    Friend Sub Run()
        Do
            Dim Command As String = Me.Line.NextCommand(True)
            Log("autosampler <", Command)
            Dim Reply As String
            If Command.StartsWith(SerialLine.STX, StringComparison.Ordinal) Then
                Reply = SerialLine.STX & "?" & SerialLine.ETX
            Else
                Try
                    Reply = Me.Answer(Command.Trim) & vbCr
                Catch ex As Exception
                    Reply = "ER;3" & vbCr
                    Log("autosampler !", ex.Message)
                End Try
            End If
            Me.Line.Send(Reply)
            Log("autosampler >", Reply & "   (position " & Me.Position.ToString(CI) & ", arm " & Me.Arm & _
                ", depth " & Me.Depth.ToString(CI) & ", pump " & If(Me.PumpOn, "on", "off") & ")")
        Loop
    End Sub

    Private ReadOnly Property Busy() As Boolean
        Get
            Return DateTime.Now < Me.BusyUntil
        End Get
    End Property

    ''' <summary>A movement: takes its time, then OK. Kept under the program's 0.5 s read timeout.</summary>
    Private Function Move(ByVal Milliseconds As Integer) As String
        Thread.Sleep(Math.Min(400, Milliseconds))
        Return "OK"
    End Function

    Private Function Fail(ByVal Number As Integer) As String
        Me.ErrorState = True
        Return "ER;" & Number.ToString(CI)
    End Function

    Private Function Answer(ByVal Command As String) As String
        Dim F As String() = Command.Split(";"c)
        Select Case F(0)
            Case "ID"
                Return "AS53;" & Me.Settings.Text("version", "1.00")
            Case "ST"
                Return "ST;" & If(Me.Busy, "1", "0") & ";" & If(Me.ErrorState, "1", "0")
            Case "SP"
                Me.BusyUntil = DateTime.MinValue
                Me.ErrorState = False
                Me.PumpStops()
                Return "OK"
            Case "IN"
                Me.PumpStops()
                Me.Initialised = True
                Me.ErrorState = False
                Me.Position = 1
                Me.Arm = "right"
                Me.Depth = 0
                Me.BusyUntil = DateTime.Now.AddSeconds(3)
                Return "OK"
        End Select
        If F(0) <> "GP" And F(0) <> "PP" And F(0) <> "SL" And F(0) <> "SR" And F(0) <> "TA" _
            And F(0) <> "PE" And F(0) <> "PA" Then Return Me.Fail(9)
        If Me.Busy Then Return Me.Fail(4)
        If Not Me.Initialised Then Return Me.Fail(1)
        Select Case F(0)
            Case "GP"
                Dim n As Integer = CInt(F(1))
                If n < 1 Or n > CInt(Me.Settings.Number("positions", 53)) Then Return Me.Fail(3)
                If Me.Depth > 0 And Me.Arm = "sample" Then Return Me.Fail(2)
                Dim Steps As Integer = Math.Abs(n - Me.Position)
                Me.Position = n
                Return Me.Move(100 * Steps)
            Case "PP", "SL", "SR"
                Dim Up As Integer = Me.Depth
                Me.Depth = 0
                Me.Arm = If(F(0) = "PP", "sample", If(F(0) = "SL", "left", "right"))
                Return Me.Move(300 + Up)
            Case "TA"
                Dim s As Integer = CInt(F(1))
                If s < 0 Or s > CInt(Me.Settings.Number("max_steps", 800)) Then Return Me.Fail(3)
                Dim Way As Integer = Math.Abs(s - Me.Depth)
                Me.Depth = s
                Return Me.Move(Way)
            Case "PE"
                Me.PumpOn = True
                Return "OK"
            Case Else ' PA
                Me.PumpStops()
                Return "OK"
        End Select
    End Function

    ''' <summary>Stops the hose pump; liquid pumped with the needle dipped now fills the flow cell.</summary>
    Private Sub PumpStops()
        If Not Me.PumpOn Then Return
        Me.PumpOn = False
        If Me.Depth = 0 Then Return
        Dim Place As String = If(Me.Arm = "sample", Me.Position.ToString(CI), Me.Arm)
        Dim Liquid As String = If(Me.Arm = "sample", Nothing, "0")
        Dim Tray As String = Path.Combine(Me.Folder, "tray.txt")
        If File.Exists(Tray) Then
            For Each L As String In File.ReadAllLines(Tray)
                Dim P As String() = L.Split("#"c)(0).Split(";"c)
                If P.Length = 2 AndAlso P(0).Trim = Place Then Liquid = P(1).Trim
            Next
        End If
        If Liquid Is Nothing Or Liquid = String.Empty Then
            Log("autosampler", "position " & Place & " is empty, nothing pumped")
            Return
        End If
        Dim Value As Double
        Dim Pair As String = If(Double.TryParse(Liquid.Replace(",", "."), NumberStyles.Float, CI, Value), _
            "absorbance=" & Value.ToString(CI), "spectrum=" & Liquid)
        Sample.SetValues(Me.SampleFile, New List(Of String) From {Pair})
        Log("autosampler", "flow cell filled from " & Place & ": " & Pair)
    End Sub

End Class
