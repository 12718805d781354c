''' <summary>
''' Resamples an X/Y scan onto an evenly spaced 0.1 X grid held in Values and fills the grid points
''' that got no data by straight-line interpolation. When the matching constructor flags are set, it
''' then cuts off the low X range (WL_Test) and turns Y into a smoothed negative-log ratio against a
''' straight baseline (Holmium). Normalize is the only entry point and runs these steps in a fixed
''' order: resample, fill, trim, Holmium. The start index returned by the trim step is passed on to
''' Holmium so that its fixed index still lines up. Every step reads and rewrites the shared Values
''' arrays, which Normalize returns. MyParent must be set for the trim step and for error logging.
''' </summary>
Friend Class clsScanNormalizer
    Implements IDisposable

    'local class variables
    Private disposed As Boolean = False
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Used only so that indices and numbers in error messages are formatted the same way on every
    ''' machine.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    'dispose managed resources
                    'clean objects
                    Values.X = Nothing
                    Values.Y = Nothing
                    Values = Nothing
                    'end clean objects
                    disposed = True
                End If
            End If
            disposed = True
        Catch ex As System.Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub 'Dispose

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            'Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As System.Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub 'Dispose

    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Dim message As String
        Try
            message = "Class clsScanNormalizer, " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(message, e)
        Catch ex As System.Exception
            'do nothing
        End Try
    End Sub 'WriteError

#Region " classmember variables "

    ''' <summary>
    ''' Working result shared by every step; each step resizes or overwrites X and Y in place, and
    ''' Normalize returns it.
    ''' </summary>
    Private Values As frmUVIS.NewScanValues = Nothing

    ''' <summary>
    ''' Fixed at construction; these select the extra steps in Normalize and change rounding and the
    ''' lower floor in FillMissingValues.
    ''' </summary>
    Private IsWLTest As Boolean = False
    Private IsHolmium As Boolean = False

#End Region

#Region " constants "
    Private Const PI3 As Double = 2.5066282746
#End Region

#Region " constructor "
    Friend Sub New( _
     ByVal Is_WL_Test As Boolean, _
     ByVal Is_Holmium As Boolean)
        IsWLTest = Is_WL_Test
        IsHolmium = Is_Holmium
        disposed = False
        Values = Nothing
    End Sub
#End Region

#Region " properties "
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
#End Region

#Region " public methods "
    Friend Function Normalize(ByRef X() As Double, ByRef Y() As Double, ByVal Resolution As Integer) As frmUVIS.NewScanValues
        ' Stays 0 unless WL_Test runs, in which case it holds the number of points cut from the
        ' front.
        Dim S As Integer = 0
        Try
            ' Only resolutions 10 and 25 resample; any other value skips to the optional steps and
            ' returns Values as it stands. Errors are logged and whatever Values holds is
            ' returned.
            If Resolution = 10 Then Normalize01(X, Y)
            If Resolution = 25 Then Normalize25(X, Y)
            If IsWLTest Then S = WL_Test()
            If IsHolmium Then Holmium(S)
        Catch ex As System.Exception
            WriteError("Function Normalize", ex)
        End Try
        Return Values
    End Function
#End Region

