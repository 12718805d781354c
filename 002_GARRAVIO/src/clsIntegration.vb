''' <summary>
''' Detects peaks and valleys in the curve of the parent form's present scan and stores them in that
''' scan's Peaks and Valleys arrays, together with their borders, widths, integrals and Gaussian fit
''' values. SetMyParent must be assigned first, because every step reads scans and settings from
''' that form. SearchExtremas then calls SetValues, which captures the X, Z and curve arrays once
''' and derives the slope array, and after that runs SearchPeaks and then SearchValleys. Each search
''' collects up to 200 candidate maxima or minima from W, finds a left and a right border for each,
''' filters them by width, height or depth, and stores the ones that pass. For peaks, SetPeak
''' advances the prpeak counter that CalculateIntegral and CalculateGauss use to address the current
''' entry, and SearchPeaks finally replaces the scan's peak labels; errors are caught in each method
''' and passed to the parent form through WriteError.
''' </summary>
Friend Class clsIntegration

    Implements IDisposable

#Region "    Variablendeklaration"

    Private disposed As Boolean = False
    ''' <summary>
    ''' Form that supplies the scans, the draw and scan settings, the label drawing and the error
    ''' sink; it is assigned through SetMyParent.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Invariant culture, so the numbers written into error messages do not depend on the user's
    ''' regional settings.
    ''' </summary>
    Dim CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture 'Gibt IFormatProvider 
    ''' <summary>
    ''' W is the working curve that SetValues picks: W1 when the scan is smoothed, otherwise W3. All
    ''' candidate and border searches run on W, while stored Y values are read from W1 or W3 by the
    ''' same Smooth test. Steigung holds the local slope sums built by GetSteigung.
    ''' </summary>
    Private W(), W0() As Double, W1() As Double, W2() As Double, W3() As Double, Steigung() As Double 'X-, Y-, Z-, Extinktion-, Transmissionspunkte 

    ''' <summary>
    ''' Accumulator for CalculateIntegral; it is reset to zero at the start of every call.
    ''' </summary>
    Dim Integral As Double = 0.0


    ''' <summary>
    ''' Index of the last stored peak, where -1 means none. SetPeak increments it before writing,
    ''' and the integral and Gauss routines use it to find the current entry.
    ''' </summary>
    Dim prpeak As Integer = -1
    ''' <summary>
    ''' Index of the last stored valley, where -1 means none; SetValley advances it and
    ''' SearchValleys turns it into ValleyCount.
    ''' </summary>
    Dim prvalley As Integer = -1

#End Region

#Region "    Disposing"
    ''' <summary>If true, Dispose ist bereits erfolgt.</summary>
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>Handelt Disposing ab</summary>
    ''' <param name="disposing">Wenn disposing=true, dann Call von Dispose.
    ''' Wenn disposing=false, dann Call von Destructor (Finalize)</param>
    ''' <remarks>Nicht ändern!</remarks>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            ' CleanUp runs only for an explicit Dispose; on the finalizer path the flag is still
            ' set afterwards, so later calls do nothing.
            If Not Me.disposed Then
                If disposing Then
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch exc As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, exc)
        End Try
    End Sub

    ''' <summary>Deklariert zu entsorgende Objekte</summary>
    ''' <remarks>Eigenen Code eintragen!</remarks>
    Private Sub CleanUp()
        Try
            ' Drops the references to the scan arrays so that this object no longer holds the
            ' parent's point data.
            W0 = Nothing : W3 = Nothing : W1 = Nothing : W2 = Nothing : Steigung = Nothing

            W0 = Nothing : W3 = Nothing : W1 = Nothing : W2 = Nothing : Steigung = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>Dispose-Function</summary>
    ''' <remarks>Nicht ändern</remarks>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Cleans up first and then suppresses finalization, so the finalizer path does not repeat
        ' the work.
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch exc As Exception
            WriteError("Overloads Sub Dispose", exc)
        End Try
    End Sub

#End Region

#Region "    Errors"
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            ' Prefixes the class name and the caller description to the full exception text before
            ' it is handed to the parent form.
            Dim text As String = "Class clsIntegration, " & Caller & vbNewLine & e.ToString
            ' If MyParent is still Nothing, this call throws NullReferenceException, and the empty
            ' Catch discards it, so the error goes unreported.
            MyParent.WriteErrorM(text, e)
        Catch
        End Try
    End Sub
#End Region

#Region "    Constructors, Properties"

    Friend Sub New()
        MyBase.new()
        Try
            Me.disposed = False
        Catch exc As Exception
            WriteError("Sub New", exc)
        End Try
    End Sub

    ''' <summary>
    ''' Scan settings copied from the parent when it is assigned; the checks below read Min_Width
    ''' from the parent directly.
    ''' </summary>
    Private Settings As frmUVIS.ScanEinstellungen
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            ' Settings and the label suffix are taken at assignment time, so a later change on the
            ' form is not reflected here until the property is set again.
            Settings = MyParent._Scan_Settings
            ' Localised short unit text that SetPeakDescription appends to non-lamp peak labels.
            Kurz_E = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
        End Set
    End Property

    ''' <summary>
    ''' Number of points kept clear at each end of the curve by the half-width searches and the
    ''' Gaussian area sum in CalculateGauss; Set_Edge overrides the default of 20.
    ''' </summary>
    Private Flanke As Integer = 20
    Friend WriteOnly Property Set_Edge() As Integer
        Set(ByVal value As Integer)
            Flanke = value
        End Set
    End Property
