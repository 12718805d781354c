' Photometer: part of the stand-in devices (stubs/Devices). A simulated UV/VIS photometer on a
' serial line, answering the commands of GARRAVIO's clsRemoteControl.
'
' Framing: every command is STX text ETX, fields separated by ";". Every reply is one frame
' STX <code>;<payload> ETX, <code> being the command code the program waits for (ComAbr in
' clsRemoteControl: i;* -> B, H -> O, lh;1 -> LH1 ...); the program drops the code. u;a is
' answered without a code: STX <serial>;<firmware> ETX. An unknown command gets <code>;ERROR.
'
' Answers are computed from the sample (Sample.vb): a lamp curve (halogen, plus deuterium with its
' lines at 486.0, 581.8 and 656.1 nm on a UV device) gives the light; the measuring detector sees
' lamp x 10^-A of the sample in the holder (a holmium filter adds bands at the peaks of i;g), the
' reference detector the lamp alone. z;a keeps the blank at the current wavelength, e;a gives
' log10(blank / sample). Scans run in 1 nm steps; their lines are <nm x 10>;<value>.
' Methods (p;, t;, l;, f;, d;<nr>) live in methods.txt, the measurement memory (m;, d;a, d;b...)
' in memory.txt. A line "measure <method> [place] [user]" written to keypad.txt is a measurement
' started at the device's keypad: its record goes to the memory and, in online mode (r;t), is
' sent at once as STX R;<record> ETX.

Friend Class Photometer

    Private Const STX As Char = SerialLine.STX
    Private Const ETX As Char = SerialLine.ETX
    ''' <summary>The holmium peaks in 0.1 nm that i;g announces (until i;s stores others).</summary>
    Private Const HolmiumPeaks As String = "3609;4535;5363;6374"

    Private ReadOnly Line As SerialLine
    Private ReadOnly Folder As String
    Private ReadOnly SampleFile As String
    Private ReadOnly Serial As String
    Private ReadOnly Firmware As String
    Private ReadOnly IsUV As Boolean
    Private ReadOnly Settings As KeyFile
    Private ReadOnly Methods As LineStore
    Private ReadOnly Memory As LineStore
    Private ReadOnly Gate As New Object

    Private Current As New Sample
    Private Wavelength As Double = 546
    Private Remote As Boolean = False
    Private Online As Boolean = False
    Private BarcodeReader As Boolean = True
    Private Halogen As Boolean = True
    Private Deuterium As Boolean = True
    ''' <summary>Blank light of z;a per wavelength in 0.1 nm.</summary>
    Private ReadOnly Blank As New Dictionary(Of Integer, Double)
    ''' <summary>The last z; scan (the blank of s;a) and the last s;a scan: light per nm.</summary>
    Private ScanFrom As Integer = 360
    Private ZeroScan As Double() = Nothing
    Private SampleScan As Double() = Nothing

    Friend Sub New(ByVal Line As SerialLine, ByVal Folder As String, ByVal SampleFile As String, _
                   ByVal Serial As String, ByVal Firmware As String)
        Me.Line = Line
        Me.Folder = Folder
        Me.SampleFile = SampleFile
        Me.Serial = Serial
        Me.Firmware = Firmware
        Me.IsUV = Serial.ToLowerInvariant.Contains("uv")
        Me.Deuterium = Me.IsUV
        Me.Settings = New KeyFile(Path.Combine(Folder, "photometer.txt"))
        Me.Methods = New LineStore(Path.Combine(Folder, "methods.txt"))
        Me.Memory = New LineStore(Path.Combine(Folder, "memory.txt"))
    End Sub

    Friend Sub Run()
        Do
            Dim Command As String = Me.Line.NextCommand(False)
            Log("photometer <", Command)
            Dim Reply As String
            SyncLock Me.Gate
                Dim S As Sample = Sample.Load(Me.SampleFile)
                If S IsNot Nothing Then Me.Current = S
                Try
                    Reply = Me.Answer(Command.Substring(1, Command.Length - 2))
                Catch ex As Exception
                    Reply = STX & Code(Command.Substring(1, Command.Length - 2)) & ";ERROR" & ETX
                    Log("photometer !", ex.Message)
                End Try
            End SyncLock
            Me.Line.Send(Reply)
            Log("photometer >", Reply)
        Loop
    End Sub

    ''' <summary>The code the program waits for in the reply to a command (its ComAbr).</summary>
    Private Shared Function Code(ByVal Command As String) As String
        Dim F As String() = Command.Split(";"c)
        Select Case F(0)
            Case "i", "b" : Return "B"
            Case "H" : Return "O"
            Case "lh", "ld" : Return F(0).ToUpperInvariant & If(F.Length > 1, F(1), String.Empty)
            Case Else : Return F(0).ToUpperInvariant
        End Select
    End Function

    Private Shared Function Frame(ByVal Code As String, ByVal Payload As String) As String
        Return STX & Code & ";" & Payload & ETX
    End Function

    Private Shared Function Num(ByVal Text As String) As Double
        Return Double.Parse(Text.Trim.Replace(",", "."), NumberStyles.Float, CI)
    End Function

    Private Shared Function Abs4(ByVal A As Double) As String
        Return Math.Max(-4.0, Math.Min(4.0, A)).ToString("0.0000", CI)
    End Function