#Region " private methods "

    Private Sub Normalize01(ByRef X() As Double, ByRef Y() As Double)
        Dim AnzW As Integer
        Dim MinW As Double
        Dim MaxW As Double
        Try
            ' The grid bounds are widened by half a unit and rounded. Example: X from 200.3 to
            ' 210.7 gives MinW = 200 and MaxW = 211, so AnzW = 11 * 10 + 1 = 111, and the grid
            ' runs 200.0, 200.1 … 211.1 with indices 0 to 111.
            MinW = Math.Round(X(0) - 0.5, 0)
            MaxW = Math.Round(X(X.GetUpperBound(0)) + 0.5, 0)
            'Anzahl der Stützwerte bestimmen
            AnzW = (MaxW - MinW) * 10 + 1

            'Arrays dimensionieren
            ReDim Values.X(AnzW)
            Values.X.Initialize()
            ReDim Values.Y(AnzW)
            Values.Y.Initialize()

            For i As Integer = 0 To AnzW
                Values.X(i) = Math.Round(MinW + i / 10, 1)
                Values.Y(i) = 0
            Next

            Dim ii As Integer = 0
            For i As Integer = 0 To X.GetUpperBound(0)
                ' Each source X, rounded to 0.1, is matched to the grid starting at the last
                ' match, so the source must be ascending. Unmatched source points are dropped, and
                ' grid points with no match keep Y = 0 for FillMissingValues.
                For k As Integer = ii To AnzW
                    If Math.Round(X(i), 1) = Values.X(k) Then
                        Values.Y(k) = Math.Round(Y(i), 3)
                        ii = k
                        Exit For
                    End If
                Next
            Next

            FillMissingValues()

        Catch ex As System.Exception
            WriteError("Sub Normalize01", ex)
        End Try
    End Sub

    Private Sub Normalize25(ByRef X() As Double, ByRef Y() As Double)
        Dim AnzW As Integer
        Dim MinW As Double
        Try
            ' The grid size comes from the point count, not from the last X. Example: 41 source
            ' points give CInt(39 / 4) = 10, so AnzW = 101 and the grid runs from MinW to MinW +
            ' 10.1.
            MinW = Math.Round(X(0), 0)
            AnzW = CInt((X.GetUpperBound(0) - 1) / 4)
            AnzW = AnzW * 10
            AnzW = AnzW + 1

            'Arrays dimensionieren
            ReDim Values.X(AnzW)
            Values.X.Initialize()
            ReDim Values.Y(AnzW)
            Values.Y.Initialize()

            For i As Integer = 0 To AnzW
                Values.X(i) = Math.Round(MinW + i / 10, 1)
                Values.Y(i) = 0
            Next

            Dim ii As Integer = 0
            For i As Integer = 0 To X.GetUpperBound(0)
                For k As Integer = ii To AnzW
                    If Math.Round(X(i), 1) = Values.X(k) Then
                        Values.Y(k) = Math.Round(Y(i), 3)
                        ii = k
                        Exit For
                    End If
                Next
            Next

            FillMissingValues()

        Catch ex As System.Exception
            WriteError("Sub Normalize25", ex)
        End Try
    End Sub

    Private Sub FillMissingValues()
        Dim Ende2 As Integer
        Dim NALast As Integer
        Dim NAFirst As Integer
        Dim Ende As Integer
        Dim G_Wert() As Double
        Dim ii As Integer
        Dim Rundung As Integer
        Try
            ' Only Y > 0 counts as measured data; zero or negative grid values are treated as gaps
            ' and overwritten.
            Rundung = 3
            If IsWLTest Then Rundung = 0
            Ende = 0
            Ende2 = 0
            ' Ende is the first positive index and Ende2 is the second; NAFirst (below) is the
            ' last positive index and NALast is the one before it.
            For i As Integer = 0 To Values.X.GetUpperBound(0)
                If Values.Y(i) > 0 Then
                    Ende = i
                    Exit For
                End If
            Next
            For i As Integer = Ende + 1 To Values.X.GetUpperBound(0)
                If Values.Y(i) > 0 Then
                    Ende2 = i
                    Exit For
                End If
            Next

            NALast = 0
            NAFirst = 0
            For i As Integer = Values.X.GetUpperBound(0) To 0 Step -1
                If Values.Y(i) > 0 Then
                    NAFirst = i
                    Exit For
                End If
            Next
            For i As Integer = NAFirst - 1 To 0 Step -1
                If Values.Y(i) > 0 Then
                    NALast = i
                    Exit For
                End If
            Next


            ' The leading gap is filled flat with the first measured value.
            For i As Integer = 0 To Ende - 1
                Values.Y(i) = Values.Y(Ende)
            Next

            ' Example: Y = 0, 0, 5, 0, 0, 8 gives Ende = 2 and Ende2 = 5, so indices 0 and 1
            ' become 5. The line has slope 3 / 0.3 = 10, so indices 3 and 4 become 6 and 7.
            G_Wert = GeradeBerechnen(Ende, Ende2)
            For i As Integer = Ende + 1 To Ende2 - 1
                Values.Y(i) = G_Wert(0) * Values.X(i) + G_Wert(1)
                Values.Y(i) = Math.Round(Values.Y(i), Rundung)
            Next

            ii = Ende2
            ' Each positive value from Ende2 up to NALast - 1 becomes an anchor, and the points
            ' between it and the previous anchor are interpolated.
            For i As Integer = (Ende2) + 1 To NALast - 1
                If Values.Y(i) > 0 Then
                    G_Wert = GeradeBerechnen(ii, i)
                    For j As Integer = ii + 1 To i - 1
                        Values.Y(j) = G_Wert(0) * Values.X(j) + G_Wert(1)
                        Values.Y(j) = Math.Round(Values.Y(j), Rundung)
                    Next
                    ii = i
                End If
            Next

            ' The loop above stops before NALast, so a gap just before NALast is bridged here from
            ' the nearest positive value, searching at most 100 points back.
            If Values.Y(NALast - 1) = 0 Then
                For i As Integer = (NALast - 1) To NALast - 100 Step -1
                    If Values.Y(i) > 0 Then
                        G_Wert = GeradeBerechnen(i, NALast)
                        For j As Integer = i + 1 To NALast - 1
                            Values.Y(j) = G_Wert(0) * Values.X(j) + G_Wert(1)
                            Values.Y(j) = Math.Round(Values.Y(j), Rundung)
                        Next
                        Exit For
                    End If
                Next
            End If

            ' Interpolates between the last two measured points; the trailing gap is then filled
            ' flat with the last value.
            G_Wert = GeradeBerechnen(NALast, NAFirst)
            For i As Integer = (NALast + 1) To NAFirst - 1
                Values.Y(i) = G_Wert(0) * Values.X(i) + G_Wert(1)
                Values.Y(i) = Math.Round(Values.Y(i), Rundung)
            Next


            For i As Integer = (NAFirst + 1) To Values.X.GetUpperBound(0)
                Values.Y(i) = Values.Y(NAFirst)
            Next

            ' Final guard for the last two grid points; each is copied from its left neighbour if
            ' it is still zero.
            If Values.Y(Values.Y.GetUpperBound(0) - 1) = 0 Then _
            Values.Y(Values.Y.GetUpperBound(0) - 1) = _
            Values.Y(Values.Y.GetUpperBound(0) - 2)

            If Values.Y(Values.Y.GetUpperBound(0)) = 0 Then _
            Values.Y(Values.Y.GetUpperBound(0)) = _
            Values.Y(Values.Y.GetUpperBound(0) - 1)

            ' For the Holmium and WL test modes, Y is floored at 1, which keeps the ratio used by
            ' the logarithm in Holmium positive.
            If IsHolmium Or IsWLTest Then
                For i As Integer = 0 To Values.X.GetUpperBound(0)
                    If Values.Y(i) < 1 Then
                        Values.Y(i) = 1
                    End If
                Next
            End If
        Catch ex As System.Exception
            WriteError("Sub FillMissingValues", ex)
        End Try
    End Sub

    Private Function GeradeBerechnen(ByVal P1 As Integer, ByVal P2 As Integer) As Double()
        Dim Temp(1) As Double
        Temp(0) = 1
        Temp(1) = 1
        Try
            ' Returns slope and intercept of the line through the two grid points. Equal X values
            ' yield non-finite values because this is Double division; an index error leaves both
            ' values at 1.
            Temp(0) = (Values.Y(P2) - Values.Y(P1)) / (Values.X(P2) - Values.X(P1))
            Temp(1) = Values.Y(P2) - (Temp(0) * Values.X(P2))
        Catch ex As System.Exception
            WriteError("Function GeradeBerechnen, P1 = " & P1.ToString(CI) & _
            ", P2 = " & P2.ToString(CI), ex)
        End Try
        Return Temp
    End Function

    Private Function WL_Test() As Integer
        Dim Temp As Integer
        Try
            Dim temp2() As Double = Nothing
            Dim Anzahl As Integer
            Dim Startwert As Integer = 0
            Dim WL As Double = 450.0
            ' The cut-off is 450, or 350 when the parent device's connection type is VIS.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then WL = 350.0
            For i As Integer = 0 To Values.X.GetUpperBound(0)
                If Values.X(i) >= WL Then
                    Startwert = i
                    Exit For
                End If
            Next

            ' Keeps the grid from Startwert to the end. Example: a grid starting at 300.0 with
            ' cut-off 450 gives Startwert = 1500, so both arrays lose their first 1500 points. If
            ' no X reaches the cut-off, Startwert stays 0 and nothing is cut.
            Anzahl = Values.X.GetUpperBound(0) - Startwert
            ReDim temp2(Anzahl)
            temp2.Initialize()
            For i As Integer = Startwert To Values.X.GetUpperBound(0)
                temp2(i - Startwert) = Math.Round(Values.X(i), 1)
            Next
            Values.X = Nothing
            ReDim Values.X(Anzahl)
            Values.X.Initialize()
            temp2.CopyTo(Values.X, 0)

            ' temp2 is reused for Y; CopyTo has already copied the X values into the new array.
            For i As Integer = Startwert To Values.Y.GetUpperBound(0)
                temp2(i - Startwert) = Values.Y(i)
            Next
            Values.Y = Nothing
            ReDim Values.Y(Anzahl)
            Values.Y.Initialize()
            temp2.CopyTo(Values.Y, 0)
            ' Holmium subtracts the returned count from its fixed index so that it refers to the
            ' same point after the cut.
            Temp = Startwert
        Catch ex As System.Exception
            WriteError("Sub WL_Test", ex)
            Temp = 0
        End Try
        Return Temp
    End Function

    Private Sub Holmium(ByVal S As Integer)
        Dim FA As Integer
        Dim B, z, x0, E1 As Double
        Dim i As Integer
        Dim X, E As Double
        Dim i_2, j, k, k0 As Integer
        Try
            ' The baseline runs from Y(0) to the value at index 3350 - S, spread over the whole
            ' grid length. Each Y becomes -ln(Y / baseline) + 0.3 and is computed in place.
            B = (Values.Y(3350 - S) - Values.Y(0)) / (Values.X.GetUpperBound(0))
            x0 = Values.Y(0)
            For i = 0 To Values.X.GetUpperBound(0)
                X = x0 + (i) * B
                Values.Y(i) = (-1 * Math.Log(Values.Y(i) / X)) + 0.3
            Next
            E1 = 0
            FA = 13
            z = 2.5
            ' Gaussian smoothing with a half width of 13 points and width 2.5, written back into
            ' Values.Y as it proceeds, so the left neighbours of each point are already smoothed.
            ' For the first 13 points, a negative neighbour index is replaced by i_2 + (13 - j);
            ' for i_2 = 0 and j = -13 that is index 26.
            For i_2 = 0 To FA - 1
                E1 = 0
                For j = -1 * FA To FA
                    If i_2 + j > -1 Then
                        E1 = E1 + (GAUSS(j, z) * Values.Y(i_2 + j))
                    Else
                        E1 = E1 + (GAUSS(j, z) * Values.Y((i_2) + (FA - j)))
                    End If
                Next
                Values.Y(i_2) = Math.Round((E1 / 10), 3)
            Next
            ' Middle section, where every neighbour index from k0 - 13 to k0 + 13 lies inside the
            ' array.
            For k0 = FA To (Values.X.GetUpperBound(0)) - (FA)
                E = 0
                For k = -1 * FA To FA
                    E = E + (GAUSS(k, z) * Values.Y(k0 + k))
                Next
                Values.Y(k0) = Math.Round((E / 10), 3)
            Next
            ' For the last 13 points, any neighbour at or beyond the upper bound is replaced by
            ' i_2 - 13 + k; for i_2 at the upper bound and k = 0, that is 13 points before it.
            For i_2 = (Values.X.GetUpperBound(0)) - (FA) + 1 To Values.X.GetUpperBound(0)
                E = 0
                For k = -1 * FA To FA
                    If i_2 + k < Values.X.GetUpperBound(0) Then
                        E = E + (GAUSS(k, z) * Values.Y(i_2 + k))
                    Else
                        E = E + (GAUSS(k, z) * Values.Y((i_2) - (FA) + (k)))
                    End If
                Next
                Values.Y(i_2) = Math.Round((E / 10), 3)
            Next
        Catch ex As System.Exception
            WriteError("Sub Holmium", ex)
        End Try
    End Sub

    Private Function GAUSS(ByVal Z As Integer, ByVal W As Double) As Double
        Try
            ' Gaussian-shaped weight scaled by 10; Holmium divides each weighted sum by 10 again.
            ' If an exception is caught, W itself is returned as the weight.
            Return (10 * (1 / (W * PI3)) * Math.Exp(-((Z ^ 2) / (2 * (W ^ 2)))))
        Catch ex As System.Exception
            WriteError("Function GAUSS, Z = " & Z.ToString(CI) & _
            ", W = " & W.ToString(CI), ex)
            Return W
        End Try
    End Function

#End Region

End Class
