' Fits calibration polynomials of degree one to four to the grid's value pairs through the shared
' Det object and turns each fit into coefficients, an inverse conversion polynomial, correlation
' and detection limits. NeuBerechnen is the entry point: it validates and loads the table, runs
' Rechnen, then writes the selected degree's formula and labels and marks the method unsaved.
' Rechnen stores its results in shared per-degree arrays indexed 0 to 3 (degree minus one) and
' calls GetInvFactors after each higher-degree fit, which refits the curve with its axes swapped.
' Det is stateful: Values, Force_Zero and Regression are set before its results are read, and
' Rechnen afterwards restores Y and a free linear setting.
Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

#Region "Declaration"

    'Linear
    'Quadratisch
    'Kubisch
    'X^4
    'MoreValue

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Fits each degree that the point count allows, first free and then, when OhneNullRechnen is
    ''' False, again through zero, so the zero-forced results overwrite the free ones in the same
    ''' slot. Any exception is logged by WriteError and swallowed, which can leave the arrays partly
    ''' filled.
    ''' </summary>
    Private Sub Rechnen()   'Eingabedaten müssen bekannt sein
        Try
            ' OhneNullRechnen False means a second fit forced through zero follows each free fit; it
            ' is False for blank mode and for water mode with chkNull ticked, True only for water
            ' mode without it.
            If optWater.Checked = True Then
                If chkNull.Checked = True Then
                    OhneNullRechnen = False
                Else
                    OhneNullRechnen = True
                End If
            End If
            If optBlind.Checked = True Then
                OhneNullRechnen = False
            End If

            'Punkte aus dem Grid zählen
            WahrePunkte = GetAllPoints()
            ' With no usable point the procedure beeps and returns before Det or any result array
            ' is touched, so MethodIsSet keeps its earlier value.
            If WahrePunkte < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            'Alpha
            Select Case lstAlpha.SelectedIndex
                ' Indices 0 to 4 give 0.1, 0.05, 0.01, 0.005 and 0.001, and index 5 gives 0.05
                ' again; any other index, such as -1 with nothing selected, keeps the significance
                ' Det already held.
                Case 0
                    Det.Significance = 0.1
                Case 1
                    Det.Significance = 0.05
                Case 2
                    Det.Significance = 0.01
                Case 3
                    Det.Significance = 0.005
                Case 4
                    Det.Significance = 0.001
                Case 5
                    Det.Significance = 0.05
            End Select

            ' Det's inputs are all set before its Status and results are read; Regression = 1
            ' selects the linear fit and Force_Zero False lets it keep an intercept.
            Det.Used_Values = UseY
            Det.Values = Y
            Det.Fixed_Grad = lstReg.SelectedIndex
            Det.Force_Zero = False
            Det.Regression = 1

            ' Zeroing the three limits first means they stay 0 when the linear fit does not report
            ' "OK".
            Nachweisgrenze = 0.0
            Erfassungsgrenze = 0.0
            Bestimmungsgrenze = 0.0

            If Det.Status = "OK" Then
                'Korrelationskoeffizient
                Correlation = Det.Correlation_Coefficient
                K(0) = Correlation(0)
                Sx(0) = Det.Sigma_X
                Sy(0) = Det.Sigma_Y
                Sxy(0) = Det.Sigma_XY
                V(0) = Det.Variance

                'Berechnung Faktoren F0 und F1
                A(0) = Det.F0     'wenn Punkte<3 Then Wert=0
                B(0) = Det.F1
                ' The inverse of Y = A + B*X is X = -A/B + (1/B)*Y, stored in slot 0 of FFaktor; A
                ' = 2 and B = 4 give FFaktor(0)(0) = -0.5 and FFaktor(0)(1) = 0.25. B = 0 yields
                ' an infinite Double rather than an exception.
                FFaktor(0)(1) = 1 / B(0)
                FFaktor(0)(0) = -1 * A(0) / B(0)

                ' The unused higher terms of the linear slot are zeroed so no value from an
                ' earlier calculation survives in them.
                C(0) = 0.0
                FFaktor(0)(2) = 0

                D(0) = 0.0
                FFaktor(0)(3) = 0

                E(0) = 0.0
                FFaktor(0)(4) = 0

                F(0) = 0.0

                Outlier = Det.Get_Outliers
                'doppelt rechnen ohne absolutes Glied
                If OhneNullRechnen = False Then
                    ' The zero-forced refit reuses the same Y and overwrites every slot-0 value,
                    ' so with OhneNullRechnen False the linear results are those without an
                    ' intercept; A and the inverse offset are set to 0 by hand.
                    Det.Used_Values = UseY
                    Det.Force_Zero = True
                    Det.Regression = 1
                    If Det.Status = "OK" Then
                        'Korrelationskoeffizient
                        Correlation = Det.Correlation_Coefficient
                        K(0) = Correlation(0)
                        Sx(0) = Det.Sigma_X
                        Sy(0) = Det.Sigma_Y
                        Sxy(0) = Det.Sigma_XY
                        V(0) = Det.Variance

                        'Berechnung Faktoren F0 und F1
                        A(0) = 0.0    'wenn Punkte<3 Then Wert=0
                        FFaktor(0)(0) = 0.0
                        B(0) = Det.F1
                        ' Through the origin the inverse is simply X = Y / B, so only the slope
                        ' term of FFaktor(0) is recomputed.
                        FFaktor(0)(1) = 1 / B(0)

                        C(0) = 0.0
                        FFaktor(0)(2) = 0

                        D(0) = 0.0
                        FFaktor(0)(3) = 0

                        E(0) = 0.0
                        FFaktor(0)(4) = 0

                        F(0) = 0.0

                        Outlier = Det.Get_Outliers
                    End If
                End If

                ' Force_Zero is set to the user's choice before the limits are read, so they refer
                ' to the zero-forced line in blind mode or with chkNull ticked and to the free
                ' line otherwise; no new Regression is assigned here.
                If chkNull.Checked = True Or optBlind.Checked = True Then
                    Det.Force_Zero = True
                Else
                    Det.Force_Zero = False
                End If

                ' Limits are kept as absolute values, so a negative result from Det is stored as
                ' positive.
                Nachweisgrenze = Math.Abs(Det.Decision_Limit)
                Erfassungsgrenze = Math.Abs(Det.Detection_Limit)
                Bestimmungsgrenze = Math.Abs(Det.Determination_Limit)

                ' These deviations are read while Force_Zero holds the value set just above.
                SF0(0) = Det.Standard_Abweichung_X0
                SF1(0) = Det.Standard_Abweichung_X1
                Sy0(0) = Det.Rest_Standard_Abweichung
                verfSt(0) = Det.Verfahrens_Standard_Abweichung
                verfVarKo(0) = Det.Verfahrens_Variations_Koeffizient
            End If

            ' Each higher degree needs at least degree plus two points: more than 3 for quadratic,
            ' more than 4 for cubic, more than 5 for x^4. A degree that is skipped keeps its
            ' slot's earlier values.
            If WahrePunkte > 3 Then
                'Quadrat
                Det.Used_Values = UseY
                Det.Values = Y
                Det.Force_Zero = False
                Det.Regression = 2

                If Det.Status = "OK" Then
                    'Korrelationskoeffizient
                    Correlation = Det.Correlation_Coefficient
                    ' Correlation holds one entry per degree; the quadratic coefficient is read at
                    ' index 1, the same slot used for every other quadratic result.
                    K(1) = Correlation(1)
                    Sx(1) = Det.Sigma_X
                    Sy(1) = Det.Sigma_Y
                    Sxy(1) = Det.Sigma_XY
                    V(1) = Det.Variance

                    'Berechnung Faktoren F0, F1, F2
                    A(1) = Det.F0
                    B(1) = Det.F1
                    C(1) = Det.F2
                    D(1) = 0.0
                    E(1) = 0.0
                    F(1) = 0.0

                    SF0(1) = Det.Standard_Abweichung_X0
                    SF1(1) = Det.Standard_Abweichung_X1
                    Sy0(1) = Det.Rest_Standard_Abweichung
                    verfSt(1) = Det.Verfahrens_Standard_Abweichung
                    verfVarKo(1) = Det.Verfahrens_Variations_Koeffizient

                    ' The inverse is computed from the free coefficients just stored in A(1), B(1)
                    ' and C(1), so this call must stay after those assignments.
                    GetInvFactors(2, False) 'argh.......

                    ' GetInvFactors leaves Det holding its swapped data, so Y is restored before
                    ' the zero-forced quadratic fit.
                    Det.Values = Y

                    If OhneNullRechnen = False Then
                        Det.Used_Values = UseY
                        Det.Force_Zero = True
                        Det.Regression = 2
                        If Det.Status = "OK" Then
                            'Korrelationskoeffizient
                            Correlation = Det.Correlation_Coefficient
                            K(1) = Correlation(1)
                            Sx(1) = Det.Sigma_X
                            Sy(1) = Det.Sigma_Y
                            Sxy(1) = Det.Sigma_XY
                            V(1) = Det.Variance

                            ' The forced fit has no constant, so A(1) is set to 0 by hand before
                            ' GetInvFactors evaluates the curve from these coefficients.
                            A(1) = 0.0
                            B(1) = Det.F1
                            C(1) = Det.F2
                            D(1) = 0.0
                            E(1) = 0.0
                            F(1) = 0.0

                            SF0(1) = Det.Standard_Abweichung_X0
                            SF1(1) = Det.Standard_Abweichung_X1
                            Sy0(1) = Det.Rest_Standard_Abweichung
                            verfSt(1) = Det.Verfahrens_Standard_Abweichung
                            verfVarKo(1) = Det.Verfahrens_Variations_Koeffizient

                            ' This second call overwrites FFaktor(1) with the inverse of the curve
                            ' through zero.
                            GetInvFactors(2, True) 'argh.......
                        End If
                    End If
                End If
            End If

            ' The cubic fit follows the same sequence of free fit, inverse, forced fit, inverse in
            ' slot 2, from at least five points.
            If WahrePunkte > 4 Then
                'Kubisch
                Det.Used_Values = UseY
                Det.Values = Y
                Det.Force_Zero = False
                Det.Regression = 3
                If Det.Status = "OK" Then
                    'Korrelationskoeffizient
                    Correlation = Det.Correlation_Coefficient
                    K(2) = Correlation(2)
                    Sx(2) = Det.Sigma_X
                    Sy(2) = Det.Sigma_Y
                    Sxy(2) = Det.Sigma_XY
                    V(2) = Det.Variance

                    'Berechnung Faktoren F0, F1, F2, F3
                    A(2) = Det.F0
                    B(2) = Det.F1
                    C(2) = Det.F2
                    D(2) = Det.F3
                    E(2) = 0.0
                    F(2) = 0.0

                    SF0(2) = Det.Standard_Abweichung_X0
                    SF1(2) = Det.Standard_Abweichung_X1
                    Sy0(2) = Det.Rest_Standard_Abweichung
                    verfSt(2) = Det.Verfahrens_Standard_Abweichung
                    verfVarKo(2) = Det.Verfahrens_Variations_Koeffizient

                    ' Evaluates the free cubic from A(2) to D(2), so it must follow those
                    ' assignments.
                    GetInvFactors(3, False) 'argh.......

                    ' Restores Y after GetInvFactors replaced Det's data, as in the quadratic
                    ' branch.
                    Det.Values = Y

                    If OhneNullRechnen = False Then
                        Det.Used_Values = UseY
                        Det.Force_Zero = True
                        Det.Regression = 3
                        If Det.Status = "OK" Then
                            'Korrelationskoeffizient
                            Correlation = Det.Correlation_Coefficient
                            K(2) = Correlation(2)
                            Sx(2) = Det.Sigma_X
                            Sy(2) = Det.Sigma_Y
                            Sxy(2) = Det.Sigma_XY
                            V(2) = Det.Variance

                            A(2) = 0.0
                            B(2) = Det.F1
                            C(2) = Det.F2
                            D(2) = Det.F3
                            E(2) = 0.0
                            F(2) = 0.0

                            SF0(2) = Det.Standard_Abweichung_X0
                            SF1(2) = Det.Standard_Abweichung_X1
                            Sy0(2) = Det.Rest_Standard_Abweichung
                            verfSt(2) = Det.Verfahrens_Standard_Abweichung
                            verfVarKo(2) = Det.Verfahrens_Variations_Koeffizient

                            GetInvFactors(3, True) 'argh.......
                        End If
                    End If
                End If
            End If

            ' The x^4 fit uses slot 3 and at least six points; it is the only degree that fills E.
            If WahrePunkte > 5 Then
                'x^4
                Det.Used_Values = UseY
                Det.Values = Y
                Det.Force_Zero = False
                Det.Regression = 4
                If Det.Status = "OK" Then
                    'Korrelationskoeffizient
                    Correlation = Det.Correlation_Coefficient
                    K(3) = Correlation(3)
                    Sx(3) = Det.Sigma_X
                    Sy(3) = Det.Sigma_Y
                    Sxy(3) = Det.Sigma_XY
                    V(3) = Det.Variance

                    'Berechnung Faktoren F0, F1, F2, F3, F4
                    A(3) = Det.F0
                    B(3) = Det.F1
                    C(3) = Det.F2
                    D(3) = Det.F3
                    E(3) = Det.F4
                    F(3) = 0.0

                    SF0(3) = Det.Standard_Abweichung_X0
                    SF1(3) = Det.Standard_Abweichung_X1
                    Sy0(3) = Det.Rest_Standard_Abweichung
                    verfSt(3) = Det.Verfahrens_Standard_Abweichung
                    verfVarKo(3) = Det.Verfahrens_Variations_Koeffizient

                    ' Evaluates the free quartic from A(3) to E(3); Y is restored on the next line
                    ' before the forced fit.
                    GetInvFactors(4, False) 'argh.......

                    Det.Values = Y

                    If OhneNullRechnen = False Then
                        Det.Used_Values = UseY
                        Det.Force_Zero = True
                        Det.Regression = 4
                        If Det.Status = "OK" Then
                            'Korrelationskoeffizient
                            Correlation = Det.Correlation_Coefficient
                            K(3) = Correlation(3)
                            Sx(3) = Det.Sigma_X
                            Sy(3) = Det.Sigma_Y
                            Sxy(3) = Det.Sigma_XY
                            V(3) = Det.Variance

                            A(3) = 0.0
                            B(3) = Det.F1
                            C(3) = Det.F2
                            D(3) = Det.F3
                            E(3) = Det.F4
                            F(3) = 0.0

                            SF0(3) = Det.Standard_Abweichung_X0
                            SF1(3) = Det.Standard_Abweichung_X1
                            Sy0(3) = Det.Rest_Standard_Abweichung
                            verfSt(3) = Det.Verfahrens_Standard_Abweichung
                            verfVarKo(3) = Det.Verfahrens_Variations_Koeffizient

                            GetInvFactors(4, True) 'argh.......
                        End If
                    End If
                End If
            End If

            ' Leaves Det with the original data and a free linear setting, so later readers of Det
            ' do not see the last degree's zero-forced or swapped state; MethodIsSet becomes True
            ' even when some fit did not report "OK".
            Det.Values = Y
            Det.Force_Zero = False
            Det.Regression = 1
            MethodIsSet = True

        Catch ex As Exception
            WriteError("Sub Rechnen", ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each row, column 0 receives the fitted curve's value at Y(i)(0) and column 1 receives
    ''' Y(i)(0) itself, so refitting with Det swaps the roles of the two axes and yields the inverse
    ''' polynomial of degree Reg. The coefficients go to FFaktor(Reg - 1); a Reg outside 2 to 4
    ''' leaves column 0 at zero and writes nothing to FFaktor.
    ''' </summary>
    Private Sub GetInvFactors(ByVal Reg As Integer, ByVal ForceZero As Boolean)
        Dim WerteY()() As Double
        Try
            ' One two-element row is created per row of Y.
            ReDim WerteY(Y.GetUpperBound(0))
            For i As Integer = 0 To Y.GetUpperBound(0)
                 ReDim WerteY(i)(1)
            Next
            WerteY.Initialize()

            For i As Integer = 0 To Y.GetUpperBound(0)
                WerteY(i)(1) = Y(i)(0)
                Select Case Reg
                    Case 2  'Quadrat
                        ' With A(1) = 0, B(1) = 2, C(1) = 1 and Y(i)(0) = 3, the row becomes (15,
                        ' 3), so the refit maps the value 15 back to 3.
                        WerteY(i)(0) = Y(i)(0) ^ 2 * C(1) + Y(i)(0) * B(1) + A(1)
                    Case 3  'Kubisch
                        WerteY(i)(0) = Y(i)(0) ^ 3 * D(2) + Y(i)(0) ^ 2 * C(2) + Y(i)(0) * B(2) + A(2)
                    Case 4  'x^4
                        WerteY(i)(0) = Y(i)(0) ^ 4 * E(3) + Y(i)(0) ^ 3 * D(3) + Y(i)(0) ^ 2 * C(3) + Y(i)(0) * B(3) + A(3)
                End Select
            Next

            ' The inverse fit goes through zero when the forward fit did.
            Det.Used_Values = UseY
            ' Regression is assigned last, after Values, in the same order Rechnen uses before
            ' reading Status.
            Det.Force_Zero = ForceZero
            Det.Values = WerteY
            Det.Regression = Reg
            ' When the refit does not report "OK", FFaktor for this degree keeps its earlier
            ' values.
            If Det.Status = "OK" Then
                Select Case Reg
                    Case 2  'Quadrat
                        FFaktor(1)(0) = Det.F0
                        FFaktor(1)(1) = Det.F1
                        FFaktor(1)(2) = Det.F2
                        FFaktor(1)(3) = 0
                        FFaktor(1)(4) = 0
                    Case 3  'Kubisch
                        FFaktor(2)(0) = Det.F0
                        FFaktor(2)(1) = Det.F1
                        FFaktor(2)(2) = Det.F2
                        FFaktor(2)(3) = Det.F3
                        FFaktor(2)(4) = 0
                    Case 4  'x^4
                        FFaktor(3)(0) = Det.F0
                        FFaktor(3)(1) = Det.F1
                        FFaktor(3)(2) = Det.F2
                        FFaktor(3)(3) = Det.F3
                        FFaktor(3)(4) = Det.F4
                End Select
            End If
        Catch ex As Exception
            ' Failures are logged with the degree and the zero-forcing flag in the message,
            ' formatted with CI, and are not rethrown.
            WriteError("Sub GetInvFactors, Reg = " & Reg.ToString(CI) & ", ForceZero = " & ForceZero.ToString(CI), ex)
        Finally
            WerteY = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns silently until LoadIsReady is set and beeps on an incomplete table or a zero Xmax.
    ''' On success it fills the labels for the degree chosen in lstReg and marks the method as
    ''' changed and unsaved.
    ''' </summary>
    Friend Sub NeuBerechnen()             'globale Daten müssen bekannt sein
        Try
            If LoadIsReady = False Then Exit Sub
            If IsTableComplete() = False Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' Clears earlier results, loads the grid into the working arrays and finds the maxima;
            ' the Xmax check below relies on GetMax having run.
            ClearVariables()
            FillValues()
            GetMax()

            If Xmax = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            DeltaX = 0
            Rechnen()
            ' Any Status containing "ERROR" shows the localized determinant message and stops
            ' before IsCalculated is set or any label changes.
            If Det.Status.IndexOf("ERROR", StringComparison.Ordinal) > -1 Then
                Dim meld As String = MyParent._lang.GetLangVal("frmStatistik", "Determinante")
                MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            IsCalculated = True

            ' Every coefficient label starts at zero so that terms the chosen degree does not use
            ' show 0.
            lblF0.Text = "F0 = 0"
            lblF1.Text = "F1 = 0"
            lblF2.Text = "F2 = 0"
            lblF3.Text = "F3 = 0"
            lblF4.Text = "F4 = 0"
            ' Results are read from the slot equal to lstReg.SelectedIndex, the same
            ' degree-minus-one layout that Rechnen fills.
            lblVa.Text = "S(xo) = " & Format(verfSt(lstReg.SelectedIndex), "0.0000") & lstEinheit.Text
            lblR2.Text = "R^2 = " & Format(K(lstReg.SelectedIndex), "0.00000")

            Grid1.Columns(3).ReadOnly = False
            ' A correlation magnitude below 0.9 is shown in red: 0.89 turns red, while -0.95 stays
            ' black.
            If Math.Abs(K(lstReg.SelectedIndex)) < 0.9 Then
                lblR2.ForeColor = Color.Red
            Else
                lblR2.ForeColor = Color.Black
            End If

            Select Case lstReg.SelectedIndex

                Case 0 'Linear

                    ' The formula with a constant appears only in water mode without chkNull,
                    ' exactly when Rechnen skipped the zero-forced refit.
                    If optWater.Checked = True And chkNull.Checked = False Then
                        txtFormel.Text = "Y = B * X + A"
                        lblF0.Text = "F0 = " & Format(FFaktor(0)(0), "0.00000")
                        lblF1.Text = "F1 = " & Format(FFaktor(0)(1), "0.00000")
                    Else
                        txtFormel.Text = "Y = B * X"
                        lblF0.Text = "F0 = 0"
                        lblF1.Text = "F1 = " & Format(FFaktor(0)(1), "0.00000")
                    End If

                    ' Intercept as a percentage of the largest signal, rounded to three decimals:
                    ' A = 0.5 and Ymax = 200 give 0.25 %. After a zero-forced fit A is 0, giving 0
                    ' %.
                    txtF0.Text = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(0)) / Ymax, 3).ToString(CI) & " %"

                    ' Linear and quadratic print their curve and borders; the cubic and x^4
                    ' branches print only the curve.
                    PrintLinear()
                    PrintLinearBorders()

                Case 1 'Quadrat

                    If optWater.Checked = True And chkNull.Checked = False Then
                        txtFormel.Text = "Y = C * X^2 + B * X + A"
                        lblF0.Text = "F0 = " & Format(FFaktor(1)(0), "0.00000")
                        lblF1.Text = "F1 = " & Format(FFaktor(1)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(1)(2), "0.00000")
                    Else
                        txtFormel.Text = "Y = C * X^2 + B * X"
                        lblF0.Text = "F0 = 0"
                        lblF1.Text = "F1 = " & Format(FFaktor(1)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(1)(2), "0.00000")
                    End If

                    txtF0.Text = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(1)) / Ymax, 3).ToString(CI) & " %"

                    PrintQuadrat()
                    PrintQuadraticBorders()

                Case 2 'Kubisch

                    If optWater.Checked = True And chkNull.Checked = False Then
                        txtFormel.Text = "Y=D*X^3+C*X^2+B*X+A"
                        lblF0.Text = "F0 = " & Format(FFaktor(2)(0), "0.00000")
                        lblF1.Text = "F1 = " & Format(FFaktor(2)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(2)(2), "0.00000")
                        lblF3.Text = "F3 = " & Format(FFaktor(2)(3), "0.00000")
                    Else
                        txtFormel.Text = "Y=D*X^3+C*X^2+B*X"
                        lblF0.Text = "F0 = 0"
                        lblF1.Text = "F1 = " & Format(FFaktor(2)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(2)(2), "0.00000")
                        lblF3.Text = "F3 = " & Format(FFaktor(2)(3), "0.00000")
                    End If

                    txtF0.Text = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(2)) / Ymax, 3).ToString(CI) & " %"

                    PrintKubisch()

                Case 3 'x^4

                    If optWater.Checked = True And chkNull.Checked = False Then
                        txtFormel.Text = "Y=E*x^4+D*X^3+C*X^2+B*X+A"
                        lblF0.Text = "F0 = " & Format(FFaktor(3)(0), "0.00000")
                        lblF1.Text = "F1 = " & Format(FFaktor(3)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(3)(2), "0.00000")
                        lblF3.Text = "F3 = " & Format(FFaktor(3)(3), "0.00000")
                        lblF4.Text = "F4 = " & Format(FFaktor(3)(4), "0.00000")
                    Else
                        txtFormel.Text = "Y=E*x^4+D*X^3+C*X^2+B*X"
                        lblF0.Text = "F0 = 0"
                        lblF1.Text = "F1 = " & Format(FFaktor(3)(1), "0.00000")
                        lblF2.Text = "F2 = " & Format(FFaktor(3)(2), "0.00000")
                        lblF3.Text = "F3 = " & Format(FFaktor(3)(3), "0.00000")
                        lblF4.Text = "F4 = " & Format(FFaktor(3)(4), "0.00000")
                    End If

                    txtF0.Text = "A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(3)) / Ymax, 3).ToString(CI) & " %"

                    PrintX4()
            End Select

            ' Sets the F0 label to 0 whenever the fit went through zero, regardless of the branch
            ' above.
            If optBlind.Checked = True Or chkNull.Checked = True Then
                lblF0.Text = "F0 = 0"
            End If

            ' After success the mode options are enabled again, cancel is disabled, printing is
            ' allowed and every saved flag is cleared so the new results must be saved;
            ' SetOriginalData runs last.
            optWater.Enabled = True
            optBlind.Enabled = True
            cmdAbbrechen.Enabled = False
            cmdDrucken.Enabled = True
            SavedAsFile = False
            MyParent.New_Method_Is_Saved = False
            MyParent.New_Method_Is_In_Database = False
            SetOriginalData()
        Catch ex As Exception
            WriteError("Sub NeuBerechnen", ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each row, counts the other rows that share its first-column value, but skips a row whose
    ''' value equals the previous row's; the total is returned with 1 as the floor. Values 1, 1, 2
    ''' give 1 because the second 1 is skipped, while 1, 2, 1 give 2.
    ''' </summary>
    Private Function GetAdditionalFreiheitsgerade() As Integer

        Dim FG As Integer = 0
        Dim CurX As Double
        Dim LastX As Double
        Dim SameXCount As Integer
        Dim FirstIndex As Integer
        Dim SecondIndex As Integer

        Try
            ' LastX starts at 0, so a first row with value 0 is skipped as if it repeated an
            ' earlier row; rows 0, 0 give a count of 0 and thus return 1.
            CurX = 0
            LastX = 0
            SameXCount = 0


            For FirstIndex = 0 To Y.GetUpperBound(0)
                CurX = Y(FirstIndex)(0)
                For SecondIndex = 0 To Y.GetUpperBound(0)
                    If SecondIndex <> FirstIndex And CurX <> LastX Then
                        If CurX = Y(SecondIndex)(0) Then
                            SameXCount = SameXCount + 1
                        End If
                    End If

                Next

                LastX = CurX
            Next
            FG = SameXCount
        Catch ex As Exception
            WriteError("Function GetAdditionalFreiheitsgerade", ex)
        End Try

        ' A count of 0, including after a logged exception before FG was assigned, becomes 1.
        If FG = 0 Then
            FG = 1
        End If
        Return FG

    End Function

    ''' <summary>
    ''' Plays the asterisk sound and shows the localized hint as a warning, with the placeholder
    ''' "XXXXXX" replaced by the unit selected in lstEinheit.
    ''' </summary>
    Friend Sub ShowHint()
        Try
            System.Media.SystemSounds.Asterisk.Play()
            Dim meld As String = MyParent._lang.GetLangVal("frmStatistik", "ShowHint")
            meld = meld.Replace("XXXXXX", lstEinheit.Text)
            MessageBox.Show(meld, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError("Sub ShowHint", ex)
        End Try
    End Sub

#End Region 'Procedures

End Class