#Region " --- Light --- "

    ''' <summary>Light of the lamps at a wavelength (detector counts without a sample).</summary>
    Private Function Lamp(ByVal nm As Double) As Double
        Dim L As Double = 0
        If Me.Halogen Then L += 55000 * Math.Exp(-((nm - 700) / 260) ^ 2) / (1 + Math.Exp(-(nm - 360) / 12))
        If Me.Deuterium And Me.IsUV Then
            L += 30000 * Math.Exp(-((nm - 240) / 70) ^ 2)
            ' The emission lines the wavelength check looks for.
            For Each Emission As Double In {486.0, 581.8, 656.1}
                L += 1000 * Math.Exp(-(nm - Emission) ^ 2)
            Next
        End If
        Return L
    End Function

    ''' <summary>
    ''' Absorbance in the beam: the sample's (plus a glass cell's), nothing without a cell; a holmium
    ''' filter (no cell code) adds bands of absorbance 1 at the holmium peaks.
    ''' </summary>
    Private Function InBeam(ByVal nm As Double, ByVal Seconds As Double) As Double
        Dim A As Double = 0
        If Me.Current.Holmium Then
            For Each Peak As String In Me.Settings.Text("holmium", HolmiumPeaks).Split(";"c)
                A += Math.Exp(-((nm - Num(Peak) / 10) / 2) ^ 2)
            Next
        End If
        If Me.Current.Cell = "0" Then Return A
        A += Me.Current.AbsorbanceAt(nm) + Me.Current.Rate * Seconds / 60
        If Me.Current.Glass Then A += 3 / (1 + Math.Exp((nm - 310) / 8))
        Return A
    End Function

    ''' <summary>Light on the measuring detector.</summary>
    Private Function Measured(ByVal nm As Double, Optional ByVal Seconds As Double = 0) As Double
        Return Me.Lamp(nm) * 10 ^ (-Me.InBeam(nm, Seconds))
    End Function

    Private Shared Function Raw(ByVal Light As Double) As Integer
        Return CInt(Math.Max(1, Math.Round(Light)))
    End Function

    Private Shared Function Absorbance(ByVal BlankLight As Double, ByVal SampleLight As Double) As Double
        If SampleLight <= 0 Or BlankLight <= 0 Then Return 4
        Return Math.Log10(BlankLight / SampleLight)
    End Function

    Private Function BlankHere() As Double
        Dim Key As Integer = CInt(Math.Round(Me.Wavelength * 10))
        If Me.Blank.ContainsKey(Key) Then Return Me.Blank(Key)
        Return Me.Lamp(Me.Wavelength)
    End Function

    ''' <summary>Scattered-light reading for a turbidity, the inverse of clsTruebung.GetNTU_1.</summary>
    Private Shared Function Scatter(ByVal Ntu As Double) As Integer
        Dim a As Double = 0.00000003, b As Double = 0.01171617, c As Double = 13.8971712 + Ntu
        Return CInt(Math.Round((-b + Math.Sqrt(b * b + 4 * a * c)) / (2 * a)))
    End Function

    ''' <summary>Scan lines "nm x 10;value", one per nm, with a header "count " first.</summary>
    Private Shared Function ScanText(ByVal From As Integer, ByVal Values As String()) As String
        Dim T As New StringBuilder
        T.Append(Values.Length.ToString(CI) & " ")
        For i As Integer = 0 To Values.Length - 1
            T.Append(vbCrLf & ((From + i) * 10).ToString(CI) & ";" & Values(i))
        Next
        Return T.ToString
    End Function

    Private Function Scan(ByVal From As Integer, ByVal [To] As Integer) As Double()
        Dim Light(Math.Abs([To] - From)) As Double
        For i As Integer = 0 To Light.Length - 1
            Light(i) = Me.Measured(Math.Min(From, [To]) + i)
        Next
        Return Light
    End Function

