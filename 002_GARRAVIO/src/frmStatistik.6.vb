' Draws a regression chart into the image of Picture1. PrintScale clears the image and works out
' the axis ranges, scale factors and tick spacing, then draws the ticks, the optional grid, the
' axes, the unit labels and the measured points. Each curve routine (linear, quadratic, cubic,
' fourth degree) calls PrintScale first and then traces its polynomial from the coefficient arrays
' A to E, indexed by regression type 0 to 3. The border routines draw confidence bands and limit
' lines through the Graphics already held in btgr, and store VB1 or VB2. Xmin/Xmax, Ymin/Ymax, D1
' and the FaktorX/Y factors are form-level state that these routines share.
Option Strict Off
Option Explicit On

Partial Friend Class frmStatistik
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Messpunkte divides the plot into equal tick gaps, WahrePunkte is the n used in the
	''' t-statistic formulas, and RoundX receives GetRoundX during scaling.
	''' </summary>
	Private Messpunkte, StrichabstandX, StrichabstandY, _
	WahrePunkte, RoundX As Integer

	''' <summary>
	''' Rebuilds the whole background from scratch: axis ranges, scale factors, ticks, grid, axes,
	''' labels and the data points with their outlier marks. Other drawing relies on the factors and
	''' ranges set here.
	''' </summary>
	Private Sub PrintScale()
		Dim x1, y1 As Single
		Dim i As Integer
		Dim Rec As Rectangle
		Dim Betrag As Double
        Dim Diff As Double = 0.0
        Dim T1 As Double = 0.0
        Dim T2 As Double = 0.0
        Dim tx As Single = 0.0
        Dim ty As Single = 0.0

		Try
            ClearImage()

            ' The 20-pixel reduction leaves a 10-pixel margin on each side, which is why ticks run
            ' between pixel 10 and Breite+10 or Höhe+10.
            Breite = Picture1.Width - 20
			Höhe = Picture1.Height - 20
			' With the intercept option on, the y range is widened to include the selected model's
			' intercept A(index), so the point where the curve meets the y-axis stays inside the
			' plot.
			If (chkSchnittpunkt.Checked = True) Then
				Select Case lstReg.SelectedIndex
					Case 0
						If A(0) < Ymin Then Ymin = A(0)
						If A(0) > Ymax Then Ymax = A(0)
					Case 1
						If A(1) < Ymin Then Ymin = A(1)
						If A(1) > Ymax Then Ymax = A(1)
					Case 2
						If A(2) < Ymin Then Ymin = A(2)
						If A(2) > Ymax Then Ymax = A(2)
					Case 3
						If A(3) < Ymin Then Ymin = A(3)
						If A(3) > Ymax Then Ymax = A(3)
				End Select
				Betrag = Math.Abs(Ymin)
				'***********************************************************
				If Betrag < 0.001 Then
                    Ymin = Math.Round(Ymin - 0.00005, 4)
				ElseIf Betrag < 0.01 Then
                    Ymin = Math.Round(Ymin - 0.0005, 3)
				ElseIf Betrag < 0.1 Then
                    Ymin = Math.Round(Ymin - 0.005, 2)
				Else
                    Ymin = Math.Round(Ymin - 0.05, 1)
				End If
				'***********************************************************
				T1 = Grid1.Rows(1).Cells(2).Value
				T2 = Grid1.Rows(0).Cells(2).Value
                Diff = T1 - T2
				Xmin = (-1 * Diff) / 5
                Betrag = Math.Abs(Xmin)
				'***********************************************************
				If Betrag < 0.001 Then
                    Xmin = Math.Round(Xmin - 0.00005, 4)
				ElseIf Betrag < 0.01 Then
                    Xmin = Math.Round(Xmin - 0.0005, 3)
				ElseIf Betrag < 0.1 Then
                    Xmin = Math.Round(Xmin - 0.005, 2)
				Else
                    Xmin = Math.Round(Xmin - 0.05, 1)
				End If
				'***********************************************************
			End If

			If Math.Abs(Ymin) > Math.Abs(Ymax) Then
				DifY = Ymin
			Else
				DifY = Ymax
			End If
            ' DifY and DifX end up as plain range widths, and FaktorX/FaktorY turn data units into
            ' pixels. For example, Breite 480 over DifX 12 gives 40 pixels per unit.
            DifY = Ymax - Ymin
            DifX = Xmax - Xmin
			' D1, a twentieth of the x range, is the overhang the curve routines draw past both
			' ends of the data.
			D1 = DifX / 20
            FaktorX = Breite / DifX
            FaktorY = Höhe / DifY
			bx = MarginX
            by = MarginY

			If chkSchnittpunkt.Checked = False Then
                ' Without the intercept option, the width is split into Messpunkte-1 equal gaps,
                ' so 480 pixels and 7 points give 80. With it, the spacing is the pixel distance
                ' between the first two x values. The Integer field stores a whole number of
                ' pixels.
                StrichabstandX = Breite / (Messpunkte - 1)
            Else
                StrichabstandX = (Xstr(T1) - Xstr(T2))
			End If

            StrichabstandY = Höhe / (Messpunkte - 1)
            ' Diff is reused here as the last row's x value, where the leftward x-tick walk
            ' starts.
            Diff = Grid1.Rows(Messpunkte - 1).Cells(2).Value
            RoundX = GetRoundX()

            btgr = System.Drawing.Graphics.FromImage(Picture1.Image)
            Using FontUnit As New System.Drawing.Font("Arial", 8, FontStyle.Bold)
				Using BrushUnit As New System.Drawing.SolidBrush(Color.Black)

					If chkSchnittpunkt.Checked = True Then
						' Y ticks step upward from the bottom pixel row, Höhe+10, to row 10, drawn
						' against the y-axis at data x = 0.
						For y1 = (Höhe + 10) To 10 Step -StrichabstandY
							btgr.DrawLine(SStift, Xstr(0), y1, Xstr(0) - 3, y1)
							If chkGitter.Checked = True Then btgr.DrawLine(GreyStift, Xstr(Xmin), y1, Xstr(Xmax), y1)
						Next

						' X ticks start at the last measured x and step left toward Xmin, so each
						' tick is placed a whole number of steps from the last point.
						For x1 = Xstr(Diff) To Xstr(Xmin) Step -StrichabstandX
							btgr.DrawLine(SStift, x1, Ystr(0), x1, Ystr(0) + 3)
							If chkGitter.Checked = True Then btgr.DrawLine(GreyStift, x1, Ystr(Ymin), x1, Ystr(Ymax))
						Next

						btgr.DrawLine(SStift, Xstr(Xmin), Ystr(0), Xstr(Xmax), Ystr(0))
						btgr.DrawLine(SStift, Xstr(0), Ystr(Ymin), Xstr(0), Ystr(Ymax))

						' Unit labels sit near the right end of the x-axis and the top of the
						' y-axis, offset in pixels from the mapped positions.
						tx = Xstr(Xmax) - 50
						ty = Ystr(0) - 30
						btgr.DrawString(lstEinheit.Text, FontUnit, BrushUnit, tx, ty)

						tx = Xstr(0) + 15
						ty = Ystr(Ymax) + 15
						btgr.DrawString(ext, FontUnit, BrushUnit, tx, ty)

					Else

						' Without the intercept option, the axes sit on the plot margins rather
						' than on zero, and the ticks use fixed pixel positions.
						For y1 = (Höhe + 10) To 10 Step -StrichabstandY
							btgr.DrawLine(SStift, 10, y1, 7, y1)
							If chkGitter.Checked = True Then btgr.DrawLine(GreyStift, 10, y1, CSng(Breite + 10), y1)
						Next

						For x1 = 10 To Breite + 10 Step StrichabstandX
							btgr.DrawLine(SStift, x1, CSng(Höhe + 10), x1, CSng(Höhe + 10 + 3))
							If chkGitter.Checked = True Then btgr.DrawLine(GreyStift, x1, Ystr(Ymin), x1, Ystr(Ymax))
						Next

						btgr.DrawLine(SStift, Xstr(Xmin), Ystr(Ymin), Xstr(Xmax), Ystr(Ymin))

						btgr.DrawLine(SStift, Xstr(Xmin), Ystr(Ymin), Xstr(Xmin), Ystr(Ymax))

						tx = Picture1.Width - 50
						ty = Picture1.Height - 30
						btgr.DrawString(lstEinheit.Text, FontUnit, BrushUnit, tx, ty)

						tx = 15
						ty = 15
						btgr.DrawString(ext, FontUnit, BrushUnit, tx, ty)

					End If

					' Outlier is indexed the same way as Y, so Outlier(i) belongs to point Y(i).
					Outlier = Det.Get_Outliers

					For i = 0 To Y.GetUpperBound(0)

						' Only points flagged in UseY are drawn, each as a 10-pixel X. A point
						' also gets a square when it is an outlier and alpha index 5 is not
						' selected.
						If UseY(i) = True Then

							tx = Xstr(Y(i)(0))
							ty = Ystr(Y(i)(1))

							btgr.DrawLine(R2Stift, tx - 5, ty + 5, tx + 5, ty - 5)
							btgr.DrawLine(R2Stift, tx - 5, ty - 5, tx + 5, ty + 5)

							If Outlier(i) = True And lstAlpha.SelectedIndex < 5 Then
								Rec.X = tx - 5
								Rec.Y = ty - 5
								Rec.Width = 10
								Rec.Height = 10
								btgr.DrawRectangle(R2Stift, Rec)
							End If

						End If

					Next

				End Using
			End Using

        Catch ex As Exception
            WriteError("Sub PrintScale", ex)
        Finally
            Diff = 0.0
            T1 = 0.0
            T2 = 0.0
            tx = 0.0
            ty = 0.0
        End Try

		' The print button is enabled even when drawing failed, because this runs after the Try
		' block.
		cmdDrucken.Enabled = True

	End Sub

	''' <summary>
	''' Draws the linear model A(0)+B(0)·x as a polyline from Xmin-D1 to Xmax+D1 in steps of
	''' 0.005·Xmax. For example, Xmax 10 gives steps of 0.05.
	''' </summary>
	Private Sub PrintLinear()
		Dim x1, y1, x2, y2 As Single
		Dim St As Double

        Try
            PrintScale()

            x1 = 0
            y1 = 0
            x2 = 0
            y2 = 0

            ' A new Graphics is taken from the freshly rebuilt image before drawing the line.
            btgr = System.Drawing.Graphics.FromImage(Picture1.Image)
            x1 = Xstr(Xmin - D1)
            y1 = Ystr(A(0) + B(0) * (Xmin - D1))

            For St = Xmin - D1 To Xmax + D1 Step 0.005 * Xmax
                x2 = Xstr(St)
                y2 = Ystr(A(0) + B(0) * St)

                btgr.DrawLine(BStift, x1, y1, x2, y2)

                x1 = x2
                y1 = y2
            Next
        Catch ex As Exception
            WriteError("Sub PrintLinear", ex)
        Finally

        End Try
    End Sub

	''' <summary>
	''' For the linear model, draws the confidence band and the limit lines, and stores VB1. It
	''' draws through btgr, so a curve must already have been drawn on the current image.
	''' </summary>
	Private Sub PrintLinearBorders()
		Dim T, x0, y0, Sxx As Double
		Dim x1, y1, x2, y2, y0v, Y90 As Single
		Dim X_quer, Y_quer As Double
		Dim St, yv As Double
		Dim p As Integer

		Try
			x1 = 0
			y1 = 0
			x2 = 0
			y2 = 0
			y0v = 0
			Y90 = 0
			y0 = 0
			yv = 0

			' Alpha indices 0 to 4 map to falling significance levels, and index 5 falls back to
			' 0.05.
			Select Case lstAlpha.SelectedIndex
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

			' The t-value uses WahrePunkte-2 degrees of freedom, two parameters fitted by the
			' line.
			T = Det.Calc_T(WahrePunkte - 2, 1)
			Sxx = Det.Abweichungs_Summe_X
			X_quer = Det.X_quer
			Y_quer = Det.Y_quer

			p = GetAdditionalFreiheitsgerade()

			If lstReg.SelectedIndex = 0 Then
				'********************************* Bestimmungsbereich ****************************************
				x1 = Xstr(Xmin - D1)
				' Band half-width is Sy0·t·sqrt(1/p + 1/n + (x - mean x)²/Sxx). It is widest far
				' from the mean x.
				y0 = Sy0(0) * T * Math.Sqrt(1 / p + 1 / WahrePunkte + ((Xmin - X_quer) ^ 2) / Sxx)
				yv = A(0) + y0
				y1 = Ystr(yv)
				y0v = Ystr(yv)

				For St = Xmin - D1 To Xmax + D1 Step 0.005 * Xmax
					x2 = Xstr(St)
					y0 = Sy0(0) * T * Math.Sqrt(1 / p + 1 / WahrePunkte + ((St - X_quer) ^ 2) / Sxx)
					yv = A(0) + B(0) * St + y0
					y2 = Ystr(yv)

					' The upper and lower band lines are drawn together. y1 and y0v carry the
					' previous upper and lower pixel positions into the next segment.
					btgr.DrawLine(R1Stift, x1, y1, x2, y2)

					yv = A(0) + B(0) * St - y0
					Y90 = Ystr(yv)

					btgr.DrawLine(R1Stift, x1, y0v, x2, Y90)

					x1 = x2
					y1 = y2
					y0v = Y90

				Next
			End If

			'************************************************************************************************

			x0 = (Xmax - Xmin) / 2
			' VB1 is taken at x0, half the x range, and is stored whatever regression is selected.
			yv = A(0) + (x0 * B(0))

			VB1 = Sy0(0) * T / (B(0) ^ 2) * Math.Sqrt((B(0) ^ 2) * (1 / p + 1 / WahrePunkte) + (((yv - Y_quer) ^ 2) / Sxx))

			'********************************* Nachweisgrenze ********************************************
            If Nachweisgrenze > 0 And Nachweisgrenze <= Xmax And lstReg.SelectedIndex = 0 Then
                ' Each limit is drawn only when it lies in (0, Xmax] and the linear model is
                ' selected. A vertical line runs from the curve down to y = 0, and a horizontal
                ' line runs from x = 0 to the curve.
                yv = Nachweisgrenze * B(0) + A(0)
                x1 = Xstr(Nachweisgrenze)
                y1 = Ystr(yv)
                x2 = Xstr(Nachweisgrenze)
				y2 = Ystr(0)
				btgr.DrawLine(GStift, x1, y1, x2, y2)

                x1 = Xstr(0)
                y1 = Ystr(yv)
                x2 = Xstr(Nachweisgrenze)
				y2 = Ystr(yv)
				btgr.DrawLine(GStift, x1, y1, x2, y2)
			End If

            If Erfassungsgrenze > 0 And Erfassungsgrenze <= Xmax And lstReg.SelectedIndex = 0 Then
                yv = Erfassungsgrenze * B(0) + A(0)
                x1 = Xstr(Erfassungsgrenze)
                y1 = Ystr(yv)
                x2 = Xstr(Erfassungsgrenze)
				y2 = Ystr(0)
				btgr.DrawLine(GStift, x1, y1, x2, y2)

                x1 = Xstr(0)
                y1 = Ystr(yv)
                x2 = Xstr(Erfassungsgrenze)
				y2 = Ystr(yv)
				btgr.DrawLine(GStift, x1, y1, x2, y2)
			End If

            If Bestimmungsgrenze > 0 And Bestimmungsgrenze <= Xmax And lstReg.SelectedIndex = 0 Then
                yv = Bestimmungsgrenze * B(0) + A(0)
                ' This limit is lowered by the band half-width at its x, so its marker meets the
                ' lower band instead of the fitted line.
                y0 = Sy0(0) * T * Math.Sqrt(1 / p + 1 / WahrePunkte + ((Bestimmungsgrenze - X_quer) ^ 2) / Sxx)
                yv -= y0
                x1 = Xstr(Bestimmungsgrenze)
                y1 = Ystr(yv)
                x2 = Xstr(Bestimmungsgrenze)
                y2 = Ystr(0)
                btgr.DrawLine(GStift, x1, y1, x2, y2)

                x1 = Xstr(0)
                y1 = Ystr(yv)
                x2 = Xstr(Bestimmungsgrenze)
                y2 = Ystr(yv)
                btgr.DrawLine(GStift, x1, y1, x2, y2)
            End If
            '********************************************************************************************************
        Catch ex As Exception
            WriteError("Sub PrintLinearBorders", ex)
        Finally

        End Try
    End Sub

	''' <summary>
	''' For the quadratic model, draws the band as horizontal offsets from the parabola and stores
	''' VB2. Like the linear version, it draws through the existing btgr.
	''' </summary>
	Private Sub PrintQuadraticBorders()
		Dim T, x0, yv, Sxx, Sxx3, Sxx4, SQ1, SQ2 As Double
		Dim x1, x2, y2 As Single
		Dim X_quer, St As Double
		Dim Korr, X, Delta, _Var, _T, X3 As Double
		Dim p As Integer
        Dim tx, tx2, ty As Single

		Try
			y2 = 0
			ty = 0
			x1 = 0
			tx = 0
			x2 = 0
			tx2 = 0
			Delta = 0
			yv = 0

			Select Case lstAlpha.SelectedIndex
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

			' The t-value uses WahrePunkte-3 degrees of freedom for the three fitted coefficients.
			T = Det.Calc_T(WahrePunkte - 3, 1)
			Sxx = Det.Abweichungs_Summe_X
			X_quer = Det.X_quer
			Sxx3 = Det.Abweichungs_Summe_X3
			Sxx4 = Det.Abweichungs_Summe_X4
			_Var = Det.Quadrat_Summe_X / WahrePunkte
			X3 = Xmin / 10
			St = 2
            Korr = 0.0
            SQ1 = 0.0
            SQ2 = 0.0
            _T = 0.0
            p = GetAdditionalFreiheitsgerade()

            If lstReg.SelectedIndex = 1 Then
                ' Korr divides by the slope B(1)+2·C(1)·x. This turns a vertical spread into an x
                ' spread, so the band widens where the parabola flattens.
                Korr = Sy0(1) * T / (B(1) + (2 * C(1) * X3))
                SQ1 = 1 / (Sxx4 * Sxx - Sxx3 ^ 2)
                SQ2 = ((X3 - X_quer) ^ 2) * Sxx4 + ((X3 ^ 2 - _Var) ^ 2) * Sxx - 2 * (X3 - X_quer) * (X3 ^ 2 - _Var) * Sxx3
                _T = Math.Sqrt(1 / p + 1 / WahrePunkte + SQ1 * (SQ2))

                '********************************* Bestimmungsbereich ****************************************************
                Delta = Korr * _T * St
                ' The band starts at X3, a tenth of Xmin, and each curve is shifted left and right
                ' by Delta, which is 2·Korr·_T.
                x1 = Xstr(X3 - Delta)
                x2 = Xstr(X3 + Delta)
                yv = A(1) + ((B(1)) * X3) + C(1) * (X3 ^ 2)
                y2 = Ystr(yv)
                For X = X3 To Xmax + X3 Step 0.005 * Xmax

                    Korr = Sy0(1) * T / (B(1) + (2 * C(1) * X))
                    SQ1 = 1 / (Sxx4 * Sxx - Sxx3 ^ 2)
                    SQ2 = ((X - X_quer) ^ 2) * Sxx4 + ((X ^ 2 - _Var) ^ 2) * Sxx - 2 * (X - X_quer) * (X ^ 2 - _Var) * Sxx3
                    _T = Math.Sqrt(1 / p + 1 / WahrePunkte + SQ1 * (SQ2))

                    Delta = Korr * _T * St
                    tx = Xstr(X - Delta)
                    tx2 = Xstr(X + Delta)
                    yv = A(1) + ((B(1)) * X) + (C(1) * (X ^ 2))
                    ty = Ystr(yv)
                    ' Left and right band lines share the same y from the parabola. Only their x
                    ' positions differ.
                    btgr.DrawLine(R1Stift, x1, y2, tx, ty) 'Oben links
                    btgr.DrawLine(R1Stift, x2, y2, tx2, ty) 'Oben rechts

                    x1 = tx
                    y2 = ty
                    x2 = tx2
                Next

			End If
			'**************************************************************************************************************

            x0 = (Xmax - Xmin) / 2

            ' VB2 is evaluated at the mid-range x0, in the same way as VB1 for the linear model.
            Korr = Sy0(1) * T / (B(1) + (2 * C(1) * x0))
            SQ1 = 1 / (Sxx4 * Sxx - Sxx3 ^ 2)
            SQ2 = ((x0 - X_quer) ^ 2) * Sxx4 + ((x0 ^ 2 - _Var) ^ 2) * Sxx - 2 * (x0 - X_quer) * (x0 ^ 2 - _Var) * Sxx3
            _T = Math.Sqrt(1 / p + 1 / WahrePunkte + SQ1 * (SQ2))

            VB2 = Korr * _T


        Catch ex As Exception
            WriteError("Sub PrintQuadraticBorders", ex)
        Finally
        End Try
    End Sub

	''' <summary>
	''' Draws the quadratic A(1)+B(1)x+C(1)x². The start x is rounded to an integer by CInt before
	''' it is evaluated, then mapped to pixels.
	''' </summary>
	Private Sub PrintQuadrat()
		Dim x1, y1, x2, y2 As Single
		Dim St As Double

		Try
			PrintScale()

			x1 = 0
			y1 = 0
			x2 = 0
			y2 = 0

			x1 = CInt(Xmin - D1)
			y1 = Ystr(A(1) + ((B(1)) * x1) + (C(1) * (x1 ^ 2)))
			x1 = Xstr(x1)

            btgr = System.Drawing.Graphics.FromImage(Picture1.Image)
            For St = Xmin - D1 To Xmax + D1 Step 0.005 * Xmax
                x2 = Xstr(St)
                y2 = Ystr(A(1) + ((B(1)) * St) + (C(1) * (St ^ 2)))

                btgr.DrawLine(BStift, x1, y1, x2, y2)

                x1 = x2
                y1 = y2
            Next

        Catch ex As Exception
            WriteError("Sub PrintQuadrat", ex)
        Finally

        End Try
    End Sub

	''' <summary>
	''' Draws the cubic model with coefficient set 2, using the same stepping and integer start
	''' point as the quadratic.
	''' </summary>
	Private Sub PrintKubisch()
		Dim x1, y1, x2, y2 As Single
		Dim St As Double

        Try
            PrintScale()

            x1 = 0
            y1 = 0
            x2 = 0
            y2 = 0
            x1 = CInt(Xmin - D1)
            y1 = Ystr(A(2) + ((B(2)) * x1) + (C(2) * (x1 ^ 2)) + (D(2) * (x1 ^ 3)))
            x1 = Xstr(x1)

            btgr = System.Drawing.Graphics.FromImage(Picture1.Image)

            For St = Xmin - D1 To Xmax + D1 Step 0.005 * Xmax
                x2 = Xstr(St)
                y2 = Ystr(A(2) + ((B(2)) * St) + (C(2) * (St ^ 2)) + (D(2) * (St ^ 3)))

                btgr.DrawLine(BStift, x1, y1, x2, y2)

                x1 = x2
                y1 = y2
            Next

        Catch ex As Exception
            WriteError("Sub PrintKubisch", ex)
        Finally

        End Try
    End Sub

	''' <summary>
	''' Draws the fourth-degree model with coefficient set 3. The start point is based on DeltaX,
	''' while the loop runs from Xmin-D1.
	''' </summary>
	Private Sub PrintX4()
		Dim x1, y1, x2, y2 As Single
		Dim St As Double

		Try
			PrintScale()

			x1 = 0
			y1 = 0
			x2 = 0
			y2 = 0

			x1 = CInt(Xmin - DeltaX)
			y1 = Ystr(A(3) + ((B(3)) * x1) + (C(3) * (x1 ^ 2)) + (D(3) * (x1 ^ 3)) + (E(3) * (x1 ^ 4)))
			x1 = Xstr(x1)

            btgr = System.Drawing.Graphics.FromImage(Picture1.Image)

            For St = Xmin - D1 To Xmax + D1 Step 0.005 * Xmax
                x2 = Xstr(St)
                y2 = Ystr(A(3) + ((B(3)) * St) + (C(3) * (St ^ 2)) + (D(3) * (St ^ 3)) + (E(3) * (St ^ 4)))

                btgr.DrawLine(BStift, x1, y1, x2, y2)

                x1 = x2
                y1 = y2
            Next

        Catch ex As Exception
            WriteError("Sub PrintX4", ex)
        Finally

        End Try

    End Sub

	''' <summary>
	''' Sets fixed pixel widths for the visible grid columns 0 to 3.
	''' </summary>
	Private Sub SetGridWidth()
        Try
            Grid1.Columns(0).Width = 60
            Grid1.Columns(1).Width = 90
            Grid1.Columns(2).Width = 90
            Grid1.Columns(3).Width = 50
            ' Column 4 stays in the grid but is hidden; the smallest width a column takes (5)
            ' keeps it out of the layout.
            Grid1.Columns(4).Width = 5
            Grid1.Columns(4).Visible = False

        Catch ex As Exception
            WriteError("Sub SetGridWidth", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The clsUnits instance gets the parent before Get_List fills lstEinheit, and it is disposed
    ''' when the Using block ends.
    ''' </summary>
    Friend Sub ReadUnits()
        Using Unit As New clsUnits
            With Unit
                .SetMyParent = MyParent
                .Get_List = Me.lstEinheit
            End With
        End Using

    End Sub

	''' <summary>
	''' Records the current user name, the device serial number, and today's date and time,
	''' formatted to the software's settings.
	''' </summary>
	Private Sub SetErsteller()
		_Ersteller.Name = MyParent._MN_User.User_Name
		_Ersteller.Photometer = MyParent._Geraet.Seriennummer
        _Ersteller.CreationDate = Format(Date.Now, MyParent._Software.DateFormat)
        _Ersteller.CreationTime = Format(Date.Now, MyParent._Software.TimeFormat)
    End Sub

End Class
