' Turns measured colour coordinates into colour-scale results: a numeric value with uncertainty
' from tristimulus X, Y, Z; a nearest-shade name from CIE 1976 distances to the reference tables
' Red, Brown, BrownYellow, Yellow and GreenYellow; a wavelength-dependent transmission factor; an
' ASTM value and label from X, Y, Z; and a Saybolt index from Lab. The methods do not depend on
' each other, except that the ASTM overloads chain from three numbers to an array, then to a
' number, then to a label. They read the shared reference tables and MyParent's language and
' settings, and the Saybolt method sets IsOriginalSaybolt as a side effect. Failures go to
' WriteError and produce -99 or a "-99" text.
Option Strict On
Option Explicit On 
Imports System.Math
Imports System.Globalization

Partial Class clsColor
    Implements IDisposable

    ''' <summary>
    ''' Returns a two-element array: element 0 is the scale value and element 1 its propagated
    ''' uncertainty. Weg (0 to 4) selects one of five calibration curve pairs. Any other Weg leaves
    ''' both elements at zero before rounding. A gammaX below -1, or an exception, yields -99 in
    ''' both elements.
    ''' </summary>
    Friend Function Calculate_PtCo_New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal Weg As Integer) As Double()
        Dim DB(1) As Double
        Try
            ' For example, X = 10, Y = 10, Z = 12 gives (1276.9 - 1271.04) / 10 = 0.586. A Y of
            ' zero makes this division non-finite rather than raising an error.
            Dim gammaX As Double = (127.69 * X - 105.92 * Z) / (Y) 'X = B + G Z = B direkt
            If gammaX < -1 Then DB(0) = -99 : DB(1) = -99 : Return DB
            ' Values from -1 up to 0.15 are treated as colourless, so every curve below starts
            ' from zero.
            If gammaX < 0.15 Then gammaX = 0
            ' The uncertainty adds the magnitudes of the X, Z and Y terms rather than letting them
            ' cancel, so the dZ term is added even though Z enters gammaX with a minus sign.
            Dim d_gammaX As Double = (127.69 * dX) / Y
            d_gammaX += (105.92 * dZ) / Y
            d_gammaX += ((dY * (127.69 * X - 105.92 * Z)) / Y ^ 2)
            ' Each Weg block has the same shape. A lower curve and its derivative (times d_gammaX)
            ' are used first. Small results are cut to zero. Results above 50 switch to an upper
            ' curve for both the value and the uncertainty.
            If Weg = 4 Then
                DB(0) = (0.251 / 1000) * gammaX ^ 3 - (1.24613 / 1000) * gammaX ^ 2 + 4.0092488 * gammaX : DB(1) = d_gammaX * ((0.753 / 1000) * gammaX ^ 2 - (2.49226 / 1000) * gammaX + 4.0092488)
                ' Only the value is zeroed here, so a sample reported as 0 still carries the
                ' uncertainty from the lower curve.
                If DB(0) < 1 Then DB(0) = 0
                ' This test sees the value after the floor step, so the upper curve is chosen only
                ' from the lower curve's result, never from gammaX directly.
                If DB(0) > 50 Then DB(0) = (0.38286 / 1000) * gammaX ^ 3 - (19.52628 / 1000) * gammaX ^ 2 + 4.88439531 * gammaX - 5 : DB(1) = d_gammaX * ((1.14858 / 1000) * gammaX ^ 2 - (39.05256 / 1000) * gammaX + 4.88439531)
            End If
            If Weg = 3 Then
                DB(0) = (0.29577 / 1000) * gammaX ^ 3 - (0.62884 / 1000) * gammaX ^ 2 + 4.92690249 * gammaX : DB(1) = d_gammaX * ((0.88731 / 1000) * gammaX ^ 2 - (1.25768 / 1000) * gammaX + 4.92690249)
                If DB(0) < 1 Then DB(0) = 0
                If DB(0) > 50 Then DB(0) = (0.37045 / 1000) * gammaX ^ 3 - (12.41448 / 1000) * gammaX ^ 2 + 5.61673698 * gammaX : DB(1) = d_gammaX * ((1.11135 / 1000) * gammaX ^ 2 - (24.82896 / 1000) * gammaX + 5.61673698)
            End If
            If Weg = 2 Then
                DB(0) = (0.57033 / 1000) * gammaX ^ 3 + (2.28548 / 1000) * gammaX ^ 2 + 9.69858047 * gammaX : DB(1) = d_gammaX * ((1.71099 / 1000) * gammaX ^ 2 + (4.57096 / 1000) * gammaX + 9.69858047)
                If DB(0) < 2.5 Then DB(0) = 0
                If DB(0) > 50 Then DB(0) = (0.48736 / 1000) * gammaX ^ 3 + (13.0367 / 1000) * gammaX ^ 2 + 9.62681165 * gammaX : DB(1) = d_gammaX * ((1.46208 / 1000) * gammaX ^ 2 + (26.0734 / 1000) * gammaX + 9.62681165)
            End If
            ' Weg 1 and Weg 0 use a quadratic lower curve and a floor of 3, where Weg 2 uses 2.5
            ' and Weg 3 and 4 use 1.
            If Weg = 1 Then
                DB(0) = (0.07333994 / 1) * gammaX ^ 2 + 12.82012199 * gammaX : DB(1) = d_gammaX * ((0.14667988 / 1) * gammaX + 12.82012199)
                If DB(0) < 3 Then DB(0) = 0
                If DB(0) > 50 Then DB(0) = (3.5564 / 1000) * gammaX ^ 3 - (129.67646 / 1000) * gammaX ^ 2 + 15.8230993 * gammaX : DB(1) = d_gammaX * ((10.6692 / 1000) * gammaX ^ 2 - (259.35292 / 1000) * gammaX + 15.8230993)
            End If
            ' Worked example with gammaX = 0.586: 0.17406784 * 0.343 + 15.08375978 * 0.586 is
            ' about 8.899. That is at least 3 and not above 50, so it stays on this curve.
            If Weg = 0 Then
                DB(0) = (0.17406784 / 1) * gammaX ^ 2 + 15.08375978 * gammaX : DB(1) = d_gammaX * ((0.34813568 / 1) * gammaX + 15.08375978)
                If DB(0) < 3 Then DB(0) = 0
                If DB(0) > 50 Then DB(0) = -(0.1122 / 1000) * gammaX ^ 3 + (112.20346 / 1000) * gammaX ^ 2 + 17.5669295 * gammaX : DB(1) = d_gammaX * (-(0.3366 / 1000) * gammaX ^ 2 + (224.40692 / 1000) * gammaX + 17.5669295)
            End If
            ' Values of 10 or more are reported as whole numbers. Smaller values get one decimal,
            ' so 8.899 becomes 8.9.
            If DB(0) >= 10 Then
                DB(0) = Math.Round(DB(0), 0)
                ' Adding half a step before rounding pushes the uncertainty up to the next step.
                ' For example, 1.2 becomes 1.7 and then 2, while 0.03 becomes 0.08 and then 0.1.
                If DB(1) < 0.1 Then DB(1) = Math.Round(DB(1) + 0.05, 1) Else DB(1) = Math.Round(DB(1) + 0.5, 0)
            Else
                DB(0) = Math.Round(DB(0), 1)
                ' Below 10 the uncertainty step depends on its size. Above 1 it uses whole
                ' numbers, below 0.01 hundredths, and otherwise tenths, so 0.32 becomes 0.37 and
                ' then 0.4.
                If DB(1) > 1 Then
                    DB(1) = Math.Round(DB(1) + 0.5, 0)
                ElseIf DB(1) < 0.01 Then
                    DB(1) = Math.Round(DB(1) + 0.005, 2)
                Else
                    DB(1) = Math.Round(DB(1) + 0.05, 1)
                End If
            End If

        Catch ex As Exception
            ' The -99 pair overwrites any partial result, so callers can test element 0 alone for
            ' failure.
            WriteError("Function Calculate_PtCo_New, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI) & ", Z = " & Z.ToString(CI), ex)
            DB(0) = -99
            DB(1) = -99
        End Try
        Return DB
    End Function

    ''' <summary>
    ''' Returns three strings: element 0 is the shade text, element 1 the smallest distance, and
    ''' element 2 the chroma uncertainty. W below 2 searches all five tables together, and W = 2 to
    ''' 6 searches only Red, Brown, BrownYellow, Yellow or GreenYellow. Each table row is read as an
    ''' L, a, b triple.
    ''' </summary>
    Friend Function Calculate_PhEur(ByVal L As Double, ByVal A As Double, ByVal fA As Double, ByVal B As Double, ByVal fB As Double, ByVal W As Integer) As String()
        Dim DB(2) As String
        ' If an exception occurs, every element that was not yet assigned keeps "-99".
        DB(0) = "-99" : DB(1) = "-99" : DB(2) = "-99"
        Try
            Dim i, j, len1 As Integer
            Dim k As Integer
            Dim min, min2, ratio As Double
            Dim MinPos, MinPos2 As Integer
            ' The five tables hold their upper bounds plus 5 rows in total, so adding 4 gives the
            ' upper bound of one flat array that holds every row.
            Dim found As Integer = Red.GetUpperBound(0) + Brown.GetUpperBound(0) + BrownYellow.GetUpperBound(0) + Yellow.GetUpperBound(0) + GreenYellow.GetUpperBound(0) + 4 'Summe aller Farbzonen
            Dim Delta_E(found) As Double
            Dim zone As Integer = 0
            Dim DEZonen(4) As Double
            For zone = 0 To Red.GetUpperBound(0)
                ' The flat layout puts Red rows first and then Brown, BrownYellow, Yellow and
                ' GreenYellow. Each later block starts at the running offset kept in found.
                Delta_E(zone) = Delta_E_CIE1976(Red(zone)(0), Red(zone)(1), Red(zone)(2), L, A, B) : Next
            ' The distance between a table's first two rows is that table's first step, which is
            ' later compared with the best match. Every table therefore needs at least two rows.
            DEZonen(0) = Delta_E_CIE1976(Red(0)(0), Red(0)(1), Red(0)(2), Red(1)(0), Red(1)(1), Red(1)(2))
            found = Red.GetUpperBound(0) + 1
            For zone = 0 To Brown.GetUpperBound(0)
                Delta_E(found + zone) = Delta_E_CIE1976(Brown(zone)(0), Brown(zone)(1), Brown(zone)(2), L, A, B) : Next
            DEZonen(1) = Delta_E_CIE1976(Brown(0)(0), Brown(0)(1), Brown(0)(2), Brown(1)(0), Brown(1)(1), Brown(1)(2))
            found = found + Brown.GetUpperBound(0) + 1
            For zone = 0 To BrownYellow.GetUpperBound(0)
                Delta_E(found + zone) = Delta_E_CIE1976(BrownYellow(zone)(0), BrownYellow(zone)(1), BrownYellow(zone)(2), L, A, B) : Next
            DEZonen(2) = Delta_E_CIE1976(BrownYellow(0)(0), BrownYellow(0)(1), BrownYellow(0)(2), BrownYellow(1)(0), BrownYellow(1)(1), BrownYellow(1)(2))
            found = found + BrownYellow.GetUpperBound(0) + 1
            For zone = 0 To Yellow.GetUpperBound(0)
                Delta_E(found + zone) = Delta_E_CIE1976(Yellow(zone)(0), Yellow(zone)(1), Yellow(zone)(2), L, A, B) : Next
            DEZonen(3) = Delta_E_CIE1976(Yellow(0)(0), Yellow(0)(1), Yellow(0)(2), Yellow(1)(0), Yellow(1)(1), Yellow(1)(2))
            found = found + Yellow.GetUpperBound(0) + 1
            For zone = 0 To GreenYellow.GetUpperBound(0)
                Delta_E(found + zone) = Delta_E_CIE1976(GreenYellow(zone)(0), GreenYellow(zone)(1), GreenYellow(zone)(2), L, A, B) : Next
            DEZonen(4) = Delta_E_CIE1976(GreenYellow(0)(0), GreenYellow(0)(1), GreenYellow(0)(2), GreenYellow(1)(0), GreenYellow(1)(1), GreenYellow(1)(2))

            ' The 9000 starting minima exceed any distance the searches can find. The negative
            ' positions and k = -99 mean "nothing found" and "no overshoot".
            min = 9000 : min2 = 9000 : MinPos = -9000 : MinPos2 = -9000 : k = -99
            ' W = 0 and negative values are raised to 1, so they take the all-table path.
            If W < 2 Then W = 1
            Select Case W
                Case 1 'Nur Min und Min2, wenn eine neue Mindestzone dran ist
                    ' The first pass finds the nearest row. The second pass finds the nearest row
                    ' other than that one, so equal distances still give two different positions.
                    For zone = 0 To Delta_E.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = 0 To Delta_E.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    For zoneIndex As Integer = 0 To 4
                        ' k marks a sample that lies farther from its nearest shade than that
                        ' zone's first step. In the all-zone search it ends as the last zone whose
                        ' step min exceeds, counted from 1. In a single-zone search it is the zone
                        ' number counted from 1.
                        If min > DEZonen(zoneIndex) Then k = zoneIndex + 1
                    Next
                ' Each single-table case runs the same two passes over only that table's slice of
                ' the flat array. It sets k to the table number, counted from 1, when the best
                ' match is farther away than the table's first step.
                Case 2
                    For zone = 0 To Red.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = 0 To Red.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    If min > DEZonen(0) Then k = 1
                Case 3
                    found = Red.GetUpperBound(0) + 1
                    For zone = found To found + Brown.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = found To found + Brown.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    If min > DEZonen(1) Then k = 2
                Case 4
                    found = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1
                    For zone = found To found + BrownYellow.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = found To found + BrownYellow.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    If min > DEZonen(2) Then k = 3
                Case 5
                    found = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1 + BrownYellow.GetUpperBound(0) + 1
                    For zone = found To found + Yellow.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = found To found + Yellow.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    If min > DEZonen(3) Then k = 4
                Case 6
                    found = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1 + BrownYellow.GetUpperBound(0) + 1 + Yellow.GetUpperBound(0) + 1
                    For zone = found To Delta_E.GetUpperBound(0)
                        If Delta_E(zone) < min Then min = Delta_E(zone) : MinPos = zone
                    Next
                    For zone = found To Delta_E.GetUpperBound(0)
                        If zone <> MinPos Then If Delta_E(zone) < min2 Then min2 = Delta_E(zone) : MinPos2 = zone
                    Next
                    If min > DEZonen(4) Then k = 5
            End Select

            ' With min never above min2, ratio lies between 0 and 0.5. It reaches 0.5 when the
            ' sample is equally far from both shades, and IsBetween decides from it which text
            ' form is used.
            ratio = min / (min + min2)
            DB(1) = Math.Round(min, 2).ToString(CI) 'delta-E min
            ' Element 2 is twice the propagated uncertainty of the chroma sqrt(a² + b²). For
            ' example, A = 3, B = 4 and fA = fB = 0.1 give 2 * (0.3 + 0.4) / 5 = 0.28. The zero
            ' case avoids dividing by zero.
            If A = 0.0 And B = 0.0 Then 'kein fehler
                DB(2) = "0"
            Else
                DB(2) = Math.Abs(2 * (A * fA + B * fB) / Sqrt(A ^ 2 + B ^ 2)).ToString(CI) 'fehler
            End If

            ' The texts come from the language table, so the output follows the selected user
            ' language.
            Dim BetweenText As String = MyParent._lang.GetLangVal("frmFarbe", "IsBetween")
            Dim AndText As String = MyParent._lang.GetLangVal("frmFarbe", "And")
            Dim Colornames(4) As String
            Colornames(0) = MyParent._lang.GetLangVal("frmSelectColor", "rot")
            Colornames(1) = MyParent._lang.GetLangVal("frmSelectColor", "braun")
            Colornames(2) = MyParent._lang.GetLangVal("frmSelectColor", "braungelb")
            Colornames(3) = MyParent._lang.GetLangVal("frmSelectColor", "gelb")
            Colornames(4) = MyParent._lang.GetLangVal("frmSelectColor", "gelbgruen")

            'schauen, ob der Pt-Bereich verlassen wurde
            i = 0
            ' i and j become table numbers (0 for Red to 4 for GreenYellow) for the nearest and
            ' second-nearest rows. For example, with Red upper bound 9 and Brown upper bound 5,
            ' flat index 12 passes 12 > 9 and 12 < 16, so it is in Brown.
            j = 0
            len1 = Red.GetUpperBound(0)
            If MinPos > len1 And MinPos < len1 + Brown.GetUpperBound(0) + 2 Then i = 1
            If MinPos2 > len1 And MinPos2 < len1 + Brown.GetUpperBound(0) + 2 Then j = 1
            len1 = len1 + (1 + Brown.GetUpperBound(0))
            If MinPos > len1 And MinPos < len1 + BrownYellow.GetUpperBound(0) + 2 Then i = 2
            If MinPos2 > len1 And MinPos2 < len1 + BrownYellow.GetUpperBound(0) + 2 Then j = 2
            len1 = len1 + (1 + BrownYellow.GetUpperBound(0))
            If MinPos > len1 And MinPos < len1 + Yellow.GetUpperBound(0) + 2 Then i = 3
            If MinPos2 > len1 And MinPos2 < len1 + Yellow.GetUpperBound(0) + 2 Then j = 3
            len1 = len1 + (1 + Yellow.GetUpperBound(0))
            If MinPos > len1 And MinPos < len1 + GreenYellow.GetUpperBound(0) + 2 Then i = 4
            If MinPos2 > len1 And MinPos2 < len1 + GreenYellow.GetUpperBound(0) + 2 Then j = 4
            ' Subtracting the rows of the preceding tables turns a flat index into a row number
            ' inside its table. Index 12 in the example becomes 12 - 9 - 1 = 2, which is printed
            ' as Brown-3.
            Select Case i                   'hier wird der korrekte Index erstellt
                Case 1
                    MinPos = MinPos - Red.GetUpperBound(0) - 1
                Case 2
                    MinPos = MinPos - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - 2
                Case 3
                    MinPos = MinPos - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - BrownYellow.GetUpperBound(0) - 3
                Case 4
                    MinPos = MinPos - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - BrownYellow.GetUpperBound(0) - Yellow.GetUpperBound(0) - 4
            End Select
            Select Case j
                Case 1
                    MinPos2 = MinPos2 - Red.GetUpperBound(0) - 1
                Case 2
                    MinPos2 = MinPos2 - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - 2
                Case 3
                    MinPos2 = MinPos2 - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - BrownYellow.GetUpperBound(0) - 3
                Case 4
                    MinPos2 = MinPos2 - Red.GetUpperBound(0) - Brown.GetUpperBound(0) - BrownYellow.GetUpperBound(0) - Yellow.GetUpperBound(0) - 4
            End Select
            ' In the all-table mode, a match at the very first Red row or the very last
            ' GreenYellow row, or a ratio that IsBetween rejects, prints one shade. Otherwise it
            ' prints the two nearest shades, which may come from different tables.
            If W = 1 Or W = 0 Then 'Ausgabe von Pt-Co
                If (i = 0 And MinPos = 0) Or (i = 4 And MinPos = GreenYellow.GetUpperBound(0)) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(i) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(i) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(j) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                ' Any overshoot replaces the text with "> first shade" of the nearest table. In
                ' the all-table mode k is not tied to table i.
                If k > 0 Then DB(0) = " > " & Colornames(i) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If
            ' The single-table blocks treat the first and last rows of their own table as ends of
            ' the scale, and name both shades with that table's colour.
            If W = 2 Then 'Ausgabe von Rot
                If MinPos = 0 Or MinPos = Red.GetUpperBound(0) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(0) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(0) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(0) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                If k = 1 Then DB(0) = " > " & Colornames(0) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If
            If W = 3 Then 'Ausgabe von Bb
                If MinPos = 0 Or MinPos = Brown.GetUpperBound(0) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(1) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(1) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(1) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                If k = 2 Then DB(0) = " > " & Colornames(1) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If
            If W = 4 Then 'Ausgabe von BY
                If MinPos = 0 Or MinPos = BrownYellow.GetUpperBound(0) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(2) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(2) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(2) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                If k = 3 Then DB(0) = " > " & Colornames(2) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If
            If W = 5 Then 'Ausgabe von GE
                If MinPos = 0 Or MinPos = Yellow.GetUpperBound(0) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(3) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(3) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(3) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                If k = 4 Then DB(0) = " > " & Colornames(3) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If
            If W = 6 Then 'Ausgabe von YG
                If MinPos = 0 Or MinPos = GreenYellow.GetUpperBound(0) Or Not IsBetween(ratio) Then 'Außerhalb des Definierbaren Bereichs
                    DB(0) = Colornames(4) & "-" & (MinPos + 1).ToString(CI)
                Else 'aufgrund der Messunsicherheit ist dayzwischen definierbar
                    DB(0) = BetweenText & " " & Colornames(4) & "-" & (MinPos + 1).ToString(CI) & " " _
                    & AndText & " " & Colornames(4) & "-" & (MinPos2 + 1).ToString(CI)
                End If
                If k = 5 Then DB(0) = " > " & Colornames(4) & "-1" 'Paleler als der Kritische Ton kann eher Co ausgegeben werden
            End If

            'aufgrund der besonderheiten bei sehr hellen proben nochmals testen
            If L > 98.5 And Abs(A) < 0.2 And Abs(B) < 0.2 Then
                ' For very light, almost neutral samples, the result is replaced by "< shade" of
                ' the nearest row. Because And binds tighter than Or, W = 1 always takes this
                ' first branch.
                If W = 1 Or W = 0 And MinPos > -1 Then
                    DB(0) = " < " & Colornames(i) & "-" & (MinPos + 1).ToString(CI)
                Else
                    ' W - 2 maps modes 2 to 6 onto the colour names of Red to GreenYellow.
                    DB(0) = " < " & Colornames(W - 2) & "-" & (MinPos + 1).ToString(CI)
                End If
            End If

        Catch ex As Exception
            WriteError("Function Calculate_PhEur, L = " & L.ToString(CI) & ", a = " & A.ToString(CI) & ", b = " & B.ToString(CI) & " W = " & W.ToString(CI), ex)
        End Try
        Return DB
    End Function

    ''' <summary>
    ''' Returns a piecewise linear factor for whole wavelengths from 360 to 440, in bands of 10 and
    ''' 11 values. Any other wavelength returns 1.
    ''' </summary>
    Friend Function Get_Trans_Correction_Factor(ByVal WL As Integer) As Double
        Dim corr_fac As Double = 1
        ' = m*Wellenlänge+b
        Try
            ' For example, WL = 365 gives -0.00384 * 365 + 2.3824 = 0.9808, and WL = 400 falls in
            ' the 391 to 400 band and gives 0.8865.
            If WL > 359 And WL < 371 Then corr_fac = -0.00384 * WL + 2.3824
            If WL > 370 And WL < 381 Then corr_fac = -0.00169 * WL + 1.5869
            If WL > 380 And WL < 391 Then corr_fac = -0.00204 * WL + 1.7199
            If WL > 390 And WL < 401 Then corr_fac = -0.00378 * WL + 2.3985
            If WL > 400 And WL < 411 Then corr_fac = -0.00411 * WL + 2.5305
            If WL > 410 And WL < 421 Then corr_fac = 0.00432 * WL - 0.9258
            If WL > 420 And WL < 431 Then corr_fac = 0.0092 * WL - 2.9754
            If WL > 430 And WL < 441 Then corr_fac = 0.00194 * WL + 0.1464
        Catch ex As Exception
            WriteError("Function Get_Trans_Correction_Factor, WL = " & WL.ToString(CI), ex)
        End Try
        Return corr_fac

    End Function

    ''' <summary>
    ''' Both three-number overloads only pack X, Y, Z into an array for the array versions, which
    ''' overwrite that array.
    ''' </summary>
    Friend Function Calculate_ASTM(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As String
        Dim XYZ2(2) As Double : XYZ2(0) = X : XYZ2(1) = Y : XYZ2(2) = Z
        'ASTM Farben bei 12" ; C-Lichtart
        Return Calculate_ASTM(XYZ2)
    End Function
    Friend Function Calculate_ASTM2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double
        Dim XYZ2(2) As Double : XYZ2(0) = X : XYZ2(1) = Y : XYZ2(2) = Z
        'ASTM Farben bei 12" ; C-Lichtart
        Return Calculate_ASTM2(XYZ2)
    End Function

    ''' <summary>
    ''' Maps the rounded value from Calculate_ASTM2 onto half-step labels. For example, 2.3 gives "L
    ''' 2.5", anything up to 0.5 gives "L 0.5", and anything above 8 gives "D 8".
    ''' </summary>
    Friend Function Calculate_ASTM(ByVal XYZ2() As Double) As String
        Dim ASTM As String = String.Empty
        Try
            Dim DB As Double
            DB = Calculate_ASTM2(XYZ2)
            If DB <= 0.5 Then ASTM = "L 0.5"
            If DB > 8 Then ASTM = "D 8"
            If DB > 0.5 And DB <= 1 Then ASTM = "L 1"
            If DB > 1 And DB <= 1.5 Then ASTM = "L 1.5"
            If DB > 1.5 And DB <= 2 Then ASTM = "L 2"
            If DB > 2 And DB <= 2.5 Then ASTM = "L 2.5"
            If DB > 2.5 And DB <= 3 Then ASTM = "L 3"
            If DB > 3 And DB <= 3.5 Then ASTM = "L 3.5"
            If DB > 3.5 And DB <= 4 Then ASTM = "L 4"
            If DB > 4 And DB <= 4.5 Then ASTM = "L 4.5"
            If DB > 4.5 And DB <= 5 Then ASTM = "L 5"
            If DB > 5 And DB <= 5.5 Then ASTM = "L 5.5"
            If DB > 5.5 And DB <= 6 Then ASTM = "L 6"
            If DB > 6 And DB <= 6.5 Then ASTM = "L 6.5"
            If DB > 6.5 And DB <= 7 Then ASTM = "L 7"
            If DB > 7 And DB <= 7.5 Then ASTM = "L 7.5"
            If DB > 7.5 And DB <= 8 Then ASTM = "L 8"
        Catch ex As Exception
            WriteError("Function Calculate_ASTM, XYZ2 = " & XYZ2.ToString, ex)
        End Try
        Return ASTM
    End Function

    ''' <summary>
    ''' Returns 0.25 + 0.8695 times the sum of the three -log10 ratios to the reference white,
    ''' rounded to one decimal, or -99 on an exception. For example, X = 9.8074, Y = 10, Z = 11.8232
    ''' gives ratios of 1 each and 0.25 + 2.6085, which rounds to 2.9 and is labelled "L 3".
    ''' </summary>
    Friend Function Calculate_ASTM2(ByVal XYZ2() As Double) As Double
        Try
            'nach der Formel XYZ(D)=-log10(XYZ(L)/98,074) lässt sich der ASTMWert dieser Messung aus XYZ berechnen
            'je kleiner der Wert ist, desto heller ist der Farbton
            XYZ2(0) = -Math.Log10(XYZ2(0) / 98.074)
            ' The converted values are written back into the array that was passed in, so the
            ' caller's X, Y, Z are lost after the call.
            XYZ2(1) = -Math.Log10(XYZ2(1) / 100)
            ' A Z of 0.01 or less is replaced by a fixed term, which keeps the logarithm finite
            ' for zero or negative Z.
            If XYZ2(2) > 0.01 Then XYZ2(2) = -Math.Log10(XYZ2(2) / 118.232) Else XYZ2(2) = -Math.Log10(0.00008457947087083023)
            Dim DB As Double = 0.25 + 0.8695 * (XYZ2(0) + XYZ2(1) + XYZ2(2))
            'laut ASTM-Norm 1209-00 s.6 Gleichung unten
            Return Math.Round(DB, 1)
        Catch ex As Exception
            WriteError("Function Calculate_ASTM2, XYZ2 = " & XYZ2.ToString, ex)
        End Try
        ' This is reached only when the Try block fails, because a successful run returns inside
        ' it.
        Return -99
    End Function
    ''' <summary>
    ''' Builds a text made of a fixed prefix, the index s and an error text formatted by
    ''' MyParent.GetError. Alpha, Beta and Theta come from the colour settings. An exception returns
    ''' the prefix alone.
    ''' </summary>
    Friend Function Calculate_Saybolt(ByVal Lab() As Double, ByVal dLab() As Double) As String
        Dim DB As String = "Saybolt Index ASTM D156, D6045: "
        Dim Alpha, Beta, Theta As Double
        Alpha = MyParent._Color_Settings.SayboltAlpha
        Beta = MyParent._Color_Settings.SayboltBeta
        Theta = MyParent._Color_Settings.SayboltTheta
        Try
            ' The flag is reset on every call and stays True only when all three constants equal
            ' the stored oriAlpha, oriBeta and oriTheta.
            IsOriginalSaybolt = True
            If Alpha <> oriAlpha Then IsOriginalSaybolt = False
            If Beta <> oriBeta Then IsOriginalSaybolt = False
            If Theta <> oriTheta Then IsOriginalSaybolt = False
            ' scale is the Lab distance of the sample from L = 100, a = b = 0. For L = 100 and a =
            ' b = 0 it is zero, Log10 then gives negative infinity, and s reduces to Alpha.
            Dim scale As Double = Math.Sqrt((100 - Lab(0)) ^ 2 + Lab(1) ^ 2 + Lab(2) ^ 2)
            ' h is half of the dLab uncertainty propagated onto scale, as the dot product of the
            ' offset and dLab divided by the offset's length.
            Dim h As Double = ((100 - Lab(0)) * dLab(0) + Lab(1) * dLab(1) + Lab(2) * dLab(2)) / (2.0 * scale)
            ' s is rounded before the clamp to the range -16 to 30 is applied.
            Dim s As Double = Math.Round(Alpha + ((Beta / (Math.Log10(scale) - Theta))), 1) '-16 to +30
            ' Dividing by scale * ln 10 turns the uncertainty of scale into the uncertainty of
            ' log10(scale), which is the quantity s is built from.
            Dim hs As Double = h / (scale * Math.Log(10))
            If s < -16 Then s = -16
            If s > 30 Then s = 30
            Dim sf As String = MyParent.GetError(hs)
            DB = DB & s.ToString(CI) & " " & sf
        Catch ex As Exception
            WriteError("Function Calculate_Saybolt, Lab = " & Lab.ToString, ex)
        End Try
        Return DB
    End Function

End Class
