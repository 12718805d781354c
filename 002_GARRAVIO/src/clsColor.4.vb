' Converts colour values between CIE XYZ, xyY chromaticity, device RGB, HSB, CMYK and YUV, and
' moves XYZ values between reference white points through a family of From_X_To_Y wrappers. Each
' wrapper calls its matching setup routine, then Calc with the input, and returns the XYZ field
' afterwards, so the setup-then-Calc order matters and the result comes from instance state.
' XYZ_To_RGB reads the RGB type from MyParent._Color_Settings and uses it to choose a target white
' point, adapts the input according to ColorType through those wrappers, multiplies by the matrix
' GetMatrix builds (cached in MA and keyed by OldMatrix), and then applies GetGamma's transfer
' curve. RGB_To_XYZ runs the same path backwards through the inverse of the cached matrix. The
' conversions wrapped in Try report failures to WriteError and return zeros or -99 sentinels
' rather than throwing.
Partial Friend Class clsColor
    Implements IDisposable

#Region "Variables"

    '(Based on: http://www.easyrgb.com/math.php?MATH=M2#text2 )

    '##############   Adobe RGB (D65)
    ' X =      0.576700 R +      0.185556 G +      0.188212 B
    ' Y =      0.297361 R +      0.627355 G +      0.075285 B
    ' Z =      0.027034 R +      0.070687 G +      0.991108 B

    '##############   Wide Gamut RGB (D50) 
    ' X =      0.7161046 R +      0.1009296 G +      0.1471858 B
    ' Y =      0.2581874 R +      0.7249378 G +      0.0168748 B
    ' Z =      0.0000000 R +      0.0517813 G +      0.7734287 B

    '################ sRGB (D65) 

    ' X =      0.4124564 R +      0.3575761 G +      0.1804375 B
    ' Y =      0.2126729 R +      0.7151522 G +      0.0721750 B
    ' Z =      0.0193339 R +      0.1191920 G +      0.9503041 B
    '###########


    ' MATRIX PROTOTYPE:
    '(XYZ) = (Matrix)*(RGB)
    'For sRGB(D65), ITU-R BT.709 primaries and white point D65
    ' X =      0.4124564 R +      0.3575761 G +      0.1804375 B
    ' Y =      0.2126729 R +      0.7151522 G +      0.0721750 B
    ' Z =      0.0193339 R +      0.1191920 G +      0.9503041 B
    '(RGB) = (Matrix)^-1*(XYZ)
    ' R =      3.2404542 X -      1.5371385 Y -      0.4985314 Z
    ' G =     -0.9692660 X +      1.8760108 Y +      0.0415560 Z
    ' B =      0.0556434 X -      0.2040259 Y +      1.0572252 Z


