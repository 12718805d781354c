' Sample: part of the stand-in devices (stubs/Devices). The sample in the stand-in photometer's
' cell holder, read from the sample file before every command, so it can be changed while the
' devices run (by editing the file or with "Devices.exe set key=value ...").
'
' Sample file lines (# starts a comment):
'   cell=10            cell code: 0 none, 2, 10, 14 (turbidity cell), 20, 40, 50
'   absorbance=0.5     the sample's absorbance at every wavelength, or its spectrum:
'   spectrum=FILE      a file of "wavelength;absorbance" lines (relative to the sample file), or
'   450;0.25           such lines in the sample file itself; between points linear, outside the
'                      first/last point that point's value
'   ntu=0              turbidity (scattered light of w;a)
'   rate=0             absorbance change per minute (kinetics)
'   material=quartz    cell material; glass absorbs below about 320 nm
'   filter=holmium     the holmium filter in the holder (no cell code), with its absorption bands

Friend Class Sample

    Friend Cell As String = "0"
    Friend Absorbance As Double = 0
    Friend Points As New SortedDictionary(Of Double, Double)
    Friend Ntu As Double = 0
    Friend Rate As Double = 0
    Friend Glass As Boolean = False
    Friend Holmium As Boolean = False

    Private Shared Function IsPoint(ByVal L As String, ByRef X As Double, ByRef Y As Double) As Boolean
        Dim F As String() = L.Split(";"c)
        Return F.Length = 2 AndAlso Double.TryParse(F(0).Trim, NumberStyles.Float, CI, X) _
            AndAlso Double.TryParse(F(1).Trim.Replace(",", "."), NumberStyles.Float, CI, Y)
    End Function

    Private Shared Function Number(ByVal Text As String) As Double
        Return Double.Parse(Text.Trim.Replace(",", "."), NumberStyles.Float, CI)
    End Function

    ''' <summary>Reads the sample file; Nothing while the file is missing or being rewritten.</summary>
    Friend Shared Function Load(ByVal FileName As String) As Sample
        Try
            Dim S As New Sample
            Dim X, Y As Double
            For Each Raw As String In File.ReadAllLines(FileName)
                Dim L As String = Raw
                If L.IndexOf("#"c) > -1 Then L = L.Substring(0, L.IndexOf("#"c))
                L = L.Trim
                If L = String.Empty Then Continue For
                If IsPoint(L, X, Y) Then
                    S.Points(X) = Y
                    Continue For
                End If
                Dim i As Integer = L.IndexOf("="c)
                If i < 1 Then Continue For
                Dim Value As String = L.Substring(i + 1).Trim
                Select Case L.Substring(0, i).Trim.ToLowerInvariant
                    Case "cell" : S.Cell = Value
                    Case "absorbance" : S.Absorbance = Number(Value)
                    Case "ntu" : S.Ntu = Number(Value)
                    Case "rate" : S.Rate = Number(Value)
                    Case "material" : S.Glass = Value.ToLowerInvariant = "glass"
                    Case "filter" : S.Holmium = Value.ToLowerInvariant = "holmium"
                    Case "spectrum"
                        Dim Spectrum As String = Path.Combine(Path.GetDirectoryName(FileName), Value)
                        For Each P As String In File.ReadAllLines(Spectrum)
                            If IsPoint(P.Trim, X, Y) Then S.Points(X) = Y
                        Next
                End Select
            Next
            Return S
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The sample's own absorbance at a wavelength (nm).</summary>
    Friend Function AbsorbanceAt(ByVal Wavelength As Double) As Double
        If Me.Points.Count = 0 Then Return Me.Absorbance
        Dim Below As KeyValuePair(Of Double, Double) = Me.Points.First
        If Wavelength <= Below.Key Then Return Below.Value
        For Each P As KeyValuePair(Of Double, Double) In Me.Points
            If P.Key >= Wavelength Then
                Return Below.Value + (P.Value - Below.Value) * (Wavelength - Below.Key) / (P.Key - Below.Key)
            End If
            Below = P
        Next
        Return Below.Value
    End Function

    Friend Shared Sub WriteDefault(ByVal FileName As String)
        File.WriteAllText(FileName, _
            "# Sample in the stand-in photometer (stubs/Devices/Sample.vb tells the keys)." & vbLf & _
            "cell=0" & vbLf & "absorbance=0" & vbLf & "ntu=0" & vbLf & "rate=0" & vbLf & "material=quartz" & vbLf)
    End Sub

    ''' <summary>
    ''' Sets keys of the sample file. Setting absorbance or spectrum drops the spectrum lines and
    ''' the other of the two keys, so the new value is the one in force.
    ''' </summary>
    Friend Shared Sub SetValues(ByVal FileName As String, ByVal Pairs As List(Of String))
        If Not File.Exists(FileName) Then WriteDefault(FileName)
        Dim Lines As New List(Of String)(File.ReadAllLines(FileName))
        Dim X, Y As Double
        For Each Pair As String In Pairs
            Dim Key As String = Pair.Substring(0, Pair.IndexOf("="c)).Trim.ToLowerInvariant
            Dim Drop As New List(Of String) From {Key}
            If Key = "absorbance" Or Key = "spectrum" Then
                Drop.Add("absorbance") : Drop.Add("spectrum")
                Lines.RemoveAll(Function(L) IsPoint(L.Trim, X, Y))
            End If
            Lines.RemoveAll(Function(L) L.Contains("=") AndAlso Drop.Contains(L.Substring(0, L.IndexOf("="c)).Trim.ToLowerInvariant))
            Lines.Add(Key & "=" & Pair.Substring(Pair.IndexOf("="c) + 1).Trim)
        Next
        ' Written beside and then moved, so a running photometer never reads half a file.
        Dim Temp As String = FileName & ".new"
        File.WriteAllLines(Temp, Lines.ToArray)
        If File.Exists(FileName) Then File.Delete(FileName)
        File.Move(Temp, FileName)
    End Sub

End Class
