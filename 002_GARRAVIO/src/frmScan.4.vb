' Handles mouse input on the scan picture box of the scan form and the form's analysis, peak and
' comparison buttons. MouseDown stores the start point, MouseMove updates the status bar readout
' and draws XOR cursor marks and rubber-band frames, and MouseUp acts by mode: zero line points,
' peak comparison, kinetic analysis, single peak, label moving or zoom. The modes are form flags
' (IsNullLinie, IsVergleich, IsSinglePeak, IsInLabelMode, _ScanKinetic) that the buttons switch on
' and a right click switches off. Pixel positions are turned into data values with Calc_X/Calc_Y
' and back with Calc_Inv_X/Calc_Inv_Y.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Globalization



Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

#Region " Methoden zum Maus handling "


    ''' <summary>
    ''' Runs on each mouse move: it wipes the previous reversible marks with a refresh, recomputes
    ''' the data position and readout, then redraws the cursor, any rubber-band frame or label
    ''' frame, and refreshes open kinetic and method windows.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        If IsActivated = False Then Return
        ' Skips events at the position already handled, so the refresh and XOR drawing are not
        ' repeated for a move of zero pixels.
        If f2.X = e.X And f2.Y = e.Y Then Exit Sub
        Try
            ' Acts only while this form is the active MDI child, so hidden scan windows do not
            ' write the shared status bar.
            If MyParent.ActiveMdiChild Is Nothing Then Exit Sub
            If MyParent.ActiveMdiChild.Name <> Me.Name Then
                Exit Sub
            End If
            ' Cursor offsets stay 0 unless tracking mode moves the cursor onto the curve through
            ' MouseDrawTrack.
            Dim sfx As Integer = 0
            Dim sfy As Integer = 0

            f2.X = e.X
            f2.Y = e.Y
            ' The refresh erases the XOR lines and frames drawn on the last move; drawing them
            ' again without it would leave them on screen.
            PictureBox1.Refresh()

            MousePoint.X = e.X
            MousePoint.Y = e.Y
            MouseA1 = Calc_X(e.X)
            MouseA2 = Calc_Y(e.Y)
            ' When blocked, the coordinates above are still updated but the readout and cursor are
            ' not.
            If IsBlocked = True Then
                Exit Sub
            End If

            ' Linear map from wavelength to data point index; CInt rounds to the nearest integer,
            ' and MouseDrawTrack checks the index against the point count.
            MouseIndex = CInt(MouseA1 * MouseF + MouseB)
            If chkMouseTracking.Checked Then
                MouseDrawTrack(sfx, sfy)
            End If

            Teil1 = Format(MouseA1, "0.0") & " nm"

            If MyParent._Draw_Settings.ShowExtinction Then
                ' In extinction view the Y value is absorbance A, and transmission is 100 / 10^A;
                ' for A = 1 that gives 10 %.
                W = 10 ^ MouseA2
                W = 100.0# / W
                Teil2 = Format(MouseA2, "0.000") & " " & lExt
                Teil3 = Format(W, "0.000") & " " & "T [%]"
            Else
                ' In transmission view the Y value is T in percent, and absorbance is log10(100 /
                ' T); for T = 50 that gives 0.301.
                W = 100.0# / MouseA2
                W = Log10(W)
                Teil2 = Format(W, "0.000") & " " & lExt
                Teil3 = Format(MouseA2, "0.000") & " " & "T [%]"
            End If

            MyParent.ToolStripStatusLabel5.Text = Teil1
            MyParent.ToolStripStatusLabel6.Text = Teil2
            MyParent.ToolStripStatusLabel7.Text = Teil3

            If MyParent._Draw_Settings.UseCross Then
                MouseDrawHairCross(sfx, sfy)
            Else
                MouseDrawCursor(sfx, sfy)
            End If

            ' A left drag outside zero line, tracking and label mode draws the dashed zoom frame
            ' that MouseUp later applies.
            If e.Button = MouseButtons.Left And IsNullLinie = False And chkMouseTracking.Checked = False Then
                If IsInLabelMode = False Then
                    ' Drags within 20 pixels of the picture box edges draw no frame, matching the
                    ' margins MouseUpIsNotInLabelMode ignores.
                    If (MousePoint.X < 20 Or MousePoint.Y < 20) Then Return
                    If (MousePoint.X > PictureBox1.Location.X + PictureBox1.Width - 20) Or (MousePoint.Y > PictureBox1.Location.Y + PictureBox1.Height - 20) Then Return
                    Dim myPt As Point = Me.PointToScreen(ptsStart)
                    ' ptsStart already holds KorX/KorY, so width and height equal the drag
                    ' distance in pixels: press at 100 and move to 160 gives 60; a drag to the
                    ' left or up gives a negative size.
                    Dim mySize As Size = New Size(MousePoint.X - ptsStart.X + KorX, MousePoint.Y - ptsStart.Y + KorY)

                    Dim rct As Rectangle = New Rectangle(myPt, mySize)
                    ControlPaint.DrawReversibleFrame(rct, Color.Transparent, FrameStyle.Dashed)
                    chkMouseTracking.Checked = False
                End If
            End If

            If IsInLabelMode = True Then MouseMoveLabelMode(e.Button, e.X, e.Y)

            MouseMoveCheckHandle()

        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseMove, e.Button = " & e.Button.ToString & ", e.X = " & e.X.ToString(CI) _
                                                                & ", e.Y = " & e.Y.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the middle and right buttons are handled first, then zero line, comparison
    ''' and kinetic modes take the release for any button, and only then does the left button zoom,
    ''' open a method window or drop a label.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim tmp As Double
        If IsActivated = False Then Return
        ' Nothing is done when the start point stored by MouseDown is exactly 0,0.
        If xs = 0.0 And ys = 0.0 Then Exit Sub
        MouseA1 = Calc_X(e.X)
        MouseA2 = Calc_Y(e.Y)

        Try
            If e.Button = MouseButtons.Middle Then
                ' Ctrl with the middle button opens the settings; without it a label dialog opens,
                ' prefilled with the wavelength and either absorbance or transmission, whichever
                ' is on show.
                If Control.ModifierKeys = Keys.Control Then
                    OpenSettings()
                Else
                    Dim aText As String = Teil1 & " / "
                    If MyParent._Draw_Settings.ShowExtinction Then aText += Teil2 Else aText += Teil3

                    OpenLabelDialog(aText)
                End If
            End If

            If e.Button = MouseButtons.Right Then
                ' Right click leaves single peak, zero line and comparison modes; resetting
                ' Stützpunkt to -1 makes the next zero line start again at index 0.
                If IsInLabelMode = False Then
                    IsSinglePeak = False
                    If IsNullLinie Then
                        IsNullLinie = False
                        Stützpunkt = -1
                    End If
                    IsVergleich = False
                    lblStatus.Text = String.Empty
                    Enablen()
                Else
                    OpenLabelDialog(String.Empty)
                    Return
                End If
            End If


            If IsNullLinie Then
                MouseUpSetZeroLIne()
                Exit Sub
            End If

            If IsVergleich Then
                IsVergleich = False
                PeakVergleich(e.X, e.Y)
                Enablen()
                lblStatus.Text = String.Empty
                Exit Sub
            End If
            ' Kinetic analysis needs a present scan index above 1 and is a one-shot mode cleared
            ' here.
            If _ScanKinetic = True Then
                If prscan > 1 Then
                    _ScanKinetic = False
                    lblStatus.Text = String.Empty
                    AnalyseKinetic(e.X)
                    Exit Sub
                End If
            End If

            If e.Button = MouseButtons.Left Then

                ' Ctrl+Alt or Shift+Alt with left click opens a method window at the rounded
                ' wavelength when there are more than 4 scans; if that returns False, the release
                ' goes on to the zoom or label handling.
                If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                    If MyParent.Get_Scans_Length > 4 Then
                        Dim i As Integer = CInt(Round(MouseA1, 0))
                        If OpenMethodWindow(i, True) = True Then Exit Sub
                    End If
                End If

                If Control.ModifierKeys = (Keys.Shift Or Keys.Alt) Then
                    If MyParent.Get_Scans_Length > 4 Then
                        Dim i As Integer = CInt(Round(MouseA1, 0))
                        If OpenMethodWindow(i, False) = True Then Exit Sub
                    End If
                End If


                xe = Calc_X(e.X)
                ye = Calc_Y(e.Y)
                ' Swaps the corners so xs/ys is always the lower and xe/ye the upper bound,
                ' whatever the drag direction: a drag from 500 nm to 400 nm gives xs = 400, xe =
                ' 500.
                If xs > xe Then
                    tmp = xs : xs = xe : xe = tmp
                End If
                If ys > ye Then
                    tmp = ys : ys = ye : ye = tmp
                End If

                If IsInLabelMode = False Then
                    If IsSinglePeak Then
                        SinglePeak()
                        Exit Sub
                    End If
                    MouseUpIsNotInLabelMode(e.X, e.Y)
                Else
                    If LabelIsHit = True Then
                        ' Subtracting the grab offset from MouseDown keeps the point under the
                        ' cursor fixed on the label, so the label lands where its frame was drawn.
                        MyParent._Scans(prscan).Labels(Result.Index).posX = Calc_X(e.X - MouseDifX)
                        MyParent._Scans(prscan).Labels(Result.Index).posY = Calc_Y(e.Y - MouseDify)
                        P1.X = Calc_Inv_X(Result.posX) + KorX
                        P1.Y = Calc_Inv_Y(Result.posY) + KorY
                        LabelIsHit = False
                        DrawNew()
                    End If
                End If

            End If
        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseUp, e.Button = " & e.Button.ToString & ", e.X = " & e.X.ToString(CI) _
                 & ", e.Y = " & e.Y.ToString(CI), ex)
            cmdAnalyse.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Stores the press position for left and middle buttons twice: in data units (xs, ys) for
    ''' zooming and in form pixels with the KorX/KorY offset (ptsStart) for the screen frames.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        If IsActivated = False Then Return
        ' The present scan index is read on each press; later handlers use prscan from here.
        prscan = MyParent._Scan_Values.PresentScan

        MouseA1 = Calc_X(e.X)
        MouseA2 = Calc_Y(e.Y)

        Try
            If e.Button = MouseButtons.Left Or e.Button = MouseButtons.Middle Then
                xs = MouseA1
                ys = MouseA2
                ptsStart.X = e.X + KorX    ' Point wird festgelegt
                ptsStart.Y = e.Y + KorY

                If IsInLabelMode Then MouseDownLabelMode(e.X, e.Y)
            End If
        Catch ex As Exception
            WriteError("Sub PictureBox1_MouseDown, e.Button = " & e.Button.ToString & ", e.X = " & e.X.ToString(CI) _
                 & ", e.Y = " & e.Y.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Puts the clicked wavelength into txtWL and keeps the click height; in tracking mode the text
    ''' box is enabled so the value can be edited.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick
        MouseClickY = e.Y
        If chkMouseTracking.Checked Then txtWL.Enabled = True
        txtWL.Text = Calc_X(e.X).ToString(CI)
    End Sub
    ''' <summary>
    ''' Turns a finished left drag into a zoom on the rectangle xs..xe, ys..ye and redraws.
    ''' </summary>
    Private Sub MouseUpIsNotInLabelMode(ByVal X As Integer, ByVal Y As Integer)
        Try

            ' A drag shorter than 10 pixels in either direction counts as a click and does not
            ' zoom.
            If Abs(X + KorX - ptsStart.X) < 10 Then Exit Sub
            If Abs(Y + KorY - ptsStart.Y) < 10 Then Exit Sub

            If (X < 20 Or Y < 20) Then Return
            If (X > PictureBox1.Location.X + PictureBox1.Width - 20) Or (Y > PictureBox1.Location.Y + PictureBox1.Height - 20) Then Exit Sub
            With MyParent
                ' Only the first zoom step keeps the unzoomed scale and interval settings, so
                ' deeper zooms do not overwrite them with zoomed values.
                If ._Scan_Settings.Zoom_Level = 0 Then
                    AutoX = ._Scan_Settings.Automatic_Scale_X
                    AutoY = ._Scan_Settings.Automatic_Scale_Y
                    IntervalX = ._Scan_Settings.Interval_X
                    IntervalY = ._Scan_Settings.Interval_Y
                End If

                ' X bounds are rounded to 2 decimals and Y bounds to 3; automatic scaling is
                ' switched off so the drawing uses these bounds.
                ._Scan_Settings.Start_Zoom_Value_X = Round(xs, 2)
                ._Scan_Settings.Start_Zoom_Value_Y = Round(ys, 3)
                ._Scan_Settings.End_Zoom_Value_X = Round(xe, 2)
                ._Scan_Settings.End_Zoom_Value_Y = Round(ye, 3)
                ._Scan_Settings.Automatic_Scale_X = False
                ._Scan_Settings.Automatic_Scale_Y = False
                ._Scan_Settings.Is_Zoom_Image = True
                ._Scan_Settings.Zoom_Level += 1
                lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus Zoom") & " Level = " & ._Scan_Settings.Zoom_Level.ToString(CI)

                chkMouseTracking.Enabled = False

                cmdNullLinie.Enabled = False
                If MyParent._Geraet.IstLampentest = False Then cmdAusZoomen.Enabled = True
            End With

            DrawNew()

        Catch ex As Exception
            WriteError("Sub MouseUpIsNotInLabelMode, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Looks for the label under the pressed point (MouseA1/MouseA2, through Is_In_Range). A hit
    ''' keeps the label in Result and the distance from its top left corner in MouseDifX/MouseDify,
    ''' which PictureBox1_MouseUp uses to drop the label where the mouse is released.
    ''' </summary>
    Private Sub MouseDownLabelMode(ByVal X As Integer, ByVal Y As Integer)
        Try
            Result = Array.Find(MyParent._Scans(prscan).Labels, pred)
            ' Array.Find gives an empty label (Text Nothing) when no label is hit.
            If IsNothing(Result.Text) Then
                LabelIsHit = False
                Exit Sub
            End If
            LabelIsHit = True
            P1.X = Calc_Inv_X(Result.posX)
            P1.Y = Calc_Inv_Y(Result.posY)
            MouseDifX = X - P1.X
            MouseDify = Y - P1.Y
            P1.X += KorX
            P1.Y += KorY
        Catch ex As Exception
            LabelIsHit = False
            WriteError("Sub MouseDownLabelMode, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' While a hit label is dragged with the left button, a dashed frame of the label's size shows
    ''' where it will be dropped. MouseMove refreshes the picture box first, which wipes the last
    ''' frame.
    ''' </summary>
    Private Sub MouseMoveLabelMode(ByVal Button As MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        Try
            If Button <> MouseButtons.Left Or LabelIsHit = False Then Exit Sub
            Dim sz As SizeF = grO.MeasureString(Result.Text, Result.Font)
            ' A vertical label runs downwards, so its text width is the frame height.
            If Result.Vertical Then sz = New SizeF(sz.Height, sz.Width)
            P1.X = X - MouseDifX + KorX
            P1.Y = Y - MouseDify + KorY
            ControlPaint.DrawReversibleFrame(New Rectangle(Me.PointToScreen(P1), Size.Ceiling(sz)), Color.Transparent, FrameStyle.Dashed)
        Catch ex As Exception
            WriteError("Sub MouseMoveLabelMode, Button = " & Button.ToString & ", X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends the mouse position as the next zero line support point of the present scan and greys
    ''' that point in the drawing.
    ''' </summary>
    Private Sub MouseUpSetZeroLIne()
        Try
            prscan = MyParent._Scan_Values.PresentScan
            ' Stützpunkt is -1 after a reset, so the first point goes to index 0; the arrays grow
            ' by ReDim Preserve only when the index passes their upper bound, which keeps earlier
            ' points.
            Stützpunkt += 1
            With MyParent._Scans(prscan)
                If Stützpunkt > .ZeroLinePoints.X.GetUpperBound(0) Then
                    ReDim Preserve MyParent._Scans(prscan).ZeroLinePoints.X(Stützpunkt)
                    ReDim Preserve MyParent._Scans(prscan).ZeroLinePoints.Y(Stützpunkt)
                End If
                .ZeroLinePoints.X(Stützpunkt) = MouseA1
                .ZeroLinePoints.Y(Stützpunkt) = MouseA2
            End With
            MyParent._PDraw.SetPointGrey(Stützpunkt)
        Catch ex As Exception
            WriteError("Sub MouseUpSetZeroLIne", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the kinetic and method windows on each move when they are open, so they can follow
    ''' the cursor.
    ''' </summary>
    Private Sub MouseMoveCheckHandle()
        Try
            Dim i As Integer = MyParent.CheckOpenWindow("frmKinetik")
            ' CheckOpenWindow gives -99 or less when the window is not open, otherwise its
            ' MdiChildren index.
            If i > -99 Then
                If Kinetikfenster Is Nothing Then
                    Kinetikfenster = DirectCast(MyParent.MdiChildren(i), frmKinetik)
                End If

                ' The cached reference is fetched again when its form was disposed, so a window
                ' closed and reopened is still reached.
                If Kinetikfenster.IsDisposed Then
                    Kinetikfenster = DirectCast(MyParent.MdiChildren(i), frmKinetik)
                End If
                Kinetikfenster.Refresh()
            End If
            i = MyParent.CheckOpenWindow("frmMethodCenter")
            If i > -99 Then
                If Methodenfenster Is Nothing Then
                    Methodenfenster = DirectCast(MyParent.MdiChildren(i), frmMethodCenter)
                End If

                If Methodenfenster.IsDisposed Then
                    Methodenfenster = DirectCast(MyParent.MdiChildren(i), frmMethodCenter)
                End If
                Methodenfenster.Refresh()
            End If
        Catch ex As Exception
            WriteError("Sub MouseMoveCheckHandle", ex)
        End Try
    End Sub

    ''' <summary>
    ''' In tracking mode, replaces the Y value with the curve value at MouseIndex (smoothed or raw,
    ''' absorbance or transmission) and returns through the ByRef arguments the pixel offsets that
    ''' move the cursor onto the curve shifted by X_Shift/Y_Shift.
    ''' </summary>
    Private Sub MouseDrawTrack(ByRef sfx As Integer, ByRef sfy As Integer)
        Try
            ' Indices outside 0..Count-1 leave the offsets at 0, so the cursor stays at the mouse.
            If MouseIndex > -1 And MouseIndex <= MyParent._Scans(prscan).Count - 1 Then
                If MyParent._Scans(prscan).Smooth > 0 Then
                    If MyParent._Draw_Settings.ShowExtinction Then
                        MouseA2 = MyParent._Scans(prscan).GPoint(MouseIndex)
                    Else
                        MouseA2 = MyParent._Scans(prscan).TGPoint(MouseIndex)
                    End If
                Else
                    If MyParent._Draw_Settings.ShowExtinction Then
                        MouseA2 = MyParent._Scans(prscan).EPoint(MouseIndex)
                    Else
                        MouseA2 = MyParent._Scans(prscan).TPoint(MouseIndex)
                    End If
                End If

                ' Going to pixels and back gives MouseA2 the value of the pixel row the cursor is
                ' drawn on.
                MousePoint.Y = Calc_Inv_Y(MouseA2)
                MouseA2 = Calc_Y(MousePoint.Y)
                sfx = Calc_Inv_X(MouseA1 + MyParent._Scans(prscan).X_Shift) - MousePoint.X
                sfy = Calc_Inv_Y(MouseA2 + MyParent._Scans(prscan).Y_Shift) - MousePoint.Y
            End If
        Catch ex As Exception
            WriteError("Sub MouseDrawTrack, sfx = " & sfx.ToString(CI) & ", sfy = " & sfy.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws a reversible hair cross: four arms running from 10 pixels off the centre to the
    ''' picture box edges, plus a small centre cross from -2 to +3 pixels. Each line is XOR-drawn,
    ''' so MouseMove's refresh removes it.
    ''' </summary>
    Private Sub MouseDrawHairCross(ByVal sfx As Integer, ByVal sfy As Integer)
        Try
            P1.X = Check_X(MousePoint.X, KorX, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY, 10 + sfy)
            P2.X = Check_X(MousePoint.X, KorX, sfx)
            P2.Y = PictureBox1.Bottom
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY - 10, sfy)
            P2.X = Check_X(MousePoint.X, KorX, sfx)
            P2.Y = PictureBox1.Top
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX - 10, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY, sfy)
            P2.X = PictureBox1.Left
            P2.Y = Check_Y(MousePoint.Y, KorY, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX + 10, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY, sfy)
            P2.X = PictureBox1.Right
            P2.Y = Check_Y(MousePoint.Y, KorY, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX - 2, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY, sfy)
            P2.X = Check_X(MousePoint.X, KorX + 3, sfx)
            P2.Y = Check_Y(MousePoint.Y, KorY, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY - 2, sfy)
            P2.X = Check_X(MousePoint.X, KorX, sfx)
            P2.Y = Check_Y(MousePoint.Y, KorY + 3, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            ' Value text is written next to the cross only when both cursor info and cross are
            ' switched on.
            If MyParent._Draw_Settings.UseCursorInfo And MyParent._Draw_Settings.UseCross Then
                MouseDrawCursorInfo()
            End If

        Catch ex As Exception
            WriteError("Sub MouseDrawHairCross, sfx = " & sfx.ToString(CI) & ", sfy = " & sfy.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the wavelength near the bottom edge and the Y value near the left edge, shifting each
    ''' text within fixed pixel bands of the mouse position, and repeats both in txtWL.
    ''' </summary>
    Private Sub MouseDrawCursorInfo()
        Try
            If MousePoint.X < 631 Then
                If (MousePoint.X < 72 And MousePoint.Y > 397 And MousePoint.Y < 410) Then
                    grO.DrawString(Teil1, klfont, Brushes.Black, MousePoint.X + KorX + 80, PictureBox1.Bottom - 70)
                ElseIf (MousePoint.Y > 415 And MousePoint.Y < 427) Then
                    grO.DrawString(Teil1, klfont, Brushes.Black, MousePoint.X + KorX, PictureBox1.Bottom - 80)
                Else
                    grO.DrawString(Teil1, klfont, Brushes.Black, MousePoint.X + KorX, PictureBox1.Bottom - 70)
                End If
            Else
                grO.DrawString(Teil1, klfont, Brushes.Black, MousePoint.X - 50, PictureBox1.Bottom - 70)
            End If

            ' In transmission view the Y text takes the transmission string; for a lamp line it
            ' becomes the Y value times 100 with an E.
            If MyParent._Draw_Settings.ShowExtinction = False Then Teil2 = Teil3
            If MyParent._Scans(prscan).IsLampLine Then Teil2 = Format(MouseA2 * 100, "0") & " " & "E"

            If MousePoint.Y < 447 Then
                If MousePoint.Y > 409 And MousePoint.Y < 423 Then
                    grO.DrawString(Teil2, klfont, Brushes.Black, PictureBox1.Location.X + KorX + 30, MousePoint.Y + KorY + 4)
                Else
                    grO.DrawString(Teil2, klfont, Brushes.Black, PictureBox1.Location.X + KorX + 30, MousePoint.Y + KorY - 10)
                End If
            Else
                grO.DrawString(Teil2, klfont, Brushes.Black, PictureBox1.Location.X + KorX + 30, MousePoint.Y + KorY - 40)
            End If

            txtWL.Text = Teil1 & " / " & Teil2
        Catch ex As Exception
            WriteError("Sub MouseDrawCursorInfo", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws a small 21-pixel XOR cross at the cursor when the hair cross is off.
    ''' </summary>
    Private Sub MouseDrawCursor(ByVal sfx As Integer, ByVal sfy As Integer)
        Try
            P1.X = Check_X(MousePoint.X, KorX - 10, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY, sfy)
            P2.X = Check_X(MousePoint.X, KorX + 10, sfx)
            P2.Y = Check_Y(MousePoint.Y, KorY, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)

            P1.X = Check_X(MousePoint.X, KorX, sfx)
            P1.Y = Check_Y(MousePoint.Y, KorY - 10, sfy)
            P2.X = Check_X(MousePoint.X, KorX, sfx)
            P2.Y = Check_Y(MousePoint.Y, KorY + 10, sfy)
            ControlPaint.DrawReversibleLine(Me.PointToScreen(P1), Me.PointToScreen(P2), Color.Transparent)
        Catch ex As Exception
            WriteError("Sub MouseDrawCursor, sfx = " & sfx.ToString(CI) & ", sfy = " & sfy.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Match test for Array.Find on labels: X must lie between posX and posX + Width, Y between
    ''' posY - Height and posY times the GetMouseFaktor result. A label without text counts as a
    ''' match.
    ''' </summary>
    Private Function Is_In_Range(ByVal X As frmUVIS.ScanLabel) As Boolean
        Try
            Dim Kor As Double = GetMouseFaktor()

            If IsNothing(X.Text) = False Then
                If MouseA1 < X.posX Or MouseA1 > X.posX + X.Width Then Return False
                ' The Y test is made only when the label was measured in the mode now on show;
                ' when the modes differ a system sound plays and the label counts as a match on X
                ' alone.
                If MyParent._Draw_Settings.ShowExtinction Then
                    If X.MeasuredAsAbsorption Then
                        If MouseA2 < X.posY - X.Height Or MouseA2 > X.posY * Kor Then Return False
                    Else
                        Media.SystemSounds.Exclamation.Play()
                    End If
                Else
                    If X.MeasuredAsAbsorption Then
                        Media.SystemSounds.Exclamation.Play()
                    Else
                        If MouseA2 < X.posY - X.Height Or MouseA2 > X.posY * Kor Then Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            WriteError("Function Is_In_Range, X.Text = " & X.Text, ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds the two offsets to A and clamps the sum to the picture box's left and right edges: with
    ''' A = 600, B = 10, c = 0 and Right = 605 the result is 605.
    ''' </summary>
    Private Function Check_X(ByVal A As Integer, ByVal B As Integer, ByVal c As Integer) As Integer
        A = A + B
        A = A + c
        If A > PictureBox1.Right Then A = PictureBox1.Right
        If A < PictureBox1.Left Then A = PictureBox1.Left
        Return A
    End Function
    ''' <summary>
    ''' Same as Check_X for Y, clamped to the top and bottom edges.
    ''' </summary>
    Private Function Check_Y(ByVal A As Integer, ByVal B As Integer, ByVal c As Integer) As Integer
        A = A + B
        A = A + c
        If A > PictureBox1.Bottom Then A = PictureBox1.Bottom
        If A < PictureBox1.Top Then A = PictureBox1.Top
        Return A
    End Function

#End Region

    ''' <summary>
    ''' Switches single peak mode; while it is on all controls but this button are disabled, so the
    ''' next left release in MouseUp runs SinglePeak.
    ''' </summary>
    Private Sub cmdPeakAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPeakAnalyse.Click

        Try
            If IsSinglePeak = True Then
                IsSinglePeak = False
                lblStatus.Text = String.Empty
                Enablen()
            Else
                IsSinglePeak = True
                lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus SinglePeak")
                Disablen(True)
                If MyParent._Geraet.IstLampentest = False Then cmdPeakAnalyse.Enabled = True
            End If
            ' A user action marks the present scan as unsaved; system-driven calls leave the flag
            ' alone.
            If MyParent._Software.IsSystem = False Then
                MyParent._Scans(prscan).IsSaved = False
            End If
        Catch ex As Exception
            WriteError("Sub cmdPeakAnalyse_Click", ex)
            cmdAnalyse.Enabled = True
        End Try
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the peak trackbar values into the present scan, searches the extremes, builds the
    ''' report text (with GUID when set) and stores it in the scan.
    ''' </summary>
    Friend Sub cmdAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnalyse.Click

        Try
            cmdAnalyse.Enabled = False
            chkDrawPeakMarks.Checked = False

            MyParent.SetProtocolLanguage()

            Dim scanNr As Integer = MyParent._Scan_Values.PresentScan

            ' The Using block disposes the integration object even when the search throws.
            Using ai As New clsIntegration
                ai.SetMyParent = MyParent

                MyParent._Software.IsSystem = False
                ' Trackbar values are thousandths: 250 becomes 0.25, rounded to 3 decimals.
                Dim a As Double = Math.Round(Me.TrackMinPeakHeight.Value / 1000, 3)
                MyParent._Scans(scanNr).peak_min_height = a
                a = Math.Round(Me.TracDeltaE.Value / 1000, 3)
                MyParent._Scans(scanNr).peak_de = a

                a = Math.Round(Me.TrackEdge.Value / 1000, 3)
                MyParent._Scans(scanNr).peak_edge = a
                ai.SearchExtremas()
                Enable_Peak_Functions()
                If MyParent._Software.IsSystem = False Then MyParent._Scans(scanNr).IsSaved = False
            End Using

            If MyParent.Get_Scans_Length > 1 Then CorrectLabelSize()

            Dim sb As Text.StringBuilder = MyParent.CreateScanReport(scanNr)

            DrawNew()
            If MyParent._Printer.UseGUID = True Then
                sb.Append("GUID : " & MyParent._Scans(scanNr).GUID)
            End If

            MyParent._Scans(scanNr).Report = sb.ToString
            If MyParent._Geraet.IstLampentest = False Then cmdBericht.Enabled = True
            If MyParent._Scan_Settings.Show_Report = True Then MyParent.mnBerichtOeffnen_Click(sender, e)

        Catch ex As Exception
            WriteError("Sub cmdAnalyse_Click", ex)
        End Try
        ' Runs after the Try, so the button comes back even after an error, and the form language
        ' set by SetProtocolLanguage is restored.
        cmdAnalyse.Enabled = True
        MyParent.SetFormLanguage()
    End Sub
    ''' <summary>
    ''' Switches peak comparison mode; while it is on, the next release in MouseUp calls
    ''' PeakVergleich and leaves the mode.
    ''' </summary>
    Private Sub cmdVergleich_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVergleich.Click
        Try
            If IsVergleich = True Then
                IsVergleich = False
                lblStatus.Text = String.Empty
                Enablen()
                Exit Sub
            End If
            IsVergleich = True
            lblStatus.Text = MyParent._lang.GetLangVal("frmScan", "lblStatus Vergleich")
            Disablen(True)
            If MyParent._Geraet.IstLampentest = False Then cmdVergleich.Enabled = True
        Catch ex As Exception
            WriteError("Sub cmdVergleich_Click", ex)
            cmdAnalyse.Enabled = True
        End Try
    End Sub

End Class
