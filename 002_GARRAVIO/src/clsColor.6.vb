' Converts Lab colour values and their uncertainties into a log-compressed lightness, chroma and
' hue space, and grades chromaticity coordinates against a Gardner reference table. Get_L99 does
' the conversion and carries each input uncertainty through the formulas; its array overload
' unpacks six inputs, and ArcTan supplies a hue in [0, 2π). The Initialize_ routines fill the
' shared Gardner, USP, Red, Brown, BrownYellow, Yellow and GreenYellow arrays, and
' Calculate_Gardner reads Gardner, so Initialize_Gardner must run first. Failures go to WriteError
' and reach callers as -99 values, not exceptions.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Friend Class clsColor
	Implements IDisposable

    ''' <summary>
    ''' Returns five rows of {value, uncertainty}: lightness, rx, ry, chroma cx and hue in degrees.
    ''' Only the values in column 0 are rounded, to 2 decimals; column 1 keeps full precision.
    ''' </summary>
    Friend Function Get_L99(ByVal L As Double, ByVal a As Double, ByVal b As Double, ByVal dl As Double, ByVal da As Double, ByVal db As Double) As Double()()
        Dim je, dje, ce, dce, rx, cb, db2, cx, dcx, ry As Double
        Dim ml, ddl, dcl, dcl2, c, dc, Phi, dPhi As Double
        Dim Phi_grad, dPhi_grad As Double
        Dim i As Integer
        Dim Result(4)() As Double
        For i = 0 To 4
            ReDim Result(i)(1)
        Next i
        Result.Initialize()

        ' The 16° angle lies in the first quadrant, so both sine and cosine are already positive.
        Dim sinnha As Double = Abs(Sin(16 / 180 * PI))
        Dim cosnha As Double = Abs(Cos(16 / 180 * PI))

        Try
            'Luminanz Yxy weitere Zwischenwerte
            je = 105.51 * Log(1 + 0.0158 * L, 2.718281828459045)
            ' 1.667058 is 105.51 × 0.0158, so dje is the derivative of je times dl. For L = 50: 1
            ' + 0.79 = 1.79, je ≈ 105.51 × 0.582 ≈ 61.4 and dje ≈ 0.931 × dl.
            dje = 1.667058 * dl / (1 + 0.0158 * L)

            'Farbsättigung
            ce = a * cosnha + b * sinnha
            dce = da * cosnha + db * sinnha
            ' The b-side axis is scaled by 0.7 before chroma and hue are formed, so a and b do not
            ' carry equal weight.
            cb = (-0.7 * a) * sinnha + (0.7 * b) * cosnha
            db2 = (0.7 * da) * sinnha + (0.7 * db) * cosnha
            ' c is 0 only when ce and cb are both 0, which happens for a = b = 0.
            c = Sqrt(ce ^ 2 + cb ^ 2)
            ' A zero c makes the division return NaN instead of throwing, so dc becomes NaN and
            ' the catch block does not run.
            dc = Abs((dce * ce / c) + ((db2 * cb) / c))

            'Farbwinkel
            Phi = Me.ArcTan(cb, ce)
            ' Mixes the increments relative to ce. Atan then caps the value at π/2 and Abs makes
            ' it non-negative, so dPhi is an angle in [0, π/2] radians.
            dPhi = db2 / ce + cb * dce / (ce ^ 2)
            dPhi = Abs(Atan(dPhi))

            ' Phi comes from ArcTan in [0, 2π), so Phi_grad lies in [0, 360); for example, Phi =
            ' π/2 gives 90.
            Phi_grad = Phi * 180 / PI

            'Farbart
            cx = Log(1 + 0.045 * c, 2.718281828459045) / 0.045
            ' This is the derivative of cx = ln(1 + 0.045c)/0.045 times dc. For c = 20: cx ≈
            ' ln(1.9)/0.045 ≈ 14.26 and dcx = dc/1.9.
            dcx = dc / (1 + 0.045 * c)
            ' Rebuilds Cartesian coordinates from the compressed radius cx and the original hue.
            rx = cx * Cos(Phi)
            ry = cx * Sin(Phi)

            'für r(Normierung auf Gesamtlänge cx)
            dcl = Abs(cx * Cos(Phi) - cx * Cos(Phi + dPhi))
            dcl = dcl + Abs(cx * Cos(Phi) - cx * Cos(Phi - dPhi))
            dcl = dcl / 2
            dcl2 = Abs(cx * Sin(Phi) - cx * Sin(Phi + dPhi))
            dcl2 = dcl2 + Abs(cx * Sin(Phi) - cx * Sin(Phi - dPhi))
            dcl2 = dcl2 / 2

            ' The radial share from dcx is added linearly, not in quadrature, so the result is an
            ' upper-style estimate.
            dcl = dcl + Abs(dcx * Cos(Phi))
            dcl2 = dcl2 + Abs(dcx * Sin(Phi))

            ml = je
            ddl = dje

            dPhi_grad = dPhi * 180 / PI

            'L99-Farbraum
            Result(0)(0) = Math.Round(ml, 2)
            Result(1)(0) = Math.Round(rx, 2)
            Result(2)(0) = Math.Round(ry, 2)
            Result(3)(0) = Math.Round(cx, 2)
            Result(4)(0) = Math.Round(Phi_grad, 2)

            Result(0)(1) = ddl
            Result(1)(1) = dcl
            Result(2)(1) = dcl2
            Result(3)(1) = dcx
            Result(4)(1) = dPhi_grad

            Return Result

        Catch ex As Exception
            ' Every cell becomes -99, so callers must test for that sentinel instead of catching
            ' an exception.
            Me.WriteError("Function Get_L99, L = " & L.ToString(CI) & ", a = " & a.ToString(CI) & ", b = " & b.ToString(CI), ex)
            Result(0)(0) = -99
            Result(1)(0) = -99
            Result(2)(0) = -99
            Result(3)(0) = -99
            Result(4)(0) = -99
            Result(0)(1) = -99
            Result(1)(1) = -99
            Result(2)(1) = -99
            Result(3)(1) = -99
            Result(4)(1) = -99
            Return Result

        End Try
    End Function

    ''' <summary>
    ''' Expects {L, a, b, dL, da, db} in that order.
    ''' </summary>
    Friend Function Get_L99(ByVal L As Double()) As Double()()
        Try
            ' The six-argument overload catches its own errors, so this catch mainly sees an array
            ' shorter than six elements.
            Return Get_L99(L(0), L(1), L(2), L(3), L(4), L(5))
        Catch ex As Exception
            Me.WriteError("Function Get_L99, L = " & L(0).ToString(CI) & ", a = " & L(1).ToString(CI) & ", b = " & L(2).ToString(CI), ex)
            ' On failure this returns a single 1×1 cell of -99, not the 5×2 shape, so callers must
            ' check the length before indexing.
            Dim Result(0)() As Double : ReDim Result(0)(0) : Result(0)(0) = -99
            Return Result
        End Try
    End Function

    ''' <summary>
    ''' Returns the angle of the point (x1, y1) in [0, 2π), choosing the quadrant from the signs.
    ''' With x1 = 0 and y1 = 0, no branch matches and the result is 0.
    ''' </summary>
    Private Function ArcTan(ByVal y1 As Double, ByVal x1 As Double) As Double
        Dim Result As Double = 0
        Try

            If x1 > 0 And y1 >= 0 Then
                Result = Math.Atan(y1 / x1)
            End If

            If x1 = 0 And y1 > 0 Then
                Result = PI / 2
            End If

            ' This case covers both signs of y1. For example, y1 = 1 and x1 = −1 gives π − π/4 =
            ' 3π/4.
            If x1 < 0 Then
                Result = PI + Math.Atan(y1 / x1)
            End If

            If x1 = 0 And y1 < 0 Then
                Result = 3 * PI / 2
            End If

            ' For example, y1 = −1 and x1 = 1 gives 2π − π/4 = 7π/4, which keeps the result
            ' non-negative.
            If x1 > 0 And y1 < 0 Then
                Result = 2 * PI + Math.Atan(y1 / x1)
            End If

        Catch ex As Exception
            Me.WriteError("Function ArcTan, y1 = " & y1.ToString(CI) & ", x1 = " & x1.ToString(CI), ex)
        End Try
        ' If an input is NaN, every comparison is false, so 0 is returned as well.
        Return Result
    End Function

	 ''' <summary>
	 ''' Calculate_Gardner reads each row as {kx boundary, ky, nominal Y, allowed Y deviation}. The
	 ''' first column must rise from row to row for its segment search to work.
	 ''' </summary>
	 Private Function Initialize_Gardner() As Boolean
		Try
			
			' Creates 18 rows, indices 0 to 17. Calculate_Gardner hard-codes these bounds.
			ReDim Gardner(17)
			
			Gardner(0) = New Double(){ 0.3177, 0.3303,80, 7}
			Gardner(1) = New Double(){ 0.3233, 0.3352, 79, 7}
			Gardner(2) = New Double(){ 0.3329, 0.3452, 76,  6}
			Gardner(3) = New Double(){ 0.3437, 0.3644,  75,  5}
			Gardner(4) = New Double(){ 0.3558, 0.384,  74, 4}
			Gardner(5) = New Double(){ 0.3767, 0.4061,  71, 4}
			Gardner(6) = New Double(){ 0.4044, 0.4352,  67,  4}
			Gardner(7) = New Double(){ 0.4207, 0.4498,  64, 4}
			Gardner(8) = New Double(){ 0.4343, 0.464,  61,  4}
			Gardner(9) = New Double(){ 0.4503, 0.476,  57, 4}
			Gardner(10) = New Double(){ 0.4842, 0.4818,  45,  4}
			Gardner(11) = New Double(){ 0.5077, 0.4638,  36,  5}
			Gardner(12) = New Double(){ 0.5392, 0.4458,  30,  6}
			Gardner(13) = New Double(){ 0.5646, 0.427,  22,  6}
			Gardner(14) = New Double(){ 0.5857, 0.4089,  16,  2}
			Gardner(15) = New Double(){ 0.6047, 0.3921,  11,  1}
			Gardner(16) = New Double(){ 0.629, 0.3701,   6, 1}
			Gardner(17) = New Double(){ 0.6477, 0.3521, 4, 1}
			
			
			Return True
		Catch ex As Exception
			Me.WriteError("Function InitializeGardner", ex)
			Return False
		End Try
	End Function

    ''' <summary>
    ''' Unlike the other initializers, this routine has no Try, so an exception reaches the caller.
    ''' </summary>
    Private Sub Initialize_USP()

        ReDim USP(19)

        USP(0) = New Double() {-2.31, 18.08}
        USP(1) = New Double() {2.07, 31.65}
        USP(2) = New Double() {-5.55, 26.62}
        USP(3) = New Double() {0.3, 23.59}
        USP(4) = New Double() {2.82, 50.11}
        USP(5) = New Double() {6.5, 55.52}
        USP(6) = New Double() {11.08, 55.52}
        USP(7) = New Double() {-2, 60.88}
        USP(8) = New Double() {7.01, 77.35}
        USP(9) = New Double() {7.72, 93.44}
        USP(10) = New Double() {18.7, 103.45}
        USP(11) = New Double() {26.33, 99.56}
        USP(12) = New Double() {-15.58, 67.96}
        USP(13) = New Double() {-21.94, 102.46}
        USP(14) = New Double() {-12.42, 102.08}
        USP(15) = New Double() {4.92, 20.83}
        USP(16) = New Double() {6.89, 15.94}
        USP(17) = New Double() {8.59, 20.36}
        USP(18) = New Double() {14, 8.16}
        USP(19) = New Double() {12.03, 25.48}

    End Sub

    ''' <summary>
    ''' Fills five colour series of 7 or 9 rows each. The last rows of a series have smaller
    ''' tolerances, from 4 down to 2.
    ''' </summary>
    Private Function Initialize_PhEur() As Boolean
        Try
            ReDim Red(6)
            'gibt Lab, Toleranz ab, zu, oder ab->zu(-ab+zu)/2
            Red(0) = New Double() {70.3, 38, 63.4, 5, 5, 5}
            Red(1) = New Double() {75.4, 31.9, 51.6, 5, 5, 5}
            Red(2) = New Double() {81.4, 23.8, 37.4, 5, 5, 5}
            Red(3) = New Double() {85.3, 18.8, 28.8, 5, 5, 5}
            Red(4) = New Double() {89.3, 13.1, 20.2, 5, 5, 5}
            Red(5) = New Double() {94.5, 6.9, 10.6, 5, 5, 5}
            Red(6) = New Double() {97.6, 2.8, 4.6, 4, 4, 4}

            ReDim Brown(8)
            Brown(0) = New Double() {57.8, 16.2, 59.9, 5, 5, 5}
            Brown(1) = New Double() {67.6, 12.3, 50.4, 5, 5, 5}
            Brown(2) = New Double() {74.4, 8.7, 41.3, 5, 5, 5}
            Brown(3) = New Double() {81.5, 5.6, 33.4, 5, 5, 5}
            Brown(4) = New Double() {90, 1.7, 20.6, 5, 5, 5}
            Brown(5) = New Double() {95.9, 0, 9.9, 5, 5, 5}
            Brown(6) = New Double() {97.6, 0, 5.6, 4, 4, 4}
            Brown(7) = New Double() {99, 0, 3.4, 3, 3, 3}
            Brown(8) = New Double() {99.1, 0, 2, 2, 2, 2}

            ReDim BrownYellow(6)
            BrownYellow(0) = New Double() {77.9, 10, 62.7, 5, 5, 5}
            BrownYellow(1) = New Double() {82.3, 5.8, 54.9, 5, 5, 5}
            BrownYellow(2) = New Double() {87.8, 0, 49.4, 5, 5, 5}
            BrownYellow(3) = New Double() {93.2, -4.2, 32.7, 5, 5, 5}
            BrownYellow(4) = New Double() {97, -4.2, 19, 4, 4, 4}
            BrownYellow(5) = New Double() {99.2, -2.8, 8.8, 2, 2, 2}
            BrownYellow(6) = New Double() {99.5, -2.1, 4.8, 2, 2, 2}

            ReDim Yellow(6)
            Yellow(0) = New Double() {86, 4.9, 69.7, 5, 5, 5}
            Yellow(1) = New Double() {89.2, 0, 60.9, 5, 5, 5}
            Yellow(2) = New Double() {92.6, -4.4, 48.7, 5, 5, 5}
            Yellow(3) = New Double() {96.2, -6.4, 31.2, 5, 5, 5}
            Yellow(4) = New Double() {98.3, -5.8, 19.3, 5, 5, 5}
            Yellow(5) = New Double() {99.2, -3.1, 8.6, 4, 4, 4}
            Yellow(6) = New Double() {99.9, -1.8, 4.6, 3, 3, 3}

            ReDim GreenYellow(6)
            GreenYellow(0) = New Double() {96.2, -21.2, 66, 5, 5, 5}
            GreenYellow(1) = New Double() {97.5, -19.4, 51.3, 5, 5, 5}
            GreenYellow(2) = New Double() {98.7, -15.9, 36.2, 5, 5, 5}
            GreenYellow(3) = New Double() {99.6, -12.6, 25.8, 5, 5, 5}
            GreenYellow(4) = New Double() {99.7, -8.9, 17.1, 5, 5, 5}
            GreenYellow(5) = New Double() {99.8, -5.2, 9.4, 4, 4, 4}
            GreenYellow(6) = New Double() {99.9, -1.9, 3.1, 3, 3, 3}

            Return True
        Catch ex As Exception
            Me.WriteError("Function InitializePhEur", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns {grade, Y deviation, tolerance used, grade uncertainty, Y direction}. The grade is
    ''' the segment number plus the projected fraction along the segment between two adjacent
    ''' Gardner rows, using kx, ky and the uncertainties dkx and dky.
    ''' </summary>
    Friend Function Calculate_Gardner(ByVal kx As Double, ByVal ky As Double, ByVal Y As Double, ByVal dkx As Double, ByVal dky As Double) As Double()

        Dim d(4) As Double
        Dim FoundColor As Boolean = False
        ' Each cell stays -99 unless it is set later. d(4) remains -99 when Y lies inside the
        ' band, and d(3) remains -99 for grades 18 and 19.
        d(0) = -99
        d(1) = -99
        d(2) = -99
        d(3) = -99
        d(4) = -99
        Dim Yl As Double = 0
        Dim Yh As Double = 0
        Dim Yd As Double = 0
        Dim sqrYsum As Double = 0

        Dim i As Integer = 0
        Try
            ' Finds the segment with row i's kx ≤ kx < row i+1's kx.
            For i = 0 To 16 ' determine which color triangle
                If kx >= Gardner(i)(0) And kx < Gardner(i + 1)(0) Then
                    FoundColor = True
                    Exit For
                End If
            Next i

            ' When the loop completes without Exit For, i already ends at 17; both paths mean that
            ' no segment matched.
            If Not FoundColor Then i = 17
            If i = 17 Then
                ' kx below the first row is treated as the white-point triangle with grade 0.
                ' Above the last row, a margin of 0.0031 separates grade 18 from grade 19.
                If kx < Gardner(0)(0) Then d(0) = 0
                If kx >= Gardner(17)(0) Then
                    If kx > Gardner(17)(0) + 31 / 10000 Then
                        d(0) = 19
                    Else : d(0) = 18
                    End If
                End If

                If d(0) = 0 Then 'Weißpunkt
                    ' Projects the offset from the point (0.31006, 0.31616) onto the direction
                    ' (0.00764, 0.0144). The squared length of that direction is ≈ 0.0002657, the
                    ' divisor used below.
                    Yd = (764 / 100000) * (kx - 31006 / 100000)
                    Yd = Yd + (144 / 10000) * (ky - 31616 / 100000)

                    'Fehlerabschätzung
                    d(3) = (764 / 100000) * dkx
                    d(3) = d(3) + (144 / 10000) * dky
                End If
            Else
                ' This is the dot product of the segment vector and the point's offset from row i.
                d(0) = i + 1
                Yd = (Gardner(i + 1)(0) - Gardner(i)(0)) * (kx - Gardner(i)(0))
                Yd = Yd + (Gardner(i + 1)(1) - Gardner(i)(1)) * (ky - Gardner(i)(1))

                'Fehlerabschätzung
                d(3) = (Gardner(i + 1)(0) - Gardner(i)(0)) * dkx
                d(3) = d(3) + (Gardner(i + 1)(1) - Gardner(i)(1)) * dky

            End If 'i=17 (Weißpunktdreieck)

            ' For grades 18 and 19, Yd stays 0, so the grade is a whole number.
            If d(0) > 0 Then 'nicht Weißpunktdreieck
                ' The Y band comes from row i, the lower end of the segment, not from an
                ' interpolated value.
                Yl = Gardner(i)(2) - Gardner(i)(3)
                Yh = Gardner(i)(2) + Gardner(i)(3)

                If Y >= Yl And Y <= Yh Then
                    d(1) = 0
                    d(2) = 0
                Else
                    ' For example, with row 10 (nominal 45, deviation 4) the band is 41–49, so Y =
                    ' 52 gives d(1) = 7, d(2) = 4 and d(4) = 1.
                    d(1) = Math.Round(Y - Gardner(i)(2), 1)
                    d(2) = Gardner(i)(3)
                End If

                ' Dividing by the squared segment length turns the dot product into the fraction t
                ' along the segment, 0 at row i and 1 at row i+1.
                If i < 17 Then 'Rand 17 ist Gerade
                    'Normierung auf Geradenlänge
                    sqrYsum = (Gardner(i + 1)(0) - Gardner(i)(0)) ^ 2 + (Gardner(i + 1)(1) - Gardner(i)(1)) ^ 2
                    Yd = Yd / sqrYsum

                    'Fehlerabschätzung
                    d(3) = d(3) / sqrYsum

                End If
            Else 'Weißpunktdreieck
                ' The white-point band is 75–93. Outside it, d(1) is measured from the midpoint 84
                ' and d(2) is the half-width 9.
                Yl = 75
                Yh = 93
                If Y >= Yl And Y <= Yh Then
                    d(1) = 0
                    d(2) = 0
                Else
                    d(1) = Math.Round(Y - (Yl + Yh) / 2, 1) 'keine Toleranzspanne im Weißpunktdreieck
                    d(2) = 9
                End If

                'Normierung auf Geradenlänge
                Yd = Yd / 0.00026576

                'Fehlerabschätzung
                d(3) = d(3) / 0.00026576
                '!!!!!nicht edr Punkte von Glazunow!!!!!
            End If

            ' d(4) marks whether Y fell below (−1) or above (+1) the band.
            If Y < Yl Then d(4) = -1
            If Y > Yh Then d(4) = 1

            'Fehlerabschätzung
            d(3) = Math.Round(d(3), 2)
            ' For example, segment i = 0 with a point halfway along gives 1 + 0.5 = 1.5. In the
            ' white-point case the grade can come out negative.
            d(0) += Yd

            d(0) = Math.Round(d(0), 1)

        Catch ex As Exception
            ' After an exception, d keeps whatever was already set, with -99 in the cells not yet
            ' reached.
            Me.WriteError("Function Calculate_Gardner, kx = " & kx.ToString(CI) & ", ky = " & ky.ToString(CI) & ", Y = " & Y.ToString(CI), ex)
        End Try
        Return d
    End Function

End Class