#End Region

    ''' <summary>
    ''' This shows the pattern every From_ wrapper follows: the setup call must come before Calc, or
    ''' Calc would run with whatever white-point pair an earlier conversion left behind. The caller
    ''' gets the XYZ field as Calc left it, not an array built in this method.
    ''' </summary>
    Friend Function From_D65_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D65_To_D75()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D65_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D65_To_E()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D75_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_A()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D75_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_C()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D75_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_D50()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D75_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_D55()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D75_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_E()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' XYZ_To_RGB calls this for the D65 RGB types when ColorType is 5.
    ''' </summary>
    Friend Function From_D75_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D75_To_D65()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D50_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_A()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D50_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_C()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' Follows the same setup-then-Calc order, here with the D50 to D75 pair.
    ''' </summary>
    Friend Function From_D50_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_D75()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D50_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_D55()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' XYZ_To_RGB calls this for the D65 RGB types when ColorType is 3.
    ''' </summary>
    Friend Function From_D50_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_D65()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D50_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D50_To_E()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D55_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_A()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D55_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_C()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' XYZ_To_RGB calls this for the D50 RGB types when ColorType is 4.
    ''' </summary>
    Friend Function From_D55_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_D50()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_D55_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_D65()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D55_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_D75()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_D55_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call D55_To_E()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_E_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_A()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_E_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_C()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' XYZ_To_RGB calls this for the D65 RGB types when ColorType is 6.
    ''' </summary>
    Friend Function From_E_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_D65()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_E_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_D50()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function


    Friend Function From_E_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_D55()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    Friend Function From_E_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Call E_To_D75()
        Call Calc(X, Y, Z)
        Return XYZ
    End Function

    ''' <summary>
    ''' Finds the chromaticity x and y as each component's share of X+Y+Z, and passes luminance Y
    ''' through unchanged. For example, X=95.047, Y=100, Z=108.883 give a sum of 303.93, so
    ''' x=0.3127, y=0.329 and Y=100.
    ''' </summary>
    Friend Shared Function From_XYZ_To_xyY(ByVal aXYZ() As Double) As Double()
        Dim D As Double
        Dim xyY(2) As Double
        D = (aXYZ(0) + aXYZ(1) + aXYZ(2))
        ' An all-zero input would divide by zero. Replacing the sum with 1 makes black return 0,
        ' 0, 0 instead of NaN.
        If D = 0 Then D = 1
        xyY(0) = (aXYZ(0) / D) '1
        xyY(1) = (aXYZ(1) / D) '2
        ' The third slot keeps the original Y scale (0..100 for the inputs used elsewhere here),
        ' unlike the two ratios, which fall between 0 and 1.
        xyY(2) = (aXYZ(1)) '3

        ' All three values are rounded to four decimals, so repeated conversions through this
        ' method lose precision past that point.
        xyY(0) = Math.Round(xyY(0), 4)
        xyY(1) = Math.Round(xyY(1), 4)
        xyY(2) = Math.Round(xyY(2), 4)

        Return xyY
    End Function

    ''' <summary>
    ''' Packs the scalars into a three-element array and forwards to the array overload, so both
    ''' overloads share one result.
    ''' </summary>
    Friend Shared Function From_XYZ_To_xyY(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Dim aXYZ(2) As Double

        aXYZ(0) = X
        aXYZ(1) = Y
        aXYZ(2) = Z

        Return From_XYZ_To_xyY(aXYZ)
    End Function

    ''' <summary>
    ''' Packs X, Y and Z into a local array and forwards to the array overload. The local named XYZ
    ''' hides the class field of that name only inside this method.
    ''' </summary>
    Friend Function XYZ_To_RGB(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Integer()
        Dim XYZ(2) As Double
        XYZ(0) = X
        XYZ(1) = Y
        XYZ(2) = Z

        Return XYZ_To_RGB(XYZ)
    End Function

    ''' <summary>
    ''' Turns XYZ (0..100) into 0..255 RGB for the RGB type currently selected in settings. It first
    ''' adapts the white point to the one that RGB type uses, then applies the cached matrix, then
    ''' the gamma or sRGB curve, and finally clamps each channel.
    ''' </summary>
    Friend Function XYZ_To_RGB(ByVal XYZ2() As Double) As Integer()
        Dim intRGB(2) As Double
        Dim intX, intY, intZ As Double
        Dim Return_RGB(2) As Integer
        Dim j As Integer
        Dim I As Integer

        Dim m_GammaValue As Double

        Dim D65() As Double

        ' int X, Y and Z input refer to a D65/2° standard illuminant.
        intX = XYZ2(0) ': X value (0...100)
        ' Only the first three elements of XYZ2 are read; a shorter array throws inside the Try
        ' and the method returns 0, 0, 0.
        intY = XYZ2(1) ': Y value (0...100)
        intZ = XYZ2(2) ': Z value (0...100)

        ' The RGB type is read again on each call, so a change in settings takes effect on the
        ' next conversion without any reset.
        j = MyParent._Color_Settings.RGBType
        Try
            ' MA is rebuilt only when the type differs from the one used last time. OldMatrix and
            ' MA must always change together, or a later call would use the wrong matrix.
            If OldMatrix <> j Then
                MA = GetMatrix(j)
                OldMatrix = j
            End If

            ' GetGamma returns 0 for type 13, which selects the piecewise sRGB curve in the Else
            ' branch below instead of a plain power.
            m_GammaValue = GetGamma(j)
            'If 0 then use L value

            'Convert to D65
            If j = 0 Or j = 1 Or j = 4 Or j = 10 Or j = 12 Or j = 13 Then 'D65
                ' In a single-line If, every statement after Then that is joined by colons belongs
                ' to the Then part, so intX, intY and intZ change only when ColorType matches. The
                ' D65 group has no case for ColorType 2, so that input passes through unadapted.
                If (ColorType = 0) Then D65 = From_A_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 1) Then D65 = From_C_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 3) Then D65 = From_D50_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 4) Then D65 = From_D55_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 5) Then D65 = From_D75_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 6) Then D65 = From_E_To_D65(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
            End If
            '###########################################################
            If j = 2 Or j = 3 Or j = 5 Or j = 6 Or j = 7 Or j = 8 Or j = 11 Or j = 14 Then ' D50
                ' Types 2, 3, 5, 6, 7, 8, 11 and 14 share the D50 target. ColorType 3 has no
                ' adaptation here and passes through unchanged.
                If ColorType = 0 Then D65 = From_A_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If ColorType = 2 Then D65 = From_D65_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If ColorType = 1 Then D65 = From_C_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If ColorType = 4 Then D65 = From_D55_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If ColorType = 5 Then D65 = From_D75_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If ColorType = 6 Then D65 = From_E_To_D50(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
            End If
            '############################################################
            If j = 9 Then
                ' Type 9 alone uses the C target. ColorType 1 has no adaptation here and passes
                ' through.
                If (ColorType = 0) Then D65 = From_A_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 2) Then D65 = From_D65_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 3) Then D65 = From_D50_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 4) Then D65 = From_D55_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 5) Then D65 = From_D75_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)

                If (ColorType = 6) Then D65 = From_E_To_C(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
            End If
            '############################################################
            If j = 15 Then
                ' Type 15 alone uses the E target. ColorType 6 is not listed, so it passes
                ' through; a type outside 0..15 matches no group and gets no adaptation at all.
                If (ColorType = 0) Then D65 = From_A_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
                If (ColorType = 1) Then D65 = From_C_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
                If (ColorType = 2) Then D65 = From_D65_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
                If (ColorType = 3) Then D65 = From_D50_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
                If (ColorType = 4) Then D65 = From_D55_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
                If (ColorType = 5) Then D65 = From_D75_To_E(intX, intY, intZ) : intX = D65(0) : intY = D65(1) : intZ = D65(2)
            End If
            '[r] [X]                      [ X/100 ]
            '[g] = [MA] x      [ Y/100 ]     [Inverse marix]
            ' [b] [Z]                      [ Z/100 ]

            Dim iX, iY, iZ As Double

            '[r] [Xi]      
            '[g] = [MA] x  [Yi]     [Inverse marix]
            ' [b] [Zi]      
            iX = intX / 100
            ' Scaling down by 100 puts the inputs on the 0..1 range that the matrices expect.
            iY = intY / 100
            iZ = intZ / 100
            'Calculate R
            Dim Rows() As Double
            Rows = New Double(2) {}
            Rows(0) = (MA(0)(0) * iX)
            Rows(1) = (MA(0)(1) * iY)
            Rows(2) = (MA(0)(2) * iZ)
            ' Each channel is the dot product of one matrix row with (iX, iY, iZ). With the type
            ' 13 matrix and the input 95.047, 100, 108.883, R = 3.0800 - 1.5371 - 0.5428, which is
            ' about 1.0.
            intRGB(0) = Rows(0) + Rows(1) + Rows(2)

            'Calculate G
            Rows(0) = (MA(1)(0) * iX)
            Rows(1) = (MA(1)(1) * iY)
            Rows(2) = (MA(1)(2) * iZ)
            intRGB(1) = Rows(0) + Rows(1) + Rows(2)

            'Calculate B
            Rows(0) = (MA(2)(0) * iX)
            Rows(1) = (MA(2)(1) * iY)
            Rows(2) = (MA(2)(2) * iZ)
            intRGB(2) = Rows(0) + Rows(1) + Rows(2)

            ' A positive gamma selects a plain power curve with exponent 1/gamma; zero selects the
            ' sRGB curve.
            If m_GammaValue > 0 Then
                'GAMMA CORRECTION
                'R = R^-gamma
                For I = 0 To 2
                    ' The > 0 guard keeps negative linear values out of the fractional power,
                    ' which would give NaN. They pass through and are clamped to 0 below. For
                    ' example, 0.5 at gamma 2.2 becomes 0.7297, which times 255 gives 186.
                    If intRGB(I) > 0 Then intRGB(I) = intRGB(I) ^ (1 / m_GammaValue)
                    ' Assigning a Double to an Integer rounds to nearest, with ties to even. A
                    ' value too large for Integer throws OverflowException, which the Catch turns
                    ' into 0, 0, 0.
                    Return_RGB(I) = intRGB(I) * 255
                    ' Out-of-gamut colours are clipped per channel to 0..255, which can change the
                    ' hue of saturated colours.
                    If Return_RGB(I) < 0 Then Return_RGB(I) = 0
                    If Return_RGB(I) > 255 Then Return_RGB(I) = 255
                Next
            Else
                ' This is the piecewise sRGB encoding. Values at or below 0.0031308 are scaled
                ' linearly, which also sends negatives safely to the clamp. Above that threshold,
                ' 0.5 becomes 1.055 × 0.5^(1/2.4) - 0.055 = 0.7354, which times 255 gives 188.
                For I = 0 To 2
                    'L
                    'If 0 then use L value
                    If intRGB(I) <= 0.0031308 Then
                        intRGB(I) = (intRGB(I) * 12.92)
                    Else
                        intRGB(I) = (1.055 * intRGB(I) ^ (1 / 2.4) - 0.055)
                    End If
                    Return_RGB(I) = intRGB(I) * 255
                    If Return_RGB(I) < 0 Then Return_RGB(I) = 0
                    If Return_RGB(I) > 255 Then Return_RGB(I) = 255
                Next
            End If
        Catch ex As Exception
            ' Any failure, including a missing parent or settings object, is logged and answered
            ' with black rather than an exception.
            WriteError("Function XYZ_To_RGB", ex)
            Return_RGB(0) = 0
            Return_RGB(1) = 0
            Return_RGB(2) = 0
        End Try
        Return Return_RGB
    End Function

    ''' <summary>
    ''' A fixed-profile version of XYZ_To_RGB: it always uses matrix 0 and the sRGB curve, ignores
    ''' the RGB type in settings, and performs no white-point adaptation.
    ''' </summary>
    Friend Function XYZ_To_RGB2(ByVal XYZ2() As Double) As Integer()
        Dim intRGB(2) As Double
        Dim Return_RGB(2) As Integer

        Try
            ' MA is overwritten on every call, so OldMatrix is set to 0 as well. That keeps the
            ' cache in XYZ_To_RGB consistent: it will rebuild MA unless the selected type is also
            ' 0.
            MA = GetMatrix(0)
            OldMatrix = 0
            Dim iX, iY, iZ As Double

            '[r] [Xi]      
            '[g] = [MA] x  [Yi]     [Inverse marix]
            ' [b] [Zi]      
            iX = XYZ2(0) / 100
            iY = XYZ2(1) / 100
            iZ = XYZ2(2) / 100
            'Calculate R
            Dim Rows() As Double
            Rows = New Double(2) {}
            Rows(0) = (MA(0)(0) * iX)
            Rows(1) = (MA(0)(1) * iY)
            Rows(2) = (MA(0)(2) * iZ)
            intRGB(0) = Rows(0) + Rows(1) + Rows(2)

            'Calculate G
            Rows(0) = (MA(1)(0) * iX)
            Rows(1) = (MA(1)(1) * iY)
            Rows(2) = (MA(1)(2) * iZ)
            intRGB(1) = Rows(0) + Rows(1) + Rows(2)

            'Calculate B
            Rows(0) = (MA(2)(0) * iX)
            Rows(1) = (MA(2)(1) * iY)
            Rows(2) = (MA(2)(2) * iZ)
            intRGB(2) = Rows(0) + Rows(1) + Rows(2)


            ' There is no gamma branch here; the encoding is always the sRGB piecewise curve, so
            ' results match XYZ_To_RGB only for RGB types that use that curve and matrix 0.
            For I As Integer = 0 To 2
                'L
                'If 0 then use L value
                If intRGB(I) <= 0.0031308 Then
                    intRGB(I) = (intRGB(I) * 12.92)
                Else
                    intRGB(I) = (1.055 * intRGB(I) ^ (1 / 2.4) - 0.055)
                End If
                Return_RGB(I) = intRGB(I) * 255
            Next

            ' The clamps run after the loop, but the Integer conversion inside the loop comes
            ' first, so an overflowing value goes to the Catch instead of being clipped.
            If Return_RGB(0) < 0 Then Return_RGB(0) = 0
            If Return_RGB(0) > 255 Then Return_RGB(0) = 255
            If Return_RGB(1) < 0 Then Return_RGB(1) = 0
            If Return_RGB(1) > 255 Then Return_RGB(1) = 255
            If Return_RGB(2) < 0 Then Return_RGB(2) = 0
            If Return_RGB(2) > 255 Then Return_RGB(2) = 255
        Catch ex As Exception
            WriteError("Function XYZ_To_RGB", ex)
            Return_RGB(0) = 0
            Return_RGB(1) = 0
            Return_RGB(2) = 0
        End Try

        Return Return_RGB
    End Function

    ''' <summary>
    ''' Returns 1.8 for types 1, 5, 7 and 11, 0 for type 13 (the callers' signal for the sRGB
    ''' curve), and 2.2 for every other value, including unknown ones.
    ''' </summary>
    Private Shared Function GetGamma(ByVal j As Integer) As Double
        Dim cGamma As Double = 2.2
        If j = 1 Or j = 5 Or j = 7 Or j = 11 Then cGamma = 1.8


        If j = 13 Then cGamma = 0
        Return cGamma
    End Function

    ''' <summary>
    ''' Builds a new 3×3 jagged array on each call. The rows produce R, G and B, and the columns
    ''' multiply X, Y and Z, matching how XYZ_To_RGB indexes MA(row)(column).
    ''' </summary>
    Private Shared Function GetMatrix(ByVal j As Integer) As Double()()

        Dim cMA(2)() As Double
        For I As Integer = 0 To 2
            cMA(I) = New Double(2) {}
        Next

        cMA.Initialize()
        ' Each RGB type has its own XYZ-to-RGB matrix. Case Else repeats the Case 0 values, so an
        ' unknown type falls back to matrix 0 instead of leaving an all-zero matrix.
        Select Case j
            Case 0
                cMA(0)(0) = 2.041369
                cMA(0)(1) = -0.564946
                cMA(0)(2) = -0.3446944
                cMA(1)(0) = -0.969266
                cMA(1)(1) = 1.8760108
                cMA(1)(2) = 0.041556
                cMA(2)(0) = 0.0134474
                cMA(2)(1) = -0.1183897
                cMA(2)(2) = 1.0154096
            Case 1
                cMA(0)(0) = 2.9515373
                cMA(0)(1) = -1.2894116
                cMA(0)(2) = -0.4738445
                cMA(1)(0) = -1.0851093
                cMA(1)(1) = 1.9908566
                cMA(1)(2) = 0.0372026
                cMA(2)(0) = 0.0854934
                cMA(2)(1) = -0.2694964
                cMA(2)(2) = 1.0912975
            Case 2
                cMA(0)(0) = 1.7552599                     'OK
                cMA(0)(1) = -0.4836786                    'OK
                cMA(0)(2) = -0.253                        'OK
                cMA(1)(0) = -0.5441336                    'OK
                cMA(1)(1) = 1.5068789                     'OK
                cMA(1)(2) = 0.0215528                     'OK
                cMA(2)(0) = 0.0063467                     'OK
                cMA(2)(1) = -0.0175761                    'OK
                cMA(2)(2) = 1.2256959                     'OK
            Case 3
                cMA(0)(0) = 1.683227                      'OK
                cMA(0)(1) = -0.4282363                    'OK
                cMA(0)(2) = -0.2360185                    'OK
                cMA(1)(0) = -0.7710229                    'OK
                cMA(1)(1) = 1.7065571                     'OK
                cMA(1)(2) = 0.04469                       'OK
                cMA(2)(0) = 0.0400013                     'OK
                cMA(2)(1) = -0.0885376                    'OK
                cMA(2)(2) = 1.272364                      'OK
            Case 4
                cMA(0)(0) = 2.7454669
                cMA(0)(1) = -1.1358136
                cMA(0)(2) = -0.4350269
                cMA(1)(0) = -0.969266
                cMA(1)(1) = 1.8760108
                cMA(1)(2) = 0.041556
                cMA(2)(0) = 0.0112723
                cMA(2)(1) = -0.1139759
                cMA(2)(2) = 1.0132541
            Case 5
                cMA(0)(0) = 2.6422874                     'OK
                cMA(0)(1) = -1.223427                     'OK
                cMA(0)(2) = -0.3930143                    'OK
                cMA(1)(0) = -1.1119763                    'OK
                cMA(1)(1) = 2.0590183                     'OK
                cMA(1)(2) = 0.0159614                     'OK
                cMA(2)(0) = 0.0821699                     'OK
                cMA(2)(1) = -0.2807254                    'OK
                cMA(2)(2) = 1.4559877                     'OK
            Case 6
                'sRGB D50 Adobe Sat
                cMA(0)(0) = 1.7603902                         'OK
                cMA(0)(1) = -0.4881198                        'OK
                cMA(0)(2) = -0.253126                         'OK
                cMA(1)(0) = -0.7126288                        'OK
                cMA(1)(1) = 1.6527432                         'OK
                cMA(1)(2) = 0.0416715                         'OK
                cMA(2)(0) = 0.0078207                         'OK
                cMA(2)(1) = -0.0347411                        'OK
                cMA(2)(2) = 1.2447743                         'OK
            Case 7
                'Adobe RGB D50 Adobe Sat
                cMA(0)(0) = 1.7827618                         'OK
                cMA(0)(1) = -0.4969847                        'OK
                cMA(0)(2) = -0.2690101                        'OK
                cMA(1)(0) = -0.9593623                        'OK
                cMA(1)(1) = 1.9477962                         'OK
                cMA(1)(2) = -0.0275807                        'OK
                cMA(2)(0) = 0.0859317                         'OK
                cMA(2)(1) = -0.1744674                        'OK
                cMA(2)(2) = 1.3228273                         'OK
            Case 8
                'Adobe RGB D50
                cMA(0)(0) = 2.0043819                       'OK
                cMA(0)(1) = -0.7304844                      'OK
                cMA(0)(2) = -0.2450052                      'OK
                cMA(1)(0) = -0.7110285                      'OK
                cMA(1)(1) = 1.6202126                       'OK
                cMA(1)(2) = 0.0792227                       'OK
                cMA(2)(0) = 0.0381263                       'OK
                cMA(2)(1) = -0.086878                       'OK
                cMA(2)(2) = 1.2725438                       'OK
            Case 9
                'CIE RGB E
                cMA(0)(0) = 1.9099961             'OK
                cMA(0)(1) = -0.5324542            'OK
                cMA(0)(2) = -0.2882091            'OK
                cMA(1)(0) = -0.9846663            'OK
                cMA(1)(1) = 1.999171              'OK
                cMA(1)(2) = -0.0283082            'OK
                cMA(2)(0) = 0.0583056             'OK
                cMA(2)(1) = -0.1183781            'OK
                cMA(2)(2) = 0.8975535             'OK
            Case 10
                'NTSC
                cMA(0)(0) = 3.0628971
                cMA(0)(1) = -1.3931791
                cMA(0)(2) = -0.4757517
                cMA(1)(0) = -0.969266
                cMA(1)(1) = 1.8760108
                cMA(1)(2) = 0.041556
                cMA(2)(0) = 0.0678775
                cMA(2)(1) = -0.2288548
                cMA(2)(2) = 1.069349
            Case 11
                'PAL/SECAM
                cMA(0)(0) = 1.3459433              'OK
                cMA(0)(1) = -0.2556075             'OK
                cMA(0)(2) = -0.0511118             'OK
                cMA(1)(0) = -0.5445989             'OK
                cMA(1)(1) = 1.5081673              'OK
                cMA(1)(2) = 0.0205351              'OK
                ' With zeros in the first two columns of this row, blue depends only on Z for type
                ' 11.
                cMA(2)(0) = 0              'OK
                cMA(2)(1) = 0              'OK
                cMA(2)(2) = 1.2118128              'OK
            Case 12
                'Color Match RGB
                cMA(0)(0) = 3.505396            'OK
                cMA(0)(1) = -1.7394894            'OK
                cMA(0)(2) = -0.543964            'OK
                cMA(1)(0) = -1.0690722           'OK
                cMA(1)(1) = 1.9778245            'OK
                cMA(1)(2) = 0.0351722            'OK
                cMA(2)(0) = 0.05632         'OK
                cMA(2)(1) = -0.1970226        'OK
                cMA(2)(2) = 1.0502026             'OK
            Case 13
                'ColorMate HDTV RGB (D65)
                'Wide Gamut, HDTV(D75), Rec. ITU-R BT.709(D65)
                cMA(0)(0) = 3.2404542
                cMA(0)(1) = -1.5371385
                cMA(0)(2) = -0.4985314
                cMA(1)(0) = -0.969266
                cMA(1)(1) = 1.8760108
                cMA(1)(2) = 0.041556
                cMA(2)(0) = 0.0556434
                cMA(2)(1) = -0.2040259
                cMA(2)(2) = 1.0572252
            Case 14
                cMA(0)(0) = 1.4628067                     'OK
                cMA(0)(1) = -0.1840623
                cMA(0)(2) = -0.2743606                    'OK
                cMA(1)(0) = -0.5217933
                cMA(1)(1) = 1.4472381
                cMA(1)(2) = 0.0677227
                cMA(2)(0) = 0.0349342
                cMA(2)(1) = -0.096893                     'OK
                cMA(2)(2) = 1.2884099                     'OK
            Case 15
                'E To D65
                cMA(0)(0) = 2.3706743
                cMA(0)(1) = -0.9000405         'OK
                cMA(0)(2) = -0.4706338         'OK
                cMA(1)(0) = -0.513885          'OK
                cMA(1)(1) = 1.4253036          'OK
                cMA(1)(2) = 0.0885814
                cMA(2)(0) = 0.0052982
                cMA(2)(1) = -0.0146949
                cMA(2)(2) = 1.0093968
            Case Else
                cMA(0)(0) = 2.041369
                cMA(0)(1) = -0.564946
                cMA(0)(2) = -0.3446944
                cMA(1)(0) = -0.969266
                cMA(1)(1) = 1.8760108
                cMA(1)(2) = 0.041556
                cMA(2)(0) = 0.0134474
                cMA(2)(1) = -0.1183897
                cMA(2)(2) = 1.0154096
        End Select

        Return cMA
    End Function

    ''' <summary>
    ''' Packs the three channels into an array and forwards to the array overload, so both overloads
    ''' share its -99 error result.
    ''' </summary>
    Friend Function RGB_To_HSB(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Double()
        Dim Rgb(2) As Integer
        Rgb(0) = red
        Rgb(1) = green
        Rgb(2) = blue
        Return RGB_To_HSB(Rgb)
    End Function

    ''' <summary>
    ''' Returns hue in degrees (0..360), and saturation and brightness as percentages, each rounded
    ''' to one decimal. For example, 255, 128, 0 gives hue 30.1, saturation 100 and brightness 100.
    ''' </summary>
    Friend Function RGB_To_HSB(ByVal RGB() As Integer) As Double()
        Dim hsb(2) As Double
        ' -99 lies outside every valid range, so callers can tell a failed conversion from a real
        ' colour.
        hsb(0) = -99
        hsb(1) = -99
        hsb(2) = -99
        Try
            Dim max_rgb As Double, min_rgb As Double
            Dim r As Double = RGB(0) / 255
            Dim g As Double = RGB(1) / 255
            Dim b As Double = RGB(2) / 255

            ' Channels are scaled to 0..1 first, so max_rgb also serves directly as brightness.
            max_rgb = Math.Max(r, Math.Max(g, b))
            min_rgb = Math.Min(r, Math.Min(g, b))

            'hue
            If (max_rgb = min_rgb) Then
                hsb(0) = 0
            ElseIf (max_rgb = r) Then
                ' When red is the maximum, the hue lies between -60 and 60 degrees; the green and
                ' blue branches add 120 and 240. Because the tests use ElseIf, red wins ties, so
                ' 255, 255, 0 takes this branch and gives 60.
                hsb(0) = 60 * (g - b) / (max_rgb - min_rgb)
            ElseIf (max_rgb = g) Then
                hsb(0) = 60 * (b - r) / (max_rgb - min_rgb) + 120
            ElseIf (max_rgb = b) Then
                hsb(0) = 60 * (r - g) / (max_rgb - min_rgb) + 240
            End If
            hsb(0) = Math.Round(hsb(0), 1)
            ' Negative hues from the red branch are moved into range, so 255, 0, 128 gives -30.1
            ' and ends up at 329.9.
            If (hsb(0) < 0) Then hsb(0) += 360
            If (hsb(0) > 360) Then hsb(0) -= 360
            'saturation
            hsb(1) = 0
            ' Black has max_rgb equal to 0, and saturation stays 0 instead of dividing by zero.
            ' Greys get 0 as well, because min_rgb equals max_rgb.
            If (max_rgb <> 0) Then
                hsb(1) = (1 - (min_rgb / max_rgb)) * 100
            End If

            'brightness
            hsb(2) = 100 * max_rgb

            'convert to % only 2 digit
            hsb(1) = Math.Round(hsb(1), 1)
            hsb(2) = Math.Round(hsb(2), 1)

            ' The clamps matter only for channel inputs outside 0..255, which would otherwise push
            ' the percentages past their bounds.
            If (hsb(1) > 100) Then hsb(1) = 100
            If (hsb(1) < 0) Then hsb(1) = 0
            If (hsb(2) > 100) Then hsb(2) = 100
            If (hsb(2) < 0) Then hsb(2) = 0

        Catch ex As Exception
            WriteError("Function RGB_To_HSB", ex)
            hsb(0) = -99
            hsb(1) = -99
            hsb(2) = -99
        End Try
        Return hsb
    End Function

    ''' <summary>
    ''' Packs the channels into an array and forwards to the array overload.
    ''' </summary>
    Friend Function RGB_To_CMYK(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Double()
        Dim Rgb(2) As Integer
        Rgb(0) = red
        Rgb(1) = green
        Rgb(2) = blue
        Return RGB_To_CMYK(Rgb)
    End Function

    ''' <summary>
    ''' Returns cyan, magenta, yellow and black as percentages rounded to one decimal; -99 in all
    ''' four slots marks a failure.
    ''' </summary>
    Friend Function RGB_To_CMYK(ByVal RGB() As Integer) As Double()
        Dim cmyk(3) As Double
        cmyk(0) = -99
        cmyk(1) = -99
        cmyk(2) = -99
        cmyk(3) = -99
        Try
            Dim C As Double = (255 - RGB(0)) / 255
            Dim K As Double
            Dim M As Double = (255 - RGB(1)) / 255
            Dim Y As Double = (255 - RGB(2)) / 255
            ' K is the smallest of the three inverted channels, so at least one of C, M and Y
            ' becomes 0 after removing it.
            K = Math.Min(C, Math.Min(M, Y))
            ' Pure black (0, 0, 0) makes K equal 1, and the general formula would divide by zero,
            ' so it is set directly to 0, 0, 0, 100%.
            If (K = 1) Then
                cmyk(0) = 0 'C
                cmyk(1) = 0 'M
                cmyk(2) = 0 'Y
                cmyk(3) = 1 'K
            Else
                ' Removing K and rescaling by 1-K gives, for 255, 128, 0, C=0, M=49.8, Y=100, K=0
                ' after the percentage step below.
                cmyk(0) = (C - K) / (1 - K)
                cmyk(1) = (M - K) / (1 - K)
                cmyk(2) = (Y - K) / (1 - K)
                cmyk(3) = K
            End If

            ' Rounding comes before clamping, so a value like 100.04 rounds to 100 and needs no
            ' clip.
            cmyk(0) = Math.Round(cmyk(0) * 100, 1)
            cmyk(1) = Math.Round(cmyk(1) * 100, 1)
            cmyk(2) = Math.Round(cmyk(2) * 100, 1)
            cmyk(3) = Math.Round(cmyk(3) * 100, 1)

            If cmyk(0) > 100 Then cmyk(0) = 100
            If cmyk(1) > 100 Then cmyk(1) = 100
            If cmyk(2) > 100 Then cmyk(2) = 100
            If cmyk(3) > 100 Then cmyk(3) = 100

            If cmyk(0) < 0 Then cmyk(0) = 0
            If cmyk(1) < 0 Then cmyk(1) = 0
            If cmyk(2) < 0 Then cmyk(2) = 0
            If cmyk(3) < 0 Then cmyk(3) = 0
        Catch ex As Exception
            WriteError("Function RGB_To_CMYK", ex)
            cmyk(0) = -99
            cmyk(1) = -99
            cmyk(2) = -99
            cmyk(3) = -99
        End Try
        Return cmyk
    End Function

    ''' <summary>
    ''' Expects the four percentages that RGB_To_CMYK produces and reverses them. On any failure it
    ''' returns -99 per channel, which is outside the 0..255 range of a valid result.
    ''' </summary>
    Friend Function CMYK_To_RGB(ByVal cmyk() As Double) As Integer()
        Dim NewRGB(2) As Integer
        Try
            ' For 0, 49.8, 100, 0, green is 0.502 × 255 = 128.01, which the Integer conversion
            ' rounds to 128, so 255, 128, 0 survives a round trip.
            NewRGB(0) = (1 - cmyk(0) / 100) * (1 - cmyk(3) / 100) * 255
            NewRGB(1) = (1 - cmyk(1) / 100) * (1 - cmyk(3) / 100) * 255
            NewRGB(2) = (1 - cmyk(2) / 100) * (1 - cmyk(3) / 100) * 255

            ' Percentages above 100 or below 0 would push channels outside 0..255; these lines
            ' clip them back.
            If NewRGB(0) < 0 Then NewRGB(0) = 0
            If NewRGB(1) < 0 Then NewRGB(1) = 0
            If NewRGB(2) < 0 Then NewRGB(2) = 0
            If NewRGB(0) > 255 Then NewRGB(0) = 255
            If NewRGB(1) > 255 Then NewRGB(1) = 255
            If NewRGB(2) > 255 Then NewRGB(2) = 255
        Catch ex As Exception
            WriteError("Function CMYK_To_RGB", ex)
            NewRGB(0) = -99
            NewRGB(1) = -99
            NewRGB(2) = -99
        End Try

        Return NewRGB
    End Function

    ''' <summary>
    ''' Widens the integer channels to Double and forwards to the Double overload.
    ''' </summary>
    Friend Function RGB_To_XYZ(ByVal vrgb() As Integer) As Double()
        Dim RGB(2) As Double
        RGB(0) = vrgb(0)
        RGB(1) = vrgb(1)
        RGB(2) = vrgb(2)
        Return RGB_To_XYZ(RGB)
    End Function

    ''' <summary>
    ''' Inverse of XYZ_To_RGB for the RGB type selected in settings: it linearises each channel,
    ''' multiplies by the inverse of the cached matrix, and scales to 0..100. It performs no
    ''' white-point adaptation back to the source illuminant.
    ''' </summary>
    Friend Function RGB_To_XYZ(ByVal vrgb() As Double) As Double()
        Dim j As Integer

        Dim intRGB(2) As Double
        Dim XYZ(2) As Double

        Dim m_GammaValue As Double

        ' This reads the same setting as XYZ_To_RGB and shares the MA and OldMatrix cache, so the
        ' two directions always use matching matrices.
        j = MyParent._Color_Settings.RGBType

        Try
            If OldMatrix <> j Then
                MA = GetMatrix(j)
                OldMatrix = j
            End If

            m_GammaValue = GetGamma(j)
            'If 0 then use L value

            Dim Rows() As Double
            ' A positive gamma means a plain power; 0 (type 13) selects the inverse sRGB curve.
            If m_GammaValue > 0 Then
                'GAMMA CORRECTION
                'R = R^gamma
                For I As Integer = 0 To 2
                    intRGB(I) = vrgb(I) / 255
                    ' Each channel is divided by 255 before the power. For example, 128 at gamma
                    ' 2.2 gives 0.502^2.2, which is 0.2195.
                    If intRGB(I) > 0 Then intRGB(I) = intRGB(I) ^ m_GammaValue
                Next
            Else
                'L
                'If 0 then use L value
                For I As Integer = 0 To 2
                    intRGB(I) = vrgb(I) / 255
                    ' 0.040449936 is the encoded value of the 0.0031308 threshold used in
                    ' XYZ_To_RGB (0.0031308 × 12.92). For example, 128 maps to ((0.502 + 0.055) /
                    ' 1.055)^2.4, which is 0.2159.
                    If intRGB(I) <= 0.040449936 Then
                        intRGB(I) = (intRGB(I) / 12.92)
                    Else
                        intRGB(I) = ((intRGB(I) + 0.055) / 1.055) ^ 2.4
                    End If
                Next
            End If

            '####################### IMPORTANT:
            'HERE THE FLOAT NUMBERS ARE TO SMALL
            'AND TO ROUND THEM TO INT IS METHOD WRONG
            'INSTEAD TO DO THEM TO SMALL L8R AS LONG AS POSSIBLE!
            '###########################
            InvMA = InverseMatrix(MA)

            'Calculate X
            Rows = New Double(2) {}
            ' InvMA is recomputed from MA on every call, not cached with it. Each XYZ component is
            ' the dot product of one inverse row with the linear RGB values.
            Rows(0) = (InvMA(0)(0) * intRGB(0))
            Rows(1) = (InvMA(0)(1) * intRGB(1))
            Rows(2) = (InvMA(0)(2) * intRGB(2))
            ' Multiplying by 100 returns X, Y and Z on the same 0..100 scale that XYZ_To_RGB
            ' expects as input.
            XYZ(0) = (Rows(0) + Rows(1) + Rows(2)) * 100

            'Calculate Y
            Rows(0) = (InvMA(1)(0) * intRGB(0))
            Rows(1) = (InvMA(1)(1) * intRGB(1))
            Rows(2) = (InvMA(1)(2) * intRGB(2))
            XYZ(1) = (Rows(0) + Rows(1) + Rows(2)) * 100

            'Calculate Z
            Rows(0) = (InvMA(2)(0) * intRGB(0))
            Rows(1) = (InvMA(2)(1) * intRGB(1))
            Rows(2) = (InvMA(2)(2) * intRGB(2))
            XYZ(2) = (Rows(0) + Rows(1) + Rows(2)) * 100

        Catch ex As Exception
            ' Any failure, including a matrix that cannot be inverted, yields -99 in all three
            ' components.
            WriteError("Function RGB_To_XYZ", ex)
            XYZ(0) = -99
            XYZ(1) = -99
            XYZ(2) = -99
        End Try


        Return XYZ
    End Function

    ''' <summary>
    ''' Packs the channels into an array and forwards to the array overload.
    ''' </summary>
    Friend Function RGB_To_YUV(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Double()
        Dim Rgb(2) As Integer
        Rgb(0) = red
        Rgb(1) = green
        Rgb(2) = blue
        Return RGB_To_YUV(Rgb)
    End Function

    ''' <summary>
    ''' Uses the luma weights 0.299, 0.587 and 0.114, and reports Y as a percentage with U and V on
    ''' the same ×100 scale, each rounded to one decimal.
    ''' </summary>
    Friend Function RGB_To_YUV(ByVal RGB() As Integer) As Double()
        Dim Yuv(2) As Double
        Yuv(0) = -99
        Yuv(1) = -99
        Yuv(2) = -99
        Try
            Dim r As Double = RGB(0) / 255
            Dim g As Double = RGB(1) / 255
            Dim b As Double = RGB(2) / 255
            ' White (255, 255, 255) gives Y=100, U=0 and V=0, because the U and V coefficients
            ' each sum to zero, up to rounding.
            Yuv(0) = Math.Round(((0.299 * r) + (0.587 * g) + (0.114 * b)) * 100, 1) ' Y
            Yuv(1) = Math.Round(((r * -0.14713) + (g * -0.28886) + (b * 0.436)) * 100, 1) ' U
            Yuv(2) = Math.Round(((r * 0.615) + (g * -0.51499) + (b * -0.10001)) * 100, 1) ' V
            If Yuv(0) > 100 Then Yuv(0) = 100
            ' These limits equal the largest reachable values: pure blue gives U=43.6 and pure red
            ' gives V=61.5. So they only bite when channels fall outside 0..255.
            If Yuv(1) > 43.6 Then Yuv(1) = 43.6
            If Yuv(2) > 61.5 Then Yuv(2) = 61.5

            If Yuv(0) < 0 Then Yuv(0) = 0
            If Yuv(1) < -43.6 Then Yuv(1) = -43.6
            If Yuv(2) < -61.5 Then Yuv(2) = -61.5
        Catch ex As Exception
            WriteError("Function RGB_To_YUV", ex)
            Yuv(0) = -99
            Yuv(1) = -99
            Yuv(2) = -99
        End Try
        Return Yuv
    End Function

    ''' <summary>
    ''' Packs the channels into an array and forwards to the array overload of RGB_To_HSL.
    ''' </summary>
    Friend Function RGB_To_HSL(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Double()
        Dim Rgb(2) As Integer
        Rgb(0) = red
        Rgb(1) = green
        Rgb(2) = blue
        Return RGB_To_HSL(Rgb)
    End Function

End Class