#End Region

    Private Function Answer(ByVal Command As String) As String
        Dim F As String() = Command.Split(";"c)
        Dim Arg As String = If(F.Length > 1, F(1), String.Empty)
        Dim C As String = Code(Command)
        Select Case F(0)
            Case "r"
                ' s remote on, e remote off, t online mode (results are sent as they are measured).
                If Arg = "s" Or Arg = "e" Or Arg = "t" Then
                    Me.Remote = Arg <> "e"
                    Me.Online = Arg = "t"
                    Return Frame(C, "TRUE")
                End If
            Case "u"
                Return STX & Me.Serial & ";" & Me.Firmware & ETX
            Case "q"
                ' Deuterium lamp limit: below it the deuterium lamp lights the beam.
                Return Frame(C, "319")
            Case "v"
                Return Frame(C, Me.Current.Cell)
            Case "g"
                Dim nm As Double = Num(Arg)
                If nm < If(Me.IsUV, 190, 320) Or nm > 1100 Then Return Frame(C, "ERROR")
                Me.Wavelength = nm
                Return Frame(C, "TRUE")
            Case "z"
                If Arg = "a" Then
                    Me.Blank(CInt(Math.Round(Me.Wavelength * 10))) = Me.Measured(Me.Wavelength)
                    Return Frame(C, "TRUE")
                End If
                ' z;<wl1>;<wl2> or z;<lamp><wl1>;<wl2>: a scan, kept for o;a and as the blank of s;a.
                Dim From As Integer = CInt(Num(New String(Arg.Where(Function(ch) Char.IsDigit(ch) Or ch = "."c).ToArray)))
                Dim Upto As Integer = CInt(Num(F(2)))
                Me.ScanFrom = Math.Min(From, Upto)
                Me.ZeroScan = Me.Scan(From, Upto)
                Me.SampleScan = Nothing
                Me.Wavelength = Upto
                Return Frame(C, "TRUE")
            Case "e"
                Return Frame(C, CInt(Me.Wavelength).ToString(CI) & ";" & Abs4(Absorbance(Me.BlankHere, Me.Measured(Me.Wavelength))))
            Case "c"
                If Arg = "r" Then Return Frame(C, Raw(0.8 * Me.Lamp(Me.Wavelength)).ToString(CI))
                If Arg = "m" Then Return Frame(C, Raw(Me.Measured(Me.Wavelength)).ToString(CI))
            Case "w"
                Return Frame(C, If(Me.Current.Cell = "0", 560, Scatter(Me.Current.Ntu)).ToString(CI))
            Case "a"
                ' Stray-light calibration: pairs of reading and NTU (air, 0, 10, 100, 1000 NTU).
                Return Frame(C, "560;0;" & String.Join(";", {0, 10, 100, 1000}.Select(Function(N) _
                    Scatter(N).ToString(CI) & ";" & N.ToString(CI)).ToArray))
            Case "o"
                If Arg = "a" And Me.ZeroScan IsNot Nothing Then
                    Return Frame(C, ScanText(Me.ScanFrom, Me.ZeroScan.Select(Function(L) Raw(L).ToString(CI)).ToArray))
                End If
                If Arg = "b" And Me.SampleScan IsNot Nothing Then
                    Return Frame(C, ScanText(Me.ScanFrom, Me.SampleScan.Select(Function(L) Raw(L).ToString(CI)).ToArray))
                End If
            Case "s"
                ' Sample scan over the range of the last z; scan, answered as absorbances.
                If Me.ZeroScan IsNot Nothing Then
                    Me.SampleScan = Me.Scan(Me.ScanFrom, Me.ScanFrom + Me.ZeroScan.Length - 1)
                    Dim A As New List(Of String)
                    For i As Integer = 0 To Me.SampleScan.Length - 1
                        A.Add(Abs4(Absorbance(Me.ZeroScan(i), Me.SampleScan(i))))
                    Next
                    Return Frame(C, ScanText(Me.ScanFrom, A.ToArray))
                End If
            Case "H"
                ' Holmium/lamp scan 340-675 nm of what is in the holder: a header line, then raw lines.
                ' The program reads 335 nm past its cut at 350 nm (clsScanNormalizer.Holmium).
                Dim Light As Double() = Me.Scan(340, 675)
                Return Frame(C, "Holmium scan 340-675 nm, step 1 nm, raw counts of the measuring detector" & _
                    vbCrLf & ScanText(340, Light.Select(Function(L) Raw(L).ToString(CI)).ToArray))
            Case "i"
                If Arg = "g" Then Return Frame(C, Me.Settings.Text("holmium", HolmiumPeaks))
                If Arg = "s" And F.Length = 6 Then
                    Me.Settings.Store("holmium", String.Join(";", F, 2, 4))
                    Return Frame(C, "TRUE")
                End If
            Case "b"
                If Arg = "s" Or Arg = "e" Then
                    Me.BarcodeReader = Arg = "s"
                    Return Frame(C, "TRUE")
                End If
            Case "lh", "ld"
                If Arg = "1" Or Arg = "0" Then
                    If F(0) = "lh" Then Me.Halogen = Arg = "1" Else Me.Deuterium = Arg = "1"
                    Return Frame(C, "TRUE")
                End If
            Case "l"
                Return Frame(C, String.Concat(Me.Methods.Lines.Select(Function(M) LineStore.Field(M, 0) & ";")))
            Case "t"
                Dim M As String = Me.FindMethod(Arg)
                Return Frame(C, If(M, String.Empty))
            Case "f"
                Return Frame(C, If(Me.FindMethod(Arg) Is Nothing, "TRUE", "FALSE"))
            Case "p"
                Dim Record As String = Command.Substring(2)
                Dim Nr As String = LineStore.Field(Record, 0)
                Me.Methods.Lines.RemoveAll(Function(M) LineStore.Field(M, 0) = Nr)
                Me.Methods.Lines.Add(Record)
                Me.Methods.Lines.Sort(Function(x, y) Val(LineStore.Field(x, 0)).CompareTo(Val(LineStore.Field(y, 0))))
                Me.Methods.Save()
                Return Frame(C, "TRUE")
            Case "d"
                If Arg = "a" Then
                    Me.Memory.Lines.Clear()
                    Me.Memory.Save()
                ElseIf Arg.StartsWith("b", StringComparison.Ordinal) And Arg.Length >= 2 Then
                    ' b1<sample number> field 6, b4<user> field 11, b5<place> field 7.
                    Dim Index As Integer = If(Arg(1) = "1"c, 6, If(Arg(1) = "4"c, 11, 7))
                    Dim Value As String = Arg.Substring(2).Trim
                    Me.Memory.Lines.RemoveAll(Function(R) LineStore.Field(R, Index) = Value)
                    Me.Memory.Save()
                Else
                    Me.Methods.Lines.RemoveAll(Function(M) LineStore.Field(M, 0) = Arg.Trim)
                    Me.Methods.Save()
                End If
                Return Frame(C, "TRUE")
            Case "m"
                Dim Records As IEnumerable(Of String) = Me.Memory.Lines
                If Arg <> "a" Then Records = Records.Where(Function(R) LineStore.Field(R, 0) = Arg.Trim)
                Return Frame(C, String.Join(vbCrLf, Records.ToArray))
            Case "k"
                ' k;<interval s>;<minutes>: absorbance at the current wavelength against its blank,
                ' lines "<seconds>;<absorbance>" after a "count " header. The program gives the
                ' minutes to two decimals, so the count of intervals is rounded, not cut.
                Dim Interval As Double = Math.Max(1, Num(Arg))
                Dim Minutes As Double = Num(F(2))
                Dim Lines As New StringBuilder
                Dim n As Integer = CInt(Math.Round(Minutes * 60 / Interval)) + 1
                Lines.Append(n.ToString(CI) & " ")
                For i As Integer = 0 To n - 1
                    Dim t As Double = i * Interval
                    Lines.Append(vbCrLf & t.ToString(CI) & ";" & Abs4(Absorbance(Me.BlankHere, Me.Measured(Me.Wavelength, t))))
                Next
                Return Frame(C, Lines.ToString)
            Case "n"
                Return Frame(C, Me.Settings.Text("user", "USER"))
        End Select
        Return Frame(C, "ERROR")
    End Function

    Private Function FindMethod(ByVal Nr As String) As String
        Return Me.Methods.Lines.FirstOrDefault(Function(M) LineStore.Field(M, 0) = Nr.Trim)
    End Function

