' SerialLine: part of the stand-in devices (stubs/Devices). The device's end of a serial line, a
' pseudo-terminal opened as a file; bytes are text in code page 1252 (one byte = one character),
' as GARRAVIO's ports use. Also the small key=value and one-record-per-line files the devices keep.

Friend Class SerialLine

    Friend Const STX As Char = ChrW(2)
    Friend Const ETX As Char = ChrW(3)

    Private ReadOnly Stream As FileStream
    Private ReadOnly Code As Encoding = Encoding.GetEncoding(1252)
    Private ReadOnly WriteGate As New Object
    Private Pending As New StringBuilder

    Friend Sub New(ByVal PtyPath As String)
        Me.Stream = New FileStream(PtyPath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
    End Sub

    ''' <summary>Blocks until bytes arrive and adds them to the pending text.</summary>
    Private Sub Fill()
        Dim Buffer(4095) As Byte
        Dim n As Integer = Me.Stream.Read(Buffer, 0, Buffer.Length)
        If n <= 0 Then
            Thread.Sleep(50)
        Else
            Me.Pending.Append(Me.Code.GetString(Buffer, 0, n))
        End If
    End Sub

    ''' <summary>
    ''' The next command: an STX..ETX frame (returned with STX and ETX) or, where TextLines is set,
    ''' a text line ended by CR (returned without CR/LF). Bytes before an STX that end no line are
    ''' dropped.
    ''' </summary>
    Friend Function NextCommand(ByVal TextLines As Boolean) As String
        Do
            Dim Text As String = Me.Pending.ToString
            Dim S As Integer = Text.IndexOf(STX)
            Dim C As Integer = If(TextLines, Text.IndexOf(vbCr, StringComparison.Ordinal), -1)
            If C > -1 AndAlso (S = -1 OrElse C < S) Then
                Me.Pending.Remove(0, C + 1)
                Dim L As String = Text.Substring(0, C).Replace(vbLf, String.Empty).Trim
                If L <> String.Empty Then Return L
                Continue Do
            End If
            If S > -1 Then
                Dim E As Integer = Text.IndexOf(ETX, S + 1)
                If E > -1 Then
                    Me.Pending.Remove(0, E + 1)
                    Return Text.Substring(S, E - S + 1)
                End If
                If S > 0 Then Me.Pending.Remove(0, S)
            ElseIf Not TextLines Then
                Me.Pending.Clear()
            End If
            Me.Fill()
        Loop
    End Function

    ''' <summary>One reply in one write, so the program reads it in as few chunks as possible.</summary>
    Friend Sub Send(ByVal Text As String)
        Dim Bytes As Byte() = Me.Code.GetBytes(Text)
        SyncLock Me.WriteGate
            Me.Stream.Write(Bytes, 0, Bytes.Length)
            Me.Stream.Flush()
        End SyncLock
    End Sub

End Class

''' <summary>A file of key=value lines that a device keeps its settings in.</summary>
Friend Class KeyFile

    Private ReadOnly FileName As String
    Private ReadOnly Values As New Dictionary(Of String, String)

    Friend Sub New(ByVal FileName As String)
        Me.FileName = FileName
        If File.Exists(FileName) Then
            For Each L As String In File.ReadAllLines(FileName)
                Dim i As Integer = L.IndexOf("="c)
                If i > 0 And Not L.TrimStart.StartsWith("#", StringComparison.Ordinal) Then
                    Me.Values(L.Substring(0, i).Trim) = L.Substring(i + 1).Trim
                End If
            Next
        End If
    End Sub

    Friend Function Text(ByVal Key As String, ByVal DefaultValue As String) As String
        If Me.Values.ContainsKey(Key) Then Return Me.Values(Key)
        Me.Values(Key) = DefaultValue
        Return DefaultValue
    End Function

    Friend Function Number(ByVal Key As String, ByVal DefaultValue As Double) As Double
        Dim V As Double
        If Double.TryParse(Me.Text(Key, DefaultValue.ToString(CI)), NumberStyles.Float, CI, V) Then Return V
        Return DefaultValue
    End Function

    Friend Sub Store(ByVal Key As String, ByVal Value As String)
        Me.Values(Key) = Value
        File.WriteAllLines(Me.FileName, Me.Values.Select(Function(P) P.Key & "=" & P.Value).ToArray)
    End Sub

End Class

''' <summary>A file with one record per line (stored methods, the measurement memory).</summary>
Friend Class LineStore

    Private ReadOnly FileName As String
    Friend ReadOnly Lines As New List(Of String)

    Friend Sub New(ByVal FileName As String)
        Me.FileName = FileName
        If File.Exists(FileName) Then
            Me.Lines.AddRange(File.ReadAllLines(FileName, Encoding.GetEncoding(1252)).Where(Function(L) L.Trim <> String.Empty))
        End If
    End Sub

    Friend Sub Save()
        File.WriteAllLines(Me.FileName, Me.Lines.ToArray, Encoding.GetEncoding(1252))
    End Sub

    ''' <summary>Field Index (0 = first) of a record, "" when the record has fewer fields.</summary>
    Friend Shared Function Field(ByVal Record As String, ByVal Index As Integer) As String
        Dim F As String() = Record.Split(";"c)
        If Index < F.Length Then Return F(Index).Trim
        Return String.Empty
    End Function

End Class
