' Converts colour values between RGB, HSL, CIE XYZ, chromaticity coordinates, CIELAB, CIELUV,
' Hunter Lab and a DIN99-style space, and computes densities and propagated measurement errors.
' Most conversions come in pairs: an array overload unpacks elements 0 to 2 and forwards to a
' scalar overload. Each scalar overload fills a fresh array and logs exceptions through
' WriteError, often leaving -99 or 0 as a failure value. The two name lookups share the fields
' dsColor, dtColor and rowColor. OpenUSColor must fill them before the nearest-row scan runs, so
' each lookup reloads its table on every call.
Imports System.Math
Imports System.Globalization
Imports System.Xml
Imports System.IO
Imports System.Data
Imports System.Text


Partial Friend Class clsColor
    Implements System.IDisposable

    ''' <summary>
    ''' Expects channels on 0 to 255 and returns hue in degrees, then saturation and lightness in
    ''' percent. For example, RGB(255,0,0) gives max 1 and min 0, hue 60*(0-0)/1 = 0, L 50 and S
    ''' 100, so the result is (0,100,50). If all three come back as -99, the call failed.
    ''' </summary>
    Friend Function RGB_To_HSL(ByVal RGB() As Integer) As Double()
        Dim HSL(2) As Double
        'Set default to wrong values
        HSL(0) = -99
        HSL(1) = -99
        HSL(2) = -99
        Try
            Dim dblR, dblG, dblB As Double
            dblR = RGB(0) / 255
            dblG = RGB(1) / 255
            dblB = RGB(2) / 255
            ' The max and min of the scaled channels drive all three outputs: their sum gives
            ' lightness and their difference gives chroma.
            Dim dblMax As Double = Math.Max(dblR, Math.Max(dblG, dblB))
            Dim dblMin As Double = Math.Min(dblR, Math.Min(dblG, dblB))

            'Get hue
            If dblMax = dblMin Then
                'No hue exists
                HSL(0) = 0
            ElseIf dblMax = dblR Then
                'Between yellow and magenta
                HSL(0) = 60 * (dblG - dblB) / (dblMax - dblMin)
            ElseIf dblMax = dblG Then
                'Between cyan and yellow
                HSL(0) = (60 * (dblB - dblR)) / (dblMax - dblMin) + 120
            ElseIf dblMax = dblB Then
                'Between magenta and cyan
                HSL(0) = (60 * (dblR - dblG)) / (dblMax - dblMin) + 240
            End If

            'Get luminance
            HSL(2) = 100 * (dblMax + dblMin) / 2
            'Get the saturation
            If dblMax = dblMin Then
                'No saturation exists
                HSL(1) = 0
            ElseIf 0 < HSL(2) And HSL(2) <= 50 Then
                'Between black and greyscale
                HSL(1) = (100 * (dblMax - dblMin)) / (dblMax + dblMin)
            ElseIf HSL(2) > 50 Then
                'Between black and greyscale
                HSL(1) = (100 * (dblMax - dblMin)) / (2 - (dblMax + dblMin))
            End If

            ' Hue is rounded before it is wrapped. The red branch yields negative angles when blue
            ' exceeds green, e.g. -30 becomes 330.
            HSL(0) = Math.Round(HSL(0), 1)
            'Correct hue values
            If HSL(0) < 0 Then
                HSL(0) += 360
            End If
            If HSL(0) > 360 Then
                HSL(0) -= 360
            End If

            'Round saturation and luminance
            HSL(1) = Math.Round(HSL(1), 1)
            HSL(2) = Math.Round(HSL(2), 1)
            'Correct HSL value
            If HSL(1) > 100 Then
                HSL(1) = 100
            End If
            If HSL(1) < 0 Then
                HSL(1) = 0
            End If
            If HSL(2) > 100 Then
                HSL(2) = 0
            End If
            If HSL(2) < 0 Then
                HSL(2) = 100
            End If
        Catch myException As Exception
            ' Any exception restores the -99 sentinel in all three slots, so callers never get a
            ' half-filled result.
            WriteError("Function RGB_To_HSL", myException)
            HSL(0) = -99
            HSL(1) = -99
            HSL(2) = -99
        End Try
        Return HSL
    End Function

    ''' <summary>
    ''' Rebuilds tristimulus values from luminance Y and chromaticity x,y: X = x*Y/y and Z =
    ''' (1-x-y)*Y/y. For example, Y=100, x=0.3127, y=0.3290 gives X≈95.05 and Z≈108.91. A yk of 0
    ''' gives Infinity or NaN rather than an exception, because these are Double divisions.
    ''' </summary>
    Friend Shared Function Yxy_To_XYZ(ByVal Y As Double, ByVal xk As Double, ByVal yk As Double) As Double()
        Dim myXYZ(2) As Double
        myXYZ(0) = xk * Y / yk
        myXYZ(1) = Y
        myXYZ(2) = (1 - xk - yk) * Y / yk
        Return myXYZ
    End Function

    ''' <summary>
    ''' The array order is Y first, then x, then y, not x,y,Y.
    ''' </summary>
    Friend Shared Function Yxy_To_XYZ(ByVal Yxy As Double()) As Double()
        Return Yxy_To_XYZ(Yxy(0), Yxy(1), Yxy(2))
    End Function

    ''' <summary>
    ''' Forwards elements 0, 1 and 2 as X, Y and Z to the scalar overload.
    ''' </summary>
    Friend Function XYZ_To_xyz(ByVal myXYZ As Double()) As Double()
        Return XYZ_To_xyz(myXYZ(0), myXYZ(1), myXYZ(2))
    End Function

    ''' <summary>
    ''' Each component is divided by the sum X+Y+Z, and z is taken as the remainder so that x+y+z is
    ''' exactly 1. For example, (95.047,100,108.883) sums to 303.93 and gives x≈0.3127, y≈0.3290. A
    ''' zero sum produces NaN through Double division, not an exception.
    ''' </summary>
    Friend Function XYZ_To_xyz(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Dim myxyz(2) As Double
        Try
            myxyz(0) = X / (X + Y + Z)
            myxyz(1) = Y / (X + Y + Z)
            myxyz(2) = 1 - myxyz(0) - myxyz(1)

        Catch myException As Exception
            WriteError("From_XYZ_To_xyY, " & "X = " & X.ToString(CI) & ", " & "Y = " & Y.ToString(CI) & ", " & "Z = " & Z.ToString(CI), myException)
        End Try
        Return myxyz
    End Function

    Friend Function xy_To_usvs(ByVal xy As Double()) As Double()
        Return xy_To_usvs(xy(0), xy(1))
    End Function

    ''' <summary>
    ''' Gives the CIE 1976 u',v' coordinates from x,y through the shared denominator -2x+12y+3. For
    ''' example, x=0.3127, y=0.3290 gives a denominator of 6.3226, so u'≈0.1978 and v'≈0.4683. The
    ''' array has three slots; only the first two are set, and the third stays 0.
    ''' </summary>
    Friend Function xy_To_usvs(ByVal x As Double, ByVal y As Double) As Double()
        Dim uv(2) As Double
        Try
            uv(0) = (4 * x) / (-2 * x + 12 * y + 3)
            uv(1) = (9 * y) / (-2 * x + 12 * y + 3)

        Catch myException As Exception
            WriteError("From_xy_To_usvs, " & "X = " & x.ToString(CI) & ", " & "Y = " & y.ToString(CI), myException)
        End Try
        Return uv
    End Function

    Friend Function XYZ_To_Hunter(ByVal myXYZ As Double(), ByVal Xn As Double, ByVal Zn As Double, ByVal ka As Double, ByVal kb As Double) As Double()
        Return XYZ_To_Hunter(myXYZ(0), myXYZ(1), myXYZ(2), Xn, Zn, ka, kb)
    End Function

    ''' <summary>
    ''' Hunter Lab with Y on a 0 to 100 scale (Yn taken as 100). L = 100*sqrt(Y/100), and a and b
    ''' are the scaled differences X/Xn - Y/100 and Y/100 - Z/Zn divided by sqrt(Y/100). The
    ''' coefficients ka and kb are supplied by the caller.
    ''' </summary>
    Friend Function XYZ_To_Hunter(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Xn As Double, ByVal Zn As Double, ByVal ka As Double, ByVal kb As Double) As Double()
        Dim myHunter(2) As Double
        myHunter.Initialize()
        Try
            ' Slot 0 holds the unscaled square root at this point, because the a and b lines
            ' divide by it. It is multiplied by 100 only afterwards, so reordering these lines
            ' would change a and b by a factor of 100.
            myHunter(0) = (Y / 100) ^ 0.5
            myHunter(1) = ka * (X / Xn - Y / 100) / myHunter(0)
            myHunter(2) = kb * (Y / 100 - Z / Zn) / myHunter(0)
            myHunter(0) = Math.Round(100 * myHunter(0), 2)
            myHunter(1) = Math.Round(myHunter(1), 2)
            myHunter(2) = Math.Round(myHunter(2), 2)
        Catch myException As Exception
            WriteError("Function XYZ_To_Hunter", myException)
        End Try
        Return myHunter
    End Function

    Friend Function XYZ_To_Lab(ByVal myXYZ As Double(), ByVal Xn As Double, ByVal Zn As Double) As Double()
        Return XYZ_To_Lab(myXYZ(0), myXYZ(1), myXYZ(2), Xn, Zn)
    End Function

    ''' <summary>
    ''' CIELAB from FormelLAB applied to X/Xn, Y/100 and Z/Zn, so Y and the white point are expected
    ''' on the 0 to 100 scale. All three are rounded to 2 decimals, and only L is then clamped to
    ''' 0..100; a and b are left unbounded.
    ''' </summary>
    Friend Function XYZ_To_Lab(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Xn As Double, ByVal Zn As Double) As Double()
        Dim myLab(2) As Double
        myLab.Initialize()
        Try
            myLab(0) = 116 * FormelLAB(Y / 100) - 16
            myLab(1) = 500 * (FormelLAB(X / Xn) - FormelLAB(Y / 100))
            myLab(2) = 200 * (FormelLAB(Y / 100) - FormelLAB(Z / Zn))
            myLab(0) = Math.Round(myLab(0), 2)
            myLab(1) = Math.Round(myLab(1), 2)
            myLab(2) = Math.Round(myLab(2), 2)
            If myLab(0) > 100 Then
                myLab(0) = 100
            End If
            If myLab(0) < 0 Then
                myLab(0) = 0
            End If
        Catch myException As Exception
            WriteError("Function XYZ_To_Hunter", myException)
        End Try
        Return myLab
    End Function

    'Conversion of XYZ to CIELuv, Xn and Zn should be based on XYZn = 100
    Friend Function XYZ_To_Luv(ByVal myXYZ As Double(), ByVal Xn As Double, ByVal Zn As Double) As Double()
        Return XYZ_To_Luv(myXYZ(0), myXYZ(1), myXYZ(2), Xn, Zn)
    End Function

    'Conversion of XYZ to CIELuv, Xn and Zn should be based on XYZn = 100
    Friend Function XYZ_To_Luv(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Xn As Double, ByVal Zn As Double) As Double()
        Dim myLuv(2) As Double
        'Set defaults
        myLuv.Initialize()
        Try
            myLuv(0) = Math.Round(Get_L_Stern(Y), 2)
            If myLuv(0) > 100 Then
                myLuv(0) = 100
            End If
            If myLuv(0) < 0 Then
                myLuv(0) = 0
            End If

            Dim ustrich As Double = 4 * X / (X + 15 * Y + 3 * Z)
            Dim vstrich As Double = 9 * Y / (X + 15 * Y + 3 * Z)
            'Use Xn = 95.045, Yn = 100, Zn = 108.892 for Daylight, Illuminant D65
            'Use Xn = 98.07, Yn = 100, Zn = 118.23 for Daylight, Illuminant D55
            'Use Xn = 99.09, Yn = 100, Zn = 85.32 for Daylight, Illuminant D50
            'Use Xn = 109.80, Yn = 100, Zn = 35.50 for Incandescent lamp (Illuminant A)
            Dim ustrichn As Double = 4 * Xn / (Xn + 15 * 100 + 3 * Zn)
            ' With D65 (Xn=95.045, Zn=108.892) the denominator is 1921.72, giving u'n≈0.1978 and
            ' v'n≈0.4683. A sample equal to the white point therefore gets u* = v* = 0.
            Dim vstrichn As Double = 9 * 100 / (Xn + 15 * 100 + 3 * Zn)
            ' These lines use the already rounded and clamped L*, not the raw value.
            myLuv(1) = Math.Round(13 * myLuv(0) * (ustrich - ustrichn), 2)
            myLuv(2) = Math.Round(13 * myLuv(0) * (vstrich - vstrichn), 2)
        Catch myException As Exception
            WriteError("Function XYZ_To_Luv", myException)
        End Try
        Return myLuv
    End Function

    Friend Function Lab_To_XYZ(ByVal Lab As Double(), ByVal Xn As Double, ByVal Zn As Double) As Double()
        Return Lab_To_XYZ(Lab(0), Lab(1), Lab(2), Xn, Zn)
    End Function
    ''' <summary>
    ''' Takes the white point from MyOpener.Get_XYZnull and uses its elements 0 and 2 as Xn and Zn.
    ''' </summary>
    Friend Function Lab_To_XYZ(ByVal Lab As Double()) As Double()
        Dim XYZ() As Double = MyOpener.Get_XYZnull()
        Return Lab_To_XYZ(Lab(0), Lab(1), Lab(2), XYZ(0), XYZ(2))
    End Function

    ''' <summary>
    ''' Inverse of CIELAB. f_y = (L+16)/116, and f_x and f_z are offset from f_y by a/500 and b/200.
    ''' Above 6/29 each f is cubed; below it the linear segment (f - 16/116)*3*(6/29)^2 is used. For
    ''' example, L=50 gives f_y=0.5690, so Y=100*0.5690^3≈18.42.
    ''' </summary>
    Friend Function Lab_To_XYZ(ByVal L As Double, ByVal a As Double, ByVal b As Double, ByVal Xn As Double, ByVal Zn As Double) As Double()
        Dim myXYZ(2) As Double
        myXYZ(0) = -99
        myXYZ(1) = -99
        myXYZ(2) = -99
        Try
            Dim f_y As Double = (L + 16) / 116
            Dim f_x As Double = f_y + a / 500
            Dim f_z As Double = f_y - b / 200

            If f_y > (6 / 29) Then
                myXYZ(1) = 100 * (f_y) ^ 3
            Else
                myXYZ(1) = (f_y - 16 / 116) * 3 * (6 / 29) ^ 2 * 100
            End If
            If f_x > (6 / 29) Then
                myXYZ(0) = Xn * (f_x) ^ 3
            Else
                myXYZ(0) = (f_x - 16 / 116) * 3 * (6 / 29) ^ 2 * Xn
            End If
            If f_z > (6 / 29) Then
                myXYZ(2) = Zn * (f_z) ^ 3
            Else
                myXYZ(2) = (f_z - 16 / 116) * 3 * (6 / 29) ^ 2 * Zn
            End If
            ' Results are clamped to 0..Xn, 0..100 and 0..Zn, so out-of-gamut Lab inputs come back
            ' on the white-point bounds. The -99 values survive only if an exception occurs before
            ' assignment.
            If myXYZ(0) < 0 Then
                myXYZ(0) = 0
            End If
            If myXYZ(1) < 0 Then
                myXYZ(1) = 0
            End If
            If myXYZ(2) < 0 Then
                myXYZ(2) = 0
            End If
            If myXYZ(0) > Xn Then
                myXYZ(0) = Xn
            End If
            If myXYZ(1) > 100 Then
                myXYZ(1) = 100
            End If
            If myXYZ(2) > Zn Then
                myXYZ(2) = Zn
            End If
        Catch myException As Exception
            WriteError("Function Lab_To_XYZ", myException)
        End Try
        Return myXYZ
    End Function

    Friend Function Lab_To_Lab99(ByVal Lab As Double()) As Double()
        Return Lab_To_Lab99(Lab(0), Lab(1), Lab(2))
    End Function

    ''' <summary>
    ''' DIN99-style transform. L99 = 105.51*ln(1+0.0158L), so L=50 gives 105.51*ln(1.79)≈61.43. Then
    ''' a,b are rotated by 16 degrees with the new b scaled by 0.7, and the chroma of that result is
    ''' compressed logarithmically.
    ''' </summary>
    Friend Function Lab_To_Lab99(ByVal L As Double, ByVal a As Double, ByVal b As Double) As Double()
        Dim myLab99(2) As Double
        'Reset values
        myLab99.Initialize()
        Try
            Dim myH As Double
            Dim myM99, myC, mys, mya99, myb99, myC99 As Double
            ' The names are swapped relative to their values: myC holds sin(16°) and mys holds
            ' cos(16°). The rotation lines use them accordingly.
            myC = Abs(Sin(16 * PI / 180))
            mys = Abs(Cos(16 * PI / 180))
            myLab99(0) = 105.51 * Log(1 + 0.0158 * L, Math.E)
            mya99 = a * mys + b * myC
            myb99 = -0.7 * a * myC + 0.7 * b * mys
            myC99 = (mya99 ^ 2 + myb99 ^ 2) ^ 0.5
            ' The angle from ArcTan is used only to rebuild a99 and b99 at the compressed chroma
            ' M99. A grey input has C99 = 0, so M99 = 0 and both outputs are 0 whatever the angle.
            myH = ArcTan(myb99, mya99)
            myM99 = Log(1 + 0.045 * myC99, Math.E) / 0.045
            myLab99(1) = myM99 * Cos(myH)
            myLab99(2) = myM99 * Sin(myH)
        Catch myException As Exception
            WriteError("Function Lab_To_Lab99", myException)
        End Try
        Return myLab99
    End Function

    Friend Function Luv_To_XYZ(ByVal Luv As Double(), ByVal Xn As Double, ByVal Zn As Double) As Double()
        Return Luv_To_XYZ(Luv(0), Luv(1), Luv(2), Xn, Zn)
    End Function


    ''' <summary>
    ''' Inverse of CIELUV. Y comes from the cube branch above L 7.99 and from L/903.3 below it, and
    ''' is then scaled to 0 to 100. X and Z are solved from the linear pair Z = a*X + b and Z = c*X
    ''' + d. For example, L=100, u=v=0 with D65 gives a≈6.407, b=-500 and d≈140.6, so X≈95.04 and
    ''' Z≈108.9.
    ''' </summary>
    Friend Function Luv_To_XYZ(ByVal L As Double, ByVal u As Double, ByVal v As Double, ByVal Xn As Double, ByVal Zn As Double) As Double()
        Dim myXYZ(2) As Double
        myXYZ.Initialize()
        Try
            If L > 7.99 Then
                myXYZ(1) = ((L + 16) / 116) ^ 3
            Else
                myXYZ(1) = L / 903.3
            End If
            myXYZ(1) *= 100
            Dim ustrichn As Double = (4 * Xn) / (Xn + 15 * 100 + 3 * Zn)
            Dim vstrichn As Double = (9 * 100) / (Xn + 15 * 100 + 3 * Zn)
            Dim a As Double = ((52 * L) / (u + 13 * L * ustrichn) - 1) / 3
            Dim b As Double = -5 * myXYZ(1)
            Dim c As Double = -1 / 3
            Dim d As Double = myXYZ(1) * ((39 * L) / (v + 13 * L * vstrichn) - 5)
            myXYZ(0) = Math.Round((d - b) / (a - c), 2)
            myXYZ(1) = Math.Round(myXYZ(1), 2)
            ' Z is computed from X after X has been rounded to 2 decimals. Only negatives are
            ' clipped to 0 below; no upper clamp is applied.
            myXYZ(2) = Math.Round(myXYZ(0) * a + b, 2)
            If myXYZ(0) < 0 Then
                myXYZ(0) = 0
            End If
            If myXYZ(1) < 0 Then
                myXYZ(1) = 0
            End If
            If myXYZ(2) < 0 Then
                myXYZ(2) = 0
            End If
        Catch myException As Exception
            WriteError("Function Luv_To_XYZ", myException)
        End Try
        Return myXYZ
    End Function

    Friend Function Lab99_To_Lab(ByVal Lab99 As Double()) As Double()
        Return Lab99_To_Lab(Lab99(0), Lab99(1), Lab99(2))
    End Function

    ''' <summary>
    ''' Inverse of Lab_To_Lab99. Exp undoes each logarithm, and 0.279252 is 16 degrees in radians. b
    ''' is divided by 0.7 before rotating back, which undoes the forward scaling. For example,
    ''' L99=61.43 gives (exp(0.5822)-1)/0.0158≈50.
    ''' </summary>
    Friend Function Lab99_To_Lab(ByVal L99 As Double, ByVal a99 As Double, ByVal b99 As Double) As Double()
        Dim myLab(2) As Double
        myLab.Initialize()
        Try
            Dim myC99 As Double = Math.Sqrt(a99 ^ 2 + b99 ^ 2)
            Dim mya, myb, myM99 As Double
            Dim myH99 As Double = ArcTan(b99, a99)
            myM99 = (Exp(0.045 * myC99) - 1) / 0.045
            mya = myM99 * Cos(myH99)
            myb = myM99 * Sin(myH99)
            myLab(0) = Math.Round((Exp(L99 / 105.51) - 1) / 0.0158, 2)
            myLab(1) = Math.Round(mya * Cos(0.279252) - myb / 0.7 * Sin(0.279252), 2)
            myLab(2) = Math.Round(mya * Sin(0.279252) + myb / 0.7 * Cos(0.279252), 2)
        Catch myException As Exception
            WriteError("Function Lab99_To_Lab", myException)
        End Try
        Return myLab
    End Function

    ''' <summary>
    ''' The array named Lab carries Hunter L, a and b in elements 0 to 2.
    ''' </summary>
    Friend Function Hunter_To_XYZ(ByVal Lab As Double(), ByVal Xn As Double, ByVal Zn As Double, ByVal ka As Double, ByVal kb As Double) As Double()
        Return Hunter_To_XYZ(Lab(0), Lab(1), Lab(2), Xn, Zn, ka, kb)
    End Function

    ''' <summary>
    ''' Algebraic inverse of XYZ_To_Hunter: Y = 100*(L/100)^2 and X/Xn = L*a/(100ka) + (L/100)^2,
    ''' with Z handled the same way using kb. For example, L=50, a=b=0 gives Y=25, X=0.25*Xn and
    ''' Z=0.25*Zn. Results are rounded to 3 decimals. A ka or kb of 0 yields Infinity or NaN.
    ''' </summary>
    Friend Function Hunter_To_XYZ(ByVal L As Double, ByVal a As Double, ByVal b As Double, ByVal Xn As Double, ByVal Zn As Double, ByVal ka As Double, ByVal kb As Double) As Double()
        Dim X(2) As Double
        X.Initialize()
        Try
            X(1) = Math.Round(100 * (L / 100) ^ 2, 3)
            X(0) = Math.Round(Xn * (L * a / (100 * ka) + (L / 100) ^ 2), 3)
            X(2) = Math.Round(Zn * ((L / 100) ^ 2 - L * b / (100 * kb)), 3)
        Catch myException As Exception
            WriteError("Function HunterLab_To_XYZ", myException)
        End Try
        Return X
    End Function

    ''' <summary>
    ''' Tab 0 loads us_color.xml; any other value loads munsell.xml. A missing file exits silently,
    ''' leaving dsColor and dtColor as they were.
    ''' </summary>
    Private Sub OpenUSColor(ByVal Tab As Integer)
        Try
            Dim strFile, strEncrypt As String
            Dim strCheck As String
            Dim strHash As String
            Dim strName As String = String.Empty
            Dim myEncoding As Text.Encoding
            If Tab = 0 Then
                strName = frmUVIS.Data_Path & "\cielab\us_color.xml"
            Else
                strName = frmUVIS.Data_Path & "\cielab\munsell.xml"
            End If
            If Not File.Exists(strName) Then Exit Sub

            ' The file is read as windows-1252 and split at the first run of three ChrW(1)
            ' characters. The text before the run is the payload, and the text after it must equal
            ' MyParent.CreateHash of the payload. A missing separator or a mismatched hash plays
            ' the Hand sound and exits before any table is replaced.
            myEncoding = Text.Encoding.GetEncoding("windows-1252")
            strFile = MyParent._Writer.ReadText(strName, FileMode.Open, myEncoding)
            strCheck = ChrW(1) & ChrW(1) & ChrW(1)
            Dim Pos As Integer = strFile.IndexOf(strCheck, StringComparison.CurrentCulture)
            If Pos < 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Pos + 3 skips the three separator characters. Remove(Pos) then keeps only the
            ' payload, which is the part that is hashed and decrypted.
            strEncrypt = strFile.Substring(Pos + 3)
            strFile = strFile.Remove(Pos)
            strHash = MyParent.CreateHash(strFile)
            If strEncrypt <> strHash Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            MyParent._Encryptor.Set_Data = strFile
            MyParent._Encryptor.Decrypt()
            strFile = MyParent._Encryptor.Get_Data
            ' The decrypted XML goes through the temporary file tmp2.xml because DS_Read_XML reads
            ' from a path. The file is deleted right after reading.
            strName = frmUVIS.Data_Path & "\cielab\tmp2.xml"
            MyParent._Writer.SaveText(strFile, strName, FileMode.Create, myEncoding)
            ' The previous DataSet is disposed before the new one is created, so only one loaded
            ' table is held at a time.
            If Not dsColor Is Nothing Then
                dsColor.Dispose()
                dsColor = Nothing
            End If
            dsColor = New DataSet
            dsColor.Locale = CI
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(strName, dsColor, myEncoding)
            File.Delete(strName)
            ' The second table of the DataSet (index 1) becomes dtColor, the table that the lookup
            ' methods scan.
            dtColor = dsColor.Tables(1)
        Catch myException As Exception
            WriteError("Sub OpenUSColor, Tab = " & Tab.ToString(CI), myException)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads us_color.xml and returns column 1 of the row whose columns 2 to 5 are nearest to
    ''' (c,m,y,k) by Euclidean distance. It returns "---" when no table is available or no row is
    ''' closer than 999999. If the load exits early, the table from the previous successful load is
    ''' scanned instead.
    ''' </summary>
    Friend Function GetXFarbe(ByVal c As Double, ByVal m As Double, ByVal y As Double, ByVal k As Double) As String
        OpenUSColor(0)
        Dim find As String = "---"
        Try
            Dim DeltaC As Double = 0
            Dim minC As Double = 999999
            Dim cmin, mmin, ymin, kmin As Double
            cmin = 0 : mmin = 0 : ymin = 0 : kmin = 0
            If IsNothing(dtColor) = False Then
                For i As Integer = 0 To dtColor.Rows.Count - 1
                    rowColor = dtColor.Rows(i)
                    cmin = CDbl(rowColor.Item(2)) : mmin = CDbl(rowColor.Item(3)) : ymin = CDbl(rowColor.Item(4)) : kmin = CDbl(rowColor.Item(5))
                    DeltaC = Pow(m - mmin, 2) + Pow(y - ymin, 2) + Pow(c - cmin, 2) + Pow(k - kmin, 2)
                    DeltaC = Sqrt(DeltaC)
                    ' Strict less-than keeps the first of several rows at equal distance.
                    If DeltaC < minC Then
                        minC = DeltaC
                        find = rowColor.Item(1).ToString()
                    End If
                Next i
            End If
        Catch myException As Exception
            WriteError("Function GetXFarbe", myException)
        End Try
        Return find
    End Function

    ''' <summary>
    ''' Reloads munsell.xml and matches (x, y, Yc) against columns 4, 5 and 6 by unweighted
    ''' Euclidean distance. The text returned concatenates column 1 and column 2, a slash, then
    ''' column 3. "---" has the same meaning as in GetXFarbe.
    ''' </summary>
    Friend Function GetMunsell(ByVal x As Double, ByVal y As Double, ByVal Yc As Double) As String
        OpenUSColor(1)
        Dim find As String = "---"
        Try
            Dim DeltaC As Double = 0
            Dim minC As Double = 999999
            Dim ax, ay, ayl As Double
            ax = 0 : ay = 0 : ayl = 0
            If IsNothing(dtColor) = False Then
                For i As Integer = 0 To dtColor.Rows.Count - 1
                    rowColor = dtColor.Rows(i)
                    ax = CDbl(rowColor.Item(4)) : ay = CDbl(rowColor.Item(5)) : ayl = CDbl(rowColor.Item(6))
                    DeltaC = Pow(x - ax, 2) + Pow(y - ay, 2) + Pow(Yc - ayl, 2)
                    DeltaC = Sqrt(DeltaC)
                    If DeltaC < minC Then
                        minC = DeltaC
                        find = rowColor.Item(1).ToString() & rowColor.Item(2).ToString() & "/" & rowColor.Item(3).ToString()
                    End If
                Next i
            End If
        Catch myException As Exception
            WriteError("Function GetMunsell", myException)
        End Try
        Return find
    End Function

    ''' <summary>
    ''' CIE lightness from FormelLAB(Y/100), so Y is on a 0 to 100 scale. Only the upper bound is
    ''' clamped before rounding to 2 decimals.
    ''' </summary>
    Friend Function Get_L_Stern(ByVal Y As Double) As Double
        Dim myL As Double = -99
        'Calculate the CIE Lightness
        myL = 116 * FormelLAB(Y / 100) - 16
        If myL > 100 Then myL = 100
        myL = Math.Round(myL, 2)
        Return myL
    End Function

    ''' <summary>
    ''' Returns -99 when Xn is 0; otherwise 500 times the FormelLAB difference of X/Xn and Y/100.
    ''' </summary>
    Friend Function Get_a_Stern(ByVal X As Double, ByVal Xn As Double, ByVal Y As Double) As Double
        Dim mya As Double = -99
        If Xn <> 0 Then
            mya = FormelLAB(X / Xn)
            mya = 500 * (mya - FormelLAB(Y / 100))
            mya = Math.Round(mya, 2)
        End If
        Return mya
    End Function

    ''' <summary>
    ''' Returns -99 when Zn is 0; otherwise 200 times the FormelLAB difference of Y/100 and Z/Zn.
    ''' </summary>
    Friend Function Get_b_Stern(ByVal Y As Double, ByVal Z As Double, ByVal Zn As Double) As Double
        Dim myb As Double = -99
        If Zn <> 0 Then
            myb = FormelLAB(Y / 100)
            myb = 200 * (myb - FormelLAB(Z / Zn))
            myb = Math.Round(myb, 2)
        End If
        Return myb
    End Function

    ''' <summary>
    ''' Optical density -log10(X/XN). For example, X=10, XN=100 gives 1. The Double division and
    ''' Log10 give Infinity or NaN for zero or negative ratios rather than throwing.
    ''' </summary>
    Friend Shared Function Get_Density(ByVal X As Double, ByVal XN As Double) As Double
        Dim myD As Double = -99
        Try
            myD = X / XN
            myD = -1 * Log10(myD)
            Get_Density = myD
        Catch myException As Exception
            Get_Density = -99
        End Try
    End Function

    ''' <summary>
    ''' Propagated density error dX/(X*ln 10), because XN cancels out of the expression. For
    ''' example, X=10, dX=0.5 gives 0.5/23.026≈0.0217.
    ''' </summary>
    Friend Shared Function Get_DeltaDensity(ByVal X As Double, ByVal dX As Double, ByVal XN As Double) As Double
        Dim mydD As Double = -99
        Try
            mydD = X / XN
            mydD *= Log(10)
            mydD = 1 / mydD
            mydD = Abs(mydD * dX / XN)
            Get_DeltaDensity = mydD
        Catch myException As Exception
            Get_DeltaDensity = -99
        End Try
    End Function

    ''' <summary>
    ''' Hue angle in degrees from 0 to 360 for an (a,b) pair. A zero A is handled first to avoid
    ''' B/A, giving 0, 90 or 270. Atan covers -90..90; A&lt;0 adds 180, and B&lt;0 with A&gt;0 adds
    ''' 360. For example, (-1,-1) gives 45+180=225, and (1,-1) gives -45+360=315.
    ''' </summary>
    Friend Function Get_H(ByVal A As Double, ByVal B As Double) As Double
        Dim myH As Double = -9999

        Try
            If A = 0 Then
                If B = 0 Then
                    Return 0
                Else
                    If B > 0 Then
                        myH = 90
                    Else
                        myH = 270
                    End If
                    Return myH
                End If
            End If
            myH = Atan(B / A)
            myH = myH * 180 / PI
            If A < 0 Then
                myH += 180
            End If
            If B < 0 And A > 0 Then
                myH += 360
            End If
            myH = Math.Round(myH, 1)

        Catch myException As Exception
            WriteError("Function Get_H, " & "A = " & A.ToString(CI) & ", " & "B = " & B.ToString(CI), myException)
        End Try
        Return myH
    End Function

    ''' <summary>
    ''' Chroma as the length of (A,B), rounded to 1 decimal; (3,4) gives 5.
    ''' </summary>
    Friend Shared Function Get_C_Stern(ByVal A As Double, ByVal B As Double) As Double
        Dim myC As Double = Math.Sqrt(A ^ 2 + B ^ 2)
        myC = Math.Round(myC, 1)
        Return myC
    End Function

    ''' <summary>
    ''' Hunter L = 100*sqrt(Y/100), rounded to 2 decimals and capped at 100.
    ''' </summary>
    Friend Shared Function Get_Hunter_L(ByVal Y As Double) As Double
        Get_Hunter_L = -99
        Get_Hunter_L = (Y / 100) ^ 0.5
        Get_Hunter_L = Math.Round(100 * Get_Hunter_L, 2)
        If Get_Hunter_L > 100 Then
            Get_Hunter_L = 100
        End If
    End Function

    ''' <summary>
    ''' Returns -99 when Xn is 0. The square root is kept unscaled so that a uses the same formula
    ''' as XYZ_To_Hunter.
    ''' </summary>
    Friend Shared Function Get_Hunter_a(ByVal X As Double, ByVal Xn As Double, ByVal Y As Double, ByVal k As Double) As Double
        Get_Hunter_a = -99
        If Xn <> 0 Then
            Dim L As Double = (Y / 100) ^ 0.5
            Get_Hunter_a = k * (X / Xn - Y / 100) / L
            Get_Hunter_a = Math.Round(Get_Hunter_a, 2)
        End If
    End Function

    ''' <summary>
    ''' Returns -99 when Zn is 0; otherwise it mirrors Get_Hunter_a using Y/100 - Z/Zn.
    ''' </summary>
    Friend Shared Function Get_Hunter_b(ByVal Y As Double, ByVal Z As Double, ByVal Zn As Double, ByVal k As Double) As Double
        Get_Hunter_b = -99
        If Zn <> 0 Then
            Dim L As Double = (Y / 100) ^ 0.5
            Get_Hunter_b = k * (Y / 100 - Z / Zn) / L
            Get_Hunter_b = Math.Round(Get_Hunter_b, 2)
        End If
    End Function

    ''' <summary>
    ''' Returns u* and v* (rounded to 1 decimal) in slots 0 and 1, and their propagated errors
    ''' (unrounded) in slots 2 and 3. k1 and k3 are the u',v' denominators of the sample and the
    ''' white point. Each error combines the error in L with the chromaticity error through the
    ''' derivative terms. On an exception the values become -99 and the errors 0.
    ''' </summary>
    Friend Function Get_uv_Stern(ByVal x As Double, ByVal xn As Double, ByVal y As Double, ByVal yn As Double, ByVal L As Double, ByVal dL As Double, ByVal dx As Double, ByVal dy As Double) As Double()
        Dim myuv(3) As Double
        Try
            Dim k1, k2, k3 As Double
            k1 = 12 * y - 2 * x + 3
            k2 = 12 * dy + 2 * dx
            k3 = 12 * yn - 2 * xn + 3
            Dim myu As Double = 4 * x / k1
            Dim new_un As Double = 4 * xn / k3
            Dim myv As Double = 9 * y / k1
            Dim new_vn As Double = 9 * yn / k3
            Dim dudx As Double = 4 * dx / k1 + 4 * x * k2 / (k1 ^ 2)
            Dim dvdy As Double = 9 * dy / k1 + 9 * y * k2 / (k1 ^ 2)
            myuv(0) = Math.Round(13 * L * (myu - new_un), 1)
            myuv(1) = Math.Round(13 * L * (myv - new_vn), 1)
            myuv(2) = 13 * dL * (myu - new_un) + 13 * L * dudx
            myuv(3) = 13 * dL * (myv - new_vn) + 13 * L * dvdy
        Catch myException As Exception
            WriteError("Function Get_u_Stern, " & "x = " & x.ToString(CI) & ", " & "xn = " & xn.ToString(CI) & "y = " & y.ToString(CI) & ", " & "yn = " & yn.ToString(CI) & ", " & "L = " & L.ToString(CI), myException)

            myuv(0) = -99
            myuv(1) = -99
            myuv(2) = 0
            myuv(3) = 0
        End Try

        Return myuv
    End Function

    ''' <summary>
    ''' Error of the hue angle atan(B/A): the absolute contributions of fB and fA through the
    ''' derivative 1/(1+(B/A)^2) are summed and then converted to degrees. For example, A=10, B=0,
    ''' fA=fB=1 gives 0.1 rad, which is about 5.7 degrees.
    ''' </summary>
    Friend Function Get_Error_Hunter_H(ByVal A As Double, ByVal fA As Double, ByVal B As Double, ByVal fB As Double) As Double
        Dim mydH As Double = -99
        Try
            mydH = Abs(1 / (1 + (B / A) ^ 2) * fB / A)
            mydH += Abs(1 / (1 + (B / A) ^ 2) * fA * B / A ^ 2)
            mydH = Math.Round(mydH * 180 / PI, 1)
        Catch myException As Exception
            WriteError("Function Get_Error_Hunter_H, " & "A = " & A.ToString(CI) & ", " & "fA = " & fA.ToString(CI) & "B = " & B.ToString(CI) & ", " & "fB = " & fB.ToString(CI), myException)
        End Try
        Return mydH
    End Function
    ''' <summary>
    ''' Error of chroma sqrt(A²+B²) as the sum of |A*fA|/C and |B*fB|/C. For example, A=3, B=4,
    ''' fA=fB=1 gives 0.6+0.8=1.4.
    ''' </summary>
    Friend Function Get_Error_Hunter_C(ByVal A As Double, ByVal fA As Double, ByVal B As Double, ByVal fB As Double) As Double
        Dim mydCh As Double = -99
        Try
            mydCh = Math.Abs(A * fA / Math.Sqrt(A ^ 2 + B ^ 2))
            mydCh += Math.Round(Math.Abs(B * fB / Math.Sqrt(A ^ 2 + B ^ 2)), 2)
        Catch myException As Exception
            WriteError("Function Get_Error_Hunter_C, " & "A = " & A.ToString(CI) & ", " & "fA = " & fA.ToString(CI) & "B = " & B.ToString(CI) & ", " & "fB = " & fB.ToString(CI), myException)
        End Try
        Return mydCh
    End Function
    Friend Function Get_Error_Hunter_Lab(ByVal X As Double, ByVal fX As Double, _
    ByVal Y As Double, ByVal fY As Double, ByVal Z As Double, ByVal fZ As Double, _
    ByVal Xn As Double, ByVal Yn As Double, ByVal fYn As Double, ByVal Zn As Double, _
    ByVal k1 As Double, ByVal k2 As Double) As Double()
        ' Error estimates for Hunter L, a and b, each rounded to 1 decimal. All three stay -99 if
        ' the calculation throws, for instance through a negative Y/Yn under the square root.
        Dim myError(2) As Double
        myError(0) = -99
        myError(1) = -99
        myError(2) = -99
        Try
            Dim L As Double = (Y / Yn) ^ 0.5
            'Get error for Lab*
            Dim myErrorL As Double = Math.Abs(fYn / (2 * Yn * L)) * 100
            myError(0) = 100 * myErrorL
            myError(1) = Math.Abs(k1 * (fX / Xn + fY / Yn) / L + (k1 * myErrorL * (X / Xn - Y / Yn)) / L ^ 2)
            myError(2) = Math.Abs(k2 * (fY / Yn + fZ / Zn) / L + (k2 * myErrorL * (Y / Yn - Z / Zn)) / L ^ 2)
            myError(0) = Math.Round(myError(0), 1)
            myError(1) = Math.Round(myError(1), 1)
            myError(2) = Math.Round(myError(2), 1)
        Catch myException As Exception
            WriteError("Function Get_Error_Hunter_Lab", myException)
        End Try
        Return myError
    End Function
    ''' <summary>
    ''' Hue difference ΔH = 2*sqrt(C0*C1)*sin(dh/2), with dh in degrees. For example, C0=C1=10 and
    ''' dh=60 give 2*10*sin 30° = 10.
    ''' </summary>
    Friend Function Get_Delta_H(ByVal C0 As Double, ByVal C1 As Double, ByVal dh As Double) As Double
        Dim mydH As Double = -99
        Try
            mydH = 2 * (C0 * C1) ^ 0.5
            mydH = mydH * Math.Sin(dh / 2 * PI / 180)
            mydH = Math.Round(mydH, 1)
        Catch myException As Exception
            WriteError("Function Get_Delta_H, " & "C0 = " & C0.ToString(CI) & ", " & "C1 = " & C1.ToString(CI) & ", " & "dh = " & dh.ToString(CI), myException)
        End Try
        Return Math.Round(mydH, 2)
    End Function
End Class
