' Adds and maintains text labels and peak integrals on the spectrum plot of the scans held in
' MyParent._Scans, and handles the plot's context menu, cursor visibility and the method window.
' Label sizes are taken from text measured with grO in pixels and turned into data units through
' Calc_X and Calc_Y. An integral sums the shown series between two point indexes and stores the
' index of its label, so RecalculatePeakIntegral can rewrite that text and DeleteLabel can keep
' the links valid. The field prscan is set by SinglePeak and then read by CalculatePeakIntegral,
' RecalculatePeakIntegral and DeleteLabel, so it must name the intended scan before those run.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Text
Imports GARRAVIO.frmUVIS
Imports GARRAVIO.Drucken2
Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region

#Region "Label Related Functions"
    ''' <summary>
    ''' Overwrites slot 0 of the scan's Labels and never grows the array, so Labels must already
    ''' have an element. PeakIndex and the fixed positions get -99, meaning none. Unlike the other
    ''' overload, the height is not divided by the mouse factor.
    ''' </summary>
    Private Sub WriteLabel(ByVal Label As String, _
                           ByVal x As Double, ByVal y As Double, _
                           ByVal Scan As Integer, _
                           ByVal LFont As Font, ByVal FColor As Color)
        Dim w As Double
        Try
            With MyParent._Scans(Scan)
                .Labels(0).posX = x
                .Labels(0).posY = y

                .Labels(0).Text = Label
                .Labels(0).Index = 0
                If LFont Is Nothing Then
                    .Labels(0).Font = New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Point)
                Else
                    .Labels(0).Font = New Font(LFont.FontFamily, LFont.Size, LFont.Style, GraphicsUnit.Point)
                End If
                .Labels(0).Color = FColor
                .Labels(0).Vertical = False
                .Labels(0).PeakIndex = -99
                .Labels(0).FixedXPosition = -99
                .Labels(0).FixedYPosition = -99
                If (MyParent._Draw_Settings.ShowExtinction) Then
                    .Labels(0).MeasuredAsAbsorption = True
                Else
                    .Labels(0).MeasuredAsAbsorption = False
                End If
                'Get width of Label
                w = (grO.MeasureString(Label, .Labels(0).Font).Width)
                ' The difference of two conversions gives how many data units w pixels span, so
                ' any constant offset in Calc_X cancels; for a 30 pixel wide text this is
                ' Calc_X(60) - Calc_X(30).
                w = (Calc_X(CInt(2 * w)) - Calc_X(CInt(w)))
                .Labels(0).Width = w

                w = (grO.MeasureString(Label, .Labels(0).Font).Height)
                ' The operands are the reverse of the width case, matching the direction of the Y
                ' conversion.
                w = (Calc_Y(CInt(w)) - Calc_Y(CInt(2 * w)))
                .Labels(0).Height = w
            End With
        Catch ex As Exception
            WriteError("Sub WriteLabel(I), Label = " & Label & _
                       ", x = " & x.ToString(CI) & _
                       ", y = " & y.ToString(CI) & _
                       ", Scan = " & Scan.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a label to the scan and fills every field of it, then sizes it through
    ''' CalculateLabelSize, which also scales the height by the mouse factor. The font is copied
    ''' into a new Font, so the caller may dispose its own font afterwards, as SinglePeak does.
    ''' </summary>
    Friend Sub WriteLabel(ByVal Label As String, _
                           ByVal posX As Double, ByVal posY As Double, _
                           ByVal Scan As Integer, _
                           ByVal LFont As Font, ByVal FColor As Color, _
                           ByVal Vertical As Boolean, _
                           ByVal PeakIndex As Integer, _
                           Optional ByVal FixX As Double = -99, Optional ByVal FixY As Double = -99)
        Dim idx As Integer = -99
        Try
            With MyParent._Scans(Scan)
                idx = .Labels.GetUpperBound(0)
                ' An empty array (upper bound -1) gets its first slot. A single slot whose Height
                ' is still 0 counts as unused and is reused instead of adding a second one. Any
                ' other case adds one slot at the end.
                Select Case idx
                    Case Is < 0
                        ReDim Preserve .Labels(0)
                        'Increase Labels at beginning or if .Labels(idx).Height > 0
                    Case 0
                        If .Labels(0).Height > 0 Then
                            ReDim Preserve .Labels(idx + 1)
                        End If
                    Case Is > 0
                        ReDim Preserve .Labels(idx + 1)
                End Select
                ' The upper bound is read again because the ReDim above may have changed it; the
                ' new label always goes into the last slot.
                idx = .Labels.GetUpperBound(0)
                .Labels(idx).posX = posX
                .Labels(idx).posY = posY
                .Labels(idx).Text = Label
                ' Index is kept equal to the array position; DeleteLabel shifts it down when an
                ' earlier label is removed.
                .Labels(idx).Index = idx
                If LFont Is Nothing Then
                    .Labels(idx).Font = New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Point)
                Else
                    .Labels(idx).Font = New Font(LFont.FontFamily, LFont.Size, LFont.Style, GraphicsUnit.Point)
                End If
                .Labels(idx).Color = FColor
                .Labels(idx).Vertical = Vertical
                .Labels(idx).PeakIndex = PeakIndex
                .Labels(idx).FixedXPosition = FixX
                .Labels(idx).FixedYPosition = FixY
                .Labels(idx).Deletead = False
                If (MyParent._Draw_Settings.ShowExtinction) Then
                    .Labels(idx).MeasuredAsAbsorption = True
                Else
                    .Labels(idx).MeasuredAsAbsorption = False
                End If
                CalculateLabelSize(.Labels(idx))
            End With
        Catch ex As Exception
            WriteError("Sub WriteLabel(II), Label = " & Label & _
                       ", posX = " & posX.ToString(CI) & _
                       ", posY = " & posY.ToString(CI) & _
                       ", Scan = " & Scan.ToString(CI) & _
                       ", PeakIndex = " & PeakIndex.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the size and the Y position of every label of every scan, but only when more than
    ''' one scan exists.
    ''' </summary>
    Private Sub CorrectLabelSize()
        Dim s As Integer
        Dim S1 As Scan
        Dim l As Integer
        Dim SL As ScanLabel
        Try
            If MyParent.Get_Scans_Length > 1 Then
                For s = 0 To MyParent._Scans.GetUpperBound(0)
                    S1 = MyParent._Scans(s)
                    For l = 0 To S1.Labels.GetUpperBound(0)
                        SL = S1.Labels(l)
                        CalculateLabelSize(SL)
                        CalculateLabelYPosition(SL, S1)
                    Next l
                Next s
            End If
        Catch ex As Exception
            WriteError("Sub CorrectLabelSize", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Converts the measured text size to data units in the same way as WriteLabel(I). Vertical
    ''' labels swap the measured height and width, because their text runs along the Y axis. The
    ''' height is divided by GetMouseFaktor; with a plot maximum of 2.0 and a scan maximum of 1.0
    ''' the factor is 2 and the height is halved.
    ''' </summary>
    Private Sub CalculateLabelSize(ByRef L As ScanLabel)
        Dim w As Double
        Dim mf As Double
        Try
            w = 0
            mf = GetMouseFaktor()
            'Get width of Label
            If (L.Vertical) Then
                w = (grO.MeasureString(L.Text, L.Font).Height)
                w = (Calc_X(CInt(2 * w)) - Calc_X(CInt(w)))
                L.Width = w
                w = (grO.MeasureString(L.Text, L.Font).Width)
                w = (Calc_Y(CInt(w)) - Calc_Y(CInt(2 * w)))
                L.Height = w / mf
            Else
                w = (grO.MeasureString(L.Text, L.Font).Width)
                w = (Calc_X(CInt(2 * w)) - Calc_X(CInt(w)))
                L.Width = w
                w = (grO.MeasureString(L.Text, L.Font).Height)
                w = (Calc_Y(CInt(w)) - Calc_Y(CInt(2 * w)))
                L.Height = w / mf
            End If
        Catch ex As Exception
            WriteError("Sub CalculateLabelSize, Label Text =" & L.Text.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a label vertically so that it stays clear of its peak or inside the picture box. It
    ''' works in pixels and writes the result back to posY through Calc_Y. Nothing happens when the
    ''' scan's PeakCount is below 0.
    ''' </summary>
    Private Sub CalculateLabelYPosition(ByRef L As ScanLabel, ByRef S As Scan)
        Dim w As Double
        Dim peaky As Integer
        Dim labely As Integer
        Dim plabely As Integer
        Try
            If S.PeakCount < 0 Then Exit Sub
            w = 0
            If (L.Vertical) Then
                ' w is the text extent along the Y axis in pixels: the measured width for vertical
                ' text, the height otherwise.
                w = CInt(grO.MeasureString(L.Text, L.Font).Width)
            Else
                w = CInt(grO.MeasureString(L.Text, L.Font).Height)
            End If
            If L.PeakIndex > -1 Then
                ' For a peak label, if the label row minus the text extent is above the peak's
                ' pixel row, the label goes 41 pixels plus its extent above that row. For example,
                ' with peak row 200, label row 205 and w = 12, 193 < 200, so the new row is 200 -
                ' 41 - 12 = 147.
                peaky = Calc_Inv_Y(S.Peaks(L.PeakIndex).MaximumYValue)
                labely = Calc_Inv_Y(L.posY)
                If labely - w < peaky Then
                    peaky = peaky - 41 - CInt(w)
                    L.posY = Calc_Y(peaky)
                End If
            Else
                ' A free label near the top edge (row under 10) moves down by one text extent. One
                ' near the bottom edge moves up by one extent. Each check shifts the row only once
                ' and does not clamp it.
                plabely = Calc_Inv_Y(L.posY)
                If plabely < 10 Then
                    plabely = plabely + CInt(w)
                End If
                'Set to Maximum at PictureBox1.Height
                If plabely > PictureBox1.Height - w Then
                    plabely = plabely - CInt(w)
                End If
                L.posY = Calc_Y(plabely)
            End If
        Catch ex As Exception
            WriteError("Sub CalculateLabelYPosition", ex)
        End Try
    End Sub

#End Region

#Region "Integral Related Functions"
    ''' <summary>
    ''' Leaves every interactive mode (single peak, zero line, label, comparison), clears the status
    ''' text and re-enables the controls.
    ''' </summary>
    Private Sub SetReady()
        IsSinglePeak = False
        IsNullLinie = False
        IsInLabelMode = False
        IsVergleich = False
        lblStatus.Text = String.Empty
        Enablen()
    End Sub
    ''' <summary>
    ''' Adds an integral between the form positions xs and xe on the present scan. It puts the value
    ''' in a vertical dark blue label at (xs, ys), links the label to the integral and redraws.
    ''' IntegralCount rises first. The array grows only when it has no spare slot, so a slot left
    ''' from earlier is reused.
    ''' </summary>
    Private Sub SinglePeak()
        Dim LastIndex As Double = 0
        Dim FirstX As Double = 0
        Dim m As Double = 0
        Dim ynull As Double = 0
        Dim c As Double = 0
        Dim h As Integer = 0
        Dim i As Integer = 0
        Dim Wert As Double = 0
        Dim F As Font

        Try
            prscan = MyParent._Scan_Values.PresentScan
            Dim Z As Integer = MyParent._Scans(prscan).Integrals.GetUpperBound(0)
            With MyParent._Scans(prscan)
                .IntegralCount += 1
                If Z < .IntegralCount - 1 Then
                    ReDim Preserve .Integrals(Z + 1)
                End If
                Z = .IntegralCount - 1
                'Transform SinglePeakPosition to Index
                LastIndex = .XPoint.GetUpperBound(0)
                FirstX = .XPoint(0)
                c = .XPoint(CInt(LastIndex))
                ' Maps an X value to a point index linearly, so XPoint(0) gives 0 and the last X
                ' gives LastIndex. For example, with 601 points from 200 to 800, m = 600 / 600 = 1
                ' and ynull = 600 - 800 = -200, so xs = 350 gives index 150.
                m = LastIndex / (c - FirstX)
                ynull = LastIndex - m * c
                h = CInt(m * xs + ynull)
                i = CInt(m * xe + ynull)

                'Set Integral values
                .Integrals(Z).Left_Index_X = h
                ' If xe maps to an index lower than xs, CalculatePeakIntegral's loop runs zero
                ' times and the value is 0.
                .Integrals(Z).Right_Index_X = i
                Wert = CalculatePeakIntegral(h, i)

                F = New Font("Arial", 7, System.Drawing.FontStyle.Regular)
                Try
                    ' A PeakIndex of -99 makes CalculateLabelYPosition treat the label as free,
                    ' not bound to a peak.
                    Call WriteLabel(Wert.ToString(CI), xs, ys, prscan, F, Color.DarkBlue, True, -99, -99, -99)
                    ' The new label sits in the last slot, which is where WriteLabel(II) always
                    ' writes.
                    .Integrals(Z).Label_Index = .Labels.Length - 1
                    IsSinglePeak = False
                    lblStatus.Text = String.Empty
                    DrawNew()
                    Enablen()
                Finally
                    If (F IsNot Nothing) Then F.Dispose()
                End Try
            End With
        Catch ex As Exception
            WriteError("Sub SinglePeak", ex)
        Finally
            LastIndex = Nothing
            FirstX = Nothing
            m = Nothing
            ynull = Nothing
            c = Nothing
            h = Nothing
            i = Nothing
            Wert = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sums the inclusive index range xl..xr of the series now shown. Smooth &gt; 0 selects the
    ''' smoothed series (GPoint or TGPoint), otherwise the raw series (EPoint or TPoint);
    ''' ShowExtinction picks absorbance or transmission. When a zero line exists, its ZPoint values
    ''' over the same range are subtracted. The result is rounded to one decimal. For example,
    ''' values 0.2, 0.5 and 0.3 with zero points of 0.1 give 1.0 - 0.3 = 0.7. On an error the
    ''' partial sum is returned.
    ''' </summary>
    Private Function CalculatePeakIntegral(ByVal xl As Integer, _
                                           ByVal xr As Integer) As Double
        Dim i As Integer
        Dim v As Double = 0
        Try
            For i = xl To xr
                If MyParent._Scans(prscan).Smooth > 0 Then
                    If MyParent._Draw_Settings.ShowExtinction Then
                        v = v + MyParent._Scans(prscan).GPoint(i)
                    Else
                        v = v + MyParent._Scans(prscan).TGPoint(i)
                    End If
                Else
                    If MyParent._Draw_Settings.ShowExtinction Then
                        v = v + MyParent._Scans(prscan).EPoint(i)
                    Else
                        v = v + MyParent._Scans(prscan).TPoint(i)
                    End If
                End If
            Next i
            If MyParent._Scans(prscan).Null_Is_Calculated Then
                For i = xl To xr
                    v = v - MyParent._Scans(prscan).ZPoint(i)
                Next i
            End If
            v = Math.Round(v, 1)
        Catch ex As Exception
            WriteError("Function CalculatePeakIntegral, xl = " & xl.ToString(CI) & _
                                                       ", xr = " & xr.ToString(CI), ex)
        End Try
        Return v
    End Function

    ''' <summary>
    ''' Starts from the data Y of the top plot margin and steps downward by 8 % of it per label
    ''' slot. Index 0 keeps the full value, or 0.92 of it for a second label. Index n loses (n+1) *
    ''' 8 %, so with a base of 2.0, index 2 gives 2.0 - 2.0 * 3 * 0.08 = 1.52.
    ''' </summary>
    Private Function Get_Maximum_Y_Value(ByVal Index As Integer, _
                                         ByVal IsSecondLabel As Boolean) As Double
        Dim v As Double = 0
        Try
            v = Calc_Y(MyParent._PDraw.Margin_Y)
            If Index = 0 Then
                If IsSecondLabel Then
                    v = v - (v * 0.08)
                End If
            Else
                v = v - (v * (Index + 1) * 0.08)
            End If
        Catch ex As Exception
            WriteError("Function Get_Maximum_Y_Value, Index = " & Index.ToString(CI) & _
                       ", IsSecondLabel = " & IsSecondLabel.ToString(CI), ex)
        End Try
        Return v
    End Function

    ''' <summary>
    ''' Repeats the integral sum of CalculatePeakIntegral for every stored integral of prscan, using
    ''' the current display mode, smoothing and zero line. The new value is written into the linked
    ''' label's text. Label sizes are not recomputed here. Integrals whose Label_Index is -1 are
    ''' computed but not shown.
    ''' </summary>
    Private Sub RecalculatePeakIntegral()
        Dim w As Double
        Dim xl As Integer
        Dim xr As Integer
        Dim x As Integer
        Try
            'Test if IntegralCount > 0
            If MyParent._Scans(prscan).IntegralCount < 1 Then Exit Sub

            w = 0
            xl = 0
            xr = 0
            For i As Integer = 0 To MyParent._Scans(prscan).IntegralCount - 1
                w = 0
                xl = MyParent._Scans(prscan).Integrals(i).Left_Index_X
                xr = MyParent._Scans(prscan).Integrals(i).Right_Index_X
                For x = xl To xr
                    If MyParent._Scans(prscan).Smooth > 0 Then
                        If MyParent._Draw_Settings.ShowExtinction Then
                            w += MyParent._Scans(prscan).GPoint(x)
                        Else
                            w += MyParent._Scans(prscan).TGPoint(x)
                        End If
                    Else
                        If MyParent._Draw_Settings.ShowExtinction Then
                            w += MyParent._Scans(prscan).EPoint(x)
                        Else
                            w += MyParent._Scans(prscan).TPoint(x)
                        End If
                    End If
                Next x
                'Test if Null Point(s) are available
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    For x = xl To xr
                        w = w - MyParent._Scans(prscan).ZPoint(x)
                    Next x
                End If
                w = Math.Round(w, 1)
                'Update New Integral Intensity to Label.
                If MyParent._Scans(prscan).Integrals(i).Label_Index > -1 Then MyParent._Scans(prscan).Labels(MyParent._Scans(prscan).Integrals(i).Label_Index).Text = w.ToString(CI)
            Next i
        Catch ex As Exception
            WriteError("Sub RecalculatePeakIntegral", ex)
        End Try

    End Sub

#End Region

#Region "Delete Label"
    ''' <summary>
    ''' Removes one label of prscan, shifts the following labels down, and renumbers both their
    ''' Index fields and the integrals' label links. For example, when label 1 of four is deleted,
    ''' labels 2 and 3 become 1 and 2. An integral linked to 3 then points to 2, and one linked to 1
    ''' gets -1.
    ''' </summary>
    Private Sub DeleteLabel(ByVal Index As Integer)
        Dim NewLabel() As ScanLabel
        Dim NL As ScanLabel
        Dim i As Integer
        Try
            ' NewLabel has the old length, and the removed entry leaves its last slot unused. That
            ' is why the rebuilt array below is one element shorter; with a single label it
            ' becomes empty.
            ReDim NewLabel(MyParent._Scans(prscan).Labels.GetUpperBound(0))
            NewLabel.Initialize()
            NL = Nothing
            'Loop to find new number of labels
            i = 0
            For x As Integer = 0 To MyParent._Scans(prscan).Labels.GetUpperBound(0)
                NL = MyParent._Scans(prscan).Labels(x)
                If (x <> Index) Then
                    NewLabel(i) = NL
                    i = i + 1
                End If
            Next x
            'Recreate Scans Structure
            MyParent._Scans(prscan).Labels = Nothing
            ReDim MyParent._Scans(prscan).Labels(NewLabel.GetUpperBound(0) - 1)
            For x As Integer = 0 To NewLabel.GetUpperBound(0) - 1
                MyParent._Scans(prscan).Labels(x) = NewLabel(x)
            Next x
            'Set New Label Index Nr.
            For x As Integer = Index To MyParent._Scans(prscan).Labels.GetUpperBound(0)
                MyParent._Scans(prscan).Labels(x).Index -= 1
            Next x
            'Integrals keep pointing at their own label; one whose label is deleted has none (-1).
            For x As Integer = 0 To MyParent._Scans(prscan).IntegralCount - 1
                If MyParent._Scans(prscan).Integrals(x).Label_Index = Index Then MyParent._Scans(prscan).Integrals(x).Label_Index = -1
                If MyParent._Scans(prscan).Integrals(x).Label_Index > Index Then MyParent._Scans(prscan).Integrals(x).Label_Index -= 1
            Next x
            LabelIsHit = False
        Catch ex As Exception
            WriteError("Sub DeleteLabel, Index = " & Index.ToString(CI), ex)
        Finally
            NewLabel = Nothing
            NewLabel = Nothing
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Opens the method window as a child of the main window and fills its fields from scan 0. Its
    ''' calibration grid gets the absorbance at wavelength WL of each scan, sorted in the order
    ''' given by IstAufsteigend. The function returns True once the window is filled. It returns
    ''' False when the window is already open or an error occurs.
    ''' </summary>
    Private Function OpenMethodWindow(ByVal WL As Integer, ByVal IstAufsteigend As Boolean) As Boolean
        Dim Abs() As Double
        Try
            ' A result above -99 means the method window is already open.
            If MyParent.CheckOpenWindow("frmStatistik") > -99 Then
                System.Media.SystemSounds.Exclamation.Play()
                Return False
            Else
                ' A child window of the main window is shown modeless and stays open.
                Dim f As New frmStatistik()
                    With f
                        .SetMyParent = MyParent
                        .MdiParent = MyParent
                        .StartPosition = FormStartPosition.Manual
                        .Location = New Point(0, 0)
                        .Show()
                        .BringToFront()

                        ' The count list index is the number of scans minus 5.
                        .lstAnzahl.SelectedIndex = MyParent.Get_Scans_Length - 5
                        .lstWellenlänge.Text = WL.ToString(CI)
                        .txtBemerkung.Text = MyParent._Scans(0).GeneralExperimentTitle
                        .txtMethodenName.Text = MyParent._Scans(0).ExperimentTitle
                        .lstKüvette.SelectedIndex = GetCellTypeFromScan()
                        ._Ersteller.CreationDate = MyParent._Scans(0).DateStamp.ToString(CI)
                        ._Ersteller.CreationTime = MyParent._Scans(0).TimeStamp.ToString(CI)
                        ._Ersteller.Name = MyParent._Scans(0).LOperator
                        ._Ersteller.Photometer = MyParent._Scans(0).DetectorName
                        .FillTable()
                        'Set Values from given Curve
                        ReDim Abs(MyParent._Scans.GetUpperBound(0))
                        ' Each scan gives one absorbance, read at the first X point that passes
                        ' GetAbsorptionFromWavelength's test.
                        For s As Integer = 0 To MyParent._Scans.GetUpperBound(0)
                            Abs(s) = GetAbsorptionFromWavelength(WL, s)
                        Next s
                        Array.Sort(Abs)
                        If Not IstAufsteigend Then
                            Array.Reverse(Abs)
                        End If
                        ' Grid rows get 10, 20, 30 and so on in the third column in sorted order;
                        ' three scans give 10, 20 and 30.
                        Dim cmin As Integer = 10
                        For s As Integer = 0 To Abs.GetUpperBound(0)
                            .Grid1.Rows(s).Cells(1).Value = Abs(s)
                            .Grid1.Rows(s).Cells(2).Value = cmin
                            cmin = cmin + 10
                        Next s
                        .NeuBerechnen()
                        .ReadUnits()
                        .lstEinheit.SelectedIndex = 0
                        .lstEinheit.Visible = True
                        .lstEinheit.Enabled = True
                        .ShowHint()
                    End With
            End If
        Catch ex As Exception
            WriteError("Sub OpenMethodWindow, WL = " & WL.ToString(CI) & _
                       ", IstAufsteigend = " & IstAufsteigend.ToString(CI), ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Maps the SampleAmount text of scan 0 to a cell list index by the first matching substring,
    ''' so the test order matters. "20 mm" gives 2, and "100" gives 0 because "10" is tested first.
    ''' Text that contains only "2" gives -1. No match or an error gives 0.
    ''' </summary>
    Private Function GetCellTypeFromScan() As Integer
        Try
            Dim s As String = MyParent._Scans(0).SampleAmount
            If s.IndexOf("10", StringComparison.Ordinal) > -1 Then
                Return 0
            ElseIf s.IndexOf("14", StringComparison.Ordinal) > -1 Then
                Return 1
            ElseIf s.IndexOf("20", StringComparison.Ordinal) > -1 Then
                Return 2
            ElseIf s.IndexOf("40", StringComparison.Ordinal) > -1 Then
                Return 3
            ElseIf s.IndexOf("50", StringComparison.Ordinal) > -1 Then
                Return 4
            ElseIf s.IndexOf("2", StringComparison.Ordinal) > -1 Then
                Return -1
            End If
        Catch ex As Exception
            WriteError("Function GetCellTypeFromScan", ex)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Walks the X points upward and stops at the first one where WL - X &lt; 0.3. For WL = 500,
    ''' points 499.5 and 499.8 give 0.5 and then 0.2, so the loop stops at 499.8. It always returns
    ''' the absorbance series value (EPoint), rounded to three decimals. When no point passes, v
    ''' ends one past the last index and the read throws; after WriteError the function returns 0.
    ''' </summary>
    Private Function GetAbsorptionFromWavelength(ByVal WL As Double, ByVal Index As Integer) As Double
        Dim v As Integer = 0
        Try
            For v = 0 To MyParent._Scans(Index).XPoint.GetUpperBound(0)
                If (WL - MyParent._Scans(Index).XPoint(v)) < 0.3 Then
                    Exit For
                End If
            Next v
            Return Math.Round(MyParent._Scans(Index).EPoint(v), 3)
        Catch ex As Exception
            WriteError("Function GetAbsorptionFromWavelength, WL = " & WL.ToString(CI) & _
                       ", Index = " & Index.ToString(CI), ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Ratio of the plot's Y maximum to the present scan's Y maximum; CalculateLabelSize divides
    ''' label heights by it. It returns 1 if an error occurs.
    ''' </summary>
    Private Function GetMouseFaktor() As Double
        Dim s As Integer
        Try
            s = MyParent._Scan_Values.PresentScan
            Return MyParent._PDraw.Maximum_Y_Value / MyParent._Scans(s).Maximum_Y_Value
        Catch ex As Exception
            WriteError("Function GetMouseFaktor", ex)
        End Try
        Return 1
    End Function


    Friend Sub SetScanList()
        Dim i, inew As Integer
        Try
            i = 0
            inew = 0
            lstScan.Items.Clear()
            For i = 0 To MyParent._Scans.GetUpperBound(0)
                If Not (MyParent._Scans(i).IsDeleted) Then
                    lstScan.Items.Add("Scan " & (i + 1).ToString(CI))
                    ' inew is the position of the present scan in the list, which leaves out
                    ' deleted scans; 0 when the present scan is not listed, -1 when the list is empty.
                    If i = MyParent._Scan_Values.PresentScan Then
                        inew = lstScan.Items.Count - 1
                    End If
                End If
            Next i

            If inew > lstScan.Items.Count - 1 Then
                inew = lstScan.Items.Count - 1
            End If

            ' The flag is set just before the list selection is changed in code, so it is already
            ' set while the selection change event runs.
            MyParent._Software.IsSystem = True
            lstScan.SelectedIndex = inew
        Catch ex As Exception
            WriteError("Sub SetScanList", ex)
        End Try
    End Sub

#Region "SetTexts"
    Private Sub frmScan_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, GroupBox1.MouseEnter, GroupBox2.MouseEnter, GroupBox3.MouseEnter, GroupBox4.MouseEnter
        ShowCursor()
    End Sub

    ''' <summary>
    ''' MausIstDa tracks whether this code has hidden the cursor, so Cursor.Show and Cursor.Hide
    ''' stay paired. Windows counts these calls, so unpaired calls would leave the cursor hidden or
    ''' shown.
    ''' </summary>
    Friend Sub ShowCursor()
        If Not MyParent._Software.MausIstDa Then
            System.Windows.Forms.Cursor.Show()
            MyParent._Software.MausIstDa = True
        End If
    End Sub

    Private Sub HideCursor()
        If MyParent._Software.MausIstDa Then
            System.Windows.Forms.Cursor.Hide()
            MyParent._Software.MausIstDa = False
        End If
    End Sub
#End Region

#Region "Context Menu"

    ''' <summary>
    ''' On Enter, reads a wavelength and moves the mouse pointer to its X position on the plot at
    ''' the last click row. Commas become dots because Val reads only a dot as the decimal sign, so
    ''' "512,5" becomes 512.5. Only values strictly inside the scan's start and end X move the
    ''' pointer. The screen position adds the main window and form offsets and 20 pixels to the plot
    ''' pixel from Calc_Inv_X.
    ''' </summary>
    Private Sub txtWL_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL.KeyUp

        Dim w As Double
        Dim p As Point
        Try
            If e.KeyCode = Keys.Return Then
                txtWL.Text = txtWL.Text.Replace(",", ".")
                w = Val(txtWL.Text.Trim)

                If w > MyParent._Scan_Settings.Start_Value_X And w < MyParent._Scan_Settings.End_Value_X Then
                    p = New Point()
                    p.X = Calc_Inv_X(w) + MyParent.Location.X + Location.X + 20
                    p.Y = MouseClickY + MyParent.Location.Y + Me.Location.Y
                    Cursor.Position = p
                End If
            End If
        Catch ex As Exception
            WriteError("txtWL_KeyUp, e.KeyCode = " & e.KeyCode.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the plot to absorbance and redraws it.
    ''' </summary>
    Private Sub toolmnExtinktion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnExtinktion.Click
        MyParent._Draw_Settings.ShowExtinction = True
        DrawNew()
    End Sub

    ''' <summary>
    ''' Switches the plot to transmission and redraws it.
    ''' </summary>
    Private Sub toolmnTransmission_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnTransmission.Click
        MyParent._Draw_Settings.ShowExtinction = False
        DrawNew()
    End Sub

    ''' <summary>
    ''' Selects the large crosshair and redraws.
    ''' </summary>
    Private Sub toolmnGRFadenkreuz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnGRFadenkreuz.Click
        MyParent._Draw_Settings.UseCross = True
        DrawNew()
    End Sub

    ''' <summary>
    ''' Selects the small crosshair and redraws.
    ''' </summary>
    Private Sub toolmnKLFadenkreuz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnKLFadenkreuz.Click
        MyParent._Draw_Settings.UseCross = False
        DrawNew()
    End Sub

    ''' <summary>
    ''' Toggles the cursor info display without a redraw.
    ''' </summary>
    Private Sub toolmnZeiger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnZeiger.Click
        If MyParent._Draw_Settings.UseCursorInfo Then
            MyParent._Draw_Settings.UseCursorInfo = False
        Else
            MyParent._Draw_Settings.UseCursorInfo = True
        End If
    End Sub

    Private Sub toolmnEinstellungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnEinstellungen.Click
        OpenSettings()
    End Sub

    Private Sub toolmnBeschriften_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnBeschriften.Click
        OpenLabelDialog(String.Empty)
    End Sub

    ''' <summary>
    ''' Sets the menu check marks from the current draw settings each time the menu opens, so they
    ''' show changes made elsewhere.
    ''' </summary>
    Private Sub ScanContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ScanContextMenu.Opening
        If (MyParent._Draw_Settings.UseCross) Then
            toolmnGRFadenkreuz.Checked = True
            toolmnKLFadenkreuz.Checked = False
        Else
            toolmnGRFadenkreuz.Checked = False
            toolmnKLFadenkreuz.Checked = True
        End If
        If (MyParent._Draw_Settings.UseCursorInfo) Then
            toolmnZeiger.Checked = True
        Else
            toolmnZeiger.Checked = False
        End If
        If MyParent._Draw_Settings.ShowExtinction Then
            toolmnTransmission.Checked = False
            toolmnExtinktion.Checked = True
        Else
            toolmnTransmission.Checked = True
            toolmnExtinktion.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the wavelength box when the mouse enters it, so a new value can be typed straight
    ''' away.
    ''' </summary>
    Private Sub txtWL_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWL.MouseEnter
        txtWL.Text = String.Empty
    End Sub

#End Region

End Class