#End Region


    Friend Sub SearchExtremas()
        ' Peaks are searched before valleys. Both searches need the W and Steigung arrays that
        ' SetValues prepares, so nothing runs when SetValues reports unusable data.
        If SetValues() Then
            SearchPeaks()
            SearchValleys()
        End If
    End Sub

    ''' <summary>
    ''' Once set to True, SetValues returns immediately. Arrays captured on the first call are
    ''' therefore reused on later calls, even if the present scan or the extinction setting has
    ''' changed.
    ''' </summary>
    Private SetValuesIsSet As Boolean = False
    Private Function SetValues() As Boolean
        'set graphs = present scan -> w(), w0(), w1(), w2(), w3()
        If SetValuesIsSet Then Return True
        Dim retval As Boolean = True
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Try
            W0 = MyParent._Scans(prscan).XPoint 'x
            W2 = MyParent._Scans(prscan).ZPoint 'z
            ' With ShowExtinction on, the extinction pair is used for W1 and W3; otherwise the
            ' transmission pair is used. Peak records store this choice in MeasuredAsAbsorption.
            If MyParent._Draw_Settings.ShowExtinction Then
                W1 = MyParent._Scans(prscan).GPoint 'ey (gray value = extinktion)
                W3 = MyParent._Scans(prscan).EPoint 'e (extinktion)
            Else
                W1 = MyParent._Scans(prscan).TGPoint 'ty (gray value transmission)
                W3 = MyParent._Scans(prscan).TPoint 'et (transmission)
            End If

            ' When XPoint is Nothing, the following GetUpperBound throws; the Catch logs it,
            ' GetSteigung is skipped and False is returned.
            If W0 Is Nothing Then
                System.Media.SystemSounds.Hand.Play()
                retval = False
            End If
            ' A scan with fewer than 21 points yields False. GetSteigung still runs, and only the
            ' return value stops SearchExtremas.
            If W0.GetUpperBound(0) < 20 Then
                System.Media.SystemSounds.Hand.Play()
                retval = False
            End If
            ' A smoothed scan is searched on its gray-value curve W1, and an unsmoothed scan on
            ' W3.
            If MyParent._Scans(prscan).Smooth > 0 Then W = W1 Else W = W3
            GetSteigung()
        Catch e As Exception
            WriteError("Function SetValues", e)
        End Try
        ' The flag is set even after a failure or an exception, so a failed capture is not
        ' retried.
        SetValuesIsSet = True
        Return retval
    End Function

    ''' <summary>
    ''' Fills Steigung with a local slope measure that RunBackDelta compares against the scan's
    ''' peak_edge. For an index i from 5 to Count-7, it sums the absolute differences of the 11
    ''' neighbour steps from i-5 up to i+6 and multiplies by 6/11, which is six times their mean
    ''' step. For example, a straight ramp rising 0.01 per point gives 0.11 * 6 / 11 = 0.06.
    ''' </summary>
    Private Sub GetSteigung()
        Dim ssum As Double
        Dim Index, Position As Integer
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        ' Sized from the scan's Count, not from the length of W. Indices outside 5..Count-7 stay
        ' zero, and those are the ones the window would push past either end.
        ReDim Steigung(MyParent._Scans(prscan).Count - 1)
        Steigung.Initialize()
        Try
            For Index = 0 To 4
                Steigung(Index) = 0
            Next
            For Index = MyParent._Scans(prscan).Count - 5 To MyParent._Scans(prscan).Count - 1
                Steigung(Index) = 0
            Next
            ' The upper bound Count-7 keeps Position+1, at most Count-7+5+1, on the last point
            ' Count-1.
            For Index = 5 To MyParent._Scans(prscan).Count - 7
                ssum = 0
                For Position = Index - 5 To Index + 5
                    ssum += Math.Abs(W(Position + 1) - W(Position))
                Next
                Steigung(Index) = ssum * 6 / 11
            Next
        Catch e As Exception
            WriteError("Sub GetSteigung", e)
        End Try
    End Sub

    ''' <summary>
    ''' Collects candidate maxima from W, finds borders for each, keeps those that pass chkPeak, and
    ''' then rebuilds the peak labels. Index remembers the last point where W rose. A later point
    ''' below W(Index) closes a candidate placed in the middle of the plateau between them.
    ''' </summary>
    Private Sub SearchPeaks()
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Dim Peak As Integer = 0
        Dim Index As Integer = 0, pr As Integer = 0
        ' Holds at most 200 candidates; the scan loop stops once that many are collected.
        Dim PA(200) As Integer
        ' Resets the scan's peaks to a single empty slot, so SetPeak can write the first peak
        ' without growing the array.
        MyParent._Scans(prscan).Peaks = New frmUVIS.Berg(0) {}
        Try
            Dim Links(), Rechts() As Integer

            Dim mitte As Double
            Index = 0
            For Peak = 1 To MyParent._Scans(prscan).Count - 1
                If W(Peak) > W(Peak - 1) Then Index = Peak
                If Index > 0 And W(Peak) < W(Index) Then
                    ' A plateau is centred. For example, a rise at 10 that is first undercut at 13
                    ' gives mitte 1.5, and the Integer assignment rounds 11.5 to 12. A plain
                    ' single-point top, where the rise is at 10 and the drop at 11, gives mitte
                    ' 0.5, so the top itself is used.
                    mitte = (Peak - Index) / 2
                    If mitte >= 1 Then
                        PA(pr) = Index + mitte
                    Else
                        PA(pr) = Index
                    End If
                    Index = 0
                    pr += 1
                    If pr = 200 Then Exit For
                End If
            Next
            ' With no candidates, pr is 0 and this produces an empty array, so the border loop
            ' below does not run.
            ReDim Preserve PA(pr - 1)
            ReDim Links(pr - 1), Rechts(pr - 1)
            For Index = 0 To pr - 1
                Links(Index) = GetPeakBorder(PA(Index), 0, prscan)
                Rechts(Index) = GetPeakBorder(PA(Index), 1, prscan)

                ' A border of 0 means GetPeakBorder rejected that side, for example because the
                ' rise over the border was below peak_de, so the candidate is dropped before
                ' chkPeak.
                If Links(Index) > 0 And Rechts(Index) > 0 Then
                    If chkPeak(Links(Index), PA(Index), Rechts(Index)) Then
                        SetPeak(Links(Index), PA(Index), Rechts(Index))
                    End If
                End If
            Next
            ' The count follows the stored peaks, not the candidates: only candidates passing both
            ' borders and chkPeak reach SetPeak.
            MyParent._Scans(prscan).PeakCount = prpeak + 1
            ' Old peak labels are removed before the new ones are written, so labels from a
            ' previous search do not remain next to the fresh ones.
            DeletePeakLabels(prscan)

            For Index = 0 To prpeak
                SetPeakDescription(Index, prscan)
            Next
        Catch e As Exception
            WriteError("Sub SearchPeaks", e)
        Finally
            Erase PA : PA = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the text label for one stored peak and places it near the peak top in screen space.
    ''' The position is then converted back to data coordinates for WriteLabel. For example, X
    ''' 512.34 and Y 0.4567 on a non-lamp scan give "512.3 nm, 0.457" followed by the localised
    ''' suffix; a lamp line shows Y with no decimals and " rE".
    ''' </summary>
    Friend Sub SetPeakDescription(ByVal PeakIndex As Integer, ByVal prscan As Integer)
        Dim LabelWidth As Single, strLabel As String
        Dim Pos2 As New PointF(0.0!, 0.0!)
        Dim col As Color = MyParent._Scans(prscan).DrawColor
        Try
            Using ScanFont As New Font("Arial", 7)
                With MyParent._Scans(prscan)
                    ' Format uses the current culture, so the decimal separator in the label
                    ' follows the user's settings, unlike the error texts.
                    strLabel = Format(.Peaks(PeakIndex).MaximumXValue, "0.0") & " nm, "
                    If .IsLampLine Then
                        strLabel &= Format(.Peaks(PeakIndex).MaximumYValue, "0") & " rE"
                    Else
                        strLabel &= Format(.Peaks(PeakIndex).MaximumYValue, "0.000") & Kurz_E
                    End If

                    LabelWidth = (MyParent._PDraw.btGR.MeasureString(strLabel, ScanFont)).Width
                    ' The anchor is computed in screen units: 7 units left of the peak's X, and
                    ' above its Y by the label's measured width plus 42.
                    Pos2.X = MyParent._PDraw.Xstr(.Peaks(PeakIndex).MaximumXValue, prscan) - 7.0!
                    Pos2.Y = MyParent._PDraw.Ystr(.Peaks(PeakIndex).MaximumYValue, prscan) - LabelWidth - 42.0!
                    ' A label that would end too low in the picture box is moved down by its
                    ' width.
                    If Pos2.Y > MyParent._Scan_Fenster.PictureBox1.Height - LabelWidth Then Pos2.Y = Pos2.Y + LabelWidth
                    ' A label that would start within 10 units of the top edge is placed below the
                    ' peak, 42 units plus its width beneath the peak's Y.
                    If Pos2.Y < 10.0! Then Pos2.Y = MyParent._PDraw.Ystr(.Peaks(PeakIndex).MaximumYValue, prscan) + 42.0! + LabelWidth
                    Pos2.X = MyParent._PDraw.invXstr(Pos2.X, prscan) : Pos2.Y = MyParent._PDraw.invYstr(Pos2.Y, prscan)
                    ' PeakIndex is passed with the label. DeletePeakLabels keeps only labels whose
                    ' PeakIndex is negative, so labels written here are replaced on the next
                    ' search.
                    MyParent._Scan_Fenster.WriteLabel(strLabel, Pos2.X, Pos2.Y, prscan, Nothing, col, True, PeakIndex, -99, -99)
                End With
            End Using
        Catch e As Exception
            WriteError("Sub SearchPeaks, PeakIndex = " & PeakIndex.ToString(CI) & ", prscan = " & prscan.ToString(CI), e)
        Finally
            col = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Stores one accepted peak at the next index. prpeak is advanced and the array grown before
    ''' CalculateIntegral and CalculateGauss run, because both write into Peaks(prpeak); calling
    ''' them in another order would fill the wrong entry.
    ''' </summary>
    Private Sub SetPeak(ByVal Links As Integer, ByVal Mitte As Integer, ByVal Rechts As Integer)
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Try
            If Links > 0 Then
                prpeak += 1
                If MyParent._Scans(prscan).Peaks.GetUpperBound(0) < prpeak Then
                    ' ReDim Preserve keeps the peaks already stored; the array grows by one slot
                    ' per peak after the first.
                    ReDim Preserve MyParent._Scans(prscan).Peaks(prpeak)
                End If
                CalculateIntegral(Links, Rechts)
                CalculateGauss(Links, Mitte, Rechts)
                With MyParent._Scans(prscan).Peaks(prpeak)
                    .MeasuredAsAbsorption = MyParent._Draw_Settings.ShowExtinction
                    .MaximumXValue = W0(Mitte)
                    .MaximumValueIndex = Mitte
                    .RightValueIndex = Rechts
                    .RightXValue = W0(Rechts)
                    .LeftValueIndex = Links
                    .LeftXValue = W0(Links)
                    .No = prpeak
                    .Deleted = False
                    If MyParent._Scans(prscan).Smooth > 0 Then
                        .LeftYValue = W1(Links)
                        .MaximumYValue = W1(Mitte)
                        .RightYValue = W1(Rechts)
                    Else
                        .LeftYValue = W3(Links)
                        .MaximumYValue = W3(Mitte)
                        .RightYValue = W3(Rechts)
                    End If
                End With
            End If
        Catch e As Exception
            WriteError("Sub SetPeak, Links = " & Links.ToString(CI) & ", Mitte = " & Mitte.ToString(CI) & ", Rechts = " & Rechts.ToString(CI), e)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the left border (Weg 0) or the right border (Weg 1) of the peak at Mitte. Walking
    ''' outward from the top, it stops at the first point whose five further-out neighbours are all
    ''' strictly higher, which is where the curve starts rising again. It returns 0 when the drop
    ''' from the top to the point just beyond that border does not exceed peak_de. Otherwise the
    ''' border is refined by RunBackDelta when peak_edge is nonzero, or by RunBack when it is zero.
    ''' </summary>
    Private Function GetPeakBorder(ByVal Mitte As Integer, ByVal Weg As Integer, ByVal scan As Integer) As Integer
        Dim index, offset As Integer
        Dim dif As Double
        index = 0
        Dim Peak As Boolean
        offset = 0
        dif = 0
        Peak = True

        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Dim peak_border As Double = MyParent._Scans(prscan).peak_edge
        Dim peak_de As Double = MyParent._Scans(prscan).peak_de

        Try
            If Weg = 0 Then
                ' Stopping at 5 keeps index-5 at or above the first point.
                For index = Mitte - 1 To 5 Step -1
                    Peak = True
                    For offset = 1 To 5
                        If W(index - offset) - W(index) <= 0 Then
                            Peak = False
                        End If
                    Next offset
                    If Peak Then
                        ' For example, with peak_de 0.05, a top of 0.80 and W(index-1) of 0.78,
                        ' dif is 0.02, so the left side is rejected and the candidate is dropped.
                        dif = W(Mitte) - W(index - 1)
                        If dif > peak_de Then
                            If peak_border <> 0.0# Then
                                Return RunBackDelta(index, Mitte, 0, peak_border)
                            Else
                                Return RunBack(index, Mitte, 0)
                            End If
                        Else
                            Return 0
                        End If
                    End If
                Next index

                ' If no outward rise is found, the search falls back to point 5 as the starting
                ' edge.
                If peak_border <> 0.0# Then
                    Return RunBackDelta(5, Mitte, 0, peak_border)
                Else
                    Return RunBack(5, Mitte, 0)
                End If
            Else
                ' Stopping at Count-6 keeps index+5 on the last point.
                For index = Mitte + 1 To MyParent._Scans(scan).Count - 6
                    Peak = True
                    For offset = 1 To 5
                        If W(index + offset) - W(index) <= 0 Then
                            Peak = False
                        End If
                    Next offset
                    ' The drop is measured to the first point beyond the border, the mirror of the
                    ' left side.
                    dif = W(Mitte) - W(index + 1)
                    If Peak Then
                        If dif > peak_de Then
                            If peak_border <> 0.0# Then
                                Return RunBackDelta(index, Mitte, 1, peak_border)
                            Else
                                Return RunBack(index, Mitte, 1)
                            End If
                        Else
                            Return 0
                        End If
                    End If
                Next index

                If peak_border <> 0.0# Then
                    Return RunBackDelta(MyParent._Scans(scan).Count - 6, Mitte, 1, peak_border)
                Else
                    Return RunBack(MyParent._Scans(scan).Count - 6, Mitte, 1)
                End If
            End If
        Catch e As Exception
            WriteError("Function GetPeakBorder, Mitte = " & Mitte.ToString(CI) & ", Weg = " & Weg.ToString(CI) & ", scan = " & scan.ToString(CI), e)
        End Try
        Return 0
    End Function

    Private Function RunBack(ByVal I As Integer, ByVal Mitte As Integer, ByVal Weg As Integer) As Integer
        'Puffer wird von der Flanke (Links/Rechts) aus zur Mitte abgearbeitet, um die starren Grenzen
        'abzutasten (wenn X[RunBack(P) = X[P+1] dann RunBack = P, sonst P+1

        Dim P As Integer = 0
        Try
            If Weg = 0 Then
                For P = I + 1 To Mitte
                    If W(P) <> W(I) Then Return P - 1
                Next P
                ' If the whole stretch up to Mitte equals W(I), the result is 0, which the
                ' searches treat as a rejected side.
                Return 0
            Else
                For P = I - 1 To Mitte Step -1
                    If W(P) <> W(I) Then Return P + 1
                Next P
            End If
        Catch e As Exception
            WriteError("Function RunBack, Mitte = " & Mitte.ToString(CI) & ", Weg = " & Weg.ToString(CI) & ", I = " & I.ToString(CI), e)
        End Try
        Return 0
    End Function

    Private Function RunBackDelta(ByVal I As Integer, ByVal Mitte As Integer, ByVal weg As Integer, ByVal border As Double) As Integer
        'Puffer wird von der Flanke (Links/Rechts) aus zur Mitte abgearbeitet, um die starren Grenzen
        'abzutasten (wenn Steigung(RunBack(P)) > border dann RunBack = P, sonst P+1

        Dim P As Integer = 0
        Try
            If weg = 0 Then
                For P = I To Mitte
                    If Steigung(P) > border Then Return P
                Next P
                Return 0
            Else
                For P = I To Mitte Step -1
                    If Steigung(P) > border Then Return P
                Next P
            End If
        Catch e As Exception
            WriteError("Function RunBackDelta, Mitte = " & Mitte.ToString(CI) & ", Weg = " & weg.ToString(CI) & ", I = " & I.ToString(CI) & ", border = " & border.ToString(CI), e)
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Accepts a peak only if Links ≤ Mitte ≤ Rechts, its X span is at least Min_Width, and its top
    ''' reaches the minimum height. That minimum is peak_min_height taken as a fraction of the
    ''' scan's Maximum_Y_Value. For example, 0.1 of a maximum of 1.5 requires a top of at least
    ''' 0.15. If an exception occurs, it is logged and the value reached so far is returned.
    ''' </summary>
    Private Function chkPeak(ByVal Links As Integer, ByVal Mitte As Integer, ByVal Rechts As Integer) As Boolean
        'Peak wird bewertet, ob Peak die Kriterien erfüllt und aus dem Array herausgenommen

        Dim ret As Boolean = True
        Try
            Dim min_height, min_width As Double
            Dim prscan As Integer = MyParent._Scan_Values.PresentScan
            min_width = MyParent._Scan_Settings.Min_Width
            min_height = MyParent._Scans(prscan).peak_min_height * MyParent._Scans(prscan).Maximum_Y_Value
            If Mitte < Links Or Rechts < Mitte Or Rechts < Links Then
                ret = False
            End If
            ' The width is compared in X units, from W0, not as a count of points.
            If W0(Rechts) - W0(Links) < min_width Then
                ret = False
            End If
            If MyParent._Scans(prscan).Smooth > 0 Then
                If W1(Mitte) < min_height Then
                    ret = False
                End If
            Else
                If W3(Mitte) < min_height Then ret = False
            End If
        Catch e As Exception
            WriteError("Sub chkPeak, Links = " & Links.ToString(CI) & ", Mitte = " & Mitte.ToString(CI) & ", Rechts = " & Rechts.ToString(CI), e)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Keeps only the labels of scan Pos whose PeakIndex is negative, which removes the labels tied
    ''' to peaks, and rebuilds the array at the kept size. When nothing is kept, x stays -1 and
    ''' Labels becomes an empty array; a Labels array that is Nothing makes Length throw, and the
    ''' error is logged.
    ''' </summary>
    Private Sub DeletePeakLabels(ByVal Pos As Integer)
        Dim rec As frmUVIS.ScanLabel() = Nothing
        Try
            If MyParent._Scans(Pos).Labels.Length > 0 Then
                Dim Index, x, y As Integer
                ReDim rec(MyParent._Scans(Pos).Labels.GetUpperBound(0))
                rec.Initialize()
                x = -1
                For Index = 0 To MyParent._Scans(Pos).Labels.GetUpperBound(0)
                    If MyParent._Scans(Pos).Labels(Index).PeakIndex < 0 Then
                        x += 1
                        rec(x) = MyParent._Scans(Pos).Labels(Index)
                    End If
                Next
                MyParent._Scans(Pos).Labels = Nothing
                ReDim MyParent._Scans(Pos).Labels(x)
                For y = 0 To x
                    MyParent._Scans(Pos).Labels(y) = rec(y)
                Next
            End If
        Catch e As Exception
            WriteError("Sub DeletePeakLabels, Pos = " & Pos.ToString(CI), e)
        Finally
            Erase rec : rec = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of SearchPeaks for minima. Index remembers the last point where W fell, and a later
    ''' point above W(Index) closes a candidate at the middle of the flat bottom between them.
    ''' Accepted valleys are stored through SetValley and get no labels.
    ''' </summary>
    Private Sub SearchValleys()
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Dim Peak As Integer = 0
        Dim Index As Integer = 0, pr As Integer = 0
        Dim PA(200) As Integer
        ' Resets the valleys to one empty slot, so the first SetValley call needs no resize.
        MyParent._Scans(prscan).Valleys = New frmUVIS.Tal(0) {}
        Try
            Dim Links(), Rechts() As Integer
            Dim Mitte As Double
            Index = 0
            For Peak = 1 To MyParent._Scans(prscan).Count - 1
                If W(Peak) < W(Peak - 1) Then Index = Peak
                If Index > 0 And W(Peak) > W(Index) Then
                    Mitte = (Peak - Index) / 2
                    If Mitte >= 1 Then
                        PA(pr) = Index + Mitte
                    Else
                        PA(pr) = Index
                    End If
                    Index = 0
                    pr += 1
                    If pr = 200 Then Exit For
                End If
            Next
            ' No candidates give an empty array, and ValleyCount then becomes prvalley + 1 without
            ' any new entries.
            ReDim Preserve PA(pr - 1)
            ReDim Links(pr - 1), Rechts(pr - 1)
            For Index = 0 To pr - 1
                Links(Index) = GetValleyBorder(PA(Index), 0, prscan)
                Rechts(Index) = GetValleyBorder(PA(Index), 1, prscan)

                If Links(Index) > 0 And Rechts(Index) > 0 Then
                    If chkValley(Links(Index), PA(Index), Rechts(Index)) Then
                        SetValley(Links(Index), PA(Index), Rechts(Index))
                    End If
                End If
            Next
            MyParent._Scans(prscan).ValleyCount = prvalley + 1
        Catch e As Exception
            WriteError("Sub SearchValleys", e)
        Finally
            Erase PA : PA = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Stores one accepted valley at the next index, growing the array while keeping earlier
    ''' entries. Y values come from W1 or W3 by the same Smooth test that chose the search curve.
    ''' </summary>
    Private Sub SetValley(ByVal L As Integer, ByVal M As Integer, ByVal RR As Integer)
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Try
            If L > 0 Then
                prvalley += 1
                If MyParent._Scans(prscan).Valleys.GetUpperBound(0) < prvalley Then
                    ReDim Preserve MyParent._Scans(prscan).Valleys(prvalley)
                End If
                With MyParent._Scans(prscan).Valleys(prvalley)
                    .MeasuredAsAbsorption = MyParent._Draw_Settings.ShowExtinction
                    .MinimumXValue = W0(M)
                    .MinimumValueIndex = M
                    .RightValueIndex = RR
                    .RightXValue = W0(RR)
                    .LeftValueIndex = L
                    .LeftXValue = W0(L)
                    .No = prvalley
                    .Deleted = False
                    If MyParent._Scans(prscan).Smooth > 0 Then
                        .LeftYValue = W1(L)
                        .RightYValue = W1(RR)
                        .MinimumYValue = W1(M)
                    Else
                        .LeftYValue = W3(L)
                        .RightYValue = W3(RR)
                        .MinimumYValue = W3(M)
                    End If
                End With
            End If
        Catch e As Exception
            WriteError("Function GetValleyBorder, L = " & L.ToString(CI) & ", M = " & M.ToString(CI) & ", R = " & RR.ToString(CI), e)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of GetPeakBorder for valleys. Walking outward from the bottom, it stops at the first
    ''' point whose five further-out neighbours are all strictly lower, where the curve starts
    ''' falling again. No depth threshold applies here; chkValley tests depth afterwards.
    ''' </summary>
    Private Function GetValleyBorder(ByVal Mitte As Integer, ByVal Weg As Integer, ByVal scan As Integer) As Integer
        Dim index, offset As Integer
        index = 0
        Dim Peak As Boolean
        offset = 0
        Peak = True
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Dim peak_border As Double = MyParent._Scans(prscan).peak_edge
        Try
            If Weg = 0 Then
                For index = Mitte - 1 To 5 Step -1
                    Peak = True
                    For offset = 1 To 5
                        If W(index - offset) - W(index) >= 0 Then
                            Peak = False
                        End If
                    Next offset
                    If Peak Then
                        If peak_border <> 0.0# Then
                            Return RunBackDelta(index, Mitte, 0, peak_border)
                        Else
                            Return RunBack(index, Mitte, 0)
                        End If
                    End If
                Next index
                If peak_border <> 0.0# Then
                    Return RunBackDelta(5, Mitte, 0, peak_border)
                Else
                    Return RunBack(5, Mitte, 0)
                End If
            Else
                For index = Mitte + 1 To MyParent._Scans(scan).Count - 6
                    Peak = True
                    For offset = 1 To 5
                        If W(index + offset) - W(index) >= 0 Then
                            Peak = False
                        End If
                    Next offset
                    If Peak Then
                        If peak_border <> 0.0# Then
                            Return RunBackDelta(index, Mitte, 1, peak_border)
                        Else
                            Return RunBack(index, Mitte, 1)
                        End If
                    End If
                Next index
                If peak_border <> 0.0# Then
                    Return RunBackDelta(MyParent._Scans(scan).Count - 6, Mitte, 1, peak_border)
                Else
                    Return RunBack(MyParent._Scans(scan).Count - 6, Mitte, 1)
                End If
            End If
        Catch e As Exception
            WriteError("Function GetValleyBorder, Mitte = " & Mitte.ToString(CI) & ", Weg = " & Weg.ToString(CI) & ", scan = " & scan.ToString(CI), e)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Accepts a valley when the indices are ordered, its X span reaches Min_Width, and at least
    ''' one side rises 0.005 or more above the minimum. For example, sides of 0.30 and 0.31 around a
    ''' bottom of 0.298 pass on the right side, because 0.012 reaches the threshold even though the
    ''' left side's 0.002 does not.
    ''' </summary>
    Private Function chkValley(ByVal L As Integer, ByVal M As Integer, ByVal RR As Integer) As Boolean
        Dim ret As Boolean = True
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Try
            Dim min_width As Double = MyParent._Scan_Settings.Min_Width
            Dim depth As Double = 0.005
            If M < L Or RR < M Or RR < L Then
                ret = False
            End If
            If W0(RR) - W0(L) < min_width Then
                ret = False
            End If
            If MyParent._Scans(prscan).Smooth > 0 Then
                If W1(L) - W1(M) < depth And W1(RR) - W1(M) < depth Then
                    ret = False
                End If
            Else
                If W3(L) - W3(M) < depth And W3(RR) - W3(M) < depth Then
                    ret = False
                End If
            End If
        Catch e As Exception
            WriteError("Function chkValley, L = " & L.ToString(CI) & ", M = " & M.ToString(CI) & ", R = " & RR.ToString(CI), e)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Unit suffix loaded in SetMyParent and appended to non-lamp peak labels.
    ''' </summary>
    Dim Kurz_E As String = String.Empty
    ''' <summary>
    ''' Sums W1 from l to r inclusive, minus W2 at each point when Null_Is_Calculated, and stores
    ''' the result rounded to three decimals. The sum uses W1 even for unsmoothed scans and is not
    ''' scaled by the X step. For example, W1 values 0.2, 0.5 and 0.3 over a W2 of 0.1 give 1.0 -
    ''' 0.3 = 0.7.
    ''' </summary>
    Private Sub CalculateIntegral(ByVal l As Integer, ByVal r As Integer)

        Integral = 0.0 : Dim position As Integer
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Try
            For position = l To r
                Integral += W1(position)
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    Integral -= W2(position)
                End If
            Next
            MyParent._Scans(prscan).Peaks(prpeak).Integral = System.Math.Round(Integral, 3)
        Catch e As Exception
            WriteError("Sub CalculateIntegral, l = " & l.ToString(CI) & ", r = " & r.ToString(CI), e)
        End Try
    End Sub

    ''' <summary>
    ''' Fits a two-sided Gaussian to the peak at m. The half-height crossing is found on each side,
    ''' a missing side is mirrored from the other, and the half widths are turned into sigmas. The
    ''' area is summed over the curve above the baseline. Asymetry and Efficiency are zeroed first,
    ''' so an early Exit Sub leaves them at 0.
    ''' </summary>
    Private Sub CalculateGauss(ByVal l As Integer, ByVal m As Integer, ByVal r As Integer)

        Dim hwright, flsp1, flsp2, flsph1, flsph2, halfhr As Double
        Dim flsp11, flsp12, hwleft, gaussval As Double
        Dim leftindex As Integer
        Dim y_0 As Double
        Dim pflach As Double
        Dim position, index As Integer
        Dim prscan As Integer = MyParent._Scan_Values.PresentScan
        Dim rightindex As Integer
        MyParent._Scans(prscan).Peaks(prpeak).Asymetry = 0
        MyParent._Scans(prscan).Peaks(prpeak).Efficiency = 0
        Try
            pflach = 0.0
            If MyParent._Scans(prscan).Smooth > 0 Then
                ' The half height lies midway between the baseline W2 and the top. For example, W2
                ' of 0.1 and a top of 0.9 give 0.5.
                halfhr = W2(m) + (W1(m) - W2(m)) / 2
                ' The right crossing is the first point at or below half height within 150 X units
                ' of m. If a point higher than the top comes first, the side is set to 0 as
                ' missing.
                For index = m To W1.Length - 1 - Flanke
                    If W1(index) <= halfhr And (W0(index) - W0(m)) < 150.0# Then
                        rightindex = index
                        Exit For
                    ElseIf W1(index) > W1(m) Then
                        rightindex = 0 : Exit For
                    End If
                Next
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    ' With a calculated baseline, the threshold is shifted by how far the baseline
                    ' changes between m and the first crossing, and the search is repeated.
                    halfhr -= W2(m) - W2(rightindex)
                    For index = m To W1.Length - 1 - Flanke
                        If W1(index) <= halfhr And (W0(index) - W0(m)) < 150.0# Then
                            rightindex = index
                            Exit For
                        ElseIf W1(index) > W1(m) Then
                            rightindex = 0 : Exit For
                        End If
                    Next
                End If


                halfhr = W2(m) + (W1(m) - W2(m)) / 2
                For index = m To Flanke Step -1
                    If W1(index) <= halfhr And (W0(m) - W0(index)) < 150.0# Then
                        leftindex = index
                        Exit For
                    ElseIf W1(index) > W1(m) Then
                        leftindex = 0 : Exit For
                    End If
                Next
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    halfhr -= W2(m) - W2(leftindex)
                    For index = m To Flanke Step -1
                        If W1(index) <= halfhr And (W0(m) - W0(index)) < 150.0# Then
                            leftindex = index
                            Exit For
                        ElseIf W1(index) > W1(m) Then
                            leftindex = 0 : Exit For
                        End If
                    Next
                End If

            Else

                halfhr = W2(m) + (W3(m) - W2(m)) / 2
                For index = m To W3.Length - 1 - Flanke
                    If W3(index) <= halfhr And (W0(index) - W0(m)) < 150.0# Then
                        rightindex = index
                        Exit For
                    ElseIf W3(index) > W3(m) Then
                        rightindex = 0 : Exit For
                    End If
                Next
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    halfhr -= W2(m) - W2(rightindex)
                    For index = m To W3.Length - 1 - Flanke
                        If W3(index) <= halfhr And (W0(index) - W0(m)) < 150.0# Then
                            rightindex = index
                            Exit For
                        ElseIf W3(index) > W3(m) Then
                            rightindex = 0 : Exit For
                        End If
                    Next
                End If

                halfhr = W2(m) + (W3(m) - W2(m)) / 2
                For index = m To Flanke Step -1
                    If W3(index) <= halfhr And (W0(m) - W0(index)) < 150.0# Then
                        leftindex = index
                        Exit For
                    ElseIf W3(index) > W3(m) Then
                        leftindex = 0 : Exit For
                    End If
                Next
                If MyParent._Scans(prscan).Null_Is_Calculated Then
                    halfhr -= W2(m) - W2(leftindex)
                    For index = m To Flanke Step -1
                        If W3(index) <= halfhr And (W0(m) - W0(index)) < 150.0# Then
                            leftindex = index
                            Exit For
                        ElseIf W3(index) > W3(m) Then
                            leftindex = 0 : Exit For
                        End If
                    Next
                End If
            End If

            ' Crossings within Flanke points of either end are discarded as missing.
            If rightindex > W1.Length - 2 - Flanke Then rightindex = 0
            If leftindex < Flanke + 1 Then leftindex = 0
            ' Without any half-height crossing, width, asymmetry and the Gauss values are left
            ' unset.
            If leftindex <= 0 And rightindex <= 0 Then Exit Sub
            ' A missing side is mirrored from the other one around m. For example, m 100 and
            ' rightindex 112 give leftindex 88.
            If leftindex <= 0 Then leftindex = 2 * m - rightindex
            ' The mirror works the same way from the left side.
            If rightindex <= 0 Then rightindex = 2 * m - leftindex

            If leftindex <= 0 Or leftindex < Flanke + 1 Then Exit Sub
            ' After mirroring, an index that falls outside the usable range ends the fit.
            If rightindex <= 0 Or rightindex > W3.GetUpperBound(0) - 2 - Flanke Then Exit Sub


            ' The half widths are in X units rounded to 0.1. Width is their sum and Asymetry is
            ' right over left, so 5.0 and 6.0 give 11.0 and 1.2; a left half width of 0 makes the
            ' Double division yield Infinity.
            hwleft = W0(m) - W0(leftindex) : hwleft = System.Math.Round(hwleft, 1)
            hwright = W0(rightindex) - W0(m) : hwright = System.Math.Round(hwright, 1)

            MyParent._Scans(prscan).Peaks(prpeak).HWIndexL = leftindex
            MyParent._Scans(prscan).Peaks(prpeak).HWIndexR = rightindex
            MyParent._Scans(prscan).Peaks(prpeak).Width = hwleft + hwright
            ' HalfHeight is recomputed from W3 here, whichever curve the crossings were searched
            ' on.
            halfhr = W2(m) + (W3(m) - W2(m)) / 2
            MyParent._Scans(prscan).Peaks(prpeak).HalfHeight = halfhr
            MyParent._Scans(prscan).Peaks(prpeak).Asymetry = hwright / hwleft
            ' A Gaussian falls to half its height at sigma times the square root of 2 ln 2, so
            ' sigma squared is hw² / (2 ln 2). For example, hw 5 gives about 18.03, and sigma is
            ' about 4.25.
            flsph1 = (hwleft ^ 2) / (2.0 * System.Math.Log(2))
            flsph2 = (hwright ^ 2) / (2.0 * System.Math.Log(2))

            If flsph1 < 0 Or flsph2 < 0 Then Exit Sub
            flsp11 = Math.Sqrt(flsph1)
            flsp12 = Math.Sqrt(flsph2)

            If MyParent._Scans(prscan).Smooth > 0 Then
                ' Both sides share one amplitude, the top's height above the baseline; only the
                ' sigmas differ between the left and right halves.
                flsp1 = W1(m) - W2(m)
                flsp2 = W1(m) - W2(m)
            Else
                flsp1 = W3(m) - W2(m)
                flsp2 = W3(m) - W2(m)
            End If

            MyParent._Scans(prscan).Peaks(prpeak).GaussF1 = flsp1
            MyParent._Scans(prscan).Peaks(prpeak).GaussF2 = flsp2
            MyParent._Scans(prscan).Peaks(prpeak).GaussS1 = flsp11
            MyParent._Scans(prscan).Peaks(prpeak).GaussS2 = flsp12

            'Fläche unter Gaußkurve
            pflach = 0.0
            ' Points before m use the left sigma, and m and later points use the right one. The
            ' area is a plain sum over points, not scaled by the X step.
            For position = Flanke To W1.Length - Flanke
                If position < m Then gaussval = flsp1 * Math.Exp(-(W0(position) - W0(m)) ^ 2 / (2.0 * flsp11 ^ 2))
                If position >= m Then gaussval = flsp2 * Math.Exp(-(W0(position) - W0(m)) ^ 2 / (2.0 * flsp12 ^ 2))

                ' Only the part of the fitted curve above the baseline counts: W2 with a
                ' calculated baseline, otherwise zero.
                If MyParent._Scans(prscan).Null_Is_Calculated Then y_0 = W2(position) Else y_0 = 0
                If gaussval > y_0 Then pflach += (gaussval - y_0)
            Next

            If pflach < 0 Then pflach = 0
            MyParent._Scans(prscan).Peaks(prpeak).GaussIntegral = System.Math.Round(pflach, 3)
        Catch e As Exception
            WriteError("Sub CalculateGauss, l = " & l.ToString(CI) & ", m = " & m.ToString(CI) & ", r = " & r.ToString(CI), e)
        End Try
    End Sub

End Class