#Region " --- Keypad --- "

    ''' <summary>Carries out the lines of keypad.txt (then deleted), twice a second.</summary>
    Friend Sub WatchKeypad()
        Dim Keypad As String = Path.Combine(Me.Folder, "keypad.txt")
        Do
            Thread.Sleep(500)
            Try
                If Not File.Exists(Keypad) Then Continue Do
                Dim Lines As String() = File.ReadAllLines(Keypad)
                File.Delete(Keypad)
                For Each L As String In Lines
                    Dim W As String() = L.Trim.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If W.Length >= 2 AndAlso W(0) = "measure" Then Me.KeypadMeasure(W)
                Next
            Catch ex As Exception
                Log("photometer !", "keypad: " & ex.Message)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' "measure <method> [place] [user]": the sample measured with a stored method at its first
    ''' wavelength against the blank kept there (air if none); result = F0 + F1 A + ... + F4 A^4.
    ''' </summary>
    Private Sub KeypadMeasure(ByVal W As String())
        Dim Record As String
        SyncLock Me.Gate
            Dim S As Sample = Sample.Load(Me.SampleFile)
            If S IsNot Nothing Then Me.Current = S
            Dim M As String = Me.FindMethod(W(1))
            If M Is Nothing Then
                Log("photometer !", "keypad: no method " & W(1))
                Return
            End If
            Me.Wavelength = Num(LineStore.Field(M, 4))
            Dim A As Double = Math.Round(Absorbance(Me.BlankHere, Me.Measured(Me.Wavelength)), 3)
            Dim Result As Double = 0
            For k As Integer = 0 To 4
                Result += Val(LineStore.Field(M, 11 + k)) * A ^ k
            Next
            Dim Decimals As Integer = CInt(Val(LineStore.Field(M, 18)))
            Dim Counter As Integer = CInt(Me.Settings.Number("counter", 0)) + 1
            Me.Settings.Store("counter", Counter.ToString(CI))
            Dim Now As DateTime = DateTime.Now
            Dim User As String = If(W.Length > 3, W(3), Me.Settings.Text("user", "USER"))
            Dim Fields As String() = {LineStore.Field(M, 0), LineStore.Field(M, 1), _
                Result.ToString("F" & Math.Max(0, Decimals).ToString(CI), CI), "0", _
                LineStore.Field(M, 8), LineStore.Field(M, 9), Counter.ToString(CI), If(W.Length > 2, W(2), "-"), _
                Now.ToString("yyyy-MM-dd", CI), Now.ToString("HH:mm", CI), "0", User, "0", "0", "", "", "0", "0", _
                A.ToString("0.000", CI), If(Me.Current.Cell = "14", CInt(Me.Current.Ntu), 0).ToString(CI), "0", _
                Now.ToString("yyyy-MM-dd", CI), Now.ToString("HH:mm", CI), User, "", ""}
            Record = String.Join(";", Fields)
            Me.Memory.Lines.Add(Record)
            Me.Memory.Save()
        End SyncLock
        Log("photometer", "keypad measurement stored: " & Record)
        If Me.Online Then
            Me.Line.Send(Frame("R", Record))
            Log("photometer >", Frame("R", Record))
        End If
    End Sub

#End Region

End Class
