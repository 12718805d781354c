' Turns a filter name into a single rounded number computed from the transmission spectrum held in
' Trans2. GetKlettFilterRange looks the filter up in a fixed table of wavelength bounds, peak and
' curve widths. GetKlettIntegral weights each Trans2 row in that range with a two-sided Gaussian,
' converts it to extinction, corrects and sums it, then offsets and scales the sum. Trans2 must be
' filled before the integral is requested, and the integral overwrites the KlettMax field as it
' runs. Failures are logged and reported as -99.
Partial Friend Class frmFarbe
    Inherits Form

#Region "Declarations"
    ''' <summary>
    ''' Jagged array read by GetKlettIntegral with row index = wavelength − 360 and column 4 taken
    ''' as transmission.
    ''' </summary>
    Private Trans2()() As Double
#End Region

#Region "Private Functions"
    Private Function GetKlettFilterRange(ByVal Filter As String) As Integer()
        'Description: returns a starting and end wavelength for a given filter
        Dim myArray(4) As Integer
        Try
            ' An unlisted filter matches no Case, so all five slots stay 0; GetKlettIntegral then
            ' reads Trans2(-360) and returns -99.
            Select Case Filter
                Case "KS-40"
                    myArray(0) = 380
                    myArray(1) = 430
                    myArray(2) = 400
                    myArray(3) = Trubgrenze
                    myArray(4) = 14
                Case "KS-42"
                    myArray(0) = 400
                    myArray(1) = 450
                    myArray(2) = 417
                    myArray(3) = 8
                    myArray(4) = 15

                Case "KS-44"
                    myArray(0) = 410
                    myArray(1) = 480
                    myArray(2) = 440
                    myArray(3) = 14
                    myArray(4) = 19

                Case "KS-47"
                    myArray(0) = 445
                    myArray(1) = 505
                    myArray(2) = 470
                    myArray(3) = 12
                    myArray(4) = 17

                Case "KS-50"
                    myArray(0) = 470
                    myArray(1) = 530
                    myArray(2) = 500
                    myArray(3) = 14
                    myArray(4) = 14

                Case "KS-52"
                    myArray(0) = 485
                    myArray(1) = 550
                    myArray(2) = 518
                    myArray(3) = 16
                    myArray(4) = 15

                Case "KS-54"
                    myArray(0) = 520
                    myArray(1) = 580
                    myArray(2) = 540
                    myArray(3) = Trubgrenze
                    myArray(4) = 19

                Case "KS-55"
                    myArray(0) = 520
                    myArray(1) = 600
                    myArray(2) = 550
                    myArray(3) = 15
                    myArray(4) = 23

                Case "KS-56"
                    myArray(0) = 540
                    myArray(1) = 590
                    myArray(2) = 560
                    myArray(3) = Trubgrenze
                    myArray(4) = 14

                Case "KS-59"
                    myArray(0) = 565
                    myArray(1) = 630
                    myArray(2) = 590
                    myArray(3) = 12
                    myArray(4) = 19

                Case "KS-60"
                    myArray(0) = 580
                    myArray(1) = 640
                    myArray(2) = 600
                    myArray(3) = Trubgrenze
                    myArray(4) = 19

                Case "KS-62"
                    myArray(0) = 590
                    myArray(1) = 660
                    myArray(2) = 620
                    myArray(3) = 14
                    myArray(4) = 19

                Case "KS-64"
                    myArray(0) = 620
                    myArray(1) = 680
                    myArray(2) = 640
                    myArray(3) = Trubgrenze
                    myArray(4) = 19

                Case "KS-66"
                    myArray(0) = 640
                    myArray(1) = 700
                    myArray(2) = 660
                    myArray(3) = Trubgrenze
                    myArray(4) = 19

                Case "KS-69"
                    myArray(0) = 660
                    myArray(1) = 740
                    myArray(2) = 690
                    myArray(3) = 14
                    myArray(4) = 24

            End Select


        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetKlettFilterRange, Filter = " & Filter, ex)
            ' The -99 values also push GetKlettIntegral's indices out of range, so it returns -99
            ' as well.
            myArray(0) = -99
            myArray(1) = -99
            myArray(2) = -99
            myArray(3) = -99
            myArray(4) = -99
        End Try

        Return myArray
    End Function


    Private Function GetKlettIntegral(ByVal Filter As String) As Double

        'Description: Calculates the integral specified by the filter
        Dim dblRueck As Double = 0
        Dim dblExtinktion As Double
        Dim dblE As Double
        Dim nt As Integer
        Dim KlettRange() As Integer
        Dim i As Integer
        Dim dblTrans As Double

        Try

            dblE = 0
            dblExtinktion = 0
            dblTrans = 0


            KlettRange = GetKlettFilterRange(Filter)

            ' Wavelengths become Trans2 row indices by subtracting 360, e.g. KS-42 gives rows 40
            ' to 90 with the peak at 57.
            i = KlettRange(0) - 360 'start index
            nt = KlettRange(1) - 360 'end index
            ' Writes the form-level KlettMax, so its value after the call is the last filter's
            ' peak row.
            KlettMax = KlettRange(2) - 360

            For j As Integer = i To nt
                ' The curve is asymmetric: slot 3 sets the width up to the peak and slot 4 beyond
                ' it. For KS-42 at j = 65, exp(-0.5·64/225) ≈ 0.867.
                If j <= KlettMax Then
                    dblE = System.Math.Exp(-0.5 * ((j - KlettMax) ^ 2) / KlettRange(3) ^ 2)
                Else
                    dblE = System.Math.Exp(-0.5 * ((j - KlettMax) ^ 2) / KlettRange(4) ^ 2)
                End If
                dblTrans = Trans2(j)(4) * dblE
                ' Extinction is log10(1/T) of the weighted transmission.
                dblExtinktion = System.Math.Log(1 / dblTrans, 10)
                ' The correction factor is looked up by wavelength in nm, hence j + 360.
                dblExtinktion = dblExtinktion * Farbrechner.Get_Trans_Correction_Factor(j + 360)
                dblRueck = dblRueck + dblExtinktion
            Next

            ' The constant offset is taken off the summed extinction before scaling. For example,
            ' a remainder of 5 gives 5·8.5735 − 28.6 = 14.2675, which rounds to 14; Math.Round
            ' uses round-half-to-even here.
            dblRueck = dblRueck - 14.4040225
            'Set output to target value range
            dblRueck = System.Math.Round(dblRueck * 8.5735 - 28.6, 0)

            ' Negative results are clamped to 0, so only the -99 error value is below zero.
            If dblRueck < 0 Then dblRueck = 0
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetKlettIntegral, Filter = " & Filter, ex)
            Return -99
        End Try

        Return dblRueck
    End Function


    ''' <summary>
    ''' Linear in i; for i = 400 it gives 1.0039893926 − 0.00066504 = 1.0033243526. It is Shared and
    ''' reads no form state.
    ''' </summary>
    Private Shared Function LampCompensationFactor(ByVal i As Integer) As Double
        'Description: returns the specific correction factor
        Return -0.0000016626 * i + 1.0039893926
    End Function

#End Region
End Class
